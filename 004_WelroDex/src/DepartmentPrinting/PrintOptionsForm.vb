' Builds and lays out a fixed-size print options dialog and exposes a few of its controls and
' helpers to other code through shared functions. BuildLayout creates every control first, then
' sets positions, sizes and captions, then nests them into panels before adding the top-level
' pieces to the form. Captions and control names are fetched from StringTable.GetMessageText by
' numeric id rather than written as literals. The shared accessors take the form as a plain Object
' and cast it back, so they return Nothing for a control until BuildLayout has assigned that
' field.
Namespace DepartmentPrinting
Partial Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub BuildLayout()
        ' Every control is constructed before any property is set, so the later Controls.Add calls
        ' always refer to objects that already exist, whatever order the property blocks are
        ' written in.
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnPreview = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.btnPageSetup = New System.Windows.Forms.Button
        ' The print document and both dialogs are components rather than controls, so they are
        ' never added to a Controls collection; the folder browser is left with its default
        ' settings here.
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.chkOpt = New System.Windows.Forms.CheckBox
        Me.chkOpt2 = New System.Windows.Forms.CheckBox
        Me.pnlDepts = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.chkDepartmentsList = New System.Windows.Forms.CheckedListBox
        Me.chkPrintNames = New System.Windows.Forms.CheckBox
        Me.chkDepartmentPerPage = New System.Windows.Forms.CheckBox
        Me.pnlFilters = New System.Windows.Forms.Panel
        Me.pnldeptPerPage = New System.Windows.Forms.Panel
        Me.pnlprintnames = New System.Windows.Forms.Panel
        Me.pnlColors = New System.Windows.Forms.Panel
        Me.pnlpaygroup = New System.Windows.Forms.Panel
        Me.pnlShow = New System.Windows.Forms.Panel
        Me.radPrintHourlyBreakdown = New System.Windows.Forms.RadioButton
        Me.radPrintShifts = New System.Windows.Forms.RadioButton
        Me.radStandard = New System.Windows.Forms.RadioButton
        ' Each container suspends layout before its children and dock settings change, and is
        ' resumed at the end of the method; this keeps docking from being recalculated after every
        ' single property assignment.
        Me.pnlDepts.SuspendLayout()
        Me.pnlFilters.SuspendLayout()
        Me.pnldeptPerPage.SuspendLayout()
        Me.pnlprintnames.SuspendLayout()
        Me.pnlColors.SuspendLayout()
        Me.pnlpaygroup.SuspendLayout()
        Me.pnlShow.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' The three top buttons share x 241 and step down by 29 pixels (11, 40, 69), which leaves
        ' a 6 pixel gap under each 23 pixel high button; this column sits just right of the
        ' department panel, which ends at x 230.
        Me.btnPrint.Location = New System.Drawing.Point(241, 11)
        ' Control names come from the string table like the visible text, so looking a control up
        ' by name depends on the value returned for this id.
        Me.btnPrint.Name = StringTable.StringTable.GetMessageText(218612)
        Me.btnPrint.Size = New System.Drawing.Size(122, 23)
        Me.btnPrint.TabIndex = 24
        Me.btnPrint.Text = StringTable.StringTable.GetMessageText(223960)
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.Location = New System.Drawing.Point(241, 40)
        Me.btnPreview.Name = StringTable.StringTable.GetMessageText(223984)
        Me.btnPreview.Size = New System.Drawing.Size(122, 23)
        Me.btnPreview.TabIndex = 25
        Me.btnPreview.Text = StringTable.StringTable.GetMessageText(224008)
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' Close and Page Setup are anchored to the bottom right, so they keep their distance from
        ' that corner; at y 321 with height 23 they end at 344, inside the 347 pixel client
        ' height, and Close ends at x 552 of 555.
        Me.btnClose.Location = New System.Drawing.Point(465, 321)
        Me.btnClose.Name = StringTable.StringTable.GetMessageText(210638)
        Me.btnClose.Size = New System.Drawing.Size(87, 23)
        Me.btnClose.TabIndex = 23
        Me.btnClose.Text = StringTable.StringTable.GetMessageText(36414)
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(241, 69)
        Me.btnExport.Name = StringTable.StringTable.GetMessageText(224026)
        Me.btnExport.Size = New System.Drawing.Size(122, 23)
        Me.btnExport.TabIndex = 26
        Me.btnExport.Text = StringTable.StringTable.GetMessageText(224048)
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnPageSetup
        '
        Me.btnPageSetup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPageSetup.Location = New System.Drawing.Point(372, 321)
        Me.btnPageSetup.Name = StringTable.StringTable.GetMessageText(224072)
        Me.btnPageSetup.Size = New System.Drawing.Size(87, 23)
        Me.btnPageSetup.TabIndex = 22
        Me.btnPageSetup.Text = StringTable.StringTable.GetMessageText(224100)
        Me.btnPageSetup.UseVisualStyleBackColor = True
        '
        'PrintDialog1
        '
        Me.PrintDialog1.AllowPrintToFile = False
        Me.PrintDialog1.AllowSomePages = True
        Me.PrintDialog1.UseEXDialog = True
        '
        'chkOpt
        '
        Me.chkOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' chkOpt is placed inside pnlpaygroup further down, so its location is relative to that 24
        ' pixel high strip rather than to the form.
        Me.chkOpt.Location = New System.Drawing.Point(12, 3)
        Me.chkOpt.Name = StringTable.StringTable.GetMessageText(224130)
        Me.chkOpt.Size = New System.Drawing.Size(145, 17)
        Me.chkOpt.TabIndex = 28
        Me.chkOpt.Text = StringTable.StringTable.GetMessageText(224146)
        Me.chkOpt.UseVisualStyleBackColor = True
        '
        'chkOpt2
        '
        Me.chkOpt2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' chkOpt2 belongs to pnlColors; like chkOpt it sits near the top of its own strip, so both
        ' strips can be shown or hidden without moving the checkbox inside them.
        Me.chkOpt2.Location = New System.Drawing.Point(12, 4)
        Me.chkOpt2.Name = StringTable.StringTable.GetMessageText(224186)
        Me.chkOpt2.Size = New System.Drawing.Size(163, 17)
        Me.chkOpt2.TabIndex = 29
        Me.chkOpt2.Text = StringTable.StringTable.GetMessageText(224204)
        Me.chkOpt2.UseVisualStyleBackColor = True
        '
        'pnlDepts
        '
        Me.pnlDepts.Controls.Add(Me.Label1)
        Me.pnlDepts.Controls.Add(Me.chkSelectAll)
        Me.pnlDepts.Controls.Add(Me.chkDepartmentsList)
        Me.pnlDepts.Location = New System.Drawing.Point(3, 2)
        Me.pnlDepts.Name = StringTable.StringTable.GetMessageText(224234)
        ' At (3, 2) with size 227 by 342 the panel fills the left side down to y 344; the list
        ' inside ends at x 219 and y 332, so it fits within the panel.
        Me.pnlDepts.Size = New System.Drawing.Size(227, 342)
        Me.pnlDepts.TabIndex = 35
        Me.pnlDepts.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 9)
        Me.Label1.Name = StringTable.StringTable.GetMessageText(35168)
        Me.Label1.Size = New System.Drawing.Size(139, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = StringTable.StringTable.GetMessageText(224254)
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        ' Checked and CheckState are both set so the two properties agree that select-all starts
        ' ticked.
        Me.chkSelectAll.Checked = True
        Me.chkSelectAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelectAll.Location = New System.Drawing.Point(12, 35)
        Me.chkSelectAll.Name = StringTable.StringTable.GetMessageText(224312)
        Me.chkSelectAll.Size = New System.Drawing.Size(107, 17)
        Me.chkSelectAll.TabIndex = 33
        Me.chkSelectAll.Text = StringTable.StringTable.GetMessageText(224340)
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'chkDepartmentsList
        '
        Me.chkDepartmentsList.CheckOnClick = True
        Me.chkDepartmentsList.FormattingEnabled = True
        Me.chkDepartmentsList.Location = New System.Drawing.Point(12, 58)
        Me.chkDepartmentsList.Name = StringTable.StringTable.GetMessageText(224378)
        Me.chkDepartmentsList.Size = New System.Drawing.Size(207, 274)
        Me.chkDepartmentsList.TabIndex = 31
        '
        'chkPrintNames
        '
        Me.chkPrintNames.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkPrintNames.Location = New System.Drawing.Point(12, 4)
        Me.chkPrintNames.Name = StringTable.StringTable.GetMessageText(224418)
        Me.chkPrintNames.Size = New System.Drawing.Size(145, 17)
        Me.chkPrintNames.TabIndex = 36
        Me.chkPrintNames.Text = StringTable.StringTable.GetMessageText(224448)
        Me.chkPrintNames.UseVisualStyleBackColor = True
        '
        'chkDepartmentPerPage
        '
        Me.chkDepartmentPerPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDepartmentPerPage.Location = New System.Drawing.Point(12, 4)
        Me.chkDepartmentPerPage.Name = StringTable.StringTable.GetMessageText(224488)
        Me.chkDepartmentPerPage.Size = New System.Drawing.Size(163, 17)
        Me.chkDepartmentPerPage.TabIndex = 37
        Me.chkDepartmentPerPage.Text = StringTable.StringTable.GetMessageText(224532)
        Me.chkDepartmentPerPage.UseVisualStyleBackColor = True
        '
        'pnlFilters
        '
        Me.pnlFilters.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' Every child below is docked to the top, and WinForms docks children in the reverse order
        ' they were added, so pnlShow, added last, lands at the top and pnldeptPerPage, added
        ' first, lands at the bottom; changing the order of these Add calls changes the vertical
        ' order of the strips.
        Me.pnlFilters.Controls.Add(Me.pnldeptPerPage)
        Me.pnlFilters.Controls.Add(Me.pnlprintnames)
        Me.pnlFilters.Controls.Add(Me.pnlColors)
        Me.pnlFilters.Controls.Add(Me.pnlpaygroup)
        Me.pnlFilters.Controls.Add(Me.pnlShow)
        ' Starting at x 369 with width 183, the filter panel ends at x 552, matching the right
        ' edge used by the Close button, and its top right anchor keeps it beside the print
        ' buttons.
        Me.pnlFilters.Location = New System.Drawing.Point(369, 3)
        Me.pnlFilters.Name = StringTable.StringTable.GetMessageText(224586)
        Me.pnlFilters.Size = New System.Drawing.Size(183, 184)
        Me.pnlFilters.TabIndex = 39
        '
        'pnldeptPerPage
        '
        Me.pnldeptPerPage.Controls.Add(Me.chkDepartmentPerPage)
        ' With Dock set to Top, the Location given here is replaced by the docking engine; the
        ' stored values still match the result, for example pnlShow 0 to 83, then 24 pixel strips
        ' at 83, 107, 131 and 155, ending at 179 inside the panel's 184 height.
        Me.pnldeptPerPage.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnldeptPerPage.Location = New System.Drawing.Point(0, 155)
        Me.pnldeptPerPage.Name = StringTable.StringTable.GetMessageText(224610)
        Me.pnldeptPerPage.Size = New System.Drawing.Size(183, 24)
        Me.pnldeptPerPage.TabIndex = 3
        '
        'pnlprintnames
        '
        Me.pnlprintnames.Controls.Add(Me.chkPrintNames)
        ' Because each option sits in its own docked strip, setting a strip's Visible to False
        ' makes the strips below it move up to close the gap instead of leaving an empty row.
        Me.pnlprintnames.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlprintnames.Location = New System.Drawing.Point(0, 131)
        Me.pnlprintnames.Name = StringTable.StringTable.GetMessageText(224642)
        Me.pnlprintnames.Size = New System.Drawing.Size(183, 24)
        Me.pnlprintnames.TabIndex = 2
        '
        'pnlColors
        '
        Me.pnlColors.Controls.Add(Me.chkOpt2)
        Me.pnlColors.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlColors.Location = New System.Drawing.Point(0, 107)
        Me.pnlColors.Name = StringTable.StringTable.GetMessageText(224672)
        Me.pnlColors.Size = New System.Drawing.Size(183, 24)
        Me.pnlColors.TabIndex = 1
        '
        'pnlpaygroup
        '
        Me.pnlpaygroup.Controls.Add(Me.chkOpt)
        Me.pnlpaygroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlpaygroup.Location = New System.Drawing.Point(0, 83)
        Me.pnlpaygroup.Name = StringTable.StringTable.GetMessageText(224694)
        Me.pnlpaygroup.Size = New System.Drawing.Size(183, 24)
        Me.pnlpaygroup.TabIndex = 0
        '
        'pnlShow
        '
        Me.pnlShow.Controls.Add(Me.radPrintHourlyBreakdown)
        Me.pnlShow.Controls.Add(Me.radPrintShifts)
        Me.pnlShow.Controls.Add(Me.radStandard)
        Me.pnlShow.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlShow.Location = New System.Drawing.Point(0, 0)
        Me.pnlShow.Name = StringTable.StringTable.GetMessageText(224720)
        Me.pnlShow.Size = New System.Drawing.Size(183, 83)
        Me.pnlShow.TabIndex = 41
        '
        'radPrintHourlyBreakdown
        '
        Me.radPrintHourlyBreakdown.AutoSize = True
        ' The radio buttons are spaced 23 pixels apart (3, 26, 49), and pnlShow's 83 pixel height
        ' leaves room below the last one at 49 plus its 17 pixel height.
        Me.radPrintHourlyBreakdown.Location = New System.Drawing.Point(12, 49)
        Me.radPrintHourlyBreakdown.Name = StringTable.StringTable.GetMessageText(224738)
        Me.radPrintHourlyBreakdown.Size = New System.Drawing.Size(136, 17)
        Me.radPrintHourlyBreakdown.TabIndex = 2
        Me.radPrintHourlyBreakdown.TabStop = True
        Me.radPrintHourlyBreakdown.Text = StringTable.StringTable.GetMessageText(224788)
        Me.radPrintHourlyBreakdown.UseVisualStyleBackColor = True
        '
        'radPrintShifts
        '
        Me.radPrintShifts.AutoSize = True
        Me.radPrintShifts.Location = New System.Drawing.Point(12, 26)
        Me.radPrintShifts.Name = StringTable.StringTable.GetMessageText(224836)
        Me.radPrintShifts.Size = New System.Drawing.Size(75, 17)
        Me.radPrintShifts.TabIndex = 1
        Me.radPrintShifts.TabStop = True
        Me.radPrintShifts.Text = StringTable.StringTable.GetMessageText(224868)
        Me.radPrintShifts.UseVisualStyleBackColor = True
        '
        'radStandard
        '
        Me.radStandard.AutoSize = True
        ' radStandard starts checked, so one mode in the group is always selected when the form
        ' first appears.
        Me.radStandard.Checked = True
        Me.radStandard.Location = New System.Drawing.Point(12, 3)
        Me.radStandard.Name = StringTable.StringTable.GetMessageText(224896)
        Me.radStandard.Size = New System.Drawing.Size(68, 17)
        Me.radStandard.TabIndex = 0
        Me.radStandard.TabStop = True
        Me.radStandard.Text = StringTable.StringTable.GetMessageText(146388)
        Me.radStandard.UseVisualStyleBackColor = True
        '
        'PrintOptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(555, 347)
        ' With the control box, minimize and maximize removed and a fixed single border, the title
        ' bar has no buttons and the size cannot be changed by dragging; KeyPreview lets the form
        ' handle key events before the focused control does.
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlFilters)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnPreview)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnPageSetup)
        Me.Controls.Add(Me.pnlDepts)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringTable.StringTable.GetMessageText(224922)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = StringTable.StringTable.GetMessageText(224942)
        ' Layout is resumed without an immediate pass and then run explicitly only on pnlDepts and
        ' pnlShow, the two panels whose children use AutoSize, before the form itself is resumed.
        Me.pnlDepts.ResumeLayout(False)
        Me.pnlDepts.PerformLayout()
        Me.pnlFilters.ResumeLayout(False)
        Me.pnldeptPerPage.ResumeLayout(False)
        Me.pnlprintnames.ResumeLayout(False)
        Me.pnlColors.ResumeLayout(False)
        Me.pnlpaygroup.ResumeLayout(False)
        Me.pnlShow.ResumeLayout(False)
        Me.pnlShow.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The Global prefix resolves StringTable from the root namespace, so it is not confused with
    ''' anything inside DepartmentPrinting; the text is returned as Object.
    ''' </summary>
    Friend Shared Function LookupPrintValue(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Each accessor casts its argument with DirectCast, so passing anything other than a
    ''' PrintOptionsForm or a subclass raises InvalidCastException, and passing Nothing makes the
    ''' field access raise NullReferenceException.
    ''' </summary>
    Friend Shared Function GetPrintHourlyRadio(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).radPrintHourlyBreakdown
    End Function

    ''' <summary>
    ''' Returns the print names checkbox held inside pnlprintnames; the strip's visibility does not
    ''' affect what is returned.
    ''' </summary>
    Friend Shared Function GetPrintNamesCheck(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).chkPrintNames
    End Function

    Friend Shared Function GetPrintShiftsRadio(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).radPrintShifts
    End Function

    ''' <summary>
    ''' Returns the radio button that BuildLayout marks as checked by default, so before the user
    ''' changes anything this is the selected mode.
    ''' </summary>
    Friend Shared Function GetStandardRadio(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).radStandard
    End Function

    ''' <summary>
    ''' Passes the form object unchanged to frmNewLookMain.SaveLocalOptions and returns nothing
    ''' itself, so any cast or validation of the argument happens in that method.
    ''' </summary>
    Friend Shared Sub SaveLocalOptions(ByVal form As Object)
        Global.WelroDex.frmNewLookMain.SaveLocalOptions(form)
    End Sub
End Class
End Namespace
