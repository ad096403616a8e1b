Namespace WelroDex
Partial Class frmNewLookEmailSend
    Inherits WelroDex.frmEmailRoster

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookEmailSend))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.chkShowAdvancedPublishing = New WelroDex.NewCheckBox()
        Me.nlpnlAddNote = New System.Windows.Forms.Panel()
        Me.nlpnlNote = New System.Windows.Forms.Panel()
        Me.nlchkMessage = New WelroDex.NewGroupCheck()
        Me.nltxtMessage = New WelroDex.NewTextBox()
        Me.nlpbldepts = New System.Windows.Forms.Panel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.cboDepartments = New WelroDex.NewCombo()
        Me.nlchkSelAllorNone = New WelroDex.NewCheckBox()
        Me.nlPnlAttach = New System.Windows.Forms.Panel()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.nlbtnAddAttachment = New WelroDex.NewButton()
        Me.nlPnlAttachments = New System.Windows.Forms.Panel()
        Me.pnlAdvanced = New System.Windows.Forms.Panel()
        Me.scAdvanced = New System.Windows.Forms.SplitContainer()
        Me.pnlSpacer = New System.Windows.Forms.Panel()
        Me.pnlEmailDetails = New System.Windows.Forms.Panel()
        Me.nchkSendNoShiftToOtherStaff = New WelroDex.NewCheckBox()
        Me.nlchkweekbyweek = New WelroDex.NewCheckBox()
        Me.nlchkReadReceipt = New WelroDex.NewCheckBox()
        Me.nlchkBCC = New WelroDex.NewCheckBox()
        Me.nltxtFromEmail = New WelroDex.NewTextBox()
        Me.NewLabel4 = New WelroDex.NewLabel()
        Me.nlGrdMain = New WelroDex.NewFlexGrid()
        Me.nlSplitterMain = New System.Windows.Forms.SplitContainer()
        Me.pnlPayGroupfilter = New System.Windows.Forms.Panel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.cboPayGroupfilter = New WelroDex.NewCombo()
        Me.pnlFort = New System.Windows.Forms.Panel()
        Me.nlcboroster = New WelroDex.NewCombo()
        Me.lblStaffSelCount = New WelroDex.NewLabel()
        Me.pnlRoster.SuspendLayout()
        Me.chkMessage.SuspendLayout()
        Me.pnlattach.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.GrdmissingEmailPPl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlpnlAddNote.SuspendLayout()
        Me.nlpnlNote.SuspendLayout()
        Me.nlchkMessage.SuspendLayout()
        Me.nlpbldepts.SuspendLayout()
        Me.nlPnlAttach.SuspendLayout()
        Me.pnlAdvanced.SuspendLayout()
        CType(Me.scAdvanced, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scAdvanced.Panel1.SuspendLayout()
        Me.scAdvanced.Panel2.SuspendLayout()
        Me.scAdvanced.SuspendLayout()
        Me.pnlEmailDetails.SuspendLayout()
        CType(Me.nlGrdMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlSplitterMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlSplitterMain.Panel1.SuspendLayout()
        Me.nlSplitterMain.Panel2.SuspendLayout()
        Me.nlSplitterMain.SuspendLayout()
        Me.pnlPayGroupfilter.SuspendLayout()
        Me.pnlFort.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(-120, 42)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(-228, 42)
        '
        'pnlRoster
        '
        Me.pnlRoster.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlRoster.Location = New System.Drawing.Point(100, 100)
        Me.pnlRoster.Size = New System.Drawing.Size(10, 10)
        Me.pnlRoster.Visible = False
        '
        'chkMessage
        '
        Me.chkMessage.Size = New System.Drawing.Size(25, 10)
        Me.chkMessage.Controls.SetChildIndex(Me.txtMessage, 0)
        '
        'txtMessage
        '
        Me.txtMessage.Location = New System.Drawing.Point(0, 0)
        Me.txtMessage.Size = New System.Drawing.Size(10, 10)
        Me.txtMessage.Visible = False
        '
        'pnlattach
        '
        Me.pnlattach.Size = New System.Drawing.Size(25, 0)
        '
        'pnlAttachments
        '
        Me.pnlAttachments.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlAttachments.Location = New System.Drawing.Point(0, 0)
        Me.pnlAttachments.Size = New System.Drawing.Size(10, 10)
        '
        'btnAddAttachment
        '
        Me.btnAddAttachment.Dock = System.Windows.Forms.DockStyle.None
        Me.btnAddAttachment.Size = New System.Drawing.Size(10, 10)
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.None
        Me.Panel2.Location = New System.Drawing.Point(100, 100)
        Me.Panel2.Size = New System.Drawing.Size(10, 10)
        Me.Panel2.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.None
        Me.SplitContainer1.Location = New System.Drawing.Point(100, 100)
        Me.SplitContainer1.Panel1MinSize = 1
        Me.SplitContainer1.Panel2MinSize = 1
        Me.SplitContainer1.Size = New System.Drawing.Size(54, 10)
        Me.SplitContainer1.SplitterDistance = 25
        Me.SplitContainer1.Visible = False
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.None
        Me.SplitContainer2.Panel1MinSize = 10
        Me.SplitContainer2.Panel2MinSize = 10
        Me.SplitContainer2.Size = New System.Drawing.Size(54, 10)
        Me.SplitContainer2.SplitterDistance = 25
        '
        'GrdmissingEmailPPl
        '
        Me.GrdmissingEmailPPl.Rows.DefaultSize = 19
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(875, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Send Email"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(750, 605)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(629, 605)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'chkShowAdvancedPublishing
        '
        Me.chkShowAdvancedPublishing.AutoSize = True
        Me.chkShowAdvancedPublishing.BackColor = System.Drawing.Color.Transparent
        Me.chkShowAdvancedPublishing.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkShowAdvancedPublishing.ForeColor = System.Drawing.Color.Transparent
        Me.chkShowAdvancedPublishing.Highlight = False
        Me.chkShowAdvancedPublishing.Location = New System.Drawing.Point(10, 81)
        Me.chkShowAdvancedPublishing.Name = "chkShowAdvancedPublishing"
        Me.chkShowAdvancedPublishing.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkShowAdvancedPublishing.Size = New System.Drawing.Size(236, 33)
        Me.chkShowAdvancedPublishing.TabIndex = 80
        Me.chkShowAdvancedPublishing.Text = "Show Advanced Filtering Options"
        Me.chkShowAdvancedPublishing.UseVisualStyleBackColor = False
        '
        'nlpnlAddNote
        '
        Me.nlpnlAddNote.Controls.Add(Me.nlpnlNote)
        Me.nlpnlAddNote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpnlAddNote.Location = New System.Drawing.Point(0, 0)
        Me.nlpnlAddNote.Name = "nlpnlAddNote"
        Me.nlpnlAddNote.Size = New System.Drawing.Size(382, 351)
        Me.nlpnlAddNote.TabIndex = 81
        '
        'nlpnlNote
        '
        Me.nlpnlNote.Controls.Add(Me.nlchkMessage)
        Me.nlpnlNote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpnlNote.Location = New System.Drawing.Point(0, 0)
        Me.nlpnlNote.Name = "nlpnlNote"
        Me.nlpnlNote.Size = New System.Drawing.Size(382, 351)
        Me.nlpnlNote.TabIndex = 3
        '
        'nlchkMessage
        '
        Me.nlchkMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlchkMessage.Controls.Add(Me.nltxtMessage)
        Me.nlchkMessage.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkMessage.HideContainer = False
        Me.nlchkMessage.Location = New System.Drawing.Point(10, 7)
        Me.nlchkMessage.Margin = New System.Windows.Forms.Padding(4)
        Me.nlchkMessage.Name = "nlchkMessage"
        Me.nlchkMessage.Size = New System.Drawing.Size(365, 360)
        Me.nlchkMessage.TabIndex = 2
        Me.nlchkMessage.Text = "Individual Message"
        '
        'nltxtMessage
        '
        Me.nltxtMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nltxtMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtMessage.EditMaskActual = Nothing
        Me.nltxtMessage.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtMessage.HintText = ""
        Me.nltxtMessage.Location = New System.Drawing.Point(12, 40)
        Me.nltxtMessage.Multiline = True
        Me.nltxtMessage.MultilineNewLook = True
        Me.nltxtMessage.Name = "nltxtMessage"
        Me.nltxtMessage.ReadOnly = True
        Me.nltxtMessage.ReadOnlyNewLook = False
        Me.nltxtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.nltxtMessage.Size = New System.Drawing.Size(341, 297)
        Me.nltxtMessage.TabIndex = 1
        Me.nltxtMessage.TabStop = False
        Me.nltxtMessage.UsePasswordChar = False
        '
        'nlpbldepts
        '
        Me.nlpbldepts.Controls.Add(Me.NewLabel2)
        Me.nlpbldepts.Controls.Add(Me.cboDepartments)
        Me.nlpbldepts.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpbldepts.Location = New System.Drawing.Point(10, 37)
        Me.nlpbldepts.Name = "nlpbldepts"
        Me.nlpbldepts.Size = New System.Drawing.Size(280, 76)
        Me.nlpbldepts.TabIndex = 2
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(5, 7)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(205, 18)
        Me.NewLabel2.TabIndex = 8
        Me.NewLabel2.Text = "Select Departments to Send To"
        '
        'cboDepartments
        '
        Me.cboDepartments.CheckBoxes = True
        Me.cboDepartments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDepartments.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboDepartments.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboDepartments.ForceAtLeastOneCheck = False
        Me.cboDepartments.ForceRounded = False
        Me.cboDepartments.FormattingEnabled = True
        Me.cboDepartments.Highlight = False
        Me.cboDepartments.InvertBorder = False
        Me.cboDepartments.Location = New System.Drawing.Point(3, 29)
        Me.cboDepartments.Name = "cboDepartments"
        Me.cboDepartments.PopupThreshold = 0
        Me.cboDepartments.Size = New System.Drawing.Size(274, 30)
        Me.cboDepartments.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.cboDepartments.TabIndex = 7
        Me.cboDepartments.Text = ""
        Me.cboDepartments.TextDisplayPrefix = ""
        '
        'nlchkSelAllorNone
        '
        Me.nlchkSelAllorNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlchkSelAllorNone.AutoSize = True
        Me.nlchkSelAllorNone.BackColor = System.Drawing.Color.Transparent
        Me.nlchkSelAllorNone.Checked = True
        Me.nlchkSelAllorNone.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkSelAllorNone.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkSelAllorNone.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkSelAllorNone.Highlight = False
        Me.nlchkSelAllorNone.Location = New System.Drawing.Point(15, 606)
        Me.nlchkSelAllorNone.Name = "nlchkSelAllorNone"
        Me.nlchkSelAllorNone.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkSelAllorNone.Size = New System.Drawing.Size(151, 33)
        Me.nlchkSelAllorNone.TabIndex = 82
        Me.nlchkSelAllorNone.Text = "Select All/None"
        Me.nlchkSelAllorNone.UseVisualStyleBackColor = False
        '
        'nlPnlAttach
        '
        Me.nlPnlAttach.Controls.Add(Me.NewLabel3)
        Me.nlPnlAttach.Controls.Add(Me.nlbtnAddAttachment)
        Me.nlPnlAttach.Controls.Add(Me.nlPnlAttachments)
        Me.nlPnlAttach.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlPnlAttach.Location = New System.Drawing.Point(0, 0)
        Me.nlPnlAttach.Name = "nlPnlAttach"
        Me.nlPnlAttach.Padding = New System.Windows.Forms.Padding(3)
        Me.nlPnlAttach.Size = New System.Drawing.Size(169, 351)
        Me.nlPnlAttach.TabIndex = 83
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(8, 8)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(150, 18)
        Me.NewLabel3.TabIndex = 80
        Me.NewLabel3.Text = "Never Reply To All Email Message"
        '
        'nlbtnAddAttachment
        '
        Me.nlbtnAddAttachment.FlatAppearance.BorderSize = 0
        Me.nlbtnAddAttachment.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnAddAttachment.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnAddAttachment.Highlight = True
        Me.nlbtnAddAttachment.InvertBorder = True
        Me.nlbtnAddAttachment.Location = New System.Drawing.Point(11, 36)
        Me.nlbtnAddAttachment.Name = "nlbtnAddAttachment"
        Me.nlbtnAddAttachment.OverrideButtonColours = False
        Me.nlbtnAddAttachment.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnAddAttachment.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnAddAttachment.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nlbtnAddAttachment.TabIndex = 79
        Me.nlbtnAddAttachment.Text = "Add An Attachment"
        Me.nlbtnAddAttachment.UseVisualStyleBackColor = False
        Me.nlbtnAddAttachment.VeryRound = False
        '
        'nlPnlAttachments
        '
        Me.nlPnlAttachments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlPnlAttachments.AutoScroll = True
        Me.nlPnlAttachments.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlPnlAttachments.Location = New System.Drawing.Point(3, 81)
        Me.nlPnlAttachments.Margin = New System.Windows.Forms.Padding(4)
        Me.nlPnlAttachments.Name = "nlPnlAttachments"
        Me.nlPnlAttachments.Size = New System.Drawing.Size(162, 263)
        Me.nlPnlAttachments.TabIndex = 36
        '
        'pnlAdvanced
        '
        Me.pnlAdvanced.Controls.Add(Me.scAdvanced)
        Me.pnlAdvanced.Controls.Add(Me.pnlSpacer)
        Me.pnlAdvanced.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAdvanced.Location = New System.Drawing.Point(0, 0)
        Me.pnlAdvanced.Name = "pnlAdvanced"
        Me.pnlAdvanced.Size = New System.Drawing.Size(572, 351)
        Me.pnlAdvanced.TabIndex = 84
        '
        'scAdvanced
        '
        Me.scAdvanced.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scAdvanced.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.scAdvanced.Location = New System.Drawing.Point(17, 0)
        Me.scAdvanced.Name = "scAdvanced"
        '
        'scAdvanced.Panel1
        '
        Me.scAdvanced.Panel1.Controls.Add(Me.nlpnlAddNote)
        '
        'scAdvanced.Panel2
        '
        Me.scAdvanced.Panel2.Controls.Add(Me.nlPnlAttach)
        Me.scAdvanced.Size = New System.Drawing.Size(555, 351)
        Me.scAdvanced.SplitterDistance = 382
        Me.scAdvanced.TabIndex = 88
        '
        'pnlSpacer
        '
        Me.pnlSpacer.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSpacer.Location = New System.Drawing.Point(0, 0)
        Me.pnlSpacer.Name = "pnlSpacer"
        Me.pnlSpacer.Size = New System.Drawing.Size(17, 351)
        Me.pnlSpacer.TabIndex = 84
        '
        'pnlEmailDetails
        '
        Me.pnlEmailDetails.Controls.Add(Me.nchkSendNoShiftToOtherStaff)
        Me.pnlEmailDetails.Controls.Add(Me.nlchkweekbyweek)
        Me.pnlEmailDetails.Controls.Add(Me.nlchkReadReceipt)
        Me.pnlEmailDetails.Controls.Add(Me.nlchkBCC)
        Me.pnlEmailDetails.Controls.Add(Me.nltxtFromEmail)
        Me.pnlEmailDetails.Controls.Add(Me.NewLabel4)
        Me.pnlEmailDetails.Controls.Add(Me.chkShowAdvancedPublishing)
        Me.pnlEmailDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlEmailDetails.Location = New System.Drawing.Point(3, 99)
        Me.pnlEmailDetails.Name = "pnlEmailDetails"
        Me.pnlEmailDetails.Size = New System.Drawing.Size(875, 123)
        Me.pnlEmailDetails.TabIndex = 85
        '
        'nchkSendNoShiftToOtherStaff
        '
        Me.nchkSendNoShiftToOtherStaff.AutoSize = True
        Me.nchkSendNoShiftToOtherStaff.BackColor = System.Drawing.Color.Transparent
        Me.nchkSendNoShiftToOtherStaff.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkSendNoShiftToOtherStaff.ForeColor = System.Drawing.Color.Transparent
        Me.nchkSendNoShiftToOtherStaff.Highlight = False
        Me.nchkSendNoShiftToOtherStaff.Location = New System.Drawing.Point(486, 81)
        Me.nchkSendNoShiftToOtherStaff.Name = "nchkSendNoShiftToOtherStaff"
        Me.nchkSendNoShiftToOtherStaff.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkSendNoShiftToOtherStaff.Size = New System.Drawing.Size(292, 33)
        Me.nchkSendNoShiftToOtherStaff.TabIndex = 86
        Me.nchkSendNoShiftToOtherStaff.Text = "Send Staff Their Whole Week Together"
        Me.nchkSendNoShiftToOtherStaff.UseVisualStyleBackColor = False
        '
        'nlchkweekbyweek
        '
        Me.nlchkweekbyweek.AutoSize = True
        Me.nlchkweekbyweek.BackColor = System.Drawing.Color.Transparent
        Me.nlchkweekbyweek.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkweekbyweek.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkweekbyweek.Highlight = False
        Me.nlchkweekbyweek.Location = New System.Drawing.Point(292, 81)
        Me.nlchkweekbyweek.Name = "nlchkweekbyweek"
        Me.nlchkweekbyweek.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkweekbyweek.Size = New System.Drawing.Size(148, 33)
        Me.nlchkweekbyweek.TabIndex = 85
        Me.nlchkweekbyweek.Text = "Send One Email Per Week"
        Me.nlchkweekbyweek.UseVisualStyleBackColor = False
        '
        'nlchkReadReceipt
        '
        Me.nlchkReadReceipt.AutoSize = True
        Me.nlchkReadReceipt.BackColor = System.Drawing.Color.Transparent
        Me.nlchkReadReceipt.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkReadReceipt.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkReadReceipt.Highlight = False
        Me.nlchkReadReceipt.Location = New System.Drawing.Point(292, 37)
        Me.nlchkReadReceipt.Name = "nlchkReadReceipt"
        Me.nlchkReadReceipt.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkReadReceipt.Size = New System.Drawing.Size(203, 33)
        Me.nlchkReadReceipt.TabIndex = 84
        Me.nlchkReadReceipt.Text = "Request Read Receipt"
        Me.nlchkReadReceipt.UseVisualStyleBackColor = False
        '
        'nlchkBCC
        '
        Me.nlchkBCC.AutoSize = True
        Me.nlchkBCC.BackColor = System.Drawing.Color.Transparent
        Me.nlchkBCC.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkBCC.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkBCC.Highlight = False
        Me.nlchkBCC.Location = New System.Drawing.Point(486, 36)
        Me.nlchkBCC.Name = "nlchkBCC"
        Me.nlchkBCC.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkBCC.Size = New System.Drawing.Size(261, 33)
        Me.nlchkBCC.TabIndex = 83
        Me.nlchkBCC.Text = "Send Me A Copy (CC) Of These Email"
        Me.nlchkBCC.UseVisualStyleBackColor = False
        '
        'nltxtFromEmail
        '
        Me.nltxtFromEmail.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtFromEmail.EditMaskActual = Nothing
        Me.nltxtFromEmail.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtFromEmail.HintText = ""
        Me.nltxtFromEmail.Location = New System.Drawing.Point(14, 36)
        Me.nltxtFromEmail.Multiline = True
        Me.nltxtFromEmail.MultilineNewLook = False
        Me.nltxtFromEmail.Name = "nltxtFromEmail"
        Me.nltxtFromEmail.ReadOnly = True
        Me.nltxtFromEmail.ReadOnlyNewLook = False
        Me.nltxtFromEmail.Size = New System.Drawing.Size(253, 33)
        Me.nltxtFromEmail.TabIndex = 82
        Me.nltxtFromEmail.TabStop = False
        Me.nltxtFromEmail.UsePasswordChar = False
        '
        'NewLabel4
        '
        Me.NewLabel4.AutoSize = True
        Me.NewLabel4.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel4.Location = New System.Drawing.Point(10, 14)
        Me.NewLabel4.Name = "NewLabel4"
        Me.NewLabel4.Size = New System.Drawing.Size(256, 18)
        Me.NewLabel4.TabIndex = 81
        Me.NewLabel4.Text = "Attach and Highlight Missed Shift Images"
        '
        'nlGrdMain
        '
        Me.nlGrdMain.BackColor = System.Drawing.Color.White
        Me.nlGrdMain.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.nlGrdMain.ColumnInfo = "1,1,0,0,0,100,Columns:"
        Me.nlGrdMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlGrdMain.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlGrdMain.Location = New System.Drawing.Point(10, 189)
        Me.nlGrdMain.Name = "nlGrdMain"
        Me.nlGrdMain.Rows.DefaultSize = 22
        Me.nlGrdMain.Rows.MinSize = 35
        Me.nlGrdMain.Size = New System.Drawing.Size(280, 162)
        Me.nlGrdMain.StyleInfo = resources.GetString("nlGrdMain.StyleInfo")
        Me.nlGrdMain.TabIndex = 86
        Me.nlGrdMain.Tree.LineColor = System.Drawing.Color.Empty
        Me.nlGrdMain.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'nlSplitterMain
        '
        Me.nlSplitterMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlSplitterMain.Location = New System.Drawing.Point(3, 229)
        Me.nlSplitterMain.Name = "nlSplitterMain"
        '
        'nlSplitterMain.Panel1
        '
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nlGrdMain)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.pnlPayGroupfilter)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nlpbldepts)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.pnlFort)
        Me.nlSplitterMain.Panel1.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        '
        'nlSplitterMain.Panel2
        '
        Me.nlSplitterMain.Panel2.Controls.Add(Me.pnlAdvanced)
        Me.nlSplitterMain.Size = New System.Drawing.Size(866, 351)
        Me.nlSplitterMain.SplitterDistance = 290
        Me.nlSplitterMain.TabIndex = 87
        '
        'pnlPayGroupfilter
        '
        Me.pnlPayGroupfilter.Controls.Add(Me.NewLabel1)
        Me.pnlPayGroupfilter.Controls.Add(Me.cboPayGroupfilter)
        Me.pnlPayGroupfilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPayGroupfilter.Location = New System.Drawing.Point(10, 113)
        Me.pnlPayGroupfilter.Name = "pnlPayGroupfilter"
        Me.pnlPayGroupfilter.Size = New System.Drawing.Size(280, 76)
        Me.pnlPayGroupfilter.TabIndex = 88
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(5, 7)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(188, 18)
        Me.NewLabel1.TabIndex = 8
        Me.NewLabel1.Text = "Select Pay Group Override Filter:"
        '
        'cboPayGroupfilter
        '
        Me.cboPayGroupfilter.CheckBoxes = True
        Me.cboPayGroupfilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPayGroupfilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboPayGroupfilter.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboPayGroupfilter.ForceAtLeastOneCheck = False
        Me.cboPayGroupfilter.ForceRounded = False
        Me.cboPayGroupfilter.FormattingEnabled = True
        Me.cboPayGroupfilter.Highlight = False
        Me.cboPayGroupfilter.InvertBorder = False
        Me.cboPayGroupfilter.Location = New System.Drawing.Point(3, 29)
        Me.cboPayGroupfilter.Name = "cboPayGroupfilter"
        Me.cboPayGroupfilter.PopupThreshold = 0
        Me.cboPayGroupfilter.Size = New System.Drawing.Size(274, 30)
        Me.cboPayGroupfilter.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.cboPayGroupfilter.TabIndex = 7
        Me.cboPayGroupfilter.Text = ""
        Me.cboPayGroupfilter.TextDisplayPrefix = ""
        '
        'pnlFort
        '
        Me.pnlFort.Controls.Add(Me.nlcboroster)
        Me.pnlFort.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFort.Location = New System.Drawing.Point(10, 0)
        Me.pnlFort.Name = "pnlFort"
        Me.pnlFort.Size = New System.Drawing.Size(280, 37)
        Me.pnlFort.TabIndex = 87
        '
        'nlcboroster
        '
        Me.nlcboroster.CheckBoxes = False
        Me.nlcboroster.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcboroster.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcboroster.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcboroster.ForceAtLeastOneCheck = False
        Me.nlcboroster.ForceRounded = False
        Me.nlcboroster.FormattingEnabled = True
        Me.nlcboroster.Highlight = False
        Me.nlcboroster.InvertBorder = False
        Me.nlcboroster.Location = New System.Drawing.Point(20, 4)
        Me.nlcboroster.Margin = New System.Windows.Forms.Padding(2)
        Me.nlcboroster.Name = "nlcboroster"
        Me.nlcboroster.PopupThreshold = 0
        Me.nlcboroster.Size = New System.Drawing.Size(210, 30)
        Me.nlcboroster.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcboroster.TabIndex = 0
        Me.nlcboroster.TextDisplayPrefix = ""
        '
        'lblStaffSelCount
        '
        Me.lblStaffSelCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStaffSelCount.AutoSize = True
        Me.lblStaffSelCount.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblStaffSelCount.Location = New System.Drawing.Point(172, 612)
        Me.lblStaffSelCount.Name = "lblStaffSelCount"
        Me.lblStaffSelCount.Size = New System.Drawing.Size(128, 18)
        Me.lblStaffSelCount.TabIndex = 88
        Me.lblStaffSelCount.Text = "X staff selected"
        '
        'frmNewLookEmailSend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(881, 677)
        Me.Controls.Add(Me.lblStaffSelCount)
        Me.Controls.Add(Me.nlSplitterMain)
        Me.Controls.Add(Me.pnlEmailDetails)
        Me.Controls.Add(Me.nlchkSelAllorNone)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(881, 677)
        Me.Name = "frmNewLookEmailSend"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookEmailSend"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nlchkSelAllorNone, 0)
        Me.Controls.SetChildIndex(Me.pnlRoster, 0)
        Me.Controls.SetChildIndex(Me.Panel2, 0)
        Me.Controls.SetChildIndex(Me.SplitContainer1, 0)
        Me.Controls.SetChildIndex(Me.pnlEmailDetails, 0)
        Me.Controls.SetChildIndex(Me.nlSplitterMain, 0)
        Me.Controls.SetChildIndex(Me.lblStaffSelCount, 0)
        Me.pnlRoster.ResumeLayout(False)
        Me.pnlRoster.PerformLayout()
        Me.chkMessage.ResumeLayout(False)
        Me.chkMessage.PerformLayout()
        Me.pnlattach.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.GrdmissingEmailPPl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlpnlAddNote.ResumeLayout(False)
        Me.nlpnlNote.ResumeLayout(False)
        Me.nlchkMessage.ResumeLayout(False)
        Me.nlchkMessage.PerformLayout()
        Me.nlpbldepts.ResumeLayout(False)
        Me.nlpbldepts.PerformLayout()
        Me.nlPnlAttach.ResumeLayout(False)
        Me.nlPnlAttach.PerformLayout()
        Me.pnlAdvanced.ResumeLayout(False)
        Me.scAdvanced.Panel1.ResumeLayout(False)
        Me.scAdvanced.Panel2.ResumeLayout(False)
        CType(Me.scAdvanced, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scAdvanced.ResumeLayout(False)
        Me.pnlEmailDetails.ResumeLayout(False)
        Me.pnlEmailDetails.PerformLayout()
        CType(Me.nlGrdMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlSplitterMain.Panel1.ResumeLayout(False)
        Me.nlSplitterMain.Panel2.ResumeLayout(False)
        CType(Me.nlSplitterMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlSplitterMain.ResumeLayout(False)
        Me.pnlPayGroupfilter.ResumeLayout(False)
        Me.pnlPayGroupfilter.PerformLayout()
        Me.pnlFort.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
