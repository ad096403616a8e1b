' Code-behind for an end-of-day timesheet form: it checks whether the current day is still open
' for entry, keeps each shift split inside business hours, and redraws the header, scroll bar and
' per-day hour labels. The day being edited is chosen by miDayIndexBase14, counted from
' mtTimesheetStartDate. UpdateScrollBar and OnScrollValueChanged share mbIgnoreScroll, so resizing
' the bar in code does not start a redraw. RefreshRosterStrip runs after a roster strip changes:
' it recalculates the strip's hours, updates staff data and totals, and sets mbChanged.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form

    Private Function ValidateDayEntry(ByVal StaffCode As String) As Boolean

        ' Exit Function returns the default False, so True comes back only when the day is neither
        ' confirmed nor saved as incomplete for this staff code.
        If DayIsConfirmed Then Exit Function
        If DayIsSavedAsIncomplete(miDayIndexBase14, StaffCode) Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Same test as ValidateDayEntry but for the whole day rather than one staff member: True only
    ''' when the day is unconfirmed and not saved as incomplete.
    ''' </summary>
    Private Function HasPendingDay() As Boolean

        If DayIsConfirmed Then
            HasPendingDay = False
        Else
            If DayIsSavedAsIncomplete(miDayIndexBase14) Then
                HasPendingDay = False
            Else
                HasPendingDay = True
            End If
        End If

    End Function
    Private Sub ClampShiftSplits()

        ' get variables
        Dim DisplayDate As Date = CDate(Format(BaseDate.AddDays(_currentDayIndex), "dd MMM yyyy"))
        ' Formatting and parsing again drops the time part, so the open and close times below are
        ' built on midnight of the displayed date.
        _comodMain.GetDayIndex(DisplayDate)
        Dim dtOpen As DateTime = _comodFiles.GarviDex.BusinessHours.Span.StartTime.ToDate(DisplayDate, False)
        Dim dtClose As DateTime = _comodFiles.GarviDex.BusinessHours.Span.EndTime.ToDate(DisplayDate, False)
        Dim nLastShiftOnDisplayDay As Integer = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts.Count - 1

        For i As Integer = 0 To nLastShiftOnDisplayDay

            Dim tShift As Timesheet.Shift = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts(i)
            Dim iLastSplit As Integer = tShift.Splits.Count - 1

            ' Each split is pushed into the open–close window. With hours 09:00–17:00, a split of
            ' 07:30–18:00 becomes 09:00–17:00, and one of 06:00–08:00 becomes 09:00–09:00, which
            ' is zero length.
            For ii As Integer = 0 To iLastSplit

                ' trim times of splits if before open
                If tShift.Splits(ii).StartTime < dtOpen Then
                    tShift.Splits(ii).StartTime = dtOpen
                End If
                If tShift.Splits(ii).EndTime < dtOpen Then
                    tShift.Splits(ii).EndTime = dtOpen
                End If

                ' trim times of splits if after close
                If tShift.Splits(ii).StartTime > dtClose Then
                    tShift.Splits(ii).StartTime = dtClose
                End If
                If tShift.Splits(ii).EndTime > dtClose Then
                    tShift.Splits(ii).EndTime = dtClose
                End If

            Next ii

            tShift = Nothing

        Next i

    End Sub
    Private Function SanitizeText(ByVal sTime As String) As String

        Dim sChars As String = "am"
        Dim sBuffer As String = sTime

        ' Replace is case-sensitive and runs before ToLower, so only lowercase a and m are
        ' removed: "9:30am" gives "9:30", while "9:30AM" gives "9:30am".
        For i As Integer = 0 To sChars.Length - 1

            sBuffer = sBuffer.Replace(sChars.Substring(i, 1), "")

        Next

        Return sBuffer.ToLower()

    End Function
    Private Sub CreateHeaderLabel(ByVal sText As String, ByVal LabelAlignment As ContentAlignment, _
           ByVal nLeft As Integer, ByVal nWidth As Integer, ByVal bAnchor As Boolean)

        Dim lbl As Label : lbl = New Label

        With lbl

            .Parent = pnlHeadings
            .Text = sText
            .TextAlign = LabelAlignment
            .Font = New Font(.Font, FontStyle.Bold)

            ' bAnchor only sets the height, 22 or 44 pixels. The anchor itself depends on the
            ' label text below.
            If bAnchor Then
                .SetBounds(nLeft, 0, nWidth, 22)
            Else
                .SetBounds(nLeft, 0, nWidth, 44)
            End If

            If sText = "&" Then
                .Anchor = AnchorStyles.Top
            Else
                .Anchor = AnchorStyles.Right Or AnchorStyles.Top
            End If

        End With

    End Sub
    Private Sub OnScrollValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' UpdateScrollBar raises this flag while it sets Value itself, so those changes don't call
        ' RefreshMe.
        If mbIgnoreScroll Then Exit Sub

        miTopVisibleLine = vscMain.Value

        RefreshMe(False)

    End Sub
    Private Sub UpdateScrollBar()

        mbIgnoreScroll = True

        Dim nScrollValue As Integer = vscMain.Value
        vscMain.Minimum = 0

        Dim nVisibleBodyLineCount As Integer
        If AppSettings.ControlHelpers.CaptureInProgress Then
            nVisibleBodyLineCount = CalculateSalesPeriod(Me.Height, True)
        Else
            ' Outside a capture, two fewer body lines count as visible.
            nVisibleBodyLineCount = CalculateSalesPeriod(Me.Height, True) - 2
        End If

        If _visibleLineCount <= nVisibleBodyLineCount Then
            vscMain.Visible = False
            vscMain.Maximum = 1
            ' The flag is cleared before Value is reset, so resetting to 0 can raise
            ' OnScrollValueChanged and redraw from the top.
            mbIgnoreScroll = False
            vscMain.Value = 0
        Else
            ' Example: 30 lines with 12 visible gives Maximum 29 and LargeChange 11. A user can
            ' then scroll no further than 29 − 11 + 1 = 19.
            vscMain.Maximum = _visibleLineCount - 1
            vscMain.LargeChange = nVisibleBodyLineCount - 1
            vscMain.Visible = True
            ' The old position is kept unless the list has shrunk past it.
            If nScrollValue > vscMain.Maximum Then
                vscMain.Value = 0
            Else
                vscMain.Value = nScrollValue
            End If
        End If

        mbIgnoreScroll = False

    End Sub
    Public Function DailyNoteForStaff(ByVal StaffCode As String) As String

        Dim dt As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
        ' Notes are looked up first by date, then by staff code. A missing date or a missing staff
        ' code both give "".
        If _clockCache.ContainsKey(dt.Date) Then

            If _clockCache(dt.Date).ContainsKey(StaffCode) Then
                Return _clockCache(dt.Date).Item(StaffCode)
            Else
                Return ""
            End If

        Else
            Return ""
        End If

    End Function
    Private Sub RefreshRosterStrip(ByVal sender As Object)

        Dim rs As RosterStripAPIv2_0 = CType(sender, RosterStripAPIv2_0)

        '
        ' get iDay from the strip's name
        '
        Dim iDay As Integer = CInt(rs.Name.Split(CChar("_"))(1))
        Dim tShift As Timesheet.Shift = CType(rs.ShiftRef, Timesheet.Shift)
        Dim sngWorkedHours As Single
        Dim iStaffIndex As Integer
        Dim iCurrentStaffIndex As Integer
        Dim nSplit As Integer
        Dim nLastSplitIndex As Integer

        If tShift Is Nothing Then
            Return
        End If

        '
        ' get work time from tShift
        '
        sngWorkedHours = TimesheetUtilsv2_0._Shift.modAPIShift.TotalMinutesInclRoles(tShift) / 60
        If chkOnlyShowWorkedHours.Checked Then
            sngWorkedHours = 0.0
            nLastSplitIndex = CInt(rs.ShiftRef.Splits.Count - 1)

            For nSplit = 0 To nLastSplitIndex
                If Not _departmentList.Contains(CStr(rs.ShiftRef.Splits(nSplit).Department)) Then
                    ' With the checkbox on, hours are only the splits whose department is not in
                    ' _departmentList. Example: 09:00–12:00 counted and 13:00–14:30 excluded gives
                    ' 3.00.
                    sngWorkedHours = CSng(sngWorkedHours + (rs.ShiftRef.Splits(nSplit).EndTime - rs.ShiftRef.Splits(nSplit).StartTime).TotalMinutes / 60)
                End If
            Next nSplit
        End If

        '
        ' stamp the decimal hours worked on the day's label
        '
        If sngWorkedHours <> 0.0! Then
            ' Zero hours leave the label blank instead of showing "0.00".
            StatusLabels(iDay).Text = Format(sngWorkedHours, "0.00")
        Else
            StatusLabels(iDay).Text = ""
        End If

        NormaliseSplitDepartments(rs)

        iStaffIndex = FindStaffIndex(_comodFiles.StaffAPI, tShift.StaffCode, True)
        iCurrentStaffIndex = App.RosterHelpers.CurrentStaff.IndexOf(tShift.StaffCode, True)

        ' Shifts are updated only for staff found in StaffAPI, and balances are checked only if
        ' the person is also in CurrentStaff.
        If iStaffIndex <> -1 Then
            UpdateStaffShifts(iDay, tShift.StaffCode, _comodFiles.StaffAPI.Items(iStaffIndex), True)
            If iCurrentStaffIndex <> -1 Then
                Call CheckAcrBalancesForEmployee(App.RosterHelpers.CurrentStaff(iCurrentStaffIndex))
            End If
        End If

        RefreshDailyTotals()

        mbChanged = True

        DailyNoteForStaff(tShift.StaffCode)

    End Sub

End Class
End Namespace
