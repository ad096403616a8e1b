Namespace WelroDex
Partial Class ClockOnRoleReport
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grdExceptions = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.butRefresh = New System.Windows.Forms.Button()
        Me.butPrint = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grdsites = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkSelSites = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbStaffList = New System.Windows.Forms.ComboBox()
        Me.chkexpstaff = New System.Windows.Forms.CheckBox()
        Me.chkExpSite = New System.Windows.Forms.CheckBox()
        Me.butClose = New System.Windows.Forms.Button()
        Me.chkShowRoster = New System.Windows.Forms.CheckBox()
        Me.chkShowClock = New System.Windows.Forms.CheckBox()
        Me.ChkShowPaid = New System.Windows.Forms.CheckBox()
        Me.chkBookedLeave = New System.Windows.Forms.CheckBox()
        Me.chkDepts = New System.Windows.Forms.CheckBox()
        Me.butToXL = New System.Windows.Forms.Button()
        Me.chkCombineRoleandDept = New System.Windows.Forms.CheckBox()
        Me.tmrLoad = New System.Windows.Forms.Timer(Me.components)
        CType(Me.grdExceptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdsites, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtpStartDate
        '
        Me.dtpStartDate.Location = New System.Drawing.Point(20, 52)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpStartDate.TabIndex = 0
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(237, 52)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpEndDate.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Start Date"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(229, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "End Date"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(252, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "REPORT PERIOD"
        '
        'grdExceptions
        '
        Me.grdExceptions.AllowEditing = False
        Me.grdExceptions.AllowFiltering = True
        Me.grdExceptions.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.grdExceptions.ColumnInfo = ""
        Me.grdExceptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdExceptions.Location = New System.Drawing.Point(0, 38)
        Me.grdExceptions.Name = "grdExceptions"
        Me.grdExceptions.Rows.DefaultSize = 19
        Me.grdExceptions.Size = New System.Drawing.Size(533, 358)
        Me.grdExceptions.TabIndex = 8
        Me.grdExceptions.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'butRefresh
        '
        Me.butRefresh.Location = New System.Drawing.Point(455, 52)
        Me.butRefresh.Name = "butRefresh"
        Me.butRefresh.Size = New System.Drawing.Size(75, 23)
        Me.butRefresh.TabIndex = 9
        Me.butRefresh.Text = "Refresh"
        Me.butRefresh.UseVisualStyleBackColor = True
        '
        'butPrint
        '
        Me.butPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butPrint.Location = New System.Drawing.Point(504, 527)
        Me.butPrint.Name = "butPrint"
        Me.butPrint.Size = New System.Drawing.Size(105, 23)
        Me.butPrint.TabIndex = 10
        Me.butPrint.Text = "Print Summary"
        Me.butPrint.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(18, 109)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdsites)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grdExceptions)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Size = New System.Drawing.Size(788, 396)
        Me.SplitContainer1.SplitterDistance = 251
        Me.SplitContainer1.TabIndex = 13
        '
        'grdsites
        '
        Me.grdsites.AllowEditing = False
        Me.grdsites.AllowFiltering = True
        Me.grdsites.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.grdsites.ColumnInfo = ""
        Me.grdsites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdsites.Location = New System.Drawing.Point(0, 38)
        Me.grdsites.Name = "grdsites"
        Me.grdsites.Rows.DefaultSize = 19
        Me.grdsites.Size = New System.Drawing.Size(251, 358)
        Me.grdsites.TabIndex = 9
        Me.grdsites.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkSelSites)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(251, 38)
        Me.Panel1.TabIndex = 10
        '
        'chkSelSites
        '
        Me.chkSelSites.AutoSize = True
        Me.chkSelSites.Checked = True
        Me.chkSelSites.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelSites.Location = New System.Drawing.Point(3, 10)
        Me.chkSelSites.Name = "chkSelSites"
        Me.chkSelSites.Size = New System.Drawing.Size(85, 17)
        Me.chkSelSites.TabIndex = 6
        Me.chkSelSites.Text = "Select All"
        Me.chkSelSites.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.cmbStaffList)
        Me.Panel2.Controls.Add(Me.chkexpstaff)
        Me.Panel2.Controls.Add(Me.chkExpSite)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(533, 38)
        Me.Panel2.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(311, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Locate:"
        '
        'cmbStaffList
        '
        Me.cmbStaffList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStaffList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbStaffList.FormattingEnabled = True
        Me.cmbStaffList.Location = New System.Drawing.Point(426, 8)
        Me.cmbStaffList.Name = "cmbStaffList"
        Me.cmbStaffList.Size = New System.Drawing.Size(93, 21)
        Me.cmbStaffList.TabIndex = 8
        '
        'chkexpstaff
        '
        Me.chkexpstaff.AutoSize = True
        Me.chkexpstaff.Location = New System.Drawing.Point(166, 10)
        Me.chkexpstaff.Name = "chkexpstaff"
        Me.chkexpstaff.Size = New System.Drawing.Size(128, 17)
        Me.chkexpstaff.TabIndex = 7
        Me.chkexpstaff.Text = "Expand Staffers"
        Me.chkexpstaff.UseVisualStyleBackColor = True
        '
        'chkExpSite
        '
        Me.chkExpSite.AutoSize = True
        Me.chkExpSite.Checked = True
        Me.chkExpSite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExpSite.Location = New System.Drawing.Point(7, 10)
        Me.chkExpSite.Name = "chkExpSite"
        Me.chkExpSite.Size = New System.Drawing.Size(136, 17)
        Me.chkExpSite.TabIndex = 6
        Me.chkExpSite.Text = "Expand All Sites / Depts"
        Me.chkExpSite.UseVisualStyleBackColor = True
        '
        'butClose
        '
        Me.butClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butClose.Location = New System.Drawing.Point(730, 527)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(75, 23)
        Me.butClose.TabIndex = 14
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'chkShowRoster
        '
        Me.chkShowRoster.AutoSize = True
        Me.chkShowRoster.Location = New System.Drawing.Point(149, 83)
        Me.chkShowRoster.Name = "chkShowRoster"
        Me.chkShowRoster.Size = New System.Drawing.Size(118, 17)
        Me.chkShowRoster.TabIndex = 15
        Me.chkShowRoster.Text = "Show Roster | Clock"
        Me.chkShowRoster.UseVisualStyleBackColor = True
        '
        'chkShowClock
        '
        Me.chkShowClock.AutoSize = True
        Me.chkShowClock.Checked = True
        Me.chkShowClock.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowClock.Location = New System.Drawing.Point(21, 83)
        Me.chkShowClock.Name = "chkShowClock"
        Me.chkShowClock.Size = New System.Drawing.Size(114, 17)
        Me.chkShowClock.TabIndex = 16
        Me.chkShowClock.Text = "Show Clock"
        Me.chkShowClock.UseVisualStyleBackColor = True
        '
        'ChkShowPaid
        '
        Me.ChkShowPaid.AutoSize = True
        Me.ChkShowPaid.Location = New System.Drawing.Point(286, 83)
        Me.ChkShowPaid.Name = "ChkShowPaid"
        Me.ChkShowPaid.Size = New System.Drawing.Size(108, 17)
        Me.ChkShowPaid.TabIndex = 17
        Me.ChkShowPaid.Text = "Show Paid Hours"
        Me.ChkShowPaid.UseVisualStyleBackColor = True
        '
        'chkBookedLeave
        '
        Me.chkBookedLeave.AutoSize = True
        Me.chkBookedLeave.Location = New System.Drawing.Point(410, 83)
        Me.chkBookedLeave.Name = "chkBookedLeave"
        Me.chkBookedLeave.Size = New System.Drawing.Size(96, 17)
        Me.chkBookedLeave.TabIndex = 18
        Me.chkBookedLeave.Text = "Show Booked Leave"
        Me.chkBookedLeave.UseVisualStyleBackColor = True
        Me.chkBookedLeave.Visible = False
        '
        'chkDepts
        '
        Me.chkDepts.AutoSize = True
        Me.chkDepts.Location = New System.Drawing.Point(523, 83)
        Me.chkDepts.Name = "chkDepts"
        Me.chkDepts.Size = New System.Drawing.Size(116, 17)
        Me.chkDepts.TabIndex = 19
        Me.chkDepts.Text = "Expand Depts"
        Me.chkDepts.UseVisualStyleBackColor = True
        '
        'butToXL
        '
        Me.butToXL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butToXL.Location = New System.Drawing.Point(632, 527)
        Me.butToXL.Name = "butToXL"
        Me.butToXL.Size = New System.Drawing.Size(75, 23)
        Me.butToXL.TabIndex = 20
        Me.butToXL.Text = "Export"
        Me.butToXL.UseVisualStyleBackColor = True
        '
        'chkCombineRoleandDept
        '
        Me.chkCombineRoleandDept.AutoSize = True
        Me.chkCombineRoleandDept.Location = New System.Drawing.Point(645, 82)
        Me.chkCombineRoleandDept.Name = "chkCombineRoleandDept"
        Me.chkCombineRoleandDept.Size = New System.Drawing.Size(117, 17)
        Me.chkCombineRoleandDept.TabIndex = 21
        Me.chkCombineRoleandDept.Text = "Combine Dept and Role"
        Me.chkCombineRoleandDept.UseVisualStyleBackColor = True
        '
        'ClockOnRoleReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(831, 562)
        Me.Controls.Add(Me.chkCombineRoleandDept)
        Me.Controls.Add(Me.butToXL)
        Me.Controls.Add(Me.chkDepts)
        Me.Controls.Add(Me.chkBookedLeave)
        Me.Controls.Add(Me.ChkShowPaid)
        Me.Controls.Add(Me.chkShowClock)
        Me.Controls.Add(Me.chkShowRoster)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.butPrint)
        Me.Controls.Add(Me.butRefresh)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpEndDate)
        Me.Controls.Add(Me.dtpStartDate)
        Me.DoubleBuffered = True
        Me.MinimumSize = New System.Drawing.Size(400, 300)
        Me.Name = "ClockOnRoleReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ""
        CType(Me.grdExceptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdsites, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
