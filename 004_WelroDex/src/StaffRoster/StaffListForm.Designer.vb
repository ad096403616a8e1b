Namespace StaffRoster
Partial Friend Class StaffListForm
    Inherits System.Windows.Forms.Form
    Implements WelroDex.frmStaffEdit_API.iParent, ExternalHosting.DepartmentRosterForm.IStaffSelector

#Region "Windows Form Designer generated code"

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlStaffMain = New System.Windows.Forms.Panel
        Me.btnExportForPayroll = New System.Windows.Forms.Button
        Me.cboStore = New WelroDex.uctSortedCombo
        Me.lvwStaff = New System.Windows.Forms.ListView
        Me.colCode = New System.Windows.Forms.ColumnHeader
        Me.colSurname = New System.Windows.Forms.ColumnHeader
        Me.colFirstName = New System.Windows.Forms.ColumnHeader
        Me.colDepartment = New System.Windows.Forms.ColumnHeader
        Me.colPayGroup = New System.Windows.Forms.ColumnHeader
        Me.colPayLevel = New System.Windows.Forms.ColumnHeader
        Me.colInfo = New System.Windows.Forms.ColumnHeader
        Me.colBaseRate = New System.Windows.Forms.ColumnHeader
        Me.btnCreate = New System.Windows.Forms.Button
        Me.btnOnboard = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnPrintByDept = New System.Windows.Forms.Button
        Me.chkShowTerm = New System.Windows.Forms.CheckBox
        Me.lblFilterOnboardingStaff = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnExport = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblTotalStaff = New System.Windows.Forms.Label
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnSetSelected = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.lblStore = New System.Windows.Forms.Label
        Me.pnlOnboard = New System.Windows.Forms.Panel
        Me.cbOnboard = New System.Windows.Forms.ComboBox
        Me.pnlStaff = New System.Windows.Forms.Panel
        Me.pnlStaffMain.SuspendLayout()
        Me.pnlOnboard.SuspendLayout()
        Me.pnlStaff.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStaffMain
        '
        Me.pnlStaffMain.Controls.Add(Me.pnlStaff)
        Me.pnlStaffMain.Controls.Add(Me.pnlOnboard)
        Me.pnlStaffMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStaffMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlStaffMain.Name = "pnlStaffMain"
        Me.pnlStaffMain.Size = New System.Drawing.Size(725, 491)
        Me.pnlStaffMain.TabIndex = 34
        '
        'btnExportForPayroll
        '
        Me.btnExportForPayroll.Location = New System.Drawing.Point(490, 421)
        Me.btnExportForPayroll.Name = "btnExportForPayroll"
        Me.btnExportForPayroll.Size = New System.Drawing.Size(116, 23)
        Me.btnExportForPayroll.TabIndex = 24
        Me.btnExportForPayroll.Text = "Export payroll data"
        Me.btnExportForPayroll.UseVisualStyleBackColor = True
        '
        'cboStore
        '
        Me.cboStore.Location = New System.Drawing.Point(290, 397)
        Me.cboStore.MaximumSize = New System.Drawing.Size(583, 21)
        Me.cboStore.MinimumSize = New System.Drawing.Size(23, 18)
        Me.cboStore.Name = "cboStore"
        Me.cboStore.Size = New System.Drawing.Size(208, 21)
        Me.cboStore.SortReverse = False
        Me.cboStore.SortType = WelroDex.uctSortedCombo.SortTypes.STRING_SORT
        Me.cboStore.TabIndex = 22
        Me.cboStore.Visible = False
        '
        'lvwStaff
        '
        Me.lvwStaff.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCode, Me.colSurname, Me.colFirstName, Me.colDepartment, Me.colPayGroup, Me.colPayLevel, Me.colInfo, Me.colBaseRate})
        Me.lvwStaff.FullRowSelect = True
        Me.lvwStaff.HideSelection = False
        Me.lvwStaff.Location = New System.Drawing.Point(12, 6)
        Me.lvwStaff.Name = "lvwStaff"
        Me.lvwStaff.Size = New System.Drawing.Size(701, 379)
        Me.lvwStaff.TabIndex = 0
        Me.lvwStaff.UseCompatibleStateImageBehavior = False
        Me.lvwStaff.View = System.Windows.Forms.View.Details
        '
        'colCode
        '
        Me.colCode.Text = "Code"
        Me.colCode.Width = 80
        '
        'colSurname
        '
        Me.colSurname.Text = "Surname"
        Me.colSurname.Width = 100
        '
        'colFirstName
        '
        Me.colFirstName.Text = "First name"
        Me.colFirstName.Width = 100
        '
        'colDepartment
        '
        Me.colDepartment.Text = "Department"
        Me.colDepartment.Width = 98
        '
        'colPayGroup
        '
        Me.colPayGroup.Text = "Pay Group"
        Me.colPayGroup.Width = 90
        '
        'colPayLevel
        '
        Me.colPayLevel.Text = "Level"
        Me.colPayLevel.Width = 69
        '
        'colInfo
        '
        Me.colInfo.Text = "Info"
        Me.colInfo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colInfo.Width = 45
        '
        'colBaseRate
        '
        Me.colBaseRate.Text = "Rate"
        Me.colBaseRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colBaseRate.Width = 63
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(16, 421)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(59, 23)
        Me.btnCreate.TabIndex = 1
        Me.btnCreate.Text = "Create"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'btnOnboard
        '
        Me.btnOnboard.BackColor = System.Drawing.Color.Yellow
        Me.btnOnboard.Location = New System.Drawing.Point(298, 7)
        Me.btnOnboard.Name = "btnOnboard"
        Me.btnOnboard.Size = New System.Drawing.Size(76, 23)
        Me.btnOnboard.TabIndex = 26
        Me.btnOnboard.Text = "Onboard staff"
        Me.btnOnboard.UseVisualStyleBackColor = False
        Me.btnOnboard.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(226, 421)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(59, 23)
        Me.btnPrint.TabIndex = 5
        Me.btnPrint.Text = "Print selected staff roster"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnPrintByDept
        '
        Me.btnPrintByDept.Location = New System.Drawing.Point(291, 421)
        Me.btnPrintByDept.Name = "btnPrintByDept"
        Me.btnPrintByDept.Size = New System.Drawing.Size(128, 23)
        Me.btnPrintByDept.TabIndex = 6
        Me.btnPrintByDept.Text = "Print by department"
        Me.btnPrintByDept.UseVisualStyleBackColor = True
        '
        'chkShowTerm
        '
        Me.chkShowTerm.AutoSize = True
        Me.chkShowTerm.Location = New System.Drawing.Point(16, 400)
        Me.chkShowTerm.Name = "chkShowTerm"
        Me.chkShowTerm.Size = New System.Drawing.Size(105, 17)
        Me.chkShowTerm.TabIndex = 10
        Me.chkShowTerm.Text = "Show terminated"
        Me.chkShowTerm.UseVisualStyleBackColor = True
        '
        'lblFilterOnboardingStaff
        '
        Me.lblFilterOnboardingStaff.AutoSize = True
        Me.lblFilterOnboardingStaff.Location = New System.Drawing.Point(13, 11)
        Me.lblFilterOnboardingStaff.Name = "lblFilterOnboardingStaff"
        Me.lblFilterOnboardingStaff.Size = New System.Drawing.Size(108, 13)
        Me.lblFilterOnboardingStaff.TabIndex = 27
        Me.lblFilterOnboardingStaff.Text = "Filter onboarding staff"
        Me.lblFilterOnboardingStaff.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(583, 400)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Total displayed"
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(425, 421)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(59, 23)
        Me.btnExport.TabIndex = 23
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(612, 421)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(101, 23)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblTotalStaff
        '
        Me.lblTotalStaff.AutoSize = True
        Me.lblTotalStaff.Location = New System.Drawing.Point(646, 400)
        Me.lblTotalStaff.Name = "lblTotalStaff"
        Me.lblTotalStaff.Size = New System.Drawing.Size(0, 13)
        Me.lblTotalStaff.TabIndex = 8
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(145, 394)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(57, 23)
        Me.btnDelete.TabIndex = 25
        Me.btnDelete.Text = "bin"
        Me.btnDelete.UseVisualStyleBackColor = True
        Me.btnDelete.Visible = False
        '
        'btnSetSelected
        '
        Me.btnSetSelected.Location = New System.Drawing.Point(145, 421)
        Me.btnSetSelected.Name = "btnSetSelected"
        Me.btnSetSelected.Size = New System.Drawing.Size(75, 23)
        Me.btnSetSelected.TabIndex = 4
        Me.btnSetSelected.Text = "==>"
        Me.btnSetSelected.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Enabled = False
        Me.btnEdit.Location = New System.Drawing.Point(81, 421)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(59, 23)
        Me.btnEdit.TabIndex = 2
        Me.btnEdit.Text = "Edit..."
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'lblStore
        '
        Me.lblStore.AutoSize = True
        Me.lblStore.Location = New System.Drawing.Point(205, 401)
        Me.lblStore.Name = "lblStore"
        Me.lblStore.Size = New System.Drawing.Size(63, 13)
        Me.lblStore.TabIndex = 11
        Me.lblStore.Text = "Pay Store:"
        Me.lblStore.Visible = False
        '
        'pnlOnboard
        '
        Me.pnlOnboard.Controls.Add(Me.lblFilterOnboardingStaff)
        Me.pnlOnboard.Controls.Add(Me.btnOnboard)
        Me.pnlOnboard.Controls.Add(Me.cbOnboard)
        Me.pnlOnboard.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOnboard.Location = New System.Drawing.Point(0, 0)
        Me.pnlOnboard.Name = "pnlOnboard"
        Me.pnlOnboard.Size = New System.Drawing.Size(725, 36)
        Me.pnlOnboard.TabIndex = 32
        Me.pnlOnboard.Visible = False
        '
        'cbOnboard
        '
        Me.cbOnboard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOnboard.FormattingEnabled = True
        Me.cbOnboard.Items.AddRange(New Object() {"Option 1", "Option 2", "Option 3"})
        Me.cbOnboard.Location = New System.Drawing.Point(136, 8)
        Me.cbOnboard.Name = "cbOnboard"
        Me.cbOnboard.Size = New System.Drawing.Size(150, 21)
        Me.cbOnboard.TabIndex = 28
        Me.cbOnboard.Visible = False
        '
        'pnlStaff
        '
        Me.pnlStaff.Controls.Add(Me.btnDelete)
        Me.pnlStaff.Controls.Add(Me.btnExportForPayroll)
        Me.pnlStaff.Controls.Add(Me.lvwStaff)
        Me.pnlStaff.Controls.Add(Me.btnCreate)
        Me.pnlStaff.Controls.Add(Me.btnExport)
        Me.pnlStaff.Controls.Add(Me.btnEdit)
        Me.pnlStaff.Controls.Add(Me.cboStore)
        Me.pnlStaff.Controls.Add(Me.btnClose)
        Me.pnlStaff.Controls.Add(Me.lblStore)
        Me.pnlStaff.Controls.Add(Me.btnSetSelected)
        Me.pnlStaff.Controls.Add(Me.chkShowTerm)
        Me.pnlStaff.Controls.Add(Me.Label1)
        Me.pnlStaff.Controls.Add(Me.btnPrintByDept)
        Me.pnlStaff.Controls.Add(Me.lblTotalStaff)
        Me.pnlStaff.Controls.Add(Me.btnPrint)
        Me.pnlStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStaff.Location = New System.Drawing.Point(0, 36)
        Me.pnlStaff.Name = "pnlStaff"
        Me.pnlStaff.Size = New System.Drawing.Size(725, 455)
        Me.pnlStaff.TabIndex = 33
        '
        'frmStaffMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(725, 491)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlStaffMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStaffMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Staff Maintenance"
        Me.pnlOnboard.ResumeLayout(False)
        Me.pnlOnboard.PerformLayout()
        Me.pnlStaff.ResumeLayout(False)
        Me.pnlStaff.PerformLayout()
        Me.pnlStaffMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
