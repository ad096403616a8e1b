' Fills the timesheet grid with one row per site, staff member and day by merging three sources in
' turn: roster files, local clock files and submitted timesheets. Each pass first collects file
' dates lying within 14 days either side of the picked range. It then walks the days inside the
' range and writes into the grid row whose key column matches a key built from site name, staff
' code and date, adding a row when none matches. Because every pass builds the same key, the
' rostered, clocked and timesheet columns for one person and day land on a single row, and the
' site, name and date cells are rewritten by each later pass. A failed department or roster read
' ends the method early, so the final startup task runs only after all three passes.
Imports WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmJobsByRole
    Inherits Form

    ''' <summary>
    ''' The mstaff argument is overwritten from stfAPI before use. SiteCode is used only to read
    ''' clock files, while every grid key uses the default site name, so rows from all three passes
    ''' can match.
    ''' </summary>
    Public Sub GetRosterDatesrange(SiteCode As String, mstaff As clStaff, stfAPI As Core.StaffList, WhichGarviDex As clGarviDexSettings)
        Dim dtStart As Date
        Dim rosterDates As List(Of String)
        Dim mroster As clRoster
        Dim dtEnd As Date
        Dim DateKeysWithData As List(Of String)
        Dim mykey As String
        Dim dayoffset As Integer
        Dim mDate As Date
        Dim sitename As String
        Dim LS As List(Of String)
        Dim thisdate As Date
        Dim apiRosterOld As SolriNia.Core.Roster
        Dim apiRoster As Core.Roster
        Dim tempTR As clRoster.clDay
        Dim row As clRoster.clRow
        Dim staffcode As String
        Dim minsrostered As Integer
        Dim outstr As String
        Dim mxfg As C1.Win.C1FlexGrid.C1FlexGrid
        Dim gridrow As Integer
        Dim staffname As String
        Dim filedate As String
        Dim maxfileindex As Integer
        Dim atw As clClockTimes
        Dim lsday As clClockTimes.clDay
        Dim tot As Double
        Dim clockstr As String
        Dim clockin As String
        Dim clockout As String
        Dim timepart As Integer
        Dim adjusted As Double
        Dim ts As clSubmitted
        Dim lochapiTS As Core.Timesheet
        Dim totminsworked As Double
        Dim i As Integer
        Dim d As Integer
        Dim f As Integer
        Dim k As Integer
        Dim jdp As Integer
        Dim jj As Integer

        ' Formats the picker value with a string-table format and parses it back, so the range
        ' bounds keep only what that format keeps.
        dtStart = CDate(Format(GetDatePickerValue(dtpStartDate), StringTable.StringTable.GetMessageText(17108)))
        rosterDates = _comodMain.GetRosterFileDates(Nothing, dtStart, False, False, True, True, CType(0, Cloud.Session.modSession.enumStatus), True, False, Nothing)
        mroster = Nothing
        dtEnd = CDate(Format(GetDatePickerValue(dtpEndDate), StringTable.StringTable.GetMessageText(17108)))
        ' Moves the end bound one day later so the roster pass can test mDate < dtEnd and still
        ' include the whole last picked day. For example, an end of the 10th becomes the 11th, and
        ' a roster day dated the 10th passes.
        dtEnd = DateAdd(DateInterval.Day, 1, dtEnd)
        DateKeysWithData = New List(Of String)

        For i = 0 To rosterDates.Count - 1
            ' A roster file's date is where a run of days begins, so a file dated before dtStart
            ' can still cover days inside the range; hence the 14-day margin. For example, with a
            ' start of the 15th, a file dated the 3rd is kept because it is on or after the 1st.
            ' The upper margin is measured from the already extended dtEnd.
            If CDate(rosterDates(i)) >= DateAdd(DateInterval.Day, -14, dtStart) And CDate(rosterDates(i)) <= DateAdd(DateInterval.Day, 14, dtEnd) Then
                DateKeysWithData.Add(Format(CDate(rosterDates(i)), StringTable.StringTable.GetMessageText(12760)))
            End If
            ' Sorting uses string comparison on the formatted keys, so the files are processed in
            ' the text order of those keys.
            DateKeysWithData.Sort()
        Next

        mstaff = CType(ConvertStaffForPrinting(stfAPI), clStaff)
        dayoffset = 0
        mDate = GetNow()
        sitename = App.RosterHelpers.DefaultSiteName

        If DateKeysWithData.Count = 0 Then
            mDate = mDate
        End If

        ' Departments must load before any roster is read. On failure the grid is left untouched
        ' and RunStartupTask is skipped.
        If Not _comodSerialise.ReadDepartments(Nothing, False, False, True) Then
            Return
        End If

        For d = 0 To DateKeysWithData.Count - 1
            thisdate = CDate(DateKeysWithData(d))
            apiRosterOld = Nothing
            apiRoster = Nothing
            ' A failed read stops the whole method, so rows already written for earlier dates stay
            ' in the grid and the clock and timesheet passes never run.
            If Not _comodSerialise.ReadRoster(Nothing, thisdate, mstaff, stfAPI, apiRosterOld, Nothing, apiRoster, Nothing, mroster, False, True, False, True, True, False) Then
                Return
            End If
            ' The converted roster replaces mroster, which is passed back into ReadRoster for the
            ' next date.
            mroster = CType(ConvertRosterForPrinting(thisdate, apiRoster), clRoster)

            ' Only roster dates after a cutoff date taken from the string table are merged.
            ' Earlier dates are just written to the console.
            If CDate(Format(thisdate, StringTable.StringTable.GetMessageText(17108))) > CDate(StringTable.StringTable.GetMessageText(495918)) Then
                dayoffset = 0
                ' Each raw day is the next consecutive date after the file date. dayoffset is
                ' advanced before the range test, so skipped days still move the date on. For
                ' example, the fourth raw day of a file dated the 3rd is the 6th.
                For Each tempTR In mroster.rawDays
                    mDate = DateAdd(DateInterval.Day, dayoffset, thisdate)
                    dayoffset += 1
                    If mDate >= dtStart And mDate < dtEnd Then
                        For Each row In tempTR.Rows
                            ' Rows without splits are skipped, which also keeps the first-split
                            ' and last-split lookups below in bounds.
                            If row.Splits.Count = 0 Then Continue For

                            ' A missing staff code becomes an empty string so the key and name
                            ' lookup always receive a string.
                            If row.StaffCode Is Nothing Then
                                staffcode = ""
                            Else
                                staffcode = row.StaffCode
                            End If
                            If ContainsText(staffcode, StringTable.StringTable.GetMessageText(495944)) Then
                                staffcode = staffcode
                            End If

                            clockin = row.Splits(0).Span.StartTime.ToString()
                            clockout = row.Splits(row.Splits.Count - 1).Span.EndTime.ToString()
                            outstr = ""
                            ' Builds one text item per split: start time, a separator, end time,
                            ' then a terminator.
                            For jdp = 0 To row.Splits.Count - 1
                                outstr = outstr & TimeToString(row.Splits(jdp).Span.StartTime)
                                outstr = outstr & StringTable.StringTable.GetMessageText(17368) & row.Splits(jdp).Span.EndTime.ToString()
                                outstr = outstr & StringTable.StringTable.GetMessageText(12150)
                            Next
                            ' Stored as hours further down. Dividing an Integer by 60 with / gives
                            ' a Double in VB, so 450 minutes becomes 7.5, not 7.
                            minsrostered = GetMinutesRostered(row)
                            mykey = BuildKey(sitename, staffcode, mDate)

                            mxfg = grdTimeSheets
                            ' Searches the key column from row 0. A negative result means no row
                            ' matches yet, so a blank row is appended and its index is used.
                            gridrow = mxfg.FindRow(mykey, 0, GetColumnIndex(grdTimeSheets.Cols(StringTable.StringTable.GetMessageText(510620))), False, True, False)
                            If gridrow < 0 Then
                                gridrow = GetRowIndex(mxfg.AddItem(""))
                            End If
                            staffname = mstaff.FullNameFromCode(staffcode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(319492)) = sitename
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(29224)) = staffname
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(131624)) = mDate
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(510638)) = outstr
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(510620)) = mykey
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(510670)) = minsrostered / 60
                            mxfg = Nothing
                        Next
                    End If
                Next
            Else
                Console.WriteLine(thisdate)
            End If
        Next

        ' The picker values are read again and dtEnd is not extended here, so the clock and
        ' timesheet passes use an inclusive <= dtEnd test instead.
        dayoffset = 0
        dtStart = CDate(Format(GetDatePickerValue(dtpStartDate), StringTable.StringTable.GetMessageText(17108)))
        dtEnd = CDate(Format(GetDatePickerValue(dtpEndDate), StringTable.StringTable.GetMessageText(17108)))
        LS = _comodSerialise.GetLocalClockFileList()
        ClearStringList(DateKeysWithData)

        For f = 0 To LS.Count - 1
            ' The date is the file name text before the first dot. Names whose prefix is not a
            ' date are ignored.
            filedate = LS(f).Split("."c)(0)
            If IsDateValue(filedate) Then
                If CDate(filedate) >= DateAdd(DateInterval.Day, -14, dtStart) And CDate(filedate) <= DateAdd(DateInterval.Day, 14, dtEnd) Then
                    DateKeysWithData.Add(filedate)
                End If
                DateKeysWithData.Sort()
            End If
        Next

        For k = 0 To DateKeysWithData.Count - 1
            maxfileindex = -1
            mDate = CDate(DateKeysWithData(k))
            atw = New clClockTimes
            atw = _comodSerialise.ReadLocalClockFile(SiteCode, mDate, False, maxfileindex, False, False)
            ' Days in a clock file are offset from the file date. The offset is advanced at the
            ' end of every day, whether or not that day was in range.
            dayoffset = 0

            For Each lsday In atw.Days
                If DateAdd(DateInterval.Day, dayoffset, mDate) >= dtStart And DateAdd(DateInterval.Day, dayoffset, mDate) <= dtEnd Then
                    For Each lsentry As clClockTimes.clEntry In lsday.Entries
                        ' Entries with no clock times produce no grid row.
                        If lsentry.ClockTimes.Count <= 0 Then Continue For

                        TimeToString(lsentry.ClockTimes(0).Time)
                        TimeToString(lsentry.ClockTimes(lsentry.ClockTimes.Count - 1).Time)
                        ' The key uses sitename rather than SiteCode, so clock rows merge with
                        ' roster rows for the same person and day.
                        mykey = BuildKey(sitename, lsentry.StaffCode, DateAdd(DateInterval.Day, dayoffset, mDate))
                        tot = 0
                        If ContainsText(lsentry.StaffCode, StringTable.StringTable.GetMessageText(495996)) Then
                            lsentry.StaffCode = lsentry.StaffCode
                        End If

                        clockstr = ""
                        ' Clock times are taken in pairs: an even index starts a pair and the next
                        ' index ends it. With three times, the pairs are (0,1) and (2, open), and
                        ' the open one gets a string-table marker instead of an end time.
                        For jj = 0 To lsentry.ClockTimes.Count - 1 Step 2
                            clockstr &= CStr(TimeToString(lsentry.ClockTimes(jj).Time))
                            If jj + 1 > lsentry.ClockTimes.Count - 1 Then
                                clockstr = clockstr & StringTable.StringTable.GetMessageText(496010)
                            Else
                                clockstr = clockstr & StringTable.StringTable.GetMessageText(17368) & TimeToString(lsentry.ClockTimes(jj + 1).Time)
                            End If
                            clockstr &= StringTable.StringTable.GetMessageText(12150)

                            ' Minutes are counted only for a complete pair whose first time is a
                            ' clock-in and whose second is a clock-out.
                            If jj + 1 <= lsentry.ClockTimes.Count - 1 Then
                                If lsentry.ClockTimes(jj).IsClockIn Then
                                    If Not lsentry.ClockTimes(jj + 1).IsClockIn Then
                                        timepart = lsentry.ClockTimes(jj).Time.Hour
                                        clockin = timepart.ToString()
                                        ' Hours of 24 or more are reduced by 24 so the text can be
                                        ' parsed as a time of day.
                                        If Not (Val(clockin) < 24) Then
                                            adjusted = Val(clockin) - 24
                                            clockin = adjusted.ToString()
                                        End If
                                        timepart = GetMinute(lsentry.ClockTimes(jj).Time)
                                        clockin = clockin & StringTable.StringTable.GetMessageText(24932) & timepart.ToString()

                                        timepart = lsentry.ClockTimes(jj + 1).Time.Hour
                                        clockout = timepart.ToString()
                                        If Val(clockout) >= 24 Then
                                            adjusted = Val(clockout) - 24
                                            clockout = adjusted.ToString()
                                        End If
                                        timepart = GetMinute(lsentry.ClockTimes(jj + 1).Time)
                                        clockout = clockout & StringTable.StringTable.GetMessageText(24932) & timepart.ToString()

                                        ' When the in hour is greater than the out hour, the pair
                                        ' is treated as crossing midnight. The in time gets
                                        ' mDate's date and the out time gets the next day, so the
                                        ' difference stays positive. For example, 22 to 6 gives
                                        ' 480 minutes. The hour is compared using the text before
                                        ' the first colon.
                                        If Not (Val(clockin.Split(":"c)(0)) <= Val(clockout.Split(":"c)(0))) Then
                                            clockin = Format(mDate, StringTable.StringTable.GetMessageText(496020)) & StringTable.StringTable.GetMessageText(4832) & clockin
                                            clockout = Format(DateAdd(DateInterval.Day, 1, mDate), StringTable.StringTable.GetMessageText(496020)) & StringTable.StringTable.GetMessageText(4832) & clockout
                                        End If
                                        ' Minutes from every valid pair add up in tot, which is
                                        ' written as hours below.
                                        tot += DateDiff(DateInterval.Minute, CDate(clockin), CDate(clockout))
                                    End If
                                End If
                            End If
                        Next

                        mxfg = grdTimeSheets
                        gridrow = mxfg.FindRow(mykey, 0, GetColumnIndex(grdTimeSheets.Cols(StringTable.StringTable.GetMessageText(510620))), False, True, False)
                        If gridrow < 0 Then
                            gridrow = GetRowIndex(mxfg.AddItem(""))
                        End If
                        staffname = mstaff.FullNameFromCode(lsentry.StaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)
                        mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(319492)) = sitename
                        mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(29224)) = staffname
                        ' The row date is the file date plus the day offset, not the file date
                        ' itself.
                        mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(131624)) = DateAdd(DateInterval.Day, dayoffset, mDate)
                        mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(510620)) = mykey
                        mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(510696)) = clockstr
                        mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(510726)) = tot / 60
                        mxfg = Nothing
                    Next
                End If
                dayoffset += 1
            Next
        Next

        dayoffset = 0
        dtStart = CDate(Format(GetDatePickerValue(dtpStartDate), StringTable.StringTable.GetMessageText(17108)))
        dtEnd = CDate(Format(GetDatePickerValue(dtpEndDate), StringTable.StringTable.GetMessageText(17108)))
        LS = New List(Of String)
        ' Timesheet file names are filtered the same way as clock files: a date prefix before the
        ' first dot, within 14 days of the range.
        LS.AddRange(_comodMain.GetTimesheetFileList(True))
        ClearStringList(DateKeysWithData)

        For f = 0 To LS.Count - 1
            filedate = LS(f).Split("."c)(0)
            If IsDateValue(filedate) Then
                If CDate(filedate) >= DateAdd(DateInterval.Day, -14, dtStart) And CDate(filedate) <= DateAdd(DateInterval.Day, 14, dtEnd) Then
                    DateKeysWithData.Add(filedate)
                End If
                DateKeysWithData.Sort()
            End If
        Next

        For k = 0 To DateKeysWithData.Count - 1
            mDate = CDate(DateKeysWithData(k))
            ts = New clSubmitted
            lochapiTS = Nothing
            ' Reads the session user's timesheet for this file date. The converted result then
            ' replaces the empty clSubmitted created above.
            _comodSerialise.ReadSubmittedOrTimesheet(Nothing, Cloud.Session.modSession.Username, mDate, lochapiTS, ts, False, True, False, False)
            ts = ConvertToclSubmittedForPrinting(mDate, lochapiTS, False, Nothing)
            dayoffset = 0

            For Each tsrow As clSubmitted.clRow In ts.Rows
                ' dayoffset restarts for each row because every row's Days list begins at the file
                ' date.
                dayoffset = 0
                ts.PayGroups.IndexOfGroup(tsrow.PayGroup)
                For Each tsday As clSubmitted.clDay In tsrow.Days
                    If DateAdd(DateInterval.Day, dayoffset, mDate) >= dtStart And DateAdd(DateInterval.Day, dayoffset, mDate) <= dtEnd Then
                        mykey = BuildKey(sitename, tsrow.StaffCode, DateAdd(DateInterval.Day, dayoffset, mDate))
                        totminsworked = tsday.TotalMinutesInclRoles
                        ' Days with zero total minutes write nothing, so they neither add a row
                        ' nor change an existing one.
                        If tsday.TotalMinutesInclRoles <> 0 Then
                            outstr = ""
                            ' The paid splits are formatted in the same
                            ' start-separator-end-terminator pattern as the roster splits.
                            For jdp = 0 To tsday.PaidSplits.Count - 1
                                outstr &= CStr(TimeToString(tsday.PaidSplits(jdp).Span.StartTime))
                                outstr = outstr & StringTable.StringTable.GetMessageText(17368) & tsday.PaidSplits(jdp).Span.EndTime.ToString()
                                outstr = outstr & StringTable.StringTable.GetMessageText(12150)
                            Next

                            mxfg = grdTimeSheets
                            gridrow = mxfg.FindRow(mykey, 0, GetColumnIndex(grdTimeSheets.Cols(StringTable.StringTable.GetMessageText(510620))), False, True, False)
                            If gridrow < 0 Then
                                gridrow = GetRowIndex(mxfg.AddItem(""))
                            End If
                            staffname = mstaff.FullNameFromCode(tsrow.StaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(319492)) = sitename
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(29224)) = staffname
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(131624)) = DateAdd(DateInterval.Day, dayoffset, mDate)
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(510620)) = mykey
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(510750)) = outstr
                            ' Total minutes are stored as hours; for example, 480 minutes becomes
                            ' 8.
                            mxfg.Rows(gridrow)(StringTable.StringTable.GetMessageText(510778)) = totminsworked / 60
                            mxfg = Nothing
                        End If
                    End If
                    dayoffset += 1
                Next
            Next
        Next

        ' Reached only when neither the department read nor any roster read failed.
        RunStartupTask()

    End Sub

End Class
End Namespace
