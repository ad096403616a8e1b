' Works out the pay-column minutes for one staff row of a submitted timesheet. The period covers
' days 0 to 13, and a weekly timesheet ends at day 6. AllocateSubmittedPaidShiftsToPayMinutes
' clears the row's pay minutes and hands off to AllocateRowPaidShifts. Afterwards it resets
' optional columns the staff record does not enable and removes invalid adjustments.
' AllocateRowPaidShifts runs a fixed pipeline over the row's PaidSplits: holiday splitting,
' overtime marking and wrap rules, per-day and per-role rule passes, overtime allocation, penalty
' accounting, calculations and percentage add-ons. Each step works on the splits the previous step
' left, so the order of calls matters. FindSiteSettings separately builds a HolidayFilter from one
' site's public holidays.
Namespace WelroDex
Partial Public Module modSubmitted

    ''' <summary>
    ''' Returns a HolidayFilter named after siteCode. Holidays are loaded into filter.PubHols only
    ''' when the site is found in GarviDex.Sites and the connection to it succeeds. The server path
    ''' passed to ConnectToSite is the site's Server joined with a configured setting.
    ''' </summary>
    Private Function FindSiteSettings(ByVal siteCode As String) As HolidayFilter
        Dim filter As HolidayFilter
        Dim siteIx As Integer

        filter = New HolidayFilter
        filter.Name = siteCode
        siteIx = SiteIndexOf(_comodFiles.GarviDex.Sites, siteCode)
        ' SiteIndexOf gives -1 for an unknown code, and the caller then gets a filter with only
        ' Name set.
        If siteIx = -1 Then Return filter

        With _comodFiles.GarviDex.Sites(siteIx)
            ' ReadLocalPubHols and ShowNoMainSite run only inside the success branch, so a failed
            ' connection leaves PubHols as the new filter created it.
            If StartupHelpers.StartupTasks.ConnectToSite(Nothing, .Server & CStr(GetSettingByIndex(210402)), CStr(GetPath(_comodFiles.Paths, .Server & CStr(GetSettingByIndex(210402)), .SiteName)), .SiteName, .Password, False) Then
                ReadLocalPubHols(Nothing, False, True, False, filter.PubHols, True, True)
                StartupHelpers.StartupTasks.ShowNoMainSite(Nothing, True, False)
            End If
        End With

        Return filter
    End Function

    ''' <summary>
    ''' Public entry for one row: RowIndex picks the row in subUse.Rows, and subUse is changed in
    ''' place.
    ''' </summary>
    Public Sub AllocateSubmittedPaidShiftsToPayMinutes(
                    ByVal Form As Form,
                    ByVal SiteCode As String, ByVal StaffRec As clStaff.Entry, ByRef subUse As clSubmitted,
                    ByVal RowIndex As Integer, ByVal StartDate As Date,
                    ByVal DayPHParts As List(Of List(Of clPeriod)), ByVal Columns As clSubmitted.clColumns,
                    ByVal LastTimesheet As clSubmitted, ByVal HoursSpread As clPaySpread,
                    ByVal TwoOrFourWeekBaseTS As modSubmitted.EightFourTwoWeekBaseTS, ByVal comingFromRoster As Boolean, ByVal isWeekly As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward)

        Dim staffCode As String
        Dim department As String
        Dim payGroup As clGroups.clPayGroup
        Dim colIx As Integer
        Dim dayIx As Integer
        Dim splitIx As Integer

        staffCode = subUse.Rows(RowIndex).StaffCode
        department = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(SiteCode, staffCode)
        ' A timesheet with no pay groups of its own falls back to the pay group that applies at
        ' StartDate.
        If subUse.PayGroups.Groups.Count = 0 Then
            payGroup = _comodFiles.Groups.GetPayGroupAt(StartDate)
        Else
            payGroup = subUse.PayGroups
        End If

        ' Every column of the row is cleared first, because later steps add into column minutes
        ' with += and would otherwise build on stale values.
        For colIx = 0 To Columns.Count - 1
            subUse.Rows(RowIndex).ClearPayMinutes(colIx, -1, True, Columns(colIx).IsManual, payGroup.Columns.Count)
        Next

        ' DayPHParts is passed through Clone before allocation. The department, looked up once
        ' above, is used for any filler split created later.
        AllocateRowPaidShifts(
                    Form,
                    StaffRec, subUse, payGroup, RowIndex, StartDate, Clone(DayPHParts),
                    department, LastTimesheet, HoursSpread, TwoOrFourWeekBaseTS, comingFromRoster, isWeekly, siteCustomisedAward)

        ' For each optional column, StaffRec indexed by the column name gives the staff member's
        ' flag. When it is false, that column is reset to a new clTSCol in every split of all 14
        ' days.
        For colIx = 0 To Columns.Count - 1
            If Columns(colIx).IsOpt Then
                If Not StaffRec(Columns(colIx).Name) Then
                    ' Days 0 to 13 are always visited, even for weekly timesheets, so Days must
                    ' hold 14 entries.
                    For dayIx = 0 To 13
                        For splitIx = 0 To subUse.Rows(RowIndex).Days(dayIx).PaidSplits.Count - 1
                            subUse.Rows(RowIndex).Days(dayIx).PaidSplits(splitIx).SplitColumnMinutes(colIx) = New clSubmitted.clTSCol
                        Next
                    Next
                End If
            End If
        Next
        subUse.Rows(RowIndex).RemoveInvalidAdjustments(subUse.Columns)

    End Sub

    ''' <summary>
    ''' Fills the row's split column minutes for one staff member. The order of steps matters,
    ''' because several helpers rebuild or merge PaidSplits, and the DailyShiftList is rebuilt after
    ''' splitting so it matches the new splits.
    ''' </summary>
    Private Sub AllocateRowPaidShifts(
                    ByVal form As Form,
                    ByVal staffRec As clStaff.Entry, ByRef subUse As clSubmitted, ByVal payGroup As clGroups.clPayGroup, ByVal rowIndex As Integer, ByVal startDate As Date,
                    ByVal dayPHParts As List(Of List(Of clPeriod)), ByVal department As String,
                    ByVal lastTimesheet As clSubmitted, ByVal hoursSpread As clPaySpread, ByVal weekBaseTS As EightFourTwoWeekBaseTS, ByVal comingFromRoster As Boolean, ByVal isWeekly As Boolean,
                    ByVal customisedAward As ObsaTo.Core.CustomisedAward)

        Dim staffGroup As clGroups.clGroup
        Dim optRoles As List(Of clGroups.clRole)
        Dim roles As List(Of clGroups.clRole)
        Dim naRoles As List(Of String)
        Dim extraSplits As List(Of clSubmitted.clPaidSplit)()
        Dim lastDay As clSubmitted.clDay
        Dim lastPHParts As List(Of clPeriod)
        Dim lastRowIx As Integer
        Dim wrapSplit As Boolean
        Dim shifts As DailyShiftList
        Dim workedRoles As List(Of String)
        Dim paidRoles As List(Of String)
        Dim onTopRoles As List(Of String)
        Dim periodInfo As PeriodGroup
        Dim spreadRow As clPaySpread.clRow
        Dim spreadIx As Integer
        Dim lastDayIx As Integer
        Dim otMinutes() As Integer
        Dim roleIx As Integer
        Dim phIx As Integer
        Dim partIx As Integer
        Dim dayIx As Integer
        Dim splitIx As Integer
        Dim colIx As Integer
        Dim targetColIx As Integer
        Dim totalMins As Integer
        Dim multiplier As Single
        Dim mins As Single
        Dim pcMins As Single
        Dim roleOpt As enmRoleOptions
        Dim penaltiesOnly As Boolean
        Dim coreOnly As Boolean
        Dim nonCoreOnly As Boolean

        ' Staff whose start date falls after the period's last day are skipped. That day is
        ' StartDate+6 for weekly and StartDate+13 for fortnightly. For example, with a fortnightly
        ' start of the 1st, a staff start on the 15th exits here, while a start on the 14th is
        ' processed.
        If staffRec.StartDateSet Then
            If staffRec.StartDate.Date > startDate.Date.AddDays(If(isWeekly, 6, 13)) Then Exit Sub
        End If

        staffGroup = GetPayGroup(staffRec, payGroup)
        optRoles = New List(Of clGroups.clRole)
        roles = New List(Of clGroups.clRole)

        naRoles = New List(Of String)

        ' With no staff group the sub returns before the row's PayGroup name is written.
        If staffGroup Is Nothing Then Exit Sub

        ' One slot per day, 0 to 13. A slot stays Nothing unless ApplyRolePenaltyRules fills it,
        ' and filled slots are appended to the day at the very end.
        ReDim extraSplits(13)
        subUse.Rows(rowIndex).PayGroup = staffGroup.Name

        ' Only roles whose ApplicGroups contain the staff group take part. Optional-allowance
        ' roles are kept apart in optRoles for ApplyOptAllowances. Other roles go to roles, and
        ' those flagged NAExceptions are also listed by name for DailyShiftList.
        For roleIx = 0 To payGroup.Roles.Count - 1
            If payGroup.Roles(roleIx).ApplicGroups.Contains(staffGroup.Name) Then
                If payGroup.Roles(roleIx).IsOptAllowance Then
                    optRoles.Add(Clone(payGroup.Roles(roleIx)))
                Else
                    roles.Add(Clone(payGroup.Roles(roleIx)))
                    If payGroup.Roles(roleIx).NAExceptions Then
                        naRoles.Add(payGroup.Roles(roleIx).Name)
                    End If
                End If
            End If
        Next

        lastDay = Nothing
        lastPHParts = New List(Of clPeriod)
        lastRowIx = -1
        ' Looks up the previous timesheet's row for this staff code and the holiday parts of its
        ' last day, index 6 or 13 by the current isWeekly.
        If Not lastTimesheet Is Nothing Then
            lastRowIx = lastTimesheet.Rows.IndexOf(subUse.Rows(rowIndex).StaffCode)
            lastPHParts = lastTimesheet.DayPHParts(If(isWeekly, 6, 13))

            ' Walks backwards so that RemoveAt does not shift the parts still to be checked. A
            ' previous-day part that contains clTime(48, 0) is dropped when day 0 of this period
            ' has no holiday parts. It is also dropped when any of day 0's parts has zero overlap
            ' with 0 to 1440 minutes.
            For phIx = lastPHParts.Count - 1 To 0 Step -1
                If lastPHParts(phIx).Contains(New clTime(48, 0), True) Then
                    If dayPHParts(0).Count = 0 Then
                        lastPHParts.RemoveAt(phIx)
                    Else
                        For partIx = 0 To dayPHParts(0).Count - 1
                            ' Exit For after a removal stops the same phIx from being removed
                            ' twice.
                            If dayPHParts(0)(partIx).OverlapMinutes(New clPeriod(New clTime(0), New clTime(1440))) = 0 Then
                                lastPHParts.RemoveAt(phIx)
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        End If
        ' lastDay stays Nothing when there is no previous timesheet or the staff code is absent
        ' from it.
        If lastRowIx <> -1 Then
            lastDay = lastTimesheet.Rows(lastRowIx).Days(If(isWeekly, 6, 13))
        End If

        ' Splitting at midnight applies only when the pay group does not keep wrapped penalties on
        ' the same day and business hours cross midnight.
        wrapSplit = Not payGroup.KeepWrappedPenaltiesOnSameDay AndAlso BusinessHoursIncludeMidnight(_comodFiles.GarviDex)

        ' This first shift list feeds the holiday splitters. It is rebuilt below once the splits
        ' have changed.
        shifts = New DailyShiftList(subUse, rowIndex, payGroup, lastDay, False, isWeekly, naRoles)

        workedRoles = New List(Of String)
        paidRoles = New List(Of String)
        onTopRoles = New List(Of String)

        ' Paid roles are the worked roles plus the leave roles. On-top roles are collected
        ' separately for ApplyCalculations.
        For roleIx = 0 To roles.Count - 1
            If roles(roleIx).IsWorked Then workedRoles.Add(roles(roleIx).Name)
            If roles(roleIx).IsWorked OrElse roles(roleIx).IsLeave Then paidRoles.Add(roles(roleIx).Name)
            If roles(roleIx).OnTopOfSalary Then onTopRoles.Add(roles(roleIx).Name)
        Next

        ' The pay group's UseNewPHRules flag chooses which splitter divides shifts at
        ' public-holiday boundaries. Both splitters take the same arguments.
        If payGroup.UseNewPHRules Then
            ApplyPeriodSplitsByDay(subUse, shifts, startDate, rowIndex, dayPHParts, wrapSplit, payGroup.KeepWrapOnDayIndex, payGroup.KeepWrapOnPubHols, payGroup.UseMajorityDayForPenalties, lastPHParts, isWeekly)
        Else
            ApplyPublicHolidaySplits(subUse, shifts, startDate, rowIndex, dayPHParts, wrapSplit, payGroup.KeepWrapOnDayIndex, payGroup.KeepWrapOnPubHols, payGroup.UseMajorityDayForPenalties, lastPHParts, isWeekly)
        End If

        ValidatePaidSplitRoles(subUse, rowIndex, staffGroup, roles)
        MergeAdjacentPublicHolidaySplits(subUse, rowIndex)
        shifts = New DailyShiftList(subUse, rowIndex, payGroup, lastDay, False, isWeekly, naRoles)

        ' periodInfo carries the base-period setting, the staff code and the worked role names
        ' into the rule passes.
        periodInfo = New PeriodGroup
        With periodInfo
            .Period = weekBaseTS
            .Note = subUse.Rows(rowIndex).StaffCode
            .Members = workedRoles
        End With

        ' The overtime steps run in this order: max-starts marking, wrap rules, overtime rules,
        ' merging of OT splits, role penalties, then the overnight OT split.
        If staffGroup.OT.Use Then
            If staffGroup.OT.MaxStarts.PerWeek > 0 Then
                MarkOvertimeByMaxStarts(subUse, rowIndex, staffGroup, workedRoles)
            End If

            ' otMinutes has two elements and is shared by both ApplyDailyWrapRules calls. The
            ' False pass runs only when OverSecondMins is positive, and the True pass always runs.
            ReDim otMinutes(1)
            If staffGroup.OT.OverSecondMins > 0 Then
                ApplyDailyWrapRules(False, shifts, subUse, rowIndex, dayPHParts, payGroup, staffGroup, lastDay, roles, otMinutes)
            End If
            ApplyDailyWrapRules(True, shifts, subUse, rowIndex, dayPHParts, payGroup, staffGroup, lastDay, roles, otMinutes)

            ApplyOvertimeRules(staffRec, subUse, rowIndex, payGroup, staffGroup, weekBaseTS, roles)

            MergeAdjacentOtSplits(subUse, rowIndex)
            ApplyRolePenaltyRules(periodInfo, startDate, shifts, subUse, rowIndex, dayPHParts, payGroup, staffGroup, roles, extraSplits, isWeekly, customisedAward)

            If wrapSplit AndAlso payGroup.ApplyWrapRulesToOT Then
                SplitOvernightOtAtMidnight(subUse, rowIndex, payGroup.KeepWrapOnDayIndex, payGroup.KeepWrapOnPubHols, dayPHParts)
            End If
        End If

        ' The staff group's rules are applied to each day as a whole. A split index of -1 means no
        ' single split is targeted.
        For dayIx = 0 To 13
            ProcessDayInTwoPasses(periodInfo, startDate, dayPHParts, wrapSplit, payGroup.KeepWrapOnDayIndex, payGroup.KeepWrapOnPubHols, payGroup.UseMajorityDayForPenalties, payGroup.WhenThereIsNoMajorityUseNextDay, payGroup.MajorityNextDayOnDayIndex, payGroup.ApplyWrapRulesToOT, False, shifts, roles, False, subUse, rowIndex, dayIx, staffGroup.Rules, staffGroup.PHRules, staffGroup.UsePHRules, isWeekly, customisedAward, -1, False, False, False, False)
        Next

        ' The two Select blocks are independent, so options named
        ' USE_RULES_AND_ALSO_PROCESS_NORMALLY... go through both. First come the role's own rules
        ' per day, then the staff-group rules per matching split.
        For roleIx = 0 To roles.Count - 1
            roleOpt = roles(roleIx).RoleOpt
            Select Case roleOpt
                Case enmRoleOptions.USE_RULES, enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY, enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_PENALTIES_ONLY, enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_NON_CORE_ONLY, enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_CORE_ONLY, enmRoleOptions.MARK_AS_OT_AND_USE_RULES

                    For dayIx = 0 To 13
                        ProcessDayRoleSplits(periodInfo, startDate, dayPHParts, wrapSplit, payGroup.KeepWrapOnDayIndex, payGroup.KeepWrapOnPubHols, shifts, roles, roles(roleIx).Name, subUse, rowIndex, dayIx, roles(roleIx).Rules, roles(roleIx).PHRules, roles(roleIx).UsePHRules, isWeekly, customisedAward, -1)
                    Next
            End Select

            roleOpt = roles(roleIx).RoleOpt
            Select Case roleOpt
                Case enmRoleOptions.PROCESS_NORMALLY, enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY, enmRoleOptions.PROCESS_NORMALLY_FOR_PENALTIES_ONLY, enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_PENALTIES_ONLY, enmRoleOptions.USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE, enmRoleOptions.PROCESS_NORMALLY_FOR_NON_CORE_ONLY, enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_NON_CORE_ONLY, enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_CORE_ONLY
                    ' These flags narrow the staff-group pass. penaltiesOnly is set for the two
                    ' "penalties only" options, coreOnly for the core-related options and
                    ' nonCoreOnly for the two "non-core only" options.
                    penaltiesOnly = roles(roleIx).RoleOpt = enmRoleOptions.PROCESS_NORMALLY_FOR_PENALTIES_ONLY OrElse roles(roleIx).RoleOpt = enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_PENALTIES_ONLY
                    coreOnly = roles(roleIx).RoleOpt = enmRoleOptions.USE_RULES_AND_ACCOUNT_FOR_PENALTIES OrElse roles(roleIx).RoleOpt = enmRoleOptions.USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE OrElse roles(roleIx).RoleOpt = enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_CORE_ONLY
                    nonCoreOnly = roles(roleIx).RoleOpt = enmRoleOptions.PROCESS_NORMALLY_FOR_NON_CORE_ONLY OrElse roles(roleIx).RoleOpt = enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_NON_CORE_ONLY

                    For dayIx = 0 To 13
                        For splitIx = 0 To subUse.Rows(rowIndex).Days(dayIx).PaidSplits.Count - 1
                            If subUse.Rows(rowIndex).Days(dayIx).PaidSplits(splitIx).RoleType = roles(roleIx).Name Then
                                ' Called once for each split of this role, passing splitIx so that
                                ' only that split is processed.
                                ProcessDayInTwoPasses(periodInfo, startDate, dayPHParts, wrapSplit, payGroup.KeepWrapOnDayIndex, payGroup.KeepWrapOnPubHols, payGroup.UseMajorityDayForPenalties, payGroup.WhenThereIsNoMajorityUseNextDay, payGroup.MajorityNextDayOnDayIndex, payGroup.ApplyWrapRulesToOT, penaltiesOnly, shifts, roles, True, subUse, rowIndex, dayIx, staffGroup.Rules, staffGroup.PHRules, staffGroup.UsePHRules, isWeekly, customisedAward, splitIx, False, coreOnly, nonCoreOnly, False)
                            End If
                        Next
                    Next
            End Select
        Next

        ' Optional allowances are applied after all rule passes, using the roles set aside
        ' earlier.
        ApplyOptAllowances(subUse, rowIndex, optRoles)

        If staffGroup.OT.Use Then
            ' When the staff group has overtime on, AdvancedAlloc.Use chooses between the advanced
            ' allocation rules and AllocationOfOvertimeHoursType1.
            If staffGroup.OT.AdvancedAlloc.Use Then
                ApplyAdvancedAllocRules(periodInfo, payGroup, startDate, subUse, rowIndex, staffGroup.OT.AdvancedAlloc, lastTimesheet, roles, wrapSplit, payGroup.KeepWrapOnDayIndex, payGroup.KeepWrapOnPubHols, payGroup.UseMajorityDayForPenalties, payGroup.WhenThereIsNoMajorityUseNextDay, payGroup.MajorityNextDayOnDayIndex, shifts, dayPHParts, isWeekly, customisedAward)
            Else
                AllocationOfOvertimeHoursType1(payGroup, startDate, subUse, rowIndex, staffGroup, lastTimesheet, roles, wrapSplit, payGroup.KeepWrapOnDayIndex, payGroup.KeepWrapOnPubHols, payGroup.UseMajorityDayForPenalties, payGroup.WhenThereIsNoMajorityUseNextDay, payGroup.MajorityNextDayOnDayIndex, shifts, dayPHParts, isWeekly)
            End If
        End If

        ' For the account-for-penalties options, each split of the role has its minutes weighted
        ' by column multiplier and summed. The split is then cleared, and the total is put into
        ' the column of the role's first rule. Example: 240 minutes at 1.0 plus 60 minutes at 1.5
        ' gives 330. If that column is not found, the split ends up empty.
        For roleIx = 0 To roles.Count - 1
            If roles(roleIx).RoleOpt = enmRoleOptions.USE_RULES_AND_ACCOUNT_FOR_PENALTIES OrElse roles(roleIx).RoleOpt = enmRoleOptions.USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE Then
                ' A non-zero Count counts as True here, so roles with no rules are skipped.
                If roles(roleIx).Rules.Count Then
                    targetColIx = subUse.Columns.IndexOf(roles(roleIx).Rules(0).Col)
                    For dayIx = 0 To 13
                        For splitIx = 0 To subUse.Rows(rowIndex).Days(dayIx).PaidSplits.Count - 1
                            If subUse.Rows(rowIndex).Days(dayIx).PaidSplits(splitIx).RoleType = roles(roleIx).Name Then
                                totalMins = 0
                                For colIx = 0 To subUse.Columns.Count - 1
                                    multiplier = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(subUse.Columns(colIx), customisedAward)
                                    mins = 0
                                    ' CInt rounds after each column, not once at the end. For
                                    ' example, 25 minutes at 1.5 gives 37.5, which banker's
                                    ' rounding turns into 38.
                                    totalMins = CInt(totalMins + subUse.Rows(rowIndex).Days(dayIx).PaidSplits(splitIx).SplitColumnMinutes(colIx).rawGetMinutes(mins) * multiplier)
                                Next
                                subUse.Rows(rowIndex).Days(dayIx).PaidSplits(splitIx).ClearPayMinutes(-1)
                                If targetColIx <> -1 Then subUse.Rows(rowIndex).Days(dayIx).PaidSplits(splitIx).SplitColumnMinutes(targetColIx).rawMinsNoSpan += totalMins
                                ' The pay-non-core option runs the staff-group rules again on the
                                ' emptied split, with the non-core-only flag set.
                                If roles(roleIx).RoleOpt = enmRoleOptions.USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE Then
                                    ProcessDayInTwoPasses(periodInfo, startDate, dayPHParts, wrapSplit, payGroup.KeepWrapOnDayIndex, payGroup.KeepWrapOnPubHols, payGroup.UseMajorityDayForPenalties, payGroup.WhenThereIsNoMajorityUseNextDay, payGroup.MajorityNextDayOnDayIndex, payGroup.ApplyWrapRulesToOT, False, shifts, roles, True, subUse, rowIndex, dayIx, staffGroup.Rules, staffGroup.PHRules, staffGroup.UsePHRules, isWeekly, customisedAward, splitIx, False, False, True, False)
                                End If
                            End If
                        Next
                    Next
                End If
            End If
        Next

        ' Staff missing from hoursSpread reach ApplyCalculations with a Nothing spread row.
        spreadRow = Nothing
        spreadIx = hoursSpread.Rows.IndexOf(subUse.Rows(rowIndex).StaffCode)
        If spreadIx <> -1 Then
            spreadRow = hoursSpread.Rows(spreadIx)
            ValidateSpreadSplitRoles(spreadRow, staffGroup, roles, dayPHParts)
        End If
        ApplyCalculations(form, payGroup, staffRec, subUse, rowIndex, staffGroup, spreadRow, workedRoles, paidRoles, onTopRoles, department, shifts, startDate, dayPHParts, comingFromRoster, isWeekly)
        ApplyMinMaxHoursRules(subUse, department, isWeekly)

        ' For each column with AddPCToCol set and a non-zero PCToAdd, the row's total minutes in
        ' that column times PCToAdd/100 are added to the target column. They go on the first split
        ' of the period's last day. For example, 600 minutes at 10 adds 60. Columns are handled in
        ' order, so an earlier addition into a column counts in that column's own total if it is
        ' processed later.
        lastDayIx = If(isWeekly, 6, 13)
        For colIx = 0 To subUse.Columns.Count - 1
            With subUse.Columns(colIx)
                If .AddPCToCol <> "" AndAlso .PCToAdd <> 0 Then
                    targetColIx = subUse.Columns.IndexOf(.AddPCToCol)
                    If targetColIx <> -1 Then
                        pcMins = subUse.Rows(rowIndex).GetSplitColumnMinutes(colIx) * (.PCToAdd / 100)
                        If pcMins <> 0 Then
                            With subUse.Rows(rowIndex).Days(lastDayIx)
                                ' A zero-length placeholder split with the staff department is
                                ' added when the last day has no splits, so the percentage has
                                ' somewhere to go.
                                If .PaidSplits.Count = 0 Then .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", department, "", False, False, Nothing))
                                .PaidSplits(0).SplitColumnMinutes(targetColIx).rawMinsNoSpan += pcMins
                            End With
                        End If
                    End If
                End If
            End With
        Next

        ' Extra splits gathered during role penalties are cloned onto the end of each day's list
        ' after every rule and calculation pass has run.
        For dayIx = 0 To 13
            If Not extraSplits(dayIx) Is Nothing Then
                For splitIx = 0 To extraSplits(dayIx).Count - 1
                    subUse.Rows(rowIndex).Days(dayIx).PaidSplits.Add(Clone(extraSplits(dayIx)(splitIx)))
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Counts a start for each day with worked minutes, separately for days 0 to 6 and 7 to 13.
    ''' Once a week's starts exceed MaxStarts.PerWeek, that day's splits are marked OT. With
    ''' AllowBal, the first excess day of week one is held back in balanceDayIx. In week two, one
    ''' extra start is allowed if week one fell short. For example, with PerWeek 5 and 4 starts in
    ''' week one, a sixth start in week two stays ordinary and a seventh is marked.
    ''' </summary>
    Private Sub MarkOvertimeByMaxStarts(ByRef subUse As clSubmitted, ByVal rowIndex As Integer, ByVal staffGroup As clGroups.clGroup, ByVal workedRoles As List(Of String))

        Dim firstWeekStarts As Integer = 0
        Dim secondWeekStarts As Integer = 0
        Dim balanceDayIx As Integer = -1
        Dim week As Integer
        Dim weekDay As Integer

        For week = 0 To 1
            Dim starts As Integer = 0
            For weekDay = 0 To 6
                Dim dayIx As Integer = week * 7 + weekDay
                With subUse.Rows(rowIndex).Days(dayIx)
                    If .TotalMinutes(workedRoles, True) > 0 Then
                        starts += 1
                        If week = 0 Then firstWeekStarts += 1
                        If week = 1 Then secondWeekStarts += 1
                        ' Without AllowBal, every start past the limit is marked straight away.
                        If starts > staffGroup.OT.MaxStarts.PerWeek Then
                            If staffGroup.OT.MaxStarts.AllowBal Then
                                If week = 0 Then
                                    If balanceDayIx = -1 Then
                                        balanceDayIx = dayIx
                                    Else
                                        .MarkAllSplitsOT(True, enmBreakdownFlag.ALL_SPLITS, False, False)
                                    End If
                                ElseIf firstWeekStarts < staffGroup.OT.MaxStarts.PerWeek Then
                                    If starts > staffGroup.OT.MaxStarts.PerWeek + 1 Then
                                        .MarkAllSplitsOT(True, enmBreakdownFlag.ALL_SPLITS, False, False)
                                    End If
                                Else
                                    .MarkAllSplitsOT(True, enmBreakdownFlag.ALL_SPLITS, False, False)
                                End If
                            Else
                                .MarkAllSplitsOT(True, enmBreakdownFlag.ALL_SPLITS, False, False)
                            End If
                        End If
                    End If
                End With
            Next
        Next

        ' The held week-one day is marked only when week two also reaches the limit. For example,
        ' with PerWeek 5, 6 starts then 4 leaves it ordinary, while 6 starts then 5 marks it.
        If secondWeekStarts >= staffGroup.OT.MaxStarts.PerWeek AndAlso balanceDayIx <> -1 Then
            subUse.Rows(rowIndex).Days(balanceDayIx).MarkAllSplitsOT(True, enmBreakdownFlag.ALL_SPLITS, False, False)
        End If

    End Sub

    ''' <summary>
    ''' Joins neighbouring OT splits in list order when the PH flag, department and role match and
    ''' one ends where the next starts. Only the earlier split's span is extended, and the later
    ''' split is removed.
    ''' </summary>
    Private Sub MergeAdjacentOtSplits(ByRef subUse As clSubmitted, ByVal rowIndex As Integer)

        Dim dayIx As Integer
        Dim splitIx As Integer

        For dayIx = 0 To 13
            ' Walking backwards lets chains collapse. For example, 9–10, 10–11 and 11–12 first
            ' become 9–10 and 10–12, then 9–12.
            For splitIx = subUse.Rows(rowIndex).Days(dayIx).PaidSplits.Count - 1 To 1 Step -1
                With subUse.Rows(rowIndex).Days(dayIx)
                    If .PaidSplits(splitIx).IsOT AndAlso .PaidSplits(splitIx - 1).IsOT AndAlso .PaidSplits(splitIx).IsPH = .PaidSplits(splitIx - 1).IsPH AndAlso .PaidSplits(splitIx).Span.StartTime = .PaidSplits(splitIx - 1).Span.EndTime AndAlso .PaidSplits(splitIx).Department = .PaidSplits(splitIx - 1).Department AndAlso .PaidSplits(splitIx).RoleType = .PaidSplits(splitIx - 1).RoleType Then
                        .PaidSplits(splitIx - 1).Span.EndTime = New clTime(.PaidSplits(splitIx).Span.EndTime)
                        .PaidSplits.RemoveAt(splitIx)
                    End If
                End With
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same merge as MergeAdjacentOtSplits, but for public-holiday splits, with no OT test. It runs
    ''' right after the holiday splitters, before the shift list is rebuilt.
    ''' </summary>
    Private Sub MergeAdjacentPublicHolidaySplits(ByRef subUse As clSubmitted, ByVal rowIndex As Integer)

        Dim dayIx As Integer
        Dim splitIx As Integer

        For dayIx = 0 To 13
            For splitIx = subUse.Rows(rowIndex).Days(dayIx).PaidSplits.Count - 1 To 1 Step -1
                With subUse.Rows(rowIndex).Days(dayIx)
                    ' Both splits must be PH, touch end-to-start, and share department and role. A
                    ' split is never merged with one that is not next to it in the list.
                    If .PaidSplits(splitIx).IsPH AndAlso .PaidSplits(splitIx - 1).IsPH AndAlso .PaidSplits(splitIx).Span.StartTime = .PaidSplits(splitIx - 1).Span.EndTime AndAlso .PaidSplits(splitIx).Department = .PaidSplits(splitIx - 1).Department AndAlso .PaidSplits(splitIx).RoleType = .PaidSplits(splitIx - 1).RoleType Then
                        .PaidSplits(splitIx - 1).Span.EndTime = New clTime(.PaidSplits(splitIx).Span.EndTime)
                        .PaidSplits.RemoveAt(splitIx)
                    End If
                End With
            Next
        Next

    End Sub

End Module
End Namespace
