' Works out the cost of one staff member's shift for the displayed day on the end-of-day form,
' writes it to that row's detail label, and marks overtime spans on the row's roster strip.
' UpdateStaffShifts copies the staff member's splits from mTimesheetAPIv2_0 into _costingTimesheet
' and runs the award interpreter on them. The interpreter is given a roster that GetStaffEndOfDay
' rebuilds from confirmed timesheet days. UpdateStaffShifts then prices the shift and calls
' ApplyRowIndicators, which reads the splits the interpreter left in _costingTimesheet.
' LoadLocalOptions and ResetLabelFonts switch the cost column on or off and save that choice as a
' local option.
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0
Imports WelroDex.PayCalcsv2_0.modAPIPayCalc
Imports WelroDex.TimesheetUtilsv2_0._Shift.modAPIShift
Imports WelroDex.TimesheetUtilsv2_0._Day.modAPIDay
Imports WelroDex.TimesheetUtilsv2_0._Split.modAPISplit
Imports WelroDex.Cloud.Session.modSession

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits Form

#Region " *** Declarations *** "

#End Region

    ''' <summary>
    ''' Returns without touching the label when neither costs nor overtime indicators are wanted.
    ''' Otherwise it always rewrites DetailLabels(liLine), blanking it when no cost results, and
    ''' redraws indicators when _indicateOvertime is set.
    ''' </summary>
    Private Sub UpdateStaffShifts(ByVal liLine As Integer, ByVal lsStaffCode As String, ByVal lStaffListItemAPI As StaffListItem, ByVal lbStaffOnsite As Boolean)

#Region " *** Description *** "

        '************************************************************************************************************************
        ' Description:	Draws the Costings for each Shift on the Roster
        '************************************************************************************************************************

#End Region

        Dim lDayShiftIndex As Integer
        Dim ldDate As Date
        Dim liShiftIndex As Integer
        Dim laAwardTransitionerAPI As CustomisedAward
        Dim liLastSplitIndex, lSplitIndex As Integer
        Dim ldShiftCost As Single
        Dim lDayShift As Timesheet.Shift
        Dim rowAPI As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow

        If chkCostPerShift.Checked = False AndAlso _indicateOvertime = False Then Exit Sub

        ldShiftCost = 0
        ' A fresh clone of _roster is taken on each call, so GetStaffEndOfDay below always sees
        ' the current roster.
        Dim _currentRoster As Roster = _comodMain.Clone(Of Roster)(_roster)

        ' An empty staff code skips all costing, so ldShiftCost stays 0 and the label is cleared
        ' below.
        If lsStaffCode <> "" Then
            ldDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)
            liShiftIndex = 0
            laAwardTransitionerAPI = _comodMain.UseCustomisedAwardFromTimesheetOrServer(_costingTimesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

            If lbStaffOnsite Then
                ' A staff member on site always gets a shift in _costingTimesheet for this day,
                ' created empty if missing, so the interpreter has a row to allocate into.
                liShiftIndex = IndexOfShift(_costingTimesheet.Days(ldDate), lsStaffCode)
                If liShiftIndex = -1 Then
                    lDayShift = New Timesheet.Shift
                    lDayShift.StaffCode = lsStaffCode
                    _costingTimesheet.Days(ldDate).Shifts.Add(lDayShift)
                    liShiftIndex = _costingTimesheet.Days(ldDate).Shifts.Count - 1
                End If

                lDayShiftIndex = IndexOfShift(mTimesheetAPIv2_0.Days(ldDate), lsStaffCode)
                ' The costing shift's splits are replaced by copies of the source timesheet's
                ' splits. If the staff member has no shift in mTimesheetAPIv2_0, the costing shift
                ' keeps whatever splits it already had.
                If lDayShiftIndex <> -1 Then
                    _costingTimesheet.Days(ldDate).Shifts(liShiftIndex).Splits = New APIIDList(Of Timesheet.Split)
                    liLastSplitIndex = mTimesheetAPIv2_0.Days(ldDate).Shifts(lDayShiftIndex).Splits.Count - 1
                    For lSplitIndex = 0 To liLastSplitIndex
                        _costingTimesheet.Days(ldDate).Shifts(liShiftIndex).Splits.Add(_comodMain.Clone(Of Timesheet.Split)(mTimesheetAPIv2_0.Days(ldDate).Shifts(lDayShiftIndex).Splits(lSplitIndex)))
                    Next lSplitIndex
                End If

                Dim oIntAPI As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(_costingTimesheet)
                rowAPI = GetCollatedTimesheetRow(_costingTimesheet, lsStaffCode)

                ' The roster argument comes from GetStaffEndOfDay, filtered to this staff code.
                ' The weekly flag is the negation of IsFortnightlyTimesheet.
                oIntAPI.AllocatePaidShiftsToPayMinutesForRow(Me _
                                                        , Username _
                                                        , _comodFiles.StaffAPI _
                                                        , rowAPI _
                                                        , mtTimesheetStartDate _
                                                        , chkCostPerShift.Checked _
                                                        , _workingTimesheet _
                                                        , GetStaffEndOfDay(_currentRoster, lsStaffCode) _
                                                        , _awardBase _
                                                        , Not IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) _
                                                        , laAwardTransitionerAPI _
                                                        , False _
                                                        , False)
            Else
                ' Off-site staff are not re-interpreted. Any shift already in _costingTimesheet is
                ' priced as it stands, and -1 here means no cost.
                liShiftIndex = IndexOfShift(_costingTimesheet.Days(ldDate), lsStaffCode)
            End If

            ' Staff excluded from the budget are left at a cost of 0, so their label is blank.
            If Global.RosterRules2.StaffRosterHelpers.IsExcludedFromBudget(Username, lStaffListItemAPI, False) = False Then
                If liShiftIndex <> -1 Then
                    ldShiftCost = TimesheetUtilsv2_0._Shift.modAPIShift.TotalWage(_costingTimesheet.Days(ldDate).Shifts(liShiftIndex), msDepartmentFilter, _costingTimesheet.PayGroups.Columns, laAwardTransitionerAPI, True)
                End If
            End If
        End If

        ' Applies the budget loading on top of the wage. For example, a wage of 100 with a factor
        ' of 0.1 gives 110, shown as "110.00". A wage of 0 stays 0 whatever the factor.
        ldShiftCost = ldShiftCost + (ldShiftCost * _budgetLoadingFactor)

        If ldShiftCost <> 0.0 Then
            DetailLabels(liLine).Text = Format(ldShiftCost, "###0.00")
        Else
            DetailLabels(liLine).Text = ""
        End If

        If _indicateOvertime Then
            ApplyRowIndicators(liLine)
        End If
    End Sub

    ''' <summary>
    ''' Fills ret with the day's timesheet shifts for every confirmed day, so the award spreads
    ''' fixed hours over what was worked rather than what was rostered. Unconfirmed days keep the
    ''' roster's shifts. An empty staff code copies every staff member's shifts. The day being
    ''' shown is then marked confirmed. frmEndOfDay_API_Faster does the same as
    ''' CreateRosterFromTimesheet, in the same argument of AllocatePaidShiftsToPayMinutesForRow.
    ''' </summary>
    Private Function GetStaffEndOfDay(ByVal ret As Roster, Optional ByVal sStaffCode As String = "") As Roster
        ' A fortnightly timesheet walks day numbers 0 to 13 (14 days), and a weekly one walks 0 to
        ' 6 (7 days).
        Dim iMaxDayNumber As Integer = If(IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6)
        For dayNumber As Integer = 0 To iMaxDayNumber
            Dim tDate As Date = mtTimesheetStartDate.AddDays(dayNumber)
            ' Every day in range has its IsConfirmed flag overwritten from DayIsConfirmed before
            ' it is tested, so flags left by earlier calls do not carry over.
            mTimesheetAPIv2_0.Days(tDate).IsConfirmed = DayIsConfirmed(dayNumber)
            If mTimesheetAPIv2_0.Days(tDate).IsConfirmed Then
                ' On a confirmed day, all of ret's rostered shifts are discarded, including other
                ' staff members' shifts when a staff code is given. Only timesheet shifts that
                ' pass the filter below are put back.
                ret.Days(tDate).Shifts = New APIIDList(Of Roster.Shift)
                For shiftNumber As Integer = 0 To mTimesheetAPIv2_0.Days(tDate).Shifts.Count - 1
                    Dim ts As Timesheet.Shift = mTimesheetAPIv2_0.Days(tDate).Shifts(shiftNumber)
                    If sStaffCode <> "" AndAlso sStaffCode <> ts.StaffCode Then Continue For

                    ' One roster split is made for each merged timesheet split.
                    Dim splitsFromTimesheet As List(Of Timesheet.Split) = TimesheetUtilsv2_0._Shift.modAPIShift.GetMergedSplits(ts, mTimesheetAPIv2_0.PayGroups.Columns)
                    Dim newRosterShift As New Roster.Shift
                    newRosterShift.StaffCode = ts.StaffCode
                    For Each splitFromTimesheet As Timesheet.Split In splitsFromTimesheet
                        Dim newRosterSplit As New Roster.Split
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
        ' The displayed day is flagged confirmed only after the loop, so this does not change
        ' which days ret took from the timesheet in this call. The next call resets it again from
        ' DayIsConfirmed.
        mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).IsConfirmed = True
        Return ret
    End Function

    ''' <summary>
    ''' Redraws the overtime markers on one row's roster strip from the splits the interpreter left
    ''' in _costingTimesheet.
    ''' </summary>
    Private Sub ApplyRowIndicators(ByVal liLine As Integer)

        '********************************************************************************************************************
        ' Draw the costing tabs
        '********************************************************************************************************************
        Dim lDayShiftIndex As Integer
        Dim ldDate As Date
        Dim liLastSplitIndex As Integer
        Dim lSplitIndex As Integer
        Dim lSplit As Timesheet.Split
        Dim liLastColSplit As Integer
        Dim licolSplitOT As Integer
        Dim liColIndex As Integer
        Dim lbOTDesc As Boolean
        Dim lColour As Object

        lDayShiftIndex = -1
        ldDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)

        ' A row is only looked up when the day index lies inside the timesheet (0–13 fortnightly,
        ' 0–6 weekly) and the line falls within the visible line count. The header label's Tag
        ' supplies the staff code.
        If miDayIndexBase14 <= IIf(IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6) Then
            If miTopVisibleLine + liLine < _visibleLineCount Then
                lDayShiftIndex = IndexOfShift(_costingTimesheet.Days(ldDate), CStr(HeaderLabels(liLine).Tag))
            End If
        End If

        ' Indicators are cleared before any early exit, so a row with no shift loses its stale
        ' markers. Such a row skips the Refresh at the end.
        _rosterStrips(liLine).ClearIndicators()

        If lDayShiftIndex = -1 Then Exit Sub

        liLastSplitIndex = _costingTimesheet.Days(ldDate).Shifts(lDayShiftIndex).Splits.Count - 1
        For lSplitIndex = 0 To liLastSplitIndex
            lSplit = _costingTimesheet.Days(ldDate).Shifts(lDayShiftIndex).Splits(lSplitIndex)
            'All are now presumed to be OT splits.
            If lSplit.IsOT Then
                liLastColSplit = lSplit.TSColumns.Count - 1
                For licolSplitOT = 0 To liLastColSplit
                    ' TSColumns is walked by its keys, which are pay group column indexes rather
                    ' than positions.
                    liColIndex = lSplit.TSColumns.Keys(licolSplitOT)
                    If lSplit.TSColumns(liColIndex).Spans IsNot Nothing Then
                        If lSplit.TSColumns(liColIndex).Spans.Count > 0 Then
                            ' Keys outside the pay group column list are skipped, so
                            ' Columns(liColIndex) cannot go out of range.
                            If liColIndex < _costingTimesheet.PayGroups.Columns.Count Then
                                ' The flag is reset before each lookup, so a value left from an
                                ' earlier column cannot add an indicator for this one.
                                lbOTDesc = False
                                lColour = _comodFiles.Colours.GetOTColColour(_costingTimesheet.PayGroups.Columns(liColIndex).Name, lbOTDesc)
                                If lbOTDesc Then
                                    _rosterStrips(liLine).AddIndicator(lSplit.TSColumns(liColIndex).Spans, lColour)
                                End If
                            End If
                        End If
                    End If
                Next licolSplitOT
            End If
            lSplit = Nothing
        Next lSplitIndex

        _rosterStrips(liLine).Refresh()
    End Sub

    Private Sub LoadLocalOptions(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Without SEE_FINANCIALS, the toggle changes nothing: no fonts, no compact state, no saved
        ' option.
        If IsPermissionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS) Then
            ' ResetLabelFonts must run before IsCompact is updated, because it detects the change
            ' by comparing the checkbox with the old IsCompact value.
            If _isRefreshing Then
                ResetLabelFonts()
            End If

            IsCompact = chkCostPerShift.Checked

            If _isRefreshing Then
                RefreshMe(True)
            End If

            ' The local options are read first, then HideCosts is set to the opposite of the
            ' checkbox, and then they are written back.
            _comodSerialise.ReadLocOpts(Me, "", "")
            _comodFiles.LocOpts.Time.HideCosts = Not chkCostPerShift.Checked
            _comodSerialise.WriteLocOpts(Me)
        End If
    End Sub

    ''' <summary>
    ''' Changes labels only on a transition. Checked while not compact shrinks status labels to 7pt
    ''' and shows the cost labels. Unchecked while compact restores 8.25pt and hides them. Any other
    ''' combination leaves the labels as they are.
    ''' </summary>
    Private Sub ResetLabelFonts()

        Dim liLastIndex As Integer
        Dim lblIndex As Integer

        If chkCostPerShift.Checked Then
            If IsCompact = False Then
                liLastIndex = StatusLabels.Length - 1
                For lblIndex = 0 To liLastIndex
                    If StatusLabels(lblIndex) IsNot Nothing Then
                        StatusLabels(lblIndex).Font = New Drawing.Font(StatusLabels(lblIndex).Font.Name, 7, Drawing.FontStyle.Regular)
                    End If
                Next lblIndex

                '================================================
                ' Turn the cost labels on
                '================================================
                liLastIndex = DetailLabels.Length - 1
                For lblIndex = 0 To liLastIndex
                    If DetailLabels(lblIndex) IsNot Nothing Then
                        DetailLabels(lblIndex).Visible = True
                    End If
                Next lblIndex
            End If
        ElseIf IsCompact Then
            liLastIndex = StatusLabels.Length - 1
            For lblIndex = 0 To liLastIndex
                If StatusLabels(lblIndex) IsNot Nothing Then
                    StatusLabels(lblIndex).Font = New Drawing.Font(StatusLabels(lblIndex).Font.Name, 8.25F, Drawing.FontStyle.Regular)
                End If
            Next lblIndex

            '================================================
            ' Turn the cost labels off
            '================================================
            liLastIndex = DetailLabels.Length - 1
            For lblIndex = 0 To liLastIndex
                If DetailLabels(lblIndex) IsNot Nothing Then
                    DetailLabels(lblIndex).Visible = False
                End If
            Next lblIndex
        End If

    End Sub

End Class
End Namespace
