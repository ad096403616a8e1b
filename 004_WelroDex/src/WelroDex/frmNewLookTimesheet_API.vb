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

    Friend Shared Function LookupByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function CheckSystemEngineer(ByVal access As Object) As Boolean
        Return Global.CompilerShims.RosterHelpers.CheckSystemEngineer(access)
    End Function

    Friend Shared Function CompareDates(ByVal first As Date, ByVal second As Date) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
    End Function

    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    Friend Shared Function ConvertToDate(ByVal value As Object) As Date
        Return Global.WelroDex.frmSMSSend.ConvertToDate(value)
    End Function

    Friend Shared Function CountStaffEntries(ByVal entries As Object) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CountStaffEntries(entries)
    End Function

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Shared Function GetBaseTimesheet(ByVal form As Object, ByVal UseRosterIfTimesheetDoesntExist As Boolean, ByVal node As Object, ByVal IsWeekly As Boolean, ByVal WeekStartDate As Date, ByVal group As Object, ByVal ReEnableControlsOnSuccess As Boolean, ByVal SwitchBack As Boolean) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetBaseTimesheet(form, UseRosterIfTimesheetDoesntExist, node, IsWeekly, WeekStartDate, group, ReEnableControlsOnSuccess, SwitchBack)
    End Function

    Friend Shared Function GetCellTag(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetCellTag(a)
    End Function

    Friend Shared Function GetGridRows(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetGridRows(a)
    End Function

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

    Friend Shared Function GetAdjustmentsButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).nbtAdjustments
    End Function

    Friend Shared Function GetButtonText(ByVal target As Object) As Object
        Return DirectCast(target, ButtonBase).Text
    End Function

    Friend Shared Function GetCalcPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).pnlCalc
    End Function

    Friend Shared Function GetCellEventColumnIndex(ByVal target As Object) As Integer
        Return DirectCast(target, DataGridViewCellEventArgs).ColumnIndex
    End Function

    Friend Shared Function GetCellEventRowIndex(ByVal target As Object) As Integer
        Return DirectCast(target, DataGridViewCellEventArgs).RowIndex
    End Function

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

    Friend Shared Function GetRosterItemCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ObsaTo.Core.RosterListItem)).Count
    End Function

    Friend Shared Function GetRosterItemStartDate(ByVal target As Object) As Date
        Return DirectCast(target, ObsaTo.Core.RosterListItem).StartDate
    End Function

    Friend Shared Function GetScrDays(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookTimesheet_API).scrDays
    End Function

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

    Friend Shared Sub SetEnabled(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Control).Enabled = value
    End Sub

    Friend Shared Sub SetGridReadOnly(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, DataGridView).ReadOnly = value
    End Sub

    Friend Shared Sub SetProgressValue(ByVal target As Object, ByVal value As Integer)
        Global.WelroDex.frmImportStaff_API.SetProgressValue(target, value)
    End Sub

    Friend Shared Function GetDayListCount(ByVal target As Object) As Integer
        Return DirectCast(target, ObsaTo.Core.Timesheet.DayList).Count
    End Function

    Friend Shared Function GetRowCount(ByVal target As Object) As Integer
        Return DirectCast(target, DataGridView).RowCount
    End Function

    Friend Shared Function GetSelectedIndex(ByVal target As Object) As Integer
        Return DirectCast(target, ClientControls.ButtonListPanel).SelectedIndex
    End Function

    Friend Shared Sub SetSelectedIndex(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SelectedIndex = value
    End Sub

    Friend Shared Function CheckIsAdmin(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsAdmin()
    End Function

    Friend Shared Function CompareTextValues(ByVal left As Object, ByVal right As Object, Optional ByVal textCompare As Boolean = False) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Shared Function ConcatTwoStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function GetDayAtDate(ByVal days As Object, ByVal day As Date) As Object
        Return DirectCast(days, ObsaTo.Core.Timesheet.DayList)(day)
    End Function

    Friend Shared Function GetRebrandMagentaColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
    End Function

    Friend Shared Function ConvertStaffListForPrinting(ByVal staffList As Object) As Object
        Return Global.WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(DirectCast(staffList, ObsaTo.Core.StaffList))
    End Function

    Friend Shared Function LoadFortnightlyTimesheet(ByVal garviDex As Object, ByVal startDate As Date, ByVal endDate As Date) As Boolean
        Return Global.WelroDex._comodMain.FortnightlyTimesheetFromDates(DirectCast(garviDex, Global.WelroDex.clGarviDexSettings), startDate, endDate)
    End Function

    Friend Shared Function IsRebrandDarkMode() As Boolean
        Return Global.WelroDex._comodMain.UseRebrandDarkMode()
    End Function
End Class
End Namespace
