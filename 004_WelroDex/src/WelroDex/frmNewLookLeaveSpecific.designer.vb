Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookLeaveSpecific
    Inherits frmLeaveSpecific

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookLeaveSpecific))
        Me.pnloverlay = New System.Windows.Forms.Panel()
        Me.nlpnlLeave = New System.Windows.Forms.Panel()
        Me.nlvscMain = New System.Windows.Forms.VScrollBar()
        Me.pnlbuttons = New System.Windows.Forms.Panel()
        Me.nllblDailyHours = New NewLabel()
        Me.nllblTotHoursTxt = New NewLabel()
        Me.nlbutCancel = New NewButton()
        Me.OkButton = New NewButton()
        Me.pnlActions = New System.Windows.Forms.Panel()
        Me.nlbtnAddFromTemplate = New NewButton()
        Me.nlbtnClearAll = New NewButton()
        Me.nlbutClearPHols = New NewButton()
        Me.nlbutClearWeekends = New NewButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pnlStaff = New System.Windows.Forms.Panel()
        Me.nlCBOStaff = New NewSortedCombo()
        Me.NewLabel1 = New NewLabel()
        Me.pnldept = New System.Windows.Forms.Panel()
        Me.nlCBODepts = New NewSortedCombo()
        Me.nllblSelDepts = New NewLabel()
        Me.nlgrdaccruals = New NewFlexGrid()
        Me.NewTitleBar1 = New NewTitleBar()
        Me.pnlleave.SuspendLayout()
        CType(Me.grdLeaveInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.pnloverlay.SuspendLayout()
        Me.nlpnlLeave.SuspendLayout()
        Me.pnlbuttons.SuspendLayout()
        Me.pnlActions.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlStaff.SuspendLayout()
        Me.pnldept.SuspendLayout()
        CType(Me.nlgrdaccruals, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.btnOK.Location = New System.Drawing.Point(929, 45)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        Me.Label3.Visible = False
        Me.cboStaff.Visible = False
        Me.lblDailyHours.Location = New System.Drawing.Point(1069, 7)
        Me.lblDailyHours.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Location = New System.Drawing.Point(1028, 12)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.butCancel.Location = New System.Drawing.Point(1032, 45)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlleave.Location = New System.Drawing.Point(12, 178)
        Me.pnlleave.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlleave.Size = New System.Drawing.Size(1752, 618)
        Me.pnlleave.Visible = False
        Me.cboDepts.Visible = False
        Me.lblDepts.Visible = False
        Me.Label4.Location = New System.Drawing.Point(310, 9)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Visible = False
        Me.lblLastPay.Location = New System.Drawing.Point(403, 9)
        Me.lblLastPay.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.grdLeaveInfo.Location = New System.Drawing.Point(554, 9)
        Me.grdLeaveInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.grdLeaveInfo.Rows.DefaultSize = 19
        Me.grdLeaveInfo.Size = New System.Drawing.Size(1210, 106)
        Me.grdLeaveInfo.Visible = False
        Me._lblwarning.Visible = False
        Me.butClearWeekends.Visible = False
        Me.butClearPHols.Visible = False
        Me.btnClearAll.Visible = False
        Me.btnAddFromTemplate.Visible = False
        Me.Panel1.Location = New System.Drawing.Point(3, 645)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Size = New System.Drawing.Size(1018, 80)
        Me.pnloverlay.BackColor = System.Drawing.Color.White
        Me.pnloverlay.Controls.Add(Me.nlpnlLeave)
        Me.pnloverlay.Controls.Add(Me.pnlbuttons)
        Me.pnloverlay.Controls.Add(Me.pnlActions)
        Me.pnloverlay.Controls.Add(Me.SplitContainer1)
        Me.pnloverlay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnloverlay.Location = New System.Drawing.Point(3, 98)
        Me.pnloverlay.Name = StringTable.StringTable.GetMessageText(876948)
        Me.pnloverlay.Size = New System.Drawing.Size(1018, 547)
        Me.pnloverlay.TabIndex = 296
        Me.nlpnlLeave.Controls.Add(Me.nlvscMain)
        Me.nlpnlLeave.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpnlLeave.Location = New System.Drawing.Point(0, 222)
        Me.nlpnlLeave.Name = StringTable.StringTable.GetMessageText(876972)
        Me.nlpnlLeave.Padding = New System.Windows.Forms.Padding(3)
        Me.nlpnlLeave.Size = New System.Drawing.Size(1018, 285)
        Me.nlpnlLeave.TabIndex = 8
        Me.nlvscMain.Location = New System.Drawing.Point(923, 37)
        Me.nlvscMain.Name = StringTable.StringTable.GetMessageText(876996)
        Me.nlvscMain.Size = New System.Drawing.Size(17, 80)
        Me.nlvscMain.TabIndex = 0
        Me.pnlbuttons.BackColor = System.Drawing.Color.White
        Me.pnlbuttons.Controls.Add(Me.nllblDailyHours)
        Me.pnlbuttons.Controls.Add(Me.nllblTotHoursTxt)
        Me.pnlbuttons.Controls.Add(Me.nlbutCancel)
        Me.pnlbuttons.Controls.Add(Me.OkButton)
        Me.pnlbuttons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlbuttons.Location = New System.Drawing.Point(0, 507)
        Me.pnlbuttons.Name = StringTable.StringTable.GetMessageText(453910)
        Me.pnlbuttons.Size = New System.Drawing.Size(1018, 40)
        Me.pnlbuttons.TabIndex = 7
        Me.nllblDailyHours.AutoSize = True
        Me.nllblDailyHours.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblDailyHours.Location = New System.Drawing.Point(101, 10)
        Me.nllblDailyHours.Name = StringTable.StringTable.GetMessageText(877018)
        Me.nllblDailyHours.Size = New System.Drawing.Size(17, 18)
        Me.nllblDailyHours.TabIndex = 30
        Me.nllblDailyHours.Text = StringTable.StringTable.GetMessageText(5324)
        Me.nllblTotHoursTxt.AutoSize = True
        Me.nllblTotHoursTxt.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblTotHoursTxt.Location = New System.Drawing.Point(7, 10)
        Me.nllblTotHoursTxt.Name = StringTable.StringTable.GetMessageText(877052)
        Me.nllblTotHoursTxt.Size = New System.Drawing.Size(88, 18)
        Me.nllblTotHoursTxt.TabIndex = 29
        Me.nllblTotHoursTxt.Text = StringTable.StringTable.GetMessageText(247246)
        Me.nlbutCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbutCancel.FlatAppearance.BorderSize = 0
        Me.nlbutCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbutCancel.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbutCancel.Highlight = True
        Me.nlbutCancel.InvertBorder = False
        Me.nlbutCancel.Location = New System.Drawing.Point(755, 4)
        Me.nlbutCancel.Name = StringTable.StringTable.GetMessageText(632486)
        Me.nlbutCancel.OverrideButtonColours = False
        Me.nlbutCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbutCancel.Size = New System.Drawing.Size(115, 33)
        Me.nlbutCancel.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbutCancel.TabIndex = 28
        Me.nlbutCancel.Text = StringTable.StringTable.GetMessageText(221486)
        Me.nlbutCancel.UseVisualStyleBackColor = False
        Me.nlbutCancel.VeryRound = False
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.FlatAppearance.BorderSize = 0
        Me.OkButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OkButton.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.OkButton.Highlight = True
        Me.OkButton.InvertBorder = False
        Me.OkButton.Location = New System.Drawing.Point(889, 4)
        Me.OkButton.Name = StringTable.StringTable.GetMessageText(240004)
        Me.OkButton.OverrideButtonColours = False
        Me.OkButton.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.OkButton.Size = New System.Drawing.Size(115, 33)
        Me.OkButton.Style = NewButton.NewButtonStyle.SAVE
        Me.OkButton.TabIndex = 8
        Me.OkButton.Text = StringTable.StringTable.GetMessageText(663950)
        Me.OkButton.UseVisualStyleBackColor = False
        Me.OkButton.VeryRound = False
        Me.pnlActions.Controls.Add(Me.nlbtnAddFromTemplate)
        Me.pnlActions.Controls.Add(Me.nlbtnClearAll)
        Me.pnlActions.Controls.Add(Me.nlbutClearPHols)
        Me.pnlActions.Controls.Add(Me.nlbutClearWeekends)
        Me.pnlActions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlActions.Location = New System.Drawing.Point(0, 175)
        Me.pnlActions.Name = StringTable.StringTable.GetMessageText(877088)
        Me.pnlActions.Size = New System.Drawing.Size(1018, 47)
        Me.pnlActions.TabIndex = 6
        Me.nlbtnAddFromTemplate.FlatAppearance.BorderSize = 0
        Me.nlbtnAddFromTemplate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnAddFromTemplate.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnAddFromTemplate.Highlight = False
        Me.nlbtnAddFromTemplate.InvertBorder = False
        Me.nlbtnAddFromTemplate.Location = New System.Drawing.Point(486, 7)
        Me.nlbtnAddFromTemplate.Name = StringTable.StringTable.GetMessageText(877112)
        Me.nlbtnAddFromTemplate.OverrideButtonColours = False
        Me.nlbtnAddFromTemplate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnAddFromTemplate.Size = New System.Drawing.Size(207, 33)
        Me.nlbtnAddFromTemplate.Style = NewButton.NewButtonStyle.CALENDAR
        Me.nlbtnAddFromTemplate.TabIndex = 10
        Me.nlbtnAddFromTemplate.Text = StringTable.StringTable.GetMessageText(877156)
        Me.nlbtnAddFromTemplate.UseVisualStyleBackColor = False
        Me.nlbtnAddFromTemplate.VeryRound = False
        Me.nlbtnClearAll.FlatAppearance.BorderSize = 0
        Me.nlbtnClearAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnClearAll.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnClearAll.Highlight = False
        Me.nlbtnClearAll.InvertBorder = False
        Me.nlbtnClearAll.Location = New System.Drawing.Point(318, 6)
        Me.nlbtnClearAll.Name = StringTable.StringTable.GetMessageText(857410)
        Me.nlbtnClearAll.OverrideButtonColours = False
        Me.nlbtnClearAll.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnClearAll.Size = New System.Drawing.Size(148, 33)
        Me.nlbtnClearAll.Style = NewButton.NewButtonStyle.DELETE
        Me.nlbtnClearAll.TabIndex = 9
        Me.nlbtnClearAll.Text = StringTable.StringTable.GetMessageText(773208)
        Me.nlbtnClearAll.UseVisualStyleBackColor = False
        Me.nlbtnClearAll.VeryRound = False
        Me.nlbutClearPHols.FlatAppearance.BorderSize = 0
        Me.nlbutClearPHols.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbutClearPHols.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbutClearPHols.Highlight = False
        Me.nlbutClearPHols.InvertBorder = False
        Me.nlbutClearPHols.Location = New System.Drawing.Point(164, 6)
        Me.nlbutClearPHols.Name = StringTable.StringTable.GetMessageText(877200)
        Me.nlbutClearPHols.OverrideButtonColours = False
        Me.nlbutClearPHols.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbutClearPHols.Size = New System.Drawing.Size(148, 33)
        Me.nlbutClearPHols.Style = NewButton.NewButtonStyle.DELETE
        Me.nlbutClearPHols.TabIndex = 8
        Me.nlbutClearPHols.Text = StringTable.StringTable.GetMessageText(773180)
        Me.nlbutClearPHols.UseVisualStyleBackColor = False
        Me.nlbutClearPHols.VeryRound = False
        Me.nlbutClearWeekends.FlatAppearance.BorderSize = 0
        Me.nlbutClearWeekends.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbutClearWeekends.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbutClearWeekends.Highlight = False
        Me.nlbutClearWeekends.InvertBorder = False
        Me.nlbutClearWeekends.Location = New System.Drawing.Point(10, 6)
        Me.nlbutClearWeekends.Name = StringTable.StringTable.GetMessageText(877234)
        Me.nlbutClearWeekends.OverrideButtonColours = False
        Me.nlbutClearWeekends.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbutClearWeekends.Size = New System.Drawing.Size(148, 33)
        Me.nlbutClearWeekends.Style = NewButton.NewButtonStyle.DELETE
        Me.nlbutClearWeekends.TabIndex = 7
        Me.nlbutClearWeekends.Text = StringTable.StringTable.GetMessageText(773118)
        Me.nlbutClearWeekends.UseVisualStyleBackColor = False
        Me.nlbutClearWeekends.VeryRound = False
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Name = StringTable.StringTable.GetMessageText(306758)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlStaff)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnldept)
        Me.SplitContainer1.Panel2.Controls.Add(Me.nlgrdaccruals)
        Me.SplitContainer1.Size = New System.Drawing.Size(1018, 175)
        Me.SplitContainer1.SplitterDistance = 339
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 3
        Me.pnlStaff.Controls.Add(Me.nlCBOStaff)
        Me.pnlStaff.Controls.Add(Me.NewLabel1)
        Me.pnlStaff.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStaff.Location = New System.Drawing.Point(0, 66)
        Me.pnlStaff.Name = StringTable.StringTable.GetMessageText(438982)
        Me.pnlStaff.Size = New System.Drawing.Size(339, 66)
        Me.pnlStaff.TabIndex = 5
        Me.nlCBOStaff.Location = New System.Drawing.Point(3, 30)
        Me.nlCBOStaff.Margin = New System.Windows.Forms.Padding(5)
        Me.nlCBOStaff.MaximumSize = New System.Drawing.Size(500, 33)
        Me.nlCBOStaff.MinimumSize = New System.Drawing.Size(115, 33)
        Me.nlCBOStaff.Name = StringTable.StringTable.GetMessageText(877274)
        Me.nlCBOStaff.Size = New System.Drawing.Size(331, 33)
        Me.nlCBOStaff.SortReverse = False
        Me.nlCBOStaff.SortType = uctSortedCombo.SortTypes.STRING_SORT
        Me.nlCBOStaff.TabIndex = 2
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(3, 6)
        Me.NewLabel1.Name = StringTable.StringTable.GetMessageText(35434)
        Me.NewLabel1.Size = New System.Drawing.Size(159, 18)
        Me.NewLabel1.TabIndex = 1
        Me.NewLabel1.Text = StringTable.StringTable.GetMessageText(708494)
        Me.pnldept.Controls.Add(Me.nlCBODepts)
        Me.pnldept.Controls.Add(Me.nllblSelDepts)
        Me.pnldept.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnldept.Location = New System.Drawing.Point(0, 0)
        Me.pnldept.Name = StringTable.StringTable.GetMessageText(458284)
        Me.pnldept.Size = New System.Drawing.Size(339, 66)
        Me.pnldept.TabIndex = 4
        Me.nlCBODepts.Location = New System.Drawing.Point(5, 27)
        Me.nlCBODepts.Margin = New System.Windows.Forms.Padding(5)
        Me.nlCBODepts.MaximumSize = New System.Drawing.Size(500, 33)
        Me.nlCBODepts.MinimumSize = New System.Drawing.Size(115, 33)
        Me.nlCBODepts.Name = StringTable.StringTable.GetMessageText(877298)
        Me.nlCBODepts.Size = New System.Drawing.Size(329, 33)
        Me.nlCBODepts.SortReverse = False
        Me.nlCBODepts.SortType = uctSortedCombo.SortTypes.STRING_SORT
        Me.nlCBODepts.TabIndex = 2
        Me.nllblSelDepts.AutoSize = True
        Me.nllblSelDepts.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblSelDepts.Location = New System.Drawing.Point(3, 6)
        Me.nllblSelDepts.Name = StringTable.StringTable.GetMessageText(877322)
        Me.nllblSelDepts.Size = New System.Drawing.Size(151, 18)
        Me.nllblSelDepts.TabIndex = 1
        Me.nllblSelDepts.Text = StringTable.StringTable.GetMessageText(877352)
        Me.nlgrdaccruals.BackColor = System.Drawing.Color.White
        Me.nlgrdaccruals.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.nlgrdaccruals.ColumnInfo = StringTable.StringTable.GetMessageText(877394)
        Me.nlgrdaccruals.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlgrdaccruals.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlgrdaccruals.Location = New System.Drawing.Point(0, 0)
        Me.nlgrdaccruals.Margin = New System.Windows.Forms.Padding(2)
        Me.nlgrdaccruals.Name = StringTable.StringTable.GetMessageText(877444)
        Me.nlgrdaccruals.Rows.DefaultSize = 22
        Me.nlgrdaccruals.Rows.MinSize = 35
        Me.nlgrdaccruals.Size = New System.Drawing.Size(676, 175)
        Me.nlgrdaccruals.StyleInfo = resources.GetString(StringTable.StringTable.GetMessageText(877474))
        Me.nlgrdaccruals.TabIndex = 0
        Me.nlgrdaccruals.Tree.LineColor = System.Drawing.Color.Empty
        Me.nlgrdaccruals.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.ForeColor = System.Drawing.Color.Black
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(StringTable.StringTable.GetMessageText(443266)), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.NewTitleBar1.Name = StringTable.StringTable.GetMessageText(443304)
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1018, 95)
        Me.NewTitleBar1.TabIndex = 297
        Me.NewTitleBar1.Text = StringTable.StringTable.GetMessageText(877524)
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1024, 728)
        Me.Controls.Add(Me.pnloverlay)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(1024, 728)
        Me.Name = StringTable.StringTable.GetMessageText(877550)
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = True
        Me.Text = StringTable.StringTable.GetMessageText(877524)
        Me.Controls.SetChildIndex(Me.cboStaff, 0)
        Me.Controls.SetChildIndex(Me.pnlleave, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.cboDepts, 0)
        Me.Controls.SetChildIndex(Me.lblDepts, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.lblLastPay, 0)
        Me.Controls.SetChildIndex(Me.grdLeaveInfo, 0)
        Me.Controls.SetChildIndex(Me._lblwarning, 0)
        Me.Controls.SetChildIndex(Me.butClearWeekends, 0)
        Me.Controls.SetChildIndex(Me.butClearPHols, 0)
        Me.Controls.SetChildIndex(Me.btnClearAll, 0)
        Me.Controls.SetChildIndex(Me.btnAddFromTemplate, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.pnloverlay, 0)
        Me.pnlleave.ResumeLayout(False)
        CType(Me.grdLeaveInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnloverlay.ResumeLayout(False)
        Me.nlpnlLeave.ResumeLayout(False)
        Me.pnlbuttons.ResumeLayout(False)
        Me.pnlbuttons.PerformLayout()
        Me.pnlActions.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlStaff.ResumeLayout(False)
        Me.pnlStaff.PerformLayout()
        Me.pnldept.ResumeLayout(False)
        Me.pnldept.PerformLayout()
        CType(Me.nlgrdaccruals, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents pnloverlay As System.Windows.Forms.Panel
    Public WithEvents pnlStaff As System.Windows.Forms.Panel
    Public WithEvents NewLabel1 As NewLabel
    Public WithEvents pnldept As System.Windows.Forms.Panel
    Public WithEvents pnlActions As System.Windows.Forms.Panel
    Public WithEvents pnlbuttons As System.Windows.Forms.Panel
    Public WithEvents nlbtnAddFromTemplate As NewButton
    Public WithEvents nlbtnClearAll As NewButton
    Public WithEvents nlbutClearPHols As NewButton
    Public WithEvents nlbutClearWeekends As NewButton
    Public WithEvents OkButton As NewButton
    Public WithEvents nlpnlLeave As System.Windows.Forms.Panel
    Public WithEvents nlvscMain As System.Windows.Forms.VScrollBar
    Public WithEvents nllblDailyHours As NewLabel
    Public WithEvents nllblTotHoursTxt As NewLabel
    Public WithEvents nlbutCancel As NewButton
    Public WithEvents nlCBODepts As NewSortedCombo
    Public WithEvents nllblSelDepts As NewLabel
    Public WithEvents nlCBOStaff As NewSortedCombo
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents nlgrdaccruals As NewFlexGrid
    Friend WithEvents NewTitleBar1 As NewTitleBar
End Class
End Namespace
