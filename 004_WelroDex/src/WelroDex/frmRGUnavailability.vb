' Builds a wizard-driven report of staff unavailability over the chosen sites and date range,
' reading either each site's availability records or a portal query, depending on ReportType.
' LoadSteps wires the site, period and staff collectors and their refresh handlers. GetData either
' hands off to GetDataFromSportal or rebuilds the shared table dt with MakeDatatable, then fills
' it site by site through GetDataForSite, one row per staff member and roster week.
' SetReportGenInfo and TitleValuesChanged then set up the columns and the title. PrettyGrid
' colours the weekday cells through GetAvStyle whenever the report groups change.
Imports ObsaTo.Core
Namespace WelroDex
Public Class frmRGUnavailability
    Inherits frmRGBaseReport


    ''' <summary>
    ''' Selects the data source in GetData, the visibility of the date columns in SetReportGenInfo,
    ''' and whether gbPortalstatus is shown in LoadSteps.
    ''' </summary>
    Public Enum eReportType
        BridaToUnavailability
        PortalUnavailabilityRequests
    End Enum

    Private s3 As New frmRGSiteListSelection
    Private st As New frmRGStaffSelection
    Private p1 As New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster, Nothing, False)

    ''' <summary>
    ''' The report table is shared by MakeDatatable, GetDataForSite and GetData. It is replaced by a
    ''' new object on each run and again by a sorted copy after each site.
    ''' </summary>
    Private dt As New DataTable
    Private GridCols As New Generic.List(Of String)
    ''' <summary>
    ''' Names the seven weekday columns in MakeWeekDayColumns, and GetDataForSite builds cell names
    ''' with it, so both must use the same prefix.
    ''' </summary>
    Private WeekPrefix As String = "Week "
    Private mReportType As eReportType = eReportType.BridaToUnavailability
    Public Property ReportType() As eReportType
        Get
            Return mReportType
        End Get
        Set(ByVal value As eReportType)
            mReportType = value
        End Set
    End Property

    Public Sub New()

        ' Dit is vereist voor de Windows Form-ontwerper.
        InitializeComponent()

    End Sub
    Private Sub frmRGUnavailability_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' Loading is cleared only after the ID, the title and the skinning have been applied.
        Me.ReportID = "Unavailabilty"
        Me.ReportTitle = "Unavailability Report"
        Global.Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Loading = False

    End Sub

    ''' <summary>
    ''' Adds each named style only when it is missing, based on "Normal", so repeated PrettyGrid
    ''' calls do not add duplicates. Message 23166 names a style here and is also the text GetAvText
    ''' returns for NOT_AT_ALL.
    ''' </summary>
    Public Sub MakeGridStyles()

        Dim CS As C1.Win.C1FlexGrid.CellStyle
        Dim grid = Me.ReportGrid

        If Not Me.ReportGrid.Styles.Contains(Global.StringTable.StringTable.GetMessageText(595386)) Then
            With Me.ReportGrid.Styles.Add(Global.StringTable.StringTable.GetMessageText(595386), Me.ReportGrid.Styles.Item("Normal"))
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                .BackColor = Color.LightGreen
            End With
        End If

        If Not Me.ReportGrid.Styles.Contains(Global.StringTable.StringTable.GetMessageText(23166)) Then
            With Me.ReportGrid.Styles.Add(Global.StringTable.StringTable.GetMessageText(23166), Me.ReportGrid.Styles.Item("Normal"))
                .BackColor = Color.Red
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                .ForeColor = Color.White
            End With
        End If

        If Not Me.ReportGrid.Styles.Contains("TimeSplitCellStyle") Then
            CS = Me.ReportGrid.Styles.Add("TimeSplitCellStyle", Me.ReportGrid.Styles.Item("Normal"))
            CS.BackColor = Color.Yellow
            CS.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        End If

    End Sub

    ''' <summary>
    ''' Registers the wizard steps in order 0 to 3: the sites collector, the period collector, the
    ''' tpSelection page and the staff collector.
    ''' </summary>
    Public Overrides Sub LoadSteps()

        Dim si As Integer = -1

        si = AddStep("Select Sites", "Choose Sites", 0, Nothing)
        AddCollectorToStep(si, s3, DockStyle.Fill)

        si = AddStep(Global.StringTable.StringTable.GetMessageText(548742), Global.StringTable.StringTable.GetMessageText(595404), 1, Nothing)
        AddCollectorToStep(si, p1, DockStyle.Fill)

        si = AddStep(Global.StringTable.StringTable.GetMessageText(551304), Global.StringTable.StringTable.GetMessageText(551346), 2, Me.tpSelection)

        si = AddStep("Choose Staff", Global.StringTable.StringTable.GetMessageText(595404), 3, Nothing)
        AddCollectorToStep(si, st, DockStyle.Fill)

        ' A change in the site selection refreshes both the staff list and the period options. A
        ' regrouping of the report restyles the grid.
        AddHandler s3.GridSelectionChanged, AddressOf LoadStaff
        AddHandler st.RefreshSiteList, AddressOf LoadStaff
        AddHandler s3.GridSelectionChanged, AddressOf LoadPeriods
        AddHandler _ReportGroup.GroupsChanged, AddressOf PrettyGrid

        ' This is evaluated once, here, so ReportType has to be set before the steps are loaded.
        Me.gbPortalstatus.Visible = (Me.ReportType = eReportType.PortalUnavailabilityRequests)

    End Sub
    Public Sub LoadStaff()
        ' The staff collector gets the selected site list only when st.ucchkSelStaff(False)
        ' returns True.
        If st.ucchkSelStaff(False) Then st.SiteList = s3.SelectedSitesGarviDexList

    End Sub

    ''' <summary>
    ''' Styles only the columns to the right of the to-date column, which are the weekday columns
    ''' MakeDatatable adds last. If that column is absent, the method only redraws.
    ''' </summary>
    Public Sub PrettyGrid()

        Dim ColInx As Integer, R As Integer
        Dim CS As C1.Win.C1FlexGrid.CellStyle = Nothing
        Dim CellInx As String

        ' Repainting is suspended while every cell is restyled and is switched back on at the end.
        Me.ReportGrid.Redraw = False
        MakeGridStyles()

        If Me.ReportGrid.Cols.IndexOf(Global.StringTable.StringTable.GetMessageText(494568)) >= 0 Then

            ' The style is removed and re-added so that it starts fresh as centred text each time
            ' the grid is restyled.
            If Me.ReportGrid.Styles.Contains(Global.StringTable.StringTable.GetMessageText(527786)) Then
                Me.ReportGrid.Styles.Remove(Global.StringTable.StringTable.GetMessageText(527786))
            End If
            Me.ReportGrid.Styles.Add(Global.StringTable.StringTable.GetMessageText(527786)).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

            For ColInx = Me.ReportGrid.Cols.IndexOf(Global.StringTable.StringTable.GetMessageText(494568)) + 1 To Me.ReportGrid.Cols.Count - 1
                Me.ReportGrid.Cols(ColInx).Style = Me.ReportGrid.Styles(Global.StringTable.StringTable.GetMessageText(527786))
            Next

            For R = Me.ReportGrid.Rows.Fixed To Me.ReportGrid.Rows.Count - 1

                ' Node rows, such as group headings, keep the column style. Only data rows get
                ' per-cell availability colours.
                If Me.ReportGrid.Rows(R).IsNode Then

                Else
                    For ColInx = Me.ReportGrid.Cols.IndexOf(Global.StringTable.StringTable.GetMessageText(494568)) + 1 To Me.ReportGrid.Cols.Count - 1
                        If IsDBNull(Me.ReportGrid.Item(R, ColInx)) Then
                            Continue For
                        End If
                        If Me.ReportGrid.Item(R, ColInx) Is Nothing Then
                            Continue For
                        End If
                        ' The cell text is lower-cased before GetAvStyle matches its second word.
                        CellInx = Me.ReportGrid.Item(R, ColInx).ToString.ToLower
                        CS = GetAvStyle(CellInx)
                        Me.ReportGrid.GetCellStyle(R, ColInx)
                        If CS IsNot Nothing Then
                            Me.ReportGrid.SetCellStyle(R, ColInx, CS)
                        End If
                    Next
                End If

            Next

        End If
        Me.ReportGrid.Redraw = True

    End Sub

    Public Sub LoadPeriods()

        ' The period picker is shown, and given the site list, only when s3(False) returns 1. Any
        ' other value hides it.
        Select Case s3(False)
            Case 1
                p1.ShowPeriodSel = True
                p1.SiteList = s3.SelectedSitesGarviDexList

            Case Else
                p1.ShowPeriodSel = False
        End Select

    End Sub


    ''' <summary>
    ''' Creates a new dt with seven string-table columns (site code, staff code, site name, display
    ''' name, department, from date, to date), followed by the weekday columns.
    ''' </summary>
    Public Sub MakeDatatable()

        dt = New DataTable

        With dt
            .Columns.Add(Global.StringTable.StringTable.GetMessageText(43298))
            .Columns.Add(Global.StringTable.StringTable.GetMessageText(67442))
            .Columns.Add(Global.StringTable.StringTable.GetMessageText(319492))
            .Columns.Add(Global.StringTable.StringTable.GetMessageText(272256))
            .Columns.Add(Global.StringTable.StringTable.GetMessageText(44968))
            .Columns.Add(Global.StringTable.StringTable.GetMessageText(494546), GetType(String))
            .Columns.Add(Global.StringTable.StringTable.GetMessageText(494568), GetType(String))

            MakeWeekDayColumns()

        End With

    End Sub

    Private Sub MakeWeekDayColumns()

        Dim dc As DataColumn
        Dim CN As String

        ' Creates "Week 0" to "Week 6". Existing names are skipped, so a second call adds nothing.
        For N As Integer = 0 To 6
            CN = WeekPrefix & N.ToString
            If Not dt.Columns.Contains(CN) Then
                dc = New DataColumn
                dc.ColumnName = CN
                ' The caption is the weekday name for day index N, while the column name keeps the
                ' numeric suffix that GetDataForSite writes to.
                dc.Caption = _comodMain.GetWeekdayNameFromGarviDexDayIndex(N, False)
                dc.DataType = GetType(String)
                dt.Columns.Add(dc)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Returns Nothing for null or empty text. Otherwise the word after the first space, trimmed,
    ''' chooses between the green style, the style named by message 595532, and the one named by
    ''' 595540 for every other value.
    ''' </summary>
    Public Function GetAvStyle(ByVal Availtxt As String) As C1.Win.C1FlexGrid.CellStyle

        Dim Availtxt1 As String, CS As C1.Win.C1FlexGrid.CellStyle

        If IsDBNull(Availtxt) Then

            Return Nothing

        ElseIf Availtxt Is Nothing Then

            Return Nothing

        ElseIf Availtxt = "" Then

            Return Nothing

        Else

            Availtxt1 = Availtxt.Split(" "c)(1).Trim

            If Availtxt1 = Global.StringTable.StringTable.GetMessageText(595514) Then
                CS = Me.ReportGrid.Styles(Global.StringTable.StringTable.GetMessageText(595386))
            ElseIf Availtxt1 = Global.StringTable.StringTable.GetMessageText(595532) Then

                CS = Me.ReportGrid.Styles(Global.StringTable.StringTable.GetMessageText(595532))

            Else

                CS = Me.ReportGrid.Styles(Global.StringTable.StringTable.GetMessageText(595540))

            End If

        End If

        Return CS

    End Function

    ''' <summary>
    ''' An ANY_TIME day yields an empty string, which GetDataForSite treats as nothing to report for
    ''' that date. BEFORE, AFTER and OUTSIDE show only the span's start time, while BETWEEN shows
    ''' the whole span.
    ''' </summary>
    Public Function GetAvText(ByVal Avail As clAvailability.clDay) As String

        Dim T As modEnums.enmAvailTypes

        T = Avail.AvailabilityType
        Select Case T

            Case modEnums.enmAvailTypes.ANY_TIME
                Return ""

            Case modEnums.enmAvailTypes.NOT_AT_ALL
                Return Global.StringTable.StringTable.GetMessageText(23166)
            Case modEnums.enmAvailTypes.BEFORE
                Return "Before: " & Avail.Span.StartTime.ToString

            Case modEnums.enmAvailTypes.AFTER
                Return Global.StringTable.StringTable.GetMessageText(595554) & Avail.Span.StartTime.ToString

            Case modEnums.enmAvailTypes.BETWEEN

                Return "Between: " & Avail.Span.ToString

            Case modEnums.enmAvailTypes.OUTSIDE

                Return "Outside: " & Avail.Span.StartTime.ToString

            Case Else

                Return "Unknown Option"

        End Select

    End Function

    ''' <summary>
    ''' Adds rows to dt for one site, but only when TryLoadAccount succeeds for its code. Each
    ''' availability entry that reaches into the range is split into roster weeks, and each week
    ''' gets one row per staff member with text in the matching weekday columns.
    ''' </summary>
    Public Sub GetDataForSite(ByVal SiteCode As String, ByVal ThisSiteInfo As clsSiteFiles)


        Dim MyAvail As clAvailability, ShowSubSites As Boolean, ThisAvail As clAvailability
        Dim StaffList As SortedList(Of String, List(Of String)), Startdate As Date, EndDate As Date
        Dim Avails As List(Of clAvailability.Entry), Avail As clAvailability.Entry, AvailFrom As Date, AvailUntil As Date
        Dim ThisStaff As String, Isunavail As Boolean, StaffListitem As ObsaTo.Core.StaffListItem
        Dim DayInx As Integer, FromDate As Date, ToDate As Date, AdjWeekDay As Integer, ii As Integer
        Dim ThisCode As String, dis_name As String, ThisSiteName As String, DeptName As String
        Dim RowHasText As Boolean, RowFound As Boolean, RowInx As Integer, Row As DataRow, R As Integer
        Dim ThisCell As String, ContentText As String
        Dim ThisCentralisedSite As Boolean, SiteStaff As ObsaTo.Core.StaffList

        ' Availability is read only for the picker's start to end dates.
        MyAvail = ThisSiteInfo.Site_Avail_V1(Me.p1.dtpStart.Value.Date, Me.p1.dtpEnd.Value.Date)

        ' Subsites are shown when they are both chosen and enabled, or always at a centralised
        ' payroll bureau. In that case the availability is remapped through
        ' AdjustForDummysites_FromCentralised.
        ShowSubSites = s3.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                ShowSubSites = True
            End If
        End If

        If ShowSubSites Then
            MyAvail = ThisSiteInfo.AdjustForDummysites_FromCentralised(MyAvail)
        End If

        Avails = New List(Of clAvailability.Entry)
        ' Keeps a copy of the global availability, which is assigned back at the end of the
        ' method.
        ThisAvail = _comodMain.Clone(_comodFiles.Avail)

        ThisCentralisedSite = Global.CompilerShims.RosterHelpers.TryLoadAccount(SiteCode)
        StaffList = st.SelectedStaff
        SiteStaff = ThisSiteInfo.Site_Stafflist
        If ShowSubSites Then
            SiteStaff = ThisSiteInfo.AdjustForDummysites_FromCentralised(ThisSiteInfo.Site_Stafflist)
        End If

        If ThisCentralisedSite Then

            Startdate = Me.p1.dtpStart.Value.Date
            EndDate = Me.p1.dtpEnd.Value.Date

            For ii = 0 To MyAvail.Count - 1

                Avail = MyAvail(ii)
                ' Both bounds are reformatted through a string and parsed back into dates before
                ' they are compared with the range.
                AvailFrom = CDate(Format(Avail.StartDate, Global.StringTable.StringTable.GetMessageText(131112)))
                AvailUntil = CDate(Format(Avail.EndDate, Global.StringTable.StringTable.GetMessageText(131112)))
                ThisStaff = Avail.StaffCode
                StaffListitem = ThisSiteInfo.StaffRecord(ThisStaff)

                ' An entry is skipped when departments are restricted, not all of them are
                ' accessible, and the employee is outside the allowed ones.
                If ThisSiteInfo.RestrictDepartments Then
                    If Not ThisSiteInfo.AllDepartmentsAccessible Then
                        If Not ThisSiteInfo.EmployeeInAllowedDepts(StaffListitem) Then Continue For
                    End If
                End If

                ' The entry counts when it ends within the range or runs past its end while
                ' starting on or before it. With a range of 1 to 14 March, 20 February to 5 March
                ' passes by the second test and 10 to 30 March by the first.
                Isunavail = False
                If AvailUntil >= EndDate AndAlso AvailFrom <= EndDate Then
                    Isunavail = True
                ElseIf AvailUntil <= EndDate AndAlso AvailUntil >= Startdate Then
                    Isunavail = True
                End If

                ' An empty staff selection keeps every staff member. Otherwise the staff code must
                ' be listed under this site.
                Isunavail = Isunavail AndAlso (StaffList.Count = 0 OrElse (StaffList.ContainsKey(SiteCode) AndAlso StaffList(SiteCode).Contains(ThisStaff)))

                If Not Isunavail Then Continue For

                ' Moves back to the latest roster-week start on or before Startdate. With
                ' StartingWeekDayIndex 2 and a Monday start, DayInx 0 becomes 7 and FromDate =
                ' Startdate - 5, the previous Wednesday.
                DayInx = Weekday(Startdate, FirstDayOfWeek.Monday) - 1
                DayInx = If(DayInx < _comodFiles.GarviDex.StartingWeekDayIndex, DayInx + 7, DayInx)
                FromDate = Startdate.AddDays(_comodFiles.GarviDex.StartingWeekDayIndex - DayInx)

                While FromDate <= EndDate

                    ' Each pass of this loop covers one seven-day roster week, and the inner loop
                    ' leaves FromDate on the first day of the next week.
                    ToDate = FromDate.AddDays(6)
                    ThisCode = ThisStaff
                    dis_name = ThisSiteInfo.FullStaffName(ThisCode, Me.rdSurnameFirstName.Checked, Nothing)
                    ThisSiteName = ThisSiteInfo.SiteName
                    DeptName = Global.RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(SiteCode, ThisCode)
                    RowHasText = False
                    RowFound = False
                    RowInx = 0

                    Row = dt.NewRow
                    Row(Global.StringTable.StringTable.GetMessageText(319492)) = ThisSiteName
                    Row(Global.StringTable.StringTable.GetMessageText(272256)) = dis_name
                    Row(Global.StringTable.StringTable.GetMessageText(44968)) = DeptName
                    ' The from and to texts are clamped to the selected range, so partial first
                    ' and last weeks show only the dates inside it.
                    Row(Global.StringTable.StringTable.GetMessageText(494546)) = If(FromDate <= Startdate, Startdate.ToString("ddd dd MMM yyyy"), FromDate.ToString("ddd dd MMM yyyy"))
                    Row(Global.StringTable.StringTable.GetMessageText(494568)) = If(ToDate >= EndDate, EndDate.ToString("ddd dd MMM yyyy"), ToDate.ToString("ddd dd MMM yyyy"))
                    Row(Global.StringTable.StringTable.GetMessageText(43298)) = SiteCode
                    Row(Global.StringTable.StringTable.GetMessageText(67442)) = ThisCode

                    ' Looks for an existing row with the same site, staff code and date texts, so
                    ' that several entries for one person and week go into one row. The last match
                    ' wins.
                    For R = 0 To dt.Rows.Count - 1
                        If dt.Rows(R)(Global.StringTable.StringTable.GetMessageText(43298)) = SiteCode AndAlso
                           dt.Rows(R)(Global.StringTable.StringTable.GetMessageText(67442)) = ThisCode AndAlso
                           dt.Rows(R)(Global.StringTable.StringTable.GetMessageText(494546)) = Row(Global.StringTable.StringTable.GetMessageText(494546)) AndAlso
                           dt.Rows(R)(Global.StringTable.StringTable.GetMessageText(494568)) = Row(Global.StringTable.StringTable.GetMessageText(494568)) Then
                            RowInx = R
                            RowFound = True
                        End If
                    Next

                    While FromDate <= ToDate

                        ' Days outside either the selected range or the entry's own dates are
                        ' skipped.
                        If FromDate >= Startdate AndAlso FromDate <= EndDate Then
                            If FromDate >= AvailFrom And FromDate <= AvailUntil Then

                                DayInx = Weekday(FromDate, FirstDayOfWeek.Monday) - 1
                                AdjWeekDay = 0
                                ' AdjWeekDay is the day's position within the roster week. With a
                                ' start index of 2, a Monday (DayInx 0) gives 7 - 2 + 0 = 5.
                                If DayInx >= _comodFiles.GarviDex.StartingWeekDayIndex Then
                                    AdjWeekDay = DayInx - _comodFiles.GarviDex.StartingWeekDayIndex
                                Else
                                    AdjWeekDay = 7 - _comodFiles.GarviDex.StartingWeekDayIndex + DayInx
                                End If

                                ' For fortnightly entries, week 2 days index rawDays 7 to 13,
                                ' while Mod 7 keeps them in the same seven columns.
                                If Avail.FortnightlyCycle Then
                                    If GetRosterWeekForDate(Avail.StartDate, FromDate) = 2 Then
                                        AdjWeekDay += 7
                                    End If
                                End If

                                ThisCell = WeekPrefix & (AdjWeekDay Mod 7).ToString
                                ContentText = GetAvText(Avail.rawDays(AdjWeekDay))

                                ' A matched row is updated in place, and an empty text still
                                ' overwrites the cell. A new row records whether any day has text.
                                If RowFound Then
                                    If ContentText <> "" Then
                                        ContentText = FromDate.ToString(Global.StringTable.StringTable.GetMessageText(219148)) & Global.StringTable.StringTable.GetMessageText(16830) & ContentText
                                    End If
                                    dt.Rows(RowInx)(ThisCell) = ContentText
                                Else
                                    If ContentText <> "" Then
                                        ContentText = FromDate.ToString(Global.StringTable.StringTable.GetMessageText(219148)) & Global.StringTable.StringTable.GetMessageText(16830) & ContentText
                                        RowHasText = True
                                    End If
                                    Row(ThisCell) = ContentText
                                End If

                            End If
                        End If

                        FromDate = FromDate.AddDays(1)
                    End While

                    ' A new row is added only if at least one day had text. Matched rows are
                    ' already in dt.
                    If RowHasText And Not RowFound Then
                        dt.Rows.Add(Row)
                    End If

                End While

            Next

        End If

        ' The sort takes effect by replacing dt with a sorted copy, so any references to the old
        ' table no longer see later rows.
        dt.DefaultView.Sort = Global.StringTable.StringTable.GetMessageText(595646)
        dt = dt.DefaultView.ToTable
        _comodFiles.Avail = ThisAvail

    End Sub

    ''' <summary>
    ''' Assembles a query from string-table fragments: the selected site codes, the quoted start and
    ''' end dates, and an optional staff filter for each site joined by fragment 343768. The result
    ''' of Get_SportalTable is returned as is.
    ''' </summary>
    Public Function GetDataFromSportal() As DataTable

        Dim SelSQL As String = "", U As New Utils, Sites As SortedList(Of String, List(Of String)), SiteCodes As Generic.List(Of String)
        Dim WhereSQL As String, CS As String, ThisStaff As String, CentraliseSelectionString As String
        Dim SiteInx As Integer, ii As Integer, Startdate As String, EndDate As String
        Dim ResultTable As DataTable

        Sites = st.SelectedStaff
        SiteCodes = New Generic.List(Of String)

        For SiteInx = 0 To s3(False) - 1
            SiteCodes.Add(s3.SelectedSitesList(True).Keys(SiteInx))
            ShowProgress(SiteInx, s3(False) - 1, Global.StringTable.StringTable.GetMessageText(595722))
        Next

        Startdate = Format(Me.p1.dtpStart.Value, "ddd dd MMM yyyy")
        EndDate = Format(Me.p1.dtpEnd.Value, "ddd dd MMM yyyy")

        CentraliseSelectionString = U.MakeSel(SiteCodes)

        SelSQL += Global.StringTable.StringTable.GetMessageText(595776)
        SelSQL += Global.StringTable.StringTable.GetMessageText(595872)
        SelSQL += Global.StringTable.StringTable.GetMessageText(596084)
        SelSQL += Global.StringTable.StringTable.GetMessageText(596142) & CentraliseSelectionString
        SelSQL += Global.StringTable.StringTable.GetMessageText(596192)
        SelSQL += Global.StringTable.StringTable.GetMessageText(596256) & U.Squote(Startdate)
        SelSQL += Global.StringTable.StringTable.GetMessageText(596302) & U.Squote(EndDate)
        SelSQL += Global.StringTable.StringTable.GetMessageText(114056)

        ' With no staff selected, no staff condition is added.
        If Sites.Count > 0 Then
            WhereSQL = ""
            For ii = 0 To Sites.Count - 1
                If ii <> 0 Then WhereSQL += Global.StringTable.StringTable.GetMessageText(343768)
                WhereSQL += Global.StringTable.StringTable.GetMessageText(596342) & U.Squote(Sites.Keys(ii))
                ThisStaff = U.MakeSel(Sites.Values(ii))
                WhereSQL += Global.StringTable.StringTable.GetMessageText(596372) & ThisStaff
                WhereSQL += Global.StringTable.StringTable.GetMessageText(173226)
            Next
            If WhereSQL <> "" Then
                SelSQL += Global.StringTable.StringTable.GetMessageText(535138) & WhereSQL & Global.StringTable.StringTable.GetMessageText(114056)
            End If
        End If

        ' Each ticked status adds a fragment. The combined text loses its last character and is
        ' wrapped by fragments 16838 and 16844. With no box ticked, no status condition is added.
        CS = ""
        If chkApproved.Checked Then CS += Global.StringTable.StringTable.GetMessageText(596428)
        If chkPending.Checked Then CS += Global.StringTable.StringTable.GetMessageText(596440)
        If chkDeclined.Checked Then CS += Global.StringTable.StringTable.GetMessageText(596462)
        If CS <> "" Then
            CS = Global.StringTable.StringTable.GetMessageText(16838) & Mid(CS, 1, Len(CS) - 1) & Global.StringTable.StringTable.GetMessageText(16844)
            SelSQL += Global.StringTable.StringTable.GetMessageText(596474) & CS
        End If
        SelSQL += Global.StringTable.StringTable.GetMessageText(596516)

        ResultTable = modSportal.Get_SportalTable(SelSQL)
        ' Columns and title are configured after the query, in the same way as the site-file path.
        SetReportGenInfo()
        TitleValuesChanged(Nothing, Nothing)

        Return ResultTable
    End Function

    Public Overrides Function GetData() As DataTable

        Dim tUser As String
        Dim AccessData As clAccess
        Dim SLstation As clsSiteFiles
        Dim StaffList As SortedList(Of String, List(Of String))
        Dim colnum As Integer
        Dim Sitecode As String
        Dim GarviDexData As clGarviDexSettings

        ' Portal requests skip the site files entirely, including the table and lock handling
        ' below.
        If ReportType = eReportType.PortalUnavailabilityRequests Then

            Return GetDataFromSportal()

        End If

        tUser = Cloud.Session.modSession.Username
        ' Copies of the settings and access data are taken once and passed to GetSiteFiles for
        ' every site.
        GarviDexData = _comodMain.Clone(_comodFiles.GarviDex)
        AccessData = _comodMain.Clone(_comodFiles.Access)

        Me.ShowTotalsAtTop = True
        StaffList = st.SelectedStaff

        Try
            MakeDatatable()

            For colnum = 0 To s3(False) - 1
                ShowProgress(colnum + 1, s3(False), "Getting Unavailability for ")
                Sitecode = s3.SelectedSitesList(True).Keys(colnum)
                ' With some staff selected, sites that have no selected staff are skipped without
                ' loading their files.
                If StaffList.Count = 0 Then
                Else

                    If StaffList.ContainsKey(Sitecode) Then

                    Else

                        Continue For

                    End If

                End If
                SLstation = Global.CompilerShims.RosterHelpers.GetSiteFiles(Me, Sitecode, GarviDexData, AccessData)
                GetDataForSite(Sitecode, SLstation)
                SLstation = Nothing
                ' Unlocks after each site and once more after the loop, so the final unlock also
                ' runs after an exception.
                Global.CompilerShims.RosterHelpers.UnlockForm(Nothing, tUser, True, False)

            Next
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try

        SetReportGenInfo()
        TitleValuesChanged(Nothing, Nothing)
        Global.CompilerShims.RosterHelpers.UnlockForm(Nothing, tUser, True, False)

        Return dt


    End Function

    ''' <summary>
    ''' Site name both groups the report and breaks the page. Staff name also groups. Site and staff
    ''' codes are always private, while the from and to dates are private only in the
    ''' BridaToUnavailability report.
    ''' </summary>
    Public Sub SetReportGenInfo()

        Dim col As clGRidActions.ClColumnProperties

        col = GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        With col
            .PageBreak = True
            .GroupBy = True

        End With

        GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(67442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(494546), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)

            .ColumnFormat = "all_NoTime"


            .IsPrivate = ReportType = eReportType.BridaToUnavailability

        End With

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(494568), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .ColumnFormat = "all_NoTime"
            .IsPrivate = ReportType = eReportType.BridaToUnavailability


        End With

        GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True


        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(272256), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .Visible = True
            .PageBreak = False
            .GroupBy = True

        End With

    End Sub

    ''' <summary>
    ''' Appends the picker's dates to BaseReportName. For example, "Unavailability Report from Mon
    ''' 03 Mar 2025 to Sun 16 Mar 2025".
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As EventArgs)

        Dim CT As String, n1 As String, d1 As Date, n2 As String

        CT = BaseReportName
        d1 = Me.p1.dtpStart.Value
        n1 = d1.ToString("ddd dd MMM yyyy")
        d1 = Me.p1.dtpEnd.Value
        n2 = d1.ToString("ddd dd MMM yyyy")

        CT = CT & " from " & n1 & " to " & n2

        Me.ReportTitle = CT

    End Sub

    ''' <summary>
    ''' Returns 1 or 2 for the week of a two-week cycle that ThisDate falls in, also for dates
    ''' before the anchor. The anchor is the first timesheet start under a fortnightly roster,
    ''' otherwise the entry's own start date.
    ''' </summary>
    Public Function GetRosterWeekForDate(ByVal AvStartDate As Date, ByVal ThisDate As DateTime) As Integer

        Dim Startdate As DateTime, CurrentDate As Date
        If _comodFiles.GarviDex.FortnightlyRoster Then
            Startdate = _comodFiles.SiteSettings.StartDateOfFirstTimesheet
            ' Whole weeks are counted down to the earlier week and then taken odd or even. For
            ' example, 10 days gives Floor(10 / 7) = 1, then 1 And 1 = 1, then + 1 = 2.
            Return (CInt(Math.Floor(DateDiff(DateInterval.Day, Startdate, ThisDate) / 7)) And 1) + 1
        Else
            CurrentDate = AvStartDate
        End If
        ' A negative difference also rounds down. For -3 days, Floor(-3 / 7) = -1, then -1 And 1 =
        ' 1, then + 1 = 2.
        Return (CInt(Math.Floor(DateDiff(DateInterval.Day, CurrentDate, ThisDate) / 7)) And 1) + 1

    End Function

End Class
End Namespace
