Namespace RosterPrinting
Partial Friend Class RosterPrintForm
    Inherits Form

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnPageSetup = New System.Windows.Forms.Button()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.fbdMain = New System.Windows.Forms.FolderBrowserDialog()
        Me.chkPrintColours = New System.Windows.Forms.CheckBox()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkDepartmentsList = New System.Windows.Forms.CheckedListBox()
        Me.pnldepts = New System.Windows.Forms.Panel()
        Me.chkPrintNames = New System.Windows.Forms.CheckBox()
        Me.chkDepartmentPerPage = New System.Windows.Forms.CheckBox()
        Me.pnlFilters = New System.Windows.Forms.Panel()
        Me.pnlPays = New System.Windows.Forms.Panel()
        Me.radShowTimes = New System.Windows.Forms.RadioButton()
        Me.radShowHours = New System.Windows.Forms.RadioButton()
        Me.chkOnlyInclude = New System.Windows.Forms.CheckBox()
        Me.pnlhidenames = New System.Windows.Forms.Panel()
        Me.pnlsepdepts = New System.Windows.Forms.Panel()
        Me.pnlcolors = New System.Windows.Forms.Panel()
        Me.pnlmanagement = New System.Windows.Forms.Panel()
        Me.radManagement = New System.Windows.Forms.RadioButton()
        Me.pnlcompact = New System.Windows.Forms.Panel()
        Me.radCompact = New System.Windows.Forms.RadioButton()
        Me.pnlstandard = New System.Windows.Forms.Panel()
        Me.radStandard = New System.Windows.Forms.RadioButton()
        Me.butScrnPrint = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnPrintByEmployee = New System.Windows.Forms.Button()
        Me.pnldepts.SuspendLayout()
        Me.pnlFilters.SuspendLayout()
        Me.pnlPays.SuspendLayout()
        Me.pnlhidenames.SuspendLayout()
        Me.pnlsepdepts.SuspendLayout()
        Me.pnlcolors.SuspendLayout()
        Me.pnlmanagement.SuspendLayout()
        Me.pnlcompact.SuspendLayout()
        Me.pnlstandard.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(535, 260)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 23
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnPageSetup
        '
        Me.btnPageSetup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPageSetup.Location = New System.Drawing.Point(442, 260)
        Me.btnPageSetup.Name = "btnPageSetup"
        Me.btnPageSetup.Size = New System.Drawing.Size(87, 23)
        Me.btnPageSetup.TabIndex = 22
        Me.btnPageSetup.Text = "Page setup..."
        Me.btnPageSetup.UseVisualStyleBackColor = True
        '
        'PrintDialog1
        '
        Me.PrintDialog1.AllowPrintToFile = False
        Me.PrintDialog1.AllowSomePages = True
        Me.PrintDialog1.UseEXDialog = True
        '
        'chkPrintColours
        '
        Me.chkPrintColours.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkPrintColours.Location = New System.Drawing.Point(16, 6)
        Me.chkPrintColours.Name = "chkPrintColours"
        Me.chkPrintColours.Size = New System.Drawing.Size(141, 17)
        Me.chkPrintColours.TabIndex = 29
        Me.chkPrintColours.Text = "Print Colours"
        Me.chkPrintColours.UseVisualStyleBackColor = True
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Checked = True
        Me.chkSelectAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelectAll.Location = New System.Drawing.Point(12, 35)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(107, 17)
        Me.chkSelectAll.TabIndex = 33
        Me.chkSelectAll.Text = "Select all"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(139, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Please select department(s):"
        '
        'chkDepartmentsList
        '
        Me.chkDepartmentsList.CheckOnClick = True
        Me.chkDepartmentsList.FormattingEnabled = True
        Me.chkDepartmentsList.Location = New System.Drawing.Point(12, 58)
        Me.chkDepartmentsList.Name = "chkDepartmentsList"
        Me.chkDepartmentsList.Size = New System.Drawing.Size(207, 199)
        Me.chkDepartmentsList.TabIndex = 31
        '
        'pnldepts
        '
        Me.pnldepts.Controls.Add(Me.Label1)
        Me.pnldepts.Controls.Add(Me.chkSelectAll)
        Me.pnldepts.Controls.Add(Me.chkDepartmentsList)
        Me.pnldepts.Location = New System.Drawing.Point(3, 2)
        Me.pnldepts.Name = "pnldepts"
        Me.pnldepts.Size = New System.Drawing.Size(227, 265)
        Me.pnldepts.TabIndex = 34
        Me.pnldepts.Visible = False
        '
        'chkPrintNames
        '
        Me.chkPrintNames.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkPrintNames.Location = New System.Drawing.Point(17, 4)
        Me.chkPrintNames.Name = "chkPrintNames"
        Me.chkPrintNames.Size = New System.Drawing.Size(141, 17)
        Me.chkPrintNames.TabIndex = 35
        Me.chkPrintNames.Text = "Print Names"
        Me.chkPrintNames.UseVisualStyleBackColor = True
        Me.chkPrintNames.Visible = False
        '
        'chkDepartmentPerPage
        '
        Me.chkDepartmentPerPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDepartmentPerPage.Location = New System.Drawing.Point(17, 5)
        Me.chkDepartmentPerPage.Name = "chkDepartmentPerPage"
        Me.chkDepartmentPerPage.Size = New System.Drawing.Size(154, 21)
        Me.chkDepartmentPerPage.TabIndex = 36
        Me.chkDepartmentPerPage.Text = "new page for each"
        Me.chkDepartmentPerPage.UseVisualStyleBackColor = True
        Me.chkDepartmentPerPage.Visible = False
        '
        'pnlFilters
        '
        Me.pnlFilters.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFilters.Controls.Add(Me.pnlPays)
        Me.pnlFilters.Controls.Add(Me.pnlhidenames)
        Me.pnlFilters.Controls.Add(Me.pnlsepdepts)
        Me.pnlFilters.Controls.Add(Me.pnlcolors)
        Me.pnlFilters.Controls.Add(Me.pnlmanagement)
        Me.pnlFilters.Controls.Add(Me.pnlcompact)
        Me.pnlFilters.Controls.Add(Me.pnlstandard)
        Me.pnlFilters.Location = New System.Drawing.Point(382, 6)
        Me.pnlFilters.Name = "pnlFilters"
        Me.pnlFilters.Size = New System.Drawing.Size(235, 248)
        Me.pnlFilters.TabIndex = 37
        '
        'pnlPays
        '
        Me.pnlPays.Controls.Add(Me.radShowTimes)
        Me.pnlPays.Controls.Add(Me.radShowHours)
        Me.pnlPays.Controls.Add(Me.chkOnlyInclude)
        Me.pnlPays.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPays.Location = New System.Drawing.Point(0, 157)
        Me.pnlPays.Name = "pnlPays"
        Me.pnlPays.Size = New System.Drawing.Size(235, 74)
        Me.pnlPays.TabIndex = 38
        Me.pnlPays.Visible = False
        '
        'radShowTimes
        '
        Me.radShowTimes.AutoSize = True
        Me.radShowTimes.Location = New System.Drawing.Point(18, 28)
        Me.radShowTimes.Name = "radShowTimes"
        Me.radShowTimes.Size = New System.Drawing.Size(83, 17)
        Me.radShowTimes.TabIndex = 4
        Me.radShowTimes.TabStop = True
        Me.radShowTimes.Text = "Pay point totals"
        Me.radShowTimes.UseVisualStyleBackColor = True
        '
        'radShowHours
        '
        Me.radShowHours.AutoSize = True
        Me.radShowHours.Location = New System.Drawing.Point(18, 5)
        Me.radShowHours.Name = "radShowHours"
        Me.radShowHours.Size = New System.Drawing.Size(83, 17)
        Me.radShowHours.TabIndex = 3
        Me.radShowHours.TabStop = True
        Me.radShowHours.Text = CStr(GetResourceString(782822))
        Me.radShowHours.UseVisualStyleBackColor = True
        '
        'chkOnlyInclude
        '
        Me.chkOnlyInclude.AutoSize = True
        Me.chkOnlyInclude.Location = New System.Drawing.Point(18, 51)
        Me.chkOnlyInclude.Name = "chkOnlyInclude"
        Me.chkOnlyInclude.Size = New System.Drawing.Size(190, 17)
        Me.chkOnlyInclude.TabIndex = 2
        Me.chkOnlyInclude.Text = StringTable.StringTable.GetMessageText(516076)
        Me.chkOnlyInclude.UseVisualStyleBackColor = True
        '
        'pnlhidenames
        '
        Me.pnlhidenames.Controls.Add(Me.chkPrintNames)
        Me.pnlhidenames.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlhidenames.Location = New System.Drawing.Point(0, 133)
        Me.pnlhidenames.Name = "pnlhidenames"
        Me.pnlhidenames.Size = New System.Drawing.Size(235, 24)
        Me.pnlhidenames.TabIndex = 42
        '
        'pnlsepdepts
        '
        Me.pnlsepdepts.Controls.Add(Me.chkDepartmentPerPage)
        Me.pnlsepdepts.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlsepdepts.Location = New System.Drawing.Point(0, 103)
        Me.pnlsepdepts.Name = "pnlsepdepts"
        Me.pnlsepdepts.Size = New System.Drawing.Size(235, 30)
        Me.pnlsepdepts.TabIndex = 41
        '
        'pnlcolors
        '
        Me.pnlcolors.Controls.Add(Me.chkPrintColours)
        Me.pnlcolors.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlcolors.Location = New System.Drawing.Point(0, 75)
        Me.pnlcolors.Name = "pnlcolors"
        Me.pnlcolors.Size = New System.Drawing.Size(235, 28)
        Me.pnlcolors.TabIndex = 40
        '
        'pnlmanagement
        '
        Me.pnlmanagement.Controls.Add(Me.radManagement)
        Me.pnlmanagement.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlmanagement.Location = New System.Drawing.Point(0, 46)
        Me.pnlmanagement.Name = "pnlmanagement"
        Me.pnlmanagement.Size = New System.Drawing.Size(235, 29)
        Me.pnlmanagement.TabIndex = 39
        '
        'radManagement
        '
        Me.radManagement.AutoSize = True
        Me.radManagement.Location = New System.Drawing.Point(16, 3)
        Me.radManagement.Name = "radManagement"
        Me.radManagement.Size = New System.Drawing.Size(87, 17)
        Me.radManagement.TabIndex = 3
        Me.radManagement.Text = CStr(GetResourceString(782982))
        Me.radManagement.UseVisualStyleBackColor = True
        Me.radManagement.Visible = False
        '
        'pnlcompact
        '
        Me.pnlcompact.Controls.Add(Me.radCompact)
        Me.pnlcompact.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlcompact.Location = New System.Drawing.Point(0, 23)
        Me.pnlcompact.Name = "pnlcompact"
        Me.pnlcompact.Size = New System.Drawing.Size(235, 23)
        Me.pnlcompact.TabIndex = 38
        '
        'radCompact
        '
        Me.radCompact.AutoSize = True
        Me.radCompact.Location = New System.Drawing.Point(16, 3)
        Me.radCompact.Name = "radCompact"
        Me.radCompact.Size = New System.Drawing.Size(67, 17)
        Me.radCompact.TabIndex = 1
        Me.radCompact.Text = StringTable.StringTable.GetMessageText(783054)
        Me.radCompact.UseVisualStyleBackColor = True
        Me.radCompact.Visible = False
        '
        'pnlstandard
        '
        Me.pnlstandard.Controls.Add(Me.radStandard)
        Me.pnlstandard.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlstandard.Location = New System.Drawing.Point(0, 0)
        Me.pnlstandard.Name = "pnlstandard"
        Me.pnlstandard.Size = New System.Drawing.Size(235, 23)
        Me.pnlstandard.TabIndex = 37
        '
        'radStandard
        '
        Me.radStandard.AutoSize = True
        Me.radStandard.Checked = True
        Me.radStandard.Location = New System.Drawing.Point(16, 3)
        Me.radStandard.Name = "radStandard"
        Me.radStandard.Size = New System.Drawing.Size(68, 17)
        Me.radStandard.TabIndex = 0
        Me.radStandard.TabStop = True
        Me.radStandard.Text = "Standard"
        Me.radStandard.UseVisualStyleBackColor = True
        '
        'butScrnPrint
        '
        Me.butScrnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butScrnPrint.Image = GetPrintMonitor()
        Me.butScrnPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butScrnPrint.Location = New System.Drawing.Point(236, 96)
        Me.butScrnPrint.Name = "butScrnPrint"
        Me.butScrnPrint.Size = New System.Drawing.Size(140, 26)
        Me.butScrnPrint.TabIndex = 30
        Me.butScrnPrint.Text = StringTable.StringTable.GetMessageText(783126)
        Me.butScrnPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.butScrnPrint.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Image = GetPrinter()
        Me.btnPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPrint.Location = New System.Drawing.Point(236, 6)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(140, 26)
        Me.btnPrint.TabIndex = 24
        Me.btnPrint.Text = "Print"
        Me.btnPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.Image = AppResources.ImageResources.Preview_icon
        Me.btnPreview.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPreview.Location = New System.Drawing.Point(236, 36)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(140, 26)
        Me.btnPreview.TabIndex = 25
        Me.btnPreview.Text = CStr(GetResourceString(783238))
        Me.btnPreview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Image = AppResources.ImageResources.Excel_icon
        Me.btnExport.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExport.Location = New System.Drawing.Point(236, 66)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(140, 26)
        Me.btnExport.TabIndex = 26
        Me.btnExport.Text = CStr(GetResourceString(783290))
        Me.btnExport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnPrintByEmployee
        '
        Me.btnPrintByEmployee.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintByEmployee.Image = AppResources.ImageResources.Printer
        Me.btnPrintByEmployee.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPrintByEmployee.Location = New System.Drawing.Point(236, 127)
        Me.btnPrintByEmployee.Name = "btnPrintByEmployee"
        Me.btnPrintByEmployee.Size = New System.Drawing.Size(140, 26)
        Me.btnPrintByEmployee.TabIndex = 38
        Me.btnPrintByEmployee.Text = CStr(GetResourceString(783392))
        Me.btnPrintByEmployee.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnPrintByEmployee.UseVisualStyleBackColor = True
        '
        'RosterPrintForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(622, 290)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnPrintByEmployee)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPageSetup)
        Me.Controls.Add(Me.pnlFilters)
        Me.Controls.Add(Me.butScrnPrint)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnPreview)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.pnldepts)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RosterPrintForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print"
        Me.pnldepts.ResumeLayout(False)
        Me.pnldepts.PerformLayout()
        Me.pnlFilters.ResumeLayout(False)
        Me.pnlPays.ResumeLayout(False)
        Me.pnlPays.PerformLayout()
        Me.pnlhidenames.ResumeLayout(False)
        Me.pnlsepdepts.ResumeLayout(False)
        Me.pnlcolors.ResumeLayout(False)
        Me.pnlmanagement.ResumeLayout(False)
        Me.pnlmanagement.PerformLayout()
        Me.pnlcompact.ResumeLayout(False)
        Me.pnlcompact.PerformLayout()
        Me.pnlstandard.ResumeLayout(False)
        Me.pnlstandard.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
