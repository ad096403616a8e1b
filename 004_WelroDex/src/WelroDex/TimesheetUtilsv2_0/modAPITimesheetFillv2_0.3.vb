' Rebuilds each rostered shift's splits for one date from the staff member's clock-on and
' clock-off times, so a clock-on's role, department or optional allowances take effect over the
' time it covers. The single routine clones each shift, picks the matching clock entry, walks each
' non-leave split's clock times as in/out pairs and cuts the split at every clock-on. Only each
' shift's split list is written back into the roster day. Allowance clock values are then
' recalculated from the final split lengths.
Imports System.Reflection
Imports WelroDex.generic
Imports WelroDex.modAPI
Imports WelroDex.modAPI2_0
Imports WelroDex.TimetableUtils
Imports ObsaTo.Core.APIDictionary
Imports ObsaTo.Core
Imports ObsaTo.Core.Roster
Imports System.Web
Imports Renci.SshNet.Sftp
Imports ObsaTo.Core.Compatibility
Imports Renci.SshNet.Common
Imports AllowanceHelpers

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetFillv2_0
    Private Sub SplitsFromClocktimes(theDate As Date, ByRef theRoster As Roster, clockDayStartTimes As ClockTimes, ClockDayEndTimes As ClockTimes, ls As GarviDexSettings, Departments As Departments, Columns As UserSettings, pg As PayGroup, staffCode As String, ByVal StaffList As StaffList)
        Dim wholeShiftClosest As Boolean
        Dim useRoleDept As Boolean
        Dim useOptAllows As Boolean
        Dim leaveRoles As List(Of String)
        Dim optAllowDict As APIDictionaryList(Of Long, OptAllowance)
        Dim roleName As String
        Dim theShift As Roster.Shift
        Dim shiftStaffCode As String
        Dim newSplits As APIIDList(Of Roster.Split)
        Dim splitRole As String
        Dim splitDept As String
        Dim splitStart As Date
        Dim splitEnd As Date
        Dim clockRole As String
        Dim clockDept As String
        Dim clockOpts As List(Of OptAllowance.Input)
        Dim curSplit As Roster.Split
        Dim clocks As List(Of ClockTimes.ClockTime)
        Dim clockA As ClockTimes.ClockTime
        Dim clockB As ClockTimes.ClockTime
        Dim clockStart As Date
        Dim clockEnd As Date
        Dim newSplit As Roster.Split
        Dim newOpts As List(Of OptAllowance.Input)
        Dim mins As Integer
        Dim span As TimeSpan
        Dim preSplit As Roster.Split
        Dim lastSplit As Roster.Split
        Dim addNewSplit As Boolean
        Dim prevSplit As Roster.Split
        Dim addCurSplit As Boolean
        Dim endSplit As Roster.Split
        Dim addEndSplit As Boolean
        Dim splitMins As Integer
        Dim splitOpts As List(Of OptAllowance.Input)
        Dim entry As ClockTimes.Entry = Nothing
        Dim theClocks As ClockTimes = Nothing

        ' WHOLE_SHIFT_GETS_CLOSEST turns off the trimming below, so a clock-on relabels a whole
        ' split instead of cutting it; NONE stops clock-ons from changing role or department.
        wholeShiftClosest = Columns.Time.DefaultPays.RoleDeptAction = RoleDeptClockOnAction.WHOLE_SHIFT_GETS_CLOSEST
        useRoleDept = Columns.Time.DefaultPays.RoleDeptAction <> RoleDeptClockOnAction.NONE
        useOptAllows = ls.Custom.UseOptAllows
        leaveRoles = New List(Of String)
        optAllowDict = Nothing
        ' With no optional-allowance columns the flag is turned off, so the dictionary stays
        ' Nothing only when allowances are not applied.
        If useOptAllows AndAlso Columns.OptAllow IsNot Nothing AndAlso Columns.OptAllow.Count > 0 Then
            optAllowDict = AllowanceUtils.CloneToDictionary(Columns.OptAllow)
        Else
            useOptAllows = False
        End If
        ' Nothing at clock-on can change a split, so the roster is left untouched.
        If Not Columns.PromptDeptAtClockon AndAlso Not Columns.PromptRoleAtClockon AndAlso Not useOptAllows Then Return

        REM collect the leave roles, their splits are kept as they are
        For roleIdx As Integer = 0 To pg.Roles.Count - 1
            ' Names are collected once per pay group, without duplicates, before any shift is
            ' processed.
            If pg.Roles(roleIdx).IsLeave Then
                roleName = pg.Roles(roleIdx).Name
                If Not leaveRoles.Contains(roleName) Then
                    leaveRoles.Add(roleName)
                End If
            End If
        Next

        For shiftIdx As Integer = 0 To theRoster.Days(theDate).Shifts.Count - 1
            ' Works on a copy of the shift; only its Splits list is copied back at the end of the
            ' loop.
            theShift = _comodMain.Clone(Of Roster.Shift)(theRoster.Days(theDate).Shifts(shiftIdx))
            shiftStaffCode = theShift.StaffCode
            ' theDate is fixed for the whole loop, so every shift uses the same clock set; a date
            ' past both sets' EndDate leaves it Nothing and no splits are rebuilt.
            If theDate.Date <= clockDayStartTimes.EndDate.Date Then
                theClocks = clockDayStartTimes
            ElseIf theDate.Date <= ClockDayEndTimes.EndDate.Date Then
                theClocks = ClockDayEndTimes
            End If
            entry = Nothing
            If theClocks IsNot Nothing Then
                For entryIdx As Integer = 0 To theClocks.Days(theDate).Entries.Count - 1
                    ' The shift's staff code must convert to a Long to match a clock entry's
                    ' StaffId; the first match wins.
                    If theClocks.Days(theDate).Entries(entryIdx).StaffId = CLng(shiftStaffCode) Then
                        entry = theClocks.Days(theDate).Entries(entryIdx)
                        Exit For
                    End If
                Next
            End If

            ' Shifts with no clock entry keep their rostered splits but still get the allowance
            ' recalculation below.
            If entry IsNot Nothing AndAlso (Columns.PromptDeptAtClockon OrElse Columns.PromptRoleAtClockon OrElse useOptAllows) Then
                newSplits = New APIIDList(Of Roster.Split)
                For splitIdx As Integer = 0 To theShift.Splits.Count - 1
                    splitRole = theShift.Splits(splitIdx).Role
                    splitDept = theShift.Splits(splitIdx).Department
                    splitStart = theShift.Splits(splitIdx).StartTime
                    splitEnd = theShift.Splits(splitIdx).EndTime
                    clockRole = ""
                    clockDept = ""
                    clockOpts = Nothing
                    curSplit = _comodMain.Clone(Of Roster.Split)(theShift.Splits(splitIdx))
                    ' Leave splits are copied unchanged and never cut by clock times.
                    If leaveRoles.Contains(splitRole) Then
                        newSplits.Add(curSplit)
                    Else
                        REM gather the clock times that fall within this split
                        clocks = New List(Of ClockTimes.ClockTime)
                        ' Times are read as clock-in/clock-out pairs; with an odd count the last
                        ' clock-in has no partner and clockB stays Nothing.
                        For timeIdx As Integer = 0 To entry.Times.Count - 1 Step 2
                            clockA = entry.Times(timeIdx)
                            clockB = Nothing
                            If timeIdx < entry.Times.Count - 1 Then
                                clockB = entry.Times(timeIdx + 1)
                            End If
                            If clockA.IsClockIn Then
                                ' A clock-in at or after the split's end ends the scan, so later
                                ' pairs are ignored for this split.
                                If clockA.Time >= splitEnd Then Exit For
                                ' The clock-in is kept when its pair ends at or after the split
                                ' start, or when it has no clock-off at all.
                                If clockB Is Nothing OrElse clockB.Time >= splitStart Then
                                    clocks.Add(clockA)
                                End If
                                If clockB IsNot Nothing AndAlso clockB.Time >= splitStart Then
                                    clocks.Add(clockB)
                                    ' The clock-off's allowance inputs are moved onto the clock-in
                                    ' object, which is shared with the entry in the clock set, so
                                    ' the clock-on step below reads them through Opt.
                                    If Not clockB.IsClockIn Then
                                        If clockA.Opt Is Nothing And clockB.Opt IsNot Nothing Then
                                            clockA.Opt = _comodMain.BridatoAPIClone(Of List(Of OptAllowance.Input))(clockB.Opt)
                                        ElseIf clockA.Opt IsNot Nothing And clockB.Opt IsNot Nothing Then
                                            ' A fresh copy of the clock-in's list is made before
                                            ' AllowanceUtils.ValidateInputs is given both lists.
                                            clockA.Opt = _comodMain.BridatoAPIClone(Of List(Of OptAllowance.Input))(clockA.Opt)
                                            AllowanceUtils.ValidateInputs(clockA.Opt, optAllowDict, clockB.Opt, New List(Of String))
                                        End If
                                    End If
                                End If
                            Else
                                ' A clock-off in a clock-in's position is kept only when it falls
                                ' inside the split.
                                If clockA.Time >= splitStart AndAlso clockA.Time < splitEnd Then
                                    clocks.Add(clockA)
                                End If
                            End If
                        Next

                        REM split the shift at each clock on
                        For clockIdx As Integer = 0 To clocks.Count - 1
                            ' Clock-offs are skipped in this loop; they only mark where the
                            ' preceding clock-on ends.
                            clockStart = clocks(clockIdx).Time
                            clockEnd = clocks(clockIdx).Time
                            If clocks(clockIdx).IsClockIn Then
                                clockRole = clocks(clockIdx).ClockedIntoRole
                                clockDept = clocks(clockIdx).Department
                                clockOpts = clocks(clockIdx).Opt
                                ' A clock-on lasts until the next gathered time; the last one runs
                                ' to the split end, or has zero length if it starts after it.
                                If clockIdx < clocks.Count - 1 Then
                                    clockEnd = clocks(clockIdx + 1).Time
                                Else
                                    clockEnd = If(clockStart > splitEnd, clockStart, splitEnd)
                                End If
                                ' Example with the default action: split 09:00–17:00, in 09:00 as
                                ' role A, out 12:00, in 13:00 as role B, out 17:00. The first
                                ' clock-on yields A 09:00–12:00 and moves curSplit to start at
                                ' 12:00. The second cuts off a 12:00–13:00 piece with the rostered
                                ' role and adds B 13:00–17:00. The remaining 13:00–17:00 matches
                                ' the last split, so it is not added again.
                                If (useOptAllows AndAlso clocks(clockIdx).Opt IsNot Nothing AndAlso clocks(clockIdx).Opt.Count > 0) OrElse (clockRole <> splitRole AndAlso Columns.PromptRoleAtClockon) OrElse (clockDept <> splitDept AndAlso Columns.PromptDeptAtClockon) Then
                                    ' With optional allowances in use, a department the staff member may not use
                                    ' is dropped and the clock-on's allowances and role still apply. A
                                    ' department of "" is let through without the department check.
                                    If useOptAllows AndAlso clockDept <> "" AndAlso Not CanClockIntoDept(StaffList, staffCode, theShift.StaffCode, clockDept, Departments) Then clockDept = ""
                                    ' Without allowances, a clock-on to a department the staff
                                    ' member may not use is skipped entirely and the split is left
                                    ' uncut.
                                    If useOptAllows OrElse clockDept = "" OrElse CanClockIntoDept(StaffList, staffCode, theShift.StaffCode, clockDept, Departments) Then
                                        ' A clock-on wholly outside the split keeps the current
                                        ' remainder, unless it has no length or duplicates the
                                        ' last split added.
                                        If clockStart >= splitEnd OrElse clockEnd < splitStart Then
                                            span = curSplit.EndTime - curSplit.StartTime
                                            If span.TotalMinutes > 0 Then
                                                prevSplit = If(newSplits.Count > 0, newSplits(newSplits.Count - 1), Nothing)
                                                addCurSplit = True
                                                If prevSplit IsNot Nothing Then
                                                    If prevSplit.StartTime = curSplit.StartTime AndAlso prevSplit.EndTime = curSplit.EndTime Then
                                                        addCurSplit = False
                                                    End If
                                                End If
                                                If addCurSplit Then
                                                    newSplits.Add(curSplit)
                                                End If
                                            End If
                                        Else
                                            ' The new piece starts as a copy of the remainder, so
                                            ' fields the clock-on does not set keep the rostered
                                            ' values.
                                            newSplit = _comodMain.Clone(Of Roster.Split)(curSplit)
                                            If useOptAllows Then
                                                newOpts = _comodMain.BridatoAPIClone(Of List(Of OptAllowance.Input))(newSplit.Opt)
                                                If clockOpts IsNot Nothing AndAlso clockOpts.Count > 0 Then
                                                    If newOpts Is Nothing Then
                                                        newOpts = New List(Of OptAllowance.Input)
                                                    End If
                                                    AllowanceUtils.ValidateInputs(newOpts, optAllowDict, clockOpts, New List(Of String))
                                                    span = newSplit.EndTime - newSplit.StartTime
                                                    ' Minutes come from the remainder before it is
                                                    ' trimmed to the clock-on, for example 480 for an
                                                    ' untouched 09:00–17:00 split.
                                                    mins = CInt(span.TotalMinutes)
                                                    AllowanceUtils.ApplyClockValue(newOpts, optAllowDict, mins)
                                                    newSplit.Opt = _comodMain.BridatoAPIClone(Of List(Of OptAllowance.Input))(newOpts)
                                                End If
                                            End If
                                            ' Role and department change only when prompting for
                                            ' them is enabled, the clock-on supplied a value and
                                            ' the action is not NONE.
                                            If newSplit.EndTime >= clockStart AndAlso clockEnd > newSplit.StartTime Then
                                                If Columns.PromptDeptAtClockon AndAlso clockDept <> "" AndAlso useRoleDept Then
                                                    newSplit.Department = clockDept
                                                End If
                                                If Columns.PromptRoleAtClockon AndAlso clockRole <> "" AndAlso useRoleDept Then
                                                    newSplit.Role = clockRole
                                                End If
                                                If Not wholeShiftClosest Then
                                                    ' The rostered part before the clock-on becomes its
                                                    ' own split, and both the new piece and the
                                                    ' remainder now start at the clock-on.
                                                    If clockStart > curSplit.StartTime AndAlso curSplit.StartTime < clockEnd Then
                                                        preSplit = _comodMain.Clone(Of Roster.Split)(curSplit)
                                                        preSplit.EndTime = clockStart
                                                        newSplits.Add(preSplit)
                                                        newSplit.StartTime = clockStart
                                                        curSplit.StartTime = newSplit.StartTime
                                                    End If
                                                End If
                                                If Not wholeShiftClosest Then
                                                    ' A clock-on ending before the split end leaves the
                                                    ' rest in curSplit for the next clock-on or for the
                                                    ' remainder step.
                                                    If clockEnd < splitEnd Then
                                                        curSplit.StartTime = clockEnd
                                                        newSplit.EndTime = clockEnd
                                                    End If
                                                End If
                                                ' A clock-on covering the whole split replaces the
                                                ' remainder, so the remainder step adds it. Under
                                                ' WHOLE_SHIFT_GETS_CLOSEST the new piece has the
                                                ' remainder's exact times. A later clock-on in the
                                                ' same split then matches the last piece's times and
                                                ' is dropped, so the first clock-on's role and
                                                ' department apply.
                                                If Not wholeShiftClosest AndAlso clockStart <= splitStart AndAlso clockEnd >= splitEnd Then
                                                    curSplit = newSplit
                                                Else
                                                    lastSplit = If(newSplits.Count > 0, newSplits(newSplits.Count - 1), Nothing)
                                                    addNewSplit = True
                                                    If lastSplit IsNot Nothing Then
                                                        ' A split with the same start and end as the last
                                                        ' one added is treated as already present.
                                                        If lastSplit.StartTime = newSplit.StartTime AndAlso lastSplit.EndTime = newSplit.EndTime Then
                                                            addNewSplit = False
                                                        End If
                                                    End If
                                                    If addNewSplit Then
                                                        newSplits.Add(newSplit)
                                                    End If
                                                End If
                                            ElseIf newSplit.EndTime >= clockStart AndAlso clockEnd < newSplit.StartTime Then
                                                If Columns.PromptDeptAtClockon AndAlso clockDept <> "" AndAlso useRoleDept Then
                                                    newSplit.Department = clockDept
                                                End If
                                                If Columns.PromptRoleAtClockon AndAlso clockRole <> "" AndAlso useRoleDept Then
                                                    newSplit.Role = clockRole
                                                End If
                                                newSplit.StartTime = clockStart
                                                newSplit.EndTime = clockEnd
                                                newSplits.Add(newSplit)
                                            End If
                                        End If
                                    End If
                                End If
                                ' Sorting after each clock-on keeps the latest-starting split
                                ' last, which the duplicate checks compare against.
                                newSplits.Sort(Function(s1 As Roster.Split, s2 As Roster.Split) Date.Compare(s1.StartTime, s2.StartTime))
                            End If
                        Next

                        REM whatever is left of the split
                        If DateDiff(DateInterval.Minute, curSplit.StartTime, curSplit.EndTime) > 0 Then
                            endSplit = If(newSplits.Count > 0, newSplits(newSplits.Count - 1), Nothing)
                            addEndSplit = True
                            If endSplit IsNot Nothing Then
                                If endSplit.StartTime = curSplit.StartTime AndAlso endSplit.EndTime = curSplit.EndTime Then
                                    addEndSplit = False
                                End If
                            End If
                            If addEndSplit Then
                                newSplits.Add(curSplit)
                            End If
                        End If
                    End If
                Next
                ' Pieces from all splits are put back in start order before they replace the
                ' shift's splits.
                newSplits.Sort(Function(s1 As Roster.Split, s2 As Roster.Split) Date.Compare(s1.StartTime, s2.StartTime))
                theShift.Splits = newSplits
            End If

            ' Allowance clock values are set from each final split's length, overwriting the value
            ' from the untrimmed length. This happens only when optional allowances are in use and
            ' the split carries inputs.
            For optIdx As Integer = 0 To theShift.Splits.Count - 1
                If theShift.Splits(optIdx).Opt IsNot Nothing Then
                    span = theShift.Splits(optIdx).EndTime - theShift.Splits(optIdx).StartTime
                    splitMins = CInt(span.TotalMinutes)
                    If useOptAllows Then
                        splitOpts = theShift.Splits(optIdx).Opt
                        AllowanceUtils.ApplyClockValue(splitOpts, optAllowDict, splitMins)
                    End If
                End If
            Next
            ' Only the splits are written back; other changes to the cloned shift are dropped.
            theRoster.Days(theDate).Shifts(shiftIdx).Splits = theShift.Splits
        Next
    End Sub
End Module
End Namespace
