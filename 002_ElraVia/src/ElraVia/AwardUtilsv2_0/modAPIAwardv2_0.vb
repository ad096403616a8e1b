' Adds allowance amounts for a single calculation to one timesheet column of a collated row. The
' amounts are per day, per week, per fortnight or per split. A first pass over the days gathers
' worked, any-hours, overtime and public-holiday minutes. Worked and any-hours minutes go into two
' PeriodAllocation objects, which then go through UpdateCounters and SpreadAmountAcrossDays. A
' second pass picks the rule by calc.Type and adds hours, scaled as minutes times 1000, to the
' MinsNoSpanTimes1000 of column columnIndex. The week and fortnight cases read allocation fields
' only after both preparation steps have run, so the two passes must stay in this order.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports ElraVia.AwardUtilsv1_0
Imports ElraVia.EmpXein_zdata
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports ObsaTo
Imports ObsaTo.Core

Namespace ElraVia.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0

    Partial Public Class Interpreter
        ''' <summary>
        ''' Changes the row through the shifts that GetOrCreateShift returns for it. The
        ''' publicHolidays list is only read here, indexed by day, so it needs an entry for every
        ''' day the loops visit.
        ''' </summary>
        Private Sub ApplyDayAndPeriodAdditions(ByRef row As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, startDate As Date, group As Core.Group, roles As List(Of String), code As String, calc As Core.Calc, columnIndex As Integer, ByRef publicHolidays As List(Of List(Of Core.Timesheet.PHPart)), singleWeek As Boolean, staff As Core.StaffListItem)
            ' The two allocations are kept apart because the PH rule below may zero a day in
            ' workedTotals, while anyHoursTotals always keeps the day's full minutes.
            Dim workedTotals As New PeriodAllocation, anyHoursTotals As New PeriodAllocation

            ' Both arrays hold 14 days whatever singleWeek is. In single-week mode, days 7 to 13
            ' stay at 0.
            Dim overtimeMinutes(13), phMinutes(13) As Integer
            ' Visits 14 days for a fortnight or 7 days when singleWeek is set. The second loop
            ' uses the same bound.
            For dayIndex = 0 To If(Not singleWeek, 13, 6)
                ' Days 0 to 6 are week 0 and days 7 to 13 are week 1. UpdateCounters and the
                ' per-week arrays use this index.
                Dim weekIndex = If(dayIndex >= 7, 1, 0)
                ' Any-hours minutes use TotalMinutesInclRoles, with no role filter from this
                ' method.
                anyHoursTotals.DayBuckets(dayIndex) = row.Days(dayIndex).TotalMinutesInclRoles
                ' Worked minutes are limited to the given roles and passed True as the second
                ' flag. The non-overtime case below passes False instead.
                workedTotals.DayBuckets(dayIndex) = row.Days(dayIndex).TotalMinutes(roles, True)
                ' Overtime minutes are taken without a role list, unlike the worked and
                ' public-holiday totals.
                overtimeMinutes(dayIndex) = row.Days(dayIndex).TotalOTMinutes
                phMinutes(dayIndex) = row.Days(dayIndex).TotalPHMinutes(roles, True)
                ' A day is zeroed only when all of its worked minutes are public-holiday minutes.
                ' For example, 480 worked minutes with 480 PH minutes becomes 0, but 480 with 240
                ' PH stays 480.
                If group.PHHoursDoNotCountAsWorked Then
                    If workedTotals.DayBuckets(dayIndex) = phMinutes(dayIndex) Then workedTotals.DayBuckets(dayIndex) = 0
                End If

                ' Each day is fed to both allocations with its week index, after any PH zeroing,
                ' so the counters see the adjusted worked minutes.
                UpdateCounters(workedTotals, dayIndex, weekIndex)
                UpdateCounters(anyHoursTotals, dayIndex, weekIndex)
            Next

            ' Both allocations are spread with the same calc.Figure. The week and fortnight cases
            ' then read the results.
            SpreadAmountAcrossDays(workedTotals, calc.Figure)
            SpreadAmountAcrossDays(anyHoursTotals, calc.Figure)

            For dayIndex = 0 To If(Not singleWeek, 13, 6)
                startDate.AddDays(dayIndex)
                Dim weekIndex = If(dayIndex >= 7, 1, 0)
                ' Each case adds to Splits(0) of the day's shift, or to every matching split for
                ' the per-split rule. A split is created with the code and the day's date only
                ' when the shift has none.
                Select Case calc.Type
                    ' These calc types are matched so that they make no change in this method.
                    Case CalcType.Salaried_weekly, CalcType.Salaried_fortnightly, CalcType.Set_to_be_all_hours_including_overtime_with_a_maximum_and_multipled_by_base_rate,
                        CalcType.Set_to_be_flagged_hours_with_a_maximum_and_multipled_by_base_rate, CalcType.Set_to_be_flagged_hours_with_a_maximum,
                        CalcType.Add_a_unit_to_each_day_where_break_between_broken_shifts_is,
                        CalcType.Compare_penalties_and_alt_rates_with_leave_loading_and_zero_least_expensive,
                        CalcType.Set_to_be_flagged_hours_with_a_maximum_per_day

                    ' Here Figure is the threshold in hours, and the amount added is always one
                    ' unit of 60 minutes. For example, Figure 5 needs a stretch longer than 300
                    ' minutes.
                    Case CalcType.Add_a_unit_to_each_day_worked_over_this_many_hours_straight
                        ' The test is strictly greater than, so a stretch of exactly Figure hours
                        ' adds nothing.
                        If row.Days(dayIndex).MaxMinutesWithNoBreak(roles) > calc.Figure * 60 Then
                            Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                            If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                            ' 60 * 1000 is 60 minutes in the column's minutes-times-1000 scale.
                            shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += 60 * 1000 'add a unit

                            shift = Nothing
                        End If

                    ' In this and the later threshold rules, Figure2 is the threshold in hours and
                    ' Figure is the amount in hours.
                    Case CalcType.Add_this_to_each_day_worked_over_this_many_hours
                        ' For example, Figure2 = 10 gives 600 minutes. A 600-minute day does not
                        ' qualify, but a 601-minute day does.
                        If row.Days(dayIndex).TotalMinutes(roles, True) > calc.Figure2 * 60 Then
                            Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                            If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                            ' Figure hours times 60000 gives minutes times 1000. For example,
                            ' Figure 1.5 adds 90000, which is 90 minutes.
                            shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                            shift = Nothing
                        End If

                    Case CalcType.Add_this_to_each_day_worked_over_this_many_non_overtime_hours
                        ' Passing False as the second flag is the only difference from the
                        ' previous case's total.
                        If row.Days(dayIndex).TotalMinutes(roles, False) > calc.Figure2 * 60 Then
                            Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                            If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                            shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                            shift = Nothing
                        End If

                    Case CalcType.Add_this_to_each_day_worked_over_this_many_hours_not_in_a_role
                        ' An empty role list is passed instead of roles, so the total does not
                        ' depend on the roles argument.
                        If row.Days(dayIndex).TotalMinutes(New List(Of String), True) > calc.Figure2 * 60 Then
                            Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                            If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                            shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                            shift = Nothing
                        End If

                    Case CalcType.Add_this_to_each_day_worked_over_this_many_hours_straight
                        ' Same test as the unit rule above, but the threshold comes from Figure2
                        ' and the amount added is Figure hours.
                        If row.Days(dayIndex).MaxMinutesWithNoBreak(roles) > calc.Figure2 * 60 Then
                            Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                            If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                            shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                            shift = Nothing
                        End If
                    Case CalcType.Add_this_to_each_day_worked_over_this_many_hours_with_no_break_in_day
                        Dim maxUnbroken = row.Days(dayIndex).MaxMinutesWithNoBreak(roles)
                        Dim totalMinutes = row.Days(dayIndex).TotalMinutes(roles, True)
                        ' Qualifies only when the longest unbroken stretch equals the whole day.
                        ' For example, 540 minutes straight with Figure2 = 8 qualifies, while 300
                        ' + 240 minutes with a break gives 300 ≠ 540 and does not.
                        If maxUnbroken = totalMinutes AndAlso totalMinutes > calc.Figure2 * 60 Then
                            Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                            If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                            shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                            shift = Nothing
                        End If

                    Case CalcType.Add_this_to_each_day_worked
                        ' Reads workedTotals after it went through UpdateCounters and
                        ' SpreadAmountAcrossDays. Under PHHoursDoNotCountAsWorked, a day worked
                        ' entirely on a public holiday fails this test.
                        If workedTotals.DayBuckets(dayIndex) > 0 Then
                            Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                            If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                            shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                            shift = Nothing
                        End If

                    Case CalcType.Add_this_to_each_day_with_any_hours
                        ' Uses the any-hours buckets, which the PH rule never zeroes, so a
                        ' public-holiday-only day still qualifies here.
                        If anyHoursTotals.DayBuckets(dayIndex) > 0 Then
                            Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                            If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                            shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                            shift = Nothing
                        End If

                    Case CalcType.Add_this_to_each_public_holiday_worked
                        ' phMinutes comes from the role-filtered PH total, so PH minutes outside
                        ' the given roles do not count as worked.
                        If phMinutes(dayIndex) > 0 Then
                            Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                            If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                            shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                            shift = Nothing
                        End If

                    Case CalcType.Add_this_to_each_public_holiday_not_worked
                        ' The day must be listed as a public holiday with at least one part and
                        ' have no role-filtered PH minutes.
                        If publicHolidays(dayIndex).Count > 0 AndAlso phMinutes(dayIndex) = 0 Then
                            Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                            If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                            shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                            shift = Nothing
                        End If

                    Case CalcType.Add_this_to_each_week_worked
                        ' When Head is 0, the whole Figure goes to the last day of the week
                        ' (6 or 13) if that week's RangeBounds is above 0. That day gets a split
                        ' even if it had no hours. In single-week mode, day 13 is never reached,
                        ' so week 1 gets nothing.
                        If workedTotals.Head = 0 Then
                            If (dayIndex = 6 AndAlso workedTotals.RangeBounds(0) > 0) OrElse (dayIndex = 13 AndAlso workedTotals.RangeBounds(1) > 0) Then
                                Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                                If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                                shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                                shift = Nothing
                            End If
                        Else
                            ' Otherwise the amount is spread over days with worked minutes. The
                            ' day matching TailCounts for the week gets Ratios hours, and
                            ' every other qualifying day gets Weights hours.
                            If workedTotals.DayBuckets(dayIndex) > 0 Then
                                Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                                If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                                If dayIndex = workedTotals.TailCounts(weekIndex) Then
                                    ' Only one day per week takes the Ratios amount. Every other
                                    ' day with worked minutes that week takes Weights.
                                    shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += workedTotals.Ratios(weekIndex) * 60000
                                Else
                                    shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += workedTotals.Weights(weekIndex) * 60000
                                End If

                                shift = Nothing
                            End If
                        End If

                    Case CalcType.Add_this_to_each_week_with_any_hours
                        ' Same logic as the worked-week case, but uses the any-hours allocation.
                        If anyHoursTotals.Head = 0 Then
                            If (dayIndex = 6 AndAlso anyHoursTotals.RangeBounds(0) > 0) OrElse (dayIndex = 13 AndAlso anyHoursTotals.RangeBounds(1) > 0) Then
                                Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                                If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                                shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                                shift = Nothing
                            End If
                        Else
                            If anyHoursTotals.DayBuckets(dayIndex) > 0 Then
                                Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                                If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                                If dayIndex = anyHoursTotals.TailCounts(weekIndex) Then
                                    shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += anyHoursTotals.Ratios(weekIndex) * 60000
                                Else
                                    shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += anyHoursTotals.Weights(weekIndex) * 60000
                                End If

                                shift = Nothing
                            End If
                        End If

                    Case CalcType.Add_this_to_each_fortnight_worked
                        ' The fortnight rule has one Tail, Bias, Threshold and Offset for all 14
                        ' days instead of per-week arrays.
                        If workedTotals.Head = 0 Then
                            ' With Head = 0, only day 13 can receive Figure. In single-week mode
                            ' the loop stops at 6, so this branch adds nothing.
                            If dayIndex = 13 AndAlso workedTotals.Offset > 0 Then
                                Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                                If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                                shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                                shift = Nothing
                            End If
                        Else
                            ' The day matching Tail gets Bias hours, and every other
                            ' day with worked minutes gets Threshold hours.
                            If workedTotals.DayBuckets(dayIndex) > 0 Then
                                Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                                If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                                ' Tail is compared with the absolute day index 0 to 13, not an
                                ' index within a week.
                                If dayIndex = workedTotals.Tail Then
                                    shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += workedTotals.Bias * 60000
                                Else
                                    shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += workedTotals.Threshold * 60000
                                End If

                                shift = Nothing
                            End If
                        End If

                    Case CalcType.Add_this_to_each_fortnight_with_any_hours
                        ' Same logic as the worked-fortnight case, but uses the any-hours
                        ' allocation.
                        If anyHoursTotals.Head = 0 Then
                            If dayIndex = 13 AndAlso anyHoursTotals.Offset > 0 Then
                                Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                                If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                                shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                                shift = Nothing
                            End If
                        Else
                            If anyHoursTotals.DayBuckets(dayIndex) > 0 Then
                                Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                                If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                                If dayIndex = anyHoursTotals.Tail Then
                                    shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += anyHoursTotals.Bias * 60000
                                Else
                                    shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += anyHoursTotals.Threshold * 60000
                                End If

                                shift = Nothing
                            End If
                        End If

                    Case CalcType.Add_this_for_each_split_worked
                        ' No split is created here, so a shift with no splits gets nothing from
                        ' this rule.
                        Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                        For splitIndex = 0 To shift.Splits.Count - 1
                            ' Splits with an empty role always qualify. Other splits qualify only
                            ' when their role is in roles, and each qualifying split gets the full
                            ' Figure.
                            If shift.Splits(splitIndex).Role = "" OrElse roles.Contains(shift.Splits(splitIndex).Role) Then
                                shift.Splits(splitIndex).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000
                            End If
                        Next
                        shift = Nothing

                    Case CalcType.Add_this_to_each_day_where_overtime_hours_are_more_than
                        ' Compares the day's overtime minutes, taken without a role filter,
                        ' strictly against Figure2 hours.
                        If overtimeMinutes(dayIndex) > calc.Figure2 * 60 Then
                            Dim shift = GetOrCreateShift(row, startDate, dayIndex, staff)
                            If shift.Splits.Count = 0 Then shift.Splits.Add(CreateSplit(startDate.AddDays(dayIndex), code))

                            shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 += calc.Figure * 60000

                            shift = Nothing
                        End If

                End Select
            Next
        End Sub


    End Class


End Module
End Namespace
