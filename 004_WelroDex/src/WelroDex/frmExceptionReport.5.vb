' Fills the exception grid with one row per staff member and day by merging three sources over the
' range picked in the start and end date controls: rostered duties from roster files, clock
' punches from local clock files, and paid splits from submitted timesheets. Each source is found
' by collecting file dates within fourteen days either side of the range, and each day inside a
' file is dated by its offset from that file's date. Rows are matched through a key from BuildKey
' held in a key column, so a later source fills its own columns on a row an earlier one created.
' The sources run in the order roster, clock, timesheet, and a failed department or roster read
' ends the method before the later sources run.
Namespace WelroDex
    Partial Public Class frmExceptionReport
        Inherits Form

#Region "Get Roster Date Range"

        ''' <summary>
        ''' The incoming mstaff value is replaced at once by a staff list converted from stfAPI;
        ''' because it is ByVal, the caller's variable is unchanged. SiteCode is used only to read
        ''' clock files, and WhichGarviDex is not read in the method body.
        ''' </summary>
        Public Sub GetRosterDatesrange(ByVal SiteCode As String, ByVal mstaff As clStaff, ByVal stfAPI As ObsaTo.Core.StaffList, ByVal WhichGarviDex As clGarviDexSettings)

            Dim txtFromDate As Date
            Dim txtToDate As Date
            Dim WorkingDate As Date
            Dim rstrDate As Date

            Dim dates As List(Of String)
            Dim Tempdates As List(Of String)
            Dim ClockFiles As List(Of String)

            Dim CurrentRoster As clRoster
            Dim oldRoster As SolriNia.Core.Roster
            Dim newRoster As ObsaTo.Core.Roster

            Dim SiteName As String
            Dim rowkey As String
            Dim CurrentPeriod As Integer
            Dim fileIndex As Integer

            ' Roster files within the selected range
            txtFromDate = CDate(Format(Me.dtpStartDate.Value, CStr(GetLocalizedText(17108))))
            ' Lists every roster file date; the loop below narrows the list to the reporting
            ' window.
            dates = _comodMain.GetRosterFileDates(Nothing, txtFromDate, False, False, True, True, 0, True, False, Nothing)
            CurrentRoster = Nothing
            txtToDate = CDate(Format(Me.dtpEndDate.Value, CStr(GetLocalizedText(17108))))
            ' Adding one day makes the end date an exclusive bound for the roster pass. With an
            ' end of 12 Mar, the bound becomes 13 Mar, and roster days are kept while they are
            ' before it.
            txtToDate = DateAdd(DateInterval.Day, 1, txtToDate)

            Tempdates = New List(Of String)
            For i As Integer = 0 To dates.Count - 1
                ' Files are taken from fourteen days before the start up to fourteen days after
                ' the exclusive end. This catches roster files whose dates fall outside the range
                ' but whose days fall inside it. For example, with a range of 10–12 Mar, files
                ' dated 24 Feb to 27 Mar are kept.
                If CDate(dates(i)) >= DateAdd(DateInterval.Day, -14, txtFromDate) And CDate(dates(i)) <= DateAdd(DateInterval.Day, 14, txtToDate) Then
                    Tempdates.Add(Format(CDate(dates(i)), CStr(GetLocalizedText(12760))))
                End If
                Tempdates.Sort()
            Next

            mstaff = ConvertStaffForPrinting(stfAPI)
            CurrentPeriod = 0
            WorkingDate = Now
            ' Every row gets this default site name, and the name is also part of each row key. As
            ' a result, the three passes meet on the same row for a given staff member and day.
            SiteName = App.RosterHelpers.DefaultSiteName

            If Tempdates.Count = 0 Then
                WorkingDate = WorkingDate
            End If

            ' Departments must be loaded before any roster is read; on failure nothing is written
            ' to the grid.
            If Not _comodSerialise.ReadDepartments(Nothing, False, False, True) Then
                Exit Sub
            End If

            ' Rostered hours
            For dateIndex As Integer = 0 To Tempdates.Count - 1
                rstrDate = CDate(Tempdates(dateIndex))
                oldRoster = Nothing
                newRoster = Nothing

                ' A failed roster read leaves the method entirely. Rows already added stay in the
                ' grid, and the clock and timesheet passes do not run.
                If Not _comodSerialise.ReadRoster(Nothing, rstrDate, mstaff, stfAPI, oldRoster, Nothing, newRoster, Nothing, CurrentRoster, False, True, False, True, True, False) Then
                    Exit Sub
                End If

                ' The API roster is converted into the clRoster shape whose rawDays and Rows the
                ' loop below walks.
                CurrentRoster = ConvertRosterForPrinting(rstrDate, newRoster)

                If CDate(Format(rstrDate, CStr(GetLocalizedText(17108)))) <= CDate(GetLocalizedText(495918)) Then
                    Console.WriteLine(rstrDate)
                Else
                    ' CurrentPeriod counts days from the file date, so the nth rawDay is dated
                    ' file date plus n-1. For a file dated 1 Mar, the third day is 3 Mar.
                    CurrentPeriod = 0
                    For Each RosterDay As clRoster.clDay In CurrentRoster.rawDays
                        WorkingDate = DateAdd(DateInterval.Day, CurrentPeriod, rstrDate)
                        CurrentPeriod = CurrentPeriod + 1

                        ' Only days from the start date up to, but not including, the day after
                        ' the end date are reported.
                        If WorkingDate >= txtFromDate And WorkingDate < txtToDate Then
                            For Each rr As clRoster.clRow In RosterDay.Rows
                                ' Rows with no splits have no duty, so they get no grid row.
                                If rr.Splits.Count <> 0 Then
                                    Dim Tempstaff As String
                                    If rr.StaffCode IsNot Nothing Then
                                        Tempstaff = rr.StaffCode
                                    Else
                                        ' A missing staff code becomes an empty string, so
                                        ' BuildKey and FullNameFromCode still receive a value.
                                        Tempstaff = ""
                                    End If

                                    If ContainsText(Tempstaff, CStr(GetLocalizedText(495944))) Then
                                        Tempstaff = Tempstaff
                                    End If

                                    FormatTime(rr.Splits(0).Span.StartTime)
                                    FormatTime(rr.Splits(rr.Splits.Count - 1).Span.EndTime)

                                    Dim DutyTime As String = ""
                                    ' The text lists each split in order as start, separator, end,
                                    ' and trailing separator, with all separators coming from
                                    ' localized text.
                                    For k As Integer = 0 To rr.Splits.Count - 1
                                        DutyTime = DutyTime & FormatTime(rr.Splits(k).Span.StartTime)
                                        DutyTime = DutyTime & CStr(GetLocalizedText(17368)) & FormatTime(rr.Splits(k).Span.EndTime)
                                        DutyTime = DutyTime & CStr(GetLocalizedText(12150))
                                    Next

                                    Dim MinutesRostered As Integer = rr.MinutesRosteredIncludingRoles
                                    ' The key combines site, staff code and the working date,
                                    ' which makes it unique per staff member per day within this
                                    ' report.
                                    rowkey = BuildKey(SiteName, Tempstaff, WorkingDate)

                                    With Me.grdExceptions
                                        ' The grid is searched for an existing row with this key
                                        ' in the key column. If none is found, a blank row is
                                        ' appended, so repeated keys update one row instead of
                                        ' adding duplicates.
                                        Dim rowIndex As Integer = .FindRow(rowkey, 0, Me.grdExceptions.Cols(CStr(GetLocalizedText(510620))).Index, False, True, False)
                                        If rowIndex < 0 Then
                                            rowIndex = .AddItem("").Index
                                        End If

                                        Dim FullName As String = mstaff.FullNameFromCode(Tempstaff, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)

                                        ' The shared columns are rewritten with the same values by
                                        ' each pass, while each pass also sets its own time and
                                        ' hours columns.
                                        .Rows(rowIndex)(CStr(GetLocalizedText(319492))) = SiteName
                                        .Rows(rowIndex)(CStr(GetLocalizedText(29224))) = FullName
                                        .Rows(rowIndex)(CStr(GetLocalizedText(219000))) = Format(WorkingDate, CStr(GetLocalizedText(52292)))
                                        .Rows(rowIndex)(CStr(GetLocalizedText(131624))) = WorkingDate
                                        .Rows(rowIndex)(CStr(GetLocalizedText(510638))) = DutyTime
                                        .Rows(rowIndex)(CStr(GetLocalizedText(510620))) = rowkey

                                        'Print HOURS ROSTERED *********************************************
                                        .Rows(rowIndex)(CStr(GetLocalizedText(510670))) = MinutesRostered / 60
                                    End With
                                End If
                            Next
                        End If
                    Next
                End If
            Next

            ' Clock times
            CurrentPeriod = 0
            ' The dates are reset from the pickers without the extra day, so the clock and
            ' timesheet passes test the end date with <= to get the same inclusive range.
            txtFromDate = CDate(Format(Me.dtpStartDate.Value, CStr(GetLocalizedText(17108))))
            txtToDate = CDate(Format(Me.dtpEndDate.Value, CStr(GetLocalizedText(17108))))
            ClockFiles = _comodSerialise.GetLocalClockFileList()
            Tempdates.Clear()

            Try
                For i As Integer = 0 To ClockFiles.Count - 1
                    ' A clock file's date is the part of its name before the first dot. Names
                    ' whose prefix is not a date are skipped by IsDate.
                    Dim tt As String = ClockFiles(i).Split("."c)(0)
                    If IsDate(tt) Then
                        ' This is the same fourteen-day margin as the roster pass, but measured
                        ' from the plain end date. For 10–12 Mar, files dated 24 Feb to 26 Mar are
                        ' kept.
                        If CDate(tt) >= DateAdd(DateInterval.Day, -14, txtFromDate) And CDate(tt) <= DateAdd(DateInterval.Day, 14, txtToDate) Then
                            Tempdates.Add(tt)
                        End If
                        Tempdates.Sort()
                    End If
                Next
            Catch ex As Exception
            End Try

            For dateIndex As Integer = 0 To Tempdates.Count - 1
                fileIndex = -1
                WorkingDate = CDate(Tempdates(dateIndex))

                Dim ClockTimes As New clClockTimes
                ' Each clock file is read for the given site code and its own file date, and its
                ' Days are then dated by offset from that date.
                ClockTimes = _comodSerialise.ReadLocalClockFile(SiteCode, WorkingDate, False, fileIndex, False, False)

                CurrentPeriod = 0
                For Each ClockDay As clClockTimes.clDay In ClockTimes.Days
                    ' A day is reported only if its offset date lies within the range.
                    ' CurrentPeriod is advanced at the bottom of the loop for every day, including
                    ' skipped ones, so later days keep the correct dates.
                    If DateAdd(DateInterval.Day, CurrentPeriod, WorkingDate) >= txtFromDate And DateAdd(DateInterval.Day, CurrentPeriod, WorkingDate) <= txtToDate Then
                        For Each ClockEntry As clClockTimes.clEntry In ClockDay.Entries
                            ' Entries with no punches produce no grid row.
                            If ClockEntry.ClockTimes.Count > 0 Then
                                FormatTime(ClockEntry.ClockTimes(0).Time)
                                ClockEntry.ClockTimes(ClockEntry.ClockTimes.Count - 1).Time.ToString()

                                rowkey = BuildKey(SiteName, ClockEntry.StaffCode, DateAdd(DateInterval.Day, CurrentPeriod, WorkingDate))

                                Dim ClocktimesTotal As Double = 0

                                If ContainsText(ClockEntry.StaffCode, CStr(GetLocalizedText(495996))) Then
                                    ClockEntry.StaffCode = ClockEntry.StaffCode
                                End If

                                Dim NewTime As String = ""

                                ' Punches are taken in pairs, so indexes 0 and 1 form the first
                                ' pair, 2 and 3 the second, and so on.
                                For myint As Integer = 0 To ClockEntry.ClockTimes.Count - 1 Step 2
                                    NewTime = NewTime & FormatTime(ClockEntry.ClockTimes(myint).Time)

                                    ' With an odd number of punches, the last one has no partner.
                                    ' A localized marker stands in for its end time, and it adds
                                    ' no minutes.
                                    If myint + 1 > ClockEntry.ClockTimes.Count - 1 Then
                                        NewTime = NewTime & CStr(GetLocalizedText(496010))
                                    Else
                                        NewTime = NewTime & CStr(GetLocalizedText(17368)) & FormatTime(ClockEntry.ClockTimes(myint + 1).Time)
                                    End If
                                    NewTime = NewTime & CStr(GetLocalizedText(12150))

                                    ' Minutes are counted only when a pair has a partner and runs
                                    ' from a clock-in to a punch that is not a clock-in. Any other
                                    ' order appears in the text but adds nothing to the total.
                                    If myint + 1 <= ClockEntry.ClockTimes.Count - 1 Then
                                        If ClockEntry.ClockTimes(myint).IsClockIn Then
                                            If Not ClockEntry.ClockTimes(myint + 1).IsClockIn Then
                                                Dim adjustedHour As Double

                                                Dim time1 As String = ClockEntry.ClockTimes(myint).Time.Hour.ToString()
                                                ' Hours of 24 or more are brought back into the 0–23
                                                ' range before the time string is parsed.
                                                If Val(time1) >= 24 Then
                                                    adjustedHour = Val(time1) - 24
                                                    time1 = adjustedHour.ToString()
                                                End If
                                                time1 = time1 & CStr(GetLocalizedText(24932)) & ClockEntry.ClockTimes(myint).Time.Minute.ToString()

                                                Dim time2 As String = ClockEntry.ClockTimes(myint + 1).Time.Hour.ToString()
                                                If Val(time2) >= 24 Then
                                                    adjustedHour = Val(time2) - 24
                                                    time2 = adjustedHour.ToString()
                                                End If
                                                time2 = time2 & CStr(GetLocalizedText(24932)) & ClockEntry.ClockTimes(myint + 1).Time.Minute.ToString()

                                                ' Clock out on the following day
                                                If Not (Val(time1.Split(":"c)(0)) <= Val(time2.Split(":"c)(0))) Then
                                                    ' When the in-hour is later than the out-hour, the
                                                    ' shift is treated as crossing midnight. The in-time
                                                    ' is dated on the working date and the out-time on
                                                    ' the next day. For example, 22:30 in and 6:15 out
                                                    ' become a 465-minute span.
                                                    time1 = Format(WorkingDate, CStr(GetLocalizedText(496020))) & CStr(GetLocalizedText(4832)) & time1
                                                    time2 = Format(DateAdd(DateInterval.Day, 1, WorkingDate), CStr(GetLocalizedText(496020))) & CStr(GetLocalizedText(4832)) & time2
                                                End If

                                                ' DateDiff counts whole minutes between the two
                                                ' parsed times, and these are summed over all valid
                                                ' pairs for the entry.
                                                ClocktimesTotal = ClocktimesTotal + DateDiff(DateInterval.Minute, CDate(time1), CDate(time2))
                                            End If
                                        End If
                                    End If
                                Next

                                With Me.grdExceptions
                                    Dim rowIndex As Integer = .FindRow(rowkey, 0, Me.grdExceptions.Cols(CStr(GetLocalizedText(510620))).Index, False, True, False)
                                    If rowIndex < 0 Then
                                        rowIndex = .AddItem("").Index
                                    End If

                                    Dim FullName As String = mstaff.FullNameFromCode(ClockEntry.StaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)

                                    .Rows(rowIndex)(CStr(GetLocalizedText(319492))) = SiteName
                                    .Rows(rowIndex)(CStr(GetLocalizedText(29224))) = FullName
                                    .Rows(rowIndex)(CStr(GetLocalizedText(219000))) = Format(DateAdd(DateInterval.Day, CurrentPeriod, WorkingDate), CStr(GetLocalizedText(52292)))
                                    .Rows(rowIndex)(CStr(GetLocalizedText(131624))) = DateAdd(DateInterval.Day, CurrentPeriod, WorkingDate)
                                    .Rows(rowIndex)(CStr(GetLocalizedText(510620))) = rowkey
                                    .Rows(rowIndex)(CStr(GetLocalizedText(510696))) = NewTime
                                    ' Minutes are stored as hours, so 465 minutes becomes 7.75.
                                    .Rows(rowIndex)(CStr(GetLocalizedText(510726))) = ClocktimesTotal / 60
                                End With
                            End If
                        Next
                    End If
                    CurrentPeriod = CurrentPeriod + 1
                Next
            Next

            ' Paid timesheet hours
            CurrentPeriod = 0
            txtFromDate = CDate(Format(Me.dtpStartDate.Value, CStr(GetLocalizedText(17108))))
            txtToDate = CDate(Format(Me.dtpEndDate.Value, CStr(GetLocalizedText(17108))))
            ClockFiles = _comodSerialise.GetLocalClockFileList()
            Tempdates.Clear()

            ' This rebuilds the same clock-file date list, which selects which timesheet dates to
            ' read.
            For i As Integer = 0 To ClockFiles.Count - 1
                Dim fileDate As String = ClockFiles(i).Split("."c)(0)
                If IsDate(fileDate) Then
                    If CDate(fileDate) >= DateAdd(DateInterval.Day, -14, txtFromDate) And CDate(fileDate) <= DateAdd(DateInterval.Day, 14, txtToDate) Then
                        Tempdates.Add(fileDate)
                    End If
                    Tempdates.Sort()
                End If
            Next

            For dateIndex As Integer = 0 To Tempdates.Count - 1
                WorkingDate = CDate(Tempdates(dateIndex))

                Dim tempsubmitted As New clSubmitted
                Dim Temptimesheet As ObsaTo.Core.Timesheet = Nothing

                ' The submitted timesheet is read for the session's user and this date. The line
                ' below then converts it, replacing the tempsubmitted instance created above.
                _comodSerialise.ReadSubmittedOrTimesheet(Nothing, Cloud.Session.modSession.Username, WorkingDate, Temptimesheet, tempsubmitted, False, True, False, False)
                tempsubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(WorkingDate, Temptimesheet, False, Nothing)

                CurrentPeriod = 0
                For Each StaffRow As clSubmitted.clRow In tempsubmitted.Rows
                    ' The day offset restarts for each staff row because every row's Days begin on
                    ' the file date.
                    CurrentPeriod = 0
                    FindGroupIndex(tempsubmitted.PayGroups, StaffRow.PayGroup)

                    For Each tpday As clSubmitted.clDay In StaffRow.Days
                        If DateAdd(DateInterval.Day, CurrentPeriod, WorkingDate) >= txtFromDate And DateAdd(DateInterval.Day, CurrentPeriod, WorkingDate) <= txtToDate Then
                            rowkey = BuildKey(SiteName, StaffRow.StaffCode, DateAdd(DateInterval.Day, CurrentPeriod, WorkingDate))

                            Dim MinutesPaid As Double = GetTotalMinutes(tpday)

                            ' Days with zero paid minutes are skipped, so staff who were rostered
                            ' or clocked but not paid keep empty paid columns.
                            If GetTotalMinutes(tpday) <> 0 Then
                                Dim PaidTime As String = ""

                                For Pg As Integer = 0 To tpday.PaidSplits.Count - 1
                                    ' Paid splits are written with their own ToString form rather
                                    ' than FormatTime, using the same localized separators as the
                                    ' duty text.
                                    PaidTime = PaidTime & tpday.PaidSplits(Pg).Span.StartTime.ToString()
                                    PaidTime = PaidTime & CStr(GetLocalizedText(17368)) & tpday.PaidSplits(Pg).Span.EndTime.ToString()
                                    PaidTime = PaidTime & CStr(GetLocalizedText(12150))
                                Next

                                With Me.grdExceptions
                                    Dim rowIndex As Integer = .FindRow(rowkey, 0, Me.grdExceptions.Cols(CStr(GetLocalizedText(510620))).Index, False, True, False)
                                    If rowIndex < 0 Then
                                        rowIndex = .AddItem("").Index
                                    End If

                                    Dim FullName As String = mstaff.FullNameFromCode(StaffRow.StaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)

                                    .Rows(rowIndex)(CStr(GetLocalizedText(319492))) = SiteName
                                    .Rows(rowIndex)(CStr(GetLocalizedText(29224))) = FullName
                                    .Rows(rowIndex)(CStr(GetLocalizedText(219000))) = Format(DateAdd(DateInterval.Day, CurrentPeriod, WorkingDate), CStr(GetLocalizedText(52292)))
                                    .Rows(rowIndex)(CStr(GetLocalizedText(131624))) = DateAdd(DateInterval.Day, CurrentPeriod, WorkingDate)
                                    .Rows(rowIndex)(CStr(GetLocalizedText(510620))) = rowkey
                                    .Rows(rowIndex)(CStr(GetLocalizedText(510750))) = PaidTime
                                    ' Paid minutes are stored as hours in the same way as the
                                    ' other two passes.
                                    .Rows(rowIndex)(CStr(GetLocalizedText(510778))) = MinutesPaid / 60
                                End With
                            End If
                        End If
                        ' The offset advances for every day, including those outside the range, so
                        ' that dates stay aligned with the day's position in the row.
                        CurrentPeriod = CurrentPeriod + 1
                    Next
                Next
            Next

            ' This runs only after all three passes have finished without an early exit.
            StartupHelpers.StartupTasks.RunStartupTask()

        End Sub
#End Region
    End Class
End Namespace
