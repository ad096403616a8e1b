Namespace WelroDex
Partial Class frmLeave
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLeave))
        Me.btnClose = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.butClearLeaves = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me._calMain = New WelroDex.uctCalendar
        Me.tpRequests = New System.Windows.Forms.TabPage
        Me.grdRequests = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grdrequestsmenu = New System.Windows.Forms.ContextMenuStrip(Me.Components)
        Me.mnuEditRow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAppandBook = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeclineRequest = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuChangeStatusToPending = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnShowCollisions = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.chkcomplex = New System.Windows.Forms.CheckBox
        Me.butRefreshRequests = New System.Windows.Forms.Button
        Me.chkDeclined = New System.Windows.Forms.CheckBox
        Me.ChkBooked = New System.Windows.Forms.CheckBox
        Me.chkApproved = New System.Windows.Forms.CheckBox
        Me.chkShowPendingApproval = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.butDecline = New System.Windows.Forms.Button
        Me.butApprove = New System.Windows.Forms.Button
        Me.butapproveandbook = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.grdStaff = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.pnldates = New System.Windows.Forms.Panel
        Me.btnrefreshLeave = New System.Windows.Forms.Button
        Me.dtLeaveFrom = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Button2 = New System.Windows.Forms.Button
        Me.btnBlockSportalDates = New System.Windows.Forms.Button
        Me.tt = New System.Windows.Forms.ToolTip(Me.Components)
        Me.btnExport = New System.Windows.Forms.Button
        Me.btnPrintCal = New System.Windows.Forms.Button
        Me.chkIncludeUnavailability = New System.Windows.Forms.CheckBox
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.tpRequests.SuspendLayout()
        CType(Me.grdRequests, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grdrequestsmenu.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnldates.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(787, 573)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(731, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(131, 23)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = ""
        Me.Button1.UseVisualStyleBackColor = True
        '
        'butClearLeaves
        '
        Me.butClearLeaves.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butClearLeaves.Location = New System.Drawing.Point(17, 573)
        Me.butClearLeaves.Name = "butClearLeaves"
        Me.butClearLeaves.Size = New System.Drawing.Size(169, 23)
        Me.butClearLeaves.TabIndex = 4
        Me.butClearLeaves.Text = "Open &Exported Leaves"
        Me.butClearLeaves.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.tpRequests)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(13, 40)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(856, 494)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me._calMain)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(848, 468)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Diary"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        '_calMain
        '
        Me._calMain._DaysAcross = 14
        Me._calMain._DaysDown = 10
        Me._calMain._StartDate = New Date(2013, 1, 18, 0, 0, 0, 0)
        Me._calMain.DateFormat = ""
        Me._calMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me._calMain.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me._calMain.Location = New System.Drawing.Point(3, 3)
        Me._calMain.Margin = New System.Windows.Forms.Padding(4)
        Me._calMain.Name = "_calMain"
        Me._calMain.Size = New System.Drawing.Size(842, 462)
        Me._calMain.TabIndex = 2
        Me._calMain.UseNewLook = False
        '
        'tpRequests
        '
        Me.tpRequests.Controls.Add(Me.grdRequests)
        Me.tpRequests.Controls.Add(Me.Panel2)
        Me.tpRequests.Controls.Add(Me.Panel1)
        Me.tpRequests.Location = New System.Drawing.Point(4, 22)
        Me.tpRequests.Name = "tpRequests"
        Me.tpRequests.Padding = New System.Windows.Forms.Padding(3)
        Me.tpRequests.Size = New System.Drawing.Size(848, 468)
        Me.tpRequests.TabIndex = 3
        Me.tpRequests.Text = "Requests"
        Me.tpRequests.UseVisualStyleBackColor = True
        '
        'grdRequests
        '
        Me.grdRequests.AllowEditing = False
        Me.grdRequests.ColumnInfo = ""
        Me.grdRequests.ContextMenuStrip = Me.grdrequestsmenu
        Me.grdRequests.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdRequests.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.grdRequests.Location = New System.Drawing.Point(3, 69)
        Me.grdRequests.Name = "grdRequests"
        Me.grdRequests.Rows.DefaultSize = 19
        Me.grdRequests.Size = New System.Drawing.Size(842, 322)
        Me.grdRequests.StyleInfo = resources.GetString("grdRequests.StyleInfo")
        Me.grdRequests.TabIndex = 1
        Me.grdRequests.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'grdrequestsmenu
        '
        Me.grdrequestsmenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.grdrequestsmenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditRow, Me.mnuAppandBook, Me.mnuDeclineRequest, Me.mnuChangeStatusToPending})
        Me.grdrequestsmenu.Name = "grdrequestsmenu"
        Me.grdrequestsmenu.Size = New System.Drawing.Size(265, 92)
        '
        'mnuEditRow
        '
        Me.mnuEditRow.Name = "mnuEditRow"
        Me.mnuEditRow.Size = New System.Drawing.Size(264, 22)
        Me.mnuEditRow.Text = "Edit Selected Row"
        '
        'mnuAppandBook
        '
        Me.mnuAppandBook.Name = "mnuAppandBook"
        Me.mnuAppandBook.Size = New System.Drawing.Size(264, 22)
        Me.mnuAppandBook.Text = "Approve and Book"
        '
        'mnuDeclineRequest
        '
        Me.mnuDeclineRequest.Name = "mnuDeclineRequest"
        Me.mnuDeclineRequest.Size = New System.Drawing.Size(264, 22)
        Me.mnuDeclineRequest.Text = "Decline Request"
        '
        'mnuChangeStatusToPending
        '
        Me.mnuChangeStatusToPending.Name = "mnuChangeStatusToPending"
        Me.mnuChangeStatusToPending.Size = New System.Drawing.Size(264, 22)
        Me.mnuChangeStatusToPending.Text = "Export To C1 Report"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnShowCollisions)
        Me.Panel2.Controls.Add(Me.btnPrint)
        Me.Panel2.Controls.Add(Me.chkcomplex)
        Me.Panel2.Controls.Add(Me.butRefreshRequests)
        Me.Panel2.Controls.Add(Me.chkDeclined)
        Me.Panel2.Controls.Add(Me.ChkBooked)
        Me.Panel2.Controls.Add(Me.chkApproved)
        Me.Panel2.Controls.Add(Me.chkShowPendingApproval)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(842, 66)
        Me.Panel2.TabIndex = 3
        '
        'btnShowCollisions
        '
        Me.btnShowCollisions.Location = New System.Drawing.Point(208, 32)
        Me.btnShowCollisions.Name = "btnShowCollisions"
        Me.btnShowCollisions.Size = New System.Drawing.Size(175, 23)
        Me.btnShowCollisions.TabIndex = 6
        Me.btnShowCollisions.Text = "Financial Year From:"
        Me.btnShowCollisions.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(703, 32)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(72, 23)
        Me.btnPrint.TabIndex = 5
        Me.btnPrint.Text = "Export To C1 Reports"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'chkcomplex
        '
        Me.chkcomplex.AutoSize = True
        Me.chkcomplex.Checked = True
        Me.chkcomplex.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkcomplex.Location = New System.Drawing.Point(484, 9)
        Me.chkcomplex.Name = "chkcomplex"
        Me.chkcomplex.Size = New System.Drawing.Size(291, 17)
        Me.chkcomplex.TabIndex = 4
        Me.chkcomplex.Text = ""
        Me.chkcomplex.UseVisualStyleBackColor = True
        '
        'butRefreshRequests
        '
        Me.butRefreshRequests.Location = New System.Drawing.Point(20, 32)
        Me.butRefreshRequests.Name = "butRefreshRequests"
        Me.butRefreshRequests.Size = New System.Drawing.Size(154, 23)
        Me.butRefreshRequests.TabIndex = 3
        Me.butRefreshRequests.Text = "Open Leave &Entitlements"
        Me.butRefreshRequests.UseVisualStyleBackColor = True
        '
        'chkDeclined
        '
        Me.chkDeclined.AutoSize = True
        Me.chkDeclined.Location = New System.Drawing.Point(368, 9)
        Me.chkDeclined.Name = "chkDeclined"
        Me.chkDeclined.Size = New System.Drawing.Size(68, 17)
        Me.chkDeclined.TabIndex = 3
        Me.chkDeclined.Text = "Show D&eclined"
        Me.chkDeclined.UseVisualStyleBackColor = True
        '
        'ChkBooked
        '
        Me.ChkBooked.AutoSize = True
        Me.ChkBooked.Location = New System.Drawing.Point(299, 9)
        Me.ChkBooked.Name = "ChkBooked"
        Me.ChkBooked.Size = New System.Drawing.Size(63, 17)
        Me.ChkBooked.TabIndex = 2
        Me.ChkBooked.Text = "B&ooked"
        Me.ChkBooked.UseVisualStyleBackColor = True
        '
        'chkApproved
        '
        Me.chkApproved.AutoSize = True
        Me.chkApproved.Checked = True
        Me.chkApproved.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkApproved.Location = New System.Drawing.Point(140, 9)
        Me.chkApproved.Name = "chkApproved"
        Me.chkApproved.Size = New System.Drawing.Size(148, 17)
        Me.chkApproved.TabIndex = 1
        Me.chkApproved.Text = "App&r"
        Me.chkApproved.UseVisualStyleBackColor = True
        '
        'chkShowPendingApproval
        '
        Me.chkShowPendingApproval.AutoSize = True
        Me.chkShowPendingApproval.Checked = True
        Me.chkShowPendingApproval.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowPendingApproval.Location = New System.Drawing.Point(20, 9)
        Me.chkShowPendingApproval.Name = "chkShowPendingApproval"
        Me.chkShowPendingApproval.Size = New System.Drawing.Size(110, 17)
        Me.chkShowPendingApproval.TabIndex = 0
        Me.chkShowPendingApproval.Text = ""
        Me.chkShowPendingApproval.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.butDecline)
        Me.Panel1.Controls.Add(Me.butApprove)
        Me.Panel1.Controls.Add(Me.butapproveandbook)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 391)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(842, 74)
        Me.Panel1.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(394, 20)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Request Date Range"
        '
        'butDecline
        '
        Me.butDecline.Location = New System.Drawing.Point(384, 13)
        Me.butDecline.Name = "butDecline"
        Me.butDecline.Size = New System.Drawing.Size(154, 23)
        Me.butDecline.TabIndex = 2
        Me.butDecline.Text = "Reset &Form"
        Me.butDecline.UseVisualStyleBackColor = True
        '
        'butApprove
        '
        Me.butApprove.Location = New System.Drawing.Point(208, 13)
        Me.butApprove.Name = "butApprove"
        Me.butApprove.Size = New System.Drawing.Size(154, 23)
        Me.butApprove.TabIndex = 1
        Me.butApprove.Text = "Approve && &Book"
        Me.butApprove.UseVisualStyleBackColor = True
        '
        'butapproveandbook
        '
        Me.butapproveandbook.Location = New System.Drawing.Point(32, 13)
        Me.butapproveandbook.Name = "butapproveandbook"
        Me.butapproveandbook.Size = New System.Drawing.Size(154, 23)
        Me.butapproveandbook.TabIndex = 0
        Me.butapproveandbook.Text = "Total Days"
        Me.butapproveandbook.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.grdStaff)
        Me.TabPage2.Controls.Add(Me.pnldates)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(848, 468)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Staff Entitlements"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'grdStaff
        '
        Me.grdStaff.AllowEditing = False
        Me.grdStaff.ColumnInfo = ""
        Me.grdStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdStaff.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.grdStaff.Location = New System.Drawing.Point(3, 68)
        Me.grdStaff.Name = "grdStaff"
        Me.grdStaff.Rows.DefaultSize = 19
        Me.grdStaff.Size = New System.Drawing.Size(842, 397)
        Me.grdStaff.StyleInfo = resources.GetString("grdStaff.StyleInfo")
        Me.grdStaff.TabIndex = 0
        Me.grdStaff.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnldates
        '
        Me.pnldates.Controls.Add(Me.btnrefreshLeave)
        Me.pnldates.Controls.Add(Me.dtLeaveFrom)
        Me.pnldates.Controls.Add(Me.Label2)
        Me.pnldates.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnldates.Location = New System.Drawing.Point(3, 3)
        Me.pnldates.Name = "pnldates"
        Me.pnldates.Size = New System.Drawing.Size(842, 65)
        Me.pnldates.TabIndex = 1
        '
        'btnrefreshLeave
        '
        Me.btnrefreshLeave.Location = New System.Drawing.Point(240, 27)
        Me.btnrefreshLeave.Name = "btnrefreshLeave"
        Me.btnrefreshLeave.Size = New System.Drawing.Size(75, 23)
        Me.btnrefreshLeave.TabIndex = 2
        Me.btnrefreshLeave.Text = "Refresh"
        Me.btnrefreshLeave.UseVisualStyleBackColor = True
        '
        'dtLeaveFrom
        '
        Me.dtLeaveFrom.Location = New System.Drawing.Point(18, 27)
        Me.dtLeaveFrom.Name = "dtLeaveFrom"
        Me.dtLeaveFrom.Size = New System.Drawing.Size(200, 20)
        Me.dtLeaveFrom.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(105, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = ""
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(848, 468)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Staff Reports"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(211, 573)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'btnBlockSportalDates
        '
        Me.btnBlockSportalDates.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBlockSportalDates.Location = New System.Drawing.Point(301, 573)
        Me.btnBlockSportalDates.Name = "btnBlockSportalDates"
        Me.btnBlockSportalDates.Size = New System.Drawing.Size(212, 23)
        Me.btnBlockSportalDates.TabIndex = 7
        Me.btnBlockSportalDates.Text = ""
        Me.tt.SetToolTip(Me.btnBlockSportalDates, "")
        Me.btnBlockSportalDates.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(527, 573)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(139, 23)
        Me.btnExport.TabIndex = 8
        Me.btnExport.Text = ""
        Me.tt.SetToolTip(Me.btnExport, "")
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnPrintCal
        '
        Me.btnPrintCal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintCal.Location = New System.Drawing.Point(672, 573)
        Me.btnPrintCal.Name = "btnPrintCal"
        Me.btnPrintCal.Size = New System.Drawing.Size(110, 23)
        Me.btnPrintCal.TabIndex = 9
        Me.btnPrintCal.Text = "Print"
        Me.tt.SetToolTip(Me.btnPrintCal, "")
        Me.btnPrintCal.UseVisualStyleBackColor = True
        '
        'chkIncludeUnavailability
        '
        Me.chkIncludeUnavailability.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIncludeUnavailability.AutoSize = True
        Me.chkIncludeUnavailability.Location = New System.Drawing.Point(747, 540)
        Me.chkIncludeUnavailability.Name = "chkIncludeUnavailability"
        Me.chkIncludeUnavailability.Size = New System.Drawing.Size(118, 17)
        Me.chkIncludeUnavailability.TabIndex = 10
        Me.chkIncludeUnavailability.Text = "Helpfile"
        Me.chkIncludeUnavailability.UseVisualStyleBackColor = True
        '
        'frmLeave
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(884, 608)
        Me.Controls.Add(Me.chkIncludeUnavailability)
        Me.Controls.Add(Me.btnPrintCal)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnBlockSportalDates)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.butClearLeaves)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "frmLeave"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "BridaTo Cloud Roster - Leave Entitlements"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.tpRequests.ResumeLayout(False)
        CType(Me.grdRequests, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grdrequestsmenu.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnldates.ResumeLayout(False)
        Me.pnldates.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
