' Builds a roster report of staff whose termination date falls inside a chosen date range, one
' group per selected site. LoadSteps defines two wizard steps: a site list at index 0 and a date
' range at index 1. ValidTabInfo checks those same indexes. GetData then loads each selected site
' and fills the DataTable built by MakeDataTable. It configures grouping, private columns and
' number formatting, and sets the title through TitleValuesChanged. The shared GarviDex settings
' and Access objects are cloned before any site is loaded and restored afterwards, whether the run
' succeeds or fails.
Imports ObsaTo.Core
Namespace WelroDex
Public Class frmRGTemplate
    Private reportCode As String = "6F607M502" 'Change this value to the report code number
    Private reportName As String = "Roster"

    Private Utils1 As Utils

    Private sitLst As New frmRGSiteListSelection
    Private dtRng As New frmRGDateRangeCollector(False)
    Private dtsEmployees As SortedList(Of String, clStaff)
    Private dtbResults As DataTable

    Private Sub frmRGTemplate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Loading = True
        Me.ReportID = reportCode
        Me.ReportTitle = reportName
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Loading = False
    End Sub

    'DO NOT COMMENT THIS OUT
    Public Overrides Sub LoadSteps()
        Dim stepID As Integer
        stepID = -1
        ' The step indexes passed here, 0 and 1, are the TabIndex values that ValidTabInfo
        ' switches on, so reordering the steps means changing both places.
        stepID = AddStep(LanguageContent.SiteList.MessageText(LanguageConstants.content_SiteList.STEP_NAME, "R"), LanguageContent.SiteList.MessageText(LanguageConstants.content_SiteList.STEP_DESCRIPT, "R"), 0, Nothing) 'DO NOT COMMENT THIS OUT
        AddCollectorToStep(stepID, sitLst, DockStyle.Fill) 'DO NOT COMMENT THIS OUT
        stepID = AddStep(LanguageContent.DateRange.MessageText(LanguageConstants.content_DateRange.STEP_NAME, "R"), LanguageContent.DateRange.MessageText(LanguageConstants.content_DateRange.STEP_DESCRIPT, "R"), 1, Nothing) 'DO NOT COMMENT THIS OUT
        AddCollectorToStep(stepID, dtRng, DockStyle.Fill)
    End Sub

#Region "ValidTabInfo"

    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim lstInvalidTabs As List(Of String)
        Dim sInvalidTabs As String
        Dim bolVal As Boolean
        Dim msg As String

        bolVal = True
        lstInvalidTabs = New List(Of String)

        Select Case TabIndex
            Case 0
                ' The default property of sitLst is read as the number of selected sites; GetData
                ' uses the same value as its loop bound.
                If sitLst(False) = 0 Then
                    lstInvalidTabs.Add("The site list is not correct. You must select at least one site to process.")
                    bolVal = False
                End If
            Case 1
                'Validate to see if the end date selected is not earlier than the start date selected.
                bolVal = (dtRng.dtpStart.Value <= dtRng.dtpEnd.Value)
                If bolVal = False Then
                    lstInvalidTabs.Add("The date ranges are not valid.")
                    bolVal = False
                End If
        End Select

        ' The final result comes only from whether any message was collected, so each failed check
        ' must add a message. A tab index other than 0 or 1 adds none and passes.
        bolVal = (lstInvalidTabs.Count = 0)
        sInvalidTabs = ""
        ' Messages are joined one per line so that several failures appear in a single dialog.
        For Each msg In lstInvalidTabs
            sInvalidTabs = sInvalidTabs & msg & vbCrLf
        Next

        If sInvalidTabs <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, sInvalidTabs, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return bolVal
    End Function

#End Region


#Region "MakeDataTable"
    ''' <summary>
    ''' Columns added without a type hold strings. BValueSalary1 holds years of service as a
    ''' decimal, and SalaryRoster holds the staff code.
    ''' </summary>
    Public Sub MakeDataTable()
        dtbResults = New DataTable
        With dtbResults
            .Columns.Add("GroupByColumn")
            .Columns.Add("StaffName")
            .Columns.Add("Department")
            .Columns.Add("StartDate", GetType(System.DateTime))
            .Columns.Add("TerminationDate", GetType(System.DateTime))
            .Columns.Add("BValueSalary1", GetType(System.Decimal))
            .Columns.Add("SalaryRoster")
            .Columns.Add("SiteCode")
        End With
    End Sub
#End Region

    Public Overrides Function GetData() As DataTable
        Dim dtsCls As SortedList(Of String, clsSiteFiles)
        Dim cnt As Integer
        Dim UpperMost As Integer
        Dim k2 As String
        Dim objSiteFile As clsSiteFiles
        Dim stf As StaffList
        Dim stfItem As StaffListItem
        Dim StfLstItm As StaffListItem
        Dim NewRow As DataRow
        Dim SortValue As String
        Dim avaQuantity As Single
        Dim strSort As String
        Dim dbrFound() As DataRow
        Dim sname As String
        Dim TerminatedCount As Integer
        Dim EmployeeList As List(Of StaffListItem)
        Dim strUser As String
        Dim EmployeeCount As Integer
        Dim y As Integer
        Dim savedSettings As clGarviDexSettings
        Dim savedAccess As clAccess

        MakeDataTable()

        strUser = Cloud.Session.modSession.Username
        ' Site loading can change the shared settings and access objects, so copies are kept here
        ' and written back both on success and in the Catch block.
        savedSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        savedAccess = _comodMain.Clone(_comodFiles.Access)

        ShowTotalsAtTop = True

        dtsCls = New SortedList(Of String, clsSiteFiles)

        Try
            Dim IncludeNonPayroll As Boolean = False

            UpperMost = sitLst(False) - 1
            For cnt = 0 To UpperMost
                k2 = sitLst.SelectedSitesList(True).Keys(cnt)
                ' A site that fails to load adds no rows, but the progress bar still advances and
                ' the form is still unlocked for it at the end of the iteration.
                Dim siteLoaded As Boolean = CompilerShims.RosterHelpers.TryLoadAccount(k2)
                ShowProgress(cnt + 1, sitLst(False), "Loading sites")
                If siteLoaded Then
                    objSiteFile = New clsSiteFiles(k2, savedSettings, savedAccess, Nothing)
                    dtsCls.Add(k2, objSiteFile)

                    stf = objSiteFile.Site_Stafflist()

                    EmployeeList = New List(Of StaffListItem)

                    y = 0
                    TerminatedCount = 0
                    EmployeeCount = 0
                    sname = objSiteFile.SiteName()

                    'Go through the stafflist and get the people that left within the date range.
                    For Each stfItem In stf.Items
                        ' Staff are counted only under their first listed site, so a person
                        ' attached to several sites appears once.
                        If stfItem.Sites(0) = k2 Then
                            ' With IncludeNonPayroll fixed at False, this condition reduces to
                            ' excluding non-payroll staff.
                            If (IncludeNonPayroll AndAlso stfItem.IsNonPayroll) OrElse Not stfItem.IsNonPayroll Then
                                ' EmployeeCount counts every payroll person on the site with no
                                ' termination date, whatever their start date.
                                If Not stfItem.TerminationDate.Set Then
                                    EmployeeCount += 1
                                End If
                                ' A missing start date counts as started in time, so such staff
                                ' are not excluded for lack of one.
                                If Not stfItem.StartDate.Set OrElse (stfItem.StartDate.Set AndAlso stfItem.StartDate.Value <= dtRng.dtpEnd.Value) Then
                                    If stfItem.TerminationDate.Set Then
                                        If stfItem.TerminationDate.Value > dtRng.dtpEnd.Value Then
                                            y += 1
                                        ElseIf stfItem.TerminationDate.Value >= dtRng.dtpStart.Value And stfItem.TerminationDate.Value <= dtRng.dtpEnd.Value Then
                                            TerminatedCount += 1
                                            EmployeeList.Add(stfItem)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                    If EmployeeList.Count > 0 Then
                        For Each StfLstItm In EmployeeList
                            NewRow = dtbResults.NewRow()

                            ' Every row of one site gets the same key: site name, active count
                            ' twice, then terminated count. For example, a site named North with
                            ' 12 active and 3 terminated gives North-12-12-3. This key is what the
                            ' grid groups and page-breaks on.
                            SortValue = sname & "-" & Format(EmployeeCount, "")
                            SortValue = SortValue & "-" & Format(EmployeeCount, "")
                            SortValue = SortValue & "-" & Format(TerminatedCount, "")

                            NewRow("GroupByColumn") = SortValue
                            NewRow("StaffName") = objSiteFile.FullStaffName(StfLstItm.Code, False, Nothing)
                            ' The department is the person's first department at this site, or
                            ' blank when none is listed.
                            NewRow("Department") = If(StfLstItm.SiteInfo(k2).Departments.Count > 0, StfLstItm.SiteInfo(k2).Departments(0), "")

                            If StfLstItm.StartDate.Set Then
                                NewRow("StartDate") = StfLstItm.StartDate.Value
                            Else
                                NewRow("StartDate") = DBNull.Value
                            End If
                            ' This is only reached for people whose termination date is set, so no
                            ' null check is needed here.
                            NewRow("TerminationDate") = StfLstItm.TerminationDate.Value

                            avaQuantity = 0
                            If StfLstItm.StartDate.Set Then
                                ' DateDiff by month counts month boundaries crossed and ignores
                                ' the day of month. A start in January and a termination in July
                                ' two years later give 30 months, which is 2.5 after dividing by
                                ' 12. Without a start date the value stays 0.
                                avaQuantity = DateDiff(DateInterval.Month, StfLstItm.StartDate.Value, StfLstItm.TerminationDate.Value)
                                avaQuantity /= 12
                            End If

                            NewRow("BValueSalary1") = avaQuantity
                            NewRow("SalaryRoster") = StfLstItm.Code
                            NewRow("SiteCode") = k2

                            dtbResults.Rows.Add(NewRow)
                        Next
                    End If
                End If

                ' This runs after every site, whether or not it loaded.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, strUser, True, False)
            Next

            _comodLockForm.ForceReEnableControls(Nothing)

            'sort by
            If dtbResults.Rows.Count > 0 Then
                strSort = "GroupByColumn"
                ' An empty filter selects all rows, sorted as strings by the group key.
                ' CopyToDataTable throws on an empty row set, so it is called only when rows were
                ' found.
                dbrFound = dtbResults.Select("", strSort)
                If dbrFound.Length > 0 Then
                    dtbResults = dbrFound.CopyToDataTable()
                End If
            End If

        Catch ex As Exception
            ' On failure, the form is unlocked, controls are re-enabled and the saved settings and
            ' access are restored before the exception is rethrown unchanged, so the caller sees
            ' the original error.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, strUser, True, False)
            _comodLockForm.ForceReEnableControls(Nothing)
            _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(savedSettings)
            _comodFiles.Access = _comodMain.Clone(savedAccess)
            Throw
        End Try

        Dim dtcx As clGRidActions.ClColumnProperties
        ' The group key column drives both the grouping and a page break for each site.
        dtcx = GridActions.addColumn("GroupByColumn", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        dtcx.PageBreak = True
        dtcx.GroupBy = True

        ' SiteCode and SalaryRoster are marked private while staying in the data, so each row
        ' still carries its site and staff code.
        GridActions.addColumn("SiteCode", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn("SalaryRoster", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        ' Years of service is shown with two decimals, for example 2.50.
        GridActions.addColumn("BValueSalary1", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = "0.00"

        GridActions.ShowGrandTotal = True
        _ReportGroup.ShowGroups = True
        _ReportGroup.FilterRow = True

        ' Called directly with no sender, so the title reflects the date range actually used for
        ' this data.
        TitleValuesChanged(Nothing, Nothing)

        CompilerShims.RosterHelpers.UnlockForm(Nothing, strUser, True, False)

        ' Written back as fresh clones of the saved copies, so later changes to the live objects
        ' do not alter the saved ones.
        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(savedSettings)
        _comodFiles.Access = _comodMain.Clone(savedAccess)

        Return dtbResults

    End Function


    ''' <summary>
    ''' Takes an event-handler signature but is called directly from GetData. It builds the title
    ''' from BaseReportName, the date range step name and both range dates formatted with
    ''' Utils.MyDateFormat, joined by a localized connecting word.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim strMessage As String
        Dim strDateStart As String
        Dim strDateEnd As String
        strMessage = BaseReportName
        Dim sDateStr As Date = dtRng.dtpStart.Value
        strDateStart = sDateStr.ToString(Utils.MyDateFormat)
        sDateStr = dtRng.dtpEnd.Value
        strDateEnd = sDateStr.ToString(Utils.MyDateFormat)

        strMessage = strMessage & " - " & LanguageContent.DateRange.MessageText(LanguageConstants.content_DateRange.STEP_NAME, "R") & " " & strDateStart & " " &
            LanguageConstants.Constants.GetMessage(LanguageConstants.MessageConstants.constants_RGReportsToTenant) & " " & strDateEnd
        ReportTitle = strMessage

    End Sub

End Class
End Namespace
