Imports WelroDex

Namespace App
Partial Module RosterHelpers

    Friend Function CountTimesheets(ByVal timesheets As ObsaTo.Core.TimesheetList) As Integer
        Return timesheets.Count
    End Function

    Friend Function IndexOfStaffByExternalPayrollCode(ByVal staff As clStaff, ByVal siteName As String, ByVal payrollCode As String, ByVal includeTerminated As Boolean) As Integer
        Return staff.IndexOfExternalPayrollCode(siteName, payrollCode, includeTerminated)
    End Function

    Friend Function OverlapMinutes(ByVal first As clPeriod, ByVal second As clPeriod) As Integer
        Return first.OverlapMinutes(second)
    End Function

    ''' <summary>Positive when the two periods overlap, by the minutes they share.</summary>
    Friend Function ComparePeriods(ByVal first As clPeriod, ByVal second As clPeriod) As Integer
        Return first.OverlapMinutes(second)
    End Function

    Friend Function CountAvailabilityEntries(ByVal availability As clAvailability) As Integer
        Return availability.Count
    End Function

    Friend Function GetAvailabilityEntryAt(ByVal entry As clAvailability.Entry, ByVal dayIndex As Integer) As Object
        Return entry(dayIndex)
    End Function

    Friend Function IsTimeAfter(ByVal time As clTime, ByVal other As clTime) As Boolean
        Return time > other
    End Function

    Friend Function IsTimeBefore(ByVal time As clTime, ByVal other As clTime) As Boolean
        Return time < other
    End Function

    ''' <summary>The date the staff member's own shift template starts from.</summary>
    Friend Function ParseDateWithFormat(ByVal siteName As String, ByVal staffCode As String) As Date
        Return RosterRules2.StaffRosterHelpers.GetShiftTemplateStartDate(siteName, staffCode)
    End Function

    ''' <summary>
    ''' The day of the site's leave template week a date falls on, counted from the template's
    ''' start date.
    ''' </summary>
    Friend Function GetRosterDayIndex(ByVal onDate As Date) As Integer
        Dim days As Integer = CInt((onDate.Date - _comodFiles.SiteSettings.LeaveTemplate.StartDate.Date).TotalDays)
        Return ((days Mod 7) + 7) Mod 7
    End Function

    Friend Function IsPublicHoliday(ByVal checkDate As Date, ByVal pubHols As clPubHols, ByVal locHols As clPubHols, ByVal includeLocal As Boolean) As Boolean
        Return _comodMain.IsPubHol(checkDate, pubHols, locHols, includeLocal)
    End Function

    Friend Function PeriodContains(ByVal period As clPeriod, ByVal checkTime As clTime, ByVal includeBounds As Boolean) As Boolean
        Return period.Contains(checkTime, includeBounds)
    End Function

    Friend Function IsMainSiteForStaff(ByVal staffEntry As clStaff.Entry) As Boolean
        Return _comodMain.ThisIsMainSiteForStaffMember(staffEntry)
    End Function

    Friend Function GetDefaultAllowance(ByVal staffEntry As clStaff.Entry, ByVal columnName As String) As Single
        Return staffEntry.DefaultAllowance(columnName)
    End Function

    Friend Function IsMainSiteForStaffListItem(ByVal item As ObsaTo.Core.StaffListItem, ByVal siteCode As String, ByVal settings As clGarviDexSettings) As Boolean
        Return WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.ThisIsMainSiteForStaffMember(item, siteCode, settings)
    End Function

    ''' <summary>
    ''' A new empty split for the day and department, as CreateSplit makes it where the same code
    ''' adds the first split of a shift with no splits (RosterHelpers.8.vb).
    ''' </summary>
    Friend Function FormatDateWithPattern(ByVal onDate As Date, ByVal department As String) As Object
        Return CreateSplit(onDate, department)
    End Function

    Friend Function HasNoPubHols(ByVal payGroup As clGroups.clPayGroup) As Boolean
        Return payGroup.NoPubHols()
    End Function

    ''' <summary>
    ''' No code in this repository says what this check does; like _comodMain.InvokeStartupRoutine
    ''' it stands for a left-out statement and runs the empty StartupTasks.RunStartupTask.
    ''' </summary>
    Friend Sub RunBackgroundCheck()
        Global.StartupHelpers.StartupTasks.RunStartupTask()
    End Sub

    Friend Function CountPubHolEntries(ByVal pubHols As clPubHols) As Integer
        Return pubHols.Count
    End Function

End Module
End Namespace

Namespace App
    ''' <summary>The object the roster code locks on while it changes the shared roster state.</summary>
    Public NotInheritable Class LockHandle
    End Class
End Namespace
