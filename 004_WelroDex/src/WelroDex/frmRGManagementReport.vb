' Builds a multi-site roster or pay report as a wizard. The user picks sites, then a date range or
' period, then optionally departments. GetData walks each selected site and turns every roster
' (Budget mode) or timesheet (Pays mode) overlapping the range into one block of rows per week.
' BuildMgmtRoster reduces a timesheet to per-day lists of staff with their worked spans;
' AddSiteWeeklyData lays those out as a start/count column pair per weekday, appends staff, hours,
' wage and leave summary rows, and merges the block into the single DataTable the base report
' shows. Every table shares the label-field column names and the ShiftStart_n_/ShiftCount_n_
' naming, so the merges line up by column name.
Imports C1.C1Report
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports ObsaTo.Core
Imports SolriNia
Imports System.Data.SqlClient
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0._Shift
Imports WelroDex.TimesheetUtilsv2_0._Split
Imports WelroDex.TimesheetUtilsv2_0._Day

Namespace WelroDex
''' <summary>
''' The mode is chosen through ReportType, which has to be set before the base form calls LoadSteps.
''' LoadSteps reads it once to pick the period source, the GetData branch and the title prefix.
''' </summary>
Public Class frmRGManagementReport
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Handed to the base form as ReportID when the form loads.
    ''' </summary>
    Private ReportName As String = "LWCRosterManagementReport"
    ''' <summary>
    ''' Title stem; LoadSteps prepends a mode-specific phrase to it each time it runs.
    ''' </summary>
    Private m_oReportTitle As String = "GarviDex Cloud Roster Management Report - "
    Private m_Utils As New Utils
    ''' <summary>
    ''' Wizard step controls, one per step added in LoadSteps and checked by ValidTabInfo.
    ''' </summary>
    Private m_rptSiteList As New frmRGSiteListSelection
    Private m_rptDateRange As New frmRGDateRangeOrPeriodSelection
    Private m_rptDeptchkGrp As New frmRGDeptSelection
    ''' <summary>
    ''' Accumulated report result: GetData resets it, and every week block from AddSiteWeeklyData is
    ''' merged into it, adding any columns it does not yet have.
    ''' </summary>
    Dim DataTable As New DataTable
    ''' <summary>
    ''' Scratch table for one day's staff list, rebuilt by MakeDataTablePerDay for each in-range day
    ''' and merged into the week table.
    ''' </summary>
    Dim DataTableDaily As New DataTable
    ''' <summary>
    ''' Scratch table for one week, rebuilt per week; holds all seven day column pairs, the totals
    ''' column, the summary rows and the leave rows.
    ''' </summary>
    Dim DataTableWeekTotals As New DataTable
    ''' <summary>
    ''' Only given columns by MakeDataTablePerSite.
    ''' </summary>
    Dim DataTableDayTotals As New DataTable
    ''' <summary>
    ''' True sends GetData down the roster branch (Budget mode), False down the timesheet branch
    ''' (Pays mode); LoadSteps sets it from ReportType.
    ''' </summary>
    Dim ExcludeNotIncludeLeaveTypes As Boolean = False
    ''' <summary>
    ''' These four names come from the message table and are reused as column names by every
    ''' DataTable built here, which is what lets the merges match key columns by name.
    ''' </summary>
    Dim ID_Label As String = StringTable.StringTable.GetMessageText(569798)
    Dim StaffCode_Label As String = StringTable.StringTable.GetMessageText(319382)
    Dim LastName_Label As String = StringTable.StringTable.GetMessageText(319492)
    Dim DeptAlias_Label As String = StringTable.StringTable.GetMessageText(569812)

    Public Enum eReportType
        Budget
        Pays
    End Enum

    ''' <summary>
    ''' Defaults to Pays, so a report whose type is never set reads timesheets.
    ''' </summary>
    Private m_ReportType As eReportType = eReportType.Pays

    Public Property ReportType() As eReportType
        Get
            Return m_ReportType
        End Get
        Set(ByVal value As eReportType)
            m_ReportType = value
        End Set
    End Property

    Private Sub frmRGManagementReport_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim frm As Form

        ' Loading stays True only while the report id, title, skin and binding flag are applied.
        Loading = True

        ReportID = Me.ReportName

        ReportTitle = Me.m_oReportTitle

        frm = Me

        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)

        DoNotDatabind = True

        Loading = False

    End Sub

    ''' <summary>
    ''' Adds the three wizard steps in order: sites, date range or period, then department filter.
    ''' The order matters because ValidTabInfo validates by step index 0, 1 and 2.
    ''' </summary>
    Public Overrides Sub LoadSteps()

        Dim intStep As Integer

        intStep = -1

        intStep = AddStep("Sites", "Select Sites to Report on", 0, Nothing)
        AddCollectorToStep(intStep, m_rptSiteList, DockStyle.Fill)

        Dim ReportType As eReportType

        ReportType = Me.ReportType

        ' Budget takes periods from rosters and uses the roster branch of GetData. Pays takes
        ' timesheet periods and uses the timesheet branch. Each also prefixes the title stem with
        ' its own phrase.
        If ReportType = eReportType.Budget Then
            m_rptDateRange(True) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster
            Me.ExcludeNotIncludeLeaveTypes = True
            m_oReportTitle = "Costing Summary for " & m_oReportTitle
        ElseIf ReportType = eReportType.Pays Then
            m_rptDateRange(True) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
            Me.ExcludeNotIncludeLeaveTypes = False
            m_oReportTitle = "All Pays for " & m_oReportTitle
        End If

        intStep = AddStep("Report Generation", "Design and publish your report", 1, Nothing)
        AddCollectorToStep(intStep, m_rptDateRange, DockStyle.Fill)

        intStep = AddStep("Filters", "Filter By Period and Dept", 2, Nothing)
        AddCollectorToStep(intStep, m_rptDeptchkGrp, DockStyle.Fill)

        ' SetReportGridStyle restyles the grid whenever the base form signals that the report is
        ' ready.
        AddHandler ReportReady, AddressOf SetReportGridStyle

        ' A change of sites adjusts the date control and resets the department filter through
        ' SiteGridChanged.
        AddHandler m_rptSiteList.GridSelectionChanged, AddressOf SiteGridChanged

        ' Ticking or unticking the department checkbox reloads or leaves the department list
        ' through LoadDepts.
        AddHandler m_rptDeptchkGrp.ucchkSelDept.CheckedChanged, AddressOf LoadDepts

    End Sub

    ''' <summary>
    ''' Gives the grid two header rows. Row 0 holds the day captions: both columns of a day carry
    ''' the same weekday caption, so FixedOnly merging joins them. Row 1 gets a sub-heading for each
    ''' start column and each count column.
    ''' </summary>
    Public Sub SetReportGridStyle()

        Dim gridStyle As C1.Win.C1FlexGrid.CellStyle
        Dim ColCount As Integer
        Dim Col As Integer
        Dim RowCount As Integer
        Dim RowIndex As Integer
        Dim ReportReviewColor As Color

        ReportReviewColor = Color.WhiteSmoke

        ' Style for leave rows, which are found below by the '*' that AddLeaveRows appends to
        ' their labels.
        gridStyle = ReportGrid.Styles.Add("TotalsHighlighterStyle")
        gridStyle.BackColor = ReportReviewColor
        gridStyle.WordWrap = False
        gridStyle.Font = New System.Drawing.Font(Me.Font.FontFamily, 8, FontStyle.Bold)

        ReportGrid.Styles.Add(StringTable.StringTable.GetMessageText(569872)).WordWrap = False

        ' The styles are added before this check, so they exist even when there is no data to
        ' format.
        If ReportGrid.DataSource Is Nothing Then Exit Sub

        _ReportGroup.RemoveFilterRow()

        _ReportGroup.AllowSorting = False
        _ReportGroup.AllowDragging = CStr(False)

        ReportGrid.AllowFiltering = False

        ReportGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly

        ReportGrid.Rows(0).AllowMerging = True
        ' Two fixed rows: the merged caption row and the sub-heading row written in the loop
        ' below; GetData also sets two before loading.
        ReportGrid.Rows.Fixed = 2

        ReportGrid.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

        ColCount = ReportGrid.Cols.Count - 1

        'Format totals
        For Col = 0 To ColCount

            ' In a start-time column, any data row whose cell contains '*' is a leave row. The
            ' whole row gets the highlight style and the cell the no-wrap style.
            If ReportGrid.Cols(Col).Name.Contains("ShiftStart_") Then

                RowCount = ReportGrid.Rows.Count - 1

                ' Starts below the fixed and frozen rows and skips group node rows, so only real
                ' data cells are inspected; DBNull and Nothing cells are passed over.
                For RowIndex = ReportGrid.Rows.Fixed + ReportGrid.Rows.Frozen To RowCount
                    If Not ReportGrid.Rows(RowIndex).IsNode Then
                        If Not IsDBNull(ReportGrid(RowIndex, Col)) Then
                            If ReportGrid(RowIndex, Col) IsNot Nothing Then
                                If ReportGrid(RowIndex, Col).ToString().Contains("*") Then
                                    ReportGrid.Rows(RowIndex).Style = ReportGrid.Styles("TotalsHighlighterStyle")
                                    ReportGrid.SetCellStyle(RowIndex, Col, ReportGrid.Styles(StringTable.StringTable.GetMessageText(569872)))
                                    ReportGrid.AutoSizeCol(Col)
                                End If
                            End If
                        End If
                    End If
                Next RowIndex

                ' Writes the start-column sub-heading into the second fixed row for this day.
                ReportGrid.Rows(1)(Col) = StringTable.StringTable.GetMessageText(29224)
                ReportGrid.AutoSizeCol(Col)
            End If

            ' Count columns only need their sub-heading and width.
            If ReportGrid.Cols(Col).Name.Contains("ShiftCount_") Then
                ReportGrid.Rows(1)(Col) = StringTable.StringTable.GetMessageText(248000)
                ReportGrid.AutoSizeCol(Col)
            End If

            ' The week totals column, named from the same message text as in MakeDataTablePerWeek,
            ' is only resized.
            If ReportGrid.Cols(Col).Name.Contains(StringTable.StringTable.GetMessageText(181262)) Then
                ReportGrid.AutoSizeCol(Col)
            End If
        Next Col

        ReportGrid.AutoSizeRows()

    End Sub

    ''' <summary>
    ''' Validates the step whose index is passed and collects one message per problem. All messages
    ''' are shown together in one exclamation dialog, and the result is True exactly when none were
    ''' collected.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean

        Dim blnIsValid As Boolean
        Dim lstErrors As List(Of String)
        Dim iIndex As Integer
        Dim sMessage As String

        blnIsValid = True

        lstErrors = New List(Of String)

        iIndex = TabIndex

        Select Case iIndex
            ' Site step fails when no site is selected.
            Case 0
                'Site

                If m_rptSiteList.SelectedSitesList(False).Count = 0 Then
                    lstErrors.Add("Site Selection")
                    blnIsValid = False
                End If

            ' Period step fails when the start is later than the end; equal dates pass.
            Case 1
                'Period

                blnIsValid = m_rptDateRange.dtpStart.Value <= m_rptDateRange.dtpEnd.Value

                If Not blnIsValid Then
                    lstErrors.Add(StringTable.StringTable.GetMessageText(549072))
                    blnIsValid = False
                End If

            ' Department step is only checked while the department selector is switched on; on
            ' with nothing selected fails.
            Case 2
                'Department

                If m_rptDeptchkGrp.ucchkSelDept(False) Then

                    If m_rptDeptchkGrp.SelectedDept.Count = 0 Then

                        lstErrors.Add("Department")
                        blnIsValid = False

                    End If

                End If
        End Select

        ' Overrides the flags set in the cases above: validity is decided by the error list alone.
        blnIsValid = lstErrors.Count = 0

        sMessage = ""

        ' Joins the messages one per line for the single dialog.
        For Each Item As String In lstErrors
            sMessage = sMessage & Item & vbNewLine
        Next

        If sMessage <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return blnIsValid

    End Function

    ''' <summary>
    ''' m_rptSiteList(False) is used as the selected-site count here and in GetData. With more than
    ''' one site only free dates can be chosen, because periods belong to one site. With one site or
    ''' none, the date control is handed the selection so it can offer that site's periods.
    ''' </summary>
    Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_rptSiteList(False) > 1 Then
            m_rptDateRange.ShowPeriodSel = False
            m_rptDateRange.ShowDateSel = True
        Else
            m_rptDateRange.SiteList = m_rptSiteList.SelectedSitesGarviDexList
            m_rptDateRange.ShowPeriodSel = True
        End If

        ' Passes the site list as sender, so LoadDepts takes its reset branch.
        LoadDepts(sender, e)

    End Sub

    ''' <summary>
    ''' Reached from the department checkbox and from SiteGridChanged. From the checkbox, its state
    ''' decides whether the department list needs reloading for the sites currently selected. From
    ''' any other sender, the checkbox is switched off, so a department choice made for an earlier
    ''' site selection is not kept.
    ''' </summary>
    Public Sub LoadDepts(ByVal Sender As Object, ByVal e As System.EventArgs)
        If Sender Is Me.m_rptDeptchkGrp.ucchkSelDept Then
            Me.m_rptDeptchkGrp.UpdateNeeded = Me.m_rptDeptchkGrp.ucchkSelDept(False)

            If Me.m_rptDeptchkGrp.UpdateNeeded Then
                Me.m_rptDeptchkGrp.SiteList = Me.m_rptSiteList.SelectedSitesGarviDexList
            End If
        Else
            Me.m_rptDeptchkGrp.ucchkSelDept(False) = False

        End If

    End Sub

    ''' <summary>
    ''' Starts GetData with an empty, column-less result; columns arrive with the first week merge.
    ''' </summary>
    Public Sub MakeDataTable()
        DataTable = New DataTable()
    End Sub

    ''' <summary>
    ''' Builds DataTableDayTotals with an auto-numbered ID starting at 1 and the staff code, last
    ''' name and dept alias text columns.
    ''' </summary>
    Public Sub MakeDataTablePerSite()

        Dim col As System.Data.DataColumn
        Dim col1 As System.Data.DataColumn
        Dim col2 As System.Data.DataColumn
        Dim col3 As System.Data.DataColumn

        DataTableDayTotals = New DataTable()

        With DataTableDayTotals

            col = New System.Data.DataColumn()
            col.ColumnName = Me.ID_Label
            col.DataType = GetType(System.Int32)
            'Set Column to AutoIncrement
            col.AutoIncrement = True
            col.AutoIncrementSeed = 1
            col.AutoIncrementStep = 1
            .Columns.Add(col)

            col1 = New System.Data.DataColumn()
            With col1
                .ColumnName = Me.StaffCode_Label
                .DataType = GetType(System.String)
            End With
            With .Columns

                .Add(col1)

                col2 = New System.Data.DataColumn()
                With col2
                    .ColumnName = Me.LastName_Label
                    .DataType = GetType(System.String)
                End With
                .Add(col2)

                col3 = New System.Data.DataColumn()
                With col3
                    .ColumnName = Me.DeptAlias_Label
                    .DataType = GetType(System.String)
                End With
                .Add(col3)

            End With
        End With

    End Sub

    ''' <summary>
    ''' Creates a fresh daily table holding the key columns plus the start/count pair for one
    ''' weekday. The pair is named with iCol so it matches the same day's pair in the week table.
    ''' Example: iCol 2 with a Wednesday date gives ShiftStart_2_ and ShiftCount_2_, both captioned
    ''' with the short weekday name.
    ''' </summary>
    Public Sub MakeDataTablePerDay(ByVal iCol As Integer, ByVal dDate As Date)

        Dim col As System.Data.DataColumn
        Dim col1 As System.Data.DataColumn
        Dim col2 As System.Data.DataColumn
        Dim col3 As System.Data.DataColumn

        DataTableDaily = New DataTable()

        With DataTableDaily

            col = New System.Data.DataColumn()
            col.ColumnName = Me.LastName_Label
            col.DataType = GetType(System.String)
            .Columns.Add(col)

            col1 = New System.Data.DataColumn()
            col1.ColumnName = Me.StaffCode_Label
            col1.DataType = GetType(System.String)
            .Columns.Add(col1)

            ' The ID restarts at 1 in every new daily table; it is the key AddSiteWeeklyData
            ' merges on.
            col2 = New System.Data.DataColumn()
            col2.ColumnName = Me.ID_Label
            col2.DataType = GetType(System.Int32)
            'Set Column to AutoIncrement
            col2.AutoIncrement = True
            col2.AutoIncrementSeed = 1
            col2.AutoIncrementStep = 1
            .Columns.Add(col2)

            col3 = New System.Data.DataColumn()
            col3.ColumnName = Me.DeptAlias_Label
            col3.DataType = GetType(System.String)
            .Columns.Add(col3)

            Dim col31 As System.Data.DataColumn

            col31 = New System.Data.DataColumn()
            ' These names must match the keys AddDailyRow builds from the same day index.
            col31.ColumnName = "ShiftStart_" & iCol & "_"
            col31.DataType = GetType(System.String)
            col31.Caption = Format(dDate, "ddd")
            .Columns.Add(col31)

            Dim col32 As System.Data.DataColumn

            col32 = New System.Data.DataColumn()
            col32.ColumnName = "ShiftCount_" & iCol & "_"
            col32.DataType = GetType(System.String)
            col32.Caption = Format(dDate, "ddd")
            .Columns.Add(col32)

        End With

    End Sub

    ''' <summary>
    ''' Creates a fresh week table: a start/count column pair for each of the seven days from dDate,
    ''' each captioned with its weekday, then the totals column and the four key columns. Example: a
    ''' Monday dDate gives ShiftStart_0_ for Monday through ShiftStart_6_ for Sunday.
    ''' </summary>
    Public Sub MakeDataTablePerWeek(ByVal dDate As Date)

        Dim col As System.Data.DataColumn
        Dim col1 As System.Data.DataColumn
        Dim col2 As System.Data.DataColumn
        Dim col3 As System.Data.DataColumn
        Dim col4 As System.Data.DataColumn
        Dim iCol As Integer

        DataTableWeekTotals = New DataTable()

        With DataTableWeekTotals

            ' Offsets 0 to 6 count from dDate, the same offsets AddSiteWeeklyData uses as
            ' iDayCounter and AddLeaveRows as i.
            For iCol = 0 To 6

                Dim col23 As System.Data.DataColumn

                col23 = New System.Data.DataColumn()
                col23.ColumnName = "ShiftStart_" & iCol & "_"
                col23.DataType = GetType(System.String)
                col23.Caption = Format(dDate.AddDays(iCol), "ddd")
                .Columns.Add(col23)

                Dim col24 As System.Data.DataColumn

                col24 = New System.Data.DataColumn()
                col24.ColumnName = "ShiftCount_" & iCol & "_"
                col24.DataType = GetType(System.String)
                col24.Caption = Format(dDate.AddDays(iCol), "ddd")
                .Columns.Add(col24)

            Next

            ' Totals column; AddSiteWeeklyData and AddLeaveRows write week totals under this same
            ' message-text name.
            col4 = New System.Data.DataColumn()
            col4.ColumnName = StringTable.StringTable.GetMessageText(181262)
            col4.DataType = GetType(System.String)
            .Columns.Add(col4)

            col = New System.Data.DataColumn()
            col.ColumnName = Me.DeptAlias_Label
            col.DataType = GetType(System.String)
            .Columns.Add(col)

            col1 = New System.Data.DataColumn()
            col1.ColumnName = Me.LastName_Label
            col1.DataType = GetType(System.String)
            .Columns.Add(col1)

            col2 = New System.Data.DataColumn()
            col2.ColumnName = Me.ID_Label
            col2.DataType = GetType(System.Int32)
            'Set Column to AutoIncrement
            col2.AutoIncrement = True
            col2.AutoIncrementSeed = 1
            col2.AutoIncrementStep = 1
            .Columns.Add(col2)

            col3 = New System.Data.DataColumn()
            col3.ColumnName = Me.StaffCode_Label
            col3.DataType = GetType(System.String)
            .Columns.Add(col3)

        End With

    End Sub

    ''' <summary>
    ''' For each selected site, loads the site's files. If its account loads, every roster or
    ''' timesheet overlapping the chosen dates is built into a management roster and passed to
    ''' AddSiteWeeklyData, which appends week blocks to DataTable. Then the grouping columns and
    ''' grid options are set and DataTable is returned.
    ''' </summary>
    Public Overrides Function GetData() As System.Data.DataTable

        Dim i As Integer
        Dim sSiteCode As String
        Dim clsGarviDex As clGarviDexSettings
        Dim clsAccess As clAccess
        Dim clsGroups As clGroups
        Dim staffListOrig As StaffList
        Dim staffList As StaffList
        Dim date1 As Date
        Dim date2 As Date
        Dim DeptList As List(Of String)
        Dim currDate As Date
        Dim clsComFiles As clsSiteFiles
        Dim PayGroups As PayGroups
        Dim sCurrentUser As String
        Dim sSiteName As String
        Dim MasterAward As CustomisedAward
        Dim CompletedTimesheet As Timesheet
        Dim rosMain As List(Of Roster)
        Dim iRosterIndex1 As Integer
        Dim iRosterIndex2 As Integer
        Dim CurrentRoster As Roster
        Dim RosterStart As Date
        Dim RosterEnd As Date
        Dim PayGroup As PayGroup
        Dim TimeS As Timesheet
        Dim RosterClass As clMgmtRoster
        Dim TimesheetAward As CustomisedAward
        Dim TS As List(Of Timesheet)
        Dim i2 As Integer
        Dim iTSCount As Integer
        Dim DateStart As Date
        Dim DateEnd As Date
        Dim RSRosterClass As clMgmtRoster
        Dim RSTimesheetAward As CustomisedAward
        Dim bFortnightlyRoster As Boolean
        Dim iCount As Integer

        MakeDataTable()

        ReportGrid.Rows.Fixed = 2

        sCurrentUser = Cloud.Session.modSession.Username

        ' Clones of the shared settings, access and groups, plus the staff list reference, are
        ' saved so all four can be put back after the site loop, which swaps in each site's groups
        ' and staff.
        clsGarviDex = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        'staff details
        clsAccess = _comodMain.Clone(_comodFiles.Access)

        clsGroups = _comodMain.Clone(Of clGroups)(_comodFiles.Groups)

        ' Kept by reference rather than cloned, and restored the same way.
        staffListOrig = _comodFiles.StaffAPI

        ShowTotalsAtTop = True

        Dim lstStaffLists As New SortedList(Of String, clsSiteFiles)

        ' Only the date parts of the pickers are used, so the range covers whole days from date1
        ' to date2 inclusive.
        currDate = m_rptDateRange.dtpStart.Value
        date1 = currDate.Date

        currDate = m_rptDateRange.dtpEnd.Value
        date2 = currDate.Date

        DeptList = m_rptDeptchkGrp.SelectedDept

        Try

            ' Last index of the selected sites; the same count drives the progress bar below.
            iCount = m_rptSiteList(False) - 1

            For i = 0 To iCount

                sSiteCode = m_rptSiteList.SelectedSitesList(True).Keys(i)

                ' Progress is reported as site number out of the selected-site count.
                ShowProgress(i + 1, m_rptSiteList(False), "Analysing")

                clsComFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, sSiteCode, clsGarviDex, clsAccess)

                ' A site whose account does not load adds no rows, but it is still unlocked at the
                ' end of the iteration.
                If CompilerShims.RosterHelpers.TryLoadAccount(sSiteCode) Then

                    'get list of Pay Groups
                    PayGroups = clsComFiles.Site_PayGroups(Me)

                    ' Makes this site's pay groups and staff list the shared ones while it is
                    ' processed; restored after the loop.
                    _comodFiles.Groups = _comodMain.Clone(Of clGroups)(clsComFiles.Site_PayGroups_V1(Me))

                    staffList = clsComFiles.Site_Stafflist()

                    _comodFiles.StaffAPI = staffList

                    clsComFiles.Site_Departments(False)

                    sSiteName = clsComFiles.SiteName()

                    MasterAward = clsComFiles.Site_CustomisedAward(Me)

                    CompletedTimesheet = New Timesheet

                    ' Budget mode reads rosters and converts each into a timesheet; Pays mode
                    ' reads saved timesheets directly.
                    If ExcludeNotIncludeLeaveTypes Then

                        'roster
                        rosMain = clsComFiles.Site_ListOfRosters(Me, date1, date2)

                        iRosterIndex2 = rosMain.Count - 1

                        For iRosterIndex1 = 0 To iRosterIndex2

                            CurrentRoster = rosMain(iRosterIndex1)

                            RosterStart = CurrentRoster.StartDate
                            RosterEnd = CurrentRoster.EndDate

                            ' Keeps periods that contain date2 or end inside date1..date2; a
                            ' period spanning the whole range passes the first test. Example with
                            ' a range of days 10 to 23: a period of 20 to 26 passes the first
                            ' test, 3 to 16 the second, and 24 to 30 neither.
                            If (RosterEnd >= date2 And RosterStart <= date2) OrElse (RosterEnd <= date2 And RosterEnd >= date1) Then

                                PayGroup = CompilerShims.RosterHelpers.FindPayGroupForDate(CurrentRoster, PayGroups)

                                bFortnightlyRoster = _comodFiles.GarviDex.FortnightlyRoster

                                ' The roster is rebuilt into a timesheet-shaped object, so the
                                ' same builders below serve both modes.
                                TimeS = CompilerShims.RosterHelpers.FindTimesheetForPeriod(Me, clsComFiles, RosterStart, RosterEnd)

                                CompletedTimesheet = CompilerShims.RosterHelpers.BuildTimesheet(Me, sSiteCode, TimeS, CurrentRoster, staffList, PayGroup, False)

                                ' The setting for not printing unassigned shifts becomes
                                ' ExcludeTimesheet, which drops shifts with no staff code.
                                RosterClass = BuildMgmtRoster(sSiteCode, staffList, CompletedTimesheet, DeptList, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster)

                                ' Picks the award carried by the timesheet or the site's master
                                ' award for wage figures.
                                TimesheetAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(CompletedTimesheet, MasterAward)

                                ' The site code and site name go into parameters named
                                ' sSiteFullName and sCurrentUser; further down they fill the staff
                                ' code and last name key columns.
                                Call AddSiteWeeklyData(sSiteCode, sSiteName, staffList, CompletedTimesheet, RosterClass, date1, date2, DeptList, TimesheetAward)

                            End If

                        Next

                    Else

                        'Timesheets
                        TS = clsComFiles.Site_ListOfTimeSheets(Me, date1, date2, False, False, chkIncludeIncompleteTimeS.Checked)

                        ' The list holds incomplete timesheets only when the base form's
                        ' include-incomplete checkbox is ticked.
                        iTSCount = TS.Count - 1

                        For i2 = 0 To iTSCount

                            DateStart = TS(i2).StartDate
                            DateEnd = TS(i2).EndDate

                            ' Same overlap test as the roster branch.
                            If (DateEnd >= date2 And DateStart <= date2) OrElse (DateEnd <= date2 And DateEnd >= date1) Then

                                CompletedTimesheet = TS(i2)

                                RSRosterClass = BuildMgmtRoster(sSiteCode, staffList, CompletedTimesheet, DeptList, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster)

                                RSTimesheetAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(CompletedTimesheet, MasterAward)

                                Call AddSiteWeeklyData(sSiteCode, sSiteName, staffList, CompletedTimesheet, RSRosterClass, date1, date2, DeptList, RSTimesheetAward)

                            End If

                        Next

                    End If

                End If

                ' Each site is unlocked after its turn, whether or not its account loaded.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, sCurrentUser, True, False)

            Next

            _comodLockForm.ForceReEnableControls(Nothing)

        Catch ex As Exception

            ' On failure the saved shared state is restored and the site unlocked before the
            ' exception propagates.
            _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(clsGarviDex)
            _comodFiles.Access = _comodMain.Clone(clsAccess)
            _comodFiles.Groups = _comodMain.Clone(Of clGroups)(clsGroups)
            _comodFiles.StaffAPI = staffListOrig
            CompilerShims.RosterHelpers.UnlockForm(Nothing, sCurrentUser, True, False)

            Throw ex
        End Try

        ' The ID column and the staff code column, which holds the site code, are marked private.
        ' The last name column holds the site name and the dept alias column the week title. Both
        ' become page-breaking group columns, so the output is grouped by site and then by week.
        GridActions.addColumn(ID_Label, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn(StaffCode_Label, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        Dim colSiteName As clGRidActions.ClColumnProperties = GridActions.addColumn(LastName_Label, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        colSiteName.PageBreak = True
        colSiteName.GroupBy = True

        Dim colPeriod As clGRidActions.ClColumnProperties = GridActions.addColumn(DeptAlias_Label, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        colPeriod.PageBreak = True
        colPeriod.GroupBy = True

        ' Grand totals are on while the group headers and the filter row are hidden.
        GridActions.ShowGrandTotal = True

        _ReportGroup.ShowGroups = False
        _ReportGroup.FilterRow = False
        _ReportGroup.RemoveFilterRow()

        AllowCustomisation = CStr(False)

        ' Rebuilds the title from the final dates and departments.
        TitleValuesChanged(Nothing, Nothing)

        CompilerShims.RosterHelpers.UnlockForm(Nothing, sCurrentUser, True, False)

        ' Restores the shared state saved before the loop, which was replaced site by site.
        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(clsGarviDex)
        _comodFiles.Access = _comodMain.Clone(clsAccess)
        _comodFiles.Groups = _comodMain.Clone(Of clGroups)(clsGroups)
        _comodFiles.StaffAPI = staffListOrig

        Return DataTable

    End Function

    ''' <summary>
    ''' Builds the title from the base name, the two picker dates as dd/MM/yy, and the selected
    ''' departments joined with ", ". Example: departments A and B give "A, B" after the plural lead
    ''' word. With no department selected, the singular lead word is followed by nothing.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim iIndex As Integer
        Dim sTitle As String
        Dim sDate1 As String
        Dim sDate2 As String
        Dim lastDept As Integer
        Dim oDate As Date

        sTitle = Me.BaseReportName

        oDate = m_rptDateRange.dtpStart.Value
        sDate1 = oDate.ToString("dd/MM/yy")

        oDate = m_rptDateRange.dtpEnd.Value
        sDate2 = oDate.ToString("dd/MM/yy")

        sTitle = sTitle & " for the period " & sDate1 & " to " & sDate2

        Dim sAllDepts As String = ""

        lastDept = Me.m_rptDeptchkGrp.SelectedDept.Count - 1

        For iIndex = 0 To lastDept

            sAllDepts = sAllDepts & If(sAllDepts <> "", ", ", "") & Me.m_rptDeptchkGrp.SelectedDept(iIndex)

        Next

        ' More than one department picks the plural lead word; zero or one picks the singular.
        sTitle = sTitle & " for " & If(Me.m_rptDeptchkGrp.SelectedDept.Count > 1, StringTable.StringTable.GetMessageText(302606), StringTable.StringTable.GetMessageText(44968)) & sAllDepts

        Me.ReportTitle = sTitle

    End Sub

    ''' <summary>
    ''' Turns a timesheet into per-day lists with one row per kept shift, holding the spans that
    ''' count as worked. A shift is dropped when all its merged splits are zero-length, or when
    ''' ExcludeTimesheet is set and it has no staff code. It is also dropped when departments are
    ''' selected and none of its splits is in them, or when its staff code is not found or the staff
    ''' member is outside the selected departments. Unassigned shifts skip that last staff test.
    ''' </summary>
    Private Function BuildMgmtRoster(ByVal SiteCode As String, ByVal staffList1 As StaffList, ByVal CompletedTimesheet As Timesheet, ByVal lstDepts As List(Of String), ByVal ExcludeTimesheet As Boolean) As clMgmtRoster

        Dim mgmtRoster As New clMgmtRoster
        Dim Date1 As Date = CompletedTimesheet.StartDate
        Dim PayGroup As PayGroup = CompletedTimesheet.PayGroups
        Dim ExcludeDay As Boolean
        Dim Row As clMgmtRoster.clRow
        Dim i As Integer
        Dim rCount As Integer
        Dim currDate As Date
        Dim sName As String

        ' All fourteen day slots are created even for weekly rosters, so later indexing by day
        ' offset and the final sort always find a list.
        For i = 0 To 13

            mgmtRoster.Days(i) = New clMgmtRoster.clRows()

        Next

        'loop through every day of the roster
        For iDay As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

            ' Day iDay is the timesheet start plus iDay; the loop runs seven days, or fourteen
            ' when the shared settings mark the roster as fortnightly.
            currDate = Date1.AddDays(iDay)

            For ShiftIndex As Integer = 0 To CompletedTimesheet.Days(currDate).Shifts.Count - 1

                sName = CompletedTimesheet.Days(currDate).Shifts(ShiftIndex).StaffCode

                'merge gaps
                Dim Splits As List(Of Timesheet.Split)

                ' Adjacent splits of the shift are merged before the checks below, so gaps between
                ' them do not create extra spans.
                Splits = modAPIShift.GetMergedSplits(CompletedTimesheet.Days(currDate).Shifts(ShiftIndex), CompletedTimesheet.PayGroups.Columns)

                ' Walks backwards so RemoveAt does not shift splits not yet visited. A split that
                ' starts and ends on the same hour and minute is dropped; for example 09:00 to
                ' 09:00 is removed.
                For i1 As Integer = Splits.Count - 1 To 0 Step -1

                    Dim StartTime, EndTime As Integer

                    StartTime = Splits(i1).StartTime.Hour * 60 + Splits(i1).StartTime.Minute
                    EndTime = Splits(i1).EndTime.Hour * 60 + Splits(i1).EndTime.Minute

                    If StartTime = EndTime Then Splits.RemoveAt(i1)

                Next

                ' A shift with nothing left after the removals is excluded.
                ExcludeDay = Splits.Count = 0

                Dim fixedHoursEmployee As Boolean = False

                Dim EmployeeDepartment As Boolean = False

                'stafflist containing name of employee associated with shift
                Dim StaffIndex As Integer = modAPIStaffv2_0.IndexOf(staffList1, sName, False)

                ' A staff code not found in the site list leaves EmployeeDepartment False, so a
                ' named shift for such a code is never added.
                If StaffIndex <> -1 Then

                    Dim EmployeeGroupIndex As Integer = modAPIPayGroupv2_0.IndexOfGroup(PayGroup, staffList1.Items(StaffIndex).PayGroup)
                    If EmployeeGroupIndex <> -1 Then

                        If modAPIPayGroupv2_0.UsesFixedHours(PayGroup.Groups(EmployeeGroupIndex)) Then
                            If ExcludeDay Then
                                fixedHoursEmployee = True
                                ExcludeDay = True
                            End If
                        End If
                    End If

                    ' Department membership is judged on the staff record for this site against
                    ' the selected departments.
                    EmployeeDepartment = modAPIStaffListItem.IsInDepartment(staffList1.Items(StaffIndex), SiteCode, lstDepts, _comodFiles.GarviDex)
                End If

                If (ExcludeTimesheet = True) AndAlso sName = "" Then
                    'blank shifts excluded
                    ExcludeDay = True
                End If

                ' With departments selected, an empty split list fails this test too.
                If Not SplitsInDepartments(Splits, lstDepts) Then
                    ExcludeDay = True
                End If

                If ExcludeDay = False Then

                    ' Unassigned shifts (blank staff code) are kept without the staff department
                    ' check.
                    If EmployeeDepartment = True OrElse sName = "" Then

                        Row = mgmtRoster.Days(iDay).Add(sName)

                        Row.Splits.Clear()

                        If fixedHoursEmployee Then

                            Row.Splits.Add("", New clPeriod())
                        Else

                            'Add each split of the shift for that day
                            For iSplitIndex As Integer = 0 To Splits.Count - 1

                                Dim Spt As Timesheet.Split = Splits(iSplitIndex)

                                Dim bUseRosterToCalc As Boolean = True

                                ' A split with a role counts only if that role, resolved within
                                ' the staff member's pay group, is marked worked. Splits without a
                                ' role, for unknown staff, or whose role is not found, count.
                                If Not Spt.Role = "" Then
                                    If StaffIndex <> -1 Then
                                        Dim indexOfRole As Integer = modAPIPayGroupv2_0.IndexOfRole(PayGroup, Spt.Role, staffList1.Items(StaffIndex).PayGroup)

                                        If indexOfRole <> -1 Then
                                            bUseRosterToCalc = PayGroup.Roles(indexOfRole).IsWorked
                                        End If
                                    End If
                                End If

                                If bUseRosterToCalc Then

                                    ' Each split is also filtered by department on its own, so a
                                    ' shift can keep some splits and lose others.
                                    If lstDepts.Count = 0 OrElse lstDepts.Contains(Spt.Department) Then

                                        Dim mgmtPeriod As clPeriod = New clPeriod(currDate, Spt.StartTime, Spt.EndTime)

                                        ' When breaks are off, or the span is no longer than the
                                        ' break threshold, the split is kept whole; otherwise it
                                        ' is cut in two around an inserted break.
                                        If Not _comodFiles.SiteSettings.Breaks.Use OrElse mgmtPeriod.EndTime - mgmtPeriod.StartTime <= _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan Then

                                            Row.Splits.Add(Spt.Department, mgmtPeriod)

                                        Else

                                            ' The break is centred in the span. Example: 09:00 to
                                            ' 17:00 is 480 minutes; with a 30-minute break, (480 -
                                            ' 30) / 2 = 225, so the first part ends at 12:45 after
                                            ' rounding to the auto-adjust step. The second part
                                            ' starts 30 minutes later, at 13:15, and runs to
                                            ' 17:00.
                                            Dim iMidBreakSpan As Integer = CInt((mgmtPeriod.EndTime - mgmtPeriod.StartTime - _comodFiles.SiteSettings.Breaks.InsertMinutes) / 2)

                                            Dim dMidBreak As clTime = RoundToAutoAdjust(mgmtPeriod.StartTime + iMidBreakSpan)

                                            Row.Splits.Add(Spt.Department, New clPeriod(mgmtPeriod.StartTime, dMidBreak))

                                            Row.Splits.Add(Spt.Department, New clPeriod(dMidBreak + _comodFiles.SiteSettings.Breaks.InsertMinutes, mgmtPeriod.EndTime))

                                        End If

                                    End If

                                End If

                                Spt = Nothing

                            Next

                        End If
                    End If
                End If

            Next

        Next

        ' Each day's list is sorted once all shifts are in, for all fourteen slots.
        For rCount = 0 To 13

            mgmtRoster.Days(rCount).Sort()

        Next

        BuildMgmtRoster = mgmtRoster

    End Function

    ''' <summary>
    ''' True when no department is selected, or when at least one split's department is selected;
    ''' stops at the first match.
    ''' </summary>
    Private Function SplitsInDepartments(ByVal lstSplits As List(Of Timesheet.Split), ByVal lstDepts As List(Of String)) As Boolean

        If lstDepts.Count = 0 Then

            'return true by default
            SplitsInDepartments = True

        Else

            Dim iSplitIndex1 As Integer

            For iSplitIndex1 = 0 To lstSplits.Count - 1

                If lstDepts.Contains(lstSplits.Item(iSplitIndex1).Department) Then

                    SplitsInDepartments = True
                    Exit Function

                End If
            Next

            SplitsInDepartments = False
        End If

    End Function

    ''' <summary>
    ''' Rounds a time to a multiple of the site's auto-adjust step using its minute value; a
    ''' remainder of at least half the step (integer-divided) rounds up. Example with a 15-minute
    ''' step: 12:06 leaves 6, below 15 \ 2 = 7, so it becomes 12:00. 12:07 leaves 7, not below 7, so
    ''' it becomes 12:15.
    ''' </summary>
    Private Function RoundToAutoAdjust(ByVal time As clTime) As clTime

        Dim mins As Integer

        mins = time.Minute Mod _comodFiles.SiteSettings.AutoAdjustMinutes

        If mins = 0 Then

            RoundToAutoAdjust = time

        Else

            If mins < (_comodFiles.SiteSettings.AutoAdjustMinutes \ 2) Then

                RoundToAutoAdjust = time - mins

            Else

                RoundToAutoAdjust = time + _comodFiles.SiteSettings.AutoAdjustMinutes - mins

            End If

        End If

    End Function

    ''' <summary>
    ''' Appends one row to the current daily table, with text in the start/count pair for day sDay
    ''' and in the three key columns; the ID column numbers it automatically. sDay must be the day
    ''' index the daily table was built with, or the column lookups fail.
    ''' </summary>
    Private Sub AddDailyRow(ByVal sDay As String, ByVal sName As String, ByVal sSpan As String, _
                            ByVal sStaffCode As String, ByVal sStaffLastName As String, ByVal sDeptAlias As String)

        Dim row2 As DataRow
        Dim sDayKey As String
        Dim sSpanKey As String

        row2 = Me.DataTableDaily.NewRow()
        sDayKey = "ShiftStart_" & sDay & "_"
        sSpanKey = "ShiftCount_" & sDay & "_"
        row2(sDayKey) = sName
        row2(sSpanKey) = sSpan
        row2(Me.StaffCode_Label) = sStaffCode
        row2(Me.LastName_Label) = sStaffLastName
        row2(Me.DeptAlias_Label) = sDeptAlias
        Me.DataTableDaily.Rows.Add(row2)

    End Sub

    ''' <summary>
    ''' Fills one pre-made row per leave pay column with that leave's hours, and wage where allowed,
    ''' for each in-range day of the week starting at DayIndex. A week total goes into the column
    ''' named by TotalWage, and then every row is added to the week table. Rows are taken by
    ''' position, so lstRows must hold a row for each leave column in pay-group column order, as
    ''' AddSiteWeeklyData builds it.
    ''' </summary>
    Private Sub AddLeaveRows(ByVal SiteCode As String, ByVal tsTimeSheet As Timesheet, ByVal lstDept As List(Of String), ByVal lstRows As List(Of DataRow), ByVal DayIndex As Integer, ByVal dDate1 As Date, ByVal dDate2 As Date, ByVal TotalWage As String)

        Dim dTSDate As Date
        Dim iIndex As Integer
        Dim iColCounter As Integer

        dTSDate = tsTimeSheet.StartDate
        iIndex = 0

        For iColIndex As Integer = 0 To tsTimeSheet.PayGroups.Columns.Count - 1

            If tsTimeSheet.PayGroups.Columns(iColIndex).IsLeave Then

                Dim row As DataRow = lstRows(iIndex)
                iIndex += 1

                Dim sColTitle As String
                Dim lTotalMinutes As Single
                Dim lTotalWage As Single
                Dim sDayKey As String
                Dim sSpanKey As String

                sColTitle = modAPIPayGroupv2_0.NameOrAlias(tsTimeSheet.PayGroups.Columns(iColIndex))
                lTotalMinutes = 0
                lTotalWage = 0

                For i As Integer = 0 To 6

                    ' iColCounter is the day's offset from the timesheet start, and i its column
                    ' within the week. Example: in the second week (DayIndex 7), i = 3 reads
                    ' timesheet day 10 into ShiftStart_3_.
                    iColCounter = i + DayIndex

                    Dim dCurrDate As Date = DateAdd(DateInterval.Day, iColCounter, dTSDate)

                    Dim sDay As String = CStr(i)
                    sDayKey = "ShiftStart_" & sDay & "_"
                    sSpanKey = "ShiftCount_" & sDay & "_"

                    ' Days outside the chosen range leave their cells empty and add nothing to the
                    ' totals.
                    If dCurrDate >= dDate1 And dCurrDate <= dDate2 Then

                        ' Only days with shifts get the leave label; its '*' suffix is what
                        ' SetReportGridStyle looks for to highlight the row.
                        If tsTimeSheet.Days(dCurrDate).Shifts.Count > 0 Then

                            row(sDayKey) = sColTitle & "*"

                            Dim lColMinutes As Single
                            Dim lColWage As Single
                            Dim siteCustomisedAward As CustomisedAward

                            lColMinutes = 0
                            lColWage = 0

                            siteCustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(tsTimeSheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

                            ' Fills lColMinutes and lColWage for this leave column on this day.
                            Me.GetSplitColumnDetail(SiteCode, tsTimeSheet, lstDept, iColCounter, iColIndex, lColMinutes, lColWage, siteCustomisedAward)

                            lTotalMinutes += lColMinutes

                            ' Minutes become hours with two decimals, and a nonzero wage is
                            ' appended in brackets. Users allowed to see financials get the $
                            ' amount; others get empty brackets. Example: 450 minutes with a wage
                            ' of 210.5 gives "7.50  ($210.50)".
                            If lColMinutes = 0 Then
                                row(sSpanKey) = ""
                            Else
                                ' The wage total only grows on days that had minutes.
                                lTotalWage += lColWage
                                If lColWage = 0 Then
                                    row(sSpanKey) = Format(lColMinutes / 60, "###0.00")
                                Else
                                    row(sSpanKey) = Format(lColMinutes / 60, "###0.00") & "  (" & If(_comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), "$" & Format(lColWage, "##0.00") & ")", ")")
                                End If
                            End If

                        End If
                    End If

                Next

                ' The week total uses the same format as the daily cells: blank for no minutes,
                ' hours alone for no wage, otherwise hours with the bracketed wage.
                If lTotalMinutes = 0 Then

                    row(TotalWage) = ""

                ElseIf lTotalWage = 0 Then

                    row(TotalWage) = Format(lTotalMinutes / 60, "###0.00")

                Else

                    row(TotalWage) = Format(lTotalMinutes / 60, "###0.00") & "  (" & If(_comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), "$" & Format(lTotalWage, "##0.00") & ")", ")")

                End If

            End If

        Next

        ' Every pre-made row is added, including rows for leave columns with no hours in this
        ' week.
        For k As Integer = 0 To lstRows.Count - 1
            Me.DataTableWeekTotals.Rows.Add(lstRows(k))
        Next

    End Sub

    ''' <summary>
    ''' For one day of the timesheet and one pay column, sums the minutes and wage of every split in
    ''' the selected departments. Shifts are skipped when their staff code is not in the timesheet's
    ''' own staff list or the staff member is excluded from budget. Both outputs are reset to 0
    ''' first, so callers get this day's figures, not a running sum.
    ''' </summary>
    Public Sub GetSplitColumnDetail(ByVal SiteCode As String, ByVal tsTimeSheet As Timesheet, _
                                    ByVal lstDepts As List(Of String), ByVal DayIndex As Integer, ByVal iCol As Integer, _
                                    ByRef outMinutes As Single, ByRef outWage As Single, _
                                    ByVal siteCustomisedAward As CustomisedAward)

        outMinutes = 0
        outWage = 0

        Dim dTSDate As Date
        Dim dCurrDate As Date
        Dim iShiftIndex As Integer

        dTSDate = tsTimeSheet.StartDate
        ' DayIndex is an offset from the timesheet start, so it reaches into the second week for
        ' values 7 to 13.
        dCurrDate = dTSDate.AddDays(DayIndex)

        For iShiftIndex = 0 To tsTimeSheet.Days(dCurrDate).Shifts.Count - 1

            'get the index number of the staff in the staff list
            Dim iStaffListIndex As Integer = modAPIStaffv2_0.IndexOf(tsTimeSheet.Staff, tsTimeSheet.Days(dCurrDate).Shifts(iShiftIndex).StaffCode, True)

            If iStaffListIndex <> -1 Then

                If RosterRules2.StaffRosterHelpers.IsExcludedFromBudget(SiteCode, tsTimeSheet.Staff(iStaffListIndex), False) = False Then

                    Dim iSplitIndex As Integer

                    For iSplitIndex = 0 To tsTimeSheet.Days(dCurrDate).Shifts(iShiftIndex).Splits.Count - 1

                        Dim Spt As Timesheet.Split = tsTimeSheet.Days(dCurrDate).Shifts(iShiftIndex).Splits(iSplitIndex)

                        If lstDepts.Count = 0 OrElse lstDepts.Contains(Spt.Department) Then

                            outMinutes += modAPISplit.GetColMinutes(tsTimeSheet.Days(dCurrDate).Shifts(iShiftIndex).Splits(iSplitIndex), iCol, 0)
                            outWage += modAPISplit.GetColumnWage(tsTimeSheet.Days(dCurrDate).Shifts(iShiftIndex).Splits(iSplitIndex), iCol, False, tsTimeSheet.PayGroups.Columns, siteCustomisedAward, False)

                        End If

                        Spt = Nothing

                    Next

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Sums the wage of every listed pay column over every shift of the given day. It uses the same
    ''' staff-list and department filters as GetSplitColumnDetail, with a different budget-exclusion
    ''' check. AddSiteWeeklyData passes the non-leave columns only.
    ''' </summary>
    Public Function GetColumnWage(ByVal SiteCode As String, ByVal tsTimeSheet As Timesheet, _
                                  ByVal Day As Timesheet.Day, ByVal ColIndex As List(Of Integer), _
                                  ByVal lstDept As List(Of String), ByVal siteCustomisedAward As CustomisedAward) As Single

        Dim lngWage As Single
        Dim iIndex As Integer

        lngWage = 0.0

        For iIndex = 0 To Day.Shifts.Count - 1

            'get the index number of the staff in the staff list
            Dim iStaffListIndex As Integer = modAPIStaffv2_0.IndexOf(tsTimeSheet.Staff, Day.Shifts(iIndex).StaffCode, True)

            If iStaffListIndex <> -1 Then

                If modAPIStaffListItem.ExcludeFromBudget(tsTimeSheet.Staff(iStaffListIndex), SiteCode, False, False) = False Then

                    Dim iSplitIndex As Integer

                    For iSplitIndex = 0 To Day.Shifts(iIndex).Splits.Count - 1

                        For ciIndex = 0 To ColIndex.Count - 1

                            If lstDept.Count = 0 OrElse lstDept.Contains(Day.Shifts(iIndex).Splits(iSplitIndex).Department) Then

                                Dim lngCol As Single = modAPISplit.GetColumnWage(Day.Shifts(iIndex).Splits(iSplitIndex), ColIndex(ciIndex), False, tsTimeSheet.PayGroups.Columns, siteCustomisedAward, False)

                                lngWage += lngCol

                            End If
                        Next

                    Next

                End If

            End If

            ' The running total is rounded to two decimals after each shift, so rounding happens
            ' per shift rather than once at the end.
            lngWage = CSng(Format(lngWage, "###0.00"))

        Next

        Return lngWage

    End Function

    ''' <summary>
    ''' Adds one block of rows per roster week to DataTable: one block, or two when fortnightly.
    ''' Each block starts in a fresh week table. Every in-range day gets its own daily table of
    ''' staff names and shift spans, merged in on the ID column. Then three summary rows (rostered
    ''' staff, rostered hours, wage) and the leave rows are added, and the block is merged into the
    ''' result.
    ''' </summary>
    Private Sub AddSiteWeeklyData(ByVal sSiteFullName As String, ByVal sCurrentUser As String, _
                            ByVal siteStaffList As StaffList, ByVal Timesheet As Timesheet, _
                            ByVal RosterClass As clMgmtRoster, ByVal dDate1 As Date, ByVal dDate2 As Date, _
                            ByVal lstDepts As List(Of String), ByVal SiteCustomisedAward As CustomisedAward)

        ' Site files are looked up with clones of the shared settings and access rather than the
        ' shared objects themselves.
        Dim _garviDex As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        Dim clsAccess = _comodMain.Clone(Of clAccess)(_comodFiles.Access)
        Dim clsComFiles As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, sSiteFullName, _garviDex, clsAccess)

        Dim PayGroup As PayGroup

        Dim dTSDate As Date
        Dim dDate3 As Date
        Dim lngWage As Single
        Dim DeptAlias As String
        Dim RosterTotals As Integer
        Dim RosterTotalsHours As Integer

        dTSDate = Timesheet.StartDate

        PayGroup = Timesheet.PayGroups

        ' rCount is the week's first day as an offset from the timesheet start: 0, and also 7 for
        ' fortnightly rosters.
        For rCount = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Step 7

            RosterTotals = 0
            RosterTotalsHours = 0
            lngWage = 0
            DeptAlias = StringTable.StringTable.GetMessageText(181262)

            dDate3 = DateAdd(DateInterval.Day, rCount, dTSDate)

            Dim d2 As Date = DateAdd(DateInterval.Day, 6, dDate3)

            ' Week title from the week's first to seventh day in short date format; it fills the
            ' dept alias key column and becomes a group heading.
            Dim sTitle As String = Format(dDate3, "Short Date") & " - " & Format(d2, "Short Date")

            ' A new week table per week, so each block's columns are captioned with that week's
            ' weekdays.
            MakeDataTablePerWeek(dDate3)

            'Declare rows

            Dim TotalRosteredWeekRow As DataRow = Me.DataTableWeekTotals.NewRow()
            ' Three summary rows, filled day by day and only added to the week table at the end.
            Dim TotalRosteredWeekRow1 As DataRow = Me.DataTableWeekTotals.NewRow()
            Dim TotalRosteredWeekRow2 As DataRow = Me.DataTableWeekTotals.NewRow()
            Dim lstDataRowsWage As New List(Of DataRow)
            Dim lstColNumbers As New List(Of Integer)
            Dim iColIndex As Integer

            ' Each leave column gets a pre-made row with its key columns set, for AddLeaveRows.
            ' Every other column index goes into lstColNumbers for the daily wage sum.
            For iColIndex = 0 To PayGroup.Columns.Count - 1
                If PayGroup.Columns(iColIndex).IsLeave Then
                    Dim oRowWage As DataRow = Me.DataTableWeekTotals.NewRow()
                    oRowWage(Me.StaffCode_Label) = sSiteFullName
                    oRowWage(Me.LastName_Label) = sCurrentUser
                    oRowWage(Me.DeptAlias_Label) = sTitle
                    lstDataRowsWage.Add(oRowWage)
                Else
                    lstColNumbers.Add(iColIndex)
                End If
            Next

            'Calculate daily totals of all staff
            For iDayCounter = 0 To 6

                Dim iColCount As Integer
                Dim dCurrDate As Date

                ' iColCount indexes the roster and timesheet days from the timesheet start;
                ' iDayCounter is the column within this week.
                iColCount = iDayCounter + rCount
                dCurrDate = DateAdd(DateInterval.Day, iColCount, dTSDate)

                ' Days outside the chosen range get no daily table, so their column pair stays
                ' empty in this block.
                If dCurrDate >= dDate1 And dCurrDate <= dDate2 Then

                    Dim sDay As String = CStr(iDayCounter)
                    Dim sDayKey As String = "ShiftStart_" & sDay & "_"
                    Dim sSpanKey As String = "ShiftCount_" & sDay & "_"
                    Dim sKeyCols() As String

                    MakeDataTablePerDay(iDayCounter, dCurrDate)

                    ' The first daily row is a header carrying the day's date in the format taken
                    ' from the message table.
                    AddDailyRow(sDay, StringTable.StringTable.GetMessageText(569998), Format(dCurrDate, StringTable.StringTable.GetMessageText(246070)), sSiteFullName, sCurrentUser, sTitle)

                    If RosterClass.Days(iColCount).Count > 0 Then

                        Dim iRosteredStaff As Integer
                        Dim iRosteredMinutes As Integer
                        Dim lngDayWage As Single

                        For iStaffShiftIndex As Integer = 0 To RosterClass.Days(iColCount).Count - 1

                            Dim sCode1 As String = RosterClass.Days(iColCount)(iStaffShiftIndex).StaffCode
                            Dim StaffItem1 As New StaffListItem
                            Dim StaffListIndex1 As Integer = modAPIStaffv2_0.IndexOf(siteStaffList, sCode1, True)

                            ' Fallback display name for a staff code not found in the site staff
                            ' list.
                            Dim sStaffLastName As String = "ZZZ" & sCode1

                            ' Known staff get a full name built for this site, with the name order
                            ' following the location option for showing the surname last.
                            If StaffListIndex1 <> -1 Then
                                StaffItem1 = siteStaffList.Items(StaffListIndex1)

                                'retrieve the full name of the employee
                                sStaffLastName = modAPIStaffListItem.FullName(sSiteFullName, StaffItem1, Not _comodFiles.LocOpts.ShowSurnameLast, True, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)

                            End If

                            '** Check if Restrict Departments is Turned On
                            '** If it is then make sure the Employee is in the Allowed Departments

                            If clsComFiles.RestrictDepartments = False OrElse _
                                clsComFiles.AllDepartmentsAccessible = True OrElse _
                                clsComFiles.EmployeeInAllowedDepts(StaffItem1) = True Then

                                ' Reached only when department restriction is off, all departments
                                ' are accessible, or the employee is in an allowed department.
                                Dim sShiftSpan As String = ""

                                Dim longPrintedSplits As clMgmtRoster.clSplits = New clMgmtRoster.clSplits

                                ' The shown span runs from the start of the first printed split to
                                ' the end of the last, so breaks inside the shift do not appear.
                                longPrintedSplits = RosterClass.Days(iColCount)(iStaffShiftIndex).LongPrintedSplits

                                If longPrintedSplits.Count > 0 Then

                                    sShiftSpan = longPrintedSplits(0).Span.StartTime.ToString() & StringTable.StringTable.GetMessageText(25248) & longPrintedSplits(longPrintedSplits.Count - 1).Span.EndTime.ToString()

                                    ' The shift's total wage is appended only when show-shift-cost
                                    ' is ticked and the user may see financials. It is omitted
                                    ' when no shift is found for the staff code in the timesheet,
                                    ' when the staff member is excluded from budget, or when the
                                    ' total is zero.
                                    If Me.chkShowShiftCost.Checked = True AndAlso _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then

                                        Dim lngWage1 As Single

                                        lngWage1 = 0

                                        Dim shiftIndex As Integer = modAPIDay.IndexOfShift(Timesheet.Days(dCurrDate), sCode1)

                                        If shiftIndex <> -1 AndAlso modAPIStaffListItem.ExcludeFromBudget(StaffItem1, sSiteFullName, False, False) = False Then

                                            lngWage1 = modAPIShift.TotalWage(Timesheet.Days(dCurrDate).Shifts(shiftIndex), lstDepts, Timesheet.PayGroups.Columns, SiteCustomisedAward, True)
                                        End If

                                        sShiftSpan &= If(lngWage1 = 0, "", "  (Total $" & Format(lngWage1, "#,##0.00") & ")")
                                    End If
                                End If

                                AddDailyRow(sDay, sStaffLastName, sShiftSpan, sSiteFullName, sCurrentUser, sTitle)

                            Else

                                ' Staff outside the allowed departments get no daily row.
                                Continue For

                            End If
                        Next

                        ' Summary cells for this day; the key columns are rewritten each day with
                        ' the same site and week values.
                        TotalRosteredWeekRow(Me.StaffCode_Label) = sSiteFullName
                        TotalRosteredWeekRow(Me.LastName_Label) = sCurrentUser
                        TotalRosteredWeekRow(Me.DeptAlias_Label) = sTitle
                        TotalRosteredWeekRow(sDayKey) = StringTable.StringTable.GetMessageText(570014)
                        ' The day's staff count comes from the roster object and is added to the
                        ' week total; zero shows blank.
                        iRosteredStaff = RosterClass.DailyRosteredStaff(iColCount)
                        TotalRosteredWeekRow(sSpanKey) = If(iRosteredStaff = 0, "", CStr(iRosteredStaff))
                        RosterTotals += iRosteredStaff

                        TotalRosteredWeekRow1(Me.StaffCode_Label) = sSiteFullName
                        TotalRosteredWeekRow1(Me.LastName_Label) = sCurrentUser
                        TotalRosteredWeekRow1(Me.DeptAlias_Label) = sTitle
                        TotalRosteredWeekRow1(sDayKey) = StringTable.StringTable.GetMessageText(570042)
                        ' Rostered minutes are summed across the week and shown as hours. Example:
                        ' three days of 450 minutes total 1350, shown as 22.50.
                        iRosteredMinutes = RosterClass.DayRosteredMinutes(iColCount)
                        TotalRosteredWeekRow1(sSpanKey) = If(iRosteredMinutes = 0, "", Format(iRosteredMinutes / 60, "###0.00"))
                        RosterTotalsHours += iRosteredMinutes

                        TotalRosteredWeekRow2(Me.StaffCode_Label) = sSiteFullName
                        TotalRosteredWeekRow2(Me.LastName_Label) = sCurrentUser
                        TotalRosteredWeekRow2(Me.DeptAlias_Label) = sTitle
                        TotalRosteredWeekRow2(sDayKey) = StringTable.StringTable.GetMessageText(570070)
                        ' The daily wage covers only the non-leave pay columns, since leave has
                        ' its own rows. Users without financial permission see a message text
                        ' instead of the amount.
                        lngDayWage = GetColumnWage(sSiteFullName, Timesheet, Timesheet.Days(dCurrDate), lstColNumbers, lstDepts, SiteCustomisedAward)
                        TotalRosteredWeekRow2(sSpanKey) = If(lngDayWage = 0, "", If(_comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), Format(lngDayWage, "#,##0.00"), StringTable.StringTable.GetMessageText(248094)))
                        lngWage += lngDayWage

                    End If

                    ' The merge key is the ID column alone, and every daily table restarts it at
                    ' 1.
                    sKeyCols = New String(0) {}
                    sKeyCols(0) = Me.ID_Label

                    CompilerShims.RosterHelpers.MergeTableData(Me.DataTableWeekTotals, Me.DataTableDaily, sKeyCols, sKeyCols)

                    ' The daily table is disposed once merged; the next in-range day builds a new
                    ' one.
                    Me.DataTableDaily.Dispose()

                End If

            Next

            ' Summary and leave rows are added only when the week table already holds more than
            ' one row.
            If Me.DataTableWeekTotals.Rows.Count > 1 Then

                ' DeptAlias here holds the totals column name set at the top of the week, not a
                ' department alias, so the week totals land in that column.
                TotalRosteredWeekRow.Item(DeptAlias) = If(RosterTotals = 0, "", CStr(RosterTotals))
                TotalRosteredWeekRow1.Item(DeptAlias) = If(RosterTotalsHours = 0, "", Format(RosterTotalsHours / 60, "###0.00"))
                TotalRosteredWeekRow2.Item(DeptAlias) = If(lngWage = 0, "", If(_comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), Format(lngWage, "#,##0.00"), StringTable.StringTable.GetMessageText(248094)))

                Me.DataTableWeekTotals.Rows.Add(TotalRosteredWeekRow)

                Me.DataTableWeekTotals.Rows.Add(TotalRosteredWeekRow1)

                Me.DataTableWeekTotals.Rows.Add(TotalRosteredWeekRow2)

                ' rCount tells AddLeaveRows which week of the timesheet to read, and DeptAlias
                ' again names the totals column.
                AddLeaveRows(sSiteFullName, Timesheet, lstDepts, lstDataRowsWage, rCount, dDate1, dDate2, DeptAlias)
            End If

            frmRGPaidHours.RemoveEmptyCols(DataTableWeekTotals)

            ' MissingSchemaAction.Add lets the result table gain any column this block has that
            ' earlier blocks lacked.
            Me.DataTable.Merge(Me.DataTableWeekTotals, False, System.Data.MissingSchemaAction.Add)

        Next

    End Sub

End Class
End Namespace
