Imports System.ServiceModel
Imports C1.Win.C1FlexGrid
Imports C1.C1Report

Namespace WelroDex
Partial Public Class frmManualRoster

    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.pnltop = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbDepts = New WelroDex.ucChkcombo()
        Me.cmbSites = New WelroDex.ucChkcombo()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grdWeek1 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cxtMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDepts = New System.Windows.Forms.ToolStripMenuItem()
        Me.D1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRoles = New System.Windows.Forms.ToolStripMenuItem()
        Me.R1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertSplit = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteSplit = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlWeek1 = New System.Windows.Forms.Panel()
        Me.lblWeek1 = New System.Windows.Forms.Label()
        Me.bntshowwk1 = New System.Windows.Forms.Button()
        Me.grdWeek2 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlWeek2 = New System.Windows.Forms.Panel()
        Me.lblWeek2 = New System.Windows.Forms.Label()
        Me.btnShowWeek2 = New System.Windows.Forms.Button()
        Me.pnltop.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdWeek1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cxtMenu.SuspendLayout()
        Me.pnlWeek1.SuspendLayout()
        CType(Me.grdWeek2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlWeek2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnltop
        '
        Me.pnltop.Controls.Add(Me.cmbDepts)
        Me.pnltop.Controls.Add(Me.cmbSites)
        Me.pnltop.Controls.Add(Me.Label2)
        Me.pnltop.Controls.Add(Me.Label1)
        Me.pnltop.Controls.Add(Me.btnAdd)
        Me.pnltop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltop.Location = New System.Drawing.Point(0, 0)
        Me.pnltop.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnltop.Name = "pnltop"
        Me.pnltop.Size = New System.Drawing.Size(1550, 63)
        Me.pnltop.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(454, 11)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(143, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Departments"
        '
        'cmbDepts
        '
        Me.cmbDepts._AllowResizing = True
        Me.cmbDepts._CheckOnClick = True
        Me.cmbDepts._CollapsedHeight = 22
        Me.cmbDepts._DelaySelectedIndexChangeUntilCollapse = False
        Me.cmbDepts._EmptylistText = StringTable.StringTable.GetMessageText(23240)
        Me.cmbDepts._ForceBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.cmbDepts._InitialDropDownItemsCount = 10
        Me.cmbDepts._MimicDropDownSingleSelect = False
        Me.cmbDepts._SelectedIndex = -1
        Me.cmbDepts._SelectedItem = Nothing
        Me.cmbDepts._ShowSelectAll = True
        Me.cmbDepts._SortedList = True
        Me.cmbDepts.DataSource = Nothing
        Me.cmbDepts.DisplayMember = ""
        Me.cmbDepts.LoadingData = False
        Me.cmbDepts.Location = New System.Drawing.Point(620, 11)
        Me.cmbDepts.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.cmbDepts.Name = "cmbDepts"
        Me.cmbDepts.Size = New System.Drawing.Size(549, 25)
        Me.cmbDepts.TabIndex = 3
        Me.cmbDepts.ValueMember = ""
        '
        'cmbSites
        '
        Me.cmbSites._AllowResizing = True
        Me.cmbSites._CheckOnClick = True
        Me.cmbSites._CollapsedHeight = 22
        Me.cmbSites._DelaySelectedIndexChangeUntilCollapse = False
        Me.cmbSites._EmptylistText = CStr(LookupString(23240))
        Me.cmbSites._ForceBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.cmbSites._InitialDropDownItemsCount = 10
        Me.cmbSites._MimicDropDownSingleSelect = False
        Me.cmbSites._SelectedIndex = -1
        Me.cmbSites._SelectedItem = Nothing
        Me.cmbSites._ShowSelectAll = True
        Me.cmbSites._SortedList = True
        Me.cmbSites.DataSource = Nothing
        Me.cmbSites.DisplayMember = ""
        Me.cmbSites.LoadingData = False
        Me.cmbSites.Location = New System.Drawing.Point(129, 11)
        Me.cmbSites.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.cmbSites.Name = "cmbSites"
        Me.cmbSites.Size = New System.Drawing.Size(273, 25)
        Me.cmbSites.TabIndex = 1
        Me.cmbSites.ValueMember = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 22)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Working Sites"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(1203, 14)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(112, 35)
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 63)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdWeek1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlWeek1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grdWeek2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlWeek2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1550, 715)
        Me.SplitContainer1.SplitterDistance = 352
        Me.SplitContainer1.SplitterWidth = 6
        Me.SplitContainer1.TabIndex = 1
        '
        'grdWeek1
        '
        Me.grdWeek1.ColumnInfo = "10,1,0,0,0,105,Columns:"
        Me.grdWeek1.ContextMenuStrip = Me.cxtMenu
        Me.grdWeek1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdWeek1.Location = New System.Drawing.Point(0, 55)
        Me.grdWeek1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grdWeek1.Name = "grdWeek1"
        Me.grdWeek1.Rows.DefaultSize = 19
        Me.grdWeek1.Size = New System.Drawing.Size(1550, 297)
        Me.grdWeek1.TabIndex = 2
        Me.grdWeek1.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'cxtMenu
        '
        Me.cxtMenu.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.cxtMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.mnuDepts, Me.mnuRoles, Me.InsertSplit, Me.DeleteSplit})
        Me.cxtMenu.Name = "ToolStrip1"
        Me.cxtMenu.Size = New System.Drawing.Size(188, 130)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(184, 6)
        '
        'mnuDepts
        '
        Me.mnuDepts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.D1ToolStripMenuItem})
        Me.mnuDepts.Name = StringTable.StringTable.GetMessageText(701870)
        Me.mnuDepts.Size = New System.Drawing.Size(187, 30)
        Me.mnuDepts.Text = "Departments"
        '
        'D1ToolStripMenuItem
        '
        Me.D1ToolStripMenuItem.Name = CStr(LookupString(701890))
        Me.D1ToolStripMenuItem.Size = New System.Drawing.Size(119, 30)
        Me.D1ToolStripMenuItem.Text = StringTable.StringTable.GetMessageText(701932)
        '
        'mnuRoles
        '
        Me.mnuRoles.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.R1ToolStripMenuItem})
        Me.mnuRoles.Name = StringTable.StringTable.GetMessageText(701940)
        Me.mnuRoles.Size = New System.Drawing.Size(187, 30)
        Me.mnuRoles.Text = "Roles"
        '
        'R1ToolStripMenuItem
        '
        Me.R1ToolStripMenuItem.Name = "R1ToolStripMenuItem"
        Me.R1ToolStripMenuItem.Size = New System.Drawing.Size(117, 30)
        Me.R1ToolStripMenuItem.Text = "Delete"
        '
        'InsertSplit
        '
        Me.InsertSplit.Name = "InsertSplit"
        Me.InsertSplit.Size = New System.Drawing.Size(187, 30)
        Me.InsertSplit.Text = "Insert Split"
        '
        'DeleteSplit
        '
        Me.DeleteSplit.Name = StringTable.StringTable.GetMessageText(702064)
        Me.DeleteSplit.Size = New System.Drawing.Size(187, 30)
        Me.DeleteSplit.Text = StringTable.StringTable.GetMessageText(702090)
        '
        'pnlWeek1
        '
        Me.pnlWeek1.Controls.Add(Me.lblWeek1)
        Me.pnlWeek1.Controls.Add(Me.bntshowwk1)
        Me.pnlWeek1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWeek1.Location = New System.Drawing.Point(0, 0)
        Me.pnlWeek1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlWeek1.Name = "pnlWeek1"
        Me.pnlWeek1.Size = New System.Drawing.Size(1550, 55)
        Me.pnlWeek1.TabIndex = 1
        '
        'lblWeek1
        '
        Me.lblWeek1.AutoSize = True
        Me.lblWeek1.Location = New System.Drawing.Point(20, 17)
        Me.lblWeek1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWeek1.Name = "lblWeek1"
        Me.lblWeek1.Size = New System.Drawing.Size(63, 20)
        Me.lblWeek1.TabIndex = 1
        Me.lblWeek1.Text = "Week 1"
        '
        'bntshowwk1
        '
        Me.bntshowwk1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bntshowwk1.Location = New System.Drawing.Point(1310, 9)
        Me.bntshowwk1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bntshowwk1.Name = "btnShowWeek1"
        Me.bntshowwk1.Size = New System.Drawing.Size(48, 35)
        Me.bntshowwk1.TabIndex = 0
        Me.bntshowwk1.Text = "#"
        Me.bntshowwk1.UseVisualStyleBackColor = True
        '
        'grdWeek2
        '
        Me.grdWeek2.ColumnInfo = "10,1,0,0,0,105,Columns:"
        Me.grdWeek2.ContextMenuStrip = Me.cxtMenu
        Me.grdWeek2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdWeek2.Location = New System.Drawing.Point(0, 55)
        Me.grdWeek2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grdWeek2.Name = "grdWeek2"
        Me.grdWeek2.Rows.DefaultSize = 19
        Me.grdWeek2.Size = New System.Drawing.Size(1550, 302)
        Me.grdWeek2.TabIndex = 3
        Me.grdWeek2.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlWeek2
        '
        Me.pnlWeek2.Controls.Add(Me.lblWeek2)
        Me.pnlWeek2.Controls.Add(Me.btnShowWeek2)
        Me.pnlWeek2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWeek2.Location = New System.Drawing.Point(0, 0)
        Me.pnlWeek2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlWeek2.Name = "pnlWeek2"
        Me.pnlWeek2.Size = New System.Drawing.Size(1550, 55)
        Me.pnlWeek2.TabIndex = 2
        '
        'lblWeek2
        '
        Me.lblWeek2.AutoSize = True
        Me.lblWeek2.Location = New System.Drawing.Point(20, 18)
        Me.lblWeek2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWeek2.Name = "lblWeek2"
        Me.lblWeek2.Size = New System.Drawing.Size(63, 20)
        Me.lblWeek2.TabIndex = 2
        Me.lblWeek2.Text = "Week 2"
        '
        'btnShowWeek2
        '
        Me.btnShowWeek2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShowWeek2.Location = New System.Drawing.Point(1310, 11)
        Me.btnShowWeek2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnShowWeek2.Name = "btnShowWeek2"
        Me.btnShowWeek2.Size = New System.Drawing.Size(48, 35)
        Me.btnShowWeek2.TabIndex = 1
        Me.btnShowWeek2.Text = "#"
        Me.btnShowWeek2.UseVisualStyleBackColor = True
        '
        'frmManualRoster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0F, 20.0F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1550, 778)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.pnltop)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "Manual Roster"
        Me.Text = CStr(LookupString(702310))
        Me.pnltop.ResumeLayout(False)
        Me.pnltop.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdWeek1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cxtMenu.ResumeLayout(False)
        Me.pnlWeek1.ResumeLayout(False)
        Me.pnlWeek1.PerformLayout()
        CType(Me.grdWeek2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlWeek2.ResumeLayout(False)
        Me.pnlWeek2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
