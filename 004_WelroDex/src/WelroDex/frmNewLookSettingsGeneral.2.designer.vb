Namespace WelroDex
Partial Class frmNewLookSettingsGeneral
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsGeneral))
        Me.pnlPureAPIOnly = New System.Windows.Forms.GroupBox()
        Me.nchkShowClocktimes = New NewCheckBox()
        Me.nchkShowPaidTimes = New NewCheckBox()
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.nlchkMobileClockingByDefault = New NewCheckBox()
        Me.NewLabel20 = New NewLabel()
        Me.nckEnableOnboarding = New NewCheckBox()
        Me.nckShowSurnamesFirst = New NewCheckBox()
        Me.nlchkEnableMobileProximityCheck = New NewCheckBox()
        Me.nckDepartments = New NewCheckBox()
        Me.nckLegacyLook = New NewCheckBox()
        Me.nlRBResize = New NewGroupCheck()
        Me.nlRB = New NewButton()
        Me.nlRBDefault = New NewButton()
        Me.nlRBWidthMinus = New NewButton()
        Me.nlRBFontPlus = New NewButton()
        Me.nlRBFontMinus = New NewButton()
        Me.nlRBWidthPlus = New NewButton()
        Me.nckQualifications = New NewCheckBox()
        Me.nckLateMessage = New NewGroupCheck()
        Me.nudLateMessage = New NewNumericUpDown()
        Me.ntbReplyTo = New NewTextBox()
        Me.NewLabel1 = New NewLabel()
        Me.nckEnableSearching = New NewCheckBox()
        Me.nckDisplayClockNotes = New NewGroupCheck()
        Me.nudClockNotesSecs = New NewNumericUpDown()
        Me.nckEnterTimesManually = New NewCheckBox()
        Me.nckTrackWagePcnt = New NewGroupCheck()
        Me.nckWagePcntByDept = New NewCheckBox()
        Me.nraGP = New NewRadioButton()
        Me.nraSales = New NewRadioButton()
        Me.nckHighlightWagePcnt = New NewGroupCheck()
        Me.nudWagePcnt = New NewNumericUpDown()
        Me.nudMinSplitLength = New NewNumericUpDown()
        Me.NewLabel2 = New NewLabel()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.nlbtnUpdateSportal = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.nbtPortalSetup = New NewButton()
        Me.nbtDone = New NewButton()
        Me.NewTitleBar1 = New NewTitleBar()
        Me.TipInfo = New System.Windows.Forms.ToolTip(Me._components)
        Me.pnlPureAPIOnly.SuspendLayout()
        Me.pnlControls.SuspendLayout()
        Me.nlRBResize.SuspendLayout()
        Me.nckLateMessage.SuspendLayout()
        CType(Me.nudLateMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nckDisplayClockNotes.SuspendLayout()
        CType(Me.nudClockNotesSecs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nckTrackWagePcnt.SuspendLayout()
        Me.nckHighlightWagePcnt.SuspendLayout()
        CType(Me.nudWagePcnt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMinSplitLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPureAPIOnly
        '
        Me.pnlPureAPIOnly.Controls.Add(Me.nchkShowClocktimes)
        Me.pnlPureAPIOnly.Controls.Add(Me.nchkShowPaidTimes)
        Me.pnlPureAPIOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.pnlPureAPIOnly.Location = New System.Drawing.Point(527, 478)
        Me.pnlPureAPIOnly.Name = "pnlPureAPIOnly"
        Me.pnlPureAPIOnly.Size = New System.Drawing.Size(314, 100)
        Me.pnlPureAPIOnly.TabIndex = 221
        Me.pnlPureAPIOnly.TabStop = False
        Me.pnlPureAPIOnly.Text = "Calculate Department Wage % by"
        '
        'nchkShowClocktimes
        '
        Me.nchkShowClocktimes.AutoSize = True
        Me.nchkShowClocktimes.BackColor = System.Drawing.Color.Transparent
        Me.nchkShowClocktimes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkShowClocktimes.ForeColor = System.Drawing.Color.Transparent
        Me.nchkShowClocktimes.Highlight = False
        Me.nchkShowClocktimes.Location = New System.Drawing.Point(16, 19)
        Me.nchkShowClocktimes.Name = "nchkShowClocktimes"
        Me.nchkShowClocktimes.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkShowClocktimes.Size = New System.Drawing.Size(245, 33)
        Me.nchkShowClocktimes.TabIndex = 218
        Me.nchkShowClocktimes.Text = "Show Clock times on the roster by default"
        Me.nchkShowClocktimes.UseVisualStyleBackColor = False
        Me.nchkShowClocktimes.Visible = False
        '
        'nchkShowPaidTimes
        '
        Me.nchkShowPaidTimes.AutoSize = True
        Me.nchkShowPaidTimes.BackColor = System.Drawing.Color.Transparent
        Me.nchkShowPaidTimes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkShowPaidTimes.ForeColor = System.Drawing.Color.Transparent
        Me.nchkShowPaidTimes.Highlight = False
        Me.nchkShowPaidTimes.Location = New System.Drawing.Point(16, 53)
        Me.nchkShowPaidTimes.Name = "nchkShowPaidTimes"
        Me.nchkShowPaidTimes.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkShowPaidTimes.Size = New System.Drawing.Size(286, 33)
        Me.nchkShowPaidTimes.TabIndex = 219
        Me.nchkShowPaidTimes.Text = "Show paid shift times by default"
        Me.nchkShowPaidTimes.UseVisualStyleBackColor = False
        '
        'pnlControls
        '
        Me.pnlControls.AutoScroll = True
        Me.pnlControls.Controls.Add(Me.nlchkMobileClockingByDefault)
        Me.pnlControls.Controls.Add(Me.NewLabel20)
        Me.pnlControls.Controls.Add(Me.pnlPureAPIOnly)
        Me.pnlControls.Controls.Add(Me.nckEnableOnboarding)
        Me.pnlControls.Controls.Add(Me.nckShowSurnamesFirst)
        Me.pnlControls.Controls.Add(Me.nlchkEnableMobileProximityCheck)
        Me.pnlControls.Controls.Add(Me.nckDepartments)
        Me.pnlControls.Controls.Add(Me.nckLegacyLook)
        Me.pnlControls.Controls.Add(Me.nlRBResize)
        Me.pnlControls.Controls.Add(Me.nckQualifications)
        Me.pnlControls.Controls.Add(Me.nckLateMessage)
        Me.pnlControls.Controls.Add(Me.ntbReplyTo)
        Me.pnlControls.Controls.Add(Me.NewLabel1)
        Me.pnlControls.Controls.Add(Me.nckEnableSearching)
        Me.pnlControls.Controls.Add(Me.nckDisplayClockNotes)
        Me.pnlControls.Controls.Add(Me.nckEnterTimesManually)
        Me.pnlControls.Controls.Add(Me.nckTrackWagePcnt)
        Me.pnlControls.Controls.Add(Me.nudMinSplitLength)
        Me.pnlControls.Controls.Add(Me.NewLabel2)
        Me.pnlControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlControls.Location = New System.Drawing.Point(3, 99)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(882, 555)
        Me.pnlControls.TabIndex = 223
        '
        'nlchkMobileClockingByDefault
        '
        Me.nlchkMobileClockingByDefault.AutoSize = True
        Me.nlchkMobileClockingByDefault.BackColor = System.Drawing.Color.Transparent
        Me.nlchkMobileClockingByDefault.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkMobileClockingByDefault.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkMobileClockingByDefault.Highlight = False
        Me.nlchkMobileClockingByDefault.Location = New System.Drawing.Point(3, 505)
        Me.nlchkMobileClockingByDefault.Name = "nlchkMobileClockingByDefault"
        Me.nlchkMobileClockingByDefault.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkMobileClockingByDefault.Size = New System.Drawing.Size(518, 33)
        Me.nlchkMobileClockingByDefault.TabIndex = 223
        Me.nlchkMobileClockingByDefault.Text = "Default to Mobile Clocking when employees add his/her times"
        Me.nlchkMobileClockingByDefault.UseVisualStyleBackColor = False
        Me.nlchkMobileClockingByDefault.Visible = False
        '
        'NewLabel20
        '
        Me.NewLabel20.AutoSize = True
        Me.NewLabel20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel20.Location = New System.Drawing.Point(8, 10)
        Me.NewLabel20.Name = "NewLabel20"
        Me.NewLabel20.Size = New System.Drawing.Size(128, 18)
        Me.NewLabel20.TabIndex = 211
        Me.NewLabel20.Text = "Displayed text(s)"
        '
        'nckEnableOnboarding
        '
        Me.nckEnableOnboarding.AutoSize = True
        Me.nckEnableOnboarding.BackColor = System.Drawing.Color.Transparent
        Me.nckEnableOnboarding.Checked = True
        Me.nckEnableOnboarding.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nckEnableOnboarding.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckEnableOnboarding.ForeColor = System.Drawing.Color.Transparent
        Me.nckEnableOnboarding.Highlight = False
        Me.nckEnableOnboarding.Location = New System.Drawing.Point(4, 75)
        Me.nckEnableOnboarding.Name = "nckEnableOnboarding"
        Me.nckEnableOnboarding.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckEnableOnboarding.Size = New System.Drawing.Size(177, 33)
        Me.nckEnableOnboarding.TabIndex = 222
        Me.nckEnableOnboarding.Text = "Enable onboarding process"
        Me.nckEnableOnboarding.UseVisualStyleBackColor = False
        '
        'nckShowSurnamesFirst
        '
        Me.nckShowSurnamesFirst.AutoSize = True
        Me.nckShowSurnamesFirst.BackColor = System.Drawing.Color.Transparent
        Me.nckShowSurnamesFirst.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckShowSurnamesFirst.ForeColor = System.Drawing.Color.Transparent
        Me.nckShowSurnamesFirst.Highlight = False
        Me.nckShowSurnamesFirst.Location = New System.Drawing.Point(3, 114)
        Me.nckShowSurnamesFirst.Name = "nckShowSurnamesFirst"
        Me.nckShowSurnamesFirst.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckShowSurnamesFirst.Size = New System.Drawing.Size(313, 33)
        Me.nckShowSurnamesFirst.TabIndex = 168
        Me.nckShowSurnamesFirst.Text = "Show surnames first at the Roster"
        Me.nckShowSurnamesFirst.UseVisualStyleBackColor = False
        '
        'nlchkEnableMobileProximityCheck
        '
        Me.nlchkEnableMobileProximityCheck.AutoSize = True
        Me.nlchkEnableMobileProximityCheck.BackColor = System.Drawing.Color.Transparent
        Me.nlchkEnableMobileProximityCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkEnableMobileProximityCheck.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkEnableMobileProximityCheck.Highlight = False
        Me.nlchkEnableMobileProximityCheck.Location = New System.Drawing.Point(3, 466)
        Me.nlchkEnableMobileProximityCheck.Name = "nlchkEnableMobileProximityCheck"
        Me.nlchkEnableMobileProximityCheck.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkEnableMobileProximityCheck.Size = New System.Drawing.Size(325, 33)
        Me.nlchkEnableMobileProximityCheck.TabIndex = 216
        Me.nlchkEnableMobileProximityCheck.Text = "Enable mobile proximity check"
        Me.nlchkEnableMobileProximityCheck.UseVisualStyleBackColor = False
        Me.nlchkEnableMobileProximityCheck.Visible = False
        '
        'nckDepartments
        '
        Me.nckDepartments.AutoSize = True
        Me.nckDepartments.BackColor = System.Drawing.Color.Transparent
        Me.nckDepartments.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDepartments.ForeColor = System.Drawing.Color.Transparent
        Me.nckDepartments.Highlight = False
        Me.nckDepartments.Location = New System.Drawing.Point(183, 75)
        Me.nckDepartments.Name = "nckDepartments"
        Me.nckDepartments.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDepartments.Size = New System.Drawing.Size(165, 33)
        Me.nckDepartments.TabIndex = 180
        Me.nckDepartments.Text = "Activate department support"
        Me.nckDepartments.UseVisualStyleBackColor = False
        '
        'nckLegacyLook
        '
        Me.nckLegacyLook.AutoSize = True
        Me.nckLegacyLook.BackColor = System.Drawing.Color.Transparent
        Me.nckLegacyLook.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckLegacyLook.ForeColor = System.Drawing.Color.Transparent
        Me.nckLegacyLook.Highlight = False
        Me.nckLegacyLook.Location = New System.Drawing.Point(400, 10)
        Me.nckLegacyLook.Name = "nckLegacyLook"
        Me.nckLegacyLook.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckLegacyLook.Size = New System.Drawing.Size(153, 33)
        Me.nckLegacyLook.TabIndex = 190
        Me.nckLegacyLook.Text = "Legacy Look"
        Me.nckLegacyLook.UseVisualStyleBackColor = False
        '
        'nlRBResize
        '
        Me.nlRBResize.Controls.Add(Me.nlRB)
        Me.nlRBResize.Controls.Add(Me.nlRBDefault)
        Me.nlRBResize.Controls.Add(Me.nlRBWidthMinus)
        Me.nlRBResize.Controls.Add(Me.nlRBFontPlus)
        Me.nlRBResize.Controls.Add(Me.nlRBFontMinus)
        Me.nlRBResize.Controls.Add(Me.nlRBWidthPlus)
        Me.nlRBResize.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlRBResize.HideContainer = False
        Me.nlRBResize.Location = New System.Drawing.Point(4, 545)
        Me.nlRBResize.Margin = New System.Windows.Forms.Padding(4)
        Me.nlRBResize.Name = "nlRBResize"
        Me.nlRBResize.Size = New System.Drawing.Size(450, 102)
        Me.nlRBResize.TabIndex = 214
        Me.nlRBResize.Text = "Resize to fit screen automatically (Might reset screen resolution to 1024 x 768)"
        '
        'nlRB
        '
        Me.nlRB.FlatAppearance.BorderSize = 0
        Me.nlRB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlRB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlRB.Highlight = False
        Me.nlRB.InvertBorder = False
        Me.nlRB.Location = New System.Drawing.Point(11, 33)
        Me.nlRB.Name = "nlRB"
        Me.nlRB.OverrideButtonColours = False
        Me.nlRB.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlRB.Size = New System.Drawing.Size(115, 33)
        Me.nlRB.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlRB.TabIndex = 187
        Me.nlRB.Text = "Resize to fit screen automatically"
        Me.nlRB.UseVisualStyleBackColor = False
        Me.nlRB.VeryRound = True
        '
        'nlRBDefault
        '
        Me.nlRBDefault.FlatAppearance.BorderSize = 0
        Me.nlRBDefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlRBDefault.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlRBDefault.Highlight = False
        Me.nlRBDefault.InvertBorder = False
        Me.nlRBDefault.Location = New System.Drawing.Point(349, 69)
        Me.nlRBDefault.Name = "nlRBDefault"
        Me.nlRBDefault.OverrideButtonColours = False
        Me.nlRBDefault.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlRBDefault.Size = New System.Drawing.Size(69, 33)
        Me.nlRBDefault.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlRBDefault.TabIndex = 192
        Me.nlRBDefault.Text = "Enable"
        Me.nlRBDefault.UseVisualStyleBackColor = False
        Me.nlRBDefault.VeryRound = False
        '
        'nlRBWidthMinus
        '
        Me.nlRBWidthMinus.FlatAppearance.BorderSize = 0
        Me.nlRBWidthMinus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlRBWidthMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlRBWidthMinus.Highlight = False
        Me.nlRBWidthMinus.InvertBorder = False
        Me.nlRBWidthMinus.Location = New System.Drawing.Point(11, 69)
        Me.nlRBWidthMinus.Name = "nlRBWidthMinus"
        Me.nlRBWidthMinus.OverrideButtonColours = False
        Me.nlRBWidthMinus.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlRBWidthMinus.Size = New System.Drawing.Size(69, 33)
        Me.nlRBWidthMinus.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlRBWidthMinus.TabIndex = 189
        Me.nlRBWidthMinus.Text = "Width -"
        Me.nlRBWidthMinus.UseVisualStyleBackColor = False
        Me.nlRBWidthMinus.VeryRound = False
        '
        'nlRBFontPlus
        '
        Me.nlRBFontPlus.FlatAppearance.BorderSize = 0
        Me.nlRBFontPlus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlRBFontPlus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlRBFontPlus.Highlight = False
        Me.nlRBFontPlus.InvertBorder = False
        Me.nlRBFontPlus.Location = New System.Drawing.Point(241, 69)
        Me.nlRBFontPlus.Name = "nlRBFontPlus"
        Me.nlRBFontPlus.OverrideButtonColours = False
        Me.nlRBFontPlus.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlRBFontPlus.Size = New System.Drawing.Size(69, 33)
        Me.nlRBFontPlus.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlRBFontPlus.TabIndex = 191
        Me.nlRBFontPlus.Text = "Font +"
        Me.nlRBFontPlus.UseVisualStyleBackColor = False
        Me.nlRBFontPlus.VeryRound = False
        '
        'nlRBFontMinus
        '
        Me.nlRBFontMinus.FlatAppearance.BorderSize = 0
        Me.nlRBFontMinus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlRBFontMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlRBFontMinus.Highlight = False
        Me.nlRBFontMinus.InvertBorder = False
        Me.nlRBFontMinus.Location = New System.Drawing.Point(165, 69)
        Me.nlRBFontMinus.Name = "nlRBFontMinus"
        Me.nlRBFontMinus.OverrideButtonColours = False
        Me.nlRBFontMinus.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlRBFontMinus.Size = New System.Drawing.Size(69, 33)
        Me.nlRBFontMinus.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlRBFontMinus.TabIndex = 190
        Me.nlRBFontMinus.Text = "Font -"
        Me.nlRBFontMinus.UseVisualStyleBackColor = False
        Me.nlRBFontMinus.VeryRound = False
        '
        'nlRBWidthPlus
        '
        Me.nlRBWidthPlus.FlatAppearance.BorderSize = 0
        Me.nlRBWidthPlus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlRBWidthPlus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlRBWidthPlus.Highlight = False
        Me.nlRBWidthPlus.InvertBorder = False
        Me.nlRBWidthPlus.Location = New System.Drawing.Point(90, 69)
        Me.nlRBWidthPlus.Name = "nlRBWidthPlus"
        Me.nlRBWidthPlus.OverrideButtonColours = False
        Me.nlRBWidthPlus.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlRBWidthPlus.Size = New System.Drawing.Size(69, 33)
        Me.nlRBWidthPlus.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlRBWidthPlus.TabIndex = 188
        Me.nlRBWidthPlus.Text = "Width +"
        Me.nlRBWidthPlus.UseVisualStyleBackColor = False
        Me.nlRBWidthPlus.VeryRound = False
        '
        'nckQualifications
        '
        Me.nckQualifications.AutoSize = True
        Me.nckQualifications.BackColor = System.Drawing.Color.Transparent
        Me.nckQualifications.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckQualifications.ForeColor = System.Drawing.Color.Transparent
        Me.nckQualifications.Highlight = False
        Me.nckQualifications.Location = New System.Drawing.Point(354, 75)
        Me.nckQualifications.Name = "nckQualifications"
        Me.nckQualifications.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckQualifications.Size = New System.Drawing.Size(168, 33)
        Me.nckQualifications.TabIndex = 191
        Me.nckQualifications.Text = "Qualifications"
        Me.nckQualifications.UseVisualStyleBackColor = False
        '
        'nckLateMessage
        '
        Me.nckLateMessage.Controls.Add(Me.nudLateMessage)
        Me.nckLateMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckLateMessage.HideContainer = False
        Me.nckLateMessage.Location = New System.Drawing.Point(4, 425)
        Me.nckLateMessage.Margin = New System.Windows.Forms.Padding(4)
        Me.nckLateMessage.Name = "nckLateMessage"
        Me.nckLateMessage.Size = New System.Drawing.Size(521, 33)
        Me.nckLateMessage.TabIndex = 189
        Me.nckLateMessage.Text = "Display Lateness Messages if staff are late for their first shift (small overlay)"
        '
        'nudLateMessage
        '
        Me.nudLateMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudLateMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudLateMessage.Location = New System.Drawing.Point(300, 0)
        Me.nudLateMessage.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudLateMessage.Maximum = New Decimal(New Integer() {-727379969, 232, 0, 0})
        Me.nudLateMessage.Minimum = New Decimal(New Integer() {9999999, 0, 0, -2147483648})
        Me.nudLateMessage.Name = "nudLateMessage"
        Me.nudLateMessage.Size = New System.Drawing.Size(60, 33)
        Me.nudLateMessage.TabIndex = 8
        '
        'ntbReplyTo
        '
        Me.ntbReplyTo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbReplyTo.EditMaskActual = Nothing
        Me.ntbReplyTo.EnableScrollBar = False
        Me.ntbReplyTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbReplyTo.HintText = ""
        Me.ntbReplyTo.Location = New System.Drawing.Point(11, 31)
        Me.ntbReplyTo.Multiline = True
        Me.ntbReplyTo.MultilineNewLook = False
        Me.ntbReplyTo.Name = "ntbReplyTo"
        Me.ntbReplyTo.ReadOnly = True
        Me.ntbReplyTo.ReadOnlyNewLook = False
        Me.ntbReplyTo.Size = New System.Drawing.Size(315, 33)
        Me.ntbReplyTo.TabIndex = 212
        Me.ntbReplyTo.TabStop = False
        Me.ntbReplyTo.UsePasswordChar = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(11, 150)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(157, 18)
        Me.NewLabel1.TabIndex = 171
        Me.NewLabel1.Text = "Max text length to allow"
        '
        'nckEnableSearching
        '
        Me.nckEnableSearching.AutoSize = True
        Me.nckEnableSearching.BackColor = System.Drawing.Color.Transparent
        Me.nckEnableSearching.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckEnableSearching.ForeColor = System.Drawing.Color.Transparent
        Me.nckEnableSearching.Highlight = False
        Me.nckEnableSearching.Location = New System.Drawing.Point(3, 175)
        Me.nckEnableSearching.Name = "nckEnableSearching"
        Me.nckEnableSearching.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckEnableSearching.Size = New System.Drawing.Size(303, 33)
        Me.nckEnableSearching.TabIndex = 169
        Me.nckEnableSearching.Text = "Display the Search Box at the Roster"
        Me.nckEnableSearching.UseVisualStyleBackColor = False
        '
        'nckDisplayClockNotes
        '
        Me.nckDisplayClockNotes.Controls.Add(Me.nudClockNotesSecs)
        Me.nckDisplayClockNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDisplayClockNotes.HideContainer = False
        Me.nckDisplayClockNotes.Location = New System.Drawing.Point(4, 383)
        Me.nckDisplayClockNotes.Margin = New System.Windows.Forms.Padding(4)
        Me.nckDisplayClockNotes.Name = "nckDisplayClockNotes"
        Me.nckDisplayClockNotes.Size = New System.Drawing.Size(352, 33)
        Me.nckDisplayClockNotes.TabIndex = 176
        Me.nckDisplayClockNotes.Text = "Display Clocking Notes for   seconds after clocking on / off"
        '
        'nudClockNotesSecs
        '
        Me.nudClockNotesSecs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudClockNotesSecs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudClockNotesSecs.Location = New System.Drawing.Point(204, 0)
        Me.nudClockNotesSecs.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudClockNotesSecs.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudClockNotesSecs.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudClockNotesSecs.Name = "nudClockNotesSecs"
        Me.nudClockNotesSecs.Size = New System.Drawing.Size(60, 33)
        Me.nudClockNotesSecs.TabIndex = 8
        Me.nudClockNotesSecs.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'nckEnterTimesManually
        '
        Me.nckEnterTimesManually.AutoSize = True
        Me.nckEnterTimesManually.BackColor = System.Drawing.Color.Transparent
        Me.nckEnterTimesManually.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckEnterTimesManually.ForeColor = System.Drawing.Color.Transparent
        Me.nckEnterTimesManually.Highlight = False
        Me.nckEnterTimesManually.Location = New System.Drawing.Point(344, 175)
        Me.nckEnterTimesManually.Name = "nckEnterTimesManually"
        Me.nckEnterTimesManually.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckEnterTimesManually.Size = New System.Drawing.Size(229, 33)
        Me.nckEnterTimesManually.TabIndex = 170
        Me.nckEnterTimesManually.Text = "Enable Late Night Clock Off"
        Me.nckEnterTimesManually.UseVisualStyleBackColor = False
        '
        'nckTrackWagePcnt
        '
        Me.nckTrackWagePcnt.Controls.Add(Me.nckWagePcntByDept)
        Me.nckTrackWagePcnt.Controls.Add(Me.nraGP)
        Me.nckTrackWagePcnt.Controls.Add(Me.nraSales)
        Me.nckTrackWagePcnt.Controls.Add(Me.nckHighlightWagePcnt)
        Me.nckTrackWagePcnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckTrackWagePcnt.HideContainer = False
        Me.nckTrackWagePcnt.Location = New System.Drawing.Point(4, 215)
        Me.nckTrackWagePcnt.Margin = New System.Windows.Forms.Padding(4)
        Me.nckTrackWagePcnt.Name = "nckTrackWagePcnt"
        Me.nckTrackWagePcnt.Size = New System.Drawing.Size(483, 159)
        Me.nckTrackWagePcnt.TabIndex = 175
        Me.nckTrackWagePcnt.Text = "Track % modification in the Time Window"
        '
        'nckWagePcntByDept
        '
        Me.nckWagePcntByDept.AutoSize = True
        Me.nckWagePcntByDept.BackColor = System.Drawing.Color.Transparent
        Me.nckWagePcntByDept.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckWagePcntByDept.ForeColor = System.Drawing.Color.Transparent
        Me.nckWagePcntByDept.Highlight = False
        Me.nckWagePcntByDept.Location = New System.Drawing.Point(19, 117)
        Me.nckWagePcntByDept.Name = "nckWagePcntByDept"
        Me.nckWagePcntByDept.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckWagePcntByDept.Size = New System.Drawing.Size(332, 33)
        Me.nckWagePcntByDept.TabIndex = 11
        Me.nckWagePcntByDept.Text = "Apply % modification setting by department"
        Me.nckWagePcntByDept.UseVisualStyleBackColor = False
        '
        'nraGP
        '
        Me.nraGP.AutoSize = True
        Me.nraGP.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraGP.Highlight = False
        Me.nraGP.Location = New System.Drawing.Point(133, 37)
        Me.nraGP.Name = "nraGP"
        Me.nraGP.Size = New System.Drawing.Size(154, 33)
        Me.nraGP.TabIndex = 10
        Me.nraGP.TabStop = True
        Me.nraGP.Text = "Gross Profit %"
        Me.nraGP.UseVisualStyleBackColor = False
        '
        'nraSales
        '
        Me.nraSales.AutoSize = True
        Me.nraSales.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraSales.Highlight = False
        Me.nraSales.Location = New System.Drawing.Point(19, 37)
        Me.nraSales.Name = "nraSales"
        Me.nraSales.Size = New System.Drawing.Size(108, 33)
        Me.nraSales.TabIndex = 9
        Me.nraSales.TabStop = True
        Me.nraSales.Text = "Sales"
        Me.nraSales.UseVisualStyleBackColor = False
        '
        'nckHighlightWagePcnt
        '
        Me.nckHighlightWagePcnt.Controls.Add(Me.nudWagePcnt)
        Me.nckHighlightWagePcnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckHighlightWagePcnt.HideContainer = False
        Me.nckHighlightWagePcnt.Location = New System.Drawing.Point(19, 77)
        Me.nckHighlightWagePcnt.Margin = New System.Windows.Forms.Padding(4)
        Me.nckHighlightWagePcnt.Name = "nckHighlightWagePcnt"
        Me.nckHighlightWagePcnt.Size = New System.Drawing.Size(463, 33)
        Me.nckHighlightWagePcnt.TabIndex = 8
        Me.nckHighlightWagePcnt.Text = "Highlight if % exceeds this value"
        '
        'nudWagePcnt
        '
        Me.nudWagePcnt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudWagePcnt.DecimalPlaces = 2
        Me.nudWagePcnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudWagePcnt.Location = New System.Drawing.Point(373, 0)
        Me.nudWagePcnt.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudWagePcnt.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudWagePcnt.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudWagePcnt.Name = "nudWagePcnt"
        Me.nudWagePcnt.Size = New System.Drawing.Size(86, 33)
        Me.nudWagePcnt.TabIndex = 8
        '
        'nudMinSplitLength
        '
        Me.nudMinSplitLength.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudMinSplitLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudMinSplitLength.Location = New System.Drawing.Point(173, 144)
        Me.nudMinSplitLength.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudMinSplitLength.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.nudMinSplitLength.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMinSplitLength.Name = "nudMinSplitLength"
        Me.nudMinSplitLength.Size = New System.Drawing.Size(86, 33)
        Me.nudMinSplitLength.TabIndex = 172
        Me.nudMinSplitLength.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(267, 150)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(65, 18)
        Me.NewLabel2.TabIndex = 173
        Me.NewLabel2.Text = "Automatically Log On"
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.nlbtnUpdateSportal)
        Me.pnlBottom.Controls.Add(Me.nbtCancel)
        Me.pnlBottom.Controls.Add(Me.nbtPortalSetup)
        Me.pnlBottom.Controls.Add(Me.nbtDone)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(3, 654)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(882, 73)
        Me.pnlBottom.TabIndex = 224
        '
        'nlbtnUpdateSportal
        '
        Me.nlbtnUpdateSportal.FlatAppearance.BorderSize = 0
        Me.nlbtnUpdateSportal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnUpdateSportal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnUpdateSportal.Highlight = True
        Me.nlbtnUpdateSportal.InvertBorder = True
        Me.nlbtnUpdateSportal.Location = New System.Drawing.Point(30, 22)
        Me.nlbtnUpdateSportal.Name = "nlbtnUpdateSportal"
        Me.nlbtnUpdateSportal.OverrideButtonColours = False
        Me.nlbtnUpdateSportal.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnUpdateSportal.Size = New System.Drawing.Size(229, 33)
        Me.nlbtnUpdateSportal.Style = NewButton.NewButtonStyle.SAVE
        Me.nlbtnUpdateSportal.TabIndex = 215
        Me.nlbtnUpdateSportal.Text = "Timezones"
        Me.TipInfo.SetToolTip(Me.nlbtnUpdateSportal, "Update timezones")
        Me.nlbtnUpdateSportal.UseVisualStyleBackColor = False
        Me.nlbtnUpdateSportal.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(626, 22)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 177
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nbtPortalSetup
        '
        Me.nbtPortalSetup.FlatAppearance.BorderSize = 0
        Me.nbtPortalSetup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPortalSetup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPortalSetup.Highlight = False
        Me.nbtPortalSetup.InvertBorder = False
        Me.nbtPortalSetup.Location = New System.Drawing.Point(278, 23)
        Me.nbtPortalSetup.Name = "nbtPortalSetup"
        Me.nbtPortalSetup.OverrideButtonColours = False
        Me.nbtPortalSetup.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtPortalSetup.Size = New System.Drawing.Size(115, 33)
        Me.nbtPortalSetup.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtPortalSetup.TabIndex = 217
        Me.nbtPortalSetup.Text = "To Portal"
        Me.nbtPortalSetup.UseVisualStyleBackColor = False
        Me.nbtPortalSetup.VeryRound = False
        Me.nbtPortalSetup.Visible = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(756, 22)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 178
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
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
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(882, 96)
        Me.NewTitleBar1.TabIndex = 64
        Me.NewTitleBar1.Text = "General Settings"
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'frmNewLookSettingsGeneral
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(888, 730)
        Me.Controls.Add(Me.pnlControls)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(600, 730)
        Me.Name = "frmNewLookSettingsGeneral"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookSettingsGeneral"
        Me.pnlPureAPIOnly.ResumeLayout(False)
        Me.pnlPureAPIOnly.PerformLayout()
        Me.pnlControls.ResumeLayout(False)
        Me.pnlControls.PerformLayout()
        Me.nlRBResize.ResumeLayout(False)
        Me.nlRBResize.PerformLayout()
        Me.nckLateMessage.ResumeLayout(False)
        Me.nckLateMessage.PerformLayout()
        CType(Me.nudLateMessage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nckDisplayClockNotes.ResumeLayout(False)
        Me.nckDisplayClockNotes.PerformLayout()
        CType(Me.nudClockNotesSecs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nckTrackWagePcnt.ResumeLayout(False)
        Me.nckTrackWagePcnt.PerformLayout()
        Me.nckHighlightWagePcnt.ResumeLayout(False)
        Me.nckHighlightWagePcnt.PerformLayout()
        CType(Me.nudWagePcnt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMinSplitLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
