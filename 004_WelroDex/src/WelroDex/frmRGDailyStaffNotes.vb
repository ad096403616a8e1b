' Builds a wizard report that lists staff members' daily notes for the chosen sites and date
' range, one row per staff member per date. LoadSteps registers the site, period, hidden tab and
' staff steps. It also wires the site grid and the staff checkbox so that the period and staff
' pickers follow the site choice. ValidTabInfo decides whether the wizard may leave the site and
' period steps. GetData reads each site's notes, filters them by date, staff selection and
' department access, and fills AutoReport through MakeDataTable and AddToTable, which must run in
' that order. It then sorts the rows, sets up grid grouping and builds the title from the period.
Imports WelroDex.StaffUtilisation
Imports WelroDex.StaffUtilsv2_0
Namespace WelroDex
Public Class frmRGDailyStaffNotes
    Inherits frmRGBaseReport

    Private CurrentReportId As String
    Private CurrentReportTitle As String
    Private _utils As Utils
#Region " Steps "

#Region "Selection Forms"

    Dim _frmSiteSel As frmRGSiteListSelection
    Dim _frmPeriodSel As frmRGDateRangeOrPeriodSelection
    Dim _frmStaffSel As frmRGStaffSelection
    Dim _ReportsitesList As SortedList(Of String, clStaff)

    Dim ReportCollection As SortedList(Of String, String)
#End Region
    ''' <summary>
    ''' Holds the report rows. GetData rebuilds it through MakeDataTable on every call and may then
    ''' replace it with a sorted copy.
    ''' </summary>
    Private AutoReport As DataTable

#End Region

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The report id and title held in CurrentReportId and CurrentReportTitle are pushed into
        ' the base report's properties while Loading is True.
        Loading = True

        ReportID = CurrentReportId
        ReportTitle = CurrentReportTitle

        Loading = False
    End Sub

    ''' <summary>
    ''' The steps are added in this order: sites, date period, the hidden Staff Notes tab, then
    ''' staff. ValidTabInfo relies on this order, because it treats index 0 as sites and index 1 as
    ''' the period.
    ''' </summary>
    ' The wizard positions of the report's steps, in the order ValidTabInfo expects.
    Private Enum StepTypes
        stp_SiteList = 0
        stp_Date = 1
        stp_tab = 2
        stp_StaffList = 3
    End Enum

    Public Overrides Sub LoadSteps()
        Dim thisStep As Integer = -1

        ' The period selector is created before any step is added, because the period step, the
        ' site handler and LoadPeriods below all use it.
        _frmPeriodSel = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster, Nothing, False)

        'Site Selection
        thisStep = AddStep("Select Sites", "Report applies to the selected Date Period", StepTypes.stp_SiteList, Nothing)
        AddCollectorToStep(thisStep, _frmSiteSel, DockStyle.Fill)

        'Dates/Period Selection
        thisStep = AddStep("Select Date Period", "Report applies to the selected Date Period", StepTypes.stp_Date, Nothing)
        AddCollectorToStep(thisStep, _frmPeriodSel, DockStyle.Fill)
        ' Each change in the site grid's selection re-runs LoadPeriods, so the period picker keeps
        ' track of how many sites are chosen.
        AddHandler _frmSiteSel.GridSelectionChanged, AddressOf LoadPeriods

        ' This step passes the form's own tpSelection page instead of a collector and is described
        ' as "hidden".
        thisStep = AddStep("Staff Notes", "hidden", StepTypes.stp_tab, Me.tpSelection)
        ' Called once directly so the period picker matches the starting site selection before any
        ' grid event fires.
        LoadPeriods()

        'Staff Selection
        thisStep = AddStep("Select Staff.", CompilerShims.RosterHelpers.GetListItemText(CType(2, CompilerShims.RosterHelpers.ListIndex)), StepTypes.stp_StaffList, Nothing)
        AddCollectorToStep(thisStep, _frmStaffSel, DockStyle.Fill)

        AddHandler _frmStaffSel.ucchkSelStaff.CheckedChanged, AddressOf LoadStaffSel

    End Sub

#Region "Period Selection"

    ''' <summary>
    ''' Reacts only to the staff checkbox. It stores the checked state in UpdateNeeded and, when the
    ''' box is checked, gives the staff picker the selected sites so its list covers those sites.
    ''' </summary>
    Public Sub LoadStaffSel(ByVal Sender As Object, ByVal e As System.EventArgs)
        If Sender IsNot _frmStaffSel.ucchkSelStaff Then Exit Sub
        _frmStaffSel.UpdateNeeded = _frmStaffSel.ucchkSelStaff.Checked(False)

        If Not _frmStaffSel.UpdateNeeded Then Exit Sub

        'Update Staff Selection list
        _frmStaffSel.SiteList = _frmSiteSel.SelectedSitesGarviDexList
    End Sub

    Public Sub LoadPeriods()
        ' Roster periods are offered only for exactly one site. With one site the picker gets that
        ' site's list; with none, or with two or more, period selection is hidden and SiteList is
        ' left unchanged.
        If _frmSiteSel.SelectedSitesListCount(False) = 1 Then
            _frmPeriodSel.ShowPeriodSel = True
            _frmPeriodSel.SiteList = _frmSiteSel.SelectedSitesGarviDexList
        Else
            _frmPeriodSel.ShowPeriodSel = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Returning False keeps the wizard on the current tab. Tab 0 fails when no site is selected.
    ''' Tab 1 gathers its problems into a list and shows them together in one message, one per line.
    ''' Every other tab passes. For example, a start date one day after the end date gives one
    ''' message and False; equal dates pass.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim Valid As Boolean = True

        Select Case TabIndex
            Case 0 'Site Selection
                If _frmSiteSel.SelectedSitesListCount(False) = 0 Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No sites are selected" & vbNewLine & "Please either select a site above or select a higher level site.", MsgBoxStyle.Exclamation, "Error")
                    Return False
                End If
            Case 1 'Period Selection
                Dim missing As New List(Of String)
                If _frmPeriodSel.dtpStart.Value > _frmPeriodSel.dtpEnd.Value Then
                    missing.Add("End date is before start date")
                End If

                Valid = missing.Count = 0

                Dim ErrMssg As String = ""
                For Each s As String In missing
                    ErrMssg = ErrMssg & s & vbNewLine
                Next

                If ErrMssg <> "" Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrMssg, MsgBoxStyle.Exclamation, Nothing)
                End If
        End Select

        Return Valid
    End Function

    Public Overrides Function GetData() As DataTable

        MakeDataTable()

        'read roster files and find staff classification and build report object
        Dim _Sites As New SortedList(Of String, clsSiteFiles)

        ShowTotalsAtTop = True

        ' These settings and access objects are passed to every GetSiteFiles call below.
        Dim GarviDexSettings As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
        Dim Access As clAccess = _comodMain.Clone(_comodFiles.Access)

        Dim PrintSubsitesSeperately As Boolean
        If _frmSiteSel.chkReportAsSubsites.Checked Then
            PrintSubsitesSeperately = _comodFiles.GarviDex.PrintSubSitesSeperatelty
        Else
            PrintSubsitesSeperately = False
        End If

        Dim startDate As Date = _frmPeriodSel.dtpStart.Value
        Dim endDate As Date = _frmPeriodSel.dtpEnd.Value

        'loads collection with selected sites and their daily staff notes
        Dim StaffNotes As New SortedList(Of String, SortedList(Of Date, SortedList(Of String, String)))

        Dim CurrSiteCode As String = vbNullString

        Try

            Dim Sitert As clsSiteFiles

            ' The first pass loads each selected site's files and its notes for the period. The
            ' ContainsKey checks keep only the first entry for a site code.
            For Ctr As Integer = 0 To _frmSiteSel.SelectedSitesListCount(False) - 1
                CurrSiteCode = _frmSiteSel.SelectedSitesList(False).Keys(Ctr)

                Sitert = CompilerShims.RosterHelpers.GetSiteFiles(Me, CurrSiteCode, GarviDexSettings, Access)
                Sitert.Site_Stafflist()
                If Not _Sites.ContainsKey(CurrSiteCode) Then
                    _Sites.Add(CurrSiteCode, Sitert)
                End If
                If Not StaffNotes.ContainsKey(CurrSiteCode) Then
                    StaffNotes.Add(CurrSiteCode, Sitert.Site_DailyNotesByDate(startDate, endDate, False))
                End If
            Next

            _comodLockForm.ForceReEnableControls(Nothing)

            ' The second pass turns the collected notes into table rows, one site at a time, and
            ' reports progress as a count of sites done.
            For Trsum As Integer = 0 To StaffNotes.Keys.Count - 1
                Dim sitecode As String = StaffNotes.Keys(Trsum)
                Dim cursite As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, sitecode, GarviDexSettings, Access)

                ShowProgress(Trsum + 1, StaffNotes.Count, "Collating staff notes")

                Dim datereportinfo As SortedList(Of DateTime, SortedList(Of String, String)) = Nothing
                If StaffNotes.ContainsKey(sitecode) Then
                    datereportinfo = StaffNotes(sitecode)
                End If

                For Each [cdate] As DateTime In datereportinfo.Keys
                    ' Compared against the pickers' .Date, so any time part is dropped from the
                    ' range ends. A note on the end day therefore counts even when the picker
                    ' holds an afternoon time.
                    If [cdate] >= _frmPeriodSel.dtpStart.Value.Date AndAlso [cdate] <= _frmPeriodSel.dtpEnd.Value.Date Then
                        For Each staffCode As String In datereportinfo([cdate]).Keys
                            Dim fillrow As Boolean
                            ' An empty staff selection includes everyone. Otherwise only staff
                            ' codes listed under this site are included, and a site with no entry
                            ' contributes no rows.
                            If _frmStaffSel.SelectedStaff.Count = 0 Then
                                fillrow = True
                            ElseIf _frmStaffSel.SelectedStaff.ContainsKey(sitecode) Then
                                fillrow = _frmStaffSel.SelectedStaff(sitecode).Contains(staffCode)
                            Else
                                fillrow = False
                            End If

                            If fillrow = True Then
                                Dim staffname As String = _Sites(sitecode).FullStaffName(staffCode, rdSurnameFirstName.Checked, Nothing)
                                Dim sitename As String = _Sites(sitecode).SiteName()
                                modAPIStaffv2_0.IndexOf(_Sites(sitecode).Site_Stafflist(), staffCode, True)

                                Dim thedept As String = ""
                                Dim staffdetail As ObsaTo.Core.StaffListItem = _Sites(sitecode).StaffRecord(staffCode)

                                ' When the site restricts departments and not all of them are
                                ' accessible, staff outside the allowed departments are skipped:
                                ' Continue For moves on to the next staff code.
                                If cursite.RestrictDepartments() AndAlso Not cursite.AllDepartmentsAccessible() Then
                                    If Not cursite.EmployeeInAllowedDepts(staffdetail) Then Continue For
                                End If

                                ' Only the staff member's first department at this site is shown.
                                ' With no departments, the Department column stays blank.
                                If staffdetail.SiteInfo(sitecode).Departments.Count > 0 Then
                                    thedept = CStr(staffdetail.SiteInfo(sitecode).Departments(0))
                                End If

                                Dim thenotes As String = datereportinfo([cdate]).Item(staffCode)
                                AddToTable(sitecode, sitename, staffCode, staffname, thedept, [cdate], thenotes)
                            End If
                        Next
                    End If
                Next
            Next

            ' An empty filter with the sort "SiteID,Date" returns every row ordered by site and
            ' then date. The copy is taken only when rows exist, because CopyToDataTable throws on
            ' an empty source; an empty result keeps the empty table and its columns.
            Dim Data() As DataRow = AutoReport.Select("", "SiteID,Date")
            If Data.Length > 0 Then
                AutoReport = Data.CopyToDataTable()
            End If

        Catch ex As Exception
            Throw ex
        End Try

        ' Site Name groups rows with a page break per site, and Staff_Name groups within each
        ' site. SiteID and Staff_Code are marked private, Date is shown as dd/MM/yyyy, and Notes
        ' wrap at a width of 450.
        With GridActions
            With .addColumn("Site Name", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .PageBreak = True
                .GroupBy = True
            End With

            With .addColumn("Staff_Name", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .PageBreak = False
                .GroupBy = True
            End With

            .addColumn("SiteID", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            .addColumn("Staff_Code", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

            With .addColumn("Date", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .ColumnFormat = "dd/MM/yyyy"
                .GroupBy = False
            End With

            With .addColumn("Notes", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .WordWrap = True
                .WordWrapColWidth = 450
                .IsPrivate = False
                .Visible = True
            End With
        End With

        _ReportGroup.FilterRow = True
        _ReportGroup.ShowGroups = True
        GridActions.ShowGrandTotal = True

        ' The title is rebuilt after the data so it shows the same picker values the rows were
        ' filtered by.
        TitleValuesChanged(Nothing, Nothing)

        Return AutoReport
    End Function


    ''' <summary>
    ''' Sets the report title to BaseReportName followed, on a new line, by "for the period: " and
    ''' the start and end dates, each formatted as dd/MM/yyyy.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim Title As String = BaseReportName

        Dim curDate As Date = _frmPeriodSel.dtpStart.Value
        Dim startstring As String = curDate.ToString("dd/MM/yyyy")

        curDate = _frmPeriodSel.dtpEnd.Value
        Dim endstring As String = curDate.ToString("dd/MM/yyyy")

        Title = Title & vbNewLine & "for the period: " & startstring & " - " & endstring

        ReportTitle = Title

    End Sub

    ''' <summary>
    ''' Creates a fresh table on each call, which drops any earlier rows. Only Date is typed, so the
    ''' "SiteID,Date" sort is chronological; the other columns use the default String type. The
    ''' column names must match those used by AddToTable and the grid columns in GetData.
    ''' </summary>
    Public Sub MakeDataTable()

        Dim t As New clClockTimes.clClock
        Dim pc() = t.GetType.GetProperties
        Dim fl() = t.GetType.GetFields

        AutoReport = New DataTable

        With AutoReport
            .Columns.Add("Site Name")
            .Columns.Add("Staff_Name")
            .Columns.Add("Department")
            .Columns.Add("Date", GetType(Date))
            .Columns.Add("Notes")
            .Columns.Add("Staff_Code")
            .Columns.Add("SiteID")
        End With
    End Sub


    ''' <summary>
    ''' The parameters have no declared type, so each is an Object. Each value is written into its
    ''' column by name, and the Date column converts ClockDate to a Date when the value is assigned.
    ''' </summary>
    Public Sub AddToTable(ByVal SiteCode, ByVal Sitename, ByVal StaffCode, ByVal StaffName, ByVal Department, ByVal ClockDate,
                            ByVal Notes)

        Dim Newrow As DataRow

        'Default how data is to be loaded into datatable
        Newrow = AutoReport.NewRow()
        Newrow.Item("Site Name") = Sitename
        Newrow.Item("Staff_Name") = StaffName
        Newrow.Item("Department") = Department
        Newrow.Item("Date") = ClockDate
        Newrow.Item("Notes") = Notes
        Newrow.Item("Staff_Code") = StaffCode
        Newrow.Item("SiteID") = SiteCode

        AutoReport.Rows.Add(Newrow)
    End Sub

    Private Sub frmDailyStaff_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        CompilerShims.RosterHelpers.Refresh()
    End Sub

    Private Sub frmRGRosterReports_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim thisform As Form = Me
        ' Reapplies the skin and screen fitting every time the form is activated.
        Helpers2.SkinModule.SkinFormAndFitScreen(thisform, True)
    End Sub
End Class
End Namespace
