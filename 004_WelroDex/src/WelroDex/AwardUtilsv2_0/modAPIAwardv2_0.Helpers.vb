' Short private helpers of the award interpreter. They forward to the pay group, settings and
' shift utilities, or run a list search, so the interpreter's rules call one name per lookup.
' Searches by name return the first match's position or -1, and the standard overtime allocation
' uses the role-list search to leave out splits of roles rated by their own rules. The pay group
' in force at a date comes either from the newer pay group list or from the older group set, which
' ConvertPayGroupFromOldFormat turns into the newer form; settings convert the other way.
Imports ObsaTo.Core

Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0
    Partial Public Class Interpreter

        ''' <summary>
        ''' Returns the pay group in force at the period's start date, as the pay group utilities
        ''' decide it; GetGroupAt is the counterpart for the older group set.
        ''' </summary>
        Private Shared Function GetActivePayGroups(ByVal payGroups As PayGroups, ByVal atPeriodStartDate As Date) As PayGroup
            Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(payGroups, atPeriodStartDate)
        End Function

        Private Shared Function GetGroupAt(ByVal groups As clGroups, ByVal atPeriodStartDate As Date) As clGroups.clPayGroup
            Return groups.GetPayGroupAt(atPeriodStartDate)
        End Function

        Private Shared Function ConvertPayGroupFromOldFormat(ByVal oldPayGroup As clGroups.clPayGroup) As PayGroup
            Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(oldPayGroup)
        End Function

        Private Shared Function ConvertGarviDexSettingsToOld(ByVal settings As GarviDexSettings, ByVal departments As Departments) As clGarviDexSettings
            Return GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.ConvertToOldGarviDexFormat(settings, departments)
        End Function

        ''' <summary>
        ''' Clears the list in place, so every holder of the same list sees it empty afterwards.
        ''' </summary>
        Private Shared Sub ClearOptAllowances(ByVal allowances As SortedList(Of Long, OptAllowance))
            allowances.Clear()
        End Sub

        Private Shared Function CountOptAllowances(ByVal allowances As APIDictionaryList(Of Long, OptAllowance)) As Integer
            Return allowances.Count
        End Function

        Private Shared Function IndexOfPayColumn(ByVal payGroup As PayGroup, ByVal columnName As String) As Integer
            Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(payGroup, columnName)
        End Function

        ''' <summary>The position of the staff member's row in the pay spread, or -1.</summary>
        Private Shared Function IndexOfRow(ByVal rows As List(Of modAPIAwardPaySpreadv2_0.PaySpread.Row), ByVal staffCode As String) As Integer
            ' If two rows share a staff code, the first row's position is returned.
            Return rows.FindIndex(Function(row) row.StaffCode = staffCode)
        End Function

        ''' <summary>The position of the role with this name in the list, or -1.</summary>
        Private Shared Function IndexOfRoleInList(ByVal roles As List(Of Role), ByVal roleName As String) As Integer
            Return roles.FindIndex(Function(role) role.Name = roleName)
        End Function

        Private Shared Function IndexOfRole(ByVal payGroup As PayGroup, ByVal roleName As String, ByVal groupName As String) As Integer
            Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(payGroup, roleName, groupName)
        End Function

        ''' <summary>
        ''' This overload is chosen when the first argument is a plain role list.
        ''' ApplyStandardOvertime uses it to find a split's role.
        ''' </summary>
        Private Shared Function IndexOfRole(ByVal roles As List(Of Role), ByVal roleName As String) As Integer
            Return IndexOfRoleInList(roles, roleName)
        End Function

        Private Shared Function GetSplitMinutes(ByVal row As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal columnIndex As Integer) As Single
            Return row.GetSplitColumnMinutes(columnIndex)
        End Function

        ''' <summary>The moment on the given day at the time of day held in time.</summary>
        Private Shared Function ConvertTimeToDateTime(ByVal time As Time, ByVal onDate As Date) As Date
            ' For example, a time of 17:45 with a date of 3 March at 09:10 gives 3 March 17:45.
            ' The date's own time is dropped first, and only the hour and minute of time are used.
            ' PayOvertimePart builds its critical time this way.
            Return onDate.Date.AddHours(time.Hour).AddMinutes(time.Minute)
        End Function

        Private Shared Function GetColumnMultiplier(ByVal column As PayGroup.Column, ByVal award As CustomisedAward) As Single
            Return GetMultiplier(column, award)
        End Function

        Private Shared Function GetTotalMinutesInclRoles(ByVal shift As Timesheet.Shift) As Integer
            Return TimesheetUtilsv2_0._Shift.modAPIShift.TotalMinutesInclRoles(shift)
        End Function

        Private Shared Function GetLoadedHourlyRate(ByVal group As Group, ByVal baseRate As Single, ByVal multiplier As Single, ByVal noCasLoadApplicToCol As Boolean) As Single
            ' The group, base rate, multiplier and noCasLoadApplicToCol go unchanged to
            ' GetHourlyRateLoadedAndMultiplied, and its result is returned as is.
            Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.GetHourlyRateLoadedAndMultiplied(group, baseRate, multiplier, noCasLoadApplicToCol)
        End Function

        Private Sub ApplyCalcCompare(ByVal calc As Calc, ByVal shift As Integer, ByRef row As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal award As CustomisedAward)
            ApplyCalculationCompareRatesToShiftn(calc, shift, row, award)
        End Sub

    End Class
End Module
End Namespace
