Namespace LoginDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginForm
    Inherits LoginDialogs2.LoginForm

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginForm))
        Me.nllForgotPassword = New WelroDex.NewLinkLabel()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.ncoUsername = New WelroDex.NewCombo()
        Me.nckTSAuthAuth = New WelroDex.NewCheckBox()
        Me.ntbPassword = New WelroDex.NewTextBox()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.NewlblUsername = New WelroDex.NewLabel()
        Me.ncoAction = New WelroDex.NewCombo()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'Label2
        '
        Me.Label2.Visible = False
        '
        'txtPassword
        '
        Me.txtPassword.Visible = False
        '
        'lnkForgot
        '
        Me.lnkForgot.Visible = False
        '
        'lblUsername
        '
        Me.lblUsername.Visible = False
        '
        'cboUsername
        '
        Me.cboUsername.Visible = False
        '
        'chkTSAutoAuth
        '
        Me.chkTSAutoAuth.AutoSize = False
        Me.chkTSAutoAuth.Location = New System.Drawing.Point(100, 100)
        Me.chkTSAutoAuth.Size = New System.Drawing.Size(10, 10)
        '
        'nllForgotPassword
        '
        Me.nllForgotPassword.AutoSize = True
        Me.nllForgotPassword.Font = New System.Drawing.Font("Calibri", 8.249999!)
        Me.nllForgotPassword.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.nllForgotPassword.LinkColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.nllForgotPassword.Location = New System.Drawing.Point(208, 187)
        Me.nllForgotPassword.Name = "nllForgotPassword"
        Me.nllForgotPassword.Size = New System.Drawing.Size(99, 15)
        Me.nllForgotPassword.TabIndex = 12
        Me.nllForgotPassword.TabStop = True
        Me.nllForgotPassword.Text = "Forgot Password?"
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Calibri", 8.999999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(324, 269)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 32)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 13
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Calibri", 8.999999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(192, 269)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 32)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 14
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'ncoUsername
        '
        Me.ncoUsername.CheckBoxes = False
        Me.ncoUsername.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoUsername.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoUsername.Font = New System.Drawing.Font("Calibri", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoUsername.ForceAtLeastOneCheck = False
        Me.ncoUsername.ForceRounded = False
        Me.ncoUsername.FormattingEnabled = True
        Me.ncoUsername.Highlight = False
        Me.ncoUsername.InvertBorder = False
        Me.ncoUsername.Location = New System.Drawing.Point(146, 105)
        Me.ncoUsername.Name = "ncoUsername"
        Me.ncoUsername.PopupThreshold = 0
        Me.ncoUsername.Size = New System.Drawing.Size(161, 30)
        Me.ncoUsername.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoUsername.TabIndex = 15
        Me.ncoUsername.TextDisplayPrefix = ""
        '
        'nckTSAuthAuth
        '
        Me.nckTSAuthAuth.AutoSize = True
        Me.nckTSAuthAuth.BackColor = System.Drawing.Color.Transparent
        Me.nckTSAuthAuth.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nckTSAuthAuth.ForeColor = System.Drawing.Color.Transparent
        Me.nckTSAuthAuth.Highlight = False
        Me.nckTSAuthAuth.Location = New System.Drawing.Point(24, 268)
        Me.nckTSAuthAuth.Name = "nckTSAuthAuth"
        Me.nckTSAuthAuth.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckTSAuthAuth.Size = New System.Drawing.Size(136, 33)
        Me.nckTSAuthAuth.TabIndex = 18
        Me.nckTSAuthAuth.Text = "Logged in Auth"
        Me.nckTSAuthAuth.UseVisualStyleBackColor = False
        Me.nckTSAuthAuth.Visible = False
        '
        'ntbPassword
        '
        Me.ntbPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbPassword.EditMaskActual = Nothing
        Me.ntbPassword.Font = New System.Drawing.Font("Calibri", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbPassword.HintText = ""
        Me.ntbPassword.Location = New System.Drawing.Point(146, 152)
        Me.ntbPassword.Multiline = True
        Me.ntbPassword.MultilineNewLook = False
        Me.ntbPassword.Name = "ntbPassword"
        Me.ntbPassword.ReadOnly = True
        Me.ntbPassword.ReadOnlyNewLook = False
        Me.ntbPassword.Size = New System.Drawing.Size(161, 32)
        Me.ntbPassword.TabIndex = 1
        Me.ntbPassword.TabStop = False
        Me.ntbPassword.UsePasswordChar = True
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
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(454, 96)
        Me.NewTitleBar1.TabIndex = 61
        Me.NewTitleBar1.Text = ""
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Calibri", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(62, 159)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(78, 18)
        Me.NewLabel3.TabIndex = 62
        Me.NewLabel3.Text = "Password:"
        '
        'NewlblUsername
        '
        Me.NewlblUsername.AutoSize = True
        Me.NewlblUsername.Font = New System.Drawing.Font("Calibri", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewlblUsername.Location = New System.Drawing.Point(64, 111)
        Me.NewlblUsername.Name = "NewlblUsername"
        Me.NewlblUsername.Size = New System.Drawing.Size(76, 18)
        Me.NewlblUsername.TabIndex = 63
        Me.NewlblUsername.Text = "Username:"
        '
        'ncoAction
        '
        Me.ncoAction.CheckBoxes = False
        Me.ncoAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoAction.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoAction.Font = New System.Drawing.Font("Calibri", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoAction.ForceAtLeastOneCheck = False
        Me.ncoAction.ForceRounded = True
        Me.ncoAction.FormattingEnabled = True
        Me.ncoAction.Highlight = False
        Me.ncoAction.InvertBorder = False
        Me.ncoAction.Items.AddRange(New Object() {"", "", ""})
        Me.ncoAction.Location = New System.Drawing.Point(313, 105)
        Me.ncoAction.Name = "ncoAction"
        Me.ncoAction.PopupThreshold = 0
        Me.ncoAction.Size = New System.Drawing.Size(126, 30)
        Me.ncoAction.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoAction.TabIndex = 66
        Me.ncoAction.TextDisplayPrefix = ""
        '
        'LoginForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(460, 324)
        Me.ControlBox = True
        Me.Controls.Add(Me.ncoAction)
        Me.Controls.Add(Me.NewlblUsername)
        Me.Controls.Add(Me.NewLabel3)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.ntbPassword)
        Me.Controls.Add(Me.nckTSAuthAuth)
        Me.Controls.Add(Me.ncoUsername)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nllForgotPassword)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(460, 295)
        Me.Name = "LoginForm"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Apply Timesheet Authorisation"
        Me.Controls.SetChildIndex(Me.txtPassword, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.lnkForgot, 0)
        Me.Controls.SetChildIndex(Me.lblUsername, 0)
        Me.Controls.SetChildIndex(Me.cboUsername, 0)
        Me.Controls.SetChildIndex(Me.chkTSAutoAuth, 0)
        Me.Controls.SetChildIndex(Me.nllForgotPassword, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.ncoUsername, 0)
        Me.Controls.SetChildIndex(Me.nckTSAuthAuth, 0)
        Me.Controls.SetChildIndex(Me.ntbPassword, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.NewLabel3, 0)
        Me.Controls.SetChildIndex(Me.NewlblUsername, 0)
        Me.Controls.SetChildIndex(Me.ncoAction, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nllForgotPassword As WelroDex.NewLinkLabel
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents ncoUsername As WelroDex.NewCombo
    Friend WithEvents nckTSAuthAuth As WelroDex.NewCheckBox
    Friend WithEvents ntbPassword As WelroDex.NewTextBox
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents NewLabel3 As WelroDex.NewLabel
    Friend WithEvents NewlblUsername As WelroDex.NewLabel
    Friend WithEvents ncoAction As WelroDex.NewCombo
End Class
End Namespace
