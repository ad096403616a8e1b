' Converts rosters from two source formats into the ObsaTo roster model and gathers per-site
' settings for the site selector. The constructor keeps the SolriNia roster it is given and
' converts it at once; on load the form gathers site data first, then departments and roles.
' LoadSites switches the application's globally selected site to each accessible site in turn,
' reads that site's settings into the shared _comodFiles objects, and stores clones keyed by site
' username. A Finally block then restores the original site and the snapshotted settings. Both
' converters set the roster's end date from the global fortnightly flag.
Imports WelroDex.Cloud.Session
Imports System.ServiceModel
Imports System.Web
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports C1.Win.C1FlexGrid
Imports C1.C1Chart
Imports System.ComponentModel
Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports System.Drawing.Printing
Imports CloudTimesheets

Namespace WelroDex
Partial Public Class frmManualRoster
    Inherits Form

    Private SearchText As String = ""
    ''' <summary>
    ''' Filled by the constructor with grdWeek1 then grdWeek2, so index 0 is the first week and
    ''' index 1 the second.
    ''' </summary>
    Private _weekGrids As C1.Win.C1FlexGrid.C1FlexGrid()

    Private CloudRoster As clRoster = New clRoster

    ''' <summary>
    ''' SourceRoster keeps the SolriNia roster passed to the constructor.
    ''' </summary>
    Private RosterV1 As SolriNia.Core.Roster = New SolriNia.Core.Roster
    Private SourceRoster As SolriNia.Core.Roster = New SolriNia.Core.Roster

    Private RosterV2 As ObsaTo.Core.Roster = New ObsaTo.Core.Roster

    Private PreviewRoster As ObsaTo.Core.Roster = New ObsaTo.Core.Roster

    ''' <summary>
    ''' Read once when the form is created, so a later change to the global setting does not affect
    ''' this field.
    ''' </summary>
    Private mblnFortnightlyRoster As Boolean = _comodFiles.GarviDex.FortnightlyRoster

    ''' <summary>
    ''' When True, LoadSites shows a message text plus the site's loop index instead of real site
    ''' names.
    ''' </summary>
    Public ObfuscateData As Boolean = False

    Private ColourPairs As New SortedList(Of String, stColorPair)
    Private RoleColourPairs As New SortedList(Of String, stColorPair)
    Private CellStyleCache As New SortedList(Of String, C1.Win.C1FlexGrid.CellStyle)
    Private ConfigValue As String = CStr(LookupString(702338))
    ''' <summary>
    ''' Despite the name, LoadSites keys this list by site code and stores a clone of the current
    ''' staff.
    ''' </summary>
    Private StaffByName As New SortedList(Of String, clStaff)
    Private RostersByName As New SortedList(Of String, ObsaTo.Core.Roster)

    Private ColourSetsByName As New SortedList(Of String, clColours)
    Private SiteCloud_Departments As New SortedList(Of String, clGarviDexSettings.clDepartments)
    Private AllowancesBySite As New SortedList(Of String, clSiteSettings.clAllowances)
    Private SiteNames As New SortedList(Of String, String)

    ''' <summary>
    ''' Captured when the form is built, so LoadSites can switch back to this site after visiting
    ''' every other site.
    ''' </summary>
    Private strSelectedSiteOriginal As String = modSportal.SiteCodeForSportal()

    Private DayIndexesByDate As New SortedList(Of DateTime, List(Of Integer))

    Public Function RosterV1toRosterV2(v1Roster As SolriNia.Core.Roster) As ObsaTo.Core.Roster

        Dim startDateRoster As DateTime = v1Roster.StartDate
        ' The end date is inclusive: a start of the 1st gives the 7th for a weekly roster, or the
        ' 14th for a fortnightly one.
        Dim Roster As DateTime = startDateRoster.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
        Dim NewRoster As New ObsaTo.Core.Roster(v1Roster.StartDate, Roster)

        Dim firstDay As DateTime = v1Roster.StartDate

        ' The loop walks consecutive dates from StartDate, so the source's Days must be keyed by
        ' every date in that range.
        Dim RosterDays As Integer = v1Roster.Days.Count - 1

        For day As Integer = 0 To RosterDays
            Dim d As DateTime = firstDay.AddDays(day)

            Dim shiftsOnThisDay As Integer = v1Roster.Days(d).Shifts.Count - 1

            For s As Integer = 0 To shiftsOnThisDay
                Dim v1Shift As SolriNia.Core.Shift = v1Roster.Days(d).Shifts(s)

                Dim Shift As New ObsaTo.Core.Roster.Shift

                Shift.StaffCode = v1Shift.StaffCode

                For Each Split As SolriNia.Core.Split In v1Shift.Splits
                    Dim v2Split As New ObsaTo.Core.Roster.Split
                    v2Split.Department = Split.Department
                    ' The enum is converted by its numeric value, so both ShiftEndType enums must
                    ' keep matching values.
                    v2Split.EndShiftType = CType(Split.EndShiftType, ObsaTo.Core.ShiftEndType)
                    v2Split.EndTime = Split.EndTime
                    v2Split.StartTime = Split.StartTime
                    v2Split.Role = Split.Role

                    Shift.Splits.Add(v2Split)
                Next

                ' Sorting the splits with clRoster's comparer gives the same split order as the
                ' cloud conversion.
                Shift.Splits.Sort(AddressOf clRoster.clRow.CompareSplit)

                NewRoster.Days(d).Shifts.Add(Shift)

            Next

            ' Published and department info are copied once per day, after the shift loop, so
            ' a day with no shifts keeps them too.
            NewRoster.Days(d).Published = v1Roster.Days(d).Published

            Dim Departments As SolriNia.Core.APIDictionaryList(Of String, SolriNia.Core.DeptInfo) = v1Roster.Days(d).DepartmentInfo

            Dim DeptInfo As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Roster.DeptInfo) = NewRoster.Days(d).DepartmentInfo

            For n As Integer = 0 To Departments.Count - 1

                ' Only the three values below are copied; each is written onto the entry the new
                ' roster already returns for the same department key.
                Dim Key As Object = Departments.Keys(n)

                DeptInfo.Item(CStr(Key)).Notes = Departments.Item(CStr(Key)).Notes
                DeptInfo.Item(CStr(Key)).OverrideActualSales = Departments.Item(CStr(Key)).OverrideActualSales
                DeptInfo.Item(CStr(Key)).ProjectedSales = Departments.Item(CStr(Key)).ProjectedSales

            Next n

            NewRoster.Days(d).DepartmentInfo = DeptInfo

        Next day

        Return NewRoster

    End Function

    ''' <summary>
    ''' Builds the roster from the cloud rows, where rawDays is indexed by day offset from
    ''' RosterStartDate rather than by date.
    ''' </summary>
    Public Function RosterCloudToRosterV2(RosterCloud As clRoster) As ObsaTo.Core.Roster

        Dim RosterV2 As ObsaTo.Core.Roster

        Dim dblDays As Integer

        ' This local CloudRoster shadows the form's field of the same name, so the field is not
        ' changed.
        Dim CloudRoster As clRoster

        Dim Roster As DateTime

        Dim RosterDays As Integer

        RosterV2 = New ObsaTo.Core.Roster

        ' The day count is 14 for fortnightly rosters and 7 otherwise, and it drives both the end
        ' date and the loop.
        dblDays = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))

        CloudRoster = RosterCloud

        ' The end date is inclusive: start + 6 or + 13 days, so a weekly roster starting on the 1st
        ' gets an end date of the 7th.
        Roster = CloudRoster.RosterStartDate.AddDays(dblDays - 1)

        RosterV2 = New ObsaTo.Core.Roster(CloudRoster.RosterStartDate, Roster)

        Dim startDate As Date = CloudRoster.RosterStartDate

        RosterDays = dblDays - 1

        For day As Integer = 0 To RosterDays

            Dim d As Date = startDate.AddDays(day)

            ' rawDays must hold at least 7 or 14 entries, one per day offset.
            Dim rowsForThisDay As Integer = RosterCloud.rawDays(day).Rows.Count - 1

            ' Published is set before the rows are added, so days without rows keep their flag.
            RosterV2.Days(d).Published = RosterCloud.rawDays(day).Published

            For row As Integer = 0 To rowsForThisDay

                Dim cRow As clRoster.clRow = RosterCloud.rawDays(day).Rows(row)

                Dim Shift As New ObsaTo.Core.Roster.Shift
                Shift.StaffCode = cRow.StaffCode

                For Each Split As clRoster.clSplit In cRow.Splits
                    Dim v2Split As New ObsaTo.Core.Roster.Split
                    v2Split.Department = Split.Department
                    v2Split.EndShiftType = CType(Split.EndShiftType, ObsaTo.Core.ShiftEndType)
                    ' Cloud split times hold only a time of day; ToDate places them on the roster
                    ' date d.
                    v2Split.EndTime = Split.Span.EndTime.ToDate(d, False)
                    v2Split.StartTime = Split.Span.StartTime.ToDate(d, False)
                    v2Split.Role = Split.RoleType

                    Shift.Splits.Add(v2Split)
                Next

                Shift.Splits.Sort(AddressOf clRoster.clRow.CompareSplit)

                RosterV2.Days(d).Shifts.Add(Shift)

            Next row

        Next day

        Return RosterV2

    End Function

    Public Sub New(ByVal Roster As SolriNia.Core.Roster)

        ' This call is required by the designer.
        InitializeComponent()
        _weekGrids = New C1.Win.C1FlexGrid.C1FlexGrid() {grdWeek1, grdWeek2}

        SourceRoster = Roster

        ' The conversion runs in the constructor, before the form loads.
        ConvertedRoster = RosterV1toRosterV2(Roster)
    End Sub

    Private Sub OnFormLoad2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

        ' LoadSites runs before LoadDeptandRoles, so the per-site departments are already filled
        ' in.
        LoadSites()

        LoadDeptandRoles()

    End Sub


    Public Sub LoadSites()

        Dim dtAllSites As New DataTable

        ' Only SiteNames is cleared here; the other per-site lists keep what they already hold.
        SiteNames.Clear()

        StartupHelpers.StartupTasks.ShowNoMainSite(Nothing, True, False)

        ' The current site is added from the settings already in memory, with no re-read, and its
        ' code then blocks a second load in the loop below.
        If Not SiteNames.ContainsKey(modSportal.SiteCodeForSportal()) Then
            SiteNames.Add(modSportal.SiteCodeForSportal(), If(ObfuscateData, StringTable.StringTable.GetMessageText(702372), _comodFiles.Access.MainSiteName))
            StaffByName.Add(modSportal.SiteCodeForSportal(), _comodMain.Clone(Of clStaff)(App.RosterHelpers.CurrentStaff))
            ColourSetsByName.Add(modSportal.SiteCodeForSportal(), _comodFiles.Colours)
            SiteCloud_Departments.Add(modSportal.SiteCodeForSportal(), _comodFiles.GarviDex.Departments)
            AllowancesBySite.Add(modSportal.SiteCodeForSportal(), _comodFiles.SiteSettings.Allowances)
        End If

        'Now grab my DB independant settings from the site selected
        Dim DBIndependantSettings As clSiteSettings = _comodMain.Clone(Of clSiteSettings)(_comodFiles.SiteSettings)

        ' These clones snapshot the current settings, because the loop overwrites the same
        ' _comodFiles objects on each site switch.
        Dim DBIndependantGarviDex As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        Dim DBIndependantColours As clColours = _comodMain.Clone(Of clColours)(_comodFiles.Colours)

        Dim Sites As List(Of clAccess.Site) = _comodFiles.Access.Sites

        dtAllSites.Columns.Add(CStr(LookupString(46654)))
        dtAllSites.Columns.Add(StringTable.StringTable.GetMessageText(43298))

        Try
            ' Every site gets a row in the combo table, even when its settings were already loaded
            ' under the same username.
            For n As Integer = 0 To Sites.Count - 1

                Dim newRow As DataRow = dtAllSites.NewRow()
                newRow(CStr(LookupString(43298))) = Sites(n).Username
                newRow(CStr(LookupString(46654))) = If(ObfuscateData, CStr(LookupString(702394)) & n.ToString(), Sites(n).Name)
                dtAllSites.Rows.Add(newRow)

                ' Settings are read once per username; a site whose username matches one already
                ' in SiteNames is shown but not reloaded.
                If Not SiteNames.ContainsKey(Sites(n).Username) Then

                    SiteNames.Add(Sites(n).Username, If(ObfuscateData, StringTable.StringTable.GetMessageText(702394) & n.ToString(), Sites(n).Name))

                    'Next line is very important when looking at selectedSite
                    SwitchToSelectedSite(Nothing, Sites(n).Username, _comodFiles.Access)

                    'get all settings for selected Site
                    _comodSerialise.ReadSiteSettings(Nothing, False, True, True)

                    ' Cloning is needed because the next site's read replaces
                    ' _comodFiles.SiteSettings, and a stored reference would then show the wrong
                    ' site.
                    AllowancesBySite.Add(Sites(n).Username, _comodMain.Clone(Of clSiteSettings.clAllowances)(_comodFiles.SiteSettings.Allowances))

                    'Get the GarviDexSettings for the site already selected. This has to be NULL
                    Dim v6GarviDex As clGarviDexSettings = Nothing
                    _comodSerialise.ReadGarviDexSettings(True, Nothing, v6GarviDex, False, modSession.enumStatus.OK, True)

                    ' v6GarviDex is filled in by the read call, and only its Departments are kept
                    ' for this site.
                    SiteCloud_Departments.Add(Sites(n).Username, _comodMain.Clone(Of clGarviDexSettings.clDepartments)(v6GarviDex.Departments))

                    _comodSerialise.ReadColours(Nothing, False, True, True, False)

                    ' Colours are cloned for the same reason as the allowances: the next site's
                    ' read reuses _comodFiles.Colours.
                    ColourSetsByName.Add(Sites(n).Username, _comodMain.Clone(Of clColours)(_comodFiles.Colours))

                End If

            Next

        Finally
            ' Running in Finally means the original site and the three snapshots are put back even
            ' if a site's settings fail to load.
            Sites = Nothing

            'Set the selectedsite to be the current site selected
            SwitchToSelectedSite(Nothing, strSelectedSiteOriginal, _comodFiles.Access)

            'put all database independant settings for this screen
            _comodFiles.SiteSettings = DBIndependantSettings

            'put garvidex Department Settings of the site previously selected.
            _comodFiles.GarviDex = DBIndependantGarviDex

            'put back Database independant settings/colours
            _comodFiles.Colours = DBIndependantColours
        End Try

        ' The combo box is bound only after the Finally block, so it is not filled when an
        ' exception leaves the loop.
        cmbSites.DataSource = dtAllSites
        cmbSites.DisplayMember = CStr(LookupString(552988))
        cmbSites.ValueMember = StringTable.StringTable.GetMessageText(528106)

    End Sub

End Class

End Namespace
