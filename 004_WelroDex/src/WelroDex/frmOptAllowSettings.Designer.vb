Namespace WelroDex
Partial Class frmOptAllowSettings
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.TopButtonPanel2 = New System.Windows.Forms.Panel()
        Me.chkShowDisabled = New System.Windows.Forms.CheckBox()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.btnNewGroup = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GridPanel = New System.Windows.Forms.Panel()
        Me.grdAllowAvail = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.LegacyTopButtonPanel = New System.Windows.Forms.Panel()
        Me.nchkShowDisabled = New NewCheckBox()
        Me.NewLabel1 = New NewLabel()
        Me.nbtnPreview = New NewButton()
        Me.nbtnNewGroup = New NewButton()
        Me.LegacyBottomPanel = New System.Windows.Forms.Panel()
        Me.nbtImport = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.nbtSave = New NewButton()
        Me.pnlBottom.SuspendLayout()
        Me.TopButtonPanel2.SuspendLayout()
        Me.GridPanel.SuspendLayout()
        CType(Me.grdAllowAvail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LegacyTopButtonPanel.SuspendLayout()
        Me.LegacyBottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnImport)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnDone)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 407)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(800, 43)
        Me.pnlBottom.TabIndex = 1
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(12, 6)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 2
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        Me.btnImport.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(711, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnDone
        '
        Me.btnDone.Location = New System.Drawing.Point(630, 6)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 23)
        Me.btnDone.TabIndex = 0
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'TopButtonPanel2
        '
        Me.TopButtonPanel2.Controls.Add(Me.chkShowDisabled)
        Me.TopButtonPanel2.Controls.Add(Me.btnPreview)
        Me.TopButtonPanel2.Controls.Add(Me.btnNewGroup)
        Me.TopButtonPanel2.Controls.Add(Me.Label2)
        Me.TopButtonPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopButtonPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TopButtonPanel2.Name = "pnlTopBtn"
        Me.TopButtonPanel2.Size = New System.Drawing.Size(800, 54)
        Me.TopButtonPanel2.TabIndex = 1
        '
        'chkShowDisabled
        '
        Me.chkShowDisabled.AutoSize = True
        Me.chkShowDisabled.Location = New System.Drawing.Point(307, 21)
        Me.chkShowDisabled.Name = "chkShowDisabled"
        Me.chkShowDisabled.Size = New System.Drawing.Size(136, 17)
        Me.chkShowDisabled.TabIndex = 3
        Me.chkShowDisabled.Text = "Show disabled options"
        Me.chkShowDisabled.UseVisualStyleBackColor = True
        '
        'btnPreview
        '
        Me.btnPreview.Location = New System.Drawing.Point(178, 17)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(75, 23)
        Me.btnPreview.TabIndex = 2
        Me.btnPreview.Text = "Preview"
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnNewGroup
        '
        Me.btnNewGroup.Location = New System.Drawing.Point(8, 17)
        Me.btnNewGroup.Name = "btnNewGroup"
        Me.btnNewGroup.Size = New System.Drawing.Size(105, 23)
        Me.btnNewGroup.TabIndex = 1
        Me.btnNewGroup.Text = "Save and Add New Group"
        Me.btnNewGroup.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(396, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Below you can choose which options you permissions you would like to make availabl" & _
            "e."
        '
        'GridPanel
        '
        Me.GridPanel.BackColor = System.Drawing.Color.Transparent
        Me.GridPanel.Controls.Add(Me.grdAllowAvail)
        Me.GridPanel.Controls.Add(Me.LegacyTopButtonPanel)
        Me.GridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridPanel.Location = New System.Drawing.Point(0, 54)
        Me.GridPanel.Name = "pnlGrd"
        Me.GridPanel.Size = New System.Drawing.Size(800, 307)
        Me.GridPanel.TabIndex = 3
        '
        'grdAllowAvail
        '
        Me.grdAllowAvail.ColumnInfo = "2,2,0,0,0,95,Columns:"
        Me.grdAllowAvail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdAllowAvail.Location = New System.Drawing.Point(0, 67)
        Me.grdAllowAvail.Name = "grdAllowAvail"
        Me.grdAllowAvail.Rows.DefaultSize = 19
        Me.grdAllowAvail.Size = New System.Drawing.Size(800, 240)
        Me.grdAllowAvail.TabIndex = 1
        '
        'LegacyTopButtonPanel
        '
        Me.LegacyTopButtonPanel.BackColor = System.Drawing.Color.White
        Me.LegacyTopButtonPanel.Controls.Add(Me.nchkShowDisabled)
        Me.LegacyTopButtonPanel.Controls.Add(Me.NewLabel1)
        Me.LegacyTopButtonPanel.Controls.Add(Me.nbtnPreview)
        Me.LegacyTopButtonPanel.Controls.Add(Me.nbtnNewGroup)
        Me.LegacyTopButtonPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.LegacyTopButtonPanel.Location = New System.Drawing.Point(0, 0)
        Me.LegacyTopButtonPanel.Name = "nlpnlTopBtn"
        Me.LegacyTopButtonPanel.Size = New System.Drawing.Size(800, 67)
        Me.LegacyTopButtonPanel.TabIndex = 5
        '
        'nchkShowDisabled
        '
        Me.nchkShowDisabled.AutoSize = True
        Me.nchkShowDisabled.BackColor = System.Drawing.Color.Transparent
        Me.nchkShowDisabled.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkShowDisabled.ForeColor = System.Drawing.Color.Transparent
        Me.nchkShowDisabled.Highlight = False
        Me.nchkShowDisabled.Location = New System.Drawing.Point(295, 7)
        Me.nchkShowDisabled.Name = "nchkShowDisabled"
        Me.nchkShowDisabled.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkShowDisabled.Size = New System.Drawing.Size(207, 33)
        Me.nchkShowDisabled.TabIndex = 3
        Me.nchkShowDisabled.Text = "Show disabled options"
        Me.nchkShowDisabled.UseVisualStyleBackColor = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(12, 42)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(578, 18)
        Me.NewLabel1.TabIndex = 2
        Me.NewLabel1.Text = "Below you can choose which options you permissions you would like to make availabl" & _
            "e."
        '
        'nbtnPreview
        '
        Me.nbtnPreview.FlatAppearance.BorderSize = 0
        Me.nbtnPreview.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnPreview.Highlight = False
        Me.nbtnPreview.InvertBorder = False
        Me.nbtnPreview.Location = New System.Drawing.Point(163, 6)
        Me.nbtnPreview.Name = "nbtnPreview"
        Me.nbtnPreview.OverrideButtonColours = False
        Me.nbtnPreview.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnPreview.Size = New System.Drawing.Size(90, 33)
        Me.nbtnPreview.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtnPreview.TabIndex = 1
        Me.nbtnPreview.Text = "Preview"
        Me.nbtnPreview.UseVisualStyleBackColor = False
        Me.nbtnPreview.VeryRound = False
        '
        'nbtnNewGroup
        '
        Me.nbtnNewGroup.FlatAppearance.BorderSize = 0
        Me.nbtnNewGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnNewGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnNewGroup.Highlight = False
        Me.nbtnNewGroup.InvertBorder = False
        Me.nbtnNewGroup.Location = New System.Drawing.Point(8, 6)
        Me.nbtnNewGroup.Name = "nbtnNewGroup"
        Me.nbtnNewGroup.OverrideButtonColours = False
        Me.nbtnNewGroup.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnNewGroup.Size = New System.Drawing.Size(121, 33)
        Me.nbtnNewGroup.Style = NewButton.NewButtonStyle.ADD
        Me.nbtnNewGroup.TabIndex = 0
        Me.nbtnNewGroup.Text = "Save and Add Group"
        Me.nbtnNewGroup.UseVisualStyleBackColor = False
        Me.nbtnNewGroup.VeryRound = False
        '
        'LegacyBottomPanel
        '
        Me.LegacyBottomPanel.BackColor = System.Drawing.Color.White
        Me.LegacyBottomPanel.Controls.Add(Me.nbtImport)
        Me.LegacyBottomPanel.Controls.Add(Me.nbtCancel)
        Me.LegacyBottomPanel.Controls.Add(Me.nbtSave)
        Me.LegacyBottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LegacyBottomPanel.Location = New System.Drawing.Point(0, 361)
        Me.LegacyBottomPanel.Name = "nlpnlbottom"
        Me.LegacyBottomPanel.Size = New System.Drawing.Size(800, 46)
        Me.LegacyBottomPanel.TabIndex = 4
        '
        'nbtImport
        '
        Me.nbtImport.FlatAppearance.BorderSize = 0
        Me.nbtImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtImport.Highlight = False
        Me.nbtImport.InvertBorder = False
        Me.nbtImport.Location = New System.Drawing.Point(8, 7)
        Me.nbtImport.Name = "nbtImport"
        Me.nbtImport.OverrideButtonColours = False
        Me.nbtImport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtImport.Size = New System.Drawing.Size(90, 33)
        Me.nbtImport.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtImport.TabIndex = 2
        Me.nbtImport.Text = "Import"
        Me.nbtImport.UseVisualStyleBackColor = False
        Me.nbtImport.VeryRound = False
        Me.nbtImport.Visible = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = False
        Me.nbtCancel.Location = New System.Drawing.Point(591, 7)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(90, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 1
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nbtSave
        '
        Me.nbtSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtSave.FlatAppearance.BorderSize = 0
        Me.nbtSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtSave.Highlight = False
        Me.nbtSave.InvertBorder = False
        Me.nbtSave.Location = New System.Drawing.Point(704, 7)
        Me.nbtSave.Name = "nbtSave"
        Me.nbtSave.OverrideButtonColours = False
        Me.nbtSave.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtSave.Size = New System.Drawing.Size(84, 33)
        Me.nbtSave.Style = NewButton.NewButtonStyle.SAVE
        Me.nbtSave.TabIndex = 0
        Me.nbtSave.Text = "Save"
        Me.nbtSave.UseVisualStyleBackColor = False
        Me.nbtSave.VeryRound = False
        '
        'frmOptAllowSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.GridPanel)
        Me.Controls.Add(Me.TopButtonPanel2)
        Me.Controls.Add(Me.LegacyBottomPanel)
        Me.Controls.Add(Me.pnlBottom)
        Me.Name = "frmOptAllowSettings"
        Me.Text = ""
        Me.pnlBottom.ResumeLayout(False)
        Me.TopButtonPanel2.ResumeLayout(False)
        Me.TopButtonPanel2.PerformLayout()
        Me.GridPanel.ResumeLayout(False)
        CType(Me.grdAllowAvail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LegacyTopButtonPanel.ResumeLayout(False)
        Me.LegacyTopButtonPanel.PerformLayout()
        Me.LegacyBottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
