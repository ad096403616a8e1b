' Edits one survey question inside a user control. LoadControls copies the question's prompt, type
' and options into the radio buttons, check boxes and options list, then calls SetVisible to show
' or hide the choice panel and resize the control. Event handlers keep the options list and layout
' in step as the user edits, and pass sub-question requests out through the AddSubQuestion and
' RemoveSubQuestion events with the selected option's text. ThisQuestion must be set before
' LoadControls runs, because every branch reads it.
Namespace WelroDex
Partial Public Class ucSurveyQuestionEntry
    Inherits System.Windows.Forms.UserControl

    Public Sub LoadControls()
        txtQuestionText.Text = ThisQuestion.PromptText
        chkMultiLine.Visible = True
        chkMultipleSelection.Visible = True
        ' A Message question only sets the radio buttons here; the enabled state of the check
        ' boxes is left to SetVisible.
        If ThisQuestion.QuestionType = Surveys.SurveyQuestion.QuestionTypes.Message Then
            rdReadonlyMessage.Checked = True
            rdMultipleOptions.Checked = False
            rdFreeText.Checked = False
        ElseIf ThisQuestion.QuestionType = Surveys.SurveyQuestion.QuestionTypes.FreeText Then
            rdFreeText.Checked = True
            chkMultiLine.Enabled = True
            chkMultiLine.Checked = ThisQuestion.MultiLineText
            rdMultipleOptions.Checked = False
            chkMultipleSelection.Checked = False
            chkMultipleSelection.Enabled = False
        ElseIf ThisQuestion.QuestionType = Surveys.SurveyQuestion.QuestionTypes.SingleChoice OrElse ThisQuestion.QuestionType = Surveys.SurveyQuestion.QuestionTypes.MultipleChoice Then
            ' Duplicate options are dropped, keeping the first occurrence in order, so options A,
            ' B, A become A, B. The question's own list is replaced as well, so the data and the
            ' list view agree.
            lvOptions.Items.Clear()
            Dim newoptions = New List(Of String)
            For l = 0 To ThisQuestion.MultipleOptions.Count - 1
                If Not newoptions.Contains(ThisQuestion.MultipleOptions(l)) Then newoptions.Add(ThisQuestion.MultipleOptions(l))
            Next
            ThisQuestion.MultipleOptions = newoptions
            For l = 0 To ThisQuestion.MultipleOptions.Count - 1
                lvOptions.Items.Add(ThisQuestion.MultipleOptions(l))
            Next
            chkMultiLine.Enabled = False
            rdFreeText.Checked = False
            rdMultipleOptions.Checked = True
            ' SetVisible, called below, sets Enabled again from the radio buttons, so a
            ' SingleChoice question ends with this box unchecked but enabled.
            chkMultipleSelection.Enabled = ThisQuestion.QuestionType = Surveys.SurveyQuestion.QuestionTypes.MultipleChoice
            chkMultipleSelection.Checked = ThisQuestion.QuestionType = Surveys.SurveyQuestion.QuestionTypes.MultipleChoice
        End If

        lblQno.Text = CStr(LookupResource(614224)) & ThisQuestion.Qno

        ' This must come after the radio buttons are set, because SetVisible reads their checked
        ' states.
        SetVisible()

        SetAddRemoveText(CStr(LookupResource(29900)))

        lblSubQuestionFor.Visible = ThisQuestion.IsSubQuestion
    End Sub

    Public Sub SetVisible()
        pnlmchoice.Visible = Not rdFreeText.Checked AndAlso Not rdReadonlyMessage.Checked
        chkMultipleSelection.Enabled = Not rdFreeText.Checked AndAlso Not rdReadonlyMessage.Checked
        chkMultiLine.Enabled = rdFreeText.Checked
        chkMultiLine.Visible = True
        chkMultipleSelection.Visible = True

        ' With the choice panel shown, the control extends a fixed amount below the panel's top.
        ' Otherwise it stops near the panel's top, leaving room for the delete button.
        If pnlmchoice.Visible Then
            If AppSettings.ControlHelpers.CaptureInProgress Then
                Me.Height = 218 + nlPnlMChoice.Top + 1
            Else
                ' With the panel at Top 60, the height is 173 + 60 + 1 = 234.
                Me.Height = 173 + pnlmchoice.Top + 1
            End If
        Else
            Me.Height = btnDeleteThisQuestion.Height + pnlmchoice.Top - 1
        End If
    End Sub

    Private Sub RaiseAddSubQuestion(sender As Object, e As EventArgs)
        If lvOptions.SelectedItems.Count <= 0 Then Exit Sub
        Dim SubQuestionForOption As String = lvOptions.SelectedItems.Item(0).Text
        ' The button's caption chooses between adding and removing. Its upper-cased text is
        ' compared by prefix with a looked-up resource string.
        If btnSubQuestionForOption.Text.ToUpper().StartsWith(CStr(LookupResource(613586))) Then
            RaiseEvent AddSubQuestion(Me, ThisQuestion, SubQuestionForOption)
        Else
            RaiseEvent RemoveSubQuestion(Me, ThisQuestion, SubQuestionForOption)
        End If
    End Sub

    Private Sub HandleNoOp(sender As Object, e As EventArgs)
    End Sub

    Private Sub RemoveSelectedOption(sender As Object, e As EventArgs)
        ' With no selected option, nothing is removed.
        If lvOptions.SelectedItems.Count <= 0 Then Exit Sub
        Dim SubQuestionForOption As String = lvOptions.SelectedItems.Item(0).Text

        ' Every item with the selected text is dropped, duplicates included. Items are queued in
        ' reverse and re-added in reverse, so order is kept: removing B from A, B, C queues C, A
        ' and restores A, C.
        Dim queue As New List(Of ListViewItem)
        For q = lvOptions.Items.Count - 1 To 0 Step -1
            If lvOptions.Items(q).Text <> SubQuestionForOption Then
                queue.Add(lvOptions.Items(q))
            End If
        Next
        lvOptions.Items.Clear()
        For q = queue.Count - 1 To 0 Step -1
            lvOptions.Items.Add(queue(q))
        Next

        ' Raising this lets any sub-question tied to the removed option be removed too.
        RaiseEvent RemoveSubQuestion(Me, ThisQuestion, SubQuestionForOption)
    End Sub

    ''' <summary>
    ''' Both refresh handlers re-run SetVisible, so the layout follows changes to the radio buttons.
    ''' </summary>
    Private Sub HandleVisibilityRefreshA(sender As Object, e As EventArgs)
        SetVisible()
    End Sub

    Private Sub HandleVisibilityRefreshB(sender As Object, e As EventArgs)
        SetVisible()
    End Sub

    ''' <summary>
    ''' The trimmed text is added without a check for empty or repeated values; repeats collapse the
    ''' next time LoadControls runs.
    ''' </summary>
    Private Sub AddOptionFromText(sender As Object, e As EventArgs)
        lvOptions.Items.Add(txtOption.Text.Trim)
        txtOption.Text = ""
        txtOption.Focus()

    End Sub

    Private Sub ResolveParentQuestion(sender As Object, e As EventArgs)
        If lvOptions.SelectedItems.Count > 0 Then
            Dim parentControl As Control = Me.Parent
            If parentControl IsNot Nothing Then
                ' Sibling controls are scanned for a question whose ParentKeyForsubquestions
                ' equals the selected option's text, and the scan stops at the first match.
                For Each ctl As Object In parentControl.Controls
                    If TypeOf ctl Is ucSurveyQuestionEntry Then
                        If CType(ctl, ucSurveyQuestionEntry).ThisQuestion.ParentKeyForsubquestions = lvOptions.SelectedItems(0).Text Then
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub RaiseRemoveSubQuestion(sender As Object, e As EventArgs)
        RaiseEvent RemoveSubQuestion(Me, ThisQuestion, SubQuestionPromptKey)
    End Sub
End Class
End Namespace
