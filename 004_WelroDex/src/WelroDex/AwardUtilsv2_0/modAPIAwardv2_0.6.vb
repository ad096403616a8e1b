' Works out overtime for one staff member's collated two-week timesheet row and then reapplies pay
' rules to the overtime splits. AccumulateOvertime picks the configured thresholds and walks days
' 0 to 13, passing a running minute total to MarkOvertimeMinutes. MergeAdjacentSplits2 can then
' join touching overtime splits. ExtractOvertimeSplits handles overtime splits by role: it moves
' some of them into a per-day override list and reruns role rules on the others through
' ApplyRoleRules. ApplyRoleRules, ApplyRulesToDay and ApplyRulesToSplit then narrow the work from
' one day to one split before ProcessDayRules is called.
Imports ObsaTo.Core
Imports WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0
Imports WelroDex.AwardUtilsv2_0.modAPIAwardDailyShiftv2_0
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0

Namespace WelroDex.AwardUtilsv2_0


    Partial Public Module modAPIAwardv2_0

        Partial Public Class Interpreter

            ''' <summary>
            ''' Checks each overtime period in a fixed order (weekly, fortnightly, then 2, 4 or 8
            ''' weeks) against staffRow, whose Days are indexed 0 to 13 from dCurStartDate. The
            ''' weekly and fortnightly passes can both mark the same row. Of the 2, 4 and 8 week
            ''' passes, only the first one that is enabled runs, because each ends with Exit Sub. If
            ''' no threshold is set, nothing is marked.
            ''' </summary>
            Private Sub AccumulateOvertime(ByVal dCurStartDate As Date, ByVal staff As StaffListItem, ByRef staffRow As CollatedTimesheetRow, ByVal grp As Group, ByVal baseTimesheets As EightFourTwoWeekBaseTS, ByVal roleInOT As List(Of Role), ByVal salExtLeaveDescrp As String)

                ' A threshold of -1 means the period is off. Weekly and fortnightly only need a
                ' value above -1. The 2, 4 and 8 week thresholds also need their pay-group switch
                ' turned on.
                Dim calcWkFromRules As Boolean = False
                If grp.OT.AftMinsWk > -1 Then
                    calcWkFromRules = True
                ElseIf grp.OT.AftMinsFN > -1 Then
                    calcWkFromRules = True
                ElseIf _timesheet.PayGroups.UseTwoWkOT AndAlso grp.OT.AftMins2Wk <> -1 Then
                    calcWkFromRules = True
                ElseIf _timesheet.PayGroups.UseFourWkOT AndAlso grp.OT.AftMins4Wk <> -1 Then
                    calcWkFromRules = True
                ElseIf _timesheet.PayGroups.UseEightWkOT AndAlso grp.OT.AftMins8Wk <> -1 Then
                    calcWkFromRules = True
                End If

                If calcWkFromRules = True Then

                    ' We only want to figure out which roles
                    ' count towards OT if we have OT rules.

                    Dim roleNamesThatCount As New List(Of String)
                    ' Each period has its own list of role names, so one role can count towards
                    ' weekly overtime but not fortnightly overtime. These lists are only built
                    ' when at least one threshold is active.
                    Dim roleNamesThatCountFN As New List(Of String)
                    Dim roleNamesThatCount2Wk As New List(Of String)
                    Dim roleNamesThatCount4Wk As New List(Of String)
                    Dim roleNamesThatCount8Wk As New List(Of String)
                    For iro As Integer = 0 To roleInOT.Count - 1
                        Dim curRole As Role = roleInOT(iro)

                        If curRole.CountsToOTWeekly = True Then
                            roleNamesThatCount.Add(curRole.Name)
                        End If

                        If curRole.CountsToOTFN = True Then
                            roleNamesThatCountFN.Add(curRole.Name)
                        End If

                        If curRole.CountsToOT2Wkly = True Then
                            roleNamesThatCount2Wk.Add(curRole.Name)
                        End If

                        If curRole.CountsToOT4Wkly = True Then
                            roleNamesThatCount4Wk.Add(curRole.Name)
                        End If

                        If curRole.CountsToOT8Wkly = True Then
                            roleNamesThatCount8Wk.Add(curRole.Name)
                        End If
                    Next

                    ' These rows come from the longer base timesheets and hold earlier work for
                    ' the same StaffCode. A row stays Nothing if the staff member is missing from
                    ' that dictionary or if baseTimesheets is Nothing. In that case no earlier
                    ' minutes are carried in.
                    Dim weeklyRow2W As CollatedTimesheetRow = Nothing
                    Dim weeklyRow4W As CollatedTimesheetRow = Nothing
                    Dim weeklyRow8W As CollatedTimesheetRow = Nothing

                    If baseTimesheets IsNot Nothing Then
                        With baseTimesheets
                            .TwoWeekTS.TryGetValue(staffRow.StaffCode, weeklyRow2W)
                            .FourWeekTS.TryGetValue(staffRow.StaffCode, weeklyRow4W)
                            .EightWeekTS.TryGetValue(staffRow.StaffCode, weeklyRow8W)
                        End With
                    End If

                    ' ------------------------------------------------------------------
                    '     Hrs/Week
                    ' ------------------------------------------------------------------
                    If grp.OT.AftMinsWk > -1 Then

                        ' A group that allows overrides replaces the threshold with the staff
                        ' member's own hours, converted to minutes. Example: FixedHours 38 gives
                        ' 2280 minutes. The second check only applies when the group uses fixed
                        ' hours.
                        Dim mins As Integer = grp.OT.AftMinsWk
                        If grp.OT.AllowOverride = True AndAlso
                        UsesFixedHours(grp) = False AndAlso
                        staff.FixedHours > 0 Then
                            mins = staff.FixedHours * 60
                        End If
                        If grp.OT.AllowOverride = True AndAlso
                        UsesFixedHours(grp) = True AndAlso
                        staff.OverrideOvertimeHours > 0 Then
                            mins = staff.OverrideOvertimeHours * 60
                        End If

                        ' A day index above zero moves the weekly window so it no longer starts on
                        ' day 0. The 2-week base row supplies the minutes carried in before that
                        ' point.
                        If grp.OT.CalcOTFromDayIndex > 0 Then

                            AccumulateOvertimeFromDayIndex(dCurStartDate, staffRow, grp, weeklyRow2W, roleNamesThatCount, mins)

                        Else

                            ' Treats the fortnight as two separate weeks. Week two can have its
                            ' own limit (AftMinsWk2). sumMins is set back to zero at each week
                            ' boundary, so each week's threshold counts from zero.
                            Dim sumMins As Integer
                            For jkj = 0 To 1
                                If jkj = 1 AndAlso grp.OT.AftMinsWk2 > -1 Then
                                    mins = grp.OT.AftMinsWk2
                                End If
                                sumMins = 0
                                For jki = 0 To 6
                                    ' The day index is week*7 + weekday. For example, week 1
                                    ' weekday 2 gives day 9.
                                    MarkOvertimeMinutes(dCurStartDate, staffRow, (jkj * 7) + jki, roleNamesThatCount, mins, sumMins)
                                Next
                            Next
                        End If
                    End If

                    ' ------------------------------------------------------------------
                    '     Hrs/FN
                    ' ------------------------------------------------------------------
                    If grp.OT.AftMinsFN > -1 Then
                        ' sumMins starts at zero here, because VB initialises local Integers to
                        ' zero. No earlier minutes are carried in for the fortnightly threshold.
                        Dim sumMins As Integer
                        Dim mins As Integer = grp.OT.AftMinsFN
                        ' Same override rule as the weekly pass, written as one condition.
                        ' Fixed-hours groups use OverrideOvertimeHours, and other groups use
                        ' FixedHours. Each only applies when it is above zero.
                        If grp.OT.AllowOverride = True AndAlso
                         (UsesFixedHours(grp) = True AndAlso
                         staff.OverrideOvertimeHours > 0 OrElse
                         UsesFixedHours(grp) = False AndAlso
                         staff.FixedHours > 0) Then
                            If UsesFixedHours(grp) = True Then
                                mins = staff.OverrideOvertimeHours * 60
                            Else
                                mins = staff.FixedHours * 60
                            End If
                            ' For staff whose leave description is one of these four exact
                            ' strings, the override hours are treated as weekly and doubled to
                            ' cover the fortnight. Example: 38 hours gives 2280 minutes, which
                            ' becomes 4560. The match is case- and spelling-exact.
                            If (New List(Of String) From {"Nurse (ANF) 2017",
                                 "Nurse Practitioner (NP) 2017",
                                 "Nurse Students 2017",
                                 "Assistant in Nursing (AIN) 2017"}).Contains(salExtLeaveDescrp) = True Then
                                ' A group with a fortnightly salaried calc keeps the override
                                ' hours as they are, so those hours are already taken to be
                                ' fortnightly.
                                Dim salaryCalc As Boolean = False
                                For iC As Integer = 0 To grp.Calc.Count - 1
                                    If grp.Calc(iC).Type = CalcType.Salaried_fortnightly Then
                                        salaryCalc = True
                                        Exit For
                                    End If
                                Next

                                If salaryCalc = False Then
                                    mins *= 2
                                End If
                            End If
                        End If
                        ' Marks all 14 days against one running total, using the roles that count
                        ' towards fortnightly overtime.
                        For i = 0 To 13
                            MarkOvertimeMinutes(dCurStartDate, staffRow, i, roleNamesThatCountFN, mins, sumMins)
                        Next
                    End If

                    ' ------------------------------------------------------------------
                    '     Hrs/2Wk
                    ' ------------------------------------------------------------------
                    If _timesheet.PayGroups.UseTwoWkOT = True AndAlso
                        grp.OT.AftMins2Wk <> -1 Then
                        ' The threshold is chosen the same way as for the weekly pass, but
                        ' starting from the 2-week limit.
                        Dim mins As Integer = grp.OT.AftMins2Wk
                        If grp.OT.AllowOverride = True AndAlso
                        UsesFixedHours(grp) = False AndAlso
                        staff.FixedHours > 0 Then
                            mins = staff.FixedHours * 60
                        End If
                        If grp.OT.AllowOverride = True AndAlso
                        UsesFixedHours(grp) = True AndAlso
                        staff.OverrideOvertimeHours > 0 Then
                            mins = staff.OverrideOvertimeHours * 60
                        End If
                        ' The total starts with the counted minutes from all 14 days of the 2-week
                        ' base row. Example: 4000 earlier minutes against a 4560 limit leaves 560
                        ' minutes before this row's time is marked as overtime.
                        Dim sumMins As Integer = 0
                        If weeklyRow2W IsNot Nothing Then
                            For i = 0 To 13
                                sumMins += weeklyRow2W.Days(i).TotalMinutes(roleNamesThatCount2Wk, False)
                            Next
                        End If
                        For i = 0 To 13
                            MarkOvertimeMinutes(dCurStartDate, staffRow, i, roleNamesThatCount2Wk, mins, sumMins)
                        Next
                        ' Returning here stops the 4 and 8 week passes from marking overtime a
                        ' second time in this run.
                        Exit Sub
                    End If

                    ' ------------------------------------------------------------------
                    '     Hrs/4Wk
                    ' ------------------------------------------------------------------
                    If _timesheet.PayGroups.UseFourWkOT = True AndAlso
                        grp.OT.AftMins4Wk <> -1 Then
                        ' Same logic as the 2-week pass, but it uses the 4-week limit, the 4-week
                        ' role list and the 4-week base row.
                        Dim mins As Integer = grp.OT.AftMins4Wk
                        If grp.OT.AllowOverride = True AndAlso
                        UsesFixedHours(grp) = False AndAlso
                        staff.FixedHours > 0 Then
                            mins = staff.FixedHours * 60
                        End If
                        If grp.OT.AllowOverride = True AndAlso
                        UsesFixedHours(grp) = True AndAlso
                        staff.OverrideOvertimeHours > 0 Then
                            mins = staff.OverrideOvertimeHours * 60
                        End If
                        Dim sumMins As Integer = 0
                        If weeklyRow4W IsNot Nothing Then
                            ' Only days 0 to 13 of the 4-week base row are added to the carry-in.
                            For i = 0 To 13
                                sumMins += weeklyRow4W.Days(i).TotalMinutes(roleNamesThatCount4Wk, False)
                            Next
                        End If
                        For i = 0 To 13
                            MarkOvertimeMinutes(dCurStartDate, staffRow, i, roleNamesThatCount4Wk, mins, sumMins)
                        Next
                        ' Returning here skips the 8-week pass whenever the 4-week pass has run.
                        Exit Sub
                    End If

                    ' ------------------------------------------------------------------
                    '     Hrs/8Wk
                    ' ------------------------------------------------------------------
                    If _timesheet.PayGroups.UseEightWkOT = True AndAlso grp.OT.AftMins8Wk <> -1 Then
                        ' This is the last option, and it only runs when neither the 2 nor the 4
                        ' week pass ran.
                        Dim mins As Integer = grp.OT.AftMins8Wk
                        If grp.OT.AllowOverride = True AndAlso
                        UsesFixedHours(grp) = False AndAlso
                        staff.FixedHours > 0 Then
                            mins = staff.FixedHours * 60
                        End If
                        If grp.OT.AllowOverride = True AndAlso
                        UsesFixedHours(grp) = True AndAlso
                        staff.OverrideOvertimeHours > 0 Then
                            mins = staff.OverrideOvertimeHours * 60
                        End If
                        Dim sumMins As Integer = 0
                        If weeklyRow8W IsNot Nothing Then
                            For i = 0 To 13
                                sumMins += weeklyRow8W.Days(i).TotalMinutes(roleNamesThatCount8Wk, False)
                            Next
                        End If
                        For i = 0 To 13
                            MarkOvertimeMinutes(dCurStartDate, staffRow, i, roleNamesThatCount8Wk, mins, sumMins)
                        Next
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Moves the weekly overtime window so it starts at day index k (CalcOTFromDayIndex).
            ''' Days before k finish the previous window, using minutes carried in from cr2w. Days k
            ''' to 6+k form one seven-day window, so with k=3 that is days 3 to 9. That window ends
            ''' at 6+k, one day before 7+k, where the carry-in range from the 2-week row begins.
            ''' </summary>
            Private Sub AccumulateOvertimeFromDayIndex(ByVal startDate As Date, ByRef crWk As CollatedTimesheetRow, ByVal grp As Group, ByVal cr2w As CollatedTimesheetRow, roleNamesThatCount As List(Of String), ByVal acOTMins As Integer)
                Dim sumMins As Integer
                ' ------------------
                '   Calc by day index
                ' ------------------
                sumMins = 0
                If cr2w IsNot Nothing Then
                    ' Carry-in comes from the tail of the 2-week row. Example: with index 3, days
                    ' 10 to 13 are summed and count against days 0 to 2 of this row.
                    For iday = 7 + grp.OT.CalcOTFromDayIndex To 13
                        sumMins += cr2w.Days(iday).TotalMinutes(roleNamesThatCount, False)
                    Next
                End If
                ' Days 0 to k-1 use the starting threshold, acOTMins, against the carried-in
                ' total. If cr2w is Nothing, the carry-in is zero.
                For i = 0 To grp.OT.CalcOTFromDayIndex - 1
                    MarkOvertimeMinutes(startDate, crWk, i, roleNamesThatCount, acOTMins, sumMins)
                Next
                ' A new window starts here, so the total is set back to zero. From this point the
                ' week-two limit applies if one is set.
                sumMins = 0
                If grp.OT.AftMinsWk2 > -1 Then
                    acOTMins = grp.OT.AftMinsWk2
                End If
                ' These two loops share sumMins, so days k to 6 and days 7 to 6+k add up as one
                ' window.
                For i = grp.OT.CalcOTFromDayIndex To 6
                    MarkOvertimeMinutes(startDate, crWk, i, roleNamesThatCount, acOTMins, sumMins)
                Next
                For i = 7 To 6 + grp.OT.CalcOTFromDayIndex
                    MarkOvertimeMinutes(startDate, crWk, i, roleNamesThatCount, acOTMins, sumMins)
                Next
            End Sub

            ''' <summary>
            ''' Addresses Roster-1202
            ''' </summary>
            Private Sub MergeAdjacentSplits2(ByRef crWk As CollatedTimesheetRow)

                ' Checks every day of the fortnight. Days with no shift are skipped.
                For dayIdx As Integer = 0 To 13
                    If crWk.Days(dayIdx).Shift IsNot Nothing Then
                        ' Goes backwards so that RemoveAt does not shift splits that have not been
                        ' checked yet. It also lets a chain fold into its first split. Example:
                        ' 9-10, 10-11 and 11-12 first merge into 9-10 and 10-12, and then into
                        ' 9-12.
                        For splitIdx As Integer = crWk.Days(dayIdx).Shift.Splits.Count - 1 To 1 Step -1
                            With crWk.Days(dayIdx).Shift
                                ' Only joins overtime splits that touch end to start and match on
                                ' public-holiday flag, department, role and optional allowances.
                                ' Any difference keeps them as separate splits.
                                If .Splits(splitIdx).IsOT = True AndAlso
                                   .Splits(splitIdx - 1).IsOT = True AndAlso
                                   .Splits(splitIdx).IsPH = .Splits(splitIdx - 1).IsPH AndAlso
                                   .Splits(splitIdx).StartTime = .Splits(splitIdx - 1).EndTime AndAlso
                                   .Splits(splitIdx).Department = .Splits(splitIdx - 1).Department AndAlso
                                   .Splits(splitIdx).Role = .Splits(splitIdx - 1).Role AndAlso
                                   AreOptAllowancesEqual(.Splits(splitIdx).Opt, .Splits(splitIdx - 1).Opt) Then
                                    ' The earlier split takes over the later split's end time
                                    ' before the later one is removed.
                                    .Splits(splitIdx - 1).EndTime = .Splits(splitIdx).EndTime
                                    .Splits.RemoveAt(splitIdx)
                                End If
                            End With
                        Next
                    End If
                Next

            End Sub

            ''' <summary>
            ''' Compares two optional-allowance lists by position, checking OptId and Val. The same
            ''' items in a different order count as different. An empty list and Nothing count as
            ''' different. Two Nothing lists count as equal.
            ''' </summary>
            Private Function AreOptAllowancesEqual(ByVal IN1 As List(Of OptAllowance.Input),
                                                   ByVal IN2 As List(Of OptAllowance.Input)) As Boolean

                ' Check for both NULL
                If IN1 Is Nothing Then
                    If IN2 Is Nothing Then
                        Return True
                    End If
                    Return False
                End If

                ' A NULL, but not both
                If IN2 Is Nothing Then
                    Return False
                End If

                ' OK, both have values

                If IN1.Count <> IN2.Count Then
                    ' A different count settles the answer before any items are compared.
                    Return False
                End If

                ' Stops at the first pair that differs.
                For idx As Integer = 0 To IN1.Count - 1
                    Dim I1 As OptAllowance.Input = IN1(idx)
                    Dim I2 As OptAllowance.Input = IN2(idx)

                    If I1.OptId <> I2.OptId Then
                        Return False
                    End If

                    If I1.Val <> I2.Val Then
                        Return False
                    End If
                Next

                Return True

            End Function

            ''' <summary>
            ''' Addresses Roster-1233 (theoretically)
            ''' </summary>
            Private Sub ExtractOvertimeSplits(ByVal wsArgs As AwardContext,
                                              ByVal staffWkSd As Date,
                                              ByVal sds As DailyShiftList,
                                              ByRef crWk As CollatedTimesheetRow,
                                              ByRef crSplits As List(Of List(Of Timesheet.PHPart)),
                                              ByVal grp As Group,
                                              ByVal sRolesInOT As List(Of Role),
                                              ByRef sldOverridesNormal As List(Of Timesheet.Split)(),
                                              ByVal bKeepWrap As Boolean)

                ' Wrapped splits are only handled this way when the pay group does not keep
                ' wrapped penalties on the same day and business hours cross midnight. The result
                ' is passed on to ApplyRoleRules as its starting keep-wrapped flag.
                Dim okToDealWithKeepWrappedOnSameDay As Boolean = Not _timesheet.PayGroups.KeepWrappedPenaltiesOnSameDay

                If okToDealWithKeepWrappedOnSameDay = True Then
                    okToDealWithKeepWrappedOnSameDay = BusinessHoursIncludeMidnight(GetGarviDexSettings())
                End If

                ' The caller's sldOverridesNormal array must hold at least 14 slots. Each day's
                ' slot is replaced with a new list every time, so results from earlier calls are
                ' dropped.
                For u = 0 To 13

                    sldOverridesNormal(u) = New List(Of Timesheet.Split)
                    If crWk.Days(u).Shift IsNot Nothing Then

                        ' Goes backwards because matching splits are removed from the day in this
                        ' pass.
                        For v = crWk.Days(u).Shift.Splits.Count - 1 To 0 Step -1
                            Dim sp As Timesheet.Split = crWk.Days(u).Shift.Splits(v)
                            If sp.IsOT = True AndAlso sp.Role <> "" Then
                                Dim roleIdx As Integer = IndexOfRole(_timesheet.PayGroups, sp.Role, grp.Name)
                                ' If the role is no longer found for this group, the split's role
                                ' is cleared. The second pass then skips it, because it only
                                ' handles splits with a role.
                                If roleIdx = -1 Then
                                    ' since this role no longer appears on this pay group, let's just make it a standard role
                                    sp.Role = ""
                                Else
                                    ' A REMOVE role that applies to this group moves the split out
                                    ' of the day and into the override list for that day index.
                                    ' Which copy method is used depends on FASTER: APIClone, or a
                                    ' JSON serialise and deserialise round trip.
                                    If _timesheet.PayGroups.Roles(roleIdx).ApplicGroups.Contains(grp.Name) AndAlso
                                    _timesheet.PayGroups.Roles(roleIdx).InOT = RoleOTOption.REMOVE Then
                                        ' must be being used in other pay groups to overwrite the daily
                                        ' rules for the overtime pay ... so let's record that and overwrite
                                        ' the daily rule for OT too
                                        If FASTER = True Then
                                            sldOverridesNormal(u).Add(APIClone(Of Timesheet.Split)(
                                                crWk.Days(u).Shift.Splits(v)))
                                        Else
                                            sldOverridesNormal(u).Add(JSONDeserialise(Of Timesheet.Split)(
                                                JSONSerialise(crWk.Days(u).Shift.Splits(v))))
                                        End If
                                        ' The split is removed only after it has been added to the
                                        ' override list.
                                        crWk.Days(u).Shift.Splits.RemoveAt(v)
                                    End If
                                End If
                            End If
                        Next


                        ' Goes forwards over the splits left after the REMOVE pass, so the indices
                        ' match that list.
                        For v = 0 To crWk.Days(u).Shift.Splits.Count - 1
                            Dim sp As Timesheet.Split = crWk.Days(u).Shift.Splits(v)
                            If sp.IsOT = True AndAlso sp.Role <> "" Then
                                Dim roleIdx As Integer = IndexOfRole(_timesheet.PayGroups, sp.Role, grp.Name)
                                If roleIdx = -1 Then
                                    sp.Role = ""
                                Else
                                    Dim curRole As Role = _timesheet.PayGroups.Roles(roleIdx)
                                    ' A role that does not list this pay group in ApplicGroups is
                                    ' left as it is.
                                    If curRole.ApplicGroups.Contains(grp.Name) = True Then
                                        Select Case _timesheet.PayGroups.Roles(roleIdx).InOT

                                            Case RoleOTOption.USE_RULES,
                                             RoleOTOption.USE_RULES_AND_PROCESS_NORMAL_OT_RULES

                                                ' Both rule-based options use the role's overtime
                                                ' rule sets. The call only targets split v, and
                                                ' passes bOnlyDoOverriddenSplit as True so the split
                                                ' keeps its role name when the rules are processed.
                                                ApplyRoleRules(wsArgs,
                                                               staffWkSd, crSplits,
                                                               okToDealWithKeepWrappedOnSameDay,
                                                               False, sds,
                                                               sRolesInOT,
                                                               True, crWk, u,
                                                               curRole.OTRules, curRole.OTPHRules,
                                                               curRole.UseOTPHRules, bKeepWrap,
                                                               v, True, False, False, False)

                                            ' For this option, the role's normal rules and
                                            ' public-holiday rules are used instead of its
                                            ' overtime sets.
                                            Case RoleOTOption.USE_SAME_RULES_AS_WHEN_NOT_IN_OT
                                                ApplyRoleRules(wsArgs,
                                                               staffWkSd, crSplits,
                                                               okToDealWithKeepWrappedOnSameDay,
                                                               False, sds,
                                                               sRolesInOT,
                                                               True, crWk, u,
                                                               curRole.Rules, curRole.PHRules,
                                                               curRole.UsePHRules, bKeepWrap,
                                                               v, True, False, False, False)

                                        End Select
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next

            End Sub

            '''<summary>
            ''' Split out so we can wrap splits
            ''' </summary>
            Private Sub ApplyRoleRules(ByVal wsArgs As AwardContext,
                                       ByVal staffWkSd As Date,
                                       ByRef crSplits As List(Of List(Of Timesheet.PHPart)),
                                       ByVal bKeepWrapSplitsOnSameDay As Boolean,
                                       ByVal bKeepWrap As Boolean,
                                       ByVal sds As DailyShiftList,
                                       ByVal sRolesInOT As List(Of Role),
                                       ByVal bOnlyDoOverriddenSplit As Boolean,
                                       ByRef crWk As CollatedTimesheetRow,
                                       ByVal u As Integer,
                                       ByVal [oR] As List(Of Rule),
                                       ByVal oRPH As List(Of Rule),
                                       ByVal usePHRules As Boolean,
                                       ByVal allowMultiSplitDayDeductions As Boolean,
                                       Optional ByVal onlySpecificSplitIndex As Integer = -1,
                                       Optional ByVal allowDeductingLaterSplitTypesFromEarlierSplits As Boolean = False,
                                       Optional ByVal suppressOptAllowances As Boolean = False,
                                       Optional ByVal suppressShiftBasedAllowances As Boolean = False,
                                       Optional ByVal isForAdditionalCostSplit As Boolean = False)

                ' Starts from the caller's flag. A day-of-week setting or a public holiday can
                ' then turn wrapping off for this day.
                Dim keepWrapped As Boolean = bKeepWrapSplitsOnSameDay
                If keepWrapped = True Then
                    ' Taking Mod 7 after the Monday-based conversion folds days 7 to 13 onto the
                    ' same weekdays as days 0 to 6.
                    If _timesheet.PayGroups.KeepWrapOnDayIndex(
                    ConvertDayIndexToMondayBasedDayIndex(
                        GetGarviDexSettings().StartingWeekDayIndex, u) Mod 7) = True Then
                        keepWrapped = False
                    End If
                    If _timesheet.PayGroups.KeepWrapOnPubHols = True Then
                        ' crSplits must hold one public-holiday list per day index, because it is
                        ' read at index u.
                        Dim d As Date = staffWkSd.AddDays(u)
                        If IsWithinPublicHolidayPeriod(d, crSplits(u)) = True Then
                            keepWrapped = False
                        End If
                    End If
                End If

                ' The first pass always runs. When keepWrapped is True, it is told the split is
                ' kept wrapped, but it is not the wrapped pass itself.
                ApplyRulesToDay(wsArgs, bKeepWrap, sds,
                                sRolesInOT, bOnlyDoOverriddenSplit, crWk, u, [oR], oRPH,
                                usePHRules, onlySpecificSplitIndex,
                                allowDeductingLaterSplitTypesFromEarlierSplits,
                                keepWrapped, False,
                                suppressOptAllowances, suppressShiftBasedAllowances,
                                allowMultiSplitDayDeductions,
                                isForAdditionalCostSplit)

                ' A second, wrapped pass only runs when wrapping is still allowed. It marks
                ' bWrappedPass True, so ApplyRulesToSplit takes the weekday from the next day.
                If keepWrapped = True Then
                    ApplyRulesToDay(wsArgs, bKeepWrap, sds,
                                    sRolesInOT, bOnlyDoOverriddenSplit, crWk, u, [oR], oRPH,
                                    usePHRules, onlySpecificSplitIndex,
                                    allowDeductingLaterSplitTypesFromEarlierSplits,
                                    True, True,
                                    suppressOptAllowances, suppressShiftBasedAllowances,
                                    allowMultiSplitDayDeductions,
                                    isForAdditionalCostSplit)
                End If
            End Sub

            ''' <summary>
            ''' Addresses Roster-1234
            ''' </summary>
            Private Function IsWithinPublicHolidayPeriod(ByVal dt As Date,
                                                         ByRef lCrSplits As List(Of Timesheet.PHPart)) As Boolean


                ' Builds the business-hours end time on date dt. A holiday only counts if it
                ' covers that moment.
                Dim phEnd As Date = ConvertTimeToDateTime(New Time With {.Hour = GetGarviDexSettings().BusinessHours.Span.EndTime.Hour,
                                                                         .Minute = GetGarviDexSettings().BusinessHours.Span.EndTime.Minute}, dt)

                For iL As Integer = 0 To lCrSplits.Count - 1
                    Dim L As Timesheet.PHPart = lCrSplits(iL)
                    ' Skips parts that start after the end of business hours.
                    If L.StartDate > phEnd Then Continue For
                    ' A part that starts at or before the end time and ends at or after it covers
                    ' that moment. Example: with business hours ending at 06:00, a part from 00:00
                    ' to 23:59 returns True.
                    If L.EndDate >= phEnd Then Return True
                Next

                ' Also returned for an empty list.
                Return False

            End Function

            Private Sub ApplyRulesToDay(ByVal wsArgs As AwardContext,
                                        ByVal bKeepWrap As Boolean, ByVal sds As DailyShiftList,
                                        ByVal sRolesInOT As List(Of Role),
                                        ByVal bOnlyDoOverriddenSplit As Boolean,
                                        ByRef crWk As CollatedTimesheetRow,
                                        ByVal u As Integer, ByVal [oR] As List(Of Rule),
                                        ByVal oRPH As List(Of Rule), ByVal usePHRules As Boolean,
                                        ByVal onlySpecificSplitIndex As Integer,
                                        ByVal allowDeductingLaterSplitTypesFromEarlierSplits As Boolean,
                                        ByVal bKeepWrapped As Boolean,
                                        ByVal bWrappedPass As Boolean,
                                        ByVal suppressOptAllowances As Boolean,
                                        ByVal suppressShiftBasedAllowances As Boolean,
                                        ByVal allowMultiSplitDayDeductions As Boolean,
                                        ByVal isForAdditionalCostSplit As Boolean)

                ' Days with no shift are left untouched.
                If crWk.Days(u).Shift Is Nothing Then
                    Exit Sub
                End If

                With crWk.Days(u).Shift
                    ' A specific index limits the work to that one split. Otherwise every split on
                    ' the day is processed.
                    If onlySpecificSplitIndex <> -1 Then
                        ' Addresses Roster-1894
                        ApplyRulesToSplit(wsArgs, bKeepWrap, sds,
                                          sRolesInOT, bOnlyDoOverriddenSplit, crWk, u, [oR], oRPH,
                                          usePHRules, onlySpecificSplitIndex,
                                          allowDeductingLaterSplitTypesFromEarlierSplits,
                                          bKeepWrapped, bWrappedPass,
                                          suppressOptAllowances, suppressShiftBasedAllowances,
                                          allowMultiSplitDayDeductions, isForAdditionalCostSplit)
                    Else
                        ' VB reads the loop's upper bound once at the start, so the number of
                        ' splits is fixed when the loop begins.
                        For v2 As Integer = 0 To .Splits.Count - 1
                            ApplyRulesToSplit(wsArgs, bKeepWrap, sds,
                                              sRolesInOT, bOnlyDoOverriddenSplit, crWk, u, [oR], oRPH,
                                              usePHRules, v2,
                                              allowDeductingLaterSplitTypesFromEarlierSplits,
                                              bKeepWrapped, bWrappedPass,
                                              suppressOptAllowances, suppressShiftBasedAllowances,
                                              allowMultiSplitDayDeductions, isForAdditionalCostSplit)
                        Next
                    End If
                End With
            End Sub

            ''' <summary>
            ''' Chooses whether split v2 is processed, which rule set it gets and which weekday it
            ''' counts as. It then hands over to ProcessDayRules.
            ''' </summary>
            Private Sub ApplyRulesToSplit(ByVal wsArgs As AwardContext,
                                          ByVal bKeepWrap As Boolean, ByVal sds As DailyShiftList,
                                          ByVal sRolesInOT As List(Of Role),
                                          ByVal bOnlyDoOverriddenSplit As Boolean,
                                          ByRef crWk As CollatedTimesheetRow,
                                          ByVal u As Integer, ByVal [oR] As List(Of Rule),
                                          ByVal oRPH As List(Of Rule), ByVal usePHRules As Boolean,
                                          ByVal v2 As Integer,
                                          ByVal allowDeductingLaterSplitTypesFromEarlierSplits As Boolean,
                                          ByVal bKeepWrapped As Boolean,
                                          ByVal bWrappedPass As Boolean,
                                          ByVal suppressOptAllowances As Boolean,
                                          ByVal suppressShiftBasedAllowances As Boolean,
                                          ByVal allowMultiSplitDayDeductions As Boolean,
                                          ByVal isForAdditionalCostSplit As Boolean)

                With crWk.Days(u).Shift.Splits(v2)

                    ' For an additional-cost split, only overtime splits are processed.
                    If isForAdditionalCostSplit = False OrElse .IsOT = True Then
                        ' The role name is only kept when processing an overridden split. It can
                        ' also be set below for roles that process normal overtime rules.
                        Dim roleName As String = If(bOnlyDoOverriddenSplit = True, .Role, "")
                        Dim includeSplit As Boolean = True

                        Dim sRoleIdx As Integer = -1
                        If .Role <> "" Then
                            sRoleIdx = IndexOfRoleInList(sRolesInOT, .Role)
                        End If

                        ' Roles that are not PROCESS_NORMALLY skip their non-overtime splits here.
                        ' For overtime splits, USE_RULES and USE_SAME_RULES_AS_WHEN_NOT_IN_OT skip
                        ' them because ExtractOvertimeSplits already handles them.
                        ' USE_RULES_AND_PROCESS_NORMAL_OT_RULES keeps them and records the role
                        ' name. Any other InOT value keeps the split with an empty role name.
                        If sRoleIdx <> -1 AndAlso bOnlyDoOverriddenSplit = False Then
                            If sRolesInOT(sRoleIdx).RoleOpt <> RoleOption.PROCESS_NORMALLY Then
                                If .IsOT = True Then
                                    Dim idx As Integer = IndexOfRoleInList(sRolesInOT, .Role)
                                    If idx = -1 Then
                                        includeSplit = False
                                    Else
                                        If sRolesInOT(idx).InOT = RoleOTOption.USE_RULES OrElse
                                        sRolesInOT(idx).InOT = RoleOTOption.USE_SAME_RULES_AS_WHEN_NOT_IN_OT Then
                                            includeSplit = False
                                        End If
                                        If sRolesInOT(idx).InOT = RoleOTOption.USE_RULES_AND_PROCESS_NORMAL_OT_RULES Then
                                            roleName = sRolesInOT(idx).Name
                                        End If
                                    End If
                                Else
                                    includeSplit = False
                                End If
                            End If
                        End If

                        If includeSplit = True Then
                            ' Collects the parts of the day's shifts that fall inside this split's
                            ' times, department, role and allowances. These are used to work out
                            ' the majority day.
                            Dim contSplit As List(Of ContainedSplit) =
                                GetContainedSplits(sds, u, New ContainedSplit(.StartTime, .EndTime, .Department,
                                                                              .Role, .Opt))
                            Dim shiftStartDayIndexMon0 As Integer
                            ' The wrapped pass treats the split as belonging to the next day. Mod
                            ' 14 wraps day 13 to 0. When multi-split day deductions are allowed,
                            ' Mod 7 is used instead, so day 6 wraps to 0.
                            If bWrappedPass = True Then
                                shiftStartDayIndexMon0 = ConvertDayIndexToMondayBasedDayIndex(
                                    GetGarviDexSettings().StartingWeekDayIndex, (u + 1) Mod If(allowMultiSplitDayDeductions = False, 14, 7))
                            Else
                                ' When not on the wrapped pass, the weekday comes from whichever
                                ' day ResolveMajorityDay picks for the contained parts.
                                shiftStartDayIndexMon0 = ConvertDayIndexToMondayBasedDayIndex(
                                    GetGarviDexSettings().StartingWeekDayIndex,
                                    ResolveMajorityDay(u, bKeepWrapped, contSplit))
                            End If

                            ' Public-holiday splits use the PH rules only when usePHRules is True.
                            ' Otherwise they fall back to the normal rules.
                            If .IsPH = True AndAlso usePHRules <> False Then

                                ' A role that processes normally has its alternative mappings
                                ' applied to the PH rules first.
                                If sRoleIdx <> -1 AndAlso sRolesInOT(sRoleIdx).RoleOpt = RoleOption.PROCESS_NORMALLY Then
                                    ProcessDayRules(wsArgs,
                                                    v2, bKeepWrap, sds, sRolesInOT, bOnlyDoOverriddenSplit, crWk, u,
                                                    .Role, ApplyAltMappings(oRPH, sRolesInOT(sRoleIdx)),
                                                    suppressOptAllowances, suppressShiftBasedAllowances,
                                                    shiftStartDayIndexMon0,
                                                    allowDeductingLaterSplitTypesFromEarlierSplits,
                                                    bKeepWrapped, bWrappedPass,
                                                    roleName, isForAdditionalCostSplit)
                                Else
                                    ProcessDayRules(wsArgs,
                                                    v2, bKeepWrap, sds, sRolesInOT, bOnlyDoOverriddenSplit, crWk, u,
                                                    .Role, oRPH,
                                                    suppressOptAllowances, suppressShiftBasedAllowances,
                                                    shiftStartDayIndexMon0,
                                                    allowDeductingLaterSplitTypesFromEarlierSplits,
                                                    bKeepWrapped, bWrappedPass,
                                                    roleName, isForAdditionalCostSplit)
                                End If
                            Else
                                ' The same choice as for PH splits, but made for the normal rule
                                ' set.
                                If sRoleIdx <> -1 AndAlso sRolesInOT(sRoleIdx).RoleOpt = RoleOption.PROCESS_NORMALLY Then
                                    ProcessDayRules(wsArgs,
                                                    v2, bKeepWrap, sds, sRolesInOT, bOnlyDoOverriddenSplit, crWk, u,
                                                    .Role, ApplyAltMappings([oR], sRolesInOT(sRoleIdx)),
                                                    suppressOptAllowances, suppressShiftBasedAllowances,
                                                    shiftStartDayIndexMon0,
                                                    allowDeductingLaterSplitTypesFromEarlierSplits,
                                                    bKeepWrapped, bWrappedPass,
                                                    roleName, isForAdditionalCostSplit)
                                Else
                                    ProcessDayRules(wsArgs,
                                                    v2, bKeepWrap, sds, sRolesInOT, bOnlyDoOverriddenSplit, crWk, u,
                                                    .Role, [oR],
                                                    suppressOptAllowances, suppressShiftBasedAllowances,
                                                    shiftStartDayIndexMon0,
                                                    allowDeductingLaterSplitTypesFromEarlierSplits,
                                                    bKeepWrapped, bWrappedPass,
                                                    roleName, isForAdditionalCostSplit)
                                End If
                            End If
                        End If

                    End If
                End With
            End Sub

        End Class

    End Module

End Namespace
