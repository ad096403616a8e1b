' Part of a Windows Forms timesheet form. It holds the form's date range, the end-of-day editor it
' shows, its pay details and pay group, a close callback, and one slot shared by every instance.
' Most of the code is Friend Shared helpers that take loosely typed Object arguments. Each helper
' either forwards the call to a routine in another module, or uses DirectCast to turn the argument
' into a concrete form, control, event-args or timesheet type and then reads or sets one member. A
' wrong type makes DirectCast throw InvalidCastException. Nothing makes DirectCast return Nothing,
' and the member access that follows then throws NullReferenceException.
Imports ObsaTo.Core

Namespace WelroDex
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm
    Implements frmNewLookTimesheet_API.INewLookTimesheet

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The period the form covers. These fields are instance state, so the Shared helpers below
    ''' never read them and callers pass dates in explicitly.
    ''' </summary>
    Private _startDate As Date
    Private _endDate As Date
    ''' <summary>
    ''' A third date kept apart from the start and end of the period.
    ''' </summary>
    Private _anchorDate As Date

    ''' <summary>
    ''' The end-of-day editor this form drives. Editor helpers further down, such as SetChanged,
    ''' ProcessDay and SetReadOnly, work on an instance of this same type.
    ''' </summary>
    Private _timesheetSource As EndOfDayView.EndOfDayTimesheetForm

    Private _isReadOnly As Boolean

    ''' <summary>
    ''' Pay details for the period, held together with a second copy in _originalPayDetails.
    ''' </summary>
    Private _payDetails As PayDetails
    Private _originalPayDetails As PayDetails

    Private _payGroup As clGroups.clPayGroup

    ''' <summary>
    ''' The delegate type here is the one RaiseNeedsClose casts to and invokes.
    ''' </summary>
    Private _needsCloseHandler As frmNewLookTimesheet_API.INewLookTimesheet.NeedsCloseEventHandler

    ''' <summary>
    ''' Shared, so there is one slot for the whole application rather than one per form. Opening a
    ''' second form writes over whatever the first one stored here.
    ''' </summary>
    Private Shared _currentInstance As frmNewLookTimesheet_API_Faster

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only on an explicit Dispose (disposing = True). When the
            ' finalizer runs, disposing is False and other managed objects may already be gone.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend Shared Function LookupValue(ByVal id As Integer) As Object
        ' Looks up message text by numeric id and returns it as Object, so callers convert it with
        ' CStr or ToStringValue.
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function CompareDates(ByVal first As Date, ByVal second As Date) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
    End Function

    Friend Shared Function CountDays(ByVal days As Object) As Integer
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.CountDays(days)
    End Function

    Friend Shared Function CountStaffEntries(ByVal entries As Object) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CountStaffEntries(entries)
    End Function

    Friend Shared Function CountStrings(ByVal a As Object) As Integer
        Return Global.WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.CountStrings(a)
    End Function

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    ''' <summary>
    ''' Every argument is passed through unchanged in the same order. The two Boolean flags after
    ''' the group control what the helper does after it succeeds.
    ''' </summary>
    Friend Shared Function GetBaseTimesheet(ByVal form As Object, ByVal UseRosterIfTimesheetDoesntExist As Boolean, ByVal node As Object, ByVal IsWeekly As Boolean, ByVal WeekStartDate As Date, ByVal group As Object, ByVal ReEnableControlsOnSuccess As Boolean, ByVal SwitchBack As Boolean) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetBaseTimesheet(form, UseRosterIfTimesheetDoesntExist, node, IsWeekly, WeekStartDate, group, ReEnableControlsOnSuccess, SwitchBack)
    End Function

    Friend Shared Function GetCellTag(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetCellTag(a)
    End Function

    Friend Shared Function GetCellValue(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetCellValue(a)
    End Function

    Friend Shared Function GetGridRowAt(ByVal a As Object, ByVal b As Integer) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetGridRowAt(a, b)
    End Function

    Friend Shared Function GetGridRowCount(ByVal a As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.GetGridRowCount(a)
    End Function

    Friend Shared Function GetGridRows(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetGridRows(a)
    End Function

    Friend Shared Function GetGroupsAt(ByVal groups As Object, ByVal PeriodStartDate As Date) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetGroupsAt(groups, PeriodStartDate)
    End Function

    Friend Shared Function GetHandCursor() As Cursor
        Return Global.AppSettings.ControlHelpers.GetHandCursor()
    End Function

    Friend Shared Function GetTimesheetEndDate(ByVal timesheet As Object) As Date
        Return Global.WelroDex.clsSiteFiles.GetTimesheetEndDate(timesheet)
    End Function

    Friend Shared Function GetTimesheetStartDate(ByVal timesheet As Object) As Date
        Return Global.WelroDex.clsSiteFiles.GetTimesheetStartDate(timesheet)
    End Function

    ''' <summary>
    ''' Finds where a staff code's shift sits within a Day. The index comes back from the timesheet
    ''' day module as it is.
    ''' </summary>
    Friend Shared Function IndexOfShift(ByVal Day As Timesheet.Day, ByVal StaffCode As String) As Integer
        Return Global.WelroDex.TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(Day, StaffCode)
    End Function

    Friend Shared Sub InvalidateControl(ByVal control As Object)
        Global.Availability.Dialogs.AvailabilityForm.InvalidateControl(control)
    End Sub

    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    Friend Shared Function IsEntryTerminated(ByVal entry As Object) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsEntryTerminated(entry)
    End Function

    Friend Shared Function IsRadioChecked(ByVal radio As Object) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsRadioChecked(radio)
    End Function

    Friend Shared Function ParseDate(ByVal a As Object) As Date
        Return Global.RosterPrinting2.RosterPrintHelper.ParseDate(a)
    End Function

    Friend Shared Sub ProcessPendingEvents()
        Global.Availability.Dialogs.AvailabilityForm.ProcessPendingEvents()
    End Sub

    Friend Shared Sub RefreshControl(ByVal control As Object)
        Global.App.RosterHelpers.RefreshControl(control)
    End Sub

    Friend Shared Sub SetBackColor(ByVal a As Object, ByVal b As Color)
        Global.WelroDex.RosterStripAPIv1_0.SetBackColor(a, b)
    End Sub

    Friend Shared Sub SetButtonText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetButtonText(target, value)
    End Sub

    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    Friend Shared Sub SetForeColor(ByVal control As Object, ByVal value As Color)
        Global.WelroDex.frmImportAccruals.SetForeColor(control, value)
    End Sub

    ''' <summary>
    ''' The text is typed as String here, unlike ShowMessageBox further down, which takes Object and
    ''' converts it with CStr.
    ''' </summary>
    Friend Shared Function ShowMessage(ByVal owner As IWin32Window, ByVal text As String, Optional ByVal Style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal caption As Object = Nothing) As DialogResult
        Return Global.MessageDialogs.MessageBoxCompat.ShowMessage(owner, text, Style, caption)
    End Function

    Friend Shared Function ToStringValue(ByVal text As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ToStringValue(text)
    End Function

    Friend Shared Function UseCustomisedAward(ByVal sheet As Object, ByVal award As Object) As Object
        Return Global.CompilerShims.RosterHelpers.UseCustomisedAward(sheet, award)
    End Function

    Friend Shared Sub CloseForm2(ByVal form As Object)
        Global.Availability.Dialogs.AvailabilityForm.CloseForm(form)
    End Sub

    Friend Shared Function GetAdjustmentsButton(ByVal target As Object) As Object
        ' This and the other Get...Panel, Get...Button and Get...Label helpers cast the target to
        ' this form and return one of its controls. A target of any other form type throws
        ' InvalidCastException.
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).nbtAdjustments
    End Function

    Friend Shared Function GetBelowTopPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).pnlBelowTop
    End Function

    Friend Shared Function GetButtonText(ByVal target As Object) As Object
        ' Works for any ButtonBase, so buttons, check boxes and radio buttons all qualify, not
        ' only controls on this form.
        Return DirectCast(target, ButtonBase).Text
    End Function

    Friend Shared Function GetCalcPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).pnlCalc
    End Function

    Friend Shared Function GetCellEventColumnIndex(ByVal target As Object) As Integer
        ' Reads the column from DataGridViewCellEventArgs. GetColumnIndex further down reads it
        ' from DataGridViewCellMouseEventArgs instead, so each event's args need the matching
        ' helper.
        Return DirectCast(target, DataGridViewCellEventArgs).ColumnIndex
    End Function

    Friend Shared Function GetEndOfDayPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).pnlEndOfDay
    End Function

    Friend Shared Function GetFlipTimesCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).nckFlipTimes
    End Function

    Friend Shared Function GetHideUnpaidRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).nraHideUnpaid
    End Function

    Friend Shared Function GetLabel6(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).Label6
    End Function

    Friend Shared Function GetLockDayButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).nbtLockDay
    End Function

    Friend Shared Function GetMainPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).pnlMain
    End Function

    Friend Shared Function GetMarkAlreadySentButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).nbtMarkAlreadySent
    End Function

    Friend Shared Function GetPanel1(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).Panel1
    End Function

    Friend Shared Function GetPreSubmitPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).pnlPreSubmit
    End Function

    Friend Shared Function GetResetButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).nbtReset
    End Function

    Friend Shared Function GetRowIndex(ByVal target As Object) As Integer
        ' A row index of -1 means the column header row was clicked, so callers should check for
        ' it before indexing rows.
        Return DirectCast(target, DataGridViewCellEventArgs).RowIndex
    End Function

    Friend Shared Function GetSalesGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).ndgSales
    End Function

    Friend Shared Function GetSalesLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).nlbSales
    End Function

    Friend Shared Function GetSubmitButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).nbtSubmit
    End Function

    Friend Shared Function GetSubmitGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).ngrSubmit
    End Function

    Friend Shared Function GetTopPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).pnlTop
    End Function

    Friend Shared Sub SetBackColour(ByVal target As Object, ByVal value As Color)
        ' Needs a Form; a plain control throws InvalidCastException. Setting a control's colour
        ' goes through SetBackColor above.
        DirectCast(target, Form).BackColor = value
    End Sub

    Friend Shared Sub SetButtonEnabled(ByVal target As Object, ByVal value As Boolean)
        ' Works on any Control, not just buttons.
        DirectCast(target, Control).Enabled = value
    End Sub

    Friend Shared Sub SetCursor(ByVal target As Object, ByVal value As Object)
        ' Both arguments are cast, so the value must be a Cursor, such as the one from
        ' GetHandCursor or GetDefaultCursor.
        DirectCast(target, Control).Cursor = DirectCast(value, Cursor)
    End Sub

    Friend Shared Function GetFinaliseAllLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).nlbFinaliseAll
    End Function

    Friend Shared Function GetFinaliseLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).nlbFinalise
    End Function

    Friend Shared Function GetMemberName(ByVal target As Object) As Object
        Return Global.WelroDex.clsSkin2.GetMemberName(target)
    End Function

    Friend Shared Sub SetProgressValue(ByVal target As Object, ByVal value As Integer)
        Global.WelroDex.frmImportStaff_API.SetProgressValue(target, value)
    End Sub

    Friend Shared Function GetColumnCount(ByVal target As Object) As Integer
        ' Only accepts a List(Of PayGroup.Column). A clGroups column list, or any other
        ' collection, should go through CountColumns, which counts through ICollection.
        Return DirectCast(target, List(Of PayGroup.Column)).Count
    End Function

    Friend Shared Function GetColumnIndex(ByVal target As Object) As Integer
        Return DirectCast(target, DataGridViewCellMouseEventArgs).ColumnIndex
    End Function

    Friend Shared Function GetSelectedIndex(ByVal target As Object) As Integer
        ' A return of -1 is possible when nothing in the ButtonListPanel is selected.
        Return DirectCast(target, ClientControls.ButtonListPanel).SelectedIndex
    End Function

    Friend Shared Function ConcatTwoStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function GetBrandBackColour() As Color
        ' The three brand colours are read fresh from the colour module on every call, so a theme
        ' change made there shows up on the next read.
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_BG
    End Function

    Friend Shared Function GetBrandForeColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_FG
    End Function

    Friend Shared Function GetBrandMagenta() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
    End Function

    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function GetDayEntry(ByVal days As Object, ByVal day As Date) As Object
        ' Looks the day up by its Date in the DayList, not by position. This differs from
        ' IsDayConfirmed, which turns a day offset into a date first.
        Return DirectCast(days, ObsaTo.Core.Timesheet.DayList)(day)
    End Function

    Friend Shared Function GetDefaultCursor() As Cursor
        ' Returns the shared system arrow cursor. Use it to undo SetCursor with the hand cursor.
        Return Cursors.Default
    End Function

    Friend Shared Function IsAdministrator(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsAdmin()
    End Function

    Friend Shared Function ShowMessageBox(ByVal owner As Object, ByVal text As Object, Optional ByVal caption As Object = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        ' With no caption, the two-argument overload is used and the buttons, icon and default
        ' button are dropped. For example, ShowMessageBox(Me, "Save?", Nothing,
        ' MessageBoxButtons.YesNo) shows the message without passing the Yes/No choice on, so a
        ' caller that needs those options must also give a caption.
        If caption Is Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text))
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon, defaultButton)
    End Function

    Friend Shared Function ConcatenateObjects(ByVal first As Object, ByVal second As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.ConcatObjects(first, second)
    End Function

    Friend Shared Function ConvertClockTimesForRange(ByVal clockTimes As Object, ByVal fromDate As Date, ByVal toDate As Date) As Object
        ' Converts clock times within the range from fromDate to toDate. ConvertClockTimesForWeek
        ' below calls the overload that takes only a week start date.
        Return Global.WelroDex.ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(DirectCast(clockTimes, ObsaTo.Core.ClockTimes), fromDate, toDate)
    End Function

    Friend Shared Function ConvertStaffListForPrinting(ByVal staffList As Object) As Object
        Return Global.WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(DirectCast(staffList, ObsaTo.Core.StaffList))
    End Function

    Friend Shared Function GetEntryCount(ByVal list As Object) As Integer
        ' Counts through the non-generic ICollection interface. List(Of T) and arrays implement
        ' it, but a collection that only implements the generic ICollection(Of T) throws
        ' InvalidCastException. The same holds for CountCollatedRows, CountColumns and CountDates.
        Return DirectCast(list, ICollection).Count
    End Function

    Friend Shared Function JoinThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.App.RosterHelpers.ConcatThreeStrings(first, second, third)
    End Function

    Friend Shared Sub SaveLocalOptions(ByVal form As Object)
        Global.WelroDex.frmNewLookMain.SaveLocalOptions(form)
    End Sub

    Friend Shared Function ShowDialogOn(ByVal form As Object, ByVal owner As Object) As DialogResult
        ' Shows the form modally and blocks until it closes. The owner must be an IWin32Window,
        ' which any Form or Control is.
        Return DirectCast(form, Form).ShowDialog(DirectCast(owner, IWin32Window))
    End Function

    Friend Shared Function IsRebrandDarkModeEnabled() As Boolean
        Return Global.WelroDex._comodMain.UseRebrandDarkMode()
    End Function

    Friend Shared Function IsSystemEngineerCheck(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    Friend Shared Sub SetChanged(ByVal target As Object, ByVal value As Boolean)
        ' Sets the editor's Changed flag directly. IsEditorChanged reads the same property, so
        ' clearing it here makes that check return False until the editor sets it again.
        DirectCast(target, EndOfDayView.EndOfDayTimesheetForm).Changed = value
    End Sub

    Friend Shared Sub AddProgressHandler(ByVal interpreter As Object, ByVal handler As AwardUtilsv2_0.modAPIAwardv2_0.Interpreter.ProgressChangedEventHandler)
        ' Subscribes to the interpreter's ProgressChanged event. Every add needs a
        ' RemoveProgressHandler with an equal delegate; otherwise the interpreter keeps a
        ' reference to the subscriber after the work is done.
        AddHandler DirectCast(interpreter, AwardUtilsv2_0.modAPIAwardv2_0.Interpreter).ProgressChanged, handler
    End Sub

    Friend Shared Sub RemoveProgressHandler(ByVal interpreter As Object, ByVal handler As AwardUtilsv2_0.modAPIAwardv2_0.Interpreter.ProgressChangedEventHandler)
        ' RemoveHandler matches by delegate equality (same method on the same target), so a
        ' delegate built separately for the same method still removes the subscription.
        RemoveHandler DirectCast(interpreter, AwardUtilsv2_0.modAPIAwardv2_0.Interpreter).ProgressChanged, handler
    End Sub

    Friend Shared Sub ApplyEditState(ByVal source As Object, ByVal flipClockTimes As Boolean)
        ' Passes the flip-clock-times setting straight to the editor's SetFlipClockTimes.
        DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).SetFlipClockTimes(flipClockTimes)
    End Sub

    Friend Shared Sub ApplyEditorOption(ByVal source As Object, ByVal value As frmEndOfDay_API.enumOptions)
        DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).ApplyOption(value)
    End Sub

    Friend Shared Sub ClearEditorRow(ByVal source As Object)
        ' Calls the editor's reset-click routine, just as if its reset button had been pressed.
        DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).OnResetClicked()
    End Sub

    Friend Shared Function CountEditorRows(ByVal source As Object) As Integer
        ' Returns the editor's GetDayIndexBase value.
        Return DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).GetDayIndexBase()
    End Function

    Friend Shared Function HasEditorFlag(ByVal source As Object, ByVal dayIndex As Integer) As Boolean
        ' Reads whether the day at dayIndex is confirmed. SetEditorFlagAt writes the same per-day
        ' value.
        Return DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).GetDayConfirmed(dayIndex)
    End Function

    Friend Shared Sub SetEditorFlagAt(ByVal source As Object, ByVal dayIndex As Integer, ByVal value As Boolean)
        DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).SetDayConfirmed(dayIndex, value)
    End Sub

    Friend Shared Function HasRowFlag(ByVal source As Object, ByVal dayIndex As Integer) As Boolean
        ' Returns the editor's IsDayLocked result for the day at dayIndex.
        Return DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).IsDayLocked(dayIndex)
    End Function

    Friend Shared Function HasColumnNamed(ByVal source As Object, ByVal dayIndex As Integer, ByVal department As String) As Boolean
        ' Asks whether the day at dayIndex is confirmed for one named department, as opposed to
        ' HasEditorFlag, which asks about the day as a whole.
        Return DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).GetDayConfirmedForDepartment(dayIndex, department)
    End Function

    Friend Shared Function IsEditorChanged(ByVal source As Object) As Boolean
        Return DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).Changed
    End Function

    Friend Shared Sub SetEndOfDayReadOnly(ByVal source As Object, ByVal value As Boolean, ByVal text As Object)
        ' The text is converted with CStr before it is passed on, so a numeric or other
        ' convertible value is accepted along with a String.
        DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).SetReadOnly(value, CStr(text))
    End Sub

    Friend Shared Sub SetNotesReadOnlyFlag(ByVal source As Object, ByVal value As Boolean)
        DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).SetNotesReadonly(value)
    End Sub

    Friend Shared Sub ResetEditor(ByVal source As Object)
        ' Calls the editor's AssignNLControls.
        DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).AssignNLControls()
    End Sub

    Friend Shared Sub SetEditorDate(ByVal source As Object, ByVal fromEndOfDay As Boolean, ByVal dayDate As Date)
        ' Hands the editor a day to process together with the flag saying whether the request
        ' comes from end of day.
        DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).ProcessDay(fromEndOfDay, dayDate)
    End Sub

    Friend Shared Sub UnblockEndOfDayRefresh(ByVal source As Object, ByVal andThenRefresh As Boolean, ByVal fillCostSubmitted As Boolean)
        ' The first flag tells the editor whether to refresh straight after calls to RefreshMe are
        ' unblocked. The second is passed on as the fill-cost-submitted setting.
        DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).UnblockCallsToRefreshMe(andThenRefresh, fillCostSubmitted)
    End Sub

    Friend Shared Sub RefreshBrandTheme(ByVal source As Object)
        DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).SetBrandThemes()
    End Sub

    Friend Shared Function GetNotesText(ByVal source As Object) As Object
        ' Returns the editor's GetTimesheet result as Object.
        Return DirectCast(source, EndOfDayView.EndOfDayTimesheetForm).GetTimesheet()
    End Function

    Friend Shared Sub BeginBusyState(ByVal overlay As Object)
        ' Calls ClearImage on the waiting overlay; EndBusyState below calls ShowWaitingImage on
        ' the same overlay type.
        DirectCast(overlay, AppSettings.ControlHelpers.WaitingOverlay).ClearImage()
    End Sub

    Friend Shared Sub EndBusyState(ByVal overlay As Object)
        DirectCast(overlay, AppSettings.ControlHelpers.WaitingOverlay).ShowWaitingImage()
    End Sub

    Friend Shared Function ConvertClockTimesForWeek(ByVal clockTimes As Object, ByVal weekStartDate As Date) As clClockTimes
        Return ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(DirectCast(clockTimes, ObsaTo.Core.ClockTimes), weekStartDate)
    End Function

    Friend Shared Function CountCollatedRows(ByVal keys As Object) As Integer
        Return DirectCast(keys, ICollection).Count
    End Function

    Friend Shared Function CountColumns(ByVal columns As Object) As Integer
        Return DirectCast(columns, ICollection).Count
    End Function

    Friend Shared Function CountDates(ByVal dates As Object) As Integer
        Return DirectCast(dates, ICollection).Count
    End Function

    Friend Shared Sub ExecuteAction(ByVal printForm As Object, ByVal handler As DepartmentPrinting.PrintOptionsForm.PrintRequestedHandler)
        ' Subscribes the handler to the print options form's PrintRequested event.
        ' RunSecondaryAction removes it by delegate equality, so both need an equal handler to
        ' keep the subscription balanced.
        AddHandler DirectCast(printForm, DepartmentPrinting.PrintOptionsForm).PrintRequested, handler
    End Sub

    Friend Shared Sub RunSecondaryAction(ByVal printForm As Object, ByVal handler As DepartmentPrinting.PrintOptionsForm.PrintRequestedHandler)
        RemoveHandler DirectCast(printForm, DepartmentPrinting.PrintOptionsForm).PrintRequested, handler
    End Sub

    Friend Shared Function GetCalcButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).npbCalc
    End Function

    Friend Shared Function GetCellAt(ByVal cells As Object, ByVal index As Integer) As Object
        ' Indexes the row's cell collection by position. An index outside the columns throws
        ' ArgumentOutOfRangeException.
        Return DirectCast(cells, DataGridViewCellCollection)(index)
    End Function

    Friend Shared Function GetColumnNameOrAlias(ByVal column As Object) As String
        Return DirectCast(column, clGroups.clColumn).NameOrAlias()
    End Function

    ''' <summary>
    ''' The method that called this one, for audit text that names the action.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Friend Shared Function GetCurrentMethod() As System.Reflection.MethodBase
        ' Frame 0 is this method and frame 1 is its caller. NoInlining stops this method from
        ' being folded into the caller, which would shift frame 1 to the caller's own caller and
        ' report the wrong method.
        Return New System.Diagnostics.StackFrame(1).GetMethod()
    End Function

    Friend Shared Function GetFirstNewLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).NewLabel1
    End Function

    Friend Shared Function GetSummaryPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).Panel2
    End Function

    Friend Shared Function GetScreenDays(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API_Faster).scrDays
    End Function

    Friend Shared Function GetPayGroupFor(ByVal staff As Object, ByVal staffCode As String, ByVal payGroup As Object) As Object
        ' Both inputs are cast to their old-format types before the main module picks the pay
        ' group for the staff code.
        Return _comodMain.GetPayGroup(DirectCast(staff, clStaff), staffCode, DirectCast(payGroup, clGroups.clPayGroup))
    End Function

    Friend Shared Function GetStaffCodeOf(ByVal item As Object) As Object
        Return DirectCast(item, ObsaTo.Core.StaffListItem).Code
    End Function

    Friend Shared Function HasNoPublicHolidays(ByVal payGroup As Object) As Boolean
        Return DirectCast(payGroup, clGroups.clPayGroup).NoPubHols()
    End Function

    Friend Shared Function IfValue(ByVal condition As Boolean, ByVal whenTrue As Object, ByVal whenFalse As Object) As Object
        ' This is a function call, so the caller evaluates both whenTrue and whenFalse before the
        ' condition is checked. Unlike an inline If, it cannot be used to skip an expression that
        ' would throw or that costs a lot to compute.
        Return If(condition, whenTrue, whenFalse)
    End Function

    Friend Shared Function ToDoubleValue(ByVal value As Object) As Double
        ' CDbl turns Nothing into 0. A string that is not a number throws InvalidCastException
        ' instead of returning a default.
        Return CDbl(value)
    End Function

    ''' <summary>
    ''' True when the day at dayIndex from the timesheet's start date is confirmed.
    ''' </summary>
    Friend Shared Function IsDayConfirmed(ByVal timesheet As Object, ByVal dayIndex As Integer) As Boolean
        ' dayIndex is an offset in days from the timesheet's StartDate, not a position in a list.
        ' For example, with StartDate on a Monday, dayIndex 0 reads Monday and dayIndex 2 reads
        ' Wednesday.
        Dim sheet As ObsaTo.Core.Timesheet = DirectCast(timesheet, ObsaTo.Core.Timesheet)
        Return sheet.Days(sheet.StartDate.AddDays(dayIndex)).IsConfirmed
    End Function

    Friend Shared Function IsValidCode(ByVal siteCode As Object) As Boolean
        Return RosterSerialisation.RosterBridge.IsSupported(CStr(siteCode))
    End Function

    Friend Shared Function LoadTimesheetForDate(ByVal form As Object, ByVal periodDate As Date, ByVal emptyOnFailure As Boolean) As Object
        ' Gets the submitted timesheet for the period that holds periodDate. emptyOnFailure
        ' controls whether a failure gives back an empty result.
        Return App.RosterHelpers.GetSubmittedForPrinting(DirectCast(form, Form), periodDate, emptyOnFailure)
    End Function

    Friend Shared Function ShowFormCentered(ByVal form As Object, ByVal periodDate As Date, ByVal emptyOnFailure As Boolean) As ObsaTo.Core.Timesheet
        ' Calls GetTimesheetForDate and returns a typed Timesheet, unlike LoadTimesheetForDate
        ' above, which returns Object.
        Return App.RosterHelpers.GetTimesheetForDate(DirectCast(form, Form), periodDate, emptyOnFailure)
    End Function

    Friend Shared Function MergeStaffClockTimes(ByVal staff As Object, ByVal clockTimes As Object, ByVal toMerge As Object) As clClockTimes
        ' All three arguments are cast to the old-format staff and clock-time types before the
        ' main module merges the clock times.
        Return _comodMain.MergeClockTimes(DirectCast(staff, clStaff), DirectCast(clockTimes, clClockTimes), DirectCast(toMerge, clClockTimes))
    End Function

    Friend Shared Sub PrintRoster(ByVal submitted As Object, ByVal startDate As Date, ByVal staff As Object, ByVal payGroup As Object, ByVal printData As Object, ByVal secondPrintData As Object)
        _comodMain.RosterPrintData(DirectCast(submitted, clSubmitted), startDate, DirectCast(staff, clStaff), DirectCast(payGroup, clGroups.clPayGroup), DirectCast(printData, clPrintData), DirectCast(secondPrintData, clPrintData))
    End Sub

    Friend Shared Sub RaiseNeedsClose(ByVal handler As Object)
        ' A Nothing handler throws NullReferenceException on Invoke, so callers must check that a
        ' close callback was set before they raise it.
        DirectCast(handler, frmNewLookTimesheet_API.INewLookTimesheet.NeedsCloseEventHandler).Invoke()
    End Sub

    Friend Shared Sub RefreshView(ByVal target As Object)
        ' Refresh invalidates the control and repaints it at once, rather than waiting for the
        ' next paint message.
        DirectCast(target, Control).Refresh()
    End Sub

    Friend Shared Sub SetComboItem(ByVal target As Object, ByVal index As Integer, ByVal role As ClientControls.ButtonListPanel.ButtonRole)
        DirectCast(target, ClientControls.ButtonListPanel).SetItemRole(index, role)
    End Sub

    Friend Shared Sub SetSelectorIndex(ByVal target As Object, ByVal index As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SelectedIndex = index
    End Sub

    Friend Shared Sub SetMainOption(ByVal mainForm As Object, ByVal forceShow As Boolean, ByVal value As Boolean)
        ' Writes through frmNewLookMain's default indexed property, with forceShow as the index
        ' and value as the value assigned.
        DirectCast(mainForm, frmNewLookMain)(forceShow) = value
    End Sub

    Friend Shared Function ShouldShowOnTimesheet(ByVal staff As Object, ByVal staffCode As String, ByVal forReportOnly As Boolean) As Boolean
        Return _comodMain.ShowOnTimesheet(DirectCast(staff, clStaff), staffCode, forReportOnly)
    End Function

    Friend Shared Function StringsEqual(ByVal left As Object, ByVal right As Object) As Boolean
        ' Both sides are converted with CStr and compared with Visual Basic's string equality,
        ' which treats a Nothing string as equal to an empty one.
        Return CStr(left) = CStr(right)
    End Function

    Friend Shared Function SubtractDates(ByVal later As Date, ByVal earlier As Date) As TimeSpan
        ' The result is negative when the arguments are reversed. For example, 17:30 minus 09:00
        ' on the same day gives 8:30, while swapping them gives -8:30.
        Return later.Subtract(earlier)
    End Function

    Friend Shared Function ToNewPayGroupFormat(ByVal payGroup As Object) As Object
        ' Converts an old clGroups pay group into the core PayGroup format. ToOldPayGroupFormat
        ' below goes the other way.
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(DirectCast(payGroup, clGroups.clPayGroup))
    End Function

    Friend Shared Function ToOldPayGroupFormat(ByVal payGroup As Object) As clGroups.clPayGroup
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupFormat(DirectCast(payGroup, ObsaTo.Core.PayGroup))
    End Function

    Friend Shared Function ConcatStrings(ByVal parts As String()) As Object
        ' String.Concat treats Nothing elements as empty strings. A Nothing array throws
        ' ArgumentNullException.
        Return String.Concat(parts)
    End Function
End Class
End Namespace
