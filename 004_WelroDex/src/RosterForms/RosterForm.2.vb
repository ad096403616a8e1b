Namespace RosterForms
Partial Friend Class RosterForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RosterForm))
        Me.pnlDepartment = New System.Windows.Forms.Panel
        Me.btnOther = New System.Windows.Forms.Button
        Me.cboSort = New System.Windows.Forms.ComboBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.btnFinaliseRoster = New System.Windows.Forms.Button
        Me.UctComboboxChecklist1 = New WelroDex.uctComboboxChecklist
        Me.btnCoverage = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnRedo = New System.Windows.Forms.Button
        Me.btnUndo = New System.Windows.Forms.Button
        Me.chkRosterByEmployee = New System.Windows.Forms.CheckBox
        Me.lblDept = New System.Windows.Forms.Label
        Me.pnlMenu = New System.Windows.Forms.Panel
        Me.btnAlerts = New System.Windows.Forms.Button
        Me.btnHours = New System.Windows.Forms.Button
        Me.btnCheckAccruals = New System.Windows.Forms.Button
        Me.radPays = New System.Windows.Forms.RadioButton
        Me.pnlRosterDate = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblDate = New System.Windows.Forms.Label
        Me.lblDay = New System.Windows.Forms.Label
        Me.btnDelete = New System.Windows.Forms.Button
        Me.radSales = New System.Windows.Forms.RadioButton
        Me.radRoster = New System.Windows.Forms.RadioButton
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.radBudget = New System.Windows.Forms.RadioButton
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.tmrClose = New System.Windows.Forms.Timer(Me._components)
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me._components)
        Me.tmrStatus = New System.Windows.Forms.Timer(Me._components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me._components)
        Me.lblLastModified = New System.Windows.Forms.LinkLabel
        Me.lblPublished = New System.Windows.Forms.Label
        Me.ctlRosterAPIv2_0 = New WelroDex.uctRosterAPIv2_0
        Me.ctlSales = New WelroDex.uctSales
        Me.ctlBudget = New WelroDex.uctBudget
        Me.ctlPays = New WelroDex.uctPays
        Me.pnlDepartment.SuspendLayout()
        Me.pnlMenu.SuspendLayout()
        Me.pnlRosterDate.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDepartment
        '
        Me.pnlDepartment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlDepartment.Controls.Add(Me.btnOther)
        Me.pnlDepartment.Controls.Add(Me.cboSort)
        Me.pnlDepartment.Controls.Add(Me.ComboBox1)
        Me.pnlDepartment.Controls.Add(Me.btnFinaliseRoster)
        Me.pnlDepartment.Controls.Add(Me.UctComboboxChecklist1)
        Me.pnlDepartment.Controls.Add(Me.btnCoverage)
        Me.pnlDepartment.Controls.Add(Me.btnPrint)
        Me.pnlDepartment.Controls.Add(Me.btnRedo)
        Me.pnlDepartment.Controls.Add(Me.btnUndo)
        Me.pnlDepartment.Controls.Add(Me.chkRosterByEmployee)
        Me.pnlDepartment.Controls.Add(Me.lblDept)
        Me.pnlDepartment.Location = New System.Drawing.Point(77, 3)
        Me.pnlDepartment.Name = "pnlDepartment"
        Me.pnlDepartment.Size = New System.Drawing.Size(886, 55)
        Me.pnlDepartment.TabIndex = 16
        '
        'btnOther
        '
        Me.btnOther.Location = New System.Drawing.Point(794, 0)
        Me.btnOther.Name = "btnOther"
        Me.btnOther.Size = New System.Drawing.Size(89, 25)
        Me.btnOther.TabIndex = 273
        Me.btnOther.Text = StringTable.StringTable.GetMessageText(775738)
        Me.btnOther.UseVisualStyleBackColor = True
        Me.btnOther.Visible = False
        '
        'cboSort
        '
        Me.cboSort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboSort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSort.FormattingEnabled = True
        Me.cboSort.Items.AddRange(New Object() {StringTable.StringTable.GetMessageText(619076), LoadResourceString(25432), LoadResourceString(245464), LoadResourceString(257944), LoadResourceString(619120), LoadResourceString(619144), LoadResourceString(775768), StringTable.StringTable.GetMessageText(304398), StringTable.StringTable.GetMessageText(775814)})
        Me.cboSort.Location = New System.Drawing.Point(6, 29)
        Me.cboSort.Name = "cboSort"
        Me.cboSort.Size = New System.Drawing.Size(90, 21)
        Me.cboSort.TabIndex = 266
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(6, 4)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(90, 21)
        Me.ComboBox1.TabIndex = 272
        Me.ComboBox1.Visible = False
        '
        'btnFinaliseRoster
        '
        Me.btnFinaliseRoster.Location = New System.Drawing.Point(633, 0)
        Me.btnFinaliseRoster.Name = "btnFinaliseRoster"
        Me.btnFinaliseRoster.Size = New System.Drawing.Size(72, 25)
        Me.btnFinaliseRoster.TabIndex = 271
        Me.btnFinaliseRoster.Text = CStr(LoadResourceString(775900))
        Me.btnFinaliseRoster.UseVisualStyleBackColor = True
        Me.btnFinaliseRoster.Visible = False
        '
        'UctComboboxChecklist1
        '
        Me.UctComboboxChecklist1.CausesValidation = False
        Me.UctComboboxChecklist1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.UctComboboxChecklist1.DropDownHeight = 50
        Me.UctComboboxChecklist1.DropDownWidth = 250
        Me.UctComboboxChecklist1.FormattingEnabled = True
        Me.UctComboboxChecklist1.IncludeSelectAll = True
        Me.UctComboboxChecklist1.IntegralHeight = False
        Me.UctComboboxChecklist1.ItemHeight = 15
        Me.UctComboboxChecklist1.Location = New System.Drawing.Point(187, 4)
        Me.UctComboboxChecklist1.Name = "UctComboboxChecklist1"
        Me.UctComboboxChecklist1.Size = New System.Drawing.Size(135, 21)
        Me.UctComboboxChecklist1.TabIndex = 270
        Me.UctComboboxChecklist1.Text = CStr(LoadResourceString(16830))
        '
        'btnCoverage
        '
        Me.btnCoverage.Location = New System.Drawing.Point(706, 0)
        Me.btnCoverage.Name = "btnCoverage"
        Me.btnCoverage.Size = New System.Drawing.Size(68, 25)
        Me.btnCoverage.TabIndex = 265
        Me.btnCoverage.Text = "Cov."
        Me.btnCoverage.UseVisualStyleBackColor = True
        Me.btnCoverage.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPrint.Location = New System.Drawing.Point(326, 1)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(69, 26)
        Me.btnPrint.TabIndex = 264
        Me.btnPrint.Text = StringTable.StringTable.GetMessageText(224942)
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnPrint, CStr(LoadResourceString(775978)))
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnRedo
        '
        Me.btnRedo.Enabled = False
        Me.btnRedo.Image = CType(resources.GetObject("btnRedo.Image"), System.Drawing.Image)
        Me.btnRedo.Location = New System.Drawing.Point(448, 1)
        Me.btnRedo.Name = "btnRedo"
        Me.btnRedo.Size = New System.Drawing.Size(37, 26)
        Me.btnRedo.TabIndex = 269
        Me.btnRedo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.btnRedo, CStr(LoadResourceString(776062)))
        Me.btnRedo.UseVisualStyleBackColor = True
        '
        'btnUndo
        '
        Me.btnUndo.Image = CType(resources.GetObject("btnUndo.Image"), System.Drawing.Image)
        Me.btnUndo.Location = New System.Drawing.Point(404, 1)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(38, 26)
        Me.btnUndo.TabIndex = 268
        Me.btnUndo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnUndo, CStr(LoadResourceString(776142)))
        Me.btnUndo.UseVisualStyleBackColor = True
        '
        'chkRosterByEmployee
        '
        Me.chkRosterByEmployee.AutoSize = True
        Me.chkRosterByEmployee.Location = New System.Drawing.Point(491, 6)
        Me.chkRosterByEmployee.Name = "chkRosterByEmployee"
        Me.chkRosterByEmployee.Size = New System.Drawing.Size(119, 17)
        Me.chkRosterByEmployee.TabIndex = 267
        Me.chkRosterByEmployee.Text = CStr(LoadResourceString(776214))
        Me.chkRosterByEmployee.UseVisualStyleBackColor = True
        '
        'lblDept
        '
        Me.lblDept.AutoSize = True
        Me.lblDept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDept.Location = New System.Drawing.Point(106, 7)
        Me.lblDept.Name = "lblDept"
        Me.lblDept.Size = New System.Drawing.Size(76, 13)
        Me.lblDept.TabIndex = 262
        Me.lblDept.Text = "Dept:"
        '
        'pnlMenu
        '
        Me.pnlMenu.Controls.Add(Me.btnAlerts)
        Me.pnlMenu.Controls.Add(Me.btnHours)
        Me.pnlMenu.Controls.Add(Me.btnCheckAccruals)
        Me.pnlMenu.Controls.Add(Me.radPays)
        Me.pnlMenu.Controls.Add(Me.pnlRosterDate)
        Me.pnlMenu.Controls.Add(Me.btnDelete)
        Me.pnlMenu.Controls.Add(Me.radSales)
        Me.pnlMenu.Controls.Add(Me.radRoster)
        Me.pnlMenu.Controls.Add(Me.btnClose)
        Me.pnlMenu.Controls.Add(Me.btnSave)
        Me.pnlMenu.Controls.Add(Me.radBudget)
        Me.pnlMenu.Location = New System.Drawing.Point(0, 3)
        Me.pnlMenu.Name = "pnlMenu"
        Me.pnlMenu.Size = New System.Drawing.Size(77, 595)
        Me.pnlMenu.TabIndex = 17
        Me.pnlMenu.Visible = False
        '
        'btnAlerts
        '
        Me.btnAlerts.Location = New System.Drawing.Point(0, 288)
        Me.btnAlerts.Name = "btnAlerts"
        Me.btnAlerts.Size = New System.Drawing.Size(77, 49)
        Me.btnAlerts.TabIndex = 267
        Me.btnAlerts.Text = CStr(LoadResourceString(676434))
        Me.btnAlerts.UseVisualStyleBackColor = True
        '
        'btnHours
        '
        Me.btnHours.Location = New System.Drawing.Point(0, 192)
        Me.btnHours.Name = "btnHours"
        Me.btnHours.Size = New System.Drawing.Size(77, 49)
        Me.btnHours.TabIndex = 266
        Me.btnHours.Text = "Hours"
        Me.btnHours.UseVisualStyleBackColor = True
        '
        'btnCheckAccruals
        '
        Me.btnCheckAccruals.Location = New System.Drawing.Point(0, 240)
        Me.btnCheckAccruals.Name = "btnCheckAccruals"
        Me.btnCheckAccruals.Size = New System.Drawing.Size(77, 49)
        Me.btnCheckAccruals.TabIndex = 21
        Me.btnCheckAccruals.Text = "Accruals"
        Me.btnCheckAccruals.UseVisualStyleBackColor = True
        '
        'radPays
        '
        Me.radPays.Appearance = System.Windows.Forms.Appearance.Button
        Me.radPays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radPays.Location = New System.Drawing.Point(0, 96)
        Me.radPays.Name = "radPays"
        Me.radPays.Size = New System.Drawing.Size(77, 49)
        Me.radPays.TabIndex = 20
        Me.radPays.TabStop = True
        Me.radPays.Text = CStr(LoadResourceString(776416))
        Me.radPays.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radPays.UseVisualStyleBackColor = True
        '
        'pnlRosterDate
        '
        Me.pnlRosterDate.BackColor = System.Drawing.Color.Black
        Me.pnlRosterDate.Controls.Add(Me.Label1)
        Me.pnlRosterDate.Controls.Add(Me.lblDate)
        Me.pnlRosterDate.Controls.Add(Me.lblDay)
        Me.pnlRosterDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlRosterDate.ForeColor = System.Drawing.Color.Yellow
        Me.pnlRosterDate.Location = New System.Drawing.Point(0, 338)
        Me.pnlRosterDate.Name = "pnlRosterDate"
        Me.pnlRosterDate.Size = New System.Drawing.Size(77, 79)
        Me.pnlRosterDate.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(3, -2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 29)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = StringTable.StringTable.GetMessageText(776458)
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.lblDate.Location = New System.Drawing.Point(3, 49)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(49, 29)
        Me.lblDate.TabIndex = 18
        Me.lblDate.Text = "Date"
        '
        'lblDay
        '
        Me.lblDay.AutoSize = True
        Me.lblDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.lblDay.Location = New System.Drawing.Point(3, 24)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(73, 29)
        Me.lblDay.TabIndex = 17
        Me.lblDay.Text = CStr(LoadResourceString(776496))
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(0, 418)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(77, 36)
        Me.btnDelete.TabIndex = 15
        Me.btnDelete.Text = StringTable.StringTable.GetMessageText(776508)
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'radSales
        '
        Me.radSales.Appearance = System.Windows.Forms.Appearance.Button
        Me.radSales.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radSales.Location = New System.Drawing.Point(0, 144)
        Me.radSales.Name = "radSales"
        Me.radSales.Size = New System.Drawing.Size(77, 49)
        Me.radSales.TabIndex = 14
        Me.radSales.TabStop = True
        Me.radSales.Text = StringTable.StringTable.GetMessageText(191182)
        Me.radSales.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radSales.UseVisualStyleBackColor = True
        '
        'radRoster
        '
        Me.radRoster.Appearance = System.Windows.Forms.Appearance.Button
        Me.radRoster.BackColor = System.Drawing.SystemColors.Control
        Me.radRoster.Checked = True
        Me.radRoster.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radRoster.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radRoster.Location = New System.Drawing.Point(0, 0)
        Me.radRoster.Name = "radRoster"
        Me.radRoster.Size = New System.Drawing.Size(77, 49)
        Me.radRoster.TabIndex = 6
        Me.radRoster.TabStop = True
        Me.radRoster.Text = StringTable.StringTable.GetMessageText(619104)
        Me.radRoster.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radRoster.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(0, 557)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(77, 36)
        Me.btnClose.TabIndex = 13
        Me.btnClose.Text = StringTable.StringTable.GetMessageText(36414)
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(0, 522)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(77, 36)
        Me.btnSave.TabIndex = 12
        Me.btnSave.Text = StringTable.StringTable.GetMessageText(210676)
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'radBudget
        '
        Me.radBudget.Appearance = System.Windows.Forms.Appearance.Button
        Me.radBudget.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radBudget.Location = New System.Drawing.Point(0, 48)
        Me.radBudget.Name = "radBudget"
        Me.radBudget.Size = New System.Drawing.Size(77, 49)
        Me.radBudget.TabIndex = 8
        Me.radBudget.TabStop = True
        Me.radBudget.Text = CStr(LoadResourceString(776582))
        Me.radBudget.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.radBudget.UseVisualStyleBackColor = True
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'tmrClose
        '
        Me.tmrClose.Interval = 1
        '
        'tmrStatus
        '
        Me.tmrStatus.Interval = 5000
        '
        'tmrUpdate
        '
        Me.tmrUpdate.Enabled = True
        Me.tmrUpdate.Interval = 30000
        '
        'lblLastModified
        '
        Me.lblLastModified.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblLastModified.AutoSize = True
        Me.lblLastModified.Location = New System.Drawing.Point(87, 603)
        Me.lblLastModified.Name = "lblLastModified"
        Me.lblLastModified.Size = New System.Drawing.Size(0, 13)
        Me.lblLastModified.TabIndex = 0
        '
        'lblPublished
        '
        Me.lblPublished.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblPublished.AutoSize = True
        Me.lblPublished.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPublished.Location = New System.Drawing.Point(96, 604)
        Me.lblPublished.Name = "lblPublished"
        Me.lblPublished.Size = New System.Drawing.Size(180, 13)
        Me.lblPublished.TabIndex = 23
        Me.lblPublished.Text = "Not Published"
        Me.lblPublished.Visible = False
        '
        'ctlRosterAPIv2_0
        '
        Me.ctlRosterAPIv2_0.Location = New System.Drawing.Point(268, 186)
        Me.ctlRosterAPIv2_0.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ctlRosterAPIv2_0.Name = "ctlRosterAPIv2_0"
        Me.ctlRosterAPIv2_0.Size = New System.Drawing.Size(100, 100)
        Me.ctlRosterAPIv2_0.TabIndex = 22
        Me.ctlRosterAPIv2_0.Visible = False
        Me.ctlRosterAPIv2_0.Department_ID = Nothing
        '
        'ctlSales
        '
        Me.ctlSales.Location = New System.Drawing.Point(579, 65)
        Me.ctlSales.Margin = New System.Windows.Forms.Padding(30, 3, 3, 3)
        Me.ctlSales.Name = "ctlSales"
        Me.ctlSales.Size = New System.Drawing.Size(110, 144)
        Me.ctlSales.TabIndex = 20
        '
        'ctlBudget
        '
        Me.ctlBudget.Location = New System.Drawing.Point(388, 77)
        Me.ctlBudget.Margin = New System.Windows.Forms.Padding(30, 3, 3, 3)
        Me.ctlBudget.Name = "ctlBudget"
        Me.ctlBudget.Size = New System.Drawing.Size(134, 79)
        Me.ctlBudget.TabIndex = 19
        Me.ctlBudget.Visible = False
        '
        'ctlPays
        '
        Me.ctlPays.Location = New System.Drawing.Point(257, 90)
        Me.ctlPays.Margin = New System.Windows.Forms.Padding(30, 3, 3, 3)
        Me.ctlPays.Name = "ctlPays"
        Me.ctlPays.Size = New System.Drawing.Size(142, 66)
        Me.ctlPays.TabIndex = 18
        Me.ctlPays.Visible = False
        Me.ctlPays.Guest = Nothing
        '
        'RosterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(966, 616)
        Me.Controls.Add(Me.lblPublished)
        Me.Controls.Add(Me.lblLastModified)
        Me.Controls.Add(Me.ctlRosterAPIv2_0)
        Me.Controls.Add(Me.ctlSales)
        Me.Controls.Add(Me.ctlBudget)
        Me.Controls.Add(Me.ctlPays)
        Me.Controls.Add(Me.pnlMenu)
        Me.Controls.Add(Me.pnlDepartment)
        Me.ControlBox = False
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(798, 594)
        Me.Name = "RosterForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = StringTable.StringTable.GetMessageText(776818)
        Me.pnlDepartment.ResumeLayout(False)
        Me.pnlDepartment.PerformLayout()
        Me.pnlMenu.ResumeLayout(False)
        Me.pnlRosterDate.ResumeLayout(False)
        Me.pnlRosterDate.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
