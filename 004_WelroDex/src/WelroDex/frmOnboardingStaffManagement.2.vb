' Builds the whole control tree of the onboarding staff form in one pass: a two-page docking tab,
' with a new-staff entry page and a web-browser preview page, sits above two bottom-docked button
' panels. BuildOnboardingLayout first creates every control. It then suspends layout on each
' container and begins initialisation on the date editors and docking tab, sets properties and
' parents each child, and finally ends initialisation and resumes layout. Almost every Name, Text
' and font family comes from StringTable.StringTable.GetMessageText by numeric key, so those
' lookups run each time the form is built.
Namespace WelroDex
Partial Class frmOnboardingStaffManagement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over this layout method rather than into it,
    ''' which keeps stepping through form construction out of hundreds of property assignments.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub BuildOnboardingLayout()
        ' Every control is constructed before any property is set, so all fields are non-null by
        ' the time later blocks call Controls.Add on them. Moving a property block above its
        ' control's New line would throw NullReferenceException during construction.
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpGeneral = New System.Windows.Forms.GroupBox()
        Me.pnlNonPayroll = New System.Windows.Forms.Panel()
        Me.chkNonPayrollStaff = New System.Windows.Forms.CheckBox()
        Me.chkDoNotSendToCentral = New System.Windows.Forms.CheckBox()
        Me.chkCentralPayrollBureau = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbStatus = New System.Windows.Forms.ComboBox()
        Me.dteStart = New C1.Win.C1Input.C1DateEdit()
        Me.dteDOB = New C1.Win.C1Input.C1DateEdit()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtPinCode = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtMobile = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbgender = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.lblStore = New System.Windows.Forms.Label()
        Me.txtPayrollCode = New System.Windows.Forms.TextBox()
        Me.lblPayrollCode = New System.Windows.Forms.Label()
        Me.lblDisplayName = New System.Windows.Forms.Label()
        Me.txtDisplayName = New System.Windows.Forms.TextBox()
        Me.lblDOB = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.lblSurname = New System.Windows.Forms.Label()
        Me.txtSurname = New System.Windows.Forms.TextBox()
        ' cboStore is a uctSortedCombo rather than a standard ComboBox. Only its size limits and
        ' its sort settings are configured further down.
        Me.cboStore = New uctSortedCombo()
        Me.gbOptionalPayInfo = New System.Windows.Forms.GroupBox()
        Me.pnldept = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblDepartment = New System.Windows.Forms.Label()
        Me.cboDepartment = New System.Windows.Forms.ComboBox()
        Me.pnlPayGroup = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboPayGroup = New System.Windows.Forms.ComboBox()
        Me.pnlNormalButtons = New System.Windows.Forms.Panel()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnSaveandSend = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        ' The tab control and its two pages are created here but filled only later, once
        ' grpGeneral, gbOptionalPayInfo and PreviewBrowser have been configured.
        Me.c1tcStaff = New C1.Win.C1Command.C1DockingTab()
        Me.tpEnterNewStaff = New C1.Win.C1Command.C1DockingTabPage()
        Me.tpNewEmployeeSubmittedInfo = New C1.Win.C1Command.C1DockingTabPage()
        Me.PreviewBrowser = New System.Windows.Forms.WebBrowser()
        Me.pnlReview = New System.Windows.Forms.Panel()
        Me.btnChangeStatus = New System.Windows.Forms.Button()
        Me.btnSaveToStaff = New System.Windows.Forms.Button()
        Me.btnPrintCompletedOnboarding = New System.Windows.Forms.Button()
        Me.btnSendEmailToPayroll = New System.Windows.Forms.Button()
        Me.btnSaveSFN = New System.Windows.Forms.Button()
        Me.btnSaveTFN = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        ' Layout is suspended, and BeginInit is called, before any property is set, so the many
        ' Location, Size and Controls changes below don't each trigger a layout pass. Each
        ' suspension here is paired with a ResumeLayout or EndInit at the end of the method;
        ' dropping one would leave that container's layout suspended.
        Me.grpGeneral.SuspendLayout()
        Me.pnlNonPayroll.SuspendLayout()
        CType(Me.dteStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteDOB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbOptionalPayInfo.SuspendLayout()
        Me.pnldept.SuspendLayout()
        Me.pnlPayGroup.SuspendLayout()
        Me.pnlNormalButtons.SuspendLayout()
        CType(Me.c1tcStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.c1tcStaff.SuspendLayout()
        Me.tpEnterNewStaff.SuspendLayout()
        Me.tpNewEmployeeSubmittedInfo.SuspendLayout()
        Me.pnlReview.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        ' The transparent background lets the tab page show through. Label1 sits directly on
        ' tpEnterNewStaff at y 9, just above grpGeneral, which starts at y 25.
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(13, 9)
        ' Control names are looked up just like their captions. Any code that finds a control by
        ' its Name string depends on this key returning the matching text.
        Me.Label1.Name = StringTable.StringTable.GetMessageText(35168)
        Me.Label1.Size = New System.Drawing.Size(284, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = StringTable.StringTable.GetMessageText(457440)
        '
        'grpGeneral
        '
        Me.grpGeneral.BackColor = System.Drawing.Color.Transparent
        ' grpGeneral's children use absolute positions, so the order of these Add calls only
        ' decides which control draws on top where two overlap. It does not affect placement.
        Me.grpGeneral.Controls.Add(Me.pnlNonPayroll)
        Me.grpGeneral.Controls.Add(Me.Label2)
        Me.grpGeneral.Controls.Add(Me.cmbStatus)
        Me.grpGeneral.Controls.Add(Me.dteStart)
        Me.grpGeneral.Controls.Add(Me.dteDOB)
        Me.grpGeneral.Controls.Add(Me.Label8)
        Me.grpGeneral.Controls.Add(Me.Label15)
        Me.grpGeneral.Controls.Add(Me.txtPinCode)
        Me.grpGeneral.Controls.Add(Me.Label14)
        Me.grpGeneral.Controls.Add(Me.Label11)
        Me.grpGeneral.Controls.Add(Me.Label7)
        Me.grpGeneral.Controls.Add(Me.Label6)
        Me.grpGeneral.Controls.Add(Me.Label5)
        Me.grpGeneral.Controls.Add(Me.Label4)
        Me.grpGeneral.Controls.Add(Me.txtMobile)
        Me.grpGeneral.Controls.Add(Me.Label10)
        Me.grpGeneral.Controls.Add(Me.cmbgender)
        Me.grpGeneral.Controls.Add(Me.Label9)
        Me.grpGeneral.Controls.Add(Me.lblEmail)
        Me.grpGeneral.Controls.Add(Me.txtEmail)
        Me.grpGeneral.Controls.Add(Me.lblStore)
        Me.grpGeneral.Controls.Add(Me.txtPayrollCode)
        Me.grpGeneral.Controls.Add(Me.lblPayrollCode)
        Me.grpGeneral.Controls.Add(Me.lblDisplayName)
        Me.grpGeneral.Controls.Add(Me.txtDisplayName)
        Me.grpGeneral.Controls.Add(Me.lblDOB)
        Me.grpGeneral.Controls.Add(Me.lblFirstName)
        Me.grpGeneral.Controls.Add(Me.txtFirstName)
        Me.grpGeneral.Controls.Add(Me.lblSurname)
        Me.grpGeneral.Controls.Add(Me.txtSurname)
        Me.grpGeneral.Controls.Add(Me.cboStore)
        ' grpGeneral spans x 16 to 923 and y 25 to 389 on the 948 by 521 entry page. That leaves a
        ' 6-pixel gap above gbOptionalPayInfo at y 395.
        Me.grpGeneral.Location = New System.Drawing.Point(16, 25)
        Me.grpGeneral.Name = StringTable.StringTable.GetMessageText(407996)
        Me.grpGeneral.Size = New System.Drawing.Size(907, 364)
        Me.grpGeneral.TabIndex = 28
        Me.grpGeneral.TabStop = False
        Me.grpGeneral.Text = StringTable.StringTable.GetMessageText(401842)
        '
        'pnlNonPayroll
        '
        Me.pnlNonPayroll.Controls.Add(Me.chkNonPayrollStaff)
        Me.pnlNonPayroll.Controls.Add(Me.chkDoNotSendToCentral)
        Me.pnlNonPayroll.Controls.Add(Me.chkCentralPayrollBureau)
        ' The panel at (501, 241) with size 365 by 94 ends at x 866 and y 335, inside the 907 by
        ' 364 group box, in the lower right of the general section.
        Me.pnlNonPayroll.Location = New System.Drawing.Point(501, 241)
        Me.pnlNonPayroll.Name = StringTable.StringTable.GetMessageText(457566)
        Me.pnlNonPayroll.Size = New System.Drawing.Size(365, 94)
        Me.pnlNonPayroll.TabIndex = 80
        '
        'chkNonPayrollStaff
        '
        Me.chkNonPayrollStaff.AutoSize = True
        ' All three check boxes in this panel have TabStop False, so keyboard Tab never lands on
        ' them. They change only by mouse or by code.
        Me.chkNonPayrollStaff.Location = New System.Drawing.Point(17, 18)
        Me.chkNonPayrollStaff.Name = StringTable.StringTable.GetMessageText(457596)
        Me.chkNonPayrollStaff.Size = New System.Drawing.Size(105, 17)
        Me.chkNonPayrollStaff.TabIndex = 10
        Me.chkNonPayrollStaff.TabStop = False
        Me.chkNonPayrollStaff.Text = StringTable.StringTable.GetMessageText(457636)
        Me.chkNonPayrollStaff.UseVisualStyleBackColor = True
        '
        'chkDoNotSendToCentral
        '
        Me.chkDoNotSendToCentral.AutoSize = True
        ' Only this check box gets a 10-point font. That is why its auto-sized height is 21 pixels
        ' while its two siblings are 17.
        Me.chkDoNotSendToCentral.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDoNotSendToCentral.Location = New System.Drawing.Point(17, 52)
        Me.chkDoNotSendToCentral.Name = StringTable.StringTable.GetMessageText(457674)
        Me.chkDoNotSendToCentral.Size = New System.Drawing.Size(246, 21)
        Me.chkDoNotSendToCentral.TabIndex = 79
        Me.chkDoNotSendToCentral.TabStop = False
        Me.chkDoNotSendToCentral.Text = StringTable.StringTable.GetMessageText(457720)
        Me.chkDoNotSendToCentral.UseVisualStyleBackColor = True
        '
        'chkCentralPayrollBureau
        '
        ' Shows, read-only, that payroll runs at a central bureau; the form sets it when shown.
        Me.chkCentralPayrollBureau.AutoSize = True
        Me.chkCentralPayrollBureau.AutoCheck = False
        ' Stacking inside pnlNonPayroll: chkDoNotSendToCentral spans y 52 to 73, this box starts
        ' at y 74, and its 17-pixel height ends at 91. That fits within the panel's 94-pixel
        ' height with 3 pixels to spare.
        Me.chkCentralPayrollBureau.Location = New System.Drawing.Point(17, 74)
        Me.chkCentralPayrollBureau.Name = "chkCentralPayrollBureau"
        Me.chkCentralPayrollBureau.Size = New System.Drawing.Size(140, 17)
        Me.chkCentralPayrollBureau.TabIndex = 81
        Me.chkCentralPayrollBureau.TabStop = False
        Me.chkCentralPayrollBureau.Text = "Central payroll bureau"
        Me.chkCentralPayrollBureau.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        ' On an AutoSize label the box shrinks to the text, so TextAlign has no visible effect;
        ' Location alone fixes where the text appears. The same holds for the other auto-sized
        ' labels with TextAlign set.
        Me.Label2.Location = New System.Drawing.Point(489, 81)
        Me.Label2.Name = StringTable.StringTable.GetMessageText(210688)
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 78
        Me.Label2.Text = StringTable.StringTable.GetMessageText(457792)
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbStatus
        '
        Me.cmbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbStatus.Enabled = False
        Me.cmbStatus.FormattingEnabled = True
        Me.cmbStatus.Location = New System.Drawing.Point(492, 108)
        Me.cmbStatus.Name = StringTable.StringTable.GetMessageText(457824)
        Me.cmbStatus.Size = New System.Drawing.Size(310, 25)
        Me.cmbStatus.TabIndex = 9
        '
        'dteStart
        '
        Me.dteStart.AllowSpinLoop = False
        Me.dteStart.BackColor = System.Drawing.SystemColors.Window
        Me.dteStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        ' The calendar culture is built from a looked-up name. If that name is not a culture known
        ' to .NET, the CultureInfo constructor throws CultureNotFoundException and the form cannot
        ' be built. The same key is used again for dteDOB.
        Me.dteStart.Calendar.CurrentCulture = New System.Globalization.CultureInfo(StringTable.StringTable.GetMessageText(444348))
        Me.dteStart.Calendar.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(457846), 8.0!)
        Me.dteStart.Calendar.VisualStyle = CType(1, C1.Win.C1Input.VisualStyle)
        Me.dteStart.Calendar.VisualStyleBaseStyle = CType(6, C1.Win.C1Input.VisualStyle)
        Me.dteStart.CustomFormat = StringTable.StringTable.GetMessageText(131112)
        Me.dteStart.DisplayFormat.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        ' The display and edit formats are given different raw integers cast to
        ' FormatInfoInheritFlags. Each format therefore inherits a different set of settings from
        ' the control, even though both use the custom format type.
        Me.dteStart.DisplayFormat.Inherit = CType(412, C1.Win.C1Input.FormatInfoInheritFlags)
        Me.dteStart.DisplayFormat.TrimStart = True
        Me.dteStart.EditFormat.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.dteStart.EditFormat.Inherit = CType(476, C1.Win.C1Input.FormatInfoInheritFlags)
        Me.dteStart.EditMask = StringTable.StringTable.GetMessageText(457862)
        Me.dteStart.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.dteStart.Location = New System.Drawing.Point(123, 229)
        Me.dteStart.Name = StringTable.StringTable.GetMessageText(457886)
        Me.dteStart.Size = New System.Drawing.Size(174, 18)
        Me.dteStart.TabIndex = 7
        Me.dteStart.Tag = Nothing
        Me.dteStart.VisualStyleBaseStyle = CType(6, C1.Win.C1Input.VisualStyle)
        '
        'dteDOB
        '
        Me.dteDOB.AllowSpinLoop = False
        ' dteDOB shares the PaleGoldenrod background with txtEmail and txtPinCode, while the other
        ' inputs use the system window colour. This is the only visual difference from dteStart
        ' apart from size and position.
        Me.dteDOB.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.dteDOB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dteDOB.Calendar.CurrentCulture = New System.Globalization.CultureInfo(StringTable.StringTable.GetMessageText(444348))
        Me.dteDOB.Calendar.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(457846), 8.0!)
        Me.dteDOB.Calendar.VisualStyle = CType(1, C1.Win.C1Input.VisualStyle)
        Me.dteDOB.Calendar.VisualStyleBaseStyle = CType(6, C1.Win.C1Input.VisualStyle)
        Me.dteDOB.CustomFormat = StringTable.StringTable.GetMessageText(131112)
        Me.dteDOB.DisplayFormat.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.dteDOB.DisplayFormat.Inherit = CType(412, C1.Win.C1Input.FormatInfoInheritFlags)
        Me.dteDOB.DisplayFormat.TrimStart = True
        Me.dteDOB.EditFormat.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.dteDOB.EditFormat.Inherit = CType(476, C1.Win.C1Input.FormatInfoInheritFlags)
        Me.dteDOB.EditMask = StringTable.StringTable.GetMessageText(457862)
        Me.dteDOB.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.dteDOB.Location = New System.Drawing.Point(123, 81)
        Me.dteDOB.Name = StringTable.StringTable.GetMessageText(457908)
        ' The birth-date editor is 200 pixels wide, against 174 for the start-date editor, so it
        ' ends at x 323 while dteStart ends at x 297.
        Me.dteDOB.Size = New System.Drawing.Size(200, 18)
        Me.dteDOB.TabIndex = 1
        Me.dteDOB.Tag = Nothing
        Me.dteDOB.VisualStyleBaseStyle = CType(6, C1.Win.C1Input.VisualStyle)
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        ' Label8 shares row y 229 with dteStart at x 123. Its auto-sized 56-pixel width from x 36
        ' ends at 92, clear of the editor.
        Me.Label8.Location = New System.Drawing.Point(36, 229)
        Me.Label8.Name = StringTable.StringTable.GetMessageText(221104)
        Me.Label8.Size = New System.Drawing.Size(56, 13)
        Me.Label8.TabIndex = 69
        Me.Label8.Text = StringTable.StringTable.GetMessageText(408452)
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        ' Label15 sits just right of txtPinCode, which spans x 646 to 759, and on the same row as
        ' Label14 at x 489.
        Me.Label15.Location = New System.Drawing.Point(764, 51)
        Me.Label15.Name = StringTable.StringTable.GetMessageText(406584)
        Me.Label15.Size = New System.Drawing.Size(77, 13)
        Me.Label15.TabIndex = 67
        Me.Label15.Text = StringTable.StringTable.GetMessageText(457926)
        '
        'txtPinCode
        '
        Me.txtPinCode.AcceptsReturn = True
        Me.txtPinCode.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.txtPinCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPinCode.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35834), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPinCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPinCode.Location = New System.Drawing.Point(646, 48)
        ' For a TextBox, MaxLength 0 lifts the explicit length cap rather than allowing zero
        ' characters. The same setting is repeated on txtEmail, txtPayrollCode, txtDisplayName,
        ' txtFirstName and txtSurname.
        Me.txtPinCode.MaxLength = 0
        Me.txtPinCode.Name = StringTable.StringTable.GetMessageText(457956)
        Me.txtPinCode.ReadOnly = True
        Me.txtPinCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPinCode.Size = New System.Drawing.Size(113, 20)
        Me.txtPinCode.TabIndex = 65
        Me.txtPinCode.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(489, 51)
        Me.Label14.Name = StringTable.StringTable.GetMessageText(406656)
        Me.Label14.Size = New System.Drawing.Size(111, 13)
        Me.Label14.TabIndex = 66
        Me.Label14.Text = StringTable.StringTable.GetMessageText(457982)
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        ' Label11, Label7, Label5, Label6, Label16 and Label17 all take their text from key
        ' 458026, so changing that one entry changes every copy. Several sit just right of an
        ' input: Label11 at 278 after txtMobile ends at 244; Label7 at 251 after cmbgender ends at
        ' 244; Label5 at 304 after dteStart ends at 297; Label6 at 425 after txtDisplayName ends
        ' at 419.
        Me.Label11.Location = New System.Drawing.Point(278, 195)
        Me.Label11.Name = StringTable.StringTable.GetMessageText(406316)
        Me.Label11.Size = New System.Drawing.Size(46, 13)
        Me.Label11.TabIndex = 64
        Me.Label11.Text = StringTable.StringTable.GetMessageText(458026)
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(251, 265)
        Me.Label7.Name = StringTable.StringTable.GetMessageText(227064)
        Me.Label7.Size = New System.Drawing.Size(46, 13)
        Me.Label7.TabIndex = 62
        Me.Label7.Text = StringTable.StringTable.GetMessageText(458026)
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(425, 168)
        Me.Label6.Name = StringTable.StringTable.GetMessageText(346586)
        Me.Label6.Size = New System.Drawing.Size(46, 13)
        Me.Label6.TabIndex = 61
        Me.Label6.Text = StringTable.StringTable.GetMessageText(458026)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(304, 231)
        Me.Label5.Name = StringTable.StringTable.GetMessageText(309778)
        Me.Label5.Size = New System.Drawing.Size(46, 13)
        Me.Label5.TabIndex = 60
        Me.Label5.Text = StringTable.StringTable.GetMessageText(458026)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        ' Label4 uses key 458046, which Label12 and Label13 also use. It sits at x 251, just right
        ' of txtPayrollCode, which ends at x 245.
        Me.Label4.Location = New System.Drawing.Point(251, 287)
        Me.Label4.Name = StringTable.StringTable.GetMessageText(222130)
        Me.Label4.Size = New System.Drawing.Size(124, 13)
        Me.Label4.TabIndex = 59
        Me.Label4.Text = StringTable.StringTable.GetMessageText(458046)
        '
        'txtMobile
        '
        Me.txtMobile.Location = New System.Drawing.Point(123, 192)
        Me.txtMobile.Name = StringTable.StringTable.GetMessageText(408224)
        Me.txtMobile.Size = New System.Drawing.Size(121, 20)
        Me.txtMobile.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(57, 195)
        Me.Label10.Name = StringTable.StringTable.GetMessageText(406980)
        Me.Label10.Size = New System.Drawing.Size(41, 13)
        Me.Label10.TabIndex = 56
        Me.Label10.Text = StringTable.StringTable.GetMessageText(408246)
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbgender
        '
        Me.cmbgender.FormattingEnabled = True
        ' The three gender items come from lookups. cmbgender keeps the default DropDown style, so
        ' a user can also type text that matches none of them, and code reading its Text can see
        ' free input as well as list items.
        Me.cmbgender.Items.AddRange(New Object() {StringTable.StringTable.GetMessageText(458098), StringTable.StringTable.GetMessageText(275606), StringTable.StringTable.GetMessageText(275622)})
        Me.cmbgender.Location = New System.Drawing.Point(123, 257)
        Me.cmbgender.Name = StringTable.StringTable.GetMessageText(408288)
        Me.cmbgender.Size = New System.Drawing.Size(121, 21)
        Me.cmbgender.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(50, 260)
        Me.Label9.Name = StringTable.StringTable.GetMessageText(226964)
        Me.Label9.Size = New System.Drawing.Size(45, 13)
        Me.Label9.TabIndex = 46
        Me.Label9.Text = StringTable.StringTable.GetMessageText(408394)
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Location = New System.Drawing.Point(64, 51)
        Me.lblEmail.Name = StringTable.StringTable.GetMessageText(408654)
        Me.lblEmail.Size = New System.Drawing.Size(35, 13)
        Me.lblEmail.TabIndex = 45
        Me.lblEmail.Text = StringTable.StringTable.GetMessageText(227566)
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmail
        '
        Me.txtEmail.AcceptsReturn = True
        Me.txtEmail.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.txtEmail.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEmail.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35834), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEmail.Location = New System.Drawing.Point(123, 48)
        Me.txtEmail.MaxLength = 0
        Me.txtEmail.Name = StringTable.StringTable.GetMessageText(458126)
        Me.txtEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEmail.Size = New System.Drawing.Size(296, 20)
        ' Within grpGeneral, Tab follows TabIndex: txtEmail 0, dteDOB 1, txtFirstName 2,
        ' txtSurname 3, txtDisplayName 4, txtMobile 5, txtPayrollCode 6, dteStart 7, cmbgender 8.
        ' It then skips the disabled cmbStatus at 9 and reaches cboStore at 68. So Tab goes from
        ' the payroll code at y 284 up to the start date at y 229, then down to gender at y 257.
        ' The store combo is last even though it is at the top.
        Me.txtEmail.TabIndex = 0
        '
        'lblStore
        '
        Me.lblStore.AutoSize = True
        Me.lblStore.Location = New System.Drawing.Point(64, 18)
        Me.lblStore.Name = StringTable.StringTable.GetMessageText(395360)
        Me.lblStore.Size = New System.Drawing.Size(35, 13)
        Me.lblStore.TabIndex = 40
        Me.lblStore.Text = StringTable.StringTable.GetMessageText(395380)
        Me.lblStore.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPayrollCode
        '
        Me.txtPayrollCode.AcceptsReturn = True
        ' txtPayrollCode uses the normal window background rather than the PaleGoldenrod of
        ' txtEmail and txtPinCode.
        Me.txtPayrollCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtPayrollCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPayrollCode.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35834), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPayrollCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPayrollCode.Location = New System.Drawing.Point(123, 284)
        Me.txtPayrollCode.MaxLength = 0
        Me.txtPayrollCode.Name = StringTable.StringTable.GetMessageText(408478)
        Me.txtPayrollCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPayrollCode.Size = New System.Drawing.Size(122, 20)
        Me.txtPayrollCode.TabIndex = 6
        '
        'lblPayrollCode
        '
        Me.lblPayrollCode.AutoSize = True
        Me.lblPayrollCode.Location = New System.Drawing.Point(20, 290)
        Me.lblPayrollCode.Name = StringTable.StringTable.GetMessageText(346554)
        Me.lblPayrollCode.Size = New System.Drawing.Size(68, 13)
        Me.lblPayrollCode.TabIndex = 43
        Me.lblPayrollCode.Text = StringTable.StringTable.GetMessageText(408510)
        Me.lblPayrollCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDisplayName
        '
        Me.lblDisplayName.AutoSize = True
        ' The left-hand captions have different auto-sized widths and start at x values between 13
        ' and 64. Each is placed so it ends before the input column that starts at x 123.
        Me.lblDisplayName.Location = New System.Drawing.Point(13, 168)
        Me.lblDisplayName.Name = StringTable.StringTable.GetMessageText(232182)
        Me.lblDisplayName.Size = New System.Drawing.Size(73, 13)
        Me.lblDisplayName.TabIndex = 42
        Me.lblDisplayName.Text = StringTable.StringTable.GetMessageText(216266)
        Me.lblDisplayName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDisplayName
        '
        Me.txtDisplayName.AcceptsReturn = True
        Me.txtDisplayName.BackColor = System.Drawing.SystemColors.Window
        Me.txtDisplayName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDisplayName.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35834), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDisplayName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDisplayName.Location = New System.Drawing.Point(123, 165)
        Me.txtDisplayName.MaxLength = 0
        Me.txtDisplayName.Name = StringTable.StringTable.GetMessageText(216296)
        Me.txtDisplayName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDisplayName.Size = New System.Drawing.Size(296, 20)
        Me.txtDisplayName.TabIndex = 4
        '
        'lblDOB
        '
        Me.lblDOB.AutoSize = True
        Me.lblDOB.BackColor = System.Drawing.Color.Transparent
        Me.lblDOB.ForeColor = System.Drawing.Color.Black
        Me.lblDOB.Location = New System.Drawing.Point(20, 83)
        Me.lblDOB.Name = StringTable.StringTable.GetMessageText(346644)
        Me.lblDOB.Size = New System.Drawing.Size(68, 13)
        Me.lblDOB.TabIndex = 23
        Me.lblDOB.Text = StringTable.StringTable.GetMessageText(407964)
        Me.lblDOB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(32, 116)
        Me.lblFirstName.Name = StringTable.StringTable.GetMessageText(371068)
        Me.lblFirstName.Size = New System.Drawing.Size(58, 13)
        Me.lblFirstName.TabIndex = 36
        Me.lblFirstName.Text = StringTable.StringTable.GetMessageText(408568)
        Me.lblFirstName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFirstName
        '
        Me.txtFirstName.AcceptsReturn = True
        Me.txtFirstName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFirstName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFirstName.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35834), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFirstName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFirstName.Location = New System.Drawing.Point(123, 113)
        Me.txtFirstName.MaxLength = 0
        Me.txtFirstName.Name = StringTable.StringTable.GetMessageText(458148)
        Me.txtFirstName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFirstName.Size = New System.Drawing.Size(296, 20)
        Me.txtFirstName.TabIndex = 2
        '
        'lblSurname
        '
        Me.lblSurname.AutoSize = True
        Me.lblSurname.Location = New System.Drawing.Point(41, 142)
        Me.lblSurname.Name = StringTable.StringTable.GetMessageText(346748)
        Me.lblSurname.Size = New System.Drawing.Size(52, 13)
        Me.lblSurname.TabIndex = 33
        Me.lblSurname.Text = StringTable.StringTable.GetMessageText(408618)
        Me.lblSurname.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSurname
        '
        Me.txtSurname.AcceptsReturn = True
        Me.txtSurname.BackColor = System.Drawing.SystemColors.Window
        Me.txtSurname.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSurname.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35834), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSurname.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSurname.Location = New System.Drawing.Point(123, 139)
        Me.txtSurname.MaxLength = 0
        Me.txtSurname.Name = StringTable.StringTable.GetMessageText(458178)
        Me.txtSurname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSurname.Size = New System.Drawing.Size(296, 20)
        Me.txtSurname.TabIndex = 3
        '
        'cboStore
        '
        Me.cboStore.Location = New System.Drawing.Point(123, 18)
        Me.cboStore.Margin = New System.Windows.Forms.Padding(4)
        Me.cboStore.MaximumSize = New System.Drawing.Size(500, 50)
        Me.cboStore.MinimumSize = New System.Drawing.Size(20, 21)
        Me.cboStore.Name = StringTable.StringTable.GetMessageText(408432)
        Me.cboStore.Size = New System.Drawing.Size(296, 22)
        Me.cboStore.SortReverse = False
        Me.cboStore.SortType = uctSortedCombo.SortTypes.STRING_SORT
        Me.cboStore.TabIndex = 68
        '
        'gbOptionalPayInfo
        '
        Me.gbOptionalPayInfo.BackColor = System.Drawing.Color.Transparent
        ' pnldept is added before pnlPayGroup, and docking lays children out from the last added
        ' to the first. pnlPayGroup therefore takes the top slot at y 16 and pnldept stacks below
        ' it at y 46. Swapping these two Add calls swaps their on-screen order.
        Me.gbOptionalPayInfo.Controls.Add(Me.pnldept)
        Me.gbOptionalPayInfo.Controls.Add(Me.pnlPayGroup)
        Me.gbOptionalPayInfo.Location = New System.Drawing.Point(16, 395)
        Me.gbOptionalPayInfo.Name = StringTable.StringTable.GetMessageText(458204)
        ' The group box's inner area starts at x 3 and leaves 3 pixels on the right, so its
        ' top-docked panels are 907 minus 6, or 901, pixels wide.
        Me.gbOptionalPayInfo.Size = New System.Drawing.Size(907, 107)
        Me.gbOptionalPayInfo.TabIndex = 29
        Me.gbOptionalPayInfo.TabStop = False
        Me.gbOptionalPayInfo.Text = StringTable.StringTable.GetMessageText(458242)
        '
        'pnldept
        '
        Me.pnldept.AutoSize = True
        Me.pnldept.Controls.Add(Me.Label13)
        Me.pnldept.Controls.Add(Me.lblDepartment)
        Me.pnldept.Controls.Add(Me.cboDepartment)
        Me.pnldept.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnldept.Location = New System.Drawing.Point(3, 46)
        Me.pnldept.Name = StringTable.StringTable.GetMessageText(458284)
        Me.pnldept.Size = New System.Drawing.Size(901, 30)
        Me.pnldept.TabIndex = 73
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(275, 8)
        Me.Label13.Name = StringTable.StringTable.GetMessageText(406352)
        Me.Label13.Size = New System.Drawing.Size(124, 13)
        Me.Label13.TabIndex = 66
        Me.Label13.Text = StringTable.StringTable.GetMessageText(458046)
        '
        'lblDepartment
        '
        Me.lblDepartment.AutoSize = True
        Me.lblDepartment.Location = New System.Drawing.Point(3, 8)
        Me.lblDepartment.Name = StringTable.StringTable.GetMessageText(410068)
        Me.lblDepartment.Size = New System.Drawing.Size(65, 13)
        Me.lblDepartment.TabIndex = 42
        Me.lblDepartment.Text = StringTable.StringTable.GetMessageText(410098)
        '
        'cboDepartment
        '
        Me.cboDepartment.BackColor = System.Drawing.SystemColors.Window
        Me.cboDepartment.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboDepartment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDepartment.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35834), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDepartment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboDepartment.Location = New System.Drawing.Point(113, 5)
        Me.cboDepartment.Name = StringTable.StringTable.GetMessageText(410038)
        Me.cboDepartment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboDepartment.Size = New System.Drawing.Size(147, 22)
        ' Sorted True keeps the department list in alphabetical order, so an item's index can
        ' differ from the order it was added. cboPayGroup is not sorted and keeps insertion order.
        ' DropDownList on both means only listed items can be chosen.
        Me.cboDepartment.Sorted = True
        Me.cboDepartment.TabIndex = 15
        '
        'pnlPayGroup
        '
        Me.pnlPayGroup.AutoSize = True
        Me.pnlPayGroup.Controls.Add(Me.Label12)
        Me.pnlPayGroup.Controls.Add(Me.Label3)
        Me.pnlPayGroup.Controls.Add(Me.cboPayGroup)
        Me.pnlPayGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPayGroup.Location = New System.Drawing.Point(3, 16)
        Me.pnlPayGroup.Name = StringTable.StringTable.GetMessageText(458302)
        Me.pnlPayGroup.Size = New System.Drawing.Size(901, 30)
        Me.pnlPayGroup.TabIndex = 72
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(275, 8)
        Me.Label12.Name = StringTable.StringTable.GetMessageText(406334)
        Me.Label12.Size = New System.Drawing.Size(124, 13)
        Me.Label12.TabIndex = 65
        Me.Label12.Text = StringTable.StringTable.GetMessageText(458046)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 8)
        Me.Label3.Name = StringTable.StringTable.GetMessageText(216786)
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = StringTable.StringTable.GetMessageText(357336)
        '
        'cboPayGroup
        '
        Me.cboPayGroup.BackColor = System.Drawing.SystemColors.Window
        Me.cboPayGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboPayGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPayGroup.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35834), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPayGroup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboPayGroup.Location = New System.Drawing.Point(113, 5)
        Me.cboPayGroup.Name = StringTable.StringTable.GetMessageText(357360)
        Me.cboPayGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboPayGroup.Size = New System.Drawing.Size(147, 22)
        Me.cboPayGroup.TabIndex = 13
        '
        'pnlNormalButtons
        '
        Me.pnlNormalButtons.Controls.Add(Me.btnClear)
        Me.pnlNormalButtons.Controls.Add(Me.btnDelete)
        Me.pnlNormalButtons.Controls.Add(Me.Panel1)
        Me.pnlNormalButtons.Controls.Add(Me.btnSave)
        Me.pnlNormalButtons.Controls.Add(Me.Panel2)
        Me.pnlNormalButtons.Controls.Add(Me.btnSaveandSend)
        Me.pnlNormalButtons.Controls.Add(Me.Panel3)
        Me.pnlNormalButtons.Controls.Add(Me.btnClose)
        Me.pnlNormalButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNormalButtons.Location = New System.Drawing.Point(0, 630)
        Me.pnlNormalButtons.Name = StringTable.StringTable.GetMessageText(458328)
        ' The 8-pixel padding insets every docked button. btnDelete starts at x 8, btnClose ends
        ' at 942 = 950 − 8, and each button is 50 − 16 = 34 pixels tall.
        Me.pnlNormalButtons.Padding = New System.Windows.Forms.Padding(8, 8, 8, 8)
        Me.pnlNormalButtons.Size = New System.Drawing.Size(950, 50)
        Me.pnlNormalButtons.TabIndex = 30
        '
        'btnClear
        '
        Me.btnClear.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClear.Location = New System.Drawing.Point(396, 8)
        ' Dock layout does not apply Margin, so the margins set on btnClear, btnSave,
        ' btnSaveandSend and btnClose have no visible effect. The gaps between the right-hand
        ' buttons come from the 20-pixel spacer panels Panel1, Panel2 and Panel3.
        Me.btnClear.Margin = New System.Windows.Forms.Padding(0, 0, 15, 0)
        Me.btnClear.Name = StringTable.StringTable.GetMessageText(351688)
        Me.btnClear.Size = New System.Drawing.Size(98, 34)
        Me.btnClear.TabIndex = 4
        Me.btnClear.Text = StringTable.StringTable.GetMessageText(458364)
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Left
        ' btnDelete is the only left-docked button, spanning x 8 to 146. The space between it and
        ' btnClear, which starts at 396, is what grows or shrinks as the form width changes.
        Me.btnDelete.Location = New System.Drawing.Point(8, 8)
        Me.btnDelete.Name = StringTable.StringTable.GetMessageText(309884)
        Me.btnDelete.Size = New System.Drawing.Size(138, 34)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = StringTable.StringTable.GetMessageText(458392)
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(494, 8)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Panel1.Name = StringTable.StringTable.GetMessageText(305958)
        Me.Panel1.Size = New System.Drawing.Size(20, 34)
        Me.Panel1.TabIndex = 7
        '
        'btnSave
        '
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Location = New System.Drawing.Point(514, 8)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(0, 0, 15, 0)
        Me.btnSave.Name = StringTable.StringTable.GetMessageText(210658)
        Me.btnSave.Size = New System.Drawing.Size(156, 34)
        ' Tab order in this panel runs btnClose 0, btnSave 1, btnSaveandSend 2, btnDelete 3,
        ' btnClear 4. That is right to left, apart from Delete coming before Clear.
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = StringTable.StringTable.GetMessageText(458436)
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(670, 8)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Panel2.Name = StringTable.StringTable.GetMessageText(307684)
        Me.Panel2.Size = New System.Drawing.Size(20, 34)
        Me.Panel2.TabIndex = 6
        '
        'btnSaveandSend
        '
        Me.btnSaveandSend.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSaveandSend.Location = New System.Drawing.Point(690, 8)
        Me.btnSaveandSend.Margin = New System.Windows.Forms.Padding(0, 0, 15, 0)
        Me.btnSaveandSend.Name = StringTable.StringTable.GetMessageText(458484)
        Me.btnSaveandSend.Size = New System.Drawing.Size(157, 34)
        Me.btnSaveandSend.TabIndex = 2
        Me.btnSaveandSend.Text = StringTable.StringTable.GetMessageText(458516)
        Me.btnSaveandSend.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(847, 8)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Panel3.Name = StringTable.StringTable.GetMessageText(326380)
        Me.Panel3.Size = New System.Drawing.Size(20, 34)
        Me.Panel3.TabIndex = 8
        '
        'btnClose
        '
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.Location = New System.Drawing.Point(867, 8)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(15, 3, 15, 3)
        Me.btnClose.Name = StringTable.StringTable.GetMessageText(210638)
        Me.btnClose.Size = New System.Drawing.Size(75, 34)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = StringTable.StringTable.GetMessageText(36414)
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'c1tcStaff
        '
        Me.c1tcStaff.Controls.Add(Me.tpEnterNewStaff)
        Me.c1tcStaff.Controls.Add(Me.tpNewEmployeeSubmittedInfo)
        Me.c1tcStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1tcStaff.Location = New System.Drawing.Point(0, 0)
        Me.c1tcStaff.Name = StringTable.StringTable.GetMessageText(458558)
        Me.c1tcStaff.Size = New System.Drawing.Size(950, 546)
        Me.c1tcStaff.TabIndex = 31
        Me.c1tcStaff.TabsSpacing = 5
        ' TabStyle, VisualStyle and VisualStyleBase are set by casting raw integers to their enum
        ' types, so their meaning rests on those enums' definitions.
        Me.c1tcStaff.TabStyle = CType(7, C1.Win.C1Command.TabStyleEnum)
        Me.c1tcStaff.VisualStyle = CType(3, C1.Win.C1Command.VisualStyle)
        Me.c1tcStaff.VisualStyleBase = CType(3, C1.Win.C1Command.VisualStyle)
        '
        'tpEnterNewStaff
        '
        Me.tpEnterNewStaff.Controls.Add(Me.grpGeneral)
        Me.tpEnterNewStaff.Controls.Add(Me.gbOptionalPayInfo)
        Me.tpEnterNewStaff.Controls.Add(Me.Label1)
        ' Each page sits at (1, 24) with size 948 by 521, leaving a 1-pixel border on each side (1
        ' + 948 + 1 = 950) and a 24-pixel tab strip. 24 + 521 = 545 of the tab control's 546-pixel
        ' height.
        Me.tpEnterNewStaff.Location = New System.Drawing.Point(1, 24)
        Me.tpEnterNewStaff.Name = StringTable.StringTable.GetMessageText(458580)
        Me.tpEnterNewStaff.Size = New System.Drawing.Size(948, 521)
        Me.tpEnterNewStaff.TabIndex = 0
        Me.tpEnterNewStaff.Text = StringTable.StringTable.GetMessageText(458614)
        '
        'tpNewEmployeeSubmittedInfo
        '
        Me.tpNewEmployeeSubmittedInfo.Controls.Add(Me.PreviewBrowser)
        Me.tpNewEmployeeSubmittedInfo.Location = New System.Drawing.Point(1, 24)
        Me.tpNewEmployeeSubmittedInfo.Name = StringTable.StringTable.GetMessageText(458670)
        Me.tpNewEmployeeSubmittedInfo.Size = New System.Drawing.Size(948, 521)
        Me.tpNewEmployeeSubmittedInfo.TabIndex = 1
        Me.tpNewEmployeeSubmittedInfo.Text = StringTable.StringTable.GetMessageText(458726)
        '
        'PreviewBrowser
        '
        Me.PreviewBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewBrowser.Location = New System.Drawing.Point(0, 0)
        Me.PreviewBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.PreviewBrowser.Name = StringTable.StringTable.GetMessageText(214606)
        Me.PreviewBrowser.Size = New System.Drawing.Size(948, 521)
        Me.PreviewBrowser.TabIndex = 0
        '
        'pnlReview
        '
        Me.pnlReview.Controls.Add(Me.btnChangeStatus)
        Me.pnlReview.Controls.Add(Me.btnSaveToStaff)
        Me.pnlReview.Controls.Add(Me.btnPrintCompletedOnboarding)
        Me.pnlReview.Controls.Add(Me.btnSendEmailToPayroll)
        Me.pnlReview.Controls.Add(Me.btnSaveSFN)
        Me.pnlReview.Controls.Add(Me.btnSaveTFN)
        Me.pnlReview.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlReview.Location = New System.Drawing.Point(0, 546)
        Me.pnlReview.Name = StringTable.StringTable.GetMessageText(458818)
        Me.pnlReview.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlReview.Size = New System.Drawing.Size(950, 84)
        Me.pnlReview.TabIndex = 1
        '
        'btnChangeStatus
        '
        Me.btnChangeStatus.Location = New System.Drawing.Point(468, 43)
        Me.btnChangeStatus.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnChangeStatus.Name = StringTable.StringTable.GetMessageText(458840)
        Me.btnChangeStatus.Size = New System.Drawing.Size(89, 19)
        Me.btnChangeStatus.TabIndex = 6
        Me.btnChangeStatus.Text = StringTable.StringTable.GetMessageText(458874)
        Me.btnChangeStatus.UseVisualStyleBackColor = True
        '
        'btnSaveToStaff
        '
        Me.btnSaveToStaff.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveToStaff.Location = New System.Drawing.Point(594, 7)
        Me.btnSaveToStaff.Name = StringTable.StringTable.GetMessageText(458904)
        Me.btnSaveToStaff.Size = New System.Drawing.Size(89, 23)
        Me.btnSaveToStaff.TabIndex = 5
        Me.btnSaveToStaff.Text = StringTable.StringTable.GetMessageText(458936)
        Me.btnSaveToStaff.UseVisualStyleBackColor = True
        ' btnSaveToStaff is hidden when built and reserves x 594 to 683. It appears only if code
        ' sets Visible, and while hidden Tab skips it.
        Me.btnSaveToStaff.Visible = False
        '
        'btnPrintCompletedOnboarding
        '
        Me.btnPrintCompletedOnboarding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintCompletedOnboarding.Location = New System.Drawing.Point(762, 2)
        Me.btnPrintCompletedOnboarding.Name = StringTable.StringTable.GetMessageText(458962)
        Me.btnPrintCompletedOnboarding.Size = New System.Drawing.Size(172, 35)
        Me.btnPrintCompletedOnboarding.TabIndex = 4
        Me.btnPrintCompletedOnboarding.Text = StringTable.StringTable.GetMessageText(459020)
        Me.btnPrintCompletedOnboarding.UseVisualStyleBackColor = True
        '
        'btnSendEmailToPayroll
        '
        Me.btnSendEmailToPayroll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' btnSendEmailToPayroll sits directly below btnPrintCompletedOnboarding, at y 43 against y
        ' 2, with the same x and size. The pair moves together when the panel widens.
        Me.btnSendEmailToPayroll.Location = New System.Drawing.Point(762, 43)
        Me.btnSendEmailToPayroll.Name = StringTable.StringTable.GetMessageText(459070)
        Me.btnSendEmailToPayroll.Size = New System.Drawing.Size(172, 35)
        Me.btnSendEmailToPayroll.TabIndex = 3
        Me.btnSendEmailToPayroll.Text = StringTable.StringTable.GetMessageText(459116)
        Me.btnSendEmailToPayroll.UseVisualStyleBackColor = True
        '
        'btnSaveSFN
        '
        Me.btnSaveSFN.Location = New System.Drawing.Point(12, 43)
        Me.btnSaveSFN.Name = StringTable.StringTable.GetMessageText(459176)
        Me.btnSaveSFN.Size = New System.Drawing.Size(182, 35)
        Me.btnSaveSFN.TabIndex = 1
        Me.btnSaveSFN.Text = StringTable.StringTable.GetMessageText(459200)
        Me.btnSaveSFN.UseVisualStyleBackColor = True
        '
        'btnSaveTFN
        '
        Me.btnSaveTFN.Location = New System.Drawing.Point(12, 3)
        Me.btnSaveTFN.Name = StringTable.StringTable.GetMessageText(459250)
        Me.btnSaveTFN.Size = New System.Drawing.Size(182, 35)
        Me.btnSaveTFN.TabIndex = 0
        ' Tab order in pnlReview is btnSaveTFN 0, btnSaveSFN 1, btnSendEmailToPayroll 3,
        ' btnPrintCompletedOnboarding 4, btnSaveToStaff 5 and btnChangeStatus 6. No button uses
        ' index 2.
        Me.btnSaveTFN.Text = StringTable.StringTable.GetMessageText(459274)
        Me.btnSaveTFN.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        ' Label16 and Label17 take the same text key, 458026, as the other labels placed beside
        ' inputs. Label16 is at y 142 and Label17 at y 169, next to the surname and display-name
        ' rows.
        Me.Label16.Location = New System.Drawing.Point(404, 142)
        Me.Label16.Name = StringTable.StringTable.GetMessageText(406458)
        Me.Label16.Size = New System.Drawing.Size(46, 13)
        Me.Label16.TabIndex = 68
        Me.Label16.Text = StringTable.StringTable.GetMessageText(458026)
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(404, 169)
        Me.Label17.Name = StringTable.StringTable.GetMessageText(406860)
        Me.Label17.Size = New System.Drawing.Size(46, 13)
        Me.Label17.TabIndex = 69
        Me.Label17.Text = StringTable.StringTable.GetMessageText(458026)
        '
        'frmOnboardingStaffManagement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(950, 680)
        ' The form docks its children from the last added to the first. pnlNormalButtons takes y
        ' 630 to 680, pnlReview sits above it at 546 to 630, and c1tcStaff fills the remaining 0
        ' to 546. The Fill control must stay first in Controls; otherwise it would claim the whole
        ' client area before the bottom panels were placed.
        Me.Controls.Add(Me.c1tcStaff)
        Me.Controls.Add(Me.pnlReview)
        Me.Controls.Add(Me.pnlNormalButtons)
        ' The form's own Name and caption come from lookups, like those of its controls.
        Me.Name = StringTable.StringTable.GetMessageText(459336)
        Me.Text = StringTable.StringTable.GetMessageText(459396)
        ' Each container resumes with ResumeLayout(False) and then gets one explicit
        ' PerformLayout. This lays it out a single time with all properties already in place,
        ' instead of once per change.
        Me.grpGeneral.ResumeLayout(False)
        Me.grpGeneral.PerformLayout()
        Me.pnlNonPayroll.ResumeLayout(False)
        Me.pnlNonPayroll.PerformLayout()
        ' EndInit on the date editors must come after all their property blocks, so they apply
        ' culture, calendar and format settings as one set.
        CType(Me.dteStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteDOB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbOptionalPayInfo.ResumeLayout(False)
        Me.gbOptionalPayInfo.PerformLayout()
        Me.pnldept.ResumeLayout(False)
        Me.pnldept.PerformLayout()
        Me.pnlPayGroup.ResumeLayout(False)
        Me.pnlPayGroup.PerformLayout()
        Me.pnlNormalButtons.ResumeLayout(False)
        ' The docking tab ends initialisation before its layout resumes, so its pages are settled
        ' before any layout pass runs.
        CType(Me.c1tcStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.c1tcStaff.ResumeLayout(False)
        Me.tpEnterNewStaff.ResumeLayout(False)
        Me.tpEnterNewStaff.PerformLayout()
        Me.tpNewEmployeeSubmittedInfo.ResumeLayout(False)
        Me.pnlReview.ResumeLayout(False)
        ' The final ResumeLayout(False) lifts the suspension without laying out immediately.
        ' Layout still pending for the form runs at the next layout event, such as when the form
        ' is first shown.
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
