' Fills the paid splits of one day's timesheet shift from the employee's roster shift, their clock
' times, or both, according to the user's default-pay method. InitialisePaidShiftTimes_V2 is the
' entry point. It runs ClearPaidSplits, picks a fill route, and then may give a pay group's
' non-roster role to shift time that no roster split covers. The Fill Shift routines only choose
' which Fill Splits routine to call and with what clock data. The Fill Splits routines find the
' day's clock-in and clock-out, may snap the first and last roster splits to them, and pass each
' kept split to FillHoursFromRoster. There are three Fill Splits variants, which read legacy week
' clock files, library week clock files, or a date-keyed dictionary of clock entries.
Imports ObsaTo
Imports SolriNia
Imports WelroDex.TimesheetUtilsv2_0._Shift
Imports WelroDex.TimesheetUtilsv2_0._Split
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.PayGroupUtilsv2_0

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetFillv2_0

    ''' <summary>
    ''' Decides how a staff member's paid time for ForDate is filled, then applies the
    ''' non-roster-hours role. ForceToUseRosterTimes is tested together with method 0, so it takes
    ''' the roster route even when the method is CLOCK_TIMES. A method value that matches none of
    ''' the branches leaves the shift as ClearPaidSplits left it. SiteCode, SiteDepts and
    ''' FirstDayOfNextClockFile only reach PrepareShiftSplits. InsertTimes serves as the clock
    ''' dictionary for the dictionary route.
    ''' </summary>
    Public Sub InitialisePaidShiftTimes_V2(ByVal ForDate As Date, ByRef Shift As ObsaTo.Core.Timesheet.Shift, ByVal SiteCode As String, ByVal stfUse As ObsaTo.Core.StaffListItem, ByVal StartDate As Date, ByVal RosterShift As ObsaTo.Core.Roster.Shift, ByVal ForceToUseRosterTimes As Boolean, ByVal FirstDayOfNextClockFile As ObsaTo.Core.ClockTimes.Entry, ByVal Departments As List(Of String), ByVal InsertTimes As SortedList(Of Date, ObsaTo.Core.ClockTimes.Entry), ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SiteDepts As ObsaTo.Core.Departments, ByVal UserSettings As ObsaTo.Core.UserSettings, ByVal payUse As ObsaTo.Core.PayGroup)

        ' Runs before branching, so every route starts from the shift as ClearPaidSplits leaves it
        ' for these departments. That includes a method value that matches no branch.
        ClearPaidSplits(Shift, Departments)
        Dim UsesOptAllows As Boolean = SiteGarviDex.Custom.UseOptAllows
        ' Method 0 or a forced roster fill uses roster times. If opt allowances or a clock-on
        ' prompt for role or department is on, the dictionary route is taken, and with these flags
        ' set it always reaches FillSplitsFromClockDictionary. Snapping is passed as False in both
        ' branches.
        If UserSettings.Time.DefaultPays.Method = 0 OrElse ForceToUseRosterTimes Then
            If UsesOptAllows OrElse UserSettings.PromptRoleAtClockon OrElse UserSettings.PromptDeptAtClockon Then
                Call FillShiftFromClockDictionary(ForDate, Shift, payUse, stfUse, StartDate, RosterShift, Departments, False, SiteGarviDex, UserSettings, InsertTimes)
            Else
                ' Both clock weeks are Nothing. Whichever branch FillShiftFromRoster then takes,
                ' no clock entry is found, so the roster times pass through unchanged.
                Call FillShiftFromRoster(ForDate, Shift, payUse, stfUse, StartDate, RosterShift, Departments, False, SiteGarviDex, UserSettings, Nothing, Nothing)
            End If

        ElseIf UserSettings.Time.DefaultPays.Method = ObsaTo.Core.DefaultPayByMethod.CLOCK_TIMES Then
            ' For the clock-time method the splits are built by PrepareShiftSplits. It is the only
            ' route that receives the site code, the site departments and the next-file entry.
            PrepareShiftSplits(ForDate, Shift, SiteCode, payUse, stfUse, StartDate, RosterShift, FirstDayOfNextClockFile, Departments, InsertTimes, SiteGarviDex, SiteDepts, UserSettings)

        ElseIf UserSettings.Time.DefaultPays.Method = ObsaTo.Core.DefaultPayByMethod.ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES Then
            ' Here SnapToClockTimes is True. FillSplitsFromClockDictionary then pays a roster
            ' split only when the day's entry has clock times or the split's role is a leave role.
            Call FillShiftFromClockDictionary(ForDate, Shift, payUse, stfUse, StartDate, RosterShift, Departments, True, SiteGarviDex, UserSettings, InsertTimes)

        ElseIf UserSettings.Time.DefaultPays.Method = ObsaTo.Core.DefaultPayByMethod.ROSTER_INCLUDING_EMPLOYEES_WITH_CLOCK_TIMES Then
            ' The roster is used only when the roster shift exists and has at least one split.
            ' Otherwise this employee is handled like the clock-time method, through
            ' PrepareShiftSplits.
            Dim HaveRoster As Boolean = False
            If RosterShift IsNot Nothing Then
                HaveRoster = RosterShift.Splits.Count > 0
            End If
            If HaveRoster Then
                ' Makes the same choice as the method 0 branch, with snapping off.
                If UsesOptAllows OrElse UserSettings.PromptRoleAtClockon OrElse UserSettings.PromptDeptAtClockon Then
                    Call FillShiftFromClockDictionary(ForDate, Shift, payUse, stfUse, StartDate, RosterShift, Departments, False, SiteGarviDex, UserSettings, InsertTimes)
                Else
                    Call FillShiftFromRoster(ForDate, Shift, payUse, stfUse, StartDate, RosterShift, Departments, False, SiteGarviDex, UserSettings, Nothing, Nothing)
                End If
            Else
                ' No roster splits for this employee, so the pay falls back to the clock-driven
                ' path.
                PrepareShiftSplits(ForDate, Shift, SiteCode, payUse, stfUse, StartDate, RosterShift, FirstDayOfNextClockFile, Departments, InsertTimes, SiteGarviDex, SiteDepts, UserSettings)
            End If
        End If

        ' Non-roster-hours pass. A pay group qualifies when NonRosterHrs is on, its role resolves
        ' in payUse, and its name equals the staff member's pay group. For each such group, that
        ' role is given to shift time that no roster split covers. A group whose role index is -1
        ' is skipped.
        For L As Integer = 0 To payUse.Groups.Count - 1
            If payUse.Groups(L).OT.NonRosterHrs.Use Then
                Dim role As Integer = IndexOfRole(payUse, payUse.Groups(L).OT.NonRosterHrs.Role, payUse.Groups(L).Name)
                If role <> -1 Then
                    If stfUse.PayGroup = payUse.Groups(L).Name Then
                        ' Gathers every role in payUse that is flagged as not worked, across all
                        ' groups. Shift splits carrying one of these roles are left as they are.
                        Dim NotWorkedRoles As New List(Of String)
                        For NW As Integer = 0 To payUse.Roles.Count - 1
                            If Not payUse.Roles(NW).IsWorked Then
                                NotWorkedRoles.Add(payUse.Roles(NW).Name)
                            End If
                        Next
                        ' With no roster shift an empty roster list is passed.
                        ' SubtractRosterSplits then returns each eligible split whole, so the role
                        ' is applied to all of it.
                        If RosterShift Is Nothing Then
                            ApplyRoleToUnworkedSplits(Shift, New ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)(), payUse.Roles(role).Name, NotWorkedRoles)
                        Else
                            ' The whole roster shift's splits are subtracted from every shift
                            ' split, not just the roster split at the same position.
                            ApplyRoleToUnworkedSplits(Shift, RosterShift.Splits, payUse.Roles(role).Name, NotWorkedRoles)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gives DefaultRole to the parts of each shift split that no roster split covers, cutting the
    ''' shift split where coverage starts or ends. Only splits with a blank role, or a role outside
    ''' NotWorkedRoles, are touched. Example: a split 08:00–17:00 with roster 10:00–12:00 and
    ''' 14:00–15:00 ends as 08–10 default, 10–12 original, 12–14 default, 14–15 original and 15–17
    ''' default, still in time order.
    ''' </summary>
    Private Sub ApplyRoleToUnworkedSplits(ByRef Shift As ObsaTo.Core.Timesheet.Shift, ByVal Splits As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split), ByVal DefaultRole As String, ByVal NotWorkedRoles As List(Of String))
        ' Walks backwards so that splits inserted at S+1 and S+2 land after the current index and
        ' are never revisited by this loop.
        For S As Integer = Shift.Splits.Count - 1 To 0 Step -1
            With Shift.Splits(S)
                If .Role = "" OrElse Not NotWorkedRoles.Contains(.Role) Then
                    ' The uncovered pieces come back in time order. The inner loop takes them from
                    ' last to first, so each cut trims the current split's end, and earlier pieces
                    ' are compared against the shortened split.
                    Dim RolelessSplits As List(Of ObsaTo.Core.Timesheet.Split) = SubtractRosterSplits(Shift.Splits(S), Splits)
                    For SS As Integer = RolelessSplits.Count - 1 To 0 Step -1
                        ' The piece starts where the split starts. Either the whole split is
                        ' uncovered and just gets the role, or only its head is uncovered and the
                        ' split is cut at the piece end.
                        If RolelessSplits(SS).StartTime = .StartTime Then
                            If RolelessSplits(SS).EndTime = .EndTime Then
                                ' The entire split is uncovered, so only its role changes and no
                                ' new split is needed.
                                .Role = DefaultRole
                            Else
                                ' Cloned before the split's end is changed, so the clone keeps the
                                ' original end time and role for the covered remainder.
                                Dim nSplit As ObsaTo.Core.Timesheet.Split = Clone(Of ObsaTo.Core.Timesheet.Split)(Shift.Splits(S))
                                .EndTime = RolelessSplits(SS).EndTime
                                .Role = DefaultRole
                                nSplit.StartTime = RolelessSplits(SS).EndTime
                                Shift.Splits.Insert(S + 1, nSplit)
                            End If
                        ElseIf RolelessSplits(SS).EndTime = .EndTime Then
                            Dim nSplit As ObsaTo.Core.Timesheet.Split = Clone(Of ObsaTo.Core.Timesheet.Split)(Shift.Splits(S))
                            ' Must be set after the clone is taken, because the clone needs the
                            ' original end time.
                            .EndTime = RolelessSplits(SS).StartTime
                            nSplit.StartTime = RolelessSplits(SS).StartTime
                            nSplit.Role = DefaultRole
                            Shift.Splits.Insert(S + 1, nSplit)
                        Else
                            ' The piece lies strictly inside the split, which is cut into three
                            ' parts: original role before the piece, DefaultRole on the piece, and
                            ' original role after it. Both clones are taken before any time is
                            ' changed, so nSplit2 carries the original end.
                            Dim nSplit As ObsaTo.Core.Timesheet.Split = Clone(Of ObsaTo.Core.Timesheet.Split)(Shift.Splits(S))
                            Dim nSplit2 As ObsaTo.Core.Timesheet.Split = Clone(Of ObsaTo.Core.Timesheet.Split)(Shift.Splits(S))

                            .EndTime = RolelessSplits(SS).StartTime
                            nSplit.StartTime = RolelessSplits(SS).StartTime
                            nSplit.EndTime = RolelessSplits(SS).EndTime
                            nSplit.Role = DefaultRole
                            Shift.Splits.Insert(S + 1, nSplit)
                            ' The third part runs from the piece end to the original end and is
                            ' inserted after nSplit, so the three parts stay in time order.
                            nSplit2.StartTime = RolelessSplits(SS).EndTime
                            Shift.Splits.Insert(S + 2, nSplit2)
                        End If
                    Next
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Returns the parts of ForSplit that no split in MissingFromThisList overlaps. The work edits
    ''' only a clone of ForSplit and new splits. An empty roster list returns just the clone.
    ''' Example: 08:00–17:00 minus roster 10:00–12:00 gives 08:00–10:00 and 12:00–17:00, while minus
    ''' 07:00–18:00 it gives an empty list.
    ''' </summary>
    Private Function SubtractRosterSplits(ByVal ForSplit As ObsaTo.Core.Timesheet.Split, ByVal MissingFromThisList As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)) As List(Of ObsaTo.Core.Timesheet.Split)
        Dim Missing As New List(Of ObsaTo.Core.Timesheet.Split)
        Missing.Add(Clone(Of ObsaTo.Core.Timesheet.Split)(ForSplit))


        For SS As Integer = 0 To MissingFromThisList.Count - 1
            ' Pieces are walked backwards so that a piece inserted at S+1 is not tested again
            ' against the same roster split.
            For S As Integer = Missing.Count - 1 To 0 Step -1
                ' OverlapMinutes receives the roster split and the current piece. A result of zero
                ' or less leaves the piece as it is.
                Dim OverLap As Integer = _Split.modAPISplit.OverlapMinutes(MissingFromThisList(SS), Missing(S))
                If OverLap > 0 Then
                    ' An overlap equal to the piece's full length in minutes means the roster
                    ' split covers it, so the piece is dropped.
                    If OverLap = Missing(S).EndTime.Subtract(Missing(S).StartTime).TotalMinutes Then
                        Missing.RemoveAt(S)
                    ElseIf MissingFromThisList(SS).StartTime <= Missing(S).StartTime Then
                        Missing(S).StartTime = Missing(S).StartTime.AddMinutes(OverLap)
                    ElseIf MissingFromThisList(SS).EndTime >= Missing(S).EndTime Then
                        ' The roster split ends at or after the piece, so it covers the tail and
                        ' the end moves back by the overlap.
                        Missing(S).EndTime = Missing(S).EndTime.AddMinutes(-OverLap)
                    Else
                        ' The roster split lies inside the piece. The piece is cut to end at the
                        ' roster start, and a new piece runs from the roster end to the old end.
                        Dim StartTime As Date = Missing(S).EndTime
                        Missing(S).EndTime = MissingFromThisList(SS).StartTime
                        Dim nSplit As New ObsaTo.Core.Timesheet.Split
                        nSplit.StartTime = MissingFromThisList(SS).EndTime
                        nSplit.EndTime = StartTime
                        ' The new piece is a fresh Split that holds only these two times, which is
                        ' all its callers read from it.
                        Missing.Insert(S + 1, nSplit)
                    End If
                End If
            Next
        Next
        ' Result pieces stay in time order because each cut inserts its later part directly after
        ' the earlier one.
        SubtractRosterSplits = Missing
    End Function

    ''' <summary>
    ''' Legacy-type counterpart of FillShiftFromRoster, working from a week-commencing date and a
    ''' day offset. It returns without change when there is no roster shift. Both branches call
    ''' FillSplitsFromLegacyClockTimes. When none of the five flags is set, the call gets
    ''' SnapToClockTimes False and no clock weeks.
    ''' </summary>
    Private Sub FillShiftFromLegacyRoster(ByRef Shift As ObsaTo.Core.Timesheet.Shift, ByVal PayGroup As clGroups.clPayGroup, ByVal stfUse As ObsaTo.Core.StaffListItem, ByVal WeekCommencing As Date, ByVal iClockdate As Integer, ByVal RosterShift As ObsaTo.Core.Roster.Shift, ByVal Departments As List(Of String), ByVal SnapToClockTimes As Boolean, ByVal GarviDex As clGarviDexSettings, ByVal UserSettings1 As clSiteSettings, Optional ByVal GroupClock_WeekOne As clClockTimes = Nothing, Optional ByVal GroupClock_WeekTwo As clClockTimes = Nothing)
        Dim ClockDate As Date = WeekCommencing.AddDays(iClockdate)
        Dim UsesOptAllow As Boolean = GarviDex.Custom.UsesOptAllow

        If RosterShift Is Nothing Then Exit Sub

        If UsesOptAllow OrElse UserSettings1.PromptForRoleAtClockon OrElse UserSettings1.PromptForDeptAtClockon OrElse GarviDex.Custom.SnapPaidToClockTimes OrElse SnapToClockTimes Then
            ' WeekCommencing is passed as ForDate, and the callee adds iClockdate to it for the
            ' opt-allowance call.
            Call FillSplitsFromLegacyClockTimes(WeekCommencing, Shift, PayGroup, stfUse, RosterShift, iClockdate, Departments, SnapToClockTimes, GarviDex, UserSettings1, GroupClock_WeekOne, GroupClock_WeekTwo)
        Else
            Call FillSplitsFromLegacyClockTimes(WeekCommencing, Shift, PayGroup, stfUse, RosterShift, iClockdate, Departments, False, GarviDex, UserSettings1, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Fills from the roster shift through FillSplitsFromClockTimes. Clock weeks are passed on only
    ''' when opt allowances, a clock-on prompt or either snap setting is on. Otherwise both weeks
    ''' are Nothing and snapping is off, so no clock entry is found.
    ''' </summary>
    Private Sub FillShiftFromRoster(ByVal ForDate As Date, ByRef Shift As ObsaTo.Core.Timesheet.Shift, ByVal PayGroup As ObsaTo.Core.PayGroup, ByVal stfUse As ObsaTo.Core.StaffListItem, ByVal WeekCommencing As Date, ByVal RosterShift As ObsaTo.Core.Roster.Shift, ByVal Departments As List(Of String), ByVal SnapToClockTimes As Boolean, ByVal GarviDex As ObsaTo.Core.GarviDexSettings, ByVal UserSettings As ObsaTo.Core.UserSettings, Optional ByVal GroupClock_WeekOne As ObsaTo.Core.ClockTimes = Nothing, Optional ByVal GroupClock_WeekTwo As ObsaTo.Core.ClockTimes = Nothing)
        If RosterShift Is Nothing Then Exit Sub

        If GarviDex.Custom.UseOptAllows OrElse UserSettings.PromptRoleAtClockon OrElse UserSettings.PromptDeptAtClockon OrElse GarviDex.Custom.SnapPaidToClockTimes OrElse SnapToClockTimes Then
            Call FillSplitsFromClockTimes(ForDate, Shift, PayGroup, stfUse, RosterShift, Departments, SnapToClockTimes, GarviDex, UserSettings, GroupClock_WeekOne, GroupClock_WeekTwo)
        Else
            Call FillSplitsFromClockTimes(ForDate, Shift, PayGroup, stfUse, RosterShift, Departments, False, GarviDex, UserSettings, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Reads the date-keyed clock entries when opt allowances, a clock-on prompt or either snap
    ''' setting is on. Otherwise it falls back to FillSplitsFromClockTimes with no clock data, so
    ''' roster times are used as they stand. A missing roster shift returns without change.
    ''' </summary>
    Private Sub FillShiftFromClockDictionary(ByVal ForDate As Date, ByRef Shift As ObsaTo.Core.Timesheet.Shift, ByVal PayGroup As ObsaTo.Core.PayGroup, ByVal stfUse As ObsaTo.Core.StaffListItem, ByVal WeekCommencing As Date, ByVal RosterShift As ObsaTo.Core.Roster.Shift, ByVal Departments As List(Of String), ByVal SnapToClockTimes As Boolean, ByVal GarviDex As ObsaTo.Core.GarviDexSettings, ByVal UserSettings As ObsaTo.Core.UserSettings, Optional ByVal FirstDayOfClockFile As SortedList(Of Date, ObsaTo.Core.ClockTimes.Entry) = Nothing)
        If RosterShift Is Nothing Then Exit Sub

        If GarviDex.Custom.UseOptAllows OrElse UserSettings.PromptRoleAtClockon OrElse UserSettings.PromptDeptAtClockon OrElse GarviDex.Custom.SnapPaidToClockTimes OrElse SnapToClockTimes Then
            ' The dictionary must be supplied on this path. FillSplitsFromClockDictionary calls
            ' ContainsKey on it whenever the roster shift has splits.
            Call FillSplitsFromClockDictionary(ForDate, Shift, PayGroup, stfUse, RosterShift, Departments, SnapToClockTimes, GarviDex, UserSettings, FirstDayOfClockFile)
        Else
            Call FillSplitsFromClockTimes(ForDate, Shift, PayGroup, stfUse, RosterShift, Departments, False, GarviDex, UserSettings, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Turns the roster splits for day iClockdate of a two-week period into paid hours. The
    ''' employee's legacy clock times for that day decide whether each split is paid and where it is
    ''' snapped. Offsets 0–6 read week one, and 7 and up read week two at the offset minus 7. A
    ''' roster shift must be supplied.
    ''' </summary>
    Private Sub FillSplitsFromLegacyClockTimes(ByVal ForDate As Date, ByRef Shift As ObsaTo.Core.Timesheet.Shift, ByVal PayGroup As clGroups.clPayGroup, ByVal stfUse As ObsaTo.Core.StaffListItem, ByVal RosterShift As ObsaTo.Core.Roster.Shift, ByVal iClockdate As Integer, ByVal Departments As List(Of String), ByVal SnapToClockTimes As Boolean, ByVal GarviDex As clGarviDexSettings, ByVal UserSettings1 As clSiteSettings, Optional ByVal GroupClock_WeekOne As clClockTimes = Nothing, Optional ByVal GroupClock_WeekTwo As clClockTimes = Nothing)

        ' With no roster splits this returns before ClearPaidSplits, so the shift is left as it
        ' was.
        If RosterShift.Splits.Count = 0 Then Exit Sub

        Dim hasClock As Boolean = False
        Dim OutRole As clClockTimes.clClock = Nothing
        Dim InRole As clClockTimes.clClock = Nothing
        Dim OptAllows As ObsaTo.Core.APIDictionaryList(Of Long, ObsaTo.Core.OptAllowance) = Nothing

        Dim UsesOptAllow As Boolean = GarviDex.Custom.UsesOptAllow
        ' Opt allowances are converted to a library dictionary only when the site uses them and
        ' the settings hold some. Otherwise OptAllows stays Nothing for FillHoursFromRoster.
        If UsesOptAllow AndAlso UserSettings1.OptAllow IsNot Nothing Then
            OptAllows = AllowanceHelpers.AllowanceUtils.ToLibraryDictionary(UserSettings1.OptAllow)
        End If

        Dim EmpIDX As Integer = -1
        ' Clock times are looked up only for the role prompt, either snap setting, or opt
        ' allowances. Otherwise EmpIDX stays -1, but it is still passed to the opt-allowance call.
        If UserSettings1.PromptForRoleAtClockon OrElse SnapToClockTimes OrElse GarviDex.Custom.SnapPaidToClockTimes OrElse UsesOptAllow Then
            If iClockdate <= 6 Then
                If GroupClock_WeekOne IsNot Nothing Then
                    ' The entry is matched by the roster's staff code. An index of -1 means the
                    ' employee has no entry that day, so hasClock stays False.
                    EmpIDX = GroupClock_WeekOne.Days(iClockdate).Entries.IndexOf(RosterShift.StaffCode)
                    If EmpIDX >= 0 Then
                        hasClock = GroupClock_WeekOne.Days(iClockdate).Entries(EmpIDX).ClockTimes.Count > 0
                        If hasClock Then
                            ' OutRole is the last clock time of the day. InRole is the first
                            ' clock-in, or the first time when none is a clock-in, so later code
                            ' tests IsClockIn before relying on it.
                            OutRole = GroupClock_WeekOne.Days(iClockdate).Entries(EmpIDX).ClockTimes(GroupClock_WeekOne.Days(iClockdate).Entries(EmpIDX).ClockTimes.Count - 1)
                            InRole = GroupClock_WeekOne.Days(iClockdate).Entries(EmpIDX).ClockTimes(0)
                            For CL As Integer = 0 To GroupClock_WeekOne.Days(iClockdate).Entries(EmpIDX).ClockTimes.Count - 1
                                If GroupClock_WeekOne.Days(iClockdate).Entries(EmpIDX).ClockTimes(CL).IsClockIn Then
                                    InRole = GroupClock_WeekOne.Days(iClockdate).Entries(EmpIDX).ClockTimes(CL)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Else
                If GroupClock_WeekTwo IsNot Nothing Then
                    ' The same lookup against week two, with the day index shifted back by 7. For
                    ' example, offset 9 reads week two's day 2.
                    EmpIDX = GroupClock_WeekTwo.Days(iClockdate - 7).Entries.IndexOf(RosterShift.StaffCode)
                    If EmpIDX >= 0 Then
                        hasClock = GroupClock_WeekTwo.Days(iClockdate - 7).Entries(EmpIDX).ClockTimes.Count > 0
                        If hasClock Then
                            Dim Day As Integer = iClockdate - 7
                            OutRole = GroupClock_WeekTwo.Days(Day).Entries(EmpIDX).ClockTimes(GroupClock_WeekTwo.Days(Day).Entries(EmpIDX).ClockTimes.Count - 1)
                            InRole = GroupClock_WeekTwo.Days(Day).Entries(EmpIDX).ClockTimes(0)
                            For CL As Integer = 0 To GroupClock_WeekTwo.Days(Day).Entries(EmpIDX).ClockTimes.Count - 1
                                If GroupClock_WeekTwo.Days(Day).Entries(EmpIDX).ClockTimes(CL).IsClockIn Then
                                    InRole = GroupClock_WeekTwo.Days(Day).Entries(EmpIDX).ClockTimes(CL)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If

        ' Comes after the empty-roster exit, so it only runs when there are roster splits to fill.
        ClearPaidSplits(Shift, Departments)

        ' Opt-allowance splits for the day are added before any roster hours. The date is the
        ' period start plus the day offset.
        Call AddOptAllowanceSplitsForDays(ForDate.AddDays(iClockdate), iClockdate, EmpIDX, Shift, GroupClock_WeekOne, GroupClock_WeekTwo)

        Dim PreviousDept As String = ""
        PreviousDept = RosterShift.Splits(0).Department

        ' Resolves the staff member's group within the pay group. If none is found, no roster
        ' hours are filled.
        Dim iDayPay As clGroups.clGroup = GetPayGroup(stfUse, PayGroup)
        If iDayPay IsNot Nothing Then
            For LX As Integer = 0 To RosterShift.Splits.Count - 1
                Dim NewSplit As ObsaTo.Core.Roster.Split = RosterShift.Splits(LX)
                ' An empty Departments list includes every department.
                If Departments.Count = 0 OrElse Departments.Contains(NewSplit.Department) Then
                    If NewSplit.Department <> PreviousDept Then
                        PreviousDept = NewSplit.Department
                    End If
                    Dim Role As String = NewSplit.Role
                    Dim Allowance As String = ""
                    ' A roster role that is missing from the group's roles is not paid as a role.
                    ' It is kept as the allowance when the site's allowance list has it, and the
                    ' role is blanked either way.
                    Dim RoleCodeNr As Integer = PayGroup.IndexOfRole(NewSplit.Role, iDayPay.Name)
                    If Role <> "" AndAlso RoleCodeNr = -1 Then
                        If UserSettings1.Allowances.IndexOf(Role) <> -1 Then Allowance = Role
                        Role = ""
                    End If
                    ' AndAlso binds tighter than OrElse, so this reads: not snapping, or a known
                    ' leave role, or the employee clocked. With snapping on, a non-leave split for
                    ' someone without clock times is not paid. The index check also keeps
                    ' Roles.Item from being read with -1.
                    If Not SnapToClockTimes OrElse RoleCodeNr <> -1 AndAlso PayGroup.Roles.Item(RoleCodeNr).IsLeave OrElse hasClock Then
                        ' Clock snapping adjusts only the last and the first roster splits, and
                        ' middle splits keep their roster times. With a single split both blocks
                        ' run, the last-split block first.
                        If GarviDex.Custom.SnapPaidToClockTimes Then
                            ' Handles the last split when the day's final clock time is a
                            ' clock-out. Example: with roster 09:00–13:00 and 13:30–17:00 and a
                            ' clock-out at 16:40, the 17:00 end is later. The start therefore
                            ' moves back to the previous split's end, 13:00, and the end becomes
                            ' 16:40. With a 17:20 clock-out the start stays 13:30 and the end
                            ' extends to 17:20.
                            If LX = RosterShift.Splits.Count - 1 Then
                                If hasClock Then
                                    If OutRole IsNot Nothing Then
                                        If Not OutRole.IsClockIn AndAlso Not OutRole.IsClockIn Then
                                            Dim CurEndTime As Date = NewSplit.EndTime
                                            Dim CurStartTime As Date = NewSplit.StartTime
                                            If LX > 0 Then
                                                If NewSplit.EndTime > OutRole.Time.ToDate(NewSplit.EndTime.Date, False) Then
                                                    Dim split = RosterShift.Splits(LX - 1)
                                                    NewSplit.StartTime = Clone(Of Date)(split.EndTime)
                                                End If
                                            End If

                                            ' The end is always replaced by the clock-out, whether
                                            ' that shortens or lengthens the split.
                                            NewSplit.EndTime = OutRole.Time.ToDate(NewSplit.EndTime.Date, False)
                                            ' For a later split, the start is never left earlier
                                            ' than the first clock-in.
                                            If LX > 0 Then
                                                If InRole.IsClockIn Then
                                                    If NewSplit.StartTime < InRole.Time.ToDate(NewSplit.StartTime, False) Then
                                                        NewSplit.StartTime = InRole.Time.ToDate(NewSplit.StartTime, False)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' For the first split, the start is raised to the clock-in when the
                            ' roster starts earlier. The end is pulled back to a clock-out that
                            ' comes before it. Example: roster 09:00–13:00, clock-in 09:10 and
                            ' clock-out 12:00 give 09:10–12:00.
                            If LX = 0 Then
                                If hasClock Then
                                    If InRole IsNot Nothing Then
                                        If InRole.IsClockIn Then
                                            If InRole.IsClockIn Then
                                                Dim endTime As Date = NewSplit.EndTime
                                                Dim startTime As Date = NewSplit.StartTime
                                                If NewSplit.StartTime < InRole.Time.ToDate(NewSplit.StartTime.Date, False) Then
                                                    NewSplit.StartTime = InRole.Time.ToDate(NewSplit.StartTime.Date, False)
                                                    ' A clock-in after the roster end would put the
                                                    ' start past the end. The end is moved up to the
                                                    ' start instead, leaving a zero-length split that
                                                    ' the check below still accepts.
                                                    If NewSplit.StartTime > NewSplit.EndTime Then
                                                        NewSplit.EndTime = NewSplit.StartTime
                                                    End If
                                                End If
                                                ' OutRole is set whenever InRole is, since both come
                                                ' from the same non-empty list of clock times.
                                                If Not OutRole.IsClockIn Then
                                                    If NewSplit.EndTime > OutRole.Time.ToDate(NewSplit.EndTime, False) Then
                                                        NewSplit.EndTime = OutRole.Time.ToDate(NewSplit.EndTime, False)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Splits whose adjustments left the start after the end are skipped.
                        ' Example: with roster 09:00–13:00 and 13:30–17:00 and a 12:00 clock-out,
                        ' the last split becomes 13:00–12:00 and is not paid.
                        If NewSplit.StartTime <= NewSplit.EndTime Then
                            ' Each kept split is passed with its department, its resolved role or
                            ' allowance, the group, its times, the opt allowances and the roster
                            ' split's Opt value.
                            FillHoursFromRoster(Shift, NewSplit.Department, Role, iDayPay, NewSplit.StartTime, NewSplit.EndTime, Allowance, UserSettings1, OptAllows, NewSplit.Opt)
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Library-type version of the legacy fill, with the same clock lookup, clearing, role and
    ''' snapping rules, but the day is found by date. Week one is used when ForDate is on or before
    ''' its EndDate. Otherwise week two is used when ForDate is on or before that EndDate. A later
    ''' date finds no clock entry.
    ''' </summary>
    Private Sub FillSplitsFromClockTimes(ByVal ForDate As Date, ByRef Shift As ObsaTo.Core.Timesheet.Shift, ByVal PayGroup As ObsaTo.Core.PayGroup, ByVal stfUse As ObsaTo.Core.StaffListItem, ByVal RosterShift As ObsaTo.Core.Roster.Shift, ByVal Departments As List(Of String), ByVal SnapToClockTimes As Boolean, ByVal GarviDex As ObsaTo.Core.GarviDexSettings, ByVal UserSettings As ObsaTo.Core.UserSettings, Optional ByVal GroupClock_WeekOne As ObsaTo.Core.ClockTimes = Nothing, Optional ByVal GroupClock_WeekTwo As ObsaTo.Core.ClockTimes = Nothing)

        If RosterShift.Splits.Count = 0 Then Exit Sub

        Dim hasClock As Boolean = False
        Dim OutRole As ObsaTo.Core.ClockTimes.ClockTime = Nothing
        Dim InRole As ObsaTo.Core.ClockTimes.ClockTime = Nothing
        Dim OptAllows As ObsaTo.Core.APIDictionaryList(Of Long, ObsaTo.Core.OptAllowance) = Nothing

        Dim UseOptAllows As Boolean = GarviDex.Custom.UseOptAllows
        If UseOptAllows AndAlso UserSettings.OptAllow IsNot Nothing Then
            ' Opt allowances are cloned into a dictionary only when the site uses them and the
            ' settings hold some.
            OptAllows = AllowanceHelpers.AllowanceUtils.CloneToDictionary(UserSettings.OptAllow)
        End If

        Dim EmpIDX As Integer = -1
        If UserSettings.PromptRoleAtClockon OrElse SnapToClockTimes OrElse GarviDex.Custom.SnapPaidToClockTimes OrElse GarviDex.Custom.UseOptAllows Then
            If GroupClock_WeekOne IsNot Nothing AndAlso ForDate.Date <= GroupClock_WeekOne.EndDate.Date Then
                ' The entry is located by the staff code converted with CLng, so the code must be
                ' convertible to a Long.
                EmpIDX = StaffEntryLookup.EntryLookupModule.FindEntryIndex(GroupClock_WeekOne.Days(ForDate), CLng(RosterShift.StaffCode))
                If EmpIDX >= 0 Then
                    With GroupClock_WeekOne.Days(ForDate).Entries(EmpIDX)
                        hasClock = .Times.Count > 0
                        If hasClock Then
                            OutRole = .Times(.Times.Count - 1)
                            InRole = .Times(0)
                            For CL As Integer = 0 To .Times.Count - 1
                                If .Times(CL).IsClockIn Then
                                    InRole = .Times(CL)
                                    Exit For
                                End If
                            Next
                        End If
                    End With
                End If
            ElseIf GroupClock_WeekTwo IsNot Nothing AndAlso ForDate.Date <= GroupClock_WeekTwo.EndDate.Date Then
                ' Reached only when week one is missing or ends before ForDate.
                EmpIDX = StaffEntryLookup.EntryLookupModule.FindEntryIndex(GroupClock_WeekTwo.Days(ForDate), CLng(RosterShift.StaffCode))
                If EmpIDX >= 0 Then
                    With GroupClock_WeekTwo.Days(ForDate).Entries(EmpIDX)
                        hasClock = .Times.Count > 0
                        If hasClock Then
                            OutRole = .Times(.Times.Count - 1)
                            InRole = .Times(0)
                            For CL As Integer = 0 To .Times.Count - 1
                                If .Times(CL).IsClockIn Then
                                    InRole = .Times(CL)
                                    Exit For
                                End If
                            Next
                        End If
                    End With
                End If
            End If
        End If

        ' Comes after the empty-roster exit, as in the legacy routine.
        ClearPaidSplits(Shift, Departments)

        ' Receives the matched entry index, or -1 when no lookup ran or no entry was found.
        Call AddOptAllowanceSplitsForDate(ForDate, EmpIDX, Shift, GroupClock_WeekOne, GroupClock_WeekTwo)

        Dim PreviousDept As String = ""
        PreviousDept = RosterShift.Splits(0).Department

        Dim iDayPay As ObsaTo.Core.Group = modAPIStaffListItem.GetPayGroup(stfUse, PayGroup)

        If iDayPay IsNot Nothing Then
            For LX As Integer = 0 To RosterShift.Splits.Count - 1
                Dim NewSplit As ObsaTo.Core.Roster.Split = RosterShift.Splits(LX)
                If Departments.Count = 0 OrElse Departments.Contains(NewSplit.Department) Then
                    If NewSplit.Department <> PreviousDept Then
                        PreviousDept = NewSplit.Department
                    End If
                    Dim Role As String = NewSplit.Role
                    Dim Allowance As String = ""
                    ' A result of -1 sends the roster role to the allowance check below.
                    Dim RoleCodeNr As Integer = IndexOfRole(PayGroup, NewSplit.Role, iDayPay.Name)
                    If Role <> "" AndAlso RoleCodeNr = -1 Then
                        ' Allowances is keyed here, so membership is checked with a key lookup
                        ' rather than an index search.
                        If UserSettings.Allowances.ContainsKey(Role) Then Allowance = Role
                        Role = ""
                    End If
                    ' Same inclusion test as the legacy routine: not snapping, or a known leave
                    ' role, or any clock times.
                    If Not SnapToClockTimes OrElse RoleCodeNr <> -1 AndAlso PayGroup.Roles.Item(RoleCodeNr).IsLeave OrElse hasClock Then
                        If GarviDex.Custom.SnapPaidToClockTimes Then
                            If LX = RosterShift.Splits.Count - 1 Then
                                If hasClock Then
                                    If OutRole IsNot Nothing Then
                                        If Not OutRole.IsClockIn AndAlso Not OutRole.IsClockIn Then
                                            Dim CurEndTime As Date = NewSplit.EndTime
                                            Dim CurStartTime As Date = NewSplit.StartTime
                                            If LX > 0 Then
                                                ' Clock times here are full Date values and are
                                                ' compared with the split times directly, with no
                                                ' date conversion.
                                                If NewSplit.EndTime > OutRole.Time Then
                                                    Dim split = RosterShift.Splits(LX - 1)
                                                    NewSplit.StartTime = split.EndTime
                                                End If
                                            End If

                                            ' The end takes the clock-out whether it is earlier or
                                            ' later than the rostered end.
                                            NewSplit.EndTime = OutRole.Time
                                            If LX > 0 Then
                                                If InRole.IsClockIn Then
                                                    If NewSplit.StartTime < InRole.Time Then
                                                        NewSplit.StartTime = InRole.Time
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            If LX = 0 Then
                                If hasClock Then
                                    If InRole IsNot Nothing Then
                                        If InRole.IsClockIn Then
                                            If InRole.IsClockIn Then
                                                Dim endTime As Date = NewSplit.EndTime
                                                Dim startTime As Date = NewSplit.StartTime
                                                ' Raises a rostered start that is earlier than the
                                                ' first clock-in.
                                                If NewSplit.StartTime < InRole.Time Then
                                                    NewSplit.StartTime = InRole.Time
                                                    If NewSplit.StartTime > NewSplit.EndTime Then
                                                        NewSplit.EndTime = NewSplit.StartTime
                                                    End If
                                                End If
                                                ' Caps the first split's end at a clock-out that
                                                ' comes before it.
                                                If Not OutRole.IsClockIn Then
                                                    If NewSplit.EndTime > OutRole.Time Then
                                                        NewSplit.EndTime = OutRole.Time
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Zero-length splits pass, while splits left inverted by snapping are not
                        ' paid.
                        If NewSplit.StartTime <= NewSplit.EndTime Then
                            FillHoursFromRoster(Shift, NewSplit.Department, Role, iDayPay, NewSplit.StartTime, NewSplit.EndTime, Allowance, UserSettings, OptAllows, NewSplit.Opt)
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Dictionary version: the employee's clock entry for the day comes from a SortedList keyed by
    ''' date instead of from week clock files. All other rules match FillSplitsFromClockTimes. The
    ''' list must be supplied, because it is read before any flag is checked.
    ''' </summary>
    Private Sub FillSplitsFromClockDictionary(ByVal ForDate As Date, ByRef Shift As ObsaTo.Core.Timesheet.Shift, ByVal PayGroup As ObsaTo.Core.PayGroup, ByVal stfUse As ObsaTo.Core.StaffListItem, ByVal RosterShift As ObsaTo.Core.Roster.Shift, ByVal Departments As List(Of String), ByVal SnapToClockTimes As Boolean, ByVal GarviDex As ObsaTo.Core.GarviDexSettings, ByVal UserSettings As ObsaTo.Core.UserSettings, Optional ByVal FirstDayOfNextClockFile As SortedList(Of Date, ObsaTo.Core.ClockTimes.Entry) = Nothing)

        ' With no roster splits this returns before the dictionary is read and before
        ' ClearPaidSplits runs.
        If RosterShift.Splits.Count = 0 Then Exit Sub

        Dim hasClock As Boolean = False
        Dim OutRole As ObsaTo.Core.ClockTimes.ClockTime = Nothing
        Dim InRole As ObsaTo.Core.ClockTimes.ClockTime = Nothing
        Dim OptAllows As ObsaTo.Core.APIDictionaryList(Of Long, ObsaTo.Core.OptAllowance) = Nothing

        Dim UseOptAllows As Boolean = GarviDex.Custom.UseOptAllows
        If UseOptAllows AndAlso UserSettings.OptAllow IsNot Nothing Then
            OptAllows = AllowanceHelpers.AllowanceUtils.CloneToDictionary(UserSettings.OptAllow)
        End If

        Dim EmpDay As ObsaTo.Core.ClockTimes.Entry = Nothing
        ' ContainsKey matches the exact Date value, so a key whose time of day differs from
        ' ForDate's does not match.
        If FirstDayOfNextClockFile.ContainsKey(ForDate) Then
            EmpDay = FirstDayOfNextClockFile.Item(ForDate)
        End If

        ' The entry is fetched regardless of flags. Clock-in and clock-out are taken from it only
        ' when a prompt, snap or opt-allowance setting asks for them.
        If UserSettings.PromptRoleAtClockon OrElse SnapToClockTimes OrElse GarviDex.Custom.SnapPaidToClockTimes OrElse GarviDex.Custom.UseOptAllows Then
            If EmpDay IsNot Nothing Then
                With EmpDay
                    hasClock = .Times.Count > 0
                    If hasClock Then
                        ' As in the other variants: the last time becomes OutRole, and InRole is
                        ' the first clock-in or else the first time.
                        OutRole = .Times(.Times.Count - 1)
                        InRole = .Times(0)
                        For CL As Integer = 0 To .Times.Count - 1
                            If .Times(CL).IsClockIn Then
                                InRole = .Times(CL)
                                Exit For
                            End If
                        Next
                    End If
                End With
            End If
        End If

        ClearPaidSplits(Shift, Departments)

        ' The day's entry, which may be Nothing, is passed to AddEntryOptSplit before any roster
        ' hours are added.
        Call AddEntryOptSplit(ForDate, Shift, EmpDay)

        Dim PreviousDept As String = ""
        PreviousDept = RosterShift.Splits(0).Department

        Dim iDayPay As ObsaTo.Core.Group = modAPIStaffListItem.GetPayGroup(stfUse, PayGroup)

        If iDayPay IsNot Nothing Then
            For LX As Integer = 0 To RosterShift.Splits.Count - 1
                Dim NewSplit As ObsaTo.Core.Roster.Split = RosterShift.Splits(LX)
                If Departments.Count = 0 OrElse Departments.Contains(NewSplit.Department) Then
                    If NewSplit.Department <> PreviousDept Then
                        PreviousDept = NewSplit.Department
                    End If
                    Dim Role As String = NewSplit.Role
                    Dim Allowance As String = ""
                    Dim RoleCodeNr As Integer = IndexOfRole(PayGroup, NewSplit.Role, iDayPay.Name)
                    If Role <> "" AndAlso RoleCodeNr = -1 Then
                        If UserSettings.Allowances.ContainsKey(Role) Then Allowance = Role
                        Role = ""
                    End If
                    ' When SnapToClockTimes is True, as the roster-excluding method passes it, an
                    ' employee whose entry has no times is paid only for leave-role splits.
                    If Not SnapToClockTimes OrElse RoleCodeNr <> -1 AndAlso PayGroup.Roles.Item(RoleCodeNr).IsLeave OrElse hasClock Then
                        If GarviDex.Custom.SnapPaidToClockTimes Then
                            If LX = RosterShift.Splits.Count - 1 Then
                                If hasClock Then
                                    If OutRole IsNot Nothing Then
                                        If Not OutRole.IsClockIn AndAlso Not OutRole.IsClockIn Then
                                            Dim CurEndTime As Date = NewSplit.EndTime
                                            Dim CurStartTime As Date = NewSplit.StartTime
                                            If LX > 0 Then
                                                If NewSplit.EndTime > OutRole.Time Then
                                                    Dim split = RosterShift.Splits(LX - 1)
                                                    NewSplit.StartTime = split.EndTime
                                                End If
                                            End If

                                            ' The last split's end snaps to the clock-out, as in
                                            ' the other variants.
                                            NewSplit.EndTime = OutRole.Time
                                            If LX > 0 Then
                                                If InRole.IsClockIn Then
                                                    If NewSplit.StartTime < InRole.Time Then
                                                        NewSplit.StartTime = InRole.Time
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            If LX = 0 Then
                                If hasClock Then
                                    If InRole IsNot Nothing Then
                                        If InRole.IsClockIn Then
                                            If InRole.IsClockIn Then
                                                Dim endTime As Date = NewSplit.EndTime
                                                Dim startTime As Date = NewSplit.StartTime
                                                If NewSplit.StartTime < InRole.Time Then
                                                    ' The first split cannot start before the employee
                                                    ' clocked in.
                                                    NewSplit.StartTime = InRole.Time
                                                    If NewSplit.StartTime > NewSplit.EndTime Then
                                                        NewSplit.EndTime = NewSplit.StartTime
                                                    End If
                                                End If
                                                If Not OutRole.IsClockIn Then
                                                    If NewSplit.EndTime > OutRole.Time Then
                                                        NewSplit.EndTime = OutRole.Time
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Only splits whose start is not after their end reach
                        ' FillHoursFromRoster.
                        If NewSplit.StartTime <= NewSplit.EndTime Then
                            FillHoursFromRoster(Shift, NewSplit.Department, Role, iDayPay, NewSplit.StartTime, NewSplit.EndTime, Allowance, UserSettings, OptAllows, NewSplit.Opt)
                        End If
                    End If
                End If
            Next
        End If
    End Sub
End Module
End Namespace
