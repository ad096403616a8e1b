' Builds the window for exporting timesheet records across several sites. It holds a date range, a
' split view with a site grid on the left and the timesheet grid on the right, checkboxes that
' choose what is exported and filtered, and buttons to refresh, print, save to Excel and close.
' BuildLayout only creates, sizes and nests the controls. Handlers elsewhere in the class reach
' them through the private WithEvents fields it fills. Initialisation and layout are suspended on
' the grids and containers first, all properties are set, and then both are released in reverse
' order, so no control lays itself out while half configured.
Namespace WelroDex
Partial Class frmMultiSiteTimeSheets
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub BuildLayout()
        ' Every control is constructed before any property is set, because the containers below
        ' add their children by reference, and each child must already exist when its parent takes
        ' it.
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
        Me.chkHideBlankCols = New System.Windows.Forms.CheckBox()
        Me.chkIncNonPayroll = New System.Windows.Forms.CheckBox()
        Me.chkIncPayroll = New System.Windows.Forms.CheckBox()
        ' The two grids and the split container implement ISupportInitialize. BeginInit holds back
        ' their internal setup until the matching EndInit near the end, so the order in which
        ' their properties are assigned does not matter.
        CType(Me.grdTimeSheets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        ' Suspending layout on each split panel, the split container, both panels and the form
        ' stops every property change from triggering a fresh layout pass. They are resumed
        ' together once the whole tree is built.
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
        Me.Label1.Text = "Dates To export:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        ' With AutoSize on, the stored width of 92 is recalculated from the single-character text,
        ' so it is not the space the label actually takes.
        Me.Label2.Location = New System.Drawing.Point(229, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "-"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(252, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Sites Selected To Export (untick any you don't need):"
        '
        'grdTimeSheets
        '
        Me.grdTimeSheets.AllowEditing = False
        Me.grdTimeSheets.AllowFiltering = True
        Me.grdTimeSheets.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.grdTimeSheets.ColumnInfo = "101000000000"
        Me.grdTimeSheets.Dock = System.Windows.Forms.DockStyle.Fill
        ' Dock Fill overrides this Location. The 38 pixel offset is the height of Panel2, which is
        ' docked above the grid in the same pane.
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
        ' Unlike the literal captions on the other buttons, this caption is looked up in a string
        ' table when the form is built, so changing it means editing that table rather than this
        ' line.
        Me.butRefresh.Text = StringResources2.StringTable.GetMessageText(494748)
        Me.butRefresh.UseVisualStyleBackColor = True
        '
        'butPrint
        '
        Me.butPrint.Location = New System.Drawing.Point(545, 50)
        Me.butPrint.Name = "butPrint"
        Me.butPrint.Size = New System.Drawing.Size(75, 23)
        Me.butPrint.TabIndex = 10
        Me.butPrint.Text = "Print"
        Me.butPrint.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' Because the split container is anchored on all four sides, it stretches with the form.
        ' With Panel1 fixed, the sites pane keeps its width on resize and the timesheet pane
        ' absorbs all the extra space.
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(18, 142)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdsites)
        ' Order matters here. WinForms docks controls from the end of the Controls collection
        ' backwards, so Panel1 takes the top 38 pixels first and grdsites then fills what is left.
        ' Swapping these two Adds would let the grid fill the whole pane, with the panel covering
        ' its top rows.
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grdTimeSheets)
        ' The same docking order applies in this pane: Panel2 is added last, so it claims the top
        ' strip before grdTimeSheets fills the remainder.
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Size = New System.Drawing.Size(851, 408)
        ' A SplitterDistance of 251 matches the widths given to Panel1 and grdsites, so the left
        ' pane opens exactly as wide as its contents.
        Me.SplitContainer1.SplitterDistance = 251
        Me.SplitContainer1.TabIndex = 13
        '
        'grdsites
        '
        Me.grdsites.AllowEditing = False
        Me.grdsites.AllowFiltering = True
        Me.grdsites.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.grdsites.ColumnInfo = "101000000000"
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
        ' The top strip holds only the site selection checkbox. Its height of 38 is the offset
        ' that grdsites reports.
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(251, 38)
        Me.Panel1.TabIndex = 10
        '
        'chkSelSites
        '
        Me.chkSelSites.AutoSize = True
        ' Checked and CheckState are both set to agree, so this box starts ticked.
        Me.chkSelSites.Checked = True
        Me.chkSelSites.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelSites.Location = New System.Drawing.Point(3, 10)
        Me.chkSelSites.Name = "chkSelSites"
        Me.chkSelSites.Size = New System.Drawing.Size(85, 17)
        Me.chkSelSites.TabIndex = 6
        Me.chkSelSites.Text = "Select Sites"
        Me.chkSelSites.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkExpDate)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.cmbStaffList)
        Me.Panel2.Controls.Add(Me.chkexpstaff)
        Me.Panel2.Controls.Add(Me.chkExpSite)
        ' The strip above the timesheet grid groups the export column options with the staff
        ' picker.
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
        Me.chkExpDate.Text = "Export Date"
        Me.chkExpDate.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(375, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Timesheet Of Staff"
        '
        'cmbStaffList
        '
        Me.cmbStaffList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' When the user types in the staff box, matching entries are suggested and the rest of the
        ' text is appended as they type.
        Me.cmbStaffList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbStaffList.FormattingEnabled = True
        Me.cmbStaffList.Location = New System.Drawing.Point(491, 8)
        Me.cmbStaffList.Name = "cmbStaffList"
        Me.cmbStaffList.Size = New System.Drawing.Size(85, 21)
        ' Because Sorted is on, items are placed alphabetically as they are added. An index read
        ' from this box therefore need not match the order in which the items were supplied.
        Me.cmbStaffList.Sorted = True
        Me.cmbStaffList.TabIndex = 10
        '
        'chkexpstaff
        '
        Me.chkexpstaff.AutoSize = True
        Me.chkexpstaff.Location = New System.Drawing.Point(133, 10)
        Me.chkexpstaff.Name = "chkexpstaff"
        Me.chkexpstaff.Size = New System.Drawing.Size(123, 17)
        Me.chkexpstaff.TabIndex = 7
        Me.chkexpstaff.Text = "Export Staff Members"
        Me.chkexpstaff.UseVisualStyleBackColor = True
        '
        'chkExpSite
        '
        Me.chkExpSite.AutoSize = True
        ' Of the three export options in this strip, only Export Sites starts ticked. Staff and
        ' date both start unticked.
        Me.chkExpSite.Checked = True
        Me.chkExpSite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExpSite.Location = New System.Drawing.Point(7, 10)
        Me.chkExpSite.Name = "chkExpSite"
        Me.chkExpSite.Size = New System.Drawing.Size(124, 17)
        Me.chkExpSite.TabIndex = 6
        Me.chkExpSite.Text = "Export Sites"
        Me.chkExpSite.UseVisualStyleBackColor = True
        '
        'butClose
        '
        Me.butClose.Location = New System.Drawing.Point(737, 50)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(75, 23)
        Me.butClose.TabIndex = 14
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'butSaveToXL
        '
        Me.butSaveToXL.Location = New System.Drawing.Point(638, 50)
        Me.butSaveToXL.Name = "butSaveToXL"
        Me.butSaveToXL.Size = New System.Drawing.Size(75, 23)
        Me.butSaveToXL.TabIndex = 15
        Me.butSaveToXL.Text = "Save to Excel"
        Me.butSaveToXL.UseVisualStyleBackColor = True
        '
        'chkHideBlankCols
        '
        Me.chkHideBlankCols.AutoSize = True
        ' Hide Blank Columns and both payroll options start ticked, so the first view uses those
        ' settings unless the user changes them.
        Me.chkHideBlankCols.Checked = True
        Me.chkHideBlankCols.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHideBlankCols.Location = New System.Drawing.Point(20, 95)
        Me.chkHideBlankCols.Name = "chkHideBlankCols"
        Me.chkHideBlankCols.Size = New System.Drawing.Size(123, 17)
        Me.chkHideBlankCols.TabIndex = 16
        Me.chkHideBlankCols.Text = "Hide Blank Columns"
        Me.chkHideBlankCols.UseVisualStyleBackColor = True
        '
        'chkIncNonPayroll
        '
        Me.chkIncNonPayroll.AutoSize = True
        Me.chkIncNonPayroll.Checked = True
        Me.chkIncNonPayroll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncNonPayroll.Location = New System.Drawing.Point(332, 95)
        Me.chkIncNonPayroll.Name = "chkIncNonPayroll"
        Me.chkIncNonPayroll.Size = New System.Drawing.Size(141, 17)
        Me.chkIncNonPayroll.TabIndex = 17
        Me.chkIncNonPayroll.Text = "Include Non Payroll"
        Me.chkIncNonPayroll.UseVisualStyleBackColor = True
        '
        'chkIncPayroll
        '
        Me.chkIncPayroll.AutoSize = True
        Me.chkIncPayroll.Checked = True
        Me.chkIncPayroll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncPayroll.Location = New System.Drawing.Point(171, 95)
        Me.chkIncPayroll.Name = "chkIncPayroll"
        Me.chkIncPayroll.Size = New System.Drawing.Size(120, 17)
        Me.chkIncPayroll.TabIndex = 18
        Me.chkIncPayroll.Text = "Include Only Payroll"
        Me.chkIncPayroll.UseVisualStyleBackColor = True
        '
        'frmMultiSiteTimeSheets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ' ClientSize covers only the inner area, while MinimumSize applies to the outer window
        ' including borders. So 881 by 562 inside can sit at the 800 by 600 outer minimum.
        Me.ClientSize = New System.Drawing.Size(881, 562)
        ' None of these top-level controls is docked, so their Add order affects only which one is
        ' drawn on top where they overlap.
        Me.Controls.Add(Me.chkIncPayroll)
        Me.Controls.Add(Me.chkIncNonPayroll)
        Me.Controls.Add(Me.chkHideBlankCols)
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
        ' Double buffering draws the form off screen first, which cuts flicker while the grids and
        ' split container resize.
        Me.DoubleBuffered = True
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmMultiSiteTimeSheets"
        ' CenterParent positions the form over its owner when it is shown as a dialog with an
        ' owner.
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export TimeSheet Records"
        ' Initialisation and layout are released in roughly the reverse order they were suspended:
        ' inner containers first, the form last.
        CType(Me.grdTimeSheets, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdsites, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        ' PerformLayout forces each panel to lay out its AutoSize checkboxes and label now that
        ' their text is set.
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents lets event handlers in other parts of this partial class bind to these controls
    ''' with Handles clauses. Each field is assigned once, in BuildLayout.
    ''' </summary>
    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents grdTimeSheets As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents grdsites As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents butClose As System.Windows.Forms.Button
    Private WithEvents butSaveToXL As System.Windows.Forms.Button
    Private WithEvents butPrint As System.Windows.Forms.Button
    Private WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Private WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents chkExpSite As System.Windows.Forms.CheckBox
    Private WithEvents chkexpstaff As System.Windows.Forms.CheckBox
    Private WithEvents chkSelSites As System.Windows.Forms.CheckBox
    Private WithEvents chkIncPayroll As System.Windows.Forms.CheckBox
    Private WithEvents chkIncNonPayroll As System.Windows.Forms.CheckBox
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents cmbStaffList As System.Windows.Forms.ComboBox
    Private WithEvents chkExpDate As System.Windows.Forms.CheckBox
    Private WithEvents chkHideBlankCols As System.Windows.Forms.CheckBox
End Class
End Namespace
