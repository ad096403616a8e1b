' Works out whether hours stay hidden for the current timesheet day, overall or for one staff
' member. It also clamps that day's shift splits into business hours, recomputes and shows a
' strip's hours after it changes, and sizes the vertical scrollbar. The day is chosen by
' mtTimesheetStartDate plus miDayIndexBase14. Slide sets mbIgnoreScroll so that
' vscMain_ValueChanged skips RefreshMe while the scrollbar is changed in code. UpdateHoursForDay
' then refreshes indicators, balances and daily totals, and sets mbChanged.
Imports WelroDex
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the incomplete state for this staff code only, so one staff member's hours can show
    ''' while others stay hidden.
    ''' </summary>
    Private Function HideHoursForStaff(ByVal sStaffCode As String) As Boolean
        Dim bResult As Boolean

        ' Hours are shown when the day is confirmed or saved as incomplete for this staff.
        If DayIsConfirmed Then
            bResult = False
        ElseIf Me.DayIsSavedAsIncomplete(miDayIndexBase14, sStaffCode) Then
            bResult = False
        Else
            bResult = True
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Same rule as HideHoursForStaff but uses the day-wide DayIsSavedAsIncomplete overload, so it
    ''' returns True only when the day is neither confirmed nor saved as incomplete.
    ''' </summary>
    Private Function HideHoursForDay() As Boolean
        Dim bResult As Boolean

        If DayIsConfirmed Then
            bResult = False
        ElseIf Me.DayIsSavedAsIncomplete(miDayIndexBase14) Then
            bResult = False
        Else
            bResult = True
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Business hours come from the day at BaseDate plus _dayOffset, while the shifts come from the
    ''' timesheet day at mtTimesheetStartDate plus miDayIndexBase14. Shift and split objects are
    ''' changed in place.
    ''' </summary>
    Private Sub ClampShiftsToBusinessHours()
        Dim dtDay As Date
        Dim dtOpen As Date
        Dim dtClose As Date
        Dim nLastShift As Integer
        Dim nShift As Integer
        Dim shift As ObsaTo.Core.Timesheet.Shift
        Dim nLastSplit As Integer
        Dim nSplit As Integer

        dtDay = CDate(Format(BaseDate.AddDays(_dayOffset), StringTable.StringTable.GetMessageText(237358)))
        _comodMain.GetDayIndex(dtDay)
        dtOpen = _comodFiles.GarviDex.BusinessHours.Span.StartTime.ToDate(dtDay, False)
        dtClose = _comodFiles.GarviDex.BusinessHours.Span.EndTime.ToDate(dtDay, False)
        nLastShift = mTimesheetAPIv2_0.Days.Item(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts.Count - 1

        For nShift = 0 To nLastShift
            shift = mTimesheetAPIv2_0.Days.Item(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts(nShift)
            nLastSplit = shift.Splits.Count - 1
            For nSplit = 0 To nLastSplit
                ' The four checks are independent. With open 09:00 and close 17:00, a split from
                ' 08:00 to 18:00 becomes 09:00 to 17:00, and a split from 07:00 to 08:30 collapses
                ' to 09:00 to 09:00.
                If shift.Splits(nSplit).StartTime < dtOpen Then
                    shift.Splits(nSplit).StartTime = dtOpen
                End If
                If shift.Splits(nSplit).EndTime < dtOpen Then
                    shift.Splits(nSplit).EndTime = dtOpen
                End If
                If shift.Splits(nSplit).StartTime > dtClose Then
                    shift.Splits(nSplit).StartTime = dtClose
                End If
                If shift.Splits(nSplit).EndTime > dtClose Then
                    shift.Splits(nSplit).EndTime = dtClose
                End If
            Next
            shift = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Removes every occurrence of each character in the looked-up set, one character per Replace
    ''' pass, then lowercases the result.
    ''' </summary>
    Private Function StripCharacters(ByVal sText As String) As String
        Dim sChars As String
        Dim sResult As String
        Dim iLast As Integer
        Dim i As Integer

        sChars = CStr(LookupById(622198))
        sResult = sText
        iLast = sChars.Length - 1
        For i = 0 To iLast
            sResult = sResult.Replace(sChars.Substring(i, 1), "")
        Next
        Return sResult.ToLower()
    End Function

    ''' <summary>
    ''' Notes are keyed first by date and then by staff code; if either key is missing the result is
    ''' an empty string.
    ''' </summary>
    Public Function DailyNoteForStaff(ByVal StaffCode As String) As String
        Dim retval As String

        Dim dtDay As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14).Date
        retval = ""
        If _dailyNotes.ContainsKey(dtDay.Date) Then
            If _dailyNotes(dtDay.Date).ContainsKey(StaffCode) Then
                retval = _dailyNotes(dtDay.Date)(StaffCode)
            End If
        End If
        Return retval
    End Function

    ''' <summary>
    ''' The sender must be a RosterStripAPIv2_0 whose Name holds the column after the first
    ''' underscore, so a name ending "_3" updates HoursLabels(3). A total of 450 minutes gives 7.5
    ''' hours.
    ''' </summary>
    Private Sub UpdateHoursForDay(ByVal sender As Object)
        Dim strip As RosterStripAPIv2_0
        Dim shift As ObsaTo.Core.Timesheet.Shift
        Dim dWorkedInDay As Single
        Dim nColumn As Integer
        Dim nRow As Integer
        Dim nSplitIndex As Integer

        strip = CType(sender, RosterStripAPIv2_0)
        nColumn = CInt(strip.Name.Split("_"c)(1))
        shift = CType(strip.ShiftRef, Core.Timesheet.Shift)
        dWorkedInDay = TimesheetUtilsv2_0._Shift.modAPIShift.TotalMinutesInclRoles(shift) / 60
        If chkOnlyShowWorkedHours.Checked = True Then
            ' With chkOnlyShowWorkedHours checked, the shift total is ignored. Hours are summed again from the
            ' splits, leaving out splits whose role is in ExcludedRoles.
            dWorkedInDay = 0
            'This is to override the day shift department hours calculation
            For nSplitIndex = 0 To strip.ShiftRef.Splits.Count - 1
                ' Split members are read late-bound by names from the string table. Splits whose
                ' role is in ExcludedRoles add nothing.
                If Not ExcludedRoles.Contains(CStr(CallByName(strip.ShiftRef.Splits(nSplitIndex), StringTable.StringTable.GetMessageText(304398), CallType.Get))) Then
                    ' The difference of two split members is read through a further named member
                    ' and divided by 60 before it is added.
                    dWorkedInDay = dWorkedInDay + CallByName(CallByName(strip.ShiftRef.Splits(nSplitIndex), StringTable.StringTable.GetMessageText(304380), CallType.Get) - CallByName(strip.ShiftRef.Splits(nSplitIndex), CStr(LookupById(63434)), CallType.Get), CStr(LookupById(304436)), CallType.Get) / 60
                End If
            Next
        End If

        ' A zero total leaves the label blank instead of showing 0.0. The format gives 1234.56 as
        ' "1,234.6".
        If dWorkedInDay <> 0 Then
            HoursLabels(nColumn).Text = Format(dWorkedInDay, "#,###,###,##0.0")
        Else
            HoursLabels(nColumn).Text = ""
        End If

        ValidateSplitDepartments(strip)
        nRow = FindStaffIndex(App.RosterHelpers.CurrentStaff, shift.StaffCode, True)
        ' -1 means the staff code is not in CurrentStaff, so indicators and balance checks are
        ' skipped for that strip.
        If nRow <> -1 Then
            DrawIndicators(nColumn, shift.StaffCode, App.RosterHelpers.CurrentStaff(nRow), True)
            CheckAcrBalancesForEmployee(App.RosterHelpers.CurrentStaff(nRow))
        End If
        UpdateDailyTotals()
        mbChanged = True
        DailyNoteForStaff(shift.StaffCode)
    End Sub

    ''' <summary>
    ''' Ignored while Slide is adjusting the scrollbar; otherwise moves the top visible line and
    ''' redraws.
    ''' </summary>
    Private Sub vscMain_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If mbIgnoreScroll = True Then
            Exit Sub
        End If
        miTopVisibleLine = vscMain.Value
        RefreshMe(False)
    End Sub

    ''' <summary>
    ''' With capacity 12 minus 2 and 25 visible lines, Maximum becomes 24 and LargeChange 9. The old
    ''' value is kept only if it is 24 or less; otherwise it resets to 0.
    ''' </summary>
    Private Sub Slide()
        Dim iBusinessHours As Integer
        Dim iMax As Integer

        mbIgnoreScroll = True
        iMax = vscMain.Value
        vscMain.Minimum = 0

        If AppSettings.ControlHelpers.CaptureInProgress Then
            iBusinessHours = CalculateShiftSelectorCount(Me.Height, True)
        Else
            iBusinessHours = CalculateShiftSelectorCount(Me.Height, True) - 2
        End If

        If VisibleLineCount > iBusinessHours Then
            vscMain.Maximum = VisibleLineCount - 1
            vscMain.LargeChange = iBusinessHours - 1
            vscMain.Visible = True
            If iMax <= vscMain.Maximum Then
                vscMain.Value = iMax
            Else
                vscMain.Value = 0
            End If
        Else
            vscMain.Visible = False
            vscMain.Maximum = 1
            ' The flag is cleared before Value is reset to 0, so that reset reaches
            ' vscMain_ValueChanged and redraws from the top.
            mbIgnoreScroll = False
            vscMain.Value = 0
        End If

        mbIgnoreScroll = False
    End Sub

    ''' <summary>
    ''' Adds a bold heading label to pnlHeadings, 22 pixels high when Flag is set and 44 otherwise.
    ''' Labels with text anchor top-right; empty ones anchor to the top only.
    ''' </summary>
    Private Sub AddColor(ByVal lblLabel As String, ByVal myArg As ContentAlignment, ByVal iLeft As Integer, ByVal iWidth As Integer, ByVal Flag As Boolean)

        Dim lblDay As New Label
        lblDay.Parent = pnlHeadings
        lblDay.Text = lblLabel
        lblDay.TextAlign = myArg
        lblDay.Font = New Font(lblDay.Font, FontStyle.Bold)
        If Flag Then
            lblDay.SetBounds(iLeft, 0, iWidth, 22)
        Else
            lblDay.SetBounds(iLeft, 0, iWidth, 44)
        End If
        If lblLabel <> vbNullString Then
            lblDay.Anchor = (AnchorStyles.Top Or AnchorStyles.Right)
        Else
            lblDay.Anchor = (AnchorStyles.Top)
        End If

    End Sub

End Class

End Namespace
