' Rewrites one roster day's shift splits from the staff members' clock-ons, so that time worked
' under a clocked role, department or set of optional allowances becomes its own split. For each
' shift, the staff member's clock entry is found in the current or the other week's clocks, and
' the clock pairs that touch each split are gathered. The split is then cut at each clock-in, and
' the parts before and after the clocked block are kept as separate splits. Leave-role splits pass
' through as they are. AllowanceUtils merges and values the allowances, and the new split list
' replaces the one on the roster shift.
Imports AllowanceHelpers

Namespace WelroDex.TimesheetUtilsv2_0
    Partial Public Module modAPITimesheetFillv2_0

        ''' <summary>
        ''' Works on the day at position i of Roster.Days and changes that day's shifts in place.
        ''' Index values of 7 and above are read from prevWeekClocks at i Mod 7. StaffList and
        ''' staffPayGroup are only used to check a clocked department against the staff member.
        ''' </summary>
        Private Sub ConvertClocksToRoster(ByVal i As Integer, ByRef Roster As ObsaTo.Core.Roster, ByVal currClocks As clClockTimes, ByVal prevWeekClocks As clClockTimes, ByVal SoftSettings As clGarviDexSettings, ByVal SiteSettings As clSiteSettings, ByVal PayGroup As clGroups.clPayGroup, ByVal staffPayGroup As String, ByVal StaffList As ObsaTo.Core.StaffList)

            Dim staffEntry As clClockTimes.clEntry = Nothing
            Dim weekClocks As clClockTimes = Nothing
            Dim entryDate As DateTime

            'end of day handling for the site
            Dim useClosestInterval As Boolean = SiteSettings.EndOfDayActions = clSiteSettings.enUMEndofDayActionsFromClockon.REPLACE_WITH_CLOSEST_CLOCK_INTERVAL
            ' Any non-zero end-of-day action counts here. It gates whether a clocked role or
            ' department is copied onto the new split blocks further down.
            Dim hasEndOfDayAction As Boolean = SiteSettings.EndOfDayActions <> 0
            Dim useOptAllow As Boolean = SoftSettings.Custom.UsesOptAllow

            Dim leaveRoles As New List(Of String)
            ' Stays Nothing when allowances are not in use; otherwise it is passed to each
            ' AllowanceUtils call as the allowance definitions.
            Dim allowanceLookup As ObsaTo.Core.APIDictionaryList(Of Long, ObsaTo.Core.OptAllowance) = Nothing

            'optional allowances are only used when the site has some defined
            If useOptAllow AndAlso SiteSettings.OptAllow IsNot Nothing AndAlso SiteSettings.OptAllow.Count > 0 Then
                allowanceLookup = AllowanceUtils.ToLibraryDictionary(SiteSettings.OptAllow)
            Else
                ' Allowance handling is switched off for the rest of the method when the setting
                ' is on but the site defines none, so later checks only need useOptAllow.
                useOptAllow = False
            End If

            'nothing to take from the clocks
            If Not SiteSettings.PromptForDeptAtClockon AndAlso Not SiteSettings.PromptForRoleAtClockon AndAlso Not useOptAllow Then
                ' Leaves the roster untouched, including the allowance valuing at the end of the
                ' shift loop.
                Exit Sub
            End If

            'collect the leave roles - splits in these roles are left alone
            For roleIndex As Integer = 0 To PayGroup.Roles.Count - 1
                If PayGroup.Roles(roleIndex).IsLeave Then
                    Dim roleName As String = PayGroup.Roles(roleIndex).Name
                    ' Role names are kept once each, even when several leave roles share a name.
                    If Not leaveRoles.Contains(roleName) Then
                        leaveRoles.Add(roleName)
                    End If
                End If
            Next

            ' i selects the day by its position among the roster's day keys.
            Dim dayKey As DateTime = Roster.Days.Keys(i)

            For shiftIndex As Integer = 0 To Roster.Days(dayKey).Shifts.Count - 1

                ' The shift is worked on through the object returned by _comodMain.Clone; only its
                ' Splits are written back to the roster at the end of this loop.
                Dim shift As ObsaTo.Core.Roster.Shift = _comodMain.Clone(Of ObsaTo.Core.Roster.Shift)(Roster.Days(dayKey).Shifts(shiftIndex))
                Dim staffId As String = shift.StaffCode

                'days 0-6 come from the current clocks, later days from the other week
                Dim dayIndex As Integer = i
                ' Example: i = 9 reads day 2 of prevWeekClocks, while i = 3 reads day 3 of
                ' currClocks.
                If i <= 6 Then
                    weekClocks = currClocks
                Else
                    weekClocks = prevWeekClocks
                    dayIndex = i Mod 7
                End If

                'locate the clocks of this staff member for the day
                staffEntry = Nothing
                ' When the chosen week has no clocks, staffEntry stays Nothing and the shift's
                ' splits are kept, apart from the allowance valuing below.
                If weekClocks IsNot Nothing Then
                    For entryIndex As Integer = 0 To weekClocks.Days(dayIndex).Entries.Count - 1
                        ' Only the first entry with a matching staff code is used for the day.
                        If weekClocks.Days(dayIndex).Entries(entryIndex).StaffCode = staffId Then
                            staffEntry = weekClocks.Days(dayIndex).Entries(entryIndex)
                            Exit For
                        End If
                    Next
                    ' entryDate is the calendar date of this clock day and is the base date when
                    ' clock times are turned into DateTime values for new splits.
                    entryDate = weekClocks.WeekStartDate.AddDays(dayIndex)
                End If

                If staffEntry IsNot Nothing Then
                    If SiteSettings.PromptForDeptAtClockon OrElse SiteSettings.PromptForRoleAtClockon OrElse useOptAllow Then

                        Dim newSplits As New ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)

                        For splitIndex As Integer = 0 To shift.Splits.Count - 1

                            Dim splitRole As String = shift.Splits(splitIndex).Role
                            Dim splitDept As String = shift.Splits(splitIndex).Department
                            Dim splitStart As DateTime = _comodMain.Clone(Of DateTime)(shift.Splits(splitIndex).StartTime)
                            Dim splitEnd As DateTime = _comodMain.Clone(Of DateTime)(shift.Splits(splitIndex).EndTime)
                            ' Example: a split from 22:00 to 02:30 the next day gives a start of
                            ' 22:00 and an end of 26:30, so the end stays greater than the start
                            ' in clTime comparisons.
                            Dim splitStartTime As New clTime(splitStart.Hour, splitStart.Minute)
                            'end time counts hours past midnight when the split crosses into the next day
                            Dim splitEndTime As New clTime(CInt(splitEnd.Hour + DateDiff(DateInterval.Day, splitStart.Date, splitEnd.Date) * 24), splitEnd.Minute)

                            ' These hold the role, department and allowances of the latest
                            ' clock-in while the split is cut.
                            Dim clockRole As String = ""
                            Dim clockDept As String = ""
                            Dim clockOptAllow As List(Of ObsaTo.Core.OptAllowance.Input) = Nothing

                            'the part of the split not yet covered by clocks
                            Dim remaining As ObsaTo.Core.Roster.Split = _comodMain.Clone(Of ObsaTo.Core.Roster.Split)(shift.Splits(splitIndex))

                            ' A split in a leave role is kept whole, whatever clocks fall within
                            ' it.
                            If leaveRoles.Contains(splitRole) Then
                                newSplits.Add(remaining)
                                Continue For
                            End If

                            'collect the clocks that fall within this split
                            Dim shiftClocks As New List(Of clClockTimes.clClock)
                            ' Clock times are read in pairs, the even index and the one after it.
                            ' The loop stops at the first clock-in later than the split end, so
                            ' clocks after it are not looked at.
                            For clockIndex As Integer = 0 To staffEntry.ClockTimes.Count - 1 Step 2
                                Dim clockOn As clClockTimes.clClock = staffEntry.ClockTimes(clockIndex)
                                Dim nextClock As clClockTimes.clClock = Nothing

                                If clockIndex < staffEntry.ClockTimes.Count - 1 Then
                                    nextClock = staffEntry.ClockTimes(clockIndex + 1)
                                End If

                                If clockOn.IsClockIn Then
                                    If clockOn.Time > splitEndTime Then
                                        Exit For
                                    End If

                                    ' A clock-in is kept when its pair ends after the split
                                    ' starts, or when it has no pair. A pair that ends at or
                                    ' before the split start is ignored.
                                    If nextClock Is Nothing OrElse nextClock.Time > splitStartTime Then
                                        shiftClocks.Add(clockOn)
                                    End If

                                    If nextClock IsNot Nothing AndAlso nextClock.Time > splitStartTime Then
                                        shiftClocks.Add(nextClock)

                                        ' Allowances entered at the clock-off are merged into the
                                        ' clock-in, which is where the cutting loop reads them.
                                        If Not nextClock.IsClockIn Then
                                            'merge the allowances entered at clock off into the clock on
                                            Dim clockOnOpt As List(Of ObsaTo.Core.OptAllowance.Input) = clockOn.OptAllow
                                            Dim nextClockOpt As List(Of ObsaTo.Core.OptAllowance.Input) = nextClock.OptAllow

                                            ' When only the clock-off carries allowances they
                                            ' become the clock-in's. When both do, a copy of the
                                            ' clock-in's list is passed with the clock-off's
                                            ' inputs to AllowanceUtils.ValidateInputs, and that
                                            ' copy replaces the clock-in's list.
                                            If clockOnOpt Is Nothing And nextClockOpt IsNot Nothing Then
                                                clockOn.OptAllow = _comodMain.BridatoAPIClone(Of List(Of ObsaTo.Core.OptAllowance.Input))(nextClockOpt)
                                            ElseIf clockOnOpt IsNot Nothing And nextClockOpt IsNot Nothing Then
                                                clockOnOpt = _comodMain.BridatoAPIClone(Of List(Of ObsaTo.Core.OptAllowance.Input))(clockOn.OptAllow)
                                                AllowanceUtils.ValidateInputs(clockOnOpt, allowanceLookup, nextClockOpt, New List(Of String))
                                                clockOn.OptAllow = clockOnOpt
                                            End If
                                        End If
                                    End If
                                Else
                                    ' A clock-off at an even position has no clock-in before it in
                                    ' the pair. It is kept only if it lies strictly inside the
                                    ' split.
                                    If clockOn.Time > splitStartTime AndAlso clockOn.Time < splitEndTime Then
                                        shiftClocks.Add(clockOn)
                                    End If
                                End If
                            Next

                            'cut the split at each clock on
                            For shiftClockIndex As Integer = 0 To shiftClocks.Count - 1
                                Dim blockStart As clTime = Nothing
                                Dim blockEnd As clTime = Nothing
                                Dim blockDay As DateTime = entryDate.Date

                                ' Only clock-ins start a block; collected clock-offs only mark
                                ' where the block before them ends.
                                If shiftClocks(shiftClockIndex).IsClockIn Then
                                    clockRole = shiftClocks(shiftClockIndex).ClockedIntoRole
                                    clockDept = shiftClocks(shiftClockIndex).Department
                                    clockOptAllow = shiftClocks(shiftClockIndex).OptAllow
                                    blockStart = _comodMain.Clone(Of clTime)(shiftClocks(shiftClockIndex).Time)

                                    ' Example: a clock-in at 07:45 is 465 minutes since midnight,
                                    ' so blockStartDate is 07:45 on the entry date.
                                    Dim blockStartDate As DateTime = blockDay.AddMinutes(blockStart.MinutesSinceMidnight)
                                    Dim blockEndDate As DateTime

                                    ' The next collected clock closes this block, whether it is a
                                    ' clock-off or another clock-in.
                                    If shiftClockIndex < shiftClocks.Count - 1 Then
                                        blockEnd = _comodMain.Clone(Of clTime)(shiftClocks(shiftClockIndex + 1).Time)
                                        blockEndDate = blockDay.AddMinutes(blockEnd.MinutesSinceMidnight)
                                    Else
                                        'no clock off - the block runs to the end of the split
                                        blockEnd = If(blockStart <= splitEndTime, _comodMain.Clone(Of clTime)(splitEndTime), _comodMain.Clone(Of clTime)(blockStart))
                                        ' If the clock-in is already past the split end, the block
                                        ' has zero length.
                                        blockEndDate = blockDay.AddMinutes(blockEnd.MinutesSinceMidnight)
                                    End If

                                    Dim hasClockAllowances As Boolean = useOptAllow AndAlso shiftClocks(shiftClockIndex).OptAllow IsNot Nothing AndAlso shiftClocks(shiftClockIndex).OptAllow.Count > 0
                                    Dim roleChanged As Boolean = clockRole <> splitRole AndAlso SiteSettings.PromptForRoleAtClockon
                                    Dim deptChanged As Boolean = clockDept <> splitDept AndAlso SiteSettings.PromptForDeptAtClockon

                                    ' The split is only cut when the clock brings something new:
                                    ' allowances (when in use), or a role or department that
                                    ' differs from the split's and that the site prompts for.
                                    ' Otherwise this clock-in leaves the split whole.
                                    If hasClockAllowances OrElse roleChanged OrElse deptChanged Then
                                        ' A clocked department is checked against the staff member. With allowances on, a
                                        ' department the staff member may not use is dropped and the rest of the clock-on applies.
                                        If useOptAllow AndAlso clockDept <> "" AndAlso Not IsDepartmentValidForStaff(StaffList, staffPayGroup, shift.StaffCode, clockDept, SoftSettings) Then clockDept = ""
                                        ' Without allowances, a department the staff member may
                                        ' not use makes this clock-in be skipped. With allowances,
                                        ' the line above has already blanked such a department, so
                                        ' the block always goes ahead.
                                        If useOptAllow OrElse clockDept = "" OrElse IsDepartmentValidForStaff(StaffList, staffPayGroup, shift.StaffCode, clockDept, SoftSettings) Then

                                            ' Overlap test on the clock day's scale: the clock-in
                                            ' is before the split end and the block ends at or
                                            ' after the split start.
                                            If blockStart < splitEndTime AndAlso blockEnd >= splitStartTime Then
                                                'the clock block overlaps the split
                                                Dim block As ObsaTo.Core.Roster.Split = _comodMain.Clone(Of ObsaTo.Core.Roster.Split)(remaining)

                                                If useOptAllow Then
                                                    ' Clock allowances are merged into a copy of the
                                                    ' split's allowances. They are valued by the length
                                                    ' of the block as copied from remaining, before any
                                                    ' trimming below; the loop at the end of the shift
                                                    ' values them again by each final split length.
                                                    Dim blockOpt As List(Of ObsaTo.Core.OptAllowance.Input) = _comodMain.BridatoAPIClone(Of List(Of ObsaTo.Core.OptAllowance.Input))(block.Opt)
                                                    If clockOptAllow IsNot Nothing AndAlso clockOptAllow.Count > 0 Then
                                                        If blockOpt Is Nothing Then
                                                            blockOpt = New List(Of ObsaTo.Core.OptAllowance.Input)
                                                        End If
                                                        AllowanceUtils.ValidateInputs(blockOpt, allowanceLookup, clockOptAllow, New List(Of String))
                                                        Dim blockDuration As TimeSpan = block.EndTime - block.StartTime
                                                        Dim blockMinutes As Integer = CInt(blockDuration.TotalMinutes)
                                                        AllowanceUtils.ApplyClockValue(blockOpt, allowanceLookup, blockMinutes)
                                                        block.Opt = _comodMain.BridatoAPIClone(Of List(Of ObsaTo.Core.OptAllowance.Input))(blockOpt)
                                                    End If
                                                End If

                                                ' DateTime check against what is left of the split.
                                                ' It is true when the clocked block lies wholly
                                                ' before or wholly after remaining.
                                                If DateTime.Compare(block.EndTime, blockStartDate) < 0 OrElse DateTime.Compare(blockEndDate, block.StartTime) < 0 Then
                                                    ' Only a clocked block that ends before remaining
                                                    ' starts is added, as a split with the clocked
                                                    ' times. A clocked block after remaining adds
                                                    ' nothing.
                                                    If DateTime.Compare(block.EndTime, blockStartDate) >= 0 AndAlso DateTime.Compare(blockEndDate, block.StartTime) < 0 Then
                                                        If SiteSettings.PromptForDeptAtClockon AndAlso clockDept <> "" AndAlso hasEndOfDayAction Then
                                                            block.Department = clockDept
                                                        End If
                                                        If SiteSettings.PromptForRoleAtClockon AndAlso clockRole <> "" AndAlso hasEndOfDayAction Then
                                                            block.Role = clockRole
                                                        End If
                                                        block.StartTime = blockStartDate
                                                        block.EndTime = blockEndDate
                                                        newSplits.Add(block)
                                                    End If
                                                Else
                                                    ' Overlap case: the block takes the clocked
                                                    ' department and role, but only when the site has an
                                                    ' end-of-day action set.
                                                    If SiteSettings.PromptForDeptAtClockon AndAlso clockDept <> "" AndAlso hasEndOfDayAction Then
                                                        block.Department = clockDept
                                                    End If
                                                    If SiteSettings.PromptForRoleAtClockon AndAlso clockRole <> "" AndAlso hasEndOfDayAction Then
                                                        block.Role = clockRole
                                                    End If

                                                    ' With REPLACE_WITH_CLOSEST_CLOCK_INTERVAL the block
                                                    ' keeps the split's own times and is not trimmed to
                                                    ' the clocks.
                                                    If Not useClosestInterval Then
                                                        'the split starts before the clock on - keep the leading part
                                                        If blockStart > splitStartTime AndAlso splitStartTime < blockEnd AndAlso blockStartDate > remaining.StartTime Then
                                                            Dim leadSplit As ObsaTo.Core.Roster.Split = _comodMain.Clone(Of ObsaTo.Core.Roster.Split)(remaining)
                                                            leadSplit.EndTime = blockStartDate
                                                            newSplits.Add(leadSplit)
                                                            ' The block and remaining now both start at the
                                                            ' clock-in, so the lead part and the block do not
                                                            ' overlap.
                                                            block.StartTime = blockStartDate
                                                            remaining.StartTime = block.StartTime
                                                        End If
                                                        'the clock off is before the split end - the rest remains
                                                        If blockEnd < splitEndTime Then
                                                            ' Example: split 09:00-17:00, clock 10:00-12:00. The
                                                            ' lead 09:00-10:00 was added above, the block
                                                            ' becomes 10:00-12:00 and remaining 12:00-17:00,
                                                            ' which the step after the loop adds.
                                                            remaining.StartTime = blockEndDate
                                                            block.EndTime = blockEndDate
                                                        End If
                                                    End If

                                                    ' When the clock-in is at or before the split start
                                                    ' and the clock-off is before its end, the block is
                                                    ' not added here. It becomes remaining instead, so a
                                                    ' later clock or the step after the loop adds it.
                                                    If Not useClosestInterval AndAlso blockStart <= splitStartTime AndAlso blockEnd < splitEndTime Then
                                                        remaining = block
                                                    Else
                                                        ' The block is compared only with the last split in
                                                        ' the list, by start and end time. An equal split
                                                        ' further back in the list does not stop it being
                                                        ' added.
                                                        Dim lastAdded As ObsaTo.Core.Roster.Split = If(newSplits.Count > 0, newSplits(newSplits.Count - 1), Nothing)
                                                        Dim addBlock As Boolean = True
                                                        If lastAdded IsNot Nothing Then
                                                            If DateTime.Compare(lastAdded.StartTime, block.StartTime) = 0 AndAlso DateTime.Compare(lastAdded.EndTime, block.EndTime) = 0 Then
                                                                addBlock = False
                                                            End If
                                                        End If
                                                        If addBlock Then
                                                            newSplits.Add(block)
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                'no overlap - keep what is left of the split unless it is already in the list
                                                Dim remainingDuration As TimeSpan = remaining.EndTime - remaining.StartTime
                                                ' A remainder with no length is not added.
                                                If remainingDuration.TotalMinutes > 0 Then
                                                    Dim lastAdded As ObsaTo.Core.Roster.Split = If(newSplits.Count > 0, newSplits(newSplits.Count - 1), Nothing)
                                                    Dim addRemaining As Boolean = True
                                                    If lastAdded IsNot Nothing Then
                                                        If DateTime.Compare(lastAdded.StartTime, remaining.StartTime) = 0 AndAlso DateTime.Compare(lastAdded.EndTime, remaining.EndTime) = 0 Then
                                                            addRemaining = False
                                                        End If
                                                    End If
                                                    If addRemaining Then
                                                        newSplits.Add(remaining)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' Sorting by start time after each clock-in keeps lead parts,
                                    ' blocks and remainders in time order for the last-split
                                    ' duplicate checks.
                                    newSplits.Sort(Function(p1, p2) p1.StartTime.CompareTo(p2.StartTime))
                                End If
                            Next

                            'add what is left of the split after the last clock
                            If DateDiff(DateInterval.Minute, remaining.StartTime, remaining.EndTime) > 0 Then
                                Dim lastAdded As ObsaTo.Core.Roster.Split = If(newSplits.Count > 0, newSplits(newSplits.Count - 1), Nothing)
                                Dim addFinal As Boolean = True
                                If lastAdded IsNot Nothing Then
                                    If DateTime.Compare(lastAdded.StartTime, remaining.StartTime) = 0 AndAlso DateTime.Compare(lastAdded.EndTime, remaining.EndTime) = 0 Then
                                        addFinal = False
                                    End If
                                End If
                                If addFinal Then
                                    newSplits.Add(remaining)
                                End If
                            End If
                        Next

                        ' Final order by start time. The shift's whole split list is replaced, so
                        ' the cut pieces and the unchanged leave splits sit together.
                        newSplits.Sort(Function(p1, p2) p1.StartTime.CompareTo(p2.StartTime))
                        shift.Splits = newSplits
                    End If
                End If

                'value the optional allowances by split length
                For splitOptIndex As Integer = 0 To shift.Splits.Count - 1
                    ' This runs for every shift, with or without clocks. Splits without
                    ' allowances, or with allowances while useOptAllow is off, are not valued.
                    If shift.Splits(splitOptIndex).Opt IsNot Nothing Then
                        Dim splitDuration As TimeSpan = shift.Splits(splitOptIndex).EndTime - shift.Splits(splitOptIndex).StartTime
                        ' Example: a split from 09:00 to 13:30 is passed to ApplyClockValue as 270
                        ' minutes.
                        Dim splitMinutes As Integer = CInt(splitDuration.TotalMinutes)
                        If useOptAllow Then
                            Dim splitOpt As List(Of ObsaTo.Core.OptAllowance.Input) = shift.Splits(splitOptIndex).Opt
                            AllowanceUtils.ApplyClockValue(splitOpt, allowanceLookup, splitMinutes)
                        End If
                    End If
                Next

                ' Only the Splits are written back to the roster's shift at shiftIndex; other
                ' fields of the working shift are not copied.
                Roster.Days(dayKey).Shifts(shiftIndex).Splits = shift.Splits
            Next

        End Sub

    End Module
End Namespace
