Namespace WelroDex
Partial Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLorvoNoConfig))
        Me.tcMain = New System.Windows.Forms.TabControl()
        Me.tpDomeCredentials = New System.Windows.Forms.TabPage()
        Me.splitterCredentials = New System.Windows.Forms.SplitContainer()
        Me.cmbOrgName = New NewCombo()
        Me.NewLabel5 = New NewLabel()
        Me.txtDomePassword = New NewTextBox()
        Me.NewLabel3 = New NewLabel()
        Me.txtDomeUserId = New NewTextBox()
        Me.NewLabel2 = New NewLabel()
        Me.txtDomeCompanyID = New NewTextBox()
        Me.NewLabel1 = New NewLabel()
        Me.NewLabel8 = New NewLabel()
        Me.nckInsertBreaks = New NewGroupCheck()
        Me.nudBreakLonger = New NewNumericUpDown()
        Me.nudBreakMins = New NewNumericUpDown()
        Me.txtPayrollemail = New NewTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkIgnoreopsWithBlankNames = New NewCheckBox()
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators = New NewCheckBox()
        Me.NewLabel16 = New NewLabel()
        Me.chkCreateShiftForUnknownStaffasUnassignedShift = New NewCheckBox()
        Me.tpSiteMapping = New System.Windows.Forms.TabPage()
        Me.grdSiteMappings = New NewFlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnLoadSiteGrid = New NewButton()
        Me.chkEnableToggle = New NewCheckBox()
        Me.chkShowMissingCompanyIDS = New NewCheckBox()
        Me.NewLabel4 = New NewLabel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.tpStaffMapping = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grdBridaToStaff = New NewFlexGrid()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnMatchSelected = New NewButton()
        Me.chkManualMatch = New NewCheckBox()
        Me.NewLabel17 = New NewLabel()
        Me.txtWlSearch = New NewTextBox()
        Me.NewLabel6 = New NewLabel()
        Me.grdSSStaff = New NewFlexGrid()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.NewLabel15 = New NewLabel()
        Me.txtssSearch = New NewTextBox()
        Me.NewLabel7 = New NewLabel()
        Me.pnlSite = New System.Windows.Forms.Panel()
        Me.btnClearLinks = New NewButton()
        Me.chkIncTerminatedStaff = New NewCheckBox()
        Me.btnClearMatches = New NewButton()
        Me.chkMatchPartial = New NewCheckBox()
        Me.btnSaveMatches = New NewButton()
        Me.chkHideMatched = New NewCheckBox()
        Me.btnMatch = New NewButton()
        Me.btnLoadStaffGrids = New NewButton()
        Me.tpRoleMappings = New System.Windows.Forms.TabPage()
        Me.fpRosterTypes = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.btnReset = New NewButton()
        Me.btnSaveRosterTypesMApping = New NewButton()
        Me.NewLabel13 = New NewLabel()
        Me.btnLoadRosterTypes = New NewButton()
        Me.pnlCredentialsbutton = New System.Windows.Forms.Panel()
        Me.btnCancel = New NewButton()
        Me.btnDone = New NewButton()
        Me.TitleBar = New NewTitleBar()
        Me.tcMain.SuspendLayout()
        Me.tpDomeCredentials.SuspendLayout()
        CType(Me.splitterCredentials, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitterCredentials.Panel1.SuspendLayout()
        Me.splitterCredentials.Panel2.SuspendLayout()
        Me.splitterCredentials.SuspendLayout()
        Me.nckInsertBreaks.SuspendLayout()
        CType(Me.nudBreakLonger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBreakMins, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSiteMapping.SuspendLayout()
        CType(Me.grdSiteMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.tpStaffMapping.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdBridaToStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.grdSSStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.pnlSite.SuspendLayout()
        Me.tpRoleMappings.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.pnlCredentialsbutton.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcMain
        '
        Me.tcMain.Controls.Add(Me.tpDomeCredentials)
        Me.tcMain.Controls.Add(Me.tpSiteMapping)
        Me.tcMain.Controls.Add(Me.tpStaffMapping)
        Me.tcMain.Controls.Add(Me.tpRoleMappings)
        Me.tcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcMain.Font = New System.Drawing.Font(CStr(GetResourceString(213860)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.tcMain.Location = New System.Drawing.Point(3, 99)
        Me.tcMain.Name = StringTable.StringTable.GetMessageText(610114)
        Me.tcMain.SelectedIndex = 0
        Me.tcMain.Size = New System.Drawing.Size(1116, 486)
        Me.tcMain.TabIndex = 2
        '
        'tpDomeCredentials
        '
        Me.tpDomeCredentials.Controls.Add(Me.splitterCredentials)
        Me.tpDomeCredentials.Location = New System.Drawing.Point(4, 25)
        Me.tpDomeCredentials.Name = CStr(GetResourceString(660300))
        Me.tpDomeCredentials.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDomeCredentials.Size = New System.Drawing.Size(1108, 457)
        Me.tpDomeCredentials.TabIndex = 0
        Me.tpDomeCredentials.Text = CStr(GetResourceString(660338))
        Me.tpDomeCredentials.UseVisualStyleBackColor = True
        '
        'splitterCredentials
        '
        Me.splitterCredentials.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitterCredentials.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitterCredentials.Location = New System.Drawing.Point(3, 3)
        Me.splitterCredentials.Name = CStr(GetResourceString(660374))
        '
        'splitterCredentials.Panel1
        '
        Me.splitterCredentials.Panel1.BackColor = System.Drawing.Color.White
        Me.splitterCredentials.Panel1.Controls.Add(Me.cmbOrgName)
        Me.splitterCredentials.Panel1.Controls.Add(Me.NewLabel5)
        Me.splitterCredentials.Panel1.Controls.Add(Me.txtDomePassword)
        Me.splitterCredentials.Panel1.Controls.Add(Me.NewLabel3)
        Me.splitterCredentials.Panel1.Controls.Add(Me.txtDomeUserId)
        Me.splitterCredentials.Panel1.Controls.Add(Me.NewLabel2)
        Me.splitterCredentials.Panel1.Controls.Add(Me.txtDomeCompanyID)
        Me.splitterCredentials.Panel1.Controls.Add(Me.NewLabel1)
        '
        'splitterCredentials.Panel2
        '
        Me.splitterCredentials.Panel2.BackColor = System.Drawing.Color.White
        Me.splitterCredentials.Panel2.Controls.Add(Me.NewLabel8)
        Me.splitterCredentials.Panel2.Controls.Add(Me.nckInsertBreaks)
        Me.splitterCredentials.Panel2.Controls.Add(Me.txtPayrollemail)
        Me.splitterCredentials.Panel2.Controls.Add(Me.Label1)
        Me.splitterCredentials.Panel2.Controls.Add(Me.chkIgnoreopsWithBlankNames)
        Me.splitterCredentials.Panel2.Controls.Add(Me.chkKeepExistingShiftsforNonSimpleSalonOperators)
        Me.splitterCredentials.Panel2.Controls.Add(Me.NewLabel16)
        Me.splitterCredentials.Panel2.Controls.Add(Me.chkCreateShiftForUnknownStaffasUnassignedShift)
        Me.splitterCredentials.Size = New System.Drawing.Size(1102, 451)
        Me.splitterCredentials.SplitterDistance = 449
        Me.splitterCredentials.TabIndex = 1
        '
        'cmbOrgName
        '
        Me.cmbOrgName.CheckBoxes = False
        Me.cmbOrgName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrgName.Enabled = False
        Me.cmbOrgName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrgName.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cmbOrgName.ForceAtLeastOneCheck = False
        Me.cmbOrgName.ForceRounded = False
        Me.cmbOrgName.FormattingEnabled = True
        Me.cmbOrgName.Highlight = False
        Me.cmbOrgName.InvertBorder = False
        Me.cmbOrgName.Items.AddRange(New Object() {GetResourceString(660416)})
        Me.cmbOrgName.Location = New System.Drawing.Point(178, 26)
        Me.cmbOrgName.Name = CStr(GetResourceString(660456))
        Me.cmbOrgName.PopupThreshold = 0
        Me.cmbOrgName.Size = New System.Drawing.Size(252, 30)
        Me.cmbOrgName.Style = NewCombo.NewComboStyle.NORMAL
        Me.cmbOrgName.TabIndex = 7
        Me.cmbOrgName.TextDisplayPrefix = ""
        '
        'NewLabel5
        '
        Me.NewLabel5.AutoSize = True
        Me.NewLabel5.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel5.Location = New System.Drawing.Point(16, 26)
        Me.NewLabel5.Name = CStr(GetResourceString(636308))
        Me.NewLabel5.Size = New System.Drawing.Size(102, 18)
        Me.NewLabel5.TabIndex = 6
        Me.NewLabel5.Text = CStr(GetResourceString(660480))
        '
        'txtDomePassword
        '
        Me.txtDomePassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDomePassword.EditMaskActual = Nothing
        Me.txtDomePassword.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtDomePassword.HintText = ""
        Me.txtDomePassword.Location = New System.Drawing.Point(178, 173)
        Me.txtDomePassword.Multiline = True
        Me.txtDomePassword.MultilineNewLook = False
        Me.txtDomePassword.Name = CStr(GetResourceString(660510))
        Me.txtDomePassword.PasswordChar = "#"c
        Me.txtDomePassword.ReadOnly = True
        Me.txtDomePassword.ReadOnlyNewLook = False
        Me.txtDomePassword.Size = New System.Drawing.Size(158, 33)
        Me.txtDomePassword.TabIndex = 5
        Me.txtDomePassword.TabStop = False
        Me.txtDomePassword.UsePasswordChar = True
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(16, 180)
        Me.NewLabel3.Name = CStr(GetResourceString(631554))
        Me.NewLabel3.Size = New System.Drawing.Size(122, 18)
        Me.NewLabel3.TabIndex = 4
        Me.NewLabel3.Text = CStr(GetResourceString(660544))
        '
        'txtDomeUserId
        '
        Me.txtDomeUserId.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDomeUserId.EditMaskActual = Nothing
        Me.txtDomeUserId.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtDomeUserId.HintText = ""
        Me.txtDomeUserId.Location = New System.Drawing.Point(178, 129)
        Me.txtDomeUserId.Multiline = True
        Me.txtDomeUserId.MultilineNewLook = False
        Me.txtDomeUserId.Name = CStr(GetResourceString(660574))
        Me.txtDomeUserId.ReadOnly = True
        Me.txtDomeUserId.ReadOnlyNewLook = False
        Me.txtDomeUserId.Size = New System.Drawing.Size(158, 33)
        Me.txtDomeUserId.TabIndex = 3
        Me.txtDomeUserId.TabStop = False
        Me.txtDomeUserId.UsePasswordChar = False
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(16, 136)
        Me.NewLabel2.Name = CStr(GetResourceString(221648))
        Me.NewLabel2.Size = New System.Drawing.Size(104, 18)
        Me.NewLabel2.TabIndex = 2
        Me.NewLabel2.Text = CStr(GetResourceString(660604))
        '
        'txtDomeCompanyID
        '
        Me.txtDomeCompanyID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDomeCompanyID.EditMaskActual = Nothing
        Me.txtDomeCompanyID.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtDomeCompanyID.HintText = ""
        Me.txtDomeCompanyID.Location = New System.Drawing.Point(178, 82)
        Me.txtDomeCompanyID.Multiline = True
        Me.txtDomeCompanyID.MultilineNewLook = False
        Me.txtDomeCompanyID.Name = CStr(GetResourceString(660632))
        Me.txtDomeCompanyID.ReadOnly = True
        Me.txtDomeCompanyID.ReadOnlyNewLook = False
        Me.txtDomeCompanyID.Size = New System.Drawing.Size(158, 33)
        Me.txtDomeCompanyID.TabIndex = 1
        Me.txtDomeCompanyID.TabStop = False
        Me.txtDomeCompanyID.UsePasswordChar = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(16, 89)
        Me.NewLabel1.Name = CStr(GetResourceString(35434))
        Me.NewLabel1.Size = New System.Drawing.Size(140, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = StringTable.StringTable.GetMessageText(660668)
        '
        'NewLabel8
        '
        Me.NewLabel8.AutoSize = True
        Me.NewLabel8.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel8.Location = New System.Drawing.Point(22, 179)
        Me.NewLabel8.Name = StringTable.StringTable.GetMessageText(635896)
        Me.NewLabel8.Size = New System.Drawing.Size(380, 36)
        Me.NewLabel8.TabIndex = 193
        Me.NewLabel8.Text = CStr(GetResourceString(660702))
        '
        'nckInsertBreaks
        '
        Me.nckInsertBreaks.Controls.Add(Me.nudBreakLonger)
        Me.nckInsertBreaks.Controls.Add(Me.nudBreakMins)
        Me.nckInsertBreaks.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckInsertBreaks.HideContainer = False
        Me.nckInsertBreaks.Location = New System.Drawing.Point(22, 219)
        Me.nckInsertBreaks.Margin = New System.Windows.Forms.Padding(4)
        Me.nckInsertBreaks.Name = StringTable.StringTable.GetMessageText(660902)
        Me.nckInsertBreaks.Size = New System.Drawing.Size(617, 33)
        Me.nckInsertBreaks.TabIndex = 192
        Me.nckInsertBreaks.Text = CStr(GetResourceString(660936))
        '
        'nudBreakLonger
        '
        Me.nudBreakLonger.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudBreakLonger.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudBreakLonger.Location = New System.Drawing.Point(472, 0)
        Me.nudBreakLonger.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudBreakLonger.Maximum = New Decimal(New Integer() {800, 0, 0, 0})
        Me.nudBreakLonger.Minimum = New Decimal(New Integer() {119, 0, 0, 0})
        Me.nudBreakLonger.Name = StringTable.StringTable.GetMessageText(661136)
        Me.nudBreakLonger.Size = New System.Drawing.Size(58, 33)
        Me.nudBreakLonger.TabIndex = 193
        Me.nudBreakLonger.Value = New Decimal(New Integer() {299, 0, 0, 0})
        '
        'nudBreakMins
        '
        Me.nudBreakMins.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudBreakMins.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudBreakMins.Location = New System.Drawing.Point(160, 0)
        Me.nudBreakMins.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudBreakMins.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudBreakMins.Minimum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nudBreakMins.Name = CStr(GetResourceString(661168))
        Me.nudBreakMins.Size = New System.Drawing.Size(54, 33)
        Me.nudBreakMins.TabIndex = 192
        Me.nudBreakMins.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'txtPayrollemail
        '
        Me.txtPayrollemail.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPayrollemail.EditMaskActual = Nothing
        Me.txtPayrollemail.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtPayrollemail.HintText = ""
        Me.txtPayrollemail.Location = New System.Drawing.Point(36, 353)
        Me.txtPayrollemail.Multiline = True
        Me.txtPayrollemail.MultilineNewLook = False
        Me.txtPayrollemail.Name = StringTable.StringTable.GetMessageText(661196)
        Me.txtPayrollemail.ReadOnly = True
        Me.txtPayrollemail.ReadOnlyNewLook = False
        Me.txtPayrollemail.Size = New System.Drawing.Size(389, 33)
        Me.txtPayrollemail.TabIndex = 46
        Me.txtPayrollemail.TabStop = False
        Me.txtPayrollemail.UsePasswordChar = False
        Me.txtPayrollemail.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(33, 291)
        Me.Label1.Name = StringTable.StringTable.GetMessageText(35168)
        Me.Label1.Size = New System.Drawing.Size(392, 50)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = CStr(GetResourceString(661230))
        Me.Label1.Visible = False
        '
        'chkIgnoreopsWithBlankNames
        '
        Me.chkIgnoreopsWithBlankNames.AutoSize = True
        Me.chkIgnoreopsWithBlankNames.BackColor = System.Drawing.Color.Transparent
        Me.chkIgnoreopsWithBlankNames.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkIgnoreopsWithBlankNames.ForeColor = System.Drawing.Color.Transparent
        Me.chkIgnoreopsWithBlankNames.Highlight = False
        Me.chkIgnoreopsWithBlankNames.Location = New System.Drawing.Point(20, 89)
        Me.chkIgnoreopsWithBlankNames.Name = CStr(GetResourceString(661534))
        Me.chkIgnoreopsWithBlankNames.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkIgnoreopsWithBlankNames.Size = New System.Drawing.Size(594, 33)
        Me.chkIgnoreopsWithBlankNames.TabIndex = 43
        Me.chkIgnoreopsWithBlankNames.Text = CStr(GetResourceString(661590))
        Me.chkIgnoreopsWithBlankNames.UseVisualStyleBackColor = False
        '
        'chkKeepExistingShiftsforNonSimpleSalonOperators
        '
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.AutoSize = True
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.BackColor = System.Drawing.Color.Transparent
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.ForeColor = System.Drawing.Color.Transparent
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Highlight = False
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Location = New System.Drawing.Point(20, 50)
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Name = CStr(GetResourceString(661750))
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Size = New System.Drawing.Size(409, 33)
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.TabIndex = 42
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Text = StringTable.StringTable.GetMessageText(661848)
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.UseVisualStyleBackColor = False
        '
        'NewLabel16
        '
        Me.NewLabel16.AutoSize = True
        Me.NewLabel16.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel16.Location = New System.Drawing.Point(3, 17)
        Me.NewLabel16.Name = StringTable.StringTable.GetMessageText(661954)
        Me.NewLabel16.Size = New System.Drawing.Size(234, 18)
        Me.NewLabel16.TabIndex = 40
        Me.NewLabel16.Text = CStr(GetResourceString(661978))
        '
        'chkCreateShiftForUnknownStaffasUnassignedShift
        '
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.AutoSize = True
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.BackColor = System.Drawing.Color.Transparent
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.ForeColor = System.Drawing.Color.Transparent
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Highlight = False
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Location = New System.Drawing.Point(20, 130)
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Name = CStr(GetResourceString(662042))
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Size = New System.Drawing.Size(405, 33)
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.TabIndex = 41
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Text = StringTable.StringTable.GetMessageText(662138)
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.UseVisualStyleBackColor = False
        '
        'tpSiteMapping
        '
        Me.tpSiteMapping.BackColor = System.Drawing.Color.White
        Me.tpSiteMapping.Controls.Add(Me.grdSiteMappings)
        Me.tpSiteMapping.Controls.Add(Me.Panel2)
        Me.tpSiteMapping.Controls.Add(Me.Panel1)
        Me.tpSiteMapping.Location = New System.Drawing.Point(4, 25)
        Me.tpSiteMapping.Name = CStr(GetResourceString(662242))
        Me.tpSiteMapping.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSiteMapping.Size = New System.Drawing.Size(1108, 457)
        Me.tpSiteMapping.TabIndex = 1
        Me.tpSiteMapping.Text = StringTable.StringTable.GetMessageText(662272)
        '
        'grdSiteMappings
        '
        Me.grdSiteMappings.BackColor = System.Drawing.Color.White
        Me.grdSiteMappings.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdSiteMappings.ColumnInfo = StringTable.StringTable.GetMessageText(443526)
        Me.grdSiteMappings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSiteMappings.Font = New System.Drawing.Font(CStr(GetResourceString(213860)), 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdSiteMappings.Location = New System.Drawing.Point(3, 124)
        Me.grdSiteMappings.Name = CStr(GetResourceString(662302))
        Me.grdSiteMappings.Rows.DefaultSize = 22
        Me.grdSiteMappings.Rows.MinSize = 35
        Me.grdSiteMappings.Size = New System.Drawing.Size(1102, 284)
        Me.grdSiteMappings.StyleInfo = resources.GetString(StringTable.StringTable.GetMessageText(662336))
        Me.grdSiteMappings.TabIndex = 3
        Me.grdSiteMappings.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdSiteMappings.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnLoadSiteGrid)
        Me.Panel2.Controls.Add(Me.chkEnableToggle)
        Me.Panel2.Controls.Add(Me.chkShowMissingCompanyIDS)
        Me.Panel2.Controls.Add(Me.NewLabel4)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = StringTable.StringTable.GetMessageText(307684)
        Me.Panel2.Size = New System.Drawing.Size(1102, 121)
        Me.Panel2.TabIndex = 2
        '
        'btnLoadSiteGrid
        '
        Me.btnLoadSiteGrid.FlatAppearance.BorderSize = 0
        Me.btnLoadSiteGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadSiteGrid.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnLoadSiteGrid.Highlight = False
        Me.btnLoadSiteGrid.InvertBorder = False
        Me.btnLoadSiteGrid.Location = New System.Drawing.Point(15, 10)
        Me.btnLoadSiteGrid.Name = StringTable.StringTable.GetMessageText(662390)
        Me.btnLoadSiteGrid.OverrideButtonColours = False
        Me.btnLoadSiteGrid.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnLoadSiteGrid.Size = New System.Drawing.Size(122, 33)
        Me.btnLoadSiteGrid.Style = NewButton.NewButtonStyle.ADD
        Me.btnLoadSiteGrid.TabIndex = 41
        Me.btnLoadSiteGrid.Text = CStr(GetResourceString(662424))
        Me.btnLoadSiteGrid.UseVisualStyleBackColor = False
        Me.btnLoadSiteGrid.VeryRound = False
        '
        'chkEnableToggle
        '
        Me.chkEnableToggle.AutoSize = True
        Me.chkEnableToggle.BackColor = System.Drawing.Color.Transparent
        Me.chkEnableToggle.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkEnableToggle.ForeColor = System.Drawing.Color.Transparent
        Me.chkEnableToggle.Highlight = False
        Me.chkEnableToggle.Location = New System.Drawing.Point(15, 61)
        Me.chkEnableToggle.Name = CStr(GetResourceString(662450))
        Me.chkEnableToggle.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkEnableToggle.Size = New System.Drawing.Size(395, 33)
        Me.chkEnableToggle.TabIndex = 2
        Me.chkEnableToggle.Text = StringTable.StringTable.GetMessageText(662484)
        Me.chkEnableToggle.UseVisualStyleBackColor = False
        '
        'chkShowMissingCompanyIDS
        '
        Me.chkShowMissingCompanyIDS.AutoSize = True
        Me.chkShowMissingCompanyIDS.BackColor = System.Drawing.Color.Transparent
        Me.chkShowMissingCompanyIDS.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkShowMissingCompanyIDS.ForeColor = System.Drawing.Color.Transparent
        Me.chkShowMissingCompanyIDS.Highlight = False
        Me.chkShowMissingCompanyIDS.Location = New System.Drawing.Point(429, 61)
        Me.chkShowMissingCompanyIDS.Name = CStr(GetResourceString(662586))
        Me.chkShowMissingCompanyIDS.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkShowMissingCompanyIDS.Size = New System.Drawing.Size(239, 33)
        Me.chkShowMissingCompanyIDS.TabIndex = 1
        Me.chkShowMissingCompanyIDS.Text = StringTable.StringTable.GetMessageText(662638)
        Me.chkShowMissingCompanyIDS.UseVisualStyleBackColor = False
        '
        'NewLabel4
        '
        Me.NewLabel4.AutoSize = True
        Me.NewLabel4.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel4.Location = New System.Drawing.Point(172, 18)
        Me.NewLabel4.Name = StringTable.StringTable.GetMessageText(636398)
        Me.NewLabel4.Size = New System.Drawing.Size(473, 18)
        Me.NewLabel4.TabIndex = 0
        Me.NewLabel4.Text = CStr(GetResourceString(662690))
        Me.NewLabel4.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 408)
        Me.Panel1.Name = CStr(GetResourceString(305958))
        Me.Panel1.Size = New System.Drawing.Size(1102, 46)
        Me.Panel1.TabIndex = 1
        '
        'tpStaffMapping
        '
        Me.tpStaffMapping.Controls.Add(Me.SplitContainer1)
        Me.tpStaffMapping.Controls.Add(Me.pnlSite)
        Me.tpStaffMapping.Location = New System.Drawing.Point(4, 25)
        Me.tpStaffMapping.Name = CStr(GetResourceString(662826))
        Me.tpStaffMapping.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStaffMapping.Size = New System.Drawing.Size(1108, 457)
        Me.tpStaffMapping.TabIndex = 2
        Me.tpStaffMapping.Text = StringTable.StringTable.GetMessageText(662858)
        Me.tpStaffMapping.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 91)
        Me.SplitContainer1.Name = CStr(GetResourceString(306758))
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdBridaToStaff)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grdSSStaff)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel4)
        Me.SplitContainer1.Size = New System.Drawing.Size(1102, 363)
        Me.SplitContainer1.SplitterDistance = 620
        Me.SplitContainer1.TabIndex = 4
        '
        'grdBridaToStaff
        '
        Me.grdBridaToStaff.BackColor = System.Drawing.Color.White
        Me.grdBridaToStaff.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdBridaToStaff.ColumnInfo = CStr(GetResourceString(443526))
        Me.grdBridaToStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdBridaToStaff.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdBridaToStaff.Location = New System.Drawing.Point(0, 75)
        Me.grdBridaToStaff.Name = CStr(GetResourceString(662888))
        Me.grdBridaToStaff.Rows.DefaultSize = 22
        Me.grdBridaToStaff.Rows.MinSize = 35
        Me.grdBridaToStaff.Size = New System.Drawing.Size(620, 288)
        Me.grdBridaToStaff.StyleInfo = resources.GetString(CStr(GetResourceString(662924)))
        Me.grdBridaToStaff.TabIndex = 1
        Me.grdBridaToStaff.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdBridaToStaff.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.Controls.Add(Me.btnMatchSelected)
        Me.Panel3.Controls.Add(Me.chkManualMatch)
        Me.Panel3.Controls.Add(Me.NewLabel17)
        Me.Panel3.Controls.Add(Me.txtWlSearch)
        Me.Panel3.Controls.Add(Me.NewLabel6)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = CStr(GetResourceString(326380))
        Me.Panel3.Size = New System.Drawing.Size(620, 75)
        Me.Panel3.TabIndex = 0
        '
        'btnMatchSelected
        '
        Me.btnMatchSelected.Enabled = False
        Me.btnMatchSelected.FlatAppearance.BorderSize = 0
        Me.btnMatchSelected.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMatchSelected.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnMatchSelected.Highlight = False
        Me.btnMatchSelected.InvertBorder = False
        Me.btnMatchSelected.Location = New System.Drawing.Point(455, 39)
        Me.btnMatchSelected.Name = CStr(GetResourceString(662980))
        Me.btnMatchSelected.OverrideButtonColours = False
        Me.btnMatchSelected.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnMatchSelected.Size = New System.Drawing.Size(115, 33)
        Me.btnMatchSelected.Style = NewButton.NewButtonStyle.ADD
        Me.btnMatchSelected.TabIndex = 36
        Me.btnMatchSelected.Text = CStr(GetResourceString(663016))
        Me.btnMatchSelected.UseVisualStyleBackColor = False
        Me.btnMatchSelected.VeryRound = False
        '
        'chkManualMatch
        '
        Me.chkManualMatch.AutoSize = True
        Me.chkManualMatch.BackColor = System.Drawing.Color.Transparent
        Me.chkManualMatch.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkManualMatch.ForeColor = System.Drawing.Color.Transparent
        Me.chkManualMatch.Highlight = False
        Me.chkManualMatch.Location = New System.Drawing.Point(203, 39)
        Me.chkManualMatch.Name = CStr(GetResourceString(663030))
        Me.chkManualMatch.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkManualMatch.Size = New System.Drawing.Size(218, 33)
        Me.chkManualMatch.TabIndex = 7
        Me.chkManualMatch.Text = StringTable.StringTable.GetMessageText(663062)
        Me.chkManualMatch.UseVisualStyleBackColor = False
        '
        'NewLabel17
        '
        Me.NewLabel17.AutoSize = True
        Me.NewLabel17.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel17.Location = New System.Drawing.Point(200, 15)
        Me.NewLabel17.Name = CStr(GetResourceString(663110))
        Me.NewLabel17.Size = New System.Drawing.Size(45, 18)
        Me.NewLabel17.TabIndex = 6
        Me.NewLabel17.Text = CStr(GetResourceString(371920))
        '
        'txtWlSearch
        '
        Me.txtWlSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtWlSearch.EditMaskActual = Nothing
        Me.txtWlSearch.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtWlSearch.HintText = ""
        Me.txtWlSearch.Location = New System.Drawing.Point(251, 9)
        Me.txtWlSearch.Multiline = True
        Me.txtWlSearch.MultilineNewLook = False
        Me.txtWlSearch.Name = CStr(GetResourceString(663134))
        Me.txtWlSearch.ReadOnly = True
        Me.txtWlSearch.ReadOnlyNewLook = False
        Me.txtWlSearch.Size = New System.Drawing.Size(158, 33)
        Me.txtWlSearch.TabIndex = 5
        Me.txtWlSearch.TabStop = False
        Me.txtWlSearch.UsePasswordChar = False
        '
        'NewLabel6
        '
        Me.NewLabel6.AutoSize = True
        Me.NewLabel6.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel6.Location = New System.Drawing.Point(3, 15)
        Me.NewLabel6.Name = CStr(GetResourceString(636206))
        Me.NewLabel6.Size = New System.Drawing.Size(113, 18)
        Me.NewLabel6.TabIndex = 2
        Me.NewLabel6.Text = StringTable.StringTable.GetMessageText(663160)
        '
        'grdSSStaff
        '
        Me.grdSSStaff.BackColor = System.Drawing.Color.White
        Me.grdSSStaff.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdSSStaff.ColumnInfo = CStr(GetResourceString(443526))
        Me.grdSSStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSSStaff.Font = New System.Drawing.Font(CStr(GetResourceString(213860)), 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdSSStaff.Location = New System.Drawing.Point(0, 75)
        Me.grdSSStaff.Name = CStr(GetResourceString(663192))
        Me.grdSSStaff.Rows.DefaultSize = 22
        Me.grdSSStaff.Rows.MinSize = 35
        Me.grdSSStaff.Size = New System.Drawing.Size(478, 288)
        Me.grdSSStaff.StyleInfo = resources.GetString(CStr(GetResourceString(663216)))
        Me.grdSSStaff.TabIndex = 2
        Me.grdSSStaff.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdSSStaff.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.NewLabel15)
        Me.Panel4.Controls.Add(Me.txtssSearch)
        Me.Panel4.Controls.Add(Me.NewLabel7)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = StringTable.StringTable.GetMessageText(326228)
        Me.Panel4.Size = New System.Drawing.Size(478, 75)
        Me.Panel4.TabIndex = 1
        '
        'NewLabel15
        '
        Me.NewLabel15.AutoSize = True
        Me.NewLabel15.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel15.Location = New System.Drawing.Point(246, 15)
        Me.NewLabel15.Name = StringTable.StringTable.GetMessageText(663260)
        Me.NewLabel15.Size = New System.Drawing.Size(45, 18)
        Me.NewLabel15.TabIndex = 4
        Me.NewLabel15.Text = CStr(GetResourceString(371920))
        Me.NewLabel15.Visible = False
        '
        'txtssSearch
        '
        Me.txtssSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtssSearch.EditMaskActual = Nothing
        Me.txtssSearch.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtssSearch.HintText = ""
        Me.txtssSearch.Location = New System.Drawing.Point(297, 9)
        Me.txtssSearch.Multiline = True
        Me.txtssSearch.MultilineNewLook = False
        Me.txtssSearch.Name = CStr(GetResourceString(663284))
        Me.txtssSearch.ReadOnly = True
        Me.txtssSearch.ReadOnlyNewLook = False
        Me.txtssSearch.Size = New System.Drawing.Size(158, 33)
        Me.txtssSearch.TabIndex = 3
        Me.txtssSearch.TabStop = False
        Me.txtssSearch.UsePasswordChar = False
        Me.txtssSearch.Visible = False
        '
        'NewLabel7
        '
        Me.NewLabel7.AutoSize = True
        Me.NewLabel7.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel7.Location = New System.Drawing.Point(3, 15)
        Me.NewLabel7.Name = CStr(GetResourceString(636184))
        Me.NewLabel7.Size = New System.Drawing.Size(133, 18)
        Me.NewLabel7.TabIndex = 2
        Me.NewLabel7.Text = StringTable.StringTable.GetMessageText(663310)
        '
        'pnlSite
        '
        Me.pnlSite.BackColor = System.Drawing.Color.White
        Me.pnlSite.Controls.Add(Me.btnClearLinks)
        Me.pnlSite.Controls.Add(Me.chkIncTerminatedStaff)
        Me.pnlSite.Controls.Add(Me.btnClearMatches)
        Me.pnlSite.Controls.Add(Me.chkMatchPartial)
        Me.pnlSite.Controls.Add(Me.btnSaveMatches)
        Me.pnlSite.Controls.Add(Me.chkHideMatched)
        Me.pnlSite.Controls.Add(Me.btnMatch)
        Me.pnlSite.Controls.Add(Me.btnLoadStaffGrids)
        Me.pnlSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSite.Location = New System.Drawing.Point(3, 3)
        Me.pnlSite.Name = StringTable.StringTable.GetMessageText(663350)
        Me.pnlSite.Size = New System.Drawing.Size(1102, 88)
        Me.pnlSite.TabIndex = 3
        '
        'btnClearLinks
        '
        Me.btnClearLinks.FlatAppearance.BorderSize = 0
        Me.btnClearLinks.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearLinks.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnClearLinks.Highlight = False
        Me.btnClearLinks.InvertBorder = False
        Me.btnClearLinks.Location = New System.Drawing.Point(571, 3)
        Me.btnClearLinks.Name = CStr(GetResourceString(663368))
        Me.btnClearLinks.OverrideButtonColours = False
        Me.btnClearLinks.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnClearLinks.Size = New System.Drawing.Size(154, 33)
        Me.btnClearLinks.Style = NewButton.NewButtonStyle.DELETE
        Me.btnClearLinks.TabIndex = 41
        Me.btnClearLinks.Text = CStr(GetResourceString(663398))
        Me.btnClearLinks.UseVisualStyleBackColor = False
        Me.btnClearLinks.VeryRound = False
        Me.btnClearLinks.Visible = False
        '
        'chkIncTerminatedStaff
        '
        Me.chkIncTerminatedStaff.AutoSize = True
        Me.chkIncTerminatedStaff.BackColor = System.Drawing.Color.Transparent
        Me.chkIncTerminatedStaff.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkIncTerminatedStaff.ForeColor = System.Drawing.Color.Transparent
        Me.chkIncTerminatedStaff.Highlight = False
        Me.chkIncTerminatedStaff.Location = New System.Drawing.Point(1001, 4)
        Me.chkIncTerminatedStaff.Name = CStr(GetResourceString(663434))
        Me.chkIncTerminatedStaff.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkIncTerminatedStaff.Size = New System.Drawing.Size(743, 33)
        Me.chkIncTerminatedStaff.TabIndex = 40
        Me.chkIncTerminatedStaff.Text = CStr(GetResourceString(663480))
        Me.chkIncTerminatedStaff.UseVisualStyleBackColor = False
        Me.chkIncTerminatedStaff.Visible = False
        '
        'btnClearMatches
        '
        Me.btnClearMatches.FlatAppearance.BorderSize = 0
        Me.btnClearMatches.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearMatches.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnClearMatches.Highlight = False
        Me.btnClearMatches.InvertBorder = False
        Me.btnClearMatches.Location = New System.Drawing.Point(402, 3)
        Me.btnClearMatches.Name = CStr(GetResourceString(663676))
        Me.btnClearMatches.OverrideButtonColours = False
        Me.btnClearMatches.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnClearMatches.Size = New System.Drawing.Size(154, 33)
        Me.btnClearMatches.Style = NewButton.NewButtonStyle.DELETE
        Me.btnClearMatches.TabIndex = 39
        Me.btnClearMatches.Text = CStr(GetResourceString(663710))
        Me.btnClearMatches.UseVisualStyleBackColor = False
        Me.btnClearMatches.VeryRound = False
        '
        'chkMatchPartial
        '
        Me.chkMatchPartial.AutoSize = True
        Me.chkMatchPartial.BackColor = System.Drawing.Color.Transparent
        Me.chkMatchPartial.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkMatchPartial.ForeColor = System.Drawing.Color.Transparent
        Me.chkMatchPartial.Highlight = False
        Me.chkMatchPartial.Location = New System.Drawing.Point(230, 53)
        Me.chkMatchPartial.Name = CStr(GetResourceString(663740))
        Me.chkMatchPartial.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkMatchPartial.Size = New System.Drawing.Size(548, 33)
        Me.chkMatchPartial.TabIndex = 38
        Me.chkMatchPartial.Text = CStr(GetResourceString(663774))
        Me.chkMatchPartial.UseVisualStyleBackColor = False
        '
        'btnSaveMatches
        '
        Me.btnSaveMatches.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveMatches.Enabled = False
        Me.btnSaveMatches.FlatAppearance.BorderSize = 0
        Me.btnSaveMatches.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveMatches.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnSaveMatches.Highlight = True
        Me.btnSaveMatches.InvertBorder = True
        Me.btnSaveMatches.Location = New System.Drawing.Point(984, 31)
        Me.btnSaveMatches.Name = CStr(GetResourceString(663918))
        Me.btnSaveMatches.OverrideButtonColours = False
        Me.btnSaveMatches.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnSaveMatches.Size = New System.Drawing.Size(115, 33)
        Me.btnSaveMatches.Style = NewButton.NewButtonStyle.SAVE
        Me.btnSaveMatches.TabIndex = 37
        Me.btnSaveMatches.Text = StringTable.StringTable.GetMessageText(663950)
        Me.btnSaveMatches.UseVisualStyleBackColor = False
        Me.btnSaveMatches.VeryRound = False
        Me.btnSaveMatches.Visible = False
        '
        'chkHideMatched
        '
        Me.chkHideMatched.AutoSize = True
        Me.chkHideMatched.BackColor = System.Drawing.Color.Transparent
        Me.chkHideMatched.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkHideMatched.ForeColor = System.Drawing.Color.Transparent
        Me.chkHideMatched.Highlight = False
        Me.chkHideMatched.Location = New System.Drawing.Point(30, 53)
        Me.chkHideMatched.Name = StringTable.StringTable.GetMessageText(663962)
        Me.chkHideMatched.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkHideMatched.Size = New System.Drawing.Size(178, 33)
        Me.chkHideMatched.TabIndex = 36
        Me.chkHideMatched.Text = CStr(GetResourceString(663994))
        Me.chkHideMatched.UseVisualStyleBackColor = False
        '
        'btnMatch
        '
        Me.btnMatch.FlatAppearance.BorderSize = 0
        Me.btnMatch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMatch.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnMatch.Highlight = False
        Me.btnMatch.InvertBorder = False
        Me.btnMatch.Location = New System.Drawing.Point(230, 3)
        Me.btnMatch.Name = CStr(GetResourceString(664034))
        Me.btnMatch.OverrideButtonColours = False
        Me.btnMatch.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnMatch.Size = New System.Drawing.Size(166, 33)
        Me.btnMatch.Style = NewButton.NewButtonStyle.ADD
        Me.btnMatch.TabIndex = 35
        Me.btnMatch.Text = CStr(GetResourceString(664054))
        Me.btnMatch.UseVisualStyleBackColor = False
        Me.btnMatch.VeryRound = False
        '
        'btnLoadStaffGrids
        '
        Me.btnLoadStaffGrids.FlatAppearance.BorderSize = 0
        Me.btnLoadStaffGrids.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadStaffGrids.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnLoadStaffGrids.Highlight = False
        Me.btnLoadStaffGrids.InvertBorder = False
        Me.btnLoadStaffGrids.Location = New System.Drawing.Point(21, 3)
        Me.btnLoadStaffGrids.Name = CStr(GetResourceString(664080))
        Me.btnLoadStaffGrids.OverrideButtonColours = False
        Me.btnLoadStaffGrids.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnLoadStaffGrids.Size = New System.Drawing.Size(178, 33)
        Me.btnLoadStaffGrids.Style = NewButton.NewButtonStyle.ADD
        Me.btnLoadStaffGrids.TabIndex = 34
        Me.btnLoadStaffGrids.Text = CStr(GetResourceString(664118))
        Me.btnLoadStaffGrids.UseVisualStyleBackColor = False
        Me.btnLoadStaffGrids.VeryRound = False
        '
        'tpRoleMappings
        '
        Me.tpRoleMappings.Controls.Add(Me.fpRosterTypes)
        Me.tpRoleMappings.Controls.Add(Me.Panel6)
        Me.tpRoleMappings.Location = New System.Drawing.Point(4, 25)
        Me.tpRoleMappings.Name = CStr(GetResourceString(664142))
        Me.tpRoleMappings.Size = New System.Drawing.Size(1108, 457)
        Me.tpRoleMappings.TabIndex = 3
        Me.tpRoleMappings.Text = CStr(GetResourceString(664174))
        Me.tpRoleMappings.UseVisualStyleBackColor = True
        '
        'fpRosterTypes
        '
        Me.fpRosterTypes.AutoScroll = True
        Me.fpRosterTypes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpRosterTypes.Location = New System.Drawing.Point(0, 107)
        Me.fpRosterTypes.Name = StringTable.StringTable.GetMessageText(664204)
        Me.fpRosterTypes.Size = New System.Drawing.Size(1108, 350)
        Me.fpRosterTypes.TabIndex = 3
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.White
        Me.Panel6.Controls.Add(Me.btnReset)
        Me.Panel6.Controls.Add(Me.btnSaveRosterTypesMApping)
        Me.Panel6.Controls.Add(Me.NewLabel13)
        Me.Panel6.Controls.Add(Me.btnLoadRosterTypes)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = CStr(GetResourceString(411758))
        Me.Panel6.Size = New System.Drawing.Size(1108, 107)
        Me.Panel6.TabIndex = 2
        '
        'btnReset
        '
        Me.btnReset.FlatAppearance.BorderSize = 0
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReset.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnReset.Highlight = False
        Me.btnReset.InvertBorder = False
        Me.btnReset.Location = New System.Drawing.Point(267, 13)
        Me.btnReset.Name = CStr(GetResourceString(620148))
        Me.btnReset.OverrideButtonColours = False
        Me.btnReset.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnReset.Size = New System.Drawing.Size(126, 33)
        Me.btnReset.Style = NewButton.NewButtonStyle.ADD
        Me.btnReset.TabIndex = 43
        Me.btnReset.Text = CStr(GetResourceString(664234))
        Me.btnReset.UseVisualStyleBackColor = False
        Me.btnReset.VeryRound = False
        '
        'btnSaveRosterTypesMApping
        '
        Me.btnSaveRosterTypesMApping.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveRosterTypesMApping.Enabled = False
        Me.btnSaveRosterTypesMApping.FlatAppearance.BorderSize = 0
        Me.btnSaveRosterTypesMApping.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveRosterTypesMApping.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnSaveRosterTypesMApping.Highlight = True
        Me.btnSaveRosterTypesMApping.InvertBorder = True
        Me.btnSaveRosterTypesMApping.Location = New System.Drawing.Point(1071, 32)
        Me.btnSaveRosterTypesMApping.Name = CStr(GetResourceString(664258))
        Me.btnSaveRosterTypesMApping.OverrideButtonColours = False
        Me.btnSaveRosterTypesMApping.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnSaveRosterTypesMApping.Size = New System.Drawing.Size(115, 33)
        Me.btnSaveRosterTypesMApping.Style = NewButton.NewButtonStyle.SAVE
        Me.btnSaveRosterTypesMApping.TabIndex = 42
        Me.btnSaveRosterTypesMApping.Text = CStr(GetResourceString(663950))
        Me.btnSaveRosterTypesMApping.UseVisualStyleBackColor = False
        Me.btnSaveRosterTypesMApping.VeryRound = False
        Me.btnSaveRosterTypesMApping.Visible = False
        '
        'NewLabel13
        '
        Me.NewLabel13.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel13.Location = New System.Drawing.Point(16, 57)
        Me.NewLabel13.Name = StringTable.StringTable.GetMessageText(664312)
        Me.NewLabel13.Size = New System.Drawing.Size(770, 57)
        Me.NewLabel13.TabIndex = 41
        Me.NewLabel13.Text = CStr(GetResourceString(664336))
        '
        'btnLoadRosterTypes
        '
        Me.btnLoadRosterTypes.FlatAppearance.BorderSize = 0
        Me.btnLoadRosterTypes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadRosterTypes.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnLoadRosterTypes.Highlight = False
        Me.btnLoadRosterTypes.InvertBorder = False
        Me.btnLoadRosterTypes.Location = New System.Drawing.Point(19, 13)
        Me.btnLoadRosterTypes.Name = CStr(GetResourceString(664570))
        Me.btnLoadRosterTypes.OverrideButtonColours = False
        Me.btnLoadRosterTypes.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnLoadRosterTypes.Size = New System.Drawing.Size(213, 33)
        Me.btnLoadRosterTypes.Style = NewButton.NewButtonStyle.ADD
        Me.btnLoadRosterTypes.TabIndex = 40
        Me.btnLoadRosterTypes.Text = CStr(GetResourceString(664610))
        Me.btnLoadRosterTypes.UseVisualStyleBackColor = False
        Me.btnLoadRosterTypes.VeryRound = False
        '
        'pnlCredentialsbutton
        '
        Me.pnlCredentialsbutton.BackColor = System.Drawing.Color.White
        Me.pnlCredentialsbutton.Controls.Add(Me.btnCancel)
        Me.pnlCredentialsbutton.Controls.Add(Me.btnDone)
        Me.pnlCredentialsbutton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCredentialsbutton.Location = New System.Drawing.Point(3, 585)
        Me.pnlCredentialsbutton.Name = StringTable.StringTable.GetMessageText(664648)
        Me.pnlCredentialsbutton.Size = New System.Drawing.Size(1116, 46)
        Me.pnlCredentialsbutton.TabIndex = 3
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Highlight = False
        Me.btnCancel.InvertBorder = False
        Me.btnCancel.Location = New System.Drawing.Point(850, 6)
        Me.btnCancel.Name = CStr(GetResourceString(210870))
        Me.btnCancel.OverrideButtonColours = False
        Me.btnCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnCancel.Size = New System.Drawing.Size(115, 33)
        Me.btnCancel.Style = NewButton.NewButtonStyle.DELETE
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = CStr(GetResourceString(35228))
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.VeryRound = False
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.FlatAppearance.BorderSize = 0
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDone.Font = New System.Drawing.Font(CStr(GetResourceString(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnDone.Highlight = False
        Me.btnDone.InvertBorder = False
        Me.btnDone.Location = New System.Drawing.Point(984, 6)
        Me.btnDone.Name = CStr(GetResourceString(214648))
        Me.btnDone.OverrideButtonColours = False
        Me.btnDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnDone.Size = New System.Drawing.Size(115, 33)
        Me.btnDone.Style = NewButton.NewButtonStyle.SAVE
        Me.btnDone.TabIndex = 0
        Me.btnDone.Text = CStr(GetResourceString(210676))
        Me.btnDone.UseVisualStyleBackColor = False
        Me.btnDone.VeryRound = False
        '
        'TitleBar
        '
        Me.TitleBar.BackColor = System.Drawing.Color.White
        Me.TitleBar.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.TitleBar.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.TitleBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleBar.HighlightColor = System.Drawing.Color.DarkGray
        Me.TitleBar.HighlightOnClick = True
        Me.TitleBar.Icon = CType(resources.GetObject(CStr(GetResourceString(664692))), System.Drawing.Image)
        Me.TitleBar.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.TitleBar.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.TitleBar.Location = New System.Drawing.Point(3, 3)
        Me.TitleBar.Name = CStr(GetResourceString(664722))
        Me.TitleBar.Resizable = True
        Me.TitleBar.RoundedCorners = True
        Me.TitleBar.Size = New System.Drawing.Size(1116, 96)
        Me.TitleBar.TabIndex = 1
        Me.TitleBar.Text = CStr(GetResourceString(664742))
        Me.TitleBar.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.TitleBar.TitleVisible = True
        '
        'frmLorvoNoConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1122, 634)
        Me.Controls.Add(Me.tcMain)
        Me.Controls.Add(Me.TitleBar)
        Me.Controls.Add(Me.pnlCredentialsbutton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = CStr(GetResourceString(664798))
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = CStr(GetResourceString(664742))
        Me.tcMain.ResumeLayout(False)
        Me.tpDomeCredentials.ResumeLayout(False)
        Me.splitterCredentials.Panel1.ResumeLayout(False)
        Me.splitterCredentials.Panel1.PerformLayout()
        Me.splitterCredentials.Panel2.ResumeLayout(False)
        Me.splitterCredentials.Panel2.PerformLayout()
        CType(Me.splitterCredentials, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitterCredentials.ResumeLayout(False)
        Me.nckInsertBreaks.ResumeLayout(False)
        Me.nckInsertBreaks.PerformLayout()
        CType(Me.nudBreakLonger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBreakMins, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSiteMapping.ResumeLayout(False)
        CType(Me.grdSiteMappings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.tpStaffMapping.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdBridaToStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.grdSSStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlSite.ResumeLayout(False)
        Me.pnlSite.PerformLayout()
        Me.tpRoleMappings.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.pnlCredentialsbutton.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
