' Holds shared helpers for the multi-site timesheet report form, along with the form's view-mode
' enum, its hidden layout boxes, a print flag and its column names. Nearly every helper takes
' loosely typed Object arguments and converts them with DirectCast or CStr. It then forwards to a
' single member or library call and hands back the result, often as Object again, so callers can
' hold values without naming their types. A few helpers form pairs that callers must chain.
' GetRowEnumerator feeds GetCurrentItem, GetIncludeIncompleteTSCheck and its siblings feed
' GetCheckBoxChecked, and GetDefaultView feeds SetSortExpression.
Namespace WelroDex
Partial Public Class frmRGMultiSiteTimeSheet
    Inherits frmRGBaseReport

    Friend Shared Function GetSiteGlobalSettings(siteFiles As Object) As Object
        ' DirectCast needs the argument to be a clsSiteFiles or a type derived from it. Any other
        ' type raises InvalidCastException. Nothing passes the cast and then raises
        ' NullReferenceException on the member call. The same applies to every DirectCast helper
        ' below.
        Return DirectCast(siteFiles, clsSiteFiles).Site_GlobalSettings_V1()
    End Function

    Friend Shared Function CountSiteLists(siteLists As Object) As Integer
        ' Returns the number of keys, and a SortedList holds each key once. For example, three
        ' site codes give 3, and an empty list gives 0.
        Return DirectCast(siteLists, SortedList(Of String, List(Of String))).Count
    End Function

    Friend Shared Function CountSiteFiles(siteFilesList As Object) As Integer
        Return DirectCast(siteFilesList, SortedList(Of String, clsSiteFiles)).Count
    End Function

    Friend Shared Function GetSiteStaffList(siteFiles As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).Site_Stafflist()
    End Function

    Friend Shared Function GetSiteCustomisedAward(siteFiles As Object, ownerForm As Object) As Object
        ' The owner form is cast to Form and handed on with the site files, so a value that is not
        ' a Form fails before any award is read.
        Return DirectCast(siteFiles, clsSiteFiles).Site_CustomisedAward(DirectCast(ownerForm, Form))
    End Function

    Friend Shared Function GetSiteGarviDex(siteFiles As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).Site_GarviDex()
    End Function

    Friend Shared Function UseCustomisedAward(timesheet As Object, award As Object) As Object
        ' Both arguments must already be the core Timesheet and CustomisedAward types. The result
        ' goes back untyped, and the caller must cast it.
        Return _comodMain.UseCustomisedAwardFromTimesheetOrServer(DirectCast(timesheet, ObsaTo.Core.Timesheet), DirectCast(award, ObsaTo.Core.CustomisedAward))
    End Function

    Friend Shared Function GetTimesheetStartDate(timesheet As Object) As Date
        Return DirectCast(timesheet, ObsaTo.Core.Timesheet).StartDate
    End Function

    Friend Shared Function GetTimesheetEndDate(timesheet As Object) As Date
        Return DirectCast(timesheet, ObsaTo.Core.Timesheet).EndDate
    End Function

    Friend Shared Function CountDays(days As Object) As Integer
        ' Counts the entries in the timesheet's day list, which can be 0 for a timesheet with no
        ' days.
        Return DirectCast(days, ObsaTo.Core.Timesheet.DayList).Count
    End Function

    Friend Shared Function CountDeptInfos(deptInfos As Object) As Integer
        Return DirectCast(deptInfos, ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Timesheet.DeptInfo)).Count
    End Function

    Friend Shared Function GetSiteName(siteFiles As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).SiteName()
    End Function

    Friend Shared Function CountShifts(shifts As Object) As Integer
        Return DirectCast(shifts, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Timesheet.Shift)).Count
    End Function

    Friend Shared Function RestrictsDepartments(siteFiles As Object) As Boolean
        Return DirectCast(siteFiles, clsSiteFiles).RestrictDepartments()
    End Function

    Friend Shared Function IsEmployeeInAllowedDepts(siteFiles As Object, staff As Object) As Boolean
        Return DirectCast(siteFiles, clsSiteFiles).EmployeeInAllowedDepts(DirectCast(staff, ObsaTo.Core.StaffListItem))
    End Function

    Friend Shared Function FindStaffIndex(staffList As Object, staffId As Object, IncludeTerminated As Boolean) As Integer
        ' The staff id is cast, not converted, so passing a number instead of a String raises
        ' InvalidCastException. IncludeTerminated is passed through unchanged to the lookup.
        Return StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(DirectCast(staffList, ObsaTo.Core.StaffList), DirectCast(staffId, String), IncludeTerminated)
    End Function

    Friend Shared Function IsUsingStaffFilter(staffSelection As Object) As Boolean
        Return DirectCast(staffSelection, frmRGStaffSelection).UsingStaffFilter
    End Function

    Friend Shared Function GetFilterText(staffSelection As Object) As Object
        Return DirectCast(staffSelection, frmRGStaffSelection).FilterText
    End Function

    Friend Shared Function GetDefaultDepartment(staff As Object, siteId As Object, settings As Object) As Object
        Return StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(DirectCast(staff, ObsaTo.Core.StaffListItem), DirectCast(siteId, String), DirectCast(settings, clGarviDexSettings))
    End Function

    Friend Shared Function CountSplits(splits As Object) As Integer
        Return DirectCast(splits, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Timesheet.Split)).Count
    End Function

    Friend Shared Function GetSplitEnumerator(splits As Object) As Object
        Return DirectCast(splits, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Timesheet.Split)).GetEnumerator()
    End Function

    Friend Shared Function ToLowerText(text As Object) As Object
        ' ToLower with no culture argument follows the current culture. Pairing it with
        ' ContainsText on two lowered strings gives a case-insensitive match.
        Return DirectCast(text, String).ToLower()
    End Function

    Friend Shared Function GetColumnNameOrAlias(column As Object) As Object
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAlias(DirectCast(column, ObsaTo.Core.PayGroup.Column))
    End Function

    Friend Shared Function GetFixedRate(column As Object, award As Object) As Single
        Return AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(DirectCast(column, ObsaTo.Core.PayGroup.Column), DirectCast(award, ObsaTo.Core.CustomisedAward))
    End Function

    Friend Shared Function CountClockTimes(clockTimes As Object) As Integer
        Return DirectCast(clockTimes, List(Of ObsaTo.Core.ClockTimes.ClockTime)).Count
    End Function

    Friend Shared Function IntToText(number As Integer) As Object
        ' CStr formats with the current culture, so 42 gives "42".
        Return CStr(number)
    End Function

    Friend Shared Function IsRadioChecked(radio As Object) As Boolean
        Return DirectCast(radio, RadioButton).Checked
    End Function

    Friend Shared Function IsPayroll() As Boolean
        Return _comodMain.IsPayroll()
    End Function

    Friend Shared Function CountAdjustments(adjustments As Object) As Integer
        Return DirectCast(adjustments, List(Of ObsaTo.Core.Timesheet.Adjustment)).Count
    End Function

    Friend Shared Function FloatToText(number As Single) As Object
        ' Because the current culture supplies the decimal separator, 2.5 can come back as "2.5"
        ' or "2,5". Text built here should not be parsed back under a different culture.
        Return CStr(number)
    End Function

    Friend Shared Function GetDefaultView(table As Object) As Object
        Return DirectCast(table, DataTable).DefaultView
    End Function

    Friend Shared Sub SetSortExpression(view As Object, sortText As Object)
        ' Sorting the view reorders only what the view exposes, while the table's own rows keep
        ' their order. Column names containing spaces, such as "Last Name", go in brackets in the
        ' sort text, for example "[Last Name] ASC".
        DirectCast(view, DataView).Sort = DirectCast(sortText, String)
    End Sub

    ''' <summary>
    ''' The enumerator is positioned before the first row; GetCurrentItem is valid only after
    ''' MoveNext has returned True.
    ''' </summary>
    Friend Shared Function GetRowEnumerator(rows As Object) As Object
        Return DirectCast(rows, DataRowCollection).GetEnumerator()
    End Function

    Friend Shared Function GetCurrentItem(enumerator As Object) As Object
        ' An enumerator from GetRowEnumerator yields DataRow items, returned here as Object.
        Return DirectCast(enumerator, IEnumerator).Current
    End Function

    Friend Shared Function LateIndexGet(target As Object, arguments As Object, argumentNames As Object) As Object
        ' Resolves target(arguments) at run time, for example reading a cell by column name.
        ' Arguments must be an Object array, and argumentNames lists names only for named
        ' arguments.
        Return Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateIndexGet(target, DirectCast(arguments, Object()), DirectCast(argumentNames, String()))
    End Function

    Friend Shared Function IsNumericValue(value As Object) As Boolean
        ' VB IsNumeric accepts numeric types and text that parses as a number. For example, "12.5"
        ' gives True and "abc" gives False.
        Return IsNumeric(value)
    End Function

    Friend Shared Function ConditionalNotEqual(left As Object, right As Object, textCompare As Boolean) As Boolean
        ' Uses VB's <> rules for Object operands. With textCompare True, "Abc" and "abc" count as
        ' equal, so the result is False. Under VB rules Nothing also equals an empty string.
        Return Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectNotEqual(left, right, textCompare)
    End Function

    Friend Shared Function FindColumnIndex(columns As Object, columnName As Object) As Integer
        ' DataColumnCollection.IndexOf returns -1 when no column has that name. Callers should
        ' test for -1 before using the index.
        Return DirectCast(columns, DataColumnCollection).IndexOf(DirectCast(columnName, String))
    End Function

    Friend Shared Function RemoveGridColumn(gridActions As Object, columnName As Object) As Boolean
        Return DirectCast(gridActions, clGRidActions).RemoveColumn(DirectCast(columnName, String))
    End Function

    Friend Shared Function ContainsText(text As Object, searchText As Object) As Boolean
        ' String.Contains is an ordinal, case-sensitive search, and an empty search text gives
        ' True.
        Return DirectCast(text, String).Contains(DirectCast(searchText, String))
    End Function

    Friend Shared Function GetRowCell(row As Object, columnIndex As Integer) As Object
        ' Reads the cell in this grid row at the given column index, not by column name.
        Return DirectCast(row, C1.Win.C1FlexGrid.Row)(columnIndex)
    End Function

    Friend Shared Function GetColumnByName(columns As Object, columnName As Object) As Object
        Return DirectCast(columns, C1.Win.C1FlexGrid.ColumnCollection)(DirectCast(columnName, String))
    End Function

    Friend Shared Sub SetPageBreak(columnProperties As Object, value As Boolean)
        ' This setter and the five after it each write one column property on the grid-actions
        ' column object, and each casts its first argument the same way.
        DirectCast(columnProperties, clGRidActions.ClColumnProperties).PageBreak = value
    End Sub

    Friend Shared Sub SetGroupBy(columnProperties As Object, value As Boolean)
        DirectCast(columnProperties, clGRidActions.ClColumnProperties).GroupBy = value
    End Sub

    Friend Shared Sub SetColumnVisible(columnProperties As Object, value As Boolean)
        DirectCast(columnProperties, clGRidActions.ClColumnProperties).Visible = value
    End Sub

    Friend Shared Sub SetIsPrivate(columnProperties As Object, value As Boolean)
        DirectCast(columnProperties, clGRidActions.ClColumnProperties).IsPrivate = value
    End Sub

    Friend Shared Sub SetColumnFormat(columnProperties As Object, columnFormat As Object)
        DirectCast(columnProperties, clGRidActions.ClColumnProperties).ColumnFormat = DirectCast(columnFormat, String)
    End Sub

    Friend Shared Sub SetNumericAction(columnProperties As Object, value As clGRidActions.ClColumnProperties.ecolNumericActions)
        DirectCast(columnProperties, clGRidActions.ClColumnProperties).NumericAction = value
    End Sub

    Friend Shared Sub SetShowGroups(groupControl As Object, Value As Boolean)
        ' Turns the group control's grouping display on or off. SetFilterRow does the same for its
        ' filter row.
        DirectCast(groupControl, FlexGroupControl).ShowGroups = Value
    End Sub

    Friend Shared Sub SetFilterRow(groupControl As Object, Value As Boolean)
        DirectCast(groupControl, FlexGroupControl).FilterRow = Value
    End Sub

    Friend Shared Function IsEnabledFlag() As Boolean
        ' Returns the financials-visibility check from RosterHelpers, and callers use it to enable
        ' or disable controls.
        Return CompilerShims.RosterHelpers.CanSeeFinancials()
    End Function

    Friend Shared Sub SetControlEnabled(control As Object, enabled As Boolean)
        DirectCast(control, Control).Enabled = enabled
    End Sub

    Friend Shared Function IsActionAllowed(access As Object, Action As enumUserPerm) As Boolean
        ' Asks the access object whether the given permission is granted.
        Return DirectCast(access, clAccess).Allowed(Action)
    End Function

    Friend Shared Function GetPayLevel(payLevelName As Object, atDate As Object, qualifications As Object, siteId As Object) As Object
        ' The date is cast to OptionalDate, not Date, so a plain Date argument raises
        ' InvalidCastException.
        Return _comodMain.GetPayLevel(DirectCast(payLevelName, String), DirectCast(atDate, ObsaTo.Core.OptionalDate), DirectCast(qualifications, clQualifications), DirectCast(siteId, String))
    End Function

    Friend Shared Function FindPayLevelIndex(payLevels As Object, awardName As Object, levelName As Object, siteId As Object) As Integer
        ' Looks up a pay level by award name, level name and site id together in the pay-level
        ' collection.
        Return DirectCast(payLevels, clPayLevels).IndexOf(DirectCast(awardName, String), DirectCast(levelName, String), DirectCast(siteId, String))
    End Function

    Friend Shared Function GetStaffAge(staff As Object, AtDate As Date) As Integer
        ' Computes the staff member's age as at the given date, not as at today.
        Return StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetAge(DirectCast(staff, ObsaTo.Core.StaffListItem), AtDate)
    End Function

    ''' <summary>
    ''' Each value has an explicit number, so anything that stores or compares the mode as an
    ''' Integer stays valid only while these numbers are unchanged.
    ''' </summary>
    Public Enum eViewMode
        Detailed = 0
        Summary = 1
        BudgetSummary = 2
    End Enum

    Friend Shared Function GetIndexedValue(ByVal id As Integer) As Object
        ' Returns the message text for a numeric id from the shared string table.
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        ' Hands visibility changes to a shared helper on another form, so the control is not cast
        ' here.
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    Friend Shared Function GetCheckBoxChecked(ByVal target As Object) As Boolean
        Return DirectCast(target, CheckBox).Checked
    End Function

    Friend Shared Function GetIncludeIncompleteTSCheck(ByVal target As Object) As Object
        ' Returns the check box control itself, not its state. Callers read the tick through
        ' GetCheckBoxChecked, and the Get...Check helpers below work the same way.
        Return DirectCast(target, frmRGMultiSiteTimeSheet).chkIncludeIncompleteTS
    End Function

    Friend Shared Function GetMatchByTextCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmRGStaffSelection).chkMatchbyText
    End Function

    Friend Shared Function GetReportGroup(ByVal target As Object) As Object
        Return DirectCast(target, frmRGMultiSiteTimeSheet).ReportGroup
    End Function

    Friend Shared Function GetShowClockTimesCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmRGMultiSiteTimeSheet).ShowClockTimesCheck
    End Function

    Friend Shared Function GetShowPaidValuesCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmRGMultiSiteTimeSheet).ShowPaidValuesCheck
    End Function

    Friend Shared Function GetShowPayGroupCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmRGMultiSiteTimeSheet).ShowPayGroupCheck
    End Function

    Friend Shared Function GetShowRosterShiftsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmRGMultiSiteTimeSheet).ShowRosterShiftsCheck
    End Function

    Friend Shared Sub SetShowDateSel(ByVal target As Object, ByVal value As Boolean)
        ' This setter and the two after it configure which parts of the date-range-or-period
        ' selector are shown, and whether only one period may be picked.
        DirectCast(target, frmRGDateRangeOrPeriodSelection).ShowDateSel = value
    End Sub

    Friend Shared Sub SetShowPeriodSel(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, frmRGDateRangeOrPeriodSelection).ShowPeriodSel = value
    End Sub

    Friend Shared Sub SetSinglePeriodSelect(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, frmRGDateRangeOrPeriodSelection).SinglePeriodSelect = value
    End Sub

    Friend Shared Function GetSiteListControl(ByVal target As Object) As Object
        ' Returns the site-list control from the site-selection form as Object.
        Return DirectCast(target, frmRGSiteListSelection).ucbyTS
    End Function

    ' The back colour of the highlighted (fixed) heading cells.
    Friend Shared Function GetHighlightColor() As Color
        ' SystemColors.Info follows the user's Windows colour scheme, so the highlight can differ
        ' between machines.
        Return SystemColors.Info
    End Function

    Friend Shared Function GetSitePayGroups(ByVal siteFiles As Object, ByVal ownerForm As Object) As Object
        ' The owner form is passed along with the site files, as in GetSiteCustomisedAward.
        Return DirectCast(siteFiles, clsSiteFiles).Site_PayGroups(DirectCast(ownerForm, Form))
    End Function

    Friend Shared Function BuildRosterPayGroups(ByVal roster As Object, ByVal payGroups As Object) As Object
        Return CompilerShims.RosterHelpers.FindPayGroupForDate(DirectCast(roster, ObsaTo.Core.Roster), DirectCast(payGroups, ObsaTo.Core.PayGroups))
    End Function

    Friend Shared Function BuildSiteTimesheet(ByVal ownerForm As Object, ByVal siteFiles As Object, ByVal StartDate As Date, ByVal EndDate As Date) As Object
        Return CompilerShims.RosterHelpers.FindTimesheetForPeriod(DirectCast(ownerForm, Form), DirectCast(siteFiles, clsSiteFiles), StartDate, EndDate)
    End Function

    Friend Shared Function GenerateTimesheetReport(ByVal ownerForm As Object, ByVal siteCode As Object, ByVal timesheet As Object, ByVal roster As Object, ByVal staff As Object, ByVal payGroup As Object, ByVal useConfirmedDays As Boolean) As Object
        ' The site code goes through CStr rather than DirectCast, so a non-String value such as a
        ' number is converted instead of raising a cast error. The other arguments must already be
        ' their core types.
        Return CompilerShims.RosterHelpers.BuildTimesheet(DirectCast(ownerForm, Form), CStr(siteCode), DirectCast(timesheet, ObsaTo.Core.Timesheet), DirectCast(roster, ObsaTo.Core.Roster), DirectCast(staff, ObsaTo.Core.StaffList), DirectCast(payGroup, ObsaTo.Core.PayGroup), useConfirmedDays)
    End Function

    Friend Shared Function GetActivePayGroups(ByVal payGroups As Object, ByVal AtPeriodStartDate As Date) As Object
        ' Passes the period start date to ActiveAt, so the pay groups returned are the ones that
        ' apply on that date.
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(DirectCast(payGroups, ObsaTo.Core.PayGroups), AtPeriodStartDate)
    End Function

    Friend Shared Function IsSiteNameValid(ByVal siteCode As Object) As Boolean
        ' Returns the result of TryLoadAccount for the site code, converting the code with CStr
        ' first.
        Return CompilerShims.RosterHelpers.TryLoadAccount(CStr(siteCode))
    End Function

    Friend Shared Function GetSitePayLevels(ByVal siteFiles As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).Site_Pay_Levels_V1()
    End Function

    Friend Shared Function GetSitePayLevelAutoAdjustments(ByVal siteFiles As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).Site_Pay_Level_Auto_Adjustments_V1()
    End Function

    ' The table layout options MakeDataTable reads are not on this form: each is an unticked box,
    ' so the table is the one for people on one page with shift detail.
    Friend WithEvents cbxNewPage As New CheckBox
    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these boxes, and assigning a new box to a field
    ''' moves those handlers to it.
    ''' </summary>
    Friend WithEvents chkDisplayAsTotals As New CheckBox
    Friend WithEvents chkShowAll As New CheckBox
    Friend WithEvents optDisplayWageRate As New RadioButton
    Friend WithEvents chkWagesOnly As New CheckBox
    Friend WithEvents chkRequiredLevel As New CheckBox

    ' Set while the table is built for the printed summary sheet (phone numbers, no shift columns).
    Public Property PrintingCheatSheet As Boolean

    ' The names of MakeDataTable's columns.
    Private Const sSuperSiteID As String = "Super Site ID"
    ''' <summary>
    ''' The table columns carry these names, so changing one renames the column. Sort text or grid
    ''' lookups that still use the old name will then miss it.
    ''' </summary>
    Private Const sSuperSiteName As String = "Super Site Name"
    Private Const sEmployeeID As String = "Employee ID"
    Private Const sLastName As String = "Last Name"
    Private Const sPerson As String = "Person"
    Private Const sTotalWages As String = "Total Wages"
    Private Const sTotalHours As String = "Total Hours"
    Private Const sTotalUnits As String = "Total Units"
    Private Const sWorkDate As String = "Work Date"
    Private Const sDayofWeek As String = "Day of Week"
    Private Const sTotalTime As String = "Total Time"
    Private Const sExTime As String = "Ex Time"
    Private Const sWageTotal As String = "Wage Total"
    Private Const sRate As String = "Rate"
End Class
End Namespace
