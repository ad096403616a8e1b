' Shows a survey's questions in a scrolling top-down list, one bordered box per question, and
' stores the answers when the survey is submitted. The constructor builds a QuestionEntry tree
' through AddQuestion, which recurses into sub-questions and adds every box to the same flow
' panel. _entries holds only the top level, so AllEntries is used to reach every question.
' OptionChanged shows or hides child boxes as options are ticked. btnSubmit_Click walks the
' visible entries in screen order, checks required answers and writes one SurveyAnswers record.
Namespace WelroDex
''' <summary>
''' Puts a survey to a staff member (at clocking) or previews it from the survey settings. Each
''' question gets the input its type asks for; a sub-question shows only while the answer it hangs
''' under is chosen. Submit stores the answers for the site; in preview nothing is stored.
''' </summary>
Public Class frmSurveyAnswers
    Inherits System.Windows.Forms.Form

    Private ReadOnly _survey As Surveys.Survey
    Private ReadOnly _staffCode As String
    Private ReadOnly _userName As String
    Private ReadOnly _isPreview As Boolean

    Private ReadOnly pnlQuestions As New FlowLayoutPanel()
    Private WithEvents btnSubmit As New Button()
    Private WithEvents btnCancel As New Button()

    ''' <summary>One shown question: its box, and the control that holds the answer.</summary>
    Private Class QuestionEntry
        Public Question As Surveys.SurveyQuestion
        Public Box As Panel
        Public Answer As Control
        Public Options As New List(Of ButtonBase)
        Public Children As New List(Of QuestionEntry)
    End Class

    ''' <summary>
    ''' Top-level entries only; nested ones hang off Children, so any pass over every question goes
    ''' through AllEntries.
    ''' </summary>
    Private ReadOnly _entries As New List(Of QuestionEntry)

    Public Sub New(ByVal Survey As Surveys.Survey, ByVal StaffCode As String, ByVal UserName As String, ByVal IsPreview As Boolean)
        _survey = Survey
        _staffCode = StaffCode
        _userName = UserName
        _isPreview = IsPreview

        SuspendLayout()
        Text = Survey.Name
        ClientSize = New Size(620, 520)
        StartPosition = FormStartPosition.CenterScreen

        pnlQuestions.Dock = DockStyle.Fill
        pnlQuestions.FlowDirection = FlowDirection.TopDown
        pnlQuestions.WrapContents = False
        pnlQuestions.AutoScroll = True
        pnlQuestions.Padding = New Padding(8)

        Dim buttonBar As New Panel()
        buttonBar.Dock = DockStyle.Bottom
        buttonBar.Height = 40
        btnSubmit.Text = If(IsPreview, "Close", "Submit")
        btnSubmit.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnSubmit.Location = New Point(440, 8)
        btnCancel.Text = "Cancel"
        btnCancel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnCancel.Location = New Point(530, 8)
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Visible = Not (IsPreview OrElse Survey.Mandatory)
        buttonBar.Controls.Add(btnSubmit)
        buttonBar.Controls.Add(btnCancel)

        ' Docking works from the last-added control back, so the button bar added after this
        ' claims the bottom 40 px first and the Fill panel takes the rest; adding them in the
        ' other order would let the panel cover the bar.
        Controls.Add(pnlQuestions)
        Controls.Add(buttonBar)
        CancelButton = btnCancel

        For Each q As Surveys.SurveyQuestion In Survey.SortedSurveyQuestions
            _entries.Add(AddQuestion(q, 0))
        Next
        ResumeLayout(False)
    End Sub

    Private Function AddQuestion(ByVal q As Surveys.SurveyQuestion, ByVal indent As Integer) As QuestionEntry
        Dim entry As New QuestionEntry With {.Question = q, .Box = New Panel()}
        ' Nested boxes narrow by their indent and shift right by the same margin, so a first-level
        ' sub-question (indent 20) is 540 wide and a second-level one is 520.
        entry.Box.Width = 560 - indent
        entry.Box.Margin = New Padding(indent, 2, 0, 6)
        entry.Box.AutoSize = True

        Dim prompt As New Label()
        prompt.AutoSize = True
        prompt.MaximumSize = New Size(entry.Box.Width, 0)
        ' The star marks a required question, but a Message takes no answer and never gets one.
        prompt.Text = q.Qno & "  " & q.PromptText & If(q.Required AndAlso q.QuestionType <> Surveys.SurveyQuestion.QuestionTypes.Message, " *", "")
        prompt.Location = New Point(0, 0)
        entry.Box.Controls.Add(prompt)
        ' Answer controls start just under the prompt, whose height depends on how the text wraps
        ' at the box width.
        Dim top As Integer = prompt.PreferredHeight + 4

        Select Case q.QuestionType
            Case Surveys.SurveyQuestion.QuestionTypes.FreeText
                Dim t As New TextBox()
                t.Multiline = q.MultiLineText
                ' A single-line box keeps the TextBox default height; only multi-line boxes are
                ' set to 60.
                t.Height = If(q.MultiLineText, 60, t.Height)
                t.Width = entry.Box.Width - 10
                t.Location = New Point(0, top)
                entry.Answer = t
                entry.Box.Controls.Add(t)
            Case Surveys.SurveyQuestion.QuestionTypes.SingleChoice, Surveys.SurveyQuestion.QuestionTypes.MultipleChoice
                For Each opt As String In q.MultipleOptions
                    Dim b As ButtonBase
                    If q.QuestionType = Surveys.SurveyQuestion.QuestionTypes.SingleChoice Then
                        ' Each question has its own Panel, and WinForms groups radio buttons by
                        ' container, so a choice here does not clear radio buttons of other
                        ' questions.
                        b = New RadioButton()
                    Else
                        b = New CheckBox()
                    End If
                    b.Text = opt
                    b.AutoSize = True
                    b.Location = New Point(10, top)
                    ' Each option sits 22 px below the previous one, so a three-option question
                    ' ends 66 px under the prompt.
                    top += 22
                    entry.Options.Add(b)
                    entry.Box.Controls.Add(b)
                    If TypeOf b Is RadioButton Then
                        AddHandler DirectCast(b, RadioButton).CheckedChanged, AddressOf OptionChanged
                    Else
                        AddHandler DirectCast(b, CheckBox).CheckedChanged, AddressOf OptionChanged
                    End If
                Next
        End Select

        pnlQuestions.Controls.Add(entry.Box)

        ' Sub-questions follow their parent and stay hidden until their answer is chosen.
        For Each opt As String In q.MultipleOptions
            For Each subQ As Surveys.SurveyQuestion In q.SubQuestionsForKey(SubKey(q, opt))
                Dim child As QuestionEntry = AddQuestion(subQ, indent + 20)
                child.Box.Visible = False
                ' The option text stored here is what OptionChanged compares with the ticked
                ' options.
                child.Box.Tag = opt
                entry.Children.Add(child)
            Next
        Next
        Return entry
    End Function

    ''' <summary>
    ''' Sub-questions are keyed by the answer they hang under, chained through the levels: "Yes"
    ''' under a top question, "Yes.Often" one level down.
    ''' </summary>
    Private Shared Function SubKey(ByVal q As Surveys.SurveyQuestion, ByVal opt As String) As String
        Return If(q.IsSubQuestion, q.ParentKeyForsubquestions & "." & opt, opt)
    End Function

    Private Sub OptionChanged(ByVal sender As Object, ByVal e As EventArgs)
        For Each entry As QuestionEntry In AllEntries(_entries)
            ' Only the entry that owns the clicked button has its children re-evaluated; a radio
            ' button that gets unticked raises its own event and takes the same path.
            If entry.Options.Contains(DirectCast(sender, ButtonBase)) Then
                Dim chosen As List(Of String) = ChosenOptions(entry)
                For Each child As QuestionEntry In entry.Children
                    ' A child is shown when the option it hangs under is ticked and hidden again
                    ' when that option is cleared.
                    child.Box.Visible = chosen.Contains(CStr(child.Box.Tag))
                Next
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Depth-first, each parent before its children, which matches screen order: A with children A1
    ''' and A2, then B, gives A, A1, A2, B.
    ''' </summary>
    Private Shared Function AllEntries(ByVal list As List(Of QuestionEntry)) As List(Of QuestionEntry)
        Dim result As New List(Of QuestionEntry)
        For Each e As QuestionEntry In list
            result.Add(e)
            result.AddRange(AllEntries(e.Children))
        Next
        Return result
    End Function

    Private Shared Function ChosenOptions(ByVal entry As QuestionEntry) As List(Of String)
        Dim chosen As New List(Of String)
        For Each b As ButtonBase In entry.Options
            ' ButtonBase has no Checked property, so it is read late-bound; both RadioButton and
            ' CheckBox supply one.
            If CBool(CallByName(b, "Checked", CallType.Get)) Then chosen.Add(b.Text)
        Next
        Return chosen
    End Function

    Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSubmit.Click
        ' A preview stores nothing, and the button is labelled Close.
        If _isPreview Then
            DialogResult = DialogResult.OK
            Return
        End If

        ' The site code falls back to the user name when the survey has none; anonymous surveys
        ' pass an empty staff code in both positions.
        Dim answers As New SurveyAnswers(_survey, If(_survey.SiteCode, _userName), If(_survey.Anonymous, "", _staffCode), If(_survey.Anonymous, "", _staffCode))
        For Each entry As QuestionEntry In AllEntries(_entries)
            ' Hidden sub-questions and Message items are neither validated nor stored.
            If Not entry.Box.Visible OrElse entry.Question.QuestionType = Surveys.SurveyQuestion.QuestionTypes.Message Then Continue For
            Dim response As List(Of String)
            If entry.Answer IsNot Nothing Then
                response = New List(Of String)
                ' An answer of only spaces counts as no answer.
                If entry.Answer.Text.Trim <> "" Then response.Add(entry.Answer.Text.Trim)
            Else
                response = ChosenOptions(entry)
            End If
            If entry.Question.Required AndAlso response.Count = 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please answer question " & entry.Question.Qno & ".", MsgBoxStyle.OkOnly, Nothing)
                ' The first unanswered required question stops the submit before anything is
                ' written, and the form stays open.
                Return
            End If
            answers.AddAnswer(entry.Question.Qno, entry.Question.PromptText, response)
        Next

        answers.IsAnonymous = _survey.Anonymous
        answers.ResponseDate = Now
        answers.WhenAnswered = Now
        ' A new GUID per submission ties this set of answers together.
        answers.ResponseGroupID = Guid.NewGuid.ToString
        answers.ResponseStatus = "Complete"
        answers.WriteAnswers("Complete")
        DialogResult = DialogResult.OK
    End Sub

    Private Sub OnLoad(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace
