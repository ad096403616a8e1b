' Decides, for one staff member on the current day, whether an end-of-day row is shown. It
' combines the staff record, their Timesheet shift, their clock times and their rostered shift,
' and the rule it applies depends on which of three radio buttons is checked. IsShiftException
' gathers the clocks and applies the visibility rules. For the exceptions option it then hands off
' to HasClockToleranceException when the site pays by roster, or to HasMinuteMismatch otherwise.
' These methods share form state: the timesheet start date, the day index, the department filter,
' the roster and the clock-time sets. ExtUpdateRules rebuilds the current day through the
' Timesheet API, then resets scrolling, the selected staff index and the display, in that order.
Imports ObsaTo
Imports WelroDex.RosterUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits Form

    '-----
    'Purpose:   Decides whether the staff member is shown for the current day, according to the selected display option.
    'Accepts:   oShift - the staff member's Timesheet shift, or Nothing.
    '           sStaffCode - the staff member's code.
    'Returns:   True when the staff member is shown.
    '-----
    Private Function IsShiftException(ByVal oShift As Core.Timesheet.Shift, ByVal sStaffCode As String) As Boolean
        Dim iStaffIndex As Integer
        Dim iClockCount As Integer
        Dim oClockTimes As clClockTimes
        Dim lAllClocks As List(Of clClockTimes.clClock)
        Dim lDepartmentClocks As List(Of clClockTimes.clClock)
        Dim iEntryIndex As Integer
        Dim bShowStaff As Boolean
        Dim oEntry As clClockTimes.clEntry
        Dim iClock As Integer
        Dim iPaidSplits As Integer
        Dim tRosterDate As Date
        Dim iRosterShift As Integer
        Dim tDayDate As Date
        Dim iDayShift As Integer

        ' A result of -1 means the code is not among the current staff. Later checks then skip
        ' every staff-record rule, so only the shift decides the default visibility.
        iStaffIndex = Global.App.RosterHelpers.CurrentStaff.IndexOf(sStaffCode, True)
        iClockCount = 0

        ' Indexes 0 to 6 read from _defaultClockTimes and 7 or more from _clockTimes. Both sets
        ' are also passed to UpdateDay in ExtUpdateRules.
        oClockTimes = If(miDayIndexBase14 <= 6, _defaultClockTimes, _clockTimes)

        ' lAllClocks holds every clock of the entry and lDepartmentClocks only the filtered ones.
        ' The callees choose between them depending on whether end of day runs by department.
        lAllClocks = New List(Of clClockTimes.clClock)
        lDepartmentClocks = New List(Of clClockTimes.clClock)

        'Collect the clock times of the staff member for the current day
        iEntryIndex = oClockTimes.Days(_currentDayIndex).Entries.IndexOf(sStaffCode)
        If iEntryIndex <> -1 Then
            oEntry = oClockTimes.Days(_currentDayIndex).Entries(iEntryIndex)
            For iClock = 0 To oEntry.ClockTimes.Count - 1
                lAllClocks.Add(_comodMain.Clone(Of clClockTimes.clClock)(oEntry.ClockTimes(iClock)))
                ' A clock counts for the department list when no filter is set, when its
                ' department is in the filter, or when its department is empty, so unassigned
                ' clocks are never filtered out.
                If msDepartmentFilter.Count = 0 OrElse msDepartmentFilter.Contains(oEntry.ClockTimes(iClock).Department) OrElse oEntry.ClockTimes(iClock).Department = "" Then
                    lDepartmentClocks.Add(_comodMain.Clone(Of clClockTimes.clClock)(oEntry.ClockTimes(iClock)))
                End If
            Next
            oEntry = Nothing
        End If

        ' bShowStaff starts True. It is cleared for unknown or terminated staff with no shift
        ' splits, and for staff hidden on end of day for the current user. It is read only by the
        ' always-show check and the show-all-staff branch.
        bShowStaff = True

        If iStaffIndex = -1 Then
            If oShift Is Nothing OrElse oShift.Splits.Count = 0 Then
                bShowStaff = False
            End If
        Else
            If Global.App.RosterHelpers.CurrentStaff(iStaffIndex).IsTerminated Then
                If oShift Is Nothing OrElse oShift.Splits.Count = 0 Then
                    bShowStaff = False
                End If
            End If
            If Global.RosterRules2.StaffRosterHelpers.IsHiddenOnEod(Cloud.Session.modSession.Username, Global.App.RosterHelpers.CurrentStaff(iStaffIndex).Code) Then
                bShowStaff = False
            End If
        End If

        ' When end of day runs by department, a known staff member outside the filtered
        ' departments is hidden before any display option is considered.
        If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso iStaffIndex <> -1 Then
            If Not _comodMain.InDepartment(Global.App.RosterHelpers.CurrentStaff(iStaffIndex).Code, msDepartmentFilter) Then
                Return False
            End If
        End If

        ' iClockCount stays 0 unless the staff member is known, matches the filter for the current
        ' user and has a clock entry. It then counts all of the entry's clocks, not only the
        ' filtered ones.
        If iStaffIndex <> -1 AndAlso Global.RosterRules2.StaffRosterHelpers.StaffMatchesDepartments(Cloud.Session.modSession.Username, Global.App.RosterHelpers.CurrentStaff(iStaffIndex).Code, msDepartmentFilter) AndAlso iEntryIndex <> -1 Then
            iClockCount = oClockTimes.Days(_currentDayIndex).Entries(iEntryIndex).ClockTimes.Count
        End If

        ' The always-show rule overrides every display option, but only when bShowStaff survived
        ' the earlier checks.
        If iStaffIndex <> -1 AndAlso bShowStaff AndAlso RosterRules2.StaffRosterHelpers.ShowsAlwaysOnEOD(Cloud.Session.modSession.Username, Global.App.RosterHelpers.CurrentStaff(iStaffIndex).Code) Then
            Return True
        End If

        ' A hidden staff member has already lost bShowStaff above, so this return keeps them out
        ' of every option branch.
        If iStaffIndex <> -1 AndAlso Global.RosterRules2.StaffRosterHelpers.IsHiddenOnEod(Cloud.Session.modSession.Username, Global.App.RosterHelpers.CurrentStaff(iStaffIndex).Code) Then
            Return False
        End If

        If radOnlyShowExceptions.Checked Then
            'A single clock time is always an exception
            If lDepartmentClocks.Count = 1 OrElse iClockCount = 1 Then
                Return True
            End If

            ' With no Timesheet shift the paid split count is 0, which the callees treat as
            ' nothing paid.
            iPaidSplits = If(oShift Is Nothing, 0, TimesheetUtilsv2_0._Shift.modAPIShift.PaidSplitsForDepartments(oShift, msDepartmentFilter))
            tRosterDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)
            ' -1 means no rostered shift on this date, and both callees branch on that value.
            iRosterShift = Global.Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(_roster.Days(tRosterDate), sStaffCode)

            ' Both pay-by-roster methods compare clock times with roster times. Every other
            ' default method compares paid minutes instead.
            If _comodFiles.SiteSettings.TCP.DefaultPays.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER OrElse _comodFiles.SiteSettings.TCP.DefaultPays.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES Then
                If _comodFiles.GarviDex.EndOfDayByDepartment Then
                    Return HasClockToleranceException(iPaidSplits, iRosterShift, lDepartmentClocks)
                Else
                    Return HasClockToleranceException(iPaidSplits, iRosterShift, lAllClocks)
                End If
            Else
                Return HasMinuteMismatch(iPaidSplits, iRosterShift, oShift, lAllClocks, lDepartmentClocks)
            End If
        ElseIf radHideNoPay.Checked Then
            ' Any clock time, any paid Timesheet split in the filter, or any rostered split in the
            ' filter keeps the row. The row is hidden only when all three are absent.
            If lDepartmentClocks.Count > 0 OrElse iClockCount > 0 Then
                Return True
            End If

            If oShift IsNot Nothing AndAlso TimesheetUtilsv2_0._Shift.modAPIShift.PaidSplitsForDepartments(oShift, msDepartmentFilter) > 0 Then
                Return True
            End If

            tDayDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)
            iDayShift = Global.Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(_roster.Days(tDayDate), sStaffCode)
            If iDayShift > -1 AndAlso RosterUtilsv2_0._Shift.modAPIShift.SplitsForDepartments(_roster.Days(tDayDate).Shifts(iDayShift), msDepartmentFilter) > 0 Then
                Return True
            End If

            Return False
        Else
            ' Show-all-staff still drops staff cleared earlier and known staff terminated before
            ' the timesheet start. An unknown staff code skips the termination test.
            If bShowStaff AndAlso (iStaffIndex = -1 OrElse Not Global.App.RosterHelpers.CurrentStaff(iStaffIndex).WasTerminatedBefore(mtTimesheetStartDate)) Then
                Return True
            End If

            Return False
        End If
    End Function

    '-----
    'Purpose:   Compares the clock times with the rostered shift, using the clock in and clock out tolerances.
    'Accepts:   iPaidSplits - the number of paid splits.
    '           iRosterShift - the index of the rostered shift, or -1.
    '           lClocks - the clock times.
    'Returns:   True when the clock times are outside the tolerances.
    '-----
    Private Function HasClockToleranceException(ByVal iPaidSplits As Integer, ByVal iRosterShift As Integer, ByVal lClocks As List(Of clClockTimes.clClock)) As Boolean
        Dim tDate As Date
        Dim oRosterShift As Core.Roster.Shift
        Dim iStartMinutes As Integer
        Dim iEndMinutes As Integer
        Dim tsDifference As TimeSpan

        ' Unrostered staff are an exception as soon as they have any paid split or clock time.
        If iRosterShift = -1 Then
            'Not rostered
            If iPaidSplits > 0 OrElse lClocks.Count > 0 Then
                Return True
            End If
        Else
            tDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)
            oRosterShift = _roster.Days(tDate).Shifts(iRosterShift)

            ' With no paid splits, a roster in the filtered departments or any clock is an
            ' exception. With paid splits, a roster outside the filter or no clocks at all is an
            ' exception.
            If iPaidSplits = 0 Then
                If RosterUtilsv2_0._Shift.modAPIShift.SplitsForDepartments(oRosterShift, msDepartmentFilter) > 0 Then
                    Return True
                End If
                If lClocks.Count > 0 Then
                    Return True
                End If
            Else
                If RosterUtilsv2_0._Shift.modAPIShift.SplitsForDepartments(oRosterShift, msDepartmentFilter) = 0 Then
                    Return True
                End If
                If lClocks.Count = 0 Then
                    Return True
                End If

                ' Only the first and last clocks are compared: the first against the start of the
                ' first roster split, the last against the end of the last split. Both clocks are
                ' placed on the roster date before subtracting.
                tsDifference = lClocks(0).Time.ToDate(tDate, False) - oRosterShift.Splits(0).StartTime
                ' CInt rounds to whole minutes. A positive value means late: a clock at 9:07
                ' against a 9:00 start gives 7, which is an exception only if ClockInTolerance is
                ' below 7.
                iStartMinutes = CInt(tsDifference.TotalMinutes)
                tsDifference = lClocks(lClocks.Count - 1).Time.ToDate(tDate, False) - oRosterShift.Splits(oRosterShift.Splits.Count - 1).EndTime
                iEndMinutes = CInt(tsDifference.TotalMinutes)

                With _comodFiles.SiteSettings.TCP.DefaultPays
                    'Clock in
                    If iStartMinutes > 0 Then
                        If iStartMinutes > .ClockInTolerance Then
                            Return True
                        End If
                    Else
                        ' An early or on-time clock gives zero or less. For example, 8:50 against
                        ' 9:00 gives -10, compared as 10 with ClockInEarlyTolerance.
                        If Math.Abs(iStartMinutes) > .ClockInEarlyTolerance Then
                            Return True
                        End If
                    End If

                    'Clock out
                    If iEndMinutes > 0 Then
                        ' Leaving after the roster end is checked against ClockOutLateTolerance.
                        ' Leaving before or exactly at it is checked against ClockOutTolerance.
                        If iEndMinutes > .ClockOutLateTolerance Then
                            Return True
                        End If
                    Else
                        If Math.Abs(iEndMinutes) > .ClockOutTolerance Then
                            Return True
                        End If
                    End If
                End With
            End If
        End If

        Return False
    End Function

    '-----
    'Purpose:   Compares the paid minutes of the Timesheet shift with the rostered minutes.
    'Accepts:   iPaidSplits - the number of paid splits.
    '           iRosterShift - the index of the rostered shift, or -1.
    '           oShift - the Timesheet shift, or Nothing.
    '           lAllClocks - all clock times.
    '           lDepartmentClocks - the clock times in the filtered departments.
    'Returns:   True when the minutes differ.
    '-----
    Private Function HasMinuteMismatch(ByVal iPaidSplits As Integer, ByVal iRosterShift As Integer, ByVal oShift As Core.Timesheet.Shift, ByVal lAllClocks As List(Of clClockTimes.clClock), ByVal lDepartmentClocks As List(Of clClockTimes.clClock)) As Boolean
        Dim tDate As Date
        Dim oRosterShift As Core.Roster.Shift
        Dim sRoles As List(Of String)

        If iRosterShift = -1 Then
            'Not rostered
            If _comodFiles.GarviDex.EndOfDayByDepartment Then
                If iPaidSplits > 0 OrElse lDepartmentClocks.Count > 0 Then
                    Return True
                End If
            Else
                If iPaidSplits > 0 OrElse lAllClocks.Count > 0 Then
                    Return True
                End If
            End If
        Else
            tDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)
            oRosterShift = _roster.Days(tDate).Shifts(iRosterShift)

            ' Unlike the tolerance check, clocks alone raise no exception here when nothing is
            ' paid; only a roster in the filtered departments does.
            If iPaidSplits = 0 Then
                If RosterUtilsv2_0._Shift.modAPIShift.SplitsForDepartments(oRosterShift, msDepartmentFilter) > 0 Then
                    Return True
                End If
            Else
                If RosterUtilsv2_0._Shift.modAPIShift.SplitsForDepartments(oRosterShift, msDepartmentFilter) = 0 Then
                    Return True
                End If

                ' The roles counted in worked hours for the pay group, together with the site
                ' break settings, are passed to MinutesRostered when summing the rostered side.
                sRoles = _comodMain.GetRolesCountedInWorkedHours(_payGroup, False, True)
                ' Any difference counts, however small. For example, 480 paid minutes against 450
                ' rostered returns True. A missing Timesheet shift counts as 0 paid minutes.
                If If(oShift Is Nothing, 0, TimesheetUtilsv2_0._Shift.modAPIShift.GetPaidSplitMinutesForDepartment(oShift, msDepartmentFilter, True)) <> RosterUtilsv2_0._Shift.modAPIShift.MinutesRostered(oRosterShift, msDepartmentFilter, sRoles, _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes) Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    Private Sub HandleKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Only F1 is handled, by calling StartVideoAssist. Other keys are left to other handlers.
        If e.KeyCode = Keys.F1 Then
            'Avoid more KeyEvents by setting e.handled = True
            e.Handled = True

            Call _comodMain.StartVideoAssist()
        End If
    End Sub

    '-----
    'Purpose:   Updates the current day of the Timesheet, then redisplays the data on the form.
    'Accepts:   None.
    'Returns:   None.
    '-----
    Public Sub ExtUpdateRules()
        Dim sDepartments As List(Of String)
        Dim bUpdateDay As Boolean
        Dim iIndex As Integer

        ' These departments may be pruned by the loop below before the rest are handed to
        ' UpdateDay.
        sDepartments = GetUnconfirmedDepartments()
        bUpdateDay = False

        If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso sDepartments.Count > 0 Then
            ' Walking backwards lets RemoveAt drop items without skipping the next one. A
            ' department is removed when ValidateDayEntry returns True for it, and bUpdateDay is
            ' then recomputed from whether any remain.
            For iIndex = sDepartments.Count - 1 To 0 Step -1
                bUpdateDay = ValidateDayEntry(sDepartments(iIndex))
                If bUpdateDay Then
                    sDepartments.RemoveAt(iIndex)
                End If
            Next

            bUpdateDay = sDepartments.Count > 0
        Else
            ' Without departments, HasPendingDay alone decides, and sDepartments is still passed
            ' to UpdateDay as returned.
            bUpdateDay = HasPendingDay()
        End If

        ' bUpdateDay tells UpdateDay whether to update the day. The form's roster, both clock sets
        ' and the current day are passed along with the group found for the timesheet start date.
        Call modAPITimesheetFillv2_0.UpdateDay(mTimesheetAPIv2_0, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, sDepartments, mtTimesheetStartDate, miDayIndexBase14, _roster, _defaultClockTimes, _clockTimes, bUpdateDay, False, _currentDay, _comodFiles.GarviDex, _comodFiles.SiteSettings, GetGroupAt(_comodFiles.Groups, mtTimesheetStartDate), Nothing)

        Call ResetScroll()
        Call UpdateSelectedStaffIndex()

        'Update the form to show the new data
        Call RefreshMe(True)
    End Sub

    ''' <summary>
    ''' Formats hour values with two decimals and blanks zeros. Negative column indexes are left
    ''' untouched.
    ''' </summary>
    Private Sub HandleCellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        If e.ColumnIndex >= 0 Then
            Dim fHours As Single = 0

            Try
                ' Strings are parsed with CSng, so "7.5" shows as 7.50 and "0" becomes blank. An
                ' empty string is left as it is.
                If TypeOf e.Value Is String Then
                    If e.Value <> "" Then
                        fHours = CSng(e.Value)
                        If fHours = 0 Then
                            e.Value = ""
                        Else
                            e.Value = Format(fHours, "0.00")
                        End If
                    End If
                Else
                    If e.Value = 0 Then
                        e.Value = ""
                    Else
                        fHours = CSng(e.Value)
                        e.Value = Format(fHours, "0.00")
                    End If
                End If
            Catch exc As Exception
                ' A value that cannot be converted blanks the cell instead of letting the
                ' exception escape the formatting event.
                e.Value = ""
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks one of the three radio buttons that IsShiftException reads to choose its rule. A
    ''' value not listed leaves the selection unchanged.
    ''' </summary>
    Protected Overridable Sub SetOption(ByVal [Option] As enumOptions)
        Select Case [Option]
            Case enumOptions.HIDE_NO_PAY
                radHideNoPay.Checked = True
            Case enumOptions.SHOW_ALL_STAFF
                radShowAllStaff.Checked = True
            Case enumOptions.ONLY_SHOW_EXCEPTIONS
                radOnlyShowExceptions.Checked = True
        End Select
    End Sub

End Class
End Namespace
