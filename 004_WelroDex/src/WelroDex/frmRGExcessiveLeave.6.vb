' Builds an excessive-leave report for one site: it reads the site's timesheets for the chosen
' date range, drops every split whose role is not a selected leave role, counts leave per staff
' member, role and period, and writes report rows only for counts that reach the occurrence limit.
' The first pass fills LeaveCounts and StaffLeaveDays, and the second pass reads both to produce
' rows. Rows are either one per matching split or one summary per day, depending on chkShowShifts.
' The timesheet objects are edited in place as splits and empty shifts are removed.
Namespace WelroDex
Partial Public Class frmRGExcessiveLeave
    Inherits frmRGBaseReport


    Public Sub GetLeaveTimeSheet(ByVal ThisSite As clsSiteFiles)

        Dim TimeSheets As List(Of ObsaTo.Core.Timesheet)
        Dim AdjustSites As Boolean
        ' Keyed by "StaffCode~Role~PeriodText"; the value is the number of shifts in that period
        ' holding at least one split of that role.
        Dim LeaveCounts As SortedList(Of String, Single)
        ' Per staff code, the leave shift kept for each date, so the second pass can rebuild times
        ' for any period and role.
        Dim StaffLeaveDays As SortedList(Of String, SortedList(Of Date, ObsaTo.Core.Timesheet.Shift))

        ThisSite.Site_StaffList()
        TimeSheets = ThisSite.Site_ListOfTimeSheets(Me, dtpStartDate.Value, dtpEndDate.Value, False, False, False)

        ' Sites are remapped when subsites are reported separately and the setting allows it, or
        ' always when this location is the payroll bureau of a centralised setup.
        If _siteSelection.chkReportAsSubsites.Checked Then
            AdjustSites = _comodFiles.GarviDex.PrintSubSitesSeperatelty
        Else
            AdjustSites = False
        End If

        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                AdjustSites = True
            End If
        End If

        If AdjustSites Then
            For c As Integer = 0 To TimeSheets.Count - 1
                ' Each list entry is replaced by the adjusted timesheet, so later code sees only
                ' the remapped versions.
                TimeSheets(c) = ThisSite.AdjustForDummysites_FromCentralised(TimeSheets(c))
            Next
        End If

        ThisSite.SiteName()

        LeaveCounts = New SortedList(Of String, Single)
        StaffLeaveDays = New SortedList(Of String, SortedList(Of Date, ObsaTo.Core.Timesheet.Shift))

        '--- build a list of leave occurrences per staff member, role and period
        For Each Timesheet As ObsaTo.Core.Timesheet In TimeSheets

            ' Dates are generated from StartDate by offset, and dates with no entry in Days are
            ' skipped by the ContainsKey test.
            Dim LastDayOfMonth As Integer = Timesheet.Days.Count - 1

            For DayCounter As Integer = 0 To LastDayOfMonth

                Dim RosteredDate As Date = Timesheet.StartDate.AddDays(DayCounter)

                If Timesheet.Days.Items.ContainsKey(RosteredDate) Then

                    ' Runs backwards so RemoveAt on a shift does not shift the indexes still to be
                    ' visited.
                    For ShiftCounter As Integer = Timesheet.Days(RosteredDate).Shifts.Count - 1 To 0 Step -1

                        '--- Dimension the day
                        Dim day As ObsaTo.Core.Timesheet.Shift = Timesheet.Days(RosteredDate).Shifts(ShiftCounter)

                        Dim StaffCode As String = day.StaffCode
                        ThisSite.FullStaffName(StaffCode, rdSurnameFirstName.Checked, Nothing)
                        Dim staff As ObsaTo.Core.StaffListItem = ThisSite.StaffRecord(StaffCode)

                        If ThisSite.RestrictDepartments() Then
                            If Not ThisSite.AllDepartmentsAccessible() Then
                                ' Continue For moves on to the next shift, so staff outside the
                                ' allowed departments are neither counted nor edited.
                                If Not ThisSite.EmployeeInAllowedDepts(staff) Then Continue For
                            End If
                        End If

                        ' And binds tighter than Or, so staff without a termination date always
                        ' pass, while terminated staff pass only when chkShowTerminated is ticked.
                        If staff.TerminationDate.Set And chkShowTerminated.Checked Or Not staff.TerminationDate.Set Then

                            '--- keep only the selected leave roles
                            For SplitCounter As Integer = day.Splits.Count - 1 To 0 Step -1
                                Dim spl As ObsaTo.Core.Timesheet.Split = day.Splits(SplitCounter)
                                ' Role is trimmed before matching; removal changes the shared
                                ' Splits list, which is why this loop also runs backwards.
                                If Not SelectedLeaveRoles.Contains(spl.Role.Trim) Then
                                    day.Splits.RemoveAt(SplitCounter)
                                End If
                            Next

                            If day.Splits.Count = 0 Then
                                ' The shift leaves the timesheet, but day still holds it, so the
                                ' check below sees the same empty split list and skips it.
                                Timesheet.Days(RosteredDate).Shifts.RemoveAt(ShiftCounter)
                            End If

                            If day.Splits.Count > 0 Then

                                Dim Leavelist As New List(Of String)

                                ' Leavelist removes duplicates within one shift: two splits of the
                                ' same role count once, while two separate shifts on one date
                                ' count twice.
                                For Each SplitItem As Object In day.Splits
                                    Dim LeaveRole As Object = SplitItem.Role
                                    Dim LeaveKey As String = StaffCode
                                    LeaveKey &= "~" & LeaveRole
                                    If Not Leavelist.Contains(LeaveKey) Then
                                        Leavelist.Add(LeaveKey)
                                    End If
                                Next

                                For Each LeaveKey As String In Leavelist
                                    Dim CountKey As String = LeaveKey & "~" & GetPeriodDate(RosteredDate).ToString(StringTable.StringTable.GetMessageText(523812))
                                    If Not LeaveCounts.ContainsKey(CountKey) Then
                                        LeaveCounts.Add(CountKey, 0.0F)
                                    End If
                                    ' For example, three shifts in one period with a given leave
                                    ' role leave that key at 3.
                                    LeaveCounts(CountKey) += 1.0F
                                Next

                                If Not StaffLeaveDays.ContainsKey(StaffCode) Then
                                    StaffLeaveDays.Add(StaffCode, New SortedList(Of Date, ObsaTo.Core.Timesheet.Shift))
                                End If

                                ' Only the first shift met for a date is stored, and it keeps its
                                ' filtered split list.
                                If Not StaffLeaveDays(StaffCode).ContainsKey(RosteredDate) Then
                                    StaffLeaveDays(StaffCode).Add(RosteredDate, day)
                                End If

                            End If

                        End If

                    Next

                End If

            Next

        Next

        ThisSite.Site_PayGroups(Me)
        ThisSite.Site_Accruals_V1(Me, #1/1/1900#, False)
        ThisSite.Site_Groups_V1(Me).At(Now)

        '--- report the occurrences that reach the limit
        For Each LeaveKey As String In LeaveCounts.Keys

            ' With a limit of 3, a key counted twice is skipped and a key counted three times is
            ' reported.
            If LeaveCounts(LeaveKey) < CSng(txtOccurance.Value) Then Continue For

            ' The key is split on "~" into the same three parts, in the same order, as it was
            ' built above.
            Dim StaffCode As String = Split(LeaveKey, "~", -1, CompareMethod.Binary)(0)
            Dim Role As String = Split(LeaveKey, "~", -1, CompareMethod.Binary)(1)
            Dim PeriodText As String = Split(LeaveKey, "~", -1, CompareMethod.Binary)(2)
            Dim FullName As String = ThisSite.FullStaffName(StaffCode, rdSurnameFirstName.Checked, Nothing)
            Dim staff As ObsaTo.Core.StaffListItem = ThisSite.StaffRecord(StaffCode)

            Dim _PayGroup As String = ""
            ' The first department held at this site serves as the report's department value, or
            ' an empty string when there is none.
            If staff.SiteInfo(ThisSite.SiteCode).Departments.Count > 0 Then
                _PayGroup = CStr(staff.SiteInfo(ThisSite.SiteCode).Departments(0))
            End If

            Dim tmpRole As String = ThisSite.AccrualCodeForRole(Me, staff.PayGroup, Role)
            ' The balance is taken as of the current time, not the report's end date.
            Dim tmpBalance As Single = ThisSite.AccrualBalanceForRole(Me, StaffCode, Role, Now)

            If ThisSite.RestrictDepartments() Then
                If Not ThisSite.AllDepartmentsAccessible() Then
                    If Not ThisSite.EmployeeInAllowedDepts(staff) Then Continue For
                End If
            End If

            If StaffLeaveDays.ContainsKey(StaffCode) Then

                For Each LeaveDate As Date In StaffLeaveDays(StaffCode).Keys

                    Dim myStartDate As Date = LeaveDate
                    Dim TotalLeave As Single = 0

                    ' Only dates whose formatted period text equals the key's period are included,
                    ' so each reported key lists only its own period's days.
                    If GetPeriodDate(LeaveDate).ToString(StringTable.StringTable.GetMessageText(523812)) = PeriodText Then

                        Dim RoleFound As Boolean = False
                        Dim splte As ObsaTo.Core.Timesheet.Split = Nothing
                        Dim splLast As ObsaTo.Core.Timesheet.Split = Nothing

                        For Each SplitItem As Object In StaffLeaveDays(StaffCode)(LeaveDate).Splits

                            Dim SplitRole As Object = SplitItem.Role
                            Dim StartTime As New TimeSpan(CInt(SplitItem.StartTime.Hour), CInt(SplitItem.StartTime.Minute), 0)
                            Dim FinishTime As New TimeSpan(CInt(SplitItem.EndTime.Hour), CInt(SplitItem.EndTime.Minute), 0)
                            Dim Worked As TimeSpan = FinishTime - StartTime
                            ' A split that ends past midnight gets a day added, so 22:00 to 06:00
                            ' gives -16 hours plus 24, which is 480 minutes.
                            If Worked < TimeSpan.Zero Then Worked = Worked.Add(TimeSpan.FromDays(1))
                            Dim WorkedMinutes As Double = Worked.TotalMinutes

                            ' The day total adds only the splits of this role.
                            If SplitRole = Role Then
                                If Not RoleFound Then splte = CType(SplitItem, ObsaTo.Core.Timesheet.Split)
                                splLast = CType(SplitItem, ObsaTo.Core.Timesheet.Split)
                                RoleFound = True
                                TotalLeave = CSng(TotalLeave + WorkedMinutes)
                            End If

                            If chkShowShifts.Checked Then
                                If SplitRole = Role Then
                                    AddRow(ThisSite.SiteName(), FullName, staff.PayGroup, _PayGroup, Role, tmpRole, tmpBalance, PeriodText,
                                           myStartDate, StartTime, FinishTime, WorkedMinutes / 60,
                                           StaffCode, ThisSite.SiteCode)
                                End If
                            End If

                        Next

                        ' A summary row is written only for days that include this role. It runs
                        ' from the start of this role's first split to the finish of its last.
                        If Not chkShowShifts.Checked And RoleFound Then
                            Dim Lv_Start As New TimeSpan(splte.StartTime.Hour, splte.StartTime.Minute, 0)
                            Dim Lv_Finish As New TimeSpan(splLast.EndTime.Hour, splLast.EndTime.Minute, 0)
                            ' For example, splits of 08:00–12:00 and 13:00–17:00 give one row from
                            ' 08:00 to 17:00 with 480 / 60 = 8 hours, and the lunch gap is not
                            ' counted.
                            AddRow(ThisSite.SiteName(), FullName, staff.PayGroup, _PayGroup, Role, tmpRole, tmpBalance, PeriodText,
                                   myStartDate, Lv_Start, Lv_Finish, TotalLeave / 60,
                                   StaffCode, ThisSite.SiteCode)
                        End If

                    End If

                Next

            Else

                ' Writes a row with the date and times set to DBNull and zero hours.
                AddRow(ThisSite.SiteName(), FullName, staff.PayGroup, _PayGroup, Role, tmpRole, tmpBalance, PeriodText,
                       DBNull.Value, DBNull.Value, DBNull.Value, 0,
                       StaffCode, ThisSite.SiteCode)

            End If

        Next

    End Sub

End Class
End Namespace
