' Collects options for a job costing report and turns them into a report DataTable. LoadSteps
' hosts the site, date range, department, role and staff selectors as steps and wires their change
' events so a new site selection flows on to the period, department and staff selectors.
' ValidTabInfo checks each step. GetData builds a clRGJobCosting.JobCostingSettings from the
' controls, which also loads every selected site's data, then runs clRGJobCosting and configures
' the grid columns. After the grid loads, GridLoadCompleted and FixHeadings tidy its columns and
' headings, while Viewmode decides which timesheet options are offered and which period source is
' used.
Imports C1.Win.C1FlexGrid
Imports WelroDex.clGlobalFiles
Imports WelroDex.Cloud.Session

Namespace WelroDex
Public Class frmRGJobCosting

    ''' <summary>
    ''' Used as the ReportID in the Load handler.
    ''' </summary>
    Private ReportName As String = "Job Costing"
    ''' <summary>
    ''' Plain title; TitleValuesChanged builds the full title from it by appending the selected
    ''' period.
    ''' </summary>
    Private BaseReportName As String = "Job Costing"
    Private Utl As New Utils
    ''' <summary>
    ''' The selector forms are created with this form and added as step collectors in LoadSteps, so
    ''' their selections last for the life of the form.
    ''' </summary>
    Public SRSites As New frmRGSiteListSelection
    Public SrPeriodSel As New frmRGDateRangeOrPeriodSelection
    Public SrDepts As New frmRGDeptSelection
    Public SrRoles As New frmRGRoleSelection
    Public SrStaffSel As New frmRGStaffSelection
    ''' <summary>
    ''' Holds the table from the most recent GetData run.
    ''' </summary>
    Public TimeSheetDT As New DataTable
    ''' <summary>
    ''' Backing field for Viewmode. Writing it directly skips the checkbox updates made by the
    ''' property setter.
    ''' </summary>
    Friend _viewMode As eViewMode = eViewMode.Timesheet

    ''' <summary>
    ''' GetJobCostingSettings casts these values to clRGJobCosting.eViewMode, so the numbers have to
    ''' match that enum.
    ''' </summary>
    Public Enum eViewMode
        Timesheet = 0
        Roster = 1
    End Enum

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Property Viewmode As eViewMode
        Get
            Return _viewMode
        End Get
        Set(ByVal value As eViewMode)
            _viewMode = value
            ' In Roster mode the incomplete-timesheet and backfill options are hidden and cleared,
            ' so hidden options cannot feed true values into the settings.
            chkIncludeIncompleteTS.Visible = Not (Viewmode = eViewMode.Roster)
            chkBackfillFromRoster.Visible = Not (Viewmode = eViewMode.Roster)
            If Viewmode = eViewMode.Roster Then
                chkIncludeIncompleteTS.Checked = False
                chkBackfillFromRoster.Checked = False
            End If
        End Set
    End Property

    Private Sub frmRGJobCosting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loading is cleared again before FormOptions runs, so the checkbox changes FormOptions
        ' makes happen with the flag off.
        Loading = True
        Me.ReportID = ReportName
        ReportTitle = BaseReportName
        Me.DoNotDatabind = True
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Loading = False
        Call FormOptions()
    End Sub

    ''' <summary>
    ''' Attached to TabSelectionChanged in LoadSteps. Page 1 is the Preferences step, so permissions
    ''' and payroll options are reapplied whenever the user opens it.
    ''' </summary>
    Public Sub TabChanged(ByVal SelectSelectedTabIndexedPageID As Integer)
        If SelectSelectedTabIndexedPageID = 1 Then
            FormOptions()
        End If
    End Sub

    ''' <summary>
    ''' Applies permission and payroll-bureau rules to the preference checkboxes.
    ''' </summary>
    Private Sub FormOptions()
        ' Without SEE_FINANCIALS the paid-values option is disabled and forced off, so
        ' ColumnHeadings adds no Paid columns and showPaidValues is sent as False.
        chkShowPaidValues.Enabled = _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS)
        If chkShowPaidValues.Enabled = False Then
            chkShowPaidValues.Checked = False
        End If

        ' The first and third branches are the same: site timesheets are forced on and hidden, the
        ' non-payroll option is offered unchecked, and payroll staff stay included. Only a
        ' location that is itself the payroll bureau lets the user choose site timesheets. Setting
        ' chkUseSitetimeSheet.Checked fires its CheckedChanged handler when the value changes, and
        ' that handler makes the box visible. The Visible = False on the next line must come after
        ' it, or the box would stay shown.
        If Not _comodFiles.GarviDex.CentralisedPayrollBureau Then
            chkUseSitetimeSheet.Checked = True
            chkUseSitetimeSheet.Visible = False
            chkNonPayrollStaff.Visible = True
            chkNonPayrollStaff.Checked = False
            chkIncludePayrollStaff.Visible = False
            chkIncludePayrollStaff.Checked = True
        Else
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                chkUseSitetimeSheet.Visible = True
                chkNonPayrollStaff.Visible = False
                chkNonPayrollStaff.Checked = False
                chkIncludePayrollStaff.Visible = False
                chkIncludePayrollStaff.Checked = True
            Else
                chkUseSitetimeSheet.Checked = True
                chkUseSitetimeSheet.Visible = False
                chkNonPayrollStaff.Visible = True
                chkNonPayrollStaff.Checked = False
                chkIncludePayrollStaff.Visible = False
                chkIncludePayrollStaff.Checked = True
            End If
        End If

        ' Re-sets Roster mode so the timesheet-only checkboxes stay hidden after the settings
        ' above.
        If chkUseRoster.Checked Then
            Viewmode = eViewMode.Roster
        End If
    End Sub

    ''' <summary>
    ''' The non-payroll and payroll staff options are shown only while site timesheets are used, and
    ''' they are reset to non-payroll off and payroll on each time. FormOptions overrides these
    ''' visibilities straight after setting Checked.
    ''' </summary>
    Private Sub chkUseSitetimeSheet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseSitetimeSheet.CheckedChanged
        chkUseSitetimeSheet.Visible = True
        chkNonPayrollStaff.Visible = chkUseSitetimeSheet.Checked
        chkNonPayrollStaff.Checked = False
        chkIncludePayrollStaff.Visible = chkUseSitetimeSheet.Checked
        chkIncludePayrollStaff.Checked = True
    End Sub

    ''' <summary>
    ''' Step indices 0 to 5 set the wizard order: sites, preferences, date range, departments,
    ''' roles, staff.
    ''' </summary>
    Public Overrides Sub LoadSteps()
        Dim main As Integer
        main = -1

        main = AddStep("Filter", "Options", 0, Nothing)
        AddCollectorToStep(main, SRSites, DockStyle.Fill)

        main = AddStep("Preferences", "Set Preferences", 1, tpPreferences)

        main = AddStep("Date Range", "Select Date Type", 2, Nothing)
        ' The period source starts as Timesheet. Loadperiods later switches it to Roster or
        ' Submitted depending on the view mode and the incomplete-timesheet option.
        SrPeriodSel(True) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
        AddCollectorToStep(main, SrPeriodSel, DockStyle.Fill)

        main = AddStep(StringTable.StringTable.GetMessageText(531172), StringTable.StringTable.GetMessageText(566060), 3, Nothing)
        AddCollectorToStep(main, SrDepts, DockStyle.Fill)

        main = AddStep(StringTable.StringTable.GetMessageText(531676), StringTable.StringTable.GetMessageText(566150), 4, Nothing)
        AddCollectorToStep(main, SrRoles, DockStyle.Fill)

        main = AddStep(StringTable.StringTable.GetMessageText(552512), CompilerShims.RosterHelpers.GetListItemText(CType(2, CompilerShims.RosterHelpers.ListIndex)), 5, Nothing)
        AddCollectorToStep(main, SrStaffSel, DockStyle.Fill)
        SrStaffSel.chkMatchbyText.Visible = True

        ' Site changes fan out through SiteGridChanged, so other selectors refresh their lists
        ' from the current site selection.
        AddHandler SrStaffSel.ucchkSelStaff.CheckedChanged, AddressOf StaffSelCheckedChanged

        AddHandler SRSites.GridSelectionChanged, AddressOf SiteGridChanged

        AddHandler SrDepts.ucchkSelDept.CheckedChanged, AddressOf DeptSelCheckedChanged
        AddHandler SrDepts.GridSelectionChanged, AddressOf DeptGridChanged

        AddHandler SrRoles.ucchkSelRole.CheckedChanged, AddressOf RoleSelCheckedChanged

        ' FixHeadings runs each time the report grid is ready.
        AddHandler ReportReady, AddressOf FixHeadings

        AddHandler _ReportGroup.GroupsChanged, AddressOf GroupsChanged

        ' Loadperiods takes no arguments, but VB's relaxed delegate conversion lets it handle
        ' CheckedChanged. Toggling the box switches the period source between Submitted and
        ' Timesheet.
        AddHandler chkIncludeIncompleteTS.CheckedChanged, AddressOf Loadperiods

        AddHandler Me.TabSelectionChanged, AddressOf TabChanged
    End Sub

    ''' <summary>
    ''' The department list is always passed to the staff selector. The site list is pushed only
    ''' when ucchkSelStaff(False) is true, and UpdateNeeded keeps that result for later.
    ''' </summary>
    Private Sub StaffSelCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SrStaffSel.DeptList = SrDepts.SelectedDept
        SrStaffSel.UpdateNeeded = SrStaffSel.ucchkSelStaff(False)
        If SrStaffSel.UpdateNeeded Then
            SrStaffSel.SiteList = SRSites.SelectedSitesGarviDexList
        Else
            Return
        End If
    End Sub
    ''' <summary>
    ''' The staff selector's department list is updated only when staff selection is active.
    ''' </summary>
    Private Sub DeptGridChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SrStaffSel.UpdateNeeded = SrStaffSel.ucchkSelStaff(False)
        If SrStaffSel.UpdateNeeded Then
            SrStaffSel.DeptList = SrDepts.SelectedDept
        Else
            Return
        End If
    End Sub
    ''' <summary>
    ''' A change in groups changes how many leading columns are group columns, so the blank-column
    ''' pass runs again.
    ''' </summary>
    Public Sub GroupsChanged(ByVal Sender As Object, ByVal NewGroupsAsCSV As String)
        Call GridLoadCompleted(Sender, Nothing)
    End Sub


    ''' <summary>
    ''' Hides value columns with no content in any data row when chkRemoveBlankColumns is checked.
    ''' Columns before GroupCount are never touched.
    ''' </summary>
    Private Sub GridLoadCompleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GridLoaded
        Dim GroupCount As Integer
        Dim IsBlank As Boolean
        Dim cellValue As Object

        ' For example, Groups "Site,Department" gives 2, so columns 0 and 1 are skipped. Splitting
        ' an empty string still gives one element, so column 0 is always skipped.
        GroupCount = _ReportGroup.Groups.Split(","c).ToList.Count

        If chkRemoveBlankColumns.Checked Then
            For ColCounter As Integer = GroupCount To ReportGrid.Cols.Count - 1
                IsBlank = True
                ' Only visible columns are checked, so a column this method has hidden is not
                ' looked at again on a later pass.
                If ReportGrid.Cols(ColCounter).Visible Then
                    For RowCounter As Integer = ReportGrid.Rows.Fixed To ReportGrid.Rows.Count - 1
                        ' Node rows hold group headers and subtotals, so only detail rows decide
                        ' whether a column is blank.
                        If Not ReportGrid.Rows(RowCounter).IsNode Then
                            Try
                                ' Taken together, the checks below mark a cell as non-blank when
                                ' it is not DBNull and its text form is not empty. A column of
                                ' zeros shows "0" and so stays visible.
                                If IsDBNull(ReportGrid(RowCounter, ColCounter)) = False Then
                                    cellValue = ReportGrid(RowCounter, ColCounter)
                                    If cellValue IsNot Nothing Then
                                        If cellValue.ToString = "" Then
                                            If Not String.IsNullOrEmpty(CStr(ReportGrid(RowCounter, ColCounter))) Then
                                                If cellValue.ToString <> "" Then
                                                    IsBlank = False
                                                End If
                                            End If
                                        Else
                                            IsBlank = False
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            ' The first non-blank cell settles the column, so the rest of its rows
                            ' are skipped.
                            If Not IsBlank Then
                                Exit For
                            End If
                        End If
                    Next
                    ReportGrid.Cols(ColCounter).Visible = Not IsBlank
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Centres the fixed-row text, sets the Department and Role captions, then updates header-row
    ''' cells through late-bound member calls whose member names come from StringTable. Any
    ''' exception ends this work early, but ApplyReportGridActions still runs because it sits after
    ''' the Try.
    ''' </summary>
    Public Sub FixHeadings()
        Dim fg As C1.Win.C1FlexGrid.C1FlexGrid
        Try
            fg = ReportGrid
            fg.Styles.Fixed.TextAlign = TextAlignEnum.CenterTop
            ' When job numbers are shown, both captions are set whatever the department and role
            ' options are. Looking up a column name that is not in the grid throws and ends the
            ' Try.
            If chkShowJobNumber.Checked Then
                ReportGrid.Cols("Department").Caption = "Department"
                ReportGrid.Cols("Role").Caption = "Role"
            Else
                If chkDept.Checked Then
                    ReportGrid.Cols("Department").Caption = "Department"
                End If
                If chkRole.Checked Then
                    ReportGrid.Cols("Role").Caption = "Role"
                End If
            End If
            For ColCounter As Integer = 0 To fg.Cols.Count - 1
                ' A header cell is replaced only when the first late-bound Boolean read on it
                ' returns True. Row 0 is then resized to fit the new text.
                If fg(0, ColCounter) IsNot Nothing AndAlso CBool(CallByName(fg(0, ColCounter), StringTable.StringTable.GetMessageText(25228), CallType.Get, StringTable.StringTable.GetMessageText(25222))) Then
                    fg(0, ColCounter) = CallByName(fg(0, ColCounter), StringTable.StringTable.GetMessageText(325658), CallType.Get, StringTable.StringTable.GetMessageText(25222), StringTable.StringTable.GetMessageText(12150))
                    fg.AutoSizeRow(0)
                End If
            Next
        Catch ex As Exception
        End Try
        ApplyReportGridActions()
    End Sub

    ''' <summary>
    ''' Same pattern as the staff selector: the department list is refreshed only when department
    ''' selection is active.
    ''' </summary>
    Private Sub DeptSelCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SrDepts.UpdateNeeded = SrDepts.ucchkSelDept(False)
        If SrDepts.UpdateNeeded Then
            SrDepts.SiteList = SRSites.SelectedSitesGarviDexList
        Else
            Return
        End If
    End Sub
    ''' <summary>
    ''' The role list is refreshed from the selected sites only when role selection is active.
    ''' </summary>
    Private Sub RoleSelCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SrRoles.UpdateNeeded = SrRoles.ucchkSelRole(False)
        If SrRoles.UpdateNeeded Then
            SrRoles.SiteList = SRSites.SelectedSitesGarviDexList
        Else
            Return
        End If
    End Sub
    ''' <summary>
    ''' SRSites(False) gives the selected-site count, the same value ValidTabInfo tests against 0
    ''' and GetJobCostingSettings loops over. The period picker is offered only for exactly one
    ''' site. With two sites ShowPeriodSel turns off and only the date range remains.
    ''' </summary>
    Public Sub Loadperiods()
        If SRSites(False) = 1 Then
            SrPeriodSel.ShowPeriodSel = True
            SrPeriodSel.SiteList = SRSites.SelectedSitesGarviDexList
            ' Roster mode reads periods from rosters. Otherwise incomplete timesheets switch the
            ' source to Submitted, and the default is Timesheet.
            If Viewmode = eViewMode.Roster Then
                SrPeriodSel(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster
            Else
                If chkIncludeIncompleteTS.Checked Then
                    If SrPeriodSel(False) <> frmRGDateRangeOrPeriodSelection.ePeriodSource.Submitted Then
                        SrPeriodSel(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Submitted
                    End If
                Else
                    SrPeriodSel(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
                End If
            End If
        Else
            SrPeriodSel.ShowPeriodSel = False
        End If
    End Sub
    ''' <summary>
    ''' Periods are refreshed first, then departments, then staff. StaffSelCheckedChanged reads
    ''' SrDepts.SelectedDept, so departments have to be updated before it.
    ''' </summary>
    Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Call Loadperiods()
        DeptSelCheckedChanged(sender, e)
        StaffSelCheckedChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Checks one tab: 0 needs at least one site, 1 needs start not after end, 2 and 3 need at
    ''' least one department or role when that selection is active. Errors are joined using the
    ''' StringTable separator and shown in one message.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim ValidReport As Boolean
        Dim res As String
        Dim CheckingProgress As Form
        Dim errors As List(Of String)
        ValidReport = True
        errors = New List(Of String)
        Select Case TabIndex
            Case 0
                If SRSites(False) = 0 Then
                    errors.Add(StringTable.StringTable.GetMessageText(549002))
                    ValidReport = False
                End If
            Case 1
                ' Equal start and end dates pass; only a start later than the end fails.
                ValidReport = (System.DateTime.Compare(SrPeriodSel.dtpStart.Value, SrPeriodSel.dtpEnd.Value) <= 0)
                If Not ValidReport Then
                    errors.Add(StringTable.StringTable.GetMessageText(549072))
                    ValidReport = False
                End If
            Case 2
                If SrDepts.ucchkSelDept(False) Then
                    If SrDepts.SelectedDept.Count = 0 Then
                        errors.Add("Departments")
                        ValidReport = False
                    End If
                End If
            Case 3
                If SrRoles.ucchkSelRole(False) Then
                    If SrRoles.SelectedRole.Count = 0 Then
                        errors.Add("Roles")
                        ValidReport = False
                    End If
                End If
        End Select
        ' The result comes only from the collected errors, overriding the earlier assignments.
        ValidReport = errors.Count = 0
        If ValidReport Then
            ' Selectors marked UpdateNeeded reload their site lists inside a modal ProgressDlg.
            ' The form is disabled while the dialog runs and re-enabled after it is disposed.
            If SrDepts.UpdateNeeded Then
                Call EnableMe(False)
                CheckingProgress = New ProgressDlg("Validating Report", Function()
                                                                            SrDepts.SiteList = SRSites.SelectedSitesGarviDexList
                                                                            Return True
                                                                        End Function, True)
                Helpers2.SkinModule.SkinFormAndFitScreen(CheckingProgress, True)
                CheckingProgress.ShowDialog()
                CheckingProgress.Dispose()
                Call EnableMe(True)
            End If
            If SrRoles.UpdateNeeded Then
                Call EnableMe(False)
                CheckingProgress = New ProgressDlg("Validating Report", Function()
                                                                            SrRoles.SiteList = SRSites.SelectedSitesGarviDexList
                                                                            Return True
                                                                        End Function, True)
                Helpers2.SkinModule.SkinFormAndFitScreen(CheckingProgress, True)
                CheckingProgress.ShowDialog()
                CheckingProgress.Dispose()
                Call EnableMe(True)
            End If
        End If
        res = ""
        For Each errorText As String In errors
            res = res & errorText & StringTable.StringTable.GetMessageText(30732)
        Next
        If res <> "" Then
            Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, res, MsgBoxStyle.Exclamation, Nothing)
        End If
        Return ValidReport

    End Function

#Region "Data Retrieval"
    ''' <summary>
    ''' The report base calls this to get the table. The result is kept in TimeSheetDT.
    ''' </summary>
    Public Overrides Function GetData() As System.Data.DataTable
        TimeSheetDT = GetJobCostingData()
        Return TimeSheetDT
    End Function

    ''' <summary>
    ''' Forwards clRGJobCosting progress events to the form's progress display.
    ''' </summary>
    Private Sub ReportProgress(ByVal curValue As Long, ByVal maxValue As Long, Optional ByVal text As String = "")
        ShowProgress(curValue, maxValue, text)
    End Sub

    ''' <summary>
    ''' Building the settings also loads every selected site's data, so this is the slow step. The
    ''' progress handler is attached only while the table is populated.
    ''' </summary>
    Private Function GetJobCostingData() As DataTable
        Dim Settings As clRGJobCosting.JobCostingSettings
        Settings = GetJobCostingSettings()
        Dim J As New clRGJobCosting(Settings)
        AddHandler J.ProgressUpdated, AddressOf ReportProgress
        TimeSheetDT = J.PopulateReportGeneratorDatatable(True)
        RemoveHandler J.ProgressUpdated, AddressOf ReportProgress

        ' Columns are configured against the new table, so Paid columns appear only when the table
        ' contains them. The title is then rebuilt for the current dates.
        ColumnHeadings(TimeSheetDT, J.listOfColumnHeadings)
        TitleValuesChanged(Nothing, Nothing)
        Return TimeSheetDT
    End Function

    Public Overridable Sub MakeDataTable()

    End Sub

    ''' <summary>
    ''' Defines the grid layout in display order. Unless IsCustom is set, existing column settings
    ''' are cleared first. Optional columns that are switched off are still added, but hidden and
    ''' private.
    ''' </summary>
    Private Sub ColumnHeadings(ByVal dt As DataTable, ByVal listofColumnHeadings As SortedList(Of String, String))

        Dim Col As clGRidActions.ClColumnProperties
        ' A custom layout keeps its existing columns, and the calls below add to them or adjust
        ' them.
        If IsCustom = False Then
            GridActions.ResetCols()
        End If
        Col = GridActions.addColumn("Index", True)
        Col.PageBreak = True
        Col.GroupBy = True
        If chkDept.Checked = True Then
            GridActions.addColumn("Department", True).GroupBy = True
        Else
            GridActions.addColumn("Department", True).GroupBy = False
        End If
        If chkRole.Checked = True Then
            GridActions.addColumn("Role", True).GroupBy = True
        Else
            GridActions.addColumn("Role", True).GroupBy = False
        End If

        Col = GridActions.addColumn("Site", True)
        Col.PageBreak = 0
        Col.GroupBy = True
        If chkShowPayGroup.Checked = True Then
            Col = GridActions.addColumn("PayGroup", True)
            Col.PageBreak = 0
            Col.GroupBy = True
        Else
            Col = GridActions.addColumn("PayGroup", True)
            Col.Visible = False
            Col.IsPrivate = True
        End If

        Col = GridActions.addColumn("Payclass", True)
        Col.PageBreak = 0
        Col.GroupBy = True

        If chkShowPayrollCode.Checked = True Then
            Col = GridActions.addColumn("Payroll Code", True)
            Col.PageBreak = 0
            Col.GroupBy = 0
        Else
            Col = GridActions.addColumn("Payroll Code", True)
            Col.Visible = False
            Col.IsPrivate = True
        End If

        Col = GridActions.addColumn("BSB_ACC", True)
        Col.PageBreak = 0
        Col.Visible = True
        Col.IsPrivate = 0

        Col = GridActions.addColumn("Surname,Firstname", True)
        Col.ColumnFormat = "PartPersonName"
        Col.PageBreak = 0
        Col.GroupBy = True
        Col.Visible = True
        Col.IsPrivate = 0
        Col = GridActions.addColumn("Payclass", True)
        Col.PageBreak = 0
        Col.GroupBy = True

        Col = GridActions.addColumn("EmpIDX", True)
        Col.Visible = False
        Col.IsPrivate = True

        Col = GridActions.addColumn("Pay.EffHours", True)
        Col.Visible = False
        Col.IsPrivate = True

        Col = GridActions.addColumn("Cost.EffHours", True)
        Col.Visible = False
        Col.IsPrivate = True

        Col = GridActions.addColumn("Pay.Total.Hours", True)
        Col.ColumnFormat = "Totals"
        Col.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        Col = GridActions.addColumn("Cost.Total.Hours", True)
        Col.ColumnFormat = "Totals"
        Col.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        ' A paid column is added only when paid values are requested and the data actually
        ' contains that column.
        If chkShowPaidValues.Checked = True Then
            If dt.Columns.Contains("Paid.Total.Hours") = True Then
                Col = GridActions.addColumn("Paid.Total.Hours", True)
                Col.ColumnFormat = "ExtendedNumber"
                Col.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            End If
        End If

        Col = GridActions.addColumn("Pay.Total.Value", True)
        Col.ColumnFormat = "Totals"
        Col.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        If chkShowPaidValues.Checked = True Then
            If dt.Columns.Contains("Paid.Total.Value") = True Then
                Col = GridActions.addColumn("Paid.Total.Value", True)
                Col.ColumnFormat = "ExtendedNumber"
                Col.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            End If
        End If
        ' Dynamic value columns follow the SortedList's key order. Each key can have a
        ' "<key>.Paid" companion, which is placed directly after it.
        For I = 0 To listofColumnHeadings.Count - 1
            Col = GridActions.addColumn(listofColumnHeadings.Keys(I), True)
            Col.ColumnFormat = "Totals"
            Col.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            If chkShowPaidValues.Checked = True Then
                If dt.Columns.Contains(listofColumnHeadings.Keys(I) & ".Paid") = True Then
                    Col = GridActions.addColumn(listofColumnHeadings.Keys(I) & ".Paid", True)
                    Col.ColumnFormat = "ExtendedNumber"
                    Col.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                End If
            End If
        Next
        Col = GridActions.addColumn("RC", True)
        Col.Visible = False
        Col.IsPrivate = True
        ' Turns on grand totals, group display and the filter row for every run.
        GridActions.ShowGrandTotal = True
        _ReportGroup.ShowGroups = True
        _ReportGroup.FilterRow = True
    End Sub

    ''' <summary>
    ''' Copies the control states into a settings object and, as its last step, loads the per-site
    ''' data. The function name serves as the result variable.
    ''' </summary>
    Private Function GetJobCostingSettings() As clRGJobCosting.JobCostingSettings
        GetJobCostingSettings = New clRGJobCosting.JobCostingSettings
        Dim SelSites As New List(Of String)

        ' Site keys are taken by position from SelectedSitesList(True) for indices 0 to count-1,
        ' keeping the list's order.
        For SiteIndex = 0 To Me.SRSites(False) - 1
            SelSites.Add(Me.SRSites.SelectedSitesList(True).Keys(SiteIndex))
        Next

        GetJobCostingSettings.selectedStartDate = Me.SrPeriodSel.dtpStart.Value.Date
        GetJobCostingSettings.selectedEndDate = Me.SrPeriodSel.dtpEnd.Value.Date
        GetJobCostingSettings.selectedSites = SelSites
        ' Records the moment the settings were built.
        GetJobCostingSettings.localDateTime = Now

        GetJobCostingSettings.showJobNumber = Me.chkShowJobNumber.Checked
        GetJobCostingSettings.showDepartment = Me.chkDept.Checked
        GetJobCostingSettings.showRole = Me.chkRole.Checked
        GetJobCostingSettings.showPaidValues = Me.chkShowPaidValues.Checked
        GetJobCostingSettings.showShifts = Me.chkShowShifts.Checked
        GetJobCostingSettings.showAllHours = Me.chkShowAllHours.Checked

        GetJobCostingSettings.showSurnameFirst = rdSurnameFirstName.Checked

        GetJobCostingSettings.selectedDepartments = Me.SrDepts.SelectedDept
        GetJobCostingSettings.selectedRoles = Me.SrRoles.SelectedRole

        GetJobCostingSettings.isPayroll = _comodMain.IsPayroll
        GetJobCostingSettings.includeIncompleteTimesheet = Me.chkIncludeIncompleteTS.Checked
        GetJobCostingSettings.viewMode = CType(Me.Viewmode, clRGJobCosting.eViewMode)
        GetJobCostingSettings.selectedStaff = Me.SrStaffSel.SelectedStaff

        ' Department costing needs JobCostByRole to equal Nothing, its type's default, so an
        ' active role setting takes precedence. Role costing applies if either flag is set.
        GetJobCostingSettings.jobCostByDepartment = ((_comodFiles.GlobalSettings.JobCostByRole = Nothing) And _comodFiles.GlobalSettings.MYOB.ByDepartment)
        GetJobCostingSettings.jobCostByRole = (_comodFiles.GlobalSettings.JobCostByRole Or _comodFiles.GlobalSettings.MYOB.ByRole)

        GetJobCostingSettings.backFillFromRoster = Me.chkBackfillFromRoster.Checked
        GetJobCostingSettings.includeNonPayrollStaff = Me.chkNonPayrollStaff.Checked
        GetJobCostingSettings.includePayrollStaff = Me.chkIncludePayrollStaff.Checked
        GetJobCostingSettings.inclideNonTerminatedStaff = Me.chknonterminated.Checked
        ' Calls the overload below; this call fetches every selected site's data before the report
        ' runs.
        GetJobCostingSettings.data = GetJobCostingData(SelSites)
    End Function

    ''' <summary>
    ''' Loads each selected site's timesheets, rosters, pay data, staff, departments and holidays,
    ''' keyed by site index. The session user and the global GarviDex and Access settings are
    ''' captured here and put back at the end of the method. The rest of the form then runs against
    ''' the same settings it had before the loop.
    ''' </summary>
    Private Function GetJobCostingData(ByVal sites As List(Of String)) As SortedList(Of String, clRGJobCosting.JobCostingSiteRelatedData)
        Dim siteData As New SortedList(Of String, clRGJobCosting.JobCostingSiteRelatedData)

        ' Kept so the session user can be restored by the UnlockForm call in Finally.
        Dim originalUser As String = modSession.Username
        Dim originalGarviDex = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        Dim originalaccess = _comodMain.Clone(_comodFiles.Access)

        Try
            For siteCount As Integer = 0 To sites.Count - 1
                Dim siteIndex As String = sites(siteCount)
                ' Every site is opened from the same captured GarviDex and Access values, not from
                ' whatever the previous site left in the globals.
                Dim WLRequestsAPI As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, siteIndex, originalGarviDex, originalaccess)

                ' If a site key appears twice, the existing entry is reused and its fields are
                ' overwritten.
                If Not siteData.ContainsKey(siteIndex) Then
                    siteData.Add(siteIndex, New clRGJobCosting.JobCostingSiteRelatedData)
                End If
                siteData(siteIndex).siteTimesheets = WLRequestsAPI.Site_ListOfTimeSheets(Me, Me.SrPeriodSel.dtpStart.Value.Date, Me.SrPeriodSel.dtpEnd.Value.Date, False, False, Me.chkIncludeIncompleteTS.Checked)

                ' In Roster mode rosters cover the whole range. In Timesheet mode they start at
                ' the later of the range start and 14 days before now. A range starting 30 days
                ' ago loads rosters from 14 days ago, while one starting 3 days ago loads them
                ' from the range start.
                Dim rosterStartDate As Date = Me.SrPeriodSel.dtpStart.Value.Date
                If Me.Viewmode = frmRGJobCosting.eViewMode.Timesheet Then
                    rosterStartDate = Now.AddDays(-14)
                    If System.DateTime.Compare(Me.SrPeriodSel.dtpStart.Value.Date, rosterStartDate) > 0 Then
                        rosterStartDate = Me.SrPeriodSel.dtpStart.Value.Date
                    End If
                End If
                siteData(siteIndex).siteRosters = WLRequestsAPI.Site_ListOfRosters(Me, rosterStartDate, Me.SrPeriodSel.dtpEnd.Value.Date)
                siteData(siteIndex).sitePayGroups = WLRequestsAPI.Site_PayGroups(Me)
                siteData(siteIndex).customisedAwards = WLRequestsAPI.Site_CustomisedAward(Me)
                siteData(siteIndex).siteStaffList = WLRequestsAPI.Site_Stafflist
                siteData(siteIndex).siteUserSettings = WLRequestsAPI.Site_UserSettings
                siteData(siteIndex).siteDepartments = WLRequestsAPI.Site_Departments(False)
                siteData(siteIndex).restrictDepartments = WLRequestsAPI.RestrictDepartments
                siteData(siteIndex).allDepartmentsAccessible = WLRequestsAPI.AllDepartmentsAccessible
                siteData(siteIndex).siteBridaToAPIUse = WLRequestsAPI.BridaToAPIObj
                siteData(siteIndex).siteNames = WLRequestsAPI.SiteName
                siteData(siteIndex).siteGarvidex = WLRequestsAPI.Site_GarviDex
                siteData(siteIndex).sitePayDetails = WLRequestsAPI.Site_PayDetails
                siteData(siteIndex).siteLocalHolidays = WLRequestsAPI.Site_LocHols
                siteData(siteIndex).sitePublicHolidays = WLRequestsAPI.Site_PubHols
                siteData(siteIndex).accessibleDepartments = WLRequestsAPI.AccessibleDepartments
                ' Read from the global Access object at this point in each site's pass, so each
                ' site entry records the permissions current then.
                siteData(siteIndex).canSeeFinancials = _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS)
                siteData(siteIndex).canSeeAdminFinancials = _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)
            Next siteCount

            ' Runs only after every site has loaded. An exception skips it but still reaches the
            ' Finally block.
            StartupHelpers.StartupTasks.RunStartupTask()
        Finally
            ' Runs on success and on failure, restoring the captured user. The global GarviDex and
            ' Access are then reset from the captured values.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, originalUser, True, False)

            _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(originalGarviDex)
            _comodFiles.Access = _comodMain.Clone(originalaccess)
        End Try
        Return siteData
    End Function
    ''' <summary>
    ''' Builds a title such as "Job Costing for the period &lt;start&gt; to &lt;end&gt;". The dates
    ''' use two-digit day, month and year, and a suffix is added when incomplete timesheets are
    ''' included.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As EventArgs)
        Dim TitleName As String
        Dim TitleStart, TitleEnd As String
        Dim FirstDay As Date

        TitleName = BaseReportName
        FirstDay = Me.SrPeriodSel.dtpStart.Value

        TitleStart = FirstDay.ToString("dd/MM/yy")

        FirstDay = Me.SrPeriodSel.dtpEnd.Value

        TitleEnd = FirstDay.ToString("dd/MM/yy")

        ReportTitle = TitleName & " for the period " & TitleStart & " to " & TitleEnd & If(Me.chkIncludeIncompleteTS.Checked, " including incomplete timesheets", "")
    End Sub

    ''' <summary>
    ''' Backfilling is only available with incomplete timesheets. This handler only enables or
    ''' disables the box and leaves its Checked value unchanged.
    ''' </summary>
    Private Sub chkIncludeIncompleteTS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeIncompleteTS.CheckedChanged
        chkBackfillFromRoster.Enabled = chkIncludeIncompleteTS.Checked
    End Sub

    ''' <summary>
    ''' The roster checkbox is the only control here that changes Viewmode after load.
    ''' </summary>
    Private Sub chkUseRoster_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseRoster.CheckedChanged
        If chkUseRoster.Checked Then
            Viewmode = eViewMode.Roster
        Else
            Viewmode = eViewMode.Timesheet
        End If
    End Sub

    ''' <summary>
    ''' Department and Role cannot both be cleared. Unchecking one while the other is clear checks
    ''' the other, and chkRole_CheckedChanged does the same in reverse.
    ''' </summary>
    Private Sub chkDept_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDept.CheckedChanged
        If chkDept.Checked = False Then
            If chkRole.Checked = False Then
                chkRole.Checked = True
            End If
        End If
    End Sub

    Private Sub chkRole_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRole.CheckedChanged
        If chkRole.Checked = False Then
            If chkDept.Checked = False Then
                chkDept.Checked = True
            End If
        End If
    End Sub


#End Region

End Class
End Namespace
