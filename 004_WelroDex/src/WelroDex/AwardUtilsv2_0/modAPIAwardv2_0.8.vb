Imports ObsaTo
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0

Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0
    Partial Public Class Interpreter

        ''' <summary>
        ''' Depending on the rule, this adds spans, subtracts minutes or adjusts by one unit in
        ''' column AppliesToCol of a single split.
        ''' </summary>
        Private Sub ApplyRuleToSplits(ByVal CurrentDate As Date, ByVal AppliesToCol As Integer, ByRef CurrentDay As CollatedTimesheetRow.Day,
                                      ByVal StartDay As Date, ByVal EndDay As Date,
                                      ByVal iSplit As Integer, ByVal iRule As Core.Rule,
                                      ByVal AtBase As Boolean, ByVal SkipPlainRateColumns As Boolean,
                                      ByVal SubtractStandardHours As Boolean, ByVal IgnorePHConstraints As Boolean)

            Dim UsesOTMin As Boolean

            If AppliesToCol = -1 Then Exit Sub

            ' A column with multiplier 1 and no alternate rate is skipped when SkipPlainRateColumns is set.
            If GetColumnMultiplier(_timesheet.PayGroups.Columns(AppliesToCol), _customisedAward) = 1 AndAlso
                    Not _timesheet.PayGroups.Columns(AppliesToCol).UseAltRate AndAlso SkipPlainRateColumns Then
                Exit Sub
            End If

            'Determine whether under or overtime
            UsesOTMin = False

            If CurrentDay.Shift.Splits(iSplit).IsOT Then
                If AtBase Then
                    UsesOTMin = True
                Else
                    ' Overtime outside the base pass counts if the rule includes overtime or
                    ' counts only in overtime. Ordinary time counts unless the rule counts only in
                    ' overtime, and at base overtime always counts.
                    UsesOTMin = If(iRule.IncludeOT, True, iRule.OnlyCountInOT)
                End If
            Else
                UsesOTMin = Not iRule.OnlyCountInOT
            End If

            If Not UsesOTMin Then Exit Sub

            If iRule.TimeType = Core.ApplicTimeType.ADD_A_UNIT_PER_SPLIT Then
                ' Per-split units are not applied when public-holiday constraints are ignored.
                If IgnorePHConstraints Then Exit Sub

                'Add or subtract one unit for this split
                If Not iRule.Subtract Then
                    ' 60000 in this times-1000 field equals 60 minutes, the same scaling used when
                    ' minutes are subtracted below.
                    CurrentDay.Shift.Splits(iSplit).TSColumns(AppliesToCol).MinsNoSpanTimes1000 += 60000
                Else
                    CurrentDay.Shift.Splits(iSplit).TSColumns(AppliesToCol).MinsNoSpanTimes1000 -= 60000
                End If
            ElseIf Not iRule.Subtract Then
                'Add the minutes for this split
                CurrentDay.Shift.Splits(iSplit).TSColumns(AppliesToCol).Spans.AddRange(WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.GetApplicableSpans(CurrentDate, iRule, StartDay, EndDay, SubtractStandardHours, IgnorePHConstraints))
            Else 'Subtract the minutes for this split
                ' Subtraction removes a minute count rather than spans, so it lands in the no-span
                ' total beside the unit adjustments.
                CurrentDay.Shift.Splits(iSplit).TSColumns(AppliesToCol).MinsNoSpanTimes1000 -= WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.GetApplicableMinutes(CurrentDate, iRule, StartDay, EndDay, SubtractStandardHours, IgnorePHConstraints) * 1000
            End If

        End Sub

        ''' <summary>
        ''' Returns True only when both the four-week history check and the first-week check pass.
        ''' </summary>
        Private Function HasPriorFourWeekShift(ByVal aData As CollatedTimesheetRow, ByVal aHP As AwardContext, ByVal iStartDay As Integer) As Boolean
            'This function returns whether the employee worked this day in each of the last four weeks

            If aHP.BaseTimesheet IsNot Nothing Then
                ' With no base timesheet, or no four-week history under aHP.Text, the result is
                ' False.
                If aHP.BaseTimesheet.LastFourWeekTS.ContainsKey(aHP.Text) Then
                    If Not FindMatchingDay(aHP, iStartDay) Then
                        Return False
                    ElseIf Not HasMatchingRoleSplit(aData, aHP, iStartDay) Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return False
                End If
            End If

            Return False

        End Function

        Private Function FindMatchingDay(ByVal aHP As AwardContext, ByVal iStartDay As Integer) As Object
            'This function returns whether the day has a worked shift in each of the last four weeks

            Dim iLastWeek As Integer
            Dim WeekPos As Integer
            Dim HasShift As Boolean
            Dim iSplit As Integer

            'Loop through last four weeks
            For iLastWeek = 0 To 3

                ' Checks the same weekday in each of the four weeks, so iStartDay 2 reads
                ' positions 2, 9, 16 and 23.
                WeekPos = (iLastWeek * 7) + iStartDay
                ' Positions past the end of DayEntries are skipped and do not fail the check, so a
                ' shorter history can still return True. A Nothing entry inside the range fails at
                ' once.
                If WeekPos < aHP.BaseTimesheet.LastFourWeekTS(aHP.Text).DayEntries.Count() Then

                    If aHP.BaseTimesheet.LastFourWeekTS(aHP.Text).DayEntries(WeekPos) Is Nothing Then
                        Return False
                    End If

                    With aHP.BaseTimesheet.LastFourWeekTS(aHP.Text).DayEntries(WeekPos)
                        HasShift = False

                        'Loop through applicable role splits
                        For iSplit = 0 To .Shift.Splits.Count - 1
                            ' Once a split with no role or a matching role is found, the whole
                            ' shift's total decides, not that split's own minutes. A shift with no
                            ' splits fails.
                            If .Shift.Splits(iSplit).Role = "" OrElse aHP.Names.Contains(.Shift.Splits(iSplit).Role) Then
                                HasShift = GetTotalMinutesInclRoles(.Shift) > 0
                                If HasShift Then Exit For
                            End If
                        Next

                        If Not HasShift Then
                            Return False
                        End If
                    End With
                End If
            Next

            Return True

        End Function

        Private Function HasMatchingRoleSplit(ByVal aData As CollatedTimesheetRow, ByVal aHP As AwardContext, ByVal iStartDay As Integer) As Object
            'This function returns whether the same day of the first week has a worked applicable split

            Dim iDay As Integer
            Dim iSplit As Integer

            ' Days of the first week have no earlier week in this timesheet to compare with, so
            ' they pass.
            If iStartDay < 7 Then
                Return True
            End If

            ' Maps a second-week day back to the same weekday in the first week, e.g. 10 becomes
            ' 3.
            iDay = iStartDay Mod 7

            If aData.Days(iDay).Shift Is Nothing Then
                Return False
            End If

            With aData.Days(iDay)
                For iSplit = 0 To .Shift.Splits.Count - 1
                    If .Shift.Splits(iSplit).Role = "" OrElse aHP.Names.Contains(.Shift.Splits(iSplit).Role) Then
                        If GetTotalMinutesInclRoles(.Shift) > 0 Then
                            Return True
                        End If
                    End If
                Next
            End With

            Return False

        End Function

        Private Sub SplitOvertimeAtMidnight(ByRef aCol As CollatedTimesheetRow, ByVal aArray As List(Of List(Of Core.Timesheet.PHPart)))
            'This function moves the parts of each overtime split wrapping around midnight to the next day

            Dim iDay As Integer
            Dim DayDate As Date
            Dim iSplit As Integer
            Dim ShiftHol As Boolean

            'For each day
            For iDay = 0 To 13

                'Check day has a shift
                If aCol.Days(iDay).Shift Is Nothing Then Continue For

                DayDate = _timesheet.StartDate.AddDays(iDay).Date
                ShiftHol = True

                'Check whether wrap arounds are kept on this day
                If _timesheet.PayGroups.KeepWrapOnDayIndex(ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, iDay) Mod 7) Then
                    ShiftHol = False
                End If

                'Check whether wrap arounds are kept on public holidays
                If _timesheet.PayGroups.KeepWrapOnPubHols AndAlso IsWithinPublicHolidayPeriod(DayDate, aArray(iDay)) Then
                    ShiftHol = False
                End If

                If ShiftHol Then

                    'Check each spilt finishing after midnight
                    For iSplit = aCol.Days(iDay).Shift.Splits.Count - 1 To 0 Step -1
                        With aCol.Days(iDay).Shift
                            ' Only overtime splits that start before the next midnight and end
                            ' strictly after it are cut, so a split ending exactly at midnight
                            ' stays whole. For example, 22:00–03:00 becomes 22:00–00:00 plus
                            ' 00:00–03:00.
                            If .Splits(iSplit).IsOT AndAlso .Splits(iSplit).StartTime < DayDate.AddDays(1) AndAlso .Splits(iSplit).EndTime > DayDate.AddDays(1) Then
                                'If EndTime is exactly midnight don't move the start time forward

                                'Create the current day's shift part & insert before the next day's shift part
                                Dim CurrentPart As Core.Timesheet.Split = .Splits(iSplit)
                                ' Only the fields set below are carried over; any other Split
                                ' property keeps its default on the new part.
                                Dim NewSplit As New Core.Timesheet.Split
                                NewSplit.StartTime = CurrentPart.StartTime
                                NewSplit.EndTime = DayDate.AddDays(1)
                                NewSplit.Role = CurrentPart.Role
                                NewSplit.Department = CurrentPart.Department
                                NewSplit.Job = CurrentPart.Job
                                NewSplit.IsOT = CurrentPart.IsOT
                                NewSplit.IsPH = CurrentPart.IsPH
                                aCol.Days(iDay).Shift.Splits.Insert(iSplit, NewSplit)

                                'Set rest of current part
                                CurrentPart = Nothing
                                ' Clearing CurrentPart only drops the local reference. The
                                ' original split, now at iSplit + 1, keeps its end time and stays
                                ' in this day's list with its start moved to midnight.
                                .Splits(iSplit + 1).StartTime = DayDate.AddDays(1)
                            End If
                        End With
                    Next

                End If
            Next

        End Sub

        Private Sub ProcessDayRules(ByVal aUser As AwardContext, ByVal StartDate As Date, ByRef aPubHolArray As List(Of List(Of Core.Timesheet.PHPart)),
                                    ByVal SubtractStandardHours As Boolean, ByVal aAwardIsSuperCombined() As Boolean, ByVal KeepWrapArounds As Boolean,
                                    ByVal aDailyShiftList As DailyShiftList, ByVal aRoleList As List(Of Core.Role), ByVal aSectionName As String, ByRef aCollatedRowToUse As CollatedTimesheetRow,
                                    ByVal Day As Integer, ByVal aAllRuleList As List(Of Core.Rule), ByVal IgnorePHConstraintsExceptGeneral As List(Of Core.Rule),
                                    ByVal IgnorePHConstraints As Boolean, ByVal Runs2Level As Boolean, Optional ByVal aOnlySplitsIndex As Integer = -1)
            'This function applies the rules to the day's splits, and again for the next day where applicable

            Dim UsePHConditions As Boolean

            ' The next-day pass only happens when standard hours are subtracted. It is turned off
            ' on super-combined weekdays and, when wrap-arounds are kept, on public holidays.
            UsePHConditions = SubtractStandardHours

            If UsePHConditions Then
                If aAwardIsSuperCombined(ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, Day) Mod 7) Then UsePHConditions = False

                'Determine whether this day is a public holiday
                If KeepWrapArounds Then
                    If IsWithinPublicHolidayPeriod(StartDate.AddDays(Day), aPubHolArray(Day)) Then UsePHConditions = False
                End If
            End If

            'Now interpret the day for this section
            ApplyRulesForRole(aUser, aDailyShiftList, aRoleList, aSectionName, aCollatedRowToUse, Day, aAllRuleList, IgnorePHConstraintsExceptGeneral, IgnorePHConstraints, aOnlySplitsIndex, UsePHConditions, False, ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, Day))

            'Also interpret against the next day
            If UsePHConditions Then
                ' The next day wraps to 0 after the fortnight, or after the week when Runs2Level.
                ' For example, Day 13 gives 0, and with Runs2Level Day 6 gives 0.
                Dim SecondDay As Integer = (Day + 1) Mod IIf(Not Runs2Level, 14, 7)

                ' This second pass keeps the same Day and splits but uses the next day's weekday
                ' index, with StartEarnings and AtBase both True.
                ApplyRulesForRole(aUser, aDailyShiftList, aRoleList, aSectionName, aCollatedRowToUse, Day, aAllRuleList, IgnorePHConstraintsExceptGeneral, IgnorePHConstraints, aOnlySplitsIndex, True, True, ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, SecondDay))
            End If

        End Sub

        Private Sub ApplyRulesForRole(ByVal aUser As AwardContext, ByVal aDailyShiftList As DailyShiftList, ByVal aRoleList As List(Of Core.Role), ByVal aSectionName As String, ByRef aCollatedRow As CollatedTimesheetRow,
                                      ByVal Day As Integer, ByVal aAllRuleList As List(Of Core.Rule), ByVal IgnorePHConstraintsExceptGeneral As List(Of Core.Rule), ByVal IgnorePHConstraints As Boolean,
                                      ByVal aSplitOnly As Integer, ByVal StartEarnings As Boolean, ByVal AtBase As Boolean, ByVal aDayIndex As Integer)

            'Loops through each role's split, which hasn't been done at a higher level (ie weekly) & interprets it using the relevant award
            If aCollatedRow.Days(Day).Shift IsNot Nothing Then
                With aCollatedRow.Days(Day).Shift
                    ' -1 means every split of the day; any other value limits the pass to that one
                    ' split.
                    If aSplitOnly = -1 Then
                        For iSplit = 0 To .Splits.Count - 1

                            'Check if role applies (& it hasn't already been done at a higher level); if not skip to next split
                            If .Splits(iSplit).Role <> aSectionName OrElse .Splits(iSplit).IsOT Then Continue For

                            'If the split is a public holiday then we must work the PH rule for it
                            If .Splits(iSplit).IsPH AndAlso IgnorePHConstraints Then
                                ApplyRuleToSplit(aUser, iSplit, aDailyShiftList, aRoleList, aCollatedRow, Day, IgnorePHConstraintsExceptGeneral, aDayIndex, StartEarnings, AtBase, aSectionName)
                            Else
                                ApplyRuleToSplit(aUser, iSplit, aDailyShiftList, aRoleList, aCollatedRow, Day, aAllRuleList, aDayIndex, StartEarnings, AtBase, aSectionName)
                            End If
                        Next
                    Else
                        With .Splits(aSplitOnly)
                            'Check if role applies (& it hasn't already been done at a higher level); if not skip
                            If .Role <> aSectionName OrElse .IsOT Then Exit Sub

                            'If the split is a public holiday then we must work the PH rule for it
                            If .IsPH AndAlso IgnorePHConstraints Then
                                ApplyRuleToSplit(aUser, aSplitOnly, aDailyShiftList, aRoleList, aCollatedRow, Day, IgnorePHConstraintsExceptGeneral, aDayIndex, StartEarnings, AtBase, aSectionName)
                            Else
                                ApplyRuleToSplit(aUser, aSplitOnly, aDailyShiftList, aRoleList, aCollatedRow, Day, aAllRuleList, aDayIndex, StartEarnings, AtBase, aSectionName)
                            End If
                        End With
                    End If
                End With
            End If

        End Sub

        Private Sub ApplyRuleToSplit(ByVal aUser As AwardContext, ByVal SplitToUse As Integer, ByVal aDailyShiftList As DailyShiftList, ByVal aRoleList As List(Of Core.Role), ByRef aCollatedRow As CollatedTimesheetRow,
                                     ByVal Day As Integer, ByVal aRuleList As List(Of Core.Rule), ByVal aDayIndex As Integer, ByVal StartEarnings As Boolean, ByVal AtBase As Boolean, ByVal aSectionName As String)
            'Applies each rule to the split, skipping rules that don't apply on this day

            If aCollatedRow.Days(Day).Shift IsNot Nothing Then
                With aCollatedRow.Days(Day).Shift
                    'Interpret each rule
                    For iRule = 0 To aRuleList.Count - 1

                        ' A rule runs only when NADays is set and its entry for aDayIndex is
                        ' False. A rule whose NADays is Nothing is never applied here.
                        If aRuleList(iRule).NADays IsNot Nothing AndAlso Not aRuleList(iRule).NADays(aDayIndex) Then
                            Dim col As Integer = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(_timesheet.PayGroups, aRuleList(iRule).Col)
                            ' Rules whose column is not found in the pay group are dropped.
                            If col <> -1 Then
                                ApplyRuleToSplit(aUser, aDailyShiftList, aRoleList, aCollatedRow, SplitToUse, aRuleList(iRule), col, Day, False, False, StartEarnings, AtBase, aSectionName, False)
                            End If
                        End If

                    Next
                End With
            End If

        End Sub

        Private Sub ProcessAllDays(ByVal aUser As AwardContext, ByVal CurrentDate As Date, ByVal aCollatedCol As CollatedTimesheetRow, ByVal col As Core.AdvancedAlloc, ByVal SectionRanking As Core.APIIDList(Of Core.Timesheet.Split), ByVal aRoleList As List(Of Core.Role),
                                   ByVal Subtract As Boolean, ByVal aDailyShiftList As DailyShiftList, ByRef aPubHolArray As List(Of List(Of Core.Timesheet.PHPart)), ByVal SubtractStandardHours As Boolean)

            For iDay As Integer = 0 To 13

                ' Every day gets the same CurrentDate, and all splits are processed (-1).
                ApplyRoleRules(aUser, CurrentDate, aPubHolArray, Subtract, False, aDailyShiftList, aRoleList, False, aCollatedCol, iDay, col.Rules, col.PHRules, col.UsePHRules, SubtractStandardHours, -1, False, False, False, True)

            Next

        End Sub

        Private Function ResolveMajorityDay(ByVal Day As Integer, ByVal AtBaseNotDayOfHire As Boolean, ByVal ContainedSplits As List(Of ContainedSplit)) As Integer
            'This function determines whether the shift is majority the first day or second day. 

            Dim TotalMomentsBefore As Integer
            Dim TotalMomentsAfter As Integer
            Dim DoubleBaseDay As Integer = Day

            ' At base, or with the majority option off, the shift stays on Day.
            If Not AtBaseNotDayOfHire Then
                If _timesheet.PayGroups.UseMajorityDayForPenalties Then
                    TotalMomentsBefore = 0
                    TotalMomentsAfter = 0

                    For iSplit As Integer = 0 To ContainedSplits.Count - 1
                        With ContainedSplits(iSplit)
                            ' Minutes are measured against midnight at the end of Day. For
                            ' example, splits of 22:00–04:00 give 120 before and 240 after, so the
                            ' next day wins; 23:00–01:00 gives 60 and 60, a tie.
                            TotalMomentsBefore += modAPITimesheetv2_0.MinutesBefore(.StartTime, .EndTime, _timesheet.StartDate.AddDays(Day + 1).Date)
                            TotalMomentsAfter += modAPITimesheetv2_0.MinutesAfter(.StartTime, .EndTime, _timesheet.StartDate.AddDays(Day + 1).Date)
                        End With
                    Next

                    ' A tie moves to the next day only when the pay group opts in and flags this
                    ' weekday. Otherwise, and whenever before is at least after, Day is kept. A
                    ' tie of 0 and 0 never moves.
                    If TotalMomentsAfter > 0 AndAlso TotalMomentsBefore = TotalMomentsAfter AndAlso _timesheet.PayGroups.WhenThereIsNoMajorityUseNextDay Then
                        If _timesheet.PayGroups.MajorityNextDayOnDayIndex(ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, Day) Mod 7) Then
                            ' Day 6 wraps to 0; every other value simply advances by one.
                            DoubleBaseDay = If(Day = 6, 0, Day + 1)
                        End If
                    ElseIf TotalMomentsAfter > TotalMomentsBefore Then
                        DoubleBaseDay = If(Day = 6, 0, Day + 1)
                    End If

                End If
            End If

            Return DoubleBaseDay
        End Function

        Private Function GetContainedSplits(ByVal aDailyShiftList As DailyShiftList, ByVal DoubleBaseDay As Integer, ByVal aSplit As ContainedSplit) As List(Of ContainedSplit)
            'This functions returns the list of contained splits of the shift spanning the given split

            Dim iContainingSplit As Integer
            Dim ContainedSplits As List(Of ContainedSplit)

            iContainingSplit = aDailyShiftList.Days(DoubleBaseDay).ShiftSpanning(aSplit.StartTime, aSplit.EndTime)
            If iContainingSplit = -1 Then
                ' With no spanning shift, the split stands alone as a one-item list.
                ContainedSplits = New List(Of modAPIAwardDailyShiftv2_0.ContainedSplit)({aSplit})
            Else
                ContainedSplits = aDailyShiftList.Days(DoubleBaseDay)(iContainingSplit).ContainedSplits
            End If

            Return ContainedSplits

        End Function

    End Class

End Module
End Namespace
