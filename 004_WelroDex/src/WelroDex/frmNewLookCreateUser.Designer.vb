Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookCreateUser
    Inherits WelroDex.frmCreateUser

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookCreateUser))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nllblUsername = New WelroDex.NewLabel()
        Me.nllblPassword = New WelroDex.NewLabel()
        Me.nllblConfirmPassword = New WelroDex.NewLabel()
        Me.nltxtUsername = New WelroDex.NewTextBox()
        Me.nltxtPassword = New WelroDex.NewTextBox()
        Me.nltxtConfirmPassword = New WelroDex.NewTextBox()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Size = New System.Drawing.Size(0, 0)
        Me.btnOK.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(100, 100)
        Me.txtUsername.Size = New System.Drawing.Size(0, 20)
        Me.txtUsername.Visible = False
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(100, 100)
        Me.txtPassword.Size = New System.Drawing.Size(0, 20)
        Me.txtPassword.Visible = False
        '
        'txtPasswordConf
        '
        Me.txtPasswordConf.Location = New System.Drawing.Point(100, 100)
        Me.txtPasswordConf.Size = New System.Drawing.Size(0, 20)
        Me.txtPasswordConf.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(100, 100)
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(100, 100)
        Me.Label3.Visible = False
        '
        'NewTitleBar1
        '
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(446, 56)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Cloud Roster Login"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(314, 242)
        Me.nbtDone.Name = "nbtDone"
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
        Me.nbtCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(184, 242)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nllblUsername
        '
        Me.nllblUsername.AutoSize = True
        Me.nllblUsername.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblUsername.Location = New System.Drawing.Point(95, 74)
        Me.nllblUsername.Name = "nllblUsername"
        Me.nllblUsername.Size = New System.Drawing.Size(78, 18)
        Me.nllblUsername.TabIndex = 79
        Me.nllblUsername.Text = "Username"
        '
        'nllblPassword
        '
        Me.nllblPassword.AutoSize = True
        Me.nllblPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblPassword.Location = New System.Drawing.Point(97, 134)
        Me.nllblPassword.Name = "nllblPassword"
        Me.nllblPassword.Size = New System.Drawing.Size(76, 18)
        Me.nllblPassword.TabIndex = 80
        Me.nllblPassword.Text = "Password"
        '
        'nllblConfirmPassword
        '
        Me.nllblConfirmPassword.AutoSize = True
        Me.nllblConfirmPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblConfirmPassword.Location = New System.Drawing.Point(36, 193)
        Me.nllblConfirmPassword.Name = "nllblConfirmPassword"
        Me.nllblConfirmPassword.Size = New System.Drawing.Size(138, 18)
        Me.nllblConfirmPassword.TabIndex = 81
        Me.nllblConfirmPassword.Text = "Confirm Password"
        '
        'nltxtUsername
        '
        Me.nltxtUsername.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtUsername.EditMaskActual = Nothing
        Me.nltxtUsername.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtUsername.HintText = ""
        Me.nltxtUsername.Location = New System.Drawing.Point(186, 65)
        Me.nltxtUsername.Multiline = True
        Me.nltxtUsername.MultilineNewLook = False
        Me.nltxtUsername.Name = "nltxtUsername"
        Me.nltxtUsername.ReadOnly = True
        Me.nltxtUsername.Size = New System.Drawing.Size(217, 33)
        Me.nltxtUsername.TabIndex = 82
        Me.nltxtUsername.TabStop = False
        Me.nltxtUsername.UsePasswordChar = False
        '
        'nltxtPassword
        '
        Me.nltxtPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtPassword.EditMaskActual = Nothing
        Me.nltxtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtPassword.HintText = ""
        Me.nltxtPassword.Location = New System.Drawing.Point(186, 125)
        Me.nltxtPassword.Multiline = True
        Me.nltxtPassword.MultilineNewLook = False
        Me.nltxtPassword.Name = "nltxtPassword"
        Me.nltxtPassword.ReadOnly = True
        Me.nltxtPassword.Size = New System.Drawing.Size(217, 33)
        Me.nltxtPassword.TabIndex = 83
        Me.nltxtPassword.TabStop = False
        Me.nltxtPassword.UsePasswordChar = True
        Me.nltxtPassword.UseSystemPasswordChar = True
        '
        'nltxtConfirmPassword
        '
        Me.nltxtConfirmPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtConfirmPassword.EditMaskActual = Nothing
        Me.nltxtConfirmPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtConfirmPassword.HintText = ""
        Me.nltxtConfirmPassword.Location = New System.Drawing.Point(186, 183)
        Me.nltxtConfirmPassword.Multiline = True
        Me.nltxtConfirmPassword.MultilineNewLook = False
        Me.nltxtConfirmPassword.Name = "nltxtConfirmPassword"
        Me.nltxtConfirmPassword.ReadOnly = True
        Me.nltxtConfirmPassword.Size = New System.Drawing.Size(217, 33)
        Me.nltxtConfirmPassword.TabIndex = 84
        Me.nltxtConfirmPassword.TabStop = False
        Me.nltxtConfirmPassword.UsePasswordChar = True
        Me.nltxtConfirmPassword.UseSystemPasswordChar = True
        '
        'frmNewLookCreateUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(452, 295)
        Me.Controls.Add(Me.nltxtConfirmPassword)
        Me.Controls.Add(Me.nltxtPassword)
        Me.Controls.Add(Me.nltxtUsername)
        Me.Controls.Add(Me.nllblConfirmPassword)
        Me.Controls.Add(Me.nllblPassword)
        Me.Controls.Add(Me.nllblUsername)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.Name = "frmNewLookCreateUser"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookCreateUser"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.txtUsername, 0)
        Me.Controls.SetChildIndex(Me.txtPassword, 0)
        Me.Controls.SetChildIndex(Me.txtPasswordConf, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.nllblUsername, 0)
        Me.Controls.SetChildIndex(Me.nllblPassword, 0)
        Me.Controls.SetChildIndex(Me.nllblConfirmPassword, 0)
        Me.Controls.SetChildIndex(Me.nltxtUsername, 0)
        Me.Controls.SetChildIndex(Me.nltxtPassword, 0)
        Me.Controls.SetChildIndex(Me.nltxtConfirmPassword, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nllblUsername As NewLabel
    Friend WithEvents nllblPassword As NewLabel
    Friend WithEvents nllblConfirmPassword As NewLabel
    Friend WithEvents nltxtUsername As NewTextBox
    Friend WithEvents nltxtPassword As NewTextBox
    Friend WithEvents nltxtConfirmPassword As NewTextBox
End Class
End Namespace
