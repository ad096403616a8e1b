' Computes a timesheet's per-day actual sales, wages, hours and minutes, builds a one-line summary
' of its 14 days of notes, checks that every day is confirmed, and merges another timesheet's paid
' split minutes into this one. Sales figures live in rawDailySales, keyed by day and department.
' Wage and time figures are summed over Rows, with each row asked for its department totals for a
' day index. Several members take a clStaff list to match a row's StaffCode to staff details such
' as cost centre or payroll code. In the wage and minute totals, rows whose code is not found
' there are still counted.
Imports System.ComponentModel

Namespace WelroDex
Partial Public Class clSubmitted

    'this is now a list to separate department notes
    'x position in list is Day

#Region "Keep All Sales Calcs in one place"

    ''' <summary>
    ''' Manually entered Actual Sales for the Day and Department (all departments if Department is empty)
    ''' </summary>
    Public Property ActualSales(ByVal Day As Integer, ByVal Department As String) As Single

        Get
            ' Sums every entry for the day, and an empty Department matches all departments. With
            ' 200 for one department and 150 for another on day 3, ActualSales(3, "") gives 350;
            ' no match gives 0.
            Dim t As Single = 0
            For c As Integer = 0 To rawDailySales.Count - 1
                Dim d As clDailySales = rawDailySales(c)
                If d.Day <> Day Then Continue For
                If Department = "" OrElse d.Department = Department Then
                    t += d.ActualSales
                End If
            Next
            Return t
        End Get
        Set(ByVal value As Single)
            ' Only the first exact Department match is updated. An empty Department here does not
            ' mean all departments: it updates or creates an entry whose department is empty.
            For c As Integer = 0 To rawDailySales.Count - 1
                Dim h As clDailySales = rawDailySales(c)
                If h.Day <> Day Then Continue For
                If h.Department = Department Then
                    'Set New Value
                    h.ActualSales = value
                    Exit Property
                End If
            Next

            ' No entry exists yet for this day and department, so one is appended.
            Dim g As New clDailySales
            g.Day = Day
            g.Department = Department
            g.ActualSales = value
            rawDailySales.Add(g)

        End Set
    End Property

    ''' <summary>
    ''' Sums each row's department wage for the day, applies the percentage loading to that sum and
    ''' adds the flat daily spread. An empty CostCentre turns off the cost centre filter.
    ''' </summary>
    Public ReadOnly Property ActualWages(ByVal stfUse As clStaff, ByVal Day As Integer, ByVal Department As String, ByVal PercentageBudgetLoading As Single, ByVal DailySpreadToAdd As Single, Optional ByVal CostCentre As String = "") As Single
        Get
            Dim Wages As Single = 0
            For c As Integer = 0 To Rows.Count - 1
                Dim StaffIndex As Integer = stfUse.IndexOf(Rows(c).StaffCode, True)
                ' A row is skipped when its staff member is found and CanViewStaffEntry returns
                ' True for the session user; rows with an unknown staff code are not skipped here.
                If StaffIndex <> -1 AndAlso RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, stfUse(StaffIndex), False, False) Then Continue For
                If StaffIndex = -1 OrElse CostCentre = "" OrElse stfUse(StaffIndex).CostCentre = CostCentre Then
                    Wages += Rows(c).Days(Day).GetDepartmentWage(Department, False, Columns)
                End If
            Next
            ' The loading applies to the summed wages before the spread is added, so 1000 in wages
            ' with 10 percent loading and a spread of 50 gives 1000 + 100 + 50 = 1150.
            Wages += Wages * (PercentageBudgetLoading / 100) + DailySpreadToAdd
            Return Wages
        End Get
    End Property

    ''' <summary>
    ''' Unlike the minute functions, this counts every row, with no staff or cost centre filter.
    ''' </summary>
    Public ReadOnly Property ActualHours(ByVal Day As Integer, ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Single
        Get
            Dim TotalMinutes As Long = 0
            For c As Integer = 0 To Rows.Count - 1
                TotalMinutes += Rows(c).TotalDepartmentMinutes(Day, Department, RolesToInclude)
            Next
            ' Minutes become hours rounded to two places, so 100 minutes gives 1.67 and 135 gives
            ' 2.25.
            Return CSng(Math.Round(TotalMinutes / 60, 2))
        End Get
    End Property

    Public Function ActualMinutes(ByVal stfUse As clStaff, ByVal Day As Integer, ByVal Department As String, ByVal RolesToInclude As List(Of String), Optional ByVal CostCentre As String = "", Optional ByRef outWorkedStaff As Integer = 0) As Long
        Dim TotalMinutes As Long = 0
        ' The out count is reset, so it counts only rows in this call that had more than zero
        ' minutes.
        outWorkedStaff = 0
        For c As Integer = 0 To Rows.Count - 1
            Dim StaffIndex As Integer = stfUse.IndexOf(Rows(c).StaffCode, True)
            If StaffIndex = -1 OrElse CostCentre = "" OrElse stfUse(StaffIndex).CostCentre = CostCentre Then
                Dim RowMinutes As Long = Rows(c).TotalDepartmentMinutes(Day, Department, RolesToInclude)
                If RowMinutes > 0 Then
                    outWorkedStaff += 1
                End If
                TotalMinutes += RowMinutes
            End If
        Next
        Return TotalMinutes
    End Function

    ''' <summary>
    ''' Filters the same way as ActualMinutes but totals through TotalDepartmentRoleMinutes.
    ''' </summary>
    Public Function ActualMinutesInRoles(ByVal stfUse As clStaff, ByVal Day As Integer, ByVal Department As String, ByVal RolesToInclude As List(Of String), Optional ByVal CostCentre As String = "", Optional ByRef outNonWorkedStaff As Integer = 0) As Long
        Dim TotalMinutes As Long = 0
        ' outNonWorkedStaff is not reset before the loop, so rows with minutes are added onto
        ' whatever count the caller passed in.
        For c As Integer = 0 To Rows.Count - 1
            Dim StaffIndex As Integer = stfUse.IndexOf(Rows(c).StaffCode, True)
            If StaffIndex = -1 OrElse CostCentre = "" OrElse stfUse(StaffIndex).CostCentre = CostCentre Then
                Dim RowMinutes As Long = Rows(c).TotalDepartmentRoleMinutes(Day, Department, RolesToInclude)
                If RowMinutes > 0 Then
                    outNonWorkedStaff += 1
                End If
                TotalMinutes += RowMinutes
            End If
        Next
        Return TotalMinutes
    End Function
#End Region

    ''' <summary>
    ''' Returns the notes of the 14 days on one line
    ''' </summary>
    Public ReadOnly Property Notes(ByVal StartDate As Date, ByVal IncludeEmptyDays As Boolean, Optional ByVal DateFormatString As String = "d/MM/yy") As String
        Get
            ' Entries are joined with " & ", and each starts with StartDate plus the day offset,
            ' formatted by DateFormatString.
            Dim Result As String = ""
            Dim DeptLineUnderDayLine As Boolean
            If GarviDex.EndOfDayByDepartment Then
                'Look after separate department notes
                For c As Integer = 0 To 13
                    DeptLineUnderDayLine = False
                    ' A missing rawDeptNotes, or a day beyond its end, yields no department
                    ' entries for that day.
                    If rawDeptNotes IsNot Nothing AndAlso rawDeptNotes.Count > c Then
                        For g As Integer = 0 To rawDeptNotes(c).Count - 1
                            ' The note text comes from this class's default indexer by day and
                            ' department; the list entry supplies only the department name.
                            Dim DeptHasNote As String = Me(c, rawDeptNotes(c)(g).Department)
                            'Dept has note if not empty
                            If DeptHasNote = "" Then Continue For
                            If Result <> "" Then
                                Result &= " & "
                            End If
                            Result = Result & Format(StartDate.AddDays(c), DateFormatString) & ": " & rawDeptNotes(c)(g).Department & ": " & DeptHasNote
                            DeptLineUnderDayLine = True
                        Next
                    End If

                    ' A day that produced any department note gets no bare entry. Otherwise a date
                    ' with nothing after the colon is added only when IncludeEmptyDays is True.
                    If DeptLineUnderDayLine Then Continue For
                    If IncludeEmptyDays = False Then Continue For
                    If Result <> "" Then
                        Result &= " & "
                    End If
                    Result = Result & Format(StartDate.AddDays(c), DateFormatString) & ": "
                Next
            Else
                For c As Integer = 0 To 13
                    ' A note X on day 0 and a note Y on day 2 give "<date0>: X & <date2>: Y".
                    ' Empty days appear as "<date>: " only when IncludeEmptyDays is True.
                    If DayNotes(c) = "" AndAlso IncludeEmptyDays = False Then Continue For
                    If Result <> "" Then
                        Result &= " & "
                    End If
                    Result = Result & Format(StartDate.AddDays(c), DateFormatString) & ": " & DayNotes(c)
                Next
            End If
            Return Result

        End Get
    End Property

    Public ReadOnly Property AllDaysConfirmed As Boolean
        Get
            ' Returns at the first of the 14 days that is not confirmed.
            For c As Integer = 0 To 13
                If DayIsConfirmed(c) = False Then Return False
            Next
            Return True
        End Get
    End Property

    Public Sub CombineSplitMinutes(ByVal stfUse As clStaff, ByVal FromAnotherTS As clSubmitted, ByVal CombineHoursForStaffWithSamePayrollCode As Boolean)
        Dim stfName As String
        Dim StaffRow As clRow
        Dim StaffCodesForPayroll As List(Of String)
        Dim FromSplit As clPaidSplit
        Dim NewSplit As clPaidSplit
        ' For each row of the other timesheet, finds or adds the matching row here, then merges
        ' every split of every day into it.
        For staff As Integer = 0 To FromAnotherTS.Rows.Count - 1
            stfName = FromAnotherTS.Rows(staff).StaffCode
            Dim pos As Integer = stfUse.IndexOf(stfName, False)

            ' When combining by payroll code, AddIfNew receives the staff codes that share this
            ' person's external payroll code. A code not found in stfUse is added with False for
            ' the non-payroll flag.
            If CombineHoursForStaffWithSamePayrollCode Then
                If pos <> -1 Then
                    StaffCodesForPayroll = stfUse.GetStaffCodesForPayrollCode(stfUse(pos).ExternalPayrollCode, False)
                    StaffRow = Me.Rows.AddIfNew(stfName, StaffCodesForPayroll, stfUse(pos).IsNonPayrollEntry)
                Else
                    StaffRow = Me.Rows.AddIfNew(stfName, False)
                End If
            Else
                StaffRow = Me.Rows.AddIfNew(stfName, stfUse(pos).IsNonPayrollEntry)
            End If

            ' Now Day
            For day As Integer = 0 To 13
                ' Columns come from this timesheet, so the source's SplitColumnMinutes are indexed
                ' by this timesheet's column count.
                For column As Integer = 0 To Columns.Count - 1
                    For splitCell As Integer = 0 To FromAnotherTS.Rows(staff).Days(day).PaidSplits.Count - 1
                        ' Splits pair by position, so the source split at an index merges into the
                        ' target split at the same index.
                        If splitCell < StaffRow.Days(day).PaidSplits.Count Then
                            ' If the target tracks spans and the source also has spans, the source
                            ' spans are appended through Clone and its span-less minutes are
                            ' added. If the source has no spans, its rawMinutes go into the
                            ' target's span-less minutes. A target without spans takes the source
                            ' minutes from rawGetMinutes(0).
                            If StaffRow.Days(day).PaidSplits(splitCell).SplitColumnMinutes(column).rawSpans IsNot Nothing Then
                                If FromAnotherTS.Rows(staff).Days(day).PaidSplits(splitCell).SplitColumnMinutes(column).rawSpans IsNot Nothing Then
                                    StaffRow.Days(day).PaidSplits(splitCell).SplitColumnMinutes(column).rawSpans.AddRange(Clone(FromAnotherTS.Rows(staff).Days(day).PaidSplits(splitCell).SplitColumnMinutes(column).rawSpans))
                                    StaffRow.Days(day).PaidSplits(splitCell).SplitColumnMinutes(column).rawMinsNoSpan += FromAnotherTS.Rows(staff).Days(day).PaidSplits(splitCell).SplitColumnMinutes(column).rawMinsNoSpan
                                Else
                                    StaffRow.Days(day).PaidSplits(splitCell).SplitColumnMinutes(column).rawMinsNoSpan += FromAnotherTS.Rows(staff).Days(day).PaidSplits(splitCell).SplitColumnMinutes(column).rawMinutes
                                End If
                            Else
                                StaffRow.Days(day).PaidSplits(splitCell).SplitColumnMinutes(column).rawMinutes += FromAnotherTS.Rows(staff).Days(day).PaidSplits(splitCell).SplitColumnMinutes(column).rawGetMinutes(0)
                            End If
                        Else
                            ' The target has fewer splits, so a new split copies the source's
                            ' period, role, department, allowance and flags. It is appended while
                            ' column is 0, so the passes for later columns find it and take the
                            ' merge branch above.
                            FromSplit = FromAnotherTS.Rows(staff).Days(day).PaidSplits(splitCell)
                            NewSplit = New clPaidSplit(New clPeriod(FromSplit.Span), FromSplit.RoleType, FromSplit.Department, FromSplit.AllowanceName, FromSplit.IsOT, FromSplit.IsPH, FromSplit.optAllow)
                            StaffRow.Days(day).PaidSplits.Add(NewSplit)
                        End If
                    Next
                Next
            Next
        Next

    End Sub

End Class
End Namespace
