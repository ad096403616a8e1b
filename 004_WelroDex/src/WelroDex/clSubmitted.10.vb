' Builds a staff member's paid splits for one timesheet day and prices their minute columns.
' Splits come either from clock entries or from roster splits. InitialiseTimesFromClockTimes pairs
' clock-ins with clock-outs and hands each pair to AddClockSplit. InitialiseTimesFromRoster uses
' roster splits, optionally snapped to the day's clock times. Both clear the day's paid splits for
' the given departments and record new ones through AddAPaidSplit; day indexes above 6 read the
' second week's clock data. ProcessSplit then stores a pre-bonus amount in each minute column of a
' paid split, and the shared _comodFiles settings steer department, role, break and overnight
' handling throughout.
Imports <xmlns:ns="BridaTo_Full.xsd">
Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports WelroDex.clGroups
Imports ObsaTo.Core
Imports WelroDex.clRoster


Namespace WelroDex
Partial Public Class clSubmitted

#Region "Sub Processing"

    ''' <summary>
    ''' Fills rawBeforeBonus on each minute column of Split with the column's base rate, loaded by
    ''' the pay-group multiplier, times the column's hours. Nothing happens when useGroup is
    ''' Nothing. A column is matched by position to this object's Columns and then by name to the
    ''' pay group; a position past Columns.Count, or a name the pay group lacks, leaves that
    ''' column's value untouched.
    ''' </summary>
    Private Sub ProcessSplit(StartDate As Date, stfUse As clStaff, usePayGroup As clGroups.clPayGroup, useGroup As clGroups.clGroup, ByRef Split As clSubmitted.clPaidSplit, StaffIndex As Integer, OnDate As Date, IsFirstSplitForDay As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward)
        If useGroup Is Nothing Then Exit Sub
        If Split.AllowanceName <> "" Then
            _comodFiles.SiteSettings.Allowances.IndexOf(Split.AllowanceName)
        End If
        ' The rate date defaults to the worked day and is moved by the first pay level's
        ' ActualRateChange. Only PayLevels(0) is consulted, and with no pay levels OnDate stands.
        Dim DateToUseForPayRates As Date = OnDate
        Dim ActualLevelChange As modEnums.enmActualRateChange
        If _comodFiles.PayLevels.Count > 0 Then
            ActualLevelChange = _comodFiles.PayLevels(0).ActualRateChange
            Select Case ActualLevelChange
                ' Rates are taken as at the period's last day: a fortnightly period starting on
                ' the 1st uses the 14th (StartDate + 13), a weekly one the 7th (StartDate + 6).
                Case modEnums.enmActualRateChange.START_OF_THIS_PAY_PERIOD
                    If _comodFiles.GarviDex.FortnightlyTimesheet = True Then
                        DateToUseForPayRates = StartDate.AddDays(13)
                    Else
                        DateToUseForPayRates = StartDate.AddDays(6)
                    End If
                ' Rates are taken as at the period's first day, StartDate.
                Case modEnums.enmActualRateChange.START_OF_NEXT_PAY_PERIOD
                    DateToUseForPayRates = StartDate
            End Select
        End If
        Dim LastInterval As Integer
        ' The upper bound is inclusive, so three minute columns visit indexes 0 to 2; a count of
        ' zero makes LastInterval -1 and the loop never runs.
        LastInterval = Split.SplitColumnMinutesCount - 1


        For i As Integer = 0 To LastInterval
            Dim Cas As Single = 0.0
            If i < Columns.Count Then
                Dim StartingPoint As Integer = usePayGroup.IndexOfColumn(Columns(i).Name)
                If StartingPoint <> -1 Then
                    ' Base rate for the matched pay column, resolved for this staff member at the
                    ' chosen rate date.
                    Dim SplitAmount As Single = ResolveBaseRate(usePayGroup.Columns(StartingPoint), siteCustomisedAward, stfUse(StaffIndex), DateToUseForPayRates, True)
                    ResolveBaseRate(usePayGroup.Columns(StartingPoint), siteCustomisedAward, stfUse(StaffIndex), DateToUseForPayRates, True)

                    Cas = ResolveMultiplier(usePayGroup.Columns(StartingPoint), siteCustomisedAward)
                    Dim DayMinutes As Single = 0.0
                    ' Converts the column's raw minutes to hours: 90 minutes gives 1.5.
                    DayMinutes = DirectCast(Split.SplitColumnMinutes(i), clTSCol).rawGetMinutes / 60
                    ' Loaded hourly rate times hours, so a loaded rate of 24.00 over 1.5 hours
                    ' stores 36.00. The group's CasLoad and the column's NoCasLoad flag are passed
                    ' on for ResolveLoadedHourlyRate to decide the loading.
                    SplitAmount = ResolveLoadedHourlyRate(SplitAmount, Cas, useGroup.CasLoad, Columns(i).NoCasLoad) * DayMinutes
                    Split.SplitColumnMinutes(i).rawBeforeBonus = SplitAmount

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds one day's paid splits from clock entries, read in order as alternating
    ''' clock-in/clock-out pairs, each pair becoming one AddClockSplit call. When
    ''' BusinessHoursIncludeMidnight holds, a day that opens with a clock-out gets a leading split
    ''' from business-hours start. A day that closes with a clock-in, followed by a clock-out on the
    ''' next day, gets a trailing split to business-hours end.
    ''' </summary>
    Private Sub InitialiseTimesFromClockTimes(payUse As clGroups.clPayGroup, stfUse As clStaff, DayIndex As Integer, ByRef AllocateRow As clSubmitted.clRow, RosterRow As clRoster.clRow, FirstDayOfNextClockFile As clClockTimes.clEntry, Departments As List(Of String), InsertTimes As clClockTimes, InsertTimesWeek2 As clClockTimes)
        Dim DeptUse As String = Global.RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, AllocateRow.StaffCode)
        If _comodFiles.GarviDex.EndOfDayByDepartment = True Then
            ' Departments(0) is read here, so with EndOfDayByDepartment on and no department found
            ' for the staff code, the list must hold at least one entry.
            If DeptUse = "" Then DeptUse = Departments(0)
        Else
            ' With department end-of-day off, the department list is emptied. This makes every
            ' later Departments.Count = 0 test pass, and the empty list is what ClearPaidSplits
            ' receives.
            Departments = New List(Of String)
        End If

        Dim Group As clGroups.clGroup = GetPayGroup(stfUse, AllocateRow.StaffCode, payUse)

        AllocateRow.Days(DayIndex).ClearPaidSplits(Departments)

        Dim ClockEntries As New List(Of clClockTimes.clClock)
        Dim RowDay As clSubmitted.clDay = AllocateRow.Days(DayIndex)
        Dim SearchIn As Integer
        ' Day indexes 0 to 6 read the first week's clock file; higher indexes read the second week
        ' at DayIndex Mod 7, so day 9 reads week-two day 2.
        If DayIndex < 7 Then
            SearchIn = InsertTimes.Days(DayIndex).Entries.IndexOf(AllocateRow.StaffCode)
            If SearchIn <> -1 Then
                With InsertTimes.Days(DayIndex).Entries(SearchIn)
                    For i As Integer = 0 To .ClockTimes.Count - 1
                        ' Given the reset of Departments above, this test admits every clock entry
                        ' in either setting.
                        If _comodFiles.GarviDex.EndOfDayByDepartment = True OrElse Departments.Count = 0 OrElse Departments.Contains(.ClockTimes(i).Department) = True Then
                            ClockEntries.Add(Clone(Of clClockTimes.clClock)(.ClockTimes(i)))
                        End If
                    Next
                End With
            End If
        Else
            SearchIn = InsertTimesWeek2.Days(DayIndex Mod 7).Entries.IndexOf(AllocateRow.StaffCode)
            If SearchIn <> -1 Then
                With InsertTimesWeek2.Days(DayIndex Mod 7).Entries(SearchIn)
                    For i As Integer = 0 To .ClockTimes.Count - 1
                        If _comodFiles.GarviDex.EndOfDayByDepartment = True OrElse Departments.Count = 0 OrElse Departments.Contains(.ClockTimes(i).Department) = True Then
                            ClockEntries.Add(Clone(Of clClockTimes.clClock)(.ClockTimes(i)))
                        End If
                    Next
                End With
            End If
        End If

        ' A staff member outside the selected departments gets no clock entries, so StartAt, EndAt
        ' and MiddleAt all stay 0 and no split is added.
        If _comodFiles.GarviDex.EndOfDayByDepartment = True AndAlso _comodMain.InDepartment(AllocateRow.StaffCode, Departments) = False Then
            ClockEntries = New List(Of clClockTimes.clClock)
        End If

        Dim StartAt As Integer = 0
        Dim EndAt As Integer = 0

        ' A first entry that is a clock-out belongs to a shift begun the previous day, so StartAt
        ' = 1 reserves it for the leading split.
        If ClockEntries.Count > 0 AndAlso BusinessHoursIncludeMidnight(_comodFiles.GarviDex) Then
            If ClockEntries(0).IsClockIn = False Then StartAt = 1
            ' Before the period's last day (index 13 fortnightly, 6 weekly), a trailing clock-in
            ' is closed by looking at the next day's entries; on the last day the first entry of
            ' the following clock file is checked instead.
            If DayIndex < IIf(_comodFiles.GarviDex.FortnightlyTimesheet = True, 13, 6) Then
                If ClockEntries(ClockEntries.Count - 1).IsClockIn Then
                    ' The next day may cross into week two: DayIndex 6 looks at week-two day 0.
                    If DayIndex + 1 < 7 Then
                        Dim SearchNext As Integer = InsertTimes.Days(DayIndex + 1).Entries.IndexOf(AllocateRow.StaffCode)
                        If SearchNext <> -1 Then
                            With InsertTimes.Days(DayIndex + 1).Entries(SearchNext)
                                For i As Integer = 0 To .ClockTimes.Count - 1
                                    ' Only the next day's first entry in a matching department
                                    ' counts. A clock-in there means the shift did not run past
                                    ' midnight, while a clock-out sets EndAt = 1.
                                    If Departments.Count = 0 OrElse Departments.Contains(.ClockTimes(i).Department) = True Then
                                        If .ClockTimes(i).IsClockIn Then Exit For
                                        EndAt = 1
                                        Exit For
                                    End If
                                Next
                            End With
                        End If
                    Else
                        Dim SearchNext As Integer = InsertTimesWeek2.Days((DayIndex + 1) Mod 7).Entries.IndexOf(AllocateRow.StaffCode)
                        If SearchNext <> -1 Then
                            With InsertTimesWeek2.Days((DayIndex + 1) Mod 7).Entries(SearchNext)
                                For i As Integer = 0 To .ClockTimes.Count - 1
                                    If Departments.Count = 0 OrElse Departments.Contains(.ClockTimes(i).Department) = True Then
                                        If .ClockTimes(i).IsClockIn Then Exit For
                                        EndAt = 1
                                        Exit For
                                    End If
                                Next
                            End With
                        End If
                    End If
                End If
            ElseIf FirstDayOfNextClockFile IsNot Nothing Then
                If FirstDayOfNextClockFile.ClockTimes.Count > 0 Then
                    If FirstDayOfNextClockFile.ClockTimes(0).IsClockIn = False Then
                        EndAt = 1
                    End If
                End If
            End If
        End If

        ' Number of pair slots, counting the leading and trailing half-pairs. Entries out 02:00,
        ' in 09:00, out 17:00, in 22:00 with StartAt = 1 and EndAt = 1 give (4 + 1 + 1) \ 2 = 3.
        ' An unmatched final clock-in is dropped when EndAt is 0: entries in, out, in give 1.
        Dim MiddleAt As Integer = (ClockEntries.Count + StartAt + EndAt) \ 2


        ' Leading split from business-hours start to the first entry, a clock-out. The second
        ' entry is passed as the next start so the break rules in AddClockSplit can apply.
        If StartAt = 1 Then

            Dim StTime As New clTime(_comodFiles.GarviDex.BusinessHours.Span.StartTime)
            Dim FnTime As clTime = Nothing

            If ClockEntries.Count > 0 Then
                FnTime = ClockEntries(0).Time
            End If

            Dim SecondFnTime As clTime = Nothing
            If ClockEntries.Count > 1 Then
                SecondFnTime = ClockEntries(1).Time
            End If

            Dim Dept As String = ""
            If ClockEntries.Count > 0 Then
                Dept = ClockEntries(0).Department
            End If

            Dim Role As String = ""
            If _comodFiles.SiteSettings.PromptForRoleAtClockon Then
                ' The role is read from the entry at index StartAt, the second entry, not from the
                ' clock-out that ends this split.
                If StartAt < ClockEntries.Count Then Role = ClockEntries(StartAt).ClockedIntoRole
            End If

            AddClockSplit(payUse, 0, DeptUse, Dept, RosterRow, Nothing, StTime, FnTime, SecondFnTime, AllocateRow, DayIndex, Group, Role)
        End If

        ' Full pairs, with the clock-in for pair i at index i * 2 - StartAt. In the example above
        ' i runs from 1 to 1 and pairs index 1 (09:00) with index 2 (17:00), passing index 0 as
        ' the previous end and index 3 as the next start. Without StartAt, entries in 09:00, out
        ' 12:00, in 13:00, out 17:00 give pairs at indexes 0-1 and 2-3.
        For i As Integer = StartAt To MiddleAt - 1 - EndAt
            Dim StartAtTimeIndex As Integer = i * 2 - StartAt
            Dim FirstTime As clTime = Nothing
            If StartAtTimeIndex > 0 Then FirstTime = ClockEntries(StartAtTimeIndex - 1).Time

            Dim StartTime As clTime = Nothing
            If StartAtTimeIndex < ClockEntries.Count Then StartTime = ClockEntries(StartAtTimeIndex).Time

            Dim EndTime As clTime = Nothing
            If StartAtTimeIndex + 1 < ClockEntries.Count Then EndTime = ClockEntries(StartAtTimeIndex + 1).Time

            Dim LastTime As clTime = Nothing
            If StartAtTimeIndex + 2 < ClockEntries.Count Then LastTime = ClockEntries(StartAtTimeIndex + 2).Time

            Dim DeptStr As String = ""
            If StartAtTimeIndex < ClockEntries.Count Then DeptStr = ClockEntries(StartAtTimeIndex).Department

            Dim Role As String = ""
            If _comodFiles.SiteSettings.PromptForRoleAtClockon = True AndAlso StartAtTimeIndex < ClockEntries.Count Then
                Role = ClockEntries(StartAtTimeIndex).ClockedIntoRole
            End If

            AddClockSplit(payUse, i, DeptUse, DeptStr, RosterRow, FirstTime, StartTime, EndTime, LastTime, AllocateRow, DayIndex, Group, Role)
        Next

        ' Trailing split from the last entry, a clock-in, to business-hours end, numbered
        ' MiddleAt. In the example it runs from 22:00 to business-hours end as split 3.
        If EndAt = 1 Then
            Dim EndTimeRef As Integer = ClockEntries.Count - 1

            Dim FirstTime As clTime = Nothing
            If EndTimeRef > 0 Then FirstTime = ClockEntries(EndTimeRef - 1).Time

            Dim StartTime As clTime = Nothing
            If EndTimeRef < ClockEntries.Count Then StartTime = ClockEntries(EndTimeRef).Time

            Dim EndTime As New clTime(_comodFiles.GarviDex.BusinessHours.Span.EndTime)

            Dim Dept As String = ClockEntries(EndTimeRef).Department

            Dim Role As String = ""

            If _comodFiles.SiteSettings.PromptForRoleAtClockon = True AndAlso EndTimeRef < ClockEntries.Count Then
                Role = ClockEntries(EndTimeRef).ClockedIntoRole
            End If


            AddClockSplit(payUse, MiddleAt, DeptUse, Dept, RosterRow, FirstTime, StartTime, EndTime, Nothing, AllocateRow, DayIndex, Group, Role)
        End If

    End Sub
    ''' <summary>
    ''' Resolves department, role or allowance, and paid start and end, for one clocked pair, then
    ''' records it through AddAPaidSplit. EndLast and StartNext are the neighbouring clock-out and
    ''' clock-in. Either may be Nothing at the day's edges, and then the matching break rule is
    ''' skipped.
    ''' </summary>
    Private Sub AddClockSplit(payUse As clGroups.clPayGroup, SplitNo As Integer, DefaultDept As String, ClockDept As String, RosterRow As clRoster.clRow, EndLast As clTime, StartThis As clTime, EndThis As clTime, StartNext As clTime, ByRef AllocateRow As clSubmitted.clRow, DayIndex As Integer, grpPay As clGroups.clGroup, Optional ClockedInRole As String = "")

        ' No optional allowances are attached to clock-based splits; this stays Nothing.
        Dim OptAlls As List(Of ObsaTo.Core.OptAllowance.Input) = Nothing

        Dim DeptUse As String
        ' Clock-supplied department and role are used only when the site prompts for them at
        ' clock-on; otherwise they start blank and come from the roster below.
        If _comodFiles.SiteSettings.PromptForDeptAtClockon = False Then
            DeptUse = ""
        Else
            DeptUse = ClockDept
        End If

        Dim RoleUse As String
        If _comodFiles.SiteSettings.PromptForRoleAtClockon = True Then
            RoleUse = ClockedInRole
        Else
            RoleUse = ""
        End If

        ' Blank values fall back to a roster split. No roster splits gives the default department
        ' and leaves the role blank, and a single split is used for every pair. A SplitNo past the
        ' roster's last split reuses that last split, so with two roster splits SplitNo 3 takes
        ' Splits(1).
        If RosterRow Is Nothing OrElse RosterRow.Splits.Count = 0 Then
            If DeptUse = "" Then DeptUse = DefaultDept
        ElseIf RosterRow.Splits.Count = 1 Then
            If DeptUse = "" Then DeptUse = RosterRow.Splits(0).Department
            If RoleUse = "" Then RoleUse = RosterRow.Splits(0).RoleType
        ElseIf SplitNo >= RosterRow.Splits.Count Then
            If DeptUse = "" Then DeptUse = RosterRow.Splits(RosterRow.Splits.Count - 1).Department
            If RoleUse = "" Then RoleUse = RosterRow.Splits(RosterRow.Splits.Count - 1).RoleType
        Else
            If DeptUse = "" Then DeptUse = RosterRow.Splits(SplitNo).Department
            If RoleUse = "" Then RoleUse = RosterRow.Splits(SplitNo).RoleType
        End If

        ' Both ends go through AdjustPayTime first; the break rules below may replace them.
        Dim StartTimeUse As clTime = AdjustPayTime(StartThis, True, False)
        Dim EndTimeUse As clTime = AdjustPayTime(EndThis, False, False)

        ' If the gap to the next clock-in is within the split break differential, the end is
        ' adjusted with the break flag set instead. When break tolerance is off it is left as the
        ' raw clock time.
        If StartNext IsNot Nothing AndAlso StartNext - EndThis <= GetSplitBreakDifferential(_comodFiles.GarviDex) Then
            If _comodFiles.SiteSettings.TCP.DefaultPays.UseBreakTolerance Then
                EndTimeUse = AdjustPayTime(EndThis, False, True)
            Else
                EndTimeUse = EndThis
            End If
        End If

        If EndLast IsNot Nothing Then
            Dim AdjustedEndLast As clTime = AdjustPayTime(EndLast, False, True)
            ' clTime subtraction gives minutes, so clock-out 12:00 and clock-in 12:20 give 20.
            ' With a differential of 30, pay then starts at the adjusted 12:00 plus
            ' ApplyBreakTolerance(20).
            Dim BreakMinutes As Integer = StartThis - EndLast
            If BreakMinutes <= GetSplitBreakDifferential(_comodFiles.GarviDex) Then
                If _comodFiles.SiteSettings.TCP.DefaultPays.UseBreakTolerance Then
                    StartTimeUse = AdjustedEndLast + ApplyBreakTolerance(BreakMinutes)
                Else
                    StartTimeUse = StartThis
                End If
            End If
        End If

        Dim PayGroup As String = ""
        If grpPay IsNot Nothing Then
            PayGroup = grpPay.Name
        End If

        Dim AllowanceStr As String = ""
        ' A role not defined for this pay group is not paid as a role. If an allowance of that
        ' name exists it is carried as the allowance, and either way the role is cleared. When
        ' roles are prompted at clock-on, the clocked-in role is then checked against the
        ' allowances and, if found, becomes the allowance.
        If RoleUse <> "" AndAlso payUse.IndexOfRole(RoleUse, PayGroup) = -1 Then
            If _comodFiles.SiteSettings.Allowances.IndexOf(RoleUse) <> -1 Then
                AllowanceStr = RoleUse
            End If
            RoleUse = ""
            If _comodFiles.SiteSettings.PromptForRoleAtClockon Then
                If _comodFiles.SiteSettings.Allowances.IndexOf(ClockedInRole) <> -1 Then
                    AllowanceStr = ClockedInRole
                End If
            End If
        End If

        AddAPaidSplit(AllocateRow.Days(DayIndex), DeptUse, RoleUse, grpPay, AllocateRow.StaffCode, AllocateRow.Days(DayIndex).PaidSplits, StartTimeUse, EndTimeUse, AllowanceStr, OptAlls)
    End Sub

    ''' <summary>
    ''' Rebuilds one day's paid splits from the roster row's splits, keeping those in Departments,
    ''' or all of them when the list is empty. Clock data is read only when roles are prompted,
    ''' entries without clock times are excluded, or paid times snap to clock times. When it is
    ''' read, the day's first clock-in and last entry bound the snapped times.
    ''' </summary>
    Private Sub InitialiseTimesFromRoster(payUse As clGroups.clPayGroup, stfUse As clStaff, rowUse As clRoster.clRow, DayIndex As Integer, ByRef AllocateRow As clSubmitted.clRow, Departments As List(Of String), ExcludeEntriesWithNoClockTimes As Boolean, Optional ClockTime1 As clClockTimes = Nothing, Optional ClockTime2 As clClockTimes = Nothing)
        ' An empty roster row returns before the day's paid splits are cleared, leaving them as
        ' they were.
        If rowUse.Splits.Count = 0 Then Exit Sub

        Dim AllDay As clSubmitted.clDay = AllocateRow.Days(DayIndex)

        Dim HasClockTimes As Boolean = False

        Dim UseStartTimeClock As clClockTimes.clClock = Nothing
        Dim UseEndTimeClock As clClockTimes.clClock = Nothing


        If _comodFiles.SiteSettings.PromptForRoleAtClockon = True OrElse _
                ExcludeEntriesWithNoClockTimes = True OrElse _comodFiles.GarviDex.Custom.SnapPaidToClockTimes = True Then
            ' Week one uses DayIndex directly; later days read ClockTime2 at DayIndex - 7. A
            ' missing clock file or staff entry leaves HasClockTimes False.
            If DayIndex <= 6 Then
                If ClockTime1 IsNot Nothing Then
                    Dim Ent As Integer = ClockTime1.Days(DayIndex).Entries.IndexOf(rowUse.StaffCode)
                    If Ent >= 0 Then
                        HasClockTimes = ClockTime1.Days(DayIndex).Entries(Ent).ClockTimes.Count > 0
                        If HasClockTimes Then
                            UseEndTimeClock = ClockTime1.Days(DayIndex).Entries(Ent).ClockTimes(ClockTime1.Days(DayIndex).Entries(Ent).ClockTimes.Count - 1)
                            ' The start reference is the day's first clock-in, and with none it
                            ' stays on the first entry whatever its direction. The end reference
                            ' is the last entry.
                            UseStartTimeClock = ClockTime1.Days(DayIndex).Entries(Ent).ClockTimes(0)
                            For i As Integer = 0 To ClockTime1.Days(DayIndex).Entries(Ent).ClockTimes.Count - 1
                                If ClockTime1.Days(DayIndex).Entries(Ent).ClockTimes(i).IsClockIn = True Then
                                    UseStartTimeClock = ClockTime1.Days(DayIndex).Entries(Ent).ClockTimes(i)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Else
                If ClockTime2 IsNot Nothing Then
                    Dim Ent As Integer = ClockTime2.Days(DayIndex - 7).Entries.IndexOf(rowUse.StaffCode)
                    If Ent >= 0 Then
                        HasClockTimes = ClockTime2.Days(DayIndex - 7).Entries(Ent).ClockTimes.Count > 0

                        If HasClockTimes Then
                            Dim i2 = DayIndex - 7
                            UseEndTimeClock = ClockTime2.Days(i2).Entries(Ent).ClockTimes(ClockTime2.Days(i2).Entries(Ent).ClockTimes.Count - 1)
                            UseStartTimeClock = ClockTime2.Days(i2).Entries(Ent).ClockTimes(0)
                            For i As Integer = 0 To ClockTime2.Days(i2).Entries(Ent).ClockTimes.Count - 1
                                If ClockTime2.Days(i2).Entries(Ent).ClockTimes(i).IsClockIn = True Then
                                    UseStartTimeClock = ClockTime2.Days(i2).Entries(Ent).ClockTimes(i)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If

        Dim Group As clGroups.clGroup = GetPayGroup(stfUse, rowUse.StaffCode, payUse)

        AllDay.ClearPaidSplits(Departments)

        Dim PrevDept As String = ""
        PrevDept = rowUse.Splits(0).Department

        ' With no pay group resolved, the day is left cleared and nothing is added.
        If Group IsNot Nothing Then
            For i As Integer = 0 To rowUse.Splits.Count - 1
                Dim splUse As clRoster.clSplit = rowUse.Splits(i)
                If Departments.Count = 0 OrElse Departments.Contains(splUse.Department) Then
                    ' A change of department resolves the pay group again for the same staff and
                    ' pay data.
                    If splUse.Department <> PrevDept Then
                        Group = GetPayGroup(stfUse, rowUse.StaffCode, payUse)
                        PrevDept = splUse.Department
                    End If

                    Dim RoleUse As String = splUse.RoleType

                    Dim AllowanceStr As String = ""
                    ' The role is looked up before it may be cleared, so IndexOfUse also drives
                    ' the leave test below.
                    Dim IndexOfUse As Integer = payUse.IndexOfRole(rowUse.Splits(i).RoleType, Group.Name)

                    If RoleUse <> "" AndAlso IndexOfUse = -1 Then
                        If _comodFiles.SiteSettings.Allowances.IndexOf(RoleUse) <> -1 Then
                            AllowanceStr = RoleUse
                        End If
                        RoleUse = ""
                    End If

                    ' With exclusion on, a split is kept only if its role is a leave role or the
                    ' staff member has clock times that day, so leave is paid without clocking.
                    If ExcludeEntriesWithNoClockTimes = False OrElse ( _
                            (IndexOfUse <> -1 AndAlso payUse.Roles(IndexOfUse).IsLeave = True) OrElse _
                            HasClockTimes = True) Then
                        Dim StartTimeUse As clTime
                        Dim EndTimeUse As clTime
                        If _comodFiles.GarviDex.Custom.SnapPaidToClockTimes = True Then
                            ' Last roster split: when the day ends on a clock-out, the split's end
                            ' moves to that clock-out. A later split that would then start after
                            ' the clock-out has its start pulled back to the previous split's end.
                            ' Splits 09:00-12:00 and 14:00-17:00 with clock-out 13:00 make the
                            ' second one 12:00-13:00, and a start before the first clock-in is
                            ' pushed up to it.
                            If i = rowUse.Splits.Count - 1 Then
                                If HasClockTimes = True AndAlso UseEndTimeClock IsNot Nothing AndAlso UseEndTimeClock.IsClockIn = False Then
                                    Dim SplitEndMins As Integer = splUse.Span.EndTime.MinutesSinceMidnight
                                    If UseEndTimeClock.IsClockIn = False Then
                                        Dim EndSpan As clTime = splUse.Span.EndTime
                                        Dim StartTime As clTime = splUse.Span.StartTime
                                        If i > 0 Then
                                            If StartTime.MinutesSinceMidnight > UseEndTimeClock.Time.MinutesSinceMidnight Then
                                                Dim NextSplit As clRoster.clSplit = rowUse.Splits(i - 1)
                                                splUse.Span.StartTime = Clone(Of clTime)(NextSplit.Span.EndTime)
                                            End If
                                        End If
                                        splUse.Span.EndTime = Clone(Of clTime)(UseEndTimeClock.Time)
                                    End If
                                    If i > 0 AndAlso UseStartTimeClock.IsClockIn = True Then
                                        If splUse.Span.StartTime < UseStartTimeClock.Time Then
                                            splUse.Span.StartTime = Clone(Of clTime)(UseStartTimeClock.Time)
                                        End If
                                    End If
                                    Dim SplitEndNewMins As Integer = splUse.Span.EndTime.MinutesSinceMidnight
                                End If
                            End If

                            ' First roster split: a start earlier than the first clock-in moves to
                            ' it, and an end later than the last clock-out moves to it; a single
                            ' roster split passes through both blocks. If the moved start passes
                            ' the end, the end is set equal, so 08:00-09:00 with clock-in 10:00
                            ' becomes 10:00-10:00.
                            If i = 0 Then
                                If HasClockTimes = True AndAlso UseStartTimeClock IsNot Nothing AndAlso UseStartTimeClock.IsClockIn = True Then
                                    Dim SplitStartMins As Integer = splUse.Span.StartTime.MinutesSinceMidnight
                                    If UseStartTimeClock.IsClockIn = True AndAlso splUse.Span.StartTime.MinutesSinceMidnight < UseStartTimeClock.Time.MinutesSinceMidnight Then
                                        Dim EndSpan As clTime = splUse.Span.EndTime
                                        Dim StartSpan As clTime = splUse.Span.StartTime
                                        splUse.Span.StartTime = Clone(Of clTime)(UseStartTimeClock.Time)
                                        If splUse.Span.StartTime.MinutesSinceMidnight > splUse.Span.EndTime.MinutesSinceMidnight Then
                                            splUse.Span.EndTime = splUse.Span.StartTime
                                        End If
                                    End If
                                    If UseEndTimeClock.IsClockIn = False AndAlso splUse.Span.EndTime > UseEndTimeClock.Time Then
                                        splUse.Span.EndTime = Clone(Of clTime)(UseEndTimeClock.Time)
                                    End If
                                End If
                            End If
                        End If
                        StartTimeUse = splUse.Span.StartTime
                        EndTimeUse = splUse.Span.EndTime
                        ' Only spans that do not run backwards are added, and a zero-length span
                        ' passes.
                        If StartTimeUse <= EndTimeUse Then
                            AddAPaidSplit(AllDay, splUse.Department, RoleUse, Group, rowUse.StaffCode, AllDay.PaidSplits, splUse.Span.StartTime, splUse.Span.EndTime, AllowanceStr, splUse.OptAllow)
                        End If
                    End If
                End If
            Next
        End If

    End Sub

#End Region

End Class
End Namespace
