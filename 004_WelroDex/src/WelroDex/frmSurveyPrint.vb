' Shows the answers given to one chosen survey in a grid, and lets the user export, print or email
' them. Loading reads the surveys the user may see into the combo box and the full survey list.
' Picking a survey sets the date range. Refresh reads that survey's responses, keeps those inside
' the range, sorts them by answer time and flattens them into one grid row per answer, optionally
' grouped into a tree. Export and print work on whatever the grid shows at that moment, so Refresh
' must run first.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Public Class frmSurveyPrint

    Private _Utils As Utils
    Private dtSRs As DataTable
    Private LoggedInUserID As String
    ''' <summary>
    ''' Set by the combo handler from cSurveys; Refresh, export and email all work on it.
    ''' </summary>
    Private CurrentSurvey As Surveys.Survey
    ''' <summary>
    ''' Full survey list keyed by ID, filled in LoadSurveys and looked up by the combo's selected
    ''' value.
    ''' </summary>
    Private cSurveys As Surveys

    Private Sub frmSurveyPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Stops here inside the form designer, so no session or database work runs at design time.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        LoggedInUserID = WelroDex.Cloud.Session.modSession.Username
        LoadSurveys()
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
    Public Sub LoadSurveys()
        cSurveys = Nothing
        Dim SQL As String = ""

        '''''''''''''''''''''''''''''''''
        'A User can only see Surveys assigned to 
        'their Organizational Group, or a parent/child group.
        '   Note: The Survey maintenance routines have logic in place
        '   that prevents a User from assigning a Survey to an org Group 
        '   that they shouldn't be able to access.
        SQL = SQL & "" & _Utils.Squote(LoggedInUserID)
        SQL = SQL & ""

        dtSRs = modSportal.Get_SportalTable(SQL)
        If dtSRs Is Nothing Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Binding the DataSource raises SelectedIndexChanged while cSurveys is still Nothing, so
        ' the handler is detached during binding.
        RemoveHandler Me.cmbsurveys.SelectedIndexChanged, AddressOf cmbSurveys_SelectedIndexChanged
        With Me.cmbsurveys
            .DisplayMember = "Name"
            .ValueMember = "ID"
            .DataSource = dtSRs
        End With
        AddHandler Me.cmbsurveys.SelectedIndexChanged, AddressOf cmbSurveys_SelectedIndexChanged

        cSurveys = New Surveys(LoggedInUserID)
        cSurveys.Read(Surveys.eSurveyStatus.All)

        ' Runs the selection logic once by hand, now that cSurveys is filled, so the dates match
        ' the first survey.
        cmbSurveys_SelectedIndexChanged(Me.cmbsurveys, Nothing)
    End Sub

    Private Sub cmbSurveys_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbsurveys.SelectedIndexChanged
        CurrentSurvey = New Surveys.Survey
        Dim SelectedID As Object = Me.cmbsurveys.SelectedValue
        With cSurveys
            CurrentSurvey = .SurveyList(CStr(SelectedID))
        End With
        ' The range runs from the survey's start date to tomorrow, so responses dated today still
        ' pass the filter in Refresh.
        Me.dtFromDate.Value = CurrentSurvey.StartDate.Date
        Me.dtToDate.Value = Now.Date.AddDays(1)
        Me.btnRefresh.Focus()
    End Sub


    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        Dim selectedSurveyAnswers As List(Of SurveyAnswers)
        Dim iSurvey As Integer

        selectedSurveyAnswers = SurveyAnswers.ReadAllAnswers(LoggedInUserID, CurrentSurvey, False)

        'Filter by Date Range
        iSurvey = selectedSurveyAnswers.Count - 1
        ' Walks backwards so RemoveAt never shifts an item not yet checked: with 5 items, removing
        ' index 4 leaves indexes 0 to 3 in place.
        While iSurvey >= 0
            If (selectedSurveyAnswers.Item(iSurvey).ResponseDate < Me.dtFromDate.Value.Date) OrElse _
                (selectedSurveyAnswers.Item(iSurvey).ResponseDate > Me.dtToDate.Value.Date) Then
                selectedSurveyAnswers.RemoveAt(iSurvey)
            End If

            iSurvey -= 1
        End While


        Dim mySort As List(Of SurveyAnswers) = selectedSurveyAnswers
        ' mySort refers to the same list, so this sorts selectedSurveyAnswers in place, oldest
        ' WhenAnswered first, and the rows below follow that order.
        mySort.Sort(Function(a As SurveyAnswers, b As SurveyAnswers) a.WhenAnswered.CompareTo(b.WhenAnswered))

        'Add to View
        Dim answerKey As String
        Dim ctr As Long
        Dim r As DataRow

        Dim tblSR As DataTable
        tblSR = New DataTable

        With tblSR
            .Columns.Add("QGroup")
            .Columns.Add("ResponseDate", GetType(DateTime))
            .Columns.Add("StaffName")
            .Columns.Add("QNo")
            .Columns.Add("Questions")
            .Columns.Add("Answers")
            .Columns.Add("WhenAnswered", GetType(DateTime))
            .Columns.Add("QStatus")
        End With

        ' Each response adds one row for each of its answers, so 3 responses with 4 answers each
        ' give 12 rows.
        For iSurvey = 0 To selectedSurveyAnswers.Count - 1
            For ctr = 0 To selectedSurveyAnswers(iSurvey).Answers.Count - 1
                r = tblSR.NewRow
                tblSR.Rows.Add(r)

                answerKey = selectedSurveyAnswers(iSurvey).Answers.Keys(CInt(ctr))

                r("QGroup") = Me.cmbsurveys.Text
                r("ResponseDate") = selectedSurveyAnswers(iSurvey).ResponseDate.Date
                r("StaffName") = selectedSurveyAnswers(iSurvey).StaffName
                r("WhenAnswered") = selectedSurveyAnswers(iSurvey).WhenAnswered
                r("QNo") = selectedSurveyAnswers(iSurvey).Answers(answerKey).Qno
                r("Questions") = selectedSurveyAnswers(iSurvey).Answers(answerKey).Prompt
                ' Any "True" in the answer text is shown as "Yes".
                r("Answers") = selectedSurveyAnswers(iSurvey).Answers(answerKey).Response.Replace("True", "Yes")
                r("QStatus") = selectedSurveyAnswers(iSurvey).ResponseStatus
            Next
        Next

        With Me.grdAnswers
            .Redraw = False

            ' With no fixed column, grid columns 0, 1 and 2 are QGroup, ResponseDate and
            ' StaffName, which the Subtotal and Tree calls below use.
            .Cols.Fixed = 0

            If Me.chkGroupBySRDate.Checked AndAlso tblSR.Rows.Count > 0 Then
                tblSR = tblSR.Select("", "").CopyToDataTable()
            End If

            ' Binding replaces the whole grid each time, so earlier subtotal rows are dropped
            ' before grouping is applied again.
            .DataSource = tblSR
            .AutoSizeCols()
            .AutoSizeRows()
            .AllowEditing = False

            .Cols(0).Visible = True
            .Cols(1).Visible = True
            .Cols(2).Visible = True

            If Me.chkGroupBySRDate.Checked Then
                .Tree.Column = 0
                .Tree.Style = TreeStyleFlags.Simple
                ' Each Subtotal call inserts a header row wherever the value in its column changes
                ' from one row to the next, at tree levels 1 to 3, so the row order decides the
                ' groups.
                .Subtotal(AggregateEnum.None, 1, 0, 0, "Survey: {0}")
                .Subtotal(AggregateEnum.None, 2, 1, 1, "Date: {0}")
                .Subtotal(AggregateEnum.None, 3, 2, 2, "StaffName: {0}")
                .AutoSizeCols()
                ' Opens the tree only to its first level, the survey header.
                .Tree.Show(1)
            End If

            .Redraw = True
        End With
    End Sub


    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExport.Click
        Dim filename As String
        filename = Me.cmbsurveys.Text
        ' Builds a default file name from the survey name and both dates in dd-MMM-yyyy form.
        filename = filename & " From " & Me.dtFromDate.Value.ToString("dd-MMM-yyyy") & " till " _
                                       & Me.dtToDate.Value.ToString("dd-MMM-yyyy")
        filename = filename & ""
        Dim f As New SaveFileDialog
        f.FileName = filename
        If f.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        ' Saves the grid as it is now, grouping rows included, so it should be refreshed first.
        Me.grdAnswers.SaveGrid(f.FileName, FileFormatEnum.Excel, FileFlags.IncludeFixedCells)
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Finished Export." & vbCrLf & "Open the file?" & vbCrLf & f.FileName, MsgBoxStyle.YesNo, "Complete") <> System.Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If
        ' Opens the saved file with the program Windows links to its type.
        System.Diagnostics.Process.Start(f.FileName)
    End Sub


    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Call _Utils.PrintC1Grid(Me.grdAnswers, "", False, 1, 9999, False)
    End Sub

    Private Sub btnEmailResponses_Click(sender As System.Object, e As System.EventArgs) Handles btnEmailResponses.Click
        Dim SendTo As String = Nothing
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Send Email now?", MsgBoxStyle.YesNo, Nothing) <> System.Windows.Forms.DialogResult.Yes Then Exit Sub

        ' The address defaults to the survey's SendTo, then to the local email option, and the
        ' user may change it; a blank entry stops the send.
        SendTo = Me.CurrentSurvey.SendTo
        If SendTo = "" Then
            SendTo = _comodFiles.LocOpts.MyEmailAddress
        End If
        SendTo = Helpers2.SkinModule.PromptInput("Enter Email Address to send the Email to", "Please enter your email address", SendTo)
        If SendTo = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No Email Address entered - cannot send the Email", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Uses the same date range as the grid.
        SurveyReporting.ReportHelpers.Email_Outstanding_Emails(Me.CurrentSurvey, SendTo, False, Me.dtFromDate.Value.Date, Me.dtToDate.Value.Date)
    End Sub

    Private Sub chkGroupBySRDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroupBySRDate.CheckedChanged
        ' Rebuilds the grid, so ticking the box adds the grouping and clearing it removes the
        ' grouping.
        btnRefresh_Click(sender, e)
    End Sub

End Class
End Namespace
