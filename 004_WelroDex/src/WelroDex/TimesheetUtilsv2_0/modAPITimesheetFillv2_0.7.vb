' Splits a rostered start–end interval into timesheet splits and routes one staff member's day to
' the right timesheet fill routine. Each FillHoursFromRoster overload makes one, two or three
' splits, depending on whether a group auto-insert or a site break applies. It uses
' GetAutoAdjustedTime to snap the break start and FillOptnsFromRoster to tailor each split's copy
' of the selected allowance inputs. The Prepare routines clone the staff member's clock entry,
' check the roster shift's roles for leave, and pass the whole shift either to a roster-only fill
' or to the clock-and-roster fill. Each routine exists in parallel forms over the cl-prefixed
' types and the newer PayGroup/UserSettings types.
Imports ObsaTo.Core
Imports MemCompressor
Imports ObsaTo.ReportsLib
Imports ObsaTo.ReportsLib.TimeSheet

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetFillv2_0

#Region "fill"
    ''' <summary>
    ''' Appends splits to nShift.Splits and never clears it. A group auto-insert takes priority over
    ''' the site break rule, and whichever rule fires first ends the routine.
    ''' </summary>
    Private Sub FillHoursFromRoster(ByRef nShift As Timesheet.Shift, ByVal department As String, ByVal role As String, ByVal uGroup As clGroups.clGroup, ByVal _start As DateTime, ByVal _end As DateTime, ByVal jobCode As String, ss As clSiteSettings, allOpts As APIDictionaryList(Of Long, OptAllowance), selOpts As List(Of OptAllowance.Input))
        ' A zero-length or reversed interval adds nothing to the shift.
        If _end <= _start Then Exit Sub
        Dim ai As New clGroups.clAutoIns
        ' With no group, ai stays a freshly constructed AutoIns, so the group rule applies only if
        ' that default's Use is set.
        If uGroup IsNot Nothing Then ai = uGroup.AutoIns
        If ai.Use Then
            ' The length must be strictly greater than OverMins. For example, with OverMins 300, a
            ' 300-minute shift gets no auto-insert but a 301-minute shift does.
            If (_end - _start).TotalMinutes > ai.OverMins Then 'insert break here
                ' Centres the break: for 09:00–17:00 (480 min) with Mins 30, insertT = (480−30)/2
                ' = 225, so the break starts at 12:45. Math.Round rounds halves to even, so 225.5
                ' becomes 226.
                Dim insertT As Integer = (Math.Round(((_end - _start).TotalMinutes - ai.Mins) / 2))
                ' The snapped break start can move a few minutes either side of the centre, so the
                ' two work halves may differ in length.
                Dim breakst As DateTime = GetAutoAdjustedTime(_start.AddMinutes(insertT), ss)
                Dim s As New Timesheet.Split
                s.StartTime = _start
                s.EndTime = breakst
                s.Role = role
                s.Department = department
                s.Job = jobCode
                s.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
                ' Only this first split is filled with replace True, so Number_Input allowances
                ' stay here and are dropped from the later splits.
                FillOptnsFromRoster(s.Opt, allOpts, (breakst - _start).TotalMinutes, True) 'set input fields to length of this split
                nShift.Splits.Add(s)
                ' With an empty Type, no break split is added and the break minutes remain as a
                ' gap between the two work splits.
                If ai.Type <> "" Then
                    'add auto insert
                    Dim sb As New Timesheet.Split
                    sb.StartTime = breakst
                    sb.EndTime = breakst.AddMinutes(ai.Mins)
                    ' The break split carries the auto-insert type as its role instead of the
                    ' rostered role.
                    sb.Role = ai.Type
                    sb.Department = department
                    sb.Job = jobCode
                    sb.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
                    FillOptnsFromRoster(sb.Opt, allOpts, (breakst.AddMinutes(ai.Mins) - breakst).TotalMinutes, False) 'set input fields to length of this split
                    nShift.Splits.Add(sb)
                End If
                Dim s2 As New Timesheet.Split
                ' The second split resumes after the full break length. In the example, the splits
                ' are 09:00–12:45 and 13:15–17:00.
                s2.StartTime = breakst.AddMinutes(ai.Mins)
                s2.EndTime = _end
                s2.Role = role
                s2.Department = department
                s2.Job = jobCode
                s2.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
                FillOptnsFromRoster(s2.Opt, allOpts, (_end - breakst.AddMinutes(ai.Mins)).TotalMinutes, False) 'set input fields to length of this split
                nShift.Splits.Add(s2)
                ' Leaving here stops the site break rule from adding a second break to the same
                ' shift.
                Exit Sub
            End If
        End If
        ' The site rule never adds a break split, so the inserted minutes are always unpaid gap
        ' time between the two splits.
        If ss.Breaks.Use Then
            If (_end - _start).TotalMinutes > ss.Breaks.InsertWhenLongerThan Then 'insert break here
                Dim insertT As Integer = (Math.Round(((_end - _start).TotalMinutes - ss.Breaks.InsertMinutes) / 2))
                Dim breakst As DateTime = GetAutoAdjustedTime(_start.AddMinutes(insertT), ss)
                Dim s As New Timesheet.Split
                s.StartTime = _start
                s.EndTime = breakst
                s.Role = role
                s.Department = department
                s.Job = jobCode
                s.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
                FillOptnsFromRoster(s.Opt, allOpts, (breakst - _start).TotalMinutes, True) 'set input fields to length of this split
                nShift.Splits.Add(s)
                Dim s2 As New Timesheet.Split
                s2.StartTime = breakst.AddMinutes(ss.Breaks.InsertMinutes)
                s2.EndTime = _end
                s2.Role = role
                s2.Department = department
                s2.Job = jobCode
                s2.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
                FillOptnsFromRoster(s2.Opt, allOpts, (_end - breakst.AddMinutes(ss.Breaks.InsertMinutes)).TotalMinutes, False) 'set input fields to length of this split
                nShift.Splits.Add(s2)
                Exit Sub
            End If
        End If
        ' Used when no rule applies or the shift is not long enough. The one split takes the whole
        ' interval and keeps its number inputs.
        Dim s3 As New Timesheet.Split
        s3.StartTime = _start
        s3.EndTime = _end
        s3.Role = role
        s3.Department = department
        s3.Job = jobCode
        s3.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
        FillOptnsFromRoster(s3.Opt, allOpts, (_end - _start).TotalMinutes, True) 'set input fields to length of this split
        nShift.Splits.Add(s3)
    End Sub
    ''' <summary>
    ''' Adjusts a split's own copy of the allowance inputs in place. Duration inputs take the
    ''' split's length. Number inputs survive only when replace is True. Inputs whose OptId is not
    ''' found, or of any other type, are left unchanged.
    ''' </summary>
    Private Sub FillOptnsFromRoster(ByRef opts As List(Of OptAllowance.Input), allOpts As APIDictionaryList(Of Long, OptAllowance), mins As Integer, replace As Boolean)
        If opts Is Nothing Then Exit Sub
        ' Walks backwards so that RemoveAt does not shift the elements still to be visited.
        For i As Integer = opts.Count - 1 To 0 Step -1
            Dim optId As String = opts(i).OptId
            If allOpts IsNot Nothing AndAlso allOpts.ContainsKey(optId) Then
                If allOpts(optId).Ptype = AllowancePromptType.Number_Input Then
                    ' Keeping number inputs on one split of a shift stops the same entered
                    ' quantity from appearing on every split.
                    If replace = False Then opts.RemoveAt(i)
                ElseIf allOpts(optId).Ptype = AllowancePromptType.Duration Then
                    ' Callers pass TotalMinutes, a Double, into the Integer parameter, so
                    ' fractional minutes are rounded (halves to even) before they reach Val.
                    opts(i).Val = mins
                End If
            End If
        Next
    End Sub
#End Region


#Region "fill"
    ''' <summary>
    ''' Same splitting rules as the overload above, but for the Group/UserSettings types. The break
    ''' length comes from Breaks.InsertMins, and snapping uses the UserSettings GetAutoAdjustedTime.
    ''' </summary>
    Private Sub FillHoursFromRoster(ByRef nShift As Timesheet.Shift, ByVal department As String, ByVal role As String, ByVal uGroup As Group, ByVal _start As DateTime, ByVal _end As DateTime, ByVal jobCode As String, ss As UserSettings, allOpts As APIDictionaryList(Of Long, OptAllowance), selOpts As List(Of OptAllowance.Input))
        ' Round-trips both times through the MilitaryDateTime string format, so any precision that
        ' format omits is dropped before the length and break arithmetic.
        _start = CDate(_start.ToString(DateTimeFormat.MilitaryDateTime))
        _end = CDate(_end.ToString(DateTimeFormat.MilitaryDateTime))
        If _end <= _start Then Exit Sub
        Dim ai As New AutoIns
        If uGroup IsNot Nothing Then ai = uGroup.AutoIns
        If ai.Use Then
            If (_end - _start).TotalMinutes > ai.OverMins Then 'insert break here
                Dim insertT As Integer = (Math.Round(((_end - _start).TotalMinutes - ai.Mins) / 2))
                Dim breakst As DateTime = GetAutoAdjustedTime(_start.AddMinutes(insertT), ss)
                Dim s As New Timesheet.Split
                s.StartTime = _start
                s.EndTime = breakst
                s.Role = role
                s.Department = department
                s.Job = jobCode
                s.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
                FillOptnsFromRoster(s.Opt, allOpts, (breakst - _start).TotalMinutes, True) 'set input fields to length of this split
                nShift.Splits.Add(s)
                If ai.Type <> "" Then
                    'add auto insert
                    Dim sb As New Timesheet.Split
                    sb.StartTime = breakst
                    sb.EndTime = breakst.AddMinutes(ai.Mins)
                    sb.Role = ai.Type
                    sb.Department = department
                    sb.Job = jobCode
                    sb.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
                    FillOptnsFromRoster(sb.Opt, allOpts, (breakst.AddMinutes(ai.Mins) - breakst).TotalMinutes, False) 'set input fields to length of this split
                    nShift.Splits.Add(sb)
                End If
                Dim s2 As New Timesheet.Split
                s2.StartTime = breakst.AddMinutes(ai.Mins)
                s2.EndTime = _end
                s2.Role = role
                s2.Department = department
                s2.Job = jobCode
                s2.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
                FillOptnsFromRoster(s2.Opt, allOpts, (_end - breakst.AddMinutes(ai.Mins)).TotalMinutes, False) 'set input fields to length of this split
                nShift.Splits.Add(s2)
                Exit Sub
            End If
        End If
        If ss.Breaks.Use Then
            If (_end - _start).TotalMinutes > ss.Breaks.InsertWhenLongerThan Then 'insert break here
                Dim insertT As Integer = (Math.Round(((_end - _start).TotalMinutes - ss.Breaks.InsertMins) / 2))
                Dim breakst As DateTime = GetAutoAdjustedTime(_start.AddMinutes(insertT), ss)
                Dim s As New Timesheet.Split
                s.StartTime = _start
                s.EndTime = breakst
                s.Role = role
                s.Department = department
                s.Job = jobCode
                s.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
                FillOptnsFromRoster(s.Opt, allOpts, (breakst - _start).TotalMinutes, True) 'set input fields to length of this split
                nShift.Splits.Add(s)
                Dim s2 As New Timesheet.Split
                s2.StartTime = breakst.AddMinutes(ss.Breaks.InsertMins)
                s2.EndTime = _end
                s2.Role = role
                s2.Department = department
                s2.Job = jobCode
                s2.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
                FillOptnsFromRoster(s2.Opt, allOpts, (_end - breakst.AddMinutes(ss.Breaks.InsertMins)).TotalMinutes, False) 'set input fields to length of this split
                nShift.Splits.Add(s2)
                Exit Sub
            End If
        End If
        Dim s3 As New Timesheet.Split
        s3.StartTime = _start
        s3.EndTime = _end
        s3.Role = role
        s3.Department = department
        s3.Job = jobCode
        s3.Opt = Clone(Of List(Of OptAllowance.Input))(selOpts)
        FillOptnsFromRoster(s3.Opt, allOpts, (_end - _start).TotalMinutes, True) 'set input fields to length of this split
        nShift.Splits.Add(s3)
    End Sub
    ''' <summary>
    ''' Snaps a time to a multiple of AutoAdjustMinutes within its hour, using only the minute
    ''' field. Seconds are kept, and the step must be nonzero for the Mod.
    ''' </summary>
    Private Function GetAutoAdjustedTime(ByVal t As DateTime, ss As clSiteSettings) As DateTime
        Dim result As DateTime
        ' offset is how far past the previous step boundary the minute lies. For a step of 15,
        ' 12:52 gives 7.
        Dim offset As Integer = t.Minute Mod ss.AutoAdjustMinutes
        If offset = 0 Then
            result = t
        ElseIf offset >= CInt(Fix(ss.AutoAdjustMinutes / 2)) Then
            result = t.AddMinutes(ss.AutoAdjustMinutes - offset)
        Else
            result = t.AddMinutes(0 - offset)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Same snapping as the clSiteSettings version, with the step read from
    ''' UserSettings.AutoAdjustMins. For example, a step of 10 moves 12:55 to 13:00 and 12:54 to
    ''' 12:50.
    ''' </summary>
    Private Function GetAutoAdjustedTime(ByVal t As DateTime, ss As UserSettings) As DateTime
        Dim result As DateTime
        Dim offset As Integer = t.Minute Mod ss.AutoAdjustMins
        If offset = 0 Then
            result = t
        ElseIf offset >= CInt(Fix(ss.AutoAdjustMins / 2)) Then
            result = t.AddMinutes(ss.AutoAdjustMins - offset)
        Else
            result = t.AddMinutes(0 - offset)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Chooses how the day is filled. With no roster shift, it fills from clocks only. If any
    ''' rostered split uses a leave role, the whole shift is filled from the roster without clock
    ''' data. Otherwise it fills using both roster and clocks.
    ''' </summary>
    Private Sub PrepareTimesheetDay(ByRef nShift As Timesheet.Shift, ByVal department As String, ByVal pGroup As clGroups.clPayGroup, ByVal staff As StaffListItem, ByVal weekStart As DateTime, ByVal dayIdx As Integer, ByVal rShift As Roster.Shift, ByVal day As clClockTimes.clDay, ByVal messages As List(Of String), ByVal clocks As clClockTimes, ByVal prevClocks As clClockTimes, ByVal lss As clGarviDexSettings, ByVal ss As clSiteSettings)
        weekStart.AddDays(dayIdx)
        Dim entryIdx As Integer = day.Entries.IndexOf(nShift.StaffCode)
        Dim entry As clClockTimes.clEntry = Nothing
        ' The entry is cloned so the fill routines can change it without altering the day's clock
        ' records. When no entry is found, entry stays Nothing.
        If entryIdx <> -1 Then entry = Clone(Of clClockTimes.clEntry)(day.Entries(entryIdx))
        If rShift Is Nothing Then
            FillTimesheetDay(nShift, department, pGroup, staff, weekStart, dayIdx, Nothing, entry, messages, clocks, prevClocks, lss, ss)
            Exit Sub
        End If
        With rShift
            Dim payGroupName As String = staff.PayGroup
            ' The first split whose role is a leave role ends the scan, so later splits are never
            ' examined.
            For i As Integer = 0 To .Splits.Count - 1
                With .Splits(i)
                    Dim roleIdx As Integer = pGroup.IndexOfRole(.Role, payGroupName)
                    Dim col As String = .Role
                    Dim isLeave As Boolean = False
                    If roleIdx >= 0 AndAlso pGroup.Roles(roleIdx).IsLeave Then
                        isLeave = True
                        With pGroup.Roles(roleIdx)
                            ' For a leave role, col becomes the first rule's column. A leave role
                            ' with no rules keeps the role name, so a non-empty role still counts
                            ' as leave.
                            If .Rules.Count > 0 Then col = .Rules(0).Col
                        End With
                    End If
                    ' A leave role whose first rule has an empty column is skipped, and the scan
                    ' continues to the next split.
                    If col <> "" Then
                        If isLeave Then
                            ' The last two arguments are passed as Nothing, so this fill gets no
                            ' clock data for the day.
                            FillShiftFromLegacyRoster(nShift, pGroup, staff, weekStart, dayIdx, rShift, messages, False, lss, ss, Nothing, Nothing)
                            Exit Sub
                        End If
                    End If
                End With
            Next
        End With
        ' Reached only when no split has a leave role with a non-empty column. Here the roster
        ' shift and the cloned clock entry are both passed on.
        FillTimesheetDay(nShift, department, pGroup, staff, weekStart, dayIdx, rShift, entry, messages, clocks, prevClocks, lss, ss)
    End Sub
    ''' <summary>
    ''' The same decision as PrepareTimesheetDay, over the newer types. It also passes periodStart,
    ''' the concrete shiftDate and departments on to the V2 fill routines.
    ''' </summary>
    Private Sub PrepareTimesheetDayV2(ByVal periodStart As DateTime, ByRef nShift As Timesheet.Shift, ByVal department As String, ByVal pGroup As PayGroup, ByVal staff As StaffListItem, ByVal shiftDate As DateTime, ByVal rShift As Roster.Shift, ByVal day As ClockTimes.Day, ByVal messages As List(Of String), ByVal clocks As ClockTimes, ByVal prevClocks As ClockTimes, ByVal lss As GarviDexSettings, ByVal depts As Departments, ByVal us As UserSettings)
        ' Looks up the entry by converting the staff code to Long, so the staff code must be
        ' numeric for CLng to succeed.
        Dim entryIdx As Integer = StaffEntryLookup.EntryLookupModule.FindEntryIndex(day, CLng(nShift.StaffCode))
        Dim entry As ClockTimes.Entry = Nothing
        If entryIdx <> -1 Then entry = Clone(Of ClockTimes.Entry)(day.Entries(entryIdx))
        If rShift Is Nothing Then
            FillTimesheetDayV2(periodStart, nShift, department, pGroup, staff, shiftDate, Nothing, entry, messages, clocks, prevClocks, lss, depts, us)
            Exit Sub
        End If
        With rShift
            Dim payGroupName As String = staff.PayGroup
            For i As Integer = 0 To .Splits.Count - 1
                With .Splits(i)
                    Dim roleIdx As Integer = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(pGroup, .Role, payGroupName)
                    Dim col As String = .Role
                    Dim isLeave As Boolean = False
                    If roleIdx >= 0 AndAlso pGroup.Roles(roleIdx).IsLeave Then
                        isLeave = True
                        With pGroup.Roles(roleIdx)
                            If .Rules.Count > 0 Then col = .Rules(0).Col
                        End With
                    End If
                    If col <> "" Then
                        If isLeave Then
                            ' Leave shifts go to FillShiftFromRoster with no clock arguments, like
                            ' the leave path of PrepareTimesheetDay.
                            FillShiftFromRoster(periodStart, nShift, pGroup, staff, shiftDate, rShift, messages, False, lss, us, Nothing, Nothing)
                            Exit Sub
                        End If
                    End If
                End With
            Next
        End With
        FillTimesheetDayV2(periodStart, nShift, department, pGroup, staff, shiftDate, rShift, entry, messages, clocks, prevClocks, lss, depts, us)
    End Sub
    ''' <summary>
    ''' Uses the same leave check as PrepareTimesheetDayV2, but the caller has already chosen the
    ''' clock entry. The sorted entries list is passed to BuildShiftSplits instead of the current
    ''' and previous clock sets.
    ''' </summary>
    Private Sub PrepareShiftSplits(ByVal periodStart As DateTime, ByRef nShift As Timesheet.Shift, ByVal department As String, ByVal pGroup As PayGroup, ByVal staff As StaffListItem, ByVal shiftDate As DateTime, ByVal rShift As Roster.Shift, ByVal clockEntry As ClockTimes.Entry, ByVal messages As List(Of String), ByVal entries As SortedList(Of DateTime, ClockTimes.Entry), ByVal lss As GarviDexSettings, ByVal depts As Departments, ByVal us As UserSettings)
        Dim entry As ClockTimes.Entry = clockEntry
        ' With no roster shift, the splits are built from the given clock entry alone.
        If rShift Is Nothing Then
            BuildShiftSplits(periodStart, nShift, department, pGroup, staff, shiftDate, Nothing, entry, messages, entries, lss, depts, us)
            Exit Sub
        End If
        With rShift
            Dim payGroupName As String = staff.PayGroup
            For i As Integer = 0 To .Splits.Count - 1
                With .Splits(i)
                    Dim roleIdx As Integer = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(pGroup, .Role, payGroupName)
                    Dim col As String = .Role
                    Dim isLeave As Boolean = False
                    If roleIdx >= 0 AndAlso pGroup.Roles(roleIdx).IsLeave Then
                        isLeave = True
                        With pGroup.Roles(roleIdx)
                            If .Rules.Count > 0 Then col = .Rules(0).Col
                        End With
                    End If
                    If col <> "" Then
                        If isLeave Then
                            ' A leave role sends the whole shift to the roster-only fill, and
                            ' BuildShiftSplits is skipped.
                            FillShiftFromRoster(periodStart, nShift, pGroup, staff, shiftDate, rShift, messages, False, lss, us, Nothing, Nothing)
                            Exit Sub
                        End If
                    End If
                End With
            Next
        End With
        ' Reached only when no leave role with a column was found. Splits are then built from both
        ' the roster shift and the clock entry.
        BuildShiftSplits(periodStart, nShift, department, pGroup, staff, shiftDate, rShift, entry, messages, entries, lss, depts, us)
    End Sub
#End Region
End Module
End Namespace
