' Lays out a borderless form holding a five-page tab control, a top title bar, and a bottom panel
' with a progress bar, progress label and close button. Control names, texts, fonts and grid
' styles come from GetIndexedValue or StringTable.GetMessageText lookups. Containers suspend
' layout before children are added and resume afterwards, so changes to nesting must touch both
' blocks.
Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSimpleSalonIntegration))
        Me.tcSSConfig = New System.Windows.Forms.TabControl()
        Me.tpSiteMapping = New System.Windows.Forms.TabPage()
        Me.grdExtIntSiteMappings = New NewFlexGrid()
        Me.pnlConfigButtons = New System.Windows.Forms.Panel()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.chkUseDomeCred = New NewGroupCheck()
        Me.NewLabel4 = New NewLabel()
        Me.txtDomeUsername = New NewTextBox()
        Me.txtDomeId = New NewTextBox()
        Me.NewLabel5 = New NewLabel()
        Me.NewLabel3 = New NewLabel()
        Me.cboSiteMappingsiteList = New NewCombo()
        Me.NewLabel2 = New NewLabel()
        Me.pnlconfig = New System.Windows.Forms.Panel()
        Me.chkIgnoreopsWithBlankNames = New NewCheckBox()
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators = New NewCheckBox()
        Me.chkCreateShiftForUnknownStaffasUnassignedShift = New NewCheckBox()
        Me.NewLabel16 = New NewLabel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.btnRefreshsiteMapingList = New NewButton()
        Me.btnSaveConfig = New NewButton()
        Me.btnValidate = New NewButton()
        Me.chkEnable = New NewCheckBox()
        Me.tpEmployeeMappings = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grdBridaToStaff = New NewFlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnMatchSelected = New NewButton()
        Me.chkManualMatch = New NewCheckBox()
        Me.NewLabel17 = New NewLabel()
        Me.txtWlSearch = New NewTextBox()
        Me.NewLabel6 = New NewLabel()
        Me.grdExtIntStaff = New NewFlexGrid()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.NewLabel15 = New NewLabel()
        Me.txtssSearch = New NewTextBox()
        Me.NewLabel7 = New NewLabel()
        Me.pnlSite = New System.Windows.Forms.Panel()
        Me.btnClearMatches = New NewButton()
        Me.chkMatchPartial = New NewCheckBox()
        Me.btnSaveMatches = New NewButton()
        Me.chkHideMatched = New NewCheckBox()
        Me.btnMatch = New NewButton()
        Me.btnLoadStaffGrids = New NewButton()
        Me.cboStaffMappingSiteList = New NewCombo()
        Me.NewLabel1 = New NewLabel()
        Me.tpRosterTypeToRole = New System.Windows.Forms.TabPage()
        Me.fpRosterTypes = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.btnSaveRosterTypesMApping = New NewButton()
        Me.NewLabel13 = New NewLabel()
        Me.btnLoadRosterTypes = New NewButton()
        Me.cboRosterTypeSitesList = New NewCombo()
        Me.NewLabel14 = New NewLabel()
        Me.tpRosterPreview = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.grdExternalRoster = New NewFlexGrid()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.NewLabel10 = New NewLabel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnloadroster = New NewButton()
        Me.dtRosterstartDate = New NewDateTimePicker()
        Me.btnLoadRosterList = New NewButton()
        Me.NewLabel9 = New NewLabel()
        Me.cboRosterSiteList = New NewCombo()
        Me.NewLabel8 = New NewLabel()
        Me.tpLiists = New System.Windows.Forms.TabPage()
        Me.NewFlexGrid1 = New NewFlexGrid()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.cboListsSiteList = New NewCombo()
        Me.NewLabel12 = New NewLabel()
        Me.btnLoadLists = New NewButton()
        Me.cboSSListTypes = New NewCombo()
        Me.NewLabel11 = New NewLabel()
        Me.pnlbottTpSiteMapping = New System.Windows.Forms.Panel()
        Me.lblprogress = New NewLabel()
        Me.pbload = New NewProgressBar()
        Me.btnClose = New NewButton()
        Me.TitleBar = New NewTitleBar()
        Me.txtDomePassword = New NewTextBox()
        Me.tcSSConfig.SuspendLayout()
        Me.tpSiteMapping.SuspendLayout()
        CType(Me.grdExtIntSiteMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlConfigButtons.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.chkUseDomeCred.SuspendLayout()
        Me.pnlconfig.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.tpEmployeeMappings.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdBridaToStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.grdExtIntStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.pnlSite.SuspendLayout()
        Me.tpRosterTypeToRole.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.tpRosterPreview.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.grdExternalRoster, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.tpLiists.SuspendLayout()
        CType(Me.NewFlexGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.pnlbottTpSiteMapping.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcSSConfig
        '
        Me.tcSSConfig.Controls.Add(Me.tpSiteMapping)
        Me.tcSSConfig.Controls.Add(Me.tpEmployeeMappings)
        Me.tcSSConfig.Controls.Add(Me.tpRosterTypeToRole)
        Me.tcSSConfig.Controls.Add(Me.tpRosterPreview)
        Me.tcSSConfig.Controls.Add(Me.tpLiists)
        Me.tcSSConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcSSConfig.Font = New System.Drawing.Font(CStr(GetIndexedValue(213860)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.tcSSConfig.Location = New System.Drawing.Point(3, 99)
        Me.tcSSConfig.Name = CStr(GetIndexedValue(666538))
        Me.tcSSConfig.SelectedIndex = 0
        Me.tcSSConfig.Size = New System.Drawing.Size(1249, 519)
        Me.tcSSConfig.TabIndex = 1
        '
        'tpSiteMapping
        '
        Me.tpSiteMapping.Controls.Add(Me.grdExtIntSiteMappings)
        Me.tpSiteMapping.Controls.Add(Me.pnlConfigButtons)
        Me.tpSiteMapping.Location = New System.Drawing.Point(4, 25)
        Me.tpSiteMapping.Name = StringTable.GetMessageText(662242)
        Me.tpSiteMapping.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSiteMapping.Size = New System.Drawing.Size(1241, 490)
        Me.tpSiteMapping.TabIndex = 0
        Me.tpSiteMapping.Text = CStr(GetIndexedValue(666562))
        Me.tpSiteMapping.UseVisualStyleBackColor = True
        '
        'grdExtIntSiteMappings
        '
        Me.grdExtIntSiteMappings.BackColor = System.Drawing.Color.White
        Me.grdExtIntSiteMappings.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdExtIntSiteMappings.ColumnInfo = CStr(GetIndexedValue(443526))
        Me.grdExtIntSiteMappings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdExtIntSiteMappings.Font = New System.Drawing.Font(CStr(GetIndexedValue(213860)), 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdExtIntSiteMappings.Location = New System.Drawing.Point(3, 310)
        Me.grdExtIntSiteMappings.Name = CStr(GetIndexedValue(666590))
        Me.grdExtIntSiteMappings.Rows.DefaultSize = 22
        Me.grdExtIntSiteMappings.Rows.MinSize = 35
        Me.grdExtIntSiteMappings.Size = New System.Drawing.Size(1235, 177)
        Me.grdExtIntSiteMappings.StyleInfo = resources.GetString(CStr(GetIndexedValue(666636)))
        Me.grdExtIntSiteMappings.TabIndex = 0
        Me.grdExtIntSiteMappings.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdExtIntSiteMappings.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'pnlConfigButtons
        '
        Me.pnlConfigButtons.BackColor = System.Drawing.Color.White
        Me.pnlConfigButtons.Controls.Add(Me.SplitContainer3)
        Me.pnlConfigButtons.Controls.Add(Me.Panel8)
        Me.pnlConfigButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlConfigButtons.Location = New System.Drawing.Point(3, 3)
        Me.pnlConfigButtons.Name = StringTable.GetMessageText(666702)
        Me.pnlConfigButtons.Size = New System.Drawing.Size(1235, 307)
        Me.pnlConfigButtons.TabIndex = 1
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = CStr(GetIndexedValue(324074))
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.chkUseDomeCred)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.pnlconfig)
        Me.SplitContainer3.Size = New System.Drawing.Size(1235, 259)
        Me.SplitContainer3.SplitterDistance = 751
        Me.SplitContainer3.TabIndex = 36
        '
        'chkUseDomeCred
        '
        Me.chkUseDomeCred.Controls.Add(Me.txtDomePassword)
        Me.chkUseDomeCred.Controls.Add(Me.NewLabel4)
        Me.chkUseDomeCred.Controls.Add(Me.txtDomeUsername)
        Me.chkUseDomeCred.Controls.Add(Me.txtDomeId)
        Me.chkUseDomeCred.Controls.Add(Me.NewLabel5)
        Me.chkUseDomeCred.Controls.Add(Me.NewLabel3)
        Me.chkUseDomeCred.Controls.Add(Me.cboSiteMappingsiteList)
        Me.chkUseDomeCred.Controls.Add(Me.NewLabel2)
        Me.chkUseDomeCred.Font = New System.Drawing.Font(CStr(GetIndexedValue(213860)), 8.25!)
        Me.chkUseDomeCred.HideContainer = False
        Me.chkUseDomeCred.Location = New System.Drawing.Point(4, 9)
        Me.chkUseDomeCred.Margin = New System.Windows.Forms.Padding(4)
        Me.chkUseDomeCred.Name = CStr(GetIndexedValue(666738))
        Me.chkUseDomeCred.Size = New System.Drawing.Size(731, 230)
        Me.chkUseDomeCred.TabIndex = 34
        Me.chkUseDomeCred.Text = CStr(GetIndexedValue(666770))
        '
        'NewLabel4
        '
        Me.NewLabel4.AutoSize = True
        Me.NewLabel4.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel4.Location = New System.Drawing.Point(15, 155)
        Me.NewLabel4.Name = CStr(GetIndexedValue(636398))
        Me.NewLabel4.Size = New System.Drawing.Size(182, 18)
        Me.NewLabel4.TabIndex = 35
        Me.NewLabel4.Text = CStr(GetIndexedValue(666860))
        '
        'txtDomeUsername
        '
        Me.txtDomeUsername.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDomeUsername.EditMaskActual = Nothing
        Me.txtDomeUsername.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtDomeUsername.HintText = ""
        Me.txtDomeUsername.Location = New System.Drawing.Point(209, 146)
        Me.txtDomeUsername.Multiline = True
        Me.txtDomeUsername.MultilineNewLook = False
        Me.txtDomeUsername.Name = CStr(GetIndexedValue(666912))
        Me.txtDomeUsername.ReadOnly = True
        Me.txtDomeUsername.ReadOnlyNewLook = False
        Me.txtDomeUsername.Size = New System.Drawing.Size(158, 33)
        Me.txtDomeUsername.TabIndex = 36
        Me.txtDomeUsername.TabStop = False
        Me.txtDomeUsername.UsePasswordChar = False
        '
        'txtDomeId
        '
        Me.txtDomeId.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDomeId.EditMaskActual = Nothing
        Me.txtDomeId.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtDomeId.HintText = ""
        Me.txtDomeId.Location = New System.Drawing.Point(356, 97)
        Me.txtDomeId.Multiline = True
        Me.txtDomeId.MultilineNewLook = False
        Me.txtDomeId.Name = StringTable.GetMessageText(666946)
        Me.txtDomeId.ReadOnly = True
        Me.txtDomeId.ReadOnlyNewLook = False
        Me.txtDomeId.Size = New System.Drawing.Size(158, 33)
        Me.txtDomeId.TabIndex = 35
        Me.txtDomeId.TabStop = False
        Me.txtDomeId.UsePasswordChar = False
        '
        'NewLabel5
        '
        Me.NewLabel5.AutoSize = True
        Me.NewLabel5.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel5.Location = New System.Drawing.Point(15, 194)
        Me.NewLabel5.Name = StringTable.GetMessageText(636308)
        Me.NewLabel5.Size = New System.Drawing.Size(180, 18)
        Me.NewLabel5.TabIndex = 37
        Me.NewLabel5.Text = StringTable.GetMessageText(666968)
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(15, 106)
        Me.NewLabel3.Name = CStr(GetIndexedValue(631554))
        Me.NewLabel3.Size = New System.Drawing.Size(332, 18)
        Me.NewLabel3.TabIndex = 10
        Me.NewLabel3.Text = CStr(GetIndexedValue(667020))
        '
        'cboSiteMappingsiteList
        '
        Me.cboSiteMappingsiteList.CheckBoxes = False
        Me.cboSiteMappingsiteList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSiteMappingsiteList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboSiteMappingsiteList.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboSiteMappingsiteList.ForceAtLeastOneCheck = False
        Me.cboSiteMappingsiteList.ForceRounded = False
        Me.cboSiteMappingsiteList.FormattingEnabled = True
        Me.cboSiteMappingsiteList.Highlight = False
        Me.cboSiteMappingsiteList.InvertBorder = False
        Me.cboSiteMappingsiteList.Location = New System.Drawing.Point(18, 61)
        Me.cboSiteMappingsiteList.Name = CStr(GetIndexedValue(667122))
        Me.cboSiteMappingsiteList.PopupThreshold = 0
        Me.cboSiteMappingsiteList.Size = New System.Drawing.Size(404, 30)
        Me.cboSiteMappingsiteList.Style = NewCombo.NewComboStyle.NORMAL
        Me.cboSiteMappingsiteList.TabIndex = 9
        Me.cboSiteMappingsiteList.TextDisplayPrefix = ""
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(15, 39)
        Me.NewLabel2.Name = CStr(GetIndexedValue(221648))
        Me.NewLabel2.Size = New System.Drawing.Size(579, 18)
        Me.NewLabel2.TabIndex = 8
        Me.NewLabel2.Text = CStr(GetIndexedValue(667170))
        '
        'pnlconfig
        '
        Me.pnlconfig.Controls.Add(Me.chkIgnoreopsWithBlankNames)
        Me.pnlconfig.Controls.Add(Me.chkKeepExistingShiftsforNonSimpleSalonOperators)
        Me.pnlconfig.Controls.Add(Me.chkCreateShiftForUnknownStaffasUnassignedShift)
        Me.pnlconfig.Controls.Add(Me.NewLabel16)
        Me.pnlconfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlconfig.Location = New System.Drawing.Point(0, 0)
        Me.pnlconfig.Name = CStr(GetIndexedValue(667338))
        Me.pnlconfig.Size = New System.Drawing.Size(480, 259)
        Me.pnlconfig.TabIndex = 0
        '
        'chkIgnoreopsWithBlankNames
        '
        Me.chkIgnoreopsWithBlankNames.AutoSize = True
        Me.chkIgnoreopsWithBlankNames.BackColor = System.Drawing.Color.Transparent
        Me.chkIgnoreopsWithBlankNames.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkIgnoreopsWithBlankNames.ForeColor = System.Drawing.Color.Transparent
        Me.chkIgnoreopsWithBlankNames.Highlight = False
        Me.chkIgnoreopsWithBlankNames.Location = New System.Drawing.Point(16, 149)
        Me.chkIgnoreopsWithBlankNames.Name = CStr(GetIndexedValue(661534))
        Me.chkIgnoreopsWithBlankNames.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkIgnoreopsWithBlankNames.Size = New System.Drawing.Size(399, 33)
        Me.chkIgnoreopsWithBlankNames.TabIndex = 39
        Me.chkIgnoreopsWithBlankNames.Text = StringTable.GetMessageText(667360)
        Me.chkIgnoreopsWithBlankNames.UseVisualStyleBackColor = False
        '
        'chkKeepExistingShiftsforNonSimpleSalonOperators
        '
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.AutoSize = True
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.BackColor = System.Drawing.Color.Transparent
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.ForeColor = System.Drawing.Color.Transparent
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Highlight = False
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Location = New System.Drawing.Point(16, 100)
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Name = CStr(GetIndexedValue(661750))
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Size = New System.Drawing.Size(409, 33)
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.TabIndex = 38
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.Text = CStr(GetIndexedValue(661848))
        Me.chkKeepExistingShiftsforNonSimpleSalonOperators.UseVisualStyleBackColor = False
        '
        'chkCreateShiftForUnknownStaffasUnassignedShift
        '
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.AutoSize = True
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.BackColor = System.Drawing.Color.Transparent
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.ForeColor = System.Drawing.Color.Transparent
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Highlight = False
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Location = New System.Drawing.Point(16, 48)
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Name = CStr(GetIndexedValue(662042))
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Size = New System.Drawing.Size(405, 33)
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.TabIndex = 36
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.Text = CStr(GetIndexedValue(662138))
        Me.chkCreateShiftForUnknownStaffasUnassignedShift.UseVisualStyleBackColor = False
        '
        'NewLabel16
        '
        Me.NewLabel16.AutoSize = True
        Me.NewLabel16.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel16.Location = New System.Drawing.Point(3, 9)
        Me.NewLabel16.Name = CStr(GetIndexedValue(661954))
        Me.NewLabel16.Size = New System.Drawing.Size(234, 18)
        Me.NewLabel16.TabIndex = 11
        Me.NewLabel16.Text = CStr(GetIndexedValue(661978))
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.btnRefreshsiteMapingList)
        Me.Panel8.Controls.Add(Me.btnSaveConfig)
        Me.Panel8.Controls.Add(Me.btnValidate)
        Me.Panel8.Controls.Add(Me.chkEnable)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel8.Location = New System.Drawing.Point(0, 259)
        Me.Panel8.Name = CStr(GetIndexedValue(410382))
        Me.Panel8.Size = New System.Drawing.Size(1235, 48)
        Me.Panel8.TabIndex = 37
        '
        'btnRefreshsiteMapingList
        '
        Me.btnRefreshsiteMapingList.FlatAppearance.BorderSize = 0
        Me.btnRefreshsiteMapingList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefreshsiteMapingList.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnRefreshsiteMapingList.Highlight = False
        Me.btnRefreshsiteMapingList.InvertBorder = False
        Me.btnRefreshsiteMapingList.Location = New System.Drawing.Point(224, 7)
        Me.btnRefreshsiteMapingList.Name = CStr(GetIndexedValue(667460))
        Me.btnRefreshsiteMapingList.OverrideButtonColours = False
        Me.btnRefreshsiteMapingList.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnRefreshsiteMapingList.Size = New System.Drawing.Size(115, 33)
        Me.btnRefreshsiteMapingList.Style = NewButton.NewButtonStyle.ADD
        Me.btnRefreshsiteMapingList.TabIndex = 34
        Me.btnRefreshsiteMapingList.Text = StringTable.GetMessageText(667512)
        Me.btnRefreshsiteMapingList.UseVisualStyleBackColor = False
        Me.btnRefreshsiteMapingList.VeryRound = False
        '
        'btnSaveConfig
        '
        Me.btnSaveConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveConfig.Enabled = False
        Me.btnSaveConfig.FlatAppearance.BorderSize = 0
        Me.btnSaveConfig.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveConfig.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnSaveConfig.Highlight = True
        Me.btnSaveConfig.InvertBorder = True
        Me.btnSaveConfig.Location = New System.Drawing.Point(1106, 7)
        Me.btnSaveConfig.Name = StringTable.GetMessageText(667534)
        Me.btnSaveConfig.OverrideButtonColours = False
        Me.btnSaveConfig.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnSaveConfig.Size = New System.Drawing.Size(115, 33)
        Me.btnSaveConfig.Style = NewButton.NewButtonStyle.SAVE
        Me.btnSaveConfig.TabIndex = 32
        Me.btnSaveConfig.Text = StringTable.GetMessageText(663950)
        Me.btnSaveConfig.UseVisualStyleBackColor = False
        Me.btnSaveConfig.VeryRound = False
        '
        'btnValidate
        '
        Me.btnValidate.FlatAppearance.BorderSize = 0
        Me.btnValidate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnValidate.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnValidate.Highlight = False
        Me.btnValidate.InvertBorder = False
        Me.btnValidate.Location = New System.Drawing.Point(360, 7)
        Me.btnValidate.Name = CStr(GetIndexedValue(667564))
        Me.btnValidate.OverrideButtonColours = False
        Me.btnValidate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnValidate.Size = New System.Drawing.Size(115, 33)
        Me.btnValidate.Style = NewButton.NewButtonStyle.ADD
        Me.btnValidate.TabIndex = 33
        Me.btnValidate.Text = CStr(GetIndexedValue(667590))
        Me.btnValidate.UseVisualStyleBackColor = False
        Me.btnValidate.VeryRound = False
        '
        'chkEnable
        '
        Me.chkEnable.AutoSize = True
        Me.chkEnable.BackColor = System.Drawing.Color.Transparent
        Me.chkEnable.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkEnable.ForeColor = System.Drawing.Color.Transparent
        Me.chkEnable.Highlight = False
        Me.chkEnable.Location = New System.Drawing.Point(16, 7)
        Me.chkEnable.Name = CStr(GetIndexedValue(667610))
        Me.chkEnable.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkEnable.Size = New System.Drawing.Size(171, 33)
        Me.chkEnable.TabIndex = 35
        Me.chkEnable.Text = StringTable.GetMessageText(667632)
        Me.chkEnable.UseVisualStyleBackColor = False
        '
        'tpEmployeeMappings
        '
        Me.tpEmployeeMappings.Controls.Add(Me.SplitContainer1)
        Me.tpEmployeeMappings.Controls.Add(Me.pnlSite)
        Me.tpEmployeeMappings.Location = New System.Drawing.Point(4, 25)
        Me.tpEmployeeMappings.Name = CStr(GetIndexedValue(667672))
        Me.tpEmployeeMappings.Padding = New System.Windows.Forms.Padding(3)
        Me.tpEmployeeMappings.Size = New System.Drawing.Size(1241, 490)
        Me.tpEmployeeMappings.TabIndex = 1
        Me.tpEmployeeMappings.Text = CStr(GetIndexedValue(667712))
        Me.tpEmployeeMappings.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 109)
        Me.SplitContainer1.Name = CStr(GetIndexedValue(306758))
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdBridaToStaff)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grdExtIntStaff)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1235, 378)
        Me.SplitContainer1.SplitterDistance = 695
        Me.SplitContainer1.TabIndex = 2
        '
        'grdBridaToStaff
        '
        Me.grdBridaToStaff.BackColor = System.Drawing.Color.White
        Me.grdBridaToStaff.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdBridaToStaff.ColumnInfo = CStr(GetIndexedValue(443526))
        Me.grdBridaToStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdBridaToStaff.Font = New System.Drawing.Font(CStr(GetIndexedValue(213860)), 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdBridaToStaff.Location = New System.Drawing.Point(0, 75)
        Me.grdBridaToStaff.Name = StringTable.GetMessageText(662888)
        Me.grdBridaToStaff.Rows.DefaultSize = 22
        Me.grdBridaToStaff.Rows.MinSize = 35
        Me.grdBridaToStaff.Size = New System.Drawing.Size(695, 303)
        Me.grdBridaToStaff.StyleInfo = resources.GetString(CStr(GetIndexedValue(662924)))
        Me.grdBridaToStaff.TabIndex = 1
        Me.grdBridaToStaff.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdBridaToStaff.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.btnMatchSelected)
        Me.Panel1.Controls.Add(Me.chkManualMatch)
        Me.Panel1.Controls.Add(Me.NewLabel17)
        Me.Panel1.Controls.Add(Me.txtWlSearch)
        Me.Panel1.Controls.Add(Me.NewLabel6)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = CStr(GetIndexedValue(305958))
        Me.Panel1.Size = New System.Drawing.Size(695, 75)
        Me.Panel1.TabIndex = 0
        '
        'btnMatchSelected
        '
        Me.btnMatchSelected.Enabled = False
        Me.btnMatchSelected.FlatAppearance.BorderSize = 0
        Me.btnMatchSelected.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMatchSelected.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnMatchSelected.Highlight = False
        Me.btnMatchSelected.InvertBorder = False
        Me.btnMatchSelected.Location = New System.Drawing.Point(455, 39)
        Me.btnMatchSelected.Name = CStr(GetIndexedValue(662980))
        Me.btnMatchSelected.OverrideButtonColours = False
        Me.btnMatchSelected.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnMatchSelected.Size = New System.Drawing.Size(115, 33)
        Me.btnMatchSelected.Style = NewButton.NewButtonStyle.ADD
        Me.btnMatchSelected.TabIndex = 36
        Me.btnMatchSelected.Text = StringTable.GetMessageText(663016)
        Me.btnMatchSelected.UseVisualStyleBackColor = False
        Me.btnMatchSelected.VeryRound = False
        '
        'chkManualMatch
        '
        Me.chkManualMatch.AutoSize = True
        Me.chkManualMatch.BackColor = System.Drawing.Color.Transparent
        Me.chkManualMatch.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkManualMatch.ForeColor = System.Drawing.Color.Transparent
        Me.chkManualMatch.Highlight = False
        Me.chkManualMatch.Location = New System.Drawing.Point(203, 39)
        Me.chkManualMatch.Name = CStr(GetIndexedValue(663030))
        Me.chkManualMatch.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkManualMatch.Size = New System.Drawing.Size(218, 33)
        Me.chkManualMatch.TabIndex = 7
        Me.chkManualMatch.Text = CStr(GetIndexedValue(663062))
        Me.chkManualMatch.UseVisualStyleBackColor = False
        '
        'NewLabel17
        '
        Me.NewLabel17.AutoSize = True
        Me.NewLabel17.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel17.Location = New System.Drawing.Point(200, 15)
        Me.NewLabel17.Name = StringTable.GetMessageText(663110)
        Me.NewLabel17.Size = New System.Drawing.Size(45, 18)
        Me.NewLabel17.TabIndex = 6
        Me.NewLabel17.Text = CStr(GetIndexedValue(371920))
        '
        'txtWlSearch
        '
        Me.txtWlSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtWlSearch.EditMaskActual = Nothing
        Me.txtWlSearch.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtWlSearch.HintText = ""
        Me.txtWlSearch.Location = New System.Drawing.Point(251, 9)
        Me.txtWlSearch.Multiline = True
        Me.txtWlSearch.MultilineNewLook = False
        Me.txtWlSearch.Name = CStr(GetIndexedValue(663134))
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
        Me.NewLabel6.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel6.Location = New System.Drawing.Point(3, 15)
        Me.NewLabel6.Name = StringTable.GetMessageText(636206)
        Me.NewLabel6.Size = New System.Drawing.Size(113, 18)
        Me.NewLabel6.TabIndex = 2
        Me.NewLabel6.Text = StringTable.GetMessageText(663160)
        '
        'grdExtIntStaff
        '
        Me.grdExtIntStaff.BackColor = System.Drawing.Color.White
        Me.grdExtIntStaff.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdExtIntStaff.ColumnInfo = CStr(GetIndexedValue(443526))
        Me.grdExtIntStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdExtIntStaff.Font = New System.Drawing.Font(CStr(GetIndexedValue(213860)), 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdExtIntStaff.Location = New System.Drawing.Point(0, 75)
        Me.grdExtIntStaff.Name = StringTable.GetMessageText(667786)
        Me.grdExtIntStaff.Rows.DefaultSize = 22
        Me.grdExtIntStaff.Rows.MinSize = 35
        Me.grdExtIntStaff.Size = New System.Drawing.Size(536, 303)
        Me.grdExtIntStaff.StyleInfo = resources.GetString(CStr(GetIndexedValue(667818)))
        Me.grdExtIntStaff.TabIndex = 2
        Me.grdExtIntStaff.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdExtIntStaff.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.NewLabel15)
        Me.Panel2.Controls.Add(Me.txtssSearch)
        Me.Panel2.Controls.Add(Me.NewLabel7)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = CStr(GetIndexedValue(307684))
        Me.Panel2.Size = New System.Drawing.Size(536, 75)
        Me.Panel2.TabIndex = 1
        '
        'NewLabel15
        '
        Me.NewLabel15.AutoSize = True
        Me.NewLabel15.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel15.Location = New System.Drawing.Point(246, 15)
        Me.NewLabel15.Name = CStr(GetIndexedValue(663260))
        Me.NewLabel15.Size = New System.Drawing.Size(45, 18)
        Me.NewLabel15.TabIndex = 4
        Me.NewLabel15.Text = StringTable.GetMessageText(371920)
        '
        'txtssSearch
        '
        Me.txtssSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtssSearch.EditMaskActual = Nothing
        Me.txtssSearch.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtssSearch.HintText = ""
        Me.txtssSearch.Location = New System.Drawing.Point(297, 9)
        Me.txtssSearch.Multiline = True
        Me.txtssSearch.MultilineNewLook = False
        Me.txtssSearch.Name = StringTable.GetMessageText(663284)
        Me.txtssSearch.ReadOnly = True
        Me.txtssSearch.ReadOnlyNewLook = False
        Me.txtssSearch.Size = New System.Drawing.Size(158, 33)
        Me.txtssSearch.TabIndex = 3
        Me.txtssSearch.TabStop = False
        Me.txtssSearch.UsePasswordChar = False
        '
        'NewLabel7
        '
        Me.NewLabel7.AutoSize = True
        Me.NewLabel7.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel7.Location = New System.Drawing.Point(3, 15)
        Me.NewLabel7.Name = CStr(GetIndexedValue(636184))
        Me.NewLabel7.Size = New System.Drawing.Size(157, 18)
        Me.NewLabel7.TabIndex = 2
        Me.NewLabel7.Text = StringTable.GetMessageText(667870)
        '
        'pnlSite
        '
        Me.pnlSite.BackColor = System.Drawing.Color.White
        Me.pnlSite.Controls.Add(Me.btnClearMatches)
        Me.pnlSite.Controls.Add(Me.chkMatchPartial)
        Me.pnlSite.Controls.Add(Me.btnSaveMatches)
        Me.pnlSite.Controls.Add(Me.chkHideMatched)
        Me.pnlSite.Controls.Add(Me.btnMatch)
        Me.pnlSite.Controls.Add(Me.btnLoadStaffGrids)
        Me.pnlSite.Controls.Add(Me.cboStaffMappingSiteList)
        Me.pnlSite.Controls.Add(Me.NewLabel1)
        Me.pnlSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSite.Location = New System.Drawing.Point(3, 3)
        Me.pnlSite.Name = CStr(GetIndexedValue(663350))
        Me.pnlSite.Size = New System.Drawing.Size(1235, 106)
        Me.pnlSite.TabIndex = 0
        '
        'btnClearMatches
        '
        Me.btnClearMatches.FlatAppearance.BorderSize = 0
        Me.btnClearMatches.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearMatches.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnClearMatches.Highlight = False
        Me.btnClearMatches.InvertBorder = False
        Me.btnClearMatches.Location = New System.Drawing.Point(556, 31)
        Me.btnClearMatches.Name = CStr(GetIndexedValue(663676))
        Me.btnClearMatches.OverrideButtonColours = False
        Me.btnClearMatches.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnClearMatches.Size = New System.Drawing.Size(154, 33)
        Me.btnClearMatches.Style = NewButton.NewButtonStyle.DELETE
        Me.btnClearMatches.TabIndex = 39
        Me.btnClearMatches.Text = CStr(GetIndexedValue(663710))
        Me.btnClearMatches.UseVisualStyleBackColor = False
        Me.btnClearMatches.VeryRound = False
        '
        'chkMatchPartial
        '
        Me.chkMatchPartial.AutoSize = True
        Me.chkMatchPartial.BackColor = System.Drawing.Color.Transparent
        Me.chkMatchPartial.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkMatchPartial.ForeColor = System.Drawing.Color.Transparent
        Me.chkMatchPartial.Highlight = False
        Me.chkMatchPartial.Location = New System.Drawing.Point(401, 67)
        Me.chkMatchPartial.Name = CStr(GetIndexedValue(663740))
        Me.chkMatchPartial.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkMatchPartial.Size = New System.Drawing.Size(548, 33)
        Me.chkMatchPartial.TabIndex = 38
        Me.chkMatchPartial.Text = StringTable.GetMessageText(663774)
        Me.chkMatchPartial.UseVisualStyleBackColor = False
        '
        'btnSaveMatches
        '
        Me.btnSaveMatches.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveMatches.Enabled = False
        Me.btnSaveMatches.FlatAppearance.BorderSize = 0
        Me.btnSaveMatches.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveMatches.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnSaveMatches.Highlight = True
        Me.btnSaveMatches.InvertBorder = True
        Me.btnSaveMatches.Location = New System.Drawing.Point(1117, 31)
        Me.btnSaveMatches.Name = CStr(GetIndexedValue(663918))
        Me.btnSaveMatches.OverrideButtonColours = False
        Me.btnSaveMatches.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnSaveMatches.Size = New System.Drawing.Size(115, 33)
        Me.btnSaveMatches.Style = NewButton.NewButtonStyle.SAVE
        Me.btnSaveMatches.TabIndex = 37
        Me.btnSaveMatches.Text = StringTable.GetMessageText(663950)
        Me.btnSaveMatches.UseVisualStyleBackColor = False
        Me.btnSaveMatches.VeryRound = False
        '
        'chkHideMatched
        '
        Me.chkHideMatched.AutoSize = True
        Me.chkHideMatched.BackColor = System.Drawing.Color.Transparent
        Me.chkHideMatched.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkHideMatched.ForeColor = System.Drawing.Color.Transparent
        Me.chkHideMatched.Highlight = False
        Me.chkHideMatched.Location = New System.Drawing.Point(21, 70)
        Me.chkHideMatched.Name = CStr(GetIndexedValue(663962))
        Me.chkHideMatched.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkHideMatched.Size = New System.Drawing.Size(178, 33)
        Me.chkHideMatched.TabIndex = 36
        Me.chkHideMatched.Text = StringTable.GetMessageText(663994)
        Me.chkHideMatched.UseVisualStyleBackColor = False
        '
        'btnMatch
        '
        Me.btnMatch.FlatAppearance.BorderSize = 0
        Me.btnMatch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMatch.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnMatch.Highlight = False
        Me.btnMatch.InvertBorder = False
        Me.btnMatch.Location = New System.Drawing.Point(401, 31)
        Me.btnMatch.Name = CStr(GetIndexedValue(664034))
        Me.btnMatch.OverrideButtonColours = False
        Me.btnMatch.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnMatch.Size = New System.Drawing.Size(115, 33)
        Me.btnMatch.Style = NewButton.NewButtonStyle.ADD
        Me.btnMatch.TabIndex = 35
        Me.btnMatch.Text = CStr(GetIndexedValue(664054))
        Me.btnMatch.UseVisualStyleBackColor = False
        Me.btnMatch.VeryRound = False
        '
        'btnLoadStaffGrids
        '
        Me.btnLoadStaffGrids.FlatAppearance.BorderSize = 0
        Me.btnLoadStaffGrids.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadStaffGrids.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnLoadStaffGrids.Highlight = False
        Me.btnLoadStaffGrids.InvertBorder = False
        Me.btnLoadStaffGrids.Location = New System.Drawing.Point(251, 31)
        Me.btnLoadStaffGrids.Name = CStr(GetIndexedValue(664080))
        Me.btnLoadStaffGrids.OverrideButtonColours = False
        Me.btnLoadStaffGrids.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnLoadStaffGrids.Size = New System.Drawing.Size(115, 33)
        Me.btnLoadStaffGrids.Style = NewButton.NewButtonStyle.ADD
        Me.btnLoadStaffGrids.TabIndex = 34
        Me.btnLoadStaffGrids.Text = StringTable.GetMessageText(667916)
        Me.btnLoadStaffGrids.UseVisualStyleBackColor = False
        Me.btnLoadStaffGrids.VeryRound = False
        '
        'cboStaffMappingSiteList
        '
        Me.cboStaffMappingSiteList.CheckBoxes = False
        Me.cboStaffMappingSiteList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStaffMappingSiteList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboStaffMappingSiteList.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboStaffMappingSiteList.ForceAtLeastOneCheck = False
        Me.cboStaffMappingSiteList.ForceRounded = False
        Me.cboStaffMappingSiteList.FormattingEnabled = True
        Me.cboStaffMappingSiteList.Highlight = False
        Me.cboStaffMappingSiteList.InvertBorder = False
        Me.cboStaffMappingSiteList.Location = New System.Drawing.Point(21, 34)
        Me.cboStaffMappingSiteList.Name = CStr(GetIndexedValue(667928))
        Me.cboStaffMappingSiteList.PopupThreshold = 0
        Me.cboStaffMappingSiteList.Size = New System.Drawing.Size(200, 30)
        Me.cboStaffMappingSiteList.Style = NewCombo.NewComboStyle.NORMAL
        Me.cboStaffMappingSiteList.TabIndex = 10
        Me.cboStaffMappingSiteList.TextDisplayPrefix = ""
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(18, 13)
        Me.NewLabel1.Name = StringTable.GetMessageText(35434)
        Me.NewLabel1.Size = New System.Drawing.Size(176, 18)
        Me.NewLabel1.TabIndex = 1
        Me.NewLabel1.Text = StringTable.GetMessageText(667978)
        '
        'tpRosterTypeToRole
        '
        Me.tpRosterTypeToRole.Controls.Add(Me.fpRosterTypes)
        Me.tpRosterTypeToRole.Controls.Add(Me.Panel6)
        Me.tpRosterTypeToRole.Location = New System.Drawing.Point(4, 25)
        Me.tpRosterTypeToRole.Name = CStr(GetIndexedValue(668030))
        Me.tpRosterTypeToRole.Size = New System.Drawing.Size(1241, 490)
        Me.tpRosterTypeToRole.TabIndex = 4
        Me.tpRosterTypeToRole.Text = CStr(GetIndexedValue(668070))
        Me.tpRosterTypeToRole.UseVisualStyleBackColor = True
        '
        'fpRosterTypes
        '
        Me.fpRosterTypes.AutoScroll = True
        Me.fpRosterTypes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpRosterTypes.Location = New System.Drawing.Point(0, 147)
        Me.fpRosterTypes.Name = CStr(GetIndexedValue(664204))
        Me.fpRosterTypes.Size = New System.Drawing.Size(1241, 343)
        Me.fpRosterTypes.TabIndex = 2
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.White
        Me.Panel6.Controls.Add(Me.btnSaveRosterTypesMApping)
        Me.Panel6.Controls.Add(Me.NewLabel13)
        Me.Panel6.Controls.Add(Me.btnLoadRosterTypes)
        Me.Panel6.Controls.Add(Me.cboRosterTypeSitesList)
        Me.Panel6.Controls.Add(Me.NewLabel14)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = CStr(GetIndexedValue(411758))
        Me.Panel6.Size = New System.Drawing.Size(1241, 147)
        Me.Panel6.TabIndex = 1
        '
        'btnSaveRosterTypesMApping
        '
        Me.btnSaveRosterTypesMApping.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveRosterTypesMApping.Enabled = False
        Me.btnSaveRosterTypesMApping.FlatAppearance.BorderSize = 0
        Me.btnSaveRosterTypesMApping.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveRosterTypesMApping.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnSaveRosterTypesMApping.Highlight = True
        Me.btnSaveRosterTypesMApping.InvertBorder = True
        Me.btnSaveRosterTypesMApping.Location = New System.Drawing.Point(1111, 35)
        Me.btnSaveRosterTypesMApping.Name = CStr(GetIndexedValue(664258))
        Me.btnSaveRosterTypesMApping.OverrideButtonColours = False
        Me.btnSaveRosterTypesMApping.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnSaveRosterTypesMApping.Size = New System.Drawing.Size(115, 33)
        Me.btnSaveRosterTypesMApping.Style = NewButton.NewButtonStyle.SAVE
        Me.btnSaveRosterTypesMApping.TabIndex = 42
        Me.btnSaveRosterTypesMApping.Text = CStr(GetIndexedValue(663950))
        Me.btnSaveRosterTypesMApping.UseVisualStyleBackColor = False
        Me.btnSaveRosterTypesMApping.VeryRound = False
        '
        'NewLabel13
        '
        Me.NewLabel13.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel13.Location = New System.Drawing.Point(16, 87)
        Me.NewLabel13.Name = CStr(GetIndexedValue(664312))
        Me.NewLabel13.Size = New System.Drawing.Size(770, 57)
        Me.NewLabel13.TabIndex = 41
        Me.NewLabel13.Text = StringTable.GetMessageText(664336)
        '
        'btnLoadRosterTypes
        '
        Me.btnLoadRosterTypes.FlatAppearance.BorderSize = 0
        Me.btnLoadRosterTypes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadRosterTypes.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnLoadRosterTypes.Highlight = False
        Me.btnLoadRosterTypes.InvertBorder = False
        Me.btnLoadRosterTypes.Location = New System.Drawing.Point(442, 35)
        Me.btnLoadRosterTypes.Name = StringTable.GetMessageText(664570)
        Me.btnLoadRosterTypes.OverrideButtonColours = False
        Me.btnLoadRosterTypes.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnLoadRosterTypes.Size = New System.Drawing.Size(213, 33)
        Me.btnLoadRosterTypes.Style = NewButton.NewButtonStyle.ADD
        Me.btnLoadRosterTypes.TabIndex = 40
        Me.btnLoadRosterTypes.Text = CStr(GetIndexedValue(664610))
        Me.btnLoadRosterTypes.UseVisualStyleBackColor = False
        Me.btnLoadRosterTypes.VeryRound = False
        '
        'cboRosterTypeSitesList
        '
        Me.cboRosterTypeSitesList.CheckBoxes = False
        Me.cboRosterTypeSitesList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRosterTypeSitesList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboRosterTypeSitesList.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboRosterTypeSitesList.ForceAtLeastOneCheck = False
        Me.cboRosterTypeSitesList.ForceRounded = False
        Me.cboRosterTypeSitesList.FormattingEnabled = True
        Me.cboRosterTypeSitesList.Highlight = False
        Me.cboRosterTypeSitesList.InvertBorder = False
        Me.cboRosterTypeSitesList.Location = New System.Drawing.Point(19, 35)
        Me.cboRosterTypeSitesList.Name = CStr(GetIndexedValue(668152))
        Me.cboRosterTypeSitesList.PopupThreshold = 0
        Me.cboRosterTypeSitesList.Size = New System.Drawing.Size(404, 30)
        Me.cboRosterTypeSitesList.Style = NewCombo.NewComboStyle.NORMAL
        Me.cboRosterTypeSitesList.TabIndex = 36
        Me.cboRosterTypeSitesList.TextDisplayPrefix = ""
        '
        'NewLabel14
        '
        Me.NewLabel14.AutoSize = True
        Me.NewLabel14.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel14.Location = New System.Drawing.Point(16, 14)
        Me.NewLabel14.Name = CStr(GetIndexedValue(668200))
        Me.NewLabel14.Size = New System.Drawing.Size(176, 18)
        Me.NewLabel14.TabIndex = 35
        Me.NewLabel14.Text = CStr(GetIndexedValue(667978))
        '
        'tpRosterPreview
        '
        Me.tpRosterPreview.Controls.Add(Me.SplitContainer2)
        Me.tpRosterPreview.Controls.Add(Me.Panel3)
        Me.tpRosterPreview.Location = New System.Drawing.Point(4, 25)
        Me.tpRosterPreview.Name = CStr(GetIndexedValue(668224))
        Me.tpRosterPreview.Size = New System.Drawing.Size(1241, 490)
        Me.tpRosterPreview.TabIndex = 2
        Me.tpRosterPreview.Text = StringTable.GetMessageText(668258)
        Me.tpRosterPreview.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 142)
        Me.SplitContainer2.Name = CStr(GetIndexedValue(311590))
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.grdExternalRoster)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Panel4)
        Me.SplitContainer2.Size = New System.Drawing.Size(1241, 348)
        Me.SplitContainer2.SplitterDistance = 567
        Me.SplitContainer2.TabIndex = 1
        '
        'grdExternalRoster
        '
        Me.grdExternalRoster.BackColor = System.Drawing.Color.White
        Me.grdExternalRoster.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdExternalRoster.ColumnInfo = StringTable.GetMessageText(443526)
        Me.grdExternalRoster.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdExternalRoster.Font = New System.Drawing.Font(StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdExternalRoster.Location = New System.Drawing.Point(0, 51)
        Me.grdExternalRoster.Name = CStr(GetIndexedValue(668290))
        Me.grdExternalRoster.Rows.DefaultSize = 22
        Me.grdExternalRoster.Rows.MinSize = 35
        Me.grdExternalRoster.Size = New System.Drawing.Size(567, 297)
        Me.grdExternalRoster.StyleInfo = resources.GetString(StringTable.GetMessageText(668328))
        Me.grdExternalRoster.TabIndex = 2
        Me.grdExternalRoster.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdExternalRoster.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.NewLabel10)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = CStr(GetIndexedValue(326228))
        Me.Panel4.Size = New System.Drawing.Size(567, 51)
        Me.Panel4.TabIndex = 1
        '
        'NewLabel10
        '
        Me.NewLabel10.AutoSize = True
        Me.NewLabel10.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel10.Location = New System.Drawing.Point(3, 7)
        Me.NewLabel10.Name = CStr(GetIndexedValue(668386))
        Me.NewLabel10.Size = New System.Drawing.Size(116, 18)
        Me.NewLabel10.TabIndex = 2
        Me.NewLabel10.Text = CStr(GetIndexedValue(668410))
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.Controls.Add(Me.btnloadroster)
        Me.Panel3.Controls.Add(Me.dtRosterstartDate)
        Me.Panel3.Controls.Add(Me.btnLoadRosterList)
        Me.Panel3.Controls.Add(Me.NewLabel9)
        Me.Panel3.Controls.Add(Me.cboRosterSiteList)
        Me.Panel3.Controls.Add(Me.NewLabel8)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = StringTable.GetMessageText(326380)
        Me.Panel3.Size = New System.Drawing.Size(1241, 142)
        Me.Panel3.TabIndex = 0
        '
        'btnloadroster
        '
        Me.btnloadroster.FlatAppearance.BorderSize = 0
        Me.btnloadroster.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnloadroster.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnloadroster.Highlight = False
        Me.btnloadroster.InvertBorder = False
        Me.btnloadroster.Location = New System.Drawing.Point(562, 95)
        Me.btnloadroster.Name = CStr(GetIndexedValue(668444))
        Me.btnloadroster.OverrideButtonColours = False
        Me.btnloadroster.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnloadroster.Size = New System.Drawing.Size(264, 33)
        Me.btnloadroster.Style = NewButton.NewButtonStyle.ADD
        Me.btnloadroster.TabIndex = 42
        Me.btnloadroster.Text = CStr(GetIndexedValue(668474))
        Me.btnloadroster.UseVisualStyleBackColor = False
        Me.btnloadroster.VeryRound = False
        '
        'dtRosterstartDate
        '
        Me.dtRosterstartDate.AllowBlank = False
        Me.dtRosterstartDate.AutoSize = True
        Me.dtRosterstartDate.FirstDayOfWeek = 7
        Me.dtRosterstartDate.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.dtRosterstartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtRosterstartDate.Location = New System.Drawing.Point(19, 95)
        Me.dtRosterstartDate.MaximumSize = New System.Drawing.Size(130, 33)
        Me.dtRosterstartDate.MinimumSize = New System.Drawing.Size(130, 33)
        Me.dtRosterstartDate.Name = StringTable.GetMessageText(668518)
        Me.dtRosterstartDate.SetWidth = 130
        Me.dtRosterstartDate.Size = New System.Drawing.Size(130, 33)
        Me.dtRosterstartDate.Style = NewDateTimePicker.PickerStyle.DATE
        Me.dtRosterstartDate.TabIndex = 41
        Me.dtRosterstartDate.TabStop = False
        Me.dtRosterstartDate.UseExtendedDateFormat = False
        '
        'btnLoadRosterList
        '
        Me.btnLoadRosterList.FlatAppearance.BorderSize = 0
        Me.btnLoadRosterList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadRosterList.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnLoadRosterList.Highlight = False
        Me.btnLoadRosterList.InvertBorder = False
        Me.btnLoadRosterList.Location = New System.Drawing.Point(243, 95)
        Me.btnLoadRosterList.Name = CStr(GetIndexedValue(668556))
        Me.btnLoadRosterList.OverrideButtonColours = False
        Me.btnLoadRosterList.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnLoadRosterList.Size = New System.Drawing.Size(249, 33)
        Me.btnLoadRosterList.Style = NewButton.NewButtonStyle.ADD
        Me.btnLoadRosterList.TabIndex = 40
        Me.btnLoadRosterList.Text = CStr(GetIndexedValue(668594))
        Me.btnLoadRosterList.UseVisualStyleBackColor = False
        Me.btnLoadRosterList.VeryRound = False
        '
        'NewLabel9
        '
        Me.NewLabel9.AutoSize = True
        Me.NewLabel9.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel9.Location = New System.Drawing.Point(16, 77)
        Me.NewLabel9.Name = CStr(GetIndexedValue(668648))
        Me.NewLabel9.Size = New System.Drawing.Size(181, 18)
        Me.NewLabel9.TabIndex = 38
        Me.NewLabel9.Text = CStr(GetIndexedValue(668670))
        '
        'cboRosterSiteList
        '
        Me.cboRosterSiteList.CheckBoxes = False
        Me.cboRosterSiteList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRosterSiteList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboRosterSiteList.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboRosterSiteList.ForceAtLeastOneCheck = False
        Me.cboRosterSiteList.ForceRounded = False
        Me.cboRosterSiteList.FormattingEnabled = True
        Me.cboRosterSiteList.Highlight = False
        Me.cboRosterSiteList.InvertBorder = False
        Me.cboRosterSiteList.Location = New System.Drawing.Point(19, 35)
        Me.cboRosterSiteList.Name = CStr(GetIndexedValue(668722))
        Me.cboRosterSiteList.PopupThreshold = 0
        Me.cboRosterSiteList.Size = New System.Drawing.Size(404, 30)
        Me.cboRosterSiteList.Style = NewCombo.NewComboStyle.NORMAL
        Me.cboRosterSiteList.TabIndex = 36
        Me.cboRosterSiteList.TextDisplayPrefix = ""
        '
        'NewLabel8
        '
        Me.NewLabel8.AutoSize = True
        Me.NewLabel8.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel8.Location = New System.Drawing.Point(16, 14)
        Me.NewLabel8.Name = CStr(GetIndexedValue(635896))
        Me.NewLabel8.Size = New System.Drawing.Size(176, 18)
        Me.NewLabel8.TabIndex = 35
        Me.NewLabel8.Text = StringTable.GetMessageText(667978)
        '
        'tpLiists
        '
        Me.tpLiists.Controls.Add(Me.NewFlexGrid1)
        Me.tpLiists.Controls.Add(Me.Panel5)
        Me.tpLiists.Location = New System.Drawing.Point(4, 25)
        Me.tpLiists.Name = CStr(GetIndexedValue(668760))
        Me.tpLiists.Size = New System.Drawing.Size(1241, 490)
        Me.tpLiists.TabIndex = 3
        Me.tpLiists.Text = CStr(GetIndexedValue(668780))
        Me.tpLiists.UseVisualStyleBackColor = True
        '
        'NewFlexGrid1
        '
        Me.NewFlexGrid1.BackColor = System.Drawing.Color.White
        Me.NewFlexGrid1.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.NewFlexGrid1.ColumnInfo = CStr(GetIndexedValue(443526))
        Me.NewFlexGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NewFlexGrid1.Font = New System.Drawing.Font(StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Bold)
        Me.NewFlexGrid1.Location = New System.Drawing.Point(0, 162)
        Me.NewFlexGrid1.Name = CStr(GetIndexedValue(668800))
        Me.NewFlexGrid1.Rows.DefaultSize = 22
        Me.NewFlexGrid1.Rows.MinSize = 35
        Me.NewFlexGrid1.Size = New System.Drawing.Size(1241, 328)
        Me.NewFlexGrid1.StyleInfo = resources.GetString(StringTable.GetMessageText(668828))
        Me.NewFlexGrid1.TabIndex = 4
        Me.NewFlexGrid1.Tree.LineColor = System.Drawing.Color.Empty
        Me.NewFlexGrid1.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.White
        Me.Panel5.Controls.Add(Me.cboListsSiteList)
        Me.Panel5.Controls.Add(Me.NewLabel12)
        Me.Panel5.Controls.Add(Me.btnLoadLists)
        Me.Panel5.Controls.Add(Me.cboSSListTypes)
        Me.Panel5.Controls.Add(Me.NewLabel11)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = CStr(GetIndexedValue(326244))
        Me.Panel5.Size = New System.Drawing.Size(1241, 162)
        Me.Panel5.TabIndex = 3
        '
        'cboListsSiteList
        '
        Me.cboListsSiteList.CheckBoxes = False
        Me.cboListsSiteList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboListsSiteList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboListsSiteList.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboListsSiteList.ForceAtLeastOneCheck = False
        Me.cboListsSiteList.ForceRounded = False
        Me.cboListsSiteList.FormattingEnabled = True
        Me.cboListsSiteList.Highlight = False
        Me.cboListsSiteList.InvertBorder = False
        Me.cboListsSiteList.Location = New System.Drawing.Point(15, 32)
        Me.cboListsSiteList.Name = StringTable.GetMessageText(668876)
        Me.cboListsSiteList.PopupThreshold = 0
        Me.cboListsSiteList.Size = New System.Drawing.Size(404, 30)
        Me.cboListsSiteList.Style = NewCombo.NewComboStyle.NORMAL
        Me.cboListsSiteList.TabIndex = 43
        Me.cboListsSiteList.TextDisplayPrefix = ""
        '
        'NewLabel12
        '
        Me.NewLabel12.AutoSize = True
        Me.NewLabel12.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel12.Location = New System.Drawing.Point(12, 11)
        Me.NewLabel12.Name = CStr(GetIndexedValue(668912))
        Me.NewLabel12.Size = New System.Drawing.Size(176, 18)
        Me.NewLabel12.TabIndex = 42
        Me.NewLabel12.Text = StringTable.GetMessageText(667978)
        '
        'btnLoadLists
        '
        Me.btnLoadLists.FlatAppearance.BorderSize = 0
        Me.btnLoadLists.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadLists.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnLoadLists.Highlight = False
        Me.btnLoadLists.InvertBorder = False
        Me.btnLoadLists.Location = New System.Drawing.Point(458, 93)
        Me.btnLoadLists.Name = CStr(GetIndexedValue(668936))
        Me.btnLoadLists.OverrideButtonColours = False
        Me.btnLoadLists.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnLoadLists.Size = New System.Drawing.Size(200, 33)
        Me.btnLoadLists.Style = NewButton.NewButtonStyle.ADD
        Me.btnLoadLists.TabIndex = 41
        Me.btnLoadLists.Text = CStr(GetIndexedValue(668964))
        Me.btnLoadLists.UseVisualStyleBackColor = False
        Me.btnLoadLists.VeryRound = False
        '
        'cboSSListTypes
        '
        Me.cboSSListTypes.CheckBoxes = False
        Me.cboSSListTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSSListTypes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboSSListTypes.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboSSListTypes.ForceAtLeastOneCheck = False
        Me.cboSSListTypes.ForceRounded = False
        Me.cboSSListTypes.FormattingEnabled = True
        Me.cboSSListTypes.Highlight = False
        Me.cboSSListTypes.InvertBorder = False
        Me.cboSSListTypes.Items.AddRange(New Object() {GetIndexedValue(669004), GetIndexedValue(669032)})
        Me.cboSSListTypes.Location = New System.Drawing.Point(15, 96)
        Me.cboSSListTypes.Name = CStr(GetIndexedValue(669054))
        Me.cboSSListTypes.PopupThreshold = 0
        Me.cboSSListTypes.Size = New System.Drawing.Size(404, 30)
        Me.cboSSListTypes.Style = NewCombo.NewComboStyle.NORMAL
        Me.cboSSListTypes.TabIndex = 37
        Me.cboSSListTypes.TextDisplayPrefix = ""
        '
        'NewLabel11
        '
        Me.NewLabel11.AutoSize = True
        Me.NewLabel11.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel11.Location = New System.Drawing.Point(12, 75)
        Me.NewLabel11.Name = CStr(GetIndexedValue(669086))
        Me.NewLabel11.Size = New System.Drawing.Size(148, 18)
        Me.NewLabel11.TabIndex = 2
        Me.NewLabel11.Text = CStr(GetIndexedValue(669110))
        '
        'pnlbottTpSiteMapping
        '
        Me.pnlbottTpSiteMapping.Controls.Add(Me.lblprogress)
        Me.pnlbottTpSiteMapping.Controls.Add(Me.pbload)
        Me.pnlbottTpSiteMapping.Controls.Add(Me.btnClose)
        Me.pnlbottTpSiteMapping.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlbottTpSiteMapping.Location = New System.Drawing.Point(3, 618)
        Me.pnlbottTpSiteMapping.Name = CStr(GetIndexedValue(669156))
        Me.pnlbottTpSiteMapping.Size = New System.Drawing.Size(1249, 81)
        Me.pnlbottTpSiteMapping.TabIndex = 3
        '
        'lblprogress
        '
        Me.lblprogress.AutoSize = True
        Me.lblprogress.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblprogress.Location = New System.Drawing.Point(293, 25)
        Me.lblprogress.Name = StringTable.GetMessageText(669200)
        Me.lblprogress.Size = New System.Drawing.Size(0, 18)
        Me.lblprogress.TabIndex = 38
        '
        'pbload
        '
        Me.pbload.Location = New System.Drawing.Point(23, 25)
        Me.pbload.Name = StringTable.GetMessageText(669226)
        Me.pbload.Size = New System.Drawing.Size(241, 23)
        Me.pbload.TabIndex = 37
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font(StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnClose.Highlight = True
        Me.btnClose.InvertBorder = True
        Me.btnClose.Location = New System.Drawing.Point(1113, 25)
        Me.btnClose.Name = CStr(GetIndexedValue(210638))
        Me.btnClose.OverrideButtonColours = False
        Me.btnClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnClose.Size = New System.Drawing.Size(115, 33)
        Me.btnClose.Style = NewButton.NewButtonStyle.NORMAL
        Me.btnClose.TabIndex = 31
        Me.btnClose.Text = CStr(GetIndexedValue(221486))
        Me.btnClose.UseVisualStyleBackColor = False
        Me.btnClose.VeryRound = False
        '
        'TitleBar
        '
        Me.TitleBar.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.TitleBar.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.TitleBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleBar.HighlightColor = System.Drawing.Color.DarkGray
        Me.TitleBar.HighlightOnClick = True
        Me.TitleBar.Icon = CType(resources.GetObject(CStr(GetIndexedValue(664692))), System.Drawing.Image)
        Me.TitleBar.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.TitleBar.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.TitleBar.Location = New System.Drawing.Point(3, 3)
        Me.TitleBar.Name = CStr(GetIndexedValue(664722))
        Me.TitleBar.Resizable = True
        Me.TitleBar.RoundedCorners = True
        Me.TitleBar.Size = New System.Drawing.Size(1249, 96)
        Me.TitleBar.TabIndex = 0
        Me.TitleBar.Text = StringTable.GetMessageText(669242)
        Me.TitleBar.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.TitleBar.TitleVisible = True
        '
        'txtDomePassword
        '
        Me.txtDomePassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDomePassword.EditMaskActual = Nothing
        Me.txtDomePassword.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtDomePassword.HintText = ""
        Me.txtDomePassword.Location = New System.Drawing.Point(209, 189)
        Me.txtDomePassword.Multiline = True
        Me.txtDomePassword.MultilineNewLook = False
        Me.txtDomePassword.Name = CStr(GetIndexedValue(660510))
        Me.txtDomePassword.ReadOnly = True
        Me.txtDomePassword.ReadOnlyNewLook = False
        Me.txtDomePassword.Size = New System.Drawing.Size(158, 32)
        Me.txtDomePassword.TabIndex = 39
        Me.txtDomePassword.TabStop = False
        Me.txtDomePassword.UsePasswordChar = True
        '
        'frmSimpleSalonIntegration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1255, 702)
        Me.Controls.Add(Me.tcSSConfig)
        Me.Controls.Add(Me.TitleBar)
        Me.Controls.Add(Me.pnlbottTpSiteMapping)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = CStr(GetIndexedValue(669304))
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = CStr(GetIndexedValue(669358))
        Me.tcSSConfig.ResumeLayout(False)
        Me.tpSiteMapping.ResumeLayout(False)
        CType(Me.grdExtIntSiteMappings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlConfigButtons.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.chkUseDomeCred.ResumeLayout(False)
        Me.chkUseDomeCred.PerformLayout()
        Me.pnlconfig.ResumeLayout(False)
        Me.pnlconfig.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.tpEmployeeMappings.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdBridaToStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.grdExtIntStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlSite.ResumeLayout(False)
        Me.pnlSite.PerformLayout()
        Me.tpRosterTypeToRole.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.tpRosterPreview.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.grdExternalRoster, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.tpLiists.ResumeLayout(False)
        CType(Me.NewFlexGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.pnlbottTpSiteMapping.ResumeLayout(False)
        Me.pnlbottTpSiteMapping.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlconfig As System.Windows.Forms.Panel
    Friend WithEvents chkIgnoreopsWithBlankNames As NewCheckBox
    Friend WithEvents chkKeepExistingShiftsforNonSimpleSalonOperators As NewCheckBox
    Friend WithEvents chkCreateShiftForUnknownStaffasUnassignedShift As NewCheckBox
    Friend WithEvents NewLabel16 As NewLabel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents btnRefreshsiteMapingList As NewButton
    Friend WithEvents btnMatchSelected As NewButton
    Friend WithEvents chkManualMatch As NewCheckBox
    Friend WithEvents NewLabel17 As NewLabel
    Friend WithEvents txtWlSearch As NewTextBox
    Friend WithEvents NewLabel15 As NewLabel
    Friend WithEvents btnClearMatches As NewButton
    Friend WithEvents chkMatchPartial As NewCheckBox
    Friend WithEvents btnSaveRosterTypesMApping As NewButton
    Friend WithEvents btnloadroster As NewButton
    ''' <summary>
    ''' Docked at the bottom of the form itself, outside the tab control.
    ''' </summary>
    Friend WithEvents pnlbottTpSiteMapping As System.Windows.Forms.Panel
    Friend WithEvents lblprogress As NewLabel
    Friend WithEvents pbload As NewProgressBar
    ''' <summary>
    ''' Starts read-only with its text masked, alongside the username and id boxes inside
    ''' chkUseDomeCred.
    ''' </summary>
    Friend WithEvents txtDomePassword As NewTextBox

End Class
End Namespace
