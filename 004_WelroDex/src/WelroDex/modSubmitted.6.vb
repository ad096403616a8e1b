' Turns one pay calculation for a group into extra minutes on a submitted row's days.
' AddCalcTypeMinutesToDays handles the threshold, per-day, per-week, per-fortnight, public-holiday
' and per-split additions. It first tallies each day's minutes into two PayTotals, one for
' role-filtered worked minutes and one for all minutes, then adds calc.Figure hours where a day
' qualifies. ApplyFixedAndManualMinutes settles an hour figure for fixed and salaried types and
' spreads it over the days with BuildDeptMinuteSpread, or uses the employee's manual minutes
' instead, then writes the result into the paid splits. Both methods add into
' SplitColumnMinutes(splitCol).rawMinsNoSpan and create an empty zero-period split when a day
' needs one and has none.
Imports WelroDex.modEnums
Imports WelroDex.clGroups

Namespace WelroDex
Partial Public Module modSubmitted

    ''' <summary>
    ''' Every addition lands on the day's first paid split at column splitCol. Hour figures from
    ''' calc are multiplied by 60, so a Figure of 2.5 adds 150 minutes. When weekOnly is set, only
    ''' days 0 to 6 are read or changed.
    ''' </summary>
    Private Sub AddCalcTypeMinutesToDays(ByVal submitted As clSubmitted, ByVal rowIndex As Integer, ByVal calcGroup As clGroups.clGroup, ByVal roleNames As List(Of String), ByVal payName As String, ByVal calc As clGroups.clCalc, ByVal splitCol As Integer, ByVal publicHolidays As List(Of List(Of clPeriod)), ByVal weekOnly As Boolean)
        ' Holds per-day minutes limited to roleNames. Public-holiday-only days may be zeroed here,
        ' and the "worked" day, week and fortnight cases read this.
        Dim workedTotals As New PayTotals
        ' Holds per-day minutes including all roles. The "with any hours" cases read this.
        Dim anyTotals As New PayTotals
        ' Fourteen slots, indexed by day 0 to 13.
        Dim otMinutes(13) As Integer
        Dim phMinutes(13) As Integer
        ' Days 7 to 13 form the second week, so weekIndex is 1 for them.
        For dayIndex As Integer = 0 To If(weekOnly = False, 13, 6)
            Dim weekIndex As Integer = If(dayIndex >= 7, 1, 0)
            anyTotals.ShiftCounts(dayIndex) = submitted.Rows(rowIndex).Days(dayIndex).TotalMinutesInclRoles
            workedTotals.ShiftCounts(dayIndex) = submitted.Rows(rowIndex).Days(dayIndex).TotalMinutes(roleNames, True)
            otMinutes(dayIndex) = submitted.Rows(rowIndex).Days(dayIndex).TotalOTMinutes
            phMinutes(dayIndex) = submitted.Rows(rowIndex).Days(dayIndex).TotalPHMinutes(roleNames, True)
            ' A day counts as unworked only when every worked minute is a public-holiday minute.
            ' With 480 worked and 480 PH the day becomes 0, but with 600 worked and 480 PH it
            ' stays 600.
            If calcGroup.PHHoursDoNotCountAsWorked = True Then
                If workedTotals.ShiftCounts(dayIndex) = phMinutes(dayIndex) Then workedTotals.ShiftCounts(dayIndex) = 0
            End If
            ' Called for both totals after the day's count is final, so the zeroing above is
            ' already reflected.
            IncrementDayCounters(workedTotals, dayIndex, weekIndex)
            IncrementDayCounters(anyTotals, dayIndex, weekIndex)
        Next
        ' Both totals are processed with the same figure before the second loop reads Seed,
        ' Bounds, Scores, Rates, Mode, Offset, Ratio and StartIndices from them.
        SpreadPayAcrossDays(workedTotals, calc.Figure)
        SpreadPayAcrossDays(anyTotals, calc.Figure)
        For dayIndex As Integer = 0 To If(weekOnly = False, 13, 6)
            Dim weekIndex As Integer = If(dayIndex >= 7, 1, 0)
            With submitted.Rows(rowIndex).Days(dayIndex)
                Select Case calc.Type
                    Case enmCalcType.Add_a_unit_to_each_day_worked_over_this_many_hours_straight
                        ' Here the threshold is Figure, not Figure2, and the amount added is a
                        ' fixed 60 minutes. With Figure 10, a day value of 620 exceeds 600 and
                        ' gains 60.
                        If submitted.Rows(rowIndex).Days(dayIndex)(roleNames) > (calc.Figure * 60) Then
                            ' Creates a zero-length placeholder split so the minutes have
                            ' somewhere to go on a day with no splits.
                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                            .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += 60
                        End If

                    Case enmCalcType.Add_this_to_each_day_worked_over_this_many_hours
                        ' Compares the TotalMinutes(roleNames, True) form against Figure2 hours,
                        ' then adds Figure hours. With Figure2 8 and Figure 1, a 490-minute day
                        ' gains 60.
                        If submitted.Rows(rowIndex).Days(dayIndex).TotalMinutes(roleNames, True) > (calc.Figure2 * 60) Then
                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                            .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                        End If

                    Case enmCalcType.Add_this_to_each_day_worked_over_this_many_non_overtime_hours
                        ' Same as the case above, but uses the False form of TotalMinutes.
                        If submitted.Rows(rowIndex).Days(dayIndex).TotalMinutes(roleNames, False) > (calc.Figure2 * 60) Then
                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                            .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                        End If

                    Case enmCalcType.Add_this_to_each_day_worked_over_this_many_hours_not_in_a_role
                        ' An empty role list is passed instead of roleNames.
                        If submitted.Rows(rowIndex).Days(dayIndex).TotalMinutes(New List(Of String), True) > (calc.Figure2 * 60) Then
                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                            .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                        End If

                    Case enmCalcType.Add_this_to_each_day_worked_over_this_many_hours_straight
                        ' Uses the day's default indexed value against Figure2, where the unit
                        ' case above used Figure.
                        If submitted.Rows(rowIndex).Days(dayIndex)(roleNames) > (calc.Figure2 * 60) Then
                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                            .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                        End If

                    Case enmCalcType.Add_this_to_each_day_worked_over_this_many_hours_with_no_break_in_day
                        ' Qualifies only when the day's default indexed value equals its
                        ' role-filtered TotalMinutes, and only then is the Figure2 threshold
                        ' checked.
                        If submitted.Rows(rowIndex).Days(dayIndex)(roleNames) = submitted.Rows(rowIndex).Days(dayIndex).TotalMinutes(roleNames, True) Then
                            If submitted.Rows(rowIndex).Days(dayIndex).TotalMinutes(roleNames, True) > (calc.Figure2 * 60) Then
                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                                .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                            End If
                        End If

                    Case enmCalcType.Add_this_to_each_day_worked
                        ' Reads the worked count, so a day zeroed by PHHoursDoNotCountAsWorked
                        ' gets nothing.
                        If workedTotals.ShiftCounts(dayIndex) > 0 Then
                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                            .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                        End If


                    Case enmCalcType.Add_this_to_each_day_with_any_hours
                        If anyTotals.ShiftCounts(dayIndex) > 0 Then
                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                            .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                        End If


                    Case enmCalcType.Add_this_to_each_public_holiday_worked
                        ' Reads the raw PH minutes, which are not affected by the zeroing step.
                        If phMinutes(dayIndex) > 0 Then
                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                            .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                        End If

                    Case enmCalcType.Add_this_to_each_public_holiday_not_worked
                        ' publicHolidays needs an entry for every day index the loop reaches. A
                        ' listed holiday with no PH minutes qualifies.
                        If publicHolidays(dayIndex).Count > 0 AndAlso phMinutes(dayIndex) = 0 Then
                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                            .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                        End If

                    Case enmCalcType.Add_this_to_each_week_worked
                        ' When Seed is 0, the whole weekly amount is placed once on the week's
                        ' last day, day 6 or day 13, if that week's StartIndices entry is above 0.
                        If workedTotals.Seed = 0 Then
                            If (dayIndex = 6 AndAlso workedTotals.StartIndices(0) > 0) OrElse (dayIndex = 13 AndAlso workedTotals.StartIndices(1) > 0) Then
                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                                .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                            End If
                        Else
                            ' Otherwise each day with worked minutes in the week gets
                            ' Rates(weekIndex) hours. The day equal to Bounds(weekIndex) gets
                            ' Scores(weekIndex) hours instead.
                            If workedTotals.ShiftCounts(dayIndex) > 0 Then
                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                                If dayIndex = workedTotals.Bounds(weekIndex) Then
                                    .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (workedTotals.Scores(weekIndex) * 60)
                                Else
                                    .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (workedTotals.Rates(weekIndex) * 60)
                                End If
                            End If
                        End If

                    Case enmCalcType.Add_this_to_each_week_with_any_hours
                        ' Mirrors the weekly worked case, using the all-minutes totals.
                        If anyTotals.Seed = 0 Then
                            If (dayIndex = 6 AndAlso anyTotals.StartIndices(0) > 0) OrElse (dayIndex = 13 AndAlso anyTotals.StartIndices(1) > 0) Then
                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                                .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                            End If
                        Else
                            If anyTotals.ShiftCounts(dayIndex) > 0 Then
                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                                If dayIndex = anyTotals.Bounds(weekIndex) Then
                                    .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (anyTotals.Scores(weekIndex) * 60)
                                Else
                                    .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (anyTotals.Rates(weekIndex) * 60)
                                End If
                            End If

                        End If

                    Case enmCalcType.Add_this_to_each_fortnight_worked
                        ' When Seed is 0, the fortnight amount goes only on day 13 and only if
                        ' Total is above 0. With weekOnly the loop stops at day 6, so this branch
                        ' adds nothing.
                        If workedTotals.Seed = 0 Then
                            If dayIndex = 13 AndAlso workedTotals.Total > 0 Then
                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                                .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                            End If
                        Else
                            If workedTotals.ShiftCounts(dayIndex) > 0 Then
                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                                ' For the fortnight, Mode selects the single day that gets Offset
                                ' hours. Every other day with worked minutes gets Ratio hours.
                                If dayIndex = workedTotals.Mode Then
                                    .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (workedTotals.Offset * 60)
                                Else
                                    .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (workedTotals.Ratio * 60)
                                End If
                            End If

                        End If

                    Case enmCalcType.Add_this_to_each_fortnight_with_any_hours
                        ' Mirrors the fortnight worked case, using the all-minutes totals.
                        If anyTotals.Seed = 0 Then
                            If dayIndex = 13 AndAlso anyTotals.Total > 0 Then
                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                                .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                            End If
                        Else
                            If anyTotals.ShiftCounts(dayIndex) > 0 Then
                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                                If dayIndex = anyTotals.Mode Then
                                    .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (anyTotals.Offset * 60)
                                Else
                                    .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (anyTotals.Ratio * 60)
                                End If
                            End If

                        End If

                    ' Unlike the other cases, no placeholder split is made, so a day without
                    ' splits gains nothing. Every matching split gets the full Figure hours.
                    Case enmCalcType.Add_this_for_each_split_worked
                        For splitIndex As Integer = 0 To .PaidSplits.Count - 1
                            ' A split with no role type always matches. A split with a role
                            ' matches only when that role is in roleNames.
                            If .PaidSplits(splitIndex).RoleType = "" OrElse roleNames.Contains(.PaidSplits(splitIndex).RoleType) Then
                                .PaidSplits(splitIndex).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                            End If
                        Next

                    Case enmCalcType.Add_this_to_each_day_where_overtime_hours_are_more_than
                        ' Compares the day's total OT minutes with Figure2 hours.
                        If otMinutes(dayIndex) > (calc.Figure2 * 60) Then
                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                            .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                        End If

                    ' These types add nothing here, and neither does any type with no case.
                    Case enmCalcType.Salaried_weekly
                    Case enmCalcType.Salaried_fortnightly
                    Case enmCalcType.Set_to_be_all_hours_including_overtime_with_a_maximum_and_multipled_by_base_rate
                    Case enmCalcType.Set_to_be_flagged_hours_with_a_maximum_and_multipled_by_base_rate
                    Case enmCalcType.Set_to_be_flagged_hours_with_a_maximum
                    Case enmCalcType.Add_a_unit_to_each_day_where_break_between_broken_shifts_is
                    Case enmCalcType.Compare_penalties_and_alt_rates_with_leave_loading_and_zero_least_expensive
                    Case enmCalcType.Set_to_be_flagged_hours_with_a_maximum_per_day

                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Settles an hour figure for the calc type, builds a per-day minute series from it, lets
    ''' manual minutes override that series, then adds the minutes into the day splits.
    ''' isFortnightlyStaff and weekOnly only change the salaried figure and the days spread.
    ''' </summary>
    Private Sub ApplyFixedAndManualMinutes(ByVal staff As clStaff.Entry, ByVal submitted As clSubmitted, ByVal rowIndex As Integer, ByVal calcGroup As clGroups.clGroup, ByVal spreadRow As clPaySpread.clRow, ByVal roleNames As List(Of String), ByVal excludedRoles As List(Of String), ByVal payName As String, ByVal calc As clGroups.clCalc, ByVal splitCol As Integer, ByVal isFortnightlyStaff As Boolean, ByVal weekOnly As Boolean)
        Dim lessRoles As Boolean = False
        Dim salaried As Boolean = False
        ' Keeps calc.Figure for every type the Select below does not reassign, including the fixed
        ' "plus roles at" types.
        Dim hours As Single = calc.Figure
        Select Case calc.Type
            ' Per-employee types take the hours from the staff entry. The "less roles" variants
            ' also set lessRoles for the spread and manual-minute steps.
            Case enmCalcType.Fixed_each_day_at_an_amount_specified_per_employee_less_roles, enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_less_roles
                lessRoles = True
                hours = staff.FixedHours
            Case enmCalcType.Fixed_each_day_at_an_amount_specified_per_employee_plus_roles, enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_plus_roles
                hours = staff.FixedHours
            ' A fortnight figure is two of the employee's FixedHours. For example, 38 becomes 76.
            Case enmCalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_plus_roles
                hours = (staff.FixedHours * 2)
            Case enmCalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_less_roles
                lessRoles = True
                hours = (staff.FixedHours * 2)
            ' These types keep calc.Figure and only set lessRoles before jumping to the spread.
            Case enmCalcType.Fixed_each_day_less_roles_at, enmCalcType.Fixed_each_week_less_roles_at, enmCalcType.Fixed_each_fortnight_less_roles_at
                lessRoles = True
                GoTo EndProc
            Case enmCalcType.Add_this_to_each_day_worked
                ' Do nothing... these are sorted from the actual roster data not the payslash splits
            Case enmCalcType.Add_this_to_each_week_worked
                ' Do nothing... these are sorted from the actual roster data not the payslash splits
            Case enmCalcType.Add_this_to_each_fortnight_worked
                ' Do nothing... these are sorted from the actual roster data not the payslash splits
            Case enmCalcType.Set_to_be_all_hours_excluding_overtime
            Case enmCalcType.Set_to_be_all_hours_including_overtime
            Case enmCalcType.Add_a_unit_to_each_day_worked_over_this_many_hours_straight
            ' Only the salaried types set salaried, which also makes excludedRoles reach
            ' BuildDeptMinuteSpread.
            Case enmCalcType.Salaried_weekly, enmCalcType.Salaried_fortnightly
                salaried = True

                ' For fortnightly staff on a two-week run when the roster is not fortnightly, a
                ' fortnightly salary is halved and a weekly one kept. FixedHours 76 gives 38.
                If isFortnightlyStaff AndAlso Not weekOnly AndAlso Not _comodFiles.GarviDex.FortnightlyRoster Then
                    If calc.Type = enmCalcType.Salaried_fortnightly Then
                        hours = (staff.FixedHours / 2)
                    Else
                        hours = (staff.FixedHours)
                    End If
                ElseIf calc.Type = enmCalcType.Salaried_weekly AndAlso Not weekOnly Then
                    hours = (staff.FixedHours * 2)
                ElseIf calc.Type = enmCalcType.Salaried_fortnightly AndAlso weekOnly Then
                    hours = (staff.FixedHours / 2)
                Else
                    hours = staff.FixedHours
                End If
        End Select
EndProc:
        ' The boolean is True only for the four weekly fixed types. Salaried and fortnight types
        ' pass False here.
        Dim series As List(Of LabelledSeries) = BuildDeptMinuteSpread(spreadRow, hours, calc.Type = enmCalcType.Fixed_each_week_plus_roles_at OrElse calc.Type = enmCalcType.Fixed_each_week_less_roles_at _
                                                                    OrElse calc.Type = enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_plus_roles OrElse calc.Type = enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_less_roles, _
                                                                    lessRoles, If(salaried, excludedRoles, Nothing), roleNames, weekOnly)

        ' Employee records with manual mins take precedence
        If staff.UseManualMins = True Then
            ' The built spread is discarded and replaced by one series titled with payName.
            series = New List(Of LabelledSeries)
            Dim newSeries As New LabelledSeries
            newSeries.Title = payName
            series.Add(newSeries)
            ' For "less roles" or salaried types, in-role minutes are taken off each day's manual
            ' minutes. Any shortfall is then removed from later days.
            If lessRoles = True OrElse salaried = True Then
                Dim excess As Single = 0
                ' excludedRoles matters only when spreadRow is present, and an empty list is
                ' treated like Nothing.
                Dim hasExcluded As Boolean = If(excludedRoles Is Nothing OrElse excludedRoles.Count = 0, False, True)
                If spreadRow Is Nothing Then
                    For dayIndex As Integer = 0 To If(weekOnly = False, 13, 6)
                        ' The day is mapped to a Monday-based index from the roster's starting
                        ' weekday, and 7 is added for second-week days to reach the second half of
                        ' ManualMins.
                        Dim manualMins As Single = staff.ManualMins(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, dayIndex) + If(dayIndex > 6, 7, 0))
                        series(0).Values(dayIndex) = manualMins
                    Next
                Else
                    Dim inRole As Integer
                    For dayIndex As Integer = 0 To If(weekOnly = False, 13, 6)
                        Dim manualMins As Single = staff.ManualMins(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, dayIndex) + If(dayIndex > 6, 7, 0))
                        If hasExcluded = True Then
                            ' With exclusions, minutes in those roles are not subtracted from the
                            ' manual minutes.
                            inRole = spreadRow.Days(dayIndex).MinutesInARoleExcept(excludedRoles)
                        Else
                            inRole = spreadRow.Days(dayIndex).MinutesInARole
                        End If
                        ' When role minutes exceed the day's manual minutes, the day drops to 0
                        ' and the surplus is carried as excess. For example, 600 in role against
                        ' 480 manual leaves 0 and adds 120 to excess.
                        If inRole > manualMins Then
                            excess += (inRole - manualMins)
                            series(0).Values(dayIndex) = 0
                        Else
                            series(0).Values(dayIndex) = (manualMins - inRole)
                        End If
                    Next
                End If
                If excess > 0 Then
                    ' Excess is taken from the last day backwards. Continuing the example, a day
                    ' 13 value of 480 becomes 360 and the excess is cleared.
                    For dayIndex As Integer = If(weekOnly = False, 13, 6) To 0 Step -1
                        If series(0).Values(dayIndex) > 0 Then
                            If series(0).Values(dayIndex) > excess Then
                                series(0).Values(dayIndex) -= excess
                                excess = 0
                            Else
                                excess -= series(0).Values(dayIndex)
                                series(0).Values(dayIndex) = 0
                            End If
                        End If
                    Next
                End If
            Else
                ' Without "less roles" or salaried, manual minutes are copied unchanged.
                For dayIndex As Integer = 0 To If(weekOnly = False, 13, 6)
                    series(0).Values(dayIndex) = staff.ManualMins(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, dayIndex) + If(dayIndex > 6, 7, 0))
                Next
            End If
        End If

        ' This loop always covers all 14 days, even when weekOnly limited the spread above.
        For dayIndex As Integer = 0 To 13
            With submitted.Rows(rowIndex).Days(dayIndex)
                Select Case calc.Type
                    Case enmCalcType.Fixed_each_day_plus_roles_at
                        If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                        .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (calc.Figure * 60)
                    Case enmCalcType.Fixed_each_day_less_roles_at
                        ' Just looking at the total minutes in a day is no longer good enough as we are dealing with multiple splits coming off
                        '  the same slash... if the employee was later split onto different pay rates for different roles.
                        If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))

                        ' Starts from the fixed figure in minutes and subtracts the span of every
                        ' split with a role, so 8 hours with a 120-minute role split adds 360.
                        Dim remainingMins As Integer = CInt(calc.Figure * 60)
                        For splitIndex As Integer = 0 To .PaidSplits.Count - 1
                            If .PaidSplits(splitIndex).RoleType <> "" Then
                                ' Minus the minutes of any split that is in a role
                                remainingMins -= .PaidSplits(splitIndex).Span.Minutes
                            End If
                        Next
                        .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += remainingMins


                    ' Per-employee daily types add FixedHours in minutes each day and ignore the
                    ' series built above.
                    Case enmCalcType.Fixed_each_day_at_an_amount_specified_per_employee_less_roles, enmCalcType.Fixed_each_day_at_an_amount_specified_per_employee_plus_roles
                        If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", payName, "", False, False, Nothing))
                        .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan += (staff.FixedHours * 60)
                    ' For these types the per-day minutes come from the series, whether built or
                    ' manual. Series values go straight into rawMinsNoSpan, so they are minutes.
                    Case enmCalcType.Fixed_each_week_plus_roles_at, enmCalcType.Fixed_each_fortnight_plus_roles_at, enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_less_roles, enmCalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_less_roles, enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_plus_roles, enmCalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_plus_roles, enmCalcType.Fixed_each_week_less_roles_at, enmCalcType.Fixed_each_fortnight_less_roles_at, enmCalcType.Salaried_weekly, enmCalcType.Salaried_fortnightly
                        For seriesIndex As Integer = 0 To series.Count - 1
                            If series(seriesIndex).Values(dayIndex) <> 0 Then
                                ' An untitled series uses the calc's pay name.
                                Dim splitPayName As String = If(series(seriesIndex).Title = "", payName, series(seriesIndex).Title)
                                ' With no splits, a new split is created and the value is assigned
                                ' rather than added.
                                If .PaidSplits.Count = 0 Then
                                    .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", splitPayName, "", False, False, Nothing))
                                    .PaidSplits(0).SplitColumnMinutes(splitCol).rawMinsNoSpan = series(seriesIndex).Values(dayIndex)
                                Else
                                    ' When SpreadMinutesAcrossDepartment returns False, a new
                                    ' split for that pay name is appended at the end and the
                                    ' minutes are added to it.
                                    If SpreadMinutesAcrossDepartment(.PaidSplits, splitPayName, splitCol, series(seriesIndex).Values(dayIndex)) = False Then
                                        .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", splitPayName, "", False, False, Nothing))
                                        .PaidSplits(.PaidSplits.Count - 1).SplitColumnMinutes(splitCol).rawMinsNoSpan += series(seriesIndex).Values(dayIndex)
                                    End If
                                End If
                            End If
                        Next
                End Select
            End With
        Next
    End Sub


End Module
End Namespace
