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
    Friend WithEvents GeneralGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FirstNameLabel As System.Windows.Forms.Label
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
    Friend WithEvents StoreCombo As uctSortedCombo
    Friend WithEvents DepartmentCombo As ComboBox
    Friend WithEvents DepartmentLabel As System.Windows.Forms.Label
    Friend WithEvents HoursUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents HoursLabel As System.Windows.Forms.Label
    Friend WithEvents TerminateCheck As uctGroupCheck
    Friend WithEvents OtherStoresListView As System.Windows.Forms.ListView
    Friend WithEvents StoreColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ExcludeFromBudgetsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents PayDetailsTab As System.Windows.Forms.TabPage
    Friend WithEvents AllowTab As System.Windows.Forms.TabPage
    Friend WithEvents AllowDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents FirstTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SecondTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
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

    Protected mfrmParent As iParent

    Protected mbForEdit As Boolean

    ''' <summary>
    ''' This field and the surname below start as Nothing, not an empty string, until assigned.
    ''' </summary>
    Public retFirstName As String
    Public retSurname As String

    Protected mStaffMemberOrig As StaffListItem
    Protected mStaffMemberToChange As StaffListItem

    Protected mStaffDetailOrig As StaffDetailListItem
    Protected mStaffDetailToChange As StaffDetailListItem

    Protected mFullStaffList As StaffList


    Protected mNoteOrig As String
    Protected mNoteToChange As String      'API 2.1


    Protected mbIsNonPayroll As Boolean
    ''' <summary>
    ''' This is Private, so derived forms cannot read the key directly. The Protected site name
    ''' below is visible to them.
    ''' </summary>
    Private _siteKey As String
    Protected msSiteName As String


    Protected mpayUse As clGroups.clPayGroup


    Private TimeStripControl As TimeStrip
    ''' <summary>
    ''' This array and the two label arrays below have no size, so they are Nothing until created.
    ''' Indexing or taking Length before then throws NullReferenceException.
    ''' </summary>
    Private _rosterStrips() As RosterStripAPIv2_0
    Private TimeLabels() As System.Windows.Forms.Label
    Private _totalLabels() As System.Windows.Forms.Label

    Private SiteStaffLink As cls_v2_SiteStaffLink

#Region " Automated Onboarding properties "
    ''' <summary>
    ''' Shared, so all instances of this window use one slot and it can refer to only one window at
    ''' a time. While it holds a window, that window stays reachable even after it is closed, until
    ''' the field is cleared or overwritten.
    ''' </summary>
    Friend Shared Instance As frmStaffEdit_API
#End Region

End Class
End Namespace
