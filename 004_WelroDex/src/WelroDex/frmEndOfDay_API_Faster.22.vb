' Implements part of the end-of-day timesheet form: fitting a staff clock time onto the splits of
' that person's rostered shift, parsing clock dates that may roll into the next day, applying the
' sort chosen in a combo box, and redraw and staff-search handlers. The form's shared day position
' (_dayOffset, miDayIndexBase14), _sortOrder and StaffNameFilter decide what each routine reads.
' Every handler that changes shift data, sort order or filter calls RefreshMe to redraw, and the
' sort handler also saves its choice to local options.
Imports WelroDex.RosterMeV2_0
Imports WelroDex.modVariables
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports ObsaTo.Core.Timesheet
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits Form

    ''' <summary>
    ''' Moves one split boundary of the device's shift to the clock time iClock of staff entry n. A
    ''' clock time on or inside a split goes to whichever end of that split is nearer. A clock time
    ''' outside every split goes to the nearest edge of the gap it falls in. If the shift has no
    ''' splits, nothing changes and no refresh happens.
    ''' </summary>
    Private Sub ClockTimeToSplit(n As String, iClock As Integer, Device As RosterStripAPIv2_0, oClockTimes As clClockTimes)
        ' Find time on record and allocate to either start or end of split depending on time

        Dim oThisShift As Shift
        Dim iStaff As Integer
        Dim dtRosterDate As Date
        Dim bFound As Boolean
        Dim iSplitFound As Integer
        Dim sCode As String
        Dim iLastSplit As Integer
        Dim iSplit As Integer
        Dim dtSplitStart As DateTime
        Dim dtSplitEnd As DateTime
        Dim dtStart As DateTime
        Dim dtEnd As DateTime
        Dim dtClock As DateTime
        Dim tsDiff As TimeSpan
        Dim tsDiff2 As TimeSpan
        Dim dtThis As DateTime
        Dim iMaxSplit As Integer
        Dim iNext As Integer
        Dim tsStartDiff As TimeSpan
        Dim tsEndDiff As TimeSpan
        Dim bMatched As Boolean
        Dim iLastTime As Integer
        Dim iCount As Integer
        Dim bStartSet As Boolean
        Dim iMaxTime As Integer
        Dim iTime As Integer

        If Device.ShiftRef Is Nothing Then Exit Sub
        oThisShift = CType(Device.ShiftRef, Shift)

        If oThisShift.Splits.Count > 0 Then
            ' Find which staff entry this is for
            iStaff = oClockTimes.Days(_dayOffset).Entries.IndexOf(n)

            ' now work out the shift date
            dtRosterDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)
            bFound = False
            iSplitFound = -1
            sCode = ""

            ' Loop through splits looking for one that holds the clock time
            iLastSplit = oThisShift.Splits.Count - 1
            For iSplit = 0 To iLastSplit
                dtSplitStart = oThisShift.Splits(iSplit).StartTime
                dtSplitEnd = oThisShift.Splits(iSplit).EndTime
                ' Steps the split start forward one minute at a time until it equals the clock
                ' time or reaches the split end. A match therefore means the clock time lies
                ' between start and end inclusive, on a whole-minute offset from the start. For
                ' example, with split 09:00–09:03 and clock 09:02, the loop stops at the third
                ' value. A clock time of 09:02:30 never matches.
                Do While dtSplitStart <> oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False) AndAlso dtSplitStart < dtSplitEnd
                    dtSplitStart = dtSplitStart.AddMinutes(1)
                Loop
                If dtSplitStart = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False) Then
                    bFound = True
                    iSplitFound = iSplit

                    dtThis = BaseDate.AddDays(miDayIndexBase14)
                    dtThis = dtThis.Date
                    ' Rebuilds the split start and end on the base day from their time-of-day
                    ' text, so both can be compared with the clock time on the same date.
                    dtStart = Date.ParseExact(dtThis.ToString(CStr(LookupById(131112))) & CStr(LookupById(4832)) & oThisShift.Splits(iSplit).StartTime.ToString(CStr(LookupById(67500))), CStr(LookupById(78116)), CultureInfo.InvariantCulture)
                    dtThis = BaseDate.AddDays(miDayIndexBase14)
                    dtThis = dtThis.Date
                    dtEnd = Date.ParseExact(dtThis.ToString(CStr(LookupById(131112))) & CStr(LookupById(4832)) & oThisShift.Splits(iSplit).EndTime.ToString(CStr(LookupById(67500))), CStr(LookupById(78116)), CultureInfo.InvariantCulture)

                    ' A start or end whose formatted time equals the looked-up value is replaced
                    ' by 23:59:59 on that day.
                    If oThisShift.Splits(iSplit).StartTime.ToString(CStr(LookupById(67500))) = CStr(LookupById(553404)) Then
                        dtThis = New DateTime(dtStart.Year, dtStart.Month, dtStart.Day, 23, 59, 59)
                        dtStart = CDate(dtThis.ToString(CStr(LookupById(86598))))
                    End If
                    If oThisShift.Splits(iSplit).EndTime.ToString(CStr(LookupById(67500))) = CStr(LookupById(553404)) Then
                        dtThis = New DateTime(dtEnd.Year, dtEnd.Month, dtEnd.Day, 23, 59, 59)
                        dtEnd = CDate(dtThis.ToString(CStr(LookupById(86598))))
                    End If
                    ' Splits whose own date is after the roster date are moved forward a day to
                    ' keep their order against the clock time.
                    If oThisShift.Splits(iSplit).StartTime.Date > dtRosterDate.Date Then dtStart = dtStart.AddDays(1)
                    If oThisShift.Splits(iSplit).EndTime.Date > dtRosterDate.Date Then dtEnd = dtEnd.AddDays(1)

                    dtThis = BaseDate.AddDays(miDayIndexBase14)
                    dtThis = dtThis.Date
                    dtClock = Date.ParseExact(dtThis.ToString(CStr(LookupById(131112))) & CStr(LookupById(4832)) & Convert.ToDateTime(oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToString(False, False)).ToString(CStr(LookupById(67500))), CStr(LookupById(78116)), CultureInfo.InvariantCulture)
                    dtThis = Convert.ToDateTime(oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToString(False, False))
                    If dtThis.ToString(CStr(LookupById(67500))) = CStr(LookupById(553404)) Then
                        dtThis = New DateTime(dtClock.Year, dtClock.Month, dtClock.Day, 23, 59, 59)
                        dtClock = CDate(dtThis.ToString(CStr(LookupById(86598))))
                    End If
                    ' Clock times beyond 1440 minutes belong to the following day, so the rebuilt
                    ' clock date moves forward by one.
                    If oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.MinutesSinceMidnight > 1440 Then dtClock = dtClock.AddDays(1)

                    ' Get shortest time difference and assign clocktime to start or end of split depending on output.
                    dtThis = CDate(CStr(dtClock))
                    tsDiff = dtThis.Subtract(dtStart)
                    dtThis = CDate(CStr(dtClock))
                    tsDiff2 = dtThis.Subtract(dtEnd)
                    ' Nearer end wins, and ties go to the end. For split 09:00–17:00, clock 12:00
                    ' is 180 minutes from the start and 300 from the end, so the start is chosen.
                    ' Clock 13:00 is 240 from each, so the end is chosen.
                    If Math.Abs(tsDiff.TotalMinutes) < Math.Abs(tsDiff2.TotalMinutes) Then
                        sCode = CStr(LookupById(63434))
                    Else
                        sCode = CStr(LookupById(304380))
                    End If
                    Exit For
                End If
            Next

            ' The code set above decides whether the split start or the split end takes the clock
            ' time.
            If bFound Then
                If sCode = CStr(LookupById(63434)) Then
                    oThisShift.Splits(iSplitFound).StartTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False)
                ElseIf sCode = CStr(LookupById(304380)) Then
                    oThisShift.Splits(iSplitFound).EndTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False)
                End If
            Else
                ' Not inside any split, find the split the time falls before
                iMaxSplit = oThisShift.Splits.Count - 1
                For iNext = 0 To iMaxSplit
                    ' Finds the first split starting after the clock time. The clock time then
                    ' lies in the gap after the previous split, or before the first split when
                    ' iNext is 0.
                    If oThisShift.Splits(iNext).StartTime > oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False) Then
                        If iNext > 0 Then
                            dtThis = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False)
                            tsStartDiff = dtThis.Subtract(oThisShift.Splits(iNext).StartTime)
                            dtThis = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False)
                            tsEndDiff = dtThis.Subtract(oThisShift.Splits(iNext - 1).EndTime)
                            ' For splits 09:00–12:00 and 13:00–17:00 with clock 12:50, the gap is
                            ' 10 minutes from the next start and 50 from the previous end. So the
                            ' next split's start becomes 12:50, unless 13:00 already equals one of
                            ' this person's clock times, in which case the previous end moves
                            ' instead.
                            If Math.Abs(tsStartDiff.TotalMinutes) < Math.Abs(tsEndDiff.TotalMinutes) Then
                                bMatched = False
                                iLastTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes.Count - 1
                                For iCount = 0 To iLastTime
                                    If oThisShift.Splits(iNext).StartTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iCount).Time.ToDate(dtRosterDate, False) Then
                                        oThisShift.Splits(iNext - 1).EndTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False)
                                        bMatched = True
                                        Exit For
                                    End If
                                Next
                                If Not bMatched Then
                                    oThisShift.Splits(iNext).StartTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False)
                                End If
                            Else
                                bStartSet = False
                                iMaxTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes.Count - 1
                                For iTime = 0 To iMaxTime
                                    ' Mirror case: if the previous split's end already matches a
                                    ' recorded clock time, the next split's start takes this clock
                                    ' time instead of overwriting that end.
                                    If oThisShift.Splits(iNext - 1).EndTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iTime).Time.ToDate(dtRosterDate, False) Then
                                        oThisShift.Splits(iNext).StartTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False)
                                        bStartSet = True
                                        Exit For
                                    End If
                                Next
                                If Not bStartSet Then
                                    oThisShift.Splits(iNext - 1).EndTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False)
                                End If
                            End If
                        Else
                            ' A clock time before the first split becomes that split's start.
                            oThisShift.Splits(iNext).StartTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False)
                        End If
                        Exit For
                    ElseIf iNext = oThisShift.Splits.Count - 1 Then
                        If iClock > 0 Then
                            oThisShift.Splits(iNext).EndTime = oClockTimes.Days(_dayOffset).Entries(iStaff).ClockTimes(iClock).Time.ToDate(dtRosterDate, False)
                            Exit For
                        End If
                    End If
                Next
            End If

            ' Refreshes whenever the shift has splits, even if no boundary was moved.
            RefreshMe(True)
        End If
        oThisShift = Nothing
    End Sub

    ''' <summary>
    ''' Rewrites the text with a looked-up pattern before parsing with the current culture. If the
    ''' rewrite changed anything, the parsed date is taken as one day later.
    ''' </summary>
    Private Function ParseClockDate(sDate As String) As DateTime
        Dim sFixed As String = Regex.Replace(sDate, CStr(LookupById(625292)), CStr(LookupById(625326)))
        Dim dtResult As DateTime = Date.ParseExact(sFixed, CStr(LookupById(44156)), Nothing)
        If sFixed <> sDate Then Return dtResult.AddDays(1)
        Return dtResult
    End Function

    ''' <summary>
    ''' Maps combo entries 1–9 to a sort order. Entry 0 leaves _sortOrder unchanged but still saves
    ''' and refreshes. Changes made while printing are ignored.
    ''' </summary>
    Private Sub cboSort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _isPrinting Then Exit Sub
        Dim iSort As Integer
        iSort = cboSort.SelectedIndex
        Select Case iSort
            Case 1
                _sortOrder = enmTimeSort.ROSTER
            Case 2
                _sortOrder = enmTimeSort.FIRST_NAME
            Case 3
                _sortOrder = enmTimeSort.SURNAME
            Case 4
                _sortOrder = enmTimeSort.PAYROLL_CODE
            Case 5
                _sortOrder = enmTimeSort.ROSTER_STAFF_NAME_ORDER
            Case 6
                ' Department sorting needs departments; without them it falls back to first name
                ' or surname, as the local option chooses.
                If _comodFiles.GarviDex.Departments.Count > 0 Then
                    _sortOrder = enmTimeSort.DEPARTMENT
                ElseIf _comodFiles.LocOpts.SortTimesheetsbyFirst Then
                    _sortOrder = enmTimeSort.FIRST_NAME
                Else
                    _sortOrder = enmTimeSort.SURNAME
                End If
            Case 7
                _sortOrder = enmTimeSort.START_TIME
            Case 8
                _sortOrder = enmTimeSort.END_TIME
            Case 9
                _sortOrder = enmTimeSort.ROLE
        End Select
        ' Re-reads local options before setting the sort option and writing them back, so the
        ' saved file keeps its current values apart from the sort option.
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.Time.TimeSortingOption = _sortOrder
        _comodSerialise.WriteLocOpts(Me)

        ' The handler is detached while the combo returns to entry 0, so that reset does not run
        ' this method again.
        RemoveHandler cboSort.SelectedIndexChanged, AddressOf cboSort_SelectedIndexChanged
        cboSort.SelectedIndex = 0
        AddHandler cboSort.SelectedIndexChanged, AddressOf cboSort_SelectedIndexChanged

        RefreshStaffCount()
        RefreshMe(False)
    End Sub

    Private Sub RedrawClockTimes(sender As Object, e As EventArgs)
        ' Passes Nothing as the event arguments; DrawClockTimes is called with the original
        ' sender.
        DrawClockTimes(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Scroll position is reset before refreshing, so the filtered list is redrawn from the top.
    ''' </summary>
    Private Sub StaffSearch_TextChanged(sender As Object, e As EventArgs)
        StaffNameFilter = GetSearchTextBox(Me).Text
        ResetScrollPosition()
        RefreshMe(False)
    End Sub
End Class

End Namespace
