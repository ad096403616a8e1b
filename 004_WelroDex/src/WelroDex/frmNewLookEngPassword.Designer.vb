Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookEngPassword
    Inherits WelroDex.frmEngPass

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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookEngPassword))
		Me.NewTitleBar1 = New WelroDex.NewTitleBar()
		Me.nbtDone = New WelroDex.NewButton()
		Me.nbtCancel = New WelroDex.NewButton()
		Me.nltxtPassword = New WelroDex.NewTextBox()
		Me.NewLabel1 = New WelroDex.NewLabel()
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
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(100, 100)
		Me.Label1.Visible = False
		'
		'txtPassword
		'
		Me.txtPassword.Location = New System.Drawing.Point(100, 100)
		Me.txtPassword.Size = New System.Drawing.Size(0, 20)
		Me.txtPassword.Visible = False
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
		Me.NewTitleBar1.Size = New System.Drawing.Size(428, 47)
		Me.NewTitleBar1.TabIndex = 72
		Me.NewTitleBar1.Text = "NewTitleBar1"
		Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
		Me.NewTitleBar1.TitleVisible = True
		'
		'nbtDone
		'
		Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.nbtDone.FlatAppearance.BorderSize = 0
		Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.nbtDone.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nbtDone.Highlight = True
		Me.nbtDone.InvertBorder = True
		Me.nbtDone.Location = New System.Drawing.Point(296, 155)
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
		Me.nbtCancel.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nbtCancel.Highlight = False
		Me.nbtCancel.InvertBorder = True
		Me.nbtCancel.Location = New System.Drawing.Point(166, 155)
		Me.nbtCancel.Name = "nbtCancel"
		Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
		Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
		Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
		Me.nbtCancel.TabIndex = 77
		Me.nbtCancel.Text = "Cancel"
		Me.nbtCancel.UseVisualStyleBackColor = False
		Me.nbtCancel.VeryRound = False
		'
		'nltxtPassword
		'
		Me.nltxtPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.nltxtPassword.EditMaskActual = Nothing
		Me.nltxtPassword.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.nltxtPassword.HintText = ""
		Me.nltxtPassword.Location = New System.Drawing.Point(166, 87)
		Me.nltxtPassword.Multiline = True
		Me.nltxtPassword.MultilineNewLook = False
		Me.nltxtPassword.Name = "nltxtPassword"
		Me.nltxtPassword.ReadOnly = True
		Me.nltxtPassword.Size = New System.Drawing.Size(187, 33)
		Me.nltxtPassword.TabIndex = 79
		Me.nltxtPassword.TabStop = False
		Me.nltxtPassword.UsePasswordChar = True
		Me.nltxtPassword.UseSystemPasswordChar = True
		'
		'NewLabel1
		'
		Me.NewLabel1.AutoSize = True
		Me.NewLabel1.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
		Me.NewLabel1.Location = New System.Drawing.Point(69, 95)
		Me.NewLabel1.Name = "NewLabel1"
		Me.NewLabel1.Size = New System.Drawing.Size(79, 18)
		Me.NewLabel1.TabIndex = 80
		Me.NewLabel1.Text = "Password: "
		'
		'frmNewLookEngPassword
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.ClientSize = New System.Drawing.Size(434, 208)
		Me.Controls.Add(Me.NewLabel1)
		Me.Controls.Add(Me.nltxtPassword)
		Me.Controls.Add(Me.nbtDone)
		Me.Controls.Add(Me.nbtCancel)
		Me.Controls.Add(Me.NewTitleBar1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.MaximumSize = New System.Drawing.Size(2560, 1400)
		Me.Name = "frmNewLookEngPassword"
		Me.Padding = New System.Windows.Forms.Padding(3)
		Me.ShowIcon = False
		Me.Text = "frmNewLookEngPassword"
		Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
		Me.Controls.SetChildIndex(Me.nbtCancel, 0)
		Me.Controls.SetChildIndex(Me.nbtDone, 0)
		Me.Controls.SetChildIndex(Me.btnOK, 0)
		Me.Controls.SetChildIndex(Me.btnCancel, 0)
		Me.Controls.SetChildIndex(Me.Label1, 0)
		Me.Controls.SetChildIndex(Me.txtPassword, 0)
		Me.Controls.SetChildIndex(Me.nltxtPassword, 0)
		Me.Controls.SetChildIndex(Me.NewLabel1, 0)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
	Friend WithEvents nbtDone As WelroDex.NewButton
	Friend WithEvents nbtCancel As WelroDex.NewButton
	Friend WithEvents nltxtPassword As WelroDex.NewTextBox
	Friend WithEvents NewLabel1 As WelroDex.NewLabel

End Class
End Namespace
