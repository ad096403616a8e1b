' Works out per-row shift costs and overtime markers for the end-of-day grid, and switches the
' cost labels on or off. RebuildTimesheet refills the working _timesheet from mTimesheetAPIv2_0,
' keeping only shifts in the department filter, and runs pay-minute allocation over all of them.
' DrawIndicators costs one row's shift and can first resync that shift from the source and
' re-allocate just that row. While _isSaving is set, it then calls ApplyRowIndicators to paint
' coloured overtime spans on the row's roster strip. OnFormLoad3 and RefreshLabels make the labels
' follow chkCostPerShift and store that choice as HideCosts.
Imports WelroDex.TimesheetUtilsv2_0._Shift.modAPIShift
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills ConfirmedLabels(liI) with the loaded wage for sStaffCode on the current day. With
    ''' bFlashbacks, the working shift is first resynced from the source and re-allocated; without
    ''' it, the shift is costed as it stands.
    ''' </summary>
    Private Sub DrawIndicators(ByVal liI As Integer, ByVal sStaffCode As String, ByVal rStaff As clStaff.Entry, ByVal bFlashbacks As Boolean)
        Dim tTotal As Single
        Dim tsRoster As ObsaTo.Core.Roster

        Dim tdDate As Date
        Dim miMaxOP As Integer
        Dim miMatch As Integer
        Dim miSource As Integer
        Dim tsCustAward As ObsaTo.Core.CustomisedAward
        Dim tsShift As ObsaTo.Core.Timesheet.Shift

        ' A save needs this pass even with costs hidden, because the overtime indicators are
        ' redrawn at the end.
        If Not chkCostPerShift.Checked AndAlso Not _isSaving Then Exit Sub

        tTotal = 0
        tsRoster = _comodMain.Clone(Of ObsaTo.Core.Roster)(_roster)

        If sStaffCode <> "" Then

            ' The day is an offset from the period start, e.g. a start date plus 3 gives the
            ' fourth day.
            tdDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)
            miMatch = 0

            tsCustAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

            If bFlashbacks Then

                miMatch = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(_timesheet.Days(tdDate), sStaffCode)

                ' If there is no working shift for this staff member yet, an empty one is appended
                ' and its index becomes Count - 1.
                If miMatch = -1 Then
                    tsShift = New ObsaTo.Core.Timesheet.Shift
                    tsShift.StaffCode = sStaffCode
                    _timesheet.Days(tdDate).Shifts.Add(tsShift)
                    miMatch = _timesheet.Days(tdDate).Shifts.Count - 1
                End If

                miSource = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(tdDate), sStaffCode)

                ' The splits are replaced wholesale, not merged, so splits from an earlier pass
                ' cannot linger. When the source has no shift, the working splits are left as they
                ' were.
                If miSource <> -1 Then

                    _timesheet.Days(tdDate).Shifts(miMatch).Splits = New ObsaTo.Core.APIIDList(Of ObsaTo.Core.Timesheet.Split)

                    miMaxOP = mTimesheetAPIv2_0.Days(tdDate).Shifts(miSource).Splits.Count - 1

                    For miOP As Integer = 0 To miMaxOP
                        _timesheet.Days(tdDate).Shifts(miMatch).Splits.Add(_comodMain.Clone(Of ObsaTo.Core.Timesheet.Split)(mTimesheetAPIv2_0.Days(tdDate).Shifts(miSource).Splits(miOP)))
                    Next

                End If

                Dim oInterpreter As New Interpreter(_timesheet)
                Dim oRow As CollatedTimesheetRow = GetCollatedTimesheetRow(_timesheet, sStaffCode)
                ' Re-allocates only this staff member's collated row, against a roster built for
                ' this staff code. The fortnight test is negated, so True here means a weekly
                ' period.
                oInterpreter.AllocatePaidShiftsToPayMinutesForRow(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, oRow, mtTimesheetStartDate, chkCostPerShift.Checked, Nothing, CreateRosterFromTimesheet(tsRoster, sStaffCode), Nothing, Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), tsCustAward, False, False)

            Else

                miMatch = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(_timesheet.Days(tdDate), sStaffCode)

            End If

            ' If the user may not view this staff entry, tTotal stays 0 and the label is blanked.
            If Global.RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, rStaff, False, False) Then

                If miMatch <> -1 Then
                    tTotal = TotalWage(_timesheet.Days(tdDate).Shifts(miMatch), msDepartmentFilter, _timesheet.PayGroups.Columns, tsCustAward, True)
                End If

            End If

        End If

        ' Adds the loading on top, e.g. 200 with LoadingRate 0.25 gives 250. A zero total stays
        ' zero.
        tTotal += tTotal * LoadingRate

        If tTotal <> 0 Then
            ConfirmedLabels(liI).Text = Format(tTotal, CStr(LookupById(245938)))
        Else
            ConfirmedLabels(liI).Text = ""
        End If

        If _isSaving Then
            ApplyRowIndicators(liI)
        End If

    End Sub

    Private Sub ApplyRowIndicators(ByVal liI As Integer)
        Dim tdDate As Date
        Dim miMatch As Integer
        Dim miMaxOP As Integer, miOP As Integer
        Dim tsSplit As ObsaTo.Core.Timesheet.Split
        Dim miMaxCol As Integer, miCol As Integer, miColKey As Integer
        Dim bFound As Boolean
        Dim oColour As Object

        ' Defaults to -1, so rows past the period or below the visible lines are cleared and left
        ' empty.
        miMatch = -1
        tdDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)

        ' The last valid day offset is 13 for a fortnightly period and 6 otherwise.
        If miDayIndexBase14 <= IIf(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6) Then
            If miTopVisibleLine + liI < VisibleLineCount Then
                ' The row's staff code is read from the Tag of its clock label.
                miMatch = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(_timesheet.Days(tdDate), CStr(ClockLabels(liI).Tag))
            End If
        End If

        ' Cleared before the match test, so a row that no longer matches loses its old indicators.
        _rosterStrips(liI).ClearIndicators()

        If miMatch = -1 Then Exit Sub

        miMaxOP = _timesheet.Days(tdDate).Shifts(miMatch).Splits.Count - 1

        For miOP = 0 To miMaxOP

            tsSplit = _timesheet.Days(tdDate).Shifts(miMatch).Splits(miOP)

            ' Only overtime splits are painted, with one indicator for each column that has at
            ' least one span.
            If tsSplit.IsOT Then

                miMaxCol = tsSplit.TSColumns.Count - 1

                For miCol = 0 To miMaxCol

                    miColKey = tsSplit.TSColumns.Keys(miCol)

                    If tsSplit.TSColumns(miColKey).Spans IsNot Nothing Then
                        If tsSplit.TSColumns(miColKey).Spans.Count > 0 Then

                            bFound = False
                            ' The colour is looked up by pay group column name. Columns with no
                            ' configured colour (bFound stays False) are skipped.
                            oColour = _comodFiles.Colours.GetOTColColour(_timesheet.PayGroups.Columns(miColKey).Name, bFound)

                            If bFound Then
                                _rosterStrips(liI).AddIndicator(tsSplit.TSColumns(miColKey).Spans, CType(oColour, Color))
                            End If

                        End If
                    End If

                Next

            End If

            tsSplit = Nothing

        Next

        _rosterStrips(liI).Refresh()

    End Sub

    Private Sub OnFormLoad3(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS) Then Exit Sub

        ' RefreshLabels compares the checkbox with the old ShowConfirmedMarks to decide whether to
        ' toggle, so it must run before that value is updated. In the reverse order it would never
        ' act.
        If _isInitialised Then RefreshLabels()

        ShowConfirmedMarks = chkCostPerShift.Checked

        If _isInitialised Then RefreshMe(True)

        _comodSerialise.ReadLocOpts(Me, "", "")

        ' The stored options are read first, then HideCosts is set to the opposite of the checkbox
        ' before they are written back.
        _comodFiles.LocOpts.Time.HideCosts = Not chkCostPerShift.Checked

        _comodSerialise.WriteLocOpts(Me)

    End Sub

    Private Sub RefreshLabels()

        Dim y As Integer = 0, z As Integer = 0
        Dim p As Integer = 0, miDayOT As Integer = 0

        ' Acts only on a change of state. Showing the cost labels shrinks the hours labels to 7pt,
        ' and hiding them restores 8.25pt. Null entries in either array are skipped.
        If chkCostPerShift.Checked Then

            If Not ShowConfirmedMarks Then

                For y = 0 To HoursLabels.Length - 1

                    If HoursLabels(y) IsNot Nothing Then
                        HoursLabels(y).Font = New Font(HoursLabels(y).Font.Name, 7, FontStyle.Regular)
                    End If

                Next

                For z = 0 To ConfirmedLabels.Length - 1

                    If ConfirmedLabels(z) IsNot Nothing Then
                        ConfirmedLabels(z).Visible = True
                    End If

                Next

            End If

        Else

            If ShowConfirmedMarks Then

                For p = 0 To HoursLabels.Length - 1

                    If HoursLabels(p) IsNot Nothing Then
                        HoursLabels(p).Font = New Font(HoursLabels(p).Font.Name, 8.25F, FontStyle.Regular)
                    End If

                Next

                For miDayOT = 0 To ConfirmedLabels.Length - 1

                    If ConfirmedLabels(miDayOT) IsNot Nothing Then
                        ConfirmedLabels(miDayOT).Visible = False
                    End If

                Next

            End If

        End If

    End Sub

    Private Sub RebuildTimesheet()
        Dim iD As Integer, iDay As Integer, iMaxDay As Integer
        Dim iShift As Integer, iMaxShift As Integer, iStaff As Integer
        Dim tsDay As ObsaTo.Core.Timesheet.Day
        Dim rStaff As clStaff.Entry
        Dim tdDate As Date
        Dim tsRoster As ObsaTo.Core.Roster
        Dim tsCustAward As ObsaTo.Core.CustomisedAward

        ' Nothing is rebuilt unless costs are shown or overtime indication is on.
        If Not chkCostPerShift.Checked AndAlso Not _comodFiles.Colours.IndicateOT Then Exit Sub

        ' The working days are thrown away and rebuilt from mTimesheetAPIv2_0 on each call.
        _timesheet.Days = New ObsaTo.Core.Timesheet.DayList

        ' Public holiday parts are copied for all 14 days whatever the period length, while shifts
        ' are copied only for 7 or 14 days below.
        For iD = 0 To 13
            tdDate = mtTimesheetStartDate.AddDays(iD)
            _timesheet.Days(tdDate).PHParts = _comodMain.Clone(Of List(Of ObsaTo.Core.Timesheet.PHPart))(mTimesheetAPIv2_0.Days(tdDate).PHParts)
        Next

        iMaxDay = CInt(IIf(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6))

        For iDay = 0 To iMaxDay

            tsDay = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(iDay))
            iMaxShift = tsDay.Shifts.Count - 1

            For iShift = 0 To iMaxShift

                rStaff = New clStaff.Entry
                iStaff = Global.App.RosterHelpers.CurrentStaff.IndexOf(tsDay.Shifts(iShift).StaffCode, True)

                If iStaff <> -1 Then
                    rStaff = Global.App.RosterHelpers.CurrentStaff(iStaff)
                End If

                ' Only shifts of staff in msDepartmentFilter reach the working timesheet.
                If _comodMain.InDepartment(tsDay.Shifts(iShift).StaffCode, msDepartmentFilter) Then
                    _timesheet.Days(mtTimesheetStartDate.AddDays(iDay)).Shifts.Add(_comodMain.Clone(Of ObsaTo.Core.Timesheet.Shift)(tsDay.Shifts(iShift)))
                End If

            Next

            tsDay = Nothing

        Next

        Dim oInterpreter As New Interpreter(_timesheet)
        tsRoster = _comodMain.Clone(Of ObsaTo.Core.Roster)(_roster)
        ' The award is resolved from the source timesheet here, whereas DrawIndicators resolves it
        ' from _timesheet.
        tsCustAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(mTimesheetAPIv2_0, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
        ' Allocates across every copied shift in one pass, with the roster built for all staff
        ' (empty staff code).
        oInterpreter.AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, mtTimesheetStartDate, chkCostPerShift.Checked, Nothing, CreateRosterFromTimesheet(tsRoster, ""), Nothing, False, Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), tsCustAward, False, False, True)

    End Sub

End Class
End Namespace
