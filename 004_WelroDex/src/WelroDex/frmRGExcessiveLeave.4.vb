' Builds the rows of an excessive-leave report for one site by counting each staff member's leave
' days per role and pay period. GetLeaveBookings loads leave for the chosen date range and drops
' any staff excluded by department access or termination. It then strips splits whose roles were
' not selected and tallies the remaining days in RoleCount under a "staff,role,period" key. Each
' key whose tally reaches the occurrence threshold is split back into its parts and written out
' through AddRow, one row per split or one per day. The pruned leave lists kept in LeaveList feed
' those rows.
Imports WelroDex._comodFiles
Imports ObsaTo
Namespace WelroDex
Partial Public Class frmRGExcessiveLeave
    Inherits frmRGBaseReport

    Public Sub GetLeaveBookings(ByVal ThisSite As clsSiteFiles)
        Dim Leave As clLeave
        ' The leave object returned here is pruned in place further down, so its requests and
        ' splits end up holding only selected roles.
        Leave = ThisSite.Site_Leave_V1(dtpStartDate.Value, dtpEndDate.Value)
        ' Dummy-site adjustment is used when subsites are reported separately, or whenever this
        ' location is the payroll bureau of a centralised setup, whatever the checkbox says.
        Dim adjustForDummySites As Boolean = _siteSelection.chkReportAsSubsites.Checked AndAlso GarviDex.PrintSubSitesSeperatelty
        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            adjustForDummySites = True
        End If
        If adjustForDummySites Then
            Leave = DirectCast(ThisSite.AdjustForDummysites_FromCentralised(Leave), clLeave)
        End If
        ' Staff list and site name are loaded before the loop, which depends on FullStaffName and
        ' StaffRecord.
        ThisSite.Site_Stafflist()
        ThisSite.SiteName()
        Dim RoleCount As New SortedList(Of String, Single)
        Dim LeaveList As New SortedList(Of String, List(Of clLeave.clLeaveReq))
        For Each Itm As clLeave.Entry In Leave.Items
            Dim thisStaffCode As String = Itm.StaffCode
            ThisSite.FullStaffName(thisStaffCode, rdSurnameFirstName.Checked, Nothing)
            Dim thisPerson As ObsaTo.Core.StaffListItem = DirectCast(ThisSite.StaffRecord(thisStaffCode), ObsaTo.Core.StaffListItem)
            ' Staff outside the user's allowed departments are skipped only when department
            ' restriction is on and not every department is accessible.
            If ThisSite.RestrictDepartments() AndAlso Not ThisSite.AllDepartmentsAccessible() AndAlso Not ThisSite.EmployeeInAllowedDepts(thisPerson) Then Continue For
            ' Terminated staff are skipped unless chkShowTerminated is ticked, and staff without a
            ' termination date always pass.
            If Not ((thisPerson.TerminationDate.Set And chkShowTerminated.Checked) Or Not thisPerson.TerminationDate.Set) Then Continue For

            ' Both loops run backwards, so RemoveAt never shifts an index that has still to be
            ' visited.
            For r As Integer = Itm.LeaveReqs.Count - 1 To 0 Step -1
                Dim thisReq As clLeave.clLeaveReq = Itm.LeaveReqs(r)
                For x As Integer = thisReq.Splits.Count - 1 To 0 Step -1
                    Dim thisSplit As clLeave.clSplit = thisReq.Splits(x)
                    If Not SelectedLeaveRoles.Contains(thisSplit.Role) Then
                        thisReq.Splits.RemoveAt(x)
                    End If
                Next
                ' A request left with no selected-role splits is removed, so Itm.LeaveReqs.Count
                ' below counts only days with relevant leave.
                If thisReq.Splits.Count = 0 Then
                    Itm.LeaveReqs.RemoveAt(r)
                End If
            Next

            If Itm.LeaveReqs.Count > 0 Then
                Dim wrkMins As New SortedList(Of String, Single)
                For Each LeaveEntry As clLeave.clLeaveReq In Itm.LeaveReqs
                    ' roles holds each distinct "staff,role" pair for this one request. A day with
                    ' three splits of the same role therefore counts once, not three times.
                    Dim roles As New List(Of String)

                    For Each Split As clLeave.clSplit In LeaveEntry.Splits
                        Dim ThisRole As String = Trim(Split.Role)
                        Dim thisStartTime As New TimeSpan(Split.Span.StartTime.Hour, Split.Span.StartTime.Minute, 0)
                        Dim thisSplitLength As TimeSpan = New TimeSpan(Split.Span.EndTime.Hour, Split.Span.EndTime.Minute, 0) - thisStartTime
                        Dim thisSplitMins As Double = thisSplitLength.TotalMinutes
                        Dim thisDateRoleTime As String = LeaveEntry.Date.ToString("d/M/yy") & Chr(44) & ThisRole
                        If Not wrkMins.ContainsKey(thisDateRoleTime) Then
                            wrkMins.Add(thisDateRoleTime, 0)
                        End If
                        wrkMins(thisDateRoleTime) = CSng(wrkMins(thisDateRoleTime) + thisSplitMins)
                        Dim thisStaffRole As String = thisStaffCode
                        thisStaffRole = thisStaffRole & Chr(44) & ThisRole
                        If Not roles.Contains(thisStaffRole) Then
                            roles.Add(thisStaffRole)
                        End If
                    Next
                    For Each key As String In roles
                        ' Each pair gets the period date appended in the "d/M/yy" form, so
                        ' RoleCount counts leave days per staff, role and period. For example,
                        ' four leave days of one role in one period give that key a count of 4.
                        key = key & Chr(44) & GetPeriodDate(LeaveEntry.Date).ToString("d/M/yy")
                        If Not RoleCount.ContainsKey(key) Then
                            RoleCount.Add(key, 0)
                        End If
                        RoleCount(key) += 1
                    Next
                Next
                ' If the same staff code comes up in a later entry, the first entry's requests
                ' stay in LeaveList, although RoleCount still gathers days from both.
                If Not LeaveList.ContainsKey(thisStaffCode) Then
                    LeaveList.Add(thisStaffCode, Itm.LeaveReqs)
                End If
            End If
        Next
        ' Pay groups, accruals and groups are loaded here because AccrualCodeForRole and
        ' AccrualBalanceForRole below rely on them.
        ThisSite.Site_PayGroups_V1(Me)
        ThisSite.Site_Accruals_V1(Me, New DateTime(1900, 1, 1), False)
        ThisSite.Site_Groups_V1(Me).At(Now)
        For Each StaffRoleDate As String In RoleCount.Keys
            ' Only keys whose day count is at least the occurrence value reach the report. With a
            ' threshold of 3, a count of 2 is dropped and a count of 3 is kept.
            If RoleCount(StaffRoleDate) >= CSng(txtOccurance.Value) Then
                ' The key is split on commas in the same order it was built: staff code, role,
                ' then period date.
                Dim thisStaffCode As String = Split(StaffRoleDate, Chr(44))(0)
                Dim thisRole As String = Trim(Split(StaffRoleDate, Chr(44))(1))
                Dim thisPeriod As String = Split(StaffRoleDate, Chr(44))(2)
                Dim staffName As String = ThisSite.FullStaffName(thisStaffCode, rdSurnameFirstName.Checked, Nothing)
                Dim thisPerson As ObsaTo.Core.StaffListItem = DirectCast(ThisSite.StaffRecord(thisStaffCode), ObsaTo.Core.StaffListItem)
                If Not ThisSite.RestrictDepartments() OrElse ThisSite.AllDepartmentsAccessible() OrElse ThisSite.EmployeeInAllowedDepts(thisPerson) Then
                    Dim thisThisDept As String = ""
                    ' Only the person's first department at this site is reported, and the column
                    ' is left empty when they have none.
                    If thisPerson.SiteInfo(ThisSite.SiteCode).Departments.Count > 0 Then
                        thisThisDept = thisPerson.SiteInfo(ThisSite.SiteCode).Departments(0).ToString()
                    End If
                    Dim thisPayGroup As String = ThisSite.AccrualCodeForRole(Me, thisPerson.PayGroup, thisRole)
                    ' The accrual balance is taken as at Now, not at the report period, and every
                    ' row for this staff member and role repeats it.
                    Dim units As Single = ThisSite.AccrualBalanceForRole(Me, thisStaffCode, thisRole, Now)
                    If Not LeaveList.ContainsKey(thisStaffCode) Then
                        ' With no stored leave list the row carries nulls for date and times and
                        ' zero hours, so the staff member and role still appear.
                        AddRow(ThisSite.SiteName(), staffName, thisPerson.PayGroup, thisThisDept, Trim(thisRole), thisPayGroup, units, thisPeriod, DBNull.Value, DBNull.Value, DBNull.Value, 0, thisStaffCode, ThisSite.SiteCode)
                    Else
                        For Each LeaveEntry As clLeave.clLeaveReq In LeaveList(thisStaffCode)
                            Dim thisdate As Date = LeaveEntry.Date
                            Dim totalMins As Single = 0
                            Dim thisendrosterdate As Date = GetPeriodDate(LeaveEntry.Date)
                            ' Only requests in the period named by the key are written out. The
                            ' comparison works on strings, so it must use the same "d/M/yy" format
                            ' as the key.
                            If thisendrosterdate.ToString("d/M/yy") = thisPeriod Then
                                Dim thissplitlic As Boolean = False
                                Dim firstSplit As clPeriod = Nothing
                                Dim lastSplit As clPeriod = Nothing
                                For Each splt As clLeave.clSplit In LeaveEntry.Splits
                                    Dim spltRole As String = splt.Role.Trim()
                                    Dim spltStart As New TimeSpan(splt.Span.StartTime.Hour, splt.Span.StartTime.Minute, 0)
                                    Dim spltEnd As New TimeSpan(splt.Span.EndTime.Hour, splt.Span.EndTime.Minute, 0)
                                    Dim length As TimeSpan = spltEnd - spltStart
                                    ' A split that crosses midnight has an end before its start
                                    ' and gets a day added, so 22:00-06:00 gives -16 hours plus
                                    ' 24, which is 8 hours.
                                    If length < TimeSpan.Zero Then length = length.Add(TimeSpan.FromDays(1))
                                    Dim dblLength As Double = length.TotalMinutes
                                    If spltRole = thisRole Then
                                        ' firstSplit is set only on the first matching split,
                                        ' while lastSplit is overwritten on each one, so their
                                        ' order follows LeaveEntry.Splits.
                                        If Not thissplitlic Then firstSplit = splt.Span
                                        lastSplit = splt.Span
                                        thissplitlic = True
                                        ' Only splits of thisRole are added, so the per-day hours
                                        ' exclude other selected roles.
                                        totalMins = CSng(totalMins + dblLength)
                                    End If
                                    ' With shifts shown, each split of the role becomes its own
                                    ' row with its own hours, and the per-day summary row below is
                                    ' not written.
                                    If chkShowShifts.Checked Then
                                        If spltRole = thisRole Then
                                            AddRow(ThisSite.SiteName(), staffName, thisPerson.PayGroup, thisThisDept, Trim(thisRole), thisPayGroup, units, thisPeriod, thisdate, spltStart, spltEnd, dblLength / 60, thisStaffCode, ThisSite.SiteCode)
                                        End If
                                    End If
                                Next
                                If Not chkShowShifts.Checked And thissplitlic Then
                                    ' The start comes from the first split of thisRole and the finish
                                    ' from its last. With splits 9:00-12:00 and 13:00-17:00, the row shows
                                    ' 9:00-17:00 but 7 hours, because the hours come from
                                    ' totalMins.
                                    Dim startTime As TimeSpan = New TimeSpan(firstSplit.StartTime.Hour, firstSplit.StartTime.Minute, 0)
                                    Dim finishTime As TimeSpan = New TimeSpan(lastSplit.EndTime.Hour, lastSplit.EndTime.Minute, 0)
                                    AddRow(ThisSite.SiteName(), staffName, thisPerson.PayGroup, thisThisDept, Trim(thisRole), thisPayGroup, units, thisPeriod, thisdate, startTime, finishTime, totalMins / 60, thisStaffCode, ThisSite.SiteCode)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub
End Class
End Namespace
