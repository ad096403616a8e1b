' Builds the database settings dialog. InitializeSettingsControls creates each child control,
' gives it a position, size, caption and starting visibility, places it in its group box, panel or
' custom group container, and finally adds the top-level controls to the form. Every caption and
' control name is fetched by numeric id through StringTable.StringTable.GetMessageText or
' LookUpById instead of being written as a literal. Layout is suspended on each container, and the
' two NumericUpDown controls are held in ISupportInitialize mode while properties are set; both
' are released in matching pairs at the end. Several sets of controls start hidden and share
' coordinates, so whichever set is shown later takes the same space.
Namespace WelroDex
Partial Class frmSettingsDB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets handlers in this class attach to these controls with Handles clauses.
    ''' Assigning a new instance to one of these fields moves those handlers onto the new instance.
    ''' </summary>
    Friend WithEvents btnUnlinkAPI As System.Windows.Forms.Button
    ''' <summary>
    ''' Typed as the custom uctGroupOption rather than a RadioButton. It is one of three such
    ''' options hosted inside grpSynch.
    ''' </summary>
    Friend WithEvents radNoUpdate As WelroDex.uctGroupOption
    ''' <summary>
    ''' A two-item drop-down list, filled further down. It starts hidden together with
    ''' lblTimesheetStatus.
    ''' </summary>
    Friend WithEvents cboTimesheetStatus As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A hidden check box inside chkJobCosting. It uses the same caption id as radByRole and sits 3
    ''' px below it, so the two overlap.
    ''' </summary>
    Friend WithEvents chkByRole As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A hidden check box inside chkJobCosting. It uses the same caption id as radByDepartment and
    ''' sits 3 px below it.
    ''' </summary>
    Friend WithEvents chkByDepartment As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Starts hidden at (330, 224), just below the two 56-px-high groups at the right, which end at
    ''' y 162 + 56 = 218.
    ''' </summary>
    Friend WithEvents chkEnableServiceItems As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Stepping with the debugger passes over this method rather than entering it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeSettingsControls()
        ' Every control is created before any property is set, because containers add children
        ' whose own blocks come later. For example, grpStores adds btnUnlinkAPI before
        ' btnUnlinkAPI is configured, so that child must already exist.
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnMappings = New System.Windows.Forms.Button()
        Me.grpStores = New System.Windows.Forms.GroupBox()
        Me.btnUnlinkAPI = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.lvwFiles = New System.Windows.Forms.ListView()
        ' The headers are created in the order 1, 2, 4, 3, but their display order comes only from
        ' the AddRange call on lvwFiles.
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.grpSynch = New System.Windows.Forms.GroupBox()
        ' The three synchronisation options are uctGroupOption instances. That type can contain
        ' child controls, as radOnlyCheckHourly shows by hosting chkNoNegOne.
        Me.radNoUpdate = New WelroDex.uctGroupOption()
        Me.radUpdateHourly = New WelroDex.uctGroupOption()
        Me.radOnlyCheckHourly = New WelroDex.uctGroupOption()
        Me.chkNoNegOne = New System.Windows.Forms.CheckBox()
        Me.chkAllocMYOBStartPeriod = New System.Windows.Forms.CheckBox()
        Me.pnlCredentials = New System.Windows.Forms.Panel()
        Me.chkStoreCredentialsGlobally = New System.Windows.Forms.CheckBox()
        ' uctGroupCheck is also a container type; chkXeroManual, chkMYOBIP, chkJobCosting,
        ' chkMaxTimeoutMYOB and chkSplitTimesheetBatches each receive children below.
        Me.chkXeroManual = New WelroDex.uctGroupCheck()
        Me.chkXeroFullManual = New System.Windows.Forms.CheckBox()
        Me.btnRegFix = New System.Windows.Forms.Button()
        Me.chkMYOB = New System.Windows.Forms.RadioButton()
        Me.chkEnterprise = New System.Windows.Forms.RadioButton()
        Me.chkMYOBIP = New WelroDex.uctGroupCheck()
        Me.txtMYOBIP = New System.Windows.Forms.TextBox()
        Me.txtMyMYOBPassword = New System.Windows.Forms.TextBox()
        Me.chkPremier = New System.Windows.Forms.RadioButton()
        Me.lblMyMYOBPassword = New System.Windows.Forms.Label()
        Me.txtMyMYOBEmail = New System.Windows.Forms.TextBox()
        Me.chkPrompt = New System.Windows.Forms.CheckBox()
        Me.lblMyMYOBEmail = New System.Windows.Forms.Label()
        Me.chkXeroIndividually = New System.Windows.Forms.CheckBox()
        Me.lblUserId = New System.Windows.Forms.Label()
        Me.cboDriver = New System.Windows.Forms.ComboBox()
        Me.cboConnect = New System.Windows.Forms.ComboBox()
        Me.lblDriver = New System.Windows.Forms.Label()
        Me.lblConnect = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.btnTranslate = New System.Windows.Forms.Button()
        Me.lblDefaultTrack = New System.Windows.Forms.Label()
        Me.txtDefaultTrack = New System.Windows.Forms.TextBox()
        Me.cboTimesheetStatus = New System.Windows.Forms.ComboBox()
        Me.lblTimesheetStatus = New System.Windows.Forms.Label()
        Me.btnTimesheetColOrder = New System.Windows.Forms.Button()
        Me.chkJobCosting = New WelroDex.uctGroupCheck()
        Me.cboJobType = New System.Windows.Forms.ComboBox()
        Me.chkByRole = New System.Windows.Forms.CheckBox()
        Me.chkByDepartment = New System.Windows.Forms.CheckBox()
        Me.radByRole = New System.Windows.Forms.RadioButton()
        Me.radByDepartment = New System.Windows.Forms.RadioButton()
        Me.chkMaxTimeoutMYOB = New WelroDex.uctGroupCheck()
        Me.lblSecondsBeforeTimeout = New System.Windows.Forms.Label()
        Me.updMaxTimeoutMYOB = New System.Windows.Forms.NumericUpDown()
        Me.chkEnableServiceItems = New System.Windows.Forms.CheckBox()
        Me.chkEnableSuppliers = New System.Windows.Forms.CheckBox()
        Me.chkSplitTimesheetBatches = New WelroDex.uctGroupCheck()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.updSplitTimesheetBatches = New System.Windows.Forms.NumericUpDown()
        ' Layout is suspended on each container that receives children, and on the form at the end
        ' of this list. The many Location, Size and Controls.Add calls then trigger no layout pass
        ' until the matching ResumeLayout calls.
        Me.grpStores.SuspendLayout()
        Me.grpSynch.SuspendLayout()
        Me.radOnlyCheckHourly.SuspendLayout()
        Me.pnlCredentials.SuspendLayout()
        Me.chkXeroManual.SuspendLayout()
        Me.chkMYOBIP.SuspendLayout()
        Me.chkJobCosting.SuspendLayout()
        Me.chkMaxTimeoutMYOB.SuspendLayout()
        ' Initialisation mode defers range checking on the NumericUpDown until EndInit. Without
        ' it, a Value above the default Maximum of 100 would be rejected if Value were ever
        ' assigned before Maximum.
        CType(Me.updMaxTimeoutMYOB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.chkSplitTimesheetBatches.SuspendLayout()
        CType(Me.updSplitTimesheetBatches, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(604, 546)
        ' Name, like Text, is a looked-up string. Anything that finds this control by name, such
        ' as Controls.Find or the string indexer, depends on the value returned for this id.
        Me.btnCancel.Name = StringTable.StringTable.GetMessageText(210870)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        ' TabIndex is compared only among siblings. On the form, btnMappings (5), btnOK (6) and
        ' btnCancel (7) come first, then grpStores (66), grpSynch (76) and the 138–152 range.
        ' btnEdit's 7 is unrelated because it lives inside grpStores.
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = StringTable.StringTable.GetMessageText(35228)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(523, 546)
        ' btnOK's right edge is 523 + 75 = 598, leaving a 6 px gap before btnCancel at 604. Both
        ' buttons end at y 546 + 23 = 569, 6 px above the 575-px client height.
        Me.btnOK.Name = StringTable.StringTable.GetMessageText(212892)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = StringTable.StringTable.GetMessageText(16086)
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnMappings
        '
        Me.btnMappings.Location = New System.Drawing.Point(13, 530)
        ' Wherever a String property is assigned, LookUpById's result is wrapped in CStr. List
        ' items and the SetOptionText and SetCheckGroupText helpers receive it unconverted.
        Me.btnMappings.Name = CStr(LookUpById(384450))
        ' btnMappings is 39 px tall from y 530, so its bottom at 569 lines up with btnOK and
        ' btnCancel.
        Me.btnMappings.Size = New System.Drawing.Size(100, 39)
        Me.btnMappings.TabIndex = 5
        Me.btnMappings.Text = CStr(LookUpById(384476))
        Me.btnMappings.UseVisualStyleBackColor = True
        '
        'grpStores
        '
        Me.grpStores.Controls.Add(Me.btnUnlinkAPI)
        Me.grpStores.Controls.Add(Me.btnEdit)
        Me.grpStores.Controls.Add(Me.lvwFiles)
        ' grpStores covers y 266 to 442. That is just below pnlCredentials, which ends at 3 + 257
        ' = 260, and above chkAllocMYOBStartPeriod at y 448.
        Me.grpStores.Location = New System.Drawing.Point(10, 266)
        Me.grpStores.Name = CStr(LookUpById(384520))
        Me.grpStores.Size = New System.Drawing.Size(669, 176)
        Me.grpStores.TabIndex = 66
        ' The group box itself is skipped when tabbing; focus goes straight to its children.
        Me.grpStores.TabStop = False
        Me.grpStores.Text = StringTable.StringTable.GetMessageText(384542)
        '
        'btnUnlinkAPI
        '
        Me.btnUnlinkAPI.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' The button is anchored to the bottom-right of grpStores. Its right edge is 528 + 135 =
        ' 663, 6 px inside the 669-px group, and its bottom is 147 + 23 = 170 of 176. Resizing the
        ' group would keep those margins.
        Me.btnUnlinkAPI.Location = New System.Drawing.Point(528, 147)
        Me.btnUnlinkAPI.Name = StringTable.StringTable.GetMessageText(384640)
        Me.btnUnlinkAPI.Size = New System.Drawing.Size(135, 23)
        Me.btnUnlinkAPI.TabIndex = 150
        Me.btnUnlinkAPI.Text = StringTable.StringTable.GetMessageText(384668)
        Me.btnUnlinkAPI.UseVisualStyleBackColor = True
        ' Starts hidden; only btnEdit and the list are visible in this group at first.
        Me.btnUnlinkAPI.Visible = False
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        ' Anchored bottom-left, mirroring btnUnlinkAPI, so the two buttons stay in opposite
        ' corners below the list.
        Me.btnEdit.Location = New System.Drawing.Point(7, 147)
        Me.btnEdit.Name = CStr(LookUpById(235020))
        Me.btnEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnEdit.TabIndex = 7
        Me.btnEdit.Text = CStr(LookUpById(235038))
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'lvwFiles
        '
        Me.lvwFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader4, Me.ColumnHeader3})
        ' Clicking any cell selects the whole row.
        Me.lvwFiles.FullRowSelect = True
        ' With HideSelection off, the chosen row stays highlighted when focus moves to btnEdit.
        ' With MultiSelect off, at most one row is selected at a time.
        Me.lvwFiles.HideSelection = False
        Me.lvwFiles.Location = New System.Drawing.Point(6, 19)
        Me.lvwFiles.MultiSelect = False
        Me.lvwFiles.Name = StringTable.StringTable.GetMessageText(384714)
        ' The column widths add up to 140 + 300 + 110 + 80 = 630, which fits within the list's
        ' 657-px width.
        Me.lvwFiles.Size = New System.Drawing.Size(657, 122)
        Me.lvwFiles.TabIndex = 0
        Me.lvwFiles.UseCompatibleStateImageBehavior = False
        ' Details view is the mode in which the column headers are shown.
        Me.lvwFiles.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = CStr(LookUpById(17910))
        Me.ColumnHeader1.Width = 140
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = CStr(LookUpById(384734))
        Me.ColumnHeader2.Width = 300
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = CStr(LookUpById(384762))
        Me.ColumnHeader4.Width = 110
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = CStr(LookUpById(384782))
        Me.ColumnHeader3.Width = 80
        '
        'grpSynch
        '
        Me.grpSynch.Controls.Add(Me.radNoUpdate)
        Me.grpSynch.Controls.Add(Me.radUpdateHourly)
        Me.grpSynch.Controls.Add(Me.radOnlyCheckHourly)
        Me.grpSynch.Location = New System.Drawing.Point(320, 12)
        Me.grpSynch.Name = StringTable.StringTable.GetMessageText(384806)
        Me.grpSynch.Size = New System.Drawing.Size(361, 144)
        Me.grpSynch.TabIndex = 76
        Me.grpSynch.TabStop = False
        Me.grpSynch.Text = CStr(LookUpById(384826))
        '
        'radNoUpdate
        '
        SetOptionChecked(Me.radNoUpdate, False)
        SetOptionContainerHidden(Me.radNoUpdate, True)
        Me.radNoUpdate.Location = New System.Drawing.Point(19, 100)
        Me.radNoUpdate.Name = CStr(LookUpById(384882))
        Me.radNoUpdate.Size = New System.Drawing.Size(322, 19)
        ' Tab order inside grpSynch runs radOnlyCheckHourly (140), radNoUpdate (141),
        ' radUpdateHourly (142). On screen, however, radUpdateHourly is at the top (y 26), then
        ' radOnlyCheckHourly (51), then radNoUpdate (100).
        Me.radNoUpdate.TabIndex = 141
        Me.radNoUpdate.Text = CStr(LookUpById(384934))
        '
        'radUpdateHourly
        '
        SetOptionChecked(Me.radUpdateHourly, False)
        SetOptionContainerHidden(Me.radUpdateHourly, True)
        Me.radUpdateHourly.Location = New System.Drawing.Point(19, 26)
        Me.radUpdateHourly.Name = StringTable.StringTable.GetMessageText(385024)
        Me.radUpdateHourly.Size = New System.Drawing.Size(322, 19)
        Me.radUpdateHourly.TabIndex = 142
        ' This option's caption goes through SetOptionText with the unconverted lookup result,
        ' whereas its two siblings assign Text directly.
        SetOptionText(Me.radUpdateHourly, LookUpById(385058))
        '
        'radOnlyCheckHourly
        '
        SetOptionChecked(Me.radOnlyCheckHourly, False)
        ' chkNoNegOne is nested inside the option rather than in grpSynch, so its Location is
        ' relative to radOnlyCheckHourly.
        Me.radOnlyCheckHourly.Controls.Add(Me.chkNoNegOne)
        SetOptionContainerHidden(Me.radOnlyCheckHourly, False)
        Me.radOnlyCheckHourly.Location = New System.Drawing.Point(19, 51)
        Me.radOnlyCheckHourly.Name = CStr(LookUpById(385144))
        ' This option is 43 px high, against 19 for the others, to hold chkNoNegOne: 20 + 17 = 37
        ' px. Its block from y 51 to 94 fits between radUpdateHourly and radNoUpdate.
        Me.radOnlyCheckHourly.Size = New System.Drawing.Size(322, 43)
        Me.radOnlyCheckHourly.TabIndex = 140
        Me.radOnlyCheckHourly.Text = CStr(LookUpById(385184))
        '
        'chkNoNegOne
        '
        Me.chkNoNegOne.AutoSize = True
        Me.chkNoNegOne.Location = New System.Drawing.Point(18, 20)
        Me.chkNoNegOne.Name = CStr(LookUpById(385284))
        Me.chkNoNegOne.Size = New System.Drawing.Size(261, 17)
        Me.chkNoNegOne.TabIndex = 139
        Me.chkNoNegOne.Text = CStr(LookUpById(385310))
        Me.chkNoNegOne.UseVisualStyleBackColor = True
        '
        'chkAllocMYOBStartPeriod
        '
        Me.chkAllocMYOBStartPeriod.AutoSize = True
        ' chkAllocMYOBStartPeriod is placed directly on the form at y 448, 6 px below the bottom
        ' of grpStores at 442.
        Me.chkAllocMYOBStartPeriod.Location = New System.Drawing.Point(10, 448)
        Me.chkAllocMYOBStartPeriod.Name = StringTable.StringTable.GetMessageText(385408)
        Me.chkAllocMYOBStartPeriod.Size = New System.Drawing.Size(316, 17)
        Me.chkAllocMYOBStartPeriod.TabIndex = 138
        Me.chkAllocMYOBStartPeriod.Text = CStr(LookUpById(385458))
        Me.chkAllocMYOBStartPeriod.UseVisualStyleBackColor = True
        '
        'pnlCredentials
        '
        Me.pnlCredentials.Controls.Add(Me.chkStoreCredentialsGlobally)
        Me.pnlCredentials.Controls.Add(Me.chkXeroManual)
        Me.pnlCredentials.Controls.Add(Me.btnRegFix)
        Me.pnlCredentials.Controls.Add(Me.chkMYOB)
        Me.pnlCredentials.Controls.Add(Me.chkEnterprise)
        Me.pnlCredentials.Controls.Add(Me.chkMYOBIP)
        Me.pnlCredentials.Controls.Add(Me.txtMyMYOBPassword)
        Me.pnlCredentials.Controls.Add(Me.chkPremier)
        Me.pnlCredentials.Controls.Add(Me.lblMyMYOBPassword)
        Me.pnlCredentials.Controls.Add(Me.txtMyMYOBEmail)
        Me.pnlCredentials.Controls.Add(Me.chkPrompt)
        Me.pnlCredentials.Controls.Add(Me.lblMyMYOBEmail)
        Me.pnlCredentials.Controls.Add(Me.chkXeroIndividually)
        Me.pnlCredentials.Controls.Add(Me.lblUserId)
        Me.pnlCredentials.Controls.Add(Me.cboDriver)
        Me.pnlCredentials.Controls.Add(Me.cboConnect)
        Me.pnlCredentials.Controls.Add(Me.lblDriver)
        Me.pnlCredentials.Controls.Add(Me.lblConnect)
        Me.pnlCredentials.Controls.Add(Me.txtUserID)
        Me.pnlCredentials.Controls.Add(Me.lblPassword)
        Me.pnlCredentials.Controls.Add(Me.txtPassword)
        Me.pnlCredentials.Location = New System.Drawing.Point(7, 3)
        Me.pnlCredentials.Name = StringTable.StringTable.GetMessageText(385590)
        Me.pnlCredentials.Size = New System.Drawing.Size(307, 257)
        Me.pnlCredentials.TabIndex = 140
        ' While the panel is hidden, none of its 21 children can be seen, whatever their own
        ' Visible values. Those values take effect once the panel is shown.
        Me.pnlCredentials.Visible = False
        '
        'chkStoreCredentialsGlobally
        '
        Me.chkStoreCredentialsGlobally.AutoSize = True
        ' Checked and CheckState are both set and agree. If they were ever set to different
        ' values, the later assignment would win.
        Me.chkStoreCredentialsGlobally.Checked = True
        Me.chkStoreCredentialsGlobally.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStoreCredentialsGlobally.Location = New System.Drawing.Point(126, 70)
        Me.chkStoreCredentialsGlobally.Name = CStr(LookUpById(385622))
        Me.chkStoreCredentialsGlobally.Size = New System.Drawing.Size(143, 17)
        Me.chkStoreCredentialsGlobally.TabIndex = 171
        Me.chkStoreCredentialsGlobally.Text = StringTable.StringTable.GetMessageText(385680)
        Me.chkStoreCredentialsGlobally.UseVisualStyleBackColor = True
        Me.chkStoreCredentialsGlobally.Visible = False
        '
        'chkXeroManual
        '
        Me.chkXeroManual.Controls.Add(Me.chkXeroFullManual)
        ' chkXeroManual hosts chkXeroFullManual, so the child's coordinates are relative to this
        ' group.
        SetCheckContainerHidden(Me.chkXeroManual, False)
        Me.chkXeroManual.Location = New System.Drawing.Point(119, 25)
        Me.chkXeroManual.Name = CStr(LookUpById(385736))
        Me.chkXeroManual.Size = New System.Drawing.Size(185, 39)
        Me.chkXeroManual.TabIndex = 8
        SetCheckGroupText(Me.chkXeroManual, LookUpById(385766))
        '
        'chkXeroFullManual
        '
        Me.chkXeroFullManual.AutoSize = True
        ' Relative to the group at (119, 25), the check box lands at (136, 43) in the panel. With
        ' the panel itself at (7, 3), that is (143, 46) on the form.
        Me.chkXeroFullManual.Location = New System.Drawing.Point(17, 18)
        Me.chkXeroFullManual.Name = CStr(LookUpById(385818))
        Me.chkXeroFullManual.Size = New System.Drawing.Size(161, 17)
        Me.chkXeroFullManual.TabIndex = 171
        Me.chkXeroFullManual.Text = CStr(LookUpById(385856))
        Me.chkXeroFullManual.UseVisualStyleBackColor = True
        ' Starts hidden even though its container, chkXeroManual, does not.
        Me.chkXeroFullManual.Visible = False
        '
        'btnRegFix
        '
        Me.btnRegFix.Location = New System.Drawing.Point(3, 3)
        Me.btnRegFix.Name = CStr(LookUpById(385918))
        Me.btnRegFix.Size = New System.Drawing.Size(106, 39)
        Me.btnRegFix.TabIndex = 161
        Me.btnRegFix.Text = StringTable.StringTable.GetMessageText(385940)
        Me.btnRegFix.UseVisualStyleBackColor = True
        Me.btnRegFix.Visible = False
        '
        'chkMYOB
        '
        Me.chkMYOB.AutoSize = True
        ' chkMYOB, chkPremier and chkEnterprise are the only RadioButtons in pnlCredentials, so
        ' they act as one group. Starting with chkMYOB checked leaves the other two unchecked, and
        ' checking one later clears the others.
        Me.chkMYOB.Checked = True
        Me.chkMYOB.Location = New System.Drawing.Point(10, 4)
        Me.chkMYOB.Name = CStr(LookUpById(385992))
        Me.chkMYOB.Size = New System.Drawing.Size(79, 17)
        Me.chkMYOB.TabIndex = 170
        ' Only the checked radio button of a group is reached by Tab. TabStop True here makes
        ' chkMYOB that entry point.
        Me.chkMYOB.TabStop = True
        Me.chkMYOB.Text = CStr(LookUpById(386010))
        Me.chkMYOB.UseVisualStyleBackColor = True
        '
        'chkEnterprise
        '
        Me.chkEnterprise.AutoSize = True
        ' The three radio buttons stack at y 4, 25 and 47 in a single column at x 10.
        Me.chkEnterprise.Location = New System.Drawing.Point(10, 47)
        Me.chkEnterprise.Name = CStr(LookUpById(386032))
        Me.chkEnterprise.Size = New System.Drawing.Size(106, 17)
        Me.chkEnterprise.TabIndex = 169
        Me.chkEnterprise.Text = StringTable.StringTable.GetMessageText(386062)
        Me.chkEnterprise.UseVisualStyleBackColor = True
        '
        'chkMYOBIP
        '
        Me.chkMYOBIP.Controls.Add(Me.txtMYOBIP)
        ' chkMYOBIP is the only uctGroupCheck passed True here. chkXeroManual, chkJobCosting,
        ' chkMaxTimeoutMYOB and chkSplitTimesheetBatches are all passed False.
        SetCheckContainerHidden(Me.chkMYOBIP, True)
        ' The group spans y 230 to 254, inside the panel's 257-px height.
        Me.chkMYOBIP.Location = New System.Drawing.Point(3, 230)
        Me.chkMYOBIP.Name = StringTable.StringTable.GetMessageText(386096)
        Me.chkMYOBIP.Size = New System.Drawing.Size(275, 24)
        Me.chkMYOBIP.TabIndex = 163
        SetCheckGroupText(Me.chkMYOBIP, LookUpById(386118))
        Me.chkMYOBIP.Visible = False
        '
        'txtMYOBIP
        '
        Me.txtMYOBIP.Location = New System.Drawing.Point(135, 0)
        Me.txtMYOBIP.Name = CStr(LookUpById(386162))
        Me.txtMYOBIP.Size = New System.Drawing.Size(135, 20)
        Me.txtMYOBIP.TabIndex = 7
        ' The box starts with a looked-up default text instead of empty.
        Me.txtMYOBIP.Text = CStr(LookUpById(261492))
        '
        'txtMyMYOBPassword
        '
        Me.txtMyMYOBPassword.Location = New System.Drawing.Point(126, 124)
        Me.txtMyMYOBPassword.Name = StringTable.StringTable.GetMessageText(386184)
        Me.txtMyMYOBPassword.Size = New System.Drawing.Size(147, 20)
        Me.txtMyMYOBPassword.TabIndex = 166
        ' Typed characters are shown masked with the system password character.
        Me.txtMyMYOBPassword.UseSystemPasswordChar = True
        Me.txtMyMYOBPassword.Visible = False
        '
        'chkPremier
        '
        Me.chkPremier.AutoSize = True
        Me.chkPremier.Location = New System.Drawing.Point(10, 25)
        Me.chkPremier.Name = StringTable.StringTable.GetMessageText(386222)
        Me.chkPremier.Size = New System.Drawing.Size(94, 17)
        Me.chkPremier.TabIndex = 168
        Me.chkPremier.Text = StringTable.StringTable.GetMessageText(386246)
        Me.chkPremier.UseVisualStyleBackColor = True
        '
        'lblMyMYOBPassword
        '
        Me.lblMyMYOBPassword.AutoSize = True
        Me.lblMyMYOBPassword.Location = New System.Drawing.Point(14, 127)
        Me.lblMyMYOBPassword.Name = CStr(LookUpById(386274))
        Me.lblMyMYOBPassword.Size = New System.Drawing.Size(106, 13)
        Me.lblMyMYOBPassword.TabIndex = 167
        Me.lblMyMYOBPassword.Text = CStr(LookUpById(386312))
        Me.lblMyMYOBPassword.Visible = False
        '
        'txtMyMYOBEmail
        '
        Me.txtMyMYOBEmail.Location = New System.Drawing.Point(126, 95)
        Me.txtMyMYOBEmail.Name = StringTable.StringTable.GetMessageText(386350)
        Me.txtMyMYOBEmail.Size = New System.Drawing.Size(147, 20)
        Me.txtMyMYOBEmail.TabIndex = 164
        Me.txtMyMYOBEmail.Visible = False
        '
        'chkPrompt
        '
        Me.chkPrompt.AutoSize = True
        Me.chkPrompt.Location = New System.Drawing.Point(129, 4)
        Me.chkPrompt.Name = StringTable.StringTable.GetMessageText(386382)
        Me.chkPrompt.Size = New System.Drawing.Size(153, 17)
        Me.chkPrompt.TabIndex = 159
        Me.chkPrompt.Text = StringTable.StringTable.GetMessageText(386404)
        Me.chkPrompt.UseVisualStyleBackColor = True
        '
        'lblMyMYOBEmail
        '
        Me.lblMyMYOBEmail.Location = New System.Drawing.Point(13, 98)
        Me.lblMyMYOBEmail.Name = CStr(LookUpById(386464))
        Me.lblMyMYOBEmail.Size = New System.Drawing.Size(103, 17)
        Me.lblMyMYOBEmail.TabIndex = 165
        Me.lblMyMYOBEmail.Text = CStr(LookUpById(386496))
        ' AutoSize is off, so the fixed 103-px width and MiddleRight alignment keep the text flush
        ' against the field.
        Me.lblMyMYOBEmail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblMyMYOBEmail.Visible = False
        '
        'chkXeroIndividually
        '
        Me.chkXeroIndividually.AutoSize = True
        ' Starts hidden, at y 207, between txtPassword, which ends at 201, and chkMYOBIP at 230.
        Me.chkXeroIndividually.Location = New System.Drawing.Point(37, 207)
        Me.chkXeroIndividually.Name = StringTable.StringTable.GetMessageText(386528)
        Me.chkXeroIndividually.Size = New System.Drawing.Size(236, 17)
        Me.chkXeroIndividually.TabIndex = 162
        Me.chkXeroIndividually.Text = CStr(LookUpById(386570))
        Me.chkXeroIndividually.UseVisualStyleBackColor = True
        Me.chkXeroIndividually.Visible = False
        '
        'lblUserId
        '
        Me.lblUserId.Location = New System.Drawing.Point(4, 158)
        Me.lblUserId.Name = StringTable.StringTable.GetMessageText(386662)
        Me.lblUserId.Size = New System.Drawing.Size(116, 17)
        Me.lblUserId.TabIndex = 153
        Me.lblUserId.Text = CStr(LookUpById(227080))
        Me.lblUserId.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboDriver
        '
        Me.cboDriver.FormattingEnabled = True
        Me.cboDriver.Location = New System.Drawing.Point(126, 124)
        Me.cboDriver.Name = CStr(LookUpById(386684))
        Me.cboDriver.Size = New System.Drawing.Size(147, 21)
        Me.cboDriver.TabIndex = 156
        '
        'cboConnect
        '
        Me.cboConnect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ' Starts disabled together with lblConnect, so the combo and its caption grey out as a
        ' pair.
        Me.cboConnect.Enabled = False
        Me.cboConnect.FormattingEnabled = True
        Me.cboConnect.Items.AddRange(New Object() {LookUpById(150000), LookUpById(386706), LookUpById(386724)})
        Me.cboConnect.Location = New System.Drawing.Point(126, 95)
        Me.cboConnect.Name = StringTable.StringTable.GetMessageText(386738)
        Me.cboConnect.Size = New System.Drawing.Size(147, 21)
        Me.cboConnect.TabIndex = 158
        '
        'lblDriver
        '
        Me.lblDriver.AutoSize = True
        Me.lblDriver.Location = New System.Drawing.Point(48, 127)
        Me.lblDriver.Name = StringTable.StringTable.GetMessageText(386762)
        Me.lblDriver.Size = New System.Drawing.Size(70, 13)
        Me.lblDriver.TabIndex = 155
        Me.lblDriver.Text = StringTable.StringTable.GetMessageText(386784)
        '
        'lblConnect
        '
        Me.lblConnect.AutoSize = True
        Me.lblConnect.Enabled = False
        Me.lblConnect.Location = New System.Drawing.Point(29, 98)
        Me.lblConnect.Name = CStr(LookUpById(386812))
        Me.lblConnect.Size = New System.Drawing.Size(87, 13)
        Me.lblConnect.TabIndex = 157
        Me.lblConnect.Text = CStr(LookUpById(386836))
        '
        'txtUserID
        '
        Me.txtUserID.Location = New System.Drawing.Point(126, 155)
        Me.txtUserID.Name = CStr(LookUpById(227012))
        Me.txtUserID.Size = New System.Drawing.Size(147, 20)
        Me.txtUserID.TabIndex = 151
        Me.txtUserID.Text = CStr(LookUpById(227034))
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(4, 184)
        Me.lblPassword.Name = CStr(LookUpById(228032))
        Me.lblPassword.Size = New System.Drawing.Size(114, 17)
        Me.lblPassword.TabIndex = 154
        Me.lblPassword.Text = StringTable.StringTable.GetMessageText(226980)
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(126, 181)
        Me.txtPassword.Name = StringTable.StringTable.GetMessageText(219580)
        Me.txtPassword.Size = New System.Drawing.Size(147, 20)
        Me.txtPassword.TabIndex = 152
        ' Masked like txtMyMYOBPassword.
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'btnTranslate
        '
        Me.btnTranslate.Location = New System.Drawing.Point(119, 530)
        Me.btnTranslate.Name = CStr(LookUpById(386872))
        Me.btnTranslate.Size = New System.Drawing.Size(100, 39)
        Me.btnTranslate.TabIndex = 141
        Me.btnTranslate.Text = StringTable.StringTable.GetMessageText(386900)
        Me.btnTranslate.UseVisualStyleBackColor = True
        Me.btnTranslate.Visible = False
        '
        'lblDefaultTrack
        '
        Me.lblDefaultTrack.AutoSize = True
        ' Hidden caption for txtDefaultTrack. The text box's right edge, 382 + 100 = 482, stays
        ' clear of btnOK at 523.
        Me.lblDefaultTrack.Location = New System.Drawing.Point(247, 551)
        Me.lblDefaultTrack.Name = StringTable.StringTable.GetMessageText(386954)
        Me.lblDefaultTrack.Size = New System.Drawing.Size(129, 13)
        Me.lblDefaultTrack.TabIndex = 142
        Me.lblDefaultTrack.Text = CStr(LookUpById(386988))
        Me.lblDefaultTrack.Visible = False
        '
        'txtDefaultTrack
        '
        Me.txtDefaultTrack.Location = New System.Drawing.Point(382, 548)
        Me.txtDefaultTrack.Name = StringTable.StringTable.GetMessageText(387044)
        Me.txtDefaultTrack.Size = New System.Drawing.Size(100, 20)
        Me.txtDefaultTrack.TabIndex = 143
        Me.txtDefaultTrack.Visible = False
        '
        'cboTimesheetStatus
        '
        Me.cboTimesheetStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimesheetStatus.FormattingEnabled = True
        ' The items use ids 147072 and 365742, the first through GetMessageText and the second
        ' through LookUpById. cboJobType uses the same two ids, both through LookUpById.
        Me.cboTimesheetStatus.Items.AddRange(New Object() {StringTable.StringTable.GetMessageText(147072), LookUpById(365742)})
        ' The combo is set 4 px higher than its label (472 against 476) to line up their text
        ' baselines. Both start hidden.
        Me.cboTimesheetStatus.Location = New System.Drawing.Point(110, 472)
        Me.cboTimesheetStatus.Name = CStr(LookUpById(387078))
        Me.cboTimesheetStatus.Size = New System.Drawing.Size(121, 21)
        Me.cboTimesheetStatus.TabIndex = 146
        Me.cboTimesheetStatus.Visible = False
        '
        'lblTimesheetStatus
        '
        Me.lblTimesheetStatus.AutoSize = True
        Me.lblTimesheetStatus.Location = New System.Drawing.Point(8, 476)
        Me.lblTimesheetStatus.Name = StringTable.StringTable.GetMessageText(387116)
        Me.lblTimesheetStatus.Size = New System.Drawing.Size(96, 13)
        Me.lblTimesheetStatus.TabIndex = 147
        Me.lblTimesheetStatus.Text = CStr(LookUpById(387156))
        Me.lblTimesheetStatus.Visible = False
        '
        'btnTimesheetColOrder
        '
        Me.btnTimesheetColOrder.Location = New System.Drawing.Point(12, 501)
        Me.btnTimesheetColOrder.Name = CStr(LookUpById(387196))
        Me.btnTimesheetColOrder.Size = New System.Drawing.Size(150, 23)
        Me.btnTimesheetColOrder.TabIndex = 149
        Me.btnTimesheetColOrder.Text = CStr(LookUpById(387240))
        Me.btnTimesheetColOrder.UseVisualStyleBackColor = True
        Me.btnTimesheetColOrder.Visible = False
        '
        'chkJobCosting
        '
        Me.chkJobCosting.Controls.Add(Me.cboJobType)
        Me.chkJobCosting.Controls.Add(Me.chkByRole)
        Me.chkJobCosting.Controls.Add(Me.chkByDepartment)
        Me.chkJobCosting.Controls.Add(Me.radByRole)
        Me.chkJobCosting.Controls.Add(Me.radByDepartment)
        SetCheckContainerHidden(Me.chkJobCosting, False)
        ' The group spans x 382 to 681 and y 450 to 542, inside the 690 by 575 client area. It
        ' sits just above txtDefaultTrack at y 548.
        Me.chkJobCosting.Location = New System.Drawing.Point(382, 450)
        Me.chkJobCosting.Name = CStr(LookUpById(387288))
        Me.chkJobCosting.Size = New System.Drawing.Size(299, 92)
        Me.chkJobCosting.TabIndex = 145
        SetCheckGroupText(Me.chkJobCosting, LookUpById(387318))
        Me.chkJobCosting.Visible = False
        '
        'cboJobType
        '
        Me.cboJobType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboJobType.FormattingEnabled = True
        Me.cboJobType.Items.AddRange(New Object() {LookUpById(147072), LookUpById(365742)})
        Me.cboJobType.Location = New System.Drawing.Point(33, 61)
        Me.cboJobType.Name = CStr(LookUpById(387364))
        Me.cboJobType.Size = New System.Drawing.Size(258, 21)
        Me.cboJobType.TabIndex = 147
        Me.cboJobType.Visible = False
        '
        'chkByRole
        '
        Me.chkByRole.AutoSize = True
        Me.chkByRole.Location = New System.Drawing.Point(33, 38)
        Me.chkByRole.Name = CStr(LookUpById(387388))
        Me.chkByRole.Size = New System.Drawing.Size(57, 17)
        Me.chkByRole.TabIndex = 9
        Me.chkByRole.Text = CStr(LookUpById(387410))
        Me.chkByRole.UseVisualStyleBackColor = True
        Me.chkByRole.Visible = False
        '
        'chkByDepartment
        '
        Me.chkByDepartment.AutoSize = True
        Me.chkByDepartment.Location = New System.Drawing.Point(33, 21)
        Me.chkByDepartment.Name = StringTable.StringTable.GetMessageText(387428)
        Me.chkByDepartment.Size = New System.Drawing.Size(93, 17)
        Me.chkByDepartment.TabIndex = 8
        Me.chkByDepartment.Text = CStr(LookUpById(387462))
        Me.chkByDepartment.UseVisualStyleBackColor = True
        Me.chkByDepartment.Visible = False
        '
        'radByRole
        '
        Me.radByRole.Location = New System.Drawing.Point(33, 35)
        Me.radByRole.Name = StringTable.StringTable.GetMessageText(387492)
        Me.radByRole.Size = New System.Drawing.Size(102, 21)
        Me.radByRole.TabIndex = 7
        ' radByRole and radByDepartment are the only RadioButtons in chkJobCosting, so checking
        ' one clears the other. Neither starts checked.
        Me.radByRole.TabStop = True
        Me.radByRole.Text = CStr(LookUpById(387410))
        Me.radByRole.UseVisualStyleBackColor = True
        '
        'radByDepartment
        '
        Me.radByDepartment.Location = New System.Drawing.Point(33, 18)
        Me.radByDepartment.Name = CStr(LookUpById(387514))
        Me.radByDepartment.Size = New System.Drawing.Size(102, 21)
        ' Inside the group, tab order runs radByDepartment (0), radByRole (7), chkByDepartment
        ' (8), chkByRole (9), then cboJobType (147).
        Me.radByDepartment.TabIndex = 0
        Me.radByDepartment.TabStop = True
        Me.radByDepartment.Text = CStr(LookUpById(387462))
        Me.radByDepartment.UseVisualStyleBackColor = True
        '
        'chkMaxTimeoutMYOB
        '
        Me.chkMaxTimeoutMYOB.Controls.Add(Me.lblSecondsBeforeTimeout)
        Me.chkMaxTimeoutMYOB.Controls.Add(Me.updMaxTimeoutMYOB)
        SetCheckContainerHidden(Me.chkMaxTimeoutMYOB, False)
        ' This group almost coincides with chkSplitTimesheetBatches, at (320, 162) against (318,
        ' 161), both 361 by 56. The split group is added to the form first, so it draws on top
        ' when both are visible.
        Me.chkMaxTimeoutMYOB.Location = New System.Drawing.Point(320, 162)
        Me.chkMaxTimeoutMYOB.Name = CStr(LookUpById(387548))
        Me.chkMaxTimeoutMYOB.Size = New System.Drawing.Size(361, 56)
        Me.chkMaxTimeoutMYOB.TabIndex = 144
        Me.chkMaxTimeoutMYOB.Text = CStr(LookUpById(387586))
        Me.chkMaxTimeoutMYOB.Visible = False
        '
        'lblSecondsBeforeTimeout
        '
        Me.lblSecondsBeforeTimeout.AutoSize = True
        Me.lblSecondsBeforeTimeout.Location = New System.Drawing.Point(27, 26)
        Me.lblSecondsBeforeTimeout.Name = CStr(LookUpById(387632))
        Me.lblSecondsBeforeTimeout.Size = New System.Drawing.Size(119, 13)
        Me.lblSecondsBeforeTimeout.TabIndex = 8
        Me.lblSecondsBeforeTimeout.Text = CStr(LookUpById(387682))
        '
        'updMaxTimeoutMYOB
        '
        Me.updMaxTimeoutMYOB.Location = New System.Drawing.Point(190, 24)
        ' Decimal(Int32()) takes the low, middle and high 32-bit words plus a flags word. {3000,
        ' 0, 0, 0} is simply 3000 with scale 0. The Minimum keeps its default of 0.
        Me.updMaxTimeoutMYOB.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.updMaxTimeoutMYOB.Name = CStr(LookUpById(387730))
        Me.updMaxTimeoutMYOB.Size = New System.Drawing.Size(69, 20)
        Me.updMaxTimeoutMYOB.TabIndex = 7
        ' The initial 120 lies within 0 to 3000. It is validated at EndInit further down.
        Me.updMaxTimeoutMYOB.Value = New Decimal(New Integer() {120, 0, 0, 0})
        '
        'chkEnableServiceItems
        '
        Me.chkEnableServiceItems.AutoSize = True
        Me.chkEnableServiceItems.Location = New System.Drawing.Point(330, 224)
        Me.chkEnableServiceItems.Name = StringTable.StringTable.GetMessageText(387768)
        Me.chkEnableServiceItems.Size = New System.Drawing.Size(185, 17)
        Me.chkEnableServiceItems.TabIndex = 150
        Me.chkEnableServiceItems.Text = CStr(LookUpById(387814))
        Me.chkEnableServiceItems.UseVisualStyleBackColor = True
        Me.chkEnableServiceItems.Visible = False
        '
        'chkEnableSuppliers
        '
        Me.chkEnableSuppliers.AutoSize = True
        ' chkEnableSuppliers sits 23 px below chkEnableServiceItems in the same column at x 330.
        Me.chkEnableSuppliers.Location = New System.Drawing.Point(330, 247)
        Me.chkEnableSuppliers.Name = StringTable.StringTable.GetMessageText(387882)
        Me.chkEnableSuppliers.Size = New System.Drawing.Size(206, 17)
        Me.chkEnableSuppliers.TabIndex = 151
        Me.chkEnableSuppliers.Text = CStr(LookUpById(387922))
        Me.chkEnableSuppliers.UseVisualStyleBackColor = True
        Me.chkEnableSuppliers.Visible = False
        '
        'chkSplitTimesheetBatches
        '
        Me.chkSplitTimesheetBatches.Controls.Add(Me.Label1)
        Me.chkSplitTimesheetBatches.Controls.Add(Me.updSplitTimesheetBatches)
        SetCheckContainerHidden(Me.chkSplitTimesheetBatches, False)
        Me.chkSplitTimesheetBatches.Location = New System.Drawing.Point(318, 161)
        Me.chkSplitTimesheetBatches.Name = StringTable.StringTable.GetMessageText(387998)
        Me.chkSplitTimesheetBatches.Size = New System.Drawing.Size(361, 56)
        Me.chkSplitTimesheetBatches.TabIndex = 152
        SetCheckGroupText(Me.chkSplitTimesheetBatches, StringTable.StringTable.GetMessageText(388050))
        Me.chkSplitTimesheetBatches.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(92, 26)
        Me.Label1.Name = CStr(LookUpById(35168))
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = CStr(LookUpById(388116))
        '
        'updSplitTimesheetBatches
        '
        Me.updSplitTimesheetBatches.Location = New System.Drawing.Point(16, 24)
        ' The words combine as 2 × 4294967296 + 1410065407 = 9999999999. That is the Maximum, with
        ' scale 0 and the default Minimum of 0.
        Me.updSplitTimesheetBatches.Maximum = New Decimal(New Integer() {1410065407, 2, 0, 0})
        Me.updSplitTimesheetBatches.Name = StringTable.StringTable.GetMessageText(388150)
        Me.updSplitTimesheetBatches.Size = New System.Drawing.Size(69, 20)
        Me.updSplitTimesheetBatches.TabIndex = 7
        ' The starting Value of 50 lies well inside 0 to 9999999999.
        Me.updSplitTimesheetBatches.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'frmSettingsDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ' The client area is 690 by 575. The right-most controls end at 681 and the bottom row at
        ' 569.
        Me.ClientSize = New System.Drawing.Size(690, 575)
        ' With ControlBox off, the title bar shows no system menu and no close, minimise or
        ' maximise buttons.
        Me.ControlBox = False
        ' Add order sets z-order on the form: chkSplitTimesheetBatches, added first, sits above
        ' chkMaxTimeoutMYOB, which overlaps it and is added later.
        Me.Controls.Add(Me.chkSplitTimesheetBatches)
        Me.Controls.Add(Me.chkEnableSuppliers)
        Me.Controls.Add(Me.chkEnableServiceItems)
        Me.Controls.Add(Me.pnlCredentials)
        Me.Controls.Add(Me.btnTimesheetColOrder)
        Me.Controls.Add(Me.lblTimesheetStatus)
        Me.Controls.Add(Me.cboTimesheetStatus)
        Me.Controls.Add(Me.chkJobCosting)
        Me.Controls.Add(Me.chkMaxTimeoutMYOB)
        Me.Controls.Add(Me.txtDefaultTrack)
        Me.Controls.Add(Me.lblDefaultTrack)
        Me.Controls.Add(Me.btnTranslate)
        Me.Controls.Add(Me.chkAllocMYOBStartPeriod)
        Me.Controls.Add(Me.grpSynch)
        Me.Controls.Add(Me.grpStores)
        Me.Controls.Add(Me.btnMappings)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        ' The fixed single border, together with the cleared maximise and minimise boxes, keeps
        ' the designed size, so the anchors inside grpStores never have to move anything.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringTable.StringTable.GetMessageText(388202)
        ' The dialog gets no taskbar entry of its own and opens centred on the screen.
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = StringTable.StringTable.GetMessageText(388232)
        ' Each ResumeLayout(False) re-enables layout without running it. The PerformLayout calls
        ' that follow some containers, and the form's final PerformLayout, then run the deferred
        ' layout once.
        Me.grpStores.ResumeLayout(False)
        Me.grpSynch.ResumeLayout(False)
        Me.radOnlyCheckHourly.ResumeLayout(False)
        Me.radOnlyCheckHourly.PerformLayout()
        Me.pnlCredentials.ResumeLayout(False)
        Me.pnlCredentials.PerformLayout()
        Me.chkXeroManual.ResumeLayout(False)
        Me.chkXeroManual.PerformLayout()
        Me.chkMYOBIP.ResumeLayout(False)
        Me.chkMYOBIP.PerformLayout()
        Me.chkJobCosting.ResumeLayout(False)
        Me.chkJobCosting.PerformLayout()
        Me.chkMaxTimeoutMYOB.ResumeLayout(False)
        Me.chkMaxTimeoutMYOB.PerformLayout()
        ' Leaving initialisation mode is where Value is checked against Minimum and Maximum. Here
        ' 120 lies in 0 to 3000.
        CType(Me.updMaxTimeoutMYOB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.chkSplitTimesheetBatches.ResumeLayout(False)
        Me.chkSplitTimesheetBatches.PerformLayout()
        ' The same check for the batch size: 50 lies in 0 to 9999999999.
        CType(Me.updSplitTimesheetBatches, System.ComponentModel.ISupportInitialize).EndInit()
        ' The form's own layout runs last, after all nested containers have been resumed.
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
