Namespace WelroDex
Partial Class RetroRoster
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RetroRoster))
        Me.grdWeek1 = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.cmbRoster = New System.Windows.Forms.ComboBox
        Me.SplitContOuter = New System.Windows.Forms.SplitContainer
        Me.SplitContWeeks = New System.Windows.Forms.SplitContainer
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.grdWeek2 = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Panel2 = New System.Windows.Forms.Panel
        Me._Label2 = New System.Windows.Forms.Label
        Me.grdStaff = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grdLegend = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.cmdprintgrid = New System.Windows.Forms.Button
        Me.cmbDepts = New System.Windows.Forms.ComboBox
        Me.cxtMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDepts = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRoles = New System.Windows.Forms.ToolStripMenuItem
        Me.D1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.R1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.grdWeek1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContOuter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContOuter.Panel1.SuspendLayout()
        Me.SplitContOuter.Panel2.SuspendLayout()
        Me.SplitContOuter.SuspendLayout()
        CType(Me.SplitContWeeks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContWeeks.Panel1.SuspendLayout()
        Me.SplitContWeeks.Panel2.SuspendLayout()
        Me.SplitContWeeks.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.grdWeek2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cxtMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdWeek1
        '
        Me.grdWeek1.ColumnInfo = StringTable.StringTable.GetMessageText(311984)
        Me.grdWeek1.ContextMenuStrip = Me.cxtMenu
        Me.grdWeek1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdWeek1.Location = New System.Drawing.Point(0, 21)
        Me.grdWeek1.Name = "grdWeek1"
        Me.grdWeek1.Rows.DefaultSize = 19
        Me.grdWeek1.Size = New System.Drawing.Size(790, 114)
        Me.grdWeek1.TabIndex = 0
        Me.grdWeek1.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'cmbRoster
        '
        Me.cmbRoster.FormattingEnabled = True
        Me.cmbRoster.Location = New System.Drawing.Point(12, 5)
        Me.cmbRoster.Name = StringTable.StringTable.GetMessageText(999854)
        Me.cmbRoster.Size = New System.Drawing.Size(221, 21)
        Me.cmbRoster.TabIndex = 1
        '
        'SplitContOuter
        '
        Me.SplitContOuter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContOuter.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContOuter.Location = New System.Drawing.Point(12, 102)
        Me.SplitContOuter.Name = "SplitContOuter"
        '
        'SplitContOuter.Panel1
        '
        Me.SplitContOuter.Panel1.Controls.Add(Me.SplitContWeeks)
        '
        'SplitContOuter.Panel2
        '
        Me.SplitContOuter.Panel2.Controls.Add(Me.grdStaff)
        Me.SplitContOuter.Panel2Collapsed = True
        Me.SplitContOuter.Size = New System.Drawing.Size(790, 275)
        Me.SplitContOuter.SplitterDistance = 594
        Me.SplitContOuter.TabIndex = 2
        '
        'SplitContWeeks
        '
        Me.SplitContWeeks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContWeeks.Location = New System.Drawing.Point(0, 0)
        Me.SplitContWeeks.Name = "SplitContWeeks"
        Me.SplitContWeeks.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContWeeks.Panel1
        '
        Me.SplitContWeeks.Panel1.Controls.Add(Me.grdWeek1)
        Me.SplitContWeeks.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContWeeks.Panel2
        '
        Me.SplitContWeeks.Panel2.Controls.Add(Me.grdWeek2)
        Me.SplitContWeeks.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContWeeks.Size = New System.Drawing.Size(790, 275)
        Me.SplitContWeeks.SplitterDistance = 135
        Me.SplitContWeeks.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = CType(resources.GetObject(StringTable.StringTable.GetMessageText(999940)), System.Drawing.Image)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(790, 21)
        Me.Panel1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(12, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Staff List:"
        '
        'grdWeek2
        '
        Me.grdWeek2.ColumnInfo = StringTable.StringTable.GetMessageText(311984)
        Me.grdWeek2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdWeek2.Location = New System.Drawing.Point(0, 22)
        Me.grdWeek2.Name = "grdWeek2"
        Me.grdWeek2.Rows.DefaultSize = 19
        Me.grdWeek2.Size = New System.Drawing.Size(790, 114)
        Me.grdWeek2.TabIndex = 1
        Me.grdWeek2.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel2
        '
        Me.Panel2.BackgroundImage = CType(resources.GetObject(StringTable.StringTable.GetMessageText(999988)), System.Drawing.Image)
        Me.Panel2.Controls.Add(Me._Label2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(790, 22)
        Me.Panel2.TabIndex = 2
        '
        '_Label2
        '
        Me._Label2.AutoSize = True
        Me._Label2.BackColor = System.Drawing.Color.Transparent
        Me._Label2.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me._Label2.Location = New System.Drawing.Point(12, 2)
        Me._Label2.Name = "_Label2"
        Me._Label2.Size = New System.Drawing.Size(56, 17)
        Me._Label2.TabIndex = 0
        Me._Label2.Text = "Options:"
        '
        'grdStaff
        '
        Me.grdStaff.ColumnInfo = StringTable.StringTable.GetMessageText(311984)
        Me.grdStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdStaff.Location = New System.Drawing.Point(0, 0)
        Me.grdStaff.Name = "grdStaff"
        Me.grdStaff.Rows.DefaultSize = 19
        Me.grdStaff.Size = New System.Drawing.Size(96, 100)
        Me.grdStaff.TabIndex = 1
        Me.grdStaff.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'grdLegend
        '
        Me.grdLegend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdLegend.ColumnInfo = StringTable.StringTable.GetMessageText(311984)
        Me.grdLegend.Location = New System.Drawing.Point(12, 30)
        Me.grdLegend.Name = "grdLegend"
        Me.grdLegend.Rows.DefaultSize = 19
        Me.grdLegend.Size = New System.Drawing.Size(786, 66)
        Me.grdLegend.TabIndex = 3
        Me.grdLegend.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'cmdprintgrid
        '
        Me.cmdprintgrid.Location = New System.Drawing.Point(723, 3)
        Me.cmdprintgrid.Name = "cmdprintgrid"
        Me.cmdprintgrid.Size = New System.Drawing.Size(75, 23)
        Me.cmdprintgrid.TabIndex = 4
        Me.cmdprintgrid.Text = "&View Grid"
        Me.cmdprintgrid.UseVisualStyleBackColor = True
        '
        'cmbDepts
        '
        Me.cmbDepts.FormattingEnabled = True
        Me.cmbDepts.Location = New System.Drawing.Point(258, 5)
        Me.cmbDepts.Name = "cmbDepts"
        Me.cmbDepts.Size = New System.Drawing.Size(202, 21)
        Me.cmbDepts.TabIndex = 5
        '
        'cxtMenu
        '
        Me.cxtMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.mnuDepts, Me.mnuRoles})
        Me.cxtMenu.Name = "cxtMenu"
        Me.cxtMenu.Size = New System.Drawing.Size(153, 76)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        '
        'mnuDepts
        '
        Me.mnuDepts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.D1ToolStripMenuItem})
        Me.mnuDepts.Name = "mnuDepts"
        Me.mnuDepts.Size = New System.Drawing.Size(152, 22)
        Me.mnuDepts.Text = "Grades"
        '
        'mnuRoles
        '
        Me.mnuRoles.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.R1ToolStripMenuItem})
        Me.mnuRoles.Name = "mnuRoles"
        Me.mnuRoles.Size = New System.Drawing.Size(152, 22)
        Me.mnuRoles.Text = "Roles"
        '
        'D1ToolStripMenuItem
        '
        Me.D1ToolStripMenuItem.Name = StringTable.StringTable.GetMessageText(701890)
        Me.D1ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.D1ToolStripMenuItem.Text = StringTable.StringTable.GetMessageText(701932)
        '
        'R1ToolStripMenuItem
        '
        Me.R1ToolStripMenuItem.Name = "R1ToolStripMenuItem"
        Me.R1ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.R1ToolStripMenuItem.Text = "Rules"
        '
        'RetroRoster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(814, 389)
        Me.Controls.Add(Me.cmbDepts)
        Me.Controls.Add(Me.cmdprintgrid)
        Me.Controls.Add(Me.grdLegend)
        Me.Controls.Add(Me.SplitContOuter)
        Me.Controls.Add(Me.cmbRoster)
        Me.Name = "RetroRoster"
        Me.Text = "RetroRoster"
        CType(Me.grdWeek1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContOuter.Panel1.ResumeLayout(False)
        Me.SplitContOuter.Panel2.ResumeLayout(False)
        CType(Me.SplitContOuter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContOuter.ResumeLayout(False)
        Me.SplitContWeeks.Panel1.ResumeLayout(False)
        Me.SplitContWeeks.Panel2.ResumeLayout(False)
        CType(Me.SplitContWeeks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContWeeks.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.grdWeek2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdLegend, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cxtMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
