Namespace WelroDex
Partial Friend Class uctWelcome
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uctWelcome))
        Me.grpRotate = New System.Windows.Forms.GroupBox()
        Me.btnRot_12 = New System.Windows.Forms.Button()
        Me.btnRot_11 = New System.Windows.Forms.Button()
        Me.btnRot_10 = New System.Windows.Forms.Button()
        Me.btnRot_9 = New System.Windows.Forms.Button()
        Me.btnRot_8 = New System.Windows.Forms.Button()
        Me.btnRot_7 = New System.Windows.Forms.Button()
        Me.btnRot_6 = New System.Windows.Forms.Button()
        Me.btnRot_5 = New System.Windows.Forms.Button()
        Me.btnRot_4 = New System.Windows.Forms.Button()
        Me.btnRot_3 = New System.Windows.Forms.Button()
        Me.btnRot_2 = New System.Windows.Forms.Button()
        Me.btnRot_1 = New System.Windows.Forms.Button()
        Me.grpTemplate = New System.Windows.Forms.GroupBox()
        Me.WelcomeButton1 = New System.Windows.Forms.Button()
        Me.WelcomeButton2 = New System.Windows.Forms.Button()
        Me.WelcomeButton3 = New System.Windows.Forms.Button()
        Me.WelcomeButton4 = New System.Windows.Forms.Button()
        Me.btnTpl_12 = New System.Windows.Forms.Button()
        Me.btnTpl_11 = New System.Windows.Forms.Button()
        Me.btnTpl_10 = New System.Windows.Forms.Button()
        Me.btnTpl_9 = New System.Windows.Forms.Button()
        Me.btnTpl_8 = New System.Windows.Forms.Button()
        Me.btnTpl_7 = New System.Windows.Forms.Button()
        Me.btnTpl_6 = New System.Windows.Forms.Button()
        Me.btnTpl_5 = New System.Windows.Forms.Button()
        Me.btnTpl_4 = New System.Windows.Forms.Button()
        Me.btnTpl_3 = New System.Windows.Forms.Button()
        Me.btnTpl_2 = New System.Windows.Forms.Button()
        Me.btnTpl_1 = New System.Windows.Forms.Button()
        Me.picBG = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.picOpen = New System.Windows.Forms.PictureBox()
        Me.picClosed = New System.Windows.Forms.PictureBox()
        Me.picHelpdesk = New System.Windows.Forms.PictureBox()
        Me.lblNo2 = New System.Windows.Forms.Label()
        Me.lblNo1 = New System.Windows.Forms.Label()
        Me.lnkEmail = New System.Windows.Forms.LinkLabel()
        Me.pnlHelpdesk = New System.Windows.Forms.Panel()
        Me.lnkWeb = New System.Windows.Forms.LinkLabel()
        Me.lblPubHols = New System.Windows.Forms.Label()
        Me.pbNewimg = New System.Windows.Forms.PictureBox()
        Me.uctwelcome_tooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.UCTWelcomeSwitchSites = New System.Windows.Forms.ComboBox()
        Me.grpRotate.SuspendLayout()
        Me.grpTemplate.SuspendLayout()
        CType(Me.picBG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picOpen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picClosed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picHelpdesk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHelpdesk.SuspendLayout()
        CType(Me.pbNewimg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpRotate
        '
        Me.grpRotate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpRotate.Controls.Add(Me.btnRot_12)
        Me.grpRotate.Controls.Add(Me.btnRot_11)
        Me.grpRotate.Controls.Add(Me.btnRot_10)
        Me.grpRotate.Controls.Add(Me.btnRot_9)
        Me.grpRotate.Controls.Add(Me.btnRot_8)
        Me.grpRotate.Controls.Add(Me.btnRot_7)
        Me.grpRotate.Controls.Add(Me.btnRot_6)
        Me.grpRotate.Controls.Add(Me.btnRot_5)
        Me.grpRotate.Controls.Add(Me.btnRot_4)
        Me.grpRotate.Controls.Add(Me.btnRot_3)
        Me.grpRotate.Controls.Add(Me.btnRot_2)
        Me.grpRotate.Controls.Add(Me.btnRot_1)
        Me.grpRotate.Location = New System.Drawing.Point(556, 3)
        Me.grpRotate.Name = CStr(GetResourceString(1010600))
        Me.grpRotate.Size = New System.Drawing.Size(185, 248)
        Me.grpRotate.TabIndex = 0
        Me.grpRotate.TabStop = False
        Me.grpRotate.Text = StringResources2.StringTable.GetMessageText(1010622)
        '
        'btnRot_12
        '
        Me.btnRot_12.Location = New System.Drawing.Point(96, 204)
        Me.btnRot_12.Name = "btnRot_12"
        Me.btnRot_12.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_12.TabIndex = 12
        Me.btnRot_12.Tag = GetResourceString(210460)
        Me.btnRot_12.Text = StringResources2.StringTable.GetMessageText(1010680)
        Me.btnRot_12.UseVisualStyleBackColor = True
        '
        'btnRot_11
        '
        Me.btnRot_11.Location = New System.Drawing.Point(96, 167)
        Me.btnRot_11.Name = "btnRot_11"
        Me.btnRot_11.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_11.TabIndex = 11
        Me.btnRot_11.Tag = GetResourceString(270880)
        Me.btnRot_11.Text = CStr(GetResourceString(1010720))
        Me.btnRot_11.UseVisualStyleBackColor = True
        '
        'btnRot_10
        '
        Me.btnRot_10.Location = New System.Drawing.Point(96, 130)
        Me.btnRot_10.Name = "btnRot_10"
        Me.btnRot_10.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_10.TabIndex = 10
        Me.btnRot_10.Tag = GetResourceString(221934)
        Me.btnRot_10.Text = CStr(GetResourceString(1010760))
        Me.btnRot_10.UseVisualStyleBackColor = True
        '
        'btnRot_9
        '
        Me.btnRot_9.Location = New System.Drawing.Point(96, 93)
        Me.btnRot_9.Name = "btnRot_9"
        Me.btnRot_9.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_9.TabIndex = 9
        Me.btnRot_9.Tag = GetResourceString(743892)
        Me.btnRot_9.Text = StringResources2.StringTable.GetMessageText(1010798)
        Me.btnRot_9.UseVisualStyleBackColor = True
        '
        'btnRot_8
        '
        Me.btnRot_8.Location = New System.Drawing.Point(96, 56)
        Me.btnRot_8.Name = "btnRot_8"
        Me.btnRot_8.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_8.TabIndex = 8
        Me.btnRot_8.Tag = GetResourceString(743886)
        Me.btnRot_8.Text = CStr(GetResourceString(1010834))
        Me.btnRot_8.UseVisualStyleBackColor = True
        '
        'btnRot_7
        '
        Me.btnRot_7.Location = New System.Drawing.Point(96, 19)
        Me.btnRot_7.Name = "btnRot_7"
        Me.btnRot_7.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_7.TabIndex = 7
        Me.btnRot_7.Tag = StringResources2.StringTable.GetMessageText(50816)
        Me.btnRot_7.Text = CStr(GetResourceString(1010870))
        Me.btnRot_7.UseVisualStyleBackColor = True
        '
        'btnRot_6
        '
        Me.btnRot_6.Location = New System.Drawing.Point(6, 204)
        Me.btnRot_6.Name = "btnRot_6"
        Me.btnRot_6.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_6.TabIndex = 6
        Me.btnRot_6.Tag = GetResourceString(50830)
        Me.btnRot_6.Text = CStr(GetResourceString(1010906))
        Me.btnRot_6.UseVisualStyleBackColor = True
        '
        'btnRot_5
        '
        Me.btnRot_5.Location = New System.Drawing.Point(6, 167)
        Me.btnRot_5.Name = "btnRot_5"
        Me.btnRot_5.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_5.TabIndex = 5
        Me.btnRot_5.Tag = StringResources2.StringTable.GetMessageText(189856)
        Me.btnRot_5.Text = StringResources2.StringTable.GetMessageText(1010942)
        Me.btnRot_5.UseVisualStyleBackColor = True
        '
        'btnRot_4
        '
        Me.btnRot_4.Location = New System.Drawing.Point(6, 130)
        Me.btnRot_4.Name = "btnRot_4"
        Me.btnRot_4.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_4.TabIndex = 4
        Me.btnRot_4.Tag = StringResources2.StringTable.GetMessageText(313758)
        Me.btnRot_4.Text = CStr(GetResourceString(1010978))
        Me.btnRot_4.UseVisualStyleBackColor = True
        '
        'btnRot_3
        '
        Me.btnRot_3.Location = New System.Drawing.Point(6, 93)
        Me.btnRot_3.Name = "btnRot_3"
        Me.btnRot_3.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_3.TabIndex = 3
        Me.btnRot_3.Tag = StringResources2.StringTable.GetMessageText(189850)
        Me.btnRot_3.Text = CStr(GetResourceString(1011014))
        Me.btnRot_3.UseVisualStyleBackColor = True
        '
        'btnRot_2
        '
        Me.btnRot_2.Location = New System.Drawing.Point(6, 56)
        Me.btnRot_2.Name = "btnRot_2"
        Me.btnRot_2.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_2.TabIndex = 2
        Me.btnRot_2.Tag = StringResources2.StringTable.GetMessageText(80294)
        Me.btnRot_2.Text = CStr(GetResourceString(235862))
        Me.btnRot_2.UseVisualStyleBackColor = True
        '
        'btnRot_1
        '
        Me.btnRot_1.Location = New System.Drawing.Point(6, 19)
        Me.btnRot_1.Name = "btnRot_1"
        Me.btnRot_1.Size = New System.Drawing.Size(84, 31)
        Me.btnRot_1.TabIndex = 0
        Me.btnRot_1.Tag = GetResourceString(50742)
        Me.btnRot_1.Text = CStr(GetResourceString(235826))
        Me.btnRot_1.UseVisualStyleBackColor = True
        '
        'grpTemplate
        '
        Me.grpTemplate.Controls.Add(Me.WelcomeButton1)
        Me.grpTemplate.Controls.Add(Me.WelcomeButton2)
        Me.grpTemplate.Controls.Add(Me.WelcomeButton3)
        Me.grpTemplate.Controls.Add(Me.WelcomeButton4)
        Me.grpTemplate.Controls.Add(Me.btnTpl_12)
        Me.grpTemplate.Controls.Add(Me.btnTpl_11)
        Me.grpTemplate.Controls.Add(Me.btnTpl_10)
        Me.grpTemplate.Controls.Add(Me.btnTpl_9)
        Me.grpTemplate.Controls.Add(Me.btnTpl_8)
        Me.grpTemplate.Controls.Add(Me.btnTpl_7)
        Me.grpTemplate.Controls.Add(Me.btnTpl_6)
        Me.grpTemplate.Controls.Add(Me.btnTpl_5)
        Me.grpTemplate.Controls.Add(Me.btnTpl_4)
        Me.grpTemplate.Controls.Add(Me.btnTpl_3)
        Me.grpTemplate.Controls.Add(Me.btnTpl_2)
        Me.grpTemplate.Controls.Add(Me.btnTpl_1)
        Me.grpTemplate.Location = New System.Drawing.Point(3, 3)
        Me.grpTemplate.Name = CStr(GetResourceString(763708))
        Me.grpTemplate.Size = New System.Drawing.Size(185, 325)
        Me.grpTemplate.TabIndex = 1
        Me.grpTemplate.TabStop = False
        Me.grpTemplate.Text = StringResources2.StringTable.GetMessageText(37646)
        '
        'WelcomeButton1
        '
        Me.WelcomeButton1.Location = New System.Drawing.Point(96, 276)
        Me.WelcomeButton1.Name = "btnTpl_16"
        Me.WelcomeButton1.Size = New System.Drawing.Size(84, 31)
        Me.WelcomeButton1.TabIndex = 16
        Me.WelcomeButton1.Tag = StringResources2.StringTable.GetMessageText(210460)
        Me.WelcomeButton1.Text = CStr(GetResourceString(1011092))
        Me.WelcomeButton1.UseVisualStyleBackColor = True
        '
        'WelcomeButton2
        '
        Me.WelcomeButton2.Location = New System.Drawing.Point(96, 239)
        Me.WelcomeButton2.Name = "btnTpl_15"
        Me.WelcomeButton2.Size = New System.Drawing.Size(84, 31)
        Me.WelcomeButton2.TabIndex = 15
        Me.WelcomeButton2.Tag = StringResources2.StringTable.GetMessageText(210460)
        Me.WelcomeButton2.Text = CStr(GetResourceString(1011132))
        Me.WelcomeButton2.UseVisualStyleBackColor = True
        '
        'WelcomeButton3
        '
        Me.WelcomeButton3.Location = New System.Drawing.Point(96, 204)
        Me.WelcomeButton3.Name = "btnTpl_14"
        Me.WelcomeButton3.Size = New System.Drawing.Size(84, 31)
        Me.WelcomeButton3.TabIndex = 14
        Me.WelcomeButton3.Tag = GetResourceString(210460)
        Me.WelcomeButton3.Text = CStr(GetResourceString(1011172))
        Me.WelcomeButton3.UseVisualStyleBackColor = True
        '
        'WelcomeButton4
        '
        Me.WelcomeButton4.Location = New System.Drawing.Point(96, 167)
        Me.WelcomeButton4.Name = "btnTpl_13"
        Me.WelcomeButton4.Size = New System.Drawing.Size(84, 31)
        Me.WelcomeButton4.TabIndex = 13
        Me.WelcomeButton4.Tag = GetResourceString(210460)
        Me.WelcomeButton4.Text = StringResources2.StringTable.GetMessageText(1011212)
        Me.WelcomeButton4.UseVisualStyleBackColor = True
        '
        'btnTpl_12
        '
        Me.btnTpl_12.Location = New System.Drawing.Point(96, 130)
        Me.btnTpl_12.Name = "btnTpl_12"
        Me.btnTpl_12.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_12.TabIndex = 12
        Me.btnTpl_12.Tag = GetResourceString(210460)
        Me.btnTpl_12.Text = CStr(GetResourceString(1010680))
        Me.btnTpl_12.UseVisualStyleBackColor = True
        '
        'btnTpl_11
        '
        Me.btnTpl_11.Location = New System.Drawing.Point(96, 93)
        Me.btnTpl_11.Name = "btnTpl_11"
        Me.btnTpl_11.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_11.TabIndex = 11
        Me.btnTpl_11.Tag = StringResources2.StringTable.GetMessageText(270880)
        Me.btnTpl_11.Text = StringResources2.StringTable.GetMessageText(1010720)
        Me.btnTpl_11.UseVisualStyleBackColor = True
        '
        'btnTpl_10
        '
        Me.btnTpl_10.Location = New System.Drawing.Point(96, 56)
        Me.btnTpl_10.Name = "btnTpl_10"
        Me.btnTpl_10.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_10.TabIndex = 10
        Me.btnTpl_10.Tag = StringResources2.StringTable.GetMessageText(221934)
        Me.btnTpl_10.Text = CStr(GetResourceString(1010760))
        Me.btnTpl_10.UseVisualStyleBackColor = True
        '
        'btnTpl_9
        '
        Me.btnTpl_9.Location = New System.Drawing.Point(96, 19)
        Me.btnTpl_9.Name = "btnTpl_9"
        Me.btnTpl_9.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_9.TabIndex = 9
        Me.btnTpl_9.Tag = GetResourceString(743892)
        Me.btnTpl_9.Text = CStr(GetResourceString(1010798))
        Me.btnTpl_9.UseVisualStyleBackColor = True
        '
        'btnTpl_8
        '
        Me.btnTpl_8.Location = New System.Drawing.Point(6, 276)
        Me.btnTpl_8.Name = "btnTpl_8"
        Me.btnTpl_8.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_8.TabIndex = 8
        Me.btnTpl_8.Tag = GetResourceString(743886)
        Me.btnTpl_8.Text = CStr(GetResourceString(1010834))
        Me.btnTpl_8.UseVisualStyleBackColor = True
        '
        'btnTpl_7
        '
        Me.btnTpl_7.Location = New System.Drawing.Point(6, 239)
        Me.btnTpl_7.Name = "btnTpl_7"
        Me.btnTpl_7.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_7.TabIndex = 7
        Me.btnTpl_7.Tag = GetResourceString(50816)
        Me.btnTpl_7.Text = StringResources2.StringTable.GetMessageText(1010870)
        Me.btnTpl_7.UseVisualStyleBackColor = True
        '
        'btnTpl_6
        '
        Me.btnTpl_6.Location = New System.Drawing.Point(6, 204)
        Me.btnTpl_6.Name = "btnTpl_6"
        Me.btnTpl_6.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_6.TabIndex = 6
        Me.btnTpl_6.Tag = GetResourceString(50830)
        Me.btnTpl_6.Text = StringResources2.StringTable.GetMessageText(1010906)
        Me.btnTpl_6.UseVisualStyleBackColor = True
        '
        'btnTpl_5
        '
        Me.btnTpl_5.Location = New System.Drawing.Point(6, 167)
        Me.btnTpl_5.Name = "btnTpl_5"
        Me.btnTpl_5.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_5.TabIndex = 5
        Me.btnTpl_5.Tag = GetResourceString(189856)
        Me.btnTpl_5.Text = CStr(GetResourceString(1010942))
        Me.btnTpl_5.UseVisualStyleBackColor = True
        '
        'btnTpl_4
        '
        Me.btnTpl_4.Location = New System.Drawing.Point(6, 130)
        Me.btnTpl_4.Name = "btnTpl_4"
        Me.btnTpl_4.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_4.TabIndex = 4
        Me.btnTpl_4.Tag = GetResourceString(313758)
        Me.btnTpl_4.Text = CStr(GetResourceString(1010978))
        Me.btnTpl_4.UseVisualStyleBackColor = True
        '
        'btnTpl_3
        '
        Me.btnTpl_3.Location = New System.Drawing.Point(6, 93)
        Me.btnTpl_3.Name = "btnTpl_3"
        Me.btnTpl_3.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_3.TabIndex = 3
        Me.btnTpl_3.Tag = GetResourceString(189850)
        Me.btnTpl_3.Text = CStr(GetResourceString(1011014))
        Me.btnTpl_3.UseVisualStyleBackColor = True
        '
        'btnTpl_2
        '
        Me.btnTpl_2.Location = New System.Drawing.Point(6, 56)
        Me.btnTpl_2.Name = "btnTpl_2"
        Me.btnTpl_2.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_2.TabIndex = 2
        Me.btnTpl_2.Tag = StringResources2.StringTable.GetMessageText(80294)
        Me.btnTpl_2.Text = StringResources2.StringTable.GetMessageText(235862)
        Me.btnTpl_2.UseVisualStyleBackColor = True
        '
        'btnTpl_1
        '
        Me.btnTpl_1.Location = New System.Drawing.Point(6, 19)
        Me.btnTpl_1.Name = "btnTpl_1"
        Me.btnTpl_1.Size = New System.Drawing.Size(84, 31)
        Me.btnTpl_1.TabIndex = 0
        Me.btnTpl_1.Tag = StringResources2.StringTable.GetMessageText(50742)
        Me.btnTpl_1.Text = CStr(GetResourceString(235826))
        Me.btnTpl_1.UseVisualStyleBackColor = True
        '
        'picBG
        '
        Me.picBG.BackgroundImage = CType(resources.GetObject(StringResources2.StringTable.GetMessageText(1011476)), System.Drawing.Image)
        Me.picBG.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picBG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picBG.Location = New System.Drawing.Point(0, 0)
        Me.picBG.Name = "picBG"
        Me.picBG.Size = New System.Drawing.Size(744, 548)
        Me.picBG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picBG.TabIndex = 131
        Me.picBG.TabStop = False
        Me.picBG.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font(CStr(GetResourceString(213860)), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(2, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 31)
        Me.Label1.TabIndex = 133
        Me.Label1.Text = CStr(GetResourceString(1011536))
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picOpen
        '
        Me.picOpen.Image = CType(resources.GetObject(CStr(GetResourceString(1011582))), System.Drawing.Image)
        Me.picOpen.Location = New System.Drawing.Point(77, 11)
        Me.picOpen.Name = "picOpen"
        Me.picOpen.Size = New System.Drawing.Size(65, 34)
        Me.picOpen.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picOpen.TabIndex = 136
        Me.picOpen.TabStop = False
        Me.picOpen.Visible = False
        '
        'picClosed
        '
        Me.picClosed.Image = CType(resources.GetObject(CStr(GetResourceString(1011630))), System.Drawing.Image)
        Me.picClosed.Location = New System.Drawing.Point(77, 51)
        Me.picClosed.Name = "picClosed"
        Me.picClosed.Size = New System.Drawing.Size(65, 34)
        Me.picClosed.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picClosed.TabIndex = 137
        Me.picClosed.TabStop = False
        Me.picClosed.Visible = False
        '
        'picHelpdesk
        '
        Me.picHelpdesk.Location = New System.Drawing.Point(16, 38)
        Me.picHelpdesk.Name = "picHelpdesk"
        Me.picHelpdesk.Size = New System.Drawing.Size(65, 34)
        Me.picHelpdesk.TabIndex = 138
        Me.picHelpdesk.TabStop = False
        '
        'lblNo2
        '
        Me.lblNo2.AutoSize = True
        Me.lblNo2.Font = New System.Drawing.Font(CStr(GetResourceString(213860)), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNo2.ForeColor = System.Drawing.Color.Red
        Me.lblNo2.Location = New System.Drawing.Point(3, 160)
        Me.lblNo2.Name = "lblNo2"
        Me.lblNo2.Size = New System.Drawing.Size(93, 26)
        Me.lblNo2.TabIndex = 140
        Me.lblNo2.Text = CStr(GetResourceString(40806))
        '
        'lblNo1
        '
        Me.lblNo1.AutoSize = True
        Me.lblNo1.Font = New System.Drawing.Font(CStr(GetResourceString(213860)), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNo1.ForeColor = System.Drawing.Color.Red
        Me.lblNo1.Location = New System.Drawing.Point(3, 127)
        Me.lblNo1.Name = "lblNo1"
        Me.lblNo1.Size = New System.Drawing.Size(93, 26)
        Me.lblNo1.TabIndex = 141
        Me.lblNo1.Text = CStr(GetResourceString(40756))
        '
        'lnkEmail
        '
        Me.lnkEmail.Location = New System.Drawing.Point(3, 195)
        Me.lnkEmail.Name = "lnkEmail"
        Me.lnkEmail.Size = New System.Drawing.Size(92, 31)
        Me.lnkEmail.TabIndex = 142
        Me.lnkEmail.TabStop = True
        Me.lnkEmail.Text = CStr(GetResourceString(1011744))
        '
        'pnlHelpdesk
        '
        Me.pnlHelpdesk.BackColor = System.Drawing.Color.White
        Me.pnlHelpdesk.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHelpdesk.Controls.Add(Me.lnkWeb)
        Me.pnlHelpdesk.Controls.Add(Me.lblPubHols)
        Me.pnlHelpdesk.Controls.Add(Me.lnkEmail)
        Me.pnlHelpdesk.Controls.Add(Me.lblNo1)
        Me.pnlHelpdesk.Controls.Add(Me.lblNo2)
        Me.pnlHelpdesk.Controls.Add(Me.picHelpdesk)
        Me.pnlHelpdesk.Controls.Add(Me.picClosed)
        Me.pnlHelpdesk.Controls.Add(Me.picOpen)
        Me.pnlHelpdesk.Controls.Add(Me.Label1)
        Me.pnlHelpdesk.Location = New System.Drawing.Point(194, 46)
        Me.pnlHelpdesk.Name = "pnlHelpdesk"
        Me.pnlHelpdesk.Size = New System.Drawing.Size(99, 260)
        Me.pnlHelpdesk.TabIndex = 143
        '
        'lnkWeb
        '
        Me.lnkWeb.LinkColor = System.Drawing.Color.FromArgb(0, 64, 0)
        Me.lnkWeb.Location = New System.Drawing.Point(3, 226)
        Me.lnkWeb.Name = "lnkWeb"
        Me.lnkWeb.Size = New System.Drawing.Size(92, 31)
        Me.lnkWeb.TabIndex = 144
        Me.lnkWeb.TabStop = True
        Me.lnkWeb.Text = StringResources2.StringTable.GetMessageText(1011814)
        '
        'lblPubHols
        '
        Me.lblPubHols.Font = New System.Drawing.Font(CStr(GetResourceString(213860)), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPubHols.ForeColor = System.Drawing.Color.Red
        Me.lblPubHols.Location = New System.Drawing.Point(-2, 75)
        Me.lblPubHols.Name = "lblPubHols"
        Me.lblPubHols.Size = New System.Drawing.Size(100, 45)
        Me.lblPubHols.TabIndex = 143
        Me.lblPubHols.Text = CStr(GetResourceString(38896))
        Me.lblPubHols.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pbNewimg
        '
        Me.pbNewimg.Image = CType(resources.GetObject(StringResources2.StringTable.GetMessageText(1011870)), System.Drawing.Image)
        Me.pbNewimg.Location = New System.Drawing.Point(9, 368)
        Me.pbNewimg.Name = "pbNewimg"
        Me.pbNewimg.Size = New System.Drawing.Size(100, 50)
        Me.pbNewimg.TabIndex = 144
        Me.pbNewimg.TabStop = False
        Me.pbNewimg.Visible = False
        '
        'UCTWelcomeSwitchSites
        '
        Me.UCTWelcomeSwitchSites.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UCTWelcomeSwitchSites.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UCTWelcomeSwitchSites.FormattingEnabled = True
        Me.UCTWelcomeSwitchSites.Location = New System.Drawing.Point(387, 12)
        Me.UCTWelcomeSwitchSites.Name = "UCTWelcomeSwitchSites"
        Me.UCTWelcomeSwitchSites.Size = New System.Drawing.Size(108, 21)
        Me.UCTWelcomeSwitchSites.TabIndex = 273
        Me.UCTWelcomeSwitchSites.Visible = False
        '
        'uctWelcome
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.UCTWelcomeSwitchSites)
        Me.Controls.Add(Me.pbNewimg)
        Me.Controls.Add(Me.grpTemplate)
        Me.Controls.Add(Me.grpRotate)
        Me.Controls.Add(Me.pnlHelpdesk)
        Me.Controls.Add(Me.picBG)
        Me.DoubleBuffered = True
        Me.Name = "uctWelcome"
        Me.Size = New System.Drawing.Size(744, 548)
        Me.grpRotate.ResumeLayout(False)
        Me.grpTemplate.ResumeLayout(False)
        CType(Me.picBG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picOpen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picClosed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picHelpdesk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHelpdesk.ResumeLayout(False)
        Me.pnlHelpdesk.PerformLayout()
        CType(Me.pbNewimg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
