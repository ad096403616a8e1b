Namespace WelroDex
Partial Class frmNewLookSurveySettings
    Inherits frmSurveySettings

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSurveySettings))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.pnlnlbuttons = New System.Windows.Forms.Panel()
        Me.nlbtnDeleteSurvey = New WelroDex.NewButton()
        Me.nlbtnPrint = New WelroDex.NewButton()
        Me.nlbtnPreview = New WelroDex.NewButton()
        Me.nlbtnClose = New WelroDex.NewButton()
        Me.nlbtnDone = New WelroDex.NewButton()
        Me.nlscmain = New System.Windows.Forms.SplitContainer()
        Me.nchkForceCompletion = New WelroDex.NewCheckBox()
        Me.nlchkShowOnEverySelection = New WelroDex.NewCheckBox()
        Me.nlcmbWhentoShowSurvey = New WelroDex.NewCombo()
        Me.NewLabel8 = New WelroDex.NewLabel()
        Me.nlChkShowAllQuestions = New WelroDex.NewCheckBox()
        Me.nlBtnCopy = New WelroDex.NewButton()
        Me.nlchksendemail = New WelroDex.NewGroupCheck()
        Me.nltxtemail = New WelroDex.NewTextBox()
        Me.NewLabel7 = New WelroDex.NewLabel()
        Me.NewLabel6 = New WelroDex.NewLabel()
        Me.nlDTDefer = New WelroDex.NewDateTimePicker()
        Me.NewLabel5 = New WelroDex.NewLabel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.nltxtSurveyName = New WelroDex.NewTextBox()
        Me.nldtToDate = New WelroDex.NewDateTimePicker()
        Me.NewLabel4 = New WelroDex.NewLabel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nldtFromDate = New WelroDex.NewDateTimePicker()
        Me.nlCMBsurveyName = New WelroDex.NewCombo()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.nlGrdQuestions = New WelroDex.NewFlexGrid()
        Me.nlPnlQB = New System.Windows.Forms.Panel()
        Me.nlBTNAddQuestion = New WelroDex.NewButton()
        Me.nlFPQuestions = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.nlbtnRemoveQ = New WelroDex.NewButton()
        Me.nlbtnAdd = New WelroDex.NewButton()
        Me.nlbtnClearQuestions = New WelroDex.NewButton()
        Me.Label8 = New System.Windows.Forms.Label()
        CType(Me.scMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scMain.Panel1.SuspendLayout()
        Me.scMain.Panel2.SuspendLayout()
        Me.scMain.SuspendLayout()
        Me.tcMain.SuspendLayout()
        Me.tpQuestions.SuspendLayout()
        CType(Me.scQuestions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scQuestions.Panel1.SuspendLayout()
        Me.scQuestions.Panel2.SuspendLayout()
        Me.scQuestions.SuspendLayout()
        Me.pnlQB.SuspendLayout()
        Me.tpDeptFilter.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.uctChkUseDeptFilter.SuspendLayout()
        Me.pnlqButtons.SuspendLayout()
        Me.pnlnlbuttons.SuspendLayout()
        CType(Me.nlscmain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlscmain.Panel1.SuspendLayout()
        Me.nlscmain.Panel2.SuspendLayout()
        Me.nlscmain.SuspendLayout()
        Me.nlchksendemail.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.nlGrdQuestions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlPnlQB.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbSurveyName
        '
        Me.cmbSurveyName.DisplayMember = "SurveyName"
        Me.cmbSurveyName.ValueMember = "SurveyID"
        '
        'scMain
        '
        Me.scMain.Dock = System.Windows.Forms.DockStyle.None
        Me.scMain.Location = New System.Drawing.Point(646, 80)
        Me.scMain.Size = New System.Drawing.Size(546, 379)
        Me.scMain.Visible = False
        '
        'tcMain
        '
        Me.tcMain.Size = New System.Drawing.Size(546, 160)
        '
        'tpQuestions
        '
        Me.tpQuestions.Size = New System.Drawing.Size(538, 134)
        '
        'scQuestions
        '
        Me.scQuestions.Size = New System.Drawing.Size(532, 128)
        '
        'btnRemoveQ
        '
        Me.btnRemoveQ.Location = New System.Drawing.Point(-57, 5)
        '
        'pnlButtons
        '
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlButtons.Location = New System.Drawing.Point(650, 474)
        Me.pnlButtons.Size = New System.Drawing.Size(819, 42)
        Me.pnlButtons.Visible = False
        '
        'btnAddUpdateQuestion
        '
        Me.btnAddUpdateQuestion.Location = New System.Drawing.Point(86, 4)
        '
        'uctChkUseDeptFilter
        '
        Me.uctChkUseDeptFilter.Controls.SetChildIndex(Me.lvDeptFilter, 0)
        '
        'pnlqButtons
        '
        Me.pnlqButtons.Location = New System.Drawing.Point(0, 97)
        Me.pnlqButtons.Size = New System.Drawing.Size(252, 31)
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(1, 122, 204)
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = False
        Me.NewTitleBar1.Size = New System.Drawing.Size(1018, 96)
        Me.NewTitleBar1.TabIndex = 10
        Me.NewTitleBar1.Text = "Survey Settings"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'pnlnlbuttons
        '
        Me.pnlnlbuttons.Controls.Add(Me.nlbtnDeleteSurvey)
        Me.pnlnlbuttons.Controls.Add(Me.nlbtnPrint)
        Me.pnlnlbuttons.Controls.Add(Me.nlbtnPreview)
        Me.pnlnlbuttons.Controls.Add(Me.nlbtnClose)
        Me.pnlnlbuttons.Controls.Add(Me.nlbtnDone)
        Me.pnlnlbuttons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlnlbuttons.Location = New System.Drawing.Point(3, 708)
        Me.pnlnlbuttons.Name = "pnlnlbuttons"
        Me.pnlnlbuttons.Size = New System.Drawing.Size(1018, 57)
        Me.pnlnlbuttons.TabIndex = 11
        '
        'nlbtnDeleteSurvey
        '
        Me.nlbtnDeleteSurvey.FlatAppearance.BorderSize = 0
        Me.nlbtnDeleteSurvey.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnDeleteSurvey.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnDeleteSurvey.Highlight = False
        Me.nlbtnDeleteSurvey.InvertBorder = False
        Me.nlbtnDeleteSurvey.Location = New System.Drawing.Point(15, 13)
        Me.nlbtnDeleteSurvey.Name = "nlbtnDeleteSurvey"
        Me.nlbtnDeleteSurvey.OverrideButtonColours = False
        Me.nlbtnDeleteSurvey.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnDeleteSurvey.Size = New System.Drawing.Size(145, 33)
        Me.nlbtnDeleteSurvey.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nlbtnDeleteSurvey.TabIndex = 4
        Me.nlbtnDeleteSurvey.Text = "DELETE SURVEY"
        Me.nlbtnDeleteSurvey.UseVisualStyleBackColor = False
        Me.nlbtnDeleteSurvey.VeryRound = False
        '
        'nlbtnPrint
        '
        Me.nlbtnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnPrint.FlatAppearance.BorderSize = 0
        Me.nlbtnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPrint.Highlight = False
        Me.nlbtnPrint.InvertBorder = False
        Me.nlbtnPrint.Location = New System.Drawing.Point(449, 13)
        Me.nlbtnPrint.Name = "nlbtnPrint"
        Me.nlbtnPrint.OverrideButtonColours = False
        Me.nlbtnPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnPrint.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnPrint.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nlbtnPrint.TabIndex = 3
        Me.nlbtnPrint.Text = "PRINT"
        Me.nlbtnPrint.UseVisualStyleBackColor = False
        Me.nlbtnPrint.VeryRound = False
        '
        'nlbtnPreview
        '
        Me.nlbtnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnPreview.FlatAppearance.BorderSize = 0
        Me.nlbtnPreview.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPreview.Highlight = False
        Me.nlbtnPreview.InvertBorder = False
        Me.nlbtnPreview.Location = New System.Drawing.Point(590, 13)
        Me.nlbtnPreview.Name = "nlbtnPreview"
        Me.nlbtnPreview.OverrideButtonColours = False
        Me.nlbtnPreview.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnPreview.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnPreview.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnPreview.TabIndex = 2
        Me.nlbtnPreview.Text = "PREVIEW"
        Me.nlbtnPreview.UseVisualStyleBackColor = False
        Me.nlbtnPreview.VeryRound = False
        '
        'nlbtnClose
        '
        Me.nlbtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnClose.FlatAppearance.BorderSize = 0
        Me.nlbtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnClose.Highlight = False
        Me.nlbtnClose.InvertBorder = False
        Me.nlbtnClose.Location = New System.Drawing.Point(745, 13)
        Me.nlbtnClose.Name = "nlbtnClose"
        Me.nlbtnClose.OverrideButtonColours = False
        Me.nlbtnClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnClose.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnClose.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlbtnClose.TabIndex = 1
        Me.nlbtnClose.Text = "CLOSE"
        Me.nlbtnClose.UseVisualStyleBackColor = False
        Me.nlbtnClose.VeryRound = False
        '
        'nlbtnDone
        '
        Me.nlbtnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnDone.FlatAppearance.BorderSize = 0
        Me.nlbtnDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnDone.Highlight = False
        Me.nlbtnDone.InvertBorder = False
        Me.nlbtnDone.Location = New System.Drawing.Point(885, 13)
        Me.nlbtnDone.Name = "nlbtnDone"
        Me.nlbtnDone.OverrideButtonColours = False
        Me.nlbtnDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnDone.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnDone.Style = WelroDex.NewButton.NewButtonStyle.SAVE
        Me.nlbtnDone.TabIndex = 0
        Me.nlbtnDone.Text = "DONE"
        Me.nlbtnDone.UseVisualStyleBackColor = False
        Me.nlbtnDone.VeryRound = False
        '
        'nlscmain
        '
        Me.nlscmain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlscmain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.nlscmain.Location = New System.Drawing.Point(3, 99)
        Me.nlscmain.Name = "nlscmain"
        Me.nlscmain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'nlscmain.Panel1
        '
        Me.nlscmain.Panel1.Controls.Add(Me.nchkForceCompletion)
        Me.nlscmain.Panel1.Controls.Add(Me.nlchkShowOnEverySelection)
        Me.nlscmain.Panel1.Controls.Add(Me.nlcmbWhentoShowSurvey)
        Me.nlscmain.Panel1.Controls.Add(Me.NewLabel8)
        Me.nlscmain.Panel1.Controls.Add(Me.nlChkShowAllQuestions)
        Me.nlscmain.Panel1.Controls.Add(Me.nlBtnCopy)
        Me.nlscmain.Panel1.Controls.Add(Me.nlchksendemail)
        Me.nlscmain.Panel1.Controls.Add(Me.NewLabel2)
        Me.nlscmain.Panel1.Controls.Add(Me.nltxtSurveyName)
        Me.nlscmain.Panel1.Controls.Add(Me.nldtToDate)
        Me.nlscmain.Panel1.Controls.Add(Me.NewLabel4)
        Me.nlscmain.Panel1.Controls.Add(Me.NewLabel1)
        Me.nlscmain.Panel1.Controls.Add(Me.nldtFromDate)
        Me.nlscmain.Panel1.Controls.Add(Me.nlCMBsurveyName)
        Me.nlscmain.Panel1.Controls.Add(Me.NewLabel3)
        '
        'nlscmain.Panel2
        '
        Me.nlscmain.Panel2.Controls.Add(Me.SplitContainer1)
        Me.nlscmain.Size = New System.Drawing.Size(1018, 609)
        Me.nlscmain.SplitterDistance = 297
        Me.nlscmain.TabIndex = 12
        '
        'nchkForceCompletion
        '
        Me.nchkForceCompletion.AutoSize = True
        Me.nchkForceCompletion.BackColor = System.Drawing.Color.Transparent
        Me.nchkForceCompletion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkForceCompletion.ForeColor = System.Drawing.Color.Transparent
        Me.nchkForceCompletion.Highlight = False
        Me.nchkForceCompletion.Location = New System.Drawing.Point(395, 261)
        Me.nchkForceCompletion.Name = "nchkForceCompletion"
        Me.nchkForceCompletion.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkForceCompletion.Size = New System.Drawing.Size(290, 33)
        Me.nchkForceCompletion.TabIndex = 17
        Me.nchkForceCompletion.Text = "Double Check Confirmation Mode"
        Me.nchkForceCompletion.UseVisualStyleBackColor = False
        '
        'nlchkShowOnEverySelection
        '
        Me.nlchkShowOnEverySelection.AutoSize = True
        Me.nlchkShowOnEverySelection.BackColor = System.Drawing.Color.Transparent
        Me.nlchkShowOnEverySelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkShowOnEverySelection.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkShowOnEverySelection.Highlight = False
        Me.nlchkShowOnEverySelection.Location = New System.Drawing.Point(395, 234)
        Me.nlchkShowOnEverySelection.Name = "nlchkShowOnEverySelection"
        Me.nlchkShowOnEverySelection.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkShowOnEverySelection.Size = New System.Drawing.Size(330, 33)
        Me.nlchkShowOnEverySelection.TabIndex = 16
        Me.nlchkShowOnEverySelection.Text = "Show On Every Selection"
        Me.nlchkShowOnEverySelection.UseVisualStyleBackColor = False
        '
        'nlcmbWhentoShowSurvey
        '
        Me.nlcmbWhentoShowSurvey.CheckBoxes = False
        Me.nlcmbWhentoShowSurvey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcmbWhentoShowSurvey.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcmbWhentoShowSurvey.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcmbWhentoShowSurvey.ForceAtLeastOneCheck = False
        Me.nlcmbWhentoShowSurvey.ForceRounded = False
        Me.nlcmbWhentoShowSurvey.FormattingEnabled = True
        Me.nlcmbWhentoShowSurvey.Highlight = False
        Me.nlcmbWhentoShowSurvey.InvertBorder = False
        Me.nlcmbWhentoShowSurvey.Items.AddRange(New Object() {"ON LOGIN", "ON LOGOUT", "ON CLOCK ON", "ON CLOCK OFF"})
        Me.nlcmbWhentoShowSurvey.Location = New System.Drawing.Point(507, 198)
        Me.nlcmbWhentoShowSurvey.Name = "nlcmbWhentoShowSurvey"
        Me.nlcmbWhentoShowSurvey.PopupThreshold = 0
        Me.nlcmbWhentoShowSurvey.Size = New System.Drawing.Size(311, 30)
        Me.nlcmbWhentoShowSurvey.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcmbWhentoShowSurvey.TabIndex = 15
        Me.nlcmbWhentoShowSurvey.TextDisplayPrefix = ""
        '
        'NewLabel8
        '
        Me.NewLabel8.AutoSize = True
        Me.NewLabel8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel8.Location = New System.Drawing.Point(401, 205)
        Me.NewLabel8.Name = "NewLabel8"
        Me.NewLabel8.Size = New System.Drawing.Size(100, 18)
        Me.NewLabel8.TabIndex = 14
        Me.NewLabel8.Text = "When to show survey?"
        '
        'nlChkShowAllQuestions
        '
        Me.nlChkShowAllQuestions.AutoSize = True
        Me.nlChkShowAllQuestions.BackColor = System.Drawing.Color.Transparent
        Me.nlChkShowAllQuestions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlChkShowAllQuestions.ForeColor = System.Drawing.Color.Transparent
        Me.nlChkShowAllQuestions.Highlight = False
        Me.nlChkShowAllQuestions.Location = New System.Drawing.Point(18, 218)
        Me.nlChkShowAllQuestions.Name = "nlChkShowAllQuestions"
        Me.nlChkShowAllQuestions.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlChkShowAllQuestions.Size = New System.Drawing.Size(267, 33)
        Me.nlChkShowAllQuestions.TabIndex = 10
        Me.nlChkShowAllQuestions.Text = "DON'T HIDE ANY QUESTIONS"
        Me.nlChkShowAllQuestions.UseVisualStyleBackColor = False
        '
        'nlBtnCopy
        '
        Me.nlBtnCopy.FlatAppearance.BorderSize = 0
        Me.nlBtnCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlBtnCopy.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlBtnCopy.Highlight = False
        Me.nlBtnCopy.InvertBorder = False
        Me.nlBtnCopy.Location = New System.Drawing.Point(18, 179)
        Me.nlBtnCopy.Name = "nlBtnCopy"
        Me.nlBtnCopy.OverrideButtonColours = False
        Me.nlBtnCopy.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlBtnCopy.Size = New System.Drawing.Size(115, 33)
        Me.nlBtnCopy.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlBtnCopy.TabIndex = 9
        Me.nlBtnCopy.Text = "Copy"
        Me.nlBtnCopy.UseVisualStyleBackColor = False
        Me.nlBtnCopy.VeryRound = False
        '
        'nlchksendemail
        '
        Me.nlchksendemail.Controls.Add(Me.nltxtemail)
        Me.nlchksendemail.Controls.Add(Me.NewLabel7)
        Me.nlchksendemail.Controls.Add(Me.NewLabel6)
        Me.nlchksendemail.Controls.Add(Me.nlDTDefer)
        Me.nlchksendemail.Controls.Add(Me.NewLabel5)
        Me.nlchksendemail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchksendemail.HideContainer = False
        Me.nlchksendemail.Location = New System.Drawing.Point(395, 67)
        Me.nlchksendemail.Margin = New System.Windows.Forms.Padding(4)
        Me.nlchksendemail.Name = "nlchksendemail"
        Me.nlchksendemail.Size = New System.Drawing.Size(433, 146)
        Me.nlchksendemail.TabIndex = 8
        Me.nlchksendemail.Text = "Send E-mail If Triggered"
        '
        'nltxtemail
        '
        Me.nltxtemail.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtemail.EditMaskActual = Nothing
        Me.nltxtemail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtemail.HintText = ""
        Me.nltxtemail.Location = New System.Drawing.Point(39, 85)
        Me.nltxtemail.Multiline = True
        Me.nltxtemail.MultilineNewLook = False
        Me.nltxtemail.Name = "nltxtemail"
        Me.nltxtemail.ReadOnly = True
        Me.nltxtemail.ReadOnlyNewLook = False
        Me.nltxtemail.Size = New System.Drawing.Size(329, 33)
        Me.nltxtemail.TabIndex = 12
        Me.nltxtemail.TabStop = False
        Me.nltxtemail.UsePasswordChar = False
        '
        'NewLabel7
        '
        Me.NewLabel7.AutoSize = True
        Me.NewLabel7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel7.Location = New System.Drawing.Point(9, 89)
        Me.NewLabel7.Name = "NewLabel7"
        Me.NewLabel7.Size = New System.Drawing.Size(23, 18)
        Me.NewLabel7.TabIndex = 11
        Me.NewLabel7.Text = "Visible Questions"
        '
        'NewLabel6
        '
        Me.NewLabel6.AutoSize = True
        Me.NewLabel6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel6.Location = New System.Drawing.Point(169, 52)
        Me.NewLabel6.Name = "NewLabel6"
        Me.NewLabel6.Size = New System.Drawing.Size(199, 18)
        Me.NewLabel6.TabIndex = 10
        Me.NewLabel6.Text = "Use not before date for all questions:"
        '
        'nlDTDefer
        '
        Me.nlDTDefer.AllowBlank = False
        Me.nlDTDefer.AutoSize = True
        Me.nlDTDefer.FirstDayOfWeek = 7
        Me.nlDTDefer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlDTDefer.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.nlDTDefer.Location = New System.Drawing.Point(38, 45)
        Me.nlDTDefer.MaximumSize = New System.Drawing.Size(120, 33)
        Me.nlDTDefer.MinimumSize = New System.Drawing.Size(120, 33)
        Me.nlDTDefer.Name = "nlDTDefer"
        Me.nlDTDefer.SetWidth = 130
        Me.nlDTDefer.ShowUpDown = True
        Me.nlDTDefer.Size = New System.Drawing.Size(120, 33)
        Me.nlDTDefer.Style = WelroDex.NewDateTimePicker.PickerStyle.TIME
        Me.nlDTDefer.TabIndex = 9
        Me.nlDTDefer.TabStop = False
        Me.nlDTDefer.UseExtendedDateFormat = False
        '
        'NewLabel5
        '
        Me.NewLabel5.AutoSize = True
        Me.NewLabel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel5.Location = New System.Drawing.Point(6, 51)
        Me.NewLabel5.Name = "NewLabel5"
        Me.NewLabel5.Size = New System.Drawing.Size(26, 18)
        Me.NewLabel5.TabIndex = 8
        Me.NewLabel5.Text = "TO"
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(336, 10)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(140, 18)
        Me.NewLabel2.TabIndex = 2
        Me.NewLabel2.Text = "Defer"
        '
        'nltxtSurveyName
        '
        Me.nltxtSurveyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nltxtSurveyName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtSurveyName.EditMaskActual = Nothing
        Me.nltxtSurveyName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtSurveyName.HintText = ""
        Me.nltxtSurveyName.Location = New System.Drawing.Point(339, 31)
        Me.nltxtSurveyName.Multiline = True
        Me.nltxtSurveyName.MultilineNewLook = False
        Me.nltxtSurveyName.Name = "nltxtSurveyName"
        Me.nltxtSurveyName.ReadOnly = True
        Me.nltxtSurveyName.ReadOnlyNewLook = False
        Me.nltxtSurveyName.Size = New System.Drawing.Size(649, 33)
        Me.nltxtSurveyName.TabIndex = 3
        Me.nltxtSurveyName.TabStop = False
        Me.nltxtSurveyName.UsePasswordChar = False
        '
        'nldtToDate
        '
        Me.nldtToDate.AllowBlank = False
        Me.nldtToDate.AutoSize = True
        Me.nldtToDate.FirstDayOfWeek = 7
        Me.nldtToDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nldtToDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.nldtToDate.Location = New System.Drawing.Point(241, 104)
        Me.nldtToDate.MaximumSize = New System.Drawing.Size(145, 33)
        Me.nldtToDate.MinimumSize = New System.Drawing.Size(145, 33)
        Me.nldtToDate.Name = "nldtToDate"
        Me.nldtToDate.SetWidth = 130
        Me.nldtToDate.Size = New System.Drawing.Size(145, 33)
        Me.nldtToDate.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.nldtToDate.TabIndex = 7
        Me.nldtToDate.TabStop = False
        Me.nldtToDate.UseExtendedDateFormat = False
        '
        'NewLabel4
        '
        Me.NewLabel4.AutoSize = True
        Me.NewLabel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel4.Location = New System.Drawing.Point(238, 82)
        Me.NewLabel4.Name = "NewLabel4"
        Me.NewLabel4.Size = New System.Drawing.Size(123, 18)
        Me.NewLabel4.TabIndex = 6
        Me.NewLabel4.Text = "Defer Question To"
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(12, 11)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(314, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = "Survey Title"
        '
        'nldtFromDate
        '
        Me.nldtFromDate.AllowBlank = False
        Me.nldtFromDate.AutoSize = True
        Me.nldtFromDate.FirstDayOfWeek = 7
        Me.nldtFromDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nldtFromDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.nldtFromDate.Location = New System.Drawing.Point(18, 101)
        Me.nldtFromDate.MaximumSize = New System.Drawing.Size(145, 33)
        Me.nldtFromDate.MinimumSize = New System.Drawing.Size(145, 33)
        Me.nldtFromDate.Name = "nldtFromDate"
        Me.nldtFromDate.SetWidth = 130
        Me.nldtFromDate.Size = New System.Drawing.Size(145, 33)
        Me.nldtFromDate.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.nldtFromDate.TabIndex = 5
        Me.nldtFromDate.TabStop = False
        Me.nldtFromDate.UseExtendedDateFormat = False
        '
        'nlCMBsurveyName
        '
        Me.nlCMBsurveyName.CheckBoxes = False
        Me.nlCMBsurveyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlCMBsurveyName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlCMBsurveyName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlCMBsurveyName.ForceAtLeastOneCheck = False
        Me.nlCMBsurveyName.ForceRounded = False
        Me.nlCMBsurveyName.FormattingEnabled = True
        Me.nlCMBsurveyName.Highlight = False
        Me.nlCMBsurveyName.InvertBorder = False
        Me.nlCMBsurveyName.Location = New System.Drawing.Point(15, 33)
        Me.nlCMBsurveyName.Name = "nlCMBsurveyName"
        Me.nlCMBsurveyName.PopupThreshold = 0
        Me.nlCMBsurveyName.Size = New System.Drawing.Size(311, 30)
        Me.nlCMBsurveyName.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlCMBsurveyName.TabIndex = 1
        Me.nlCMBsurveyName.TextDisplayPrefix = ""
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(15, 79)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(130, 18)
        Me.NewLabel3.TabIndex = 4
        Me.NewLabel3.Text = "Question Builder"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.nlGrdQuestions)
        Me.SplitContainer1.Panel1.Controls.Add(Me.nlPnlQB)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.nlFPQuestions)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1018, 308)
        Me.SplitContainer1.SplitterDistance = 289
        Me.SplitContainer1.TabIndex = 0
        '
        'nlGrdQuestions
        '
        Me.nlGrdQuestions.AllowEditing = False
        Me.nlGrdQuestions.BackColor = System.Drawing.Color.White
        Me.nlGrdQuestions.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.nlGrdQuestions.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.nlGrdQuestions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlGrdQuestions.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlGrdQuestions.Location = New System.Drawing.Point(0, 66)
        Me.nlGrdQuestions.Name = "nlGrdQuestions"
        Me.nlGrdQuestions.Rows.DefaultSize = 22
        Me.nlGrdQuestions.Rows.MinSize = 35
        Me.nlGrdQuestions.Size = New System.Drawing.Size(289, 242)
        Me.nlGrdQuestions.StyleInfo = resources.GetString("nlGrdQuestions.StyleInfo")
        Me.nlGrdQuestions.TabIndex = 1
        Me.nlGrdQuestions.Tree.LineColor = System.Drawing.Color.Empty
        Me.nlGrdQuestions.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'nlPnlQB
        '
        Me.nlPnlQB.Controls.Add(Me.nlBTNAddQuestion)
        Me.nlPnlQB.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlPnlQB.Location = New System.Drawing.Point(0, 0)
        Me.nlPnlQB.Name = "nlPnlQB"
        Me.nlPnlQB.Size = New System.Drawing.Size(289, 66)
        Me.nlPnlQB.TabIndex = 0
        '
        'nlBTNAddQuestion
        '
        Me.nlBTNAddQuestion.FlatAppearance.BorderSize = 0
        Me.nlBTNAddQuestion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlBTNAddQuestion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlBTNAddQuestion.Highlight = False
        Me.nlBTNAddQuestion.InvertBorder = False
        Me.nlBTNAddQuestion.Location = New System.Drawing.Point(3, 31)
        Me.nlBTNAddQuestion.Name = "nlBTNAddQuestion"
        Me.nlBTNAddQuestion.OverrideButtonColours = False
        Me.nlBTNAddQuestion.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlBTNAddQuestion.Size = New System.Drawing.Size(115, 33)
        Me.nlBTNAddQuestion.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nlBTNAddQuestion.TabIndex = 0
        Me.nlBTNAddQuestion.Text = "ADD QUESTION"
        Me.nlBTNAddQuestion.UseVisualStyleBackColor = False
        Me.nlBTNAddQuestion.VeryRound = False
        '
        'nlFPQuestions
        '
        Me.nlFPQuestions.AutoScroll = True
        Me.nlFPQuestions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlFPQuestions.Location = New System.Drawing.Point(0, 47)
        Me.nlFPQuestions.Name = "nlFPQuestions"
        Me.nlFPQuestions.Size = New System.Drawing.Size(725, 261)
        Me.nlFPQuestions.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.nlbtnRemoveQ)
        Me.Panel1.Controls.Add(Me.nlbtnAdd)
        Me.Panel1.Controls.Add(Me.nlbtnClearQuestions)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(725, 47)
        Me.Panel1.TabIndex = 1
        '
        'nlbtnRemoveQ
        '
        Me.nlbtnRemoveQ.FlatAppearance.BorderSize = 0
        Me.nlbtnRemoveQ.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnRemoveQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnRemoveQ.Highlight = False
        Me.nlbtnRemoveQ.InvertBorder = False
        Me.nlbtnRemoveQ.Location = New System.Drawing.Point(174, 8)
        Me.nlbtnRemoveQ.Name = "nlbtnRemoveQ"
        Me.nlbtnRemoveQ.OverrideButtonColours = False
        Me.nlbtnRemoveQ.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnRemoveQ.Size = New System.Drawing.Size(153, 33)
        Me.nlbtnRemoveQ.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nlbtnRemoveQ.TabIndex = 2
        Me.nlbtnRemoveQ.Text = "REMOVE QUESTION"
        Me.nlbtnRemoveQ.UseVisualStyleBackColor = False
        Me.nlbtnRemoveQ.VeryRound = False
        '
        'nlbtnAdd
        '
        Me.nlbtnAdd.FlatAppearance.BorderSize = 0
        Me.nlbtnAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnAdd.Highlight = False
        Me.nlbtnAdd.InvertBorder = False
        Me.nlbtnAdd.Location = New System.Drawing.Point(3, 8)
        Me.nlbtnAdd.Name = "nlbtnAdd"
        Me.nlbtnAdd.OverrideButtonColours = False
        Me.nlbtnAdd.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnAdd.Size = New System.Drawing.Size(153, 33)
        Me.nlbtnAdd.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nlbtnAdd.TabIndex = 1
        Me.nlbtnAdd.Text = "ADD"
        Me.nlbtnAdd.UseVisualStyleBackColor = False
        Me.nlbtnAdd.VeryRound = False
        '
        'nlbtnClearQuestions
        '
        Me.nlbtnClearQuestions.FlatAppearance.BorderSize = 0
        Me.nlbtnClearQuestions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnClearQuestions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnClearQuestions.Highlight = False
        Me.nlbtnClearQuestions.InvertBorder = False
        Me.nlbtnClearQuestions.Location = New System.Drawing.Point(572, 8)
        Me.nlbtnClearQuestions.Name = "nlbtnClearQuestions"
        Me.nlbtnClearQuestions.OverrideButtonColours = False
        Me.nlbtnClearQuestions.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnClearQuestions.Size = New System.Drawing.Size(143, 33)
        Me.nlbtnClearQuestions.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nlbtnClearQuestions.TabIndex = 0
        Me.nlbtnClearQuestions.Text = "CLEAR QUESTIONS"
        Me.nlbtnClearQuestions.UseVisualStyleBackColor = False
        Me.nlbtnClearQuestions.VeryRound = False
        '
        'Label8
        '
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(289, 28)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Questions"
        '
        'frmNewLookSurveySettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1024, 768)
        Me.Controls.Add(Me.nlscmain)
        Me.Controls.Add(Me.pnlnlbuttons)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookSurveySettings"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Controls.SetChildIndex(Me.pnlButtons, 0)
        Me.Controls.SetChildIndex(Me.scMain, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.pnlnlbuttons, 0)
        Me.Controls.SetChildIndex(Me.nlscmain, 0)
        Me.scMain.Panel1.ResumeLayout(False)
        Me.scMain.Panel1.PerformLayout()
        Me.scMain.Panel2.ResumeLayout(False)
        CType(Me.scMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scMain.ResumeLayout(False)
        Me.tcMain.ResumeLayout(False)
        Me.tpQuestions.ResumeLayout(False)
        Me.scQuestions.Panel1.ResumeLayout(False)
        Me.scQuestions.Panel2.ResumeLayout(False)
        CType(Me.scQuestions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scQuestions.ResumeLayout(False)
        Me.pnlQB.ResumeLayout(False)
        Me.tpDeptFilter.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.uctChkUseDeptFilter.ResumeLayout(False)
        Me.uctChkUseDeptFilter.PerformLayout()
        Me.pnlqButtons.ResumeLayout(False)
        Me.pnlnlbuttons.ResumeLayout(False)
        Me.nlscmain.Panel1.ResumeLayout(False)
        Me.nlscmain.Panel1.PerformLayout()
        Me.nlscmain.Panel2.ResumeLayout(False)
        CType(Me.nlscmain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlscmain.ResumeLayout(False)
        Me.nlchksendemail.ResumeLayout(False)
        Me.nlchksendemail.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.nlGrdQuestions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlPnlQB.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
