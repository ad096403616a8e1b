' Defines two report-form subclasses inside clsFormWrappers, each paired with shared helper
' functions that take Object arguments, cast them to one concrete control, grid, list or site-file
' type and forward to a single member. The first form's StripNoTimes walks the data rows of its
' report grid and clears cells whose formatted start or end value matches a stored text; GetRows,
' GetFixedRowCount, GetFrozenCount, GetGridCell, FormatValue3 and SetGridCell expose those same
' steps one at a time. The second form sets its report id and title on load, hides its times
' option and hooks totals recalculation to the report-ready and after-sort events. Column keys,
' formats and labels all come from the string table by numeric id, so a wrong id changes which
' column is read or written instead of failing at compile time.
Imports ObsaTo.Enums
Imports System.Net.NetworkInformation

Namespace WelroDex
Partial Public Class clsFormWrappers



#Region " Report Forms "

    Partial Public Class frmRGClockOnDepartmentandRoleMobileOnly
        Inherits frmRGClockOnDeptandRole

        ''' <summary>
        ''' Shared by every form of this type. IsInstanceNull and GetInstance only read it.
        ''' </summary>
        Private Shared _cachedInstance As frmRGClockOnDepartmentandRoleMobileOnly

        ''' <summary>
        ''' Changes the grid in place and returns nothing, so call it after the grid is filled and
        ''' before totals or printing that should see the cleared cells.
        ''' </summary>
        Public Sub StripNoTimes()
            ' Starting at Fixed + Frozen skips header and frozen rows; with 1 fixed and 0 frozen
            ' rows the loop begins at row 1, and when Count - 1 is below that start the loop body
            ' never runs.
            For iRow As Integer = ReportGrid.Rows.Fixed + ReportGrid.Rows.Frozen To ReportGrid.Rows.Count - 1
                ' Only rows whose cell in the string-table column equals 0 are touched; every
                ' other row keeps its start and end values.
                If ReportGrid(iRow, StringTable.StringTable.GetMessageText(247246)) = 0 Then
                    ' Start and end are formatted with the same format text, so the match below
                    ' compares both as text rather than as dates.
                    Dim sStart As String = Format(ReportGrid(iRow, StringTable.StringTable.GetMessageText(131636)), StringTable.StringTable.GetMessageText(67500))
                    Dim sEnd As String = Format(ReportGrid(iRow, StringTable.StringTable.GetMessageText(1036914)), StringTable.StringTable.GetMessageText(67500))
                    ' A matching start clears the column named by id 619120, not the column that
                    ' was read for sStart, so changing either id moves which cell is blanked.
                    If sStart = StringTable.StringTable.GetMessageText(553404) Then
                        ReportGrid(iRow, StringTable.StringTable.GetMessageText(619120)) = Nothing
                    End If
                    ' The end check is independent of the start check, so one row can have both,
                    ' one or neither cell cleared.
                    If sEnd = StringTable.StringTable.GetMessageText(553404) Then
                        ReportGrid(iRow, StringTable.StringTable.GetMessageText(1036914)) = Nothing
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reports whether the shared field is unset; the field is shared across every form of this
        ''' type, not per form.
        ''' </summary>
        Friend Shared Function IsInstanceNull() As Boolean
            Return _cachedInstance Is Nothing
        End Function

        Friend Shared Function GetInstance() As frmRGClockOnDepartmentandRoleMobileOnly
            Return _cachedInstance
        End Function

        Friend Shared Function GetResourceString3(ByVal id As Integer) As Object
            Return StringTable.StringTable.GetMessageText(id)
        End Function

        ''' <summary>
        ''' DirectCast throws InvalidCastException if either argument is not a String; a Nothing
        ''' argument passes the cast and String.Concat treats it as empty.
        ''' </summary>
        Friend Shared Function ConcatStrings6(ByVal a As Object, ByVal b As Object) As Object
            Return String.Concat(DirectCast(a, String), DirectCast(b, String))
        End Function

        Friend Shared Function GetGroupBox(ByVal frm As Object) As Object
            ' Casts to the base report form, so it works for this class and any other form derived
            ' from frmRGClockOnDeptandRole.
            Return DirectCast(frm, frmRGClockOnDeptandRole).GroupBox1
        End Function

        Friend Shared Sub SetControlVisible(ByVal ctl As Object, ByVal visible As Boolean)
            DirectCast(ctl, System.Windows.Forms.Control).Visible = visible
        End Sub

        Friend Shared Function GetStartDatePicker(ByVal frm As Object) As Object
            ' The picker helpers cast to frmRGDateRangeOrPeriodSelection, so the form passed in
            ' must derive from that type or the cast throws.
            Return DirectCast(frm, frmRGDateRangeOrPeriodSelection).dtpStart
        End Function

        Friend Shared Function GetDateValue(ByVal picker As Object) As Date
            Return DirectCast(picker, System.Windows.Forms.DateTimePicker).Value
        End Function

        Friend Shared Function GetEndDatePicker(ByVal frm As Object) As Object
            Return DirectCast(frm, frmRGDateRangeOrPeriodSelection).dtpEnd
        End Function

        Friend Shared Function GetReportAsSubsitesCheckBox(ByVal frm As Object) As Object
            Return DirectCast(frm, frmRGSiteListSelection).chkReportAsSubsites
        End Function

        Friend Shared Function AdjustForDummySites(ByVal siteFiles As Object, ByVal value As Object) As Object
            Return DirectCast(siteFiles, clsSiteFiles).AdjustForDummysites_FromCentralised(value)
        End Function

        Friend Shared Function GetClockTimesCount(ByVal list As Object) As Integer
            Return DirectCast(list, List(Of ObsaTo.Core.ClockTimes)).Count
        End Function

        Friend Shared Function GetDayListCount(ByVal dayList As Object) As Integer
            Return DirectCast(dayList, ObsaTo.Core.ClockTimes.DayList).Count
        End Function

        Friend Shared Function GetDayListKey(ByVal dayList As Object, ByVal index As Integer) As Date
            ' Keys(index) is positional, so the result depends on the order the DayList keeps its
            ' keys, not on any date value.
            Return DirectCast(dayList, ObsaTo.Core.ClockTimes.DayList).Keys(index)
        End Function

        Friend Shared Function CompareDates(ByVal date1 As Date, ByVal date2 As Date) As Integer
            ' Returns a negative number when date1 is earlier, zero when equal, and a positive
            ' number when date1 is later.
            Return Date.Compare(date1, date2)
        End Function

        Friend Shared Function GetDayListItem(ByVal dayList As Object, ByVal day As Date) As Object
            Return DirectCast(dayList, ObsaTo.Core.ClockTimes.DayList)(day)
        End Function

        Friend Shared Function GetApiIdListCount(ByVal list As Object) As Integer
            Return DirectCast(list, ObsaTo.Core.APIIDList(Of ObsaTo.Core.ClockTimes.ClockTime)).Count
        End Function

        Friend Shared Function GetClockTimeListCount(ByVal list As Object) As Integer
            Return DirectCast(list, List(Of ObsaTo.Core.ClockTimes.ClockTime)).Count
        End Function

        Friend Shared Function LongToString(ByVal value As Long) As Object
            ' Gives the plain decimal digits, for example 1234 becomes "1234" and -5 becomes "-5".
            Return CStr(value)
        End Function

        Friend Shared Function GetStaffRecord(ByVal siteFiles As Object, ByVal staffCode As Object) As Object
            Return DirectCast(siteFiles, clsSiteFiles).StaffRecord(DirectCast(staffCode, String))
        End Function

        Friend Shared Function HasRestrictedDepartments(ByVal siteFiles As Object) As Boolean
            Return DirectCast(siteFiles, clsSiteFiles).RestrictDepartments()
        End Function

        Friend Shared Function IsEmployeeInAllowedDepartments(ByVal siteFiles As Object, ByVal staff As Object) As Boolean
            Return DirectCast(siteFiles, clsSiteFiles).EmployeeInAllowedDepts(DirectCast(staff, ObsaTo.Core.StaffListItem))
        End Function

        Friend Shared Function GetSurnameFirstNameRadio2(ByVal frm As Object) As Object
            Return DirectCast(frm, frmRGClockOnDeptandRole).rdSurnameFirstName
        End Function

        Friend Shared Function IsChecked(ByVal radio As Object) As Boolean
            Return DirectCast(radio, System.Windows.Forms.RadioButton).Checked
        End Function

        Friend Shared Function IsPayroll() As Boolean
            Return _comodMain.IsPayroll()
        End Function

        Friend Shared Function ResolveDefaultDepartment(ByVal staff As Object, ByVal value As Object, ByVal settings As Object) As Object
            Return StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(DirectCast(staff, ObsaTo.Core.StaffListItem), DirectCast(value, String), DirectCast(settings, clGarviDexSettings))
        End Function

        Friend Shared Function CompareStrings5(ByVal a As Object, ByVal b As Object, ByVal textCompare As Boolean) As Integer
            ' Text comparison ignores case and binary comparison uses character codes: "abc"
            ' against "ABC" gives 0 with textCompare True, but 1 with False because 'a' (97) sorts
            ' after 'A' (65).
            Return StrComp(DirectCast(a, String), DirectCast(b, String), If(textCompare, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function GetDateDifference(ByVal interval As DateInterval, ByVal date1 As Date, ByVal date2 As Date, ByVal dayOfWeek As FirstDayOfWeek, ByVal weekOfYear As FirstWeekOfYear) As Long
            ' DateDiff counts interval boundaries crossed, so with DateInterval.Day a Monday to
            ' the following Wednesday gives 2, and a negative result means date2 is earlier.
            Return DateDiff(interval, date1, date2, dayOfWeek, weekOfYear)
        End Function

        Friend Shared Function GetFilterText(ByVal frm As Object) As Object
            Return DirectCast(frm, frmRGStaffSelection).FilterText
        End Function

        Friend Shared Function ConcatStringArray(ByVal parts As Object) As Object
            Return String.Concat(DirectCast(parts, String()))
        End Function

        Friend Shared Function GetRosterSplitsCount(ByVal list As Object) As Integer
            Return DirectCast(list, SortedList(Of String, List(Of ObsaTo.Core.Roster.Split))).Count
        End Function

        Friend Shared Function SplitString(ByVal text As Object, ByVal separators As Object) As Object
            ' String.Split keeps empty entries, so "a,,b" split on a comma gives three parts, the
            ' middle one empty.
            Return DirectCast(text, String).Split(DirectCast(separators, Char()))
        End Function

        Friend Shared Function GetSiteStaffList2(ByVal siteFiles As Object) As Object
            Return DirectCast(siteFiles, clsSiteFiles).Site_Stafflist()
        End Function

        Friend Shared Function IndexOfStaff(ByVal staffList As Object, ByVal staffCode As Object, ByVal IncludeTerminated As Boolean) As Integer
            Return StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(DirectCast(staffList, ObsaTo.Core.StaffList), DirectCast(staffCode, String), IncludeTerminated)
        End Function

        Friend Shared Function GetSiteGroups(ByVal siteFiles As Object, ByVal frm As Object) As Object
            Return DirectCast(siteFiles, clsSiteFiles).Site_Groups_V1(DirectCast(frm, System.Windows.Forms.Form))
        End Function

        Friend Shared Function GetNow() As Date
            ' Returns local time, not UTC.
            Return Now
        End Function

        Friend Shared Function GetGroupsAt(ByVal groups As Object, ByVal PeriodStartDate As Date) As Object
            Return DirectCast(groups, clGroups).At(PeriodStartDate)
        End Function

        Friend Shared Function ParseDate(ByVal text As Object) As Date
            ' CDate parses with the current culture and throws InvalidCastException when the text
            ' is not a recognisable date.
            Return CDate(DirectCast(text, String))
        End Function

        Friend Shared Function GetRows(ByVal grid As Object) As Object
            Return DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows
        End Function

        Friend Shared Function GetFixedRowCount(ByVal rows As Object) As Integer
            Return DirectCast(rows, C1.Win.C1FlexGrid.RowCollection).Fixed
        End Function

        Friend Shared Function GetFrozenCount(ByVal rows As Object) As Integer
            ' Casts to RowColCollection, the type that declares Frozen, so a RowCollection from
            ' GetRows is accepted here.
            Return DirectCast(rows, C1.Win.C1FlexGrid.RowColCollection).Frozen
        End Function

        Friend Shared Function IsObjectEqual(ByVal a As Object, ByVal b As Object, ByVal textCompare As Boolean) As Boolean
            ' Uses the late-bound rules of the VB = operator on Objects; textCompare makes string
            ' comparison case-insensitive.
            Return Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectEqual(a, b, textCompare)
        End Function

        Friend Shared Function GetGridCell(ByVal grid As Object, ByVal row As Integer, ByVal col As Object) As Object
            Return DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase)(row, DirectCast(col, String))
        End Function

        Friend Shared Function FormatValue3(ByVal value As Object, ByVal formatText As Object) As Object
            Return Format(value, DirectCast(formatText, String))
        End Function

        Friend Shared Function CopyObjectValue(ByVal value As Object) As Object
            ' Returns the argument unchanged.
            Return value
        End Function

        Friend Shared Sub SetGridCell(ByVal grid As Object, ByVal row As Integer, ByVal col As Object, ByVal value As Object)
            ' The column is addressed by its key string, so the key must match an existing grid
            ' column.
            DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase)(row, DirectCast(col, String)) = value
        End Sub
    End Class

    Partial Public Class frmRGRosterHoursRENNEVEL
        Inherits frmRGRosteredHours

        Private Shared _instance As frmRGRosterHoursRENNEVEL

        Private _utils As Utils

        Private _dates As List(Of Date)
        Private _headerText As String

        ''' <summary>
        ''' The list and utility object are created here, so they are set before FormLoad runs.
        ''' </summary>
        Public Sub New()
            _utils = New Utils
            _dates = New List(Of Date)
            _headerText = CStr(GetIndexedValue(409058))
        End Sub

        Public Sub FormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
            ' The prefix is added before BaseReportId copies ReportID, so both hold the prefixed
            ' value: a ReportID of "X" with prefix text "P" leaves both as "PX".
            ReportID = CStr(GetIndexedValue(1036940)) & ReportID
            BaseReportId = ReportID
            ' Title and base name come from the same string-table id, so they always show the same
            ' text.
            ReportTitle = CStr(GetIndexedValue(1036948))
            BaseReportName = CStr(GetIndexedValue(1036948))
            SetVisible(GetTimesControl(Me), False)
            ' Totals are recalculated whenever the report is ready and again after each grid sort.
            AddHandler ReportReady, AddressOf DoTotals
            AddHandler ReportGrid.AfterSort, AddressOf OnGridSort
        End Sub

        Private Sub RefreshTotals()
            DoTotals()
        End Sub

        Friend Shared Function GetIndexedValue(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function

        Friend Shared Function GetStaffRecord(ByVal siteFiles As Object, ByVal staffCode As Object) As Object
            ' Forwards to the other form's wrapper, so the argument types and cast failures are
            ' the same as there.
            Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetStaffRecord(siteFiles, staffCode)
        End Function

        Friend Shared Function GetUniqueItem(ByVal items As Object, ByVal index As Integer) As Object
            Return Global.CompilerShims.RosterHelpers.GetUniqueItem(items, index)
        End Function

        Friend Shared Sub SetPageBreak(ByVal columnProperties As Object, ByVal value As Boolean)
            Global.WelroDex.frmRGMultiSiteTimeSheet.SetPageBreak(columnProperties, value)
        End Sub

        Friend Shared Function GetReportGroup(ByVal target As Object) As Object
            Return DirectCast(target, frmRGRosterHoursRENNEVEL).ReportGroup
        End Function

        Friend Shared Function GetTimesControl(ByVal target As Object) As Object
            ' The times control is read from this form type, so the target passed in must be a
            ' frmRGRosterHoursRENNEVEL.
            Return DirectCast(target, frmRGRosterHoursRENNEVEL).rdTimes
        End Function

        Friend Shared Sub SetAllowFiltering(ByVal target As Object, ByVal value As Boolean)
            ' Casts to C1FlexGrid rather than C1FlexGridBase, so the target must be the full grid
            ' control.
            DirectCast(target, C1.Win.C1FlexGrid.C1FlexGrid).AllowFiltering = value
        End Sub

        Friend Shared Sub SetNumericAction(ByVal target As Object, ByVal value As clGRidActions.ClColumnProperties.ecolNumericActions)
            DirectCast(target, clGRidActions.ClColumnProperties).NumericAction = value
        End Sub

        Friend Shared Sub SetVisible(ByVal target As Object, ByVal value As Boolean)
            DirectCast(target, Control).Visible = value
        End Sub

        Friend Shared Sub SetAllowSorting(ByVal target As Object, ByVal value As Boolean)
            DirectCast(target, FlexGroupControl).AllowSorting = value
        End Sub

        Friend Shared Function EscapeSqlText(ByVal utils As Object, ByVal value As Object) As Object
            ' CStr converts the value to text before it is handed to EscapeSql, so a non-string
            ' value such as a number is accepted.
            Return DirectCast(utils, Global.WelroDex.Utils).EscapeSql(CStr(value))
        End Function
    End Class


#End Region

End Class
End Namespace
