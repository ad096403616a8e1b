Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookOnboardingLinkToExisting
    Inherits frmOnboardingLinkToExisting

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookOnboardingLinkToExisting))
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nllblFlareAPIKey = New WelroDex.NewLabel()
        Me.nltxtAPIKey = New WelroDex.NewTextBox()
        Me.SuspendLayout()
        '
        'lblAPIKey
        '
        Me.lblAPIKey.Location = New System.Drawing.Point(100, 100)
        Me.lblAPIKey.Visible = False
        '
        'btnLink
        '
        Me.btnLink.Location = New System.Drawing.Point(100, 100)
        Me.btnLink.Size = New System.Drawing.Size(0, 0)
        Me.btnLink.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        '
        'txtAPIKey
        '
        Me.txtAPIKey.Location = New System.Drawing.Point(100, 100)
        Me.txtAPIKey.Size = New System.Drawing.Size(0, 20)
        Me.txtAPIKey.Visible = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = False
        Me.nbtDone.Location = New System.Drawing.Point(410, 154)
        Me.nbtDone.Name = "nbtDone"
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
        Me.nbtCancel.Location = New System.Drawing.Point(289, 154)
        Me.nbtCancel.Name = "nbtCancel"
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
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(548, 67)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = "Onboarding"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nllblFlareAPIKey
        '
        Me.nllblFlareAPIKey.AutoSize = True
        Me.nllblFlareAPIKey.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblFlareAPIKey.Location = New System.Drawing.Point(33, 82)
        Me.nllblFlareAPIKey.Name = "nllblFlareAPIKey"
        Me.nllblFlareAPIKey.Size = New System.Drawing.Size(125, 18)
        Me.nllblFlareAPIKey.TabIndex = 85
        Me.nllblFlareAPIKey.Text = "Flare API Key"
        '
        'nltxtAPIKey
        '
        Me.nltxtAPIKey.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtAPIKey.EditMaskActual = Nothing
        Me.nltxtAPIKey.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtAPIKey.HintText = ""
        Me.nltxtAPIKey.Location = New System.Drawing.Point(174, 73)
        Me.nltxtAPIKey.Multiline = True
        Me.nltxtAPIKey.MultilineNewLook = False
        Me.nltxtAPIKey.Name = "nltxtAPIKey"
        Me.nltxtAPIKey.ReadOnly = True
        Me.nltxtAPIKey.ReadOnlyNewLook = False
        Me.nltxtAPIKey.Size = New System.Drawing.Size(345, 33)
        Me.nltxtAPIKey.TabIndex = 86
        Me.nltxtAPIKey.TabStop = False
        Me.nltxtAPIKey.UsePasswordChar = False
        '
        'frmNewLookOnboardingLinkToExisting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(554, 211)
        Me.Controls.Add(Me.nltxtAPIKey)
        Me.Controls.Add(Me.nllblFlareAPIKey)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtDone)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookOnboardingLinkToExisting"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nllblFlareAPIKey, 0)
        Me.Controls.SetChildIndex(Me.lblAPIKey, 0)
        Me.Controls.SetChildIndex(Me.btnLink, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.txtAPIKey, 0)
        Me.Controls.SetChildIndex(Me.nltxtAPIKey, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nllblFlareAPIKey As WelroDex.NewLabel
    Friend WithEvents nltxtAPIKey As WelroDex.NewTextBox
End Class
End Namespace
