' Gives the timesheet form a set of shared helpers that take loosely typed Object arguments, cast
' them to a concrete control, timesheet, staff, settings or editor type, and then read one member,
' call one method or forward to a static routine in another module. No helper keeps state between
' calls, and only a few compute anything themselves (a date offset, a date difference, a choice
' between two values, a fixed colour). DirectCast is used throughout, so an object of the wrong
' type raises InvalidCastException at the cast instead of being converted. The form also exposes
' NeedsClose through INewLookTimesheet and implements the submit-form interface that
' AssignParentForm hands to the end-of-day editor.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports System.Math
Imports C1.Win.C1Input

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm, INewLookTimesheet

    ''' <summary>
    ''' The delegate type comes from INewLookTimesheet so the signature matches the interface
    ''' member; any other type fails the Implements clause.
    ''' </summary>
    Public Event NeedsClose As INewLookTimesheet.NeedsCloseEventHandler Implements INewLookTimesheet.NeedsClose

    ''' <summary>
    ''' Returns the message text stored under the numeric id in the shared string table; the id is
    ''' passed through unchanged, so the valid ids are whatever that table defines.
    ''' </summary>
    Friend Shared Function LookupByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function CheckSystemEngineer(ByVal access As Object) As Boolean
        Return Global.CompilerShims.RosterHelpers.CheckSystemEngineer(access)
    End Function

    ''' <summary>
    ''' Passes first and second to the availability form's comparer in the order given; swapping the
    ''' arguments at a call site swaps which date the integer result describes.
    ''' </summary>
    Friend Shared Function CompareDates(ByVal first As Date, ByVal second As Date) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
    End Function

    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    ''' <summary>
    ''' Conversion is done by the SMS form's routine. ParseStringToDate further down uses CDate
    ''' directly, so the two are separate conversion paths.
    ''' </summary>
    Friend Shared Function ConvertToDate(ByVal value As Object) As Date
        Return Global.WelroDex.frmSMSSend.ConvertToDate(value)
    End Function

    Friend Shared Function CountStaffEntries(ByVal entries As Object) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CountStaffEntries(entries)
    End Function

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    ''' <summary>
    ''' All eight arguments go through in order to the roster print helper. Several adjacent
    ''' parameters are Booleans, so swapping two of them at a call site still compiles but changes
    ''' which option is switched on.
    ''' </summary>
    Friend Shared Function GetBaseTimesheet(ByVal form As Object, ByVal UseRosterIfTimesheetDoesntExist As Boolean, ByVal node As Object, ByVal IsWeekly As Boolean, ByVal WeekStartDate As Date, ByVal group As Object, ByVal ReEnableControlsOnSuccess As Boolean, ByVal SwitchBack As Boolean) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetBaseTimesheet(form, UseRosterIfTimesheetDoesntExist, node, IsWeekly, WeekStartDate, group, ReEnableControlsOnSuccess, SwitchBack)
    End Function

    Friend Shared Function GetCellTag(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetCellTag(a)
    End Function

    Friend Shared Function GetGridRows(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetGridRows(a)
    End Function

    ''' <summary>
    ''' Picks the group that applies at PeriodStartDate from the supplied groups; the date is the
    ''' only selector passed.
    ''' </summary>
    Friend Shared Function GetGroupAtDate(ByVal groups As Object, ByVal PeriodStartDate As Date) As Object
        Return Global.WelroDex.clsSiteFiles.GetGroupAtDate(groups, PeriodStartDate)
    End Function

    Friend Shared Function GetRowHeaderCell(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetRowHeaderCell(a)
    End Function

    Friend Shared Function GetStringListCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetStringListCount(target)
    End Function

    Friend Shared Function GetTimesheetStartDate(ByVal timesheet As Object) As Date
        Return Global.WelroDex.clsSiteFiles.GetTimesheetStartDate(timesheet)
    End Function

    ''' <summary>
    ''' Only the permission argument is strongly typed here; access stays Object until the target
    ''' routine receives it.
    ''' </summary>
    Friend Shared Function IsActionAllowed(ByVal access As Object, ByVal Action As enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, Action)
    End Function

    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    Friend Shared Sub RefreshControl(ByVal control As Object)
        Global.App.RosterHelpers.RefreshControl(control)
    End Sub

    Friend Shared Sub SetButtonText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetButtonText(target, value)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    Friend Shared Function ToStringValue(ByVal text As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ToStringValue(text)
    End Function

    Friend Shared Function UseCustomisedAward(ByVal sheet As Object, ByVal award As Object) As Object
        Return Global.CompilerShims.RosterHelpers.UseCustomisedAward(sheet, award)
    End Function

    ''' <summary>
    ''' Each form-control accessor in this block casts target to this form and returns one of its
    ''' designer controls, letting shared code reach instance controls without a typed reference.
    ''' Passing any other object throws InvalidCastException.
    ''' </summary>
    Friend Shared Function GetAdjustmentsButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).nbtAdjustments
    End Function

    ''' <summary>
    ''' Casting to ButtonBase means any Button, CheckBox or RadioButton is accepted here.
    ''' </summary>
    Friend Shared Function GetButtonText(ByVal target As Object) As Object
        Return DirectCast(target, ButtonBase).Text
    End Function

    Friend Shared Function GetCalcPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).pnlCalc
    End Function

    ''' <summary>
    ''' In WinForms a cell event on a row header reports ColumnIndex -1, so callers must check for a
    ''' negative value before using it as a column position.
    ''' </summary>
    Friend Shared Function GetCellEventColumnIndex(ByVal target As Object) As Integer
        Return DirectCast(target, DataGridViewCellEventArgs).ColumnIndex
    End Function

    ''' <summary>
    ''' A cell event on the column header row reports RowIndex -1; code that indexes Rows with this
    ''' value must skip negatives.
    ''' </summary>
    Friend Shared Function GetCellEventRowIndex(ByVal target As Object) As Integer
        Return DirectCast(target, DataGridViewCellEventArgs).RowIndex
    End Function

    ''' <summary>
    ''' Mouse cell events follow the same rule: -1 marks the row header column.
    ''' </summary>
    Friend Shared Function GetCellMouseColumnIndex(ByVal target As Object) As Integer
        Return DirectCast(target, DataGridViewCellMouseEventArgs).ColumnIndex
    End Function

    Friend Shared Function GetMainPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).pnlMain
    End Function

    Friend Shared Function GetMarkAlreadySentButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).nbtMarkAlreadySent
    End Function

    Friend Shared Function GetNbtLockDay(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).nbtLockDay
    End Function

    Friend Shared Function GetNbtReset(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).nbtReset
    End Function

    Friend Shared Function GetNbtSave(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).nbtSave
    End Function

    Friend Shared Function GetNewLabel1(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).NewLabel1
    End Function

    Friend Shared Function GetNlbFinalise(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).nlbFinalise
    End Function

    Friend Shared Function GetNlbFinaliseAll(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).nlbFinaliseAll
    End Function

    Friend Shared Function GetPreSubmitPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).pnlPreSubmit
    End Function

    ''' <summary>
    ''' Counts roster list items; an empty list gives 0, while Nothing fails when Count is read.
    ''' </summary>
    Friend Shared Function GetRosterItemCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ObsaTo.Core.RosterListItem)).Count
    End Function

    ''' <summary>
    ''' Reads StartDate from a single roster item, not from a list.
    ''' </summary>
    Friend Shared Function GetRosterItemStartDate(ByVal target As Object) As Date
        Return DirectCast(target, ObsaTo.Core.RosterListItem).StartDate
    End Function

    Friend Shared Function GetScrDays(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).scrDays
    End Function

    ''' <summary>
    ''' The code returned is the item's OldStaffCode property, so any lookup keyed by this value
    ''' must use that same code.
    ''' </summary>
    Friend Shared Function GetStaffCode(ByVal target As Object) As Object
        Return DirectCast(target, ObsaTo.Core.StaffListItem).OldStaffCode
    End Function

    Friend Shared Function GetStaffListCount(ByVal target As Object) As Integer
        Return DirectCast(target, ObsaTo.Core.APICustomMongoList(Of ObsaTo.Core.StaffListItem)).Count
    End Function

    Friend Shared Function GetSubmitButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).nbtSubmit
    End Function

    Friend Shared Function GetSubmitGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).ngrSubmit
    End Function

    Friend Shared Function GetUserName(ByVal target As Object) As Object
        Return DirectCast(target, clAccess).UserName
    End Function

    ''' <summary>
    ''' Setting Enabled on a container also disables input to every child control inside it.
    ''' </summary>
    Friend Shared Sub SetEnabled(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Control).Enabled = value
    End Sub

    ''' <summary>
    ''' ReadOnly is applied to the whole grid, not to single rows or columns.
    ''' </summary>
    Friend Shared Sub SetGridReadOnly(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, DataGridView).ReadOnly = value
    End Sub

    Friend Shared Sub SetProgressValue(ByVal target As Object, ByVal value As Integer)
        Global.WelroDex.frmImportStaff_API.SetProgressValue(target, value)
    End Sub

    ''' <summary>
    ''' Number of days held in the timesheet's day list.
    ''' </summary>
    Friend Shared Function GetDayListCount(ByVal target As Object) As Integer
        Return DirectCast(target, ObsaTo.Core.Timesheet.DayList).Count
    End Function

    Friend Shared Function GetRowCount(ByVal target As Object) As Integer
        Return DirectCast(target, DataGridView).RowCount
    End Function

    ''' <summary>
    ''' Read and written as a plain index into the button list panel; the next helper sets it
    ''' without range checks of its own.
    ''' </summary>
    Friend Shared Function GetSelectedIndex(ByVal target As Object) As Integer
        Return DirectCast(target, ClientControls.ButtonListPanel).SelectedIndex
    End Function

    Friend Shared Sub SetSelectedIndex(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SelectedIndex = value
    End Sub

    ''' <summary>
    ''' Admin status comes from the access object's IsAdmin method.
    ''' </summary>
    Friend Shared Function CheckIsAdmin(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsAdmin()
    End Function

    ''' <summary>
    ''' Forwards to the same RosterHelpers.CompareStrings as CompareStrings below, but textCompare
    ''' is optional and defaults to False, so a two-argument call gives the same result as
    ''' CompareStrings with False.
    ''' </summary>
    Friend Shared Function CompareTextValues(ByVal left As Object, ByVal right As Object, Optional ByVal textCompare As Boolean = False) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Shared Function ConcatTwoStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    ''' <summary>
    ''' The DayList is indexed by Date, not by position; the day returned is the one keyed by that
    ''' exact date.
    ''' </summary>
    Friend Shared Function GetDayAtDate(ByVal days As Object, ByVal day As Date) As Object
        Return DirectCast(days, ObsaTo.Core.Timesheet.DayList)(day)
    End Function

    ''' <summary>
    ''' Colour constant from the new-look colour module, returned unchanged.
    ''' </summary>
    Friend Shared Function GetRebrandMagentaColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
    End Function

    ''' <summary>
    ''' Turns the timesheet staff list into the staff form used for printing.
    ''' </summary>
    Friend Shared Function ConvertStaffListForPrinting(ByVal staffList As Object) As Object
        Return Global.WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(DirectCast(staffList, ObsaTo.Core.StaffList))
    End Function

    ''' <summary>
    ''' garviDex must be clGarviDexSettings; the start and end dates are passed in that order and
    ''' the Boolean result comes from the fortnightly check.
    ''' </summary>
    Friend Shared Function LoadFortnightlyTimesheet(ByVal garviDex As Object, ByVal startDate As Date, ByVal endDate As Date) As Boolean
        Return Global.WelroDex._comodMain.FortnightlyTimesheetFromDates(DirectCast(garviDex, Global.WelroDex.clGarviDexSettings), startDate, endDate)
    End Function

    Friend Shared Function IsRebrandDarkMode() As Boolean
        Return Global.WelroDex._comodMain.UseRebrandDarkMode()
    End Function

    Friend Shared Sub ApplyNotesReadOnly(ByVal source As Object, ByVal value As Boolean)
        DirectCast(source, DataSources.NewLookEndOfDayForm).SetNotesReadonly(value)
    End Sub

    ''' <summary>
    ''' text is converted with CStr before being handed to the editor together with the read-only
    ''' flag.
    ''' </summary>
    Friend Shared Sub ApplyReadOnlyState(ByVal source As Object, ByVal value As Boolean, ByVal text As Object)
        DirectCast(source, DataSources.NewLookEndOfDayForm).SetReadOnly(value, CStr(text))
    End Sub

    Friend Shared Sub ApplyRowAction(ByVal target As Object, ByVal index As Integer, ByVal role As ClientControls.ButtonListPanel.ButtonRole)
        DirectCast(target, ClientControls.ButtonListPanel).SetItemRole(index, role)
    End Sub

    ''' <summary>
    ''' parent must implement iSubmitTimesheetForm; this form does, so Me can be passed directly.
    ''' </summary>
    Friend Shared Sub AssignParentForm(ByVal source As Object, ByVal parent As Object)
        DirectCast(source, DataSources.NewLookEndOfDayForm).SetParentForm(DirectCast(parent, _comodMain.iSubmitTimesheetForm))
    End Sub

    ''' <summary>
    ''' The helpers in this block cast source to the end-of-day editor form and call one of its
    ''' members.
    ''' </summary>
    Friend Shared Sub BlockRefreshCalls(ByVal source As Object)
        DirectCast(source, DataSources.NewLookEndOfDayForm).BlockCallsToRefreshMe()
    End Sub

    Friend Shared Sub FinishTimesheetEdit(ByVal source As Object)
        DirectCast(source, DataSources.NewLookEndOfDayForm).LoadTimesheetControls()
    End Sub

    ''' <summary>
    ''' Calls the editor's OnResetClick routine.
    ''' </summary>
    Friend Shared Sub FinalizeEditor(ByVal source As Object)
        DirectCast(source, DataSources.NewLookEndOfDayForm).OnResetClick()
    End Sub

    Friend Shared Sub SetEditorState(ByVal source As Object, ByVal flipClockTimes As Boolean)
        DirectCast(source, DataSources.NewLookEndOfDayForm).SetFlipClockTimes(flipClockTimes)
    End Sub

    Friend Shared Sub SetEditorChanged(ByVal source As Object, ByVal value As Boolean)
        DirectCast(source, DataSources.NewLookEndOfDayForm).Changed = value
    End Sub

    ''' <summary>
    ''' The value comes from the editor's GetDayIndexBase, not from counting editors.
    ''' </summary>
    Friend Shared Function GetEditorCount(ByVal source As Object) As Integer
        Return DirectCast(source, DataSources.NewLookEndOfDayForm).GetDayIndexBase()
    End Function

    ' Whether the day is confirmed: the undo line of SetUndoRedoState tests Not CanEditDay where
    ' its twin redo line tests Not IsDayConfirmed for the same day.
    Friend Shared Function CanEditDay(ByVal source As Object, ByVal dayIndex As Integer) As Boolean
        Return DirectCast(source, DataSources.NewLookEndOfDayForm).IsDayConfirmed(dayIndex)
    End Function

    ''' <summary>
    ''' Returns the editor's IsDayConfirmedByIndex for the given index.
    ''' </summary>
    Friend Shared Function IsColumnValid(ByVal source As Object, ByVal dayIndex As Integer) As Boolean
        Return DirectCast(source, DataSources.NewLookEndOfDayForm).IsDayConfirmedByIndex(dayIndex)
    End Function

    ''' <summary>
    ''' Returns the editor's IsDayLocked for the given index.
    ''' </summary>
    Friend Shared Function HasEditorFlag(ByVal source As Object, ByVal dayIndex As Integer) As Boolean
        Return DirectCast(source, DataSources.NewLookEndOfDayForm).IsDayLocked(dayIndex)
    End Function

    ''' <summary>
    ''' Confirmation is checked for one department on the given day rather than for the whole day.
    ''' </summary>
    Friend Shared Function CheckColumnValue(ByVal source As Object, ByVal dayIndex As Integer, ByVal department As String) As Boolean
        Return DirectCast(source, DataSources.NewLookEndOfDayForm).IsDayConfirmedForDepartment(dayIndex, department)
    End Function

    ''' <summary>
    ''' True when the day at dayIndex from the timesheet's start date is confirmed.
    ''' </summary>
    Friend Shared Function IsDayConfirmed(ByVal timesheet As Object, ByVal dayIndex As Integer) As Boolean
        ' Casting once keeps StartDate and Days read from the same timesheet.
        Dim sheet As ObsaTo.Core.Timesheet = DirectCast(timesheet, ObsaTo.Core.Timesheet)
        ' The day is located by date: with start date D and dayIndex 2 the entry keyed by D plus
        ' two days is read, and dayIndex 0 is the start date itself. A negative index reaches back
        ' before the start date.
        Return sheet.Days(sheet.StartDate.AddDays(dayIndex)).IsConfirmed
    End Function

    ''' <summary>
    ''' Single-date overload: the clock times are converted against a week start date.
    ''' </summary>
    Friend Shared Function ConvertClockTimesForPrinting(ByVal clockTimes As Object, ByVal weekStartDate As Date) As Object
        Return ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(DirectCast(clockTimes, ObsaTo.Core.ClockTimes), weekStartDate)
    End Function

    ''' <summary>
    ''' Range overload: fromDate and toDate bound the clock times converted.
    ''' </summary>
    Friend Shared Function ConvertClockTimesForPrinting(ByVal clockTimes As Object, ByVal fromDate As Date, ByVal toDate As Date) As Object
        Return ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(DirectCast(clockTimes, ObsaTo.Core.ClockTimes), fromDate, toDate)
    End Function

    Friend Shared Function ConvertGlobalToParallelSettings(ByVal settings As Object) As Object
        Return ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(DirectCast(settings, clGlobalSettings))
    End Function

    ''' <summary>
    ''' Converts an old-format pay group to the new PayGroup type; ConvertPayGroupToLegacyFormat
    ''' below goes the other way.
    ''' </summary>
    Friend Shared Function ConvertLegacyPayGroup(ByVal payGroup As Object) As Object
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(DirectCast(payGroup, clGroups.clPayGroup))
    End Function

    Friend Shared Function ConvertPayGroupToLegacyFormat(ByVal payGroup As Object) As Object
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupFormat(DirectCast(payGroup, ObsaTo.Core.PayGroup))
    End Function

    ''' <summary>
    ''' Any ICollection is accepted, so arrays, lists and dictionary key collections all work; a
    ''' non-collection throws InvalidCastException.
    ''' </summary>
    Friend Shared Function CountCalcs(ByVal calcs As Object) As Integer
        Return DirectCast(calcs, ICollection).Count
    End Function

    ''' <summary>
    ''' Same count as CountCalcs, applied to the collated row keys.
    ''' </summary>
    Friend Shared Function CountCollatedRows(ByVal keys As Object) As Integer
        Return DirectCast(keys, ICollection).Count
    End Function

    Friend Shared Function CountColumns(ByVal columns As Object) As Integer
        Return DirectCast(columns, ICollection).Count
    End Function

    ''' <summary>
    ''' Finds the position of the staff member's shift within one day by staff code.
    ''' </summary>
    Friend Shared Function FindShiftIndex(ByVal day As Object, ByVal staffCode As String) As Integer
        Return TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(DirectCast(day, ObsaTo.Core.Timesheet.Day), staffCode)
    End Function

    Friend Shared Function GetCalcButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).npbCalc
    End Function

    Friend Shared Function GetColumnNameOrAlias(ByVal column As Object) As String
        Return DirectCast(column, clGroups.clColumn).NameOrAlias()
    End Function

    ''' <summary>
    ''' Computes later minus earlier. With later 10:00 and earlier 08:30 the result is 1 hour 30
    ''' minutes; with the arguments swapped it is minus 1 hour 30 minutes.
    ''' </summary>
    Friend Shared Function GetDateDifference(ByVal later As Date, ByVal earlier As Date) As TimeSpan
        Return later.Subtract(earlier)
    End Function

    ''' <summary>
    ''' Total minutes for the day, including role minutes, read from the collated row's day.
    ''' </summary>
    Friend Shared Function GetDayTotalMinutes(ByVal day As Object) As Integer
        Return DirectCast(day, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow.Day).TotalMinutesInclRoles
    End Function

    ''' <summary>
    ''' Fixed highlight colour; every caller gets the same yellow.
    ''' </summary>
    Friend Shared Function GetHighlightColour() As Color
        Return Color.Yellow
    End Function

    ''' <summary>
    ''' staff must be clStaff and payGroup clGroups.clPayGroup; the staff code is passed alongside
    ''' both.
    ''' </summary>
    Friend Shared Function GetPayGroupForStaff(ByVal staff As Object, ByVal staffCode As String, ByVal payGroup As Object) As Object
        Return _comodMain.GetPayGroup(DirectCast(staff, clStaff), staffCode, DirectCast(payGroup, clGroups.clPayGroup))
    End Function

    Friend Shared Function GetPayHourPartCount(ByVal parts As Object) As Integer
        Return DirectCast(parts, ICollection).Count
    End Function

    ''' <summary>
    ''' The enum member's name text from ToString, for example its identifier as written, is
    ''' adjusted for the dropdown before being returned.
    ''' </summary>
    Friend Shared Function GetPayrollFormatName(ByVal payrollFormat As modEnums.enmPayrollFormat) As String
        Return _comodMain.FixGarvidexPayrollFormatNameForDropdown(payrollFormat.ToString())
    End Function

    Friend Shared Function GetPublicHolidayCount(ByVal holidays As Object) As Integer
        Return DirectCast(holidays, ICollection).Count
    End Function

    ''' <summary>
    ''' Returns the row's split minutes for one column as a Single, so fractional minutes are kept.
    ''' </summary>
    Friend Shared Function GetSplitMinutesForColumn(ByVal row As Object, ByVal columnIndex As Integer) As Single
        Return DirectCast(row, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow).GetSplitColumnMinutes(columnIndex)
    End Function

    ''' <summary>
    ''' Clears the row's pay minutes in place on the object passed in.
    ''' </summary>
    Friend Shared Sub ResetRowPayMinutes(ByVal row As Object)
        DirectCast(row, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow).ClearPayMinutes()
    End Sub

    ''' <summary>
    ''' ShowToolbarAction subscribes handler to the print form's PrintRequested event and
    ''' HideToolbarAction unsubscribes it. The handler removed must match the one added (same method
    ''' and target), or it stays subscribed and keeps firing.
    ''' </summary>
    Friend Shared Sub ShowToolbarAction(ByVal printForm As Object, ByVal handler As DepartmentPrinting.PrintOptionsForm.PrintRequestedHandler)
        AddHandler DirectCast(printForm, DepartmentPrinting.PrintOptionsForm).PrintRequested, handler
    End Sub

    Friend Shared Sub HideToolbarAction(ByVal printForm As Object, ByVal handler As DepartmentPrinting.PrintOptionsForm.PrintRequestedHandler)
        RemoveHandler DirectCast(printForm, DepartmentPrinting.PrintOptionsForm).PrintRequested, handler
    End Sub

    ''' <summary>
    ''' Shows the waiting image on the overlay; HideWorkspace clears it again, so the two are called
    ''' as a pair around long work.
    ''' </summary>
    Friend Shared Sub ShowWorkspace(ByVal overlay As Object)
        DirectCast(overlay, AppSettings.ControlHelpers.WaitingOverlay).ShowWaitingImage()
    End Sub

    Friend Shared Sub HideWorkspace(ByVal overlay As Object)
        DirectCast(overlay, AppSettings.ControlHelpers.WaitingOverlay).ClearImage()
    End Sub

    Friend Shared Function IsStaffEntryTerminated(ByVal entry As Object) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsEntryTerminated(entry)
    End Function

    ''' <summary>
    ''' siteCode goes through CStr, and the result is whether the roster bridge supports that code.
    ''' </summary>
    Friend Shared Function IsValidTextInput(ByVal siteCode As Object) As Boolean
        Return RosterSerialisation.RosterBridge.IsSupported(CStr(siteCode))
    End Function

    ''' <summary>
    ''' Gets the timesheet for periodDate. emptyOnFailure is passed through as given.
    ''' </summary>
    Friend Shared Function OpenTimesheetWindow(ByVal form As Object, ByVal periodDate As Date, ByVal emptyOnFailure As Boolean) As Object
        Return App.RosterHelpers.GetTimesheetForDate(DirectCast(form, Form), periodDate, emptyOnFailure)
    End Function

    ''' <summary>
    ''' Fetches the submitted timesheet for printing for periodDate with the same form and failure
    ''' flag.
    ''' </summary>
    Friend Shared Function OpenTimesheetForWeek(ByVal form As Object, ByVal periodDate As Date, ByVal emptyOnFailure As Boolean) As Object
        Return App.RosterHelpers.GetSubmittedForPrinting(DirectCast(form, Form), periodDate, emptyOnFailure)
    End Function

    ''' <summary>
    ''' CDate parses strings using the current culture and throws InvalidCastException for text it
    ''' cannot read as a date.
    ''' </summary>
    Friend Shared Function ParseStringToDate(ByVal text As Object) As Date
        Return CDate(text)
    End Function

    ''' <summary>
    ''' True when the pay group's NoPubHols method reports it.
    ''' </summary>
    Friend Shared Function PayGroupHasNoPublicHolidays(ByVal payGroup As Object) As Boolean
        Return DirectCast(payGroup, clGroups.clPayGroup).NoPubHols()
    End Function

    ''' <summary>
    ''' IList.RemoveAt throws ArgumentOutOfRangeException outside 0 to Count minus 1, and each
    ''' removal shifts later items down one place, so removing several shifts must run from the
    ''' highest index down.
    ''' </summary>
    Friend Shared Sub RemoveShiftAt(ByVal shifts As Object, ByVal index As Integer)
        DirectCast(shifts, IList).RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Clears the undo/redo history held by the supplied object.
    ''' </summary>
    Friend Shared Sub ResetUndoRedo(ByVal undoRedo As Object)
        DirectCast(undoRedo, clsUndoRedo).Reset()
    End Sub

    ''' <summary>
    ''' Saves the timesheet and staff: both the original and the edited timesheet go through,
    ''' submitted stays Object, and the four Booleans a to d go through in that order.
    ''' </summary>
    Friend Shared Sub RunSubmitWorkflow(ByVal form As Object, ByVal settings As Object, ByVal startDate As Date, ByVal submitted As Object, ByVal originalTimesheet As Object, ByVal timesheet As Object, ByVal a As Boolean, ByVal b As Boolean, ByVal c As Boolean, ByVal d As Boolean)
        PayrollExport.PayrollExporter.SaveTimesheetAndStaff(DirectCast(form, Form), DirectCast(settings, clGarviDexSettings), startDate, submitted, DirectCast(originalTimesheet, ObsaTo.Core.Timesheet), DirectCast(timesheet, ObsaTo.Core.Timesheet), a, b, c, d)
    End Sub

    ''' <summary>
    ''' Both site and staff codes are converted with CStr before the first department name is looked
    ''' up.
    ''' </summary>
    Friend Shared Function GetStaffFirstDepartment(ByVal siteCode As Object, ByVal staffCode As Object) As Object
        Return RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(CStr(siteCode), CStr(staffCode))
    End Function

    ''' <summary>
    ''' Imports the timesheet for the given key; key and authToken are converted with CStr before
    ''' the call.
    ''' </summary>
    Friend Shared Sub RunTimesheetCheck(ByVal form As Object, ByVal key As Object, ByVal timesheet As Object, ByVal authToken As Object)
        RosterSync.RosterUploader.ImportTimesheet(DirectCast(form, Form), CStr(key), DirectCast(timesheet, ObsaTo.Core.Timesheet), CStr(authToken))
    End Sub

    Friend Shared Sub SelectAllText(ByVal mainForm As Object)
        DirectCast(mainForm, frmNewLookMain).AutomaticallySelectAll()
    End Sub

    ''' <summary>
    ''' Assigns through frmNewLookMain's default indexed property, with forceShow as the index and
    ''' value as the value stored.
    ''' </summary>
    Friend Shared Sub SetMainFormOption(ByVal mainForm As Object, ByVal forceShow As Boolean, ByVal value As Boolean)
        DirectCast(mainForm, frmNewLookMain)(forceShow) = value
    End Sub

    Friend Shared Sub ShowOptionsBar(ByVal mainForm As Object, ByVal showBar As Boolean, ByVal forceShow As Boolean)
        DirectCast(mainForm, frmNewLookMain).ShowCboOptions(showBar, forceShow)
    End Sub

    ''' <summary>
    ''' Unlike an inline If, both whenTrue and whenFalse are evaluated by the caller before this
    ''' runs, so side effects of both arguments always happen.
    ''' </summary>
    Friend Shared Function SelectByCondition(ByVal condition As Boolean, ByVal whenTrue As Object, ByVal whenFalse As Object) As Object
        Return If(condition, whenTrue, whenFalse)
    End Function

    ''' <summary>
    ''' The forReportOnly flag is passed along with the staff record and code when deciding whether
    ''' the staff member appears on the timesheet.
    ''' </summary>
    Friend Shared Function ShouldShowOnTimesheet(ByVal staff As Object, ByVal staffCode As String, ByVal forReportOnly As Boolean) As Boolean
        Return _comodMain.ShowOnTimesheet(DirectCast(staff, clStaff), staffCode, forReportOnly)
    End Function

    ''' <summary>
    ''' Modal display; owner must implement IWin32Window, which every Form does, and the
    ''' DialogResult is returned to the caller.
    ''' </summary>
    Friend Shared Function ShowDialogWithOwner(ByVal form As Object, ByVal owner As Object) As DialogResult
        Return DirectCast(form, Form).ShowDialog(DirectCast(owner, IWin32Window))
    End Function

    ''' <summary>
    ''' text and caption are converted with CStr and shown through the application's own message box
    ''' module.
    ''' </summary>
    Friend Shared Function ShowMessageWithButtons(ByVal owner As Object, ByVal text As Object, ByVal caption As Object, ByVal buttons As MessageBoxButtons) As DialogResult
        Return MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons)
    End Function

    ''' <summary>
    ''' Same as ShowMessageWithButtons with an icon added.
    ''' </summary>
    Friend Shared Function ShowMessageWithIcon(ByVal owner As Object, ByVal text As Object, ByVal caption As Object, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Return MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon)
    End Function

    ''' <summary>
    ''' Saves local options through the main form's shared SaveLocalOptions for the form passed in.
    ''' </summary>
    Friend Shared Sub WriteLocalOptions(ByVal form As Object)
        Global.WelroDex.frmNewLookMain.SaveLocalOptions(form)
    End Sub

    Friend Shared Function CompareStrings(ByVal a As Object, ByVal b As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(a, b, textCompare)
    End Function

    ''' <summary>
    ''' Although named for a combo, these setters cast to ButtonListPanel: the flag sets wrapping,
    ''' the integer sets the gap size, the string sets the search text and the Single sets the font
    ''' size.
    ''' </summary>
    Friend Shared Sub SetComboFlag(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ClientControls.ButtonListPanel).SetAllowWrap(value)
    End Sub

    Friend Shared Sub SetComboValue(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SetGapSize(value)
    End Sub

    Friend Shared Sub SetComboText(ByVal target As Object, ByVal value As String)
        DirectCast(target, ClientControls.ButtonListPanel).SetSearchText(value)
    End Sub

    Friend Shared Sub SetComboScale(ByVal target As Object, ByVal value As Single)
        DirectCast(target, ClientControls.ButtonListPanel).SetFontSize(value)
    End Sub
End Class
End Namespace
