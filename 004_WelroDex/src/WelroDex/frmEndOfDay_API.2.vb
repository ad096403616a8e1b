' Sets up the end-of-day shift processing form. The public constructor passes clock times, roster,
' period dates, departments and site list to Initialise. Initialise stores them in fields that the
' rest of the class shares, applies user permissions and location options to the checkboxes,
' chooses the costing timesheet and builds the window title. InitializeRoster runs from Initialise
' while a capture is in progress and from the Load handler otherwise, so each path builds the
' roster once. SetReadOnly then pushes lock state onto any roster strips already built.
#Region " IMPORTS "

Imports ObsaTo

#End Region

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form

    Public WithEvents cboSort As ComboBox
    Public WithEvents chkOnlyShowWorkedHours As CheckBox
    Public WithEvents pbnotepad As PictureBox

    Protected mTimesheetAPIv2_0 As New ObsaTo.Core.Timesheet
    Private _secondaryTimesheet As New ObsaTo.Core.Timesheet
    Private _awardBase As New WelroDex.AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS
    Private ShowAllShifts As Boolean = False

#Region " Variables "
#Region " Pass In "
    Private _visibleLineCount As Integer = 0
    Public msDepartmentFilter As New List(Of String)
#End Region

#Region " PassOut "
    Public Cancelled As Boolean = True
#End Region

    Private _indicateOvertime As Boolean = False
    Private IsCompact As Boolean = False
    Private _costingTimesheet As New ObsaTo.Core.Timesheet
    Private _accruals As New clAccruals()

    Private TimeSortOrder As modEnums.enmTimeSort = modEnums.enmTimeSort.ROSTER
    Private IsLocked As Boolean = False
    Private StaffNameFilter As String = ""

    Protected mbChanged As Boolean = False

    Private _sites As New List(Of frmSelectSite.clSite)
    Public AlreadyProcessed As Boolean = False  'some forms may use this to determine whether the dayview has already been processed eg for timesheets
    Private _departmentList As New List(Of String)

    Public retReloadForm As Boolean = False
    Private _isInitializing As Boolean = False

    Private _finalisingAllDays As Boolean = False
    Private _hasSalesData As Boolean = False
    Public mbSalesAlreadyShown As Boolean = False

    Private _roleSorting As New RoleSorting()

    Private ActiveBackColour As Color = Color.White
    Private ActiveForeColour As Color = Color.Black
#End Region

    ''' <summary>
    ''' Layout values switch on capture state. Field initialisers run in declaration order, so
    ''' _lastHour and RowHeight are set before TopMargin reads them.
    ''' </summary>
    Protected SHIFT_SELECTOR_COUNT As Integer = 9
    Private StripWidth As Integer = 525
    Private RowHeight As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 12, 0)
    Private HeaderHeight As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, -1, 20)
    Private _rowOffset As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 0, 8)
    Private _lastHour As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 22, 12)
    ''' <summary>
    ''' During capture TopMargin is 22 + 12 = 34; otherwise it is a fixed 10.
    ''' </summary>
    Private TopMargin As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, _lastHour + RowHeight, 10)

    Private _employeeNames As New List(Of String)
    Private _clockCache As New SortedList(Of Date, SortedList(Of String, String))
    Private IsReadOnly As Boolean = False
    Private ReadOnlyNote As String = ""
    Private _pendingRefresh As Boolean = False
    Private _budgetLoadingFactor As Single = 0.0F
    Private _isNavigating As Boolean = False

#Region " ON LOAD "

    ''' <summary>
    ''' Builds only the designer controls and sets no day data, but the Load handler still calls
    ''' InitializeRoster when no capture is in progress.
    ''' </summary>
    Protected Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' Initialise the form and do any other required settings.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef CostingTimesheet As ObsaTo.Core.Timesheet, _
                   ByVal InitialiseCostings As Boolean, _
                   ByVal PeriodClockTimes As ObsaTo.Core.ClockTimes, _
                   ByVal Week1ClockTimes As clClockTimes, _
                   ByVal Week2ClockTimes As clClockTimes, _
                   ByVal PeriodRoster As ObsaTo.Core.Roster, _
                   ByVal ForDate As Date, _
                   ByVal StartDate As Date, _
                   ByVal EndDate As Date, _
                   ByVal Departments As List(Of String), _
                   ByVal SiteList As List(Of String), _
                   Optional ByVal FinalisingAllDays As Boolean = False, _
                   Optional ByVal IgnoreSalesWarning As Boolean = False)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' In the designer Initialise is skipped, so the form can open without period data.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) = False Then
            Me.Initialise(CostingTimesheet, InitialiseCostings, PeriodClockTimes, Week1ClockTimes, Week2ClockTimes, PeriodRoster, ForDate, StartDate, EndDate, Departments, SiteList, FinalisingAllDays, IgnoreSalesWarning)
        End If

    End Sub

    ''' <summary>
    ''' Sets up the class level values for the day being processed.
    ''' </summary>
    Protected Sub Initialise(ByRef CostingTimesheet As ObsaTo.Core.Timesheet, _
                 ByVal InitialiseCostings As Boolean, _
                 ByVal PeriodClockTimes As ObsaTo.Core.ClockTimes, _
                 ByVal Week1ClockTimes As clClockTimes, _
                 ByVal Week2ClockTimes As clClockTimes, _
                 ByVal PeriodRoster As ObsaTo.Core.Roster, _
                 ByVal ForDate As Date, _
                 ByVal StartDate As Date, _
                 ByVal EndDate As Date, _
                 ByVal Departments As List(Of String), _
                 ByVal SiteList As List(Of String), _
                 Optional ByVal FinalisingAllDays As Boolean = False, _
                 Optional ByVal IgnoreSalesWarning As Boolean = False)

        Me._isRefreshing = False

        Me._clockTimesRecord = PeriodClockTimes
        Me._clockTimesDraft = Week1ClockTimes
        Me._clockTimesOriginal = Week2ClockTimes
        ' _firstRun keeps the caller's InitialiseCostings choice for later use.
        Me._firstRun = InitialiseCostings
        Me._roster = PeriodRoster
        ' Users without SEE_FINANCIALS never see the cost-per-shift checkbox. Other users have it
        ' ticked unless the location hides costs.
        If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) = False Then
            Me.chkCostPerShift.Visible = False
            Me.IsCompact = False
        Else
            If _comodFiles.LocOpts.Time.HideCosts = False Then Me.chkCostPerShift.Checked = True
        End If

        If _comodFiles.LocOpts.Time.FlipClockTimes = True Then
            chkFlipTimes.Checked = True
        End If

        ' The department prompt takes precedence over the role prompt. If neither applies, the
        ' checkbox is unticked and hidden.
        If _comodFiles.SiteSettings.PromptForDeptAtClockon = True Then
            Me.chkHideRoleDept.Text = pLangStrings.HideDepartment
            Me.chkHideRoleDept.Checked = _comodFiles.LocOpts.Time.HideRoleDept
            Me.chkHideRoleDept.Visible = True
        ElseIf _comodFiles.SiteSettings.PromptForRoleAtClockon = True Then
            Me.chkHideRoleDept.Text = pLangStrings.HideRole
            Me.chkHideRoleDept.Checked = _comodFiles.LocOpts.Time.HideRoleDept
            Me.chkHideRoleDept.Visible = True
        Else
            Me.chkHideRoleDept.Checked = False
            Me.chkHideRoleDept.Visible = False
        End If

        Me._indicateOvertime = _comodFiles.Colours.IndicateOT

        Me._selectedDate = ForDate

        ' A list holding one empty string means no filter and becomes a new empty list. Any other
        ' list is kept as the caller's own object, so the caller's later changes to it show here.
        If Departments.Count = 1 AndAlso Departments(0) = "" Then
            Me.msDepartmentFilter = New List(Of String)
        Else
            Me.msDepartmentFilter = Departments
        End If

        Me.pnlNoDoubleClick.BringToFront()

        Me._currentDayIndex = GetDayIndex(Me._selectedDate)
        ' BaseDate is parsed from the clock file name with CDate. A name that is not a valid date
        ' string throws InvalidCastException.
        Me._clockFileName = GetClockFileName(Me._selectedDate, False)
        BaseDate = CDate(_clockFileName)

        Me.mtTimesheetStartDate = StartDate
        Me.mtTimesheetEndDate = EndDate

        ' _isInitialized is set from IsSecondWeekOfFortnight for BaseDate within the period. It
        ' uses the period's fortnightly setting and the site's first timesheet start date.
        Me._isInitialized = IsSecondWeekOfFortnight(FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.mtTimesheetStartDate, Me.mtTimesheetEndDate), BaseDate, _comodFiles.SiteSettings.StartDateOfFirstTimesheet)

        ' When RosterBridge supports the session user, InitialiseCostings True builds a fresh
        ' timesheet for the period and allocates paid shifts into it. False reuses the caller's
        ' timesheet. When the user is unsupported, the caller's timesheet is ignored and a fresh
        ' empty one is used.
        If RosterSerialisation.RosterBridge.IsSupported(WelroDex.Cloud.Session.modSession.Username) = True Then
            If InitialiseCostings = True Then
                Me._costingTimesheet = New ObsaTo.Core.Timesheet(Me.mtTimesheetStartDate, Me.mtTimesheetEndDate)
                Me.AllocatePaidShifts()
            Else
                Me._costingTimesheet = CostingTimesheet
            End If
        Else
            Me._costingTimesheet = New ObsaTo.Core.Timesheet(Me.mtTimesheetStartDate, Me.mtTimesheetEndDate)
        End If

        If _comodFiles.GarviDex.EndOfDayByDepartment = True Then
            ' An empty msDepartmentFilter gives an empty department list in this title.
            Me.Text = pLangStrings.ProcessShifts & " for " & DepartmentListText() & " : " & Format(Me._selectedDate, ALMOST_LONG_DATE_FORMAT)
        Else
            ' Without per-department processing, the title date is BaseDate moved forward by the
            ' day index, not ForDate directly.
            Me.Text = pLangStrings.ProcessShifts & " for " & Format(Me.BaseDate.AddDays(Me._currentDayIndex), ALMOST_LONG_DATE_FORMAT)
        End If

        Me.AlreadyProcessed = Me.AlreadyProcessed

        If _comodFiles.GarviDex.UseBudgetPercLoadingIntoEODView = True Then
            ' The percentage becomes a fraction, so 15 gives 0.15. The factor stays 0 when this
            ' option is off.
            Me._budgetLoadingFactor = _comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100
        End If

        Me.TimeSortOrder = _comodFiles.LocOpts.Time.TimeSortingOption
        Me._employeeNames = SiteList

        ' This builds the roster during construction only while capturing. Otherwise the Load
        ' handler builds it.
        If AppSettings.ControlHelpers.CaptureInProgress = True Then
            Me.InitializeRoster()
        End If

        Me._finalisingAllDays = FinalisingAllDays
        ' The IgnoreSalesWarning flag is stored in _hasSalesData.
        Me._hasSalesData = IgnoreSalesWarning

    End Sub

#End Region

#Region " PRIVATE FUNCTIONS "

    ''' <summary>
    ''' Returns the filtered departments as a single delimited string.
    ''' </summary>
    Private Function DepartmentListText() As String
        ' An empty filter gives "". For example, "Bar" and "Kitchen" give "Bar", then Comma_,
        ' then "Kitchen".
        If Me.msDepartmentFilter.Count = 0 Then Return ""
        Dim result As String = Me.msDepartmentFilter(0)
        ' Starting at index 1 puts the separator only between names, never before the first or
        ' after the last.
        For index As Integer = 1 To Me.msDepartmentFilter.Count - 1
            result = result & pLangStrings.Comma_ & Me.msDepartmentFilter(index)
        Next index
        Return result
    End Function

#End Region

#Region " CONTROL PARENTS "

    ''' <summary>
    ''' Overridable so a derived form can host shift controls elsewhere. By default they go in the
    ''' times panel.
    ''' </summary>
    Public Overridable Function GetShiftControlParent() As Control
        Return CType(GetTimesPanel(Me), Control)
    End Function

    ''' <summary>
    ''' Same pattern for the time strip, which defaults to the headings panel.
    ''' </summary>
    Public Overridable Function GetTimeStripParent() As Control
        Return CType(GetHeadingsPanel(Me), Control)
    End Function

#End Region

#Region " READ ONLY "
    ''' <summary>
    ''' Sets the day lock to readonly for the costings section
    ''' </summary>
    Public Sub SetReadOnly(ByVal [ReadOnly] As Boolean, ByVal ReadOnlyText As String)
        ' The flag and note are stored even when no strips exist yet.
        Me.IsReadOnly = [ReadOnly]
        Me.ReadOnlyNote = ReadOnlyText

        ' The list and each slot are checked for Nothing, so calling before the roster is built
        ' does nothing to strips.
        If Me._rosterStrips Is Nothing = False Then
            For X As Integer = 0 To Me._rosterStrips.Count - 1
                If Me._rosterStrips(X) Is Nothing = False Then
                    ' A read-only request is applied with its note. When unlocking, users who
                    ' cannot edit end of day keep strips read-only with an empty note. Only users
                    ' who can edit get the unlocked state with the given text.
                    If [ReadOnly] = True Then
                        Me._rosterStrips(X).SetReadOnlySplit([ReadOnly], ReadOnlyText)
                    ElseIf Me.CanEditEndOfDay() = False Then
                        Me._rosterStrips(X).SetReadOnlySplit(True, "")
                    Else
                        Me._rosterStrips(X).SetReadOnlySplit([ReadOnly], ReadOnlyText)
                    End If
                End If
            Next
        End If

    End Sub

#End Region

#Region " FORM LOAD "

    ''' <summary>
    ''' ON FORM LOAD CODE
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnFormLoad2(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skinning and roster building are skipped in design mode. The roster is built here only
        ' when no capture is running, because Initialise already built it during capture.
        If frmNewLookImportDepartmentsAndRoles.IsInDesignMode(Me) = False Then
            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
            If AppSettings.ControlHelpers.CaptureInProgress = False Then
                Me.InitializeRoster()
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
