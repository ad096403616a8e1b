' Builds roster shifts from the confirmed days of the loaded timesheet, refreshes the day's hours
' and cost labels, scrolls the shift strips with the mouse wheel, and switches clock-time display
' on the strips. The roster builder and the totals both work from the timesheet start date offset
' by miDayIndexBase14. Scrolling changes miTopVisibleLine and repaints through RefreshMe, holding
' mbIgnoreScroll while the scroll bar value is set.
Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.Cloud.Session

Namespace WelroDex

Partial Public Class frmEndOfDay_API_Faster
    Inherits Form

#Region "properties and variables"

#End Region

#Region "functions and subs"

    ''' <summary>
    ''' Mutates and returns the passed roster; sStaffCode limits copying to one staff member, while
    ''' an empty code copies every shift.
    ''' </summary>
    Private Function CreateRosterFromTimesheet(ByVal ret As Roster, Optional ByVal sStaffCode As String = "") As Roster
        ' A fortnightly timesheet spans day indexes 0 to 13, otherwise 0 to 6.
        Dim iMaxDayNumber As Integer = If(IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6)
        For dayNumber = 0 To iMaxDayNumber
            Dim tDate As Date = mtTimesheetStartDate.AddDays(dayNumber)
            ' The timesheet's confirmed flag is refreshed from DayIsConfirmed before it decides
            ' whether the roster day is rebuilt.
            _timesheet.Days(tDate).IsConfirmed = DayIsConfirmed(dayNumber)
            If _timesheet.Days(tDate).IsConfirmed Then
                ' Each confirmed roster day's shift list is replaced rather than appended to, so
                ' repeated calls do not duplicate shifts; unconfirmed days keep their existing
                ' roster shifts.
                ret.Days(tDate).Shifts = New APIIDList(Of Roster.Shift)
                Dim iMaxShiftNumber As Integer = _timesheet.Days(tDate).Shifts.Count - 1
                For shiftNumber = 0 To iMaxShiftNumber
                    If sStaffCode <> "" AndAlso sStaffCode <> _timesheet.Days(tDate).Shifts(shiftNumber).StaffCode Then Continue For

                    Dim ts As Timesheet.Shift = _timesheet.Days(tDate).Shifts(shiftNumber)
                    ' Merged splits are used, so one roster split is made per merged timesheet
                    ' split, copying only times, role and department.
                    Dim splitsFromTimesheet As List(Of Timesheet.Split) = WelroDex.TimesheetUtilsv2_0._Shift.modAPIShift.GetMergedSplits(_timesheet.Days(tDate).Shifts(shiftNumber), _timesheet.PayGroups.Columns)
                    Dim newRosterShift As New Roster.Shift
                    newRosterShift.StaffCode = ts.StaffCode
                    Dim iMaxSplit As Integer = splitsFromTimesheet.Count - 1
                    Dim newRosterSplit As Roster.Split
                    For i = 0 To iMaxSplit
                        Dim splitFromTimesheet As Timesheet.Split = splitsFromTimesheet.Item(i)
                        newRosterSplit = New Roster.Split
                        newRosterSplit.StartTime = splitFromTimesheet.StartTime
                        newRosterSplit.EndTime = splitFromTimesheet.EndTime
                        newRosterSplit.Role = splitFromTimesheet.Role
                        newRosterSplit.Department = splitFromTimesheet.Department
                        newRosterShift.Splits.Add(newRosterSplit)
                    Next
                    ret.Days.Item(tDate).Shifts.Add(newRosterShift)
                Next
            End If
        Next
        ' The currently shown day is marked confirmed after the loop, even if DayIsConfirmed
        ' returned False for it.
        _timesheet.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).IsConfirmed = True
        Return ret
    End Function

    Private Sub UpdateDailyTotals()
        _comodMain.GetRolesCountedInWorkedHours(_payGroup, False, True)
        Dim this As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
        ' Cost is shown only when confirmed marks are on and the user may see financials.
        If ShowConfirmedMarks AndAlso _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
            ' The font size acts as the layout state, so the label moves up 5 and shrinks only
            ' once, not on every refresh.
            If lblDailyHours.Font.Size = 12 Then
                lblDailyHours.Top = lblDailyHours.Top - 5
                lblDailyHours.Font = New Font(lblDailyHours.Font.Name, 9, FontStyle.Bold)
                lblDailyCost.Visible = True
            End If
            Dim ca As CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(_timesheet, _comodFiles.CustomisedAwardBatches.Items(XeroGeneric.sBATCH_OTHER).CustomisedAward)
            Dim dCost As Single = _Day.modAPIDay.Wage(_timesheet.Days(this), modSession.Username, _payGroup.Columns, _comodFiles.StaffAPI, msDepartmentFilter, True, ca)
            ' Loading is added on top of the wage: a wage of 1000 with LoadingRate 0.1 shows as
            ' 1,100.00.
            dCost = dCost + (dCost * LoadingRate)
            lblDailyCost.Text = Format(dCost, "#,##0.00")
        Else
            ' Restores size 12 and moves the label back down 5, undoing the financial layout once.
            If lblDailyHours.Font.Size = 9 Then
                lblDailyHours.Top = lblDailyHours.Top + 5
                lblDailyHours.Font = New Font(lblDailyHours.Font.Name, 12, FontStyle.Bold)
                lblDailyCost.Visible = False
            End If
            lblDailyCost.Text = Format(0, "#,##0.00")
        End If
        'Hours Label
        lblDailyHours.Text = Format((_Day.modAPIDay.MinutesPaidForDepartments(mTimesheetAPIv2_0.Days(this), msDepartmentFilter) / 60), "0.00#")
        CalcWageSalesPcnt()
    End Sub

    Private Sub HandleMouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim value As Integer

        ' The flag stays True while the scroll bar value is set and is cleared on every exit path.
        mbIgnoreScroll = True
        value = Me.vscMain.Value
        ' Integer division turns a usual wheel step of 120 into one line; a positive delta moves
        ' up.
        value = value - (e.Delta \ 100)

        If value < 0 Then
            mbIgnoreScroll = False
            Exit Sub
        End If
        ' Scrolling stops before the last rows so the shift selectors are not scrolled past the
        ' end.
        If value >= (Me.vscMain.Maximum - SHIFT_SELECTOR_COUNT + 3) Then
            mbIgnoreScroll = False
            Exit Sub
        End If

        Me.vscMain.Value = value

        miTopVisibleLine = value
        RefreshMe(False)
        mbIgnoreScroll = False


    End Sub

    Protected Overridable Property FlipClockTimes() As Boolean
        Get
            Return UseFlippedClock
        End Get
        Set(ByVal value As Boolean)
            UseFlippedClock = value
            If ClockStrips Is Nothing Then Exit Property

            ' The loop runs over the roster strip count, so ClockStrips must hold at least as many
            ' entries as _rosterStrips.
            Dim upperRow As Integer = _rosterStrips.Count - 1
            Dim lowerRow As Integer = 0
            If UseFlippedClock Then
                For i As Integer = lowerRow To upperRow
                    ClockStrips(i).ClockTimeDisplay = RosterStripAPIv2_0.enmClockTimeDisplay.FLIPPED
                Next
            Else
                For i As Integer = lowerRow To upperRow
                    ClockStrips(i).ClockTimeDisplay = RosterStripAPIv2_0.enmClockTimeDisplay.NORMAL
                Next
            End If
        End Set
    End Property

    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        _comodSerialise.ReadLocOpts(Me, "", "")
        ' The checkbox state is copied into the flip-clock option after the form's options are
        ' read, then saved straight back.
        _comodFiles.LocOpts.Time.FlipClockTimes = chkFlipTimes.Checked
        _comodSerialise.WriteLocOpts(Me)
        Me.Refresh()


    End Sub

#End Region


End Class

End Namespace
