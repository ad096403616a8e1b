Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0

Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0
    Partial Public Class Interpreter

        ''' <summary>
        ''' Applies the group's daily overtime rules to one day of the row, shift by shift. A rule
        ''' marks the time its span selects (before, after, between or outside set times, or the
        ''' whole day), a whole shift that starts after a set time, the time past its limit within a
        ''' shift, the tail of a stretch worked past a limit without a break, and a shift that
        ''' follows the one before it too closely. The public-holiday rule takes holiday splits and
        ''' the other rules the rest. The span and no-break parts work on the whole day, so only the
        ''' first shift applies them. With ActuallyDoMarking False nothing is changed and the minutes
        ''' are only counted. The minutes found are added per week (days 0-6 and 7-13) to
        ''' MeasuredMins when only counting and to MarkedMins when marking.
        ''' </summary>
        Private Sub DayLoop(ByVal ActuallyDoMarking As Boolean,
                            ByVal dsl As DailyShiftList,
                            ByRef row As CollatedTimesheetRow,
                            ByVal iDay As Integer,
                            ByVal onDate As Date,
                            ByRef phParts As List(Of List(Of Timesheet.PHPart)),
                            ByVal grp As Group,
                            ByVal lastDayOfPreviousTimesheet As APIIDList(Of Timesheet.Split),
                            ByVal rolesToCount As List(Of String),
                            ByRef measuredMins() As Integer,
                            ByRef markedMins() As Integer,
                            ByVal split24HrWrapOntoNextDay As Boolean,
                            ByVal processNextDayPortionOnly As Boolean)

            Dim day As CollatedTimesheetRow.Day = row.Days(iDay)
            If day.Shift Is Nothing OrElse day.Shift.Splits.Count = 0 Then Exit Sub

            Dim weekdayIndex As Integer = ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, iDay) Mod 7
            Dim usePHRules As Boolean = grp.OT.PHRules.Use
            Dim otherSplits As enmBreakdownFlag = If(usePHRules, enmBreakdownFlag.NON_PH_SPLITS_ONLY, enmBreakdownFlag.ALL_SPLITS)
            ' A day whose splits form no shift (zero-length or excluded roles only) still gets the
            ' span rules, through one pass with no shift.
            Dim shiftCount As Integer = Math.Max(1, dsl.Days(iDay).Count)
            Dim minutes As Integer = 0
            Dim beforeTrim As Integer = 0

            For iShift As Integer = 0 To shiftCount - 1
                Dim shiftIndex As Integer = If(dsl.Days(iDay).Count = 0, -1, iShift)
                Dim firstShift As Boolean = (iShift = 0)

                For Each rule As OTRule In grp.OT.Rules
                    If rule.Use AndAlso rule.NADays IsNot Nothing AndAlso Not rule.NADays(weekdayIndex) Then
                        minutes += day.MarkSplitsOT(False, onDate, ActuallyDoMarking, rule.UseSpan AndAlso firstShift, rule.TimeType, rule.Span,
                                                    rule.AfterMins, dsl, iDay, shiftIndex, rolesToCount, beforeTrim,
                                                    If(firstShift, rule.AfterMinsNoBreak, 0),
                                                    rule.UseStartsAfter, rule.StartsAfter, otherSplits, split24HrWrapOntoNextDay, processNextDayPortionOnly,
                                                    False, False, _optAllowances, rule.MinsBetweenShiftsLessThan, lastDayOfPreviousTimesheet)
                    End If
                Next

                If usePHRules Then
                    With grp.OT.PHRules
                        minutes += day.MarkSplitsOT(False, onDate, ActuallyDoMarking, .UseSpan AndAlso firstShift, .TimeType, .Span,
                                                    .AfterMins, dsl, iDay, shiftIndex, rolesToCount, beforeTrim, 0,
                                                    False, New Time, enmBreakdownFlag.PH_SPLITS_ONLY, split24HrWrapOntoNextDay, processNextDayPortionOnly,
                                                    False, False, _optAllowances, -1, lastDayOfPreviousTimesheet)
                    End With
                End If
            Next

            Dim week As Integer = If(iDay > 6, 1, 0)
            If ActuallyDoMarking Then
                markedMins(week) += minutes
            Else
                measuredMins(week) += minutes
            End If

        End Sub

        ''' <summary>
        ''' Pays the overtime splits into the group's overtime columns (the standard allocation,
        ''' used when the advanced one is off). Each day takes the Saturday, Sunday or standard
        ''' setting, and holiday splits the public-holiday one when it is in use. Within a setting,
        ''' time after the critical time of day goes to its column for that; the rest goes to the
        ''' setting's column until its minutes are used up, and then to the column after those
        ''' minutes. The minutes count per day, or per week or per pay when the standard setting
        ''' says so. Where shifts are split at midnight, the part after midnight takes the next
        ''' day's setting; where a shift stays on one day and penalties follow the majority day, the
        ''' whole split takes the setting of the day holding most of its shift. Splits of roles rated
        ''' by their own rules in overtime are left to those rules.
        ''' </summary>
        Private Sub ApplyStandardOvertime(ByVal periodStart As Date,
                                          ByRef row As CollatedTimesheetRow,
                                          ByVal grp As Group,
                                          ByVal lastDayOfPreviousTimesheet As APIIDList(Of Timesheet.Split),
                                          ByVal roles As List(Of Role),
                                          ByVal wrapOverMidnight As Boolean,
                                          ByVal dsl As DailyShiftList,
                                          ByRef phParts As List(Of List(Of Timesheet.PHPart)),
                                          ByVal isWeekly As Boolean)

            Dim alloc As Alloc = grp.OT.Alloc
            ' (0) counts the day's overtime minutes, (1) the week's or the pay's.
            Dim otMinutes(1) As Integer
            Dim cycleDays As Integer = If(isWeekly, 7, 14)

            For iDay As Integer = 0 To 13
                otMinutes(0) = 0
                If iDay = 7 AndAlso alloc.PerWeek Then otMinutes(1) = 0
                If row.Days(iDay).Shift Is Nothing Then Continue For

                Dim ranges(2) As DayAllocationState
                Dim splitAtMidnight As Boolean = wrapOverMidnight
                AccumulateOvertimeMinutes(otMinutes, splitAtMidnight, ranges, alloc, row, periodStart, iDay, dsl,
                                          If(iDay = 0, lastDayOfPreviousTimesheet, Nothing), roles, False, phParts, isWeekly, iDay)

                Dim nextDayRule As DayAllocationState = If(ranges(2), GetDayColumnRule(alloc, periodStart, (iDay + 1) Mod cycleDays, False))
                Dim holidayRule As DayAllocationState = GetDayColumnRule(alloc, periodStart, iDay, True)
                Dim dayDate As Date = periodStart.AddDays(iDay).Date
                Dim midnight As Date = dayDate.AddDays(1)

                ' The splits are paid in time order so the minute count runs through the day.
                Dim splits As New List(Of Timesheet.Split)(row.Days(iDay).Shift.Splits.Cast(Of Timesheet.Split)())
                splits.Sort(Function(a, b) a.StartTime.CompareTo(b.StartTime))

                For Each split As Timesheet.Split In splits
                    If Not split.IsOT OrElse split.EndTime <= split.StartTime Then Continue For
                    If split.Role <> "" Then
                        Dim roleIndex As Integer = IndexOfRole(roles, split.Role)
                        If roleIndex <> -1 AndAlso (roles(roleIndex).InOT = RoleOTOption.USE_RULES OrElse roles(roleIndex).InOT = RoleOTOption.USE_SAME_RULES_AS_WHEN_NOT_IN_OT) Then Continue For
                    End If

                    Dim isHoliday As Boolean = split.IsPH AndAlso alloc.PH.Use
                    Dim todayRule As DayAllocationState = If(isHoliday, holidayRule, ranges(1))
                    Dim tomorrowRule As DayAllocationState = If(isHoliday, holidayRule, nextDayRule)

                    If splitAtMidnight Then
                        PayOvertimePart(split, split.StartTime, If(split.EndTime < midnight, split.EndTime, midnight), todayRule, dayDate, otMinutes)
                        If split.EndTime > midnight Then
                            PayOvertimePart(split, If(split.StartTime > midnight, split.StartTime, midnight), split.EndTime, tomorrowRule, midnight, otMinutes)
                        End If
                    Else
                        Dim majorityDay As Integer = ResolveMajorityDay(iDay, False, GetContainedSplits(dsl, iDay, New ContainedSplit(split.StartTime, split.EndTime, split.Department, split.Role, split.Opt)))
                        If majorityDay <> iDay Then
                            PayOvertimePart(split, split.StartTime, split.EndTime, tomorrowRule, midnight, otMinutes)
                        Else
                            PayOvertimePart(split, split.StartTime, split.EndTime, todayRule, dayDate, otMinutes)
                        End If
                    End If
                Next
            Next

        End Sub

        ''' <summary>
        ''' Pays one stretch of an overtime split by one day's setting, as spans in the columns the
        ''' setting names. ruleDate is the day whose critical time applies.
        ''' </summary>
        Private Sub PayOvertimePart(ByVal split As Timesheet.Split, ByVal fromTime As Date, ByVal toTime As Date, ByVal rule As DayAllocationState, ByVal ruleDate As Date, ByRef otMinutes() As Integer)
            If toTime <= fromTime Then Exit Sub

            ' The standard setting counts per week or per pay when it says so; the others per day.
            Dim counter As Integer = If(rule.IsLocked OrElse rule.CritEnabled, 1, 0)
            Dim critTime As Date = Date.MaxValue
            If rule.ColumnAfterCrit <> "" AndAlso rule.Rank <> -1 Then critTime = ConvertTimeToDateTime(rule.CritTime, ruleDate)

            Dim beforeCritEnd As Date = If(toTime < critTime, toTime, critTime)
            If beforeCritEnd > fromTime Then
                Dim partMinutes As Integer = CInt((beforeCritEnd - fromTime).TotalMinutes)
                Dim firstMinutes As Integer = partMinutes
                If rule.AfterMinutes <> -1 AndAlso rule.Order <> -1 Then
                    firstMinutes = Math.Min(partMinutes, Math.Max(0, rule.AfterMinutes - otMinutes(counter)))
                End If
                AddOvertimeSpan(split, rule.ColumnIndex, fromTime, fromTime.AddMinutes(firstMinutes))
                AddOvertimeSpan(split, rule.Order, fromTime.AddMinutes(firstMinutes), beforeCritEnd)
                otMinutes(0) += partMinutes
                otMinutes(1) += partMinutes
            End If

            If toTime > critTime Then
                Dim afterCritStart As Date = If(fromTime > critTime, fromTime, critTime)
                AddOvertimeSpan(split, rule.Rank, afterCritStart, toTime)
                otMinutes(0) += CInt((toTime - afterCritStart).TotalMinutes)
                otMinutes(1) += CInt((toTime - afterCritStart).TotalMinutes)
            End If
        End Sub

        Private Sub AddOvertimeSpan(ByVal split As Timesheet.Split, ByVal columnIndex As Integer, ByVal fromTime As Date, ByVal toTime As Date)
            If columnIndex = -1 OrElse toTime <= fromTime Then Exit Sub
            Dim span As New Timesheet.Column.Span
            span.StartTime = fromTime
            span.EndTime = toTime
            split.TSColumns(columnIndex).Spans.Add(span)
        End Sub

    End Class
End Module
End Namespace
