' Holds the form's cleanup, a large set of shared one-line helpers and the setup of the staff
' combo. Most helpers take and return Object and do one of two things: they forward to a shared
' member of another module and pass back its result unchanged, or they cast the argument to a
' concrete type (this form, a typed list, a DataTable, a control) and read or set one member. A
' wrong argument type therefore raises InvalidCastException at the cast. LoadStaffList builds an
' empty two-column table, names its columns through GetResourceText, and binds it to cmbStaffList
' while IsLoaded is held True.
Imports C1.C1Zip

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ClockOnRoleReport
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' repeats chkBookedLeave, cmbStaffList, Label4, chkDepts, butToXL, chkCombineRoleandDept, tmrLoad in ClockOnRoleReport.2.vb
#If False Then
    ''' <summary>
    ''' Everything up to #End If sits under #If False, so none of these declarations is compiled,
    ''' and the code below uses the short control names instead.
    ''' </summary>
    Friend WithEvents BookedLeaveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StaffListComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents StaffLabel As System.Windows.Forms.Label
    Friend WithEvents DepartmentsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExportToExcelButton As System.Windows.Forms.Button
    Friend WithEvents CombineRoleAndDepartmentCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LoadTimer As System.Windows.Forms.Timer
#End If

    Private _reportType As eReportType

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose. When called from the finalizer,
            ' disposing is False and other managed objects may already be finalized, so they must
            ' not be touched. components stays Nothing when no designer component needed a
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base form still releases its window handle and controls even
            ' when components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the message for a numeric id as Object, and LoadStaffList passes it through CStr to
    ''' name its table columns. Like the forwarding helpers after it, it adds no logic of its own,
    ''' so any checks or conversions happen in the target member.
    ''' </summary>
    Friend Shared Function GetResourceText(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub ClearStringList(ByVal list As Object)
        Global.WelroDex.frmMultiSiteTimeSheets.ClearStringList(list)
    End Sub

    Friend Shared Function CompareDates(ByVal first As Date, ByVal second As Date) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
    End Function

    Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    Friend Shared Function ContainsText(ByVal text As Object, ByVal search As Object) As Boolean
        Return Global.WelroDex.clsSiteFiles.ContainsText(text, search)
    End Function

    Friend Shared Function ConvertStaffForPrinting(ByVal staffList As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertStaffForPrinting(staffList)
    End Function

    Friend Shared Function ConvertToText(ByVal value As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertToText(value)
    End Function

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Shared Function GetCurrentTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function GetListCount(ByVal list As Object) As Integer
        Return Global.App.RosterHelpers.GetListCount(list)
    End Function

    Friend Shared Function GetPickerDate(ByVal a As Object) As Date
        Return Global.WelroDex.frmNewLookSettingsRoster.GetPickerDate(a)
    End Function

    Friend Shared Function GetSplitCount(ByVal splits As Object) As Integer
        Return Global.App.RosterHelpers.GetSplitCount(splits)
    End Function

    Friend Shared Function GetTableRows(ByVal table As Object) As Object
        Return Global.WelroDex.clsSiteFiles.GetTableRows(table)
    End Function

    Friend Shared Function GetTimeHour(ByVal time As Object) As Integer
        Return Global.WelroDex.clsSiteFiles.GetTimeHour(time)
    End Function

    Friend Shared Function GetTimeMinute(ByVal time As Object) As Integer
        Return Global.WelroDex.clsSiteFiles.GetTimeMinute(time)
    End Function

    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    Friend Shared Function ParseDate(ByVal a As Object) As Date
        Return Global.RosterPrinting2.RosterPrintHelper.ParseDate(a)
    End Function

    Friend Shared Function SplitText(ByVal text As Object, ByVal separators As Object) As Object
        Return Global.WelroDex.Xero.modXero.SplitText(text, separators)
    End Function

    ''' <summary>
    ''' Like each control accessor below, it casts target to this form and returns the control as
    ''' Object. Any other type gives InvalidCastException, and Nothing passes the cast but then
    ''' fails with NullReferenceException on the member access.
    ''' </summary>
    Friend Shared Function GetBookedLeaveCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockOnRoleReport).chkBookedLeave
    End Function

    ''' <summary>
    ''' Count of the typed list. The argument must be exactly that List type, not just any
    ''' collection.
    ''' </summary>
    Friend Shared Function GetClockCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clClockTimes.clClock)).Count
    End Function

    Friend Shared Function GetCombineRoleDeptCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockOnRoleReport).chkCombineRoleandDept
    End Function

    Friend Shared Function GetDayTotalMinutes(ByVal target As Object) As Integer
        Return DirectCast(target, clSubmitted.clDay).TotalMinutes
    End Function

    Friend Shared Function GetDeptsCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockOnRoleReport).chkDepts
    End Function

    Friend Shared Function GetExpSiteCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockOnRoleReport).chkExpSite
    End Function

    Friend Shared Function GetLeaveDateCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clsLeaveDates.clsLeaveDate)).Count
    End Function

    Friend Shared Function GetPaidSplitCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clSubmitted.clPaidSplit)).Count
    End Function

    Friend Shared Function GetShowClockCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockOnRoleReport).chkShowClock
    End Function

    Friend Shared Function GetShowPaidCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockOnRoleReport).ChkShowPaid
    End Function

    Friend Shared Function GetShowRosterCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockOnRoleReport).chkShowRoster
    End Function

    Friend Shared Function GetStaffItemCode(ByVal target As Object) As Object
        Return DirectCast(target, ObsaTo.Core.StaffListItem).Code
    End Function

    Friend Shared Function GetStaffListCombo(ByVal target As Object) As Object
        Return DirectCast(target, ClockOnRoleReport).cmbStaffList
    End Function

    Friend Shared Function GetStaffListCount(ByVal target As Object) As Integer
        Return DirectCast(target, ObsaTo.Core.APICustomMongoList(Of ObsaTo.Core.StaffListItem)).Count
    End Function

    ''' <summary>
    ''' ListControl covers both ComboBox and ListBox. value must be a String or Nothing, because
    ''' DirectCast does no conversion, so a number passed here throws instead of being turned into
    ''' text.
    ''' </summary>
    Friend Shared Sub SetDisplayMember(ByVal target As Object, ByVal value As Object)
        DirectCast(target, ListControl).DisplayMember = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' -1 clears the selection. Any other value must lie between 0 and the item count minus one, or
    ''' the combo throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Sub SetSelectedIndex(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ComboBox).SelectedIndex = value
    End Sub

    Friend Shared Sub SetGridDataSource(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmStaffEdit_API.SetGridDataSource(target, value)
    End Sub

    ''' <summary>
    ''' DateAdd keeps the result a valid date. Adding one Month to the 31st of a month lands on the
    ''' 30th when the next month has only 30 days.
    ''' </summary>
    Friend Shared Function AddDateInterval(ByVal interval As DateInterval, ByVal number As Double, ByVal value As Date) As Date
        Return DateAdd(interval, number, value)
    End Function

    ''' <summary>
    ''' textCompare is False unless passed, and is handed to CompareStrings as its third argument.
    ''' </summary>
    Friend Shared Function CompareTextValues(ByVal left As Object, ByVal right As Object, Optional ByVal textCompare As Boolean = False) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    ''' <summary>
    ''' Uses clTime's own ToString for the text form. A Nothing time throws NullReferenceException.
    ''' </summary>
    Friend Shared Function FormatTime(ByVal time As Object) As Object
        Return DirectCast(time, Global.WelroDex.clTime).ToString()
    End Function

    ''' <summary>
    ''' Strings.Left returns the whole text when length exceeds it and throws ArgumentException for
    ''' a negative length. Left("Monday", 3) gives "Mon".
    ''' </summary>
    Friend Shared Function GetLeftText(ByVal text As Object, ByVal length As Integer) As Object
        Return Strings.Left(CStr(text), length)
    End Function

    Friend Shared Function ConvertRosterForPrinting(ByVal startDate As Date, ByVal roster As Object) As Object
        Return Global.WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(startDate, DirectCast(roster, ObsaTo.Core.Roster))
    End Function

    ''' <summary>
    ''' String.EndsWith with one argument compares case-sensitively under the current culture, so
    ''' "ROLE" does not end with "le".
    ''' </summary>
    Friend Shared Function EndsWithText(ByVal text As Object, ByVal suffix As Object) As Boolean
        Return CStr(text).EndsWith(CStr(suffix))
    End Function

    Friend Shared Function GetLeaveDate(ByVal leaveDate As Object) As Date
        Return DirectCast(leaveDate, Global.WelroDex.clsLeaveDates.clsLeaveDate).getDateOfLeave
    End Function

    ''' <summary>
    ''' Add fills columns in order from the array and returns the new row, already attached to the
    ''' table. An array longer than the column count throws ArgumentException.
    ''' </summary>
    Friend Shared Function AddDataRow(ByVal rows As Object, ByVal values As Object) As Object
        Return DirectCast(rows, DataRowCollection).Add(DirectCast(values, Object()))
    End Function

    Friend Shared Function GetLeaveStaffCode(ByVal leaveDate As Object) As Object
        Return DirectCast(leaveDate, Global.WelroDex.clsLeaveDates.clsLeaveDate).getStaffCode
    End Function

    ''' <summary>
    ''' The site name is converted with CStr before the lookup, so non-string names are turned into
    ''' text first.
    ''' </summary>
    Friend Shared Function GetSiteIndex(ByVal access As Object, ByVal siteName As Object) As Integer
        Return DirectCast(access, Global.WelroDex.clAccess).IndexOfSite(CStr(siteName))
    End Function

    Friend Shared Function GetStartDatePicker(ByVal frm As Object) As Object
        Return DirectCast(frm, ClockOnRoleReport).dtpStartDate
    End Function

    Friend Shared Function GetEndDatePicker(ByVal frm As Object) As Object
        Return DirectCast(frm, ClockOnRoleReport).dtpEndDate
    End Function

    ''' <summary>
    ''' The new row has the table's columns but is not in Rows until it is added, for example with
    ''' AddDataRow.
    ''' </summary>
    Friend Shared Function CreateDataRow(ByVal table As Object) As Object
        Return DirectCast(table, DataTable).NewRow()
    End Function

    ''' <summary>
    ''' The column is looked up by name. A name the table lacks throws ArgumentException.
    ''' </summary>
    Friend Shared Sub SetDataRowField(ByVal row As Object, ByVal column As Object, ByVal value As Object)
        DirectCast(row, DataRow)(CStr(column)) = value
    End Sub

    ''' <summary>
    ''' filter uses DataColumn expression syntax such as "Code = 'A1'", and sort takes a column list
    ''' such as "Name ASC". An empty filter selects every row. The result is a DataRow array in sort
    ''' order.
    ''' </summary>
    Friend Shared Function SelectTableRows(ByVal table As Object, ByVal filter As Object, ByVal sort As Object) As Object
        Return DirectCast(table, DataTable).Select(CStr(filter), CStr(sort))
    End Function

    ''' <summary>
    ''' Sorts in place with the default string comparer, which follows the current culture.
    ''' </summary>
    Friend Shared Sub SortStringList(ByVal list As Object)
        DirectCast(list, List(Of String)).Sort()
    End Sub

    ''' <summary>
    ''' Later splits move down one place, so after removing index 2 the old index 3 becomes index 2.
    ''' </summary>
    Friend Shared Sub RemoveSplitAt(ByVal splits As Object, ByVal index As Integer)
        DirectCast(splits, List(Of clRoster.clSplit)).RemoveAt(index)
    End Sub

    ''' <summary>Nothing counts as empty, as with VB's = "" comparison.</summary>
    Friend Shared Function IsEmptyText(ByVal text As Object) As Boolean
        Return String.IsNullOrEmpty(CStr(text))
    End Function

    ''' <summary>
    ''' The leading number of a text, as Val reads it: "25" and "25:30" both give 25, a text
    ''' with no leading digits gives 0.
    ''' </summary>
    Friend Shared Function ParseNumber(ByVal text As Object) As Double
        Return Conversion.Val(CStr(text))
    End Function

    ''' <summary>
    ''' DateDiff counts interval boundaries crossed, not elapsed spans. From the last day of one
    ''' year to the first day of the next it gives 1 for Year, and dayOfWeek decides where a week
    ''' starts for week intervals.
    ''' </summary>
    Friend Shared Function GetDateDifference(ByVal interval As DateInterval, ByVal first As Date, ByVal second As Date, ByVal dayOfWeek As FirstDayOfWeek, ByVal weekOfYear As FirstWeekOfYear) As Long
        Return DateDiff(interval, first, second, dayOfWeek, weekOfYear)
    End Function

    Friend Shared Function GetLeaveMinutes(ByVal leaveDate As Object) As Integer
        Return DirectCast(leaveDate, Global.WelroDex.clsLeaveDates.clsLeaveDate).getMinutes
    End Function

    Friend Shared Function GetLeaveShiftData(ByVal leaveDate As Object) As Object
        Return DirectCast(leaveDate, Global.WelroDex.clsLeaveDates.clsLeaveDate).getLeaveShiftStruct
    End Function

    ''' <summary>
    ''' Replace returns only the text from position start onward. Replace("abcabc", "a", "x", 3)
    ''' gives "cxbc". A count of -1 replaces every match, and compare picks binary or text matching.
    ''' </summary>
    Friend Shared Function ReplaceText(ByVal text As Object, ByVal oldValue As Object, ByVal newValue As Object, ByVal start As Integer, ByVal count As Integer, ByVal compare As CompareMethod) As Object
        Return Replace(CStr(text), CStr(oldValue), CStr(newValue), start, count, compare)
    End Function

    Friend Shared Function IsLeaveBookingEnabled() As Boolean
        Return _comodMain.gLeaveBookingEnabled()
    End Function

    ''' <summary>
    ''' Binds the staff combo to an empty table with the code and name columns, selecting no one.
    ''' RefreshInfo adds each site's staff to that table.
    ''' </summary>
    Public Sub LoadStaffList()
        Dim staffTable As New DataTable
        ' Column 0 becomes the ValueMember and column 1 the DisplayMember below, so the order of
        ' these two Adds decides which column the combo shows and which it returns as the value.
        staffTable.Columns.Add(CStr(GetResourceText(245602)))
        staffTable.Columns.Add(CStr(GetResourceText(29224)))
        ' Binding the table and setting SelectedIndex raise the combo's change events. IsLoaded is
        ' held True while they fire and is reset afterwards only if it was False on entry, so a
        ' call made after the form has loaded leaves it True.
        Dim wasLoading As Boolean = Not IsLoaded
        IsLoaded = True
        Try
            cmbStaffList.DataSource = staffTable
            cmbStaffList.DisplayMember = staffTable.Columns(1).ColumnName
            cmbStaffList.ValueMember = staffTable.Columns(0).ColumnName
            ' Binding a data source can select the first row once rows exist. Setting -1 makes
            ' sure the combo starts with no staff member chosen.
            cmbStaffList.SelectedIndex = -1
        Finally
            ' Runs in Finally so IsLoaded is restored even when the binding throws.
            If wasLoading Then IsLoaded = False
        End Try
    End Sub
End Class
End Namespace
