' Fills the clock-on role report grid by merging up to four time sources for the date range on the
' form's pickers: rostered shifts, clock-in and clock-out records, paid timesheet days and booked
' leave. Each source has its own check box. The roster, clock and paid sources load only files
' dated within 14 days either side of the range, and turn each day of a file into a date by
' counting a day offset from the file date. Every source appends rows to the shared _reportTable
' through AddTimeItem, and all four choose the role text by the same department and combine check
' boxes. The staff combo is rebuilt first from the staff list. The grid is bound to _reportTable
' only after all enabled sources have added their rows.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Drawing.Printing
Imports C1.C1Pdf
Imports System.ServiceModel
Imports System.IO.Compression
Imports System.Xml.XPath

Namespace WelroDex

    Partial Public Class ClockOnRoleReport
        Inherits Form

        ''' <summary>
        ''' Appends report rows for the current picker range. SiteCode selects which site's clock
        ''' file is read. The value passed as mstaff is never read, because it is replaced by a list
        ''' converted from stfapi before its first use.
        ''' </summary>
        Public Sub Get_Roster_Clock_Paid_Info(ByVal SiteCode As String, ByVal mstaff As clStaff, ByVal stfapi As ObsaTo.Core.StaffList, ByVal Mystaffext As clStaffExt)
            Dim startDate As Date
            Dim endDate As Date
            Dim rosterFileDates As List(Of String)
            Dim roster As clRoster
            Dim dayOffset As Integer
            Dim keyPrefix As String
            Dim periodDates As List(Of String)
            Dim fileList As List(Of String)
            Dim staffTable As DataTable
            Dim newRow As DataRow
            Dim staffCombo As ComboBox
            Dim wasLoading As Boolean
            Dim workDate As Date

            Dim rosterIndex As Integer
            Dim periodIndex As Integer
            Dim rosterDate As Date
            Dim rosterV1 As SolriNia.Core.Roster
            Dim rosterV2 As ObsaTo.Core.Roster
            Dim splitIndex As Integer
            Dim printDay As clRoster.clDay
            Dim staffCode As String
            Dim startText As String
            Dim endText As String
            Dim startTimeText As String
            Dim endTimeText As String
            Dim startAdd As Integer
            Dim endAdd As Integer
            Dim displayName As String
            Dim reportName As String
            Dim roleText As String
            Dim hourValue As Double
            Dim splitMinutes As Integer
            Dim splitNo As Integer

            Dim fileIndex As Integer
            Dim fileDate As String
            Dim clockDateIndex As Integer
            Dim clockFileIndex As Integer
            Dim clockTimes As clClockTimes
            Dim clockDay As clClockTimes.clDay
            Dim entryDate As Date
            Dim minutesWorked As Double
            Dim timeList As String
            Dim timeIndex As Integer
            Dim inText As String
            Dim outText As String
            Dim inTime As String
            Dim outTime As String
            Dim clockRole As String
            Dim defaultDept As String
            Dim staffIndex As Integer
            Dim staffItem As ObsaTo.Core.StaffListItem

            Dim listIndex As Integer
            Dim listDate As String
            Dim paidIndex As Integer
            Dim submitted As clSubmitted
            Dim timesheet As ObsaTo.Core.Timesheet
            Dim paidSplitIndex As Integer
            Dim paidSplitNo As Integer
            Dim dayMinutes As Double
            Dim splitTimes As String
            Dim paidStart As String
            Dim paidEnd As String
            Dim paidStartValue As String
            Dim paidEndValue As String
            Dim paidStartAdd As Integer
            Dim paidEndAdd As Integer
            Dim paidRole As String

            Dim leaveDates As List(Of clsLeaveDates.clsLeaveDate)
            Dim leaveIndex As Integer
            Dim leave As clsLeaveDates.clsLeaveDate
            Dim leaveStaffCode As String
            Dim leaveStart As String
            Dim leaveEnd As String
            Dim leaveStartValue As String
            Dim leaveEndValue As String
            Dim leaveStartAdd As Integer
            Dim leaveEndAdd As Integer
            Dim leaveRole As String

            ' The start picker value is formatted with resource 17108 and parsed back, so only
            ' what that format holds survives. startDate is the inclusive lower bound in every
            ' section.
            startDate = CDate(FormatValue(GetPickerDate(GetStartDatePicker(Me)), StringTable.StringTable.GetMessageText(17108)))
            ' Only the dates in this list are used, to choose which roster files are read further
            ' down.
            rosterFileDates = _comodMain.GetRosterFileDates(Nothing, startDate, False, False, True, True, Cloud.Session.modSession.enumStatus.Submitted, True, False, Nothing)
            roster = Nothing
            ' The roster section treats endDate as exclusive, so one day is added next. With an
            ' end picker of 31 March, a roster day dated 31 March passes the day test below and 1
            ' April does not.
            endDate = ParseDate(FormatValue(GetPickerDate(GetEndDatePicker(Me)), StringTable.StringTable.GetMessageText(17108)))
            endDate = AddDateInterval(DateInterval.Day, 1, endDate)
            dayOffset = 0
            workDate = GetCurrentTime()
            keyPrefix = App.RosterHelpers.DefaultSiteName
            periodDates = New List(Of String)
            ' From here on, mstaff is the printable staff list built from stfapi, and every
            ' display name and report name below is looked up in it.
            mstaff = CType(ConvertStaffForPrinting(stfapi), clStaff)

            'Make sure every staff member is in the staff list.
            staffTable = CType(CType(GetStaffListCombo(Me), ComboBox).DataSource, DataTable)
            ' Adds a row to the combo's table for each staff member whose code matches no existing
            ' row. The filter is built from resource texts around the code, with the resource
            ' 32296 text in the code replaced by the resource 32344 text.
            For Each staffEntry As clStaff.Entry In mstaff
                If staffTable.Select(CStr(ConcatThreeStrings(GetResourceText(495898), staffEntry.Code.Replace(CStr(GetResourceText(32296)), CStr(GetResourceText(32344))), StringTable.StringTable.GetMessageText(32296)))).Length = 0 Then
                    newRow = CType(CreateDataRow(staffTable), DataRow)
                    SetDataRowField(newRow, StringTable.StringTable.GetMessageText(245602), staffEntry.Code)
                    ' The name is built with the negation of the ShowSurnameLast location option
                    ' as its first argument.
                    SetDataRowField(newRow, GetResourceText(29224), staffEntry.FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False))
                    AddDataRow(GetTableRows(staffTable), newRow)
                End If
            Next
            ' Rows are re-selected ordered by the resource 29224 column and copied into a new
            ' table, so the combo gets a sorted copy rather than the table it was bound to.
            ' CopyToDataTable throws on an empty sequence, so this step relies on the table
            ' holding at least one row.
            staffTable = CType(SelectTableRows(staffTable, "", StringTable.StringTable.GetMessageText(29224)), IEnumerable(Of DataRow)).CopyToDataTable()
            staffCombo = CType(GetStaffListCombo(Me), ComboBox)
            Try
                ' IsLoaded is set to True while the new source and members are assigned and the
                ' selection is cleared. If it was False on entry, it is put back to False
                ' afterwards.
                wasLoading = Not IsLoaded
                If Not IsLoaded Then IsLoaded = True
                staffCombo.DataSource = staffTable
                SetDisplayMember(staffCombo, GetResourceText(29224))
                staffCombo.ValueMember = CStr(GetResourceText(245602))
                ' Index -1 leaves no staff member selected after the rebinding.
                SetSelectedIndex(staffCombo, -1)
                If wasLoading Then IsLoaded = False
            Catch ex As Exception
            End Try
            staffCombo = Nothing

            'Rostered times
            If IsCheckBoxChecked(GetShowRosterCheck(Me)) Then
                ' Collects roster file dates from 14 days before startDate to 14 days after
                ' endDate, both inclusive. A roster file covers several days counted from its own
                ' date, so a file dated before the range can still hold days inside it. With
                ' startDate 10 March, a file dated 1 March is kept because it is not earlier than
                ' 24 February. Because endDate already carries the extra day, the upper limit is
                ' 15 days after the picker's end.
                For rosterIndex = 0 To GetListCount(rosterFileDates) - 1
                    If Date.Compare(ParseDate(rosterFileDates(rosterIndex)), DateAdd(DateInterval.Day, -14, startDate)) >= 0 And CompareDates(ParseDate(rosterFileDates(rosterIndex)), AddDateInterval(DateInterval.Day, 14, endDate)) <= 0 Then
                        ' Dates are stored re-formatted with resource 12760. That text is what the
                        ' sort orders and what is parsed back when each roster is read.
                        periodDates.Add(CStr(FormatValue(CDate(rosterFileDates(rosterIndex)), GetResourceText(12760))))
                    End If
                    ' Sorting runs on every pass, so the list is ordered once the loop ends. The
                    ' order is that of the strings, not of the parsed dates.
                    SortStringList(periodDates)
                Next

                ' If departments cannot be read, the method returns at once. That skips the clock,
                ' paid and leave sections and the grid binding at the end.
                If Not _comodSerialise.ReadDepartments(Nothing, False, False, True) Then Return

                For periodIndex = 0 To GetListCount(periodDates) - 1
                    rosterDate = ParseDate(periodDates(periodIndex))
                    rosterV1 = Nothing
                    rosterV2 = Nothing
                    ' A failed roster read also returns from the whole method. Rows already added
                    ' for earlier rosters stay in _reportTable, but the grid is not rebound in
                    ' this call.
                    If Not _comodSerialise.ReadRoster(Nothing, rosterDate, mstaff, stfapi, rosterV1, Nothing, rosterV2, Nothing, roster, False, True, False, True, True, False) Then Return
                    ' The printable roster is built from rosterDate and rosterV2 as ReadRoster
                    ' left it, and it replaces whatever ReadRoster put in roster.
                    roster = CType(ConvertRosterForPrinting(rosterDate, rosterV2), clRoster)

                    'Keep only the selected roles.
                    If _reportType = 0 AndAlso SelectedItems.Count > 0 Then
                        For Each rosterDay As clRoster.clDay In roster.rawDays
                            For Each rosterRow As clRoster.clRow In rosterDay.Rows
                                ' Walking the indices downwards means a removal never shifts an
                                ' index still to be visited.
                                For splitIndex = GetSplitCount(rosterRow.Splits) - 1 To 0 Step -1
                                    If Not SelectedItems.Contains(rosterRow.Splits(splitIndex).RoleType) Then
                                        RemoveSplitAt(rosterRow.Splits, splitIndex)
                                    End If
                                Next
                            Next
                        Next
                    End If

                    ' Only rosters dated after the date parsed from resource 495918 produce rows.
                    ' For any other roster, its date is written to the console and nothing is
                    ' added.
                    If CompareDates(ParseDate(FormatValue(rosterDate, GetResourceText(17108))), ParseDate(GetResourceText(495918))) > 0 Then
                        dayOffset = 0
                        ' The nth entry of rawDays is dated rosterDate plus n days. dayOffset
                        ' counts every day, including days outside the range, to keep that
                        ' mapping.
                        For Each printDay In roster.rawDays
                            workDate = AddDateInterval(DateInterval.Day, dayOffset, rosterDate)
                            dayOffset += 1
                            ' Reports days from startDate inclusive up to endDate exclusive.
                            If CompareDates(workDate, startDate) >= 0 And CompareDates(workDate, endDate) < 0 Then
                                For Each printRow As clRoster.clRow In printDay.Rows
                                    splitMinutes = 0
                                    ' Rows with no splits or an empty staff code produce nothing.
                                    If GetSplitCount(printRow.Splits) <> 0 AndAlso Not IsEmptyText(printRow.StaffCode) Then
                                        For splitNo = 0 To printRow.Splits.Count - 1
                                            staffCode = printRow.StaffCode
                                            ' The start text comes from FormatTime and the end
                                            ' text from the span's own ToString, and both go
                                            ' through the same steps. An hour offset of 12 is
                                            ' chosen when the text ends with the resource 29728
                                            ' text and its first two characters are not the
                                            ' resource 210460 text. Both marker texts are then
                                            ' removed.
                                            startText = CStr(FormatTime(printRow.Splits(splitNo).Span.StartTime))
                                            endText = printRow.Splits(splitNo).Span.EndTime.ToString()
                                            startTimeText = ""
                                            endTimeText = ""
                                            startAdd = 0
                                            endAdd = 0
                                            If EndsWithText(startText, GetResourceText(29728)) And CStr(GetLeftText(startText, 2)) <> CStr(GetResourceText(210460)) Then
                                                startAdd = 12
                                            End If
                                            If EndsWithText(endText, GetResourceText(29728)) And CompareTextValues(GetLeftText(endText, 2), GetResourceText(210460), False) <> 0 Then
                                                endAdd = 12
                                            End If
                                            startText = Replace(CStr(ReplaceText(startText, StringTable.StringTable.GetMessageText(29728), "", 1, -1, CompareMethod.Binary)), CStr(GetResourceText(210454)), "", 1, -1, CompareMethod.Binary)
                                            endText = Replace(Replace(endText, CStr(GetResourceText(29728)), "", 1, -1, CompareMethod.Binary), StringTable.StringTable.GetMessageText(210454), "", 1, -1, CompareMethod.Binary)
                                            ' When the text lacks the resource 24932 text, the
                                            ' resource 183492 text is appended. The steps below
                                            ' read the parts before and after ':', so each text
                                            ' must hold a ':' by then, or reading the second part
                                            ' raises an exception.
                                            If Not ContainsText(startText, StringTable.StringTable.GetMessageText(24932)) Then
                                                startText = CStr(ConcatStrings(startText, StringTable.StringTable.GetMessageText(183492)))
                                            End If
                                            If Not endText.Contains(CStr(GetResourceText(24932))) Then
                                                endText &= StringTable.StringTable.GetMessageText(183492)
                                            End If
                                            ' Worked example: with a start offset of 12 and a
                                            ' start text whose part before ':' is 3, hourValue is
                                            ' 15. startTimeText then becomes 15, the resource
                                            ' 24932 text and the original minute part.
                                            hourValue = startAdd + ParseNumber(CType(SplitText(startText, New Char() {":"c}), Object())(0))
                                            startTimeText = CStr(ConcatThreeStrings(hourValue.ToString(), StringTable.StringTable.GetMessageText(24932), startText.Split(New Char() {":"c})(1)))
                                            hourValue = endAdd + ParseNumber(endText.Split(New Char() {":"c})(0))
                                            endTimeText = String.Concat(hourValue.ToString(), StringTable.StringTable.GetMessageText(24932), CStr(CType(SplitText(endText, New Char() {":"c}), Object())(1)))
                                            ' An end hour up to 23 is dated workDate. A larger
                                            ' hour is replaced by the resource 495958 text
                                            ' followed by the minute part and dated the next day,
                                            ' so the end falls on the following calendar day.
                                            If ParseNumber(CType(SplitText(endTimeText, New Char() {":"c}), Object())(0)) <= 23 Then
                                                endTimeText = CStr(ConcatThreeStrings(Format(workDate, StringTable.StringTable.GetMessageText(67538)), StringTable.StringTable.GetMessageText(4832), endTimeText))
                                            Else
                                                endTimeText = String.Concat(CStr(GetResourceText(495958)), CStr(CType(SplitText(endTimeText, New Char() {":"c}), Object())(1)))
                                                endTimeText = CStr(ConcatThreeStrings(FormatValue(AddDateInterval(DateInterval.Day, 1, workDate), GetResourceText(67538)), GetResourceText(4832), endTimeText))
                                            End If
                                            ' The start is always dated workDate. Dates are
                                            ' written with resource 67538 and joined to the time
                                            ' by the resource 4832 text, and both texts are parsed
                                            ' back to Date when the row is added.
                                            startTimeText = CStr(ConcatThreeStrings(Format(workDate, CStr(GetResourceText(67538))), GetResourceText(4832), startTimeText))
                                            keyPrefix = CStr(ConcatThreeStrings(App.RosterHelpers.DefaultSiteName, GetResourceText(25248), printRow.Splits(splitNo).RoleType))
                                            ' displayName and reportName differ only in the last
                                            ' FullNameFromCode argument, and both are stored on
                                            ' the row.
                                            displayName = mstaff.FullNameFromCode(staffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)
                                            reportName = mstaff.FullNameFromCode(staffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, False)
                                            roleText = printRow.Splits(splitNo).RoleType
                                            ' The row's minutes come from the split's span, not
                                            ' from the rebuilt texts, so the minute count does not
                                            ' depend on the conversion above.
                                            splitMinutes = GetPeriodMinutes(printRow.Splits(splitNo).Span)
                                            ' This role text rule is shared by all four sections.
                                            ' With the departments box unchecked, the role type is
                                            ' shown. With it checked, the department is shown
                                            ' instead, or the department, the resource 17368 text
                                            ' and the role joined together when the combine box is
                                            ' also checked.
                                            If IsCheckBoxChecked(chkDepts) Then
                                                If IsCheckBoxChecked(chkCombineRoleandDept) Then
                                                    roleText = CStr(ConcatThreeStrings(printRow.Splits(splitNo).Department, StringTable.StringTable.GetMessageText(17368), roleText))
                                                Else
                                                    roleText = printRow.Splits(splitNo).Department
                                                End If
                                            End If
                                            ' Each roster split becomes one row tagged with the
                                            ' resource 495968 text, and its date column is
                                            ' workDate formatted with resource 17108.
                                            AddTimeItem(_reportTable, App.RosterHelpers.DefaultSiteName, StringTable.StringTable.GetMessageText(495968), CStr(FormatValue(workDate, StringTable.StringTable.GetMessageText(17108))), displayName, roleText, ParseDate(startTimeText), ParseDate(endTimeText), splitMinutes, reportName)
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    Else
                        Console.WriteLine(rosterDate)
                    End If
                Next
            End If

            'Clocked times
            If IsCheckBoxChecked(GetShowClockCheck(Me)) Then
                ' The clock section re-reads the pickers, and here endDate gets no extra day. Days
                ' are compared with <= 0, so the picker's end date itself is included.
                dayOffset = 0
                startDate = CDate(Format(dtpStartDate.Value, CStr(GetResourceText(17108))))
                endDate = ParseDate(Format(CType(GetEndDatePicker(Me), DateTimePicker).Value, CStr(GetResourceText(17108))))
                fileList = _comodSerialise.GetLocalClockFileList()
                periodDates.Clear()
                For fileIndex = 0 To fileList.Count - 1
                    ' File names are taken to start with a date before the first '.', which is
                    ' what the window test parses. A name whose first part is not a date makes
                    ' CDate raise an exception, which ends the method.
                    fileDate = CStr(CType(SplitText(fileList(fileIndex), New Char() {"."c}), Object())(0))
                    ' This is the same 14-day window as for the roster files, applied to endDate
                    ' without the extra day.
                    If CompareDates(CDate(fileDate), AddDateInterval(DateInterval.Day, -14, startDate)) >= 0 And CompareDates(ParseDate(fileDate), DateAdd(DateInterval.Day, 14, endDate)) <= 0 Then
                        periodDates.Add(fileDate)
                    End If
                    SortStringList(periodDates)
                Next

                For clockDateIndex = 0 To GetListCount(periodDates) - 1
                    clockFileIndex = -1
                    workDate = CDate(periodDates(clockDateIndex))
                    clockTimes = New clClockTimes
                    ' When payroll is centralised and this location is the payroll bureau, the
                    ' clock file is read by the centralised reader into the clClockTimes created
                    ' above. Otherwise the result of ReadLocalClockFile replaces that object.
                    If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        _comodSerialise.CentralisedReadClockFile(Me, False, SiteCode, workDate, clockTimes, True, True)
                    Else
                        clockTimes = _comodSerialise.ReadLocalClockFile(SiteCode, workDate, False, clockFileIndex, False, False)
                    End If
                    ' Days are mapped to dates by counting from the file date. dayOffset advances
                    ' at the end of every day, whether or not that day was in range.
                    dayOffset = 0
                    For Each clockDay In clockTimes.Days
                        ' Both bounds are inclusive.
                        If CompareDates(AddDateInterval(DateInterval.Day, dayOffset, workDate), startDate) >= 0 And CompareDates(AddDateInterval(DateInterval.Day, dayOffset, workDate), endDate) <= 0 Then
                            For Each entry As clClockTimes.clEntry In clockDay.Entries
                                entry.ClockTimes(0).Time.ToString()
                                FormatTime(entry.ClockTimes(GetClockCount(entry.ClockTimes) - 1).Time)
                                ' entryDate is the calendar date of this clock day. It fills the
                                ' row's date column and dates the pairs that cross midnight.
                                entryDate = AddDateInterval(DateInterval.Day, dayOffset, workDate)
                                keyPrefix = CStr(ConcatThreeStrings(App.RosterHelpers.DefaultSiteName, GetResourceText(25248), entry.ClockTimes(0).ClockedIntoRole))
                                BuildKey(keyPrefix, entry.StaffCode, AddDateInterval(DateInterval.Day, dayOffset, workDate))
                                minutesWorked = 0
                                If ContainsText(entry.StaffCode, StringTable.StringTable.GetMessageText(495996)) Then
                                    entry.StaffCode = entry.StaffCode
                                End If
                                timeList = ""
                                ' Clock times are read two at a time: each even position opens a
                                ' pair and the next position closes it. timeList gathers a
                                ' printable list of the pairs, with the resource 496010 text
                                ' appended in place of a closing time when the count is odd.
                                For timeIndex = 0 To GetClockCount(entry.ClockTimes) - 1 Step 2
                                    timeList = CStr(ConcatStrings(timeList, entry.ClockTimes(timeIndex).Time.ToString()))
                                    If timeIndex + 1 > GetClockCount(entry.ClockTimes) - 1 Then
                                        timeList = CStr(ConcatStrings(timeList, GetResourceText(496010)))
                                    Else
                                        timeList = CStr(ConcatThreeStrings(timeList, GetResourceText(17368), FormatTime(entry.ClockTimes(timeIndex + 1).Time)))
                                    End If
                                    timeList = CStr(ConcatStrings(timeList, StringTable.StringTable.GetMessageText(12150)))

                                    'A clock in followed by a clock out makes one shift.
                                    If timeIndex + 1 <= entry.ClockTimes.Count - 1 AndAlso entry.ClockTimes(timeIndex).IsClockIn AndAlso Not entry.ClockTimes(timeIndex + 1).IsClockIn Then
                                        ' An hour of 24 or more is reduced by 24, so an hour of 25
                                        ' is treated as 1.
                                        inText = GetTimeHour(entry.ClockTimes(timeIndex).Time).ToString()
                                        If ParseNumber(inText) >= 24 Then
                                            hourValue = ParseNumber(inText) - 24
                                            inText = hourValue.ToString()
                                        End If
                                        ' The minute is appended as a bare number without zero
                                        ' padding.
                                        inText = CStr(ConcatThreeStrings(inText, GetResourceText(24932), GetTimeMinute(entry.ClockTimes(timeIndex).Time).ToString()))
                                        outText = GetTimeHour(entry.ClockTimes(timeIndex + 1).Time).ToString()
                                        If ParseNumber(outText) >= 24 Then
                                            hourValue = Val(outText) - 24
                                            outText = hourValue.ToString()
                                        End If
                                        outText = String.Concat(outText, CStr(GetResourceText(24932)), entry.ClockTimes(timeIndex + 1).Time.Minute.ToString())
                                        ' If the in hour is greater than the out hour, the pair
                                        ' crosses midnight. The in time is then dated entryDate and
                                        ' the out time the following day. For example, in 22:0 and
                                        ' out 6:0 become two dated texts 480 minutes apart. When
                                        ' the pair does not cross midnight, both texts stay
                                        ' undated.
                                        If ParseNumber(CType(SplitText(inText, New Char() {":"c}), Object())(0)) > ParseNumber(CType(SplitText(outText, New Char() {":"c}), Object())(0)) Then
                                            inText = String.Concat(CStr(FormatValue(entryDate, StringTable.StringTable.GetMessageText(496020))), CStr(GetResourceText(4832)), inText)
                                            outText = String.Concat(CStr(FormatValue(AddDateInterval(DateInterval.Day, 1, entryDate), StringTable.StringTable.GetMessageText(496020))), CStr(GetResourceText(4832)), outText)
                                        End If
                                        ' minutesWorked is set from each in/out pair, so every row
                                        ' added for the entry carries only that pair's minutes.
                                        minutesWorked = GetDateDifference(DateInterval.Minute, CDate(inText), CDate(outText), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                                        inTime = inText
                                        outTime = outText
                                        keyPrefix = App.RosterHelpers.DefaultSiteName
                                        displayName = mstaff.FullNameFromCode(entry.StaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)
                                        reportName = mstaff.FullNameFromCode(entry.StaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, False)
                                        ' Every pair of an entry is reported under the role of the
                                        ' entry's first clock time, and under that time's
                                        ' department when departments are shown.
                                        clockRole = entry.ClockTimes(0).ClockedIntoRole
                                        defaultDept = ""
                                        ' Looks up the staff member's first department in the site
                                        ' info for the current user. The scan stops at the first
                                        ' matching item that has departments. A matching item with
                                        ' none resets defaultDept to empty and the scan goes on,
                                        ' so a later item with the same code can still supply a
                                        ' department.
                                        For staffIndex = 0 To GetStaffListCount(stfapi.Items) - 1
                                            staffItem = stfapi.Items(staffIndex)
                                            If CStr(GetStaffItemCode(staffItem)) = entry.StaffCode Then
                                                If staffItem.SiteInfo(App.RosterHelpers.CurrentUsername).Departments.Count > 0 Then
                                                    defaultDept = CStr(ConvertToText(staffItem.SiteInfo(App.RosterHelpers.CurrentUsername).Departments(0)))
                                                    Exit For
                                                End If
                                                defaultDept = ""
                                            End If
                                        Next
                                        If IsCheckBoxChecked(GetDeptsCheck(Me)) Then
                                            ' An empty department on the first clock time is
                                            ' filled with the default. This changes the loaded
                                            ' clock entry itself, so later pairs of the same entry
                                            ' see the filled value.
                                            If CompareTextValues(entry.ClockTimes(0).Department, "", False) = 0 Then
                                                entry.ClockTimes(0).Department = defaultDept
                                            End If
                                            If chkCombineRoleandDept.Checked Then
                                                clockRole = CStr(ConcatThreeStrings(entry.ClockTimes(0).Department, StringTable.StringTable.GetMessageText(17368), clockRole))
                                            Else
                                                clockRole = entry.ClockTimes(0).Department
                                            End If
                                        End If
                                        ' Clock rows are tagged with the resource 226374 text, and
                                        ' their start and end are the pair texts parsed back to
                                        ' Date.
                                        AddTimeItem(_reportTable, App.RosterHelpers.DefaultSiteName, StringTable.StringTable.GetMessageText(226374), CStr(FormatValue(entryDate, StringTable.StringTable.GetMessageText(17108))), displayName, clockRole, ParseDate(inTime), ParseDate(outTime), minutesWorked, reportName)
                                    End If
                                Next
                            Next
                        End If
                        dayOffset += 1
                    Next
                Next
            End If

            'Paid times
            If IsCheckBoxChecked(GetShowPaidCheck(Me)) Then
                ' The paid section re-reads the pickers and uses the same inclusive range as the
                ' clock section.
                dayOffset = 0
                startDate = CDate(Format(GetPickerDate(GetStartDatePicker(Me)), StringTable.StringTable.GetMessageText(17108)))
                endDate = ParseDate(FormatValue(GetPickerDate(GetEndDatePicker(Me)), GetResourceText(17108)))
                fileList = New List(Of String)
                fileList.AddRange(_comodMain.GetTimesheetFileList(False))
                ClearStringList(periodDates)
                ' Timesheet file names are handled like clock file names. The part before the
                ' first '.' is parsed as a date and kept when it lies within the 14-day window.
                For listIndex = 0 To GetListCount(fileList) - 1
                    listDate = CStr(CType(SplitText(fileList(listIndex), New Char() {"."c}), Object())(0))
                    If CompareDates(ParseDate(listDate), AddDateInterval(DateInterval.Day, -14, startDate)) >= 0 And CompareDates(ParseDate(listDate), AddDateInterval(DateInterval.Day, 14, endDate)) <= 0 Then
                        periodDates.Add(listDate)
                    End If
                    SortStringList(periodDates)
                Next

                For paidIndex = 0 To GetListCount(periodDates) - 1
                    workDate = ParseDate(periodDates(paidIndex))
                    submitted = New clSubmitted
                    timesheet = Nothing
                    ' Each timesheet is read for the session user and the file date. The
                    ' clSubmitted converted from it replaces the empty one created just before,
                    ' and its rows and days are walked below.
                    _comodSerialise.StandAloneReadTimesheet(Nothing, Cloud.Session.modSession.Username, workDate, Nothing, timesheet, submitted, False, True, True)
                    submitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(workDate, timesheet, False, Nothing)
                    dayOffset = 0
                    _comodMain.Clone(Of clSubmitted)(submitted)

                    'Keep only the selected roles.
                    If _reportType = 0 AndAlso GetListCount(SelectedItems) > 0 Then
                        For Each submittedRow As clSubmitted.clRow In submitted.Rows
                            For Each submittedDay As clSubmitted.clDay In submittedRow.Days
                                For paidSplitIndex = submittedDay.PaidSplits.Count - 1 To 0 Step -1
                                    If Not SelectedItems.Contains(submittedDay.PaidSplits(paidSplitIndex).RoleType) Then
                                        submittedDay.PaidSplits.RemoveAt(paidSplitIndex)
                                    End If
                                Next
                            Next
                        Next
                    End If

                    For Each paidRow As clSubmitted.clRow In submitted.Rows
                        ' dayOffset restarts for each staff row because each row's Days list
                        ' starts at the timesheet date.
                        dayOffset = 0
                        For Each paidDay As clSubmitted.clDay In paidRow.Days
                            ' Both bounds are inclusive.
                            If Date.Compare(DateAdd(DateInterval.Day, dayOffset, workDate), startDate) >= 0 And CompareDates(AddDateInterval(DateInterval.Day, dayOffset, workDate), endDate) <= 0 Then
                                keyPrefix = App.RosterHelpers.DefaultSiteName
                                BuildKey(keyPrefix, paidRow.StaffCode, DateAdd(DateInterval.Day, dayOffset, workDate))
                                dayMinutes = GetDayTotalMinutes(paidDay)
                                ' Days whose TotalMinutesInclRoles is zero are skipped. Otherwise
                                ' one row covers the whole day, from the first paid split's start
                                ' to the last split's end, with the minutes from
                                ' GetDayTotalMinutes.
                                If paidDay.TotalMinutesInclRoles <> 0 Then
                                    splitTimes = ""
                                    For paidSplitNo = 0 To GetPaidSplitCount(paidDay.PaidSplits) - 1
                                        splitTimes = CStr(ConcatStrings(splitTimes, FormatTime(paidDay.PaidSplits(paidSplitNo).Span.StartTime)))
                                        splitTimes = String.Concat(splitTimes, CStr(GetResourceText(17368)), CStr(FormatTime(paidDay.PaidSplits(paidSplitNo).Span.EndTime)))
                                        splitTimes = CStr(ConcatStrings(splitTimes, GetResourceText(12150)))
                                    Next
                                    ' Reading the first and the last paid split needs the day to
                                    ' hold at least one split after the role filter.
                                    paidStart = CStr(FormatTime(paidDay.PaidSplits(0).Span.StartTime))
                                    paidEnd = CStr(FormatTime(paidDay.PaidSplits(paidDay.PaidSplits.Count - 1).Span.EndTime))
                                    paidStartValue = ""
                                    paidEndValue = ""
                                    paidStartAdd = 0
                                    paidEndAdd = 0
                                    ' The offset of 12 and the marker removal follow the same rule
                                    ' as the roster section, applied to the day's first start and
                                    ' last end.
                                    If EndsWithText(paidStart, GetResourceText(29728)) And CompareTextValues(Strings.Left(paidStart, 2), StringTable.StringTable.GetMessageText(210460), False) <> 0 Then
                                        paidStartAdd = 12
                                    End If
                                    If EndsWithText(paidEnd, GetResourceText(29728)) And CompareTextValues(GetLeftText(paidEnd, 2), StringTable.StringTable.GetMessageText(210460), False) <> 0 Then
                                        paidEndAdd = 12
                                    End If
                                    paidStart = CStr(ReplaceText(ReplaceText(paidStart, GetResourceText(29728), "", 1, -1, CompareMethod.Binary), GetResourceText(210454), "", 1, -1, CompareMethod.Binary))
                                    paidEnd = Replace(CStr(ReplaceText(paidEnd, GetResourceText(29728), "", 1, -1, CompareMethod.Binary)), StringTable.StringTable.GetMessageText(210454), "", 1, -1, CompareMethod.Binary)
                                    If Not paidStart.Contains(CStr(GetResourceText(24932))) Then
                                        paidStart &= CStr(GetResourceText(183492))
                                    End If
                                    If Not paidEnd.Contains(CStr(GetResourceText(24932))) Then
                                        paidEnd &= CStr(GetResourceText(183492))
                                    End If
                                    ' Val reads the leading number of the hour part. Unlike the
                                    ' roster section, the values get no date, and an end hour
                                    ' above 23 is kept as it is.
                                    hourValue = paidStartAdd + Val(CStr(CType(SplitText(paidStart, New Char() {":"c}), Object())(0)))
                                    paidStartValue = CStr(ConcatThreeStrings(hourValue.ToString(), GetResourceText(24932), CType(SplitText(paidStart, New Char() {":"c}), Object())(1)))
                                    hourValue = paidEndAdd + Val(CStr(CType(SplitText(paidEnd, New Char() {":"c}), Object())(0)))
                                    paidEndValue = CStr(ConcatThreeStrings(hourValue.ToString(), GetResourceText(24932), CType(SplitText(paidEnd, New Char() {":"c}), Object())(1)))
                                    ' The row's role and department come from the first paid split
                                    ' only, even when later splits carry other roles.
                                    keyPrefix = CStr(ConcatThreeStrings(App.RosterHelpers.DefaultSiteName, StringTable.StringTable.GetMessageText(25248), paidDay.PaidSplits(0).RoleType))
                                    dayMinutes = GetDayTotalMinutes(paidDay)
                                    displayName = mstaff.FullNameFromCode(paidRow.StaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)
                                    reportName = mstaff.FullNameFromCode(paidRow.StaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, False)
                                    paidRole = paidDay.PaidSplits(0).RoleType
                                    If IsCheckBoxChecked(GetDeptsCheck(Me)) Then
                                        If IsCheckBoxChecked(GetCombineRoleDeptCheck(Me)) Then
                                            paidRole = CStr(ConcatThreeStrings(paidDay.PaidSplits(0).Department, GetResourceText(17368), paidRole))
                                        Else
                                            paidRole = paidDay.PaidSplits(0).Department
                                        End If
                                    End If
                                    ' Paid rows are tagged with the resource 496046 text and dated
                                    ' by the day offset from the timesheet date.
                                    AddTimeItem(_reportTable, App.RosterHelpers.DefaultSiteName, StringTable.StringTable.GetMessageText(496046), CStr(FormatValue(DateAdd(DateInterval.Day, dayOffset, workDate), GetResourceText(17108))), displayName, paidRole, ParseDate(paidStartValue), CDate(paidEndValue), dayMinutes, reportName)
                                End If
                            End If
                            dayOffset += 1
                        Next
                    Next
                Next
            End If

            'Booked leave
            If CType(GetBookedLeaveCheck(Me), CheckBox).Checked Then
                dayOffset = 0
                ' The leave section re-reads both pickers and passes the dates to
                ' getLeaveFromDates, which chooses the leave entries to report.
                startDate = CDate(Format(GetPickerDate(GetStartDatePicker(Me)), CStr(GetResourceText(17108))))
                endDate = CDate(FormatValue(CType(GetEndDatePicker(Me), DateTimePicker).Value, StringTable.StringTable.GetMessageText(17108)))
                ' Leave is loaded for the year of the start picker, and the next line then queries
                ' gLeaveDates.
                _comodMain.LoadLeaveDates(mstaff, Me, GetPickerDate(dtpStartDate).Year.ToString(), False, True)
                leaveDates = _comodMain.gLeaveDates.getLeaveFromDates(startDate, endDate)
                For leaveIndex = 0 To GetLeaveDateCount(leaveDates) - 1
                    leave = leaveDates(leaveIndex)
                    ' The row date is the leave date with its time part dropped.
                    workDate = GetLeaveDate(leaveDates(leaveIndex)).Date
                    leaveStaffCode = CStr(GetLeaveStaffCode(leave))
                    keyPrefix = App.RosterHelpers.DefaultSiteName
                    BuildKey(keyPrefix, leaveStaffCode, workDate)
                    ' Leave with zero minutes adds nothing. Otherwise each split contained in the
                    ' leave's shift data becomes its own row.
                    If GetLeaveMinutes(leave) <> 0 Then
                        For Each leaveSplit As clRoster.clSplit In CType(GetLeaveShiftData(leave), modSubmitted.clShiftStruct).ContainedSplits
                            leaveStart = CStr(FormatTime(leaveSplit.Span.StartTime))
                            leaveEnd = CStr(FormatTime(leaveSplit.Span.EndTime))
                            leaveStartValue = ""
                            leaveEndValue = ""
                            leaveStartAdd = 0
                            leaveEndAdd = 0
                            ' The offset and marker handling is the same as in the roster section,
                            ' and, as in the paid section, the resulting times carry no date.
                            If leaveStart.EndsWith(StringTable.StringTable.GetMessageText(29728)) And CompareTextValues(Strings.Left(leaveStart, 2), StringTable.StringTable.GetMessageText(210460), False) <> 0 Then
                                leaveStartAdd = 12
                            End If
                            If EndsWithText(leaveEnd, StringTable.StringTable.GetMessageText(29728)) And CompareTextValues(GetLeftText(leaveEnd, 2), StringTable.StringTable.GetMessageText(210460), False) <> 0 Then
                                leaveEndAdd = 12
                            End If
                            leaveStart = CStr(ReplaceText(ReplaceText(leaveStart, StringTable.StringTable.GetMessageText(29728), "", 1, -1, CompareMethod.Binary), GetResourceText(210454), "", 1, -1, CompareMethod.Binary))
                            leaveEnd = Replace(CStr(ReplaceText(leaveEnd, StringTable.StringTable.GetMessageText(29728), "", 1, -1, CompareMethod.Binary)), CStr(GetResourceText(210454)), "", 1, -1, CompareMethod.Binary)
                            If Not ContainsText(leaveStart, StringTable.StringTable.GetMessageText(24932)) Then
                                leaveStart &= CStr(GetResourceText(183492))
                            End If
                            If Not ContainsText(leaveEnd, StringTable.StringTable.GetMessageText(24932)) Then
                                leaveEnd = CStr(ConcatStrings(leaveEnd, GetResourceText(183492)))
                            End If
                            hourValue = leaveStartAdd + ParseNumber(leaveStart.Split(New Char() {":"c})(0))
                            leaveStartValue = CStr(ConcatThreeStrings(hourValue.ToString(), GetResourceText(24932), leaveStart.Split(New Char() {":"c})(1)))
                            hourValue = leaveEndAdd + ParseNumber(CType(SplitText(leaveEnd, New Char() {":"c}), Object())(0))
                            leaveEndValue = String.Concat(hourValue.ToString(), CStr(GetResourceText(24932)), CStr(CType(SplitText(leaveEnd, New Char() {":"c}), Object())(1)))
                            keyPrefix = CStr(ConcatThreeStrings(App.RosterHelpers.DefaultSiteName, GetResourceText(25248), leaveSplit.RoleType))
                            displayName = mstaff.FullNameFromCode(leaveStaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)
                            reportName = mstaff.FullNameFromCode(leaveStaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, False)
                            leaveRole = leaveSplit.RoleType
                            If IsCheckBoxChecked(chkDepts) Then
                                If IsCheckBoxChecked(GetCombineRoleDeptCheck(Me)) Then
                                    leaveRole = CStr(ConcatThreeStrings(leaveSplit.Department, GetResourceText(17368), leaveRole))
                                Else
                                    leaveRole = leaveSplit.Department
                                End If
                            End If
                            ' Leave rows are tagged with the resource 495292 text, and their
                            ' minutes come from each split's span.
                            AddTimeItem(_reportTable, App.RosterHelpers.DefaultSiteName, CStr(GetResourceText(495292)), Format(workDate, CStr(GetResourceText(17108))), displayName, leaveRole, CDate(leaveStartValue), ParseDate(leaveEndValue), GetPeriodMinutes(leaveSplit.Span), reportName)
                        Next
                    End If
                Next
            End If

            ' The grid is bound here, after every enabled section has added its rows. An early
            ' return above skips this binding for the call.
            SetGridDataSource(grdExceptions, _reportTable)
        End Sub

    End Class

End Namespace
