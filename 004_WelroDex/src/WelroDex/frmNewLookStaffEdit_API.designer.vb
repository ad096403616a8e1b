Namespace WelroDex
Partial Class frmNewLookStaffEdit_API
    Inherits WelroDex.frmStaffEdit_API

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.pnlStaffDetail = New System.Windows.Forms.Panel()
        Me.nlbDOB = New WelroDex.NewLabel()
        Me.nlbMobile = New WelroDex.NewLabel()
        Me.nlbEmail = New WelroDex.NewLabel()
        Me.nlbSurname = New WelroDex.NewLabel()
        Me.nlbFirstName = New WelroDex.NewLabel()
        Me.nlbPayrollCode = New WelroDex.NewLabel()
        Me.ntbSurname = New WelroDex.NewTextBox()
        Me.ndtDOB = New WelroDex.NewuctDate()
        Me.ntbMobile = New WelroDex.NewTextBox()
        Me.ntbFirstName = New WelroDex.NewTextBox()
        Me.ntbEmail = New WelroDex.NewTextBox()
        Me.ntbPayrollCode = New WelroDex.NewTextBox()
        Me.scrMain = New ClientControls.ButtonListPanel()
        Me.pnlRates2 = New System.Windows.Forms.Panel()
        Me.nbtRefreshMYOB = New WelroDex.NewButton()
        Me.nlbCasLoad = New WelroDex.NewLabel()
        Me.pnlRateGrid = New System.Windows.Forms.Panel()
        Me.NewLabel13 = New WelroDex.NewLabel()
        Me.ngrRates = New WelroDex.NewuctGrid()
        Me.pnlEntGrid = New System.Windows.Forms.Panel()
        Me.nlbEntitlements = New WelroDex.NewLabel()
        Me.nlvEntitlements = New WelroDex.NewListView()
        Me.pnlAloGrid = New System.Windows.Forms.Panel()
        Me.nlbAllow = New WelroDex.NewLabel()
        Me.ngrAllowDeduct = New WelroDex.NewDataGridView()
        Me.pnlPayroll = New System.Windows.Forms.Panel()
        Me.npaTABSLoc = New System.Windows.Forms.Panel()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.ntbTABSLoc = New WelroDex.NewTextBox()
        Me.nudHours = New WelroDex.NewNumericUpDown()
        Me.nlbHours = New WelroDex.NewLabel()
        Me.nckOverrideHours = New WelroDex.NewGroupCheck()
        Me.nudOverrideHours = New WelroDex.NewNumericUpDown()
        Me.nlbPayLevelAutoAdjustDate = New WelroDex.NewLabel()
        Me.nlbPayLevelAutoAdjust = New WelroDex.NewLabel()
        Me.nlbPayLevel = New WelroDex.NewLabel()
        Me.nlbPayGroup = New WelroDex.NewLabel()
        Me.ncoPayLevelAutoAdjust = New WelroDex.NewCombo()
        Me.ncoPayLevel = New WelroDex.NewCombo()
        Me.ncoPayGroup = New WelroDex.NewCombo()
        Me.ndtPayLevelAutoAdjust = New WelroDex.NewuctDate()
        Me.nckManualHours = New WelroDex.NewGroupCheck()
        Me.nbtManualHours = New WelroDex.NewButton()
        Me.pnlLeave = New System.Windows.Forms.Panel()
        Me.nbtCopyTemplEmp = New WelroDex.NewButton()
        Me.nbtCopyTemplWeek = New WelroDex.NewButton()
        Me.nlbTemplateFrom = New WelroDex.NewLabel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nlbWorkday = New WelroDex.NewLabel()
        Me.pnlNLLeaveStrips = New System.Windows.Forms.Panel()
        Me.ndtTemplateFrom = New WelroDex.NewDateTimePicker()
        Me.ncoTemplateWeek = New WelroDex.NewCombo()
        Me.nbtDeleteTemplate = New WelroDex.NewButton()
        Me.nbtCreateTemplate = New WelroDex.NewButton()
        Me.nudWorkday = New WelroDex.NewNumericUpDown()
        Me.pnlStores = New System.Windows.Forms.Panel()
        Me.nlvAlsoWorksAt = New WelroDex.NewListView()
        Me.NewLabel9 = New WelroDex.NewLabel()
        Me.ncoMainStore = New WelroDex.NewSortedCombo()
        Me.pnlQualifications = New System.Windows.Forms.Panel()
        Me.nbtAddQual = New WelroDex.NewButton()
        Me.nbtDelQual = New WelroDex.NewButton()
        Me.ngrQualifications = New WelroDex.NewFlexGrid()
        Me.pnlAccruals = New System.Windows.Forms.Panel()
        Me.nlbBalanceAsAt = New WelroDex.NewLabel()
        Me.ndtBalanceAsAt = New WelroDex.NewuctDate()
        Me.nbtPrint = New WelroDex.NewButton()
        Me.nbtAdjust = New WelroDex.NewButton()
        Me.nlvAccruals = New WelroDex.NewListView()
        Me.pnlOther = New System.Windows.Forms.Panel()
        Me.nlbCostCentre = New WelroDex.NewLabel()
        Me.ncoCostCentre = New WelroDex.NewCombo()
        Me.nlbGender = New WelroDex.NewLabel()
        Me.nlbDisplayName = New WelroDex.NewLabel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.ncoGender = New WelroDex.NewCombo()
        Me.ndtStartDate = New WelroDex.NewuctDate()
        Me.ngcTerminate = New WelroDex.NewGroupCheck()
        Me.ndtTerminate = New WelroDex.NewDateTimePicker()
        Me.ntbDisplayName = New WelroDex.NewTextBox()
        Me.pnlOverrides = New System.Windows.Forms.Panel()
        Me.nchkOverrideHideOnClockListSet = New WelroDex.NewGroupCheck()
        Me.nchkOverrideHideOnClockListValue = New WelroDex.NewCheckBox()
        Me.nchkOverrideMinHoursSet = New WelroDex.NewGroupCheck()
        Me.nchkOverrideMinHoursValue = New WelroDex.NewGroupCheck()
        Me.nupdOverrideMinHoursValue = New WelroDex.NewNumericUpDown()
        Me.nchkOverrideLimitHoursSet = New WelroDex.NewGroupCheck()
        Me.nchkOverrideLimitHoursValue = New WelroDex.NewGroupCheck()
        Me.nupdOverrideLimitHoursValue = New WelroDex.NewNumericUpDown()
        Me.nchkOverrideEmailSet = New WelroDex.NewGroupCheck()
        Me.NewLabel11 = New WelroDex.NewLabel()
        Me.ntxtOverrideEmailValue = New WelroDex.NewTextBox()
        Me.nchkOverrideMobileSet = New WelroDex.NewGroupCheck()
        Me.NewLabel10 = New WelroDex.NewLabel()
        Me.ntxtOverrideMobileValue = New WelroDex.NewTextBox()
        Me.nchkOverrideHideFromNonAdminSet = New WelroDex.NewGroupCheck()
        Me.nchkOverrideHideFromNonAdminValue = New WelroDex.NewCheckBox()
        Me.nchkOverrideExcludeFromBudgetsSet = New WelroDex.NewGroupCheck()
        Me.nchkOverrideExcludeFromBudgetsValue = New WelroDex.NewCheckBox()
        Me.pnlRostering = New System.Windows.Forms.Panel()
        Me.ngrDepartments = New WelroDex.NewuctGrid()
        Me.nlbDept = New WelroDex.NewLabel()
        Me.ncoDepartment = New WelroDex.NewCombo()
        Me.nckLimitHours = New WelroDex.NewGroupCheck()
        Me.nudLimitHours = New WelroDex.NewNumericUpDown()
        Me.nckMinHours = New WelroDex.NewGroupCheck()
        Me.nudMinHours = New WelroDex.NewNumericUpDown()
        Me.pnlOptions = New System.Windows.Forms.Panel()
        Me.nckContractor = New WelroDex.NewCheckBox()
        Me.nckHideFromNonAdmin = New WelroDex.NewCheckBox()
        Me.nckClockOnWithPassword = New WelroDex.NewCheckBox()
        Me.nckNoRosterPrint = New WelroDex.NewCheckBox()
        Me.nckNoClockIn = New WelroDex.NewCheckBox()
        Me.nckExludeFromBudgets = New WelroDex.NewCheckBox()
        Me.nckHideOnPayrollReports = New WelroDex.NewCheckBox()
        Me.nckNotToPayroll = New WelroDex.NewCheckBox()
        Me.ngcMobileOld = New WelroDex.NewGroupCheck()
        Me.NewLabel7 = New WelroDex.NewLabel()
        Me.NewLabel6 = New WelroDex.NewLabel()
        Me.NewLabel5 = New WelroDex.NewLabel()
        Me.NewLabel4 = New WelroDex.NewLabel()
        Me.nllMobileOld = New WelroDex.NewLinkLabel()
        Me.ntbMobileOldInstructions = New WelroDex.NewTextBox()
        Me.nbtMobileOldSendEmail = New WelroDex.NewButton()
        Me.ntbMobileOldPassword = New WelroDex.NewTextBox()
        Me.ntbMobileOldUsername = New WelroDex.NewTextBox()
        Me.ntbMobileOldClient = New WelroDex.NewTextBox()
        Me.ngcMobileNew = New WelroDex.NewGroupCheck()
        Me.nllMobileNew = New WelroDex.NewLinkLabel()
        Me.NewLabel8 = New WelroDex.NewLabel()
        Me.ntbMobileNewUsernameEmail = New WelroDex.NewTextBox()
        Me.ntbMobileNewPortalRequired = New WelroDex.NewTextBox()
        Me.ntbMobileNewInstructions = New WelroDex.NewTextBox()
        Me.nbtMobileNewSendEmail = New WelroDex.NewButton()
        Me.nlchkShiftPerWeek = New WelroDex.NewGroupCheck()
        Me.nlupdShiftPerWeek = New WelroDex.NewNumericUpDown()
        Me.nckHideOnEndOfDay = New WelroDex.NewCheckBox()
        Me.nlblFlareID = New WelroDex.NewLabel()
        Me.pnlOnboarding = New System.Windows.Forms.Panel()
        Me.nbtDownloadDocuments = New WelroDex.NewButton()
        Me.nckSelectDeselectAllDocuments = New WelroDex.NewCheckBox()
        Me.nlvDocuments = New WelroDex.NewListView()
        Me.colDocSelect = New System.Windows.Forms.ColumnHeader()
        Me.colDocTitle = New System.Windows.Forms.ColumnHeader()
        Me.colDocType = New System.Windows.Forms.ColumnHeader()
        Me.pnlPayLevel = New System.Windows.Forms.Panel()
        Me.nupdContractedHours = New WelroDex.NewNumericUpDown()
        Me.ngcContractedHours = New WelroDex.NewGroupCheck()
        Me.nlblFlareBasis = New WelroDex.NewLabel()
        Me.ncbFlareEmploymentBasis = New WelroDex.NewCombo()
        Me.nckExcludeFromOnboarding = New WelroDex.NewCheckBox()
        Me.nlblExportedForPayroll = New WelroDex.NewLabel()
        Me.nchkUseLogBook = New WelroDex.NewCheckBox()
        Me.pnlLocations = New System.Windows.Forms.Panel()
        Me.nlvLocations = New WelroDex.NewListView()
        Me.colChecked = New System.Windows.Forms.ColumnHeader()
        Me.colLocation = New System.Windows.Forms.ColumnHeader()
        Me.nlblParallelPayrollCode = New WelroDex.NewLabel()
        Me.ntbParallelPayrollCode = New WelroDex.NewTextBox()
        Me.nlpStaffNotes = New System.Windows.Forms.Panel()
        Me.ntbStaffNotes = New WelroDex.NewTextBox()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.nlpTaxation = New System.Windows.Forms.Panel()
        Me.cboNoTFNReason = New WelroDex.NewCombo()
        Me.NewLabel12 = New WelroDex.NewLabel()
        Me.txtTFN = New WelroDex.NewTextBox()
        Me.NewLabel18 = New WelroDex.NewLabel()
        Me.cboPAYGClass = New WelroDex.NewCombo()
        Me.chkNoTFN = New WelroDex.NewGroupCheck()
        Me.NewLabel19 = New WelroDex.NewLabel()
        Me.chkPensioner = New WelroDex.NewGroupCheck()
        Me.cboPensioner = New WelroDex.NewCombo()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.chkTaxFreeThreshold = New WelroDex.NewCheckBox()
        Me.pnlPAYGClass = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.NewLabel14 = New WelroDex.NewLabel()
        Me.cboEmploymentBasis = New WelroDex.NewCombo()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.chkATOLoan = New WelroDex.NewCheckBox()
        Me.chkForeignResident = New WelroDex.NewCheckBox()
        Me.chkWithholdExtra = New WelroDex.NewGroupCheck()
        Me.updWithholdExtra = New WelroDex.NewNumericUpDown()
        Me.chkTaxOffset = New WelroDex.NewGroupCheck()
        Me.updOffset = New WelroDex.NewNumericUpDown()
        Me.NewLabel17 = New WelroDex.NewLabel()
        Me.lblNoTFNAdvised = New WelroDex.NewLabel()
        Me.dtpNoTFNAdvised = New WelroDex.NewuctDate()
        Me.nlpSuperannuation = New System.Windows.Forms.Panel()
        Me.chkMedicare = New WelroDex.NewGroupCheck()
        Me.chkMedicareVariation = New WelroDex.NewGroupCheck()
        Me.chkHasSpouse = New WelroDex.NewCheckBox()
        Me.NewLabel16 = New WelroDex.NewLabel()
        Me.updWeeklyIncome = New WelroDex.NewNumericUpDown()
        Me.NewLabel15 = New WelroDex.NewLabel()
        Me.updDependentChildren = New WelroDex.NewNumericUpDown()
        Me.cboMedicareVariation = New WelroDex.NewCombo()
        Me.chkMedicareIncrease = New WelroDex.NewGroupCheck()
        Me.cboMedicareIncrease = New WelroDex.NewCombo()
        Me.NewLabel21 = New WelroDex.NewLabel()
        Me.txtFundName = New WelroDex.NewTextBox()
        Me.NewLabel20 = New WelroDex.NewLabel()
        Me.txtFundABN = New WelroDex.NewTextBox()
        Me.NewLabel25 = New WelroDex.NewLabel()
        Me.txtFundPostcode = New WelroDex.NewTextBox()
        Me.NewLabel24 = New WelroDex.NewLabel()
        Me.cboFundState = New WelroDex.NewCombo()
        Me.NewLabel23 = New WelroDex.NewLabel()
        Me.txtFundSuburb = New WelroDex.NewTextBox()
        Me.NewLabel22 = New WelroDex.NewLabel()
        Me.txtFundAddressLine1 = New WelroDex.NewTextBox()
        Me.NewLabel26 = New WelroDex.NewLabel()
        Me.txtFundPhone = New WelroDex.NewTextBox()
        Me.lblFundUSIorESA = New WelroDex.NewLabel()
        Me.txtFundUSIorESA = New WelroDex.NewTextBox()
        Me.chkSMSF = New WelroDex.NewCheckBox()
        Me.lblAccountName = New WelroDex.NewLabel()
        Me.txtFundAccountName = New WelroDex.NewTextBox()
        Me.lblMemberNo = New WelroDex.NewLabel()
        Me.txtMemberNo = New WelroDex.NewTextBox()
        Me.pnlBankDetails = New System.Windows.Forms.Panel()
        Me.NewLabel29 = New WelroDex.NewLabel()
        Me.txtFundAccountNo = New WelroDex.NewTextBox()
        Me.NewLabel28 = New WelroDex.NewLabel()
        Me.txtFundBSB = New WelroDex.NewTextBox()
        Me.txtFundAddressLine2 = New WelroDex.NewTextBox()
        Me.nlpPayment = New System.Windows.Forms.Panel()
        Me.NewLabel27 = New WelroDex.NewLabel()
        Me.txtAccountNo_0 = New WelroDex.NewTextBox()
        Me.NewLabel30 = New WelroDex.NewLabel()
        Me.txtBSB_0 = New WelroDex.NewTextBox()
        Me.NewLabel32 = New WelroDex.NewLabel()
        Me.txtAccountName_0 = New WelroDex.NewTextBox()
        Me.lblDollars_0 = New WelroDex.NewLabel()
        Me.chkSplit = New WelroDex.NewGroupCheck()
        Me.updSplit = New WelroDex.NewNumericUpDown()
        Me.updSplit_0 = New WelroDex.NewNumericUpDown()
        Me.pnlSplit_0 = New System.Windows.Forms.Panel()
        Me.lblPercent_0 = New WelroDex.NewLabel()
        Me.pnlSplit_1 = New System.Windows.Forms.Panel()
        Me.chkSplitByPercent = New WelroDex.NewCheckBox()
        Me.pnlSplit_3 = New System.Windows.Forms.Panel()
        Me.NewLabel45 = New WelroDex.NewLabel()
        Me.NewLabel46 = New WelroDex.NewLabel()
        Me.txtAccountNo_3 = New WelroDex.NewTextBox()
        Me.NewLabel47 = New WelroDex.NewLabel()
        Me.NewLabel48 = New WelroDex.NewLabel()
        Me.txtBSB_3 = New WelroDex.NewTextBox()
        Me.txtAccountName_3 = New WelroDex.NewTextBox()
        Me.pnlSplit_2 = New System.Windows.Forms.Panel()
        Me.lblPercent_2 = New WelroDex.NewLabel()
        Me.lblDollars_2 = New WelroDex.NewLabel()
        Me.updSplit_2 = New WelroDex.NewNumericUpDown()
        Me.NewLabel41 = New WelroDex.NewLabel()
        Me.txtAccountNo_2 = New WelroDex.NewTextBox()
        Me.NewLabel42 = New WelroDex.NewLabel()
        Me.NewLabel43 = New WelroDex.NewLabel()
        Me.txtBSB_2 = New WelroDex.NewTextBox()
        Me.txtAccountName_2 = New WelroDex.NewTextBox()
        Me.lblPercent_1 = New WelroDex.NewLabel()
        Me.lblDollars_1 = New WelroDex.NewLabel()
        Me.updSplit_1 = New WelroDex.NewNumericUpDown()
        Me.NewLabel35 = New WelroDex.NewLabel()
        Me.txtAccountNo_1 = New WelroDex.NewTextBox()
        Me.NewLabel37 = New WelroDex.NewLabel()
        Me.NewLabel38 = New WelroDex.NewLabel()
        Me.txtBSB_1 = New WelroDex.NewTextBox()
        Me.txtAccountName_1 = New WelroDex.NewTextBox()
        Me.nbtRefreshParallelMYOB = New WelroDex.NewButton()
        Me.nckEnableServiceItemsPerEmp = New WelroDex.NewGroupCheck()
        Me.nckCreateTSAsSupplier = New WelroDex.NewCheckBox()
        Me.nbtDownloadServiceItems = New WelroDex.NewButton()
        Me.ncbServiceItems = New WelroDex.NewCombo()
        Me.nlpAvgWeeklyHrs = New System.Windows.Forms.Panel()
        Me.NewLabel31 = New WelroDex.NewLabel()
        Me.NewLabel33 = New WelroDex.NewLabel()
        Me.nupdAvgWeeklyHrs = New WelroDex.NewNumericUpDown()
        Me.SuspendLayout()
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Size = New System.Drawing.Size(1020, 96)
        Me.NewTitleBar1.TabIndex = 0
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'pnlStaffDetail
        '
        Me.pnlStaffDetail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlStaffDetail.Controls.Add(Me.nlbDOB)
        Me.pnlStaffDetail.Controls.Add(Me.nlbMobile)
        Me.pnlStaffDetail.Controls.Add(Me.nlbEmail)
        Me.pnlStaffDetail.Controls.Add(Me.nlbSurname)
        Me.pnlStaffDetail.Controls.Add(Me.nlbFirstName)
        Me.pnlStaffDetail.Controls.Add(Me.nlbPayrollCode)
        Me.pnlStaffDetail.Controls.Add(Me.ntbSurname)
        Me.pnlStaffDetail.Controls.Add(Me.ndtDOB)
        Me.pnlStaffDetail.Controls.Add(Me.ntbMobile)
        Me.pnlStaffDetail.Controls.Add(Me.ntbFirstName)
        Me.pnlStaffDetail.Controls.Add(Me.ntbEmail)
        Me.pnlStaffDetail.Controls.Add(Me.ntbPayrollCode)
        Me.pnlStaffDetail.Location = New System.Drawing.Point(6, 100)
        Me.pnlStaffDetail.Name = "pnlStaffDetail"
        Me.pnlStaffDetail.Size = New System.Drawing.Size(1008, 120)
        Me.pnlStaffDetail.TabIndex = 1
        '
        'nlbDOB
        '
        Me.nlbDOB.Location = New System.Drawing.Point(20, 12)
        Me.nlbDOB.Name = "nlbDOB"
        Me.nlbDOB.Size = New System.Drawing.Size(120, 20)
        Me.nlbDOB.TabIndex = 0
        '
        'nlbMobile
        '
        Me.nlbMobile.Location = New System.Drawing.Point(20, 48)
        Me.nlbMobile.Name = "nlbMobile"
        Me.nlbMobile.Size = New System.Drawing.Size(120, 20)
        Me.nlbMobile.TabIndex = 1
        '
        'nlbEmail
        '
        Me.nlbEmail.Location = New System.Drawing.Point(20, 84)
        Me.nlbEmail.Name = "nlbEmail"
        Me.nlbEmail.Size = New System.Drawing.Size(120, 20)
        Me.nlbEmail.TabIndex = 2
        '
        'nlbSurname
        '
        Me.nlbSurname.Location = New System.Drawing.Point(520, 12)
        Me.nlbSurname.Name = "nlbSurname"
        Me.nlbSurname.Size = New System.Drawing.Size(120, 20)
        Me.nlbSurname.TabIndex = 3
        '
        'nlbFirstName
        '
        Me.nlbFirstName.Location = New System.Drawing.Point(520, 48)
        Me.nlbFirstName.Name = "nlbFirstName"
        Me.nlbFirstName.Size = New System.Drawing.Size(120, 20)
        Me.nlbFirstName.TabIndex = 4
        '
        'nlbPayrollCode
        '
        Me.nlbPayrollCode.Location = New System.Drawing.Point(520, 84)
        Me.nlbPayrollCode.Name = "nlbPayrollCode"
        Me.nlbPayrollCode.Size = New System.Drawing.Size(120, 20)
        Me.nlbPayrollCode.TabIndex = 5
        '
        'ntbSurname
        '
        Me.ntbSurname.Location = New System.Drawing.Point(150, 6)
        Me.ntbSurname.Name = "ntbSurname"
        Me.ntbSurname.Size = New System.Drawing.Size(300, 30)
        Me.ntbSurname.TabIndex = 6
        '
        'ndtDOB
        '
        Me.ndtDOB.Location = New System.Drawing.Point(150, 42)
        Me.ndtDOB.Name = "ndtDOB"
        Me.ndtDOB.Size = New System.Drawing.Size(145, 33)
        Me.ndtDOB.TabIndex = 7
        '
        'ntbMobile
        '
        Me.ntbMobile.Location = New System.Drawing.Point(150, 78)
        Me.ntbMobile.Name = "ntbMobile"
        Me.ntbMobile.Size = New System.Drawing.Size(300, 30)
        Me.ntbMobile.TabIndex = 8
        '
        'ntbFirstName
        '
        Me.ntbFirstName.Location = New System.Drawing.Point(650, 6)
        Me.ntbFirstName.Name = "ntbFirstName"
        Me.ntbFirstName.Size = New System.Drawing.Size(300, 30)
        Me.ntbFirstName.TabIndex = 9
        '
        'ntbEmail
        '
        Me.ntbEmail.Location = New System.Drawing.Point(650, 42)
        Me.ntbEmail.Name = "ntbEmail"
        Me.ntbEmail.Size = New System.Drawing.Size(300, 30)
        Me.ntbEmail.TabIndex = 10
        '
        'ntbPayrollCode
        '
        Me.ntbPayrollCode.Location = New System.Drawing.Point(650, 78)
        Me.ntbPayrollCode.Name = "ntbPayrollCode"
        Me.ntbPayrollCode.Size = New System.Drawing.Size(300, 30)
        Me.ntbPayrollCode.TabIndex = 11
        '
        'scrMain
        '
        Me.scrMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scrMain.BackColor = System.Drawing.Color.White
        Me.scrMain.Location = New System.Drawing.Point(6, 226)
        Me.scrMain.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.scrMain.MinimumSize = New System.Drawing.Size(375, 40)
        Me.scrMain.Name = "scrMain"
        Me.scrMain.Size = New System.Drawing.Size(1008, 40)
        Me.scrMain.TabIndex = 2
        '
        'pnlPayroll
        '
        Me.pnlPayroll.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPayroll.AutoScroll = True
        Me.pnlPayroll.BackColor = System.Drawing.Color.White
        Me.pnlPayroll.Controls.Add(Me.npaTABSLoc)
        Me.pnlPayroll.Controls.Add(Me.NewLabel3)
        Me.pnlPayroll.Controls.Add(Me.ntbTABSLoc)
        Me.pnlPayroll.Controls.Add(Me.nudHours)
        Me.pnlPayroll.Controls.Add(Me.nlbHours)
        Me.pnlPayroll.Controls.Add(Me.nckOverrideHours)
        Me.pnlPayroll.Controls.Add(Me.nudOverrideHours)
        Me.pnlPayroll.Controls.Add(Me.nlbPayLevelAutoAdjustDate)
        Me.pnlPayroll.Controls.Add(Me.nlbPayLevelAutoAdjust)
        Me.pnlPayroll.Controls.Add(Me.nlbPayLevel)
        Me.pnlPayroll.Controls.Add(Me.nlbPayGroup)
        Me.pnlPayroll.Controls.Add(Me.ncoPayLevelAutoAdjust)
        Me.pnlPayroll.Controls.Add(Me.ncoPayLevel)
        Me.pnlPayroll.Controls.Add(Me.ncoPayGroup)
        Me.pnlPayroll.Controls.Add(Me.ndtPayLevelAutoAdjust)
        Me.pnlPayroll.Controls.Add(Me.nckManualHours)
        Me.pnlPayroll.Controls.Add(Me.nbtManualHours)
        Me.pnlPayroll.Location = New System.Drawing.Point(6, 272)
        Me.pnlPayroll.Name = "pnlPayroll"
        Me.pnlPayroll.Size = New System.Drawing.Size(1008, 330)
        Me.pnlPayroll.TabIndex = 3
        '
        'npaTABSLoc
        '
        Me.npaTABSLoc.Location = New System.Drawing.Point(20, 12)
        Me.npaTABSLoc.Name = "npaTABSLoc"
        Me.npaTABSLoc.Size = New System.Drawing.Size(600, 40)
        Me.npaTABSLoc.TabIndex = 0
        '
        'NewLabel3
        '
        Me.NewLabel3.Location = New System.Drawing.Point(20, 60)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel3.TabIndex = 1
        '
        'ntbTABSLoc
        '
        Me.ntbTABSLoc.Location = New System.Drawing.Point(20, 88)
        Me.ntbTABSLoc.Name = "ntbTABSLoc"
        Me.ntbTABSLoc.Size = New System.Drawing.Size(300, 30)
        Me.ntbTABSLoc.TabIndex = 2
        '
        'nudHours
        '
        Me.nudHours.Location = New System.Drawing.Point(20, 126)
        Me.nudHours.Name = "nudHours"
        Me.nudHours.Size = New System.Drawing.Size(100, 30)
        Me.nudHours.TabIndex = 3
        '
        'nlbHours
        '
        Me.nlbHours.Location = New System.Drawing.Point(20, 164)
        Me.nlbHours.Name = "nlbHours"
        Me.nlbHours.Size = New System.Drawing.Size(220, 20)
        Me.nlbHours.TabIndex = 4
        '
        'nckOverrideHours
        '
        Me.nckOverrideHours.Location = New System.Drawing.Point(20, 192)
        Me.nckOverrideHours.Name = "nckOverrideHours"
        Me.nckOverrideHours.Size = New System.Drawing.Size(360, 30)
        Me.nckOverrideHours.TabIndex = 5
        '
        'nudOverrideHours
        '
        Me.nudOverrideHours.Location = New System.Drawing.Point(20, 230)
        Me.nudOverrideHours.Name = "nudOverrideHours"
        Me.nudOverrideHours.Size = New System.Drawing.Size(100, 30)
        Me.nudOverrideHours.TabIndex = 6
        '
        'nlbPayLevelAutoAdjustDate
        '
        Me.nlbPayLevelAutoAdjustDate.Location = New System.Drawing.Point(20, 268)
        Me.nlbPayLevelAutoAdjustDate.Name = "nlbPayLevelAutoAdjustDate"
        Me.nlbPayLevelAutoAdjustDate.Size = New System.Drawing.Size(220, 20)
        Me.nlbPayLevelAutoAdjustDate.TabIndex = 7
        '
        'nlbPayLevelAutoAdjust
        '
        Me.nlbPayLevelAutoAdjust.Location = New System.Drawing.Point(20, 296)
        Me.nlbPayLevelAutoAdjust.Name = "nlbPayLevelAutoAdjust"
        Me.nlbPayLevelAutoAdjust.Size = New System.Drawing.Size(220, 20)
        Me.nlbPayLevelAutoAdjust.TabIndex = 8
        '
        'nlbPayLevel
        '
        Me.nlbPayLevel.Location = New System.Drawing.Point(20, 324)
        Me.nlbPayLevel.Name = "nlbPayLevel"
        Me.nlbPayLevel.Size = New System.Drawing.Size(220, 20)
        Me.nlbPayLevel.TabIndex = 9
        '
        'nlbPayGroup
        '
        Me.nlbPayGroup.Location = New System.Drawing.Point(20, 352)
        Me.nlbPayGroup.Name = "nlbPayGroup"
        Me.nlbPayGroup.Size = New System.Drawing.Size(220, 20)
        Me.nlbPayGroup.TabIndex = 10
        '
        'ncoPayLevelAutoAdjust
        '
        Me.ncoPayLevelAutoAdjust.Location = New System.Drawing.Point(20, 380)
        Me.ncoPayLevelAutoAdjust.Name = "ncoPayLevelAutoAdjust"
        Me.ncoPayLevelAutoAdjust.Size = New System.Drawing.Size(260, 30)
        Me.ncoPayLevelAutoAdjust.TabIndex = 11
        '
        'ncoPayLevel
        '
        Me.ncoPayLevel.Location = New System.Drawing.Point(20, 418)
        Me.ncoPayLevel.Name = "ncoPayLevel"
        Me.ncoPayLevel.Size = New System.Drawing.Size(260, 30)
        Me.ncoPayLevel.TabIndex = 12
        '
        'ncoPayGroup
        '
        Me.ncoPayGroup.Location = New System.Drawing.Point(20, 456)
        Me.ncoPayGroup.Name = "ncoPayGroup"
        Me.ncoPayGroup.Size = New System.Drawing.Size(260, 30)
        Me.ncoPayGroup.TabIndex = 13
        '
        'ndtPayLevelAutoAdjust
        '
        Me.ndtPayLevelAutoAdjust.Location = New System.Drawing.Point(20, 494)
        Me.ndtPayLevelAutoAdjust.Name = "ndtPayLevelAutoAdjust"
        Me.ndtPayLevelAutoAdjust.Size = New System.Drawing.Size(145, 33)
        Me.ndtPayLevelAutoAdjust.TabIndex = 14
        '
        'nckManualHours
        '
        Me.nckManualHours.Location = New System.Drawing.Point(20, 535)
        Me.nckManualHours.Name = "nckManualHours"
        Me.nckManualHours.Size = New System.Drawing.Size(360, 30)
        Me.nckManualHours.TabIndex = 15
        '
        'nbtManualHours
        '
        Me.nbtManualHours.Location = New System.Drawing.Point(20, 573)
        Me.nbtManualHours.Name = "nbtManualHours"
        Me.nbtManualHours.Size = New System.Drawing.Size(140, 33)
        Me.nbtManualHours.TabIndex = 16
        '
        'pnlRates2
        '
        Me.pnlRates2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlRates2.AutoScroll = True
        Me.pnlRates2.BackColor = System.Drawing.Color.White
        Me.pnlRates2.Controls.Add(Me.nbtRefreshMYOB)
        Me.pnlRates2.Controls.Add(Me.nlbCasLoad)
        Me.pnlRates2.Controls.Add(Me.pnlRateGrid)
        Me.pnlRates2.Controls.Add(Me.NewLabel13)
        Me.pnlRates2.Controls.Add(Me.ngrRates)
        Me.pnlRates2.Controls.Add(Me.pnlEntGrid)
        Me.pnlRates2.Controls.Add(Me.nlbEntitlements)
        Me.pnlRates2.Controls.Add(Me.nlvEntitlements)
        Me.pnlRates2.Controls.Add(Me.pnlAloGrid)
        Me.pnlRates2.Controls.Add(Me.nlbAllow)
        Me.pnlRates2.Controls.Add(Me.ngrAllowDeduct)
        Me.pnlRates2.Location = New System.Drawing.Point(6, 272)
        Me.pnlRates2.Name = "pnlRates2"
        Me.pnlRates2.Size = New System.Drawing.Size(1008, 330)
        Me.pnlRates2.TabIndex = 4
        '
        'nbtRefreshMYOB
        '
        Me.nbtRefreshMYOB.Location = New System.Drawing.Point(20, 12)
        Me.nbtRefreshMYOB.Name = "nbtRefreshMYOB"
        Me.nbtRefreshMYOB.Size = New System.Drawing.Size(140, 33)
        Me.nbtRefreshMYOB.TabIndex = 0
        '
        'nlbCasLoad
        '
        Me.nlbCasLoad.Location = New System.Drawing.Point(20, 53)
        Me.nlbCasLoad.Name = "nlbCasLoad"
        Me.nlbCasLoad.Size = New System.Drawing.Size(220, 20)
        Me.nlbCasLoad.TabIndex = 1
        '
        'pnlRateGrid
        '
        Me.pnlRateGrid.Location = New System.Drawing.Point(20, 81)
        Me.pnlRateGrid.Name = "pnlRateGrid"
        Me.pnlRateGrid.Size = New System.Drawing.Size(600, 40)
        Me.pnlRateGrid.TabIndex = 2
        '
        'NewLabel13
        '
        Me.NewLabel13.Location = New System.Drawing.Point(20, 129)
        Me.NewLabel13.Name = "NewLabel13"
        Me.NewLabel13.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel13.TabIndex = 3
        '
        'ngrRates
        '
        Me.ngrRates.Location = New System.Drawing.Point(20, 157)
        Me.ngrRates.Name = "ngrRates"
        Me.ngrRates.Size = New System.Drawing.Size(600, 200)
        Me.ngrRates.TabIndex = 4
        '
        'pnlEntGrid
        '
        Me.pnlEntGrid.Location = New System.Drawing.Point(20, 365)
        Me.pnlEntGrid.Name = "pnlEntGrid"
        Me.pnlEntGrid.Size = New System.Drawing.Size(600, 40)
        Me.pnlEntGrid.TabIndex = 5
        '
        'nlbEntitlements
        '
        Me.nlbEntitlements.Location = New System.Drawing.Point(20, 413)
        Me.nlbEntitlements.Name = "nlbEntitlements"
        Me.nlbEntitlements.Size = New System.Drawing.Size(220, 20)
        Me.nlbEntitlements.TabIndex = 6
        '
        'nlvEntitlements
        '
        Me.nlvEntitlements.Location = New System.Drawing.Point(20, 441)
        Me.nlvEntitlements.Name = "nlvEntitlements"
        Me.nlvEntitlements.Size = New System.Drawing.Size(600, 200)
        Me.nlvEntitlements.TabIndex = 7
        '
        'pnlAloGrid
        '
        Me.pnlAloGrid.Location = New System.Drawing.Point(20, 649)
        Me.pnlAloGrid.Name = "pnlAloGrid"
        Me.pnlAloGrid.Size = New System.Drawing.Size(600, 40)
        Me.pnlAloGrid.TabIndex = 8
        '
        'nlbAllow
        '
        Me.nlbAllow.Location = New System.Drawing.Point(20, 697)
        Me.nlbAllow.Name = "nlbAllow"
        Me.nlbAllow.Size = New System.Drawing.Size(220, 20)
        Me.nlbAllow.TabIndex = 9
        '
        'ngrAllowDeduct
        '
        Me.ngrAllowDeduct.Location = New System.Drawing.Point(20, 725)
        Me.ngrAllowDeduct.Name = "ngrAllowDeduct"
        Me.ngrAllowDeduct.Size = New System.Drawing.Size(600, 200)
        Me.ngrAllowDeduct.TabIndex = 10
        '
        'pnlStores
        '
        Me.pnlStores.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlStores.AutoScroll = True
        Me.pnlStores.BackColor = System.Drawing.Color.White
        Me.pnlStores.Controls.Add(Me.nlvAlsoWorksAt)
        Me.pnlStores.Controls.Add(Me.NewLabel9)
        Me.pnlStores.Controls.Add(Me.ncoMainStore)
        Me.pnlStores.Location = New System.Drawing.Point(6, 272)
        Me.pnlStores.Name = "pnlStores"
        Me.pnlStores.Size = New System.Drawing.Size(1008, 330)
        Me.pnlStores.TabIndex = 5
        '
        'nlvAlsoWorksAt
        '
        Me.nlvAlsoWorksAt.Location = New System.Drawing.Point(20, 12)
        Me.nlvAlsoWorksAt.Name = "nlvAlsoWorksAt"
        Me.nlvAlsoWorksAt.Size = New System.Drawing.Size(600, 200)
        Me.nlvAlsoWorksAt.TabIndex = 0
        '
        'NewLabel9
        '
        Me.NewLabel9.Location = New System.Drawing.Point(20, 220)
        Me.NewLabel9.Name = "NewLabel9"
        Me.NewLabel9.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel9.TabIndex = 1
        '
        'ncoMainStore
        '
        Me.ncoMainStore.Location = New System.Drawing.Point(20, 248)
        Me.ncoMainStore.Name = "ncoMainStore"
        Me.ncoMainStore.Size = New System.Drawing.Size(260, 30)
        Me.ncoMainStore.TabIndex = 2
        '
        'pnlRostering
        '
        Me.pnlRostering.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlRostering.AutoScroll = True
        Me.pnlRostering.BackColor = System.Drawing.Color.White
        Me.pnlRostering.Controls.Add(Me.ngrDepartments)
        Me.pnlRostering.Controls.Add(Me.nlbDept)
        Me.pnlRostering.Controls.Add(Me.ncoDepartment)
        Me.pnlRostering.Controls.Add(Me.nckLimitHours)
        Me.pnlRostering.Controls.Add(Me.nudLimitHours)
        Me.pnlRostering.Controls.Add(Me.nckMinHours)
        Me.pnlRostering.Controls.Add(Me.nudMinHours)
        Me.pnlRostering.Location = New System.Drawing.Point(6, 272)
        Me.pnlRostering.Name = "pnlRostering"
        Me.pnlRostering.Size = New System.Drawing.Size(1008, 330)
        Me.pnlRostering.TabIndex = 6
        '
        'ngrDepartments
        '
        Me.ngrDepartments.Location = New System.Drawing.Point(20, 12)
        Me.ngrDepartments.Name = "ngrDepartments"
        Me.ngrDepartments.Size = New System.Drawing.Size(600, 200)
        Me.ngrDepartments.TabIndex = 0
        '
        'nlbDept
        '
        Me.nlbDept.Location = New System.Drawing.Point(20, 220)
        Me.nlbDept.Name = "nlbDept"
        Me.nlbDept.Size = New System.Drawing.Size(220, 20)
        Me.nlbDept.TabIndex = 1
        '
        'ncoDepartment
        '
        Me.ncoDepartment.Location = New System.Drawing.Point(20, 248)
        Me.ncoDepartment.Name = "ncoDepartment"
        Me.ncoDepartment.Size = New System.Drawing.Size(260, 30)
        Me.ncoDepartment.TabIndex = 2
        '
        'nckLimitHours
        '
        Me.nckLimitHours.Location = New System.Drawing.Point(20, 286)
        Me.nckLimitHours.Name = "nckLimitHours"
        Me.nckLimitHours.Size = New System.Drawing.Size(360, 30)
        Me.nckLimitHours.TabIndex = 3
        '
        'nudLimitHours
        '
        Me.nudLimitHours.Location = New System.Drawing.Point(20, 324)
        Me.nudLimitHours.Name = "nudLimitHours"
        Me.nudLimitHours.Size = New System.Drawing.Size(100, 30)
        Me.nudLimitHours.TabIndex = 4
        '
        'nckMinHours
        '
        Me.nckMinHours.Location = New System.Drawing.Point(20, 362)
        Me.nckMinHours.Name = "nckMinHours"
        Me.nckMinHours.Size = New System.Drawing.Size(360, 30)
        Me.nckMinHours.TabIndex = 5
        '
        'nudMinHours
        '
        Me.nudMinHours.Location = New System.Drawing.Point(20, 400)
        Me.nudMinHours.Name = "nudMinHours"
        Me.nudMinHours.Size = New System.Drawing.Size(100, 30)
        Me.nudMinHours.TabIndex = 6
        '
        'pnlOptions
        '
        Me.pnlOptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlOptions.AutoScroll = True
        Me.pnlOptions.BackColor = System.Drawing.Color.White
        Me.pnlOptions.Controls.Add(Me.nckContractor)
        Me.pnlOptions.Controls.Add(Me.nckHideFromNonAdmin)
        Me.pnlOptions.Controls.Add(Me.nckClockOnWithPassword)
        Me.pnlOptions.Controls.Add(Me.nckNoRosterPrint)
        Me.pnlOptions.Controls.Add(Me.nckNoClockIn)
        Me.pnlOptions.Controls.Add(Me.nckExludeFromBudgets)
        Me.pnlOptions.Controls.Add(Me.nckHideOnPayrollReports)
        Me.pnlOptions.Controls.Add(Me.nckNotToPayroll)
        Me.pnlOptions.Controls.Add(Me.ngcMobileOld)
        Me.pnlOptions.Controls.Add(Me.NewLabel7)
        Me.pnlOptions.Controls.Add(Me.NewLabel6)
        Me.pnlOptions.Controls.Add(Me.NewLabel5)
        Me.pnlOptions.Controls.Add(Me.NewLabel4)
        Me.pnlOptions.Controls.Add(Me.nllMobileOld)
        Me.pnlOptions.Controls.Add(Me.ntbMobileOldInstructions)
        Me.pnlOptions.Controls.Add(Me.nbtMobileOldSendEmail)
        Me.pnlOptions.Controls.Add(Me.ntbMobileOldPassword)
        Me.pnlOptions.Controls.Add(Me.ntbMobileOldUsername)
        Me.pnlOptions.Controls.Add(Me.ntbMobileOldClient)
        Me.pnlOptions.Controls.Add(Me.ngcMobileNew)
        Me.pnlOptions.Controls.Add(Me.nllMobileNew)
        Me.pnlOptions.Controls.Add(Me.NewLabel8)
        Me.pnlOptions.Controls.Add(Me.ntbMobileNewUsernameEmail)
        Me.pnlOptions.Controls.Add(Me.ntbMobileNewPortalRequired)
        Me.pnlOptions.Controls.Add(Me.ntbMobileNewInstructions)
        Me.pnlOptions.Controls.Add(Me.nbtMobileNewSendEmail)
        Me.pnlOptions.Controls.Add(Me.nlchkShiftPerWeek)
        Me.pnlOptions.Controls.Add(Me.nlupdShiftPerWeek)
        Me.pnlOptions.Controls.Add(Me.nckHideOnEndOfDay)
        Me.pnlOptions.Controls.Add(Me.nlblFlareID)
        Me.pnlOptions.Location = New System.Drawing.Point(6, 272)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(1008, 330)
        Me.pnlOptions.TabIndex = 7
        '
        'nckContractor
        '
        Me.nckContractor.Location = New System.Drawing.Point(20, 12)
        Me.nckContractor.Name = "nckContractor"
        Me.nckContractor.Size = New System.Drawing.Size(360, 25)
        Me.nckContractor.TabIndex = 0
        '
        'nckHideFromNonAdmin
        '
        Me.nckHideFromNonAdmin.Location = New System.Drawing.Point(20, 45)
        Me.nckHideFromNonAdmin.Name = "nckHideFromNonAdmin"
        Me.nckHideFromNonAdmin.Size = New System.Drawing.Size(360, 25)
        Me.nckHideFromNonAdmin.TabIndex = 1
        '
        'nckClockOnWithPassword
        '
        Me.nckClockOnWithPassword.Location = New System.Drawing.Point(20, 78)
        Me.nckClockOnWithPassword.Name = "nckClockOnWithPassword"
        Me.nckClockOnWithPassword.Size = New System.Drawing.Size(360, 25)
        Me.nckClockOnWithPassword.TabIndex = 2
        '
        'nckNoRosterPrint
        '
        Me.nckNoRosterPrint.Location = New System.Drawing.Point(20, 111)
        Me.nckNoRosterPrint.Name = "nckNoRosterPrint"
        Me.nckNoRosterPrint.Size = New System.Drawing.Size(360, 25)
        Me.nckNoRosterPrint.TabIndex = 3
        '
        'nckNoClockIn
        '
        Me.nckNoClockIn.Location = New System.Drawing.Point(20, 144)
        Me.nckNoClockIn.Name = "nckNoClockIn"
        Me.nckNoClockIn.Size = New System.Drawing.Size(360, 25)
        Me.nckNoClockIn.TabIndex = 4
        '
        'nckExludeFromBudgets
        '
        Me.nckExludeFromBudgets.Location = New System.Drawing.Point(20, 177)
        Me.nckExludeFromBudgets.Name = "nckExludeFromBudgets"
        Me.nckExludeFromBudgets.Size = New System.Drawing.Size(360, 25)
        Me.nckExludeFromBudgets.TabIndex = 5
        '
        'nckHideOnPayrollReports
        '
        Me.nckHideOnPayrollReports.Location = New System.Drawing.Point(20, 210)
        Me.nckHideOnPayrollReports.Name = "nckHideOnPayrollReports"
        Me.nckHideOnPayrollReports.Size = New System.Drawing.Size(360, 25)
        Me.nckHideOnPayrollReports.TabIndex = 6
        '
        'nckNotToPayroll
        '
        Me.nckNotToPayroll.Location = New System.Drawing.Point(20, 243)
        Me.nckNotToPayroll.Name = "nckNotToPayroll"
        Me.nckNotToPayroll.Size = New System.Drawing.Size(360, 25)
        Me.nckNotToPayroll.TabIndex = 7
        '
        'ngcMobileOld
        '
        Me.ngcMobileOld.Location = New System.Drawing.Point(20, 276)
        Me.ngcMobileOld.Name = "ngcMobileOld"
        Me.ngcMobileOld.Size = New System.Drawing.Size(360, 30)
        Me.ngcMobileOld.TabIndex = 8
        '
        'NewLabel7
        '
        Me.NewLabel7.Location = New System.Drawing.Point(20, 314)
        Me.NewLabel7.Name = "NewLabel7"
        Me.NewLabel7.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel7.TabIndex = 9
        '
        'NewLabel6
        '
        Me.NewLabel6.Location = New System.Drawing.Point(20, 342)
        Me.NewLabel6.Name = "NewLabel6"
        Me.NewLabel6.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel6.TabIndex = 10
        '
        'NewLabel5
        '
        Me.NewLabel5.Location = New System.Drawing.Point(20, 370)
        Me.NewLabel5.Name = "NewLabel5"
        Me.NewLabel5.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel5.TabIndex = 11
        '
        'NewLabel4
        '
        Me.NewLabel4.Location = New System.Drawing.Point(20, 398)
        Me.NewLabel4.Name = "NewLabel4"
        Me.NewLabel4.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel4.TabIndex = 12
        '
        'nllMobileOld
        '
        Me.nllMobileOld.Location = New System.Drawing.Point(20, 426)
        Me.nllMobileOld.Name = "nllMobileOld"
        Me.nllMobileOld.Size = New System.Drawing.Size(220, 20)
        Me.nllMobileOld.TabIndex = 13
        '
        'ntbMobileOldInstructions
        '
        Me.ntbMobileOldInstructions.Location = New System.Drawing.Point(20, 454)
        Me.ntbMobileOldInstructions.Name = "ntbMobileOldInstructions"
        Me.ntbMobileOldInstructions.Size = New System.Drawing.Size(300, 30)
        Me.ntbMobileOldInstructions.TabIndex = 14
        '
        'nbtMobileOldSendEmail
        '
        Me.nbtMobileOldSendEmail.Location = New System.Drawing.Point(20, 492)
        Me.nbtMobileOldSendEmail.Name = "nbtMobileOldSendEmail"
        Me.nbtMobileOldSendEmail.Size = New System.Drawing.Size(140, 33)
        Me.nbtMobileOldSendEmail.TabIndex = 15
        '
        'ntbMobileOldPassword
        '
        Me.ntbMobileOldPassword.Location = New System.Drawing.Point(20, 533)
        Me.ntbMobileOldPassword.Name = "ntbMobileOldPassword"
        Me.ntbMobileOldPassword.Size = New System.Drawing.Size(300, 30)
        Me.ntbMobileOldPassword.TabIndex = 16
        '
        'ntbMobileOldUsername
        '
        Me.ntbMobileOldUsername.Location = New System.Drawing.Point(20, 571)
        Me.ntbMobileOldUsername.Name = "ntbMobileOldUsername"
        Me.ntbMobileOldUsername.Size = New System.Drawing.Size(300, 30)
        Me.ntbMobileOldUsername.TabIndex = 17
        '
        'ntbMobileOldClient
        '
        Me.ntbMobileOldClient.Location = New System.Drawing.Point(20, 609)
        Me.ntbMobileOldClient.Name = "ntbMobileOldClient"
        Me.ntbMobileOldClient.Size = New System.Drawing.Size(300, 30)
        Me.ntbMobileOldClient.TabIndex = 18
        '
        'ngcMobileNew
        '
        Me.ngcMobileNew.Location = New System.Drawing.Point(20, 647)
        Me.ngcMobileNew.Name = "ngcMobileNew"
        Me.ngcMobileNew.Size = New System.Drawing.Size(360, 30)
        Me.ngcMobileNew.TabIndex = 19
        '
        'nllMobileNew
        '
        Me.nllMobileNew.Location = New System.Drawing.Point(20, 685)
        Me.nllMobileNew.Name = "nllMobileNew"
        Me.nllMobileNew.Size = New System.Drawing.Size(220, 20)
        Me.nllMobileNew.TabIndex = 20
        '
        'NewLabel8
        '
        Me.NewLabel8.Location = New System.Drawing.Point(20, 713)
        Me.NewLabel8.Name = "NewLabel8"
        Me.NewLabel8.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel8.TabIndex = 21
        '
        'ntbMobileNewUsernameEmail
        '
        Me.ntbMobileNewUsernameEmail.Location = New System.Drawing.Point(20, 741)
        Me.ntbMobileNewUsernameEmail.Name = "ntbMobileNewUsernameEmail"
        Me.ntbMobileNewUsernameEmail.Size = New System.Drawing.Size(300, 30)
        Me.ntbMobileNewUsernameEmail.TabIndex = 22
        '
        'ntbMobileNewPortalRequired
        '
        Me.ntbMobileNewPortalRequired.Location = New System.Drawing.Point(20, 779)
        Me.ntbMobileNewPortalRequired.Name = "ntbMobileNewPortalRequired"
        Me.ntbMobileNewPortalRequired.Size = New System.Drawing.Size(300, 30)
        Me.ntbMobileNewPortalRequired.TabIndex = 23
        '
        'ntbMobileNewInstructions
        '
        Me.ntbMobileNewInstructions.Location = New System.Drawing.Point(20, 817)
        Me.ntbMobileNewInstructions.Name = "ntbMobileNewInstructions"
        Me.ntbMobileNewInstructions.Size = New System.Drawing.Size(300, 30)
        Me.ntbMobileNewInstructions.TabIndex = 24
        '
        'nbtMobileNewSendEmail
        '
        Me.nbtMobileNewSendEmail.Location = New System.Drawing.Point(20, 855)
        Me.nbtMobileNewSendEmail.Name = "nbtMobileNewSendEmail"
        Me.nbtMobileNewSendEmail.Size = New System.Drawing.Size(140, 33)
        Me.nbtMobileNewSendEmail.TabIndex = 25
        '
        'nlchkShiftPerWeek
        '
        Me.nlchkShiftPerWeek.Location = New System.Drawing.Point(20, 896)
        Me.nlchkShiftPerWeek.Name = "nlchkShiftPerWeek"
        Me.nlchkShiftPerWeek.Size = New System.Drawing.Size(360, 30)
        Me.nlchkShiftPerWeek.TabIndex = 26
        '
        'nlupdShiftPerWeek
        '
        Me.nlupdShiftPerWeek.Location = New System.Drawing.Point(20, 934)
        Me.nlupdShiftPerWeek.Name = "nlupdShiftPerWeek"
        Me.nlupdShiftPerWeek.Size = New System.Drawing.Size(100, 30)
        Me.nlupdShiftPerWeek.TabIndex = 27
        '
        'nckHideOnEndOfDay
        '
        Me.nckHideOnEndOfDay.Location = New System.Drawing.Point(20, 972)
        Me.nckHideOnEndOfDay.Name = "nckHideOnEndOfDay"
        Me.nckHideOnEndOfDay.Size = New System.Drawing.Size(360, 25)
        Me.nckHideOnEndOfDay.TabIndex = 28
        '
        'nlblFlareID
        '
        Me.nlblFlareID.Location = New System.Drawing.Point(20, 1005)
        Me.nlblFlareID.Name = "nlblFlareID"
        Me.nlblFlareID.Size = New System.Drawing.Size(220, 20)
        Me.nlblFlareID.TabIndex = 29
        '
        'pnlQualifications
        '
        Me.pnlQualifications.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlQualifications.AutoScroll = True
        Me.pnlQualifications.BackColor = System.Drawing.Color.White
        Me.pnlQualifications.Controls.Add(Me.nbtAddQual)
        Me.pnlQualifications.Controls.Add(Me.nbtDelQual)
        Me.pnlQualifications.Controls.Add(Me.ngrQualifications)
        Me.pnlQualifications.Location = New System.Drawing.Point(6, 272)
        Me.pnlQualifications.Name = "pnlQualifications"
        Me.pnlQualifications.Size = New System.Drawing.Size(1008, 330)
        Me.pnlQualifications.TabIndex = 8
        '
        'nbtAddQual
        '
        Me.nbtAddQual.Location = New System.Drawing.Point(20, 12)
        Me.nbtAddQual.Name = "nbtAddQual"
        Me.nbtAddQual.Size = New System.Drawing.Size(140, 33)
        Me.nbtAddQual.TabIndex = 0
        '
        'nbtDelQual
        '
        Me.nbtDelQual.Location = New System.Drawing.Point(20, 53)
        Me.nbtDelQual.Name = "nbtDelQual"
        Me.nbtDelQual.Size = New System.Drawing.Size(140, 33)
        Me.nbtDelQual.TabIndex = 1
        '
        'ngrQualifications
        '
        Me.ngrQualifications.Location = New System.Drawing.Point(20, 94)
        Me.ngrQualifications.Name = "ngrQualifications"
        Me.ngrQualifications.Size = New System.Drawing.Size(600, 200)
        Me.ngrQualifications.TabIndex = 2
        '
        'pnlAccruals
        '
        Me.pnlAccruals.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAccruals.AutoScroll = True
        Me.pnlAccruals.BackColor = System.Drawing.Color.White
        Me.pnlAccruals.Controls.Add(Me.nlbBalanceAsAt)
        Me.pnlAccruals.Controls.Add(Me.ndtBalanceAsAt)
        Me.pnlAccruals.Controls.Add(Me.nbtPrint)
        Me.pnlAccruals.Controls.Add(Me.nbtAdjust)
        Me.pnlAccruals.Controls.Add(Me.nlvAccruals)
        Me.pnlAccruals.Location = New System.Drawing.Point(6, 272)
        Me.pnlAccruals.Name = "pnlAccruals"
        Me.pnlAccruals.Size = New System.Drawing.Size(1008, 330)
        Me.pnlAccruals.TabIndex = 9
        '
        'nlbBalanceAsAt
        '
        Me.nlbBalanceAsAt.Location = New System.Drawing.Point(20, 12)
        Me.nlbBalanceAsAt.Name = "nlbBalanceAsAt"
        Me.nlbBalanceAsAt.Size = New System.Drawing.Size(220, 20)
        Me.nlbBalanceAsAt.TabIndex = 0
        '
        'ndtBalanceAsAt
        '
        Me.ndtBalanceAsAt.Location = New System.Drawing.Point(20, 40)
        Me.ndtBalanceAsAt.Name = "ndtBalanceAsAt"
        Me.ndtBalanceAsAt.Size = New System.Drawing.Size(145, 33)
        Me.ndtBalanceAsAt.TabIndex = 1
        '
        'nbtPrint
        '
        Me.nbtPrint.Location = New System.Drawing.Point(20, 81)
        Me.nbtPrint.Name = "nbtPrint"
        Me.nbtPrint.Size = New System.Drawing.Size(140, 33)
        Me.nbtPrint.TabIndex = 2
        '
        'nbtAdjust
        '
        Me.nbtAdjust.Location = New System.Drawing.Point(20, 122)
        Me.nbtAdjust.Name = "nbtAdjust"
        Me.nbtAdjust.Size = New System.Drawing.Size(140, 33)
        Me.nbtAdjust.TabIndex = 3
        '
        'nlvAccruals
        '
        Me.nlvAccruals.Location = New System.Drawing.Point(20, 163)
        Me.nlvAccruals.Name = "nlvAccruals"
        Me.nlvAccruals.Size = New System.Drawing.Size(600, 200)
        Me.nlvAccruals.TabIndex = 4
        '
        'pnlLeave
        '
        Me.pnlLeave.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLeave.AutoScroll = True
        Me.pnlLeave.BackColor = System.Drawing.Color.White
        Me.pnlLeave.Controls.Add(Me.nbtCopyTemplEmp)
        Me.pnlLeave.Controls.Add(Me.nbtCopyTemplWeek)
        Me.pnlLeave.Controls.Add(Me.nlbTemplateFrom)
        Me.pnlLeave.Controls.Add(Me.NewLabel1)
        Me.pnlLeave.Controls.Add(Me.nlbWorkday)
        Me.pnlLeave.Controls.Add(Me.pnlNLLeaveStrips)
        Me.pnlLeave.Controls.Add(Me.ndtTemplateFrom)
        Me.pnlLeave.Controls.Add(Me.ncoTemplateWeek)
        Me.pnlLeave.Controls.Add(Me.nbtDeleteTemplate)
        Me.pnlLeave.Controls.Add(Me.nbtCreateTemplate)
        Me.pnlLeave.Controls.Add(Me.nudWorkday)
        Me.pnlLeave.Location = New System.Drawing.Point(6, 272)
        Me.pnlLeave.Name = "pnlLeave"
        Me.pnlLeave.Size = New System.Drawing.Size(1008, 330)
        Me.pnlLeave.TabIndex = 10
        '
        'nbtCopyTemplEmp
        '
        Me.nbtCopyTemplEmp.Location = New System.Drawing.Point(20, 12)
        Me.nbtCopyTemplEmp.Name = "nbtCopyTemplEmp"
        Me.nbtCopyTemplEmp.Size = New System.Drawing.Size(140, 33)
        Me.nbtCopyTemplEmp.TabIndex = 0
        '
        'nbtCopyTemplWeek
        '
        Me.nbtCopyTemplWeek.Location = New System.Drawing.Point(20, 53)
        Me.nbtCopyTemplWeek.Name = "nbtCopyTemplWeek"
        Me.nbtCopyTemplWeek.Size = New System.Drawing.Size(140, 33)
        Me.nbtCopyTemplWeek.TabIndex = 1
        '
        'nlbTemplateFrom
        '
        Me.nlbTemplateFrom.Location = New System.Drawing.Point(20, 94)
        Me.nlbTemplateFrom.Name = "nlbTemplateFrom"
        Me.nlbTemplateFrom.Size = New System.Drawing.Size(220, 20)
        Me.nlbTemplateFrom.TabIndex = 2
        '
        'NewLabel1
        '
        Me.NewLabel1.Location = New System.Drawing.Point(20, 122)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel1.TabIndex = 3
        '
        'nlbWorkday
        '
        Me.nlbWorkday.Location = New System.Drawing.Point(20, 150)
        Me.nlbWorkday.Name = "nlbWorkday"
        Me.nlbWorkday.Size = New System.Drawing.Size(220, 20)
        Me.nlbWorkday.TabIndex = 4
        '
        'pnlNLLeaveStrips
        '
        Me.pnlNLLeaveStrips.Location = New System.Drawing.Point(20, 178)
        Me.pnlNLLeaveStrips.Name = "pnlNLLeaveStrips"
        Me.pnlNLLeaveStrips.Size = New System.Drawing.Size(600, 40)
        Me.pnlNLLeaveStrips.TabIndex = 5
        '
        'ndtTemplateFrom
        '
        Me.ndtTemplateFrom.Location = New System.Drawing.Point(20, 226)
        Me.ndtTemplateFrom.Name = "ndtTemplateFrom"
        Me.ndtTemplateFrom.Size = New System.Drawing.Size(145, 33)
        Me.ndtTemplateFrom.TabIndex = 6
        '
        'ncoTemplateWeek
        '
        Me.ncoTemplateWeek.Location = New System.Drawing.Point(20, 267)
        Me.ncoTemplateWeek.Name = "ncoTemplateWeek"
        Me.ncoTemplateWeek.Size = New System.Drawing.Size(260, 30)
        Me.ncoTemplateWeek.TabIndex = 7
        '
        'nbtDeleteTemplate
        '
        Me.nbtDeleteTemplate.Location = New System.Drawing.Point(20, 305)
        Me.nbtDeleteTemplate.Name = "nbtDeleteTemplate"
        Me.nbtDeleteTemplate.Size = New System.Drawing.Size(140, 33)
        Me.nbtDeleteTemplate.TabIndex = 8
        '
        'nbtCreateTemplate
        '
        Me.nbtCreateTemplate.Location = New System.Drawing.Point(20, 346)
        Me.nbtCreateTemplate.Name = "nbtCreateTemplate"
        Me.nbtCreateTemplate.Size = New System.Drawing.Size(140, 33)
        Me.nbtCreateTemplate.TabIndex = 9
        '
        'nudWorkday
        '
        Me.nudWorkday.Location = New System.Drawing.Point(20, 387)
        Me.nudWorkday.Name = "nudWorkday"
        Me.nudWorkday.Size = New System.Drawing.Size(100, 30)
        Me.nudWorkday.TabIndex = 10
        '
        'pnlOverrides
        '
        Me.pnlOverrides.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlOverrides.AutoScroll = True
        Me.pnlOverrides.BackColor = System.Drawing.Color.White
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideHideOnClockListSet)
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideHideOnClockListValue)
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideMinHoursSet)
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideMinHoursValue)
        Me.pnlOverrides.Controls.Add(Me.nupdOverrideMinHoursValue)
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideLimitHoursSet)
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideLimitHoursValue)
        Me.pnlOverrides.Controls.Add(Me.nupdOverrideLimitHoursValue)
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideEmailSet)
        Me.pnlOverrides.Controls.Add(Me.NewLabel11)
        Me.pnlOverrides.Controls.Add(Me.ntxtOverrideEmailValue)
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideMobileSet)
        Me.pnlOverrides.Controls.Add(Me.NewLabel10)
        Me.pnlOverrides.Controls.Add(Me.ntxtOverrideMobileValue)
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideHideFromNonAdminSet)
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideHideFromNonAdminValue)
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideExcludeFromBudgetsSet)
        Me.pnlOverrides.Controls.Add(Me.nchkOverrideExcludeFromBudgetsValue)
        Me.pnlOverrides.Location = New System.Drawing.Point(6, 272)
        Me.pnlOverrides.Name = "pnlOverrides"
        Me.pnlOverrides.Size = New System.Drawing.Size(1008, 330)
        Me.pnlOverrides.TabIndex = 11
        '
        'nchkOverrideHideOnClockListSet
        '
        Me.nchkOverrideHideOnClockListSet.Location = New System.Drawing.Point(20, 12)
        Me.nchkOverrideHideOnClockListSet.Name = "nchkOverrideHideOnClockListSet"
        Me.nchkOverrideHideOnClockListSet.Size = New System.Drawing.Size(360, 30)
        Me.nchkOverrideHideOnClockListSet.TabIndex = 0
        '
        'nchkOverrideHideOnClockListValue
        '
        Me.nchkOverrideHideOnClockListValue.Location = New System.Drawing.Point(20, 50)
        Me.nchkOverrideHideOnClockListValue.Name = "nchkOverrideHideOnClockListValue"
        Me.nchkOverrideHideOnClockListValue.Size = New System.Drawing.Size(360, 25)
        Me.nchkOverrideHideOnClockListValue.TabIndex = 1
        '
        'nchkOverrideMinHoursSet
        '
        Me.nchkOverrideMinHoursSet.Location = New System.Drawing.Point(20, 83)
        Me.nchkOverrideMinHoursSet.Name = "nchkOverrideMinHoursSet"
        Me.nchkOverrideMinHoursSet.Size = New System.Drawing.Size(360, 30)
        Me.nchkOverrideMinHoursSet.TabIndex = 2
        '
        'nchkOverrideMinHoursValue
        '
        Me.nchkOverrideMinHoursValue.Location = New System.Drawing.Point(20, 121)
        Me.nchkOverrideMinHoursValue.Name = "nchkOverrideMinHoursValue"
        Me.nchkOverrideMinHoursValue.Size = New System.Drawing.Size(360, 30)
        Me.nchkOverrideMinHoursValue.TabIndex = 3
        '
        'nupdOverrideMinHoursValue
        '
        Me.nupdOverrideMinHoursValue.Location = New System.Drawing.Point(20, 159)
        Me.nupdOverrideMinHoursValue.Name = "nupdOverrideMinHoursValue"
        Me.nupdOverrideMinHoursValue.Size = New System.Drawing.Size(100, 30)
        Me.nupdOverrideMinHoursValue.TabIndex = 4
        '
        'nchkOverrideLimitHoursSet
        '
        Me.nchkOverrideLimitHoursSet.Location = New System.Drawing.Point(20, 197)
        Me.nchkOverrideLimitHoursSet.Name = "nchkOverrideLimitHoursSet"
        Me.nchkOverrideLimitHoursSet.Size = New System.Drawing.Size(360, 30)
        Me.nchkOverrideLimitHoursSet.TabIndex = 5
        '
        'nchkOverrideLimitHoursValue
        '
        Me.nchkOverrideLimitHoursValue.Location = New System.Drawing.Point(20, 235)
        Me.nchkOverrideLimitHoursValue.Name = "nchkOverrideLimitHoursValue"
        Me.nchkOverrideLimitHoursValue.Size = New System.Drawing.Size(360, 30)
        Me.nchkOverrideLimitHoursValue.TabIndex = 6
        '
        'nupdOverrideLimitHoursValue
        '
        Me.nupdOverrideLimitHoursValue.Location = New System.Drawing.Point(20, 273)
        Me.nupdOverrideLimitHoursValue.Name = "nupdOverrideLimitHoursValue"
        Me.nupdOverrideLimitHoursValue.Size = New System.Drawing.Size(100, 30)
        Me.nupdOverrideLimitHoursValue.TabIndex = 7
        '
        'nchkOverrideEmailSet
        '
        Me.nchkOverrideEmailSet.Location = New System.Drawing.Point(20, 311)
        Me.nchkOverrideEmailSet.Name = "nchkOverrideEmailSet"
        Me.nchkOverrideEmailSet.Size = New System.Drawing.Size(360, 30)
        Me.nchkOverrideEmailSet.TabIndex = 8
        '
        'NewLabel11
        '
        Me.NewLabel11.Location = New System.Drawing.Point(20, 349)
        Me.NewLabel11.Name = "NewLabel11"
        Me.NewLabel11.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel11.TabIndex = 9
        '
        'ntxtOverrideEmailValue
        '
        Me.ntxtOverrideEmailValue.Location = New System.Drawing.Point(20, 377)
        Me.ntxtOverrideEmailValue.Name = "ntxtOverrideEmailValue"
        Me.ntxtOverrideEmailValue.Size = New System.Drawing.Size(300, 30)
        Me.ntxtOverrideEmailValue.TabIndex = 10
        '
        'nchkOverrideMobileSet
        '
        Me.nchkOverrideMobileSet.Location = New System.Drawing.Point(20, 415)
        Me.nchkOverrideMobileSet.Name = "nchkOverrideMobileSet"
        Me.nchkOverrideMobileSet.Size = New System.Drawing.Size(360, 30)
        Me.nchkOverrideMobileSet.TabIndex = 11
        '
        'NewLabel10
        '
        Me.NewLabel10.Location = New System.Drawing.Point(20, 453)
        Me.NewLabel10.Name = "NewLabel10"
        Me.NewLabel10.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel10.TabIndex = 12
        '
        'ntxtOverrideMobileValue
        '
        Me.ntxtOverrideMobileValue.Location = New System.Drawing.Point(20, 481)
        Me.ntxtOverrideMobileValue.Name = "ntxtOverrideMobileValue"
        Me.ntxtOverrideMobileValue.Size = New System.Drawing.Size(300, 30)
        Me.ntxtOverrideMobileValue.TabIndex = 13
        '
        'nchkOverrideHideFromNonAdminSet
        '
        Me.nchkOverrideHideFromNonAdminSet.Location = New System.Drawing.Point(20, 519)
        Me.nchkOverrideHideFromNonAdminSet.Name = "nchkOverrideHideFromNonAdminSet"
        Me.nchkOverrideHideFromNonAdminSet.Size = New System.Drawing.Size(360, 30)
        Me.nchkOverrideHideFromNonAdminSet.TabIndex = 14
        '
        'nchkOverrideHideFromNonAdminValue
        '
        Me.nchkOverrideHideFromNonAdminValue.Location = New System.Drawing.Point(20, 557)
        Me.nchkOverrideHideFromNonAdminValue.Name = "nchkOverrideHideFromNonAdminValue"
        Me.nchkOverrideHideFromNonAdminValue.Size = New System.Drawing.Size(360, 25)
        Me.nchkOverrideHideFromNonAdminValue.TabIndex = 15
        '
        'nchkOverrideExcludeFromBudgetsSet
        '
        Me.nchkOverrideExcludeFromBudgetsSet.Location = New System.Drawing.Point(20, 590)
        Me.nchkOverrideExcludeFromBudgetsSet.Name = "nchkOverrideExcludeFromBudgetsSet"
        Me.nchkOverrideExcludeFromBudgetsSet.Size = New System.Drawing.Size(360, 30)
        Me.nchkOverrideExcludeFromBudgetsSet.TabIndex = 16
        '
        'nchkOverrideExcludeFromBudgetsValue
        '
        Me.nchkOverrideExcludeFromBudgetsValue.Location = New System.Drawing.Point(20, 628)
        Me.nchkOverrideExcludeFromBudgetsValue.Name = "nchkOverrideExcludeFromBudgetsValue"
        Me.nchkOverrideExcludeFromBudgetsValue.Size = New System.Drawing.Size(360, 25)
        Me.nchkOverrideExcludeFromBudgetsValue.TabIndex = 17
        '
        'pnlOther
        '
        Me.pnlOther.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlOther.AutoScroll = True
        Me.pnlOther.BackColor = System.Drawing.Color.White
        Me.pnlOther.Controls.Add(Me.nlbCostCentre)
        Me.pnlOther.Controls.Add(Me.ncoCostCentre)
        Me.pnlOther.Controls.Add(Me.nlbGender)
        Me.pnlOther.Controls.Add(Me.nlbDisplayName)
        Me.pnlOther.Controls.Add(Me.NewLabel2)
        Me.pnlOther.Controls.Add(Me.ncoGender)
        Me.pnlOther.Controls.Add(Me.ndtStartDate)
        Me.pnlOther.Controls.Add(Me.ngcTerminate)
        Me.pnlOther.Controls.Add(Me.ndtTerminate)
        Me.pnlOther.Controls.Add(Me.ntbDisplayName)
        Me.pnlOther.Location = New System.Drawing.Point(6, 272)
        Me.pnlOther.Name = "pnlOther"
        Me.pnlOther.Size = New System.Drawing.Size(1008, 330)
        Me.pnlOther.TabIndex = 12
        '
        'nlbCostCentre
        '
        Me.nlbCostCentre.Location = New System.Drawing.Point(20, 12)
        Me.nlbCostCentre.Name = "nlbCostCentre"
        Me.nlbCostCentre.Size = New System.Drawing.Size(220, 20)
        Me.nlbCostCentre.TabIndex = 0
        '
        'ncoCostCentre
        '
        Me.ncoCostCentre.Location = New System.Drawing.Point(20, 40)
        Me.ncoCostCentre.Name = "ncoCostCentre"
        Me.ncoCostCentre.Size = New System.Drawing.Size(260, 30)
        Me.ncoCostCentre.TabIndex = 1
        '
        'nlbGender
        '
        Me.nlbGender.Location = New System.Drawing.Point(20, 78)
        Me.nlbGender.Name = "nlbGender"
        Me.nlbGender.Size = New System.Drawing.Size(220, 20)
        Me.nlbGender.TabIndex = 2
        '
        'nlbDisplayName
        '
        Me.nlbDisplayName.Location = New System.Drawing.Point(20, 106)
        Me.nlbDisplayName.Name = "nlbDisplayName"
        Me.nlbDisplayName.Size = New System.Drawing.Size(220, 20)
        Me.nlbDisplayName.TabIndex = 3
        '
        'NewLabel2
        '
        Me.NewLabel2.Location = New System.Drawing.Point(20, 134)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel2.TabIndex = 4
        '
        'ncoGender
        '
        Me.ncoGender.Location = New System.Drawing.Point(20, 162)
        Me.ncoGender.Name = "ncoGender"
        Me.ncoGender.Size = New System.Drawing.Size(260, 30)
        Me.ncoGender.TabIndex = 5
        '
        'ndtStartDate
        '
        Me.ndtStartDate.Location = New System.Drawing.Point(20, 200)
        Me.ndtStartDate.Name = "ndtStartDate"
        Me.ndtStartDate.Size = New System.Drawing.Size(145, 33)
        Me.ndtStartDate.TabIndex = 6
        '
        'ngcTerminate
        '
        Me.ngcTerminate.Location = New System.Drawing.Point(20, 241)
        Me.ngcTerminate.Name = "ngcTerminate"
        Me.ngcTerminate.Size = New System.Drawing.Size(360, 30)
        Me.ngcTerminate.TabIndex = 7
        '
        'ndtTerminate
        '
        Me.ndtTerminate.Location = New System.Drawing.Point(20, 279)
        Me.ndtTerminate.Name = "ndtTerminate"
        Me.ndtTerminate.Size = New System.Drawing.Size(145, 33)
        Me.ndtTerminate.TabIndex = 8
        '
        'ntbDisplayName
        '
        Me.ntbDisplayName.Location = New System.Drawing.Point(20, 320)
        Me.ntbDisplayName.Name = "ntbDisplayName"
        Me.ntbDisplayName.Size = New System.Drawing.Size(300, 30)
        Me.ntbDisplayName.TabIndex = 9
        '
        'pnlOnboarding
        '
        Me.pnlOnboarding.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlOnboarding.AutoScroll = True
        Me.pnlOnboarding.BackColor = System.Drawing.Color.White
        Me.pnlOnboarding.Controls.Add(Me.nbtDownloadDocuments)
        Me.pnlOnboarding.Controls.Add(Me.nckSelectDeselectAllDocuments)
        Me.pnlOnboarding.Controls.Add(Me.nlvDocuments)
        Me.pnlOnboarding.Controls.Add(Me.pnlPayLevel)
        Me.pnlOnboarding.Controls.Add(Me.nupdContractedHours)
        Me.pnlOnboarding.Controls.Add(Me.ngcContractedHours)
        Me.pnlOnboarding.Controls.Add(Me.nlblFlareBasis)
        Me.pnlOnboarding.Controls.Add(Me.ncbFlareEmploymentBasis)
        Me.pnlOnboarding.Controls.Add(Me.nckExcludeFromOnboarding)
        Me.pnlOnboarding.Controls.Add(Me.nlblExportedForPayroll)
        Me.pnlOnboarding.Controls.Add(Me.nchkUseLogBook)
        Me.pnlOnboarding.Location = New System.Drawing.Point(6, 272)
        Me.pnlOnboarding.Name = "pnlOnboarding"
        Me.pnlOnboarding.Size = New System.Drawing.Size(1008, 330)
        Me.pnlOnboarding.TabIndex = 13
        '
        'nbtDownloadDocuments
        '
        Me.nbtDownloadDocuments.Location = New System.Drawing.Point(20, 12)
        Me.nbtDownloadDocuments.Name = "nbtDownloadDocuments"
        Me.nbtDownloadDocuments.Size = New System.Drawing.Size(140, 33)
        Me.nbtDownloadDocuments.TabIndex = 0
        '
        'nckSelectDeselectAllDocuments
        '
        Me.nckSelectDeselectAllDocuments.Location = New System.Drawing.Point(20, 53)
        Me.nckSelectDeselectAllDocuments.Name = "nckSelectDeselectAllDocuments"
        Me.nckSelectDeselectAllDocuments.Size = New System.Drawing.Size(360, 25)
        Me.nckSelectDeselectAllDocuments.TabIndex = 1
        '
        'nlvDocuments
        '
        Me.nlvDocuments.Location = New System.Drawing.Point(20, 86)
        Me.nlvDocuments.Name = "nlvDocuments"
        Me.nlvDocuments.Size = New System.Drawing.Size(600, 200)
        Me.nlvDocuments.TabIndex = 2
        '
        'pnlPayLevel
        '
        Me.pnlPayLevel.Location = New System.Drawing.Point(20, 294)
        Me.pnlPayLevel.Name = "pnlPayLevel"
        Me.pnlPayLevel.Size = New System.Drawing.Size(600, 40)
        Me.pnlPayLevel.TabIndex = 3
        '
        'nupdContractedHours
        '
        Me.nupdContractedHours.Location = New System.Drawing.Point(20, 342)
        Me.nupdContractedHours.Name = "nupdContractedHours"
        Me.nupdContractedHours.Size = New System.Drawing.Size(100, 30)
        Me.nupdContractedHours.TabIndex = 4
        '
        'ngcContractedHours
        '
        Me.ngcContractedHours.Location = New System.Drawing.Point(20, 380)
        Me.ngcContractedHours.Name = "ngcContractedHours"
        Me.ngcContractedHours.Size = New System.Drawing.Size(360, 30)
        Me.ngcContractedHours.TabIndex = 5
        '
        'nlblFlareBasis
        '
        Me.nlblFlareBasis.Location = New System.Drawing.Point(20, 418)
        Me.nlblFlareBasis.Name = "nlblFlareBasis"
        Me.nlblFlareBasis.Size = New System.Drawing.Size(220, 20)
        Me.nlblFlareBasis.TabIndex = 6
        '
        'ncbFlareEmploymentBasis
        '
        Me.ncbFlareEmploymentBasis.Location = New System.Drawing.Point(20, 446)
        Me.ncbFlareEmploymentBasis.Name = "ncbFlareEmploymentBasis"
        Me.ncbFlareEmploymentBasis.Size = New System.Drawing.Size(260, 30)
        Me.ncbFlareEmploymentBasis.TabIndex = 7
        '
        'nckExcludeFromOnboarding
        '
        Me.nckExcludeFromOnboarding.Location = New System.Drawing.Point(20, 484)
        Me.nckExcludeFromOnboarding.Name = "nckExcludeFromOnboarding"
        Me.nckExcludeFromOnboarding.Size = New System.Drawing.Size(360, 25)
        Me.nckExcludeFromOnboarding.TabIndex = 8
        '
        'nlblExportedForPayroll
        '
        Me.nlblExportedForPayroll.Location = New System.Drawing.Point(20, 517)
        Me.nlblExportedForPayroll.Name = "nlblExportedForPayroll"
        Me.nlblExportedForPayroll.Size = New System.Drawing.Size(220, 20)
        Me.nlblExportedForPayroll.TabIndex = 9
        '
        'nchkUseLogBook
        '
        Me.nchkUseLogBook.Location = New System.Drawing.Point(20, 545)
        Me.nchkUseLogBook.Name = "nchkUseLogBook"
        Me.nchkUseLogBook.Size = New System.Drawing.Size(360, 25)
        Me.nchkUseLogBook.TabIndex = 10
        '
        'pnlLocations
        '
        Me.pnlLocations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLocations.AutoScroll = True
        Me.pnlLocations.BackColor = System.Drawing.Color.White
        Me.pnlLocations.Controls.Add(Me.nlvLocations)
        Me.pnlLocations.Controls.Add(Me.nlblParallelPayrollCode)
        Me.pnlLocations.Controls.Add(Me.ntbParallelPayrollCode)
        Me.pnlLocations.Location = New System.Drawing.Point(6, 272)
        Me.pnlLocations.Name = "pnlLocations"
        Me.pnlLocations.Size = New System.Drawing.Size(1008, 330)
        Me.pnlLocations.TabIndex = 14
        '
        'nlvLocations
        '
        Me.nlvLocations.Location = New System.Drawing.Point(20, 12)
        Me.nlvLocations.Name = "nlvLocations"
        Me.nlvLocations.Size = New System.Drawing.Size(600, 200)
        Me.nlvLocations.TabIndex = 0
        '
        'nlblParallelPayrollCode
        '
        Me.nlblParallelPayrollCode.Location = New System.Drawing.Point(20, 220)
        Me.nlblParallelPayrollCode.Name = "nlblParallelPayrollCode"
        Me.nlblParallelPayrollCode.Size = New System.Drawing.Size(220, 20)
        Me.nlblParallelPayrollCode.TabIndex = 1
        '
        'ntbParallelPayrollCode
        '
        Me.ntbParallelPayrollCode.Location = New System.Drawing.Point(20, 248)
        Me.ntbParallelPayrollCode.Name = "ntbParallelPayrollCode"
        Me.ntbParallelPayrollCode.Size = New System.Drawing.Size(300, 30)
        Me.ntbParallelPayrollCode.TabIndex = 2
        '
        'nlpStaffNotes
        '
        Me.nlpStaffNotes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpStaffNotes.AutoScroll = True
        Me.nlpStaffNotes.BackColor = System.Drawing.Color.White
        Me.nlpStaffNotes.Controls.Add(Me.ntbStaffNotes)
        Me.nlpStaffNotes.Controls.Add(Me.Panel10)
        Me.nlpStaffNotes.Location = New System.Drawing.Point(6, 272)
        Me.nlpStaffNotes.Name = "nlpStaffNotes"
        Me.nlpStaffNotes.Size = New System.Drawing.Size(1008, 330)
        Me.nlpStaffNotes.TabIndex = 15
        '
        'ntbStaffNotes
        '
        Me.ntbStaffNotes.Location = New System.Drawing.Point(20, 12)
        Me.ntbStaffNotes.Name = "ntbStaffNotes"
        Me.ntbStaffNotes.Size = New System.Drawing.Size(300, 30)
        Me.ntbStaffNotes.TabIndex = 0
        '
        'Panel10
        '
        Me.Panel10.Location = New System.Drawing.Point(20, 50)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(600, 40)
        Me.Panel10.TabIndex = 1
        '
        'nlpTaxation
        '
        Me.nlpTaxation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpTaxation.AutoScroll = True
        Me.nlpTaxation.BackColor = System.Drawing.Color.White
        Me.nlpTaxation.Controls.Add(Me.cboNoTFNReason)
        Me.nlpTaxation.Controls.Add(Me.NewLabel12)
        Me.nlpTaxation.Controls.Add(Me.txtTFN)
        Me.nlpTaxation.Controls.Add(Me.NewLabel18)
        Me.nlpTaxation.Controls.Add(Me.cboPAYGClass)
        Me.nlpTaxation.Controls.Add(Me.chkNoTFN)
        Me.nlpTaxation.Controls.Add(Me.NewLabel19)
        Me.nlpTaxation.Controls.Add(Me.chkPensioner)
        Me.nlpTaxation.Controls.Add(Me.cboPensioner)
        Me.nlpTaxation.Controls.Add(Me.SplitContainer1)
        Me.nlpTaxation.Controls.Add(Me.Panel15)
        Me.nlpTaxation.Controls.Add(Me.chkTaxFreeThreshold)
        Me.nlpTaxation.Controls.Add(Me.pnlPAYGClass)
        Me.nlpTaxation.Controls.Add(Me.Panel12)
        Me.nlpTaxation.Controls.Add(Me.NewLabel14)
        Me.nlpTaxation.Controls.Add(Me.cboEmploymentBasis)
        Me.nlpTaxation.Controls.Add(Me.Panel14)
        Me.nlpTaxation.Controls.Add(Me.chkATOLoan)
        Me.nlpTaxation.Controls.Add(Me.chkForeignResident)
        Me.nlpTaxation.Controls.Add(Me.chkWithholdExtra)
        Me.nlpTaxation.Controls.Add(Me.updWithholdExtra)
        Me.nlpTaxation.Controls.Add(Me.chkTaxOffset)
        Me.nlpTaxation.Controls.Add(Me.updOffset)
        Me.nlpTaxation.Controls.Add(Me.NewLabel17)
        Me.nlpTaxation.Controls.Add(Me.lblNoTFNAdvised)
        Me.nlpTaxation.Controls.Add(Me.dtpNoTFNAdvised)
        Me.nlpTaxation.Location = New System.Drawing.Point(6, 272)
        Me.nlpTaxation.Name = "nlpTaxation"
        Me.nlpTaxation.Size = New System.Drawing.Size(1008, 330)
        Me.nlpTaxation.TabIndex = 16
        '
        'cboNoTFNReason
        '
        Me.cboNoTFNReason.Location = New System.Drawing.Point(20, 12)
        Me.cboNoTFNReason.Name = "cboNoTFNReason"
        Me.cboNoTFNReason.Size = New System.Drawing.Size(260, 30)
        Me.cboNoTFNReason.TabIndex = 0
        '
        'NewLabel12
        '
        Me.NewLabel12.Location = New System.Drawing.Point(20, 50)
        Me.NewLabel12.Name = "NewLabel12"
        Me.NewLabel12.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel12.TabIndex = 1
        '
        'txtTFN
        '
        Me.txtTFN.Location = New System.Drawing.Point(20, 78)
        Me.txtTFN.Name = "txtTFN"
        Me.txtTFN.Size = New System.Drawing.Size(300, 30)
        Me.txtTFN.TabIndex = 2
        '
        'NewLabel18
        '
        Me.NewLabel18.Location = New System.Drawing.Point(20, 116)
        Me.NewLabel18.Name = "NewLabel18"
        Me.NewLabel18.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel18.TabIndex = 3
        '
        'cboPAYGClass
        '
        Me.cboPAYGClass.Location = New System.Drawing.Point(20, 144)
        Me.cboPAYGClass.Name = "cboPAYGClass"
        Me.cboPAYGClass.Size = New System.Drawing.Size(260, 30)
        Me.cboPAYGClass.TabIndex = 4
        '
        'chkNoTFN
        '
        Me.chkNoTFN.Location = New System.Drawing.Point(20, 182)
        Me.chkNoTFN.Name = "chkNoTFN"
        Me.chkNoTFN.Size = New System.Drawing.Size(360, 30)
        Me.chkNoTFN.TabIndex = 5
        '
        'NewLabel19
        '
        Me.NewLabel19.Location = New System.Drawing.Point(20, 220)
        Me.NewLabel19.Name = "NewLabel19"
        Me.NewLabel19.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel19.TabIndex = 6
        '
        'chkPensioner
        '
        Me.chkPensioner.Location = New System.Drawing.Point(20, 248)
        Me.chkPensioner.Name = "chkPensioner"
        Me.chkPensioner.Size = New System.Drawing.Size(360, 30)
        Me.chkPensioner.TabIndex = 7
        '
        'cboPensioner
        '
        Me.cboPensioner.Location = New System.Drawing.Point(20, 286)
        Me.cboPensioner.Name = "cboPensioner"
        Me.cboPensioner.Size = New System.Drawing.Size(260, 30)
        Me.cboPensioner.TabIndex = 8
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(20, 324)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Size = New System.Drawing.Size(600, 120)
        Me.SplitContainer1.TabIndex = 9
        '
        'Panel15
        '
        Me.Panel15.Location = New System.Drawing.Point(20, 452)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(600, 40)
        Me.Panel15.TabIndex = 10
        '
        'chkTaxFreeThreshold
        '
        Me.chkTaxFreeThreshold.Location = New System.Drawing.Point(20, 500)
        Me.chkTaxFreeThreshold.Name = "chkTaxFreeThreshold"
        Me.chkTaxFreeThreshold.Size = New System.Drawing.Size(360, 25)
        Me.chkTaxFreeThreshold.TabIndex = 11
        '
        'pnlPAYGClass
        '
        Me.pnlPAYGClass.Location = New System.Drawing.Point(20, 533)
        Me.pnlPAYGClass.Name = "pnlPAYGClass"
        Me.pnlPAYGClass.Size = New System.Drawing.Size(600, 40)
        Me.pnlPAYGClass.TabIndex = 12
        '
        'Panel12
        '
        Me.Panel12.Location = New System.Drawing.Point(20, 581)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(600, 40)
        Me.Panel12.TabIndex = 13
        '
        'NewLabel14
        '
        Me.NewLabel14.Location = New System.Drawing.Point(20, 629)
        Me.NewLabel14.Name = "NewLabel14"
        Me.NewLabel14.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel14.TabIndex = 14
        '
        'cboEmploymentBasis
        '
        Me.cboEmploymentBasis.Location = New System.Drawing.Point(20, 657)
        Me.cboEmploymentBasis.Name = "cboEmploymentBasis"
        Me.cboEmploymentBasis.Size = New System.Drawing.Size(260, 30)
        Me.cboEmploymentBasis.TabIndex = 15
        '
        'Panel14
        '
        Me.Panel14.Location = New System.Drawing.Point(20, 695)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(600, 40)
        Me.Panel14.TabIndex = 16
        '
        'chkATOLoan
        '
        Me.chkATOLoan.Location = New System.Drawing.Point(20, 743)
        Me.chkATOLoan.Name = "chkATOLoan"
        Me.chkATOLoan.Size = New System.Drawing.Size(360, 25)
        Me.chkATOLoan.TabIndex = 17
        '
        'chkForeignResident
        '
        Me.chkForeignResident.Location = New System.Drawing.Point(20, 776)
        Me.chkForeignResident.Name = "chkForeignResident"
        Me.chkForeignResident.Size = New System.Drawing.Size(360, 25)
        Me.chkForeignResident.TabIndex = 18
        '
        'chkWithholdExtra
        '
        Me.chkWithholdExtra.Location = New System.Drawing.Point(20, 809)
        Me.chkWithholdExtra.Name = "chkWithholdExtra"
        Me.chkWithholdExtra.Size = New System.Drawing.Size(360, 30)
        Me.chkWithholdExtra.TabIndex = 19
        '
        'updWithholdExtra
        '
        Me.updWithholdExtra.Location = New System.Drawing.Point(20, 847)
        Me.updWithholdExtra.Name = "updWithholdExtra"
        Me.updWithholdExtra.Size = New System.Drawing.Size(100, 30)
        Me.updWithholdExtra.TabIndex = 20
        '
        'chkTaxOffset
        '
        Me.chkTaxOffset.Location = New System.Drawing.Point(20, 885)
        Me.chkTaxOffset.Name = "chkTaxOffset"
        Me.chkTaxOffset.Size = New System.Drawing.Size(360, 30)
        Me.chkTaxOffset.TabIndex = 21
        '
        'updOffset
        '
        Me.updOffset.Location = New System.Drawing.Point(20, 923)
        Me.updOffset.Name = "updOffset"
        Me.updOffset.Size = New System.Drawing.Size(100, 30)
        Me.updOffset.TabIndex = 22
        '
        'NewLabel17
        '
        Me.NewLabel17.Location = New System.Drawing.Point(20, 961)
        Me.NewLabel17.Name = "NewLabel17"
        Me.NewLabel17.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel17.TabIndex = 23
        '
        'lblNoTFNAdvised
        '
        Me.lblNoTFNAdvised.Location = New System.Drawing.Point(20, 989)
        Me.lblNoTFNAdvised.Name = "lblNoTFNAdvised"
        Me.lblNoTFNAdvised.Size = New System.Drawing.Size(220, 20)
        Me.lblNoTFNAdvised.TabIndex = 24
        '
        'dtpNoTFNAdvised
        '
        Me.dtpNoTFNAdvised.Location = New System.Drawing.Point(20, 1017)
        Me.dtpNoTFNAdvised.Name = "dtpNoTFNAdvised"
        Me.dtpNoTFNAdvised.Size = New System.Drawing.Size(145, 33)
        Me.dtpNoTFNAdvised.TabIndex = 25
        '
        'nlpSuperannuation
        '
        Me.nlpSuperannuation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpSuperannuation.AutoScroll = True
        Me.nlpSuperannuation.BackColor = System.Drawing.Color.White
        Me.nlpSuperannuation.Controls.Add(Me.chkMedicare)
        Me.nlpSuperannuation.Controls.Add(Me.chkMedicareVariation)
        Me.nlpSuperannuation.Controls.Add(Me.chkHasSpouse)
        Me.nlpSuperannuation.Controls.Add(Me.NewLabel16)
        Me.nlpSuperannuation.Controls.Add(Me.updWeeklyIncome)
        Me.nlpSuperannuation.Controls.Add(Me.NewLabel15)
        Me.nlpSuperannuation.Controls.Add(Me.updDependentChildren)
        Me.nlpSuperannuation.Controls.Add(Me.cboMedicareVariation)
        Me.nlpSuperannuation.Controls.Add(Me.chkMedicareIncrease)
        Me.nlpSuperannuation.Controls.Add(Me.cboMedicareIncrease)
        Me.nlpSuperannuation.Controls.Add(Me.NewLabel21)
        Me.nlpSuperannuation.Controls.Add(Me.txtFundName)
        Me.nlpSuperannuation.Controls.Add(Me.NewLabel20)
        Me.nlpSuperannuation.Controls.Add(Me.txtFundABN)
        Me.nlpSuperannuation.Controls.Add(Me.NewLabel25)
        Me.nlpSuperannuation.Controls.Add(Me.txtFundPostcode)
        Me.nlpSuperannuation.Controls.Add(Me.NewLabel24)
        Me.nlpSuperannuation.Controls.Add(Me.cboFundState)
        Me.nlpSuperannuation.Controls.Add(Me.NewLabel23)
        Me.nlpSuperannuation.Controls.Add(Me.txtFundSuburb)
        Me.nlpSuperannuation.Controls.Add(Me.NewLabel22)
        Me.nlpSuperannuation.Controls.Add(Me.txtFundAddressLine1)
        Me.nlpSuperannuation.Controls.Add(Me.NewLabel26)
        Me.nlpSuperannuation.Controls.Add(Me.txtFundPhone)
        Me.nlpSuperannuation.Controls.Add(Me.lblFundUSIorESA)
        Me.nlpSuperannuation.Controls.Add(Me.txtFundUSIorESA)
        Me.nlpSuperannuation.Controls.Add(Me.chkSMSF)
        Me.nlpSuperannuation.Controls.Add(Me.lblAccountName)
        Me.nlpSuperannuation.Controls.Add(Me.txtFundAccountName)
        Me.nlpSuperannuation.Controls.Add(Me.lblMemberNo)
        Me.nlpSuperannuation.Controls.Add(Me.txtMemberNo)
        Me.nlpSuperannuation.Controls.Add(Me.pnlBankDetails)
        Me.nlpSuperannuation.Controls.Add(Me.NewLabel29)
        Me.nlpSuperannuation.Controls.Add(Me.txtFundAccountNo)
        Me.nlpSuperannuation.Controls.Add(Me.NewLabel28)
        Me.nlpSuperannuation.Controls.Add(Me.txtFundBSB)
        Me.nlpSuperannuation.Controls.Add(Me.txtFundAddressLine2)
        Me.nlpSuperannuation.Location = New System.Drawing.Point(6, 272)
        Me.nlpSuperannuation.Name = "nlpSuperannuation"
        Me.nlpSuperannuation.Size = New System.Drawing.Size(1008, 330)
        Me.nlpSuperannuation.TabIndex = 17
        '
        'chkMedicare
        '
        Me.chkMedicare.Location = New System.Drawing.Point(20, 12)
        Me.chkMedicare.Name = "chkMedicare"
        Me.chkMedicare.Size = New System.Drawing.Size(360, 30)
        Me.chkMedicare.TabIndex = 0
        '
        'chkMedicareVariation
        '
        Me.chkMedicareVariation.Location = New System.Drawing.Point(20, 50)
        Me.chkMedicareVariation.Name = "chkMedicareVariation"
        Me.chkMedicareVariation.Size = New System.Drawing.Size(360, 30)
        Me.chkMedicareVariation.TabIndex = 1
        '
        'chkHasSpouse
        '
        Me.chkHasSpouse.Location = New System.Drawing.Point(20, 88)
        Me.chkHasSpouse.Name = "chkHasSpouse"
        Me.chkHasSpouse.Size = New System.Drawing.Size(360, 25)
        Me.chkHasSpouse.TabIndex = 2
        '
        'NewLabel16
        '
        Me.NewLabel16.Location = New System.Drawing.Point(20, 121)
        Me.NewLabel16.Name = "NewLabel16"
        Me.NewLabel16.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel16.TabIndex = 3
        '
        'updWeeklyIncome
        '
        Me.updWeeklyIncome.Location = New System.Drawing.Point(20, 149)
        Me.updWeeklyIncome.Name = "updWeeklyIncome"
        Me.updWeeklyIncome.Size = New System.Drawing.Size(100, 30)
        Me.updWeeklyIncome.TabIndex = 4
        '
        'NewLabel15
        '
        Me.NewLabel15.Location = New System.Drawing.Point(20, 187)
        Me.NewLabel15.Name = "NewLabel15"
        Me.NewLabel15.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel15.TabIndex = 5
        '
        'updDependentChildren
        '
        Me.updDependentChildren.Location = New System.Drawing.Point(20, 215)
        Me.updDependentChildren.Name = "updDependentChildren"
        Me.updDependentChildren.Size = New System.Drawing.Size(100, 30)
        Me.updDependentChildren.TabIndex = 6
        '
        'cboMedicareVariation
        '
        Me.cboMedicareVariation.Location = New System.Drawing.Point(20, 253)
        Me.cboMedicareVariation.Name = "cboMedicareVariation"
        Me.cboMedicareVariation.Size = New System.Drawing.Size(260, 30)
        Me.cboMedicareVariation.TabIndex = 7
        '
        'chkMedicareIncrease
        '
        Me.chkMedicareIncrease.Location = New System.Drawing.Point(20, 291)
        Me.chkMedicareIncrease.Name = "chkMedicareIncrease"
        Me.chkMedicareIncrease.Size = New System.Drawing.Size(360, 30)
        Me.chkMedicareIncrease.TabIndex = 8
        '
        'cboMedicareIncrease
        '
        Me.cboMedicareIncrease.Location = New System.Drawing.Point(20, 329)
        Me.cboMedicareIncrease.Name = "cboMedicareIncrease"
        Me.cboMedicareIncrease.Size = New System.Drawing.Size(260, 30)
        Me.cboMedicareIncrease.TabIndex = 9
        '
        'NewLabel21
        '
        Me.NewLabel21.Location = New System.Drawing.Point(20, 367)
        Me.NewLabel21.Name = "NewLabel21"
        Me.NewLabel21.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel21.TabIndex = 10
        '
        'txtFundName
        '
        Me.txtFundName.Location = New System.Drawing.Point(20, 395)
        Me.txtFundName.Name = "txtFundName"
        Me.txtFundName.Size = New System.Drawing.Size(300, 30)
        Me.txtFundName.TabIndex = 11
        '
        'NewLabel20
        '
        Me.NewLabel20.Location = New System.Drawing.Point(20, 433)
        Me.NewLabel20.Name = "NewLabel20"
        Me.NewLabel20.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel20.TabIndex = 12
        '
        'txtFundABN
        '
        Me.txtFundABN.Location = New System.Drawing.Point(20, 461)
        Me.txtFundABN.Name = "txtFundABN"
        Me.txtFundABN.Size = New System.Drawing.Size(300, 30)
        Me.txtFundABN.TabIndex = 13
        '
        'NewLabel25
        '
        Me.NewLabel25.Location = New System.Drawing.Point(20, 499)
        Me.NewLabel25.Name = "NewLabel25"
        Me.NewLabel25.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel25.TabIndex = 14
        '
        'txtFundPostcode
        '
        Me.txtFundPostcode.Location = New System.Drawing.Point(20, 527)
        Me.txtFundPostcode.Name = "txtFundPostcode"
        Me.txtFundPostcode.Size = New System.Drawing.Size(300, 30)
        Me.txtFundPostcode.TabIndex = 15
        '
        'NewLabel24
        '
        Me.NewLabel24.Location = New System.Drawing.Point(20, 565)
        Me.NewLabel24.Name = "NewLabel24"
        Me.NewLabel24.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel24.TabIndex = 16
        '
        'cboFundState
        '
        Me.cboFundState.Location = New System.Drawing.Point(20, 593)
        Me.cboFundState.Name = "cboFundState"
        Me.cboFundState.Size = New System.Drawing.Size(260, 30)
        Me.cboFundState.TabIndex = 17
        '
        'NewLabel23
        '
        Me.NewLabel23.Location = New System.Drawing.Point(20, 631)
        Me.NewLabel23.Name = "NewLabel23"
        Me.NewLabel23.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel23.TabIndex = 18
        '
        'txtFundSuburb
        '
        Me.txtFundSuburb.Location = New System.Drawing.Point(20, 659)
        Me.txtFundSuburb.Name = "txtFundSuburb"
        Me.txtFundSuburb.Size = New System.Drawing.Size(300, 30)
        Me.txtFundSuburb.TabIndex = 19
        '
        'NewLabel22
        '
        Me.NewLabel22.Location = New System.Drawing.Point(20, 697)
        Me.NewLabel22.Name = "NewLabel22"
        Me.NewLabel22.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel22.TabIndex = 20
        '
        'txtFundAddressLine1
        '
        Me.txtFundAddressLine1.Location = New System.Drawing.Point(20, 725)
        Me.txtFundAddressLine1.Name = "txtFundAddressLine1"
        Me.txtFundAddressLine1.Size = New System.Drawing.Size(300, 30)
        Me.txtFundAddressLine1.TabIndex = 21
        '
        'NewLabel26
        '
        Me.NewLabel26.Location = New System.Drawing.Point(20, 763)
        Me.NewLabel26.Name = "NewLabel26"
        Me.NewLabel26.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel26.TabIndex = 22
        '
        'txtFundPhone
        '
        Me.txtFundPhone.Location = New System.Drawing.Point(20, 791)
        Me.txtFundPhone.Name = "txtFundPhone"
        Me.txtFundPhone.Size = New System.Drawing.Size(300, 30)
        Me.txtFundPhone.TabIndex = 23
        '
        'lblFundUSIorESA
        '
        Me.lblFundUSIorESA.Location = New System.Drawing.Point(20, 829)
        Me.lblFundUSIorESA.Name = "lblFundUSIorESA"
        Me.lblFundUSIorESA.Size = New System.Drawing.Size(220, 20)
        Me.lblFundUSIorESA.TabIndex = 24
        '
        'txtFundUSIorESA
        '
        Me.txtFundUSIorESA.Location = New System.Drawing.Point(20, 857)
        Me.txtFundUSIorESA.Name = "txtFundUSIorESA"
        Me.txtFundUSIorESA.Size = New System.Drawing.Size(300, 30)
        Me.txtFundUSIorESA.TabIndex = 25
        '
        'chkSMSF
        '
        Me.chkSMSF.Location = New System.Drawing.Point(20, 895)
        Me.chkSMSF.Name = "chkSMSF"
        Me.chkSMSF.Size = New System.Drawing.Size(360, 25)
        Me.chkSMSF.TabIndex = 26
        '
        'lblAccountName
        '
        Me.lblAccountName.Location = New System.Drawing.Point(20, 928)
        Me.lblAccountName.Name = "lblAccountName"
        Me.lblAccountName.Size = New System.Drawing.Size(220, 20)
        Me.lblAccountName.TabIndex = 27
        '
        'txtFundAccountName
        '
        Me.txtFundAccountName.Location = New System.Drawing.Point(20, 956)
        Me.txtFundAccountName.Name = "txtFundAccountName"
        Me.txtFundAccountName.Size = New System.Drawing.Size(300, 30)
        Me.txtFundAccountName.TabIndex = 28
        '
        'lblMemberNo
        '
        Me.lblMemberNo.Location = New System.Drawing.Point(20, 994)
        Me.lblMemberNo.Name = "lblMemberNo"
        Me.lblMemberNo.Size = New System.Drawing.Size(220, 20)
        Me.lblMemberNo.TabIndex = 29
        '
        'txtMemberNo
        '
        Me.txtMemberNo.Location = New System.Drawing.Point(20, 1022)
        Me.txtMemberNo.Name = "txtMemberNo"
        Me.txtMemberNo.Size = New System.Drawing.Size(300, 30)
        Me.txtMemberNo.TabIndex = 30
        '
        'pnlBankDetails
        '
        Me.pnlBankDetails.Location = New System.Drawing.Point(20, 1060)
        Me.pnlBankDetails.Name = "pnlBankDetails"
        Me.pnlBankDetails.Size = New System.Drawing.Size(600, 40)
        Me.pnlBankDetails.TabIndex = 31
        '
        'NewLabel29
        '
        Me.NewLabel29.Location = New System.Drawing.Point(20, 1108)
        Me.NewLabel29.Name = "NewLabel29"
        Me.NewLabel29.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel29.TabIndex = 32
        '
        'txtFundAccountNo
        '
        Me.txtFundAccountNo.Location = New System.Drawing.Point(20, 1136)
        Me.txtFundAccountNo.Name = "txtFundAccountNo"
        Me.txtFundAccountNo.Size = New System.Drawing.Size(300, 30)
        Me.txtFundAccountNo.TabIndex = 33
        '
        'NewLabel28
        '
        Me.NewLabel28.Location = New System.Drawing.Point(20, 1174)
        Me.NewLabel28.Name = "NewLabel28"
        Me.NewLabel28.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel28.TabIndex = 34
        '
        'txtFundBSB
        '
        Me.txtFundBSB.Location = New System.Drawing.Point(20, 1202)
        Me.txtFundBSB.Name = "txtFundBSB"
        Me.txtFundBSB.Size = New System.Drawing.Size(300, 30)
        Me.txtFundBSB.TabIndex = 35
        '
        'txtFundAddressLine2
        '
        Me.txtFundAddressLine2.Location = New System.Drawing.Point(20, 1240)
        Me.txtFundAddressLine2.Name = "txtFundAddressLine2"
        Me.txtFundAddressLine2.Size = New System.Drawing.Size(300, 30)
        Me.txtFundAddressLine2.TabIndex = 36
        '
        'nlpPayment
        '
        Me.nlpPayment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpPayment.AutoScroll = True
        Me.nlpPayment.BackColor = System.Drawing.Color.White
        Me.nlpPayment.Controls.Add(Me.NewLabel27)
        Me.nlpPayment.Controls.Add(Me.txtAccountNo_0)
        Me.nlpPayment.Controls.Add(Me.NewLabel30)
        Me.nlpPayment.Controls.Add(Me.txtBSB_0)
        Me.nlpPayment.Controls.Add(Me.NewLabel32)
        Me.nlpPayment.Controls.Add(Me.txtAccountName_0)
        Me.nlpPayment.Controls.Add(Me.lblDollars_0)
        Me.nlpPayment.Controls.Add(Me.chkSplit)
        Me.nlpPayment.Controls.Add(Me.updSplit)
        Me.nlpPayment.Controls.Add(Me.updSplit_0)
        Me.nlpPayment.Controls.Add(Me.pnlSplit_0)
        Me.nlpPayment.Controls.Add(Me.lblPercent_0)
        Me.nlpPayment.Controls.Add(Me.pnlSplit_1)
        Me.nlpPayment.Controls.Add(Me.chkSplitByPercent)
        Me.nlpPayment.Controls.Add(Me.pnlSplit_3)
        Me.nlpPayment.Controls.Add(Me.NewLabel45)
        Me.nlpPayment.Controls.Add(Me.NewLabel46)
        Me.nlpPayment.Controls.Add(Me.txtAccountNo_3)
        Me.nlpPayment.Controls.Add(Me.NewLabel47)
        Me.nlpPayment.Controls.Add(Me.NewLabel48)
        Me.nlpPayment.Controls.Add(Me.txtBSB_3)
        Me.nlpPayment.Controls.Add(Me.txtAccountName_3)
        Me.nlpPayment.Controls.Add(Me.pnlSplit_2)
        Me.nlpPayment.Controls.Add(Me.lblPercent_2)
        Me.nlpPayment.Controls.Add(Me.lblDollars_2)
        Me.nlpPayment.Controls.Add(Me.updSplit_2)
        Me.nlpPayment.Controls.Add(Me.NewLabel41)
        Me.nlpPayment.Controls.Add(Me.txtAccountNo_2)
        Me.nlpPayment.Controls.Add(Me.NewLabel42)
        Me.nlpPayment.Controls.Add(Me.NewLabel43)
        Me.nlpPayment.Controls.Add(Me.txtBSB_2)
        Me.nlpPayment.Controls.Add(Me.txtAccountName_2)
        Me.nlpPayment.Controls.Add(Me.lblPercent_1)
        Me.nlpPayment.Controls.Add(Me.lblDollars_1)
        Me.nlpPayment.Controls.Add(Me.updSplit_1)
        Me.nlpPayment.Controls.Add(Me.NewLabel35)
        Me.nlpPayment.Controls.Add(Me.txtAccountNo_1)
        Me.nlpPayment.Controls.Add(Me.NewLabel37)
        Me.nlpPayment.Controls.Add(Me.NewLabel38)
        Me.nlpPayment.Controls.Add(Me.txtBSB_1)
        Me.nlpPayment.Controls.Add(Me.txtAccountName_1)
        Me.nlpPayment.Controls.Add(Me.nbtRefreshParallelMYOB)
        Me.nlpPayment.Controls.Add(Me.nckEnableServiceItemsPerEmp)
        Me.nlpPayment.Controls.Add(Me.nckCreateTSAsSupplier)
        Me.nlpPayment.Controls.Add(Me.nbtDownloadServiceItems)
        Me.nlpPayment.Controls.Add(Me.ncbServiceItems)
        Me.nlpPayment.Controls.Add(Me.nlpAvgWeeklyHrs)
        Me.nlpPayment.Controls.Add(Me.NewLabel31)
        Me.nlpPayment.Controls.Add(Me.NewLabel33)
        Me.nlpPayment.Controls.Add(Me.nupdAvgWeeklyHrs)
        Me.nlpPayment.Location = New System.Drawing.Point(6, 272)
        Me.nlpPayment.Name = "nlpPayment"
        Me.nlpPayment.Size = New System.Drawing.Size(1008, 330)
        Me.nlpPayment.TabIndex = 18
        '
        'NewLabel27
        '
        Me.NewLabel27.Location = New System.Drawing.Point(20, 12)
        Me.NewLabel27.Name = "NewLabel27"
        Me.NewLabel27.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel27.TabIndex = 0
        '
        'txtAccountNo_0
        '
        Me.txtAccountNo_0.Location = New System.Drawing.Point(20, 40)
        Me.txtAccountNo_0.Name = "txtAccountNo_0"
        Me.txtAccountNo_0.Size = New System.Drawing.Size(300, 30)
        Me.txtAccountNo_0.TabIndex = 1
        '
        'NewLabel30
        '
        Me.NewLabel30.Location = New System.Drawing.Point(20, 78)
        Me.NewLabel30.Name = "NewLabel30"
        Me.NewLabel30.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel30.TabIndex = 2
        '
        'txtBSB_0
        '
        Me.txtBSB_0.Location = New System.Drawing.Point(20, 106)
        Me.txtBSB_0.Name = "txtBSB_0"
        Me.txtBSB_0.Size = New System.Drawing.Size(300, 30)
        Me.txtBSB_0.TabIndex = 3
        '
        'NewLabel32
        '
        Me.NewLabel32.Location = New System.Drawing.Point(20, 144)
        Me.NewLabel32.Name = "NewLabel32"
        Me.NewLabel32.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel32.TabIndex = 4
        '
        'txtAccountName_0
        '
        Me.txtAccountName_0.Location = New System.Drawing.Point(20, 172)
        Me.txtAccountName_0.Name = "txtAccountName_0"
        Me.txtAccountName_0.Size = New System.Drawing.Size(300, 30)
        Me.txtAccountName_0.TabIndex = 5
        '
        'lblDollars_0
        '
        Me.lblDollars_0.Location = New System.Drawing.Point(20, 210)
        Me.lblDollars_0.Name = "lblDollars_0"
        Me.lblDollars_0.Size = New System.Drawing.Size(220, 20)
        Me.lblDollars_0.TabIndex = 6
        '
        'chkSplit
        '
        Me.chkSplit.Location = New System.Drawing.Point(20, 238)
        Me.chkSplit.Name = "chkSplit"
        Me.chkSplit.Size = New System.Drawing.Size(360, 30)
        Me.chkSplit.TabIndex = 7
        '
        'updSplit
        '
        Me.updSplit.Location = New System.Drawing.Point(20, 276)
        Me.updSplit.Name = "updSplit"
        Me.updSplit.Size = New System.Drawing.Size(100, 30)
        Me.updSplit.TabIndex = 8
        '
        'updSplit_0
        '
        Me.updSplit_0.Location = New System.Drawing.Point(20, 314)
        Me.updSplit_0.Name = "updSplit_0"
        Me.updSplit_0.Size = New System.Drawing.Size(100, 30)
        Me.updSplit_0.TabIndex = 9
        '
        'pnlSplit_0
        '
        Me.pnlSplit_0.Location = New System.Drawing.Point(20, 352)
        Me.pnlSplit_0.Name = "pnlSplit_0"
        Me.pnlSplit_0.Size = New System.Drawing.Size(600, 40)
        Me.pnlSplit_0.TabIndex = 10
        '
        'lblPercent_0
        '
        Me.lblPercent_0.Location = New System.Drawing.Point(20, 400)
        Me.lblPercent_0.Name = "lblPercent_0"
        Me.lblPercent_0.Size = New System.Drawing.Size(220, 20)
        Me.lblPercent_0.TabIndex = 11
        '
        'pnlSplit_1
        '
        Me.pnlSplit_1.Location = New System.Drawing.Point(20, 428)
        Me.pnlSplit_1.Name = "pnlSplit_1"
        Me.pnlSplit_1.Size = New System.Drawing.Size(600, 40)
        Me.pnlSplit_1.TabIndex = 12
        '
        'chkSplitByPercent
        '
        Me.chkSplitByPercent.Location = New System.Drawing.Point(20, 476)
        Me.chkSplitByPercent.Name = "chkSplitByPercent"
        Me.chkSplitByPercent.Size = New System.Drawing.Size(360, 25)
        Me.chkSplitByPercent.TabIndex = 13
        '
        'pnlSplit_3
        '
        Me.pnlSplit_3.Location = New System.Drawing.Point(20, 509)
        Me.pnlSplit_3.Name = "pnlSplit_3"
        Me.pnlSplit_3.Size = New System.Drawing.Size(600, 40)
        Me.pnlSplit_3.TabIndex = 14
        '
        'NewLabel45
        '
        Me.NewLabel45.Location = New System.Drawing.Point(20, 557)
        Me.NewLabel45.Name = "NewLabel45"
        Me.NewLabel45.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel45.TabIndex = 15
        '
        'NewLabel46
        '
        Me.NewLabel46.Location = New System.Drawing.Point(20, 585)
        Me.NewLabel46.Name = "NewLabel46"
        Me.NewLabel46.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel46.TabIndex = 16
        '
        'txtAccountNo_3
        '
        Me.txtAccountNo_3.Location = New System.Drawing.Point(20, 613)
        Me.txtAccountNo_3.Name = "txtAccountNo_3"
        Me.txtAccountNo_3.Size = New System.Drawing.Size(300, 30)
        Me.txtAccountNo_3.TabIndex = 17
        '
        'NewLabel47
        '
        Me.NewLabel47.Location = New System.Drawing.Point(20, 651)
        Me.NewLabel47.Name = "NewLabel47"
        Me.NewLabel47.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel47.TabIndex = 18
        '
        'NewLabel48
        '
        Me.NewLabel48.Location = New System.Drawing.Point(20, 679)
        Me.NewLabel48.Name = "NewLabel48"
        Me.NewLabel48.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel48.TabIndex = 19
        '
        'txtBSB_3
        '
        Me.txtBSB_3.Location = New System.Drawing.Point(20, 707)
        Me.txtBSB_3.Name = "txtBSB_3"
        Me.txtBSB_3.Size = New System.Drawing.Size(300, 30)
        Me.txtBSB_3.TabIndex = 20
        '
        'txtAccountName_3
        '
        Me.txtAccountName_3.Location = New System.Drawing.Point(20, 745)
        Me.txtAccountName_3.Name = "txtAccountName_3"
        Me.txtAccountName_3.Size = New System.Drawing.Size(300, 30)
        Me.txtAccountName_3.TabIndex = 21
        '
        'pnlSplit_2
        '
        Me.pnlSplit_2.Location = New System.Drawing.Point(20, 783)
        Me.pnlSplit_2.Name = "pnlSplit_2"
        Me.pnlSplit_2.Size = New System.Drawing.Size(600, 40)
        Me.pnlSplit_2.TabIndex = 22
        '
        'lblPercent_2
        '
        Me.lblPercent_2.Location = New System.Drawing.Point(20, 831)
        Me.lblPercent_2.Name = "lblPercent_2"
        Me.lblPercent_2.Size = New System.Drawing.Size(220, 20)
        Me.lblPercent_2.TabIndex = 23
        '
        'lblDollars_2
        '
        Me.lblDollars_2.Location = New System.Drawing.Point(20, 859)
        Me.lblDollars_2.Name = "lblDollars_2"
        Me.lblDollars_2.Size = New System.Drawing.Size(220, 20)
        Me.lblDollars_2.TabIndex = 24
        '
        'updSplit_2
        '
        Me.updSplit_2.Location = New System.Drawing.Point(20, 887)
        Me.updSplit_2.Name = "updSplit_2"
        Me.updSplit_2.Size = New System.Drawing.Size(100, 30)
        Me.updSplit_2.TabIndex = 25
        '
        'NewLabel41
        '
        Me.NewLabel41.Location = New System.Drawing.Point(20, 925)
        Me.NewLabel41.Name = "NewLabel41"
        Me.NewLabel41.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel41.TabIndex = 26
        '
        'txtAccountNo_2
        '
        Me.txtAccountNo_2.Location = New System.Drawing.Point(20, 953)
        Me.txtAccountNo_2.Name = "txtAccountNo_2"
        Me.txtAccountNo_2.Size = New System.Drawing.Size(300, 30)
        Me.txtAccountNo_2.TabIndex = 27
        '
        'NewLabel42
        '
        Me.NewLabel42.Location = New System.Drawing.Point(20, 991)
        Me.NewLabel42.Name = "NewLabel42"
        Me.NewLabel42.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel42.TabIndex = 28
        '
        'NewLabel43
        '
        Me.NewLabel43.Location = New System.Drawing.Point(20, 1019)
        Me.NewLabel43.Name = "NewLabel43"
        Me.NewLabel43.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel43.TabIndex = 29
        '
        'txtBSB_2
        '
        Me.txtBSB_2.Location = New System.Drawing.Point(20, 1047)
        Me.txtBSB_2.Name = "txtBSB_2"
        Me.txtBSB_2.Size = New System.Drawing.Size(300, 30)
        Me.txtBSB_2.TabIndex = 30
        '
        'txtAccountName_2
        '
        Me.txtAccountName_2.Location = New System.Drawing.Point(20, 1085)
        Me.txtAccountName_2.Name = "txtAccountName_2"
        Me.txtAccountName_2.Size = New System.Drawing.Size(300, 30)
        Me.txtAccountName_2.TabIndex = 31
        '
        'lblPercent_1
        '
        Me.lblPercent_1.Location = New System.Drawing.Point(20, 1123)
        Me.lblPercent_1.Name = "lblPercent_1"
        Me.lblPercent_1.Size = New System.Drawing.Size(220, 20)
        Me.lblPercent_1.TabIndex = 32
        '
        'lblDollars_1
        '
        Me.lblDollars_1.Location = New System.Drawing.Point(20, 1151)
        Me.lblDollars_1.Name = "lblDollars_1"
        Me.lblDollars_1.Size = New System.Drawing.Size(220, 20)
        Me.lblDollars_1.TabIndex = 33
        '
        'updSplit_1
        '
        Me.updSplit_1.Location = New System.Drawing.Point(20, 1179)
        Me.updSplit_1.Name = "updSplit_1"
        Me.updSplit_1.Size = New System.Drawing.Size(100, 30)
        Me.updSplit_1.TabIndex = 34
        '
        'NewLabel35
        '
        Me.NewLabel35.Location = New System.Drawing.Point(20, 1217)
        Me.NewLabel35.Name = "NewLabel35"
        Me.NewLabel35.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel35.TabIndex = 35
        '
        'txtAccountNo_1
        '
        Me.txtAccountNo_1.Location = New System.Drawing.Point(20, 1245)
        Me.txtAccountNo_1.Name = "txtAccountNo_1"
        Me.txtAccountNo_1.Size = New System.Drawing.Size(300, 30)
        Me.txtAccountNo_1.TabIndex = 36
        '
        'NewLabel37
        '
        Me.NewLabel37.Location = New System.Drawing.Point(20, 1283)
        Me.NewLabel37.Name = "NewLabel37"
        Me.NewLabel37.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel37.TabIndex = 37
        '
        'NewLabel38
        '
        Me.NewLabel38.Location = New System.Drawing.Point(20, 1311)
        Me.NewLabel38.Name = "NewLabel38"
        Me.NewLabel38.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel38.TabIndex = 38
        '
        'txtBSB_1
        '
        Me.txtBSB_1.Location = New System.Drawing.Point(20, 1339)
        Me.txtBSB_1.Name = "txtBSB_1"
        Me.txtBSB_1.Size = New System.Drawing.Size(300, 30)
        Me.txtBSB_1.TabIndex = 39
        '
        'txtAccountName_1
        '
        Me.txtAccountName_1.Location = New System.Drawing.Point(20, 1377)
        Me.txtAccountName_1.Name = "txtAccountName_1"
        Me.txtAccountName_1.Size = New System.Drawing.Size(300, 30)
        Me.txtAccountName_1.TabIndex = 40
        '
        'nbtRefreshParallelMYOB
        '
        Me.nbtRefreshParallelMYOB.Location = New System.Drawing.Point(20, 1415)
        Me.nbtRefreshParallelMYOB.Name = "nbtRefreshParallelMYOB"
        Me.nbtRefreshParallelMYOB.Size = New System.Drawing.Size(140, 33)
        Me.nbtRefreshParallelMYOB.TabIndex = 41
        '
        'nckEnableServiceItemsPerEmp
        '
        Me.nckEnableServiceItemsPerEmp.Location = New System.Drawing.Point(20, 1456)
        Me.nckEnableServiceItemsPerEmp.Name = "nckEnableServiceItemsPerEmp"
        Me.nckEnableServiceItemsPerEmp.Size = New System.Drawing.Size(360, 30)
        Me.nckEnableServiceItemsPerEmp.TabIndex = 42
        '
        'nckCreateTSAsSupplier
        '
        Me.nckCreateTSAsSupplier.Location = New System.Drawing.Point(20, 1494)
        Me.nckCreateTSAsSupplier.Name = "nckCreateTSAsSupplier"
        Me.nckCreateTSAsSupplier.Size = New System.Drawing.Size(360, 25)
        Me.nckCreateTSAsSupplier.TabIndex = 43
        '
        'nbtDownloadServiceItems
        '
        Me.nbtDownloadServiceItems.Location = New System.Drawing.Point(20, 1527)
        Me.nbtDownloadServiceItems.Name = "nbtDownloadServiceItems"
        Me.nbtDownloadServiceItems.Size = New System.Drawing.Size(140, 33)
        Me.nbtDownloadServiceItems.TabIndex = 44
        '
        'ncbServiceItems
        '
        Me.ncbServiceItems.Location = New System.Drawing.Point(20, 1568)
        Me.ncbServiceItems.Name = "ncbServiceItems"
        Me.ncbServiceItems.Size = New System.Drawing.Size(260, 30)
        Me.ncbServiceItems.TabIndex = 45
        '
        'nlpAvgWeeklyHrs
        '
        Me.nlpAvgWeeklyHrs.Location = New System.Drawing.Point(20, 1606)
        Me.nlpAvgWeeklyHrs.Name = "nlpAvgWeeklyHrs"
        Me.nlpAvgWeeklyHrs.Size = New System.Drawing.Size(600, 40)
        Me.nlpAvgWeeklyHrs.TabIndex = 46
        '
        'NewLabel31
        '
        Me.NewLabel31.Location = New System.Drawing.Point(20, 1654)
        Me.NewLabel31.Name = "NewLabel31"
        Me.NewLabel31.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel31.TabIndex = 47
        '
        'NewLabel33
        '
        Me.NewLabel33.Location = New System.Drawing.Point(20, 1682)
        Me.NewLabel33.Name = "NewLabel33"
        Me.NewLabel33.Size = New System.Drawing.Size(220, 20)
        Me.NewLabel33.TabIndex = 48
        '
        'nupdAvgWeeklyHrs
        '
        Me.nupdAvgWeeklyHrs.Location = New System.Drawing.Point(20, 1710)
        Me.nupdAvgWeeklyHrs.Name = "nupdAvgWeeklyHrs"
        Me.nupdAvgWeeklyHrs.Size = New System.Drawing.Size(100, 30)
        Me.nupdAvgWeeklyHrs.TabIndex = 49
        Me.nlvDocuments.Columns.Add(Me.colDocSelect)
        Me.nlvDocuments.Columns.Add(Me.colDocTitle)
        Me.nlvDocuments.Columns.Add(Me.colDocType)
        Me.nlvLocations.Columns.Add(Me.colChecked)
        Me.nlvLocations.Columns.Add(Me.colLocation)
        Me.nlvLocations.CheckBoxes = True
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.nbtDone)
        Me.Panel11.Controls.Add(Me.nbtCancel)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(1020, 45)
        Me.Panel11.TabIndex = 19
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.Location = New System.Drawing.Point(770, 6)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 0
        Me.nbtCancel.Text = "Cancel"
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.Location = New System.Drawing.Point(896, 6)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 1
        Me.nbtDone.Text = "Done"
        '
        'frmNewLookStaffEdit_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1020, 650)
        Me.Controls.Add(Me.nlpPayment)
        Me.Controls.Add(Me.nlpSuperannuation)
        Me.Controls.Add(Me.nlpTaxation)
        Me.Controls.Add(Me.nlpStaffNotes)
        Me.Controls.Add(Me.pnlLocations)
        Me.Controls.Add(Me.pnlOnboarding)
        Me.Controls.Add(Me.pnlOther)
        Me.Controls.Add(Me.pnlOverrides)
        Me.Controls.Add(Me.pnlLeave)
        Me.Controls.Add(Me.pnlAccruals)
        Me.Controls.Add(Me.pnlQualifications)
        Me.Controls.Add(Me.pnlOptions)
        Me.Controls.Add(Me.pnlRostering)
        Me.Controls.Add(Me.pnlStores)
        Me.Controls.Add(Me.pnlRates2)
        Me.Controls.Add(Me.pnlPayroll)
        Me.Controls.Add(Me.scrMain)
        Me.Controls.Add(Me.pnlStaffDetail)
        Me.Controls.Add(Me.Panel11)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.Panel11, 0)
        Me.Controls.SetChildIndex(Me.pnlStaffDetail, 0)
        Me.Controls.SetChildIndex(Me.scrMain, 0)
        Me.Controls.SetChildIndex(Me.pnlPayroll, 0)
        Me.Controls.SetChildIndex(Me.pnlRates2, 0)
        Me.Controls.SetChildIndex(Me.pnlStores, 0)
        Me.Controls.SetChildIndex(Me.pnlRostering, 0)
        Me.Controls.SetChildIndex(Me.pnlOptions, 0)
        Me.Controls.SetChildIndex(Me.pnlQualifications, 0)
        Me.Controls.SetChildIndex(Me.pnlAccruals, 0)
        Me.Controls.SetChildIndex(Me.pnlLeave, 0)
        Me.Controls.SetChildIndex(Me.pnlOverrides, 0)
        Me.Controls.SetChildIndex(Me.pnlOther, 0)
        Me.Controls.SetChildIndex(Me.pnlOnboarding, 0)
        Me.Controls.SetChildIndex(Me.pnlLocations, 0)
        Me.Controls.SetChildIndex(Me.nlpStaffNotes, 0)
        Me.Controls.SetChildIndex(Me.nlpTaxation, 0)
        Me.Controls.SetChildIndex(Me.nlpSuperannuation, 0)
        Me.Controls.SetChildIndex(Me.nlpPayment, 0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmNewLookStaffEdit_API"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents pnlStaffDetail As System.Windows.Forms.Panel
    Friend WithEvents nlbDOB As WelroDex.NewLabel
    Friend WithEvents nlbMobile As WelroDex.NewLabel
    Friend WithEvents nlbEmail As WelroDex.NewLabel
    Friend WithEvents nlbSurname As WelroDex.NewLabel
    Friend WithEvents nlbFirstName As WelroDex.NewLabel
    Friend WithEvents nlbPayrollCode As WelroDex.NewLabel
    Friend WithEvents ntbSurname As WelroDex.NewTextBox
    Friend WithEvents ndtDOB As WelroDex.NewuctDate
    Friend WithEvents ntbMobile As WelroDex.NewTextBox
    Friend WithEvents ntbFirstName As WelroDex.NewTextBox
    Friend WithEvents ntbEmail As WelroDex.NewTextBox
    Friend WithEvents ntbPayrollCode As WelroDex.NewTextBox
    Friend WithEvents scrMain As ClientControls.ButtonListPanel
    Friend WithEvents pnlRates2 As Panel
    Friend WithEvents nbtRefreshMYOB As NewButton
    Friend WithEvents nlbCasLoad As NewLabel
    Friend WithEvents pnlRateGrid As Panel
    Friend WithEvents NewLabel13 As NewLabel
    Friend WithEvents ngrRates As NewuctGrid
    Friend WithEvents pnlEntGrid As Panel
    Friend WithEvents nlbEntitlements As NewLabel
    Friend WithEvents nlvEntitlements As NewListView
    Friend WithEvents pnlAloGrid As Panel
    Friend WithEvents nlbAllow As NewLabel
    Friend WithEvents ngrAllowDeduct As NewDataGridView
    Friend WithEvents pnlPayroll As Panel
    Friend WithEvents npaTABSLoc As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents ntbTABSLoc As NewTextBox
    Friend WithEvents nudHours As NewNumericUpDown
    Friend WithEvents nlbHours As NewLabel
    Friend WithEvents nckOverrideHours As NewGroupCheck
    Friend WithEvents nudOverrideHours As NewNumericUpDown
    Friend WithEvents nlbPayLevelAutoAdjustDate As NewLabel
    Friend WithEvents nlbPayLevelAutoAdjust As NewLabel
    Friend WithEvents nlbPayLevel As NewLabel
    Friend WithEvents nlbPayGroup As NewLabel
    Friend WithEvents ncoPayLevelAutoAdjust As NewCombo
    Friend WithEvents ncoPayLevel As NewCombo
    Friend WithEvents ncoPayGroup As NewCombo
End Class
End Namespace
