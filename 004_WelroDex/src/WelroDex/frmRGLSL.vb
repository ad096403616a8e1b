' Builds a length-of-service report as a step-by-step report form. The user picks sites, a date
' window and display options. GetData then walks each selected site's staff list and keeps one row
' per current employee whose service milestone falls inside that window. LoadSteps registers three
' steps, and ValidTabInfo checks steps 0 and 1 before the user moves on. GetData calls
' MakeDataTable first, so the column set follows the base-rate box at that moment. It then fills,
' sorts and returns mDatatable and sets the title through TitleValuesChanged.
Imports ObsaTo
Imports ObsaTo.Core


Namespace WelroDex
Public Class frmRGLSL
    Inherits frmRGBaseReport

    Dim pReportID As String
    Dim pReportTitle As String
    Dim UT As Utils
    ''' <summary>
    ''' Site selection collector shown in the first step; it serves both as the selected-site count
    ''' through SelSites(False) and as the source of site keys.
    ''' </summary>
    Dim SelSites As frmRGSiteListSelection
    ''' <summary>
    ''' Result table; MakeDataTable replaces it on every GetData run, and the sorted copy replaces
    ''' it again before it is returned.
    ''' </summary>
    Dim mDatatable As DataTable


    ''' <summary>
    ''' Copies the stored report ID and title to the base form while Loading is set, skins and fits
    ''' the form, and only then sets the default date window.
    ''' </summary>
    Private Sub frmRGLength_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Loading = True
        Me.ReportID = pReportID
        Me.ReportTitle = pReportTitle
        Dim x As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(x, True)
        Me.Loading = False
        SetDates()


    End Sub
    ''' <summary>
    ''' The default window runs from UT.FOMDate of today to UT.EOMDate of the same day one year
    ''' ahead.
    ''' </summary>
    Public Sub SetDates()
        dtpStart.Value = UT.FOMDate(Now())

        dtpEnd.Value = UT.EOMDate(Now.AddYears(1))

    End Sub

    ''' <summary>
    ''' Step indices 0, 1 and 2 must stay in line with the cases handled in ValidTabInfo.
    ''' </summary>
    Public Overrides Sub LoadSteps()

        Dim stepno As Integer = -1
        stepno = AddStep("Select Sites", "Select sites to include for this report", 0, Nothing)
        AddCollectorToStep(stepno, SelSites, DockStyle.Fill)
        stepno = AddStep("Dates", "Select dates to include for this report", 1, tpDates)
        stepno = AddStep("Display Options", "Select Payroll Types To Show", 2, tpDisplay)
        ' The box is unchecked and disabled on every call, so an earlier choice cannot carry over;
        ' only a user with both financial permissions can turn it on.
        chkShowBaseRate.Enabled = False
        chkShowBaseRate.Checked = False


        If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
            If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                chkShowBaseRate.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Columns added without a type hold strings. Base Rate of Pay exists only when the box is
    ''' checked, so any code writing that column must test the same box, as GetData does.
    ''' </summary>
    Public Sub MakeDataTable()
        Dim dt As DataTable
        mDatatable = New DataTable
        dt = mDatatable
        dt.Columns.Add("Site")
        dt.Columns.Add("Employee")
        dt.Columns.Add("Department")
        dt.Columns.Add("Pay Group")
        If chkShowBaseRate.Checked Then
            dt.Columns.Add("Base Rate of Pay", GetType(Decimal))
        End If
        dt.Columns.Add("StartDate", GetType(Date))
        dt.Columns.Add("Years Service", GetType(Decimal))
        dt.Columns.Add("5 Year Date", GetType(Date))
        dt.Columns.Add("7 Year Date", GetType(Date))
        dt.Columns.Add("10 Year Date", GetType(Date))
        dt.Columns.Add("ID")
        dt.Columns.Add("SiteNumber")
        dt = Nothing

    End Sub

    Public Overrides Function GetData() As System.Data.DataTable

        Dim _P As String
        _P = WelroDex.Cloud.Session.modSession.Username

        ' Copies of the shared settings and access are taken before any site is loaded; the
        ' Finally block writes them back, so whatever per-site loading does to them, they end as
        ' they started.
        Dim Garvidex As clGarviDexSettings = Nothing
        Garvidex = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        Dim Acc As clAccess = _comodMain.Clone(_comodFiles.Access)

        ShowTotalsAtTop = True

        ' Sub-sites are split out only when both the selector box and the PrintSubSitesSeperatelty
        ' setting are on; a location that is the bureau of a centralised payroll setup always
        ' splits them.
        Dim AdjustForDummySites As Boolean = If(SelSites.chkReportAsSubsites.Checked, _comodFiles.GarviDex.PrintSubSitesSeperatelty, False)

        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                AdjustForDummySites = True
            End If
        End If

        MakeDataTable()

        Try
            Dim isNonPayroll As Boolean = chkNonPayrollStaff.Checked
            Dim isIncludePayroll As Boolean = chkIncludePayrollStaff.Checked

            ' SelSites(False) is the selected-site count; with none, the loop body never runs and
            ' an empty table is returned.
            Dim LastIndex As Integer = SelSites(False) - 1

            Dim sc As String
            Dim Site As clsSiteFiles
            Dim stafflist As ObsaTo.Core.StaffList
            Dim SiteName As String
            Dim SiteState As String
            Dim SiteLabel As String
            Dim IncludeEmployee As Boolean
            Dim YearsService As Single
            Dim MilestoneYears As Integer
            Dim FullYears As Integer

            For i As Integer = 0 To LastIndex
                sc = SelSites.SelectedSitesList(True).Keys(i)
                Site = CompilerShims.RosterHelpers.GetSiteFiles(Me, sc, Garvidex, Acc)
                Dim bLoaded As Boolean = CompilerShims.RosterHelpers.TryLoadAccount(sc)
                ' Progress is shown 1-based, e.g. "2 of 5" while index 1 is loading.
                ShowProgress(i + 1, SelSites(False), "Loading Site Data")

                ' A site that fails to load adds no rows but is still unlocked after this block.
                If bLoaded Then
                    stafflist = Site.Site_Stafflist()
                    If AdjustForDummySites Then
                        stafflist = Site.AdjustForDummysites_FromCentralised(stafflist)
                    End If

                    Dim stafflistitems As New List(Of StaffListItem)
                    SiteName = Site.SiteName()
                    SiteState = Site.Site_State()

                    For Each s As StaffListItem In stafflist.Items
                        ' Only staff whose first site is this one are listed, so someone in
                        ' several selected sites' lists appears once, under that first site.
                        If s.Sites(0) = sc Then
                            ' Non-payroll staff need the non-payroll box and payroll staff need
                            ' the payroll box; with both unchecked no one is listed.
                            If (isNonPayroll AndAlso s.IsNonPayroll) OrElse (Not s.IsNonPayroll And isIncludePayroll) Then
                                ' Anyone with a termination date is left out, whatever their
                                ' milestones.
                                If Not s.TerminationDate.Set Then
                                    IncludeEmployee = False
                                    Dim newrow As DataRow = mDatatable.NewRow
                                    SiteLabel = SiteName & " (" & SiteState & ")"

                                    ' When departments are restricted and not all are accessible,
                                    ' only staff in allowed departments are reported.
                                    If Not Site.RestrictDepartments() OrElse Site.AllDepartmentsAccessible() OrElse Site.EmployeeInAllowedDepts(s) Then
                                        newrow("Site") = SiteLabel
                                        newrow("Employee") = Site.FullStaffName(s.Code, rdSurnameFirstName.Checked, Nothing)
                                        ' Only the first listed department is shown; with none,
                                        ' the cell is empty.
                                        newrow("Department") = If(s.SiteInfo(sc).Departments.Count > 0, s.SiteInfo(sc).Departments(0), "")

                                        If s.StartDate.Set Then
                                            newrow("StartDate") = s.StartDate.Value
                                        Else
                                            newrow("StartDate") = DBNull.Value
                                        End If

                                        newrow("Pay Group") = s.PayGroup

                                        If chkShowBaseRate.Checked Then
                                            newrow("Base Rate of Pay") = s.BaseHourlyRate
                                        End If

                                        YearsService = 0
                                        If s.StartDate.Set Then
                                            ' DateDiff by month counts month boundaries crossed
                                            ' and ignores the day. A March start and a June run
                                            ' nine years later give 111 months, and 111 / 12 =
                                            ' 9.25 years.
                                            YearsService = DateDiff(DateInterval.Month, s.StartDate.Value, Now)
                                            YearsService /= 12
                                            MilestoneYears = 7
                                            ' State XX uses a 5-year milestone in the 5 Year Date
                                            ' column; every other state uses 7 years in the 7 Year
                                            ' Date column, so each row fills only one of those two
                                            ' columns.
                                            If SiteState.ToUpper = "XX" Then
                                                MilestoneYears = 5
                                                newrow("5 Year Date") = s.StartDate.Value.AddYears(MilestoneYears)
                                                IncludeEmployee = (newrow("5 Year Date") >= dtpStart.Value) And (newrow("5 Year Date") <= dtpEnd.Value)
                                            Else
                                                newrow("7 Year Date") = s.StartDate.Value.AddYears(MilestoneYears)
                                                IncludeEmployee = (newrow("7 Year Date") >= dtpStart.Value) And (newrow("7 Year Date") <= dtpEnd.Value)
                                            End If
                                            FullYears = 10
                                            newrow("10 Year Date") = s.StartDate.Value.AddYears(FullYears)
                                            ' The row is kept if either the 5/7-year date or the
                                            ' 10-year date lies inside the window, with both ends
                                            ' inclusive.
                                            IncludeEmployee = IncludeEmployee Or ((newrow("10 Year Date") >= dtpStart.Value) And (newrow("10 Year Date") <= dtpEnd.Value))
                                        Else
                                            ' Without a start date, all milestone columns stay
                                            ' null, Years Service stays 0, and inclusion rests on
                                            ' the checkbox alone.
                                            IncludeEmployee = chkincludenostartdate.Checked
                                        End If

                                        newrow("Years Service") = YearsService
                                        newrow("ID") = s.Code
                                        newrow("SiteNumber") = sc

                                        ' Rows that fail the filters are built but never added to
                                        ' the table.
                                        If IncludeEmployee Then
                                            mDatatable.Rows.Add(newrow)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                ' Each site is unlocked as soon as it has been processed, whether or not it
                ' loaded.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, _P, True, False)
            Next

            _comodLockForm.ForceReEnableControls(Nothing)

            If mDatatable.Rows.Count > 0 Then
                Dim sortBy As String = "Site, Employee"
                ' An empty filter returns all rows, ordered by the site label text and then by
                ' employee name; CopyToDataTable keeps the column schema.
                Dim SortedRows() As DataRow = mDatatable.Select("", sortBy)
                If SortedRows.Length > 0 Then
                    mDatatable = SortedRows.CopyToDataTable()
                End If

                ' Columns are configured only when there are rows. Site groups the rows and breaks
                ' the page per site, while SiteNumber and ID are marked private.
                Dim siteCol As clGRidActions.ClColumnProperties = GridActions.addColumn("Site", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                siteCol.PageBreak = True
                siteCol.GroupBy = True
                GridActions.addColumn("SiteNumber", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
                GridActions.addColumn("ID", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
                GridActions.addColumn("Years Service", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = "N2"
                Dim rateCol As clGRidActions.ClColumnProperties = GridActions.addColumn("Base Rate of Pay", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                ' The rate column is shown only when the box is checked, matching MakeDataTable,
                ' which adds the column only then.
                rateCol.Visible = chkShowBaseRate.Checked
                rateCol.ColumnFormat = "N2"
                GridActions.addColumn("StartDate", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = "d"
                GridActions.addColumn("7 Year Date", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = "d"
                GridActions.addColumn("5 Year Date", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = "d"
                GridActions.addColumn("10 Year Date", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = "d"
                GridActions.addColumn("Years Service", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = "N2"
            End If

            GridActions.ShowGrandTotal = True
            _ReportGroup.ShowGroups = True
            _ReportGroup.FilterRow = True
            TitleValuesChanged(Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on success and on failure alike: it unlocks again and restores the settings and
            ' access copies taken before the loop.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, _P, True, False)
            _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(Garvidex)
            _comodFiles.Access = _comodMain.Clone(Acc)
        End Try

        Return mDatatable

    End Function

    ''' <summary>
    ''' The title adds the start and end dates in the long date pattern "D" of the current culture.
    ''' </summary>
    Sub TitleValuesChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        Dim sTitle As String = BaseReportName
        Dim DayDate As String = dtpStart.Value.ToString("D")
        Dim EndDay As String = dtpEnd.Value.ToString("D")
        sTitle &= " For the Period " & DayDate & " To " & EndDay
        Me.ReportTitle = sTitle
    End Sub

    ''' <summary>
    ''' Only tabs 0 and 1 are checked; every other tab index is always valid.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean

        Dim bRet As Boolean = True
        Dim mssList As New List(Of String)

        Select Case TabIndex
            Case 0
                If SelSites(False) = 0 Then
                    mssList.Add("At least one active site must be selected")
                    bRet = False
                End If
            Case 1
                bRet = dtpStart.Value <= dtpEnd.Value
                If Not bRet Then
                    mssList.Add("The start date must not be after the end date")
                    bRet = False
                End If
        End Select

        ' The final result depends only on whether any message was collected.
        bRet = mssList.Count = 0

        ' Messages are joined one per line and shown together in a single exclamation dialog.
        Dim sMsg As String = ""
        For Each mss As String In mssList
            sMsg &= mss & vbCrLf
        Next

        If sMsg <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMsg, MsgBoxStyle.Exclamation, Nothing)
        End If
        Return bRet

    End Function

End Class
End Namespace
