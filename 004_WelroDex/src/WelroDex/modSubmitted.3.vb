' Applies a pay group's allocation rules to the paid splits of one staff member's day and routes
' their minutes into pay columns of a clSubmitted sheet. ProcessDayInTwoPasses and
' ProcessDayRoleSplits first decide whether the day counts as closed. They then run one pass over
' the splits, and a second carry-over pass against the following day when the day is still closed.
' ProcessPaidSplits and ApplyRoleSplits pick the rule list for each split: regular,
' public-holiday, unpaid, or a copy remapped by ApplyAlternateMappings. ApplyRulesToDay and
' ApplyRulesToSplit then filter those rules by day and column before AllocateSpanToColumn finds
' the covering roster shift and divides the minutes between columns. Day indices wrap at 7 or 14,
' and several are converted to a Monday-based index before they index day arrays or rule NADays.
Imports WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0
Imports WelroDex.modGroups
Imports ObsaTo.Core
Imports ObsaTo

Namespace WelroDex
Partial Public Module modSubmitted
    ''' <summary>
    ''' Fills the three-slot allocation array. When processing stops on the first cycle day,
    ''' business hours span at least 24 hours and the pay group allows 24-hour shifts, it also adds
    ''' the minutes of qualifying overtime splits to iPos(0). Slots 0 and 1 are always rebuilt; slot
    ''' 2 is built only on the early-exit path. The iPos total is only ever added to here, so a
    ''' caller wanting a fresh count must zero it first.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub AccumulateOvertimeMinutes(ByRef iPos() As Integer, ByRef bContinue As Boolean, ByVal bHasOT As Boolean, ByVal bBreak As Boolean, ByVal bIsClosedArr() As Boolean,
               ByRef rAllocDS() As DayAllocation, ByVal groupsAlloc As clGroups.clAlloc, ByRef subm As clSubmitted, ByVal staffI As Integer, ByVal cycleStart As Date, ByVal iDay As Integer, ByVal daysClosed() As Boolean,
               ByVal bIgnorePublicHols As Boolean, ByVal alDailyShifts As DailyShiftList, ByVal dailyCov As clSubmitted, ByVal alSubmRoles As List(Of clGroups.clRole),
               ByVal selGroup As clGroups.clPayGroup, ByVal bZeroAllocMins As Boolean, ByVal periods As List(Of List(Of clPeriod)), ByVal b14DayCycle As Boolean, ByVal dayLimit As Integer)

        ' Slot 0 holds the allocation for the day before cycleStart and slot 1 the allocation for
        ' cycleStart itself. Both pass dayLimit as the day offset added to those dates.
        ' bZeroAllocMins is passed in the public-holiday position, so True picks the PH allocation
        ' when it is in use.
        rAllocDS(0) = BuildDayAllocation(subm, groupsAlloc, cycleStart.AddDays(-1), dayLimit, bZeroAllocMins)
        rAllocDS(1) = BuildDayAllocation(subm, groupsAlloc, cycleStart, dayLimit, bZeroAllocMins)

        If bContinue Then
            ' The closed-days array is indexed Monday-based and reduced modulo 7, so both weeks of
            ' a fourteen-day index land on the same weekday slot; a closed day stops further
            ' processing.
            If daysClosed(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, iDay) Mod 7) Then
                bContinue = False
            End If
            ' When public holidays are ignored, a day whose open-hours periods include the
            ' business end time also stops processing; this reads periods(iDay), so periods needs
            ' an entry for every day index passed.
            If bIgnorePublicHols AndAlso ContainsBusinessEndTime(periods(iDay)) Then
                bContinue = False
            End If
        End If

        ' Early exit: if processing should still continue, or the day index is below dayLimit,
        ' only the next day's allocation is prepared and no overtime is counted.
        If bContinue OrElse dayLimit > iDay Then
            ' Wraps by 14 when b14DayCycle is False and by 7 otherwise; for example iDay 13 with
            ' b14DayCycle False gives 14 Mod 14 = 0. IIf returns Object, hence the CInt.
            Dim iTomorrow As Integer = CInt((iDay + 1) Mod IIf(b14DayCycle = False, 14, 7))
            ' Slot 2 uses the wrapped index as the offset from cycleStart, so after a wrap to 0 it
            ' describes cycleStart itself.
            rAllocDS(2) = BuildDayAllocation(subm, groupsAlloc, cycleStart, iTomorrow, bZeroAllocMins)
            Exit Sub
        End If

        'find the staff member's record
        If iDay = 0 AndAlso dailyCov IsNot Nothing Then
            ' Business hours are copied into Time values so the settings helper can judge whether
            ' the open span covers a whole day; the overtime scan only runs for such sites when
            ' the pay group is flagged for 24-hour shifts.
            Dim startTime As New ObsaTo.Core.Time(GarviDex.BusinessHours.Span.StartTime.Hour, GarviDex.BusinessHours.Span.StartTime.Minute)
            Dim endTime As New ObsaTo.Core.Time(GarviDex.BusinessHours.Span.EndTime.Hour, GarviDex.BusinessHours.Span.EndTime.Minute)

            If GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.BusinessHoursSpanAtLeast24Hours(startTime, endTime) AndAlso selGroup.Shifts24Hr Then
                ' The coverage row is looked up by the staff code from subm rather than by reusing
                ' staffI as the dailyCov index; -1 means the staff member has no coverage row and
                ' nothing is counted.
                Dim row_I = dailyCov.Rows.IndexOf(subm.Rows(staffI).StaffCode)
                If row_I <> -1 Then
                    For i = 0 To dailyCov.Rows(row_I).Days(iDay).PaidSplits.Count - 1
                        With dailyCov.Rows(row_I).Days(iDay).PaidSplits(i)
                            If .IsOT Then
                                Dim proceedWithOT As Boolean = True
                                ' A split whose role is set to use its own rules, or the
                                ' non-overtime rules, while in overtime is left to those role
                                ' rules and not counted here; blank role types and roles missing
                                ' from the list are counted.
                                If .RoleType <> "" Then
                                    Dim roleI As Integer = FindRoleIndex(alSubmRoles, .RoleType)
                                    If roleI <> -1 Then
                                        If alSubmRoles(roleI).InOT = modEnums.enmRoleOTOptions.USE_RULES OrElse alSubmRoles(roleI).InOT = modEnums.enmRoleOTOptions.USE_SAME_RULES_AS_WHEN_NOT_IN_OT Then
                                            proceedWithOT = False
                                        End If
                                    End If
                                End If
                                If proceedWithOT Then
                                    ' Counting goes ahead unless the previous day's allocation is
                                    ' enabled and allocations are per week; the next test likewise
                                    ' requires that critical time and per-pay allocation are not
                                    ' both set.
                                    If rAllocDS(0).IsEnabled = False OrElse groupsAlloc.PerWeek = False Then 'IGNORE IF THESE 2 CONDITIONS ARE FULFILLED
                                        If rAllocDS(0).UseCritTime = False OrElse groupsAlloc.PerPay = False Then 'IGNORE IF THESE 2 CONDITIONS ARE FULFILLED
                                            ' The split is moved back one day (1440 minutes) so it
                                            ' can be matched against day 0's shifts. When the
                                            ' allocation rolls into the next day and a time is
                                            ' already past midnight (over 1440), that time is kept
                                            ' as it is. Example without NextDay: 1500–1620 becomes
                                            ' 60–180.
                                            Dim otSplit As New clSubmitted.clPaidSplit(New clPeriod(If(groupsAlloc.NextDay AndAlso .Span.StartTime.MinutesSinceMidnight > 1440, .Span.StartTime, .Span.StartTime - 1440), If(groupsAlloc.NextDay AndAlso .Span.EndTime.MinutesSinceMidnight > 1440, .Span.EndTime, .Span.EndTime - 1440)), "", "", "", False, False, Nothing)

                                            ' ShiftSpanning returns -1 when no single day-0 shift
                                            ' covers the shifted span. Only covered splits add
                                            ' their original, unshifted length, so a 120-minute
                                            ' split adds 120 to iPos(0).
                                            Dim fullDayStart = alDailyShifts.Days(0).ShiftSpanning(otSplit.Span)
                                            If fullDayStart <> -1 AndAlso .IsOT Then
                                                iPos(0) += .Span.Minutes
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as any period contains the business end time, with the True argument
    ''' passed through to Contains; an empty list returns False. Callers use a True result to clear
    ''' their continue or closed flags.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function ContainsBusinessEndTime(ByVal periods As List(Of clPeriod)) As Boolean
        For i = 0 To periods.Count - 1
            If periods(i).Contains(GarviDex.BusinessHours.Span.EndTime, True) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Chooses allocation settings by priority: public holiday first (when bIsPubHol and the PH
    ''' settings are in use), then Saturday, then Sunday, and otherwise the standard settings with
    ''' their after-minutes, column and period flags. A weekend entry with Use False falls through
    ''' to the standard settings. The chosen column names are then resolved to indices in subm's
    ''' columns.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function BuildDayAllocation(ByRef subm As clSubmitted, ByVal groupsAlloc As clGroups.clAlloc, ByVal cycleStart As Date, ByVal iDay As Integer, ByVal bIsPubHol As Boolean) As DayAllocation
        Dim rAllocDS As DayAllocation
        'get the allocation info for the day of the week specified
        If bIsPubHol AndAlso groupsAlloc.PH.Use Then
            rAllocDS = New DayAllocation(groupsAlloc.PH)
        ElseIf Weekday(cycleStart.AddDays(iDay)) = Microsoft.VisualBasic.FirstDayOfWeek.Saturday AndAlso groupsAlloc.Sat.Use Then
            rAllocDS = New DayAllocation(groupsAlloc.Sat)
        ElseIf Weekday(cycleStart.AddDays(iDay)) = Microsoft.VisualBasic.FirstDayOfWeek.Sunday AndAlso groupsAlloc.Sun.Use Then
            rAllocDS = New DayAllocation(groupsAlloc.Sun)
        Else
            rAllocDS = New DayAllocation(groupsAlloc.Standard, groupsAlloc.AftMins, groupsAlloc.Col, groupsAlloc.ColAftMins, groupsAlloc.PerPay, groupsAlloc.PerWeek, groupsAlloc.NextDay)
        End If

        ' An unmatched column name gives -1, the value other code in this module treats as not
        ' found.
        rAllocDS.CritIndex = subm.Columns.IndexOf(rAllocDS.Col)
        rAllocDS.AftIndex = subm.Columns.IndexOf(rAllocDS.ColAftCritTime)
        ' The after-minutes column index is resolved only when after-minutes are configured
        ' (AftMins not -1); otherwise ColAftIndex keeps whatever DayAllocation set it to.
        If rAllocDS.AftMins <> -1 Then
            rAllocDS.ColAftIndex = subm.Columns.IndexOf(rAllocDS.ColAftMins)
        End If
        Return rAllocDS
    End Function

    ''' <summary>
    ''' Runs the paid-split rule pass for one day, then a second carry-over pass if the day still
    ''' counts as closed. bIsClosing is only a starting value. The day is treated as not closed, and
    ''' only the first pass runs, when it is marked in bIsClosedArr or, with bExcludeCSOnOff set,
    ''' when its open-hours periods reach the business end time.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub ProcessDayInTwoPasses(ByVal periodGroup As PeriodGroup, ByVal staffCycleStart As Date, ByVal bPeriodsWithinOpenHours As List(Of List(Of clPeriod)), ByVal bIsClosing As Boolean,
                         ByVal bIsClosedArr() As Boolean,
                         ByVal bExcludeCSOnOff As Boolean,
                         ByVal bExcludeExcepped As Boolean, ByVal bExcludeOtherRotations As Boolean, ByVal daysAllowOther() As Boolean, ByVal bExcludeCustomOptList As Boolean, ByVal bExcludeCustomOptListInOT As Boolean, ByVal alDailyShifts As DailyShiftList, ByVal alSubmRoles As List(Of clGroups.clRole), ByVal bIsAudit As Boolean, ByRef dailyCov As clSubmitted, ByVal staffI As Integer, ByVal iCurrDayI As Integer, ByVal allRules As List(Of clGroups.clRule), ByVal ptAlloc As List(Of clGroups.clRule),
                         ByVal b14DayCycle As Boolean, ByVal bExcludePublicHols As Boolean, ByVal customisedAward As ObsaTo.Core.CustomisedAward, Optional a4 As Integer = -1, Optional wOptional As Boolean = False, Optional bTerminationDay As Boolean = False, Optional applyTerminationDayIndex As Boolean = False, Optional bOTassessment As Boolean = False)

        Dim bIsClosed As Boolean = bIsClosing

        If bIsClosed Then
            'check daysopen for closed days.
            If bIsClosedArr(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, iCurrDayI) Mod 7) Then
                bIsClosed = False
            End If
            If bExcludeCSOnOff AndAlso ContainsBusinessEndTime(bPeriodsWithinOpenHours(iCurrDayI)) Then
                bIsClosed = False
            End If
        End If

        ' First pass, with carry-over off and the current closed state. Arguments bind by
        ' position, so several land in parameters with other names: b14DayCycle fills
        ' bExcludeCustomOptListInOT, and bExcludeExcepped fills bExcludeOtherRotations. Keep the
        ' callee's order in mind when editing either list.
        ProcessPaidSplits(periodGroup, bExcludeCustomOptListInOT, alDailyShifts, alSubmRoles, bIsAudit, dailyCov, staffI, iCurrDayI, allRules, ptAlloc, b14DayCycle, a4, wOptional, bIsClosed, False, bTerminationDay, applyTerminationDayIndex, bExcludeExcepped, bExcludeOtherRotations, daysAllowOther, bExcludePublicHols, bOTassessment, bExcludeCustomOptList, customisedAward)

        If bIsClosed Then
            ' Second pass with the closed and carry-over flags both True, which makes
            ' ProcessPaidSplits take the plain following index as the next day instead of the wrap
            ' computation.
            ProcessPaidSplits(periodGroup, bExcludeCustomOptListInOT, alDailyShifts, alSubmRoles, bIsAudit, dailyCov, staffI, iCurrDayI, allRules, ptAlloc, b14DayCycle, a4, wOptional, True, True, bTerminationDay, applyTerminationDayIndex, bExcludeExcepped, bExcludeOtherRotations, daysAllowOther, bExcludePublicHols, bOTassessment, bExcludeCustomOptList, customisedAward)
        End If
    End Sub

    ''' <summary>
    ''' Returns the day index after currDayIndex, wrapped by 14 when bEXcludePubHols is False and by
    ''' 7 otherwise, and sets bIsClosed for that day. On a wrap to 0 with public holidays loaded,
    ''' the closed state comes from whether the date one full period after
    ''' firstWorkingDateOfDayIndex is a holiday. Otherwise it is read from bIsClosedArr at the new
    ''' index with no Monday-based conversion, so the array needs an entry for every index the wrap
    ''' can produce. Example: currDayIndex 6 with bEXcludePubHols True gives 0 and checks the date 7
    ''' days on.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function FindNextWorkingDayIndex(ByVal firstWorkingDateOfDayIndex As Date, ByVal currDayIndex As Integer, ByRef bIsClosed As Boolean, ByVal bIsClosedArr() As Boolean, bEXcludePubHols As Boolean) As Integer
        Dim dayIndexModPeriod As Integer = CInt((currDayIndex + 1) Mod IIf(bEXcludePubHols = False, 14, 7))
        If dayIndexModPeriod = 0 AndAlso _comodFiles.PubHols IsNot Nothing Then
            bIsClosed = IsPubHol(firstWorkingDateOfDayIndex.AddDays(CDbl(IIf(bEXcludePubHols = False, 14, 7))), _comodFiles.PubHols, _comodFiles.LocHols, True)
        Else
            bIsClosed = bIsClosedArr(dayIndexModPeriod)
        End If
        Return dayIndexModPeriod

    End Function

    ''' <summary>
    ''' Decides, for every paid split of the day (a4 = -1) or for split a4 alone, whether the
    ''' general rules apply and with which rule list, then passes the split to ApplyRulesToDay. An
    ''' overtime assessment considers only overtime splits. Outside audits, a known role without
    ''' alternate mappings blocks the general rules for its non-overtime splits. It also blocks them
    ''' for overtime splits when its in-overtime option is USE_RULES or
    ''' USE_SAME_RULES_AS_WHEN_NOT_IN_OT. staffI and iCurrDayI must index an existing row and day of
    ''' dailyCov.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub ProcessPaidSplits(ByVal periodGroup As PeriodGroup, ByVal bExcludeCSOnOff As Boolean, ByVal alDailyShifts As DailyShiftList, ByVal alSubmRoles As List(Of clGroups.clRole), ByVal bIsAudit As Boolean, ByRef dailyCov As clSubmitted, ByVal staffI As Integer, ByVal iCurrDayI As Integer, ByVal allRules As List(Of clGroups.clRule), ByVal ptAlloc As List(Of clGroups.clRule), ByVal bExcludeCustomOptListInOT As Boolean,
                         ByVal a4 As Integer, ByVal wOptional As Boolean, ByVal bIsClosed As Boolean, ByVal carryOverCustomOnOFFShifts As Boolean, ByVal bTerminationDay As Boolean, ByVal applyTerminationDayIndex As Boolean, ByVal bExcludeOtherRotations As Boolean, ByVal bAllowOther As Boolean, ByVal daysAllowOther() As Boolean,
                         ByVal bExcludePublicHols As Boolean, ByVal bOTassessment As Boolean, ByVal bCustomOptPass As Boolean, ByVal customisedAward As ObsaTo.Core.CustomisedAward)

        Dim daySplits As clSubmitted.clDay = (dailyCov.Rows(staffI).Days(iCurrDayI))
        If a4 = -1 Then
            For ii = 0 To daySplits.PaidSplits.Count - 1
                With daySplits.PaidSplits(ii)
                    If bOTassessment = False OrElse .IsOT Then
                        'as rosters color cell with the color of a col even for excepted roles, need to ensure that color matches only non excepted roles... so pass the roletype here
                        Dim roleForColour As String = If(bIsAudit, .RoleType, "") 'set if audit to group role else always show as EXCEPTED/no role

                        Dim proceedAllRulesAssessment As Boolean = True
                        Dim roleI As Integer = -1
                        ' Blank role types skip the lookup and keep roleI at -1, so they always
                        ' reach the general rules with the unmapped list.
                        If .RoleType <> "" Then
                            roleI = FindRoleIndex(alSubmRoles, .RoleType)
                        End If

                        ' In audit mode the role never blocks the assessment, but a role with
                        ' alternate mappings still gets its remapped rule list below.
                        If roleI <> -1 AndAlso bIsAudit = False Then
                            If alSubmRoles(roleI).RoleOpt <> modEnums.enmRoleOptions.PROCESS_NORMALLY_BUT_USE_ALTERNATE_MAPPINGS Then
                                'if not PROCESS_NORMALLY_BUT_USE_ALTERNATE_MAPPINGS then apply the following
                                If roleI <> -1 Then
                                    If .IsOT Then
                                        Dim roleIOT As Integer = FindRoleIndex(alSubmRoles, .RoleType)
                                        If roleIOT = -1 Then
                                            proceedAllRulesAssessment = False
                                        Else
                                            If alSubmRoles(roleIOT).InOT = modEnums.enmRoleOTOptions.USE_RULES OrElse alSubmRoles(roleIOT).InOT = modEnums.enmRoleOTOptions.USE_SAME_RULES_AS_WHEN_NOT_IN_OT Then
                                                proceedAllRulesAssessment = False
                                            End If
                                            'set the role to this alternate role only if there is alternate role - only OT rules are being assessed here for this alternate role
                                            If alSubmRoles(roleIOT).InOT = modEnums.enmRoleOTOptions.USE_RULES_AND_PROCESS_NORMAL_OT_RULES Then
                                                roleForColour = alSubmRoles(roleIOT).Name

                                            End If

                                        End If
                                    Else
                                        'if roleI is found, set proceedAllRulesAssessment = FALSE
                                        'meaning skip Non OT rules assessment and process only the OT RULES assessment, for non OT shifts with ALTERNATE ROLE MAPPING
                                        proceedAllRulesAssessment = False
                                    End If
                                End If
                            End If
                        End If

                        If proceedAllRulesAssessment Then

                            ' The roster splits covering this paid split are only used to work out
                            ' the wrapped next-day index when carry-over is off.
                            Dim periods As List(Of clRoster.clSplit) = GetSplitsCoveringPeriod(alDailyShifts, iCurrDayI, .Span)
                            Dim nextDayIndex As Integer
                            If carryOverCustomOnOFFShifts = True Then
                                ' Carry-over pass: the next day is the following index, wrapped by
                                ' 14 when bExcludePublicHols is False and by 7 otherwise, then
                                ' made Monday-based; day 13 with bExcludePublicHols False wraps to
                                ' 0 before conversion.
                                nextDayIndex = ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, (iCurrDayI + 1) Mod (If(bExcludePublicHols = False, 14, 7)))
                            Else
                                nextDayIndex = ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, ComputeWrapDayIndex(iCurrDayI, bIsClosed, bExcludeOtherRotations, bAllowOther, daysAllowOther, periods))
                            End If

                            ' Public-holiday splits take ptAlloc only when
                            ' bExcludeCustomOptListInOT is set (ProcessDayInTwoPasses passes its
                            ' b14DayCycle here), and every other split uses allRules. Either list
                            ' is replaced by a remapped copy when the role uses alternate
                            ' mappings.
                            If .IsPH AndAlso (bExcludeCustomOptListInOT) Then
                                If roleI <> -1 AndAlso alSubmRoles(roleI).RoleOpt = modEnums.enmRoleOptions.PROCESS_NORMALLY_BUT_USE_ALTERNATE_MAPPINGS Then
                                    ' Positional binding again: bTerminationDay and
                                    ' applyTerminationDayIndex fill ApplyRulesToDay's two
                                    ' rule-exclusion flags, wOptional fills excludeOnOffShifts,
                                    ' carryOverCustomOnOFFShifts fills bExcludeOtherRotations, and
                                    ' roleForColour fills oPrm.
                                    ApplyRulesToDay(periodGroup, ii, bExcludeCSOnOff, alDailyShifts, alSubmRoles, bIsAudit, dailyCov, staffI, iCurrDayI, .RoleType, ApplyAlternateMappings(ptAlloc, alSubmRoles(roleI)), bTerminationDay, applyTerminationDayIndex, nextDayIndex, wOptional, bIsClosed, carryOverCustomOnOFFShifts, roleForColour, bOTassessment, bCustomOptPass, customisedAward)
                                Else
                                    ApplyRulesToDay(periodGroup, ii, bExcludeCSOnOff, alDailyShifts, alSubmRoles, bIsAudit, dailyCov, staffI, iCurrDayI, .RoleType, ptAlloc, bTerminationDay, applyTerminationDayIndex, nextDayIndex, wOptional, bIsClosed, carryOverCustomOnOFFShifts, roleForColour, bOTassessment, bCustomOptPass, customisedAward)
                                End If

                            Else
                                If roleI <> -1 AndAlso alSubmRoles(roleI).RoleOpt = modEnums.enmRoleOptions.PROCESS_NORMALLY_BUT_USE_ALTERNATE_MAPPINGS Then
                                    ApplyRulesToDay(periodGroup, ii, bExcludeCSOnOff, alDailyShifts, alSubmRoles, bIsAudit, dailyCov, staffI, iCurrDayI, .RoleType, ApplyAlternateMappings(allRules, alSubmRoles(roleI)), bTerminationDay, applyTerminationDayIndex, nextDayIndex, wOptional, bIsClosed, carryOverCustomOnOFFShifts, roleForColour, bOTassessment, bCustomOptPass, customisedAward)
                                Else

                                    ApplyRulesToDay(periodGroup, ii, bExcludeCSOnOff, alDailyShifts, alSubmRoles, bIsAudit, dailyCov, staffI, iCurrDayI, .RoleType, allRules, bTerminationDay, applyTerminationDayIndex, nextDayIndex, wOptional, bIsClosed, carryOverCustomOnOFFShifts, roleForColour, bOTassessment, bCustomOptPass, customisedAward)
                                End If


                            End If

                        End If
                    End If

                End With
            Next

        Else
            ' Single-split form of the loop above, used when the caller names one split; a4 must
            ' be a valid PaidSplits index, and any change to the role and rule-list logic above
            ' needs the same change here.
            With daySplits.PaidSplits(a4)
                If bOTassessment = False OrElse .IsOT Then

                    Dim roleForColour As String = If(bIsAudit, .RoleType, "")

                    Dim proceedAllRulesAssessment As Boolean = True
                    Dim roleI As Integer = -1

                    If .RoleType <> "" Then roleI = FindRoleIndex(alSubmRoles, .RoleType)

                    If roleI <> -1 AndAlso bIsAudit = False Then

                        If alSubmRoles(roleI).RoleOpt <> modEnums.enmRoleOptions.PROCESS_NORMALLY_BUT_USE_ALTERNATE_MAPPINGS Then
                            'if not PROCESS_NORMALLY_BUT_USE_ALTERNATE_MAPPINGS then apply the following
                            If roleI <> -1 Then
                                If .IsOT Then
                                    Dim roleIOT As Integer = FindRoleIndex(alSubmRoles, .RoleType)
                                    If roleIOT = -1 Then
                                        proceedAllRulesAssessment = False
                                    Else
                                        If alSubmRoles(roleIOT).InOT = modEnums.enmRoleOTOptions.USE_RULES OrElse alSubmRoles(roleIOT).InOT = modEnums.enmRoleOTOptions.USE_SAME_RULES_AS_WHEN_NOT_IN_OT Then proceedAllRulesAssessment = False
                                        'set the role to this alternate role only if there is alternate role - only OT rules are being assessed here for this alternate role
                                        If alSubmRoles(roleIOT).InOT = modEnums.enmRoleOTOptions.USE_RULES_AND_PROCESS_NORMAL_OT_RULES Then
                                            roleForColour = alSubmRoles(roleIOT).Name

                                        End If
                                    End If
                                Else
                                    'if roleI is found, set proceedAllRulesAssessment = FALSE
                                    'meaning skip Non OT rules assessment and process only the OT RULES assessment, for non OT shifts with ALTERNATE ROLE MAPPING
                                    proceedAllRulesAssessment = False
                                End If
                            End If

                        End If

                    End If

                    If proceedAllRulesAssessment Then

                        Dim periods As List(Of clRoster.clSplit) = GetSplitsCoveringPeriod(alDailyShifts, iCurrDayI, .Span)
                        Dim nextDayIndex As Integer
                        If carryOverCustomOnOFFShifts = True Then
                            nextDayIndex = ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, (iCurrDayI + 1) Mod (If(bExcludePublicHols = False, 14, 7)))
                        Else
                            nextDayIndex = ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, ComputeWrapDayIndex(iCurrDayI, bIsClosed, bExcludeOtherRotations, bAllowOther, daysAllowOther, periods))
                        End If

                        ' Same choice as in the loop: ptAlloc for public-holiday splits when the
                        ' flag is set, allRules otherwise, remapped for roles with alternate
                        ' mappings.
                        If .IsPH AndAlso (bExcludeCustomOptListInOT) Then

                            If roleI <> -1 AndAlso alSubmRoles(roleI).RoleOpt = modEnums.enmRoleOptions.PROCESS_NORMALLY_BUT_USE_ALTERNATE_MAPPINGS Then
                                ApplyRulesToDay(periodGroup, a4, bExcludeCSOnOff, alDailyShifts, alSubmRoles, bIsAudit, dailyCov, staffI, iCurrDayI, .RoleType, ApplyAlternateMappings(ptAlloc, alSubmRoles(roleI)), bTerminationDay, applyTerminationDayIndex, nextDayIndex, wOptional, bIsClosed, carryOverCustomOnOFFShifts, roleForColour, bOTassessment, bCustomOptPass, customisedAward)
                            Else
                                ApplyRulesToDay(periodGroup, a4, bExcludeCSOnOff, alDailyShifts, alSubmRoles, bIsAudit, dailyCov, staffI, iCurrDayI, .RoleType, ptAlloc, bTerminationDay, applyTerminationDayIndex, nextDayIndex, wOptional, bIsClosed, carryOverCustomOnOFFShifts, roleForColour, bOTassessment, bCustomOptPass, customisedAward)
                            End If

                        Else
                            If roleI <> -1 AndAlso alSubmRoles(roleI).RoleOpt = modEnums.enmRoleOptions.PROCESS_NORMALLY_BUT_USE_ALTERNATE_MAPPINGS Then
                                ApplyRulesToDay(periodGroup, a4, bExcludeCSOnOff, alDailyShifts, alSubmRoles, bIsAudit, dailyCov, staffI, iCurrDayI, .RoleType, ApplyAlternateMappings(allRules, alSubmRoles(roleI)), bTerminationDay, applyTerminationDayIndex, nextDayIndex, wOptional, bIsClosed, carryOverCustomOnOFFShifts, roleForColour, bOTassessment, bCustomOptPass, customisedAward)
                            Else
                                ApplyRulesToDay(periodGroup, a4, bExcludeCSOnOff, alDailyShifts, alSubmRoles, bIsAudit, dailyCov, staffI, iCurrDayI, .RoleType, allRules, bTerminationDay, applyTerminationDayIndex, nextDayIndex, wOptional, bIsClosed, carryOverCustomOnOFFShifts, roleForColour, bOTassessment, bCustomOptPass, customisedAward)
                            End If


                        End If

                    End If
                End If
            End With
        End If

        ' Only the local reference is cleared; the day held in dailyCov is not touched.
        daySplits = Nothing

    End Sub

    ''' <summary>
    ''' Builds a new list holding the Clone of each rule, with the rule column and any exception
    ''' columns renamed by the role's alternate mappings. Mappings with a blank NewCol are skipped.
    ''' Mappings apply in list order to the already-renamed value, so chains compound: with mappings
    ''' A to B and then B to C, a rule on column A ends up on C.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function ApplyAlternateMappings(ByVal rules As List(Of clGroups.clRule), ByVal role As clGroups.clRole) As List(Of clGroups.clRule)
        Dim result = New List(Of clGroups.clRule)
        For i = 0 To rules.Count - 1
            Dim r = Clone(rules(i))
            For iMap = 0 To role.AltMappings.Count - 1
                If role.AltMappings(iMap).NewCol <> "" Then
                    If role.AltMappings(iMap).OrigCol = r.Col Then r.Col = role.AltMappings(iMap).NewCol
                    'changing exceptions

                    For iExcepIndex = 0 To If(r.Excep Is Nothing, -1, r.Excep.Count - 1)
                        If r.Excep(iExcepIndex).Col = role.AltMappings(iMap).OrigCol Then r.Excep(iExcepIndex).Col = role.AltMappings(iMap).NewCol

                    Next
                End If

            Next

            result.Add(r)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Runs each applicable rule against one paid split. bExcludeCustomOptList drops rules flagged
    ''' NotCore and bExcludeExcepped drops the rest, so with both set no rule runs. A surviving rule
    ''' applies only if it has an NADays array whose entry for nextDayIndex1_14 is False; rules
    ''' without NADays are skipped, as are rules whose column is missing from dailyCov.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub ApplyRulesToDay(ByVal periodGroup As PeriodGroup, ByVal iSplit As Integer, ByVal bExcludeCSOnOff As Boolean, ByVal dlyShifts As DailyShiftList, ByVal roles As List(Of clGroups.clRole), ByVal bIsAudit As Boolean, ByRef dailyCov As clSubmitted,
                            ByVal staffI As Integer, ByVal iCurrDayI As Integer, ByVal sParamRoleType As String,
                            ByVal allRules As List(Of clGroups.clRule), ByVal bExcludeCustomOptList As Boolean, ByVal bExcludeExcepped As Boolean, ByVal nextDayIndex1_14 As Integer,
                            ByVal excludeOnOffShifts As Boolean, ByVal bIsClosed As Boolean, ByVal bExcludeOtherRotations As Boolean, ByVal oPrm As String, ByVal bOTassessment As Boolean, ByVal bCustomOptPass As Boolean, ByVal customisedAward As ObsaTo.Core.CustomisedAward)

        Dim daySplits As clSubmitted.clDay = (dailyCov.Rows(staffI).Days(iCurrDayI))

        For i As Integer = 0 To allRules.Count - 1
            Dim bAddRule As Boolean = True
            If bExcludeCustomOptList = True AndAlso allRules(i).NotCore = True Then
                bAddRule = False
            End If
            If bExcludeExcepped = True AndAlso allRules(i).NotCore = False Then
                bAddRule = False
            End If

            If bAddRule AndAlso allRules(i).NADays IsNot Nothing AndAlso allRules(i).NADays(nextDayIndex1_14) = False Then
                Dim colI As Integer = dailyCov.Columns.IndexOf(allRules(i).Col)

                If colI <> -1 Then
                    ' Arguments bind by position: excludeOnOffShifts fills onOffTurnedOn,
                    ' bExcludeCSOnOff fills splitOnOffShifts, bIsClosed fills bLoopingFirstTime,
                    ' bExcludeOtherRotations fills excludeCSOnOffShifts, and oPrm becomes
                    ' roleType. The public-holiday pass flag is always False from here.
                    AllocateSpanToColumn(periodGroup, dlyShifts, roles, dailyCov, dailyCov.Rows(staffI).Days(iCurrDayI).PaidSplits, iSplit, allRules(i), colI, iCurrDayI, excludeOnOffShifts, bExcludeCSOnOff, bIsClosed, bExcludeOtherRotations, customisedAward, oPrm, bOTassessment, False)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Role counterpart of ProcessDayInTwoPasses. It adjusts the closed state the same way, then
    ''' applies rules to the day's non-overtime splits of parmRoleType using the current day's
    ''' Monday-based index. While the day is still closed, it repeats the work with carry-over set
    ''' and the next day's index.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub ProcessDayRoleSplits(ByVal periodGroup As PeriodGroup, ByVal staffCycleStart As Date, ByVal bPeriodsWithinOpenHours As List(Of List(Of clPeriod)), ByVal bIsClosing As Boolean,
                       ByVal bIsClosedArr() As Boolean, ByVal bExcludeCSOnOff As Boolean, ByVal dlyShifts As DailyShiftList,
                           ByVal roles As List(Of clGroups.clRole), ByVal parmRoleType As String, ByRef dailyCov As clSubmitted,
                           ByVal staffI As Integer, ByVal iCurrDayI As Integer, ByVal allRules As List(Of clGroups.clRule),
                           ByVal unPaidRules As List(Of clGroups.clRule),
                           ByVal bIsAudit As Boolean, ByVal bExcludePublicHols As Boolean, ByVal customisedAward As ObsaTo.Core.CustomisedAward, Optional a4 As Integer = -1)
        Dim bIsClosed As Boolean = bIsClosing


        If bIsClosed Then
            'check daysopen for closed days.
            If bIsClosedArr(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, iCurrDayI) Mod 7) Then
                bIsClosed = False
            End If
            If bExcludeCSOnOff AndAlso ContainsBusinessEndTime(bPeriodsWithinOpenHours(iCurrDayI)) Then
                bIsClosed = False
            End If
        End If
        ' Positional binding: bIsAudit fills ApplyRoleSplits' bIsClosed parameter, so
        ' public-holiday splits take unPaidRules in audit mode, while the local closed flag fills
        ' onOffCarryOverShift.
        ApplyRoleSplits(periodGroup, dlyShifts, roles, parmRoleType, dailyCov, staffI, iCurrDayI, allRules, unPaidRules, bIsAudit, a4, bIsClosed, False, ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, iCurrDayI), customisedAward)

        If bIsClosed Then
            ' The next day wraps by 14 when bExcludePublicHols is False and by 7 otherwise; day 6
            ' with bExcludePublicHols True gives 0 before the Monday-based conversion.
            Dim newDayI As Integer = CInt((iCurrDayI + 1) Mod IIf(bExcludePublicHols = False, 14, 7))
            ApplyRoleSplits(periodGroup, dlyShifts, roles, parmRoleType, dailyCov, staffI, iCurrDayI, allRules, unPaidRules, bIsAudit, a4, True, True, ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, newDayI), customisedAward)

        End If

    End Sub

    ''' <summary>
    ''' Applies rules only to non-overtime splits whose role type equals sParamRoleType, either
    ''' across the day (a4 = -1) or for split a4 alone. A public-holiday split takes unPaidRules
    ''' instead of allRules when the bIsClosed parameter is True. nextDayI is used as given, so the
    ''' caller decides whether rules are filtered by today's or tomorrow's index.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub ApplyRoleSplits(ByVal periodGroup As PeriodGroup, ByVal dlyShifts As DailyShiftList, ByVal roles As List(Of clGroups.clRole), ByVal sParamRoleType As String, ByRef dailyCov As clSubmitted, ByVal staffI As Integer, ByVal iCurrDayI As Integer, ByVal allRules As List(Of clGroups.clRule), ByVal unPaidRules As List(Of clGroups.clRule), ByVal bIsClosed As Boolean, ByVal a4 As Integer, ByVal onOffCarryOverShift As Boolean, ByVal splitOnOffShifts As Boolean, ByVal nextDayI As Integer, ByVal customisedAward As ObsaTo.Core.CustomisedAward)

        Dim daySplits As clSubmitted.clDay = (dailyCov.Rows(staffI).Days(iCurrDayI))
        If a4 = -1 Then
            For ii = 0 To daySplits.PaidSplits.Count - 1
                With daySplits.PaidSplits(ii)
                    If .RoleType = sParamRoleType AndAlso .IsOT = False Then

                        If .IsPH = True AndAlso bIsClosed = True Then
                            ApplyRulesToSplit(periodGroup, ii, dlyShifts, roles, dailyCov, staffI, iCurrDayI, unPaidRules, nextDayI, onOffCarryOverShift, splitOnOffShifts, sParamRoleType, customisedAward)
                        Else
                            ApplyRulesToSplit(periodGroup, ii, dlyShifts, roles, dailyCov, staffI, iCurrDayI, allRules, nextDayI, onOffCarryOverShift, splitOnOffShifts, sParamRoleType, customisedAward)
                        End If
                    End If

                End With
            Next

        Else
            With daySplits.PaidSplits(a4)
                If .RoleType = sParamRoleType AndAlso .IsOT = False Then
                    If .IsPH = True AndAlso bIsClosed = True Then
                        ApplyRulesToSplit(periodGroup, a4, dlyShifts, roles, dailyCov, staffI, iCurrDayI, unPaidRules, nextDayI, onOffCarryOverShift, splitOnOffShifts, sParamRoleType, customisedAward)
                    Else
                        ApplyRulesToSplit(periodGroup, a4, dlyShifts, roles, dailyCov, staffI, iCurrDayI, allRules, nextDayI, onOffCarryOverShift, splitOnOffShifts, sParamRoleType, customisedAward)

                    End If
                End If
            End With
        End If

        daySplits = Nothing
    End Sub

    ''' <summary>
    ''' Applies each rule whose NADays entry for nextDayIndex1_14 is False and whose column exists
    ''' in dailyCov, with no core or NotCore filtering. The positional call sends onOffTurnedOn into
    ''' bLoopingFirstTime and splitOnOffShifts into excludeCSOnOffShifts, while the callee's own
    ''' onOffTurnedOn and splitOnOffShifts are both False.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub ApplyRulesToSplit(ByVal periodGroup As PeriodGroup, ByVal iSplit As Integer,
                   ByVal dlyShifts As DailyShiftList, ByVal roles As List(Of clGroups.clRole),
                   ByRef dailyCov As clSubmitted, ByVal staffI As Integer, ByVal iCurrDayI As Integer,
                   ByVal allRules As List(Of clGroups.clRule), ByVal nextDayIndex1_14 As Integer,
                   ByVal onOffTurnedOn As Boolean, ByVal splitOnOffShifts As Boolean, ByVal oPrm As String, ByVal customisedAward As ObsaTo.Core.CustomisedAward)
        Dim daySplits As clSubmitted.clDay = (dailyCov.Rows(staffI).Days(iCurrDayI))

        For i As Integer = 0 To allRules.Count - 1
            If allRules(i).NADays IsNot Nothing = True AndAlso allRules(i).NADays(nextDayIndex1_14) = False Then

                Dim colI As Integer = dailyCov.Columns.IndexOf(allRules(i).Col)
                If colI <> -1 Then

                    AllocateSpanToColumn(periodGroup, dlyShifts, roles, dailyCov, daySplits.PaidSplits, iSplit, allRules(i), colI, iCurrDayI, False, False, onOffTurnedOn, splitOnOffShifts, customisedAward, oPrm, False, False)

                End If
            End If

        Next
        daySplits = Nothing
    End Sub

    ''' <summary>
    ''' Finds the roster shift holding a paid split, asks MatchExceptionColumn whether part or all
    ''' of the split belongs in another column, and passes the pieces to ApplySplitMinutes. When
    ''' minutes were worked before an on/off switch, the split is cut at its start plus the
    ''' remaining minutes. Otherwise the whole span goes to the rule's column, to the exception
    ''' column, or to both. Overtime assessments skip non-overtime splits and always pass
    ''' onOffTurnedOn as True.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub AllocateSpanToColumn(ByVal periodGroup As PeriodGroup, ByVal dayShifts As DailyShiftList, ByVal roles As List(Of clGroups.clRole), ByVal dayCov As clSubmitted, ByRef paidSplits As List(Of clSubmitted.clPaidSplit), ByVal iSplit As Integer, ByVal rule As clGroups.clRule, ByVal colI As Integer, ByVal dayIndex As Integer, ByVal onOffTurnedOn As Boolean, splitOnOffShifts As Boolean, ByVal bLoopingFirstTime As Boolean, ByVal excludeCSOnOffShifts As Boolean, ByVal customisedAward As ObsaTo.Core.CustomisedAward, Optional ByVal roleType As String = "", Optional bOTassessment As Boolean = False, Optional bPublicHolsPass As Boolean = False)

        ' Zero-length splits add no minutes and are ignored.
        If paidSplits(iSplit).Span.Minutes = 0 Then Exit Sub
        If iSplit < paidSplits.Count = False Then Exit Sub

        If bOTassessment = False OrElse paidSplits(iSplit).IsOT Then


            Dim dayShiftsTodayOrTmrw As ShiftList
            ' Exceptions are matched against the shift view without excepted roles when the shift
            ' list is set up that way.
            If dayShifts.UseDaysExcludingExceptedRolesForExceptions Then
                dayShiftsTodayOrTmrw = dayShifts.DaysExcludingExceptedRoles(dayIndex)
            Else
                dayShiftsTodayOrTmrw = dayShifts.Days(dayIndex)
            End If

            Dim originalCol As Integer = colI
            Dim shiftI As Integer = dayShiftsTodayOrTmrw.ShiftSpanning(paidSplits(iSplit).Span) 'assume it is contained within one daily shift


            ' No single shift holds the split, so it is assumed to run past midnight. The next
            ' day's list is used while dayIndex stays within 0–13 (on the last day the current
            ' list is kept), and the span is moved back 1440 minutes. For example, a 1500–1620
            ' split is searched as 60–180. The bumped dayIndex is also what MatchExceptionColumn
            ' receives.
            If shiftI = -1 Then 'split crosses into next day
                dayIndex += 1
                If dayIndex <= 13 Then
                    If dayShifts.UseDaysExcludingExceptedRolesForExceptions Then
                        dayShiftsTodayOrTmrw = dayShifts.DaysExcludingExceptedRoles(dayIndex)
                    Else
                        dayShiftsTodayOrTmrw = dayShifts.Days(dayIndex)
                    End If
                End If
                shiftI = dayShiftsTodayOrTmrw.ShiftSpanning(paidSplits(iSplit).Span - 1440) 'assume it is contained within one daily shift


            End If

            Dim needToCalculateRemainingMinsOnOffShift As Boolean = False
            Dim workedMinsOnShift As Integer = 0 'minutes worked before being turned ON or midnight
            ' Without a shift, a split is still allocated to the rule's own column when the
            ' excepted-roles view is in use; otherwise it is not allocated at all.
            If shiftI <> -1 OrElse dayShifts.UseDaysExcludingExceptedRolesForExceptions Then
                Dim StandardShift As Boolean = False


                Dim sSubString As String = ""

                If shiftI <> -1 Then

                    Dim allocShiftStruct As modSubmitted.clShiftStruct = dayShiftsTodayOrTmrw(shiftI)


                    ' MatchExceptionColumn returns the name of an exception column, or blank for
                    ' none. The on/off flag, worked minutes and StandardShift locals passed to it
                    ' are what the branches below act on.
                    sSubString = MatchExceptionColumn(dayIndex, periodGroup, rule, paidSplits, colI, iSplit, allocShiftStruct, allocShiftStruct.TotalMinutes, roles, paidSplits(iSplit).Span, bLoopingFirstTime, excludeCSOnOffShifts, needToCalculateRemainingMinsOnOffShift, workedMinsOnShift, roleType, StandardShift, bOTassessment, bPublicHolsPass)
                End If

                'workedMinsOnShift > 0 means the shift was turned on or off within this split,
                'so the remaining time of the split is processed separately

                If needToCalculateRemainingMinsOnOffShift AndAlso workedMinsOnShift > 0 Then
                    ' remainingMins is the part of the split not worked before the switch.
                    ' Example: a 480–720 split (240 minutes) with 90 worked gives 150, so 480–630
                    ' goes to the rule's column and 630–720 to the exception step.
                    Dim remainingMins As Integer = paidSplits(iSplit).Span.Minutes - workedMinsOnShift

                    'check if there is a Remaining time to process
                    If remainingMins > 0 Then
                        ApplySplitMinutes(originalCol, dayCov, paidSplits, New clPeriod(paidSplits(iSplit).Span.StartTime, paidSplits(iSplit).Span.StartTime + remainingMins), iSplit, rule, If(bOTassessment, True, onOffTurnedOn), splitOnOffShifts, bLoopingFirstTime, excludeCSOnOffShifts, customisedAward)

                    End If

                    ' The on/off flag is already True here, so this runs only when an exception
                    ' column was named; with none, only the leading piece was allocated.
                    If (needToCalculateRemainingMinsOnOffShift = False OrElse sSubString <> "") Then

                        'draw colour codes for part split that is standard shift
                        If sSubString <> "" Then

                            'draw remaining colour code
                            If StandardShift Then
                                ' For a standard shift, the trailing piece is credited to the
                                ' rule's own column before it is credited to the exception column.
                                ApplySplitMinutes(originalCol, dayCov, paidSplits, New clPeriod(paidSplits(iSplit).Span.StartTime + remainingMins, paidSplits(iSplit).Span.EndTime), iSplit, rule, If(bOTassessment, True, onOffTurnedOn), splitOnOffShifts, bLoopingFirstTime, excludeCSOnOffShifts, customisedAward)
                            End If
                            ' A named column missing from dayCov falls back to the rule's column,
                            ' so the trailing piece then lands there.
                            originalCol = dayCov.Columns.IndexOf(sSubString)

                            'in case col not found keep original col
                            If originalCol = -1 Then

                                originalCol = colI

                            End If

                        End If
                        ApplySplitMinutes(originalCol, dayCov, paidSplits, New clPeriod(paidSplits(iSplit).Span.StartTime + remainingMins, paidSplits(iSplit).Span.EndTime), iSplit, rule, If(bOTassessment, True, onOffTurnedOn), splitOnOffShifts, bLoopingFirstTime, excludeCSOnOffShifts, customisedAward)

                        Exit Sub

                    End If
                Else
                    ' Whole-span path: a split with no on/off cut is credited in one piece, to the
                    ' exception column if one was named and otherwise to the rule's column. When
                    ' the flag is set but no minutes were worked and no exception column was
                    ' named, nothing is allocated.
                    If (needToCalculateRemainingMinsOnOffShift = False OrElse sSubString <> "") Then

                        'draw colour codes for part split that is standard shift
                        If sSubString <> "" Then


                            'draw remaining colour code
                            If StandardShift Then
                                ' A standard shift credits the whole span to the rule's column as
                                ' well as to the exception column.
                                ApplySplitMinutes(originalCol, dayCov, paidSplits, paidSplits(iSplit).Span, iSplit, rule, If(bOTassessment, True, onOffTurnedOn), splitOnOffShifts, bLoopingFirstTime, excludeCSOnOffShifts, customisedAward)

                            End If

                            originalCol = dayCov.Columns.IndexOf(sSubString)

                            If originalCol = -1 Then

                                originalCol = colI  ' if col not found the default col

                            End If

                        End If

                        ApplySplitMinutes(originalCol, dayCov, paidSplits, paidSplits(iSplit).Span, iSplit, rule, If(bOTassessment, True, onOffTurnedOn), splitOnOffShifts, bLoopingFirstTime, excludeCSOnOffShifts, customisedAward)

                    End If

                End If

            End If
        End If
    End Sub


End Module
End Namespace
