' Applies a pay group's list of calculations to one employee row of a submitted roster, adding
' minutes, or rate-weighted amounts, into each day's first paid split under the calculation's
' target column. ApplyCalculations walks the calculations in order and sends each type to a helper
' or to an inline loop. AddBrokenShiftHours scores broken-shift days. IncrementDayCounters and
' SpreadPayAcrossDays count days that have shifts and then split an amount across those days with
' rounding. Results are added with += to the row passed in, so each run adds to whatever that row
' already holds.
Imports C1.Win.C1FlexGrid
Imports C1.C1Pdf

Namespace WelroDex
Partial Public Module modSubmitted


#Region " Set Calcs "

    ''' <summary>
    ''' Reads oGroup.Calc in list order and writes into oSubmitted.Rows(rowIndex). wholeWeek chooses
    ''' whether the inline "Set_to_be" cases scan days 0–6 or 0–13. uc and sameSize are only passed
    ''' on to the helpers. atDate selects the employee's base hourly rate.
    ''' </summary>
    Private Sub ApplyCalculations(ByVal o_form As Form, ByVal o_payGroup As clGroups.clPayGroup, ByVal oStaffEntry As clStaff.Entry, ByVal oSubmitted As clSubmitted, ByVal rowIndex As Integer, ByVal oGroup As clGroups.clGroup, ByVal oSpreadRow As clPaySpread.clRow, ByVal PublicHolDateStrings As List(Of String), ByVal PayDateStrings As List(Of String), ByVal AllDateStrings As List(Of String), ByVal rateName As String, ByVal DailyShifts As DailyShiftList, ByVal atDate As Date, ByVal uc As List(Of List(Of clPeriod)), ByVal sameSize As Boolean, ByVal wholeWeek As Boolean)

        'basic processing
        With oSubmitted

            For calcIndex As Integer = 0 To oGroup.Calc.Count - 1
                Dim calc As clGroups.clCalc = oGroup.Calc(calcIndex)
                Dim submitColIndex As Integer = .Columns.IndexOf(calc.Col)
                ' A calculation whose target column is not among the submitted columns is skipped
                ' quietly, and the remaining calculations still run.
                If submitColIndex = -1 Then Continue For

                'see Public Enum enmCalcType
                Select Case calc.Type
                    ' Both broken-shift types use the same helper, with Figure and Figure2 as the
                    ' lower and upper hour limits. The Boolean chooses between measuring the gap
                    ' between shifts and measuring the whole span of the day.
                    Case enmCalcType.Add_a_unit_to_each_day_with_broken_shifts_spanning
                        AddBrokenShiftHours(oSubmitted, o_payGroup, rowIndex, rateName, DailyShifts, submitColIndex, calc.Figure, calc.Figure2, False, PublicHolDateStrings, calc.ByDay)
                    Case enmCalcType.Add_a_unit_to_each_day_where_break_between_broken_shifts_is
                        AddBrokenShiftHours(oSubmitted, o_payGroup, rowIndex, rateName, DailyShifts, submitColIndex, calc.Figure, calc.Figure2, True, PublicHolDateStrings, calc.ByDay)
                    Case enmCalcType.Add_this_to_each_day_worked, _
                         enmCalcType.Add_this_to_each_week_worked, _
                         enmCalcType.Add_this_to_each_fortnight_worked, _
                         enmCalcType.Add_a_unit_to_each_day_worked_over_this_many_hours_straight, _
                         enmCalcType.Add_this_to_each_day_worked_over_this_many_hours_straight, _
                         enmCalcType.Add_this_to_each_public_holiday_worked, _
                         enmCalcType.Add_this_to_each_day_worked_over_this_many_hours_with_no_break_in_day, _
                         enmCalcType.Add_this_to_each_public_holiday_not_worked, _
                         enmCalcType.Add_this_to_each_day_worked_over_this_many_hours, _
                         enmCalcType.Add_this_for_each_split_worked, _
                         enmCalcType.Add_this_to_each_day_where_overtime_hours_are_more_than, _
                         enmCalcType.Add_this_to_each_day_worked_over_this_many_non_overtime_hours, _
                         enmCalcType.Add_this_to_each_day_worked_over_this_many_hours_not_in_a_role, _
                         enmCalcType.Add_this_to_each_day_with_any_hours, _
                         enmCalcType.Add_this_to_each_week_with_any_hours, _
                         enmCalcType.Add_this_to_each_fortnight_with_any_hours
                        ' All of these per-day, per-week and per-fortnight unit or amount rules
                        ' are handled in AddCalcTypeMinutesToDays and keyed on calc.Type there.
                        AddCalcTypeMinutesToDays(oSubmitted, rowIndex, oGroup, PublicHolDateStrings, rateName, calc, submitColIndex, uc, wholeWeek)
                    Case enmCalcType.Fixed_each_day_plus_roles_at, _
                         enmCalcType.Fixed_each_week_plus_roles_at, _
                         enmCalcType.Fixed_each_fortnight_plus_roles_at, _
                         enmCalcType.Fixed_each_day_at_an_amount_specified_per_employee_less_roles, _
                         enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_less_roles, _
                         enmCalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_less_roles, _
                         enmCalcType.Fixed_each_day_at_an_amount_specified_per_employee_plus_roles, _
                         enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_plus_roles, _
                         enmCalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_plus_roles, _
                         enmCalcType.Fixed_each_day_less_roles_at, _
                         enmCalcType.Fixed_each_week_less_roles_at, _
                         enmCalcType.Fixed_each_fortnight_less_roles_at, _
                         enmCalcType.Salaried_weekly, _
                         enmCalcType.Salaried_fortnightly
                        ' Fixed allowances and salaried types also use the employee entry and the
                        ' pay spread row, so they go to ApplyFixedAndManualMinutes.
                        ApplyFixedAndManualMinutes(oStaffEntry, oSubmitted, rowIndex, oGroup, oSpreadRow, PublicHolDateStrings, AllDateStrings, rateName, calc, submitColIndex, sameSize, wholeWeek)
                    Case enmCalcType.Set_to_be_all_hours_including_overtime_with_a_maximum_and_multipled_by_base_rate
                        Dim totalMins As Integer = 0
                        ' sunOffset is the index of the last day in the period: 6 for a single
                        ' week and 13 for a fortnight.
                        Dim sunOffset As Integer = 6
                        If Not wholeWeek Then sunOffset = 13
                        For dayOffset As Integer = 0 To sunOffset
                            totalMins += .Rows(rowIndex).Days(dayOffset).TotalMinutes(PayDateStrings, True)
                            ' Total minutes are capped at Figure hours. For example, with Figure
                            ' 38 the cap is 2280; if the running total reaches 2400 on day 5, it
                            ' is cut to 2280 and later days are not read.
                            If totalMins >= calc.Figure * 60 Then
                                totalMins = calc.Figure * 60
                                Exit For
                            End If
                        Next
                        Dim sunEntries As clSubmitted.clDay = .Rows(rowIndex).Days(sunOffset)
                        ' Gives the last day a placeholder paid split with a zero period under
                        ' rateName if it has none, so there is always an Item(0) to hold the
                        ' result.
                        If sunEntries.PaidSplits.Count = 0 Then sunEntries.PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", rateName, "", False, False, Nothing))
                        ' The whole capped total is posted to the last day only, multiplied by the
                        ' base hourly rate and by Figure2, so this column holds an amount rather
                        ' than plain minutes.
                        sunEntries.PaidSplits.Item(0).SplitColumnMinutes(submitColIndex).rawMinsNoSpan += oStaffEntry.GetBaseHourlyRate(atDate, True, "", "") * totalMins * calc.Figure2
                        sunEntries = Nothing
                    Case enmCalcType.Set_to_be_flagged_hours_with_a_maximum_and_multipled_by_base_rate
                        ' A FlagColIndex of -1 means no flag column was mapped. Exit Sub then
                        ' stops this calculation and every calculation after it in the list.
                        If calc.FlagColIndex = -1 Then
                            MessageDialogs.MessageBoxCompat.ShowMessage(o_form, vbGlobalCompanyName & " could not find a column printed " & .Columns(submitColIndex).NameOrAlias & " in the submitted rosters. Did you delete or remap this column since setting up this award?", MsgBoxStyle.OkOnly, Nothing)
                            Exit Sub
                        End If


                        Dim totalMins As Integer = 0
                        Dim baseHourlyRate As Single = oStaffEntry.GetBaseHourlyRate(atDate, True, "", "")
                        Dim sunOffset As Integer = 6
                        If Not wholeWeek Then sunOffset = 13
                        ' Days are read in order, and once the running total reaches the cap the
                        ' remaining days add nothing.
                        For dayOffset As Integer = 0 To sunOffset
                            If totalMins < calc.Figure * 60 Then
                                For submitPayColIndex As Integer = 0 To o_payGroup.Columns.Count - 1

                                    ' The same index is used for the pay group's columns and for
                                    ' the day's SplitColumnMinutes, so the two column lists are
                                    ' expected to line up. Only columns whose flag is set are
                                    ' counted.
                                    If o_payGroup.Columns(submitPayColIndex).Item(calc.FlagColIndex) = True Then
                                        Dim mins As Integer = .Rows(rowIndex).Days(dayOffset).SplitColumnMinutes(submitPayColIndex)
                                        ' For example, with Figure 10 the cap is 600. If day 0 has
                                        ' flagged columns of 300 and 200 (total 500), and day 1
                                        ' has a flagged column of 150, then day 1 gets 100
                                        ' minutes' worth and the total is set to 600.
                                        If totalMins + mins >= calc.Figure * 60 Then

                                            With .Rows(rowIndex).Days(dayOffset)
                                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", rateName, "", False, False, Nothing))
                                                ' Only the part still below the cap is credited,
                                                ' priced at the base rate times Figure2, and it goes
                                                ' on the day where the cap was reached.
                                                .PaidSplits.Item(0).SplitColumnMinutes(submitColIndex).rawMinsNoSpan += baseHourlyRate * (calc.Figure * 60 - totalMins) * calc.Figure2
                                            End With
                                            totalMins = calc.Figure * 60
                                            ' This leaves only the column loop. Because the total
                                            ' now equals the cap, the day check stops every later
                                            ' day.
                                            Exit For
                                        End If

                                        ' Columns with zero minutes are skipped so that no empty
                                        ' placeholder split is created for them.
                                        If mins <> 0 Then
                                            totalMins += mins
                                            With .Rows(rowIndex).Days(dayOffset)
                                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", rateName, "", False, False, Nothing))
                                                .PaidSplits.Item(0).SplitColumnMinutes(submitColIndex).rawMinsNoSpan += baseHourlyRate * mins * calc.Figure2
                                            End With
                                        End If
                                    End If
                                Next
                            End If
                        Next

                    ' Works like the rate-weighted case above but posts plain minutes. Each
                    ' flagged day holds its own minutes up to the point where the period's cap is
                    ' reached.
                    Case enmCalcType.Set_to_be_flagged_hours_with_a_maximum
                        Dim totalMins As Integer = 0
                        Dim sunOffset As Integer = 6
                        If Not wholeWeek Then sunOffset = 13

                        For dayOffset As Integer = 0 To sunOffset
                            If totalMins < calc.Figure * 60 Then
                                For submitPayColIndex As Integer = 0 To o_payGroup.Columns.Count - 1

                                    ' This case does not check for FlagColIndex = -1 the way the
                                    ' rate-weighted case does.
                                    If o_payGroup.Columns(submitPayColIndex).Item(calc.FlagColIndex) = True Then
                                        Dim mins As Integer = .Rows(rowIndex).Days(dayOffset).SplitColumnMinutes(submitPayColIndex)
                                        If totalMins + mins >= calc.Figure * 60 Then

                                            With .Rows(rowIndex).Days(dayOffset)
                                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", rateName, "", False, False, Nothing))
                                                .PaidSplits.Item(0).SplitColumnMinutes(submitColIndex).rawMinsNoSpan += calc.Figure * 60 - totalMins
                                            End With
                                            totalMins = calc.Figure * 60
                                            Exit For
                                        End If

                                        If mins <> 0 Then
                                            totalMins += mins
                                            With .Rows(rowIndex).Days(dayOffset)
                                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", rateName, "", False, False, Nothing))
                                                .PaidSplits.Item(0).SplitColumnMinutes(submitColIndex).rawMinsNoSpan += mins
                                            End With
                                        End If
                                    End If
                                Next
                            End If
                        Next

                    ' The cap applies to each day separately: the running total starts at zero for
                    ' every day, so each day can post up to Figure hours.
                    Case enmCalcType.Set_to_be_flagged_hours_with_a_maximum_per_day
                        Dim sunOffset As Integer = 6
                        If Not wholeWeek Then sunOffset = 13

                        For dayOffset As Integer = 0 To sunOffset
                            Dim totalMins As Integer = 0
                            For submitPayColIndex As Integer = 0 To o_payGroup.Columns.Count - 1

                                If o_payGroup.Columns(submitPayColIndex).Item(calc.FlagColIndex) = True Then
                                    Dim mins As Integer = .Rows(rowIndex).Days(dayOffset).SplitColumnMinutes(submitPayColIndex)
                                    If totalMins + mins >= calc.Figure * 60 Then

                                        With .Rows(rowIndex).Days(dayOffset)
                                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", rateName, "", False, False, Nothing))
                                            .PaidSplits.Item(0).SplitColumnMinutes(submitColIndex).rawMinsNoSpan += calc.Figure * 60 - totalMins
                                        End With
                                        ' This ends only the current day's column scan, and the
                                        ' next day starts with a fresh total.
                                        Exit For
                                    End If

                                    If mins <> 0 Then
                                        totalMins += mins
                                        With .Rows(rowIndex).Days(dayOffset)
                                            If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", rateName, "", False, False, Nothing))
                                            .PaidSplits.Item(0).SplitColumnMinutes(submitColIndex).rawMinsNoSpan += mins
                                        End With
                                    End If
                                End If
                            Next
                        Next
                    Case Else
                        ' Any other calculation type is applied day by day in ApplyCalcToDay.
                        ApplyCalcToDay(oSubmitted, rowIndex, oGroup, PublicHolDateStrings, rateName, calc, submitColIndex)

                End Select

            Next
        End With
    End Sub

    ''' <summary>
    ''' Scores all 14 days, whatever the period length. A day qualifies when its measured hours are
    ''' at least minHours and below maxHours, and each qualifying day adds one unit of 60 minutes to
    ''' the target column.
    ''' </summary>
    Private Sub AddBrokenShiftHours(ByVal oSubmitted As clSubmitted, ByVal o_payGroup As clGroups.clPayGroup, ByVal rowIndex As Integer, ByVal rateName As String, ByVal DailyShifts As DailyShiftList, ByVal submitColIndex As Integer, ByVal minHours As Single, ByVal maxHours As Single, ByVal betweenBreak As Boolean, ByVal dateStrings As List(Of String), ByVal byDay As Boolean)

        If betweenBreak Then
            For dayIndex As Integer = 0 To 13
                Dim breakHours As Single = 0
                If o_payGroup.Shifts24Hr Then
                    ' The break between broken shifts is measured in minutes and turned into
                    ' hours. The pay group's Shifts24Hr setting chooses the 24-hour variant.
                    breakHours = DailyShifts.Days(dayIndex).BrokenShiftBreakMinutes24Hour(dateStrings, byDay) / 60.0
                Else
                    breakHours = DailyShifts.Days(dayIndex).BrokenShiftBreakMinutes(dateStrings, byDay) / 60.0
                End If
                ' The lower limit is inclusive and the upper limit is exclusive. For example, with
                ' limits 1 and 4, a 4-hour break does not qualify.
                If breakHours >= minHours AndAlso breakHours < maxHours Then
                    With oSubmitted.Rows(rowIndex).Days(dayIndex)
                        If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", rateName, "", False, False, Nothing))
                        .PaidSplits.Item(0).SplitColumnMinutes(submitColIndex).rawMinsNoSpan += 60
                    End With
                End If
            Next
            ' The break rule and the span rule never both apply in one call.
            Exit Sub
        End If

        For dayIndex As Integer = 0 To 13
            ' A single shift is not a broken shift, so days with fewer than two shifts are
            ' skipped.
            If DailyShifts.Days(dayIndex).Count > 1 Then
                ' The span runs from the first shift's start to the last shift's end, in minutes,
                ' divided by 60. For example, shifts from 420 to 660 and from 960 to 1200 give 780
                ' minutes, which is 13 hours.
                Dim spanHours As Single = (DailyShifts.Days(dayIndex)(DailyShifts.Days(dayIndex).Count - 1).EntireShift.EndTime - DailyShifts.Days(dayIndex)(0).EntireShift.StartTime) / 60.0
                If spanHours >= minHours AndAlso spanHours < maxHours Then
                    With oSubmitted.Rows(rowIndex).Days(dayIndex)
                        If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", rateName, "", False, False, Nothing))
                        .PaidSplits.Item(0).SplitColumnMinutes(submitColIndex).rawMinsNoSpan += 60
                    End With
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Call once for each day before SpreadPayAcrossDays, which divides by the counts built here.
    ''' ByRef makes the updates reach the caller even if PayTotals is a value type.
    ''' </summary>
    Private Sub IncrementDayCounters(ByRef totals As PayTotals, ByVal dayIndex As Integer, ByVal groupIndex As Integer)
        ' Only days with at least one shift are counted. Mode and Bounds end up holding the last
        ' such day overall and within groupIndex.
        If totals.ShiftCounts(dayIndex) > 0 Then
            totals.Seed += 1
            totals.Mode = dayIndex
            totals.Weights(groupIndex) += 1
            totals.Bounds(groupIndex) = dayIndex
        End If
        ' Shift counts are always added, so a day with zero shifts leaves these sums unchanged.
        totals.StartIndices(groupIndex) += totals.ShiftCounts(dayIndex)
        totals.Total += totals.ShiftCounts(dayIndex)
    End Sub

    ''' <summary>
    ''' Divides amount into equal parts rounded to two decimals, with the last part taking the
    ''' remainder, so that (Seed - 1) × Ratio + Offset equals amount. For example, 100 over 3 days
    ''' gives Ratio 33.33 and Offset 33.34.
    ''' </summary>
    Private Sub SpreadPayAcrossDays(ByRef totals As PayTotals, ByVal amount As Single)
        ' When no day has shifts, Ratio and Offset keep their earlier values and no division by
        ' zero occurs.
        If totals.Seed > 0 Then
            totals.Ratio = CSng(RoundToDigits(amount / totals.Seed, 2))
            totals.Offset = amount - totals.Ratio * (totals.Seed - 1)
        End If
        ' Does the same split for each of the two groups, using that group's day count in Weights
        ' and writing Rates and Scores. A group with a count of zero is left as it was.
        For groupIndex As Integer = 0 To 1
            If totals.Weights(groupIndex) > 0 Then
                totals.Rates(groupIndex) = CSng(Math.Round(amount / totals.Weights(groupIndex), 2))
                totals.Scores(groupIndex) = amount - totals.Rates(groupIndex) * (totals.Weights(groupIndex) - 1)
            End If
        Next
    End Sub


#End Region

End Module
End Namespace
