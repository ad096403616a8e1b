' Holds the state and shared helpers for a user control that lays out pay data as rows of staff
' labels, roster strips, shift selectors and a time strip. Each layout value that depends on
' AppSettings.ControlHelpers.CaptureInProgress or on rebrand dark mode is read once, when the
' instance's fields are initialised. Later changes to those settings do not reach an existing
' control. mPays and mFiltered are separate clPays objects that each start empty. The many Friend
' Shared members take Object arguments and cast them with DirectCast before forwarding to other
' modules or reading designer fields. A wrong type therefore raises InvalidCastException, and
' Nothing usually ends in a NullReferenceException on the member call.
Imports System.Math
Imports SolriNia.Core
Imports SolriNia
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class uctPays
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Created empty, so it is not Nothing when the control is built. Because it is a Public field,
    ''' a caller can still replace the list itself, not just its contents.
    ''' </summary>
    Public AllDepartments As List(Of String) = New List(Of String)
    Public Event DateSelected As DateSelectedHandler
    Public Event TabSelected As TabSelectedHandler

    ''' <summary>
    ''' Starts empty in the same way as AllDepartments and is a separate list object, so adding to
    ''' one does not change the other.
    ''' </summary>
    Public msDepartmentFilter As List(Of String) = New List(Of String)

    Private mpayUse As clGroups.clPayGroup

    Private Const TOTALS_OFFSET As Integer = -10

    Private Const SHIFT_SELECTOR_WIDTH_OFFSET As Integer = 220

    ''' <summary>
    ''' The maximum and the current selector count both start at 15 and are ordinary fields, not
    ''' constants, so the current count can be changed at run time.
    ''' </summary>
    Private MAX_SHIFT_SELECTOR_COUNT As Integer = 15
    Private SHIFT_SELECTOR_COUNT As Integer = 15
    Private SHIFT_SELECTOR_WIDTH As Integer
    ''' <summary>
    ''' This field and the capture-dependent fields after it are evaluated before the constructor
    ''' body calls InitializeComponent. Their values are fixed by the setting as it stands at
    ''' construction. In capture mode the selectors get the large new-look height and a padding of
    ''' -1 instead of 14.
    ''' </summary>
    Private FIRST_SHIFT_SELECTOR_TOP As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 54, 42)
    ''' <summary>
    ''' NEW_LOOK_LARGE_SHIFT_SELECTOR_HEIGHT is declared further down, but as a Const it is already
    ''' available here.
    ''' </summary>
    Private SHIFT_SELECTOR_HEIGHT As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, NEW_LOOK_LARGE_SHIFT_SELECTOR_HEIGHT, 22)
    Private SHIFT_SELECTOR_PADDING As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, -1, 14)

    Private Const SHIFT_SELECTORS_LEFT As Integer = 146
    Private STAFF_STRIP_HEIGHT As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 20, 16)
    Private TIME_STRIP_HEIGHT As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 22, 12)
    Private TIME_STRIP_OVERHANG As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 0, 20)
    Private STAFF_LABEL_LEFT As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 0, 6)
    Private STAFF_LABEL_PADDING As Integer = If(AppSettings.ControlHelpers.CaptureInProgress, 0, 6)
    Private Const ROSTER_STRIP_HEIGHT As Integer = 12
    ''' <summary>
    ''' Chooses black text when rebrand dark mode is on and white otherwise.
    ''' </summary>
    Private ROSTER_TEXT_COLOUR As Color = If(_comodMain.UseRebrandDarkMode(), BlackColour(), WhiteColour())
    ''' <summary>
    ''' Nested choice: in capture mode the fill is a light grey under dark mode and a dark colour
    ''' otherwise; outside capture mode it is black whatever the theme. IsRebrandDarkModeEnabled
    ''' calls the same _comodMain.UseRebrandDarkMode as the line above, so both colours follow one
    ''' setting.
    ''' </summary>
    Private ROSTER_FILL_COLOUR As Color = If(AppSettings.ControlHelpers.CaptureInProgress, If(IsRebrandDarkModeEnabled(), ColorFromRgb(180, 180, 180), ColorFromRgb(31, 46, 55)), BlackColour())
    Private Const NEW_LOOK_LARGE_SHIFT_SELECTOR_HEIGHT As Integer = 40
    Private Const NEW_LOOK_SMALL_SHIFT_SELECTOR_HEIGHT As Integer = 26

    Private mbIgnoreScroll As Boolean = False

    Private mlblStaff() As Label
    Private mroRoster() As RosterStrip
    Private mroShift() As RosterStrip
    Private lblDate() As Label
    Private mlblShiftHours() As Label
    Private mtiTimes As TimeStrip
    Private mssStaff As StaffStrip
    Private miTopVisibleLine As Integer
    'objects to hold the roster and filtered rosters
    Protected mPays As clPays = New clPays
    ''' <summary>
    ''' Kept as a separate object from mPays, so filtering can replace it without changing the full
    ''' set.
    ''' </summary>
    Private mFiltered As clPays = New clPays
    Private mbRosterByEmployee As Boolean = False
    Private miLastSelectedTabIndex As Integer = 0
    Private mSubmitted As clSubmitted

    Private mbIniting As Boolean = True
    Private mbInitialised As Boolean = False
    Private mbPayUseInited As Boolean = False
    Private mbIndicateOT As Boolean = False

    ''' <summary>
    ''' These helper controls are created with the field initialisers, before InitializeComponent
    ''' runs, and nothing here adds them to the Controls collection.
    ''' </summary>
    Private _totalHoursLabel As System.Windows.Forms.Label = New System.Windows.Forms.Label

    Private pnlStaffCount As System.Windows.Forms.Panel = New System.Windows.Forms.Panel

    Private SplitterMaximized As Boolean = False


    Private lblNewLookStaffBorder As System.Windows.Forms.Label = New System.Windows.Forms.Label
    Private lblNewLookTime As System.Windows.Forms.Label = New System.Windows.Forms.Label

    Protected mbCostsShowing As Boolean = False

    Private mRoster As clRoster
    Private mRosterAPIv1_0 As SolriNia.Core.Roster
    Private mRosterAPIv2_0 As ObsaTo.Core.Roster
    Private mTSStaff As clStaff

    ''' <summary>
    ''' By the time InitializeComponent builds the designer controls, every field initialiser above
    ''' has already run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call, so the components container is
        ' released only then and not during finalisation.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call sits outside both If blocks so UserControl always releases its own
        ' resources, even when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    Friend Shared Function ResolveByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Shared Function GetStaffEntryCount(ByVal a As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.GetStaffEntryCount(a)
    End Function

    Friend Shared Function GetTransparentColor() As Color
        Return Global.WelroDex.frmLorvoNoConfig.GetTransparentColor()
    End Function

    Friend Shared Function IsActionAllowed(ByVal access As Object, ByVal Action As enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, Action)
    End Function

    Friend Shared Sub SetCheckBoxChecked(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetCheckBoxChecked(target, value)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    Friend Shared Sub SetLabelText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetLabelText(target, value)
    End Sub

    Friend Shared Function WhiteColour() As Color
        Return Global.WelroDex.frmNewLookImportDepartmentsAndRoles.WhiteColour()
    End Function

    ''' <summary>
    ''' The target must be exactly a List(Of clPays.clClock). Generic lists are invariant, so a list
    ''' of another element type fails the cast. Nothing passes the cast and then fails on Count.
    ''' </summary>
    Friend Shared Function GetClockCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clPays.clClock)).Count
    End Function

    Friend Shared Function GetGroupCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clGroups.clGroup)).Count
    End Function

    ''' <summary>
    ''' Reaches a designer field of another uctPays instance. The argument must be a uctPays or a
    ''' subclass of it.
    ''' </summary>
    Friend Shared Function GetHoursRadioButton(ByVal target As Object) As Object
        Return DirectCast(target, uctPays).radHours
    End Function

    Friend Shared Function GetHoursTabPage(ByVal target As Object) As Object
        Return DirectCast(target, uctPays).tabHours
    End Function

    Friend Shared Function GetIncludeWorkedHoursOnlyCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, uctPays).chkIncludeWorkedHoursOnly
    End Function

    Friend Shared Function GetPaysTabControl(ByVal target As Object) As Object
        Return DirectCast(target, uctPays).tbcPays
    End Function

    Friend Shared Function GetRosterScrollBar(ByVal target As Object) As Object
        Return DirectCast(target, uctPays).vscRoster
    End Function

    Friend Shared Function GetSplitColumnMinutesCount(ByVal target As Object) As Integer
        Return DirectCast(target, clSubmitted.clPaidSplit).SplitColumnMinutesCount
    End Function

    Friend Shared Function GetSummaryListView(ByVal target As Object) As Object
        Return DirectCast(target, uctPays).lvwSummary
    End Function

    Friend Shared Sub SetRosterScrollBar(ByVal target As Object, ByVal value As Object)
        ' The value must be a VScrollBar or Nothing. The assignment only changes which control the
        ' field refers to.
        DirectCast(target, uctPays).vscRoster = DirectCast(value, VScrollBar)
    End Sub

    Friend Shared Sub SetSummaryListView(ByVal target As Object, ByVal value As Object)
        DirectCast(target, uctPays).lvwSummary = DirectCast(value, ListView)
    End Sub

    ''' <summary>
    ''' The flag is passed straight through to FindStaffIndex without change.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffEntries As Object, ByVal code As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindStaffIndex(staffEntries, code, IncludeTerminated)
    End Function

    Friend Shared Function GetSelectedTab(ByVal target As Object) As Object
        Return DirectCast(target, TabControl).SelectedTab
    End Function

    Friend Shared Function GetSplitCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clPays.clSplit)).Count
    End Function

    Friend Shared Sub SetStripClockTimeDisplay(ByVal target As Object, ByVal value As RosterStrip.enmClockTimeDisplay)
        DirectCast(target, RosterStrip).ClockTimeDisplay = value
    End Sub

    Friend Shared Function GetAltRowColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.ALT_ROW
    End Function

    Friend Shared Function GetMoccasinColour() As Color
        Return Color.Moccasin
    End Function

    Friend Shared Function GetRebrandBackColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_BG
    End Function

    Friend Shared Function ConvertClockTimesForPrinting(ByVal clockTimes As Object, ByVal fromDate As Date, ByVal toDate As Date) As Object
        ' Only the ObsaTo.Core types are accepted here, matching the mRosterAPIv2_0 roster rather
        ' than the SolriNia one.
        Return Global.WelroDex.ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(DirectCast(clockTimes, ObsaTo.Core.ClockTimes), fromDate, toDate)
    End Function

    Friend Shared Function ConvertRosterForPrinting(ByVal startDate As Date, ByVal roster As Object) As Object
        Return Global.WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(startDate, DirectCast(roster, ObsaTo.Core.Roster))
    End Function

    Friend Shared Function GetControlsCollection(ByVal target As Object) As Object
        Return DirectCast(target, Control).Controls
    End Function

    ''' <summary>
    ''' Any object CStr can convert is accepted, not only integers. Numbers are formatted with the
    ''' current culture.
    ''' </summary>
    Friend Shared Function IntegerToText(ByVal value As Object) As Object
        Return CStr(value)
    End Function

    ''' <summary>
    ''' Casts to the non-generic ICollection, which List(Of T) and arrays both implement, so any
    ''' element type works.
    ''' </summary>
    Friend Shared Function GetSubmittedRowCount(ByVal list As Object) As Integer
        Return DirectCast(list, ICollection).Count
    End Function

    Friend Shared Function IsRebrandDarkModeEnabled() As Boolean
        Return Global.WelroDex._comodMain.UseRebrandDarkMode()
    End Function

    ''' <summary>The day notes label's heading, kept in the designer field _lblDailyHoursHeading.</summary>
    Public Property lblDailyHoursHeading As System.Windows.Forms.Label
        Get
            ' The property only passes the field through. Setting it does not move or re-parent
            ' the label.
            Return _lblDailyHoursHeading
        End Get
        Set(ByVal value As System.Windows.Forms.Label)
            _lblDailyHoursHeading = value
        End Set
    End Property

    Friend Shared Function GetShiftParent(ByVal target As Object) As Control
        Return DirectCast(target, uctPays).GetShiftControlParent()
    End Function

    Friend Shared Function FindControlByName(ByVal controls As Object, ByVal name As Object) As Object
        ' The ControlCollection string indexer searches only direct children and matches Name
        ' without regard to case. It returns Nothing when no child has that name.
        Return DirectCast(controls, Control.ControlCollection)(CStr(name))
    End Function

    Friend Shared Function IsGreaterObject(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Boolean
        ' CompareObject compares numbers numerically and strings as text, so IsGreaterObject(5, 3,
        ' False) is True. However, IsGreaterObject("10", "9", False) is False, because "1" sorts
        ' before "9". With textCompare True, strings that differ only in case compare equal and
        ' give False.
        Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObject(left, right, textCompare) > 0
    End Function

    Friend Shared Sub SetStripDefaultDepartment(ByVal strip As Object, ByVal department As Object)
        DirectCast(strip, RosterStrip).SetDefaultDepartment(CStr(department))
    End Sub

    ''' <summary>The staff member's first department on the site.</summary>
    Friend Shared Function JoinStringPair(ByVal siteName As String, ByVal staffCode As String) As Object
        Return RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(siteName, staffCode)
    End Function

    Friend Shared Function GetRowMinutesPaid(ByVal row As Object) As Integer
        Return DirectCast(row, clPays.clRow).MinutesPaid()
    End Function

    ''' <summary>Whether the staff member's wages are hidden from users who are not administrators.</summary>
    Friend Shared Function IsStaffEntryValid(ByVal staffEntry As Object) As Boolean
        Return RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(DirectCast(staffEntry, clStaff.Entry))
    End Function

    Friend Shared Function ReadCurrentDayIndex(ByVal target As Object) As Integer
        Return DirectCast(target, uctPays).GetCurrentDayIndex()
    End Function

    ''' <summary>
    ''' FromArgb(Int32) takes alpha from the high byte, so a code without alpha bits is fully
    ''' transparent. For example, &amp;HFF0000 gives A=0 and R=255.
    ''' </summary>
    Friend Shared Function CreateColorFromRgbCode(ByVal argb As Integer) As Color
        Return Color.FromArgb(argb)
    End Function

    ''' <summary>The x position of a time within the strip.</summary>
    Friend Shared Function TimeToTextLength(ByVal strip As Object, ByVal time As clTime) As Integer
        Return DirectCast(strip, RosterStrip).GetTimeX(time)
    End Function

    Friend Shared Function ShowsOvertimeIndicator(ByVal colours As Object) As Boolean
        Return DirectCast(colours, clColours).IndicateOT
    End Function

    Friend Shared Function CheckSecondWeekOfFortnight(ByVal isFortnightly As Boolean, ByVal startDate As Date, ByVal startDateOfFirstTimesheet As Date) As Boolean
        Return _comodMain.IsSecondWeekOfFortnight(isFortnightly, startDate, startDateOfFirstTimesheet)
    End Function

    ''' <summary>
    ''' The list must be a clSubmitted.clRows. The staff code and the non-payroll flag are handed to
    ''' AddIfNew unchanged.
    ''' </summary>
    Friend Shared Function AddSubmittedRowIfNew(ByVal rows As Object, ByVal staffCode As String, ByVal isNonPayrollEntry As Boolean) As clSubmitted.clRow
        Return DirectCast(rows, clSubmitted.clRows).AddIfNew(staffCode, isNonPayrollEntry)
    End Function

    Friend Shared Function UseAwardForSubmitted(ByVal submitted As clSubmitted, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As ObsaTo.Core.CustomisedAward
        Return _comodMain.UseCustomisedAwardFromTimesheetOrServer(submitted, siteCustomisedAward)
    End Function

    ''' <summary>
    ''' Both clock-time arguments are cast to clClockTimes before merging. Either may be Nothing,
    ''' because DirectCast passes Nothing through.
    ''' </summary>
    Friend Shared Function MergeStaffClockTimes(ByVal staff As clStaff, ByVal clockTimes As Object, ByVal clockTimesToMerge As Object) As clClockTimes
        Return _comodMain.MergeClockTimes(staff, DirectCast(clockTimes, clClockTimes), DirectCast(clockTimesToMerge, clClockTimes))
    End Function

    ''' <summary>The timesheet of the period before the roster, for the allocation's carry-over.</summary>
    Friend Shared Function OpenRosterPreview(ByVal form As Object, ByVal rosterDate As Date, ByVal emptyOnFailure As Boolean) As clSubmitted
        Return App.RosterHelpers.GetSubmittedForPrinting(DirectCast(form, Form), rosterDate, emptyOnFailure)
    End Function

    ''' <summary>
    ''' DirectCast lets Nothing through, so a week with no clock times reaches Fill as Nothing
    ''' rather than failing here.
    ''' </summary>
    Friend Shared Sub FillPays(ByVal pays As clPays, ByVal roster As clRoster, ByVal clockWeek1 As Object, ByVal clockWeek2 As Object, ByVal submitted As clSubmitted)
        pays.Fill(roster, DirectCast(clockWeek1, clClockTimes), DirectCast(clockWeek2, clClockTimes), submitted)
    End Sub

    ''' <summary>
    ''' This count does the same thing as GetSubmittedRowCount and accepts any non-generic
    ''' ICollection.
    ''' </summary>
    Friend Shared Function GetPayRowCount(ByVal rows As Object) As Integer
        Return DirectCast(rows, System.Collections.ICollection).Count
    End Function

    Friend Shared Function IsTerminatedBefore(ByVal staffEntry As Object, ByVal beforeDate As Date) As Boolean
        Return DirectCast(staffEntry, clStaff.Entry).WasTerminatedBefore(beforeDate)
    End Function

    Friend Shared Function GetButtonListPanel(ByVal target As Object) As Object
        ' Returns whatever NewLookDayStrip gives back for that instance.
        Return DirectCast(target, uctPays).NewLookDayStrip()
    End Function

    Friend Shared Function GetDayGroupPanel(ByVal target As Object) As Control
        ' Hands out the designer field itself, so callers act on the live group control.
        Return DirectCast(target, uctPays)._grpDay
    End Function

    Friend Shared Function GetDeptFillColours() As Object
        Return modRolesDepts.AllDeptFillColours()
    End Function

    Friend Shared Function GetToolTip(ByVal target As Object) As Object
        Return DirectCast(target, uctPays).tipMain
    End Function

    Friend Shared Function FindPayRowIndex(ByVal rows As Object, ByVal staffCode As String) As Integer
        ' IndexOf here belongs to clPays.clRows. The submitted-rows search below uses
        ' clSubmitted.clRows, and the two row types cannot be swapped.
        Return DirectCast(rows, clPays.clRows).IndexOf(staffCode)
    End Function

    Friend Shared Function FindRowIndex(ByVal rows As Object, ByVal staffCode As String) As Integer
        Return DirectCast(rows, clSubmitted.clRows).IndexOf(staffCode)
    End Function

    Friend Shared Sub ClearStripIndicators(ByVal strip As Object)
        DirectCast(strip, RosterStrip).ClearIndicators()
    End Sub

    Friend Shared Function BlackColour() As Color
        Return Color.Black
    End Function

    ''' <summary>
    ''' The alpha is always 255. Each component must be in the range 0 to 255, or Color.FromArgb
    ''' throws ArgumentException.
    ''' </summary>
    Friend Shared Function ColorFromRgb(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Color
        Return Color.FromArgb(red, green, blue)
    End Function

    ''' <summary>Saves the local options (the layout choices just made on the form).</summary>
    Friend Shared Sub SaveFormLayout(ByVal form As Form)
        _comodSerialise.WriteLocOpts(form)
    End Sub

    ''' <summary>True while the control is being shown in the designer, where it paints nothing.</summary>
    Friend Shared Function IsComponentValid(ByVal control As Object) As Boolean
        ' At run time Site is normally Nothing, and AndAlso then stops before DesignMode is read,
        ' so the result is False. The argument must still be a Control, or the cast fails first.
        Return DirectCast(control, Control).Site IsNot Nothing AndAlso DirectCast(control, Control).Site.DesignMode
    End Function
End Class
End Namespace
