Imports WelroDex.clsUsefulStuff
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports WelroDex.ObsaTo.BridaToSoap
Imports WelroDex.ObsaTo
Namespace WelroDex
Partial Class frmJobsByRole
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grdTimeSheets = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.butRefresh = New System.Windows.Forms.Button()
        Me.butPrint = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grdsites = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkSelSites = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkExpDate = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbStaffList = New System.Windows.Forms.ComboBox()
        Me.chkexpstaff = New System.Windows.Forms.CheckBox()
        Me.chkExpSite = New System.Windows.Forms.CheckBox()
        Me.butClose = New System.Windows.Forms.Button()
        Me.butSaveToXL = New System.Windows.Forms.Button()
        Me.chkShowStaffNames = New System.Windows.Forms.CheckBox()
        Me.chkswaproleanddept = New System.Windows.Forms.CheckBox()
        Me.chkShowTimeSheetCols = New System.Windows.Forms.CheckBox()
        CType(Me.grdTimeSheets, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Label1.Size = New System.Drawing.Size(102, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Label1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(229, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Label2"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(252, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "0"
        '
        'grdTimeSheets
        '
        Me.grdTimeSheets.AllowEditing = False
        Me.grdTimeSheets.AllowFiltering = True
        Me.grdTimeSheets.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.grdTimeSheets.ColumnInfo = "11000000000000"
        Me.grdTimeSheets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdTimeSheets.Location = New System.Drawing.Point(0, 38)
        Me.grdTimeSheets.Name = "grdTimeSheets"
        Me.grdTimeSheets.Rows.DefaultSize = 19
        Me.grdTimeSheets.Size = New System.Drawing.Size(596, 370)
        Me.grdTimeSheets.TabIndex = 8
        Me.grdTimeSheets.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'butRefresh
        '
        Me.butRefresh.Location = New System.Drawing.Point(452, 50)
        Me.butRefresh.Name = "butRefresh"
        Me.butRefresh.Size = New System.Drawing.Size(75, 23)
        Me.butRefresh.TabIndex = 9
        Me.butRefresh.Text = "butRefresh"
        Me.butRefresh.UseVisualStyleBackColor = True
        '
        'butPrint
        '
        Me.butPrint.Location = New System.Drawing.Point(545, 50)
        Me.butPrint.Name = "butPrint"
        Me.butPrint.Size = New System.Drawing.Size(75, 23)
        Me.butPrint.TabIndex = 10
        Me.butPrint.Text = "Print Roster"
        Me.butPrint.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(18, 142)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdsites)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grdTimeSheets)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Size = New System.Drawing.Size(851, 408)
        Me.SplitContainer1.SplitterDistance = 251
        Me.SplitContainer1.TabIndex = 13
        '
        'grdsites
        '
        Me.grdsites.AllowEditing = False
        Me.grdsites.AllowFiltering = True
        Me.grdsites.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.grdsites.ColumnInfo = "11000000000000"
        Me.grdsites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdsites.Location = New System.Drawing.Point(0, 38)
        Me.grdsites.Name = "grdsites"
        Me.grdsites.Rows.DefaultSize = 19
        Me.grdsites.Size = New System.Drawing.Size(251, 370)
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
        Me.chkSelSites.Text = "chkSelSites"
        Me.chkSelSites.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkExpDate)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.cmbStaffList)
        Me.Panel2.Controls.Add(Me.chkexpstaff)
        Me.Panel2.Controls.Add(Me.chkExpSite)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(596, 38)
        Me.Panel2.TabIndex = 11
        '
        'chkExpDate
        '
        Me.chkExpDate.AutoSize = True
        Me.chkExpDate.Location = New System.Drawing.Point(262, 10)
        Me.chkExpDate.Name = "chkExpDate"
        Me.chkExpDate.Size = New System.Drawing.Size(85, 17)
        Me.chkExpDate.TabIndex = 12
        Me.chkExpDate.Text = "chkExpDate"
        Me.chkExpDate.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(375, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Label7"
        '
        'cmbStaffList
        '
        Me.cmbStaffList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStaffList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbStaffList.FormattingEnabled = True
        Me.cmbStaffList.Location = New System.Drawing.Point(491, 8)
        Me.cmbStaffList.Name = "cmbStaffList"
        Me.cmbStaffList.Size = New System.Drawing.Size(82, 21)
        Me.cmbStaffList.Sorted = True
        Me.cmbStaffList.TabIndex = 10
        '
        'chkexpstaff
        '
        Me.chkexpstaff.AutoSize = True
        Me.chkexpstaff.Location = New System.Drawing.Point(133, 10)
        Me.chkexpstaff.Name = "chkexpstaff"
        Me.chkexpstaff.Size = New System.Drawing.Size(112, 17)
        Me.chkexpstaff.TabIndex = 7
        Me.chkexpstaff.Text = "chkexpstaff"
        Me.chkexpstaff.UseVisualStyleBackColor = True
        '
        'chkExpSite
        '
        Me.chkExpSite.AutoSize = True
        Me.chkExpSite.Checked = True
        Me.chkExpSite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExpSite.Location = New System.Drawing.Point(7, 10)
        Me.chkExpSite.Name = "chkExpSite"
        Me.chkExpSite.Size = New System.Drawing.Size(124, 17)
        Me.chkExpSite.TabIndex = 6
        Me.chkExpSite.Text = "chkExpSite"
        Me.chkExpSite.UseVisualStyleBackColor = True
        '
        'butClose
        '
        Me.butClose.Location = New System.Drawing.Point(741, 50)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(75, 23)
        Me.butClose.TabIndex = 14
        Me.butClose.Text = "butClose"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'butSaveToXL
        '
        Me.butSaveToXL.Location = New System.Drawing.Point(638, 50)
        Me.butSaveToXL.Name = "butSaveToXL"
        Me.butSaveToXL.Size = New System.Drawing.Size(75, 23)
        Me.butSaveToXL.TabIndex = 15
        Me.butSaveToXL.Text = "Save To XL"
        Me.butSaveToXL.UseVisualStyleBackColor = True
        '
        'chkShowStaffNames
        '
        Me.chkShowStaffNames.AutoSize = True
        Me.chkShowStaffNames.Checked = True
        Me.chkShowStaffNames.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowStaffNames.Location = New System.Drawing.Point(21, 78)
        Me.chkShowStaffNames.Name = "chkShowStaffNames"
        Me.chkShowStaffNames.Size = New System.Drawing.Size(114, 17)
        Me.chkShowStaffNames.TabIndex = 16
        Me.chkShowStaffNames.Text = "chkShowStaffNames"
        Me.chkShowStaffNames.UseVisualStyleBackColor = True
        '
        'chkswaproleanddept
        '
        Me.chkswaproleanddept.AutoSize = True
        Me.chkswaproleanddept.Checked = True
        Me.chkswaproleanddept.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkswaproleanddept.Location = New System.Drawing.Point(21, 101)
        Me.chkswaproleanddept.Name = "chkswaproleanddept"
        Me.chkswaproleanddept.Size = New System.Drawing.Size(168, 17)
        Me.chkswaproleanddept.TabIndex = 17
        Me.chkswaproleanddept.Text = "Show Staff Config. (StaffSiteRoleDepartments)"
        Me.chkswaproleanddept.UseVisualStyleBackColor = True
        '
        'chkShowTimeSheetCols
        '
        Me.chkShowTimeSheetCols.AutoSize = True
        Me.chkShowTimeSheetCols.Checked = True
        Me.chkShowTimeSheetCols.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowTimeSheetCols.Location = New System.Drawing.Point(153, 78)
        Me.chkShowTimeSheetCols.Name = "chkShowTimeSheetCols"
        Me.chkShowTimeSheetCols.Size = New System.Drawing.Size(153, 17)
        Me.chkShowTimeSheetCols.TabIndex = 18
        Me.chkShowTimeSheetCols.Text = "Show TimeSheet Columns and Totals"
        Me.chkShowTimeSheetCols.UseVisualStyleBackColor = True
        '
        'frmJobsByRole
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(881, 562)
        Me.Controls.Add(Me.chkShowTimeSheetCols)
        Me.Controls.Add(Me.chkswaproleanddept)
        Me.Controls.Add(Me.chkShowStaffNames)
        Me.Controls.Add(Me.butSaveToXL)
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
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmJobsByRole"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmJobsByRole"
        CType(Me.grdTimeSheets, System.ComponentModel.ISupportInitialize).EndInit()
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
