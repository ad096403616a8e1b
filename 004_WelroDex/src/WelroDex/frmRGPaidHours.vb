' Builds a paid-hours report: a four-step wizard collects sites, a date range or period, and
' departments, then GetData walks each selected site's timesheets that overlap the range and turns
' their rostered and paid figures into weekly rows. FillGridView builds a fresh per-week table
' through MakeTempDataTablePerWk, fills it with a title row, staff rows and totals rows, drops
' empty columns, and merges the result into the shared dtGrid. It hands a week number back to its
' caller so that fortnightly rosters alternate between first-week and second-week day columns.
' After all sites are done, AddCombinedColumn adds a fortnight total, the table is sorted and
' grouped, and the global settings and access objects cloned at the start are restored.
' SetReportGridStyle runs on ReportReady to shade title and total rows and to right-align the
' value columns listed in GridReportCols.
Imports ObsaTo
Imports C1.Win.C1FlexGrid

Namespace WelroDex
''' <summary>
''' The wizard steps, validation and data loading are supplied through overrides of the base report
''' form (LoadSteps, ValidTabInfo, GetData).
''' </summary>
Public Class frmRGPaidHours
    ''' <summary>
    ''' Copied into the base ReportID on load; nothing in this class assigns it.
    ''' </summary>
    Dim mstrReportID As String
    Dim mstrReportTitle As String
    Dim mUtils As Utils
    Dim _ucSiteSel As frmRGSiteListSelection
    Dim _ucDateSel As frmRGDateRangeOrPeriodSelection
    Dim _ucDeptSel As frmRGDeptSelection

    ''' <summary>
    ''' Scratch table for one week of one site (and one department when grouping). It is rebuilt by
    ''' MakeTempDataTablePerWk on every week pass and then merged into dtGrid.
    ''' </summary>
    Dim dtPays As DataTable
    ''' <summary>
    ''' Accumulates the merged rows of every site and week. It is reset at the start of GetData and
    ''' returned from it, possibly replaced by a sorted copy.
    ''' </summary>
    Dim dtGrid As DataTable
    ''' <summary>
    ''' Names of day, week-total and combined columns collected while tables are built;
    ''' SetReportGridStyle right-aligns each of them that exists in the grid.
    ''' </summary>
    Dim GridReportCols As List(Of String)

    ''' <summary>
    ''' The hide-paid-value box is shown only to users with one of the two financial permissions. It
    ''' starts checked when the user has only the admin permission, so pay amounts are hidden by
    ''' default for them; for other users it is hidden and unchecked.
    ''' </summary>
    Private Sub frmRGPaidHours_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Loading = True
        ReportID = mstrReportID
        ReportTitle = mstrReportTitle
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        DoNotDatabind = True
        Loading = False
        If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Or _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
            chkHidePaidValue.Show()
            chkHidePaidValue.Checked = Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS)
        Else
            chkHidePaidValue.Hide()
            chkHidePaidValue.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Registers four steps with indexes 0 to 3; ValidTabInfo uses the same numbers in its Select
    ''' Case. The handlers are attached here, so re-running this method attaches them again.
    ''' </summary>
    Public Overrides Sub LoadSteps()
        Dim FormStep As Integer
        FormStep = -1
        'Sites
        FormStep = AddStep(StringTable.StringTable.GetMessageText(548636), StringTable.StringTable.GetMessageText(548664), 0, Nothing)
        AddCollectorToStep(FormStep, _ucSiteSel, DockStyle.Fill)
        'Dates
        _ucDateSel(True) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
        FormStep = AddStep(StringTable.StringTable.GetMessageText(548742), StringTable.StringTable.GetMessageText(553418), 1, Nothing)
        AddCollectorToStep(FormStep, _ucDateSel, DockStyle.Fill)
        'Departments
        FormStep = AddStep(StringTable.StringTable.GetMessageText(572626), StringTable.StringTable.GetMessageText(566060), 2, Nothing)
        AddCollectorToStep(FormStep, _ucDeptSel, DockStyle.Fill)
        'Preferences
        FormStep = AddStep(StringTable.StringTable.GetMessageText(548092), StringTable.StringTable.GetMessageText(551346), 3, Me.tppreferences)
        AddHandler ReportReady, AddressOf SetReportGridStyle
        AddHandler _ucSiteSel.GridSelectionChanged, AddressOf Me.SiteGridChanged
        AddHandler _ucDeptSel.ucchkSelDept.CheckedChanged, AddressOf Me.LoadDepts
    End Sub

    ''' <summary>
    ''' Each case collects messages rather than returning early, and Result is finally recomputed
    ''' from the message count, so a tab is valid exactly when no message was added. All messages
    ''' are joined, each followed by message 30732, and shown in one dialog.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim Result As Boolean = True
        Dim _SL As New List(Of String)
        Dim FirstFailure As String

        Select Case TabIndex
            Case 0 'Sites
                If _ucSiteSel.SelectedSitesList(False).Count = 0 Then
                    _SL.Add(StringTable.StringTable.GetMessageText(549002))
                    Result = False
                End If
            Case 1 'Dates
                ' Equal start and end values pass, so a single-day range is allowed.
                Result = _ucDateSel.dtpStart.Value <= _ucDateSel.dtpEnd.Value
                If Not Result Then
                    _SL.Add(StringTable.StringTable.GetMessageText(549072))
                    Result = False
                End If
            Case 2 'Departments
                ' The department list is only checked when department selection is switched on;
                ' with it off, an empty selection is accepted.
                If _ucDeptSel.ucchkSelDept(False) Then
                    If _ucDeptSel.SelectedDept.Count = 0 Then
                        _SL.Add(StringTable.StringTable.GetMessageText(557290))
                        Result = False
                    End If
                End If
        End Select

        ' Overrides the per-case Result values; the message list is the only source of truth here.
        Result = _SL.Count = 0

        FirstFailure = ""
        For Each strFailure As String In _SL
            FirstFailure = FirstFailure & strFailure & StringTable.StringTable.GetMessageText(30732)
        Next
        If FirstFailure <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, FirstFailure, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' With more than one site (the value read through the site selector's default property, which
    ''' GetData also uses as the progress total), only an explicit date range is offered, because
    ''' the period choice depends on a single site's list. Any site change then clears department
    ''' selection through LoadDepts.
    ''' </summary>
    Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _ucSiteSel(False) > 1 Then
            _ucDateSel.ShowPeriodSel = False
            _ucDateSel.ShowDateSel = True
        Else
            _ucDateSel.SiteList = _ucSiteSel.SelectedSitesGarviDexList
            _ucDateSel.ShowPeriodSel = True
        End If

        ' The sender here is never the department checkbox, so LoadDepts takes its Else branch and
        ' unchecks department selection.
        LoadDepts(sender, e)
    End Sub

    ''' <summary>
    ''' When the department checkbox itself raised the event, the department list is reloaded for
    ''' the current sites only while the box is checked. Any other caller unchecks the box, which
    ''' fires CheckedChanged again and reaches the first branch.
    ''' </summary>
    Public Sub LoadDepts(ByVal Sender As Object, ByVal e As System.EventArgs)
        If Sender Is _ucDeptSel.ucchkSelDept Then
            _ucDeptSel.UpdateNeeded = _ucDeptSel.ucchkSelDept(False)
            If _ucDeptSel.UpdateNeeded Then
                _ucDeptSel.SiteList = _ucSiteSel.SelectedSitesGarviDexList
            End If
        Else
            _ucDeptSel.ucchkSelDept(False) = False
        End If
    End Sub

    ''' <summary>
    ''' Shading and alignment only apply when the grid is not data-bound; the named style is added
    ''' first so it exists in either case.
    ''' </summary>
    Public Sub SetReportGridStyle()
        Dim cs As CellStyle
        Dim LastValueIndex As Integer
        Dim intRow As Integer
        Dim i As Integer

        cs = ReportGrid.Styles.Add(StringTable.StringTable.GetMessageText(181262))
        cs.BackColor = Color.WhiteSmoke
        cs.WordWrap = False
        cs.Font = New Font(Me.Font.FontFamily, 8, FontStyle.Bold)

        ' A bound grid leaves here, so none of the row styling or merging below is applied to it.
        If ReportGrid.DataSource IsNot Nothing Then Exit Sub

        _ReportGroup.RemoveFilterRow()
        _ReportGroup.AllowSorting = False
        _ReportGroup.AllowDragging = CStr(False)

        ReportGrid.AllowFiltering = False
        ReportGrid.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
        ReportGrid.AllowMerging = AllowMergingEnum.RestrictRows

        If Not IsDBNull(ReportGrid.Cols(StringTable.StringTable.GetMessageText(29224))) Then
            If ReportGrid.Cols(StringTable.StringTable.GetMessageText(29224)) IsNot Nothing Then
                ReportGrid.Cols(StringTable.StringTable.GetMessageText(29224)).AllowMerging = True
            End If
        End If

        ' Starts below the fixed and frozen rows and skips group nodes. Rows whose name column
        ' holds the title marker written by FillGridView (572666) or the total marker written by
        ' AddTotalsRow (432588) get the bold shaded style.
        For intRow = ReportGrid.Rows.Fixed + ReportGrid.Rows.Frozen To ReportGrid.Rows.Count - 1
            If ReportGrid.Rows(intRow).IsNode Then Continue For
            If IsDBNull(ReportGrid.Rows(intRow)(StringTable.StringTable.GetMessageText(29224))) Then Continue For
            If ReportGrid.Rows(intRow)(StringTable.StringTable.GetMessageText(29224)) Is Nothing Then Continue For
            If ReportGrid.Rows(intRow)(StringTable.StringTable.GetMessageText(29224)).ToString = StringTable.StringTable.GetMessageText(432588) Then
                ReportGrid.Rows(intRow).Style = ReportGrid.Styles(StringTable.StringTable.GetMessageText(181262))
            End If
            If ReportGrid.Rows(intRow)(StringTable.StringTable.GetMessageText(29224)).ToString = StringTable.StringTable.GetMessageText(572666) Then
                ReportGrid.Rows(intRow).Style = ReportGrid.Styles(StringTable.StringTable.GetMessageText(181262))
            End If
        Next

        ' Only value columns that survived RemoveEmptyCols are still in the grid, hence the
        ' Contains check before aligning.
        LastValueIndex = GridReportCols.Count - 1

        For i = 0 To LastValueIndex
            If ReportGrid.Cols.Contains(GridReportCols.Item(i)) Then
                ReportGrid.Cols(GridReportCols.Item(i)).Style.TextAlign = TextAlignEnum.RightCenter
            End If
        Next

        ' Sizing runs last so it measures the bold font and the final alignment.
        ReportGrid.AutoSizeRows()
        ReportGrid.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Clears results from any earlier run; the per-week tables are merged into this one.
    ''' </summary>
    Public Sub MakeDataTable()
        dtGrid = New DataTable
    End Sub

    ''' <summary>
    ''' Defines the columns of one week's scratch table. The order is: name, optional department,
    ''' row kind, seven day columns, the week total, week text, site, and a marker column that
    ''' GridActions later makes private.
    ''' </summary>
    Public Sub MakeTempDataTablePerWk(ByVal datStartDate As Date, ByVal intWk As Integer)
        Dim dc As DataColumn
        Dim dc1 As DataColumn
        Dim dc2 As DataColumn
        Dim dc3 As DataColumn
        Dim dc4 As DataColumn
        Dim dc5 As DataColumn
        Dim dc6 As DataColumn
        Dim dc21 As DataColumn
        Dim i As Integer
        Dim c As Integer

        ' Offset of the day-column indexes. Example: week 2 of a fortnightly roster gives c = 7,
        ' so the day columns are numbered 7 to 13. Every other case numbers them 0 to 6, which
        ' keeps the columns of the two weeks distinct when MergeTableData combines them.
        c = If(intWk > 1 AndAlso _comodFiles.GarviDex.FortnightlyRoster, 7, 0)

        dtPays = New DataTable
        With dtPays
            dc4 = New DataColumn
            dc4.ColumnName = StringTable.StringTable.GetMessageText(29224)
            dc4.DataType = GetType(String)
            dc4.Caption = StringTable.StringTable.GetMessageText(29224)
            .Columns.Add(dc4)

            ' Present only when grouping by department; FillGridView writes to it only when it was
            ' given a department, which GetData passes only in grouping mode.
            If chkGroupByDept.Checked Then
                dc2 = New DataColumn
                dc2.ColumnName = StringTable.StringTable.GetMessageText(514438)
                dc2.DataType = GetType(String)
                dc2.Caption = StringTable.StringTable.GetMessageText(44968)
                .Columns.Add(dc2)
            End If

            dc5 = New DataColumn
            dc5.ColumnName = StringTable.StringTable.GetMessageText(178570)
            dc5.DataType = GetType(String)
            dc5.Caption = StringTable.StringTable.GetMessageText(178570)
            .Columns.Add(dc5)

            ' Column names carry the offset index, but captions use datStartDate plus 0 to 6.
            ' Example: week 2 with c = 7 captions column 7 with datStartDate itself.
            For i = c To 6 + c
                dc3 = New DataColumn
                dc3.ColumnName = StringTable.StringTable.GetMessageText(572680) & i & StringTable.StringTable.GetMessageText(16844)
                dc3.DataType = GetType(String)
                dc3.Caption = Format(datStartDate.AddDays(i - c), StringTable.StringTable.GetMessageText(219136))
                .Columns.Add(dc3)

                ' Duplicates are skipped because the same names are produced again for every site
                ' and week.
                If Not GridReportCols.Contains(dc3.ColumnName) Then
                    GridReportCols.Add(dc3.ColumnName)
                End If
            Next

            ' The week-total column is named and captioned with the week number, so week 1 and
            ' week 2 totals remain separate columns after merging.
            dc = New DataColumn
            dc.ColumnName = StringTable.StringTable.GetMessageText(572694) & intWk
            dc.DataType = GetType(String)
            dc.Caption = StringTable.StringTable.GetMessageText(246926) & intWk & StringTable.StringTable.GetMessageText(257816)
            .Columns.Add(dc)

            If Not GridReportCols.Contains(dc.ColumnName) Then
                GridReportCols.Add(dc.ColumnName)
            End If

            dc1 = New DataColumn
            dc1.ColumnName = StringTable.StringTable.GetMessageText(494546)
            dc1.DataType = GetType(String)
            .Columns.Add(dc1)

            dc21 = New DataColumn
            dc21.ColumnName = StringTable.StringTable.GetMessageText(319492)
            dc21.DataType = GetType(String)
            .Columns.Add(dc21)

            dc6 = New DataColumn
            dc6.ColumnName = StringTable.StringTable.GetMessageText(569798)
            dc6.DataType = GetType(String)
            .Columns.Add(dc6)
        End With
    End Sub

    ''' <summary>
    ''' Per site: the account is loaded, timesheets overlapping the range are fetched, and each one
    ''' is combined with its roster and clock times into pay figures. Those figures are turned into
    ''' hours per staff member, optionally once per department, and passed to FillGridView. The
    ''' settings and access clones taken first are restored at the end, because loading site files
    ''' can replace the global copies.
    ''' </summary>
    Public Overrides Function GetData() As DataTable
        Dim myUserName As String
        Dim savedSettings As clGarviDexSettings
        Dim savedAccess As clAccess
        Dim dtFrom As Date
        Dim dtTo As Date
        Dim Dept As List(Of String)
        Dim ShowAsHours As Boolean
        Dim CountRoles As Boolean
        Dim UseCntPayWkSA As Boolean
        Dim NoSites As Integer
        Dim mintSite As Integer
        Dim ThisSite As String
        Dim SiteInfo As clsSiteFiles
        Dim StaffInfo As ObsaTo.Core.StaffList
        Dim Timesheets As List(Of ObsaTo.Core.Timesheet)
        Dim clStaffInfo As clStaff
        Dim Depts As ObsaTo.Core.Departments
        Dim BaseAward As ObsaTo.Core.CustomisedAward
        Dim PayGroupName As String
        Dim WeekNo As Integer
        Dim tsCount As Integer
        Dim t As ObsaTo.Core.Timesheet
        Dim CustomAward As ObsaTo.Core.CustomisedAward
        Dim datStartDate As Date
        Dim datEndDate As Date
        Dim rosterList As List(Of ObsaTo.Core.Roster)
        Dim rst As ObsaTo.Core.Roster
        Dim dtDate1 As Date
        Dim dtDate2 As Date
        Dim strPayGroup As ObsaTo.Core.PayGroup
        Dim ct As ObsaTo.Core.ClockTimes
        Dim PayRates As clPays
        Dim Roles As List(Of String)
        Dim arrColumns As String()
        Dim GrossHours As clHoursRoster
        Dim deptIdx As Integer
        Dim DeptCode As String
        Dim DeptList As List(Of String)
        Dim dv As DataView
        Dim col As clGRidActions.ClColumnProperties

        MakeDataTable()
        ' Two fixed header rows in the report grid.
        ReportGrid.Rows.Fixed = 2
        myUserName = WelroDex.Cloud.Session.modSession.Username
        ' Working copies are handed to GetSiteFiles for each site and put back into the globals
        ' after all sites are processed.
        savedSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        savedAccess = _comodMain.Clone(_comodFiles.Access)
        ShowTotalsAtTop = True

        dtFrom = _ucDateSel.dtpStart.Value.Date
        dtTo = _ucDateSel.dtpEnd.Value.Date
        Dept = _ucDeptSel.SelectedDept
        ShowAsHours = Me.rdHours.Checked
        CountRoles = False

        ' Staff, timesheets, clock times and rosters are remapped through
        ' AdjustForDummysites_FromCentralised when subsites print separately or when this location
        ' is the central payroll bureau.
        UseCntPayWkSA = _ucSiteSel.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                UseCntPayWkSA = True
            End If
        End If

        ' The upper bound is count minus one, so an empty selection skips the loop; ValidTabInfo
        ' blocks that case on the sites tab.
        NoSites = _ucSiteSel.SelectedSitesList(False).Count - 1
        For mintSite = 0 To NoSites
            ThisSite = _ucSiteSel.SelectedSitesList(False).Keys(mintSite)
            SiteInfo = CompilerShims.RosterHelpers.GetSiteFiles(Me, ThisSite, savedSettings, savedAccess)

            ' Sites whose account cannot be loaded add no rows, but UnlockForm still runs for them
            ' below.
            If CompilerShims.RosterHelpers.TryLoadAccount(ThisSite) Then
                ShowProgress(mintSite + 1, _ucSiteSel(False), StringTable.StringTable.GetMessageText(569930))

                StaffInfo = SiteInfo.Site_Stafflist()
                Timesheets = SiteInfo.Site_ListOfTimeSheets(Me, dtFrom, dtTo, False, False, False)

                If UseCntPayWkSA Then
                    StaffInfo = SiteInfo.AdjustForDummysites_FromCentralised(StaffInfo)
                End If

                clStaffInfo = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(StaffInfo)
                SiteInfo.Site_PayGroups(Me)
                Depts = SiteInfo.Site_Departments(False)
                BaseAward = SiteInfo.Site_CustomisedAward(Me)
                PayGroupName = SiteInfo.SiteName()
                WeekNo = 1

                'do for each timesheet
                For tsCount = 0 To Timesheets.Count - 1
                    t = Timesheets.Item(tsCount)
                    CustomAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(t, BaseAward)
                    datStartDate = t.StartDate
                    datEndDate = t.EndDate

                    ' Keeps a timesheet that overlaps the range. Example with day numbers and a
                    ' range of 5 to 20: a timesheet covering 1 to 7 passes the second test (it
                    ' ends inside the range); one covering 18 to 24 passes the first (it spans the
                    ' range end); one covering 21 to 27 fails both.
                    If (datEndDate >= dtTo And datStartDate <= dtTo) OrElse (datEndDate <= dtTo And datEndDate >= dtFrom) Then
                        rosterList = SiteInfo.Site_ListOfRosters(Me, datStartDate, datEndDate)
                        ' Only the first roster returned is used, and only when its dates match
                        ' the timesheet exactly; otherwise an empty Roster is passed to the pay
                        ' calculation.
                        rst = New ObsaTo.Core.Roster
                        If rosterList.Count > 0 Then
                            dtDate1 = rosterList.Item(0).StartDate
                            dtDate2 = rosterList.Item(0).EndDate
                            If dtDate1 = datStartDate AndAlso dtDate2 = datEndDate Then
                                rst = rosterList.Item(0)
                            End If
                        End If

                        strPayGroup = t.PayGroups
                        ' Takes the first clock-times record in the timesheet's dates, or an empty
                        ' one.
                        ct = GetTimesheetInDateRange(SiteInfo, datStartDate, datEndDate)

                        If UseCntPayWkSA Then
                            ct = SiteInfo.AdjustForDummysites_FromCentralised(ct)
                            t = SiteInfo.AdjustForDummysites_FromCentralised(t)
                            rst = SiteInfo.AdjustForDummysites_FromCentralised(rst)
                        End If

                        PayRates = New clPays
                        ' The number passed is the last day index, 13 for fortnightly timesheets
                        ' and 6 otherwise.
                        PayRates.FillAPI2_0(rst, ct, t, If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6), CustomAward)

                        ' CountRoles is set False above, so Roles is always Nothing here and the
                        ' minute accessors receive Nothing.
                        Roles = If(CountRoles, _comodMain.GetRolesCountedInWorkedHours(strPayGroup, False, True), Nothing)

                        ' The two row kinds produced for each staff member: message 572714 selects
                        ' rostered minutes and message 523266 selects paid minutes and wages in
                        ' FillGridView.
                        ReDim arrColumns(1)
                        arrColumns(0) = StringTable.StringTable.GetMessageText(572714)
                        arrColumns(1) = StringTable.StringTable.GetMessageText(523266)

                        GrossHours = New clHoursRoster

                        ' In grouping mode each department is processed on its own. A department
                        ' is included when the selection is empty or contains its code, and
                        ' GrossHours is refilled for that single department before each
                        ' FillGridView call.
                        If chkGroupByDept.Checked Then
                            If Depts.Items.Count > 0 Then
                                For deptIdx = 0 To Depts.Items.Count - 1
                                    DeptCode = Depts.Items.Keys(deptIdx)
                                    If Dept.Count = 0 OrElse Dept.Contains(DeptCode) Then
                                        DeptList = New List(Of String)
                                        DeptList.Add(DeptCode)
                                        GrossHours.FillFromPays(ThisSite, clStaffInfo, PayRates, DeptList, _comodFiles.GlobalSettings.Roster.SortPrintedRoster)
                                        ' WeekNo is carried between calls so the fortnight
                                        ' alternation continues across departments and timesheets
                                        ' of the same site; it restarts at 1 for each site.
                                        WeekNo = FillGridView(ThisSite, StaffInfo, arrColumns, dtFrom, dtTo, GrossHours, Roles, PayGroupName, datStartDate, ShowAsHours, WeekNo, DeptCode)
                                    End If
                                Next
                            End If
                        Else
                            GrossHours.FillFromPays(ThisSite, clStaffInfo, PayRates, Dept, _comodFiles.GlobalSettings.Roster.SortPrintedRoster)
                            WeekNo = FillGridView(ThisSite, StaffInfo, arrColumns, dtFrom, dtTo, GrossHours, Roles, PayGroupName, datStartDate, ShowAsHours, WeekNo, "")
                        End If
                    End If
                Next
            End If

            CompilerShims.RosterHelpers.UnlockForm(Nothing, myUserName, True, False)
        Next

        ' Runs on the merged table of all sites, so the fortnight total is computed after every
        ' week row is present.
        AddCombinedColumn(dtGrid)

        ' The sort only runs when there are rows; ToTable replaces dtGrid with a sorted copy.
        If dtGrid.Rows.Count > 0 Then
            dv = dtGrid.DefaultView
            dv.Sort = StringTable.StringTable.GetMessageText(572734)
            dtGrid = dv.ToTable()
        End If

        _comodLockForm.ForceReEnableControls(Nothing)

        ' Site and week-text columns become group and page-break levels; the department column is
        ' added as a third level only in grouping mode.
        col = GridActions.addColumn(StringTable.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        col.PageBreak = True
        col.GroupBy = True

        col = GridActions.addColumn(StringTable.StringTable.GetMessageText(494546), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        col.PageBreak = True
        col.GroupBy = True

        If chkGroupByDept.Checked Then
            col = GridActions.addColumn(StringTable.StringTable.GetMessageText(514438), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            col.PageBreak = True
            col.GroupBy = True
        End If

        ' The marker column written on totals rows is registered as private.
        GridActions.addColumn(StringTable.StringTable.GetMessageText(569798), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.ShowGrandTotal = True
        _ReportGroup.ShowGroups = True
        _ReportGroup.FilterRow = True

        TitleValuesChanged(Nothing, Nothing)    'Sets report title

        ' Globals are restored last, after all site loading in this method and in FillGridView has
        ' finished.
        CompilerShims.RosterHelpers.UnlockForm(Nothing, myUserName, True, False)
        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(savedSettings)
        _comodFiles.Access = _comodMain.Clone(savedAccess)

        Return dtGrid
    End Function

    ''' <summary>
    ''' Builds the title from the base report name plus the selected start and end values formatted
    ''' with message 17108 and joined by messages 550102 and 125730.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim EndDate As Date
        Dim StartDate As Date
        Dim ED As String
        Dim SD As String

        Dim rt As String = BaseReportName

        StartDate = _ucDateSel.dtpStart.Value
        SD = StartDate.ToString(StringTable.StringTable.GetMessageText(17108))
        EndDate = _ucDateSel.dtpEnd.Value
        ED = EndDate.ToString(StringTable.StringTable.GetMessageText(17108))

        rt = rt & StringTable.StringTable.GetMessageText(550102) & SD & StringTable.StringTable.GetMessageText(125730) & ED
        ReportTitle = rt
    End Sub

    ''' <summary>
    ''' Returns the first clock-times record whose dates fall in the given span, or a new empty
    ''' ClockTimes when there is none, so callers always receive an object.
    ''' </summary>
    Private Function GetTimesheetInDateRange(ByVal SiteInfo As clsSiteFiles, ByVal FromDate As Date, ByVal ToDate As Date) As ObsaTo.Core.ClockTimes
        Dim ClockTimesList As List(Of ObsaTo.Core.ClockTimes)
        Dim Result As ObsaTo.Core.ClockTimes
        Result = New ObsaTo.Core.ClockTimes
        ClockTimesList = SiteInfo.Site_ListOfClockTimes(FromDate, ToDate)
        If ClockTimesList.Count > 0 Then
            Result = ClockTimesList.Item(0)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Despite the name, this produces decimal hours: 90 minutes gives 1.5 before formatting. Zero
    ''' gives an empty string, which keeps empty cells blank and lets RemoveEmptyCols drop unused
    ''' columns.
    ''' </summary>
    Private Function ConvertToHHMM(ByVal Minutes As Integer) As String
        If Minutes = 0 Then
            Return ""
        Else
            Return Format(Minutes / 60.0, StringTable.StringTable.GetMessageText(17134))
        End If
    End Function

    ''' <summary>
    ''' Zero gives an empty string for the same reason as ConvertToHHMM.
    ''' </summary>
    Private Function ConvertToAmount(ByVal Value As Single) As String
        If Value = 0.0 Then
            Return ""
        Else
            Return Format(Value, StringTable.StringTable.GetMessageText(248076))
        End If
    End Function

    ''' <summary>
    ''' Emits rows for one site (and optionally one department) for each week of the timesheet that
    ''' overlaps the range: one pass for weekly rosters and two passes, at offsets 0 and 7, for
    ''' fortnightly ones. Each pass builds dtPays, adds a title row, staff rows and totals, then
    ''' merges the result into dtGrid. It returns the week number for the next call.
    ''' </summary>
    Private Function FillGridView(ByVal SiteCode As String, ByVal Staff As ObsaTo.Core.StaffList, ByVal arrColumns As String(), ByVal FromDate As Date, ByVal ToDate As Date, ByVal Hours As clHoursRoster, ByVal Roles As List(Of String), ByVal SiteName As String, ByVal TimeSheetDate As Date, ByVal ShowAsHours As Boolean, ByVal WeekNo As Integer, Optional ByVal Department As String = "") As Integer
        ' Per-day totals indexed by column number 0 to 13 (or 0 to 6). They persist across both
        ' week passes of this call, so second-week values land in slots 7 to 13.
        Dim arrHours(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) As Integer
        Dim arrPaid(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) As Single
        Dim arrPaidHours(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) As Integer
        Dim arrPaidAmount(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) As Single
        ' Week number at the start of the current pass. Each staff row resets WeekNo to it before
        ' applying the fortnight flip, so the flip happens once per pass rather than once per row.
        Dim LastWeekNo As Integer = WeekNo
        Dim HasDept As Boolean = Department <> ""
        Dim WeekOffset As Integer
        Dim WeekStart As Date
        Dim WeekEnd As Date
        Dim strFormat As String
        Dim strWeek As String
        Dim IsSecondWeek As Boolean
        Dim drTitle As DataRow
        Dim DayIdx As Integer
        Dim ColIdx As Integer
        Dim HoursIdx As Integer
        Dim ColName As String
        Dim DayDate As Date
        Dim RowIdx As Integer
        Dim ColumnIdx As Integer
        Dim StaffIdx As Integer
        Dim LocalSettings As clGarviDexSettings
        Dim LocalAccess As clAccess
        Dim SiteFiles As clsSiteFiles
        Dim StaffItem As ObsaTo.Core.StaffListItem
        Dim CanSeePay As Boolean
        Dim drStaff As DataRow
        Dim TotalColName As String
        Dim TotalMinutes As Integer
        Dim TotalPaid As Single
        Dim strTotalTime As String
        Dim strTotalPaid As String
        Dim intMinutes As Integer
        Dim sngPaid As Single
        Dim strTime As String
        Dim strPaid As String
        Dim HasValues As Boolean
        Dim MergeCols As String()

        WeekOffset = 0
        ' Example for fortnightly rosters: offsets 0 and 7 give weeks starting on TimeSheetDate
        ' and TimeSheetDate plus 7.
        While WeekOffset < If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)
            WeekStart = DateAdd(DateInterval.Day, WeekOffset, TimeSheetDate)
            WeekEnd = DateAdd(DateInterval.Day, 6, WeekStart)
            strFormat = StringTable.StringTable.GetMessageText(572846)
            strWeek = ""
            ' Decided from the week number on entry to the pass. A second week labels itself with
            ' the date seven days earlier and writes to columns 7 to 13.
            IsSecondWeek = WeekNo > 1 AndAlso _comodFiles.GarviDex.FortnightlyRoster
            If IsSecondWeek Then
                strWeek = Format(WeekStart.AddDays(-7), strFormat)
            Else
                strWeek = Format(WeekStart, strFormat)
            End If

            ' Same overlap test as for timesheets in GetData, applied to the seven-day week; weeks
            ' outside the range add nothing, and the week number is not flipped for them.
            If (WeekEnd >= ToDate And WeekStart <= ToDate) OrElse (WeekEnd <= ToDate And WeekEnd >= FromDate) Then
                MakeTempDataTablePerWk(WeekStart, WeekNo)

                ' The title row carries marker 572666 in the name column, which SetReportGridStyle
                ' shades. Its day cells hold the formatted date only for days inside the range, so
                ' out-of-range day columns stay empty.
                drTitle = dtPays.NewRow()
                drTitle(StringTable.StringTable.GetMessageText(29224)) = StringTable.StringTable.GetMessageText(572666)
                If HasDept Then
                    drTitle(StringTable.StringTable.GetMessageText(514438)) = Department
                End If
                drTitle(StringTable.StringTable.GetMessageText(178570)) = ""
                drTitle(StringTable.StringTable.GetMessageText(319492)) = SiteName
                drTitle(StringTable.StringTable.GetMessageText(494546)) = strWeek

                For DayIdx = 0 To 6
                    ColIdx = If(IsSecondWeek, DayIdx + 7, DayIdx)
                    ColName = StringTable.StringTable.GetMessageText(572680) & ColIdx & StringTable.StringTable.GetMessageText(16844)
                    DayDate = DateAdd(DateInterval.Day, DayIdx, WeekStart)
                    If DayDate >= FromDate And DayDate <= ToDate Then
                        drTitle(ColName) = Format(WeekStart.AddDays(DayIdx), StringTable.StringTable.GetMessageText(246070))
                    End If
                Next
                dtPays.Rows.Add(drTitle)

                ' Each staff row is visited once per row kind, so one staff member can produce a
                ' rostered row and a paid row.
                For RowIdx = 0 To Hours.Rows.Count - 1
                    For ColumnIdx = 0 To arrColumns.Count - 1
                        ' A row is skipped unless it has paid dollars, paid minutes or rostered
                        ' minutes somewhere.
                        If Hours.Rows(RowIdx).HasPaidDollars OrElse Hours.Rows(RowIdx).PaidMinutes(Roles) > 0 OrElse Hours.Rows(RowIdx).MinutesRostered(Roles) > 0 Then
                            StaffIdx = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(Staff, Hours.Rows(RowIdx).StaffCode, True)
                            ' Fresh clones are taken for each qualifying row so that loading site
                            ' files here leaves the global settings in place.
                            LocalSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
                            LocalAccess = _comodMain.Clone(_comodFiles.Access)
                            SiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, SiteCode, LocalSettings, LocalAccess)
                            StaffItem = SiteFiles.StaffRecord(Hours.Rows(RowIdx).StaffCode)

                            ' The row is kept when departments are not restricted, all are
                            ' accessible, or the employee belongs to an allowed department.
                            If Not SiteFiles.RestrictDepartments() OrElse SiteFiles.AllDepartmentsAccessible() OrElse SiteFiles.EmployeeInAllowedDepts(StaffItem) Then
                                CanSeePay = False
                                ' A staff code not found in the list leaves CanSeePay False, which
                                ' blanks its wages below.
                                If StaffIdx <> -1 Then
                                    CanSeePay = CompilerShims.RosterHelpers.CanViewStaffItem(Staff.Items(StaffIdx))
                                End If
                                ' Resets to the pass's starting week before the flip at the end of
                                ' this block.
                                WeekNo = LastWeekNo

                                drStaff = dtPays.NewRow()
                                drStaff(StringTable.StringTable.GetMessageText(29224)) = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.StaffName(SiteCode, Staff, False, _comodFiles.LocOpts.ShowSurnameLast, Hours.Rows(RowIdx).StaffCode, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, "", False, False)
                                If HasDept Then
                                    drStaff(StringTable.StringTable.GetMessageText(514438)) = Department
                                End If
                                drStaff(StringTable.StringTable.GetMessageText(178570)) = arrColumns(ColumnIdx)
                                drStaff(StringTable.StringTable.GetMessageText(319492)) = SiteName
                                drStaff(StringTable.StringTable.GetMessageText(494546)) = strWeek

                                ' The total column uses the reset week number, matching the column
                                ' MakeTempDataTablePerWk created for this pass.
                                TotalColName = StringTable.StringTable.GetMessageText(572694) & WeekNo
                                TotalMinutes = 0
                                TotalPaid = 0
                                strTotalTime = ""
                                strTotalPaid = ""

                                ' The day loop covers the seven days of the current week only.
                                For DayIdx = 0 To 6
                                    ColIdx = If(IsSecondWeek, DayIdx + 7, DayIdx)
                                    ' HoursIdx addresses the fortnight's day array, while ColIdx
                                    ' picks the output column. Example: second week of a
                                    ' fortnight, DayIdx 2 gives HoursIdx 9 and column 9.
                                    HoursIdx = DayIdx + WeekOffset
                                    ColName = StringTable.StringTable.GetMessageText(572680) & ColIdx & StringTable.StringTable.GetMessageText(16844)
                                    intMinutes = 0
                                    sngPaid = 0
                                    strTime = ""
                                    strPaid = ""
                                    DayDate = DateAdd(DateInterval.Day, DayIdx, WeekStart)
                                    If DayDate >= FromDate And DayDate <= ToDate Then
                                        With Hours.Rows(RowIdx)
                                            ' Rostered rows take rostered minutes. Paid rows take
                                            ' the day wage and count paid minutes only when the
                                            ' wage is positive; the wage is zeroed afterwards if
                                            ' the user may not see it or has chosen to hide it, so
                                            ' the hours stay visible.
                                            If arrColumns(ColumnIdx) = StringTable.StringTable.GetMessageText(572714) Then
                                                intMinutes = .Days(HoursIdx).RosteredMinutes(Roles)
                                            ElseIf arrColumns(ColumnIdx) = StringTable.StringTable.GetMessageText(523266) Then
                                                sngPaid = .Days(HoursIdx).TotalDayWage
                                                If sngPaid > 0 Then
                                                    intMinutes = .Days(HoursIdx).PaidMinutes(Roles)
                                                End If
                                                If Not CanSeePay Or Me.chkHidePaidValue.Checked Then sngPaid = 0
                                            End If

                                            ' In hours mode a cell shows decimal hours; otherwise
                                            ' it shows the day's time detail, and for paid rows
                                            ' only when a wage remains.
                                            If ShowAsHours Then
                                                strTime = ConvertToHHMM(intMinutes)
                                            ElseIf arrColumns(ColumnIdx) = StringTable.StringTable.GetMessageText(572714) Then
                                                strTime = .Days(HoursIdx).GetTimeDetail(False)
                                            ElseIf arrColumns(ColumnIdx) = StringTable.StringTable.GetMessageText(523266) AndAlso sngPaid > 0 Then
                                                strTime = .Days(HoursIdx).GetTimeDetail(True)
                                            End If

                                            strPaid = ConvertToAmount(sngPaid)
                                        End With

                                        TotalMinutes = TotalMinutes + intMinutes
                                        TotalPaid = TotalPaid + sngPaid
                                        ' Each cell is the time text and the amount text joined by
                                        ' message 4824; AddCombinedColumn later strips this
                                        ' separator to parse the values back.
                                        drStaff(ColName) = strTime & StringTable.StringTable.GetMessageText(4824) & strPaid

                                        ' Running day totals for the totals rows. Rostered rows
                                        ' add only minutes, because their wage stays zero.
                                        If arrColumns(ColumnIdx) = StringTable.StringTable.GetMessageText(572714) Then
                                            arrHours(ColIdx) += intMinutes
                                            arrPaid(ColIdx) += sngPaid
                                        ElseIf arrColumns(ColumnIdx) = StringTable.StringTable.GetMessageText(523266) Then
                                            arrPaidHours(ColIdx) += intMinutes
                                            arrPaidAmount(ColIdx) += sngPaid
                                        End If
                                    End If
                                Next

                                strTotalTime = ConvertToHHMM(TotalMinutes)
                                strTotalPaid = ConvertToAmount(TotalPaid)
                                drStaff(TotalColName) = strTotalTime & StringTable.StringTable.GetMessageText(4824) & strTotalPaid

                                ' The row is added only if one of its seven days has a wage,
                                ' rostered minutes or paid minutes. This check is not limited to
                                ' the date range.
                                HasValues = False
                                For DayIdx = 0 To 6
                                    HoursIdx = DayIdx + WeekOffset
                                    With Hours.Rows(RowIdx)
                                        If .Days(HoursIdx).TotalDayWage > 0 OrElse .Days(HoursIdx).RosteredMinutes(Roles) > 0 OrElse .Days(HoursIdx).PaidMinutes(Roles) > 0 Then
                                            HasValues = True
                                            Exit For
                                        End If
                                    End With
                                Next
                                If HasValues Then
                                    dtPays.Rows.Add(drStaff)
                                End If

                                ' Flips 1 to 2 or 2 to 1. The flip happens for every staff row
                                ' that passes the department check, even when the row itself is
                                ' not added.
                                If _comodFiles.GarviDex.FortnightlyRoster Then
                                    WeekNo = WeekNo + If(WeekNo > 1, -1, 1)
                                End If
                            End If
                        End If
                    Next
                Next

                ' One totals row per row kind, built from the matching pair of day arrays.
                For ColumnIdx = 0 To arrColumns.Count - 1
                    If arrColumns(ColumnIdx) = StringTable.StringTable.GetMessageText(572714) Then
                        AddTotalsRow(dtPays, arrColumns(ColumnIdx), SiteName, strWeek, arrHours, arrPaid, Department)
                    ElseIf arrColumns(ColumnIdx) = StringTable.StringTable.GetMessageText(523266) Then
                        AddTotalsRow(dtPays, arrColumns(ColumnIdx), SiteName, strWeek, arrPaidHours, arrPaidAmount, Department)
                    End If
                Next

                ' Removes day columns outside the range and any column left blank, so the merge
                ' only brings in columns that hold data.
                RemoveEmptyCols(dtPays)

                ' Key columns for MergeTableData: site, week text, name, department when present,
                ' and row kind; the array has four or five entries to match.
                ReDim MergeCols(If(HasDept, 4, 3))
                MergeCols(0) = StringTable.StringTable.GetMessageText(319492)
                MergeCols(1) = StringTable.StringTable.GetMessageText(494546)
                MergeCols(2) = StringTable.StringTable.GetMessageText(29224)
                If HasDept Then
                    MergeCols(3) = StringTable.StringTable.GetMessageText(514438)
                    MergeCols(4) = StringTable.StringTable.GetMessageText(178570)
                Else
                    MergeCols(3) = StringTable.StringTable.GetMessageText(178570)
                End If

                CompilerShims.RosterHelpers.MergeTableData(dtGrid, dtPays, MergeCols, MergeCols)
            End If

            ' Carries the flipped number into the next week pass, so the second pass of a
            ' fortnight uses columns 7 to 13.
            LastWeekNo = WeekNo
            WeekOffset = WeekOffset + 7
        End While

        Return WeekNo
    End Function

    ''' <summary>
    ''' Appends one totals row for a row kind. It marks the name column with message 432588 and the
    ''' marker column with message 572924, writes per-day sums for the day columns present in the
    ''' table, and fills the two week-total columns looked up by messages 572880 and 572902 when
    ''' they exist.
    ''' </summary>
    Private Sub AddTotalsRow(ByVal Table As DataTable, ByVal ColumnType As String, ByVal SiteName As String, ByVal WeekText As String, ByVal Minutes As Integer(), ByVal Paid As Single(), Optional ByVal Department As String = "")
        Dim Wk1Minutes As Integer
        Dim Wk2Minutes As Integer
        Dim Wk1Paid As Single
        Dim Wk2Paid As Single
        Dim strWk1Time As String
        Dim strWk2Time As String
        Dim strWk1Paid As String
        Dim strWk2Paid As String
        Dim Wk1Col As String
        Dim Wk2Col As String
        Dim drTotal As DataRow
        Dim LastDay As Integer
        Dim DayIdx As Integer
        Dim ColName As String
        Dim intMinutes As Integer
        Dim sngPaid As Single
        Dim strTime As String
        Dim strPaid As String

        Wk1Minutes = 0
        Wk2Minutes = 0
        Wk1Paid = 0
        Wk2Paid = 0
        strWk1Time = ""
        strWk2Time = ""
        strWk1Paid = ""
        strWk2Paid = ""
        ' These two names are resolved from messages here, not built from the week number as in
        ' MakeTempDataTablePerWk.
        Wk1Col = StringTable.StringTable.GetMessageText(572880)
        Wk2Col = StringTable.StringTable.GetMessageText(572902)

        drTotal = Table.NewRow()
        drTotal(StringTable.StringTable.GetMessageText(29224)) = StringTable.StringTable.GetMessageText(432588)
        If Department <> "" Then
            drTotal(StringTable.StringTable.GetMessageText(514438)) = Department
        End If
        drTotal(StringTable.StringTable.GetMessageText(178570)) = ColumnType
        drTotal(StringTable.StringTable.GetMessageText(319492)) = SiteName
        drTotal(StringTable.StringTable.GetMessageText(494546)) = WeekText
        drTotal(StringTable.StringTable.GetMessageText(569798)) = StringTable.StringTable.GetMessageText(572924)

        ' Walks every slot of the day arrays, including slots whose columns this week's table
        ' lacks, so the week sums cover the whole array.
        LastDay = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

        For DayIdx = 0 To LastDay
            ColName = StringTable.StringTable.GetMessageText(572680) & DayIdx & StringTable.StringTable.GetMessageText(16844)
            intMinutes = 0
            sngPaid = 0
            strTime = ""
            strPaid = ""
            intMinutes = Minutes(DayIdx)
            sngPaid = Paid(DayIdx)
            strTime = ConvertToHHMM(intMinutes)
            strPaid = ConvertToAmount(sngPaid)
            ' Slots 0 to 6 are summed as week 1 and slots 7 to 13 as week 2.
            If DayIdx < 7 Then
                Wk1Minutes = Wk1Minutes + intMinutes
                Wk1Paid = Wk1Paid + sngPaid
            Else
                Wk2Minutes = Wk2Minutes + intMinutes
                Wk2Paid = Wk2Paid + sngPaid
            End If
            ' A day cell is written only when its column exists and there are minutes; an amount
            ' with zero minutes is not shown in the day cell.
            If Table.Columns.Contains(ColName) Then
                If strTime <> "" Then
                    drTotal(ColName) = strTime & StringTable.StringTable.GetMessageText(4824) & strPaid
                End If
            End If
        Next

        strWk1Time = ConvertToHHMM(Wk1Minutes)
        strWk1Paid = ConvertToAmount(Wk1Paid)
        strWk2Time = ConvertToHHMM(Wk2Minutes)
        strWk2Paid = ConvertToAmount(Wk2Paid)

        ' Each week total is written only if that column exists in this table.
        If Table.Columns.Contains(Wk1Col) Then
            drTotal(Wk1Col) = strWk1Time & StringTable.StringTable.GetMessageText(4824) & strWk1Paid
        End If
        If Table.Columns.Contains(Wk2Col) Then
            drTotal(Wk2Col) = strWk2Time & StringTable.StringTable.GetMessageText(4824) & strWk2Paid
        End If

        Table.Rows.Add(drTotal)
    End Sub

    ''' <summary>
    ''' When a second-week total column exists, adds a combined column holding week 1 plus week 2
    ''' for every row. Otherwise the week 1 total column is recaptioned with the combined caption.
    ''' </summary>
    Private Sub AddCombinedColumn(ByVal Table As DataTable)
        Dim Wk1Col As String
        Dim Wk2Col As String
        Dim dcCombined As DataColumn
        Dim strWk1 As String
        Dim strWk2 As String
        Dim arrWk1 As String()
        Dim arrWk2 As String()
        Dim Wk1Hours As Single
        Dim Wk1Paid As Single
        Dim Wk2Hours As Single
        Dim Wk2Paid As Single
        Dim TotalHours As Single
        Dim TotalPaid As Single

        Wk1Col = StringTable.StringTable.GetMessageText(572880)
        Wk2Col = StringTable.StringTable.GetMessageText(572902)

        ' Only fortnightly data produces the week 2 column, so weekly reports take the Else
        ' branch.
        If Table.Columns.Contains(Wk2Col) Then
            dcCombined = New DataColumn
            dcCombined.ColumnName = StringTable.StringTable.GetMessageText(181262)
            dcCombined.DataType = GetType(String)
            dcCombined.Caption = StringTable.StringTable.GetMessageText(181262)
            Table.Columns.Add(dcCombined)
            If Not GridReportCols.Contains(dcCombined.ColumnName) Then
                GridReportCols.Add(dcCombined.ColumnName)
            End If

            ' Rows whose name column equals message 131624 are skipped and get no combined value.
            For Each dr As DataRow In Table.Rows
                If dr(StringTable.StringTable.GetMessageText(29224)).ToString = StringTable.StringTable.GetMessageText(131624) Then Continue For

                ' Example: after the separator is removed, week texts of 7.5$120 and 2.5$40 split
                ' into hours and amount parts, giving 10 hours and 160. The result is stored as
                ' ConvertToHHMM(600) joined with ConvertToAmount(160).
                strWk1 = dr(Wk1Col).ToString.Replace(StringTable.StringTable.GetMessageText(4824), "")
                strWk2 = dr(Wk2Col).ToString.Replace(StringTable.StringTable.GetMessageText(4824), "")
                arrWk1 = strWk1.Split("$"c)
                arrWk2 = strWk2.Split("$"c)

                ' An empty hours part counts as zero, and a missing amount part leaves the paid
                ' value at zero, so blank cells and hours-only text both parse.
                Wk1Hours = CSng(If(arrWk1(0) = "", 0, CDbl(arrWk1(0))))
                Wk1Paid = 0
                If arrWk1.Count > 1 Then
                    Wk1Paid = CSng(If(arrWk1(1) = "", 0, CDbl(arrWk1(1))))
                End If

                Wk2Hours = CSng(If(arrWk2(0) = "", 0, CDbl(arrWk2(0))))
                Wk2Paid = 0
                If arrWk2.Count > 1 Then
                    Wk2Paid = CSng(If(arrWk2(1) = "", 0, CDbl(arrWk2(1))))
                End If

                TotalHours = 0
                TotalPaid = 0
                TotalHours = Wk1Hours + Wk2Hours
                TotalPaid = Wk1Paid + Wk2Paid

                ' Hours are converted back to minutes so ConvertToHHMM can format them the same
                ' way as every other cell.
                dr(dcCombined.ColumnName) = ConvertToHHMM(CInt(TotalHours * 60)) & StringTable.StringTable.GetMessageText(4824) & ConvertToAmount(TotalPaid)
            Next
        Else
            ' With no second week, the week 1 total already is the whole period and only needs the
            ' combined caption.
            If Table.Columns.Contains(Wk1Col) Then
                Table.Columns(Wk1Col).Caption = StringTable.StringTable.GetMessageText(181262)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops every column in which all rows give an empty string; DBNull values count as empty. A
    ''' table with no rows loses all its columns.
    ''' </summary>
    Public Sub RemoveEmptyCols(ByVal dt As System.Data.DataTable)
        Dim c As Integer
        Dim hasEmptyColumn As Boolean
        Dim RowIndex As Integer
        Dim ColumnName As String

        ' Walks backwards so that RemoveAt does not shift the columns still to be checked.
        For c = dt.Columns.Count - 1 To 0 Step -1
            ' Check for empty column
            hasEmptyColumn = True
            ColumnName = dt.Columns(c).ColumnName
            ' Stops at the first non-empty value, since one is enough to keep the column.
            For RowIndex = 0 To dt.Rows.Count - 1
                If dt.Rows(RowIndex).Item(ColumnName).ToString <> "" Then
                    hasEmptyColumn = False
                    Exit For
                End If
            Next
            If hasEmptyColumn Then dt.Columns.RemoveAt(c)
        Next c
    End Sub

End Class
End Namespace
