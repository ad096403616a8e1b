' Builds a staff turnover report over three wizard steps, where the user picks sites, then pay
' groups, then a date range. GetData lists the staff who left within the range at each site and
' follows each site's list with a summary row. That row gives counts of current, staying, leaving
' and new staff and a leaving percentage. LoadSteps registers the collectors as steps 0, 1 and 2,
' which are the tab indexes ValidTabInfo checks. A change in site selection only flags the
' pay-group collector, and its site list is refreshed later, during validation. GetData marks
' detail rows with -1 and summary rows with 99 in an integer column, and ProcessGrid uses that
' marker after the grid loads to style the summary rows.
Imports System.ServiceModel
Imports ObsaTo.Core
Imports ObsaTo.Core.Constants
Namespace WelroDex
Public Class frmRGTurnover

    ''' <summary>
    ''' Looked up once when the form is constructed, and applied to ReportID and ReportTitle in the
    ''' Load handler.
    ''' </summary>
    Dim oReportID As String = WelroDex.LanguageStringsData.Default.Strings.Item(586826)
    Dim oReportTitle As String = WelroDex.LanguageStringsData.Default.Strings.Item(586838)

    Dim MyUtils As New Utils()
    ''' <summary>
    ''' The three collectors shown as wizard steps. ValidTabInfo and GetData read their selections
    ''' directly rather than through copies.
    ''' </summary>
    Dim SiteList As New frmRGSiteListSelection()
    Private dtrDateRangeCollector As New frmRGDateRangeCollector(False)
    ''' <summary>
    ''' PGS must be given the currently selected sites before its pay-group choices are meaningful.
    ''' Its UpdateNeeded flag records when that hand-over is due.
    ''' </summary>
    Dim PGS As New frmRGPayGroupSelection(False)
    Dim PayGroupList As New SortedList(Of String, clStaff)

    Dim rsData As New DataTable
    ''' <summary>
    ''' Per-site counters, reset at the start of every site in GetData. After the site loop they
    ''' hold only the last processed site's figures.
    ''' </summary>
    Dim TotalStaying As Integer = 0
    Dim TotalLeft As Integer = 0
    Dim TotalCurrent As Integer = 0
#Region "Form Definations"

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmRGWorkGroup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loading is raised only while the title is set and the form is skinned. Data that may
        ' need reloading is built in GetData instead.
        Loading = True

        '' #3474- Title Names of Reports are not appropriate
        Me.ReportID = oReportID
        Me.ReportTitle = oReportTitle
        ''-------------------------------

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        'Do not add any code above this line.
        'NEVER load data that is unique to this form and might need to be reloaded later here.
        'Put it in GetData.

        Me.Loading = False
    End Sub

#End Region
    Public Overrides Sub LoadSteps()
        ' One variable is reused for each step handle. Steps are added with indexes 0, 1 and 2,
        ' and these are the TabIndex values ValidTabInfo switches on, so reordering the steps
        ' means changing that Select Case too.
        Dim step1 As Integer = -1
        'Add each step to be used in the Form
        'Add the collectors to their respective steps
        step1 = AddStep(LanguageStringsData.Default.Strings.Item(548636), LanguageStringsData.Default.Strings.Item(548664), 0, Nothing)
        AddCollectorToStep(step1, SiteList, DockStyle.Fill)

        step1 = AddStep(LanguageStringsData.Default.Strings.Item(594446), LanguageStringsData.Default.Strings.Item(594480), 1, Nothing)
        AddCollectorToStep(step1, PGS, DockStyle.Fill)

        step1 = AddStep(LanguageStringsData.Default.Strings.Item(548742), LanguageStringsData.Default.Strings.Item(548772), 2, Nothing)
        AddCollectorToStep(step1, dtrDateRangeCollector, DockStyle.Fill)

        ' Selecting sites only marks the pay-group collector as stale. The reload itself runs in
        ' ValidTabInfo when the user moves between steps.
        AddHandler SiteList.GridSelectionChanged, AddressOf LoadPayGroupsEvent
        ' After each grid load, ProcessGrid restyles the summary rows that GetData appended.
        AddHandler GridLoaded, AddressOf ProcessGrid
    End Sub

#Region "Form Processing"

    ''' <summary>
    ''' Walks every data row of the report grid, autosizes it, and applies a separate style to rows
    ''' whose marker column holds 99 (the per-site summary rows built in GetData).
    ''' </summary>
    Public Sub ProcessGrid()

        Dim aWorking As C1.Win.C1FlexGrid.C1FlexGrid
        aWorking = ReportGrid
        Dim I As Integer

        ' The style is created only if absent, so repeated grid loads don't try to add it a second
        ' time.
        If aWorking.Styles.Contains(LanguageStringsData.Default.Strings.Item(238570)) Then
        Else
            With aWorking.Styles.Add(LanguageStringsData.Default.Strings.Item(238570), LanguageStringsData.Default.Strings.Item(32746))
                .Font = New Font(Me.Font, FontStyle.Bold)
                .BackColor = _ReportGroup._styleGroup.BackColor
            End With
        End If

        ' The first data row comes after the fixed rows, plus one more when a filter row is shown.
        ' For example, 1 fixed row with FilterRow on gives a start of 2.
        Dim intStartPage As Integer = ReportGrid.Rows.Fixed + If(_ReportGroup.FilterRow, 1, 0)
        Dim intEndPage As Integer = aWorking.Rows.Count - 1

        For I = intStartPage To intEndPage
            ' Group node rows have no marker value and are left untouched.
            If aWorking.Rows(I).IsNode = True Then
            Else
                ' Summary rows carry one long text in the name column, so both that cell and the
                ' whole row get the summary style before the row is autosized.
                If aWorking.Rows(I)(LanguageStringsData.Default.Strings.Item(594566)) = 99 Then
                    aWorking.SetCellStyle(I, aWorking.Cols(LanguageStringsData.Default.Strings.Item(272256)).Index, aWorking.Styles(LanguageStringsData.Default.Strings.Item(238588)))
                    aWorking.AutoSizeRow(I)
                    aWorking.Rows(I).Style = aWorking.Styles(LanguageStringsData.Default.Strings.Item(238588))
                Else
                    aWorking.AutoSizeRow(I)
                End If
            End If
        Next I

        aWorking = Nothing

    End Sub
#End Region


#Region "Form Validation"

    Public Sub LoadPayGroupsEvent(ByVal Sender As Object, ByVal e As System.EventArgs)
        ' The flag is set under a lock on PGS, so this handler and the validation code don't
        ' interleave on it.
        SyncLock PGS
            PGS.UpdateNeeded = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' Checks the step being left, given by its TabIndex, collects error messages, and shows them
    ''' together. Any step that reaches the pay groups first refreshes PGS with the current sites if
    ''' the site selection changed.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim DepartmentValid As Boolean = True
        Dim strError As String
        Dim ErrList As New List(Of String)

        Select Case TabIndex
            Case 0
                ' SiteList(False) is the number of selected sites, the same value GetData uses as
                ' its loop bound. Zero sites adds an error and skips the pay-group refresh.
                If SiteList(False) <> 0 Then
                    If PGS.UpdateNeeded Then
                        ' The form is disabled while the modal progress dialog pushes the selected
                        ' sites into PGS, and re-enabled afterwards.
                        EnableMe(False)

                        Dim pd As New ProgressDlg(LanguageStringsData.Default.Strings.Item(566296), Function()
                                                                                                     PGS.SelectedSitesList = SiteList.SelectedSitesList(False)
                                                                                                     Return True
                                                                                                 End Function, True)
                        Helpers2.SkinModule.SkinFormAndFitScreen(pd, True)
                        pd.ShowDialog()

                        EnableMe(True)
                    End If
                Else
                    ErrList.Add(LanguageStringsData.Default.Strings.Item(549002))
                    DepartmentValid = False
                End If
            Case 1
                ' The refresh runs before the pay groups are counted, so the count reflects the
                ' current site selection.
                If PGS.UpdateNeeded Then
                    EnableMe(False)

                    Dim pd As New ProgressDlg(LanguageStringsData.Default.Strings.Item(566296), Function()
                                                                                                 PGS.SelectedSitesList = SiteList.SelectedSitesList(False)
                                                                                                 Return True
                                                                                             End Function, True)
                    Helpers2.SkinModule.SkinFormAndFitScreen(pd, True)
                    pd.ShowDialog()

                    EnableMe(True)
                End If

                ' At least one pay group must be selected.
                DepartmentValid = PGS.SelectedPayGroups.Count > 0
                If DepartmentValid Then
                Else
                    ErrList.Add(LanguageStringsData.Default.Strings.Item(594584))
                    DepartmentValid = False
                End If
            Case 2
                ' Equal start and end dates pass, so a one-day range is allowed.
                DepartmentValid = dtrDateRangeCollector.dtpStart.Value <= dtrDateRangeCollector.dtpEnd.Value
                If DepartmentValid Then
                    ' The refresh is repeated here as well, so reaching the last step after
                    ' changing sites still updates PGS.
                    If PGS.UpdateNeeded Then
                        EnableMe(False)

                        Dim pd As New ProgressDlg(LanguageStringsData.Default.Strings.Item(566296), Function()
                                                                                                     PGS.SelectedSitesList = SiteList.SelectedSitesList(False)
                                                                                                     Return True
                                                                                                 End Function, True)
                        Helpers2.SkinModule.SkinFormAndFitScreen(pd, True)
                        pd.ShowDialog()

                        EnableMe(True)
                    End If
                Else
                    ErrList.Add(LanguageStringsData.Default.Strings.Item(549072))
                    DepartmentValid = False
                End If
        End Select

        ' The result depends only on whether any message was collected. The DepartmentValid values
        ' set in the branches above are overwritten here.
        DepartmentValid = ErrList.Count = 0
        strError = ""
        For Each err As String In ErrList
            ' Each message is followed by the separator string, the last one included.
            strError = strError & err & LanguageStringsData.Default.Strings.Item(30732)
        Next
        If strError = "" Then
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, strError, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return DepartmentValid
    End Function

#End Region

#Region "Form DataTable Creation"
    ''' <summary>
    ''' Replaces rsData with a new empty table. Columns with no type are strings. The start and end
    ''' columns are dates, the length column is Single and the marker column is Int32. Row writes,
    ''' ProcessGrid and the column setup in GetData all use these same name keys.
    ''' </summary>
    Public Sub MakeDataTable()

        rsData = New DataTable
        With rsData
            .Columns.Add(LanguageStringsData.Default.Strings.Item(319492))
            .Columns.Add(LanguageStringsData.Default.Strings.Item(272256))
            .Columns.Add(LanguageStringsData.Default.Strings.Item(44968))
            .Columns.Add(LanguageStringsData.Default.Strings.Item(26730))

            .Columns.Add(LanguageStringsData.Default.Strings.Item(320662), GetType(System.DateTime))
            .Columns.Add(LanguageStringsData.Default.Strings.Item(586888), GetType(System.DateTime))
            .Columns.Add(LanguageStringsData.Default.Strings.Item(586918), GetType(System.Single))
            .Columns.Add(LanguageStringsData.Default.Strings.Item(67442))
            .Columns.Add(LanguageStringsData.Default.Strings.Item(43298))
            ' This marker column holds -1 for a leaver detail row and 99 for a site summary row.
            .Columns.Add(LanguageStringsData.Default.Strings.Item(594566), GetType(System.Int32))

        End With
    End Sub
#End Region
#Region "Form Data"

    ''' <summary>
    ''' For each selected site, loads its staff list and filters it by department access, primary
    ''' site, pay group and payroll status. It counts staff against the date range and writes a
    ''' detail row for each leaver, then a summary row. The table is sorted afterwards, and the grid
    ''' columns and title are set up.
    ''' </summary>
    Public Overrides Function GetData() As DataTable

        Dim strCurrentSite As String
        Dim strSiteName As String
        Dim Temp2 As String
        Dim ValueListString As String

        MakeDataTable()

        DoNotDatabind = True

        ' Sorting, filtering and grouping are turned off while the table is built. Grouping and
        ' the filter row are turned back on near the end.
        Me._ReportGroup.AllowSorting = False
        Me._ReportGroup.AllowFiltering = False
        Me._ReportGroup.ShowGroups = False

        Dim CurrentUser As String = Cloud.Session.modSession.Username
        Dim GarviDexSettings As clGarviDexSettings
        ' Copies of the global settings and access objects are taken before any site is loaded.
        ' They are cloned back into _comodFiles at the end.
        GarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
        Dim _Access As clAccess = _comodMain.Clone(_comodFiles.Access)

        ShowTotalsAtTop = True

        Dim TotalsByGroup As New SortedList(Of String, Single)
        Dim TotalsBySite As New SortedList(Of String, Single)
        Dim SitesData As New SortedList(Of String, clsSiteFiles)
        Dim DeptList As New List(Of String)

        Dim ThisSiteDataItem As clsSiteFiles
        Dim ThisStaffList As StaffList
        Dim ThisStaffItemList As List(Of StaffListItem)
        Dim SelectedGroupListIndex As Integer
        Dim SelectedGroupListIndexCharNo As Integer
        Dim RequiredGroupCharCount As Integer
        Dim ThisGroup As String

        ' DeptList gathers the selected pay groups. The inner loop may add the same group more
        ' than once, but later code only tests membership with Contains, so repeats don't change
        ' any count.
        For SelectedGroupListIndex = 0 To PGS.SelectedPayGroups.Count - 1

            RequiredGroupCharCount = PGS.SelectedPayGroups(SelectedGroupListIndex).Count - 1

            For SelectedGroupListIndexCharNo = 0 To RequiredGroupCharCount
                ThisGroup = PGS.SelectedPayGroups(SelectedGroupListIndex)
                DeptList.Add(ThisGroup)
            Next
        Next

        TotalStaying = 0
        TotalLeft = 0
        TotalCurrent = 0
        Dim TotalNew As Single = 0

        ' Sub-site reporting needs both the checkbox and the setting. It is also forced on when
        ' this location is the payroll bureau of a centralised setup.
        Dim ReportBySubSite As Boolean = SiteList.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                ReportBySubSite = True
            End If
        End If

        Try
            ''############ MESS ############
            Dim oCentralPayrollBureau As Boolean = False

            For I As Integer = 0 To SiteList(False) - 1 Step 1

                ' Sites are taken by index from the keys of the selected-sites collection, in that
                ' collection's key order.
                strCurrentSite = SiteList.SelectedSitesList(True).Keys(I)
                ThisSiteDataItem = CompilerShims.RosterHelpers.GetSiteFiles(Me, strCurrentSite, GarviDexSettings, _Access)
                Dim SiteLoaded As Boolean = CompilerShims.RosterHelpers.TryLoadAccount(strCurrentSite)

                'Progress Bar
                ShowProgress(I + 1, SiteList(False), LanguageStringsData.Default.Strings.Item(551822))

                ' A site whose account fails to load is skipped. It still passes through NextSite
                ' and is unlocked.
                If SiteLoaded = False Then
                    GoTo NextSite
                End If

                ' SortedList.Add throws if the same site key arrives twice.
                SitesData.Add(strCurrentSite, ThisSiteDataItem)

                ThisStaffList = ThisSiteDataItem.Site_Stafflist()
                If ReportBySubSite Then
                    ThisStaffList = ThisSiteDataItem.AdjustForDummysites_FromCentralised(ThisStaffList)
                End If

                ThisStaffItemList = New List(Of StaffListItem)
                ' Counters restart for every site, so each summary row describes only its own
                ' site.
                TotalStaying = 0
                TotalLeft = 0
                TotalCurrent = 0
                TotalNew = 0
                strSiteName = ThisSiteDataItem.SiteName()

                For Each TempItem As StaffListItem In ThisStaffList.Items
                    ' With department restriction on and not every department accessible, staff
                    ' outside the allowed departments are left out of every count.
                    If ThisSiteDataItem.RestrictDepartments() Then
                        If ThisSiteDataItem.AllDepartmentsAccessible() Then
                        Else
                            If ThisSiteDataItem.EmployeeInAllowedDepts(TempItem) Then
                            Else
                                GoTo NextStaffMember
                            End If
                        End If
                    End If

                    If TempItem.Sites Is Nothing Then
                        GoTo NextStaffMember
                    End If
                    If TempItem.Sites.Count <= 0 Then
                        GoTo NextStaffMember
                    End If

                    ' Only staff whose first listed site is the current site are counted. Someone
                    ' on several sites is counted only at their first.
                    If TempItem.Sites(0) = strCurrentSite Then
                    Else
                        GoTo NextStaffMember
                    End If

                    ' Staff outside the selected pay groups are skipped.
                    If DeptList.Contains(TempItem.PayGroup) = False Then
                        GoTo NextStaffMember
                    End If

                    ' Non-payroll staff are skipped unless oCentralPayrollBureau is set. That flag
                    ' is initialised False before the loop.
                    If oCentralPayrollBureau AndAlso TempItem.IsNonPayroll Then
                    ElseIf TempItem.IsNonPayroll Then
                        GoTo NextStaffMember
                    End If

                    If TempItem.TerminationDate.Set = False Then
                        ' Current staff (no termination date) are counted before any date test.
                        ' This count includes people whose start date is after the range end.
                        TotalCurrent += 1
                    End If

                    'started within the date range
                    If TempItem.StartDate.Set Then
                        ' New starters are counted with both ends of the range inclusive, and
                        ' before the skip below, so nobody who starts within the range is lost.
                        If TempItem.StartDate.Value >= dtrDateRangeCollector.dtpStart.Value AndAlso TempItem.StartDate.Value <= dtrDateRangeCollector.dtpEnd.Value Then
                            TotalNew += 1
                        End If
                    End If

                    'started after the end of the date range
                    If TempItem.StartDate.Set Then
                        ' Anyone starting after the range end is kept out of the staying and
                        ' leaving counts.
                        If TempItem.StartDate.Value > dtrDateRangeCollector.dtpEnd.Value Then
                            GoTo NextStaffMember
                        End If
                    End If

                    ' Termination after the range end, or no termination at all, counts as
                    ' staying. Termination within the range, ends inclusive, counts as leaving and
                    ' lists the person. Termination before the range start counts as neither. For
                    ' a January-to-December range, someone leaving in June is a leaver, and
                    ' someone leaving the next March is staying.
                    If TempItem.TerminationDate.Set Then
                        If TempItem.TerminationDate.Value > dtrDateRangeCollector.dtpEnd.Value Then
                            TotalStaying += 1
                        ElseIf TempItem.TerminationDate.Value >= dtrDateRangeCollector.dtpStart.Value And TempItem.TerminationDate.Value <= dtrDateRangeCollector.dtpEnd.Value Then
                            'terminated within the date range
                            TotalLeft += 1
                            ThisStaffItemList.Add(TempItem)
                        End If
                    Else
                        TotalStaying += 1
                    End If
NextStaffMember:
                Next

                ' A summary row is written only when the site has at least one leaver. TotalLeft
                ' is then at least 1, so the percentage divisor is never zero.
                If ThisStaffItemList.Count > 0 Then

                    For Each SubItems As StaffListItem In ThisStaffItemList
                        ' The same department test as the counting pass, applied again before each
                        ' detail row is written.
                        If ThisSiteDataItem.RestrictDepartments() Then
                            If ThisSiteDataItem.AllDepartmentsAccessible() Then
                            Else
                                If ThisSiteDataItem.EmployeeInAllowedDepts(SubItems) Then
                                Else
                                    GoTo NextStaffRow
                                End If
                            End If
                        End If

                        Dim RowNew As DataRow
                        RowNew = rsData.NewRow()
                        Temp2 = strSiteName
                        RowNew.Item(LanguageStringsData.Default.Strings.Item(319492)) = Temp2
                        RowNew.Item(LanguageStringsData.Default.Strings.Item(272256)) = ThisSiteDataItem.FullStaffName(SubItems.Code, False, Nothing)
                        ' Takes the person's first department at the current site, or an empty
                        ' string if they have none.
                        RowNew.Item(LanguageStringsData.Default.Strings.Item(44968)) = If(SubItems.SiteInfo(strCurrentSite).Departments.Count > 0, SubItems.SiteInfo(strCurrentSite).Departments(0), "")

                        If SubItems.StartDate.Set Then
                            RowNew.Item(LanguageStringsData.Default.Strings.Item(320662)) = SubItems.StartDate.Value
                        Else
                            RowNew.Item(LanguageStringsData.Default.Strings.Item(320662)) = DBNull.Value
                        End If

                        ' Every listed leaver passed the in-range termination test, so the
                        ' termination date is set here.
                        RowNew.Item(LanguageStringsData.Default.Strings.Item(586888)) = SubItems.TerminationDate.Value

                        Dim TextForNewCol3 As Single = 0
                        If SubItems.StartDate.Set Then
                            ' DateDiff counts month boundaries crossed, not full months, and the
                            ' result is turned into years. For example, 30 boundaries gives 2.5. A
                            ' start late in one month and a termination early in the next gives 1
                            ' month. With no start date, the length stays 0.
                            TextForNewCol3 = DateDiff(DateInterval.Month, SubItems.StartDate.Value, SubItems.TerminationDate.Value)
                            TextForNewCol3 = TextForNewCol3 / 12
                        End If

                        RowNew.Item(LanguageStringsData.Default.Strings.Item(586918)) = TextForNewCol3
                        RowNew.Item(LanguageStringsData.Default.Strings.Item(67442)) = SubItems.Code
                        RowNew.Item(LanguageStringsData.Default.Strings.Item(43298)) = strCurrentSite
                        RowNew.Item(LanguageStringsData.Default.Strings.Item(26730)) = SubItems.PayGroup
                        ' Detail rows are marked -1 so ProcessGrid leaves them in the default
                        ' style.
                        RowNew.Item(LanguageStringsData.Default.Strings.Item(594566)) = -1
                        rsData.Rows.Add(RowNew)
NextStaffRow:
                    Next

                    ValueListString = ""

                    Dim RowTotal As DataRow
                    RowTotal = rsData.NewRow()
                    RowTotal.Item(LanguageStringsData.Default.Strings.Item(319492)) = strSiteName

                    ' The summary text holds the site name and the four counts, each after its own
                    ' label string, all in the name column.
                    ValueListString = LanguageStringsData.Default.Strings.Item(369884) & strSiteName
                    ValueListString = ValueListString & LanguageStringsData.Default.Strings.Item(594664) & Format(TotalCurrent, "")
                    ValueListString = ValueListString & LanguageStringsData.Default.Strings.Item(594708) & Format(TotalStaying, "")
                    ValueListString = ValueListString & LanguageStringsData.Default.Strings.Item(594778) & Format(TotalLeft, "")
                    ValueListString = ValueListString & LanguageStringsData.Default.Strings.Item(594856) & Format(TotalNew, "")
                    ' The leaving percentage is leavers over leavers plus stayers. For example, 3
                    ' left and 27 staying gives 3 * 100 / 30 = 10. New and current staff don't
                    ' affect it.
                    ValueListString = ValueListString & LanguageStringsData.Default.Strings.Item(594920) & Format(TotalLeft * 100 / (TotalLeft + TotalStaying), LanguageStringsData.Default.Strings.Item(17134)) & LanguageStringsData.Default.Strings.Item(176144)

                    RowTotal.Item(LanguageStringsData.Default.Strings.Item(272256)) = ValueListString
                    ' The summary row is marked 99, the value ProcessGrid looks for.
                    RowTotal.Item(LanguageStringsData.Default.Strings.Item(594566)) = 99
                    rsData.Rows.Add(RowTotal)
                End If

NextSite:
                ' Runs once for every site, loaded or skipped, after that site's rows are written.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, CurrentUser, True, False)
            Next

            _comodLockForm.ForceReEnableControls(Nothing)

            ' CopyToDataTable throws on an empty row sequence, so the sorted copy is made only
            ' when rows exist.
            If rsData.Rows.Count > 0 Then
                Dim SortOrder As String = LanguageStringsData.Default.Strings.Item(594960)
                ' An empty filter selects all rows, and the sort order comes from a looked-up
                ' string.
                Dim SortedRows As DataRow() = rsData.Select("", SortOrder)
                If SortedRows.Length > 0 Then
                    rsData = SortedRows.CopyToDataTable
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Me._ReportGroup.ShowGroups = False

        ' The marker column is kept private. The site column is the group and page-break column,
        ' so each site starts a new page.
        GridActions.addColumn(LanguageStringsData.Default.Strings.Item(594566), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        With GridActions.addColumn(LanguageStringsData.Default.Strings.Item(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = True
            .GroupBy = True
        End With

        GridActions.addColumn(LanguageStringsData.Default.Strings.Item(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        With GridActions.addColumn(LanguageStringsData.Default.Strings.Item(67442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .IsPrivate = True
            .WordWrap = True
            .WordWrapColWidth = 30
        End With

        ' The length-of-service column gets a numeric display format from the string table.
        GridActions.addColumn(LanguageStringsData.Default.Strings.Item(586918), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = LanguageStringsData.Default.Strings.Item(496520)

        GridActions.ShowGrandTotal = True

        ' With grouping and the filter row on, the filter row shifts ProcessGrid's first data row
        ' down by one.
        Me._ReportGroup.ShowGroups = True
        Me._ReportGroup.FilterRow = True

        ' The title is rebuilt with the current date range after every data load.
        TitleValuesChanged(Nothing, Nothing)

        CompilerShims.RosterHelpers.UnlockForm(Nothing, CurrentUser, True, False)

        ' _comodFiles is set back to the copies taken before the site loop, whatever the per-site
        ' loading changed.
        _comodFiles.GarviDex = _comodMain.Clone(GarviDexSettings)
        _comodFiles.Access = _comodMain.Clone(_Access)

        Return rsData

    End Function
#End Region

    ''' <summary>
    ''' Sets ReportTitle to the base report name followed by the start and end dates. The dates are
    ''' formatted with a looked-up format string and joined by two looked-up separators.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim DateAsText As String
        Dim DateAsText2 As String
        Dim DateValue As Date
        Dim Temp As String

        Temp = BaseReportName
        DateValue = dtrDateRangeCollector.dtpStart.Value
        DateAsText = DateValue.ToString(LanguageStringsData.Default.Strings.Item(17108))
        DateValue = dtrDateRangeCollector.dtpEnd.Value
        DateAsText2 = DateValue.ToString(LanguageStringsData.Default.Strings.Item(17108))

        Temp = Temp & LanguageStringsData.Default.Strings.Item(550102) & DateAsText & LanguageStringsData.Default.Strings.Item(125730) & DateAsText2
        Me.ReportTitle = Temp

    End Sub
End Class
End Namespace
