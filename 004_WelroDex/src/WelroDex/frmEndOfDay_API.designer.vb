Namespace WelroDex
Partial Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEndOfDay_API))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnlNoDoubleClick = New System.Windows.Forms.Panel()
        Me.pbnotepad = New System.Windows.Forms.PictureBox()
        Me.lblAccruals = New System.Windows.Forms.Label()
        Me.pnlStaffAccruals = New System.Windows.Forms.Panel()
        Me.grpStaffAccruals = New System.Windows.Forms.GroupBox()
        Me.pnlTimes = New System.Windows.Forms.Panel()
        Me.vscMain = New System.Windows.Forms.VScrollBar()
        Me.tipMain = New System.Windows.Forms.ToolTip(Me._components)
        Me.tmrHidePanel = New System.Windows.Forms.Timer(Me._components)
        Me.grdSales = New System.Windows.Forms.DataGridView()
        Me.radOnlyShowExceptions = New System.Windows.Forms.RadioButton()
        Me.radHideNoPay = New System.Windows.Forms.RadioButton()
        Me.radShowAllStaff = New System.Windows.Forms.RadioButton()
        Me.grpShow = New System.Windows.Forms.GroupBox()
        Me.chkOnlyShowWorkedHours = New System.Windows.Forms.CheckBox()
        Me.cboSort = New System.Windows.Forms.ComboBox()
        Me.btnReloadSales = New System.Windows.Forms.Button()
        Me.pnlHeadings = New System.Windows.Forms.Panel()
        Me.btnNextDay = New System.Windows.Forms.Button()
        Me.btnPreviousDay = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.grpNotes = New System.Windows.Forms.GroupBox()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.pnlNavigate = New System.Windows.Forms.Panel()
        Me.btnLockDay = New System.Windows.Forms.Button()
        Me.btnSaveAsIncomplete = New System.Windows.Forms.Button()
        Me.chkHideRoleDept = New System.Windows.Forms.CheckBox()
        Me.chkFlipTimes = New System.Windows.Forms.CheckBox()
        Me.chkCostPerShift = New System.Windows.Forms.CheckBox()
        Me.lblDailyCost = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblDailyHours = New System.Windows.Forms.Label()
        Me.btnPrintPeriod = New System.Windows.Forms.Button()
        Me.btnPrintDay = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.pnlhidelabels = New System.Windows.Forms.Panel()
        Me.cmbShowDept = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblInstruct = New System.Windows.Forms.Label()
        Me.pnlNoDoubleClick.SuspendLayout()
        CType(Me.pbnotepad, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStaffAccruals.SuspendLayout()
        Me.grpStaffAccruals.SuspendLayout()
        Me.pnlTimes.SuspendLayout()
        CType(Me.grdSales, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpShow.SuspendLayout()
        Me.pnlHeadings.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpNotes.SuspendLayout()
        Me.pnlNavigate.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlhidelabels.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlNoDoubleClick
        '
        Me.pnlNoDoubleClick.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlNoDoubleClick.Controls.Add(Me.pbnotepad)
        Me.pnlNoDoubleClick.Location = New System.Drawing.Point(0, 51)
        Me.pnlNoDoubleClick.Name = "pnlNoDoubleClick"
        Me.pnlNoDoubleClick.Size = New System.Drawing.Size(887, 488)
        Me.pnlNoDoubleClick.TabIndex = 65
        '
        'pbnotepad
        '
        Me.pbnotepad.Image = CType(resources.GetObject(StringTable.StringTable.GetMessageText(618482)), System.Drawing.Image)
        Me.pbnotepad.Location = New System.Drawing.Point(35, 31)
        Me.pbnotepad.Name = "pbnotepad"
        Me.pbnotepad.Size = New System.Drawing.Size(83, 100)
        Me.pbnotepad.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbnotepad.TabIndex = 0
        Me.pbnotepad.TabStop = False
        Me.pbnotepad.Visible = False
        '
        'lblAccruals
        '
        Me.lblAccruals.AutoSize = True
        Me.lblAccruals.Location = New System.Drawing.Point(6, 5)
        Me.lblAccruals.Name = "lblAccruals"
        Me.lblAccruals.Size = New System.Drawing.Size(0, 13)
        Me.lblAccruals.TabIndex = 282
        '
        'pnlStaffAccruals
        '
        Me.pnlStaffAccruals.AutoScroll = True
        Me.pnlStaffAccruals.Controls.Add(Me.lblAccruals)
        Me.pnlStaffAccruals.Location = New System.Drawing.Point(3, 10)
        Me.pnlStaffAccruals.Name = "pnlStaffAccruals"
        Me.pnlStaffAccruals.Size = New System.Drawing.Size(183, 95)
        Me.pnlStaffAccruals.TabIndex = 283
        '
        'grpStaffAccruals
        '
        Me.grpStaffAccruals.Controls.Add(Me.pnlStaffAccruals)
        Me.grpStaffAccruals.Location = New System.Drawing.Point(317, 6)
        Me.grpStaffAccruals.Name = "grpStaffAccruals"
        Me.grpStaffAccruals.Size = New System.Drawing.Size(189, 111)
        Me.grpStaffAccruals.TabIndex = 57
        Me.grpStaffAccruals.TabStop = False
        '
        'pnlTimes
        '
        Me.pnlTimes.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTimes.Controls.Add(Me.vscMain)
        Me.pnlTimes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTimes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlTimes.Location = New System.Drawing.Point(0, 108)
        Me.pnlTimes.Name = "pnlTimes"
        Me.pnlTimes.Size = New System.Drawing.Size(886, 263)
        Me.pnlTimes.TabIndex = 66
        '
        'vscMain
        '
        Me.vscMain.Dock = System.Windows.Forms.DockStyle.Right
        Me.vscMain.LargeChange = 2
        Me.vscMain.Location = New System.Drawing.Point(869, 0)
        Me.vscMain.Maximum = 1
        Me.vscMain.Name = "vscMain"
        Me.vscMain.Size = New System.Drawing.Size(17, 263)
        Me.vscMain.TabIndex = 53
        Me.vscMain.Visible = False
        '
        'tmrHidePanel
        '
        Me.tmrHidePanel.Interval = 200
        '
        'grdSales
        '
        Me.grdSales.AllowUserToAddRows = False
        Me.grdSales.AllowUserToDeleteRows = False
        Me.grdSales.AllowUserToResizeColumns = False
        Me.grdSales.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdSales.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdSales.ColumnHeadersHeight = 20
        Me.grdSales.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font(CStr(GetObjectByIndex(213860)), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Format = CStr(GetObjectByIndex(235930))
        DataGridViewCellStyle2.NullValue = Nothing
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdSales.DefaultCellStyle = DataGridViewCellStyle2
        Me.grdSales.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grdSales.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdSales.Location = New System.Drawing.Point(0, 371)
        Me.grdSales.MultiSelect = False
        Me.grdSales.Name = "grdSales"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font(CStr(GetObjectByIndex(213860)), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdSales.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.grdSales.RowHeadersWidth = 100
        Me.grdSales.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grdSales.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdSales.ShowEditingIcon = False
        Me.grdSales.Size = New System.Drawing.Size(886, 45)
        Me.grdSales.TabIndex = 64
        Me.grdSales.Visible = False
        '
        'radOnlyShowExceptions
        '
        Me.radOnlyShowExceptions.AutoSize = True
        Me.radOnlyShowExceptions.Location = New System.Drawing.Point(15, 34)
        Me.radOnlyShowExceptions.Name = "radOnlyShowExceptions"
        Me.radOnlyShowExceptions.Size = New System.Drawing.Size(128, 17)
        Me.radOnlyShowExceptions.TabIndex = 56
        Me.radOnlyShowExceptions.Text = CStr(GetObjectByIndex(618742))
        Me.radOnlyShowExceptions.UseVisualStyleBackColor = True
        '
        'radHideNoPay
        '
        Me.radHideNoPay.AutoSize = True
        Me.radHideNoPay.Location = New System.Drawing.Point(15, 51)
        Me.radHideNoPay.Name = "radHideNoPay"
        Me.radHideNoPay.Size = New System.Drawing.Size(162, 17)
        Me.radHideNoPay.TabIndex = 54
        Me.radHideNoPay.Text = CStr(GetObjectByIndex(618814))
        Me.radHideNoPay.UseVisualStyleBackColor = True
        '
        'radShowAllStaff
        '
        Me.radShowAllStaff.AutoSize = True
        Me.radShowAllStaff.Location = New System.Drawing.Point(15, 70)
        Me.radShowAllStaff.Name = "radShowAllStaff"
        Me.radShowAllStaff.Size = New System.Drawing.Size(88, 17)
        Me.radShowAllStaff.TabIndex = 55
        Me.radShowAllStaff.Text = CStr(GetObjectByIndex(618910))
        Me.radShowAllStaff.UseVisualStyleBackColor = True
        '
        'grpShow
        '
        Me.grpShow.Controls.Add(Me.chkOnlyShowWorkedHours)
        Me.grpShow.Controls.Add(Me.cboSort)
        Me.grpShow.Controls.Add(Me.radOnlyShowExceptions)
        Me.grpShow.Controls.Add(Me.radHideNoPay)
        Me.grpShow.Controls.Add(Me.radShowAllStaff)
        Me.grpShow.Location = New System.Drawing.Point(509, 6)
        Me.grpShow.Name = "grpShow"
        Me.grpShow.Size = New System.Drawing.Size(221, 111)
        Me.grpShow.TabIndex = 56
        Me.grpShow.TabStop = False
        Me.grpShow.Text = "GroupBox1"
        '
        'chkOnlyShowWorkedHours
        '
        Me.chkOnlyShowWorkedHours.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnlyShowWorkedHours.AutoSize = True
        Me.chkOnlyShowWorkedHours.Location = New System.Drawing.Point(15, 89)
        Me.chkOnlyShowWorkedHours.Name = "chkOnlyShowWorkedHours"
        Me.chkOnlyShowWorkedHours.Size = New System.Drawing.Size(181, 17)
        Me.chkOnlyShowWorkedHours.TabIndex = 286
        Me.chkOnlyShowWorkedHours.Text = "Only Show Worked Hours"
        Me.chkOnlyShowWorkedHours.UseVisualStyleBackColor = True
        '
        'cboSort
        '
        Me.cboSort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSort.FormattingEnabled = True
        Me.cboSort.Items.AddRange(New Object() {GetObjectByIndex(619076), StringTable.StringTable.GetMessageText(619104), StringTable.StringTable.GetMessageText(25432), GetObjectByIndex(245464), GetObjectByIndex(257944), StringTable.StringTable.GetMessageText(619120), GetObjectByIndex(619144), GetObjectByIndex(304398)})
        Me.cboSort.Location = New System.Drawing.Point(15, 12)
        Me.cboSort.Name = "cboSort"
        Me.cboSort.Size = New System.Drawing.Size(162, 21)
        Me.cboSort.TabIndex = 283
        '
        'btnReloadSales
        '
        Me.btnReloadSales.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReloadSales.Location = New System.Drawing.Point(771, 65)
        Me.btnReloadSales.Name = "btnReloadSales"
        Me.btnReloadSales.Size = New System.Drawing.Size(98, 38)
        Me.btnReloadSales.TabIndex = 281
        Me.btnReloadSales.Text = CStr(GetObjectByIndex(619214))
        Me.btnReloadSales.UseVisualStyleBackColor = True
        Me.btnReloadSales.Visible = False
        '
        'pnlHeadings
        '
        Me.pnlHeadings.Controls.Add(Me.btnNextDay)
        Me.pnlHeadings.Controls.Add(Me.btnPreviousDay)
        Me.pnlHeadings.Controls.Add(Me.ComboBox1)
        Me.pnlHeadings.Controls.Add(Me.PictureBox1)
        Me.pnlHeadings.Controls.Add(Me.txtSearch)
        Me.pnlHeadings.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeadings.Location = New System.Drawing.Point(0, 51)
        Me.pnlHeadings.Name = "pnlHeadings"
        Me.pnlHeadings.Size = New System.Drawing.Size(886, 57)
        Me.pnlHeadings.TabIndex = 68
        '
        'btnNextDay
        '
        Me.btnNextDay.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnNextDay.Location = New System.Drawing.Point(553, 3)
        Me.btnNextDay.Name = "btnNextDay"
        Me.btnNextDay.Size = New System.Drawing.Size(91, 23)
        Me.btnNextDay.TabIndex = 289
        Me.btnNextDay.Text = CStr(GetObjectByIndex(619286))
        Me.btnNextDay.UseVisualStyleBackColor = True
        '
        'btnPreviousDay
        '
        Me.btnPreviousDay.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnPreviousDay.Location = New System.Drawing.Point(268, 3)
        Me.btnPreviousDay.Name = "btnPreviousDay"
        Me.btnPreviousDay.Size = New System.Drawing.Size(91, 23)
        Me.btnPreviousDay.TabIndex = 288
        Me.btnPreviousDay.Text = CStr(GetObjectByIndex(619346))
        Me.btnPreviousDay.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(641, 4)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox1.TabIndex = 287
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.Image = CType(resources.GetObject("_PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(86, 33)
        Me.PictureBox1.Name = "_PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(17, 16)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 285
        Me.PictureBox1.TabStop = False
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(5, 31)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(100, 20)
        Me.txtSearch.TabIndex = 284
        '
        'grpNotes
        '
        Me.grpNotes.Controls.Add(Me.txtNotes)
        Me.grpNotes.Location = New System.Drawing.Point(3, 6)
        Me.grpNotes.Name = "grpNotes"
        Me.grpNotes.Size = New System.Drawing.Size(311, 111)
        Me.grpNotes.TabIndex = 48
        Me.grpNotes.TabStop = False
        Me.grpNotes.Text = CStr(GetObjectByIndex(619468))
        '
        'txtNotes
        '
        Me.txtNotes.Location = New System.Drawing.Point(9, 15)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(296, 90)
        Me.txtNotes.TabIndex = 21
        '
        'pnlNavigate
        '
        Me.pnlNavigate.Controls.Add(Me.btnLockDay)
        Me.pnlNavigate.Controls.Add(Me.btnSaveAsIncomplete)
        Me.pnlNavigate.Controls.Add(Me.chkHideRoleDept)
        Me.pnlNavigate.Controls.Add(Me.chkFlipTimes)
        Me.pnlNavigate.Controls.Add(Me.chkCostPerShift)
        Me.pnlNavigate.Controls.Add(Me.lblDailyCost)
        Me.pnlNavigate.Controls.Add(Me.Label1)
        Me.pnlNavigate.Controls.Add(Me.lblDailyHours)
        Me.pnlNavigate.Controls.Add(Me.btnPrintPeriod)
        Me.pnlNavigate.Controls.Add(Me.btnPrintDay)
        Me.pnlNavigate.Controls.Add(Me.btnReset)
        Me.pnlNavigate.Controls.Add(Me.btnCancel)
        Me.pnlNavigate.Controls.Add(Me.btnOK)
        Me.pnlNavigate.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNavigate.Location = New System.Drawing.Point(0, 539)
        Me.pnlNavigate.Name = "pnlNavigate"
        Me.pnlNavigate.Size = New System.Drawing.Size(886, 59)
        Me.pnlNavigate.TabIndex = 62
        '
        'btnLockDay
        '
        Me.btnLockDay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLockDay.Location = New System.Drawing.Point(565, 13)
        Me.btnLockDay.Name = "btnLockDay"
        Me.btnLockDay.Size = New System.Drawing.Size(75, 36)
        Me.btnLockDay.TabIndex = 279
        Me.btnLockDay.Text = CStr(GetObjectByIndex(619590))
        Me.btnLockDay.UseVisualStyleBackColor = True
        '
        'btnSaveAsIncomplete
        '
        Me.btnSaveAsIncomplete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveAsIncomplete.Location = New System.Drawing.Point(646, 13)
        Me.btnSaveAsIncomplete.Name = "btnSaveAsIncomplete"
        Me.btnSaveAsIncomplete.Size = New System.Drawing.Size(75, 36)
        Me.btnSaveAsIncomplete.TabIndex = 282
        Me.btnSaveAsIncomplete.Text = CStr(GetObjectByIndex(619652))
        Me.btnSaveAsIncomplete.UseVisualStyleBackColor = True
        '
        'chkHideRoleDept
        '
        Me.chkHideRoleDept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkHideRoleDept.AutoSize = True
        Me.chkHideRoleDept.Location = New System.Drawing.Point(421, 37)
        Me.chkHideRoleDept.Name = "chkHideRoleDept"
        Me.chkHideRoleDept.Size = New System.Drawing.Size(148, 17)
        Me.chkHideRoleDept.TabIndex = 280
        Me.chkHideRoleDept.Text = "Hide Role/Dept"
        Me.chkHideRoleDept.UseVisualStyleBackColor = True
        '
        'chkFlipTimes
        '
        Me.chkFlipTimes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkFlipTimes.AutoSize = True
        Me.chkFlipTimes.Location = New System.Drawing.Point(421, 20)
        Me.chkFlipTimes.Name = "chkFlipTimes"
        Me.chkFlipTimes.Size = New System.Drawing.Size(98, 17)
        Me.chkFlipTimes.TabIndex = 277
        Me.chkFlipTimes.Text = CStr(GetObjectByIndex(619806))
        Me.chkFlipTimes.UseVisualStyleBackColor = True
        '
        'chkCostPerShift
        '
        Me.chkCostPerShift.AutoSize = True
        Me.chkCostPerShift.Location = New System.Drawing.Point(421, 3)
        Me.chkCostPerShift.Name = "chkCostPerShift"
        Me.chkCostPerShift.Size = New System.Drawing.Size(116, 17)
        Me.chkCostPerShift.TabIndex = 273
        Me.chkCostPerShift.Text = "Cost Per Shift"
        Me.chkCostPerShift.UseVisualStyleBackColor = True
        '
        'lblDailyCost
        '
        Me.lblDailyCost.AutoSize = True
        Me.lblDailyCost.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblDailyCost.Font = New System.Drawing.Font(CStr(GetObjectByIndex(213860)), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDailyCost.ForeColor = System.Drawing.Color.White
        Me.lblDailyCost.Location = New System.Drawing.Point(355, 20)
        Me.lblDailyCost.Name = "lblDailyCost"
        Me.lblDailyCost.Size = New System.Drawing.Size(0, 15)
        Me.lblDailyCost.TabIndex = 276
        Me.lblDailyCost.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(322, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 275
        Me.Label1.Text = StringTable.StringTable.GetMessageText(432588)
        '
        'lblDailyHours
        '
        Me.lblDailyHours.AutoSize = True
        Me.lblDailyHours.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblDailyHours.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDailyHours.ForeColor = System.Drawing.Color.White
        Me.lblDailyHours.Location = New System.Drawing.Point(362, 10)
        Me.lblDailyHours.Name = "lblDailyHours"
        Me.lblDailyHours.Size = New System.Drawing.Size(0, 20)
        Me.lblDailyHours.TabIndex = 274
        Me.lblDailyHours.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnPrintPeriod
        '
        Me.btnPrintPeriod.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrintPeriod.Location = New System.Drawing.Point(216, 12)
        Me.btnPrintPeriod.Name = "btnPrintPeriod"
        Me.btnPrintPeriod.Size = New System.Drawing.Size(98, 38)
        Me.btnPrintPeriod.TabIndex = 13
        Me.btnPrintPeriod.Text = StringTable.StringTable.GetMessageText(620008)
        Me.btnPrintPeriod.UseVisualStyleBackColor = True
        '
        'btnPrintDay
        '
        Me.btnPrintDay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrintDay.Location = New System.Drawing.Point(110, 12)
        Me.btnPrintDay.Name = "btnPrintDay"
        Me.btnPrintDay.Size = New System.Drawing.Size(101, 38)
        Me.btnPrintDay.TabIndex = 12
        Me.btnPrintDay.Text = StringTable.StringTable.GetMessageText(620086)
        Me.btnPrintDay.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReset.Location = New System.Drawing.Point(4, 12)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(101, 38)
        Me.btnReset.TabIndex = 11
        Me.btnReset.Text = StringTable.StringTable.GetMessageText(620168)
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(808, 13)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 36)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = CStr(GetObjectByIndex(35228))
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(727, 13)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 36)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "Save"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.Control
        Me.pnlBottom.Controls.Add(Me.pnlhidelabels)
        Me.pnlBottom.Controls.Add(Me.grpStaffAccruals)
        Me.pnlBottom.Controls.Add(Me.btnReloadSales)
        Me.pnlBottom.Controls.Add(Me.grpShow)
        Me.pnlBottom.Controls.Add(Me.grpNotes)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlBottom.Location = New System.Drawing.Point(0, 416)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(886, 123)
        Me.pnlBottom.TabIndex = 67
        '
        'pnlhidelabels
        '
        Me.pnlhidelabels.Controls.Add(Me.cmbShowDept)
        Me.pnlhidelabels.Controls.Add(Me.Label2)
        Me.pnlhidelabels.Location = New System.Drawing.Point(736, 10)
        Me.pnlhidelabels.Name = "pnlhidelabels"
        Me.pnlhidelabels.Size = New System.Drawing.Size(140, 49)
        Me.pnlhidelabels.TabIndex = 285
        '
        'cmbShowDept
        '
        Me.cmbShowDept.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShowDept.FormattingEnabled = True
        Me.cmbShowDept.Location = New System.Drawing.Point(6, 23)
        Me.cmbShowDept.Name = "cmbShowDept"
        Me.cmbShowDept.Size = New System.Drawing.Size(121, 21)
        Me.cmbShowDept.Sorted = True
        Me.cmbShowDept.TabIndex = 282
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(127, 13)
        Me.Label2.TabIndex = 283
        Me.Label2.Text = CStr(GetObjectByIndex(620238))
        '
        'lblInstruct
        '
        Me.lblInstruct.BackColor = System.Drawing.Color.White
        Me.lblInstruct.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInstruct.Font = New System.Drawing.Font(CStr(GetObjectByIndex(213860)), 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruct.Location = New System.Drawing.Point(0, 0)
        Me.lblInstruct.Name = "lblInstruct"
        Me.lblInstruct.Size = New System.Drawing.Size(886, 51)
        Me.lblInstruct.TabIndex = 63
        '
        'frmEndOfDay_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(886, 598)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlTimes)
        Me.Controls.Add(Me.grdSales)
        Me.Controls.Add(Me.pnlHeadings)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.lblInstruct)
        Me.Controls.Add(Me.pnlNavigate)
        Me.Controls.Add(Me.pnlNoDoubleClick)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmEndOfDay_API"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmEndOfDay_API"
        Me.pnlNoDoubleClick.ResumeLayout(False)
        CType(Me.pbnotepad, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStaffAccruals.ResumeLayout(False)
        Me.pnlStaffAccruals.PerformLayout()
        Me.grpStaffAccruals.ResumeLayout(False)
        Me.pnlTimes.ResumeLayout(False)
        CType(Me.grdSales, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpShow.ResumeLayout(False)
        Me.grpShow.PerformLayout()
        Me.pnlHeadings.ResumeLayout(False)
        Me.pnlHeadings.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpNotes.ResumeLayout(False)
        Me.grpNotes.PerformLayout()
        Me.pnlNavigate.ResumeLayout(False)
        Me.pnlNavigate.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlhidelabels.ResumeLayout(False)
        Me.pnlhidelabels.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private _components As System.ComponentModel.IContainer
    Friend WithEvents pnlTimes As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
End Namespace
