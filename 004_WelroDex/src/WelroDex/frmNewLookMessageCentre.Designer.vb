Namespace WelroDex
Partial Class frmNewLookMessageCentre
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookMessageCentre))
        Me.scmain = New System.Windows.Forms.SplitContainer()
        Me.nlGrdStaff = New WelroDex.NewFlexGrid()
        Me.pnlClockNotesTo = New System.Windows.Forms.Panel()
        Me.rdNoteToStaff = New WelroDex.NewRadioButton()
        Me.rdNoteToDepartment = New WelroDex.NewRadioButton()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.nllblCount = New WelroDex.NewLabel()
        Me.nlchkSelAllorNone = New WelroDex.NewCheckBox()
        Me.pnlDepartments = New System.Windows.Forms.Panel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.cboDepartments = New WelroDex.NewCombo()
        Me.MessagesSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.pnlmsg = New System.Windows.Forms.Panel()
        Me.MessageBodyTextBox = New System.Windows.Forms.TextBox()
        Me.NewLabel5 = New WelroDex.NewLabel()
        Me.nlPnlAttach = New System.Windows.Forms.Panel()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.btnAddAttachment = New WelroDex.NewButton()
        Me.PnlAttachments = New System.Windows.Forms.Panel()
        Me.pnlCosts = New System.Windows.Forms.Panel()
        Me.lblTotCost = New WelroDex.NewLabel()
        Me.NewLabel7 = New WelroDex.NewLabel()
        Me.lblMsgCount = New WelroDex.NewLabel()
        Me.NewLabel6 = New WelroDex.NewLabel()
        Me.lblMsgLen = New WelroDex.NewLabel()
        Me.nllblSMS = New WelroDex.NewLabel()
        Me.pnlReplyTo = New System.Windows.Forms.Panel()
        Me.NewLabel14 = New WelroDex.NewLabel()
        Me.NewLabel13 = New WelroDex.NewLabel()
        Me.rdBulkEmail = New WelroDex.NewRadioButton()
        Me.rdSingleEmail = New WelroDex.NewRadioButton()
        Me.nltxtEmailSubject = New WelroDex.NewTextBox()
        Me.NewLabel4 = New WelroDex.NewLabel()
        Me.nlchkReadReceipt = New WelroDex.NewCheckBox()
        Me.nltxtFromEmail = New WelroDex.NewTextBox()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.scClockingNote = New System.Windows.Forms.SplitContainer()
        Me.lvwNotes = New WelroDex.NewListView()
        Me.Info = New System.Windows.Forms.ColumnHeader()
        Me.NoteTopPanel = New System.Windows.Forms.Panel()
        Me.NewLabel11 = New WelroDex.NewLabel()
        Me.pnlclocknotesmsgarea = New System.Windows.Forms.Panel()
        Me.nlchkSendTomobiles = New WelroDex.NewCheckBox()
        Me.NewLabel8 = New WelroDex.NewLabel()
        Me.chkReqEmpConfirm = New WelroDex.NewCheckBox()
        Me.btneditclocknote = New WelroDex.NewButton()
        Me.NewLabel10 = New WelroDex.NewLabel()
        Me.dtClockNoteStart = New WelroDex.NewDateTimePicker()
        Me.btnNewNote = New WelroDex.NewButton()
        Me.btnDelNote = New WelroDex.NewButton()
        Me.NewLabel9 = New WelroDex.NewLabel()
        Me.dtClockNoteEnd = New WelroDex.NewDateTimePicker()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.txtclocknote = New System.Windows.Forms.TextBox()
        Me.pnlsportnotedesc = New System.Windows.Forms.Panel()
        Me.txtPortalNoteTitle = New WelroDex.NewTextBox()
        Me.NewLabel12 = New WelroDex.NewLabel()
        Me.nssMain = New ClientControls.ButtonListPanel()
        Me.nbtsend = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        CType(Me.scmain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scmain.Panel1.SuspendLayout()
        Me.scmain.Panel2.SuspendLayout()
        Me.scmain.SuspendLayout()
        CType(Me.nlGrdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlClockNotesTo.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlDepartments.SuspendLayout()
        CType(Me.MessagesSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MessagesSplitContainer.Panel1.SuspendLayout()
        Me.MessagesSplitContainer.Panel2.SuspendLayout()
        Me.MessagesSplitContainer.SuspendLayout()
        Me.pnlmsg.SuspendLayout()
        Me.nlPnlAttach.SuspendLayout()
        Me.pnlCosts.SuspendLayout()
        Me.pnlReplyTo.SuspendLayout()
        CType(Me.scClockingNote, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scClockingNote.Panel1.SuspendLayout()
        Me.scClockingNote.Panel2.SuspendLayout()
        Me.scClockingNote.SuspendLayout()
        Me.NoteTopPanel.SuspendLayout()
        Me.pnlclocknotesmsgarea.SuspendLayout()
        Me.pnlsportnotedesc.SuspendLayout()
        Me.SuspendLayout()
        '
        'scmain
        '
        Me.scmain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scmain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scmain.Location = New System.Drawing.Point(22, 127)
        Me.scmain.Name = "scmain"
        '
        'scmain.Panel1
        '
        Me.scmain.Panel1.Controls.Add(Me.nlGrdStaff)
        Me.scmain.Panel1.Controls.Add(Me.pnlClockNotesTo)
        Me.scmain.Panel1.Controls.Add(Me.pnlBottom)
        Me.scmain.Panel1.Controls.Add(Me.pnlDepartments)
        '
        'scmain.Panel2
        '
        Me.scmain.Panel2.Controls.Add(Me.MessagesSplitContainer)
        Me.scmain.Panel2.Controls.Add(Me.nssMain)
        Me.scmain.Size = New System.Drawing.Size(1224, 565)
        Me.scmain.SplitterDistance = 314
        Me.scmain.TabIndex = 88
        '
        'nlGrdStaff
        '
        Me.nlGrdStaff.BackColor = System.Drawing.Color.White
        Me.nlGrdStaff.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.nlGrdStaff.ColumnInfo = StringTable.StringTable.GetMessageText(865238)
        Me.nlGrdStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlGrdStaff.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlGrdStaff.Location = New System.Drawing.Point(0, 122)
        Me.nlGrdStaff.Name = "nlGrdStaff"
        Me.nlGrdStaff.Rows.DefaultSize = 22
        Me.nlGrdStaff.Rows.MinSize = 35
        Me.nlGrdStaff.Size = New System.Drawing.Size(314, 405)
        Me.nlGrdStaff.StyleInfo = resources.GetString("nlGrdStaff.StyleInfo")
        Me.nlGrdStaff.TabIndex = 87
        Me.nlGrdStaff.Tree.LineColor = System.Drawing.Color.Empty
        Me.nlGrdStaff.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'pnlClockNotesTo
        '
        Me.pnlClockNotesTo.Controls.Add(Me.rdNoteToDepartment)
        Me.pnlClockNotesTo.Controls.Add(Me.rdNoteToStaff)
        Me.pnlClockNotesTo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlClockNotesTo.Location = New System.Drawing.Point(0, 76)
        Me.pnlClockNotesTo.Name = "pnlClockNotesTo"
        Me.pnlClockNotesTo.Size = New System.Drawing.Size(314, 46)
        Me.pnlClockNotesTo.TabIndex = 88
        '
        'rdNoteToDepartment
        '
        Me.rdNoteToDepartment.AutoSize = True
        Me.rdNoteToDepartment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.rdNoteToDepartment.Highlight = False
        Me.rdNoteToDepartment.Location = New System.Drawing.Point(170, 7)
        Me.rdNoteToDepartment.Name = "rdNoteToDepartment"
        Me.rdNoteToDepartment.Size = New System.Drawing.Size(137, 33)
        Me.rdNoteToDepartment.TabIndex = 1
        Me.rdNoteToDepartment.Text = "To Department"
        Me.rdNoteToDepartment.UseVisualStyleBackColor = False
        '
        'rdNoteToStaff
        '
        Me.rdNoteToStaff.AutoSize = True
        Me.rdNoteToStaff.Checked = True
        Me.rdNoteToStaff.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.rdNoteToStaff.Highlight = False
        Me.rdNoteToStaff.Location = New System.Drawing.Point(21, 7)
        Me.rdNoteToStaff.Name = "rdNoteToStaff"
        Me.rdNoteToStaff.Size = New System.Drawing.Size(76, 33)
        Me.rdNoteToStaff.TabIndex = 0
        Me.rdNoteToStaff.TabStop = True
        Me.rdNoteToStaff.Text = "To Staff"
        Me.rdNoteToStaff.UseVisualStyleBackColor = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.nllblCount)
        Me.pnlBottom.Controls.Add(Me.nlchkSelAllorNone)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 527)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(314, 38)
        Me.pnlBottom.TabIndex = 4
        '
        'nllblCount
        '
        Me.nllblCount.AutoSize = True
        Me.nllblCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblCount.Location = New System.Drawing.Point(166, 8)
        Me.nllblCount.Name = "nllblCount"
        Me.nllblCount.Size = New System.Drawing.Size(80, 18)
        Me.nllblCount.TabIndex = 84
        Me.nllblCount.Text = "Email To:"
        '
        'nlchkSelAllorNone
        '
        Me.nlchkSelAllorNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlchkSelAllorNone.AutoSize = True
        Me.nlchkSelAllorNone.BackColor = System.Drawing.Color.Transparent
        Me.nlchkSelAllorNone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkSelAllorNone.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkSelAllorNone.Highlight = False
        Me.nlchkSelAllorNone.Location = New System.Drawing.Point(8, 2)
        Me.nlchkSelAllorNone.Name = "nlchkSelAllorNone"
        Me.nlchkSelAllorNone.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkSelAllorNone.Size = New System.Drawing.Size(151, 33)
        Me.nlchkSelAllorNone.TabIndex = 83
        Me.nlchkSelAllorNone.Text = StringTable.StringTable.GetMessageText(864636)
        Me.nlchkSelAllorNone.UseVisualStyleBackColor = False
        '
        'pnlDepartments
        '
        Me.pnlDepartments.Controls.Add(Me.NewLabel2)
        Me.pnlDepartments.Controls.Add(Me.cboDepartments)
        Me.pnlDepartments.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDepartments.Location = New System.Drawing.Point(0, 0)
        Me.pnlDepartments.Name = "pnlDepartments"
        Me.pnlDepartments.Size = New System.Drawing.Size(314, 76)
        Me.pnlDepartments.TabIndex = 3
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(5, 7)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(205, 18)
        Me.NewLabel2.TabIndex = 8
        Me.NewLabel2.Text = "Cost: $0.00 per SMS credit"
        '
        'cboDepartments
        '
        Me.cboDepartments.CheckBoxes = True
        Me.cboDepartments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDepartments.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboDepartments.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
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
        Me.cboDepartments.Text = StringTable.StringTable.GetMessageText(444080)
        Me.cboDepartments.TextDisplayPrefix = ""
        '
        'scmsgs
        '
        Me.MessagesSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessagesSplitContainer.Location = New System.Drawing.Point(0, 40)
        Me.MessagesSplitContainer.Name = "scmsgs"
        '
        'scmsgs.Panel1
        '
        Me.MessagesSplitContainer.Panel1.Controls.Add(Me.pnlmsg)
        Me.MessagesSplitContainer.Panel1.Controls.Add(Me.pnlCosts)
        Me.MessagesSplitContainer.Panel1.Controls.Add(Me.pnlReplyTo)
        '
        'scmsgs.Panel2
        '
        Me.MessagesSplitContainer.Panel2.Controls.Add(Me.scClockingNote)
        Me.MessagesSplitContainer.Size = New System.Drawing.Size(906, 525)
        Me.MessagesSplitContainer.SplitterDistance = 441
        Me.MessagesSplitContainer.TabIndex = 91
        '
        'pnlmsg
        '
        Me.pnlmsg.Controls.Add(Me.MessageBodyTextBox)
        Me.pnlmsg.Controls.Add(Me.NewLabel5)
        Me.pnlmsg.Controls.Add(Me.nlPnlAttach)
        Me.pnlmsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlmsg.Location = New System.Drawing.Point(0, 276)
        Me.pnlmsg.Name = "pnlmsg"
        Me.pnlmsg.Size = New System.Drawing.Size(441, 211)
        Me.pnlmsg.TabIndex = 88
        '
        'nltxtmsgbody
        '
        Me.MessageBodyTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessageBodyTextBox.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.MessageBodyTextBox.Location = New System.Drawing.Point(0, 18)
        Me.MessageBodyTextBox.Multiline = True
        Me.MessageBodyTextBox.Name = "nltxtmsgbody"
        Me.MessageBodyTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.MessageBodyTextBox.Size = New System.Drawing.Size(253, 193)
        Me.MessageBodyTextBox.TabIndex = 87
        '
        'NewLabel5
        '
        Me.NewLabel5.AutoSize = True
        Me.NewLabel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewLabel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel5.Location = New System.Drawing.Point(0, 0)
        Me.NewLabel5.Name = "NewLabel5"
        Me.NewLabel5.Size = New System.Drawing.Size(104, 18)
        Me.NewLabel5.TabIndex = 86
        Me.NewLabel5.Text = "Subject:"
        '
        'nlPnlAttach
        '
        Me.nlPnlAttach.Controls.Add(Me.NewLabel3)
        Me.nlPnlAttach.Controls.Add(Me.btnAddAttachment)
        Me.nlPnlAttach.Controls.Add(Me.PnlAttachments)
        Me.nlPnlAttach.Dock = System.Windows.Forms.DockStyle.Right
        Me.nlPnlAttach.Location = New System.Drawing.Point(253, 0)
        Me.nlPnlAttach.Name = "nlPnlAttach"
        Me.nlPnlAttach.Padding = New System.Windows.Forms.Padding(3)
        Me.nlPnlAttach.Size = New System.Drawing.Size(188, 211)
        Me.nlPnlAttach.TabIndex = 84
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(8, 8)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(142, 18)
        Me.NewLabel3.TabIndex = 80
        Me.NewLabel3.Text = "Select all or none"
        '
        'btnAddAttachment
        '
        Me.btnAddAttachment.FlatAppearance.BorderSize = 0
        Me.btnAddAttachment.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddAttachment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnAddAttachment.Highlight = True
        Me.btnAddAttachment.InvertBorder = True
        Me.btnAddAttachment.Location = New System.Drawing.Point(11, 36)
        Me.btnAddAttachment.Name = "btnAddAttachment"
        Me.btnAddAttachment.OverrideButtonColours = False
        Me.btnAddAttachment.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnAddAttachment.Size = New System.Drawing.Size(115, 33)
        Me.btnAddAttachment.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.btnAddAttachment.TabIndex = 79
        Me.btnAddAttachment.Text = StringTable.StringTable.GetMessageText(613586)
        Me.btnAddAttachment.UseVisualStyleBackColor = False
        Me.btnAddAttachment.VeryRound = False
        '
        'PnlAttachments
        '
        Me.PnlAttachments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlAttachments.AutoScroll = True
        Me.PnlAttachments.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlAttachments.Location = New System.Drawing.Point(3, 81)
        Me.PnlAttachments.Margin = New System.Windows.Forms.Padding(4)
        Me.PnlAttachments.Name = "PnlAttachments"
        Me.PnlAttachments.Size = New System.Drawing.Size(181, 122)
        Me.PnlAttachments.TabIndex = 36
        '
        'pnlCosts
        '
        Me.pnlCosts.Controls.Add(Me.lblTotCost)
        Me.pnlCosts.Controls.Add(Me.NewLabel7)
        Me.pnlCosts.Controls.Add(Me.lblMsgCount)
        Me.pnlCosts.Controls.Add(Me.NewLabel6)
        Me.pnlCosts.Controls.Add(Me.lblMsgLen)
        Me.pnlCosts.Controls.Add(Me.nllblSMS)
        Me.pnlCosts.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCosts.Location = New System.Drawing.Point(0, 487)
        Me.pnlCosts.Name = "pnlCosts"
        Me.pnlCosts.Size = New System.Drawing.Size(441, 38)
        Me.pnlCosts.TabIndex = 89
        '
        'lblTotCost
        '
        Me.lblTotCost.AutoSize = True
        Me.lblTotCost.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblTotCost.Location = New System.Drawing.Point(513, 9)
        Me.lblTotCost.Name = "lblTotCost"
        Me.lblTotCost.Size = New System.Drawing.Size(17, 18)
        Me.lblTotCost.TabIndex = 92
        Me.lblTotCost.Text = "$0"
        '
        'NewLabel7
        '
        Me.NewLabel7.AutoSize = True
        Me.NewLabel7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel7.Location = New System.Drawing.Point(426, 9)
        Me.NewLabel7.Name = "NewLabel7"
        Me.NewLabel7.Size = New System.Drawing.Size(78, 18)
        Me.NewLabel7.TabIndex = 91
        Me.NewLabel7.Text = "out of 160"
        '
        'lblMsgCount
        '
        Me.lblMsgCount.AutoSize = True
        Me.lblMsgCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblMsgCount.Location = New System.Drawing.Point(348, 9)
        Me.lblMsgCount.Name = "lblMsgCount"
        Me.lblMsgCount.Size = New System.Drawing.Size(17, 18)
        Me.lblMsgCount.TabIndex = 90
        Me.lblMsgCount.Text = "$0"
        '
        'NewLabel6
        '
        Me.NewLabel6.AutoSize = True
        Me.NewLabel6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel6.Location = New System.Drawing.Point(261, 9)
        Me.NewLabel6.Name = "NewLabel6"
        Me.NewLabel6.Size = New System.Drawing.Size(81, 18)
        Me.NewLabel6.TabIndex = 89
        Me.NewLabel6.Text = "Costs:"
        '
        'lblMsgLen
        '
        Me.lblMsgLen.AutoSize = True
        Me.lblMsgLen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblMsgLen.Location = New System.Drawing.Point(135, 9)
        Me.lblMsgLen.Name = "lblMsgLen"
        Me.lblMsgLen.Size = New System.Drawing.Size(95, 18)
        Me.lblMsgLen.TabIndex = 88
        Me.lblMsgLen.Text = "6 chars left"
        '
        'nllblSMS
        '
        Me.nllblSMS.AutoSize = True
        Me.nllblSMS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblSMS.Location = New System.Drawing.Point(9, 9)
        Me.nllblSMS.Name = "nllblSMS"
        Me.nllblSMS.Size = New System.Drawing.Size(120, 18)
        Me.nllblSMS.TabIndex = 87
        Me.nllblSMS.Text = "Sending as A SMS so limited to 160 chars at a time?"
        '
        'pnlReplyTo
        '
        Me.pnlReplyTo.Controls.Add(Me.NewLabel14)
        Me.pnlReplyTo.Controls.Add(Me.NewLabel13)
        Me.pnlReplyTo.Controls.Add(Me.rdBulkEmail)
        Me.pnlReplyTo.Controls.Add(Me.rdSingleEmail)
        Me.pnlReplyTo.Controls.Add(Me.nltxtEmailSubject)
        Me.pnlReplyTo.Controls.Add(Me.NewLabel4)
        Me.pnlReplyTo.Controls.Add(Me.nlchkReadReceipt)
        Me.pnlReplyTo.Controls.Add(Me.nltxtFromEmail)
        Me.pnlReplyTo.Controls.Add(Me.NewLabel1)
        Me.pnlReplyTo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlReplyTo.Location = New System.Drawing.Point(0, 0)
        Me.pnlReplyTo.Name = "pnlReplyTo"
        Me.pnlReplyTo.Size = New System.Drawing.Size(441, 276)
        Me.pnlReplyTo.TabIndex = 90
        '
        'NewLabel14
        '
        Me.NewLabel14.AutoSize = True
        Me.NewLabel14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel14.Location = New System.Drawing.Point(40, 220)
        Me.NewLabel14.Name = "NewLabel14"
        Me.NewLabel14.Size = New System.Drawing.Size(252, 18)
        Me.NewLabel14.TabIndex = 92
        Me.NewLabel14.Text = StringTable.StringTable.GetMessageText(885048)
        '
        'NewLabel13
        '
        Me.NewLabel13.AutoSize = True
        Me.NewLabel13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel13.Location = New System.Drawing.Point(40, 152)
        Me.NewLabel13.Name = "NewLabel13"
        Me.NewLabel13.Size = New System.Drawing.Size(144, 18)
        Me.NewLabel13.TabIndex = 91
        Me.NewLabel13.Text = """'s sent"
        '
        'rdBulkEmail
        '
        Me.rdBulkEmail.AutoSize = True
        Me.rdBulkEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.rdBulkEmail.Highlight = False
        Me.rdBulkEmail.Location = New System.Drawing.Point(12, 184)
        Me.rdBulkEmail.Name = "rdBulkEmail"
        Me.rdBulkEmail.Size = New System.Drawing.Size(267, 33)
        Me.rdBulkEmail.TabIndex = 90
        Me.rdBulkEmail.Text = "Bulk Email"
        Me.rdBulkEmail.UseVisualStyleBackColor = False
        '
        'rdSingleEmail
        '
        Me.rdSingleEmail.AutoSize = True
        Me.rdSingleEmail.Checked = True
        Me.rdSingleEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.rdSingleEmail.Highlight = False
        Me.rdSingleEmail.Location = New System.Drawing.Point(12, 116)
        Me.rdSingleEmail.Name = "rdSingleEmail"
        Me.rdSingleEmail.Size = New System.Drawing.Size(399, 33)
        Me.rdSingleEmail.TabIndex = 89
        Me.rdSingleEmail.TabStop = True
        Me.rdSingleEmail.Text = StringTable.StringTable.GetMessageText(885288)
        Me.rdSingleEmail.UseVisualStyleBackColor = False
        '
        'nltxtEmailSubject
        '
        Me.nltxtEmailSubject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nltxtEmailSubject.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtEmailSubject.EditMaskActual = Nothing
        Me.nltxtEmailSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtEmailSubject.HintText = ""
        Me.nltxtEmailSubject.Location = New System.Drawing.Point(76, 65)
        Me.nltxtEmailSubject.Multiline = True
        Me.nltxtEmailSubject.MultilineNewLook = False
        Me.nltxtEmailSubject.Name = "nltxtEmailSubject"
        Me.nltxtEmailSubject.ReadOnly = True
        Me.nltxtEmailSubject.ReadOnlyNewLook = False
        Me.nltxtEmailSubject.Size = New System.Drawing.Size(361, 33)
        Me.nltxtEmailSubject.TabIndex = 87
        Me.nltxtEmailSubject.TabStop = False
        Me.nltxtEmailSubject.UsePasswordChar = False
        '
        'NewLabel4
        '
        Me.NewLabel4.AutoSize = True
        Me.NewLabel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel4.Location = New System.Drawing.Point(3, 71)
        Me.NewLabel4.Name = "NewLabel4"
        Me.NewLabel4.Size = New System.Drawing.Size(60, 18)
        Me.NewLabel4.TabIndex = 86
        Me.NewLabel4.Text = "Notes  To:"
        '
        'nlchkReadReceipt
        '
        Me.nlchkReadReceipt.AutoSize = True
        Me.nlchkReadReceipt.BackColor = System.Drawing.Color.Transparent
        Me.nlchkReadReceipt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkReadReceipt.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkReadReceipt.Highlight = False
        Me.nlchkReadReceipt.Location = New System.Drawing.Point(356, 12)
        Me.nlchkReadReceipt.Name = "nlchkReadReceipt"
        Me.nlchkReadReceipt.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkReadReceipt.Size = New System.Drawing.Size(203, 33)
        Me.nlchkReadReceipt.TabIndex = 85
        Me.nlchkReadReceipt.Text = "Request Read Receipt:"
        Me.nlchkReadReceipt.UseVisualStyleBackColor = False
        '
        'nltxtFromEmail
        '
        Me.nltxtFromEmail.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtFromEmail.EditMaskActual = Nothing
        Me.nltxtFromEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtFromEmail.HintText = ""
        Me.nltxtFromEmail.Location = New System.Drawing.Point(76, 12)
        Me.nltxtFromEmail.Multiline = True
        Me.nltxtFromEmail.MultilineNewLook = False
        Me.nltxtFromEmail.Name = "nltxtFromEmail"
        Me.nltxtFromEmail.ReadOnly = True
        Me.nltxtFromEmail.ReadOnlyNewLook = False
        Me.nltxtFromEmail.Size = New System.Drawing.Size(253, 33)
        Me.nltxtFromEmail.TabIndex = 83
        Me.nltxtFromEmail.TabStop = False
        Me.nltxtFromEmail.UsePasswordChar = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(3, 18)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(67, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = StringTable.StringTable.GetMessageText(885428)
        '
        'scClockingNote
        '
        Me.scClockingNote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scClockingNote.Location = New System.Drawing.Point(0, 0)
        Me.scClockingNote.Name = "scClockingNote"
        Me.scClockingNote.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scClockingNote.Panel1
        '
        Me.scClockingNote.Panel1.Controls.Add(Me.lvwNotes)
        Me.scClockingNote.Panel1.Controls.Add(Me.NoteTopPanel)
        '
        'scClockingNote.Panel2
        '
        Me.scClockingNote.Panel2.Controls.Add(Me.pnlclocknotesmsgarea)
        Me.scClockingNote.Panel2.Controls.Add(Me.pnlsportnotedesc)
        Me.scClockingNote.Size = New System.Drawing.Size(461, 525)
        Me.scClockingNote.SplitterDistance = 207
        Me.scClockingNote.TabIndex = 0
        '
        'lvwNotes
        '
        Me.lvwNotes.AutoSizeColumns = True
        Me.lvwNotes.BackColor = System.Drawing.Color.White
        Me.lvwNotes.BackgroundImage = CType(resources.GetObject(StringTable.StringTable.GetMessageText(885480)), System.Drawing.Image)
        Me.lvwNotes.BackgroundImageTiled = True
        Me.lvwNotes.BorderColor = Nothing
        Me.lvwNotes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvwNotes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Info})
        Me.lvwNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lvwNotes.FontPaddingPoints = 8.0!
        Me.lvwNotes.ForceLeftAlign = True
        Me.lvwNotes.HideHeaders = False
        Me.lvwNotes.HideSelection = False
        Me.lvwNotes.Location = New System.Drawing.Point(0, 36)
        Me.lvwNotes.MultiSelect = False
        Me.lvwNotes.Name = "lvwNotes"
        Me.lvwNotes.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.lvwNotes.Size = New System.Drawing.Size(461, 171)
        Me.lvwNotes.TabIndex = 1
        Me.lvwNotes.TopBorderColor = Nothing
        Me.lvwNotes.UseCompatibleStateImageBehavior = False
        Me.lvwNotes.UseLast2CharsOfSubItemAsImageIndex = False
        Me.lvwNotes.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'Info
        '
        Me.Info.Text = ""
        Me.Info.Width = 461
        '
        'pnlnotetop
        '
        Me.NoteTopPanel.Controls.Add(Me.NewLabel11)
        Me.NoteTopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NoteTopPanel.Location = New System.Drawing.Point(0, 0)
        Me.NoteTopPanel.Name = "pnlnotetop"
        Me.NoteTopPanel.Size = New System.Drawing.Size(461, 36)
        Me.NoteTopPanel.TabIndex = 0
        '
        'NewLabel11
        '
        Me.NewLabel11.AutoSize = True
        Me.NewLabel11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel11.Location = New System.Drawing.Point(2, 1)
        Me.NewLabel11.Name = "NewLabel11"
        Me.NewLabel11.Size = New System.Drawing.Size(304, 18)
        Me.NewLabel11.TabIndex = 0
        Me.NewLabel11.Text = StringTable.StringTable.GetMessageText(885576)
        '
        'pnlclocknotesmsgarea
        '
        Me.pnlclocknotesmsgarea.Controls.Add(Me.nlchkSendTomobiles)
        Me.pnlclocknotesmsgarea.Controls.Add(Me.NewLabel8)
        Me.pnlclocknotesmsgarea.Controls.Add(Me.chkReqEmpConfirm)
        Me.pnlclocknotesmsgarea.Controls.Add(Me.btneditclocknote)
        Me.pnlclocknotesmsgarea.Controls.Add(Me.NewLabel10)
        Me.pnlclocknotesmsgarea.Controls.Add(Me.dtClockNoteStart)
        Me.pnlclocknotesmsgarea.Controls.Add(Me.btnNewNote)
        Me.pnlclocknotesmsgarea.Controls.Add(Me.btnDelNote)
        Me.pnlclocknotesmsgarea.Controls.Add(Me.NewLabel9)
        Me.pnlclocknotesmsgarea.Controls.Add(Me.dtClockNoteEnd)
        Me.pnlclocknotesmsgarea.Controls.Add(Me.txtNotes)
        Me.pnlclocknotesmsgarea.Controls.Add(Me.txtclocknote)
        Me.pnlclocknotesmsgarea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlclocknotesmsgarea.Location = New System.Drawing.Point(0, 65)
        Me.pnlclocknotesmsgarea.Name = "pnlclocknotesmsgarea"
        Me.pnlclocknotesmsgarea.Size = New System.Drawing.Size(461, 249)
        Me.pnlclocknotesmsgarea.TabIndex = 95
        '
        'nlchkSendTomobiles
        '
        Me.nlchkSendTomobiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlchkSendTomobiles.AutoSize = True
        Me.nlchkSendTomobiles.BackColor = System.Drawing.Color.Transparent
        Me.nlchkSendTomobiles.Checked = True
        Me.nlchkSendTomobiles.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkSendTomobiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkSendTomobiles.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkSendTomobiles.Highlight = False
        Me.nlchkSendTomobiles.Location = New System.Drawing.Point(117, 204)
        Me.nlchkSendTomobiles.Name = "nlchkSendTomobiles"
        Me.nlchkSendTomobiles.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkSendTomobiles.Size = New System.Drawing.Size(258, 33)
        Me.nlchkSendTomobiles.TabIndex = 94
        Me.nlchkSendTomobiles.Text = "Also send this email to mobile phone"
        Me.nlchkSendTomobiles.UseVisualStyleBackColor = False
        '
        'NewLabel8
        '
        Me.NewLabel8.AutoSize = True
        Me.NewLabel8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel8.Location = New System.Drawing.Point(3, 12)
        Me.NewLabel8.Name = "NewLabel8"
        Me.NewLabel8.Size = New System.Drawing.Size(125, 18)
        Me.NewLabel8.TabIndex = 81
        Me.NewLabel8.Text = "Email Subject:"
        '
        'chkReqEmpConfirm
        '
        Me.chkReqEmpConfirm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkReqEmpConfirm.AutoSize = True
        Me.chkReqEmpConfirm.BackColor = System.Drawing.Color.Transparent
        Me.chkReqEmpConfirm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkReqEmpConfirm.ForeColor = System.Drawing.Color.Transparent
        Me.chkReqEmpConfirm.Highlight = False
        Me.chkReqEmpConfirm.Location = New System.Drawing.Point(15, 204)
        Me.chkReqEmpConfirm.Name = "chkReqEmpConfirm"
        Me.chkReqEmpConfirm.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkReqEmpConfirm.Size = New System.Drawing.Size(311, 33)
        Me.chkReqEmpConfirm.TabIndex = 89
        Me.chkReqEmpConfirm.Text = StringTable.StringTable.GetMessageText(885884)
        Me.chkReqEmpConfirm.UseVisualStyleBackColor = False
        '
        'btneditclocknote
        '
        Me.btneditclocknote.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btneditclocknote.FlatAppearance.BorderSize = 0
        Me.btneditclocknote.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btneditclocknote.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btneditclocknote.Highlight = False
        Me.btneditclocknote.InvertBorder = True
        Me.btneditclocknote.Location = New System.Drawing.Point(343, 111)
        Me.btneditclocknote.Name = "btneditclocknote"
        Me.btneditclocknote.OverrideButtonColours = False
        Me.btneditclocknote.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btneditclocknote.Size = New System.Drawing.Size(115, 33)
        Me.btneditclocknote.Style = WelroDex.NewButton.NewButtonStyle.EDIT
        Me.btneditclocknote.TabIndex = 92
        Me.btneditclocknote.Text = StringTable.StringTable.GetMessageText(634488)
        Me.btneditclocknote.UseVisualStyleBackColor = False
        Me.btneditclocknote.VeryRound = False
        '
        'NewLabel10
        '
        Me.NewLabel10.AutoSize = True
        Me.NewLabel10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel10.Location = New System.Drawing.Point(12, 45)
        Me.NewLabel10.Name = "NewLabel10"
        Me.NewLabel10.Size = New System.Drawing.Size(104, 18)
        Me.NewLabel10.TabIndex = 87
        Me.NewLabel10.Text = "Subject:"
        '
        'dtClockNoteStart
        '
        Me.dtClockNoteStart.AllowBlank = False
        Me.dtClockNoteStart.AutoSize = True
        Me.dtClockNoteStart.FirstDayOfWeek = 7
        Me.dtClockNoteStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.dtClockNoteStart.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtClockNoteStart.Location = New System.Drawing.Point(117, 4)
        Me.dtClockNoteStart.MaximumSize = New System.Drawing.Size(145, 33)
        Me.dtClockNoteStart.MinimumSize = New System.Drawing.Size(145, 33)
        Me.dtClockNoteStart.Name = "dtClockNoteStart"
        Me.dtClockNoteStart.SetWidth = 130
        Me.dtClockNoteStart.Size = New System.Drawing.Size(145, 33)
        Me.dtClockNoteStart.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.dtClockNoteStart.TabIndex = 82
        Me.dtClockNoteStart.TabStop = False
        Me.dtClockNoteStart.UseExtendedDateFormat = False
        '
        'btnNewNote
        '
        Me.btnNewNote.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewNote.FlatAppearance.BorderSize = 0
        Me.btnNewNote.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNewNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnNewNote.Highlight = True
        Me.btnNewNote.InvertBorder = True
        Me.btnNewNote.Location = New System.Drawing.Point(343, 72)
        Me.btnNewNote.Name = "btnNewNote"
        Me.btnNewNote.OverrideButtonColours = False
        Me.btnNewNote.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnNewNote.Size = New System.Drawing.Size(115, 33)
        Me.btnNewNote.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.btnNewNote.TabIndex = 91
        Me.btnNewNote.Text = StringTable.StringTable.GetMessageText(886054)
        Me.btnNewNote.UseVisualStyleBackColor = False
        Me.btnNewNote.VeryRound = False
        '
        'btnDelNote
        '
        Me.btnDelNote.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelNote.FlatAppearance.BorderSize = 0
        Me.btnDelNote.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnDelNote.Highlight = False
        Me.btnDelNote.InvertBorder = True
        Me.btnDelNote.Location = New System.Drawing.Point(343, 167)
        Me.btnDelNote.Name = "btnDelNote"
        Me.btnDelNote.OverrideButtonColours = False
        Me.btnDelNote.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnDelNote.Size = New System.Drawing.Size(115, 33)
        Me.btnDelNote.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.btnDelNote.TabIndex = 90
        Me.btnDelNote.Text = StringTable.StringTable.GetMessageText(185458)
        Me.btnDelNote.UseVisualStyleBackColor = False
        Me.btnDelNote.VeryRound = False
        '
        'NewLabel9
        '
        Me.NewLabel9.AutoSize = True
        Me.NewLabel9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel9.Location = New System.Drawing.Point(268, 12)
        Me.NewLabel9.Name = "NewLabel9"
        Me.NewLabel9.Size = New System.Drawing.Size(40, 18)
        Me.NewLabel9.TabIndex = 83
        Me.NewLabel9.Text = "Notes"
        '
        'dtClockNoteEnd
        '
        Me.dtClockNoteEnd.AllowBlank = False
        Me.dtClockNoteEnd.AutoSize = True
        Me.dtClockNoteEnd.FirstDayOfWeek = 7
        Me.dtClockNoteEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.dtClockNoteEnd.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtClockNoteEnd.Location = New System.Drawing.Point(314, 4)
        Me.dtClockNoteEnd.MaximumSize = New System.Drawing.Size(145, 33)
        Me.dtClockNoteEnd.MinimumSize = New System.Drawing.Size(145, 33)
        Me.dtClockNoteEnd.Name = "dtClockNoteEnd"
        Me.dtClockNoteEnd.SetWidth = 130
        Me.dtClockNoteEnd.Size = New System.Drawing.Size(145, 33)
        Me.dtClockNoteEnd.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.dtClockNoteEnd.TabIndex = 84
        Me.dtClockNoteEnd.TabStop = False
        Me.dtClockNoteEnd.UseExtendedDateFormat = False
        '
        'txtNotes
        '
        Me.txtNotes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNotes.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtNotes.Location = New System.Drawing.Point(15, 72)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtNotes.Size = New System.Drawing.Size(322, 116)
        Me.txtNotes.TabIndex = 88
        '
        'txtclocknote
        '
        Me.txtclocknote.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtclocknote.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtclocknote.Location = New System.Drawing.Point(15, 72)
        Me.txtclocknote.Multiline = True
        Me.txtclocknote.Name = "txtclocknote"
        Me.txtclocknote.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtclocknote.Size = New System.Drawing.Size(322, 116)
        Me.txtclocknote.TabIndex = 93
        '
        'pnlsportnotedesc
        '
        Me.pnlsportnotedesc.Controls.Add(Me.txtPortalNoteTitle)
        Me.pnlsportnotedesc.Controls.Add(Me.NewLabel12)
        Me.pnlsportnotedesc.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlsportnotedesc.Location = New System.Drawing.Point(0, 0)
        Me.pnlsportnotedesc.Name = "pnlsportnotedesc"
        Me.pnlsportnotedesc.Size = New System.Drawing.Size(461, 65)
        Me.pnlsportnotedesc.TabIndex = 94
        '
        'txtPortalNoteTitle
        '
        Me.txtPortalNoteTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPortalNoteTitle.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPortalNoteTitle.EditMaskActual = Nothing
        Me.txtPortalNoteTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtPortalNoteTitle.HintText = ""
        Me.txtPortalNoteTitle.Location = New System.Drawing.Point(77, 15)
        Me.txtPortalNoteTitle.Multiline = True
        Me.txtPortalNoteTitle.MultilineNewLook = False
        Me.txtPortalNoteTitle.Name = "txtPortalNoteTitle"
        Me.txtPortalNoteTitle.ReadOnly = True
        Me.txtPortalNoteTitle.ReadOnlyNewLook = False
        Me.txtPortalNoteTitle.Size = New System.Drawing.Size(364, 33)
        Me.txtPortalNoteTitle.TabIndex = 89
        Me.txtPortalNoteTitle.TabStop = False
        Me.txtPortalNoteTitle.UsePasswordChar = False
        '
        'NewLabel12
        '
        Me.NewLabel12.AutoSize = True
        Me.NewLabel12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel12.Location = New System.Drawing.Point(4, 21)
        Me.NewLabel12.Name = "NewLabel12"
        Me.NewLabel12.Size = New System.Drawing.Size(60, 18)
        Me.NewLabel12.TabIndex = 88
        Me.NewLabel12.Text = "Notes  To:"
        '
        'nssMain
        '
        Me.nssMain.SetAllowWrap(False)
        Me.nssMain.BackColor = System.Drawing.Color.White
        Me.nssMain.SetGapSize(3)
        Me.nssMain.SetButtonWidthValue(160)
        Me.nssMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.nssMain.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nssMain.SetSearchText(Nothing)
        Me.nssMain.Items = CType(resources.GetObject(StringTable.StringTable.GetMessageText(856690)), System.Collections.Generic.List(Of String))
        Me.nssMain.Location = New System.Drawing.Point(0, 0)
        Me.nssMain.Margin = New System.Windows.Forms.Padding(4)
        Me.nssMain.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.nssMain.MinimumSize = New System.Drawing.Size(375, 40)
        Me.nssMain.Name = "nssMain"
        Me.nssMain.SetFontSize(9.749999!)
        Me.nssMain.SetButtonWidth(160)
        Me.nssMain.SelectedIndex = 0
        Me.nssMain.Size = New System.Drawing.Size(906, 40)
        Me.nssMain.TabIndex = 87
        '
        'nbtsend
        '
        Me.nbtsend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtsend.FlatAppearance.BorderSize = 0
        Me.nbtsend.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtsend.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtsend.Highlight = True
        Me.nbtsend.InvertBorder = True
        Me.nbtsend.Location = New System.Drawing.Point(1109, 717)
        Me.nbtsend.Name = "nbtsend"
        Me.nbtsend.OverrideButtonColours = False
        Me.nbtsend.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtsend.Size = New System.Drawing.Size(115, 33)
        Me.nbtsend.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtsend.TabIndex = 90
        Me.nbtsend.Text = "Send"
        Me.nbtsend.UseVisualStyleBackColor = False
        Me.nbtsend.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(988, 717)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 89
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.ForeColor = System.Drawing.Color.Black
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(StringTable.StringTable.GetMessageText(443266)), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1246, 95)
        Me.NewTitleBar1.TabIndex = 86
        Me.NewTitleBar1.Text = StringTable.StringTable.GetMessageText(879090)
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'frmNewLookMessageCentre
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1252, 768)
        Me.Controls.Add(Me.nbtsend)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.scmain)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 145)
        Me.Name = "frmNewLookMessageCentre"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookMessageCentre"
        Me.scmain.Panel1.ResumeLayout(False)
        Me.scmain.Panel2.ResumeLayout(False)
        CType(Me.scmain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scmain.ResumeLayout(False)
        CType(Me.nlGrdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlClockNotesTo.ResumeLayout(False)
        Me.pnlClockNotesTo.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        Me.pnlDepartments.ResumeLayout(False)
        Me.pnlDepartments.PerformLayout()
        Me.MessagesSplitContainer.Panel1.ResumeLayout(False)
        Me.MessagesSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.MessagesSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MessagesSplitContainer.ResumeLayout(False)
        Me.pnlmsg.ResumeLayout(False)
        Me.pnlmsg.PerformLayout()
        Me.nlPnlAttach.ResumeLayout(False)
        Me.nlPnlAttach.PerformLayout()
        Me.pnlCosts.ResumeLayout(False)
        Me.pnlCosts.PerformLayout()
        Me.pnlReplyTo.ResumeLayout(False)
        Me.pnlReplyTo.PerformLayout()
        Me.scClockingNote.Panel1.ResumeLayout(False)
        Me.scClockingNote.Panel2.ResumeLayout(False)
        CType(Me.scClockingNote, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scClockingNote.ResumeLayout(False)
        Me.NoteTopPanel.ResumeLayout(False)
        Me.NoteTopPanel.PerformLayout()
        Me.pnlclocknotesmsgarea.ResumeLayout(False)
        Me.pnlclocknotesmsgarea.PerformLayout()
        Me.pnlsportnotedesc.ResumeLayout(False)
        Me.pnlsportnotedesc.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
