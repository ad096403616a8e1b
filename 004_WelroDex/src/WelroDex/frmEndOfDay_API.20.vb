' Adjusts a rostered shift's splits to match an employee's clock times and keeps the end-of-day
' grid's sort order and load sequence in step. ApplyClockTimeToSplits reads one clock time for the
' current day and either moves the nearer edge of the split that contains it or, when no split
' contains it, moves an edge bordering the gap or end it falls in; it then redraws through
' RefreshMe. The sort handler maps the combo choice to TimeSortOrder, saves it to LocOpts and
' refreshes. The methods share form state such as _currentDayIndex, miDayIndexBase14, BaseDate and
' TimeSortOrder.
Imports System.Globalization

Namespace WelroDex

'---------------------------------------------------------------------------
Partial Public Class frmEndOfDay_API
  Inherits System.Windows.Forms.Form


#Region "Variables"

#End Region

  ''' <summary>
  ''' Moves one split boundary of rsShift to the clock time at iTimeBlockIndex for sName on the
  ''' current day, then refreshes the form; a shift with no ShiftRef or no splits is left unchanged
  ''' and not refreshed.
  ''' </summary>
  Private Sub ApplyClockTimeToSplits(ByVal sName As String, ByVal iTimeBlockIndex As Integer, ByVal rsShift As RosterStripAPIv2_0, ByVal rClocks As clClockTimes)

    Dim poShift As ObsaTo.Core.Timesheet.Shift
    Dim iEmployeeIndex As Int32
    Dim dTempDate As Date

    Dim bFoundSplit As Boolean
    Dim iSplitTargetIndex As Int32
    Dim sSplitEdge As String

    Dim dtScan As Date
    Dim dtScanEnd As Date

    Dim ppStrt As Date
    Dim ppEnd As Date
    Dim tGridDate As Date
    Dim dtDay As Date
    Dim dtTemp As Date
    Dim dtClock As Date

    Dim ts1 As TimeSpan
    Dim ts2 As TimeSpan
    Dim tsFromStart As TimeSpan
    Dim tsFromEnd As TimeSpan

    Dim bStartMatched As Boolean
    Dim bEndMatched As Boolean

    Dim i As Integer
    Dim j As Integer
    Dim k As Integer
    Dim l As Integer

    If rsShift.ShiftRef Is Nothing = False Then
      poShift = rsShift.ShiftRef

      If poShift.Splits.Count > 0 Then

        ' The employee's position in the current day's entries, found by name, is reused for every
        ' clock-time lookup below.
        iEmployeeIndex = rClocks.Days(_currentDayIndex).Entries.IndexOf(sName)
        ' Anchor date handed to ToDate so each clock time becomes a full date on the timesheet
        ' day.
        dTempDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)

        bFoundSplit = False
        iSplitTargetIndex = -1
        sSplitEdge = ""

        ' Look for the split whose time span holds the clock time
        For i = 0 To poShift.Splits.Count - 1

          dtScan = poShift.Splits(i).StartTime
          dtScanEnd = poShift.Splits(i).EndTime

          ' Steps a minute at a time from the split start toward its end and stops early on the
          ' clock time, so a match needs a clock time a whole number of minutes after the start
          ' and no later than the end. Example: with a split of 09:00 to 13:00, a clock time of
          ' 10:30 is reached after 90 steps.
          While Date.Compare(dtScan, rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False)) <> 0 AndAlso Date.Compare(dtScan, dtScanEnd) < 0
            dtScan = dtScan.AddMinutes(1)
          End While

          If Date.Compare(dtScan, rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False)) = 0 Then

            bFoundSplit = True
            iSplitTargetIndex = i

            dtDay = BaseDate.AddDays(miDayIndexBase14)
            dtDay = dtDay.Date
            ppStrt = Date.ParseExact(dtDay.ToString(StringResources2.StringTable.GetMessageText(131112)) & StringResources2.StringTable.GetMessageText(4832) & poShift.Splits(i).StartTime.ToString(CStr(GetObjectByIndex(67500))), CStr(GetObjectByIndex(78116)), CultureInfo.InvariantCulture)

            dtDay = BaseDate.AddDays(miDayIndexBase14)
            dtDay = dtDay.Date
            ppEnd = Date.ParseExact(dtDay.ToString(CStr(GetObjectByIndex(131112))) & StringResources2.StringTable.GetMessageText(4832) & poShift.Splits(i).EndTime.ToString(StringResources2.StringTable.GetMessageText(67500)), CStr(GetObjectByIndex(78116)), CultureInfo.InvariantCulture)

            ' A start whose formatted time equals the value fetched by index 553404 is pinned to
            ' 23:59:59 of the same day; the end gets the same treatment below.
            If poShift.Splits(i).StartTime.ToString(StringResources2.StringTable.GetMessageText(67500)) = CStr(GetObjectByIndex(553404)) Then
              dtTemp = New Date(ppStrt.Year, ppStrt.Month, ppStrt.Day, 23, 59, 59)
              ppStrt = CDate(dtTemp.ToString(CStr(GetObjectByIndex(86598))))
            End If

            If poShift.Splits(i).EndTime.ToString(CStr(GetObjectByIndex(67500))) = CStr(GetObjectByIndex(553404)) Then
              dtTemp = New Date(ppEnd.Year, ppEnd.Month, ppEnd.Day, 23, 59, 59)
              ppEnd = CDate(dtTemp.ToString(StringResources2.StringTable.GetMessageText(86598)))
            End If

            ' Split times dated after the timesheet day belong to the next day, so the rebuilt
            ' start and end move forward one day to keep the distances below correct across
            ' midnight.
            If Date.Compare(poShift.Splits(i).StartTime.Date, dTempDate.Date) > 0 Then
              ppStrt = ppStrt.AddDays(1)
            End If

            If Date.Compare(poShift.Splits(i).EndTime.Date, dTempDate.Date) > 0 Then
              ppEnd = ppEnd.AddDays(1)
            End If

            dtDay = BaseDate.AddDays(miDayIndexBase14)
            dtDay = dtDay.Date
            tGridDate = Date.ParseExact(dtDay.ToString(StringResources2.StringTable.GetMessageText(131112)) & StringResources2.StringTable.GetMessageText(4832) & Convert.ToDateTime(rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToString(False, False)).ToString(StringResources2.StringTable.GetMessageText(67500)), CStr(GetObjectByIndex(78116)), CultureInfo.InvariantCulture)

            dtClock = Convert.ToDateTime(rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToString(False, False))

            If dtClock.ToString(StringResources2.StringTable.GetMessageText(67500)) = CStr(GetObjectByIndex(553404)) Then
              dtTemp = New Date(tGridDate.Year, tGridDate.Month, tGridDate.Day, 23, 59, 59)
              tGridDate = CDate(dtTemp.ToString(StringResources2.StringTable.GetMessageText(86598)))
            End If

            ' Minutes past 1440 (a full day) put the clock time on the next day; for example, 1500
            ' minutes means 01:00 the following day, while exactly 1440 stays on the same day.
            If rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.MinutesSinceMidnight > 1440 Then
              tGridDate = tGridDate.AddDays(1)
            End If

            ts1 = Date.Parse(CStr(tGridDate)).Subtract(ppStrt)
            ts2 = Date.Parse(CStr(tGridDate)).Subtract(ppEnd)

            ' The clock time belongs to whichever end of the split it is closer to
            If Math.Abs(ts1.TotalMinutes) >= Math.Abs(ts2.TotalMinutes) Then
              sSplitEdge = CStr(GetObjectByIndex(304380))
            Else
              sSplitEdge = CStr(GetObjectByIndex(63434))
            End If

            Exit For
          End If

        Next

        If bFoundSplit Then

          If sSplitEdge = CStr(GetObjectByIndex(63434)) Then
            poShift.Splits(iSplitTargetIndex).StartTime = rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False)
          ElseIf sSplitEdge = CStr(GetObjectByIndex(304380)) Then
            poShift.Splits(iSplitTargetIndex).EndTime = rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False)
          End If

        Else

          ' No split contains the clock time, so the first split starting after it marks the gap
          ' the time falls in; splits are taken in list order.
          For j = 0 To poShift.Splits.Count - 1

            If Date.Compare(poShift.Splits(j).StartTime, rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False)) > 0 Then

              If j > 0 Then

                ' Distances from the clock time to this split's start and to the previous split's
                ' end decide which border of the gap moves. A tie goes to the previous split's
                ' end. Example: previous end 12:00, next start 13:00, clock 12:40 gives 20 and 40
                ' minutes, so the next split's start is chosen.
                tsFromStart = rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False).Subtract(poShift.Splits(j).StartTime)
                tsFromEnd = rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False).Subtract(poShift.Splits(j - 1).EndTime)

                If Math.Abs(tsFromStart.TotalMinutes) < Math.Abs(tsFromEnd.TotalMinutes) Then

                  bStartMatched = False

                  ' If the nearer start already equals one of the employee's clock times for the
                  ' day, that start is kept and the previous split's end takes the new time
                  ' instead.
                  For k = 0 To rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes.Count - 1
                    If Date.Compare(poShift.Splits(j).StartTime, rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(k).Time.ToDate(dTempDate, False)) = 0 Then
                      poShift.Splits(j - 1).EndTime = rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False)
                      bStartMatched = True
                      Exit For
                    End If
                  Next

                  If Not bStartMatched Then
                    poShift.Splits(j).StartTime = rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False)
                  End If

                Else

                  bEndMatched = False

                  ' Same rule for the previous split's end: an end already matching a clock time
                  ' stays, and the next split's start moves.
                  For l = 0 To rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes.Count - 1
                    If Date.Compare(poShift.Splits(j - 1).EndTime, rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(l).Time.ToDate(dTempDate, False)) = 0 Then
                      poShift.Splits(j).StartTime = rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False)
                      bEndMatched = True
                      Exit For
                    End If
                  Next

                  If Not bEndMatched Then
                    poShift.Splits(j - 1).EndTime = rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False)
                  End If

                End If

              Else
                ' A clock time earlier than every split moves the first split's start back to it.
                poShift.Splits(j).StartTime = rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False)
              End If

              Exit For

            ElseIf j = poShift.Splits.Count - 1 AndAlso iTimeBlockIndex > 0 Then
              poShift.Splits(j).EndTime = rClocks.Days(_currentDayIndex).Entries(iEmployeeIndex).ClockTimes(iTimeBlockIndex).Time.ToDate(dTempDate, False)
              Exit For
            End If

          Next

        End If

        RefreshMe(True)

      End If

      poShift = Nothing

    End If

  End Sub

  ''' <summary>
  ''' Parses a roster time string with the format at index 44156 in the current culture. When the
  ''' regex replacement changes the input, the result is moved to the next day.
  ''' </summary>
  Private Function ParseRosterTime(ByVal ssHoursValue As String) As Date
    Dim ppStrt As Date
    Dim DateTimeString As String

    DateTimeString = System.Text.RegularExpressions.Regex.Replace(ssHoursValue, CStr(GetObjectByIndex(625292)), CStr(GetObjectByIndex(625326)))
    ppStrt = Date.ParseExact(DateTimeString, CStr(GetObjectByIndex(44156)), Nothing)
    If ssHoursValue <> DateTimeString Then
      ppStrt = ppStrt.AddDays(1)
    End If


    Return ppStrt

  End Function

  ''' <summary>
  ''' Ignored while _isInitializing is set. Combo indexes not listed, including 0, leave
  ''' TimeSortOrder unchanged, but the value is still saved and the grid refreshed.
  ''' </summary>
  Private Sub OnSortOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSort.SelectedIndexChanged

    If _isInitializing Then Exit Sub

    Select Case cboSort.SelectedIndex
      Case 7
        TimeSortOrder = modEnums.enmTimeSort.START_TIME
      Case 8
        TimeSortOrder = modEnums.enmTimeSort.END_TIME
      Case 1
        TimeSortOrder = modEnums.enmTimeSort.ROSTER
      Case 2
        TimeSortOrder = modEnums.enmTimeSort.FIRST_NAME
      Case 9
        TimeSortOrder = modEnums.enmTimeSort.ROLE
      Case 4
        TimeSortOrder = modEnums.enmTimeSort.PAYROLL_CODE
      Case 3
        TimeSortOrder = modEnums.enmTimeSort.SURNAME
      Case 6
        ' Index 6 sorts by department only when departments exist; otherwise it falls back to
        ' first name or surname according to LocOpts.SortTimesheetsbyFirst.
        If GarviDex.Departments.Count > 0 Then
          TimeSortOrder = modEnums.enmTimeSort.DEPARTMENT
        ElseIf LocOpts.SortTimesheetsbyFirst Then
          TimeSortOrder = modEnums.enmTimeSort.FIRST_NAME
        Else
          TimeSortOrder = modEnums.enmTimeSort.SURNAME
        End If
      Case 5
        TimeSortOrder = modEnums.enmTimeSort.ROSTER_STAFF_NAME_ORDER
    End Select

    ' Options are re-read before the sort option is set, so the write saves current values with
    ' only the sort changed.
    ReadLocOpts(Me, "", "")
    LocOpts.Time.TimeSortingOption = TimeSortOrder
    _comodSerialise.WriteLocOpts(Me)

    ' Unless a capture is in progress, the combo resets to index 0 with this handler detached, so
    ' the reset does not re-enter it and save and refresh a second time.
    If Not AppSettings.ControlHelpers.CaptureInProgress Then
      RemoveHandler cboSort.SelectedIndexChanged, AddressOf OnSortOptionChanged
      cboSort.SelectedIndex = 0
      AddHandler cboSort.SelectedIndexChanged, AddressOf OnSortOptionChanged
    End If

    UpdateSelectedStaffIndex()
    RefreshMe(Not RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username))

  End Sub

  ''' <summary>
  ''' Forwards the click to PaintClockTimes with no event arguments.
  ''' </summary>
  Private Sub HandleEndOfDayClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    PaintClockTimes(sender, Nothing)
  End Sub

  ''' <summary>
  ''' The staff-name filter is read from the search box and the scroll position reset before the
  ''' first refresh and the end-of-day load.
  ''' </summary>
  Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
    StaffNameFilter = CStr(GetTextBoxText(GetSearchTextBox(Me)))
    ResetScroll()
    RefreshMe(Not RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username))
    LoadEndOfDay()
  End Sub


End Class


End Namespace
