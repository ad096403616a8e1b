' Lays out a form for picking sites, fields, include options and staff, with a save-type choice
' and a Save button, and adds one shared conversion helper. The form has a top bar with Refresh, a
' save-type drop-down and Save. Below it, a left grid of sites sits under a Select All box, and a
' right tab control holds a field grid, an include list and a staff grid. BuildLayout creates
' every control, suspends layout on every container, sets sizes and docking, then resumes layout
' so the dock rules produce the same sizes it hard-codes. ConvertToPrintingStaff has no tie to the
' controls; it only casts a loosely typed staff list and hands it to a printing conversion
' routine.
Namespace WelroDex
Partial Class frmExportStaffToXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over BuildLayout rather than into it, so
    ''' stepping through form construction skips this long run of property assignments.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub BuildLayout()
        ' Every control is created before any is configured, so the Controls.Add calls below can
        ' reference controls whose own settings come later in the method.
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbSaveType = New System.Windows.Forms.ComboBox()
        Me.butSave = New System.Windows.Forms.Button()
        Me.butRefresh = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grdsites = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkSelSites = New System.Windows.Forms.CheckBox()
        Me.SiteTabs = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.grdFields = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkboxes = New System.Windows.Forms.CheckedListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tpstaff = New System.Windows.Forms.TabPage()
        Me.grdStaff = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.butExit = New System.Windows.Forms.Button()
        ' Layout is suspended on each container, and BeginInit is called on the split containers
        ' and grids, so the assignments below don't trigger a relayout each; every call is matched
        ' by a ResumeLayout or EndInit at the end of the method.
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdsites, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SiteTabs.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.grdFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpstaff.SuspendLayout()
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.cmbSaveType)
        Me.Panel1.Controls.Add(Me.butSave)
        Me.Panel1.Controls.Add(Me.butRefresh)
        ' Docked to the top at 93 pixels high, so the form's fill-docked SplitContainer1 starts at
        ' y 93 and gets 379 - 93 = 286 pixels of height.
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(787, 93)
        Me.Panel1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(13, 53)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(139, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(125, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Start sheet with following"
        '
        'cmbSaveType
        '
        Me.cmbSaveType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSaveType.FormattingEnabled = True
        Me.cmbSaveType.Items.AddRange(New Object() {"Save type 1", "Save type 2", "Save type 3"})
        Me.cmbSaveType.Location = New System.Drawing.Point(141, 25)
        Me.cmbSaveType.Name = "cmbSaveType"
        Me.cmbSaveType.Size = New System.Drawing.Size(176, 21)
        Me.cmbSaveType.TabIndex = 3
        '
        'butSave
        '
        Me.butSave.Enabled = False
        Me.butSave.Location = New System.Drawing.Point(335, 24)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(75, 23)
        Me.butSave.TabIndex = 2
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'butRefresh
        '
        Me.butRefresh.Location = New System.Drawing.Point(12, 23)
        Me.butRefresh.Name = "butRefresh"
        Me.butRefresh.Size = New System.Drawing.Size(97, 23)
        Me.butRefresh.TabIndex = 0
        Me.butRefresh.Text = "Refresh"
        Me.butRefresh.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 93)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdsites)
        ' grdsites is added before Panel2, and the last-added control is docked first, so Panel2
        ' takes its 38-pixel strip at the top and grdsites fills the rest, starting at y 38 with
        ' 286 - 38 = 248 pixels of height.
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SiteTabs)
        ' Same dock order: Panel3, docked to the bottom at 42 pixels, takes its strip first,
        ' leaving SiteTabs 286 - 42 = 244 pixels of height and putting Panel3 at y 244.
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel3)
        Me.SplitContainer1.Size = New System.Drawing.Size(787, 286)
        ' With the default 4-pixel splitter, a 130-pixel left panel leaves 787 - 130 - 4 = 653
        ' pixels for the right panel, the width given below to SiteTabs and Panel3.
        Me.SplitContainer1.SplitterDistance = 130
        Me.SplitContainer1.TabIndex = 1
        '
        'grdsites
        '
        Me.grdsites.AllowEditing = False
        Me.grdsites.AllowFiltering = True
        Me.grdsites.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.grdsites.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.grdsites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdsites.Location = New System.Drawing.Point(0, 38)
        Me.grdsites.Name = "grdsites"
        Me.grdsites.Rows.DefaultSize = 19
        Me.grdsites.Size = New System.Drawing.Size(130, 248)
        Me.grdsites.TabIndex = 13
        Me.grdsites.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkSelSites)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(130, 38)
        Me.Panel2.TabIndex = 14
        '
        'chkSelSites
        '
        Me.chkSelSites.AutoSize = True
        ' Checked and CheckState are both set to Checked so the two properties agree and the box
        ' starts ticked.
        Me.chkSelSites.Checked = True
        Me.chkSelSites.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelSites.Location = New System.Drawing.Point(3, 10)
        Me.chkSelSites.Name = "chkSelSites"
        Me.chkSelSites.Size = New System.Drawing.Size(85, 17)
        Me.chkSelSites.TabIndex = 6
        Me.chkSelSites.Text = "Select All"
        Me.chkSelSites.UseVisualStyleBackColor = True
        '
        'tc
        '
        Me.SiteTabs.Controls.Add(Me.TabPage1)
        Me.SiteTabs.Controls.Add(Me.tpstaff)
        Me.SiteTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SiteTabs.Location = New System.Drawing.Point(0, 0)
        ' The field is SiteTabs but its Name is "tc", so any lookup of this control by name, such
        ' as Controls.Find, must use "tc".
        Me.SiteTabs.Name = "tc"
        Me.SiteTabs.SelectedIndex = 0
        Me.SiteTabs.Size = New System.Drawing.Size(653, 244)
        Me.SiteTabs.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer2)
        ' Tab pages sit at (4, 22) inside the tab control, giving 653 - 8 = 645 by 244 - 22 - 4 =
        ' 218, the size set on both pages.
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(645, 218)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Save options"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        ' The 3-pixel padding on TabPage1 places the filled SplitContainer2 at (3, 3) with size
        ' 645 - 6 by 218 - 6, that is 639 by 212.
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.grdFields)
        ' Label3 is added after grdFields, so it docks to the top first at 20 pixels, a height
        ' held by MinimumSize, and the grid fills below it from y 20.
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.chkboxes)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer2.Size = New System.Drawing.Size(639, 212)
        ' A 406-pixel left panel plus the 4-pixel splitter leaves 639 - 406 - 4 = 229 pixels, the
        ' width of chkboxes and Label1.
        Me.SplitContainer2.SplitterDistance = 406
        Me.SplitContainer2.TabIndex = 1
        '
        'grdFields
        '
        Me.grdFields.AllowEditing = False
        Me.grdFields.AllowFiltering = True
        Me.grdFields.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.grdFields.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.grdFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdFields.Location = New System.Drawing.Point(0, 20)
        Me.grdFields.Name = "grdFields"
        Me.grdFields.Rows.DefaultSize = 19
        Me.grdFields.Size = New System.Drawing.Size(406, 192)
        Me.grdFields.TabIndex = 14
        Me.grdFields.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.MinimumSize = New System.Drawing.Size(0, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(406, 20)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Select fields"
        '
        'chkboxes
        '
        Me.chkboxes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkboxes.FormattingEnabled = True
        ' All four options start unchecked; their order fixes their indexes at 0 to 3 for any code
        ' that reads the checked items by index.
        Me.chkboxes.Items.AddRange(New Object() {"Column headings", "Last Month figures", "Location", "Column counts"})
        Me.chkboxes.Location = New System.Drawing.Point(0, 20)
        Me.chkboxes.Name = "chkboxes"
        Me.chkboxes.Size = New System.Drawing.Size(229, 192)
        Me.chkboxes.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.MinimumSize = New System.Drawing.Size(0, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(229, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Include"
        '
        'tpstaff
        '
        Me.tpstaff.Controls.Add(Me.grdStaff)
        Me.tpstaff.Location = New System.Drawing.Point(4, 22)
        Me.tpstaff.Name = "tpstaff"
        Me.tpstaff.Padding = New System.Windows.Forms.Padding(3)
        Me.tpstaff.Size = New System.Drawing.Size(645, 218)
        Me.tpstaff.TabIndex = 1
        Me.tpstaff.Text = "Select staff"
        Me.tpstaff.UseVisualStyleBackColor = True
        '
        'grdStaff
        '
        Me.grdStaff.AllowEditing = False
        Me.grdStaff.AllowFiltering = True
        Me.grdStaff.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.grdStaff.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.grdStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdStaff.Location = New System.Drawing.Point(3, 3)
        Me.grdStaff.Name = "grdStaff"
        Me.grdStaff.Rows.DefaultSize = 19
        Me.grdStaff.Size = New System.Drawing.Size(639, 212)
        Me.grdStaff.TabIndex = 15
        Me.grdStaff.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.butExit)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 244)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(653, 42)
        Me.Panel3.TabIndex = 1
        '
        'butExit
        '
        Me.butExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butExit.Location = New System.Drawing.Point(566, 11)
        Me.butExit.Name = "butExit"
        Me.butExit.Size = New System.Drawing.Size(75, 23)
        Me.butExit.TabIndex = 5
        Me.butExit.Text = "Exit to main report"
        Me.butExit.UseVisualStyleBackColor = True
        '
        'frmExportStaffToXL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(787, 379)
        ' SplitContainer1 is added before Panel1 so that Panel1 is docked at the top first and the
        ' split container fills the area below it, matching its location of (0, 93).
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmExportStaffToXL"
        ' CenterParent centres the form over its owner when it is shown with one, such as through
        ' ShowDialog(owner).
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form1"
        ' ResumeLayout(False) lifts the suspension without laying out at once; PerformLayout then
        ' lays out once for panels whose children are AutoSize, here Label2 and chkSelSites.
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        ' EndInit on each split container and grid comes after its child panels resume layout, so
        ' the settings made during initialization are finalized with the children already in
        ' place.
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdsites, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.SiteTabs.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.grdFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpstaff.ResumeLayout(False)
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' DirectCast turns the Object argument into ObsaTo.Core.StaffList, so any non-Nothing argument
    ''' of another type throws InvalidCastException here, before the conversion runs; Nothing passes
    ''' the cast unchanged. The result comes back typed as Object, so callers must cast it
    ''' themselves, and being Shared the method needs no form instance.
    ''' </summary>
    Friend Shared Function ConvertToPrintingStaff(ByVal staffList As Object) As Object
        Return Global.WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(DirectCast(staffList, ObsaTo.Core.StaffList))
    End Function
End Class
End Namespace
