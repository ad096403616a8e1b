' Gives the staff import wizard, inherited from frmImportStaff_API, its new look by pairing each
' old control with a new-look counterpart in one setup routine. Buttons, panels, the format combo,
' radio buttons, the file box and browse button, check boxes and the pay group combo are exchanged
' through ReplaceControl, with the old control passed first and the new one second. Grids and
' numeric up-down controls are not exchanged; their settings are copied from the old control to
' the new one. After each step both references are written back, so the old and new members both
' stay set.
Namespace WelroDex
Partial Class frmNewLookImportStaff_API
    Inherits WelroDex.frmImportStaff_API

    ''' <summary>
    ''' Runs a fixed series of independent steps, each one fetching a pair of controls, calling a
    ''' ControlHelpers routine on the pair and then storing both references back through fields or
    ''' Set helpers.
    ''' </summary>
    Private Sub InitializeNewLookControls()
        ' The two Control locals are reused by every exchange step and swap roles from block to
        ' block, so read each block on its own.
        Dim control1 As Control = Nothing
        Dim oldGrid As uctGrid = Nothing
        Dim newGrid As NewuctGrid = Nothing
        Dim oldUpDown As NumericUpDown = Nothing
        Dim newUpDown As NewNumericUpDown = Nothing
        Dim control2 As Control = Nothing

        ' Here control1 holds the old button and control2 the new one, so the ReplaceControl call
        ' below passes them old first.
        control1 = btnNextStep
        control2 = GetNextButton(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        ' The new button goes into the new-look field and the old one back into its own field, so
        ' both names keep pointing at the two instances after the exchange.
        nbtNext = control2
        btnNextStep = control1

        ' Roles flip here: control2 is the old button and control1 the new one, which is why the
        ' call passes control2 first. When editing a block, match the argument order to which
        ' control is old, not to the variable numbers.
        control2 = btnPreviousStep
        control1 = nbtPrevious
        Global.AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        SetPreviousButton(Me, control1)
        SetPreviousStepButton(Me, control2)

        control1 = GetCancelWizardButton(Me)
        control2 = GetCancelButton(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        SetCancelButton(Me, control2)
        SetCancelWizardButton(Me, control1)

        ' Same pattern for the wizard panels; control2 is the old panel and control1 its new-look
        ' replacement.
        control2 = pnlWizardOne
        control1 = nlpnlMain
        Global.AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        SetMainPanel(Me, control1)
        SetWizardOnePanel(Me, control2)

        control1 = GetPanel1(Me)
        control2 = GetMatchPanel(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        nlpnlMatch = control2
        Panel1 = control1

        control2 = GetWizardTwoPanel(Me)
        control1 = GetMappingsPanel(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        SetMappingsPanel(Me, control1)
        pnlWizardTwo = control2

        control1 = GetWizardThreePanel(Me)
        control2 = nlpnlImport
        Global.AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        SetImportPanel(Me, control2)
        SetWizardThreePanel(Me, control1)

        control2 = GetDataFormatCombo(Me)
        control1 = nlcboFormat
        Global.AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        SetFormatCombo(Me, control1)
        cboDataFormat = control2

        ' The delimiter radio buttons are exchanged one by one, each keeping its old field
        ' alongside the new one.
        control1 = GetTabDelimitationRadio2(Me)
        control2 = GetTabsRadioButton(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        SetTabsRadio(Me, control2)
        rdoTabDelimitation = control1

        control2 = GetCommaDelimitationRdo(Me)
        control1 = GetCommaRadioButton(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        SetCommaRadio(Me, control1)
        SetCommaDelimitationRadio(Me, control2)

        control1 = GetSemicolonDelimitationRadio(Me)
        control2 = nlraSemi
        Global.AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        SetSemicolonRadio(Me, control2)
        SetSemicolonDelimitationRadio(Me, control1)

        control2 = GetSpaceDelimitationRdo(Me)
        control1 = GetSpaceRadioButton(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        SetSpaceRadio(Me, control1)
        SetSpaceDelimitationRadio(Me, control2)

        control1 = GetOtherDelimitationRdo(Me)
        control2 = GetOtherRadioButton(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        SetOtherRadio(Me, control2)
        SetOtherDelimitationRadio(Me, control1)

        ' control2 is the old file box and control1 the new one; only the new one is kept in
        ' nltxtLocation.
        control2 = GetFileToImportTextBox(Me)
        control1 = GetLocationTextBox(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        nltxtLocation = control1
        SetFileToImportTextBox(Me, control2)

        control1 = GetFileToImportBrowseButton2(Me)
        control2 = GetFileButton(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        SetFileButton(Me, control2)
        SetFileToImportBrowseButton(Me, control1)

        control2 = GetTabDelimitationRadio2(Me)
        control1 = GetTabsRadioButton(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        SetTabsRadio(Me, control1)
        rdoTabDelimitation = control2

        control1 = GetPayrollCodeRdo(Me)
        control2 = nlraPayrollCode
        Global.AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        SetPayrollCodeRadio(Me, control2)
        SetPayrollCodeDelimitationRadio(Me, control1)

        ' nlraName is both the source of control1 and the field it is written back to, so that
        ' assignment leaves the field unchanged.
        control2 = GetNamesRadio(Me)
        control1 = nlraName
        Global.AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        nlraName = control1
        SetNamesRadio(Me, control2)

        ' Grids follow a different path from the plain controls: the old grid is not passed to
        ' ReplaceControl, and its settings are copied into the new grid instead.
        oldGrid = GetUnconvertedDataGrid(Me)
        newGrid = GetMappingGrid(Me)
        Global.AppSettings.ControlHelpers.CopyUctGridSettings(oldGrid, newGrid, True)
        SetMappingGrid(Me, newGrid)
        uctGridUnconvertedData = oldGrid

        ' Each column-mapping spinner pairs an old NumericUpDown with a NewNumericUpDown and
        ' copies settings from old to new. This leaves the old control in place and bound to its
        ' field, so code reading the old mapping value still finds it.
        oldUpDown = GetPayrollCodeMappings(Me)
        newUpDown = GetPayrollCodeUpDown(Me)
        Global.AppSettings.ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetNewPayrollCodeMappings(Me, newUpDown)
        SetPayrollCodeMappings(Me, oldUpDown)

        oldUpDown = GetSurnameMappings(Me)
        newUpDown = GetSurnameUpDown(Me)
        Global.AppSettings.ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        nlnudSurname = newUpDown
        SetSurnameMappings(Me, oldUpDown)

        ' Some pairs read the old control straight from its field and others through a Get helper;
        ' the copy and the write-back are the same either way.
        oldUpDown = nudGivenNamesMappings
        newUpDown = GetFirstNameUpDown(Me)
        Global.AppSettings.ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetFirstNameUpDown(Me, newUpDown)
        SetGivenNamesMappings(Me, oldUpDown)

        oldUpDown = nudDOBMappings
        newUpDown = GetDateOfBirthUpDown(Me)
        Global.AppSettings.ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetDateOfBirthUpDown(Me, newUpDown)
        SetDobMappings(Me, oldUpDown)

        oldUpDown = GetRateMappings(Me)
        newUpDown = nlnudBaseHourly
        Global.AppSettings.ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        nlnudBaseHourly = newUpDown
        SetRateMappings(Me, oldUpDown)

        oldUpDown = nudPayGroupMappings
        newUpDown = nlnudPayGroup
        Global.AppSettings.ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetPayGroupUpDown(Me, newUpDown)
        SetPayGroupMappings(Me, oldUpDown)

        oldUpDown = nudEmailMappings
        newUpDown = GetEmailAddressUpDown(Me)
        Global.AppSettings.ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetEmailAddressUpDown(Me, newUpDown)
        SetEmailMappings(Me, oldUpDown)

        oldUpDown = GetMobileMappings(Me)
        newUpDown = nlnudMobileNumber
        Global.AppSettings.ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetMobileNumberUpDown(Me, newUpDown)
        nudMobileMappings = oldUpDown

        oldUpDown = GetCardStatusMappings(Me)
        newUpDown = GetInactiveUpDown(Me)
        Global.AppSettings.ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetInactiveUpDown(Me, newUpDown)
        SetCardStatusMappings(Me, oldUpDown)

        oldUpDown = GetGenderColumnMappings(Me)
        newUpDown = nlnudGender
        Global.AppSettings.ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        nlnudGender = newUpDown
        SetGenderColumnMappings(Me, oldUpDown)

        oldUpDown = nudStartDateColumnMappings
        newUpDown = nlnudStartDate
        Global.AppSettings.ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetStartDateUpDown(Me, newUpDown)
        SetStartDateColumnMappings(Me, oldUpDown)

        ' The converted-data grid gets the same settings copy as the mapping grid did, with the
        ' third argument also True.
        oldGrid = GetConvertedDataGrid2(Me)
        newGrid = nlGridConverted
        Global.AppSettings.ControlHelpers.CopyUctGridSettings(oldGrid, newGrid, True)
        nlGridConverted = newGrid
        UctGridConvertedData = oldGrid

        ' Check boxes and the pay group combo go back to ReplaceControl with the old control
        ' passed first, as for the buttons and panels.
        control1 = GetCheckUncheckAllCheckBox(Me)
        control2 = GetCheckAllCheckBox(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        SetCheckAllCheckBox(Me, control2)
        chkCheckUncheckAll = control1

        control2 = GetSelBlueCheckBox2(Me)
        control1 = GetBlueCheckBox(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        nlchkBlue = control1
        SetChkSelBlue(Me, control2)

        control1 = chkSelGreen
        control2 = GetGreenCheckBox(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        SetNlchkGreen(Me, control2)
        chkSelGreen = control1

        ' control2 is the old combo and control1 the new one; the new combo is stored in
        ' nlcbPayGroups.
        control2 = GetSetAllPayGroupsCombo(Me)
        control1 = GetPayGroupsComboBox(Me)
        Global.AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        nlcbPayGroups = control1
        SetCboSetAllPayGroupsTo(Me, control2)

        ' This is set last, after the converted grid has received its copied settings. Only the
        ' converted grid gets this flag; the mapping grid does not.
        nlGridConverted.OverRideNewLookColors = True
    End Sub
End Class
End Namespace
