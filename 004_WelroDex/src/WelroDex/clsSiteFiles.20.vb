' Provides shared, assembly-internal adapters that take loosely typed Object arguments. Each one
' casts its arguments to the concrete roster, timesheet, clock-time, pay-group, accrual, staff or
' settings type it expects, then forwards to a single member of that type or to a Visual Basic
' runtime helper. None of them keeps state, so each result and each failure comes straight from
' the cast or the forwarded call. A DirectCast to the wrong runtime type raises
' InvalidCastException, while Nothing passes the cast and fails only when a member is then used on
' it. Callers combine the count, key, lookup and RemoveAt helpers for the same collection, for
' example reading a count, walking keys by position and removing by index.
Imports Microsoft.VisualBasic.CompilerServices
Imports ObsaTo.Core
Imports WelroDex.ClockTimeUtilsv2_0
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.PayDetailsUtilsv2_0
Imports WelroDex.UserSettingsUtilsv2_0
Imports WelroDex.AccrualUtilsv2_0

Namespace WelroDex
Partial Public Class clsSiteFiles

    ''' <summary>
    ''' Casts the code to String and returns whatever RosterHelpers.TryLoadAccount reports for it;
    ''' an argument that is not a string throws InvalidCastException before the lookup runs.
    ''' </summary>
    Friend Shared Function CheckSiteCode(ByVal siteCode As Object) As Boolean
        Return Global.CompilerShims.RosterHelpers.TryLoadAccount(DirectCast(siteCode, String))
    End Function

    ''' <summary>
    ''' A Nothing list passes the cast and then throws NullReferenceException on Count, so a caller
    ''' that wants zero for a missing list must check for Nothing first.
    ''' </summary>
    Friend Shared Function SiteCount(ByVal sites As Object) As Integer
        Return DirectCast(sites, List(Of clGarviDexSettings.clSite)).Count
    End Function

    ''' <summary>
    ''' Leaves the choice of the pay group in force entirely to modAPIPayGroupv2_0.ActiveAt, passing
    ''' the period start date unchanged; the result comes back as Object, so callers cast it again.
    ''' </summary>
    Friend Shared Function GetActivePayGroup(ByVal payGroups As Object, ByVal AtPeriodStartDate As Date) As Object
        Return modAPIPayGroupv2_0.ActiveAt(DirectCast(payGroups, PayGroups), AtPeriodStartDate)
    End Function

    ''' <summary>
    ''' The &amp; operator treats a Nothing string as empty, so "A", Nothing and "C" yield "AC"
    ''' rather than an exception.
    ''' </summary>
    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return DirectCast(first, String) & DirectCast(second, String) & DirectCast(third, String)
    End Function

    Friend Shared Function RowCount(ByVal rows As Object) As Integer
        Return DirectCast(rows, DataRowCollection).Count
    End Function

    ''' <summary>
    ''' Returns the live DataRowCollection of the table, so RowCount applied to it later reflects
    ''' rows added or removed in between.
    ''' </summary>
    Friend Shared Function GetTableRows(ByVal table As Object) As Object
        Return DirectCast(table, DataTable).Rows
    End Function

    ''' <summary>
    ''' Loads the exception into the runtime Err object so Err.Number and Err.Description describe
    ''' it; it stays set until ClearProjectErrorState runs, so callers pair the two in that order
    ''' around a handled error.
    ''' </summary>
    Friend Shared Sub RecordProjectError(ByVal ex As Object)
        ProjectData.SetProjectError(DirectCast(ex, Exception))
    End Sub

    ''' <summary>
    ''' Resets the Err state left by RecordProjectError so a later check of Err does not still see
    ''' an error that was already handled.
    ''' </summary>
    Friend Shared Sub ClearProjectErrorState()
        ProjectData.ClearProjectError()
    End Sub

    Friend Shared Function LeaveEntryCount(ByVal entries As Object) As Integer
        Return DirectCast(entries, List(Of clLeave.Entry)).Count
    End Function

    ''' <summary>
    ''' Looks up the clock-time day keyed by the given date through the DayList indexer;
    ''' ClockDayCount gives the size of the same list.
    ''' </summary>
    Friend Shared Function GetDayByDate2(ByVal days As Object, ByVal day As Date) As Object
        Return DirectCast(days, ClockTimes.DayList)(day)
    End Function

    ''' <summary>
    ''' When several entries are removed by index, walking from the last index down to zero keeps
    ''' the indices not yet visited pointing at the same entries.
    ''' </summary>
    Friend Shared Sub RemoveClockTimeEntryAt(ByVal entries As Object, ByVal index As Integer)
        DirectCast(entries, APIIDList(Of ClockTimes.Entry)).RemoveAt(index)
    End Sub

    ''' <summary>
    ''' CLng rounds fractional text to the nearest even whole number, so "2.5" gives 2 and "3.5"
    ''' gives 4; text that is not numeric throws InvalidCastException.
    ''' </summary>
    Friend Shared Function ParseLongValue(ByVal text As Object) As Long
        Return CLng(DirectCast(text, String))
    End Function

    ''' <summary>
    ''' Uses the overload of ConvertToclClockTimesForPrinting that takes both a start and an end
    ''' date; ConvertWeekClockTimesForPrinting passes only a week start.
    ''' </summary>
    Friend Shared Function ConvertClockTimesForPrintingRange(ByVal clockTimes As Object, ByVal FromDate As Date, ByVal ToDate As Date) As Object
        Return modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(DirectCast(clockTimes, ClockTimes), FromDate, ToDate)
    End Function

    Friend Shared Function ClockDayCount(ByVal days As Object) As Integer
        Return DirectCast(days, ClockTimes.DayList).Count
    End Function

    ''' <summary>
    ''' CStr gives the plain decimal form without digit grouping, so 1234 becomes "1234" and -5
    ''' becomes "-5".
    ''' </summary>
    Friend Shared Function LongToText(ByVal value As Long) As Object
        Return CStr(value)
    End Function

    ''' <summary>
    ''' IsDate is True for a Date value or for text the current culture can parse as a date, so the
    ''' same text can pass on one machine and fail on another; ParseDateValue parses by the same
    ''' rules.
    ''' </summary>
    Friend Shared Function IsDateValue(ByVal value As Object) As Boolean
        Return IsDate(value)
    End Function

    ''' <summary>
    ''' Items after the index shift down by one, and an index outside 0 to Count-1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Sub RemoveStringAt(ByVal items As Object, ByVal index As Integer)
        DirectCast(items, List(Of String)).RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Splits on every listed character and keeps empty pieces, so "a,,b" split on a comma gives
    ''' "a", an empty string and "b"; an empty separator array makes Split break on white space
    ''' instead.
    ''' </summary>
    Friend Shared Function SplitByCharacters(ByVal text As Object, ByVal separators As Object) As Object
        Return DirectCast(text, String).Split(DirectCast(separators, Char()))
    End Function

    ''' <summary>
    ''' CDate follows the current culture for the order of day and month, and unparsable text throws
    ''' InvalidCastException; testing with IsDateValue first avoids the exception.
    ''' </summary>
    Friend Shared Function ParseDateValue(ByVal text As Object) As Date
        Return CDate(DirectCast(text, String))
    End Function

    Friend Shared Function GetDayIndexFor(ByVal FromDate As Date) As Integer
        Return _comodMain.GetDayIndex(FromDate)
    End Function

    ''' <summary>
    ''' Week overload of the clock-time printing conversion; only the start date is passed, and the
    ''' span it covers is decided inside modAPIClockTimev2_0.
    ''' </summary>
    Friend Shared Function ConvertWeekClockTimesForPrinting(ByVal clockTimes As Object, ByVal WeekStartDate As Date) As Object
        Return modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(DirectCast(clockTimes, ClockTimes), WeekStartDate)
    End Function

    ''' <summary>
    ''' Targets List(Of clClockTimes.clEntry) rather than the APIIDList used by
    ''' RemoveClockTimeEntryAt, and DirectCast does not convert between the two, so the wrong helper
    ''' throws InvalidCastException.
    ''' </summary>
    Friend Shared Sub RemoveClockEntryAt(ByVal entries As Object, ByVal index As Integer)
        DirectCast(entries, List(Of clClockTimes.clEntry)).RemoveAt(index)
    End Sub

    Friend Shared Function TypeFromHandle(ByVal handle As RuntimeTypeHandle) As Type
        Return Type.GetTypeFromHandle(handle)
    End Function

    ''' <summary>
    ''' Together with TypeFromHandle this tests whether two Type objects are the same type; a
    ''' subclass and its base compare as not equal.
    ''' </summary>
    Friend Shared Function AreTypesEqual(ByVal first As Type, ByVal second As Type) As Boolean
        Return first = second
    End Function

    Friend Shared Function StaffListItemCount(ByVal items As Object) As Integer
        Return DirectCast(items, APICustomMongoList(Of StaffListItem)).Count
    End Function

    Friend Shared Sub RemoveStaffListItemAt(ByVal items As Object, ByVal index As Integer)
        DirectCast(items, APICustomMongoList(Of StaffListItem)).RemoveAt(index)
    End Sub

    ''' <summary>
    ''' List counterpart of RemoveStaffListItemAt; a List(Of StaffListItem) and an
    ''' APICustomMongoList(Of StaffListItem) each need their own helper.
    ''' </summary>
    Friend Shared Sub RemoveStaffItemFromListAt(ByVal items As Object, ByVal index As Integer)
        DirectCast(items, List(Of StaffListItem)).RemoveAt(index)
    End Sub

    Friend Shared Function GetClockTimesStartDate(ByVal clockTimes As Object) As Date
        Return DirectCast(clockTimes, ClockTimes).StartDate
    End Function

    ''' <summary>
    ''' Calls a property, field or method named at run time through NewLateBinding.LateGet;
    ''' argumentNames allows named passing, and for each position where copyBack holds True, the
    ''' updated ByRef value is written back into the arguments array.
    ''' </summary>
    Friend Shared Function LateGetMember(ByVal instance As Object, ByVal type As Type, ByVal memberName As Object, ByVal arguments As Object, ByVal argumentNames As Object, ByVal typeArguments As Object, ByVal copyBack As Object) As Object
        Return NewLateBinding.LateGet(instance, type, DirectCast(memberName, String), DirectCast(arguments, Object()), DirectCast(argumentNames, String()), DirectCast(typeArguments, Type()), DirectCast(copyBack, Boolean()))
    End Function

    ''' <summary>
    ''' Converts by Visual Basic conversion rules, so text "12" converted to Integer gives 12.
    ''' </summary>
    Friend Shared Function ChangeValueType(ByVal value As Object, ByVal targetType As Type) As Object
        Return Conversions.ChangeType(value, targetType)
    End Function

    ''' <summary>
    ''' With textCompare True, strings compare case-insensitively as under Option Compare Text, so
    ''' "apple" &lt; "Banana" is True; with False, binary order puts "B" before "a" and the result
    ''' is False.
    ''' </summary>
    Friend Shared Function IsLessThanConditional(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Boolean
        Return Operators.ConditionalCompareObjectLess(left, right, textCompare)
    End Function

    Friend Shared Function TimesheetDayCount(ByVal days As Object) As Integer
        Return DirectCast(days, Timesheet.DayList).Count
    End Function

    Friend Shared Function GetTimesheetStartDate(ByVal timesheet As Object) As Date
        Return DirectCast(timesheet, Timesheet).StartDate
    End Function

    ''' <summary>
    ''' With TimesheetDayCount and GetTimesheetDayKey, callers can visit every day by position: for
    ''' each index from 0 to count minus 1, read the key, then fetch the day with it.
    ''' </summary>
    Friend Shared Function GetTimesheetDayByDate(ByVal days As Object, ByVal day As Date) As Object
        Return DirectCast(days, Timesheet.DayList)(day)
    End Function

    Friend Shared Function TimesheetShiftCount(ByVal shifts As Object) As Integer
        Return DirectCast(shifts, APIIDList(Of Timesheet.Shift)).Count
    End Function

    Friend Shared Sub RemoveTimesheetShiftAt(ByVal shifts As Object, ByVal index As Integer)
        DirectCast(shifts, APIIDList(Of Timesheet.Shift)).RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Late-bound greater-or-equal counterpart of IsLessThanConditional, with the same meaning for
    ''' textCompare.
    ''' </summary>
    Friend Shared Function IsGreaterOrEqualConditional(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Boolean
        Return Operators.ConditionalCompareObjectGreaterEqual(left, right, textCompare)
    End Function

    Friend Shared Function GetRosterStartDate(ByVal roster As Object) As Date
        Return DirectCast(roster, Roster).StartDate
    End Function

    Friend Shared Function GetRosterDayByDate(ByVal days As Object, ByVal day As Date) As Object
        Return DirectCast(days, Roster.DayList)(day)
    End Function

    Friend Shared Function RosterShiftCount(ByVal shifts As Object) As Integer
        Return DirectCast(shifts, APIIDList(Of Roster.Shift)).Count
    End Function

    ''' <summary>
    ''' Removing shifts while scanning forward skips the shift that slides into the removed index,
    ''' so callers scanning by index should run from the last index down.
    ''' </summary>
    Friend Shared Sub RemoveRosterShiftAt(ByVal shifts As Object, ByVal index As Integer)
        DirectCast(shifts, APIIDList(Of Roster.Shift)).RemoveAt(index)
    End Sub

    Friend Shared Function AvailabilityEntryCount(ByVal entries As Object) As Integer
        Return DirectCast(entries, List(Of clAvailability.Entry)).Count
    End Function

    ''' <summary>
    ''' Calls RemoveAt on the clAvailability object itself rather than on a list, so the meaning of
    ''' Index is whatever clAvailability.RemoveAt defines.
    ''' </summary>
    Friend Shared Sub RemoveAvailabilityEntryAt(ByVal availability As Object, ByVal Index As Integer)
        DirectCast(availability, clAvailability).RemoveAt(Index)
    End Sub

    Friend Shared Function AccrualEntryCount(ByVal entries As Object) As Integer
        Return DirectCast(entries, List(Of clAccruals.clEntry)).Count
    End Function

    Friend Shared Sub RemoveAccrualEntryAt(ByVal entries As Object, ByVal index As Integer)
        DirectCast(entries, List(Of clAccruals.clEntry)).RemoveAt(index)
    End Sub

    ''' <summary>
    ''' The UsingXero flag goes through unchanged, together with the settings and mappings, to the
    ''' printing conversion.
    ''' </summary>
    Friend Shared Function ConvertGlobalSettingsForPrinting(ByVal settings As Object, ByVal mappings As Object, ByVal UsingXero As Boolean) As Object
        Return modAPIUserSettingsv2_0.ConvertToclGlobalSettingsForPrinting(DirectCast(settings, UserSettings), DirectCast(mappings, Mappings), UsingXero)
    End Function

    Friend Shared Function AccrualBalanceListCount(ByVal balances As Object) As Integer
        Return DirectCast(balances, List(Of AccrualBalanceList)).Count
    End Function

    ''' <summary>
    ''' Passes all four arguments, including the end date of the last timesheet processed for
    ''' accruals, unchanged to ConvertToclAccrualsForPrinting.
    ''' </summary>
    Friend Shared Function ConvertAccrualsForPrinting(ByVal balances As Object, ByVal payGroup As Object, ByVal staffList As Object, ByVal EndDateOfLastTSProcessedForAccruals As Date) As Object
        Return modAPIAccrualv2_0.ConvertToclAccrualsForPrinting(DirectCast(balances, SiteAccrualBalances), DirectCast(payGroup, PayGroup), DirectCast(staffList, StaffList), EndDateOfLastTSProcessedForAccruals)
    End Function

    Friend Shared Function ConvertPayLevelsForPrinting(ByVal payDetails As Object) As Object
        Return modAPIPayDetailsv2_0.ConvertToclPayLevelsForPrinting(DirectCast(payDetails, PayDetails))
    End Function

    ''' <summary>
    ''' Reads the same PayDetails object as ConvertPayLevelsForPrinting, but produces the
    ''' qualifications view instead of the pay levels.
    ''' </summary>
    Friend Shared Function ConvertQualificationsForPrinting(ByVal payDetails As Object) As Object
        Return modAPIPayDetailsv2_0.ConvertToclQualificationsForPrinting(DirectCast(payDetails, PayDetails))
    End Function

    Friend Shared Function FindSiteCodeIndex(ByVal access As Object, ByVal siteCode As Object) As Integer
        Return DirectCast(access, clAccess).IndexOfSiteCode(DirectCast(siteCode, String))
    End Function

    Friend Shared Function PayGroupColumnCount(ByVal columns As Object) As Integer
        Return DirectCast(columns, List(Of PayGroup.Column)).Count
    End Function

    Friend Shared Function GetTimesheetEndDate(ByVal timesheet As Object) As Date
        Return DirectCast(timesheet, Timesheet).EndDate
    End Function

    ''' <summary>
    ''' DateDiff measures from date1 to date2, so with DateInterval.Day two dates two days apart
    ''' give 2, and swapping them gives -2; dayOfWeek matters only for week-based intervals.
    ''' </summary>
    Friend Shared Function CalculateDateDifference(ByVal interval As DateInterval, ByVal date1 As Date, ByVal date2 As Date, ByVal dayOfWeek As FirstDayOfWeek, ByVal weekOfYear As FirstWeekOfYear) As Long
        Return DateDiff(interval, date1, date2, dayOfWeek, weekOfYear)
    End Function

    ''' <summary>
    ''' Returns the date key at a position, so the key order of the DayList decides which day index
    ''' 0 refers to.
    ''' </summary>
    Friend Shared Function GetTimesheetDayKey(ByVal days As Object, ByVal index As Integer) As Date
        Return DirectCast(days, Timesheet.DayList).Keys(index)
    End Function

    ''' <summary>
    ''' Writes the value into the field on target; for a shared field target can be Nothing, and a
    ''' value of an incompatible type throws ArgumentException.
    ''' </summary>
    Friend Shared Sub SetFieldValue(ByVal field As Object, ByVal target As Object, ByVal value As Object)
        DirectCast(field, System.Reflection.FieldInfo).SetValue(target, value)
    End Sub

    Friend Shared Function ApplyCustomisedAward(ByVal timesheet As Object, ByVal award As Object) As Object
        Return _comodMain.UseCustomisedAwardFromTimesheetOrServer(DirectCast(timesheet, Timesheet), DirectCast(award, CustomisedAward))
    End Function

    ''' <summary>
    ''' Format applies the style string, so 1234.5 with "0.00" gives "1234.50"; the String result is
    ''' returned as Object.
    ''' </summary>
    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Format(value, DirectCast(style, String))
    End Function

    Friend Shared Function AddAvailabilityEntry(ByVal availability As Object, ByVal entry As Object) As Object
        Return DirectCast(availability, clAvailability).Add(DirectCast(entry, clAvailability.Entry))
    End Function

    Friend Shared Function GetRosterListItem(ByVal rosters As Object, ByVal index As Integer) As Object
        Return DirectCast(rosters, RosterList)(index)
    End Function

    Friend Shared Function GetRosterDetailStartDate(ByVal detail As Object) As Date
        Return DirectCast(detail, RosterDetail).StartDate
    End Function

    Friend Shared Function GetRosterDetailEndDate(ByVal detail As Object) As Date
        Return DirectCast(detail, RosterDetail).EndDate
    End Function

    Friend Shared Function GetRosterDetailType(ByVal detail As Object) As RosterType
        Return DirectCast(detail, RosterDetail).Type
    End Function

    Friend Shared Function RosterDayCount(ByVal days As Object) As Integer
        Return DirectCast(days, Roster.DayList).Count
    End Function

    Friend Shared Function GetRosterDayKey(ByVal days As Object, ByVal index As Integer) As Date
        Return DirectCast(days, Roster.DayList).Keys(index)
    End Function

    Friend Shared Function GetSalesDepartmentName(ByVal sales As Object) As Object
        Return DirectCast(sales, clRosterSales).DepartmentName
    End Function

    ''' <summary>
    ''' Returns whatever StaffRosterHelpers.BuildStaffExt builds from the staff id and the staff
    ''' list; both arguments are cast to their types first.
    ''' </summary>
    Friend Shared Function FindStaffInList(ByVal staffId As Object, ByVal staffList As Object) As Object
        Return Global.RosterRules2.StaffRosterHelpers.BuildStaffExt(DirectCast(staffId, String), DirectCast(staffList, StaffList))
    End Function

    Friend Shared Function FindGroupIndex(ByVal payGroup As Object, ByVal groupName As Object) As Integer
        Return DirectCast(payGroup, clGroups.clPayGroup).IndexOfGroup(DirectCast(groupName, String))
    End Function

    Friend Shared Function GetGroupAtDate(ByVal groups As Object, ByVal PeriodStartDate As Date) As Object
        Return DirectCast(groups, clGroups).At(PeriodStartDate)
    End Function

    ''' <summary>
    ''' Locates a role within a named group of the pay group; both names are passed to IndexOfRole
    ''' unchanged.
    ''' </summary>
    Friend Shared Function FindRoleIndex(ByVal payGroup As Object, ByVal groupName As Object, ByVal roleName As Object) As Integer
        Return DirectCast(payGroup, clGroups.clPayGroup).IndexOfRole(DirectCast(groupName, String), DirectCast(roleName, String))
    End Function

    Friend Shared Function FindAccrualEntryIndex(ByVal accruals As Object, ByVal entryName As Object) As Integer
        Return DirectCast(accruals, clAccruals).IndexOfEntry(DirectCast(entryName, String))
    End Function

    Friend Shared Function AccrualCount(ByVal accruals As Object) As Integer
        Return DirectCast(accruals, List(Of clGroups.clAccrual)).Count
    End Function

    ''' <summary>
    ''' Val reads leading digits, ignores spaces and stops at the first other character, so "12abc"
    ''' gives 12, " 1 2" gives 12 and text without a leading number gives 0; unlike ParseLongValue,
    ''' it does not throw.
    ''' </summary>
    Friend Shared Function ParseNumericValue(ByVal text As Object) As Double
        Return Val(DirectCast(text, String))
    End Function

    ''' <summary>
    ''' Accepts any collection that implements ICollection(Of String), such as a List(Of String).
    ''' </summary>
    Friend Shared Function StringCollectionCount(ByVal items As Object) As Integer
        Return DirectCast(items, ICollection(Of String)).Count
    End Function

    ''' <summary>
    ''' String.ToString returns the same instance, so the result equals the input; a Nothing
    ''' argument throws NullReferenceException.
    ''' </summary>
    Friend Shared Function ToStringValue2(ByVal text As Object) As Object
        Return DirectCast(text, String).ToString()
    End Function

    Friend Shared Function DepartmentCount(ByVal departments As Object) As Integer
        Return DirectCast(departments, List(Of clGarviDexSettings.clDepartment)).Count
    End Function

    ''' <summary>
    ''' The item is passed to Add without a cast, and how a duplicate is treated is left to
    ''' APIUnorderedUniqueList.
    ''' </summary>
    Friend Shared Sub AddUniqueString(ByVal items As Object, ByVal item As Object)
        DirectCast(items, APIUnorderedUniqueList(Of String)).Add(item)
    End Sub

    Friend Shared Function GetTimeHour(ByVal time As Object) As Integer
        Return DirectCast(time, clTime).Hour
    End Function

    Friend Shared Function ConvertFromLegacyPayGroups(ByVal groups As Object) As Object
        Return modAPIPayGroupv2_0.ConvertFromOldPayGroupsFormat(DirectCast(groups, clGroups))
    End Function

    Friend Shared Function GetTimeMinute(ByVal time As Object) As Integer
        Return DirectCast(time, clTime).Minute
    End Function

    ''' <summary>
    ''' Reads the column's default indexer at Index and returns it as Boolean.
    ''' </summary>
    Friend Shared Function IsColumnEnabled(ByVal column As Object, ByVal Index As Integer) As Boolean
        Return DirectCast(column, clGroups.clColumn)(Index)
    End Function

    ''' <summary>
    ''' IsNumeric is True for numeric values and for text that parses as a number, so "12.5" passes
    ''' and "12a" does not.
    ''' </summary>
    Friend Shared Function IsNumericValue(ByVal value As Object) As Boolean
        Return IsNumeric(value)
    End Function

    ''' <summary>
    ''' String.Contains is case-sensitive and ordinal, and an empty search string always gives True;
    ''' applying ToLowerText to both arguments first gives a case-insensitive test.
    ''' </summary>
    Friend Shared Function ContainsText(ByVal text As Object, ByVal search As Object) As Boolean
        Return DirectCast(text, String).Contains(DirectCast(search, String))
    End Function

    ''' <summary>
    ''' ToLower follows the casing rules of the current culture.
    ''' </summary>
    Friend Shared Function ToLowerText(ByVal text As Object) As Object
        Return DirectCast(text, String).ToLower()
    End Function

    ''' <summary>
    ''' Len returns 0 for a Nothing string instead of throwing, unlike reading Length.
    ''' </summary>
    Friend Shared Function GetTextLength(ByVal text As Object) As Integer
        Return Len(DirectCast(text, String))
    End Function

    ''' <summary>
    ''' Asc returns the character code, for example 65 for "A".
    ''' </summary>
    Friend Shared Function GetCharCode(ByVal character As Char) As Integer
        Return Asc(character)
    End Function

    Friend Shared Function StaffEntryCount(ByVal entries As Object) As Integer
        Return DirectCast(entries, List(Of clStaff.Entry)).Count
    End Function

    ''' <summary>
    ''' The clStaffExt helpers that follow take either a staff id string or a clStaff.Entry; passing
    ''' one where the other is expected throws InvalidCastException.
    ''' </summary>
    Friend Shared Function AllowsMobileClock(ByVal staffExt As Object, ByVal staffId As Object) As Boolean
        Return DirectCast(staffExt, clStaffExt).AllowMobileClock(DirectCast(staffId, String))
    End Function

    Friend Shared Function HasShiftLimitPerWeek(ByVal staffExt As Object, ByVal staffId As Object) As Boolean
        Return DirectCast(staffExt, clStaffExt).ShiftLimitPerWeekSet(DirectCast(staffId, String))
    End Function

    Friend Shared Function GetShiftLimitPerWeek(ByVal staffExt As Object, ByVal staffId As Object) As Integer
        Return DirectCast(staffExt, clStaffExt).ShiftLimitPerWeek(DirectCast(staffId, String))
    End Function

    Friend Shared Function GetDisplayName(ByVal staffExt As Object, ByVal staffId As Object) As Object
        Return DirectCast(staffExt, clStaffExt).DispName(DirectCast(staffId, String))
    End Function

    ''' <summary>
    ''' Takes a whole clStaff.Entry rather than an id, as do GetStaffEmail and ShouldLimitHours.
    ''' </summary>
    Friend Shared Function IsHiddenOnClockList(ByVal staffExt As Object, ByVal entry As Object) As Boolean
        Return DirectCast(staffExt, clStaffExt).HideOnClockList(DirectCast(entry, clStaff.Entry))
    End Function

    Friend Shared Function IsHiddenOnPrintedRoster(ByVal staffExt As Object, ByVal staffId As Object) As Boolean
        Return DirectCast(staffExt, clStaffExt).HideOnPrintedRoster(DirectCast(staffId, String))
    End Function

    Friend Shared Function RequiresClockPassword(ByVal staffExt As Object, ByVal staffId As Object) As Boolean
        Return DirectCast(staffExt, clStaffExt).ClockWithPassword(DirectCast(staffId, String))
    End Function

    Friend Shared Function GetStaffEmail(ByVal staffExt As Object, ByVal entry As Object) As Object
        Return DirectCast(staffExt, clStaffExt).Email(DirectCast(entry, clStaff.Entry))
    End Function

    ''' <summary>
    ''' The key tag comes back as Long, so CStr through LongToText gives its plain decimal text.
    ''' </summary>
    Friend Shared Function GetKeyTagId(ByVal staffExt As Object, ByVal staffId As Object) As Long
        Return DirectCast(staffExt, clStaffExt).KeyTagID(DirectCast(staffId, String))
    End Function

    Friend Shared Function ShouldLimitHours(ByVal staffExt As Object, ByVal entry As Object) As Boolean
        Return DirectCast(staffExt, clStaffExt).DoLimitHours(DirectCast(entry, clStaff.Entry))
    End Function

End Class
End Namespace
