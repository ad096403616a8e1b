Namespace WelroDex
Partial Class hrstatistics
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker()
        dtpEndDate = New System.Windows.Forms.DateTimePicker()
        Label1 = New System.Windows.Forms.Label()
        Label2 = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        butRefresh = New System.Windows.Forms.Button()
        butPrint = New System.Windows.Forms.Button()
        SplitContainer1 = New System.Windows.Forms.SplitContainer()
        SplitContainer2 = New System.Windows.Forms.SplitContainer()
        grdReports = New C1.Win.C1FlexGrid.C1FlexGrid()
        Panel1 = New System.Windows.Forms.Panel()
        chkRepSel = New System.Windows.Forms.CheckBox()
        grdsites = New C1.Win.C1FlexGrid.C1FlexGrid()
        Panel2 = New System.Windows.Forms.Panel()
        chkSelSites = New System.Windows.Forms.CheckBox()
        tcReports = New System.Windows.Forms.TabControl()
        butClose = New System.Windows.Forms.Button()
        butToXL = New System.Windows.Forms.Button()
        butSave = New System.Windows.Forms.Button()
        DirectCast(SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        SplitContainer1.Panel1.SuspendLayout()
        SplitContainer1.Panel2.SuspendLayout()
        SplitContainer1.SuspendLayout()
        DirectCast(SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        SplitContainer2.Panel1.SuspendLayout()
        SplitContainer2.Panel2.SuspendLayout()
        SplitContainer2.SuspendLayout()
        DirectCast(grdReports, System.ComponentModel.ISupportInitialize).BeginInit()
        Panel1.SuspendLayout()
        DirectCast(grdsites, System.ComponentModel.ISupportInitialize).BeginInit()
        Panel2.SuspendLayout()
        SuspendLayout()
        '
        'dtpStartDate
        '
        dtpStartDate.Location = New System.Drawing.Point(20, 52)
        dtpStartDate.Name = "dtpStartDate"
        dtpStartDate.Size = New System.Drawing.Size(200, 20)
        dtpStartDate.TabIndex = 0
        '
        'dtpEndDate
        '
        dtpEndDate.Location = New System.Drawing.Point(237, 52)
        dtpEndDate.Name = "dtpEndDate"
        dtpEndDate.Size = New System.Drawing.Size(200, 20)
        dtpEndDate.TabIndex = 1
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.Location = New System.Drawing.Point(15, 33)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(56, 13)
        Label1.TabIndex = 2
        Label1.Text = "Start Date"
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.Location = New System.Drawing.Point(229, 33)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(46, 13)
        Label2.TabIndex = 3
        Label2.Text = "End Date"
        '
        'Label3
        '
        Label3.AutoSize = True
        Label3.Location = New System.Drawing.Point(15, 9)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(252, 13)
        Label3.TabIndex = 4
        Label3.Text = "Select a date range for reports and click refresh button"
        '
        'butRefresh
        '
        butRefresh.Location = New System.Drawing.Point(455, 52)
        butRefresh.Name = "butRefresh"
        butRefresh.Size = New System.Drawing.Size(75, 23)
        butRefresh.TabIndex = 9
        butRefresh.Text = "Refresh"
        butRefresh.UseVisualStyleBackColor = True
        '
        'butPrint
        '
        butPrint.Location = New System.Drawing.Point(585, 52)
        butPrint.Name = "butPrint"
        butPrint.Size = New System.Drawing.Size(75, 23)
        butPrint.TabIndex = 10
        butPrint.Text = "Print"
        butPrint.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        SplitContainer1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        SplitContainer1.Location = New System.Drawing.Point(18, 109)
        SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        SplitContainer1.Panel1.Controls.Add(SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        SplitContainer1.Panel2.Controls.Add(tcReports)
        SplitContainer1.Size = New System.Drawing.Size(869, 446)
        SplitContainer1.SplitterDistance = 251
        SplitContainer1.TabIndex = 13
        '
        'SplitContainer2
        '
        SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        SplitContainer2.Location = New System.Drawing.Point(0, 0)
        SplitContainer2.Name = "SplitContainer2"
        SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        SplitContainer2.Panel1.Controls.Add(grdReports)
        SplitContainer2.Panel1.Controls.Add(Panel1)
        '
        'SplitContainer2.Panel2
        '
        SplitContainer2.Panel2.Controls.Add(grdsites)
        SplitContainer2.Panel2.Controls.Add(Panel2)
        SplitContainer2.Size = New System.Drawing.Size(251, 446)
        SplitContainer2.SplitterDistance = 231
        SplitContainer2.TabIndex = 0
        '
        'grdReports
        '
        grdReports.AllowEditing = False
        grdReports.AllowFiltering = True
        grdReports.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        grdReports.ColumnInfo = "10,1,0,0,0,95,Columns:"
        grdReports.Dock = System.Windows.Forms.DockStyle.Fill
        grdReports.Location = New System.Drawing.Point(0, 38)
        grdReports.Name = "grdReports"
        grdReports.Rows.DefaultSize = 19
        grdReports.Size = New System.Drawing.Size(251, 193)
        grdReports.TabIndex = 9
        grdReports.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel1
        '
        Panel1.Controls.Add(chkRepSel)
        Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Panel1.Location = New System.Drawing.Point(0, 0)
        Panel1.Name = "Panel1"
        Panel1.Size = New System.Drawing.Size(251, 38)
        Panel1.TabIndex = 10
        '
        'chkRepSel
        '
        chkRepSel.AutoSize = True
        chkRepSel.Checked = True
        chkRepSel.CheckState = System.Windows.Forms.CheckState.Checked
        chkRepSel.Location = New System.Drawing.Point(3, 10)
        chkRepSel.Name = "chkRepSel"
        chkRepSel.Size = New System.Drawing.Size(106, 17)
        chkRepSel.TabIndex = 6
        chkRepSel.Text = "Select Rept"
        chkRepSel.UseVisualStyleBackColor = True
        '
        'grdsites
        '
        grdsites.AllowEditing = False
        grdsites.AllowFiltering = True
        grdsites.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        grdsites.ColumnInfo = "10,1,0,0,0,95,Columns:"
        grdsites.Dock = System.Windows.Forms.DockStyle.Fill
        grdsites.Location = New System.Drawing.Point(0, 38)
        grdsites.Name = "grdsites"
        grdsites.Rows.DefaultSize = 19
        grdsites.Size = New System.Drawing.Size(251, 173)
        grdsites.TabIndex = 11
        grdsites.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel2
        '
        Panel2.Controls.Add(chkSelSites)
        Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Panel2.Location = New System.Drawing.Point(0, 0)
        Panel2.Name = "Panel2"
        Panel2.Size = New System.Drawing.Size(251, 38)
        Panel2.TabIndex = 12
        '
        'chkSelSites
        '
        chkSelSites.AutoSize = True
        chkSelSites.Checked = True
        chkSelSites.CheckState = System.Windows.Forms.CheckState.Checked
        chkSelSites.Location = New System.Drawing.Point(3, 10)
        chkSelSites.Name = "chkSelSites"
        chkSelSites.Size = New System.Drawing.Size(85, 17)
        chkSelSites.TabIndex = 6
        chkSelSites.Text = "Select All Sites"
        chkSelSites.UseVisualStyleBackColor = True
        '
        'tcReports
        '
        tcReports.Dock = System.Windows.Forms.DockStyle.Fill
        tcReports.Location = New System.Drawing.Point(0, 0)
        tcReports.Name = "tcReports"
        tcReports.SelectedIndex = 0
        tcReports.Size = New System.Drawing.Size(614, 446)
        tcReports.TabIndex = 0
        '
        'butClose
        '
        butClose.Location = New System.Drawing.Point(768, 53)
        butClose.Name = "butClose"
        butClose.Size = New System.Drawing.Size(75, 23)
        butClose.TabIndex = 14
        butClose.Text = "Close"
        butClose.UseVisualStyleBackColor = True
        '
        'butToXL
        '
        butToXL.Location = New System.Drawing.Point(455, 80)
        butToXL.Name = "butToXL"
        butToXL.Size = New System.Drawing.Size(114, 23)
        butToXL.TabIndex = 20
        butToXL.Text = "Export to Excel"
        butToXL.UseVisualStyleBackColor = True
        butToXL.Visible = False
        '
        'butSave
        '
        butSave.Location = New System.Drawing.Point(675, 53)
        butSave.Name = "butSave"
        butSave.Size = New System.Drawing.Size(75, 23)
        butSave.TabIndex = 21
        butSave.Text = "Save"
        butSave.UseVisualStyleBackColor = True
        '
        'hrstatistics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        MyBase.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(912, 567)
        Me.Controls.Add(butSave)
        Me.Controls.Add(butToXL)
        Me.Controls.Add(butClose)
        Me.Controls.Add(SplitContainer1)
        Me.Controls.Add(butPrint)
        Me.Controls.Add(butRefresh)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(dtpEndDate)
        Me.Controls.Add(dtpStartDate)
        Me.DoubleBuffered = True
        Me.MinimumSize = New System.Drawing.Size(400, 300)
        Me.Name = "hrstatistics"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "HR Statistics"
        SplitContainer1.Panel1.ResumeLayout(False)
        SplitContainer1.Panel2.ResumeLayout(False)
        CType(SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        SplitContainer1.ResumeLayout(False)
        SplitContainer2.Panel1.ResumeLayout(False)
        SplitContainer2.Panel2.ResumeLayout(False)
        CType(SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        SplitContainer2.ResumeLayout(False)
        CType(grdReports, System.ComponentModel.ISupportInitialize).EndInit()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        CType(grdsites, System.ComponentModel.ISupportInitialize).EndInit()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        ResumeLayout(False)
        PerformLayout()

        End Sub

End Class
End Namespace
