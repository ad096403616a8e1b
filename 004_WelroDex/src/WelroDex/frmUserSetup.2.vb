' Builds the setup dialog, nesting controls in group boxes inside two docked panels while layout
' is suspended, then resuming layout.
Namespace WelroDex
Partial Public Class frmUserSetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.dtpRotate = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.updRotate = New System.Windows.Forms.NumericUpDown()
        Me.lvwDepartments = New System.Windows.Forms.ListView()
        Me.colDepartment = New System.Windows.Forms.ColumnHeader()
        Me.colMyobJob = New System.Windows.Forms.ColumnHeader()
        Me.btnDepartmentEdit = New System.Windows.Forms.Button()
        Me.btnDepartmentDelete = New System.Windows.Forms.Button()
        Me.btnDepartmentCreate = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.updWagePercent = New System.Windows.Forms.NumericUpDown()
        Me.chkSeparatePercentages = New System.Windows.Forms.CheckBox()
        Me.clrPick = New System.Windows.Forms.ColorDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.chkDailyNotes = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.radSurnameLast = New System.Windows.Forms.RadioButton()
        Me.radSurnameFirst = New System.Windows.Forms.RadioButton()
        Me.grpSort = New System.Windows.Forms.GroupBox()
        Me.cbSortPrintedRosterBy = New System.Windows.Forms.ComboBox()
        Me.chkCustomisedDeptOrder = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkRosterByEmployeeFooter = New uctGroupCheck()
        Me.btnEnlarge2 = New System.Windows.Forms.Button()
        Me.txtRosterByEmployeeFooter = New System.Windows.Forms.TextBox()
        Me.grpCompactRosterColours = New System.Windows.Forms.GroupBox()
        Me.cbCompactRosterPrinting = New System.Windows.Forms.ComboBox()
        Me.chkCustomHeader = New uctGroupCheck()
        Me.txtCustomHeader = New System.Windows.Forms.TextBox()
        Me.GbPrintCompact = New System.Windows.Forms.GroupBox()
        Me.cbCompactRosterIncludes = New System.Windows.Forms.ComboBox()
        Me.chkConsolidateShifts = New System.Windows.Forms.CheckBox()
        Me.chkPrintQualifications = New System.Windows.Forms.CheckBox()
        Me.chkMoreCompact = New System.Windows.Forms.CheckBox()
        Me.chkPrintAllDepartmentsIfShiftMatches = New System.Windows.Forms.CheckBox()
        Me.chkPrintTotalHours = New System.Windows.Forms.CheckBox()
        Me.chkTextAtBottom = New uctGroupCheck()
        Me.btnEnlarge1 = New System.Windows.Forms.Button()
        Me.txtTextAtBottom = New System.Windows.Forms.TextBox()
        Me.chkPrintRosterByDay = New uctGroupCheck()
        Me.chkDetailed = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbPrintingBreaks = New System.Windows.Forms.ComboBox()
        Me.chkBreakInsteadOfDept = New System.Windows.Forms.CheckBox()
        Me.updMinShiftMins = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.updPcntLoading = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkTotalRosteredHours = New System.Windows.Forms.CheckBox()
        Me.chkEnableAlerForMaxSplitHours = New uctGroupCheck()
        Me.updMaxSplitMins = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkExceedSetBudget = New System.Windows.Forms.CheckBox()
        Me.chkEnableManualTime = New System.Windows.Forms.CheckBox()
        Me.chkEnableSearching = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rdRemoveRosterShift_And_UseLeaveShift = New System.Windows.Forms.RadioButton()
        Me.rdInsertLeaveShift_Into_Roster = New System.Windows.Forms.RadioButton()
        Me.chkUseRoleColors = New System.Windows.Forms.CheckBox()
        Me.chkUseGradient = New System.Windows.Forms.CheckBox()
        Me.chkSalaryInCostings = New System.Windows.Forms.CheckBox()
        Me.chkSepNotesByDept = New System.Windows.Forms.CheckBox()
        Me.chkDailyCount = New System.Windows.Forms.CheckBox()
        Me.chkExtendNotes = New System.Windows.Forms.CheckBox()
        Me.chkDisableBGImage = New System.Windows.Forms.CheckBox()
        Me.chkAlwaysPrintAllStaff = New System.Windows.Forms.CheckBox()
        Me.updSpreadAmount = New System.Windows.Forms.NumericUpDown()
        Me.lblSpreadAmount = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkNoPrintUnassignedShifts = New System.Windows.Forms.CheckBox()
        Me.chkRosterUntil = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.gbRosterPublishing = New System.Windows.Forms.GroupBox()
        Me.uctGroupChkPublish = New uctGroupCheck()
        Me.cmbPublishingOption = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.uctRosterchangeemail = New uctGroupCheck()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtRosterchangeemails = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        CType(Me.updRotate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updWagePercent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.grpSort.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.chkRosterByEmployeeFooter.SuspendLayout()
        Me.grpCompactRosterColours.SuspendLayout()
        Me.chkCustomHeader.SuspendLayout()
        Me.GbPrintCompact.SuspendLayout()
        Me.chkTextAtBottom.SuspendLayout()
        Me.chkPrintRosterByDay.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.updMinShiftMins, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updPcntLoading, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.chkEnableAlerForMaxSplitHours.SuspendLayout()
        CType(Me.updMaxSplitMins, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.updSpreadAmount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.gbRosterPublishing.SuspendLayout()
        Me.uctGroupChkPublish.SuspendLayout()
        Me.uctRosterchangeemail.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 22)
        Me.Label5.Name = CStr(LoadResource(309778))
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = CStr(LoadResource(404620))
        Me.dtpRotate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpRotate.Location = New System.Drawing.Point(66, 18)
        Me.dtpRotate.Name = Global.StringTable.StringTable.GetMessageText(404642)
        Me.dtpRotate.Size = New System.Drawing.Size(90, 20)
        Me.dtpRotate.TabIndex = 10
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 46)
        Me.Label3.Name = CStr(LoadResource(216786))
        Me.Label3.Size = New System.Drawing.Size(82, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = Global.StringTable.StringTable.GetMessageText(404664)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(136, 46)
        Me.Label4.Name = CStr(LoadResource(222130))
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = CStr(LoadResource(404720))
        Me.updRotate.Location = New System.Drawing.Point(96, 44)
        Me.updRotate.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.updRotate.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updRotate.Name = Global.StringTable.StringTable.GetMessageText(404734)
        Me.updRotate.Size = New System.Drawing.Size(34, 20)
        Me.updRotate.TabIndex = 3
        Me.updRotate.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.lvwDepartments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDepartment, Me.colMyobJob})
        Me.lvwDepartments.FullRowSelect = True
        Me.lvwDepartments.HideSelection = False
        Me.lvwDepartments.Location = New System.Drawing.Point(11, 19)
        Me.lvwDepartments.MultiSelect = False
        Me.lvwDepartments.Name = CStr(LoadResource(327836))
        Me.lvwDepartments.Size = New System.Drawing.Size(281, 81)
        Me.lvwDepartments.TabIndex = 39
        Me.lvwDepartments.UseCompatibleStateImageBehavior = False
        Me.lvwDepartments.View = System.Windows.Forms.View.Details
        Me.colDepartment.Text = CStr(LoadResource(44968))
        Me.colDepartment.Width = 146
        Me.colMyobJob.Text = CStr(LoadResource(155100))
        Me.colMyobJob.Width = 111
        Me.btnDepartmentEdit.Enabled = False
        Me.btnDepartmentEdit.Location = New System.Drawing.Point(178, 106)
        Me.btnDepartmentEdit.Name = Global.StringTable.StringTable.GetMessageText(327952)
        Me.btnDepartmentEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnDepartmentEdit.TabIndex = 40
        Me.btnDepartmentEdit.Text = CStr(LoadResource(235038))
        Me.btnDepartmentEdit.UseVisualStyleBackColor = True
        Me.btnDepartmentDelete.Enabled = False
        Me.btnDepartmentDelete.Location = New System.Drawing.Point(97, 106)
        Me.btnDepartmentDelete.Name = CStr(LoadResource(327868))
        Me.btnDepartmentDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDepartmentDelete.TabIndex = 37
        Me.btnDepartmentDelete.Text = CStr(LoadResource(88870))
        Me.btnDepartmentDelete.UseVisualStyleBackColor = True
        Me.btnDepartmentCreate.Location = New System.Drawing.Point(16, 106)
        Me.btnDepartmentCreate.Name = Global.StringTable.StringTable.GetMessageText(327910)
        Me.btnDepartmentCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnDepartmentCreate.TabIndex = 36
        Me.btnDepartmentCreate.Text = CStr(LoadResource(309928))
        Me.btnDepartmentCreate.UseVisualStyleBackColor = True
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(101, 21)
        Me.Label17.Name = CStr(LoadResource(406860))
        Me.Label17.Size = New System.Drawing.Size(82, 13)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = Global.StringTable.StringTable.GetMessageText(806750)
        Me.updWagePercent.DecimalPlaces = 2
        Me.updWagePercent.Location = New System.Drawing.Point(30, 19)
        Me.updWagePercent.Name = CStr(LoadResource(404376))
        Me.updWagePercent.Size = New System.Drawing.Size(65, 20)
        Me.updWagePercent.TabIndex = 1
        Me.chkSeparatePercentages.AutoSize = True
        Me.chkSeparatePercentages.Location = New System.Drawing.Point(22, 19)
        Me.chkSeparatePercentages.Name = Global.StringTable.StringTable.GetMessageText(806786)
        Me.chkSeparatePercentages.Size = New System.Drawing.Size(201, 17)
        Me.chkSeparatePercentages.TabIndex = 3
        Me.chkSeparatePercentages.Text = CStr(LoadResource(806834))
        Me.chkSeparatePercentages.UseVisualStyleBackColor = True
        Me.clrPick.FullOpen = True
        Me.chkDailyNotes.AutoSize = True
        Me.chkDailyNotes.Location = New System.Drawing.Point(16, 18)
        Me.chkDailyNotes.Name = CStr(LoadResource(806906))
        Me.chkDailyNotes.Size = New System.Drawing.Size(144, 17)
        Me.chkDailyNotes.TabIndex = 81
        Me.chkDailyNotes.Text = CStr(LoadResource(806936))
        Me.chkDailyNotes.UseVisualStyleBackColor = True
        Me.GroupBox2.Controls.Add(Me.radSurnameLast)
        Me.GroupBox2.Controls.Add(Me.radSurnameFirst)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = CStr(LoadResource(355582))
        Me.GroupBox2.Size = New System.Drawing.Size(344, 60)
        Me.GroupBox2.TabIndex = 80
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = CStr(LoadResource(806994))
        Me.radSurnameLast.AutoSize = True
        Me.radSurnameLast.Checked = True
        Me.radSurnameLast.Location = New System.Drawing.Point(12, 15)
        Me.radSurnameLast.Name = Global.StringTable.StringTable.GetMessageText(807028)
        Me.radSurnameLast.Size = New System.Drawing.Size(194, 17)
        Me.radSurnameLast.TabIndex = 1
        Me.radSurnameLast.TabStop = True
        Me.radSurnameLast.Text = CStr(LoadResource(807060))
        Me.radSurnameLast.UseVisualStyleBackColor = True
        Me.radSurnameFirst.AutoSize = True
        Me.radSurnameFirst.Location = New System.Drawing.Point(12, 35)
        Me.radSurnameFirst.Name = CStr(LoadResource(807132))
        Me.radSurnameFirst.Size = New System.Drawing.Size(200, 17)
        Me.radSurnameFirst.TabIndex = 0
        Me.radSurnameFirst.Text = CStr(LoadResource(807166))
        Me.radSurnameFirst.UseVisualStyleBackColor = True
        Me.grpSort.Controls.Add(Me.cbSortPrintedRosterBy)
        Me.grpSort.Controls.Add(Me.chkCustomisedDeptOrder)
        Me.grpSort.Location = New System.Drawing.Point(12, 329)
        Me.grpSort.Name = Global.StringTable.StringTable.GetMessageText(807242)
        Me.grpSort.Size = New System.Drawing.Size(285, 78)
        Me.grpSort.TabIndex = 83
        Me.grpSort.TabStop = False
        Me.grpSort.Text = CStr(LoadResource(807260))
        Me.cbSortPrintedRosterBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSortPrintedRosterBy.FormattingEnabled = True
        Me.cbSortPrintedRosterBy.Items.AddRange(New Object() {LoadResource(245464), Global.StringTable.StringTable.GetMessageText(25432), LoadResource(807308), LoadResource(807368), Global.StringTable.StringTable.GetMessageText(807422), LoadResource(807498), Global.StringTable.StringTable.GetMessageText(807542), LoadResource(807580), LoadResource(807636)})
        Me.cbSortPrintedRosterBy.Location = New System.Drawing.Point(13, 19)
        Me.cbSortPrintedRosterBy.Name = CStr(LoadResource(807686))
        Me.cbSortPrintedRosterBy.Size = New System.Drawing.Size(233, 21)
        Me.cbSortPrintedRosterBy.TabIndex = 59
        Me.chkCustomisedDeptOrder.AutoSize = True
        Me.chkCustomisedDeptOrder.Location = New System.Drawing.Point(13, 46)
        Me.chkCustomisedDeptOrder.Name = CStr(LoadResource(807732))
        Me.chkCustomisedDeptOrder.Size = New System.Drawing.Size(198, 17)
        Me.chkCustomisedDeptOrder.TabIndex = 56
        Me.chkCustomisedDeptOrder.Text = CStr(LoadResource(807780))
        Me.chkCustomisedDeptOrder.UseVisualStyleBackColor = True
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(924, 8)
        Me.btnCancel.Name = Global.StringTable.StringTable.GetMessageText(210870)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 85
        Me.btnCancel.Text = Global.StringTable.StringTable.GetMessageText(35228)
        Me.btnCancel.UseVisualStyleBackColor = True
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(843, 8)
        Me.btnOK.Name = CStr(LoadResource(212892))
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 84
        Me.btnOK.Text = CStr(LoadResource(16086))
        Me.btnOK.UseVisualStyleBackColor = True
        Me.GroupBox4.Controls.Add(Me.chkRosterByEmployeeFooter)
        Me.GroupBox4.Controls.Add(Me.grpCompactRosterColours)
        Me.GroupBox4.Controls.Add(Me.chkCustomHeader)
        Me.GroupBox4.Controls.Add(Me.GbPrintCompact)
        Me.GroupBox4.Controls.Add(Me.chkPrintAllDepartmentsIfShiftMatches)
        Me.GroupBox4.Controls.Add(Me.chkPrintTotalHours)
        Me.GroupBox4.Controls.Add(Me.chkTextAtBottom)
        Me.GroupBox4.Controls.Add(Me.chkPrintRosterByDay)
        Me.GroupBox4.Controls.Add(Me.GroupBox1)
        Me.GroupBox4.Controls.Add(Me.grpSort)
        Me.GroupBox4.Controls.Add(Me.chkDailyNotes)
        Me.GroupBox4.Location = New System.Drawing.Point(353, 3)
        Me.GroupBox4.Name = CStr(LoadResource(807852))
        Me.GroupBox4.Size = New System.Drawing.Size(305, 691)
        Me.GroupBox4.TabIndex = 86
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = Global.StringTable.StringTable.GetMessageText(807874)
        Me.chkRosterByEmployeeFooter.Controls.Add(Me.btnEnlarge2)
        Me.chkRosterByEmployeeFooter.Controls.Add(Me.txtRosterByEmployeeFooter)
        Me.chkRosterByEmployeeFooter.HideContainer = False
        Me.chkRosterByEmployeeFooter.Location = New System.Drawing.Point(12, 570)
        Me.chkRosterByEmployeeFooter.Name = CStr(LoadResource(807910))
        Me.chkRosterByEmployeeFooter.Size = New System.Drawing.Size(282, 100)
        Me.chkRosterByEmployeeFooter.TabIndex = 158
        Me.chkRosterByEmployeeFooter.Text = CStr(LoadResource(807964))
        Me.btnEnlarge2.Location = New System.Drawing.Point(203, 72)
        Me.btnEnlarge2.Name = Global.StringTable.StringTable.GetMessageText(808028)
        Me.btnEnlarge2.Size = New System.Drawing.Size(75, 23)
        Me.btnEnlarge2.TabIndex = 9
        Me.btnEnlarge2.Text = CStr(LoadResource(808054))
        Me.btnEnlarge2.UseVisualStyleBackColor = True
        Me.txtRosterByEmployeeFooter.Location = New System.Drawing.Point(9, 19)
        Me.txtRosterByEmployeeFooter.Multiline = True
        Me.txtRosterByEmployeeFooter.Name = Global.StringTable.StringTable.GetMessageText(808072)
        Me.txtRosterByEmployeeFooter.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtRosterByEmployeeFooter.Size = New System.Drawing.Size(258, 50)
        Me.txtRosterByEmployeeFooter.TabIndex = 8
        Me.grpCompactRosterColours.Controls.Add(Me.cbCompactRosterPrinting)
        Me.grpCompactRosterColours.Location = New System.Drawing.Point(12, 197)
        Me.grpCompactRosterColours.Name = CStr(LoadResource(808126))
        Me.grpCompactRosterColours.Size = New System.Drawing.Size(285, 52)
        Me.grpCompactRosterColours.TabIndex = 85
        Me.grpCompactRosterColours.TabStop = False
        Me.grpCompactRosterColours.Text = CStr(LoadResource(808176))
        Me.cbCompactRosterPrinting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCompactRosterPrinting.FormattingEnabled = True
        Me.cbCompactRosterPrinting.Items.AddRange(New Object() {LoadResource(270124), Global.StringTable.StringTable.GetMessageText(808270), Global.StringTable.StringTable.GetMessageText(808298), LoadResource(808338)})
        Me.cbCompactRosterPrinting.Location = New System.Drawing.Point(13, 23)
        Me.cbCompactRosterPrinting.Name = CStr(LoadResource(808384))
        Me.cbCompactRosterPrinting.Size = New System.Drawing.Size(233, 21)
        Me.cbCompactRosterPrinting.TabIndex = 161
        Me.chkCustomHeader.Controls.Add(Me.txtCustomHeader)
        Me.chkCustomHeader.HideContainer = False
        Me.chkCustomHeader.Location = New System.Drawing.Point(12, 409)
        Me.chkCustomHeader.Name = CStr(LoadResource(808434))
        Me.chkCustomHeader.Size = New System.Drawing.Size(282, 48)
        Me.chkCustomHeader.TabIndex = 156
        Me.chkCustomHeader.Text = Global.StringTable.StringTable.GetMessageText(808468)
        Me.txtCustomHeader.Location = New System.Drawing.Point(9, 19)
        Me.txtCustomHeader.Name = CStr(LoadResource(808530))
        Me.txtCustomHeader.Size = New System.Drawing.Size(259, 20)
        Me.txtCustomHeader.TabIndex = 8
        Me.GbPrintCompact.Controls.Add(Me.cbCompactRosterIncludes)
        Me.GbPrintCompact.Controls.Add(Me.chkConsolidateShifts)
        Me.GbPrintCompact.Controls.Add(Me.chkPrintQualifications)
        Me.GbPrintCompact.Controls.Add(Me.chkMoreCompact)
        Me.GbPrintCompact.Location = New System.Drawing.Point(12, 87)
        Me.GbPrintCompact.Name = CStr(LoadResource(808564))
        Me.GbPrintCompact.Size = New System.Drawing.Size(285, 107)
        Me.GbPrintCompact.TabIndex = 85
        Me.GbPrintCompact.TabStop = False
        Me.GbPrintCompact.Text = CStr(LoadResource(808596))
        Me.cbCompactRosterIncludes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCompactRosterIncludes.FormattingEnabled = True
        Me.cbCompactRosterIncludes.Items.AddRange(New Object() {LoadResource(808682), LoadResource(808736), Global.StringTable.StringTable.GetMessageText(808788), LoadResource(808828)})
        Me.cbCompactRosterIncludes.Location = New System.Drawing.Point(10, 19)
        Me.cbCompactRosterIncludes.Name = Global.StringTable.StringTable.GetMessageText(808850)
        Me.cbCompactRosterIncludes.Size = New System.Drawing.Size(236, 21)
        Me.cbCompactRosterIncludes.TabIndex = 160
        Me.chkConsolidateShifts.AutoSize = True
        Me.chkConsolidateShifts.Location = New System.Drawing.Point(13, 46)
        Me.chkConsolidateShifts.Name = CStr(LoadResource(808900))
        Me.chkConsolidateShifts.Size = New System.Drawing.Size(108, 17)
        Me.chkConsolidateShifts.TabIndex = 159
        Me.chkConsolidateShifts.Text = CStr(LoadResource(808944))
        Me.chkConsolidateShifts.UseVisualStyleBackColor = True
        Me.chkPrintQualifications.AutoSize = True
        Me.chkPrintQualifications.Location = New System.Drawing.Point(13, 64)
        Me.chkPrintQualifications.Name = CStr(LoadResource(808984))
        Me.chkPrintQualifications.Size = New System.Drawing.Size(89, 17)
        Me.chkPrintQualifications.TabIndex = 158
        Me.chkPrintQualifications.Text = Global.StringTable.StringTable.GetMessageText(378648)
        Me.chkPrintQualifications.UseVisualStyleBackColor = True
        Me.chkMoreCompact.AutoSize = True
        Me.chkMoreCompact.Location = New System.Drawing.Point(13, 83)
        Me.chkMoreCompact.Name = CStr(LoadResource(809032))
        Me.chkMoreCompact.Size = New System.Drawing.Size(254, 17)
        Me.chkMoreCompact.TabIndex = 102
        Me.chkMoreCompact.Text = CStr(LoadResource(809064))
        Me.chkMoreCompact.UseVisualStyleBackColor = True
        Me.chkPrintAllDepartmentsIfShiftMatches.AutoSize = True
        Me.chkPrintAllDepartmentsIfShiftMatches.Location = New System.Drawing.Point(16, 69)
        Me.chkPrintAllDepartmentsIfShiftMatches.Name = CStr(LoadResource(809160))
        Me.chkPrintAllDepartmentsIfShiftMatches.Size = New System.Drawing.Size(220, 17)
        Me.chkPrintAllDepartmentsIfShiftMatches.TabIndex = 157
        Me.chkPrintAllDepartmentsIfShiftMatches.Text = CStr(LoadResource(809236))
        Me.chkPrintAllDepartmentsIfShiftMatches.UseVisualStyleBackColor = True
        Me.chkPrintTotalHours.AutoSize = True
        Me.chkPrintTotalHours.Location = New System.Drawing.Point(16, 35)
        Me.chkPrintTotalHours.Name = CStr(LoadResource(809326))
        Me.chkPrintTotalHours.Size = New System.Drawing.Size(143, 17)
        Me.chkPrintTotalHours.TabIndex = 156
        Me.chkPrintTotalHours.Text = CStr(LoadResource(809366))
        Me.chkPrintTotalHours.UseVisualStyleBackColor = True
        Me.chkTextAtBottom.Controls.Add(Me.btnEnlarge1)
        Me.chkTextAtBottom.Controls.Add(Me.txtTextAtBottom)
        Me.chkTextAtBottom.HideContainer = False
        Me.chkTextAtBottom.Location = New System.Drawing.Point(12, 459)
        Me.chkTextAtBottom.Name = CStr(LoadResource(809424))
        Me.chkTextAtBottom.Size = New System.Drawing.Size(283, 105)
        Me.chkTextAtBottom.TabIndex = 155
        Me.chkTextAtBottom.Text = Global.StringTable.StringTable.GetMessageText(809458)
        Me.btnEnlarge1.Location = New System.Drawing.Point(203, 75)
        Me.btnEnlarge1.Name = CStr(LoadResource(809550))
        Me.btnEnlarge1.Size = New System.Drawing.Size(75, 23)
        Me.btnEnlarge1.TabIndex = 10
        Me.btnEnlarge1.Text = Global.StringTable.StringTable.GetMessageText(808054)
        Me.btnEnlarge1.UseVisualStyleBackColor = True
        Me.txtTextAtBottom.Location = New System.Drawing.Point(9, 19)
        Me.txtTextAtBottom.Multiline = True
        Me.txtTextAtBottom.Name = Global.StringTable.StringTable.GetMessageText(809576)
        Me.txtTextAtBottom.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTextAtBottom.Size = New System.Drawing.Size(258, 50)
        Me.txtTextAtBottom.TabIndex = 8
        Me.chkPrintRosterByDay.Controls.Add(Me.chkDetailed)
        Me.chkPrintRosterByDay.HideContainer = True
        Me.chkPrintRosterByDay.Location = New System.Drawing.Point(6, 52)
        Me.chkPrintRosterByDay.Name = CStr(LoadResource(809610))
        Me.chkPrintRosterByDay.Size = New System.Drawing.Size(274, 19)
        Me.chkPrintRosterByDay.TabIndex = 154
        Me.chkPrintRosterByDay.Text = CStr(LoadResource(809652))
        Me.chkDetailed.AutoSize = True
        Me.chkDetailed.Location = New System.Drawing.Point(148, 0)
        Me.chkDetailed.Name = CStr(LoadResource(560780))
        Me.chkDetailed.Size = New System.Drawing.Size(104, 17)
        Me.chkDetailed.TabIndex = 7
        Me.chkDetailed.Text = CStr(LoadResource(809702))
        Me.chkDetailed.UseVisualStyleBackColor = True
        Me.GroupBox1.Controls.Add(Me.cbPrintingBreaks)
        Me.GroupBox1.Controls.Add(Me.chkBreakInsteadOfDept)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 252)
        Me.GroupBox1.Name = Global.StringTable.StringTable.GetMessageText(36428)
        Me.GroupBox1.Size = New System.Drawing.Size(285, 75)
        Me.GroupBox1.TabIndex = 84
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = CStr(LoadResource(809742))
        Me.cbPrintingBreaks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPrintingBreaks.FormattingEnabled = True
        Me.cbPrintingBreaks.Items.AddRange(New Object() {LoadResource(809776), Global.StringTable.StringTable.GetMessageText(809834), LoadResource(809916)})
        Me.cbPrintingBreaks.Location = New System.Drawing.Point(13, 19)
        Me.cbPrintingBreaks.Name = Global.StringTable.StringTable.GetMessageText(809958)
        Me.cbPrintingBreaks.Size = New System.Drawing.Size(233, 21)
        Me.cbPrintingBreaks.TabIndex = 162
        Me.chkBreakInsteadOfDept.AutoSize = True
        Me.chkBreakInsteadOfDept.Location = New System.Drawing.Point(13, 46)
        Me.chkBreakInsteadOfDept.Name = Global.StringTable.StringTable.GetMessageText(809994)
        Me.chkBreakInsteadOfDept.Size = New System.Drawing.Size(192, 17)
        Me.chkBreakInsteadOfDept.TabIndex = 55
        Me.chkBreakInsteadOfDept.Text = Global.StringTable.StringTable.GetMessageText(810040)
        Me.chkBreakInsteadOfDept.UseVisualStyleBackColor = True
        Me.updMinShiftMins.Location = New System.Drawing.Point(138, 211)
        Me.updMinShiftMins.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.updMinShiftMins.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updMinShiftMins.Name = CStr(LoadResource(810114))
        Me.updMinShiftMins.Size = New System.Drawing.Size(52, 20)
        Me.updMinShiftMins.TabIndex = 88
        Me.updMinShiftMins.Value = New Decimal(New Integer() {60, 0, 0, 0})
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(11, 213)
        Me.Label8.Name = CStr(LoadResource(221104))
        Me.Label8.Size = New System.Drawing.Size(105, 13)
        Me.Label8.TabIndex = 89
        Me.Label8.Text = Global.StringTable.StringTable.GetMessageText(810148)
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(11, 165)
        Me.Label22.Name = CStr(LoadResource(452602))
        Me.Label22.Size = New System.Drawing.Size(49, 13)
        Me.Label22.TabIndex = 91
        Me.Label22.Text = Global.StringTable.StringTable.GetMessageText(810194)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(197, 213)
        Me.Label2.Name = CStr(LoadResource(210688))
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 90
        Me.Label2.Text = CStr(LoadResource(218504))
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(147, 165)
        Me.Label23.Name = CStr(LoadResource(449948))
        Me.Label23.Size = New System.Drawing.Size(138, 13)
        Me.Label23.TabIndex = 93
        Me.Label23.Text = CStr(LoadResource(810214))
        Me.updPcntLoading.DecimalPlaces = 2
        Me.updPcntLoading.Location = New System.Drawing.Point(66, 159)
        Me.updPcntLoading.Name = Global.StringTable.StringTable.GetMessageText(810274)
        Me.updPcntLoading.Size = New System.Drawing.Size(75, 20)
        Me.updPcntLoading.TabIndex = 92
        Me.GroupBox3.Controls.Add(Me.chkTotalRosteredHours)
        Me.GroupBox3.Controls.Add(Me.chkEnableAlerForMaxSplitHours)
        Me.GroupBox3.Controls.Add(Me.chkExceedSetBudget)
        Me.GroupBox3.Controls.Add(Me.chkEnableManualTime)
        Me.GroupBox3.Controls.Add(Me.chkEnableSearching)
        Me.GroupBox3.Controls.Add(Me.GroupBox5)
        Me.GroupBox3.Controls.Add(Me.chkUseRoleColors)
        Me.GroupBox3.Controls.Add(Me.chkUseGradient)
        Me.GroupBox3.Controls.Add(Me.chkSalaryInCostings)
        Me.GroupBox3.Controls.Add(Me.chkSepNotesByDept)
        Me.GroupBox3.Controls.Add(Me.chkDailyCount)
        Me.GroupBox3.Controls.Add(Me.chkExtendNotes)
        Me.GroupBox3.Controls.Add(Me.chkDisableBGImage)
        Me.GroupBox3.Controls.Add(Me.chkAlwaysPrintAllStaff)
        Me.GroupBox3.Controls.Add(Me.updSpreadAmount)
        Me.GroupBox3.Controls.Add(Me.lblSpreadAmount)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.chkNoPrintUnassignedShifts)
        Me.GroupBox3.Controls.Add(Me.chkRosterUntil)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.updMinShiftMins)
        Me.GroupBox3.Controls.Add(Me.updPcntLoading)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 63)
        Me.GroupBox3.Name = CStr(LoadResource(30178))
        Me.GroupBox3.Size = New System.Drawing.Size(344, 631)
        Me.GroupBox3.TabIndex = 94
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = CStr(LoadResource(401842))
        Me.chkTotalRosteredHours.AutoSize = True
        Me.chkTotalRosteredHours.Location = New System.Drawing.Point(21, 466)
        Me.chkTotalRosteredHours.Name = Global.StringTable.StringTable.GetMessageText(810306)
        Me.chkTotalRosteredHours.Size = New System.Drawing.Size(311, 17)
        Me.chkTotalRosteredHours.TabIndex = 157
        Me.chkTotalRosteredHours.Text = CStr(LoadResource(810352))
        Me.chkTotalRosteredHours.UseVisualStyleBackColor = True
        Me.chkTotalRosteredHours.Visible = False
        Me.chkEnableAlerForMaxSplitHours.Controls.Add(Me.updMaxSplitMins)
        Me.chkEnableAlerForMaxSplitHours.Controls.Add(Me.Label1)
        Me.chkEnableAlerForMaxSplitHours.HideContainer = False
        Me.chkEnableAlerForMaxSplitHours.Location = New System.Drawing.Point(12, 235)
        Me.chkEnableAlerForMaxSplitHours.Name = Global.StringTable.StringTable.GetMessageText(810476)
        Me.chkEnableAlerForMaxSplitHours.Size = New System.Drawing.Size(323, 49)
        Me.chkEnableAlerForMaxSplitHours.TabIndex = 116
        Me.chkEnableAlerForMaxSplitHours.Text = CStr(LoadResource(810538))
        Me.updMaxSplitMins.Location = New System.Drawing.Point(33, 16)
        Me.updMaxSplitMins.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.updMaxSplitMins.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updMaxSplitMins.Name = CStr(LoadResource(810648))
        Me.updMaxSplitMins.Size = New System.Drawing.Size(52, 20)
        Me.updMaxSplitMins.TabIndex = 113
        Me.updMaxSplitMins.Value = New Decimal(New Integer() {300, 0, 0, 0})
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(91, 20)
        Me.Label1.Name = Global.StringTable.StringTable.GetMessageText(35168)
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 114
        Me.Label1.Text = CStr(LoadResource(218504))
        Me.chkExceedSetBudget.AutoSize = True
        Me.chkExceedSetBudget.Location = New System.Drawing.Point(21, 443)
        Me.chkExceedSetBudget.Name = CStr(LoadResource(810682))
        Me.chkExceedSetBudget.Size = New System.Drawing.Size(213, 17)
        Me.chkExceedSetBudget.TabIndex = 115
        Me.chkExceedSetBudget.Text = CStr(LoadResource(810722))
        Me.chkExceedSetBudget.UseVisualStyleBackColor = True
        Me.chkEnableManualTime.AutoSize = True
        Me.chkEnableManualTime.Location = New System.Drawing.Point(21, 138)
        Me.chkEnableManualTime.Name = CStr(LoadResource(810798))
        Me.chkEnableManualTime.Size = New System.Drawing.Size(221, 17)
        Me.chkEnableManualTime.TabIndex = 111
        Me.chkEnableManualTime.Text = CStr(LoadResource(810840))
        Me.chkEnableManualTime.UseVisualStyleBackColor = True
        Me.chkEnableSearching.AutoSize = True
        Me.chkEnableSearching.Location = New System.Drawing.Point(21, 36)
        Me.chkEnableSearching.Name = CStr(LoadResource(810928))
        Me.chkEnableSearching.Size = New System.Drawing.Size(196, 17)
        Me.chkEnableSearching.TabIndex = 110
        Me.chkEnableSearching.Text = Global.StringTable.StringTable.GetMessageText(810968)
        Me.chkEnableSearching.UseVisualStyleBackColor = True
        Me.GroupBox5.Controls.Add(Me.rdRemoveRosterShift_And_UseLeaveShift)
        Me.GroupBox5.Controls.Add(Me.rdInsertLeaveShift_Into_Roster)
        Me.GroupBox5.Location = New System.Drawing.Point(15, 490)
        Me.GroupBox5.Name = Global.StringTable.StringTable.GetMessageText(811044)
        Me.GroupBox5.Size = New System.Drawing.Size(298, 79)
        Me.GroupBox5.TabIndex = 109
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = CStr(LoadResource(811066))
        Me.rdRemoveRosterShift_And_UseLeaveShift.Location = New System.Drawing.Point(7, 46)
        Me.rdRemoveRosterShift_And_UseLeaveShift.Name = CStr(LoadResource(811138))
        Me.rdRemoveRosterShift_And_UseLeaveShift.Size = New System.Drawing.Size(238, 24)
        Me.rdRemoveRosterShift_And_UseLeaveShift.TabIndex = 2
        Me.rdRemoveRosterShift_And_UseLeaveShift.TabStop = True
        Me.rdRemoveRosterShift_And_UseLeaveShift.Text = CStr(LoadResource(811216))
        Me.rdRemoveRosterShift_And_UseLeaveShift.UseVisualStyleBackColor = True
        Me.rdInsertLeaveShift_Into_Roster.Location = New System.Drawing.Point(7, 13)
        Me.rdInsertLeaveShift_Into_Roster.Name = CStr(LoadResource(811296))
        Me.rdInsertLeaveShift_Into_Roster.Size = New System.Drawing.Size(272, 39)
        Me.rdInsertLeaveShift_Into_Roster.TabIndex = 0
        Me.rdInsertLeaveShift_Into_Roster.TabStop = True
        Me.rdInsertLeaveShift_Into_Roster.Text = CStr(LoadResource(811360))
        Me.rdInsertLeaveShift_Into_Roster.UseVisualStyleBackColor = True
        Me.chkUseRoleColors.AutoSize = True
        Me.chkUseRoleColors.Location = New System.Drawing.Point(21, 420)
        Me.chkUseRoleColors.Name = Global.StringTable.StringTable.GetMessageText(811498)
        Me.chkUseRoleColors.Size = New System.Drawing.Size(213, 17)
        Me.chkUseRoleColors.TabIndex = 108
        Me.chkUseRoleColors.Text = CStr(LoadResource(811534))
        Me.chkUseRoleColors.UseVisualStyleBackColor = True
        Me.chkUseGradient.AutoSize = True
        Me.chkUseGradient.Location = New System.Drawing.Point(21, 397)
        Me.chkUseGradient.Name = CStr(LoadResource(811616))
        Me.chkUseGradient.Size = New System.Drawing.Size(138, 17)
        Me.chkUseGradient.TabIndex = 107
        Me.chkUseGradient.Text = CStr(LoadResource(811648))
        Me.chkUseGradient.UseVisualStyleBackColor = True
        Me.chkSalaryInCostings.AutoSize = True
        Me.chkSalaryInCostings.Location = New System.Drawing.Point(21, 374)
        Me.chkSalaryInCostings.Name = CStr(LoadResource(811700))
        Me.chkSalaryInCostings.Size = New System.Drawing.Size(229, 17)
        Me.chkSalaryInCostings.TabIndex = 106
        Me.chkSalaryInCostings.Text = Global.StringTable.StringTable.GetMessageText(811742)
        Me.chkSalaryInCostings.UseVisualStyleBackColor = True
        Me.chkSepNotesByDept.AutoSize = True
        Me.chkSepNotesByDept.Location = New System.Drawing.Point(21, 351)
        Me.chkSepNotesByDept.Name = CStr(LoadResource(811842))
        Me.chkSepNotesByDept.Size = New System.Drawing.Size(246, 17)
        Me.chkSepNotesByDept.TabIndex = 105
        Me.chkSepNotesByDept.Text = CStr(LoadResource(811880))
        Me.chkSepNotesByDept.UseVisualStyleBackColor = True
        Me.chkDailyCount.AutoSize = True
        Me.chkDailyCount.Location = New System.Drawing.Point(21, 117)
        Me.chkDailyCount.Name = Global.StringTable.StringTable.GetMessageText(811976)
        Me.chkDailyCount.Size = New System.Drawing.Size(224, 17)
        Me.chkDailyCount.TabIndex = 104
        Me.chkDailyCount.Text = CStr(LoadResource(812006))
        Me.chkDailyCount.UseVisualStyleBackColor = True
        Me.chkExtendNotes.AutoSize = True
        Me.chkExtendNotes.Location = New System.Drawing.Point(21, 328)
        Me.chkExtendNotes.Name = Global.StringTable.StringTable.GetMessageText(812102)
        Me.chkExtendNotes.Size = New System.Drawing.Size(210, 17)
        Me.chkExtendNotes.TabIndex = 103
        Me.chkExtendNotes.Text = Global.StringTable.StringTable.GetMessageText(812134)
        Me.chkExtendNotes.UseVisualStyleBackColor = True
        Me.chkDisableBGImage.AutoSize = True
        Me.chkDisableBGImage.Location = New System.Drawing.Point(21, 305)
        Me.chkDisableBGImage.Name = Global.StringTable.StringTable.GetMessageText(812218)
        Me.chkDisableBGImage.Size = New System.Drawing.Size(227, 17)
        Me.chkDisableBGImage.TabIndex = 102
        Me.chkDisableBGImage.Text = CStr(LoadResource(812256))
        Me.chkDisableBGImage.UseVisualStyleBackColor = True
        Me.chkAlwaysPrintAllStaff.AutoSize = True
        Me.chkAlwaysPrintAllStaff.Location = New System.Drawing.Point(21, 96)
        Me.chkAlwaysPrintAllStaff.Name = Global.StringTable.StringTable.GetMessageText(812338)
        Me.chkAlwaysPrintAllStaff.Size = New System.Drawing.Size(207, 17)
        Me.chkAlwaysPrintAllStaff.TabIndex = 101
        Me.chkAlwaysPrintAllStaff.Text = Global.StringTable.StringTable.GetMessageText(812386)
        Me.chkAlwaysPrintAllStaff.UseVisualStyleBackColor = True
        Me.updSpreadAmount.DecimalPlaces = 2
        Me.updSpreadAmount.Location = New System.Drawing.Point(107, 186)
        Me.updSpreadAmount.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.updSpreadAmount.Name = CStr(LoadResource(812470))
        Me.updSpreadAmount.Size = New System.Drawing.Size(75, 20)
        Me.updSpreadAmount.TabIndex = 99
        Me.lblSpreadAmount.AutoSize = True
        Me.lblSpreadAmount.Location = New System.Drawing.Point(188, 188)
        Me.lblSpreadAmount.Name = CStr(LoadResource(812504))
        Me.lblSpreadAmount.Size = New System.Drawing.Size(131, 13)
        Me.lblSpreadAmount.TabIndex = 100
        Me.lblSpreadAmount.Text = Global.StringTable.StringTable.GetMessageText(812538)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 188)
        Me.Label6.Name = CStr(LoadResource(346586))
        Me.Label6.Size = New System.Drawing.Size(91, 13)
        Me.Label6.TabIndex = 98
        Me.Label6.Text = Global.StringTable.StringTable.GetMessageText(812596)
        Me.chkNoPrintUnassignedShifts.Location = New System.Drawing.Point(21, 57)
        Me.chkNoPrintUnassignedShifts.Name = CStr(LoadResource(812634))
        Me.chkNoPrintUnassignedShifts.Size = New System.Drawing.Size(237, 35)
        Me.chkNoPrintUnassignedShifts.TabIndex = 97
        Me.chkNoPrintUnassignedShifts.Text = CStr(LoadResource(812690))
        Me.chkNoPrintUnassignedShifts.UseVisualStyleBackColor = True
        Me.chkRosterUntil.AutoSize = True
        Me.chkRosterUntil.Location = New System.Drawing.Point(21, 15)
        Me.chkRosterUntil.Name = CStr(LoadResource(812830))
        Me.chkRosterUntil.Size = New System.Drawing.Size(205, 17)
        Me.chkRosterUntil.TabIndex = 95
        Me.chkRosterUntil.Text = CStr(LoadResource(812862))
        Me.chkRosterUntil.UseVisualStyleBackColor = True
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.gbRosterPublishing)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.GroupBox4)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = CStr(LoadResource(305958))
        Me.Panel1.Size = New System.Drawing.Size(1006, 713)
        Me.Panel1.TabIndex = 117
        Me.gbRosterPublishing.Controls.Add(Me.uctGroupChkPublish)
        Me.gbRosterPublishing.Controls.Add(Me.uctRosterchangeemail)
        Me.gbRosterPublishing.Location = New System.Drawing.Point(670, 3)
        Me.gbRosterPublishing.Name = Global.StringTable.StringTable.GetMessageText(812952)
        Me.gbRosterPublishing.Size = New System.Drawing.Size(324, 691)
        Me.gbRosterPublishing.TabIndex = 157
        Me.gbRosterPublishing.TabStop = False
        Me.gbRosterPublishing.Text = Global.StringTable.StringTable.GetMessageText(812992)
        Me.uctGroupChkPublish.Controls.Add(Me.cmbPublishingOption)
        Me.uctGroupChkPublish.Controls.Add(Me.Label9)
        Me.uctGroupChkPublish.HideContainer = False
        Me.uctGroupChkPublish.Location = New System.Drawing.Point(11, 117)
        Me.uctGroupChkPublish.Name = Global.StringTable.StringTable.GetMessageText(813030)
        Me.uctGroupChkPublish.Size = New System.Drawing.Size(295, 77)
        Me.uctGroupChkPublish.TabIndex = 157
        Me.uctGroupChkPublish.Text = CStr(LoadResource(813070))
        Me.cmbPublishingOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPublishingOption.FormattingEnabled = True
        Me.cmbPublishingOption.Items.AddRange(New Object() {LoadResource(809776), LoadResource(809834), LoadResource(809916)})
        Me.cmbPublishingOption.Location = New System.Drawing.Point(15, 37)
        Me.cmbPublishingOption.Name = CStr(LoadResource(813156))
        Me.cmbPublishingOption.Size = New System.Drawing.Size(233, 21)
        Me.cmbPublishingOption.TabIndex = 163
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 22)
        Me.Label9.Name = Global.StringTable.StringTable.GetMessageText(226964)
        Me.Label9.Size = New System.Drawing.Size(170, 13)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = Global.StringTable.StringTable.GetMessageText(813198)
        Me.uctRosterchangeemail.Controls.Add(Me.Label7)
        Me.uctRosterchangeemail.Controls.Add(Me.txtRosterchangeemails)
        Me.uctRosterchangeemail.HideContainer = False
        Me.uctRosterchangeemail.Location = New System.Drawing.Point(7, 19)
        Me.uctRosterchangeemail.Name = Global.StringTable.StringTable.GetMessageText(813272)
        Me.uctRosterchangeemail.Size = New System.Drawing.Size(299, 77)
        Me.uctRosterchangeemail.TabIndex = 156
        Me.uctRosterchangeemail.Text = CStr(LoadResource(813316))
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 22)
        Me.Label7.Name = CStr(LoadResource(227064))
        Me.Label7.Size = New System.Drawing.Size(149, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = CStr(LoadResource(813418))
        Me.txtRosterchangeemails.Location = New System.Drawing.Point(14, 38)
        Me.txtRosterchangeemails.Multiline = True
        Me.txtRosterchangeemails.Name = Global.StringTable.StringTable.GetMessageText(813478)
        Me.txtRosterchangeemails.Size = New System.Drawing.Size(265, 20)
        Me.txtRosterchangeemails.TabIndex = 8
        Me.Panel2.Controls.Add(Me.btnOK)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 713)
        Me.Panel2.Name = Global.StringTable.StringTable.GetMessageText(307684)
        Me.Panel2.Size = New System.Drawing.Size(1006, 36)
        Me.Panel2.TabIndex = 118
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1006, 749)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = CStr(LoadResource(813524))
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Global.StringTable.StringTable.GetMessageText(27388)
        CType(Me.updRotate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updWagePercent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpSort.ResumeLayout(False)
        Me.grpSort.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.chkRosterByEmployeeFooter.ResumeLayout(False)
        Me.chkRosterByEmployeeFooter.PerformLayout()
        Me.grpCompactRosterColours.ResumeLayout(False)
        Me.chkCustomHeader.ResumeLayout(False)
        Me.chkCustomHeader.PerformLayout()
        Me.GbPrintCompact.ResumeLayout(False)
        Me.GbPrintCompact.PerformLayout()
        Me.chkTextAtBottom.ResumeLayout(False)
        Me.chkTextAtBottom.PerformLayout()
        Me.chkPrintRosterByDay.ResumeLayout(False)
        Me.chkPrintRosterByDay.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.updMinShiftMins, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updPcntLoading, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.chkEnableAlerForMaxSplitHours.ResumeLayout(False)
        Me.chkEnableAlerForMaxSplitHours.PerformLayout()
        CType(Me.updMaxSplitMins, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.updSpreadAmount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.gbRosterPublishing.ResumeLayout(False)
        Me.uctGroupChkPublish.ResumeLayout(False)
        Me.uctGroupChkPublish.PerformLayout()
        Me.uctRosterchangeemail.ResumeLayout(False)
        Me.uctRosterchangeemail.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Created with default settings in InitializeComponent and, as a component, added to no
    ''' control collection.
    ''' </summary>
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog

End Class
End Namespace
