Namespace WelroDex
Partial Class ucSurveyQuestionEntry
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlQ = New System.Windows.Forms.Panel()
        Me.btnDeleteThisQuestion = New System.Windows.Forms.Button()
        Me.lblQno = New System.Windows.Forms.Label()
        Me.pnlmchoice = New System.Windows.Forms.Panel()
        Me.btnSubQuestionForOption = New System.Windows.Forms.Button()
        Me.btnRemoveOption = New System.Windows.Forms.Button()
        Me.txtOption = New System.Windows.Forms.TextBox()
        Me.lvOptions = New System.Windows.Forms.ListView()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnAddOption = New System.Windows.Forms.Button()
        Me.lblSubQuestionFor = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtQuestionText = New System.Windows.Forms.TextBox()
        Me.pnlQtype = New System.Windows.Forms.Panel()
        Me.chkMultiLine = New System.Windows.Forms.CheckBox()
        Me.chkMultipleSelection = New System.Windows.Forms.CheckBox()
        Me.rdMultipleOptions = New System.Windows.Forms.RadioButton()
        Me.rdFreeText = New System.Windows.Forms.RadioButton()
        Me.nlPnlQ = New System.Windows.Forms.Panel()
        Me.nlPnlMChoice = New System.Windows.Forms.Panel()
        Me.nlbtnRemoveOption = New NewButton()
        Me.nlbtnSubQuestionForOption = New NewButton()
        Me.nlbtnAddOption = New NewButton()
        Me.nltxtOption = New NewTextBox()
        Me.NewLabel2 = New NewLabel()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.nlbtnDeletethisquestion = New NewButton()
        Me.nlpnlqtype = New System.Windows.Forms.Panel()
        Me.nlchkMultiLine = New NewCheckBox()
        Me.nlChkMultipleSelection = New NewCheckBox()
        Me.nlrdMultipleOptions = New NewRadioButton()
        Me.nlRDFreeText = New NewRadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.nllblSubQuestionFor = New NewLabel()
        Me.NewLabel1 = New NewLabel()
        Me.nlLblQno = New NewLabel()
        Me.nltxtQuestionText = New NewTextBox()
        Me.rdReadonlyMessage = New System.Windows.Forms.RadioButton()
        Me.nlrdReadOnlyMessage = New NewRadioButton()
        Me.pnlQ.SuspendLayout()
        Me.pnlmchoice.SuspendLayout()
        Me.pnlQtype.SuspendLayout()
        Me.nlPnlQ.SuspendLayout()
        Me.nlPnlMChoice.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.nlpnlqtype.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        'pnlQ
        Me.pnlQ.Controls.Add(Me.btnDeleteThisQuestion)
        Me.pnlQ.Controls.Add(Me.lblQno)
        Me.pnlQ.Controls.Add(Me.pnlmchoice)
        Me.pnlQ.Controls.Add(Me.lblSubQuestionFor)
        Me.pnlQ.Controls.Add(Me.Label4)
        Me.pnlQ.Controls.Add(Me.txtQuestionText)
        Me.pnlQ.Controls.Add(Me.pnlQtype)
        Me.pnlQ.Location = New System.Drawing.Point(0, 0)
        Me.pnlQ.Name = "pnlQ"
        Me.pnlQ.Size = New System.Drawing.Size(507, 365)
        Me.pnlQ.TabIndex = 5
        'btnDeleteThisQuestion
        Me.btnDeleteThisQuestion.Location = New System.Drawing.Point(417, 339)
        Me.btnDeleteThisQuestion.Name = "btnDeleteThisQuestion"
        Me.btnDeleteThisQuestion.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteThisQuestion.TabIndex = 12
        Me.btnDeleteThisQuestion.Text = "Delete"
        Me.btnDeleteThisQuestion.UseVisualStyleBackColor = True
        'lblQno
        Me.lblQno.AutoSize = True
        Me.lblQno.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQno.Location = New System.Drawing.Point(17, 21)
        Me.lblQno.Name = "lblQno"
        Me.lblQno.Size = New System.Drawing.Size(57, 13)
        Me.lblQno.TabIndex = 11
        Me.lblQno.Text = ""
        'pnlmchoice
        Me.pnlmchoice.Controls.Add(Me.btnSubQuestionForOption)
        Me.pnlmchoice.Controls.Add(Me.btnRemoveOption)
        Me.pnlmchoice.Controls.Add(Me.txtOption)
        Me.pnlmchoice.Controls.Add(Me.lvOptions)
        Me.pnlmchoice.Controls.Add(Me.Label6)
        Me.pnlmchoice.Controls.Add(Me.btnAddOption)
        Me.pnlmchoice.Location = New System.Drawing.Point(17, 159)
        Me.pnlmchoice.Name = "pnlmchoice"
        Me.pnlmchoice.Size = New System.Drawing.Size(475, 174)
        Me.pnlmchoice.TabIndex = 10
        'btnSubQuestionForOption
        Me.btnSubQuestionForOption.ForeColor = System.Drawing.Color.Black
        Me.btnSubQuestionForOption.Location = New System.Drawing.Point(326, 56)
        Me.btnSubQuestionForOption.Name = "btnSubQuestionForOption"
        Me.btnSubQuestionForOption.Size = New System.Drawing.Size(123, 23)
        Me.btnSubQuestionForOption.TabIndex = 0
        Me.btnSubQuestionForOption.Text = ""
        Me.btnSubQuestionForOption.UseVisualStyleBackColor = True
        'btnRemoveOption
        Me.btnRemoveOption.ForeColor = System.Drawing.Color.Black
        Me.btnRemoveOption.Location = New System.Drawing.Point(326, 111)
        Me.btnRemoveOption.Name = "btnRemoveOption"
        Me.btnRemoveOption.Size = New System.Drawing.Size(123, 23)
        Me.btnRemoveOption.TabIndex = 9
        Me.btnRemoveOption.Text = "Remove"
        Me.btnRemoveOption.UseVisualStyleBackColor = True
        'txtOption
        Me.txtOption.Location = New System.Drawing.Point(1, 20)
        Me.txtOption.Name = "txtOption"
        Me.txtOption.Size = New System.Drawing.Size(100, 20)
        Me.txtOption.TabIndex = 5
        'lvOptions
        Me.lvOptions.HideSelection = False
        Me.lvOptions.Location = New System.Drawing.Point(1, 56)
        Me.lvOptions.Name = "lvOptions"
        Me.lvOptions.Size = New System.Drawing.Size(319, 104)
        Me.lvOptions.TabIndex = 8
        Me.lvOptions.UseCompatibleStateImageBehavior = False
        Me.lvOptions.View = System.Windows.Forms.View.List
        'Label6
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(1, 5)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(136, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = ""
        'btnAddOption
        Me.btnAddOption.ForeColor = System.Drawing.Color.Black
        Me.btnAddOption.Location = New System.Drawing.Point(108, 18)
        Me.btnAddOption.Name = "btnAddOption"
        Me.btnAddOption.Size = New System.Drawing.Size(75, 23)
        Me.btnAddOption.TabIndex = 7
        Me.btnAddOption.Text = ""
        Me.btnAddOption.UseVisualStyleBackColor = True
        'lblSubQuestionFor
        Me.lblSubQuestionFor.AutoSize = True
        Me.lblSubQuestionFor.Location = New System.Drawing.Point(122, 51)
        Me.lblSubQuestionFor.Name = "lblSubQuestionFor"
        Me.lblSubQuestionFor.Size = New System.Drawing.Size(0, 13)
        Me.lblSubQuestionFor.TabIndex = 4
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = ""
        'txtQuestionText
        Me.txtQuestionText.Location = New System.Drawing.Point(17, 68)
        Me.txtQuestionText.Name = "txtQuestionText"
        Me.txtQuestionText.Size = New System.Drawing.Size(475, 20)
        Me.txtQuestionText.TabIndex = 1
        'pnlQtype
        Me.pnlQtype.Controls.Add(Me.rdReadonlyMessage)
        Me.pnlQtype.Controls.Add(Me.chkMultiLine)
        Me.pnlQtype.Controls.Add(Me.chkMultipleSelection)
        Me.pnlQtype.Controls.Add(Me.rdMultipleOptions)
        Me.pnlQtype.Controls.Add(Me.rdFreeText)
        Me.pnlQtype.Location = New System.Drawing.Point(17, 95)
        Me.pnlQtype.Name = "pnlQtype"
        Me.pnlQtype.Size = New System.Drawing.Size(475, 58)
        Me.pnlQtype.TabIndex = 2
        'chkMultiLine
        Me.chkMultiLine.AutoSize = True
        Me.chkMultiLine.Location = New System.Drawing.Point(28, 30)
        Me.chkMultiLine.Name = "chkMultiLine"
        Me.chkMultiLine.Size = New System.Drawing.Size(85, 17)
        Me.chkMultiLine.TabIndex = 3
        Me.chkMultiLine.Text = "Multi line"
        Me.chkMultiLine.UseVisualStyleBackColor = True
        'chkMultipleSelection
        Me.chkMultipleSelection.AutoSize = True
        Me.chkMultipleSelection.Location = New System.Drawing.Point(197, 30)
        Me.chkMultipleSelection.Name = "chkMultipleSelection"
        Me.chkMultipleSelection.Size = New System.Drawing.Size(109, 17)
        Me.chkMultipleSelection.TabIndex = 2
        Me.chkMultipleSelection.Text = "Multiple selection"
        Me.chkMultipleSelection.UseVisualStyleBackColor = True
        'rdMultipleOptions
        Me.rdMultipleOptions.AutoSize = True
        Me.rdMultipleOptions.Location = New System.Drawing.Point(180, 7)
        Me.rdMultipleOptions.Name = "rdMultipleOptions"
        Me.rdMultipleOptions.Size = New System.Drawing.Size(96, 17)
        Me.rdMultipleOptions.TabIndex = 1
        Me.rdMultipleOptions.Text = "Multiple options"
        Me.rdMultipleOptions.UseVisualStyleBackColor = True
        'rdFreeText
        Me.rdFreeText.AutoSize = True
        Me.rdFreeText.Checked = True
        Me.rdFreeText.Location = New System.Drawing.Point(6, 7)
        Me.rdFreeText.Name = "rdFreeText"
        Me.rdFreeText.Size = New System.Drawing.Size(70, 17)
        Me.rdFreeText.TabIndex = 0
        Me.rdFreeText.TabStop = True
        Me.rdFreeText.Text = "Free text"
        Me.rdFreeText.UseVisualStyleBackColor = True
        'nlPnlQ
        Me.nlPnlQ.BackColor = System.Drawing.Color.White
        Me.nlPnlQ.Controls.Add(Me.nlPnlMChoice)
        Me.nlPnlQ.Controls.Add(Me.BottomPanel)
        Me.nlPnlQ.Controls.Add(Me.nlpnlqtype)
        Me.nlPnlQ.Controls.Add(Me.Panel1)
        Me.nlPnlQ.Location = New System.Drawing.Point(531, 4)
        Me.nlPnlQ.Name = "nlPnlQ"
        Me.nlPnlQ.Size = New System.Drawing.Size(597, 423)
        Me.nlPnlQ.TabIndex = 6
        'nlPnlMChoice
        Me.nlPnlMChoice.Controls.Add(Me.nlbtnRemoveOption)
        Me.nlPnlMChoice.Controls.Add(Me.nlbtnSubQuestionForOption)
        Me.nlPnlMChoice.Controls.Add(Me.nlbtnAddOption)
        Me.nlPnlMChoice.Controls.Add(Me.nltxtOption)
        Me.nlPnlMChoice.Controls.Add(Me.NewLabel2)
        Me.nlPnlMChoice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlPnlMChoice.Location = New System.Drawing.Point(0, 199)
        Me.nlPnlMChoice.Name = "nlPnlMChoice"
        Me.nlPnlMChoice.Size = New System.Drawing.Size(597, 178)
        Me.nlPnlMChoice.TabIndex = 4
        'nlbtnRemoveOption
        Me.nlbtnRemoveOption.FlatAppearance.BorderSize = 0
        Me.nlbtnRemoveOption.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnRemoveOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnRemoveOption.Highlight = False
        Me.nlbtnRemoveOption.InvertBorder = False
        Me.nlbtnRemoveOption.Location = New System.Drawing.Point(411, 97)
        Me.nlbtnRemoveOption.Name = "nlbtnRemoveOption"
        Me.nlbtnRemoveOption.OverrideButtonColours = False
        Me.nlbtnRemoveOption.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnRemoveOption.Size = New System.Drawing.Size(157, 33)
        Me.nlbtnRemoveOption.Style = NewButton.NewButtonStyle.DELETE
        Me.nlbtnRemoveOption.TabIndex = 5
        Me.nlbtnRemoveOption.Text = "Remove"
        Me.nlbtnRemoveOption.UseVisualStyleBackColor = False
        Me.nlbtnRemoveOption.VeryRound = False
        'nlbtnSubQuestionForOption
        Me.nlbtnSubQuestionForOption.FlatAppearance.BorderSize = 0
        Me.nlbtnSubQuestionForOption.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnSubQuestionForOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnSubQuestionForOption.Highlight = False
        Me.nlbtnSubQuestionForOption.InvertBorder = False
        Me.nlbtnSubQuestionForOption.Location = New System.Drawing.Point(411, 58)
        Me.nlbtnSubQuestionForOption.Name = "nlbtnSubQuestionForOption"
        Me.nlbtnSubQuestionForOption.OverrideButtonColours = False
        Me.nlbtnSubQuestionForOption.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnSubQuestionForOption.Size = New System.Drawing.Size(157, 33)
        Me.nlbtnSubQuestionForOption.Style = NewButton.NewButtonStyle.ADD
        Me.nlbtnSubQuestionForOption.TabIndex = 4
        Me.nlbtnSubQuestionForOption.Text = "Something"
        Me.nlbtnSubQuestionForOption.UseVisualStyleBackColor = False
        Me.nlbtnSubQuestionForOption.VeryRound = False
        'nlbtnAddOption
        Me.nlbtnAddOption.FlatAppearance.BorderSize = 0
        Me.nlbtnAddOption.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnAddOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnAddOption.Highlight = False
        Me.nlbtnAddOption.InvertBorder = False
        Me.nlbtnAddOption.Location = New System.Drawing.Point(187, 23)
        Me.nlbtnAddOption.Name = "nlbtnAddOption"
        Me.nlbtnAddOption.OverrideButtonColours = False
        Me.nlbtnAddOption.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnAddOption.Size = New System.Drawing.Size(83, 33)
        Me.nlbtnAddOption.Style = NewButton.NewButtonStyle.ADD
        Me.nlbtnAddOption.TabIndex = 2
        Me.nlbtnAddOption.Text = "Add"
        Me.nlbtnAddOption.UseVisualStyleBackColor = False
        Me.nlbtnAddOption.VeryRound = False
        'nltxtOption
        Me.nltxtOption.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtOption.EditMaskActual = Nothing
        Me.nltxtOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtOption.HintText = ""
        Me.nltxtOption.Location = New System.Drawing.Point(7, 23)
        Me.nltxtOption.Multiline = True
        Me.nltxtOption.MultilineNewLook = False
        Me.nltxtOption.Name = "nltxtOption"
        Me.nltxtOption.ReadOnly = True
        Me.nltxtOption.ReadOnlyNewLook = False
        Me.nltxtOption.Size = New System.Drawing.Size(158, 33)
        Me.nltxtOption.TabIndex = 1
        Me.nltxtOption.TabStop = False
        Me.nltxtOption.UsePasswordChar = False
        'NewLabel2
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(4, 4)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(201, 18)
        Me.NewLabel2.TabIndex = 0
        Me.NewLabel2.Text = "eg Click here to write your question"
        'BottomPanel
        Me.BottomPanel.Controls.Add(Me.nlbtnDeletethisquestion)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 377)
        Me.BottomPanel.Name = "nlpnlbottom"
        Me.BottomPanel.Size = New System.Drawing.Size(597, 46)
        Me.BottomPanel.TabIndex = 7
        'nlbtnDeletethisquestion
        Me.nlbtnDeletethisquestion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnDeletethisquestion.FlatAppearance.BorderSize = 0
        Me.nlbtnDeletethisquestion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnDeletethisquestion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnDeletethisquestion.Highlight = False
        Me.nlbtnDeletethisquestion.InvertBorder = False
        Me.nlbtnDeletethisquestion.Location = New System.Drawing.Point(511, 6)
        Me.nlbtnDeletethisquestion.Name = "nlbtnDeletethisquestion"
        Me.nlbtnDeletethisquestion.OverrideButtonColours = False
        Me.nlbtnDeletethisquestion.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnDeletethisquestion.Size = New System.Drawing.Size(83, 33)
        Me.nlbtnDeletethisquestion.Style = NewButton.NewButtonStyle.DELETE
        Me.nlbtnDeletethisquestion.TabIndex = 6
        Me.nlbtnDeletethisquestion.Text = "Delete"
        Me.nlbtnDeletethisquestion.UseVisualStyleBackColor = False
        Me.nlbtnDeletethisquestion.VeryRound = False
        'nlpnlqtype
        Me.nlpnlqtype.Controls.Add(Me.nlrdReadOnlyMessage)
        Me.nlpnlqtype.Controls.Add(Me.nlchkMultiLine)
        Me.nlpnlqtype.Controls.Add(Me.nlChkMultipleSelection)
        Me.nlpnlqtype.Controls.Add(Me.nlrdMultipleOptions)
        Me.nlpnlqtype.Controls.Add(Me.nlRDFreeText)
        Me.nlpnlqtype.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpnlqtype.Location = New System.Drawing.Point(0, 100)
        Me.nlpnlqtype.Name = "nlpnlqtype"
        Me.nlpnlqtype.Size = New System.Drawing.Size(597, 99)
        Me.nlpnlqtype.TabIndex = 3
        'nlchkMultiLine
        Me.nlchkMultiLine.AutoSize = True
        Me.nlchkMultiLine.BackColor = System.Drawing.Color.Transparent
        Me.nlchkMultiLine.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkMultiLine.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkMultiLine.Highlight = False
        Me.nlchkMultiLine.Location = New System.Drawing.Point(47, 48)
        Me.nlchkMultiLine.Name = "nlchkMultiLine"
        Me.nlchkMultiLine.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkMultiLine.Size = New System.Drawing.Size(135, 33)
        Me.nlchkMultiLine.TabIndex = 3
        Me.nlchkMultiLine.Text = "Multi line"
        Me.nlchkMultiLine.UseVisualStyleBackColor = False
        'nlChkMultipleSelection
        Me.nlChkMultipleSelection.AutoSize = True
        Me.nlChkMultipleSelection.BackColor = System.Drawing.Color.Transparent
        Me.nlChkMultipleSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlChkMultipleSelection.ForeColor = System.Drawing.Color.Transparent
        Me.nlChkMultipleSelection.Highlight = False
        Me.nlChkMultipleSelection.Location = New System.Drawing.Point(222, 48)
        Me.nlChkMultipleSelection.Name = "nlchkMultipleSelection"
        Me.nlChkMultipleSelection.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlChkMultipleSelection.Size = New System.Drawing.Size(170, 33)
        Me.nlChkMultipleSelection.TabIndex = 2
        Me.nlChkMultipleSelection.Text = "Multiple selection"
        Me.nlChkMultipleSelection.UseVisualStyleBackColor = False
        'nlrdMultipleOptions
        Me.nlrdMultipleOptions.AutoSize = True
        Me.nlrdMultipleOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlrdMultipleOptions.Highlight = False
        Me.nlrdMultipleOptions.Location = New System.Drawing.Point(193, 16)
        Me.nlrdMultipleOptions.Name = "nlrdMultipleOptions"
        Me.nlrdMultipleOptions.Size = New System.Drawing.Size(151, 33)
        Me.nlrdMultipleOptions.TabIndex = 1
        Me.nlrdMultipleOptions.TabStop = True
        Me.nlrdMultipleOptions.Text = "Multiple options"
        Me.nlrdMultipleOptions.UseVisualStyleBackColor = False
        'nlRDFreeText
        Me.nlRDFreeText.AutoSize = True
        Me.nlRDFreeText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlRDFreeText.Highlight = False
        Me.nlRDFreeText.Location = New System.Drawing.Point(19, 16)
        Me.nlRDFreeText.Name = "nlRDFreeText"
        Me.nlRDFreeText.Size = New System.Drawing.Size(109, 33)
        Me.nlRDFreeText.TabIndex = 0
        Me.nlRDFreeText.TabStop = True
        Me.nlRDFreeText.Text = "Free text"
        Me.nlRDFreeText.UseVisualStyleBackColor = False
        'Panel1
        Me.Panel1.Controls.Add(Me.nllblSubQuestionFor)
        Me.Panel1.Controls.Add(Me.NewLabel1)
        Me.Panel1.Controls.Add(Me.nlLblQno)
        Me.Panel1.Controls.Add(Me.nltxtQuestionText)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(597, 100)
        Me.Panel1.TabIndex = 5
        'nllblSubQuestionFor
        Me.nllblSubQuestionFor.AutoSize = True
        Me.nllblSubQuestionFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblSubQuestionFor.Location = New System.Drawing.Point(156, 38)
        Me.nllblSubQuestionFor.Name = "nllblSubQuestionFor"
        Me.nllblSubQuestionFor.Size = New System.Drawing.Size(0, 18)
        Me.nllblSubQuestionFor.TabIndex = 3
        'NewLabel1
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(3, 38)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(146, 18)
        Me.NewLabel1.TabIndex = 1
        Me.NewLabel1.Text = ""
        'nlLblQno
        Me.nlLblQno.AutoSize = True
        Me.nlLblQno.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlLblQno.Location = New System.Drawing.Point(0, 2)
        Me.nlLblQno.Name = "nlLblQno"
        Me.nlLblQno.Size = New System.Drawing.Size(71, 18)
        Me.nlLblQno.TabIndex = 0
        Me.nlLblQno.Text = ""
        'nltxtQuestionText
        Me.nltxtQuestionText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtQuestionText.EditMaskActual = Nothing
        Me.nltxtQuestionText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtQuestionText.HintText = ""
        Me.nltxtQuestionText.Location = New System.Drawing.Point(6, 55)
        Me.nltxtQuestionText.Multiline = True
        Me.nltxtQuestionText.MultilineNewLook = False
        Me.nltxtQuestionText.Name = "nltxtQuestionText"
        Me.nltxtQuestionText.ReadOnly = True
        Me.nltxtQuestionText.ReadOnlyNewLook = False
        Me.nltxtQuestionText.Size = New System.Drawing.Size(571, 33)
        Me.nltxtQuestionText.TabIndex = 2
        Me.nltxtQuestionText.TabStop = False
        Me.nltxtQuestionText.UsePasswordChar = False
        'rdReadonlyMessage
        Me.rdReadonlyMessage.AutoSize = True
        Me.rdReadonlyMessage.Checked = True
        Me.rdReadonlyMessage.Location = New System.Drawing.Point(326, 7)
        Me.rdReadonlyMessage.Name = "rdReadonlyMessage"
        Me.rdReadonlyMessage.Size = New System.Drawing.Size(116, 17)
        Me.rdReadonlyMessage.TabIndex = 4
        Me.rdReadonlyMessage.TabStop = True
        Me.rdReadonlyMessage.Text = "Read only message"
        Me.rdReadonlyMessage.UseVisualStyleBackColor = True
        'nlrdReadOnlyMessage
        Me.nlrdReadOnlyMessage.AutoSize = True
        Me.nlrdReadOnlyMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlrdReadOnlyMessage.Highlight = False
        Me.nlrdReadOnlyMessage.Location = New System.Drawing.Point(417, 16)
        Me.nlrdReadOnlyMessage.Name = "nlrdReadOnlyMessage"
        Me.nlrdReadOnlyMessage.Size = New System.Drawing.Size(105, 33)
        Me.nlrdReadOnlyMessage.TabIndex = 4
        Me.nlrdReadOnlyMessage.TabStop = True
        Me.nlrdReadOnlyMessage.Text = "Read only message"
        Me.nlrdReadOnlyMessage.UseVisualStyleBackColor = False
        'ucSurveyQuestionEntry
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.nlPnlQ)
        Me.Controls.Add(Me.pnlQ)
        Me.Name = "ucSurveyQuestionEntry"
        Me.Size = New System.Drawing.Size(1138, 595)
        Me.pnlQ.ResumeLayout(False)
        Me.pnlQ.PerformLayout()
        Me.pnlmchoice.ResumeLayout(False)
        Me.pnlmchoice.PerformLayout()
        Me.pnlQtype.ResumeLayout(False)
        Me.pnlQtype.PerformLayout()
        Me.nlPnlQ.ResumeLayout(False)
        Me.nlPnlMChoice.ResumeLayout(False)
        Me.nlPnlMChoice.PerformLayout()
        Me.BottomPanel.ResumeLayout(False)
        Me.nlpnlqtype.ResumeLayout(False)
        Me.nlpnlqtype.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
