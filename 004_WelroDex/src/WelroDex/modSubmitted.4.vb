' Applies award rules to the paid splits of one timesheet row. ApplySplitMinutes adds a rule's
' time to a split's column bucket, or subtracts it, after checking the split's overtime flag
' against the rule's OT settings. MatchExceptionColumn tests a rule's exceptions in list order
' against the shift, the current split and the earlier splits, and returns the column of the first
' exception that matches. HasWorkedInLastFourWeeks backs one exception type by reading the
' four-week timesheet history. The two main routines share the splits list: minutes that
' ApplySplitMinutes writes into SplitColumnMinutes for earlier splits are later summed by the
' in-TS-column exception.
Imports System.Data.SqlClient
Imports WelroDex.ModuleReporting
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.ReportingV2.clReportUtils

Imports WelroDex.AwardUtilsv2_0.clCustomizedAwards.clReportColumns
Imports WelroDex.AwardUtilsv2_0.clCustomizedAwards
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0


Namespace WelroDex
Partial Public Module modSubmitted


    ''' <summary>
    ''' Changes splits(m) in place: either its spanless minute count or its list of raw spans for
    ''' column colIndex, and nothing else.
    ''' </summary>
    Private Sub ApplySplitMinutes(ByVal colIndex As Integer, ByVal tsRow As clSubmitted, ByRef splits As List(Of clSubmitted.clPaidSplit), ByVal day As clPeriod, ByVal m As Integer, ByVal rule As clGroups.clRule, ByVal includeOTSplits As Boolean, ByVal onlyPenaltyRates As Boolean, ByVal timeBeforeMidnight As Boolean, ByVal unpackSleeper As Boolean, ByVal myAward As CustomisedAward)

        ' A column index of -1 means no column matched, so there is nothing to update.
        If colIndex = -1 Then Exit Sub

        ' When only penalty rates are wanted, a column paid at multiplier 1 that has no alternate
        ' rate is an ordinary-rate column and is skipped.
        If GetMultiplier(tsRow.Columns(colIndex), myAward) = 1 AndAlso Not tsRow.Columns(colIndex).UseAltRate AndAlso onlyPenaltyRates Then Exit Sub

        Dim includeHours As Boolean = False

        ' Overtime splits count if the caller includes OT splits or the rule opts into OT. Non-OT
        ' splits count unless the rule counts only in OT.
        If splits(m).IsOT Then

            If includeOTSplits Then
                includeHours = True
            Else
                ' An OT split still counts when the caller leaves OT splits out, as long as the
                ' rule includes OT or counts only in OT.
                includeHours = rule.IncludeOT OrElse rule.OnlyCountInOT
            End If

        Else
            includeHours = Not rule.OnlyCountInOT
        End If

        If Not includeHours Then
            Exit Sub
        End If

        ' A per-split unit is a flat 60 minutes for each split, not time from the day. For
        ' example, a subtracting rule takes rawMinsNoSpan from 0 to -60.
        If rule.TimeType = modEnums.enmApplicTimeTypes.ADD_A_UNIT_PER_SPLIT Then

            ' Per-split units are never applied while unpacking sleeper time.
            If unpackSleeper Then Exit Sub

            If rule.Subtract Then
                splits(m).SplitColumnMinutes(colIndex).rawMinsNoSpan -= 60
            Else
                splits(m).SplitColumnMinutes(colIndex).rawMinsNoSpan += 60
            End If

        ElseIf rule.Subtract Then
            ' Subtracting lowers the spanless minute total by the rule's applicable minutes rather
            ' than removing spans, so the spans list only ever grows here.
            splits(m).SplitColumnMinutes(colIndex).rawMinsNoSpan -= rule.GetApplicableMinutes(day, timeBeforeMidnight, unpackSleeper)
        Else
            ' Additive rules store the applicable spans themselves, so the time of day stays
            ' available in rawSpans rather than being folded into a plain minute total.
            splits(m).SplitColumnMinutes(colIndex).rawSpans.AddRange(Clone(rule.GetApplicableSpans(day, timeBeforeMidnight, unpackSleeper)))
        End If

    End Sub

    ''' <summary>
    ''' True only if the row for periodGroup.Note exists in LastFourWeekTS and none of the checked
    ''' days totals zero minutes for the group's members. A missing period or row gives False.
    ''' </summary>
    Private Function HasWorkedInLastFourWeeks(ByVal periodGroup As PeriodGroup, ByVal weekDay As Integer) As Boolean

        If periodGroup.Period Is Nothing Then Return False

        Dim rowIndex As Integer = periodGroup.Period.LastFourWeekTS.Rows.IndexOf(periodGroup.Note)

        If rowIndex = -1 Then Return False

        ' The day index wraps at 14. For weekDay 3 the offsets give 3, 10, 17 Mod 14 = 3 and 24
        ' Mod 14 = 10, so days 3 and 10 are each checked twice.
        For week As Integer = 0 To 3
            ' The first day that totals zero ends the search with False.
            If periodGroup.Period.LastFourWeekTS.Rows(rowIndex).Days((weekDay + week * 7) Mod 14).TotalMinutes(periodGroup.Members, True) = 0 Then
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Returns the Col of the first matching exception, or "" if none matches. shouldAddx carries
    ''' that exception's AddAlso. The minute-based types also leave the excess minutes in
    ''' exceptMins, and they write it even when their test then fails.
    ''' </summary>
    Private Function MatchExceptionColumn(ByVal weekDay As Integer, ByVal periodGroup As PeriodGroup, ByVal rule As clGroups.clRule, ByVal splits As List(Of clSubmitted.clPaidSplit),
                 ByVal i As Integer, ByVal splitNo As Integer, ByVal myShift As clShiftStruct, ByVal splitMins As Integer,
                 ByVal roles As List(Of clGroups.clRole), ByVal day As clPeriod, ByVal countOr As Boolean, ByVal unpackSleeper As Boolean,
                 ByRef exceptionFound As Boolean, ByRef exceptMins As Integer, ByVal roleType As String, ByRef shouldAddx As Boolean,
                 ByVal countOrSpanNoDayBefore As Boolean, ByVal populateTSCols As Boolean) As String

        ' With no exception list the ByRef flags are not touched, so they keep the caller's
        ' values.
        If rule.Excep Is Nothing Then Return ""

        ' Set to True up front and cleared only after the loop finds no match, so a return from
        ' inside the loop always leaves it True.
        exceptionFound = True
        shouldAddx = False

        ' Order matters because the first exception whose condition holds wins and the rest are
        ' never tested.
        For excepIndex As Integer = 0 To rule.Excep.Count - 1

            Dim exception As clGroups.clExcept = rule.Excep(excepIndex)
            Dim checkAdd As Boolean = False

            Select Case exception.Type

                Case modEnums.enmExceptType.SPANS_TIME

                    'Check if period has crossed over midnight
                    If myShift.EntireShift.StartTime.MinutesSinceMidnight < 0 Then
                        ' A negative start means the shift began the previous day, so the
                        ' exception time is moved onto the same scale. For Time 1380, the test
                        ' uses -60.
                        If myShift.EntireShift.Contains(exception.Time - 1440, False) Then
                            shouldAddx = exception.AddAlso
                            checkAdd = True
                        End If
                    ElseIf myShift.EntireShift.Contains(exception.Time, False) Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.DOES_NOT_SPAN_TIME

                    'Check if period has crossed over midnight
                    If myShift.EntireShift.StartTime.MinutesSinceMidnight < 0 Then
                        If Not myShift.EntireShift.Contains(exception.Time - 1440, False) Then
                            shouldAddx = exception.AddAlso
                            checkAdd = True
                        End If
                    ElseIf Not myShift.EntireShift.Contains(exception.Time, False) Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                ' Both majority tests are strict, so a shift split evenly around Time matches
                ' neither MAJORITY_BEFORE nor MAJORITY_AFTER.
                Case modEnums.enmExceptType.MAJORITY_BEFORE

                    If myShift.EntireShift.MinutesBefore(exception.Time) > myShift.EntireShift.MinutesAfter(exception.Time) Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.MAJORITY_AFTER

                    If myShift.EntireShift.MinutesAfter(exception.Time) > myShift.EntireShift.MinutesBefore(exception.Time) Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.IS_LONGER_THAN

                    ' This uses splitMins as passed in, while the SPLIT_ types use the current
                    ' split's own span. Hours is scaled to minutes, so Hours 7.5 means 450.
                    If splitMins > exception.Hours * 60 Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.IS_SHORTER_THAN

                    If splitMins < exception.Hours * 60 Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.SPLIT_IS_LONGER_THAN

                    If splits(splitNo).Span.Minutes > exception.Hours * 60 Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.SPLIT_IS_SHORTER_THAN

                    If splits(splitNo).Span.Minutes < exception.Hours * 60 Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                ' Tests the gap between the previous split's end and this split's start, strictly
                ' between Hours and Hours2. For example, an end at 720 and a start at 780 give a
                ' gap of 60, which matches for Hours 0.5 and Hours2 2 (30 < 60 < 120). The first
                ' split never matches.
                Case modEnums.enmExceptType.BREAK_BETWEEN_SHIFT_MORE_THAN_BUT_LESS_THAN

                    If splits.Count > 1 Then
                        If splitNo <> 0 Then
                            If splits(splitNo).Span.StartTime - splits(splitNo - 1).Span.EndTime > exception.Hours * 60 _
                            AndAlso splits(splitNo).Span.StartTime - splits(splitNo - 1).Span.EndTime < exception.Hours2 * 60 Then
                                shouldAddx = exception.AddAlso
                                checkAdd = True
                            End If
                        End If
                    End If

                Case modEnums.enmExceptType.STARTS_BEFORE

                    'Check if period has crossed over midnight
                    If myShift.EntireShift.StartTime.MinutesSinceMidnight < 0 Then
                        If myShift.EntireShift.StartTime < exception.Time - 1440 Then
                            shouldAddx = exception.AddAlso
                            checkAdd = True
                        End If
                    ElseIf myShift.EntireShift.StartTime < exception.Time Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.STARTS_AFTER
                    'Check if period has crossed over midnight
                    If myShift.EntireShift.StartTime.MinutesSinceMidnight < 0 Then
                        If myShift.EntireShift.StartTime > exception.Time - 1440 Then
                            shouldAddx = exception.AddAlso
                            checkAdd = True
                        End If
                    ElseIf myShift.EntireShift.StartTime > exception.Time Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.SPLIT_STARTS_BEFORE

                    'Check if period has crossed over midnight
                    If splits(splitNo).Span.StartTime.MinutesSinceMidnight < 0 Then
                        If splits(splitNo).Span.StartTime < exception.Time - 1440 Then
                            shouldAddx = exception.AddAlso
                            checkAdd = True
                        End If
                    ElseIf splits(splitNo).Span.StartTime < exception.Time Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.SPLIT_STARTS_AFTER
                    'Check if period has crossed over midnight
                    If splits(splitNo).Span.StartTime.MinutesSinceMidnight < 0 Then
                        If splits(splitNo).Span.StartTime > exception.Time - 1440 Then
                            shouldAddx = exception.AddAlso
                            checkAdd = True
                        End If
                    ElseIf splits(splitNo).Span.StartTime > exception.Time Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.SPLIT_ENDS_BEFORE

                    'Check if period has crossed over midnight
                    If splits(splitNo).Span.EndTime.MinutesSinceMidnight < 0 Then
                        If splits(splitNo).Span.EndTime < exception.Time - 1440 Then
                            shouldAddx = exception.AddAlso
                            checkAdd = True
                        End If
                    ElseIf splits(splitNo).Span.EndTime < exception.Time Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.SPLIT_ENDS_AFTER
                    'Check if period has crossed over midnight
                    If splits(splitNo).Span.EndTime.MinutesSinceMidnight < 0 Then
                        If splits(splitNo).Span.EndTime > exception.Time - 1440 Then
                            shouldAddx = exception.AddAlso
                            checkAdd = True
                        End If
                    ElseIf splits(splitNo).Span.EndTime > exception.Time Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                ' Unlike the start tests, the end tests compare EndTime with Time without a
                ' midnight adjustment.
                Case modEnums.enmExceptType.ENDS_BEFORE
                    If myShift.EntireShift.EndTime < exception.Time Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.ENDS_AFTER
                    If myShift.EntireShift.EndTime > exception.Time Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.STARTS_BETWEEN

                    'Check if period has crossed over midnight
                    If myShift.EntireShift.StartTime.MinutesSinceMidnight < 0 Then
                        ' Contains is called with True here, and the window is moved back 1440
                        ' minutes together with the shift's negative start.
                        If New clPeriod(exception.Time - 1440, exception.Time2 - 1440).Contains(myShift.EntireShift.StartTime, True) Then
                            shouldAddx = exception.AddAlso
                            checkAdd = True
                        End If
                    ElseIf New clPeriod(exception.Time, exception.Time2).Contains(myShift.EntireShift.StartTime, True) Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.ENDS_BETWEEN

                    If New clPeriod(exception.Time, exception.Time2).Contains(myShift.EntireShift.EndTime, True) Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.OVER_HOURS_IN_A_DAY_IN_THIS_ROLE

                    ' Sums every split up to and including this one that has the same role type,
                    ' then takes the excess over Hours. For example, 360 + 180 = 540 against Hours
                    ' 8 gives 60.
                    Dim total As Integer = 0

                    For j As Integer = 0 To splitNo
                        If splits(j).RoleType = roleType Then total += splits(j).Span.Minutes
                    Next

                    exceptMins = CInt(total - exception.Hours * 60)

                    ' The excess is capped at this split's length, so only the part that falls in
                    ' this split is reported. With a 30-minute split, the 60 above becomes 30.
                    If exceptMins > splits(splitNo).Span.Minutes Then exceptMins = splits(splitNo).Span.Minutes

                    If exceptMins > 0 Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                ' Counts all roles but leaves out overtime splits.
                Case modEnums.enmExceptType.OVER_HOURS_IN_A_DAY_INCL_ROLES_EX_OT

                    Dim total As Integer = 0

                    For j As Integer = 0 To splitNo
                        If Not splits(j).IsOT Then total += splits(j).Span.Minutes
                    Next

                    exceptMins = CInt(total - exception.Hours * 60)

                    If exceptMins > splits(splitNo).Span.Minutes Then exceptMins = splits(splitNo).Span.Minutes

                    If exceptMins > 0 Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.OVER_HOURS_IN_A_DAY_EX_ROLES_EX_OT

                    ' Applies only to splits with no role, and counts only earlier splits that
                    ' have no role and are not OT.
                    If splits(splitNo).RoleType = "" Then
                        Dim total As Integer = 0

                        For j As Integer = 0 To splitNo
                            If Not splits(j).IsOT AndAlso splits(j).RoleType = "" Then total += splits(j).Span.Minutes
                        Next

                        exceptMins = CInt(total - exception.Hours * 60)

                        If exceptMins > splits(splitNo).Span.Minutes Then exceptMins = splits(splitNo).Span.Minutes

                        If exceptMins > 0 Then
                            shouldAddx = exception.AddAlso
                            checkAdd = True
                        End If
                    End If

                Case modEnums.enmExceptType.ONCE_HOURS_GO_PAST_TIME

                    ' The minutes of this split that fall after Time are reported, and any
                    ' positive amount matches.
                    exceptMins = splits(splitNo).Span.MinutesAfter(exception.Time)

                    If exceptMins > 0 Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.OVER_HOURS_IN_A_DAY_IN_TS_COLUMN

                    'If "add hours in TS column before calculating" is ticked, then do not check timerange, else countinporterOT etc. affect the count, instead use the timeranges

                    Dim useTSTimeRanges As Boolean = countOr

                    ' When counting spans without the day before and not filling TS columns, the
                    ' rule's minutes are taken without TS time ranges.
                    If countOrSpanNoDayBefore AndAlso Not populateTSCols Then useTSTimeRanges = False

                    ' The total is the rule's applicable minutes for the day plus column i's
                    ' minutes already on splits 0 to splitNo, including any that ApplySplitMinutes
                    ' added earlier.
                    Dim columnMins As Integer = rule.GetApplicableMinutes(day, useTSTimeRanges, unpackSleeper)

                    For j As Integer = 0 To splitNo
                        columnMins = CInt(columnMins + splits(j).SplitColumnMinutes(i).rawGetMinutes(0))
                    Next

                    exceptMins = CInt(columnMins - exception.Hours * 60)

                    If exceptMins > splits(splitNo).Span.Minutes Then exceptMins = splits(splitNo).Span.Minutes

                    If exceptMins > 0 Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

                Case modEnums.enmExceptType.OVER_HOURS_IN_A_SPLIT_BEFORE_BREAK

                    ' A role name that is not found in roles leaves the index at -1, which is
                    ' treated as a worked role.
                    Dim roleIndex As Integer = -1

                    If Not splits(splitNo).RoleType = "" Then

                        For rIndex As Integer = 0 To roles.Count - 1
                            If roles(rIndex).Name = splits(splitNo).RoleType Then
                                roleIndex = rIndex
                                Exit For
                            End If
                        Next

                    End If

                    Dim totalMins As Integer = splits(splitNo).Span.Minutes

                    ' Walks back over earlier splits that join end-to-start with no gap, adding
                    ' their minutes to get the unbroken block before a break. If the current
                    ' split's role is not worked, only its own minutes count.
                    If roleIndex = -1 OrElse roles(roleIndex).IsWorked Then
                        For j As Integer = splitNo To 1 Step -1

                            ' Any gap between splits counts as a break and ends the block.
                            If splits(j - 1).Span.EndTime <> splits(j).Span.StartTime Then Exit For

                            Dim prevRoleType As String = splits(j - 1).RoleType

                            Dim loopRoleIndex As Integer = -1

                            If prevRoleType <> "" Then
                                For rIndex As Integer = 0 To roles.Count - 1
                                    If roles(rIndex).Name = prevRoleType Then
                                        loopRoleIndex = rIndex
                                        Exit For
                                    End If
                                Next
                            End If

                            ' A non-worked role also ends the block, even with no gap.
                            If loopRoleIndex <> -1 AndAlso Not roles(loopRoleIndex).IsWorked Then Exit For

                            totalMins += splits(j - 1).Span.Minutes

                        Next
                    End If

                    ' Here exceptMins is written only when the block is over Hours, so a failed
                    ' test leaves the earlier value in place.
                    Dim overMins As Integer = CInt(totalMins - exception.Hours * 60)

                    If overMins > 0 Then

                        exceptMins = overMins

                        If exceptMins > splits(splitNo).Span.Minutes Then exceptMins = splits(splitNo).Span.Minutes

                        If exceptMins > 0 Then
                            shouldAddx = exception.AddAlso
                            checkAdd = True
                        End If

                    End If

                Case modEnums.enmExceptType.WORKED_THIS_DAY_LAST_4_WEEKS

                    ' Matches only when HasWorkedInLastFourWeeks finds minutes on each checked
                    ' day.
                    If HasWorkedInLastFourWeeks(periodGroup, weekDay) Then
                        shouldAddx = exception.AddAlso
                        checkAdd = True
                    End If

            End Select

            If checkAdd Then
                ' The loop returns at the first match, so shouldAddx and exceptMins belong to this
                ' exception.
                Return exception.Col
            End If

        Next

        ' No exception matched, so the caller sees False and an empty column name.
        exceptionFound = False

        Return ""

    End Function

End Module
End Namespace
