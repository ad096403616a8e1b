' Post-processes a collated timesheet row of 14 days (7 days when isLvl is set): it marks overtime
' by counting shift starts per 7-day block or by accumulating minutes against a threshold, re-cuts
' shift splits at public holiday window edges, clears roles that do not apply and merges
' contiguous holiday splits. The methods act on the same row's Days and splits in place.
' PublicHolidaySplitter can also edit the per-day PHPart lists it receives, so later passes and
' the caller see the changed windows. The pay group settings on _timesheet and GetGarviDexSettings
' decide which wrap and holiday rules apply.
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0
Imports WelroDex.TimesheetUtilsv2_0

Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0
    Partial Public Class Interpreter

        ''' <summary>
        ''' Counts start days in two 7-day blocks of r. Once a block exceeds MaxStarts.PerWeek,
        ''' extra start days get all splits marked OT. With AllowBal, one excess start may be
        ''' balanced across the blocks. Example: PerWeek = 5 and block 0 has 6 starts, so the 6th
        ''' day is held back; it becomes OT only if block 1 also reaches 5 starts.
        ''' </summary>
        Private Sub MarkWeeklyOvertime(ByVal strDate As Date, ByRef r As CollatedTimesheetRow, ByVal g As Group, ByVal starts As List(Of String))

            '-- Get the starts first...
            '-- In last 7 days & next 7 days

            Dim iWkndStarts As Integer = 0, iPrevWkndStarts As Integer = 0
            ' Index of the first excess start in block 0, whose OT marking is deferred until block
            ' 1 has been counted; -1 means none.
            Dim iOTStartMarker As Integer = -1

            ' Block 0 covers days 0–6 and block 1 covers days 7–13, so r must hold at least 14
            ' days.
            For iWkndIndex = 0 To 1
                Dim iStartsThisWknd As Integer = 0
                For iDayOfWknd = 0 To 6
                    Dim i As Integer = iWkndIndex * 7 + iDayOfWknd

                    Dim d As CollatedTimesheetRow.Day = r.Days(i)

                    ' A day counts as a start only when it has minutes in the given roles; days
                    ' with no work never add to the counts.
                    If d.TotalMinutes(starts, True) > 0 Then

                        iStartsThisWknd += 1

                        If iWkndIndex = 0 Then iWkndStarts += 1
                        If iWkndIndex = 1 Then iPrevWkndStarts += 1

                        If iStartsThisWknd > g.OT.MaxStarts.PerWeek Then

                            ' Balancing: without AllowBal every start past the weekly maximum is
                            ' marked at once.
                            If g.OT.MaxStarts.AllowBal Then

                                If iWkndIndex = 0 Then

                                    ' Only the first excess start in block 0 is deferred; any
                                    ' later excess start in that block is marked immediately.
                                    If iOTStartMarker = -1 Then
                                        iOTStartMarker = i
                                    Else
                                        d.MarkAllSplitsOT(strDate.AddDays(i), True, enmBreakdownFlag.ALL_SPLITS, False, False)
                                    End If

                                Else

                                    ' Block 0's count is already final here. If block 0 used fewer
                                    ' than PerWeek starts, block 1 may take one extra start before
                                    ' OT applies. Example: PerWeek = 5 and block 0 had 4 starts,
                                    ' so block 1's 6th start is normal and its 7th is OT.
                                    If iWkndStarts < g.OT.MaxStarts.PerWeek Then

                                        If iStartsThisWknd > g.OT.MaxStarts.PerWeek + 1 Then
                                            d.MarkAllSplitsOT(strDate.AddDays(i), True, enmBreakdownFlag.ALL_SPLITS, False, False)
                                        End If

                                    Else

                                        d.MarkAllSplitsOT(strDate.AddDays(i), True, enmBreakdownFlag.ALL_SPLITS, False, False)

                                    End If

                                End If

                            Else

                                d.MarkAllSplitsOT(strDate.AddDays(i), True, enmBreakdownFlag.ALL_SPLITS, False, False)

                            End If

                        End If

                    End If

                    d = Nothing

                Next

            Next

            ' The deferred block 0 day becomes OT only if block 1 reached the full weekly maximum
            ' and so left no balance to absorb it.
            If iPrevWkndStarts >= g.OT.MaxStarts.PerWeek AndAlso iOTStartMarker <> -1 Then

                r.Days(iOTStartMarker).MarkAllSplitsOT(strDate.AddDays(iOTStartMarker), True, enmBreakdownFlag.ALL_SPLITS, False, False)

            End If

        End Sub

        ''' <summary>
        ''' Cuts each day's splits at public holiday window boundaries using up to three views of
        ''' the windows: the previous day's parts (mode 0), the day's own parts adjusted for shifts
        ''' that wrap in from the previous day (mode 1), and the next day's parts (mode 2). When
        ''' isNorm is False only mode 1 runs. In mode 1, parts refer to the lists inside
        ''' allDSLPHParts, so edits to dates and removals there change the caller's data and what
        ''' later days read.
        ''' </summary>
        Private Sub PublicHolidaySplitter(ByRef shift As CollatedTimesheetRow,
                                          ByVal dsl As DailyShiftList,
                                          ByVal strDate As Date,
                                          ByRef allDSLPHParts As List(Of List(Of Timesheet.PHPart)),
                                          ByVal isNorm As Boolean,
                                          ByVal prevDayPHParts As List(Of Timesheet.PHPart),
                                          ByVal isLvl As Boolean)

            For iMode = 0 To 2

                ' Forcing the loop variable to 1 skips mode 0. The Exit For at the end of the loop
                ' body then stops modes 1 and 2.
                If isNorm = False Then iMode = 1

                ' Last day index processed: 13 for a 14-day row, 6 when isLvl is set.
                Dim iLastIndex As Integer = 13

                If isLvl Then iLastIndex = 6

                For iAdjDSLIndex As Integer = 0 To iLastIndex

                    If shift.Days(iAdjDSLIndex).Shift Is Nothing Then Continue For

                    Dim adjDate As Date = strDate.AddDays(iAdjDSLIndex)

                    Dim parts As List(Of Timesheet.PHPart) = New List(Of Timesheet.PHPart)

                    Select Case iMode

                        Case 0

                            If iAdjDSLIndex = 0 Then
                                ' Day 0 has no earlier entry in allDSLPHParts, so the parts
                                ' supplied for the day before the range are cloned instead.
                                parts = Clone(prevDayPHParts)
                            Else
                                parts = allDSLPHParts(iAdjDSLIndex - 1)
                            End If

                        Case 1

                            ' Same list object as allDSLPHParts(iAdjDSLIndex), not a copy: every
                            ' change below persists.
                            parts = allDSLPHParts(iAdjDSLIndex)

                            ' Applies only when the day's first shift began on the previous
                            ' calendar date, i.e. it wraps in over midnight.
                            If dsl.Days(iAdjDSLIndex).Count > 0 AndAlso dsl.Days(iAdjDSLIndex)(0).EntireShift.StartTime.Date < adjDate.Date Then

                                Dim prevDayParts As List(Of Timesheet.PHPart)

                                If iAdjDSLIndex = 0 Then
                                    prevDayParts = prevDayPHParts
                                Else
                                    prevDayParts = allDSLPHParts(iAdjDSLIndex - 1)
                                End If

                                Dim blnPrevDayIsPH As Boolean = False

                                ' The previous day counts as a holiday when any of its parts spans
                                ' this day's date.
                                For i1 As Integer = 0 To prevDayParts.Count - 1

                                    If prevDayParts(i1).StartDate <= adjDate.Date AndAlso prevDayParts(i1).EndDate >= adjDate.Date Then

                                        blnPrevDayIsPH = True
                                        Exit For

                                    End If

                                Next

                                If blnPrevDayIsPH Then

                                    If isNorm = False OrElse _timesheet.PayGroups.KeepWrapOnPubHols Then
                                        For prevPHPartsIndex As Integer = 0 To parts.Count - 1

                                            ' Because iMode is 1 here, this tests parts covering
                                            ' the next day and stretches them to end when the
                                            ' wrapping shift ends.
                                            If parts(prevPHPartsIndex).StartDate <= adjDate.AddDays(iMode).Date AndAlso parts(prevPHPartsIndex).EndDate >= adjDate.AddDays(iMode).Date Then

                                                parts(prevPHPartsIndex).EndDate = dsl.Days(iAdjDSLIndex)(0).EntireShift.EndTime

                                            End If

                                        Next
                                    End If

                                Else

                                    ' Without majority-day handling, and when wrap is kept for
                                    ' this weekday, holiday windows are pushed to start no earlier
                                    ' than the wrapping shift's end. This keeps the carried-over
                                    ' shift out of a holiday that the previous day was not. The
                                    ' Mod 7 folds the 0–13 position into a weekday slot.
                                    If _timesheet.PayGroups.UseMajorityDayForPenalties = False AndAlso (isNorm = False OrElse _timesheet.PayGroups.KeepWrapOnDayIndex(ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, iAdjDSLIndex) Mod 7)) Then

                                        For i2 As Integer = 0 To parts.Count - 1

                                            If parts(i2).StartDate < dsl.Days(iAdjDSLIndex)(0).EntireShift.EndTime Then

                                                parts(i2).StartDate = dsl.Days(iAdjDSLIndex)(0).EntireShift.EndTime

                                            End If
                                        Next

                                    End If

                                End If

                            Else

                                ' No wrapping shift: where wrap is kept for this weekday, parts
                                ' starting at or after next midnight are dropped from this day's
                                ' list, and from allDSLPHParts too.
                                If isNorm = False OrElse _timesheet.PayGroups.KeepWrapOnDayIndex(ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, iAdjDSLIndex) Mod 7) Then

                                    For prevPHPartsIndex As Integer = parts.Count - 1 To 0 Step -1

                                        If parts(prevPHPartsIndex).StartDate >= adjDate.Date.AddDays(1) Then
                                            parts.RemoveAt(prevPHPartsIndex)
                                        End If

                                    Next

                                End If

                            End If

                            ' Parts that still cover next midnight are extended to the midnight
                            ' after that, so holiday time can run through the following day.
                            If isNorm = False OrElse _timesheet.PayGroups.KeepWrapOnPubHols Then

                                For i As Integer = 0 To parts.Count - 1
                                    If parts(i).StartDate <= adjDate.Date.AddDays(1) AndAlso parts(i).EndDate >= adjDate.Date.AddDays(1) Then
                                        parts(i).EndDate = adjDate.Date.AddDays(2)
                                    End If
                                Next

                            End If

                        Case Else

                            ' The last day has no next entry in allDSLPHParts, so the parts for
                            ' the day after the range are computed directly.
                            If iAdjDSLIndex = If(isLvl = False, 13, 6) Then
                                parts = GetPHPartsForDay(strDate.AddDays(If(isLvl = False, 14, 7)), GetPubHols(), GetLocHols(), True, GetGarviDexSettings())
                            Else
                                parts = allDSLPHParts(iAdjDSLIndex + 1)
                            End If

                    End Select


                    For ph As Integer = 0 To parts.Count - 1

                        If shift.Days(iAdjDSLIndex).Shift Is Nothing Then
                            Continue For
                        End If

                        ' Splits are walked from last to first, so splits that SplitShiftIntoPH
                        ' may add after position s are not revisited and the indices still to be
                        ' visited stay valid.
                        For s As Integer = shift.Days(iAdjDSLIndex).Shift.Splits.Count - 1 To 0 Step -1

                            Dim split1 As Timesheet.Split = shift.Days(iAdjDSLIndex).Shift.Splits(s)
                            Dim OverlapMin As Integer = OverlapMinutes(split1.StartTime, split1.EndTime, parts(ph).StartDate, parts(ph).EndDate)

                            If OverlapMin > 0 Then

                                ' Cut point is the later of the split start and the window start.
                                ' Example: split 22:00–02:00 with window from 00:00 overlaps 120
                                ' minutes and is cut at 00:00. Split 01:00–03:00 inside the window
                                ' is cut at 01:00 for 120 minutes.
                                If split1.StartTime <= parts(ph).StartDate Then
                                    shift.Days(iAdjDSLIndex).SplitShiftIntoPH(s, parts(ph).StartDate, OverlapMin)
                                Else
                                    shift.Days(iAdjDSLIndex).SplitShiftIntoPH(s, split1.StartTime, OverlapMin)
                                End If

                            End If

                            split1 = Nothing
                        Next

                    Next

                Next

                If isNorm = False Then Exit For

            Next

        End Sub

        ''' <summary>
        ''' For each day, collects the previous day's windows moved one day earlier, the day's own
        ''' windows, and the next day's windows moved one day later. It then cuts the day's splits
        ''' wherever they overlap any of these windows. The shifted windows are new PHPart objects,
        ''' so the input lists are not altered.
        ''' </summary>
        Private Sub SplitShiftsByShiftedPartWindows(ByRef shift As CollatedTimesheetRow,
                                                    ByVal dsl As DailyShiftList,
                                                    ByVal datStart As Date,
                                                    ByRef dslPublicHolidayExtras As List(Of List(Of Timesheet.PHPart)),
                                                    ByVal isNorm As Boolean,
                                                    ByVal prevDayParts As List(Of Timesheet.PHPart),
                                                    ByVal isLvl As Boolean)

            '-- Next we identify pub hols in the broader shift (the 14 days)
            '-- For all shifts on a pub holiday we re-split within pub hols
            Dim iLastIndex As Integer = If(isLvl = False, 13, 6)

            For iDayOfDSL As Integer = 0 To iLastIndex

                Dim _parts As New List(Of Timesheet.PHPart)

                ' Day 0 takes its earlier neighbour from prevDayParts, because
                ' dslPublicHolidayExtras starts at day 0.
                If iDayOfDSL = 0 Then

                    For i As Integer = 0 To prevDayParts.Count - 1

                        Dim _NewParts As New Timesheet.PHPart

                        _NewParts.StartDate = prevDayParts(i).StartDate.AddDays(-1)
                        _NewParts.EndDate = prevDayParts(i).EndDate.AddDays(-1)

                        _parts.Add(_NewParts)

                    Next

                Else

                    For i As Integer = 0 To dslPublicHolidayExtras(iDayOfDSL - 1).Count - 1

                        Dim _NewParts As New Timesheet.PHPart

                        _NewParts.StartDate = dslPublicHolidayExtras(iDayOfDSL - 1)(i).StartDate.AddDays(-1)
                        _NewParts.EndDate = dslPublicHolidayExtras(iDayOfDSL - 1)(i).EndDate.AddDays(-1)

                        _parts.Add(_NewParts)

                    Next

                End If

                ' The day's own windows are added as the existing objects, unshifted.
                For i As Integer = 0 To dslPublicHolidayExtras(iDayOfDSL).Count - 1
                    _parts.Add(dslPublicHolidayExtras(iDayOfDSL)(i))
                Next

                ' The last day's next-day windows come from GetPHPartsForDay for the date just
                ' past the range, 14 or 7 days after datStart.
                If iDayOfDSL = If(isLvl = False, 13, 6) Then

                    Dim _dtPubHolExtras As List(Of Timesheet.PHPart) = GetPHPartsForDay(datStart.AddDays(If(isLvl = False, 14, 7)), GetPubHols(), GetLocHols(), True, GetGarviDexSettings())

                    For i As Integer = 0 To _dtPubHolExtras.Count - 1

                        Dim _NewParts As New Timesheet.PHPart
                        _NewParts.StartDate = _dtPubHolExtras(i).StartDate.AddDays(1)
                        _NewParts.EndDate = _dtPubHolExtras(i).EndDate.AddDays(1)
                        _parts.Add(_NewParts)

                    Next

                Else

                    For i As Integer = 0 To dslPublicHolidayExtras(iDayOfDSL + 1).Count - 1

                        Dim _NewParts As New Timesheet.PHPart
                        _NewParts.StartDate = dslPublicHolidayExtras(iDayOfDSL + 1)(i).StartDate.AddDays(1)
                        _NewParts.EndDate = dslPublicHolidayExtras(iDayOfDSL + 1)(i).EndDate.AddDays(1)
                        _parts.Add(_NewParts)

                    Next

                End If

                For iDay As Integer = 0 To _parts.Count - 1
                    '-- BREAK BACK INTO REGULAR AND PUBHOL SPLITS
                    If shift.Days(iDayOfDSL).Shift Is Nothing Then
                        Continue For
                    End If
                    ' Same backward walk and cut-point rule as in PublicHolidaySplitter.
                    For s As Integer = shift.Days(iDayOfDSL).Shift.Splits.Count - 1 To 0 Step -1
                        Dim i1 As Timesheet.Split = shift.Days(iDayOfDSL).Shift.Splits(s)
                        Dim OverlapMin As Integer = OverlapMinutes(i1.StartTime, i1.EndTime, _parts(iDay).StartDate, _parts(iDay).EndDate)

                        If OverlapMin > 0 Then
                            If i1.StartTime <= _parts(iDay).StartDate Then
                                shift.Days(iDayOfDSL).SplitShiftIntoPH(s, _parts(iDay).StartDate, OverlapMin)
                            Else
                                shift.Days(iDayOfDSL).SplitShiftIntoPH(s, i1.StartTime, OverlapMin)
                            End If
                        End If

                        i1 = Nothing
                    Next
                Next
            Next

        End Sub

        ''' <summary>
        ''' For all 14 days, clears a split's role when it is not in lstRoles or does not apply to
        ''' the split's holiday status. When the group uses OT, it marks splits OT whose valid role
        ''' is set to mark them as overtime. Splits with an empty role are left unchanged.
        ''' </summary>
        Private Sub ClearInvalidRolesAndMarkOT(ByRef shift As CollatedTimesheetRow, ByVal grp As Group, ByVal lstRoles As List(Of Role))
            For iDayIndex = 0 To 13
                If shift.Days(iDayIndex).Shift Is Nothing Then Continue For
                For iSplitIndex = shift.Days(iDayIndex).Shift.Splits.Count - 1 To 0 Step -1
                    Dim spl As Timesheet.Split = shift.Days(iDayIndex).Shift.Splits(iSplitIndex)
                    If spl.Role <> "" Then
                        Dim iRoleIndex As Integer = GetRoleIndex(lstRoles, spl.Role)
                        ' Unknown role names are blanked rather than kept.
                        If iRoleIndex = -1 Then
                            spl.Role = ""
                        Else
                            ' ApplicNotPH roles are dropped from holiday splits, and ApplicPHOnly
                            ' roles from non-holiday splits.
                            If (spl.IsPH AndAlso lstRoles(iRoleIndex).ApplicNotPH) OrElse
                                (Not spl.IsPH AndAlso lstRoles(iRoleIndex).ApplicPHOnly) Then
                                spl.Role = ""
                            Else
                                If grp.OT.Use Then
                                    ' Only sets IsOT; a split already marked OT is never cleared
                                    ' here.
                                    If lstRoles(iRoleIndex).RoleOpt = RoleOption.MARK_AS_OT OrElse lstRoles(iRoleIndex).RoleOpt = RoleOption.MARK_AS_OT_AND_USE_RULES Then spl.IsOT = True
                                End If
                            End If
                        End If
                    End If
                    spl = Nothing
                Next
            Next
        End Sub

        ''' <summary>
        ''' Joins neighbouring holiday splits on each day when the later one starts exactly where
        ''' the earlier one ends and both share department and role.
        ''' </summary>
        Private Sub MergeAdjacentSplits(ByRef shift As CollatedTimesheetRow)

            Dim sp As Timesheet.Shift
            Dim blnMerge As Boolean

            For iDay As Integer = 0 To 13

                If shift.Days(iDay).Shift IsNot Nothing Then

                    ' Walking backward lets a run collapse in one pass. Example: holiday splits
                    ' 00:00–02:00, 02:00–04:00 and 04:00–06:00 first merge at index 2 into
                    ' 02:00–06:00, then at index 1 into 00:00–06:00.
                    For iSplitIndex As Integer = shift.Days(iDay).Shift.Splits.Count - 1 To 1 Step -1

                        sp = shift.Days(iDay).Shift

                        If sp.Splits(iSplitIndex).IsPH AndAlso sp.Splits(iSplitIndex - 1).IsPH Then

                            If sp.Splits(iSplitIndex).StartTime = sp.Splits(iSplitIndex - 1).EndTime Then

                                If sp.Splits(iSplitIndex).Department = sp.Splits(iSplitIndex - 1).Department AndAlso sp.Splits(iSplitIndex).Role = sp.Splits(iSplitIndex - 1).Role Then

                                    blnMerge = True

                                    ' A split with any Opt entries is never merged, so its options
                                    ' stay tied to its own time range.
                                    If sp.Splits(iSplitIndex).Opt IsNot Nothing AndAlso sp.Splits(iSplitIndex).Opt.Count > 0 Then blnMerge = False
                                    If sp.Splits(iSplitIndex - 1).Opt IsNot Nothing AndAlso sp.Splits(iSplitIndex - 1).Opt.Count > 0 Then blnMerge = False

                                    If blnMerge Then
                                        sp.Splits(iSplitIndex - 1).EndTime = sp.Splits(iSplitIndex).EndTime
                                        sp.Splits.RemoveAt(iSplitIndex)
                                    End If

                                End If

                            End If

                        End If

                        sp = Nothing

                    Next

                End If

            Next

        End Sub

        ''' <summary>
        ''' Linear search by exact name: returns the first matching position, or -1 when the name is
        ''' absent or the list is empty.
        ''' </summary>
        Private Function GetRoleIndex(ByVal RoleList As List(Of Role), ByVal RoleToLookAt As String) As Integer

            For iRole As Integer = 0 To RoleList.Count - 1
                If RoleList(iRole).Name = RoleToLookAt Then Return iRole
            Next

            Return -1

        End Function

        Private Sub ApplyWrapRules(ByVal isCasual As Boolean,
                                   ByVal dsl As DailyShiftList,
                                   ByRef shift As CollatedTimesheetRow,
                                   ByRef allDSLPHParts As List(Of List(Of Timesheet.PHPart)),
                                   ByVal grp As Group,
                                   ByVal shiftSplits As APIIDList(Of Timesheet.Split),
                                   ByVal allRoles As List(Of Role),
                                   ByRef iRoleHours() As Integer)
            ' Names of roles whose time counts toward daily overtime, handed to every DayLoop
            ' call.
            Dim rolesToAcumWithinDay As New List(Of String)
            For i As Integer = 0 To allRoles.Count - 1
                If allRoles(i).CountsToOTDaily Then rolesToAcumWithinDay.Add(allRoles(i).Name)
            Next

            ' Created once and passed to every DayLoop call, so whatever DayLoop stores in its two
            ' slots carries across all 14 days.
            Dim OptimaDashStyle(1) As Integer
            ' Same-day handling starts on only when wrapped penalties are not forced onto the same
            ' day and business hours include midnight.
            Dim breakOnPH As Boolean = Not _timesheet.PayGroups.KeepWrappedPenaltiesOnSameDay AndAlso BusinessHoursIncludeMidnight(GetGarviDexSettings())

            For iDay As Integer = 0 To 13

                Dim targDate As Date = _timesheet.StartDate.AddDays(iDay)
                Dim _OptRunSameDay As Boolean = breakOnPH

                If _OptRunSameDay Then
                    ' Turned off for weekdays set to keep wrap, and for holiday dates when wrap is
                    ' kept on holidays.
                    If _timesheet.PayGroups.KeepWrapOnDayIndex(ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, iDay) Mod 7) Then _OptRunSameDay = False
                    If _timesheet.PayGroups.KeepWrapOnPubHols AndAlso IsWithinPublicHolidayPeriod(targDate, allDSLPHParts(iDay)) Then _OptRunSameDay = False
                End If

                ' Also turned off when wrap rules do not apply to OT, whatever was decided above.
                If _timesheet.PayGroups.ApplyWrapRulesToOT = False Then _OptRunSameDay = False

                ' Every day gets one DayLoop pass with the final flag; a second pass with both
                ' trailing flags True runs only when the flag stayed on.
                DayLoop(isCasual, dsl, shift, iDay, targDate, allDSLPHParts, grp, shiftSplits, rolesToAcumWithinDay, iRoleHours, OptimaDashStyle, _OptRunSameDay, False)

                If _OptRunSameDay Then
                    DayLoop(isCasual, dsl, shift, iDay, targDate, allDSLPHParts, grp, shiftSplits, rolesToAcumWithinDay, iRoleHours, OptimaDashStyle, True, True)
                End If

            Next

        End Sub

        ''' <summary>
        ''' Marks overtime once cumulative minutes pass iThresholdMins. iSumMins is the running
        ''' total before this day and is advanced by this day's minutes, so callers must pass the
        ''' same variable for days in order. Example: threshold 600, total 500, day 240: the last
        ''' 140 minutes are OT and the total becomes 740, so the next call marks its whole day OT.
        ''' </summary>
        Private Sub MarkOvertimeMinutes(ByVal strDate As Date,
                                        ByRef r As CollatedTimesheetRow,
                                        ByVal iDayIndex As Integer,
                                        ByVal rolesToAcumWithinDay As List(Of String),
                                        ByVal iThresholdMins As Integer,
                                        ByRef iSumMins As Integer)

            Dim dayTargs As CollatedTimesheetRow.Day = r.Days(iDayIndex)

            Dim iMins As Integer = dayTargs.TotalMinutes(rolesToAcumWithinDay, False)

            ' Threshold already reached before this day: every split on the day is marked OT.
            If iSumMins >= iThresholdMins Then
                dayTargs.MarkAllSplitsOT(strDate.AddDays(iDayIndex), True, enmBreakdownFlag.ALL_SPLITS, False, False)
            ElseIf iSumMins + iMins > iThresholdMins Then
                ' Only the minutes beyond the threshold, counted from the end of the day, are
                ' marked.
                dayTargs.MarkLastMinutesOT(iSumMins + iMins - iThresholdMins, rolesToAcumWithinDay, enmBreakdownFlag.ALL_SPLITS, _optAllowances, -9999)
            End If

            ' Added after marking, so the comparisons above use the total from earlier days only.
            iSumMins += iMins

            dayTargs = Nothing

        End Sub

    End Class
End Module
End Namespace
