Namespace RosterViews
Partial Friend Class uctPaysNewLook
    Inherits WelroDex.uctPays

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uctPaysNewLook))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.scrDays = New ClientControls.ButtonListPanel()
        Me.pnlPays = New System.Windows.Forms.Panel()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.nllbHoursFor = New System.Windows.Forms.Label()
        Me.nlbCostFor = New WelroDex.NewLabel()
        Me.nlbCost = New WelroDex.NewLabel()
        Me.pnlBelowTop = New System.Windows.Forms.Panel()
        Me.cboSort = New WelroDex.NewCombo()
        Me.nlchkCostPerShift = New WelroDex.NewCheckBox()
        Me.cboDepartments = New WelroDex.NewCombo()
        Me.chkRosterByStaffMember = New WelroDex.NewCheckBox()
        Me.picPrint = New System.Windows.Forms.PictureBox()
        Me.nlblHours = New System.Windows.Forms.Label()
        Me.grpCommands.SuspendLayout()
        Me.tbcPays.SuspendLayout()
        Me.tabHours.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlBelowTop.SuspendLayout()
        CType(Me.picPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpCommands
        '
        Me.grpCommands.Dock = System.Windows.Forms.DockStyle.None
        Me.grpCommands.Size = New System.Drawing.Size(5, 5)
        Me.grpCommands.Visible = False
        '
        'lblDailyHours
        '
        Me.lblDailyHours.Location = New System.Drawing.Point(0, 25)
        Me.lblDailyHours.Visible = False
        '
        '_lblDailyHoursHeading
        '
        Me._lblDailyHoursHeading.Location = New System.Drawing.Point(-436, 25)
        Me._lblDailyHoursHeading.Visible = False
        '
        'lvwSummary
        '
        Me.lvwSummary.Size = New System.Drawing.Size(0, 0)
        Me.lvwSummary.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPage1.Size = New System.Drawing.Size(0, 0)
        '
        'tbcPays
        '
        Me.tbcPays.Dock = System.Windows.Forms.DockStyle.None
        Me.tbcPays.Size = New System.Drawing.Size(5, 5)
        Me.tbcPays.Visible = False
        '
        'tabHours
        '
        Me.tabHours.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tabHours.Size = New System.Drawing.Size(0, 0)
        '
        'radTimes
        '
        Me.radTimes.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(177, Byte), Integer))
        Me.radTimes.ForeColor = System.Drawing.Color.White
        Me.radTimes.UseVisualStyleBackColor = False
        '
        'radHours
        '
        Me.radHours.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(177, Byte), Integer))
        Me.radHours.ForeColor = System.Drawing.Color.White
        Me.radHours.UseVisualStyleBackColor = False
        '
        '_grpDay
        '
        Me._grpDay.Dock = System.Windows.Forms.DockStyle.None
        Me._grpDay.Size = New System.Drawing.Size(5, 5)
        Me._grpDay.Visible = False
        '
        'txtNotes
        '
        Me.txtNotes.Visible = False
        '
        'lblDoubleClickNote
        '
        Me.lblDoubleClickNote.Visible = False
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.Label6)
        Me.pnlMain.Controls.Add(Me.scrDays)
        Me.pnlMain.Controls.Add(Me.pnlPays)
        Me.pnlMain.Controls.Add(Me.pnlTop)
        Me.pnlMain.Location = New System.Drawing.Point(14, 16)
        Me.pnlMain.Name = StringTable.StringTable.GetMessageText(350978)
        Me.pnlMain.Size = New System.Drawing.Size(991, 563)
        Me.pnlMain.TabIndex = 272
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.5!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(891, 153)
        Me.Label6.Name = StringTable.StringTable.GetMessageText(346586)
        Me.Label6.Size = New System.Drawing.Size(93, 17)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = StringTable.StringTable.GetMessageText(247246)
        '
        'scrDays
        '
        Me.scrDays.SetAllowWrap(False)
        Me.scrDays.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scrDays.BackColor = System.Drawing.Color.White
        Me.scrDays.SetGapSize(3)
        SetScrollPosition(Me.scrDays, 115)
        Me.scrDays.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.scrDays.SetSearchText(StringTable.StringTable.GetMessageText(32112))
        Me.scrDays.Items = CType(resources.GetObject(StringTable.StringTable.GetMessageText(981434)), System.Collections.Generic.List(Of String))
        Me.scrDays.Location = New System.Drawing.Point(4, 127)
        Me.scrDays.Margin = New System.Windows.Forms.Padding(4)
        Me.scrDays.MaximumSize = New System.Drawing.Size(2560, 40)
        Me.scrDays.MinimumSize = New System.Drawing.Size(375, 40)
        Me.scrDays.Name = StringTable.StringTable.GetMessageText(783784)
        SetScrollScale(Me.scrDays, 9.749999!)
        SetScrollStep(Me.scrDays, 115)
        Me.scrDays.SelectedIndex = 0
        Me.scrDays.Size = New System.Drawing.Size(983, 40)
        Me.scrDays.TabIndex = 18
        '
        'pnlPays
        '
        Me.pnlPays.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPays.AutoScrollMargin = New System.Drawing.Size(0, 5)
        Me.pnlPays.BackColor = System.Drawing.Color.White
        Me.pnlPays.Location = New System.Drawing.Point(3, 169)
        Me.pnlPays.Name = StringTable.StringTable.GetMessageText(782724)
        Me.pnlPays.Size = New System.Drawing.Size(985, 391)
        Me.pnlPays.TabIndex = 7
        '
        'pnlTop
        '
        Me.pnlTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.nllbHoursFor)
        Me.pnlTop.Controls.Add(Me.nlbCostFor)
        Me.pnlTop.Controls.Add(Me.nlbCost)
        Me.pnlTop.Controls.Add(Me.pnlBelowTop)
        Me.pnlTop.Controls.Add(Me.nlblHours)
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = StringTable.StringTable.GetMessageText(382490)
        Me.pnlTop.Size = New System.Drawing.Size(991, 124)
        Me.pnlTop.TabIndex = 6
        '
        'nllbHoursFor
        '
        Me.nllbHoursFor.AutoSize = True
        Me.nllbHoursFor.BackColor = System.Drawing.Color.Transparent
        Me.nllbHoursFor.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nllbHoursFor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.nllbHoursFor.Location = New System.Drawing.Point(190, 14)
        Me.nllbHoursFor.Name = StringTable.StringTable.GetMessageText(996402)
        Me.nllbHoursFor.Size = New System.Drawing.Size(129, 44)
        Me.nllbHoursFor.TabIndex = 4
        Me.nllbHoursFor.Text = StringTable.StringTable.GetMessageText(996430)
        '
        'nlbCostFor
        '
        Me.nlbCostFor.AutoSize = True
        Me.nlbCostFor.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 12.0!, System.Drawing.FontStyle.Bold)
        Me.nlbCostFor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.nlbCostFor.Location = New System.Drawing.Point(583, 14)
        Me.nlbCostFor.Name = StringTable.StringTable.GetMessageText(996482)
        Me.nlbCostFor.Size = New System.Drawing.Size(91, 44)
        Me.nlbCostFor.TabIndex = 271
        Me.nlbCostFor.Text = StringTable.StringTable.GetMessageText(996506)
        '
        'nlbCost
        '
        Me.nlbCost.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 27.75!, System.Drawing.FontStyle.Bold)
        Me.nlbCost.ForeColor = System.Drawing.Color.White
        Me.nlbCost.Location = New System.Drawing.Point(386, 10)
        Me.nlbCost.Name = StringTable.StringTable.GetMessageText(996548)
        Me.nlbCost.Size = New System.Drawing.Size(208, 44)
        Me.nlbCost.TabIndex = 270
        Me.nlbCost.Text = StringTable.StringTable.GetMessageText(996566)
        Me.nlbCost.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlBelowTop
        '
        Me.pnlBelowTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBelowTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.pnlBelowTop.Controls.Add(Me.cboSort)
        Me.pnlBelowTop.Controls.Add(Me.nlchkCostPerShift)
        Me.pnlBelowTop.Controls.Add(Me.cboDepartments)
        Me.pnlBelowTop.Controls.Add(Me.chkRosterByStaffMember)
        Me.pnlBelowTop.Controls.Add(Me.picPrint)
        Me.pnlBelowTop.Location = New System.Drawing.Point(2, 70)
        Me.pnlBelowTop.Name = StringTable.StringTable.GetMessageText(906976)
        Me.pnlBelowTop.Size = New System.Drawing.Size(988, 51)
        Me.pnlBelowTop.TabIndex = 0
        '
        'cboSort
        '
        Me.cboSort.CheckBoxes = False
        Me.cboSort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboSort.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboSort.ForceAtLeastOneCheck = False
        Me.cboSort.ForceRounded = False
        Me.cboSort.FormattingEnabled = True
        Me.cboSort.Highlight = False
        SetComboInvertBorder(Me.cboSort, False)
        Me.cboSort.Location = New System.Drawing.Point(192, 9)
        Me.cboSort.Name = StringTable.StringTable.GetMessageText(619164)
        Me.cboSort.PopupThreshold = 0
        Me.cboSort.Size = New System.Drawing.Size(177, 33)
        SetComboStyle(Me.cboSort, WelroDex.NewCombo.NewComboStyle.NORMAL)
        Me.cboSort.TabIndex = 31
        Me.cboSort.TextDisplayPrefix = StringTable.StringTable.GetMessageText(996584)
        '
        'nlchkCostPerShift
        '
        Me.nlchkCostPerShift.AutoSize = True
        Me.nlchkCostPerShift.BackColor = System.Drawing.Color.Transparent
        Me.nlchkCostPerShift.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkCostPerShift.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkCostPerShift.Highlight = False
        Me.nlchkCostPerShift.Location = New System.Drawing.Point(600, 9)
        Me.nlchkCostPerShift.Name = StringTable.StringTable.GetMessageText(996602)
        Me.nlchkCostPerShift.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkCostPerShift.Size = New System.Drawing.Size(217, 33)
        Me.nlchkCostPerShift.TabIndex = 30
        Me.nlchkCostPerShift.Text = StringTable.StringTable.GetMessageText(980550)
        Me.nlchkCostPerShift.UseVisualStyleBackColor = False
        '
        'cboDepartments
        '
        Me.cboDepartments.CheckBoxes = True
        Me.cboDepartments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDepartments.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboDepartments.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboDepartments.ForceAtLeastOneCheck = False
        Me.cboDepartments.ForceRounded = False
        Me.cboDepartments.FormattingEnabled = True
        Me.cboDepartments.Highlight = False
        SetComboInvertBorder(Me.cboDepartments, False)
        Me.cboDepartments.Location = New System.Drawing.Point(9, 9)
        Me.cboDepartments.Name = StringTable.StringTable.GetMessageText(631692)
        Me.cboDepartments.PopupThreshold = 0
        Me.cboDepartments.Size = New System.Drawing.Size(177, 33)
        SetComboStyle(Me.cboDepartments, WelroDex.NewCombo.NewComboStyle.NORMAL)
        Me.cboDepartments.TabIndex = 8
        Me.cboDepartments.Text = StringTable.StringTable.GetMessageText(444080)
        Me.cboDepartments.TextDisplayPrefix = ""
        '
        'chkRosterByStaffMember
        '
        Me.chkRosterByStaffMember.AutoSize = True
        Me.chkRosterByStaffMember.BackColor = System.Drawing.Color.Transparent
        Me.chkRosterByStaffMember.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkRosterByStaffMember.ForeColor = System.Drawing.Color.Transparent
        Me.chkRosterByStaffMember.Highlight = False
        Me.chkRosterByStaffMember.Location = New System.Drawing.Point(375, 9)
        Me.chkRosterByStaffMember.Name = StringTable.StringTable.GetMessageText(996640)
        Me.chkRosterByStaffMember.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkRosterByStaffMember.Size = New System.Drawing.Size(219, 33)
        Me.chkRosterByStaffMember.TabIndex = 7
        Me.chkRosterByStaffMember.Text = StringTable.StringTable.GetMessageText(996688)
        Me.chkRosterByStaffMember.UseVisualStyleBackColor = False
        '
        'picPrint
        '
        Me.picPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picPrint.Image = CType(resources.GetObject(StringTable.StringTable.GetMessageText(996732)), System.Drawing.Image)
        Me.picPrint.Location = New System.Drawing.Point(917, 9)
        Me.picPrint.Name = StringTable.StringTable.GetMessageText(996764)
        Me.picPrint.Size = New System.Drawing.Size(36, 36)
        Me.picPrint.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPrint.TabIndex = 2
        Me.picPrint.TabStop = False
        '
        'nlblHours
        '
        Me.nlblHours.BackColor = System.Drawing.Color.Transparent
        Me.nlblHours.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 27.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nlblHours.ForeColor = System.Drawing.Color.White
        Me.nlblHours.Location = New System.Drawing.Point(30, 11)
        Me.nlblHours.Name = StringTable.StringTable.GetMessageText(996784)
        Me.nlblHours.Size = New System.Drawing.Size(169, 40)
        Me.nlblHours.TabIndex = 2
        Me.nlblHours.Text = StringTable.StringTable.GetMessageText(996806)
        Me.nlblHours.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'uctPaysView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.Controls.Add(Me.pnlMain)
        Me.MinimumSize = New System.Drawing.Size(1018, 594)
        Me.Name = StringTable.StringTable.GetMessageText(996826)
        Me.Size = New System.Drawing.Size(1018, 594)
        Me.Controls.SetChildIndex(Me.grpCommands, 0)
        Me.Controls.SetChildIndex(Me._grpDay, 0)
        Me.Controls.SetChildIndex(Me.tbcPays, 0)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.grpCommands.ResumeLayout(False)
        Me.grpCommands.PerformLayout()
        Me.tbcPays.ResumeLayout(False)
        Me.tabHours.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlBelowTop.ResumeLayout(False)
        Me.pnlBelowTop.PerformLayout()
        CType(Me.picPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend Shared Sub SetComboInvertBorder(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboInvertBorder(target, value)
    End Sub

    Friend Shared Sub SetComboStyle(ByVal a As Object, ByVal value As WelroDex.NewCombo.NewComboStyle)
        Global.WelroDex.frmNewLookSettingsLeave.SetComboStyle(a, value)
    End Sub
End Class
End Namespace
