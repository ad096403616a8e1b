' Builds a clock-in and clock-out report as a wizard-style form: the user picks sites, a date
' range or roster period, report options and staff, and GetData turns each site's clock times into
' one table row per clock-in/clock-out pair. LoadSteps registers the steps, ValidTabInfo checks
' them, and event handlers make site selection changes refresh the period choice and the staff
' list. GetData first loads every selected site's clock times, location names and daily notes. It
' then pairs the clockings, filters them by staff, department and mobile or normal origin, and
' writes rows through AddToTable into the shared DataTable field built by MakeDataTable. Device
' IDs from GetDeviceIDTable are merged in afterwards, rows are sorted, grid columns are
' configured, and the shared settings cloned at the start are restored.
Namespace WelroDex
Public Class frmRGClockTimes

    ''' <summary>
    ''' Report identity and title text come from the message table; the load handler copies them
    ''' into ReportID and ReportTitle, and TitleValuesChanged builds the full title on top of
    ''' BaseReportName.
    ''' </summary>
    Private BaseReportID As String = StringTable.StringTable.GetMessageText(554936)
    Private BaseReportName As String = StringTable.StringTable.GetMessageText(226374)
    Private Utils As Utils = New Utils

    ''' <summary>
    ''' SiteListSel and StaffSel exist from construction, but DateSelection is only created in
    ''' LoadSteps, so nothing may touch it before that runs.
    ''' </summary>
    Private SiteListSel As frmRGSiteListSelection = New frmRGSiteListSelection
    Private DateSelection As frmRGDateRangeOrPeriodSelection
    Private StaffSel As frmRGStaffSelection = New frmRGStaffSelection
    Private Totals As SortedList(Of String, clStaff) = New SortedList(Of String, clStaff)
    Private StartEndDates As SortedList(Of String, String) = New SortedList(Of String, String)
    ''' <summary>
    ''' Result table shared by MakeDataTable, AddToTable and GetData; it is rebuilt on every GetData
    ''' call and may be swapped for a sorted copy before being returned.
    ''' </summary>
    Private DataTable As DataTable = New DataTable

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmRGClockTimes_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        ' Loading stays True while the report identity is set and the form is skinned and fitted
        ' to the screen, and is cleared once setup is done.
        Loading = True

        ReportID = BaseReportID

        ReportTitle = BaseReportName

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        With Me
            .Loading = False
        End With

    End Sub

    Private Sub frmShown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
    End Sub

    ''' <summary>
    ''' Registers the four wizard steps in order (sites, dates, the tpSelection panel, staff) with
    ''' step indexes 0 to 3, and wires the events that keep later steps in line with the site
    ''' choice. DateSelection is built here with the roster as its period source.
    ''' </summary>
    Public Overrides Sub LoadSteps()
        Dim StepIndex As Integer = -1

        DateSelection = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster, Nothing, False)

        StepIndex = AddStep(StringTable.StringTable.GetMessageText(548636), StringTable.StringTable.GetMessageText(548664), 0, Nothing)
        AddCollectorToStep(StepIndex, SiteListSel, DockStyle.Fill)

        StepIndex = AddStep(StringTable.StringTable.GetMessageText(548742), StringTable.StringTable.GetMessageText(548664), 1, Nothing)
        AddCollectorToStep(StepIndex, DateSelection, DockStyle.Fill)
        ' Each change of the site grid selection re-runs LoadPeriods so the period option follows
        ' the number of selected sites.
        AddHandler SiteListSel.GridSelectionChanged, AddressOf LoadPeriods

        ' This step has no collector control; it shows the tpSelection panel instead.
        StepIndex = AddStep(StringTable.StringTable.GetMessageText(551304), StringTable.StringTable.GetMessageText(551346), 2, tpSelection)

        ' Called once directly so the date step matches the initial site selection; it must come
        ' after DateSelection is created above, because LoadPeriods uses it.
        LoadPeriods()

        StepIndex = AddStep(StringTable.StringTable.GetMessageText(552512), CompilerShims.RosterHelpers.GetListItemText(CType(2, CompilerShims.RosterHelpers.ListIndex)), 3, Nothing)
        AddCollectorToStep(StepIndex, StaffSel, DockStyle.Fill)
        ' Ticking the staff selector's check box refreshes its site list through LoadStaffSel.
        AddHandler StaffSel.ucchkSelStaff.CheckedChanged, AddressOf LoadStaffSel

        ' The device ID option is only offered when the mobile app is enabled, and it starts
        ' unchecked, so a hidden box does not add the DeviceID column or trigger the device
        ' lookup.
        chkMobileDeviceID.Visible = _comodFiles.GarviDex.EnableMobileApp
        chkMobileDeviceID.Checked = False

    End Sub

    ''' <summary>
    ''' Ignores events from any sender other than the staff selector's check box. When that box
    ''' reports that an update is needed, the staff selector receives the currently selected sites
    ''' so its list reflects them.
    ''' </summary>
    Public Sub LoadStaffSel(ByVal Sender As Object, ByVal e As EventArgs)
        If Sender Is StaffSel.ucchkSelStaff Then
            StaffSel.UpdateNeeded = StaffSel.ucchkSelStaff(False)

            If StaffSel.UpdateNeeded Then
                StaffSel.SiteList = SiteListSel.SelectedSitesGarviDexList
            End If
        End If
    End Sub

    Public Sub LoadPeriods()

        ' Period selection is offered only when exactly one site is selected, and that site list
        ' is then passed to the date selector; with zero or several sites only a date range is
        ' available. SiteListSel(False) serves as the selected-site count here and elsewhere in
        ' the form.
        With DateSelection
            If SiteListSel(False) = 1 Then
                .ShowPeriodSel = True
                .SiteList = SiteListSel.SelectedSitesGarviDexList
            Else
                .ShowPeriodSel = False
            End If
        End With

    End Sub


    ''' <summary>
    ''' Validates a wizard step before moving on: tab 0 needs at least one site, and tab 1 needs a
    ''' start date not after the end date and at least one of the mobile or normal clock-in boxes
    ''' ticked. Any other index is always valid.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim ErrorList As List(Of String)
        Dim ErrorString As String

        ValidTabInfo = True

        Select Case TabIndex
            Case 0

                If SiteListSel(False) = 0 Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(549002), MsgBoxStyle.Exclamation, StringTable.StringTable.GetMessageText(552140))
                    ValidTabInfo = False
                End If

            Case 1

                ' Tab 1 gathers all its errors first and shows them in one message, each followed
                ' by message 30732, so both problems are reported at once instead of stopping at
                ' the first.
                ErrorList = New List(Of String)

                If DateSelection.dtpStart.Value > DateSelection.dtpEnd.Value Then
                    ErrorList.Add(StringTable.StringTable.GetMessageText(555562))
                End If

                If Not chkMobileClockinout.Checked And Not chkNormalClockinout.Checked Then
                    ErrorList.Add("Please Select Either Mobile or Normal Clock Ins")
                End If

                ValidTabInfo = ErrorList.Count = 0

                ErrorString = ""
                For Each ErrorItem As String In ErrorList
                    ErrorString = ErrorString & ErrorItem & StringTable.StringTable.GetMessageText(30732)
                Next

                If ErrorString <> "" Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrorString, MsgBoxStyle.Exclamation, Nothing)
                End If

        End Select

    End Function


    ''' <summary>
    ''' Creates a fresh table whose optional Notes and DeviceID columns depend on the current check
    ''' box states. AddToTable and the device merge in GetData test the same boxes before writing
    ''' those columns, so the boxes must not change between this call and the end of GetData, or
    ''' writes to a missing column would fail. Week and ClockDate hold dates, Hours holds a Double,
    ''' and every other column holds strings.
    ''' </summary>
    Public Sub MakeDataTable()

        DataTable = New DataTable

        With DataTable

            .Columns.Add("Sitename")
            .Columns.Add("StaffName")
            .Columns.Add("Department")
            .Columns.Add("Role")
            .Columns.Add("Location")
            .Columns.Add("Week", GetType(DateTime))
            .Columns.Add("ClockDate", GetType(DateTime))
            .Columns.Add("Clockin")
            .Columns.Add("Clockouttime")
            .Columns.Add("Hours", GetType(Double))
            .Columns.Add("ClockinMobileCoord")
            .Columns.Add("MobileManual")

            If chkShowDailyNotes.Checked Then
                .Columns.Add("Notes")
            End If
            If chkMobileDeviceID.Checked Then
                .Columns.Add("DeviceID")
            End If

            ' The code columns are added last and later made private in the grid; the device merge
            ' reads them to find each row's site and staff.
            .Columns.Add("StaffCode")
            .Columns.Add("SiteCode")

        End With

    End Sub

    ''' <summary>
    ''' Appends one report row to the shared DataTable. TotalMins is turned into decimal hours, so
    ''' 450 minutes becomes 7.5. MobileManualLoc carries the combined clock-in and clock-out
    ''' description built in GetData, not only a manual location.
    ''' </summary>
    Public Sub AddToTable(ByVal SiteCode As Object, ByVal Sitename As Object, ByVal StaffCode As Object, ByVal StaffName As Object,
                          ByVal Department As Object, ByVal Role As Object, ByVal CLocation As Object, ByVal WeekNum As Object,
                          ByVal ClockDate As Object, ByVal ClockinTime As Object, ByVal ClockOutTime As Object, ByVal TotalMins As Object, ByVal MobileCoord As Object, ByVal MobileManualLoc As Object,
                          ByVal Notes As Object, ByVal IsMobile As Boolean)

        Dim DR As DataRow

        DR = DataTable.NewRow
        With DR

            .Item("Sitename") = Sitename
            .Item("StaffName") = StaffName
            .Item("Department") = Department
            .Item("Role") = Role
            .Item("Location") = CLocation
            .Item("Week") = WeekNum
            .Item("ClockDate") = ClockDate
            .Item("Clockin") = ClockinTime
            .Item("Clockouttime") = ClockOutTime
            .Item("Hours") = TotalMins / 60

            .Item("ClockinMobileCoord") = MobileCoord
            .Item("MobileManual") = MobileManualLoc

            ' DeviceID starts as an empty string so the clock-out device lookup in GetData has a
            ' string to append to; the column only exists when the box is ticked, matching
            ' MakeDataTable.
            If chkMobileDeviceID.Checked Then
                .Item("DeviceID") = ""
            End If

            If chkShowDailyNotes.Checked Then
                .Item("Notes") = Notes
            End If

            .Item("StaffCode") = StaffCode
            .Item("SiteCode") = SiteCode

        End With
        DataTable.Rows.Add(DR)
    End Sub

    ''' <summary>
    ''' Fetches device records for the given sites and the selected date range through modSportal,
    ''' or returns Nothing when the device ID option is off. The query text comes from the message
    ''' table, with its {SiteList}, {MinDate} and {MaxDate} placeholders replaced.
    ''' </summary>
    Public Function GetDeviceIDTable(ByVal SiteList As List(Of String)) As DataTable
        Dim Table As DataTable
        Dim SportalSql As String

        If Not chkMobileDeviceID.Checked Then Return Nothing

        SportalSql = StringTable.StringTable.GetMessageText(556088)
        Dim Sel As String = Utils.MakeSel(SiteList)
        ' Dates use the "MMM d, yyyy" pattern; GetData formats each row's clock date with the same
        ' pattern when filtering the returned table.
        Dim SD As String = DateSelection.dtpStart.Value.Date.ToString("MMM d, yyyy")
        Dim ED As String = DateSelection.dtpEnd.Value.Date.ToString("MMM d, yyyy")

        Table = modSportal.Get_SportalTable(SportalSql.Replace("{SiteList}", Sel).Replace("{MinDate}", SD).Replace("{MaxDate}", ED))

        Return Table
    End Function

    ''' <summary>
    ''' Builds the report table in two passes. The first pass loads each selected site's clock
    ''' times, location names and daily notes for the date range. The second pass pairs each staff
    ''' entry's clockings into rows, applies the staff, department and mobile/normal filters, and
    ''' adds them through AddToTable. Device IDs are then merged, rows sorted and grid columns
    ''' configured. The shared GarviDex and Access settings are cloned at the start and copied back
    ''' at the end, after success and after an error alike.
    ''' </summary>
    Public Overrides Function GetData() As DataTable

        Dim st As String
        Dim SiteValues As SortedList(Of String, clsSiteFiles)
        Dim SiteClockTimes As SortedList(Of String, List(Of ObsaTo.Core.ClockTimes))
        Dim SiteLocations As SortedList(Of String, SortedList(Of String, String))
        Dim UserName As String
        Dim GarviDexBackupGlobals As clGarviDexSettings
        Dim AccessBackupGlobals As clAccess
        Dim AdjustDummySites As Boolean
        Dim StartDate As Date
        Dim EndDate As Date
        Dim SiteDailyNotes As SortedList(Of String, SortedList(Of Date, SortedList(Of String, String)))
        Dim SiteList As List(Of String)
        Dim SportalTbl As DataTable

        Dim s As Integer
        Dim t As Integer
        Dim SiteFiles As clsSiteFiles
        Dim SiteTimesList As List(Of ObsaTo.Core.ClockTimes)
        Dim SiteNum As Integer
        Dim ThisSite As String
        Dim ThisSiteFiles As clsSiteFiles
        Dim StaffNotes As SortedList(Of Date, SortedList(Of String, String))
        Dim Days As Integer
        Dim ClockinDate As Date
        Dim ts As Integer
        Dim ClockIns As List(Of ObsaTo.Core.ClockTimes.ClockTime)
        Dim ClockOuts As List(Of ObsaTo.Core.ClockTimes.ClockTime)
        Dim ThisClockTime As ObsaTo.Core.ClockTimes.ClockTime
        Dim NextClockTime As ObsaTo.Core.ClockTimes.ClockTime
        Dim ThisStaffId As String
        Dim StaffName As String
        Dim Sitename As String
        Dim DefaultDepartment As String
        Dim StaffDepts As ObsaTo.Core.StaffListItem
        Dim ClockIn As ObsaTo.Core.ClockTimes.ClockTime
        Dim ClockOut As ObsaTo.Core.ClockTimes.ClockTime
        Dim Department As String
        Dim Role As String
        Dim ClockinLocName As String
        Dim ClockoutLocName As String
        Dim LocationName As String
        Dim ClockinTime As String
        Dim ClockoutTime As String
        Dim MobileCoord As String
        Dim ClockinDesc As String
        Dim ClockoutDesc As String
        Dim LocationDesc As String
        Dim ClockinGps As String
        Dim ClockoutGps As String
        Dim ClockoutGps2 As String
        Dim Notes As String
        Dim TotalMins As Integer
        Dim WeekDate As Date
        Dim IncludeRow As Boolean
        Dim IsMobileOnly As Boolean
        Dim NotMobile As Boolean

        Dim RowNum As Integer
        Dim ThisRow As DataRow
        Dim RowSiteCode As String
        Dim RowStaffId As String
        Dim RowDate As Date
        Dim RowDateText As String
        Dim RowClockin As Object
        Dim RowClockout As Object
        Dim DeviceFilter As String
        Dim OldStaffCode As String
        Dim ClockinFilter As String
        Dim ClockoutFilter As String
        Dim StaffDeviceRows As DataRow()
        Dim StaffDeviceTable As DataTable
        Dim ClockinDeviceRows As DataRow()
        Dim ClockoutDeviceRows As DataRow()
        Dim SortedRows As DataRow()

        st = ""

        MakeDataTable()

        SiteValues = New SortedList(Of String, clsSiteFiles)
        SiteClockTimes = New SortedList(Of String, List(Of ObsaTo.Core.ClockTimes))
        SiteLocations = New SortedList(Of String, SortedList(Of String, String))

        ShowTotalsAtTop = True

        UserName = WelroDex.Cloud.Session.modSession.Username

        ' The clones are handed to each per-site load, and copying them back afterwards discards
        ' any change made to _comodFiles.GarviDex or _comodFiles.Access during the run.
        GarviDexBackupGlobals = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        AccessBackupGlobals = _comodMain.Clone(_comodFiles.Access)

        ' Clock times are adjusted for dummy sites when reporting sub-sites separately is both
        ' requested and allowed, and always when this location is the payroll bureau of a
        ' centralised payroll setup.
        AdjustDummySites = SiteListSel.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty

        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            AdjustDummySites = True
        End If

        ' The time of day is dropped from both ends of the range.
        StartDate = DateSelection.dtpStart.Value.Date
        EndDate = DateSelection.dtpEnd.Value.Date

        SiteDailyNotes = New SortedList(Of String, SortedList(Of Date, SortedList(Of String, String)))

        SiteList = New List(Of String)

        ' Every selected site key goes into the device lookup up front, so one Sportal query
        ' covers all sites.
        For Each SiteKey As String In SiteListSel.SelectedSitesList(False).Keys
            SiteList.Add(SiteKey)
        Next

        ' Nothing when the device ID option is off; the merge step checks for that later.
        SportalTbl = GetDeviceIDTable(SiteList)

        Try

            ' First pass, one site at a time. SiteValues keeps every loaded site so names and
            ' staff records can be looked up later. Sites with no clock times get no entry in
            ' SiteClockTimes, SiteLocations or SiteDailyNotes, so they produce no rows.
            For s = 0 To SiteListSel(False) - 1

                st = SiteListSel.SelectedSitesList(False).Keys(s)

                SiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, st, GarviDexBackupGlobals, AccessBackupGlobals)

                If Not SiteValues.ContainsKey(st) Then
                    SiteValues.Add(st, SiteFiles)
                End If

                ShowProgress(s + 1, SiteListSel(False), StringTable.StringTable.GetMessageText(556512))

                SiteTimesList = SiteFiles.Site_ListOfClockTimes(StartDate, EndDate)

                ' Each clock-times item is replaced in place by its dummy-site-adjusted version.
                If AdjustDummySites Then
                    For t = 0 To SiteTimesList.Count - 1
                        SiteTimesList(t) = SiteFiles.AdjustForDummysites_FromCentralised(SiteTimesList(t))
                    Next
                End If

                If SiteTimesList.Count > 0 Then
                    ' The ContainsKey guard stops a repeated site key from being added twice,
                    ' which SortedList.Add would reject with an exception.
                    If Not SiteClockTimes.ContainsKey(st) Then
                        SiteClockTimes.Add(st, SiteTimesList)
                        SiteLocations.Add(st, SiteFiles.Site_ClockinLocations())
                        SiteDailyNotes.Add(st, SiteFiles.Site_DailyNotesByDate(StartDate, EndDate, False))
                    End If
                End If

            Next

            _comodLockForm.ForceReEnableControls(Nothing)

            ' Second pass, over only the sites that had clock times, in the SortedList's key
            ' order.
            For SiteNum = 0 To SiteClockTimes.Keys.Count - 1

                ThisSite = SiteClockTimes.Keys(SiteNum)

                ThisSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, ThisSite, GarviDexBackupGlobals, AccessBackupGlobals)

                ShowProgress(SiteNum + 1, SiteClockTimes.Count, StringTable.StringTable.GetMessageText(551822))

                ' StaffNotes stays Nothing for a site without a notes entry; the notes lookup
                ' further down checks for that.
                StaffNotes = Nothing
                If SiteDailyNotes.ContainsKey(ThisSite) Then
                    StaffNotes = SiteDailyNotes(ThisSite)
                End If

                For Each ThisInfo As ObsaTo.Core.ClockTimes In SiteClockTimes(ThisSite)

                    For Days = 0 To ThisInfo.Days.Count - 1
                        ClockinDate = ThisInfo.Days.Keys(Days)

                        ' Days outside the selected range are skipped, even when a clock-times
                        ' item covers them.
                        If ClockinDate >= DateSelection.dtpStart.Value.Date AndAlso ClockinDate <= DateSelection.dtpEnd.Value.Date Then

                            For Each ThisEntry As ObsaTo.Core.ClockTimes.Entry In ThisInfo.Days(ClockinDate).Entries

                                ' Pairs the entry's clockings, in list order, into parallel
                                ' ClockIns and ClockOuts lists of equal length. A clock-in takes
                                ' the next time as its clock-out only when that time is a
                                ' clock-out, and a clock-out with no clock-in before it gets a
                                ' Nothing partner. For In, Out, In, In, Out the pairs are (In1,
                                ' Out1), (In2, Nothing), (In3, Out2).
                                ts = 0
                                ClockIns = New List(Of ObsaTo.Core.ClockTimes.ClockTime)
                                ClockOuts = New List(Of ObsaTo.Core.ClockTimes.ClockTime)

                                Do While ts <= ThisEntry.Times.Count - 1
                                    ThisClockTime = ThisEntry.Times(ts)
                                    NextClockTime = Nothing

                                    If ThisClockTime.IsClockIn Then
                                        ClockIns.Add(ThisClockTime)
                                        ' A Nothing placeholder is added first and overwritten
                                        ' when a clock-out follows, which keeps both lists the
                                        ' same length.
                                        ClockOuts.Add(NextClockTime)

                                        If ts + 1 <= ThisEntry.Times.Count - 1 Then
                                            NextClockTime = ThisEntry.Times(ts + 1)
                                            If Not NextClockTime.IsClockIn Then
                                                ' Skips the clock-out just consumed so it is not
                                                ' reported again on its own.
                                                ts += 1
                                                ClockOuts(ClockOuts.Count - 1) = NextClockTime
                                            End If
                                        End If
                                    Else
                                        ClockIns.Add(Nothing)
                                        ClockOuts.Add(ThisClockTime)
                                    End If

                                    ts += 1
                                Loop

                                ' Both lists grow together, so this holds whenever the entry has
                                ' at least one time.
                                If ClockIns.Count > 0 AndAlso ClockOuts.Count > 0 Then

                                    ThisStaffId = CStr(ThisEntry.StaffId)

                                    ' An empty staff selection means every staff member is
                                    ' reported; otherwise the staff ID must be listed under this
                                    ' site.
                                    If StaffSel.SelectedStaff.Count = 0 OrElse (StaffSel.SelectedStaff.ContainsKey(ThisSite) AndAlso StaffSel.SelectedStaff(ThisSite).Contains(ThisStaffId)) Then

                                        StaffName = SiteValues(ThisSite).FullStaffName(ThisStaffId, rdSurnameFirstName.Checked, Nothing)
                                        Sitename = SiteValues(ThisSite).SiteName()

                                        DefaultDepartment = ""
                                        StaffDepts = SiteValues(ThisSite).StaffRecord(ThisStaffId)

                                        ' When the site restricts departments and not all of them
                                        ' are accessible, staff outside the allowed departments
                                        ' are left out entirely.
                                        If Not ThisSiteFiles.RestrictDepartments() OrElse ThisSiteFiles.AllDepartmentsAccessible() OrElse ThisSiteFiles.EmployeeInAllowedDepts(StaffDepts) Then

                                            ' The staff member's first department at this site is
                                            ' the fallback when a clock record carries no
                                            ' department.
                                            If StaffDepts.SiteInfo(ThisSite).Departments.Count > 0 Then
                                                DefaultDepartment = CStr(StaffDepts.SiteInfo(ThisSite).Departments(0))
                                            End If

                                            ' ts is reused here as the pair index, since the
                                            ' pairing loop above is done with it.
                                            For ts = 0 To ClockIns.Count - 1

                                                ClockIn = ClockIns(ts)
                                                ClockOut = ClockOuts(ts)

                                                ' Every per-pair value is reset so nothing carries
                                                ' over from the previous pair; the descriptions
                                                ' start from messages 556560 and 556578.
                                                Department = ""
                                                Role = ""
                                                ClockinLocName = ""
                                                ClockoutLocName = ""
                                                LocationName = ""
                                                ClockinTime = ""
                                                ClockoutTime = ""
                                                MobileCoord = ""
                                                ClockinDesc = StringTable.StringTable.GetMessageText(556560)
                                                ClockoutDesc = StringTable.StringTable.GetMessageText(556578)
                                                LocationDesc = ""
                                                TotalMins = 0

                                                If ClockIn IsNot Nothing Then

                                                    Department = ClockIn.Department
                                                    Role = ClockIn.ClockedIntoRole

                                                    ' The raw location ID is shown when the site has no
                                                    ' name for it.
                                                    ClockinLocName = CStr(ClockIn.LocID)
                                                    If SiteLocations(ThisSite).ContainsKey(CStr(ClockIn.LocID)) Then
                                                        ClockinLocName = SiteLocations(ThisSite)(CStr(ClockIn.LocID))
                                                    End If

                                                    ' A non-mobile clocking that still carries a manual
                                                    ' location has it appended to the location name,
                                                    ' wrapped in messages 44902 and 16844.
                                                    If Not ClockIn.IsMobile Then
                                                        If ClockIn.MobileManualLocation <> "" Then
                                                            ClockinLocName = ClockinLocName & StringTable.StringTable.GetMessageText(44902) & ClockIn.MobileManualLocation & StringTable.StringTable.GetMessageText(16844)
                                                        End If
                                                    End If

                                                    ClockinTime = ClockIn.Time.ToString(StringTable.StringTable.GetMessageText(137286))

                                                    ' Mobile clockings show the mobile location text
                                                    ' (message 277082) in place of a site location name,
                                                    ' and describe either the manual location or the GPS
                                                    ' position.
                                                    If ClockIn.IsMobile Then
                                                        ClockinLocName = StringTable.StringTable.GetMessageText(277082)

                                                        If ClockIn.IsMobileManual Then
                                                            ClockinDesc = StringTable.StringTable.GetMessageText(556676) & ClockIn.MobileManualLocation & StringTable.StringTable.GetMessageText(556612)
                                                        Else
                                                            ' GPS values are stored as integers times 100000, so
                                                            ' 5123456 is shown as 51.23456, with five decimals.
                                                            MobileCoord = (ClockIn.GPSxTimes100000 / 100000).ToString("0.00000") & ", " & (ClockIn.GPSyTimes100000 / 100000).ToString("0.00000")

                                                            ' Coordinates are turned into text only when the
                                                            ' option is ticked and neither value is zero; an
                                                            ' empty result keeps the starting description.
                                                            If ClockIn.GPSxTimes100000 <> 0 And ClockIn.GPSyTimes100000 <> 0 And chkDecodeGPS.Checked Then
                                                                ClockinGps = CompilerShims.RosterHelpers.FormatValuePair(CSng(ClockIn.GPSxTimes100000 / 100000), CSng(ClockIn.GPSyTimes100000 / 100000))
                                                                If ClockinGps <> "" Then
                                                                    ClockinDesc = StringTable.StringTable.GetMessageText(556676) & ClockinGps
                                                                End If
                                                            End If
                                                        End If
                                                    Else
                                                        If Not ClockIn.IsAdded Then
                                                            ClockinDesc = StringTable.StringTable.GetMessageText(556676) & Sitename
                                                        Else
                                                            ClockinDesc = StringTable.StringTable.GetMessageText(556688)
                                                        End If
                                                    End If

                                                    If ClockOut IsNot Nothing Then

                                                        ' Minutes between clock-in and clock-out. A negative
                                                        ' span is treated as an overnight shift: the
                                                        ' clock-out object itself is moved one day later, so
                                                        ' 22:00 to 06:00 goes from -960 to 480 minutes,
                                                        ' which AddToTable shows as 8 hours.
                                                        TotalMins = CInt(DateDiff(DateInterval.Minute, ClockIn.Time, ClockOut.Time))

                                                        If TotalMins < 0 Then
                                                            ClockOut.Time = ClockOut.Time.AddDays(1)
                                                            TotalMins = CInt(DateDiff(DateInterval.Minute, ClockIn.Time, ClockOut.Time))
                                                        End If

                                                        ClockoutLocName = CStr(ClockOut.LocID)
                                                        If SiteLocations(ThisSite).ContainsKey(CStr(ClockOut.LocID)) Then
                                                            ClockoutLocName = SiteLocations(ThisSite)(CStr(ClockOut.LocID))
                                                        Else
                                                            ClockoutLocName = CStr(ClockOut.LocID)
                                                        End If

                                                        If Not ClockOut.IsMobile Then
                                                            If ClockOut.MobileManualLocation <> "" Then
                                                                ClockoutLocName = ClockoutLocName & StringTable.StringTable.GetMessageText(44902) & ClockOut.MobileManualLocation & StringTable.StringTable.GetMessageText(16844)
                                                            End If
                                                        End If

                                                        If ClockOut.IsMobile Then
                                                            ClockoutLocName = StringTable.StringTable.GetMessageText(277082)

                                                            If ClockOut.IsMobileManual Then
                                                                ClockoutDesc = StringTable.StringTable.GetMessageText(556598) & ClockOut.MobileManualLocation & StringTable.StringTable.GetMessageText(556612)
                                                            Else
                                                                If ClockOut.GPSxTimes100000 <> 0 And ClockOut.GPSyTimes100000 <> 0 And chkDecodeGPS.Checked Then
                                                                    ClockoutGps = CompilerShims.RosterHelpers.FormatValuePair(CSng(ClockOut.GPSxTimes100000 / 100000), CSng(ClockOut.GPSyTimes100000 / 100000))
                                                                    If ClockoutGps <> "" Then
                                                                        ' When the clock-out decodes to a place already
                                                                        ' named in the clock-in description, the clock-in
                                                                        ' prefix is swapped for message 556728 and the
                                                                        ' clock-out description is cleared, so one
                                                                        ' description covers both.
                                                                        If ClockinDesc.Contains(ClockoutGps) Then
                                                                            ClockinDesc = ClockinDesc.Replace(StringTable.StringTable.GetMessageText(556676), StringTable.StringTable.GetMessageText(556728))
                                                                            ClockoutDesc = ""
                                                                        Else
                                                                            ClockoutDesc = StringTable.StringTable.GetMessageText(556598) & ClockoutGps
                                                                        End If
                                                                    End If
                                                                End If

                                                                ' Clock-out coordinates are appended after message
                                                                ' 17368, so the clock-in and clock-out positions
                                                                ' share one column.
                                                                MobileCoord = MobileCoord & StringTable.StringTable.GetMessageText(17368) & (ClockOut.GPSxTimes100000 / 100000).ToString("0.00000") & ", " & (ClockOut.GPSyTimes100000 / 100000).ToString("0.00000")
                                                            End If
                                                        Else
                                                            If Not ClockOut.IsAdded Then
                                                                ClockoutDesc = StringTable.StringTable.GetMessageText(556598) & Sitename
                                                            Else
                                                                ClockoutDesc = StringTable.StringTable.GetMessageText(556634)
                                                            End If
                                                        End If

                                                        ClockoutTime = ClockOut.Time.ToString(StringTable.StringTable.GetMessageText(137286))

                                                    End If

                                                ElseIf ClockOut IsNot Nothing Then

                                                    ' Clock-out with no clock-in: department, role and
                                                    ' location come from the clock-out, and Hours stays
                                                    ' 0 because TotalMins is only computed for a
                                                    ' clock-in that has a clock-out.
                                                    Department = ClockOut.Department
                                                    Role = ClockOut.ClockedIntoRole

                                                    If Not SiteLocations(ThisSite).ContainsKey(CStr(ClockOut.LocID)) Then
                                                        ClockoutLocName = CStr(ClockOut.LocID)
                                                    Else
                                                        ClockoutLocName = SiteLocations(ThisSite)(CStr(ClockOut.LocID))
                                                    End If

                                                    ClockoutTime = ClockOut.Time.ToString(StringTable.StringTable.GetMessageText(137286))

                                                    If ClockOut.IsMobile Then
                                                        ClockoutLocName = StringTable.StringTable.GetMessageText(277082)

                                                        If ClockOut.IsMobileManual Then
                                                            ClockoutDesc = StringTable.StringTable.GetMessageText(556598) & ClockOut.MobileManualLocation & StringTable.StringTable.GetMessageText(556612)
                                                        Else
                                                            ' With no clock-in, the coordinate text starts with
                                                            ' separator message 17368, in the same position a
                                                            ' full pair's clock-out coordinates take.
                                                            MobileCoord = StringTable.StringTable.GetMessageText(17368) & (ClockOut.GPSxTimes100000 / 100000).ToString("0.00000") & ", " & (ClockOut.GPSyTimes100000 / 100000).ToString("0.00000")

                                                            If ClockOut.GPSxTimes100000 <> 0 And ClockOut.GPSyTimes100000 <> 0 And chkDecodeGPS.Checked Then
                                                                ClockoutGps2 = CompilerShims.RosterHelpers.FormatValuePair(CSng(ClockOut.GPSxTimes100000 / 100000), CSng(ClockOut.GPSyTimes100000 / 100000))
                                                                If ClockoutGps2 <> "" Then
                                                                    ClockoutDesc = StringTable.StringTable.GetMessageText(556598) & ClockoutGps2
                                                                End If
                                                            End If
                                                        End If
                                                    Else
                                                        If Not ClockOut.IsAdded Then
                                                            ClockoutDesc = StringTable.StringTable.GetMessageText(556598) & Sitename
                                                        Else
                                                            ClockoutDesc = StringTable.StringTable.GetMessageText(556634)
                                                        End If
                                                    End If

                                                    ClockoutTime = ClockOut.Time.ToString(StringTable.StringTable.GetMessageText(137286))

                                                End If

                                                If Department = "" Then
                                                    Department = DefaultDepartment
                                                End If

                                                ' Equal names collapse to one, and different names
                                                ' are joined with message 17368. A clock-in at
                                                ' location A with no clock-out gives A followed by
                                                ' the separator, since ClockoutLocName stays empty.
                                                If ClockinLocName = ClockoutLocName Then
                                                    If ClockinLocName <> "" Then
                                                        LocationName = ClockinLocName
                                                    ElseIf ClockoutLocName <> "" Then
                                                        LocationName = ClockoutLocName
                                                    End If
                                                Else
                                                    LocationName = ClockinLocName & StringTable.StringTable.GetMessageText(17368) & ClockoutLocName
                                                End If

                                                ' The clock-out description is added after message
                                                ' 30732 only when it is not empty; this combined
                                                ' text goes into the MobileManual column.
                                                LocationDesc = ClockinDesc & If(ClockoutDesc <> "", StringTable.StringTable.GetMessageText(30732) & ClockoutDesc, "")

                                                ' Rows are grouped by the start date of the
                                                ' clock-times item they came from, not by a week
                                                ' worked out from the clock date.
                                                WeekDate = ThisInfo.StartDate.Date

                                                ' Rows start out included when either origin box is
                                                ' ticked, which ValidTabInfo requires, and the two
                                                ' checks below then drop rows whose origin is not
                                                ' ticked.
                                                IncludeRow = chkMobileClockinout.Checked Or chkNormalClockinout.Checked

                                                ' A row counts as mobile only when removing the
                                                ' mobile location text leaves nothing, just
                                                ' separator message 17368, or message 12150. A
                                                ' mobile clock-in with no clock-out leaves the
                                                ' mobile text followed by the separator, so it
                                                ' counts as mobile only.
                                                IsMobileOnly = LocationName.Replace(StringTable.StringTable.GetMessageText(277082), "") = "" OrElse
                                                               LocationName.Replace(StringTable.StringTable.GetMessageText(277082), "") = StringTable.StringTable.GetMessageText(17368) OrElse
                                                               LocationName.Replace(StringTable.StringTable.GetMessageText(277082), "") = StringTable.StringTable.GetMessageText(12150)

                                                ' NotMobile means the mobile text appears nowhere in
                                                ' the location, ignoring case. A mixed row, such as
                                                ' a normal clock-in with a mobile clock-out, is
                                                ' neither mobile only nor NotMobile, so it is kept
                                                ' whichever single box is ticked.
                                                NotMobile = Not LocationName.ToLower().Contains(StringTable.StringTable.GetMessageText(277082).ToLower())

                                                If Not chkMobileClockinout.Checked AndAlso IsMobileOnly Then
                                                    IncludeRow = False
                                                End If

                                                Notes = ""

                                                ' Notes are looked up by clock date and then by
                                                ' staff ID, and only when the notes option is on.
                                                If chkShowDailyNotes.Checked AndAlso StaffNotes IsNot Nothing AndAlso StaffNotes.ContainsKey(ClockinDate) AndAlso StaffNotes(ClockinDate).ContainsKey(ThisStaffId) Then
                                                    Notes = StaffNotes(ClockinDate)(ThisStaffId)
                                                End If

                                                If Not chkNormalClockinout.Checked AndAlso NotMobile Then
                                                    IncludeRow = False
                                                End If

                                                If IncludeRow Then
                                                    AddToTable(ThisSite, Sitename, ThisStaffId, StaffName, Department, Role, LocationName, WeekDate, ClockinDate,
                                                               ClockinTime, ClockoutTime, TotalMins, MobileCoord, LocationDesc, Notes, IsMobileOnly)
                                                End If

                                            Next

                                        End If

                                    End If

                                End If

                            Next

                        End If
                    Next

                Next

            Next

            ' Device merge: for every report row, the Sportal rows for the same site, staff old
            ' code and clock date are selected, then matched against the row's clock-in and
            ' clock-out values to fill DeviceID. It runs only when the option is ticked and the
            ' lookup returned rows.
            If chkMobileDeviceID.Checked Then
                If SportalTbl IsNot Nothing Then
                    If SportalTbl.Rows.Count > 0 Then

                        For RowNum = 0 To DataTable.Rows.Count - 1

                            ThisRow = DataTable.Rows(RowNum)

                            RowSiteCode = CStr(ThisRow("SiteCode"))
                            RowStaffId = CStr(ThisRow("StaffCode"))
                            RowDate = CDate(ThisRow("ClockDate"))
                            RowDateText = RowDate.ToString("MMM d, yyyy")
                            RowClockin = ThisRow("Clockin")
                            RowClockout = ThisRow("Clockouttime")

                            DeviceFilter = StringTable.StringTable.GetMessageText(552820) & Utils.Squote(RowSiteCode)
                            ' The device rows are filtered by the staff member's old code, so the
                            ' row's staff ID is converted through the site's files first; the code
                            ' is escaped and quoted before it goes into the filter expression.
                            OldStaffCode = SiteValues(RowSiteCode).GetStaffOldCodeFromStaffId(RowStaffId)
                            DeviceFilter = DeviceFilter & StringTable.StringTable.GetMessageText(556748) & Utils.Squote(Utils.EscapeSql(OldStaffCode))
                            DeviceFilter = DeviceFilter & StringTable.StringTable.GetMessageText(556784) & Utils.Squote(RowDateText)

                            StaffDeviceRows = SportalTbl.Select(DeviceFilter)

                            If StaffDeviceRows.Length > 0 Then

                                ' Copying the matches into their own table lets the clock-in and
                                ' clock-out filters run against just this staff member's day.
                                StaffDeviceTable = StaffDeviceRows.CopyToDataTable()

                                If Not IsDBNull(RowClockin) Then
                                    ' The cell value is replaced by the first element returned by
                                    ' a late-bound call whose member name and argument come from
                                    ' messages 114694 and 4832, and that element is matched
                                    ' against the device rows.
                                    RowClockin = CallByName(RowClockin, StringTable.StringTable.GetMessageText(114694), CallType.Get, StringTable.StringTable.GetMessageText(4832))(0)
                                    ClockinFilter = StringTable.StringTable.GetMessageText(556812) & Utils.Squote(CStr(RowClockin))
                                    ClockinDeviceRows = StaffDeviceTable.Select(ClockinFilter)

                                    If ClockinDeviceRows.Length > 0 Then
                                        ' The first matching device row supplies the ID, or
                                        ' message 16318 when its value is DBNull.
                                        ThisRow("DeviceID") = If(IsDBNull(ClockinDeviceRows(0)(StringTable.StringTable.GetMessageText(107320))), StringTable.StringTable.GetMessageText(16318), ClockinDeviceRows(0)(StringTable.StringTable.GetMessageText(107320)))
                                    End If
                                End If

                                If Not IsDBNull(RowClockout) Then
                                    RowClockout = CallByName(RowClockout, StringTable.StringTable.GetMessageText(114694), CallType.Get, StringTable.StringTable.GetMessageText(4832))(0)
                                    ClockoutFilter = StringTable.StringTable.GetMessageText(556812) & Utils.Squote(CStr(RowClockout))
                                    ClockoutDeviceRows = StaffDeviceTable.Select(ClockoutFilter)

                                    If ClockoutDeviceRows.Length > 0 Then
                                        ' A clock-out match is appended after message 72724, so a
                                        ' row can list both devices; a clock-out match alone is
                                        ' appended to the empty string that AddToTable stored.
                                        ThisRow("DeviceID") = ThisRow("DeviceID") & (StringTable.StringTable.GetMessageText(72724) & If(IsDBNull(ClockoutDeviceRows(0)(StringTable.StringTable.GetMessageText(107320))), StringTable.StringTable.GetMessageText(16318), ClockoutDeviceRows(0)(StringTable.StringTable.GetMessageText(107320))))
                                    End If
                                End If

                            End If

                        Next

                    End If
                End If
            End If

            ' Sorts by the expression in message 537088. The table is only replaced when there are
            ' rows, because CopyToDataTable throws on an empty sequence; an empty report keeps the
            ' empty table with its columns.
            SortedRows = DataTable.Select("", StringTable.StringTable.GetMessageText(537088))

            If SortedRows.Length > 0 Then
                DataTable = SortedRows.CopyToDataTable()
            End If

        Catch ex As Exception

            ' On failure the form is unlocked and the settings restored just as after success,
            ' then the exception is rethrown to the caller.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)

            _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(GarviDexBackupGlobals)
            _comodFiles.Access = _comodMain.Clone(AccessBackupGlobals)

            Throw ex

        End Try


        ' Grid layout: each site starts a new page, rows group by site, staff and week, and the
        ' code columns stay private.
        With GridActions.addColumn("Sitename", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = True
            .GroupBy = True
        End With

        With GridActions.addColumn("StaffName", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = False
            .GroupBy = True
        End With

        With GridActions.addColumn("SiteCode", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .IsPrivate = True
        End With

        With GridActions.addColumn("StaffCode", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .IsPrivate = True
        End With

        With GridActions.addColumn("Week", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .ColumnFormat = StringTable.StringTable.GetMessageText(69968)
            .GroupBy = True
        End With

        With GridActions.addColumn("ClockDate", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .ColumnFormat = StringTable.StringTable.GetMessageText(69968)
            .GroupBy = False
        End With

        ' Hours is totalled per group, and ShowGrandTotal below adds an overall total.
        With GridActions.addColumn("Hours", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .ColumnFormat = StringTable.StringTable.GetMessageText(496520)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
        End With

        With GridActions.addColumn("ClockinMobileCoord", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .Visible = False
        End With

        With GridActions.addColumn("MobileManual", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .WordWrap = True
            .WordWrapColWidth = 150
        End With

        ' The Notes grid column is shown, with word wrap, only when notes were requested;
        ' otherwise it is kept private.
        If chkShowDailyNotes.Checked Then
            With GridActions.addColumn("Notes", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .WordWrap = True
                .WordWrapColWidth = 150
                .IsPrivate = False
                .Visible = True
            End With
        Else
            With GridActions.addColumn("Notes", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .IsPrivate = True
            End With
        End If

        With _ReportGroup
            .FilterRow = True
            .ShowGroups = True
        End With

        GridActions.ShowGrandTotal = True

        ' Sets the report title from the current options before the table is returned.
        TitleValuesChanged(Nothing, Nothing)

        CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)

        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(GarviDexBackupGlobals)
        _comodFiles.Access = _comodMain.Clone(AccessBackupGlobals)

        Return DataTable
    End Function

    ''' <summary>
    ''' Builds the title from BaseReportName, then a suffix when exactly one of mobile or normal is
    ''' ticked (none when both are), then the start and end dates formatted with message 17108.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As EventArgs)
        Dim Title As String
        Dim SD As String
        Dim ED As String

        Title = BaseReportName

        SD = DateSelection.dtpStart.Value.ToString(StringTable.StringTable.GetMessageText(17108))
        ED = DateSelection.dtpEnd.Value.ToString(StringTable.StringTable.GetMessageText(17108))

        If chkMobileClockinout.Checked And Not chkNormalClockinout.Checked Then Title = Title & StringTable.StringTable.GetMessageText(556830)

        If Not chkMobileClockinout.Checked And chkNormalClockinout.Checked Then Title = Title & StringTable.StringTable.GetMessageText(556900)

        Title = Title & StringTable.StringTable.GetMessageText(550102) & SD & StringTable.StringTable.GetMessageText(125730) & ED

        ReportTitle = Title

    End Sub

    Private Sub frmRGClockTimes_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Runs RosterHelpers.Refresh every time the form closes.
        CompilerShims.RosterHelpers.Refresh()

    End Sub

End Class
End Namespace
