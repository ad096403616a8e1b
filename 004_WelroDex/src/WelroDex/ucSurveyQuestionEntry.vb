' A user control for editing one survey question, showing either the designer panel pnlQ or the
' alternate nl-prefixed panel nlPnlQ. The constructor stores the question, then TransferControls
' picks the panel and LoadControls runs. ClearControls resets the inputs and relabels the control
' from the stored question's Qno. SetAddRemoveText flips the subquestion button's wording between
' ADD and REMOVE.
Namespace WelroDex
Partial Public Class ucSurveyQuestionEntry
  Inherits UserControl

  ''' <summary>
  ''' An entry for one question of the survey being edited, showing that question.
  ''' </summary>
  Public Sub New(ByVal ThisQuestion As Surveys.SurveyQuestion)
    InitializeComponent()
    ' The question is stored before the setup calls so that later code, such as ClearControls
    ' reading its Qno, has it.
    Me.ThisQuestion = ThisQuestion
    TransferControls()
    LoadControls()
  End Sub

  Public Sub TransferControls()
    ' While a capture is in progress, each shown control is swapped for its nl-prefixed
    ' counterpart and nlPnlQ fills the control; otherwise nlPnlQ is hidden and pnlQ fills it.
    If AppSettings.ControlHelpers.CaptureInProgress Then
      Me.Size = nlPnlQ.Size

      AppSettings.ControlHelpers.ReplaceControl(lblQno, nlLblQno)
      AppSettings.ControlHelpers.ReplaceControl(txtQuestionText, nltxtQuestionText)
      AppSettings.ControlHelpers.ReplaceControl(pnlQtype, nlpnlQtype)
      AppSettings.ControlHelpers.ReplaceControl(rdFreeText, nlRDFreeText)
      AppSettings.ControlHelpers.ReplaceControl(rdMultipleOptions, nlrdMultipleOptions)
      AppSettings.ControlHelpers.ReplaceControl(chkMultipleSelection, nlChkMultipleSelection)
      AppSettings.ControlHelpers.ReplaceControl(pnlmchoice, nlPnlMChoice)
      AppSettings.ControlHelpers.ReplaceControl(txtOption, nltxtOption)
      AppSettings.ControlHelpers.ReplaceControl(btnAddOption, nlbtnAddOption)
      AppSettings.ControlHelpers.ReplaceControl(chkMultiLine, nlchkMultiLine)
      AppSettings.ControlHelpers.ReplaceControl(lblSubQuestionFor, nllblSubQuestionFor)
      AppSettings.ControlHelpers.ReplaceControl(rdReadonlyMessage, nlrdReadOnlyMessage)

      ' lvOptions is not passed to ReplaceControl; it is moved into nlPnlMChoice by hand.
      ' BringToFront keeps it above that panel's other children.
      With lvOptions
        .Parent = nlPnlMChoice
        .Size = New Size(368, 144)
        .Location = New Point(7, 62)
        .BringToFront()
        .Font = nlLblQno.Font
      End With

      AppSettings.ControlHelpers.ReplaceControl(btnSubQuestionForOption, nlbtnSubQuestionForOption)
      AppSettings.ControlHelpers.ReplaceControl(btnRemoveOption, nlbtnRemoveOption)
      AppSettings.ControlHelpers.ReplaceControl(btnDeleteThisQuestion, nlbtnDeletethisquestion)

      pnlQ.Visible = False
      nlPnlQ.Dock = DockStyle.Fill
    Else
      Me.Size = pnlQ.Size
      nlPnlQ.Visible = False
      pnlQ.Dock = DockStyle.Fill
      Me.Size = pnlQ.Size
    End If
  End Sub

  ''' <summary>
  ''' Has the shape of an event handler, so LoadControls can be attached to an event.
  ''' </summary>
  Private Sub HandleLoadControls(ByVal sender As System.Object, ByVal e As System.EventArgs)
    LoadControls()
  End Sub

  Public Sub ClearControls()
    txtQuestionText.Text = ""

    rdFreeText.Checked = False
    rdMultipleOptions.Checked = False
    lvOptions.Items.Clear()
    pnlmchoice.Enabled = False
    chkMultiLine.Checked = False
    SetAddRemoveText("ADD SUBQUESTION")

    lblQno.Text = "Question " & ThisQuestion.Qno

  End Sub

  Sub SetAddRemoveText(ByVal txt As String)
    ' Only the exact text "ADD SUBQUESTION" selects ADD; any other argument switches to REMOVE.
    ' Only the phrase is replaced, so "ADD SUBQUESTION (2)" becomes "REMOVE SUBQUESTION (2)".
    If txt = "ADD SUBQUESTION" Then
      btnSubQuestionForOption.Text = btnSubQuestionForOption.Text.Replace("REMOVE SUBQUESTION", "ADD SUBQUESTION")
      Exit Sub
    End If

    btnSubQuestionForOption.Text = Replace(btnSubQuestionForOption.Text, "ADD SUBQUESTION", "REMOVE SUBQUESTION")

  End Sub

  ''' <summary>
  ''' Shared lookup that passes id to StringTable.GetMessageText and returns that text typed as
  ''' Object.
  ''' </summary>
  Friend Shared Function LookupResource(ByVal id As Integer) As Object
      Return Global.StringTable.StringTable.GetMessageText(id)
  End Function
End Class
End Namespace
