' Works out the paid times for one day of a submitted timesheet. UpdateDay first makes sure there
' is a row for every staff member employed during the week or fortnight. When a roster is
' supplied, it can copy roles and departments between clock times and the roster, drops rows whose
' staff code is no longer in the staff list, and re-sorts the rows. When asked to initialise paid
' times, it calls InitialisePaidShiftTimes for each row. That method clears the day and fills it
' by roster or by clock times, depending on the site's default pay method. It then re-types
' unrostered paid time as an overtime role. The rounding helpers at the end snap times to
' multiples of SiteSettings.AutoAdjustMinutes and apply the clock-in, clock-out and break
' tolerances.
Imports System.IO

Namespace WelroDex
Partial Public Class clSubmitted

#Region "Objects"

#End Region

#Region "Subs"


    Public Sub UpdateDay(ByVal stfUse As clStaff, ByVal Departments As List(Of String), ByVal StartDate As Date,
                         ByVal DayIndex As Integer,
                         ByVal InsertRoster As clRoster,
                         ByVal InsertTimes As clClockTimes,
                         ByVal InsertTimesWeek2 As clClockTimes,
                         ByVal InitialisePaidTimes As Boolean,
                         ByVal ShowSurnameLast As Boolean,
                         ByVal ForceToUseRosterTimes As Boolean,
                         ByVal FirstDayOfNextClockFile As clClockTimes.clDay)

        ' Skips staff who had left before the period or who start after its last day. The last day
        ' is StartDate plus 13 for a fortnightly timesheet, otherwise plus 6, so a Monday start
        ' covers up to the second or first Sunday.
        For i = 0 To stfUse.Count - 1
            If stfUse(i).WasTerminatedBefore(StartDate) Then Continue For
            If stfUse(i).WillStartAfter(StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6))) Then Continue For
            ' AddIfNew lets UpdateDay be called again for the same sheet without creating
            ' duplicate rows.
            Rows.AddIfNew(stfUse(i).Code, stfUse(i).IsNonPayrollEntry)
        Next

        ' With no roster, only the row additions above take effect: rows are not pruned, sorted or
        ' given paid times.
        If InsertRoster IsNot Nothing Then

            ' Every later step, including the role and department update, works on the result of
            ' Clone and not on InsertRoster itself.
            Dim tmpRoster = Clone(InsertRoster)


            If InitialisePaidTimes Then
                If GarviDex.Custom.PromptAtClockOutForRoleOrDept Then
                    If SiteSettings.PromptForDeptAtClockon OrElse SiteSettings.PromptForRoleAtClockon Then

                        Dim PersistentRole As String = ""
                        Dim PersistentDept As String = ""

                        ' Builds 14 day slots so that DayIndex can index either week: slots 0 to 6
                        ' are week 1 and slots 7 to 13 are week 2. A missing week is padded with
                        ' empty days so the positions still line up.
                        Dim DaysList As New List(Of clClockTimes.clDay)
                        If InsertTimes IsNot Nothing Then
                            For iDay = 0 To 6
                                DaysList.Add(InsertTimes.Days(iDay))
                            Next
                        Else
                            For iDay = 0 To 6
                                DaysList.Add(New clClockTimes.clDay)
                            Next
                        End If

                        If InsertTimesWeek2 IsNot Nothing Then
                            For iDay = 0 To 6
                                DaysList.Add(InsertTimesWeek2.Days(iDay))
                            Next
                        Else
                            For iDay = 0 To 6
                                DaysList.Add(New clClockTimes.clDay)
                            Next
                        End If

                        ' A DayIndex past slot 13 leaves every clock time untouched.
                        If DayIndex <= DaysList.Count - 1 Then
                            For iDay = DayIndex To DaysList.Count - 1
                                For Each Entry In DaysList(iDay).Entries
                                    ' Each entry is walked backwards, so a clock-out is read
                                    ' before the clock-in that precedes it. The clock-in then
                                    ' takes the role or department recorded at the later
                                    ' clock-out. For example, in at 9:00 with no role and out at
                                    ' 13:00 with role Bar gives the clock-in Bar. The persistent
                                    ' values are never reset, so they also carry into later
                                    ' entries and later days.
                                    For x = Entry.ClockTimes.Count - 1 To 0 Step -1
                                        If Not Entry.ClockTimes(x).IsClockIn Then
                                            If Entry.ClockTimes(x).ClockedIntoRole <> "" Then PersistentRole = Entry.ClockTimes(x).ClockedIntoRole
                                            If Entry.ClockTimes(x).Department <> "" Then PersistentDept = Entry.ClockTimes(x).Department
                                        Else
                                            If PersistentRole <> "" Then Entry.ClockTimes(x).ClockedIntoRole = PersistentRole
                                            If PersistentDept <> "" Then Entry.ClockTimes(x).Department = PersistentDept
                                        End If
                                    Next
                                Next
                            Next
                        End If

                    End If
                End If

                '2.2.3.109: Only need to update roster with department or role if the clock times change it, e.g. not a 'Regular Entry' Start End options configured
                If SiteSettings.PromptForDeptAtClockon OrElse SiteSettings.PromptForRoleAtClockon Then
                    ' The roster copy gets roles and departments from the clock files only when an
                    ' end-of-day action is configured.
                    If SiteSettings.EndOfDayActions <> clSiteSettings.enUMEndofDayActionsFromClockon.NO_ACTION Then
                        SetRolesandDeptsinRosterFromClockFiles(DayIndex, tmpRoster, InsertTimes, InsertTimesWeek2)
                    End If
                End If

            End If

            ' The loop runs backwards so that RemoveAt does not shift a row that has not been
            ' visited yet. A row is dropped when its staff code is no longer found in stfUse.
            For iRow = Rows.Count - 1 To 0 Step -1
                If stfUse.IndexOf(Rows(iRow).StaffCode, True) = -1 Then
                    Rows.RemoveAt(iRow)
                    Continue For
                End If

                ' Each remaining row gets paid times for this day from the adjusted roster copy,
                ' not from the caller's roster.
                If InitialisePaidTimes Then InitialisePaidShiftTimes(stfUse, StartDate, tmpRoster, DayIndex, Rows(iRow), ForceToUseRosterTimes, FirstDayOfNextClockFile, Departments, InsertTimes, InsertTimesWeek2)
            Next

            ' Re-sorting comes after the removals, so the final order reflects only the staff
            ' still present.
            Rows.Sort(stfUse, False, ShowSurnameLast, False, False)


        End If

    End Sub

    Public Sub InitialisePaidShiftTimes(ByVal stfUse As clStaff, ByVal StartDate As Date, ByVal InsertRoster As clRoster, ByVal DayIndex As Integer, ByRef AllocateRow As clRow, ByVal ForceToUseRosterTimes As Boolean, ByVal FirstDayOfNextClockFile As clClockTimes.clDay, ByVal Departments As List(Of String), ByVal InsertTimes As clClockTimes, ByVal InsertTimesWeek2 As clClockTimes)

        '2.2.3.83
        Dim payUse = _comodFiles.Groups.GetPayGroupAt(StartDate)
        ' The day's paid splits are emptied first, so each pay method starts from nothing. If the
        ' default method matches none of the branches below, the day stays empty.
        AllocateRow.Days(DayIndex).ClearPaidSplits(Departments)

        'Mar2018 - Moved FirstDayOfNextClockFile to be passed in instead as this was don eon every loop which is now way
        'too slow. DayOfNextClockFile read in once in subs up the chain

        '2.2.2.117: Pass in departments instead of calculating every time in called methods

        '2.2.7.1 - Force to roster times added here to allow the TimesheetsAsRoster to operate off roster, doesn't change anything else.
        If SiteSettings.TCP.DefaultPays.DefaultMethod = enmDefaultMethod.PAY_BY_ROSTER_WORKED OrElse ForceToUseRosterTimes Then
            ' Clock times are passed to the roster-based pay only when role or department
            ' prompting or snapping is on. Otherwise Nothing is passed, and roster times are used
            ' as they stand.
            If SiteSettings.PromptForRoleAtClockon Or SiteSettings.PromptForDeptAtClockon Or GarviDex.Custom.SnapPaidToClockTimes Then
                '2.2.3.109: Pass through clock times from previous days and current clock times
                PayByRoster(payUse, stfUse, DayIndex, InsertRoster, AllocateRow, Departments, False, InsertTimes, InsertTimesWeek2)
            Else
                PayByRoster(payUse, stfUse, DayIndex, InsertRoster, AllocateRow, Departments, False, Nothing, Nothing)
            End If

        ElseIf SiteSettings.TCP.DefaultPays.DefaultMethod = enmDefaultMethod.PAY_BY_CLOCK_TIMES Then
            ' Clock-time pay receives FirstDayOfNextClockFile so that a shift running past the
            ' last day can be matched to its clock-out.
            PayByClockTimes(payUse, stfUse, DayIndex, InsertRoster, AllocateRow, FirstDayOfNextClockFile, Departments, InsertTimes, InsertTimesWeek2)

        ElseIf SiteSettings.TCP.DefaultPays.DefaultMethod = enmDefaultMethod.PAY_BY_ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES Then
            '2.2.3.109: Pass through clock times from previous days and current clock times
            PayByRoster(payUse, stfUse, DayIndex, InsertRoster, AllocateRow, Departments, True, InsertTimes, InsertTimesWeek2)

        End If

        '2.2.3.83: Bug fix, otherwise role would not be calculated, if there is no rostered role. E.g. non-rostered hours
        Dim Groups = payUse.Groups
        ' After the default pay is set, any group that pays overtime for non-rostered hours has
        ' its unrostered paid time re-typed to that group's NonRosterHoursRole. This happens only
        ' when the role exists in the pay group and the staff member belongs to that group.
        For y = 0 To Groups.Count - 1
            If Groups(y).OT.FromNonRosterHours Then
                Dim iTmpRole = payUse.IndexOfRole(Groups(y).OT.NonRosterHoursRole, Groups(y).Name)
                If iTmpRole <> -1 Then
                    Dim grpForStfr = _comodMain.GetPayGroup(stfUse, AllocateRow.StaffCode, payUse)
                    If grpForStfr IsNot Nothing Then
                        If grpForStfr.Name = Groups(y).Name Then
                            ' Roles that are not worked are collected so that
                            ' SetOTRoleOutsideRoster leaves their splits alone.
                            Dim NotWorkedRoles As New List(Of String)
                            For iRole2 = 0 To payUse.Roles.Count - 1
                                If payUse.Roles(iRole2).IsWorked = False Then
                                    NotWorkedRoles.Add(payUse.Roles(iRole2).Name)
                                End If
                            Next
                            Dim RosterDayRowInRoster = InsertRoster.Days(DayIndex).Rows.IndexOf(AllocateRow.StaffCode)
                            ' A staff member with no roster row gets an empty set of roster
                            ' splits, so all of their paid time counts as outside the roster.
                            If RosterDayRowInRoster = -1 Then
                                SetOTRoleOutsideRoster(AllocateRow, DayIndex, New clRoster.clSplits, payUse.Roles(iTmpRole).Name, NotWorkedRoles)
                            Else
                                SetOTRoleOutsideRoster(AllocateRow, DayIndex, InsertRoster.Days(DayIndex).Rows(RosterDayRowInRoster).Splits, payUse.Roles(iTmpRole).Name, NotWorkedRoles)
                            End If
                        End If
                    End If
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Splits each paid split into rostered and non-rostered pieces and gives the non-rostered
    ''' pieces the OT role. Rostered pieces keep the original split's role, because they are cloned
    ''' from it.
    ''' </summary>
    Private Sub SetOTRoleOutsideRoster(ByRef AllocateRow As clRow, ByVal DayIndex As Integer, ByVal RosterSplits As clRoster.clSplits, ByVal OTRole As String, ByVal RolesNotWorked As List(Of String))

        ' The loop runs backwards because new pieces are inserted after iSplit, so they are never
        ' revisited as separate splits.
        For iSplit = AllocateRow.Days(DayIndex).PaidSplits.Count - 1 To 0 Step -1
            With AllocateRow.Days(DayIndex)
                'Change role outside roster hours to OT
                If .PaidSplits(iSplit).RoleType = "" OrElse Not RolesNotWorked.Contains(.PaidSplits(iSplit).RoleType) Then
                    Dim NonRosterPaidSplits = GetNonRosteredParts(.PaidSplits(iSplit), RosterSplits)
                    ' Non-rostered parts are handled last to first, so each one still lies inside
                    ' the shrinking split at iSplit. For example, 9:00-17:00 against a roster of
                    ' 10:00-12:00 and 13:00-15:00 gives 9-10 OT, 10-12, 12-13 OT, 13-15 and 15-17
                    ' OT.
                    For i = NonRosterPaidSplits.Count - 1 To 0 Step -1
                        If NonRosterPaidSplits(i).Span.StartTime = .PaidSplits(iSplit).Span.StartTime Then
                            If NonRosterPaidSplits(i).Span.EndTime = .PaidSplits(iSplit).Span.EndTime Then
                                .PaidSplits(iSplit).RoleType = OTRole
                            Else
                                ' The clone is taken before EndTime is cut back, so the remaining
                                ' rostered piece keeps the original end time.
                                Dim NewSplit = Clone(.PaidSplits(iSplit))
                                .PaidSplits(iSplit).Span.EndTime = NonRosterPaidSplits(i).Span.EndTime
                                .PaidSplits(iSplit).RoleType = OTRole
                                NewSplit.Span.StartTime = NonRosterPaidSplits(i).Span.EndTime
                                .PaidSplits.Insert(iSplit + 1, NewSplit)
                            End If
                        ElseIf NonRosterPaidSplits(i).Span.EndTime = .PaidSplits(iSplit).Span.EndTime Then
                            ' The non-rostered tail becomes a new OT split, and the original split
                            ' ends where the tail begins.
                            Dim NewSplit = Clone(.PaidSplits(iSplit))
                            .PaidSplits(iSplit).Span.EndTime = NonRosterPaidSplits(i).Span.StartTime
                            NewSplit.Span.StartTime = NonRosterPaidSplits(i).Span.StartTime
                            NewSplit.RoleType = OTRole
                            .PaidSplits.Insert(iSplit + 1, NewSplit)
                        Else
                            ' A gap in the middle turns one split into three: the original up to
                            ' the gap, an OT piece for the gap, and a copy from the gap's end to
                            ' the original end.
                            Dim NewSplit = Clone(.PaidSplits(iSplit))
                            Dim NewSplitAfterOT = Clone(.PaidSplits(iSplit))

                            .PaidSplits(iSplit).Span.EndTime = NonRosterPaidSplits(i).Span.StartTime

                            NewSplit.Span.StartTime = NonRosterPaidSplits(i).Span.StartTime
                            NewSplit.Span.EndTime = NonRosterPaidSplits(i).Span.EndTime
                            NewSplit.RoleType = OTRole
                            .PaidSplits.Insert(iSplit + 1, NewSplit)

                            NewSplitAfterOT.Span.StartTime = NonRosterPaidSplits(i).Span.EndTime
                            .PaidSplits.Insert(iSplit + 2, NewSplitAfterOT)
                        End If

                    Next
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Returns the pieces of PaidSplit's span that no roster split overlaps. An empty list means
    ''' the split is fully rostered. Only the Span of each returned piece is meaningful, since
    ''' pieces made by splitting are new, blank clPaidSplit objects.
    ''' </summary>
    Private Function GetNonRosteredParts(ByVal PaidSplit As clPaidSplit, ByVal RosterSplits As clRoster.clSplits) As List(Of clPaidSplit)

        Dim NonRosteredParts = New List(Of clPaidSplit)
        NonRosteredParts.Add(Clone(PaidSplit))

        For iRoster = 0 To RosterSplits.Count - 1
            ' Pieces are scanned backwards because a piece may be removed or a new piece inserted
            ' right after it.
            For i = NonRosteredParts.Count - 1 To 0 Step -1
                Dim Overlap = RosterSplits(iRoster).Span.OverlapMinutes(NonRosteredParts(i).Span)
                If Overlap > 0 Then
                    ' There are four cases: a piece fully covered is removed; overlap at the
                    ' piece's front moves its start forward; overlap at its back pulls its end in;
                    ' otherwise the roster span lies inside the piece.
                    If Overlap = NonRosteredParts(i).Span.Minutes Then
                        NonRosteredParts.RemoveAt(i)
                    ElseIf NonRosteredParts(i).Span.StartTime >= RosterSplits(iRoster).Span.StartTime Then
                        NonRosteredParts(i).Span.StartTime += Overlap
                    ElseIf NonRosteredParts(i).Span.EndTime <= RosterSplits(iRoster).Span.EndTime Then
                        NonRosteredParts(i).Span.EndTime -= Overlap
                    Else
                        ' The roster span sits strictly inside the piece, so the piece is cut in
                        ' two. For example, 9:00-17:00 against 10:00-12:00 becomes 9:00-10:00 and
                        ' 12:00-17:00.
                        Dim AddSplit = New clPaidSplit
                        Dim EndOfSplit = NonRosteredParts(i).Span.EndTime
                        NonRosteredParts(i).Span.EndTime = RosterSplits(iRoster).Span.StartTime
                        AddSplit.Span = New clPeriod(RosterSplits(iRoster).Span.EndTime, EndOfSplit)
                        NonRosteredParts.Insert(i + 1, AddSplit)
                    End If
                End If
            Next
        Next

        Return NonRosteredParts

    End Function


    Private Sub PayByRoster(ByVal payUse As clGroups.clPayGroup, ByVal stfUse As clStaff, ByVal DayIndex As Integer, ByVal InsertRoster As clRoster, ByVal AllocateRow As clRow, ByVal Departments As List(Of String), ByVal ExcludeEntriesWithNoClockTimes As Boolean, Optional ClockTimeWeek1 As clClockTimes = Nothing, Optional ClockTimeWeek2 As clClockTimes = Nothing)

        Dim r = InsertRoster.Days(DayIndex).Rows.IndexOf(AllocateRow.StaffCode)
        ' With no roster row, the day keeps the empty paid splits set by the caller.
        If r = -1 Then Exit Sub

        ' Clock times and the exclusion flag are passed through only when prompting, exclusion or
        ' snapping calls for them. In the snap branch the flag is always False, because True is
        ' caught by the branch above it.
        If SiteSettings.PromptForRoleAtClockon OrElse SiteSettings.PromptForDeptAtClockon Then
            InitialiseTimesFromRoster(payUse, stfUse, InsertRoster.Days(DayIndex).Rows(r), DayIndex, AllocateRow, Departments, ExcludeEntriesWithNoClockTimes, ClockTimeWeek1, ClockTimeWeek2)
        ElseIf ExcludeEntriesWithNoClockTimes Then
            InitialiseTimesFromRoster(payUse, stfUse, InsertRoster.Days(DayIndex).Rows(r), DayIndex, AllocateRow, Departments, True, ClockTimeWeek1, ClockTimeWeek2)
        ElseIf GarviDex.Custom.SnapPaidToClockTimes Then
            InitialiseTimesFromRoster(payUse, stfUse, InsertRoster.Days(DayIndex).Rows(r), DayIndex, AllocateRow, Departments, ExcludeEntriesWithNoClockTimes, ClockTimeWeek1, ClockTimeWeek2)
        Else
            InitialiseTimesFromRoster(payUse, stfUse, InsertRoster.Days(DayIndex).Rows(r), DayIndex, AllocateRow, Departments, False, Nothing, Nothing)
        End If
    End Sub

    Private Sub PayByClockTimes(ByVal payUse As clGroups.clPayGroup, ByVal stfUse As clStaff, ByVal DayIndex As Integer, ByVal InsertRoster As clRoster, ByVal AllocateRow As clRow, ByVal FirstDayOfNextClockFile As clClockTimes.clDay, ByVal Departments As List(Of String), ByVal InsertTimes As clClockTimes, ByVal InsertTimesWeek2 As clClockTimes)

        ' r is -1 when the staff member is not rostered on this day.
        Dim r = InsertRoster.Days(DayIndex).Rows.IndexOf(AllocateRow.StaffCode)

        Dim BlankClock As clClockTimes.clEntry

        ' FirstDayOfNextClockFile must not be Nothing, because its Entries are read directly.
        Dim EntryOnNextClockFile = FirstDayOfNextClockFile.Entries.IndexOf(AllocateRow.StaffCode)
        '2.2.5.21: Clone it first as otherwise the same entry may be used for multiple staff members and get pulled out for each day of the clock file
        If EntryOnNextClockFile <> -1 Then
            BlankClock = Clone(FirstDayOfNextClockFile.Entries(EntryOnNextClockFile))
        Else
            BlankClock = Nothing
        End If

        '2.2.3.77
        If r = -1 Then
            '2.2.3.109: Pass through clock times if supplied
            InitialiseTimesFromClockTimes(payUse, stfUse, DayIndex, AllocateRow, Nothing, BlankClock, Departments, InsertTimes, InsertTimesWeek2)
            Exit Sub
        End If

        '2.2.3.0: New Bug fix: cater for last day of week when clock times are processed and the sheet will be redrawn, prevose day clock file for a anchor shift part 2,
        '3 allocated to paid, only the first time part applies to the week
        If InsertRoster.Days(DayIndex).Rows(r) IsNot Nothing Then
            With InsertRoster.Days(DayIndex).Rows(r)
                Dim StfCode As String = InsertRoster.Days(DayIndex).Rows(r).StaffCode
                Dim index1 As Integer = stfUse.IndexOf(StfCode, True)
                Dim GroupOfPerson As String = ""
                ' A staff code not found in stfUse leaves the group as an empty string for the
                ' role lookup.
                If index1 >= 0 Then
                    GroupOfPerson = stfUse(index1).PayGroup
                End If

                For iSplit = 0 To .Splits.Count - 1

                    If .Splits(iSplit).RoleType <> "" Then

                        Dim iRoleInPay = payUse.IndexOfRole(.Splits(iSplit).RoleType, GroupOfPerson)

                        Dim Col As String = .Splits(iSplit).RoleType
                        ' A leave role is paid into the column of its first rule instead of a
                        ' column named after the role.
                        If iRoleInPay >= 0 AndAlso payUse.Roles(iRoleInPay).IsLeave Then   '2.2.3.53
                            Col = payUse.Roles(iRoleInPay).Rules(0).Col
                        End If

                        '1.9.0017: Cater for prior pay periods in the week being adjusted due to useless, but
                        'previously permitted clock in/outs from that period to move the finish time of a shift
                        'paid in that period, into the following pay period.
                        'So the pay for this role has to be paid in that pay period is finished first.
                        Dim iCol = Columns.IndexOf(Col)
                        ' If any rostered role's column flows to the end of the day, the whole day
                        ' is paid by roster and clock times are ignored.
                        If iCol <> -1 AndAlso Columns(iCol).DoesNotFlowToEndOfDay = False Then
                            PayByRoster(payUse, stfUse, DayIndex, InsertRoster, AllocateRow, Departments, False, Nothing, Nothing)
                            Exit Sub
                        End If

                    End If

                Next
            End With
        End If

        '2.2.3.109: Pass through clock times if supplied
        InitialiseTimesFromClockTimes(payUse, stfUse, DayIndex, AllocateRow, InsertRoster.Days(DayIndex).Rows(r), BlankClock, Departments, InsertTimes, InsertTimesWeek2)

    End Sub

    ''' <summary>
    ''' Rounds BreakMins up to a multiple of AutoAdjustMinutes, then drops back one step if the
    ''' excess is within BreakTolerance. With a step of 15 and a tolerance of 5, a 32-minute break
    ''' becomes 45 then 30, since 32-30=2. A 40-minute break stays at 45, since 10 is more than 5.
    ''' AutoAdjustMinutes must be positive, or the loop never ends.
    ''' </summary>
    Private Function ApplyBreakTolerance(ByVal BreakMins As Integer) As Integer

        Dim PaidBreak As Integer = 0
        Do While PaidBreak < BreakMins
            PaidBreak += SiteSettings.AutoAdjustMinutes
        Loop

        ' For an exact multiple the excess equals one full step, so the break drops only if the
        ' tolerance is at least AutoAdjustMinutes.
        If BreakMins - (PaidBreak - SiteSettings.AutoAdjustMinutes) <= SiteSettings.TCP.DefaultPays.BreakTolerance Then
            PaidBreak -= SiteSettings.AutoAdjustMinutes
        End If

        Return PaidBreak

    End Function

    ''' <summary>
    ''' Rounds the minute to the nearest step, then lets the start or end rules move it so that
    ''' little unworked time is paid. The unrounded clock time is passed to those rules.
    ''' </summary>
    Private Function AdjustPayTime(ByVal useTime As clTime, ByVal IsStartTime As Boolean, ByVal IsForBreak As Boolean) As clTime

        Dim PayTime As New clTime(useTime)
        Dim Remainder As Single = PayTime.Minute Mod SiteSettings.AutoAdjustMinutes

        If Remainder <> 0 Then
            ' Floating division is used here, so with a step of 15 a remainder of 7 rounds down:
            ' 8:07 becomes 8:00, and 8:08 becomes 8:15.
            If Remainder < SiteSettings.AutoAdjustMinutes / 2 Then
                PayTime = PayTime - CInt(Remainder)
            Else
                PayTime += CInt(SiteSettings.AutoAdjustMinutes - Remainder)
            End If
        End If

        If IsStartTime Then
            ' PayTime is passed ByRef, so the rules' changes are what this function returns.
            ApplyStartRules(useTime, PayTime, SiteSettings.AutoAdjustMinutes)
        Else
            ApplyEndRules(useTime, PayTime, SiteSettings.AutoAdjustMinutes, IsForBreak)
        End If

        Return PayTime

    End Function

    Private Sub ApplyStartRules(ByVal ClockTime As clTime, ByRef PayFrom As clTime, ByVal AutoAdjustMinutes As Integer)

        ' If the clock-in is more than ClockInTolerance after the rounded start, the start moves
        ' forward in whole steps to the first one not before the clock-in. With a step of 15 and a
        ' tolerance of 3, clocking in at 8:07 rounds to 8:00 and is then pushed to 8:15. Clocking
        ' in at 8:02 stays at 8:00.
        If ClockTime - PayFrom > SiteSettings.TCP.DefaultPays.ClockInTolerance Then
            Do While PayFrom < ClockTime
                PayFrom = PayFrom + AutoAdjustMinutes
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Break ends use BreakTolerance instead of ClockOutTolerance.
    ''' </summary>
    Private Sub ApplyEndRules(ByVal ClockTime As clTime, ByRef PayTo As clTime, ByVal AutoAdjustMinutes As Integer, ByVal IsForBreak As Boolean)

        Dim MinutesOver As Integer = PayTo - ClockTime
        Dim Tolerance As Integer = SiteSettings.TCP.DefaultPays.ClockOutTolerance
        If IsForBreak Then
            Tolerance = SiteSettings.TCP.DefaultPays.BreakTolerance
        End If

        ' If the rounded finish is more than the tolerance after the clock-out, it steps back to
        ' the last step not after the clock-out. With a step of 15 and a tolerance of 5, clocking
        ' out at 16:53 rounds to 17:00 and then drops to 16:45.
        If MinutesOver > Tolerance Then
            Do While PayTo > ClockTime
                PayTo = PayTo - AutoAdjustMinutes
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Plain nearest-step rounding with no tolerance rules. A time already on a step is returned as
    ''' it is.
    ''' </summary>
    Public Function AdjustTime(ByVal ToAdjust As clTime) As clTime

        Dim Remainder As Integer = ToAdjust.Minute Mod SiteSettings.AutoAdjustMinutes

        If Remainder = 0 Then
            Return ToAdjust
        End If

        ' Integer division is used here, so with a step of 15 the threshold is 7 and 8:07 rounds
        ' up to 8:15. AdjustPayTime rounds the same time down.
        If Remainder >= SiteSettings.AutoAdjustMinutes \ 2 Then
            Return (ToAdjust + SiteSettings.AutoAdjustMinutes) - Remainder
        Else
            Return ToAdjust - Remainder
        End If

    End Function

#End Region

End Class
End Namespace
