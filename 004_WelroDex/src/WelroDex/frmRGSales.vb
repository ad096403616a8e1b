' Builds a sales report over one or more sites and a date range. A wizard collects the sites, a
' display preference and the dates, and then GetData loads each site's sales by department and day
' into a DataTable with one row per site, department and sales row kind. MakeDataTable lays out
' the columns first: one per day, week end or month end, week subtotals in daily mode, and a
' total. SitesIndex records which columns each computed column sums. AddToTable accumulates values
' into those columns, CalcPercentRows derives ratio rows from them, and GetData fills the computed
' columns, recomputes the ratios on them and declares the grid columns. MakeDataTable must run
' before any AddToTable call, and the period type must not change between them, because both
' derive column names from it.
Imports WelroDex.clsSiteFiles.clSalesInfo
Imports WelroDex.clsSiteFiles
Imports WelroDex.Cloud.Session

Namespace WelroDex
Public Class frmRGSales

    ''' <summary>
    ''' Report ID and title are read from the string table in New and applied to the base form in
    ''' the Load handler.
    ''' </summary>
    Dim BaseReportID As String
    Dim RptTitle As String
    Dim ReportHelper As Utils

    ''' <summary>
    ''' The two sub-forms are the collectors for the site step and the date step; most methods here
    ''' read their current selections directly.
    ''' </summary>
    Dim frmSiteList As frmRGSiteListSelection
    Dim frmDates As frmRGDateRangeOrPeriodSelection


    ''' <summary>
    ''' Rebuilt from scratch by each MakeDataTable call, so each GetData run starts with an empty
    ''' table.
    ''' </summary>
    Dim mResultsTable As DataTable
    ''' <summary>
    ''' Maps each computed column name (week subtotal or total) to the list of column names whose
    ''' values it sums.
    ''' </summary>
    Dim SitesIndex As SortedList(Of String, List(Of String))

    Private Sub frmRGSales_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Loading is raised while the ID, title and skin are applied and lowered afterwards.
        Me.Loading = True
        Me.ReportID = BaseReportID
        Me.ReportTitle = RptTitle
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Me.Loading = False
    End Sub

    Private Sub frmRGSales_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Runs the site-selection handler once, so that the date step's visibility settings match
        ' the initial site selection before the user changes anything.
        SiteGridChanged(sender, e)
    End Sub

    Private Sub frmRGSales_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    End Sub

    Public Sub New()
        ' Everything the base form and the handlers touch is created before InitializeComponent,
        ' so no handler finds a field that is Nothing.
        BaseReportID = StringTable.StringTable.GetMessageText(578968)
        RptTitle = StringTable.StringTable.GetMessageText(578980)
        ReportHelper = New Utils
        frmSiteList = New frmRGSiteListSelection
        frmDates = New frmRGDateRangeOrPeriodSelection
        mResultsTable = New DataTable

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public Overrides Sub LoadSteps()
        ' Adds three steps with indexes 0, 1 and 2; ValidTabInfo checks steps 0 and 2 by these
        ' same indexes.
        Dim SubStep As Integer = -1
        SubStep = AddStep(StringTable.StringTable.GetMessageText(548636), StringTable.StringTable.GetMessageText(548664), 0, Nothing)
        AddCollectorToStep(SubStep, frmSiteList, DockStyle.Fill)

        SubStep = AddStep(StringTable.StringTable.GetMessageText(579282), StringTable.StringTable.GetMessageText(579314), 1, tpDisplayPref)

        ' Replaces the selector created in New with one built for roster periods, before it is
        ' attached to step 2, so the attached instance is the one every other method reads.
        frmDates = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster, Nothing, False)
        frmDates.Dock = DockStyle.Fill

        frmSiteList.chkReportAsSubsites.Visible = False
        AddHandler frmSiteList.GridSelectionChanged, AddressOf SiteGridChanged

        frmDates.SinglePeriodSelect = True
        ' A payroll bureau in a centralised setup picks dates only; every other location also sees
        ' the period list.
        If _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            frmDates.ShowPeriodSel = False
        Else
            frmDates.ShowPeriodSel = True
        End If
        frmDates.ShowDateSel = True

        SubStep = AddStep(StringTable.StringTable.GetMessageText(548742), StringTable.StringTable.GetMessageText(553418), 2, Nothing)
        AddCollectorToStep(SubStep, frmDates, DockStyle.Fill)

        ' Daily is the starting period type, matching the daily choice in DateDisplayChange.
        frmDates.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Day
        AddHandler frmSiteList.GridSelectionChanged, AddressOf SiteGridChanged

    End Sub

    Public Overrides Function ValidTabInfo(TabIndex As Integer) As Boolean
        ' Returns False when the tab's check fails. All messages are joined into one warning
        ' dialog, and tab indexes other than 0 and 2 pass without checks.
        Dim MyRet As Boolean

        Dim ErrStr As String
        Dim ErrArr As New List(Of String)
        Dim Selected As Integer

        MyRet = True

        Selected = TabIndex

        If Selected = 0 Then
            ' The form's default property with False is used throughout as the count of selected
            ' sites; zero blocks leaving the site step.
            If frmSiteList(False) = 0 Then
                ErrArr.Add(StringTable.StringTable.GetMessageText(549002))
                MyRet = False
            End If
        ElseIf Selected = 2 Then
            ' An equal start and end date is accepted, which gives a single-day report.
            MyRet = frmDates.dtpStart.Value <= frmDates.dtpEnd.Value
            If Not MyRet Then
                ErrArr.Add(StringTable.StringTable.GetMessageText(549072))
                MyRet = False
            End If
        End If

        ' The final result is derived from the error list alone, so any added message makes the
        ' tab invalid.
        MyRet = ErrArr.Count = 0

        ErrStr = ""
        For Each z As String In ErrArr
            ' Each message gets the same separator text appended, including the last one.
            ErrStr = ErrStr & z & StringTable.StringTable.GetMessageText(30732)
        Next

        If ErrStr <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrStr, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return MyRet

    End Function

    Public Sub DateDisplayChange(ByVal Sender As Object, ByVal e As System.EventArgs) Handles RdDaily.CheckedChanged, rdMonthly.CheckedChanged, rdWeekly.CheckedChanged
        ' The checks run in the order daily, weekly, monthly, and the first checked radio button
        ' wins; if none is checked, the period type is left unchanged.
        If RdDaily.Checked Then
            frmDates.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Day
            Exit Sub
        End If

        If rdWeekly.Checked Then
            frmDates.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Week
            Exit Sub
        End If

        If rdMonthly.Checked Then
            frmDates.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Month

        End If

    End Sub

    ''' <summary>
    ''' With more than one site only a date range can be chosen. Otherwise the period list is shown
    ''' (except at a payroll bureau in a centralised setup, which picks dates only, as in LoadSteps)
    ''' and fed the selected sites. The early exit leaves SiteList as it was.
    ''' </summary>
    Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' A count above one covers every multi-site selection.
        If frmSiteList(False) > 1 Then
            frmDates.ShowPeriodSel = False
            frmDates.ShowDateSel = True
            Exit Sub
        End If
        frmDates.ShowPeriodSel = Not (_comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
        ' Passes the chosen sites to the date selector so that its period list is built for them.
        frmDates.SiteList = frmSiteList.SelectedSitesGarviDexList

    End Sub

    ''' <summary>
    ''' WeekEndson is compared with the start of each formatted date column name; a match closes a
    ''' week subtotal in daily mode.
    ''' </summary>
    Public Sub MakeDataTable(Optional ByVal WeekEndson As String = "Sun")

        Dim WeekNo As Integer
        Dim WeekClosed As Boolean
        Dim ColsToMake As List(Of String)
        Dim ColNames As List(Of String)
        Dim SelectDates As List(Of Date)
        Dim CurPeriodType As frmRGDateRangeOrPeriodSelection.ePeriodType
        Dim DayCount As Long, DayCounter As Long
        Dim WeekDayCount As Long, WeekDayCounter As Long
        Dim DateComp As Date
        Dim MonthDayCount As Long, MonthDayCounter As Long
        Dim MonthEnd As Date
        Dim ColName As String
        Dim WeekColName As String
        Dim WeekCols As List(Of String)
        Dim LastWeekColName As String
        Dim CurCol2 As Integer
        Dim CloneTable As DataTable

        ' Both the table and the index are replaced, not cleared, so no column or grouping from an
        ' earlier run survives.
        mResultsTable = New DataTable
        SitesIndex = New SortedList(Of String, List(Of String))

        ' CloneTable holds the same table object as mResultsTable, not a copy; columns added
        ' through either name land in the same table.
        CloneTable = mResultsTable
        CloneTable.Columns.Add(StringTable.StringTable.GetMessageText(319492))
        CloneTable.Columns.Add(StringTable.StringTable.GetMessageText(44968))
        CloneTable.Columns.Add(StringTable.StringTable.GetMessageText(579382))

        WeekNo = 1
        WeekClosed = False
        ColsToMake = New List(Of String)
        ColNames = New List(Of String)
        SelectDates = New List(Of Date)

        CurPeriodType = frmDates.DatePeriodType

        ' Builds the list of date columns. Daily mode lists every day from start to end inclusive.
        ' Weekly and monthly modes walk every day and keep each distinct week-end or month-end
        ' date once. For example, a range from the 1st to the 10th gives ten daily columns, or one
        ' monthly column when both days fall in the same month.
        Select Case CurPeriodType
            Case frmRGDateRangeOrPeriodSelection.ePeriodType.Day
                ' CurCol2 is assigned in each branch but is not read later in this method.
                CurCol2 = CInt(DateDiff(DateInterval.Day, frmDates.dtpStart.Value.Date, frmDates.dtpEnd.Value.Date))
                DayCount = DateDiff(DateInterval.Day, frmDates.dtpStart.Value.Date, frmDates.dtpEnd.Value.Date)
                For DayCounter = 0 To DayCount
                    SelectDates.Add(frmDates.dtpStart.Value.AddDays(DayCounter))
                Next

            Case frmRGDateRangeOrPeriodSelection.ePeriodType.Week
                CurCol2 = CInt(DateDiff(DateInterval.Day, frmDates.dtpStart.Value.Date, frmDates.dtpEnd.Value.Date))
                WeekDayCount = DateDiff(DateInterval.Day, frmDates.dtpStart.Value.Date, frmDates.dtpEnd.Value.Date)
                For WeekDayCounter = 0 To WeekDayCount
                    DateComp = ReportHelper.EOWDate(frmDates.dtpStart.Value.AddDays(WeekDayCounter))
                    ' Consecutive days share the same week end, so the Contains check keeps one
                    ' column per week.
                    If Not SelectDates.Contains(DateComp) Then
                        SelectDates.Add(DateComp)
                    End If
                Next

            Case frmRGDateRangeOrPeriodSelection.ePeriodType.Month
                CurCol2 = CInt(DateDiff(DateInterval.Month, frmDates.dtpStart.Value.Date, frmDates.dtpEnd.Value.Date))
                MonthDayCount = DateDiff(DateInterval.Day, frmDates.dtpStart.Value.Date, frmDates.dtpEnd.Value.Date)
                For MonthDayCounter = 0 To MonthDayCount
                    MonthEnd = ReportHelper.EOMDate(frmDates.dtpStart.Value.AddDays(MonthDayCounter))
                    If Not SelectDates.Contains(MonthEnd) Then
                        SelectDates.Add(MonthEnd)
                    End If
                Next

        End Select

        For Each DateVal As Date In SelectDates
            WeekClosed = False
            ' Column names come from the same format string that AddToTable, CalcPercentRows and
            ' GetData use, so a value lands in a column only if its date formats to exactly this
            ' name.
            ColName = Format(DateVal, StringTable.StringTable.GetMessageText(69968))
            CloneTable.Columns.Add(ColName, System.Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777367)))
            ColsToMake.Add(ColName)

            ' In mode 0, when a date's name begins with WeekEndson, a numbered week column is
            ' added after it. It is mapped to all date columns collected since the previous week
            ' column. For example, dates d1 to d6 where only d4 matches give week 1 = d1..d4, and
            ' week 2 is left for d5 and d6.
            If ColName.StartsWith(WeekEndson) Then
                If frmDates.DatePeriodType = 0 Then
                    WeekColName = StringTable.StringTable.GetMessageText(246926) & WeekNo.ToString & StringTable.StringTable.GetMessageText(257816)
                    mResultsTable.Columns.Add(WeekColName, System.Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777367)))
                    WeekNo = WeekNo + 1
                    WeekClosed = True
                    ' Copies the pending list because ColsToMake is cleared next; storing
                    ' ColsToMake itself would leave the index entry empty.
                    WeekCols = New List(Of String)
                    WeekCols.AddRange(ColsToMake)
                    SitesIndex.Add(WeekColName, WeekCols)
                    ColsToMake.Clear()
                    ColNames.Add(WeekColName)
                End If
            End If

            ' Outside mode 0 the total sums the date columns directly; in mode 0 it sums the week
            ' columns collected in ColNames.
            If frmDates.DatePeriodType <> 0 Then
                ColNames.Add(ColName)
            End If
        Next

        ' WeekClosed is reset for each date, so it reflects only the last date. If that date did
        ' not end a week, the remaining days form one more week column, and ColsToMake is stored
        ' as is because it is not cleared afterwards.
        If Not WeekClosed Then
            If frmDates.DatePeriodType = 0 Then
                LastWeekColName = StringTable.StringTable.GetMessageText(246926) & WeekNo.ToString & StringTable.StringTable.GetMessageText(257816)
                mResultsTable.Columns.Add(LastWeekColName, System.Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777367)))
                WeekNo = WeekNo + 1
                WeekClosed = True
                SitesIndex.Add(LastWeekColName, ColsToMake)
                ColNames.Add(LastWeekColName)
            End If
        End If

        ' The total column is mapped to ColNames: week columns in mode 0, otherwise every date
        ' column.
        CloneTable.Columns.Add(StringTable.StringTable.GetMessageText(579404), System.Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777367)))
        SitesIndex.Add(StringTable.StringTable.GetMessageText(579404), ColNames)
        ' The site code and row-kind columns come after the date columns; AddToTable writes both
        ' on every call.
        CloneTable.Columns.Add(StringTable.StringTable.GetMessageText(43298))
        CloneTable.Columns.Add(StringTable.StringTable.GetMessageText(579440), System.Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777220)))

        CloneTable = Nothing

    End Sub

    ''' <summary>
    ''' Adds Salesval to the cell for one site, department, row label and row kind at the column
    ''' named by DateCol. Rows are found by site name, not by site code.
    ''' </summary>
    Public Sub AddToTable(ByVal Sitecode As String, ByVal Sitename As String, Dept As String, RowName As String, DateCol As Date, Salesval As Single, RowEnum As eSalesCols)

        Dim TempTable As DataTable

        Dim FoundRows() As DataRow, TableRow As DataRow
        Dim ColItem As String
        Dim SearchStr As String

        ' Values are trimmed before both the lookup and the store, so padded and unpadded names
        ' hit the same row.
        Sitename = Sitename.Trim
        Dept = Dept.Trim
        RowName = RowName.Trim

        ' The filter text is built from string-table fragments with each value escaped and
        ' single-quoted; the row kind is matched by its integer value.
        SearchStr = StringTable.StringTable.GetMessageText(579468) & ReportHelper.Squote(ReportHelper.EscapeSql(Sitename))
        SearchStr = SearchStr & StringTable.StringTable.GetMessageText(579500) & ReportHelper.Squote(ReportHelper.EscapeSql(Dept))
        SearchStr = SearchStr & StringTable.StringTable.GetMessageText(579544) & ReportHelper.Squote(ReportHelper.EscapeSql(RowName))
        SearchStr = SearchStr & StringTable.StringTable.GetMessageText(579586) & CInt(RowEnum).ToString

        TempTable = mResultsTable
        FoundRows = TempTable.Select(SearchStr)

        ' DateCol must already be mapped to the period end in weekly or monthly mode; otherwise
        ' the name matches no column created by MakeDataTable and setting the item fails.
        ColItem = Format(DateCol, StringTable.StringTable.GetMessageText(69968))

        ' A new row, or an empty cell in a found row, is set to 0 first, so that the addition
        ' below starts from zero instead of DBNull.
        If FoundRows.Length = 0 Then
            TableRow = TempTable.NewRow()
            TempTable.Rows.Add(TableRow)
            TableRow.Item(ColItem) = 0
        Else
            TableRow = FoundRows(0)
            If IsDBNull(TableRow.Item(ColItem)) Then
                TableRow.Item(ColItem) = 0
            End If
        End If

        TableRow.Item(StringTable.StringTable.GetMessageText(319492)) = Sitename
        TableRow.Item(StringTable.StringTable.GetMessageText(43298)) = Sitecode
        TableRow.Item(StringTable.StringTable.GetMessageText(44968)) = Dept
        TableRow.Item(StringTable.StringTable.GetMessageText(579382)) = RowName
        TableRow.Item(StringTable.StringTable.GetMessageText(579440)) = RowEnum
        ' Values accumulate: two calls for the same row and column with 5 and 3 leave 8. This is
        ' how the daily sales of a week or month add up into one period column.
        TableRow.Item(ColItem) = TableRow.Item(ColItem) + Salesval

        TempTable = Nothing

    End Sub

    ''' <summary>
    ''' Clones the shared location and access settings and restores them at the end or on any
    ''' exception. It then builds the table, fills it site by site, computes the grouped columns and
    ''' ratio rows, and declares the grid columns.
    ''' </summary>
    Public Overrides Function GetData() As DataTable
        Dim xName As String
        Dim CurUser As String
        Dim SavedGarviDex As clGarviDexSettings
        Dim AccessCred As clAccess
        Dim RptDate As Date, FinishDate As Date, CurDate As Date
        Dim WeekEndString As String
        Dim SiteDeptKeys As List(Of String)
        Dim xCounter As Integer
        Dim MaxColWidth As Integer
        Dim UsingFromDate As String
        Dim LastSite As Integer, SiteCounter As Integer
        Dim SiteFiles As clsSiteFiles
        Dim Sname As String
        Dim DateCol As Date
        Dim CurColumn As String
        Dim RowItems As Single
        Dim SalesPeriods As SortedList(Of String, SortedList(Of Date, clSalesInfo))
        Dim AddColCounter As Integer
        Dim rc As Single
        Dim RowTotal As Single
        Dim SiteKey As String, DeptKey As String, SearchStr As String
        Dim XRows() As DataRow
        Dim Row6 As DataRow, Row7 As DataRow, Row12 As DataRow, Row13 As DataRow
        Dim PctBase As Single, PctVal As Single, PctResult As Single
        Dim StopCounter As Long, StartCounter As Long
        Dim DayColName As String, WeekColName As String, LastWeekColName As String
        Dim PrevDayColName As String
        Dim WeekAdded As Boolean
        Dim ColProps As clGRidActions.ClColumnProperties

        ShowTotalsAtTop = True
        CurUser = modSession.Username
        SavedGarviDex = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        AccessCred = _comodMain.Clone(_comodFiles.Access)
        CurDate = frmDates.dtpStart.Value
        RptDate = CurDate.Date
        CurDate = frmDates.dtpEnd.Value
        FinishDate = CurDate.Date

        Try
            ' Without a checked period, the week end falls back to the string-table default.
            ' Otherwise the text after the separator in the first checked period is parsed as a
            ' date and formatted for the StartsWith comparison in MakeDataTable and below.
            WeekEndString = StringTable.StringTable.GetMessageText(52312)
            If frmDates.chkPeriod.CheckedItems.Count > 0 Then
                WeekEndString = Format(CDate(Split(CStr(frmDates.chkPeriod.CheckedItems(0)), StringTable.StringTable.GetMessageText(530622))(1).Trim), StringTable.StringTable.GetMessageText(52292))
            End If

            MakeDataTable(WeekEndString)

            ' Walks the selected sites by position, from 0 to count minus 1; a count of zero runs
            ' no iterations.
            LastSite = frmSiteList(False) - 1
            For SiteCounter = 0 To LastSite
                xName = frmSiteList.SelectedSitesList(True).Keys(SiteCounter)
                ShowProgress(SiteCounter + 1, frmSiteList(False), StringTable.StringTable.GetMessageText(551822))

                SiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, xName, SavedGarviDex, AccessCred)

                ' A site whose account fails to load adds no rows, but it is still unlocked below.
                If CompilerShims.RosterHelpers.TryLoadAccount(xName) Then
                    SalesPeriods = SiteFiles.Site_ListOfSalesByDept_V1(Me, RptDate, FinishDate)
                    Sname = SiteFiles.SiteName()

                    For Each xDept As String In SalesPeriods.Keys
                        For Each SalesDate As Date In SalesPeriods(xDept).Keys
                            DateCol = SalesDate
                            ' Each date yields 14 row kinds, numbered 0 to 13 and added in that
                            ' order. The ratio code relies on this order when it picks rows by
                            ' position.
                            For AddColCounter = 0 To 13
                                CurColumn = SalesPeriods(xDept)(SalesDate).EnumWording(AddColCounter, Not SiteFiles.SiteSettings_V1().UseSales)
                                RowItems = SalesPeriods(xDept)(SalesDate)(AddColCounter)

                                If frmDates.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Week Then
                                    DateCol = ReportHelper.EOWDate(DateCol)
                                ElseIf frmDates.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Month Then
                                    DateCol = ReportHelper.EOMDate(DateCol)
                                End If

                                AddToTable(xName, Sname, xDept, CurColumn, DateCol, RowItems, AddColCounter)
                                ' With several sites, each value is also added to a combined row
                                ' under a fixed name with an empty department, which sums all
                                ' sites.
                                If frmSiteList(False) > 1 Then
                                    AddToTable(StringTable.StringTable.GetMessageText(579634), StringTable.StringTable.GetMessageText(579634), "", CurColumn, DateCol, RowItems, AddColCounter)
                                End If
                            Next

                            ' Recomputes the ratio rows for this date column after its 14 values
                            ' have been added.
                            CalcPercentRows(xName, xDept, Format(DateCol, StringTable.StringTable.GetMessageText(69968)))
                            If frmSiteList(False) > 1 Then
                                CalcPercentRows(StringTable.StringTable.GetMessageText(579634), "", Format(DateCol, StringTable.StringTable.GetMessageText(69968)))
                            End If
                        Next
                    Next
                End If

                CompilerShims.RosterHelpers.UnlockForm(Nothing, CurUser, True, False)
            Next

            _comodLockForm.ForceReEnableControls(Nothing)

            SiteDeptKeys = New List(Of String)
            ' One pass both collects the distinct site and department keys and fills each computed
            ' column by summing its member columns, treating DBNull as 0.
            For Each XRow As Object In mResultsTable.Rows
                Dim RowKey As Object
                RowKey = XRow(StringTable.StringTable.GetMessageText(579660)) + StringTable.StringTable.GetMessageText(33444) + ReportHelper.DBValue(XRow(StringTable.StringTable.GetMessageText(44968)))
                If Not SiteDeptKeys.Contains(CStr(RowKey)) Then
                    SiteDeptKeys.Add(CStr(RowKey))
                End If

                For Each GroupKey As String In SitesIndex.Keys
                    rc = 0
                    For Each ColKey As String In SitesIndex(GroupKey)
                        rc = rc + If(IsDBNull(XRow(ColKey)), 0, XRow(ColKey))
                    Next
                    XRow(GroupKey) = rc
                Next
            Next

            ' A second pass over the same groups means that a total built from week columns sees
            ' the week sums already filled in by the first pass, whatever order the sorted keys
            ' take.
            For Each TotalRow As Object In mResultsTable.Rows
                For Each GroupKey As String In SitesIndex.Keys
                    RowTotal = 0
                    For Each ColKey As String In SitesIndex(GroupKey)
                        RowTotal = RowTotal + If(IsDBNull(TotalRow(ColKey)), 0, TotalRow(ColKey))
                    Next
                    TotalRow(GroupKey) = RowTotal
                Next
            Next

            ' The grouped sums also added up the ratio rows, so the ratios are recomputed for each
            ' computed column from the summed base rows. Keys with an empty site part are skipped.
            For Each RowKeyText As String In SiteDeptKeys
                SiteKey = Split(RowKeyText, StringTable.StringTable.GetMessageText(33444))(0)
                If SiteKey <> "" Then
                    DeptKey = ""
                    If Split(RowKeyText, StringTable.StringTable.GetMessageText(33444)).Length = 2 Then
                        DeptKey = Split(RowKeyText, StringTable.StringTable.GetMessageText(33444))(1)
                    End If

                    SearchStr = StringTable.StringTable.GetMessageText(552820) & ReportHelper.Squote(ReportHelper.EscapeSql(SiteKey))
                    SearchStr = SearchStr & StringTable.StringTable.GetMessageText(571704) & ReportHelper.Squote(ReportHelper.EscapeSql(DeptKey))
                    XRows = mResultsTable.Select(SearchStr)

                    ' Picks the matched rows by position as row kinds 6, 7, 12 and 13; this relies
                    ' on the matched rows coming back in the order their kinds were first added.
                    Row6 = XRows(6)
                    Row7 = XRows(7)
                    Row12 = XRows(12)
                    Row13 = XRows(13)

                    For Each ColKey As String In SitesIndex.Keys
                        PctBase = 0
                        PctVal = 0
                        PctResult = 0

                        PctVal = Val(ReportHelper.DBValue(XRows(3)(ColKey)))
                        PctBase = Val(ReportHelper.DBValue(XRows(0)(ColKey)))
                        ' Row 6 = 100 × row 3 ÷ row 0, and Row 7 = 100 × row 4 ÷ row 1. For
                        ' example, 25 over 200 gives 12.5. A zero base leaves 0.
                        If PctBase <> 0 Then PctResult = 100 * PctVal / PctBase
                        Row6(ColKey) = PctResult

                        PctResult = 0
                        PctVal = Val(ReportHelper.DBValue(XRows(4)(ColKey)))
                        PctBase = Val(ReportHelper.DBValue(XRows(1)(ColKey)))
                        If PctBase <> 0 Then PctResult = 100 * PctVal / PctBase
                        Row7(ColKey) = PctResult

                        PctResult = 0
                        PctVal = Val(ReportHelper.DBValue(XRows(0)(ColKey)))
                        PctBase = Val(ReportHelper.DBValue(XRows(9)(ColKey)))
                        ' Rows 12 and 13 are plain quotients without the 100 factor: row 0 ÷ row 9
                        ' and row 1 ÷ row 10. For example, 200 over 8 gives 25.
                        If PctBase <> 0 Then PctResult = PctVal / PctBase
                        Row12(ColKey) = PctResult

                        PctResult = 0
                        PctVal = Val(ReportHelper.DBValue(XRows(1)(ColKey)))
                        PctBase = Val(ReportHelper.DBValue(XRows(10)(ColKey)))
                        If PctBase <> 0 Then PctResult = PctVal / PctBase
                        Row13(ColKey) = PctResult
                    Next
                End If
            Next

            ShrinkToFit = True
            ' The first three grid columns repeat when the grid overflows to another page.
            ColumnsToRepeatOnOverflow = 3

            ColProps = GridActions.addColumn(StringTable.StringTable.GetMessageText(34428), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ColProps.PageBreak = False
            ColProps.GroupBy = True

            ColProps = GridActions.addColumn(StringTable.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ' Only the site-name column starts a new page; all three leading columns group the
            ' rows.
            ColProps.PageBreak = True
            ColProps.GroupBy = True

            ColProps = GridActions.addColumn(StringTable.StringTable.GetMessageText(44968), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ColProps.PageBreak = False
            ColProps.GroupBy = True

            ' Site code and row kind are declared but marked private, so they are kept out of the
            ' visible columns.
            GridActions.addColumn(StringTable.StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            GridActions.addColumn(StringTable.StringTable.GetMessageText(579440), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

            xCounter = 1
            WeekAdded = False
            MaxColWidth = 70
            UsingFromDate = StringTable.StringTable.GetMessageText(496520)

            ' Grid columns are laid out one per date column of the table, counted from the start
            ' date, followed by week columns and the grand total.
            StopCounter = DateDiff(DateInterval.Day, frmDates.dtpStart.Value.Date, frmDates.dtpEnd.Value.Date)
            PrevDayColName = ""
            ' Walks the range day by day and maps each day to its period end like MakeDataTable,
            ' so grid column names match the table columns. Repeats of the previous name are
            ' skipped, which leaves one column per week or month.
            For StartCounter = 0 To StopCounter
                WeekAdded = False
                CurDate = frmDates.dtpStart.Value
                CurDate = CurDate.Date
                CurDate = CurDate.AddDays(StartCounter)
                If frmDates.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Week Then
                    CurDate = ReportHelper.EOWDate(CurDate)
                ElseIf frmDates.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Month Then
                    CurDate = ReportHelper.EOMDate(CurDate)
                End If
                DayColName = CurDate.ToString(StringTable.StringTable.GetMessageText(69968))
                If DayColName = PrevDayColName Then Continue For
                PrevDayColName = DayColName

                ColProps = GridActions.addColumn(DayColName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                ColProps.ColumnFormat = UsingFromDate
                ColProps.WordWrap = True
                ColProps.WordWrapColWidth = MaxColWidth

                ' xCounter numbers the week columns the same way WeekNo does in MakeDataTable, so
                ' the grid names match the table's week columns.
                If frmDates.DatePeriodType = 0 And DayColName.StartsWith(WeekEndString) Then
                    WeekColName = StringTable.StringTable.GetMessageText(246926) & xCounter.ToString & StringTable.StringTable.GetMessageText(257816)
                    xCounter = xCounter + 1
                    WeekAdded = True

                    ColProps = GridActions.addColumn(WeekColName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    ColProps.ColumnFormat = UsingFromDate
                    ColProps.WordWrap = True
                    ColProps.WordWrapColWidth = MaxColWidth
                End If
            Next

            ColProps = GridActions.addColumn(StringTable.StringTable.GetMessageText(579680), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ColProps.ColumnFormat = UsingFromDate
            ColProps.WordWrap = True
            ColProps.WordWrapColWidth = MaxColWidth

            ' WeekAdded reflects only the last day. In daily view, if the last day did not add a week
            ' column, one more is appended after the grand total.
            If Not WeekAdded And frmDates.DatePeriodType = 0 Then
                LastWeekColName = StringTable.StringTable.GetMessageText(246926) & xCounter.ToString & StringTable.StringTable.GetMessageText(257816)

                ColProps = GridActions.addColumn(LastWeekColName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                ColProps.ColumnFormat = UsingFromDate
                ColProps.WordWrap = True
                ColProps.WordWrapColWidth = MaxColWidth
            End If

            GridActions.ShowGrandTotal = True
            _ReportGroup.ShowGroups = True
            _ReportGroup.FilterRow = True

            ' Rebuilds the report title from the chosen dates once the data is ready.
            TitleValuesChanged(Nothing, Nothing)

            CompilerShims.RosterHelpers.UnlockForm(Nothing, CurUser, True, False)

            ' Puts back the settings cloned at the start, undoing any switch made while loading
            ' each site.
            _comodFiles.GarviDex = SavedGarviDex
            _comodFiles.Access = AccessCred

            GetData = mResultsTable

        Catch ex As Exception
            CompilerShims.RosterHelpers.UnlockForm(Nothing, CurUser, True, False)
            _comodLockForm.ForceReEnableControls(Nothing)
            _comodFiles.GarviDex = SavedGarviDex
            _comodFiles.Access = AccessCred
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' The title is the base report name followed by the start and end dates, each formatted with
    ''' the same string-table format and joined by string-table separators.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As EventArgs)

        Dim ReportName As String = Me.BaseReportName
        Dim CurDate As Date, StartDate As String, EndDate As String
        CurDate = frmDates.dtpStart.Value
        StartDate = CurDate.ToString(StringTable.StringTable.GetMessageText(17108))
        CurDate = frmDates.dtpEnd.Value
        EndDate = CurDate.ToString(StringTable.StringTable.GetMessageText(17108))
        ReportName = ReportName & StringTable.StringTable.GetMessageText(550102) & StartDate & StringTable.StringTable.GetMessageText(125730) & EndDate
        Me.ReportTitle = ReportName

    End Sub


    ''' <summary>
    ''' Sets ratio rows 6, 7, 12 and 13 for one site, department and column, using the same formulas
    ''' as GetData. At least 14 rows must match, or indexing past the array end throws. Because
    ''' values accumulate, a later call for the same column recomputes from the larger sums, so the
    ''' last call leaves the ratios of the full period.
    ''' </summary>
    Private Sub CalcPercentRows(SiteName As String, Dept As String, ColName As String)
        Dim SearchStr As String
        Dim FoundRows As DataRow()
        Dim Row6 As DataRow
        Dim Row7 As DataRow
        Dim Row12 As DataRow

        ' Rows are matched on site and department only, so every row kind of that pair is returned
        ' and picked by position.
        SearchStr = StringTable.StringTable.GetMessageText(579716) & ReportHelper.Squote(ReportHelper.EscapeSql(SiteName.Trim))
        SearchStr = SearchStr & StringTable.StringTable.GetMessageText(579500) & ReportHelper.Squote(ReportHelper.EscapeSql(Dept.Trim))

        FoundRows = mResultsTable.Select(SearchStr)
        Row6 = FoundRows(6)
        Row7 = FoundRows(7)
        Row12 = FoundRows(12)

        Dim Row13 As DataRow = FoundRows(13)
        Dim LoghDMembers As Single = 0, XSalesVal As Single = 0, PR As Single = 0

        XSalesVal = Val(ReportHelper.DBValue(FoundRows(3)(ColName)))
        LoghDMembers = Val(ReportHelper.DBValue(FoundRows(0)(ColName)))
        ' A zero base leaves PR at 0 instead of dividing by zero; PR is reset before each ratio so
        ' that no earlier result carries over.
        If LoghDMembers <> 0 Then PR = 100 * XSalesVal / LoghDMembers
        Row6(ColName) = PR

        PR = 0
        XSalesVal = Val(ReportHelper.DBValue(FoundRows(4)(ColName)))
        LoghDMembers = Val(ReportHelper.DBValue(FoundRows(1)(ColName)))
        If LoghDMembers <> 0 Then PR = 100 * XSalesVal / LoghDMembers
        Row7(ColName) = PR

        PR = 0
        XSalesVal = Val(ReportHelper.DBValue(FoundRows(0)(ColName)))
        LoghDMembers = Val(ReportHelper.DBValue(FoundRows(9)(ColName)))
        If LoghDMembers <> 0 Then PR = XSalesVal / LoghDMembers
        Row12(ColName) = PR

        PR = 0
        XSalesVal = Val(ReportHelper.DBValue(FoundRows(1)(ColName)))
        LoghDMembers = Val(ReportHelper.DBValue(FoundRows(10)(ColName)))
        If LoghDMembers <> 0 Then PR = XSalesVal / LoghDMembers
        Row13(ColName) = PR
    End Sub

End Class
End Namespace
