' Holds the state of one end-of-day form (the selected date, roster, pay group, clock times and
' parallel arrays of strips and labels) and a set of Friend Shared helpers that other code calls
' with untyped Object arguments. Most helpers either forward their arguments unchanged to a shared
' member on another class, or DirectCast the argument to this form, a Control, a ScrollBar or a
' list-item type and return one member. Because every cast is DirectCast, an argument of another
' type raises InvalidCastException instead of yielding Nothing. The helpers keep no state of their
' own, so no call order is required among them.
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form
#Region "declarations"
    '===========================================
    ' declarations
    '===========================================
    Private _dayOffset As Integer
    Protected miDayIndexBase14 As Integer
    Protected miTopVisibleLine As Integer
    Private _isInitialised As Boolean
    Private _selectedDate As Date

    Protected mbIgnoreScroll As Boolean
    Private _timeStrip As TimeStrip

    ''' <summary>
    ''' These arrays stay Nothing until they are dimensioned, so indexing them before that throws.
    ''' </summary>
    Private _rosterStrips() As RosterStripAPIv2_0
    Private ClockStrips() As RosterStripAPIv2_0
    Private ClockLabels() As Label
    Private HoursLabels() As Label
    Private ConfirmedLabels() As Label
    Private _clockTimes As clClockTimes
    Private ClockTimesAlternate As clClockTimes
    Private _clockDay As clClockTimes.clDay
    Private BaseDate As Date

    'start and end date of the { selected } timesheet 
    Protected mtTimesheetStartDate As Date
    ''' <summary>
    ''' Both timesheet bounds are Date values, so until assigned they hold the Date default rather
    ''' than Nothing, and a comparison against them never throws.
    ''' </summary>
    Protected mtTimesheetEndDate As Date

    Private SkipValidation As Boolean

    Private _roster As Core.Roster


    Private _payGroup As Core.PayGroup
    Private RosterDate As Date
    Private _statusText As String
    ''' <summary>
    ''' Dim at class level is Private in Visual Basic, the same as the fields around it.
    ''' </summary>
    Dim PreviousDayRoster As Core.Roster.Day

    Dim NextDayRoster As Core.Roster.Day

    Private mblnInThirdDivision As Boolean

    ''' <summary>
    ''' List is a reference type, so mlsSites is Nothing until a list is assigned, and reading Count
    ''' or calling Add before then throws NullReferenceException.
    ''' </summary>
    Private mlsSites As List(Of frmSelectSite.clSite)
    Private _access As clAccess

    ''' <summary>
    ''' This is the only Public field, so code outside the assembly can read or set it directly
    ''' without going through any helper.
    ''' </summary>
    Public retReloadStartDate As Date


#End Region 'DECLARATIONS

    ''' <summary>
    ''' The result is typed Object, so callers get whatever GetMessageText returns without a cast
    ''' here; id is passed through unchanged.
    ''' </summary>
    Friend Shared Function LookupById(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub CloseForm(ByVal form As Object)
        Global.Availability.Dialogs.AvailabilityForm.CloseForm(form)
    End Sub

    Friend Shared Function FocusControl(ByVal a As Object) As Boolean
        Return Global.WelroDex.frmNewLookSettingsRoster.FocusControl(a)
    End Function

    ''' <summary>
    ''' GetControlHeight and GetControlHeight2 call the same helper with the same argument, so for
    ''' one control they always return the same value.
    ''' </summary>
    Friend Shared Function GetControlHeight(ByVal control As Object) As Integer
        Return Global.App.RosterHelpers.GetControlHeight(control)
    End Function

    Friend Shared Function GetControlWidth(ByVal control As Object) As Integer
        Return Global.App.RosterHelpers.GetControlWidth(control)
    End Function

    Friend Shared Function GetCurrentTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function GetSplitBreakDifferential(ByVal a As Object) As Integer
        Return Global.WelroDex.RosterStripAPIv1_0.GetSplitBreakDifferential(a)
    End Function

    Friend Shared Function GetStaffEntryCount(ByVal a As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.GetStaffEntryCount(a)
    End Function

    Friend Shared Function GetWhiteColor() As Color
        Return Global.RosterPrinting2.RosterPrintHelper.GetWhiteColor()
    End Function

    Friend Shared Function IsActionAllowed(ByVal access As Object, ByVal Action As enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, Action)
    End Function

    Friend Shared Function IsRadioChecked(ByVal radio As Object) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsRadioChecked(radio)
    End Function

    Friend Shared Function LoadSalesForDay(ByVal sales As Object, ByVal ForWhatInterface As enmSalesType, ByVal currentDate As Date, ByVal daysIndex As Integer) As Object
        Return Global.WelroDex.uctSales.LoadSalesForDay(sales, ForWhatInterface, currentDate, daysIndex)
    End Function

    ''' <summary>
    ''' Control.Bottom is Top plus Height in the parent's client coordinates; a control at Top 40
    ''' with Height 25 gives 65.
    ''' </summary>
    Friend Shared Function GetControlBottom(ByVal target As Object) As Integer
        Return DirectCast(target, Control).Bottom
    End Function

    Friend Shared Function GetControlHeight2(ByVal control As Object) As Integer
        Return Global.App.RosterHelpers.GetControlHeight(control)
    End Function

    ''' <summary>
    ''' Control.Right is Left plus Width; a control at Left 10 with Width 200 gives 210.
    ''' </summary>
    Friend Shared Function GetControlRight(ByVal target As Object) As Integer
        Return DirectCast(target, Control).Right
    End Function

    ''' <summary>
    ''' This and the Get helpers below cast target to this form and return one of its controls typed
    ''' as Object; they read the instance passed in, so the caller chooses which open form is read,
    ''' and any other type raises InvalidCastException.
    ''' </summary>
    Friend Shared Function GetHideLabelsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster).pnlhidelabels
    End Function

    Friend Shared Function GetHideNoPayRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster).radHideNoPay
    End Function

    Friend Shared Function GetMainScrollBar(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster).vscMain
    End Function

    Friend Shared Function GetNextDayButton(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster).btnNextDay
    End Function

    Friend Shared Function GetPreviousDayButton(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster).btnPreviousDay
    End Function

    Friend Shared Function GetReloadSalesButton(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster).btnReloadSales
    End Function

    Friend Shared Function GetSalesGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster).grdSales
    End Function

    Friend Shared Function GetSaveAsIncompleteButton(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster).btnSaveAsIncomplete
    End Function

    Friend Shared Function GetSearchTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster).txtSearch
    End Function

    Friend Shared Function GetShowAllStaffRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster).radShowAllStaff
    End Function

    Friend Shared Function GetShowExceptionsRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster).radOnlyShowExceptions
    End Function

    Friend Shared Function GetTimesPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API_Faster)._pnlTimes
    End Function

    ''' <summary>
    ''' The ScrollBar.Value setter throws ArgumentOutOfRangeException outside Minimum to Maximum;
    ''' with Minimum 0 and Maximum 100, a value of 120 throws rather than being clamped.
    ''' </summary>
    Friend Shared Sub SetScrollValue(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ScrollBar).Value = value
    End Sub

    ''' <summary>
    ''' IncludeTerminated is forwarded unchanged, so whether terminated entries count is decided
    ''' entirely by the called helper.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffEntries As Object, ByVal code As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindStaffIndex(staffEntries, code, IncludeTerminated)
    End Function

    Friend Shared Function IsStaffTerminated(ByVal entry As Object) As Boolean
        Return Global.WelroDex.frmSMSSend.IsStaffTerminated(entry)
    End Function

    ''' <summary>
    ''' The two start-date readers differ only in the list-item type they cast to; a roster item
    ''' passed to GetTimesheetStartDate throws.
    ''' </summary>
    Friend Shared Function GetRosterStartDate(ByVal target As Object) As Date
        Return DirectCast(target, Core.RosterListItem).StartDate
    End Function

    Friend Shared Function GetTimesheetStartDate(ByVal target As Object) As Date
        Return DirectCast(target, Core.TimesheetListItem).StartDate
    End Function

    Friend Shared Function GetAltRowColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.ALT_ROW
    End Function

    ''' <summary>
    ''' SystemColors.ControlText follows the Windows colour scheme, so the returned value can differ
    ''' between machines and user settings.
    ''' </summary>
    Friend Shared Function GetControlTextColor() As Color
        Return SystemColors.ControlText
    End Function

    Friend Shared Function GetRebrandBackground() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_BG
    End Function

    ''' <summary>
    ''' IsAdmin is invoked as a method here, while IsSystemEngineer below is read without arguments;
    ''' both go through the same DirectCast to clAccess.
    ''' </summary>
    Friend Shared Function IsAdminUser(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsAdmin()
    End Function

    Friend Shared Function IsSystemEngineerLoggedIn(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    ''' <summary>
    ''' The three enum parameters only reach the call when a caption is given; ShowMessageBox(owner,
    ''' "Saved", Nothing, MessageBoxButtons.YesNo) takes the two-argument overload on the next line,
    ''' so the YesNo buttons are dropped.
    ''' </summary>
    Friend Shared Function ShowMessageBox(ByVal owner As Object, ByVal text As Object, Optional ByVal caption As Object = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        If caption Is Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text))
        ' Text and caption are converted with CStr by Visual Basic rules, so an Integer caption of
        ' 5 is shown as "5".
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon, defaultButton)
    End Function

    ''' <summary>
    ''' Only garviDex is cast, to clGarviDexSettings; both dates pass through unchanged, so their
    ''' order is whatever the caller supplies.
    ''' </summary>
    Friend Shared Function IsFortnightlyTimesheet(ByVal garviDex As Object, ByVal startDate As Date, ByVal endDate As Date) As Boolean
        Return Global.WelroDex._comodMain.FortnightlyTimesheetFromDates(DirectCast(garviDex, Global.WelroDex.clGarviDexSettings), startDate, endDate)
    End Function

    Friend Shared Function IsRebrandDarkMode() As Boolean
        Return Global.WelroDex._comodMain.UseRebrandDarkMode()
    End Function

    ' RunStaticAction and CompleteDayChange stand, like StartupHelpers.StartupTasks.RunStartupTask,
    ' for a statement left out, and do nothing. In the same slots (a failed
    ' ConfirmDay check, the clocked-in check, after the site switch) this form and
    ' frmEndOfDay_API call RunStartupTask, RunStaticAction or RunPendingUpdate, one form the one
    ' where the other has the other; this form's own second copy of the clocked-in check
    ' (frmEndOfDay_API_Faster.4.vb) calls RunStartupTask where frmEndOfDay_API_Faster.20.vb calls
    ' RunStaticAction. CompleteDayChange follows Close where frmEndOfDay_API has RefreshRosterView.
    Private Sub RunStaticAction()
    End Sub

    Private Sub CompleteDayChange()
    End Sub

    ' The panels that hold the staff rows and the time strip (frmEndOfDay_API's UpdateBrandTheme
    ' colours the same two through GetShiftControlParent and GetTimeStripParent).
    Friend Shared Function GetShiftParentControl(ByVal target As Object) As Control
        ' These two helpers call instance methods on the passed form, so each returns the panel of
        ' that particular form instance.
        Return DirectCast(target, frmEndOfDay_API_Faster).GetShiftControlParent()
    End Function

    Friend Shared Function GetTimeStripParent2(ByVal target As Object) As Control
        Return DirectCast(target, frmEndOfDay_API_Faster).GetTimeStripParent()
    End Function

    ''' <summary>
    ''' BackColor is an ambient property in Windows Forms, so child controls that never set their
    ''' own BackColor take on the colour assigned here.
    ''' </summary>
    Friend Shared Sub AssignBackColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, Control).BackColor = value
    End Sub
End Class
End Namespace
