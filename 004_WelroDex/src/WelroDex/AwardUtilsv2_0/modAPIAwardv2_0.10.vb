Imports ObsaTo.Core
Imports ObsaTo.Core.Timesheet
Imports System.Math

Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0

    Partial Public Class Interpreter

        ''' <summary>
        ''' Splits ToDivide into rounded per day shares, one for the fortnight and one for each
        ''' week. The remainder goes to the last day so the shares add back to ToDivide.
        ''' </summary>
        Private Sub SpreadAmountAcrossDays(ByRef AverageSplits As PeriodAllocation, ByVal ToDivide As Single)

            'Get average per day
            If AverageSplits.Head > 0 Then
                ' When Head is zero, Threshold and Bias keep their old values. The callers test
                ' Head = 0 first and then add Figure whole instead of reading them.
                AverageSplits.Threshold = RoundToDigits(ToDivide / AverageSplits.Head, 2)
                ' The last day takes the remainder, so the shares add back to ToDivide. Example:
                ' 10 over 3 days gives Threshold 3.33 and Bias 10 - 6.66 = 3.34.
                AverageSplits.Bias = ToDivide - (AverageSplits.Threshold * (AverageSplits.Head - 1))
            End If

            'Get the weekdays
            For a As Integer = 0 To 1

                ' A week with no counted days leaves its Weights and Ratios untouched.
                If AverageSplits.HeadCounts(a) <= 0 Then Continue For

                ' Math.Round to two digits rounds midpoints to even by default. The fortnight
                ' share above goes through RoundToDigits instead.
                AverageSplits.Weights(a) = Round(ToDivide / AverageSplits.HeadCounts(a), 2)
                AverageSplits.Ratios(a) = ToDivide - (AverageSplits.Weights(a) * (AverageSplits.HeadCounts(a) - 1))

            Next

        End Sub

        ''' <summary>
        ''' Applies one pay code to a collated timesheet row day by day. It adds minutes times 1000
        ''' to column PHColumnNumber on that day's first split, or on each matching split.
        ''' </summary>
        Private Sub ApplyCalcToCollatedRow(ByRef CollatedRow As CollatedTimesheetRow, ByVal WeekCommencing As Date, ByVal GroupData As ObsaTo.Core.Group, _
                                  ByVal AlternativeRoles As List(Of String), ByVal RoleSplit As String, ByVal PayCode As ObsaTo.Core.Calc, _
                                  ByVal PHColumnNumber As Integer, ByRef PublicHolidayShiftSplits As List(Of List(Of PHPart)), ByVal Extended As Boolean, _
                                  ByVal StaffPHHours As ObsaTo.Core.StaffListItem)

            'Get number of days
            Dim MaxIndex As Integer = 13
            ' When Extended is True only days 0 to 6 are visited. Rules that fire on day 13 or in
            ' the second week then never add anything.
            If Extended = True Then MaxIndex = 6

            'Get averages
            Dim AverageWorked As New PeriodAllocation
            Dim AverageNotWorked As New PeriodAllocation
            ' These arrays always hold 14 days. Entries past MaxIndex stay zero.
            Dim OTMinutesWorked(13) As Integer
            Dim PHMinutesWorked(13) As Integer

            For d As Integer = 0 To MaxIndex
                Dim WeekDayIndex As Integer = 0
                If d >= 7 Then WeekDayIndex = 1

                'Get NotWorked totals for this day including role splits
                AverageNotWorked.DayBuckets(d) = CollatedRow.Days(d).TotalMinutesInclRoles

                'Get Worked totals for this day
                AverageWorked.DayBuckets(d) = CollatedRow.Days(d).TotalMinutes(AlternativeRoles, True)

                OTMinutesWorked(d) = CollatedRow.Days(d).TotalOTMinutes
                ' This uses the same arguments as the worked total, so the equality test below
                ' compares figures of the same kind.
                PHMinutesWorked(d) = CollatedRow.Days(d).TotalPHMinutes(AlternativeRoles, True)

                'If public holidays worked don't count as worked remove their hours
                If GroupData.PHHoursDoNotCountAsWorked = True Then
                    ' Worked minutes are zeroed only when the whole day is public holiday time. A
                    ' day that mixes public holiday and ordinary minutes keeps its full total.
                    If AverageWorked.DayBuckets(d) = PHMinutesWorked(d) Then
                        AverageWorked.DayBuckets(d) = 0
                    End If
                End If

                'Add week days
                UpdateCounters(AverageWorked, d, WeekDayIndex)
                ' These calls run after the public holiday adjustment, so a zeroed day goes into
                ' the counters as not worked.
                UpdateCounters(AverageNotWorked, d, WeekDayIndex)

            Next

            ' Both allocations are built from Figure for every calc type, even for types that
            ' never read them.
            SpreadAmountAcrossDays(AverageWorked, PayCode.Figure)
            SpreadAmountAcrossDays(AverageNotWorked, PayCode.Figure)

            'Cycle through the days
            For d As Integer = 0 To MaxIndex

                WeekCommencing.AddDays(d)
                Dim WeekDayIndex As Integer = 0
                If d >= 7 Then WeekDayIndex = 1

                ' The salaried, flagged hours, broken shift and leave loading types add nothing in
                ' this routine.
                Select Case PayCode.Type
                    Case CalcType.Salaried_weekly

                    Case CalcType.Salaried_fortnightly

                    Case CalcType.Set_to_be_all_hours_including_overtime_with_a_maximum_and_multipled_by_base_rate

                    Case CalcType.Set_to_be_flagged_hours_with_a_maximum_and_multipled_by_base_rate

                    Case CalcType.Set_to_be_flagged_hours_with_a_maximum

                    Case CalcType.Set_to_be_flagged_hours_with_a_maximum_per_day

                    Case CalcType.Add_a_unit_to_each_day_where_break_between_broken_shifts_is

                    Case CalcType.Compare_penalties_and_alt_rates_with_leave_loading_and_zero_least_expensive

                    Case CalcType.Add_a_unit_to_each_day_worked_over_this_many_hours_straight

                        'Can just skip if not worked more than limit
                        If CollatedRow.Days(d).MaxMinutesWithNoBreak(AlternativeRoles) <= PayCode.Figure * 60 Then Continue For

                        'Get a shift/split to add the amount to
                        Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        'Check for a split
                        If ShiftSplit.Splits.Count = 0 Then
                            ' The amount always goes to the first split of the day's shift. A
                            ' split is created only when the shift has none, so running this again
                            ' does not add more splits.
                            ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                        End If

                        ' This case uses Figure as the hour limit and always adds one hour.
                        ' MinsNoSpanTimes1000 holds minutes times 1000, so 60000 is 60 minutes.
                        ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += 60000 '1 hour added


                    Case CalcType.Add_this_to_each_day_worked_over_this_many_hours

                        'Can just skip if not worked more than limit
                        If CollatedRow.Days(d).TotalMinutes(AlternativeRoles, True) <= PayCode.Figure2 * 60 Then Continue For

                        'Get a shift/split to add the amount to
                        Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        'Check for a split
                        If ShiftSplit.Splits.Count = 0 Then
                            ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                        End If

                        ' Figure is in hours. Example: Figure 0.5 adds 30000, which is 30 minutes.
                        ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                    Case CalcType.Add_this_to_each_day_worked_over_this_many_non_overtime_hours

                        'Can just skip if not worked more than limit
                        If CollatedRow.Days(d).TotalMinutes(AlternativeRoles, False) <= PayCode.Figure2 * 60 Then Continue For

                        'Get a shift/split to add the amount to
                        Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        'Check for a split
                        If ShiftSplit.Splits.Count = 0 Then
                            ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                        End If

                        ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                    Case CalcType.Add_this_to_each_day_worked_over_this_many_hours_not_in_a_role

                        'Can just skip if not worked more than limit
                        If CollatedRow.Days(d).TotalMinutes(New List(Of String), True) <= PayCode.Figure2 * 60 Then Continue For

                        'Get a shift/split to add the amount to
                        Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        'Check for a split
                        If ShiftSplit.Splits.Count = 0 Then
                            ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                        End If

                        ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                    Case CalcType.Add_this_to_each_day_worked_over_this_many_hours_straight

                        'Can just skip if not worked more than limit
                        If CollatedRow.Days(d).MaxMinutesWithNoBreak(AlternativeRoles) <= PayCode.Figure2 * 60 Then Continue For

                        'Get a shift/split to add the amount to
                        Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        'Check for a split
                        If ShiftSplit.Splits.Count = 0 Then
                            ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                        End If

                        ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                    Case CalcType.Add_this_to_each_day_worked_over_this_many_hours_with_no_break_in_day

                        'Can just skip if not worked more than limit and no breaks
                        If CollatedRow.Days(d).MaxMinutesWithNoBreak(AlternativeRoles) <> CollatedRow.Days(d).TotalMinutes(AlternativeRoles, True) Then Continue For
                        If CollatedRow.Days(d).TotalMinutes(AlternativeRoles, True) <= PayCode.Figure2 * 60 Then Continue For

                        'Get a shift/split to add the amount to
                        Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        'Check for a split
                        If ShiftSplit.Splits.Count = 0 Then
                            ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                        End If

                        ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                    Case CalcType.Add_this_to_each_day_worked

                        'Can just skip if not worked
                        If AverageWorked.DayBuckets(d) <= 0 Then Continue For

                        'Get a shift/split to add the amount to
                        Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        'Check for a split
                        If ShiftSplit.Splits.Count = 0 Then
                            ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                        End If

                        ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                    Case CalcType.Add_this_to_each_day_with_any_hours

                        'Can just skip if not worked
                        If AverageNotWorked.DayBuckets(d) <= 0 Then Continue For

                        'Get a shift/split to add the amount to
                        Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        'Check for a split
                        If ShiftSplit.Splits.Count = 0 Then
                            ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                        End If

                        ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                    Case CalcType.Add_this_to_each_public_holiday_worked

                        'Can just skip if not worked
                        If PHMinutesWorked(d) <= 0 Then Continue For

                        'Get a shift/split to add the amount to
                        Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        'Check for a split
                        If ShiftSplit.Splits.Count = 0 Then
                            ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                        End If

                        ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                    Case CalcType.Add_this_to_each_public_holiday_not_worked

                        'Can just skip if not worked
                        If PublicHolidayShiftSplits(d).Count <= 0 OrElse PHMinutesWorked(d) <> 0 Then Continue For

                        'Get a shift/split to add the amount to
                        Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        'Check for a split
                        If ShiftSplit.Splits.Count = 0 Then
                            ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                        End If

                        ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                    Case CalcType.Add_this_to_each_week_worked

                        'Check if we're worked at all
                        If AverageWorked.Head = 0 Then

                            'Only count it if it's the last day of either week
                            If Not ((d = 6 AndAlso AverageWorked.RangeBounds(0) > 0) OrElse _
                                    (d = 13 AndAlso AverageWorked.RangeBounds(1) > 0)) Then Continue For

                            'Get a shift/split to add the amount to
                            Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                            'Check for a split
                            If ShiftSplit.Splits.Count = 0 Then
                                ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                            End If

                            ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                        Else

                            'Can just skip if not worked
                            If AverageWorked.DayBuckets(d) <= 0 Then Continue For

                            'Get a shift/split to add the amount to
                            Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                            'Check for a split
                            If ShiftSplit.Splits.Count = 0 Then
                                ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                            End If

                            'Check if it's the last day for the average
                            If d = AverageWorked.TailCounts(WeekDayIndex) Then
                                ' The last counted day of the week takes the remainder, so that
                                ' week's shares add up to Figure.
                                ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (AverageWorked.Ratios(WeekDayIndex) * 60000)
                            Else
                                ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (AverageWorked.Weights(WeekDayIndex) * 60000)
                            End If

                        End If

                    Case CalcType.Add_this_to_each_week_with_any_hours

                        'Check if we're worked at all
                        If AverageNotWorked.Head = 0 Then

                            'Only count it if it's the last day of either week
                            If Not ((d = 6 AndAlso AverageNotWorked.RangeBounds(0) > 0) OrElse _
                                    (d = 13 AndAlso AverageNotWorked.RangeBounds(1) > 0)) Then Continue For

                            'Get a shift/split to add the amount to
                            Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                            'Check for a split
                            If ShiftSplit.Splits.Count = 0 Then
                                ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                            End If

                            ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                        Else

                            'Can just skip if not worked
                            If AverageNotWorked.DayBuckets(d) <= 0 Then Continue For

                            'Get a shift/split to add the amount to
                            Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                            'Check for a split
                            If ShiftSplit.Splits.Count = 0 Then
                                ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                            End If

                            'Check if it's the last day for the average
                            If d = AverageNotWorked.TailCounts(WeekDayIndex) Then
                                ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (AverageNotWorked.Ratios(WeekDayIndex) * 60000)
                            Else
                                ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (AverageNotWorked.Weights(WeekDayIndex) * 60000)
                            End If

                        End If

                    Case CalcType.Add_this_to_each_fortnight_worked

                        'Check if we're worked at all
                        If AverageWorked.Head = 0 Then

                            'Only count it if it's the last day of the fortnight
                            If d <> 13 OrElse AverageWorked.Offset <= 0 Then Continue For

                            'Get a shift/split to add the amount to
                            Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                            'Check for a split
                            If ShiftSplit.Splits.Count = 0 Then
                                ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                            End If

                            ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                        Else

                            'Can just skip if not worked
                            If AverageWorked.DayBuckets(d) <= 0 Then Continue For

                            'Get a shift/split to add the amount to
                            Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                            'Check for a split
                            If ShiftSplit.Splits.Count = 0 Then
                                ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                            End If

                            'Check if it's the last day for the average
                            If d = AverageWorked.Tail Then
                                ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (AverageWorked.Bias * 60000)
                            Else
                                ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (AverageWorked.Threshold * 60000)
                            End If

                        End If

                    Case CalcType.Add_this_to_each_fortnight_with_any_hours

                        'Check if we're worked at all
                        If AverageNotWorked.Head = 0 Then

                            'Only count it if it's the last day of the fortnight
                            If d <> 13 OrElse AverageNotWorked.Offset <= 0 Then Continue For

                            'Get a shift/split to add the amount to
                            Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                            'Check for a split
                            If ShiftSplit.Splits.Count = 0 Then
                                ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                            End If

                            ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                        Else

                            'Can just skip if not worked
                            If AverageNotWorked.DayBuckets(d) <= 0 Then Continue For

                            'Get a shift/split to add the amount to
                            Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                            'Check for a split
                            If ShiftSplit.Splits.Count = 0 Then
                                ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                            End If

                            'Check if it's the last day for the average
                            If d = AverageNotWorked.Tail Then
                                ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (AverageNotWorked.Bias * 60000)
                            Else
                                ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (AverageNotWorked.Threshold * 60000)
                            End If

                        End If

                    Case CalcType.Add_this_for_each_split_worked

                        Dim TheseSplits As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        For a As Integer = 0 To TheseSplits.Splits.Count - 1

                            ' Splits with an empty role or a role in AlternativeRoles each get
                            ' Figure, and all other roles are skipped. No split is created here,
                            ' so a shift with no splits gets nothing.
                            If Not TheseSplits.Splits(a).Role = "" AndAlso _
                                Not AlternativeRoles.Contains(TheseSplits.Splits(a).Role) Then Continue For

                            TheseSplits.Splits(a).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                        Next

                    Case CalcType.Add_this_to_each_day_where_overtime_hours_are_more_than

                        'Can just skip if not worked
                        If OTMinutesWorked(d) <= PayCode.Figure2 * 60 Then Continue For

                        'Get a shift/split to add the amount to
                        Dim ShiftSplit As Shift = GetOrCreateShift(CollatedRow, WeekCommencing, d, StaffPHHours)

                        'Check for a split
                        If ShiftSplit.Splits.Count = 0 Then
                            ShiftSplit.Splits.Add(CreateSplit(WeekCommencing.AddDays(d), RoleSplit))
                        End If

                        ShiftSplit.Splits(0).TSColumns(PHColumnNumber).MinsNoSpanTimes1000 += (PayCode.Figure * 60000)

                End Select

            Next

        End Sub

    End Class

End Module
End Namespace
