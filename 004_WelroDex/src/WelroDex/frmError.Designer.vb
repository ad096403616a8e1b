Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmError
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnDetails = New System.Windows.Forms.Button()
        Me.grpErr = New System.Windows.Forms.GroupBox()
        Me.txtErr = New System.Windows.Forms.TextBox()
        Me.btnIgnore = New System.Windows.Forms.Button()
        Me.lblErr = New System.Windows.Forms.Label()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.nlpnlOverlay = New System.Windows.Forms.Panel()
        Me.nlbtnQuit = New WelroDex.NewButton()
        Me.nlbtnIgnore = New WelroDex.NewButton()
        Me.nlbtnDetails = New WelroDex.NewButton()
        Me.nlgrpErr = New System.Windows.Forms.GroupBox()
        Me.nltxterr = New System.Windows.Forms.TextBox()
        Me.nllblerr = New WelroDex.NewLabel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.tmrBF = New System.Windows.Forms.Timer(Me.components)
        Me.grpErr.SuspendLayout()
        Me.nlpnlOverlay.SuspendLayout()
        Me.nlgrpErr.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(13, 28)
        Me.Label1.Name = StringTable.StringTable.GetMessageText(35168)
        Me.Label1.Size = New System.Drawing.Size(310, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = StringTable.StringTable.GetMessageText(221018)
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(13, 46)
        Me.Label8.Name = StringTable.StringTable.GetMessageText(221104)
        Me.Label8.Size = New System.Drawing.Size(346, 18)
        Me.Label8.TabIndex = 44
        Me.Label8.Text = StringTable.StringTable.GetMessageText(221120)
        '
        'btnDetails
        '
        Me.btnDetails.Location = New System.Drawing.Point(470, 33)
        Me.btnDetails.Name = StringTable.StringTable.GetMessageText(221216)
        Me.btnDetails.Size = New System.Drawing.Size(75, 23)
        Me.btnDetails.TabIndex = 0
        Me.btnDetails.Text = StringTable.StringTable.GetMessageText(221240)
        Me.btnDetails.UseVisualStyleBackColor = True
        '
        'grpErr
        '
        Me.grpErr.Controls.Add(Me.txtErr)
        Me.grpErr.Location = New System.Drawing.Point(16, 147)
        Me.grpErr.Name = StringTable.StringTable.GetMessageText(221264)
        Me.grpErr.Size = New System.Drawing.Size(445, 131)
        Me.grpErr.TabIndex = 51
        Me.grpErr.TabStop = False
        Me.grpErr.Text = StringTable.StringTable.GetMessageText(221280)
        '
        'txtErr
        '
        Me.txtErr.Location = New System.Drawing.Point(6, 19)
        Me.txtErr.Multiline = True
        Me.txtErr.Name = StringTable.StringTable.GetMessageText(221310)
        Me.txtErr.ReadOnly = True
        Me.txtErr.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtErr.Size = New System.Drawing.Size(433, 106)
        Me.txtErr.TabIndex = 3
        '
        'btnIgnore
        '
        Me.btnIgnore.Location = New System.Drawing.Point(470, 62)
        Me.btnIgnore.Name = StringTable.StringTable.GetMessageText(221326)
        Me.btnIgnore.Size = New System.Drawing.Size(75, 23)
        Me.btnIgnore.TabIndex = 1
        Me.btnIgnore.Text = StringTable.StringTable.GetMessageText(221348)
        Me.btnIgnore.UseVisualStyleBackColor = True
        Me.btnIgnore.Visible = False
        '
        'lblErr
        '
        Me.lblErr.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErr.ForeColor = System.Drawing.Color.Blue
        Me.lblErr.Location = New System.Drawing.Point(12, 87)
        Me.lblErr.Name = StringTable.StringTable.GetMessageText(221364)
        Me.lblErr.Size = New System.Drawing.Size(440, 57)
        Me.lblErr.TabIndex = 54
        Me.lblErr.Text = StringTable.StringTable.GetMessageText(221380)
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(470, 91)
        Me.btnQuit.Name = StringTable.StringTable.GetMessageText(221418)
        Me.btnQuit.Size = New System.Drawing.Size(75, 23)
        Me.btnQuit.TabIndex = 2
        Me.btnQuit.Text = StringTable.StringTable.GetMessageText(26196)
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'nlpnlOverlay
        '
        Me.nlpnlOverlay.BackColor = System.Drawing.Color.White
        Me.nlpnlOverlay.Controls.Add(Me.nlbtnQuit)
        Me.nlpnlOverlay.Controls.Add(Me.nlbtnIgnore)
        Me.nlpnlOverlay.Controls.Add(Me.nlbtnDetails)
        Me.nlpnlOverlay.Controls.Add(Me.nlgrpErr)
        Me.nlpnlOverlay.Controls.Add(Me.nllblerr)
        Me.nlpnlOverlay.Controls.Add(Me.NewLabel2)
        Me.nlpnlOverlay.Controls.Add(Me.NewLabel1)
        Me.nlpnlOverlay.Location = New System.Drawing.Point(470, 28)
        Me.nlpnlOverlay.Name = StringTable.StringTable.GetMessageText(221436)
        Me.nlpnlOverlay.Size = New System.Drawing.Size(611, 265)
        Me.nlpnlOverlay.TabIndex = 55
        Me.nlpnlOverlay.Visible = False
        '
        'nlbtnQuit
        '
        Me.nlbtnQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnQuit.FlatAppearance.BorderSize = 0
        Me.nlbtnQuit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnQuit.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnQuit.Highlight = False
        Me.nlbtnQuit.InvertBorder = False
        Me.nlbtnQuit.Location = New System.Drawing.Point(500, 91)
        Me.nlbtnQuit.Name = StringTable.StringTable.GetMessageText(221464)
        Me.nlbtnQuit.OverrideButtonColours = False
        Me.nlbtnQuit.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnQuit.Size = New System.Drawing.Size(99, 33)
        Me.nlbtnQuit.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlbtnQuit.TabIndex = 6
        Me.nlbtnQuit.Text = StringTable.StringTable.GetMessageText(221486)
        Me.nlbtnQuit.UseVisualStyleBackColor = False
        Me.nlbtnQuit.VeryRound = False
        '
        'nlbtnIgnore
        '
        Me.nlbtnIgnore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnIgnore.FlatAppearance.BorderSize = 0
        Me.nlbtnIgnore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnIgnore.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnIgnore.Highlight = False
        Me.nlbtnIgnore.InvertBorder = False
        Me.nlbtnIgnore.Location = New System.Drawing.Point(500, 52)
        Me.nlbtnIgnore.Name = StringTable.StringTable.GetMessageText(221500)
        Me.nlbtnIgnore.OverrideButtonColours = False
        Me.nlbtnIgnore.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnIgnore.Size = New System.Drawing.Size(99, 33)
        Me.nlbtnIgnore.Style = WelroDex.NewButton.NewButtonStyle.TICK
        Me.nlbtnIgnore.TabIndex = 5
        Me.nlbtnIgnore.Text = StringTable.StringTable.GetMessageText(221526)
        Me.nlbtnIgnore.UseVisualStyleBackColor = False
        Me.nlbtnIgnore.VeryRound = False
        '
        'nlbtnDetails
        '
        Me.nlbtnDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnDetails.FlatAppearance.BorderSize = 0
        Me.nlbtnDetails.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnDetails.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnDetails.Highlight = False
        Me.nlbtnDetails.InvertBorder = False
        Me.nlbtnDetails.Location = New System.Drawing.Point(500, 12)
        Me.nlbtnDetails.Name = StringTable.StringTable.GetMessageText(221542)
        Me.nlbtnDetails.OverrideButtonColours = False
        Me.nlbtnDetails.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnDetails.Size = New System.Drawing.Size(99, 33)
        Me.nlbtnDetails.Style = WelroDex.NewButton.NewButtonStyle.ATTENTION
        Me.nlbtnDetails.TabIndex = 4
        Me.nlbtnDetails.Text = StringTable.StringTable.GetMessageText(221570)
        Me.nlbtnDetails.UseVisualStyleBackColor = False
        Me.nlbtnDetails.VeryRound = False
        '
        'nlgrpErr
        '
        Me.nlgrpErr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlgrpErr.Controls.Add(Me.nltxterr)
        Me.nlgrpErr.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlgrpErr.Location = New System.Drawing.Point(21, 119)
        Me.nlgrpErr.Name = StringTable.StringTable.GetMessageText(221588)
        Me.nlgrpErr.Size = New System.Drawing.Size(473, 131)
        Me.nlgrpErr.TabIndex = 3
        Me.nlgrpErr.TabStop = False
        Me.nlgrpErr.Text = StringTable.StringTable.GetMessageText(221280)
        '
        'nltxterr
        '
        Me.nltxterr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nltxterr.BackColor = System.Drawing.Color.White
        Me.nltxterr.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxterr.Location = New System.Drawing.Point(7, 19)
        Me.nltxterr.Multiline = True
        Me.nltxterr.Name = StringTable.StringTable.GetMessageText(221608)
        Me.nltxterr.ReadOnly = True
        Me.nltxterr.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.nltxterr.Size = New System.Drawing.Size(460, 106)
        Me.nltxterr.TabIndex = 4
        '
        'nllblerr
        '
        Me.nllblerr.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblerr.ForeColor = System.Drawing.Color.Blue
        Me.nllblerr.Location = New System.Drawing.Point(21, 59)
        Me.nllblerr.Name = StringTable.StringTable.GetMessageText(221628)
        Me.nllblerr.Size = New System.Drawing.Size(440, 57)
        Me.nllblerr.TabIndex = 2
        Me.nllblerr.Text = StringTable.StringTable.GetMessageText(221380)
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.ForeColor = System.Drawing.Color.Red
        Me.NewLabel2.Location = New System.Drawing.Point(18, 27)
        Me.NewLabel2.Name = StringTable.StringTable.GetMessageText(221648)
        Me.NewLabel2.Size = New System.Drawing.Size(324, 18)
        Me.NewLabel2.TabIndex = 1
        Me.NewLabel2.Text = StringTable.StringTable.GetMessageText(221120)
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.ForeColor = System.Drawing.Color.Red
        Me.NewLabel1.Location = New System.Drawing.Point(18, 9)
        Me.NewLabel1.Name = StringTable.StringTable.GetMessageText(35434)
        Me.NewLabel1.Size = New System.Drawing.Size(290, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = StringTable.StringTable.GetMessageText(221018)
        '
        'tmrBF
        '
        Me.tmrBF.Interval = 500
        '
        'frmError
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(553, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.lblErr)
        Me.Controls.Add(Me.btnIgnore)
        Me.Controls.Add(Me.grpErr)
        Me.Controls.Add(Me.btnDetails)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.nlpnlOverlay)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringTable.StringTable.GetMessageText(221670)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = StringTable.StringTable.GetMessageText(221690)
        Me.grpErr.ResumeLayout(False)
        Me.grpErr.PerformLayout()
        Me.nlpnlOverlay.ResumeLayout(False)
        Me.nlpnlOverlay.PerformLayout()
        Me.nlgrpErr.ResumeLayout(False)
        Me.nlgrpErr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnDetails As System.Windows.Forms.Button
    Friend WithEvents grpErr As System.Windows.Forms.GroupBox
    Friend WithEvents txtErr As System.Windows.Forms.TextBox
    Friend WithEvents btnIgnore As System.Windows.Forms.Button
    Friend WithEvents lblErr As System.Windows.Forms.Label
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents nlpnlOverlay As System.Windows.Forms.Panel
    Friend WithEvents nlbtnQuit As WelroDex.NewButton
    Friend WithEvents nlbtnIgnore As WelroDex.NewButton
    Friend WithEvents nlbtnDetails As WelroDex.NewButton
    Friend WithEvents nlgrpErr As System.Windows.Forms.GroupBox
    Friend WithEvents nllblerr As WelroDex.NewLabel
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nltxterr As System.Windows.Forms.TextBox
    Friend WithEvents tmrBF As System.Windows.Forms.Timer
End Class
End Namespace
