' Drives the survey settings form: LoadDropDown binds the survey combo to two fixed rows (ids -2
' and -1) followed by every survey in lSurveys, and prepares the question grid. A selection either
' starts NewSurvey, clears the form, or copies a stored survey's dates, options and sorted
' questions onto the controls and makes it _currentSurvey. New surveys get Action "N" and
' deletions "D" before the list is written and re-read. Initialing keeps the selection handler
' idle while the combo is rebound.
Namespace WelroDex
Partial Public Class frmSurveySettings
    Inherits System.Windows.Forms.Form

    Dim lSurveys As Surveys
    ''' <summary>
    ''' True only inside LoadDropDown, so rebinding or setting SelectedValue skips
    ''' OnSurveySelectionChanged.
    ''' </summary>
    Dim Initialing As Boolean

    'Fill Combos -if there is a SelectValue, show that in the combo 
    Sub LoadDropDown(Optional ByVal SelectValue As String = "")
        Dim surveyTable As New DataTable
        Dim r As DataRow
        Dim cs As C1.Win.C1FlexGrid.CellStyle
        Initialing = True
        With grdQuestions
            ' A single fixed header row drops question rows left from an earlier survey.
            .Rows.Count = 1
            .Rows.Fixed = 1
            .Cols.Fixed = 0
            .Cols.Count = 2
            .Cols.Frozen = 1
            .Cols(0).Name = "TF"
            .Cols(1).Name = "Question"
            .Cols(0).Caption = "TF"
            .Cols(1).Caption = "Question"
            ' This wrapping, left-top style is later given to the Question column so AutoSizeRows
            ' can grow rows for long prompts.
            cs = .Styles.Add("style1", StringResources2.StringTable.GetMessageText(72544))
            cs.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
            cs.WordWrap = True
        End With
        surveyTable.Columns.Add("id")
        surveyTable.Columns.Add("name")
        ' The placeholder rows always sit above the stored surveys.
        r = surveyTable.NewRow
        r("id") = -2
        r("name") = "New Case Study"
        surveyTable.Rows.Add(r)
        r = surveyTable.NewRow
        r("id") = -1
        r("name") = StringResources2.StringTable.GetMessageText(344962)
        surveyTable.Rows.Add(r)
        For i As Integer = 0 To lSurveys.SurveyList.Count - 1
            Dim surveyID As String = lSurveys.SurveyList.Keys(i)
            Dim surveyName As String = lSurveys.SurveyList(surveyID).Name
            r = surveyTable.NewRow
            r.Item("id") = surveyID
            r.Item("name") = surveyName
            surveyTable.Rows.Add(r)
        Next

        cmbSurveyName.DisplayMember = "name"
        cmbSurveyName.ValueMember = "id"
        ' DataSource is set after DisplayMember and ValueMember so binding uses those columns.
        cmbSurveyName.DataSource = surveyTable
        ' A just-created survey's id selects it here and the name box mirrors it, with no reload
        ' because Initialing is still True.
        If SelectValue <> "" Then
            cmbSurveyName.SelectedValue = SelectValue
            txtSurveyName.Text = cmbSurveyName.Text
        End If
        Initialing = False
    End Sub

    Sub NewSurvey()
        Dim surveyName As String, createdBy As String
        surveyName = StringResources2.StringTable.GetMessageText(609166)
        surveyName = Helpers2.SkinModule.PromptInput(StringResources2.StringTable.GetMessageText(611186), StringResources2.StringTable.GetMessageText(606734), surveyName)
        ' An empty reply cancels before any survey is created.
        If surveyName = "" Then Exit Sub
        createdBy = _comodFiles.Access.UserName
        ' Stored under its own ID, so the following LoadDropDown can select it.
        Dim s As Surveys.Survey = New Surveys.Survey(Cloud.Session.modSession.Username, surveyName, createdBy, dtFromDate.Value.Date, dtToDate.Value.Date)
        s.Action = "N"
        txtSurveyName.Text = s.Name
        lSurveys.SurveyList(s.ID) = s
        LoadDropDown(s.ID)
        _currentSurvey = s
        ' Default send time is today at 17:00, built as text from the short date format.
        dtSendafter.Value = (Format(Now(), "d") & " 17:00")
    End Sub
    Private Sub NewSurvey(sender As Object, e As EventArgs)
        NewSurvey()
    End Sub
    Private Sub OnSurveyListChanged(sender As Object, e As EventArgs) Handles btnDeleteSurvey.Click
        Dim UUID
        UUID = (cmbSurveyName.SelectedValue())
        ' Placeholder ids are not in the dictionary, so nothing is written for them.
        If lSurveys.SurveyList.ContainsKey(UUID) Then
            lSurveys.SurveyList(CStr(UUID)).Action = "D"
            WriteSurveys()
        End If
        ' Re-reading and rebinding run even when nothing was deleted.
        ReadSurveys()
        LoadDropDown()

    End Sub
    Private Sub OnSurveySelectionChanged(sender As Object, e As EventArgs)

        Dim id As String

        If Initialing Then Exit Sub
        id = cmbSurveyName.SelectedValue
        If id Is Nothing Then Exit Sub

        ' Cleared first so every branch below starts from an empty name and grid.
        txtSurveyName.Text = ""
        grdQuestions.Rows.Count = 1

        If id = StringResources2.StringTable.GetMessageText(114552) Then
            NewSurvey()
            Exit Sub
        End If

        cmbWhenToShowSurvey.SelectedIndex = 0
        ' The -2 placeholder keeps the cleared form.
        If id = "-2" Then Exit Sub

        If lSurveys.SurveyList.ContainsKey(id) Then
            LoadQuestionsForSurvey(id)
            lSurveys.SurveyList(id).Action = ""
            _currentSurvey = lSurveys.SurveyList(id)
            txtSurveyName.Text = _currentSurvey.Name
            chkSendEmail.Checked = _currentSurvey.SendEmail
            txtSendTo.Text = _currentSurvey.SendTo
            dtSendafter.Value = _currentSurvey.SendAfter
            chkShowAllQuestions.Checked = _currentSurvey.ShowAllQuestions
            ' WhenToShow is used as an item index, so its values must follow the combo's item
            ' order.
            cmbWhenToShowSurvey.SelectedIndex = CInt(lSurveys.SurveyList(id).WhenToShow)
            chkShowPromptForFirstOrLast.Checked = _currentSurvey.ShowPromptForFirstOrLast
            chkForceCompletion.Checked = _currentSurvey.Mandatory
        Else
            ' Other unknown ids, such as -1, reset to dates from today through one year ahead.
            _currentSurvey = Nothing
            txtSurveyName.Text = ""
            dtFromDate.Value = Now.Date
            dtToDate.Value = Now.Date.AddYears(1)
            chkShowAllQuestions.Checked = False
            chkShowPromptForFirstOrLast.Checked = False
            chkForceCompletion.Checked = False
        End If
    End Sub
    Sub LoadQuestionsForSurvey(SID As String)
        Dim s As Surveys.Survey, i As Integer, q As Surveys.SurveyQuestion
        Dim questionlist As List(Of Surveys.SurveyQuestion)
        s = lSurveys.SurveyList.Item(SID)

        dtFromDate.Value = s.StartDate
        dtToDate.Value = s.EndDate
        questionlist = s.SortedSurveyQuestions
        txtSurveyName.Text = s.Name

        grdQuestions.Rows.Count = 1
        For i = 0 To questionlist.Count - 1

            Dim qq As String

            q = questionlist.Item(i)


            qq = q.Qno & "->" & q.PromptText

            grdQuestions.AddItem(qq)
        Next

        grdQuestions.AutoSizeCols()
        grdQuestions.Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
        grdQuestions.Cols(1).Style = grdQuestions.Styles("style1")
        ' Question width is the form width minus the TF column and 10 pixels, e.g. 800 - 10 - 60 =
        ' 730.
        grdQuestions.Cols(1).Width = Me.Width - 10 - grdQuestions.Cols(0).Width
        grdQuestions.AutoSizeRows()
        RaiseEvent GridLoaded(grdQuestions)
    End Sub

    Sub ClearQuestion()

        ' The removed question controls are disposed, not just detached.
        Dim oldControls(fpquestion.Controls.Count - 1) As System.Windows.Forms.Control
        ' Copying first keeps references so the controls can still be disposed after Clear.
        fpquestion.Controls.CopyTo(oldControls, 0)
        fpquestion.Controls.Clear()
        For Each oldControl As System.Windows.Forms.Control In oldControls
            oldControl.Dispose()
        Next

    End Sub
End Class
End Namespace
