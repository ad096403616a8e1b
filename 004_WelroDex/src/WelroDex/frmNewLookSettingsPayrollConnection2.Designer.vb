Namespace WelroDex
Partial Class frmNewLookSettingsPayrollConnection
    Inherits WelroDex.frmSettingsDB

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsPayrollConnection))
        Me.NewTitleBar1 = New NewTitleBar()
        Me.nbtDone = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.nssMain = New Global.ClientControls.ButtonListPanel()
        Me.nlpCredentials = New System.Windows.Forms.Panel()
        Me.nbtUnlinkAPI = New NewButton()
        Me.nckManualAuth = New NewGroupCheck()
        Me.nlchkFullManualAuth = New NewCheckBox()
        Me.nckPromptForCredentials = New NewCheckBox()
        Me.nbtRegFix = New NewButton()
        Me.nlpMYOBNew = New System.Windows.Forms.Panel()
        Me.nlchkStoreCredentialsGlobally = New NewCheckBox()
        Me.nckMYOBHosted = New NewGroupCheck()
        Me.ntbMYOBHosted = New NewTextBox()
        Me.ntbPassword = New NewTextBox()
        Me.ntbUserID = New NewTextBox()
        Me.ntbMyMYOBPassword = New NewTextBox()
        Me.ntbMyMYOBEmail = New NewTextBox()
        Me.nlbPassword = New NewLabel()
        Me.nlbUserID = New NewLabel()
        Me.nlbMyMYOBPassword = New NewLabel()
        Me.nlbMyMYOBEmail = New NewLabel()
        Me.nlpMYOBLegacy = New System.Windows.Forms.Panel()
        Me.nraPlus = New NewRadioButton()
        Me.ncoDriver = New NewCombo()
        Me.nraEnterprise = New NewRadioButton()
        Me.nlbDriver = New NewLabel()
        Me.ncoConnectType = New NewCombo()
        Me.nraPremier = New NewRadioButton()
        Me.nlbConnectType = New NewLabel()
        Me.nlpOptions = New System.Windows.Forms.Panel()
        Me.nckSplitTimesheetBatches = New NewGroupCheck()
        Me.nudSplitTimesheetBatches = New NewNumericUpDown()
        Me.nckEnableSuppliers = New NewCheckBox()
        Me.nckEnableServiceItems = New NewCheckBox()
        Me.nckMYOBTimeout = New NewGroupCheck()
        Me.nudMYOBTimeout = New NewNumericUpDown()
        Me.nraCheckRates = New NewGroupOption()
        Me.nckNoNegOne = New NewCheckBox()
        Me.nraNoRateUpdate = New NewGroupOption()
        Me.nraUpdateRates = New NewGroupOption()
        Me.nckJobCosting = New NewGroupCheck()
        Me.ncbJobType = New NewCombo()
        Me.ncklByRole = New NewCheckBox()
        Me.nckByDepartment = New NewCheckBox()
        Me.nraByRole = New NewRadioButton()
        Me.nraByDept = New NewRadioButton()
        Me.ntbDefaultTrack = New NewTextBox()
        Me.nlbDefaultTrack = New NewLabel()
        Me.ncoMarkAs = New NewCombo()
        Me.nlbMarkAs = New NewLabel()
        Me.nckAllocStartPeriod = New NewCheckBox()
        Me.nckProcessOneAtATime = New NewCheckBox()
        Me.nlpCompanyFiles = New System.Windows.Forms.Panel()
        Me.nbtEdit = New NewButton()
        Me.nlvCoFiles = New NewListView()
        Me.nbtColumnOrder = New NewButton()
        Me.grpStores.SuspendLayout()
        Me.grpSynch.SuspendLayout()
        Me.radOnlyCheckHourly.SuspendLayout()
        Me.pnlCredentials.SuspendLayout()
        Me.chkMYOBIP.SuspendLayout()
        Me.chkMaxTimeoutMYOB.SuspendLayout()
        CType(Me.updMaxTimeoutMYOB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.chkJobCosting.SuspendLayout()
        Me.chkSplitTimesheetBatches.SuspendLayout()
        CType(Me.updSplitTimesheetBatches, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlpCredentials.SuspendLayout()
        Me.nckManualAuth.SuspendLayout()
        Me.nlpMYOBNew.SuspendLayout()
        Me.nckMYOBHosted.SuspendLayout()
        Me.nlpMYOBLegacy.SuspendLayout()
        Me.nlpOptions.SuspendLayout()
        Me.nckSplitTimesheetBatches.SuspendLayout()
        CType(Me.nudSplitTimesheetBatches, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nckMYOBTimeout.SuspendLayout()
        CType(Me.nudMYOBTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nraCheckRates.SuspendLayout()
        Me.nckJobCosting.SuspendLayout()
        Me.nlpCompanyFiles.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New Point(100, 100)
        Me.btnCancel.Size = New Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New Point(100, 100)
        Me.btnOK.Size = New Size(10, 10)
        Me.btnOK.Visible = False
        '
        'btnMappings
        '
        Me.btnMappings.Location = New Point(100, 100)
        Me.btnMappings.Size = New Size(10, 10)
        Me.btnMappings.Visible = False
        '
        'grpStores
        '
        Me.grpStores.Location = New Point(100, 100)
        Me.grpStores.Size = New Size(10, 10)
        Me.grpStores.Visible = False
        '
        'grpSynch
        '
        Me.grpSynch.Location = New Point(100, 100)
        Me.grpSynch.Size = New Size(10, 10)
        Me.grpSynch.Visible = False
        '
        'chkAllocMYOBStartPeriod
        '
        Me.chkAllocMYOBStartPeriod.Location = New Point(100, 100)
        Me.chkAllocMYOBStartPeriod.Visible = False
        '
        'radOnlyCheckHourly
        '
        Me.radOnlyCheckHourly.Controls.SetChildIndex(Me.chkNoNegOne, 0)
        '
        'pnlCredentials
        '
        Me.pnlCredentials.Location = New Point(100, 100)
        Me.pnlCredentials.Size = New Size(10, 10)
        '
        'btnTranslate
        '
        Me.btnTranslate.Location = New Point(100, 100)
        Me.btnTranslate.Size = New Size(10, 10)
        '
        'lblDefaultTrack
        '
        Me.lblDefaultTrack.Location = New Point(100, 100)
        '
        'txtDefaultTrack
        '
        Me.txtDefaultTrack.Location = New Point(100, 100)
        Me.txtDefaultTrack.Size = New Size(10, 20)
        '
        'chkMYOBIP
        '
        Me.chkMYOBIP.Controls.SetChildIndex(Me.txtMYOBIP, 0)
        '
        'chkMaxTimeoutMYOB
        '
        Me.chkMaxTimeoutMYOB.Location = New Point(100, 100)
        Me.chkMaxTimeoutMYOB.Size = New Size(10, 10)
        Me.chkMaxTimeoutMYOB.Controls.SetChildIndex(Me.updMaxTimeoutMYOB, 0)
        Me.chkMaxTimeoutMYOB.Controls.SetChildIndex(Me.lblSecondsBeforeTimeout, 0)
        '
        'chkJobCosting
        '
        Me.chkJobCosting.Location = New Point(100, 100)
        Me.chkJobCosting.Size = New Size(10, 10)
        Me.chkJobCosting.Controls.SetChildIndex(Me.cboJobType, 0)
        Me.chkJobCosting.Controls.SetChildIndex(Me.radByDepartment, 0)
        Me.chkJobCosting.Controls.SetChildIndex(Me.radByRole, 0)
        '
        'cbTimesheetStatus
        '
        Me.cbTimesheetStatus.Location = New Point(100, 100)
        Me.cbTimesheetStatus.Size = New Size(10, 21)
        '
        'lblTimesheetStatus
        '
        Me.lblTimesheetStatus.Location = New Point(100, 100)
        '
        'btnTimesheetColOrder
        '
        Me.btnTimesheetColOrder.Location = New Point(100, 100)
        Me.btnTimesheetColOrder.Size = New Size(10, 10)
        '
        'chkSplitTimesheetBatches
        '
        Me.chkSplitTimesheetBatches.Controls.SetChildIndex(Me.updSplitTimesheetBatches, 0)
        Me.chkSplitTimesheetBatches.Controls.SetChildIndex(Me.Label1, 0)
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = Color.White
        Me.NewTitleBar1.ButtonHoverBackground = Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = Color.DarkGray
        Me.NewTitleBar1.Dock = DockStyle.Top
        Me.NewTitleBar1.HighlightColor = Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(Global.StringTable.StringTable.GetMessageText(443266)), Image)
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New Point(3, 3)
        Me.NewTitleBar1.Name = Global.StringTable.StringTable.GetMessageText(443304)
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New Size(1018, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = CStr(ResolveString(932670))
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = FlatStyle.Flat
        Me.nbtDone.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New Point(886, 675)
        Me.nbtDone.Name = CStr(ResolveString(634210))
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = Color.Transparent
        Me.nbtDone.Size = New Size(115, 33)
        Me.nbtDone.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = CStr(ResolveString(228930))
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = FlatStyle.Flat
        Me.nbtCancel.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New Point(756, 675)
        Me.nbtCancel.Name = Global.StringTable.StringTable.GetMessageText(634660)
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = Color.Transparent
        Me.nbtCancel.Size = New Size(115, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = CStr(ResolveString(35348))
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nssMain
        '
        Me.nssMain.Enabled = False
        Me.nssMain.BackColor = Color.White
        Me.nssMain.SetGapSize(3)
        Me.nssMain.SetButtonWidthValue(160)
        Me.nssMain.Font = New Font(Global.StringTable.StringTable.GetMessageText(213860), 9.749999!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        Me.nssMain.SetSearchText(Nothing)
        Me.nssMain.Items = CType(resources.GetObject(CStr(ResolveString(856690))), List(Of String))
        Me.nssMain.Location = New Point(7, 106)
        Me.nssMain.Margin = New Padding(4)
        Me.nssMain.MaximumSize = New Size(3840, 40)
        Me.nssMain.MinimumSize = New Size(375, 40)
        Me.nssMain.Name = Global.StringTable.StringTable.GetMessageText(856720)
        Me.nssMain.SetFontSize(9.749999!)
        Me.nssMain.SetButtonWidth(160)
        Me.nssMain.SelectedIndex = 0
        Me.nssMain.Size = New Size(835, 40)
        Me.nssMain.TabIndex = 154
        '
        'nlpCredentials
        '
        Me.nlpCredentials.Controls.Add(Me.nbtUnlinkAPI)
        Me.nlpCredentials.Controls.Add(Me.nckManualAuth)
        Me.nlpCredentials.Controls.Add(Me.nckPromptForCredentials)
        Me.nlpCredentials.Controls.Add(Me.nbtRegFix)
        Me.nlpCredentials.Controls.Add(Me.nlpMYOBNew)
        Me.nlpCredentials.Controls.Add(Me.nlpMYOBLegacy)
        Me.nlpCredentials.Location = New Point(6, 154)
        Me.nlpCredentials.Name = Global.StringTable.StringTable.GetMessageText(932728)
        Me.nlpCredentials.Size = New Size(1012, 497)
        Me.nlpCredentials.TabIndex = 155
        '
        'nbtUnlinkAPI
        '
        Me.nbtUnlinkAPI.FlatAppearance.BorderSize = 0
        Me.nbtUnlinkAPI.FlatStyle = FlatStyle.Flat
        Me.nbtUnlinkAPI.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nbtUnlinkAPI.Highlight = False
        Me.nbtUnlinkAPI.InvertBorder = False
        Me.nbtUnlinkAPI.Location = New Point(467, 449)
        Me.nbtUnlinkAPI.Name = Global.StringTable.StringTable.GetMessageText(932760)
        Me.nbtUnlinkAPI.OverrideButtonColours = False
        Me.nbtUnlinkAPI.OverrideInactiveTextColour = Color.Transparent
        Me.nbtUnlinkAPI.Size = New Size(153, 33)
        Me.nbtUnlinkAPI.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtUnlinkAPI.TabIndex = 191
        Me.nbtUnlinkAPI.Text = CStr(ResolveString(932788))
        Me.nbtUnlinkAPI.UseVisualStyleBackColor = False
        Me.nbtUnlinkAPI.VeryRound = False
        Me.nbtUnlinkAPI.Visible = False
        '
        'nckManualAuth
        '
        Me.nckManualAuth.Controls.Add(Me.nlchkFullManualAuth)
        Me.nckManualAuth.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nckManualAuth.HideContainer = False
        Me.nckManualAuth.Location = New Point(467, 57)
        Me.nckManualAuth.Margin = New Padding(4)
        Me.nckManualAuth.Name = Global.StringTable.StringTable.GetMessageText(932834)
        Me.nckManualAuth.Size = New Size(493, 76)
        Me.nckManualAuth.TabIndex = 190
        Me.nckManualAuth.Text = CStr(ResolveString(932864))
        '
        'nlchkFullManualAuth
        '
        Me.nlchkFullManualAuth.AutoSize = True
        Me.nlchkFullManualAuth.BackColor = Color.Transparent
        Me.nlchkFullManualAuth.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nlchkFullManualAuth.ForeColor = Color.Transparent
        Me.nlchkFullManualAuth.Highlight = False
        Me.nlchkFullManualAuth.Location = New Point(40, 32)
        Me.nlchkFullManualAuth.Name = CStr(ResolveString(932958))
        Me.nlchkFullManualAuth.Padding = New Padding(15, 0, 0, 0)
        Me.nlchkFullManualAuth.Size = New Size(251, 33)
        Me.nlchkFullManualAuth.TabIndex = 189
        Me.nlchkFullManualAuth.Text = CStr(ResolveString(385856))
        Me.nlchkFullManualAuth.UseVisualStyleBackColor = False
        Me.nlchkFullManualAuth.Visible = False
        '
        'nckPromptForCredentials
        '
        Me.nckPromptForCredentials.AutoSize = True
        Me.nckPromptForCredentials.BackColor = Color.Transparent
        Me.nckPromptForCredentials.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nckPromptForCredentials.ForeColor = Color.Transparent
        Me.nckPromptForCredentials.Highlight = False
        Me.nckPromptForCredentials.Location = New Point(467, 17)
        Me.nckPromptForCredentials.Name = Global.StringTable.StringTable.GetMessageText(933000)
        Me.nckPromptForCredentials.Padding = New Padding(15, 0, 0, 0)
        Me.nckPromptForCredentials.Size = New Size(320, 33)
        Me.nckPromptForCredentials.TabIndex = 0
        Me.nckPromptForCredentials.Text = CStr(ResolveString(933050))
        Me.nckPromptForCredentials.UseVisualStyleBackColor = False
        '
        'nbtRegFix
        '
        Me.nbtRegFix.FlatAppearance.BorderSize = 0
        Me.nbtRegFix.FlatStyle = FlatStyle.Flat
        Me.nbtRegFix.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nbtRegFix.Highlight = False
        Me.nbtRegFix.InvertBorder = False
        Me.nbtRegFix.Location = New Point(479, 151)
        Me.nbtRegFix.Name = CStr(ResolveString(933132))
        Me.nbtRegFix.OverrideButtonColours = False
        Me.nbtRegFix.OverrideInactiveTextColour = Color.Transparent
        Me.nbtRegFix.Size = New Size(153, 33)
        Me.nbtRegFix.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtRegFix.TabIndex = 187
        Me.nbtRegFix.Text = Global.StringTable.StringTable.GetMessageText(933154)
        Me.nbtRegFix.UseVisualStyleBackColor = False
        Me.nbtRegFix.VeryRound = False
        Me.nbtRegFix.Visible = False
        '
        'nlpMYOBNew
        '
        Me.nlpMYOBNew.BackColor = Color.White
        Me.nlpMYOBNew.Controls.Add(Me.nlchkStoreCredentialsGlobally)
        Me.nlpMYOBNew.Controls.Add(Me.nckMYOBHosted)
        Me.nlpMYOBNew.Controls.Add(Me.ntbPassword)
        Me.nlpMYOBNew.Controls.Add(Me.ntbUserID)
        Me.nlpMYOBNew.Controls.Add(Me.ntbMyMYOBPassword)
        Me.nlpMYOBNew.Controls.Add(Me.ntbMyMYOBEmail)
        Me.nlpMYOBNew.Controls.Add(Me.nlbPassword)
        Me.nlpMYOBNew.Controls.Add(Me.nlbUserID)
        Me.nlpMYOBNew.Controls.Add(Me.nlbMyMYOBPassword)
        Me.nlpMYOBNew.Controls.Add(Me.nlbMyMYOBEmail)
        Me.nlpMYOBNew.Location = New Point(3, 13)
        Me.nlpMYOBNew.Name = CStr(ResolveString(933206))
        Me.nlpMYOBNew.Size = New Size(427, 469)
        Me.nlpMYOBNew.TabIndex = 188
        '
        'nlchkStoreCredentialsGlobally
        '
        Me.nlchkStoreCredentialsGlobally.AutoSize = True
        Me.nlchkStoreCredentialsGlobally.BackColor = Color.Transparent
        Me.nlchkStoreCredentialsGlobally.Checked = True
        Me.nlchkStoreCredentialsGlobally.CheckState = CheckState.Checked
        Me.nlchkStoreCredentialsGlobally.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nlchkStoreCredentialsGlobally.ForeColor = Color.Transparent
        Me.nlchkStoreCredentialsGlobally.Highlight = False
        Me.nlchkStoreCredentialsGlobally.Location = New Point(13, 18)
        Me.nlchkStoreCredentialsGlobally.Name = CStr(ResolveString(933230))
        Me.nlchkStoreCredentialsGlobally.Padding = New Padding(15, 0, 0, 0)
        Me.nlchkStoreCredentialsGlobally.Size = New Size(222, 33)
        Me.nlchkStoreCredentialsGlobally.TabIndex = 183
        Me.nlchkStoreCredentialsGlobally.Text = CStr(ResolveString(385680))
        Me.nlchkStoreCredentialsGlobally.UseVisualStyleBackColor = False
        Me.nlchkStoreCredentialsGlobally.Visible = False
        '
        'nckMYOBHosted
        '
        Me.nckMYOBHosted.Controls.Add(Me.ntbMYOBHosted)
        Me.nckMYOBHosted.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nckMYOBHosted.HideContainer = False
        Me.nckMYOBHosted.Location = New Point(8, 382)
        Me.nckMYOBHosted.Margin = New Padding(4)
        Me.nckMYOBHosted.Name = CStr(ResolveString(933292))
        Me.nckMYOBHosted.Size = New Size(385, 33)
        Me.nckMYOBHosted.TabIndex = 182
        Me.nckMYOBHosted.Text = Global.StringTable.StringTable.GetMessageText(933322)
        Me.nckMYOBHosted.Visible = False
        '
        'ntbMYOBHosted
        '
        Me.ntbMYOBHosted.BorderStyle = BorderStyle.None
        Me.ntbMYOBHosted.EditMaskActual = Nothing
        Me.ntbMYOBHosted.EnableScrollBar = False
        Me.ntbMYOBHosted.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.ntbMYOBHosted.HintText = ""
        Me.ntbMYOBHosted.Location = New Point(233, 0)
        Me.ntbMYOBHosted.Multiline = True
        Me.ntbMYOBHosted.MultilineNewLook = False
        Me.ntbMYOBHosted.Name = Global.StringTable.StringTable.GetMessageText(933376)
        Me.ntbMYOBHosted.ReadOnly = True
        Me.ntbMYOBHosted.ReadOnlyNewLook = False
        Me.ntbMYOBHosted.Size = New Size(141, 33)
        Me.ntbMYOBHosted.TabIndex = 181
        Me.ntbMYOBHosted.TabStop = False
        Me.ntbMYOBHosted.Text = Global.StringTable.StringTable.GetMessageText(261492)
        Me.ntbMYOBHosted.UsePasswordChar = False
        '
        'ntbPassword
        '
        Me.ntbPassword.BorderStyle = BorderStyle.None
        Me.ntbPassword.EditMaskActual = Nothing
        Me.ntbPassword.EnableScrollBar = False
        Me.ntbPassword.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.ntbPassword.HintText = ""
        Me.ntbPassword.Location = New Point(15, 323)
        Me.ntbPassword.Multiline = True
        Me.ntbPassword.MultilineNewLook = False
        Me.ntbPassword.Name = Global.StringTable.StringTable.GetMessageText(933406)
        Me.ntbPassword.ReadOnly = True
        Me.ntbPassword.ReadOnlyNewLook = False
        Me.ntbPassword.Size = New Size(261, 33)
        Me.ntbPassword.TabIndex = 181
        Me.ntbPassword.TabStop = False
        Me.ntbPassword.UsePasswordChar = True
        '
        'ntbUserID
        '
        Me.ntbUserID.BorderStyle = BorderStyle.None
        Me.ntbUserID.EditMaskActual = Nothing
        Me.ntbUserID.EnableScrollBar = False
        Me.ntbUserID.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.ntbUserID.HintText = ""
        Me.ntbUserID.Location = New Point(15, 244)
        Me.ntbUserID.Multiline = True
        Me.ntbUserID.MultilineNewLook = False
        Me.ntbUserID.Name = Global.StringTable.StringTable.GetMessageText(933432)
        Me.ntbUserID.ReadOnly = True
        Me.ntbUserID.ReadOnlyNewLook = False
        Me.ntbUserID.Size = New Size(261, 33)
        Me.ntbUserID.TabIndex = 180
        Me.ntbUserID.TabStop = False
        Me.ntbUserID.Text = CStr(ResolveString(227034))
        Me.ntbUserID.UsePasswordChar = False
        '
        'ntbMyMYOBPassword
        '
        Me.ntbMyMYOBPassword.BorderStyle = BorderStyle.None
        Me.ntbMyMYOBPassword.EditMaskActual = Nothing
        Me.ntbMyMYOBPassword.EnableScrollBar = False
        Me.ntbMyMYOBPassword.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.ntbMyMYOBPassword.HintText = ""
        Me.ntbMyMYOBPassword.Location = New Point(15, 165)
        Me.ntbMyMYOBPassword.Multiline = True
        Me.ntbMyMYOBPassword.MultilineNewLook = False
        Me.ntbMyMYOBPassword.Name = CStr(ResolveString(933454))
        Me.ntbMyMYOBPassword.ReadOnly = True
        Me.ntbMyMYOBPassword.ReadOnlyNewLook = False
        Me.ntbMyMYOBPassword.Size = New Size(261, 33)
        Me.ntbMyMYOBPassword.TabIndex = 179
        Me.ntbMyMYOBPassword.TabStop = False
        Me.ntbMyMYOBPassword.UsePasswordChar = True
        Me.ntbMyMYOBPassword.Visible = False
        '
        'ntbMyMYOBEmail
        '
        Me.ntbMyMYOBEmail.BorderStyle = BorderStyle.None
        Me.ntbMyMYOBEmail.EditMaskActual = Nothing
        Me.ntbMyMYOBEmail.EnableScrollBar = False
        Me.ntbMyMYOBEmail.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.ntbMyMYOBEmail.HintText = ""
        Me.ntbMyMYOBEmail.Location = New Point(15, 86)
        Me.ntbMyMYOBEmail.Multiline = True
        Me.ntbMyMYOBEmail.MultilineNewLook = False
        Me.ntbMyMYOBEmail.Name = CStr(ResolveString(933492))
        Me.ntbMyMYOBEmail.ReadOnly = True
        Me.ntbMyMYOBEmail.ReadOnlyNewLook = False
        Me.ntbMyMYOBEmail.Size = New Size(261, 33)
        Me.ntbMyMYOBEmail.TabIndex = 178
        Me.ntbMyMYOBEmail.TabStop = False
        Me.ntbMyMYOBEmail.UsePasswordChar = False
        Me.ntbMyMYOBEmail.Visible = False
        '
        'nlbPassword
        '
        Me.nlbPassword.AutoSize = True
        Me.nlbPassword.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nlbPassword.Location = New Point(12, 302)
        Me.nlbPassword.Name = Global.StringTable.StringTable.GetMessageText(933524)
        Me.nlbPassword.Size = New Size(122, 18)
        Me.nlbPassword.TabIndex = 177
        Me.nlbPassword.Text = CStr(ResolveString(933550))
        '
        'nlbUserID
        '
        Me.nlbUserID.AutoSize = True
        Me.nlbUserID.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nlbUserID.Location = New Point(12, 223)
        Me.nlbUserID.Name = CStr(ResolveString(933580))
        Me.nlbUserID.Size = New Size(104, 18)
        Me.nlbUserID.TabIndex = 176
        Me.nlbUserID.Text = Global.StringTable.StringTable.GetMessageText(933602)
        '
        'nlbMyMYOBPassword
        '
        Me.nlbMyMYOBPassword.AutoSize = True
        Me.nlbMyMYOBPassword.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nlbMyMYOBPassword.Location = New Point(12, 144)
        Me.nlbMyMYOBPassword.Name = Global.StringTable.StringTable.GetMessageText(933630)
        Me.nlbMyMYOBPassword.Size = New Size(147, 18)
        Me.nlbMyMYOBPassword.TabIndex = 175
        Me.nlbMyMYOBPassword.Text = CStr(ResolveString(933668))
        Me.nlbMyMYOBPassword.Visible = False
        '
        'nlbMyMYOBEmail
        '
        Me.nlbMyMYOBEmail.AutoSize = True
        Me.nlbMyMYOBEmail.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nlbMyMYOBEmail.Location = New Point(12, 65)
        Me.nlbMyMYOBEmail.Name = Global.StringTable.StringTable.GetMessageText(933704)
        Me.nlbMyMYOBEmail.Size = New Size(118, 18)
        Me.nlbMyMYOBEmail.TabIndex = 174
        Me.nlbMyMYOBEmail.Text = Global.StringTable.StringTable.GetMessageText(933736)
        Me.nlbMyMYOBEmail.Visible = False
        '
        'nlpMYOBLegacy
        '
        Me.nlpMYOBLegacy.Controls.Add(Me.nraPlus)
        Me.nlpMYOBLegacy.Controls.Add(Me.ncoDriver)
        Me.nlpMYOBLegacy.Controls.Add(Me.nraEnterprise)
        Me.nlpMYOBLegacy.Controls.Add(Me.nlbDriver)
        Me.nlpMYOBLegacy.Controls.Add(Me.ncoConnectType)
        Me.nlpMYOBLegacy.Controls.Add(Me.nraPremier)
        Me.nlpMYOBLegacy.Controls.Add(Me.nlbConnectType)
        Me.nlpMYOBLegacy.Location = New Point(3, 13)
        Me.nlpMYOBLegacy.Name = CStr(ResolveString(933766))
        Me.nlpMYOBLegacy.Size = New Size(427, 469)
        Me.nlpMYOBLegacy.TabIndex = 187
        '
        'nraPlus
        '
        Me.nraPlus.AutoSize = True
        Me.nraPlus.Checked = True
        Me.nraPlus.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nraPlus.Highlight = False
        Me.nraPlus.Location = New Point(9, 7)
        Me.nraPlus.Name = Global.StringTable.StringTable.GetMessageText(933796)
        Me.nraPlus.Size = New Size(121, 33)
        Me.nraPlus.TabIndex = 171
        Me.nraPlus.TabStop = True
        Me.nraPlus.Text = CStr(ResolveString(386010))
        Me.nraPlus.UseVisualStyleBackColor = False
        '
        'ncoDriver
        '
        Me.ncoDriver.CheckBoxes = False
        Me.ncoDriver.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ncoDriver.FlatStyle = FlatStyle.Flat
        Me.ncoDriver.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.ncoDriver.ForceAtLeastOneCheck = False
        Me.ncoDriver.ForceRounded = False
        Me.ncoDriver.FormattingEnabled = True
        Me.ncoDriver.Highlight = False
        Me.ncoDriver.InvertBorder = False
        Me.ncoDriver.Location = New Point(9, 237)
        Me.ncoDriver.Name = CStr(ResolveString(933814))
        Me.ncoDriver.PopupThreshold = 0
        Me.ncoDriver.Size = New Size(262, 30)
        Me.ncoDriver.Style = NewCombo.NewComboStyle.NORMAL
        Me.ncoDriver.TabIndex = 186
        Me.ncoDriver.TextDisplayPrefix = ""
        '
        'nraEnterprise
        '
        Me.nraEnterprise.AutoSize = True
        Me.nraEnterprise.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nraEnterprise.Highlight = False
        Me.nraEnterprise.Location = New Point(9, 86)
        Me.nraEnterprise.Name = CStr(ResolveString(933836))
        Me.nraEnterprise.Size = New Size(163, 33)
        Me.nraEnterprise.TabIndex = 173
        Me.nraEnterprise.Text = CStr(ResolveString(386062))
        Me.nraEnterprise.UseVisualStyleBackColor = False
        '
        'nlbDriver
        '
        Me.nlbDriver.AutoSize = True
        Me.nlbDriver.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nlbDriver.Location = New Point(7, 216)
        Me.nlbDriver.Name = CStr(ResolveString(933866))
        Me.nlbDriver.Size = New Size(95, 18)
        Me.nlbDriver.TabIndex = 184
        Me.nlbDriver.Text = CStr(ResolveString(933888))
        '
        'ncoConnectType
        '
        Me.ncoConnectType.CheckBoxes = False
        Me.ncoConnectType.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ncoConnectType.FlatStyle = FlatStyle.Flat
        Me.ncoConnectType.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.ncoConnectType.ForceAtLeastOneCheck = False
        Me.ncoConnectType.ForceRounded = False
        Me.ncoConnectType.FormattingEnabled = True
        Me.ncoConnectType.Highlight = False
        Me.ncoConnectType.InvertBorder = False
        Me.ncoConnectType.Items.AddRange(New Object() {Global.StringTable.StringTable.GetMessageText(150000), ResolveString(386706), Global.StringTable.StringTable.GetMessageText(386724)})
        Me.ncoConnectType.Location = New Point(10, 158)
        Me.ncoConnectType.Name = CStr(ResolveString(933914))
        Me.ncoConnectType.PopupThreshold = 0
        Me.ncoConnectType.Size = New Size(261, 30)
        Me.ncoConnectType.Style = NewCombo.NewComboStyle.NORMAL
        Me.ncoConnectType.TabIndex = 185
        Me.ncoConnectType.TextDisplayPrefix = ""
        '
        'nraPremier
        '
        Me.nraPremier.AutoSize = True
        Me.nraPremier.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nraPremier.Highlight = False
        Me.nraPremier.Location = New Point(9, 47)
        Me.nraPremier.Name = CStr(ResolveString(933946))
        Me.nraPremier.Size = New Size(147, 33)
        Me.nraPremier.TabIndex = 172
        Me.nraPremier.Text = CStr(ResolveString(386246))
        Me.nraPremier.UseVisualStyleBackColor = False
        '
        'nlbConnectType
        '
        Me.nlbConnectType.AutoSize = True
        Me.nlbConnectType.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nlbConnectType.Location = New Point(7, 137)
        Me.nlbConnectType.Name = CStr(ResolveString(933970))
        Me.nlbConnectType.Size = New Size(124, 18)
        Me.nlbConnectType.TabIndex = 183
        Me.nlbConnectType.Text = CStr(ResolveString(934002))
        '
        'nlpOptions
        '
        Me.nlpOptions.Controls.Add(Me.nckSplitTimesheetBatches)
        Me.nlpOptions.Controls.Add(Me.nckEnableSuppliers)
        Me.nlpOptions.Controls.Add(Me.nckEnableServiceItems)
        Me.nlpOptions.Controls.Add(Me.nckMYOBTimeout)
        Me.nlpOptions.Controls.Add(Me.nraCheckRates)
        Me.nlpOptions.Controls.Add(Me.nraNoRateUpdate)
        Me.nlpOptions.Controls.Add(Me.nraUpdateRates)
        Me.nlpOptions.Controls.Add(Me.nckJobCosting)
        Me.nlpOptions.Controls.Add(Me.ntbDefaultTrack)
        Me.nlpOptions.Controls.Add(Me.nlbDefaultTrack)
        Me.nlpOptions.Controls.Add(Me.ncoMarkAs)
        Me.nlpOptions.Controls.Add(Me.nlbMarkAs)
        Me.nlpOptions.Controls.Add(Me.nckAllocStartPeriod)
        Me.nlpOptions.Controls.Add(Me.nckProcessOneAtATime)
        Me.nlpOptions.Location = New Point(6, 154)
        Me.nlpOptions.Name = CStr(ResolveString(934036))
        Me.nlpOptions.Size = New Size(1012, 497)
        Me.nlpOptions.TabIndex = 156
        '
        'nckSplitTimesheetBatches
        '
        Me.nckSplitTimesheetBatches.Controls.Add(Me.nudSplitTimesheetBatches)
        Me.nckSplitTimesheetBatches.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nckSplitTimesheetBatches.HideContainer = False
        Me.nckSplitTimesheetBatches.Location = New Point(521, 209)
        Me.nckSplitTimesheetBatches.Margin = New Padding(4)
        Me.nckSplitTimesheetBatches.Name = CStr(ResolveString(934060))
        Me.nckSplitTimesheetBatches.Size = New Size(474, 33)
        Me.nckSplitTimesheetBatches.TabIndex = 14
        Me.nckSplitTimesheetBatches.Text = Global.StringTable.StringTable.GetMessageText(934112)
        Me.nckSplitTimesheetBatches.Visible = False
        '
        'nudSplitTimesheetBatches
        '
        Me.nudSplitTimesheetBatches.BorderStyle = BorderStyle.None
        Me.nudSplitTimesheetBatches.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nudSplitTimesheetBatches.Location = New Point(263, 0)
        Me.nudSplitTimesheetBatches.Margin = New Padding(4, 5, 4, 5)
        Me.nudSplitTimesheetBatches.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.nudSplitTimesheetBatches.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudSplitTimesheetBatches.Name = Global.StringTable.StringTable.GetMessageText(934268)
        Me.nudSplitTimesheetBatches.Size = New Size(86, 33)
        Me.nudSplitTimesheetBatches.TabIndex = 8
        Me.nudSplitTimesheetBatches.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'nckEnableSuppliers
        '
        Me.nckEnableSuppliers.AutoSize = True
        Me.nckEnableSuppliers.BackColor = Color.Transparent
        Me.nckEnableSuppliers.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nckEnableSuppliers.ForeColor = Color.Transparent
        Me.nckEnableSuppliers.Highlight = False
        Me.nckEnableSuppliers.Location = New Point(16, 137)
        Me.nckEnableSuppliers.Name = CStr(ResolveString(934320))
        Me.nckEnableSuppliers.Padding = New Padding(15, 0, 0, 0)
        Me.nckEnableSuppliers.Size = New Size(312, 33)
        Me.nckEnableSuppliers.TabIndex = 13
        Me.nckEnableSuppliers.Text = CStr(ResolveString(387922))
        Me.nckEnableSuppliers.UseVisualStyleBackColor = False
        Me.nckEnableSuppliers.Visible = False
        '
        'nckEnableServiceItems
        '
        Me.nckEnableServiceItems.AutoSize = True
        Me.nckEnableServiceItems.BackColor = Color.Transparent
        Me.nckEnableServiceItems.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nckEnableServiceItems.ForeColor = Color.Transparent
        Me.nckEnableServiceItems.Highlight = False
        Me.nckEnableServiceItems.Location = New Point(16, 98)
        Me.nckEnableServiceItems.Name = CStr(ResolveString(934360))
        Me.nckEnableServiceItems.Padding = New Padding(15, 0, 0, 0)
        Me.nckEnableServiceItems.Size = New Size(283, 33)
        Me.nckEnableServiceItems.TabIndex = 12
        Me.nckEnableServiceItems.Text = Global.StringTable.StringTable.GetMessageText(387814)
        Me.nckEnableServiceItems.UseVisualStyleBackColor = False
        Me.nckEnableServiceItems.Visible = False
        '
        'nckMYOBTimeout
        '
        Me.nckMYOBTimeout.Controls.Add(Me.nudMYOBTimeout)
        Me.nckMYOBTimeout.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nckMYOBTimeout.HideContainer = False
        Me.nckMYOBTimeout.Location = New Point(543, 209)
        Me.nckMYOBTimeout.Margin = New Padding(4)
        Me.nckMYOBTimeout.Name = Global.StringTable.StringTable.GetMessageText(934406)
        Me.nckMYOBTimeout.Size = New Size(422, 33)
        Me.nckMYOBTimeout.TabIndex = 11
        Me.nckMYOBTimeout.Text = CStr(ResolveString(934438))
        Me.nckMYOBTimeout.Visible = False
        '
        'nudMYOBTimeout
        '
        Me.nudMYOBTimeout.BorderStyle = BorderStyle.None
        Me.nudMYOBTimeout.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nudMYOBTimeout.Location = New Point(251, 0)
        Me.nudMYOBTimeout.Margin = New Padding(4, 5, 4, 5)
        Me.nudMYOBTimeout.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.nudMYOBTimeout.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudMYOBTimeout.Name = CStr(ResolveString(934566))
        Me.nudMYOBTimeout.Size = New Size(86, 33)
        Me.nudMYOBTimeout.TabIndex = 8
        '
        'nraCheckRates
        '
        Me.nraCheckRates.Checked = False
        Me.nraCheckRates.Controls.Add(Me.nckNoNegOne)
        Me.nraCheckRates.HideContainer = False
        Me.nraCheckRates.Location = New Point(543, 98)
        Me.nraCheckRates.Name = Global.StringTable.StringTable.GetMessageText(934598)
        Me.nraCheckRates.Size = New Size(435, 70)
        Me.nraCheckRates.TabIndex = 10
        Me.nraCheckRates.Text = Global.StringTable.StringTable.GetMessageText(934628)
        '
        'nckNoNegOne
        '
        Me.nckNoNegOne.AutoSize = True
        Me.nckNoNegOne.BackColor = Color.Transparent
        Me.nckNoNegOne.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nckNoNegOne.ForeColor = Color.Transparent
        Me.nckNoNegOne.Highlight = False
        Me.nckNoNegOne.Location = New Point(40, 34)
        Me.nckNoNegOne.Name = CStr(ResolveString(934728))
        Me.nckNoNegOne.Padding = New Padding(15, 0, 0, 0)
        Me.nckNoNegOne.Size = New Size(388, 33)
        Me.nckNoNegOne.TabIndex = 5
        Me.nckNoNegOne.Text = CStr(ResolveString(385310))
        Me.nckNoNegOne.UseVisualStyleBackColor = False
        '
        'nraNoRateUpdate
        '
        Me.nraNoRateUpdate.Checked = False
        Me.nraNoRateUpdate.HideContainer = False
        Me.nraNoRateUpdate.Location = New Point(543, 59)
        Me.nraNoRateUpdate.Name = CStr(ResolveString(934754))
        Me.nraNoRateUpdate.Size = New Size(435, 33)
        Me.nraNoRateUpdate.TabIndex = 9
        Me.nraNoRateUpdate.Text = CStr(ResolveString(384934))
        '
        'nraUpdateRates
        '
        Me.nraUpdateRates.Checked = True
        Me.nraUpdateRates.HideContainer = False
        Me.nraUpdateRates.Location = New Point(543, 20)
        Me.nraUpdateRates.Name = CStr(ResolveString(934788))
        Me.nraUpdateRates.Size = New Size(435, 33)
        Me.nraUpdateRates.TabIndex = 8
        Me.nraUpdateRates.Text = CStr(ResolveString(385058))
        '
        'nckJobCosting
        '
        Me.nckJobCosting.Controls.Add(Me.ncbJobType)
        Me.nckJobCosting.Controls.Add(Me.ncklByRole)
        Me.nckJobCosting.Controls.Add(Me.nckByDepartment)
        Me.nckJobCosting.Controls.Add(Me.nraByRole)
        Me.nckJobCosting.Controls.Add(Me.nraByDept)
        Me.nckJobCosting.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nckJobCosting.HideContainer = False
        Me.nckJobCosting.Location = New Point(25, 322)
        Me.nckJobCosting.Margin = New Padding(4)
        Me.nckJobCosting.Name = CStr(ResolveString(934820))
        Me.nckJobCosting.Size = New Size(462, 160)
        Me.nckJobCosting.TabIndex = 7
        Me.nckJobCosting.Text = CStr(ResolveString(387318))
        Me.nckJobCosting.Visible = False
        '
        'ncbJobType
        '
        Me.ncbJobType.CheckBoxes = False
        Me.ncbJobType.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ncbJobType.FlatStyle = FlatStyle.Flat
        Me.ncbJobType.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.ncbJobType.ForceAtLeastOneCheck = False
        Me.ncbJobType.ForceRounded = False
        Me.ncbJobType.FormattingEnabled = True
        Me.ncbJobType.Highlight = False
        Me.ncbJobType.InvertBorder = False
        Me.ncbJobType.Items.AddRange(New Object() {ResolveString(147072), ResolveString(365742)})
        Me.ncbJobType.Location = New Point(36, 114)
        Me.ncbJobType.Name = CStr(ResolveString(934850))
        Me.ncbJobType.PopupThreshold = 0
        Me.ncbJobType.Size = New Size(411, 30)
        Me.ncbJobType.Style = NewCombo.NewComboStyle.NORMAL
        Me.ncbJobType.TabIndex = 12
        Me.ncbJobType.TextDisplayPrefix = ""
        Me.ncbJobType.Visible = False
        '
        'ncklByRole
        '
        Me.ncklByRole.AutoSize = True
        Me.ncklByRole.BackColor = Color.Transparent
        Me.ncklByRole.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.ncklByRole.ForeColor = Color.Transparent
        Me.ncklByRole.Highlight = False
        Me.ncklByRole.Location = New Point(36, 75)
        Me.ncklByRole.Name = Global.StringTable.StringTable.GetMessageText(934874)
        Me.ncklByRole.Padding = New Padding(15, 0, 0, 0)
        Me.ncklByRole.Size = New Size(95, 33)
        Me.ncklByRole.TabIndex = 11
        Me.ncklByRole.Text = CStr(ResolveString(934898))
        Me.ncklByRole.UseVisualStyleBackColor = False
        Me.ncklByRole.Visible = False
        '
        'nckByDepartment
        '
        Me.nckByDepartment.AutoSize = True
        Me.nckByDepartment.BackColor = Color.Transparent
        Me.nckByDepartment.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nckByDepartment.ForeColor = Color.Transparent
        Me.nckByDepartment.Highlight = False
        Me.nckByDepartment.Location = New Point(36, 41)
        Me.nckByDepartment.Name = CStr(ResolveString(934916))
        Me.nckByDepartment.Padding = New Padding(15, 0, 0, 0)
        Me.nckByDepartment.Size = New Size(151, 33)
        Me.nckByDepartment.TabIndex = 10
        Me.nckByDepartment.Text = Global.StringTable.StringTable.GetMessageText(934950)
        Me.nckByDepartment.UseVisualStyleBackColor = False
        Me.nckByDepartment.Visible = False
        '
        'nraByRole
        '
        Me.nraByRole.AutoSize = True
        Me.nraByRole.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nraByRole.Highlight = False
        Me.nraByRole.Location = New Point(36, 75)
        Me.nraByRole.Name = CStr(ResolveString(934980))
        Me.nraByRole.Size = New Size(95, 33)
        Me.nraByRole.TabIndex = 9
        Me.nraByRole.Text = CStr(ResolveString(934898))
        Me.nraByRole.UseVisualStyleBackColor = False
        '
        'nraByDept
        '
        Me.nraByDept.AutoSize = True
        Me.nraByDept.Checked = True
        Me.nraByDept.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nraByDept.Highlight = False
        Me.nraByDept.Location = New Point(36, 40)
        Me.nraByDept.Name = CStr(ResolveString(935002))
        Me.nraByDept.Size = New Size(151, 33)
        Me.nraByDept.TabIndex = 8
        Me.nraByDept.TabStop = True
        Me.nraByDept.Text = CStr(ResolveString(934950))
        Me.nraByDept.UseVisualStyleBackColor = False
        '
        'ntbDefaultTrack
        '
        Me.ntbDefaultTrack.BorderStyle = BorderStyle.None
        Me.ntbDefaultTrack.EditMaskActual = Nothing
        Me.ntbDefaultTrack.EnableScrollBar = False
        Me.ntbDefaultTrack.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.ntbDefaultTrack.HintText = ""
        Me.ntbDefaultTrack.Location = New Point(31, 273)
        Me.ntbDefaultTrack.Multiline = True
        Me.ntbDefaultTrack.MultilineNewLook = False
        Me.ntbDefaultTrack.Name = CStr(ResolveString(935024))
        Me.ntbDefaultTrack.ReadOnly = True
        Me.ntbDefaultTrack.ReadOnlyNewLook = False
        Me.ntbDefaultTrack.Size = New Size(226, 33)
        Me.ntbDefaultTrack.TabIndex = 6
        Me.ntbDefaultTrack.TabStop = False
        Me.ntbDefaultTrack.UsePasswordChar = False
        Me.ntbDefaultTrack.Visible = False
        '
        'nlbDefaultTrack
        '
        Me.nlbDefaultTrack.AutoSize = True
        Me.nlbDefaultTrack.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nlbDefaultTrack.Location = New Point(28, 252)
        Me.nlbDefaultTrack.Name = CStr(ResolveString(921936))
        Me.nlbDefaultTrack.Size = New Size(229, 18)
        Me.nlbDefaultTrack.TabIndex = 5
        Me.nlbDefaultTrack.Text = CStr(ResolveString(935058))
        Me.nlbDefaultTrack.Visible = False
        '
        'ncoMarkAs
        '
        Me.ncoMarkAs.CheckBoxes = False
        Me.ncoMarkAs.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ncoMarkAs.FlatStyle = FlatStyle.Flat
        Me.ncoMarkAs.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.ncoMarkAs.ForceAtLeastOneCheck = False
        Me.ncoMarkAs.ForceRounded = False
        Me.ncoMarkAs.FormattingEnabled = True
        Me.ncoMarkAs.Highlight = False
        Me.ncoMarkAs.InvertBorder = False
        Me.ncoMarkAs.Items.AddRange(New Object() {ResolveString(147072), ResolveString(365742)})
        Me.ncoMarkAs.Location = New Point(287, 190)
        Me.ncoMarkAs.Name = CStr(ResolveString(935122))
        Me.ncoMarkAs.PopupThreshold = 0
        Me.ncoMarkAs.Size = New Size(148, 30)
        Me.ncoMarkAs.Style = NewCombo.NewComboStyle.NORMAL
        Me.ncoMarkAs.TabIndex = 3
        Me.ncoMarkAs.TextDisplayPrefix = ""
        Me.ncoMarkAs.Visible = False
        '
        'nlbMarkAs
        '
        Me.nlbMarkAs.AutoSize = True
        Me.nlbMarkAs.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nlbMarkAs.Location = New Point(28, 197)
        Me.nlbMarkAs.Name = CStr(ResolveString(935144))
        Me.nlbMarkAs.Size = New Size(253, 18)
        Me.nlbMarkAs.TabIndex = 2
        Me.nlbMarkAs.Text = CStr(ResolveString(935166))
        Me.nlbMarkAs.Visible = False
        '
        'nckAllocStartPeriod
        '
        Me.nckAllocStartPeriod.AutoSize = True
        Me.nckAllocStartPeriod.BackColor = Color.Transparent
        Me.nckAllocStartPeriod.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nckAllocStartPeriod.ForeColor = Color.Transparent
        Me.nckAllocStartPeriod.Highlight = False
        Me.nckAllocStartPeriod.Location = New Point(16, 59)
        Me.nckAllocStartPeriod.Name = CStr(ResolveString(935238))
        Me.nckAllocStartPeriod.Padding = New Padding(15, 0, 0, 0)
        Me.nckAllocStartPeriod.Size = New Size(485, 33)
        Me.nckAllocStartPeriod.TabIndex = 1
        Me.nckAllocStartPeriod.Text = CStr(ResolveString(935280))
        Me.nckAllocStartPeriod.UseVisualStyleBackColor = False
        '
        'nckProcessOneAtATime
        '
        Me.nckProcessOneAtATime.AutoSize = True
        Me.nckProcessOneAtATime.BackColor = Color.Transparent
        Me.nckProcessOneAtATime.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nckProcessOneAtATime.ForeColor = Color.Transparent
        Me.nckProcessOneAtATime.Highlight = False
        Me.nckProcessOneAtATime.Location = New Point(16, 20)
        Me.nckProcessOneAtATime.Name = CStr(ResolveString(935412))
        Me.nckProcessOneAtATime.Padding = New Padding(15, 0, 0, 0)
        Me.nckProcessOneAtATime.Size = New Size(362, 33)
        Me.nckProcessOneAtATime.TabIndex = 0
        Me.nckProcessOneAtATime.Text = CStr(ResolveString(386570))
        Me.nckProcessOneAtATime.UseVisualStyleBackColor = False
        Me.nckProcessOneAtATime.Visible = False
        '
        'nlpCompanyFiles
        '
        Me.nlpCompanyFiles.Controls.Add(Me.nbtEdit)
        Me.nlpCompanyFiles.Controls.Add(Me.nlvCoFiles)
        Me.nlpCompanyFiles.Location = New Point(6, 154)
        Me.nlpCompanyFiles.Name = CStr(ResolveString(935456))
        Me.nlpCompanyFiles.Size = New Size(1012, 497)
        Me.nlpCompanyFiles.TabIndex = 157
        '
        'nbtEdit
        '
        Me.nbtEdit.FlatAppearance.BorderSize = 0
        Me.nbtEdit.FlatStyle = FlatStyle.Flat
        Me.nbtEdit.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nbtEdit.Highlight = False
        Me.nbtEdit.InvertBorder = False
        Me.nbtEdit.Location = New Point(16, 461)
        Me.nbtEdit.Name = CStr(ResolveString(634470))
        Me.nbtEdit.OverrideButtonColours = False
        Me.nbtEdit.OverrideInactiveTextColour = Color.Transparent
        Me.nbtEdit.Size = New Size(115, 33)
        Me.nbtEdit.Style = NewButton.NewButtonStyle.EDIT
        Me.nbtEdit.TabIndex = 1
        Me.nbtEdit.Text = CStr(ResolveString(634488))
        Me.nbtEdit.UseVisualStyleBackColor = False
        Me.nbtEdit.VeryRound = False
        '
        'nlvCoFiles
        '
        Me.nlvCoFiles.AutoSizeColumns = True
        Me.nlvCoFiles.BackColor = Color.White
        Me.nlvCoFiles.BackgroundImage = CType(resources.GetObject(CStr(ResolveString(935490))), Image)
        Me.nlvCoFiles.BackgroundImageTiled = True
        Me.nlvCoFiles.BorderColor = Nothing
        Me.nlvCoFiles.BorderStyle = BorderStyle.None
        Me.nlvCoFiles.Font = New Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, FontStyle.Bold)
        Me.nlvCoFiles.FontPaddingPoints = 8.0!
        Me.nlvCoFiles.ForceLeftAlign = False
        Me.nlvCoFiles.HideHeaders = False
        Me.nlvCoFiles.HideSelection = False
        Me.nlvCoFiles.Location = New Point(16, 14)
        Me.nlvCoFiles.MultiSelect = False
        Me.nlvCoFiles.Name = Global.StringTable.StringTable.GetMessageText(935546)
        Me.nlvCoFiles.RoundedBase = NewListView.RoundedBaseOptions.NONE
        Me.nlvCoFiles.Size = New Size(979, 441)
        Me.nlvCoFiles.TabIndex = 0
        Me.nlvCoFiles.TopBorderColor = Nothing
        Me.nlvCoFiles.UseCompatibleStateImageBehavior = False
        Me.nlvCoFiles.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvCoFiles.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nbtColumnOrder
        '
        Me.nbtColumnOrder.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.nbtColumnOrder.FlatAppearance.BorderSize = 0
        Me.nbtColumnOrder.FlatStyle = FlatStyle.Flat
        Me.nbtColumnOrder.Font = New Font(CStr(ResolveString(35298)), 9.749999!, FontStyle.Bold)
        Me.nbtColumnOrder.Highlight = False
        Me.nbtColumnOrder.InvertBorder = False
        Me.nbtColumnOrder.Location = New Point(19, 666)
        Me.nbtColumnOrder.Name = CStr(ResolveString(935570))
        Me.nbtColumnOrder.OverrideButtonColours = False
        Me.nbtColumnOrder.OverrideInactiveTextColour = Color.Transparent
        Me.nbtColumnOrder.Size = New Size(153, 33)
        Me.nbtColumnOrder.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtColumnOrder.TabIndex = 192
        Me.nbtColumnOrder.Text = CStr(ResolveString(935602))
        Me.nbtColumnOrder.UseVisualStyleBackColor = False
        Me.nbtColumnOrder.VeryRound = False
        Me.nbtColumnOrder.Visible = False
        '
        'frmNewLookSettingsPayrollConnection
        '
        Me.AutoScaleDimensions = New SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.BackColor = Color.White
        Me.ClientSize = New Size(1024, 728)
        Me.Controls.Add(Me.nbtColumnOrder)
        Me.Controls.Add(Me.nssMain)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nlpOptions)
        Me.Controls.Add(Me.nlpCompanyFiles)
        Me.Controls.Add(Me.nlpCredentials)
        Me.FormBorderStyle = FormBorderStyle.None
        Me.MaximumSize = New Size(2560, 1400)
        Me.MinimumSize = New Size(1024, 728)
        Me.Name = Global.StringTable.StringTable.GetMessageText(935650)
        Me.Padding = New Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = Global.StringTable.StringTable.GetMessageText(935650)
        Me.Controls.SetChildIndex(Me.chkSplitTimesheetBatches, 0)
        Me.Controls.SetChildIndex(Me.nlpCredentials, 0)
        Me.Controls.SetChildIndex(Me.nlpCompanyFiles, 0)
        Me.Controls.SetChildIndex(Me.nlpOptions, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nssMain, 0)
        Me.Controls.SetChildIndex(Me.nbtColumnOrder, 0)
        Me.Controls.SetChildIndex(Me.pnlCredentials, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnMappings, 0)
        Me.Controls.SetChildIndex(Me.grpStores, 0)
        Me.Controls.SetChildIndex(Me.grpSynch, 0)
        Me.Controls.SetChildIndex(Me.chkAllocMYOBStartPeriod, 0)
        Me.Controls.SetChildIndex(Me.btnTranslate, 0)
        Me.Controls.SetChildIndex(Me.lblDefaultTrack, 0)
        Me.Controls.SetChildIndex(Me.txtDefaultTrack, 0)
        Me.Controls.SetChildIndex(Me.chkMaxTimeoutMYOB, 0)
        Me.Controls.SetChildIndex(Me.chkJobCosting, 0)
        Me.Controls.SetChildIndex(Me.cbTimesheetStatus, 0)
        Me.Controls.SetChildIndex(Me.lblTimesheetStatus, 0)
        Me.Controls.SetChildIndex(Me.btnTimesheetColOrder, 0)
        Me.grpStores.ResumeLayout(False)
        Me.grpSynch.ResumeLayout(False)
        Me.radOnlyCheckHourly.ResumeLayout(False)
        Me.radOnlyCheckHourly.PerformLayout()
        Me.pnlCredentials.ResumeLayout(False)
        Me.pnlCredentials.PerformLayout()
        Me.chkMYOBIP.ResumeLayout(False)
        Me.chkMYOBIP.PerformLayout()
        Me.chkMaxTimeoutMYOB.ResumeLayout(False)
        Me.chkMaxTimeoutMYOB.PerformLayout()
        CType(Me.updMaxTimeoutMYOB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.chkJobCosting.ResumeLayout(False)
        Me.chkJobCosting.PerformLayout()
        Me.chkSplitTimesheetBatches.ResumeLayout(False)
        Me.chkSplitTimesheetBatches.PerformLayout()
        CType(Me.updSplitTimesheetBatches, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlpCredentials.ResumeLayout(False)
        Me.nlpCredentials.PerformLayout()
        Me.nckManualAuth.ResumeLayout(False)
        Me.nckManualAuth.PerformLayout()
        Me.nlpMYOBNew.ResumeLayout(False)
        Me.nlpMYOBNew.PerformLayout()
        Me.nckMYOBHosted.ResumeLayout(False)
        Me.nckMYOBHosted.PerformLayout()
        Me.nlpMYOBLegacy.ResumeLayout(False)
        Me.nlpMYOBLegacy.PerformLayout()
        Me.nlpOptions.ResumeLayout(False)
        Me.nlpOptions.PerformLayout()
        Me.nckSplitTimesheetBatches.ResumeLayout(False)
        Me.nckSplitTimesheetBatches.PerformLayout()
        CType(Me.nudSplitTimesheetBatches, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nckMYOBTimeout.ResumeLayout(False)
        Me.nckMYOBTimeout.PerformLayout()
        CType(Me.nudMYOBTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nraCheckRates.ResumeLayout(False)
        Me.nraCheckRates.PerformLayout()
        Me.nckJobCosting.ResumeLayout(False)
        Me.nckJobCosting.PerformLayout()
        Me.nlpCompanyFiles.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
