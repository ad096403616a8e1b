Imports ObsaTo.Core
Imports ObsaTo.Core.ShiftTemplateExtension
Imports ObsaTo.Core.COMMON_ENUMS

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents colType As ColumnHeader
    Protected WithEvents lblFlareID As Label
    Public WithEvents cbFlareStatus As ComboBox
    Public WithEvents lblFlareBasis As Label
    Protected WithEvents updContractedHours As NumericUpDown
    Protected WithEvents chkContractedHours As uctGroupCheck
    Protected WithEvents chkExcludeFromOnboarding As CheckBox
    Protected WithEvents lblExportedForPayroll As Label
    Protected WithEvents chkUseLogBook As CheckBox
    Protected WithEvents tabLocations As TabPage
    Public WithEvents lvwLocations As ListView
    Public WithEvents ColumnHeader4 As ColumnHeader
    Public WithEvents ColumnHeader5 As ColumnHeader
    Protected WithEvents tabNotes As TabPage
    Protected WithEvents txtNotes As TextBox
    Protected WithEvents txtParallelPayrollCode As TextBox
    Protected WithEvents lblParallelPayrollCode As Label
    Protected WithEvents pnlStaffInfo As Panel
    Protected WithEvents btnDBParallelRefresh As Button
    Protected WithEvents pnlMobileInstructionsInfo As Panel
    Protected WithEvents btnDownloadServiceItems As Button
    Protected WithEvents cboServiceItems As ComboBox
    Friend WithEvents Label14 As Label
    Protected WithEvents updAvgWeeklyHrs As NumericUpDown

#Region "Vars"

    Private IsLoadingData As Boolean = False

    Protected mOrig As New ObsaTo.Core.StaffListItem												'Original staff member information from local DB (reference)



    Private PendingStaffItem As New ObsaTo.Core.StaffListItem							'Changed staff member information to be saved to the DB

    ''' <summary>
    ''' Starts True, so the window reports no changes unless something later sets it to False.
    ''' </summary>
    Public retCancelled As Boolean = True									'Does the return object have make changes or is it not updated? True = No changes, False = updated

    Protected mbHrsPerReq As Boolean = False								'Selected site requires Hrs Per Wk
    Protected mbOverrideReq As Boolean = False							'Selected has override ON
    Protected mbEntReq As Boolean = False								'Selected site requires Ent
    ''' <summary>
    ''' These two store flags start True, unlike the other site flags, which start False.
    ''' </summary>
    Protected mbStoreReq As Boolean = True								'Selected Site has stores
    Protected mbOtherStoresReq As Boolean = True 							'True if other stores exist for selected Main Site

    Protected mbAllowSetDept As Boolean = False							'Should Display Department Fields
    Private DepartmentList As New clGarviDexSettings.clDepartments
    Protected mbCanEditStaffExt As Boolean = False					'When false, don't allow edit of payrates, ooc, employment details, hrs per, etc
    Protected mbCanOnlyEditStaffExt As Boolean = False					'When true, we don't allow any changes through WLRoster (synch from payroll)
    Protected mbOnboarding As Boolean = False 							'Indicates the staff member is being onboarded - default as false
    Protected mbOnboardingFailed As Boolean = False
    Protected mSelectedMainSiteCode As String = ""

    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so it can be added to or looped over before any
    ''' shifts are loaded.
    ''' </summary>
    Protected mStandardShifts As New List(Of ShiftTemplate) 'Template Shift List of Custom Fav Shifts

    Protected mPayDetails As New ObsaTo.Core.PayDetails
#End Region

    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so it can be used before any candidates are
    ''' loaded.
    ''' </summary>
    Private OnboardingStaffList As List(Of Staff_OnBoarding.OnBoardingStaffInfo) = New List(Of Staff_OnBoarding.OnBoardingStaffInfo)

    Private _stripCount As Integer = 7
    Private RowCount As Integer = 525
    Private SelectedIndex As Integer = 4

    ''' <summary>
    ''' Only builds the controls; Initialise is not called here, so no staff member is loaded and
    ''' every field keeps its declared default.
    ''' </summary>
    Protected Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(stfMemberOrig As ObsaTo.Core.StaffListItem, stfMemberToChange As ObsaTo.Core.StaffListItem, stfDetailOrig As ObsaTo.Core.StaffDetailListItem, stfDetailToChange As ObsaTo.Core.StaffDetailListItem, FullStaffList As ObsaTo.Core.StaffList, origNote As String, noteToChange As String, ForEdit As Boolean, ParentForm As frmStaffEdit_API.iParent, MainSiteName As String, SiteName As String, IsNonPayroll As Boolean, Onboarding As Boolean, PayDetails As ObsaTo.Core.PayDetails)
        InitializeComponent()
        ' Called after InitializeComponent, so the controls already exist when Initialise runs.
        Initialise(stfMemberOrig, stfMemberToChange, stfDetailOrig, stfDetailToChange, FullStaffList, origNote, noteToChange, ForEdit, ParentForm, MainSiteName, SiteName, IsNonPayroll, Onboarding, PayDetails)
    End Sub

End Class
End Namespace
