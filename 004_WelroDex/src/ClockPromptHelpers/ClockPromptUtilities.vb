' Decides, when a staff member clocks, whether the action is a clock on or a clock off and which
' business day it belongs to, then records it and shows any pending surveys.
' CheckForClocksAndSurveys drives the flow: it gets the previous day's end and the next day's
' start from EndDTRH and BeginDTRH, and asks IsWithinClockWindow whether the person is on the
' clock. It then prompts for role, department and optional allowances and hands the result to
' PopulateDTRH. IsWithinClockWindow reads the last clock from today's or yesterday's synced clock
' times, which GetClockDay and LoadDayClockTimes load into the module fields SrcClockTimes and
' LastDayClockTimes. Those fields are refreshed only when Clocked is True, so a call with Clocked
' False reuses whatever the last refreshing call loaded.
Imports WelroDex
Imports WelroDex.Surveys
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace ClockPromptHelpers
Module ClockPromptUtilities

    Private LastCheckDate, LastClockOffTime, SpanStartDate, SpanTodayEndDate As Date
    ''' <summary>
    ''' Today's and yesterday's clock days, shared between calls. They start as Nothing, so the
    ''' first call into GetLastDateAttendedAndClockedOn must pass Clocked True before the entry
    ''' lookups can read them.
    ''' </summary>
    Private SrcClockTimes As clClockTimes.clDay
    Private LastDayClockTimes As clClockTimes.clDay
    Public LastRoster As ObsaTo.Core.Roster = Nothing

    ''' <summary>
    ''' The return value is True only when the latest clock inside the window is a clock in.
    ''' HasClockedOn is True whenever a clock exists and the window has not expired, in either
    ''' direction. So a recent clock out gives HasClockedOn True with a result of False.
    ''' </summary>
    Public Function IsWithinClockWindow(ByVal Clocked As Boolean, ByVal LocationID As String, ByVal NowDate As DateTime, Optional ByRef HasClockedOn As Boolean = False, Optional ByRef LocTime As clTime = Nothing, Optional ByRef outLastClockDate As Date = Nothing) As Boolean
        Dim NoClockOff, OnClock As Boolean
        Dim StartDate As Date

        OnClock = False
        NoClockOff = False
        ' Fills OnClock with the direction of the latest clock and NoClockOff when neither day has
        ' a clock. It also returns that clock's date and time, which is copied to
        ' outLastClockDate.
        StartDate = GetLastDateAttendedAndClockedOn(Clocked, LocationID, NowDate, OnClock, NoClockOff, outLastClockDate)
        LocTime = New clTime(StartDate.Hour, StartDate.Minute)
        ' A last clock earlier than the business-day start time is pushed one day forward before
        ' the expiry check. With a 06:00 start, a clock at 02:00 on the 4th is tested as 02:00 on
        ' the 5th.
        If LocTime < New clTime(_comodFiles.GarviDex.BusinessHours.Span.StartTime) Then
            StartDate = StartDate.AddDays(1)
        End If

        ' No clock today or yesterday counts as not clocked on, whatever the window says.
        If NoClockOff Then
            HasClockedOn = False
            Return False
        End If

        ' The window is AssumeClockOffAfterHours, or 14 hours when that setting is 0. For a clock
        ' in at 08:00 with the setting 0, the window ends at 22:00, so a check at 23:00 treats the
        ' person as off the clock.
        If StartDate <= NowDate AndAlso StartDate.AddHours(CDbl(IIf(_comodFiles.GarviDex.AssumeClockOffAfterHours = 0, 14, _comodFiles.GarviDex.AssumeClockOffAfterHours))) < NowDate Then
            HasClockedOn = False
            Return False
        End If

        If OnClock Then
            HasClockedOn = True
            Return True
        End If

        HasClockedOn = True
        Return False
    End Function

    ''' <summary>
    ''' Finds the latest clock for the given key, trying today first and then yesterday, and reports
    ''' its direction through HasClockedOn. When neither day has one, it sets NoClockOff and returns
    ''' a time that lies outside the expiry window.
    ''' </summary>
    Private Function GetLastDateAttendedAndClockedOn(ByVal Clocked As Boolean, ByVal LocationAbbrev As String, ByVal NowDate As DateTime, ByRef HasClockedOn As Boolean, ByRef NoClockOff As Boolean, ByRef LastClockDate As Date) As Date
        Dim EntryIndex As Integer
        Dim HasClocked As Boolean
        Dim LastDayClock, SrcClock As clClockTimes.clClock

        NoClockOff = False
        If Clocked Then
            HasClocked = False
            ' Clocks are limited to this station only when locations are in use, the clocking
            ' method is not All and NoInterSiteClocks is set.
            If _comodFiles.UserSettings.Clock.UseLocations Then
                If _comodFiles.LocOpts.Time.ClockingMethod <> PANNameSpace.cPANLocFile.TimeModes.eClockingMethod.All Then
                    HasClocked = _comodFiles.UserSettings.Clock.NoInterSiteClocks
                End If
            End If
            SrcClockTimes = GetClockDay(_comodMain.GetDayIndex(NowDate), NowDate, HasClocked)
            ' Yesterday is loaded only when business hours pass midnight. Otherwise an empty day
            ' stands in, so only today's clocks can match.
            If _comodFiles.GarviDex.BusinessHours.Span.EndTime <= New clTime(24, 0) AndAlso Not _comodMain.BusinessHoursIncludeMidnight(_comodFiles.GarviDex) Then
                LastDayClockTimes = New clClockTimes.clDay
            Else
                LastDayClockTimes = GetClockDay(_comodMain.GetDayIndex(NowDate.AddDays(-1)), NowDate.AddDays(-1), HasClocked)
            End If
        End If

        ' The entry is looked up by the same string key that LoadDayClockTimes uses when it groups
        ' clocks by staff id. The last clock in the entry's list decides the direction.
        EntryIndex = SrcClockTimes.Entries.IndexOf(LocationAbbrev)
        If EntryIndex <> -1 AndAlso SrcClockTimes.Entries(EntryIndex).ClockTimes.Count <> 0 Then
            SrcClock = SrcClockTimes.Entries(EntryIndex).ClockTimes(SrcClockTimes.Entries(EntryIndex).ClockTimes.Count - 1)
            HasClockedOn = SrcClock.IsClockIn
            ' The date is built as text: NowDate formatted with a string-table format, a
            ' string-table separator and the clock's time, then parsed back with CDate. Both texts
            ' must therefore form a date that CDate can read.
            LastClockDate = CDate(Format(NowDate, StringTable.StringTable.GetMessageText(237358)) & StringTable.StringTable.GetMessageText(4832) & SrcClock.Time.ToString(False, False))
            Return LastClockDate
        End If

        ' Reached only when today has no clock for this key. The same text-building step is used,
        ' with the previous day's date.
        EntryIndex = LastDayClockTimes.Entries.IndexOf(LocationAbbrev)
        If EntryIndex <> -1 AndAlso LastDayClockTimes.Entries(EntryIndex).ClockTimes.Count <> 0 Then
            LastDayClock = LastDayClockTimes.Entries(EntryIndex).ClockTimes(LastDayClockTimes.Entries(EntryIndex).ClockTimes.Count - 1)
            HasClockedOn = LastDayClock.IsClockIn
            LastClockDate = CDate(Format(NowDate.AddDays(-1), StringTable.StringTable.GetMessageText(237358)) & StringTable.StringTable.GetMessageText(4832) & LastDayClock.Time.ToString(False, False))
            Return LastClockDate
        End If

        NoClockOff = True
        HasClockedOn = False
        ' Places the result one hour beyond the expiry window. With the setting at 0 it is NowDate
        ' minus 15 hours (-14 - 1).
        LastClockDate = NowDate.AddHours(CDbl(-IIf(_comodFiles.GarviDex.AssumeClockOffAfterHours = 0, 14, _comodFiles.GarviDex.AssumeClockOffAfterHours) - 1))
        Return LastClockDate
    End Function

    ''' <summary>
    ''' Loads one day of synced clock times into a fresh clClockTimes and returns just that day.
    ''' LocalOnly limits the result to clocks made at this station.
    ''' </summary>
    Private Function GetClockDay(ByVal DayIndex As Integer, ByVal ClockDate As DateTime, ByVal LocalOnly As Boolean) As clClockTimes.clDay
        Dim AllClocks As clClockTimes
        Dim ShowLocNames As Boolean

        AllClocks = New clClockTimes
        If LocalOnly Then
            LoadDayClockTimes(DayIndex, ClockDate, AllClocks, ClockSync.ClockSyncHelpers.SyncedClockTimes, False)
            ' The loops run backwards so that RemoveAt does not shift the indexes that are still
            ' to be visited.
            For EntryIdx As Integer = AllClocks.Days(DayIndex).Entries.Count - 1 To 0 Step -1
                With AllClocks.Days(DayIndex).Entries(EntryIdx)
                    For ClockIdx As Integer = .ClockTimes.Count - 1 To 0 Step -1
                        ' Keeps only clocks whose LocID equals App.RosterHelpers.ItemCount, the
                        ' same value PopulateDTRH stamps on each new clock.
                        If .ClockTimes(ClockIdx).LocID <> App.RosterHelpers.ItemCount Then
                            .ClockTimes.RemoveAt(ClockIdx)
                        End If
                    Next
                End With
            Next
        Else
            ' Location names are filled in only for the unfiltered load, and only when locations
            ' and their abbreviations are both switched on.
            ShowLocNames = _comodFiles.UserSettings.Clock.UseLocations AndAlso _comodFiles.UserSettings.Clock.ShowLocAbbrev
            LoadDayClockTimes(DayIndex, ClockDate, AllClocks, ClockSync.ClockSyncHelpers.SyncedClockTimes, ShowLocNames)
        End If

        Return AllClocks.Days(DayIndex)
    End Function

    ''' <summary>
    ''' Collects every synced day whose date matches ClockDate into slot DayIndex of a temporary
    ''' clClockTimes, one entry per staff id. It then merges that temporary set into AllClocks.
    ''' </summary>
    Private Sub LoadDayClockTimes(ByVal DayIndex As Integer, ByVal ClockDate As DateTime, ByRef AllClocks As clClockTimes, ByVal SrcTimes As ObsaTo.Core.ClockTimes, ByVal ShowLocNames As Boolean)
        Dim DayClocks As clClockTimes
        Dim DayDate As Date
        Dim EntryIndex As Integer
        Dim NewEntry As clClockTimes.clEntry

        DayClocks = New clClockTimes
        For DayIdx As Integer = 0 To SrcTimes.Days.Count - 1
            DayDate = SrcTimes.Days.Keys(DayIdx)
            ' Only the date part is compared, so several source keys that fall on the same
            ' calendar day all feed the same slot.
            If DayDate.Date = ClockDate.Date Then
                With SrcTimes.Days(DayDate)
                    For EntryIdx As Integer = 0 To .Entries.Count - 1
                        With .Entries(EntryIdx)
                            ' Entries are keyed by the staff id as a string. A staff id already
                            ' seen from an earlier matching key has its times appended rather than
                            ' getting a second entry.
                            EntryIndex = DayClocks.Days(DayIndex).Entries.IndexOf(CStr(.StaffId))
                            If EntryIndex = -1 Then
                                NewEntry = New clClockTimes.clEntry
                                NewEntry.StaffCode = CStr(.StaffId)
                                For TimeIdx As Integer = 0 To .Times.Count - 1
                                    ' Each synced time is converted to a roster clock against
                                    ' ClockDate, not the source day key.
                                    NewEntry.ClockTimes.Add(ClockTimeMapping.ClockMapper.ToRosterClock(SrcTimes.Days(DayDate).Entries(EntryIdx).Times(TimeIdx), ClockDate))
                                Next
                                DayClocks.Days(DayIndex).Entries.Add(NewEntry)
                            Else
                                For TimeIdx As Integer = 0 To .Times.Count - 1
                                    DayClocks.Days(DayIndex).Entries(EntryIndex).ClockTimes.Add(ClockTimeMapping.ClockMapper.ToRosterClock(SrcTimes.Days(DayDate).Entries(EntryIdx).Times(TimeIdx), ClockDate))
                                Next
                            End If
                        End With
                    Next
                End With
            End If
        Next

        ' For each clock, the first location whose ID equals the clock's LocID supplies its
        ' Department. A clock with no matching location keeps its Department.
        If ShowLocNames Then
            For EntryIdx As Integer = 0 To DayClocks.Days(DayIndex).Entries.Count - 1
                For ClockIdx As Integer = 0 To DayClocks.Days(DayIndex).Entries(EntryIdx).ClockTimes.Count - 1
                    With DayClocks.Days(DayIndex).Entries(EntryIdx).ClockTimes(ClockIdx)
                        For LocIdx As Integer = 0 To _comodMain.gLocations.Count - 1
                            If _comodMain.gLocations(LocIdx).ID = .LocID Then
                                .Department = _comodMain.gLocations(LocIdx).Name
                                Exit For
                            End If
                        Next
                    End With
                Next
            Next
        End If

        ' The merge is done through AllClocks, so callers read the result from
        ' AllClocks.Days(DayIndex).
        AllClocks.MergeClockTimes(_comodFiles.GarviDex, DayClocks)
    End Sub

    ''' <summary>
    ''' Compares the latest clock with the current time in either direction. A clock at 09:59
    ''' checked at 10:01 gives -2 minutes, which counts. When no clock exists, the last clock date
    ''' is 15 or more hours back, so the answer is False.
    ''' </summary>
    Public Function IsClockWithinTwoMinutes(ByVal StaffCode As String) As Boolean
        Dim NowDate, LastClockDate As Date
        Dim Diff As TimeSpan

        NowDate = Now
        ' The literal False and Nothing satisfy the ByRef parameters, and their outputs are
        ' discarded. Only LastClockDate is read back.
        IsWithinClockWindow(True, StaffCode, NowDate, False, Nothing, LastClockDate)
        Diff = LastClockDate - NowDate
        Return Math.Abs(Diff.TotalMinutes) <= 2
    End Function

    Public Function GetUnansweredSurveys(ByVal StaffCode As String) As List(Of Survey)
        ' Surveys are looked up for the current session user together with the staff code.
        GetUnansweredSurveys = Surveys.GetUnansweredSurveys(Cloud.Session.modSession.Username, StaffCode)
    End Function

    ''' <summary>
    ''' Returns False only when the chosen role or department cannot be resolved, and in that case
    ''' nothing is recorded. Every other path records exactly one clock through PopulateDTRH and
    ''' returns True. Unanswered surveys are shown after the clock is recorded.
    ''' </summary>
    Public Function CheckForClocksAndSurveys(ByVal Form As Form, ByVal StaffCode As String, ByVal NowDate As Date, ByVal Clocked As Boolean, Optional ByVal DisplaySingleMessage As Boolean = False, Optional ByVal loadingMsg As String = "") As Boolean
        Dim ClockDateTime, PrevAttendEndDate, DayStartDate, DayEndDate, NextAttendStartDate, LastClockDate As Date
        Dim LocTime As clTime
        Dim unansweredSurveys, promptSurveys, OutSurveys As List(Of Survey)
        Dim HasSurveys, UseOptAllow, OkToClock, IsClockedOn As Boolean
        Dim Allowances As List(Of ObsaTo.Core.OptAllowance)
        Dim selItems, EarlySelItems, LateSelItems, PrevDaySelItems As List(Of ObsaTo.Core.OptAllowance.Input)
        Dim ShowSurvey As Survey.eWhentoShow
        Dim i, SpanMinutes, NextSpanMinutes As Integer
        Dim Span As TimeSpan
        Dim RoleMsg, LateRoleMsg, PrevDayRoleMsg As String

        ClockDateTime = NowDate
        LocTime = New clTime(NowDate.Hour, NowDate.Minute)
        ' These four boundaries decide which business day the clock belongs to: previous day's
        ' end, today's start and end, and next day's start.
        PrevAttendEndDate = EndDTRH(NowDate)
        DayStartDate = ClockOn.Rules.ClockOnHelpers.GetBusinessDayStart(NowDate)
        DayEndDate = ClockOn.Rules.ClockOnHelpers.GetBusinessDayEnd(NowDate)
        NextAttendStartDate = BeginDTRH(NowDate)

        promptSurveys = New List(Of Survey)
        OutSurveys = New List(Of Survey)
        HasSurveys = False

        ' Allowances are used only when the custom option is on and the user settings hold at
        ' least one. A failed clone switches them off for this clock.
        UseOptAllow = _comodFiles.GarviDex.Custom.UsesOptAllow AndAlso _comodFiles.UserSettings.OptAllow IsNot Nothing AndAlso _comodFiles.UserSettings.OptAllow.Count > 0
        Allowances = New List(Of ObsaTo.Core.OptAllowance)
        If UseOptAllow Then
            Allowances = AllowanceHelpers.AllowanceUtils.CloneAllAllowances(_comodFiles.UserSettings.OptAllow)
            If Allowances IsNot Nothing Then
                Allowances = AllowanceHelpers.AllowanceUtils.GetStaffRoleAllowances(Allowances, StaffCode, App.RosterHelpers.CurrentStaff, Nothing)
            Else
                UseOptAllow = False
            End If
        End If

        ' Cleared so that a role or department picked during an earlier clock cannot be copied
        ' into this one.
        ClockRoleHelpers.RosterHelpers.SelectedRole = ""
        ClockRoleHelpers.RosterHelpers.SelectedDepartment = ""
        OkToClock = True

        ' Clock-on survey kinds go to promptSurveys and all other kinds to OutSurveys. HasSurveys
        ' is True if either list has an entry.
        If _comodFiles.GarviDex.Custom.UseSurveyAtClockPoint Then
            unansweredSurveys = GetUnansweredSurveys(StaffCode)
            For i = 0 To unansweredSurveys.Count - 1
                ShowSurvey = unansweredSurveys(i).WhenToShow
                If ShowSurvey = Survey.eWhentoShow.FirstDailyClockOn OrElse ShowSurvey = Survey.eWhentoShow.OnceOffClockOn OrElse ShowSurvey = Survey.eWhentoShow.EveryClockOn Then
                    promptSurveys.Add(unansweredSurveys(i))
                Else
                    OutSurveys.Add(unansweredSurveys(i))
                End If
            Next
            HasSurveys = unansweredSurveys.Count > 0
        End If

        ' For business hours longer than 24 hours, three special cases may record and return
        ' early. If none applies, control falls through to the shared path at the end.
        If _comodMain.BusinessHoursSpanMoreThan24Hours() Then
            ClockDateTime.AddDays(-1)
            LastClockDate = Nothing
            ' Reloads clocks and also captures when the latest clock happened, which the
            ' late-clock-off test below compares against today.
            IsClockedOn = IsWithinClockWindow(True, StaffCode, ClockDateTime, False, Nothing, LastClockDate)

            ' Early clock in: a clock on before today's cutoff is booked to the previous day with
            ' 24 added to the hour. A clock at 05:30 becomes 29:30 on yesterday's date. This path
            ' records without a role prompt.
            If Not IsClockedOn AndAlso _comodFiles.GarviDex.PutEarlyClockInAtEndOfPrevDay AndAlso NowDate < _comodFiles.GarviDex.EarlyClockInCutoff.ToDate(NowDate.Date, False) Then
                ClockDateTime = NowDate.AddDays(-1)
                LocTime.Hour += 24
                EarlySelItems = Nothing
                If UseOptAllow AndAlso AllowanceHelpers.AllowanceUtils.HasVisibleLibraryAllowance(Allowances, True, False, Nothing) Then
                    EarlySelItems = _comodMain.PromptforOptAllowanceSelectionForClock(Allowances, Not IsClockedOn)
                End If
                PopulateDTRH(Form, CLng(StaffCode), LocTime, ClockDateTime, NowDate, Not IsClockedOn, EarlySelItems)
                If HasSurveys Then DisplayAnySurveys(StaffCode, IsClockedOn, promptSurveys, OutSurveys)
                Return OkToClock
            End If

            ' A staff member still on from a clock made before today is clocking off. When this
            ' happens before yesterday's business-day end, it is booked to the previous day.
            If IsClockedOn AndAlso LastClockDate.Date < NowDate.Date Then
                If NowDate <= PrevAttendEndDate Then
                    ClockDateTime = NowDate.AddDays(-1)
                    LocTime.Hour += 24
                End If
                If IsClockedOn AndAlso _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept Then
                    ClockRoleHelpers.RosterHelpers.SelectedRole = ""
                    ClockRoleHelpers.RosterHelpers.SelectedDepartment = ""
                    ClockRoleHelpers.RosterHelpers.PromptForRoleAndDepartment(StaffCode)
                    LateRoleMsg = ""
                    ' A role or department that cannot be resolved stops the clock before any
                    ' allowance prompt or recording.
                    If Not ClockOn.Rules.ClockOnHelpers.TryResolveClockOnRole(ClockRoleHelpers.RosterHelpers.SelectedDepartment, ClockRoleHelpers.RosterHelpers.SelectedRole, LateRoleMsg) Then
                        loadingMsg = LateRoleMsg
                        OkToClock = False
                        Return False
                    End If
                End If
                LateSelItems = Nothing
                If UseOptAllow AndAlso AllowanceHelpers.AllowanceUtils.HasVisibleLibraryAllowance(Allowances, False, True, Nothing) Then
                    LateSelItems = _comodMain.PromptforOptAllowanceSelectionForClock(Allowances, Not IsClockedOn)
                End If
                PopulateDTRH(Form, CLng(StaffCode), LocTime, ClockDateTime, NowDate, Not IsClockedOn, LateSelItems)
                If HasSurveys Then DisplayAnySurveys(StaffCode, IsClockedOn, promptSurveys, OutSurveys)
                Return OkToClock
            End If

            ' Before both yesterday's end and today's start, the clock belongs to yesterday. A
            ' role is prompted when clocking on, or when clocking off if the clock-out prompt
            ' option is set.
            If NowDate < PrevAttendEndDate And NowDate < DayStartDate Then
                ClockDateTime = NowDate.AddDays(-1)
                LocTime.Hour += 24
                ClockRoleHelpers.RosterHelpers.SelectedRole = ""
                ClockRoleHelpers.RosterHelpers.SelectedDepartment = ""
                If Not IsClockedOn Then
                    ClockRoleHelpers.RosterHelpers.PromptForRoleAndDepartment(StaffCode)
                ElseIf _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept Then
                    ClockRoleHelpers.RosterHelpers.SelectedRole = ""
                    ClockRoleHelpers.RosterHelpers.SelectedDepartment = ""
                    ClockRoleHelpers.RosterHelpers.PromptForRoleAndDepartment(StaffCode)
                End If
                PrevDayRoleMsg = ""
                If Not ClockOn.Rules.ClockOnHelpers.TryResolveClockOnRole(ClockRoleHelpers.RosterHelpers.SelectedDepartment, ClockRoleHelpers.RosterHelpers.SelectedRole, PrevDayRoleMsg) Then
                    loadingMsg = PrevDayRoleMsg
                    OkToClock = False
                    Return False
                End If
                PrevDaySelItems = Nothing
                If UseOptAllow AndAlso AllowanceHelpers.AllowanceUtils.HasVisibleLibraryAllowance(Allowances, Not IsClockedOn, IsClockedOn, Nothing) Then
                    PrevDaySelItems = _comodMain.PromptforOptAllowanceSelectionForClock(Allowances, Not IsClockedOn)
                End If
                PopulateDTRH(Form, CLng(StaffCode), LocTime, ClockDateTime, NowDate, Not IsClockedOn, PrevDaySelItems)
                If HasSurveys Then DisplayAnySurveys(StaffCode, IsClockedOn, promptSurveys, OutSurveys)
                Return OkToClock
            End If
        Else
            ' For business hours of 24 hours or less, only the booking day is chosen here. The
            ' prompts and recording happen on the shared path below.
            IsClockedOn = IsWithinClockWindow(True, StaffCode, NowDate)
            If NowDate < PrevAttendEndDate Then
                ClockDateTime = NowDate.AddDays(-1)
                LocTime.Hour += 24
            ElseIf Not IsClockedOn AndAlso _comodFiles.GarviDex.PutEarlyClockInAtEndOfPrevDay AndAlso NowDate < _comodFiles.GarviDex.EarlyClockInCutoff.ToDate(NowDate.Date, False) Then
                ClockDateTime = NowDate.AddDays(-1)
                LocTime.Hour += 24
            ElseIf NowDate < DayStartDate Then
                Span = DayStartDate - PrevAttendEndDate
                SpanMinutes = CInt(Span.TotalMinutes)
                If NowDate < PrevAttendEndDate.AddMinutes(SpanMinutes / 2) Then
                    ClockDateTime = NowDate.AddDays(-1)
                    LocTime.Hour += 24
                End If
            ElseIf NowDate > DayEndDate Then
                Span = NextAttendStartDate - DayEndDate
                NextSpanMinutes = CInt(Span.TotalMinutes)
                If NowDate.Day <> NextAttendStartDate.Day Then
                    If NowDate > NextAttendStartDate.AddMinutes(-NextSpanMinutes / 2) Then
                        ClockDateTime = NowDate.AddDays(1)
                        LocTime.Hour -= 24
                    End If
                Else
                    If NowDate > NextAttendStartDate.AddMinutes(-NextSpanMinutes / 2) Then
                        ClockDateTime = NowDate.AddDays(1)
                        LocTime.Hour -= 24
                    End If
                End If
            End If
        End If

        ' Direction is decided again against the chosen booking day.
        IsClockedOn = IsWithinClockWindow(True, StaffCode, ClockDateTime)
        ClockRoleHelpers.RosterHelpers.SelectedRole = ""
        ClockRoleHelpers.RosterHelpers.SelectedDepartment = ""
        ' The role is asked for once per shift: at clock on by default, or at clock off instead
        ' when PromptAtClockOutForRoleOrDept is set.
        If (Not IsClockedOn AndAlso Not _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept) OrElse (IsClockedOn AndAlso _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept) Then
            ClockRoleHelpers.RosterHelpers.PromptForRoleAndDepartment(StaffCode)
            RoleMsg = ""
            If Not ClockOn.Rules.ClockOnHelpers.TryResolveClockOnRole(ClockRoleHelpers.RosterHelpers.SelectedDepartment, ClockRoleHelpers.RosterHelpers.SelectedRole, RoleMsg) Then
                loadingMsg = RoleMsg
                OkToClock = False
                Return False
            End If
        End If

        selItems = Nothing
        ' The two flags give the clock-on direction and its opposite, so only allowances visible
        ' for this direction trigger the prompt.
        If UseOptAllow AndAlso AllowanceHelpers.AllowanceUtils.HasVisibleLibraryAllowance(Allowances, Not IsClockedOn, IsClockedOn, Nothing) Then
            selItems = _comodMain.PromptforOptAllowanceSelectionForClock(Allowances, Not IsClockedOn)
        End If
        ' Not IsClockedOn becomes the clock's direction: someone off the clock is clocking on.
        PopulateDTRH(Form, CLng(StaffCode), LocTime, ClockDateTime, NowDate, Not IsClockedOn, selItems)
        If HasSurveys Then DisplayAnySurveys(StaffCode, IsClockedOn, promptSurveys, OutSurveys)
        Return OkToClock
    End Function

    ''' <summary>
    ''' ClockOn here means the person is already on the clock, so this action is a clock off.
    ''' Callers pass the clock-on kinds as surveysOut, which is shown when ClockOn is False, and the
    ''' other kinds as surveysIn.
    ''' </summary>
    Public Sub DisplayAnySurveys(ByVal StaffCode As String, ByVal ClockOn As Boolean, ByVal surveysOut As List(Of Survey), ByVal surveysIn As List(Of Survey))
        Dim shownSurveys As List(Of Survey) = Nothing
        Dim cnt As Integer

        'Surveys are similar for clock on or clock off but have different titles and different Who To Show Properties. Each has it's own copy of the list of surveys
        If Not ClockOn AndAlso surveysOut.Count > 0 Then
            shownSurveys = surveysOut
        ElseIf ClockOn AndAlso surveysIn.Count > 0 Then
            shownSurveys = surveysIn
        End If

        If shownSurveys Is Nothing OrElse shownSurveys.Count = 0 Then Exit Sub

        cnt = shownSurveys.Count
        Dim TitleBar, UserName As String

        UserName = StaffCode
        ' Surveys are shown only to staff found in the current staff list. Any other code returns
        ' without showing anything.
        If App.RosterHelpers.CurrentStaff.IndexOf(StaffCode, True) >= 0 Then
            UserName = App.RosterHelpers.CurrentStaff.FullNameFromCode(StaffCode, True, False, True, False)
        Else
            Exit Sub
        End If

        TitleBar = StringTable.StringTable.GetMessageText(630120)

        For i As Integer = 0 To cnt - 1
            Dim ShowPrompt As Boolean = shownSurveys(i).ShowPromptForFirstOrLast
            Dim Mandatory As Boolean = shownSurveys(i).Mandatory
            Dim MandatoryString As String

            ' The Yes/No question applies only to first-daily-clock-on and last-daily-clock-off
            ' surveys that ask for it. Every other survey first gets an OK-only message using
            ' TitleBar.
            ShowPrompt = ShowPrompt AndAlso (shownSurveys(i).WhenToShow = Survey.eWhentoShow.FirstDailyClockOn OrElse shownSurveys(i).WhenToShow = Survey.eWhentoShow.LastDailyClockOff)

            If Not ShowPrompt Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, TitleBar, MsgBoxStyle.OkOnly, Nothing)
            End If

            Select Case shownSurveys(i).WhenToShow
                Case Survey.eWhentoShow.FirstDailyClockOn, Survey.eWhentoShow.OnceOffClockOn, Survey.eWhentoShow.EveryClockOn
                    ' A clock-on survey opens only while clocking on (ClockOn False). A clock-off
                    ' survey opens only while clocking off.
                    If Not ClockOn Then
                        MandatoryString = TitleBar
                        MandatoryString &= StringTable.StringTable.GetMessageText(630248)
                        MandatoryString &= StringTable.StringTable.GetMessageText(630338)

                        ' Any answer other than Yes skips this survey and moves on to the next
                        ' one.
                        If ShowPrompt AndAlso MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, MandatoryString, MsgBoxStyle.YesNo, Nothing) <> DialogResult.Yes Then Continue For
                        Dim fs1 As New frmSurveyAnswers(shownSurveys(i), StaffCode, UserName, False)
                        fs1.ShowDialog()
                        fs1.Dispose()
                    End If
                Case Survey.eWhentoShow.LastDailyClockOff, Survey.eWhentoShow.OnceOffClockOff, Survey.eWhentoShow.EveryClockOff
                    If ClockOn Then
                        MandatoryString = TitleBar
                        MandatoryString &= StringTable.StringTable.GetMessageText(630422)
                        MandatoryString &= StringTable.StringTable.GetMessageText(630484)

                        If ShowPrompt AndAlso MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, MandatoryString, MsgBoxStyle.YesNo, Nothing) <> DialogResult.Yes Then Continue For
                        Dim fs1 As New frmSurveyAnswers(shownSurveys(i), StaffCode, UserName, False)
                        fs1.ShowDialog()
                        fs1.Dispose()
                    End If
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Builds one clock from the role and department currently selected in
    ''' ClockRoleHelpers.RosterHelpers, so the prompts must run before this call. It then sends the
    ''' clock to the sync layer under ClockDateTime.
    ''' </summary>
    Private Sub PopulateDTRH(ByVal FormName As Form, ByVal StaffCode As Long, ByVal LocTime As clTime, ByVal ClockDateTime As Date, ByVal DateNow As Date, ByVal ClockOn As Boolean, SelItems As List(Of ObsaTo.Core.OptAllowance.Input))
        Dim NewClockTime As New ObsaTo.Core.ClockTimes.ClockTime

        NewClockTime.ClockedIntoRole = ClockRoleHelpers.RosterHelpers.SelectedRole
        NewClockTime.Department = ClockRoleHelpers.RosterHelpers.SelectedDepartment
        NewClockTime.IsClockIn = ClockOn
        ' Stamping this station's value here is what lets GetClockDay's local-only filter find the
        ' clock again.
        NewClockTime.LocID = App.RosterHelpers.ItemCount
        ' LocTime is turned into a date against ClockDateTime, which is why callers add or take 24
        ' hours whenever they move ClockDateTime by a day.
        NewClockTime.Time = LocTime.ToDate(ClockDateTime, False)
        NewClockTime.Opt = SelItems

        ClockSync.ClockSyncHelpers.RecordClockTime(FormName, ClockDateTime, StaffCode, NewClockTime)
    End Sub

    ''' <summary>
    ''' Returns when the previous business day ended. With an end time of 23:00 and NowDate on the
    ''' 5th, the result is 23:00 on the 4th.
    ''' </summary>
    Private Function EndDTRH(ByVal NowDate As Date) As Date
        Dim nextAttendEndTime As clTime
        Dim NextAttendEndDate As Date
        Dim Dt0 As Date

        Dt0 = CDate(Format(NowDate, StringTable.StringTable.GetMessageText(237358)))
        _comodMain.GetDayIndex(Dt0.AddDays(-1))

        nextAttendEndTime = _comodFiles.GarviDex.BusinessHours.Span.EndTime

        ' An end hour of 24 or more means the span crosses midnight, so the end time is joined to
        ' NowDate's own date rather than the day before.
        If nextAttendEndTime.Hour >= 24 Then       'timeout is in the next day
            NextAttendEndDate = CDate(Format(Dt0, StringTable.StringTable.GetMessageText(237358)) & StringTable.StringTable.GetMessageText(4832) & nextAttendEndTime.ToString(False, False))
        Else
            NextAttendEndDate = CDate(Format(Dt0.AddDays(-1), StringTable.StringTable.GetMessageText(237358)) & StringTable.StringTable.GetMessageText(4832) & nextAttendEndTime.ToString(False, False))
        End If

        Return NextAttendEndDate

    End Function

    ''' <summary>
    ''' Returns when the next business day starts. With a start of 06:00 and NowDate on the 5th, the
    ''' result is 06:00 on the 6th.
    ''' </summary>
    Private Function BeginDTRH(ByVal NowDate As Date) As Date
        Dim nextAttendStartTime As clTime
        Dim NextAttendStartDate As Date

        NextAttendStartDate = CDate(Format(NowDate, StringTable.StringTable.GetMessageText(237358)))
        _comodMain.GetDayIndex(NextAttendStartDate.AddDays(1))

        nextAttendStartTime = _comodFiles.GarviDex.BusinessHours.Span.StartTime

        ' A negative start hour moves the base back one day, so the start is joined to NowDate's
        ' own date.
        If nextAttendStartTime.Hour < 0 Then
            NextAttendStartDate = NextAttendStartDate.AddDays(-1)
        End If
        Return CDate(Format(NextAttendStartDate.AddDays(1), StringTable.StringTable.GetMessageText(237358)) & StringTable.StringTable.GetMessageText(4832) & nextAttendStartTime.ToString(False, False))
    End Function

    ''' <summary>
    ''' Scans the staff items in order and returns the key tag of the first one that matches the
    ''' code and is not terminated. If none matches, it returns 0.
    ''' </summary>
    Public Function GetKeyTagIdByStaffCode(ByVal StaffCode As String) As Long
        For i As Integer = 0 To _comodFiles.StaffAPI.Items.Count - 1
            If _comodFiles.StaffAPI.Items(i).Code = StaffCode AndAlso Not modAPIStaffListItem.IsTerminated(_comodFiles.StaffAPI.Items(i)) Then
                Return _comodFiles.StaffAPI.Items(i).KeyTagID
            End If
        Next
        Return 0
    End Function
End Module
End Namespace
