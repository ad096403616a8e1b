' Builds a report table that compares rostered, clocked and paid hours for each staff member and
' day, across the selected sites and date range. GetData loads each allowed site's rosters, clock
' times and timesheets, depending on which comparison radio button is checked, and adds one row
' per staff day through AddDataRow. It then works out the differences between the chosen hour
' columns for each row, zeroes any difference below a minutes threshold, and filters and sorts the
' table. Finally it declares the grid columns. Settings and access objects are copied at the start
' and assigned back at the end.
Imports WelroDex
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmRGExceptions
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Calls MakeDataTable before any row is added and returns ResultTable. When the table had
    ''' rows, ResultTable is replaced by a filtered and sorted copy, so callers get a different
    ''' table object from the one AddDataRow filled.
    ''' </summary>
    Public Overrides Function GetData() As DataTable
        Dim userName As String
        Dim lochSettings As clGarviDexSettings
        Dim accessCopy As clAccess
        Dim SiteDBs As SortedList(Of String, clsSiteFiles)
        Dim pickedDate As Date
        Dim firstWeekDate As Date
        Dim UpToDate As Date
        Dim remap As Boolean
        Dim includeDollars As Boolean
        Dim shiftsNotLoggedTo As List(Of clAccess.Site)
        Dim sites As List(Of frmSelectSite.clSite)
        Dim i As Integer
        Dim sitecount As Integer
        Dim code As String
        Dim db As clsSiteFiles
        Dim siteAllowed As Boolean
        Dim staffList As StaffList
        Dim shifts As List(Of Roster)
        Dim clocks As List(Of ClockTimes)
        Dim SiteTimesheets As List(Of Timesheet)
        Dim siteName As String
        Dim payGroupInfo As PayGroup
        Dim OnlySubSiteTimes As Boolean

        Dim pr As Roster
        Dim rosterStart As Date
        Dim rr As Integer
        Dim dayDate As Date
        Dim rosterDay As Roster.Day
        Dim shift As Roster.Shift
        Dim staffCode As String
        Dim staff As StaffListItem
        Dim staffName As String
        Dim deptName As String
        Dim baseRate As Single
        Dim thisShift As Roster.Shift
        Dim t As Integer
        Dim splitRole As String
        Dim detailMins As Single
        Dim detailTimes As String
        Dim roleName As String
        Dim CalcdHrs As Single
        Dim rosterSplit As Roster.Split
        Dim splitDept As String
        Dim totalMins As Single
        Dim sumSplit As Roster.Split
        Dim shiftRole As String
        Dim shiftTimes As String
        Dim shiftHrs As Single

        Dim thisClock As ClockTimes
        Dim clockStart As Date
        Dim ck As Integer
        Dim clockDayDate As Date
        Dim clockDay As ClockTimes.Day
        Dim entry As ClockTimes.Entry
        Dim clockStaffCode As String
        Dim scount As Integer
        Dim clockStaff As StaffListItem
        Dim clockName As String
        Dim clockDept As String
        Dim clockRate As Single
        Dim StaffinClock As Boolean
        Dim thisEntry As ClockTimes.Entry
        Dim clockText As String
        Dim clockRole As String
        Dim clockDeptRole As String
        Dim thisClockTime As ClockTimes.ClockTime
        Dim dayClocks As List(Of ClockTimes.ClockTime)
        Dim dayoutClocks As List(Of ClockTimes.ClockTime)
        Dim l As Integer
        Dim nextOutClock As ClockTimes.ClockTime
        Dim inClock As ClockTimes.ClockTime
        Dim outClock As ClockTimes.ClockTime
        Dim pairMins As Single
        Dim clockMins As Single
        Dim clockHrs As Single
        Dim dayTotal As Single
        Dim inClocks As List(Of ClockTimes.ClockTime)
        Dim outClocks As List(Of ClockTimes.ClockTime)
        Dim cl As Integer
        Dim dayOut As ClockTimes.ClockTime
        Dim firstIn As ClockTimes.ClockTime
        Dim lastOut As ClockTimes.ClockTime
        Dim spanMins As Single
        Dim dayRole As String
        Dim dayText As String
        Dim dayHrs As Single

        Dim ts As Timesheet
        Dim thisTimesheet As Timesheet
        Dim tsStart As Date
        Dim tc As Integer
        Dim tsDate As Date
        Dim D_Day As Timesheet.Day
        Dim TSshift As Timesheet.Shift
        Dim tsStaffCode As String
        Dim StPosn As Integer
        Dim tsStaff As StaffListItem
        Dim TSstaffName As String
        Dim tsDeptName As String
        Dim tsRate As Single
        Dim includeShift As Boolean
        Dim tsDayShift As Timesheet.Shift
        Dim tsSplitNo As Integer
        Dim tsSplitRole As String
        Dim tsRole As String
        Dim tsTimes As String
        Dim tsMins As Single
        Dim thisSplit As Timesheet.Split
        Dim HasRules As Boolean
        Dim roleNo As Integer
        Dim timeRules As Integer
        Dim ruleNo As Integer
        Dim thiscol As String
        Dim colNo As Integer
        Dim deptcode As String
        Dim tsHrs As Single
        Dim jobType As String
        Dim sumTimes As String
        Dim sumMins As Single
        Dim firstStart As String
        Dim latestout As String
        Dim dsplit As Timesheet.Split
        Dim sumPaid As Boolean
        Dim sumRoleNo As Integer
        Dim sumRuleNo As Integer
        Dim sumCol As String
        Dim sumColNo As Integer
        Dim sumHrs As Single

        Dim rowNo As Integer
        Dim firstHrs As Single
        Dim secondHrs As Single
        Dim thirdHrs As Single
        Dim hrsDiff As Single
        Dim diffMins1 As Single
        Dim diffMins2 As Single
        Dim diffMins3 As Single
        Dim show1 As Boolean
        Dim show2 As Boolean
        Dim show3 As Boolean
        Dim rowFilter As String
        Dim sortOrder As String
        Dim LRRS As DataRow()
        Dim cAddedColumn As clGRidActions.ClColumnProperties

        MakeDataTable()
        userName = Cloud.Session.modSession.Username
        ' These clones are passed to GetSiteFiles for every site and are assigned back to
        ' _comodFiles at the end. Whatever the per-site loading leaves in _comodFiles.GarviDex and
        ' _comodFiles.Access is therefore replaced once the report is built.
        lochSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        accessCopy = _comodMain.Clone(_comodFiles.Access)
        ShowTotalsAtTop = True
        SiteDBs = New SortedList(Of String, clsSiteFiles)
        ' Only the date parts of the picked start and end are kept, and each day is tested against
        ' them by date. The range is inclusive at both ends: a day equal to UpToDate is kept.
        pickedDate = DateRangeOrPeriodSelection.dtpStart.Value
        firstWeekDate = pickedDate.Date
        pickedDate = DateRangeOrPeriodSelection.dtpEnd.Value
        UpToDate = pickedDate.Date

        ' Remapping through AdjustForDummySites is on when the subsites checkbox is ticked and
        ' PrintSubSitesSeperatelty is set. It is forced on when the setup is a centralised payroll
        ' bureau and this location is the bureau.
        remap = CType(GetReportAsSubsites(SiteListSelection), CheckBox).Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            remap = True
        End If

        ' With no sites named, every site code returned by GetAccessibleSites is added to
        ' SelectedNames. This matters later because OnlySubSiteTimes can only be True for a code
        ' in SelectedNames.
        If SelectedNames.Count = 0 Then
            shiftsNotLoggedTo = New List(Of clAccess.Site)
            sites = _comodMain.GetAccessibleSites(Nothing, shiftsNotLoggedTo, False, False)
            For i = 0 To sites.Count - 1
                SelectedNames.Add(sites(i).SiteCode)
            Next
        End If

        includeDollars = False
        ' GroupMembers is checked per site code further down, and only while this box is ticked.
        ' LoadLeaveRolesForSites therefore runs before the site loop reaches that check.
        If chkIgnoreLeave.Checked Then
            LoadLeaveRolesForSites()
        End If
        ' Dollar values need one of the financial permissions (the same test enables the box) and
        ' the checkbox to be ticked.
        includeDollars = CompilerShims.RosterHelpers.CanSeeFinancials() AndAlso chkIncludeDollars.Checked

        ' Walks the selected sites by index, with SiteListSelection(False) as both the loop count
        ' and the progress maximum. Site files are fetched before TryLoadAccount is tried. A site
        ' that fails the check adds no rows, but it still reaches the UnlockForm call at the end
        ' of the iteration.
        For sitecount = 0 To SiteListSelection(False) - 1
            code = SiteListSelection.SelectedSitesList(True).Keys(sitecount)
            db = CompilerShims.RosterHelpers.GetSiteFiles(Me, code, lochSettings, accessCopy)
            siteAllowed = TryLoadAccount(code)
            Me.ShowProgress(sitecount + 1, SiteListSelection(False), StringTable.StringTable.GetMessageText(551822))

            If siteAllowed Then
                ' The ContainsKey test keeps Add from throwing when the code is already in
                ' SiteDBs.
                If Not SiteDBs.ContainsKey(code) Then
                    SiteDBs.Add(code, db)
                End If
                ' When remap is on, the staff list is remapped along with the rosters, clocks and
                ' timesheets. Staff codes from the remapped entries are then looked up in a list
                ' adjusted the same way.
                staffList = GetSiteStaffList(db)
                If remap Then
                    staffList = AdjustForDummySites(db, staffList)
                End If
                ' All three sources are reset to Nothing for each site. A source that the checked
                ' radio button does not load is then skipped by the IsNot Nothing tests below,
                ' instead of reusing the previous site's data.
                shifts = Nothing
                clocks = Nothing
                SiteTimesheets = Nothing
                siteName = GetSiteNameText(db)
                ' The pay group picked here is the one active at firstWeekDate. It is used for
                ' every timesheet day in the range, including days after a later pay group would
                ' start.
                payGroupInfo = GetActivePayGroup(GetSitePayGroups(db, Me), firstWeekDate)

                ' Rosters load when rdRosterVPaid, rdRosterVClock or rdall is checked, and each
                ' loaded roster is remapped in place when remap is on.
                If rdRosterVPaid.Checked Or rdRosterVClock.Checked Or rdall.Checked Then
                    shifts = db.Site_ListOfRosters(Me, firstWeekDate, UpToDate)
                    If remap Then
                        For i = 0 To shifts.Count - 1
                            shifts(i) = AdjustForDummySites(db, shifts(i))
                        Next
                    End If
                End If

                ' Clock times load when rdClockVPaid, rdRosterVClock or rdall is checked.
                If rdClockVPaid.Checked Or rdRosterVClock.Checked Or rdall.Checked Then
                    clocks = db.Site_ListOfClockTimes(firstWeekDate, UpToDate)
                    If remap Then
                        For i = 0 To clocks.Count - 1
                            clocks(i) = AdjustForDummySites(db, clocks(i))
                        Next
                    End If
                End If

                ' Timesheets load for every button except rdRosterVClock on its own; with rdall
                ' checked they always load.
                If (Not rdRosterVClock.Checked) Or rdall.Checked Then
                    ' The first term is False only at a centralised bureau's own location.
                    ' Example: at the bureau with chkUseSitetimeSheets unticked, OnlySubSiteTimes
                    ' ends False. Ticking the box makes it True, but only if code is in
                    ' SelectedNames.
                    OnlySubSiteTimes = Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
                    OnlySubSiteTimes = OnlySubSiteTimes OrElse chkUseSitetimeSheets.Checked
                    OnlySubSiteTimes = OnlySubSiteTimes AndAlso SelectedNames.Contains(code)
                    SiteTimesheets = db.Site_ListOfTimeSheets(Me, firstWeekDate, UpToDate, False, OnlySubSiteTimes, True)
                    If remap Then
                        For i = 0 To SiteTimesheets.Count - 1
                            SiteTimesheets(i) = AdjustForDummySites(db, SiteTimesheets(i))
                        Next
                    End If
                End If

                ' Rostered hours
                If shifts IsNot Nothing Then
                    ' Each day index rr becomes a date by offsetting the roster's StartDate. A
                    ' date is used only when the roster holds it and it lies between firstWeekDate
                    ' and UpToDate, so a roster overlapping either edge of the range adds only its
                    ' in-range days.
                    For Each pr In shifts
                        rosterStart = pr.StartDate
                        For rr = 0 To pr.Days.Count - 1
                            dayDate = rosterStart.AddDays(rr)
                            If pr.Days.Items.ContainsKey(dayDate) And dayDate >= firstWeekDate And dayDate <= UpToDate Then
                                rosterDay = pr.Days(dayDate)
                                For Each shift In rosterDay.Shifts
                                    staffCode = shift.StaffCode
                                    ' An empty SelectedStaff includes everyone. Otherwise the
                                    ' entry for this site code must list the staff code, so staff
                                    ' picked under another site are not matched here.
                                    If StaffSelection.SelectedStaff.Count = 0 OrElse (StaffSelection.SelectedStaff.ContainsKey(code) AndAlso StaffSelection.SelectedStaff(code).Contains(shift.StaffCode)) Then
                                        staff = db.StaffRecord(staffCode)
                                        ' Staff outside the allowed departments are skipped, but
                                        ' only when the site restricts departments and not all of
                                        ' them are accessible.
                                        If IsDepartmentsRestricted(db) AndAlso Not db.AllDepartmentsAccessible() AndAlso Not db.EmployeeInAllowedDepts(staff) Then
                                            Continue For
                                        End If
                                        staffName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(code, staff, rdSurnameFirstName.Checked, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
                                        deptName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(staff, code, _comodFiles.GarviDex)
                                        ' The rate is zero unless dollars are included, so dollar
                                        ' columns derived from it stay zero. Staff hidden on
                                        ' reports are left out of the rostered rows, as they are
                                        ' from the clock and paid rows.
                                        baseRate = staff.BaseHourlyRate * If(includeDollars, 1, 0)
                                        If staff.HideOnReports Then
                                            Continue For
                                        End If
                                        thisShift = shift
                                        ' Splits whose role is in the site's leave roles are
                                        ' removed, walking from the last index down so that
                                        ' RemoveAt never shifts a split not yet checked. Example:
                                        ' with splits A, L1, L2 and both L roles listed, index 2
                                        ' then index 1 are removed, leaving A.
                                        If chkIgnoreLeave.Checked AndAlso GroupMembers.ContainsKey(code) Then
                                            For t = thisShift.Splits.Count - 1 To 0 Step -1
                                                splitRole = thisShift.Splits(t).Role
                                                If GroupMembers(code).Contains(splitRole) Then
                                                    thisShift.Splits.RemoveAt(t)
                                                End If
                                            Next
                                        End If

                                        ' chkDetailed(False) gives one row per shift that lists
                                        ' every split. Otherwise the row shows one span from the
                                        ' first split's start to the last split's end. The
                                        ' detailed branch adds a row even when every split was
                                        ' removed, with zero hours and empty times; the summary
                                        ' branch needs at least one split.
                                        If chkDetailed(False) Then
                                            detailMins = 0
                                            detailTimes = ""
                                            roleName = ""
                                            For Each rosterSplit In thisShift.Splits
                                                ' Hours add up the lengths of the splits, not the
                                                ' span between them, so gaps between splits are not
                                                ' counted.
                                                detailMins = detailMins + (rosterSplit.EndTime - rosterSplit.StartTime).TotalMinutes
                                                If roleName = "" Then
                                                    roleName = rosterSplit.Role
                                                End If
                                                ' Every split after the first is preceded by the
                                                ' LookupString(12150) text. When departments or
                                                ' roles are shown, they are joined by the 17368 text
                                                ' and wrapped in the 44902 and 16844 texts after
                                                ' that split's own times.
                                                If detailTimes <> "" Then
                                                    detailTimes = detailTimes & LookupString(12150)
                                                End If
                                                detailTimes = detailTimes & rosterSplit.StartTime.ToString(StringTable.StringTable.GetMessageText(63456)).ToLower()
                                                detailTimes = detailTimes & LookupString(5448) & rosterSplit.EndTime.ToString(LookupString(63456)).ToLower()
                                                splitDept = ""
                                                If chkShowDepts.Checked Then
                                                    If rosterSplit.Department <> "" Then
                                                        splitDept = rosterSplit.Department
                                                    End If
                                                End If
                                                If chkShowRoles.Checked Then
                                                    If rosterSplit.Role <> "" Then
                                                        splitDept = splitDept & If(splitDept = "", "", LookupString(17368)) & rosterSplit.Role
                                                    End If
                                                End If
                                                detailTimes = detailTimes & If(splitDept = "", "", LookupString(44902) & splitDept & LookupString(16844))
                                            Next
                                            ' Minutes become hours rounded to two places. Example:
                                            ' 100 minutes gives 10000 / 60 = 166.67, which
                                            ' Math.Round turns into 167, and dividing by 100 gives
                                            ' 1.67. Math.Round rounds half to even by default.
                                            CalcdHrs = Math.Round(detailMins * 100 / 60, 0) / 100
                                            ' The 163322 text passed in this position differs from
                                            ' the one used for clock rows (23478) and paid rows
                                            ' (52322).
                                            AddDataRow(code, siteName, dayDate, staffCode, staffName, deptName, roleName, StringTable.StringTable.GetMessageText(163322), detailTimes, CalcdHrs, baseRate)
                                        ElseIf thisShift.Splits.Count > 0 Then
                                            totalMins = 0
                                            For Each sumSplit In thisShift.Splits
                                                totalMins = totalMins + (sumSplit.EndTime - sumSplit.StartTime).TotalMinutes
                                            Next
                                            ' The summary row uses the first split's role and
                                            ' shows the first split's start to the last split's
                                            ' end, while its hours still count only split time.
                                            ' Example: splits 9:00 to 12:00 and 13:00 to 17:00
                                            ' show a 9:00 to 17:00 span but total 420 minutes,
                                            ' which is 7.00 hours.
                                            shiftRole = thisShift.Splits(0).Role
                                            shiftTimes = thisShift.Splits(0).StartTime.ToString(LookupString(63456)).ToLower()
                                            shiftTimes = shiftTimes & LookupString(5448) & thisShift.Splits(thisShift.Splits.Count - 1).EndTime.ToString(LookupString(63456)).ToLower()
                                            shiftHrs = Math.Round(totalMins * 100 / 60, 0) / 100
                                            AddDataRow(code, siteName, dayDate, staffCode, staffName, deptName, shiftRole, LookupString(163322), shiftTimes, shiftHrs, baseRate)
                                        End If
                                        thisShift = Nothing
                                    End If
                                Next
                                rosterDay = Nothing
                            End If
                        Next
                        pr = Nothing
                    Next
                End If

                ' Clocked hours
                If clocks IsNot Nothing Then
                    ' Clock weeks use the same date rule as rosters: an offset from StartDate,
                    ' kept only if present in Days and inside the range.
                    For Each thisClock In clocks
                        clockStart = thisClock.StartDate
                        For ck = 0 To thisClock.Days.Count - 1
                            clockDayDate = clockStart.AddDays(ck)
                            If thisClock.Days.Items.ContainsKey(clockDayDate) And clockDayDate >= firstWeekDate And clockDayDate <= UpToDate Then
                                clockDay = thisClock.Days(clockDayDate)
                                For Each entry In clockDay.Entries
                                    ' Clock entries carry a StaffId that is turned into a string
                                    ' so it can be searched for in the site's staff list.
                                    clockStaffCode = CStr(entry.StaffId)
                                    scount = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(staffList, clockStaffCode, True)
                                    ' An id missing from the staff list still produces a row, with
                                    ' a new StaffListItem standing in for the record. Such entries
                                    ' do not go through the department check, which only runs for
                                    ' a found record.
                                    If scount >= 0 Then
                                        clockStaff = staffList.Items(scount)
                                        If IsDepartmentsRestricted(db) AndAlso Not db.AllDepartmentsAccessible() AndAlso Not db.EmployeeInAllowedDepts(clockStaff) Then
                                            Continue For
                                        End If
                                    Else
                                        clockStaff = New StaffListItem
                                    End If
                                    clockName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(code, clockStaff, rdSurnameFirstName.Checked, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
                                    clockDept = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(clockStaff, code, _comodFiles.GarviDex)
                                    clockRate = clockStaff.BaseHourlyRate * If(includeDollars, 1, 0)
                                    ' Staff selection works as it does for rosters. Hidden staff
                                    ' are dropped by clearing StaffinClock rather than by Continue
                                    ' For, so they never reach the row-building code.
                                    StaffinClock = StaffSelection.SelectedStaff.Count = 0 OrElse (StaffSelection.SelectedStaff.ContainsKey(code) AndAlso StaffSelection.SelectedStaff(code).Contains(clockStaffCode))
                                    If clockStaff.HideOnReports Then
                                        clockRate = 0
                                        StaffinClock = False
                                    End If

                                    If StaffinClock Then
                                        thisEntry = entry
                                        If chkDetailed(False) Then
                                            clockText = ""
                                            clockRole = ""
                                            clockDeptRole = ""
                                            ' In the text, each clock-in writes its time and
                                            ' remembers its department and role. Each clock-out
                                            ' adds the 5448 text and its time, then the remembered
                                            ' department and role if any, then the 12150 text.
                                            ' clockRole ends as the role of the last clock-in
                                            ' seen.
                                            For Each thisClockTime In thisEntry.Times
                                                If thisClockTime.IsClockIn Then
                                                    clockText = clockText & thisClockTime.Time.ToString(StringTable.StringTable.GetMessageText(63456)).ToLower()
                                                    clockRole = thisClockTime.ClockedIntoRole
                                                    clockDeptRole = ""
                                                    If chkShowDepts.Checked Then
                                                        If thisClockTime.Department <> "" Then
                                                            clockDeptRole = thisClockTime.Department
                                                        End If
                                                    End If
                                                    If chkShowRoles.Checked Then
                                                        If thisClockTime.ClockedIntoRole <> "" Then
                                                            clockDeptRole = clockDeptRole & If(clockDeptRole = "", "", StringTable.StringTable.GetMessageText(17368)) & thisClockTime.ClockedIntoRole
                                                        End If
                                                    End If
                                                Else
                                                    clockText = clockText & LookupString(5448) & thisClockTime.Time.ToString(LookupString(63456)).ToLower()
                                                    clockText = clockText & If(clockDeptRole = "", "", LookupString(44902) & clockDeptRole & StringTable.StringTable.GetMessageText(16844)) & LookupString(12150)
                                                End If
                                            Next

                                            ' Builds two parallel lists of pairs. A clock-in takes
                                            ' the clock-out directly after it as its partner, and
                                            ' that clock-out is skipped. A clock-in followed by
                                            ' another clock-in, or by nothing, gets Nothing as its
                                            ' partner, and a clock-out with no clock-in before it
                                            ' gets Nothing as its in-time. Example: in, out, in,
                                            ' in, out gives the pairs (in, out), (in, Nothing),
                                            ' (in, out).
                                            dayClocks = New List(Of ClockTimes.ClockTime)
                                            dayoutClocks = New List(Of ClockTimes.ClockTime)
                                            l = 0
                                            Do While l <= thisEntry.Times.Count - 1
                                                If thisEntry.Times(l).IsClockIn Then
                                                    dayClocks.Add(thisEntry.Times(l))
                                                    nextOutClock = Nothing
                                                    If l + 1 <= thisEntry.Times.Count - 1 Then
                                                        If Not thisEntry.Times(l + 1).IsClockIn Then
                                                            nextOutClock = thisEntry.Times(l + 1)
                                                            l += 1
                                                        End If
                                                    End If
                                                    dayoutClocks.Add(nextOutClock)
                                                Else
                                                    dayClocks.Add(Nothing)
                                                    dayoutClocks.Add(thisEntry.Times(l))
                                                End If
                                                l += 1
                                            Loop

                                            clockMins = 0
                                            For l = 0 To dayClocks.Count - 1
                                                inClock = dayClocks(l)
                                                outClock = dayoutClocks(l)
                                                ' Only complete pairs count. When the out time is
                                                ' earlier than the in time, the pair is treated as
                                                ' crossing midnight and measured to the out time one
                                                ' day later. Example: in at 22:00 and out at 06:00
                                                ' gives -960 minutes, which becomes 480.
                                                If inClock IsNot Nothing AndAlso outClock IsNot Nothing Then
                                                    pairMins = DateDiff(DateInterval.Minute, inClock.Time, outClock.Time)
                                                    If pairMins < 0 Then
                                                        pairMins = DateDiff(DateInterval.Minute, inClock.Time, outClock.Time.AddDays(1))
                                                    End If
                                                    clockMins = clockMins + pairMins
                                                End If
                                            Next
                                            clockHrs = Math.Round(clockMins * 100 / 60, 0) / 100
                                            ' A detailed clock row is added even for an entry with
                                            ' no times, showing zero hours.
                                            AddDataRow(code, siteName, clockDayDate, clockStaffCode, clockName, clockDept, clockRole, StringTable.StringTable.GetMessageText(23478), clockText, clockHrs, clockRate)
                                        ElseIf thisEntry.Times.Count > 0 Then
                                            ' The summary branch pairs times the same way as the
                                            ' detailed branch, so its hours agree with the
                                            ' detailed hours for the same entry.
                                            dayTotal = 0
                                            inClocks = New List(Of ClockTimes.ClockTime)
                                            outClocks = New List(Of ClockTimes.ClockTime)
                                            cl = 0
                                            Do While cl <= thisEntry.Times.Count - 1
                                                If thisEntry.Times(cl).IsClockIn Then
                                                    inClocks.Add(thisEntry.Times(cl))
                                                    dayOut = Nothing
                                                    If cl + 1 <= thisEntry.Times.Count - 1 Then
                                                        If Not thisEntry.Times(cl + 1).IsClockIn Then
                                                            dayOut = thisEntry.Times(cl + 1)
                                                            cl += 1
                                                        End If
                                                    End If
                                                    outClocks.Add(dayOut)
                                                Else
                                                    inClocks.Add(Nothing)
                                                    outClocks.Add(thisEntry.Times(cl))
                                                End If
                                                cl += 1
                                            Loop

                                            For cl = 0 To inClocks.Count - 1
                                                firstIn = inClocks(cl)
                                                lastOut = outClocks(cl)
                                                If firstIn IsNot Nothing AndAlso lastOut IsNot Nothing Then
                                                    spanMins = DateDiff(DateInterval.Minute, firstIn.Time, lastOut.Time)
                                                    If spanMins < 0 Then
                                                        spanMins = DateDiff(DateInterval.Minute, firstIn.Time, lastOut.Time.AddDays(1))
                                                    End If
                                                    dayTotal = dayTotal + spanMins
                                                End If
                                            Next
                                            ' The summary role comes from the first recorded time.
                                            ' Its text runs from the first to the last recorded
                                            ' time, whether those are clock-ins or clock-outs,
                                            ' while dayHrs counts only the paired minutes.
                                            dayRole = thisEntry.Times(0).ClockedIntoRole
                                            dayText = thisEntry.Times(0).Time.ToString(StringTable.StringTable.GetMessageText(63456)).ToLower()
                                            If thisEntry.Times.Count > 1 Then
                                                dayText = dayText & LookupString(5448) & thisEntry.Times(thisEntry.Times.Count - 1).Time.ToString(LookupString(63456)).ToLower()
                                            End If
                                            dayHrs = Math.Round(dayTotal * 100 / 60, 0) / 100
                                            AddDataRow(code, siteName, clockDayDate, clockStaffCode, clockName, clockDept, dayRole, LookupString(23478), dayText, dayHrs, clockRate)
                                        End If
                                        thisEntry = Nothing
                                    End If
                                Next
                                clockDay = Nothing
                            End If
                        Next
                        thisClock = Nothing
                    Next
                End If

                ' Paid hours
                If SiteTimesheets IsNot Nothing Then
                    ' Timesheet days follow the same rule: an offset from StartDate, kept only if
                    ' present in Days and inside the range.
                    For Each ts In SiteTimesheets
                        thisTimesheet = ts
                        tsStart = thisTimesheet.StartDate
                        For tc = 0 To thisTimesheet.Days.Count - 1
                            tsDate = tsStart.AddDays(tc)
                            If thisTimesheet.Days.Items.ContainsKey(tsDate) And tsDate >= firstWeekDate And tsDate <= UpToDate Then
                                D_Day = thisTimesheet.Days(tsDate)
                                For Each TSshift In D_Day.Shifts
                                    tsStaffCode = TSshift.StaffCode
                                    ' The staff record is looked up first in the site's staff
                                    ' list, then in the timesheet's own Staff list. If it is found
                                    ' in neither, the new, empty StaffListItem is kept.
                                    StPosn = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(staffList, tsStaffCode, True)
                                    tsStaff = New StaffListItem
                                    If StPosn < 0 Then
                                        StPosn = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(ts.Staff, tsStaffCode, True)
                                        If StPosn <> -1 Then
                                            tsStaff = ts.Staff(StPosn)
                                        End If
                                    Else
                                        tsStaff = staffList.Items(StPosn)
                                    End If
                                    ' Unlike clock entries, timesheet staff always go through the
                                    ' department check, including a staff code found in neither
                                    ' list.
                                    If IsDepartmentsRestricted(db) AndAlso Not db.AllDepartmentsAccessible() AndAlso Not db.EmployeeInAllowedDepts(tsStaff) Then
                                        Continue For
                                    End If
                                    TSstaffName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(code, tsStaff, rdSurnameFirstName.Checked, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
                                    tsDeptName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(tsStaff, code, _comodFiles.GarviDex)
                                    tsRate = tsStaff.BaseHourlyRate * If(includeDollars, 1, 0)
                                    ' Staff selection is tested against TSshift.StaffCode, and
                                    ' hidden staff are dropped by clearing includeShift, as they
                                    ' are for clock rows.
                                    includeShift = StaffSelection.SelectedStaff.Count = 0 OrElse (StaffSelection.SelectedStaff.ContainsKey(code) AndAlso StaffSelection.SelectedStaff(code).Contains(TSshift.StaffCode))
                                    If tsStaff.HideOnReports Then
                                        tsRate = 0
                                        includeShift = False
                                    End If

                                    If includeShift Then
                                        tsDayShift = TSshift
                                        ' Leave splits are removed from the last index down, as
                                        ' for roster shifts.
                                        If chkIgnoreLeave.Checked AndAlso GroupMembers.ContainsKey(code) Then
                                            For tsSplitNo = tsDayShift.Splits.Count - 1 To 0 Step -1
                                                tsSplitRole = tsDayShift.Splits(tsSplitNo).Role
                                                If GroupMembers(code).Contains(tsSplitRole) Then
                                                    tsDayShift.Splits.RemoveAt(tsSplitNo)
                                                End If
                                            Next
                                        End If

                                        If chkDetailed(False) Then
                                            tsRole = ""
                                            tsTimes = ""
                                            tsMins = 0
                                            For Each thisSplit In tsDayShift.Splits
                                                ' A split counts as paid only when it has TSColumns.
                                                ' HasRules then becomes False if the split's role,
                                                ' found through IndexOfRole for the staff member's
                                                ' pay group, has any rule whose column is marked
                                                ' ExclFromHrsPaid. A split with no role, or with a
                                                ' role that IndexOfRole does not find, stays paid.
                                                If thisSplit.TSColumns.Count > 0 Then
                                                    HasRules = True
                                                    If thisSplit.Role <> "" Then
                                                        roleNo = IndexOfRole(payGroupInfo, thisSplit.Role, tsStaff.PayGroup)
                                                        If roleNo <> -1 Then
                                                            timeRules = payGroupInfo.Roles(roleNo).Rules.Count - 1
                                                            For ruleNo = 0 To timeRules
                                                                thiscol = payGroupInfo.Roles(roleNo).Rules(ruleNo).Col
                                                                colNo = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(payGroupInfo, thiscol)
                                                                If colNo <> -1 Then
                                                                    If payGroupInfo.Columns(colNo).ExclFromHrsPaid Then
                                                                        HasRules = False
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                    If HasRules Then
                                                        ' tsRole is set once, from the first paid split,
                                                        ' using Job when Role is empty. When roles are
                                                        ' shown, that same tsRole is added to every later
                                                        ' split's text, not each split's own role.
                                                        If tsRole = "" Then
                                                            tsRole = If(thisSplit.Role <> "", thisSplit.Role, thisSplit.Job)
                                                        End If
                                                        tsMins = tsMins + (thisSplit.EndTime - thisSplit.StartTime).TotalMinutes
                                                        If tsTimes <> "" Then
                                                            tsTimes = tsTimes & LookupString(12150)
                                                        End If
                                                        tsTimes = tsTimes & thisSplit.StartTime.ToString(StringTable.StringTable.GetMessageText(63456)).ToLower()
                                                        tsTimes = tsTimes & LookupString(5448) & thisSplit.EndTime.ToString(LookupString(63456)).ToLower()
                                                        deptcode = ""
                                                        If chkShowDepts.Checked Then
                                                            If thisSplit.Department <> "" Then
                                                                deptcode = thisSplit.Department
                                                            End If
                                                        End If
                                                        If chkShowRoles.Checked Then
                                                            If tsRole <> "" Then
                                                                deptcode = deptcode & If(deptcode = "", "", LookupString(17368)) & tsRole
                                                            End If
                                                        End If
                                                        tsTimes = tsTimes & If(deptcode = "", "", LookupString(44902) & deptcode & StringTable.StringTable.GetMessageText(16844))
                                                    End If
                                                End If
                                            Next
                                            ' A detailed paid row is added even when no split
                                            ' qualified, with zero hours and empty times.
                                            tsHrs = Math.Round(tsMins * 100 / 60, 0) / 100
                                            AddDataRow(code, siteName, tsDate, tsStaffCode, TSstaffName, tsDeptName, tsRole, StringTable.StringTable.GetMessageText(52322), tsTimes, tsHrs, tsRate)
                                        ElseIf tsDayShift.Splits.Count > 0 Then
                                            ' The summary uses the same paid test as the detailed
                                            ' branch. Its role comes from the first paid split,
                                            ' falling back to Job.
                                            jobType = ""
                                            sumTimes = ""
                                            sumMins = 0
                                            firstStart = ""
                                            latestout = ""
                                            For Each dsplit In tsDayShift.Splits
                                                If dsplit.TSColumns.Count > 0 Then
                                                    sumPaid = True
                                                    If dsplit.Role <> "" Then
                                                        sumRoleNo = IndexOfRole(payGroupInfo, dsplit.Role, tsStaff.PayGroup)
                                                        If sumRoleNo <> -1 Then
                                                            For sumRuleNo = 0 To payGroupInfo.Roles(sumRoleNo).Rules.Count - 1
                                                                sumCol = payGroupInfo.Roles(sumRoleNo).Rules(sumRuleNo).Col
                                                                sumColNo = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(payGroupInfo, sumCol)
                                                                If sumColNo <> -1 Then
                                                                    If payGroupInfo.Columns(sumColNo).ExclFromHrsPaid Then
                                                                        sumPaid = False
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                    If sumPaid Then
                                                        If jobType = "" Then
                                                            jobType = dsplit.Role
                                                            If jobType = "" Then
                                                                jobType = dsplit.Job
                                                            End If
                                                        End If
                                                        ' The span runs from the first paid split's start to
                                                        ' the end of the last paid split in list order. If
                                                        ' no split qualifies, sumTimes stays empty and the
                                                        ' row is still added with zero hours.
                                                        If firstStart = "" Then
                                                            firstStart = dsplit.StartTime.ToString(LookupString(63456)).ToLower()
                                                        End If
                                                        latestout = dsplit.EndTime.ToString(StringTable.StringTable.GetMessageText(63456)).ToLower()
                                                        sumMins = sumMins + (dsplit.EndTime - dsplit.StartTime).TotalMinutes
                                                    End If
                                                End If
                                            Next
                                            If firstStart <> "" Then
                                                If latestout <> "" Then
                                                    sumTimes = firstStart & LookupString(5448) & latestout
                                                End If
                                            End If
                                            sumHrs = Math.Round(sumMins * 100 / 60, 0) / 100
                                            AddDataRow(code, siteName, tsDate, tsStaffCode, TSstaffName, tsDeptName, jobType, StringTable.StringTable.GetMessageText(52322), sumTimes, sumHrs, tsRate)
                                        End If
                                        tsDayShift = Nothing
                                    End If
                                Next
                                D_Day = Nothing
                            End If
                        Next
                        thisTimesheet = Nothing
                    Next
                End If
            End If

            ' The form is unlocked once per site, whether or not the account check passed.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, userName, True, False)
        Next sitecount

        _comodLockForm.ForceReEnableControls(Nothing)

        ' Differences are only worked out when rows exist. Each button reads two hour columns from
        ' the row, and rdall reads three. The 561772 column is visible only with buttons that load
        ' rosters, the 561838 column only with buttons that load clocks, and the 561922 column
        ' only with buttons that load timesheets.
        If ResultTable.Rows.Count > 0 Then
            For rowNo = 0 To ResultTable.Rows.Count - 1
                firstHrs = 0
                secondHrs = 0
                thirdHrs = 0
                If rdClockVPaid.Checked Then
                    firstHrs = CSng(ResultTable.Rows(rowNo)(StringTable.StringTable.GetMessageText(561838)))
                    secondHrs = CSng(ResultTable.Rows(rowNo)(LookupString(561922)))
                End If
                If rdRosterVPaid.Checked Then
                    firstHrs = CSng(ResultTable.Rows(rowNo)(StringTable.StringTable.GetMessageText(561772)))
                    secondHrs = CSng(ResultTable.Rows(rowNo)(LookupString(561922)))
                End If
                If rdRosterVClock.Checked Then
                    firstHrs = CSng(ResultTable.Rows(rowNo)(StringTable.StringTable.GetMessageText(561772)))
                    secondHrs = CSng(ResultTable.Rows(rowNo)(StringTable.StringTable.GetMessageText(561838)))
                End If
                If rdall.Checked Then
                    firstHrs = CSng(ResultTable.Rows(rowNo)(LookupString(561838)))
                    secondHrs = CSng(ResultTable.Rows(rowNo)(LookupString(561772)))
                    thirdHrs = CSng(ResultTable.Rows(rowNo)(LookupString(561922)))
                End If

                ' hrsDiff is second minus first, in hours. The three minute values are second
                ' minus first, third minus first and third minus second. Outside rdall, thirdHrs
                ' stays 0 and only hrsDiff is used.
                hrsDiff = secondHrs - firstHrs
                diffMins1 = (secondHrs - firstHrs) * 60
                diffMins2 = (thirdHrs - firstHrs) * 60
                diffMins3 = (thirdHrs - secondHrs) * 60

                If rdall.Checked Then
                    ' The threshold is in minutes and is compared with the absolute difference.
                    ' Val gives 0 for text that does not start with a number, and a zero threshold
                    ' keeps every difference. Example: first 7.50 and second 8.00 hours is a
                    ' 30-minute difference; a threshold of 15 keeps 0.5 hours, while a threshold
                    ' of 45 stores 0.
                    show1 = Math.Abs(diffMins1) >= Val(txtthreshold.Text) Or Val(txtthreshold.Text) = 0
                    show2 = Math.Abs(diffMins2) >= Val(txtthreshold.Text) Or Val(txtthreshold.Text) = 0
                    show3 = Math.Abs(diffMins3) >= Val(txtthreshold.Text) Or Val(txtthreshold.Text) = 0
                    ResultTable.Rows(rowNo)(LookupString(561980)) = If(show1, diffMins1 / 60, 0)
                    ResultTable.Rows(rowNo)(LookupString(562114)) = If(show2, diffMins2 / 60, 0)
                    ResultTable.Rows(rowNo)(LookupString(562260)) = If(show3, diffMins3 / 60, 0)
                    ' Each dollar difference is the stored hour difference times the 321076
                    ' column. A difference zeroed by the threshold therefore also gives zero
                    ' dollars.
                    ResultTable.Rows(rowNo)(StringTable.StringTable.GetMessageText(562042)) = ResultTable.Rows(rowNo)(LookupString(561980)) * ResultTable.Rows(rowNo)(LookupString(321076))
                    ResultTable.Rows(rowNo)(LookupString(562182)) = ResultTable.Rows(rowNo)(StringTable.StringTable.GetMessageText(562114)) * ResultTable.Rows(rowNo)(LookupString(321076))
                    ResultTable.Rows(rowNo)(StringTable.StringTable.GetMessageText(562330)) = ResultTable.Rows(rowNo)(StringTable.StringTable.GetMessageText(562260)) * ResultTable.Rows(rowNo)(LookupString(321076))
                Else
                    ' With a single pair of columns, the same threshold rule decides whether
                    ' hrsDiff or 0 is stored.
                    If Math.Abs(hrsDiff * 60) >= Val(txtthreshold.Text) Or Val(txtthreshold.Text) = 0 Then
                        ResultTable.Rows(rowNo)(LookupString(562410)) = hrsDiff
                    Else
                        ResultTable.Rows(rowNo)(LookupString(562410)) = 0
                    End If
                    ResultTable.Rows(rowNo)(StringTable.StringTable.GetMessageText(562442)) = ResultTable.Rows(rowNo)(LookupString(562410)) * ResultTable.Rows(rowNo)(LookupString(321076))
                End If
            Next

            ' The sort always comes from the 562576 text. A filter is added only when the
            ' threshold is non-zero, using the 562688 text for rdall and the 562642 text
            ' otherwise.
            sortOrder = LookupString(562576)
            rowFilter = ""
            If rdall.Checked Then
                If Val(txtthreshold.Text) = 0 Then
                    rowFilter = ""
                Else
                    rowFilter = LookupString(562688)
                End If
            ElseIf Val(txtthreshold.Text) <> 0 Then
                rowFilter = LookupString(562642)
            End If
            LRRS = ResultTable.Select(rowFilter, sortOrder)
            ' CopyToDataTable throws on an empty sequence. When no row passes the filter, an
            ' empty copy of the table's columns is used instead.
            If LRRS.Length > 0 Then
                ResultTable = LRRS.CopyToDataTable()
            Else
                ResultTable = ResultTable.Clone()
            End If
        End If

        ' Grid columns are declared after the data is built, in display order. The first column
        ' groups the report and starts a new page for each value.
        cAddedColumn = GridActions.addColumn(LookupString(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        cAddedColumn.PageBreak = True
        SetColumnGroupBy(cAddedColumn, True)

        ' The 561716 column is added and grouped only when grouping by period is ticked.
        If CType(GetGroupByPeriod(Me), CheckBox).Checked Then
            cAddedColumn = GridActions.addColumn(LookupString(561716), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            cAddedColumn.ColumnFormat = StringTable.StringTable.GetMessageText(562938)
            SetColumnGroupBy(cAddedColumn, True)
        End If

        ' This column is grouped only when the range is more than one day apart by DateDiff. From
        ' the 1st to the 3rd gives 2 and groups; from the 1st to the 2nd gives 1 and does not.
        cAddedColumn = GridActions.addColumn(StringTable.StringTable.GetMessageText(272256), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        cAddedColumn.PageBreak = False
        SetColumnGroupBy(cAddedColumn, DateDiff(DateInterval.Day, firstWeekDate, UpToDate) > 1)

        ' These three columns are private. One of them is the 321076 column used as the multiplier
        ' for the dollar differences above.
        GridActions.addColumn(LookupString(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn(LookupString(67442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn(LookupString(321076), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        ' Each hours column and its dollar column are visible only for the buttons that load that
        ' source, and columns left hidden are also marked IsPrivate. Dollar columns additionally
        ' need chkIncludeDollars ticked.
        cAddedColumn = GridActions.addColumn(StringTable.StringTable.GetMessageText(561746), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        cAddedColumn.Visible = rdRosterVClock.Checked Or rdRosterVPaid.Checked Or rdall.Checked
        cAddedColumn.IsPrivate = Not cAddedColumn.Visible

        cAddedColumn = GridActions.addColumn(LookupString(561772), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        cAddedColumn.Visible = rdRosterVClock.Checked Or rdRosterVPaid.Checked Or rdall.Checked
        cAddedColumn.IsPrivate = Not cAddedColumn.Visible
        cAddedColumn.ColumnFormat = StringTable.StringTable.GetMessageText(496520)
        cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        cAddedColumn = GridActions.addColumn(LookupString(561800), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        cAddedColumn.Visible = chkIncludeDollars.Checked AndAlso (rdRosterVClock.Checked Or rdRosterVPaid.Checked Or rdall.Checked)
        cAddedColumn.IsPrivate = Not cAddedColumn.Visible
        cAddedColumn.ColumnFormat = StringTable.StringTable.GetMessageText(552036)
        cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        cAddedColumn = GridActions.addColumn(StringTable.StringTable.GetMessageText(523120), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        cAddedColumn.Visible = rdRosterVClock.Checked Or rdClockVPaid.Checked Or rdall.Checked
        cAddedColumn.IsPrivate = Not cAddedColumn.Visible

        cAddedColumn = GridActions.addColumn(LookupString(561838), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        cAddedColumn.Visible = rdRosterVClock.Checked Or rdClockVPaid.Checked Or rdall.Checked
        cAddedColumn.IsPrivate = Not cAddedColumn.Visible
        cAddedColumn.ColumnFormat = LookupString(496520)
        cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        cAddedColumn = GridActions.addColumn(StringTable.StringTable.GetMessageText(561864), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        cAddedColumn.Visible = chkIncludeDollars.Checked AndAlso (rdRosterVClock.Checked Or rdClockVPaid.Checked Or rdall.Checked)
        cAddedColumn.IsPrivate = Not cAddedColumn.Visible
        cAddedColumn.ColumnFormat = LookupString(552036)
        cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        GridActions.addColumn(StringTable.StringTable.GetMessageText(561900), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).Visible = rdClockVPaid.Checked Or rdRosterVPaid.Checked Or rdall.Checked

        cAddedColumn = GridActions.addColumn(LookupString(561922), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        cAddedColumn.Visible = rdClockVPaid.Checked Or rdRosterVPaid.Checked Or rdall.Checked
        cAddedColumn.IsPrivate = Not cAddedColumn.Visible
        cAddedColumn.ColumnFormat = LookupString(496520)
        cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        cAddedColumn = GridActions.addColumn(LookupString(561946), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        cAddedColumn.Visible = chkIncludeDollars.Checked AndAlso (rdClockVPaid.Checked Or rdRosterVPaid.Checked Or rdall.Checked)
        cAddedColumn.IsPrivate = Not cAddedColumn.Visible
        cAddedColumn.ColumnFormat = LookupString(552036)
        cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        ' rdall gets three difference columns, each with a dollar column. Every other button gets
        ' the single 562410 difference column with its 562442 dollar column, matching what the
        ' difference pass filled.
        If rdall.Checked Then
            cAddedColumn = GridActions.addColumn(LookupString(561980), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            cAddedColumn.ColumnFormat = LookupString(496520)
            cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

            cAddedColumn = GridActions.addColumn(StringTable.StringTable.GetMessageText(562042), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            cAddedColumn.Visible = chkIncludeDollars.Checked
            cAddedColumn.IsPrivate = Not cAddedColumn.Visible
            cAddedColumn.ColumnFormat = StringTable.StringTable.GetMessageText(552036)
            cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

            cAddedColumn = GridActions.addColumn(StringTable.StringTable.GetMessageText(562114), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            cAddedColumn.ColumnFormat = LookupString(496520)
            cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

            cAddedColumn = GridActions.addColumn(LookupString(562182), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            cAddedColumn.Visible = chkIncludeDollars.Checked
            cAddedColumn.IsPrivate = Not cAddedColumn.Visible
            cAddedColumn.ColumnFormat = LookupString(552036)
            cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

            cAddedColumn = GridActions.addColumn(StringTable.StringTable.GetMessageText(562260), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            cAddedColumn.ColumnFormat = LookupString(496520)
            cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

            cAddedColumn = GridActions.addColumn(LookupString(562330), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            cAddedColumn.Visible = chkIncludeDollars.Checked
            cAddedColumn.IsPrivate = Not cAddedColumn.Visible
            cAddedColumn.ColumnFormat = LookupString(552036)
            cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
        Else
            cAddedColumn = GridActions.addColumn(LookupString(562410), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            cAddedColumn.ColumnFormat = LookupString(496520)
            cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

            cAddedColumn = GridActions.addColumn(LookupString(562442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            cAddedColumn.Visible = chkIncludeDollars.Checked
            cAddedColumn.IsPrivate = Not cAddedColumn.Visible
            cAddedColumn.ColumnFormat = StringTable.StringTable.GetMessageText(552036)
            cAddedColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
        End If

        ' Grand totals, groups and the filter row are switched on after every column exists.
        ' TitleValuesChanged then runs with no sender.
        GridActions.ShowGrandTotal = True
        SetShowGroups(GetReportGroup(Me), True)
        SetFilterRow(GetReportGroup(Me), True)
        TitleValuesChanged(Nothing, Nothing)
        CompilerShims.RosterHelpers.UnlockForm(Nothing, userName, True, False)
        ' Assigns fresh clones of the copies taken at the start back to _comodFiles, so later
        ' changes to lochSettings or accessCopy do not reach the live objects.
        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(lochSettings)
        _comodFiles.Access = _comodMain.Clone(accessCopy)
        Return ResultTable
    End Function
End Class
End Namespace
