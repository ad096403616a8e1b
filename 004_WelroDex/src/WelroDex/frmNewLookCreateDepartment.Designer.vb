Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookCreateDepartment
    Inherits WelroDex.frmCreateDepartment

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookCreateDepartment))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.ntbName = New WelroDex.NewTextBox()
        Me.nlbTitle = New WelroDex.NewLabel()
        Me.ncoMYOBJob = New WelroDex.NewCombo()
        Me.ntbMYOBJob = New WelroDex.NewTextBox()
        Me.nlbRatio = New WelroDex.NewLabel()
        Me.nudRatio = New WelroDex.NewNumericUpDown()
        Me.nbtText = New WelroDex.NewButton()
        Me.nbtBackground = New WelroDex.NewButton()
        Me.nlbTitleParallel = New WelroDex.NewLabel()
        Me.ncoParallelMYOBJob = New WelroDex.NewCombo()
        Me.ntbParallelMYOBJob = New WelroDex.NewTextBox()
        Me.ntbMaxHours = New WelroDex.NewTextBox()
        Me.nlblMaxHours = New WelroDex.NewLabel()
        CType(Me.updRatio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.nudRatio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Size = New System.Drawing.Size(0, 0)
        Me.btnOK.Visible = False
        Me.btnTextColour.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTextColour.Location = New System.Drawing.Point(100, 100)
        Me.btnTextColour.Size = New System.Drawing.Size(0, 0)
        Me.ToolTip1.SetToolTip(Me.btnTextColour, Global.StringTable.StringTable.GetMessageText(325902))
        Me.btnTextColour.Visible = False
        Me.btnBGColour.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBGColour.Location = New System.Drawing.Point(100, 100)
        Me.btnBGColour.Size = New System.Drawing.Size(0, 0)
        Me.ToolTip1.SetToolTip(Me.btnBGColour, Global.StringTable.StringTable.GetMessageText(325902))
        Me.btnBGColour.Visible = False
        Me.Panel1.Location = New System.Drawing.Point(100, 100)
        Me.Panel1.Size = New System.Drawing.Size(0, 0)
        Me.Panel1.Visible = False
        Me.Panel4.Location = New System.Drawing.Point(0, 92)
        Me.Panel4.Size = New System.Drawing.Size(0, 29)
        Me.Panel3.Size = New System.Drawing.Size(0, 32)
        Me.Panel2.Size = New System.Drawing.Size(0, 28)
        Me.Panel5.Size = New System.Drawing.Size(0, 32)
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(Global.StringTable.StringTable.GetMessageText(443266)), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = Global.StringTable.StringTable.GetMessageText(443304)
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(544, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = Global.StringTable.StringTable.GetMessageText(857934)
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(412, 362)
        Me.nbtDone.Name = Global.StringTable.StringTable.GetMessageText(634210)
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = Global.StringTable.StringTable.GetMessageText(228930)
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(282, 362)
        Me.nbtCancel.Name = Global.StringTable.StringTable.GetMessageText(634660)
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = Global.StringTable.StringTable.GetMessageText(35348)
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(55, 96)
        Me.NewLabel1.Name = Global.StringTable.StringTable.GetMessageText(35434)
        Me.NewLabel1.Size = New System.Drawing.Size(49, 18)
        Me.NewLabel1.TabIndex = 152
        Me.NewLabel1.Text = Global.StringTable.StringTable.GetMessageText(29224)
        Me.ntbName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbName.EditMaskActual = Nothing
        Me.ntbName.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbName.HintText = ""
        Me.ntbName.Location = New System.Drawing.Point(58, 117)
        Me.ntbName.MaxLength = 14
        Me.ntbName.Multiline = True
        Me.ntbName.MultilineNewLook = False
        Me.ntbName.Name = Global.StringTable.StringTable.GetMessageText(857972)
        Me.ntbName.ReadOnly = True
        Me.ntbName.ReadOnlyNewLook = False
        Me.ntbName.Size = New System.Drawing.Size(158, 33)
        Me.ntbName.TabIndex = 153
        Me.ntbName.TabStop = False
        Me.ntbName.UsePasswordChar = False
        Me.nlbTitle.AutoSize = True
        Me.nlbTitle.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbTitle.Location = New System.Drawing.Point(268, 96)
        Me.nlbTitle.Name = Global.StringTable.StringTable.GetMessageText(445310)
        Me.nlbTitle.Size = New System.Drawing.Size(79, 18)
        Me.nlbTitle.TabIndex = 154
        Me.nlbTitle.Text = Global.StringTable.StringTable.GetMessageText(329784)
        Me.ncoMYOBJob.CheckBoxes = False
        Me.ncoMYOBJob.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoMYOBJob.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoMYOBJob.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoMYOBJob.ForceAtLeastOneCheck = False
        Me.ncoMYOBJob.ForceRounded = False
        Me.ncoMYOBJob.FormattingEnabled = True
        Me.ncoMYOBJob.Highlight = False
        Me.ncoMYOBJob.InvertBorder = False
        Me.ncoMYOBJob.Location = New System.Drawing.Point(271, 117)
        Me.ncoMYOBJob.Name = Global.StringTable.StringTable.GetMessageText(857990)
        Me.ncoMYOBJob.PopupThreshold = 0
        Me.ncoMYOBJob.Size = New System.Drawing.Size(215, 33)
        Me.ncoMYOBJob.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoMYOBJob.TabIndex = 155
        Me.ncoMYOBJob.TextDisplayPrefix = ""
        Me.ncoMYOBJob.Visible = False
        Me.ntbMYOBJob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbMYOBJob.EditMaskActual = Nothing
        Me.ntbMYOBJob.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbMYOBJob.HintText = ""
        Me.ntbMYOBJob.Location = New System.Drawing.Point(271, 117)
        Me.ntbMYOBJob.Multiline = True
        Me.ntbMYOBJob.MultilineNewLook = False
        Me.ntbMYOBJob.Name = Global.StringTable.StringTable.GetMessageText(858014)
        Me.ntbMYOBJob.ReadOnly = True
        Me.ntbMYOBJob.ReadOnlyNewLook = False
        Me.ntbMYOBJob.Size = New System.Drawing.Size(215, 33)
        Me.ntbMYOBJob.TabIndex = 156
        Me.ntbMYOBJob.TabStop = False
        Me.ntbMYOBJob.UsePasswordChar = False
        Me.nlbRatio.AutoSize = True
        Me.nlbRatio.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbRatio.Location = New System.Drawing.Point(55, 171)
        Me.nlbRatio.Name = Global.StringTable.StringTable.GetMessageText(858038)
        Me.nlbRatio.Size = New System.Drawing.Size(108, 18)
        Me.nlbRatio.TabIndex = 157
        Me.nlbRatio.Text = Global.StringTable.StringTable.GetMessageText(858058)
        Me.nlbRatio.Visible = False
        Me.nudRatio.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudRatio.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudRatio.Location = New System.Drawing.Point(58, 194)
        Me.nudRatio.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudRatio.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudRatio.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudRatio.Name = Global.StringTable.StringTable.GetMessageText(858090)
        Me.nudRatio.Size = New System.Drawing.Size(158, 33)
        Me.nudRatio.TabIndex = 158
        Me.nudRatio.Visible = False
        Me.nbtText.FlatAppearance.BorderSize = 0
        Me.nbtText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtText.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtText.Highlight = False
        Me.nbtText.InvertBorder = False
        Me.nbtText.Location = New System.Drawing.Point(282, 311)
        Me.nbtText.Name = Global.StringTable.StringTable.GetMessageText(858110)
        Me.nbtText.OverrideButtonColours = False
        Me.nbtText.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtText.Size = New System.Drawing.Size(200, 33)
        Me.nbtText.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtText.TabIndex = 160
        Me.nbtText.Text = Global.StringTable.StringTable.GetMessageText(324776)
        Me.nbtText.UseVisualStyleBackColor = False
        Me.nbtText.VeryRound = False
        Me.nbtBackground.FlatAppearance.BorderSize = 0
        Me.nbtBackground.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtBackground.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtBackground.Highlight = False
        Me.nbtBackground.InvertBorder = True
        Me.nbtBackground.Location = New System.Drawing.Point(76, 311)
        Me.nbtBackground.Name = Global.StringTable.StringTable.GetMessageText(858128)
        Me.nbtBackground.OverrideButtonColours = False
        Me.nbtBackground.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtBackground.Size = New System.Drawing.Size(200, 33)
        Me.nbtBackground.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtBackground.TabIndex = 159
        Me.nbtBackground.Text = Global.StringTable.StringTable.GetMessageText(326034)
        Me.nbtBackground.UseVisualStyleBackColor = False
        Me.nbtBackground.VeryRound = False
        Me.nlbTitleParallel.AutoSize = True
        Me.nlbTitleParallel.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbTitleParallel.Location = New System.Drawing.Point(268, 171)
        Me.nlbTitleParallel.Name = Global.StringTable.StringTable.GetMessageText(858158)
        Me.nlbTitleParallel.Size = New System.Drawing.Size(79, 18)
        Me.nlbTitleParallel.TabIndex = 162
        Me.nlbTitleParallel.Text = Global.StringTable.StringTable.GetMessageText(329784)
        Me.nlbTitleParallel.Visible = False
        Me.ncoParallelMYOBJob.CheckBoxes = False
        Me.ncoParallelMYOBJob.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoParallelMYOBJob.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoParallelMYOBJob.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoParallelMYOBJob.ForceAtLeastOneCheck = False
        Me.ncoParallelMYOBJob.ForceRounded = False
        Me.ncoParallelMYOBJob.FormattingEnabled = True
        Me.ncoParallelMYOBJob.Highlight = False
        Me.ncoParallelMYOBJob.InvertBorder = False
        Me.ncoParallelMYOBJob.Location = New System.Drawing.Point(271, 192)
        Me.ncoParallelMYOBJob.Name = Global.StringTable.StringTable.GetMessageText(858194)
        Me.ncoParallelMYOBJob.PopupThreshold = 0
        Me.ncoParallelMYOBJob.Size = New System.Drawing.Size(215, 33)
        Me.ncoParallelMYOBJob.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoParallelMYOBJob.TabIndex = 163
        Me.ncoParallelMYOBJob.TextDisplayPrefix = ""
        Me.ncoParallelMYOBJob.Visible = False
        Me.ntbParallelMYOBJob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbParallelMYOBJob.EditMaskActual = Nothing
        Me.ntbParallelMYOBJob.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbParallelMYOBJob.HintText = ""
        Me.ntbParallelMYOBJob.Location = New System.Drawing.Point(271, 192)
        Me.ntbParallelMYOBJob.Multiline = True
        Me.ntbParallelMYOBJob.MultilineNewLook = False
        Me.ntbParallelMYOBJob.Name = Global.StringTable.StringTable.GetMessageText(858234)
        Me.ntbParallelMYOBJob.ReadOnly = True
        Me.ntbParallelMYOBJob.ReadOnlyNewLook = False
        Me.ntbParallelMYOBJob.Size = New System.Drawing.Size(215, 33)
        Me.ntbParallelMYOBJob.TabIndex = 164
        Me.ntbParallelMYOBJob.TabStop = False
        Me.ntbParallelMYOBJob.UsePasswordChar = False
        Me.ntbParallelMYOBJob.Visible = False
        Me.ntbMaxHours.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbMaxHours.EditMaskActual = Nothing
        Me.ntbMaxHours.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbMaxHours.HintText = ""
        Me.ntbMaxHours.Location = New System.Drawing.Point(58, 265)
        Me.ntbMaxHours.MaxLength = 14
        Me.ntbMaxHours.Multiline = True
        Me.ntbMaxHours.MultilineNewLook = False
        Me.ntbMaxHours.Name = Global.StringTable.StringTable.GetMessageText(858274)
        Me.ntbMaxHours.ReadOnly = True
        Me.ntbMaxHours.ReadOnlyNewLook = False
        Me.ntbMaxHours.Size = New System.Drawing.Size(158, 33)
        Me.ntbMaxHours.TabIndex = 166
        Me.ntbMaxHours.TabStop = False
        Me.ntbMaxHours.UsePasswordChar = False
        Me.nlblMaxHours.AutoSize = True
        Me.nlblMaxHours.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblMaxHours.Location = New System.Drawing.Point(55, 244)
        Me.nlblMaxHours.Name = Global.StringTable.StringTable.GetMessageText(858300)
        Me.nlblMaxHours.Size = New System.Drawing.Size(82, 18)
        Me.nlblMaxHours.TabIndex = 165
        Me.nlblMaxHours.Text = Global.StringTable.StringTable.GetMessageText(326816)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(550, 415)
        Me.Controls.Add(Me.ntbMaxHours)
        Me.Controls.Add(Me.nlblMaxHours)
        Me.Controls.Add(Me.nlbTitleParallel)
        Me.Controls.Add(Me.ncoParallelMYOBJob)
        Me.Controls.Add(Me.ntbParallelMYOBJob)
        Me.Controls.Add(Me.nbtText)
        Me.Controls.Add(Me.nbtBackground)
        Me.Controls.Add(Me.nudRatio)
        Me.Controls.Add(Me.nlbRatio)
        Me.Controls.Add(Me.nlbTitle)
        Me.Controls.Add(Me.ntbName)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.ncoMYOBJob)
        Me.Controls.Add(Me.ntbMYOBJob)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(550, 400)
        Me.Name = Global.StringTable.StringTable.GetMessageText(858328)
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.StringTable.StringTable.GetMessageText(23670)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnTextColour, 0)
        Me.Controls.SetChildIndex(Me.btnBGColour, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.ntbMYOBJob, 0)
        Me.Controls.SetChildIndex(Me.ncoMYOBJob, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.ntbName, 0)
        Me.Controls.SetChildIndex(Me.nlbTitle, 0)
        Me.Controls.SetChildIndex(Me.nlbRatio, 0)
        Me.Controls.SetChildIndex(Me.nudRatio, 0)
        Me.Controls.SetChildIndex(Me.nbtBackground, 0)
        Me.Controls.SetChildIndex(Me.nbtText, 0)
        Me.Controls.SetChildIndex(Me.ntbParallelMYOBJob, 0)
        Me.Controls.SetChildIndex(Me.ncoParallelMYOBJob, 0)
        Me.Controls.SetChildIndex(Me.nlbTitleParallel, 0)
        Me.Controls.SetChildIndex(Me.nlblMaxHours, 0)
        Me.Controls.SetChildIndex(Me.ntbMaxHours, 0)
        CType(Me.updRatio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.nudRatio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents ntbName As WelroDex.NewTextBox
    Friend WithEvents nlbTitle As WelroDex.NewLabel
    Friend WithEvents ncoMYOBJob As WelroDex.NewCombo
    Friend WithEvents ntbMYOBJob As WelroDex.NewTextBox
    Friend WithEvents nlbRatio As WelroDex.NewLabel
    Friend WithEvents nudRatio As WelroDex.NewNumericUpDown
    Friend WithEvents nbtText As WelroDex.NewButton
    Friend WithEvents nbtBackground As WelroDex.NewButton
    Friend WithEvents nlbTitleParallel As WelroDex.NewLabel
    Friend WithEvents ncoParallelMYOBJob As WelroDex.NewCombo
    Friend WithEvents ntbParallelMYOBJob As WelroDex.NewTextBox
    Friend WithEvents ntbMaxHours As WelroDex.NewTextBox
    Friend WithEvents nlblMaxHours As WelroDex.NewLabel
End Class
End Namespace
