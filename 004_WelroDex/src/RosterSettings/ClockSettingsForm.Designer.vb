Namespace RosterSettings
Partial Class ClockSettingsForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.dtpYesterdaysEODBefore = New System.Windows.Forms.DateTimePicker()
        Me.chkShowYesterday = New System.Windows.Forms.CheckBox()
        Me.dtpFirstTimesheet = New System.Windows.Forms.DateTimePicker()
        Me.lblFirstTimesheet = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tbcMain = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkEnableMobileClockProximity = New WelroDex.uctGroupCheck()
        Me.btnMobileSettings = New System.Windows.Forms.Button()
        Me.chkClockDeptRoleMandatory = New System.Windows.Forms.CheckBox()
        Me.chkEnableStaffOnboarding = New WelroDex.uctGroupCheck()
        Me.chkEnableOnboarding = New System.Windows.Forms.CheckBox()
        Me.btnEditOnboardingConfig = New System.Windows.Forms.Button()
        Me.chkUseCombinedLeaveForm = New System.Windows.Forms.CheckBox()
        Me.pnlClockOnDeptOrRoleActions = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rd_EOD_ClockOn_FillFwdandBack = New System.Windows.Forms.RadioButton()
        Me.rd_EOD_ClockOn_ReplaceOnlywithinClockInterval = New System.Windows.Forms.RadioButton()
        Me.rd_EOD_ClockOn_NoAction = New System.Windows.Forms.RadioButton()
        Me.chkDeptFilterInTime1 = New WelroDex.uctGroupCheck()
        Me.chkDisableShowingStaffFromFilter = New System.Windows.Forms.CheckBox()
        Me.chkEnableClockNotes = New WelroDex.uctGroupCheck()
        Me.lblSecondsForNotes = New System.Windows.Forms.Label()
        Me.updSecondsForNotes = New System.Windows.Forms.NumericUpDown()
        Me.chkDeptpromptintime = New System.Windows.Forms.CheckBox()
        Me.chkrolepromptintime = New System.Windows.Forms.CheckBox()
        Me.chkUseLinkedRoles = New System.Windows.Forms.CheckBox()
        Me.chkShowSales = New WelroDex.uctGroupCheck()
        Me.radGP = New System.Windows.Forms.RadioButton()
        Me.radSales = New System.Windows.Forms.RadioButton()
        Me.chkHighlightPercent = New WelroDex.uctGroupCheck()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.updWagePercent = New System.Windows.Forms.NumericUpDown()
        Me.chkSalesPercentByDept = New System.Windows.Forms.CheckBox()
        Me.chkRotate = New WelroDex.uctGroupCheck()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpRotate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblWeeks = New System.Windows.Forms.Label()
        Me.updRotate = New System.Windows.Forms.NumericUpDown()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.chkSnapPaid = New System.Windows.Forms.CheckBox()
        Me.updLateMinutes = New System.Windows.Forms.NumericUpDown()
        Me.chkShowWhenLate = New System.Windows.Forms.CheckBox()
        Me.grpPayByRoster = New WelroDex.uctGroupOption()
        Me.chkClearSplitsWithNoClockTimes = New System.Windows.Forms.CheckBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.updClockOutLate = New System.Windows.Forms.NumericUpDown()
        Me.updClockInEarly = New System.Windows.Forms.NumericUpDown()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.updClockOutEarly = New System.Windows.Forms.NumericUpDown()
        Me.updClockInLate = New System.Windows.Forms.NumericUpDown()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.grpPayByClockTimes = New WelroDex.uctGroupOption()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.updBreakTolerance = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.grpBreakTolerance = New WelroDex.uctGroupOption()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.updClockOutTolerance = New System.Windows.Forms.NumericUpDown()
        Me.cboAdjust = New System.Windows.Forms.ComboBox()
        Me.updClockInTolerance = New System.Windows.Forms.NumericUpDown()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.grpInsertBreaks = New WelroDex.uctGroupCheck()
        Me.updBreakMinutes = New System.Windows.Forms.NumericUpDown()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.updBreakLonger = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.tbcMain.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.chkEnableMobileClockProximity.SuspendLayout()
        Me.chkEnableStaffOnboarding.SuspendLayout()
        Me.pnlClockOnDeptOrRoleActions.SuspendLayout()
        Me.chkDeptFilterInTime1.SuspendLayout()
        Me.chkEnableClockNotes.SuspendLayout()
        CType(Me.updSecondsForNotes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.chkShowSales.SuspendLayout()
        Me.chkHighlightPercent.SuspendLayout()
        CType(Me.updWagePercent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.chkRotate.SuspendLayout()
        CType(Me.updRotate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.updLateMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPayByRoster.SuspendLayout()
        CType(Me.updClockOutLate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updClockInEarly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updClockOutEarly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updClockInLate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPayByClockTimes.SuspendLayout()
        CType(Me.updBreakTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBreakTolerance.SuspendLayout()
        CType(Me.updClockOutTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updClockInTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInsertBreaks.SuspendLayout()
        CType(Me.updBreakMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updBreakLonger, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtpYesterdaysEODBefore
        '
        Me.dtpYesterdaysEODBefore.CustomFormat = "HH:mm"
        Me.dtpYesterdaysEODBefore.Enabled = False
        Me.dtpYesterdaysEODBefore.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpYesterdaysEODBefore.Location = New System.Drawing.Point(228, 42)
        Me.dtpYesterdaysEODBefore.Name = "dtpYesterdaysEODBefore"
        Me.dtpYesterdaysEODBefore.ShowUpDown = True
        Me.dtpYesterdaysEODBefore.Size = New System.Drawing.Size(77, 20)
        Me.dtpYesterdaysEODBefore.TabIndex = 7
        Me.dtpYesterdaysEODBefore.Value = New Date(2007, 4, 23, 12, 0, 0, 0)
        Me.dtpYesterdaysEODBefore.Visible = False
        '
        'chkShowYesterday
        '
        Me.chkShowYesterday.AutoSize = True
        Me.chkShowYesterday.Location = New System.Drawing.Point(19, 45)
        Me.chkShowYesterday.Name = "chkShowYesterday"
        Me.chkShowYesterday.Size = New System.Drawing.Size(194, 17)
        Me.chkShowYesterday.TabIndex = 6
        Me.chkShowYesterday.Text = "Show yesterday's EOD before"
        Me.chkShowYesterday.UseVisualStyleBackColor = True
        Me.chkShowYesterday.Visible = False
        '
        'dtpFirstTimesheet
        '
        Me.dtpFirstTimesheet.Location = New System.Drawing.Point(150, 16)
        Me.dtpFirstTimesheet.Name = "dtpFirstTimesheet"
        Me.dtpFirstTimesheet.Size = New System.Drawing.Size(192, 20)
        Me.dtpFirstTimesheet.TabIndex = 1
        '
        'lblFirstTimesheet
        '
        Me.lblFirstTimesheet.AutoSize = True
        Me.lblFirstTimesheet.Location = New System.Drawing.Point(16, 20)
        Me.lblFirstTimesheet.Name = "lblFirstTimesheet"
        Me.lblFirstTimesheet.Size = New System.Drawing.Size(120, 13)
        Me.lblFirstTimesheet.TabIndex = 55
        Me.lblFirstTimesheet.Text = "First timesheet"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(691, 529)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 50
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(610, 529)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 49
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'tbcMain
        '
        Me.tbcMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcMain.Controls.Add(Me.TabPage1)
        Me.tbcMain.Controls.Add(Me.TabPage2)
        Me.tbcMain.Location = New System.Drawing.Point(12, 6)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.Size = New System.Drawing.Size(762, 517)
        Me.tbcMain.TabIndex = 86
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkEnableMobileClockProximity)
        Me.TabPage1.Controls.Add(Me.chkClockDeptRoleMandatory)
        Me.TabPage1.Controls.Add(Me.chkEnableStaffOnboarding)
        Me.TabPage1.Controls.Add(Me.chkUseCombinedLeaveForm)
        Me.TabPage1.Controls.Add(Me.pnlClockOnDeptOrRoleActions)
        Me.TabPage1.Controls.Add(Me.chkDeptFilterInTime1)
        Me.TabPage1.Controls.Add(Me.chkEnableClockNotes)
        Me.TabPage1.Controls.Add(Me.chkDeptpromptintime)
        Me.TabPage1.Controls.Add(Me.chkrolepromptintime)
        Me.TabPage1.Controls.Add(Me.chkUseLinkedRoles)
        Me.TabPage1.Controls.Add(Me.chkShowSales)
        Me.TabPage1.Controls.Add(Me.chkRotate)
        Me.TabPage1.Controls.Add(Me.lblFirstTimesheet)
        Me.TabPage1.Controls.Add(Me.dtpFirstTimesheet)
        Me.TabPage1.Controls.Add(Me.chkShowYesterday)
        Me.TabPage1.Controls.Add(Me.dtpYesterdaysEODBefore)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(754, 491)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Basic"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkEnableMobileClockProximity
        '
        Me.chkEnableMobileClockProximity.Controls.Add(Me.btnMobileSettings)
        Me.chkEnableMobileClockProximity.HideContainer = False
        Me.chkEnableMobileClockProximity.Location = New System.Drawing.Point(391, 359)
        Me.chkEnableMobileClockProximity.Name = "chkEnableMobileClockProximity"
        Me.chkEnableMobileClockProximity.Size = New System.Drawing.Size(352, 67)
        Me.chkEnableMobileClockProximity.TabIndex = 102
        Me.chkEnableMobileClockProximity.Text = "Enable Mobile Clock Proximity"
        '
        'btnMobileSettings
        '
        Me.btnMobileSettings.Location = New System.Drawing.Point(21, 23)
        Me.btnMobileSettings.Name = "btnMobileSettings"
        Me.btnMobileSettings.Size = New System.Drawing.Size(195, 23)
        Me.btnMobileSettings.TabIndex = 7
        Me.btnMobileSettings.Text = "Configure Mobile Clock Settings"
        Me.btnMobileSettings.UseVisualStyleBackColor = True
        '
        'chkClockDeptRoleMandatory
        '
        Me.chkClockDeptRoleMandatory.AutoSize = True
        Me.chkClockDeptRoleMandatory.Location = New System.Drawing.Point(401, 134)
        Me.chkClockDeptRoleMandatory.Name = "chkClockDeptRoleMandatory"
        Me.chkClockDeptRoleMandatory.Size = New System.Drawing.Size(226, 17)
        Me.chkClockDeptRoleMandatory.TabIndex = 101
        Me.chkClockDeptRoleMandatory.Text = "Staff can only clock on for their own team and role"
        Me.chkClockDeptRoleMandatory.UseVisualStyleBackColor = True
        '
        'chkEnableStaffOnboarding
        '
        Me.chkEnableStaffOnboarding.Controls.Add(Me.chkEnableOnboarding)
        Me.chkEnableStaffOnboarding.Controls.Add(Me.btnEditOnboardingConfig)
        Me.chkEnableStaffOnboarding.HideContainer = False
        Me.chkEnableStaffOnboarding.Location = New System.Drawing.Point(391, 16)
        Me.chkEnableStaffOnboarding.Name = "chkEnableStaffOnboarding"
        Me.chkEnableStaffOnboarding.Size = New System.Drawing.Size(352, 67)
        Me.chkEnableStaffOnboarding.TabIndex = 100
        Me.chkEnableStaffOnboarding.Text = "Enable Onboarding"
        '
        'chkEnableOnboarding
        '
        Me.chkEnableOnboarding.AutoSize = True
        Me.chkEnableOnboarding.Checked = True
        Me.chkEnableOnboarding.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEnableOnboarding.Location = New System.Drawing.Point(10, 0)
        Me.chkEnableOnboarding.Name = "chkEnableOnboarding"
        Me.chkEnableOnboarding.Size = New System.Drawing.Size(115, 17)
        Me.chkEnableOnboarding.TabIndex = 103
        Me.chkEnableOnboarding.Text = "Enable Onboarding"
        Me.chkEnableOnboarding.UseVisualStyleBackColor = True
        Me.chkEnableOnboarding.Visible = False
        '
        'btnEditOnboardingConfig
        '
        Me.btnEditOnboardingConfig.Location = New System.Drawing.Point(21, 23)
        Me.btnEditOnboardingConfig.Name = "btnEditOnboardingConfig"
        Me.btnEditOnboardingConfig.Size = New System.Drawing.Size(195, 23)
        Me.btnEditOnboardingConfig.TabIndex = 7
        Me.btnEditOnboardingConfig.Text = "Edit Onboarding and Splits Setup"
        Me.btnEditOnboardingConfig.UseVisualStyleBackColor = True
        '
        'chkUseCombinedLeaveForm
        '
        Me.chkUseCombinedLeaveForm.AutoSize = True
        Me.chkUseCombinedLeaveForm.Location = New System.Drawing.Point(19, 73)
        Me.chkUseCombinedLeaveForm.Margin = New System.Windows.Forms.Padding(2)
        Me.chkUseCombinedLeaveForm.Name = "chkUseCombinedLeaveForm"
        Me.chkUseCombinedLeaveForm.Size = New System.Drawing.Size(251, 17)
        Me.chkUseCombinedLeaveForm.TabIndex = 99
        Me.chkUseCombinedLeaveForm.Text = "Use combined leave and timesheet form"
        Me.chkUseCombinedLeaveForm.UseVisualStyleBackColor = True
        '
        'pnlClockOnDeptOrRoleActions
        '
        Me.pnlClockOnDeptOrRoleActions.Controls.Add(Me.Label3)
        Me.pnlClockOnDeptOrRoleActions.Controls.Add(Me.rd_EOD_ClockOn_FillFwdandBack)
        Me.pnlClockOnDeptOrRoleActions.Controls.Add(Me.rd_EOD_ClockOn_ReplaceOnlywithinClockInterval)
        Me.pnlClockOnDeptOrRoleActions.Controls.Add(Me.rd_EOD_ClockOn_NoAction)
        Me.pnlClockOnDeptOrRoleActions.Enabled = False
        Me.pnlClockOnDeptOrRoleActions.Location = New System.Drawing.Point(391, 220)
        Me.pnlClockOnDeptOrRoleActions.Name = "pnlClockOnDeptOrRoleActions"
        Me.pnlClockOnDeptOrRoleActions.Size = New System.Drawing.Size(354, 129)
        Me.pnlClockOnDeptOrRoleActions.TabIndex = 98
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(156, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "replacing clock on times"
        '
        'rd_EOD_ClockOn_FillFwdandBack
        '
        Me.rd_EOD_ClockOn_FillFwdandBack.Location = New System.Drawing.Point(10, 78)
        Me.rd_EOD_ClockOn_FillFwdandBack.Name = "rd_EOD_ClockOn_FillFwdandBack"
        Me.rd_EOD_ClockOn_FillFwdandBack.Size = New System.Drawing.Size(313, 47)
        Me.rd_EOD_ClockOn_FillFwdandBack.TabIndex = 2
        Me.rd_EOD_ClockOn_FillFwdandBack.TabStop = True
        Me.rd_EOD_ClockOn_FillFwdandBack.Text = "Fill clock on time with clock off time"
        Me.rd_EOD_ClockOn_FillFwdandBack.UseVisualStyleBackColor = True
        '
        'rd_EOD_ClockOn_ReplaceOnlywithinClockInterval
        '
        Me.rd_EOD_ClockOn_ReplaceOnlywithinClockInterval.AutoSize = True
        Me.rd_EOD_ClockOn_ReplaceOnlywithinClockInterval.Location = New System.Drawing.Point(10, 60)
        Me.rd_EOD_ClockOn_ReplaceOnlywithinClockInterval.Name = "rd_EOD_ClockOn_ReplaceOnlywithinClockInterval"
        Me.rd_EOD_ClockOn_ReplaceOnlywithinClockInterval.Size = New System.Drawing.Size(190, 17)
        Me.rd_EOD_ClockOn_ReplaceOnlywithinClockInterval.TabIndex = 1
        Me.rd_EOD_ClockOn_ReplaceOnlywithinClockInterval.Text = "Auto replace with"
        Me.rd_EOD_ClockOn_ReplaceOnlywithinClockInterval.UseVisualStyleBackColor = True
        '
        'rd_EOD_ClockOn_NoAction
        '
        Me.rd_EOD_ClockOn_NoAction.AutoSize = True
        Me.rd_EOD_ClockOn_NoAction.Checked = True
        Me.rd_EOD_ClockOn_NoAction.Location = New System.Drawing.Point(10, 36)
        Me.rd_EOD_ClockOn_NoAction.Name = "rd_EOD_ClockOn_NoAction"
        Me.rd_EOD_ClockOn_NoAction.Size = New System.Drawing.Size(265, 17)
        Me.rd_EOD_ClockOn_NoAction.TabIndex = 0
        Me.rd_EOD_ClockOn_NoAction.TabStop = True
        Me.rd_EOD_ClockOn_NoAction.Text = "Leave clock on time and update clock off time only if null and within interval"
        Me.rd_EOD_ClockOn_NoAction.UseVisualStyleBackColor = True
        '
        'chkDeptFilterInTime1
        '
        Me.chkDeptFilterInTime1.Controls.Add(Me.chkDisableShowingStaffFromFilter)
        Me.chkDeptFilterInTime1.HideContainer = False
        Me.chkDeptFilterInTime1.Location = New System.Drawing.Point(391, 163)
        Me.chkDeptFilterInTime1.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDeptFilterInTime1.Name = "chkDeptFilterInTime1"
        Me.chkDeptFilterInTime1.Size = New System.Drawing.Size(354, 50)
        Me.chkDeptFilterInTime1.TabIndex = 97
        Me.chkDeptFilterInTime1.Text = "The timesheet opens when..."
        '
        'chkDisableShowingStaffFromFilter
        '
        Me.chkDisableShowingStaffFromFilter.AutoSize = True
        Me.chkDisableShowingStaffFromFilter.Location = New System.Drawing.Point(22, 21)
        Me.chkDisableShowingStaffFromFilter.Name = "chkDisableShowingStaffFromFilter"
        Me.chkDisableShowingStaffFromFilter.Size = New System.Drawing.Size(283, 17)
        Me.chkDisableShowingStaffFromFilter.TabIndex = 96
        Me.chkDisableShowingStaffFromFilter.Text = "Disable option to show staff from filter in display rota and reports (T&A only)"
        Me.chkDisableShowingStaffFromFilter.UseVisualStyleBackColor = True
        '
        'chkEnableClockNotes
        '
        Me.chkEnableClockNotes.Controls.Add(Me.lblSecondsForNotes)
        Me.chkEnableClockNotes.Controls.Add(Me.updSecondsForNotes)
        Me.chkEnableClockNotes.HideContainer = False
        Me.chkEnableClockNotes.Location = New System.Drawing.Point(17, 414)
        Me.chkEnableClockNotes.Margin = New System.Windows.Forms.Padding(4)
        Me.chkEnableClockNotes.Name = "chkEnableClockNotes"
        Me.chkEnableClockNotes.Size = New System.Drawing.Size(354, 67)
        Me.chkEnableClockNotes.TabIndex = 91
        Me.chkEnableClockNotes.Text = "Enable Clock Notes"
        '
        'lblSecondsForNotes
        '
        Me.lblSecondsForNotes.AutoSize = True
        Me.lblSecondsForNotes.Location = New System.Drawing.Point(25, 34)
        Me.lblSecondsForNotes.Name = "lblSecondsForNotes"
        Me.lblSecondsForNotes.Size = New System.Drawing.Size(146, 13)
        Me.lblSecondsForNotes.TabIndex = 2
        Me.lblSecondsForNotes.Text = "seconds before showing notes"
        '
        'updSecondsForNotes
        '
        Me.updSecondsForNotes.Location = New System.Drawing.Point(211, 32)
        Me.updSecondsForNotes.Name = "updSecondsForNotes"
        Me.updSecondsForNotes.Size = New System.Drawing.Size(65, 20)
        Me.updSecondsForNotes.TabIndex = 1
        Me.updSecondsForNotes.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'chkDeptpromptintime
        '
        Me.chkDeptpromptintime.AutoSize = True
        Me.chkDeptpromptintime.Location = New System.Drawing.Point(401, 110)
        Me.chkDeptpromptintime.Name = "chkDeptpromptintime"
        Me.chkDeptpromptintime.Size = New System.Drawing.Size(159, 17)
        Me.chkDeptpromptintime.TabIndex = 95
        Me.chkDeptpromptintime.Text = "Department prompt in time"
        Me.chkDeptpromptintime.UseVisualStyleBackColor = True
        '
        'chkrolepromptintime
        '
        Me.chkrolepromptintime.AutoSize = True
        Me.chkrolepromptintime.Location = New System.Drawing.Point(587, 110)
        Me.chkrolepromptintime.Name = "chkrolepromptintime"
        Me.chkrolepromptintime.Size = New System.Drawing.Size(158, 17)
        Me.chkrolepromptintime.TabIndex = 94
        Me.chkrolepromptintime.Text = "Role prompt in time"
        Me.chkrolepromptintime.UseVisualStyleBackColor = True
        '
        'chkUseLinkedRoles
        '
        Me.chkUseLinkedRoles.AutoSize = True
        Me.chkUseLinkedRoles.Location = New System.Drawing.Point(401, 87)
        Me.chkUseLinkedRoles.Name = "chkUseLinkedRoles"
        Me.chkUseLinkedRoles.Size = New System.Drawing.Size(171, 17)
        Me.chkUseLinkedRoles.TabIndex = 93
        Me.chkUseLinkedRoles.Text = "Use Team Linked to Roles"
        Me.chkUseLinkedRoles.UseVisualStyleBackColor = True
        '
        'chkShowSales
        '
        Me.chkShowSales.Controls.Add(Me.radGP)
        Me.chkShowSales.Controls.Add(Me.radSales)
        Me.chkShowSales.Controls.Add(Me.chkHighlightPercent)
        Me.chkShowSales.Controls.Add(Me.chkSalesPercentByDept)
        Me.chkShowSales.HideContainer = False
        Me.chkShowSales.Location = New System.Drawing.Point(17, 202)
        Me.chkShowSales.Margin = New System.Windows.Forms.Padding(4)
        Me.chkShowSales.Name = "chkShowSales"
        Me.chkShowSales.Size = New System.Drawing.Size(354, 202)
        Me.chkShowSales.TabIndex = 90
        Me.chkShowSales.Text = "Show Sales"
        '
        'radGP
        '
        Me.radGP.AutoSize = True
        Me.radGP.Location = New System.Drawing.Point(139, 155)
        Me.radGP.Name = "radGP"
        Me.radGP.Size = New System.Drawing.Size(101, 17)
        Me.radGP.TabIndex = 60
        Me.radGP.Text = "Use Group Punch Application for Left and Right grids"
        Me.radGP.UseVisualStyleBackColor = True
        '
        'radSales
        '
        Me.radSales.AutoSize = True
        Me.radSales.Checked = True
        Me.radSales.Location = New System.Drawing.Point(24, 156)
        Me.radSales.Name = "radSales"
        Me.radSales.Size = New System.Drawing.Size(73, 17)
        Me.radSales.TabIndex = 59
        Me.radSales.TabStop = True
        Me.radSales.Text = "Include Gross Sales for Sales Team Members (Sales %)"
        Me.radSales.UseVisualStyleBackColor = True
        '
        'chkHighlightPercent
        '
        Me.chkHighlightPercent.Controls.Add(Me.Label2)
        Me.chkHighlightPercent.Controls.Add(Me.updWagePercent)
        Me.chkHighlightPercent.HideContainer = True
        Me.chkHighlightPercent.Location = New System.Drawing.Point(13, 39)
        Me.chkHighlightPercent.Margin = New System.Windows.Forms.Padding(4)
        Me.chkHighlightPercent.Name = "chkHighlightPercent"
        Me.chkHighlightPercent.Size = New System.Drawing.Size(324, 58)
        Me.chkHighlightPercent.TabIndex = 7
        Me.chkHighlightPercent.Text = "Highlight Column when % exceeded"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(122, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(105, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Cut"
        '
        'updWagePercent
        '
        Me.updWagePercent.DecimalPlaces = 2
        Me.updWagePercent.Location = New System.Drawing.Point(45, 29)
        Me.updWagePercent.Name = "updWagePercent"
        Me.updWagePercent.Size = New System.Drawing.Size(65, 20)
        Me.updWagePercent.TabIndex = 1
        '
        'chkSalesPercentByDept
        '
        Me.chkSalesPercentByDept.AutoSize = True
        Me.chkSalesPercentByDept.Location = New System.Drawing.Point(23, 105)
        Me.chkSalesPercentByDept.Name = "chkSalesPercentByDept"
        Me.chkSalesPercentByDept.Size = New System.Drawing.Size(251, 17)
        Me.chkSalesPercentByDept.TabIndex = 58
        Me.chkSalesPercentByDept.Text = "Include Sales Percent in Roster View"
        Me.chkSalesPercentByDept.UseVisualStyleBackColor = True
        '
        'chkRotate
        '
        Me.chkRotate.Controls.Add(Me.Label1)
        Me.chkRotate.Controls.Add(Me.dtpRotate)
        Me.chkRotate.Controls.Add(Me.Label6)
        Me.chkRotate.Controls.Add(Me.lblWeeks)
        Me.chkRotate.Controls.Add(Me.updRotate)
        Me.chkRotate.HideContainer = False
        Me.chkRotate.Location = New System.Drawing.Point(17, 101)
        Me.chkRotate.Margin = New System.Windows.Forms.Padding(4)
        Me.chkRotate.Name = "chkRotate"
        Me.chkRotate.Size = New System.Drawing.Size(354, 93)
        Me.chkRotate.TabIndex = 88
        Me.chkRotate.Text = "Rotate the timesheet each day by"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(51, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "(This option only applies to Rotate team)"
        '
        'dtpRotate
        '
        Me.dtpRotate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpRotate.Location = New System.Drawing.Point(121, 23)
        Me.dtpRotate.Name = "dtpRotate"
        Me.dtpRotate.Size = New System.Drawing.Size(108, 20)
        Me.dtpRotate.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(23, 58)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(82, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Rotate every"
        '
        'lblWeeks
        '
        Me.lblWeeks.AutoSize = True
        Me.lblWeeks.Location = New System.Drawing.Point(191, 59)
        Me.lblWeeks.Name = "lblWeeks"
        Me.lblWeeks.Size = New System.Drawing.Size(38, 13)
        Me.lblWeeks.TabIndex = 2
        Me.lblWeeks.Text = "weeks"
        '
        'updRotate
        '
        Me.updRotate.Location = New System.Drawing.Point(122, 56)
        Me.updRotate.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.updRotate.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updRotate.Name = "updRotate"
        Me.updRotate.Size = New System.Drawing.Size(62, 20)
        Me.updRotate.TabIndex = 3
        Me.updRotate.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.chkSnapPaid)
        Me.TabPage2.Controls.Add(Me.updLateMinutes)
        Me.TabPage2.Controls.Add(Me.chkShowWhenLate)
        Me.TabPage2.Controls.Add(Me.grpPayByRoster)
        Me.TabPage2.Controls.Add(Me.grpPayByClockTimes)
        Me.TabPage2.Controls.Add(Me.grpInsertBreaks)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(754, 491)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Timesheet Window"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'chkSnapPaid
        '
        Me.chkSnapPaid.AutoSize = True
        Me.chkSnapPaid.Location = New System.Drawing.Point(28, 434)
        Me.chkSnapPaid.Name = "chkSnapPaid"
        Me.chkSnapPaid.Size = New System.Drawing.Size(325, 17)
        Me.chkSnapPaid.TabIndex = 75
        Me.chkSnapPaid.Text = "Snap paid times to the nearest 5 minutes after roster generation"
        Me.chkSnapPaid.UseVisualStyleBackColor = True
        '
        'updLateMinutes
        '
        Me.updLateMinutes.Location = New System.Drawing.Point(230, 408)
        Me.updLateMinutes.Maximum = New Decimal(New Integer() {-727379969, 232, 0, 0})
        Me.updLateMinutes.Minimum = New Decimal(New Integer() {9999999, 0, 0, -2147483648})
        Me.updLateMinutes.Name = "updLateMinutes"
        Me.updLateMinutes.Size = New System.Drawing.Size(42, 20)
        Me.updLateMinutes.TabIndex = 70
        '
        'chkShowWhenLate
        '
        Me.chkShowWhenLate.AutoSize = True
        Me.chkShowWhenLate.Location = New System.Drawing.Point(28, 409)
        Me.chkShowWhenLate.Name = "chkShowWhenLate"
        Me.chkShowWhenLate.Size = New System.Drawing.Size(365, 17)
        Me.chkShowWhenLate.TabIndex = 74
        Me.chkShowWhenLate.Text = "Show notes automatically after clock off times if staff are late"
        Me.chkShowWhenLate.UseVisualStyleBackColor = True
        '
        'grpPayByRoster
        '
        Me.grpPayByRoster.Checked = False
        Me.grpPayByRoster.Controls.Add(Me.chkClearSplitsWithNoClockTimes)
        Me.grpPayByRoster.Controls.Add(Me.Label24)
        Me.grpPayByRoster.Controls.Add(Me.Label27)
        Me.grpPayByRoster.Controls.Add(Me.updClockOutLate)
        Me.grpPayByRoster.Controls.Add(Me.updClockInEarly)
        Me.grpPayByRoster.Controls.Add(Me.Label28)
        Me.grpPayByRoster.Controls.Add(Me.Label31)
        Me.grpPayByRoster.Controls.Add(Me.Label25)
        Me.grpPayByRoster.Controls.Add(Me.Label26)
        Me.grpPayByRoster.Controls.Add(Me.updClockOutEarly)
        Me.grpPayByRoster.Controls.Add(Me.updClockInLate)
        Me.grpPayByRoster.Controls.Add(Me.Label29)
        Me.grpPayByRoster.Controls.Add(Me.Label30)
        Me.grpPayByRoster.HideContainer = False
        Me.grpPayByRoster.Location = New System.Drawing.Point(15, 21)
        Me.grpPayByRoster.Margin = New System.Windows.Forms.Padding(4)
        Me.grpPayByRoster.Name = "grpPayByRoster"
        Me.grpPayByRoster.Size = New System.Drawing.Size(486, 159)
        Me.grpPayByRoster.TabIndex = 73
        Me.grpPayByRoster.Text = "Pay by Roster"
        '
        'chkClearSplitsWithNoClockTimes
        '
        Me.chkClearSplitsWithNoClockTimes.AutoSize = True
        Me.chkClearSplitsWithNoClockTimes.Location = New System.Drawing.Point(21, 137)
        Me.chkClearSplitsWithNoClockTimes.Name = "chkClearSplitsWithNoClockTimes"
        Me.chkClearSplitsWithNoClockTimes.Size = New System.Drawing.Size(300, 17)
        Me.chkClearSplitsWithNoClockTimes.TabIndex = 77
        Me.chkClearSplitsWithNoClockTimes.Text = "Clear splits with no clockon and off time in Everyone view"
        Me.chkClearSplitsWithNoClockTimes.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(59, 105)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(115, 13)
        Me.Label24.TabIndex = 76
        Me.Label24.Text = "Rotate"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(59, 79)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(108, 13)
        Me.Label27.TabIndex = 75
        Me.Label27.Text = "Clock in"
        '
        'updClockOutLate
        '
        Me.updClockOutLate.Location = New System.Drawing.Point(247, 104)
        Me.updClockOutLate.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.updClockOutLate.Name = "updClockOutLate"
        Me.updClockOutLate.Size = New System.Drawing.Size(61, 20)
        Me.updClockOutLate.TabIndex = 74
        '
        'updClockInEarly
        '
        Me.updClockInEarly.Location = New System.Drawing.Point(247, 77)
        Me.updClockInEarly.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.updClockInEarly.Name = "updClockInEarly"
        Me.updClockInEarly.Size = New System.Drawing.Size(61, 20)
        Me.updClockInEarly.TabIndex = 73
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(314, 106)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(63, 13)
        Me.Label28.TabIndex = 72
        Me.Label28.Text = "Rotate"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(314, 79)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(68, 13)
        Me.Label31.TabIndex = 71
        Me.Label31.Text = "when not clocked on"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(59, 53)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(115, 13)
        Me.Label25.TabIndex = 70
        Me.Label25.Text = "Rotate"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(59, 27)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(108, 13)
        Me.Label26.TabIndex = 69
        Me.Label26.Text = "Clock in"
        '
        'updClockOutEarly
        '
        Me.updClockOutEarly.Location = New System.Drawing.Point(247, 51)
        Me.updClockOutEarly.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.updClockOutEarly.Name = "updClockOutEarly"
        Me.updClockOutEarly.Size = New System.Drawing.Size(61, 20)
        Me.updClockOutEarly.TabIndex = 68
        '
        'updClockInLate
        '
        Me.updClockInLate.Location = New System.Drawing.Point(247, 25)
        Me.updClockInLate.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.updClockInLate.Name = "updClockInLate"
        Me.updClockInLate.Size = New System.Drawing.Size(61, 20)
        Me.updClockInLate.TabIndex = 66
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(314, 53)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(68, 13)
        Me.Label29.TabIndex = 65
        Me.Label29.Text = "Wage/sales"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(314, 27)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(63, 13)
        Me.Label30.TabIndex = 59
        Me.Label30.Text = "Rotate"
        '
        'grpPayByClockTimes
        '
        Me.grpPayByClockTimes.Checked = True
        Me.grpPayByClockTimes.Controls.Add(Me.Label4)
        Me.grpPayByClockTimes.Controls.Add(Me.updBreakTolerance)
        Me.grpPayByClockTimes.Controls.Add(Me.Label5)
        Me.grpPayByClockTimes.Controls.Add(Me.grpBreakTolerance)
        Me.grpPayByClockTimes.Controls.Add(Me.Label11)
        Me.grpPayByClockTimes.Controls.Add(Me.Label12)
        Me.grpPayByClockTimes.Controls.Add(Me.Label13)
        Me.grpPayByClockTimes.Controls.Add(Me.Label16)
        Me.grpPayByClockTimes.Controls.Add(Me.updClockOutTolerance)
        Me.grpPayByClockTimes.Controls.Add(Me.cboAdjust)
        Me.grpPayByClockTimes.Controls.Add(Me.updClockInTolerance)
        Me.grpPayByClockTimes.Controls.Add(Me.Label15)
        Me.grpPayByClockTimes.Controls.Add(Me.Label14)
        Me.grpPayByClockTimes.HideContainer = False
        Me.grpPayByClockTimes.Location = New System.Drawing.Point(18, 187)
        Me.grpPayByClockTimes.Margin = New System.Windows.Forms.Padding(4)
        Me.grpPayByClockTimes.Name = "grpPayByClockTimes"
        Me.grpPayByClockTimes.Size = New System.Drawing.Size(486, 156)
        Me.grpPayByClockTimes.TabIndex = 70
        Me.grpPayByClockTimes.Text = "Pay by Clock Times"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 13)
        Me.Label4.TabIndex = 79
        Me.Label4.Text = "Break Tolerance"
        '
        'updBreakTolerance
        '
        Me.updBreakTolerance.Location = New System.Drawing.Point(151, 104)
        Me.updBreakTolerance.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.updBreakTolerance.Name = "updBreakTolerance"
        Me.updBreakTolerance.Size = New System.Drawing.Size(61, 20)
        Me.updBreakTolerance.TabIndex = 78
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(225, 106)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(146, 13)
        Me.Label5.TabIndex = 77
        Me.Label5.Text = "Label5"
        '
        'grpBreakTolerance
        '
        Me.grpBreakTolerance.Checked = False
        Me.grpBreakTolerance.Controls.Add(Me.Label21)
        Me.grpBreakTolerance.HideContainer = True
        Me.grpBreakTolerance.Location = New System.Drawing.Point(18, 155)
        Me.grpBreakTolerance.Margin = New System.Windows.Forms.Padding(4)
        Me.grpBreakTolerance.Name = "grpBreakTolerance"
        Me.grpBreakTolerance.Size = New System.Drawing.Size(407, 42)
        Me.grpBreakTolerance.TabIndex = 76
        Me.grpBreakTolerance.Text = "Break Tolerance"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(253, 2)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(93, 13)
        Me.Label21.TabIndex = 72
        Me.Label21.Text = "(When positioned in Slack time)"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(15, 80)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(91, 13)
        Me.Label11.TabIndex = 70
        Me.Label11.Text = "(Or combined leave request form)"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(15, 54)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(91, 13)
        Me.Label12.TabIndex = 69
        Me.Label12.Text = "Break Tolerance"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 28)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(200, 13)
        Me.Label13.TabIndex = 61
        Me.Label13.Text = "Tolerance (minutes)"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(406, 28)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(43, 13)
        Me.Label16.TabIndex = 50
        Me.Label16.Text = "minutes"
        '
        'updClockOutTolerance
        '
        Me.updClockOutTolerance.Location = New System.Drawing.Point(151, 78)
        Me.updClockOutTolerance.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.updClockOutTolerance.Name = "updClockOutTolerance"
        Me.updClockOutTolerance.Size = New System.Drawing.Size(61, 20)
        Me.updClockOutTolerance.TabIndex = 68
        '
        'cboAdjust
        '
        Me.cboAdjust.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAdjust.FormattingEnabled = True
        Me.cboAdjust.Items.AddRange(New Object() {"Break Tolerance", "Breaks", "Late Minutes", "Lateness Reporting", "Leave Form"})
        Me.cboAdjust.Location = New System.Drawing.Point(331, 25)
        Me.cboAdjust.Name = "cboAdjust"
        Me.cboAdjust.Size = New System.Drawing.Size(63, 21)
        Me.cboAdjust.TabIndex = 49
        '
        'updClockInTolerance
        '
        Me.updClockInTolerance.Location = New System.Drawing.Point(151, 52)
        Me.updClockInTolerance.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.updClockInTolerance.Name = "updClockInTolerance"
        Me.updClockInTolerance.Size = New System.Drawing.Size(61, 20)
        Me.updClockInTolerance.TabIndex = 66
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(225, 80)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(133, 13)
        Me.Label15.TabIndex = 65
        Me.Label15.Text = "Auto adjust"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(225, 54)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(126, 13)
        Me.Label14.TabIndex = 59
        Me.Label14.Text = "Adjust to"
        '
        'grpInsertBreaks
        '
        Me.grpInsertBreaks.Controls.Add(Me.updBreakMinutes)
        Me.grpInsertBreaks.Controls.Add(Me.Label17)
        Me.grpInsertBreaks.Controls.Add(Me.updBreakLonger)
        Me.grpInsertBreaks.Controls.Add(Me.Label10)
        Me.grpInsertBreaks.HideContainer = False
        Me.grpInsertBreaks.Location = New System.Drawing.Point(18, 347)
        Me.grpInsertBreaks.Margin = New System.Windows.Forms.Padding(4)
        Me.grpInsertBreaks.Name = "grpInsertBreaks"
        Me.grpInsertBreaks.Size = New System.Drawing.Size(486, 50)
        Me.grpInsertBreaks.TabIndex = 71
        Me.grpInsertBreaks.Text = "Insert Breaks"
        '
        'updBreakMinutes
        '
        Me.updBreakMinutes.Location = New System.Drawing.Point(11, 25)
        Me.updBreakMinutes.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.updBreakMinutes.Minimum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.updBreakMinutes.Name = "updBreakMinutes"
        Me.updBreakMinutes.Size = New System.Drawing.Size(62, 20)
        Me.updBreakMinutes.TabIndex = 61
        Me.updBreakMinutes.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(92, 27)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(160, 13)
        Me.Label17.TabIndex = 69
        Me.Label17.Text = "minutes, for shifts longer than"
        '
        'updBreakLonger
        '
        Me.updBreakLonger.Location = New System.Drawing.Point(341, 25)
        Me.updBreakLonger.Maximum = New Decimal(New Integer() {800, 0, 0, 0})
        Me.updBreakLonger.Minimum = New Decimal(New Integer() {119, 0, 0, 0})
        Me.updBreakLonger.Name = "updBreakLonger"
        Me.updBreakLonger.Size = New System.Drawing.Size(67, 20)
        Me.updBreakLonger.TabIndex = 62
        Me.updBreakLonger.Value = New Decimal(New Integer() {119, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(415, 27)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(43, 13)
        Me.Label10.TabIndex = 64
        Me.Label10.Text = "minutes"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(16, 529)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(209, 23)
        Me.Button1.TabIndex = 87
        Me.Button1.Text = "Open Settings Form for Old Configuration"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'ClockSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(778, 564)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.tbcMain)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Name = "ClockSettingsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pay Rates Settings"
        Me.tbcMain.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.chkEnableMobileClockProximity.ResumeLayout(False)
        Me.chkEnableMobileClockProximity.PerformLayout()
        Me.chkEnableStaffOnboarding.ResumeLayout(False)
        Me.chkEnableStaffOnboarding.PerformLayout()
        Me.pnlClockOnDeptOrRoleActions.ResumeLayout(False)
        Me.pnlClockOnDeptOrRoleActions.PerformLayout()
        Me.chkDeptFilterInTime1.ResumeLayout(False)
        Me.chkDeptFilterInTime1.PerformLayout()
        Me.chkEnableClockNotes.ResumeLayout(False)
        Me.chkEnableClockNotes.PerformLayout()
        CType(Me.updSecondsForNotes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.chkShowSales.ResumeLayout(False)
        Me.chkShowSales.PerformLayout()
        Me.chkHighlightPercent.ResumeLayout(False)
        Me.chkHighlightPercent.PerformLayout()
        CType(Me.updWagePercent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.chkRotate.ResumeLayout(False)
        Me.chkRotate.PerformLayout()
        CType(Me.updRotate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.updLateMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPayByRoster.ResumeLayout(False)
        Me.grpPayByRoster.PerformLayout()
        CType(Me.updClockOutLate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updClockInEarly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updClockOutEarly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updClockInLate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPayByClockTimes.ResumeLayout(False)
        Me.grpPayByClockTimes.PerformLayout()
        CType(Me.updBreakTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBreakTolerance.ResumeLayout(False)
        Me.grpBreakTolerance.PerformLayout()
        CType(Me.updClockOutTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updClockInTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInsertBreaks.ResumeLayout(False)
        Me.grpInsertBreaks.PerformLayout()
        CType(Me.updBreakMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updBreakLonger, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
