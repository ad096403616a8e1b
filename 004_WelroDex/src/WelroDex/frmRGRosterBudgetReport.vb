' Builds a roster wage budget report as a three-step wizard on the base report form: sites, then a
' date range or roster period, then optional departments. GetData goes through each selected
' site's rosters that overlap the range and builds a timesheet for each one. It hands each
' timesheet to MakeTempDTStaffBudgetAllRows, which fills a scratch table per roster week with a
' date row, costed staff rows and an optional spread row, then merges it into the accumulated
' m_fullDT. AddFortnightTotals then adds a combined column, GetData sets grouping, paging and
' totals on the grid, and SetReportGridStyle bolds marker rows once the grid is ready. The shared
' settings, access and staff list in _comodFiles are replaced while sites are read, and are put
' back from snapshots on success and on failure.
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0

Namespace WelroDex
''' <summary>
''' The step indices 0, 1 and 2 added in LoadSteps are the TabIndex cases handled by ValidTabInfo,
''' so adding or reordering a step means changing both together.
''' </summary>
Public Class frmRGRosterBudgetReport
    Inherits WelroDex.frmRGBaseReport

    ''' <summary>
    ''' The report identity and title are looked up by message number when the form is constructed,
    ''' and the Load handler copies them into the base report.
    ''' </summary>
    Private m_reportID As String = StringTable.StringTable.GetMessageText(577184)
    Private m_reportGroup As String = StringTable.StringTable.GetMessageText(577196)
    Private m_util As New Utils

    ''' <summary>
    ''' The collector forms are created in LoadSteps, so they are Nothing until then; the handlers,
    ''' ValidTabInfo and GetData all assume LoadSteps has already run.
    ''' </summary>
    Private m_frmsitesel As frmRGSiteListSelection
    Private m_FRMDATEPERIODSEL As frmRGDateRangeOrPeriodSelection
    Private m_FRMDEPTSELECTION As frmRGDeptSelection

    ''' <summary>
    ''' Accumulates every merged week across all sites. MakeDataTable resets it at the start of
    ''' GetData, and it is replaced by its sorted copy before being returned.
    ''' </summary>
    Private m_fullDT As New DataTable
    ''' <summary>
    ''' Scratch table for one roster week. MakeTempDataTablePerWk rebuilds it on every call, so its
    ''' columns only ever match the week currently being written.
    ''' </summary>
    Private m_tempDT As New DataTable

    ''' <summary>
    ''' Names of the day, week and total columns created so far, kept without duplicates. GetData
    ''' marks each one as a totalled money column, and SetReportGridStyle right-aligns those present
    ''' in the grid.
    ''' </summary>
    Private m_lstColumnsAdded As New List(Of String)

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Form Handling Events"

    Private Sub frmRGRosterBudgetReport_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Loading is raised while the form is set up and lowered at the end, bracketing the
        ' identity, title and skinning steps.
        Loading = True
        ReportID = Me.m_reportID
        ReportTitle = Me.m_reportGroup
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        DoNotDatabind = True
        Loading = False
    End Sub

#End Region

#Region "Steps"

    ''' <summary>
    ''' Creates the three collector forms, adds them as steps 0, 1 and 2, and wires the events that
    ''' keep the steps consistent with each other.
    ''' </summary>
    Public Overrides Sub LoadSteps()
        Dim lngSheet As Integer

        m_frmsitesel = New frmRGSiteListSelection
        m_FRMDEPTSELECTION = New frmRGDeptSelection
        m_FRMDATEPERIODSEL = New frmRGDateRangeOrPeriodSelection

        lngSheet = -1

        lngSheet = AddStep(StringTable.StringTable.GetMessageText(548636), StringTable.StringTable.GetMessageText(548664), 0, Nothing)
        AddCollectorToStep(lngSheet, m_frmsitesel, DockStyle.Fill)
        ' Makes the period selector take its periods from rosters; this is set before the period
        ' step is added.
        m_FRMDATEPERIODSEL(True) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster

        lngSheet = AddStep(StringTable.StringTable.GetMessageText(548742), StringTable.StringTable.GetMessageText(553418), 1, Nothing)
        AddCollectorToStep(lngSheet, m_FRMDATEPERIODSEL, DockStyle.Fill)

        lngSheet = AddStep("Departments", "Select any depts you wish the report to be ran for.", 2, Nothing)
        AddCollectorToStep(lngSheet, m_FRMDEPTSELECTION, DockStyle.Fill)

        ' SetReportGridStyle runs each time the base report raises ReportReady.
        AddHandler Me.ReportReady, AddressOf SetReportGridStyle

        ' A site change reconfigures the date step and clears the department checkbox. Toggling
        ' that checkbox reloads departments for the currently selected sites.
        AddHandler m_frmsitesel.GridSelectionChanged, AddressOf SiteGridChanged
        AddHandler m_FRMDEPTSELECTION.ucchkSelDept.CheckedChanged, AddressOf LoadDepts
    End Sub

    ''' <summary>
    ''' Checks only the step given by TabIndex and gathers one message per problem, showing them
    ''' together in a single warning box. The result is True exactly when no message was gathered,
    ''' because the count check after the Select overrides the flags set inside it.
    ''' </summary>
    Public Overrides Function ValidTabInfo(TabIndex As Integer) As Boolean
        Dim bValid As Boolean
        Dim lstMandatory As List(Of String)
        Dim strMandatoryFields As String

        bValid = True

        lstMandatory = New List(Of String)

        Select Case TabIndex
            Case 0
                ' m_frmsitesel(False) is used as the number of selected sites; a count of zero
                ' blocks the step.
                If m_frmsitesel(False) = 0 Then
                    lstMandatory.Add(StringTable.StringTable.GetMessageText(549002))
                    bValid = False
                End If
            Case 1
                ' Equal start and end dates pass, so a one-day range is allowed; only a start
                ' after the end fails.
                bValid = DateTime.Compare(m_FRMDATEPERIODSEL.dtpStart.Value, m_FRMDATEPERIODSEL.dtpEnd.Value) <= 0
                If Not bValid Then
                    lstMandatory.Add(StringTable.StringTable.GetMessageText(549072))
                    bValid = False
                End If
            Case 2
                ' Departments are required only when the department checkbox is ticked; with it
                ' unticked, this step always passes.
                If m_FRMDEPTSELECTION.ucchkSelDept(False) Then
                    If m_FRMDEPTSELECTION.SelectedDept.Count = 0 Then
                        lstMandatory.Add(StringTable.StringTable.GetMessageText(557290))
                        bValid = False
                    End If
                End If
        End Select

        'check for mandatory fields
        bValid = lstMandatory.Count = 0

        ' Each message goes on its own line. An empty list leaves the string empty, and then no
        ' box is shown.
        strMandatoryFields = ""

        For Each lstitem As String In lstMandatory
            strMandatoryFields &= lstitem & vbCrLf
        Next

        If strMandatoryFields <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, strMandatoryFields, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return bValid
    End Function

#End Region

#Region "Selection Changed Routines"

    ''' <summary>
    ''' With more than one site selected, only a plain date range is offered; the period selector is
    ''' given a site list only in the single-site branch. With zero or one site, the selected sites
    ''' are passed in and periods are shown again. In both cases LoadDepts is then called with this
    ''' sender, which unticks the department checkbox.
    ''' </summary>
    Public Sub SiteGridChanged(sender As Object, e As EventArgs)
        If m_frmsitesel(False) > 1 Then
            Me.m_FRMDATEPERIODSEL.ShowPeriodSel = False
            Me.m_FRMDATEPERIODSEL.ShowDateSel = True
        Else
            Me.m_FRMDATEPERIODSEL.SiteList = Me.m_frmsitesel.SelectedSitesGarviDexList
            Me.m_FRMDATEPERIODSEL.ShowPeriodSel = True
        End If

        LoadDepts(sender, e)
    End Sub

    ''' <summary>
    ''' Handles the department checkbox and, through SiteGridChanged, site changes. A site change
    ''' unticks the checkbox and stops, so departments load only when the user ticks it again for
    ''' the new sites. A checkbox change records its state in UpdateNeeded and, when ticked, hands
    ''' the selected sites to the department selector.
    ''' </summary>
    Public Sub LoadDepts(ByVal Sender As Object, ByVal e As System.EventArgs)
        If Sender Is Me.m_FRMDEPTSELECTION.ucchkSelDept Then
            m_FRMDEPTSELECTION.UpdateNeeded = m_FRMDEPTSELECTION.ucchkSelDept(False)
        Else
            m_FRMDEPTSELECTION.ucchkSelDept(False) = False
            Exit Sub
        End If

        If Not m_FRMDEPTSELECTION.UpdateNeeded Then Exit Sub

        m_FRMDEPTSELECTION.SiteList = m_frmsitesel.SelectedSitesGarviDexList
    End Sub

    ''' <summary>
    ''' Adds a bold, non-wrapping, light grey style. It applies the style to data rows whose UserID
    ''' holds either the value AddTotalsRow writes (compared upper-cased) or the marker of the date
    ''' rows written by MakeTempDTStaffBudgetAllRows. Group node rows are skipped. It then
    ''' right-aligns the recorded money columns that the grid contains and autosizes all columns.
    ''' </summary>
    Public Sub SetReportGridStyle()
        Dim lngRow As Integer
        Dim intStartCol As Integer
        Dim intEndCol As Integer

        Dim cellstyle As C1.Win.C1FlexGrid.CellStyle

        cellstyle = ReportGrid.Styles.Add(StringTable.StringTable.GetMessageText(181262))
        cellstyle.BackColor = Color.WhiteSmoke
        cellstyle.WordWrap = False
        cellstyle.Font = New Font(Me.Font.FontFamily, 8, FontStyle.Bold)

        ' Despite their names, these hold row indices: the loop starts after the fixed and frozen
        ' rows and runs to the last row.
        intStartCol = ReportGrid.Rows.Fixed + ReportGrid.Rows.Frozen
        intEndCol = ReportGrid.Rows.Count - 1

        For lngRow = intStartCol To intEndCol
            If ReportGrid.Rows(lngRow).IsNode Then
                Continue For
            End If

            ' Rows whose UserID is DBNull or Nothing keep their default style.
            If Not (IsDBNull(ReportGrid.Rows(lngRow)("UserID"))) Then
                If ReportGrid.Rows(lngRow)("UserID") IsNot Nothing Then
                    If ReportGrid.Rows(lngRow)("UserID").ToString.ToUpper = StringTable.StringTable.GetMessageText(217838) Then
                        ReportGrid.Rows(lngRow).Style = ReportGrid.Styles(StringTable.StringTable.GetMessageText(181262))
                    End If

                    If ReportGrid.Rows(lngRow)("UserID").ToString = StringTable.StringTable.GetMessageText(577290) Then
                        ReportGrid.Rows(lngRow).Style = ReportGrid.Styles(StringTable.StringTable.GetMessageText(181262))
                    End If
                End If
            End If
        Next

        ' Names recorded in m_lstColumnsAdded that are not columns of this grid are skipped.
        For I As Integer = 0 To m_lstColumnsAdded.Count - 1
            If ReportGrid.Cols.Contains(m_lstColumnsAdded(I)) Then
                ReportGrid.Cols(m_lstColumnsAdded(I)).Style.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            End If
        Next

        ReportGrid.AutoSizeCols()
    End Sub

#End Region

#Region "Making The Tables"

    ''' <summary>
    ''' Starts each GetData run with an empty, column-less table that the per-week merges then fill.
    ''' </summary>
    Public Sub MakeDataTable()
        m_fullDT = New DataTable
    End Sub

    ''' <summary>
    ''' Replaces m_tempDT with an empty table for one roster week. It holds UserID, pay group, an
    ''' optional department column, seven day columns, a week total column, then the week, site and
    ''' staff name columns. Day columns are numbered 0 to 6 for the first week and 7 to 13 for the
    ''' second week of a fortnightly roster, so the two weeks' cells stay in distinct columns after
    ''' merging.
    ''' </summary>
    Public Sub MakeTempDataTablePerWk(ByVal datStartDate As Date, ByVal intWk As Integer)
        Dim intOffset As Integer
        Dim dt As DataTable
        Dim colID As DataColumn
        Dim colPayGroup As DataColumn
        Dim colDept As DataColumn
        Dim colDay As DataColumn
        Dim colWeek As DataColumn
        Dim colWc As DataColumn
        Dim colSite As DataColumn
        Dim colStaffName As DataColumn

        ' Example: a fortnightly roster with intWk = 2 gives offset 7 and day columns 7 to 13. A
        ' weekly roster, or week 1, gives columns 0 to 6.
        intOffset = If(intWk > 1 AndAlso _comodFiles.GarviDex.FortnightlyRoster, 7, 0)

        m_tempDT = New DataTable
        dt = m_tempDT

        colID = New DataColumn
        colID.ColumnName = "UserID"
        colID.DataType = GetType(String)
        colID.Caption = StringTable.StringTable.GetMessageText(319434)
        dt.Columns.Add(colID)

        colPayGroup = New DataColumn
        colPayGroup.ColumnName = StringTable.StringTable.GetMessageText(26730)
        colPayGroup.DataType = GetType(String)
        colPayGroup.Caption = StringTable.StringTable.GetMessageText(319360)
        colPayGroup.DefaultValue = ""
        dt.Columns.Add(colPayGroup)

        ' The department column exists only when grouping by department, and only that mode writes
        ' department values into rows.
        If chkGroupByDept.Checked Then
            colDept = New DataColumn
            colDept.ColumnName = StringTable.StringTable.GetMessageText(514438)
            colDept.DataType = GetType(String)
            colDept.Caption = StringTable.StringTable.GetMessageText(44968)
            colDept.DefaultValue = ""
            dt.Columns.Add(colDept)
        End If

        For intDay As Integer = intOffset To intOffset + 6
            colDay = New DataColumn
            colDay.ColumnName = StringTable.StringTable.GetMessageText(572680) & intDay & StringTable.StringTable.GetMessageText(16844)
            colDay.DataType = GetType(String)
            ' The caption subtracts the offset so it shows the date within this week. For example,
            ' column 9 of week 2 is captioned with datStartDate plus 2 days.
            colDay.Caption = Format(datStartDate.AddDays(intDay - intOffset), StringTable.StringTable.GetMessageText(219136))
            dt.Columns.Add(colDay)

            ' Each column name is recorded only once, so repeated weeks or sites do not duplicate
            ' the totalled columns that GetData defines.
            If Not m_lstColumnsAdded.Contains(colDay.ColumnName) Then
                m_lstColumnsAdded.Add(colDay.ColumnName)
            End If
        Next

        colWeek = New DataColumn
        ' The week number is part of the name, so the week 1 and week 2 totals are separate
        ' columns.
        colWeek.ColumnName = StringTable.StringTable.GetMessageText(572694) & intWk
        colWeek.DataType = GetType(String)
        colWeek.Caption = StringTable.StringTable.GetMessageText(246926) & intWk & StringTable.StringTable.GetMessageText(257816)
        dt.Columns.Add(colWeek)

        If Not m_lstColumnsAdded.Contains(colWeek.ColumnName) Then
            m_lstColumnsAdded.Add(colWeek.ColumnName)
        End If

        colWc = New DataColumn
        colWc.ColumnName = StringTable.StringTable.GetMessageText(494546)
        colWc.DataType = GetType(String)
        dt.Columns.Add(colWc)

        colSite = New DataColumn
        colSite.ColumnName = StringTable.StringTable.GetMessageText(319492)
        colSite.DataType = GetType(String)
        dt.Columns.Add(colSite)

        colStaffName = New DataColumn
        colStaffName.ColumnName = StringTable.StringTable.GetMessageText(569798)
        colStaffName.DataType = GetType(String)
        dt.Columns.Add(colStaffName)

        dt = Nothing
    End Sub

    ''' <summary>
    ''' Appends one totals row built from per-day amounts in decTotals, indexed 0 to 6, or 0 to 13
    ''' for a fortnightly roster, so the array must have at least that many slots. Day and week
    ''' cells are written only for columns the table has, and zero amounts appear as empty text.
    ''' </summary>
    Private Sub AddTotalsRow(ByVal dt As DataTable, ByVal strSite As String, ByVal strWc As String, ByVal decTotals As Single())
        Dim sngWk1Total As Single
        Dim sngWk2Total As Single
        Dim sngTotal As Single
        Dim strWk1Total As String
        Dim strWk2Total As String
        Dim strWk1Col As String
        Dim strWk2Col As String
        Dim trowTotals As DataRow
        Dim intMaxDay As Integer
        Dim strDayCol As String
        Dim sngDayTotal As Single
        Dim strDayTotal As String

        sngWk1Total = 0
        sngWk2Total = 0
        sngTotal = 0
        strWk1Total = ""
        strWk2Total = ""
        strWk1Col = StringTable.StringTable.GetMessageText(572880)
        strWk2Col = StringTable.StringTable.GetMessageText(572902)

        trowTotals = dt.NewRow
        trowTotals("UserID") = StringTable.StringTable.GetMessageText(217838)
        trowTotals(StringTable.StringTable.GetMessageText(319492)) = strSite
        trowTotals(StringTable.StringTable.GetMessageText(494546)) = strWc
        trowTotals(StringTable.StringTable.GetMessageText(569798)) = StringTable.StringTable.GetMessageText(572924)

        intMaxDay = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

        For intDay As Integer = 0 To intMaxDay
            strDayCol = StringTable.StringTable.GetMessageText(572680) & intDay & StringTable.StringTable.GetMessageText(16844)
            sngDayTotal = 0
            strDayTotal = ""

            sngDayTotal = decTotals(intDay)
            strDayTotal = LoadTextFromHours(sngDayTotal, True)

            ' Index 7 is the first day of the second week of a fortnight; for weekly rosters the
            ' second-week total stays zero.
            If intDay < 7 Then
                sngWk1Total += sngDayTotal
            Else
                sngWk2Total += sngDayTotal
            End If

            If dt.Columns.Contains(strDayCol) Then
                trowTotals(strDayCol) = strDayTotal
            End If
        Next

        sngTotal = sngWk1Total + sngWk2Total
        strWk1Total = LoadTextFromHours(sngWk1Total, True)
        strWk2Total = LoadTextFromHours(sngWk2Total, True)
        LoadTextFromHours(sngTotal, True)

        If dt.Columns.Contains(strWk1Col) Then
            trowTotals(strWk1Col) = strWk1Total
        End If

        If dt.Columns.Contains(strWk2Col) Then
            trowTotals(strWk2Col) = strWk2Total
        End If

        dt.Rows.Add(trowTotals)
    End Sub

    ''' <summary>
    ''' When the second-week column exists, adds a total column. For every row except the date rows,
    ''' it re-reads both week amounts, adds them and writes all three back as formatted text. A '%'
    ''' in either week marks the total as hidden too. When only the first-week column exists, that
    ''' column gets the total caption instead, so a single week still shows one total.
    ''' </summary>
    Private Sub AddFortnightTotals(ByVal dt As DataTable)
        Dim strWk1Col As String
        Dim strWk2Col As String
        Dim colTotal As DataColumn
        Dim strWk1 As String
        Dim strWk2 As String
        Dim sngWk1 As Single
        Dim sngWk2 As Single
        Dim sngTotal As Single

        strWk1Col = StringTable.StringTable.GetMessageText(572880)
        strWk2Col = StringTable.StringTable.GetMessageText(572902)

        If dt.Columns.Contains(strWk2Col) Then
            colTotal = New DataColumn
            colTotal.ColumnName = StringTable.StringTable.GetMessageText(181262)
            colTotal.DataType = GetType(String)
            colTotal.Caption = StringTable.StringTable.GetMessageText(181262)
            dt.Columns.Add(colTotal)

            ' Recording the name means GetData totals this column and SetReportGridStyle
            ' right-aligns it.
            If Not m_lstColumnsAdded.Contains(colTotal.ColumnName) Then
                m_lstColumnsAdded.Add(colTotal.ColumnName)
            End If

            For Each trow As DataRow In dt.Rows
                If trow("UserID").ToString = StringTable.StringTable.GetMessageText(577290) Then
                    Continue For
                End If

                strWk1 = trow(strWk1Col).ToString
                strWk2 = trow(strWk2Col).ToString

                If strWk1 = "%" OrElse strWk2 = "%" Then
                    trow(colTotal.ColumnName) = "%"
                Else
                    ' Empty cells count as zero. Example: '80.00' and '120.50' give 200.5, written
                    ' back as '80.00', '120.50' and '200.50'.
                    sngWk1 = CSng(If(strWk1 <> "", CDbl(strWk1), 0))
                    sngWk2 = CSng(If(strWk2 <> "", CDbl(strWk2), 0))
                    sngTotal = sngWk1 + sngWk2

                    trow(strWk1Col) = LoadTextFromHours(sngWk1, True)
                    trow(strWk2Col) = LoadTextFromHours(sngWk2, True)
                    trow(colTotal.ColumnName) = LoadTextFromHours(sngTotal, True)
                End If
            Next
        ElseIf dt.Columns.Contains(strWk1Col) Then
            dt.Columns(strWk1Col).Caption = StringTable.StringTable.GetMessageText(181262)
        End If
    End Sub

#End Region

#Region "Getting The Data"

    ''' <summary>
    ''' Snapshots the shared settings, access and staff list. For each selected site it then loads
    ''' the site's files, rosters and staff, swaps in that site's staff list, and builds rows for
    ''' every roster that overlaps the chosen dates. After all sites it adds fortnight totals,
    ''' sorts, configures the grid columns and title, and restores the shared state. On any
    ''' exception the same restore and unlock happen before the exception is rethrown.
    ''' </summary>
    Public Overrides Function GetData() As DataTable
        Dim strUserName As String
        Dim tmpClock As clGarviDexSettings
        Dim tmpAccess As clAccess
        Dim tmpStaff As ObsaTo.Core.StaffList
        Dim datSelected As Date
        Dim datStartDate As Date
        Dim datEndDate As Date
        Dim lstDepts As List(Of String)
        Dim blnAdjustDummySites As Boolean
        Dim strSiteKey As String
        Dim objSiteFiles As clsSiteFiles
        Dim lstRosters As List(Of ObsaTo.Core.Roster)
        Dim objStaffs As ObsaTo.Core.StaffList
        Dim objPayGroups As ObsaTo.Core.PayGroups
        Dim strSiteName As String
        Dim objDepts As ObsaTo.Core.Departments
        Dim intWeek As Integer
        Dim objRoster As ObsaTo.Core.Roster
        Dim datRosterStart As Date
        Dim datRosterEnd As Date
        Dim objTimesheet As ObsaTo.Core.Timesheet
        Dim objSavedTimesheet As ObsaTo.Core.Timesheet
        Dim objPayGroup As ObsaTo.Core.PayGroup
        Dim strDept As String
        Dim dv As DataView

        strUserName = Cloud.Session.modSession.Username
        ' Clones are kept so the shared settings and access can be restored from them afterwards;
        ' the staff list is kept by reference.
        tmpClock = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        tmpAccess = _comodMain.Clone(_comodFiles.Access)
        tmpStaff = _comodFiles.StaffAPI

        ShowTotalsAtTop = True

        ' Only the date part is used, so any time of day on the pickers does not shift the ends of
        ' the range.
        datSelected = Me.m_FRMDATEPERIODSEL.dtpStart.Value
        datStartDate = datSelected.Date
        datSelected = Me.m_FRMDATEPERIODSEL.dtpEnd.Value
        datEndDate = datSelected.Date

        ' An empty department list means no department filter is applied.
        lstDepts = Me.m_FRMDEPTSELECTION.SelectedDept

        ' Dummy-site adjustment applies when subsites are reported separately and the setting
        ' allows it. It also always applies at a centralised payroll bureau location.
        blnAdjustDummySites = m_frmsitesel.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty

        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            blnAdjustDummySites = True
        End If

        MakeDataTable()

        Try
            ' m_frmsitesel(False) is the number of selected sites; the progress display counts
            ' sites from 1.
            For intSite As Integer = 0 To m_frmsitesel(False) - 1
                strSiteKey = m_frmsitesel.SelectedSitesList(True).Keys(intSite)

                ShowProgress(intSite + 1, m_frmsitesel(False), StringTable.StringTable.GetMessageText(569930))

                objSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, strSiteKey, tmpClock, tmpAccess)

                ' A site whose account cannot be loaded contributes no rows, but it is still
                ' unlocked below.
                If CompilerShims.RosterHelpers.TryLoadAccount(strSiteKey) Then
                    lstRosters = objSiteFiles.Site_ListOfRosters(Me, datStartDate, datEndDate)
                    objStaffs = objSiteFiles.Site_Stafflist()

                    ' Staff, every roster and, further down, each saved timesheet get the same
                    ' adjustment, so their staff codes stay consistent with each other.
                    If blnAdjustDummySites Then
                        objStaffs = CType(objSiteFiles.AdjustForDummysites_FromCentralised(objStaffs), ObsaTo.Core.StaffList)

                        For intRoster As Integer = 0 To lstRosters.Count - 1
                            lstRosters(intRoster) = CType(objSiteFiles.AdjustForDummysites_FromCentralised(lstRosters(intRoster)), ObsaTo.Core.Roster)
                        Next
                    End If

                    ' The shared staff list points at this site's staff for the helpers called
                    ' below; the snapshot puts the original back at the end.
                    _comodFiles.StaffAPI = objStaffs

                    objPayGroups = objSiteFiles.Site_PayGroups(Me)
                    strSiteName = objSiteFiles.SiteName()
                    objDepts = objSiteFiles.Site_Departments(False)

                    ' Starts at 1 for each site and is threaded through every call, each of which
                    ' returns the week slot it last used.
                    intWeek = 1

                    For intRoster As Integer = 0 To lstRosters.Count - 1
                        objRoster = lstRosters(intRoster)
                        datRosterStart = objRoster.StartDate
                        datRosterEnd = objRoster.EndDate

                        ' Keeps only rosters that overlap the range. Example, for a range from the
                        ' 5th to the 18th: a roster from the 1st to the 14th passes the second
                        ' test because it ends inside the range. A roster from the 15th to the
                        ' 28th passes the first test because it starts before the end and runs
                        ' past it. A roster ending on the 4th, or one starting on the 19th, fails
                        ' both tests.
                        If (DateTime.Compare(datRosterEnd, datEndDate) >= 0 And DateTime.Compare(datRosterStart, datEndDate) <= 0) OrElse (DateTime.Compare(datRosterEnd, datEndDate) <= 0 And DateTime.Compare(datRosterEnd, datStartDate) >= 0) Then
                            objTimesheet = New ObsaTo.Core.Timesheet

                            ' The saved timesheet is found for the roster's own dates, not the
                            ' report range, and becomes the base of the built timesheet.
                            objSavedTimesheet = CompilerShims.RosterHelpers.FindTimesheetForPeriod(Me, objSiteFiles, datRosterStart, datRosterEnd)

                            If blnAdjustDummySites Then
                                objSavedTimesheet = CType(objSiteFiles.AdjustForDummysites_FromCentralised(objSavedTimesheet), ObsaTo.Core.Timesheet)
                            End If

                            objPayGroup = CompilerShims.RosterHelpers.FindPayGroupForDate(objRoster, objPayGroups)

                            objTimesheet = CompilerShims.RosterHelpers.BuildTimesheet(Me, strSiteKey, objSavedTimesheet, objRoster, objStaffs, objPayGroup, False)

                            ' With grouping on and departments in use, each department is costed
                            ' in its own pass with a one-item filter, skipping any department not
                            ' in a non-empty selection. Otherwise a single pass uses the whole
                            ' selection.
                            If chkGroupByDept.Checked Then
                                If objDepts.Use AndAlso objDepts.Items.Count > 0 Then
                                    For intDept As Integer = 0 To objDepts.Items.Count - 1
                                        strDept = objDepts.Items.Keys(intDept)

                                        If lstDepts.Count = 0 OrElse lstDepts.Contains(strDept) Then
                                            intWeek = MakeTempDTStaffBudgetAllRows(strSiteKey, strSiteName, objStaffs, objTimesheet, datStartDate, datEndDate, (New String() {strDept}).ToList(), intWeek)
                                        End If
                                    Next
                                Else
                                    intWeek = MakeTempDTStaffBudgetAllRows(strSiteKey, strSiteName, objStaffs, objTimesheet, datStartDate, datEndDate, lstDepts, intWeek)
                                End If
                            Else
                                intWeek = MakeTempDTStaffBudgetAllRows(strSiteKey, strSiteName, objStaffs, objTimesheet, datStartDate, datEndDate, lstDepts, intWeek)
                            End If
                        End If
                    Next
                End If

                ' Each site is unlocked after it is read, whether or not its account loaded.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, strUserName, True, False)
            Next

            ' Totals are added once, over all merged rows, before sorting.
            AddFortnightTotals(m_fullDT)

            ' Sorting replaces m_fullDT with a sorted copy; an empty table is left as it is.
            If m_fullDT.Rows.Count > 0 Then
                dv = m_fullDT.DefaultView
                dv.Sort = StringTable.StringTable.GetMessageText(577306)
                m_fullDT = dv.ToTable
            End If

            _comodLockForm.ForceReEnableControls(Nothing)
        Catch ex As Exception
            ' Restores the same shared state as the normal path before rethrowing, so a failed
            ' site leaves the settings, access and staff list as they were.
            _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(tmpClock)
            _comodFiles.Access = _comodMain.Clone(tmpAccess)
            _comodFiles.StaffAPI = tmpStaff
            CompilerShims.RosterHelpers.UnlockForm(Nothing, strUserName, True, False)
            _comodLockForm.ForceReEnableControls(Nothing)
            Throw ex
        End Try

        ' The site column and the column holding the roster date range both group and break pages,
        ' so each site and each roster range starts on a new page.
        Dim sitecolumn As clGRidActions.ClColumnProperties = Me.GridActions.addColumn(StringTable.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        sitecolumn.PageBreak = True
        sitecolumn.GroupBy = True

        Dim newpage As clGRidActions.ClColumnProperties = Me.GridActions.addColumn(StringTable.StringTable.GetMessageText(494546), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        newpage.PageBreak = True
        newpage.GroupBy = True

        If chkGroupByDept.Checked Then
            Me.GridActions.addColumn(StringTable.StringTable.GetMessageText(514438), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
        End If

        Me.GridActions.addColumn(StringTable.StringTable.GetMessageText(569798), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        ' Every day, week and total column recorded during the build gets the money format and a
        ' Total numeric action, which works alongside ShowGrandTotal below.
        For intsdepts As Integer = 0 To m_lstColumnsAdded.Count - 1
            Dim sbcolumn As clGRidActions.ClColumnProperties = Me.GridActions.addColumn(m_lstColumnsAdded(intsdepts), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            sbcolumn.ColumnFormat = StringTable.StringTable.GetMessageText(552036)
            sbcolumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
        Next

        Me.GridActions.ShowGrandTotal = True

        Me._ReportGroup.ShowGroups = True
        Me._ReportGroup.FilterRow = True

        ' Rebuilds the title from the date pickers now that the data is loaded.
        Me.TitleValuesChanged(Nothing, Nothing)

        CompilerShims.RosterHelpers.UnlockForm(Nothing, strUserName, True, False)

        ' The normal path restores the shared settings, access and staff list, in the same way as
        ' the catch block.
        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(tmpClock)
        _comodFiles.Access = _comodMain.Clone(tmpAccess)
        _comodFiles.StaffAPI = tmpStaff

        Return m_fullDT
    End Function

#End Region

#Region "Titles Changed"

    ''' <summary>
    ''' The title is the base report name followed by the start and end picker dates, each joined by
    ''' a message-table separator. The dates always print as day/month/year with two-digit day and
    ''' month, whatever the culture.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim strTitle As String
        Dim strStartDate As String
        Dim datstartdate As Date
        Dim strFinishDate As String
        Dim datFinishdate As Date

        strTitle = Me.BaseReportName

        datstartdate = Me.m_FRMDATEPERIODSEL.dtpStart.Value

        strStartDate = datstartdate.ToString("dd/MM/yyyy")

        datFinishdate = Me.m_FRMDATEPERIODSEL.dtpEnd.Value

        strFinishDate = datFinishdate.ToString("dd/MM/yyyy")

        strTitle = strTitle & StringTable.StringTable.GetMessageText(550102) & strStartDate & StringTable.StringTable.GetMessageText(125730) & strFinishDate

        Me.ReportTitle = strTitle
    End Sub

#End Region

#Region "variable exchangin"

    ''' <summary>
    ''' Formats a money amount for a cell, despite the name. It returns '%' when the staff member
    ''' cannot be viewed, empty text for exactly zero, and otherwise two decimals with thousands
    ''' separators. Example: 1234.5 gives '1,234.50', and 0.5 gives '.50' because the # placeholders
    ''' print no leading zero. AddFortnightTotals relies on the '%' and empty values when it
    ''' re-reads cells.
    ''' </summary>
    Private Function LoadTextFromHours(ByVal dblHours As Single, ByVal blnCanView As Boolean) As String
        Dim strNewHours As String

        If Not blnCanView Then
            strNewHours = "%"
            Return strNewHours
        End If

        If dblHours = 0 Then
            strNewHours = ""
        Else
            strNewHours = Format(dblHours, "###,###,###.00")
        End If

        Return strNewHours
    End Function

#End Region


#Region "Staff Budgets"

    ''' <summary>
    ''' Costs one built timesheet week by week. For each roster week that overlaps the range, it
    ''' rebuilds m_tempDT and adds a date row, one row per collated staff row with a positive total,
    ''' and an optional spread row. It then merges that week into m_fullDT. It returns the week slot
    ''' it last used, so GetData can pass it to the next call.
    ''' </summary>
    Private Function MakeTempDTStaffBudgetAllRows(ByVal ReportSiteName As String,
                                           ByVal SiteName As String,
                         ByVal staffs As ObsaTo.Core.StaffList,
                         ByVal Timesheet_API As ObsaTo.Core.Timesheet,
                         ByVal startDate As Date,
                         ByVal endDate As Date,
                         ByVal deptFilters As List(Of String),
                         ByVal intWeek As Integer) As Integer
        Dim tmpClock As clGarviDexSettings
        Dim tmpAccess As clAccess
        Dim data As clsSiteFiles
        Dim paygp As ObsaTo.Core.PayGroup

        Dim customisedaward As ObsaTo.Core.CustomisedAward
        Dim customisedaward2 As ObsaTo.Core.CustomisedAward

        Dim startdateoftimesheet As DateTime

        ' Site files are loaded again from fresh clones of the shared settings and access, so this
        ' call reads the same site as GetData through its own object.
        tmpClock = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        tmpAccess = _comodMain.Clone(_comodFiles.Access)
        data = CompilerShims.RosterHelpers.GetSiteFiles(Me, ReportSiteName, tmpClock, tmpAccess)

        paygp = Timesheet_API.PayGroups

        customisedaward = data.Site_CustomisedAward(Me)
        ' Every wage calculation below uses the award returned here from the timesheet and the
        ' site's customised award.
        customisedaward2 = _comodMain.UseCustomisedAwardFromTimesheetOrServer(Timesheet_API, customisedaward)

        startdateoftimesheet = Timesheet_API.StartDate

        ' Each collated row has a Days list indexed from the timesheet start, 0 to 6 or 0 to 13,
        ' which is read by the day position further down.
        Dim collatedrows As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow) = modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(Timesheet_API)

        ' Has 7 slots, or 14 for fortnightly rosters, and is indexed by the day column number.
        Dim decTOTALForDept(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) As Single

        Dim intDayInFortnight As Integer = 0
        Dim spreadamount As Boolean = False

        ' A non-zero SpreadAmountAcrossBudgets turns on the spread row.
        spreadamount = Not (data.Site_GlobalSettings_V1().Roster.SpreadAmountAcrossBudgets = 0)

        Dim spreadamouttotal(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) As Single
        Dim spreadamountpershift As Single = 0

        If spreadamount Then
            ' Example with an amount of 100, weekly: 100 / 7 rounds to 14.29, so slots 0 to 5 get
            ' 14.29 and the last slot 6 gets 100 − 6 × 14.29 = 14.26, and the slots add back to
            ' 100. Fortnightly: slots 0 to 12 get 7.14 and slot 13 gets 7.18.
            spreadamountpershift = CSng(Math.Round((data.Site_GlobalSettings_V1().Roster.SpreadAmountAcrossBudgets / If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)), 2))

            For I As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) - 1
                spreadamouttotal(I) = spreadamountpershift
            Next

            spreadamouttotal(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) = data.Site_GlobalSettings_V1().Roster.SpreadAmountAcrossBudgets - spreadamountpershift * If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
        End If


        ' Steps through the timesheet one week at a time: once for weekly rosters, and twice, at
        ' day 0 and day 7, for fortnightly rosters.
        While intDayInFortnight < If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)
            ' WeekStartDay is the timesheet start plus the day offset; the week covers that day
            ' and the six days after it.
            Dim WeekStartDay As Date = DateAdd(DateInterval.Day, intDayInFortnight, startdateoftimesheet)
            Dim WeekEndDay As Date = DateAdd(DateInterval.Day, 6, WeekStartDay)

            Dim dayNum As String = StringTable.StringTable.GetMessageText(12760)

            Dim dateString As String = ""

            ' This picks day columns 7 to 13 for the second week. It must match the offset used by
            ' MakeTempDataTablePerWk, or the cells written below will name columns the temp table
            ' does not have.
            ' For fortnightly rosters the week slot follows the day offset within the roster.
            If _comodFiles.GarviDex.FortnightlyRoster Then
                intWeek = intDayInFortnight \ 7 + 1
            End If
            ' True only for the second week of a fortnightly roster, where it shifts every day
            ' cell to columns 7 to 13. For weekly rosters intWeek is never changed here, so the
            ' value handed in is returned as it came.
            Dim isNextWeek As Boolean = intWeek > 1 AndAlso _comodFiles.GarviDex.FortnightlyRoster
            Dim weekTotalColumn As String = StringTable.StringTable.GetMessageText(572694) & intWeek
            ' The date range text spans the whole timesheet, so both weeks of a fortnight share
            ' the same value in that column, and therefore the same group.
            dateString = Format(startdateoftimesheet, dayNum) & StringTable.StringTable.GetMessageText(63582) & Format(startdateoftimesheet.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), dayNum)

            ' The same overlap test is applied per roster week. A week wholly outside the range
            ' adds no rows.
            If (DateTime.Compare(WeekEndDay, endDate) >= 0 And DateTime.Compare(WeekStartDay, endDate) <= 0) OrElse (DateTime.Compare(WeekEndDay, endDate) <= 0 And DateTime.Compare(WeekEndDay, startDate) >= 0) Then

                Call MakeTempDataTablePerWk(WeekStartDay, intWeek)

                ' The date row carries its marker in UserID and each day's date in the day
                ' columns. SetReportGridStyle bolds it, and AddFortnightTotals leaves it
                ' unchanged.
                Dim trowTemp As DataRow = m_tempDT.NewRow

                trowTemp("UserID") = StringTable.StringTable.GetMessageText(577290)
                trowTemp(StringTable.StringTable.GetMessageText(26730)) = ""
                trowTemp(StringTable.StringTable.GetMessageText(319492)) = SiteName
                trowTemp(StringTable.StringTable.GetMessageText(494546)) = dateString

                For intHeaderDay As Integer = 0 To 6
                    Dim intHeaderCol As Integer = If(isNextWeek, intHeaderDay + 7, intHeaderDay)
                    Dim strHeaderCol As String = StringTable.StringTable.GetMessageText(572680) & intHeaderCol & StringTable.StringTable.GetMessageText(16844)
                    trowTemp(strHeaderCol) = Format(WeekStartDay.AddDays(intHeaderDay), StringTable.StringTable.GetMessageText(246070))
                Next

                For intRow As Integer = 0 To collatedrows.Keys.Count - 1
                    Dim collatedrow As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = collatedrows(collatedrows.Keys.ElementAtOrDefault(intRow))
                    Dim strStaffCode As String = collatedrow.StaffCode

                    ' Rows with an empty staff code, or with the code equal to the message-table
                    ' value, are not costed.
                    If strStaffCode <> StringTable.StringTable.GetMessageText(114552) AndAlso strStaffCode <> "" Then
                        Dim staffrecord As ObsaTo.Core.StaffListItem = data.StaffRecord(strStaffCode)

                        ' The department check applies only when the site restricts departments
                        ' and not all departments are accessible; in that case the staff member
                        ' must be in an allowed department.
                        If Not data.RestrictDepartments() OrElse data.AllDepartmentsAccessible() OrElse data.EmployeeInAllowedDepts(staffrecord) Then
                            Dim intStaffIndex As Integer = modAPIStaffv2_0.IndexOf(staffs, strStaffCode, True)
                            ' A staff member missing from the site list stays not viewable, so
                            ' their amounts show as '%' while still being summed.
                            Dim blnCanView As Boolean = False

                            If intStaffIndex <> -1 Then
                                blnCanView = CompilerShims.RosterHelpers.CanViewStaffItem(staffs.Items(intStaffIndex))
                            End If

                            Dim trowStaff As DataRow = m_tempDT.NewRow
                            Dim objGroup As ObsaTo.Core.Group
                            Dim sngStaffTotal As Single
                            Dim strStaffTotal As String

                            ' UserID holds the displayed staff name rather than the code, and the
                            ' later sort orders rows by it.
                            trowStaff("UserID") = modAPIStaffv2_0.StaffName(ReportSiteName, staffs, False, _comodFiles.LocOpts.ShowSurnameLast, strStaffCode, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, "", False, False)

                            objGroup = modAPIStaffv2_0.GetPayGroup(Timesheet_API.Staff, strStaffCode, Timesheet_API.PayGroups)
                            trowStaff(StringTable.StringTable.GetMessageText(26730)) = If(objGroup Is Nothing, "", objGroup.Name)
                            trowStaff(StringTable.StringTable.GetMessageText(319492)) = SiteName
                            trowStaff(StringTable.StringTable.GetMessageText(494546)) = dateString

                            sngStaffTotal = 0
                            strStaffTotal = ""

                            For intDay As Integer = 0 To 6
                                Dim intCol As Integer = If(isNextWeek, intDay + 7, intDay)
                                ' In every case reached here, intCol and intDayIndex both equal
                                ' the day's position in the timesheet. For example, day 3 of week
                                ' 2 of a fortnight writes column 10 and reads Days(10).
                                Dim intDayIndex As Integer = intDay + intDayInFortnight
                                Dim strCol As String = StringTable.StringTable.GetMessageText(572680) & intCol & StringTable.StringTable.GetMessageText(16844)
                                Dim sngDayWage As Single = 0
                                Dim strDayWage As String = ""

                                ' Only days from startDate to endDate inclusive are costed and
                                ' written; cells for other days in a partly covered week stay
                                ' empty.
                                If DateTime.Compare(DateAdd(DateInterval.Day, intDay, WeekStartDay), startDate) >= 0 And DateTime.Compare(DateAdd(DateInterval.Day, intDay, WeekStartDay), endDate) <= 0 Then
                                    ' Staff not found in the list are still costed; only listed
                                    ' staff can be excluded from the budget.
                                    If intStaffIndex = -1 OrElse Not RosterRules2.StaffRosterHelpers.IsExcludedFromBudget(ReportSiteName, staffs.Items(intStaffIndex), False) Then
                                        Dim objShift As ObsaTo.Core.Timesheet.Shift = collatedrow.Days(intDayIndex).Shift

                                        If objShift IsNot Nothing Then
                                            If chkGroupByDept.Checked Then
                                                ' When grouping by department, only splits whose
                                                ' department is in the filter list are summed. An
                                                ' empty filter list matches every split. The
                                                ' department cell keeps the last matching split's
                                                ' department.
                                                For intSplit As Integer = 0 To objShift.Splits.Count - 1
                                                    If deptFilters.Count = 0 OrElse deptFilters.Contains(objShift.Splits(intSplit).Department) Then
                                                        trowStaff(StringTable.StringTable.GetMessageText(514438)) = objShift.Splits(intSplit).Department
                                                        sngDayWage += _Split.modAPISplit.TotalWage(objShift.Splits(intSplit), False, paygp.Columns, customisedaward2)
                                                    End If
                                                Next
                                            Else
                                                sngDayWage = _Shift.modAPIShift.TotalWage(objShift, deptFilters, paygp.Columns, customisedaward2, True)
                                            End If

                                            ' The percentage loading is applied per day, after the
                                            ' split or shift sum. Example: 200 with a loading of
                                            ' 10 gives 220.
                                            sngDayWage += sngDayWage * (data.Site_GlobalSettings_V1().Roster.PercentageBudgetLoading / 100)
                                        End If
                                    End If

                                    ' Zero-wage days inside the range still add to the totals and
                                    ' get an empty cell.
                                    decTOTALForDept(intCol) += sngDayWage
                                    sngStaffTotal += sngDayWage
                                    strDayWage = LoadTextFromHours(sngDayWage, blnCanView)
                                    trowStaff(strCol) = strDayWage
                                End If
                            Next

                            strStaffTotal = LoadTextFromHours(sngStaffTotal, blnCanView)
                            trowStaff(weekTotalColumn) = strStaffTotal

                            ' Staff with no positive total for the week are dropped, even when
                            ' they are viewable.
                            If sngStaffTotal > 0 Then
                                m_tempDT.Rows.Add(trowStaff)
                            End If
                        End If
                    End If
                Next

                ' When spreading is on, a spread row is added for every covered week, whether or
                ' not any staff rows were added.
                If spreadamount Then
                    Dim subspreadsum As Single = 0

                    Dim trowSpreadTotals As DataRow

                    trowSpreadTotals = m_tempDT.NewRow

                    trowSpreadTotals("UserID") = "Spreads"
                    trowSpreadTotals(StringTable.StringTable.GetMessageText(26730)) = ""
                    trowSpreadTotals(StringTable.StringTable.GetMessageText(319492)) = SiteName
                    trowSpreadTotals(StringTable.StringTable.GetMessageText(494546)) = dateString

                    For intDayInFortnightspread As Integer = 0 To 6
                        If DateTime.Compare(DateAdd(DateInterval.Day, intDayInFortnightspread, WeekStartDay), startDate) >= 0 And DateTime.Compare(DateAdd(DateInterval.Day, intDayInFortnightspread, WeekStartDay), endDate) <= 0 Then
                            ' Spread amounts are looked up by column number, so week 2 of a
                            ' fortnight uses slots 7 to 13.
                            Dim intTempDayInFortnightspread As Integer = If(isNextWeek, intDayInFortnightspread + 7, intDayInFortnightspread)
                            Dim datIteratedDate As String = StringTable.StringTable.GetMessageText(572680) & intTempDayInFortnightspread & StringTable.StringTable.GetMessageText(16844)
                            trowSpreadTotals(datIteratedDate) = LoadTextFromHours(spreadamouttotal(intTempDayInFortnightspread), True)
                            subspreadsum = subspreadsum + spreadamouttotal(intTempDayInFortnightspread)
                        End If
                    Next

                    trowSpreadTotals(weekTotalColumn) = LoadTextFromHours(subspreadsum, True)

                    m_tempDT.Rows.Add(trowSpreadTotals)
                End If

                ' Declares indices 0 to 3. ReDim without Preserve clears the array, which is why
                ' the four fixed fields are assigned after it.
                Dim lstSortFields(3) As String

                If chkGroupByDept.Checked Then
                    ReDim lstSortFields(4)
                    lstSortFields(4) = StringTable.StringTable.GetMessageText(514438)
                End If

                lstSortFields(0) = StringTable.StringTable.GetMessageText(319492)
                lstSortFields(1) = StringTable.StringTable.GetMessageText(494546)
                lstSortFields(2) = "UserID"
                lstSortFields(3) = StringTable.StringTable.GetMessageText(26730)

                ' The same field list is passed twice when this week's table is merged into
                ' m_fullDT.
                CompilerShims.RosterHelpers.MergeTableData(m_fullDT, m_tempDT, lstSortFields, lstSortFields)
            End If

            ' Moves on to the next roster week.
            intDayInFortnight += 7
        End While

        Return intWeek
    End Function

#End Region


End Class
End Namespace
