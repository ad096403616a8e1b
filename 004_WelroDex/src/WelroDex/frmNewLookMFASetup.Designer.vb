Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookMFASetup
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookMFASetup))
        Me.picQR = New System.Windows.Forms.PictureBox()
        Me.nckRememberMe = New NewCheckBox()
        Me.nbtCancel = New NewButton()
        Me.ntbMFA_6 = New NewTextBox()
        Me.ntbMFA_5 = New NewTextBox()
        Me.ntbMFA_4 = New NewTextBox()
        Me.ntbMFA_3 = New NewTextBox()
        Me.ntbMFA_2 = New NewTextBox()
        Me.ntbMFA_1 = New NewTextBox()
        Me.NewLabel2 = New NewLabel()
        Me.NewLabel1 = New NewLabel()
        Me.NewTitleBar1 = New NewTitleBar()
        CType(Me.picQR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picQR
        '
        Me.picQR.Location = New System.Drawing.Point(250, 140)
        Me.picQR.Name = "picQR"
        Me.picQR.Size = New System.Drawing.Size(300, 300)
        Me.picQR.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picQR.TabIndex = 82
        Me.picQR.TabStop = False
        '
        'nckRememberMe
        '
        Me.nckRememberMe.AutoSize = True
        Me.nckRememberMe.BackColor = System.Drawing.Color.Transparent
        Me.nckRememberMe.Font = New System.Drawing.Font("[Font name]", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckRememberMe.ForeColor = System.Drawing.Color.Transparent
        Me.nckRememberMe.Highlight = False
        Me.nckRememberMe.Location = New System.Drawing.Point(280, 534)
        Me.nckRememberMe.Name = "nckRememberMe"
        Me.nckRememberMe.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckRememberMe.Size = New System.Drawing.Size(240, 33)
        Me.nckRememberMe.TabIndex = 86
        Me.nckRememberMe.Text = "[nckRememberMe text]"
        Me.nckRememberMe.UseVisualStyleBackColor = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("[Font name]", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(665, 549)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 85
        Me.nbtCancel.Text = "[nbtCancel text]"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'ntbMFA_6
        '
        Me.ntbMFA_6.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbMFA_6.EditMaskActual = Nothing
        Me.ntbMFA_6.Font = New System.Drawing.Font("[Font name]", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbMFA_6.HintText = ""
        Me.ntbMFA_6.Location = New System.Drawing.Point(475, 495)
        Me.ntbMFA_6.Multiline = True
        Me.ntbMFA_6.MultilineNewLook = False
        Me.ntbMFA_6.Name = "ntbMFA_6"
        Me.ntbMFA_6.ReadOnly = True
        Me.ntbMFA_6.ReadOnlyNewLook = False
        Me.ntbMFA_6.Size = New System.Drawing.Size(30, 33)
        Me.ntbMFA_6.TabIndex = 5
        Me.ntbMFA_6.TabStop = False
        Me.ntbMFA_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ntbMFA_6.UsePasswordChar = False
        '
        'ntbMFA_5
        '
        Me.ntbMFA_5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbMFA_5.EditMaskActual = Nothing
        Me.ntbMFA_5.Font = New System.Drawing.Font("[Font name]", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbMFA_5.HintText = ""
        Me.ntbMFA_5.Location = New System.Drawing.Point(439, 495)
        Me.ntbMFA_5.Multiline = True
        Me.ntbMFA_5.MultilineNewLook = False
        Me.ntbMFA_5.Name = "ntbMFA_5"
        Me.ntbMFA_5.ReadOnly = True
        Me.ntbMFA_5.ReadOnlyNewLook = False
        Me.ntbMFA_5.Size = New System.Drawing.Size(30, 33)
        Me.ntbMFA_5.TabIndex = 4
        Me.ntbMFA_5.TabStop = False
        Me.ntbMFA_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ntbMFA_5.UsePasswordChar = False
        '
        'ntbMFA_4
        '
        Me.ntbMFA_4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbMFA_4.EditMaskActual = Nothing
        Me.ntbMFA_4.Font = New System.Drawing.Font("[Font name]", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbMFA_4.HintText = ""
        Me.ntbMFA_4.Location = New System.Drawing.Point(403, 495)
        Me.ntbMFA_4.Multiline = True
        Me.ntbMFA_4.MultilineNewLook = False
        Me.ntbMFA_4.Name = "ntbMFA_4"
        Me.ntbMFA_4.ReadOnly = True
        Me.ntbMFA_4.ReadOnlyNewLook = False
        Me.ntbMFA_4.Size = New System.Drawing.Size(30, 33)
        Me.ntbMFA_4.TabIndex = 3
        Me.ntbMFA_4.TabStop = False
        Me.ntbMFA_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ntbMFA_4.UsePasswordChar = False
        '
        'ntbMFA_3
        '
        Me.ntbMFA_3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbMFA_3.EditMaskActual = Nothing
        Me.ntbMFA_3.Font = New System.Drawing.Font("[Font name]", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbMFA_3.HintText = ""
        Me.ntbMFA_3.Location = New System.Drawing.Point(367, 495)
        Me.ntbMFA_3.Multiline = True
        Me.ntbMFA_3.MultilineNewLook = False
        Me.ntbMFA_3.Name = "ntbMFA_3"
        Me.ntbMFA_3.ReadOnly = True
        Me.ntbMFA_3.ReadOnlyNewLook = False
        Me.ntbMFA_3.Size = New System.Drawing.Size(30, 33)
        Me.ntbMFA_3.TabIndex = 2
        Me.ntbMFA_3.TabStop = False
        Me.ntbMFA_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ntbMFA_3.UsePasswordChar = False
        '
        'ntbMFA_2
        '
        Me.ntbMFA_2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbMFA_2.EditMaskActual = Nothing
        Me.ntbMFA_2.Font = New System.Drawing.Font("[Font name]", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbMFA_2.HintText = ""
        Me.ntbMFA_2.Location = New System.Drawing.Point(331, 495)
        Me.ntbMFA_2.Multiline = True
        Me.ntbMFA_2.MultilineNewLook = False
        Me.ntbMFA_2.Name = "ntbMFA_2"
        Me.ntbMFA_2.ReadOnly = True
        Me.ntbMFA_2.ReadOnlyNewLook = False
        Me.ntbMFA_2.Size = New System.Drawing.Size(30, 33)
        Me.ntbMFA_2.TabIndex = 1
        Me.ntbMFA_2.TabStop = False
        Me.ntbMFA_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ntbMFA_2.UsePasswordChar = False
        '
        'ntbMFA_1
        '
        Me.ntbMFA_1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbMFA_1.EditMaskActual = Nothing
        Me.ntbMFA_1.Font = New System.Drawing.Font("[Font name]", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbMFA_1.HintText = ""
        Me.ntbMFA_1.Location = New System.Drawing.Point(295, 495)
        Me.ntbMFA_1.Multiline = True
        Me.ntbMFA_1.MultilineNewLook = False
        Me.ntbMFA_1.Name = "ntbMFA_1"
        Me.ntbMFA_1.ReadOnly = True
        Me.ntbMFA_1.ReadOnlyNewLook = False
        Me.ntbMFA_1.Size = New System.Drawing.Size(30, 33)
        Me.ntbMFA_1.TabIndex = 0
        Me.ntbMFA_1.TabStop = False
        Me.ntbMFA_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ntbMFA_1.UsePasswordChar = False
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("[Font name]", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(145, 458)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(401, 18)
        Me.NewLabel2.TabIndex = 84
        Me.NewLabel2.Text = "[NewLabel2 text]"
        '
        'NewLabel1
        '
        Me.NewLabel1.Font = New System.Drawing.Font("[Font name]", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(145, 89)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(511, 48)
        Me.NewLabel1.TabIndex = 83
        Me.NewLabel1.Text = "[NewLabel1 text]"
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
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(794, 96)
        Me.NewTitleBar1.TabIndex = 81
        Me.NewTitleBar1.Text = "[NewTitleBar1 text]"
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'frmNewLookMFASetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.nckRememberMe)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.ntbMFA_6)
        Me.Controls.Add(Me.ntbMFA_5)
        Me.Controls.Add(Me.ntbMFA_4)
        Me.Controls.Add(Me.ntbMFA_3)
        Me.Controls.Add(Me.ntbMFA_2)
        Me.Controls.Add(Me.ntbMFA_1)
        Me.Controls.Add(Me.NewLabel2)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.picQR)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmNewLookMFASetup"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookMFASetup"
        CType(Me.picQR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents picQR As System.Windows.Forms.PictureBox
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents ntbMFA_1 As NewTextBox
    Friend WithEvents ntbMFA_2 As NewTextBox
    Friend WithEvents ntbMFA_3 As NewTextBox
    Friend WithEvents ntbMFA_4 As NewTextBox
    Friend WithEvents ntbMFA_5 As NewTextBox
    Friend WithEvents ntbMFA_6 As NewTextBox
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nckRememberMe As NewCheckBox
End Class
End Namespace
