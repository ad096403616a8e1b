' Decides which paid minutes of a day count as overtime and, when ActuallyDoMarking is set,
' rewrites the day's PaidSplits so those minutes sit in splits flagged IsOT. MarkSplitsOT is the
' entry point. It applies a time-window rule through the Before, After and Between helpers, then a
' starts-after rule, a cap on minutes worked and a cap on unbroken split length, adding up the
' minutes each step finds. The helpers walk PaidSplits from the end and pass each cut to
' SplitShiftIntoOvertime, which inserts the new piece directly after the split it shortens, so
' indices not yet visited stay valid. When the wrap flag is set, times at or past minute 1440
' belong to the following day.
Imports WelroDex.clSubmitted

Namespace WelroDex
Partial Public Class clSubmitted

    Partial Public Class clDay

        ''' <summary>
        ''' Filters splits by their IsPH flag: PH_SPLITS_ONLY keeps only IsPH splits,
        ''' NON_PH_SPLITS_ONLY keeps only the others, and any other flag value keeps every split.
        ''' </summary>
        Private Function ProcessSplitAccordingToPHRule(IsPH As Boolean, SplitsToProcess As modEnums.enmBreakdownFlag) As Boolean
            Dim Process As Boolean
            Select Case SplitsToProcess
                Case modEnums.enmBreakdownFlag.PH_SPLITS_ONLY
                    Process = IsPH
                Case modEnums.enmBreakdownFlag.NON_PH_SPLITS_ONLY
                    Process = Not IsPH
                Case Else
                    Process = True
            End Select
            Return Process
        End Function

        ''' <summary>
        ''' Returns the overtime minutes found by all four rules together; the list is changed only
        ''' when ActuallyDoMarking is true. outMinutesBeforeTrim is written only when MaxMins is not
        ''' -1.
        ''' </summary>
        Public Function MarkSplitsOT(ActuallyDoMarking As Boolean, UseSpan As Boolean, TimeType As modEnums.enmApplicTimeTypes, Span As clPeriod, MaxMins As Integer, shf As modSubmitted.clShiftStruct, RolesToCount As List(Of String), ByRef outMinutesBeforeTrim As Integer, AfterMinutesNoBreak As Integer, UseStartsAfter As Boolean, StartsAfter As clTime, SplitsToProcess As modEnums.enmBreakdownFlag, Split24HrWrapOntoNextDay As Boolean, ProcessNextDayPortionOnly As Boolean, OnlyCountMinutesFromPreviousDay As Boolean, OnlyUpToEndOfShift As Boolean) As Integer
            Dim OTMinutes As Integer = 0

            If UseSpan Then
                Select Case TimeType
                    Case modEnums.enmApplicTimeTypes.ALL_DAY
                        ' For ALL_DAY with OnlyUpToEndOfShift set, the window is the shift's own
                        ' start and end, so paid minutes outside the shift are left alone.
                        If OnlyUpToEndOfShift Then
                            OTMinutes = MarkSplitsOTBetween(ActuallyDoMarking, shf.EntireShift.StartTime, shf.EntireShift.EndTime, SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                        Else
                            OTMinutes = MarkAllSplitsOT(ActuallyDoMarking, SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                        End If
                    Case modEnums.enmApplicTimeTypes.BEFORE
                        OTMinutes = MarkSplitsOTBefore(ActuallyDoMarking, Span.StartTime, SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                    Case modEnums.enmApplicTimeTypes.AFTER
                        OTMinutes = MarkSplitsOTAfter(ActuallyDoMarking, Span.StartTime, SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                    Case modEnums.enmApplicTimeTypes.BETWEEN
                        OTMinutes = MarkSplitsOTBetween(ActuallyDoMarking, Span.StartTime, Span.EndTime, SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                    ' OUTSIDE marks the time after the span's end and then the time before its
                    ' start, leaving the span itself as ordinary time.
                    Case modEnums.enmApplicTimeTypes.OUTSIDE
                        OTMinutes = MarkSplitsOTAfter(ActuallyDoMarking, Span.EndTime, SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                        OTMinutes += MarkSplitsOTBefore(ActuallyDoMarking, Span.StartTime, SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                End Select
            End If

            ' Marks the whole shift when it starts later than StartsAfter.
            If UseStartsAfter Then
                ' A start hour below zero places the start before this day's midnight, so 1440
                ' minutes are added before the comparison. For example, a start of -120 becomes
                ' 1320 (22:00), which is later than a StartsAfter of 21:00.
                If shf.EntireShift.StartTime.Hour < 0 Then
                    If shf.EntireShift.StartTime + 1440 > StartsAfter Then
                        ' When marking, splits that the span rule already flagged are skipped by
                        ' the between pass, so the two totals can be added. In a dry run nothing
                        ' was flagged, so the span total is dropped to avoid counting the same
                        ' minutes twice.
                        OTMinutes = If(ActuallyDoMarking, OTMinutes, 0) + MarkSplitsOTBetween(ActuallyDoMarking, shf.EntireShift.StartTime, shf.EntireShift.EndTime, SplitsToProcess, False, False)
                    End If
                ElseIf shf.EntireShift.StartTime > StartsAfter Then
                    OTMinutes = If(ActuallyDoMarking, OTMinutes, 0) + MarkSplitsOTBetween(ActuallyDoMarking, shf.EntireShift.StartTime, shf.EntireShift.EndTime, SplitsToProcess, False, False)
                End If
            End If

            ' A MaxMins value of -1 turns the daily cap off.
            If MaxMins > -1 Then
                Dim MinsWorked As Integer = 0
                ' With the wrap flag set, minutes are taken from the contained splits on one side
                ' of midnight only: after 1440 for the next-day pass and before 1440 otherwise.
                If Split24HrWrapOntoNextDay Then
                    If ProcessNextDayPortionOnly Then
                        For i As Integer = 0 To shf.ContainedSplits.Count - 1
                            MinsWorked += shf.ContainedSplits(i).Span.MinutesAfter(New clTime(1440))
                        Next
                        ' Minutes already counted as overtime by the earlier rules come off, so
                        ' the cap sees only ordinary time.
                        MinsWorked -= OTMinutes
                    Else
                        For i As Integer = 0 To shf.ContainedSplits.Count - 1
                            MinsWorked += shf.ContainedSplits(i).Span.MinutesBefore(New clTime(1440))
                        Next
                        MinsWorked -= OTMinutes
                    End If
                Else
                    ' Without the wrap flag, the shift's own per-role count is used, or only its
                    ' previous-day minutes when OnlyCountMinutesFromPreviousDay is set.
                    MinsWorked = If(OnlyCountMinutesFromPreviousDay, shf.MinutesFromPreviousDay(RolesToCount), shf(RolesToCount)) - OTMinutes
                End If

                outMinutesBeforeTrim = MinsWorked

                ' Only the excess becomes overtime. For example, with 540 ordinary minutes and
                ' MaxMins 480, 60 minutes are added.
                If MinsWorked > MaxMins Then
                    OTMinutes += (MinsWorked - MaxMins)
                    If ActuallyDoMarking Then
                        ' The loop runs backwards without stopping, so the value that remains is
                        ' the lowest index whose split ends at the shift's end. If no split
                        ' matches, -9999 stays and MarkLastMinutesOT starts from the last split
                        ' instead.
                        Dim WorkBackFromIndex As Integer = -9999
                        For i As Integer = PaidSplits.Count - 1 To 0 Step -1
                            If PaidSplits(i).Span.EndTime = shf.EntireShift.EndTime Then
                                WorkBackFromIndex = i
                            End If
                        Next
                        MarkLastMinutesOT(MinsWorked - MaxMins, RolesToCount, SplitsToProcess, WorkBackFromIndex)
                    End If
                End If
            End If

            ' Each ordinary split longer than AfterMinutesNoBreak has its excess split off at the
            ' end as overtime. For example, with a limit of 300 a 360-minute split loses its last
            ' 60 minutes.
            If AfterMinutesNoBreak > 0 Then
                ' The walk goes backwards so that a piece inserted at i+1 lands on an index
                ' already visited and is not processed again.
                For i As Integer = PaidSplits.Count - 1 To 0 Step -1
                    If Not PaidSplits(i).IsOT Then
                        Dim ExtraMins As Integer = PaidSplits(i).Span.Minutes - AfterMinutesNoBreak
                        If ExtraMins > 0 Then
                            OTMinutes += ExtraMins
                            If ActuallyDoMarking Then
                                SplitShiftIntoOvertime(i, ExtraMins, True)
                            End If
                        End If
                    End If
                Next
            End If

            Return OTMinutes
        End Function

        ''' <summary>
        ''' Counts and optionally marks the part of each eligible ordinary split that lies before
        ''' BeforeTime, always as the leading part of the split.
        ''' </summary>
        Private Function MarkSplitsOTBefore(ActuallyDoMarking As Boolean, BeforeTime As clTime, SplitsToProcess As modEnums.enmBreakdownFlag, Split24HrWrapOntoNextDay As Boolean, ProcessNextDayPortionOnly As Boolean) As Integer
            Dim TotalMins As Integer = 0

            For i As Integer = PaidSplits.Count - 1 To 0 Step -1
                Dim CurSplit As clPaidSplit = PaidSplits(i)
                If Not CurSplit.IsOT Then
                    If ProcessSplitAccordingToPHRule(CurSplit.IsPH, SplitsToProcess) Then
                        ' The next-day handling applies only when both flags are set; with the
                        ' wrap flag alone, the plain comparison against BeforeTime below is used.
                        If Split24HrWrapOntoNextDay AndAlso ProcessNextDayPortionOnly Then
                            ' A split starting at or after midnight lies wholly in the next day,
                            ' so the cut-off is moved forward 1440 minutes before measuring.
                            If IsTimeGreaterOrEqual(PaidSplits(i).Span.StartTime, New clTime(1440)) Then
                                Dim NextDayMins As Integer = GetMinutesBeforeTime(CurSplit.Span, AddMinutesToTime(BeforeTime, 1440))
                                If NextDayMins > 0 Then
                                    TotalMins += NextDayMins
                                    If ActuallyDoMarking Then
                                        SplitShiftIntoOvertime(i, NextDayMins, False)
                                    End If
                                End If
                            ElseIf IsTimeGreaterThan(PaidSplits(i).Span.EndTime, New clTime(1440)) Then
                                ' A split that crosses midnight contributes only its minutes
                                ' between midnight and the shifted cut-off; the cut is placed at
                                ' 1440 rather than at the split's start.
                                Dim OverlapMins As Integer = PaidSplits(i).Span.OverlapMinutes(New clPeriod(New clTime(1440), CType(AddMinutesToTime(BeforeTime, 1440), clTime)))
                                If OverlapMins > 0 Then
                                    TotalMins += OverlapMins
                                    If ActuallyDoMarking Then
                                        SplitShiftIntoOvertime(i, New clTime(1440), OverlapMins)
                                    End If
                                End If
                            End If
                        Else
                            ' Minutes before BeforeTime are always at the start of a split, so the
                            ' split's leading minutes are cut off as overtime.
                            Dim BeforeMins As Integer = GetMinutesBeforeTime(CurSplit.Span, BeforeTime)
                            If BeforeMins > 0 Then
                                TotalMins += BeforeMins
                                If ActuallyDoMarking Then
                                    SplitShiftIntoOvertime(i, BeforeMins, False)
                                End If
                            End If
                        End If
                    End If
                End If
                CurSplit = Nothing
            Next

            Return TotalMins
        End Function

        ''' <summary>
        ''' Counts and optionally marks the part of each eligible ordinary split that lies after
        ''' AfterTime, starting the cut at AfterTime or at its next-day equivalent.
        ''' </summary>
        Private Function MarkSplitsOTAfter(ActuallyDoMarking As Boolean, AfterTime As clTime, SplitsToProcess As modEnums.enmBreakdownFlag, Split24HrWrapOntoNextDay As Boolean, ProcessNextDayPortionOnly As Boolean) As Integer
            Dim TotalMins As Integer = 0

            For i As Integer = CountPaidSplits(PaidSplits) - 1 To 0 Step -1
                Dim CurSplit As clPaidSplit = PaidSplits(i)
                If Not CurSplit.IsOT Then
                    If ProcessSplitAccordingToPHRule(CurSplit.IsPH, SplitsToProcess) Then
                        ' In the next-day pass the threshold moves forward 1440 minutes. In the
                        ' same-day pass, splits starting at or after midnight are skipped
                        ' entirely.
                        If Split24HrWrapOntoNextDay Then
                            If ProcessNextDayPortionOnly Then
                                Dim NextDayMins As Integer = GetMinutesAfterTime(CurSplit.Span, AfterTime + 1440)
                                If NextDayMins > 0 Then
                                    TotalMins += NextDayMins
                                    If ActuallyDoMarking Then
                                        SplitShiftIntoOvertime(i, CType(AddMinutesToTime(AfterTime, 1440), clTime), NextDayMins)
                                    End If
                                End If
                            ElseIf PaidSplits(i).Span.StartTime < New clTime(1440) Then
                                ' For a split that crosses midnight, the minutes after midnight
                                ' are removed from the count. For example, with a split from 1200
                                ' to 1560 and AfterTime 1320, 240 minutes fall after AfterTime and
                                ' 120 fall after midnight, leaving 120 for this day.
                                If IsTimeGreaterThan(PaidSplits(i).Span.EndTime, New clTime(1440)) Then
                                    Dim ThisDayMins As Integer = GetMinutesAfterTime(CurSplit.Span, AfterTime)
                                    Dim NextDayMins As Integer = GetPeriodOverlapMinutes(CurSplit.Span, New clPeriod(New clTime(1440), New clTime(2880)))
                                    If NextDayMins > 0 Then
                                        ThisDayMins -= NextDayMins
                                    End If
                                    If ThisDayMins > 0 Then
                                        TotalMins += ThisDayMins
                                        If ActuallyDoMarking Then
                                            SplitShiftIntoOvertime(i, AfterTime, ThisDayMins)
                                        End If
                                    End If
                                Else
                                    Dim AfterMins As Integer = GetMinutesAfterTime(CurSplit.Span, AfterTime)
                                    If AfterMins > 0 Then
                                        TotalMins += AfterMins
                                        If ActuallyDoMarking Then
                                            SplitShiftIntoOvertime(i, AfterTime, AfterMins)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Without the wrap flag, every minute after AfterTime counts, whatever
                            ' side of midnight it falls on.
                            Dim AfterMins As Integer = GetMinutesAfterTime(CurSplit.Span, AfterTime)
                            If AfterMins > 0 Then
                                TotalMins += AfterMins
                                If ActuallyDoMarking Then
                                    SplitShiftIntoOvertime(i, AfterTime, AfterMins)
                                End If
                            End If
                        End If
                    End If
                End If
                CurSplit = Nothing
            Next

            Return TotalMins
        End Function

        ''' <summary>
        ''' Counts and optionally marks the overlap of each eligible ordinary split with the
        ''' StartTime to EndTime window; the mark starts at whichever is later, the window start or
        ''' the split start.
        ''' </summary>
        Private Function MarkSplitsOTBetween(ActuallyDoMarking As Boolean, StartTime As clTime, EndTime As clTime, SplitsToProcess As modEnums.enmBreakdownFlag, Split24HrWrapOntoNextDay As Boolean, ProcessNextDayPortionOnly As Boolean) As Integer
            Dim TotalMins As Integer = 0

            For i As Integer = PaidSplits.Count - 1 To 0 Step -1
                Dim CurSplit As clPaidSplit = PaidSplits(i)
                If Not CurSplit.IsOT Then
                    If ProcessSplitAccordingToPHRule(CurSplit.IsPH, SplitsToProcess) Then
                        If Split24HrWrapOntoNextDay Then
                            ' Minutes between 1440 and 2880 are the split's next-day portion.
                            Dim NextDayMins As Integer = GetPeriodOverlapMinutes(CurSplit.Span, New clPeriod(New clTime(1440), New clTime(2880)))
                            ' In the next-day pass, all of the split's next-day minutes are
                            ' counted and cut off at the end of the split.
                            If ProcessNextDayPortionOnly Then
                                If NextDayMins > 0 Then
                                    Dim OTEnd As New clTime(CType(AddMinutesToTime(EndTime, 1440), clTime))
                                    If IsTimeLessThan(CurSplit.Span.EndTime, OTEnd) Then
                                        OTEnd = New clTime(CurSplit.Span.EndTime)
                                    End If
                                    TotalMins += NextDayMins
                                    If ActuallyDoMarking Then
                                        SplitShiftIntoOvertime(i, NextDayMins, True)
                                    End If
                                End If
                            Else
                                ' In the same-day pass, a window that runs past midnight loses its
                                ' post-midnight overlap, so next-day minutes are left to the
                                ' next-day pass.
                                Dim ThisDayMins As Integer = CurSplit.Span.OverlapMinutes(New clPeriod(StartTime, EndTime))
                                If NextDayMins > 0 AndAlso IsTimeGreaterThan(EndTime, New clTime(1440)) Then
                                    ThisDayMins -= CurSplit.Span.OverlapMinutes(New clPeriod(New clTime(1440), EndTime))
                                End If
                                If ThisDayMins > 0 Then
                                    Dim OTStart As New clTime(StartTime)
                                    If CurSplit.Span.StartTime > OTStart Then
                                        OTStart = New clTime(CurSplit.Span.StartTime)
                                    End If
                                    TotalMins += ThisDayMins
                                    If ActuallyDoMarking Then
                                        SplitShiftIntoOvertime(i, OTStart, ThisDayMins)
                                    End If
                                End If
                            End If
                        Else
                            ' Without the wrap flag, the plain overlap with the window is used.
                            ' For example, a split from 600 to 900 and a window from 840 to 960
                            ' give 60 minutes, marked from 840.
                            Dim OverlapMins As Integer = GetPeriodOverlapMinutes(CurSplit.Span, New clPeriod(StartTime, EndTime))
                            If OverlapMins > 0 Then
                                Dim OTStart As New clTime(StartTime)
                                If CurSplit.Span.StartTime > OTStart Then
                                    OTStart = New clTime(CurSplit.Span.StartTime)
                                End If
                                TotalMins += OverlapMins
                                If ActuallyDoMarking Then
                                    SplitShiftIntoOvertime(i, OTStart, OverlapMins)
                                End If
                            End If
                        End If
                    End If
                End If
                CurSplit = Nothing
            Next

            Return TotalMins
        End Function

        ''' <summary>
        ''' Turns the last NumMinutes of eligible ordinary time into overtime, moving backwards from
        ''' WorkBackFromIndex; -9999 means start from the last split. Splits with an empty RoleType
        ''' count for every role list.
        ''' </summary>
        Public Sub MarkLastMinutesOT(NumMinutes As Integer, RolesToMark As List(Of String), SplitsToProcess As modEnums.enmBreakdownFlag, Optional WorkBackFromIndex As Integer = -9999)
            If NumMinutes > 0 Then
                Dim MinsCounted As Integer = 0
                If WorkBackFromIndex = -9999 Then
                    WorkBackFromIndex = PaidSplits.Count - 1
                End If
                For i As Integer = WorkBackFromIndex To 0 Step -1
                    Dim CurSplit As clPaidSplit = PaidSplits(i)
                    If Not CurSplit.IsOT Then
                        If CurSplit.RoleType = "" OrElse RolesToMark.Contains(CurSplit.RoleType) Then
                            If ProcessSplitAccordingToPHRule(CurSplit.IsPH, SplitsToProcess) Then
                                Dim SplitMins As Integer = CurSplit.Span.Minutes
                                ' MinsRemaining is taken before this split's minutes are added.
                                ' For example, with NumMinutes 90 and two 60-minute splits, the
                                ' later split becomes wholly overtime and the earlier one loses
                                ' its last 30 minutes.
                                Dim MinsRemaining As Integer = NumMinutes - MinsCounted
                                MinsCounted += SplitMins
                                ' When the remainder exactly equals the split's length,
                                ' SplitShiftIntoOvertime flags the whole split instead of cutting
                                ' it.
                                If MinsRemaining > SplitMins Then
                                    CurSplit.IsOT = True
                                Else
                                    ' The method returns right after the cut, so the inserted
                                    ' piece never shifts an index this loop still needs.
                                    SplitShiftIntoOvertime(i, MinsRemaining, True)
                                    Return
                                End If
                            End If
                        End If
                    End If
                    CurSplit = Nothing
                Next
            End If
        End Sub

        ''' <summary>
        ''' Cuts Minutes off one end of a split and flags that part as overtime. The other part
        ''' keeps the original flag, and both keep the role, department, allowance, IsPH, optAllow
        ''' and ReallocatedFrom values.
        ''' </summary>
        Private Sub SplitShiftIntoOvertime(SplitIndex As Integer, Minutes As Integer, OvertimeIsAtEnd As Boolean)
            ' If the whole split is asked for, it is flagged in place with no new entry; this also
            ' applies to a zero-length split asked for zero minutes.
            If Minutes = GetPeriodMinutes(PaidSplits(SplitIndex).Span) Then
                PaidSplits(SplitIndex).IsOT = True
                Return
            End If

            ' A split already flagged as overtime is left unchanged.
            If PaidSplits(SplitIndex).IsOT Then
                Return
            End If

            Dim CurSplit As clPaidSplit = PaidSplits(SplitIndex)
            ' For a tail cut, the original keeps the ordinary front and a new overtime split takes
            ' the last Minutes. For example, 540 to 1020 with 60 minutes gives 540 to 960 ordinary
            ' and 960 to 1020 overtime.
            If OvertimeIsAtEnd Then
                Dim OTSplit As New clPaidSplit(New clPeriod(CType(SubtractMinutesFromTime(CurSplit.Span.EndTime, Minutes), clTime), CurSplit.Span.EndTime), CurSplit.RoleType, CurSplit.Department, CurSplit.AllowanceName, True, CurSplit.IsPH, CurSplit.optAllow)
                OTSplit.ReallocatedFrom = CurSplit.ReallocatedFrom
                CurSplit.Span.EndTime -= Minutes
                PaidSplits.Insert(SplitIndex + 1, OTSplit)
            Else
                ' For a head cut, the original is shortened to its first Minutes and flagged
                ' overtime, and a new ordinary split covers the rest.
                Dim RemainderSplit As New clPaidSplit(New clPeriod(CurSplit.Span.StartTime + Minutes, CurSplit.Span.EndTime), CurSplit.RoleType, CurSplit.Department, CurSplit.AllowanceName, False, CurSplit.IsPH, CurSplit.optAllow)
                RemainderSplit.ReallocatedFrom = CurSplit.ReallocatedFrom
                ' Inserting at SplitIndex+1 keeps the list in time order, since the new piece
                ' always follows the one it was cut from.
                CurSplit.Span.EndTime = CType(AddMinutesToTime(CurSplit.Span.StartTime, Minutes), clTime)
                CurSplit.IsOT = True
                PaidSplits.Insert(SplitIndex + 1, RemainderSplit)
            End If
            CurSplit = Nothing
        End Sub

    End Class

End Class
End Namespace
