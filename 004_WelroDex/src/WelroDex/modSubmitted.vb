' Adjusts a two-week submitted pay spread (days 0 to 13) before it is paid out. Overtime splits
' that run past midnight are cut in two, column minutes are rounded up and held between minimum
' and maximum hours, role types that do not apply are cleared, and daily overtime is run with or
' without wrap rules. Minute changes never alter spans; they go to the first paid split of a day
' through rawMinsNoSpan, and a zero-length placeholder split is added when the day has none.
' Weekday and business-hour settings come from the shared _comodFiles.GarviDex.
Option Strict On
Option Explicit On
Option Compare Binary
Imports System.Data.SqlClient
Imports System.Windows.Forms.MessageBoxButtons
Imports System.Windows.Forms.MessageBoxIcon
Imports System.Windows.Forms.DialogResult
Imports System.IO.Compression
Namespace WelroDex
Partial Public Module modSubmitted
    ''' <summary>
    ''' For each of the 14 days of row r, every overtime paid split whose span contains 24:00 is
    ''' split in two. The original is cut to end at 24:00, and a new split with the same role,
    ''' department, allowance and flags is inserted after it and set to start at 24:00. For example,
    ''' OT 22:00–26:00 gives 22:00–24:00 and 24:00–26:00. Days whose weekday keeps the wrap are
    ''' skipped, and so are public-holiday days when keepWrapOnPubHols is set.
    ''' </summary>
    Private Sub SplitOvernightOtAtMidnight(ByRef tmpSubmitted As clSubmitted, ByVal r As Integer, ByVal keepWrapOnDay() As Boolean, ByVal keepWrapOnPubHols As Boolean, ByVal tmpScheduleRows As List(Of List(Of clPeriod)))
        For d As Integer = 0 To 13
            Dim doSplit As Boolean = True
            ' Mod 7 keeps the index within the seven weekday flags, so the same weekday in both
            ' weeks uses one flag.
            If keepWrapOnDay(ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, d) Mod 7) Then doSplit = False
            If keepWrapOnPubHols AndAlso HasPubHols(tmpScheduleRows(d)) Then doSplit = False

            If doSplit Then
                ' The loop runs backwards, so the split inserted at i + 1 is never visited again
                ' in the same pass.
                For i As Integer = tmpSubmitted.Rows(r).Days(d).PaidSplits.Count - 1 To 0 Step -1
                    Dim ro = tmpSubmitted.Rows(r).Days(d)
                    If ro.PaidSplits(i).IsOT AndAlso ro.PaidSplits(i).Span.Contains(New clTime(24, 0), False) Then
                        With ro.PaidSplits(i)
                            tmpSubmitted.Rows(r).Days(d).PaidSplits.Insert(i + 1, New clSubmitted.clPaidSplit(.Span, .RoleType, .Department, .AllowanceName, .IsOT, .IsPH, .optAllow))
                        End With
                        ro.PaidSplits(i).Span.EndTime = New clTime(24, 0)
                        ro.PaidSplits(i + 1).Span.StartTime = New clTime(24, 0)
                    End If
                    ro = Nothing
                Next i
            End If
        Next d
    End Sub

    ''' <summary>
    ''' Three passes run in order. Rounding comes first, so the minimum and maximum checks see
    ''' rounded minutes. For each column the minimum is then applied before the maximum. When
    ''' bIsPerPay is set, the per-day loops cover only days 0 to 6.
    ''' </summary>
    Private Sub ApplyMinMaxHoursRules(ByRef tmpSubmitted As clSubmitted, ByVal DepartmentName As String, ByVal bIsPerPay As Boolean)
        'Round up columns to whole hours
        For ColIDX As Integer = 0 To tmpSubmitted.Columns.Count - 1
            If tmpSubmitted.Columns(ColIDX).RoundUp Then
                For WeekIDX As Integer = 0 To tmpSubmitted.Rows.Count - 1
                    ' Covers 14 days normally, or only the first seven when bIsPerPay is set.
                    For dayIDX As Integer = 0 To If(Not bIsPerPay, 13, 6)
                        With tmpSubmitted.Rows(WeekIDX).Days(dayIDX)
                            Dim rawMins As Integer = CInt(tmpSubmitted.Rows(WeekIDX).GetSplitColumnMinutes(ColIDX, dayIDX))
                            If rawMins > 0 AndAlso rawMins Mod 60 <> 0 Then
                                ' Adds the minutes up to the next whole hour. For 130 minutes, 130
                                ' Mod 60 is 10, so 50 minutes are added. Days with zero minutes or
                                ' a whole hour are skipped.
                                Dim roundUpMins As Integer = 60 - rawMins Mod 60
                                If .PaidSplits.Count = 0 Then
                                    ' A zero-length placeholder split with the department name
                                    ' gives the extra minutes somewhere to be recorded on a day
                                    ' with no splits.
                                    .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", DepartmentName, "", False, False, Nothing))
                                End If
                                tmpSubmitted.Rows(WeekIDX).Days(dayIDX).PaidSplits(0).SplitColumnMinutes(ColIDX).rawMinsNoSpan += roundUpMins
                            End If
                        End With
                    Next dayIDX
                Next WeekIDX
            End If
        Next ColIDX

        For ColIDX As Integer = 0 To tmpSubmitted.Columns.Count - 1
            'Minimum hours
            If tmpSubmitted.Columns(ColIDX).MinHrs > 0 Then
                ' A per-week minimum is checked separately for days 0–6 and 7–13, and the second
                ' week only when the spread is not per-pay. A per-pay minimum treats all 14 days
                ' as one total. Otherwise the minimum applies to each day on its own.
                If tmpSubmitted.Columns(ColIDX).MinIsPerWeek Then
                    ApplyMinimumHours(tmpSubmitted, ColIDX, 0, 6)
                    If Not bIsPerPay Then
                        ApplyMinimumHours(tmpSubmitted, ColIDX, 7, 13)
                    End If
                ElseIf tmpSubmitted.Columns(ColIDX).MinIsPerPay Then
                    ApplyMinimumHours(tmpSubmitted, ColIDX, 0, 13)
                Else
                    For WeekIDX As Integer = 0 To tmpSubmitted.Rows.Count - 1
                        For dayIDX As Integer = 0 To CInt(IIf(Not bIsPerPay, 13, 6))
                            With tmpSubmitted.Rows(WeekIDX).Days(dayIDX)
                                Dim dayMins As Single = tmpSubmitted.Rows(WeekIDX).GetSplitColumnMinutes(ColIDX, dayIDX)
                                ' Days with no minutes are not raised to the minimum. With MinHrs
                                ' 3 and 100 minutes, the shortfall is 180 − 100 = 80 minutes.
                                If dayMins > 0 AndAlso dayMins / 60.0F < tmpSubmitted.Columns(ColIDX).MinHrs Then
                                    Dim shortfall As Single = tmpSubmitted.Columns(ColIDX).MinHrs * 60.0F - dayMins
                                    If .PaidSplits.Count = 0 Then
                                        .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", DepartmentName, "", False, False, Nothing))
                                    End If
                                    tmpSubmitted.Rows(WeekIDX).Days(dayIDX).PaidSplits(0).SplitColumnMinutes(ColIDX).rawMinsNoSpan += shortfall
                                End If
                            End With
                        Next dayIDX
                    Next WeekIDX
                End If
            End If

            'Maximum hours
            If tmpSubmitted.Columns(ColIDX).MaxHrs > 0 Then
                If tmpSubmitted.Columns(ColIDX).MaxIsPerWeek Then
                    ApplyMaximumHours(tmpSubmitted, ColIDX, 0, 6)
                    If Not bIsPerPay Then
                        ApplyMaximumHours(tmpSubmitted, ColIDX, 7, 13)
                    End If
                ElseIf tmpSubmitted.Columns(ColIDX).MaxIsPerPay Then
                    ApplyMaximumHours(tmpSubmitted, ColIDX, 0, 13)
                Else
                    For WeekIDX As Integer = 0 To tmpSubmitted.Rows.Count - 1
                        For dayIDX As Integer = 0 To CInt(IIf(Not bIsPerPay, 13, 6))
                            With tmpSubmitted.Rows(WeekIDX).Days(dayIDX)
                                Dim dayMins As Single = tmpSubmitted.Rows(WeekIDX).GetSplitColumnMinutes(ColIDX, dayIDX)
                                ' With MaxHrs 8 and 540 minutes, the excess is 540 − 480 = 60
                                ' minutes. It is taken off through a negative rawMinsNoSpan on
                                ' split 0.
                                If dayMins > 0 AndAlso dayMins / 60.0F > tmpSubmitted.Columns(ColIDX).MaxHrs Then
                                    Dim excess As Single = dayMins - tmpSubmitted.Columns(ColIDX).MaxHrs * 60.0F
                                    If .PaidSplits.Count = 0 Then
                                        .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", DepartmentName, "", False, False, Nothing))
                                    End If
                                    tmpSubmitted.Rows(WeekIDX).Days(dayIDX).PaidSplits(0).SplitColumnMinutes(ColIDX).rawMinsNoSpan -= excess
                                End If
                            End With
                        Next dayIDX
                    Next WeekIDX
                End If
            End If
        Next ColIDX
    End Sub

    ''' <summary>
    ''' For each row, this sums the column's minutes over every split from startDay to endDay and
    ''' notes the last day with positive minutes. If the total is positive but below MinHrs, the
    ''' shortfall goes onto split 0 of that last day. For example, MinHrs 20 and 900 minutes adds
    ''' 300 minutes. A positive total means some split had positive minutes, so lastDay is a real
    ''' day and it has a split 0.
    ''' </summary>
    Private Sub ApplyMinimumHours(ByRef tmpSubmitted As clSubmitted, ByVal ColIDX As Integer, ByVal startDay As Integer, ByVal endDay As Integer)
        For WeekIDX As Integer = 0 To tmpSubmitted.Rows.Count - 1
            Dim lastDay As Integer = -1
            Dim total As Single = 0
            For dayIDX As Integer = startDay To endDay
                For i As Integer = 0 To tmpSubmitted.Rows(WeekIDX).Days(dayIDX).PaidSplits.Count - 1
                    Dim mins As Single = tmpSubmitted.Rows(WeekIDX).Days(dayIDX).PaidSplits(i).SplitColumnMinutes(ColIDX).rawGetMinutes()
                    If mins > 0 Then lastDay = dayIDX
                    total += mins
                Next i
            Next dayIDX

            If total > 0 AndAlso total / 60.0F < tmpSubmitted.Columns(ColIDX).MinHrs Then
                Dim shortfall As Single = tmpSubmitted.Columns(ColIDX).MinHrs * 60.0F - total
                tmpSubmitted.Rows(WeekIDX).Days(lastDay).PaidSplits(0).SplitColumnMinutes(ColIDX).rawMinsNoSpan += shortfall
            End If
        Next WeekIDX
    End Sub

    ''' <summary>
    ''' This works like ApplyMinimumHours, but removes any minutes above MaxHrs from the last day
    ''' that had minutes. There is no positive-total check. The only callers shown run it when
    ''' MaxHrs is above zero, so an excess means the total is positive and lastDay has been set.
    ''' </summary>
    Private Sub ApplyMaximumHours(ByRef tmpSubmitted As clSubmitted, ByVal ColIDX As Integer, ByVal startDay As Integer, ByVal endDay As Integer)
        For WeekIDX As Integer = 0 To tmpSubmitted.Rows.Count - 1
            Dim lastDay As Integer = -1
            Dim total As Single = 0
            For dayIDX As Integer = startDay To endDay
                For i As Integer = 0 To tmpSubmitted.Rows(WeekIDX).Days(dayIDX).PaidSplits.Count - 1
                    Dim mins As Single = tmpSubmitted.Rows(WeekIDX).Days(dayIDX).PaidSplits(i).SplitColumnMinutes(ColIDX).rawGetMinutes()
                    If mins > 0 Then lastDay = dayIDX
                    total += mins
                Next i
            Next dayIDX

            If total / 60.0F > tmpSubmitted.Columns(ColIDX).MaxHrs Then
                Dim excess As Single = total - tmpSubmitted.Columns(ColIDX).MaxHrs * 60.0F
                tmpSubmitted.Rows(WeekIDX).Days(lastDay).PaidSplits(0).SplitColumnMinutes(ColIDX).rawMinsNoSpan -= excess
            End If
        Next WeekIDX
    End Sub

    ''' <summary>
    ''' Builds a new list of the splits whose span has a nonzero length and whose role is not in
    ''' excludedRoles. The input list is not changed, and its order is kept.
    ''' </summary>
    Private Function FilterCountableSplits(ByVal splits As List(Of clSubmitted.clPaidSplit), ByVal excludedRoles As List(Of String)) As List(Of clSubmitted.clPaidSplit)
        Dim result As New List(Of clSubmitted.clPaidSplit)
        For i As Integer = 0 To splits.Count - 1
            If splits(i).Span.StartTime <> splits(i).Span.EndTime AndAlso Not excludedRoles.Contains(splits(i).RoleType) Then
                result.Add(splits(i))
            End If
        Next i
        Return result
    End Function

    ''' <summary>
    ''' Clears a paid split's role when the role is not in tmpRoles, or when it does not match the
    ''' split's public-holiday flag. A PH split cannot keep a not-for-PH role, and a non-PH split
    ''' cannot keep a PH-only role. When the group uses overtime, roles marked as OT (with or
    ''' without rules) set IsOT. This only ever turns IsOT on, never off.
    ''' </summary>
    Private Sub ValidatePaidSplitRoles(ByRef tmpSubmitted As clSubmitted, ByVal r As Integer, ByVal grp As clGroups.clGroup, ByVal tmpRoles As List(Of clGroups.clRole))
        For d As Integer = 0 To 13
            For pc As Integer = tmpSubmitted.Rows(r).Days(d).PaidSplits.Count - 1 To 0 Step -1
                With tmpSubmitted.Rows(r).Days(d).PaidSplits(pc)
                    If .RoleType <> "" Then
                        Dim ri As Integer = FindRoleIndex(tmpRoles, .RoleType)
                        If ri = -1 Then
                            .RoleType = ""
                        ElseIf (.IsPH AndAlso tmpRoles(ri).ApplicNotPH) OrElse (Not .IsPH AndAlso tmpRoles(ri).ApplicPHOnly) Then
                            .RoleType = ""
                        ElseIf grp.OT.Use Then
                            If tmpRoles(ri).RoleOpt = modEnums.enmRoleOptions.MARK_AS_OT OrElse tmpRoles(ri).RoleOpt = modEnums.enmRoleOptions.MARK_AS_OT_AND_USE_RULES Then
                                .IsOT = True
                            End If
                        End If
                    End If
                End With
            Next pc
        Next d
    End Sub

    ''' <summary>
    ''' Applies the same role checks to a pay-spread row. Here a split counts as public holiday when
    ''' its span overlaps, by more than zero minutes, any period listed for that day in tmpRows.
    ''' Unknown roles are cleared, and so are roles whose PH-only or not-PH setting conflicts with
    ''' that overlap.
    ''' </summary>
    Private Sub ValidateSpreadSplitRoles(ByRef ps As clPaySpread.clRow, ByVal tmpGroup As clGroups.clGroup, ByVal tmpRoles As List(Of clGroups.clRole), ByVal tmpRows As List(Of List(Of clPeriod)))

        For d As Integer = 0 To 13
            For pc As Integer = ps.Days(d).Splits.Count - 1 To 0 Step -1
                With ps.Days(d).Splits(pc)
                    If .RoleType <> "" Then
                        Dim ri As Integer = FindRoleIndex(tmpRoles, .RoleType)
                        If ri = -1 Then
                            .RoleType = ""
                        ElseIf tmpRoles(ri).ApplicPHOnly OrElse tmpRoles(ri).ApplicNotPH Then
                            Dim hasOverlap As Boolean = False
                            For phPos = 0 To tmpRows(d).Count - 1
                                If tmpRows(d)(phPos).OverlapMinutes(.Span) > 0 Then
                                    hasOverlap = True
                                    Exit For
                                End If
                            Next phPos
                            If (hasOverlap AndAlso tmpRoles(ri).ApplicNotPH) OrElse (Not hasOverlap AndAlso tmpRoles(ri).ApplicPHOnly) Then
                                .RoleType = ""
                            End If
                        End If
                    End If
                End With
            Next pc
        Next d
    End Sub

    ''' <summary>
    ''' A linear search returns the first role with an exact name match, or -1 when there is none.
    ''' Option Compare Binary makes the match case-sensitive, and with duplicate names the first one
    ''' wins.
    ''' </summary>
    Private Function FindRoleIndex(tmpRoles As List(Of clGroups.clRole), roleType As String) As Integer
        For i = 0 To tmpRoles.Count - 1
            If tmpRoles(i).Name = roleType Then
                Return i
            End If
        Next i
        Return -1
    End Function

    ''' <summary>
    ''' Collects the names of roles that count toward daily OT, then runs RunAdjustOT for each of
    ''' the 14 days. One two-element cntOT array is shared by all days. cntOTAP comes from the
    ''' caller and is updated through ByRef.
    ''' </summary>
    Private Sub ApplyDailyWrapRules(ByVal bApply As Boolean, ByVal Wrap_On_DailyOT As DailyShiftList, ByRef tmpPaySpread As clSubmitted,
                                       ByVal PayIndex As Integer, ByVal tmpScheduleRows As List(Of List(Of clPeriod)), ByVal pg As clGroups.clPayGroup, ByVal grp As clGroups.clGroup,
                                       ByVal cl As clSubmitted.clDay, ByVal tmpRoles As List(Of clGroups.clRole), ByRef cntOTAP() As Integer)
        Dim strCountsToOTDaily As New List(Of String)
        For i = 0 To tmpRoles.Count - 1
            If tmpRoles(i).CountsToOTDaily Then
                strCountsToOTDaily.Add(tmpRoles(i).Name)
            End If
        Next i

        Dim cntOT(1) As Integer
        ' Wrap handling starts on only when the pay group does not keep wrapped penalties on the
        ' same day and business hours include midnight.
        Dim supressWrapRules = Not pg.KeepWrappedPenaltiesOnSameDay AndAlso BusinessHoursIncludeMidnight(_comodFiles.GarviDex)
        For d As Integer = 0 To 13
            Dim tmp = supressWrapRules
            If tmp Then
                ' A weekday that keeps its wrap, or a public-holiday day when KeepWrapOnPubHols is
                ' set, turns wrap handling off for that day.
                If pg.KeepWrapOnDayIndex(ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, d) Mod 7) Then tmp = False
                If pg.KeepWrapOnPubHols AndAlso HasPubHols(tmpScheduleRows(d)) Then tmp = False
            End If

            ' When ApplyWrapRulesToOT is not set, wrap handling is off for every day, whatever the
            ' checks above decided.
            If Not pg.ApplyWrapRulesToOT Then tmp = False

            RunAdjustOT(bApply, Wrap_On_DailyOT, tmpPaySpread, PayIndex, d, pg, grp, cl, strCountsToOTDaily, cntOTAP, cntOT, tmp, False)
            ' A second RunAdjustOT pass, with both final flags True, is made only on days where
            ' wrap handling is still on.
            If tmp Then RunAdjustOT(bApply, Wrap_On_DailyOT, tmpPaySpread, PayIndex, d, pg, grp, cl, strCountsToOTDaily, cntOTAP, cntOT, True, True)
        Next
    End Sub

    ''' <summary>
    ''' Returns a clPeriod built from the given period, with its end capped at 1440 minutes (24:00).
    ''' For example, an end of 1560 (26:00) becomes 1440, while ends at or before midnight are left
    ''' as they are.
    ''' </summary>
    Private Function CopyPeriodCappedAtMidnight(ByVal period As clPeriod) As clPeriod
        Dim tmp As New clPeriod(period)
        If period.EndTime.MinutesSinceMidnight > 1440 Then
            tmp.EndTime.MinutesSinceMidnight = 1440
        End If
        Return tmp
    End Function

    Friend Function GetSettingByIndex(ByVal id As Integer) As Object
        ' Returns the message text stored under id in the string table.
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Function GetPath(ByVal paths As Object, ByVal firstKey As Object, ByVal secondKey As Object) As Object
        ' Passes all three arguments straight to RosterHelpers.GetPath and returns its result.
        Return Global.CompilerShims.RosterHelpers.GetPath(paths, firstKey, secondKey)
    End Function

    ''' <summary>Whether the day has public-holiday parts (its list of holiday periods is not empty).</summary>
    Private Function HasPubHols(ByVal dayParts As List(Of clPeriod)) As Boolean
        ' A Nothing list counts as having no public holidays, so this returns False instead of
        ' throwing.
        Return dayParts IsNot Nothing AndAlso dayParts.Count > 0
    End Function

    ''' <summary>The maker named in the program's messages, as set in the assembly information.</summary>
    Private ReadOnly Property vbGlobalCompanyName As String
        Get
            Return My.Application.Info.CompanyName
        End Get
    End Property
End Module
End Namespace
