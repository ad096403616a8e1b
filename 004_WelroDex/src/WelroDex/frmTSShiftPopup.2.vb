Imports C1.Win.C1FlexGrid
Imports System.ComponentModel
Namespace WelroDex
Partial Public Class frmTSShiftPopup
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTSShiftPopup))
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnOk = New NewButton()
        Me.SPC1 = New System.Windows.Forms.SplitContainer()
        Me.spcMain = New System.Windows.Forms.SplitContainer()
        Me.grdPaid = New NewFlexGrid()
        Me.pnlPaid = New System.Windows.Forms.Panel()
        Me.lblPnlName = New NewLabel()
        Me.grdRoster = New NewFlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.NewLabel1 = New NewLabel()
        Me.SPC2 = New System.Windows.Forms.SplitContainer()
        Me.grdClock = New NewFlexGrid()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.NewLabel2 = New NewLabel()
        Me.NewTitleBar1 = New NewTitleBar()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.scClockAndTravel = New System.Windows.Forms.SplitContainer()
        Me.grdLogBook = New NewFlexGrid()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.NewLabel3 = New NewLabel()
        Me.pnlBottom.SuspendLayout()
        CType(Me.SPC1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SPC1.Panel1.SuspendLayout()
        Me.SPC1.Panel2.SuspendLayout()
        Me.SPC1.SuspendLayout()
        CType(Me.spcMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcMain.Panel1.SuspendLayout()
        Me.spcMain.Panel2.SuspendLayout()
        Me.spcMain.SuspendLayout()
        CType(Me.grdPaid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPaid.SuspendLayout()
        CType(Me.grdRoster, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.SPC2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SPC2.Panel2.SuspendLayout()
        Me.SPC2.SuspendLayout()
        CType(Me.grdClock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.scClockAndTravel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scClockAndTravel.Panel1.SuspendLayout()
        Me.scClockAndTravel.Panel2.SuspendLayout()
        Me.scClockAndTravel.SuspendLayout()
        CType(Me.grdLogBook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnOk)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(3, 488)
        Me.pnlBottom.Name = StringTable.StringTable.GetMessageText(332166)
        Me.pnlBottom.Size = New System.Drawing.Size(848, 41)
        Me.pnlBottom.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOk.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        SetButtonHighlight(Me.btnOk, False)
        SetButtonInvertBorder(Me.btnOk, False)
        Me.btnOk.Location = New System.Drawing.Point(723, 4)
        Me.btnOk.Name = CStr(GetLocalizedString(35244))
        Me.btnOk.OverrideButtonColours = False
        Me.btnOk.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnOk.Size = New System.Drawing.Size(115, 33)
        SetButtonStyle(Me.btnOk, NewButton.NewButtonStyle.NORMAL)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = CStr(GetLocalizedString(36414))
        Me.btnOk.UseVisualStyleBackColor = False
        Me.btnOk.VeryRound = False
        '
        'SPC1
        '
        Me.SPC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SPC1.Location = New System.Drawing.Point(10, 0)
        Me.SPC1.Name = StringTable.StringTable.GetMessageText(813960)
        '
        'SPC1.Panel1
        '
        Me.SPC1.Panel1.Controls.Add(Me.spcMain)
        '
        'SPC1.Panel2
        '
        Me.SPC1.Panel2.Controls.Add(Me.SPC2)
        Me.SPC1.Size = New System.Drawing.Size(828, 398)
        Me.SPC1.SplitterDistance = 400
        Me.SPC1.TabIndex = 2
        '
        'spcMain
        '
        Me.spcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcMain.Location = New System.Drawing.Point(0, 0)
        Me.spcMain.Name = StringTable.StringTable.GetMessageText(813972)
        Me.spcMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcMain.Panel1
        '
        Me.spcMain.Panel1.Controls.Add(Me.grdPaid)
        Me.spcMain.Panel1.Controls.Add(Me.pnlPaid)
        '
        'spcMain.Panel2
        '
        Me.spcMain.Panel2.Controls.Add(Me.grdRoster)
        Me.spcMain.Panel2.Controls.Add(Me.Panel1)
        Me.spcMain.Size = New System.Drawing.Size(400, 398)
        Me.spcMain.SplitterDistance = 167
        Me.spcMain.TabIndex = 2
        '
        'grdPaid
        '
        Me.grdPaid.BackColor = System.Drawing.Color.White
        Me.grdPaid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdPaid.ColumnInfo = StringTable.StringTable.GetMessageText(443526)
        Me.grdPaid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdPaid.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdPaid.Location = New System.Drawing.Point(0, 30)
        Me.grdPaid.Name = CStr(GetLocalizedString(813990))
        Me.grdPaid.Rows.DefaultSize = 22
        Me.grdPaid.Rows.MinSize = 35
        Me.grdPaid.Size = New System.Drawing.Size(400, 137)
        Me.grdPaid.StyleInfo = resources.GetString(CStr(GetLocalizedString(814008)))
        Me.grdPaid.TabIndex = 1
        Me.grdPaid.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdPaid.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'pnlPaid
        '
        Me.pnlPaid.Controls.Add(Me.lblPnlName)
        Me.pnlPaid.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPaid.Location = New System.Drawing.Point(0, 0)
        Me.pnlPaid.Name = CStr(GetLocalizedString(814046))
        Me.pnlPaid.Size = New System.Drawing.Size(400, 30)
        Me.pnlPaid.TabIndex = 0
        '
        'lblPnlName
        '
        Me.lblPnlName.AutoSize = True
        Me.lblPnlName.Font = New System.Drawing.Font(CStr(GetLocalizedString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblPnlName.Location = New System.Drawing.Point(3, 3)
        Me.lblPnlName.Name = CStr(GetLocalizedString(814064))
        Me.lblPnlName.Size = New System.Drawing.Size(82, 18)
        Me.lblPnlName.TabIndex = 0
        Me.lblPnlName.Text = CStr(GetLocalizedString(217556))
        '
        'grdRoster
        '
        Me.grdRoster.BackColor = System.Drawing.Color.White
        Me.grdRoster.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdRoster.ColumnInfo = StringTable.StringTable.GetMessageText(443526)
        Me.grdRoster.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdRoster.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdRoster.Location = New System.Drawing.Point(0, 30)
        Me.grdRoster.Name = StringTable.StringTable.GetMessageText(814088)
        Me.grdRoster.Rows.DefaultSize = 22
        Me.grdRoster.Rows.MinSize = 35
        Me.grdRoster.Size = New System.Drawing.Size(400, 197)
        Me.grdRoster.StyleInfo = resources.GetString(CStr(GetLocalizedString(814110)))
        Me.grdRoster.TabIndex = 4
        Me.grdRoster.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdRoster.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.NewLabel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = StringTable.StringTable.GetMessageText(305958)
        Me.Panel1.Size = New System.Drawing.Size(400, 30)
        Me.Panel1.TabIndex = 2
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(CStr(GetLocalizedString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(3, 3)
        Me.NewLabel1.Name = StringTable.StringTable.GetMessageText(35434)
        Me.NewLabel1.Size = New System.Drawing.Size(97, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = CStr(GetLocalizedString(814152))
        '
        'SPC2
        '
        Me.SPC2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SPC2.Location = New System.Drawing.Point(0, 0)
        Me.SPC2.Name = CStr(GetLocalizedString(814180))
        Me.SPC2.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SPC2.Panel1Collapsed = True
        '
        'SPC2.Panel2
        '
        Me.SPC2.Panel2.Controls.Add(Me.scClockAndTravel)
        Me.SPC2.Size = New System.Drawing.Size(424, 398)
        Me.SPC2.SplitterDistance = 148
        Me.SPC2.TabIndex = 0
        '
        'grdClock
        '
        Me.grdClock.BackColor = System.Drawing.Color.White
        Me.grdClock.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdClock.ColumnInfo = CStr(GetLocalizedString(443526))
        Me.grdClock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdClock.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdClock.Location = New System.Drawing.Point(0, 30)
        Me.grdClock.Name = StringTable.StringTable.GetMessageText(814192)
        Me.grdClock.Rows.DefaultSize = 22
        Me.grdClock.Rows.MinSize = 35
        Me.grdClock.Size = New System.Drawing.Size(424, 214)
        Me.grdClock.StyleInfo = resources.GetString(StringTable.StringTable.GetMessageText(814212))
        Me.grdClock.TabIndex = 3
        Me.grdClock.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdClock.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.NewLabel2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = CStr(GetLocalizedString(307684))
        Me.Panel2.Size = New System.Drawing.Size(424, 30)
        Me.Panel2.TabIndex = 2
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(3, 3)
        Me.NewLabel2.Name = StringTable.StringTable.GetMessageText(221648)
        Me.NewLabel2.Size = New System.Drawing.Size(91, 18)
        Me.NewLabel2.TabIndex = 0
        Me.NewLabel2.Text = CStr(GetLocalizedString(217624))
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        SetTitleBarButtonHoverBackground(Me.NewTitleBar1, System.Drawing.Color.FromArgb(63, 63, 65))
        SetTitleBarControlBoxImageColor(Me.NewTitleBar1, System.Drawing.Color.White)
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        SetTitleBarHighlightColor(Me.NewTitleBar1, System.Drawing.Color.FromArgb(1, 122, 204))
        SetTitleBarHighlightOnClick(Me.NewTitleBar1, True)
        SetTitleBarIcon(Me.NewTitleBar1, CType(resources.GetObject(CStr(GetLocalizedString(443266))), System.Drawing.Image))
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        SetTitleBarIconVisible(Me.NewTitleBar1, NewTitleBar.ICON_VISIBLE.No)
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = CStr(GetLocalizedString(443304))
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(848, 87)
        Me.NewTitleBar1.TabIndex = 0
        SetTitleBarText(Me.NewTitleBar1, GetLocalizedString(814252))
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.SPC1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 90)
        Me.Panel3.Name = StringTable.StringTable.GetMessageText(326380)
        Me.Panel3.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Panel3.Size = New System.Drawing.Size(848, 398)
        Me.Panel3.TabIndex = 3
        '
        'scClockAndTravel
        '
        Me.scClockAndTravel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scClockAndTravel.Location = New System.Drawing.Point(0, 0)
        Me.scClockAndTravel.Name = CStr(GetLocalizedString(814290))
        Me.scClockAndTravel.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scClockAndTravel.Panel1
        '
        Me.scClockAndTravel.Panel1.Controls.Add(Me.grdClock)
        Me.scClockAndTravel.Panel1.Controls.Add(Me.Panel2)
        '
        'scClockAndTravel.Panel2
        '
        Me.scClockAndTravel.Panel2.Controls.Add(Me.grdLogBook)
        Me.scClockAndTravel.Panel2.Controls.Add(Me.Panel4)
        Me.scClockAndTravel.Size = New System.Drawing.Size(424, 398)
        Me.scClockAndTravel.SplitterDistance = 244
        Me.scClockAndTravel.TabIndex = 4
        '
        'grdLogBook
        '
        Me.grdLogBook.BackColor = System.Drawing.Color.White
        Me.grdLogBook.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdLogBook.ColumnInfo = CStr(GetLocalizedString(443526))
        Me.grdLogBook.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdLogBook.Font = New System.Drawing.Font(CStr(GetLocalizedString(213860)), 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdLogBook.Location = New System.Drawing.Point(0, 30)
        Me.grdLogBook.Name = StringTable.StringTable.GetMessageText(814326)
        Me.grdLogBook.Rows.DefaultSize = 22
        Me.grdLogBook.Rows.MinSize = 35
        Me.grdLogBook.Size = New System.Drawing.Size(424, 120)
        Me.grdLogBook.StyleInfo = resources.GetString(CStr(GetLocalizedString(814350)))
        Me.grdLogBook.TabIndex = 5
        Me.grdLogBook.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdLogBook.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.NewLabel3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = StringTable.StringTable.GetMessageText(326228)
        Me.Panel4.Size = New System.Drawing.Size(424, 30)
        Me.Panel4.TabIndex = 4
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font(CStr(GetLocalizedString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(3, 3)
        Me.NewLabel3.Name = CStr(GetLocalizedString(631554))
        Me.NewLabel3.Size = New System.Drawing.Size(75, 18)
        Me.NewLabel3.TabIndex = 0
        Me.NewLabel3.Text = CStr(GetLocalizedString(814394))
        '
        'frmTSShiftPopup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(854, 532)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1600, 860)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = CStr(GetLocalizedString(814414))
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringTable.StringTable.GetMessageText(814414)
        Me.pnlBottom.ResumeLayout(False)
        Me.SPC1.Panel1.ResumeLayout(False)
        Me.SPC1.Panel2.ResumeLayout(False)
        CType(Me.SPC1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SPC1.ResumeLayout(False)
        Me.spcMain.Panel1.ResumeLayout(False)
        Me.spcMain.Panel2.ResumeLayout(False)
        CType(Me.spcMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcMain.ResumeLayout(False)
        CType(Me.grdPaid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPaid.ResumeLayout(False)
        Me.pnlPaid.PerformLayout()
        CType(Me.grdRoster, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.SPC2.Panel2.ResumeLayout(False)
        CType(Me.SPC2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SPC2.ResumeLayout(False)
        CType(Me.grdClock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.scClockAndTravel.Panel1.ResumeLayout(False)
        Me.scClockAndTravel.Panel2.ResumeLayout(False)
        CType(Me.scClockAndTravel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scClockAndTravel.ResumeLayout(False)
        CType(Me.grdLogBook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
