' Runs a leave request report as a two-step wizard: the user picks locations and a date range, and
' ticks display options in lvOptions. LoadSteps registers the collector for each step, and
' ValidTabInfo checks each step by its index. GetData then turns the selected sites and ticked
' option tags into parenthesised lists and formats the dates. It passes all four to a stored
' procedure through GetReportFromSportal. Finally it groups the returned table by EmployeeName and
' writes back the shared _comodFiles settings it copied before the run.
Namespace WelroDex
Public Class frmRGLeaveRequestReport
    Inherits frmRGBaseReport

    Dim _RptID As String = "LeaveRequestReport"
    Dim _RptTitle As String = "Leave Requests Detail Report"
    Dim _comodUtils As New Utils
    Dim _ucSites As New frmRGSiteListSelection
    Dim _DateRange As New frmRGDateRangeCollector(False)
    Dim _ucDeptList As New frmRGDeptSelection
    ''' <summary>
    ''' Holds the last report result; MakeDataTable replaces it at the start of every GetData call,
    ''' then the procedure result replaces it again.
    ''' </summary>
    Dim _dt As New DataTable 'OT table

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmRGLeaveRequestReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Loading stays True while the report ID, title and skin are applied, and is cleared
        ' before the option items are added.
        Loading = True
        ReportID = _RptID
        ReportTitle = _RptTitle

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        DoNotDatabind = True
        Loading = False

        ' Runs on every Load, adding the five option items in a fixed order that GetOptions later
        ' walks by index.
        Me.Options()

    End Sub

#Region " Toggle CheckBox "

    Private Sub chkToggle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkToggle.CheckedChanged

        ' Sets every option item to the toggle's state, whatever the items were before.
        For Each li As ListViewItem In Me.lvOptions.Items

            li.Checked = Me.chkToggle.Checked

        Next li

    End Sub

#End Region

#Region " Populate lvOptions "

    ''' <summary>
    ''' The Tag of each item, not its Text, is what GetOptions sends to the procedure; only Employee
    ''' Info and Split by Supervisor start checked.
    ''' </summary>
    Private Sub Options()

        '*** Add Employee Info Option
        Dim EmployeeInfoitem As New ListViewItem
        EmployeeInfoitem.Text = "Employee Info"
        EmployeeInfoitem.Tag = "EmployeeInfo"
        EmployeeInfoitem.Checked = True
        Me.lvOptions.Items.Add(EmployeeInfoitem)

        '*** Add all dates option
        Dim AllDateitem As New ListViewItem
        AllDateitem.Text = "All Dates"
        AllDateitem.Tag = "AllDates"
        Me.lvOptions.Items.Add(AllDateitem)

        '*** Add the most recent Leave Requests 
        Dim MostRecentLR As New ListViewItem
        MostRecentLR.Text = "Most Recent Leave Requests"
        ' Unlike the other tags this one contains a space; tags are sent verbatim, so editing any
        ' tag changes the value the procedure receives.
        MostRecentLR.Tag = "Most Recent"
        Me.lvOptions.Items.Add(MostRecentLR)

        '*** Add the newest first option
        Dim NewestFirst As New ListViewItem
        NewestFirst.Text = "Newest First"
        NewestFirst.Tag = "Newest First"
        Me.lvOptions.Items.Add(NewestFirst)

        '*** Add the split by supervisor option
        Dim SplitBySupervisor As New ListViewItem
        SplitBySupervisor.Text = "Split by Supervisor"
        SplitBySupervisor.Tag = "SplitBySupervisor"
        SplitBySupervisor.Checked = True
        Me.lvOptions.Items.Add(SplitBySupervisor)

    End Sub

#End Region

    Public Overrides Sub LoadSteps()
        Dim x As Integer = -1

        ' Step indexes 0 and 1 must match the Case values in ValidTabInfo.
        x = AddStep("Location(s)", "Select the location(s) you wish to report on", 0, Nothing)
        AddCollectorToStep(x, _ucSites, DockStyle.Fill)

        x = AddStep("Date Range", "Select Period to Report", 1, Nothing)
        AddCollectorToStep(x, _DateRange, DockStyle.Fill)
        ' Defaults to a window from 14 days back to 28 days ahead, so the date step passes
        ' validation untouched.
        Me._DateRange.dtpStart.Value = Now.AddDays(-14)
        Me._DateRange.dtpEnd.Value = Now.AddDays(28)

        ' Once the grid is filled, ReportReadyHandler widens the name column.
        AddHandler ReportReady, AddressOf ReportReadyHandler

        ' Called once directly so the current site selection is handled before the change event is
        ' subscribed.
        Me.SiteGridChanged(Nothing, Nothing)
        AddHandler _ucSites.GridSelectionChanged, AddressOf SiteGridChanged

        AddHandler _ucDeptList.ucchkSelDept.CheckedChanged, AddressOf Me.LoadDepts

    End Sub

    ''' <summary>
    ''' The result depends only on whether any error message was collected, and all messages are
    ''' shown together in one dialog.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean

        Dim blnReturnValue As Boolean

        blnReturnValue = True

        Dim ErrList As New List(Of String)

        Select Case TabIndex

            Case 0
                'validate location
                If Me._ucSites(False) = 0 Then
                    ErrList.Add("Please select at least one location.")
                    blnReturnValue = False
                End If

            Case 1
                'validate Date Range
                blnReturnValue = Me._DateRange.dtpStart.Value <= Me._DateRange.dtpEnd.Value
                If Not blnReturnValue Then
                    ErrList.Add("The end date cannot be before the start date.")
                    blnReturnValue = False
                End If

            Case 2
                'validate departments
                If _ucDeptList.ucchkSelDept(False) Then
                    If Me._ucDeptList.SelectedDept.Count = 0 Then
                        ErrList.Add("Please select at least one department.")
                        blnReturnValue = False
                    End If
                End If

        End Select

        ' Replaces every earlier assignment, so the Case branches affect the result only through
        ' ErrList.
        blnReturnValue = (ErrList.Count = 0)

        Dim ErrMessage As String = ""

        For Each ErrStr As String In ErrList
            ErrMessage &= ErrStr & vbCrLf
        Next

        If ErrMessage <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrMessage, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return blnReturnValue

    End Function

    Sub SiteGridChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' When the department checkbox raised the event, its state is copied into UpdateNeeded, and
    ''' the selected sites are passed on if it is set; any other sender clears the checkbox instead.
    ''' </summary>
    Sub LoadDepts(ByVal Sender As Object, ByVal e As System.EventArgs)

        If Sender Is _ucDeptList.ucchkSelDept Then

            _ucDeptList.UpdateNeeded = _ucDeptList.ucchkSelDept(False)

            If _ucDeptList.UpdateNeeded Then
                _ucDeptList.SiteList = _ucSites.SelectedSitesGarviDexList

            End If
        Else
            _ucDeptList.ucchkSelDept(False) = False
        End If

    End Sub

    Private Sub ReportReadyHandler()

        ' Width is in grid units; AutoSizeRows then fits row heights to the widened column.
        Me.ReportGrid.Cols.Item("EmployeeName").Width = 250

        Me.ReportGrid.AutoSizeRows()

    End Sub

    Sub MakeDataTable()

        ' A fresh table keeps rows and columns from an earlier run out of the new result.
        _dt = New DataTable

    End Sub

#Region "Report Function"

    Public Overrides Function GetData() As DataTable

        Dim Sites As clGarviDexSettings
        ' Copies of the shared settings are taken here and written back at the end, so whatever
        ' the run changes in _comodFiles is replaced by these pre-run copies. StaffAPI is kept by
        ' reference rather than cloned.
        Sites = Clone(_comodFiles.GarviDex)

        Dim AccessData As clAccess
        AccessData = Clone(_comodFiles.Access)
        Dim UserAccess As clGroups
        UserAccess = Clone(_comodFiles.Groups)

        Dim StaffData As ObsaTo.Core.StaffList
        StaffData = _comodFiles.StaffAPI

        Me.ShowTotalsAtTop = True

        Dim SelectedSites As New SortedList(Of String, clsSiteFiles)

        Dim StartDate As Date = _DateRange.dtpStart.Value.Date
        Dim EndDate As Date = _DateRange.dtpEnd.Value.Date

        Me.MakeDataTable()

        Dim strOptions As String, SDate As String, EDate As String

        Try
            Dim strSites As String = GetSites()
            strOptions = GetOptions()

            ' Invariant culture keeps the month-first, slash-separated form whatever the user's
            ' regional settings are.
            SDate = StartDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            EDate = EndDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)

            _dt = GetReportFromSportal(strSites, strOptions, SDate, EDate)

            ' Controls are re-enabled only after the fetch succeeds.
            _comodLockForm.ForceReEnableControls(Nothing)
        Catch ex As Exception
            Throw ex
        End Try

        ' Grouping on EmployeeName with PageBreak puts each employee's requests in their own group
        ' on their own page.
        With Me.GridActions.addColumn("EmployeeName", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = True
            .GroupBy = True
        End With

        Me.GridActions.ShowGrandTotal = True

        Me._ReportGroup.ShowGroups = True
        Me._ReportGroup.FilterRow = True

        ' Rebuilds the title so it shows the date range that was just queried.
        TitleValuesChanged(Nothing, Nothing)

        _comodFiles.GarviDex = Clone(Sites)
        _comodFiles.Access = Clone(AccessData)
        _comodFiles.Groups = Clone(UserAccess)
        _comodFiles.StaffAPI = StaffData

        Return _dt

    End Function

    ''' <summary>
    ''' Appends "start - end" to the base name on a new line; unlike GetData, no culture is given,
    ''' so the date separator follows the current culture.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)

        Dim ReportT As String = BaseReportName
        Dim dateStarted As Date
        Dim datePayroll As Date

        dateStarted = _DateRange.dtpStart.Value

        Dim strDateStarted As String

        strDateStarted = dateStarted.ToString("MM/dd/yyyy")

        datePayroll = _DateRange.dtpEnd.Value

        ReportT &= vbCrLf & strDateStarted & " - " & datePayroll.ToString("MM/dd/yyyy")

        Me.ReportTitle = ReportT

    End Sub

#Region " Report Access Functions "

    ''***********************************************************************************
    ''PURPOSE: Assembles the string that will populate the first parameter when the
    ''         database is accessed.

    Private Function GetSites() As String

        Dim intI As Integer
        Dim SiteCount As Integer
        Dim SiteList As String
        Dim Key As String = ""

        SiteList = ""
        ' With no sites selected this is -1, the loop does not run, and an empty string is
        ' returned.
        SiteCount = (Me._ucSites(False)) - 1

        For intI = 0 To SiteCount

            ' Keys are read by position, so their order here is the order sent to the procedure.
            Key = _ucSites.SelectedSitesList(True).Keys(intI)

            SiteList = SiteList & _comodUtils.Squote(Key) & ","

        Next

        ' Drops the trailing comma and wraps the rest, e.g. keys A and B give "(" & Squote(A) &
        ' "," & Squote(B) & ")".
        If SiteList <> "" Then
            SiteList = Strings.Left(SiteList, Len(SiteList) - 1)
            SiteList = "(" & SiteList & ")"
        End If

        Return SiteList

    End Function

    ''***********************************************************************************
    ''PURPOSE: Assembles the string that will populate the second parameter when the
    ''         database is accessed.

    Private Function GetOptions() As String

        Dim strOpt As String
        Dim cnt As Integer
        Dim intI As Integer

        strOpt = ""
        ' Options are visited in list order, so ticked tags appear in the order Options added
        ' them.
        cnt = Me.lvOptions.Items.Count - 1

        For intI = 0 To cnt

            If Me.lvOptions.Items(intI).Checked Then

                strOpt = strOpt & _comodUtils.Squote(CStr(Me.lvOptions.Items(intI).Tag)) & ","

            End If

        Next

        ' With nothing ticked the result is an empty string, not "()".
        If strOpt <> "" Then

            strOpt = Strings.Left(strOpt, Len(strOpt) - 1)
            strOpt = "(" & strOpt & ")"

        End If

        Return strOpt

    End Function

#End Region

    ''***********************************************************************************
    ''PURPOSE: Calls the Leave Request report stored procedure and returns the 
    ''         resulting data table.  

    Public Function GetReportFromSportal(ByVal strSiteList As String, ByVal strOptions As String, ByVal strFromDate As String, ByVal strToDate As String) As DataTable

        Dim strSQL As String
        ' Both list arguments already hold quoted items, so they are escaped before being quoted
        ' again. The dates come from a fixed numeric format and are only quoted. The order sites,
        ' options, from, to must match the procedure's parameters.
        strSQL = "Exec LeaveRequestReportv62 " &
            _comodUtils.Squote(_comodUtils.EscapeSql(strSiteList)) & "," &
            _comodUtils.Squote(_comodUtils.EscapeSql(strOptions)) & "," &
            _comodUtils.Squote(strFromDate) & "," &
            _comodUtils.Squote(strToDate)

        Dim objdt As New DataTable

        ' The whole Exec statement runs as one text command, and its result set becomes the report
        ' table.
        objdt = modSportal.Get_SportalTable(strSQL)

        Return objdt

    End Function

#End Region

End Class
End Namespace
