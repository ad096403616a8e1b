' Runs a dismissed-notifications report as a step-by-step form: the user picks sites and a date
' range in collector steps and ticks options in lvOptions. GetData turns those choices into a SQL
' batch that runs a stored procedure through modSportal and returns its table. Site keys and
' checked option tags are each quoted, comma-joined and passed as single text parameters, along
' with the start day and the day after the end day. GetData also sets up three grid columns and
' the title, then puts back copies of the GarviDex and Access settings it cloned on entry.
Imports WelroDex.clGRidActions.ClColumnProperties
Namespace WelroDex
Public Class frmRGDismissedNotificationsReport
    Private ReportIDValue As String = ""
    Private ReportTitleValue As String = "Dismissed Notifications Report"
    Private GetUtils As Utils = New Utils

    Private ucSiteList As frmRGSiteListSelection = New frmRGSiteListSelection
    Private dtrange As frmRGDateRangeCollector = New frmRGDateRangeCollector(False)
    ''' <summary>
    ''' Not placed in any step by LoadSteps, yet ValidTabInfo case 2 and LoadDepts read its checkbox
    ''' and selection.
    ''' </summary>
    Private ucDept As frmRGDeptSelection = New frmRGDeptSelection

    ''' <summary>
    ''' Holds the table from the latest GetData; MakeDataTable swaps in an empty table before each
    ''' fetch.
    ''' </summary>
    Private DataTableCache As DataTable = New DataTable

    ''' <summary>
    ''' Passes the report ID and title to the base form, skins and fits it, and turns off data
    ''' binding before filling the option list.
    ''' </summary>
    Private Sub frmMissingPunchesReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Loading = True
        Me.ReportID = ReportIDValue
        Me.ReportTitle = ReportTitleValue

        Dim topPage As Form
        topPage = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(topPage, True)

        Me.DoNotDatabind = True
        Me.Loading = False

        LoadOptionsToSelect()
    End Sub

    Public Overrides Sub LoadSteps()
        Dim CurrentStep As Integer = -1

        'site
        CurrentStep = AddStep("Select Site", "Select The Sites To Report On", 0, Nothing)
        AddCollectorToStep(CurrentStep, ucSiteList, DockStyle.Fill)

        'date
        CurrentStep = AddStep("Date Range", "Date Range To Report On", 1, Nothing)
        AddCollectorToStep(CurrentStep, dtrange, DockStyle.Fill)
        ' The default window runs from 14 days before now to 28 days after, so the start is before
        ' the end and tab 1 passes validation without changes.
        dtrange.dtpStart.Value = Now().AddDays(-14)
        dtrange.dtpEnd.Value = Now.AddDays(28)

        ' Called once directly before its handler is attached, so the starting state does not wait
        ' for a grid event.
        SiteGridChanged(Nothing, Nothing)
        AddHandler ucSiteList.GridSelectionChanged, AddressOf SiteGridChanged
        AddHandler ucDept.ucchkSelDept.CheckedChanged, AddressOf LoadDepts
    End Sub

    ''' <summary>
    ''' Each tab adds the key of a failed check to a list; the keys are shown together and decide
    ''' the result.
    ''' </summary>
    Public Overrides Function ValidTabInfo(TabIndex As Integer) As Boolean

        Dim Result As Boolean = True
        Dim Tab2Validate As List(Of String) = New List(Of String)
        Dim ErrStr As String

        Select Case TabIndex
            Case 0 'Site Selection
                If ucSiteList(False) = 0 Then
                    Tab2Validate.Add("SelectedSites.Count")  'Requires at least one site selected
                    Result = False
                End If

            Case 1  'Dates
                ' Equal dates pass, because Compare returns 0 when start and end are the same.
                Result = (Date.Compare(dtrange.dtpStart.Value, dtrange.dtpEnd.Value) <= 0)
                If Not Result Then
                    Tab2Validate.Add("rptDate2Check")
                    Result = False
                End If

            Case 2  'Dept
                If ucDept.ucchkSelDept(False) Then
                    If ucDept.SelectedDept.Count = 0 Then
                        Tab2Validate.Add("Groups2Run")
                        Result = False
                    End If
                End If

        End Select


        ' Result is recomputed from the list, so only the keys added above count; a TabIndex with
        ' no case returns True.
        Result = (Tab2Validate.Count = 0)
        ErrStr = ""

        ' Collect the messages for the tab
        For Each Fld As String In Tab2Validate
            ' With the start after the end, the dialog shows "rptDate2Check" on its own line and
            ' the method returns False.
            ErrStr = ErrStr & Fld & vbNewLine
        Next

        If ErrStr <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrStr, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return Result

    End Function

    Public Sub SiteGridChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Only the department checkbox leads to a site-list refresh; any other sender clears that
    ''' checkbox and stops.
    ''' </summary>
    Public Sub LoadDepts(Sender As Object, e As EventArgs)
        If Sender Is ucDept.ucchkSelDept Then
            ucDept.UpdateNeeded = ucDept.ucchkSelDept(False)
        Else
            ucDept.ucchkSelDept(False) = False
            Exit Sub
        End If


        If ucDept.UpdateNeeded = True Then
            ucDept.SiteList = ucSiteList.SelectedSitesGarviDexList
        End If

    End Sub

    Public Sub MakeDataTable()

        DataTableCache = New DataTable

    End Sub


    Public Overrides Function GetData() As DataTable

        ' Snapshots of both settings objects are taken here and cloned back at the end, so changes
        ' made to them while the report runs are discarded.
        Dim GarviDex As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        Dim Access As clAccess = _comodMain.Clone(_comodFiles.Access)

        ShowTotalsAtTop = True

        Dim DateX As Date
        Dim FromDate As Date
        Dim ToDate As Date

        DateX = CType(dtrange.dtpStart.Value, Date)
        ' Only the calendar day is kept; times of day from the pickers are dropped.
        FromDate = DateX.Date

        DateX = CType(dtrange.dtpEnd.Value, Date)
        ToDate = DateX.Date

        ' Make the table
        MakeDataTable()

        Try
            Dim sl As String = GetSelectedSiteListFromCollector()

            Dim strOptions As String = GetSelectedSiteListOptionsFromCollector()
            Dim BookStartDate As String
            Dim BookEndDate As String

            BookStartDate = Format(FromDate, "d")

            ' The end day is moved forward by one, so a chosen end day D is sent as D+1 and rows
            ' on D itself fall inside the range.
            BookEndDate = Format(ToDate.AddDays(1), "d")

            DataTableCache = GetReportFromSportal(sl, strOptions, BookStartDate, BookEndDate)


            ' Reached only when the fetch succeeds; an exception skips it and goes to the caller.
            _comodLockForm.ForceReEnableControls(Nothing)
        Catch ex As Exception
            Throw ex
        End Try

        With GridActions
            'Add the columns (don't forget sorted column cannot be again pivoted or paged)
            Dim FirstColumn As clGRidActions.ClColumnProperties = .addColumn("", True, -1, False, False, ecolNumericActions.None, False, Nothing)
            ' The first column both starts a new page and groups rows; the second column only
            ' groups them, and the third is marked private.
            FirstColumn.PageBreak = True
            FirstColumn.GroupBy = True
            .addColumn("", True, -1, False, False, ecolNumericActions.None, False, Nothing).GroupBy = True
            .addColumn("", True, -1, False, False, ecolNumericActions.None, False, Nothing).IsPrivate = True

            .ShowGrandTotal = True
        End With

        _ReportGroup.ShowGroups = True
        _ReportGroup.FilterRow = True

        ' Make the Title
        TitleValuesChanged(Nothing, Nothing)

        ' Fresh clones of the snapshots replace whatever the shared settings hold now.
        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(GarviDex)
        _comodFiles.Access = _comodMain.Clone(Access)

        Return DataTableCache
    End Function

    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As EventArgs)
        ' The title shows the end date as picked, not the extra day sent to the query.
        Dim strTitle As String = BaseReportName
        Dim dateStart As String
        Dim dateEnd As String
        Dim DateX As Date

        DateX = CType(dtrange.dtpStart.Value, Date)
        dateStart = DateX.ToString("d")

        DateX = CType(dtrange.dtpEnd.Value, Date)
        dateEnd = DateX.ToString("d")

        strTitle += " from " & dateStart & " to " & dateEnd
        ReportTitle = strTitle
    End Sub


    Private Function GetSelectedSiteListFromCollector() As String

        Dim i As Integer
        Dim NumberOfGroups As Integer
        Dim tmpGroupString As String
        tmpGroupString = ""

        ' ucSiteList(False) gives the number of selected sites, so this is the last index; with
        ' zero sites the loop never runs and "" is returned.
        NumberOfGroups = ucSiteList(False) - 1

        i = 0


        Do While i <= NumberOfGroups

            ' Each pass reads the i-th key of SelectedSitesList(True) again, then quotes it with
            ' Squote.
            Dim SiteKey As String = ucSiteList.SelectedSitesList(True).Keys(i)
            tmpGroupString = tmpGroupString & GetUtils.Squote(SiteKey) & ","

            i = i + 1
        Loop


        ' Removes the trailing comma, so keys A and B become Squote(A),Squote(B).
        Do While Len(tmpGroupString) > 0 And Strings.Right(Trim(tmpGroupString), 1) = ","

            tmpGroupString = Strings.Left(tmpGroupString, Len(tmpGroupString) - 1)
        Loop

        Return tmpGroupString

    End Function

    Private Function GetSelectedSiteListOptionsFromCollector() As String
        Dim i As Integer
        Dim totalselected As Integer

        Dim strOptions As String = ""

        ' Every list item is checked, but only ticked items add their Tag, not their text, to the
        ' list.
        totalselected = lvOptions.Items.Count - 1

        i = 0
        Do While i <= totalselected
            If lvOptions.Items(i).Checked Then
                strOptions += GetUtils.Squote(CStr(lvOptions.Items(i).Tag)) + "," 'Ensuring we get the ID value from the item tag
            End If

            i = i + 1
        Loop

        ' With nothing ticked, an empty string is returned and sent as an empty @lsOptions.
        If strOptions = "" Then
            Return strOptions
        End If

        Do While Len(strOptions) > 0 And Strings.Right(Trim(strOptions), 1) = ","

            strOptions = Strings.Left(strOptions, Len(strOptions) - 1)
        Loop

        Return strOptions
    End Function


    ''' <summary>
    ''' The site and option lists arrive as quoted items joined by commas; their quotes are
    ''' doubled and they are wrapped in one more pair of quotes here. The dates are quoted here.
    ''' </summary>
    Public Function GetReportFromSportal(ByVal strSiteList As String, ByVal strOptions As String, ByVal strFromDate As String, ByVal strToDate As String) As DataTable

        ' The batch declares text variables, sets them, and passes them in order to the procedure;
        ' @strCC and @strEM are always empty and @strPledges is always 'False'.
        Return modSportal.Get_SportalTable(
"DECLARE	@RC int" +
vbNewLine +
"DECLARE	@lsSites ntext" +
vbNewLine +
"DECLARE	@strFromDate ntext" +
vbNewLine +
"DECLARE	@strToDate ntext" +
vbNewLine +
"DECLARE	@strCC ntext" +
vbNewLine +
"DECLARE	@strEM ntext" +
vbNewLine +
"DECLARE 	@strPledges ntext" +
vbNewLine +
"DECLARE @lsOptions ntext" +
vbNewLine +
"" +
vbNewLine +
" " +
vbNewLine +
"set @lsSites = " & GetUtils.Squote(GetUtils.EscapeSql(strSiteList)) & "" +
vbNewLine +
"set @lsOptions = " & GetUtils.Squote(GetUtils.EscapeSql(strOptions)) & "" +
vbNewLine +
"set @strFromDate = " & GetUtils.Squote(strFromDate) & "" +
vbNewLine +
"set @strToDate = " & GetUtils.Squote(strToDate) & "" +
vbNewLine +
"set @strCC = ''" +
vbNewLine +
"set @strEM = ''" +
vbNewLine +
"set @strPledges = 'False'" +
vbNewLine +
"" +
vbNewLine +
" " +
vbNewLine +
"EXEC @RC = [spLSCLOCK_Get_All_Dismissed_Notifications] @lsSites, @lsOptions, @strFromDate, @strToDate, @strCC, @strEM, @strPledges ")

    End Function

    ''' <summary>
    ''' Adds two options, "select" and "unselect", both ticked, so a report run with no changes
    ''' sends both tags.
    ''' </summary>
    Private Sub LoadOptionsToSelect()
        With Me.lvOptions
            Dim i As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem()
            i.Text = "Select"
            i.Tag = "select"
            i.Checked = True
            lvOptions.Items.Add(i)

            i = New System.Windows.Forms.ListViewItem()
            i.Text = "Unselect"
            i.Tag = "unselect"
            i.Checked = True
            lvOptions.Items.Add(i)
        End With
    End Sub

    ''' <summary>
    ''' Sets every option to the toggle's state, so one click ticks or clears them all.
    ''' </summary>
    Private Sub chkToggle_CheckedChanged(sender As Object, e As EventArgs) Handles chkToggle.CheckedChanged
        Dim listViewitem As ListViewItem
        For Each listViewitem In lvOptions.Items
            listViewitem.Checked = chkToggle.Checked
        Next
    End Sub


End Class
End Namespace
