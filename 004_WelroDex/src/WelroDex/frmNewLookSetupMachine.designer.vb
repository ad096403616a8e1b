Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSetupMachine
    Inherits frmSetupMachine


    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nbtNext As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nlpnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents nlbInstallCode As NewLabel
    Friend WithEvents nlbUsername As NewLabel
    Friend WithEvents nbtPrev As NewButton
    Friend WithEvents nlpnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents nltxtComputerName As NewTextBox
    Friend WithEvents nloptNewInstall As NewGroupOption
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents nloptReinstall As NewGroupOption
    Friend WithEvents NewLabel4 As NewLabel
    Friend WithEvents NewLabel5 As NewLabel
    Friend WithEvents nlcbUsername As NewCombo
    Friend WithEvents ntbPassword As NewTextBox
    Friend WithEvents ntbDisplayName As NewTextBox
    Friend WithEvents nlbPassword As NewLabel
    Friend WithEvents ntbEmail As NewTextBox
    Friend WithEvents nllResetPassword As NewLinkLabel

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSetupMachine))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtNext = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nlpnlStep1 = New System.Windows.Forms.Panel()
        Me.nllResetPassword = New WelroDex.NewLinkLabel()
        Me.nlbPassword = New WelroDex.NewLabel()
        Me.nlbInstallCode = New WelroDex.NewLabel()
        Me.nlbUsername = New WelroDex.NewLabel()
        Me.ntbPassword = New WelroDex.NewTextBox()
        Me.ntbDisplayName = New WelroDex.NewTextBox()
        Me.ntbEmail = New WelroDex.NewTextBox()
        Me.nbtPrev = New WelroDex.NewButton()
        Me.nlpnlStep2 = New System.Windows.Forms.Panel()
        Me.nloptReinstall = New WelroDex.NewGroupOption()
        Me.NewLabel5 = New WelroDex.NewLabel()
        Me.nlcbUsername = New WelroDex.NewCombo()
        Me.NewLabel4 = New WelroDex.NewLabel()
        Me.nloptNewInstall = New WelroDex.NewGroupOption()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.nltxtComputerName = New WelroDex.NewTextBox()
        Me.pnlStep1.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.optNew.SuspendLayout()
        Me.optReinstall.SuspendLayout()
        Me.nlpnlStep1.SuspendLayout()
        Me.nlpnlStep2.SuspendLayout()
        Me.nloptReinstall.SuspendLayout()
        Me.nloptNewInstall.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStep1
        '
        Me.pnlStep1.Location = New System.Drawing.Point(100, 87)
        Me.pnlStep1.Size = New System.Drawing.Size(0, 0)
        Me.pnlStep1.Visible = False
        '
        'lblInstruct
        '
        Me.lblInstruct.Dock = System.Windows.Forms.DockStyle.None
        Me.lblInstruct.Location = New System.Drawing.Point(100, 87)
        Me.lblInstruct.Size = New System.Drawing.Size(0, 0)
        Me.lblInstruct.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(-229, -83)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(-229, -83)
        Me.btnNext.Size = New System.Drawing.Size(0, 0)
        Me.btnNext.Visible = False
        '
        'pnlStep2
        '
        Me.pnlStep2.Location = New System.Drawing.Point(100, 87)
        Me.pnlStep2.Size = New System.Drawing.Size(0, 0)
        '
        'optNew
        '
        Me.optNew.Controls.SetChildIndex(Me.Label2, 0)
        Me.optNew.Controls.SetChildIndex(Me.txtLocation, 0)
        '
        'optReinstall
        '
        Me.optReinstall.Controls.SetChildIndex(Me.Label3, 0)
        Me.optReinstall.Controls.SetChildIndex(Me.Label4, 0)
        Me.optReinstall.Controls.SetChildIndex(Me.cboExist, 0)
        '
        'btnPrev
        '
        Me.btnPrev.Location = New System.Drawing.Point(-229, -83)
        Me.btnPrev.Size = New System.Drawing.Size(0, 0)
        Me.btnPrev.Visible = False
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(100, 100)
        Me.txtEmail.Size = New System.Drawing.Size(10, 20)
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(100, 100)
        Me.txtPassword.Size = New System.Drawing.Size(10, 20)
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(465, 67)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Setup this machine"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtNext
        '
        Me.nbtNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtNext.FlatAppearance.BorderSize = 0
        Me.nbtNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtNext.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtNext.Highlight = True
        Me.nbtNext.InvertBorder = True
        Me.nbtNext.Location = New System.Drawing.Point(333, 364)
        Me.nbtNext.Name = "nbtNext"
        Me.nbtNext.OverrideButtonColours = False
        Me.nbtNext.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtNext.Size = New System.Drawing.Size(115, 33)
        Me.nbtNext.Style = WelroDex.NewButton.NewButtonStyle.FORWARD
        Me.nbtNext.TabIndex = 78
        Me.nbtNext.Text = "Next"
        Me.nbtNext.UseVisualStyleBackColor = False
        Me.nbtNext.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(91, 364)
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
        'nlpnlStep1
        '
        Me.nlpnlStep1.Controls.Add(Me.nllResetPassword)
        Me.nlpnlStep1.Controls.Add(Me.nlbPassword)
        Me.nlpnlStep1.Controls.Add(Me.nlbInstallCode)
        Me.nlpnlStep1.Controls.Add(Me.nlbUsername)
        Me.nlpnlStep1.Controls.Add(Me.ntbPassword)
        Me.nlpnlStep1.Controls.Add(Me.ntbDisplayName)
        Me.nlpnlStep1.Controls.Add(Me.ntbEmail)
        Me.nlpnlStep1.Location = New System.Drawing.Point(24, 74)
        Me.nlpnlStep1.Name = "nlpnlStep1"
        Me.nlpnlStep1.Size = New System.Drawing.Size(422, 284)
        Me.nlpnlStep1.TabIndex = 138
        '
        'nllResetPassword
        '
        Me.nllResetPassword.AutoSize = True
        Me.nllResetPassword.Font = New System.Drawing.Font("Arial", 8.249999!)
        Me.nllResetPassword.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.nllResetPassword.LinkColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.nllResetPassword.Location = New System.Drawing.Point(237, 223)
        Me.nllResetPassword.Name = "nllResetPassword"
        Me.nllResetPassword.Size = New System.Drawing.Size(93, 15)
        Me.nllResetPassword.TabIndex = 13
        Me.nllResetPassword.TabStop = True
        Me.nllResetPassword.Text = "Reset Password?"
        '
        'nlbPassword
        '
        Me.nlbPassword.AutoSize = True
        Me.nlbPassword.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbPassword.Location = New System.Drawing.Point(94, 166)
        Me.nlbPassword.Name = "nlbPassword"
        Me.nlbPassword.Size = New System.Drawing.Size(76, 18)
        Me.nlbPassword.TabIndex = 8
        Me.nlbPassword.Text = "Password"
        '
        'nlbInstallCode
        '
        Me.nlbInstallCode.AutoSize = True
        Me.nlbInstallCode.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbInstallCode.Location = New System.Drawing.Point(91, 93)
        Me.nlbInstallCode.Name = "nlbInstallCode"
        Me.nlbInstallCode.Size = New System.Drawing.Size(107, 18)
        Me.nlbInstallCode.TabIndex = 1
        Me.nlbInstallCode.Text = "Computer Name"
        '
        'nlbUsername
        '
        Me.nlbUsername.AutoSize = True
        Me.nlbUsername.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbUsername.Location = New System.Drawing.Point(91, 22)
        Me.nlbUsername.Name = "nlbUsername"
        Me.nlbUsername.Size = New System.Drawing.Size(104, 18)
        Me.nlbUsername.TabIndex = 0
        Me.nlbUsername.Text = "Username"
        '
        'ntbPassword
        '
        Me.ntbPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbPassword.EditMaskActual = Nothing
        Me.ntbPassword.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbPassword.HintText = ""
        Me.ntbPassword.Location = New System.Drawing.Point(94, 187)
        Me.ntbPassword.Multiline = True
        Me.ntbPassword.MultilineNewLook = False
        Me.ntbPassword.Name = "ntbPassword"
        Me.ntbPassword.ReadOnly = True
        Me.ntbPassword.ReadOnlyNewLook = False
        Me.ntbPassword.Size = New System.Drawing.Size(236, 33)
        Me.ntbPassword.TabIndex = 6
        Me.ntbPassword.TabStop = False
        Me.ntbPassword.UsePasswordChar = True
        '
        'ntbDisplayName
        '
        Me.ntbDisplayName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbDisplayName.EditMaskActual = Nothing
        Me.ntbDisplayName.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbDisplayName.HintText = ""
        Me.ntbDisplayName.Location = New System.Drawing.Point(94, 43)
        Me.ntbDisplayName.Multiline = True
        Me.ntbDisplayName.MultilineNewLook = False
        Me.ntbDisplayName.Name = "ntbDisplayName"
        Me.ntbDisplayName.ReadOnly = True
        Me.ntbDisplayName.ReadOnlyNewLook = False
        Me.ntbDisplayName.Size = New System.Drawing.Size(238, 33)
        Me.ntbDisplayName.TabIndex = 4
        Me.ntbDisplayName.TabStop = False
        Me.ntbDisplayName.UsePasswordChar = False
        '
        'ntbEmail
        '
        Me.ntbEmail.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbEmail.EditMaskActual = Nothing
        Me.ntbEmail.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbEmail.HintText = ""
        Me.ntbEmail.Location = New System.Drawing.Point(94, 115)
        Me.ntbEmail.Multiline = True
        Me.ntbEmail.MultilineNewLook = False
        Me.ntbEmail.Name = "ntbEmail"
        Me.ntbEmail.ReadOnly = True
        Me.ntbEmail.ReadOnlyNewLook = False
        Me.ntbEmail.Size = New System.Drawing.Size(238, 33)
        Me.ntbEmail.TabIndex = 5
        Me.ntbEmail.TabStop = False
        Me.ntbEmail.UsePasswordChar = False
        '
        'nbtPrev
        '
        Me.nbtPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtPrev.Enabled = False
        Me.nbtPrev.FlatAppearance.BorderSize = 0
        Me.nbtPrev.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPrev.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPrev.Highlight = False
        Me.nbtPrev.InvertBorder = True
        Me.nbtPrev.Location = New System.Drawing.Point(212, 364)
        Me.nbtPrev.Name = "nbtPrev"
        Me.nbtPrev.OverrideButtonColours = False
        Me.nbtPrev.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtPrev.Size = New System.Drawing.Size(115, 33)
        Me.nbtPrev.Style = WelroDex.NewButton.NewButtonStyle.BACK
        Me.nbtPrev.TabIndex = 139
        Me.nbtPrev.Text = ""
        Me.nbtPrev.UseVisualStyleBackColor = False
        Me.nbtPrev.VeryRound = False
        '
        'nlpnlStep2
        '
        Me.nlpnlStep2.Controls.Add(Me.nloptReinstall)
        Me.nlpnlStep2.Controls.Add(Me.nloptNewInstall)
        Me.nlpnlStep2.Location = New System.Drawing.Point(24, 75)
        Me.nlpnlStep2.Name = "nlpnlStep2"
        Me.nlpnlStep2.Size = New System.Drawing.Size(422, 284)
        Me.nlpnlStep2.TabIndex = 140
        Me.nlpnlStep2.Visible = False
        '
        'nloptReinstall
        '
        Me.nloptReinstall.Checked = False
        Me.nloptReinstall.Controls.Add(Me.NewLabel5)
        Me.nloptReinstall.Controls.Add(Me.nlcbUsername)
        Me.nloptReinstall.Controls.Add(Me.NewLabel4)
        Me.nloptReinstall.HideContainer = False
        Me.nloptReinstall.Location = New System.Drawing.Point(14, 100)
        Me.nloptReinstall.Name = "nloptReinstall"
        Me.nloptReinstall.Size = New System.Drawing.Size(393, 125)
        Me.nloptReinstall.TabIndex = 2
        Me.nloptReinstall.Text = "Uninstall BridaTo, clean my registry, sign out and then install again."
        '
        'NewLabel5
        '
        Me.NewLabel5.AutoSize = True
        Me.NewLabel5.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel5.Location = New System.Drawing.Point(18, 32)
        Me.NewLabel5.Name = "NewLabel5"
        Me.NewLabel5.Size = New System.Drawing.Size(317, 36)
        Me.NewLabel5.TabIndex = 7
        Me.NewLabel5.Text = "Install Code"
        '
        'nlcbUsername
        '
        Me.nlcbUsername.CheckBoxes = False
        Me.nlcbUsername.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcbUsername.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcbUsername.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcbUsername.ForceAtLeastOneCheck = False
        Me.nlcbUsername.ForceRounded = False
        Me.nlcbUsername.FormattingEnabled = True
        Me.nlcbUsername.Highlight = False
        Me.nlcbUsername.InvertBorder = False
        Me.nlcbUsername.Location = New System.Drawing.Point(215, 79)
        Me.nlcbUsername.Name = "nlcbUsername"
        Me.nlcbUsername.PopupThreshold = 0
        Me.nlcbUsername.Size = New System.Drawing.Size(158, 30)
        Me.nlcbUsername.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcbUsername.TabIndex = 6
        Me.nlcbUsername.TextDisplayPrefix = ""
        '
        'NewLabel4
        '
        Me.NewLabel4.AutoSize = True
        Me.NewLabel4.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel4.Location = New System.Drawing.Point(20, 87)
        Me.NewLabel4.Name = "NewLabel4"
        Me.NewLabel4.Size = New System.Drawing.Size(168, 18)
        Me.NewLabel4.TabIndex = 5
        Me.NewLabel4.Text = "Exists for"
        '
        'nloptNewInstall
        '
        Me.nloptNewInstall.Checked = True
        Me.nloptNewInstall.Controls.Add(Me.NewLabel3)
        Me.nloptNewInstall.Controls.Add(Me.nltxtComputerName)
        Me.nloptNewInstall.HideContainer = False
        Me.nloptNewInstall.Location = New System.Drawing.Point(14, 8)
        Me.nloptNewInstall.Name = "nloptNewInstall"
        Me.nloptNewInstall.Size = New System.Drawing.Size(393, 86)
        Me.nloptNewInstall.TabIndex = 1
        Me.nloptNewInstall.Text = "Install a new copy of BridaTo"
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(20, 42)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(168, 18)
        Me.NewLabel3.TabIndex = 5
        Me.NewLabel3.Text = "Exists for"
        '
        'nltxtComputerName
        '
        Me.nltxtComputerName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtComputerName.EditMaskActual = Nothing
        Me.nltxtComputerName.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtComputerName.HintText = ""
        Me.nltxtComputerName.Location = New System.Drawing.Point(215, 33)
        Me.nltxtComputerName.Multiline = True
        Me.nltxtComputerName.MultilineNewLook = False
        Me.nltxtComputerName.Name = "nltxtComputerName"
        Me.nltxtComputerName.ReadOnly = True
        Me.nltxtComputerName.ReadOnlyNewLook = False
        Me.nltxtComputerName.Size = New System.Drawing.Size(158, 33)
        Me.nltxtComputerName.TabIndex = 0
        Me.nltxtComputerName.TabStop = False
        Me.nltxtComputerName.UsePasswordChar = False
        '
        'frmNewLookSetupMachine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(471, 417)
        Me.Controls.Add(Me.nbtPrev)
        Me.Controls.Add(Me.nbtNext)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nlpnlStep1)
        Me.Controls.Add(Me.nlpnlStep2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(200, 117)
        Me.Name = "frmNewLookSetupMachine"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookSetupMachine"
        Me.Controls.SetChildIndex(Me.nlpnlStep2, 0)
        Me.Controls.SetChildIndex(Me.nlpnlStep1, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtNext, 0)
        Me.Controls.SetChildIndex(Me.pnlStep2, 0)
        Me.Controls.SetChildIndex(Me.pnlStep1, 0)
        Me.Controls.SetChildIndex(Me.lblInstruct, 0)
        Me.Controls.SetChildIndex(Me.btnNext, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnPrev, 0)
        Me.Controls.SetChildIndex(Me.nbtPrev, 0)
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep1.PerformLayout()
        Me.pnlStep2.ResumeLayout(False)
        Me.optNew.ResumeLayout(False)
        Me.optNew.PerformLayout()
        Me.optReinstall.ResumeLayout(False)
        Me.optReinstall.PerformLayout()
        Me.nlpnlStep1.ResumeLayout(False)
        Me.nlpnlStep1.PerformLayout()
        Me.nlpnlStep2.ResumeLayout(False)
        Me.nloptReinstall.ResumeLayout(False)
        Me.nloptReinstall.PerformLayout()
        Me.nloptNewInstall.ResumeLayout(False)
        Me.nloptNewInstall.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
