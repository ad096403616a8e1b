' Declares the fields of a staff editing form and a long run of Shared one-line helpers that let
' other code reach its controls and related objects without naming their types. Forwarding helpers
' pass their arguments unchanged to Shared methods on other forms and modules. Getters cast an
' Object to this form, a grid, a list or a settings type and return one member, and setters cast
' and assign. Most helpers take and return Object, so a wrong argument type fails at run time with
' InvalidCastException at the DirectCast rather than at compile time. Protected fields hold the
' staff records being edited as Orig/ToChange pairs.
Imports ObsaTo.Core
Imports WelroDex.Staff_OnBoarding

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field is Nothing until a control is assigned. Any Handles clause tied to the
    ''' field takes effect only after that, and assigning a different control moves those handlers
    ''' to it.
    ''' </summary>
    Friend WithEvents GeneralLabel3 As System.Windows.Forms.Label
    Friend WithEvents DobLabel As System.Windows.Forms.Label
    Friend WithEvents PayGroupCombo As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Shadows hides the form's inherited CancelButton property, so inside this class CancelButton
    ''' means this Button field. Setting the button the Escape key triggers has to go through
    ''' MyBase.CancelButton.
    ''' </summary>
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    ''' <summary>
    ''' A GroupBox is a container, so controls placed in it belong to its own Controls collection
    ''' and not the form's. To take one out, RemoveControl must be handed this box's collection;
    ''' removing it from the wrong collection leaves the control where it is.
    ''' </summary>
    Friend WithEvents GeneralGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FirstNameLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds the first name as typed. The public retFirstName field is separate storage, so text
    ''' entered here reaches it only when code copies it across.
    ''' </summary>
    Friend WithEvents _firstNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SurnameLabel As System.Windows.Forms.Label
    Friend WithEvents _surnameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HideOnClockListCheck As System.Windows.Forms.CheckBox
    Friend WithEvents HideOnTimesheetCheck As System.Windows.Forms.CheckBox
    Friend WithEvents HideOnPrintedRosterCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PayLevelLabel As System.Windows.Forms.Label
    Friend WithEvents PayLevelCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DisplayNameLabel As System.Windows.Forms.Label
    Friend WithEvents DisplayNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AlwaysShowOnEndOfDayCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PayrollCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PayrollCodeLabel As System.Windows.Forms.Label
    Friend WithEvents UsePasswordCheck As System.Windows.Forms.CheckBox
    Friend WithEvents StoreLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' GetSortedComboSelectedKey and SetSortedComboText cast to this exact uctSortedCombo type,
    ''' while SetComboText casts to ComboBox. Which helper works therefore depends on the runtime
    ''' type of the control passed in.
    ''' </summary>
    Friend WithEvents StoreCombo As uctSortedCombo
    Friend WithEvents DepartmentCombo As ComboBox
    Friend WithEvents DepartmentLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown rejects a Value outside its Minimum..Maximum range with
    ''' ArgumentOutOfRangeException, so a value fed through SetNumericValue must be clamped first.
    ''' With the library's default range of 0 to 100, setting 120 throws.
    ''' </summary>
    Friend WithEvents HoursUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents HoursLabel As System.Windows.Forms.Label
    Friend WithEvents TerminateCheck As uctGroupCheck
    ''' <summary>
    ''' A ListView shows only the columns added to its Columns collection, and StoreColumnHeader
    ''' below is meant for that role. GetOtherStoresListView hands this control out as Object.
    ''' </summary>
    Friend WithEvents OtherStoresListView As System.Windows.Forms.ListView
    Friend WithEvents StoreColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ExcludeFromBudgetsCheck As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' GetTabPages returns this control's TabPages, and RemoveTabPage and AddTabPage take a page
    ''' out of that collection and put it back. Add always appends, so a page removed from the
    ''' middle and added back ends up in the last position.
    ''' </summary>
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents PayDetailsTab As System.Windows.Forms.TabPage
    Friend WithEvents AllowTab As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The two text columns declared below belong to grids of this kind. GetGridRow and GetGridCell
    ''' index Rows and a row's Cells by zero-based position, so an index at or past Count throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents AllowDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents FirstTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SecondTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A uctGrid, read through GetUsrColumns, GetUsrRows, GetUsrColumn, GetUsrRowAt and
    ''' GetGridValue rather than through the C1-typed helpers. GetGridValue takes the column first
    ''' and the row second, so swapping the arguments reads a different cell.
    ''' </summary>
    Friend WithEvents RatesGrid As uctGrid
    Friend WithEvents HideOnPayrollCheck As System.Windows.Forms.CheckBox
    Friend WithEvents OverrideCheck As uctGroupCheck
    Friend WithEvents HrsBeforeOtUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents HrsPerPanel As System.Windows.Forms.Panel
    Friend WithEvents EntitlementsListView As System.Windows.Forms.ListView
    Friend WithEvents EntitlementColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents VisibilityTab As System.Windows.Forms.TabPage
    Friend WithEvents AccrualsTab As System.Windows.Forms.TabPage
    Friend WithEvents AccrualsLabel2 As System.Windows.Forms.Label
    Friend WithEvents AccrualColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents AccrualColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents AccrualsLabel As System.Windows.Forms.Label
    Friend WithEvents AdjustButton As System.Windows.Forms.Button
    ''' <summary>
    ''' SetDateValue assigns a uctDate's Value through DirectCast to String. A Date passed as the
    ''' value fails that cast with InvalidCastException instead of being formatted.
    ''' </summary>
    Friend WithEvents StartDatePicker As uctDate
    Friend WithEvents AccrueAsAtDatePicker As uctDate
    Friend WithEvents OverrideLimitHoursUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents MobileUrlLabel As System.Windows.Forms.Label
    Friend WithEvents PrintAccrualsButton As System.Windows.Forms.Button
    Friend WithEvents DropdownsPanel As Panel
    Friend WithEvents DeptStorePanel As Panel
    Friend WithEvents ThirdPanel As Panel
    Friend WithEvents SecondPanel As Panel
    Friend WithEvents FirstPanel As Panel
    Friend WithEvents PgPanel As Panel
    Friend WithEvents FourthPanel As Panel
    Friend WithEvents SeventhPanel As Panel
    Friend WithEvents SixthPanel As Panel
    Friend WithEvents NinthPanel As Panel
    Friend WithEvents EighthPanel As Panel
    Friend WithEvents GenderLabel As System.Windows.Forms.Label
    Friend WithEvents WhereToShowPanel As System.Windows.Forms.Panel
    Friend WithEvents OverrideMinHoursSetCheck As uctGroupCheck
    Friend WithEvents OverrideMinHoursValueCheck As uctGroupCheck
    Friend WithEvents OverrideMinHoursUpDown As NumericUpDown
    Friend WithEvents WdlHoursLabel As Label
    Friend WithEvents WdlUpDown As NumericUpDown
    Friend WithEvents WdlLabel As Label
    Friend WithEvents PayLevelAutoAdjustPanel As Panel
    Friend WithEvents QualificationLabel As Label
    Friend WithEvents PayLevelAutoAdjustCombo As ComboBox
    Friend WithEvents PayLevelAutoAdjustDatePanel As Panel
    Friend WithEvents PayLevelAutoAdjustDatePicker As uctDate
    Friend WithEvents QualificationDateLabel As Label
    Friend WithEvents MinRosteredHrsLabel As Label
    Friend WithEvents LimitHoursCheck As uctGroupCheck
    Friend WithEvents LimitHoursLabel As Label
    Friend WithEvents MinRosteredHrsCheck As uctGroupCheck
    Friend WithEvents LimitHoursUpDown As NumericUpDown
    Friend WithEvents MinHrsUpDown As NumericUpDown
    Friend WithEvents OverrideLimitHoursValueLabel As Label
    Friend WithEvents MobileTextBox As TextBox
    Friend WithEvents MobileLabel As Label
    Friend WithEvents OverrideMobileSetCheck As uctGroupCheck
    Friend WithEvents OverrideMobileLabel As Label
    Friend WithEvents OverrideMobileValueTextBox As TextBox
    Friend WithEvents LeaveTemplateTab As TabPage
    Friend WithEvents DeleteLeaveTemplateButton As Button
    Friend WithEvents CopyFromEmployeeButton As Button
    Friend WithEvents CopyFromAnotherWeekButton As Button
    Friend WithEvents CreateLeaveTemplateButton As Button
    Friend WithEvents StartTemplateFromLabel As Label
    ''' <summary>
    ''' A standard DateTimePicker, unlike the uctDate pickers. Its Value must lie between MinDate
    ''' and MaxDate, otherwise the setter throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents StartTemplateFromPicker As DateTimePicker
    Friend WithEvents TemplateNameCombo As ComboBox
    Friend WithEvents LeaveStripsPanel As Panel
    Friend WithEvents MwLabel1 As Label
    Friend WithEvents MobileAppPanel As Panel
    Friend WithEvents NewMobileAppCheck As uctGroupCheck
    Friend WithEvents RequirePortalLabel As Label
    Friend WithEvents AppleBadgePictureBox As PictureBox
    Friend WithEvents GooglePlayPictureBox As PictureBox
    Friend WithEvents MobileAppLabel20 As Label
    Friend WithEvents MobileAppInfoLabel As Label
    Friend WithEvents MobileAppLabel12 As Label
    Friend WithEvents SendMobileAppEmailButton As Button
    Friend WithEvents MobileAppLabel16 As Label
    Friend WithEvents QualificationsTab As TabPage
    Friend WithEvents RemoveQualificationButton As Button
    Friend WithEvents AddQualificationButton As Button
    ''' <summary>
    ''' A C1FlexGrid used as is, not wrapped in uctGrid, so the C1-typed helpers apply to it.
    ''' GetGridRowAt indexes its RowCollection, which counts fixed header rows as well as data rows,
    ''' and GetRowColStyleNew and GetCellStyleFocus reach its styles.
    ''' </summary>
    Friend WithEvents QualificationsGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents TextExampleLabel As Label
    Friend WithEvents HideOnEndOfDayCheck As CheckBox
    Friend WithEvents EditOnboardButton As Button
    Friend WithEvents TabsLocPanel As Panel
    Friend WithEvents TabsLocTextBox As TextBox
    Friend WithEvents TabsLocLabel As Label
    Friend WithEvents ContactInfoTab As TabPage
    Friend WithEvents EmpContactAddressTextBox As TextBox
    Friend WithEvents EmpContactLabel19 As Label
    Friend WithEvents EmpContactEmailTextBox As TextBox
    Friend WithEvents EmpContactLabel14a As Label
    Friend WithEvents EmpContactMobileTextBox As TextBox
    Friend WithEvents EmpContactLabel15 As Label
    Friend WithEvents EmpContactPhoneTextBox As TextBox
    Friend WithEvents EmpContactLabel17 As Label
    Friend WithEvents EmpContactNameTextBox As TextBox
    Friend WithEvents EmpContactLabel18 As Label
    Friend WithEvents EmpContactRelationshipTextBox As TextBox
    Friend WithEvents EmpContactLabel14b As Label
    Friend WithEvents OnboardThisEmployeeCheck As CheckBox
    Friend WithEvents ShiftPerWeekCheck As uctGroupCheck
    Friend WithEvents ShiftPerWeekUpDown As NumericUpDown
    Friend WithEvents OnboardingTab As TabPage
    Friend WithEvents SelectDeselectAllDocumentsCheck As CheckBox
    Friend WithEvents DownloadDocumentsButton As Button
    Friend WithEvents DocumentsListView As ListView
    Friend WithEvents SelectColumnHeader As ColumnHeader
    Friend WithEvents TitleColumnHeader As ColumnHeader
    Friend WithEvents TypeColumnHeader As ColumnHeader
    Friend WithEvents FlareIdLabel As Label
    Friend WithEvents FlareStatusCombo As ComboBox
    Friend WithEvents FlareBasisLabel As Label
    Friend WithEvents ContractedHoursUpDown As NumericUpDown
    Friend WithEvents ContractedHoursCheck As uctGroupCheck
    Friend WithEvents ExcludeFromOnboardingCheck As CheckBox
    Friend WithEvents ExportedForPayrollLabel As Label
    Friend WithEvents UseLogBookCheck As CheckBox
    Friend WithEvents LocationsTab As TabPage
    Friend WithEvents LocationsListView As ListView
    Friend WithEvents LocationColumnHeader4 As ColumnHeader
    Friend WithEvents LocationColumnHeader5 As ColumnHeader
    Friend WithEvents NotesTab As TabPage
    Friend WithEvents NotesTextBox As TextBox
    Friend WithEvents ParallelPayrollCodeTextBox As TextBox
    Friend WithEvents ParallelPayrollCodeLabel As Label
    Friend WithEvents StaffInfoPanel As Panel
    Friend WithEvents DbParallelRefreshButton As Button
    Friend WithEvents MobileInstructionsInfoPanel As Panel
    Friend WithEvents ReckonPanel As Panel
    Friend WithEvents EnableServiceItemsPerEmpCheck As uctGroupCheck
    Friend WithEvents DownloadServiceItemsButton As Button
    Friend WithEvents ServiceItemsCombo As ComboBox
    Friend WithEvents CreateTsAsSupplierCheck As CheckBox
    Friend WithEvents AvgWeeklyHrsPanel As Panel
    Friend WithEvents AvgWeeklyLabel As Label
    Friend WithEvents AvgWeeklyHrsUpDown As NumericUpDown

    ''' <summary>
    ''' Typed as the iParent interface rather than as a concrete form, so only that interface's
    ''' members are reachable through it. It is Nothing until assigned.
    ''' </summary>
    Protected mfrmParent As iParent

    ''' <summary>
    ''' False by default, so a newly created form counts as not editing until this is set to True.
    ''' </summary>
    Protected mbForEdit As Boolean

    ''' <summary>
    ''' This field and the surname below start as Nothing, not an empty string, until assigned.
    ''' </summary>
    Public retFirstName As String
    Public retSurname As String

    ''' <summary>
    ''' Each Orig/ToChange field holds its own reference and starts as Nothing. If both are given
    ''' the same object, a change made through one shows through the other, so keeping an unchanged
    ''' original needs two separate objects.
    ''' </summary>
    Protected mStaffMemberOrig As StaffListItem
    Protected mStaffMemberToChange As StaffListItem

    Protected mStaffDetailOrig As StaffDetailListItem
    Protected mStaffDetailToChange As StaffDetailListItem

    Protected mFullStaffList As StaffList


    ''' <summary>
    ''' Plain Strings that start as Nothing. NotesTextBox holds the visible text, so these two
    ''' fields change only when code copies between them and the box.
    ''' </summary>
    Protected mNoteOrig As String
    Protected mNoteToChange As String      'API 2.1


    ''' <summary>
    ''' False by default. SetNonPayrollStaff writes a separate NonPayrollStaff flag on an
    ''' OnBoardingStaffInfo object, and nothing in these declarations ties that flag to this field.
    ''' </summary>
    Protected mbIsNonPayroll As Boolean
    ''' <summary>
    ''' This is Private, so derived forms cannot read the key directly. The Protected site name
    ''' below is visible to them.
    ''' </summary>
    Private _siteKey As String
    Protected msSiteName As String


    Protected mpayUse As clGroups.clPayGroup


    ''' <summary>
    ''' Private, so only this class reaches the TimeStrip. It is a single control, unlike the roster
    ''' strip array below.
    ''' </summary>
    Private TimeStripControl As TimeStrip
    ''' <summary>
    ''' This array and the two label arrays below have no size, so they are Nothing until created.
    ''' Indexing or taking Length before then throws NullReferenceException.
    ''' </summary>
    Private _rosterStrips() As RosterStripAPIv2_0
    Private TimeLabels() As System.Windows.Forms.Label
    Private _totalLabels() As System.Windows.Forms.Label

    ''' <summary>
    ''' Private link object of the type that GetMobileClockinWithApp casts to. That helper reads
    ''' MobileClockinWithApp from any object of this type passed in as Object, not only from this
    ''' field.
    ''' </summary>
    Private SiteStaffLink As cls_v2_SiteStaffLink

#Region " Automated Onboarding properties "
    ''' <summary>
    ''' Shared, so all instances of this window use one slot and it can refer to only one window at
    ''' a time. While it holds a window, that window stays reachable even after it is closed, until
    ''' the field is cleared or overwritten.
    ''' </summary>
    Friend Shared Instance As frmStaffEdit_API
#End Region

    ''' <summary>
    ''' Looks up message text by numeric id and returns it as Object, so callers convert it to
    ''' String themselves. ResolveControlIndex below makes the same lookup call, so the two return
    ''' the same value for the same id.
    ''' </summary>
    Friend Shared Function DoGeneralRes(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Returns a RuntimeTypeHandle for an integer token. ResolveTypeFromHandle turns such a handle
    ''' into a Type, so getting a Type from a token takes both calls, in that order.
    ''' </summary>
    Friend Shared Function GetTypeHandleFromToken(ByVal token As Integer) As RuntimeTypeHandle
        Return Global.Generated.ModuleTokenResolver.GetTypeHandleByToken(token)
    End Function

    Friend Shared Function ResolveControlIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' From here to FocusControl, each helper does no work of its own: it passes its arguments
    ''' unchanged to a Shared method on another form or module and returns that result. How each one
    ''' behaves on Nothing or on a wrong type is whatever its target does.
    ''' </summary>
    Friend Shared Function AddComboItem(ByVal target As Object, ByVal item As Object) As Integer
        Return Global.WelroDex.frmSMSSend.AddComboItem(target, item)
    End Function

    Friend Shared Function AddListViewItem(ByVal items As Object, ByVal text As Object) As Object
        Return Global.WelroDex.Xero.modXero.AddListViewItem(items, text)
    End Function

    Friend Shared Sub ClearComboItems(ByVal target As Object)
        Global.WelroDex.frmSMSSend.ClearComboItems(target)
    End Sub

    Friend Shared Sub ClearListViewItems(ByVal target As Object)
        Global.WelroDex.frmSMSSend.ClearListViewItems(target)
    End Sub

    ''' <summary>
    ''' The textCompare flag reaches the target unchanged, and the meaning of the returned Integer
    ''' is set by that target.
    ''' </summary>
    Friend Shared Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    ''' <summary>
    ''' The three-argument form forwards to a different module from the two-argument ConcatStrings
    ''' above, so the two are not guaranteed to join text the same way.
    ''' </summary>
    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    ''' <summary>
    ''' Pay levels, award name, level name and site id all travel as Object, and none of them is
    ''' checked here before the target returns its Integer index.
    ''' </summary>
    Friend Shared Function FindPayLevelIndex(ByVal payLevels As Object, ByVal awardName As Object, ByVal levelName As Object, ByVal siteId As Object) As Integer
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.FindPayLevelIndex(payLevels, awardName, levelName, siteId)
    End Function

    Friend Shared Function GetComboItems(ByVal target As Object) As Object
        Return Global.WelroDex.frmLorvoNoConfig.GetComboItems(target)
    End Function

    ''' <summary>
    ''' Returns a control collection as Object. RemoveControl below casts its first argument to
    ''' Control.ControlCollection, so a result from this helper can be passed there only if that is
    ''' its runtime type.
    ''' </summary>
    Friend Shared Function GetControlControls(ByVal target As Object) As Object
        Return Global.App.RosterSelection.DayGroupForm.GetControlControls(target)
    End Function

    ''' <summary>
    ''' Returns a Boolean directly, so unlike the Object-returning neighbours its result needs no
    ''' cast.
    ''' </summary>
    Friend Shared Function GetControlVisible(ByVal target As Object) As Boolean
        Return Global.WelroDex.frmSMSSend.GetControlVisible(target)
    End Function

    ''' <summary>
    ''' Several helpers in this block take parameters named a and b. What those parameters mean is
    ''' defined only by the methods they are forwarded to.
    ''' </summary>
    Friend Shared Function GetDepartmentCount(ByVal a As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.GetDepartmentCount(a)
    End Function

    Friend Shared Function GetGridColumnAt(ByVal a As Object, ByVal b As Integer) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetGridColumnAt(a, b)
    End Function

    Friend Shared Function GetGridColumns(ByVal grid As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetGridColumns(grid)
    End Function

    Friend Shared Function GetGridRowCount(ByVal a As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.GetGridRowCount(a)
    End Function

    Friend Shared Function GetGridRows(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetGridRows(a)
    End Function

    ''' <summary>
    ''' PeriodStartDate is typed Date, so the caller must already hold a Date; text has to be
    ''' converted before the call.
    ''' </summary>
    Friend Shared Function GetGroupAtDate(ByVal groups As Object, ByVal PeriodStartDate As Date) As Object
        Return Global.WelroDex.clsSiteFiles.GetGroupAtDate(groups, PeriodStartDate)
    End Function

    Friend Shared Function GetListViewItem(ByVal a As Object, ByVal b As Integer) As Object
        Return Global.WelroDex.frmNewLookSettingsRoster.GetListViewItem(a, b)
    End Function

    Friend Shared Function GetListViewItemCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetListViewItemCount(target)
    End Function

    Friend Shared Function GetListViewItems(ByVal list As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetListViewItems(list)
    End Function

    Friend Shared Function GetListViewItemTag(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetListViewItemTag(a)
    End Function

    Friend Shared Function GetListViewSubItems(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetListViewSubItems(a)
    End Function

    Friend Shared Function GetRowCells(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetRowCells(a)
    End Function

    Friend Shared Function GetSiteCount(ByVal sites As Object) As Integer
        Return Global.App.RosterHelpers.GetSiteCount(sites)
    End Function

    Friend Shared Function GetTextBoxText(ByVal target As Object) As Object
        Return Global.WelroDex.frmSMSSend.GetTextBoxText(target)
    End Function

    Friend Shared Function IntToString(ByVal value As Integer) As Object
        Return Global.WelroDex.Xero.modXero.IntToString(value)
    End Function

    Friend Shared Function IsPayrollMode() As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsPayrollMode()
    End Function

    ''' <summary>
    ''' IntToString and LongToString exist separately because Visual Basic picks between them by
    ''' argument type. Passing a Long such as 3000000000 to IntToString fails to compile under
    ''' Option Strict On, and without Option Strict the implicit narrowing throws OverflowException.
    ''' </summary>
    Friend Shared Function LongToString(ByVal value As Long) As Object
        Return Global.WelroDex.Xero.modXero.LongToString(value)
    End Function

    Friend Shared Function ResolveTypeFromHandle(ByVal handle As RuntimeTypeHandle) As Type
        Return Global.Availability.Dialogs.AvailabilityForm.ResolveTypeFromHandle(handle)
    End Function

    Friend Shared Sub SetBandTag(ByVal a As Object, ByVal b As Object)
        Global.RosterPrinting2.RosterPrintHelper.SetBandTag(a, b)
    End Sub

    Friend Shared Sub SetButtonText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetButtonText(target, value)
    End Sub

    Friend Shared Sub SetCheckBoxChecked(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetCheckBoxChecked(target, value)
    End Sub

    Friend Shared Sub SetColumnWidth(ByVal a As Object, ByVal b As Integer)
        Global.RosterPrinting2.RosterPrintHelper.SetColumnWidth(a, b)
    End Sub

    Friend Shared Sub SetComboSelectedIndex(ByVal comboBox As Object, ByVal index As Integer)
        Global.Availability.Dialogs.AvailabilityForm.SetComboSelectedIndex(comboBox, index)
    End Sub

    Friend Shared Sub SetComboSelectedItem(ByVal target As Object, ByVal item As Object)
        Global.WelroDex.frmSMSSend.SetComboSelectedItem(target, item)
    End Sub

    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Sub SetControlTop(ByVal control As Object, ByVal top As Integer)
        Global.WelroDex.Xero.modXero.SetControlTop(control, top)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    Friend Shared Sub SetDateTimePickerValue(ByVal a As Object, ByVal b As Date)
        Global.WelroDex.frmNewLookSettingsLeave.SetDateTimePickerValue(a, b)
    End Sub

    Friend Shared Sub SetFormText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmMultiSiteTimeSheets.SetFormText(target, value)
    End Sub

    Friend Shared Sub SetLabelText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetLabelText(target, value)
    End Sub

    Friend Shared Sub SetListViewItemChecked(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmSMSSend.SetListViewItemChecked(target, value)
    End Sub

    Friend Shared Sub SetListViewItemTag(ByVal a As Object, ByVal b As Object)
        Global.RosterPrinting2.RosterPrintHelper.SetListViewItemTag(a, b)
    End Sub

    ''' <summary>
    ''' The Decimal parameter matches the type of NumericUpDown.Value, so no numeric conversion
    ''' happens between the caller and the target.
    ''' </summary>
    Friend Shared Sub SetNumericValue(ByVal a As Object, ByVal b As Decimal)
        Global.WelroDex.frmNewLookSettingsLeave.SetNumericValue(a, b)
    End Sub

    Friend Shared Sub SetRowColVisible(ByVal rowCol As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetRowColVisible(rowCol, visible)
    End Sub

    Friend Shared Sub SetTabIndex(ByVal control As Object, ByVal value As Integer)
        Global.WelroDex.frmImportAccruals.SetTabIndex(control, value)
    End Sub

    Friend Shared Sub SetTextBoxText(ByVal textBox As Object, ByVal text As Object)
        Global.WelroDex.Xero.modXero.SetTextBoxText(textBox, text)
    End Sub

    Friend Shared Function ToLowerText(ByVal text As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ToLowerText(text)
    End Function

    Friend Shared Function ToStringValue(ByVal text As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ToStringValue(text)
    End Function

    ''' <summary>
    ''' BeforeDate arrives as a Date and goes straight through, while the first argument is untyped
    ''' and reaches the accrual module unchanged.
    ''' </summary>
    Friend Shared Function WasStaffTerminatedBefore(ByVal a As Object, ByVal BeforeDate As Date) As Boolean
        Return Global.WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.WasStaffTerminatedBefore(a, BeforeDate)
    End Function

    Friend Shared Function FocusControl(ByVal a As Object) As Boolean
        Return Global.WelroDex.frmNewLookSettingsRoster.FocusControl(a)
    End Function

    ''' <summary>
    ''' From here, most getters cast target to frmStaffEdit_API and return one member. Any other
    ''' object throws InvalidCastException, and Nothing throws NullReferenceException at the member
    ''' access. Because the result is typed Object, callers must cast it or bind late to use the
    ''' control.
    ''' </summary>
    Friend Shared Function GetAccrualsListView(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).lvwAccruals
    End Function

    Friend Shared Function GetAccrualsTab(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).AccrualsTab
    End Function

    Friend Shared Function GetAddQualificationButton(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).AddQualificationButton
    End Function

    Friend Shared Function GetAdjustButton(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).AdjustButton
    End Function

    Friend Shared Function GetAlwaysShowOnEndOfDayCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).AlwaysShowOnEndOfDayCheck
    End Function

    ''' <summary>
    ''' Visual Basic names are case-insensitive, so chkAutoPay and the other camel-case members
    ''' these getters return are matched regardless of letter case. Even so, they are distinct
    ''' identifiers from the WithEvents fields declared above.
    ''' </summary>
    Friend Shared Function GetAutoPayCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkAutoPay
    End Function

    ''' <summary>
    ''' Returns the member named btnCancel, which is a different identifier from the Shadows
    ''' CancelButton field declared above.
    ''' </summary>
    Friend Shared Function GetBtnCancel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).btnCancel
    End Function

    Friend Shared Function GetBtnEditOnboard(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).btnEditOnboard
    End Function

    Friend Shared Function GetCboPayGroup(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).cboPayGroup
    End Function

    Friend Shared Function GetCboStore(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).cboStore
    End Function

    ''' <summary>
    ''' Casts to C1's CellStyleCollection rather than to this form, so it takes a grid's Styles
    ''' collection. Focus is the style C1FlexGrid applies to the cell that has the focus.
    ''' </summary>
    Friend Shared Function GetCellStyleFocus(ByVal target As Object) As Object
        Return DirectCast(target, C1.Win.C1FlexGrid.CellStyleCollection).Focus
    End Function

    ''' <summary>
    ''' Reads Checked only, and a three-state CheckBox in the Indeterminate state reports Checked as
    ''' True. That state therefore cannot be told apart from a plain tick through this helper.
    ''' </summary>
    Friend Shared Function GetCheckBoxChecked(ByVal target As Object) As Boolean
        Return DirectCast(target, CheckBox).Checked
    End Function

    Friend Shared Function GetChkEnableServiceItemsPerEmp(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkEnableServiceItemsPerEmp
    End Function

    Friend Shared Function GetChkManualHours(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkManualHours
    End Function

    Friend Shared Function GetChkMobile(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkMobile
    End Function

    Friend Shared Function GetChkNewMobileApp(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkNewMobileApp
    End Function

    Friend Shared Function GetChkOnboardThisEmployee(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkOnboardThisEmployee
    End Function

    Friend Shared Function GetChkOverrideEmailSet(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkOverrideEmailSet
    End Function

    Friend Shared Function GetChkOverrideExcludeFromBudgetsSet(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkOverrideExcludeFromBudgetsSet
    End Function

    Friend Shared Function GetChkOverrideHideFromNonAdminSet(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkOverrideHideFromNonAdminSet
    End Function

    Friend Shared Function GetChkOverrideHideOnClockListSet(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkOverrideHideOnClockListSet
    End Function

    Friend Shared Function GetChkOverrideLimitHoursSet(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkOverrideLimitHoursSet
    End Function

    Friend Shared Function GetChkOverrideMinHoursSet(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkOverrideMinHoursSet
    End Function

    Friend Shared Function GetChkOverrideMobileSet(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkOverrideMobileSet
    End Function

    Friend Shared Function GetChkTerminate(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkTerminate
    End Function

    Friend Shared Function GetCmbGender(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).cmbgender
    End Function

    ''' <summary>
    ''' Takes a uctGrid.columnInfo rather than a grid or this form, and returns its ComboList as
    ''' Object.
    ''' </summary>
    Friend Shared Function GetColumnComboList(ByVal target As Object) As Object
        Return DirectCast(target, uctGrid.columnInfo).ComboList
    End Function

    ''' <summary>
    ''' Each count helper casts to exactly one collection type. A plain List(Of Contact), or any
    ''' other object with a Count, fails with InvalidCastException here unless its runtime type is
    ''' APIIDList(Of Contact).
    ''' </summary>
    Friend Shared Function GetContactCount(ByVal target As Object) As Integer
        Return DirectCast(target, APIIDList(Of Contact)).Count
    End Function

    ''' <summary>
    ''' Reads from OnBoardingConfig.OnBoardingContactInfo, the same type that the SetContact helpers
    ''' further down write to.
    ''' </summary>
    Friend Shared Function GetContactEmail(ByVal target As Object) As Object
        Return DirectCast(target, OnBoardingConfig.OnBoardingContactInfo).ContactEmail
    End Function

    Friend Shared Function GetContactInfoTab(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).ContactInfoTab
    End Function

    Friend Shared Function GetContactPhoneTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).EmpContactPhoneTextBox
    End Function

    Friend Shared Function GetContactRelationshipTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtempContactRelationship
    End Function

    Friend Shared Function GetContractedHoursCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).ContractedHoursCheck
    End Function

    Friend Shared Function GetContractorCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).chkContractor
    End Function

    Friend Shared Function GetCostCentreCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).CostCentreCombo
    End Function

    Friend Shared Function GetCostCentreLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).CostCentreLabel
    End Function

    Friend Shared Function GetCreateTsAsSupplierCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).CreateTsAsSupplierCheck
    End Function

    Friend Shared Function GetDepartmentCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).DepartmentCombo
    End Function

    Friend Shared Function GetDepartmentLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).DepartmentLabel
    End Function

    Friend Shared Function GetDgvAllow(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).dgvAllow
    End Function

    Friend Shared Function GetDteStart(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).dteStart
    End Function

    Friend Shared Function GetDtpTerminate(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).dtpTerminate
    End Function

    Friend Shared Function GetEmailLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).EmailLabel
    End Function

    Friend Shared Function GetEntitlementsListView(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).EntitlementsListView
    End Function

    Friend Shared Function GetExcludeFromBudgetsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).ExcludeFromBudgetsCheck
    End Function

    Friend Shared Function GetExcludeFromOnboardingCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).ExcludeFromOnboardingCheck
    End Function

    Friend Shared Function GetExportedForPayrollLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).ExportedForPayrollLabel
    End Function

    Friend Shared Function GetFlareBasisLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).FlareBasisLabel
    End Function

    Friend Shared Function GetFlareStatusCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).FlareStatusCombo
    End Function

    ''' <summary>
    ''' Casts to Form rather than to this class, so it reads the caption of any form. SetFormText in
    ''' the forwarding block is the setter that goes with it.
    ''' </summary>
    Friend Shared Function GetFormText(ByVal target As Object) As Object
        Return DirectCast(target, Form).Text
    End Function

    Friend Shared Function GetHideFromNonAdminCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).HideFromNonAdminCheck
    End Function

    Friend Shared Function GetHideOnClockListCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).HideOnClockListCheck
    End Function

    Friend Shared Function GetHideOnEndOfDayCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).HideOnEndOfDayCheck
    End Function

    Friend Shared Function GetHideOnPayrollCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).HideOnPayrollCheck
    End Function

    Friend Shared Function GetHideOnPrintedRosterCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).HideOnPrintedRosterCheck
    End Function

    Friend Shared Function GetHideOnTimesheetCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).HideOnTimesheetCheck
    End Function

    Friend Shared Function GetLabel2(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).Label2
    End Function

    ''' <summary>
    ''' Casts to Label, so a TextBox or any other control passed here throws InvalidCastException
    ''' even though it also has a Text property.
    ''' </summary>
    Friend Shared Function GetLabelText(ByVal target As Object) As Object
        Return DirectCast(target, Label).Text
    End Function

    Friend Shared Function GetLblDisplayName(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).lblDisplayName
    End Function

    Friend Shared Function GetLblFirstName(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).lblFirstName
    End Function

    Friend Shared Function GetLblFlareId(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).lblFlareID
    End Function

    Friend Shared Function GetLblStore(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).lblStore
    End Function

    Friend Shared Function GetLblSurname(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).lblSurname
    End Function

    Friend Shared Function GetLeaveTemplateTab(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).LeaveTemplateTab
    End Function

    Friend Shared Function GetLimitHoursCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).LimitHoursCheck
    End Function

    Friend Shared Function GetLimitHoursLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).LimitHoursLabel
    End Function

    Friend Shared Function GetLocationsListView(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).LocationsListView
    End Function

    ''' <summary>
    ''' Takes a SiteDetail object rather than the form, and returns its MainSiteName as Object.
    ''' </summary>
    Friend Shared Function GetMainSiteName(ByVal target As Object) As Object
        Return DirectCast(target, SiteDetail).MainSiteName
    End Function

    Friend Shared Function GetMainTabControl(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).MainTabControl
    End Function

    Friend Shared Function GetManualHoursButton(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).ManualHoursButton
    End Function

    Friend Shared Function GetMobileClientBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtMobileClient
    End Function

    Friend Shared Function GetMobileClockinWithApp(ByVal target As Object) As Object
        Return DirectCast(target, cls_v2_SiteStaffLink).MobileClockinWithApp
    End Function

    Friend Shared Function GetMobileEmailButton(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).MobileEmailButton
    End Function

    Friend Shared Function GetMobilePasswordBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtMobilePassword
    End Function

    Friend Shared Function GetMobileUrlLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).MobileUrlLabel
    End Function

    Friend Shared Function GetMobileUsernameBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtMobileUsername
    End Function

    Friend Shared Function GetNotesTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).NotesTextBox
    End Function

    Friend Shared Function GetOtherStoresListView(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).OtherStoresListView
    End Function

    Friend Shared Function GetOverrideCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).OverrideCheck
    End Function

    Friend Shared Function GetOverrideHideFromNonAdminCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).OverrideHideFromNonAdminCheck
    End Function

    Friend Shared Function GetOverrideHideOnClockListCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).OverrideHideOnClockListCheck
    End Function

    Friend Shared Function GetOverrideLimitHoursUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).OverrideLimitHoursUpDown
    End Function

    Friend Shared Function GetPanel9(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).Panel9
    End Function

    Friend Shared Function GetParallelPayrollCodeBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtParallelPayrollCode
    End Function

    Friend Shared Function GetPayLevelAutoAdjustCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).PayLevelAutoAdjustCombo
    End Function

    Friend Shared Function GetPayLevelAutoAdjustDatePanel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).PayLevelAutoAdjustDatePanel
    End Function

    Friend Shared Function GetPayLevelAutoAdjustPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).PayLevelAutoAdjustPanel
    End Function

    Friend Shared Function GetPayLevelCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).PayLevelCombo
    End Function

    Friend Shared Function GetPayLevelLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).PayLevelLabel
    End Function

    ''' <summary>
    ''' Reads PinCode from an OnBoardingStaffInfo. SetPinCode further down writes the same property,
    ''' casting its value with DirectCast to String.
    ''' </summary>
    Friend Shared Function GetPinCode(ByVal target As Object) As Object
        Return DirectCast(target, OnBoardingStaffInfo).PinCode
    End Function

    Friend Shared Function GetPnlAvgWeeklyHrs(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).pnlAvgWeeklyHrs
    End Function

    Friend Shared Function GetPnlMobileApp(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).pnlMobileApp
    End Function

    Friend Shared Function GetPnlStaffInfo(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).pnlStaffInfo
    End Function

    Friend Shared Function GetPnlTabsLoc(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).pnlTABSLoc
    End Function

    ''' <summary>
    ''' Only an APIDictionaryList(Of String, Qualification) is accepted. Any other dictionary or
    ''' list fails the cast before Count is read.
    ''' </summary>
    Friend Shared Function GetQualificationCount(ByVal target As Object) As Integer
        Return DirectCast(target, APIDictionaryList(Of String, Qualification)).Count
    End Function

    Friend Shared Function GetQualificationsGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).QualificationsGrid
    End Function

    Friend Shared Function GetRatesGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).RatesGrid
    End Function

    ''' <summary>
    ''' List(Of T) is invariant, so the object must be exactly a List(Of clGroups.clRole). A List(Of
    ''' Object) that happens to hold roles fails the cast.
    ''' </summary>
    Friend Shared Function GetRoleCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clGroups.clRole)).Count
    End Function

    Friend Shared Function GetServiceItemsCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).ServiceItemsCombo
    End Function

    Friend Shared Function GetShiftTemplateCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ShiftTemplate)).Count
    End Function

    Friend Shared Function GetSiteInfoCount(ByVal target As Object) As Integer
        Return DirectCast(target, APIDictionaryList(Of String, SiteInfo)).Count
    End Function

    Friend Shared Function GetStaffListItemCode(ByVal target As Object) As Object
        Return DirectCast(target, StaffListItem).Code
    End Function

    Friend Shared Function GetStartTemplateFromPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).StartTemplateFromPicker
    End Function

    Friend Shared Function GetTabLocations(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).tabLocations
    End Function

    Friend Shared Function GetTabNotes(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).tabNotes
    End Function

    Friend Shared Function GetTabOnboarding(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).tabOnboarding
    End Function

    Friend Shared Function GetTabOverrides(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).tabOverrides
    End Function

    ''' <summary>
    ''' Returns the TabPageCollection that AddTabPage and RemoveTabPage expect, so the result of
    ''' this call can be passed straight to them.
    ''' </summary>
    Friend Shared Function GetTabPages(ByVal target As Object) As Object
        Return DirectCast(target, TabControl).TabPages
    End Function

    Friend Shared Function GetTabQualifications(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).tabQualifications
    End Function

    Friend Shared Function GetTemplateNameComboBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).TemplateNameCombo
    End Function

    Friend Shared Function GetTxtDisplayName(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtDisplayName
    End Function

    Friend Shared Function GetTxtEmail(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtEmail
    End Function

    Friend Shared Function GetTxtFirstName(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtFirstName
    End Function

    Friend Shared Function GetTxtMobile(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtMobile
    End Function

    Friend Shared Function GetTxtPayrollCode(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtPayrollCode
    End Function

    Friend Shared Function GetTxtSurname(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtSurname
    End Function

    Friend Shared Function GetTxtTabsLoc(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).txtTABSLoc
    End Function

    ''' <summary>
    ''' Accepts only APIUnorderedUniqueList(Of String), and the count comes from that type's own
    ''' Count.
    ''' </summary>
    Friend Shared Function GetUniqueListCount(ByVal target As Object) As Integer
        Return DirectCast(target, APIUnorderedUniqueList(Of String)).Count
    End Function

    Friend Shared Function GetUpdHours(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).updHours
    End Function

    Friend Shared Function GetUpdHrsBefOT(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).updHrsBefOT
    End Function

    Friend Shared Function GetUpdLimitHours(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).updLimitHours
    End Function

    Friend Shared Function GetUpdMinHrs(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).updMinHrs
    End Function

    Friend Shared Function GetUpdOverrideMinHoursValue(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).updOverrideMinHoursValue
    End Function

    Friend Shared Function GetUseLogBookCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).UseLogBookCheck
    End Function

    Friend Shared Function GetUsePasswordCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).UsePasswordCheck
    End Function

    Friend Shared Function GetWdlHoursLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).WdlHoursLabel
    End Function

    Friend Shared Function GetWdlUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmStaffEdit_API).WdlUpDown
    End Function

    ''' <summary>
    ''' DirectCast(value, String) does no conversion. A String or Nothing passes, but an Integer
    ''' such as 5 throws InvalidCastException instead of becoming the text "5".
    ''' </summary>
    Friend Shared Sub SetComboText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, ComboBox).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' The three contact setters write ContactAddress, Contactname and ContactPhoneNumber, and each
    ''' accepts only a String or Nothing as the value.
    ''' </summary>
    Friend Shared Sub SetContactAddress(ByVal target As Object, ByVal value As Object)
        DirectCast(target, OnBoardingConfig.OnBoardingContactInfo).ContactAddress = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetContactName(ByVal target As Object, ByVal value As Object)
        DirectCast(target, OnBoardingConfig.OnBoardingContactInfo).Contactname = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetContactPhoneNumber(ByVal target As Object, ByVal value As Object)
        DirectCast(target, OnBoardingConfig.OnBoardingContactInfo).ContactPhoneNumber = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Tag accepts any object, so value is assigned without a cast; only target has to be a
    ''' Control.
    ''' </summary>
    Friend Shared Sub SetControlTag(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Control).Tag = value
    End Sub

    ''' <summary>
    ''' The OnBoardingStaffInfo setters below follow one pattern: target must be that type, and the
    ''' String-valued setters reject non-String values at the cast.
    ''' </summary>
    Friend Shared Sub SetDisplayName(ByVal target As Object, ByVal value As Object)
        DirectCast(target, OnBoardingStaffInfo).DisplayName = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetExternalPayrollCode(ByVal target As Object, ByVal value As Object)
        DirectCast(target, OnBoardingStaffInfo).ExternalPayrollCode = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' DataSource is typed Object, so value is passed on without a cast, and the grid binds to
    ''' whatever object it is given.
    ''' </summary>
    Friend Shared Sub SetGridDataSource(ByVal target As Object, ByVal value As Object)
        DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).DataSource = value
    End Sub

    ''' <summary>
    ''' Takes a Boolean directly, so the flag needs no cast. Only target can fail the DirectCast.
    ''' </summary>
    Friend Shared Sub SetNonPayrollStaff(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, OnBoardingStaffInfo).NonPayrollStaff = value
    End Sub

    Friend Shared Sub SetPayGroup(ByVal target As Object, ByVal value As Object)
        DirectCast(target, OnBoardingStaffInfo).PayGroup = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetPinCode(ByVal target As Object, ByVal value As Object)
        DirectCast(target, OnBoardingStaffInfo).PinCode = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' StartPosition is applied when the form is first shown. Setting it after the form is already
    ''' visible does not move the form.
    ''' </summary>
    Friend Shared Sub SetStartPosition(ByVal target As Object, ByVal value As FormStartPosition)
        DirectCast(target, Form).StartPosition = value
    End Sub

    Friend Shared Sub SetWelcomeEmailSent(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, OnBoardingStaffInfo).WelcomeEmailSent = value
    End Sub

    ''' <summary>
    ''' Takes a uctGrid.rowAddInfo and returns its Count as an Integer.
    ''' </summary>
    Friend Shared Function GetRowAddInfoCount(ByVal target As Object) As Integer
        Return DirectCast(target, uctGrid.rowAddInfo).Count
    End Function

    ''' <summary>
    ''' RowCol is the C1 base class of both Row and Column, so this one helper can switch editing on
    ''' or off for either.
    ''' </summary>
    Friend Shared Sub SetRowColAllowEditing(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, C1.Win.C1FlexGrid.RowCol).AllowEditing = value
    End Sub

    ''' <summary>
    ''' Both colour setters forward to another module, and the Color arrives there unchanged.
    ''' </summary>
    Friend Shared Sub SetCellBackColor(ByVal target As Object, ByVal value As Color)
        Global.WelroDex.RetroRoster.SetCellBackColor(target, value)
    End Sub

    Friend Shared Sub SetCellForeColor(ByVal target As Object, ByVal value As Color)
        Global.WelroDex.RetroRoster.SetCellForeColor(target, value)
    End Sub

    Friend Shared Sub SetRowVisible(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmImportAccruals.SetRowVisible(target, value)
    End Sub

    ''' <summary>
    ''' Although it is named GetFlexGridRows, it forwards to the GetGridRows of the generic accrual
    ''' importer. That is a different target from the GetGridRows helper above, which goes to
    ''' RosterPrintHelper.
    ''' </summary>
    Friend Shared Function GetFlexGridRows(ByVal grid As Object) As Object
        Return Global.WelroDex.clsGenericAccrImport.GetGridRows(grid)
    End Function

    Friend Shared Function GetColumnCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clGroups.clColumn)).Count
    End Function

    ''' <summary>
    ''' SelectionModeEnum is C1's own enum, and target must be a C1FlexGridBase, which C1FlexGrid
    ''' derives from.
    ''' </summary>
    Friend Shared Sub SetGridSelectionMode(ByVal target As Object, ByVal value As C1.Win.C1FlexGrid.SelectionModeEnum)
        DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).SelectionMode = value
    End Sub

    ''' <summary>
    ''' SelectedKey comes back as Object, so callers compare or cast it themselves.
    ''' </summary>
    Friend Shared Function GetSortedComboSelectedKey(ByVal target As Object) As Object
        Return DirectCast(target, uctSortedCombo).SelectedKey
    End Function

    Friend Shared Function GetUctDateValue(ByVal target As Object) As Object
        Return DirectCast(target, uctDate).Value
    End Function

    Friend Shared Function GetUsrColumns(ByVal target As Object) As Object
        Return DirectCast(target, uctGrid).usrColumns
    End Function

    Friend Shared Function GetUsrRows(ByVal target As Object) As Object
        Return DirectCast(target, uctGrid).usrRows
    End Function

    ''' <summary>
    ''' GetUctDateValue above returns Value as Object. Passing that result straight back to this
    ''' helper works only when Value holds a String at run time.
    ''' </summary>
    Friend Shared Sub SetDateValue(ByVal target As Object, ByVal value As Object)
        DirectCast(target, uctDate).Value = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetSortedComboText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, uctSortedCombo).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Callers get the time from the helper this method forwards to, not from Date.Now, so they see
    ''' whatever time that helper reports.
    ''' </summary>
    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    ''' <summary>
    ''' The column comes before the row both in the parameter list and in the usrCells index. A call
    ''' meant for row 3, column 1 must pass col = 1 and row = 3.
    ''' </summary>
    Friend Shared Function GetGridValue(ByVal grid As Object, ByVal col As Integer, ByVal row As Integer) As Object
        Return DirectCast(grid, Global.WelroDex.uctGrid).usrCells(col, row)
    End Function

    Friend Shared Function GetUsrColumn(ByVal grid As Object, ByVal index As Integer) As Object
        Return DirectCast(grid, Global.WelroDex.uctGrid).usrColumns(index)
    End Function

    Friend Shared Function GetUsrRowAt(ByVal grid As Object, ByVal index As Integer) As Object
        Return DirectCast(grid, Global.WelroDex.uctGrid).usrRows(index)
    End Function

    ''' <summary>
    ''' Calls IsAdmin on a clAccess object. IsAllowed below checks a single enumUserPerm action
    ''' through a different module.
    ''' </summary>
    Friend Shared Function IsAdministrator(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsAdmin()
    End Function

    ''' <summary>
    ''' CStr converts the name, so a number such as 3 becomes the column name "3", but columnType
    ''' must already be a Type. DataColumnCollection.Add throws DuplicateNameException when a column
    ''' of that name exists, so a second call with the same name fails.
    ''' </summary>
    Friend Shared Function AddDataColumn(ByVal columns As Object, ByVal columnName As Object, ByVal columnType As Object) As Object
        Return DirectCast(columns, DataColumnCollection).Add(CStr(columnName), DirectCast(columnType, Type))
    End Function

    ''' <summary>
    ''' CStr converts the site name to text first. What comes back when no site matches is decided
    ''' by clSites.IndexOf.
    ''' </summary>
    Friend Shared Function FindSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    ''' <summary>
    ''' Reads the Password property of the payroll settings object and returns it as Object, so
    ''' callers convert it themselves.
    ''' </summary>
    Friend Shared Function GetPayrollPassword(ByVal settings As Object) As Object
        Return DirectCast(settings, Global.WelroDex.clGlobalSettings.MyobSettings).Password
    End Function

    ''' <summary>
    ''' The uctGrid helpers from here to SetColumnInfoVisible each work on a single row, cell or
    ''' column info object, not on the grid itself.
    ''' </summary>
    Friend Shared Function GetRowTag(ByVal target As Object) As Object
        Return DirectCast(target, uctGrid.rowInfo).Tag
    End Function

    Friend Shared Function IsAllowed(ByVal access As Object, ByVal action As Global.WelroDex.enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, action)
    End Function

    Friend Shared Sub SetCellInfoValue(ByVal target As Object, ByVal value As Object)
        DirectCast(target, uctGrid.cellInfo).Value = value
    End Sub

    Friend Shared Sub SetCellReadOnly(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, uctGrid.cellInfo).ReadOnly = value
    End Sub

    Friend Shared Sub SetColumnInfoVisible(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, uctGrid.columnInfo).Visible = value
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the dialog closes and then returns its DialogResult. Any Form works
    ''' as owner, because owner is cast to IWin32Window. ShowDialog throws InvalidOperationException
    ''' if the form is already visible.
    ''' </summary>
    Friend Shared Function ShowDialogOwned(ByVal form As Object, ByVal owner As Object) As DialogResult
        Return DirectCast(form, Form).ShowDialog(DirectCast(owner, IWin32Window))
    End Function

    ''' <summary>
    ''' values must be an Object array. Array covariance lets a String() pass the cast, but an
    ''' Integer() does not. DataRowCollection.Add fills the columns in order, throws
    ''' ArgumentException when there are more values than columns, and returns the new row.
    ''' </summary>
    Friend Shared Function AddDataRow(ByVal rows As Object, ByVal values As Object) As Object
        Return DirectCast(rows, DataRowCollection).Add(DirectCast(values, Object()))
    End Function

    ''' <summary>
    ''' The index is zero-based, so a value of Count or more throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Function GetGridRow(ByVal rows As Object, ByVal index As Integer) As Object
        Return DirectCast(rows, DataGridViewRowCollection)(index)
    End Function

    Friend Shared Function GetCellTag(ByVal target As Object) As Object
        Return DirectCast(target, uctGrid.cellInfo).Tag
    End Function

    ''' <summary>
    ''' Forwards to the GetCellValue of the staff import form, unlike GetCellTag just above, which
    ''' reads the cellInfo directly.
    ''' </summary>
    Friend Shared Function GetCellValue(ByVal target As Object) As Object
        Return Global.WelroDex.frmImportStaff_API.GetCellValue(target)
    End Function

    ''' <summary>
    ''' From here, several getters return a concrete type such as Button, uctDate or TextBox instead
    ''' of Object, so callers can use the control without casting.
    ''' </summary>
    Friend Shared Function GetParallelRefreshButton(ByVal target As Object) As Button
        Return DirectCast(target, frmStaffEdit_API).btnDBParallelRefresh
    End Function

    Friend Shared Function GetRefreshButton(ByVal target As Object) As Button
        Return DirectCast(target, frmStaffEdit_API).btnDBRefresh
    End Function

    Friend Shared Function GetMinRosteredHoursCheck(ByVal target As Object) As uctGroupCheck
        Return DirectCast(target, frmStaffEdit_API).chkMinRosteredHrs
    End Function

    Friend Shared Function GetMinRosteredHoursLabel(ByVal target As Object) As Label
        Return DirectCast(target, frmStaffEdit_API).lblMinRosteredHrs
    End Function

    Friend Shared Function GetOverrideLimitHoursCheckBox(ByVal target As Object) As uctGroupCheck
        Return DirectCast(target, frmStaffEdit_API).chkOverrideLimitHoursValue
    End Function

    Friend Shared Function GetOverrideMinHoursCheckBox(ByVal target As Object) As uctGroupCheck
        Return DirectCast(target, frmStaffEdit_API).chkOverrideMinHoursValue
    End Function

    Friend Shared Function GetOverrideMobileTextBox(ByVal target As Object) As TextBox
        Return DirectCast(target, frmStaffEdit_API).txtOverrideMobileValue
    End Function

    Friend Shared Function GetPanelThree(ByVal target As Object) As Panel
        Return DirectCast(target, frmStaffEdit_API).Panel3
    End Function

    Friend Shared Function GetDobPicker(ByVal target As Object) As uctDate
        Return DirectCast(target, frmStaffEdit_API).dteDOB
    End Function

    Friend Shared Function GetAccrueAsAtPicker(ByVal target As Object) As uctDate
        Return DirectCast(target, frmStaffEdit_API).dteAccrueAsAt
    End Function

    Friend Shared Function GetAvgWeeklyHoursBox(ByVal target As Object) As NumericUpDown
        Return DirectCast(target, frmStaffEdit_API).updAvgWeeklyHrs
    End Function

    Friend Shared Function GetContactAddressTextBox(ByVal target As Object) As TextBox
        Return DirectCast(target, frmStaffEdit_API).txtEmpContactAddress
    End Function

    Friend Shared Function GetContactMobileTextBox(ByVal target As Object) As TextBox
        Return DirectCast(target, frmStaffEdit_API).txtEmpContactMobile
    End Function

    ''' <summary>
    ''' Asks the exporter whether its timesheet column code list may be refreshed. payrollApp must
    ''' implement PayrollExporter.IAppInfo.
    ''' </summary>
    Friend Shared Function CanRefreshTimesheetColumnCodes(ByVal payrollApp As Object) As Boolean
        Return DirectCast(payrollApp, PayrollExporter.IAppInfo).AllowRefreshTimesheetColumnCodeList()
    End Function

    ''' <summary>
    ''' ToShortDateString uses the current culture's short date pattern, so the same date prints
    ''' differently under different regional settings. Text produced here may not parse back
    ''' correctly under another culture.
    ''' </summary>
    Friend Shared Function DateToString(ByVal value As Date) As String
        Return value.ToShortDateString()
    End Function

    ' The exporter of a payroll format (its database object); without a form, this form owns it.
    Friend Shared Function OpenPayrollFormat(ByVal form As Form, ByVal payrollFormat As modEnums.enmPayrollFormat) As PayrollExporter.IAppInfo
        Return PayrollExporter.CreateDB(form, payrollFormat)
    End Function

    ''' <summary>
    ''' Each call runs CreateDB again, and nothing here keeps the returned exporter, so a caller
    ''' that needs the same object must hold on to it.
    ''' </summary>
    Friend Function OpenPayrollFormat(ByVal payrollFormat As modEnums.enmPayrollFormat) As PayrollExporter.IAppInfo
        Return PayrollExporter.CreateDB(Me, payrollFormat)
    End Function

    ' An entitlement as listed: its alias, or its name where it has none.
    Friend Shared Function GetEntitleDisplayName(ByVal entitle As Object) As Object
        Return DirectCast(entitle, clGroups.clEntitle).ToString()
    End Function

    ' The back colour of the focused row in the qualifications grid (its text is white).
    Friend Shared Function GetSelectionHighlightColor() As Color
        Return SystemColors.Highlight
    End Function

    ''' <summary>
    ''' The index selects the cell by the column's Index, not by its DisplayIndex. Reordering
    ''' columns on screen therefore does not change which cell a given number reads.
    ''' </summary>
    Friend Shared Function GetGridCell(ByVal cells As Object, ByVal index As Integer) As Object
        Return DirectCast(cells, DataGridViewCellCollection)(index)
    End Function

    ''' <summary>
    ''' C1 row collections include the fixed rows, so in a grid with one fixed header row the first
    ''' data row is index 1.
    ''' </summary>
    Friend Shared Function GetGridRowAt(ByVal rows As Object, ByVal index As Integer) As Object
        Return DirectCast(rows, C1.Win.C1FlexGrid.RowCollection)(index)
    End Function

    ''' <summary>
    ''' StyleNew returns the row's or column's own style and creates one if none exists. Even a read
    ''' through this helper can therefore add a custom style to the grid.
    ''' </summary>
    Friend Shared Function GetRowColStyleNew(ByVal rowCol As Object) As Object
        Return DirectCast(rowCol, C1.Win.C1FlexGrid.RowCol).StyleNew
    End Function

    ''' <summary>
    ''' CStr of Nothing gives Nothing, so a Nothing text throws NullReferenceException at EndsWith.
    ''' The comparison follows the current culture.
    ''' </summary>
    Friend Shared Function StringEndsWith(ByVal text As Object, ByVal suffix As Object) As Boolean
        Return CStr(text).EndsWith(CStr(suffix))
    End Function

    ''' <summary>
    ''' Replaces every occurrence, matching case exactly. A Nothing replacement removes the matches,
    ''' while a Nothing find throws ArgumentNullException.
    ''' </summary>
    Friend Shared Function StringReplace(ByVal text As Object, ByVal find As Object, ByVal replacement As Object) As Object
        Return CStr(text).Replace(CStr(find), CStr(replacement))
    End Function

    Friend Shared Sub AddTabPage(ByVal pages As Object, ByVal page As Object)
        DirectCast(pages, TabControl.TabPageCollection).Add(DirectCast(page, TabPage))
    End Sub

    ''' <summary>
    ''' Removing a page detaches it without disposing it, which is why AddTabPage can put the same
    ''' page back later.
    ''' </summary>
    Friend Shared Sub RemoveTabPage(ByVal pages As Object, ByVal page As Object)
        DirectCast(pages, TabControl.TabPageCollection).Remove(DirectCast(page, TabPage))
    End Sub

    ''' <summary>
    ''' ControlCollection.Remove does not dispose the control, and it does nothing when the control
    ''' is not in that collection.
    ''' </summary>
    Friend Shared Sub RemoveControl(ByVal controls As Object, ByVal control As Object)
        DirectCast(controls, Control.ControlCollection).Remove(DirectCast(control, Control))
    End Sub

    ''' <summary>
    ''' RemoveHandler matches on the delegate's target and method. A handler that was never
    ''' attached, or a separate lambda with the same body, leaves the event's handler list
    ''' unchanged.
    ''' </summary>
    Friend Shared Sub RemoveDoubleClickHandler(ByVal target As Object, ByVal handler As EventHandler)
        RemoveHandler DirectCast(target, Control).DoubleClick, handler
    End Sub

    ''' <summary>
    ''' owner must be a Form or Nothing, and Nothing clears the ownership. An owned form stays above
    ''' its owner and is minimized and closed along with it.
    ''' </summary>
    Friend Shared Sub SetOwnerEX(ByVal form As Object, ByVal owner As Object)
        DirectCast(form, Form).Owner = DirectCast(owner, Form)
    End Sub
End Class
End Namespace
