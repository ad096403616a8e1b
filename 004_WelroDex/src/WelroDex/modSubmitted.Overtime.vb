Namespace WelroDex
Partial Public Module modSubmitted

    ''' <summary>
    ''' Applies the group's daily overtime rules to one day of the row, shift by shift. A rule
    ''' marks the time its span selects (before, after, between or outside set times, or the whole
    ''' day), a whole shift that starts after a set time, the time past its limit within a shift,
    ''' and the tail of a stretch worked past a limit without a break. The public-holiday rule takes
    ''' holiday splits and the other rules the rest. The span and no-break parts work on the whole
    ''' day, so only the first shift applies them. With ActuallyDoMarking False nothing is changed
    ''' and the minutes are only counted. The minutes found are added per week (days 0-6 and 7-13)
    ''' to MeasuredMins when only counting and to MarkedMins when marking.
    ''' </summary>
    Private Sub RunAdjustOT(ByVal ActuallyDoMarking As Boolean, ByVal Shifts As DailyShiftList, ByRef Submitted As clSubmitted,
                            ByVal RowIdx As Integer, ByVal DayIdx As Integer, ByVal PayGroup As clGroups.clPayGroup, ByVal Group As clGroups.clGroup,
                            ByVal LastDay As clSubmitted.clDay, ByVal RolesToCount As List(Of String), ByRef MeasuredMins() As Integer, ByRef MarkedMins() As Integer,
                            ByVal Split24HrWrapOntoNextDay As Boolean, ByVal ProcessNextDayPortionOnly As Boolean)

        Dim day As clSubmitted.clDay = Submitted.Rows(RowIdx).Days(DayIdx)
        If day.PaidSplits.Count = 0 OrElse Shifts.Days(DayIdx).Count = 0 Then Exit Sub

        Dim weekdayIndex As Integer = ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, DayIdx) Mod 7
        Dim usePHRules As Boolean = Group.OT.PHRules.Use
        Dim otherSplits As modEnums.enmBreakdownFlag = If(usePHRules, modEnums.enmBreakdownFlag.NON_PH_SPLITS_ONLY, modEnums.enmBreakdownFlag.ALL_SPLITS)
        Dim minutes As Integer = 0
        Dim beforeTrim As Integer = 0

        For iShift As Integer = 0 To Shifts.Days(DayIdx).Count - 1
            Dim shf As clShiftStruct = Shifts.Days(DayIdx)(iShift)
            Dim firstShift As Boolean = (iShift = 0)

            For Each rule As clGroups.clOTRule In Group.OT.Rules
                If rule.Use AndAlso rule.NADays IsNot Nothing AndAlso Not rule.NADays(weekdayIndex) Then
                    minutes += day.MarkSplitsOT(ActuallyDoMarking, rule.UseSpan AndAlso firstShift, rule.TimeType, rule.Span, rule.AfterMins, shf, RolesToCount, beforeTrim,
                                                If(firstShift, rule.AfterMinsNoBreak, 0), rule.UseStartsAfter, rule.StartsAfter, otherSplits,
                                                Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly, False, False)
                End If
            Next

            If usePHRules Then
                With Group.OT.PHRules
                    minutes += day.MarkSplitsOT(ActuallyDoMarking, .UseSpan AndAlso firstShift, .TimeType, .Span, .AfterMins, shf, RolesToCount, beforeTrim,
                                                0, False, New clTime, modEnums.enmBreakdownFlag.PH_SPLITS_ONLY,
                                                Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly, False, False)
                End With
            End If
        Next

        Dim week As Integer = If(DayIdx > 6, 1, 0)
        If ActuallyDoMarking Then
            MarkedMins(week) += minutes
        Else
            MeasuredMins(week) += minutes
        End If
    End Sub

    ''' <summary>
    ''' Pays the overtime splits into the group's overtime columns (the standard allocation, used
    ''' when the advanced one is off). Each day takes the Saturday, Sunday or standard setting, and
    ''' holiday splits the public-holiday one when it is in use. Within a setting, time after the
    ''' critical time of day goes to its column for that; the rest goes to the setting's column
    ''' until its minutes are used up, and then to the column after those minutes. The minutes
    ''' count per day, or per week or per pay when the standard setting says so. Where shifts are
    ''' split at midnight, the part after midnight takes the next day's setting; where a shift stays
    ''' on one day and penalties follow the majority day, the whole split takes the setting of the
    ''' day holding most of its shift. Splits of roles rated by their own rules in overtime are left
    ''' to those rules.
    ''' </summary>
    Private Sub AllocationOfOvertimeHoursType1(ByVal PayGroup As clGroups.clPayGroup, ByVal PeriodStart As Date, ByRef Submitted As clSubmitted, ByVal RowIdx As Integer,
                                               ByVal Group As clGroups.clGroup, ByVal PrevTS As clSubmitted, ByVal Roles As List(Of clGroups.clRole),
                                               ByVal boolWrap As Boolean, ByVal arrKeepWrapDays As Boolean(), ByVal boolKeepWrapOnPubHols As Boolean,
                                               ByVal boolUseMajorityDay As Boolean, ByVal boolNoMajorityUseNextDay As Boolean, ByVal arrMajorityNextDay As Boolean(),
                                               ByVal Shifts As DailyShiftList, ByVal DayParts As List(Of List(Of clPeriod)), ByVal isWeekly As Boolean)

        Dim alloc As clGroups.clAlloc = Group.OT.Alloc
        ' (0) counts the day's overtime minutes, (1) the week's or the pay's.
        Dim otMinutes(1) As Integer
        Dim cycleDays As Integer = If(isWeekly, 7, 14)

        For intDay As Integer = 0 To 13
            otMinutes(0) = 0
            If intDay = 7 AndAlso alloc.PerWeek Then otMinutes(1) = 0
            Dim day As clSubmitted.clDay = Submitted.Rows(RowIdx).Days(intDay)
            If day.PaidSplits.Count = 0 Then Continue For

            Dim ranges(2) As DayAllocation
            Dim splitAtMidnight As Boolean = boolWrap
            AccumulateOvertimeMinutes(otMinutes, splitAtMidnight, False, False, arrKeepWrapDays, ranges, alloc, Submitted, RowIdx, PeriodStart, intDay,
                                      arrKeepWrapDays, boolKeepWrapOnPubHols, Shifts, PrevTS, Roles, PayGroup, False, DayParts, isWeekly, intDay)

            Dim nextDayRule As DayAllocation = If(ranges(2), BuildDayAllocation(Submitted, alloc, PeriodStart, (intDay + 1) Mod cycleDays, False))
            Dim holidayRule As DayAllocation = BuildDayAllocation(Submitted, alloc, PeriodStart, intDay, True)

            ' The splits are paid in time order so the minute count runs through the day.
            Dim splits As New List(Of clSubmitted.clPaidSplit)(day.PaidSplits)
            splits.Sort(Function(a, b) a.Span.StartTime.MinutesSinceMidnight.CompareTo(b.Span.StartTime.MinutesSinceMidnight))

            For Each split As clSubmitted.clPaidSplit In splits
                If Not split.IsOT OrElse split.Span.Minutes <= 0 Then Continue For
                If split.RoleType <> "" Then
                    Dim roleIndex As Integer = FindRoleIndex(Roles, split.RoleType)
                    If roleIndex <> -1 AndAlso (Roles(roleIndex).InOT = modEnums.enmRoleOTOptions.USE_RULES OrElse Roles(roleIndex).InOT = modEnums.enmRoleOTOptions.USE_SAME_RULES_AS_WHEN_NOT_IN_OT) Then Continue For
                End If

                Dim isHoliday As Boolean = split.IsPH AndAlso alloc.PH.Use
                Dim todayRule As DayAllocation = If(isHoliday, holidayRule, ranges(1))
                Dim tomorrowRule As DayAllocation = If(isHoliday, holidayRule, nextDayRule)
                Dim startMins As Integer = split.Span.StartTime.MinutesSinceMidnight
                Dim endMins As Integer = split.Span.EndTime.MinutesSinceMidnight

                If splitAtMidnight Then
                    PayOvertimePart(split, startMins, Math.Min(endMins, 1440), todayRule, 0, otMinutes)
                    PayOvertimePart(split, Math.Max(startMins, 1440), endMins, tomorrowRule, 1440, otMinutes)
                ElseIf ComputeWrapDayIndex(intDay, False, boolUseMajorityDay, boolNoMajorityUseNextDay, arrMajorityNextDay, GetSplitsCoveringPeriod(Shifts, intDay, split.Span)) <> intDay Then
                    PayOvertimePart(split, startMins, endMins, tomorrowRule, 1440, otMinutes)
                Else
                    PayOvertimePart(split, startMins, endMins, todayRule, 0, otMinutes)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Pays one stretch of an overtime split (minutes from the day's midnight) by one day's
    ''' setting, as spans in the columns the setting names. dayOffset is 1440 when the setting is
    ''' the next day's, so its critical time falls on that day.
    ''' </summary>
    Private Sub PayOvertimePart(ByVal split As clSubmitted.clPaidSplit, ByVal fromMins As Integer, ByVal toMins As Integer, ByVal rule As DayAllocation, ByVal dayOffset As Integer, ByRef otMinutes() As Integer)
        If toMins <= fromMins Then Exit Sub

        ' The standard setting counts per week or per pay when it says so; the others per day.
        Dim counter As Integer = If(rule.IsEnabled OrElse rule.UseCritTime, 1, 0)
        Dim critMins As Integer = Integer.MaxValue
        If rule.ColAftCritTime <> "" AndAlso rule.AftIndex <> -1 Then critMins = rule.CritTime.MinutesSinceMidnight + dayOffset

        Dim beforeCritEnd As Integer = Math.Min(toMins, critMins)
        If beforeCritEnd > fromMins Then
            Dim partMinutes As Integer = beforeCritEnd - fromMins
            Dim firstMinutes As Integer = partMinutes
            If rule.AftMins <> -1 AndAlso rule.ColAftIndex <> -1 Then
                firstMinutes = Math.Min(partMinutes, Math.Max(0, rule.AftMins - otMinutes(counter)))
            End If
            AddOvertimeSpan(split, rule.CritIndex, fromMins, fromMins + firstMinutes)
            AddOvertimeSpan(split, rule.ColAftIndex, fromMins + firstMinutes, beforeCritEnd)
            otMinutes(0) += partMinutes
            otMinutes(1) += partMinutes
        End If

        If toMins > critMins Then
            Dim afterCritStart As Integer = Math.Max(fromMins, critMins)
            AddOvertimeSpan(split, rule.AftIndex, afterCritStart, toMins)
            otMinutes(0) += toMins - afterCritStart
            otMinutes(1) += toMins - afterCritStart
        End If
    End Sub

    Private Sub AddOvertimeSpan(ByVal split As clSubmitted.clPaidSplit, ByVal columnIndex As Integer, ByVal fromMins As Integer, ByVal toMins As Integer)
        If columnIndex = -1 OrElse toMins <= fromMins Then Exit Sub
        split.SplitColumnMinutes(columnIndex).rawSpans.Add(New clPeriod(New clTime(fromMins), New clTime(toMins)))
    End Sub

End Module
End Namespace
