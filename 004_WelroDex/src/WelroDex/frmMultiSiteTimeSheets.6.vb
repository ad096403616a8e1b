' Fills the grdTimeSheets grid with one row per staff member and day across the picked date range,
' merging three sources in turn: roster files, local clock files and submitted timesheets. Each
' pass reads files dated up to 14 days either side of the range, walks their days by offset from
' the file date, and keeps only days inside the range. Rows are matched by a key from BuildKey,
' built from the default site name, staff code and date. A later pass therefore fills its own
' columns on the row an earlier pass created instead of adding another row. A failed department or
' roster read ends the method before the later passes and the closing startup task run.
Namespace WelroDex
Partial Public Class frmMultiSiteTimeSheets
    Inherits Form

    ''' <summary>
    ''' SiteCode is used only to read the local clock files. The incoming mstaff is replaced by a
    ''' conversion of stfAPI, so staff names always come from the API list.
    ''' </summary>
    Public Sub GetRosterDatesrange(ByVal SiteCode As String, ByVal mstaff As clStaff, ByVal stfAPI As ObsaTo.Core.StaffList, ByVal WhichGarviDex As clGarviDexSettings)
        Dim sdate As Date
        Dim edate As Date
        Dim RFDates As List(Of String)
        Dim Roster As clRoster
        Dim RFCDates As List(Of String)
        Dim Key As String
        Dim dayNo As Integer
        Dim clockdate As Date
        Dim Datstxt As String
        Dim localclocks As List(Of String)
        Dim ct As Date
        Dim dap As SolriNia.Core.Roster, dap2 As ObsaTo.Core.Roster
        Dim rday As clRoster.clDay
        Dim rRw As clRoster.clRow
        Dim nstaffcode As String
        Dim rMn As Integer
        Dim SplitsString As String
        Dim rc As Integer
        Dim sStaffName As String
        Dim daystxt As String
        Dim wind As Integer
        Dim nRCF As clClockTimes
        Dim cday As clClockTimes.clDay
        Dim nRCT As clClockTimes.clEntry
        Dim shifttm As Double
        Dim str3 As String
        Dim s1 As String
        Dim s2 As String
        Dim arw As Integer
        Dim StaffNameon As String
        Dim rsd As String
        Dim submittedTimes As clSubmitted
        Dim tsAPI As ObsaTo.Core.Timesheet
        Dim sRow As clSubmitted.clRow
        Dim tday As clSubmitted.clDay
        Dim sd2 As Double
        Dim str5 As String
        Dim arwz As Integer
        Dim AbsFullName As String

        ' Formatting to a date-only string and parsing back drops the time of day, so sdate is
        ' midnight of the start day.
        sdate = CDate(Format(dtpStartDate.Value, "d/MMM/yyyy"))

        RFDates = _comodMain.GetRosterFileDates(Nothing, sdate, False, False, True, True, Cloud.Session.modSession.enumStatus.None, True, False, Nothing)
        Roster = Nothing

        edate = CDate(Format(dtpEndDate.Value, "d/MMM/yyyy"))
        ' Moving edate one day past the end date lets the roster pass test with a strict less-than
        ' and still include the whole end day.
        edate = DateAdd(DateInterval.Day, 1, edate)

        RFCDates = New List(Of String)
        For rIdx As Integer = 0 To RFDates.Count - 1
            ' A file dated before the range can still hold days inside it, because each day's date
            ' is the file date plus its index. For example, a file dated 10 days before sdate has
            ' its day 10 on sdate. Files up to 14 days out either side are kept for that reason.
            If CDate(RFDates(rIdx)) >= DateAdd(DateInterval.Day, -14, sdate) And CDate(RFDates(rIdx)) <= DateAdd(DateInterval.Day, 14, edate) Then
                RFCDates.Add(Format(CDate(RFDates(rIdx)), StringTable.StringTable.GetMessageText(12760)))
            End If
            RFCDates.Sort()
        Next

        mstaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(stfAPI)
        dayNo = 0
        clockdate = GetCurrentTimestamp()
        Datstxt = App.RosterHelpers.DefaultSiteName

        ' Without departments nothing is added to the grid, and the startup task at the end is not
        ' run.
        If Not _comodSerialise.ReadDepartments(Nothing, False, False, True) Then Exit Sub

        '****************** Roster Files *******************
        For dIdx As Integer = 0 To RFCDates.Count - 1
            ct = CDate(RFCDates(dIdx))
            dap = Nothing
            dap2 = Nothing

            ' A failed read of any single roster file abandons the whole method, leaving whatever
            ' rows were already written.
            If Not _comodSerialise.ReadRoster(Nothing, ct, mstaff, stfAPI, dap, Nothing, dap2, Nothing, Roster, False, True, False, True, True, False) Then Exit Sub

            ' The grid is filled from the roster converted from dap2, not from the Roster value
            ' passed into ReadRoster.
            Roster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(ct, dap2)

            ' Roster files dated on or before the date held in message text 495918 are only echoed
            ' to the console and contribute no rows.
            If CDate(Format(ct, "d/MMM/yyyy")) <= CDate(StringTable.StringTable.GetMessageText(495918)) Then
                Console.WriteLine(ct)
            Else
                dayNo = 0
                For Each rday In Roster.rawDays
                    ' dayNo is counted for every day, in range or not, so clockdate stays aligned
                    ' with the position of the day in the file.
                    clockdate = DateAdd(DateInterval.Day, dayNo, ct)
                    dayNo += 1

                    If clockdate >= sdate And clockdate < edate Then
                        For Each rRw In rday.Rows
                            ' Rows without splits have no rostered time and are skipped.
                            If rRw.Splits.Count <> 0 Then
                                ' A missing staff code becomes an empty string, so BuildKey and
                                ' the name lookup always receive a string.
                                If rRw.StaffCode IsNot Nothing Then
                                    nstaffcode = rRw.StaffCode
                                Else
                                    nstaffcode = ""
                                End If

                                FormatTimeText(rRw.Splits(0).Span.StartTime)
                                FormatTimeText(rRw.Splits(rRw.Splits.Count - 1).Span.EndTime)

                                SplitsString = ""
                                ' Each split is written as start, separator, end, followed by a
                                ' trailing separator, including after the last split.
                                For spIdx As Integer = 0 To rRw.Splits.Count - 1
                                    SplitsString = SplitsString & FormatTimeText(rRw.Splits(spIdx).Span.StartTime)
                                    SplitsString = SplitsString & StringTable.StringTable.GetMessageText(17368) & FormatTimeText(rRw.Splits(spIdx).Span.EndTime)
                                    SplitsString = SplitsString & StringTable.StringTable.GetMessageText(12150)
                                Next

                                ' Minutes are stored as hours, so 450 rostered minutes show as
                                ' 7.5.
                                rMn = rRw.TotalMinutesRostered
                                Key = BuildKey(Datstxt, nstaffcode, clockdate)

                                With grdTimeSheets
                                    ' When the key is already in the key column, that row is
                                    ' reused; otherwise a new row is appended. The same rule
                                    ' applies in every pass.
                                    rc = .FindRow(Key, 0, grdTimeSheets.Cols(StringTable.StringTable.GetMessageText(510620)).Index, False, True, False)
                                    If rc < 0 Then
                                        rc = .AddItem("").Index
                                    End If
                                    sStaffName = mstaff.FullNameFromCode(nstaffcode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)
                                    .Rows(rc)(StringTable.StringTable.GetMessageText(319492)) = Datstxt
                                    .Rows(rc)("Staff Name") = sStaffName
                                    .Rows(rc)(StringTable.StringTable.GetMessageText(131624)) = clockdate
                                    .Rows(rc)(StringTable.StringTable.GetMessageText(510638)) = SplitsString
                                    .Rows(rc)(StringTable.StringTable.GetMessageText(510620)) = Key
                                    .Rows(rc)(StringTable.StringTable.GetMessageText(510670)) = rMn / 60
                                End With
                            End If
                        Next
                    End If
                Next
            End If
        Next

        '****************** Clock Files *******************
        dayNo = 0
        sdate = CDate(Format(dtpStartDate.Value, "d/MMM/yyyy"))
        edate = CDate(Format(dtpEndDate.Value, "d/MMM/yyyy"))

        localclocks = _comodSerialise.GetLocalClockFileList()
        ' RFCDates is reused for the clock file dates; clearing it drops the roster dates.
        RFCDates.Clear()

        For cIdx As Integer = 0 To localclocks.Count - 1
            ' Each clock file name is taken as a date before its first dot. Names whose prefix is
            ' not a date are ignored.
            daystxt = localclocks(cIdx).Split("."c)(0)
            If IsDate(daystxt) Then
                If CDate(daystxt) >= DateAdd(DateInterval.Day, -14, sdate) And CDate(daystxt) <= DateAdd(DateInterval.Day, 14, edate) Then
                    RFCDates.Add(daystxt)
                End If
                RFCDates.Sort()
            End If
        Next

        For fIdx As Integer = 0 To RFCDates.Count - 1
            wind = -1
            clockdate = CDate(RFCDates(fIdx))
            nRCF = New clClockTimes
            nRCF = _comodSerialise.ReadLocalClockFile(SiteCode, clockdate, False, wind, False, False)
            dayNo = 0

            For Each cday In nRCF.Days
                ' Unlike the roster pass, edate is the end day itself here, so the upper test is
                ' inclusive.
                If DateAdd(DateInterval.Day, dayNo, clockdate) >= sdate And DateAdd(DateInterval.Day, dayNo, clockdate) <= edate Then
                    For Each nRCT In cday.Entries
                        If nRCT.ClockTimes.Count > 0 Then
                            FormatTimeText(nRCT.ClockTimes(0).Time)
                            FormatTimeText(nRCT.ClockTimes(nRCT.ClockTimes.Count - 1).Time)

                            Key = BuildKey(Datstxt, nRCT.StaffCode, DateAdd(DateInterval.Day, dayNo, clockdate))
                            shifttm = 0
                            str3 = ""

                            ' Clock times are taken in pairs, an even index followed by the next
                            ' odd index. With an odd count, the last time has no partner, and
                            ' message text 496010 takes the place of its end time.
                            For tIdx As Integer = 0 To nRCT.ClockTimes.Count - 1 Step 2
                                str3 = str3 & FormatTimeText(nRCT.ClockTimes(tIdx).Time)
                                If tIdx + 1 <= nRCT.ClockTimes.Count - 1 Then
                                    str3 = str3 & StringTable.StringTable.GetMessageText(17368) & FormatTimeText(nRCT.ClockTimes(tIdx + 1).Time)
                                Else
                                    str3 &= StringTable.StringTable.GetMessageText(496010)
                                End If
                                str3 = str3 & StringTable.StringTable.GetMessageText(12150)

                                ' Time is counted only for a pair that runs from a clock-in to a
                                ' clock-out; other pairs are shown but add no minutes.
                                If tIdx + 1 <= nRCT.ClockTimes.Count - 1 AndAlso nRCT.ClockTimes(tIdx).IsClockIn AndAlso Not nRCT.ClockTimes(tIdx + 1).IsClockIn Then
                                    s1 = nRCT.ClockTimes(tIdx).Time.Hour.ToString
                                    ' Hours of 24 or more are brought back into the 0 to 23 range
                                    ' before the text is parsed as a time.
                                    If Val(s1) >= 24 Then
                                        s1 = (Val(s1) - 24).ToString
                                    End If
                                    s1 = s1 & StringTable.StringTable.GetMessageText(24932) & nRCT.ClockTimes(tIdx).Time.Minute.ToString

                                    s2 = nRCT.ClockTimes(tIdx + 1).Time.Hour.ToString
                                    If Val(s2) >= 24 Then
                                        s2 = (Val(s2) - 24).ToString
                                    End If
                                    s2 = s2 & StringTable.StringTable.GetMessageText(24932) & nRCT.ClockTimes(tIdx + 1).Time.Minute.ToString

                                    ' An in hour greater than the out hour is treated as crossing
                                    ' midnight. The in time gets the clock file date and the out
                                    ' time the next day. For example, 22:00 to 6:00 becomes 480
                                    ' minutes instead of a negative span.
                                    If Val(s1.Split(":"c)(0)) > Val(s2.Split(":"c)(0)) Then
                                        s1 = Format(clockdate, StringTable.StringTable.GetMessageText(496020)) & StringTable.StringTable.GetMessageText(4832) & s1
                                        s2 = Format(DateAdd(DateInterval.Day, 1, clockdate), StringTable.StringTable.GetMessageText(496020)) & StringTable.StringTable.GetMessageText(4832) & s2
                                    End If

                                    ' Minutes from every counted pair add up into shifttm, which
                                    ' is shown in hours below.
                                    shifttm += DateDiff(DateInterval.Minute, CDate(s1), CDate(s2))
                                End If
                            Next

                            With grdTimeSheets
                                arw = .FindRow(Key, 0, grdTimeSheets.Cols(StringTable.StringTable.GetMessageText(510620)).Index, False, True, False)
                                If arw < 0 Then
                                    arw = .AddItem("").Index
                                End If
                                StaffNameon = mstaff.FullNameFromCode(nRCT.StaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)
                                .Rows(arw)(StringTable.StringTable.GetMessageText(319492)) = Datstxt
                                .Rows(arw)("Staff Name") = StaffNameon
                                .Rows(arw)(StringTable.StringTable.GetMessageText(131624)) = DateAdd(DateInterval.Day, dayNo, clockdate)
                                .Rows(arw)(StringTable.StringTable.GetMessageText(510620)) = Key
                                .Rows(arw)(StringTable.StringTable.GetMessageText(510696)) = str3
                                .Rows(arw)(StringTable.StringTable.GetMessageText(510726)) = shifttm / 60
                            End With
                        End If
                    Next
                End If
                ' dayNo advances for every day, in range or not, so later days keep their correct
                ' offset from the file date.
                dayNo += 1
            Next
        Next

        '****************** Submitted Timesheets *******************
        dayNo = 0
        sdate = CDate(Format(dtpStartDate.Value, "d/MMM/yyyy"))
        edate = CDate(Format(dtpEndDate.Value, "d/MMM/yyyy"))

        localclocks = New List(Of String)
        localclocks.Clear()
        ' localclocks now holds the timesheet file list instead of clock files.
        localclocks.AddRange(_comodMain.GetTimesheetFileList(True))

        For f2Idx As Integer = 0 To localclocks.Count - 1
            rsd = localclocks(f2Idx).Split("."c)(0)
            If IsDate(rsd) Then
                ' A date that appears in both the clock and timesheet lists is read twice. Because
                ' rows are matched by key, the second read rewrites the same row.
                If CDate(rsd) >= DateAdd(DateInterval.Day, -14, sdate) And CDate(rsd) <= DateAdd(DateInterval.Day, 14, edate) Then
                    RFCDates.Add(rsd)
                End If
                RFCDates.Sort()
            End If
        Next

        ' RFCDates still holds the clock file dates from the pass above, so submitted timesheets
        ' are read for those dates as well as their own.
        For sIdx As Integer = 0 To RFCDates.Count - 1
            clockdate = CDate(RFCDates(sIdx))
            submittedTimes = New clSubmitted
            tsAPI = Nothing
            _comodSerialise.ReadSubmittedOrTimesheet(Nothing, Cloud.Session.modSession.Username, clockdate, tsAPI, submittedTimes, False, True, False, False)
            ' submittedTimes is rebuilt from tsAPI by the conversion, and that converted data is
            ' what fills the grid.
            submittedTimes = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(clockdate, tsAPI, False, Nothing)
            dayNo = 0

            For Each sRow In submittedTimes.Rows
                ' Each row's days start at the file date, so the offset restarts for every row.
                dayNo = 0
                submittedTimes.PayGroups.IndexOfGroup(sRow.PayGroup)

                For Each tday In sRow.Days
                    If DateAdd(DateInterval.Day, dayNo, clockdate) >= sdate And DateAdd(DateInterval.Day, dayNo, clockdate) <= edate Then
                        Key = BuildKey(Datstxt, sRow.StaffCode, DateAdd(DateInterval.Day, dayNo, clockdate))
                        sd2 = GetDayTotalMinutes(tday)

                        ' Days with no total time, roles included, add no row or columns.
                        If tday.TotalMinutesInclRoles <> 0 Then
                            str5 = ""
                            ' Paid splits are joined as start, separator, end and a trailing
                            ' separator, in the same way as the roster splits.
                            For pIdx As Integer = 0 To tday.PaidSplits.Count - 1
                                str5 = str5 & tday.PaidSplits(pIdx).Span.StartTime.ToString()
                                str5 = str5 & StringTable.StringTable.GetMessageText(17368) & FormatTimeText(tday.PaidSplits(pIdx).Span.EndTime)
                                str5 = str5 & StringTable.StringTable.GetMessageText(12150)
                            Next

                            With grdTimeSheets
                                arwz = .FindRow(Key, 0, grdTimeSheets.Cols(StringTable.StringTable.GetMessageText(510620)).Index, False, True, False)
                                If arwz < 0 Then
                                    arwz = .AddItem("").Index
                                End If
                                AbsFullName = mstaff.FullNameFromCode(sRow.StaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, False, True)
                                .Rows(arwz)(StringTable.StringTable.GetMessageText(319492)) = Datstxt
                                .Rows(arwz)("Staff Name") = AbsFullName
                                .Rows(arwz)(StringTable.StringTable.GetMessageText(131624)) = DateAdd(DateInterval.Day, dayNo, clockdate)
                                .Rows(arwz)(StringTable.StringTable.GetMessageText(510620)) = Key
                                .Rows(arwz)(StringTable.StringTable.GetMessageText(510750)) = str5
                                ' sd2 is in minutes, from GetDayTotalMinutes, and is shown in
                                ' hours.
                                .Rows(arwz)(StringTable.StringTable.GetMessageText(510778)) = sd2 / 60
                            End With
                        End If
                    End If
                    dayNo += 1
                Next
            Next
        Next

        ' Runs only after all three passes finish without an early exit.
        StartupHelpers.StartupTasks.RunStartupTask()
    End Sub

End Class
End Namespace
