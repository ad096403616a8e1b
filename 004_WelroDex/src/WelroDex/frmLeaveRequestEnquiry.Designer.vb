Namespace WelroDex
Partial Class frmLeaveRequestEnquiry
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grdRequests = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkskipexisting = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.btnRefreshRequests = New System.Windows.Forms.Button()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.grdEmails = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer()
        Me.grdbookings = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.wbxml = New System.Windows.Forms.WebBrowser()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grdLBookings = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.PreviewBrowser = New System.Windows.Forms.WebBrowser()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblDateSent = New System.Windows.Forms.Label()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpLeaveStatus = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnAnalyse = New System.Windows.Forms.Button()
        Me.tpLeaveComments = New System.Windows.Forms.TabPage()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.wbAnalyse = New System.Windows.Forms.WebBrowser()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btnCopy = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdRequests, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.grdEmails, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        CType(Me.grdbookings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdLBookings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpLeaveStatus.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.tpLeaveComments.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 49)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdRequests)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(966, 502)
        Me.SplitContainer1.SplitterDistance = 320
        Me.SplitContainer1.TabIndex = 0
        '
        'grdRequests
        '
        Me.grdRequests.AllowEditing = False
        Me.grdRequests.AutoClipboard = True
        Me.grdRequests.ColumnInfo = Global.StringTable.StringTable.GetMessageText(449860)
        Me.grdRequests.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdRequests.Location = New System.Drawing.Point(0, 112)
        Me.grdRequests.Name = "grdRequests"
        Me.grdRequests.Rows.DefaultSize = 19
        Me.grdRequests.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.grdRequests.Size = New System.Drawing.Size(320, 390)
        Me.grdRequests.TabIndex = 1
        Me.grdRequests.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkskipexisting)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.DateTimePicker1)
        Me.Panel1.Controls.Add(Me.btnRefreshRequests)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(320, 112)
        Me.Panel1.TabIndex = 0
        '
        'chkskipexisting
        '
        Me.chkskipexisting.AutoSize = True
        Me.chkskipexisting.Checked = True
        Me.chkskipexisting.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkskipexisting.Location = New System.Drawing.Point(128, 59)
        Me.chkskipexisting.Name = "chkskipexisting"
        Me.chkskipexisting.Size = New System.Drawing.Size(134, 17)
        Me.chkskipexisting.TabIndex = 3
        Me.chkskipexisting.Text = "Skip Existing Requests"
        Me.chkskipexisting.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(171, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "A leave request should appear in the list below.  Please click on the desired req" & _
            "uest to analyse the email and add to the leave scheduler."
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(13, 28)
        Me.DateTimePicker1.Name = CStr(LookupTextById(692598))
        Me.DateTimePicker1.Size = New System.Drawing.Size(200, 20)
        Me.DateTimePicker1.TabIndex = 1
        '
        'btnRefreshRequests
        '
        Me.btnRefreshRequests.Location = New System.Drawing.Point(13, 54)
        Me.btnRefreshRequests.Name = "btnRefreshRequests"
        Me.btnRefreshRequests.Size = New System.Drawing.Size(75, 23)
        Me.btnRefreshRequests.TabIndex = 0
        Me.btnRefreshRequests.Text = "Refresh"
        Me.btnRefreshRequests.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer5)
        Me.SplitContainer2.Size = New System.Drawing.Size(642, 502)
        Me.SplitContainer2.SplitterDistance = 305
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.grdEmails)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label2)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer3.Size = New System.Drawing.Size(305, 502)
        Me.SplitContainer3.SplitterDistance = 138
        Me.SplitContainer3.TabIndex = 3
        '
        'grdEmails
        '
        Me.grdEmails.AllowEditing = False
        Me.grdEmails.AutoClipboard = True
        Me.grdEmails.ColumnInfo = Global.StringTable.StringTable.GetMessageText(449860)
        Me.grdEmails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdEmails.Location = New System.Drawing.Point(0, 13)
        Me.grdEmails.Name = "grdEmails"
        Me.grdEmails.Rows.DefaultSize = 19
        Me.grdEmails.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.grdEmails.Size = New System.Drawing.Size(305, 125)
        Me.grdEmails.TabIndex = 2
        Me.grdEmails.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Click on an entry to copy it to the leave tracking dates if not already entered a" & _
            "nd less than 60 days prior to the current leave end date."
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.SplitContainer6)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.grdLBookings)
        Me.SplitContainer4.Panel2Collapsed = True
        Me.SplitContainer4.Size = New System.Drawing.Size(305, 360)
        Me.SplitContainer4.SplitterDistance = 163
        Me.SplitContainer4.TabIndex = 4
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer6.Name = "SplitContainer6"
        Me.SplitContainer6.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.Controls.Add(Me.grdbookings)
        Me.SplitContainer6.Panel1.Controls.Add(Me.Label3)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.wbxml)
        Me.SplitContainer6.Panel2.Controls.Add(Me.Label4)
        Me.SplitContainer6.Size = New System.Drawing.Size(305, 360)
        Me.SplitContainer6.SplitterDistance = 137
        Me.SplitContainer6.TabIndex = 5
        '
        'grdbookings
        '
        Me.grdbookings.AllowEditing = False
        Me.grdbookings.AutoClipboard = True
        Me.grdbookings.ColumnInfo = CStr(LookupTextById(692760))
        Me.grdbookings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdbookings.Location = New System.Drawing.Point(0, 13)
        Me.grdbookings.Name = "grdbookings"
        Me.grdbookings.Rows.DefaultSize = 19
        Me.grdbookings.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.grdbookings.Size = New System.Drawing.Size(305, 124)
        Me.grdbookings.TabIndex = 3
        Me.grdbookings.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(192, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Analysed Booking Elements"
        '
        'wbxml
        '
        Me.wbxml.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbxml.Location = New System.Drawing.Point(0, 13)
        Me.wbxml.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbxml.Name = CStr(LookupTextById(692914))
        Me.wbxml.Size = New System.Drawing.Size(305, 206)
        Me.wbxml.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(164, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "To"
        '
        'grdLBookings
        '
        Me.grdLBookings.ColumnInfo = CStr(LookupTextById(311984))
        Me.grdLBookings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdLBookings.Location = New System.Drawing.Point(0, 0)
        Me.grdLBookings.Name = "grdLBookings"
        Me.grdLBookings.Rows.DefaultSize = 19
        Me.grdLBookings.Size = New System.Drawing.Size(150, 46)
        Me.grdLBookings.TabIndex = 4
        Me.grdLBookings.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.PreviewBrowser)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Panel2)
        Me.SplitContainer5.Panel2Collapsed = True
        Me.SplitContainer5.Size = New System.Drawing.Size(333, 502)
        Me.SplitContainer5.SplitterDistance = 411
        Me.SplitContainer5.TabIndex = 1
        '
        'PreviewBrowser
        '
        Me.PreviewBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewBrowser.Location = New System.Drawing.Point(0, 100)
        Me.PreviewBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.PreviewBrowser.Name = CStr(LookupTextById(214606))
        Me.PreviewBrowser.Size = New System.Drawing.Size(333, 402)
        Me.PreviewBrowser.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblDateSent)
        Me.Panel2.Controls.Add(Me.lblSubject)
        Me.Panel2.Controls.Add(Me.lblFrom)
        Me.Panel2.Controls.Add(Me.lblTo)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(333, 100)
        Me.Panel2.TabIndex = 1
        '
        'lblDateSent
        '
        Me.lblDateSent.AutoSize = True
        Me.lblDateSent.Font = New System.Drawing.Font(CStr(LookupTextById(213860)), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateSent.Location = New System.Drawing.Point(4, 84)
        Me.lblDateSent.Name = "lblDateSent"
        Me.lblDateSent.Size = New System.Drawing.Size(33, 13)
        Me.lblDateSent.TabIndex = 3
        Me.lblDateSent.Text = "Stores the date sent"
        '
        'lblSubject
        '
        Me.lblSubject.AutoSize = True
        Me.lblSubject.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(213860), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubject.Location = New System.Drawing.Point(4, 54)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(50, 13)
        Me.lblSubject.TabIndex = 2
        Me.lblSubject.Text = "Subject"
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Location = New System.Drawing.Point(4, 34)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(30, 13)
        Me.lblFrom.TabIndex = 1
        Me.lblFrom.Text = "From"
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Location = New System.Drawing.Point(4, 12)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(20, 13)
        Me.lblTo.TabIndex = 0
        Me.lblTo.Text = "to"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpLeaveStatus)
        Me.TabControl1.Controls.Add(Me.tpLeaveComments)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(980, 580)
        Me.TabControl1.TabIndex = 1
        '
        'tpLeaveStatus
        '
        Me.tpLeaveStatus.Controls.Add(Me.SplitContainer1)
        Me.tpLeaveStatus.Controls.Add(Me.Panel3)
        Me.tpLeaveStatus.Location = New System.Drawing.Point(4, 22)
        Me.tpLeaveStatus.Name = "tpLeaveStatus"
        Me.tpLeaveStatus.Padding = New System.Windows.Forms.Padding(3)
        Me.tpLeaveStatus.Size = New System.Drawing.Size(972, 554)
        Me.tpLeaveStatus.TabIndex = 0
        Me.tpLeaveStatus.Text = "Leave Status"
        Me.tpLeaveStatus.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnAnalyse)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(966, 46)
        Me.Panel3.TabIndex = 1
        '
        'btnAnalyse
        '
        Me.btnAnalyse.Location = New System.Drawing.Point(6, 4)
        Me.btnAnalyse.Name = "btnAnalyse"
        Me.btnAnalyse.Size = New System.Drawing.Size(178, 23)
        Me.btnAnalyse.TabIndex = 0
        Me.btnAnalyse.Text = "Analyse Email and fill grids"
        Me.btnAnalyse.UseVisualStyleBackColor = True
        '
        'tpLeaveComments
        '
        Me.tpLeaveComments.Controls.Add(Me.Panel5)
        Me.tpLeaveComments.Controls.Add(Me.Panel4)
        Me.tpLeaveComments.Location = New System.Drawing.Point(4, 22)
        Me.tpLeaveComments.Name = "tpLeaveComments"
        Me.tpLeaveComments.Padding = New System.Windows.Forms.Padding(3)
        Me.tpLeaveComments.Size = New System.Drawing.Size(972, 554)
        Me.tpLeaveComments.TabIndex = 1
        Me.tpLeaveComments.Text = Global.StringTable.StringTable.GetMessageText(693320)
        Me.tpLeaveComments.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.wbAnalyse)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(3, 49)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(966, 502)
        Me.Panel5.TabIndex = 3
        '
        'wbAnalyse
        '
        Me.wbAnalyse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbAnalyse.Location = New System.Drawing.Point(0, 0)
        Me.wbAnalyse.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbAnalyse.Name = "wbAnalyse"
        Me.wbAnalyse.Size = New System.Drawing.Size(966, 502)
        Me.wbAnalyse.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btnCopy)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(966, 46)
        Me.Panel4.TabIndex = 2
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(6, 4)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(178, 23)
        Me.btnCopy.TabIndex = 0
        Me.btnCopy.Text = "Confirm Copy of Leave Details"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'frmLeaveRequestEnquiry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(980, 580)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = CStr(LookupTextById(693412))
        Me.Text = "Leave Requests"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdRequests, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.PerformLayout()
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.grdEmails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel1.PerformLayout()
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        Me.SplitContainer6.Panel2.PerformLayout()
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer6.ResumeLayout(False)
        CType(Me.grdbookings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdLBookings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tpLeaveStatus.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.tpLeaveComments.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
