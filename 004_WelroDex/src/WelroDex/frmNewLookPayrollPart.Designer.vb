Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookPayrollPart
	Inherits frmPayrollPart

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookPayrollPart))
		Me.nbtDone = New WelroDex.NewButton()
		Me.nbtCancel = New WelroDex.NewButton()
		Me.NewTitleBar1 = New WelroDex.NewTitleBar()
		Me.nck_1_0 = New WelroDex.NewCheckBox()
		Me.nck_1_1 = New WelroDex.NewCheckBox()
		Me.nck_1_2 = New WelroDex.NewCheckBox()
		Me.nck_1_5 = New WelroDex.NewCheckBox()
		Me.nck_1_4 = New WelroDex.NewCheckBox()
		Me.nck_1_3 = New WelroDex.NewCheckBox()
		Me.nck_2_4 = New WelroDex.NewCheckBox()
		Me.nck_2_3 = New WelroDex.NewCheckBox()
		Me.nck_2_2 = New WelroDex.NewCheckBox()
		Me.nck_2_1 = New WelroDex.NewCheckBox()
		Me.nck_2_0 = New WelroDex.NewCheckBox()
		Me.nck_1_6 = New WelroDex.NewCheckBox()
		Me.nbtTickAll = New WelroDex.NewButton()
		Me.nbtUntickAll = New WelroDex.NewButton()
		Me.nck_2_5 = New WelroDex.NewCheckBox()
		Me.nck_2_6 = New WelroDex.NewCheckBox()
		Me.SuspendLayout()
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(100, 120)
		Me.btnOK.Size = New System.Drawing.Size(0, 0)
		Me.btnOK.Visible = False
		'
		'btnCancel
		'
		Me.btnCancel.Location = New System.Drawing.Point(100, 120)
		Me.btnCancel.Size = New System.Drawing.Size(0, 0)
		Me.btnCancel.Visible = False
		'
		'chk_1_0
		'
		Me.chk_1_0.Location = New System.Drawing.Point(100, 100)
		Me.chk_1_0.Visible = False
		'
		'chk_1_1
		'
		Me.chk_1_1.Location = New System.Drawing.Point(100, 100)
		Me.chk_1_1.Visible = False
		'
		'chk_1_2
		'
		Me.chk_1_2.Location = New System.Drawing.Point(100, 100)
		Me.chk_1_2.Visible = False
		'
		'chk_1_3
		'
		Me.chk_1_3.Location = New System.Drawing.Point(100, 100)
		Me.chk_1_3.Visible = False
		'
		'chk_1_4
		'
		Me.chk_1_4.Location = New System.Drawing.Point(100, 100)
		Me.chk_1_4.Visible = False
		'
		'chk_1_5
		'
		Me.chk_1_5.Location = New System.Drawing.Point(100, 100)
		Me.chk_1_5.Visible = False
		'
		'chk_1_6
		'
		Me.chk_1_6.Location = New System.Drawing.Point(100, 100)
		Me.chk_1_6.Visible = False
		'
		'chk_2_0
		'
		Me.chk_2_0.Location = New System.Drawing.Point(100, 100)
		'
		'chk_2_1
		'
		Me.chk_2_1.Location = New System.Drawing.Point(100, 100)
		'
		'chk_2_2
		'
		Me.chk_2_2.Location = New System.Drawing.Point(100, 100)
		'
		'chk_2_3
		'
		Me.chk_2_3.Location = New System.Drawing.Point(100, 100)
		'
		'chk_2_4
		'
		Me.chk_2_4.Location = New System.Drawing.Point(100, 100)
		'
		'chk_2_5
		'
		Me.chk_2_5.Location = New System.Drawing.Point(100, 100)
		'
		'chk_2_6
		'
		Me.chk_2_6.Location = New System.Drawing.Point(100, 100)
		'
		'lblResubmit
		'
		Me.lblResubmit.Location = New System.Drawing.Point(3, 70)
		Me.lblResubmit.Size = New System.Drawing.Size(523, 0)
		Me.lblResubmit.Visible = False
		'
		'btnTickAll
		'
		Me.btnTickAll.Location = New System.Drawing.Point(100, 120)
		Me.btnTickAll.Size = New System.Drawing.Size(0, 0)
		Me.btnTickAll.Visible = False
		'
		'btnUntickAll
		'
		Me.btnUntickAll.Location = New System.Drawing.Point(100, 120)
		Me.btnUntickAll.Size = New System.Drawing.Size(0, 0)
		Me.btnUntickAll.Visible = False
		'
		'nbtDone
		'
		Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.nbtDone.FlatAppearance.BorderSize = 0
		Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.nbtDone.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nbtDone.Highlight = True
		Me.nbtDone.InvertBorder = False
		Me.nbtDone.Location = New System.Drawing.Point(385, 396)
		Me.nbtDone.Name = ""
		Me.nbtDone.OverrideButtonColours = False
		Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
		Me.nbtDone.Size = New System.Drawing.Size(115, 33)
		Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
		Me.nbtDone.TabIndex = 74
		Me.nbtDone.Text = ""
		Me.nbtDone.UseVisualStyleBackColor = False
		Me.nbtDone.VeryRound = False
		'
		'nbtCancel
		'
		Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.nbtCancel.FlatAppearance.BorderSize = 0
		Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.nbtCancel.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nbtCancel.Highlight = False
		Me.nbtCancel.InvertBorder = True
		Me.nbtCancel.Location = New System.Drawing.Point(264, 396)
		Me.nbtCancel.Name = ""
		Me.nbtCancel.OverrideButtonColours = False
		Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
		Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
		Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
		Me.nbtCancel.TabIndex = 83
		Me.nbtCancel.Text = ""
		Me.nbtCancel.UseVisualStyleBackColor = False
		Me.nbtCancel.VeryRound = False
		'
		'NewTitleBar1
		'
		Me.NewTitleBar1.BackColor = System.Drawing.Color.White
		Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
		Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
		Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
		Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(1, 122, 204)
		Me.NewTitleBar1.HighlightOnClick = True
		Me.NewTitleBar1.Icon = CType(resources.GetObject(""), System.Drawing.Image)
		Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
		Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
		Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
		Me.NewTitleBar1.Name = ""
		Me.NewTitleBar1.Resizable = False
		Me.NewTitleBar1.RoundedCorners = True
		Me.NewTitleBar1.Size = New System.Drawing.Size(523, 67)
		Me.NewTitleBar1.TabIndex = 84
		Me.NewTitleBar1.Text = ""
		Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
		Me.NewTitleBar1.TitleVisible = True
		'
		'nck_1_0
		'
		Me.nck_1_0.AutoSize = True
		Me.nck_1_0.BackColor = System.Drawing.Color.Transparent
		Me.nck_1_0.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_1_0.ForeColor = System.Drawing.Color.Transparent
		Me.nck_1_0.Highlight = False
		Me.nck_1_0.Location = New System.Drawing.Point(43, 76)
		Me.nck_1_0.Name = ""
		Me.nck_1_0.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_1_0.Size = New System.Drawing.Size(151, 33)
		Me.nck_1_0.TabIndex = 85
		Me.nck_1_0.Text = ""
		Me.nck_1_0.UseVisualStyleBackColor = False
		'
		'nck_1_1
		'
		Me.nck_1_1.AutoSize = True
		Me.nck_1_1.BackColor = System.Drawing.Color.Transparent
		Me.nck_1_1.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_1_1.ForeColor = System.Drawing.Color.Transparent
		Me.nck_1_1.Highlight = False
		Me.nck_1_1.Location = New System.Drawing.Point(43, 115)
		Me.nck_1_1.Name = ""
		Me.nck_1_1.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_1_1.Size = New System.Drawing.Size(151, 33)
		Me.nck_1_1.TabIndex = 86
		Me.nck_1_1.Text = ""
		Me.nck_1_1.UseVisualStyleBackColor = False
		'
		'nck_1_2
		'
		Me.nck_1_2.AutoSize = True
		Me.nck_1_2.BackColor = System.Drawing.Color.Transparent
		Me.nck_1_2.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_1_2.ForeColor = System.Drawing.Color.Transparent
		Me.nck_1_2.Highlight = False
		Me.nck_1_2.Location = New System.Drawing.Point(43, 154)
		Me.nck_1_2.Name = ""
		Me.nck_1_2.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_1_2.Size = New System.Drawing.Size(151, 33)
		Me.nck_1_2.TabIndex = 87
		Me.nck_1_2.Text = ""
		Me.nck_1_2.UseVisualStyleBackColor = False
		'
		'nck_1_5
		'
		Me.nck_1_5.AutoSize = True
		Me.nck_1_5.BackColor = System.Drawing.Color.Transparent
		Me.nck_1_5.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_1_5.ForeColor = System.Drawing.Color.Transparent
		Me.nck_1_5.Highlight = False
		Me.nck_1_5.Location = New System.Drawing.Point(43, 271)
		Me.nck_1_5.Name = ""
		Me.nck_1_5.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_1_5.Size = New System.Drawing.Size(151, 33)
		Me.nck_1_5.TabIndex = 90
		Me.nck_1_5.Text = ""
		Me.nck_1_5.UseVisualStyleBackColor = False
		'
		'nck_1_4
		'
		Me.nck_1_4.AutoSize = True
		Me.nck_1_4.BackColor = System.Drawing.Color.Transparent
		Me.nck_1_4.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_1_4.ForeColor = System.Drawing.Color.Transparent
		Me.nck_1_4.Highlight = False
		Me.nck_1_4.Location = New System.Drawing.Point(43, 232)
		Me.nck_1_4.Name = ""
		Me.nck_1_4.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_1_4.Size = New System.Drawing.Size(151, 33)
		Me.nck_1_4.TabIndex = 89
		Me.nck_1_4.Text = ""
		Me.nck_1_4.UseVisualStyleBackColor = False
		'
		'nck_1_3
		'
		Me.nck_1_3.AutoSize = True
		Me.nck_1_3.BackColor = System.Drawing.Color.Transparent
		Me.nck_1_3.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_1_3.ForeColor = System.Drawing.Color.Transparent
		Me.nck_1_3.Highlight = False
		Me.nck_1_3.Location = New System.Drawing.Point(43, 193)
		Me.nck_1_3.Name = ""
		Me.nck_1_3.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_1_3.Size = New System.Drawing.Size(151, 33)
		Me.nck_1_3.TabIndex = 88
		Me.nck_1_3.Text = ""
		Me.nck_1_3.UseVisualStyleBackColor = False
		'
		'nck_2_4
		'
		Me.nck_2_4.AutoSize = True
		Me.nck_2_4.BackColor = System.Drawing.Color.Transparent
		Me.nck_2_4.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_2_4.ForeColor = System.Drawing.Color.Transparent
		Me.nck_2_4.Highlight = False
		Me.nck_2_4.Location = New System.Drawing.Point(277, 232)
		Me.nck_2_4.Name = ""
		Me.nck_2_4.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_2_4.Size = New System.Drawing.Size(151, 33)
		Me.nck_2_4.TabIndex = 96
		Me.nck_2_4.Text = ""
		Me.nck_2_4.UseVisualStyleBackColor = False
		Me.nck_2_4.Visible = False
		'
		'nck_2_3
		'
		Me.nck_2_3.AutoSize = True
		Me.nck_2_3.BackColor = System.Drawing.Color.Transparent
		Me.nck_2_3.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_2_3.ForeColor = System.Drawing.Color.Transparent
		Me.nck_2_3.Highlight = False
		Me.nck_2_3.Location = New System.Drawing.Point(277, 193)
		Me.nck_2_3.Name = ""
		Me.nck_2_3.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_2_3.Size = New System.Drawing.Size(151, 33)
		Me.nck_2_3.TabIndex = 95
		Me.nck_2_3.Text = ""
		Me.nck_2_3.UseVisualStyleBackColor = False
		Me.nck_2_3.Visible = False
		'
		'nck_2_2
		'
		Me.nck_2_2.AutoSize = True
		Me.nck_2_2.BackColor = System.Drawing.Color.Transparent
		Me.nck_2_2.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_2_2.ForeColor = System.Drawing.Color.Transparent
		Me.nck_2_2.Highlight = False
		Me.nck_2_2.Location = New System.Drawing.Point(277, 154)
		Me.nck_2_2.Name = ""
		Me.nck_2_2.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_2_2.Size = New System.Drawing.Size(151, 33)
		Me.nck_2_2.TabIndex = 94
		Me.nck_2_2.Text = ""
		Me.nck_2_2.UseVisualStyleBackColor = False
		Me.nck_2_2.Visible = False
		'
		'nck_2_1
		'
		Me.nck_2_1.AutoSize = True
		Me.nck_2_1.BackColor = System.Drawing.Color.Transparent
		Me.nck_2_1.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_2_1.ForeColor = System.Drawing.Color.Transparent
		Me.nck_2_1.Highlight = False
		Me.nck_2_1.Location = New System.Drawing.Point(277, 115)
		Me.nck_2_1.Name = ""
		Me.nck_2_1.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_2_1.Size = New System.Drawing.Size(151, 33)
		Me.nck_2_1.TabIndex = 93
		Me.nck_2_1.Text = ""
		Me.nck_2_1.UseVisualStyleBackColor = False
		Me.nck_2_1.Visible = False
		'
		'nck_2_0
		'
		Me.nck_2_0.AutoSize = True
		Me.nck_2_0.BackColor = System.Drawing.Color.Transparent
		Me.nck_2_0.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_2_0.ForeColor = System.Drawing.Color.Transparent
		Me.nck_2_0.Highlight = False
		Me.nck_2_0.Location = New System.Drawing.Point(277, 76)
		Me.nck_2_0.Name = ""
		Me.nck_2_0.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_2_0.Size = New System.Drawing.Size(151, 33)
		Me.nck_2_0.TabIndex = 92
		Me.nck_2_0.Text = ""
		Me.nck_2_0.UseVisualStyleBackColor = False
		Me.nck_2_0.Visible = False
		'
		'nck_1_6
		'
		Me.nck_1_6.AutoSize = True
		Me.nck_1_6.BackColor = System.Drawing.Color.Transparent
		Me.nck_1_6.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_1_6.ForeColor = System.Drawing.Color.Transparent
		Me.nck_1_6.Highlight = False
		Me.nck_1_6.Location = New System.Drawing.Point(43, 310)
		Me.nck_1_6.Name = ""
		Me.nck_1_6.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_1_6.Size = New System.Drawing.Size(151, 33)
		Me.nck_1_6.TabIndex = 91
		Me.nck_1_6.Text = ""
		Me.nck_1_6.UseVisualStyleBackColor = False
		'
		'nbtTickAll
		'
		Me.nbtTickAll.FlatAppearance.BorderSize = 0
		Me.nbtTickAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.nbtTickAll.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nbtTickAll.Highlight = False
		Me.nbtTickAll.InvertBorder = False
		Me.nbtTickAll.Location = New System.Drawing.Point(43, 361)
		Me.nbtTickAll.Name = ""
		Me.nbtTickAll.OverrideButtonColours = False
		Me.nbtTickAll.OverrideInactiveTextColour = System.Drawing.Color.Transparent
		Me.nbtTickAll.Size = New System.Drawing.Size(115, 33)
		Me.nbtTickAll.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
		Me.nbtTickAll.TabIndex = 97
		Me.nbtTickAll.Text = ""
		Me.nbtTickAll.UseVisualStyleBackColor = False
		Me.nbtTickAll.VeryRound = False
		'
		'nbtUntickAll
		'
		Me.nbtUntickAll.FlatAppearance.BorderSize = 0
		Me.nbtUntickAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.nbtUntickAll.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nbtUntickAll.Highlight = False
		Me.nbtUntickAll.InvertBorder = False
		Me.nbtUntickAll.Location = New System.Drawing.Point(43, 400)
		Me.nbtUntickAll.Name = ""
		Me.nbtUntickAll.OverrideButtonColours = False
		Me.nbtUntickAll.OverrideInactiveTextColour = System.Drawing.Color.Transparent
		Me.nbtUntickAll.Size = New System.Drawing.Size(115, 33)
		Me.nbtUntickAll.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
		Me.nbtUntickAll.TabIndex = 98
		Me.nbtUntickAll.Text = ""
		Me.nbtUntickAll.UseVisualStyleBackColor = False
		Me.nbtUntickAll.VeryRound = False
		'
		'nck_2_5
		'
		Me.nck_2_5.AutoSize = True
		Me.nck_2_5.BackColor = System.Drawing.Color.Transparent
		Me.nck_2_5.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_2_5.ForeColor = System.Drawing.Color.Transparent
		Me.nck_2_5.Highlight = False
		Me.nck_2_5.Location = New System.Drawing.Point(277, 271)
		Me.nck_2_5.Name = ""
		Me.nck_2_5.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_2_5.Size = New System.Drawing.Size(151, 33)
		Me.nck_2_5.TabIndex = 99
		Me.nck_2_5.Text = ""
		Me.nck_2_5.UseVisualStyleBackColor = False
		Me.nck_2_5.Visible = False
		'
		'nck_2_6
		'
		Me.nck_2_6.AutoSize = True
		Me.nck_2_6.BackColor = System.Drawing.Color.Transparent
		Me.nck_2_6.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nck_2_6.ForeColor = System.Drawing.Color.Transparent
		Me.nck_2_6.Highlight = False
		Me.nck_2_6.Location = New System.Drawing.Point(277, 310)
		Me.nck_2_6.Name = ""
		Me.nck_2_6.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
		Me.nck_2_6.Size = New System.Drawing.Size(151, 33)
		Me.nck_2_6.TabIndex = 100
		Me.nck_2_6.Text = ""
		Me.nck_2_6.UseVisualStyleBackColor = False
		Me.nck_2_6.Visible = False
		'
		'frmNewLookPayrollPart
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.ClientSize = New System.Drawing.Size(529, 453)
		Me.Controls.Add(Me.nck_2_6)
		Me.Controls.Add(Me.nck_2_5)
		Me.Controls.Add(Me.nbtUntickAll)
		Me.Controls.Add(Me.nbtTickAll)
		Me.Controls.Add(Me.nck_2_4)
		Me.Controls.Add(Me.nck_2_3)
		Me.Controls.Add(Me.nck_2_2)
		Me.Controls.Add(Me.nck_2_1)
		Me.Controls.Add(Me.nck_2_0)
		Me.Controls.Add(Me.nck_1_6)
		Me.Controls.Add(Me.nck_1_5)
		Me.Controls.Add(Me.nck_1_4)
		Me.Controls.Add(Me.nck_1_3)
		Me.Controls.Add(Me.nck_1_2)
		Me.Controls.Add(Me.nck_1_1)
		Me.Controls.Add(Me.nck_1_0)
		Me.Controls.Add(Me.NewTitleBar1)
		Me.Controls.Add(Me.nbtCancel)
		Me.Controls.Add(Me.nbtDone)
		Me.DoubleBuffered = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.MaximumSize = New System.Drawing.Size(1920, 1040)
		Me.MinimumSize = New System.Drawing.Size(200, 146)
		Me.Name = ""
		Me.Padding = New System.Windows.Forms.Padding(3)
		Me.ShowIcon = False
		Me.Text = ""
		Me.Controls.SetChildIndex(Me.nbtDone, 0)
		Me.Controls.SetChildIndex(Me.nbtCancel, 0)
		Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
		Me.Controls.SetChildIndex(Me.nck_1_0, 0)
		Me.Controls.SetChildIndex(Me.nck_1_1, 0)
		Me.Controls.SetChildIndex(Me.nck_1_2, 0)
		Me.Controls.SetChildIndex(Me.nck_1_3, 0)
		Me.Controls.SetChildIndex(Me.nck_1_4, 0)
		Me.Controls.SetChildIndex(Me.nck_1_5, 0)
		Me.Controls.SetChildIndex(Me.nck_1_6, 0)
		Me.Controls.SetChildIndex(Me.nck_2_0, 0)
		Me.Controls.SetChildIndex(Me.nck_2_1, 0)
		Me.Controls.SetChildIndex(Me.nck_2_2, 0)
		Me.Controls.SetChildIndex(Me.nck_2_3, 0)
		Me.Controls.SetChildIndex(Me.nck_2_4, 0)
		Me.Controls.SetChildIndex(Me.nbtTickAll, 0)
		Me.Controls.SetChildIndex(Me.nbtUntickAll, 0)
		Me.Controls.SetChildIndex(Me.btnCancel, 0)
		Me.Controls.SetChildIndex(Me.btnOK, 0)
		Me.Controls.SetChildIndex(Me.chk_1_0, 0)
		Me.Controls.SetChildIndex(Me.chk_1_1, 0)
		Me.Controls.SetChildIndex(Me.chk_1_2, 0)
		Me.Controls.SetChildIndex(Me.chk_1_3, 0)
		Me.Controls.SetChildIndex(Me.chk_1_4, 0)
		Me.Controls.SetChildIndex(Me.chk_1_5, 0)
		Me.Controls.SetChildIndex(Me.chk_1_6, 0)
		Me.Controls.SetChildIndex(Me.chk_2_0, 0)
		Me.Controls.SetChildIndex(Me.chk_2_1, 0)
		Me.Controls.SetChildIndex(Me.chk_2_2, 0)
		Me.Controls.SetChildIndex(Me.chk_2_3, 0)
		Me.Controls.SetChildIndex(Me.chk_2_4, 0)
		Me.Controls.SetChildIndex(Me.chk_2_5, 0)
		Me.Controls.SetChildIndex(Me.chk_2_6, 0)
		Me.Controls.SetChildIndex(Me.lblResubmit, 0)
		Me.Controls.SetChildIndex(Me.btnTickAll, 0)
		Me.Controls.SetChildIndex(Me.btnUntickAll, 0)
		Me.Controls.SetChildIndex(Me.nck_2_5, 0)
		Me.Controls.SetChildIndex(Me.nck_2_6, 0)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	Friend WithEvents nbtDone As WelroDex.NewButton
	Friend WithEvents nbtCancel As WelroDex.NewButton
	Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
	Friend WithEvents nck_1_0 As WelroDex.NewCheckBox
	Friend WithEvents nck_1_1 As WelroDex.NewCheckBox
	Friend WithEvents nck_1_2 As WelroDex.NewCheckBox
	Friend WithEvents nck_1_5 As WelroDex.NewCheckBox
	Friend WithEvents nck_1_4 As WelroDex.NewCheckBox
	Friend WithEvents nck_1_3 As WelroDex.NewCheckBox
	Friend WithEvents nck_2_4 As WelroDex.NewCheckBox
	Friend WithEvents nck_2_3 As WelroDex.NewCheckBox
	Friend WithEvents nck_2_2 As WelroDex.NewCheckBox
	Friend WithEvents nck_2_1 As WelroDex.NewCheckBox
	Friend WithEvents nck_2_0 As WelroDex.NewCheckBox
	Friend WithEvents nck_1_6 As WelroDex.NewCheckBox
	Friend WithEvents nbtTickAll As WelroDex.NewButton
	Friend WithEvents nbtUntickAll As WelroDex.NewButton
	Friend WithEvents nck_2_5 As WelroDex.NewCheckBox
	Friend WithEvents nck_2_6 As WelroDex.NewCheckBox
End Class
End Namespace
