' Lays out a three-panel wizard form: delimiter and file choice, column mappings over a raw grid,
' then a converted grid.
Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Green and blue legend labels whose colours pair with the chkSelGreen and chkSelBlue
    ''' checkboxes.
    ''' </summary>
    Friend WithEvents lblUpdate As System.Windows.Forms.Label
    Friend WithEvents lblRegister As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportStaff_API))
        Me.pnlWizardOne = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rdoNames = New System.Windows.Forms.RadioButton()
        Me.rdoPayrollCode = New System.Windows.Forms.RadioButton()
        Me.lblDataFormat = New System.Windows.Forms.Label()
        Me.cboDataFormat = New System.Windows.Forms.ComboBox()
        Me.lblDelimitation = New System.Windows.Forms.Label()
        Me.rdoTabDelimitation = New System.Windows.Forms.RadioButton()
        Me.lblMatchEmployeeBy = New System.Windows.Forms.Label()
        Me.txtOtherDelimitation = New System.Windows.Forms.TextBox()
        Me.rdoSemicolonDelimitation = New System.Windows.Forms.RadioButton()
        Me.rdoOtherDelimitation = New System.Windows.Forms.RadioButton()
        Me.rdoCommaDelimitation = New System.Windows.Forms.RadioButton()
        Me.lblFileToImport = New System.Windows.Forms.Label()
        Me.rdoSpaceDelimitation = New System.Windows.Forms.RadioButton()
        Me.btnFileToImportBrowse = New System.Windows.Forms.Button()
        Me.txtFileToImport = New System.Windows.Forms.TextBox()
        Me.pnlWizardTwo = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.nudEmailMappings = New System.Windows.Forms.NumericUpDown()
        Me.lblStartDate = New System.Windows.Forms.Label()
        Me.nudStartDateColumnMappings = New System.Windows.Forms.NumericUpDown()
        Me.lblGender = New System.Windows.Forms.Label()
        Me.nudGenderColumnMappings = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.nudPayGroupMappings = New System.Windows.Forms.NumericUpDown()
        Me.lblPayrollCode = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblDOB = New System.Windows.Forms.Label()
        Me.lblRate = New System.Windows.Forms.Label()
        Me.lblGivenNames = New System.Windows.Forms.Label()
        Me.lblSurname = New System.Windows.Forms.Label()
        Me.lblInactiveKey = New System.Windows.Forms.Label()
        Me.lblColumnMappings = New System.Windows.Forms.Label()
        Me.lblCardStatusColumn = New System.Windows.Forms.Label()
        Me.nudCardStatusMappings = New System.Windows.Forms.NumericUpDown()
        Me.nudPayrollCodeMappings = New System.Windows.Forms.NumericUpDown()
        Me.nudMiscMappings = New System.Windows.Forms.NumericUpDown()
        Me.nudDOBMappings = New System.Windows.Forms.NumericUpDown()
        Me.nudRateMappings = New System.Windows.Forms.NumericUpDown()
        Me.nudGivenNamesMappings = New System.Windows.Forms.NumericUpDown()
        Me.nudSurnameMappings = New System.Windows.Forms.NumericUpDown()
        Me.uctGridUnconvertedData = New WelroDex.uctGrid()
        Me.chkCheckUncheckAll = New System.Windows.Forms.CheckBox()
        Me.cboSetAllPayGroupsTo = New System.Windows.Forms.ComboBox()
        Me.lblSetAllPaygroupsTo = New System.Windows.Forms.Label()
        Me.lblInstruct = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.pbrXero = New System.Windows.Forms.ProgressBar()
        Me.btnCancelWizard = New System.Windows.Forms.Button()
        Me.btnPreviousStep = New System.Windows.Forms.Button()
        Me.btnNextStep = New System.Windows.Forms.Button()
        Me.pnlWizardThree = New System.Windows.Forms.Panel()
        Me.chkSelGreen = New System.Windows.Forms.CheckBox()
        Me.chkSelBlue = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblUpdate = New System.Windows.Forms.Label()
        Me.lblRegister = New System.Windows.Forms.Label()
        Me.UctGridConvertedData = New WelroDex.uctGrid()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nudMobileMappings = New System.Windows.Forms.NumericUpDown()
        Me.pnlWizardOne.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlWizardTwo.SuspendLayout()
        CType(Me.nudEmailMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStartDateColumnMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudGenderColumnMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPayGroupMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCardStatusMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPayrollCodeMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMiscMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDOBMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudRateMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudGivenNamesMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSurnameMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.pnlWizardThree.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.nudMobileMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlWizardOne
        '
        Me.pnlWizardOne.Controls.Add(Me.Panel1)
        Me.pnlWizardOne.Controls.Add(Me.lblDataFormat)
        Me.pnlWizardOne.Controls.Add(Me.cboDataFormat)
        Me.pnlWizardOne.Controls.Add(Me.lblDelimitation)
        Me.pnlWizardOne.Controls.Add(Me.rdoTabDelimitation)
        Me.pnlWizardOne.Controls.Add(Me.lblMatchEmployeeBy)
        Me.pnlWizardOne.Controls.Add(Me.txtOtherDelimitation)
        Me.pnlWizardOne.Controls.Add(Me.rdoSemicolonDelimitation)
        Me.pnlWizardOne.Controls.Add(Me.rdoOtherDelimitation)
        Me.pnlWizardOne.Controls.Add(Me.rdoCommaDelimitation)
        Me.pnlWizardOne.Controls.Add(Me.lblFileToImport)
        Me.pnlWizardOne.Controls.Add(Me.rdoSpaceDelimitation)
        Me.pnlWizardOne.Controls.Add(Me.btnFileToImportBrowse)
        Me.pnlWizardOne.Controls.Add(Me.txtFileToImport)
        Me.pnlWizardOne.Location = New System.Drawing.Point(10, 55)
        Me.pnlWizardOne.Name = CStr(GetResourceItem(331390))
        Me.pnlWizardOne.Size = New System.Drawing.Size(945, 417)
        Me.pnlWizardOne.TabIndex = 37
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rdoNames)
        Me.Panel1.Controls.Add(Me.rdoPayrollCode)
        Me.Panel1.Location = New System.Drawing.Point(102, 237)
        Me.Panel1.Name = StringResources2.StringTable.GetMessageText(305958)
        Me.Panel1.Size = New System.Drawing.Size(211, 43)
        Me.Panel1.TabIndex = 42
        '
        'rdoNames
        '
        Me.rdoNames.AutoSize = True
        Me.rdoNames.Location = New System.Drawing.Point(107, 8)
        Me.rdoNames.Name = CStr(GetResourceItem(346108))
        Me.rdoNames.Size = New System.Drawing.Size(58, 17)
        Me.rdoNames.TabIndex = 41
        Me.rdoNames.Text = StringResources2.StringTable.GetMessageText(346128)
        Me.rdoNames.UseVisualStyleBackColor = True
        '
        'rdoPayrollCode
        '
        Me.rdoPayrollCode.AutoSize = True
        Me.rdoPayrollCode.Checked = True
        Me.rdoPayrollCode.Location = New System.Drawing.Point(17, 8)
        Me.rdoPayrollCode.Name = StringResources2.StringTable.GetMessageText(346142)
        Me.rdoPayrollCode.Size = New System.Drawing.Size(84, 17)
        Me.rdoPayrollCode.TabIndex = 40
        Me.rdoPayrollCode.TabStop = True
        Me.rdoPayrollCode.Text = CStr(GetResourceItem(25382))
        Me.rdoPayrollCode.UseVisualStyleBackColor = True
        '
        'lblDataFormat
        '
        Me.lblDataFormat.AutoSize = True
        Me.lblDataFormat.Font = New System.Drawing.Font(CStr(GetResourceItem(213860)), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDataFormat.Location = New System.Drawing.Point(40, 41)
        Me.lblDataFormat.Name = CStr(GetResourceItem(332076))
        Me.lblDataFormat.Size = New System.Drawing.Size(83, 16)
        Me.lblDataFormat.TabIndex = 24
        Me.lblDataFormat.Text = CStr(GetResourceItem(332106))
        '
        'cboDataFormat
        '
        Me.cboDataFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDataFormat.FormattingEnabled = True
        Me.cboDataFormat.Location = New System.Drawing.Point(129, 40)
        Me.cboDataFormat.Name = CStr(GetResourceItem(332136))
        Me.cboDataFormat.Size = New System.Drawing.Size(199, 21)
        Me.cboDataFormat.TabIndex = 23
        '
        'lblDelimitation
        '
        Me.lblDelimitation.AutoSize = True
        Me.lblDelimitation.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(213860), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDelimitation.Location = New System.Drawing.Point(40, 88)
        Me.lblDelimitation.Name = CStr(GetResourceItem(346174))
        Me.lblDelimitation.Size = New System.Drawing.Size(81, 16)
        Me.lblDelimitation.TabIndex = 34
        Me.lblDelimitation.Text = CStr(GetResourceItem(346208))
        '
        'rdoTabDelimitation
        '
        Me.rdoTabDelimitation.AutoSize = True
        Me.rdoTabDelimitation.Checked = True
        Me.rdoTabDelimitation.Font = New System.Drawing.Font(CStr(GetResourceItem(213860)), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoTabDelimitation.Location = New System.Drawing.Point(63, 108)
        Me.rdoTabDelimitation.Name = StringResources2.StringTable.GetMessageText(331840)
        Me.rdoTabDelimitation.Size = New System.Drawing.Size(51, 20)
        Me.rdoTabDelimitation.TabIndex = 25
        Me.rdoTabDelimitation.TabStop = True
        Me.rdoTabDelimitation.Text = StringResources2.StringTable.GetMessageText(331880)
        Me.rdoTabDelimitation.UseVisualStyleBackColor = True
        '
        'lblMatchEmployeeBy
        '
        Me.lblMatchEmployeeBy.AutoSize = True
        Me.lblMatchEmployeeBy.Font = New System.Drawing.Font(CStr(GetResourceItem(213860)), 9.75!)
        Me.lblMatchEmployeeBy.Location = New System.Drawing.Point(40, 216)
        Me.lblMatchEmployeeBy.Name = StringResources2.StringTable.GetMessageText(346238)
        Me.lblMatchEmployeeBy.Size = New System.Drawing.Size(132, 16)
        Me.lblMatchEmployeeBy.TabIndex = 39
        Me.lblMatchEmployeeBy.Text = StringResources2.StringTable.GetMessageText(346278)
        '
        'txtOtherDelimitation
        '
        Me.txtOtherDelimitation.Location = New System.Drawing.Point(439, 109)
        Me.txtOtherDelimitation.MaxLength = 1
        Me.txtOtherDelimitation.Name = CStr(GetResourceItem(331796))
        Me.txtOtherDelimitation.Size = New System.Drawing.Size(32, 20)
        Me.txtOtherDelimitation.TabIndex = 33
        '
        'rdoSemicolonDelimitation
        '
        Me.rdoSemicolonDelimitation.AutoSize = True
        Me.rdoSemicolonDelimitation.Font = New System.Drawing.Font(CStr(GetResourceItem(213860)), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoSemicolonDelimitation.Location = New System.Drawing.Point(120, 108)
        Me.rdoSemicolonDelimitation.Name = StringResources2.StringTable.GetMessageText(331722)
        Me.rdoSemicolonDelimitation.Size = New System.Drawing.Size(90, 20)
        Me.rdoSemicolonDelimitation.TabIndex = 26
        Me.rdoSemicolonDelimitation.TabStop = True
        Me.rdoSemicolonDelimitation.Text = CStr(GetResourceItem(331774))
        Me.rdoSemicolonDelimitation.UseVisualStyleBackColor = True
        '
        'rdoOtherDelimitation
        '
        Me.rdoOtherDelimitation.AutoSize = True
        Me.rdoOtherDelimitation.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(213860), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoOtherDelimitation.Location = New System.Drawing.Point(375, 108)
        Me.rdoOtherDelimitation.Name = StringResources2.StringTable.GetMessageText(331560)
        Me.rdoOtherDelimitation.Size = New System.Drawing.Size(58, 20)
        Me.rdoOtherDelimitation.TabIndex = 32
        Me.rdoOtherDelimitation.TabStop = True
        Me.rdoOtherDelimitation.Text = CStr(GetResourceItem(321170))
        Me.rdoOtherDelimitation.UseVisualStyleBackColor = True
        '
        'rdoCommaDelimitation
        '
        Me.rdoCommaDelimitation.AutoSize = True
        Me.rdoCommaDelimitation.Font = New System.Drawing.Font(CStr(GetResourceItem(213860)), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoCommaDelimitation.Location = New System.Drawing.Point(216, 108)
        Me.rdoCommaDelimitation.Name = CStr(GetResourceItem(331662))
        Me.rdoCommaDelimitation.Size = New System.Drawing.Size(84, 20)
        Me.rdoCommaDelimitation.TabIndex = 27
        Me.rdoCommaDelimitation.TabStop = True
        Me.rdoCommaDelimitation.Text = StringResources2.StringTable.GetMessageText(331706)
        Me.rdoCommaDelimitation.UseVisualStyleBackColor = True
        '
        'lblFileToImport
        '
        Me.lblFileToImport.AutoSize = True
        Me.lblFileToImport.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(213860), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileToImport.Location = New System.Drawing.Point(40, 167)
        Me.lblFileToImport.Name = CStr(GetResourceItem(331936))
        Me.lblFileToImport.Size = New System.Drawing.Size(90, 16)
        Me.lblFileToImport.TabIndex = 31
        Me.lblFileToImport.Text = StringResources2.StringTable.GetMessageText(331970)
        '
        'rdoSpaceDelimitation
        '
        Me.rdoSpaceDelimitation.AutoSize = True
        Me.rdoSpaceDelimitation.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(213860), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoSpaceDelimitation.Location = New System.Drawing.Point(306, 108)
        Me.rdoSpaceDelimitation.Name = CStr(GetResourceItem(331604))
        Me.rdoSpaceDelimitation.Size = New System.Drawing.Size(66, 20)
        Me.rdoSpaceDelimitation.TabIndex = 28
        Me.rdoSpaceDelimitation.TabStop = True
        Me.rdoSpaceDelimitation.Text = StringResources2.StringTable.GetMessageText(331648)
        Me.rdoSpaceDelimitation.UseVisualStyleBackColor = True
        '
        'btnFileToImportBrowse
        '
        Me.btnFileToImportBrowse.Location = New System.Drawing.Point(401, 164)
        Me.btnFileToImportBrowse.Name = CStr(GetResourceItem(331890))
        Me.btnFileToImportBrowse.Size = New System.Drawing.Size(32, 23)
        Me.btnFileToImportBrowse.TabIndex = 30
        Me.btnFileToImportBrowse.Text = StringResources2.StringTable.GetMessageText(224978)
        Me.btnFileToImportBrowse.UseVisualStyleBackColor = True
        '
        'txtFileToImport
        '
        Me.txtFileToImport.Location = New System.Drawing.Point(136, 166)
        Me.txtFileToImport.Name = CStr(GetResourceItem(331478))
        Me.txtFileToImport.Size = New System.Drawing.Size(259, 20)
        Me.txtFileToImport.TabIndex = 29
        '
        'pnlWizardTwo
        '
        Me.pnlWizardTwo.Controls.Add(Me.Label2)
        Me.pnlWizardTwo.Controls.Add(Me.nudMobileMappings)
        Me.pnlWizardTwo.Controls.Add(Me.Label1)
        Me.pnlWizardTwo.Controls.Add(Me.nudEmailMappings)
        Me.pnlWizardTwo.Controls.Add(Me.lblStartDate)
        Me.pnlWizardTwo.Controls.Add(Me.nudStartDateColumnMappings)
        Me.pnlWizardTwo.Controls.Add(Me.lblGender)
        Me.pnlWizardTwo.Controls.Add(Me.nudGenderColumnMappings)
        Me.pnlWizardTwo.Controls.Add(Me.Label9)
        Me.pnlWizardTwo.Controls.Add(Me.nudPayGroupMappings)
        Me.pnlWizardTwo.Controls.Add(Me.lblPayrollCode)
        Me.pnlWizardTwo.Controls.Add(Me.Label6)
        Me.pnlWizardTwo.Controls.Add(Me.lblDOB)
        Me.pnlWizardTwo.Controls.Add(Me.lblRate)
        Me.pnlWizardTwo.Controls.Add(Me.lblGivenNames)
        Me.pnlWizardTwo.Controls.Add(Me.lblSurname)
        Me.pnlWizardTwo.Controls.Add(Me.lblInactiveKey)
        Me.pnlWizardTwo.Controls.Add(Me.lblColumnMappings)
        Me.pnlWizardTwo.Controls.Add(Me.lblCardStatusColumn)
        Me.pnlWizardTwo.Controls.Add(Me.nudCardStatusMappings)
        Me.pnlWizardTwo.Controls.Add(Me.nudPayrollCodeMappings)
        Me.pnlWizardTwo.Controls.Add(Me.nudMiscMappings)
        Me.pnlWizardTwo.Controls.Add(Me.nudDOBMappings)
        Me.pnlWizardTwo.Controls.Add(Me.nudRateMappings)
        Me.pnlWizardTwo.Controls.Add(Me.nudGivenNamesMappings)
        Me.pnlWizardTwo.Controls.Add(Me.nudSurnameMappings)
        Me.pnlWizardTwo.Controls.Add(Me.uctGridUnconvertedData)
        Me.pnlWizardTwo.Location = New System.Drawing.Point(10, 55)
        Me.pnlWizardTwo.Name = CStr(GetResourceItem(332300))
        Me.pnlWizardTwo.Size = New System.Drawing.Size(978, 417)
        Me.pnlWizardTwo.TabIndex = 38
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(530, 331)
        Me.Label1.Name = StringResources2.StringTable.GetMessageText(35168)
        Me.Label1.Size = New System.Drawing.Size(32, 13)
        Me.Label1.TabIndex = 299
        Me.Label1.Text = CStr(GetResourceItem(101256))
        '
        'nudEmailMappings
        '
        Me.nudEmailMappings.Location = New System.Drawing.Point(521, 347)
        Me.nudEmailMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudEmailMappings.Name = CStr(GetResourceItem(346320))
        Me.nudEmailMappings.Size = New System.Drawing.Size(53, 20)
        Me.nudEmailMappings.TabIndex = 298
        '
        'lblStartDate
        '
        Me.lblStartDate.AutoSize = True
        Me.lblStartDate.Location = New System.Drawing.Point(900, 331)
        Me.lblStartDate.Name = CStr(GetResourceItem(346356))
        Me.lblStartDate.Size = New System.Drawing.Size(55, 13)
        Me.lblStartDate.TabIndex = 297
        Me.lblStartDate.Text = CStr(GetResourceItem(320662))
        '
        'nudStartDateColumnMappings
        '
        Me.nudStartDateColumnMappings.Location = New System.Drawing.Point(897, 347)
        Me.nudStartDateColumnMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudStartDateColumnMappings.Name = CStr(GetResourceItem(346384))
        Me.nudStartDateColumnMappings.Size = New System.Drawing.Size(69, 20)
        Me.nudStartDateColumnMappings.TabIndex = 296
        '
        'lblGender
        '
        Me.lblGender.AutoSize = True
        Me.lblGender.Location = New System.Drawing.Point(820, 331)
        Me.lblGender.Name = CStr(GetResourceItem(346440))
        Me.lblGender.Size = New System.Drawing.Size(42, 13)
        Me.lblGender.TabIndex = 295
        Me.lblGender.Text = CStr(GetResourceItem(320722))
        '
        'nudGenderColumnMappings
        '
        Me.nudGenderColumnMappings.Location = New System.Drawing.Point(817, 347)
        Me.nudGenderColumnMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudGenderColumnMappings.Name = CStr(GetResourceItem(346462))
        Me.nudGenderColumnMappings.Size = New System.Drawing.Size(69, 20)
        Me.nudGenderColumnMappings.TabIndex = 294
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(458, 331)
        Me.Label9.Name = CStr(GetResourceItem(226964))
        Me.Label9.Size = New System.Drawing.Size(55, 13)
        Me.Label9.TabIndex = 289
        Me.Label9.Text = CStr(GetResourceItem(245782))
        '
        'nudPayGroupMappings
        '
        Me.nudPayGroupMappings.Location = New System.Drawing.Point(455, 347)
        Me.nudPayGroupMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudPayGroupMappings.Name = StringResources2.StringTable.GetMessageText(346512)
        Me.nudPayGroupMappings.Size = New System.Drawing.Size(58, 20)
        Me.nudPayGroupMappings.TabIndex = 288
        '
        'lblPayrollCode
        '
        Me.lblPayrollCode.AutoSize = True
        Me.lblPayrollCode.Location = New System.Drawing.Point(87, 331)
        Me.lblPayrollCode.Name = StringResources2.StringTable.GetMessageText(346554)
        Me.lblPayrollCode.Size = New System.Drawing.Size(66, 13)
        Me.lblPayrollCode.TabIndex = 287
        Me.lblPayrollCode.Text = CStr(GetResourceItem(25382))
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(642, 331)
        Me.Label6.Name = CStr(GetResourceItem(346586))
        Me.Label6.Size = New System.Drawing.Size(99, 13)
        Me.Label6.TabIndex = 286
        Me.Label6.Text = CStr(GetResourceItem(346602))
        '
        'lblDOB
        '
        Me.lblDOB.AutoSize = True
        Me.lblDOB.Location = New System.Drawing.Point(343, 331)
        Me.lblDOB.Name = CStr(GetResourceItem(346644))
        Me.lblDOB.Size = New System.Drawing.Size(36, 13)
        Me.lblDOB.TabIndex = 284
        Me.lblDOB.Text = CStr(GetResourceItem(346660))
        '
        'lblRate
        '
        Me.lblRate.AutoSize = True
        Me.lblRate.Location = New System.Drawing.Point(403, 331)
        Me.lblRate.Name = CStr(GetResourceItem(346674))
        Me.lblRate.Size = New System.Drawing.Size(30, 13)
        Me.lblRate.TabIndex = 283
        Me.lblRate.Text = CStr(GetResourceItem(163946))
        '
        'lblGivenNames
        '
        Me.lblGivenNames.AutoSize = True
        Me.lblGivenNames.Location = New System.Drawing.Point(243, 331)
        Me.lblGivenNames.Name = CStr(GetResourceItem(346692))
        Me.lblGivenNames.Size = New System.Drawing.Size(71, 13)
        Me.lblGivenNames.TabIndex = 282
        Me.lblGivenNames.Text = StringResources2.StringTable.GetMessageText(346722)
        '
        'lblSurname
        '
        Me.lblSurname.AutoSize = True
        Me.lblSurname.Location = New System.Drawing.Point(167, 331)
        Me.lblSurname.Name = CStr(GetResourceItem(346748))
        Me.lblSurname.Size = New System.Drawing.Size(49, 13)
        Me.lblSurname.TabIndex = 281
        Me.lblSurname.Text = StringResources2.StringTable.GetMessageText(25432)
        '
        'lblInactiveKey
        '
        Me.lblInactiveKey.AutoSize = True
        Me.lblInactiveKey.Location = New System.Drawing.Point(735, 370)
        Me.lblInactiveKey.Name = CStr(GetResourceItem(346772))
        Me.lblInactiveKey.Size = New System.Drawing.Size(89, 26)
        Me.lblInactiveKey.TabIndex = 24
        Me.lblInactiveKey.Text = StringResources2.StringTable.GetMessageText(346804)
        '
        'lblColumnMappings
        '
        Me.lblColumnMappings.AutoSize = True
        Me.lblColumnMappings.Location = New System.Drawing.Point(10, 341)
        Me.lblColumnMappings.Name = StringResources2.StringTable.GetMessageText(346880)
        Me.lblColumnMappings.Size = New System.Drawing.Size(56, 26)
        Me.lblColumnMappings.TabIndex = 39
        Me.lblColumnMappings.Text = StringResources2.StringTable.GetMessageText(346918)
        '
        'lblCardStatusColumn
        '
        Me.lblCardStatusColumn.AutoSize = True
        Me.lblCardStatusColumn.Location = New System.Drawing.Point(753, 331)
        Me.lblCardStatusColumn.Name = CStr(GetResourceItem(346956))
        Me.lblCardStatusColumn.Size = New System.Drawing.Size(45, 13)
        Me.lblCardStatusColumn.TabIndex = 23
        Me.lblCardStatusColumn.Text = CStr(GetResourceItem(346998))
        Me.lblCardStatusColumn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudCardStatusMappings
        '
        Me.nudCardStatusMappings.Location = New System.Drawing.Point(747, 347)
        Me.nudCardStatusMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudCardStatusMappings.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCardStatusMappings.Name = StringResources2.StringTable.GetMessageText(347018)
        Me.nudCardStatusMappings.Size = New System.Drawing.Size(62, 20)
        Me.nudCardStatusMappings.TabIndex = 22
        Me.nudCardStatusMappings.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudPayrollCodeMappings
        '
        Me.nudPayrollCodeMappings.Location = New System.Drawing.Point(84, 347)
        Me.nudPayrollCodeMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudPayrollCodeMappings.Name = StringResources2.StringTable.GetMessageText(347064)
        Me.nudPayrollCodeMappings.Size = New System.Drawing.Size(69, 20)
        Me.nudPayrollCodeMappings.TabIndex = 280
        '
        'nudMiscMappings
        '
        Me.nudMiscMappings.Location = New System.Drawing.Point(645, 347)
        Me.nudMiscMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudMiscMappings.Name = CStr(GetResourceItem(347112))
        Me.nudMiscMappings.Size = New System.Drawing.Size(93, 20)
        Me.nudMiscMappings.TabIndex = 279
        '
        'nudDOBMappings
        '
        Me.nudDOBMappings.Location = New System.Drawing.Point(332, 347)
        Me.nudDOBMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudDOBMappings.Name = StringResources2.StringTable.GetMessageText(347146)
        Me.nudDOBMappings.Size = New System.Drawing.Size(56, 20)
        Me.nudDOBMappings.TabIndex = 277
        '
        'nudRateMappings
        '
        Me.nudRateMappings.Location = New System.Drawing.Point(394, 347)
        Me.nudRateMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudRateMappings.Name = CStr(GetResourceItem(347178))
        Me.nudRateMappings.Size = New System.Drawing.Size(55, 20)
        Me.nudRateMappings.TabIndex = 276
        '
        'nudGivenNamesMappings
        '
        Me.nudGivenNamesMappings.Location = New System.Drawing.Point(233, 347)
        Me.nudGivenNamesMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudGivenNamesMappings.Name = StringResources2.StringTable.GetMessageText(347212)
        Me.nudGivenNamesMappings.Size = New System.Drawing.Size(93, 20)
        Me.nudGivenNamesMappings.TabIndex = 275
        '
        'nudSurnameMappings
        '
        Me.nudSurnameMappings.Location = New System.Drawing.Point(159, 347)
        Me.nudSurnameMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudSurnameMappings.Name = CStr(GetResourceItem(347258))
        Me.nudSurnameMappings.Size = New System.Drawing.Size(68, 20)
        Me.nudSurnameMappings.TabIndex = 39
        '
        'uctGridUnconvertedData
        '
        Me.uctGridUnconvertedData.AutoResizeColumns = False
        Me.uctGridUnconvertedData.Location = New System.Drawing.Point(13, 10)
        Me.uctGridUnconvertedData.Name = CStr(GetResourceItem(347298))
        Me.uctGridUnconvertedData.Size = New System.Drawing.Size(917, 316)
        Me.uctGridUnconvertedData.TabIndex = 273
        SetGridAdvancedOptions(Me.uctGridUnconvertedData, "")
        SetGridAllowColumnSort(Me.uctGridUnconvertedData, True)
        Me.uctGridUnconvertedData.usrAllowMultiSelect = False
        SetGridAllowRowDrag(Me.uctGridUnconvertedData, False)
        SetGridColumnHeaderHeight(Me.uctGridUnconvertedData, 40)
        Me.uctGridUnconvertedData.usrColWidthIsPercentage = False
        SetGridFrozenColumnCount(Me.uctGridUnconvertedData, 0)
        SetGridIncludeCommas(Me.uctGridUnconvertedData, False)
        Me.uctGridUnconvertedData.usrRowHeaderWidth = 0
        Me.uctGridUnconvertedData.usrRowHeight = 22
        SetGridScrollBars(Me.uctGridUnconvertedData, System.Windows.Forms.ScrollBars.Both)
        SetGridSelectionMode(Me.uctGridUnconvertedData, System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect)
        '
        'chkCheckUncheckAll
        '
        Me.chkCheckUncheckAll.AutoSize = True
        Me.chkCheckUncheckAll.Checked = True
        Me.chkCheckUncheckAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCheckUncheckAll.Location = New System.Drawing.Point(24, 16)
        Me.chkCheckUncheckAll.Name = StringResources2.StringTable.GetMessageText(332778)
        Me.chkCheckUncheckAll.Size = New System.Drawing.Size(119, 17)
        Me.chkCheckUncheckAll.TabIndex = 281
        Me.chkCheckUncheckAll.Text = CStr(GetResourceItem(332818))
        Me.chkCheckUncheckAll.UseVisualStyleBackColor = True
        '
        'cboSetAllPayGroupsTo
        '
        Me.cboSetAllPayGroupsTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSetAllPayGroupsTo.FormattingEnabled = True
        Me.cboSetAllPayGroupsTo.Location = New System.Drawing.Point(575, 12)
        Me.cboSetAllPayGroupsTo.Name = CStr(GetResourceItem(347346))
        Me.cboSetAllPayGroupsTo.Size = New System.Drawing.Size(121, 21)
        Me.cboSetAllPayGroupsTo.TabIndex = 274
        '
        'lblSetAllPaygroupsTo
        '
        Me.lblSetAllPaygroupsTo.AutoSize = True
        Me.lblSetAllPaygroupsTo.Location = New System.Drawing.Point(436, 15)
        Me.lblSetAllPaygroupsTo.Name = StringResources2.StringTable.GetMessageText(347390)
        Me.lblSetAllPaygroupsTo.Size = New System.Drawing.Size(106, 13)
        Me.lblSetAllPaygroupsTo.TabIndex = 273
        Me.lblSetAllPaygroupsTo.Text = CStr(GetResourceItem(347434))
        '
        'lblInstruct
        '
        Me.lblInstruct.BackColor = System.Drawing.Color.White
        Me.lblInstruct.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInstruct.Font = New System.Drawing.Font(CStr(GetResourceItem(213860)), 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruct.Location = New System.Drawing.Point(0, 0)
        Me.lblInstruct.Name = StringResources2.StringTable.GetMessageText(218240)
        Me.lblInstruct.Size = New System.Drawing.Size(1000, 51)
        Me.lblInstruct.TabIndex = 39
        Me.lblInstruct.Text = CStr(GetResourceItem(332856))
        '
        'pnlBottom
        '
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBottom.Controls.Add(Me.pbrXero)
        Me.pnlBottom.Controls.Add(Me.btnCancelWizard)
        Me.pnlBottom.Controls.Add(Me.btnPreviousStep)
        Me.pnlBottom.Controls.Add(Me.btnNextStep)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 478)
        Me.pnlBottom.Name = CStr(GetResourceItem(332166))
        Me.pnlBottom.Size = New System.Drawing.Size(1000, 42)
        Me.pnlBottom.TabIndex = 40
        '
        'pbrXero
        '
        Me.pbrXero.Location = New System.Drawing.Point(144, 8)
        Me.pbrXero.Name = CStr(GetResourceItem(332188))
        Me.pbrXero.Size = New System.Drawing.Size(214, 23)
        Me.pbrXero.TabIndex = 3
        Me.pbrXero.Visible = False
        '
        'btnCancelWizard
        '
        Me.btnCancelWizard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelWizard.Location = New System.Drawing.Point(911, 5)
        Me.btnCancelWizard.Name = CStr(GetResourceItem(332206))
        Me.btnCancelWizard.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelWizard.TabIndex = 2
        Me.btnCancelWizard.Text = CStr(GetResourceItem(35228))
        Me.btnCancelWizard.UseVisualStyleBackColor = True
        '
        'btnPreviousStep
        '
        Me.btnPreviousStep.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreviousStep.Location = New System.Drawing.Point(731, 5)
        Me.btnPreviousStep.Name = StringResources2.StringTable.GetMessageText(332240)
        Me.btnPreviousStep.Size = New System.Drawing.Size(75, 23)
        Me.btnPreviousStep.TabIndex = 1
        Me.btnPreviousStep.Text = CStr(GetResourceItem(228818))
        Me.btnPreviousStep.UseVisualStyleBackColor = True
        '
        'btnNextStep
        '
        Me.btnNextStep.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNextStep.Location = New System.Drawing.Point(807, 5)
        Me.btnNextStep.Name = CStr(GetResourceItem(332274))
        Me.btnNextStep.Size = New System.Drawing.Size(75, 23)
        Me.btnNextStep.TabIndex = 0
        Me.btnNextStep.Text = CStr(GetResourceItem(228192))
        Me.btnNextStep.UseVisualStyleBackColor = True
        '
        'pnlWizardThree
        '
        Me.pnlWizardThree.Controls.Add(Me.chkSelGreen)
        Me.pnlWizardThree.Controls.Add(Me.chkSelBlue)
        Me.pnlWizardThree.Controls.Add(Me.Panel2)
        Me.pnlWizardThree.Controls.Add(Me.chkCheckUncheckAll)
        Me.pnlWizardThree.Controls.Add(Me.UctGridConvertedData)
        Me.pnlWizardThree.Controls.Add(Me.cboSetAllPayGroupsTo)
        Me.pnlWizardThree.Controls.Add(Me.lblSetAllPaygroupsTo)
        Me.pnlWizardThree.Location = New System.Drawing.Point(0, 52)
        Me.pnlWizardThree.Name = CStr(GetResourceItem(347482))
        Me.pnlWizardThree.Size = New System.Drawing.Size(955, 417)
        Me.pnlWizardThree.TabIndex = 41
        '
        'chkSelGreen
        '
        Me.chkSelGreen.AutoSize = True
        Me.chkSelGreen.Checked = True
        Me.chkSelGreen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelGreen.Location = New System.Drawing.Point(232, 18)
        Me.chkSelGreen.Name = CStr(GetResourceItem(347514))
        Me.chkSelGreen.Size = New System.Drawing.Size(88, 17)
        Me.chkSelGreen.TabIndex = 297
        Me.chkSelGreen.Text = CStr(GetResourceItem(319820))
        Me.chkSelGreen.UseVisualStyleBackColor = True
        '
        'chkSelBlue
        '
        Me.chkSelBlue.AutoSize = True
        Me.chkSelBlue.Checked = True
        Me.chkSelBlue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelBlue.Location = New System.Drawing.Point(147, 17)
        Me.chkSelBlue.Name = StringResources2.StringTable.GetMessageText(347540)
        Me.chkSelBlue.Size = New System.Drawing.Size(80, 17)
        Me.chkSelBlue.TabIndex = 296
        Me.chkSelBlue.Text = StringResources2.StringTable.GetMessageText(319896)
        Me.chkSelBlue.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblUpdate)
        Me.Panel2.Controls.Add(Me.lblRegister)
        Me.Panel2.Location = New System.Drawing.Point(13, 392)
        Me.Panel2.Name = StringResources2.StringTable.GetMessageText(347564)
        Me.Panel2.Size = New System.Drawing.Size(685, 22)
        Me.Panel2.TabIndex = 293
        '
        'lblUpdate
        '
        Me.lblUpdate.AutoSize = True
        Me.lblUpdate.BackColor = System.Drawing.Color.Green
        Me.lblUpdate.Font = New System.Drawing.Font(CStr(GetResourceItem(213860)), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpdate.ForeColor = System.Drawing.Color.White
        Me.lblUpdate.Location = New System.Drawing.Point(217, 2)
        Me.lblUpdate.Name = StringResources2.StringTable.GetMessageText(347582)
        Me.lblUpdate.Size = New System.Drawing.Size(231, 16)
        Me.lblUpdate.TabIndex = 292
        Me.lblUpdate.Text = StringResources2.StringTable.GetMessageText(347606)
        '
        'lblRegister
        '
        Me.lblRegister.AutoSize = True
        Me.lblRegister.BackColor = System.Drawing.Color.Blue
        Me.lblRegister.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(213860), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegister.ForeColor = System.Drawing.Color.White
        Me.lblRegister.Location = New System.Drawing.Point(3, 2)
        Me.lblRegister.Name = CStr(GetResourceItem(347682))
        Me.lblRegister.Size = New System.Drawing.Size(195, 16)
        Me.lblRegister.TabIndex = 291
        Me.lblRegister.Text = StringResources2.StringTable.GetMessageText(347710)
        '
        'UctGridConvertedData
        '
        Me.UctGridConvertedData.AutoResizeColumns = False
        Me.UctGridConvertedData.BackColor = System.Drawing.SystemColors.Window
        Me.UctGridConvertedData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UctGridConvertedData.Location = New System.Drawing.Point(15, 40)
        Me.UctGridConvertedData.Name = StringResources2.StringTable.GetMessageText(331110)
        Me.UctGridConvertedData.Size = New System.Drawing.Size(900, 351)
        Me.UctGridConvertedData.TabIndex = 273
        SetGridAdvancedOptions(Me.UctGridConvertedData, GetResourceItem(347774))
        SetGridAllowColumnSort(Me.UctGridConvertedData, True)
        Me.UctGridConvertedData.usrAllowMultiSelect = False
        SetGridAllowRowDrag(Me.UctGridConvertedData, False)
        SetGridColumnHeaderHeight(Me.UctGridConvertedData, 40)
        Me.UctGridConvertedData.usrColWidthIsPercentage = True
        SetGridFrozenColumnCount(Me.UctGridConvertedData, 0)
        SetGridIncludeCommas(Me.UctGridConvertedData, False)
        Me.UctGridConvertedData.usrRowHeaderWidth = 0
        Me.UctGridConvertedData.usrRowHeight = 22
        SetGridScrollBars(Me.UctGridConvertedData, System.Windows.Forms.ScrollBars.Both)
        SetGridSelectionMode(Me.UctGridConvertedData, System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(586, 331)
        Me.Label2.Name = StringResources2.StringTable.GetMessageText(210688)
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 301
        Me.Label2.Text = CStr(GetResourceItem(277082))
        '
        'nudMobileMappings
        '
        Me.nudMobileMappings.Location = New System.Drawing.Point(582, 347)
        Me.nudMobileMappings.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudMobileMappings.Name = CStr(GetResourceItem(348252))
        Me.nudMobileMappings.Size = New System.Drawing.Size(53, 20)
        Me.nudMobileMappings.TabIndex = 300
        '
        'frmImportStaff_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 520)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.lblInstruct)
        Me.Controls.Add(Me.pnlWizardTwo)
        Me.Controls.Add(Me.pnlWizardOne)
        Me.Controls.Add(Me.pnlWizardThree)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = CStr(GetResourceItem(348290))
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = CStr(GetResourceItem(339174))
        Me.pnlWizardOne.ResumeLayout(False)
        Me.pnlWizardOne.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlWizardTwo.ResumeLayout(False)
        Me.pnlWizardTwo.PerformLayout()
        CType(Me.nudEmailMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStartDateColumnMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudGenderColumnMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPayGroupMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCardStatusMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPayrollCodeMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMiscMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDOBMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudRateMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudGivenNamesMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSurnameMappings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlWizardThree.ResumeLayout(False)
        Me.pnlWizardThree.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.nudMobileMappings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
