' Builds a WinForms user control that shows one survey question and collects its answer. The
' constructor stores the question and survey, then ShowQuestion lays out the heading
' (SetupQuestionPrompt) and the answer area (SetupPromptFields). SetupPromptFields creates a text
' box, radio buttons, check boxes or a message label according to the question type, then sizes
' the control between MinHeight and MaxHeight. The answer controls are wired to
' CheckQuestionInput, which refreshes the status picture through InputIsValid and raises Responded
' so the host can react. CurrentResponse turns the control state into a string; while
' ControlHelpers.CaptureInProgress is set, white colours and the New* control variants are used.
Imports WelroDex.Surveys
Imports AppSettings

Namespace WelroDex
Public Class ucSurveyAnswerPanel

    ''' <summary>
    ''' Position shown in the progress header ("Question 3 of 10"), separate from thisQuestion.Qno,
    ''' which prefixes the question text.
    ''' </summary>
    Public Qno As Integer = 0
    Public TotalQuestions As Integer = 0
    Public thisQuestion As SurveyQuestion
    ''' <summary>
    ''' MaxWidth becomes the control's width in the constructor.
    ''' </summary>
    Public MaxWidth As Integer = 500
    Public MinWidth As Integer = 300
    Public MinHeight As Integer = 100
    ''' <summary>
    ''' MinHeight and MaxHeight clamp Me.Height at the end of SetupPromptFields.
    ''' </summary>
    Public MaxHeight As Integer = 600
    ''' <summary>
    ''' Running height of the answer area and header, reset at the start of each SetupPromptFields
    ''' call.
    ''' </summary>
    Private TotalControlHeight As Integer = 0
    Public ModalView As Boolean = False
    ''' <summary>
    ''' These colours are switched to white in the constructor while a capture is in progress.
    ''' </summary>
    Dim FrontColor As Color = Color.FromKnownColor(KnownColor.Control)
    Dim PanelBackColor As Color = Color.FromKnownColor(KnownColor.ControlLight)
    Dim BorderColor As Color = Color.FromKnownColor(KnownColor.ControlDark)
    Private surveyUtils As Utils = New Utils()

    Enum eQuestionstate
        Active
        Inactive
    End Enum

    Private _state As eQuestionstate = eQuestionstate.Inactive
    Private currentSurvey As Survey
    Private Disposing As Boolean = True

    Public Event NextQuestionClicked(ByVal Sender As ucSurveyAnswerPanel)
    Public Event PrevQuestionClicked(ByVal Sender As ucSurveyAnswerPanel)
    ''' <summary>
    ''' p1 is the answer control whose Leave, TextChanged or CheckedChanged event triggered the
    ''' response.
    ''' </summary>
    Public Event Responded(ByVal Sender As ucSurveyAnswerPanel, ByVal p1 As System.Windows.Forms.Control)

    Property QuestionState() As eQuestionstate
        Get
            Return _state
        End Get
        Set(ByVal value As eQuestionstate)
            _state = value
        End Set
    End Property

    Function MandatorySurvey() As Boolean
        ' currentSurvey is only assigned in the constructor.
        Return currentSurvey.Mandatory
    End Function

    Sub New(ByVal ThisSurvey As Survey, ByVal TheQuestion As SurveyQuestion, ByVal Qno As Integer, ByVal TotalQuestions As Integer, ByVal Showbuttons As Boolean)
        InitializeComponent()
        Me.Qno = Qno
        Me.TotalQuestions = TotalQuestions
        thisQuestion = TheQuestion
        currentSurvey = ThisSurvey
        ' ShowQuestion reads Qno, TotalQuestions and thisQuestion, so they must be assigned before
        ' this call.
        ShowQuestion()
        Me.Width = MaxWidth

        If ControlHelpers.CaptureInProgress Then
            FrontColor = Color.White
            PanelBackColor = Color.White
            BorderColor = Color.FromKnownColor(KnownColor.ControlDark)
            Me.BackColor = Color.White
        End If

        ' Disposing is cleared just before the test, so the button panel is always hidden and
        ' collapsed to zero height.
        Disposing = False
        pnlButtons.Visible = False
        If Not Disposing Then
            pnlButtons.Height = 0
        End If
    End Sub

    Function StateColor() As Color
        Return Nothing
    End Function

    ''' <summary>
    ''' Recurses depth first, so every descendant is whitened before its parent; the nonzero
    ''' Controls.Count is read as True.
    ''' </summary>
    Public Sub NewLookBackColor(ByVal FromCtl As Control)
        If FromCtl.Controls.Count Then
            For Each ctl As Control In FromCtl.Controls
                NewLookBackColor(ctl)
            Next
        End If
        FromCtl.BackColor = System.Drawing.Color.White
    End Sub

    Public Sub ShowQuestion()
        SetupQuestionPrompt()
        SetupPromptFields()
    End Sub

    ''' <summary>
    ''' The Case Else loop uses late binding on Checked, so every control in pnlMultiChoice must
    ''' expose a Checked property; radio buttons and check boxes do.
    ''' </summary>
    Public Sub ClearResponses()
        ' For each question type restore the control back to a null state

        Select Case thisQuestion.QuestionType
            Case SurveyQuestion.QuestionTypes.FreeText
                txtAnswerBox.Text = ""
            Case SurveyQuestion.QuestionTypes.Message
            Case Else
                For Each ctl As Object In pnlMultiChoice.Controls
                    ctl.Checked = False
                Next
        End Select
        pbQStatus.Image = Nothing
    End Sub

    Public Sub SetupQuestionPrompt()
        Dim ProgressLabel As NewLabel
        Dim QnoLabel As NewLabel
        Dim TextSize As SizeF
        Dim LineCount As Integer
        Dim PromptHeight As Integer

        ' During capture the header labels are hidden and NewLabel replacements are put in their
        ' place with the same anchor, dock, location and parent.
        If ControlHelpers.CaptureInProgress Then
            ProgressLabel = New NewLabel
            QnoLabel = New NewLabel
            lblProgress.Visible = False
            lblQno.Visible = False
            ProgressLabel.Anchor = lblProgress.Anchor
            ProgressLabel.Dock = lblProgress.Dock
            ProgressLabel.Location = lblProgress.Location
            ProgressLabel.Parent = lblProgress.Parent
            QnoLabel.Parent = lblQno.Parent
            ControlHelpers.ReplaceControl(lblProgress, ProgressLabel)
            ControlHelpers.ReplaceControl(lblQno, QnoLabel)
            ' Centres the replacement progress label vertically in its parent, then raises it 2
            ' pixels.
            ProgressLabel.Top = (ProgressLabel.Parent.Height - ProgressLabel.Height) \ 2
            ProgressLabel.Top -= 2
        End If

        lblProgress.BackColor = Color.FromKnownColor(KnownColor.ControlLightLight)
        lblProgress.Font = New Font(lblProgress.Font.FontFamily, 16.0!, FontStyle.Bold)

        ' The Rest of the header is to indicate the question progress
        Dim Progress As String = ("Question " & Me.Qno.ToString & If(thisQuestion.IsSubQuestion, " Sub Question", "") & " of " & TotalQuestions.ToString)
        lblProgress.Text = Progress
        lblProgress.AutoSize = True
        lblQno.AutoSize = False

        ' Message questions blank both header labels; SetupPromptFields shows their text in the
        ' answer area instead.
        If thisQuestion.QuestionType = SurveyQuestion.QuestionTypes.Message Then
            lblProgress.Text = ""
            lblQno.Text = ""
        Else
            ' Put the Qno and Qtext in the heading
            lblQno.Text = thisQuestion.Qno & ": " & thisQuestion.PromptText
        End If

        ' Size the heading to fit the wrapped question text
        lblQno.Width = pnlQtextHolder.Width - 200
        Using g As Graphics = lblQno.CreateGraphics()
            TextSize = g.MeasureString(lblQno.Text, lblQno.Font)
        End Using
        lblQno.BringToFront()
        ' Estimates wrapped lines as the single-line text width over the label width, rounded by
        ' CInt. Text 900 wide in a 400 label gives 2.25, so 2 lines and (2 + 2) * Font.Height;
        ' with a 13-pixel font that is 52, raised to the 55 minimum.
        LineCount = CInt(TextSize.Width / lblQno.Width)
        PromptHeight = (2 + LineCount) * lblQno.Font.Height
        If PromptHeight < 55 Then
            PromptHeight = 55
        End If
        lblQno.AutoSize = False
        pnlQtextHolder.Height = PromptHeight
        lblQno.Dock = DockStyle.Fill
        ' After docking with Fill, the label's height follows the panel, so the panel height is
        ' set again from that height plus the top padding.
        pnlQtextHolder.Height = lblQno.Height + pnlQtextHolder.Padding.Top

        pbQStatus.Image = Nothing
        ' Keeps the status picture box 50 pixels high to match the holder's width.
        pnlPbHolder.Width = 50
        pbQStatus.Height = pnlPbHolder.Width
    End Sub

    Public Sub PerformValidateaction()
        ShowPicture()
    End Sub

    ''' <summary>
    ''' A free-text answer is the box text, and a single choice is the text of the first checked
    ''' radio button. An empty result becomes "~", and when the control is hidden or the question is
    ''' a Message every "~" becomes "`". An unanswered visible question returns "~"; the same
    ''' question hidden returns "`".
    ''' </summary>
    Function CurrentResponse() As String

        Dim rv As String = ""
        If thisQuestion.QuestionType = SurveyQuestion.QuestionTypes.FreeText Then
            rv = txtAnswerBox.Text
        End If

        If thisQuestion.QuestionType = SurveyQuestion.QuestionTypes.SingleChoice Then
            For Each ctl As Object In pnlMultiChoice.Controls
                If TypeOf (ctl) Is RadioButton Then
                    If CType(ctl, RadioButton).Checked = True Then
                        rv = ctl.Text
                        Exit For
                    End If
                End If
            Next
        End If

        If thisQuestion.QuestionType = SurveyQuestion.QuestionTypes.MultipleChoice Then
            rv = ""
            For Each ctl As Object In pnlMultiChoice.Controls
                If TypeOf (ctl) Is CheckBox Then
                    If CType(ctl, CheckBox).Checked = True Then
                        ' Checked options are joined with a spaced middle dot, as
                        ' SurveyAnswers.AddAnswer joins them: ticking "Yes" and "No" gives "Yes · No".
                        rv = rv & If(rv = "", "", " " & ChrW(&HB7) & " ") & (ctl.Text & "")
                    End If
                End If
            Next
            If rv = "" Then
                rv = ""
            End If
        End If

        If rv = "" Then
            rv = "~"
        End If
        ' Replace acts on the whole string, so tildes typed into a free-text answer are also
        ' turned into backticks.
        If Not Me.Visible OrElse thisQuestion.QuestionType = SurveyQuestion.QuestionTypes.Message Then
            rv = rv.Replace("~", "`")
        End If
        Return rv
    End Function

    ''' <summary>
    ''' Only Required questions are checked; the result drives the status icon in ShowPicture.
    ''' </summary>
    Function InputIsValid() As Boolean
        Dim isValid As Boolean
        Dim CheckboxInputIsValid As Boolean

        If thisQuestion.Required Then

            Select Case thisQuestion.QuestionType
                Case SurveyQuestion.QuestionTypes.FreeText
                    ' Text made only of spaces counts as empty, so a required free-text answer of
                    ' "   " fails.
                    isValid = txtAnswerBox.Text.Trim() <> ""
                Case SurveyQuestion.QuestionTypes.SingleChoice
                    ' AT least one radio button must be selected
                    CheckboxInputIsValid = False
                    For Each ctl As Object In pnlMultiChoice.Controls
                        If TypeOf (ctl) Is RadioButton Then
                            If CType(ctl, RadioButton).Checked = True Then
                                CheckboxInputIsValid = True
                                Exit For
                            End If
                        End If
                    Next
                    isValid = CheckboxInputIsValid
                Case SurveyQuestion.QuestionTypes.MultipleChoice
                    ' At least one check box must be ticked
                    isValid = False
                    For Each ctl As Object In pnlMultiChoice.Controls
                        If TypeOf (ctl) Is CheckBox AndAlso CType(ctl, CheckBox).Checked Then
                            isValid = True
                            Exit For
                        End If
                    Next
                ' Message questions always pass, even when Required is set.
                Case Else
                    isValid = True
            End Select
        Else
            isValid = True ' ALL Not Required questions are considered Valid responses
        End If
        Return isValid
    End Function


    ''' <summary>
    ''' Non-required questions always get the OK icon, because InputIsValid returns True for them
    ''' whatever was entered.
    ''' </summary>
    Public Sub ShowPicture()
        pbQStatus.Image = Nothing
        If InputIsValid() Then
            pbQStatus.Image = pbok.Image
        ElseIf thisQuestion.Required Then
            ' If Required Flag is Set Then always display Error
            pbQStatus.Image = pbError.Image
        Else
            pbQStatus.Image = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handler for the text box Leave and TextChanged events and for every option's CheckedChanged
    ''' event; Sender is cast to Control before it is passed on.
    ''' </summary>
    Public Sub CheckQuestionInput(ByVal Sender As Object, ByVal e As System.EventArgs)
        Call PerformValidateaction()

        ' Now just inform the Parent if we have a registered event
        RaiseEvent Responded(Me, CType(Sender, Control))
    End Sub

    ''' <summary>
    ''' Builds the answer area for the question type, lays the controls out top to bottom and sets
    ''' the control height from the total.
    ''' </summary>
    Public Sub SetupPromptFields()
        Dim allctrls As List(Of Control)
        Dim thisctl As Control
        Dim lbl As Label
        Dim txt As NewTextBox
        Dim frbs As List(Of String)
        Dim frb As RadioButton
        Dim Idx As Integer
        Dim chklbs As List(Of String)
        Dim chklb As CheckBox
        Dim NoOfCols As Integer
        Dim roww As Integer
        Dim colw As Integer
        Dim MaxCtlWidth As Integer
        Dim LeftPos As Integer
        Dim TopPos As Integer
        Dim RowHeight As Integer
        Dim colCount As Integer
        Dim rowCount As Integer

        ' Resetting here keeps repeated calls from adding to an earlier total.
        TotalControlHeight = 0

        If thisQuestion.QuestionType = SurveyQuestion.QuestionTypes.Message Then
            ' A message only shows its prompt text
            pnlFreeText.Visible = False
            pnlMultiChoice.Visible = True
            lbl = New Label
            lbl.Font = New NewLabel().Font
            lbl.AutoSize = False
            lbl.Dock = DockStyle.Fill
            lbl.Text = thisQuestion.PromptText
            ' Clearing removes whatever the panel held, so the prompt label is its only child.
            pnlMultiChoice.Controls.Clear()
            pnlMultiChoice.Controls.Add(lbl)
        ElseIf thisQuestion.QuestionType = SurveyQuestion.QuestionTypes.FreeText Then
            pnlFreeText.Visible = True
            pnlMultiChoice.Visible = False
            If ControlHelpers.CaptureInProgress Then
                txt = New NewTextBox
                txtAnswerBox.Font = txt.Font
            End If
            If Me.thisQuestion.MultiLineText Then
                txtAnswerBox.Dock = DockStyle.Fill
                txtAnswerBox.ScrollBars = ScrollBars.Vertical
                txtAnswerBox.Multiline = True
                txtAnswerBox.Height = 33
                ' A multiline box gets about five lines of space: a 15-pixel font gives CInt(5 *
                ' 15 * 2.2) = 165.
                pnlFreeText.Height = CInt(5 * txtAnswerBox.Font.Height * 2.2)
            Else
                txtAnswerBox.Height = 33
                txtAnswerBox.ScrollBars = ScrollBars.None
                txtAnswerBox.Multiline = False
                pnlFreeText.Height = 40
            End If
            ' The handlers are added on each call, so calling SetupPromptFields again adds another
            ' subscription per event.
            AddHandler Me.txtAnswerBox.Leave, AddressOf CheckQuestionInput
            AddHandler Me.txtAnswerBox.TextChanged, AddressOf CheckQuestionInput
            TotalControlHeight += pnlFreeText.Height
        Else
            pnlFreeText.Visible = False
            pnlMultiChoice.Visible = True
        End If

        If thisQuestion.QuestionType <> SurveyQuestion.QuestionTypes.FreeText Then
            allctrls = New List(Of Control)
            ' Every option is treated as at least 100 pixels wide when the column width is worked
            ' out.
            MaxCtlWidth = 100

            ' Now add a control for each answer
            If thisQuestion.QuestionType = SurveyQuestion.QuestionTypes.SingleChoice Then
                frbs = thisQuestion.MultipleOptions
                For Idx = 0 To frbs.Count - 1
                    frb = If(ControlHelpers.CaptureInProgress, New NewRadioButton, New RadioButton)
                    frb.Text = frbs(Idx)
                    frb.Checked = False
                    MaxCtlWidth = Math.Max(MaxCtlWidth, frb.Width)
                    allctrls.Add(frb)
                    AddHandler frb.CheckedChanged, AddressOf CheckQuestionInput
                Next
            End If

            If thisQuestion.QuestionType = SurveyQuestion.QuestionTypes.MultipleChoice Then
                chklbs = thisQuestion.MultipleOptions
                For Idx = 0 To chklbs.Count - 1
                    chklb = If(ControlHelpers.CaptureInProgress, New NewCheckBox, New CheckBox)
                    chklb.Text = chklbs(Idx)
                    chklb.Checked = False
                    MaxCtlWidth = Math.Max(MaxCtlWidth, chklb.Width)
                    allctrls.Add(chklb)
                    AddHandler chklb.CheckedChanged, AddressOf CheckQuestionInput
                Next
            End If

            If thisQuestion.QuestionType = SurveyQuestion.QuestionTypes.Message Then
                ' The message label goes into the list because the panel is cleared before layout
                ' and the loop re-adds only listed controls.
                allctrls.Add(pnlMultiChoice.Controls(0))
            End If

            ' Calculate number of columns
            If ControlHelpers.CaptureInProgress Then
                MaxCtlWidth += 20
            End If
            NoOfCols = CInt(pnlMultiChoice.Width / MaxCtlWidth)
            ' The computed column count is replaced by 1, so the loop below places every answer on
            ' its own row.
            NoOfCols = 1

            If allctrls.Count > 0 Then
                roww = CInt(pnlMultiChoice.Height / allctrls(0).Height)
                LeftPos = 10
                TopPos = 10
                ' Row height comes from the first control plus a 3-pixel gap, and 10 more during
                ' capture.
                RowHeight = allctrls(0).Height + 3 + If(ControlHelpers.CaptureInProgress, 10, 0)
                colw = MaxCtlWidth + 3 + If(ControlHelpers.CaptureInProgress, 10, 0)
                pnlMultiChoice.Controls.Clear()
                TotalControlHeight = RowHeight
                colCount = 0
                rowCount = 0

                ' Place the answer controls in rows and columns
                For Idx = 0 To allctrls.Count - 1
                    thisctl = allctrls(Idx)
                    pnlMultiChoice.Controls.Add(thisctl)
                    colCount += 1
                    thisctl.Top = TopPos
                    thisctl.Left = LeftPos
                    If colCount < NoOfCols Then
                        LeftPos += colw
                    Else
                        colCount = 1
                        rowCount += 1
                        LeftPos = 10
                        TopPos += RowHeight
                        TotalControlHeight += RowHeight
                    End If
                Next
                TotalControlHeight += RowHeight
                pnlMultiChoice.Height = TotalControlHeight
                pnlMultiChoice.AutoScroll = True
            End If
        End If

        ' Adds the top panel and question-text panel so the total covers the whole control.
        TotalControlHeight += pnlTop.Height + pnlQtextHolder.Height

        ' Clamps the height: a total of 700 becomes 600 and 80 becomes 100 with the default
        ' limits.
        Me.Height = If(TotalControlHeight > MaxHeight, MaxHeight, If(TotalControlHeight < MinHeight, MinHeight, TotalControlHeight))
        pnlTop.BackColor = Color.FromKnownColor(KnownColor.Gray)

    End Sub

    ''' <summary>
    ''' Passes button clicks to the host as events carrying this panel, leaving navigation to the
    ''' host.
    ''' </summary>
    Private Sub NextClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent NextQuestionClicked(Me)
    End Sub

    Private Sub PrevClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent PrevQuestionClicked(Me)
    End Sub

End Class
End Namespace
