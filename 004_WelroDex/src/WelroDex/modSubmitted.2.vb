' Builds work shifts from a staff row's paid splits and then rewrites those splits for public
' holidays, overtime, role penalty rules and advanced allocation rules. Times are minutes from the
' day's midnight, and a neighbouring day's time is moved into the current day's frame by
' subtracting or adding 1440. Splits may join into one shift when the gap between them is within
' `_comodFiles.GarviDex.SplitBreakDifferential`, and this can cross midnight in either direction.
' The Apply routines change `Submitted.Rows(RowIdx)` in place. Overtime is marked by carrying a
' running minute total across the days of each window and marking the minutes past its threshold.
Imports System.Data.SqlClient
Imports SolriNia
Imports ObsaTo
Imports Renci.SshNet
Imports System.Math

Namespace WelroDex
Partial Public Module modSubmitted

    ''' <summary>
    ''' Groups one day's splits into shifts. Splits join the same shift while each gap is at most
    ''' `SplitBreakDifferential`. The first shift may also take in trailing splits from PrevDay, and
    ''' the last shift may give up trailing splits that lead into NextDay's first split. An empty
    ''' CurrentDay returns an empty list, even if PrevDay or NextDay has splits.
    ''' </summary>
    Public Function GetShiftDetailsFromSplitDetails(ByVal CurrentDay As List(Of clSubmitted.clPaidSplit), ByVal PrevDay As List(Of clSubmitted.clPaidSplit), ByVal NextDay As List(Of clSubmitted.clPaidSplit)) As ShiftList
        Dim Shifts As New ShiftList
        ' Set only when previous-day splits were pulled into the first shift. It later stops that
        ' single shift from losing splits to the next day.
        Dim boolJoinedPrevDay As Boolean = False

        If CurrentDay.Count > 0 Then
            ' The first shift is seeded from the first split. Both the previous-day join and the
            ' grouping loop below extend this shift.
            Shifts.Add(New clShiftStruct(CurrentDay(0)))

            Dim intShift As Integer
            Dim intSplit As Integer

            '//Join the last splits of the previous day when the break is short enough
            If PrevDay IsNot Nothing AndAlso PrevDay.Count > 0 AndAlso CurrentDay(0).Span.StartTime - (PrevDay(PrevDay.Count - 1).Span.EndTime - 1440) <= _comodFiles.GarviDex.SplitBreakDifferential Then
                boolJoinedPrevDay = True
                ' The shift start becomes negative here. A start hour below zero is how
                ' ApplyPublicHolidaySplits detects a shift that began the day before.
                Shifts(0).EntireShift.StartTime = PrevDay(PrevDay.Count - 1).Span.StartTime - 1440
                With PrevDay(PrevDay.Count - 1)
                    ' The copied split keeps the original's role, department, allowance, OT, PH
                    ' and optAllow values, with its span shifted back one day.
                    Shifts(0).AddMinutes(New clSubmitted.clPaidSplit(.Span - 1440, .RoleType, .Department, .AllowanceName, .IsOT, .IsPH, .optAllow), True)
                End With

                ' Walks the previous day's splits backwards from its last one. Each step adds the
                ' split before while the gap to it stays within the differential, and stops at the
                ' first larger gap.
                For idxX As Integer = PrevDay.Count - 1 To 1 Step -1
                    If PrevDay(idxX).Span.StartTime - PrevDay(idxX - 1).Span.EndTime > _comodFiles.GarviDex.SplitBreakDifferential Then
                        Exit For
                    End If

                    ' Each earlier split moves the shift start further back, so the start always
                    ' matches the earliest joined split.
                    Shifts(0).EntireShift.StartTime = PrevDay(idxX - 1).Span.StartTime - 1440
                    With PrevDay(idxX - 1)
                        Shifts(0).AddMinutes(New clSubmitted.clPaidSplit(.Span - 1440, .RoleType, .Department, .AllowanceName, .IsOT, .IsPH, .optAllow), True)
                    End With
                Next
            End If

            '//Group the splits of the current day into shifts
            intShift = 0
            ' intSplit always points at the first split not yet placed. intShift is the shift
            ' currently being extended.
            intSplit = 0
            Do While intSplit < CurrentDay.Count
                If intSplit > 0 Then
                    intShift += 1
                    ' Any split reached here is more than the differential after the previous one,
                    ' so it opens a new shift. Index 0 already opened Shifts(0) above.
                    Shifts.Add(New clShiftStruct(CurrentDay(intSplit)))
                End If

                intSplit += 1
                ' For example, with a differential of 60, splits 540-720, 750-1020 and 1200-1320
                ' give gaps of 30 and 180. That produces two shifts: 540-1020 and 1200-1320.
                Do While intSplit < CurrentDay.Count AndAlso CurrentDay(intSplit).Span.StartTime - CurrentDay(intSplit - 1).Span.EndTime <= _comodFiles.GarviDex.SplitBreakDifferential
                    Shifts(intShift).EntireShift.EndTime = CurrentDay(intSplit).Span.EndTime
                    Shifts(intShift).AddMinutes(CurrentDay(intSplit), False)
                    intSplit += 1
                Loop
            Loop

            '//Remove the splits that belong to the next day's shift
            If Shifts.Count <> 1 OrElse Not boolJoinedPrevDay Then
                ' The trimming only runs when both neighbouring days were supplied and the next
                ' day has splits.
                If PrevDay IsNot Nothing AndAlso NextDay IsNot Nothing AndAlso NextDay.Count > 0 Then
                    With Shifts(Shifts.Count - 1)
                        ' Only applies when the last split ends within the differential of
                        ' business-hours end, meaning the shift could run on into the next day.
                        If _comodFiles.GarviDex.BusinessHours.Span.EndTime - .ContainedSplits(.ContainedSplits.Count - 1).Span.EndTime <= _comodFiles.GarviDex.SplitBreakDifferential Then
                            ' Gap between the last split and the next day's first split, in this
                            ' day's frame. A next-day start of 30 after an end of 1410 gives 30 +
                            ' 1440 - 1410 = 60.
                            Dim intGap As Integer = NextDay(0).Span.StartTime + 1440 - .ContainedSplits(.ContainedSplits.Count - 1).Span.EndTime

                            ' Removes trailing splits one by one while they chain into the next
                            ' day. Before each removal, intGap becomes the gap between the split
                            ' being removed and the one before it. A gap above the differential
                            ' ends the loop after that removal.
                            Do While intGap <= _comodFiles.GarviDex.SplitBreakDifferential
                                ' With fewer than two splits left, the gap is forced to 0. The
                                ' loop then removes the last split, and the empty-shift check
                                ' drops the shift.
                                intGap = If(.ContainedSplits.Count < 2, 0, .ContainedSplits(.ContainedSplits.Count - 1).Span.StartTime - .ContainedSplits(.ContainedSplits.Count - 2).Span.EndTime)
                                .ContainedSplits.RemoveAt(.ContainedSplits.Count - 1)

                                ' A shift left with no splits is removed entirely rather than left
                                ' empty.
                                If .ContainedSplits.Count = 0 Then
                                    Shifts.RemoveAt(Shifts.Count - 1)
                                    Exit Do
                                End If
                            Loop
                        End If
                    End With
                End If
            End If
        End If

        Return Shifts

    End Function

    ''' <summary>
    ''' Puts every split of the day into one shift. The start is taken from the first split, and the
    ''' end is the latest end seen. An empty day gives an empty list.
    ''' </summary>
    Public Function GetShiftDetailsFromEntireDay(ByVal CurrentDay As List(Of clSubmitted.clPaidSplit)) As ShiftList
        Dim Shifts As New ShiftList

        If CurrentDay.Count > 0 Then
            Shifts.Add(New clShiftStruct(CurrentDay(0)))

            For idxX As Integer = 1 To CurrentDay.Count - 1
                ' The end only ever grows, so splits out of time order cannot shrink the shift.
                If CurrentDay(idxX).Span.EndTime > Shifts(0).EntireShift.EndTime Then
                    Shifts(0).EntireShift.EndTime = CurrentDay(idxX).Span.EndTime
                End If

                ' Every split after the first is added, including ones that overlap or have gaps.
                Shifts(0).AddMinutes(CurrentDay(idxX), False)
            Next
        End If

        Return Shifts

    End Function

    ''' <summary>
    ''' Cuts paid splits at the public-holiday parts in DayParts, using SplitShiftIntoPH. It covers
    ''' 14 days, or 7 when boolOneWeek is set. With boolWrap it checks three frames per day:
    ''' previous day's parts at -1440, the day's own parts, and next day's parts at +1440. Without
    ''' it, only the day's own parts are used. The own-day parts are first trimmed or extended
    ''' around midnight according to the wrap flags.
    ''' </summary>
    Private Sub ApplyPublicHolidaySplits(ByRef Submitted As clSubmitted, ByVal Shifts As DailyShiftList, ByVal PeriodStart As DateTime, ByVal RowIdx As Integer, ByVal DayParts As List(Of List(Of clPeriod)), ByVal boolWrap As Boolean, ByVal arrWrapDays As Boolean(), ByVal boolKeepWrap As Boolean, ByVal boolNoTrim As Boolean, ByVal PrevDayParts As List(Of clPeriod), ByVal boolOneWeek As Boolean)

        ' intPass - 1 gives the minute offset below: pass 0 is -1440, pass 1 is 0 and pass 2 is
        ' +1440.
        For intPass As Integer = 0 To 2
            If Not boolWrap Then
                ' Without wrapping the loop jumps straight to pass 1, and the check at the end of
                ' the pass leaves after it.
                intPass = 1
            End If

            ' The last day index is 13 for a fortnight and 6 for one week.
            For intDay As Integer = 0 To If(Not boolOneWeek, 13, 6)
                Dim Parts As New List(Of clPeriod)

                Select Case intPass
                    ' Previous-day parts. Day 0 uses PrevDayParts because DayParts starts at the
                    ' period's first day.
                    Case 0
                        If intDay = 0 Then
                            Parts = PrevDayParts
                        Else
                            Parts = DayParts(intDay - 1)
                        End If

                    ' Parts refers to DayParts(intDay) itself, not a copy. The trims and removals
                    ' below change the caller's list, and pass 2 reads the changed lists.
                    Case 1
                        Parts = DayParts(intDay)

                        ' A negative start hour means this day's first shift was joined to splits
                        ' from the previous day.
                        If Shifts.Days(intDay).Count > 0 AndAlso Shifts.Days(intDay)(0).EntireShift.StartTime.Hour < 0 Then
                            Dim PrevParts As List(Of clPeriod)
                            If intDay = 0 Then
                                PrevParts = PrevDayParts
                            Else
                                PrevParts = DayParts(intDay - 1)
                            End If

                            ' Checks whether the previous day's holiday reaches midnight, which
                            ' decides whether the overnight shift continues a holiday.
                            Dim boolPrevCoversMidnight As Boolean = False
                            For idxPrev As Integer = 0 To PrevParts.Count - 1
                                If PrevParts(idxPrev).Contains(New clTime(24, 0), True) Then
                                    boolPrevCoversMidnight = True
                                    Exit For
                                End If
                            Next

                            If boolPrevCoversMidnight Then
                                ' When wrapping is off or kept, today's parts that reach 24:00 are
                                ' set to end where the overnight shift ends.
                                If Not boolWrap OrElse boolKeepWrap Then
                                    For idxPart As Integer = 0 To Parts.Count - 1
                                        If Parts(idxPart).Contains(New clTime(24, 0), True) Then
                                            Parts(idxPart).EndTime = Shifts.Days(intDay)(0).EntireShift.EndTime
                                        End If
                                    Next
                                End If
                            ElseIf Not boolNoTrim AndAlso (Not boolWrap OrElse arrWrapDays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, intDay) Mod 7)) Then
                                ' Otherwise parts are moved to start no earlier than the end of
                                ' the overnight shift. That keeps the overnight shift's time out
                                ' of this day's holiday parts. The wrap-day array is only read
                                ' when boolWrap is set, because of OrElse, and is indexed by
                                ' Monday-based weekday.
                                For idxPart As Integer = 0 To Parts.Count - 1
                                    If Parts(idxPart).StartTime < Shifts.Days(intDay)(0).EntireShift.EndTime Then
                                        Parts(idxPart).StartTime = Shifts.Days(intDay)(0).EntireShift.EndTime
                                    End If
                                Next
                            End If
                        ElseIf Not boolWrap OrElse arrWrapDays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, intDay) Mod 7) Then
                            ' Walks backwards because parts are removed while iterating.
                            For idxPart As Integer = Parts.Count - 1 To 0 Step -1
                                ' With no overnight shift at the start, parts starting at or after
                                ' midnight are dropped. Next-day holiday time then comes only from
                                ' pass 2.
                                If Parts(idxPart).StartTime >= New clTime(24, 0) Then
                                    Parts.RemoveAt(idxPart)
                                End If
                            Next
                        End If

                        ' Without wrapping, or with wrap kept, a part that reaches midnight is
                        ' stretched to 48:00. The holiday then runs through the whole of the next
                        ' day in this day's frame.
                        If Not boolWrap OrElse boolKeepWrap Then
                            For idxPart As Integer = 0 To Parts.Count - 1
                                If Parts(idxPart).Contains(New clTime(24, 0), True) Then
                                    Parts(idxPart).EndTime = New clTime(48, 0)
                                End If
                            Next
                        End If

                    Case Else
                        ' The last day's next-day parts come from the day after the period, looked
                        ' up fresh with GetDaysParts.
                        If intDay = If(Not boolOneWeek, 13, 6) Then
                            Parts = _comodMain.GetDaysParts(PeriodStart.AddDays(If(Not boolOneWeek, 14, 7)), _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                        Else
                            Parts = DayParts(intDay + 1)
                        End If
                End Select

                For idxPart As Integer = 0 To Parts.Count - 1
                    ' Shifts the part into the current day's frame. For example, a next-day part
                    ' of 0-360 becomes 1440-1800 in pass 2.
                    Dim Period As clPeriod = Parts(idxPart) + (intPass - 1) * 1440

                    ' Splits are walked from the last one, so the lower indices still to visit
                    ' stay valid if SplitShiftIntoPH adds splits.
                    For idxSplit As Integer = Submitted.Rows(RowIdx).Days(intDay).PaidSplits.Count - 1 To 0 Step -1
                        With Submitted.Rows(RowIdx).Days(intDay).PaidSplits(idxSplit)
                            Dim intOverlap As Integer = .Span.OverlapMinutes(Period)
                            If intOverlap > 0 Then
                                ' The cut starts at the later of the split start and the part
                                ' start, which is where the overlap begins. A split of 1200-1560
                                ' against a part of 1440-1800 overlaps 120 minutes from 1440.
                                If .Span.StartTime <= Period.StartTime Then
                                    Submitted.Rows(RowIdx).Days(intDay).SplitShiftIntoPH(idxSplit, Period.StartTime, intOverlap)
                                Else
                                    Submitted.Rows(RowIdx).Days(intDay).SplitShiftIntoPH(idxSplit, .Span.StartTime, intOverlap)
                                End If
                            End If
                        End With
                    Next
                Next
            Next

            ' Leaves after the single pass 1 when wrapping is off.
            If Not boolWrap Then
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Cuts each day's paid splits at every part of the previous, current and next day, shifted to
    ''' -1440, 0 and +1440 respectively. Parts are applied as given, with no midnight trimming or
    ''' wrap checks.
    ''' </summary>
    Private Sub ApplyPeriodSplitsByDay(ByRef Submitted As clSubmitted, ByVal Shifts As DailyShiftList, ByVal PeriodStart As DateTime, ByVal RowIdx As Integer, ByVal DayParts As List(Of List(Of clPeriod)), ByVal boolWrap As Boolean, ByVal arrWrapDays As Boolean(), ByVal boolKeepWrap As Boolean, ByVal boolNoTrim As Boolean, ByVal PrevDayParts As List(Of clPeriod), ByVal boolOneWeek As Boolean)

        For intDay As Integer = 0 To If(Not boolOneWeek, 13, 6)
            Dim Periods As New List(Of clPeriod)

            '//Previous day's parts
            If intDay = 0 Then
                ' Day 0 takes its previous-day parts from PrevDayParts; later days use the prior
                ' DayParts entry.
                For idxPart As Integer = 0 To PrevDayParts.Count - 1
                    Periods.Add(PrevDayParts(idxPart) - 1440)
                Next
            Else
                For idxPart As Integer = 0 To DayParts(intDay - 1).Count - 1
                    Periods.Add(DayParts(intDay - 1)(idxPart) - 1440)
                Next
            End If

            '//Current day's parts
            For idxPart As Integer = 0 To DayParts(intDay).Count - 1
                ' Current-day parts are used without an offset.
                Periods.Add(DayParts(intDay)(idxPart))
            Next

            '//Next day's parts
            If intDay = If(Not boolOneWeek, 13, 6) Then
                ' The final day's next-day parts are looked up for the first day after the 14- or
                ' 7-day period.
                Dim NextParts As List(Of clPeriod) = _comodMain.GetDaysParts(PeriodStart.AddDays(If(Not boolOneWeek, 14, 7)), _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                For idxPart As Integer = 0 To NextParts.Count - 1
                    Periods.Add(NextParts(idxPart) + 1440)
                Next
            Else
                For idxPart As Integer = 0 To DayParts(intDay + 1).Count - 1
                    Periods.Add(DayParts(intDay + 1)(idxPart) + 1440)
                Next
            End If

            ' Every combined period is tried against every split. A split overlapping several
            ' periods is cut once for each.
            For idxPeriod As Integer = 0 To Periods.Count - 1
                ' Walks from the last split, as in ApplyPublicHolidaySplits, so lower indices
                ' still to visit stay valid if splits are added.
                For idxSplit As Integer = Submitted.Rows(RowIdx).Days(intDay).PaidSplits.Count - 1 To 0 Step -1
                    With Submitted.Rows(RowIdx).Days(intDay).PaidSplits(idxSplit)
                        Dim intOverlap As Integer = .Span.OverlapMinutes(Periods(idxPeriod))
                        If intOverlap > 0 Then
                            If .Span.StartTime <= Periods(idxPeriod).StartTime Then
                                Submitted.Rows(RowIdx).Days(intDay).SplitShiftIntoPH(idxSplit, Periods(idxPeriod).StartTime, intOverlap)
                            Else
                                Submitted.Rows(RowIdx).Days(intDay).SplitShiftIntoPH(idxSplit, .Span.StartTime, intOverlap)
                            End If
                        End If
                    End With
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Marks one day's overtime against a running total for the window. It marks every split once
    ''' the total has already reached the threshold, or only the minutes past the threshold when
    ''' this day crosses it. The day's minutes are added to intRunningMinutes, which the caller
    ''' carries to the next day.
    ''' </summary>
    Private Sub MarkDayOvertime(ByRef Submitted As clSubmitted, ByVal RowIdx As Integer, ByVal DayIdx As Integer, ByVal RoleNames As List(Of String), ByVal intThreshold As Integer, ByRef intRunningMinutes As Integer)

        With Submitted.Rows(RowIdx).Days(DayIdx)
            ' Only minutes of roles in RoleNames count toward the window. The total is read before
            ' any marking, so it is the same whether or not splits end up as OT.
            Dim intDayMinutes As Integer = .TotalMinutes(RoleNames, False)

            ' For example, with threshold 2280 and a running total of 2300, the whole day becomes
            ' OT.
            If intRunningMinutes >= intThreshold Then
                .MarkAllSplitsOT(True, modEnums.enmBreakdownFlag.ALL_SPLITS, False, False)
            ElseIf intRunningMinutes + intDayMinutes > intThreshold Then
                ' For example, threshold 2280, running 2100 and a 480-minute day give 2580 - 2280
                ' = 300 minutes, the last 300 of the day, marked OT.
                .MarkLastMinutesOT(intRunningMinutes + intDayMinutes - intThreshold, RoleNames, modEnums.enmBreakdownFlag.ALL_SPLITS, -9999)
            End If

            ' Added even when the day was fully or partly marked, so later days see the true
            ' cumulative total.
            intRunningMinutes += intDayMinutes
        End With

    End Sub

    ''' <summary>
    ''' Applies the group's overtime windows in order: weekly, then fortnightly, then at most one of
    ''' two-, four- or eight-weekly. Weekly and fortnightly both run if configured. The first
    ''' multi-week window that is enabled ends the method, so the later ones are skipped.
    ''' </summary>
    Private Sub ApplyOvertimeRules(ByVal StaffEntry As clStaff.Entry, ByRef Submitted As clSubmitted, ByVal RowIdx As Integer, ByVal PayGroup As clGroups.clPayGroup, ByVal Group As clGroups.clGroup, ByVal BaseTS As EightFourTwoWeekBaseTS, ByVal Roles As List(Of clGroups.clRole))

        Dim WeeklyRoles As New List(Of String)
        Dim FortnightRoles As New List(Of String)
        Dim TwoWeekRoles As New List(Of String)
        Dim FourWeekRoles As New List(Of String)
        Dim EightWeekRoles As New List(Of String)

        ' Each window counts only roles flagged for it. A role can appear in several lists.
        For idxRole As Integer = 0 To Roles.Count - 1
            With Roles(idxRole)
                If .CountsToOTWeekly Then
                    WeeklyRoles.Add(.Name)
                End If
                If .CountsToOTFN Then
                    FortnightRoles.Add(.Name)
                End If
                If .CountsToOT2Wkly Then
                    TwoWeekRoles.Add(.Name)
                End If
                If .CountsToOT4Wkly Then
                    FourWeekRoles.Add(.Name)
                End If
                If .CountsToOT8Wkly Then
                    EightWeekRoles.Add(.Name)
                End If
            End With
        Next

        ' The earlier timesheets used to seed the multi-week running totals. They stay Nothing
        ' without a BaseTS.
        Dim tsTwoWeek As clSubmitted = Nothing
        Dim tsFourWeek As clSubmitted = Nothing
        Dim tsEightWeek As clSubmitted = Nothing

        If BaseTS IsNot Nothing Then
            With BaseTS
                tsTwoWeek = .TwoWeekTS
                tsFourWeek = .FourWeekTS
                tsEightWeek = .EightWeekTS
            End With
        End If

        '//Weekly overtime
        If Group.OT.AftMinsWk > -1 Then
            ' A threshold of -1 turns weekly overtime off. The value is in minutes.
            Dim intThreshold As Integer = Group.OT.AftMinsWk
            ' Fixed hours replace the threshold only when overrides are allowed and the group does
            ' not use per-employee fixed hours. CInt rounds, so 37.5 hours gives 2250 minutes.
            If Group.OT.AllowOverride AndAlso Not Group.UsesFixedHoursByEmployee() AndAlso StaffEntry.FixedHours > 0 Then
                intThreshold = CInt(StaffEntry.FixedHours * 60)
            End If
            ' With per-employee fixed hours, the employee's own overtime hours are used instead.
            ' The two conditions differ on UsesFixedHoursByEmployee, so at most one of the two
            ' overrides applies.
            If Group.OT.AllowOverride AndAlso Group.UsesFixedHoursByEmployee() AndAlso StaffEntry.OverrideOvertimeHours > 0 Then
                intThreshold = CInt(StaffEntry.OverrideOvertimeHours * 60)
            End If

            ' A non-zero start day shifts the weekly window so it begins on that day, using the
            ' two-week timesheet as the earlier period.
            If Group.OT.CalcOTFromDayIndex > 0 Then
                ApplyOvertimeFromDayIndex(Submitted, RowIdx, Group, tsTwoWeek, WeeklyRoles, intThreshold)
            Else
                ' Each week keeps its own running total, reset to 0. Days 0-6 and 7-13 are counted
                ' separately.
                For intWeek As Integer = 0 To 1
                    ' Week two uses AftMinsWk2 when set. That replaces any employee override used
                    ' for week one.
                    If intWeek = 1 AndAlso Group.OT.AftMinsWk2 > -1 Then
                        intThreshold = Group.OT.AftMinsWk2
                    End If

                    ' Reset per week, so week one's minutes never count toward week two.
                    Dim intRunning As Integer = 0
                    For intDay As Integer = 0 To 6
                        MarkDayOvertime(Submitted, RowIdx, intWeek * 7 + intDay, WeeklyRoles, intThreshold, intRunning)
                    Next
                Next
            End If
        End If

        '//Fortnightly overtime
        If Group.OT.AftMinsFN > -1 Then
            ' The fortnightly threshold takes the same employee overrides as the weekly one.
            Dim intThreshold As Integer = Group.OT.AftMinsFN
            If Group.OT.AllowOverride AndAlso Not Group.UsesFixedHoursByEmployee() AndAlso StaffEntry.FixedHours > 0 Then
                intThreshold = CInt(StaffEntry.FixedHours * 60)
            End If
            If Group.OT.AllowOverride AndAlso Group.UsesFixedHoursByEmployee() AndAlso StaffEntry.OverrideOvertimeHours > 0 Then
                intThreshold = CInt(StaffEntry.OverrideOvertimeHours * 60)
            End If

            ' One running total over all 14 days.
            Dim intRunning As Integer = 0
            For intDay As Integer = 0 To 13
                MarkDayOvertime(Submitted, RowIdx, intDay, FortnightRoles, intThreshold, intRunning)
            Next
        End If

        '//Two weekly overtime
        If PayGroup.UseTwoWkOT AndAlso Group.OT.AftMins2Wk <> -1 Then
            ' Only applies when the pay group enables two-weekly overtime and the group's
            ' threshold is not -1.
            Dim intThreshold As Integer = Group.OT.AftMins2Wk
            If Group.OT.AllowOverride AndAlso Not Group.UsesFixedHoursByEmployee() AndAlso StaffEntry.FixedHours > 0 Then
                intThreshold = CInt(StaffEntry.FixedHours * 60)
            End If
            If Group.OT.AllowOverride AndAlso Group.UsesFixedHoursByEmployee() AndAlso StaffEntry.OverrideOvertimeHours > 0 Then
                intThreshold = CInt(StaffEntry.OverrideOvertimeHours * 60)
            End If

            ' With a base timesheet, the staff member's 14 days from the earlier two-week
            ' timesheet seed the total. A staff code not found there leaves it at 0.
            Dim intRunning As Integer = 0
            If BaseTS IsNot Nothing Then
                ' The earlier timesheet's row is found by staff code, not by RowIdx, because the
                ' row order can differ.
                Dim intPrevRow As Integer = tsTwoWeek.Rows.IndexOf(Submitted.Rows(RowIdx).StaffCode)
                If intPrevRow <> -1 Then
                    For intDay As Integer = 0 To 13
                        With tsTwoWeek.Rows(intPrevRow).Days(intDay)
                            intRunning += .TotalMinutes(TwoWeekRoles, False)
                        End With
                    Next
                End If
            End If

            ' The current 14 days are marked against a total that already includes the earlier
            ' period's minutes.
            For intDay As Integer = 0 To 13
                MarkDayOvertime(Submitted, RowIdx, intDay, TwoWeekRoles, intThreshold, intRunning)
            Next

            ' Ends the method, so four- and eight-weekly overtime are not applied once two-weekly
            ' overtime has run.
            Exit Sub
        End If

        '//Four weekly overtime
        If PayGroup.UseFourWkOT AndAlso Group.OT.AftMins4Wk <> -1 Then
            ' The four-weekly threshold only applies when two-weekly overtime did not run.
            Dim intThreshold As Integer = Group.OT.AftMins4Wk
            If Group.OT.AllowOverride AndAlso Not Group.UsesFixedHoursByEmployee() AndAlso StaffEntry.FixedHours > 0 Then
                intThreshold = CInt(StaffEntry.FixedHours * 60)
            End If
            If Group.OT.AllowOverride AndAlso Group.UsesFixedHoursByEmployee() AndAlso StaffEntry.OverrideOvertimeHours > 0 Then
                intThreshold = CInt(StaffEntry.OverrideOvertimeHours * 60)
            End If

            ' Seeded from the four-week base timesheet's 14 days. For example, a 9120 threshold
            ' with 4800 minutes carried in leaves 4320 minutes before OT starts in this period.
            Dim intRunning As Integer = 0
            If BaseTS IsNot Nothing Then
                Dim intPrevRow As Integer = tsFourWeek.Rows.IndexOf(Submitted.Rows(RowIdx).StaffCode)
                If intPrevRow <> -1 Then
                    For intDay As Integer = 0 To 13
                        With tsFourWeek.Rows(intPrevRow).Days(intDay)
                            intRunning += .TotalMinutes(FourWeekRoles, False)
                        End With
                    Next
                End If
            End If

            ' Marks the current fortnight on top of the carried total.
            For intDay As Integer = 0 To 13
                MarkDayOvertime(Submitted, RowIdx, intDay, FourWeekRoles, intThreshold, intRunning)
            Next

            ' Skips eight-weekly overtime once four-weekly has run.
            Exit Sub
        End If

        '//Eight weekly overtime
        If PayGroup.UseEightWkOT AndAlso Group.OT.AftMins8Wk <> -1 Then
            ' Reached only when neither two- nor four-weekly overtime was applied.
            Dim intThreshold As Integer = Group.OT.AftMins8Wk
            If Group.OT.AllowOverride AndAlso Not Group.UsesFixedHoursByEmployee() AndAlso StaffEntry.FixedHours > 0 Then
                intThreshold = CInt(StaffEntry.FixedHours * 60)
            End If
            If Group.OT.AllowOverride AndAlso Group.UsesFixedHoursByEmployee() AndAlso StaffEntry.OverrideOvertimeHours > 0 Then
                intThreshold = CInt(StaffEntry.OverrideOvertimeHours * 60)
            End If

            ' Seeded from the eight-week base timesheet's 14 days for the same staff code.
            Dim intRunning As Integer = 0
            If BaseTS IsNot Nothing Then
                Dim intPrevRow As Integer = tsEightWeek.Rows.IndexOf(Submitted.Rows(RowIdx).StaffCode)
                If intPrevRow <> -1 Then
                    For intDay As Integer = 0 To 13
                        With tsEightWeek.Rows(intPrevRow).Days(intDay)
                            intRunning += .TotalMinutes(EightWeekRoles, False)
                        End With
                    Next
                End If
            End If

            ' Marks the current fortnight on top of the carried total.
            For intDay As Integer = 0 To 13
                MarkDayOvertime(Submitted, RowIdx, intDay, EightWeekRoles, intThreshold, intRunning)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Weekly overtime with weeks starting on day D = CalcOTFromDayIndex. Days 0 to D-1 close a
    ''' week that began in PrevTS. Days D to D+6 form one full week. For D = 3, that is PrevTS days
    ''' 10-13 plus current days 0-2, then current days 3-9.
    ''' </summary>
    Private Sub ApplyOvertimeFromDayIndex(ByRef Submitted As clSubmitted, ByVal RowIdx As Integer, ByVal Group As clGroups.clGroup, ByVal PrevTS As clSubmitted, ByVal RoleNames As List(Of String), ByVal intThreshold As Integer)

        ' The running total for the window that started in the earlier timesheet.
        Dim intRunning As Integer = 0

        ' Without PrevTS, or when the staff code is not found in it, the first days are counted
        ' from 0.
        If PrevTS IsNot Nothing Then
            Dim intPrevRow As Integer = PrevTS.Rows.IndexOf(Submitted.Rows(RowIdx).StaffCode)
            If intPrevRow <> -1 Then
                ' The earlier timesheet's days from 7 + CalcOTFromDayIndex onward are carried into
                ' the window that ends before CalcOTFromDayIndex.
                For intDay As Integer = 7 + Group.OT.CalcOTFromDayIndex To 13
                    With PrevTS.Rows(intPrevRow).Days(intDay)
                        intRunning += .TotalMinutes(RoleNames, False)
                    End With
                Next
            End If
        End If

        ' Closes the carried window using the same threshold as the caller.
        For intDay As Integer = 0 To Group.OT.CalcOTFromDayIndex - 1
            MarkDayOvertime(Submitted, RowIdx, intDay, RoleNames, intThreshold, intRunning)
        Next

        ' A new window starts at day D, with AftMinsWk2 as its threshold when set.
        intRunning = 0
        If Group.OT.AftMinsWk2 > -1 Then
            intThreshold = Group.OT.AftMinsWk2
        End If

        ' These two loops share one running total, so D through D+6 is treated as one seven-day
        ' week spanning both halves of the fortnight.
        For intDay As Integer = Group.OT.CalcOTFromDayIndex To 6
            MarkDayOvertime(Submitted, RowIdx, intDay, RoleNames, intThreshold, intRunning)
        Next

        ' Days from D+7 to 13 are not marked here. They match the range the carry loop reads from
        ' a previous timesheet.
        For intDay As Integer = 7 To Group.OT.CalcOTFromDayIndex + 6
            MarkDayOvertime(Submitted, RowIdx, intDay, RoleNames, intThreshold, intRunning)
        Next

    End Sub

    ''' <summary>
    ''' For each of the 14 days, moves aside the OT splits of roles whose InOT is 0. They are cloned
    ''' into OTSplits and removed from the day. The day's remaining OT splits with a known role then
    ''' run through ProcessDayInTwoPasses, using either the role's OT rules or its normal rules.
    ''' </summary>
    Private Sub ApplyRolePenaltyRules(ByVal PeriodInfo As PeriodGroup, ByVal PeriodStart As DateTime, ByVal Shifts As DailyShiftList, ByRef Submitted As clSubmitted, ByVal RowIdx As Integer, ByVal DayParts As List(Of List(Of clPeriod)), ByVal PayGroup As clGroups.clPayGroup, ByVal Group As clGroups.clGroup, ByVal Roles As List(Of clGroups.clRole), ByRef OTSplits As List(Of clSubmitted.clPaidSplit)(), ByVal boolSetting As Boolean, ByVal Award As ObsaTo.Core.CustomisedAward)

        ' Penalties wrap past midnight only when the pay group does not keep them on the same day
        ' and business hours include midnight.
        Dim boolWrapPenalties As Boolean = Not PayGroup.KeepWrappedPenaltiesOnSameDay AndAlso _comodMain.BusinessHoursIncludeMidnight(_comodFiles.GarviDex)

        For intDay As Integer = 0 To 13
            ' Each day's list is replaced, so the caller's array must already hold 14 slots.
            OTSplits(intDay) = New List(Of clSubmitted.clPaidSplit)

            '//Move aside the overtime splits of roles that are not processed in overtime
            For idxSplit As Integer = Submitted.Rows(RowIdx).Days(intDay).PaidSplits.Count - 1 To 0 Step -1
                ' Walks backwards because matching splits are removed from PaidSplits.
                With Submitted.Rows(RowIdx).Days(intDay).PaidSplits(idxSplit)
                    ' Only overtime splits that carry a role are considered.
                    If .IsOT AndAlso .RoleType <> "" Then
                        Dim intRole As Integer = PayGroup.IndexOfRole(.RoleType, Group.Name)
                        ' A role the pay group does not know for this group is cleared, so the
                        ' split is treated as having no role.
                        If intRole = -1 Then
                            .RoleType = ""
                        ElseIf PayGroup.Roles(intRole).ApplicGroups.Contains(Group.Name) AndAlso PayGroup.Roles(intRole).InOT = 0 Then
                            ' The clone keeps the set-aside split separate from the one removed
                            ' from the day.
                            OTSplits(intDay).Add(_comodMain.Clone(Of clSubmitted.clPaidSplit)(Submitted.Rows(RowIdx).Days(intDay).PaidSplits(idxSplit)))
                            Submitted.Rows(RowIdx).Days(intDay).PaidSplits.RemoveAt(idxSplit)
                        End If
                    End If
                End With
            Next

            '//Apply the role rules to the remaining overtime splits
            For idxSplit As Integer = 0 To Submitted.Rows(RowIdx).Days(intDay).PaidSplits.Count - 1
                ' Runs over the splits that are still left after the set-aside pass.
                With Submitted.Rows(RowIdx).Days(intDay).PaidSplits(idxSplit)
                    ' Roles unknown to the pay group are cleared here too, in case a split was not
                    ' seen by the first loop.
                    If .IsOT AndAlso .RoleType <> "" Then
                        Dim intRole As Integer = PayGroup.IndexOfRole(.RoleType, Group.Name)
                        If intRole = -1 Then
                            .RoleType = ""
                        ElseIf PayGroup.Roles(intRole).ApplicGroups.Contains(Group.Name) Then
                            ' InOT decides which rule set runs. Any other value leaves the split
                            ' unchanged.
                            Select Case PayGroup.Roles(intRole).InOT
                                Case modEnums.enmRoleOTOptions.USE_RULES, modEnums.enmRoleOTOptions.USE_RULES_AND_PROCESS_NORMAL_OT_RULES
                                    ' Uses the role's OT rules and OT public-holiday rules for
                                    ' this single split, given by idxSplit.
                                    ProcessDayInTwoPasses(PeriodInfo, PeriodStart, DayParts, boolWrapPenalties, PayGroup.KeepWrapOnDayIndex, PayGroup.KeepWrapOnPubHols, PayGroup.UseMajorityDayForPenalties, PayGroup.WhenThereIsNoMajorityUseNextDay, PayGroup.MajorityNextDayOnDayIndex, PayGroup.ApplyWrapRulesToOT, False, Shifts, Roles, True, Submitted, RowIdx, intDay, PayGroup.Roles(intRole).OTRules, PayGroup.Roles(intRole).OTPHRules, PayGroup.Roles(intRole).UseOTPHRules, boolSetting, Award, idxSplit, True, False, False, False)

                                Case modEnums.enmRoleOTOptions.USE_SAME_RULES_AS_WHEN_NOT_IN_OT
                                    ' Uses the role's ordinary rules and public-holiday rules, the
                                    ' same ones applied outside overtime.
                                    ProcessDayInTwoPasses(PeriodInfo, PeriodStart, DayParts, boolWrapPenalties, PayGroup.KeepWrapOnDayIndex, PayGroup.KeepWrapOnPubHols, PayGroup.UseMajorityDayForPenalties, PayGroup.WhenThereIsNoMajorityUseNextDay, PayGroup.MajorityNextDayOnDayIndex, PayGroup.ApplyWrapRulesToOT, False, Shifts, Roles, True, Submitted, RowIdx, intDay, PayGroup.Roles(intRole).Rules, PayGroup.Roles(intRole).PHRules, PayGroup.Roles(intRole).UsePHRules, boolSetting, Award, idxSplit, True, False, False, False)
                            End Select
                        End If
                    End If
                End With
            Next
        Next

    End Sub

    ''' <summary>
    ''' Runs the advanced allocation's rules and public-holiday rules over each of the 14 days
    ''' through ProcessDayInTwoPasses. The split index is -1 rather than one split, and the wrap and
    ''' majority settings are read from PayGroup.
    ''' </summary>
    Private Sub ApplyAdvancedAllocRules(ByVal PeriodInfo As PeriodGroup, ByVal PayGroup As clGroups.clPayGroup, ByVal PeriodStart As DateTime, ByRef Submitted As clSubmitted, ByVal RowIdx As Integer, ByVal AdvAlloc As clGroups.clAdvancedAlloc, ByVal PrevTS As clSubmitted, ByVal Roles As List(Of clGroups.clRole), ByVal boolWrapPenalties As Boolean, ByVal arrKeepWrapDays As Boolean(), ByVal boolKeepWrapOnPubHols As Boolean, ByVal boolUseMajorityDay As Boolean, ByVal boolNoMajorityUseNextDay As Boolean, ByVal arrMajorityNextDay As Boolean(), ByVal Shifts As DailyShiftList, ByVal DayParts As List(Of List(Of clPeriod)), ByVal boolSetting As Boolean, ByVal Award As ObsaTo.Core.CustomisedAward)

        For intDay As Integer = 0 To 13
            ProcessDayInTwoPasses(PeriodInfo, PeriodStart, DayParts, boolWrapPenalties, PayGroup.KeepWrapOnDayIndex, PayGroup.KeepWrapOnPubHols, PayGroup.UseMajorityDayForPenalties, PayGroup.WhenThereIsNoMajorityUseNextDay, PayGroup.MajorityNextDayOnDayIndex, PayGroup.ApplyWrapRulesToOT, False, Shifts, Roles, False, Submitted, RowIdx, intDay, AdvAlloc.Rules, AdvAlloc.PHRules, AdvAlloc.UsePHRules, boolSetting, Award, -1, False, False, False, True)
        Next

    End Sub

    ''' <summary>
    ''' Picks the day a midnight-crossing shift's penalties belong to. It stays on DayIdx unless
    ''' majority rules move it to the next day, wrapping day 6 to 0. The shift's splits are measured
    ''' either side of 24:00.
    ''' </summary>
    Private Function ComputeWrapDayIndex(ByVal DayIdx As Integer, ByVal boolKeepOnSameDay As Boolean, ByVal boolUseMajority As Boolean, ByVal boolNoMajorityUseNextDay As Boolean, ByVal arrMajorityNextDay As Boolean(), ByVal Splits As List(Of clRoster.clSplit)) As Integer
        Dim intDayIdx As Integer = DayIdx

        ' Keeping penalties on the same day, or not using majority, always returns DayIdx.
        If Not boolKeepOnSameDay Then
            If boolUseMajority Then
                Dim intMinsBefore As Integer = 0
                Dim intMinsAfter As Integer = 0

                ' Sums each split's minutes either side of midnight. For example, 1200-1560 gives
                ' 240 before and 120 after.
                For idxSplit As Integer = 0 To Splits.Count - 1
                    intMinsBefore += Splits(idxSplit).Span.MinutesBefore(New clTime(24, 0))
                    intMinsAfter += Splits(idxSplit).Span.MinutesAfter(New clTime(24, 0))
                Next

                ' A tie, such as 1320-1560 with 120 minutes on each side, moves to the next day
                ' only when both the no-majority setting and that weekday's flag allow it. A shift
                ' wholly before midnight has 0 after and never counts as a tie.
                If intMinsAfter > 0 AndAlso intMinsBefore = intMinsAfter AndAlso boolNoMajorityUseNextDay Then
                    If arrMajorityNextDay(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, DayIdx) Mod 7) Then
                        ' The weekday flag is read by Monday-based index, while the returned index
                        ' wraps within 0-6.
                        intDayIdx = If(DayIdx = 6, 0, DayIdx + 1)
                    End If
                ElseIf intMinsAfter > intMinsBefore Then
                    ' More minutes after midnight than before moves the shift to the next day.
                    intDayIdx = If(DayIdx = 6, 0, DayIdx + 1)
                End If
            End If
        End If

        ' Without a move, this is still the DayIdx passed in.
        Return intDayIdx

    End Function

    ''' <summary>
    ''' Returns the splits of the day's shift that spans Period. When no shift spans it, returns one
    ''' split made from Period with empty names, so callers always get at least one split.
    ''' </summary>
    Private Function GetSplitsCoveringPeriod(ByVal Shifts As DailyShiftList, ByVal DayIdx As Integer, ByVal Period As clPeriod) As List(Of clRoster.clSplit)
        Dim Splits As New List(Of clRoster.clSplit)

        ' ShiftSpanning returns -1 when no shift of that day spans the period.
        Dim intShift As Integer = Shifts.Days(DayIdx).ShiftSpanning(Period)
        If intShift = -1 Then
            Splits.Add(New clRoster.clSplit(Period, "", "", modEnums.enmSplitEnds.NORMAL, Nothing))
        Else
            ' Splits are added in the shift's own order, which ComputeWrapDayIndex relies on only
            ' for its totals.
            For idxSplit As Integer = 0 To Shifts.Days(DayIdx)(intShift).ContainedSplits.Count - 1
                Splits.Add(Shifts.Days(DayIdx)(intShift).ContainedSplits(idxSplit))
            Next
        End If

        Return Splits

    End Function

End Module
End Namespace
