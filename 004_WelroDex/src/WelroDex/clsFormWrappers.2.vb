' Builds a report of mobile-only clock times for one site and period by pairing each staff
' member's clock-ins with their clock-outs, then passing each pair to AddLeaveRow.
' GetDataFromClockTimes first gathers the pairs as Roster.Split objects in a sorted dictionary
' keyed by staff id, formatted day, department and role. It then walks that dictionary in key
' order to format times, work out minutes and emit rows. The period is read from SrPeriodSel and
' the staff filter from SRStaffSel. Nothing is gathered unless RosterHelpers.TryLoadAccount
' succeeds, but the form is unlocked at the end either way.
Imports CompilerShims
Imports RosterQueries
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0

Namespace WelroDex
    Partial Public Class clsFormWrappers

        Partial Public Class frmRGClockOnDepartmentandRoleMobileOnly
            Inherits frmRGClockOnDeptandRole

            ''' <summary>
            ''' ThisSiteInfo supplies both the clock times and the staff list. SiteCode is used for
            ''' loading the account, for the visibility check and for formatting names when output
            ''' is written.
            ''' </summary>
            Public Overrides Sub GetDataFromClockTimes(SiteCode As String, ByVal ThisSiteInfo As clsSiteFiles)

                Dim Username As String = Cloud.Session.modSession.Username
                Dim AccountLoaded As Boolean = RosterHelpers.TryLoadAccount(SiteCode)
                ' The selected staff list is read once here and then passed to every visibility
                ' check in the collection loop.
                Dim FilteredStaffList As SortedList(Of String, List(Of String)) = SRStaffSel.SelectedStaff
                Dim TheseResults As SortedList(Of String, List(Of Roster.Split))
                Dim AllMobileClockTimes As List(Of ClockTimes)
                Dim PrintSubSitesSeperately As Boolean
                Dim SiteName As String
                Dim q As Integer
                Dim MobileClockTimesForSite As ClockTimes
                Dim x As Integer
                Dim DayId As DateTime
                Dim cb As Integer
                Dim EntryClockTimes As ClockTimes.Entry
                Dim db As Integer
                Dim ClockIns As List(Of ClockTimes.ClockTime)
                Dim ClockOuts As List(Of ClockTimes.ClockTime)
                Dim ThisClockTime As ClockTimes.ClockTime
                Dim NextClockTime As ClockTimes.ClockTime
                Dim ClockTimeToCompare As ClockTimes.ClockTime
                Dim NextClockTimeCopy As ClockTimes.ClockTime
                Dim CompareClockTimeCopy As ClockTimes.ClockTime
                Dim StaffId As String
                Dim DefaultDepartment As String
                Dim FirstMobileClockTime As ClockTimes.ClockTime
                Dim LastMobileClockTime As ClockTimes.ClockTime
                Dim Department As String
                Dim ClockedIntoRole As String
                Dim ThisSplit As Roster.Split
                Dim StaffKey As String
                Dim TimePart As String
                Dim Allocation As String
                Dim wb As Integer
                Dim entry As String
                Dim EntryStaffId As String
                Dim EntryDay As String
                Dim ThisStaffListItem As StaffListItem
                Dim Index As Integer
                Dim StaffFullName As String
                Dim Dept As String
                Dim Role As String
                Dim StartTime As String
                Dim EndTime As String
                Dim DifferenceInMinutes As Integer
                Dim ClockStaffListItem As StaffListItem

                If AccountLoaded Then
                    ' Keys take the form "staffId~day~department~role". Each key maps to every
                    ' split that shares those four parts.
                    TheseResults = New SortedList(Of String, List(Of Roster.Split))
                    AllMobileClockTimes = ThisSiteInfo.Site_ListOfMobileOnlyClockTimes(SrPeriodSel.dtpStart.Value, SrPeriodSel.dtpEnd.Value)
                    ' Sub-sites are reported separately only when both the form's checkbox and the
                    ' site setting are on.
                    PrintSubSitesSeperately = CType(GetReportAsSubsitesCheckBox(SRSites), CheckBox).Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
                    ' A location that is the centralised payroll bureau always separates
                    ' sub-sites, whatever the checkbox says.
                    If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        PrintSubSitesSeperately = True
                    End If
                    If PrintSubSitesSeperately Then
                        ' The clock times go through AdjustForDummySites only when sub-sites are
                        ' separated.
                        AllMobileClockTimes = CType(AdjustForDummySites(ThisSiteInfo, AllMobileClockTimes), List(Of ClockTimes))
                    End If
                    ThisSiteInfo.Site_Stafflist()

                    'mobile-only-start
                    For q = 0 To AllMobileClockTimes.Count - 1
                        MobileClockTimesForSite = AllMobileClockTimes(q)
                        For x = 0 To MobileClockTimesForSite.Days.Count - 1
                            DayId = MobileClockTimesForSite.Days.Keys(x)
                            ' Days from the start date through one day past the end date are
                            ' accepted, both ends inclusive. For a period of the 1st to the 7th,
                            ' days 1 to 8 are collected. The output loop later drops the 8th.
                            If DayId >= SrPeriodSel.dtpStart.Value.Date AndAlso DayId <= SrPeriodSel.dtpEnd.Value.Date.AddDays(1) Then
                                For cb = 0 To MobileClockTimesForSite.Days(DayId).Entries.Count - 1
                                    EntryClockTimes = MobileClockTimesForSite.Days(DayId).Entries(cb)
                                    db = 0
                                    ClockIns = New List(Of ClockTimes.ClockTime)
                                    ClockOuts = New List(Of ClockTimes.ClockTime)
                                    ' A Do While loop is used instead of For because one pass can
                                    ' consume two times, a clock-in and the clock-out that follows
                                    ' it. In that case db moves forward twice.
                                    Do While db <= EntryClockTimes.Times.Count - 1
                                        ThisClockTime = EntryClockTimes.Times(db)
                                        NextClockTime = Nothing
                                        ' A clock-in adds a Nothing placeholder to ClockOuts, so
                                        ' both lists stay the same length and index db in one
                                        ' matches index db in the other.
                                        If ThisClockTime.IsClockIn Then
                                            ClockIns.Add(ThisClockTime)
                                            ClockOuts.Add(NextClockTime)
                                            If db + 1 <= EntryClockTimes.Times.Count - 1 Then
                                                NextClockTime = EntryClockTimes.Times(db + 1)
                                                ClockTimeToCompare = Nothing
                                                If db + 2 <= EntryClockTimes.Times.Count - 1 Then
                                                    ClockTimeToCompare = EntryClockTimes.Times(db + 2)
                                                    ' This handles a clock-in followed by a clock-out at
                                                    ' the very same time. The two are swapped so the
                                                    ' clock-out comes first. For example, in 09:00, in
                                                    ' 12:00, out 12:00 becomes in 09:00, out 12:00, in
                                                    ' 12:00. That gives the pairs 09:00 to 12:00 and
                                                    ' then an open 12:00 clock-in.
                                                    If ClockTimeToCompare.Time = NextClockTime.Time AndAlso NextClockTime.IsClockIn AndAlso Not ClockTimeToCompare.IsClockIn Then
                                                        ' Both records are cloned before either is
                                                        ' overwritten. The second With block needs the
                                                        ' original values of position db + 1, which the
                                                        ' first block has already replaced.
                                                        NextClockTimeCopy = _comodMain.Clone(Of ClockTimes.ClockTime)(EntryClockTimes.Times(db + 1))
                                                        CompareClockTimeCopy = _comodMain.Clone(Of ClockTimes.ClockTime)(EntryClockTimes.Times(db + 2))
                                                        With EntryClockTimes.Times(db + 1)
                                                            .ClockedIntoRole = CompareClockTimeCopy.ClockedIntoRole
                                                            .Department = CompareClockTimeCopy.Department
                                                            .GPSxTimes100000 = CompareClockTimeCopy.GPSxTimes100000
                                                            .GPSyTimes100000 = CompareClockTimeCopy.GPSyTimes100000
                                                            .IsAdded = CompareClockTimeCopy.IsAdded
                                                            .IsClockIn = CompareClockTimeCopy.IsClockIn
                                                            .IsMobile = CompareClockTimeCopy.IsMobile
                                                            .IsMobileManual = CompareClockTimeCopy.IsMobileManual
                                                            .LocID = CompareClockTimeCopy.LocID
                                                            .MobileManualLocation = CompareClockTimeCopy.MobileManualLocation
                                                            .MobileTimeDiffMins = CompareClockTimeCopy.MobileTimeDiffMins
                                                            .Time = CompareClockTimeCopy.Time
                                                        End With
                                                        With EntryClockTimes.Times(db + 2)
                                                            .ClockedIntoRole = NextClockTimeCopy.ClockedIntoRole
                                                            .Department = NextClockTimeCopy.Department
                                                            .GPSxTimes100000 = NextClockTimeCopy.GPSxTimes100000
                                                            .GPSyTimes100000 = NextClockTimeCopy.GPSyTimes100000
                                                            .IsAdded = NextClockTimeCopy.IsAdded
                                                            .IsClockIn = NextClockTimeCopy.IsClockIn
                                                            .IsMobile = NextClockTimeCopy.IsMobile
                                                            .IsMobileManual = NextClockTimeCopy.IsMobileManual
                                                            .LocID = NextClockTimeCopy.LocID
                                                            .MobileManualLocation = NextClockTimeCopy.MobileManualLocation
                                                            .MobileTimeDiffMins = NextClockTimeCopy.MobileTimeDiffMins
                                                            .Time = NextClockTimeCopy.Time
                                                        End With
                                                    End If
                                                End If
                                                ' NextClockTime refers to the object at db + 1, so
                                                ' after a swap it now reads as a clock-out and is
                                                ' consumed here. If it is a clock-in, the
                                                ' placeholder stays Nothing and the next pass starts
                                                ' a new pair from it. For example, in, in, out gives
                                                ' the pairs (in, Nothing) and (in, out).
                                                If Not NextClockTime.IsClockIn Then
                                                    db += 1
                                                    ClockOuts(ClockOuts.Count - 1) = NextClockTime
                                                End If
                                            End If
                                        Else
                                            ' A clock-out with no clock-in before it becomes a
                                            ' pair with a Nothing start.
                                            ClockIns.Add(Nothing)
                                            ClockOuts.Add(ThisClockTime)
                                        End If
                                        db += 1
                                    Loop

                                    ' Both lists grow together, so this test only skips entries
                                    ' that have no times at all.
                                    If ClockIns.Count > 0 AndAlso ClockOuts.Count > 0 Then
                                        StaffId = CStr(EntryClockTimes.StaffId)
                                        ClockStaffListItem = CType(GetStaffRecord(ThisSiteInfo, StaffId), StaffListItem)
                                        ' The entry is kept if departments are not restricted, if
                                        ' every department is accessible, or if the employee
                                        ' belongs to an allowed department.
                                        If Not RestrictsDepartments(ThisSiteInfo) OrElse ThisSiteInfo.AllDepartmentsAccessible() OrElse IsEmployeeInAllowedDepartments(ThisSiteInfo, ClockStaffListItem) Then
                                            _StaffListItem.modAPIStaffListItem.FullName(ThisSiteInfo.SiteCode, ClockStaffListItem, IsChecked(GetSurnameFirstNameRadio2(Me)), False, _comodMain.UsingXero(False), IsPayroll(), False, False, False, False)
                                            modAPIStaffv2_0.IndexOf(ThisSiteInfo.Site_Stafflist(), StaffId, True)
                                            ' The default department is the fallback for any pair
                                            ' that has no department of its own.
                                            DefaultDepartment = CStr(ResolveDefaultDepartment(ClockStaffListItem, ThisSiteInfo.SiteCode, _comodFiles.GarviDex))
                                            For db = 0 To ClockIns.Count - 1
                                                FirstMobileClockTime = ClockIns(db)
                                                LastMobileClockTime = ClockOuts(db)
                                                Department = ""
                                                ClockedIntoRole = ""
                                                ThisSplit = New Roster.Split
                                                ' Department was just set to "", so each pair always
                                                ' starts with the default department.
                                                If Department = "" Then
                                                    Department = DefaultDepartment
                                                End If
                                                If FirstMobileClockTime IsNot Nothing AndAlso LastMobileClockTime IsNot Nothing Then
                                                    ' The setting decides whether the department and
                                                    ' role come from the clock-out or from the clock-in.
                                                    If _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept Then
                                                        Department = LastMobileClockTime.Department
                                                        ClockedIntoRole = LastMobileClockTime.ClockedIntoRole
                                                    Else
                                                        Department = FirstMobileClockTime.Department
                                                        ClockedIntoRole = FirstMobileClockTime.ClockedIntoRole
                                                    End If
                                                    ThisSplit.Department = Department
                                                    ThisSplit.Role = ClockedIntoRole
                                                    ThisSplit.StartTime = FirstMobileClockTime.Time
                                                    ThisSplit.EndTime = LastMobileClockTime.Time
                                                ElseIf LastMobileClockTime IsNot Nothing Then
                                                    ThisSplit.Department = LastMobileClockTime.Department
                                                    ThisSplit.Role = LastMobileClockTime.ClockedIntoRole
                                                    ThisSplit.EndTime = LastMobileClockTime.Time
                                                Else
                                                    Department = FirstMobileClockTime.Department
                                                    ClockedIntoRole = FirstMobileClockTime.ClockedIntoRole
                                                    ThisSplit.Department = Department
                                                    ThisSplit.Role = ClockedIntoRole
                                                    ThisSplit.StartTime = FirstMobileClockTime.Time
                                                End If
                                                If Department = "" Then
                                                    Department = DefaultDepartment
                                                End If
                                                ' A split whose clock record had no department takes
                                                ' the resolved department, which is the default if
                                                ' nothing else was found.
                                                If ThisSplit.Department = "" Then
                                                    ThisSplit.Department = Department
                                                End If
                                                StaffKey = ""
                                                StaffKey = StaffId
                                                If RosterQueryHelpers.IsStaffVisible(SiteCode, ClockStaffListItem, CStr(GetFilterText(SRStaffSel)), FilteredStaffList) Then
                                                    ' The day is formatted with a format string taken
                                                    ' from resources. The output loop later splits the
                                                    ' key on "~" and reads the day back with CDate. So
                                                    ' the format must be readable by CDate, and neither
                                                    ' the staff id nor the formatted day may contain
                                                    ' "~".
                                                    TimePart = StaffKey & "~" & DayId.ToString(CStr(GetResourceString3(12760)))
                                                    Allocation = TimePart & "~" & Department & "~" & ClockedIntoRole
                                                    ' Several shifts for the same staff member, day,
                                                    ' department and role are grouped into one list
                                                    ' under one key.
                                                    If TheseResults.ContainsKey(Allocation) = False Then
                                                        TheseResults.Add(Allocation, New List(Of Roster.Split))
                                                    End If
                                                    TheseResults(Allocation).Add(ThisSplit)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    Next
                    'mobile-only-end

                    SiteName = ThisSiteInfo.SiteName()
                    ' Rows are emitted in the SortedList's key order. That order compares the
                    ' whole key string, starting with the staff id.
                    For wb = 0 To TheseResults.Count - 1
                        entry = TheseResults.Keys(wb)
                        EntryStaffId = entry.Split("~"c)(0)
                        EntryDay = entry.Split("~"c)(1)
                        ThisStaffListItem = Nothing
                        ' If the staff id is not found, Index is negative and ThisStaffListItem
                        ' stays Nothing when it is passed to FullName.
                        Index = modAPIStaffv2_0.IndexOf(ThisSiteInfo.Site_Stafflist(), EntryStaffId, True)
                        GetGroupsAt(GetSiteGroups(ThisSiteInfo, Me), Now)
                        ' This check drops the extra day past the period end that the collection
                        ' loop let in. Only days from the start date to the end date are reported.
                        If CDate(EntryDay).Date >= SrPeriodSel.dtpStart.Value.Date AndAlso CDate(EntryDay) <= SrPeriodSel.dtpEnd.Value.Date Then
                            If Index >= 0 Then
                                ThisStaffListItem = ThisSiteInfo.Site_Stafflist().Items(Index)
                            End If
                            StaffFullName = _StaffListItem.modAPIStaffListItem.FullName(SiteCode, ThisStaffListItem, IsChecked(GetSurnameFirstNameRadio2(Me)), False, False, False, False, False, False, False)
                            For Each Split As Roster.Split In TheseResults.Values(wb)
                                Dept = Split.Department
                                Role = Split.Role
                                StartTime = ""
                                ' Times are formatted as "HH.mm", so 9:05 becomes "09.05". A side
                                ' that was never set still formats from its default value, which
                                ' gives "00.00".
                                StartTime = Split.StartTime.Hour.ToString("00")
                                StartTime &= "." & Split.StartTime.Minute.ToString("00")
                                EndTime = Split.EndTime.Hour.ToString("00")
                                EndTime &= "." & Split.EndTime.Minute.ToString("00")
                                DifferenceInMinutes = 0
                                ' If either side has the minimum date, meaning it was never set,
                                ' the minutes are zero. Otherwise the full date-times are
                                ' subtracted, so 22:00 to 06:00 on the next day gives 480, and
                                ' 09:00 to 17:30 gives 510.
                                If Split.StartTime.Date = Date.MinValue OrElse Split.EndTime.Date = Date.MinValue Then
                                    DifferenceInMinutes = 0
                                Else
                                    DifferenceInMinutes = CInt(DateDiff(DateInterval.Minute, Split.StartTime, Split.EndTime))
                                End If
                                ' One row is written for each split, so grouped shifts under the
                                ' same key each produce their own row.
                                AddLeaveRow(SiteCode, EntryStaffId, StaffFullName, SiteName, Dept, CDate(EntryDay), StartTime, EndTime, Role, DifferenceInMinutes)
                            Next
                        End If
                    Next
                End If
                ' This runs whether or not the account loaded, so the form is unlocked on both
                ' paths.
                RosterHelpers.UnlockForm(Nothing, Username, True, False)
            End Sub

        End Class

    End Class
End Namespace
