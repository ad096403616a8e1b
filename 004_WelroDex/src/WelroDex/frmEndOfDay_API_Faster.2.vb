' Sets up an end-of-day timesheet form from a roster date, timesheet period, department filter and
' site list. The public constructor builds the controls and, outside the designer, calls
' Initialise, which reads permissions, location options and site settings into checkboxes and
' fields and works out the day offset, base date and window title. The site combo is filled by
' InitialiseSiteFilter, either inside Initialise while a capture is in progress or on Load
' otherwise. SetReadOnly stores a read-only state and note and pushes them to every roster strip
' that exists.
#Region "Imports"

Imports WelroDex.Time

Imports ObsaTo
Imports ObsaTo.Core
Imports ObsaTo.DAL
Imports ObsaTo.DAL.PayRuleAPI

Imports System.Drawing.Drawing2D
Imports System.Xml.XPath


Imports C1.Win.C1FlexGrid

Imports C1.C1Report
Imports System.Data.SqlClient

#End Region

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

#Region "Objects & Variables"

    Public mTimesheetAPIv2_0 As Timesheet = New Timesheet()
    Private OriginalTimesheet As Timesheet = New Timesheet()
    Private _includePublicHolidays As Boolean = False
    Private VisibleLineCount As Integer = 0
    Public msDepartmentFilter As List(Of String) = New List(Of String)
    Public Cancelled As Boolean = True
    Private _isSaving As Boolean = False
    Private ShowConfirmedMarks As Boolean = False
    Private _timesheet As Timesheet = New Timesheet()
    Private AccrualStore As clAccruals = New clAccruals()
    Private _sortOrder As modEnums.enmTimeSort = modEnums.enmTimeSort.ROSTER
    Private _stateFlag As Boolean = False
    Private StaffNameFilter As String = ""
    Public mbChanged As Boolean = False
    Private _selectedSites As List(Of frmSelectSite.clSite) = New List(Of frmSelectSite.clSite)
    Public AlreadyProcessed As Boolean = False
    Private ExcludedRoles As List(Of String) = New List(Of String)
    Public retReloadForm As Boolean = False
    Private _isPrinting As Boolean = False
    Private UseAlternateMessage As Boolean = False
    Private ReviewPending As Boolean = False
    Public mbSalesAlreadyShown As Boolean = False
    Private ShiftTextColour As Color = Color.White
    Private ShiftFillColour As Color = Color.Black
    Public SHIFT_SELECTOR_COUNT As Integer = 9
    Private ColumnWidth As Integer = 525
    ''' <summary>
    ''' These layout values switch on CaptureInProgress. Field initialisers run in declaration
    ''' order, so _hourIndex and RowSpacing are already set when TopOffset is computed: with a
    ''' capture it is 22 + 12 = 34, otherwise 10.
    ''' </summary>
    Private RowSpacing As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 12, 0)
    Private SubRowOffset As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, -1, 20)
    Private _stripIndex As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 0, 8)
    Private _hourIndex As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 22, 12)
    Private TopOffset As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, _hourIndex + RowSpacing, 10)
    Private _notes As List(Of String) = New List(Of String)
    Private _dailyNotes As SortedList(Of Date, SortedList(Of String, String)) = New SortedList(Of Date, SortedList(Of String, String))
    Private IsReadOnly As Boolean = False
    Private ReadOnlyNote As String = ""
    Private UseFlippedClock As Boolean = False
    Private LoadingRate As Single = 0.0F
    Private _isLoaded As Boolean = False

#End Region

#Region "New Shift And Timebar Selector Functions"

    ''' <summary>
    ''' Overridable, so a derived form can return a different container for the shift controls and
    ''' time strip.
    ''' </summary>
    Public Overridable Function GetShiftControlParent() As Control
        Return pnlNoDoubleClick
    End Function

    Public Overridable Function GetTimeStripParent() As Control
        Return pnlHeadings
    End Function

#End Region

#Region "Form Initialise & Load Event"

    ''' <summary>
    ''' Only builds the controls and skips Initialise, which is Protected so a derived form can call
    ''' it with its own arguments.
    ''' </summary>
    Protected Sub New()

        InitializeComponent()

    End Sub

    Public Sub New(ByVal ForDate As Date, StartDate As Date, EndDate As Date, ByVal Departments As List(Of String), ByVal SiteList As List(Of String), Optional ByVal FinalisingAllDays As Boolean = False,
                   Optional IgnoreSalesWarning As Boolean = False)

        InitializeComponent()

        ' In the designer the option and settings objects are not used, so setup stops after the
        ' controls are built.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Initialise(ForDate, StartDate, EndDate, Departments, SiteList, FinalisingAllDays, IgnoreSalesWarning, enumEndOfDayOpts.SHOW_ALL)
        End If

    End Sub

    Protected Sub Initialise(ByVal ForDate As Date, StartDate As Date, EndDate As Date, ByVal Departments As List(Of String), ByVal SiteList As List(Of String), Optional ByVal FinalisingAllDays As Boolean = False,
                          Optional IgnoreSalesWarning As Boolean = False, Optional ByVal Opt As enumEndOfDayOpts = enumEndOfDayOpts.SHOW_ALL)

        _isInitialised = False

        ' Without the SEE_FINANCIALS permission the cost checkbox is hidden. Otherwise it is
        ' checked only when HideCosts is False.
        If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
            Me.chkCostPerShift.Visible = False
            ShowConfirmedMarks = False

        ElseIf _comodFiles.LocOpts.Time.HideCosts = False Then
            chkCostPerShift.Checked = True

        End If

        ' Chk Flip Clock Times
        If _comodFiles.LocOpts.Time.FlipClockTimes = True Then chkFlipTimes.Checked = True


        ' The department prompt is checked before the role prompt. Both share one checkbox with
        ' different text, and it is hidden when neither prompt is on.
        If _comodFiles.SiteSettings.PromptForDeptAtClockon Then
            Me.chkHideRoleDept.Text = StringTable.GetMessageText(619726)
            Me.chkHideRoleDept.Checked = _comodFiles.LocOpts.Time.HideRoleDept
            Me.chkHideRoleDept.Visible = True

        ElseIf _comodFiles.SiteSettings.PromptForRoleAtClockon Then
            Me.chkHideRoleDept.Text = StringTable.GetMessageText(620324)
            Me.chkHideRoleDept.Checked = _comodFiles.LocOpts.Time.HideRoleDept
            Me.chkHideRoleDept.Visible = True

        Else
            Me.chkHideRoleDept.Checked = False
            Me.chkHideRoleDept.Visible = False

        End If

        _isSaving = _comodFiles.Colours.IndicateOT
        RosterDate = ForDate
        ' A list holding one empty string means no filter, so it becomes an empty list. Any other
        ' list is stored as the caller's own reference.
        If Departments.Count = 1 AndAlso Departments(0) = "" Then
            msDepartmentFilter = New List(Of String)

        Else
            msDepartmentFilter = Departments

        End If

        pnlNoDoubleClick.BringToFront()

        _dayOffset = _comodMain.GetDayIndex(RosterDate)

        ' BaseDate comes from CDate on the clock file name. A name that CDate cannot parse throws
        ' an InvalidCastException.
        _statusText = _comodMain.GetClockFileName(RosterDate, False)

        BaseDate = CDate(_statusText)

        'TimeSheetStartDate & TimeSheetEndDate passed into contructor so as EndOfDy knows what Week Of Fortnight is selected from ChooseDay Roster screen
        mtTimesheetStartDate = StartDate
        mtTimesheetEndDate = EndDate
        ' SkipValidation is set from IsSecondWeekOfFortnight. Its inputs are the fortnightly
        ' timesheet built from the start and end dates, BaseDate and the configured start date of
        ' the first timesheet.
        SkipValidation = _comodMain.IsSecondWeekOfFortnight(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), BaseDate, _comodFiles.SiteSettings.StartDateOfFirstTimesheet)
        _timesheet = New Timesheet(mtTimesheetStartDate, mtTimesheetEndDate)

        ' By-department titles list the filtered departments and format RosterDate. Other titles
        ' format BaseDate moved on by _dayOffset days.
        If _comodFiles.GarviDex.EndOfDayByDepartment Then
            Me.Text = StringTable.GetMessageText(620364) + BuildDepartmentText() + StringTable.GetMessageText(126568) + Format(RosterDate, StringTable.GetMessageText(219136))

        Else
            Me.Text = StringTable.GetMessageText(620364) + Format(BaseDate.AddDays(_dayOffset), StringTable.GetMessageText(219136))

        End If

        AlreadyProcessed = AlreadyProcessed

        If _comodFiles.GarviDex.UseBudgetPercLoadingIntoEODView Then
            ' The percentage becomes a fraction through VB's floating-point "/". A loading of 15
            ' gives 0.15.
            LoadingRate = _comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100
        End If

        ' Set Sort Option
        _sortOrder = _comodFiles.LocOpts.Time.TimeSortingOption

        ' The site list is held in _notes and later feeds the site combo.
        _notes = SiteList

        ' During a capture the site filter is built here. Otherwise OnFormLoad2 builds it when the
        ' form loads.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            InitialiseSiteFilter()
        End If

        UseAlternateMessage = FinalisingAllDays
        ReviewPending = IgnoreSalesWarning

    End Sub

    ''' <summary>
    ''' An empty filter gives "". For {"Bar", "Kitchen"} the result is "Bar, Kitchen".
    ''' </summary>
    Private Function BuildDepartmentText() As String

        Dim Idx As Integer

        If msDepartmentFilter.Count = 0 Then Return ""
        ' The function's own name serves as the accumulator. Seeding it with the first item puts
        ' separators only between entries, so a single department such as {"Bar"} gives "Bar".
        BuildDepartmentText = msDepartmentFilter.Item(0)

        For Idx = 1 To msDepartmentFilter.Count - 1
            BuildDepartmentText = BuildDepartmentText & ", " & msDepartmentFilter(Idx)

        Next

    End Function

#End Region

#Region "Form Load"

    Private Sub OnFormLoad2(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        ' Skinning and sizing run before the site filter is built.
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            InitialiseSiteFilter()
        End If

    End Sub

    Private Sub InitialiseSiteFilter()

        Dim nLoop As Integer

        ' Sizes the form to the working area of the screen it is on.
        Me.SetBounds(0, 0, Screen.FromControl(Me).WorkingArea.Width, Screen.FromControl(Me).WorkingArea.Height)

        AddHandler ComboBox1.DropDown, AddressOf AdjustDropDownWidth

        ComboBox1.Visible = False
        ComboBox1.Items.Clear()

        ' Repeated site names are added once, in their first-seen order.
        For nLoop = 0 To _notes.Count - 1
            If Not ComboBox1.Items.Contains(_notes(nLoop)) Then
                ComboBox1.Items.Add(_notes(nLoop))
            End If
        Next

        ' The site selector and its label appear only when there are at least two distinct sites.
        If ComboBox1.Items.Count > 1 Then
            Label1.Visible = True
            ComboBox1.Visible = True
            ' The selection handler is detached while the default site is set in code, so
            ' HandleComboSelectionChanged does not run for that change.
            RemoveHandler ComboBox1.SelectedIndexChanged, AddressOf HandleComboSelectionChanged
            ComboBox1.SelectedItem = App.RosterHelpers.DefaultSiteName
            AddHandler ComboBox1.SelectedIndexChanged, AddressOf HandleComboSelectionChanged
        End If

        ' Site settings are read again before OnlyShowWorkedHours is copied into its checkbox.
        _comodSerialise.ReadSiteSettings(Nothing, False, True, True)

        Me.chkOnlyShowWorkedHours.Checked = _comodFiles.SiteSettings.OnlyShowWorkedHours

    End Sub

#End Region

#Region "SetReadOnly"

    ''' <summary>
    ''' The state and note are stored first, so they are kept even when no roster strips exist yet
    ''' and the method returns early.
    ''' </summary>
    Public Overloads Sub SetReadOnly(ByVal [ReadOnly] As Boolean, ByVal ReadOnlyText As String)

        Dim nLoop As Integer
        Dim nCount As Integer
        Me.IsReadOnly = [ReadOnly]
        Me.ReadOnlyNote = ReadOnlyText
        If Not (_rosterStrips Is Nothing) Then
            nCount = _rosterStrips.Count - 1
        Else
            Exit Sub
        End If
        For nLoop = 0 To nCount
            If Not (_rosterStrips(nLoop) Is Nothing) Then
                ' A read-only request always goes to each non-null strip with its text. Lifting
                ' read-only makes a strip editable only when CanEditEndOfDay allows it. Otherwise
                ' the strip is forced read-only with an empty note.
                If [ReadOnly] OrElse CanEditEndOfDay() Then
                    _rosterStrips(nLoop).SetReadOnlySplit([ReadOnly], ReadOnlyText)
                Else
                    _rosterStrips(nLoop).SetReadOnlySplit(True, "")
                End If

            End If

        Next

    End Sub

#End Region

End Class
End Namespace
