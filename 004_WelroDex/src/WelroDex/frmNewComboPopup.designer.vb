Namespace WelroDex
Partial Class frmNewComboPopup
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewComboPopup))
        Me.pnlSearch = New System.Windows.Forms.Panel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.chkSelectAll = New WelroDex.NewCheckBox()
        Me.nchkAlphaGroup = New WelroDex.NewCheckBox()
        Me.nlTxtFilter = New WelroDex.NewTextBox()
        Me.nlblSearch = New WelroDex.NewLabel()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.nlbtnCancel = New WelroDex.NewButton()
        Me.nlBtnDone = New WelroDex.NewButton()
        Me.fpnlList = New System.Windows.Forms.FlowLayoutPanel()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.pnldock = New System.Windows.Forms.Panel()
        Me.pnlSearch.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnldock.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSearch
        '
        Me.pnlSearch.Controls.Add(Me.NewLabel1)
        Me.pnlSearch.Controls.Add(Me.chkSelectAll)
        Me.pnlSearch.Controls.Add(Me.nchkAlphaGroup)
        Me.pnlSearch.Controls.Add(Me.nlTxtFilter)
        Me.pnlSearch.Controls.Add(Me.nlblSearch)
        Me.pnlSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSearch.Location = New System.Drawing.Point(3, 46)
        Me.pnlSearch.Name = CStr(LookupItemByIndex(442894))
        Me.pnlSearch.Size = New System.Drawing.Size(834, 90)
        Me.pnlSearch.TabIndex = 1
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(CStr(LookupItemByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(252, 57)
        Me.NewLabel1.Name = StringResources2.StringTable.GetMessageText(35434)
        Me.NewLabel1.Size = New System.Drawing.Size(477, 18)
        Me.NewLabel1.TabIndex = 3
        Me.NewLabel1.Text = CStr(LookupItemByIndex(442916))
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.chkSelectAll.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkSelectAll.ForeColor = System.Drawing.Color.Transparent
        Me.chkSelectAll.Highlight = False
        Me.chkSelectAll.Location = New System.Drawing.Point(10, 51)
        Me.chkSelectAll.Name = CStr(LookupItemByIndex(224312))
        Me.chkSelectAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkSelectAll.Size = New System.Drawing.Size(107, 33)
        Me.chkSelectAll.TabIndex = 2
        Me.chkSelectAll.Text = CStr(LookupItemByIndex(328174))
        Me.chkSelectAll.UseVisualStyleBackColor = False
        '
        'nchkAlphaGroup
        '
        Me.nchkAlphaGroup.AutoSize = True
        Me.nchkAlphaGroup.BackColor = System.Drawing.Color.Transparent
        Me.nchkAlphaGroup.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkAlphaGroup.ForeColor = System.Drawing.Color.Transparent
        Me.nchkAlphaGroup.Highlight = False
        Me.nchkAlphaGroup.Location = New System.Drawing.Point(277, 7)
        Me.nchkAlphaGroup.Name = CStr(LookupItemByIndex(443054))
        Me.nchkAlphaGroup.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkAlphaGroup.Size = New System.Drawing.Size(242, 33)
        Me.nchkAlphaGroup.TabIndex = 2
        Me.nchkAlphaGroup.Text = StringResources2.StringTable.GetMessageText(443086)
        Me.nchkAlphaGroup.UseVisualStyleBackColor = False
        '
        'nlTxtFilter
        '
        Me.nlTxtFilter.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlTxtFilter.EditMaskActual = Nothing
        Me.nlTxtFilter.Font = New System.Drawing.Font(CStr(LookupItemByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlTxtFilter.HintText = ""
        Me.nlTxtFilter.Location = New System.Drawing.Point(73, 6)
        Me.nlTxtFilter.Multiline = True
        Me.nlTxtFilter.MultilineNewLook = False
        Me.nlTxtFilter.Name = CStr(LookupItemByIndex(443148))
        Me.nlTxtFilter.ReadOnly = True
        Me.nlTxtFilter.ReadOnlyNewLook = False
        Me.nlTxtFilter.Size = New System.Drawing.Size(158, 33)
        Me.nlTxtFilter.TabIndex = 1
        Me.nlTxtFilter.TabStop = False
        Me.nlTxtFilter.UsePasswordChar = False
        '
        'nlblSearch
        '
        Me.nlblSearch.AutoSize = True
        Me.nlblSearch.Font = New System.Drawing.Font(CStr(LookupItemByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblSearch.Location = New System.Drawing.Point(9, 13)
        Me.nlblSearch.Name = CStr(LookupItemByIndex(443174))
        Me.nlblSearch.Size = New System.Drawing.Size(45, 18)
        Me.nlblSearch.TabIndex = 0
        Me.nlblSearch.Text = CStr(LookupItemByIndex(371920))
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.nlbtnCancel)
        Me.pnlButtons.Controls.Add(Me.nlBtnDone)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(3, 457)
        Me.pnlButtons.Name = StringResources2.StringTable.GetMessageText(315406)
        Me.pnlButtons.Size = New System.Drawing.Size(834, 50)
        Me.pnlButtons.TabIndex = 2
        '
        'nlbtnCancel
        '
        Me.nlbtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.nlbtnCancel.FlatAppearance.BorderSize = 0
        Me.nlbtnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnCancel.Font = New System.Drawing.Font(CStr(LookupItemByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnCancel.Highlight = False
        Me.nlbtnCancel.InvertBorder = False
        Me.nlbtnCancel.Location = New System.Drawing.Point(595, 10)
        Me.nlbtnCancel.Name = CStr(LookupItemByIndex(443198))
        Me.nlbtnCancel.OverrideButtonColours = False
        Me.nlbtnCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnCancel.Size = New System.Drawing.Size(97, 33)
        Me.nlbtnCancel.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nlbtnCancel.TabIndex = 1
        Me.nlbtnCancel.Text = CStr(LookupItemByIndex(35228))
        Me.nlbtnCancel.UseVisualStyleBackColor = False
        Me.nlbtnCancel.VeryRound = False
        '
        'nlBtnDone
        '
        Me.nlBtnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlBtnDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.nlBtnDone.FlatAppearance.BorderSize = 0
        Me.nlBtnDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlBtnDone.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlBtnDone.Highlight = True
        Me.nlBtnDone.InvertBorder = False
        Me.nlBtnDone.Location = New System.Drawing.Point(728, 10)
        Me.nlBtnDone.Name = StringResources2.StringTable.GetMessageText(443224)
        Me.nlBtnDone.OverrideButtonColours = False
        Me.nlBtnDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlBtnDone.Size = New System.Drawing.Size(97, 33)
        Me.nlBtnDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlBtnDone.TabIndex = 0
        Me.nlBtnDone.Text = CStr(LookupItemByIndex(214666))
        Me.nlBtnDone.UseVisualStyleBackColor = False
        Me.nlBtnDone.VeryRound = False
        '
        'fpnlList
        '
        Me.fpnlList.AutoScroll = True
        Me.fpnlList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpnlList.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.fpnlList.Location = New System.Drawing.Point(10, 0)
        Me.fpnlList.Name = StringResources2.StringTable.GetMessageText(443246)
        Me.fpnlList.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.fpnlList.Size = New System.Drawing.Size(814, 321)
        Me.fpnlList.TabIndex = 3
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor_Gradient1 = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.BackColor_Gradient2 = System.Drawing.Color.Gray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(CStr(LookupItemByIndex(443266))), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = StringResources2.StringTable.GetMessageText(443304)
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(834, 43)
        Me.NewTitleBar1.TabIndex = 0
        Me.NewTitleBar1.Text = CStr(LookupItemByIndex(443332))
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'pnldock
        '
        Me.pnldock.Controls.Add(Me.fpnlList)
        Me.pnldock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnldock.Location = New System.Drawing.Point(3, 136)
        Me.pnldock.Name = CStr(LookupItemByIndex(443394))
        Me.pnldock.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.pnldock.Size = New System.Drawing.Size(834, 321)
        Me.pnldock.TabIndex = 4
        '
        'frmNewComboPopup
        '
        Me.AcceptButton = Me.nlBtnDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(840, 510)
        Me.Controls.Add(Me.pnldock)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlSearch)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = CStr(LookupItemByIndex(443412))
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = CStr(LookupItemByIndex(443412))
        Me.pnlSearch.ResumeLayout(False)
        Me.pnlSearch.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnldock.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
