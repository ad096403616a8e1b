' A partial Windows Forms class for a staff-import wizard. It declares the wizard's controls and a
' few data fields: pay group, current staff member, staff list and settings. Most of the code is a
' set of shared helpers that take Object arguments. Each helper either forwards to a method
' elsewhere, or casts its argument to one concrete type and reads or writes a single member.
' Several control getters choose between a control that may be assigned later and a fixed
' designer-named control. This lets callers work with whichever control set the running form uses.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These fields are WithEvents, so any handler bound to one with Handles is detached from the
    ''' old control and reattached when a different control is assigned to the field.
    ''' </summary>
    Friend WithEvents WizardOnePanel As System.Windows.Forms.Panel
    Friend WithEvents DataFormatLabel As System.Windows.Forms.Label
    Friend WithEvents DataFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DelimitationLabel As System.Windows.Forms.Label
    Friend WithEvents SemicolonDelimitationRadio As System.Windows.Forms.RadioButton
    Friend WithEvents OtherDelimitationRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CommaDelimitationRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileToImportLabel As System.Windows.Forms.Label
    Friend WithEvents SpaceDelimitationRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileToImportTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WizardTwoPanel As System.Windows.Forms.Panel
    Friend WithEvents CheckUncheckAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents InactiveKeyLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnMappingsLabel As System.Windows.Forms.Label
    Friend WithEvents CardStatusColumnLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown.Value is Decimal, so code that turns a mapping into an Integer with CInt
    ''' rounds half to even; for example, 2.5 becomes 2.
    ''' </summary>
    Friend WithEvents CardStatusMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents PayrollCodeMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents MiscMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents DobMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents RateMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents GivenNamesMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents SurnameMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents SetAllPayGroupsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SetAllPayGroupsLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Declared as the custom uctGrid type, not DataGridView, because the grid helpers further down
    ''' cast to uctGrid to reach its usr-prefixed properties and rows collection.
    ''' </summary>
    Friend WithEvents UnconvertedDataGrid As uctGrid
    Friend WithEvents InstructLabel As System.Windows.Forms.Label
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents PreviousStepButton As System.Windows.Forms.Button
    Friend WithEvents NextStepButton As System.Windows.Forms.Button
    Friend WithEvents SurnameLabel As System.Windows.Forms.Label
    Friend WithEvents WizardThreePanel As System.Windows.Forms.Panel
    Friend WithEvents PayrollCodeLabel As System.Windows.Forms.Label
    Friend WithEvents DobLabel As System.Windows.Forms.Label
    Friend WithEvents RateLabel As System.Windows.Forms.Label
    Friend WithEvents CancelWizardButton As System.Windows.Forms.Button
    Friend WithEvents FourthLabel As System.Windows.Forms.Label
    Friend WithEvents PayGroupMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents XeroProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents MatchEmployeeByLabel As System.Windows.Forms.Label
    Friend WithEvents NamesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PayrollCodeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MatchOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents UpdateLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Can stay Nothing; GetConvertedDataGrid checks it first and, when it is Nothing, returns
    ''' UctGridConvertedData instead.
    ''' </summary>
    Friend WithEvents ConvertedDataGrid As uctGrid
    Friend WithEvents SecondPanel As System.Windows.Forms.Panel
    Friend WithEvents SelectGreenCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SelectBlueCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StartDateLabel As System.Windows.Forms.Label
    Friend WithEvents StartDateColumnMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents GenderLabel As System.Windows.Forms.Label
    Friend WithEvents GenderColumnMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents FirstLabel As System.Windows.Forms.Label
    Friend WithEvents EmailMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents SecondLabel As System.Windows.Forms.Label

    ''' <summary>
    ''' Data fields are private, except the two settings objects, which are Public so code outside
    ''' the form can assign them.
    ''' </summary>
    Private _payGroupSource As clGroups.clPayGroup
    Private _currentStaff As clStaffExt
    Private _staffList As ObsaTo.Core.StaffList
    Public GarvidexSettings As clGarviDexSettings
    Public Mappings As clGlobalSettings.MyobSettings
    ''' <summary>
    ''' Shared, so one reference is common to every instance of the form, not one per window.
    ''' </summary>
    Private Shared _instance As frmImportStaff_API

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call; on the finalizer path it is False,
        ' so the component container is left alone.
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' Runs whether or not disposing is True, so the base form always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Returns the message text stored under the numeric id, typed as Object so callers can pass it
    ''' on without a conversion.
    ''' </summary>
    Friend Shared Function GetResourceItem(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Forwarders like this one add no logic: arguments pass through unchanged and any exception
    ''' from the target method reaches the caller.
    ''' </summary>
    Friend Shared Sub ClearStringList(ByVal list As Object)
        Global.WelroDex.frmMultiSiteTimeSheets.ClearStringList(list)
    End Sub

    ''' <summary>
    ''' The textCompare flag is passed through as given; it decides whether the comparison is
    ''' text-based or binary in the helper that does the work.
    ''' </summary>
    Friend Shared Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    ''' <summary>
    ''' Takes and returns Object, so the caller must convert the result itself before using it as a
    ''' String.
    ''' </summary>
    Friend Shared Function ConvertToText(ByVal value As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertToText(value)
    End Function

    Friend Shared Function CountStrings(ByVal a As Object) As Integer
        Return Global.WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.CountStrings(a)
    End Function

    Friend Shared Function GetComboText(ByVal target As Object) As Object
        Return Global.WelroDex.frmSMSSend.GetComboText(target)
    End Function

    Friend Shared Function IntToString(ByVal value As Integer) As Object
        Return Global.WelroDex.Xero.modXero.IntToString(value)
    End Function

    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    Friend Shared Function IsRadioChecked(ByVal radio As Object) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsRadioChecked(radio)
    End Function

    Friend Shared Function ParseDate(ByVal a As Object) As Date
        Return Global.RosterPrinting2.RosterPrintHelper.ParseDate(a)
    End Function

    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    Friend Shared Sub SetGridAllowColumnSort(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetGridAllowColumnSort(target, value)
    End Sub

    Friend Shared Sub SetGridAutoResizeColumns(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetGridAutoResizeColumns(target, value)
    End Sub

    Friend Shared Sub SetGridScrollBars(ByVal target As Object, ByVal value As ScrollBars)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetGridScrollBars(target, value)
    End Sub

    Friend Shared Sub SetGridSelectionMode(ByVal target As Object, ByVal value As DataGridViewSelectionMode)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetGridSelectionMode(target, value)
    End Sub

    ''' <summary>
    ''' Style defaults to OkOnly and caption to Nothing, so a call with only owner and text shows a
    ''' plain OK message box.
    ''' </summary>
    Friend Shared Function ShowMessage(ByVal owner As IWin32Window, ByVal text As String, Optional ByVal Style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal caption As Object = Nothing) As DialogResult
        Return Global.MessageDialogs.MessageBoxCompat.ShowMessage(owner, text, Style, caption)
    End Function

    ''' <summary>
    ''' Both arguments are Object and go straight to the split helper, so whether separators may be
    ''' one string or a list is up to that helper.
    ''' </summary>
    Friend Shared Function SplitText(ByVal text As Object, ByVal separators As Object) As Object
        Return Global.WelroDex.Xero.modXero.SplitText(text, separators)
    End Function

    ''' <summary>
    ''' From here on, a helper whose target is not of the expected type throws InvalidCastException.
    ''' A target of Nothing gets through DirectCast and then throws NullReferenceException on the
    ''' member access.
    ''' </summary>
    Friend Shared Function GetCollectNok(ByVal target As Object) As Boolean
        Return DirectCast(target, Staff_OnBoarding.OnBoardingConfig).Collect_NOK
    End Function

    Friend Shared Function GetColumnComboList(ByVal target As Object) As Object
        Return DirectCast(target, uctGrid.columnInfo).ComboList
    End Function

    ''' <summary>
    ''' The contact getters cast to the contact-info type nested in the onboarding config, not to
    ''' the config itself; passing the config object throws.
    ''' </summary>
    Friend Shared Function GetContactAddress(ByVal target As Object) As Object
        Return DirectCast(target, Staff_OnBoarding.OnBoardingConfig.OnBoardingContactInfo).ContactAddress
    End Function

    Friend Shared Function GetContactMobile(ByVal target As Object) As Object
        Return DirectCast(target, Staff_OnBoarding.OnBoardingConfig.OnBoardingContactInfo).ContactMobile
    End Function

    Friend Shared Function GetContactPhoneNumber(ByVal target As Object) As Object
        Return DirectCast(target, Staff_OnBoarding.OnBoardingConfig.OnBoardingContactInfo).ContactPhoneNumber
    End Function

    Friend Shared Function GetContactRelationship(ByVal target As Object) As Object
        Return DirectCast(target, Staff_OnBoarding.OnBoardingConfig.OnBoardingContactInfo).ContactRelationship
    End Function

    Friend Shared Function GetControlBackColor(ByVal target As Object) As Color
        Return DirectCast(target, Control).BackColor
    End Function

    Friend Shared Function GetConvertedDataGrid(ByVal target As Object) As Object
        ' ConvertedDataGrid is set only by the new-look form, which swaps in its own control; the classic
        ' form keeps the designer's UctGridConvertedData.
        Dim form As frmImportStaff_API = DirectCast(target, frmImportStaff_API)
        ' CObj on one branch gives both If branches the type Object, so the operator compiles even
        ' when the two grids differ in type. The caller then receives whichever grid is assigned.
        Return If(form.ConvertedDataGrid IsNot Nothing, CObj(form.ConvertedDataGrid), form.UctGridConvertedData)
    End Function

    Friend Shared Function GetFileToImportBrowseButton(ByVal target As Object) As Object
        ' Unlike the fallback getters, this returns the designer field directly, whether or not
        ' any other control has been assigned.
        Return DirectCast(target, frmImportStaff_API).btnFileToImportBrowse
    End Function

    Friend Shared Function GetFileToImportLabel(ByVal target As Object) As Object
        ' FileToImportLabel is set only by the new-look form, which swaps in its own control; the classic
        ' form keeps the designer's lblFileToImport.
        Dim form As frmImportStaff_API = DirectCast(target, frmImportStaff_API)
        ' The label returned may be either of two controls, so callers should use only members
        ' that both share, such as Text or Visible.
        Return If(form.FileToImportLabel IsNot Nothing, CObj(form.FileToImportLabel), form.lblFileToImport)
    End Function

    Friend Shared Function GetMyobPassword(ByVal target As Object) As Object
        ' Reads the password through a main-module helper, with the settings cast to MyobSettings;
        ' the result is typed Object.
        Return Global.WelroDex._comodMain.GetMyMYOBPasswordForPayrollSystem(DirectCast(target, clGlobalSettings.MyobSettings))
    End Function

    Friend Shared Function GetPayrollCodeRadio(ByVal target As Object) As Object
        ' PayrollCodeRadio is set only by the new-look form, which swaps in its own control; the classic
        ' form keeps the designer's rdoPayrollCode.
        Dim form As frmImportStaff_API = DirectCast(target, frmImportStaff_API)
        ' Callers that need Checked must cast the result or pass it to IsRadioChecked, because
        ' either of two radio controls may come back.
        Return If(form.PayrollCodeRadio IsNot Nothing, CObj(form.PayrollCodeRadio), form.rdoPayrollCode)
    End Function

    Friend Shared Function GetRegisterLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmImportStaff_API).lblRegister
    End Function

    Friend Shared Function GetSelBlueCheckBox(ByVal target As Object) As Object
        ' Always returns chkSelBlue, even though the form also declares SelectBlueCheckBox;
        ' assigning that field does not change what this returns.
        Return DirectCast(target, frmImportStaff_API).chkSelBlue
    End Function

    Friend Shared Function GetSelGreenCheckBox(ByVal target As Object) As Object
        ' Always returns chkSelGreen, even though the form also declares SelectGreenCheckBox;
        ' assigning that field does not change what this returns.
        Return DirectCast(target, frmImportStaff_API).chkSelGreen
    End Function

    Friend Shared Function GetSpaceDelimitationRadio(ByVal target As Object) As Object
        ' SpaceDelimitationRadio is set only by the new-look form, which swaps in its own control; the classic
        ' form keeps the designer's rdoSpaceDelimitation.
        Dim form As frmImportStaff_API = DirectCast(target, frmImportStaff_API)
        ' Only some delimiter radios have a fallback. Space uses one here, but
        ' GetTabDelimitationRadio always returns rdoTabDelimitation.
        Return If(form.SpaceDelimitationRadio IsNot Nothing, CObj(form.SpaceDelimitationRadio), form.rdoSpaceDelimitation)
    End Function

    Friend Shared Function GetStaffMobileNumber(ByVal target As Object) As Object
        ' The staff-info getters cast to OnBoardingStaffInfo; an OnBoardingConfig or contact-info
        ' object passed here throws InvalidCastException.
        Return DirectCast(target, Staff_OnBoarding.OnBoardingStaffInfo).MobileNumber
    End Function

    Friend Shared Function GetStaffPinCode(ByVal target As Object) As Object
        Return DirectCast(target, Staff_OnBoarding.OnBoardingStaffInfo).PinCode
    End Function

    Friend Shared Function GetTabDelimitationRadio(ByVal target As Object) As Object
        ' Has no fallback field, so the tab radio comes from the designer control set whichever
        ' form variant is running.
        Return DirectCast(target, frmImportStaff_API).rdoTabDelimitation
    End Function

    Friend Shared Function GetUpdateLabel(ByVal target As Object) As Object
        ' UpdateLabel is set only by the new-look form, which swaps in its own control; the classic
        ' form keeps the designer's lblUpdate.
        Dim form As frmImportStaff_API = DirectCast(target, frmImportStaff_API)
        ' Same choice as the other fallback getters. A caller that sets Text on the result updates
        ' whichever of the two labels is active.
        Return If(form.UpdateLabel IsNot Nothing, CObj(form.UpdateLabel), form.lblUpdate)
    End Function

    Friend Shared Function IsControlVisible(ByVal target As Object) As Boolean
        Return DirectCast(target, Control).Visible
    End Function

    Friend Shared Sub SetProgressValue(ByVal target As Object, ByVal value As Integer)
        ' ProgressBar.Value throws ArgumentOutOfRangeException outside Minimum to Maximum. With
        ' the default 0 to 100 range, 100 is accepted and 101 throws, so callers must scale counts
        ' into range first.
        DirectCast(target, ProgressBar).Value = value
    End Sub

    Friend Shared Sub SetStaffOnBoardingStatus(ByVal target As Object, ByVal value As Staff_OnBoarding.OnBoardingStaffInfo.eOnboardingStatus)
        ' Writes the status straight onto the staff-info object passed in, so the change is seen
        ' by every holder of that same object.
        DirectCast(target, Staff_OnBoarding.OnBoardingStaffInfo).OnBoardingStatus = value
    End Sub

    Friend Shared Function GetColumnHeaderText(ByVal target As Object) As Object
        Return DirectCast(target, uctGrid.columnInfo).HeaderText
    End Function

    Friend Shared Sub SetCellValue(ByVal target As Object, ByVal value As Object)
        ' Writes through uctGrid.cellInfo.Value. Whether the visible grid redraws is up to that
        ' cell type.
        DirectCast(target, uctGrid.cellInfo).Value = value
    End Sub

    Friend Shared Function GetCellValue(ByVal target As Object) As Object
        Return DirectCast(target, uctGrid.cellInfo).Value
    End Function

    Friend Shared Function ConcatTwoStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    ''' <summary>
    ''' Gets the time through a shared helper, not Date.Now, so every caller of this form uses the
    ''' same source of the current time.
    ''' </summary>
    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function GetGridColumn(ByVal grid As Object, ByVal index As Integer) As Object
        ' The index goes straight into usrColumns; a value outside that collection's range fails
        ' there, not here.
        Return DirectCast(grid, Global.WelroDex.uctGrid).usrColumns(index)
    End Function

    Friend Shared Function GetGridRows(ByVal target As Object) As Object
        ' Returns the grid's rows collection typed as Object; callers cast it back to iterate it.
        Return DirectCast(target, uctGrid).rows
    End Function

    Friend Shared Function ShowMessageWithCaption(ByVal owner As Object, ByVal text As Object, ByVal caption As Object) As DialogResult
        ' Owner is cast to IWin32Window and text and caption go through CStr. A non-string value
        ' such as the integer 42 is shown as "42", but an owner that is not a window throws
        ' InvalidCastException.
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption))
    End Function

    Friend Shared Function GetPayrollPassword(ByVal settings As Object) As Object
        ' This and the user-id and email getters below read through helpers that all take the same
        ' settings object cast to MyobSettings, so they must share one settings instance.
        Return Global.WelroDex._comodMain.GetPasswordForPayrollSystem(DirectCast(settings, Global.WelroDex.clGlobalSettings.MyobSettings))
    End Function

    Friend Shared Function GetPayrollUserId(ByVal settings As Object) As Object
        Return Global.WelroDex._comodMain.GetUserIdForPayrollSystem(DirectCast(settings, Global.WelroDex.clGlobalSettings.MyobSettings))
    End Function

    Friend Shared Function GetSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        ' siteName goes through CStr before the lookup, so a non-string key such as a number is
        ' matched by its text form.
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    Friend Shared Function GetMyobEmailAddress(ByVal settings As Object) As Object
        Return Global.WelroDex._comodMain.GetMyMYOBEmailForPayrollSystem(DirectCast(settings, Global.WelroDex.clGlobalSettings.MyobSettings))
    End Function

    Friend Shared Sub SetGridAdvancedOptions(ByVal target As Object, ByVal value As Object)
        ' The advanced options pass through CStr; the way usrAdvanced reads that string belongs to
        ' uctGrid.
        DirectCast(target, uctGrid).usrAdvanced = CStr(value)
    End Sub

    Friend Shared Sub SetGridAllowRowDrag(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, uctGrid).usrAllowRowDrag = value
    End Sub

    Friend Shared Sub SetGridColumnHeaderHeight(ByVal target As Object, ByVal value As Integer)
        ' Sets the header height in whatever units uctGrid uses for usrColColHeaderHeight, with no
        ' range check in this helper.
        DirectCast(target, uctGrid).usrColHeaderHeight = value
    End Sub

    Friend Shared Sub SetGridFrozenColumnCount(ByVal target As Object, ByVal value As Integer)
        ' The count goes to uctGrid unchecked; whether a count larger than the number of columns
        ' is accepted depends on the grid.
        DirectCast(target, uctGrid).usrFrozenColumnCount = value
    End Sub

    Friend Shared Sub SetGridIncludeCommas(ByVal target As Object, ByVal value As Boolean)
        ' Like the other grid setters, this casts to uctGrid, so passing the form or a plain
        ' DataGridView instead of the grid throws InvalidCastException.
        DirectCast(target, uctGrid).usrIncludeCommasInNumericValues = value
    End Sub
End Class
End Namespace
