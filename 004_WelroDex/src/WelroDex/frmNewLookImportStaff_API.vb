' Gives other code shared access to a staff-import form without holding a typed reference. Each
' helper takes the form, or one of its controls, as Object and casts it with DirectCast. It then
' reads a control field, replaces one, sets a control property directly, or passes the call to a
' shared helper on another form class. Because every target is typed Object, a wrong type fails
' only at run time with InvalidCastException, and a Nothing target passes the cast but throws
' NullReferenceException on member access. Setters only assign a field; they never add the control
' to a Controls collection or position it.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookImportStaff_API
    Inherits WelroDex.frmImportStaff_API

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is only created when the designer adds components that need it, so it
            ' can be Nothing. It is disposed only on an explicit Dispose call, never on the
            ' finalizer path, where disposing is False.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' The base Dispose runs in Finally so the form still releases its window handle and
            ' child controls even if disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

#Region "** load form "
    Private _isInitializing As Boolean
    'MUST BE FULLY QUALIFIED SO VB DOES NOT LOCK THIS IN AS CURRENT INSTANCE 
    Friend Shared _defaultInstance As WelroDex.frmNewLookImportStaff_API
#End Region

    ''' <summary>
    ''' Looks up message text by integer id through StringTable.GetMessageText. It returns the
    ''' result as Object, so it can be passed straight to the Object-typed text setters below, such
    ''' as SetTitleBarText and SetTextBoxHintText.
    ''' </summary>
    Friend Shared Function ResolveFormattedValue(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Passes target and colour unchanged to the DayGroupForm helper. No checks are made here, so
    ''' what target must be, and what happens on bad input, is decided entirely by that helper.
    ''' </summary>
    Friend Shared Sub SetButtonOverrideInactiveTextColour(ByVal target As Object, ByVal value As Color)
        Global.App.RosterSelection.DayGroupForm.SetButtonOverrideInactiveTextColour(target, value)
    End Sub

    ''' <summary>
    ''' This and the next four setters pass their arguments unchanged to frmLorvoNoConfig helpers.
    ''' This lets this form's setup code reuse combo styling kept on another form class, through one
    ''' local entry point.
    ''' </summary>
    Friend Shared Sub SetComboCheckBoxes(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboCheckBoxes(target, value)
    End Sub

    ''' <summary>
    ''' The Boolean is passed through as is; whether it conflicts with other combo settings is left
    ''' to the forwarded helper.
    ''' </summary>
    Friend Shared Sub SetComboForceAtLeastOneCheck(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboForceAtLeastOneCheck(target, value)
    End Sub

    ''' <summary>
    ''' Pure pass-through to frmLorvoNoConfig.SetComboForceRounded; there is no local state or
    ''' validation.
    ''' </summary>
    Friend Shared Sub SetComboForceRounded(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboForceRounded(target, value)
    End Sub

    ''' <summary>
    ''' Pure pass-through to frmLorvoNoConfig.SetComboInvertBorder, with the argument order
    ''' unchanged.
    ''' </summary>
    Friend Shared Sub SetComboInvertBorder(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboInvertBorder(target, value)
    End Sub

    ''' <summary>
    ''' The threshold integer is not range-checked here; zero or negative values reach the forwarded
    ''' helper unchanged.
    ''' </summary>
    Friend Shared Sub SetComboPopupThreshold(ByVal target As Object, ByVal value As Integer)
        Global.WelroDex.frmLorvoNoConfig.SetComboPopupThreshold(target, value)
    End Sub

    ''' <summary>
    ''' Both Object arguments are forwarded in the same order to the helper on
    ''' frmNewLookSettingsLeave, with no conversion.
    ''' </summary>
    Friend Shared Sub SetComboTextDisplayPrefix(ByVal a As Object, ByVal b As Object)
        Global.WelroDex.frmNewLookSettingsLeave.SetComboTextDisplayPrefix(a, b)
    End Sub

    ''' <summary>
    ''' The font value stays typed Object here; any conversion or cast happens inside the
    ''' frmNewLookImportDepartmentsAndRoles helper.
    ''' </summary>
    Friend Shared Sub SetGridFontForDisplay(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetGridFontForDisplay(target, value)
    End Sub

    ''' <summary>
    ''' Text box setters are split across helper classes: this one forwards to
    ''' frmNewLookSettingsRoster, and the next two forward to frmLorvoNoConfig.
    ''' </summary>
    Friend Shared Sub SetTextBoxEnableScrollBar(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmNewLookSettingsRoster.SetTextBoxEnableScrollBar(target, value)
    End Sub

    ''' <summary>
    ''' Hint text arrives as Object, so a value from ResolveFormattedValue can be passed in without
    ''' a cast.
    ''' </summary>
    Friend Shared Sub SetTextBoxHintText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetTextBoxHintText(target, value)
    End Sub

    ''' <summary>
    ''' Forwards the read-only flag unchanged; this class keeps no copy of it.
    ''' </summary>
    Friend Shared Sub SetTextBoxReadOnlyNewLook(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetTextBoxReadOnlyNewLook(target, value)
    End Sub

    ''' <summary>
    ''' This and the title bar setters down to SetTitleBarText forward to DayGroupForm helpers. The
    ''' direct title bar setters further down instead cast target to NewTitleBar themselves.
    ''' </summary>
    Friend Shared Sub SetTitleBarControlBoxImageColor(ByVal target As Object, ByVal value As Color)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarControlBoxImageColor(target, value)
    End Sub

    Friend Shared Sub SetTitleBarHighlightColor(ByVal target As Object, ByVal value As Color)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarHighlightColor(target, value)
    End Sub

    Friend Shared Sub SetTitleBarIcon(ByVal target As Object, ByVal value As Object)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarIcon(target, value)
    End Sub

    ''' <summary>
    ''' The enum parameter types come from NewTitleBar, so only ICON_STYLE values compile here, even
    ''' though target is untyped.
    ''' </summary>
    Friend Shared Sub SetTitleBarIconStyle(ByVal target As Object, ByVal value As NewTitleBar.ICON_STYLE)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarIconStyle(target, value)
    End Sub

    ''' <summary>
    ''' Same forwarding pattern as above, this time with the NewTitleBar.ICON_VISIBLE enum.
    ''' </summary>
    Friend Shared Sub SetTitleBarIconVisible(ByVal target As Object, ByVal value As NewTitleBar.ICON_VISIBLE)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarIconVisible(target, value)
    End Sub

    ''' <summary>
    ''' Title text is Object, matching ResolveFormattedValue's return type, so a looked-up message
    ''' can be applied directly.
    ''' </summary>
    Friend Shared Sub SetTitleBarText(ByVal target As Object, ByVal value As Object)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarText(target, value)
    End Sub

    ''' <summary>
    ''' Each getter from here casts target to this form and returns one control field as Object.
    ''' Callers must cast the result back to the control type. A field that is still Nothing comes
    ''' back as Nothing and does not raise an error.
    ''' </summary>
    Friend Shared Function GetBlueCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlchkBlue
    End Function

    Friend Shared Function GetCancelButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nbtCancel
    End Function

    Friend Shared Function GetCancelWizardButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).CancelWizardButton
    End Function

    Friend Shared Function GetCardStatusMappings(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nudCardStatusMappings
    End Function

    Friend Shared Function GetCheckAllCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlchkCheckAll
    End Function

    Friend Shared Function GetCheckUncheckAllCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).CheckUncheckAllCheckBox
    End Function

    Friend Shared Function GetCommaRadioButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlraComma
    End Function

    ''' <summary>
    ''' Despite the trailing 2 in its name, this reads the same ConvertedDataGrid field directly; no
    ''' second grid is involved.
    ''' </summary>
    Friend Shared Function GetConvertedDataGrid2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).ConvertedDataGrid
    End Function

    Friend Shared Function GetDataFormatCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).DataFormatComboBox
    End Function

    Friend Shared Function GetDateOfBirthUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlnudDateOfBirth
    End Function

    Friend Shared Function GetEmailAddressUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlnudEmailAddress
    End Function

    Friend Shared Function GetFileButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlbtFile
    End Function

    ''' <summary>
    ''' Reads btnFileToImportBrowse, the same field that SetFileToImportBrowseButton writes. A
    ''' button stored through that setter is returned here.
    ''' </summary>
    Friend Shared Function GetFileToImportBrowseButton2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).btnFileToImportBrowse
    End Function

    Friend Shared Function GetFileToImportTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).FileToImportTextBox
    End Function

    Friend Shared Function GetFirstNameUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlnudFirstName
    End Function

    Friend Shared Function GetGenderColumnMappings(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nudGenderColumnMappings
    End Function

    Friend Shared Function GetGreenCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlchkGreen
    End Function

    ''' <summary>
    ''' Takes no target because the colour is not per instance. It returns whatever
    ''' frmBulkImport_API.GetGreenColor gives, unchanged.
    ''' </summary>
    Friend Shared Function GetGreenColor2() As Color
        Return Global.WelroDex.frmBulkImport_API.GetGreenColor()
    End Function

    Friend Shared Function GetInactiveUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlnudInactive
    End Function

    Friend Shared Function GetLocationTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nltxtLocation
    End Function

    Friend Shared Function GetMappingGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlgrdMapping
    End Function

    Friend Shared Function GetMappingsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlpnlMappings
    End Function

    Friend Shared Function GetMatchPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlpnlMatch
    End Function

    Friend Shared Function GetMobileMappings(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nudMobileMappings
    End Function

    Friend Shared Function GetNamesRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).NamesRadio
    End Function

    Friend Shared Function GetNextButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nbtNext
    End Function

    Friend Shared Function GetOtherRadioButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlraOther
    End Function

    Friend Shared Function GetPayGroupsComboBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlcbPayGroups
    End Function

    ''' <summary>
    ''' Reads nlnudPayrollCodeMappings, which GetPayrollCodeUpDown also returns and
    ''' SetNewPayrollCodeMappings writes. SetPayrollCodeMappings writes nudPayrollCodeMappings
    ''' instead, a differently named member.
    ''' </summary>
    Friend Shared Function GetPayrollCodeMappings(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlnudPayrollCodeMappings
    End Function

    Friend Shared Function GetRateMappings(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nudRateMappings
    End Function

    ''' <summary>
    ''' Paired with SetChkSelBlue, which writes the same chkSelBlue field.
    ''' </summary>
    Friend Shared Function GetSelBlueCheckBox2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).chkSelBlue
    End Function

    ''' <summary>
    ''' Paired with SetSemicolonDelimitationRadio, which writes the same SemicolonDelimitationRadio
    ''' field.
    ''' </summary>
    Friend Shared Function GetSemicolonDelimitationRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).SemicolonDelimitationRadio
    End Function

    ''' <summary>
    ''' Reads SetAllPayGroupsComboBox. SetCboSetAllPayGroupsTo writes cboSetAllPayGroupsTo, a
    ''' differently named member, so a control set there is not returned here.
    ''' </summary>
    Friend Shared Function GetSetAllPayGroupsCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).SetAllPayGroupsComboBox
    End Function

    Friend Shared Function GetSpaceRadioButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlraSpace
    End Function

    Friend Shared Function GetSurnameMappings(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nudSurnameMappings
    End Function

    Friend Shared Function GetSurnameUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlnudSurname
    End Function

    ''' <summary>
    ''' Reads rdoTabDelimitation. No setter in this class writes that member.
    ''' </summary>
    Friend Shared Function GetTabDelimitationRadio2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).rdoTabDelimitation
    End Function

    Friend Shared Function GetTabsRadioButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlraTabs
    End Function

    Friend Shared Function GetUnconvertedDataGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).UnconvertedDataGrid
    End Function

    Friend Shared Function GetWizardThreePanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).WizardThreePanel
    End Function

    Friend Shared Function GetWizardTwoPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).WizardTwoPanel
    End Function

    ''' <summary>
    ''' Each setter from here casts value to the field's declared control type before assigning it.
    ''' A control of the wrong type throws InvalidCastException before the assignment, so the field
    ''' keeps its old control. Nothing passes the cast and clears the field.
    ''' </summary>
    Friend Shared Sub SetCancelButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nbtCancel = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetCancelWizardButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).CancelWizardButton = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetCardStatusMappings(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nudCardStatusMappings = DirectCast(value, NumericUpDown)
    End Sub

    ''' <summary>
    ''' Writes cboSetAllPayGroupsTo; see GetSetAllPayGroupsCombo, which reads a differently named
    ''' member.
    ''' </summary>
    Friend Shared Sub SetCboSetAllPayGroupsTo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).cboSetAllPayGroupsTo = DirectCast(value, ComboBox)
    End Sub

    Friend Shared Sub SetCheckAllCheckBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlchkCheckAll = DirectCast(value, NewCheckBox)
    End Sub

    Friend Shared Sub SetChkSelBlue(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).chkSelBlue = DirectCast(value, CheckBox)
    End Sub

    ''' <summary>
    ''' Writes CommaDelimitationRadio, while GetCommaDelimitationRdo reads rdoCommaDelimitation. The
    ''' space, other and payroll-code radios have the same split between setter and getter names.
    ''' </summary>
    Friend Shared Sub SetCommaDelimitationRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).CommaDelimitationRadio = DirectCast(value, RadioButton)
    End Sub

    Friend Shared Sub SetCommaRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlraComma = DirectCast(value, NewRadioButton)
    End Sub

    Friend Shared Sub SetDateOfBirthUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlnudDateOfBirth = DirectCast(value, NewNumericUpDown)
    End Sub

    ''' <summary>
    ''' Writes nudDOBMappings, a plain NumericUpDown, unlike SetDateOfBirthUpDown, which writes the
    ''' NewNumericUpDown field nlnudDateOfBirth.
    ''' </summary>
    Friend Shared Sub SetDobMappings(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nudDOBMappings = DirectCast(value, NumericUpDown)
    End Sub

    Friend Shared Sub SetEmailAddressUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlnudEmailAddress = DirectCast(value, NewNumericUpDown)
    End Sub

    Friend Shared Sub SetEmailMappings(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nudEmailMappings = DirectCast(value, NumericUpDown)
    End Sub

    Friend Shared Sub SetFileButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlbtFile = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetFileToImportBrowseButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).btnFileToImportBrowse = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetFileToImportTextBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).FileToImportTextBox = DirectCast(value, TextBox)
    End Sub

    Friend Shared Sub SetFirstNameUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlnudFirstName = DirectCast(value, NewNumericUpDown)
    End Sub

    ''' <summary>
    ''' Writes nlcboFormat as a NewCombo; GetDataFormatCombo reads DataFormatComboBox instead.
    ''' </summary>
    Friend Shared Sub SetFormatCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlcboFormat = DirectCast(value, NewCombo)
    End Sub

    Friend Shared Sub SetGenderColumnMappings(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nudGenderColumnMappings = DirectCast(value, NumericUpDown)
    End Sub

    Friend Shared Sub SetGivenNamesMappings(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nudGivenNamesMappings = DirectCast(value, NumericUpDown)
    End Sub

    ''' <summary>
    ''' This and the next three grid setters forward unchanged to
    ''' frmNewLookImportDepartmentsAndRoles helpers. SetGridAllowRowDrag2 and the two setters after
    ''' it instead set uctGrid properties directly.
    ''' </summary>
    Friend Shared Sub SetGridAllowColumnSort2(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetGridAllowColumnSort(target, value)
    End Sub

    Friend Shared Sub SetGridAutoResizeColumns2(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetGridAutoResizeColumns(target, value)
    End Sub

    ''' <summary>
    ''' The row height is not validated here; a zero or negative value reaches the forwarded helper
    ''' unchanged.
    ''' </summary>
    Friend Shared Sub SetGridRowHeight2(ByVal target As Object, ByVal value As Integer)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetGridRowHeight(target, value)
    End Sub

    Friend Shared Sub SetGridScrollBars2(ByVal target As Object, ByVal value As ScrollBars)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetGridScrollBars(target, value)
    End Sub

    Friend Shared Sub SetImportPanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlpnlImport = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetInactiveUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlnudInactive = DirectCast(value, NewNumericUpDown)
    End Sub

    ''' <summary>
    ''' Casts to ClientControls.ButtonListPanel, the same type the SetPaws helpers at the end of the
    ''' class expect as their target.
    ''' </summary>
    Friend Shared Sub SetMainPanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nssMain = DirectCast(value, ClientControls.ButtonListPanel)
    End Sub

    ''' <summary>
    ''' Requires a NewuctGrid; GetMappingGrid returns this same field.
    ''' </summary>
    Friend Shared Sub SetMappingGrid(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlgrdMapping = DirectCast(value, NewuctGrid)
    End Sub

    Friend Shared Sub SetMappingsPanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlpnlMappings = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetMobileNumberUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlnudMobileNumber = DirectCast(value, NewNumericUpDown)
    End Sub

    Friend Shared Sub SetNamesRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).NamesRadio = DirectCast(value, RadioButton)
    End Sub

    ''' <summary>
    ''' Writes nlnudPayrollCodeMappings, the member read by both GetPayrollCodeMappings and
    ''' GetPayrollCodeUpDown.
    ''' </summary>
    Friend Shared Sub SetNewPayrollCodeMappings(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlnudPayrollCodeMappings = DirectCast(value, NewNumericUpDown)
    End Sub

    Friend Shared Sub SetNlchkGreen(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlchkGreen = DirectCast(value, NewCheckBox)
    End Sub

    Friend Shared Sub SetOtherDelimitationRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).OtherDelimitationRadio = DirectCast(value, RadioButton)
    End Sub

    Friend Shared Sub SetOtherRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlraOther = DirectCast(value, NewRadioButton)
    End Sub

    Friend Shared Sub SetPayGroupMappings(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nudPayGroupMappings = DirectCast(value, NumericUpDown)
    End Sub

    Friend Shared Sub SetPayGroupUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlnudPayGroup = DirectCast(value, NewNumericUpDown)
    End Sub

    ''' <summary>
    ''' Writes nudPayrollCodeMappings, a NumericUpDown, not the NewNumericUpDown read by the
    ''' payroll-code getters.
    ''' </summary>
    Friend Shared Sub SetPayrollCodeMappings(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nudPayrollCodeMappings = DirectCast(value, NumericUpDown)
    End Sub

    ''' <summary>
    ''' Writes PayrollCodeRadio. SetPayrollCodeDelimitationRadio writes rdoPayrollCode, which
    ''' GetPayrollCodeRdo reads.
    ''' </summary>
    Friend Shared Sub SetPayrollCodeRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).PayrollCodeRadio = DirectCast(value, RadioButton)
    End Sub

    Friend Shared Sub SetPreviousButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nbtPrevious = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetPreviousStepButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).PreviousStepButton = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetRateMappings(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nudRateMappings = DirectCast(value, NumericUpDown)
    End Sub

    Friend Shared Sub SetSemicolonDelimitationRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).SemicolonDelimitationRadio = DirectCast(value, RadioButton)
    End Sub

    Friend Shared Sub SetSpaceDelimitationRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).SpaceDelimitationRadio = DirectCast(value, RadioButton)
    End Sub

    Friend Shared Sub SetSpaceRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlraSpace = DirectCast(value, NewRadioButton)
    End Sub

    Friend Shared Sub SetStartDateColumnMappings(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nudStartDateColumnMappings = DirectCast(value, NumericUpDown)
    End Sub

    Friend Shared Sub SetStartDateUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlnudStartDate = DirectCast(value, NewNumericUpDown)
    End Sub

    Friend Shared Sub SetSurnameMappings(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nudSurnameMappings = DirectCast(value, NumericUpDown)
    End Sub

    Friend Shared Sub SetTabsRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlraTabs = DirectCast(value, NewRadioButton)
    End Sub

    ''' <summary>
    ''' Writes WizardOnePanel. Only the three-panel setter here has a matching getter
    ''' (GetWizardThreePanel).
    ''' </summary>
    Friend Shared Sub SetWizardOnePanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).WizardOnePanel = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetWizardThreePanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).WizardThreePanel = DirectCast(value, Panel)
    End Sub

    ''' <summary>
    ''' From here, target is the NewTitleBar control itself, not this form, so passing the form
    ''' throws InvalidCastException.
    ''' </summary>
    Friend Shared Sub SetTitleBarButtonHoverBackground(ByVal target As Object, ByVal value As Color)
        DirectCast(target, NewTitleBar).ButtonHoverBackground = value
    End Sub

    Friend Shared Sub SetTitleBarHighlightOnClick(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, NewTitleBar).HighlightOnClick = value
    End Sub

    ''' <summary>
    ''' Only NewTitleBar.TEXT_STYLE values compile for the value parameter, even though target is
    ''' untyped.
    ''' </summary>
    Friend Shared Sub SetTitleBarTextStyle(ByVal target As Object, ByVal value As NewTitleBar.TEXT_STYLE)
        DirectCast(target, NewTitleBar).TextStyle = value
    End Sub

    Friend Shared Sub SetTitleBarTitleVisible(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, NewTitleBar).TitleVisible = value
    End Sub

    ''' <summary>
    ''' Returns a fixed colour. Unlike GetGreenColor2, it does not ask another class for it.
    ''' </summary>
    Friend Shared Function GetBlueColor() As Color
        Return Color.Blue
    End Function

    Friend Shared Function GetPanel1(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).Panel1
    End Function

    ''' <summary>
    ''' Reads rdoCommaDelimitation. SetCommaDelimitationRadio writes a differently named member, so
    ''' the two do not round-trip.
    ''' </summary>
    Friend Shared Function GetCommaDelimitationRdo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).rdoCommaDelimitation
    End Function

    Friend Shared Function GetSpaceDelimitationRdo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).rdoSpaceDelimitation
    End Function

    Friend Shared Function GetOtherDelimitationRdo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).rdoOtherDelimitation
    End Function

    Friend Shared Function GetPayrollCodeRdo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).rdoPayrollCode
    End Function

    ''' <summary>
    ''' Returns the same field as GetPayrollCodeMappings; the two getters can be used
    ''' interchangeably.
    ''' </summary>
    Friend Shared Function GetPayrollCodeUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportStaff_API).nlnudPayrollCodeMappings
    End Function

    ''' <summary>
    ''' Writes nlraSemi. No getter in this class reads that field back.
    ''' </summary>
    Friend Shared Sub SetSemicolonRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).nlraSemi = DirectCast(value, NewRadioButton)
    End Sub

    ''' <summary>
    ''' Writes rdoPayrollCode, the field returned by GetPayrollCodeRdo, so this setter and that
    ''' getter round-trip.
    ''' </summary>
    Friend Shared Sub SetPayrollCodeDelimitationRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportStaff_API).rdoPayrollCode = DirectCast(value, RadioButton)
    End Sub

    ''' <summary>
    ''' Returns a fixed black colour, with no lookup and no per-instance state.
    ''' </summary>
    Friend Shared Function GetGridForeColor() As Color
        Return Color.Black
    End Function

    ''' <summary>
    ''' This and the next two setters cast target to uctGrid and assign a usr property directly. The
    ''' grid must be a uctGrid, not this form.
    ''' </summary>
    Friend Shared Sub SetGridAllowRowDrag2(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, uctGrid).usrAllowRowDrag = value
    End Sub

    Friend Shared Sub SetGridColWidthIsPercentage(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, uctGrid).usrColWidthIsPercentage = value
    End Sub

    Friend Shared Sub SetGridIncludeCommas2(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, uctGrid).usrIncludeCommasInNumericValues = value
    End Sub

    ''' <summary>
    ''' Casts to ButtonListPanel and calls SetGapSize with the integer unchanged; any range limit is
    ''' applied by the panel.
    ''' </summary>
    Friend Shared Sub SetPawsValueOne(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SetGapSize(value)
    End Sub

    ''' <summary>
    ''' Passes the width to SetButtonWidthValue without checking it; zero or negative values reach
    ''' the panel as given.
    ''' </summary>
    Friend Shared Sub SetPawsValueTwo(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SetButtonWidthValue(value)
    End Sub

    ''' <summary>
    ''' The string goes straight to SetSearchText. How the panel treats an empty string or Nothing
    ''' is up to the panel.
    ''' </summary>
    Friend Shared Sub SetPawsText(ByVal target As Object, ByVal value As String)
        DirectCast(target, ClientControls.ButtonListPanel).SetSearchText(value)
    End Sub

    ''' <summary>
    ''' Assigns SelectedIndex directly. An out-of-range index is handled, or rejected, by the
    ''' panel's property, not here.
    ''' </summary>
    Friend Shared Sub SetPawsSelectedIndex(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SelectedIndex = value
    End Sub
End Class
End Namespace
