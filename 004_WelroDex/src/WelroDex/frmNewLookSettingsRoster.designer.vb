Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookSettingsRoster
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nckRosterUntilClose = New WelroDex.NewCheckBox()
        Me.nckPcntLoading = New WelroDex.NewGroupCheck()
        Me.nudPcntLoading = New WelroDex.NewNumericUpDown()
        Me.nckSpreadAmount = New WelroDex.NewGroupCheck()
        Me.nudSpreadAmount = New WelroDex.NewNumericUpDown()
        Me.nckMaxSplitMins = New WelroDex.NewGroupCheck()
        Me.nudMaxSplitMins = New WelroDex.NewNumericUpDown()
        Me.nckExtendedNotes = New WelroDex.NewCheckBox()
        Me.nckNotesPerDept = New WelroDex.NewCheckBox()
        Me.nckExcludeUnrosteredSalaried = New WelroDex.NewCheckBox()
        Me.nckEmailChanges = New WelroDex.NewGroupCheck()
        Me.ntbEmailChanges = New WelroDex.NewTextBox()
        Me.nckRotations = New WelroDex.NewGroupCheck()
        Me.nudRotations = New WelroDex.NewNumericUpDown()
        Me.nlbWeeks = New WelroDex.NewLabel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.ndtRotations = New WelroDex.NewDateTimePicker()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.ncoPublishRosters = New WelroDex.NewCombo()
        Me.nckPublishRosters = New WelroDex.NewGroupCheck()
        Me.nssMain = New ClientControls.ButtonListPanel()
        Me.nlpPublishing = New System.Windows.Forms.Panel()
        Me.nlpOther = New System.Windows.Forms.Panel()
        Me.nckMessage = New WelroDex.NewGroupCheck()
        Me.ntbMessage = New WelroDex.NewTextBox()
        Me.nlpBudgeting = New System.Windows.Forms.Panel()
        Me.nckReadReceipt = New WelroDex.NewCheckBox()
        Me.nlpHeadersFooters = New System.Windows.Forms.Panel()
        Me.nckCustomFooterByEmp = New WelroDex.NewGroupCheck()
        Me.ntbCustomFooterByEmp = New WelroDex.NewTextBox()
        Me.nckCustomFooter = New WelroDex.NewGroupCheck()
        Me.ntbCustomFooter = New WelroDex.NewTextBox()
        Me.nckCustomHeader = New WelroDex.NewGroupCheck()
        Me.ntbCustomHeader = New WelroDex.NewTextBox()
        Me.nlpCompactRoster = New System.Windows.Forms.Panel()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.ncoCompactColours = New WelroDex.NewCombo()
        Me.nckCompactNames = New WelroDex.NewCheckBox()
        Me.nckQualifications = New WelroDex.NewCheckBox()
        Me.nckOnlyStartAndEnd = New WelroDex.NewCheckBox()
        Me.NewLabel4 = New WelroDex.NewLabel()
        Me.ncoCompact = New WelroDex.NewCombo()
        Me.nlpRoster = New System.Windows.Forms.Panel()
        Me.nckDeptsAlpha = New WelroDex.NewCheckBox()
        Me.NewLabel5 = New WelroDex.NewLabel()
        Me.ncoSorting = New WelroDex.NewCombo()
        Me.nckBreaksInsteadOfDepts = New WelroDex.NewCheckBox()
        Me.NewLabel6 = New WelroDex.NewLabel()
        Me.ncoBreaks = New WelroDex.NewCombo()
        Me.nckPrintTotalHours = New WelroDex.NewCheckBox()
        Me.nckNoPrintUnassigned = New WelroDex.NewCheckBox()
        Me.nckDayByDay = New WelroDex.NewGroupCheck()
        Me.nckDetailed = New WelroDex.NewCheckBox()
        Me.nckPrintAllStaff = New WelroDex.NewCheckBox()
        Me.nckAllDeptShifts = New WelroDex.NewCheckBox()
        Me.nckDailyStaffCount = New WelroDex.NewCheckBox()
        Me.nckAllowMultiDepts = New WelroDex.NewCheckBox()
        Me.NewLabel7 = New WelroDex.NewLabel()
        Me.ntbCC = New WelroDex.NewTextBox()
        Me.nlchkRePublishOptional = New WelroDex.NewCheckBox()
        Me.nckSetBudget = New WelroDex.NewGroupCheck()
        Me.nckBudgetCheckByDepartment = New WelroDex.NewCheckBox()
        Me.nlchkUseLiveRosterOnPortal = New WelroDex.NewCheckBox()
        Me.nckLeaveTemplate = New WelroDex.NewGroupCheck()
        Me.ndtLeaveBegin = New WelroDex.NewDateTimePicker()
        Me.nudLeaveRotations = New WelroDex.NewNumericUpDown()
        Me.NewLabel8 = New WelroDex.NewLabel()
        Me.NewLabel9 = New WelroDex.NewLabel()
        Me.nlbLeaveWeeks = New WelroDex.NewLabel()
        Me.nlbpInfo = New WelroDex.NewLabel()
        Me.nckWarnUnassignedShift = New WelroDex.NewCheckBox()
        Me.nlpShiftchangeConfirmation = New System.Windows.Forms.Panel()
        Me.nchkPubChangesEnabled = New WelroDex.NewGroupCheck()
        Me.nchkFirstPubasChange = New WelroDex.NewCheckBox()
        Me.nchkRequireConfirm = New WelroDex.NewGroupCheck()
        Me.NewLabel11 = New WelroDex.NewLabel()
        Me.ntxtSCSiteEmail = New WelroDex.NewTextBox()
        Me.NewLabel10 = New WelroDex.NewLabel()
        Me.SCShiftChangeMain = New System.Windows.Forms.SplitContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.NewLabel13 = New WelroDex.NewLabel()
        Me.ntxtSCSiteEmailPush = New WelroDex.NewTextBox()
        Me.nchkSendEmailOrPush = New WelroDex.NewGroupCheck()
        Me.scHiftChangeSub = New System.Windows.Forms.SplitContainer()
        Me.nchkSCUseDeptsEmail = New WelroDex.NewGroupCheck()
        Me.grdSCDeptEmails = New WelroDex.NewFlexGrid()
        Me.lvPaygroups = New System.Windows.Forms.ListView()
        Me.nchkUseFooter = New WelroDex.NewGroupCheck()
        Me.txtPubChangeFoot = New WelroDex.NewTextBox()
        Me.nchkSelectAllPayGroups = New WelroDex.NewCheckBox()
        Me.nchkAllowDailyNote = New WelroDex.NewGroupCheck()
        Me.nckPrintDailyNotes = New WelroDex.NewCheckBox()
        Me.nchkCompareLveTpl = New WelroDex.NewCheckBox()
        Me.nckEnableDefaultRoleForPH = New WelroDex.NewGroupCheck()
        Me.nlblDefaultRoleWarning = New WelroDex.NewLabel()
        Me.ncbDefaultPHRole = New WelroDex.NewCombo()
        Me.nckOnlyPrintDaysWithShifts = New WelroDex.NewCheckBox()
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
        'nssMain
        '
        Me.nssMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nssMain.BackColor = System.Drawing.Color.White
        Me.nssMain.Location = New System.Drawing.Point(6, 100)
        Me.nssMain.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.nssMain.MinimumSize = New System.Drawing.Size(375, 40)
        Me.nssMain.Name = "nssMain"
        Me.nssMain.Size = New System.Drawing.Size(1008, 40)
        Me.nssMain.TabIndex = 1
        '
        'nlpPublishing
        '
        Me.nlpPublishing.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpPublishing.AutoScroll = True
        Me.nlpPublishing.BackColor = System.Drawing.Color.White
        Me.nlpPublishing.Controls.Add(Me.nckPublishRosters)
        Me.nlpPublishing.Controls.Add(Me.ncoPublishRosters)
        Me.nlpPublishing.Controls.Add(Me.nckMessage)
        Me.nlpPublishing.Controls.Add(Me.ntbMessage)
        Me.nlpPublishing.Controls.Add(Me.nckReadReceipt)
        Me.nlpPublishing.Controls.Add(Me.nckEmailChanges)
        Me.nlpPublishing.Controls.Add(Me.ntbEmailChanges)
        Me.nlpPublishing.Controls.Add(Me.NewLabel7)
        Me.nlpPublishing.Controls.Add(Me.ntbCC)
        Me.nlpPublishing.Controls.Add(Me.nlchkRePublishOptional)
        Me.nlpPublishing.Controls.Add(Me.nlchkUseLiveRosterOnPortal)
        Me.nlpPublishing.Location = New System.Drawing.Point(6, 146)
        Me.nlpPublishing.Name = "nlpPublishing"
        Me.nlpPublishing.Size = New System.Drawing.Size(1008, 440)
        Me.nlpPublishing.TabIndex = 2
        '
        'nckPublishRosters
        '
        Me.nckPublishRosters.Location = New System.Drawing.Point(20, 15)
        Me.nckPublishRosters.Name = "nckPublishRosters"
        Me.nckPublishRosters.Size = New System.Drawing.Size(480, 30)
        Me.nckPublishRosters.TabIndex = 0
        '
        'ncoPublishRosters
        '
        Me.ncoPublishRosters.Location = New System.Drawing.Point(20, 53)
        Me.ncoPublishRosters.Name = "ncoPublishRosters"
        Me.ncoPublishRosters.Size = New System.Drawing.Size(260, 30)
        Me.ncoPublishRosters.TabIndex = 1
        '
        'nckMessage
        '
        Me.nckMessage.Location = New System.Drawing.Point(20, 91)
        Me.nckMessage.Name = "nckMessage"
        Me.nckMessage.Size = New System.Drawing.Size(480, 30)
        Me.nckMessage.TabIndex = 2
        '
        'ntbMessage
        '
        Me.ntbMessage.Location = New System.Drawing.Point(20, 129)
        Me.ntbMessage.Name = "ntbMessage"
        Me.ntbMessage.Size = New System.Drawing.Size(640, 60)
        Me.ntbMessage.TabIndex = 3
        Me.ntbMessage.Multiline = True
        '
        'nckReadReceipt
        '
        Me.nckReadReceipt.Location = New System.Drawing.Point(20, 197)
        Me.nckReadReceipt.Name = "nckReadReceipt"
        Me.nckReadReceipt.Size = New System.Drawing.Size(480, 25)
        Me.nckReadReceipt.TabIndex = 4
        '
        'nckEmailChanges
        '
        Me.nckEmailChanges.Location = New System.Drawing.Point(20, 230)
        Me.nckEmailChanges.Name = "nckEmailChanges"
        Me.nckEmailChanges.Size = New System.Drawing.Size(480, 30)
        Me.nckEmailChanges.TabIndex = 5
        '
        'ntbEmailChanges
        '
        Me.ntbEmailChanges.Location = New System.Drawing.Point(20, 268)
        Me.ntbEmailChanges.Name = "ntbEmailChanges"
        Me.ntbEmailChanges.Size = New System.Drawing.Size(640, 60)
        Me.ntbEmailChanges.TabIndex = 6
        Me.ntbEmailChanges.Multiline = True
        '
        'NewLabel7
        '
        Me.NewLabel7.Location = New System.Drawing.Point(20, 336)
        Me.NewLabel7.Name = "NewLabel7"
        Me.NewLabel7.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel7.TabIndex = 7
        '
        'ntbCC
        '
        Me.ntbCC.Location = New System.Drawing.Point(20, 364)
        Me.ntbCC.Name = "ntbCC"
        Me.ntbCC.Size = New System.Drawing.Size(640, 60)
        Me.ntbCC.TabIndex = 8
        Me.ntbCC.Multiline = True
        '
        'nlchkRePublishOptional
        '
        Me.nlchkRePublishOptional.Location = New System.Drawing.Point(20, 432)
        Me.nlchkRePublishOptional.Name = "nlchkRePublishOptional"
        Me.nlchkRePublishOptional.Size = New System.Drawing.Size(480, 25)
        Me.nlchkRePublishOptional.TabIndex = 9
        '
        'nlchkUseLiveRosterOnPortal
        '
        Me.nlchkUseLiveRosterOnPortal.Location = New System.Drawing.Point(20, 465)
        Me.nlchkUseLiveRosterOnPortal.Name = "nlchkUseLiveRosterOnPortal"
        Me.nlchkUseLiveRosterOnPortal.Size = New System.Drawing.Size(480, 25)
        Me.nlchkUseLiveRosterOnPortal.TabIndex = 10
        '
        'nlpBudgeting
        '
        Me.nlpBudgeting.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpBudgeting.AutoScroll = True
        Me.nlpBudgeting.BackColor = System.Drawing.Color.White
        Me.nlpBudgeting.Controls.Add(Me.nckPcntLoading)
        Me.nlpBudgeting.Controls.Add(Me.nudPcntLoading)
        Me.nlpBudgeting.Controls.Add(Me.nckSpreadAmount)
        Me.nlpBudgeting.Controls.Add(Me.nudSpreadAmount)
        Me.nlpBudgeting.Controls.Add(Me.nckSetBudget)
        Me.nlpBudgeting.Controls.Add(Me.nckBudgetCheckByDepartment)
        Me.nlpBudgeting.Controls.Add(Me.nckExcludeUnrosteredSalaried)
        Me.nlpBudgeting.Location = New System.Drawing.Point(6, 146)
        Me.nlpBudgeting.Name = "nlpBudgeting"
        Me.nlpBudgeting.Size = New System.Drawing.Size(1008, 440)
        Me.nlpBudgeting.TabIndex = 3
        '
        'nckPcntLoading
        '
        Me.nckPcntLoading.Location = New System.Drawing.Point(20, 15)
        Me.nckPcntLoading.Name = "nckPcntLoading"
        Me.nckPcntLoading.Size = New System.Drawing.Size(480, 30)
        Me.nckPcntLoading.TabIndex = 0
        '
        'nudPcntLoading
        '
        Me.nudPcntLoading.Location = New System.Drawing.Point(20, 53)
        Me.nudPcntLoading.Name = "nudPcntLoading"
        Me.nudPcntLoading.Size = New System.Drawing.Size(100, 30)
        Me.nudPcntLoading.TabIndex = 1
        '
        'nckSpreadAmount
        '
        Me.nckSpreadAmount.Location = New System.Drawing.Point(20, 91)
        Me.nckSpreadAmount.Name = "nckSpreadAmount"
        Me.nckSpreadAmount.Size = New System.Drawing.Size(480, 30)
        Me.nckSpreadAmount.TabIndex = 2
        '
        'nudSpreadAmount
        '
        Me.nudSpreadAmount.Location = New System.Drawing.Point(20, 129)
        Me.nudSpreadAmount.Name = "nudSpreadAmount"
        Me.nudSpreadAmount.Size = New System.Drawing.Size(100, 30)
        Me.nudSpreadAmount.TabIndex = 3
        '
        'nckSetBudget
        '
        Me.nckSetBudget.Location = New System.Drawing.Point(20, 167)
        Me.nckSetBudget.Name = "nckSetBudget"
        Me.nckSetBudget.Size = New System.Drawing.Size(480, 30)
        Me.nckSetBudget.TabIndex = 4
        '
        'nckBudgetCheckByDepartment
        '
        Me.nckBudgetCheckByDepartment.Location = New System.Drawing.Point(20, 205)
        Me.nckBudgetCheckByDepartment.Name = "nckBudgetCheckByDepartment"
        Me.nckBudgetCheckByDepartment.Size = New System.Drawing.Size(480, 25)
        Me.nckBudgetCheckByDepartment.TabIndex = 5
        '
        'nckExcludeUnrosteredSalaried
        '
        Me.nckExcludeUnrosteredSalaried.Location = New System.Drawing.Point(20, 238)
        Me.nckExcludeUnrosteredSalaried.Name = "nckExcludeUnrosteredSalaried"
        Me.nckExcludeUnrosteredSalaried.Size = New System.Drawing.Size(480, 25)
        Me.nckExcludeUnrosteredSalaried.TabIndex = 6
        '
        'nlpRoster
        '
        Me.nlpRoster.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpRoster.AutoScroll = True
        Me.nlpRoster.BackColor = System.Drawing.Color.White
        Me.nlpRoster.Controls.Add(Me.nckDeptsAlpha)
        Me.nlpRoster.Controls.Add(Me.NewLabel5)
        Me.nlpRoster.Controls.Add(Me.ncoSorting)
        Me.nlpRoster.Controls.Add(Me.nckBreaksInsteadOfDepts)
        Me.nlpRoster.Controls.Add(Me.NewLabel6)
        Me.nlpRoster.Controls.Add(Me.ncoBreaks)
        Me.nlpRoster.Controls.Add(Me.nckPrintTotalHours)
        Me.nlpRoster.Controls.Add(Me.nckNoPrintUnassigned)
        Me.nlpRoster.Controls.Add(Me.nckDayByDay)
        Me.nlpRoster.Controls.Add(Me.nckDetailed)
        Me.nlpRoster.Controls.Add(Me.nckPrintAllStaff)
        Me.nlpRoster.Controls.Add(Me.nckAllDeptShifts)
        Me.nlpRoster.Controls.Add(Me.nckDailyStaffCount)
        Me.nlpRoster.Controls.Add(Me.nckAllowMultiDepts)
        Me.nlpRoster.Controls.Add(Me.nckPrintDailyNotes)
        Me.nlpRoster.Controls.Add(Me.nckOnlyPrintDaysWithShifts)
        Me.nlpRoster.Location = New System.Drawing.Point(6, 146)
        Me.nlpRoster.Name = "nlpRoster"
        Me.nlpRoster.Size = New System.Drawing.Size(1008, 440)
        Me.nlpRoster.TabIndex = 4
        '
        'nckDeptsAlpha
        '
        Me.nckDeptsAlpha.Location = New System.Drawing.Point(20, 15)
        Me.nckDeptsAlpha.Name = "nckDeptsAlpha"
        Me.nckDeptsAlpha.Size = New System.Drawing.Size(480, 25)
        Me.nckDeptsAlpha.TabIndex = 0
        '
        'NewLabel5
        '
        Me.NewLabel5.Location = New System.Drawing.Point(20, 48)
        Me.NewLabel5.Name = "NewLabel5"
        Me.NewLabel5.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel5.TabIndex = 1
        '
        'ncoSorting
        '
        Me.ncoSorting.Location = New System.Drawing.Point(20, 76)
        Me.ncoSorting.Name = "ncoSorting"
        Me.ncoSorting.Size = New System.Drawing.Size(260, 30)
        Me.ncoSorting.TabIndex = 2
        '
        'nckBreaksInsteadOfDepts
        '
        Me.nckBreaksInsteadOfDepts.Location = New System.Drawing.Point(20, 114)
        Me.nckBreaksInsteadOfDepts.Name = "nckBreaksInsteadOfDepts"
        Me.nckBreaksInsteadOfDepts.Size = New System.Drawing.Size(480, 25)
        Me.nckBreaksInsteadOfDepts.TabIndex = 3
        '
        'NewLabel6
        '
        Me.NewLabel6.Location = New System.Drawing.Point(20, 147)
        Me.NewLabel6.Name = "NewLabel6"
        Me.NewLabel6.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel6.TabIndex = 4
        '
        'ncoBreaks
        '
        Me.ncoBreaks.Location = New System.Drawing.Point(20, 175)
        Me.ncoBreaks.Name = "ncoBreaks"
        Me.ncoBreaks.Size = New System.Drawing.Size(260, 30)
        Me.ncoBreaks.TabIndex = 5
        '
        'nckPrintTotalHours
        '
        Me.nckPrintTotalHours.Location = New System.Drawing.Point(20, 213)
        Me.nckPrintTotalHours.Name = "nckPrintTotalHours"
        Me.nckPrintTotalHours.Size = New System.Drawing.Size(480, 25)
        Me.nckPrintTotalHours.TabIndex = 6
        '
        'nckNoPrintUnassigned
        '
        Me.nckNoPrintUnassigned.Location = New System.Drawing.Point(20, 246)
        Me.nckNoPrintUnassigned.Name = "nckNoPrintUnassigned"
        Me.nckNoPrintUnassigned.Size = New System.Drawing.Size(480, 25)
        Me.nckNoPrintUnassigned.TabIndex = 7
        '
        'nckDayByDay
        '
        Me.nckDayByDay.Location = New System.Drawing.Point(20, 279)
        Me.nckDayByDay.Name = "nckDayByDay"
        Me.nckDayByDay.Size = New System.Drawing.Size(480, 30)
        Me.nckDayByDay.TabIndex = 8
        '
        'nckDetailed
        '
        Me.nckDetailed.Location = New System.Drawing.Point(20, 317)
        Me.nckDetailed.Name = "nckDetailed"
        Me.nckDetailed.Size = New System.Drawing.Size(480, 25)
        Me.nckDetailed.TabIndex = 9
        '
        'nckPrintAllStaff
        '
        Me.nckPrintAllStaff.Location = New System.Drawing.Point(20, 350)
        Me.nckPrintAllStaff.Name = "nckPrintAllStaff"
        Me.nckPrintAllStaff.Size = New System.Drawing.Size(480, 25)
        Me.nckPrintAllStaff.TabIndex = 10
        '
        'nckAllDeptShifts
        '
        Me.nckAllDeptShifts.Location = New System.Drawing.Point(20, 383)
        Me.nckAllDeptShifts.Name = "nckAllDeptShifts"
        Me.nckAllDeptShifts.Size = New System.Drawing.Size(480, 25)
        Me.nckAllDeptShifts.TabIndex = 11
        '
        'nckDailyStaffCount
        '
        Me.nckDailyStaffCount.Location = New System.Drawing.Point(20, 416)
        Me.nckDailyStaffCount.Name = "nckDailyStaffCount"
        Me.nckDailyStaffCount.Size = New System.Drawing.Size(480, 25)
        Me.nckDailyStaffCount.TabIndex = 12
        '
        'nckAllowMultiDepts
        '
        Me.nckAllowMultiDepts.Location = New System.Drawing.Point(20, 449)
        Me.nckAllowMultiDepts.Name = "nckAllowMultiDepts"
        Me.nckAllowMultiDepts.Size = New System.Drawing.Size(480, 25)
        Me.nckAllowMultiDepts.TabIndex = 13
        '
        'nckPrintDailyNotes
        '
        Me.nckPrintDailyNotes.Location = New System.Drawing.Point(20, 482)
        Me.nckPrintDailyNotes.Name = "nckPrintDailyNotes"
        Me.nckPrintDailyNotes.Size = New System.Drawing.Size(480, 25)
        Me.nckPrintDailyNotes.TabIndex = 14
        '
        'nckOnlyPrintDaysWithShifts
        '
        Me.nckOnlyPrintDaysWithShifts.Location = New System.Drawing.Point(20, 515)
        Me.nckOnlyPrintDaysWithShifts.Name = "nckOnlyPrintDaysWithShifts"
        Me.nckOnlyPrintDaysWithShifts.Size = New System.Drawing.Size(480, 25)
        Me.nckOnlyPrintDaysWithShifts.TabIndex = 15
        '
        'nlpCompactRoster
        '
        Me.nlpCompactRoster.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpCompactRoster.AutoScroll = True
        Me.nlpCompactRoster.BackColor = System.Drawing.Color.White
        Me.nlpCompactRoster.Controls.Add(Me.NewLabel3)
        Me.nlpCompactRoster.Controls.Add(Me.ncoCompactColours)
        Me.nlpCompactRoster.Controls.Add(Me.nckCompactNames)
        Me.nlpCompactRoster.Controls.Add(Me.nckQualifications)
        Me.nlpCompactRoster.Controls.Add(Me.nckOnlyStartAndEnd)
        Me.nlpCompactRoster.Controls.Add(Me.NewLabel4)
        Me.nlpCompactRoster.Controls.Add(Me.ncoCompact)
        Me.nlpCompactRoster.Location = New System.Drawing.Point(6, 146)
        Me.nlpCompactRoster.Name = "nlpCompactRoster"
        Me.nlpCompactRoster.Size = New System.Drawing.Size(1008, 440)
        Me.nlpCompactRoster.TabIndex = 5
        '
        'NewLabel3
        '
        Me.NewLabel3.Location = New System.Drawing.Point(20, 15)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel3.TabIndex = 0
        '
        'ncoCompactColours
        '
        Me.ncoCompactColours.Location = New System.Drawing.Point(20, 43)
        Me.ncoCompactColours.Name = "ncoCompactColours"
        Me.ncoCompactColours.Size = New System.Drawing.Size(260, 30)
        Me.ncoCompactColours.TabIndex = 1
        '
        'nckCompactNames
        '
        Me.nckCompactNames.Location = New System.Drawing.Point(20, 81)
        Me.nckCompactNames.Name = "nckCompactNames"
        Me.nckCompactNames.Size = New System.Drawing.Size(480, 25)
        Me.nckCompactNames.TabIndex = 2
        '
        'nckQualifications
        '
        Me.nckQualifications.Location = New System.Drawing.Point(20, 114)
        Me.nckQualifications.Name = "nckQualifications"
        Me.nckQualifications.Size = New System.Drawing.Size(480, 25)
        Me.nckQualifications.TabIndex = 3
        '
        'nckOnlyStartAndEnd
        '
        Me.nckOnlyStartAndEnd.Location = New System.Drawing.Point(20, 147)
        Me.nckOnlyStartAndEnd.Name = "nckOnlyStartAndEnd"
        Me.nckOnlyStartAndEnd.Size = New System.Drawing.Size(480, 25)
        Me.nckOnlyStartAndEnd.TabIndex = 4
        '
        'NewLabel4
        '
        Me.NewLabel4.Location = New System.Drawing.Point(20, 180)
        Me.NewLabel4.Name = "NewLabel4"
        Me.NewLabel4.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel4.TabIndex = 5
        '
        'ncoCompact
        '
        Me.ncoCompact.Location = New System.Drawing.Point(20, 208)
        Me.ncoCompact.Name = "ncoCompact"
        Me.ncoCompact.Size = New System.Drawing.Size(260, 30)
        Me.ncoCompact.TabIndex = 6
        '
        'nlpHeadersFooters
        '
        Me.nlpHeadersFooters.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpHeadersFooters.AutoScroll = True
        Me.nlpHeadersFooters.BackColor = System.Drawing.Color.White
        Me.nlpHeadersFooters.Controls.Add(Me.nckCustomHeader)
        Me.nlpHeadersFooters.Controls.Add(Me.ntbCustomHeader)
        Me.nlpHeadersFooters.Controls.Add(Me.nckCustomFooter)
        Me.nlpHeadersFooters.Controls.Add(Me.ntbCustomFooter)
        Me.nlpHeadersFooters.Controls.Add(Me.nckCustomFooterByEmp)
        Me.nlpHeadersFooters.Controls.Add(Me.ntbCustomFooterByEmp)
        Me.nlpHeadersFooters.Location = New System.Drawing.Point(6, 146)
        Me.nlpHeadersFooters.Name = "nlpHeadersFooters"
        Me.nlpHeadersFooters.Size = New System.Drawing.Size(1008, 440)
        Me.nlpHeadersFooters.TabIndex = 6
        '
        'nckCustomHeader
        '
        Me.nckCustomHeader.Location = New System.Drawing.Point(20, 15)
        Me.nckCustomHeader.Name = "nckCustomHeader"
        Me.nckCustomHeader.Size = New System.Drawing.Size(480, 30)
        Me.nckCustomHeader.TabIndex = 0
        '
        'ntbCustomHeader
        '
        Me.ntbCustomHeader.Location = New System.Drawing.Point(20, 53)
        Me.ntbCustomHeader.Name = "ntbCustomHeader"
        Me.ntbCustomHeader.Size = New System.Drawing.Size(640, 60)
        Me.ntbCustomHeader.TabIndex = 1
        Me.ntbCustomHeader.Multiline = True
        '
        'nckCustomFooter
        '
        Me.nckCustomFooter.Location = New System.Drawing.Point(20, 121)
        Me.nckCustomFooter.Name = "nckCustomFooter"
        Me.nckCustomFooter.Size = New System.Drawing.Size(480, 30)
        Me.nckCustomFooter.TabIndex = 2
        '
        'ntbCustomFooter
        '
        Me.ntbCustomFooter.Location = New System.Drawing.Point(20, 159)
        Me.ntbCustomFooter.Name = "ntbCustomFooter"
        Me.ntbCustomFooter.Size = New System.Drawing.Size(640, 60)
        Me.ntbCustomFooter.TabIndex = 3
        Me.ntbCustomFooter.Multiline = True
        '
        'nckCustomFooterByEmp
        '
        Me.nckCustomFooterByEmp.Location = New System.Drawing.Point(20, 227)
        Me.nckCustomFooterByEmp.Name = "nckCustomFooterByEmp"
        Me.nckCustomFooterByEmp.Size = New System.Drawing.Size(480, 30)
        Me.nckCustomFooterByEmp.TabIndex = 4
        '
        'ntbCustomFooterByEmp
        '
        Me.ntbCustomFooterByEmp.Location = New System.Drawing.Point(20, 265)
        Me.ntbCustomFooterByEmp.Name = "ntbCustomFooterByEmp"
        Me.ntbCustomFooterByEmp.Size = New System.Drawing.Size(640, 60)
        Me.ntbCustomFooterByEmp.TabIndex = 5
        Me.ntbCustomFooterByEmp.Multiline = True
        '
        'nlpOther
        '
        Me.nlpOther.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpOther.AutoScroll = True
        Me.nlpOther.BackColor = System.Drawing.Color.White
        Me.nlpOther.Controls.Add(Me.nckRosterUntilClose)
        Me.nlpOther.Controls.Add(Me.nckMaxSplitMins)
        Me.nlpOther.Controls.Add(Me.nudMaxSplitMins)
        Me.nlpOther.Controls.Add(Me.nckExtendedNotes)
        Me.nlpOther.Controls.Add(Me.nckNotesPerDept)
        Me.nlpOther.Controls.Add(Me.nckRotations)
        Me.nlpOther.Controls.Add(Me.nudRotations)
        Me.nlpOther.Controls.Add(Me.nlbWeeks)
        Me.nlpOther.Controls.Add(Me.NewLabel1)
        Me.nlpOther.Controls.Add(Me.ndtRotations)
        Me.nlpOther.Controls.Add(Me.NewLabel2)
        Me.nlpOther.Controls.Add(Me.nckLeaveTemplate)
        Me.nlpOther.Controls.Add(Me.nudLeaveRotations)
        Me.nlpOther.Controls.Add(Me.nlbLeaveWeeks)
        Me.nlpOther.Controls.Add(Me.NewLabel8)
        Me.nlpOther.Controls.Add(Me.ndtLeaveBegin)
        Me.nlpOther.Controls.Add(Me.NewLabel9)
        Me.nlpOther.Controls.Add(Me.nckWarnUnassignedShift)
        Me.nlpOther.Controls.Add(Me.nchkAllowDailyNote)
        Me.nlpOther.Controls.Add(Me.nckEnableDefaultRoleForPH)
        Me.nlpOther.Controls.Add(Me.ncbDefaultPHRole)
        Me.nlpOther.Controls.Add(Me.nlblDefaultRoleWarning)
        Me.nlpOther.Controls.Add(Me.nlbpInfo)
        Me.nlpOther.Location = New System.Drawing.Point(6, 146)
        Me.nlpOther.Name = "nlpOther"
        Me.nlpOther.Size = New System.Drawing.Size(1008, 440)
        Me.nlpOther.TabIndex = 7
        '
        'nckRosterUntilClose
        '
        Me.nckRosterUntilClose.Location = New System.Drawing.Point(20, 15)
        Me.nckRosterUntilClose.Name = "nckRosterUntilClose"
        Me.nckRosterUntilClose.Size = New System.Drawing.Size(480, 25)
        Me.nckRosterUntilClose.TabIndex = 0
        '
        'nckMaxSplitMins
        '
        Me.nckMaxSplitMins.Location = New System.Drawing.Point(20, 48)
        Me.nckMaxSplitMins.Name = "nckMaxSplitMins"
        Me.nckMaxSplitMins.Size = New System.Drawing.Size(480, 30)
        Me.nckMaxSplitMins.TabIndex = 1
        '
        'nudMaxSplitMins
        '
        Me.nudMaxSplitMins.Location = New System.Drawing.Point(20, 86)
        Me.nudMaxSplitMins.Name = "nudMaxSplitMins"
        Me.nudMaxSplitMins.Size = New System.Drawing.Size(100, 30)
        Me.nudMaxSplitMins.TabIndex = 2
        '
        'nckExtendedNotes
        '
        Me.nckExtendedNotes.Location = New System.Drawing.Point(20, 124)
        Me.nckExtendedNotes.Name = "nckExtendedNotes"
        Me.nckExtendedNotes.Size = New System.Drawing.Size(480, 25)
        Me.nckExtendedNotes.TabIndex = 3
        '
        'nckNotesPerDept
        '
        Me.nckNotesPerDept.Location = New System.Drawing.Point(20, 157)
        Me.nckNotesPerDept.Name = "nckNotesPerDept"
        Me.nckNotesPerDept.Size = New System.Drawing.Size(480, 25)
        Me.nckNotesPerDept.TabIndex = 4
        '
        'nckRotations
        '
        Me.nckRotations.Location = New System.Drawing.Point(20, 190)
        Me.nckRotations.Name = "nckRotations"
        Me.nckRotations.Size = New System.Drawing.Size(480, 30)
        Me.nckRotations.TabIndex = 5
        '
        'nudRotations
        '
        Me.nudRotations.Location = New System.Drawing.Point(20, 228)
        Me.nudRotations.Name = "nudRotations"
        Me.nudRotations.Size = New System.Drawing.Size(100, 30)
        Me.nudRotations.TabIndex = 6
        '
        'nlbWeeks
        '
        Me.nlbWeeks.Location = New System.Drawing.Point(20, 266)
        Me.nlbWeeks.Name = "nlbWeeks"
        Me.nlbWeeks.Size = New System.Drawing.Size(480, 20)
        Me.nlbWeeks.TabIndex = 7
        '
        'NewLabel1
        '
        Me.NewLabel1.Location = New System.Drawing.Point(20, 294)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel1.TabIndex = 8
        '
        'ndtRotations
        '
        Me.ndtRotations.Location = New System.Drawing.Point(20, 322)
        Me.ndtRotations.Name = "ndtRotations"
        Me.ndtRotations.Size = New System.Drawing.Size(145, 33)
        Me.ndtRotations.TabIndex = 9
        '
        'NewLabel2
        '
        Me.NewLabel2.Location = New System.Drawing.Point(20, 363)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel2.TabIndex = 10
        '
        'nckLeaveTemplate
        '
        Me.nckLeaveTemplate.Location = New System.Drawing.Point(20, 391)
        Me.nckLeaveTemplate.Name = "nckLeaveTemplate"
        Me.nckLeaveTemplate.Size = New System.Drawing.Size(480, 30)
        Me.nckLeaveTemplate.TabIndex = 11
        '
        'nudLeaveRotations
        '
        Me.nudLeaveRotations.Location = New System.Drawing.Point(20, 429)
        Me.nudLeaveRotations.Name = "nudLeaveRotations"
        Me.nudLeaveRotations.Size = New System.Drawing.Size(100, 30)
        Me.nudLeaveRotations.TabIndex = 12
        '
        'nlbLeaveWeeks
        '
        Me.nlbLeaveWeeks.Location = New System.Drawing.Point(20, 467)
        Me.nlbLeaveWeeks.Name = "nlbLeaveWeeks"
        Me.nlbLeaveWeeks.Size = New System.Drawing.Size(480, 20)
        Me.nlbLeaveWeeks.TabIndex = 13
        '
        'NewLabel8
        '
        Me.NewLabel8.Location = New System.Drawing.Point(20, 495)
        Me.NewLabel8.Name = "NewLabel8"
        Me.NewLabel8.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel8.TabIndex = 14
        '
        'ndtLeaveBegin
        '
        Me.ndtLeaveBegin.Location = New System.Drawing.Point(20, 523)
        Me.ndtLeaveBegin.Name = "ndtLeaveBegin"
        Me.ndtLeaveBegin.Size = New System.Drawing.Size(145, 33)
        Me.ndtLeaveBegin.TabIndex = 15
        '
        'NewLabel9
        '
        Me.NewLabel9.Location = New System.Drawing.Point(20, 564)
        Me.NewLabel9.Name = "NewLabel9"
        Me.NewLabel9.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel9.TabIndex = 16
        '
        'nckWarnUnassignedShift
        '
        Me.nckWarnUnassignedShift.Location = New System.Drawing.Point(20, 592)
        Me.nckWarnUnassignedShift.Name = "nckWarnUnassignedShift"
        Me.nckWarnUnassignedShift.Size = New System.Drawing.Size(480, 25)
        Me.nckWarnUnassignedShift.TabIndex = 17
        '
        'nchkAllowDailyNote
        '
        Me.nchkAllowDailyNote.Location = New System.Drawing.Point(20, 625)
        Me.nchkAllowDailyNote.Name = "nchkAllowDailyNote"
        Me.nchkAllowDailyNote.Size = New System.Drawing.Size(480, 30)
        Me.nchkAllowDailyNote.TabIndex = 18
        '
        'nckEnableDefaultRoleForPH
        '
        Me.nckEnableDefaultRoleForPH.Location = New System.Drawing.Point(20, 663)
        Me.nckEnableDefaultRoleForPH.Name = "nckEnableDefaultRoleForPH"
        Me.nckEnableDefaultRoleForPH.Size = New System.Drawing.Size(480, 30)
        Me.nckEnableDefaultRoleForPH.TabIndex = 19
        '
        'ncbDefaultPHRole
        '
        Me.ncbDefaultPHRole.Location = New System.Drawing.Point(20, 701)
        Me.ncbDefaultPHRole.Name = "ncbDefaultPHRole"
        Me.ncbDefaultPHRole.Size = New System.Drawing.Size(260, 30)
        Me.ncbDefaultPHRole.TabIndex = 20
        '
        'nlblDefaultRoleWarning
        '
        Me.nlblDefaultRoleWarning.Location = New System.Drawing.Point(20, 739)
        Me.nlblDefaultRoleWarning.Name = "nlblDefaultRoleWarning"
        Me.nlblDefaultRoleWarning.Size = New System.Drawing.Size(480, 20)
        Me.nlblDefaultRoleWarning.TabIndex = 21
        '
        'nlbpInfo
        '
        Me.nlbpInfo.Location = New System.Drawing.Point(20, 767)
        Me.nlbpInfo.Name = "nlbpInfo"
        Me.nlbpInfo.Size = New System.Drawing.Size(480, 20)
        Me.nlbpInfo.TabIndex = 22
        '
        'nlpShiftchangeConfirmation
        '
        Me.nlpShiftchangeConfirmation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpShiftchangeConfirmation.AutoScroll = True
        Me.nlpShiftchangeConfirmation.BackColor = System.Drawing.Color.White
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.nchkPubChangesEnabled)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.nchkFirstPubasChange)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.nchkCompareLveTpl)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.nchkRequireConfirm)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.NewLabel11)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.ntxtSCSiteEmail)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.NewLabel10)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.NewLabel13)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.ntxtSCSiteEmailPush)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.nchkSendEmailOrPush)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.nchkSCUseDeptsEmail)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.SCShiftChangeMain)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.nchkUseFooter)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.txtPubChangeFoot)
        Me.nlpShiftchangeConfirmation.Controls.Add(Me.nchkSelectAllPayGroups)
        Me.nlpShiftchangeConfirmation.Location = New System.Drawing.Point(6, 146)
        Me.nlpShiftchangeConfirmation.Name = "nlpShiftchangeConfirmation"
        Me.nlpShiftchangeConfirmation.Size = New System.Drawing.Size(1008, 440)
        Me.nlpShiftchangeConfirmation.TabIndex = 8
        '
        'nchkPubChangesEnabled
        '
        Me.nchkPubChangesEnabled.Location = New System.Drawing.Point(20, 15)
        Me.nchkPubChangesEnabled.Name = "nchkPubChangesEnabled"
        Me.nchkPubChangesEnabled.Size = New System.Drawing.Size(480, 30)
        Me.nchkPubChangesEnabled.TabIndex = 0
        '
        'nchkFirstPubasChange
        '
        Me.nchkFirstPubasChange.Location = New System.Drawing.Point(20, 53)
        Me.nchkFirstPubasChange.Name = "nchkFirstPubasChange"
        Me.nchkFirstPubasChange.Size = New System.Drawing.Size(480, 25)
        Me.nchkFirstPubasChange.TabIndex = 1
        '
        'nchkCompareLveTpl
        '
        Me.nchkCompareLveTpl.Location = New System.Drawing.Point(20, 86)
        Me.nchkCompareLveTpl.Name = "nchkCompareLveTpl"
        Me.nchkCompareLveTpl.Size = New System.Drawing.Size(480, 25)
        Me.nchkCompareLveTpl.TabIndex = 2
        '
        'nchkRequireConfirm
        '
        Me.nchkRequireConfirm.Location = New System.Drawing.Point(20, 119)
        Me.nchkRequireConfirm.Name = "nchkRequireConfirm"
        Me.nchkRequireConfirm.Size = New System.Drawing.Size(480, 30)
        Me.nchkRequireConfirm.TabIndex = 3
        '
        'NewLabel11
        '
        Me.NewLabel11.Location = New System.Drawing.Point(20, 157)
        Me.NewLabel11.Name = "NewLabel11"
        Me.NewLabel11.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel11.TabIndex = 4
        '
        'ntxtSCSiteEmail
        '
        Me.ntxtSCSiteEmail.Location = New System.Drawing.Point(20, 185)
        Me.ntxtSCSiteEmail.Name = "ntxtSCSiteEmail"
        Me.ntxtSCSiteEmail.Size = New System.Drawing.Size(400, 30)
        Me.ntxtSCSiteEmail.TabIndex = 5
        '
        'NewLabel10
        '
        Me.NewLabel10.Location = New System.Drawing.Point(20, 223)
        Me.NewLabel10.Name = "NewLabel10"
        Me.NewLabel10.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel10.TabIndex = 6
        '
        'NewLabel13
        '
        Me.NewLabel13.Location = New System.Drawing.Point(20, 251)
        Me.NewLabel13.Name = "NewLabel13"
        Me.NewLabel13.Size = New System.Drawing.Size(480, 20)
        Me.NewLabel13.TabIndex = 7
        '
        'ntxtSCSiteEmailPush
        '
        Me.ntxtSCSiteEmailPush.Location = New System.Drawing.Point(20, 279)
        Me.ntxtSCSiteEmailPush.Name = "ntxtSCSiteEmailPush"
        Me.ntxtSCSiteEmailPush.Size = New System.Drawing.Size(400, 30)
        Me.ntxtSCSiteEmailPush.TabIndex = 8
        '
        'nchkSendEmailOrPush
        '
        Me.nchkSendEmailOrPush.Location = New System.Drawing.Point(20, 317)
        Me.nchkSendEmailOrPush.Name = "nchkSendEmailOrPush"
        Me.nchkSendEmailOrPush.Size = New System.Drawing.Size(480, 30)
        Me.nchkSendEmailOrPush.TabIndex = 9
        '
        'nchkSCUseDeptsEmail
        '
        Me.nchkSCUseDeptsEmail.Location = New System.Drawing.Point(20, 355)
        Me.nchkSCUseDeptsEmail.Name = "nchkSCUseDeptsEmail"
        Me.nchkSCUseDeptsEmail.Size = New System.Drawing.Size(480, 30)
        Me.nchkSCUseDeptsEmail.TabIndex = 10
        '
        'SCShiftChangeMain
        '
        Me.SCShiftChangeMain.Location = New System.Drawing.Point(20, 393)
        Me.SCShiftChangeMain.Name = "SCShiftChangeMain"
        Me.SCShiftChangeMain.Size = New System.Drawing.Size(940, 220)
        Me.SCShiftChangeMain.TabIndex = 11
        '
        'nchkUseFooter
        '
        Me.nchkUseFooter.Location = New System.Drawing.Point(20, 621)
        Me.nchkUseFooter.Name = "nchkUseFooter"
        Me.nchkUseFooter.Size = New System.Drawing.Size(480, 30)
        Me.nchkUseFooter.TabIndex = 12
        '
        'txtPubChangeFoot
        '
        Me.txtPubChangeFoot.Location = New System.Drawing.Point(20, 659)
        Me.txtPubChangeFoot.Name = "txtPubChangeFoot"
        Me.txtPubChangeFoot.Size = New System.Drawing.Size(640, 60)
        Me.txtPubChangeFoot.TabIndex = 13
        Me.txtPubChangeFoot.Multiline = True
        '
        'nchkSelectAllPayGroups
        '
        Me.nchkSelectAllPayGroups.Location = New System.Drawing.Point(20, 727)
        Me.nchkSelectAllPayGroups.Name = "nchkSelectAllPayGroups"
        Me.nchkSelectAllPayGroups.Size = New System.Drawing.Size(480, 25)
        Me.nchkSelectAllPayGroups.TabIndex = 14
        '
        'SCShiftChangeMain
        '
        Me.SCShiftChangeMain.Panel1.Controls.Add(Me.grdSCDeptEmails)
        Me.SCShiftChangeMain.Panel2.Controls.Add(Me.lvPaygroups)
        Me.SCShiftChangeMain.Panel2.Controls.Add(Me.scHiftChangeSub)
        Me.SCShiftChangeMain.Panel2.Controls.Add(Me.Panel1)
        '
        'grdSCDeptEmails
        '
        Me.grdSCDeptEmails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSCDeptEmails.Name = "grdSCDeptEmails"
        '
        'lvPaygroups
        '
        Me.lvPaygroups.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPaygroups.Name = "lvPaygroups"
        Me.lvPaygroups.CheckBoxes = True
        Me.lvPaygroups.View = System.Windows.Forms.View.List
        '
        'scHiftChangeSub
        '
        Me.scHiftChangeSub.Name = "scHiftChangeSub"
        Me.scHiftChangeSub.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Visible = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.Location = New System.Drawing.Point(770, 596)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 9
        Me.nbtCancel.Text = "Cancel"
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.Location = New System.Drawing.Point(896, 596)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 10
        Me.nbtDone.Text = "Done"
        '
        'frmNewLookSettingsRoster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1020, 640)
        Me.Controls.Add(Me.nlpShiftchangeConfirmation)
        Me.Controls.Add(Me.nlpOther)
        Me.Controls.Add(Me.nlpHeadersFooters)
        Me.Controls.Add(Me.nlpCompactRoster)
        Me.Controls.Add(Me.nlpRoster)
        Me.Controls.Add(Me.nlpBudgeting)
        Me.Controls.Add(Me.nlpPublishing)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nssMain)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmNewLookSettingsRoster"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nckRosterUntilClose As NewCheckBox
    Friend WithEvents nckPcntLoading As NewGroupCheck
    Friend WithEvents nudPcntLoading As NewNumericUpDown
    Friend WithEvents nckSpreadAmount As NewGroupCheck
    Friend WithEvents nudSpreadAmount As NewNumericUpDown
    Friend WithEvents nckMaxSplitMins As NewGroupCheck
    Friend WithEvents nudMaxSplitMins As NewNumericUpDown
    Friend WithEvents nckExtendedNotes As NewCheckBox
    Friend WithEvents nckNotesPerDept As NewCheckBox
    Friend WithEvents nckExcludeUnrosteredSalaried As NewCheckBox
    Friend WithEvents nckEmailChanges As NewGroupCheck
    Friend WithEvents ntbEmailChanges As NewTextBox
    Friend WithEvents nckRotations As NewGroupCheck
    Friend WithEvents nudRotations As NewNumericUpDown
    Friend WithEvents nlbWeeks As NewLabel
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents ndtRotations As NewDateTimePicker
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents ncoPublishRosters As NewCombo
    Friend WithEvents nckPublishRosters As NewGroupCheck
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents nlpPublishing As System.Windows.Forms.Panel
    Friend WithEvents nlpOther As System.Windows.Forms.Panel
    Friend WithEvents nckMessage As NewGroupCheck
    Friend WithEvents ntbMessage As NewTextBox
    Friend WithEvents nlpBudgeting As System.Windows.Forms.Panel
    Friend WithEvents nckReadReceipt As NewCheckBox
    Friend WithEvents nlpHeadersFooters As System.Windows.Forms.Panel
    Friend WithEvents nckCustomFooterByEmp As NewGroupCheck
    Friend WithEvents ntbCustomFooterByEmp As NewTextBox
    Friend WithEvents nckCustomFooter As NewGroupCheck
    Friend WithEvents ntbCustomFooter As NewTextBox
    Friend WithEvents nckCustomHeader As NewGroupCheck
    Friend WithEvents ntbCustomHeader As NewTextBox
    Friend WithEvents nlpCompactRoster As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents ncoCompactColours As NewCombo
    Friend WithEvents nckCompactNames As NewCheckBox
    Friend WithEvents nckQualifications As NewCheckBox
    Friend WithEvents nckOnlyStartAndEnd As NewCheckBox
    Friend WithEvents NewLabel4 As NewLabel
    Friend WithEvents ncoCompact As NewCombo
    Friend WithEvents nlpRoster As System.Windows.Forms.Panel
    Friend WithEvents nckDeptsAlpha As NewCheckBox
    Friend WithEvents NewLabel5 As NewLabel
    Friend WithEvents ncoSorting As NewCombo
    Friend WithEvents nckBreaksInsteadOfDepts As NewCheckBox
    Friend WithEvents NewLabel6 As NewLabel
    Friend WithEvents ncoBreaks As NewCombo
    Friend WithEvents nckPrintTotalHours As NewCheckBox
    Friend WithEvents nckNoPrintUnassigned As NewCheckBox
    Friend WithEvents nckDayByDay As NewGroupCheck
    Friend WithEvents nckDetailed As NewCheckBox
    Friend WithEvents nckPrintAllStaff As NewCheckBox
    Friend WithEvents nckAllDeptShifts As NewCheckBox
    Friend WithEvents nckDailyStaffCount As NewCheckBox
    Friend WithEvents nckAllowMultiDepts As NewCheckBox
    Friend WithEvents NewLabel7 As NewLabel
    Friend WithEvents ntbCC As NewTextBox
    Friend WithEvents nlchkRePublishOptional As NewCheckBox
    Friend WithEvents nckSetBudget As NewGroupCheck
    Friend WithEvents nckBudgetCheckByDepartment As NewCheckBox
    Friend WithEvents nlchkUseLiveRosterOnPortal As NewCheckBox
    Friend WithEvents nckLeaveTemplate As NewGroupCheck
    Friend WithEvents ndtLeaveBegin As NewDateTimePicker
    Friend WithEvents nudLeaveRotations As NewNumericUpDown
    Friend WithEvents NewLabel8 As NewLabel
    Friend WithEvents NewLabel9 As NewLabel
    Friend WithEvents nlbLeaveWeeks As NewLabel
    Friend WithEvents nlbpInfo As NewLabel
    Friend WithEvents nckWarnUnassignedShift As NewCheckBox
    Friend WithEvents nlpShiftchangeConfirmation As System.Windows.Forms.Panel
    Friend WithEvents nchkPubChangesEnabled As NewGroupCheck
    Friend WithEvents nchkFirstPubasChange As NewCheckBox
    Friend WithEvents nchkRequireConfirm As NewGroupCheck
    Friend WithEvents NewLabel11 As NewLabel
    Friend WithEvents ntxtSCSiteEmail As NewTextBox
    Friend WithEvents NewLabel10 As NewLabel
    Friend WithEvents SCShiftChangeMain As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel13 As NewLabel
    Friend WithEvents ntxtSCSiteEmailPush As NewTextBox
    Friend WithEvents nchkSendEmailOrPush As NewGroupCheck
    Friend WithEvents scHiftChangeSub As System.Windows.Forms.SplitContainer
    Friend WithEvents nchkSCUseDeptsEmail As NewGroupCheck
    Friend WithEvents grdSCDeptEmails As NewFlexGrid
    Friend WithEvents lvPaygroups As System.Windows.Forms.ListView
    Friend WithEvents nchkUseFooter As NewGroupCheck
    Friend WithEvents txtPubChangeFoot As NewTextBox
    Friend WithEvents nchkSelectAllPayGroups As NewCheckBox
    Friend WithEvents nchkAllowDailyNote As NewGroupCheck
    Friend WithEvents nckPrintDailyNotes As NewCheckBox
    Friend WithEvents nchkCompareLveTpl As NewCheckBox
    Friend WithEvents nckEnableDefaultRoleForPH As NewGroupCheck
    Friend WithEvents nlblDefaultRoleWarning As NewLabel
    Friend WithEvents ncbDefaultPHRole As NewCombo
    Friend WithEvents nckOnlyPrintDaysWithShifts As NewCheckBox

    Private _userSettings As ObsaTo.Core.UserSettings
    Private _portalSettings As ObsaTo.Core.UserSettings
End Class
End Namespace
