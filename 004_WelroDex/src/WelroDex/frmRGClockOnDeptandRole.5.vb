' Builds report rows of rostered work per staff member, day, department and role from a site's
' rosters, and caches each selected site's leave roles and pay groups. GetDataFromRosters walks
' every split of every shift in the chosen period and skips leave roles. It groups the splits
' under a composite key and then sends one row per split to AddLeaveRow. LoadLeaveRolesForSites
' fills ListOfRosterLeaveRolesBysite and ListOfPayGroupsBysite site by site. It snapshots the
' GarviDex settings and Access before the loop and restores them afterwards, because loading each
' site's account can replace them.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmRGClockOnDeptandRole
    Inherits frmRGBaseReport

    Sub GetDataFromRosters(ByVal SiteCode As String, ByVal ThisInfo As clsSiteFiles)

        Dim StartDate As Date
        Dim EndDate As Date
        ' Holds the splits for each composite key. The key is staff code, day, department and
        ' role; two shifts for the same staff, day, department and role share one entry.
        Dim StaffshiftSplits As SortedList(Of String, List(Of Roster.Split))
        ' Holds the running minutes for each key in StaffshiftSplits. Both lists get their keys
        ' added together.
        Dim StaffAndDeptAndPayGp As SortedList(Of String, Integer)

        Dim StaffleaveRoles As List(Of String)


        StartDate = CDate(Format(SrPeriodSel.dtpStart.Value, CStr(GetResourceString(17108))))

        EndDate = CDate(Format(SrPeriodSel.dtpEnd.Value, CStr(GetResourceString(17108))))

        StaffshiftSplits = New SortedList(Of String, List(Of Roster.Split))
        StaffAndDeptAndPayGp = New SortedList(Of String, Integer)

        Dim ShowOnlyPayGp As Boolean
        Dim ListOfShiftRosters As List(Of Roster)
        Dim SelectedStaffList As SortedList(Of String, List(Of String))

        SelectedStaffList = SRStaffSel.SelectedStaff

        ' Moves the end forward one day so the day test below can use an exclusive bound. For a
        ' period of day 1 to day 7, EndDate becomes day 8, so day 7 is included and day 8 is not.
        EndDate = DateAdd(DateInterval.Day, 1, EndDate)

        TryLoadAccount(SiteCode)

        ListOfShiftRosters = ThisInfo.Site_ListOfRosters(Me, StartDate, EndDate)

        ' Rosters are adjusted for dummy sites when subsites are reported separately or when this
        ' location is the central payroll bureau. The adjusted roster replaces the original in the
        ' list.
        ShowOnlyPayGp = SRSites.chkReportAsSubsites.Checked AndAlso GarviDex.PrintSubSitesSeperatelty

        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            ShowOnlyPayGp = True
        End If

        Dim Countdays As Integer

        If ShowOnlyPayGp Then
            For Countdays = 0 To ListOfShiftRosters.Count - 1

                ListOfShiftRosters(Countdays) = AdjustForDummySites(ThisInfo, ListOfShiftRosters(Countdays))

            Next
        End If

        StaffleaveRoles = ThisInfo.Site_LeaveRoles(Me)


        Dim arrivaldate As Date
        Dim ThisDay As Roster.Day
        Dim MaxDays As Integer
        Dim dayCount As Integer
        Dim CountShifts As Integer
        Dim MaxSplits As Integer
        Dim CountSplits As Integer
        Dim StaffCode As String
        Dim Splitdept As String
        Dim staffAndDeptAndPayGroup As String
        Dim splitRole As String

        For Each ThisRoster As Roster In ListOfShiftRosters

            MaxDays = ThisRoster.Days.Count - 1

            For dayCount = 0 To MaxDays

                ' The start is inclusive; the end, moved forward a day, is exclusive.
                If ThisRoster.StartDate.AddDays(dayCount) >= StartDate And ThisRoster.StartDate.AddDays(dayCount) < EndDate Then

                    ' Days is looked up by the actual date, so each date that passes the range
                    ' test must be present in the roster's Days.
                    ThisDay = ThisRoster.Days.Items(ThisRoster.StartDate.AddDays(dayCount))

                    ' Shifts are visited from last to first, so splits that share a key are listed
                    ' in that reverse shift order.
                    For CountShifts = ThisDay.Shifts.Count - 1 To 0 Step -1

                        MaxSplits = ThisDay.Shifts(CountShifts).Splits.Count - 1

                        For CountSplits = 0 To MaxSplits

                            splitRole = ThisDay.Shifts(CountShifts).Splits(CountSplits).Role
                            Splitdept = ThisDay.Shifts(CountShifts).Splits(CountSplits).Department

                            ' Splits in a leave role are left out, so only worked time is
                            ' collected.
                            If Not ThisInfo.Site_LeaveRoles(Me).Contains(splitRole) Then

                                staffAndDeptAndPayGroup = ""

                                StaffCode = ThisDay.Shifts(CountShifts).StaffCode
                                arrivaldate = ThisRoster.StartDate.AddDays(dayCount)

                                ' Builds the key from staff code, formatted date, department and
                                ' role, joined by a resource separator. The second loop splits
                                ' keys on "~" and reads these four parts by position, so the order
                                ' must stay the same.
                                staffAndDeptAndPayGroup = StaffCode & CStr(GetResourceString(33444)) & arrivaldate.ToString(CStr(GetResourceString(12760)))

                                staffAndDeptAndPayGroup &= CStr(GetResourceString(33444)) & Splitdept & CStr(GetResourceString(33444)) & splitRole

                                ' An empty staff selection means no filter, so every staff member
                                ' is kept. Otherwise the staff code must be listed under this
                                ' site.
                                If (SelectedStaffList.Count = 0) OrElse (SelectedStaffList.ContainsKey(SiteCode) AndAlso SelectedStaffList(SiteCode).Contains(StaffCode)) Then

                                    If Not StaffshiftSplits.ContainsKey(staffAndDeptAndPayGroup) Then

                                        StaffshiftSplits.Add(staffAndDeptAndPayGroup, New List(Of Roster.Split))
                                        StaffAndDeptAndPayGp.Add(staffAndDeptAndPayGroup, 0)
                                    End If

                                    StaffshiftSplits(staffAndDeptAndPayGroup).Add(ThisDay.Shifts(CountShifts).Splits(CountSplits))

                                    'count the total minutes worked
                                    StaffAndDeptAndPayGp(staffAndDeptAndPayGroup) += DateAndTime.DateDiff(DateInterval.Minute, ThisDay.Shifts(CountShifts).Splits(CountSplits).StartTime, ThisDay.Shifts(CountShifts).Splits(CountSplits).EndTime)
                                End If

                            End If

                        Next

                    Next

                    ThisDay = Nothing

                End If

            Next

        Next


        Dim KeyStaffCode As String
        Dim KeyDate As String
        Dim KeyDept As String
        Dim KeyRole As String
        Dim StaffIndex As Integer
        Dim ThisStaff As StaffListItem
        Dim StaffName As String
        Dim SiteName As String
        Dim TotalMinutes As Integer
        Dim StartTimeText As String
        Dim EndTimeText As String

        For Each StaffKey As String In StaffshiftSplits.Keys

            KeyStaffCode = StaffKey.Split("~"c)(0)
            KeyDate = StaffKey.Split("~"c)(1)
            KeyDept = StaffKey.Split("~"c)(2)
            KeyRole = StaffKey.Split("~"c)(3)

            ' Keys whose staff code is not in the site's staff list produce no rows.
            StaffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(ThisInfo.Site_Stafflist(), KeyStaffCode, True)

            If StaffIndex < 0 Then Continue For

            ThisStaff = ThisInfo.Site_Stafflist().Items(StaffIndex)

            ' When departments are restricted and not all of them are accessible, staff outside
            ' the allowed departments are skipped.
            If ThisInfo.RestrictDepartments AndAlso Not ThisInfo.AllDepartmentsAccessible AndAlso Not ThisInfo.EmployeeInAllowedDepts(ThisStaff) Then Continue For

            StaffName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteCode, ThisStaff, rdSurnameFirstName.Checked, False, False, False, False, False, False, False)
            SiteName = ThisInfo.SiteName

            TotalMinutes = StaffAndDeptAndPayGp(StaffKey)

            For Each ThisSplit As Roster.Split In StaffshiftSplits(StaffKey)

                ' Times are built from the hour and minute, each formatted with a resource format
                ' and joined by a resource separator.
                StartTimeText = ThisSplit.StartTime.Hour.ToString(CStr(GetResourceString(80660)))
                StartTimeText &= CStr(GetResourceString(24932)) & ThisSplit.StartTime.Minute.ToString(CStr(GetResourceString(80660)))

                EndTimeText = ThisSplit.EndTime.Hour.ToString(CStr(GetResourceString(80660)))
                EndTimeText &= CStr(GetResourceString(24932)) & ThisSplit.EndTime.Minute.ToString(CStr(GetResourceString(80660)))

                ' Each row gets the minutes of its own split. For example, 09:00 to 12:30 gives
                ' 210.
                TotalMinutes = CInt(DateAndTime.DateDiff(DateInterval.Minute, ThisSplit.StartTime, ThisSplit.EndTime))

                ' One row is emitted per split, so a key with two splits yields two rows that
                ' share the same staff, date, department and role.
                AddLeaveRow(SiteCode, KeyStaffCode, StaffName, SiteName, KeyDept, CDate(KeyDate), StartTimeText, EndTimeText, KeyRole, TotalMinutes)

            Next

        Next
    End Sub

    Sub LoadLeaveRolesForSites()

        Dim OldSettings As clGarviDexSettings
        Dim OldAccess As clAccess
        Dim CountSites As Integer
        Dim NoSites As Integer
        Dim ThisSiteCode As String
        Dim ThisInfo As clsSiteFiles
        Dim StaffleaveRoles As List(Of String)
        Dim SelectedStaffList As SortedList(Of String, List(Of String))
        Dim SitePayGroups As clGroups
        Dim ThisUser As String


        ' Both caches are cleared first so that sites from an earlier run do not remain.
        ListOfPayGroupsBysite.Clear()
        ListOfRosterLeaveRolesBysite.Clear()

        ThisUser = Cloud.Session.Username

        ' The global settings and access are cloned here because TryLoadAccount can switch them to
        ' each site's. They are put back after the loop.
        OldSettings = Clone(GarviDex)
        OldAccess = Clone(Access)

        SelectedStaffList = SRStaffSel.SelectedStaff

        NoSites = SRSites(False)

        For CountSites = 0 To NoSites - 1

            ThisSiteCode = SRSites.SelectedSitesList(True).Keys(CountSites)

            ShowProgress(CountSites + 1, NoSites, CStr(GetResourceString(554470)))

            ' When staff are selected, sites with no selected staff are skipped entirely and get
            ' no cache entry.
            If SelectedStaffList.Count <> 0 AndAlso Not SelectedStaffList.ContainsKey(ThisSiteCode) Then Continue For

            ThisInfo = Global.CompilerShims.RosterHelpers.GetSiteFiles(Me, ThisSiteCode, OldSettings, OldAccess)

            ' A site whose account fails to load gets no cache entries, but it is still unlocked
            ' below.
            If TryLoadAccount(ThisSiteCode) Then

                StaffleaveRoles = ThisInfo.Site_LeaveRoles(Me)

                SitePayGroups = ThisInfo.Site_Groups_V1(Me)

                ThisInfo.Site_PayGroups(Me)

                ' Only the first entry per site code is kept. A repeated site code does not
                ' overwrite it.
                If Not ListOfRosterLeaveRolesBysite.ContainsKey(ThisSiteCode) Then
                    ListOfRosterLeaveRolesBysite.Add(ThisSiteCode, StaffleaveRoles)
                End If

                If Not ListOfPayGroupsBysite.ContainsKey(ThisSiteCode) Then
                    ListOfPayGroupsBysite.Add(ThisSiteCode, SitePayGroups)
                End If

            End If

            ' Each site is unlocked after it is processed, whether or not its account loaded.
            Global.CompilerShims.RosterHelpers.UnlockForm(Nothing, ThisUser, True, False)

        Next CountSites

        ' Restores the settings and access that were in place before the per-site account loads.
        Access = OldAccess
        GarviDex = OldSettings

    End Sub
End Class
End Namespace
