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
    Protected mEightOrFourWeekBaseTS As New AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS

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

#Region "ILeaveView members the roster view answers for itself"
    ' The roster editor (RosterForms2.RosterEditor) overrides these with the copies of the roster it
    ' keeps; this control on its own works on the roster it was given (mRoster).

    Public Overridable Function IsPublished() As Boolean Implements RosterForms.RosterForm.ILeaveView.IsPublished
        If mRoster Is Nothing Then Return False
        Return RosterUtilsv2_0.modAPIRosterv2_0.Published(mRoster)
    End Function

    ''' <summary>
    ''' This control keeps no copy of the roster as it was read, so a change is what its own
    ''' change flag (ChangedForNewLook) records.
    ''' </summary>
    Public Overridable Function IsShiftsChanged() As Boolean Implements RosterForms.RosterForm.ILeaveView.IsShiftsChanged
        Return mbChangedForNewLook
    End Function

    ''' <summary>
    ''' Normal rosters only: True at the first shift whose staff member starts after the roster
    ''' ends, with the staff member and day described in sConflictList.
    ''' </summary>
    Public Overridable Function CheckStaffStartAfter(ByRef sConflictList As String) As Boolean Implements RosterForms.RosterForm.ILeaveView.CheckStaffStartAfter
        If mRoster Is Nothing OrElse App.RosterHelpers.RosterType <> modEnums.enumRosterType.NORMAL_ROSTER Then Return False

        Dim rosterEnd As Date = mRoster.EndDate
        For dayIndex As Integer = 0 To mRoster.Days.Count - 1
            Dim dayDate As Date = mRoster.Days.Keys(dayIndex)
            Dim rosterDay As ObsaTo.Core.Roster.Day = mRoster.Days(dayDate)
            For shiftIndex As Integer = 0 To rosterDay.Shifts.Count - 1
                Dim staffIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_comodFiles.StaffAPI, rosterDay.Shifts(shiftIndex).StaffCode, True)
                If staffIndex = -1 Then Continue For
                Dim staffItem As ObsaTo.Core.StaffListItem = _comodFiles.StaffAPI.Items(staffIndex)
                If StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WillStartAfter(staffItem, rosterEnd) Then
                    sConflictList = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(Cloud.Session.modSession.Username, staffItem,
                                        Not _comodFiles.LocOpts.ShowSurnameLast, True, _comodMain.UsingXero(False), _comodMain.IsPayroll()) &
                                    " starts on " & Format(staffItem.StartDate.Value, "d") &
                                    " but is rostered on " & Format(dayDate, "d")
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Writes the roster of the current type. Without a copy as read, the whole roster is sent as
    ''' changed (the write then takes the roster period from the start date).
    ''' </summary>
    Public Overridable Function SaveRoster() As Boolean Implements RosterForms.RosterForm.ILeaveView.SaveRoster
        If mRoster Is Nothing Then Return False
        Dim noOriginal As ObsaTo.Core.Roster = Nothing
        Dim saved As Boolean
        Me.Cursor = Cursors.WaitCursor
        Try
            Select Case App.RosterHelpers.RosterType
                Case modEnums.enumRosterType.TEMPLATE
                    saved = _comodSerialise.WriteTemplate(Me.ParentForm, App.RosterHelpers.RosterDate, App.RosterHelpers.DepartmentFilter, Nothing, Nothing, True,
                                                          _comodFiles.StaffAPI, noOriginal, mRoster, Nothing, True, False, True)
                Case modEnums.enumRosterType.ROTATING_ROSTER
                    saved = _comodSerialise.WriteRotatingRoster(Me.ParentForm, App.RosterHelpers.RosterDate, App.RosterHelpers.RotationWeek2, Nothing, Nothing, True,
                                                                _comodFiles.StaffAPI, noOriginal, mRoster, Nothing, True, False, True)
                Case Else
                    saved = _comodSerialise.WriteRoster(Me.ParentForm, App.RosterHelpers.RosterDate, Nothing, Nothing, True,
                                                        _comodFiles.StaffAPI, noOriginal, mRoster, Nothing, True, False, True)
            End Select
        Finally
            Me.Cursor = Cursors.Default
        End Try
        If saved Then mbChangedForNewLook = False
        Return saved
    End Function

    ''' <summary>
    ''' The roster form's copy call: the same ten values, in the same order, as the day-roster
    ''' copier's ExtCopyFromDifferent takes.
    ''' </summary>
    Private Sub CopyFromDifferentRoster(ByVal ow As Form, ByVal PasteAll As Boolean, ByVal TabIndex As Integer, ByVal OnlyBlankShifts As Boolean, Optional ByVal DepartmentFilter As String = "*", Optional Append As Boolean = False, Optional NewDate As Date = Nothing, Optional Daysofweek() As Boolean = Nothing, Optional Deptfilter2 As List(Of String) = Nothing, Optional PasteAcrossWeeks As Boolean = False) Implements RosterForms.RosterForm.ILeaveView.ExtCopyFromDifferent
        ExtCopyFromDifferent(ow, PasteAll, TabIndex, OnlyBlankShifts, DepartmentFilter, Append, NewDate, Daysofweek, Deptfilter2, PasteAcrossWeeks)
    End Sub
#End Region

#Region "Helpers the roster view's own code calls"

    ' Names and starting texts of the per-row total labels built in CreateShiftSelector. The
    ' totals are cleared to "" when there is nothing to show, so they start out blank.
    Private Const c_sDATE_NAME As String = "lblDate_"
    Private Const c_sDEFAULT_DATE_TEXT As String = ""
    Private Const c_sSHIFT_HOURS_NAME As String = "lblShiftHours_"
    Private Const c_sDEFAULT_SHIFT_HOURS_TEXT As String = ""
    Private Const c_sSHIFT_COST_NAME As String = "lblShiftCost_"
    Private Const c_sDEFAULT_TIME_COST_TEXT As String = ""

    ' The strip's action menu text (shown only in the by-day view, where it removes the shift).
    Private Const RESOURCE_DRIVER_STAFF As String = "Remove Shift"
    Private Const RESOURCE_DRIVER_STATUS As String = "Clear Day"

    ''' <summary>Colours of the hours summary list; the totals match the pays view's.</summary>
    Private NotInheritable Class msColours
        Private Sub New()
        End Sub
        Public Shared ReadOnly clHoursSummaryTotalBackColour As Color = Color.DarkSeaGreen
    End Class

    ''' <summary>The flat (dark rebrand) look, where staff and qualification buttons take white text.</summary>
    Private ReadOnly Property UCTFlatLook As Boolean
        Get
            Return modRebrand.ENABLE_REBRAND AndAlso _comodMain.UseRebrandDarkMode()
        End Get
    End Property

    ''' <summary>
    ''' The roster day a strip row shows: in the by-employee view each row is a day of the period,
    ''' otherwise every row is on the selected day.
    ''' </summary>
    Private Function DayIndexOfRosterCol(ByVal ControlIndex As Integer) As Integer
        Return If(mbRosterByEmployee, ControlIndex, GetCurrentDayIndex())
    End Function

    Private Function GetDateOfRosterColToBeDisplayed(ByVal ControlIndex As Integer) As Date
        Return App.RosterHelpers.RosterDate.AddDays(DayIndexOfRosterCol(ControlIndex))
    End Function

    ''' <summary>The strips ask for a shift through an Object reference; this hands them the roster shift.</summary>
    Private Sub ResolveNewShift(ByVal Sender As Object, ByRef ShiftRef As Object)
        Dim newShift As ObsaTo.Core.Roster.Shift = Nothing
        RosterStrip_GetNewShiftRef(Sender, newShift)
        ShiftRef = newShift
    End Sub

    Private Shared Function ConvertOldPayGroup(ByVal payGroup As clGroups.clPayGroup) As ObsaTo.Core.PayGroup
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(payGroup)
    End Function

    ''' <summary>Index of the staff member's shift on a costing timesheet day, or -1.</summary>
    Private Shared Function GetShiftIndex(ByVal day As ObsaTo.Core.Timesheet.Day, ByVal staffCode As String) As Integer
        Return TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(day, staffCode)
    End Function

    ''' <summary>Index of the staff member's shift on a roster day, or -1.</summary>
    Private Shared Function FindStaffShiftIndex(ByVal day As ObsaTo.Core.Roster.Day, ByVal staffCode As String) As Integer
        Return Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(day, staffCode)
    End Function

    Private Shared Function FindShiftIndex(ByVal day As ObsaTo.Core.Roster.Day, ByVal staffCode As String) As Integer
        Return Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(day, staffCode)
    End Function

    Private Shared Sub RemoveShiftAt(ByVal shifts As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Shift), ByVal index As Integer)
        shifts.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' A new split on another roster day: same times of day, department, role, end type and
    ''' allowances, shifted by the days between the two dates.
    ''' </summary>
    Private Shared Function MoveSplitToNewDay(ByVal split As ObsaTo.Core.Roster.Split, ByVal fromDay As Date, ByVal toDay As Date) As ObsaTo.Core.Roster.Split
        Dim offset As TimeSpan = toDay.Date - fromDay.Date
        Dim moved As New ObsaTo.Core.Roster.Split
        moved.StartTime = split.StartTime.Add(offset)
        moved.EndTime = split.EndTime.Add(offset)
        moved.Department = split.Department
        moved.Role = split.Role
        moved.EndShiftType = split.EndShiftType
        If split.Opt IsNot Nothing Then moved.Opt = New List(Of ObsaTo.Core.OptAllowance.Input)(split.Opt)
        Return moved
    End Function

    Private Shared Function PeriodContainsTime(ByVal period As clPeriod, ByVal time As clTime, ByVal includeBounds As Boolean) As Boolean
        Return period.Contains(time, includeBounds)
    End Function

    ''' <summary>The staff member's department on the site, used for a split given none.</summary>
    Private Shared Function GetStaffDepartment(ByVal siteCode As String, ByVal staffCode As String) As String
        Return RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(siteCode, staffCode)
    End Function

    ''' <summary>Whether user access is limited to departments (otherwise any department may be cleared).</summary>
    Private Shared Function IsAccessControlEnabled(ByVal access As clAccess) As Boolean
        Return access.RestrictDepartments
    End Function

    ''' <summary>
    ''' Overnight shifts can only occur when the business hours run past midnight, i.e. end after
    ''' 24:00 or before they start.
    ''' </summary>
    Private Shared Function CheckBusinessHoursSpan(ByVal settings As clGarviDexSettings) As Boolean
        Dim span As clPeriod = settings.BusinessHours.Span
        Return span.EndTime.MinutesSinceMidnight > 24 * 60 OrElse span.EndTime < span.StartTime
    End Function

    Private Shared Function GetExclamationIcon() As Image
        Return AppResources.ImageResources.ExclamationTransparentSmall
    End Function
#End Region
End Class

End Namespace
