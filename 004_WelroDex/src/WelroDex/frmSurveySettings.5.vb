' Handles the survey settings form's buttons, question-row selection and the when-to-show
' dropdown. Each handler works on the shared _currentSurvey and the mSurveys list. Saving and
' copying both add a survey to mSurveys, call WriteSurveys and then LoadSurveys, in that order, so
' the stored list and the form agree. Preview can save pending question edits before it opens the
' answers dialog.
Imports _comodFiles.Access
Imports C1.C1Report
Imports C1.C1Pdf
Imports WelroDex.Cloud.Session
Imports WelroDex.Cloud.Resources.eSurveyTexts
Imports _comodFiles
Imports WelroDex.Cloud.Resources
Imports WelroDex.Cloud.Resources.ClientSettings

Namespace WelroDex
Partial Public Class frmSurveySettings
    Inherits Form

#Region "Buttons"

    ''' <summary>
    ''' Runs its checks in order, and each one that fails shows a message and stops before anything
    ''' is changed: an empty name, then a bad or empty recipient when sending email is on, then no
    ''' questions, then a start date after the end date.
    ''' </summary>
    Private Sub OnSaveSurveyClick(ByVal sender As Object, ByVal e As EventArgs)
        If CType(GetSurveyNameTextBox(Me), TextBox).Text = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(611562), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If CType(GetSendEmailCheckBox(Me), uctGroupCheck)(False) Then
            If txtSendTo.Text = "" OrElse Not Utils.ValidEmail(txtSendTo.Text, True) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(213032), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If

        ' A survey with no Id gets one from the current time before the question-count check, so
        ' it keeps that Id even if a later check stops the save.
        If _currentSurvey.Id Is Nothing OrElse _currentSurvey.Id = "" Then
            _currentSurvey.Id = Now.ToString(StringTable.StringTable.GetMessageText(611634))
        End If

        If _currentSurvey.SurveyQuestions.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(611666), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Only the date parts are compared, so equal dates on both pickers pass, while a from-date
        ' of the 5th and a to-date of the 4th is rejected.
        If dtFromDate.Value.Date > dtToDate.Value.Date Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(611762), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        SetSurveyName(_currentSurvey, CType(GetSurveyNameTextBox(Me), TextBox).Text)
        ' The department list is replaced with a new empty list on every save.
        _currentSurvey.ShowToDepartments = New List(Of String)
        _currentSurvey.StartDate = dtFromDate.Value.Date
        SetSurveyEndDate(_currentSurvey, dtToDate.Value.Date)
        _currentSurvey.SendEmail = CType(GetSendEmailCheckBox(Me), uctGroupCheck)(False)
        _currentSurvey.SendTo = txtSendTo.Text
        _currentSurvey.SendAfter = dtSendafter.Value
        _currentSurvey.SiteCode = modSession.Username
        _currentSurvey.WhoChanged = Access.UserName
        _currentSurvey.ShowAllQuestions = CType(GetShowAllQuestionsCheckBox(Me), CheckBox).Checked
        SetWhenToShow(_currentSurvey, CType(cmbWhenToShowSurvey.SelectedIndex, Surveys.Survey.eWhentoShow))
        _currentSurvey.ShowPromptForFirstOrLast = chkShowPromptForFirstOrLast.Checked
        SetSurveyMandatory(_currentSurvey, chkForceCompletion.Checked)

        ' Questions are resequenced before the survey is added and written.
        _currentSurvey.ResequenceQuestions(Nothing)
        mSurveys.Add(_currentSurvey)
        WriteSurveys()
        LoadSurveys()

    End Sub

    Private Sub OnNoOpClick(ByVal sender As Object, ByVal e As EventArgs)


    End Sub
    Private Sub OnCopySurveyClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim surveyId As String
        Dim newSurvey As Surveys.Survey

        ' A null selection leaves the name box as it is, while "-2" clears it and then exits.
        surveyId = CStr(cmbSurveyName.SelectedValue)
        If surveyId Is Nothing Then Exit Sub

        CType(GetSurveyNameTextBox(Me), TextBox).Text = ""
        If surveyId = "-2" Then Exit Sub

        ' The copy gets a fresh time-based Id and the original name plus a suffix text, then is
        ' added, written and reloaded. The combo is set to the new Id after LoadSurveys.
        newSurvey = _comodMain.Clone(Of Surveys.Survey)(_currentSurvey)
        newSurvey.Id = Now.ToString(StringTable.StringTable.GetMessageText(611634))
        SetSurveyName(newSurvey, GetSurveyName(_currentSurvey) & StringTable.StringTable.GetMessageText(611928))
        mSurveys.Add(newSurvey)
        WriteSurveys()
        LoadSurveys()
        cmbSurveyName.SelectedValue = newSurvey.Id
    End Sub
    Private Sub OnClearQuestionsClick(ByVal a As Object, ByVal b As EventArgs)
        ClearQuestion()
    End Sub
    Private Sub OnAddUpdateQuestionClick(ByVal a As Object, ByVal b As EventArgs)
        Dim uscuestion As ucSurveyQuestionEntry
        Dim question As Surveys.SurveyQuestion
        'Needs to check if it's updating or adding
        If fpquestion.Controls.Count <= 0 Then
            Exit Sub
        End If
        ' Only the first control in fpquestion is read, cast to the question entry control.
        uscuestion = CType(fpquestion.Controls(0), ucSurveyQuestionEntry)
        question = uscuestion.ThisQuestion
        ' An empty prompt just clears the entry. Otherwise the entry is cleared, the question is
        ' removed from the survey, and the question list is reloaded for its Id.
        If question.PromptText = vbNullString Then
            ClearQuestion()
            Exit Sub
        End If
        ClearQuestion()
        _currentSurvey.RemoveQuestion(question)
        LoadQuestionsForSurvey(_currentSurvey.Id)

    End Sub

    Private Sub OnCloseClick(ByVal a As Object, ByVal b As EventArgs)
        Me.Close()

    End Sub

    Private Sub OnPrintClick(ByVal a As Object, ByVal b As EventArgs)
        Dim f As frmSurveyPrint

        ' frmNewLookSurveyPrint is assigned to a frmSurveyPrint variable, so one ShowDialog and
        ' Dispose path serves both forms.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            f = New frmNewLookSurveyPrint
        Else
            f = New frmSurveyPrint
        End If

        f.ShowDialog(Me)
        f.Dispose()

    End Sub

    Private Sub OnPreviewClick(ByVal a As Object, ByVal b As EventArgs)
        Dim Frm As frmSurveyAnswers

        If _currentSurvey Is Nothing Then Exit Sub

        ' The user is offered a save only when the question spread has child controls.
        If CType(GetQuestionsSpread(Me), Control).Controls.Count > 0 Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(611830), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                SaveSurveyQuestions(a, Nothing)
            End If
        End If

        ' The answer layout is set on the survey itself before the preview opens, so the value
        ' stays on _currentSurvey afterwards.
        _currentSurvey.SurveyAnswerLayout = Global.WelroDex.Surveys.Survey.eSurveyAnswerLayout.ShowAllQuestions_HideSubUntilNeeded

        Frm = New frmSurveyAnswers(_currentSurvey, StringTable.StringTable.GetMessageText(163660), StringTable.StringTable.GetMessageText(163660), True)
        Frm.ShowDialog()

    End Sub

#End Region

#Region "General Crap"

    Private Sub OnFormActivated(ByVal a As Object, ByVal b As EventArgs)
        If Me.DesignMode Then Exit Sub

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

#End Region

#Region "Questions"

    Private Sub OnSelectQuestionRow(ByVal sender As Object, ByVal e As EventArgs)
        Dim question As String

        If _currentSurvey Is Nothing Then Exit Sub

        ' Rows at index 0 or below are ignored.
        If grdQuestions.Row <= 0 Then Exit Sub

        question = CStr(grdQuestions(grdQuestions.Row, 0))

        SuspendControlLayout(Me)

        ' Questions are matched by prompt text, and ShowQuestion is called for each match, so
        ' duplicate prompts each reach it in list order. Layout is suspended around the loop.
        With _currentSurvey
            For x As Integer = 0 To .SurveyQuestions.Count - 1
                If .SurveyQuestions(x).PromptText = question Then
                    ShowQuestion(.SurveyQuestions(x))
                End If
            Next
        End With

        ResumeControlLayout(Me)

    End Sub

#End Region

#Region "Survey Settings"

    Private Sub UpdateButtonLabels(ByVal sender As Object, ByVal e As EventArgs)

        ' Visible is set back to True first, so a hidden checkbox shows again when the selection
        ' moves back to an index that uses it.
        chkShowPromptForFirstOrLast.Visible = True

        ' Indices 0 and 3 share one label and 1 and 4 share another. Any other index, including -1
        ' when nothing is selected, hides the checkbox.
        Select Case cmbWhenToShowSurvey.SelectedIndex
            Case 0, 3
                chkShowPromptForFirstOrLast.Text = StringTable.StringTable.GetMessageText(611946)

            Case 1, 4
                chkShowPromptForFirstOrLast.Text = StringTable.StringTable.GetMessageText(612032)

            Case Else
                chkShowPromptForFirstOrLast.Visible = False

        End Select

    End Sub

#End Region

End Class
End Namespace
