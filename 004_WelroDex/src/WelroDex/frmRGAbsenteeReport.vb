' Implements an absentee report in the base report wizard: the user picks sites, a period and
' optionally staff and roles. GetData then walks each selected site's rosters day by day for every
' active staff member. For each rostered day it compares the shift's rostered minutes with minutes
' tied to leave and selected roles, and uses clock-in pairs to decide whether the day counts as
' absent or short hours. Each reported day becomes one AbsenteeDT row through AddRowToReportTable.
' After the loop the rows are sorted, grid columns are declared, the shared GarviDex and Access
' settings are restored from clones, and the headings and title are refreshed. LoadSteps must run
' first, because it links the site, period and staff selectors that GetData reads.
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex
    Public Class frmRGAbsenteeReport
        Inherits frmRGBaseReport

        ''' <summary>
        ''' Report key and title handed to the base form in the Load handler.
        ''' </summary>
        Dim ReportIDKey As String = "Absences"
        Dim ReportTitleLoch As String = "Absentee Report"
        Dim QueryUtil As New Utils
        ''' <summary>
        ''' Site selector for the first wizard step; GetData and LoadUserRoles read its selected
        ''' keys, and its grid-selection event drives the staff and period selectors.
        ''' </summary>
        Public SRSites As New frmRGSiteListSelection
        ''' <summary>
        ''' Period selector whose dtpStart and dtpEnd values bound every date GetData reports and
        ''' appear in the title.
        ''' </summary>
        Public SrPeriodSel As New frmRGDateRangeOrPeriodSelection
        Dim RoleDict As New SortedList(Of String, String)
        ''' <summary>
        ''' Result table, recreated by MakeDataTable at the start of each GetData run and replaced
        ''' by a sorted copy at the end.
        ''' </summary>
        Public AbsenteeDT As New DataTable
        ''' <summary>
        ''' Raised by chkSelectAll after it changes every role check, with the checkbox as sender.
        ''' </summary>
        Public Event GridSelectionChanged(sender As Object, e As EventArgs)
        Private udExpense As Boolean = False
        Private xRoleDic As SortedList(Of String, clGarviDexSettings)
        ''' <summary>
        ''' Staff selector for the third step; an empty SelectedStaff result makes GetData report on
        ''' all staff.
        ''' </summary>
        Private SrStaff As frmRGStaffSelection = New frmRGStaffSelection()
        Dim liVisibleStaff As SortedList(Of String, clsSiteFiles) = New SortedList(Of String, clsSiteFiles)
        Private UserKeyToUse As LoginSettings
        Private UserAccount_Username As LoginSettings
        Dim Roles As List(Of String) = New List(Of String)
        Private blLoadUserRoles As Boolean = False
        Public UpdateNeeded As Boolean = False
        Dim ctlCollection As SortedList(Of String, ComboBox) = New SortedList(Of String, ComboBox)

        Public Event RefreshSiteList()

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Stores the given site settings list in xRoleDic; otherwise the same as the parameterless
        ''' constructor.
        ''' </summary>
        Public Sub New(ByVal SiteList As SortedList(Of String, clGarviDexSettings))
            MyBase.New()
            InitializeComponent()
            xRoleDic = SiteList
        End Sub

        ''' <summary>
        ''' Loading stays True while the report identity, data-binding flag and skin are applied, so
        ''' handlers that check it can skip work during setup.
        ''' </summary>
        Private Sub frmRGDept_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
            Loading = True
            ReportID = ReportIDKey
            ReportTitle = ReportTitleLoch
            DoNotDatabind = True
            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
            Loading = False
        End Sub

        ''' <summary>
        ''' Builds the three wizard steps in order: sites, dates, staff. When the site grid
        ''' selection changes, LoadStaff and SiteGridChanged both run, so the staff and period
        ''' selectors follow the chosen sites. The staff selector's own refresh request also reloads
        ''' it. FixHeadings is hooked to ReportReady so heading line breaks are applied whenever the
        ''' base form shows the grid.
        ''' </summary>
        Public Overrides Sub LoadSteps()

            Dim DeptID As Integer = -1
            ' Step ids returned by AddStep are reused in DeptID only to attach each collector to
            ' the step just added.
            DeptID = AddStep("Sites", "Select Sites to include", 0, Nothing)
            AddCollectorToStep(DeptID, SRSites, DockStyle.Fill)
            AddHandler SRSites.GridSelectionChanged, AddressOf LoadStaff
            AddHandler SrStaff.RefreshSiteList, AddressOf LoadStaff
            DeptID = AddStep("Dates", "Select the report period", 1, Nothing)
            ' The period selector is set to draw periods from timesheets before it is attached to
            ' its step.
            SrPeriodSel(True) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
            AddCollectorToStep(DeptID, SrPeriodSel, DockStyle.Fill)
            DeptID = AddStep("Staff", "Select Staff to Report On", 3, Nothing)
            AddCollectorToStep(DeptID, SrStaff, DockStyle.Fill)
            AddHandler SRSites.GridSelectionChanged, AddressOf SiteGridChanged
            AddHandler ReportReady, AddressOf FixHeadings

        End Sub

        ''' <summary>
        ''' Header cells in grid row 0 use "!" as a line-break marker. Each one found is replaced
        ''' with a CR-LF and the row is resized to fit, so "Clock!Times" shows on two lines. Any
        ''' grid error is swallowed, but ApplyReportGridActions still runs afterwards.
        ''' </summary>
        Public Sub FixHeadings()
            Try
                Dim Flex As C1.Win.C1FlexGrid.C1FlexGrid = Me.ReportGrid

                Flex.Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
                Dim Last As Integer = Flex.Cols.Count - 1
                Dim col As Integer = 0
                For col = 0 To Last
                    If Flex(0, col) IsNot Nothing AndAlso Flex(0, col).Contains("!") Then
                        Flex(0, col) = Flex(0, col).Replace("!", vbCrLf)
                        Flex.AutoSizeRow(0)
                    End If
                Next
                Flex = Nothing
            Catch ex As Exception
            End Try

            ApplyReportGridActions()
        End Sub

        ''' <summary>
        ''' Points the period selector at the currently selected sites and sets its source to
        ''' timesheet periods again, so the offered periods match the site choice.
        ''' </summary>
        Public Sub Loadperiods()
            SrPeriodSel.ShowPeriodSel = True
            SrPeriodSel.SiteList = SRSites.SelectedSitesGarviDexList
            SrPeriodSel(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
        End Sub

        ''' <summary>
        ''' Passes the selected sites to the staff selector only while its ucchkSelStaff option is
        ''' on; otherwise the staff list is left alone.
        ''' </summary>
        Public Sub LoadStaff()
            If SrStaff.ucchkSelStaff(False) Then
                SrStaff.SiteList = SRSites.SelectedSitesGarviDexList
            End If
        End Sub

        Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Loadperiods()
        End Sub

        ''' <summary>
        ''' Validates one wizard step by index. Step 0 needs at least one selected site. Step 1
        ''' needs a start date no later than the end date. Any other index, including the staff
        ''' step, is always valid. Collected messages are shown together in one exclamation box, one
        ''' per line, and the returned flag tells the wizard whether to move on.
        ''' </summary>
        Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
            Dim Valid As Boolean = True
            Dim liErrors As New List(Of String)
            Dim ErrorStr As String
            Select Case TabIndex
                Case 0
                    ' SRSites(False) is used here and in the loops below as the count of selected
                    ' sites.
                    If SRSites(False) = 0 Then
                        liErrors.Add("At least one Outlet must be selected")
                        Valid = False
                    End If
                Case 1
                    'The start date must not be later than the end date
                    Valid = SrPeriodSel.dtpStart.Value <= SrPeriodSel.dtpEnd.Value
                    If Not Valid Then
                        liErrors.Add("Please select an earlier 'Start' date than the 'Finish' date")
                        Valid = False
                    End If
            End Select
            ErrorStr = ""
            For Each errMsg As String In liErrors
                ErrorStr = ErrorStr & errMsg & vbCrLf
            Next
            If ErrorStr <> "" Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrorStr, MsgBoxStyle.Exclamation, Nothing)
            End If
            Return Valid

        End Function

        ''' <summary>
        ''' Rebuilds the role checklist from the allowances of every selected site. The same site
        ''' and settings lookup is used as in GetData, on clones so the shared objects are not
        ''' touched. A name is added once, checked by default, at the first site where it is active.
        ''' A name that is inactive at one site can still be added from a later site, because
        ''' skipped names are not recorded in liAllRoles.
        ''' </summary>
        Public Sub LoadUserRoles()
            Dim liAllRoles As New System.Collections.Generic.List(Of String)
            Dim xGarviDex As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
            Dim xAccess As clAccess = _comodMain.Clone(_comodFiles.Access)
            grdUserRoles.Items.Clear()
            For i As Integer = 0 To SRSites(False) - 1
                Dim xSiteKey As String = SRSites.SelectedSitesList(True).Keys(i)
                Dim XClass As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, xSiteKey, xGarviDex, xAccess)
                ' The site name is fetched before Site_UserSettings is read, following the same
                ' call order as GetData.
                XClass.SiteName()
                Dim SiteUserSettings As Core.UserSettings = XClass.Site_UserSettings()

                For RoleindexX As Integer = 0 To SiteUserSettings.Allowances.Count - 1
                    Dim iterationName As String = SiteUserSettings.Allowances.Keys(RoleindexX)

                    If Not liAllRoles.Contains(iterationName) Then
                        If SiteUserSettings.Allowances(iterationName).Inactive Then
                            Continue For
                        End If
                        Dim l As ListViewItem = grdUserRoles.Items.Add("")
                        l.SubItems.Add(iterationName)
                        l.Checked = True
                        liAllRoles.Add(iterationName)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Returns the second-column text of each checked role, without duplicates, and only while
        ''' chkSelUserRoles is on. Otherwise the list is empty and GetData reports on leave roles
        ''' only.
        ''' </summary>
        Public ReadOnly Property SelectedRoles() As System.Collections.Generic.List(Of String)
            Get
                Dim ListIs As New List(Of String)
                If chkSelUserRoles(False) Then

                    For Iterator As Integer = 0 To grdUserRoles.CheckedItems.Count - 1

                        If Not ListIs.Contains(grdUserRoles.CheckedItems(Iterator).SubItems(1).Text) Then
                            ListIs.Add(grdUserRoles.CheckedItems(Iterator).SubItems(1).Text)
                        End If

                    Next
                End If
                Return ListIs

            End Get
        End Property

        ''' <summary>
        ''' Defines the eleven columns AddRowToReportTable fills. Only Date is typed, as DateTime,
        ''' so the final Site, Name, Date sort orders days by date rather than as text.
        ''' </summary>
        Public Overridable Sub MakeDataTable()
            Me.AbsenteeDT = New DataTable
            With Me.AbsenteeDT
                .Columns.Add("Site")
                .Columns.Add("Name")
                .Columns.Add("Date", GetType(DateTime))
                .Columns.Add("Comment")
                .Columns.Add("Roles")
                .Columns.Add("StartEnd")
                .Columns.Add("Job")
                .Columns.Add("Splits")
                .Columns.Add("Status")
                .Columns.Add("SiteKey")
                .Columns.Add("Code")
            End With
        End Sub

        ''' <summary>
        ''' Declares grid behaviour for the report. Site and Name are grouped with a page break at
        ''' each group, SiteKey and Code are kept private, and no grand total row is shown.
        ''' </summary>
        Private Sub MakeReportColumns()
            Dim ColItem As clGRidActions.ClColumnProperties = GridActions.addColumn("Site", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ColItem.PageBreak = True
            ColItem.GroupBy = True
            ColItem = GridActions.addColumn("Name", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ColItem.PageBreak = True
            ColItem.GroupBy = True
            GridActions.addColumn("SiteKey", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            GridActions.addColumn("Code", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            GridActions.ShowGrandTotal = False
        End Sub

        ''' <summary>
        ''' Builds the absentee rows. For each selected site it loads pay group, staff list,
        ''' timesheets, rosters, clock times and leave for the period. For each active staff member
        ''' in scope it then steps through every roster day in the period and decides whether the
        ''' day is short enough to report. After the loop it sorts the rows, declares the columns
        ''' and puts back the shared settings objects before returning the table.
        ''' </summary>
        Public Overrides Function GetData() As System.Data.DataTable

            Dim CurrentUser As String ' The username for this query.
            Dim GarviDexCopy As clGarviDexSettings
            Dim AccessCopy As clAccess
            Dim StartDate As DateTime
            Dim EndDate As DateTime
            Dim selectedStaff As SortedList(Of String, List(Of String))
            Dim SelRoles As List(Of String)
            Dim TempDate As DateTime
            Dim xSiteKey As String
            Dim SiteName As String
            Dim SitePayGroup As Core.PayGroup
            Dim UserList As Core.StaffList
            Dim AllTimeSheets As List(Of Core.Timesheet)
            Dim AllRosters As List(Of Core.Roster)
            Dim AllClockTimes As List(Of Core.ClockTimes)
            Dim StaffLeave As Core.LeaveList
            Dim StaffCode As String
            Dim StaffMongoId As Long
            Dim LeaveIndex As Integer
            Dim ReportDay As DateTime
            Dim DayLeave As Core.LeaveItem
            Dim ReportRoles As List(Of String)
            Dim ShiftIndex As Integer
            Dim RosterShift As Core.Roster.Shift
            Dim RosteredMins As Single
            Dim SplitSpan As TimeSpan
            Dim SplitMins As Integer
            Dim MinsRostered As Integer
            Dim TimesheetShift As Core.Timesheet.Shift
            Dim TimesheetShiftIndex As Integer
            Dim TimesheetTotal As Single
            Dim ClockList As Core.APIIDList(Of Core.ClockTimes.ClockTime)
            Dim EntryIndex As Integer
            Dim ClockTimesIndex As Integer
            Dim ClockedMins As Single
            Dim TimesheetMins As Single
            Dim ExpectedMins As Integer
            Dim LeaveMins As Integer
            Dim ReportIt As Boolean
            Dim ShortMins As Integer
            Dim AbsentComment As String
            Dim ClockedComment As String
            Dim ShortTime As String
            Dim ShortHours As Single
            Dim PayGroupCode As String
            Dim DayParts As List(Of clPeriod)

            MakeDataTable()
            CurrentUser = Cloud.Session.modSession.Username
            GarviDexCopy = _comodMain.Clone(_comodFiles.GarviDex)
            AccessCopy = _comodMain.Clone(_comodFiles.Access)

            TempDate = SrPeriodSel.dtpStart.Value
            ' Formatting and parsing the picker values drops the time of day, so both bounds are
            ' whole dates and compare cleanly with the midnight ReportDay values built below.
            StartDate = CDate(TempDate.ToString("dd-MMM-yy"))
            TempDate = SrPeriodSel.dtpEnd.Value
            EndDate = CDate(TempDate.ToString("dd-MMM-yy"))
            selectedStaff = SrStaff.SelectedStaff
            ' Read once before the loops, so toggling roles during the run has no effect on it.
            SelRoles = SelectedRoles

            ' Each site reads from the GarviDex and Access clones taken above rather than from the
            ' shared objects.
            For SiteIndex As Integer = 0 To SRSites(False) - 1
                xSiteKey = SRSites.SelectedSitesList(True).Keys(SiteIndex)
                Dim ls As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, xSiteKey, GarviDexCopy, AccessCopy)
                SiteName = ls.SiteName()
                ls.Site_GarviDex()
                ls.Site_UserSettings()
                SitePayGroup = ls.Site_PayGroups(Me).Current
                UserList = ls.Site_Stafflist()
                AllTimeSheets = ls.Site_ListOfTimeSheets(Me, StartDate, EndDate, False, True, False)
                AllRosters = ls.Site_ListOfRosters(Me, StartDate, EndDate)
                AllClockTimes = ls.Site_ListOfClockTimes(StartDate, EndDate)
                StaffLeave = Nothing
                ' StaffLeave is cleared first so a site whose leave read returns nothing is not
                ' matched against the previous site's leave.
                LeaveUtilsv2_0.modAPILeavev2_0.Read(Me, xSiteKey, Nothing, StaffLeave, True, False)

                For StaffIndex As Integer = 0 To UserList.Items.Count - 1
                    StaffCode = UserList.Items(StaffIndex).Code
                    ' Staff with any termination date set are left out entirely, whatever the
                    ' period.
                    If UserList.Items(StaffIndex).TerminationDate.[Set] Then
                        Continue For
                    End If
                    StaffMongoId = UserList.Items(StaffIndex).Mongo_Id
                    ' An empty selection means every staff member. Otherwise the staff code must
                    ' be listed under this exact site key, so the same code picked at another site
                    ' does not count.
                    If selectedStaff.Count <> 0 AndAlso Not (selectedStaff.ContainsKey(xSiteKey) AndAlso selectedStaff(xSiteKey).Contains(StaffCode)) Then
                        Continue For
                    End If

                    ' Finds this staff member's leave record by id. The loop does not stop at a
                    ' match, so if several records share the id the last one is used; -1 means no
                    ' leave.
                    LeaveIndex = -1
                    If StaffLeave IsNot Nothing Then
                        For LeaveIter As Integer = 0 To StaffLeave.Items.Count - 1
                            If StaffLeave.Items(LeaveIter).StaffId = StaffMongoId Then
                                LeaveIndex = LeaveIter
                            End If
                        Next
                    End If

                    ' Every day of every roster is visited. ReportDay is the roster's start date
                    ' plus the day offset, so a roster starting on a Monday gives Thursday at
                    ' DayIndex 3.
                    For RosterIndex As Integer = 0 To AllRosters.Count - 1
                        For DayIndex As Integer = 0 To AllRosters(RosterIndex).Days.Count - 1
                            TempDate = AllRosters(RosterIndex).StartDate
                            TempDate = TempDate.Date
                            ReportDay = TempDate.AddDays(DayIndex)

                            ' With the weekend option ticked, Saturdays and Sundays are never
                            ' reported.
                            If chkExcludeWeekends.Checked Then
                                If ReportDay.DayOfWeek = DayOfWeek.Saturday OrElse ReportDay.DayOfWeek = DayOfWeek.Sunday Then
                                    Continue For
                                End If
                            End If

                            ' Any day for which GetDaysParts returns parts, given the public and
                            ' local holiday lists, is skipped.
                            DayParts = _comodMain.GetDaysParts(ReportDay, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                            If DayParts IsNot Nothing AndAlso DayParts.Count <> 0 Then
                                Continue For
                            End If

                            ' Rosters can start before or end after the chosen period, so their
                            ' days outside it are dropped here.
                            If StartDate > ReportDay OrElse EndDate < ReportDay Then
                                Continue For
                            End If

                            ' Uses the first leave item dated ReportDay. If that item has no
                            ' splits, DayLeave stays Nothing, and the search still stops there.
                            DayLeave = Nothing
                            If LeaveIndex <> -1 Then
                                For LeaveItemIndex As Integer = 0 To StaffLeave.Items(LeaveIndex).Items.Count - 1
                                    If StaffLeave.Items(LeaveIndex).Items(LeaveItemIndex).Date = ReportDay Then
                                        If StaffLeave.Items(LeaveIndex).Items(LeaveItemIndex).Splits.Count > 0 Then
                                            DayLeave = StaffLeave.Items(LeaveIndex).Items(LeaveItemIndex)
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If

                            ' The roles that count for this day are every leave role in the site's
                            ' current pay group plus the user's selected roles, without
                            ' duplicates. With no roles selected only leave roles count.
                            ReportRoles = New List(Of String)
                            For RoleIndex As Integer = 0 To SitePayGroup.Roles.Count - 1
                                If SitePayGroup.Roles(RoleIndex).IsLeave Then
                                    If Not ReportRoles.Contains(SitePayGroup.Roles(RoleIndex).Name) Then
                                        ReportRoles.Add(SitePayGroup.Roles(RoleIndex).Name)
                                    End If
                                End If
                            Next
                            For SelRoleIndex As Integer = 0 To SelRoles.Count - 1
                                If Not ReportRoles.Contains(SelRoles(SelRoleIndex)) Then
                                    ReportRoles.Add(SelRoles(SelRoleIndex))
                                End If
                            Next

                            ' Looks up this staff member's shift on the roster day; -1 means none,
                            ' which leaves RosterShift Nothing and skips the day further down.
                            ShiftIndex = Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(AllRosters(RosterIndex).Days(ReportDay), StaffCode)
                            RosterShift = Nothing
                            RosteredMins = 0
                            If ShiftIndex <> -1 Then
                                RosterShift = AllRosters(RosterIndex).Days(ReportDay).Shifts(ShiftIndex)
                                For SplitIndex As Integer = 0 To RosterShift.Splits.Count - 1
                                    ' Only splits with a non-blank role in ReportRoles add to
                                    ' RosteredMins.
                                    If RosterShift.Splits(SplitIndex).Role <> "" And ReportRoles.Contains(RosterShift.Splits(SplitIndex).Role) Then
                                        SplitSpan = RosterShift.Splits(SplitIndex).EndTime - RosterShift.Splits(SplitIndex).StartTime
                                        SplitMins = CInt(SplitSpan.TotalMinutes)
                                        ' When breaks are in use, a split longer than the
                                        ' threshold loses the inserted break minutes. For example,
                                        ' 09:00-17:00 is 480 minutes, and with a 300-minute
                                        ' threshold and a 30-minute break it adds 450.
                                        If _comodFiles.UserSettings.Breaks.Use AndAlso SplitMins > _comodFiles.UserSettings.Breaks.InsertWhenLongerThan Then
                                            RosteredMins += SplitMins - _comodFiles.UserSettings.Breaks.InsertMins
                                        Else
                                            RosteredMins += SplitMins
                                        End If
                                    End If
                                Next
                            End If

                            If RosterShift Is Nothing Then
                                Continue For
                            End If
                            ' MinsRostered is the whole shift's rostered time from the library,
                            ' using the same break settings. It is the base that the role minutes
                            ' are taken away from, and days with nothing rostered are dropped.
                            MinsRostered = RosterUtilsv2_0._Shift.modAPIShift.MinutesRostered(RosterShift, _comodFiles.UserSettings.Breaks.Use, _comodFiles.UserSettings.Breaks.InsertWhenLongerThan, _comodFiles.UserSettings.Breaks.InsertMins)
                            If MinsRostered <= 0 Then
                                Continue For
                            End If

                            TimesheetShift = Nothing
                            ' The timesheet for this day is the one whose start date equals the
                            ' roster's start date. The first shift there for the staff code that
                            ' has splits is used.
                            For TimesheetIndex As Integer = 0 To AllTimeSheets.Count - 1
                                If AllTimeSheets(TimesheetIndex).StartDate = AllRosters(RosterIndex).StartDate Then
                                    TimesheetShiftIndex = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(AllTimeSheets(TimesheetIndex).Days(ReportDay), StaffCode)
                                    If TimesheetShiftIndex <> -1 AndAlso AllTimeSheets(TimesheetIndex).Days(ReportDay).Shifts(TimesheetShiftIndex).Splits.Count > 0 Then
                                        TimesheetShift = AllTimeSheets(TimesheetIndex).Days(ReportDay).Shifts(TimesheetShiftIndex)
                                        Exit For
                                    End If
                                End If
                            Next

                            ClockList = Nothing
                            EntryIndex = -1
                            ClockTimesIndex = -1
                            ' The first clock-times record covering ReportDay is used.
                            ' ClockTimesIndex is recorded even when the staff member has no entry
                            ' in it, and EntryIndex then stays -1.
                            For ClockIter As Integer = 0 To AllClockTimes.Count - 1
                                ' Both bounds together match the clock-times record whose
                                ' StartDate to EndDate range covers ReportDay.
                                If AllClockTimes(ClockIter).StartDate <= ReportDay AndAlso AllClockTimes(ClockIter).EndDate >= ReportDay Then
                                    EntryIndex = StaffEntryLookup.EntryLookupModule.FindEntryIndex(AllClockTimes(ClockIter).Days(ReportDay), StaffMongoId)
                                    If EntryIndex <> -1 AndAlso AllClockTimes(ClockIter).Days(ReportDay).Entries(EntryIndex).Times.Count > 0 Then
                                        ClockList = AllClockTimes(ClockIter).Days(ReportDay).Entries(EntryIndex).Times
                                    End If
                                    ClockTimesIndex = ClockIter
                                    Exit For
                                End If
                            Next

                            ClockedMins = 0
                            If ClockList IsNot Nothing Then
                                ' Clock times are taken as in/out pairs by position, 0-1, 2-3 and
                                ' so on. A trailing unpaired time is ignored, so 09:00, 12:00,
                                ' 13:00 gives 180 minutes.
                                For ClockIndex As Integer = 0 To ClockList.Count - 1 Step 2
                                    If ClockIndex < ClockList.Count - 1 Then
                                        ClockedMins += (ClockList(ClockIndex + 1).Time - ClockList(ClockIndex).Time).TotalMinutes
                                    End If
                                Next
                            End If

                            TimesheetMins = 0
                            If TimesheetShift IsNot Nothing Then
                                TimesheetTotal = TimesheetUtilsv2_0._Shift.modAPIShift.TotalMinutesInclRoles(TimesheetShift)
                                For TsSplitIndex As Integer = 0 To TimesheetShift.Splits.Count - 1
                                    ' A timesheet split counts when either its role or its job is
                                    ' one of the report roles.
                                    If (TimesheetShift.Splits(TsSplitIndex).Role <> "" And ReportRoles.Contains(TimesheetShift.Splits(TsSplitIndex).Role)) OrElse _
                                       (TimesheetShift.Splits(TsSplitIndex).Job <> "" AndAlso ReportRoles.Contains(TimesheetShift.Splits(TsSplitIndex).Job)) Then
                                        TimesheetMins += (TimesheetShift.Splits(TsSplitIndex).EndTime - TimesheetShift.Splits(TsSplitIndex).StartTime).TotalMinutes
                                    End If
                                Next
                            End If

                            ' When no roster split carried a report role, leave minutes in report
                            ' roles for the day stand in. For example, a leave split 09:00-13:00
                            ' gives 240. Leave times are placed on ReportDay through
                            ' ConvertLeaveToDate so hours past midnight span correctly.
                            If RosteredMins = 0 Then
                                LeaveMins = 0
                                If DayLeave IsNot Nothing Then
                                    For LeaveSplitIndex As Integer = 0 To DayLeave.Splits.Count - 1
                                        If ReportRoles.Contains(DayLeave.Splits(LeaveSplitIndex).Role) Then
                                            LeaveMins += (ConvertLeaveToDate(DayLeave.Splits(LeaveSplitIndex).Span.EndTime, ReportDay) - ConvertLeaveToDate(DayLeave.Splits(LeaveSplitIndex).Span.StartTime, ReportDay)).TotalMinutes
                                        End If
                                    Next
                                End If
                                RosteredMins = LeaveMins
                            End If

                            ' When no report-role or leave minutes were found, the matching
                            ' timesheet minutes take their place as the expected figure.
                            ExpectedMins = CInt(RosteredMins)
                            If ExpectedMins = 0 Then
                                ExpectedMins = CInt(TimesheetMins)
                            End If

                            ' ShortMins is the rostered time not covered by report-role, leave or
                            ' timesheet minutes. The day is reported when that is positive and
                            ' either nothing was clocked or the uncovered time exceeds the clocked
                            ' time by more than 10 minutes. For example, 480 rostered with 240
                            ' expected gives 240; clocking 200 reports it (40), while clocking 235
                            ' does not (5).
                            ReportIt = False
                            ShortMins = MinsRostered - ExpectedMins
                            If ShortMins > 0 Then
                                If ClockedMins = 0 Then
                                    ReportIt = True
                                ElseIf ShortMins - ClockedMins > 10 Then
                                    ReportIt = True
                                End If
                            End If
                            If Not ReportIt Then
                                Continue For
                            End If

                            ' Default comments; one specific site key or one specific session
                            ' username switches them to labelled variants chosen by the staff
                            ' member's upper-cased pay group code.
                            AbsentComment = "Absent"
                            ClockedComment = "Short Hours"
                            If xSiteKey = "SITE01" OrElse Cloud.Session.modSession.Username = "report.user" Then
                                PayGroupCode = UserList.Items(StaffIndex).PayGroup.ToUpper
                                Select Case PayGroupCode
                                    Case "GROUP1", "GROUP2", "GROUP3", "GROUP4", "GROUP5", "GROUP6"
                                        AbsentComment = "Absent (Group)"
                                        ClockedComment = "Short Hours (Group)"
                                    Case Else
                                        AbsentComment = "Absent (Other)"
                                        ClockedComment = "Short Hours (Other)"
                                End Select
                            End If

                            ShortTime = ""
                            ' The gap left after clocked minutes is shown as hours and minutes.
                            ' For example, 150 short with nothing clocked gives 2.5 hours, Hrs 2
                            ' and Mins 30, so "2:30 hrs"; minutes are not zero-padded.
                            ShortHours = (ShortMins - ClockedMins) / 60
                            Dim Hrs As Single = Math.Truncate(ShortHours)
                            Dim Mins As Single = ShortHours * 60
                            Mins = Mins - Math.Truncate(ShortHours) * 60
                            Dim Secs As Single = (Mins - Math.Truncate(Mins)) * 60
                            Mins = Math.Truncate(Mins)
                            Secs = Math.Round(Secs, 0, MidpointRounding.AwayFromZero)
                            ShortTime = Hrs & ":" & Mins & " hrs"

                            ' No clock entry for the staff member, or no clock-times record
                            ' covering the day, makes the row "Not Clocked" with the absent
                            ' comment and no clock times.
                            If EntryIndex = -1 OrElse ClockTimesIndex = -1 Then
                                AddRowToReportTable(SiteName,
                                                    UserList,
                                                    StaffCode,
                                                    ReportDay,
                                                    xSiteKey,
                                                    AbsentComment,
                                                    RosterOtherSplits(RosterShift, ReportRoles),
                                                    SelectedRoleSplits(RosterShift, TimesheetShift, DayLeave, ReportRoles),
                                                    "",
                                                    ShortTime,
                                                    "Not Clocked")
                            ElseIf AllClockTimes(ClockTimesIndex).Days(ReportDay).Entries(EntryIndex).Times.Count > 0 Then
                                ' An entry with times gives a "Clocked" row with the short-hours
                                ' comment and the entry's clock times listed.
                                AddRowToReportTable(SiteName,
                                                    UserList,
                                                    StaffCode,
                                                    ReportDay,
                                                    xSiteKey,
                                                    ClockedComment,
                                                    RosterOtherSplits(RosterShift, ReportRoles),
                                                    SelectedRoleSplits(RosterShift, TimesheetShift, DayLeave, ReportRoles),
                                                    ClockEntryToString(AllClockTimes(ClockTimesIndex).Days(ReportDay).Entries(EntryIndex)),
                                                    ShortTime,
                                                    "Clocked")
                            Else
                                ' An entry that exists but holds no times is treated like no
                                ' entry: absent comment and "Not Clocked".
                                AddRowToReportTable(SiteName,
                                                    UserList,
                                                    StaffCode,
                                                    ReportDay,
                                                    xSiteKey,
                                                    AbsentComment,
                                                    RosterOtherSplits(RosterShift, ReportRoles),
                                                    SelectedRoleSplits(RosterShift, TimesheetShift, DayLeave, ReportRoles),
                                                    "",
                                                    ShortTime,
                                                    "Not Clocked")
                            End If
                        Next
                    Next
                Next
            Next

            ' Sorting through the default view and copying to a new table keeps the rows in Site,
            ' Name, Date order; an empty table is returned as built.
            If AbsenteeDT.Rows.Count > 0 Then
                Dim SortView As DataView = AbsenteeDT.DefaultView
                SortView.Sort = "Site, Name, Date"
                AbsenteeDT = SortView.ToTable()
            End If
            ' Columns are declared after the data exists, then headings and title are refreshed so
            ' the grid and title match this run's period.
            MakeReportColumns()
            ' The form is unlocked for the user captured at the start of the run.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, CurrentUser, True, False)
            ' _comodFiles.GarviDex and Access are replaced with the clones taken before the site
            ' loop. Whatever the loop left in them is undone.
            _comodFiles.GarviDex = _comodMain.Clone(GarviDexCopy)
            _comodFiles.Access = _comodMain.Clone(AccessCopy)
            FixHeadings()
            TitleValuesChanged(Nothing, Nothing)
            Return Me.AbsenteeDT

        End Function

        ''' <summary>
        ''' Turns a leave time whose hour may fall outside 0-23 into a real date and time on the
        ''' given day. Negative hours move to the previous day, 24-47 to the next day and 48 or more
        ''' to two days later. For example, hour 26 minute 30 on the 5th gives the 6th at 02:30, and
        ''' hour -2 gives the 4th at 22:00.
        ''' </summary>
        Public Function ConvertLeaveToDate(ByVal FromTimeItem As Core.Time, ByVal DateTime As Date) As Date
            Dim newDate As Date
            Dim xHour As Integer
            newDate = DateTime.Date
            xHour = FromTimeItem.Hour

            If FromTimeItem.Hour < 0 Then
                newDate = newDate.AddDays(-1)
                xHour = 24 + FromTimeItem.Hour
            ElseIf FromTimeItem.Hour >= 48 Then
                newDate = newDate.AddDays(2)
                xHour = FromTimeItem.Hour - 48
            ElseIf FromTimeItem.Hour >= 24 Then
                newDate = newDate.AddDays(1)
                xHour = FromTimeItem.Hour - 24
            End If
            Dim newDateBis As Date = newDate.AddHours(xHour)
            newDate = newDateBis.AddMinutes(FromTimeItem.Minute)
            Return newDate
        End Function

        ''' <summary>
        ''' Lists the roster splits that are not counted for the report, either blank-role or role
        ''' outside Roles, as "HH:mm - HH:mm" lines. GetData writes this into the Roles column.
        ''' </summary>
        Private Function RosterOtherSplits(ByVal xShift As ObsaTo.Core.Roster.Shift, ByVal Roles As List(Of String)) As String
            Dim Result As String = ""
            For Iterator As Integer = 0 To xShift.Splits.Count - 1
                If xShift.Splits(Iterator).Role = "" OrElse Not Roles.Contains(xShift.Splits(Iterator).Role) Then
                    If Result <> "" Then
                        Result = Result & vbCrLf
                    End If
                    Result = Result & xShift.Splits(Iterator).StartTime.ToString("HH:mm") & " - " & _
                             xShift.Splits(Iterator).EndTime.ToString("HH:mm")
                End If
            Next
            RosterOtherSplits = Result
        End Function

        ''' <summary>
        ''' Same listing as RosterOtherSplits, built from a timesheet shift's splits.
        ''' </summary>
        Private Function TimesheetOtherSplits(ByVal xShift As ObsaTo.Core.Timesheet.Shift, ByVal Roles As List(Of String)) As String
            Dim Result As String = ""
            For Iterator As Integer = 0 To xShift.Splits.Count - 1
                If xShift.Splits(Iterator).Role = "" OrElse Not Roles.Contains(xShift.Splits(Iterator).Role) Then
                    If Result <> "" Then
                        Result = Result & vbCrLf
                    End If
                    Result = Result & xShift.Splits(Iterator).StartTime.ToString("HH:mm") & " - " & _
                             xShift.Splits(Iterator).EndTime.ToString("HH:mm")
                End If
            Next
            TimesheetOtherSplits = Result
        End Function

        ''' <summary>
        ''' Describes the counted time for the row, falling back in order. First it uses roster
        ''' splits in report roles. If there are none, it uses timesheet splits whose role or job is
        ''' a report role; a split matching on both appears twice. If there are still none, it uses
        ''' leave splits in report roles. Each line is "HH:mm - HH:mm (role)".
        ''' </summary>
        Private Function SelectedRoleSplits(ByVal xShift As ObsaTo.Core.Roster.Shift,
                                            ByVal xTimesheetShift As ObsaTo.Core.Timesheet.Shift,
                                            ByVal xLeaveItem As ObsaTo.Core.LeaveItem,
                                            ByVal Roles As List(Of String)) As String
            Dim Result As String = ""
            If Not xShift Is Nothing Then
                For Iterator As Integer = 0 To xShift.Splits.Count - 1
                    If xShift.Splits(Iterator).Role <> "" AndAlso Roles.Contains(xShift.Splits(Iterator).Role) Then
                        If Result <> "" Then
                            Result = Result & vbCrLf
                        End If
                        Result = Result & xShift.Splits(Iterator).StartTime.ToString("HH:mm") & " - " & _
                                 xShift.Splits(Iterator).EndTime.ToString("HH:mm") & " (" _
                                 & xShift.Splits(Iterator).Role & ")"
                    End If
                Next
            End If
            If Result = "" Then
                If Not xTimesheetShift Is Nothing Then
                    For Iterator As Integer = 0 To xTimesheetShift.Splits.Count - 1
                        If xTimesheetShift.Splits(Iterator).Role <> "" AndAlso Roles.Contains(xTimesheetShift.Splits(Iterator).Role) Then
                            If Result <> "" Then
                                Result = Result & vbCrLf
                            End If
                            Result = Result & xTimesheetShift.Splits(Iterator).StartTime.ToString("HH:mm") & " - " & _
                                     xTimesheetShift.Splits(Iterator).EndTime.ToString("HH:mm") & " (" _
                                     & xTimesheetShift.Splits(Iterator).Role & ")"
                        End If
                        If xTimesheetShift.Splits(Iterator).Job <> "" AndAlso Roles.Contains(xTimesheetShift.Splits(Iterator).Job) Then
                            If Result <> "" Then
                                Result = Result & vbCrLf
                            End If
                            Result = Result & xTimesheetShift.Splits(Iterator).StartTime.ToString("HH:mm") & " - " & _
                                     xTimesheetShift.Splits(Iterator).EndTime.ToString("HH:mm") & " (" _
                                     & xTimesheetShift.Splits(Iterator).Job & ")"
                        End If
                    Next
                End If
            End If

            If Result = "" Then

                If Not xLeaveItem Is Nothing Then
                    For Iterator As Integer = 0 To xLeaveItem.Splits.Count - 1
                        If Roles.Contains(xLeaveItem.Splits(Iterator).Role) Then
                            If Result <> "" Then
                                Result = Result & vbCrLf
                            End If
                            ' Leave times are placed on today's date only to format the clock
                            ' time; the date part is never shown.
                            Result = Result & ConvertLeaveToDate(xLeaveItem.Splits(Iterator).Span.StartTime, Date.Today).ToString("HH:mm") & " - " & _
                                     ConvertLeaveToDate(xLeaveItem.Splits(Iterator).Span.EndTime, Date.Today).ToString("HH:mm") & " (" _
                                     & xLeaveItem.Splits(Iterator).Role & ")"
                        End If
                    Next
                End If
            End If
            SelectedRoleSplits = Result
        End Function

        ''' <summary>
        ''' Lists every clock time of the entry on its own line with its direction, for example
        ''' "09:00 - Clock In".
        ''' </summary>
        Private Function ClockEntryToString(ByVal xEntry As ObsaTo.Core.ClockTimes.Entry) As String
            Dim Result As String = ""
            For Iterator As Integer = 0 To xEntry.Times.Count - 1
                If Result <> "" Then
                    Result = Result & vbCrLf
                End If
                Result = Result & xEntry.Times(Iterator).Time.ToString("HH:mm") & " - " & _
                         If(xEntry.Times(Iterator).IsClockIn, "Clock In", "Clock Out")
            Next
            Return Result

        End Function

        ''' <summary>
        ''' Appends one result row. Note the column mapping: OtherRosterJobs goes to Roles,
        ''' RoleSplits to Job, ClockEntries to StartEnd and the short-time text (WorkSplits) to
        ''' Splits. SiteKey and Code feed the private grid columns.
        ''' </summary>
        Private Sub AddRowToReportTable(ByVal SiteName As String,
                                        ByVal XS As StaffList,
                                        ByVal StaffCode As String,
                                        ByVal RowDate As DateTime,
                                        ByVal xSiteKey As String,
                                        ByVal Comment As String,
                                        ByVal OtherRosterJobs As String,
                                        ByVal RoleSplits As String,
                                        ByVal ClockEntries As String,
                                        ByVal WorkSplits As String,
                                        ByVal ClockStatus As String)

            Dim rx As DataRow = Me.AbsenteeDT.NewRow()
            rx("Site") = SiteName
            ' The displayed name comes from the staff library using the site's surname-order
            ' option and the current payroll settings, so the same code can show differently
            ' between sites.
            rx("Name") = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(xSiteKey,
                                                                  XS,
                                                                  False,
                                                                  _comodFiles.LocOpts.ShowSurnameLast,
                                                                  StaffCode,
                                                                  _comodMain.UsingXero(False),
                                                                  _comodMain.IsPayroll(),
                                                                  False,
                                                                  False,
                                                                  "",
                                                                  False,
                                                                  False)
            rx("Date") = RowDate
            rx("Comment") = Comment
            rx("Roles") = OtherRosterJobs
            rx("StartEnd") = ClockEntries
            rx("Job") = RoleSplits
            rx("Splits") = WorkSplits
            rx("Status") = ClockStatus
            rx("SiteKey") = xSiteKey
            rx("Code") = StaffCode

            Me.AbsenteeDT.Rows.Add(rx)
        End Sub

        ''' <summary>
        ''' Sets the report title to the base name followed by the chosen start and end dates, for
        ''' example "Name: 01-Mar-24 - 31-Mar-24", read straight from the period pickers.
        ''' </summary>
        Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
            Dim Title As String = BaseReportName
            Dim xDate As Date = SrPeriodSel.dtpStart.Value
            Dim StartText As String = xDate.ToString("dd-MMM-yy")
            xDate = SrPeriodSel.dtpEnd.Value
            Dim EndText As String = xDate.ToString("dd-MMM-yy")
            Title = Title & ": " & StartText & " - " & EndText
            ReportTitle = Title
        End Sub

        ''' <summary>
        ''' Reloads the role checklist each time the role option is switched on; switching it off
        ''' leaves the list and SelectedRoles then ignores it.
        ''' </summary>
        Private Sub ucchkSelUserRoles_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkSelUserRoles.CheckedChanged
            If chkSelUserRoles(False) Then
                LoadUserRoles()
            End If
        End Sub

        ''' <summary>
        ''' Sets every role to match the select-all box, then raises GridSelectionChanged so
        ''' listeners see the change.
        ''' </summary>
        Private Sub chkSelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSelectAll.CheckedChanged
            For i As Integer = 0 To grdUserRoles.Items.Count - 1
                grdUserRoles.Items(i).Checked = chkSelectAll.Checked
            Next
            RaiseEvent GridSelectionChanged(chkSelectAll, Nothing)
        End Sub
    End Class
End Namespace
