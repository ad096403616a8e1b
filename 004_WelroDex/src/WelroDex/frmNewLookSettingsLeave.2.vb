Namespace WelroDex
Partial Public Class frmNewLookSettingsLeave
    Inherits frmSportalLeaveRequestRestrictions

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsLeave))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nssMain = New Global.ClientControls.ButtonListPanel()
        Me.nclbLeaveRoles = New WelroDex.NewCheckedListBox()
        Me.nlpDateRestrict = New System.Windows.Forms.Panel()
        Me.nchkHideLeaveReqIfbooked = New WelroDex.NewCheckBox()
        Me.nbtReload = New WelroDex.NewButton()
        Me.nbtRemove = New WelroDex.NewButton()
        Me.NewLabel4 = New WelroDex.NewLabel()
        Me.nbtExclude = New WelroDex.NewButton()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.ndtTo = New WelroDex.NewDateTimePicker()
        Me.ndtFrom = New WelroDex.NewDateTimePicker()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.ngrExclusions = New WelroDex.NewFlexGrid()
        Me.nlpStaffRestrict = New System.Windows.Forms.Panel()
        Me.nckShowOnCal = New WelroDex.NewGroupCheck()
        Me.ncoShowOnCal = New WelroDex.NewCombo()
        Me.NewLabel5 = New WelroDex.NewLabel()
        Me.ngrNoLimit = New WelroDex.NewFlexGrid()
        Me.nckMaxOnLeave = New WelroDex.NewGroupCheck()
        Me.nudMaxOnLeave = New WelroDex.NewNumericUpDown()
        Me.nckLimitPerDept = New WelroDex.NewGroupCheck()
        Me.ngrLimitPerDept = New WelroDex.NewFlexGrid()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.nlpEmails = New System.Windows.Forms.Panel()
        Me.nluchkSendAdminEmails = New WelroDex.NewGroupCheck()
        Me.NewLabel7 = New WelroDex.NewLabel()
        Me.ntbEmail = New WelroDex.NewTextBox()
        Me.NewLabel6 = New WelroDex.NewLabel()
        Me.nckEmailPerDept = New WelroDex.NewGroupCheck()
        Me.ngrEmailPerDept = New WelroDex.NewFlexGrid()
        Me.nlpPermissions = New System.Windows.Forms.Panel()
        Me.NewLabel9 = New WelroDex.NewLabel()
        Me.NewLabel8 = New WelroDex.NewLabel()
        Me.ngrAccrualPermissions = New WelroDex.NewFlexGrid()
        Me.ngrLeavePermissions = New WelroDex.NewFlexGrid()
        Me.nlpRoster = New System.Windows.Forms.Panel()
        Me.nlbtnUpdateSportal = New WelroDex.NewButton()
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster = New WelroDex.NewCheckBox()
        Me.nraCombineRoster = New WelroDex.NewRadioButton()
        Me.nraRemoveRoster = New WelroDex.NewRadioButton()
        Me.NewLabel10 = New WelroDex.NewLabel()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nlpApprovalActions = New System.Windows.Forms.Panel()
        Me.nckHideUnhideNtBookable = New WelroDex.NewCheckBox()
        Me.NewLinkLabel2 = New WelroDex.NewLinkLabel()
        Me.ncmbPayGroup = New WelroDex.NewCombo()
        Me.nbtnSetPubHol = New WelroDex.NewButton()
        Me.nbtnSetWeekend = New WelroDex.NewButton()
        Me.NewLinkLabel1 = New WelroDex.NewLinkLabel()
        Me.ncmbWeekendActions = New WelroDex.NewCombo()
        Me.NewLabel11 = New WelroDex.NewLabel()
        Me.nlgrdApprovalActions = New WelroDex.NewFlexGrid()
        Me.pnlButton.SuspendLayout()
        CType(Me.grdExclusions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDateRestrictions.SuspendLayout()
        Me.tcRestrict.SuspendLayout()
        Me.tpMaxStaff.SuspendLayout()
        CType(Me.updMaxPerDay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdDeptLimits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDateRestrict.SuspendLayout()
        Me.tpEmailNotifications.SuspendLayout()
        CType(Me.grdEmailNotifications, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpvisibility.SuspendLayout()
        CType(Me.grdAccrualCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdLeaveCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDeptLimits.SuspendLayout()
        Me.pnlDeptLeaveEmails.SuspendLayout()
        CType(Me.scVisibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scVisibility.Panel1.SuspendLayout()
        Me.scVisibility.Panel2.SuspendLayout()
        Me.scVisibility.SuspendLayout()
        Me.pnlExcludeFromCap.SuspendLayout()
        CType(Me.grdCapExclusions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scRestrictCountPanels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scRestrictCountPanels.Panel1.SuspendLayout()
        Me.scRestrictCountPanels.Panel2.SuspendLayout()
        Me.scRestrictCountPanels.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlDeptLimitsWrapper.SuspendLayout()
        Me.pnlDeptLimitsControlPanel.SuspendLayout()
        Me.pnlDeptLimitsTop.SuspendLayout()
        Me.pnlDeptEmailsWrapper.SuspendLayout()
        Me.pnlDeptEmailControls.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.chkLimitPerDay.SuspendLayout()
        Me.chkShowOnCal.SuspendLayout()
        Me.tpLeaveApprovalActions.SuspendLayout()
        CType(Me.grdApprovalActions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uchkSendAdminEmails.SuspendLayout()
        Me.nlpDateRestrict.SuspendLayout()
        CType(Me.ngrExclusions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlpStaffRestrict.SuspendLayout()
        Me.nckShowOnCal.SuspendLayout()
        CType(Me.ngrNoLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nckMaxOnLeave.SuspendLayout()
        CType(Me.nudMaxOnLeave, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nckLimitPerDept.SuspendLayout()
        CType(Me.ngrLimitPerDept, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlpEmails.SuspendLayout()
        Me.nluchkSendAdminEmails.SuspendLayout()
        Me.nckEmailPerDept.SuspendLayout()
        CType(Me.ngrEmailPerDept, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlpPermissions.SuspendLayout()
        CType(Me.ngrAccrualPermissions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ngrLeavePermissions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlpRoster.SuspendLayout()
        Me.nlpApprovalActions.SuspendLayout()
        CType(Me.nlgrdApprovalActions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlButton
        '
        Me.pnlButton.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlButton.Location = New System.Drawing.Point(100, 100)
        Me.pnlButton.Size = New System.Drawing.Size(10, 10)
        Me.pnlButton.Visible = False
        '
        'grdExclusions
        '
        Me.grdExclusions.ColumnInfo = ""
        Me.grdExclusions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grdExclusions.Rows.DefaultSize = 19
        Me.grdExclusions.Size = New System.Drawing.Size(0, 0)
        Me.grdExclusions.StyleInfo = resources.GetString("grdExclusions.StyleInfo")
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(342, -86)
        '
        '_lbldeleted
        '
        Me.lbldeleted.BackColor = System.Drawing.Color.PaleVioletRed
        Me.lbldeleted.Location = New System.Drawing.Point(-132, -43)
        '
        '_lblclash
        '
        Me.lblclash.BackColor = System.Drawing.Color.Orange
        Me.lblclash.Location = New System.Drawing.Point(-195, -43)
        '
        'NewLabel
        '
        Me.NewLabel.BackColor = System.Drawing.Color.LightGreen
        Me.NewLabel.Location = New System.Drawing.Point(-68, -43)
        '
        'btnReloadDates
        '
        Me.btnReloadDates.Location = New System.Drawing.Point(-108, -86)
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(-157, -29)
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(-54, -30)
        '
        'pnlDateRestrictions
        '
        Me.pnlDateRestrictions.Size = New System.Drawing.Size(0, 0)
        '
        'Label4
        '
        Me.Label4.Size = New System.Drawing.Size(0, 58)
        '
        'tcRestrict
        '
        Me.tcRestrict.Dock = System.Windows.Forms.DockStyle.None
        Me.tcRestrict.Location = New System.Drawing.Point(100, 100)
        Me.tcRestrict.Size = New System.Drawing.Size(10, 10)
        Me.tcRestrict.Visible = False
        '
        'tpMaxStaff
        '
        Me.tpMaxStaff.Size = New System.Drawing.Size(2, 0)
        '
        'grdDeptLimits
        '
        Me.grdDeptLimits.Rows.DefaultSize = 21
        '
        'tpDateRestrict
        '
        Me.tpDateRestrict.Size = New System.Drawing.Size(2, 0)
        '
        'tpEmailNotifications
        '
        Me.tpEmailNotifications.Size = New System.Drawing.Size(2, 0)
        '
        'grdEmailNotifications
        '
        Me.grdEmailNotifications.Rows.DefaultSize = 21
        '
        'tpvisibility
        '
        Me.tpvisibility.Size = New System.Drawing.Size(2, 0)
        '
        'grdAccrualCodes
        '
        Me.grdAccrualCodes.Rows.DefaultSize = 21
        Me.grdAccrualCodes.Size = New System.Drawing.Size(117, 0)
        '
        'grdLeaveCodes
        '
        Me.grdLeaveCodes.Rows.DefaultSize = 21
        Me.grdLeaveCodes.Size = New System.Drawing.Size(526, 0)
        '
        'scVisibility
        '
        Me.scVisibility.Size = New System.Drawing.Size(2, 0)
        '
        'btnLoadVisibility
        '
        Me.btnLoadVisibility.Location = New System.Drawing.Point(-7950, -3722)
        '
        'grdCapExclusions
        '
        Me.grdCapExclusions.Rows.DefaultSize = 21
        '
        'scRestrictCountPanels
        '
        Me.scRestrictCountPanels.Size = New System.Drawing.Size(0, 0)
        '
        'Panel1
        '
        Me.Panel1.Size = New System.Drawing.Size(0, 96)
        '
        'Panel2
        '
        Me.Panel2.Size = New System.Drawing.Size(2, 81)
        '
        'Panel3
        '
        Me.Panel3.Size = New System.Drawing.Size(2, 0)
        '
        'Panel4
        '
        Me.Panel4.Size = New System.Drawing.Size(2, 0)
        '
        'pnlDeptEmailControls
        '
        Me.pnlDeptEmailControls.Size = New System.Drawing.Size(0, 0)
        '
        'Panel8
        '
        Me.Panel8.Size = New System.Drawing.Size(0, 22)
        '
        'chkLimitPerDay
        '
        Me.chkLimitPerDay.Controls.SetChildIndex(Me.updMaxPerDay, 0)
        '
        'chkShowOnCal
        '
        Me.chkShowOnCal.Controls.SetChildIndex(Me.cboShowOnCal, 0)
        '
        'tpLeaveApprovalActions
        '
        Me.tpLeaveApprovalActions.Size = New System.Drawing.Size(2, 0)
        '
        'grdApprovalActions
        '
        Me.grdApprovalActions.Rows.DefaultSize = 21
        Me.grdApprovalActions.Size = New System.Drawing.Size(0, 0)
        '
        'uchkSendAdminEmails
        '
        Me.uchkSendAdminEmails.Controls.SetChildIndex(Me.Panel4, 0)
        Me.uchkSendAdminEmails.Controls.SetChildIndex(Me.Panel2, 0)
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1030, 96)
        Me.NewTitleBar1.TabIndex = 65
        Me.NewTitleBar1.Text = ""
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nssMain
        '
        Me.nssMain.AutoScroll = False
        Me.nssMain.BackColor = System.Drawing.Color.White
        Me.nssMain.SetGapSize(3)
        Me.nssMain.SetButtonWidthValue(150)
        Me.nssMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nssMain.SetSearchText(Nothing)
        Me.nssMain.Items = CType(resources.GetObject("nssMain.Items"), System.Collections.Generic.List(Of String))
        Me.nssMain.Location = New System.Drawing.Point(6, 93)
        Me.nssMain.Margin = New System.Windows.Forms.Padding(4)
        Me.nssMain.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.nssMain.MinimumSize = New System.Drawing.Size(375, 40)
        Me.nssMain.Name = "nssMain"
        Me.nssMain.SetFontSize(9.749999!)
        Me.nssMain.SetButtonWidth(150)
        Me.nssMain.SelectedIndex = 0
        Me.nssMain.Size = New System.Drawing.Size(1012, 40)
        Me.nssMain.TabIndex = 169
        '
        'nclbLeaveRoles
        '
        Me.nclbLeaveRoles.BackColor = System.Drawing.Color.White
        Me.nclbLeaveRoles.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nclbLeaveRoles.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nclbLeaveRoles.FormattingEnabled = True
        Me.nclbLeaveRoles.Location = New System.Drawing.Point(21, 57)
        Me.nclbLeaveRoles.Name = "nclbLeaveRoles"
        Me.nclbLeaveRoles.Size = New System.Drawing.Size(263, 87)
        Me.nclbLeaveRoles.TabIndex = 170
        '
        'nlpDateRestrict
        '
        Me.nlpDateRestrict.Controls.Add(Me.nchkHideLeaveReqIfbooked)
        Me.nlpDateRestrict.Controls.Add(Me.nbtReload)
        Me.nlpDateRestrict.Controls.Add(Me.nbtRemove)
        Me.nlpDateRestrict.Controls.Add(Me.NewLabel4)
        Me.nlpDateRestrict.Controls.Add(Me.nbtExclude)
        Me.nlpDateRestrict.Controls.Add(Me.NewLabel3)
        Me.nlpDateRestrict.Controls.Add(Me.NewLabel2)
        Me.nlpDateRestrict.Controls.Add(Me.ndtTo)
        Me.nlpDateRestrict.Controls.Add(Me.ndtFrom)
        Me.nlpDateRestrict.Controls.Add(Me.NewLabel1)
        Me.nlpDateRestrict.Controls.Add(Me.nclbLeaveRoles)
        Me.nlpDateRestrict.Controls.Add(Me.ngrExclusions)
        Me.nlpDateRestrict.Location = New System.Drawing.Point(6, 140)
        Me.nlpDateRestrict.Name = "nlpDateRestrict"
        Me.nlpDateRestrict.Size = New System.Drawing.Size(1012, 505)
        Me.nlpDateRestrict.TabIndex = 171
        '
        'nchkHideLeaveReqIfbooked
        '
        Me.nchkHideLeaveReqIfbooked.AutoSize = True
        Me.nchkHideLeaveReqIfbooked.BackColor = System.Drawing.Color.Transparent
        Me.nchkHideLeaveReqIfbooked.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkHideLeaveReqIfbooked.ForeColor = System.Drawing.Color.Transparent
        Me.nchkHideLeaveReqIfbooked.Highlight = False
        Me.nchkHideLeaveReqIfbooked.Location = New System.Drawing.Point(20, 469)
        Me.nchkHideLeaveReqIfbooked.Name = "nchkHideLeaveReqIfbooked"
        Me.nchkHideLeaveReqIfbooked.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkHideLeaveReqIfbooked.Size = New System.Drawing.Size(479, 33)
        Me.nchkHideLeaveReqIfbooked.TabIndex = 182
        Me.nchkHideLeaveReqIfbooked.Text = ""
        Me.nchkHideLeaveReqIfbooked.UseVisualStyleBackColor = False
        '
        'nbtReload
        '
        Me.nbtReload.FlatAppearance.BorderSize = 0
        Me.nbtReload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtReload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtReload.Highlight = False
        Me.nbtReload.InvertBorder = False
        Me.nbtReload.Location = New System.Drawing.Point(850, 448)
        Me.nbtReload.Name = "nbtReload"
        Me.nbtReload.OverrideButtonColours = False
        Me.nbtReload.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtReload.Size = New System.Drawing.Size(140, 33)
        Me.nbtReload.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtReload.TabIndex = 180
        Me.nbtReload.Text = "Reload Settings"
        Me.nbtReload.UseVisualStyleBackColor = False
        Me.nbtReload.VeryRound = False
        '
        'nbtRemove
        '
        Me.nbtRemove.FlatAppearance.BorderSize = 0
        Me.nbtRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtRemove.Highlight = False
        Me.nbtRemove.InvertBorder = False
        Me.nbtRemove.Location = New System.Drawing.Point(347, 425)
        Me.nbtRemove.Name = "nbtRemove"
        Me.nbtRemove.OverrideButtonColours = False
        Me.nbtRemove.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtRemove.Size = New System.Drawing.Size(140, 33)
        Me.nbtRemove.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtRemove.TabIndex = 179
        Me.nbtRemove.Text = "Remove"
        Me.nbtRemove.UseVisualStyleBackColor = False
        Me.nbtRemove.VeryRound = False
        '
        'NewLabel4
        '
        Me.NewLabel4.AutoSize = True
        Me.NewLabel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel4.Location = New System.Drawing.Point(344, 36)
        Me.NewLabel4.Name = "NewLabel4"
        Me.NewLabel4.Size = New System.Drawing.Size(626, 18)
        Me.NewLabel4.TabIndex = 177
        Me.NewLabel4.Text = "If the selected date is within the above period, then..."
        '
        'nbtExclude
        '
        Me.nbtExclude.FlatAppearance.BorderSize = 0
        Me.nbtExclude.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtExclude.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtExclude.Highlight = False
        Me.nbtExclude.InvertBorder = False
        Me.nbtExclude.Location = New System.Drawing.Point(21, 378)
        Me.nbtExclude.Name = "nbtExclude"
        Me.nbtExclude.OverrideButtonColours = False
        Me.nbtExclude.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtExclude.Size = New System.Drawing.Size(118, 33)
        Me.nbtExclude.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtExclude.TabIndex = 176
        Me.nbtExclude.Text = "Next"
        Me.nbtExclude.UseVisualStyleBackColor = False
        Me.nbtExclude.VeryRound = False
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(18, 306)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(24, 18)
        Me.NewLabel3.TabIndex = 175
        Me.NewLabel3.Text = "Per"
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(18, 234)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(45, 18)
        Me.NewLabel2.TabIndex = 174
        Me.NewLabel2.Text = "Then:"
        '
        'ndtTo
        '
        Me.ndtTo.AllowBlank = False
        Me.ndtTo.AutoSize = True
        Me.ndtTo.FirstDayOfWeek = 7
        Me.ndtTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ndtTo.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.ndtTo.Location = New System.Drawing.Point(21, 331)
        Me.ndtTo.MaximumSize = New System.Drawing.Size(130, 33)
        Me.ndtTo.MinimumSize = New System.Drawing.Size(130, 33)
        Me.ndtTo.Name = "ndtTo"
        Me.ndtTo.SetWidth = 130
        Me.ndtTo.Size = New System.Drawing.Size(130, 33)
        Me.ndtTo.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.ndtTo.TabIndex = 173
        Me.ndtTo.TabStop = False
        Me.ndtTo.UseExtendedDateFormat = False
        Me.ndtTo.Value = New Date(2018, 7, 18, 0, 0, 0, 0)
        '
        'ndtFrom
        '
        Me.ndtFrom.AllowBlank = False
        Me.ndtFrom.AutoSize = True
        Me.ndtFrom.FirstDayOfWeek = 7
        Me.ndtFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ndtFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.ndtFrom.Location = New System.Drawing.Point(21, 255)
        Me.ndtFrom.MaximumSize = New System.Drawing.Size(130, 33)
        Me.ndtFrom.MinimumSize = New System.Drawing.Size(130, 33)
        Me.ndtFrom.Name = "ndtFrom"
        Me.ndtFrom.SetWidth = 130
        Me.ndtFrom.Size = New System.Drawing.Size(130, 33)
        Me.ndtFrom.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.ndtFrom.TabIndex = 172
        Me.ndtFrom.TabStop = False
        Me.ndtFrom.UseExtendedDateFormat = False
        Me.ndtFrom.Value = New Date(2018, 7, 18, 0, 0, 0, 0)
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(18, 36)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(100, 18)
        Me.NewLabel1.TabIndex = 171
        Me.NewLabel1.Text = "Then a staff"
        '
        'ngrExclusions
        '
        Me.ngrExclusions.BackColor = System.Drawing.Color.White
        Me.ngrExclusions.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.ngrExclusions.ColumnInfo = ""
        Me.ngrExclusions.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrExclusions.Location = New System.Drawing.Point(347, 57)
        Me.ngrExclusions.Name = "ngrExclusions"
        Me.ngrExclusions.Rows.DefaultSize = 22
        Me.ngrExclusions.Rows.MinSize = 35
        Me.ngrExclusions.Size = New System.Drawing.Size(643, 362)
        Me.ngrExclusions.StyleInfo = resources.GetString("ngrExclusions.StyleInfo")
        Me.ngrExclusions.TabIndex = 181
        Me.ngrExclusions.Tree.LineColor = System.Drawing.Color.Empty
        Me.ngrExclusions.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'nlpStaffRestrict
        '
        Me.nlpStaffRestrict.Controls.Add(Me.nckShowOnCal)
        Me.nlpStaffRestrict.Controls.Add(Me.NewLabel5)
        Me.nlpStaffRestrict.Controls.Add(Me.ngrNoLimit)
        Me.nlpStaffRestrict.Controls.Add(Me.nckMaxOnLeave)
        Me.nlpStaffRestrict.Controls.Add(Me.nckLimitPerDept)
        Me.nlpStaffRestrict.Location = New System.Drawing.Point(6, 140)
        Me.nlpStaffRestrict.Name = "nlpStaffRestrict"
        Me.nlpStaffRestrict.Size = New System.Drawing.Size(1012, 505)
        Me.nlpStaffRestrict.TabIndex = 172
        '
        'nckShowOnCal
        '
        Me.nckShowOnCal.Controls.Add(Me.ncoShowOnCal)
        Me.nckShowOnCal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckShowOnCal.HideContainer = False
        Me.nckShowOnCal.Location = New System.Drawing.Point(504, 21)
        Me.nckShowOnCal.Margin = New System.Windows.Forms.Padding(4)
        Me.nckShowOnCal.Name = "nckShowOnCal"
        Me.nckShowOnCal.Size = New System.Drawing.Size(309, 33)
        Me.nckShowOnCal.TabIndex = 7
        Me.nckShowOnCal.Text = "member can choose their own dates in this period"
        '
        'ncoShowOnCal
        '
        Me.ncoShowOnCal.CheckBoxes = False
        Me.ncoShowOnCal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoShowOnCal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoShowOnCal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoShowOnCal.ForceAtLeastOneCheck = False
        Me.ncoShowOnCal.ForceRounded = False
        Me.ncoShowOnCal.FormattingEnabled = True
        Me.ncoShowOnCal.Highlight = False
        Me.ncoShowOnCal.InvertBorder = False
        Me.ncoShowOnCal.Items.AddRange(New Object() {"", ""})
        Me.ncoShowOnCal.Location = New System.Drawing.Point(82, 0)
        Me.ncoShowOnCal.Name = "ncoShowOnCal"
        Me.ncoShowOnCal.PopupThreshold = 0
        Me.ncoShowOnCal.Size = New System.Drawing.Size(115, 30)
        Me.ncoShowOnCal.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoShowOnCal.TabIndex = 8
        Me.ncoShowOnCal.TextDisplayPrefix = ""
        '
        'NewLabel5
        '
        Me.NewLabel5.AutoSize = True
        Me.NewLabel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel5.Location = New System.Drawing.Point(18, 81)
        Me.NewLabel5.Name = "NewLabel5"
        Me.NewLabel5.Size = New System.Drawing.Size(229, 18)
        Me.NewLabel5.TabIndex = 5
        Me.NewLabel5.Text = ""
        '
        'ngrNoLimit
        '
        Me.ngrNoLimit.BackColor = System.Drawing.Color.White
        Me.ngrNoLimit.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.ngrNoLimit.ColumnInfo = ""
        Me.ngrNoLimit.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrNoLimit.Location = New System.Drawing.Point(21, 102)
        Me.ngrNoLimit.Name = "ngrNoLimit"
        Me.ngrNoLimit.Rows.DefaultSize = 22
        Me.ngrNoLimit.Rows.MinSize = 35
        Me.ngrNoLimit.Size = New System.Drawing.Size(466, 379)
        Me.ngrNoLimit.StyleInfo = resources.GetString("ngrNoLimit.StyleInfo")
        Me.ngrNoLimit.TabIndex = 3
        Me.ngrNoLimit.Tree.LineColor = System.Drawing.Color.Empty
        Me.ngrNoLimit.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'nckMaxOnLeave
        '
        Me.nckMaxOnLeave.Controls.Add(Me.nudMaxOnLeave)
        Me.nckMaxOnLeave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckMaxOnLeave.HideContainer = False
        Me.nckMaxOnLeave.Location = New System.Drawing.Point(21, 21)
        Me.nckMaxOnLeave.Margin = New System.Windows.Forms.Padding(4)
        Me.nckMaxOnLeave.Name = "nckMaxOnLeave"
        Me.nckMaxOnLeave.Size = New System.Drawing.Size(369, 33)
        Me.nckMaxOnLeave.TabIndex = 2
        Me.nckMaxOnLeave.Text = "Max"
        '
        'nudMaxOnLeave
        '
        Me.nudMaxOnLeave.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudMaxOnLeave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudMaxOnLeave.Location = New System.Drawing.Point(95, 0)
        Me.nudMaxOnLeave.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudMaxOnLeave.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudMaxOnLeave.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMaxOnLeave.Name = "nudMaxOnLeave"
        Me.nudMaxOnLeave.Size = New System.Drawing.Size(86, 33)
        Me.nudMaxOnLeave.TabIndex = 1
        Me.nudMaxOnLeave.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nckLimitPerDept
        '
        Me.nckLimitPerDept.Controls.Add(Me.ngrLimitPerDept)
        Me.nckLimitPerDept.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckLimitPerDept.HideContainer = False
        Me.nckLimitPerDept.Location = New System.Drawing.Point(504, 62)
        Me.nckLimitPerDept.Margin = New System.Windows.Forms.Padding(4)
        Me.nckLimitPerDept.Name = "nckLimitPerDept"
        Me.nckLimitPerDept.Size = New System.Drawing.Size(504, 435)
        Me.nckLimitPerDept.TabIndex = 6
        Me.nckLimitPerDept.Text = ""
        '
        'ngrLimitPerDept
        '
        Me.ngrLimitPerDept.BackColor = System.Drawing.Color.White
        Me.ngrLimitPerDept.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.ngrLimitPerDept.ColumnInfo = ""
        Me.ngrLimitPerDept.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrLimitPerDept.Location = New System.Drawing.Point(24, 71)
        Me.ngrLimitPerDept.Name = "ngrLimitPerDept"
        Me.ngrLimitPerDept.Rows.DefaultSize = 22
        Me.ngrLimitPerDept.Rows.MinSize = 35
        Me.ngrLimitPerDept.Size = New System.Drawing.Size(454, 348)
        Me.ngrLimitPerDept.StyleInfo = resources.GetString("ngrLimitPerDept.StyleInfo")
        Me.ngrLimitPerDept.TabIndex = 4
        Me.ngrLimitPerDept.Tree.LineColor = System.Drawing.Color.Empty
        Me.ngrLimitPerDept.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(17, 31)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(475, 37)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "Once saved, leave must at least be requested as Pending, and only managers with a" &
    "ppropriate Leave Permissions can Approve Leave Requests."
        '
        'nlpEmails
        '
        Me.nlpEmails.Controls.Add(Me.nluchkSendAdminEmails)
        Me.nlpEmails.Location = New System.Drawing.Point(6, 140)
        Me.nlpEmails.Name = "nlpEmails"
        Me.nlpEmails.Size = New System.Drawing.Size(1012, 505)
        Me.nlpEmails.TabIndex = 173
        '
        'nluchkSendAdminEmails
        '
        Me.nluchkSendAdminEmails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nluchkSendAdminEmails.Controls.Add(Me.NewLabel7)
        Me.nluchkSendAdminEmails.Controls.Add(Me.ntbEmail)
        Me.nluchkSendAdminEmails.Controls.Add(Me.NewLabel6)
        Me.nluchkSendAdminEmails.Controls.Add(Me.nckEmailPerDept)
        Me.nluchkSendAdminEmails.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nluchkSendAdminEmails.HideContainer = False
        Me.nluchkSendAdminEmails.Location = New System.Drawing.Point(5, 7)
        Me.nluchkSendAdminEmails.Margin = New System.Windows.Forms.Padding(4)
        Me.nluchkSendAdminEmails.Name = "nluchkSendAdminEmails"
        Me.nluchkSendAdminEmails.Size = New System.Drawing.Size(999, 486)
        Me.nluchkSendAdminEmails.TabIndex = 179
        Me.nluchkSendAdminEmails.Text = ""
        '
        'NewLabel7
        '
        Me.NewLabel7.AutoSize = True
        Me.NewLabel7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel7.Location = New System.Drawing.Point(639, 48)
        Me.NewLabel7.Name = "NewLabel7"
        Me.NewLabel7.Size = New System.Drawing.Size(330, 18)
        Me.NewLabel7.TabIndex = 2
        Me.NewLabel7.Text = "Department Based Leave Related Email Recipients:"
        '
        'ntbEmail
        '
        Me.ntbEmail.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbEmail.EditMaskActual = Nothing
        Me.ntbEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbEmail.HintText = ""
        Me.ntbEmail.Location = New System.Drawing.Point(254, 41)
        Me.ntbEmail.Multiline = True
        Me.ntbEmail.MultilineNewLook = False
        Me.ntbEmail.Name = "ntbEmail"
        Me.ntbEmail.ReadOnly = True
        Me.ntbEmail.ReadOnlyNewLook = False
        Me.ntbEmail.Size = New System.Drawing.Size(379, 33)
        Me.ntbEmail.TabIndex = 1
        Me.ntbEmail.TabStop = False
        Me.ntbEmail.UsePasswordChar = False
        '
        'NewLabel6
        '
        Me.NewLabel6.AutoSize = True
        Me.NewLabel6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel6.Location = New System.Drawing.Point(37, 48)
        Me.NewLabel6.Name = "NewLabel6"
        Me.NewLabel6.Size = New System.Drawing.Size(211, 18)
        Me.NewLabel6.TabIndex = 0
        Me.NewLabel6.Text = ""
        '
        'nckEmailPerDept
        '
        Me.nckEmailPerDept.Controls.Add(Me.ngrEmailPerDept)
        Me.nckEmailPerDept.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckEmailPerDept.HideContainer = False
        Me.nckEmailPerDept.Location = New System.Drawing.Point(24, 95)
        Me.nckEmailPerDept.Margin = New System.Windows.Forms.Padding(4)
        Me.nckEmailPerDept.Name = "nckEmailPerDept"
        Me.nckEmailPerDept.Size = New System.Drawing.Size(969, 418)
        Me.nckEmailPerDept.TabIndex = 3
        Me.nckEmailPerDept.Text = "Send Leave Request Email to Users"
        '
        'ngrEmailPerDept
        '
        Me.ngrEmailPerDept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrEmailPerDept.BackColor = System.Drawing.Color.White
        Me.ngrEmailPerDept.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.ngrEmailPerDept.ColumnInfo = ""
        Me.ngrEmailPerDept.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrEmailPerDept.Location = New System.Drawing.Point(27, 40)
        Me.ngrEmailPerDept.Name = "ngrEmailPerDept"
        Me.ngrEmailPerDept.Rows.DefaultSize = 22
        Me.ngrEmailPerDept.Rows.MinSize = 35
        Me.ngrEmailPerDept.Size = New System.Drawing.Size(922, 339)
        Me.ngrEmailPerDept.StyleInfo = resources.GetString("ngrEmailPerDept.StyleInfo")
        Me.ngrEmailPerDept.TabIndex = 8
        Me.ngrEmailPerDept.Tree.LineColor = System.Drawing.Color.Empty
        Me.ngrEmailPerDept.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'nlpPermissions
        '
        Me.nlpPermissions.Controls.Add(Me.NewLabel9)
        Me.nlpPermissions.Controls.Add(Me.NewLabel8)
        Me.nlpPermissions.Controls.Add(Me.ngrAccrualPermissions)
        Me.nlpPermissions.Controls.Add(Me.ngrLeavePermissions)
        Me.nlpPermissions.Location = New System.Drawing.Point(6, 140)
        Me.nlpPermissions.Name = "nlpPermissions"
        Me.nlpPermissions.Size = New System.Drawing.Size(1012, 505)
        Me.nlpPermissions.TabIndex = 174
        '
        'NewLabel9
        '
        Me.NewLabel9.AutoSize = True
        Me.NewLabel9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel9.Location = New System.Drawing.Point(521, 33)
        Me.NewLabel9.Name = "NewLabel9"
        Me.NewLabel9.Size = New System.Drawing.Size(149, 18)
        Me.NewLabel9.TabIndex = 3
        Me.NewLabel9.Text = "for leave"
        '
        'NewLabel8
        '
        Me.NewLabel8.AutoSize = True
        Me.NewLabel8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel8.Location = New System.Drawing.Point(34, 33)
        Me.NewLabel8.Name = "NewLabel8"
        Me.NewLabel8.Size = New System.Drawing.Size(198, 18)
        Me.NewLabel8.TabIndex = 2
        Me.NewLabel8.Text = "Leave them unticked if staff pick dates"
        '
        'ngrAccrualPermissions
        '
        Me.ngrAccrualPermissions.BackColor = System.Drawing.Color.White
        Me.ngrAccrualPermissions.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.ngrAccrualPermissions.ColumnInfo = ""
        Me.ngrAccrualPermissions.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrAccrualPermissions.Location = New System.Drawing.Point(524, 54)
        Me.ngrAccrualPermissions.Name = "ngrAccrualPermissions"
        Me.ngrAccrualPermissions.Rows.DefaultSize = 22
        Me.ngrAccrualPermissions.Rows.MinSize = 35
        Me.ngrAccrualPermissions.Size = New System.Drawing.Size(450, 391)
        Me.ngrAccrualPermissions.StyleInfo = resources.GetString("ngrAccrualPermissions.StyleInfo")
        Me.ngrAccrualPermissions.TabIndex = 1
        Me.ngrAccrualPermissions.Tree.LineColor = System.Drawing.Color.Empty
        Me.ngrAccrualPermissions.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'ngrLeavePermissions
        '
        Me.ngrLeavePermissions.BackColor = System.Drawing.Color.White
        Me.ngrLeavePermissions.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.ngrLeavePermissions.ColumnInfo = ""
        Me.ngrLeavePermissions.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrLeavePermissions.Location = New System.Drawing.Point(37, 54)
        Me.ngrLeavePermissions.Name = "ngrLeavePermissions"
        Me.ngrLeavePermissions.Rows.DefaultSize = 22
        Me.ngrLeavePermissions.Rows.MinSize = 35
        Me.ngrLeavePermissions.Size = New System.Drawing.Size(450, 391)
        Me.ngrLeavePermissions.StyleInfo = resources.GetString("ngrLeavePermissions.StyleInfo")
        Me.ngrLeavePermissions.TabIndex = 0
        Me.ngrLeavePermissions.Tree.LineColor = System.Drawing.Color.Empty
        Me.ngrLeavePermissions.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'nlpRoster
        '
        Me.nlpRoster.Controls.Add(Me.nlbtnUpdateSportal)
        Me.nlpRoster.Controls.Add(Me.nlChkdoNotAllowRequestsIntoFinalisedRoster)
        Me.nlpRoster.Controls.Add(Me.nraCombineRoster)
        Me.nlpRoster.Controls.Add(Me.nraRemoveRoster)
        Me.nlpRoster.Controls.Add(Me.NewLabel10)
        Me.nlpRoster.Location = New System.Drawing.Point(6, 140)
        Me.nlpRoster.Name = "nlpRoster"
        Me.nlpRoster.Size = New System.Drawing.Size(1012, 505)
        Me.nlpRoster.TabIndex = 175
        '
        'nlbtnUpdateSportal
        '
        Me.nlbtnUpdateSportal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnUpdateSportal.FlatAppearance.BorderSize = 0
        Me.nlbtnUpdateSportal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnUpdateSportal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnUpdateSportal.Highlight = True
        Me.nlbtnUpdateSportal.InvertBorder = True
        Me.nlbtnUpdateSportal.Location = New System.Drawing.Point(37, 227)
        Me.nlbtnUpdateSportal.Name = "nlbtnUpdateSportal"
        Me.nlbtnUpdateSportal.OverrideButtonColours = False
        Me.nlbtnUpdateSportal.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnUpdateSportal.Size = New System.Drawing.Size(229, 33)
        Me.nlbtnUpdateSportal.Style = WelroDex.NewButton.NewButtonStyle.SAVE
        Me.nlbtnUpdateSportal.TabIndex = 178
        Me.nlbtnUpdateSportal.Text = "Update New Look Sportal Layout"
        Me.nlbtnUpdateSportal.UseVisualStyleBackColor = False
        Me.nlbtnUpdateSportal.VeryRound = False
        '
        'nlChkdoNotAllowRequestsIntoFinalisedRoster
        '
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.AutoSize = True
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.BackColor = System.Drawing.Color.Transparent
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.ForeColor = System.Drawing.Color.Transparent
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.Highlight = False
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.Location = New System.Drawing.Point(37, 156)
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.Name = "nlChkdoNotAllowRequestsIntoFinalisedRoster"
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.Size = New System.Drawing.Size(506, 33)
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.TabIndex = 113
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.Text = ""
        Me.nlChkdoNotAllowRequestsIntoFinalisedRoster.UseVisualStyleBackColor = False
        '
        'nraCombineRoster
        '
        Me.nraCombineRoster.AutoSize = True
        Me.nraCombineRoster.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraCombineRoster.Highlight = False
        Me.nraCombineRoster.Location = New System.Drawing.Point(55, 93)
        Me.nraCombineRoster.Name = "nraCombineRoster"
        Me.nraCombineRoster.Size = New System.Drawing.Size(326, 33)
        Me.nraCombineRoster.TabIndex = 112
        Me.nraCombineRoster.TabStop = True
        Me.nraCombineRoster.Text = "Select the leave request options:"
        Me.nraCombineRoster.UseVisualStyleBackColor = False
        '
        'nraRemoveRoster
        '
        Me.nraRemoveRoster.AutoSize = True
        Me.nraRemoveRoster.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraRemoveRoster.Highlight = False
        Me.nraRemoveRoster.Location = New System.Drawing.Point(55, 54)
        Me.nraRemoveRoster.Name = "nraRemoveRoster"
        Me.nraRemoveRoster.Size = New System.Drawing.Size(349, 33)
        Me.nraRemoveRoster.TabIndex = 111
        Me.nraRemoveRoster.TabStop = True
        Me.nraRemoveRoster.Text = "Staff can pick any date"
        Me.nraRemoveRoster.UseVisualStyleBackColor = False
        '
        'NewLabel10
        '
        Me.NewLabel10.AutoSize = True
        Me.NewLabel10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel10.Location = New System.Drawing.Point(34, 27)
        Me.NewLabel10.Name = "NewLabel10"
        Me.NewLabel10.Size = New System.Drawing.Size(157, 18)
        Me.NewLabel10.TabIndex = 110
        Me.NewLabel10.Text = "Restrict Leave Requests:"
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(903, 676)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 177
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(773, 676)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 176
        Me.nbtCancel.Text = ""
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nlpApprovalActions
        '
        Me.nlpApprovalActions.Controls.Add(Me.nckHideUnhideNtBookable)
        Me.nlpApprovalActions.Controls.Add(Me.NewLinkLabel2)
        Me.nlpApprovalActions.Controls.Add(Me.ncmbPayGroup)
        Me.nlpApprovalActions.Controls.Add(Me.nbtnSetPubHol)
        Me.nlpApprovalActions.Controls.Add(Me.nbtnSetWeekend)
        Me.nlpApprovalActions.Controls.Add(Me.NewLinkLabel1)
        Me.nlpApprovalActions.Controls.Add(Me.ncmbWeekendActions)
        Me.nlpApprovalActions.Controls.Add(Me.NewLabel11)
        Me.nlpApprovalActions.Controls.Add(Me.nlgrdApprovalActions)
        Me.nlpApprovalActions.Location = New System.Drawing.Point(6, 140)
        Me.nlpApprovalActions.Name = "nlpApprovalActions"
        Me.nlpApprovalActions.Size = New System.Drawing.Size(1012, 505)
        Me.nlpApprovalActions.TabIndex = 178
        '
        'nckHideUnhideNtBookable
        '
        Me.nckHideUnhideNtBookable.AutoSize = True
        Me.nckHideUnhideNtBookable.BackColor = System.Drawing.Color.Transparent
        Me.nckHideUnhideNtBookable.Checked = True
        Me.nckHideUnhideNtBookable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nckHideUnhideNtBookable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckHideUnhideNtBookable.ForeColor = System.Drawing.Color.Transparent
        Me.nckHideUnhideNtBookable.Highlight = False
        Me.nckHideUnhideNtBookable.Location = New System.Drawing.Point(20, 88)
        Me.nckHideUnhideNtBookable.Name = "nckHideUnhideNtBookable"
        Me.nckHideUnhideNtBookable.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckHideUnhideNtBookable.Size = New System.Drawing.Size(272, 33)
        Me.nckHideUnhideNtBookable.TabIndex = 192
        Me.nckHideUnhideNtBookable.Text = "See Leave Types that are not bookable into the current roster"
        Me.nckHideUnhideNtBookable.UseVisualStyleBackColor = False
        '
        'NewLinkLabel2
        '
        Me.NewLinkLabel2.AutoSize = True
        Me.NewLinkLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLinkLabel2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.NewLinkLabel2.LinkColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.NewLinkLabel2.Location = New System.Drawing.Point(26, 27)
        Me.NewLinkLabel2.Name = "NewLinkLabel2"
        Me.NewLinkLabel2.Size = New System.Drawing.Size(123, 18)
        Me.NewLinkLabel2.TabIndex = 14
        Me.NewLinkLabel2.TabStop = True
        Me.NewLinkLabel2.Text = "Edit Leave Authorisers"
        '
        'ncmbPayGroup
        '
        Me.ncmbPayGroup.CheckBoxes = False
        Me.ncmbPayGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncmbPayGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncmbPayGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncmbPayGroup.ForceAtLeastOneCheck = False
        Me.ncmbPayGroup.ForceRounded = False
        Me.ncmbPayGroup.FormattingEnabled = True
        Me.ncmbPayGroup.Highlight = False
        Me.ncmbPayGroup.InvertBorder = False
        Me.ncmbPayGroup.Items.AddRange(New Object() {"", ""})
        Me.ncmbPayGroup.Location = New System.Drawing.Point(29, 49)
        Me.ncmbPayGroup.Name = "ncmbPayGroup"
        Me.ncmbPayGroup.PopupThreshold = 0
        Me.ncmbPayGroup.Size = New System.Drawing.Size(134, 30)
        Me.ncmbPayGroup.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncmbPayGroup.TabIndex = 13
        Me.ncmbPayGroup.TextDisplayPrefix = ""
        '
        'nbtnSetPubHol
        '
        Me.nbtnSetPubHol.FlatAppearance.BorderSize = 0
        Me.nbtnSetPubHol.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnSetPubHol.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnSetPubHol.Highlight = False
        Me.nbtnSetPubHol.InvertBorder = False
        Me.nbtnSetPubHol.Location = New System.Drawing.Point(737, 46)
        Me.nbtnSetPubHol.Name = "nbtnSetPubHol"
        Me.nbtnSetPubHol.OverrideButtonColours = False
        Me.nbtnSetPubHol.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnSetPubHol.Size = New System.Drawing.Size(178, 33)
        Me.nbtnSetPubHol.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnSetPubHol.TabIndex = 12
        Me.nbtnSetPubHol.Text = ""
        Me.nbtnSetPubHol.UseVisualStyleBackColor = False
        Me.nbtnSetPubHol.VeryRound = False
        '
        'nbtnSetWeekend
        '
        Me.nbtnSetWeekend.FlatAppearance.BorderSize = 0
        Me.nbtnSetWeekend.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnSetWeekend.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnSetWeekend.Highlight = False
        Me.nbtnSetWeekend.InvertBorder = False
        Me.nbtnSetWeekend.Location = New System.Drawing.Point(523, 46)
        Me.nbtnSetWeekend.Name = "nbtnSetWeekend"
        Me.nbtnSetWeekend.OverrideButtonColours = False
        Me.nbtnSetWeekend.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnSetWeekend.Size = New System.Drawing.Size(178, 33)
        Me.nbtnSetWeekend.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnSetWeekend.TabIndex = 11
        Me.nbtnSetWeekend.Text = ""
        Me.nbtnSetWeekend.UseVisualStyleBackColor = False
        Me.nbtnSetWeekend.VeryRound = False
        '
        'NewLinkLabel1
        '
        Me.NewLinkLabel1.AutoSize = True
        Me.NewLinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLinkLabel1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.NewLinkLabel1.LinkColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.NewLinkLabel1.Location = New System.Drawing.Point(173, 27)
        Me.NewLinkLabel1.Name = "NewLinkLabel1"
        Me.NewLinkLabel1.Size = New System.Drawing.Size(100, 18)
        Me.NewLinkLabel1.TabIndex = 10
        Me.NewLinkLabel1.TabStop = True
        Me.NewLinkLabel1.Text = "Edit Emails"
        '
        'ncmbWeekendActions
        '
        Me.ncmbWeekendActions.CheckBoxes = False
        Me.ncmbWeekendActions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncmbWeekendActions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncmbWeekendActions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncmbWeekendActions.ForceAtLeastOneCheck = False
        Me.ncmbWeekendActions.ForceRounded = False
        Me.ncmbWeekendActions.FormattingEnabled = True
        Me.ncmbWeekendActions.Highlight = False
        Me.ncmbWeekendActions.InvertBorder = False
        Me.ncmbWeekendActions.Items.AddRange(New Object() {"", ""})
        Me.ncmbWeekendActions.Location = New System.Drawing.Point(176, 49)
        Me.ncmbWeekendActions.Name = "ncmbWeekendActions"
        Me.ncmbWeekendActions.PopupThreshold = 0
        Me.ncmbWeekendActions.Size = New System.Drawing.Size(291, 30)
        Me.ncmbWeekendActions.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncmbWeekendActions.TabIndex = 9
        Me.ncmbWeekendActions.TextDisplayPrefix = ""
        '
        'NewLabel11
        '
        Me.NewLabel11.AutoSize = True
        Me.NewLabel11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel11.Location = New System.Drawing.Point(24, 8)
        Me.NewLabel11.Name = "NewLabel11"
        Me.NewLabel11.Size = New System.Drawing.Size(128, 18)
        Me.NewLabel11.TabIndex = 5
        Me.NewLabel11.Text = "Show on Calendar:"
        '
        'nlgrdApprovalActions
        '
        Me.nlgrdApprovalActions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlgrdApprovalActions.BackColor = System.Drawing.Color.White
        Me.nlgrdApprovalActions.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.nlgrdApprovalActions.ColumnInfo = ""
        Me.nlgrdApprovalActions.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlgrdApprovalActions.Location = New System.Drawing.Point(27, 121)
        Me.nlgrdApprovalActions.Name = "nlgrdApprovalActions"
        Me.nlgrdApprovalActions.Rows.DefaultSize = 22
        Me.nlgrdApprovalActions.Rows.MinSize = 35
        Me.nlgrdApprovalActions.Size = New System.Drawing.Size(947, 376)
        Me.nlgrdApprovalActions.StyleInfo = resources.GetString("nlgrdApprovalActions.StyleInfo")
        Me.nlgrdApprovalActions.TabIndex = 4
        Me.nlgrdApprovalActions.Tree.LineColor = System.Drawing.Color.Empty
        Me.nlgrdApprovalActions.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'frmNewLookSettingsLeave
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1036, 728)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nssMain)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nlpDateRestrict)
        Me.Controls.Add(Me.nlpApprovalActions)
        Me.Controls.Add(Me.nlpRoster)
        Me.Controls.Add(Me.nlpPermissions)
        Me.Controls.Add(Me.nlpStaffRestrict)
        Me.Controls.Add(Me.nlpEmails)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1366, 728)
        Me.MinimumSize = New System.Drawing.Size(1024, 726)
        Me.Name = "frmNewLookSettingsLeave"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookSettingsLeave"
        Me.Controls.SetChildIndex(Me.nlpEmails, 0)
        Me.Controls.SetChildIndex(Me.nlpStaffRestrict, 0)
        Me.Controls.SetChildIndex(Me.nlpPermissions, 0)
        Me.Controls.SetChildIndex(Me.nlpRoster, 0)
        Me.Controls.SetChildIndex(Me.nlpApprovalActions, 0)
        Me.Controls.SetChildIndex(Me.nlpDateRestrict, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nssMain, 0)
        Me.Controls.SetChildIndex(Me.pnlButton, 0)
        Me.Controls.SetChildIndex(Me.tcRestrict, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.pnlButton.ResumeLayout(False)
        CType(Me.grdExclusions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDateRestrictions.ResumeLayout(False)
        Me.pnlDateRestrictions.PerformLayout()
        Me.tcRestrict.ResumeLayout(False)
        Me.tpMaxStaff.ResumeLayout(False)
        CType(Me.updMaxPerDay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdDeptLimits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDateRestrict.ResumeLayout(False)
        Me.tpEmailNotifications.ResumeLayout(False)
        CType(Me.grdEmailNotifications, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpvisibility.ResumeLayout(False)
        CType(Me.grdAccrualCodes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdLeaveCodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDeptLimits.ResumeLayout(False)
        Me.pnlDeptLimits.PerformLayout()
        Me.pnlDeptLeaveEmails.ResumeLayout(False)
        Me.pnlDeptLeaveEmails.PerformLayout()
        Me.scVisibility.Panel1.ResumeLayout(False)
        Me.scVisibility.Panel1.PerformLayout()
        Me.scVisibility.Panel2.ResumeLayout(False)
        Me.scVisibility.Panel2.PerformLayout()
        CType(Me.scVisibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scVisibility.ResumeLayout(False)
        Me.pnlExcludeFromCap.ResumeLayout(False)
        Me.pnlExcludeFromCap.PerformLayout()
        CType(Me.grdCapExclusions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scRestrictCountPanels.Panel1.ResumeLayout(False)
        Me.scRestrictCountPanels.Panel2.ResumeLayout(False)
        CType(Me.scRestrictCountPanels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scRestrictCountPanels.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.pnlDeptLimitsWrapper.ResumeLayout(False)
        Me.pnlDeptLimitsControlPanel.ResumeLayout(False)
        Me.pnlDeptLimitsTop.ResumeLayout(False)
        Me.pnlDeptEmailsWrapper.ResumeLayout(False)
        Me.pnlDeptEmailControls.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.chkLimitPerDay.ResumeLayout(False)
        Me.chkLimitPerDay.PerformLayout()
        Me.chkShowOnCal.ResumeLayout(False)
        Me.chkShowOnCal.PerformLayout()
        Me.tpLeaveApprovalActions.ResumeLayout(False)
        Me.tpLeaveApprovalActions.PerformLayout()
        CType(Me.grdApprovalActions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uchkSendAdminEmails.ResumeLayout(False)
        Me.uchkSendAdminEmails.PerformLayout()
        Me.nlpDateRestrict.ResumeLayout(False)
        Me.nlpDateRestrict.PerformLayout()
        CType(Me.ngrExclusions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlpStaffRestrict.ResumeLayout(False)
        Me.nlpStaffRestrict.PerformLayout()
        Me.nckShowOnCal.ResumeLayout(False)
        Me.nckShowOnCal.PerformLayout()
        CType(Me.ngrNoLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nckMaxOnLeave.ResumeLayout(False)
        Me.nckMaxOnLeave.PerformLayout()
        CType(Me.nudMaxOnLeave, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nckLimitPerDept.ResumeLayout(False)
        Me.nckLimitPerDept.PerformLayout()
        CType(Me.ngrLimitPerDept, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlpEmails.ResumeLayout(False)
        Me.nluchkSendAdminEmails.ResumeLayout(False)
        Me.nluchkSendAdminEmails.PerformLayout()
        Me.nckEmailPerDept.ResumeLayout(False)
        Me.nckEmailPerDept.PerformLayout()
        CType(Me.ngrEmailPerDept, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlpPermissions.ResumeLayout(False)
        Me.nlpPermissions.PerformLayout()
        CType(Me.ngrAccrualPermissions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ngrLeavePermissions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlpRoster.ResumeLayout(False)
        Me.nlpRoster.PerformLayout()
        Me.nlpApprovalActions.ResumeLayout(False)
        Me.nlpApprovalActions.PerformLayout()
        CType(Me.nlgrdApprovalActions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
