' Reshapes rostered shifts and timesheet days using clock-on data. FillShiftSplits walks each
' rostered shift for one date and finds that staff member's clock entry. It cuts the shift's
' splits at clock-in and clock-out times so each piece carries the role, department and optional
' allowance inputs chosen at clock-on, and it keeps leave-role splits as they are. UpdateDay
' prepares one timesheet day in a fixed order: create the timesheet if needed, drop stale shifts,
' copy roles and departments from clock-outs back onto earlier clock-ins, pass a roster clone and
' the clocks to ConvertClocksToRoster, then fill paid times per staff member from that clone. The
' clock data and roster clone are adjusted before the paid-time step so that step sees the
' adjusted roster.
Imports AllowanceHelpers
Imports WelroDex.StaffUtilsv2_0
Imports ObsaTo.Core

Namespace WelroDex.TimesheetUtilsv2_0
    Partial Public Module modAPITimesheetFillv2_0
        ''' <summary>
        ''' Rebuilds the splits of every rostered shift on ShiftDate from the matching clock entry
        ''' and writes them back into InsertSchedUse. Each split is handled on its own: its clock
        ''' times are gathered into rolesRanges, each clock-in's span is laid over the split, and
        ''' the overlapped part becomes its own piece while the uncovered parts keep the rostered
        ''' role. Example: split 09:00-17:00 role A, with a clock-in at 10:00 choosing role B and a
        ''' clock-out at 15:00, gives 09:00-10:00 A, 10:00-15:00 B and 15:00-17:00 A.
        ''' </summary>
        Private Sub FillShiftSplits(ShiftDate As Date, ByRef InsertSchedUse As Roster, InsertTimes As ClockTimes,
                                    SiteGarviDex As GarviDexSettings, SiteDepts As Departments, sUserSettings As UserSettings,
                                    PayUse As PayGroup, SiteCode As String, StaffItems As SortedList(Of String, StaffListItem))
            ' In whole-shift mode no split is cut. Each acting clock-in only relabels a copy of
            ' the whole split, and later copies with the same start and end as the last piece are
            ' skipped, so whichever copy is added first is kept.
            Dim oneAction As Boolean = (sUserSettings.Time.DefaultPays.RoleDeptAction = RoleDeptClockOnAction.WHOLE_SHIFT_GETS_CLOSEST)
            ' With RoleDeptClockOnAction.NONE, splits may still be cut, but their role and
            ' department are never replaced.
            Dim takeRDActs As Boolean = (sUserSettings.Time.DefaultPays.RoleDeptAction <> RoleDeptClockOnAction.NONE)
            ' Allowances are used only when the site enables them and the user has at least one
            ' configured. Otherwise useOptAllow is forced False and optAllows, a lookup keyed by
            ' allowance id, stays Nothing.
            Dim useOptAllow As Boolean = SiteGarviDex.Custom.UseOptAllows
            Dim OptExistsList As New List(Of String)
            Dim optAllows As APIDictionaryList(Of Long, OptAllowance) = Nothing
            If useOptAllow AndAlso sUserSettings.OptAllow IsNot Nothing AndAlso sUserSettings.OptAllow.Count > 0 Then
                optAllows = AllowanceUtils.CloneToDictionary(sUserSettings.OptAllow)
            Else
                useOptAllow = False
            End If
            ' With no role or department prompt and no usable allowances, the roster is left
            ' untouched.
            If sUserSettings.PromptDeptAtClockon OrElse sUserSettings.PromptRoleAtClockon OrElse useOptAllow Then
                ' Names of leave roles in the pay group are collected without duplicates. Splits
                ' whose role is one of them are later passed through unchanged.
                For i = 0 To PayUse.Roles.Count - 1
                    If PayUse.Roles(i).IsLeave Then
                        Dim ItmUse As String = PayUse.Roles(i).Name
                        If Not OptExistsList.Contains(ItmUse) Then
                            OptExistsList.Add(ItmUse)
                        End If
                    End If
                Next

                ' Each rostered shift on the date is copied to StfU and rebuilt, and at the end
                ' only its new split list is put back on the rostered shift. Shifts with a blank
                ' staff code are skipped.
                For i = 0 To InsertSchedUse.Days(ShiftDate).Shifts.Count - 1
                    Dim StfU As Roster.Shift = Clone(Of Roster.Shift)(InsertSchedUse.Days(ShiftDate).Shifts(i))
                    Dim staffCode As String = StfU.StaffCode
                    If staffCode <> "" Then
                        Dim StafU As ClockTimes = InsertTimes
                        Dim clockIn As ClockTimes.Entry = Nothing
                        If StafU IsNot Nothing Then
                            For Z = 0 To StafU.Days(ShiftDate).Entries.Count - 1
                                ' Clock entries carry a numeric staff id, so the roster's staff
                                ' code is converted with CDbl, and a non-numeric code throws
                                ' InvalidCastException. Only the first matching entry is used.
                                If StafU.Days(ShiftDate).Entries(Z).StaffId = CDbl(staffCode) Then
                                    clockIn = StafU.Days(ShiftDate).Entries(Z)
                                    Exit For
                                End If
                            Next
                        End If

                        If clockIn IsNot Nothing Then
                            If clockIn IsNot Nothing Then
                                If sUserSettings.PromptDeptAtClockon OrElse sUserSettings.PromptRoleAtClockon OrElse useOptAllow Then
                                    Dim newSplists As New APIIDList(Of Roster.Split)
                                    ' Keyed by clock-in time, this holds the ids of number-input
                                    ' allowances already merged from that clock-in. It lives
                                    ' across all splits of the shift, so a clock-in spanning two
                                    ' splits gives its number values to the first split only.
                                    Dim optMarked As New SortedList(Of Date, List(Of Long))
                                    For sp = 0 To StfU.Splits.Count - 1
                                        Dim shiftRole As String = StfU.Splits(sp).Role
                                        Dim shiftDept As String = StfU.Splits(sp).Department
                                        Dim splitStart As Date = StfU.Splits(sp).StartTime
                                        Dim splitEnd As Date = StfU.Splits(sp).EndTime
                                        ' These hold the values of the clock-in being applied. A
                                        ' blank value means nothing was chosen, and blanks never
                                        ' overwrite the split's own role or department.
                                        Dim currRoleUse As String = ""
                                        Dim currDeptUse As String = ""
                                        Dim currOptAllows As List(Of OptAllowance.Input) = Nothing
                                        ' sd is the part of the split not yet covered by a
                                        ' clock-in. Its start moves forward as pieces are cut off,
                                        ' and whatever is left is added after the clock loop.
                                        Dim sd As Roster.Split = Clone(Of Roster.Split)(StfU.Splits(sp))
                                        If Not OptExistsList.Contains(shiftRole) Then
                                            Dim rolesRanges As New List(Of ClockTimes.ClockTime)
                                            ' Clock times are read as pairs: an even index is the
                                            ' clock-in and the next index its clock-out. The first
                                            ' clock-in at or after splitEnd stops the scan, so
                                            ' pairs after it are never examined.
                                            For z As Integer = 0 To clockIn.Times.Count - 1 Step 2
                                                Dim inDt As ClockTimes.ClockTime = clockIn.Times(z)
                                                Dim outDt As ClockTimes.ClockTime = Nothing
                                                If z < clockIn.Times.Count - 1 Then
                                                    outDt = clockIn.Times(z + 1)
                                                End If
                                                If inDt.IsClockIn Then
                                                    If inDt.Time >= splitEnd Then
                                                        Exit For
                                                    End If
                                                    ' A clock-in is kept when it has no clock-out (still
                                                    ' clocked on) or its clock-out is at or after
                                                    ' splitStart. Pairs that end before the split starts
                                                    ' are dropped.
                                                    If outDt Is Nothing OrElse (outDt IsNot Nothing AndAlso outDt.Time >= splitStart) Then
                                                        rolesRanges.Add(inDt)
                                                    End If
                                                    If outDt IsNot Nothing AndAlso outDt.Time >= splitStart Then
                                                        rolesRanges.Add(outDt)
                                                        ' The clock-out's allowance inputs are carried back
                                                        ' to its clock-in. They are copied when the clock-in
                                                        ' has none, or merged via ValidateInputs when both
                                                        ' have some. inDt is already in rolesRanges, so the
                                                        ' next loop reads the updated Opt.
                                                        If Not outDt.IsClockIn Then
                                                            If inDt.Opt Is Nothing And outDt.Opt IsNot Nothing Then
                                                                inDt.Opt = BridatoAPIClone(outDt.Opt)
                                                            ElseIf inDt.Opt IsNot Nothing And outDt.Opt IsNot Nothing Then
                                                                inDt.Opt = BridatoAPIClone(inDt.Opt)
                                                                AllowanceUtils.ValidateInputs(inDt.Opt, optAllows, outDt.Opt, New List(Of String))
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    ' A time at an even index that is not a clock-in
                                                    ' breaks the pairing. It is kept only if it falls
                                                    ' inside the split, where it can mark the end of the
                                                    ' clock-in before it.
                                                    If inDt.Time >= splitStart AndAlso inDt.Time < splitEnd Then
                                                        rolesRanges.Add(inDt)
                                                    End If
                                                End If
                                            Next
                                            For z As Integer = 0 To rolesRanges.Count - 1
                                                Dim inTime As Date = rolesRanges(z).Time
                                                Dim outTime As Date = rolesRanges(z).Time
                                                If rolesRanges(z).IsClockIn Then
                                                    currRoleUse = rolesRanges(z).ClockedIntoRole
                                                    currDeptUse = rolesRanges(z).Department
                                                    currOptAllows = rolesRanges(z).Opt
                                                    ' A clock-in's span ends at the next gathered time.
                                                    ' For the last clock-in it runs to splitEnd, or has
                                                    ' zero length if it starts after the split ends.
                                                    ' Example: a split ending 17:00 and a last clock-in
                                                    ' at 16:00 with no clock-out gives 16:00-17:00.
                                                    If z < rolesRanges.Count - 1 Then
                                                        outTime = rolesRanges(z + 1).Time
                                                    Else
                                                        outTime = If(inTime <= splitEnd, splitEnd, inTime)
                                                    End If
                                                    ' A clock-in acts on the split only when it carries
                                                    ' allowance inputs while allowances are on, or when
                                                    ' it chose a role or department different from the
                                                    ' split's while that prompt is on. Otherwise nothing
                                                    ' is added for it and the remainder step keeps the
                                                    ' rostered values.
                                                    If (useOptAllow AndAlso rolesRanges(z).Opt IsNot Nothing AndAlso rolesRanges(z).Opt.Count > 0) OrElse ((currRoleUse <> shiftRole AndAlso sUserSettings.PromptRoleAtClockon) OrElse (currDeptUse <> shiftDept AndAlso sUserSettings.PromptDeptAtClockon)) Then
                                                        Dim userInDept As Boolean = False
                                                        If StaffItems.ContainsKey(StfU.StaffCode) Then
                                                            userInDept = _StaffListItem.modAPIStaffListItem.IsInDepartment(StaffItems(StfU.StaffCode), SiteCode, currDeptUse, SiteDepts)
                                                        End If
                                                        ' A department chosen at clock-on is used only if
                                                        ' the staff member belongs to it. Staff missing from
                                                        ' StaffItems count as not in it. A blank department
                                                        ' skips this check; with allowances in use a department
                                                        ' the staff member is not in is dropped.
                                                        If useOptAllow AndAlso currDeptUse <> "" AndAlso Not userInDept Then currDeptUse = ""
                                                        ' Without allowances, a clock-in whose chosen
                                                        ' department the staff member is not in is passed
                                                        ' over. The split then keeps its rostered department
                                                        ' and role for that span.
                                                        If useOptAllow OrElse currDeptUse = "" OrElse userInDept Then
                                                            ' The span overlaps when it starts before the split
                                                            ' ends and ends at or after the split starts, so
                                                            ' ending exactly at splitStart still counts.
                                                            If inTime < splitEnd AndAlso outTime >= splitStart Then
                                                                Dim retSplit As Roster.Split = Clone(Of Roster.Split)(sd)
                                                                If useOptAllow Then
                                                                    Dim currOpts As List(Of OptAllowance.Input) = BridatoAPIClone(retSplit.Opt)
                                                                    If currOptAllows IsNot Nothing AndAlso currOptAllows.Count > 0 Then
                                                                        If currOpts Is Nothing Then currOpts = New List(Of OptAllowance.Input)
                                                                        ' Walked backwards so RemoveAt does not shift the
                                                                        ' indexes still to be visited. Only number-input
                                                                        ' allowances are tracked: an id already recorded for
                                                                        ' this clock-in time is removed from the clock-in's
                                                                        ' own list, so the next split it overlaps does not
                                                                        ' receive that number again.
                                                                        For o = currOptAllows.Count - 1 To 0 Step -1
                                                                            Dim optId As Long = currOptAllows.Item(o).OptId
                                                                            If optAllows.ContainsKey(optId) AndAlso optAllows(optId).Ptype = AllowancePromptType.Number_Input Then
                                                                                If Not optMarked.ContainsKey(inTime) Then
                                                                                    optMarked.Add(inTime, New List(Of Long))
                                                                                End If
                                                                                If optMarked(inTime).Contains(optId) Then
                                                                                    currOptAllows.RemoveAt(o)
                                                                                Else
                                                                                    optMarked(inTime).Add(optId)
                                                                                End If
                                                                            End If
                                                                        Next
                                                                        AllowanceUtils.ValidateInputs(currOpts, optAllows, currOptAllows, New List(Of String))
                                                                        ' Minutes are taken from retSplit before it is
                                                                        ' trimmed to the clock span, so ApplyClockValue here
                                                                        ' sees the current remainder's length, such as 480
                                                                        ' for 09:00-17:00. The per-split pass at the end
                                                                        ' uses the final times.
                                                                        Dim mins As Integer = CInt((retSplit.EndTime - retSplit.StartTime).TotalMinutes)
                                                                        AllowanceUtils.ApplyClockValue(currOpts, optAllows, mins)
                                                                        retSplit.Opt = BridatoAPIClone(currOpts)
                                                                    End If
                                                                End If
                                                                ' Taken when the span overlaps the remainder. The
                                                                ' clock-on department and role are applied only when
                                                                ' that prompt is on, the chosen value is non-blank
                                                                ' and the role/department action is not NONE; the
                                                                ' piece is then cut to the span.
                                                                If retSplit.EndTime >= inTime AndAlso outTime > retSplit.StartTime Then
                                                                    ' replace what we want to replace with what we could fit in here
                                                                    If sUserSettings.PromptDeptAtClockon AndAlso currDeptUse <> "" Then
                                                                        If takeRDActs Then
                                                                            retSplit.Department = currDeptUse
                                                                        End If
                                                                    End If
                                                                    If sUserSettings.PromptRoleAtClockon AndAlso currRoleUse <> "" Then
                                                                        If takeRDActs Then
                                                                            retSplit.Role = currRoleUse
                                                                        End If
                                                                    End If
                                                                    ' The part of the remainder before the clock-in
                                                                    ' keeps the rostered values and is stored as its own
                                                                    ' piece, and both retSplit and the remainder now
                                                                    ' start at the clock-in. Example: remainder
                                                                    ' 09:00-17:00 with a clock-in at 10:00 stores
                                                                    ' 09:00-10:00.
                                                                    If Not oneAction AndAlso inTime > splitStart AndAlso splitStart < outTime AndAlso inTime > sd.StartTime Then
                                                                        Dim splitMID As Roster.Split = Clone(Of Roster.Split)(sd)
                                                                        splitMID.EndTime = inTime
                                                                        newSplists.Add(splitMID)
                                                                        retSplit.StartTime = inTime
                                                                        sd.StartTime = retSplit.StartTime
                                                                    End If

                                                                    ' A span ending inside the split cuts retSplit at
                                                                    ' the clock-out and leaves the remainder starting
                                                                    ' there. With a clock-out at 15:00 and splitEnd
                                                                    ' 17:00, the remainder becomes 15:00-17:00.
                                                                    If Not oneAction AndAlso outTime < splitEnd Then
                                                                        sd.StartTime = outTime
                                                                        retSplit.EndTime = outTime
                                                                    End If

                                                                    ' When the span covers the whole split, the
                                                                    ' relabelled copy becomes the remainder itself. It
                                                                    ' is added once by the final step rather than here,
                                                                    ' and later clock-ins start from it.
                                                                    If Not oneAction AndAlso inTime <= splitStart AndAlso outTime >= splitEnd Then
                                                                        sd = retSplit
                                                                    Else
                                                                        ' In every other case the piece is added unless the
                                                                        ' last piece has the same start and end, which stops
                                                                        ' repeated clock-ins or whole-shift mode from adding
                                                                        ' the same span twice.
                                                                        Dim lastSplit As Roster.Split = If(newSplists.Count > 0, newSplists.Item(newSplists.Count - 1), Nothing)
                                                                        Dim addValue As Boolean = True
                                                                        If lastSplit IsNot Nothing AndAlso lastSplit.StartTime = retSplit.StartTime AndAlso lastSplit.EndTime = retSplit.EndTime Then
                                                                            addValue = False
                                                                        End If
                                                                        If addValue Then
                                                                            newSplists.Add(retSplit)
                                                                        End If
                                                                    End If
                                                                ElseIf retSplit.EndTime >= inTime AndAlso outTime < retSplit.StartTime Then
                                                                    If sUserSettings.PromptDeptAtClockon AndAlso currDeptUse <> "" Then
                                                                        If takeRDActs Then
                                                                            retSplit.Department = currDeptUse
                                                                        End If
                                                                    End If
                                                                    If sUserSettings.PromptRoleAtClockon AndAlso currRoleUse <> "" Then
                                                                        If takeRDActs Then
                                                                            retSplit.Role = currRoleUse
                                                                        End If
                                                                    End If
                                                                    retSplit.StartTime = inTime
                                                                    retSplit.EndTime = outTime
                                                                    newSplists.Add(retSplit)
                                                                End If
                                                            ElseIf (sd.EndTime - sd.StartTime).TotalMinutes > 0 Then ' split can't fit at all !!
                                                                Dim lastSplit As Roster.Split = If(newSplists.Count > 0, newSplists.Item(newSplists.Count - 1), Nothing)
                                                                Dim addValue As Boolean = True
                                                                If lastSplit IsNot Nothing AndAlso lastSplit.StartTime = sd.StartTime AndAlso lastSplit.EndTime = sd.EndTime Then
                                                                    addValue = False
                                                                End If
                                                                If addValue Then
                                                                    newSplists.Add(sd)
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                    ' Sorting after each clock-in keeps the
                                                    ' latest-starting piece last, which is the piece the
                                                    ' repeat checks compare against.
                                                    newSplists.Sort(Function(split1, split2) split1.StartTime.CompareTo(split2.StartTime))
                                                End If ' Is clock in
                                            Next
                                            ' Whatever remains of the split after all clock-ins is
                                            ' added if it has a positive length in minutes, again
                                            ' skipping an exact repeat of the last piece.
                                            Dim addFinal As Boolean = (DateDiff(DateInterval.Minute, sd.StartTime, sd.EndTime) > 0)
                                            If addFinal Then
                                                Dim lastSplit As Roster.Split = If(newSplists.Count > 0, newSplists.Item(newSplists.Count - 1), Nothing)
                                                Dim addValue As Boolean = True
                                                If lastSplit IsNot Nothing AndAlso lastSplit.StartTime = sd.StartTime AndAlso lastSplit.EndTime = sd.EndTime Then
                                                    addValue = False
                                                End If
                                                If addValue Then
                                                    newSplists.Add(sd)
                                                End If
                                            End If
                                        Else ' Exists in leave roles
                                            ' A split in a leave role is kept exactly as rostered,
                                            ' with no cutting or relabelling.
                                            newSplists.Add(sd)
                                        End If
                                    Next
                                    ' Pieces from all of the shift's splits are put in start-time
                                    ' order before they replace StfU's split list.
                                    newSplists.Sort(Function(split1, split2) split1.StartTime.CompareTo(split2.StartTime))
                                    StfU.Splits = newSplists
                                End If
                            End If
                        End If
                        ' Runs for every shift with a staff code, even when no clock entry was
                        ' found. Each split's allowance inputs get ApplyClockValue with that
                        ' split's final length in minutes, for example 300 for 10:00-15:00.
                        For z As Integer = 0 To StfU.Splits.Count - 1
                            If StfU.Splits(z).Opt IsNot Nothing Then
                                Dim mins As Integer = CInt((StfU.Splits(z).EndTime - StfU.Splits(z).StartTime).TotalMinutes)
                                If useOptAllow Then
                                    Dim splitOpts As List(Of OptAllowance.Input) = StfU.Splits(z).Opt
                                    AllowanceUtils.ApplyClockValue(splitOpts, optAllows, mins)
                                End If
                            End If
                        Next
                        ' The rebuilt list replaces the splits of the shift held in
                        ' InsertSchedUse, so the caller's roster shows the change.
                        InsertSchedUse.Days(ShiftDate).Shifts(i).Splits = StfU.Splits
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Prepares the timesheet day at StartDate plus DayIndex. Removing stale shifts and all pay
        ''' work run only when InitialisePaidTimes is True, and the pay work also needs
        ''' DisableAutoPays off. The roster edits go into a clone, and that clone is what the
        ''' per-staff paid-time fill reads.
        ''' </summary>
        Public Sub UpdateDay(ByRef Timesheet As ObsaTo.Core.Timesheet, SiteCode As String,
                         stfUse As StaffList, Departments As List(Of String), StartDate As Date,
                         DayIndex As Integer, InsertRoster As Roster, InsertTimes As clClockTimes,
                         InsertTimesWeek2 As clClockTimes, InitialisePaidTimes As Boolean,
                         ForceToUseRosterTimes As Boolean, FirstDayOfNextClockFile As clClockTimes.clDay,
                         SiteGarviDex As clGarviDexSettings, sSiteSettings As clSiteSettings, payUse As clGroups.clPayGroup, Optional StaffItem As StaffListItem = Nothing)
            ' This is the last day of the period: StartDate plus 13 days for a fortnightly
            ' timesheet, or plus 6 otherwise. A period starting on a Monday therefore ends on the
            ' second or the first Sunday after it.
            Dim FortnightlyTSheet As Date = StartDate.AddDays(If(SiteGarviDex.FortnightlyTimesheet, 13, 6))
            Dim DayUse As Date = StartDate.AddDays(DayIndex)
            ' Timesheet is ByRef, so a timesheet created here, spanning the whole period, is
            ' returned to the caller.
            If Timesheet Is Nothing Then
                Timesheet = New ObsaTo.Core.Timesheet(StartDate, FortnightlyTSheet)
            End If

            Dim useOptAllow As Boolean = False
            If SiteGarviDex.Custom.UsesOptAllow Then useOptAllow = True
            Dim dayUseTS As ObsaTo.Core.Timesheet.Day = Timesheet.Days(DayUse)
            If InitialisePaidTimes Then
                ' Walked backwards so RemoveAt does not skip entries. A shift is dropped when its
                ' staff code is not in stfUse or it has no splits, and the shifts that remain are
                ' reused below instead of being duplicated.
                For i = dayUseTS.Shifts.Count - 1 To 0 Step -1
                    Dim matchIndex As Integer = modAPIStaffv2_0.IndexOf(stfUse, dayUseTS.Shifts(i).StaffCode, True)
                    If matchIndex = -1 Then
                        dayUseTS.Shifts.RemoveAt(i)
                    ElseIf dayUseTS.Shifts(i).Splits.Count = 0 Then
                        dayUseTS.Shifts.RemoveAt(i)
                    End If
                Next
            End If

            ' All roster changes below go into InsertSchedUse, which is the roster passed on to
            ' ConvertClocksToRoster and InitialisePaidShiftTimes.
            Dim InsertSchedUse As Roster = Clone(Of Roster)(InsertRoster)
            If InitialisePaidTimes AndAlso Not SiteGarviDex.Custom.DisableAutoPays Then
                If SiteGarviDex.Custom.PromptAtClockOutForRoleOrDept Then
                    If sSiteSettings.PromptForDeptAtClockon OrElse sSiteSettings.PromptForRoleAtClockon Then
                        ' update the clockoff in roles and depts in the timings file to match what was inputed in by the user
                        Dim insertTimesUseList As New List(Of clClockTimes.clDay)
                        ' Fourteen days are laid out, week one then week two, with empty days for
                        ' a missing week, so DayIndex 0 to 13 points straight at its day. Example:
                        ' DayIndex 9 is day 2 of InsertTimesWeek2.
                        If InsertTimes IsNot Nothing Then
                            For d = 0 To 6
                                insertTimesUseList.Add(InsertTimes.Days(d))
                            Next
                        Else
                            For d = 0 To 6
                                insertTimesUseList.Add(New clClockTimes.clDay())
                            Next
                        End If
                        If InsertTimesWeek2 IsNot Nothing Then
                            For d = 0 To 6
                                insertTimesUseList.Add(InsertTimesWeek2.Days(d))
                            Next
                        Else
                            For d = 0 To 6
                                insertTimesUseList.Add(New clClockTimes.clDay())
                            Next
                        End If
                        ' Loop through from this day to the end to sync roles and departments with the next clock off
                        If DayIndex <= insertTimesUseList.Count - 1 Then
                            For d = DayIndex To insertTimesUseList.Count - 1
                                For Each staffUse As clClockTimes.clEntry In insertTimesUseList(d).Entries
                                    Dim role As String = ""
                                    Dim dept As String = ""
                                    ' Each entry's clocks are walked from last to first. The step
                                    ' remembers the non-blank role and department seen on
                                    ' clock-outs and writes them onto the clock-ins before them,
                                    ' so each clock-in takes the values of the nearest following
                                    ' clock-out that had one. Example: a clock-in at 09:00 with no
                                    ' role, followed by a clock-out at 12:00 with role B, leaves
                                    ' the clock-in with role B.
                                    For z As Integer = staffUse.ClockTimes.Count - 1 To 0 Step -1
                                        Dim clockstate As clClockTimes.clClock = staffUse.ClockTimes(z)
                                        If Not clockstate.IsClockIn Then
                                            If clockstate.ClockedIntoRole <> "" Then
                                                role = clockstate.ClockedIntoRole
                                            End If
                                            If clockstate.Department <> "" Then
                                                dept = clockstate.Department
                                            End If
                                        Else
                                            If role <> "" Then
                                                clockstate.ClockedIntoRole = role
                                            End If
                                            If dept <> "" Then
                                                clockstate.Department = dept
                                            End If
                                        End If
                                    Next
                                Next
                            Next
                        End If
                    End If
                End If
                ' Clocks are merged into the roster clone when allowances are on, or when a role
                ' or department prompt is on and the site's end-of-day action is not NO_ACTION.
                If useOptAllow OrElse
                ((sSiteSettings.PromptForDeptAtClockon OrElse sSiteSettings.PromptForRoleAtClockon) AndAlso
                sSiteSettings.EndOfDayActions <> clSiteSettings.enUMEndofDayActionsFromClockon.NO_ACTION) Then
                    ConvertClocksToRoster(DayIndex, InsertSchedUse, InsertTimes, InsertTimesWeek2, SiteGarviDex, sSiteSettings, payUse, SiteCode, stfUse)
                End If
            End If
            If InitialisePaidTimes AndAlso Not SiteGarviDex.Custom.DisableAutoPays Then
                ' When StaffItem is given, only that staff member is processed; otherwise every
                ' item in stfUse is processed.
                If Not IsNothing(StaffItem) Then
                    ' Staff terminated before the period starts, or starting after it ends, get no
                    ' shift.
                    If Not _StaffListItem.modAPIStaffListItem.WasTerminatedBefore(StaffItem, StartDate) AndAlso Not _StaffListItem.modAPIStaffListItem.WillStartAfter(StaffItem, FortnightlyTSheet) Then
                        Dim newShift As New ObsaTo.Core.Timesheet.Shift
                        newShift.StaffCode = StaffItem.Code
                        ' Check if timesheet has this shift on this day
                        Dim indexOfShift As Integer = _Day.modAPIDay.IndexOfShift(Timesheet.Days(DayUse), StaffItem.Code)
                        If indexOfShift <> -1 Then
                            newShift = Timesheet.Days(DayUse).Shifts(indexOfShift)
                        End If
                        InitialisePaidShiftTimes(newShift, SiteCode, StaffItem, StartDate, DayIndex, InsertSchedUse, ForceToUseRosterTimes, FirstDayOfNextClockFile, Departments, InsertTimes, InsertTimesWeek2, SiteGarviDex, sSiteSettings, payUse)
                        If newShift.Splits.Count > 0 AndAlso indexOfShift < 0 Then
                            Timesheet.Days(DayUse).Shifts.Add(newShift)
                        End If
                    End If
                Else
                    ' Loop through staffUse
                    For currStaff = 0 To stfUse.Items.Count - 1
                        ' Each staff member in list order gets the same date filter, reuse of an
                        ' existing shift and add-only-with-splits rule as the single-staff branch.
                        Dim currStaffUse As StaffListItem = stfUse.Items(currStaff)
                        If Not _StaffListItem.modAPIStaffListItem.WasTerminatedBefore(currStaffUse, StartDate) AndAlso Not _StaffListItem.modAPIStaffListItem.WillStartAfter(currStaffUse, FortnightlyTSheet) Then
                            Dim newShift As New ObsaTo.Core.Timesheet.Shift
                            newShift.StaffCode = currStaffUse.Code
                            ' Check if timesheet has this shift on this day
                            Dim indexOfShift As Integer = _Day.modAPIDay.IndexOfShift(Timesheet.Days(DayUse), currStaffUse.Code)
                            If indexOfShift <> -1 Then
                                newShift = Timesheet.Days(DayUse).Shifts(indexOfShift)
                            End If
                            InitialisePaidShiftTimes(newShift, SiteCode, currStaffUse, StartDate, DayIndex, InsertSchedUse, ForceToUseRosterTimes, FirstDayOfNextClockFile, Departments, InsertTimes, InsertTimesWeek2, SiteGarviDex, sSiteSettings, payUse)
                            If newShift.Splits.Count > 0 AndAlso indexOfShift < 0 Then
                                Timesheet.Days(DayUse).Shifts.Add(newShift)
                            End If
                        End If
                    Next

                End If
            End If
            dayUseTS = Nothing
        End Sub
    End Module
End Namespace
