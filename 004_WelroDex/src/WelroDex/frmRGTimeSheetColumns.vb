' Builds a two-week timesheet report of hours and, for users with either financial permission,
' wages, broken down by site, staff member, week and timesheet pay column. The site selection step
' feeds LoadTSColumns, which gathers pay column names per site into the checklist, and
' ValidTabInfo triggers that load and requires at least one checked column. GetData2 then walks
' each selected site's timesheets, shifts and splits. It sends each amount through AddRow into the
' DataTable shaped by MakeDataTable, and records which columns are flagged not-to-payroll or
' excluded from hours paid. Once the grid is filled, c1GridLoaded hides columns with no values,
' and FormatHeadings builds two-row day headings and colours the flagged rows from those recorded
' lists.
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core

Namespace WelroDex
Public Class frmRGTimeSheetColumns

#Region "Variables"
    ''' <summary>
    ''' The report ID and title come from the message table and are handed to the base form on load.
    ''' </summary>
    Private mReportID As String = StringTable.StringTable.GetMessageText(587122)
    Private mReportTitle As String = StringTable.StringTable.GetMessageText(587134)
    Private mUtils As New Utils
    ''' <summary>
    ''' The site selection collector is the form's only step; its end date, site list and site count
    ''' drive every load and data pass below.
    ''' </summary>
    Private mSiteSelection As New frmRGSiteListSelection
    Private mStaff As New SortedList(Of String, clStaff)
    ''' <summary>
    ''' MakeDataTable rebuilds this on each GetData2 run and AddRow fills it; it is replaced by a
    ''' sorted copy before being returned.
    ''' </summary>
    Private mData As DataTable = New DataTable
    Private mFirstLoad As Boolean = True
    ''' <summary>
    ''' Union of pay column names over every site loaded so far. It is only added to, so names from
    ''' sites that were later deselected stay listed.
    ''' </summary>
    Private mTSColumnNames As New List(Of String)
    ''' <summary>
    ''' Per-site cache of trimmed pay column names, keyed by site code; a site's timesheets are read
    ''' for this only the first time the site is seen.
    ''' </summary>
    Private mSiteColumns As New SortedList(Of String, List(Of String))
    Private mSiteFiles As SortedList(Of String, clsSiteFiles) = New SortedList(Of String, clsSiteFiles)
    Private mBlueColour As Color = Color.LightSkyBlue
    Private mGreenColour As Color = Color.LightGreen
    Private mRedColour As Color = Color.PaleVioletRed
    ''' <summary>
    ''' Names of pay columns flagged not-to-payroll or excluded from hours paid. GetData2 collects
    ''' them and FormatHeadings reads them to style rows; both lists only grow across runs.
    ''' </summary>
    Private mNotToPayrollColumns As New List(Of String)
    Private mExclFromHrsColumns As New List(Of String)
#End Region

#Region "Open and Close"

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmRGTimeSheetColumns_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loading is raised only while the form is skinned and fitted to the screen, then cleared.
        Me.Loading = True
        Me.ReportID = mReportID
        Me.ReportTitle = mReportTitle
        Dim oForm As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(oForm, True)
        Me.Loading = False
        Me.DoNotDatabind = True
    End Sub

    Private Sub frmRGTimeSheetColumns_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
    End Sub

    ''' <summary>
    ''' Registers the site selection as the single step, then hooks grid events: a change of groups
    ''' re-runs the empty-column check, and ReportReady triggers heading formatting.
    ''' </summary>
    Public Overrides Sub LoadSteps()
        Dim lStep As Integer = -1

        lStep = Me.AddStep(StringTable.StringTable.GetMessageText(576488), "", 0, Nothing)
        Call Me.AddCollectorToStep(lStep, mSiteSelection, DockStyle.Fill)

        AddHandler _ReportGroup.GroupsChanged, AddressOf c1GridLoaded
        AddHandler Me.ReportReady, AddressOf FormatHeadings
    End Sub

#End Region

#Region "Form Functionality"

    ''' <summary>
    ''' Reloads the column checklist with the form disabled, so no input reaches it while timesheets
    ''' are read.
    ''' </summary>
    Public Sub InfoChanged()
        Call EnableMe(False)
        Call LoadTSColumns(mSiteSelection.grdSiteList, Nothing)
        Call EnableMe(True)
    End Sub

    ''' <summary>
    ''' Fills the column checklist from the selected sites' timesheets for the 14-day span, reading
    ''' each site once and merging its names into the union list.
    ''' </summary>
    Public Sub LoadTSColumns(ByVal Sender As Object, ByVal e As System.EventArgs)
        ' The selection's default member, called with False, gives the site count used as the loop
        ' bound.
        Dim NumSites As Integer = mSiteSelection(False)
        ' Nothing is loaded unless the selection's ucbyTS check passes.
        If Not mSiteSelection.ucbyTS(False) Then Exit Sub

        ' The end date is passed through a format string and back to a Date, and the start is 13
        ' days earlier, giving a 14-day span counted inclusively: an end on day 14 of a month
        ' starts on day 1.
        Dim EndDt As Date = CDate(Format(mSiteSelection.dtTsEndDate.Value, StringTable.StringTable.GetMessageText(17108)))
        Dim StartDt As Date = EndDt.AddDays(-13)
        Dim ParmStartDate As Date = StartDt
        Dim ParmEndDate As Date = EndDt
        Dim CurrentSite As String
        Dim SelectedSite As clsSiteFiles
        Dim Ts As List(Of Timesheet)
        Dim TSPayGroup As PayGroup
        Dim colName As String

        ShowProgress(True)
        For SiteCount As Integer = 0 To NumSites - 1
            ShowProgress(SiteCount, NumSites, StringTable.StringTable.GetMessageText(576818))
            CurrentSite = mSiteSelection.SelectedSitesList(False).Keys(SiteCount)
            If Not mSiteColumns.ContainsKey(CurrentSite) Then
                mSiteColumns.Add(CurrentSite, New List(Of String))
                ' Only the first timesheet's pay groups supply the site's column list; with no
                ' timesheets a new PayGroup is used instead.
                SelectedSite = CompilerShims.RosterHelpers.GetSiteFiles(Me, CurrentSite, _comodFiles.GarviDex, _comodFiles.Access)
                Ts = SelectedSite.Site_ListOfTimeSheets(Me, ParmStartDate, ParmEndDate, False, False, False)
                If Ts.Count > 0 Then
                    TSPayGroup = Ts(0).PayGroups
                Else
                    TSPayGroup = New PayGroup
                End If
                For PayColCt As Integer = 0 To TSPayGroup.Columns.Count - 1
                    colName = TSPayGroup.Columns(PayColCt).Name.Trim()
                    If Not mSiteColumns(CurrentSite).Contains(colName) Then
                        mSiteColumns(CurrentSite).Add(colName)
                    End If
                Next
            End If
            ' Cached and newly read sites alike merge their names into the union list, trimmed so
            ' that the same name with stray spaces is not listed twice.
            For Each SiteColumn As String In mSiteColumns(CurrentSite)
                If Not mTSColumnNames.Contains(SiteColumn.Trim()) Then
                    mTSColumnNames.Add(SiteColumn.Trim())
                End If
            Next
        Next

        ' The list view is rebuilt from the whole union each time, with each item's check state
        ' copied from the select-all box.
        lvTsColumns.Items.Clear()
        For ColNo As Integer = 0 To mTSColumnNames.Count - 1
            lvTsColumns.Items.Add(mTSColumnNames(ColNo)).Checked = chkSelAllTSColumns.Checked
        Next
        ShowProgress(False)
    End Sub

    ''' <summary>
    ''' Checks a step before moving on. Tab 0 needs at least one site; tab 1 needs the column list
    ''' loaded and at least one item checked.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        ValidTabInfo = True
        Dim msg As List(Of String) = New List(Of String)

        Select Case TabIndex
            Case 0
                If mSiteSelection(False) = 0 Then
                    msg.Add(StringTable.StringTable.GetMessageText(549002))
                    ValidTabInfo = False
                ElseIf lvTsColumns.Items.Count = 0 Then
                    ' Leaving the site step with an empty checklist loads the columns, so the next
                    ' step has names to show.
                    Call InfoChanged()
                End If
            Case 1
                ' Reaching the column step with nothing listed loads the columns and keeps the
                ' user on this step so they can pick.
                If lvTsColumns.Items.Count = 0 Then
                    Call InfoChanged()
                    ValidTabInfo = False
                ElseIf lvTsColumns.CheckedItems.Count = 0 Then
                    msg.Add(StringTable.StringTable.GetMessageText(587520))
                    ValidTabInfo = False
                End If
        End Select

        ' The result is also False when any message was collected, keeping any False set in the
        ' cases above.
        ValidTabInfo = ValidTabInfo AndAlso msg.Count = 0

        ' Messages are joined, each followed by a separator from the message table, and shown
        ' together in one dialog.
        Dim Msg2 As String = ""
        For Each sMsg As String In msg
            Msg2 = Msg2 & sMsg & StringTable.StringTable.GetMessageText(30732)
        Next
        If Msg2 <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, Msg2, MsgBoxStyle.Exclamation, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Applies the select-all box to every listed column; LoadTSColumns also uses this box for
    ''' newly listed items.
    ''' </summary>
    Private Sub chkSelAllTSColumns_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelAllTSColumns.CheckedChanged
        For ItemNo As Integer = 0 To lvTsColumns.Items.Count - 1
            lvTsColumns.Items(ItemNo).Checked = chkSelAllTSColumns.Checked
        Next
    End Sub

    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
    End Sub

#End Region

#Region "Functionality (Reporting)"

    ''' <summary>
    ''' Turns the flat column names into a two-row heading of day caption over an hours or paid
    ''' label, then colours rows whose pay column was flagged during GetData2.
    ''' </summary>
    Public Sub FormatHeadings()
        ' Runs only when the grid has no DataSource set; otherwise it leaves the grid untouched.
        If ReportGrid.DataSource IsNot Nothing Then Exit Sub

        ' Uses the same end-date conversion and 13-day offset as LoadTSColumns and GetData2, so
        ' the headings name the same dates as the data columns.
        Dim EndDt As Date = CDate(Format(mSiteSelection.dtTsEndDate.Value, StringTable.StringTable.GetMessageText(17108)))
        Dim StartDt As Date = EndDt.AddDays(-13)

        _ReportGroup.RemoveFilterRow()
        _ReportGroup.AllowSorting = False
        _ReportGroup.AllowDragging = CStr(False)
        ReportGrid.AllowFiltering = False
        ' Merging is limited to fixed rows, and enabling it on row 0 lets the hours and paid cells
        ' of one day, which get the same caption, join into one cell.
        ReportGrid.AllowMerging = AllowMergingEnum.FixedOnly
        ReportGrid.Rows(0).AllowMerging = True
        ' A second fixed row is inserted under the captions to hold the hours or paid labels.
        ReportGrid.Rows.Insert(1)
        ReportGrid.Rows.Fixed = 2
        ReportGrid.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

        Dim Headings As New List(Of String)
        Headings.Add(StringTable.StringTable.GetMessageText(181262))

        ' Both row styles are created only once per grid. Each is copied from an existing named
        ' style and then given its own back colour and italic font.
        If Not ReportGrid.Styles.Contains(StringTable.StringTable.GetMessageText(571220)) Then
            Dim NotToPayrollStyle As CellStyle = ReportGrid.Styles.Add(StringTable.StringTable.GetMessageText(571220), ReportGrid.Styles(StringTable.StringTable.GetMessageText(32746)))
            NotToPayrollStyle.BackColor = Color.Orange
            NotToPayrollStyle.Font = New Font(NotToPayrollStyle.Font, FontStyle.Italic)
        End If
        If Not ReportGrid.Styles.Contains(StringTable.StringTable.GetMessageText(571244)) Then
            Dim ExclFromHrsStyle As CellStyle = ReportGrid.Styles.Add(StringTable.StringTable.GetMessageText(571244), ReportGrid.Styles(StringTable.StringTable.GetMessageText(32746)))
            ExclFromHrsStyle.BackColor = Color.Yellow
            ExclFromHrsStyle.Font = New Font(ExclFromHrsStyle.Font, FontStyle.Italic)
        End If

        ' Headings are one message-text heading plus the first seven days of the span, formatted
        ' like the day columns in MakeDataTable so the name lookups below match.
        For DayNo As Integer = 0 To 6
            Headings.Add(Format(StartDt.AddDays(DayNo), StringTable.StringTable.GetMessageText(219136)))
        Next

        Dim HoursColName As String
        Dim PaidColName As String
        Dim HoursCol As Integer
        Dim PaidCol As Integer
        For HeadNo As Integer = 0 To Headings.Count - 1
            HoursColName = Headings(HeadNo) & StringTable.StringTable.GetMessageText(571314)
            PaidColName = Headings(HeadNo) & StringTable.StringTable.GetMessageText(576542)
            HoursCol = ReportGrid.Cols.IndexOf(HoursColName)
            PaidCol = ReportGrid.Cols.IndexOf(PaidColName)
            ' A column missing from the grid gives IndexOf -1 and is skipped, as happens for paid
            ' columns when the user lacks financial access.
            If HoursCol >= 0 Then
                ReportGrid.Rows(0)(HoursCol) = Headings(HeadNo).Replace(StringTable.StringTable.GetMessageText(21468), StringTable.StringTable.GetMessageText(12150))
                ReportGrid.Rows(1)(HoursCol) = StringTable.StringTable.GetMessageText(217854)
                ReportGrid.AutoSizeCol(HoursCol)
            End If
            If PaidCol >= 0 Then
                ReportGrid.Rows(0)(PaidCol) = Headings(HeadNo).Replace(StringTable.StringTable.GetMessageText(21468), StringTable.StringTable.GetMessageText(12150))
                ReportGrid.Rows(1)(PaidCol) = StringTable.StringTable.GetMessageText(523266)
                ReportGrid.AutoSizeCol(PaidCol)
            End If
        Next

        ' Data rows start after the fixed and frozen rows, and group node rows are skipped. The
        ' second style is applied after the first, so a column in both lists ends up with the
        ' excluded-from-hours colour.
        For RowNo As Integer = ReportGrid.Rows.Fixed + ReportGrid.Rows.Frozen To ReportGrid.Rows.Count - 1
            If Not ReportGrid.Rows(RowNo).IsNode Then
                If Not IsDBNull(ReportGrid.Rows(RowNo)(StringTable.StringTable.GetMessageText(587484))) Then
                    If ReportGrid.Rows(RowNo)(StringTable.StringTable.GetMessageText(587484)) IsNot Nothing Then
                        If mNotToPayrollColumns.Contains(ReportGrid.Rows(RowNo)(StringTable.StringTable.GetMessageText(587484)).ToString()) Then
                            ReportGrid.Rows(RowNo).Style = ReportGrid.Styles(StringTable.StringTable.GetMessageText(571220))
                        End If
                        If mExclFromHrsColumns.Contains(ReportGrid.Rows(RowNo)(StringTable.StringTable.GetMessageText(587484)).ToString()) Then
                            ReportGrid.Rows(RowNo).Style = ReportGrid.Styles(StringTable.StringTable.GetMessageText(571244))
                        End If
                    End If
                End If
            End If
        Next
        ReportGrid.AutoSizeRow(0)
    End Sub

    ''' <summary>
    ''' Hides each visible data column that holds no value in any non-node row, leaving the group
    ''' columns at the left unchecked.
    ''' </summary>
    Public Sub c1GridLoaded() Handles MyBase.GridLoaded
        Dim bEmpty As Boolean
        Dim CellValue As Object

        ' The first checked index is the number of comma-separated group names, so groups
        ' "site,week" start the check at column 2.
        For ColNo As Integer = _ReportGroup.Groups.Split(New Char() {","c}).ToList().Count To ReportGrid.Cols.Count - 1
            bEmpty = True
            If ReportGrid.Cols(ColNo).Visible Then
                For RowNo As Integer = ReportGrid.Rows.Fixed To ReportGrid.Rows.Count - 1
                    If Not ReportGrid.Rows(RowNo).IsNode Then
                        Try
                            ' A cell counts as a value when it is neither DBNull, Nothing, nor the
                            ' text from message 5324. An error reading a cell leaves it counted as
                            ' empty, and the row scan stops at the first value found.
                            If Not IsDBNull(ReportGrid(RowNo, ColNo)) Then
                                CellValue = ReportGrid(RowNo, ColNo)
                                If CellValue IsNot Nothing Then
                                    If CellValue.ToString() <> StringTable.StringTable.GetMessageText(5324) Then
                                        bEmpty = False
                                    ElseIf Not String.IsNullOrEmpty(CStr(ReportGrid(RowNo, ColNo))) AndAlso CellValue.ToString() <> StringTable.StringTable.GetMessageText(5324) Then
                                        bEmpty = False
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        If Not bEmpty Then Exit For
                    End If
                Next
                ' Columns already hidden are left alone; visible ones are hidden only when no
                ' value was found.
                ReportGrid.Cols(ColNo).Visible = Not bEmpty
            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates a fresh table with the text and typed columns that AddRow fills: site name, column
    ''' name, staff name, totals, week number and week label. Next come hours columns for FirstDate
    ''' and the six days after it, with paid columns only for users with either financial
    ''' permission, and finally two key columns. Only seven days get per-day columns, so AddRow adds
    ''' hours on later dates to the totals alone.
    ''' </summary>
    Public Sub MakeDataTable(ByVal FirstDate As Date, ByVal LastDate As Date, Optional ByVal WeekEndson As String = "Sun")
        Dim bFinAccess As Boolean
        Dim bAdFinAccess As Boolean
        Dim tmpString As String

        mData = New DataTable
        With mData
            .Columns.Add(StringTable.StringTable.GetMessageText(319492))
            .Columns.Add(StringTable.StringTable.GetMessageText(587484))
            .Columns.Add(StringTable.StringTable.GetMessageText(272256))
            .Columns.Add(StringTable.StringTable.GetMessageText(247246), Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777375)))
            .Columns.Add(StringTable.StringTable.GetMessageText(571290), Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777375)))
            .Columns.Add(StringTable.StringTable.GetMessageText(587614), Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777220)))
            .Columns.Add(StringTable.StringTable.GetMessageText(247056))

            ' Either financial permission is enough for paid columns; GetData2 and AddRow test the
            ' same pair, so the table and grid columns line up.
            bFinAccess = _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS)
            bAdFinAccess = _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)

            For OneDay As Integer = 0 To 6
                tmpString = Format(FirstDate.AddDays(OneDay), StringTable.StringTable.GetMessageText(219136))
                .Columns.Add(tmpString & StringTable.StringTable.GetMessageText(571314), Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777375)))
                If bFinAccess OrElse bAdFinAccess Then
                    .Columns.Add(tmpString & StringTable.StringTable.GetMessageText(576542), Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777375)))
                End If
            Next

            .Columns.Add(StringTable.StringTable.GetMessageText(43298))
            .Columns.Add(StringTable.StringTable.GetMessageText(67442))
        End With
    End Sub

    ''' <summary>
    ''' Builds the report table. It reads the checked column names, rebuilds mData, and walks every
    ''' selected site's timesheets for the 14-day span. Each split's hours and wage for a checked
    ''' column go to AddRow, and then it declares the grid columns and returns the rows sorted.
    ''' </summary>
    Public Function GetData2() As DataTable
        Dim EndDt As Date = CDate(Format(mSiteSelection.dtTsEndDate.Value, StringTable.StringTable.GetMessageText(17108)))
        Dim StartDt As Date = EndDt.AddDays(-13)
        Dim ParmStartDate As Date = StartDt
        Dim ParmEndDate As Date = EndDt

        Dim bCanseeFinancials As Boolean = _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS)
        Dim bCanseeAdminFin As Boolean = _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)

        ' Only checked column names reach the report, though the not-to-payroll and excluded lists
        ' are filled from every column met.
        Dim SelectedColumns As New List(Of String)
        For ColNo As Integer = 0 To lvTsColumns.CheckedItems.Count - 1
            SelectedColumns.Add(lvTsColumns.CheckedItems(ColNo).Text)
        Next

        Call MakeDataTable(ParmStartDate, ParmEndDate, StringTable.StringTable.GetMessageText(52312))
        ' Two fixed rows are set up front, matching the caption and label rows that FormatHeadings
        ' fills.
        ReportGrid.Rows.Fixed = 2

        Dim CurrentSite As String
        Dim SiteName As String
        Dim SelectedSite As clsSiteFiles
        Dim SiteAward As CustomisedAward
        Dim Ts As List(Of Timesheet)
        Dim TSAward As CustomisedAward
        Dim TSStart As Date
        Dim ThisDate As Date
        Dim ShiftDate As Date
        Dim StaffRec As StaffListItem
        Dim ColKey As Integer
        Dim TSColName As String
        Dim Hours As Single
        Dim Paid As Single
        Dim WeekNum As Integer

        For SiteCount As Integer = 0 To mSiteSelection(False) - 1
            ShowProgress(SiteCount, mSiteSelection(False) - 1, StringTable.StringTable.GetMessageText(551822))
            CurrentSite = mSiteSelection.SelectedSitesList(False).Keys(SiteCount)
            SelectedSite = CompilerShims.RosterHelpers.GetSiteFiles(Me, CurrentSite, _comodFiles.GarviDex, _comodFiles.Access)
            SiteName = SelectedSite.SiteName()
            ' Its result is not kept; it is called before StaffRecord and FullStaffName are used
            ' below.
            SelectedSite.Site_Stafflist()
            SiteAward = SelectedSite.Site_CustomisedAward(Me)
            Ts = SelectedSite.Site_ListOfTimeSheets(Me, ParmStartDate, ParmEndDate, False, False, False)

            For Each Timesh As Timesheet In Ts
                ' Each timesheet's award is chosen from the timesheet or the server, with the site
                ' award passed in, and the wage calculation uses it.
                TSAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(Timesh, SiteAward)
                With Timesh
                    TSStart = .StartDate
                    For DayNo As Integer = 0 To .Days.Count - 1
                        ThisDate = TSStart.AddDays(DayNo)
                        ' Timesheets can run past the span, so only days present in the timesheet
                        ' and inside the start and end dates are counted.
                        If .Days.Items.ContainsKey(ThisDate) And ThisDate >= ParmStartDate And ThisDate <= ParmEndDate Then
                            With .Days(ThisDate)
                                ShiftDate = ThisDate
                                For Each TSShift As Timesheet.Shift In .Shifts
                                    StaffRec = SelectedSite.StaffRecord(TSShift.StaffCode)
                                    ' Staff marked hidden on reports, and shifts with no splits,
                                    ' add nothing.
                                    If Not StaffRec.HideOnReports AndAlso TSShift.Splits.Count > 0 Then
                                        For Each TSSplit As Timesheet.Split In TSShift.Splits
                                            If TSSplit.TSColumns.Count > 0 Then
                                                For ColIdx As Integer = 0 To TSSplit.TSColumns.Count - 1
                                                    ' TSColumns keys are indexes into the timesheet's
                                                    ' pay group columns, which supply the name and
                                                    ' flags.
                                                    ColKey = TSSplit.TSColumns.Keys(ColIdx)
                                                    TSColName = Timesh.PayGroups.Columns(ColKey).Name
                                                    Paid = 0
                                                    ' Minutes become hours by dividing by 60, so 90
                                                    ' minutes gives 1.5.
                                                    Hours = TimesheetUtilsv2_0._Split.modAPISplit.GetColMinutes(TSSplit, ColKey, 0) / 60
                                                    If Not Timesh.PayGroups.Columns(ColKey).ExclFromHrsPaid Then
                                                        ' Cents are kept so totals are not rounded per split.
                                                        ' Columns excluded from hours paid keep Paid at 0.
                                                        Paid = CSng(TimesheetUtilsv2_0._Split.modAPISplit.GetColumnWage(TSSplit, ColKey, True, Timesh.PayGroups.Columns, TSAward, False))
                                                    End If
                                                    ' The flags are recorded for every column met,
                                                    ' checked or not, so FormatHeadings can style the
                                                    ' rows.
                                                    If Timesh.PayGroups.Columns(ColKey).NotToPayroll Then
                                                        If Not mNotToPayrollColumns.Contains(TSColName) Then
                                                            mNotToPayrollColumns.Add(TSColName)
                                                        End If
                                                    End If
                                                    If Timesh.PayGroups.Columns(ColKey).ExclFromHrsPaid Then
                                                        If Not mExclFromHrsColumns.Contains(TSColName) Then
                                                            mExclFromHrsColumns.Add(TSColName)
                                                        End If
                                                    End If
                                                    If SelectedColumns.Contains(TSColName) Then
                                                        ' Weeks count forward from the start date. A shift on
                                                        ' the start date gives 0 \ 7 + 1 = 1, and one on the
                                                        ' end date, 13 days later, gives 13 \ 7 + 1 = 2.
                                                        ' AddRow relies on this staying 1 or 2.
                                                        WeekNum = CInt(DateDiff(DateInterval.Day, ParmStartDate, ShiftDate) \ 7 + 1)
                                                        AddRow(CurrentSite, SiteName, TSShift.StaffCode, SelectedSite.FullStaffName(TSShift.StaffCode, False, Nothing), ShiftDate, WeekNum, ParmStartDate, ParmEndDate, TSColName, Hours, Paid)
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                Next
                            End With
                        End If
                    Next
                End With
            Next
        Next

        ' Grid columns are declared in display order. Three columns are set to group the report,
        ' and those set IsPrivate include the two key columns filled by AddRow.
        GridActions.addColumn(StringTable.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
        GridActions.addColumn(StringTable.StringTable.GetMessageText(247056), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
        GridActions.addColumn(StringTable.StringTable.GetMessageText(587632), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn(StringTable.StringTable.GetMessageText(587484), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
        GridActions.addColumn(StringTable.StringTable.GetMessageText(272256), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)

        Dim ColProps As clGRidActions.ClColumnProperties
        ColProps = GridActions.addColumn(StringTable.StringTable.GetMessageText(247246), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        ColProps.ColumnFormat = StringTable.StringTable.GetMessageText(31406)
        ColProps.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        If bCanseeFinancials OrElse bCanseeAdminFin Then
            ColProps = GridActions.addColumn(StringTable.StringTable.GetMessageText(571290), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ColProps.ColumnFormat = StringTable.StringTable.GetMessageText(552036)
            ColProps.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
        End If

        ' NumDays is 13 for the span, so this loop declares grid day columns for 14 dates, while
        ' the table has per-day columns only for the first seven.
        Dim NumDays As Integer = CInt(DateDiff(DateInterval.Day, ParmStartDate, ParmEndDate))
        Dim DayName As String
        For DayNo As Integer = 0 To NumDays
            DayName = Format(ParmStartDate.AddDays(DayNo), StringTable.StringTable.GetMessageText(219136))
            ColProps = GridActions.addColumn(DayName & StringTable.StringTable.GetMessageText(571314), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ColProps.ColumnFormat = StringTable.StringTable.GetMessageText(31406)
            ColProps.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            If bCanseeFinancials OrElse bCanseeAdminFin Then
                ColProps = GridActions.addColumn(DayName & StringTable.StringTable.GetMessageText(576542), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                ColProps.ColumnFormat = StringTable.StringTable.GetMessageText(552036)
                ColProps.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            End If
        Next

        GridActions.addColumn(StringTable.StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn(StringTable.StringTable.GetMessageText(67442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.ShowGrandTotal = True
        _ReportGroup.ShowGroups = False
        _ReportGroup.FilterRow = False
        AllowCustomisation = CStr(False)

        ' CopyToDataTable throws on an empty row set, so the sorted copy is taken only when rows
        ' exist; the sort expression comes from the message table.
        If mData.Rows.Count > 0 Then
            Dim SortedRows() As DataRow = mData.Select("", StringTable.StringTable.GetMessageText(587650))
            If SortedRows.Length > 0 Then
                mData = SortedRows.CopyToDataTable()
            End If
        End If
        Return mData
    End Function

    ''' <summary>
    ''' The base report calls GetData, which passes straight through to GetData2.
    ''' </summary>
    Public Overrides Function GetData() As DataTable
        Return GetData2()
    End Function

    ''' <summary>
    ''' Adds one shift split to the row for its site, staff member, pay column and week, creating
    ''' that row on first use. The table therefore holds one row per such combination, with per-day
    ''' and total sums.
    ''' </summary>
    Public Sub AddRow(ByVal SiteCode As String, ByVal SiteName As String, ByVal StaffCode As String, ByVal StaffName As String, ByVal WhichDate As Date, ByVal WeekNum As Integer, ByVal FromDate As Date, ByVal Todate As Date, ByVal TSColName As String, ByVal Hours As Single, ByVal Paid As Single)
        ' The filter is built from message-text fragments, with each value escaped and
        ' single-quoted; the week number is appended bare as a number.
        Dim Filter As String = StringTable.StringTable.GetMessageText(552820) & mUtils.Squote(mUtils.EscapeSql(SiteCode))
        Filter = Filter & StringTable.StringTable.GetMessageText(552846) & mUtils.Squote(mUtils.EscapeSql(StaffCode))
        Filter = Filter & StringTable.StringTable.GetMessageText(587754) & mUtils.Squote(mUtils.EscapeSql(TSColName.Trim()))
        Filter = Filter & StringTable.StringTable.GetMessageText(587810) & WeekNum.ToString()
        Dim FoundRows() As DataRow = mData.Select(Filter)

        Dim bFinAccess As Boolean = _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS)
        Dim bAdFinAccess As Boolean = _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)

        ' Week labels for the span: with 13 days between the dates, DayNo takes 0 then 7.
        ' WeekStart is therefore FromDate and then FromDate plus 7, giving two labels that each
        ' run from a start to six days after it.
        Dim WeekList As New List(Of String)
        Dim WeekStart As Date = FromDate
        Dim NumDays As Long = DateDiff(DateInterval.Day, FromDate, Todate)
        For DayNo As Long = 0 To NumDays Step 7
            WeekStart = WeekStart.AddDays(DayNo)
            WeekList.Add(StringTable.StringTable.GetMessageText(27652) & Format(WeekStart, StringTable.StringTable.GetMessageText(16782)) & StringTable.StringTable.GetMessageText(5448) & Format(WeekStart.AddDays(6), StringTable.StringTable.GetMessageText(16782)) & StringTable.StringTable.GetMessageText(27660))
        Next

        Dim DateText As String = Format(WhichDate, StringTable.StringTable.GetMessageText(219136))
        Dim ThisRow As DataRow
        ' A new row starts its hours total, and its paid total when visible, at 0 so that the +=
        ' below adds to a number.
        If FoundRows.Length = 0 Then
            ThisRow = mData.NewRow()
            ThisRow(StringTable.StringTable.GetMessageText(247246)) = 0
            If bFinAccess OrElse bAdFinAccess Then
                ThisRow(StringTable.StringTable.GetMessageText(571290)) = 0
            End If
            mData.Rows.Add(ThisRow)
        Else
            ThisRow = FoundRows(0)
        End If

        Dim HoursCol As String = DateText & StringTable.StringTable.GetMessageText(571314)
        Dim PaidCol As String = DateText & StringTable.StringTable.GetMessageText(576542)

        ' Per-day sums only go to dates that have a column in the table, and a DBNull cell is set
        ' to 0 before adding.
        If mData.Columns.Contains(HoursCol) Then
            If IsDBNull(ThisRow(HoursCol)) Then ThisRow(HoursCol) = 0
            ThisRow(HoursCol) += Hours
        End If
        If bFinAccess OrElse bAdFinAccess Then
            If mData.Columns.Contains(PaidCol) Then
                If IsDBNull(ThisRow(PaidCol)) Then ThisRow(PaidCol) = 0
                ThisRow(PaidCol) += Paid
            End If
        End If

        ' These fields are set on every call, not only when the row is new.
        ThisRow(StringTable.StringTable.GetMessageText(319492)) = SiteName
        ThisRow(StringTable.StringTable.GetMessageText(587614)) = WeekNum
        ' The week label is the number, formatted with a message-text format, followed by the
        ' matching WeekList entry, so WeekNum must be 1 or 2 here.
        ThisRow(StringTable.StringTable.GetMessageText(247056)) = WeekNum.ToString(StringTable.StringTable.GetMessageText(80660)) & WeekList(WeekNum - 1)
        ThisRow(StringTable.StringTable.GetMessageText(272256)) = StaffName
        ThisRow(StringTable.StringTable.GetMessageText(587484)) = TSColName
        ThisRow(StringTable.StringTable.GetMessageText(247246)) += Hours
        If bFinAccess OrElse bAdFinAccess Then
            ThisRow(StringTable.StringTable.GetMessageText(571290)) += Paid
        End If
        ThisRow(StringTable.StringTable.GetMessageText(43298)) = SiteCode
        ThisRow(StringTable.StringTable.GetMessageText(67442)) = StaffCode
    End Sub

#End Region

#Region "Totals"

    ''' <summary>
    ''' A nested totals tree: a list of sites, each with dated entries that hold minutes and pay per
    ''' column index. Sites is never created here, so a list must be assigned before any method is
    ''' called.
    ''' </summary>
    Private Class TimeSheetTotals
        Public Sites As List(Of SiteTotals)

        ''' <summary>
        ''' Sums minutes for one column index across every site and date; a date lacking that index
        ''' contributes 0.
        ''' </summary>
        Public Function TotalMinutes(ByVal ColIndex As Integer) As Integer
            Dim Total As Integer = 0
            For SiteNo As Integer = 0 To Sites.Count - 1
                For DateNo As Integer = 0 To Sites(SiteNo).Dates.Count - 1
                    Total += Sites(SiteNo).Dates(DateNo).GetMinutes(ColIndex)
                Next
            Next
            Return Total
        End Function

        Public Function TotalPaid(ByVal ColIndex As Integer) As Single
            Dim Total As Single = 0
            For SiteNo As Integer = 0 To Sites.Count - 1
                For DateNo As Integer = 0 To Sites(SiteNo).Dates.Count - 1
                    Total += Sites(SiteNo).Dates(DateNo).GetPaid(ColIndex)
                Next
            Next
            Return Total
        End Function

        ''' <summary>
        ''' Finds the site by code and the date by key, then adds to the existing entry. An unseen
        ''' date is appended to that site, and an unseen site is appended with this entry as its
        ''' first date. Matching is by exact string, so keys that differ in case or spacing make
        ''' separate entries.
        ''' </summary>
        Public Sub AddEntry(ByVal SiteCode As String, ByVal DateKey As String, ByVal ColIndex As Integer, ByVal Minutes As Integer, ByVal Paid As Single)
            For SiteNo As Integer = 0 To Sites.Count - 1
                If Sites(SiteNo).SiteCode = SiteCode Then
                    For DateNo As Integer = 0 To Sites(SiteNo).Dates.Count - 1
                        If Sites(SiteNo).Dates(DateNo).DateKey = DateKey Then
                            Sites(SiteNo).Dates(DateNo).AddValues(ColIndex, Minutes, Paid)
                            Return
                        End If
                    Next
                    Dim NewDate As New SiteTotals.DateTotals
                    NewDate.DateKey = DateKey
                    NewDate.AddValues(ColIndex, Minutes, Paid)
                    Sites(SiteNo).Dates.Add(NewDate)
                    Return
                End If
            Next

            Dim NewSite As New SiteTotals
            NewSite.SiteCode = SiteCode
            Dim FirstDate As New SiteTotals.DateTotals
            FirstDate.DateKey = DateKey
            FirstDate.AddValues(ColIndex, Minutes, Paid)
            NewSite.Dates.Add(FirstDate)
            Sites.Add(NewSite)
        End Sub

        Public Class SiteTotals
            Public SiteCode As String
            Public Dates As List(Of DateTotals) = New List(Of DateTotals)

            Public Class DateTotals
                Public DateKey As String
                Public Entries As List(Of DayEntry) = New List(Of DayEntry)

                ''' <summary>
                ''' Entries are indexed by column position, and an index past the end is padded with
                ''' blank entries first. With 1 entry and Index 3, blanks are added at 1 and 2 and
                ''' the values go in at 3.
                ''' </summary>
                Public Sub AddValues(ByVal Index As Integer, ByVal Minutes As Integer, ByVal Paid As Single)
                    If Index < Entries.Count Then
                        Entries(Index).Minutes += Minutes
                        Entries(Index).Paid += Paid
                    Else
                        Do While Entries.Count < Index
                            Entries.Add(New DayEntry)
                        Loop
                        Dim NewEntry As New DayEntry
                        NewEntry.Minutes = Minutes
                        NewEntry.Paid = Paid
                        Entries.Add(NewEntry)
                    End If
                End Sub

                ''' <summary>
                ''' An out-of-range index reads as 0 rather than throwing, and GetPaid does the
                ''' same.
                ''' </summary>
                Public Function GetMinutes(ByVal Index As Integer) As Integer
                    If Index >= Entries.Count Then
                        Return 0
                    End If
                    Return Entries(Index).Minutes
                End Function

                Public Function GetPaid(ByVal Index As Integer) As Single
                    If Index < Entries.Count Then
                        Return Entries(Index).Paid
                    End If
                    Return 0
                End Function

                Public Class DayEntry
                    Public Minutes As Integer
                    Public Paid As Single
                End Class
            End Class
        End Class
    End Class

#End Region

End Class
End Namespace
