' Edits a survey's question tree through a panel, fpquestion, of question-entry controls, one
' control per question. AddSurveyQuestionClick, NewQuestion and ShowQuestion put controls on the
' panel. Each control's AddSubQuestion and RemoveSubQuestion events go to AddQuestion and
' RemoveQuestion, which keep the parent's SubQuestions list and the Tag link on the answer's list
' item in step with the panel. SaveSurveyQuestions copies each control's inputs back into its
' question and hands the first control's question to _currentSurvey. Question numbers are dotted:
' a top-level question takes the survey's count plus one, and a sub-question appends ".n" to its
' parent's number.
Namespace WelroDex
Partial Public Class frmSurveySettings
    Inherits System.Windows.Forms.Form

    Private Sub SaveSurveyQuestions(sender As Object, e As EventArgs)
        'Confirm there is a survey name
        If cmbSurveyName.SelectedIndex = 0 Then
            MessageBox.Show(Me, "No survey name.")
            Exit Sub
        End If
        If fpquestion.Controls.Count = 0 Then
            MessageBox.Show(Me, "There are no questions to save.")
            Exit Sub
        End If

        'Get the top-level survey question from the form
        Dim FirstQuestion As Surveys.SurveyQuestion = CType(fpquestion.Controls(0), ucSurveyQuestionEntry).ThisQuestion

        Dim ThisQuestion As Surveys.SurveyQuestion
        Dim ThisControl As ucSurveyQuestionEntry
        For q As Integer = 0 To fpquestion.Controls.Count - 1
            ' Controls of any other type are skipped rather than cast.
            If Not TypeOf fpquestion.Controls(q) Is ucSurveyQuestionEntry Then Continue For

            ThisControl = CType(fpquestion.Controls(q), ucSurveyQuestionEntry)

            'Get the question from this control
            ThisQuestion = ThisControl.ThisQuestion

            With ThisControl
                'Build the question from this control on the form
                ThisQuestion.PromptText = .txtQuestionText.Text.Trim
                ' FreeText is the default, so if no radio button is checked the question stays
                ' free text.
                ThisQuestion.QuestionType = Surveys.SurveyQuestion.QuestionTypes.FreeText

                If .rdReadonlyMessage.Checked Then
                    'Message question
                    ThisQuestion.QuestionType = Surveys.SurveyQuestion.QuestionTypes.Message
                    ThisQuestion.SubQuestions.Clear()
                    ThisQuestion.MultipleOptions.Clear()
                    ThisQuestion.MultiLineText = False
                ElseIf .rdFreeText.Checked Then
                    'Free text question
                    ThisQuestion.QuestionType = Surveys.SurveyQuestion.QuestionTypes.FreeText
                    ThisQuestion.SubQuestions.Clear()
                    ThisQuestion.MultipleOptions.Clear()
                    ThisQuestion.MultiLineText = .chkMultiLine.Checked
                ' The multiple-options choice is split by the check box: unchecked gives
                ' SingleChoice, checked gives MultipleChoice; sub-questions are kept for both.
                ElseIf .rdMultipleOptions.Checked AndAlso Not .chkMultipleSelection.Checked Then
                    'Single Choice Type question
                    ThisQuestion.QuestionType = Surveys.SurveyQuestion.QuestionTypes.SingleChoice
                ElseIf .rdMultipleOptions.Checked AndAlso .chkMultipleSelection.Checked Then
                    ThisQuestion.QuestionType = Surveys.SurveyQuestion.QuestionTypes.MultipleChoice
                End If

                ' For any non-zero type except Message, the options are rebuilt from the list
                ' view, including for free text; Message keeps the cleared list.
                If ThisQuestion.QuestionType <> 0 AndAlso ThisQuestion.QuestionType <> Surveys.SurveyQuestion.QuestionTypes.Message Then
                    'Get the options of this question
                    ThisQuestion.MultipleOptions.Clear()
                    ' SelCount is the last index, so an empty list gives -1, the loop never runs
                    ' and the options stay empty.
                    Dim SelCount As Integer = .lvOptions.Items.Count - 1
                    Dim q2 As Integer = 0
                    While q2 <= SelCount
                        ThisQuestion.MultipleOptions.Add(.lvOptions.Items(q2).Text)
                        q2 += 1
                    End While
                End If
            End With
        Next

        _currentSurvey.AddQuestion(FirstQuestion)
        ' The survey is reloaded by name and the entry panel is reset after the save.
        LoadQuestionsForSurvey(_currentSurvey.Name)
        ClearQuestion()
    End Sub

    Public Sub NewQuestion(IsSubQuestion As Boolean)
        Dim ThisQuestion As New Surveys.SurveyQuestion
        ' The number follows the saved questions, e.g. with 3 sorted questions the new one is "4".
        ThisQuestion.Qno = (_currentSurvey.SortedSurveyQuestions.Count + 1).ToString

        Dim y As New ucSurveyQuestionEntry(ThisQuestion)
        ' Removing before adding keeps each handler attached at most once.
        RemoveHandler y.AddSubQuestion, AddressOf AddQuestion
        RemoveHandler y.RemoveSubQuestion, AddressOf RemoveQuestion
        AddHandler y.AddSubQuestion, AddressOf AddQuestion
        AddHandler y.RemoveSubQuestion, AddressOf RemoveQuestion

        fpquestion.Controls.Add(y)
    End Sub

    Public Sub AddQuestion(CallingControl As ucSurveyQuestionEntry, ForParent As Surveys.SurveyQuestion, Item As String)
        'This function adds a sub-question for an answer of the calling question
        Dim c As ucSurveyQuestionEntry = CallingControl

        'add this new subquestion to the parent
        Dim ThisQuestion As New Surveys.SurveyQuestion
        ThisQuestion.IsSubQuestion = True

        ' With one existing sub-question the new one is second, so a parent numbered "2" gives Qno
        ' "2.2".
        Dim NewSortOrder As Integer = ForParent.SubQuestions.Count + 1

        'Get the parent key
        If ForParent.IsSubQuestion Then
            ' Nested keys chain the answers, e.g. parent key "Yes" and Item "Red" give "Yes.Red";
            ' a top-level parent gives just "Red".
            ThisQuestion.ParentKeyForsubquestions = ForParent.ParentKeyForsubquestions & "." & Item
        Else
            ThisQuestion.ParentKeyForsubquestions = Item
        End If

        ThisQuestion.Qno = ForParent.Qno & "." & NewSortOrder.ToString
        ForParent.SubQuestions.Add(ThisQuestion)

        Dim y As New ucSurveyQuestionEntry(ThisQuestion)

        'Link the answer in the parent to this new question
        Dim LastOption As Integer = c.lvOptions.Items.Count - 1
        For ThisSubIndex As Integer = 0 To LastOption
            ' Every option whose text equals Item is tagged, so duplicate texts all point at the
            ' same new control.
            If c.lvOptions.Items(ThisSubIndex).Text = Item Then
                c.lvOptions.Items(ThisSubIndex).Tag = y
            End If
        Next

        y.lblSubQuestionFor.Text = "Sub-Question of " & Item
        y.SubQuestionPromptKey = Item
        RemoveHandler y.AddSubQuestion, AddressOf AddQuestion
        RemoveHandler y.RemoveSubQuestion, AddressOf RemoveQuestion
        AddHandler y.AddSubQuestion, AddressOf AddQuestion
        AddHandler y.RemoveSubQuestion, AddressOf RemoveQuestion

        fpquestion.Controls.Add(y)
    End Sub

    Public Sub RemoveQuestion(CallingControl As ucSurveyQuestionEntry, ForParent As Surveys.SurveyQuestion, Item As String)
        'Find the sub-question for this answer; remove it from the form and from the parent
        For k As Integer = fpquestion.Controls.Count - 1 To 1 Step -1
            ' The control is matched by SubQuestionPromptKey, which AddQuestion set to the plain
            ' answer text.
            If CType(fpquestion.Controls(k), ucSurveyQuestionEntry).SubQuestionPromptKey = Item Then
                fpquestion.Controls.RemoveAt(k)

                ' The scan goes backwards so RemoveAt does not shift entries not yet checked;
                ' every sub-question whose key equals Item is dropped.
                For s As Integer = ForParent.SubQuestions.Count - 1 To 0 Step -1
                    If ForParent.SubQuestions(s).ParentKeyForsubquestions = Item Then
                        ForParent.SubQuestions.RemoveAt(s)
                    End If
                Next
                Exit For
            End If
        Next

        'Unlink the answer in the calling question
        Dim a = CallingControl
        ' The Tag link is cleared on every option with this text, even if no control was found
        ' above.
        For o As Integer = 0 To a.lvOptions.Items.Count - 1
            If a.lvOptions.Items(o).Text = Item Then
                If Not IsNothing(a.lvOptions.Items(o).Tag) Then
                    a.lvOptions.Items(o).Tag = Nothing
                End If
            End If
        Next
    End Sub

    Private Sub AddSurveyQuestionClick(sender As Object, e As EventArgs)
        If IsNothing(_currentSurvey) Then Exit Sub

        'Unhook the event-handlers of the questions on the form
        For q As Integer = 0 To fpquestion.Controls.Count - 1
            If TypeOf fpquestion.Controls(q) Is ucSurveyQuestionEntry Then
                Dim r As ucSurveyQuestionEntry = CType(fpquestion.Controls(q), ucSurveyQuestionEntry)
                RemoveHandler r.AddSubQuestion, AddressOf AddQuestion
                RemoveHandler r.RemoveSubQuestion, AddressOf RemoveQuestion
            End If
        Next

        ' On preview the handlers stay detached, so the shown controls no longer raise
        ' sub-question changes into this form.
        If sender Is btnPreview Then Exit Sub

        Dim NewSortOrder As Integer = _currentSurvey.SortedSurveyQuestions.Count + 1
        Dim SortOrderText As String = NewSortOrder.ToString
        Dim ThisQuestion As New Surveys.SurveyQuestion(SortOrderText)
        ShowQuestion(ThisQuestion)
    End Sub

    Public Sub ShowQuestion(thisQuestion As Surveys.SurveyQuestion)
        ' Only a top-level call clears the panel, so the recursive calls below add to it and the
        ' whole tree stays visible.
        If Not thisQuestion.IsSubQuestion Then ClearQuestion()

        Dim con As New ucSurveyQuestionEntry(thisQuestion)

        'Hook up the event-handlers:
        AddHandler con.AddSubQuestion, AddressOf AddQuestion
        AddHandler con.RemoveSubQuestion, AddressOf RemoveQuestion

        Me.fpquestion.Controls.Add(con)

        If thisQuestion.IsSubQuestion Then
            con.lblSubQuestionFor.Text = "Sub-Question of " & thisQuestion.ParentKeyForsubquestions
        End If

        'This function is recursive, so all sub-questions are shown too
        Dim y As Integer = 0
        Dim z As Integer = thisQuestion.SubQuestions.Count - 1
        ' Controls are added depth first, e.g. 1, 1.1, 1.1.1, 1.2, so each sub-question follows
        ' its parent's subtree.
        While y <= z
            ShowQuestion(thisQuestion.SubQuestions(y))
            y += 1
        End While
    End Sub

End Class
End Namespace
