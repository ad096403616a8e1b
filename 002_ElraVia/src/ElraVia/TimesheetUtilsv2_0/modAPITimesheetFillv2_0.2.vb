' Rebuilds the paid shifts for one timesheet day from the roster and the clock times. UpdateDay
' works out which day to fill and can first drop shifts whose staff are unknown or that have no
' splits. It then works on a clone of the roster and, when prompts or optional allowances are
' active, carries roles and departments chosen at clock-out back to the matching clock-ins.
' PopulateOutOfHoursLeave reshapes the clone's splits around the clocked intervals, applying the
' clocked role, department and allowance inputs to the worked part. The adjusted roster then feeds
' InitialisePaidShiftTimes for one staff member, or for each staff member whose employment
' overlaps the period.
Imports ElraVia.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem
Imports ElraVia.TimesheetUtilsv2_0._Day.modAPIDay
Imports ObsaTo
Imports ObsaTo.Core

Namespace ElraVia.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetFillv2_0
    ''' <summary>
    ''' Rewrites the splits of each staffed shift on roster day d so that non-leave splits follow
    ''' the staff member's clock times, then writes them back into RosterUse, which is ByRef so the
    ''' caller sees the change. Splits in leave-bearing roles are kept as rostered. Nothing changes
    ''' unless a role or department prompt or optional allowances are active. For example, a
    ''' 09:00-17:00 split with a clock-in at 13:00 into another role and a clock-out at 17:30
    ''' becomes 09:00-13:00 in the rostered role and 13:00-17:00 in the clocked role, when DoSplits
    ''' is on and whole-shift mode is off.
    ''' </summary>
    Private Sub PopulateOutOfHoursLeave(ByVal d As Date, ByRef RosterUse As Core.Roster, ByVal Times As Core.ClockTimes, ByVal GarviDexSettings As Core.GarviDexSettings,
                                 ByVal Deps As Core.Departments, ByVal sSiteSettings As Core.UserSettings, ByVal payGroup As Core.PayGroup, ByVal SiteCode As String, ByVal stffs As SortedList(Of String, Core.StaffListItem))
        Dim TimeEntry As Core.ClockTimes.Entry = Nothing
        Dim ClockTimes As Core.ClockTimes = Nothing

        'Now begin populating rosters for those staffrosters who are a part leave entitled role 
        'however make sure that they only get paid for the hours they work,
        'ie. a 7 hour split off public holiday  (canul) working 13:00-17:30 should get paid for 4.5 hours. (non canul gets 7 hours)

        Dim CanResetStartTimeToShiftStart As Boolean = (sSiteSettings.Time.DefaultPays.RoleDeptAction = Core.RoleDeptClockOnAction.WHOLE_SHIFT_GETS_CLOSEST)
        ' Any non-zero action lets the clocked role and department overwrite the split's own
        ' values; zero keeps the rostered role and department while the times are still cut.
        Dim DoSplits As Boolean = sSiteSettings.Time.DefaultPays.RoleDeptAction <> 0
        Dim UsesOptAllow As Boolean = GarviDexSettings.Custom.UseOptAllows

        Dim LeaveRoles As New List(Of String)
        Dim OptAllows As Core.APIDictionaryList(Of Long, Core.OptAllowance) = Nothing
        ' Optional allowances only take part when the custom flag is set and the site has
        ' allowance definitions; otherwise UsesOptAllow is forced off so later branches do not use
        ' the empty OptAllows dictionary.
        If UsesOptAllow = True AndAlso sSiteSettings.OptAllow IsNot Nothing AndAlso sSiteSettings.OptAllow.Count > 0 Then
            OptAllows = OptAllowUtils.modAPIOptAllow.GetOptAllowances(sSiteSettings.OptAllow)
        Else
            UsesOptAllow = False
        End If
        If sSiteSettings.PromptDeptAtClockon = True OrElse sSiteSettings.PromptRoleAtClockon = True OrElse UsesOptAllow = True Then
            ' Collects the distinct names of leave-bearing roles in the pay group; splits in these
            ' roles are passed through unchanged.
            For r As Integer = 0 To payGroup.Roles.Count - 1
                Dim RoleLeaveBearing As Boolean = payGroup.Roles(r).IsLeave
                If RoleLeaveBearing = True Then
                    Dim RoleItem As String = payGroup.Roles(r).Name
                    If LeaveRoles.Contains(RoleItem) = False Then LeaveRoles.Add(RoleItem)
                End If
            Next

            For s As Integer = 0 To RosterUse.Days(d).Shifts.Count - 1
                ' Works on a clone, so the roster's own shift is only changed by the Splits
                ' assignment at the end of this loop.
                Dim RosteredDayShift As Core.Roster.Shift = Clone(RosterUse.Days(d).Shifts(s))
                Dim ShiftEntityCode As String = RosteredDayShift.StaffCode
                If ShiftEntityCode <> "" Then
                    ClockTimes = Times
                    TimeEntry = Nothing

                    If ClockTimes IsNot Nothing Then
                        ' Uses the first entry for the day whose numeric staff id equals the
                        ' shift's staff code after CDbl conversion; later matches are ignored.
                        For e As Integer = 0 To ClockTimes.Days(d).Entries.Count - 1
                            If ClockTimes.Days(d).Entries(e).StaffId = CDbl(ShiftEntityCode) Then
                                TimeEntry = ClockTimes.Days(d).Entries(e)
                                Exit For
                            End If
                        Next
                    End If

                    If TimeEntry Is Nothing = False Then
                        If TimeEntry IsNot Nothing Then
                            If sSiteSettings.PromptDeptAtClockon = True OrElse sSiteSettings.PromptRoleAtClockon = True OrElse UsesOptAllow = True Then
                                Dim RosteredSplits As Core.APIIDList(Of Core.Roster.Split) = Clone(RosteredDayShift.Splits)
                                Dim PaidSplits As New Core.APIIDList(Of Core.Roster.Split)
                                ' Created once per shift and keyed by clock-in time. It records
                                ' the number-input allowance ids already booked, so the same input
                                ' is not paid again on another split of the same shift.
                                Dim NumbersInputDone As New SortedList(Of Date, List(Of Long))
                                For rsp As Integer = 0 To RosteredDayShift.Splits.Count - 1
                                    Dim RosteredSplitRole As String = RosteredDayShift.Splits(rsp).Role
                                    Dim RosteredSplitDept As String = RosteredDayShift.Splits(rsp).Department
                                    Dim RosteredSplitFrom As Date = RosteredDayShift.Splits(rsp).StartTime
                                    Dim RosteredSplitTo As Date = RosteredDayShift.Splits(rsp).EndTime

                                    Dim RosteredSplitComment As List(Of Core.OptAllowance.Input) = RosteredDayShift.Splits(rsp).Opt
                                    Dim ClockedIntoRole As String = ""
                                    Dim ClockedIntoDept As String = ""
                                    Dim ClockedOptInputs As List(Of Core.OptAllowance.Input) = Nothing
                                    ' PaidSplitBase is the still-unpaid remainder of the rostered
                                    ' split; its start moves forward as clocked intervals are cut
                                    ' out, and what is left with a positive length is added after
                                    ' the clock loop.
                                    Dim PaidSplitBase As Core.Roster.Split = Clone(RosteredDayShift.Splits(rsp))
                                    Dim BasePaidSplit As Core.Roster.Split = Clone(RosteredDayShift.Splits(rsp))

                                    If LeaveRoles.Contains(RosteredSplitRole) = False Then
                                        Dim PaidTimes As New List(Of Core.ClockTimes.ClockTime)

                                        ' Reads clock times as in/out pairs at even and odd
                                        ' indexes, so a trailing clock-in has no partner. Pairs
                                        ' that reach into the split window go into PaidTimes, and
                                        ' the walk stops at the first clock-in at or after the
                                        ' split end. A clock-out found at an even index is kept
                                        ' only if it falls inside the split.
                                        For t As Integer = 0 To TimeEntry.Times.Count - 1 Step 2
                                            Dim TimeIn As Core.ClockTimes.ClockTime = TimeEntry.Times(t)
                                            Dim TimeOut As Core.ClockTimes.ClockTime = Nothing
                                            If t < TimeEntry.Times.Count - 1 Then TimeOut = TimeEntry.Times(t + 1)

                                            If TimeIn.IsClockIn = True Then
                                                If TimeIn.Time >= RosteredSplitTo Then Exit For
                                                ' Keeps the clock-in even when it is earlier than
                                                ' the split start, as long as its pair is still open
                                                ' or ends at or after the split start.
                                                If TimeOut Is Nothing OrElse (TimeOut IsNot Nothing AndAlso TimeOut.Time >= RosteredSplitFrom) Then
                                                    PaidTimes.Add(TimeIn)
                                                End If
                                                If TimeOut IsNot Nothing AndAlso TimeOut.Time >= RosteredSplitFrom Then
                                                    PaidTimes.Add(TimeOut)
                                                    If TimeOut.IsClockIn = False Then
                                                        ' Moves allowance inputs entered at clock-out onto
                                                        ' the clock-in: copied when the clock-in has none,
                                                        ' merged through the conflict check when both have
                                                        ' some. The later loop reads Opt only from
                                                        ' clock-ins.
                                                        If TimeIn.Opt Is Nothing And TimeOut.Opt IsNot Nothing Then
                                                            TimeIn.Opt = BridatoAPIClone(TimeOut.Opt)
                                                        ElseIf TimeIn.Opt IsNot Nothing And TimeOut.Opt IsNot Nothing Then
                                                            TimeIn.Opt = BridatoAPIClone(TimeIn.Opt)
                                                            OptAllowUtils.modAPIOptAllow.InputConflictCheck(TimeIn.Opt, OptAllows, TimeOut.Opt, New List(Of String))
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                If TimeIn.Time >= RosteredSplitFrom AndAlso TimeIn.Time < RosteredSplitTo Then
                                                    PaidTimes.Add(TimeIn)
                                                End If
                                            End If
                                        Next
                                        ' Each clock-in in PaidTimes defines an interval that runs
                                        ' to the next collected time; clock-outs only serve as the
                                        ' ends of these intervals.
                                        For pt As Integer = 0 To PaidTimes.Count - 1
                                            Dim TimeInFrom As Date = PaidTimes(pt).Time
                                            Dim TimeInTo As Date = PaidTimes(pt).Time
                                            Dim DayDate As Date = d.Date
                                            If PaidTimes(pt).IsClockIn = True Then
                                                ClockedIntoRole = PaidTimes(pt).ClockedIntoRole
                                                ClockedIntoDept = PaidTimes(pt).Department
                                                ClockedOptInputs = PaidTimes(pt).Opt
                                                ' When the last collected time is a clock-in, the
                                                ' interval runs to the split end, or has zero length
                                                ' if the clock-in came after the end.
                                                If pt < PaidTimes.Count - 1 Then
                                                    TimeInTo = PaidTimes(pt + 1).Time
                                                Else
                                                    TimeInTo = If(TimeInFrom <= RosteredSplitTo, RosteredSplitTo, TimeInFrom)
                                                End If
                                                ' The split is only reshaped when this interval
                                                ' carries allowance inputs, or the clocked role or
                                                ' department differs from the rostered one under the
                                                ' matching prompt; otherwise the remainder is left
                                                ' for the final add.
                                                If (UsesOptAllow = True AndAlso PaidTimes(pt).Opt IsNot Nothing AndAlso PaidTimes(pt).Opt.Count > 0) OrElse (ClockedIntoRole <> RosteredSplitRole AndAlso sSiteSettings.PromptRoleAtClockon = True) OrElse (ClockedIntoDept <> RosteredSplitDept AndAlso sSiteSettings.PromptDeptAtClockon = True) Then
                                                    Dim WorksThisDept As Boolean = False
                                                    ' A staff code not in stffs leaves WorksThisDept
                                                    ' False, so the interval is used only if allowances
                                                    ' are on or no department was clocked.
                                                    If stffs.ContainsKey(RosteredDayShift.StaffCode) Then
                                                        WorksThisDept = IsInDepartment(stffs(RosteredDayShift.StaffCode),
                                                                                     SiteCode,
                                                                                     ClockedIntoDept,
                                                                                     Deps)
                                                    End If
                                                    If UsesOptAllow = True OrElse ClockedIntoDept = "" OrElse WorksThisDept = True Then
                                                        ' Requires the clocked interval to overlap the
                                                        ' rostered split, counting an interval that ends
                                                        ' exactly at the split start.
                                                        If TimeInFrom < RosteredSplitTo AndAlso TimeInTo >= RosteredSplitFrom Then
                                                            Dim PaidSplit As Core.Roster.Split = Clone(PaidSplitBase)

                                                            If UsesOptAllow = True Then
                                                                Dim SplitPaidOpt As List(Of Core.OptAllowance.Input) = BridatoAPIClone(PaidSplit.Opt)
                                                                If ClockedOptInputs IsNot Nothing AndAlso ClockedOptInputs.Count > 0 Then
                                                                    If SplitPaidOpt Is Nothing Then SplitPaidOpt = New List(Of Core.OptAllowance.Input)
                                                                    'limit number input allows to one occurrence of each allow
                                                                    'each occurrence of each allow in this clocked input list will be used once and discarded
                                                                    For ocio As Integer = ClockedOptInputs.Count - 1 To 0 Step -1
                                                                        Dim OptId As Long = ClockedOptInputs(ocio).OptId
                                                                        If OptAllows.ContainsKey(OptId) = True AndAlso OptAllows(OptId).Ptype = AllowancePromptType.Number_Input Then
                                                                            If NumbersInputDone.ContainsKey(TimeInFrom) = False Then
                                                                                NumbersInputDone.Add(TimeInFrom, New List(Of Long))
                                                                            End If
                                                                            If NumbersInputDone(TimeInFrom).Contains(OptId) = True Then
                                                                                ClockedOptInputs.RemoveAt(ocio)
                                                                            Else
                                                                                NumbersInputDone(TimeInFrom).Add(OptId)
                                                                            End If
                                                                        End If
                                                                    Next
                                                                    ' Merges the remaining clocked inputs into a copy of
                                                                    ' the split's inputs. It then scales them by the
                                                                    ' minutes of PaidSplit as cloned from the current
                                                                    ' remainder, before the cut; for example 09:00-17:00
                                                                    ' gives 480. Durations are applied again after the
                                                                    ' rebuild, using the final times.
                                                                    OptAllowUtils.modAPIOptAllow.InputConflictCheck(SplitPaidOpt, OptAllows, ClockedOptInputs, New List(Of String))
                                                                    Dim SplitDurationMinutes As Integer = (PaidSplit.EndTime - PaidSplit.StartTime).TotalMinutes
                                                                    OptAllowUtils.modAPIOptAllow.ApplySplitDuration(SplitPaidOpt, OptAllows, SplitDurationMinutes)
                                                                    PaidSplit.Opt = BridatoAPIClone(SplitPaidOpt)
                                                                End If
                                                            End If
                                                            'so, the comment (opt allow) is booked, but the role/ dept will show as re rostered - which in this case is a clock on in record anyway....
                                                            'But this is not the real entry style.........
                                                            If PaidSplit.EndTime >= TimeInFrom AndAlso TimeInTo >= PaidSplit.StartTime Then
                                                                ' Clocked department and role replace the rostered
                                                                ' ones only when the prompt is on, the clocked value
                                                                ' is not empty, and DoSplits is set.
                                                                If sSiteSettings.PromptDeptAtClockon = True AndAlso ClockedIntoDept <> "" Then
                                                                    If DoSplits = True Then
                                                                        PaidSplit.Department = ClockedIntoDept
                                                                    End If
                                                                End If
                                                                If sSiteSettings.PromptRoleAtClockon = True AndAlso ClockedIntoRole <> "" Then
                                                                    If DoSplits = True Then
                                                                        PaidSplit.Role = ClockedIntoRole
                                                                    End If
                                                                End If
                                                                ' In cut mode, a clock-in after the split start
                                                                ' turns the part before it into a separate pre-split
                                                                ' that keeps the rostered values, and a clock-out
                                                                ' before the split end makes the paid split end
                                                                ' there with the remainder starting there. For
                                                                ' example, remainder 09:00-17:00 with in 10:30 and
                                                                ' out 15:00 gives a pre-split of 09:00-10:30, a paid
                                                                ' split of 10:30-15:00, and 15:00-17:00 added later.
                                                                If CanResetStartTimeToShiftStart = False Then
                                                                    If TimeInFrom > RosteredSplitFrom AndAlso RosteredSplitFrom < TimeInTo Then
                                                                        'first split
                                                                        Dim PreSplit As Core.Roster.Split = Clone(PaidSplitBase)
                                                                        PreSplit.EndTime = TimeInFrom
                                                                        PaidSplits.Add(PreSplit)

                                                                        'truncated (2nd) split
                                                                        PaidSplit.StartTime = TimeInFrom
                                                                        PaidSplitBase.StartTime = PaidSplit.StartTime
                                                                    End If

                                                                    If TimeInTo < RosteredSplitTo Then
                                                                        PaidSplitBase.StartTime = TimeInTo
                                                                        PaidSplit.EndTime = TimeInTo
                                                                    End If
                                                                End If

                                                                ' When the interval covers the whole split,
                                                                ' PaidSplit becomes the remainder object itself, and
                                                                ' it is added by the remainder check after the loop
                                                                ' instead of here.
                                                                If CanResetStartTimeToShiftStart = False AndAlso TimeInFrom <= RosteredSplitFrom AndAlso TimeInTo >= RosteredSplitTo Then
                                                                    PaidSplitBase = PaidSplit
                                                                Else
                                                                    ' Skips the add when the last paid split already has
                                                                    ' the same start and end; only that last entry is
                                                                    ' compared.
                                                                    Dim PrevSplit As Core.Roster.Split = If(PaidSplits.Count > 0, PaidSplits(PaidSplits.Count - 1), Nothing)
                                                                    Dim DoAdd As Boolean = True
                                                                    If PrevSplit IsNot Nothing AndAlso PrevSplit.StartTime = PaidSplit.StartTime AndAlso PrevSplit.EndTime = PaidSplit.EndTime Then
                                                                        DoAdd = False
                                                                    End If
                                                                    If DoAdd = True Then PaidSplits.Add(PaidSplit)
                                                                End If
                                                            ElseIf PaidSplit.EndTime >= TimeInFrom AndAlso TimeInTo < PaidSplit.StartTime Then
                                                                If sSiteSettings.PromptDeptAtClockon = True AndAlso ClockedIntoDept <> "" Then
                                                                    If DoSplits = True Then
                                                                        PaidSplit.Department = ClockedIntoDept
                                                                    End If
                                                                End If
                                                                If sSiteSettings.PromptRoleAtClockon = True AndAlso ClockedIntoRole <> "" Then
                                                                    If DoSplits = True Then
                                                                        PaidSplit.Role = ClockedIntoRole
                                                                    End If
                                                                End If
                                                                PaidSplit.EndTime = TimeInTo
                                                                PaidSplits.Add(PaidSplit)
                                                                PaidSplitBase.StartTime = TimeInTo
                                                            End If
                                                        Else
                                                            'only accumulate if not 0 duration
                                                            If (PaidSplitBase.EndTime - PaidSplitBase.StartTime).TotalMinutes > 0 Then
                                                                Dim PrevSplit As Core.Roster.Split = If(PaidSplits.Count > 0, PaidSplits(PaidSplits.Count - 1), Nothing)
                                                                Dim DoAdd As Boolean = True
                                                                If PrevSplit IsNot Nothing AndAlso PrevSplit.StartTime = PaidSplitBase.StartTime AndAlso PrevSplit.EndTime = PaidSplitBase.EndTime Then
                                                                    DoAdd = False
                                                                End If
                                                                If DoAdd = True Then PaidSplits.Add(PaidSplitBase)
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    PaidSplitBase = PaidSplitBase
                                                End If
                                                ' Sorting after each clock-in keeps the last-entry
                                                ' duplicate check comparing against the latest split
                                                ' in SortSplits order.
                                                PaidSplits.Sort(AddressOf SortSplits)
                                            End If
                                        Next
                                        ' Adds whatever unpaid part of the rostered split is left
                                        ' after all intervals, such as 15:00-17:00 in the earlier
                                        ' example, using the same duplicate check.
                                        If DateDiff(DateInterval.Minute, PaidSplitBase.StartTime, PaidSplitBase.EndTime) > 0 Then
                                            'only accumulate if not 0 duration
                                            Dim PrevSplit As Core.Roster.Split = If(PaidSplits.Count > 0, PaidSplits(PaidSplits.Count - 1), Nothing)
                                            Dim DoAdd As Boolean = True
                                            If PrevSplit IsNot Nothing AndAlso PrevSplit.StartTime = PaidSplitBase.StartTime AndAlso PrevSplit.EndTime = PaidSplitBase.EndTime Then
                                                DoAdd = False
                                            End If
                                            If DoAdd = True Then PaidSplits.Add(PaidSplitBase)
                                        End If
                                    Else
                                        ' Leave-role splits are kept whole, with their rostered
                                        ' times and values.
                                        PaidSplits.Add(PaidSplitBase)
                                    End If
                                Next
                                PaidSplits.Sort(AddressOf SortSplits)
                                RosteredDayShift.Splits = PaidSplits
                            End If
                        End If
                    End If

                    ' Applies the duration-based allowance adjustment to each split that carries
                    ' inputs, using the final cut length, and only when allowances are active.
                    For sp As Integer = 0 To RosteredDayShift.Splits.Count - 1
                        If RosteredDayShift.Splits(sp).Opt IsNot Nothing Then
                            Dim SplitDurationMinutes As Integer = (RosteredDayShift.Splits(sp).EndTime - RosteredDayShift.Splits(sp).StartTime).TotalMinutes
                            If UsesOptAllow = True Then
                                OptAllowUtils.modAPIOptAllow.ApplySplitDuration((RosteredDayShift.Splits(sp).Opt), OptAllows, SplitDurationMinutes)
                            End If
                        End If
                    Next
                    ' Writes the rebuilt split list back into the roster's own shift; this is the
                    ' only place where the cloned shift's changes reach RosterUse.
                    RosterUse.Days(d).Shifts(s).Splits = RosteredDayShift.Splits
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Fills the timesheet day at StartDate plus DayIndex and creates the timesheet first if it is
    ''' Nothing. With InitialisePaidTimes set and auto pays enabled, it prepares the clock data,
    ''' adjusts a roster clone, and fills a shift for StaffItem, or for each staff member in stfUse
    ''' when StaffItem is not given.
    ''' </summary>
    Public Sub UpdateDay(ByRef Timesheet As Core.Timesheet, ByVal SiteCode As String, ByVal stfUse As Core.StaffList, ByVal Departments As List(Of String), ByVal StartDate As Date,
                         ByVal DayIndex As Integer, ByVal InsertRoster As Core.Roster, ByVal InsertTimes As clClockTimes, ByVal InsertTimesWeek2 As clClockTimes,
                         ByVal InitialisePaidTimes As Boolean, ByVal ForceToUseRosterTimes As Boolean,
                         ByVal FirstDayOfNextClockFile As clClockTimes.clDay, ByVal SiteGarviDex As clGarviDexSettings, ByVal sSiteSettings As clSiteSettings,
                         ByVal payUse As clGroups.clPayGroup, Optional StaffItem As Core.StaffListItem = Nothing)
        ' The period is 14 days for fortnightly timesheets and 7 otherwise; a start of the 1st
        ' gives an end of the 14th or the 7th.
        Dim EndDate As Date = StartDate.AddDays(If(SiteGarviDex.FortnightlyTimesheet = True, 13, 6))
        Dim CurDate As Date = StartDate.AddDays(DayIndex)
        'If date is not there, then add stuff
        If Timesheet Is Nothing = True Then
            Timesheet = New Core.Timesheet(StartDate, EndDate)
        End If

        Dim PayOutNegatives As Boolean = CurDate < CDate("12/01/2011")
        Dim UsesOptAllow As Boolean = False
        If SiteGarviDex.Custom.UsesOptAllow = True Then UsesOptAllow = True


        With Timesheet.Days(CurDate)

            If InitialisePaidTimes = True Then
                ' Walks backwards so RemoveAt does not skip shifts. It drops shifts whose staff
                ' code is not in stfUse or that have no splits, before the fill below.
                For s As Integer = .Shifts.Count - 1 To 0 Step -1
                    Dim idx As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(stfUse, .Shifts(s).StaffCode, True)
                    If idx = -1 OrElse .Shifts(s).Splits.Count = 0 Then .Shifts.RemoveAt(s)
                Next
            End If

            ' Clones the roster so the split rewriting below does not change the caller's roster.
            Dim RosterUse As Core.Roster = Clone(InsertRoster)

            If InitialisePaidTimes = True Then
                If SiteGarviDex.Custom.DisableAutoPays = False Then
                    If SiteGarviDex.Custom.PromptAtClockOutForRoleOrDept = True Then
                        If sSiteSettings.PromptForDeptAtClockon = True OrElse sSiteSettings.PromptForRoleAtClockon = True Then
                            ' Builds a 14-day list of week 1 followed by week 2, using empty days
                            ' for a missing week, so indexes 0 to 13 always exist.
                            Dim Week1 As New List(Of clClockTimes.clDay)
                            If InsertTimes IsNot Nothing Then
                                For d As Integer = 0 To 6
                                    Week1.Add(InsertTimes.Days(d))
                                Next
                            Else
                                For d As Integer = 0 To 6
                                    Week1.Add(New clClockTimes.clDay)
                                Next
                            End If
                            If InsertTimesWeek2 IsNot Nothing Then
                                For d As Integer = 0 To 6
                                    Week1.Add(InsertTimesWeek2.Days(d))
                                Next
                            Else
                                For d As Integer = 0 To 6
                                    Week1.Add(New clClockTimes.clDay)
                                Next
                            End If

                            If DayIndex <= Week1.Count - 1 Then
                                ' Visits each day from DayIndex to the end of the fortnight.
                                For d As Integer = DayIndex To Week1.Count - 1
                                    For Each Entry In Week1(d).Entries
                                        Dim UseClockedRole As String = ""
                                        Dim UseClockedDept As String = ""
                                        ' Walks each entry's times backwards, so a non-empty role
                                        ' or department chosen at clock-out is carried to the
                                        ' earlier clock-ins. The values persist across pairs: with
                                        ' in 08:00, out 12:00 (role A), in 13:00 and out 17:00 (no
                                        ' role), only the 08:00 clock-in gets role A.
                                        For ct As Integer = Entry.ClockTimes.Count - 1 To 0 Step -1
                                            If Entry.ClockTimes(ct).IsClockIn = False Then
                                                If Entry.ClockTimes(ct).ClockedIntoRole <> "" Then UseClockedRole = Entry.ClockTimes(ct).ClockedIntoRole
                                                If Entry.ClockTimes(ct).Department <> "" Then UseClockedDept = Entry.ClockTimes(ct).Department
                                            Else
                                                If UseClockedRole <> "" Then Entry.ClockTimes(ct).ClockedIntoRole = UseClockedRole
                                                If UseClockedDept <> "" Then Entry.ClockTimes(ct).Department = UseClockedDept
                                            End If
                                        Next
                                    Next
                                Next
                            End If
                        End If
                    End If

                    ' AndAlso binds tighter than OrElse: this runs when allowances are used, or
                    ' when a prompt is on and end-of-day actions are not NONE. It reshapes
                    ' RosterUse's splits before the fill below reads them.
                    If UsesOptAllow = True OrElse (sSiteSettings.PromptForDeptAtClockon = True OrElse sSiteSettings.PromptForRoleAtClockon = True) AndAlso sSiteSettings.EndOfDayActions <> Core.EndOfDayAutoActions.NONE Then
                        PopulateOutOfHoursLeave(DayIndex, RosterUse, InsertTimes, InsertTimesWeek2, SiteGarviDex, sSiteSettings, payUse, SiteCode, stfUse)
                    End If
                End If
            End If

            If InitialisePaidTimes = True Then
                If SiteGarviDex.Custom.DisableAutoPays = False Then
                    ' A given StaffItem restricts the fill to that one staff member; otherwise
                    ' each item in stfUse is processed.
                    If StaffItem IsNot Nothing Then
                        ' Skips staff who were terminated before the period starts or who start
                        ' after it ends.
                        If WasTerminatedBefore(StaffItem, StartDate) = False AndAlso WillStartAfter(StaffItem, EndDate) = False Then
                            Dim FillShift As New Core.Timesheet.Shift
                            FillShift.StaffCode = StaffItem.Code
                            ' Reuses the existing shift for this staff member on the day. A new
                            ' shift is added only when no shift existed and the fill gave it at
                            ' least one split.
                            Dim FndShift As Integer = IndexOfShift(Timesheet.Days(CurDate), StaffItem.Code)
                            If FndShift <> -1 Then
                                FillShift = Timesheet.Days(CurDate).Shifts(FndShift)
                            End If
                            InitialisePaidShiftTimes(FillShift, SiteCode, StaffItem, StartDate, DayIndex, RosterUse,
                                                     ForceToUseRosterTimes, FirstDayOfNextClockFile,
                                                     Departments, InsertTimes, InsertTimesWeek2, SiteGarviDex, sSiteSettings, payUse)
                            If FillShift.Splits.Count > 0 AndAlso FndShift < 0 Then
                                Timesheet.Days(CurDate).Shifts.Add(FillShift)
                            End If
                        End If
                    Else
                        ' Same fill as the single-staff case, repeated for each staff item, with
                        ' the same employment-range check and the same add rule.
                        For si As Integer = 0 To stfUse.Items.Count - 1
                            Dim _staffItem As Core.StaffListItem = stfUse.Items(si)
                            If WasTerminatedBefore(_staffItem, StartDate) = False AndAlso
                            WillStartAfter(_staffItem, EndDate) = False Then

                                Dim FillShift As New Core.Timesheet.Shift
                                FillShift.StaffCode = _staffItem.Code
                                Dim FndShift As Integer = IndexOfShift(Timesheet.Days(CurDate), _staffItem.Code)
                                If FndShift <> -1 Then
                                    FillShift = Timesheet.Days(CurDate).Shifts(FndShift)
                                End If
                                InitialisePaidShiftTimes(FillShift, SiteCode, _staffItem, StartDate, DayIndex, RosterUse,
                                                         ForceToUseRosterTimes, FirstDayOfNextClockFile,
                                                         Departments, InsertTimes, InsertTimesWeek2, SiteGarviDex, sSiteSettings, payUse)
                                If FillShift.Splits.Count > 0 AndAlso FndShift < 0 Then
                                    Timesheet.Days(CurDate).Shifts.Add(FillShift)
                                End If

                            End If
                        Next
                    End If
                End If
            End If
        End With

    End Sub


End Module
End Namespace
