Namespace WelroDex
Partial Class frmNewLookImportStaff_API
    Inherits WelroDex.frmImportStaff_API

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookImportStaff_API))
        Me.nTitle = New WelroDex.NewTitleBar()
        Me.nbtNext = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nssMain = New Global.ClientControls.ButtonListPanel()
        Me.nlpnlMain = New System.Windows.Forms.Panel()
        Me.nlpnlMatch = New System.Windows.Forms.Panel()
        Me.nlraPayrollCode = New WelroDex.NewRadioButton()
        Me.nlraName = New WelroDex.NewRadioButton()
        Me.nlraOther = New WelroDex.NewRadioButton()
        Me.nltxtOther = New WelroDex.NewTextBox()
        Me.nlraSpace = New WelroDex.NewRadioButton()
        Me.nlraSemi = New WelroDex.NewRadioButton()
        Me.nlraComma = New WelroDex.NewRadioButton()
        Me.nlraTabs = New WelroDex.NewRadioButton()
        Me.nllblMatchEmployee = New WelroDex.NewLabel()
        Me.nllblFileImport = New WelroDex.NewLabel()
        Me.nltxtLocation = New WelroDex.NewTextBox()
        Me.nlcboFormat = New WelroDex.NewCombo()
        Me.nlbtFile = New WelroDex.NewButton()
        Me.nllblDateFormat = New WelroDex.NewLabel()
        Me.nlpnlMappings = New System.Windows.Forms.Panel()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.nlnudMobileNumber = New WelroDex.NewNumericUpDown()
        Me.nlgrdMapping = New WelroDex.NewuctGrid()
        Me.NewLabel14 = New WelroDex.NewLabel()
        Me.nlnudStartDate = New WelroDex.NewNumericUpDown()
        Me.NewLabel13 = New WelroDex.NewLabel()
        Me.nlnudGender = New WelroDex.NewNumericUpDown()
        Me.NewLabel12 = New WelroDex.NewLabel()
        Me.nlnudInactive = New WelroDex.NewNumericUpDown()
        Me.NewLabel11 = New WelroDex.NewLabel()
        Me.nlnudEmailAddress = New WelroDex.NewNumericUpDown()
        Me.NewLabel10 = New WelroDex.NewLabel()
        Me.nlnudPayGroup = New WelroDex.NewNumericUpDown()
        Me.NewLabel9 = New WelroDex.NewLabel()
        Me.nlnudBaseHourly = New WelroDex.NewNumericUpDown()
        Me.NewLabel7 = New WelroDex.NewLabel()
        Me.nlnudDateOfBirth = New WelroDex.NewNumericUpDown()
        Me.NewLabel6 = New WelroDex.NewLabel()
        Me.nlnudFirstName = New WelroDex.NewNumericUpDown()
        Me.NewLabel5 = New WelroDex.NewLabel()
        Me.nlnudSurname = New WelroDex.NewNumericUpDown()
        Me.NewLabel4 = New WelroDex.NewLabel()
        Me.NewLabel8 = New WelroDex.NewLabel()
        Me.nlnudPayrollCodeMappings = New WelroDex.NewNumericUpDown()
        Me.nbtPrevious = New WelroDex.NewButton()
        Me.nlpnlImport = New System.Windows.Forms.Panel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nlGridConverted = New WelroDex.NewuctGrid()
        Me.nlcbPayGroups = New WelroDex.NewCombo()
        Me.nllblSetPayGroupTo = New WelroDex.NewLabel()
        Me.nlchkGreen = New WelroDex.NewCheckBox()
        Me.nlchkBlue = New WelroDex.NewCheckBox()
        Me.nlchkCheckAll = New WelroDex.NewCheckBox()
        Me.pnlWizardOne.SuspendLayout()
        Me.pnlWizardTwo.SuspendLayout()
        CType(Me.nudCardStatusMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPayrollCodeMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMiscMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDOBMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudRateMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudGivenNamesMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSurnameMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.pnlWizardThree.SuspendLayout()
        CType(Me.nudPayGroupMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.nudStartDateColumnMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudGenderColumnMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudEmailMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMobileMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlpnlMain.SuspendLayout()
        Me.nlpnlMatch.SuspendLayout()
        Me.nlpnlMappings.SuspendLayout()
        CType(Me.nlnudMobileNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlnudStartDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlnudGender, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlnudInactive, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlnudEmailAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlnudPayGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlnudBaseHourly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlnudDateOfBirth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlnudFirstName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlnudSurname, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlnudPayrollCodeMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlpnlImport.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlWizardOne
        '
        Me.pnlWizardOne.Location = New System.Drawing.Point(100, 100)
        Me.pnlWizardOne.Size = New System.Drawing.Size(0, 0)
        Me.pnlWizardOne.Visible = False
        '
        'lblDataFormat
        '
        Me.lblDataFormat.Location = New System.Drawing.Point(100, 100)
        Me.lblDataFormat.Visible = False
        '
        'cboDataFormat
        '
        Me.cboDataFormat.Location = New System.Drawing.Point(100, 100)
        Me.cboDataFormat.Size = New System.Drawing.Size(0, 21)
        Me.cboDataFormat.Visible = False
        '
        'lblDelimitation
        '
        Me.lblDelimitation.Location = New System.Drawing.Point(100, 100)
        Me.lblDelimitation.Visible = False
        '
        'rdoTabDelimitation
        '
        Me.rdoTabDelimitation.Location = New System.Drawing.Point(100, 100)
        Me.rdoTabDelimitation.Visible = False
        '
        'txtOtherDelimitation
        '
        Me.txtOtherDelimitation.Location = New System.Drawing.Point(100, 100)
        Me.txtOtherDelimitation.Size = New System.Drawing.Size(0, 20)
        Me.txtOtherDelimitation.Visible = False
        '
        'rdoSemicolonDelimitation
        '
        Me.rdoSemicolonDelimitation.Location = New System.Drawing.Point(100, 100)
        Me.rdoSemicolonDelimitation.Visible = False
        '
        'rdoOtherDelimitation
        '
        Me.rdoOtherDelimitation.Location = New System.Drawing.Point(100, 100)
        Me.rdoOtherDelimitation.Visible = False
        '
        'rdoCommaDelimitation
        '
        Me.rdoCommaDelimitation.Location = New System.Drawing.Point(100, 100)
        Me.rdoCommaDelimitation.Visible = False
        '
        'lblFileToImport
        '
        Me.lblFileToImport.Location = New System.Drawing.Point(100, 100)
        Me.lblFileToImport.Visible = False
        '
        'rdoSpaceDelimitation
        '
        Me.rdoSpaceDelimitation.Location = New System.Drawing.Point(100, 100)
        Me.rdoSpaceDelimitation.Visible = False
        '
        'btnFileToImportBrowse
        '
        Me.btnFileToImportBrowse.Location = New System.Drawing.Point(100, 100)
        Me.btnFileToImportBrowse.Size = New System.Drawing.Size(0, 0)
        Me.btnFileToImportBrowse.Visible = False
        '
        'txtFileToImport
        '
        Me.txtFileToImport.Location = New System.Drawing.Point(100, 100)
        Me.txtFileToImport.Size = New System.Drawing.Size(0, 20)
        Me.txtFileToImport.Visible = False
        '
        'pnlWizardTwo
        '
        Me.pnlWizardTwo.Location = New System.Drawing.Point(100, 100)
        Me.pnlWizardTwo.Size = New System.Drawing.Size(0, 0)
        Me.pnlWizardTwo.Visible = False
        '
        'chkCheckUncheckAll
        '
        Me.chkCheckUncheckAll.Location = New System.Drawing.Point(100, 100)
        Me.chkCheckUncheckAll.Visible = False
        '
        'lblInactiveKey
        '
        Me.lblInactiveKey.Location = New System.Drawing.Point(100, 100)
        Me.lblInactiveKey.Visible = False
        '
        'lblColumnMappings
        '
        Me.lblColumnMappings.Location = New System.Drawing.Point(100, 100)
        Me.lblColumnMappings.Visible = False
        '
        'lblCardStatusColumn
        '
        Me.lblCardStatusColumn.Location = New System.Drawing.Point(100, 100)
        Me.lblCardStatusColumn.Visible = False
        '
        'nudCardStatusMappings
        '
        Me.nudCardStatusMappings.Location = New System.Drawing.Point(100, 100)
        Me.nudCardStatusMappings.Size = New System.Drawing.Size(0, 20)
        Me.nudCardStatusMappings.Visible = False
        '
        'nudPayrollCodeMappings
        '
        Me.nudPayrollCodeMappings.Location = New System.Drawing.Point(100, 100)
        Me.nudPayrollCodeMappings.Size = New System.Drawing.Size(0, 20)
        Me.nudPayrollCodeMappings.Visible = False
        '
        'nudMiscMappings
        '
        Me.nudMiscMappings.Location = New System.Drawing.Point(100, 100)
        Me.nudMiscMappings.Size = New System.Drawing.Size(0, 20)
        Me.nudMiscMappings.Visible = False
        '
        'nudDOBMappings
        '
        Me.nudDOBMappings.Location = New System.Drawing.Point(100, 100)
        Me.nudDOBMappings.Size = New System.Drawing.Size(0, 20)
        Me.nudDOBMappings.Visible = False
        '
        'nudRateMappings
        '
        Me.nudRateMappings.Location = New System.Drawing.Point(100, 100)
        Me.nudRateMappings.Size = New System.Drawing.Size(0, 20)
        Me.nudRateMappings.Visible = False
        '
        'nudGivenNamesMappings
        '
        Me.nudGivenNamesMappings.Location = New System.Drawing.Point(100, 100)
        Me.nudGivenNamesMappings.Size = New System.Drawing.Size(0, 20)
        Me.nudGivenNamesMappings.Visible = False
        '
        'nudSurnameMappings
        '
        Me.nudSurnameMappings.Location = New System.Drawing.Point(100, 100)
        Me.nudSurnameMappings.Size = New System.Drawing.Size(0, 20)
        Me.nudSurnameMappings.Visible = False
        '
        'cboSetAllPayGroupsTo
        '
        Me.cboSetAllPayGroupsTo.Location = New System.Drawing.Point(100, 100)
        Me.cboSetAllPayGroupsTo.Size = New System.Drawing.Size(0, 21)
        Me.cboSetAllPayGroupsTo.Visible = False
        '
        'lblSetAllPaygroupsTo
        '
        Me.lblSetAllPaygroupsTo.Location = New System.Drawing.Point(100, 100)
        Me.lblSetAllPaygroupsTo.Visible = False
        '
        'uctGridUnconvertedData
        '
        Me.uctGridUnconvertedData.Location = New System.Drawing.Point(100, 100)
        Me.uctGridUnconvertedData.Size = New System.Drawing.Size(0, 0)
        Me.uctGridUnconvertedData.usrAdvanced = ""
        Me.uctGridUnconvertedData.Visible = False
        '
        'lblInstruct
        '
        Me.lblInstruct.Dock = System.Windows.Forms.DockStyle.None
        Me.lblInstruct.Location = New System.Drawing.Point(100, 100)
        Me.lblInstruct.Size = New System.Drawing.Size(0, 0)
        Me.lblInstruct.Visible = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlBottom.Location = New System.Drawing.Point(100, 100)
        Me.pnlBottom.Size = New System.Drawing.Size(0, 0)
        Me.pnlBottom.Visible = False
        '
        'btnPreviousStep
        '
        Me.btnPreviousStep.Location = New System.Drawing.Point(100, 100)
        Me.btnPreviousStep.Size = New System.Drawing.Size(0, 0)
        Me.btnPreviousStep.Visible = False
        '
        'btnNextStep
        '
        Me.btnNextStep.Location = New System.Drawing.Point(100, 100)
        Me.btnNextStep.Size = New System.Drawing.Size(0, 0)
        Me.btnNextStep.Visible = False
        '
        'lblSurname
        '
        Me.lblSurname.Location = New System.Drawing.Point(100, 100)
        Me.lblSurname.Visible = False
        '
        'pnlWizardThree
        '
        Me.pnlWizardThree.Location = New System.Drawing.Point(100, 100)
        Me.pnlWizardThree.Size = New System.Drawing.Size(0, 0)
        Me.pnlWizardThree.Visible = False
        '
        'lblPayrollCode
        '
        Me.lblPayrollCode.Location = New System.Drawing.Point(100, 100)
        Me.lblPayrollCode.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(100, 100)
        Me.Label6.Visible = False
        '
        'lblDOB
        '
        Me.lblDOB.Location = New System.Drawing.Point(100, 100)
        Me.lblDOB.Visible = False
        '
        'lblRate
        '
        Me.lblRate.Location = New System.Drawing.Point(100, 100)
        Me.lblRate.Visible = False
        '
        'lblGivenNames
        '
        Me.lblGivenNames.Location = New System.Drawing.Point(100, 100)
        Me.lblGivenNames.Visible = False
        '
        'btnCancelWizard
        '
        Me.btnCancelWizard.Location = New System.Drawing.Point(100, 100)
        Me.btnCancelWizard.Size = New System.Drawing.Size(0, 0)
        Me.btnCancelWizard.Visible = False
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(100, 100)
        Me.Label9.Visible = False
        '
        'nudPayGroupMappings
        '
        Me.nudPayGroupMappings.Location = New System.Drawing.Point(100, 100)
        Me.nudPayGroupMappings.Size = New System.Drawing.Size(0, 20)
        Me.nudPayGroupMappings.Visible = False
        '
        '_lblRegister
        '
        Me.lblRegister.Location = New System.Drawing.Point(100, 100)
        Me.lblRegister.Visible = False
        '
        'lblMatchEmployeeBy
        '
        Me.lblMatchEmployeeBy.Location = New System.Drawing.Point(100, 100)
        Me.lblMatchEmployeeBy.Visible = False
        '
        'rdoNames
        '
        Me.rdoNames.Location = New System.Drawing.Point(100, 100)
        Me.rdoNames.Visible = False
        '
        'rdoPayrollCode
        '
        Me.rdoPayrollCode.Location = New System.Drawing.Point(100, 100)
        Me.rdoPayrollCode.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(100, 100)
        Me.Panel1.Size = New System.Drawing.Size(0, 0)
        Me.Panel1.Visible = False
        '
        '_lblUpdate
        '
        Me.lblUpdate.Location = New System.Drawing.Point(100, 100)
        Me.lblUpdate.Visible = False
        '
        'UctGridConvertedData
        '
        Me.UctGridConvertedData.Location = New System.Drawing.Point(100, 100)
        Me.UctGridConvertedData.Size = New System.Drawing.Size(0, 0)
        Me.UctGridConvertedData.usrAdvanced = CStr(ResolveFormattedValue(872348))
        Me.UctGridConvertedData.Visible = False
        '
        '_Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(100, 100)
        Me.Panel2.Size = New System.Drawing.Size(0, 0)
        Me.Panel2.Visible = False
        '
        'chkSelGreen
        '
        Me.chkSelGreen.Location = New System.Drawing.Point(100, 100)
        Me.chkSelGreen.Visible = False
        '
        'chkSelBlue
        '
        Me.chkSelBlue.Location = New System.Drawing.Point(100, 100)
        Me.chkSelBlue.Visible = False
        '
        'lblStartDate
        '
        Me.lblStartDate.Location = New System.Drawing.Point(100, 100)
        Me.lblStartDate.Visible = False
        '
        'nudStartDateColumnMappings
        '
        Me.nudStartDateColumnMappings.Location = New System.Drawing.Point(100, 100)
        Me.nudStartDateColumnMappings.Size = New System.Drawing.Size(0, 20)
        Me.nudStartDateColumnMappings.Visible = False
        '
        'lblGender
        '
        Me.lblGender.Location = New System.Drawing.Point(100, 100)
        Me.lblGender.Visible = False
        '
        'nudGenderColumnMappings
        '
        Me.nudGenderColumnMappings.Location = New System.Drawing.Point(100, 100)
        Me.nudGenderColumnMappings.Size = New System.Drawing.Size(0, 20)
        Me.nudGenderColumnMappings.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Visible = False
        '
        'nudEmailMappings
        '
        Me.nudEmailMappings.Location = New System.Drawing.Point(100, 100)
        Me.nudEmailMappings.Size = New System.Drawing.Size(0, 20)
        Me.nudEmailMappings.Visible = False
        '
        'nTitle
        '
        Me.nTitle.BackColor = System.Drawing.Color.White
        SetTitleBarButtonHoverBackground(Me.nTitle, System.Drawing.Color.FromArgb(63, 63, 65))
        SetTitleBarControlBoxImageColor(Me.nTitle, System.Drawing.Color.DarkGray)
        Me.nTitle.Dock = System.Windows.Forms.DockStyle.Top
        SetTitleBarHighlightColor(Me.nTitle, System.Drawing.Color.DarkGray)
        SetTitleBarHighlightOnClick(Me.nTitle, True)
        SetTitleBarIcon(Me.nTitle, CType(resources.GetObject(CStr(ResolveFormattedValue(872796))), System.Drawing.Image))
        SetTitleBarIconStyle(Me.nTitle, WelroDex.NewTitleBar.ICON_STYLE.FarLeft)
        SetTitleBarIconVisible(Me.nTitle, WelroDex.NewTitleBar.ICON_VISIBLE.No)
        Me.nTitle.Location = New System.Drawing.Point(3, 3)
        Me.nTitle.Name = CStr(ResolveFormattedValue(872822))
        Me.nTitle.Resizable = False
        Me.nTitle.RoundedCorners = True
        Me.nTitle.Size = New System.Drawing.Size(1100, 91)
        Me.nTitle.TabIndex = 72
        SetTitleBarText(Me.nTitle, CStr(ResolveFormattedValue(339174)))
        SetTitleBarTextStyle(Me.nTitle, WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner)
        SetTitleBarTitleVisible(Me.nTitle, True)
        '
        'nbtNext
        '
        Me.nbtNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtNext.FlatAppearance.BorderSize = 0
        Me.nbtNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtNext.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtNext.Highlight = True
        Me.nbtNext.InvertBorder = True
        Me.nbtNext.Location = New System.Drawing.Point(968, 675)
        Me.nbtNext.Name = CStr(ResolveFormattedValue(870226))
        Me.nbtNext.OverrideButtonColours = False
        SetButtonOverrideInactiveTextColour(Me.nbtNext, System.Drawing.Color.Transparent)
        Me.nbtNext.Size = New System.Drawing.Size(115, 33)
        Me.nbtNext.Style = WelroDex.NewButton.NewButtonStyle.FORWARD
        Me.nbtNext.TabIndex = 78
        Me.nbtNext.Text = CStr(ResolveFormattedValue(229556))
        Me.nbtNext.UseVisualStyleBackColor = False
        Me.nbtNext.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(726, 675)
        Me.nbtCancel.Name = CStr(ResolveFormattedValue(634660))
        Me.nbtCancel.OverrideButtonColours = False
        SetButtonOverrideInactiveTextColour(Me.nbtCancel, System.Drawing.Color.Transparent)
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = CStr(ResolveFormattedValue(35348))
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nssMain
        '
        Me.nssMain.SetAllowWrap(False)
        Me.nssMain.BackColor = System.Drawing.Color.White
        SetPawsValueOne(Me.nssMain, 3)
        SetPawsValueTwo(Me.nssMain, 130)
        Me.nssMain.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(213860)), 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        SetPawsText(Me.nssMain, Nothing)
        Me.nssMain.Items = CType(resources.GetObject(CStr(ResolveFormattedValue(856690))), System.Collections.Generic.List(Of String))
        Me.nssMain.Location = New System.Drawing.Point(20, 103)
        Me.nssMain.Margin = New System.Windows.Forms.Padding(4)
        Me.nssMain.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.nssMain.MinimumSize = New System.Drawing.Size(375, 40)
        Me.nssMain.Name = CStr(ResolveFormattedValue(856720))
        Me.nssMain.SetFontSize(9.749999!)
        Me.nssMain.SetButtonWidth(130)
        SetPawsSelectedIndex(Me.nssMain, 0)
        Me.nssMain.Size = New System.Drawing.Size(981, 40)
        Me.nssMain.TabIndex = 199
        '
        'nlpnlMain
        '
        Me.nlpnlMain.Controls.Add(Me.nlpnlMatch)
        Me.nlpnlMain.Controls.Add(Me.nlraOther)
        Me.nlpnlMain.Controls.Add(Me.nltxtOther)
        Me.nlpnlMain.Controls.Add(Me.nlraSpace)
        Me.nlpnlMain.Controls.Add(Me.nlraSemi)
        Me.nlpnlMain.Controls.Add(Me.nlraComma)
        Me.nlpnlMain.Controls.Add(Me.nlraTabs)
        Me.nlpnlMain.Controls.Add(Me.nllblMatchEmployee)
        Me.nlpnlMain.Controls.Add(Me.nllblFileImport)
        Me.nlpnlMain.Controls.Add(Me.nltxtLocation)
        Me.nlpnlMain.Controls.Add(Me.nlcboFormat)
        Me.nlpnlMain.Controls.Add(Me.nlbtFile)
        Me.nlpnlMain.Controls.Add(Me.nllblDateFormat)
        Me.nlpnlMain.Location = New System.Drawing.Point(20, 147)
        Me.nlpnlMain.Name = CStr(ResolveFormattedValue(872838))
        Me.nlpnlMain.Size = New System.Drawing.Size(1063, 522)
        Me.nlpnlMain.TabIndex = 200
        '
        'nlpnlMatch
        '
        Me.nlpnlMatch.Controls.Add(Me.nlraPayrollCode)
        Me.nlpnlMatch.Controls.Add(Me.nlraName)
        Me.nlpnlMatch.Location = New System.Drawing.Point(59, 252)
        Me.nlpnlMatch.Name = CStr(ResolveFormattedValue(872860))
        Me.nlpnlMatch.Size = New System.Drawing.Size(277, 60)
        Me.nlpnlMatch.TabIndex = 227
        '
        'nlraPayrollCode
        '
        Me.nlraPayrollCode.AutoSize = True
        Me.nlraPayrollCode.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlraPayrollCode.Highlight = False
        Me.nlraPayrollCode.Location = New System.Drawing.Point(11, 13)
        Me.nlraPayrollCode.Name = CStr(ResolveFormattedValue(872884))
        Me.nlraPayrollCode.Size = New System.Drawing.Size(130, 33)
        Me.nlraPayrollCode.TabIndex = 226
        Me.nlraPayrollCode.Text = CStr(ResolveFormattedValue(257944))
        Me.nlraPayrollCode.UseVisualStyleBackColor = False
        '
        'nlraName
        '
        Me.nlraName.AutoSize = True
        Me.nlraName.Checked = True
        Me.nlraName.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlraName.Highlight = False
        Me.nlraName.Location = New System.Drawing.Point(147, 13)
        Me.nlraName.Name = StringResources2.StringTable.GetMessageText(872918)
        Me.nlraName.Size = New System.Drawing.Size(120, 33)
        Me.nlraName.TabIndex = 225
        Me.nlraName.TabStop = True
        Me.nlraName.Text = CStr(ResolveFormattedValue(682068))
        Me.nlraName.UseVisualStyleBackColor = False
        '
        'nlraOther
        '
        Me.nlraOther.AutoSize = True
        Me.nlraOther.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlraOther.Highlight = False
        Me.nlraOther.Location = New System.Drawing.Point(433, 97)
        Me.nlraOther.Name = CStr(ResolveFormattedValue(872938))
        Me.nlraOther.Size = New System.Drawing.Size(84, 33)
        Me.nlraOther.TabIndex = 224
        Me.nlraOther.Text = CStr(ResolveFormattedValue(321170))
        Me.nlraOther.UseVisualStyleBackColor = False
        '
        'nltxtOther
        '
        Me.nltxtOther.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtOther.EditMaskActual = Nothing
        SetTextBoxEnableScrollBar(Me.nltxtOther, False)
        Me.nltxtOther.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        SetTextBoxHintText(Me.nltxtOther, "")
        Me.nltxtOther.Location = New System.Drawing.Point(523, 97)
        Me.nltxtOther.Multiline = True
        Me.nltxtOther.MultilineNewLook = False
        Me.nltxtOther.Name = StringResources2.StringTable.GetMessageText(872960)
        Me.nltxtOther.ReadOnly = True
        SetTextBoxReadOnlyNewLook(Me.nltxtOther, False)
        Me.nltxtOther.Size = New System.Drawing.Size(47, 33)
        Me.nltxtOther.TabIndex = 220
        Me.nltxtOther.TabStop = False
        Me.nltxtOther.UsePasswordChar = False
        '
        'nlraSpace
        '
        Me.nlraSpace.AutoSize = True
        Me.nlraSpace.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlraSpace.Highlight = False
        Me.nlraSpace.Location = New System.Drawing.Point(341, 97)
        Me.nlraSpace.Name = CStr(ResolveFormattedValue(872984))
        Me.nlraSpace.Size = New System.Drawing.Size(86, 33)
        Me.nlraSpace.TabIndex = 223
        Me.nlraSpace.Text = CStr(ResolveFormattedValue(331648))
        Me.nlraSpace.UseVisualStyleBackColor = False
        '
        'nlraSemi
        '
        Me.nlraSemi.AutoSize = True
        Me.nlraSemi.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlraSemi.Highlight = False
        Me.nlraSemi.Location = New System.Drawing.Point(213, 97)
        Me.nlraSemi.Name = CStr(ResolveFormattedValue(873006))
        Me.nlraSemi.Size = New System.Drawing.Size(122, 33)
        Me.nlraSemi.TabIndex = 222
        Me.nlraSemi.Text = StringResources2.StringTable.GetMessageText(873026)
        Me.nlraSemi.UseVisualStyleBackColor = False
        '
        'nlraComma
        '
        Me.nlraComma.AutoSize = True
        Me.nlraComma.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlraComma.Highlight = False
        Me.nlraComma.Location = New System.Drawing.Point(109, 97)
        Me.nlraComma.Name = CStr(ResolveFormattedValue(873050))
        Me.nlraComma.Size = New System.Drawing.Size(98, 33)
        Me.nlraComma.TabIndex = 221
        Me.nlraComma.Text = CStr(ResolveFormattedValue(873072))
        Me.nlraComma.UseVisualStyleBackColor = False
        '
        'nlraTabs
        '
        Me.nlraTabs.AutoSize = True
        Me.nlraTabs.Checked = True
        Me.nlraTabs.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlraTabs.Highlight = False
        Me.nlraTabs.Location = New System.Drawing.Point(31, 97)
        Me.nlraTabs.Name = CStr(ResolveFormattedValue(873086))
        Me.nlraTabs.Size = New System.Drawing.Size(76, 33)
        Me.nlraTabs.TabIndex = 220
        Me.nlraTabs.TabStop = True
        Me.nlraTabs.Text = StringResources2.StringTable.GetMessageText(873106)
        Me.nlraTabs.UseVisualStyleBackColor = False
        '
        'nllblMatchEmployee
        '
        Me.nllblMatchEmployee.AutoSize = True
        Me.nllblMatchEmployee.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblMatchEmployee.Location = New System.Drawing.Point(36, 231)
        Me.nllblMatchEmployee.Name = CStr(ResolveFormattedValue(873118))
        Me.nllblMatchEmployee.Size = New System.Drawing.Size(144, 18)
        Me.nllblMatchEmployee.TabIndex = 219
        Me.nllblMatchEmployee.Text = CStr(ResolveFormattedValue(873158))
        '
        'nllblFileImport
        '
        Me.nllblFileImport.AutoSize = True
        Me.nllblFileImport.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblFileImport.Location = New System.Drawing.Point(36, 155)
        Me.nllblFileImport.Name = StringResources2.StringTable.GetMessageText(873196)
        Me.nllblFileImport.Size = New System.Drawing.Size(103, 18)
        Me.nllblFileImport.TabIndex = 216
        Me.nllblFileImport.Text = StringResources2.StringTable.GetMessageText(873230)
        '
        'nltxtLocation
        '
        Me.nltxtLocation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtLocation.EditMaskActual = Nothing
        SetTextBoxEnableScrollBar(Me.nltxtLocation, False)
        Me.nltxtLocation.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        SetTextBoxHintText(Me.nltxtLocation, "")
        Me.nltxtLocation.Location = New System.Drawing.Point(145, 148)
        Me.nltxtLocation.Multiline = True
        Me.nltxtLocation.MultilineNewLook = False
        Me.nltxtLocation.Name = CStr(ResolveFormattedValue(873262))
        Me.nltxtLocation.ReadOnly = True
        SetTextBoxReadOnlyNewLook(Me.nltxtLocation, False)
        Me.nltxtLocation.Size = New System.Drawing.Size(330, 33)
        Me.nltxtLocation.TabIndex = 215
        Me.nltxtLocation.TabStop = False
        Me.nltxtLocation.UsePasswordChar = False
        '
        'nlcboFormat
        '
        SetComboCheckBoxes(Me.nlcboFormat, False)
        Me.nlcboFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcboFormat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcboFormat.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        SetComboForceAtLeastOneCheck(Me.nlcboFormat, False)
        SetComboForceRounded(Me.nlcboFormat, False)
        Me.nlcboFormat.FormattingEnabled = True
        Me.nlcboFormat.Highlight = False
        SetComboInvertBorder(Me.nlcboFormat, False)
        Me.nlcboFormat.Location = New System.Drawing.Point(145, 22)
        Me.nlcboFormat.Name = CStr(ResolveFormattedValue(870778))
        SetComboPopupThreshold(Me.nlcboFormat, 0)
        Me.nlcboFormat.Size = New System.Drawing.Size(167, 30)
        Me.nlcboFormat.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcboFormat.TabIndex = 214
        SetComboTextDisplayPrefix(Me.nlcboFormat, "")
        '
        'nlbtFile
        '
        Me.nlbtFile.FlatAppearance.BorderSize = 0
        Me.nlbtFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtFile.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtFile.Highlight = False
        Me.nlbtFile.InvertBorder = False
        Me.nlbtFile.Location = New System.Drawing.Point(497, 147)
        Me.nlbtFile.Name = CStr(ResolveFormattedValue(873292))
        Me.nlbtFile.OverrideButtonColours = False
        SetButtonOverrideInactiveTextColour(Me.nlbtFile, System.Drawing.Color.Transparent)
        Me.nlbtFile.Size = New System.Drawing.Size(79, 33)
        Me.nlbtFile.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtFile.TabIndex = 28
        Me.nlbtFile.Text = CStr(ResolveFormattedValue(873312))
        Me.nlbtFile.UseVisualStyleBackColor = False
        Me.nlbtFile.VeryRound = False
        '
        'nllblDateFormat
        '
        Me.nllblDateFormat.AutoSize = True
        Me.nllblDateFormat.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblDateFormat.Location = New System.Drawing.Point(36, 29)
        Me.nllblDateFormat.Name = StringResources2.StringTable.GetMessageText(873324)
        Me.nllblDateFormat.Size = New System.Drawing.Size(93, 18)
        Me.nllblDateFormat.TabIndex = 171
        Me.nllblDateFormat.Text = StringResources2.StringTable.GetMessageText(873358)
        '
        'nlpnlMappings
        '
        Me.nlpnlMappings.Controls.Add(Me.NewLabel3)
        Me.nlpnlMappings.Controls.Add(Me.nlnudMobileNumber)
        Me.nlpnlMappings.Controls.Add(Me.nlgrdMapping)
        Me.nlpnlMappings.Controls.Add(Me.NewLabel14)
        Me.nlpnlMappings.Controls.Add(Me.nlnudStartDate)
        Me.nlpnlMappings.Controls.Add(Me.NewLabel13)
        Me.nlpnlMappings.Controls.Add(Me.nlnudGender)
        Me.nlpnlMappings.Controls.Add(Me.NewLabel12)
        Me.nlpnlMappings.Controls.Add(Me.nlnudInactive)
        Me.nlpnlMappings.Controls.Add(Me.NewLabel11)
        Me.nlpnlMappings.Controls.Add(Me.nlnudEmailAddress)
        Me.nlpnlMappings.Controls.Add(Me.NewLabel10)
        Me.nlpnlMappings.Controls.Add(Me.nlnudPayGroup)
        Me.nlpnlMappings.Controls.Add(Me.NewLabel9)
        Me.nlpnlMappings.Controls.Add(Me.nlnudBaseHourly)
        Me.nlpnlMappings.Controls.Add(Me.NewLabel7)
        Me.nlpnlMappings.Controls.Add(Me.nlnudDateOfBirth)
        Me.nlpnlMappings.Controls.Add(Me.NewLabel6)
        Me.nlpnlMappings.Controls.Add(Me.nlnudFirstName)
        Me.nlpnlMappings.Controls.Add(Me.NewLabel5)
        Me.nlpnlMappings.Controls.Add(Me.nlnudSurname)
        Me.nlpnlMappings.Controls.Add(Me.NewLabel4)
        Me.nlpnlMappings.Controls.Add(Me.NewLabel8)
        Me.nlpnlMappings.Controls.Add(Me.nlnudPayrollCodeMappings)
        Me.nlpnlMappings.Location = New System.Drawing.Point(20, 147)
        Me.nlpnlMappings.Name = CStr(ResolveFormattedValue(873384))
        Me.nlpnlMappings.Size = New System.Drawing.Size(1063, 522)
        Me.nlpnlMappings.TabIndex = 201
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(683, 38)
        Me.NewLabel3.Name = CStr(ResolveFormattedValue(631554))
        Me.NewLabel3.Size = New System.Drawing.Size(65, 36)
        Me.NewLabel3.TabIndex = 247
        Me.NewLabel3.Text = CStr(ResolveFormattedValue(873414))
        '
        'nlnudMobileNumber
        '
        Me.nlnudMobileNumber.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudMobileNumber.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudMobileNumber.Location = New System.Drawing.Point(686, 79)
        Me.nlnudMobileNumber.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudMobileNumber.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nlnudMobileNumber.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudMobileNumber.Name = StringResources2.StringTable.GetMessageText(873446)
        Me.nlnudMobileNumber.Size = New System.Drawing.Size(86, 33)
        Me.nlnudMobileNumber.TabIndex = 246
        '
        'nlgrdMapping
        '
        Me.nlgrdMapping.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        SetGridAutoResizeColumns2(Me.nlgrdMapping, False)
        Me.nlgrdMapping.BackColor = System.Drawing.Color.White
        SetGridFontForDisplay(Me.nlgrdMapping, New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 10.0!, System.Drawing.FontStyle.Bold))
        Me.nlgrdMapping.ForeColor = System.Drawing.Color.Black
        Me.nlgrdMapping.Location = New System.Drawing.Point(11, 120)
        Me.nlgrdMapping.Name = CStr(ResolveFormattedValue(873484))
        Me.nlgrdMapping.Size = New System.Drawing.Size(1034, 399)
        Me.nlgrdMapping.TabIndex = 243
        Me.nlgrdMapping.usrAdvanced = ""
        SetGridAllowColumnSort2(Me.nlgrdMapping, False)
        Me.nlgrdMapping.usrAllowMultiSelect = False
        SetGridAllowRowDrag2(Me.nlgrdMapping, False)
        Me.nlgrdMapping.usrColHeaderHeight = 35
        SetGridColWidthIsPercentage(Me.nlgrdMapping, True)
        Me.nlgrdMapping.usrFrozenColumnCount = 0
        SetGridIncludeCommas2(Me.nlgrdMapping, False)
        Me.nlgrdMapping.usrRowHeaderWidth = 20
        SetGridRowHeight2(Me.nlgrdMapping, 35)
        SetGridScrollBars2(Me.nlgrdMapping, System.Windows.Forms.ScrollBars.Both)
        Me.nlgrdMapping.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'NewLabel14
        '
        Me.NewLabel14.AutoSize = True
        Me.NewLabel14.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel14.Location = New System.Drawing.Point(971, 38)
        Me.NewLabel14.Name = CStr(ResolveFormattedValue(668200))
        Me.NewLabel14.Size = New System.Drawing.Size(42, 36)
        Me.NewLabel14.TabIndex = 241
        Me.NewLabel14.Text = CStr(ResolveFormattedValue(873512))
        '
        'nlnudStartDate
        '
        Me.nlnudStartDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudStartDate.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudStartDate.Location = New System.Drawing.Point(974, 79)
        Me.nlnudStartDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudStartDate.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nlnudStartDate.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudStartDate.Name = CStr(ResolveFormattedValue(873542))
        Me.nlnudStartDate.Size = New System.Drawing.Size(86, 33)
        Me.nlnudStartDate.TabIndex = 240
        '
        'NewLabel13
        '
        Me.NewLabel13.AutoSize = True
        Me.NewLabel13.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel13.Location = New System.Drawing.Point(875, 39)
        Me.NewLabel13.Name = CStr(ResolveFormattedValue(664312))
        Me.NewLabel13.Size = New System.Drawing.Size(58, 18)
        Me.NewLabel13.TabIndex = 239
        Me.NewLabel13.Text = StringResources2.StringTable.GetMessageText(873574)
        '
        'nlnudGender
        '
        Me.nlnudGender.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudGender.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudGender.Location = New System.Drawing.Point(878, 79)
        Me.nlnudGender.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudGender.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nlnudGender.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudGender.Name = CStr(ResolveFormattedValue(873594))
        Me.nlnudGender.Size = New System.Drawing.Size(86, 33)
        Me.nlnudGender.TabIndex = 238
        '
        'NewLabel12
        '
        Me.NewLabel12.AutoSize = True
        Me.NewLabel12.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel12.Location = New System.Drawing.Point(779, 38)
        Me.NewLabel12.Name = StringResources2.StringTable.GetMessageText(668912)
        Me.NewLabel12.Size = New System.Drawing.Size(63, 18)
        Me.NewLabel12.TabIndex = 237
        Me.NewLabel12.Text = CStr(ResolveFormattedValue(873620))
        '
        'nlnudInactive
        '
        Me.nlnudInactive.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudInactive.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudInactive.Location = New System.Drawing.Point(782, 79)
        Me.nlnudInactive.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudInactive.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nlnudInactive.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudInactive.Name = CStr(ResolveFormattedValue(873644))
        Me.nlnudInactive.Size = New System.Drawing.Size(86, 33)
        Me.nlnudInactive.TabIndex = 236
        '
        'NewLabel11
        '
        Me.NewLabel11.AutoSize = True
        Me.NewLabel11.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel11.Location = New System.Drawing.Point(586, 38)
        Me.NewLabel11.Name = StringResources2.StringTable.GetMessageText(669086)
        Me.NewLabel11.Size = New System.Drawing.Size(62, 36)
        Me.NewLabel11.TabIndex = 235
        Me.NewLabel11.Text = StringResources2.StringTable.GetMessageText(873674)
        '
        'nlnudEmailAddress
        '
        Me.nlnudEmailAddress.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudEmailAddress.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudEmailAddress.Location = New System.Drawing.Point(589, 79)
        Me.nlnudEmailAddress.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudEmailAddress.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nlnudEmailAddress.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudEmailAddress.Name = CStr(ResolveFormattedValue(873710))
        Me.nlnudEmailAddress.Size = New System.Drawing.Size(86, 33)
        Me.nlnudEmailAddress.TabIndex = 234
        '
        'NewLabel10
        '
        Me.NewLabel10.AutoSize = True
        Me.NewLabel10.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel10.Location = New System.Drawing.Point(494, 38)
        Me.NewLabel10.Name = CStr(ResolveFormattedValue(668386))
        Me.NewLabel10.Size = New System.Drawing.Size(50, 36)
        Me.NewLabel10.TabIndex = 233
        Me.NewLabel10.Text = CStr(ResolveFormattedValue(873748))
        '
        'nlnudPayGroup
        '
        Me.nlnudPayGroup.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudPayGroup.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudPayGroup.Location = New System.Drawing.Point(493, 79)
        Me.nlnudPayGroup.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudPayGroup.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nlnudPayGroup.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudPayGroup.Name = CStr(ResolveFormattedValue(873772))
        Me.nlnudPayGroup.Size = New System.Drawing.Size(86, 33)
        Me.nlnudPayGroup.TabIndex = 232
        '
        'NewLabel9
        '
        Me.NewLabel9.AutoSize = True
        Me.NewLabel9.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel9.Location = New System.Drawing.Point(394, 37)
        Me.NewLabel9.Name = StringResources2.StringTable.GetMessageText(668648)
        Me.NewLabel9.Size = New System.Drawing.Size(53, 36)
        Me.NewLabel9.TabIndex = 231
        Me.NewLabel9.Text = CStr(ResolveFormattedValue(873802))
        '
        'nlnudBaseHourly
        '
        Me.nlnudBaseHourly.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudBaseHourly.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudBaseHourly.Location = New System.Drawing.Point(397, 79)
        Me.nlnudBaseHourly.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudBaseHourly.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nlnudBaseHourly.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudBaseHourly.Name = StringResources2.StringTable.GetMessageText(873830)
        Me.nlnudBaseHourly.Size = New System.Drawing.Size(86, 33)
        Me.nlnudBaseHourly.TabIndex = 230
        '
        'NewLabel7
        '
        Me.NewLabel7.AutoSize = True
        Me.NewLabel7.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel7.Location = New System.Drawing.Point(298, 38)
        Me.NewLabel7.Name = StringResources2.StringTable.GetMessageText(636184)
        Me.NewLabel7.Size = New System.Drawing.Size(59, 36)
        Me.NewLabel7.TabIndex = 229
        Me.NewLabel7.Text = CStr(ResolveFormattedValue(873864))
        '
        'nlnudDateOfBirth
        '
        Me.nlnudDateOfBirth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudDateOfBirth.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudDateOfBirth.Location = New System.Drawing.Point(301, 79)
        Me.nlnudDateOfBirth.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudDateOfBirth.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nlnudDateOfBirth.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudDateOfBirth.Name = CStr(ResolveFormattedValue(873896))
        Me.nlnudDateOfBirth.Size = New System.Drawing.Size(86, 33)
        Me.nlnudDateOfBirth.TabIndex = 228
        '
        'NewLabel6
        '
        Me.NewLabel6.AutoSize = True
        Me.NewLabel6.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel6.Location = New System.Drawing.Point(204, 38)
        Me.NewLabel6.Name = StringResources2.StringTable.GetMessageText(636206)
        Me.NewLabel6.Size = New System.Drawing.Size(47, 36)
        Me.NewLabel6.TabIndex = 227
        Me.NewLabel6.Text = StringResources2.StringTable.GetMessageText(873932)
        '
        'nlnudFirstName
        '
        Me.nlnudFirstName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudFirstName.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudFirstName.Location = New System.Drawing.Point(205, 79)
        Me.nlnudFirstName.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudFirstName.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nlnudFirstName.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudFirstName.Name = StringResources2.StringTable.GetMessageText(873958)
        Me.nlnudFirstName.Size = New System.Drawing.Size(86, 33)
        Me.nlnudFirstName.TabIndex = 226
        '
        'NewLabel5
        '
        Me.NewLabel5.AutoSize = True
        Me.NewLabel5.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel5.Location = New System.Drawing.Point(110, 38)
        Me.NewLabel5.Name = CStr(ResolveFormattedValue(636308))
        Me.NewLabel5.Size = New System.Drawing.Size(70, 18)
        Me.NewLabel5.TabIndex = 225
        Me.NewLabel5.Text = StringResources2.StringTable.GetMessageText(873990)
        '
        'nlnudSurname
        '
        Me.nlnudSurname.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudSurname.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudSurname.Location = New System.Drawing.Point(109, 79)
        Me.nlnudSurname.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudSurname.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nlnudSurname.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudSurname.Name = CStr(ResolveFormattedValue(874012))
        Me.nlnudSurname.Size = New System.Drawing.Size(86, 33)
        Me.nlnudSurname.TabIndex = 224
        '
        'NewLabel4
        '
        Me.NewLabel4.AutoSize = True
        Me.NewLabel4.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel4.Location = New System.Drawing.Point(10, 38)
        Me.NewLabel4.Name = StringResources2.StringTable.GetMessageText(636398)
        Me.NewLabel4.Size = New System.Drawing.Size(57, 36)
        Me.NewLabel4.TabIndex = 223
        Me.NewLabel4.Text = CStr(ResolveFormattedValue(874040))
        '
        'NewLabel8
        '
        Me.NewLabel8.AutoSize = True
        Me.NewLabel8.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel8.Location = New System.Drawing.Point(10, 11)
        Me.NewLabel8.Name = CStr(ResolveFormattedValue(635896))
        Me.NewLabel8.Size = New System.Drawing.Size(129, 18)
        Me.NewLabel8.TabIndex = 222
        Me.NewLabel8.Text = CStr(ResolveFormattedValue(874070))
        '
        'nlnudPayrollCodeMappings
        '
        Me.nlnudPayrollCodeMappings.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudPayrollCodeMappings.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudPayrollCodeMappings.Location = New System.Drawing.Point(13, 79)
        Me.nlnudPayrollCodeMappings.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudPayrollCodeMappings.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nlnudPayrollCodeMappings.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudPayrollCodeMappings.Name = CStr(ResolveFormattedValue(874102))
        Me.nlnudPayrollCodeMappings.Size = New System.Drawing.Size(86, 33)
        Me.nlnudPayrollCodeMappings.TabIndex = 221
        '
        'nbtPrevious
        '
        Me.nbtPrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtPrevious.FlatAppearance.BorderSize = 0
        Me.nbtPrevious.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPrevious.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPrevious.Highlight = True
        Me.nbtPrevious.InvertBorder = True
        Me.nbtPrevious.Location = New System.Drawing.Point(847, 675)
        Me.nbtPrevious.Name = CStr(ResolveFormattedValue(870180))
        Me.nbtPrevious.OverrideButtonColours = False
        SetButtonOverrideInactiveTextColour(Me.nbtPrevious, System.Drawing.Color.Transparent)
        Me.nbtPrevious.Size = New System.Drawing.Size(115, 33)
        Me.nbtPrevious.Style = WelroDex.NewButton.NewButtonStyle.BACK
        Me.nbtPrevious.TabIndex = 202
        Me.nbtPrevious.Text = StringResources2.StringTable.GetMessageText(870206)
        Me.nbtPrevious.UseVisualStyleBackColor = False
        Me.nbtPrevious.VeryRound = False
        '
        'nlpnlImport
        '
        Me.nlpnlImport.Controls.Add(Me.NewLabel2)
        Me.nlpnlImport.Controls.Add(Me.NewLabel1)
        Me.nlpnlImport.Controls.Add(Me.nlGridConverted)
        Me.nlpnlImport.Controls.Add(Me.nlcbPayGroups)
        Me.nlpnlImport.Controls.Add(Me.nllblSetPayGroupTo)
        Me.nlpnlImport.Controls.Add(Me.nlchkGreen)
        Me.nlpnlImport.Controls.Add(Me.nlchkBlue)
        Me.nlpnlImport.Controls.Add(Me.nlchkCheckAll)
        Me.nlpnlImport.Location = New System.Drawing.Point(20, 148)
        Me.nlpnlImport.Name = StringResources2.StringTable.GetMessageText(870244)
        Me.nlpnlImport.Size = New System.Drawing.Size(1066, 521)
        Me.nlpnlImport.TabIndex = 203
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.BackColor = GetGreenColor2()
        Me.NewLabel2.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.ForeColor = System.Drawing.Color.White
        Me.NewLabel2.Location = New System.Drawing.Point(165, 492)
        Me.NewLabel2.Name = CStr(ResolveFormattedValue(221648))
        Me.NewLabel2.Size = New System.Drawing.Size(161, 18)
        Me.NewLabel2.TabIndex = 9
        Me.NewLabel2.Text = CStr(ResolveFormattedValue(874154))
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.BackColor = GetBlueColor()
        Me.NewLabel1.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.ForeColor = System.Drawing.Color.White
        Me.NewLabel1.Location = New System.Drawing.Point(11, 492)
        Me.NewLabel1.Name = StringResources2.StringTable.GetMessageText(35434)
        Me.NewLabel1.Size = New System.Drawing.Size(136, 18)
        Me.NewLabel1.TabIndex = 8
        Me.NewLabel1.Text = StringResources2.StringTable.GetMessageText(874200)
        '
        'nlGridConverted
        '
        SetGridAutoResizeColumns2(Me.nlGridConverted, False)
        Me.nlGridConverted.BackColor = System.Drawing.Color.White
        SetGridFontForDisplay(Me.nlGridConverted, New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 10.0!, System.Drawing.FontStyle.Bold))
        Me.nlGridConverted.ForeColor = GetGridForeColor()
        Me.nlGridConverted.Location = New System.Drawing.Point(14, 46)
        Me.nlGridConverted.Name = StringResources2.StringTable.GetMessageText(870388)
        Me.nlGridConverted.Size = New System.Drawing.Size(1046, 437)
        Me.nlGridConverted.TabIndex = 5
        Me.nlGridConverted.usrAdvanced = CStr(ResolveFormattedValue(874236))
        SetGridAllowColumnSort2(Me.nlGridConverted, False)
        Me.nlGridConverted.usrAllowMultiSelect = False
        SetGridAllowRowDrag2(Me.nlGridConverted, False)
        Me.nlGridConverted.usrColHeaderHeight = 35
        SetGridColWidthIsPercentage(Me.nlGridConverted, True)
        Me.nlGridConverted.usrFrozenColumnCount = 0
        SetGridIncludeCommas2(Me.nlGridConverted, False)
        Me.nlGridConverted.usrRowHeaderWidth = 20
        SetGridRowHeight2(Me.nlGridConverted, 35)
        SetGridScrollBars2(Me.nlGridConverted, System.Windows.Forms.ScrollBars.Both)
        Me.nlGridConverted.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'nlcbPayGroups
        '
        SetComboCheckBoxes(Me.nlcbPayGroups, False)
        Me.nlcbPayGroups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcbPayGroups.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcbPayGroups.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        SetComboForceAtLeastOneCheck(Me.nlcbPayGroups, False)
        SetComboForceRounded(Me.nlcbPayGroups, False)
        Me.nlcbPayGroups.FormattingEnabled = True
        Me.nlcbPayGroups.Highlight = False
        SetComboInvertBorder(Me.nlcbPayGroups, False)
        Me.nlcbPayGroups.Location = New System.Drawing.Point(751, 7)
        Me.nlcbPayGroups.Name = CStr(ResolveFormattedValue(874502))
        SetComboPopupThreshold(Me.nlcbPayGroups, 0)
        Me.nlcbPayGroups.Size = New System.Drawing.Size(175, 30)
        Me.nlcbPayGroups.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcbPayGroups.TabIndex = 4
        SetComboTextDisplayPrefix(Me.nlcbPayGroups, "")
        '
        'nllblSetPayGroupTo
        '
        Me.nllblSetPayGroupTo.AutoSize = True
        Me.nllblSetPayGroupTo.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblSetPayGroupTo.Location = New System.Drawing.Point(589, 15)
        Me.nllblSetPayGroupTo.Name = CStr(ResolveFormattedValue(874532))
        Me.nllblSetPayGroupTo.Size = New System.Drawing.Size(150, 18)
        Me.nllblSetPayGroupTo.TabIndex = 3
        Me.nllblSetPayGroupTo.Text = StringResources2.StringTable.GetMessageText(874572)
        '
        'nlchkGreen
        '
        Me.nlchkGreen.AutoSize = True
        Me.nlchkGreen.BackColor = System.Drawing.Color.Transparent
        Me.nlchkGreen.Checked = True
        Me.nlchkGreen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkGreen.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkGreen.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkGreen.Highlight = False
        Me.nlchkGreen.Location = New System.Drawing.Point(333, 7)
        Me.nlchkGreen.Name = CStr(ResolveFormattedValue(874618))
        Me.nlchkGreen.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkGreen.Size = New System.Drawing.Size(133, 33)
        Me.nlchkGreen.TabIndex = 2
        Me.nlchkGreen.Text = CStr(ResolveFormattedValue(319820))
        Me.nlchkGreen.UseVisualStyleBackColor = False
        '
        'nlchkBlue
        '
        Me.nlchkBlue.AutoSize = True
        Me.nlchkBlue.BackColor = System.Drawing.Color.Transparent
        Me.nlchkBlue.Checked = True
        Me.nlchkBlue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkBlue.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkBlue.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkBlue.Highlight = False
        Me.nlchkBlue.Location = New System.Drawing.Point(205, 7)
        Me.nlchkBlue.Name = CStr(ResolveFormattedValue(874642))
        Me.nlchkBlue.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkBlue.Size = New System.Drawing.Size(122, 33)
        Me.nlchkBlue.TabIndex = 1
        Me.nlchkBlue.Text = CStr(ResolveFormattedValue(319896))
        Me.nlchkBlue.UseVisualStyleBackColor = False
        '
        'nlchkCheckAll
        '
        Me.nlchkCheckAll.AutoSize = True
        Me.nlchkCheckAll.BackColor = System.Drawing.Color.Transparent
        Me.nlchkCheckAll.Checked = True
        Me.nlchkCheckAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkCheckAll.Font = New System.Drawing.Font(CStr(ResolveFormattedValue(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkCheckAll.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkCheckAll.Highlight = False
        Me.nlchkCheckAll.Location = New System.Drawing.Point(11, 7)
        Me.nlchkCheckAll.Name = CStr(ResolveFormattedValue(870422))
        Me.nlchkCheckAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkCheckAll.Size = New System.Drawing.Size(185, 33)
        Me.nlchkCheckAll.TabIndex = 0
        Me.nlchkCheckAll.Text = StringResources2.StringTable.GetMessageText(870452)
        Me.nlchkCheckAll.UseVisualStyleBackColor = False
        '
        'frmNewLookImportStaff_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1106, 728)
        Me.Controls.Add(Me.nbtPrevious)
        Me.Controls.Add(Me.nssMain)
        Me.Controls.Add(Me.nbtNext)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nTitle)
        Me.Controls.Add(Me.nlpnlImport)
        Me.Controls.Add(Me.nlpnlMappings)
        Me.Controls.Add(Me.nlpnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(1024, 728)
        Me.Name = CStr(ResolveFormattedValue(874664))
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = CStr(ResolveFormattedValue(874718))
        Me.Controls.SetChildIndex(Me.nlpnlMain, 0)
        Me.Controls.SetChildIndex(Me.nlpnlMappings, 0)
        Me.Controls.SetChildIndex(Me.nlpnlImport, 0)
        Me.Controls.SetChildIndex(Me.nTitle, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtNext, 0)
        Me.Controls.SetChildIndex(Me.nssMain, 0)
        Me.Controls.SetChildIndex(Me.nbtPrevious, 0)
        Me.Controls.SetChildIndex(Me.pnlWizardThree, 0)
        Me.Controls.SetChildIndex(Me.pnlWizardOne, 0)
        Me.Controls.SetChildIndex(Me.pnlWizardTwo, 0)
        Me.Controls.SetChildIndex(Me.lblInstruct, 0)
        Me.Controls.SetChildIndex(Me.pnlBottom, 0)
        Me.pnlWizardOne.ResumeLayout(False)
        Me.pnlWizardOne.PerformLayout()
        Me.pnlWizardTwo.ResumeLayout(False)
        Me.pnlWizardTwo.PerformLayout()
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
        CType(Me.nudPayGroupMappings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.nudStartDateColumnMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudGenderColumnMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudEmailMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMobileMappings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlpnlMain.ResumeLayout(False)
        Me.nlpnlMain.PerformLayout()
        Me.nlpnlMatch.ResumeLayout(False)
        Me.nlpnlMatch.PerformLayout()
        Me.nlpnlMappings.ResumeLayout(False)
        Me.nlpnlMappings.PerformLayout()
        CType(Me.nlnudMobileNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nlnudStartDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nlnudGender, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nlnudInactive, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nlnudEmailAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nlnudPayGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nlnudBaseHourly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nlnudDateOfBirth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nlnudFirstName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nlnudSurname, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nlnudPayrollCodeMappings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlpnlImport.ResumeLayout(False)
        Me.nlpnlImport.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
