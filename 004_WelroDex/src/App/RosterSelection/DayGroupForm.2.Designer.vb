Namespace App.RosterSelection
Partial Friend Class DayGroupForm
    Inherits ReportLibrary.DayRosterForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DayGroupForm))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nlgrpList = New System.Windows.Forms.GroupBox()
        Me.nllstrosters = New System.Windows.Forms.ListBox()
        Me.nlChkcopyNames = New WelroDex.NewCheckBox()
        Me.nlgrpDays = New System.Windows.Forms.GroupBox()
        Me.nlbtnClearAll = New WelroDex.NewButton()
        Me.nlbtnSelectAll = New WelroDex.NewButton()
        Me.DayCheck13 = New WelroDex.NewCheckBox()
        Me.DayCheck12 = New WelroDex.NewCheckBox()
        Me.DayCheck11 = New WelroDex.NewCheckBox()
        Me.DayCheck10 = New WelroDex.NewCheckBox()
        Me.DayCheck9 = New WelroDex.NewCheckBox()
        Me.DayCheck8 = New WelroDex.NewCheckBox()
        Me.DayCheck7 = New WelroDex.NewCheckBox()
        Me.DayCheck6 = New WelroDex.NewCheckBox()
        Me.DayCheck5 = New WelroDex.NewCheckBox()
        Me.DayCheck4 = New WelroDex.NewCheckBox()
        Me.DayCheck3 = New WelroDex.NewCheckBox()
        Me.DayCheck2 = New WelroDex.NewCheckBox()
        Me.DayCheck1 = New WelroDex.NewCheckBox()
        Me.DayCheck0 = New WelroDex.NewCheckBox()
        Me.nlcboDept = New WelroDex.NewCombo()
        Me.nllbDept = New System.Windows.Forms.Label()
        Me.OkButton = New WelroDex.NewButton()
        Me.nlbtnCancel = New WelroDex.NewButton()
        Me.grpDays.SuspendLayout()
        Me.grpList.SuspendLayout()
        Me.nlgrpList.SuspendLayout()
        Me.nlgrpDays.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(0, 130, 153)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(-907, -1050)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.btnOK.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(0, 130, 153)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.ForeColor = System.Drawing.Color.White
        Me.btnOK.Location = New System.Drawing.Point(-907, -1050)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOK.Size = New System.Drawing.Size(100, 28)
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'grpDays
        '
        Me.grpDays.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.grpDays.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpDays.ForeColor = System.Drawing.Color.White
        Me.grpDays.Location = New System.Drawing.Point(-100, -1000)
        Me.grpDays.Margin = New System.Windows.Forms.Padding(4)
        Me.grpDays.Padding = New System.Windows.Forms.Padding(4)
        Me.grpDays.Size = New System.Drawing.Size(324, 293)
        '
        'btnClearAll
        '
        Me.btnClearAll.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.btnClearAll.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnClearAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(0, 130, 153)
        Me.btnClearAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearAll.ForeColor = System.Drawing.Color.White
        Me.btnClearAll.Location = New System.Drawing.Point(135, 256)
        Me.btnClearAll.Margin = New System.Windows.Forms.Padding(4)
        Me.btnClearAll.Size = New System.Drawing.Size(100, 28)
        Me.btnClearAll.UseVisualStyleBackColor = False
        '
        'btnSelectAll
        '
        Me.btnSelectAll.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.btnSelectAll.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnSelectAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(0, 130, 153)
        Me.btnSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelectAll.ForeColor = System.Drawing.Color.White
        Me.btnSelectAll.Location = New System.Drawing.Point(27, 256)
        Me.btnSelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelectAll.Size = New System.Drawing.Size(100, 28)
        Me.btnSelectAll.UseVisualStyleBackColor = False
        '
        'lblDept
        '
        Me.lblDept.BackColor = System.Drawing.Color.Transparent
        Me.lblDept.ForeColor = System.Drawing.Color.White
        Me.lblDept.Location = New System.Drawing.Point(27, 27)
        Me.lblDept.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDept.Size = New System.Drawing.Size(81, 16)
        '
        'chkDay_6
        '
        Me.chkDay_6.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_6.ForeColor = System.Drawing.Color.White
        Me.chkDay_6.Location = New System.Drawing.Point(35, 226)
        Me.chkDay_6.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_6.Size = New System.Drawing.Size(73, 20)
        Me.chkDay_6.UseVisualStyleBackColor = False
        '
        'chkDay_5
        '
        Me.chkDay_5.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_5.ForeColor = System.Drawing.Color.White
        Me.chkDay_5.Location = New System.Drawing.Point(35, 198)
        Me.chkDay_5.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_5.Size = New System.Drawing.Size(81, 20)
        Me.chkDay_5.UseVisualStyleBackColor = False
        '
        'chkDay_4
        '
        Me.chkDay_4.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_4.ForeColor = System.Drawing.Color.White
        Me.chkDay_4.Location = New System.Drawing.Point(35, 170)
        Me.chkDay_4.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_4.Size = New System.Drawing.Size(65, 20)
        Me.chkDay_4.UseVisualStyleBackColor = False
        '
        'chkDay_3
        '
        Me.chkDay_3.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_3.ForeColor = System.Drawing.Color.White
        Me.chkDay_3.Location = New System.Drawing.Point(35, 142)
        Me.chkDay_3.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_3.Size = New System.Drawing.Size(84, 20)
        Me.chkDay_3.UseVisualStyleBackColor = False
        '
        'chkDay_2
        '
        Me.chkDay_2.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_2.ForeColor = System.Drawing.Color.White
        Me.chkDay_2.Location = New System.Drawing.Point(35, 113)
        Me.chkDay_2.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_2.Size = New System.Drawing.Size(101, 20)
        Me.chkDay_2.UseVisualStyleBackColor = False
        '
        'chkDay_1
        '
        Me.chkDay_1.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_1.ForeColor = System.Drawing.Color.White
        Me.chkDay_1.Location = New System.Drawing.Point(35, 85)
        Me.chkDay_1.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_1.Size = New System.Drawing.Size(81, 20)
        Me.chkDay_1.UseVisualStyleBackColor = False
        '
        'chkDay_0
        '
        Me.chkDay_0.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_0.ForeColor = System.Drawing.Color.White
        Me.chkDay_0.Location = New System.Drawing.Point(35, 57)
        Me.chkDay_0.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_0.Size = New System.Drawing.Size(76, 20)
        Me.chkDay_0.UseVisualStyleBackColor = False
        '
        'grpList
        '
        Me.grpList.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.grpList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpList.ForeColor = System.Drawing.Color.White
        Me.grpList.Location = New System.Drawing.Point(-100, -1000)
        Me.grpList.Margin = New System.Windows.Forms.Padding(4)
        Me.grpList.Padding = New System.Windows.Forms.Padding(4)
        Me.grpList.Size = New System.Drawing.Size(277, 293)
        '
        'chkCopyNames
        '
        Me.chkCopyNames.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkCopyNames.ForeColor = System.Drawing.Color.White
        Me.chkCopyNames.Location = New System.Drawing.Point(15, 256)
        Me.chkCopyNames.Margin = New System.Windows.Forms.Padding(4)
        Me.chkCopyNames.Size = New System.Drawing.Size(174, 20)
        Me.chkCopyNames.UseVisualStyleBackColor = False
        '
        'lstRosters
        '
        Me.lstRosters.BackColor = System.Drawing.SystemColors.Window
        Me.lstRosters.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstRosters.ItemHeight = 16
        Me.lstRosters.Location = New System.Drawing.Point(15, 23)
        Me.lstRosters.Margin = New System.Windows.Forms.Padding(4)
        Me.lstRosters.Size = New System.Drawing.Size(188, 228)
        '
        'chkDay_13
        '
        Me.chkDay_13.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_13.ForeColor = System.Drawing.Color.White
        Me.chkDay_13.Location = New System.Drawing.Point(157, 226)
        Me.chkDay_13.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_13.Size = New System.Drawing.Size(118, 20)
        Me.chkDay_13.UseVisualStyleBackColor = False
        '
        'chkDay_12
        '
        Me.chkDay_12.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_12.ForeColor = System.Drawing.Color.White
        Me.chkDay_12.Location = New System.Drawing.Point(157, 198)
        Me.chkDay_12.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_12.Size = New System.Drawing.Size(126, 20)
        Me.chkDay_12.UseVisualStyleBackColor = False
        '
        'chkDay_11
        '
        Me.chkDay_11.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_11.ForeColor = System.Drawing.Color.White
        Me.chkDay_11.Location = New System.Drawing.Point(157, 170)
        Me.chkDay_11.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_11.Size = New System.Drawing.Size(110, 20)
        Me.chkDay_11.UseVisualStyleBackColor = False
        '
        'chkDay_10
        '
        Me.chkDay_10.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_10.ForeColor = System.Drawing.Color.White
        Me.chkDay_10.Location = New System.Drawing.Point(157, 142)
        Me.chkDay_10.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_10.Size = New System.Drawing.Size(129, 20)
        Me.chkDay_10.UseVisualStyleBackColor = False
        '
        'chkDay_9
        '
        Me.chkDay_9.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_9.ForeColor = System.Drawing.Color.White
        Me.chkDay_9.Location = New System.Drawing.Point(157, 113)
        Me.chkDay_9.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_9.Size = New System.Drawing.Size(146, 20)
        Me.chkDay_9.UseVisualStyleBackColor = False
        '
        'chkDay_8
        '
        Me.chkDay_8.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_8.ForeColor = System.Drawing.Color.White
        Me.chkDay_8.Location = New System.Drawing.Point(157, 85)
        Me.chkDay_8.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_8.Size = New System.Drawing.Size(126, 20)
        Me.chkDay_8.UseVisualStyleBackColor = False
        '
        'chkDay_7
        '
        Me.chkDay_7.BackColor = System.Drawing.Color.FromArgb(0, 160, 177)
        Me.chkDay_7.ForeColor = System.Drawing.Color.White
        Me.chkDay_7.Location = New System.Drawing.Point(157, 57)
        Me.chkDay_7.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDay_7.Size = New System.Drawing.Size(121, 20)
        Me.chkDay_7.UseVisualStyleBackColor = False
        '
        'cboDept
        '
        Me.cboDept.BackColor = System.Drawing.SystemColors.Window
        Me.cboDept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboDept.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboDept.Location = New System.Drawing.Point(121, 23)
        Me.cboDept.Margin = New System.Windows.Forms.Padding(4)
        Me.cboDept.Size = New System.Drawing.Size(160, 23)
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.ForeColor = System.Drawing.Color.Black
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(1, 122, 204)
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(4, 4)
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(5)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(721, 72)
        Me.NewTitleBar1.TabIndex = 29
        Me.NewTitleBar1.Text = ""
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlgrpList
        '
        Me.nlgrpList.Controls.Add(Me.nllstrosters)
        Me.nlgrpList.Controls.Add(Me.nlChkcopyNames)
        Me.nlgrpList.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlgrpList.Location = New System.Drawing.Point(19, 84)
        Me.nlgrpList.Name = "nlgrpList"
        Me.nlgrpList.Size = New System.Drawing.Size(312, 433)
        Me.nlgrpList.TabIndex = 30
        Me.nlgrpList.TabStop = False
        Me.nlgrpList.Text = ""
        '
        'nllstrosters
        '
        Me.nllstrosters.FormattingEnabled = True
        Me.nllstrosters.ItemHeight = 16
        Me.nllstrosters.Location = New System.Drawing.Point(16, 35)
        Me.nllstrosters.Name = "nllstrosters"
        Me.nllstrosters.Size = New System.Drawing.Size(263, 308)
        Me.nllstrosters.TabIndex = 2
        '
        'nlChkcopyNames
        '
        Me.nlChkcopyNames.AutoSize = True
        Me.nlChkcopyNames.BackColor = System.Drawing.Color.Transparent
        Me.nlChkcopyNames.Checked = True
        Me.nlChkcopyNames.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlChkcopyNames.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlChkcopyNames.ForeColor = System.Drawing.Color.Transparent
        Me.nlChkcopyNames.Highlight = False
        Me.nlChkcopyNames.Location = New System.Drawing.Point(6, 352)
        Me.nlChkcopyNames.Name = "nlchkCopyNames"
        Me.nlChkcopyNames.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlChkcopyNames.Size = New System.Drawing.Size(217, 33)
        Me.nlChkcopyNames.TabIndex = 1
        Me.nlChkcopyNames.Text = "Copy Names to Clipboard"
        Me.nlChkcopyNames.UseVisualStyleBackColor = False
        '
        'nlgrpDays
        '
        Me.nlgrpDays.Controls.Add(Me.nlbtnClearAll)
        Me.nlgrpDays.Controls.Add(Me.nlbtnSelectAll)
        Me.nlgrpDays.Controls.Add(Me.DayCheck13)
        Me.nlgrpDays.Controls.Add(Me.DayCheck12)
        Me.nlgrpDays.Controls.Add(Me.DayCheck11)
        Me.nlgrpDays.Controls.Add(Me.DayCheck10)
        Me.nlgrpDays.Controls.Add(Me.DayCheck9)
        Me.nlgrpDays.Controls.Add(Me.DayCheck8)
        Me.nlgrpDays.Controls.Add(Me.DayCheck7)
        Me.nlgrpDays.Controls.Add(Me.DayCheck6)
        Me.nlgrpDays.Controls.Add(Me.DayCheck5)
        Me.nlgrpDays.Controls.Add(Me.DayCheck4)
        Me.nlgrpDays.Controls.Add(Me.DayCheck3)
        Me.nlgrpDays.Controls.Add(Me.DayCheck2)
        Me.nlgrpDays.Controls.Add(Me.DayCheck1)
        Me.nlgrpDays.Controls.Add(Me.DayCheck0)
        Me.nlgrpDays.Controls.Add(Me.nlcboDept)
        Me.nlgrpDays.Controls.Add(Me.nllbDept)
        Me.nlgrpDays.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlgrpDays.Location = New System.Drawing.Point(350, 85)
        Me.nlgrpDays.Name = "nlgrpDays"
        Me.nlgrpDays.Size = New System.Drawing.Size(350, 432)
        Me.nlgrpDays.TabIndex = 31
        Me.nlgrpDays.TabStop = False
        Me.nlgrpDays.Text = ""
        '
        'nlbtnClearAll
        '
        Me.nlbtnClearAll.FlatAppearance.BorderSize = 0
        Me.nlbtnClearAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnClearAll.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnClearAll.Highlight = False
        Me.nlbtnClearAll.InvertBorder = False
        Me.nlbtnClearAll.Location = New System.Drawing.Point(161, 351)
        Me.nlbtnClearAll.Name = "nlbtnClearAll"
        Me.nlbtnClearAll.OverrideButtonColours = False
        Me.nlbtnClearAll.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnClearAll.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnClearAll.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnClearAll.TabIndex = 17
        Me.nlbtnClearAll.Text = ""
        Me.nlbtnClearAll.UseVisualStyleBackColor = False
        Me.nlbtnClearAll.VeryRound = False
        '
        'nlbtnSelectAll
        '
        Me.nlbtnSelectAll.FlatAppearance.BorderSize = 0
        Me.nlbtnSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnSelectAll.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnSelectAll.Highlight = False
        Me.nlbtnSelectAll.InvertBorder = False
        Me.nlbtnSelectAll.Location = New System.Drawing.Point(22, 351)
        Me.nlbtnSelectAll.Name = "nlbtnSelectAll"
        Me.nlbtnSelectAll.OverrideButtonColours = False
        Me.nlbtnSelectAll.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnSelectAll.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnSelectAll.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnSelectAll.TabIndex = 16
        Me.nlbtnSelectAll.Text = ""
        Me.nlbtnSelectAll.UseVisualStyleBackColor = False
        Me.nlbtnSelectAll.VeryRound = False
        '
        'DayCheck13
        '
        Me.DayCheck13.AutoSize = True
        Me.DayCheck13.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck13.Checked = True
        Me.DayCheck13.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck13.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck13.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck13.Highlight = False
        Me.DayCheck13.Location = New System.Drawing.Point(161, 298)
        Me.DayCheck13.Name = "nlchkday_13"
        Me.DayCheck13.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck13.Size = New System.Drawing.Size(150, 33)
        Me.DayCheck13.TabIndex = 15
        Me.DayCheck13.Text = "Availability"
        Me.DayCheck13.UseVisualStyleBackColor = False
        '
        'DayCheck12
        '
        Me.DayCheck12.AutoSize = True
        Me.DayCheck12.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck12.Checked = True
        Me.DayCheck12.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck12.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck12.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck12.Highlight = False
        Me.DayCheck12.Location = New System.Drawing.Point(161, 261)
        Me.DayCheck12.Name = "nlchkday_12"
        Me.DayCheck12.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck12.Size = New System.Drawing.Size(160, 33)
        Me.DayCheck12.TabIndex = 14
        Me.DayCheck12.Text = "Holiday"
        Me.DayCheck12.UseVisualStyleBackColor = False
        '
        'DayCheck11
        '
        Me.DayCheck11.AutoSize = True
        Me.DayCheck11.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck11.Checked = True
        Me.DayCheck11.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck11.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck11.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck11.Highlight = False
        Me.DayCheck11.Location = New System.Drawing.Point(161, 224)
        Me.DayCheck11.Name = "nlchkday_11"
        Me.DayCheck11.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck11.Size = New System.Drawing.Size(141, 33)
        Me.DayCheck11.TabIndex = 13
        Me.DayCheck11.Text = "Shift"
        Me.DayCheck11.UseVisualStyleBackColor = False
        '
        'DayCheck10
        '
        Me.DayCheck10.AutoSize = True
        Me.DayCheck10.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck10.Checked = True
        Me.DayCheck10.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck10.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck10.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck10.Highlight = False
        Me.DayCheck10.Location = New System.Drawing.Point(161, 187)
        Me.DayCheck10.Name = "nlchkday_10"
        Me.DayCheck10.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck10.Size = New System.Drawing.Size(162, 33)
        Me.DayCheck10.TabIndex = 12
        Me.DayCheck10.Text = "Worked at Other Department"
        Me.DayCheck10.UseVisualStyleBackColor = False
        '
        'DayCheck9
        '
        Me.DayCheck9.AutoSize = True
        Me.DayCheck9.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck9.Checked = True
        Me.DayCheck9.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck9.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck9.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck9.Highlight = False
        Me.DayCheck9.Location = New System.Drawing.Point(161, 150)
        Me.DayCheck9.Name = "nlchkday_9"
        Me.DayCheck9.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck9.Size = New System.Drawing.Size(181, 33)
        Me.DayCheck9.TabIndex = 11
        Me.DayCheck9.Text = "Schedule"
        Me.DayCheck9.UseVisualStyleBackColor = False
        '
        'DayCheck8
        '
        Me.DayCheck8.AutoSize = True
        Me.DayCheck8.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck8.Checked = True
        Me.DayCheck8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck8.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck8.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck8.Highlight = False
        Me.DayCheck8.Location = New System.Drawing.Point(161, 113)
        Me.DayCheck8.Name = "nlchkday_8"
        Me.DayCheck8.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck8.Size = New System.Drawing.Size(156, 33)
        Me.DayCheck8.TabIndex = 10
        Me.DayCheck8.Text = "Copy Names to Clipboard"
        Me.DayCheck8.UseVisualStyleBackColor = False
        '
        'DayCheck7
        '
        Me.DayCheck7.AutoSize = True
        Me.DayCheck7.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck7.Checked = True
        Me.DayCheck7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck7.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck7.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck7.Highlight = False
        Me.DayCheck7.Location = New System.Drawing.Point(161, 76)
        Me.DayCheck7.Name = "nlchkday_7"
        Me.DayCheck7.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck7.Size = New System.Drawing.Size(153, 33)
        Me.DayCheck7.TabIndex = 9
        Me.DayCheck7.Text = "Workdays"
        Me.DayCheck7.UseVisualStyleBackColor = False
        '
        'DayCheck6
        '
        Me.DayCheck6.AutoSize = True
        Me.DayCheck6.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck6.Checked = True
        Me.DayCheck6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck6.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck6.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck6.Highlight = False
        Me.DayCheck6.Location = New System.Drawing.Point(10, 298)
        Me.DayCheck6.Name = "nlchkDay_6"
        Me.DayCheck6.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck6.Size = New System.Drawing.Size(96, 33)
        Me.DayCheck6.TabIndex = 8
        Me.DayCheck6.Text = "Sunday"
        Me.DayCheck6.UseVisualStyleBackColor = False
        '
        'DayCheck5
        '
        Me.DayCheck5.AutoSize = True
        Me.DayCheck5.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck5.Checked = True
        Me.DayCheck5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck5.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck5.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck5.Highlight = False
        Me.DayCheck5.Location = New System.Drawing.Point(10, 261)
        Me.DayCheck5.Name = "nlchkDay_5"
        Me.DayCheck5.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck5.Size = New System.Drawing.Size(106, 33)
        Me.DayCheck5.TabIndex = 7
        Me.DayCheck5.Text = "Saturday"
        Me.DayCheck5.UseVisualStyleBackColor = False
        '
        'DayCheck4
        '
        Me.DayCheck4.AutoSize = True
        Me.DayCheck4.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck4.Checked = True
        Me.DayCheck4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck4.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck4.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck4.Highlight = False
        Me.DayCheck4.Location = New System.Drawing.Point(10, 224)
        Me.DayCheck4.Name = "nlchkDay_4"
        Me.DayCheck4.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck4.Size = New System.Drawing.Size(87, 33)
        Me.DayCheck4.TabIndex = 6
        Me.DayCheck4.Text = "Friday"
        Me.DayCheck4.UseVisualStyleBackColor = False
        '
        'DayCheck3
        '
        Me.DayCheck3.AutoSize = True
        Me.DayCheck3.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck3.Checked = True
        Me.DayCheck3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck3.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck3.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck3.Highlight = False
        Me.DayCheck3.Location = New System.Drawing.Point(10, 187)
        Me.DayCheck3.Name = "nlchkDay_3"
        Me.DayCheck3.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck3.Size = New System.Drawing.Size(109, 33)
        Me.DayCheck3.TabIndex = 5
        Me.DayCheck3.Text = "Thursday"
        Me.DayCheck3.UseVisualStyleBackColor = False
        '
        'DayCheck2
        '
        Me.DayCheck2.AutoSize = True
        Me.DayCheck2.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck2.Checked = True
        Me.DayCheck2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck2.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck2.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck2.Highlight = False
        Me.DayCheck2.Location = New System.Drawing.Point(10, 150)
        Me.DayCheck2.Name = "nlchkDay_2"
        Me.DayCheck2.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck2.Size = New System.Drawing.Size(127, 33)
        Me.DayCheck2.TabIndex = 4
        Me.DayCheck2.Text = "Wednesday"
        Me.DayCheck2.UseVisualStyleBackColor = False
        '
        'DayCheck1
        '
        Me.DayCheck1.AutoSize = True
        Me.DayCheck1.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck1.Checked = True
        Me.DayCheck1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck1.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck1.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck1.Highlight = False
        Me.DayCheck1.Location = New System.Drawing.Point(10, 113)
        Me.DayCheck1.Name = "nlchkDay_1"
        Me.DayCheck1.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck1.Size = New System.Drawing.Size(102, 33)
        Me.DayCheck1.TabIndex = 3
        Me.DayCheck1.Text = "Tuesday"
        Me.DayCheck1.UseVisualStyleBackColor = False
        '
        'DayCheck0
        '
        Me.DayCheck0.AutoSize = True
        Me.DayCheck0.BackColor = System.Drawing.Color.Transparent
        Me.DayCheck0.Checked = True
        Me.DayCheck0.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DayCheck0.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.DayCheck0.ForeColor = System.Drawing.Color.Transparent
        Me.DayCheck0.Highlight = False
        Me.DayCheck0.Location = New System.Drawing.Point(10, 76)
        Me.DayCheck0.Name = "nlChkDay_0"
        Me.DayCheck0.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.DayCheck0.Size = New System.Drawing.Size(100, 33)
        Me.DayCheck0.TabIndex = 2
        Me.DayCheck0.Text = "Monday"
        Me.DayCheck0.UseVisualStyleBackColor = False
        '
        'nlcboDept
        '
        Me.nlcboDept.CheckBoxes = True
        Me.nlcboDept.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcboDept.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcboDept.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcboDept.ForceAtLeastOneCheck = False
        Me.nlcboDept.ForceRounded = False
        Me.nlcboDept.FormattingEnabled = True
        Me.nlcboDept.Highlight = False
        Me.nlcboDept.InvertBorder = False
        Me.nlcboDept.Location = New System.Drawing.Point(111, 26)
        Me.nlcboDept.Name = "nlcboDept"
        Me.nlcboDept.PopupThreshold = 0
        Me.nlcboDept.Size = New System.Drawing.Size(206, 30)
        Me.nlcboDept.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcboDept.TabIndex = 1
        Me.nlcboDept.Text = ""
        Me.nlcboDept.TextDisplayPrefix = ""
        '
        'nllbDept
        '
        Me.nllbDept.AutoSize = True
        Me.nllbDept.ForeColor = System.Drawing.Color.Black
        Me.nllbDept.Location = New System.Drawing.Point(7, 34)
        Me.nllbDept.Name = "nllbDept"
        Me.nllbDept.Size = New System.Drawing.Size(88, 16)
        Me.nllbDept.TabIndex = 0
        Me.nllbDept.Text = "Department"
        Me.nllbDept.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.FlatAppearance.BorderSize = 0
        Me.OkButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OkButton.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.OkButton.Highlight = True
        Me.OkButton.InvertBorder = True
        Me.OkButton.Location = New System.Drawing.Point(585, 551)
        Me.OkButton.Name = "nlbtnOk"
        Me.OkButton.OverrideButtonColours = False
        Me.OkButton.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.OkButton.Size = New System.Drawing.Size(115, 33)
        Me.OkButton.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.OkButton.TabIndex = 33
        Me.OkButton.Text = ""
        Me.OkButton.UseVisualStyleBackColor = False
        Me.OkButton.VeryRound = False
        '
        'nlbtnCancel
        '
        Me.nlbtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnCancel.FlatAppearance.BorderSize = 0
        Me.nlbtnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnCancel.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnCancel.Highlight = True
        Me.nlbtnCancel.InvertBorder = True
        Me.nlbtnCancel.Location = New System.Drawing.Point(440, 551)
        Me.nlbtnCancel.Name = "nlbtnCancel"
        Me.nlbtnCancel.OverrideButtonColours = False
        Me.nlbtnCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnCancel.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlbtnCancel.TabIndex = 34
        Me.nlbtnCancel.Text = ""
        Me.nlbtnCancel.UseVisualStyleBackColor = False
        Me.nlbtnCancel.VeryRound = False
        '
        'DayGroupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(729, 608)
        Me.Controls.Add(Me.nlbtnCancel)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.nlgrpDays)
        Me.Controls.Add(Me.nlgrpList)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Font = New System.Drawing.Font("Arial", 9.749999!)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximumSize = New System.Drawing.Size(2560, 1280)
        Me.MinimumSize = New System.Drawing.Size(267, 180)
        Me.Name = "Roster_NEW_REPORT"
        Me.Padding = New System.Windows.Forms.Padding(4)
        Me.Controls.SetChildIndex(Me.grpList, 0)
        Me.Controls.SetChildIndex(Me.grpDays, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nlgrpList, 0)
        Me.Controls.SetChildIndex(Me.nlgrpDays, 0)
        Me.Controls.SetChildIndex(Me.OkButton, 0)
        Me.Controls.SetChildIndex(Me.nlbtnCancel, 0)
        Me.grpDays.ResumeLayout(False)
        Me.grpDays.PerformLayout()
        Me.grpList.ResumeLayout(False)
        Me.grpList.PerformLayout()
        Me.nlgrpList.ResumeLayout(False)
        Me.nlgrpList.PerformLayout()
        Me.nlgrpDays.ResumeLayout(False)
        Me.nlgrpDays.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
