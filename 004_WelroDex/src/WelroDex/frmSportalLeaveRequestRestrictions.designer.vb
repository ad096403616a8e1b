Namespace WelroDex
Partial Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSportalLeaveRequestRestrictions))
        Me.pnlButton = New System.Windows.Forms.Panel()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grdExclusions = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dtTo = New System.Windows.Forms.DateTimePicker()
        Me.dtFrom = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.chkLeaveRoles = New System.Windows.Forms.CheckedListBox()
        Me.btnAddDays = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.lbldeleted = New System.Windows.Forms.Label()
        Me.lblclash = New System.Windows.Forms.Label()
        Me.NewLabel = New System.Windows.Forms.Label()
        Me.btnReloadDates = New System.Windows.Forms.Button()
        Me.pnlDateRestrictions = New System.Windows.Forms.Panel()
        Me.ChkdoNotAllowRequestsIntoFinalisedRoster = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tcRestrict = New System.Windows.Forms.TabControl()
        Me.tpDateRestrict = New System.Windows.Forms.TabPage()
        Me.tpMaxStaff = New System.Windows.Forms.TabPage()
        Me.scRestrictCountPanels = New System.Windows.Forms.SplitContainer()
        Me.pnlDeptLimitsWrapper = New System.Windows.Forms.Panel()
        Me.pnlDeptLimitsControlPanel = New System.Windows.Forms.Panel()
        Me.pnlDeptLimits = New System.Windows.Forms.Panel()
        Me.grdDeptLimits = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.pnlDeptLimitsTop = New System.Windows.Forms.Panel()
        Me.pnlExcludeFromCap = New System.Windows.Forms.Panel()
        Me.grdCapExclusions = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnRefreshLimits = New System.Windows.Forms.Button()
        Me.tpvisibility = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.scVisibility = New System.Windows.Forms.SplitContainer()
        Me.grdLeaveCodes = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.grdAccrualCodes = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnLoadVisibility = New System.Windows.Forms.Button()
        Me.tpLeaveApprovalActions = New System.Windows.Forms.TabPage()
        Me.grdApprovalActions = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ckHideUnhideNtBookable = New System.Windows.Forms.CheckBox()
        Me.cmbPayGroup = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnSetPubHol = New System.Windows.Forms.Button()
        Me.btnSetWeekend = New System.Windows.Forms.Button()
        Me.cmbWeekendActions = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tpEmailNotifications = New System.Windows.Forms.TabPage()
        Me.chkHideLeaveReqIfbooked = New System.Windows.Forms.CheckBox()
        Me.chkUseDeptLimits = New WelroDex.uctGroupCheck()
        Me.chkShowOnCal = New WelroDex.uctGroupCheck()
        Me.cboShowOnCal = New System.Windows.Forms.ComboBox()
        Me.chkLimitPerDay = New WelroDex.uctGroupCheck()
        Me.updMaxPerDay = New System.Windows.Forms.NumericUpDown()
        Me.uchkSendAdminEmails = New WelroDex.uctGroupCheck()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtLeaveEmail = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnRefreshDeptEmails = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.pnlDeptEmailsWrapper = New System.Windows.Forms.Panel()
        Me.pnlDeptEmailControls = New System.Windows.Forms.Panel()
        Me.pnlDeptLeaveEmails = New System.Windows.Forms.Panel()
        Me.grdEmailNotifications = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.chkUseDeptEmails = New WelroDex.uctGroupCheck()
        Me.pnlButton.SuspendLayout()
        CType(Me.grdExclusions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDateRestrictions.SuspendLayout()
        Me.tcRestrict.SuspendLayout()
        Me.tpDateRestrict.SuspendLayout()
        Me.tpMaxStaff.SuspendLayout()
        CType(Me.scRestrictCountPanels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scRestrictCountPanels.Panel1.SuspendLayout()
        Me.scRestrictCountPanels.Panel2.SuspendLayout()
        Me.scRestrictCountPanels.SuspendLayout()
        Me.pnlDeptLimitsWrapper.SuspendLayout()
        Me.pnlDeptLimitsControlPanel.SuspendLayout()
        Me.pnlDeptLimits.SuspendLayout()
        CType(Me.grdDeptLimits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDeptLimitsTop.SuspendLayout()
        Me.pnlExcludeFromCap.SuspendLayout()
        CType(Me.grdCapExclusions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.tpvisibility.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.scVisibility, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scVisibility.Panel1.SuspendLayout()
        Me.scVisibility.Panel2.SuspendLayout()
        Me.scVisibility.SuspendLayout()
        CType(Me.grdLeaveCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdAccrualCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpLeaveApprovalActions.SuspendLayout()
        CType(Me.grdApprovalActions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.tpEmailNotifications.SuspendLayout()
        Me.chkShowOnCal.SuspendLayout()
        Me.chkLimitPerDay.SuspendLayout()
        CType(Me.updMaxPerDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uchkSendAdminEmails.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlDeptEmailsWrapper.SuspendLayout()
        Me.pnlDeptEmailControls.SuspendLayout()
        Me.pnlDeptLeaveEmails.SuspendLayout()
        CType(Me.grdEmailNotifications, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlButton
        '
        Me.pnlButton.Controls.Add(Me.btnOk)
        Me.pnlButton.Controls.Add(Me.btnClose)
        Me.pnlButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButton.Location = New System.Drawing.Point(0, 456)
        Me.pnlButton.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlButton.Name = "pnlButton"
        Me.pnlButton.Size = New System.Drawing.Size(687, 49)
        Me.pnlButton.TabIndex = 2
        '
        'btnOk
        '
        Me.btnOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnOk.Location = New System.Drawing.Point(520, 10)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(89, 30)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Make Default"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnClose.Location = New System.Drawing.Point(623, 9)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(56, 30)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(339, 13)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "requests into"
        '
        'grdExclusions
        '
        Me.grdExclusions.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.grdExclusions.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.grdExclusions.Location = New System.Drawing.Point(342, 97)
        Me.grdExclusions.Margin = New System.Windows.Forms.Padding(2)
        Me.grdExclusions.Name = "grdExclusions"
        Me.grdExclusions.Rows.DefaultSize = 21
        Me.grdExclusions.Size = New System.Drawing.Size(325, 236)
        Me.grdExclusions.TabIndex = 14
        Me.grdExclusions.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'dtTo
        '
        Me.dtTo.Location = New System.Drawing.Point(19, 240)
        Me.dtTo.Margin = New System.Windows.Forms.Padding(2)
        Me.dtTo.Name = "dtTo"
        Me.dtTo.Size = New System.Drawing.Size(187, 20)
        Me.dtTo.TabIndex = 13
        '
        'dtFrom
        '
        Me.dtFrom.Location = New System.Drawing.Point(19, 199)
        Me.dtFrom.Margin = New System.Windows.Forms.Padding(2)
        Me.dtFrom.Name = "dtFrom"
        Me.dtFrom.Size = New System.Drawing.Size(187, 20)
        Me.dtFrom.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 224)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 182)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Request is made"
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(10, 13)
        Me.lblSelect.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(187, 13)
        Me.lblSelect.TabIndex = 9
        Me.lblSelect.Text = StringResources2.StringTable.GetMessageText(786600)
        '
        'chkLeaveRoles
        '
        Me.chkLeaveRoles.FormattingEnabled = True
        Me.chkLeaveRoles.Location = New System.Drawing.Point(12, 37)
        Me.chkLeaveRoles.Margin = New System.Windows.Forms.Padding(2)
        Me.chkLeaveRoles.Name = "chkLeaveRoles"
        Me.chkLeaveRoles.Size = New System.Drawing.Size(293, 109)
        Me.chkLeaveRoles.TabIndex = 8
        '
        'btnAddDays
        '
        Me.btnAddDays.Location = New System.Drawing.Point(19, 280)
        Me.btnAddDays.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddDays.Name = "btnAddDays"
        Me.btnAddDays.Size = New System.Drawing.Size(103, 32)
        Me.btnAddDays.TabIndex = 16
        Me.btnAddDays.Text = "Add Days"
        Me.btnAddDays.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnRemove.Location = New System.Drawing.Point(342, 340)
        Me.btnRemove.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(136, 26)
        Me.btnRemove.TabIndex = 17
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'lbldeleted
        '
        Me.lbldeleted.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.lbldeleted.ForeColor = System.Drawing.Color.Black
        Me.lbldeleted.Location = New System.Drawing.Point(543, 383)
        Me.lbldeleted.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbldeleted.Name = CStr(ResolveIndexedObject(786810))
        Me.lbldeleted.Padding = New System.Windows.Forms.Padding(3)
        Me.lbldeleted.Size = New System.Drawing.Size(59, 28)
        Me.lbldeleted.TabIndex = 18
        Me.lbldeleted.Text = CStr(ResolveIndexedObject(786836))
        Me.lbldeleted.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblclash
        '
        Me.lblclash.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.lblclash.ForeColor = System.Drawing.Color.Black
        Me.lblclash.Location = New System.Drawing.Point(480, 383)
        Me.lblclash.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblclash.Name = "lblclash"
        Me.lblclash.Padding = New System.Windows.Forms.Padding(3)
        Me.lblclash.Size = New System.Drawing.Size(59, 28)
        Me.lblclash.TabIndex = 19
        Me.lblclash.Text = CStr(ResolveIndexedObject(786876))
        Me.lblclash.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NewLabel
        '
        Me.NewLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.NewLabel.ForeColor = System.Drawing.Color.Black
        Me.NewLabel.Location = New System.Drawing.Point(607, 383)
        Me.NewLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.NewLabel.Name = StringResources2.StringTable.GetMessageText(786890)
        Me.NewLabel.Padding = New System.Windows.Forms.Padding(3)
        Me.NewLabel.Size = New System.Drawing.Size(59, 28)
        Me.NewLabel.TabIndex = 20
        Me.NewLabel.Text = CStr(ResolveIndexedObject(344962))
        Me.NewLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnReloadDates
        '
        Me.btnReloadDates.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnReloadDates.Location = New System.Drawing.Point(567, 340)
        Me.btnReloadDates.Margin = New System.Windows.Forms.Padding(2)
        Me.btnReloadDates.Name = CStr(ResolveIndexedObject(786908))
        Me.btnReloadDates.Size = New System.Drawing.Size(100, 26)
        Me.btnReloadDates.TabIndex = 21
        Me.btnReloadDates.Text = StringResources2.StringTable.GetMessageText(786940)
        Me.btnReloadDates.UseVisualStyleBackColor = True
        '
        'pnlDateRestrictions
        '
        Me.pnlDateRestrictions.Controls.Add(Me.chkHideLeaveReqIfbooked)
        Me.pnlDateRestrictions.Controls.Add(Me.ChkdoNotAllowRequestsIntoFinalisedRoster)
        Me.pnlDateRestrictions.Controls.Add(Me.Label4)
        Me.pnlDateRestrictions.Controls.Add(Me.lblSelect)
        Me.pnlDateRestrictions.Controls.Add(Me.btnReloadDates)
        Me.pnlDateRestrictions.Controls.Add(Me.chkLeaveRoles)
        Me.pnlDateRestrictions.Controls.Add(Me.NewLabel)
        Me.pnlDateRestrictions.Controls.Add(Me.Label1)
        Me.pnlDateRestrictions.Controls.Add(Me.lblclash)
        Me.pnlDateRestrictions.Controls.Add(Me.Label2)
        Me.pnlDateRestrictions.Controls.Add(Me.lbldeleted)
        Me.pnlDateRestrictions.Controls.Add(Me.dtFrom)
        Me.pnlDateRestrictions.Controls.Add(Me.btnRemove)
        Me.pnlDateRestrictions.Controls.Add(Me.dtTo)
        Me.pnlDateRestrictions.Controls.Add(Me.btnAddDays)
        Me.pnlDateRestrictions.Controls.Add(Me.grdExclusions)
        Me.pnlDateRestrictions.Controls.Add(Me.Label3)
        Me.pnlDateRestrictions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDateRestrictions.Location = New System.Drawing.Point(2, 2)
        Me.pnlDateRestrictions.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlDateRestrictions.Name = "pnlDateRestrictions"
        Me.pnlDateRestrictions.Size = New System.Drawing.Size(675, 426)
        Me.pnlDateRestrictions.TabIndex = 22
        '
        'ChkdoNotAllowRequestsIntoFinalisedRoster
        '
        Me.ChkdoNotAllowRequestsIntoFinalisedRoster.AutoSize = True
        Me.ChkdoNotAllowRequestsIntoFinalisedRoster.Location = New System.Drawing.Point(22, 339)
        Me.ChkdoNotAllowRequestsIntoFinalisedRoster.Name = "ChkdoNotAllowRequestsIntoFinalisedRoster"
        Me.ChkdoNotAllowRequestsIntoFinalisedRoster.Size = New System.Drawing.Size(338, 17)
        Me.ChkdoNotAllowRequestsIntoFinalisedRoster.TabIndex = 23
        Me.ChkdoNotAllowRequestsIntoFinalisedRoster.Text = "do not allow"
        Me.ChkdoNotAllowRequestsIntoFinalisedRoster.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Label4.Location = New System.Drawing.Point(339, 37)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(325, 58)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = resources.GetString(CStr(ResolveIndexedObject(787230)))
        '
        'tcRestrict
        '
        Me.tcRestrict.Controls.Add(Me.tpDateRestrict)
        Me.tcRestrict.Controls.Add(Me.tpMaxStaff)
        Me.tcRestrict.Controls.Add(Me.tpvisibility)
        Me.tcRestrict.Controls.Add(Me.tpLeaveApprovalActions)
        Me.tcRestrict.Controls.Add(Me.tpEmailNotifications)
        Me.tcRestrict.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcRestrict.Location = New System.Drawing.Point(0, 0)
        Me.tcRestrict.Margin = New System.Windows.Forms.Padding(2)
        Me.tcRestrict.Name = "tcRestrict"
        Me.tcRestrict.SelectedIndex = 0
        Me.tcRestrict.Size = New System.Drawing.Size(687, 456)
        Me.tcRestrict.TabIndex = 23
        '
        'tpDateRestrict
        '
        Me.tpDateRestrict.Controls.Add(Me.pnlDateRestrictions)
        Me.tpDateRestrict.Location = New System.Drawing.Point(4, 22)
        Me.tpDateRestrict.Margin = New System.Windows.Forms.Padding(2)
        Me.tpDateRestrict.Name = "tpDateRestrict"
        Me.tpDateRestrict.Padding = New System.Windows.Forms.Padding(2)
        Me.tpDateRestrict.Size = New System.Drawing.Size(679, 430)
        Me.tpDateRestrict.TabIndex = 1
        Me.tpDateRestrict.Text = "Leave Restrictions"
        Me.tpDateRestrict.UseVisualStyleBackColor = True
        '
        'tpMaxStaff
        '
        Me.tpMaxStaff.Controls.Add(Me.scRestrictCountPanels)
        Me.tpMaxStaff.Controls.Add(Me.Panel1)
        Me.tpMaxStaff.Location = New System.Drawing.Point(4, 22)
        Me.tpMaxStaff.Margin = New System.Windows.Forms.Padding(2)
        Me.tpMaxStaff.Name = CStr(ResolveIndexedObject(787362))
        Me.tpMaxStaff.Padding = New System.Windows.Forms.Padding(2)
        Me.tpMaxStaff.Size = New System.Drawing.Size(679, 430)
        Me.tpMaxStaff.TabIndex = 0
        Me.tpMaxStaff.Text = CStr(ResolveIndexedObject(787386))
        Me.tpMaxStaff.UseVisualStyleBackColor = True
        '
        'scRestrictCountPanels
        '
        Me.scRestrictCountPanels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scRestrictCountPanels.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scRestrictCountPanels.Location = New System.Drawing.Point(2, 98)
        Me.scRestrictCountPanels.Margin = New System.Windows.Forms.Padding(2)
        Me.scRestrictCountPanels.Name = StringResources2.StringTable.GetMessageText(787432)
        '
        'scRestrictCountPanels.Panel1
        '
        Me.scRestrictCountPanels.Panel1.Controls.Add(Me.pnlDeptLimitsWrapper)
        Me.scRestrictCountPanels.Panel1.Padding = New System.Windows.Forms.Padding(8)
        '
        'scRestrictCountPanels.Panel2
        '
        Me.scRestrictCountPanels.Panel2.Controls.Add(Me.pnlExcludeFromCap)
        Me.scRestrictCountPanels.Panel2.Padding = New System.Windows.Forms.Padding(8)
        Me.scRestrictCountPanels.Size = New System.Drawing.Size(675, 330)
        Me.scRestrictCountPanels.SplitterDistance = 413
        Me.scRestrictCountPanels.SplitterWidth = 3
        Me.scRestrictCountPanels.TabIndex = 27
        '
        'pnlDeptLimitsWrapper
        '
        Me.pnlDeptLimitsWrapper.Controls.Add(Me.pnlDeptLimitsControlPanel)
        Me.pnlDeptLimitsWrapper.Controls.Add(Me.pnlDeptLimitsTop)
        Me.pnlDeptLimitsWrapper.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDeptLimitsWrapper.Location = New System.Drawing.Point(8, 8)
        Me.pnlDeptLimitsWrapper.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlDeptLimitsWrapper.Name = "pnlDeptLimitsWrapper"
        Me.pnlDeptLimitsWrapper.Size = New System.Drawing.Size(397, 314)
        Me.pnlDeptLimitsWrapper.TabIndex = 24
        '
        'pnlDeptLimitsControlPanel
        '
        Me.pnlDeptLimitsControlPanel.Controls.Add(Me.pnlDeptLimits)
        Me.pnlDeptLimitsControlPanel.Controls.Add(Me.Label13)
        Me.pnlDeptLimitsControlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDeptLimitsControlPanel.Location = New System.Drawing.Point(0, 22)
        Me.pnlDeptLimitsControlPanel.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlDeptLimitsControlPanel.Name = "pnlDeptLimitsControlPanel"
        Me.pnlDeptLimitsControlPanel.Size = New System.Drawing.Size(397, 292)
        Me.pnlDeptLimitsControlPanel.TabIndex = 1
        '
        'pnlDeptLimits
        '
        Me.pnlDeptLimits.Controls.Add(Me.grdDeptLimits)
        Me.pnlDeptLimits.Controls.Add(Me.Label9)
        Me.pnlDeptLimits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDeptLimits.Location = New System.Drawing.Point(0, 49)
        Me.pnlDeptLimits.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlDeptLimits.Name = "pnlDeptLimits"
        Me.pnlDeptLimits.Size = New System.Drawing.Size(397, 243)
        Me.pnlDeptLimits.TabIndex = 21
        '
        'grdDeptLimits
        '
        Me.grdDeptLimits.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.grdDeptLimits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdDeptLimits.Location = New System.Drawing.Point(0, 13)
        Me.grdDeptLimits.Margin = New System.Windows.Forms.Padding(2)
        Me.grdDeptLimits.Name = "grdDeptLimits"
        Me.grdDeptLimits.Rows.DefaultSize = 21
        Me.grdDeptLimits.Size = New System.Drawing.Size(397, 230)
        Me.grdDeptLimits.TabIndex = 15
        Me.grdDeptLimits.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(255, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Restict actions on minum staff and staff per day"
        '
        'Label13
        '
        Me.Label13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(0, 0)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(397, 49)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "Maximum rostered staff on a day"
        '
        'pnlDeptLimitsTop
        '
        Me.pnlDeptLimitsTop.Controls.Add(Me.chkUseDeptLimits)
        Me.pnlDeptLimitsTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDeptLimitsTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlDeptLimitsTop.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlDeptLimitsTop.Name = "pnlDeptLimitsTop"
        Me.pnlDeptLimitsTop.Size = New System.Drawing.Size(397, 22)
        Me.pnlDeptLimitsTop.TabIndex = 0
        '
        'pnlExcludeFromCap
        '
        Me.pnlExcludeFromCap.Controls.Add(Me.grdCapExclusions)
        Me.pnlExcludeFromCap.Controls.Add(Me.Label16)
        Me.pnlExcludeFromCap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExcludeFromCap.Location = New System.Drawing.Point(8, 8)
        Me.pnlExcludeFromCap.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlExcludeFromCap.Name = StringResources2.StringTable.GetMessageText(787986)
        Me.pnlExcludeFromCap.Size = New System.Drawing.Size(243, 314)
        Me.pnlExcludeFromCap.TabIndex = 26
        '
        'grdCapExclusions
        '
        Me.grdCapExclusions.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.grdCapExclusions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCapExclusions.Location = New System.Drawing.Point(0, 13)
        Me.grdCapExclusions.Margin = New System.Windows.Forms.Padding(2)
        Me.grdCapExclusions.Name = "grdCapExclusions"
        Me.grdCapExclusions.Rows.DefaultSize = 21
        Me.grdCapExclusions.Size = New System.Drawing.Size(243, 301)
        Me.grdCapExclusions.TabIndex = 23
        Me.grdCapExclusions.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label16.Location = New System.Drawing.Point(0, 0)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(268, 13)
        Me.Label16.TabIndex = 24
        Me.Label16.Text = "Warn if current limit is 75% of restriction"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkShowOnCal)
        Me.Panel1.Controls.Add(Me.chkLimitPerDay)
        Me.Panel1.Controls.Add(Me.btnRefreshLimits)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(2, 2)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(675, 96)
        Me.Panel1.TabIndex = 28
        '
        'btnRefreshLimits
        '
        Me.btnRefreshLimits.Location = New System.Drawing.Point(573, 25)
        Me.btnRefreshLimits.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRefreshLimits.Name = "btnRefreshLimits"
        Me.btnRefreshLimits.Size = New System.Drawing.Size(56, 27)
        Me.btnRefreshLimits.TabIndex = 22
        Me.btnRefreshLimits.Text = "Refresh"
        Me.btnRefreshLimits.UseVisualStyleBackColor = True
        '
        'tpvisibility
        '
        Me.tpvisibility.Controls.Add(Me.Panel3)
        Me.tpvisibility.Controls.Add(Me.btnLoadVisibility)
        Me.tpvisibility.Location = New System.Drawing.Point(4, 22)
        Me.tpvisibility.Margin = New System.Windows.Forms.Padding(2)
        Me.tpvisibility.Name = "tpvisibility"
        Me.tpvisibility.Size = New System.Drawing.Size(679, 430)
        Me.tpvisibility.TabIndex = 3
        Me.tpvisibility.Text = "Visibility"
        Me.tpvisibility.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.scVisibility)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(679, 430)
        Me.Panel3.TabIndex = 27
        '
        'scVisibility
        '
        Me.scVisibility.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scVisibility.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scVisibility.Location = New System.Drawing.Point(0, 0)
        Me.scVisibility.Margin = New System.Windows.Forms.Padding(2)
        Me.scVisibility.Name = "scVisibility"
        '
        'scVisibility.Panel1
        '
        Me.scVisibility.Panel1.Controls.Add(Me.grdLeaveCodes)
        Me.scVisibility.Panel1.Controls.Add(Me.Label11)
        Me.scVisibility.Panel1.Padding = New System.Windows.Forms.Padding(8)
        '
        'scVisibility.Panel2
        '
        Me.scVisibility.Panel2.Controls.Add(Me.grdAccrualCodes)
        Me.scVisibility.Panel2.Controls.Add(Me.Label12)
        Me.scVisibility.Panel2.Padding = New System.Windows.Forms.Padding(8)
        Me.scVisibility.Size = New System.Drawing.Size(679, 430)
        Me.scVisibility.SplitterDistance = 542
        Me.scVisibility.SplitterWidth = 3
        Me.scVisibility.TabIndex = 23
        '
        'grdLeaveCodes
        '
        Me.grdLeaveCodes.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.grdLeaveCodes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdLeaveCodes.Location = New System.Drawing.Point(8, 21)
        Me.grdLeaveCodes.Margin = New System.Windows.Forms.Padding(2)
        Me.grdLeaveCodes.Name = "grdLeaveCodes"
        Me.grdLeaveCodes.Rows.DefaultSize = 21
        Me.grdLeaveCodes.Size = New System.Drawing.Size(526, 401)
        Me.grdLeaveCodes.TabIndex = 21
        Me.grdLeaveCodes.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label11.Location = New System.Drawing.Point(8, 8)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(138, 13)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Staff Rostered for accruals"
        '
        'grdAccrualCodes
        '
        Me.grdAccrualCodes.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.grdAccrualCodes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdAccrualCodes.Location = New System.Drawing.Point(8, 21)
        Me.grdAccrualCodes.Margin = New System.Windows.Forms.Padding(2)
        Me.grdAccrualCodes.Name = "grdAccrualCodes"
        Me.grdAccrualCodes.Rows.DefaultSize = 21
        Me.grdAccrualCodes.Size = New System.Drawing.Size(118, 401)
        Me.grdAccrualCodes.TabIndex = 22
        Me.grdAccrualCodes.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label12.Location = New System.Drawing.Point(8, 8)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(157, 13)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "The next rules can be applied to"
        '
        'btnLoadVisibility
        '
        Me.btnLoadVisibility.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnLoadVisibility.Location = New System.Drawing.Point(19, 339)
        Me.btnLoadVisibility.Margin = New System.Windows.Forms.Padding(2)
        Me.btnLoadVisibility.Name = "btnLoadVisibility"
        Me.btnLoadVisibility.Size = New System.Drawing.Size(56, 27)
        Me.btnLoadVisibility.TabIndex = 26
        Me.btnLoadVisibility.Text = "Refresh"
        Me.btnLoadVisibility.UseVisualStyleBackColor = True
        '
        'tpLeaveApprovalActions
        '
        Me.tpLeaveApprovalActions.Controls.Add(Me.grdApprovalActions)
        Me.tpLeaveApprovalActions.Controls.Add(Me.Panel5)
        Me.tpLeaveApprovalActions.Controls.Add(Me.Label5)
        Me.tpLeaveApprovalActions.Location = New System.Drawing.Point(4, 22)
        Me.tpLeaveApprovalActions.Name = "tpLeaveApprovalActions"
        Me.tpLeaveApprovalActions.Padding = New System.Windows.Forms.Padding(5)
        Me.tpLeaveApprovalActions.Size = New System.Drawing.Size(679, 430)
        Me.tpLeaveApprovalActions.TabIndex = 4
        Me.tpLeaveApprovalActions.Text = "Approval Actions"
        Me.tpLeaveApprovalActions.UseVisualStyleBackColor = True
        '
        'grdApprovalActions
        '
        Me.grdApprovalActions.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.grdApprovalActions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdApprovalActions.Location = New System.Drawing.Point(5, 95)
        Me.grdApprovalActions.Margin = New System.Windows.Forms.Padding(2)
        Me.grdApprovalActions.Name = "grdApprovalActions"
        Me.grdApprovalActions.Rows.DefaultSize = 21
        Me.grdApprovalActions.Size = New System.Drawing.Size(669, 330)
        Me.grdApprovalActions.TabIndex = 23
        Me.grdApprovalActions.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ckHideUnhideNtBookable)
        Me.Panel5.Controls.Add(Me.cmbPayGroup)
        Me.Panel5.Controls.Add(Me.Label15)
        Me.Panel5.Controls.Add(Me.btnSetPubHol)
        Me.Panel5.Controls.Add(Me.btnSetWeekend)
        Me.Panel5.Controls.Add(Me.cmbWeekendActions)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(5, 18)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(669, 77)
        Me.Panel5.TabIndex = 25
        '
        'ckHideUnhideNtBookable
        '
        Me.ckHideUnhideNtBookable.AutoSize = True
        Me.ckHideUnhideNtBookable.Location = New System.Drawing.Point(3, 54)
        Me.ckHideUnhideNtBookable.Name = "ckHideUnhideNtBookable"
        Me.ckHideUnhideNtBookable.Size = New System.Drawing.Size(184, 17)
        Me.ckHideUnhideNtBookable.TabIndex = 24
        Me.ckHideUnhideNtBookable.Text = "Hide unhide non bookable request"
        Me.ckHideUnhideNtBookable.UseVisualStyleBackColor = True
        '
        'cmbPayGroup
        '
        Me.cmbPayGroup.FormattingEnabled = True
        Me.cmbPayGroup.Location = New System.Drawing.Point(3, 27)
        Me.cmbPayGroup.Name = "cmbPayGroup"
        Me.cmbPayGroup.Size = New System.Drawing.Size(101, 21)
        Me.cmbPayGroup.TabIndex = 7
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(0, 13)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(85, 13)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Use minimum of:"
        '
        'btnSetPubHol
        '
        Me.btnSetPubHol.Location = New System.Drawing.Point(529, 25)
        Me.btnSetPubHol.Name = StringResources2.StringTable.GetMessageText(788812)
        Me.btnSetPubHol.Size = New System.Drawing.Size(122, 23)
        Me.btnSetPubHol.TabIndex = 5
        Me.btnSetPubHol.Text = CStr(ResolveIndexedObject(788840))
        Me.btnSetPubHol.UseVisualStyleBackColor = True
        '
        'btnSetWeekend
        '
        Me.btnSetWeekend.Location = New System.Drawing.Point(379, 25)
        Me.btnSetWeekend.Name = "btnSetWeekend"
        Me.btnSetWeekend.Size = New System.Drawing.Size(144, 23)
        Me.btnSetWeekend.TabIndex = 2
        Me.btnSetWeekend.Text = "Set"
        Me.btnSetWeekend.UseVisualStyleBackColor = True
        '
        'cmbWeekendActions
        '
        Me.cmbWeekendActions.FormattingEnabled = True
        Me.cmbWeekendActions.Location = New System.Drawing.Point(110, 27)
        Me.cmbWeekendActions.Name = "cmbWeekendActions"
        Me.cmbWeekendActions.Size = New System.Drawing.Size(176, 21)
        Me.cmbWeekendActions.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(107, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = StringResources2.StringTable.GetMessageText(789000)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Location = New System.Drawing.Point(5, 5)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(177, 13)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Restict leave making on minum staff and staff rostered days"
        '
        'tpEmailNotifications
        '
        Me.tpEmailNotifications.Controls.Add(Me.uchkSendAdminEmails)
        Me.tpEmailNotifications.Location = New System.Drawing.Point(4, 22)
        Me.tpEmailNotifications.Margin = New System.Windows.Forms.Padding(2)
        Me.tpEmailNotifications.Name = "tpEmailNotifications"
        Me.tpEmailNotifications.Size = New System.Drawing.Size(679, 430)
        Me.tpEmailNotifications.TabIndex = 2
        Me.tpEmailNotifications.Text = "Email Notifications"
        Me.tpEmailNotifications.UseVisualStyleBackColor = True
        '
        'chkHideLeaveReqIfbooked
        '
        Me.chkHideLeaveReqIfbooked.AutoSize = True
        Me.chkHideLeaveReqIfbooked.Location = New System.Drawing.Point(22, 369)
        Me.chkHideLeaveReqIfbooked.Name = "chkHideLeaveReqIfbooked"
        Me.chkHideLeaveReqIfbooked.Size = New System.Drawing.Size(322, 17)
        Me.chkHideLeaveReqIfbooked.TabIndex = 24
        Me.chkHideLeaveReqIfbooked.Text = "Hide unhide non bookable request"
        Me.chkHideLeaveReqIfbooked.UseVisualStyleBackColor = True
        '
        'chkUseDeptLimits
        '
        Me.chkUseDeptLimits.HideContainer = True
        Me.chkUseDeptLimits.Location = New System.Drawing.Point(-6, 3)
        Me.chkUseDeptLimits.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkUseDeptLimits.Name = "chkUseDeptLimits"
        Me.chkUseDeptLimits.Size = New System.Drawing.Size(161, 17)
        Me.chkUseDeptLimits.TabIndex = 1
        Me.chkUseDeptLimits.Text = CStr(ResolveIndexedObject(789414))
        '
        'chkShowOnCal
        '
        Me.chkShowOnCal.Controls.Add(Me.cboShowOnCal)
        Me.chkShowOnCal.HideContainer = True
        Me.chkShowOnCal.Location = New System.Drawing.Point(13, 61)
        Me.chkShowOnCal.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkShowOnCal.Name = "chkShowOnCal"
        Me.chkShowOnCal.Size = New System.Drawing.Size(272, 21)
        Me.chkShowOnCal.TabIndex = 27
        Me.chkShowOnCal.Text = CStr(ResolveIndexedObject(789500))
        '
        'cboShowOnCal
        '
        Me.cboShowOnCal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboShowOnCal.FormattingEnabled = True
        Me.cboShowOnCal.Items.AddRange(New Object() {"Name", "Date/Time"})
        Me.cboShowOnCal.Location = New System.Drawing.Point(72, 0)
        Me.cboShowOnCal.Margin = New System.Windows.Forms.Padding(2)
        Me.cboShowOnCal.Name = "cboShowOnCal"
        Me.cboShowOnCal.Size = New System.Drawing.Size(106, 21)
        Me.cboShowOnCal.TabIndex = 25
        '
        'chkLimitPerDay
        '
        Me.chkLimitPerDay.Controls.Add(Me.updMaxPerDay)
        Me.chkLimitPerDay.HideContainer = True
        Me.chkLimitPerDay.Location = New System.Drawing.Point(13, 23)
        Me.chkLimitPerDay.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkLimitPerDay.Name = "chkLimitPerDay"
        Me.chkLimitPerDay.Size = New System.Drawing.Size(358, 20)
        Me.chkLimitPerDay.TabIndex = 26
        Me.chkLimitPerDay.Text = StringResources2.StringTable.GetMessageText(789720)
        '
        'updMaxPerDay
        '
        Me.updMaxPerDay.Location = New System.Drawing.Point(70, 0)
        Me.updMaxPerDay.Margin = New System.Windows.Forms.Padding(2)
        Me.updMaxPerDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updMaxPerDay.Name = "updMaxPerDay"
        Me.updMaxPerDay.Size = New System.Drawing.Size(69, 20)
        Me.updMaxPerDay.TabIndex = 18
        Me.updMaxPerDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.updMaxPerDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'uchkSendAdminEmails
        '
        Me.uchkSendAdminEmails.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.uchkSendAdminEmails.Controls.Add(Me.Panel2)
        Me.uchkSendAdminEmails.Controls.Add(Me.Panel4)
        Me.uchkSendAdminEmails.HideContainer = False
        Me.uchkSendAdminEmails.Location = New System.Drawing.Point(8, 3)
        Me.uchkSendAdminEmails.Name = "uchkSendAdminEmails"
        Me.uchkSendAdminEmails.Size = New System.Drawing.Size(0, 0)
        Me.uchkSendAdminEmails.TabIndex = 29
        Me.uchkSendAdminEmails.Text = CStr(ResolveIndexedObject(789952))
        '
        'Panel2
        '
        Me.Panel2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.txtLeaveEmail)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.btnRefreshDeptEmails)
        Me.Panel2.Location = New System.Drawing.Point(10, 26)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(0, 81)
        Me.Panel2.TabIndex = 27
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 24)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(188, 13)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Email addresses for leave notificiations"
        '
        'txtLeaveEmail
        '
        Me.txtLeaveEmail.Location = New System.Drawing.Point(222, 24)
        Me.txtLeaveEmail.Margin = New System.Windows.Forms.Padding(2)
        Me.txtLeaveEmail.Name = "txtLeaveEmail"
        Me.txtLeaveEmail.Size = New System.Drawing.Size(358, 20)
        Me.txtLeaveEmail.TabIndex = 22
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 44)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(278, 13)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Leave Email"
        '
        'btnRefreshDeptEmails
        '
        Me.btnRefreshDeptEmails.Location = New System.Drawing.Point(566, 52)
        Me.btnRefreshDeptEmails.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRefreshDeptEmails.Name = "btnRefreshDeptEmails"
        Me.btnRefreshDeptEmails.Size = New System.Drawing.Size(56, 27)
        Me.btnRefreshDeptEmails.TabIndex = 25
        Me.btnRefreshDeptEmails.Text = "Refresh"
        Me.btnRefreshDeptEmails.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel4.Controls.Add(Me.pnlDeptEmailsWrapper)
        Me.Panel4.Location = New System.Drawing.Point(10, 121)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(8)
        Me.Panel4.Size = New System.Drawing.Size(0, 0)
        Me.Panel4.TabIndex = 28
        '
        'pnlDeptEmailsWrapper
        '
        Me.pnlDeptEmailsWrapper.Controls.Add(Me.pnlDeptEmailControls)
        Me.pnlDeptEmailsWrapper.Controls.Add(Me.Panel8)
        Me.pnlDeptEmailsWrapper.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDeptEmailsWrapper.Location = New System.Drawing.Point(8, 8)
        Me.pnlDeptEmailsWrapper.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlDeptEmailsWrapper.Name = "pnlDeptEmailsWrapper"
        Me.pnlDeptEmailsWrapper.Size = New System.Drawing.Size(0, 0)
        Me.pnlDeptEmailsWrapper.TabIndex = 27
        '
        'pnlDeptEmailControls
        '
        Me.pnlDeptEmailControls.Controls.Add(Me.pnlDeptLeaveEmails)
        Me.pnlDeptEmailControls.Controls.Add(Me.Label14)
        Me.pnlDeptEmailControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDeptEmailControls.Location = New System.Drawing.Point(0, 22)
        Me.pnlDeptEmailControls.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlDeptEmailControls.Name = "pnlDeptEmailControls"
        Me.pnlDeptEmailControls.Size = New System.Drawing.Size(0, 0)
        Me.pnlDeptEmailControls.TabIndex = 1
        '
        'pnlDeptLeaveEmails
        '
        Me.pnlDeptLeaveEmails.Controls.Add(Me.grdEmailNotifications)
        Me.pnlDeptLeaveEmails.Controls.Add(Me.Label10)
        Me.pnlDeptLeaveEmails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDeptLeaveEmails.Location = New System.Drawing.Point(0, 20)
        Me.pnlDeptLeaveEmails.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlDeptLeaveEmails.Name = "pnlDeptLeaveEmails"
        Me.pnlDeptLeaveEmails.Padding = New System.Windows.Forms.Padding(8)
        Me.pnlDeptLeaveEmails.Size = New System.Drawing.Size(0, 0)
        Me.pnlDeptLeaveEmails.TabIndex = 24
        '
        'grdEmailNotifications
        '
        Me.grdEmailNotifications.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.grdEmailNotifications.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdEmailNotifications.Location = New System.Drawing.Point(8, 21)
        Me.grdEmailNotifications.Margin = New System.Windows.Forms.Padding(2)
        Me.grdEmailNotifications.Name = "grdEmailNotifications"
        Me.grdEmailNotifications.Rows.DefaultSize = 21
        Me.grdEmailNotifications.Size = New System.Drawing.Size(0, 0)
        Me.grdEmailNotifications.TabIndex = 20
        Me.grdEmailNotifications.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label10.Location = New System.Drawing.Point(8, 8)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(448, 13)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "Applies to leave made inside the months/weeks the option is set to inside 'Make t" &
    "he following restrictions apply during the period:'"
        '
        'Label14
        '
        Me.Label14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(0, 0)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(0, 20)
        Me.Label14.TabIndex = 25
        Me.Label14.Text = "Show on calendar by:"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.chkUseDeptEmails)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel8.Name = CStr(ResolveIndexedObject(410382))
        Me.Panel8.Size = New System.Drawing.Size(0, 22)
        Me.Panel8.TabIndex = 0
        '
        'chkUseDeptEmails
        '
        Me.chkUseDeptEmails.HideContainer = True
        Me.chkUseDeptEmails.Location = New System.Drawing.Point(-6, 3)
        Me.chkUseDeptEmails.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkUseDeptEmails.Name = "chkUseDeptEmails"
        Me.chkUseDeptEmails.Size = New System.Drawing.Size(161, 17)
        Me.chkUseDeptEmails.TabIndex = 2
        Me.chkUseDeptEmails.Text = StringResources2.StringTable.GetMessageText(790872)
        '
        'frmSportalLeaveRequestRestrictions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(687, 505)
        Me.Controls.Add(Me.tcRestrict)
        Me.Controls.Add(Me.pnlButton)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimumSize = New System.Drawing.Size(660, 495)
        Me.Name = "frmSportalLeaveRequestRestrictions"
        Me.Text = CStr(ResolveIndexedObject(791002))
        Me.pnlButton.ResumeLayout(False)
        CType(Me.grdExclusions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDateRestrictions.ResumeLayout(False)
        Me.pnlDateRestrictions.PerformLayout()
        Me.tcRestrict.ResumeLayout(False)
        Me.tpDateRestrict.ResumeLayout(False)
        Me.tpMaxStaff.ResumeLayout(False)
        Me.scRestrictCountPanels.Panel1.ResumeLayout(False)
        Me.scRestrictCountPanels.Panel2.ResumeLayout(False)
        CType(Me.scRestrictCountPanels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scRestrictCountPanels.ResumeLayout(False)
        Me.pnlDeptLimitsWrapper.ResumeLayout(False)
        Me.pnlDeptLimitsControlPanel.ResumeLayout(False)
        Me.pnlDeptLimits.ResumeLayout(False)
        Me.pnlDeptLimits.PerformLayout()
        CType(Me.grdDeptLimits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDeptLimitsTop.ResumeLayout(False)
        Me.pnlExcludeFromCap.ResumeLayout(False)
        Me.pnlExcludeFromCap.PerformLayout()
        CType(Me.grdCapExclusions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.tpvisibility.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.scVisibility.Panel1.ResumeLayout(False)
        Me.scVisibility.Panel1.PerformLayout()
        Me.scVisibility.Panel2.ResumeLayout(False)
        Me.scVisibility.Panel2.PerformLayout()
        CType(Me.scVisibility, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scVisibility.ResumeLayout(False)
        CType(Me.grdLeaveCodes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdAccrualCodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpLeaveApprovalActions.ResumeLayout(False)
        Me.tpLeaveApprovalActions.PerformLayout()
        CType(Me.grdApprovalActions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.tpEmailNotifications.ResumeLayout(False)
        Me.chkShowOnCal.ResumeLayout(False)
        Me.chkShowOnCal.PerformLayout()
        Me.chkLimitPerDay.ResumeLayout(False)
        Me.chkLimitPerDay.PerformLayout()
        CType(Me.updMaxPerDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uchkSendAdminEmails.ResumeLayout(False)
        Me.uchkSendAdminEmails.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.pnlDeptEmailsWrapper.ResumeLayout(False)
        Me.pnlDeptEmailControls.ResumeLayout(False)
        Me.pnlDeptLeaveEmails.ResumeLayout(False)
        Me.pnlDeptLeaveEmails.PerformLayout()
        CType(Me.grdEmailNotifications, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
