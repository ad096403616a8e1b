' Exposes the staff-edit form's controls, and a set of helper routines from elsewhere in the
' program, through Friend Shared members that take and return Object, so callers can reach them
' without a typed reference. Most members take one of three shapes. A forwarder passes its
' arguments unchanged to a routine in another module and returns that routine's result. A getter
' casts target to frmNewLookStaffEdit_API and returns one control field. A setter casts both
' target and value and stores value into one field, so a control stored by a setter is what the
' getter naming the same field later returns. A target of the wrong type makes DirectCast throw
' InvalidCastException, a Nothing target fails with NullReferenceException at the member access,
' and a Nothing value passes a setter's cast and clears the field.
Imports System.ServiceModel
Imports WelroDex.SharedBridaToFunctions
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms.DateTimePickerFormat


Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

#Region "Fields"

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Shared, so this holds one value for the whole process, whichever form instance sets it. A
    ''' form stored here stays reachable until the field is replaced or cleared. It is not
    ''' WithEvents, so no Handles clause can attach to it.
    ''' </summary>
    Private Shared _activeInstance As frmNewLookStaffEdit_API

#End Region

    ''' <summary>
    ''' Passes id unchanged to StringTable.GetMessageText and returns its result as Object; no range
    ''' check happens here, so an unknown id gets whatever that routine answers for it.
    ''' </summary>
    Friend Shared Function GetItemByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Forwards both arguments, in the same order, to frmNewLookSettingsLeave.AddComboItems;
    ''' neither is cast or checked on this side, so a wrong type only surfaces inside that routine.
    ''' </summary>
    Friend Shared Sub AddComboItems(ByVal a As Object, ByVal b As Object)
        Global.WelroDex.frmNewLookSettingsLeave.AddComboItems(a, b)
    End Sub

    ''' <summary>
    ''' Joins through RosterPrintHelper.ConcatObjects; no String conversion happens here, so the
    ''' result's type is whatever that helper builds.
    ''' </summary>
    Friend Shared Function ConcatObjects(ByVal a As Object, ByVal b As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.ConcatObjects(a, b)
    End Function

    ''' <summary>
    ''' Hands the untyped values to frmSMSSend.ConcatStringArray; callers get Object back and
    ''' convert it themselves.
    ''' </summary>
    Friend Shared Function ConcatStringArray(ByVal values As Object) As Object
        Return Global.WelroDex.frmSMSSend.ConcatStringArray(values)
    End Function

    ''' <summary>
    ''' Takes a typed Date, unlike most neighbours, and returns the text from
    ''' frmNewLookSettingsRoster.DateToText as Object.
    ''' </summary>
    Friend Shared Function DateToText(ByVal a As Date) As Object
        Return Global.WelroDex.frmNewLookSettingsRoster.DateToText(a)
    End Function

    ''' <summary>
    ''' Returns the Integer that RosterPrintHelper.FindGroupIndex yields for the two arguments; any
    ''' not-found value comes from that helper, not from here.
    ''' </summary>
    Friend Shared Function FindGroupIndex(ByVal a As Object, ByVal b As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindGroupIndex(a, b)
    End Function

    ''' <summary>
    ''' Reads combo text through frmSMSSend.GetComboText with no cast on this side; GetNewComboText,
    ''' by contrast, needs a NewCombo.
    ''' </summary>
    Friend Shared Function GetComboText(ByVal target As Object) As Object
        Return Global.WelroDex.frmSMSSend.GetComboText(target)
    End Function

    ''' <summary>
    ''' Takes "now" from the clock-on wrapper's GetNow instead of reading Date.Now directly, so
    ''' callers here see that routine's idea of the current time.
    ''' </summary>
    Friend Shared Function GetNow() As Date
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetNow()
    End Function

    ''' <summary>
    ''' Counts rows through clsGenericAccrImport.GetRowCount; GetGridRows11 fetches rows through the
    ''' same module.
    ''' </summary>
    Friend Shared Function GetRowCount(ByVal rows As Object) As Integer
        Return Global.WelroDex.clsGenericAccrImport.GetRowCount(rows)
    End Function

    ''' <summary>
    ''' Counts entries through frmSMSSend.GetStringListCount and returns a typed Integer, so callers
    ''' need no conversion before looping.
    ''' </summary>
    Friend Shared Function GetStringListCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetStringListCount(target)
    End Function

    ''' <summary>
    ''' Forwards items and index to the RosterHelpers that ToBool and ToStringValue8 also use; the
    ''' index's base and bounds are that routine's rules.
    ''' </summary>
    Friend Shared Function GetUniqueItem(ByVal items As Object, ByVal index As Integer) As Object
        Return Global.CompilerShims.RosterHelpers.GetUniqueItem(items, index)
    End Function

    ''' <summary>
    ''' Forwards the weekday number, the Boolean and the FirstDayOfWeek unchanged to
    ''' frmNewLookSettingsRoster.GetWeekdayName and returns the name as Object.
    ''' </summary>
    Friend Shared Function GetWeekdayName(ByVal a As Integer, ByVal b As Boolean, ByVal c As FirstDayOfWeek) As Object
        Return Global.WelroDex.frmNewLookSettingsRoster.GetWeekdayName(a, b, c)
    End Function

    ''' <summary>
    ''' Gets the checked state from AvailabilityForm.IsCheckBoxChecked with no cast here, so which
    ''' control types are accepted is up to that routine.
    ''' </summary>
    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    ''' <summary>
    ''' Forwards both values and the Boolean flag to RosterPrintHelper.IsObjectEqual; that helper
    ''' decides what the flag means.
    ''' </summary>
    Friend Shared Function IsObjectEqual(ByVal a As Object, ByVal b As Object, ByVal c As Boolean) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsObjectEqual(a, b, c)
    End Function

    ''' <summary>
    ''' Returns RosterPrintHelper.IsRowVisible for the untyped row; no row type is enforced here.
    ''' </summary>
    Friend Shared Function IsRowVisible(ByVal a As Object) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsRowVisible(a)
    End Function

    ''' <summary>
    ''' The full qualification matters: VB identifiers ignore case, so an unqualified IsValidBSB
    ''' inside this class would bind to this IsValidBsb and call itself without end.
    ''' </summary>
    Friend Shared Function IsValidBsb(ByVal BSB As String) As Boolean
        Return Global.WelroDex.PayrollUtilsv2_0.modAPIPayrollv2_0.IsValidBSB(BSB)
    End Function

    ''' <summary>
    ''' Same arrangement as IsValidBsb: the qualified name keeps the call from resolving to this
    ''' method itself.
    ''' </summary>
    Friend Shared Function IsValidTfn(ByVal TFN As String) As Boolean
        Return Global.WelroDex.PayrollUtilsv2_0.modAPIPayrollv2_0.IsValidTFN(TFN)
    End Function

    ''' <summary>
    ''' Passes the Decimal unchanged to frmLorvoNoConfig.SetNumericUpDownValue; nothing here checks
    ''' it against the control's limits.
    ''' </summary>
    Friend Shared Sub SetNumericUpDownValue(ByVal target As Object, ByVal value As Decimal)
        Global.WelroDex.frmLorvoNoConfig.SetNumericUpDownValue(target, value)
    End Sub

    ''' <summary>
    ''' Converts through the RosterHelpers shared with GetUniqueItem and ToStringValue8; how Nothing
    ''' or text converts is that routine's rule.
    ''' </summary>
    Friend Shared Function ToBool(ByVal value As Object) As Boolean
        Return Global.CompilerShims.RosterHelpers.ToBool(value)
    End Function

    ''' <summary>
    ''' Converts through AvailabilityForm.ToInt rather than a cast here, so rounding and failure
    ''' behaviour come from that routine.
    ''' </summary>
    Friend Shared Function ToInt(ByVal value As Object) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.ToInt(value)
    End Function

    ''' <summary>
    ''' Trims through modXero.TrimText; input and output both stay Object, so a caller that needs a
    ''' String converts the result.
    ''' </summary>
    Friend Shared Function TrimText(ByVal text As Object) As Object
        Return Global.WelroDex.Xero.modXero.TrimText(text)
    End Function

    ''' <summary>
    ''' Keeps the argument order, so first is compared against second by
    ''' AvailabilityForm.CompareDates and its Integer result is returned unchanged.
    ''' </summary>
    Friend Shared Function CompareDates3(ByVal first As Date, ByVal second As Date) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
    End Function

    ''' <summary>
    ''' Goes to App.RosterHelpers, a different RosterHelpers from the one ToBool uses; textCompare
    ''' is passed straight through.
    ''' </summary>
    Friend Shared Function CompareStrings20(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    ''' <summary>
    ''' Joins three values through clsSiteFiles.ConcatThreeStrings; ConcatStrings13 instead joins
    ''' four locally with CStr and &amp;.
    ''' </summary>
    Friend Shared Function ConcatThreeStrings8(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    ''' <summary>
    ''' Returns the Boolean from frmNewLookSettingsRoster.FocusControl, whereas FocusNewTextBox
    ''' calls Focus itself and discards the result.
    ''' </summary>
    Friend Shared Function FocusControl3(ByVal a As Object) As Boolean
        Return Global.WelroDex.frmNewLookSettingsRoster.FocusControl(a)
    End Function

    ''' <summary>
    ''' Reads lvwAccruals, the ListView field that SetAccrualsListView stores.
    ''' </summary>
    Friend Shared Function GetAccrualsListView2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).lvwAccruals
    End Function

    ''' <summary>
    ''' Reads nlvAccruals, which SetNewAccrualsListView fills with a NewListView; it is separate
    ''' from the lvwAccruals field returned by GetAccrualsListView2.
    ''' </summary>
    Friend Shared Function GetAccrualsListView3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlvAccruals
    End Function

    ''' <summary>
    ''' Returns nbtAdjust, as stored by SetNewAdjustButton, not the AdjustButton field that
    ''' GetAdjustButton3 reads.
    ''' </summary>
    Friend Shared Function GetAdjustButton2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nbtAdjust
    End Function

    ''' <summary>
    ''' Returns AdjustButton, which SetAdjustButton writes as a Button.
    ''' </summary>
    Friend Shared Function GetAdjustButton3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).AdjustButton
    End Function

    ''' <summary>
    ''' Reads AllowDataGridView, written by SetAllowGridView; ngrAllowDeduct is a separate field,
    ''' reached through GetAllowDeductGroupBox.
    ''' </summary>
    Friend Shared Function GetAllowGridView(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).AllowDataGridView
    End Function

    Friend Shared Function GetAloGridPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).pnlAloGrid
    End Function

    ''' <summary>
    ''' Reads nlvAlsoWorksAt, the field that SetNewOtherStoresListView writes despite that setter's
    ''' name.
    ''' </summary>
    Friend Shared Function GetAlsoWorksAtListView(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlvAlsoWorksAt
    End Function

    Friend Shared Function GetAtoLoanCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkATOLoan
    End Function

    ''' <summary>
    ''' Reads nupdAvgWeeklyHrs, stored by SetNewAvgWeeklyHoursUpDown; GetAvgWeeklyHoursUpDown reads
    ''' the separate updAvgWeeklyHrs.
    ''' </summary>
    Friend Shared Function GetAvgWeeklyHrsNumeric(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nupdAvgWeeklyHrs
    End Function

    ''' <summary>
    ''' target must be a List(Of BankAccount): an array of accounts fails the cast, Nothing fails at
    ''' Count, and an empty list returns 0.
    ''' </summary>
    Friend Shared Function GetBankAccountCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ObsaTo.Core.BankAccount)).Count
    End Function

    Friend Shared Function GetBankDetailsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).pnlBankDetails
    End Function

    ''' <summary>
    ''' Reads the CancelButton member that SetCancelButton writes with a Button; the nbtCancel field
    ''' behind GetCancelButton2 is separate.
    ''' </summary>
    Friend Shared Function GetCancelButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).CancelButton
    End Function

    ''' <summary>
    ''' Reads nbtCancel, stored by SetNbtCancel as a NewButton.
    ''' </summary>
    Friend Shared Function GetCancelButton2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nbtCancel
    End Function

    ''' <summary>
    ''' Reads CasLoadedLabel, written by SetCasLoadedLabel; nlbCasLoad is a different label.
    ''' </summary>
    Friend Shared Function GetCasLoadedLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).CasLoadedLabel
    End Function

    Friend Shared Function GetCasLoadLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlbCasLoad
    End Function

    ''' <summary>
    ''' Reads a cell value through RosterPrintHelper.GetCellValue; no grid or cell type is checked
    ''' here.
    ''' </summary>
    Friend Shared Function GetCellValue5(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetCellValue(a)
    End Function

    ''' <summary>
    ''' Reads chkOverrideExcludeFromBudgetsSet, which SetOverrideExcludeFromBudgetsSetCheck writes
    ''' as a uctGroupCheck; the nchk-prefixed field is read by ReadOverrideExcludeFromBudgetsSet.
    ''' </summary>
    Friend Shared Function GetChkOverrideExcludeFromBudgetsSet2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkOverrideExcludeFromBudgetsSet
    End Function

    ''' <summary>
    ''' Reads chkOverrideHideFromNonAdminSet; SetOverrideHideFromNonAdminSetCheck writes
    ''' OverrideHideFromNonAdminSetCheck, a different field.
    ''' </summary>
    Friend Shared Function GetChkOverrideHideFromNonAdminSet2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkOverrideHideFromNonAdminSet
    End Function

    ''' <summary>
    ''' Reads chkOverrideHideOnClockListSet, the field that SetOverrideHideOnClockListCheck writes.
    ''' </summary>
    Friend Shared Function GetChkOverrideHideOnClockListSet2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkOverrideHideOnClockListSet
    End Function

    ''' <summary>
    ''' Reads chkOverrideLimitHoursSet, the field that SetOverrideLimitHoursCheck writes.
    ''' </summary>
    Friend Shared Function GetChkOverrideLimitHoursSet2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkOverrideLimitHoursSet
    End Function

    ''' <summary>
    ''' Reads chkTerminate; SetTerminateCheck writes TerminateCheck, which is not this field.
    ''' </summary>
    Friend Shared Function GetChkTerminate2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkTerminate
    End Function

    ''' <summary>
    ''' Reads nckClockOnWithPassword, stored by SetNewClockOnPasswordCheck as a NewCheckBox.
    ''' </summary>
    Friend Shared Function GetClockOnWithPasswordCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckClockOnWithPassword
    End Function

    ''' <summary>
    ''' Reads items through frmLorvoNoConfig, while AddComboItems adds them through
    ''' frmNewLookSettingsLeave, so reading and adding go through different helpers.
    ''' </summary>
    Friend Shared Function GetComboItems5(ByVal target As Object) As Object
        Return Global.WelroDex.frmLorvoNoConfig.GetComboItems(target)
    End Function

    ''' <summary>
    ''' Reads ngcContractedHours, which SetNewContractedHoursCheck stores as a NewGroupCheck.
    ''' </summary>
    Friend Shared Function GetContractedHoursGroupBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ngcContractedHours
    End Function

    ''' <summary>
    ''' Reads nupdContractedHours, which SetNewContractedHoursBox stores as a NewNumericUpDown.
    ''' </summary>
    Friend Shared Function GetContractedHoursNumeric(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nupdContractedHours
    End Function

    Friend Shared Function GetContractedHoursUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ContractedHoursUpDown
    End Function

    ''' <summary>
    ''' Reads nckContractor, written by SetNewContractorCheck; chkContractor is the separate field
    ''' behind GetContractorCheckBox.
    ''' </summary>
    Friend Shared Function GetContractorCheck2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckContractor
    End Function

    ''' <summary>
    ''' Reads chkContractor, which SetContractorCheck writes as a CheckBox.
    ''' </summary>
    Friend Shared Function GetContractorCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkContractor
    End Function

    ''' <summary>
    ''' Gets a control's children through modXero.GetControls; the result is Object, so callers cast
    ''' it to the collection type they expect.
    ''' </summary>
    Friend Shared Function GetControls42(ByVal control As Object) As Object
        Return Global.WelroDex.Xero.modXero.GetControls(control)
    End Function

    ''' <summary>
    ''' Reads ncoCostCentre, written by SetNewCostCentreCombo as a NewCombo.
    ''' </summary>
    Friend Shared Function GetCostCentreCombo2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ncoCostCentre
    End Function

    ''' <summary>
    ''' Reads CostCentreCombo, written by SetCostCentreCombo as a ComboBox.
    ''' </summary>
    Friend Shared Function GetCostCentreCombo3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).CostCentreCombo
    End Function

    ''' <summary>
    ''' Reads nlbCostCentre, written by SetNewCostCentreLabel.
    ''' </summary>
    Friend Shared Function GetCostCentreLabel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlbCostCentre
    End Function

    Friend Shared Function GetCostCentreLabel3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).CostCentreLabel
    End Function

    ''' <summary>
    ''' Reads CreateLeaveTemplateButton, written by SetCreateLeaveTemplateButton.
    ''' </summary>
    Friend Shared Function GetCreateLeaveTemplateButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).CreateLeaveTemplateButton
    End Function

    Friend Shared Function GetCreateTemplateButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nbtCreateTemplate
    End Function

    Friend Shared Function GetCreateTsAsSupplier(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckCreateTSAsSupplier
    End Function

    ''' <summary>
    ''' VB names ignore case, so CreateTsAsSupplierCheck names the same field however it is cased;
    ''' nckCreateTSAsSupplier is a different field.
    ''' </summary>
    Friend Shared Function GetCreateTSAsSupplierCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).CreateTsAsSupplierCheck
    End Function

    ''' <summary>
    ''' Reads DbParallelRefreshButton, written by SetDbParallelRefreshButton.
    ''' </summary>
    Friend Shared Function GetDbParallelRefreshButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).DbParallelRefreshButton
    End Function

    Friend Shared Function GetDeleteLeaveTemplateButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).DeleteLeaveTemplateButton
    End Function

    ''' <summary>
    ''' Reads nbtDeleteTemplate, written by SetNewDeleteTemplateButton.
    ''' </summary>
    Friend Shared Function GetDeleteTemplateButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nbtDeleteTemplate
    End Function

    ''' <summary>
    ''' Reads DepartmentCombo, written by SetDepartmentCombo; ncoDepartment is separate and goes
    ''' through ReadDepartmentCombo and SetNcoDepartment.
    ''' </summary>
    Friend Shared Function GetDepartmentCombo2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).DepartmentCombo
    End Function

    ''' <summary>
    ''' Same field as ReadDepartmentsGroup; SetDepartmentsGrid and SetNgrDepartments both write it.
    ''' </summary>
    Friend Shared Function GetDepartmentsGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ngrDepartments
    End Function

    ''' <summary>
    ''' Reads txtDisplayName; SetNewDisplayNameBox writes ntbDisplayName, not this field.
    ''' </summary>
    Friend Shared Function GetDisplayNameBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtDisplayName
    End Function

    ''' <summary>
    ''' Reads nlvDocuments, written by SetNewDocumentsListView.
    ''' </summary>
    Friend Shared Function GetDocumentsListView(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlvDocuments
    End Function

    Friend Shared Function GetDoneButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nbtDone
    End Function

    ''' <summary>
    ''' Reads DownloadServiceItemsButton, written by SetDownloadServiceItemsButton.
    ''' </summary>
    Friend Shared Function GetDownloadServiceItemsButton2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).DownloadServiceItemsButton
    End Function

    ''' <summary>
    ''' Reads nbtDownloadServiceItems, written by SetNewDownloadServiceItemsButton.
    ''' </summary>
    Friend Shared Function GetDownloadServiceItemsButton3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nbtDownloadServiceItems
    End Function

    Friend Shared Function GetEmploymentBasisBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).cboEmploymentBasis
    End Function

    ''' <summary>
    ''' Reads EnableServiceItemsPerEmpCheck, which SetEnableServiceItemsPerEmpCheck stores as a
    ''' uctGroupCheck.
    ''' </summary>
    Friend Shared Function GetEnableServiceItemsPerEmpCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).EnableServiceItemsPerEmpCheck
    End Function

    ''' <summary>
    ''' Reads nckEnableServiceItemsPerEmp, which SetNewEnableServiceItemsCheck stores as a
    ''' NewGroupCheck.
    ''' </summary>
    Friend Shared Function GetEnableServiceItemsPerEmpCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckEnableServiceItemsPerEmp
    End Function

    Friend Shared Function GetEntGridPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).pnlEntGrid
    End Function

    Friend Shared Function GetEntitlementsLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlbEntitlements
    End Function

    ''' <summary>
    ''' Reads EntitlementsListView, written by SetEntitlementsListView.
    ''' </summary>
    Friend Shared Function GetEntitlementsListView2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).EntitlementsListView
    End Function

    ''' <summary>
    ''' Same field as ReadOverrideExcludeFromBudgetsValue; SetNewExcludeFromBudgetsCheck and
    ''' SetNchkOverrideExcludeFromBudgetsValue both write it.
    ''' </summary>
    Friend Shared Function GetExcludeFromBudgetsCheck2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideExcludeFromBudgetsValue
    End Function

    ''' <summary>
    ''' Reads ExcludeFromBudgetsCheck, written by SetExcludeFromBudgetsCheck.
    ''' </summary>
    Friend Shared Function GetExcludeFromBudgetsCheck3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ExcludeFromBudgetsCheck
    End Function

    Friend Shared Function GetExcludeFromOnboardingCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ExcludeFromOnboardingCheck
    End Function

    Friend Shared Function GetExcludeFromOnboardingCheck2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckExcludeFromOnboarding
    End Function

    Friend Shared Function GetExportedForPayrollLabel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlblExportedForPayroll
    End Function

    ''' <summary>
    ''' Reads ntbFirstName; SetFirstNameBox writes txtFirstName, a different field.
    ''' </summary>
    Friend Shared Function GetFirstNameTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntbFirstName
    End Function

    ''' <summary>
    ''' Reads nlblFlareBasis, written by SetNewFlareBasisLabel.
    ''' </summary>
    Friend Shared Function GetFlareBasisLabel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlblFlareBasis
    End Function

    ''' <summary>
    ''' Reads ncbFlareEmploymentBasis, which SetNewFlareStatusCombo writes despite that setter's
    ''' name.
    ''' </summary>
    Friend Shared Function GetFlareEmploymentBasisCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ncbFlareEmploymentBasis
    End Function

    ''' <summary>
    ''' Reads nlblFlareID, written by SetNewFlareIdLabel; FlareIdLabel is the separate field behind
    ''' GetFlareIdLabel2.
    ''' </summary>
    Friend Shared Function GetFlareIdLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlblFlareID
    End Function

    ''' <summary>
    ''' Reads FlareIdLabel, written by SetFlareIdLabel as a Label.
    ''' </summary>
    Friend Shared Function GetFlareIdLabel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).FlareIdLabel
    End Function

    ''' <summary>
    ''' Reads FlareStatusCombo, written by SetFlareStatusCombo as a ComboBox.
    ''' </summary>
    Friend Shared Function GetFlareStatusCombo2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).FlareStatusCombo
    End Function

    ''' <summary>
    ''' Reads ncoGender, written by SetNewGenderCombo.
    ''' </summary>
    Friend Shared Function GetGenderCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ncoGender
    End Function

    ''' <summary>
    ''' Takes the row before the column, the reverse of GetCell, so swapping between the two helpers
    ''' means swapping the index arguments too.
    ''' </summary>
    Friend Shared Function GetGridCell4(ByVal grid As Object, ByVal row As Integer, ByVal col As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetGridCell(grid, row, col)
    End Function

    Friend Shared Function GetHasSpouseCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkHasSpouse
    End Function

    ''' <summary>
    ''' Reads HideFromNonAdminCheck, written by SetHideFromNonAdminCheck.
    ''' </summary>
    Friend Shared Function GetHideFromNonAdminCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).HideFromNonAdminCheck
    End Function

    ''' <summary>
    ''' Returns OverrideHideFromNonAdminCheck, not HideFromNonAdminCheck, whatever the method name
    ''' suggests.
    ''' </summary>
    Friend Shared Function GetHideFromNonAdminCheckBox2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).OverrideHideFromNonAdminCheck
    End Function

    ''' <summary>
    ''' Reads HideOnClockListCheck, written by SetHideOnClockListCheck.
    ''' </summary>
    Friend Shared Function GetHideOnClockListCheck2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).HideOnClockListCheck
    End Function

    ''' <summary>
    ''' Reads nckHideOnEndOfDay, written by SetNewHideOnEndOfDayCheck; SetHideOnEndOfDayCheck writes
    ''' the separate HideOnEndOfDayCheck.
    ''' </summary>
    Friend Shared Function GetHideOnEndOfDayCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckHideOnEndOfDay
    End Function

    ''' <summary>
    ''' Reads HideOnPayrollCheck, written by SetHideOnPayrollCheck.
    ''' </summary>
    Friend Shared Function GetHideOnPayrollCheck2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).HideOnPayrollCheck
    End Function

    Friend Shared Function GetHideOnPayrollReportsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckHideOnPayrollReports
    End Function

    ''' <summary>
    ''' Reads HideOnPrintedRosterCheck, written by SetHideOnPrintedRosterCheck.
    ''' </summary>
    Friend Shared Function GetHideOnPrintedRosterCheck2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).HideOnPrintedRosterCheck
    End Function

    ''' <summary>
    ''' Reads HideOnTimesheetCheck; SetNewHideOnTimesheetCheck writes nckNotToPayroll, not this
    ''' field.
    ''' </summary>
    Friend Shared Function GetHideOnTimesheetCheck2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).HideOnTimesheetCheck
    End Function

    ''' <summary>
    ''' Reads HoursLabel, written by SetHoursLabel; nlbHours is separate.
    ''' </summary>
    Friend Shared Function GetHoursLabel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).HoursLabel
    End Function

    Friend Shared Function GetHoursLabel3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlbHours
    End Function

    Friend Shared Function GetHoursUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).HoursUpDown
    End Function

    ''' <summary>
    ''' target must be the ListViewItem itself, not its ListView; Tag is Nothing until something
    ''' assigns it.
    ''' </summary>
    Friend Shared Function GetItemTag(ByVal target As Object) As Object
        Return DirectCast(target, ListViewItem).Tag
    End Function

    ''' <summary>
    ''' Reads LeaveStripsPanel, written by SetLeaveStripsPanel; pnlNLLeaveStrips, behind
    ''' GetNonLeaveStripsPanel, is a different panel.
    ''' </summary>
    Friend Shared Function GetLeaveStripsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).LeaveStripsPanel
    End Function

    Friend Shared Function GetLeaveTemplateTab2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).LeaveTemplateTab
    End Function

    ''' <summary>
    ''' Counts a List(Of clPayLevels.clLevel), not the clPayLevels collection that IndexOfLevel
    ''' searches, so passing that collection here fails the cast.
    ''' </summary>
    Friend Shared Function GetLevelCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clPayLevels.clLevel)).Count
    End Function

    ''' <summary>
    ''' Reads nckLimitHours, written by SetNckLimitHours.
    ''' </summary>
    Friend Shared Function GetLimitHoursCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckLimitHours
    End Function

    ''' <summary>
    ''' Reads nudLimitHours, written by SetNudLimitHours; SetLimitHoursUpDown writes the separate
    ''' LimitHoursUpDown.
    ''' </summary>
    Friend Shared Function GetLimitHoursNumeric(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nudLimitHours
    End Function

    ''' <summary>
    ''' Reads nlvLocations; SetLocationsList writes LocationsListView, which is a different field.
    ''' </summary>
    Friend Shared Function GetLocationsListView2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlvLocations
    End Function

    ''' <summary>
    ''' target here is a SiteDetail rather than the form, so passing the form throws
    ''' InvalidCastException.
    ''' </summary>
    Friend Shared Function GetMainSiteName2(ByVal target As Object) As Object
        Return DirectCast(target, SiteDetail).MainSiteName
    End Function

    Friend Shared Function GetMainStoreCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ncoMainStore
    End Function

    ''' <summary>
    ''' Returns the tab control whose pages GetTabPages2 and TabPagesContain work on.
    ''' </summary>
    Friend Shared Function GetMainTabControl2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).MainTabControl
    End Function

    ''' <summary>
    ''' Reads ManualHoursButton, written by SetManualHoursButton; nbtManualHours is separate.
    ''' </summary>
    Friend Shared Function GetManualHoursButton2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ManualHoursButton
    End Function

    Friend Shared Function GetMedicareCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkMedicare
    End Function

    Friend Shared Function GetMedicareIncreaseBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).cboMedicareIncrease
    End Function

    Friend Shared Function GetMedicareIncreaseCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkMedicareIncrease
    End Function

    Friend Shared Function GetMedicareVariationBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).cboMedicareVariation
    End Function

    Friend Shared Function GetMedicareVariationCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkMedicareVariation
    End Function

    ''' <summary>
    ''' Reads nckMinHours, written by SetNckMinHours.
    ''' </summary>
    Friend Shared Function GetMinHoursCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckMinHours
    End Function

    ''' <summary>
    ''' Reads MinHrsUpDown; SetMinHoursUpDown, despite its name, writes nudMinHours.
    ''' </summary>
    Friend Shared Function GetMinHrsUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).MinHrsUpDown
    End Function

    ''' <summary>
    ''' Reads txtMobileClient, the field SetMobileClientBox writes.
    ''' </summary>
    Friend Shared Function GetMobileClientBox2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtMobileClient
    End Function

    Friend Shared Function GetMobileNewPortalRequiredTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntbMobileNewPortalRequired
    End Function

    ''' <summary>
    ''' Reads nbtMobileNewSendEmail, which SetNewSendMobileAppEmailButton writes.
    ''' </summary>
    Friend Shared Function GetMobileNewSendEmailButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nbtMobileNewSendEmail
    End Function

    Friend Shared Function GetMobileOldClientTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntbMobileOldClient
    End Function

    Friend Shared Function GetMobileOldGroupBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ngcMobileOld
    End Function

    ''' <summary>
    ''' Reads nbtMobileOldSendEmail, which SetNewMobileEmailButton writes.
    ''' </summary>
    Friend Shared Function GetMobileOldSendEmailButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nbtMobileOldSendEmail
    End Function

    ''' <summary>
    ''' Reads ntbMobileOldUsername, which SetNewMobileUsernameBox writes.
    ''' </summary>
    Friend Shared Function GetMobileOldUsernameTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntbMobileOldUsername
    End Function

    ''' <summary>
    ''' Reads txtMobilePassword, the field SetMobilePasswordBox writes.
    ''' </summary>
    Friend Shared Function GetMobilePasswordBox2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtMobilePassword
    End Function

    ''' <summary>
    ''' Reads MobileTextBox; SetMobileBox writes txtMobile, not this field.
    ''' </summary>
    Friend Shared Function GetMobileTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).MobileTextBox
    End Function

    ''' <summary>
    ''' Reads MobileUsernameTextBox; SetMobileUsernameBox writes txtMobileUsername instead.
    ''' </summary>
    Friend Shared Function GetMobileUsernameTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).MobileUsernameTextBox
    End Function

    ''' <summary>
    ''' Counterpart of SetNewComboSelectedIndex; target must be a NewCombo rather than the form.
    ''' </summary>
    Friend Shared Function GetNewComboSelectedIndex(ByVal target As Object) As Integer
        Return DirectCast(target, NewCombo).SelectedIndex
    End Function

    ''' <summary>
    ''' Counterpart of SetNewComboSelectedValue; the value comes back as Object with no conversion.
    ''' </summary>
    Friend Shared Function GetNewComboSelectedValue(ByVal target As Object) As Object
        Return DirectCast(target, NewCombo).SelectedValue
    End Function

    ''' <summary>
    ''' Needs a NewCombo, unlike GetComboText, which sends any target on to frmSMSSend.
    ''' </summary>
    Friend Shared Function GetNewComboText(ByVal target As Object) As Object
        Return DirectCast(target, NewCombo).Text
    End Function

    ''' <summary>
    ''' Reads ntbMobileNewUsernameEmail, which SetNewEmailBox writes.
    ''' </summary>
    Friend Shared Function GetNewEmailTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntbMobileNewUsernameEmail
    End Function

    ''' <summary>
    ''' Reads NewMobileAppCheck, which SetNewMobileAppCheck stores as a uctGroupCheck.
    ''' </summary>
    Friend Shared Function GetNewMobileAppCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).NewMobileAppCheck
    End Function

    ''' <summary>
    ''' Reads ntbMobile, written by SetNewMobileBox.
    ''' </summary>
    Friend Shared Function GetNewMobileTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntbMobile
    End Function

    ''' <summary>
    ''' Reads ntbPayrollCode, written by SetNewPayrollCodeTextBox; PayrollCodeTextBox is separate.
    ''' </summary>
    Friend Shared Function GetNewPayrollCodeTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntbPayrollCode
    End Function

    ''' <summary>
    ''' Needs a NewTextBox; the Text is returned as Object, so callers convert it before string
    ''' work.
    ''' </summary>
    Friend Shared Function GetNewTextBoxText(ByVal target As Object) As Object
        Return DirectCast(target, NewTextBox).Text
    End Function

    Friend Shared Function GetNoClockInCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckNoClockIn
    End Function

    Friend Shared Function GetNoRosterPrintCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckNoRosterPrint
    End Function

    Friend Shared Function GetNoTfnAdvisedLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).lblNoTFNAdvised
    End Function

    Friend Shared Function GetNoTfnCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkNoTFN
    End Function

    Friend Shared Function GetNoTfnReasonBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).cboNoTFNReason
    End Function

    ''' <summary>
    ''' Returns a typed Decimal from frmNewLookSettingsRoster.GetNumericValue, ready to pass to
    ''' CompareDecimals or SetNumericUpDownValue.
    ''' </summary>
    Friend Shared Function GetNumericValue2(ByVal a As Object) As Decimal
        Return Global.WelroDex.frmNewLookSettingsRoster.GetNumericValue(a)
    End Function

    Friend Shared Function GetOKButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).OkButton
    End Function

    ''' <summary>
    ''' Reads nchkOverrideEmailSet, written by SetNchkOverrideEmailSet; chkOverrideEmailSet is
    ''' written by SetOverrideEmailCheck.
    ''' </summary>
    Friend Shared Function GetOverrideEmailSetCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideEmailSet
    End Function

    ''' <summary>
    ''' Reads nchkOverrideHideFromNonAdminSet, written by SetNewOverrideHideFromNonAdminSetCheck.
    ''' </summary>
    Friend Shared Function GetOverrideHideFromNonAdminSetCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideHideFromNonAdminSet
    End Function

    ''' <summary>
    ''' Reads nchkOverrideHideOnClockListSet, written by SetNchkOverrideHideOnClockListSet.
    ''' </summary>
    Friend Shared Function GetOverrideHideOnClockListSetCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideHideOnClockListSet
    End Function

    ''' <summary>
    ''' Same field as ReadOverrideHideOnClockListValue; SetNewHideOnClockListCheck writes it.
    ''' </summary>
    Friend Shared Function GetOverrideHideOnClockListValueCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideHideOnClockListValue
    End Function

    Friend Shared Function GetOverrideHoursCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckOverrideHours
    End Function

    ''' <summary>
    ''' Reads nudOverrideHours, written by SetNudOverrideHours.
    ''' </summary>
    Friend Shared Function GetOverrideHoursNumeric(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nudOverrideHours
    End Function

    Friend Shared Function GetOverrideLimitHoursSetCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideLimitHoursSet
    End Function

    Friend Shared Function GetOverrideLimitHoursValueCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).OverrideLimitHoursValueCheck
    End Function

    Friend Shared Function GetOverrideLimitHoursValueNumeric(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nupdOverrideLimitHoursValue
    End Function

    ''' <summary>
    ''' Reads nchkOverrideMinHoursSet, written by SetNchkOverrideMinHoursSet.
    ''' </summary>
    Friend Shared Function GetOverrideMinHoursSetCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideMinHoursSet
    End Function

    ''' <summary>
    ''' Reads nchkOverrideMinHoursValue, which SetNewOverrideMinHoursValue stores as a
    ''' NewGroupCheck.
    ''' </summary>
    Friend Shared Function GetOverrideMinHoursValueCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideMinHoursValue
    End Function

    ''' <summary>
    ''' Reads nupdOverrideMinHoursValue, written by SetNupdOverrideMinHoursValue.
    ''' </summary>
    Friend Shared Function GetOverrideMinHoursValueNumeric(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nupdOverrideMinHoursValue
    End Function

    ''' <summary>
    ''' Reads ParallelPayrollCodeLabel, written by SetParallelPayrollCodeLabel.
    ''' </summary>
    Friend Shared Function GetParallelPayrollCodeLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ParallelPayrollCodeLabel
    End Function

    ''' <summary>
    ''' Reads nlblParallelPayrollCode, written by SetNewParallelPayrollCodeLabel.
    ''' </summary>
    Friend Shared Function GetParallelPayrollCodeLabel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlblParallelPayrollCode
    End Function

    ''' <summary>
    ''' Reads ntbParallelPayrollCode, written by SetNewParallelPayrollCodeTextBox.
    ''' </summary>
    Friend Shared Function GetParallelPayrollCodeTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntbParallelPayrollCode
    End Function

    Friend Shared Function GetPaygClassCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).cboPAYGClass
    End Function

    ''' <summary>
    ''' Reads ncoPayGroup, written by SetNewPayGroupCombo; PayGroupCombo is separate.
    ''' </summary>
    Friend Shared Function GetPayGroupCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ncoPayGroup
    End Function

    Friend Shared Function GetPayGroupCombo2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).PayGroupCombo
    End Function

    Friend Shared Function GetPayLevelAutoAdjustDateLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlbPayLevelAutoAdjustDate
    End Function

    ''' <summary>
    ''' Reads PayLevelAutoAdjustDatePicker, stored as a uctDate by SetPayLevelAutoAdjustDatePicker;
    ''' ndtPayLevelAutoAdjust is a separate field.
    ''' </summary>
    Friend Shared Function GetPayLevelAutoAdjustDatePicker(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).PayLevelAutoAdjustDatePicker
    End Function

    Friend Shared Function GetPayLevelAutoAdjustLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlbPayLevelAutoAdjust
    End Function

    Friend Shared Function GetPayLevelCombo3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ncoPayLevel
    End Function

    Friend Shared Function GetPayLevelLabel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).PayLevelLabel
    End Function

    Friend Shared Function GetPensionerCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).cboPensioner
    End Function

    ''' <summary>
    ''' Returns DateTimePicker.Value, which is always a Date, so this never returns Nothing;
    ''' GetDateValue reads NewuctDate controls instead.
    ''' </summary>
    Friend Shared Function GetPickerValue(ByVal target As Object) As Date
        Return DirectCast(target, DateTimePicker).Value
    End Function

    ''' <summary>
    ''' Returns the same QualificationsGrid field as GetQualificationsGrid3, which
    ''' SetQualificationsGrid writes.
    ''' </summary>
    Friend Shared Function GetQualificationsGrid2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).QualificationsGrid
    End Function

    Friend Shared Function GetQualificationsGrid3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).QualificationsGrid
    End Function

    Friend Shared Function GetRates2Panel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).pnlRates2
    End Function

    ''' <summary>
    ''' Returns the same RatesGrid field as GetRatesGrid3, which SetRatesGrid writes as a uctGrid.
    ''' </summary>
    Friend Shared Function GetRatesGrid2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).RatesGrid
    End Function

    Friend Shared Function GetRatesGrid3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).RatesGrid
    End Function

    ''' <summary>
    ''' Reads nbtRefreshParallelMYOB, written by SetNewRefreshParallelButton.
    ''' </summary>
    Friend Shared Function GetRefreshParallelButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nbtRefreshParallelMYOB
    End Function

    ''' <summary>
    ''' Reads SelectDeselectAllDocumentsCheck; SetNewSelectDeselectAllDocumentsCheck writes
    ''' nckSelectDeselectAllDocuments instead.
    ''' </summary>
    Friend Shared Function GetSelectDeselectAllDocumentsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).SelectDeselectAllDocumentsCheck
    End Function

    ''' <summary>
    ''' Reads SendMobileAppEmailButton; SetNewSendMobileAppEmailButton writes nbtMobileNewSendEmail,
    ''' not this field.
    ''' </summary>
    Friend Shared Function GetSendMobileAppEmailButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).SendMobileAppEmailButton
    End Function

    ''' <summary>
    ''' Reads ServiceItemsCombo, written by SetServiceItemsCombo.
    ''' </summary>
    Friend Shared Function GetServiceItemsCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ServiceItemsCombo
    End Function

    ''' <summary>
    ''' Reads ncbServiceItems, written by SetNewServiceItemsCombo.
    ''' </summary>
    Friend Shared Function GetServiceItemsComboBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ncbServiceItems
    End Function

    ''' <summary>
    ''' Reads ShiftPerWeekCheck, written by SetShiftPerWeekCheck.
    ''' </summary>
    Friend Shared Function GetShiftPerWeekCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ShiftPerWeekCheck
    End Function

    ''' <summary>
    ''' Reads ShiftPerWeekUpDown, which SetShiftPerWeekBox writes.
    ''' </summary>
    Friend Shared Function GetShiftPerWeekUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ShiftPerWeekUpDown
    End Function

    ''' <summary>
    ''' Counts a List(Of ShiftTemplate); a template's splits use GetSplitCount, since List(Of
    ''' ShiftTemplate.Split) is a different type.
    ''' </summary>
    Friend Shared Function GetShiftTemplateCount2(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ObsaTo.Core.ShiftTemplate)).Count
    End Function

    Friend Shared Function GetSplitCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkSplit
    End Function

    ''' <summary>
    ''' pnlSplit_1 and pnlSplit_3 come from here and GetSplitPanel3, while pnlSplit_2 goes through
    ''' ReadSplitPanel2.
    ''' </summary>
    Friend Shared Function GetSplitPanel1(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).pnlSplit_1
    End Function

    Friend Shared Function GetSplitPanel3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).pnlSplit_3
    End Function

    ''' <summary>
    ''' Reads StartTemplateFromPicker, stored by SetStartTemplateFromPicker as a DateTimePicker, so
    ''' GetPickerValue can read its date.
    ''' </summary>
    Friend Shared Function GetStartTemplateFromPicker2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).StartTemplateFromPicker
    End Function

    Friend Shared Function GetStoreCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).StoreCombo
    End Function

    ''' <summary>
    ''' Reads _surnameTextBox; SetSurnameBox writes txtSurname, and ntbSurname comes from
    ''' GetSurnameTextBox2.
    ''' </summary>
    Friend Shared Function GetSurnameTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API)._surnameTextBox
    End Function

    Friend Shared Function GetSurnameTextBox2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntbSurname
    End Function

    ''' <summary>
    ''' Reads npaTABSLoc, written by SetNpaTabsLoc as a Panel; pnlTABSLoc is a separate panel.
    ''' </summary>
    Friend Shared Function GetTabLocations2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).npaTABSLoc
    End Function

    ''' <summary>
    ''' Returns the live TabPageCollection, so pages added or removed later show up through the same
    ''' reference.
    ''' </summary>
    Friend Shared Function GetTabPages2(ByVal target As Object) As Object
        Return DirectCast(target, TabControl).TabPages
    End Function

    Friend Shared Function GetTaxFreeThresholdCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkTaxFreeThreshold
    End Function

    Friend Shared Function GetTaxOffsetCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkTaxOffset
    End Function

    ''' <summary>
    ''' Reads ndtTemplateFrom, written by SetNewTemplateFromPicker.
    ''' </summary>
    Friend Shared Function GetTemplateFromPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ndtTemplateFrom
    End Function

    ''' <summary>
    ''' Reads TemplateNameCombo, written by SetTemplateNameCombo.
    ''' </summary>
    Friend Shared Function GetTemplateNameComboBox2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).TemplateNameCombo
    End Function

    Friend Shared Function GetTemplateWeekCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ncoTemplateWeek
    End Function

    Friend Shared Function GetTerminateDatePicker(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).dtpTerminate
    End Function

    Friend Shared Function GetTerminateDatePicker2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ndtTerminate
    End Function

    ''' <summary>
    ''' Reads ngcTerminate, written by SetNewTerminateCheck.
    ''' </summary>
    Friend Shared Function GetTerminateGroupBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ngcTerminate
    End Function

    Friend Shared Function GetTfnTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtTFN
    End Function

    Friend Shared Function GetUpdHours2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).updHours
    End Function

    Friend Shared Function GetUpdOverrideLimitHoursValue(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).updOverrideLimitHoursValue
    End Function

    ''' <summary>
    ''' Reads nchkUseLogBook, written by SetNewUseLogBookCheck; UseLogBookCheck is separate.
    ''' </summary>
    Friend Shared Function GetUseLogBookCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkUseLogBook
    End Function

    ''' <summary>
    ''' Reads UsePasswordCheck, written by SetUsePasswordCheck.
    ''' </summary>
    Friend Shared Function GetUsePasswordCheck2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).UsePasswordCheck
    End Function

    Friend Shared Function GetWithholdExtraUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).updWithholdExtra
    End Function

    ''' <summary>
    ''' Reads nudWorkday, written by SetNewWorkdayUpDown.
    ''' </summary>
    Friend Shared Function GetWorkdayNumeric(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nudWorkday
    End Function

    Friend Shared Function IsPayrollMode2() As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsPayrollMode()
    End Function

    ''' <summary>
    ''' Passes all seven arguments positionally to AvailabilityForm.LateGetMember, so their order
    ''' must match that routine's parameter list exactly.
    ''' </summary>
    Friend Shared Function LateGetMember3(ByVal target As Object, ByVal targetType As Type, ByVal memberName As Object, ByVal arguments As Object, ByVal argumentNames As Object, ByVal typeArguments As Object, ByVal copyBack As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.LateGetMember(target, targetType, memberName, arguments, argumentNames, typeArguments, copyBack)
    End Function

    ''' <summary>
    ''' value must be a ListView or Nothing: any other type throws before lvwAccruals changes, and
    ''' Nothing clears what GetAccrualsListView2 returns.
    ''' </summary>
    Friend Shared Sub SetAccrualsListView(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).lvwAccruals = DirectCast(value, ListView)
    End Sub

    ''' <summary>
    ''' Stores into AdjustButton, the field GetAdjustButton3 returns.
    ''' </summary>
    Friend Shared Sub SetAdjustButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).AdjustButton = DirectCast(value, Button)
    End Sub

    ''' <summary>
    ''' Stores into AllowDataGridView, the field GetAllowGridView returns.
    ''' </summary>
    Friend Shared Sub SetAllowGridView(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).AllowDataGridView = DirectCast(value, DataGridView)
    End Sub

    ''' <summary>
    ''' Casts value to Button before storing, so an IButtonControl that is not a Button throws here.
    ''' </summary>
    Friend Shared Sub SetCancelButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).CancelButton = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetCasLoadedLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).CasLoadedLabel = DirectCast(value, Label)
    End Sub

    ''' <summary>
    ''' Forwards to DayGroupForm.SetCheckBoxChecked with no cast here, so the accepted control types
    ''' are that routine's.
    ''' </summary>
    Friend Shared Sub SetCheckBoxChecked15(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetCheckBoxChecked(target, value)
    End Sub

    Friend Shared Sub SetContractorCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).chkContractor = DirectCast(value, CheckBox)
    End Sub

    ''' <summary>
    ''' Forwards to AvailabilityForm.SetControlEnabled; control is not cast on this side.
    ''' </summary>
    Friend Shared Sub SetControlEnabled9(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    ''' <summary>
    ''' Works on any Control, not just this form's fields, and replaces whatever Tag held; a
    ''' ListViewItem is not a Control, so its Tag goes through GetItemTag instead.
    ''' </summary>
    Friend Shared Sub SetControlTag2(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Control).Tag = value
    End Sub

    ''' <summary>
    ''' Stores into CopyFromAnotherWeekButton; nbtCopyTemplWeek is separate and set by
    ''' SetNewCopyFromAnotherWeekButton.
    ''' </summary>
    Friend Shared Sub SetCopyFromAnotherWeekButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).CopyFromAnotherWeekButton = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetCostCentreCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).CostCentreCombo = DirectCast(value, ComboBox)
    End Sub

    Friend Shared Sub SetCreateLeaveTemplateButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).CreateLeaveTemplateButton = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetDbParallelRefreshButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).DbParallelRefreshButton = DirectCast(value, Button)
    End Sub

    ''' <summary>
    ''' Stores into DepartmentCombo, the field GetDepartmentCombo2 returns.
    ''' </summary>
    Friend Shared Sub SetDepartmentCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).DepartmentCombo = DirectCast(value, ComboBox)
    End Sub

    ''' <summary>
    ''' Writes the same field as SetNgrDepartments with the same cast, so either one replaces what
    ''' GetDepartmentsGrid returns.
    ''' </summary>
    Friend Shared Sub SetDepartmentsGrid(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ngrDepartments = DirectCast(value, NewuctGrid)
    End Sub

    Friend Shared Sub SetDownloadServiceItemsButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).DownloadServiceItemsButton = DirectCast(value, Button)
    End Sub

    ''' <summary>
    ''' Stores into txtEmail; no getter here reads this field.
    ''' </summary>
    Friend Shared Sub SetEmailBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).txtEmail = DirectCast(value, TextBox)
    End Sub

    ''' <summary>
    ''' Requires a uctGroupCheck, while the similar nckEnableServiceItemsPerEmp field takes a
    ''' NewGroupCheck through SetNewEnableServiceItemsCheck.
    ''' </summary>
    Friend Shared Sub SetEnableServiceItemsPerEmpCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).EnableServiceItemsPerEmpCheck = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Sub SetEntitlementsListView(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).EntitlementsListView = DirectCast(value, ListView)
    End Sub

    Friend Shared Sub SetExcludeFromBudgetsCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ExcludeFromBudgetsCheck = DirectCast(value, CheckBox)
    End Sub

    ''' <summary>
    ''' Writes txtFirstName, while GetFirstNameTextBox reads ntbFirstName.
    ''' </summary>
    Friend Shared Sub SetFirstNameBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).txtFirstName = DirectCast(value, TextBox)
    End Sub

    Friend Shared Sub SetFlareIdLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).FlareIdLabel = DirectCast(value, Label)
    End Sub

    Friend Shared Sub SetFlareStatusCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).FlareStatusCombo = DirectCast(value, ComboBox)
    End Sub

    Friend Shared Sub SetHideFromNonAdminCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).HideFromNonAdminCheck = DirectCast(value, CheckBox)
    End Sub

    Friend Shared Sub SetHideOnClockListCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).HideOnClockListCheck = DirectCast(value, CheckBox)
    End Sub

    ''' <summary>
    ''' Writes HideOnEndOfDayCheck; GetHideOnEndOfDayCheck reads nckHideOnEndOfDay, so the two do
    ''' not round-trip.
    ''' </summary>
    Friend Shared Sub SetHideOnEndOfDayCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).HideOnEndOfDayCheck = DirectCast(value, CheckBox)
    End Sub

    Friend Shared Sub SetHideOnPayrollCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).HideOnPayrollCheck = DirectCast(value, CheckBox)
    End Sub

    Friend Shared Sub SetHideOnPrintedRosterCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).HideOnPrintedRosterCheck = DirectCast(value, CheckBox)
    End Sub

    Friend Shared Sub SetHoursLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).HoursLabel = DirectCast(value, Label)
    End Sub

    Friend Shared Sub SetLeaveStripsPanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).LeaveStripsPanel = DirectCast(value, Panel)
    End Sub

    ''' <summary>
    ''' Writes LimitHoursUpDown as a NumericUpDown, separate from the nudLimitHours field behind
    ''' GetLimitHoursNumeric.
    ''' </summary>
    Friend Shared Sub SetLimitHoursUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).LimitHoursUpDown = DirectCast(value, NumericUpDown)
    End Sub

    ''' <summary>
    ''' Writes LocationsListView, which GetLocationsListView2 does not read; that getter returns
    ''' nlvLocations.
    ''' </summary>
    Friend Shared Sub SetLocationsList(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).LocationsListView = DirectCast(value, ListView)
    End Sub

    Friend Shared Sub SetManualHoursButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ManualHoursButton = DirectCast(value, Button)
    End Sub

    ''' <summary>
    ''' Stores the uctGroupCheck that ReadManualHoursCheck returns.
    ''' </summary>
    Friend Shared Sub SetManualHoursCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ManualHoursCheck = DirectCast(value, uctGroupCheck)
    End Sub

    ''' <summary>
    ''' Has the same effect as SetNudMinHours; ReadMinHoursUpDown reads the result back, while
    ''' GetMinHrsUpDown reads a different field.
    ''' </summary>
    Friend Shared Sub SetMinHoursUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nudMinHours = DirectCast(value, NewNumericUpDown)
    End Sub

    ''' <summary>
    ''' Writes txtMobile; GetMobileTextBox reads MobileTextBox instead.
    ''' </summary>
    Friend Shared Sub SetMobileBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).txtMobile = DirectCast(value, TextBox)
    End Sub

    Friend Shared Sub SetMobileCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).MobileCheck = DirectCast(value, uctGroupCheck)
    End Sub

    ''' <summary>
    ''' Round-trips with GetMobileClientBox2 through txtMobileClient.
    ''' </summary>
    Friend Shared Sub SetMobileClientBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).txtMobileClient = DirectCast(value, TextBox)
    End Sub

    ''' <summary>
    ''' Round-trips with GetMobilePasswordBox2 through txtMobilePassword.
    ''' </summary>
    Friend Shared Sub SetMobilePasswordBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).txtMobilePassword = DirectCast(value, TextBox)
    End Sub

    Friend Shared Sub SetMobileUsernameBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).txtMobileUsername = DirectCast(value, TextBox)
    End Sub

    ''' <summary>
    ''' Round-trips with GetCancelButton2 through nbtCancel.
    ''' </summary>
    Friend Shared Sub SetNbtCancel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nbtCancel = DirectCast(value, NewButton)
    End Sub

    ''' <summary>
    ''' Round-trips with GetOverrideEmailSetCheckBox through nchkOverrideEmailSet.
    ''' </summary>
    Friend Shared Sub SetNchkOverrideEmailSet(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideEmailSet = DirectCast(value, NewGroupCheck)
    End Sub

    ''' <summary>
    ''' Round-trips with ReadOverrideExcludeFromBudgetsSet through
    ''' nchkOverrideExcludeFromBudgetsSet.
    ''' </summary>
    Friend Shared Sub SetNchkOverrideExcludeFromBudgetsSet(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideExcludeFromBudgetsSet = DirectCast(value, NewGroupCheck)
    End Sub

    ''' <summary>
    ''' Has the same effect as SetNewExcludeFromBudgetsCheck: both write
    ''' nchkOverrideExcludeFromBudgetsValue from a NewCheckBox.
    ''' </summary>
    Friend Shared Sub SetNchkOverrideExcludeFromBudgetsValue(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideExcludeFromBudgetsValue = DirectCast(value, NewCheckBox)
    End Sub

    Friend Shared Sub SetNchkOverrideHideFromNonAdminValue(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideHideFromNonAdminValue = DirectCast(value, NewCheckBox)
    End Sub

    Friend Shared Sub SetNchkOverrideHideOnClockListSet(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideHideOnClockListSet = DirectCast(value, NewGroupCheck)
    End Sub

    Friend Shared Sub SetNchkOverrideMinHoursSet(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideMinHoursSet = DirectCast(value, NewGroupCheck)
    End Sub

    Friend Shared Sub SetNckLimitHours(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nckLimitHours = DirectCast(value, NewGroupCheck)
    End Sub

    Friend Shared Sub SetNckMinHours(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nckMinHours = DirectCast(value, NewGroupCheck)
    End Sub

    ''' <summary>
    ''' Stores the NewCombo that ReadDepartmentCombo returns; DepartmentCombo is a separate ComboBox
    ''' field.
    ''' </summary>
    Friend Shared Sub SetNcoDepartment(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ncoDepartment = DirectCast(value, NewCombo)
    End Sub

    ''' <summary>
    ''' Stores the NewCombo that ReadPayLevelAutoAdjust returns.
    ''' </summary>
    Friend Shared Sub SetNcoPayLevelAutoAdjust(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ncoPayLevelAutoAdjust = DirectCast(value, NewCombo)
    End Sub

    Friend Shared Sub SetNewAccrualsListView(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nlvAccruals = DirectCast(value, NewListView)
    End Sub

    Friend Shared Sub SetNewAdjustButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nbtAdjust = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetNewClockOnPasswordCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nckClockOnWithPassword = DirectCast(value, NewCheckBox)
    End Sub

    ''' <summary>
    ''' Any logic in NewCombo's SelectedIndex setter, such as change handlers, runs synchronously
    ''' inside this call.
    ''' </summary>
    Friend Shared Sub SetNewComboSelectedIndex(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, NewCombo).SelectedIndex = value
    End Sub

    ''' <summary>
    ''' Counterpart of GetNewComboSelectedValue; the value is assigned without conversion.
    ''' </summary>
    Friend Shared Sub SetNewComboSelectedValue(ByVal target As Object, ByVal value As Object)
        DirectCast(target, NewCombo).SelectedValue = value
    End Sub

    Friend Shared Sub SetNewContractedHoursCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ngcContractedHours = DirectCast(value, NewGroupCheck)
    End Sub

    Friend Shared Sub SetNewContractorCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nckContractor = DirectCast(value, NewCheckBox)
    End Sub

    Friend Shared Sub SetNewCostCentreCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ncoCostCentre = DirectCast(value, NewCombo)
    End Sub

    Friend Shared Sub SetNewCostCentreLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nlbCostCentre = DirectCast(value, NewLabel)
    End Sub

    Friend Shared Sub SetNewDeleteTemplateButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nbtDeleteTemplate = DirectCast(value, NewButton)
    End Sub

    ''' <summary>
    ''' Writes ntbDisplayName, while GetDisplayNameBox reads txtDisplayName, so the two do not
    ''' round-trip.
    ''' </summary>
    Friend Shared Sub SetNewDisplayNameBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ntbDisplayName = DirectCast(value, NewTextBox)
    End Sub

    Friend Shared Sub SetNewDocumentsListView(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nlvDocuments = DirectCast(value, NewListView)
    End Sub

    Friend Shared Sub SetNewDownloadServiceItemsButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nbtDownloadServiceItems = DirectCast(value, NewButton)
    End Sub

    ''' <summary>
    ''' Writes ntbMobileNewUsernameEmail, the field GetNewEmailTextBox reads, despite this setter's
    ''' shorter name.
    ''' </summary>
    Friend Shared Sub SetNewEmailBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ntbMobileNewUsernameEmail = DirectCast(value, NewTextBox)
    End Sub

    Friend Shared Sub SetNewEnableServiceItemsCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nckEnableServiceItemsPerEmp = DirectCast(value, NewGroupCheck)
    End Sub

    ''' <summary>
    ''' Same field and cast as SetNchkOverrideExcludeFromBudgetsValue; either can be used.
    ''' </summary>
    Friend Shared Sub SetNewExcludeFromBudgetsCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideExcludeFromBudgetsValue = DirectCast(value, NewCheckBox)
    End Sub

    Friend Shared Sub SetNewFlareBasisLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nlblFlareBasis = DirectCast(value, NewLabel)
    End Sub

    Friend Shared Sub SetNewFlareIdLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nlblFlareID = DirectCast(value, NewLabel)
    End Sub

    Friend Shared Sub SetNewGenderCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ncoGender = DirectCast(value, NewCombo)
    End Sub

    ''' <summary>
    ''' Writes nckHideFromNonAdmin, not HideFromNonAdminCheck and not OverrideHideFromNonAdminCheck.
    ''' </summary>
    Friend Shared Sub SetNewHideFromNonAdminCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nckHideFromNonAdmin = DirectCast(value, NewCheckBox)
    End Sub

    ''' <summary>
    ''' Writes nchkOverrideHideOnClockListValue, the field GetOverrideHideOnClockListValueCheckBox
    ''' and ReadOverrideHideOnClockListValue return.
    ''' </summary>
    Friend Shared Sub SetNewHideOnClockListCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideHideOnClockListValue = DirectCast(value, NewCheckBox)
    End Sub

    Friend Shared Sub SetNewHideOnEndOfDayCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nckHideOnEndOfDay = DirectCast(value, NewCheckBox)
    End Sub

    ''' <summary>
    ''' Writes nbtManualHours, separate from the ManualHoursButton field behind
    ''' GetManualHoursButton2.
    ''' </summary>
    Friend Shared Sub SetNewManualHoursButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nbtManualHours = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetNewMobileAppCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).NewMobileAppCheck = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Sub SetNewMobileBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ntbMobile = DirectCast(value, NewTextBox)
    End Sub

    ''' <summary>
    ''' Writes ntbMobileOldPassword; username and client in the same group go through
    ''' SetNewMobileUsernameBox and GetMobileOldClientTextBox.
    ''' </summary>
    Friend Shared Sub SetNewMobileOldPasswordBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ntbMobileOldPassword = DirectCast(value, NewTextBox)
    End Sub

    Friend Shared Sub SetNewOverrideHideFromNonAdminSetCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideHideFromNonAdminSet = DirectCast(value, NewGroupCheck)
    End Sub

    ''' <summary>
    ''' Casts to NewGroupCheck, not NewCheckBox, for nchkOverrideMinHoursValue, matching what
    ''' GetOverrideMinHoursValueCheckBox returns.
    ''' </summary>
    Friend Shared Sub SetNewOverrideMinHoursValue(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideMinHoursValue = DirectCast(value, NewGroupCheck)
    End Sub

    Friend Shared Sub SetNewParallelPayrollCodeLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nlblParallelPayrollCode = DirectCast(value, NewLabel)
    End Sub

    Friend Shared Sub SetNewParallelPayrollCodeTextBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ntbParallelPayrollCode = DirectCast(value, NewTextBox)
    End Sub

    Friend Shared Sub SetNewPayGroupCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ncoPayGroup = DirectCast(value, NewCombo)
    End Sub

    Friend Shared Sub SetNewPayrollCodeTextBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ntbPayrollCode = DirectCast(value, NewTextBox)
    End Sub

    ''' <summary>
    ''' Writes ngrQualifications as a NewFlexGrid, separate from the C1FlexGrid QualificationsGrid
    ''' field that SetQualificationsGrid sets.
    ''' </summary>
    Friend Shared Sub SetNewQualificationsGrid(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ngrQualifications = DirectCast(value, NewFlexGrid)
    End Sub

    ''' <summary>
    ''' Writes ngrRates as a NewuctGrid, separate from the uctGrid RatesGrid field behind
    ''' GetRatesGrid2.
    ''' </summary>
    Friend Shared Sub SetNewRatesGrid(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ngrRates = DirectCast(value, NewuctGrid)
    End Sub

    ''' <summary>
    ''' Writes nbtRefreshMYOB; the parallel button nbtRefreshParallelMYOB goes through
    ''' SetNewRefreshParallelButton.
    ''' </summary>
    Friend Shared Sub SetNewRefreshMyobButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nbtRefreshMYOB = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetNewRefreshParallelButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nbtRefreshParallelMYOB = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetNewSelectDeselectAllDocumentsCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nckSelectDeselectAllDocuments = DirectCast(value, NewCheckBox)
    End Sub

    Friend Shared Sub SetNewServiceItemsCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ncbServiceItems = DirectCast(value, NewCombo)
    End Sub

    Friend Shared Sub SetNewTemplateFromPicker(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ndtTemplateFrom = DirectCast(value, NewDateTimePicker)
    End Sub

    Friend Shared Sub SetNewTerminateCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ngcTerminate = DirectCast(value, NewGroupCheck)
    End Sub

    Friend Shared Sub SetNewUseLogBookCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nchkUseLogBook = DirectCast(value, NewCheckBox)
    End Sub

    Friend Shared Sub SetNewWorkdayUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nudWorkday = DirectCast(value, NewNumericUpDown)
    End Sub

    ''' <summary>
    ''' Same field and cast as SetDepartmentsGrid.
    ''' </summary>
    Friend Shared Sub SetNgrDepartments(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ngrDepartments = DirectCast(value, NewuctGrid)
    End Sub

    ''' <summary>
    ''' Stores the NewGroupCheck that GetShiftPerWeekLabel returns, whatever that getter's name
    ''' suggests.
    ''' </summary>
    Friend Shared Sub SetNlchkShiftPerWeek(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nlchkShiftPerWeek = DirectCast(value, NewGroupCheck)
    End Sub

    ''' <summary>
    ''' Writes NotesTextBox; ntbStaffNotes is separate and goes through SetNtbStaffNotes and
    ''' ReadStaffNotes.
    ''' </summary>
    Friend Shared Sub SetNotesTextBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).NotesTextBox = DirectCast(value, TextBox)
    End Sub

    Friend Shared Sub SetNpaTabsLoc(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).npaTABSLoc = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetNtbStaffNotes(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ntbStaffNotes = DirectCast(value, NewTextBox)
    End Sub

    ''' <summary>
    ''' Round-trips with GetTabsLocationTextBox through ntbTABSLoc.
    ''' </summary>
    Friend Shared Sub SetNtbTabsLoc(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ntbTABSLoc = DirectCast(value, NewTextBox)
    End Sub

    ''' <summary>
    ''' Round-trips with ReadOverrideMobileValue through ntxtOverrideMobileValue.
    ''' </summary>
    Friend Shared Sub SetNtxtOverrideMobileValue(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ntxtOverrideMobileValue = DirectCast(value, NewTextBox)
    End Sub

    Friend Shared Sub SetNudLimitHours(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nudLimitHours = DirectCast(value, NewNumericUpDown)
    End Sub

    ''' <summary>
    ''' Same field and cast as SetMinHoursUpDown.
    ''' </summary>
    Friend Shared Sub SetNudMinHours(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nudMinHours = DirectCast(value, NewNumericUpDown)
    End Sub

    Friend Shared Sub SetNudOverrideHours(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nudOverrideHours = DirectCast(value, NewNumericUpDown)
    End Sub

    Friend Shared Sub SetNupdOverrideMinHoursValue(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nupdOverrideMinHoursValue = DirectCast(value, NewNumericUpDown)
    End Sub

    ''' <summary>
    ''' Writes OtherStoresListView; nlvAlsoWorksAt is set by SetNewOtherStoresListView.
    ''' </summary>
    Friend Shared Sub SetOtherStoresListView(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).OtherStoresListView = DirectCast(value, ListView)
    End Sub

    Friend Shared Sub SetOverrideCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).OverrideCheck = DirectCast(value, uctGroupCheck)
    End Sub

    ''' <summary>
    ''' Round-trips with GetChkOverrideExcludeFromBudgetsSet2 through
    ''' chkOverrideExcludeFromBudgetsSet.
    ''' </summary>
    Friend Shared Sub SetOverrideExcludeFromBudgetsSetCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).chkOverrideExcludeFromBudgetsSet = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Sub SetOverrideExcludeFromBudgetsValueCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).chkOverrideExcludeFromBudgetsValue = DirectCast(value, CheckBox)
    End Sub

    ''' <summary>
    ''' Writes OverrideHideFromNonAdminSetCheck, not the chkOverrideHideFromNonAdminSet field that
    ''' GetChkOverrideHideFromNonAdminSet2 reads.
    ''' </summary>
    Friend Shared Sub SetOverrideHideFromNonAdminSetCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).OverrideHideFromNonAdminSetCheck = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Sub SetOverrideMinHoursValueCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).OverrideMinHoursValueCheck = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Sub SetParallelPayrollCodeLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ParallelPayrollCodeLabel = DirectCast(value, Label)
    End Sub

    ''' <summary>
    ''' Stores a uctDate, which is a different type from the NewuctDate that
    ''' SetNewPayLevelAutoAdjustPicker stores in ndtPayLevelAutoAdjust.
    ''' </summary>
    Friend Shared Sub SetPayLevelAutoAdjustDatePicker(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).PayLevelAutoAdjustDatePicker = DirectCast(value, uctDate)
    End Sub

    Friend Shared Sub SetPayrollCodeTextBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).PayrollCodeTextBox = DirectCast(value, TextBox)
    End Sub

    Friend Shared Sub SetPrintAccrualsButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).PrintAccrualsButton = DirectCast(value, Button)
    End Sub

    ''' <summary>
    ''' Needs a C1FlexGrid, the type the C1.Win.C1FlexGrid import brings in; GetQualificationsGrid2
    ''' and GetQualificationsGrid3 read it back.
    ''' </summary>
    Friend Shared Sub SetQualificationsGrid(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).QualificationsGrid = DirectCast(value, C1FlexGrid)
    End Sub

    ''' <summary>
    ''' Needs a uctGrid, the type GetCell, GetUsrRow and GetRowAddCount work with.
    ''' </summary>
    Friend Shared Sub SetRatesGrid(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).RatesGrid = DirectCast(value, uctGrid)
    End Sub

    Friend Shared Sub SetSelectDeselectAllDocumentsCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).SelectDeselectAllDocumentsCheck = DirectCast(value, CheckBox)
    End Sub

    Friend Shared Sub SetServiceItemsCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ServiceItemsCombo = DirectCast(value, ComboBox)
    End Sub

    Friend Shared Sub SetShiftPerWeekCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ShiftPerWeekCheck = DirectCast(value, uctGroupCheck)
    End Sub

    ''' <summary>
    ''' Writes StartDatePicker as a uctDate; ndtStartDate is separate and goes through
    ''' SetNewStartDatePicker.
    ''' </summary>
    Friend Shared Sub SetStartDatePicker(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).StartDatePicker = DirectCast(value, uctDate)
    End Sub

    ''' <summary>
    ''' Needs a DateTimePicker, so GetPickerValue works on the stored control.
    ''' </summary>
    Friend Shared Sub SetStartTemplateFromPicker(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).StartTemplateFromPicker = DirectCast(value, DateTimePicker)
    End Sub

    ''' <summary>
    ''' Writes txtSurname, which neither GetSurnameTextBox nor GetSurnameTextBox2 reads.
    ''' </summary>
    Friend Shared Sub SetSurnameBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).txtSurname = DirectCast(value, TextBox)
    End Sub

    Friend Shared Sub SetTemplateNameCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).TemplateNameCombo = DirectCast(value, ComboBox)
    End Sub

    ''' <summary>
    ''' Writes TerminateCheck, separate from chkTerminate and ngcTerminate.
    ''' </summary>
    Friend Shared Sub SetTerminateCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).TerminateCheck = DirectCast(value, uctGroupCheck)
    End Sub

    ''' <summary>
    ''' Forwards both arguments untyped to modXero.SetTextBoxText; nothing is converted here.
    ''' </summary>
    Friend Shared Sub SetTextBoxText6(ByVal textBox As Object, ByVal text As Object)
        Global.WelroDex.Xero.modXero.SetTextBoxText(textBox, text)
    End Sub

    Friend Shared Sub SetUseLogBookCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).UseLogBookCheck = DirectCast(value, CheckBox)
    End Sub

    Friend Shared Sub SetUsePasswordCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).UsePasswordCheck = DirectCast(value, CheckBox)
    End Sub

    ''' <summary>
    ''' Setting Visible to True on a control inside a hidden parent still leaves it off screen, and
    ''' reading Visible back then gives False.
    ''' </summary>
    Friend Shared Sub SetVisible(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Control).Visible = value
    End Sub

    ''' <summary>
    ''' Converts through the RosterHelpers shared with ToBool; the rule for Nothing is that
    ''' routine's.
    ''' </summary>
    Friend Shared Function ToStringValue8(ByVal text As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ToStringValue(text)
    End Function

    ''' <summary>
    ''' Passes a and BeforeDate unchanged to the accrual module's WasStaffTerminatedBefore.
    ''' </summary>
    Friend Shared Function WasStaffTerminatedBefore2(ByVal a As Object, ByVal BeforeDate As Date) As Boolean
        Return Global.WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.WasStaffTerminatedBefore(a, BeforeDate)
    End Function

    ''' <summary>
    ''' target must be a uctGrid.rowAddInfo, the type nested in uctGrid, not the grid itself.
    ''' </summary>
    Friend Shared Function GetRowAddCount(ByVal target As Object) As Integer
        Return DirectCast(target, uctGrid.rowAddInfo).Count
    End Function

    ''' <summary>
    ''' Reads ndtPayLevelAutoAdjust, written by SetNewPayLevelAutoAdjustPicker as a NewuctDate.
    ''' </summary>
    Friend Shared Function GetPayLevelAutoAdjustPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ndtPayLevelAutoAdjust
    End Function

    Friend Shared Sub SetNewPayLevelAutoAdjustPicker(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ndtPayLevelAutoAdjust = DirectCast(value, NewuctDate)
    End Sub

    ''' <summary>
    ''' Fetches rows through clsGenericAccrImport, the same module GetRowCount counts with.
    ''' </summary>
    Friend Shared Function GetGridRows11(ByVal grid As Object) As Object
        Return Global.WelroDex.clsGenericAccrImport.GetGridRows(grid)
    End Function

    ''' <summary>
    ''' Needs a List(Of ListViewItem); a ListView's own Items collection is a different type and
    ''' fails the cast.
    ''' </summary>
    Friend Shared Function GetListViewItemCount2(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ListViewItem)).Count
    End Function

    ''' <summary>
    ''' Counts a List(Of ShiftTemplate.Split), separate from GetShiftTemplateCount2's template list.
    ''' </summary>
    Friend Shared Function GetSplitCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ObsaTo.Core.ShiftTemplate.Split)).Count
    End Function

    ''' <summary>
    ''' Returns NewuctDate.Value as Object, whereas GetPickerValue returns a typed Date from a
    ''' DateTimePicker.
    ''' </summary>
    Friend Shared Function GetDateValue(ByVal target As Object) As Object
        Return DirectCast(target, NewuctDate).Value
    End Function

    ''' <summary>
    ''' Returns the displayed text; GetSortedComboKey reads the SelectedKey of the same control
    ''' type.
    ''' </summary>
    Friend Shared Function GetSortedComboText(ByVal target As Object) As Object
        Return DirectCast(target, uctSortedCombo).Text
    End Function

    ''' <summary>
    ''' Goes to App.RosterHelpers.ConcatStrings, the same RosterHelpers that CompareStrings20 uses.
    ''' </summary>
    Friend Shared Function ConcatTwoStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    ''' <summary>
    ''' A Nothing caption takes the two-argument Show, so buttons, icon and defaultButton are not
    ''' passed at all: ShowMessage(form, "Saved", , MessageBoxButtons.YesNo) sends only the owner
    ''' and text. With a caption, all six values go through, each converted with CStr first. owner
    ''' must implement IWin32Window or be Nothing.
    ''' </summary>
    Friend Shared Function ShowMessage(ByVal owner As Object, ByVal text As Object, Optional ByVal caption As Object = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        If caption Is Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text))
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon, defaultButton)
    End Function

    ''' <summary>
    ''' Decimal.Compare gives a negative result for (2.5, 3), a positive one for (3, 2.5), and zero
    ''' for 1.0 against 1.00, since trailing zeros are ignored.
    ''' </summary>
    Friend Shared Function CompareDecimals(ByVal first As Decimal, ByVal second As Decimal) As Integer
        Return Decimal.Compare(first, second)
    End Function

    ''' <summary>
    ''' CDate parses strings under the current culture and throws InvalidCastException for text that
    ''' is not a date; a value that is already a Date passes through unchanged.
    ''' </summary>
    Friend Shared Function TextToDate(ByVal text As Object) As Date
        Return CDate(text)
    End Function

    ''' <summary>
    ''' The Read* getters from here on work like the Get* ones: a cast to the form, then one field
    ''' returned.
    ''' </summary>
    Friend Shared Function ReadAccountNameLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).lblAccountName
    End Function

    Friend Shared Function ReadAccountNameTextBox0(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtAccountName_0
    End Function

    Friend Shared Function ReadAccountNoTextBox0(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtAccountNo_0
    End Function

    ''' <summary>
    ''' Returns the BSB text box, whose text callers can check with IsValidBsb.
    ''' </summary>
    Friend Shared Function ReadBsbTextBox0(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtBSB_0
    End Function

    ''' <summary>
    ''' Reads ncoDepartment, the NewCombo that SetNcoDepartment stores, not DepartmentCombo.
    ''' </summary>
    Friend Shared Function ReadDepartmentCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ncoDepartment
    End Function

    ''' <summary>
    ''' Same field as GetDepartmentsGrid.
    ''' </summary>
    Friend Shared Function ReadDepartmentsGroup(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ngrDepartments
    End Function

    Friend Shared Function ReadDollarsLabel0(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).lblDollars_0
    End Function

    Friend Shared Function ReadDollarsLabel1(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).lblDollars_1
    End Function

    Friend Shared Function ReadDollarsLabel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).lblDollars_2
    End Function

    Friend Shared Function ReadFundAbn(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtFundABN
    End Function

    Friend Shared Function ReadFundAccountName(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtFundAccountName
    End Function

    Friend Shared Function ReadFundAddressLine1(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtFundAddressLine1
    End Function

    Friend Shared Function ReadFundAddressLine2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtFundAddressLine2
    End Function

    Friend Shared Function ReadFundBsb(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtFundBSB
    End Function

    Friend Shared Function ReadFundName(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtFundName
    End Function

    Friend Shared Function ReadFundPostcode(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtFundPostcode
    End Function

    ''' <summary>
    ''' cboFundState is the only combo among the fund fields here; the others are text boxes.
    ''' </summary>
    Friend Shared Function ReadFundState(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).cboFundState
    End Function

    Friend Shared Function ReadFundSuburb(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).txtFundSuburb
    End Function

    ''' <summary>
    ''' Label for the field ReadFundUsIorEsaText returns.
    ''' </summary>
    Friend Shared Function ReadFundUsIorEsaLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).lblFundUSIorESA
    End Function

    ''' <summary>
    ''' Reads ManualHoursCheck, stored by SetManualHoursCheck; nckManualHours, from
    ''' ReadNckManualHours, is separate.
    ''' </summary>
    Friend Shared Function ReadManualHoursCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ManualHoursCheck
    End Function

    ''' <summary>
    ''' Label for the field ReadMemberNo returns.
    ''' </summary>
    Friend Shared Function ReadMemberNoLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).lblMemberNo
    End Function

    ''' <summary>
    ''' Reads nudMinHours, written by both SetMinHoursUpDown and SetNudMinHours.
    ''' </summary>
    Friend Shared Function ReadMinHoursUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nudMinHours
    End Function

    Friend Shared Function ReadNckManualHours(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nckManualHours
    End Function

    Friend Shared Function ReadOverrideEmailValue(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntxtOverrideEmailValue
    End Function

    Friend Shared Function ReadOverrideExcludeFromBudgetsSet(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideExcludeFromBudgetsSet
    End Function

    ''' <summary>
    ''' Same field as GetExcludeFromBudgetsCheck2.
    ''' </summary>
    Friend Shared Function ReadOverrideExcludeFromBudgetsValue(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideExcludeFromBudgetsValue
    End Function

    Friend Shared Function ReadOverrideHideOnClockListValue(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideHideOnClockListValue
    End Function

    Friend Shared Function ReadOverrideMobileSet(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nchkOverrideMobileSet
    End Function

    Friend Shared Function ReadOverrideMobileValue(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntxtOverrideMobileValue
    End Function

    Friend Shared Function ReadPayLevelAutoAdjust(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ncoPayLevelAutoAdjust
    End Function

    Friend Shared Function ReadPercentLabel1(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).lblPercent_1
    End Function

    Friend Shared Function ReadPercentLabel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).lblPercent_2
    End Function

    ''' <summary>
    ''' Reads nlupdShiftPerWeek, separate from the ShiftPerWeekUpDown field behind
    ''' GetShiftPerWeekUpDown.
    ''' </summary>
    Friend Shared Function ReadShiftPerWeekUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlupdShiftPerWeek
    End Function

    Friend Shared Function ReadSplitByPercentCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkSplitByPercent
    End Function

    ''' <summary>
    ''' The middle split panel, next to pnlSplit_1 and pnlSplit_3 from GetSplitPanel1 and
    ''' GetSplitPanel3.
    ''' </summary>
    Friend Shared Function ReadSplitPanel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).pnlSplit_2
    End Function

    Friend Shared Function ReadStaffNotes(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntbStaffNotes
    End Function

    ''' <summary>
    ''' Reads updSplit, which is separate from the indexed updSplit_0 to updSplit_2 fields behind
    ''' GetSplitUpDown0 through GetSplitUpDown2.
    ''' </summary>
    Friend Shared Function ReadUpdSplit(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).updSplit
    End Function

    Friend Shared Function ReadUpdWdl(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).updWDL
    End Function

    ''' <summary>
    ''' Needs a uctSortedCombo; returns its key rather than the display text from
    ''' GetSortedComboText.
    ''' </summary>
    Friend Shared Function GetSortedComboKey(ByVal combo As Object) As Object
        Return DirectCast(combo, Global.WelroDex.uctSortedCombo).SelectedKey
    End Function

    ''' <summary>
    ''' Converts siteName with CStr before searching, so a non-String name is matched by its text
    ''' form; the not-found result is clSites' own.
    ''' </summary>
    Friend Shared Function IndexOfSite(ByVal sites As Object, ByVal siteName As Object) As Integer
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    ''' <summary>
    ''' The True argument is passed on to SkinFormAndFitScreen unchanged; form must be a Form.
    ''' </summary>
    Friend Shared Sub ApplyFormLayout(ByVal form As Object)
        Helpers2.SkinModule.SkinFormAndFitScreen(DirectCast(form, Form), True)
    End Sub

    ''' <summary>
    ''' access must be a clAccess.
    ''' </summary>
    Friend Shared Function CheckAllowedPayrollOrHR(ByVal access As Object) As Boolean
        Return DirectCast(access, clAccess).AllowedPayrollOrHR()
    End Function

    ''' <summary>
    ''' Calls an instance method on the form, so unlike most getters it runs code on target instead
    ''' of just reading a field.
    ''' </summary>
    Friend Shared Function FocusPayrollOrHRError(ByVal target As Object) As Boolean
        Return DirectCast(target, frmNewLookStaffEdit_API).PayrollOrHRErrorFocus()
    End Function

    ''' <summary>
    ''' parent must implement frmStaffEdit_API.iParent; the three arguments go to ExtCheckUpdateOK
    ''' in order, and its result comes back untyped.
    ''' </summary>
    Friend Shared Function CheckUpdateOk(ByVal parent As Object, ByVal fullSiteName As String, ByVal fullName As String, ByVal creating As Boolean) As Object
        Return DirectCast(parent, frmStaffEdit_API.iParent).ExtCheckUpdateOK(fullSiteName, fullName, creating)
    End Function

    ''' <summary>
    ''' Each part goes through CStr before joining, so ("A", 1, "B", 2) gives "A1B2".
    ''' </summary>
    Friend Shared Function ConcatStrings13(ByVal first As Object, ByVal second As Object, ByVal third As Object, ByVal fourth As Object) As Object
        Return CStr(first) & CStr(second) & CStr(third) & CStr(fourth)
    End Function

    ''' <summary>
    ''' Works on any Control despite the name; Control.Focus's Boolean result is thrown away, so a
    ''' control that cannot take focus fails silently.
    ''' </summary>
    Friend Shared Sub FocusNewTextBox(ByVal target As Object)
        DirectCast(target, Control).Focus()
    End Sub

    ''' <summary>
    ''' Uses Control.Select instead of Focus; no result is returned either way.
    ''' </summary>
    Friend Shared Sub SelectControl(ByVal target As Object)
        DirectCast(target, Control).Select()
    End Sub

    ''' <summary>
    ''' RuntimeHelpers.GetObjectValue returns a fresh boxed copy when value is a boxed value type
    ''' and the same reference otherwise.
    ''' </summary>
    Friend Shared Function GetObjectValueCopy(ByVal value As Object) As Object
        Return System.Runtime.CompilerServices.RuntimeHelpers.GetObjectValue(value)
    End Function

    ''' <summary>
    ''' The indexer takes the column first, the reverse of GetGridCell4, so GetCell(grid, 2, 5)
    ''' reads column 2 of row 5.
    ''' </summary>
    Friend Shared Function GetCell(ByVal grid As Object, ByVal colIndex As Integer, ByVal rowIndex As Integer) As Object
        Return DirectCast(grid, uctGrid)(colIndex, rowIndex)
    End Function

    ''' <summary>
    ''' Reads usrRows at rowIndex; the valid range is whatever usrRows holds.
    ''' </summary>
    Friend Shared Function GetUsrRow(ByVal grid As Object, ByVal rowIndex As Integer) As Object
        Return DirectCast(grid, uctGrid).usrRows(rowIndex)
    End Function

    ''' <summary>
    ''' ControlCollection's string indexer matches the Name key without regard to case, searches
    ''' only the direct children, and returns Nothing when no child matches.
    ''' </summary>
    Friend Shared Function GetControlByName(ByVal controls As Object, ByVal name As String) As Object
        Return DirectCast(controls, Control.ControlCollection)(name)
    End Function

    ''' <summary>
    ''' Passes siteName to clGarviDexSettings.GetFullSiteName; the result comes back as Object.
    ''' </summary>
    Friend Shared Function GetFullSiteName10(ByVal settings As Object, ByVal siteName As String) As Object
        Return DirectCast(settings, clGarviDexSettings).GetFullSiteName(siteName)
    End Function

    ''' <summary>
    ''' Together with GetSiteUsageAt, lets callers walk a SiteUsage without knowing its type.
    ''' </summary>
    Friend Shared Function GetSiteItemCount(ByVal usage As Object) As Integer
        Return DirectCast(usage, StaffUtilsv2_0.modAPIStaffv2_0.SiteUsage).Count
    End Function

    Friend Shared Function GetSiteUsageAt(ByVal usage As Object, ByVal index As Integer) As Object
        Return DirectCast(usage, StaffUtilsv2_0.modAPIStaffv2_0.SiteUsage)(index)
    End Function

    ''' <summary>
    ''' details must implement the non-generic ICollection; a collection that offers only
    ''' ICollection(Of T) fails the cast.
    ''' </summary>
    Friend Shared Function GetSiteUsageDetailCount(ByVal details As Object) As Integer
        Return DirectCast(details, ICollection).Count
    End Function

    ''' <summary>
    ''' Reads a SiteUsage.Item such as GetSiteUsageAt returns; GetPaysheetStartDates reads the
    ''' paysheet counterpart from the same item.
    ''' </summary>
    Friend Shared Function GetTimesheetStartDates(ByVal item As Object) As Object
        Return DirectCast(item, StaffUtilsv2_0.modAPIStaffv2_0.SiteUsage.Item).GetTimesheetStartDatesString
    End Function

    Friend Shared Function GetPaysheetStartDates(ByVal item As Object) As Object
        Return DirectCast(item, StaffUtilsv2_0.modAPIStaffv2_0.SiteUsage.Item).GetPaysheetStartDatesString
    End Function

    ''' <summary>
    ''' Weekday counts from firstDay as 1, so a date on a Monday gives 1 with FirstDayOfWeek.Monday
    ''' and 2 with FirstDayOfWeek.Sunday.
    ''' </summary>
    Friend Shared Function GetWeekday(ByVal value As Date, ByVal firstDay As FirstDayOfWeek) As Integer
        Return Weekday(value, firstDay)
    End Function

    ''' <summary>
    ''' group must be a clGroups.clGroup; GroupUsesFortnightlySalary asks the same object about
    ''' fortnightly pay.
    ''' </summary>
    Friend Shared Function GroupUsesWeeklySalary(ByVal group As Object) As Boolean
        Return DirectCast(group, clGroups.clGroup).UsesWeeklySalary()
    End Function

    Friend Shared Function GroupUsesFortnightlySalary(ByVal group As Object) As Boolean
        Return DirectCast(group, clGroups.clGroup).UsesFortnightlySalary()
    End Function

    ''' <summary>
    ''' All three strings are passed to clPayLevels.IndexOf in order; GetLevelCount counts a list of
    ''' clLevel, not this collection.
    ''' </summary>
    Friend Shared Function IndexOfLevel(ByVal levels As Object, ByVal name As String, ByVal payGroup As String, ByVal batch As String) As Integer
        Return DirectCast(levels, clPayLevels).IndexOf(name, payGroup, batch)
    End Function

    ''' <summary>
    ''' The licence for the last tab: the program holds no licence data of its own to answer it,
    ''' so the tab stays unlicensed (the check stays in force).
    ''' </summary>
    Friend Shared Function IsLicensed() As Boolean
        Return False
    End Function

    Friend Shared Function IsNotEqual(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Boolean
        ' CompareString with textCompare True ignores case, so ("Abc", "abc", True) returns False
        ' and ("Abc", "abc", False) returns True.
        Return Microsoft.VisualBasic.CompilerServices.Operators.CompareString(CStr(left), CStr(right), textCompare) <> 0
    End Function

    Friend Shared Function TabPagesContain(ByVal pages As Object, ByVal page As Object) As Boolean
        ' Contains matches the same TabPage instance; a different page object with the same text
        ' is not found.
        Return DirectCast(pages, TabControl.TabPageCollection).Contains(DirectCast(page, TabPage))
    End Function

    Friend Shared Function ToEntryArray(ByVal items As Object) As Object
        ' ToArray copies the list, so changes made to the list later do not reach the array, and
        ' an empty list gives a zero-length array.
        Return DirectCast(items, List(Of LookupItem)).ToArray()
    End Function

    Friend Shared Function GetMainScrollPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).scrMain
    End Function

    Friend Shared Function GetPaymentLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).nlpPayment
    End Function

    Friend Shared Function GetAllowDeductGroupBox(ByVal target As Object) As Object
        ' Reads ngrAllowDeduct, which SetNewAllowGridView stores as a NewDataGridView.
        Return DirectCast(target, frmNewLookStaffEdit_API).ngrAllowDeduct
    End Function

    Friend Shared Sub SetNewAllowGridView(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ngrAllowDeduct = DirectCast(value, NewDataGridView)
    End Sub

    Friend Shared Function GetAddQualificationButton2(ByVal target As Object) As Object
        ' nbtAddQual is only read here; its partner nbtDelQual is only written, through
        ' SetNewRemoveQualificationButton.
        Return DirectCast(target, frmNewLookStaffEdit_API).nbtAddQual
    End Function

    Friend Shared Sub SetNewRemoveQualificationButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nbtDelQual = DirectCast(value, NewButton)
    End Sub

    Friend Shared Function GetAvgWeeklyHoursUpDown(ByVal target As Object) As Object
        ' Reads updAvgWeeklyHrs, the NumericUpDown that SetAvgWeeklyHoursUpDown writes.
        Return DirectCast(target, frmNewLookStaffEdit_API).updAvgWeeklyHrs
    End Function

    Friend Shared Sub SetAvgWeeklyHoursUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).updAvgWeeklyHrs = DirectCast(value, NumericUpDown)
    End Sub

    Friend Shared Sub SetNewAvgWeeklyHoursUpDown(ByVal target As Object, ByVal value As Object)
        ' Stores the NewNumericUpDown that GetAvgWeeklyHrsNumeric returns.
        DirectCast(target, frmNewLookStaffEdit_API).nupdAvgWeeklyHrs = DirectCast(value, NewNumericUpDown)
    End Sub

    Friend Shared Function GetBalanceAsAtDate(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ndtBalanceAsAt
    End Function

    Friend Shared Function GetCopyTemplateWeekButton(ByVal target As Object) As Object
        ' Reads nbtCopyTemplWeek, which SetNewCopyFromAnotherWeekButton writes.
        Return DirectCast(target, frmNewLookStaffEdit_API).nbtCopyTemplWeek
    End Function

    Friend Shared Sub SetNewCopyFromAnotherWeekButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).nbtCopyTemplWeek = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetNewCopyTemplateEmployeeButton(ByVal target As Object, ByVal value As Object)
        ' Writes nbtCopyTemplEmp, which differs from the week-copy button nbtCopyTemplWeek.
        DirectCast(target, frmNewLookStaffEdit_API).nbtCopyTemplEmp = DirectCast(value, NewButton)
    End Sub

    Friend Shared Function GetDateOfBirthPicker(ByVal target As Object) As Object
        ' Reads dteDOB, the uctDate that SetDateOfBirthPicker stores; ndtDOB is separate.
        Return DirectCast(target, frmNewLookStaffEdit_API).dteDOB
    End Function

    Friend Shared Sub SetDateOfBirthPicker(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).dteDOB = DirectCast(value, uctDate)
    End Sub

    Friend Shared Function GetDobDate(ByVal target As Object) As Object
        ' Reads ndtDOB, the NewuctDate that SetNewDateOfBirthPicker stores.
        Return DirectCast(target, frmNewLookStaffEdit_API).ndtDOB
    End Function

    Friend Shared Sub SetNewDateOfBirthPicker(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ndtDOB = DirectCast(value, NewuctDate)
    End Sub

    Friend Shared Function GetStartDatePicker(ByVal target As Object) As Object
        ' Reads ndtStartDate, written by SetNewStartDatePicker; StartDatePicker is the uctDate
        ' written by SetStartDatePicker.
        Return DirectCast(target, frmNewLookStaffEdit_API).ndtStartDate
    End Function

    Friend Shared Sub SetNewStartDatePicker(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ndtStartDate = DirectCast(value, NewuctDate)
    End Sub

    Friend Shared Function GetMobileNewGroupCheck(ByVal target As Object) As Object
        ' Reads ngcMobileNew, written by SetNewMobileAppGroupCheck.
        Return DirectCast(target, frmNewLookStaffEdit_API).ngcMobileNew
    End Function

    Friend Shared Sub SetNewMobileAppGroupCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).ngcMobileNew = DirectCast(value, NewGroupCheck)
    End Sub

    Friend Shared Sub SetNewMobileUsernameBox(ByVal target As Object, ByVal value As Object)
        ' Writes ntbMobileOldUsername, the field GetMobileOldUsernameTextBox reads.
        DirectCast(target, frmNewLookStaffEdit_API).ntbMobileOldUsername = DirectCast(value, NewTextBox)
    End Sub

    Friend Shared Sub SetNewMobileEmailButton(ByVal target As Object, ByVal value As Object)
        ' Writes nbtMobileOldSendEmail, the field GetMobileOldSendEmailButton reads.
        DirectCast(target, frmNewLookStaffEdit_API).nbtMobileOldSendEmail = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetNewSendMobileAppEmailButton(ByVal target As Object, ByVal value As Object)
        ' Writes nbtMobileNewSendEmail, not the SendMobileAppEmailButton field that
        ' GetSendMobileAppEmailButton reads.
        DirectCast(target, frmNewLookStaffEdit_API).nbtMobileNewSendEmail = DirectCast(value, NewButton)
    End Sub

    Friend Shared Function GetNoTfnAdvisedDatePicker(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).dtpNoTFNAdvised
    End Function

    Friend Shared Function GetNonLeaveStripsPanel(ByVal target As Object) As Object
        ' Reads pnlNLLeaveStrips, separate from the LeaveStripsPanel field.
        Return DirectCast(target, frmNewLookStaffEdit_API).pnlNLLeaveStrips
    End Function

    Friend Shared Function GetOverrideMobileTextBox2(ByVal target As Object) As Object
        ' Reads txtOverrideMobileValue, separate from ntxtOverrideMobileValue behind
        ' ReadOverrideMobileValue.
        Return DirectCast(target, frmNewLookStaffEdit_API).txtOverrideMobileValue
    End Function

    Friend Shared Sub SetOverrideMobileCheck(ByVal target As Object, ByVal value As Object)
        ' Writes chkOverrideMobileSet; the nchk-prefixed counterpart is read through
        ' ReadOverrideMobileSet.
        DirectCast(target, frmNewLookStaffEdit_API).chkOverrideMobileSet = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Sub SetOverrideEmailCheck(ByVal target As Object, ByVal value As Object)
        ' Writes chkOverrideEmailSet, separate from the nchkOverrideEmailSet field set by
        ' SetNchkOverrideEmailSet.
        DirectCast(target, frmNewLookStaffEdit_API).chkOverrideEmailSet = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Sub SetOverrideLimitHoursCheck(ByVal target As Object, ByVal value As Object)
        ' Stores the uctGroupCheck that GetChkOverrideLimitHoursSet2 returns.
        DirectCast(target, frmNewLookStaffEdit_API).chkOverrideLimitHoursSet = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Sub SetOverrideMinHoursCheck(ByVal target As Object, ByVal value As Object)
        ' Writes chkOverrideMinHoursSet, separate from nchkOverrideMinHoursSet.
        DirectCast(target, frmNewLookStaffEdit_API).chkOverrideMinHoursSet = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Sub SetOverrideMinHoursValueBox(ByVal target As Object, ByVal value As Object)
        ' Needs a plain NumericUpDown, unlike nupdOverrideMinHoursValue, which takes a
        ' NewNumericUpDown.
        DirectCast(target, frmNewLookStaffEdit_API).updOverrideMinHoursValue = DirectCast(value, NumericUpDown)
    End Sub

    Friend Shared Sub SetOverrideHideOnClockListCheck(ByVal target As Object, ByVal value As Object)
        ' Stores the uctGroupCheck that GetChkOverrideHideOnClockListSet2 returns.
        DirectCast(target, frmNewLookStaffEdit_API).chkOverrideHideOnClockListSet = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Sub SetMinRosteredHoursCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookStaffEdit_API).chkMinRosteredHrs = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Sub SetNewFlareStatusCombo(ByVal target As Object, ByVal value As Object)
        ' Writes ncbFlareEmploymentBasis, not FlareStatusCombo, so GetFlareEmploymentBasisCombo
        ' sees the new value and GetFlareStatusCombo2 does not.
        DirectCast(target, frmNewLookStaffEdit_API).ncbFlareEmploymentBasis = DirectCast(value, NewCombo)
    End Sub

    Friend Shared Sub SetNewHideOnTimesheetCheck(ByVal target As Object, ByVal value As Object)
        ' Writes nckNotToPayroll, not HideOnTimesheetCheck, whatever the name says.
        DirectCast(target, frmNewLookStaffEdit_API).nckNotToPayroll = DirectCast(value, NewCheckBox)
    End Sub

    Friend Shared Sub SetNewOtherStoresListView(ByVal target As Object, ByVal value As Object)
        ' Writes nlvAlsoWorksAt, the field GetAlsoWorksAtListView returns.
        DirectCast(target, frmNewLookStaffEdit_API).nlvAlsoWorksAt = DirectCast(value, NewListView)
    End Sub

    Friend Shared Function GetShiftPerWeekLabel(ByVal target As Object) As Object
        ' Returns nlchkShiftPerWeek, the NewGroupCheck stored by SetNlchkShiftPerWeek, not a
        ' label.
        Return DirectCast(target, frmNewLookStaffEdit_API).nlchkShiftPerWeek
    End Function

    Friend Shared Sub SetShiftPerWeekBox(ByVal target As Object, ByVal value As Object)
        ' Writes ShiftPerWeekUpDown, the field GetShiftPerWeekUpDown returns.
        DirectCast(target, frmNewLookStaffEdit_API).ShiftPerWeekUpDown = DirectCast(value, NumericUpDown)
    End Sub

    Friend Shared Sub SetNewContractedHoursBox(ByVal target As Object, ByVal value As Object)
        ' Writes nupdContractedHours, the field GetContractedHoursNumeric returns.
        DirectCast(target, frmNewLookStaffEdit_API).nupdContractedHours = DirectCast(value, NewNumericUpDown)
    End Sub

    Friend Shared Function GetSplitUpDown0(ByVal target As Object) As Object
        ' updSplit_0 to updSplit_2 each have their own getter here and none has a setter; updSplit
        ' itself goes through ReadUpdSplit.
        Return DirectCast(target, frmNewLookStaffEdit_API).updSplit_0
    End Function

    Friend Shared Function GetSplitUpDown1(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).updSplit_1
    End Function

    Friend Shared Function GetSplitUpDown2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).updSplit_2
    End Function

    Friend Shared Function GetTabsLocationBox(ByVal target As Object) As Object
        ' Reads txtTABSLoc, separate from the ntbTABSLoc field behind GetTabsLocationTextBox.
        Return DirectCast(target, frmNewLookStaffEdit_API).txtTABSLoc
    End Function

    Friend Shared Function GetTabsLocationTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).ntbTABSLoc
    End Function

    Friend Shared Function ReadTabsLocationPanel(ByVal target As Object) As Object
        ' Reads pnlTABSLoc, separate from npaTABSLoc behind GetTabLocations2.
        Return DirectCast(target, frmNewLookStaffEdit_API).pnlTABSLoc
    End Function

    Friend Shared Function ReadUpdHrsBefore(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).updHrsBefOT
    End Function

    Friend Shared Function ReadFundUsIorEsaText(ByVal target As Object) As Object
        ' Text box paired with the label from ReadFundUsIorEsaLabel.
        Return DirectCast(target, frmNewLookStaffEdit_API).txtFundUSIorESA
    End Function

    Friend Shared Function ReadMemberNo(ByVal target As Object) As Object
        ' Text box paired with the label from ReadMemberNoLabel.
        Return DirectCast(target, frmNewLookStaffEdit_API).txtMemberNo
    End Function

    Friend Shared Function ReadSmsCheckbox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookStaffEdit_API).chkSMSF
    End Function
End Class
End Namespace
