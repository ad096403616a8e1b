Option Explicit On

Imports C1.C1Report
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Imports System.ServiceModel
Imports ObsaTo.Interfaces_2_1
Imports RosterForms.RosterForm
Imports WelroDex.DrawingUtils
Namespace WelroDex
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent, ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base control is still disposed if disposing the component
        ' container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Useful constants
    Public Const SELECT_TEXT As String = "<select>"

    'Events raised by this control
    Public Event Changed As ILeaveView.ChangedHandler Implements ILeaveView.Changed
    Public Event SetSortAndDateVisibility As ILeaveView.SetSortAndDateVisibilityHandler Implements ILeaveView.SetSortAndDateVisibility
    Public Event DateSelected As ILeaveView.DateSelectedHandler Implements ILeaveView.DateSelected
    Public Event TabSelected As ILeaveView.RefreshHandler Implements ILeaveView.TabSelected
    Public Event NeedsClose As ILeaveView.NeedsCloseHandler Implements ILeaveView.NeedsClose
    Public Event TextValueChanged As ILeaveView.TextValueChangedHandler Implements ILeaveView.TextValueChanged
    'NB: this one is raised by control building all alert information
    'It is used by the roster caller to know how break info box
    Public Event UpdateAlerts As ILeaveView.UpdateAlertsHandler Implements ILeaveView.UpdateAlerts

    'Because this control is used as a base for timesheet entry, it is important to be able to update this control's staff list
    'without upsetting the child tabs. Therefore, the parent changes this property to note which departments are now authorised
    'and the uctRosterAPIv2_0 control filters to make sure that no further departments can be added.
    Public msNewDepartmentFilter As New List(Of String)
    ''' <summary>
    ''' This is private, unlike msNewDepartmentFilter, which the parent writes to directly.
    ''' </summary>
    Private msAllAccessibleDepartments As New List(Of String)

    'The following "mbBlockCallsToRefresh" flag is used to protect this control from complications associated with inter-tab communications
    Private mbBlockCallsToRefreshMe As Boolean = False

    'Constants for the number of shift strips that can be displayed for one day
    Private Const TOTALS_OFFSET As Integer = -10
    Private Const SHIFT_SELECTOR_WIDTH_OFFSET As Integer = 220
    ''' <summary>
    ''' These have constant-style names but are ordinary instance fields that can change at run
    ''' time. MAX_SHIFTS_FOR_DAY starts at 0, and the selector count starts at its maximum of 15.
    ''' </summary>
    Private MAX_SHIFTS_FOR_DAY As Integer = 0
    Private MAX_SHIFT_SELECTOR_COUNT As Integer = 15
    Private SHIFT_SELECTOR_COUNT As Integer = 15
    ''' <summary>
    ''' This has no initializer, so it is 0 until something assigns it.
    ''' </summary>
    Private SHIFT_SELECTOR_WIDTH As Integer
    Private FIRST_SHIFT_SELECTOR_TOP As Integer = 42
    ''' <summary>
    ''' These sizes are read once, when the control is constructed. Changing CaptureInProgress
    ''' afterwards does not resize an existing control. A constant such as the one used here can be
    ''' referenced even though it is declared further down.
    ''' </summary>
    Private SHIFT_SELECTOR_HEIGHT As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, NEW_LOOK_LARGE_SHIFT_SELECTOR_HEIGHT, 22)
    ''' <summary>
    ''' With capture in progress the padding is -1 rather than 4, so any layout step that adds it
    ''' between strips has to handle a negative value.
    ''' </summary>
    Private SHIFT_SELECTOR_PADDING As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, -1, 4)
    Private SHIFT_SELECTORS_LEFT As Integer = 146
    ''' <summary>
    ''' Capture mode gives taller staff and time strips (20 and 22 instead of 16 and 12) and no time
    ''' strip overhang (0 instead of 20).
    ''' </summary>
    Private STAFF_STRIP_HEIGHT As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 20, 16)
    Private TIME_STRIP_HEIGHT As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 22, 12)
    Private TIME_STRIP_OVERHANG As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 0, 20)
    'Following are the constant values for the buttons at top left of staffstrip
    Private STAFF_BUTTON_LEFT As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 0, 6)
    Private STAFF_BUTTON_PADDING As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 0, 6)
    Private QUALIFICATION_BUTTON_WIDTH As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 35, 22)
    Private Const NEW_LOOK_LARGE_SHIFT_SELECTOR_HEIGHT As Integer = 40
    Private Const NEW_LOOK_SMALL_SHIFT_SELECTOR_HEIGHT As Integer = 26

    Private mbIgnoreScroll As Boolean  'If true, event handlers don't do anything
    ''' <summary>
    ''' This array is Nothing until drawing first sizes it, so any code that runs before then must
    ''' check for Nothing.
    ''' </summary>
    Private mbtnStaff() As Button  'array of buttons to use as staff markers to the left (NB: this is a dynamically sized array and is built on screen drawing as necessary
    Private StaffButtonToolTip As New ToolTip 'This will hold the staff name tooltips for the buttons in mbtnStaff
    Private mbtnQualifications() As Button 'array of buttons to promot Department filter dropdown
    ''' <summary>
    ''' Like the staff buttons, this array is Nothing until drawing sizes it.
    ''' </summary>
    Private mroShift() As RosterStripAPIv2_0 'array of shift strips (NB: this is a dynamically sized array and is built on screen drawing as necessary
    Private mlblDate() As Label 'array of labels to display dates
    Private mlblShiftHours() As Label 'array of labels to display hour totals
    Private mlblShiftCost() As Label 'array of labels to display shift costs`
    Private mlblHours As Label 'label to hold the totals for hours and costs
    Private mtiTimes As TimeStrip 'time strip showing period totals
    Private mssStaff As StaffStrip 'staff strip showing staff names and employment information
    Private miTopVisibleLine As Integer 'this is noted for the undo function
    Private mbIgnoreTextChange As Boolean = False
    Private mbRosterByEmployee As Boolean = False

    Private miLastSelectedTabIndex As Integer = 0
    Public mbInitialised As Boolean = False

    Private mbCostsShowing As Boolean = False

    'To store a timesheet object to use with the Cost Breakout checkbox
    'When checked, a timesheet is created from the roster c1flexgridv2_0 at the current page 
    'and cost is calculated
    Private mtshCost As New ObsaTo.Core.Timesheet
    Protected mbIndicateOT As Boolean = False
    Private mpayUse As ObsaTo.Core.PayGroup

    'Two variables to store the last day of the previous roster/week and the first day 
    'of the next roster/week (typically used in roster by employee mode).
    Private mLastDayOfPrevRosterOrTS As New ObsaTo.Core.Roster.Day
    Private mFirstDayOfNextRosterOrTS As New ObsaTo.Core.Roster.Day

    ''' <summary>
    ''' These controls are created by field initializers as soon as the control is constructed, not
    ''' by the designer code.
    ''' </summary>
    Friend WithEvents pnlStaffCount As New Panel
    Private SplitterMaximized As Boolean = False
    Private WithEvents btnExpandStaffStrip As New Button

    Private _totalHoursLabel As New Label
    Protected sortedDeptsList As New List(Of String)

    Protected WithEvents chkShowRatio As New CheckBox
    Private lblStaff As New Label
    Private lblNewLookStaffBorder As New Label
    Private lblNewLookTime As New Label

    'Arrays to record the list of chosen qualifications by staff strip position
    Private SelectedQualifications() As List(Of String)  'NB this is an array of lists of strings

    Private miFilteredRowCount As Integer = 0 'Count of rows to display when qualifications selected (i.e. not all staff shown when filtered).

    'Flag to signify if row increment should be done by one when setting up roster strips
    Protected mbAlwaysShowAnExtraRow As Boolean = True


    Protected mbChangedForNewLook As Boolean
    Protected mEightOrFourWeekBaseTS As New EightFourTwoWeekBaseTS

    Protected mRoster As ObsaTo.Core.Roster

    'Indicates if the leave splits are locked
    Public LockLeaveSplits As Boolean = True

    'Holds leave splits if they are locked and leave dates are needed
    Public LeaveDatesForThisRoster As clsLeaveDates = Nothing

    Private mJustSelectedStaffCodes As New List(Of String)
    Protected StaffCodeOrder As New List(Of String)
    Protected mFullStaffList As New SortedList(Of String, ObsaTo.Core.StaffListItem)

    Private mSubmitted As clSubmitted
    Private mTimesheetAPIv2_0 As ObsaTo.Core.Timesheet
#Region "StaffSelect Interface Implementation"
    Private mbSendByDepartment As Boolean
    Private mbTwoPagesWide As Boolean
    Private mTransparentPanel As New TransparentPanel
#End Region

    ''' <summary>
    ''' Field initializers run before this body, so every field declared "As New" already exists
    ''' when InitializeComponent executes.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Shared Function LookupByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetLoggedInUserIndex(ByVal access As Object) As Integer
        Return Global.CompilerShims.RosterHelpers.GetLoggedInUserIndex(access)
    End Function

    Friend Shared Function GetChildCountLabel(ByVal target As Object) As Object
        Return DirectCast(target, uctRosterAPIv2_0).lblChildCount
    End Function

    Friend Shared Function GetCostPerShiftCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, uctRosterAPIv2_0).chkCostPerShift
    End Function

    Friend Shared Function GetHoursTab(ByVal target As Object) As Object
        Return DirectCast(target, uctRosterAPIv2_0).tabHours
    End Function

    Friend Shared Function GetRosterTabControl(ByVal target As Object) As Object
        Return DirectCast(target, uctRosterAPIv2_0).tbcRoster
    End Function

    Friend Shared Function GetShowRatioCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, uctRosterAPIv2_0).chkShowRatio
    End Function

    Friend Shared Function IsStaffTerminated(ByVal entry As Object) As Boolean
        Return Global.WelroDex.frmSMSSend.IsStaffTerminated(entry)
    End Function

    Friend Shared Function GetRebrandBackColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_BG
    End Function

    Friend Shared Function GetRebrandForeColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_FG
    End Function

    Friend Shared Function FindDepartmentIndex(ByVal departments As Object, ByVal name As Object) As Integer
        Return DirectCast(departments, Global.WelroDex.clGarviDexSettings.clDepartments).IndexOf(CStr(name))
    End Function

    Friend Shared Function GetStaffIndex(ByVal staff As Object, ByVal staffCode As Object, ByVal includeTerminated As Boolean) As Integer
        Return DirectCast(staff, Global.WelroDex.clStaff).IndexOf(CStr(staffCode), includeTerminated)
    End Function

    Friend Shared Function GetGroupAtPeriodStart(ByVal groups As Object, ByVal periodStartDate As Date) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetGroupsAt(groups, periodStartDate)
    End Function

    Friend Shared Function IsSystemEngineerAccess(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function
End Class

End Namespace
