' Rewrites one roster day so that the parts of each shift a staff member clocked into under a
' different role or department carry that clocked role or department. For each staff row it picks
' the clock week from the day index, finds that person's clock entry, collects the clock actions
' that touch each rostered split, and cuts the split into a rostered part before, a clocked part
' and a rostered remainder. Under the closest-clock-interval end-of-day setting it keeps only the
' clamped clocked part instead. Leave splits pass through unchanged, and each row is written back
' into the roster's raw day.
Imports SolriNia
Imports WelroDex.clClockTimes
Imports WelroDex.clRoster
Imports WelroDex.clRoster.clSplit
Imports WelroDex.clGroups
Imports WelroDex.clTime

Namespace WelroDex
Partial Public Class clSubmitted


#Region "subs"

    ''' <summary>
    ''' ForDayIndex spans two weeks: 0 to 6 read ClockTimeWeek1 and 7 upward read ClockTimeWeek2.
    ''' The week that is not selected may be Nothing, and a row whose week has no clock data is
    ''' written back unchanged.
    ''' </summary>
    Public Sub SetRolesandDeptsinRosterFromClockFiles(ForDayIndex As Integer, ByRef ThisRoster As clRoster, ClockTimeWeek1 As clClockTimes, ClockTimeWeek2 As clClockTimes)

        If Not SiteSettings.PromptForDeptAtClockon AndAlso Not SiteSettings.PromptForRoleAtClockon Then Exit Sub

        'fetch payroll group and read in its leave roles
        Dim Grp As clGroups.clPayGroup = CType(Groups(ThisRoster.RosterStartDate), clPayGroup)
        ' When True, a clocked split is clamped to the clock interval and the rostered parts
        ' around it are dropped. When False, those rostered parts are kept beside the clocked
        ' part.
        Dim Limit As Boolean = SiteSettings.EndOfDayActions = clSiteSettings.enUMEndofDayActionsFromClockon.REPLACE_WITH_CLOSEST_CLOCK_INTERVAL
        Dim LeaveRoles As New List(Of String)
        Dim StaffClockTimes As clClockTimes.clEntry
        Dim Splits As clRoster.clSplits
        Dim StaffCode As String
        Dim Role As String
        Dim Department As String
        Dim ThisClockTimes As clClockTimes
        Dim Weekday As Integer
        Dim Clockseries As List(Of clClockTimes.clClock)
        Dim LastClockTime As clTime
        Dim ClockinTime As clTime
        Dim SplitStart As clTime
        Dim SplitEnd As clTime

        ' Names of the pay group's leave roles, stored once each, so that splits with these roles
        ' can bypass the clock logic below.
        For RoleIndex As Integer = 0 To Grp.Roles.Count - 1
            If Grp.Roles(RoleIndex).IsLeave Then
                Dim RoleName As String = Grp.Roles(RoleIndex).Name
                If Not LeaveRoles.Contains(RoleName) Then
                    LeaveRoles.Add(RoleName)
                End If
            End If
        Next

        'staff loop
        For Staffcount As Integer = 0 To ThisRoster.rawDays(ForDayIndex).Rows.Count - 1
            ' Grab the staff row from the roster that needs attention.
            Dim SubmittedRosterDay_StaffRow As clRoster.clRow = Clone(ThisRoster.rawDays(ForDayIndex).Rows(Staffcount))
            StaffCode = SubmittedRosterDay_StaffRow.StaffCode
            Weekday = ForDayIndex

            'not an array item so change it into a specific week
            If ForDayIndex > 6 Then
                ThisClockTimes = ClockTimeWeek2
                Weekday = ForDayIndex - 7
            Else
                ThisClockTimes = ClockTimeWeek1
            End If

            ' Only the first entry matching the staff code is used. If none matches,
            ' StaffClockTimes stays Nothing and the row keeps its rostered splits.
            StaffClockTimes = Nothing
            If ThisClockTimes IsNot Nothing Then
                For EntryIndex As Integer = 0 To ThisClockTimes.Days(Weekday).Entries.Count - 1
                    If ThisClockTimes.Days(Weekday).Entries(EntryIndex).StaffCode = StaffCode Then
                        StaffClockTimes = ThisClockTimes.Days(Weekday).Entries(EntryIndex)
                        Exit For
                    End If
                Next
            End If

            If StaffClockTimes IsNot Nothing AndAlso (SiteSettings.PromptForDeptAtClockon OrElse SiteSettings.PromptForRoleAtClockon) Then
                Splits = New clRoster.clSplits

                For SplitIndex As Integer = 0 To SubmittedRosterDay_StaffRow.Splits.Count - 1
                    Dim SplitRole As String = SubmittedRosterDay_StaffRow.Splits(SplitIndex).RoleType
                    Dim SplitDepartment As String = SubmittedRosterDay_StaffRow.Splits(SplitIndex).Department
                    SplitStart = Clone(SubmittedRosterDay_StaffRow.Splits(SplitIndex).Span.StartTime)
                    SplitEnd = Clone(SubmittedRosterDay_StaffRow.Splits(SplitIndex).Span.EndTime)
                    Role = ""
                    Department = ""
                    Dim CurrentSplit As clRoster.clSplit = Clone(SubmittedRosterDay_StaffRow.Splits(SplitIndex))
                    Dim Replaced As Boolean = False

                    'leave is kept as rostered
                    If LeaveRoles.Contains(SplitRole) Then
                        Splits.Add(CurrentSplit)
                        Continue For
                    End If

                    'collect the clock actions that fall within this split
                    Clockseries = New List(Of clClockTimes.clClock)
                    ' Clock actions are read in pairs: an even index is a clock-in and the
                    ' following odd index is its clock-out. For a 09:00 to 17:00 split, the pair
                    ' 08:00/10:00 is kept because the clock-out reaches the split. The pair
                    ' 07:00/08:30 is dropped.
                    For ClockIndex As Integer = 0 To StaffClockTimes.ClockTimes.Count - 1 Step 2
                        Dim Clock As clClockTimes.clClock = StaffClockTimes.ClockTimes(ClockIndex)
                        Dim NextClock As clClockTimes.clClock = Nothing
                        If ClockIndex < StaffClockTimes.ClockTimes.Count - 1 Then
                            NextClock = StaffClockTimes.ClockTimes(ClockIndex + 1)
                        End If

                        If Clock.IsClockIn Then
                            ' Stops at the first clock-in at or after the split end, so later
                            ' pairs are not examined for this split.
                            If Clock.Time >= SplitEnd Then Exit For
                            If NextClock Is Nothing OrElse NextClock.Time >= SplitStart Then
                                Clockseries.Add(Clock)
                            End If
                            If NextClock IsNot Nothing AndAlso NextClock.Time >= SplitStart Then
                                Clockseries.Add(NextClock)
                            End If
                        ElseIf Clock.Time >= SplitStart AndAlso Clock.Time < SplitEnd Then
                            ' An action at an even position that is not a clock-in is kept only
                            ' when it falls inside the split.
                            Clockseries.Add(Clock)
                        End If
                    Next

                    'turn each clock in into a split with the role and department clocked into
                    For ClockIndex As Integer = 0 To Clockseries.Count - 1
                        ClockinTime = Nothing
                        LastClockTime = Nothing
                        ' Only clock-ins start a clocked interval. The clock-outs in the series
                        ' only serve as the end of the clock-in before them.
                        If Not Clockseries(ClockIndex).IsClockIn Then Continue For

                        Role = Clockseries(ClockIndex).ClockedIntoRole
                        Department = Clockseries(ClockIndex).Department

                        Dim StaffInDepartment As Boolean
                        ' A clock with no department counts as allowed. A clocked department the
                        ' staff member does not belong to leaves this split as rostered.
                        If Department <> "" Then
                            StaffInDepartment = RosterRules2.StaffRosterHelpers.IsStaffInDepartment(Cloud.Session.modSession.Username, SubmittedRosterDay_StaffRow.StaffCode, Department)
                        Else
                            StaffInDepartment = True
                        End If

                        ClockinTime = Clone(Clockseries(ClockIndex).Time)
                        ' The interval ends at the next action in the series. For the last
                        ' clock-in with nothing after it, the interval runs to the split end, or
                        ' is empty when the clock-in is already past the split end.
                        If ClockIndex < Clockseries.Count - 1 Then
                            LastClockTime = Clone(Clockseries(ClockIndex + 1).Time)
                        Else
                            LastClockTime = If(ClockinTime <= SplitEnd, Clone(SplitEnd), Clone(ClockinTime))
                        End If

                        ' Nothing changes unless the clocked role or department differs from the
                        ' rostered one and the site prompts for that field.
                        If StaffInDepartment AndAlso ((Role <> SplitRole AndAlso SiteSettings.PromptForRoleAtClockon) OrElse (Department <> SplitDepartment AndAlso SiteSettings.PromptForDeptAtClockon)) Then
                            If ClockinTime <= SplitEnd AndAlso LastClockTime >= SplitStart Then
                                Dim NewSplit As clRoster.clSplit = Clone(CurrentSplit)

                                If NewSplit.Span.EndTime >= ClockinTime AndAlso LastClockTime >= NewSplit.Span.StartTime Then
                                    If SiteSettings.PromptForDeptAtClockon AndAlso Department <> "" Then
                                        NewSplit.Department = Department
                                    End If
                                    If SiteSettings.PromptForRoleAtClockon AndAlso Role <> "" Then
                                        NewSplit.RoleType = Role
                                    End If

                                    ' Example with Limit: for a 09:00 to 17:00 split and a clock
                                    ' from 11:00 to 14:00, only an 11:00 to 14:00 split with the
                                    ' clocked role remains. Replaced stops the rostered remainder
                                    ' from being added afterwards.
                                    If Limit Then
                                        NewSplit.Span.StartTime = If(ClockinTime > SplitStart, Clone(ClockinTime), Clone(SplitStart))
                                        NewSplit.Span.EndTime = If(LastClockTime < SplitEnd, Clone(LastClockTime), Clone(SplitEnd))
                                        Replaced = True
                                    End If

                                    'keep the rostered part before the clock in
                                    If Not Limit AndAlso ClockinTime > SplitStart AndAlso SplitStart < LastClockTime Then
                                        ' Example without Limit: for a 09:00 to 17:00 role A split
                                        ' and role B clocked from 11:00 to 14:00, a 09:00 to 11:00
                                        ' role A piece is added here. The piece starts wherever
                                        ' CurrentSplit currently starts, which may already have
                                        ' moved past an earlier clock.
                                        Dim BeforeSplit As clRoster.clSplit = Clone(CurrentSplit)
                                        BeforeSplit.Span.EndTime = ClockinTime
                                        Splits.Add(BeforeSplit)
                                        NewSplit.Span.StartTime = ClockinTime
                                    End If

                                    If Not Limit AndAlso LastClockTime < SplitEnd Then
                                        ' The rostered remainder now starts at the clock-out,
                                        ' 14:00 in the example, and is added after the clock loop
                                        ' if it still has length.
                                        CurrentSplit.Span.StartTime = LastClockTime
                                        NewSplit.Span.EndTime = LastClockTime
                                    End If

                                    If Not Limit AndAlso ClockinTime <= SplitEnd AndAlso LastClockTime >= SplitEnd Then
                                        ' When the clock reaches the split end, the clocked piece
                                        ' becomes the remainder. It is then added once, after the
                                        ' clock loop, instead of here.
                                        CurrentSplit = NewSplit
                                    Else
                                        ' A piece with the same start and end as the last split in
                                        ' the list is not added again.
                                        Dim PreviousSplit As clRoster.clSplit = If(Splits.Count > 0, Splits(Splits.Count - 1), Nothing)
                                        Dim AddNewSplit As Boolean = True
                                        If PreviousSplit IsNot Nothing AndAlso PreviousSplit.Span.StartTime = NewSplit.Span.StartTime AndAlso PreviousSplit.Span.EndTime = NewSplit.Span.EndTime Then
                                            AddNewSplit = False
                                        End If
                                        If AddNewSplit Then
                                            Splits.Add(NewSplit)
                                        End If
                                    End If

                                ElseIf NewSplit.Span.EndTime >= ClockinTime AndAlso LastClockTime < NewSplit.Span.StartTime Then
                                    If SiteSettings.PromptForDeptAtClockon AndAlso Department <> "" Then
                                        NewSplit.Department = Department
                                    End If
                                    If SiteSettings.PromptForRoleAtClockon AndAlso Role <> "" Then
                                        NewSplit.RoleType = Role
                                    End If
                                    NewSplit.Span.EndTime = LastClockTime
                                    Splits.Add(NewSplit)
                                    CurrentSplit.Span.StartTime = LastClockTime
                                End If

                            ElseIf (CurrentSplit.Span.EndTime - CurrentSplit.Span.StartTime) > 0 Then
                                ' This clock-in does not overlap the split, so the current
                                ' rostered piece is added if it has positive length and is not
                                ' already the last entry.
                                Dim PreviousSplit As clRoster.clSplit = If(Splits.Count > 0, Splits(Splits.Count - 1), Nothing)
                                Dim AddCurrentSplit As Boolean = True
                                If PreviousSplit IsNot Nothing AndAlso PreviousSplit.Span.StartTime = CurrentSplit.Span.StartTime AndAlso PreviousSplit.Span.EndTime = CurrentSplit.Span.EndTime Then
                                    AddCurrentSplit = False
                                End If
                                If AddCurrentSplit Then
                                    Splits.Add(CurrentSplit)
                                End If
                            End If
                        End If

                        ' Sorting after each clock-in keeps the duplicate checks comparing against
                        ' the last split in the sorted list.
                        Splits.Sort()
                    Next

                    'add what is left of the rostered split
                    If Not Replaced AndAlso (CurrentSplit.Span.EndTime - CurrentSplit.Span.StartTime) > 0 Then
                        ' Adds the rostered remainder, 14:00 to 17:00 role A in the example. This
                        ' gives 09:00 to 11:00 A, 11:00 to 14:00 B and 14:00 to 17:00 A in total.
                        Dim LastSplit As clRoster.clSplit = If(Splits.Count > 0, Splits(Splits.Count - 1), Nothing)
                        Dim AddRemaining As Boolean = True
                        If LastSplit IsNot Nothing AndAlso LastSplit.Span.StartTime = CurrentSplit.Span.StartTime AndAlso LastSplit.Span.EndTime = CurrentSplit.Span.EndTime Then
                            AddRemaining = False
                        End If
                        If AddRemaining Then
                            Splits.Add(CurrentSplit)
                        End If
                    End If
                Next

                Splits.Sort()
                ' The rebuilt list replaces all of the row's splits, leave splits included.
                SubmittedRosterDay_StaffRow.Splits = Splits
            End If

            ' The row is assigned back for every staff member, so rows without clock data are also
            ' reassigned.
            ThisRoster.rawDays(ForDayIndex).Rows(Staffcount) = SubmittedRosterDay_StaffRow
        Next
    End Sub
#End Region


End Class
End Namespace
