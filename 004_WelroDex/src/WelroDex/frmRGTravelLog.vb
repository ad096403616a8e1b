' Builds a travel log report from a three-step wizard that collects sites, a date range and,
' optionally, staff. GetData runs one portal query through getDataFromPortal for all selected
' sites and dates. It splits the result by site and keeps rows only for staff who are in the site
' staff lists, use the log book and, when staff selection is on, are selected. Each kept row is
' reshaped into navyDT by AddRow, so MakeDataTable must run first. GetData then sets grouping,
' formats and totals on the grid and refreshes the title with the chosen dates.
Imports ObsaTo.Core
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Public Class frmRGTravelLog

    ''' <summary>
    ''' Copied into ReportID on load; ReportTitle is later rebuilt by TitleValuesChanged.
    ''' </summary>
    Dim BridaToReportID As String
    Dim BridaToReportName As String
    Dim ut As Utils
    Dim OneSiteList As frmRGSiteListSelection
    Dim DateColl As frmRGDateRangeCollector
    Public SrStaffSel As frmRGStaffSelection
    Dim StaffList As SortedList(Of String, clStaff)
    ''' <summary>
    ''' Output table, recreated by MakeDataTable on every GetData call and returned as the report
    ''' data.
    ''' </summary>
    Dim navyDT As DataTable

    Private Sub frmRGTravelLog_Load(sender As Object, e As EventArgs)
        ' Loading is raised around the setup so that code checking it can tell initialisation
        ' apart from user changes.
        Me.Loading = True
        Me.ReportID = BridaToReportID
        Me.ReportTitle = BridaToReportName
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Me.Loading = False
    End Sub

    ''' <summary>
    ''' Registers three steps with indexes 0, 1 and 2; ValidTabInfo validates indexes 0 and 1, so
    ''' the staff step always passes.
    ''' </summary>
    Public Overrides Sub LoadSteps()
        Dim iStep As Integer

        iStep = -1

        iStep = Me.AddStep("Select Sites", "Select the sites to report on", 0, Nothing)
        Me.AddCollectorToStep(iStep, Me.OneSiteList, DockStyle.Fill)

        iStep = Me.AddStep("Select Dates", "Select the date range to report on", 1, Nothing)
        Me.AddCollectorToStep(iStep, Me.DateColl, DockStyle.Fill)

        iStep = Me.AddStep("Paste the form code you want to start from here", CompilerShims.RosterHelpers.GetListItemText(CompilerShims.RosterHelpers.ListIndex.Staff), 2, Nothing)
        Me.AddCollectorToStep(iStep, Me.SrStaffSel, DockStyle.Fill)

        ' Shows the text-matching option on the staff selector for this report.
        Me.SrStaffSel.chkMatchbyText.Visible = True

        ' Re-fills the staff selector's site list whenever its select-staff checkbox changes.
        AddHandler Me.SrStaffSel.ucchkSelStaff.CheckedChanged, AddressOf LoadStaffsel
        AddHandler Me.ReportReady, AddressOf Me.FixHeadings
        AddHandler Me._ReportGroup.GroupsChanged, AddressOf GroupsChanged
    End Sub

    Public Sub LoadStaffsel()
        ' When staff selection is switched on, the staff picker is limited to the sites chosen on
        ' the first step.
        If SrStaffSel.ucchkSelStaff(False) Then
            SrStaffSel.SiteList = OneSiteList.SelectedSitesGarviDexList
        End If
    End Sub

    Public Sub FixHeadings()

    End Sub

    Public Sub GroupsChanged()

    End Sub

    ''' <summary>
    ''' Collects messages per step and shows them together, one per line, in a single exclamation
    ''' box.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        ValidTabInfo = True
        Dim err As String
        Dim ErrorList As List(Of String)

        ErrorList = New List(Of String)

        Select Case TabIndex
            Case 0
                If Me.OneSiteList.SelectedSitesListCount(False) = 0 Then
                    ErrorList.Add("You must select a site to report on")
                    ValidTabInfo = False
                End If
            Case 1
                ' Equal start and end dates pass, giving a one-day range.
                ValidTabInfo = Me.DateColl.dtpStart.Value <= Me.DateColl.dtpEnd.Value
                If Not ValidTabInfo Then
                    ErrorList.Add("The start date must not be after the end date")
                    ValidTabInfo = False
                End If
        End Select

        ' The result is recomputed from the error count, so it is True exactly when no message was
        ' added, including for step 2 or any other index.
        ValidTabInfo = ErrorList.Count = 0

        err = ""

        For Each ErrorMessage As String In ErrorList
            err = err & ErrorMessage & vbCrLf
        Next

        If err <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, err, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return ValidTabInfo
    End Function

    Public Sub MakeDataTable()
        ' Columns added without a type hold strings, so Date, Site Name, Day of week and both qty
        ' columns keep their text form.
        Me.navyDT = New DataTable

        With navyDT
            .Columns.Add("Site Name")
            .Columns.Add("Date")
            .Columns.Add("Start Time", GetType(Date))
            .Columns.Add("Start Place")
            .Columns.Add("Finish Time", GetType(Date))
            .Columns.Add("Finish Place")
            .Columns.Add("Travel Time", GetType(Double))
            .Columns.Add("Travel Miles", GetType(Double))
            .Columns.Add("Business Miles", GetType(Double))
            .Columns.Add("Private Use Minutes", GetType(Double))
            .Columns.Add("Day of week")
            .Columns.Add("Travel Date", GetType(Date))
            .Columns.Add("qty_full")
            .Columns.Add("qty_half")
        End With
    End Sub

    ''' <summary>
    ''' Maps one portal row onto navyDT's display columns and appends it. Null source values leave
    ''' the target cells DBNull.
    ''' </summary>
    Public Sub AddRow(Dr As DataRow)
        ' Add DR To Table
        Dim nRow As DataRow

        nRow = Me.navyDT.NewRow

        nRow("Site Name") = Dr("site_name")
        nRow("Date") = Dr("Date")
        nRow("qty_full") = Dr("qty_full")
        nRow("qty_half") = Dr("qty_half")
        nRow("Travel Date") = Dr("travel_date")
        nRow("Day of week") = Dr("day_of_week")

        If Not IsDBNull(Dr("travel_date")) Then
            ' Joins the travel date text and the start time text with a space and parses the
            ' result with CDate, giving a full date-time that the grid later shows as HH:mm.
            nRow("Start Time") = CDate(Dr("travel_date") + " " + Dr("start_time"))
        End If

        If Not IsDBNull(Dr("travel_date")) Then
            nRow("Finish Time") = CDate(Dr("travel_date") + " " + Dr("finish_time"))
        End If

        If Not IsDBNull(Dr("total_minutes")) Then
            ' Portal values are stored multiplied by 10000, so 900000 becomes 90.
            nRow("Travel Time") = Dr("total_minutes") / 10000
        End If

        If Not IsDBNull(Dr("total_miles")) Then
            nRow("Travel Miles") = Dr("total_miles") / 10000
        End If

        ' Needs Travel Miles already set above. For example, total_miles 125000 and
        ' miles_private_use 25000 give 12.5 - 2.5 = 10.0 business miles.
        If Not IsDBNull(Dr("miles_private_use")) AndAlso Not IsDBNull(nRow("Travel Miles")) Then
            nRow("Business Miles") = nRow("Travel Miles") - Dr("miles_private_use") / 10000
        End If

        If Not IsDBNull(Dr("miles_private_use")) Then
            ' Scaled by 10000 like minutes and miles, so 25000 becomes 2.5.
            nRow("Private Use Minutes") = Dr("miles_private_use") / 10000
        End If

        If Not IsDBNull(Dr("start_place")) Then
            ' Place names are passed through FormalCase before storing.
            nRow("Start Place") = ut.FormalCase(Dr("start_place"))
        End If

        If Not IsDBNull(Dr("finish_place")) Then
            nRow("Finish Place") = ut.FormalCase(Dr("finish_place"))
        End If

        Me.navyDT.Rows.Add(nRow)
    End Sub

    Public Overrides Function GetData() As DataTable
        Dim psite As String
        Dim t As Integer
        Dim settings As clGarviDexSettings
        Dim access As clAccess
        Dim StaffIDList As SortedList(Of String, List(Of String))
        Dim StaffListeDelUsers As SortedList(Of String, ObsaTo.Core.StaffListItem)
        Dim Getid As Boolean
        Dim drArr() As DataRow
        Dim dr2 As DataTable
        Dim SiteTable As DataTable

        ' Resets navyDT so repeated runs do not accumulate rows.
        Me.MakeDataTable()

        Dim Username As String = WelroDex.Cloud.Session.modSession.Username
        ' Works on clones of the shared settings and access objects and writes clones back at the
        ' end, so calls made with them during the loop do not touch the shared instances until
        ' then.
        settings = Clone(_comodFiles.GarviDex)
        access = Clone(_comodFiles.Access)

        Me.ShowTotalsAtTop = True

        Dim Totals As New SortedList(Of String, Single)

        Dim t2 As New SortedList(Of String, Single)
        Dim StaffIDS As New SortedList(Of String, clsSiteFiles)
        Dim sf As clsSiteFiles

        Dim sl As ObsaTo.Core.StaffList

        StaffIDList = SrStaffSel.SelectedStaff

        Getid = SrStaffSel.ucchkSelStaff(False)

        ' One query covers every selected site and the full date range; the loop below only
        ' filters this table in memory.
        dr2 = getDataFromPortal()

        StaffListeDelUsers = New SortedList(Of String, ObsaTo.Core.StaffListItem)

        For t = 0 To Me.OneSiteList.SelectedSitesListCount(False) - 1

            psite = OneSiteList.SelectedSitesList(True).Keys.Item(t)
            sf = CompilerShims.RosterHelpers.GetSiteFiles(Me, psite, settings, access)

            sl = sf.Site_Stafflist()

            Dim iters As Integer
            Dim stafflistCount As Integer = sl.Items.Count - 1

            For iters = 0 To stafflistCount
                ' Builds one staff lookup across all selected sites. When a code repeats, the
                ' first site's entry is kept.
                If Not StaffListeDelUsers.ContainsKey(sl.Items.Item(iters).Code) Then
                    StaffListeDelUsers.Add(sl.Items.Item(iters).Code, sl.Items.Item(iters))
                End If
            Next

            drArr = dr2.Select("site_code = '" & psite & "'")

            ' CopyToDataTable throws on an empty row set, so sites with no travel rows are skipped
            ' here.
            If drArr.Length > 0 Then

                SiteTable = drArr.CopyToDataTable()

                If SiteTable IsNot Nothing AndAlso SiteTable.Rows.Count > 0 Then

                    Dim sdr As Object

                    For Each sdr In SiteTable.Rows

                        Dim navyCode As String
                        navyCode = sdr("staff_no")
                        ' Portal rows carry staff_no, which is translated to the staff ID used by
                        ' the selection and the staff lookup.
                        Dim StaffID As String = sf.GetStaffIDFromOldCode(navyCode)

                        If Getid Then
                            ' When staff selection is on, SelectedStaff must hold an entry for
                            ' every selected site, since the SortedList indexer throws on a
                            ' missing key.
                            If Not StaffIDList(psite).Contains(StaffID) Then
                                Continue For
                            End If
                        End If

                        If (Not StaffListeDelUsers.ContainsKey(StaffID)) Then
                            Continue For
                        End If

                        ' Only staff flagged to use the log book appear in the report.
                        If StaffListeDelUsers.Item(StaffID).UseLogBook = False Then
                            Continue For
                        End If

                        AddRow(sdr)

                    Next sdr

                End If

            End If

        Next t

        Dim nCol As clGRidActions.ClColumnProperties

        ' Groups first by site, with a page break per site, then by date within each site.
        nCol = GridActions.addColumn("Site Name", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        nCol.PageBreak = True
        nCol.GroupBy = True

        Dim nCol2 As clGRidActions.ClColumnProperties = GridActions.addColumn("Date", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        nCol2.PageBreak = False
        nCol2.GroupBy = True

        ' The sales quantity columns stay in the data but are marked private.
        GridActions.addColumn("qty_half", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn("qty_full", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        GridActions.addColumn("Start Time", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = "HH:mm"
        GridActions.addColumn("Finish Time", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = "HH:mm"

        ' Business Miles and Private Use Minutes show one decimal and are totalled per group and
        ' in the grand total.
        Dim nCol6 As clGRidActions.ClColumnProperties = GridActions.addColumn("Business Miles", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        nCol6.ColumnFormat = "#,##0.0"
        nCol6.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        Dim nCol7 As clGRidActions.ClColumnProperties = GridActions.addColumn("Private Use Minutes", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        nCol7.ColumnFormat = "#,##0.0"
        nCol7.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

        GridActions.ShowGrandTotal = True

        Me._ReportGroup.ShowGroups = True
        Me._ReportGroup.FilterRow = True

        ' Called directly so the title picks up the current date range.
        Me.TitleValuesChanged(Nothing, Nothing)

        CompilerShims.RosterHelpers.UnlockForm(Nothing, Username, True, False)

        _comodFiles.GarviDex = Clone(settings)
        _comodFiles.Access = Clone(access)

        Return navyDT

    End Function

    ''' <summary>
    ''' Returns travel rows, site codes and matching sales quantities for the selected sites between
    ''' the chosen dates.
    ''' </summary>
    Public Function getDataFromPortal() As DataTable
        Dim sql As String
        Dim sDate As String
        Dim eDate As String
        Dim u As Utils
        Dim StartCode As String
        Dim list As List(Of String)
        Dim SiteDate As Date
        Dim SiteCode As String

        Dim Y As Integer

        SiteDate = Me.DateColl.dtpStart.Value
        ' Only the date part is kept, formatted as yyyy-MM-dd, so both date bounds compare as
        ' whole days and are inclusive.
        sDate = Format(SiteDate.Date, "yyyy-MM-dd")

        SiteDate = Me.DateColl.dtpEnd.Value
        eDate = Format(SiteDate.Date, "yyyy-MM-dd")

        list = New List(Of String)()

        u = New Utils

        For Y = 0 To Me.OneSiteList.SelectedSitesListCount(False) - 1
            SiteCode = Me.OneSiteList.SelectedSitesList(True).Keys(Y)
            list.Add(SiteCode)
        Next

        ' The text built from the selected site codes is appended after IN in the WHERE clause.
        StartCode = u.MakeSel(list)

        ' The LEFT JOIN keeps travel rows that have no sales row for the same site, staff and day,
        ' leaving qty_full and qty_half null.
        sql = "SELECT 'TR' AS [data_type], " & _
              "st.site_code, tr.site_name, tr.site_no, tr.staff_no, tr.travel_date, tr.start_time, " & _
              "tr.start_place, tr.finish_place, tr.total_minutes, " & _
              "tr.finish_time, tr.total_miles, " & _
              "tr.briefing_code, tr.miles_private_use, s.qty_full, s.qty_half, s.qty_dinner " & _
              "FROM dt_site_travel tr " & _
              "JOIN st_site st ON st.site_no = tr.site_no " & _
              "LEFT JOIN dt_site_sales s ON s.site_no = tr.site_no AND s.staff_no = tr.staff_no AND s.sale_date = tr.travel_date " & _
              "WHERE (tr.travel_date >= '#StartDate#') AND (tr.travel_date <= '#EndDate#')"
        sql = sql & " AND st.site_code IN " & StartCode
        sql = sql & " order by tr.staff_no, tr.travel_date, tr.start_time"

        ' The date placeholders are replaced only after the whole statement is assembled.
        Return Get_SportalTable(sql.Replace("#StartDate#", sDate).Replace("#EndDate#", eDate))
    End Function

    ''' <summary>
    ''' Title becomes the base report name followed by " From ", the start date, " To " and the end
    ''' date, each in dd-MMM-yyyy form.
    ''' </summary>
    Public Sub TitleValuesChanged(Sender As Object, e As EventArgs)
        Dim TitleString As String
        TitleString = Me.BaseReportName

        Dim DateCollEnd As Date
        DateCollEnd = Me.DateColl.dtpStart.Value

        Dim StartDateString As String = DateCollEnd.ToString("dd-MMM-yyyy")
        DateCollEnd = Me.DateColl.dtpEnd.Value

        Dim EndDateString As String = DateCollEnd.ToString("dd-MMM-yyyy")

        TitleString = String.Concat({TitleString, " From ", StartDateString, " To ", EndDateString})

        Me.ReportTitle = TitleString
    End Sub

End Class
End Namespace
