' Builds the rows of a report on staff whose rostered leave in the selected roles reaches a set
' number of shifts within one period. GetLeaveRoster works in two passes. The first walks every
' roster day and shift, strips splits whose role is not selected, counts shifts per staff member,
' role and period, and keeps each person's remaining shifts by date. The second keeps only counts
' at or above the occurrence box and emits rows through AddRow. Both passes map a shift date to
' its period with GetPeriodDate and apply the same department check.
Imports ObsaTo.Core

Namespace WelroDex
    Partial Public Class frmRGExcessiveLeave
        Inherits frmRGBaseReport

        ''' <summary>
        ''' Fills the report for one site over the form's date range. The fetched rosters are
        ''' changed in place: unselected splits and emptied shifts are removed from them.
        ''' </summary>
        Public Sub GetLeaveRoster(ByVal ThisSite As clsSiteFiles)
            Dim Rosters As List(Of Roster)

            Rosters = ThisSite.Site_ListOfRosters(Me, dtpStartDate.Value, dtpEndDate.Value)

            ' Splitting needs the report-as-subsites box ticked and the setting allowing it, but a
            ' location that is the centralised payroll bureau forces splitting regardless of the
            ' box.
            Dim SplitSites As Boolean
            If _siteSelection.chkReportAsSubsites.Checked Then
                SplitSites = _comodFiles.GarviDex.PrintSubSitesSeperatelty
            Else
                SplitSites = False
            End If

            If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then SplitSites = True

            ' Each roster is replaced by what AdjustForDummysites_FromCentralised returns, so both
            ' passes read the adjusted rosters.
            If SplitSites Then
                For I As Integer = 0 To Rosters.Count - 1
                    Rosters(I) = ThisSite.AdjustForDummysites_FromCentralised(Rosters(I))
                Next
            End If

            ThisSite.Site_Stafflist()
            ThisSite.SiteName()

            ' The key is staff code, role and period date joined by "|" as text. The value is how
            ' many shifts that person had with at least one split of that role in that period.
            Dim ExceedTotalDic As New SortedList(Of String, Single)
            ' Maps a staff code to that person's kept shifts by date. Shifts of every selected
            ' role share one list, and the second pass picks out splits by role.
            Dim ShiftDateDic As New SortedList(Of String, SortedList(Of Date, Roster.Shift))

            Dim Staff As StaffListItem
            Dim Shift As Roster.Shift
            Dim StaffCode As String
            Dim StaffName As String
            Dim Department As String
            Dim Role As String
            Dim Code As String
            Dim AccrualValue As Single
            Dim BuiltDate As String
            Dim StartDate As Date
            Dim ShiftDate As Date
            Dim LineDate As Date
            Dim TotalHours As Single
            Dim InProgress As Boolean
            Dim Duration As TimeSpan
            Dim StartTime As TimeSpan
            Dim EndTime As TimeSpan
            Dim SplitItem As Roster.Split
            Dim FirstSplit As Roster.Split
            Dim LastSplit As Roster.Split
            Dim SplitObject As Object
            Dim RoleName As Object
            Dim RoleKey As String
            Dim Key As String
            Dim HoursWorked As Double

            For Each ThisRoster As Roster In Rosters

                ' Dates are found by offset from the roster's start rather than by walking the
                ' Days keys, and offsets with no entry are skipped.
                For DayIndex As Integer = 0 To ThisRoster.Days.Count - 1
                    StartDate = ThisRoster.StartDate
                    ShiftDate = StartDate.AddDays(DayIndex)

                    If ThisRoster.Days.Items.ContainsKey(ShiftDate) Then

                        ' Shifts run backwards because RemoveAt below drops emptied shifts, and
                        ' going down keeps the indexes still to be visited valid.
                        For ShiftIndex As Integer = ThisRoster.Days.Item(ShiftDate).Shifts.Count - 1 To 0 Step -1
                            Shift = ThisRoster.Days.Item(ShiftDate).Shifts(ShiftIndex)
                            StaffCode = Shift.StaffCode

                            ThisSite.FullStaffName(StaffCode, rdSurnameFirstName.Checked, Nothing)
                            Staff = ThisSite.StaffRecord(StaffCode)

                            ' Staff who fail this check keep all their splits and are never
                            ' counted.
                            If Not ThisSite.RestrictDepartments() OrElse ThisSite.AllDepartmentsAccessible() OrElse ThisSite.EmployeeInAllowedDepts(Staff) Then

                                ' Terminated staff pass only when the show-terminated box is
                                ' ticked; staff without a termination date always pass.
                                If (Staff.TerminationDate.Set And chkShowTerminated.Checked) Or Not Staff.TerminationDate.Set Then

                                    ' Backwards for the same reason as the shift loop. Afterwards
                                    ' the shift holds only splits of selected leave roles, which
                                    ' is what the second pass reads.
                                    For SplitIndex As Integer = Shift.Splits.Count - 1 To 0 Step -1
                                        SplitItem = Shift.Splits(SplitIndex)

                                        If Not SelectedLeaveRoles.Contains(SplitItem.Role.Trim) Then
                                            Shift.Splits.RemoveAt(SplitIndex)
                                        End If
                                    Next

                                    If Shift.Splits.Count = 0 Then
                                        ThisRoster.Days.Item(ShiftDate).Shifts.RemoveAt(ShiftIndex)
                                    End If

                                    If Shift.Splits.Count > 0 Then
                                        ' Distinct staff|role keys for this shift, so a shift with
                                        ' two splits of the same role adds one occurrence, not
                                        ' two.
                                        Dim RoleKeys As New List(Of String)

                                        For Each SplitObject In Shift.Splits
                                            RoleName = SplitObject.Role.Trim

                                            RoleKey = StaffCode
                                            RoleKey &= "|" & RoleName

                                            If Not RoleKeys.Contains(RoleKey) Then
                                                RoleKeys.Add(RoleKey)
                                            End If
                                        Next

                                        For Each StaffRole As String In RoleKeys
                                            ' Example: three shifts of one role whose dates
                                            ' GetPeriodDate maps to the same period give one key
                                            ' with a count of 3.
                                            LineDate = GetPeriodDate(ShiftDate)
                                            Key = StaffRole & "|" & LineDate.ToString("ddMMyyyy")

                                            If Not ExceedTotalDic.ContainsKey(Key) Then
                                                ExceedTotalDic.Add(Key, 0)
                                            End If

                                            ExceedTotalDic(Key) += 1
                                        Next

                                        If Not ShiftDateDic.ContainsKey(StaffCode) Then
                                            ShiftDateDic.Add(StaffCode, New SortedList(Of Date, Roster.Shift))
                                        End If

                                        ' A date already held for this person keeps its first
                                        ' shift; a later shift on that date, such as one from
                                        ' another roster, is counted above but not stored.
                                        If Not ShiftDateDic(StaffCode).ContainsKey(ShiftDate) Then
                                            ShiftDateDic(StaffCode).Add(ShiftDate, Shift)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            Next

            ThisSite.Site_PayGroups(Me)
            ThisSite.Site_Accruals_V1(Me, New Date(1900, 1, 1), False)
            ThisSite.Site_Groups_V1(Me).GetPayGroupAt(Now)

            ' The SortedList orders keys as text, so rows come grouped by staff code, then role.
            ' Within that, the ddMMyyyy part sorts by day before month, not in calendar order.
            For Each ExceedKey As String In ExceedTotalDic.Keys

                ' The threshold is inclusive: with the occurrence box at 3, a count of 3 qualifies
                ' and 2 does not.
                If ExceedTotalDic(ExceedKey) >= CSng(txtOccurance.Value) Then
                    ' Splitting on "|" undoes the key built in the first pass: part 0 is the staff
                    ' code, 1 the role, 2 the period date text.
                    StaffCode = Split(ExceedKey, "|")(0)
                    Role = Split(ExceedKey, "|")(1).Trim
                    BuiltDate = Split(ExceedKey, "|")(2)

                    StaffName = ThisSite.FullStaffName(StaffCode, rdSurnameFirstName.Checked, Nothing)
                    Staff = ThisSite.StaffRecord(StaffCode)

                    If Not ThisSite.RestrictDepartments() OrElse ThisSite.AllDepartmentsAccessible() OrElse ThisSite.EmployeeInAllowedDepts(Staff) Then

                        ' Only the first department the person has at this site is shown; having
                        ' none gives an empty string.
                        Department = ""
                        If Staff.SiteInfo(ThisSite.SiteCode).Departments.Count > 0 Then
                            Department = Staff.SiteInfo(ThisSite.SiteCode).Departments(0).ToString
                        End If

                        Code = ThisSite.AccrualCodeForRole(Me, Staff.PayGroup, Role)
                        ' The balance is read as at now, not at the end of the report range, so
                        ' every row for this person and role shows the same current figure.
                        AccrualValue = ThisSite.AccrualBalanceForRole(Me, StaffCode, Role, Now)

                        If ShiftDateDic.ContainsKey(StaffCode) Then

                            ' Walks every kept date for this person and keeps only those whose
                            ' period text matches this key's, so each qualifying key lists just
                            ' the shifts of its own period.
                            For Each pDate As Date In ShiftDateDic(StaffCode).Keys
                                TotalHours = 0
                                LineDate = GetPeriodDate(pDate)

                                If LineDate.ToString("ddMMyyyy") = BuiltDate Then
                                    InProgress = False

                                    ' Splits of other selected roles on the same shift are walked
                                    ' but add nothing.
                                    For Each SplitObject In ShiftDateDic(StaffCode)(pDate).Splits
                                        RoleName = SplitObject.Role.Trim

                                        StartTime = New TimeSpan(CInt(SplitObject.StartTime.Hour), CInt(SplitObject.StartTime.Minute), 0)
                                        EndTime = New TimeSpan(CInt(SplitObject.EndTime.Hour), CInt(SplitObject.EndTime.Minute), 0)

                                        Duration = EndTime - StartTime
                                        ' An end before the start is taken as running past
                                        ' midnight: 22:00 to 06:00 gives minus 16 hours, plus one
                                        ' day is 8 hours. Equal times give zero.
                                        If Duration < TimeSpan.Zero Then Duration = Duration.Add(TimeSpan.FromDays(1))

                                        ' HoursWorked holds minutes; both AddRow calls divide by
                                        ' 60, so 480 minutes shows as 8 hours.
                                        HoursWorked = Duration.TotalMinutes

                                        ' Only splits of this role are summed and give the summary
                                        ' row its first and last split.
                                        If RoleName = Role Then
                                            If Not InProgress Then FirstSplit = CType(SplitObject, Roster.Split)
                                            LastSplit = CType(SplitObject, Roster.Split)
                                            InProgress = True
                                            TotalHours += HoursWorked
                                        End If

                                        ' With show shifts ticked, each matching split is its own
                                        ' row with its own times and hours, and no summary row
                                        ' follows.
                                        If chkShowShifts.Checked Then
                                            If RoleName = Role Then
                                                AddRow(ThisSite.SiteName(), StaffName, Staff.PayGroup, Department, Role, Code, AccrualValue, BuiltDate,
                                                       pDate, StartTime, EndTime, HoursWorked / 60, StaffCode, ThisSite.SiteCode)
                                            End If
                                        End If
                                    Next

                                    ' The summary span can cover gaps between splits while its
                                    ' hours sum only the splits: 09:00-12:00 and 13:00-17:00 show
                                    ' 09:00 to 17:00 with 7 hours. First and last come from list
                                    ' order, not from time.
                                    If Not chkShowShifts.Checked And InProgress Then
                                        ' The summary row runs from the start of the first
                                        ' split of this role to the end of its last one.
                                        StartTime = New TimeSpan(FirstSplit.StartTime.Hour, FirstSplit.StartTime.Minute, 0)
                                        EndTime = New TimeSpan(LastSplit.EndTime.Hour, LastSplit.EndTime.Minute, 0)

                                        AddRow(ThisSite.SiteName(), StaffName, Staff.PayGroup, Department, Role, Code, AccrualValue, BuiltDate,
                                               pDate, StartTime, EndTime, TotalHours / 60, StaffCode, ThisSite.SiteCode)
                                    End If
                                End If
                            Next
                        Else
                            AddRow(ThisSite.SiteName(), StaffName, Staff.PayGroup, Department, Role, Code, AccrualValue, BuiltDate,
                                   DBNull.Value, DBNull.Value, DBNull.Value, 0, StaffCode, ThisSite.SiteCode)
                        End If
                    End If
                End If
            Next
        End Sub
    End Class
End Namespace
