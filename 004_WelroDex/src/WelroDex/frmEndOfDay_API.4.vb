' Prepares the end-of-day review form for one timesheet day. It checks that the site's week start
' agrees with the first timesheet date, then loads clock times, lists, the submitted timesheet and
' the roster. It reconciles public-holiday parts, builds the strips and controls, and finally
' refreshes the display. When RosterSerialisation.RosterBridge supports the user, the data comes
' from fields and parameters the caller has already filled; otherwise it is read through the v2_0
' API modules. Refreshes are blocked before any work starts, and every early exit unblocks them
' before closing the form, so callers must not expect the form to remain open after this returns.
Imports WelroDex.Cloud.Session
Imports WelroDex.ClockTimeUtilsv2_0
Imports WelroDex.ListUtilsv2_0
Imports WelroDex.MessageBox
Imports WelroDex.TimesheetUtilsv2_0


Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form


#Region "Loading"

    ''' <summary>
    ''' ProcessShown fills the form's shared fields (_payGroup, the clock-time sets,
    ''' mTimesheetAPIv2_0, _costingTimesheet, _roster, _timeStrip, the strip arrays) that later
    ''' refresh and button logic read. OrigTimesheet, TimesheetToChange and the two boundary days
    ''' are used only on the bridge path. ManualPubHolsSet suppresses the public-holiday mismatch
    ''' prompt.
    ''' </summary>
    Protected Sub ProcessShown(ByVal ProcessLeaveIntoRoster As Boolean, ByVal UnblockCallsToRefreshMeAtEnd As Boolean,
                               ByVal NextUnsubmittedTimesheetDate As Date, ByRef OrigTimesheet As ObsaTo.Core.Timesheet,
                               ByRef TimesheetToChange As ObsaTo.Core.Timesheet, ByVal LastDayOfPrevRosterOrTS As ObsaTo.Core.Roster.Day,
                               ByVal FirstDayOfNextRosterOrTS As ObsaTo.Core.Roster.Day, ByVal ManualPubHolsSet As Boolean)
        ' Stored before anything else so that later steps in this method use the requested date.
        _endOfDayDate = NextUnsubmittedTimesheetDate

        ' Blocks RefreshMe while fields are half-built. Each Exit Sub below calls
        ' UnblockCallsToRefreshMe(False, False) first, and the normal end unblocks only when
        ' UnblockCallsToRefreshMeAtEnd is True.
        BlockCallsToRefreshMe()

        ' Shifts the stored index by one and wraps 7 to 0 to match Date.DayOfWeek, where Sunday is
        ' 0. For example, a stored 0 becomes 1 (Monday), and a stored 6 becomes 7 and then 0
        ' (Sunday).
        Dim startDayIndex As Integer = _comodFiles.GarviDex.StartingWeekDayIndex + 1
        If startDayIndex = 7 Then
            startDayIndex = 0
        End If

        ' If the first timesheet date does not fall on the configured start weekday, the form
        ' cannot line its weeks up. It reports this, with a different message call in capture
        ' mode, and closes.
        If startDayIndex <> _comodFiles.SiteSettings.StartDateOfFirstTimesheet.DayOfWeek Then
            UnblockCallsToRefreshMe(False, False)
            If AppSettings.ControlHelpers.CaptureInProgress Then
                modMessageBox.Show(Me, CStr(GetObjectByIndex(620404)), StringTable.StringTable.GetMessageText(620730), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Else
                ShowMessageBox(Me, StringTable.StringTable.GetMessageText(620780), GetObjectByIndex(620730), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If
            CloseForm(Me)
            Exit Sub
        End If

        ' This pay group is the one in force at the timesheet start date. It feeds the costing and
        ' timesheet pay groups and the department list below.
        _payGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(CType(GetGroupAt(_comodFiles.Groups, mtTimesheetStartDate), clGroups.clPayGroup))

        Dim clockTimes As ObsaTo.Core.ClockTimes = Nothing
        ' On the bridge path the three clock-time sets come ready-made from fields. Otherwise one
        ' read covers the whole period and is split into week one (days 0-6) and week two (days
        ' 7-13) for printing.
        If RosterSerialisation.RosterBridge.IsSupported(Username) Then
            clockTimes = _clockTimesRecord
            _defaultClockTimes = _clockTimesDraft
            _clockTimes = _clockTimesOriginal
        Else
            ' A failed read ends setup: refreshes are unblocked and the form closes.
            If Not modAPIClockTimev2_0.Read(Me, Username, mtTimesheetStartDate, mtTimesheetEndDate, Nothing, clockTimes, False, False) Then
                UnblockCallsToRefreshMe(False, False)
                CloseForm(Me)
                Exit Sub
            End If
            _defaultClockTimes = modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(clockTimes, mtTimesheetStartDate, mtTimesheetStartDate.AddDays(6))
            _clockTimes = modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(clockTimes, mtTimesheetStartDate.AddDays(7), mtTimesheetStartDate.AddDays(13))
        End If

        ' Picks the single day just after the period: 14 days after the start for a fortnightly
        ' timesheet, 7 for a weekly one. For a weekly sheet starting on the 1st, that is the 8th.
        ' Only that day's clock times become _currentDay.
        Dim nextDayOffset As Integer = If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 14, 7)
        Dim nextDayClockTimes As clClockTimes = CType(ConvertClockTimesForPrinting(clockTimes, mtTimesheetStartDate.AddDays(nextDayOffset), mtTimesheetStartDate.AddDays(nextDayOffset)), clClockTimes)
        _currentDay = nextDayClockTimes.Days(0)

        ' Location abbreviations are used only when user settings exist, locations are enabled,
        ' abbreviations are switched on and the department prompt is off. The prompt therefore
        ' takes precedence.
        Dim promptDeptAtClockOn As Boolean = _comodFiles.UserSettings IsNot Nothing AndAlso _comodFiles.UserSettings.PromptDeptAtClockon
        Dim showLocationAbbrev As Boolean = _comodFiles.UserSettings IsNot Nothing AndAlso _comodFiles.UserSettings.Clock.UseLocations AndAlso
                                            _comodFiles.UserSettings.Clock.ShowLocAbbrev AndAlso Not promptDeptAtClockOn

        ' Holds week one only, or weeks one and two for a fortnightly timesheet, so the loop below
        ' touches exactly the weeks shown.
        Dim clockTimesList As List(Of clClockTimes) = (New clClockTimes() {_defaultClockTimes}).ToList()
        If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) Then
            clockTimesList.Add(_clockTimes)
        End If

        If showLocationAbbrev Then
            ' Keyed by location ID for lookup. SortedList.Add throws ArgumentException if two
            ' locations share an ID.
            Dim locations As New SortedList(Of Integer, _comodMain.LocationDetail)
            For locationIndex As Integer = 0 To _comodMain.gLocations.Count - 1
                locations.Add(_comodMain.gLocations(locationIndex).ID, _comodMain.gLocations(locationIndex))
            Next

            For listIndex As Integer = 0 To clockTimesList.Count - 1
                Dim clockTimesItem As clClockTimes = clockTimesList(listIndex)
                For dayIndex As Integer = 0 To clockTimesItem.Days.Count - 1
                    For entryIndex As Integer = 0 To clockTimesItem.Days(dayIndex).Entries.Count - 1
                        For clockIndex As Integer = 0 To GetClockCount(clockTimesItem.Days(dayIndex).Entries(entryIndex).ClockTimes) - 1
                            With clockTimesItem.Days(dayIndex).Entries(entryIndex).ClockTimes(clockIndex)
                                ' Only clock entries with an empty Department whose LocID is a
                                ' known location get the location name. Entries that already have
                                ' a department, or that have an unknown LocID, keep their value.
                                If locations.ContainsKey(.LocID) AndAlso .Department = "" Then
                                    .Department = locations(.LocID).Name
                                End If
                            End With
                        Next
                    Next
                Next
            Next
        End If

        ' Runs only when external reading is enabled and the read succeeds. The short-circuit
        ' AndAlso skips the merge on failure. The external data reuses the clockTimes variable and
        ' is merged per week into the sets built above.
        If _comodFiles.GarviDex.ReadClockTimesFromExternalLocation AndAlso modAPIClockTimev2_0.Read(Me, _comodFiles.GarviDex.ExternalClockFileUsername, mtTimesheetStartDate, mtTimesheetEndDate, Nothing, clockTimes, False, False) Then
            Dim externalFirstWeek As clClockTimes = CType(ConvertClockTimesForPrinting(clockTimes, mtTimesheetStartDate, mtTimesheetStartDate.AddDays(6)), clClockTimes)
            _defaultClockTimes = CType(MergeClockTimes(App.RosterHelpers.CurrentStaff, _defaultClockTimes, externalFirstWeek), clClockTimes)
            If IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) Then
                Dim externalSecondWeek As clClockTimes = CType(ConvertClockTimesForPrinting(clockTimes, mtTimesheetStartDate.AddDays(7), mtTimesheetStartDate.AddDays(13)), clClockTimes)
                _clockTimes = CType(MergeClockTimes(App.RosterHelpers.CurrentStaff, _clockTimes, externalSecondWeek), clClockTimes)
            End If
        End If

        Dim lists As ObsaTo.Core.Lists = Nothing
        ' The lists (rosters and timesheets) are needed for the roster lookup and the
        ' already-submitted check further down. Without them the form closes.
        If Not modAPIListv2_0.[Get](Me, Username, True, False, False, True, False, lists, False) Then
            UnblockCallsToRefreshMe(False, False)
            CloseForm(Me)
            Exit Sub
        End If

        ' The bridge path adopts the caller's timesheets and boundary days. Otherwise the
        ' submitted timesheet is read together with the days either side of the period, and a
        ' failed read closes the form.
        If RosterSerialisation.RosterBridge.IsSupported(Username) Then
            _secondaryTimesheet = OrigTimesheet
            mTimesheetAPIv2_0 = TimesheetToChange
            _previousDay = LastDayOfPrevRosterOrTS
            _endDay = FirstDayOfNextRosterOrTS
        ElseIf Not _comodSerialise.ReadSubmitted_APIWithPrevAndNextDay(Me, Username, mtTimesheetStartDate, mtTimesheetEndDate, _comodFiles.StaffAPI, _secondaryTimesheet, mTimesheetAPIv2_0, _previousDay, _endDay, False) Then
            UnblockCallsToRefreshMe(False, False)
            CloseForm(Me)
            Exit Sub
        End If

        ' Finds the period just before this one. For example, a fortnightly sheet starting on the
        ' 15th gives the 1st to the 14th, and a weekly one starting on the 8th gives the 1st to
        ' the 7th. The result lands in _workingTimesheet.
        Dim prevTimesheetStart As Date = mtTimesheetStartDate.AddDays(-If(_comodFiles.GarviDex.FortnightlyTimesheet, 14, 7))
        Dim prevTimesheetEnd As Date = prevTimesheetStart.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))
        modAPITimesheetv2_0.Read(Me, Username, CType(0, ObsaTo.Core.TimesheetType), prevTimesheetStart, prevTimesheetEnd, _workingTimesheet, Nothing, False)

        Dim payGroup As ObsaTo.Core.PayGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(CType(GetGroupAt(_comodFiles.Groups, mtTimesheetStartDate), clGroups.clPayGroup))
        ' Computes the award base from the current period's start and the end date held in the
        ' loaded timesheet. The weekly flag passed is the inverse of FortnightlyRoster.
        _awardBase = modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, mtTimesheetStartDate, GetTimesheetEndDate(mTimesheetAPIv2_0), False,
                                                                              _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Username,
                                                                              Not _comodFiles.GarviDex.FortnightlyRoster, payGroup, "", "")

        ' Maps the displayed day into a 0-13 index over the period. Once initialised the view is
        ' on week two, so a _currentDayIndex of 2 becomes 9; before that it stays 2.
        miDayIndexBase14 = If(_isInitialized, _currentDayIndex + 7, _currentDayIndex)

        ' Capture mode checks every day of the period against the public-holiday files, while
        ' normal mode checks only the current day. Both skip the prompt when ManualPubHolsSet is
        ' True.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' Nothing is checked for read-only forms or when the pay group in force today has no
            ' public holidays.
            If Not IsReadOnly AndAlso Not _comodFiles.Groups.GetPayGroupAt(Now).NoPubHols() Then
                Dim unmatchedDays As New List(Of Date)
                For dayIndex As Integer = 0 To If(IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6)
                    Dim dayDate As Date = mtTimesheetStartDate.AddDays(dayIndex)
                    If Not _comodMain.CheckIfPubHolsMatchTimesheet(dayDate, mTimesheetAPIv2_0.Days(dayDate).PHParts) Then
                        unmatchedDays.Add(dayDate)
                    End If
                Next

                ' One prompt covers all mismatched days. Cancel closes the form, No keeps the
                ' timesheet as it is, and Yes rewrites the parts.
                If GetDateCount(unmatchedDays) > 0 AndAlso Not ManualPubHolsSet Then
                    Dim answer As DialogResult = ShowMessageBox(Me, StringTable.StringTable.GetMessageText(621104), StringTable.StringTable.GetMessageText(143256), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                    If answer = DialogResult.Cancel Then
                        UnblockCallsToRefreshMe(False, False)
                        CloseForm(Me)
                        Exit Sub
                    End If
                    ' Each mismatched day gets freshly calculated PH parts from the public and
                    ' local holiday files. The timesheet is then written back as submitted, so the
                    ' correction persists.
                    If answer = DialogResult.Yes Then
                        For unmatchedIndex As Integer = 0 To GetDateCount(unmatchedDays) - 1
                            Dim unmatchedDate As Date = unmatchedDays(unmatchedIndex)
                            CType(GetDayFromList(mTimesheetAPIv2_0.Days, unmatchedDate), ObsaTo.Core.Timesheet.Day).PHParts = _comodMain.GetPHPartsForDay(unmatchedDate, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                        Next
                        _comodSerialise.WriteSubmitted(Me, Username, mtTimesheetStartDate, App.RosterHelpers.CurrentStaff, Nothing, True, _secondaryTimesheet, mTimesheetAPIv2_0, True, False, True)
                    End If
                End If
            End If
        Else
            ' The mismatch test uses _selectedDate, while the day read and updated is start plus
            ' miDayIndexBase14. Here a Yes changes the day only in memory; nothing is written.
            If Not ManualPubHolsSet Then
                If Not _comodMain.CheckIfPubHolsMatchTimesheet(_selectedDate, CType(GetDayFromList(mTimesheetAPIv2_0.Days, mtTimesheetStartDate.AddDays(miDayIndexBase14)), ObsaTo.Core.Timesheet.Day).PHParts) Then
                    Dim answer As DialogResult = ShowMessageBox(Me, StringTable.StringTable.GetMessageText(621104), GetObjectByIndex(143256), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                    If answer = DialogResult.Cancel Then
                        UnblockCallsToRefreshMe(False, False)
                        CloseForm(Me)
                        Exit Sub
                    End If
                    If answer = DialogResult.Yes Then
                        CType(GetDayFromList(mTimesheetAPIv2_0.Days, mtTimesheetStartDate.AddDays(miDayIndexBase14)), ObsaTo.Core.Timesheet.Day).PHParts = _comodMain.GetPHPartsForDay(_selectedDate, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                    End If
                End If
            End If
        End If

        ' Copies PH parts into the costing timesheet for all 14 days, even for a weekly sheet.
        ' This runs after the holiday reconciliation so costing sees the corrected parts. The
        ' values go through _comodMain.Clone rather than being assigned directly.
        For dayIndex As Integer = 0 To 13
            CType(GetDayFromList(_costingTimesheet.Days, mtTimesheetStartDate.AddDays(dayIndex)), ObsaTo.Core.Timesheet.Day).PHParts =
                _comodMain.Clone(CType(GetDayFromList(mTimesheetAPIv2_0.Days, mtTimesheetStartDate.AddDays(dayIndex)), ObsaTo.Core.Timesheet.Day).PHParts)
        Next

        ' A submitted timesheet keeps the pay groups it was saved with. Otherwise costing uses the
        ' pay group in force at the start date.
        If mTimesheetAPIv2_0.IsSubmitted Then
            _costingTimesheet.PayGroups = mTimesheetAPIv2_0.PayGroups
        Else
            _costingTimesheet.PayGroups = _comodMain.Clone(_payGroup)
        End If

        ' Adds to _departmentList the name of every role whose IsWorked is False.
        For roleIndex As Integer = 0 To _payGroup.Roles.Count - 1
            If Not _payGroup.Roles(roleIndex).IsWorked Then
                _departmentList.Add(_payGroup.Roles(roleIndex).Name)
            End If
        Next

        ' The lock button is shown only when day locking is on and end of day is not done per
        ' department.
        SetControlVisible(btnLockDay, _comodFiles.GarviDex.LockEndOfDay AndAlso Not _comodFiles.GarviDex.EndOfDayByDepartment)

        ' The button caption reflects whether the current day is already locked, so the same
        ' button both locks and unlocks.
        SetButtonText(GetLockDayButton(Me), If(CType(GetDayFromList(mTimesheetAPIv2_0.Days, mtTimesheetStartDate.AddDays(miDayIndexBase14)), ObsaTo.Core.Timesheet.Day).IsLocked,
                                               GetObjectByIndex(621360), StringTable.StringTable.GetMessageText(619590)))

        ' Once initialised with a fortnightly roster, the view sits in week two, so the roster
        ' being looked for started 7 days before BaseDate. For example, a BaseDate of the 15th
        ' looks for a roster starting on the 8th.
        Dim rosterDate As Date = BaseDate
        If _isInitialized AndAlso _comodFiles.GarviDex.FortnightlyRoster Then
            rosterDate = BaseDate.AddDays(-7)
        End If

        Dim rosterFound As Boolean = False
        ' Needs an exact start-date match; a roster that only covers rosterDate is not counted.
        For rosterIndex As Integer = 0 To GetRosterItemCount(lists.Rosters) - 1
            If CompareDates(GetRosterStartDate(lists.Rosters(rosterIndex)), rosterDate) = 0 Then
                rosterFound = True
                Exit For
            End If
        Next

        ' Roster reading and writing happen only when RosterSerialisation.RosterBridge.IsSupported(Username) is False.
        If Not RosterSerialisation.RosterBridge.IsSupported(Username) Then
            ' With rotating rosters and no stored roster, one is generated from the rotation and
            ' written out. Otherwise the stored roster is read along with its neighbouring days.
            If _comodFiles.SiteSettings.RotatingRosters.Use AndAlso Not rosterFound Then
                If _isInitialized AndAlso _comodFiles.GarviDex.FortnightlyRoster Then
                    ' FortnightlyRoster is already True in this branch, so rosterEnd is always 13
                    ' days after rosterStart.
                    Dim rosterStart As Date = BaseDate.AddDays(-7)
                    Dim rosterEnd As Date = rosterStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                    Dim sinceStart As TimeSpan = rosterStart.Subtract(_comodFiles.SiteSettings.RotatingRosters.StartDate)
                    ' VB evaluates this as ((Days \ 14) Mod WeekCount) + 1 in whole numbers, so
                    ' the week is 1-based. For example, 42 days with WeekCount 2 gives 3 Mod 2 + 1
                    ' = 2. A day count that is not a multiple counts whole fortnights only.
                    Dim rosterWeek As Integer = CInt(sinceStart.Days \ 14 Mod _comodFiles.SiteSettings.RotatingRosters.WeekCount + 1)
                    _comodSerialise.ReadRotatingRoster(Me, rosterStart, rosterWeek, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, Nothing, _roster, Nothing, False, False, False, False, True)
                    _comodSerialise.WriteRoster(Me, rosterStart, Nothing, Nothing, False, _comodFiles.StaffAPI, New ObsaTo.Core.Roster(rosterStart, rosterEnd), _roster, Nothing, True, True, False)
                Else
                    Dim rosterStart As Date = BaseDate
                    Dim rosterEnd As Date = rosterStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                    Dim sinceStart As TimeSpan = rosterStart.Subtract(_comodFiles.SiteSettings.RotatingRosters.StartDate)
                    ' Uses 14- or 7-day weeks to match the roster length. For example, a weekly
                    ' roster 20 days after the rotation start with WeekCount 4 gives 20\7 = 2, 2
                    ' Mod 4 = 2, plus 1 = week 3.
                    Dim rosterWeek As Integer = CInt(sinceStart.Days \ If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) Mod _comodFiles.SiteSettings.RotatingRosters.WeekCount + 1)
                    _comodSerialise.ReadRotatingRoster(Me, rosterStart, rosterWeek, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, Nothing, _roster, Nothing, False, False, False, False, True)
                    _comodSerialise.WriteRoster(Me, rosterStart, Nothing, Nothing, False, _comodFiles.StaffAPI, New ObsaTo.Core.Roster(rosterStart, rosterEnd), _roster, Nothing, True, True, False)
                End If
            Else
                _comodSerialise.ReadRoster_APIWithPrevAndNextDay(Me, rosterDate, _comodFiles.StaffAPI, _roster, _previousDay, _endDay, False)
            End If

            ' A fortnightly timesheet over a weekly roster needs the roster's second week filled
            ' once the view has moved to week two.
            If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) AndAlso
               Not _comodFiles.GarviDex.FortnightlyRoster AndAlso _isInitialized Then
                WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.SetSecondWeek(_roster, _roster, _comodFiles.StaffAPI)
            End If
        End If

        ' Rows are set to height 12 whenever a roster applies, whether stored or rotating.
        If rosterFound OrElse _comodFiles.SiteSettings.RotatingRosters.Use Then
            RowHeight = 12
        End If

        ' The strip width leaves 223 pixels for the left-hand columns. The number of strips comes
        ' from the form height, so a taller form shows more rows.
        StripWidth = GetControlWidth(Me) - 223
        SHIFT_SELECTOR_COUNT = CalculateSalesPeriod(GetControlHeight(Me), False)

        ' Upper bound SHIFT_SELECTOR_COUNT - 1 gives exactly SHIFT_SELECTOR_COUNT elements; a
        ' count of 10 gives indices 0 to 9. All five arrays share that length and are indexed
        ' together.
        _rosterStrips = New RosterStripAPIv2_0(SHIFT_SELECTOR_COUNT - 1) {}
        ClockStrips = New RosterStripAPIv2_0(SHIFT_SELECTOR_COUNT - 1) {}
        HeaderLabels = New Label(SHIFT_SELECTOR_COUNT - 1) {}
        StatusLabels = New Label(SHIFT_SELECTOR_COUNT - 1) {}
        DetailLabels = New Label(SHIFT_SELECTOR_COUNT - 1) {}

        ' The scroll bar is moved onto the shift panel before LayoutScrollBar positions it.
        CType(GetMainScrollBar(Me), Control).Parent = GetShiftControlParent()
        LayoutScrollBar()

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            ' Outside capture mode, if the lists show a timesheet already submitted for this start
            ' date, the user is told, pending updates run and the form closes before any more is
            ' built. The message variant depends on ShowYesterdaysEOD.
            For timesheetIndex As Integer = 0 To GetTimesheetItemCount(lists.Timesheets) - 1
                If IsTimesheetSubmitted(lists.Timesheets(timesheetIndex)) AndAlso GetTimesheetItemStartDate(lists.Timesheets(timesheetIndex)) = mtTimesheetStartDate Then
                    If _comodFiles.SiteSettings.TCP.ShowYesterdaysEOD Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatStrings(GetObjectByIndex(621384),
                                                                                          FormatValue(_comodFiles.SiteSettings.TCP.ShowYesterdaysEODBefore, StringTable.StringTable.GetMessageText(222032)),
                                                                                          StringTable.StringTable.GetMessageText(17374))), MsgBoxStyle.OkOnly, Nothing)
                    Else
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(621472), MsgBoxStyle.OkOnly, Nothing)
                    End If
                    RunPendingUpdate()
                    UnblockCallsToRefreshMe(False, False)
                    CloseForm(Me)
                    Exit Sub
                End If
            Next
        End If

        StartupHelpers.StartupTasks.RunStartupTask()

        ' Done after the submitted check, so forms that close above are left unchanged. An
        ' unsubmitted timesheet takes the current pay group, matching the costing timesheet.
        If Not mTimesheetAPIv2_0.IsSubmitted Then
            mTimesheetAPIv2_0.PayGroups = _comodMain.Clone(_payGroup)
        End If

        ' Leave balances are taken at the period start date for the current staff member.
        _accruals = modAccruals.GetAccrualBalancesAtStartDateOfRoster(Nothing, Username, mtTimesheetStartDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, True)

        ' Each PH part of the current day becomes a period on that date. The time strip uses these
        ' periods for the holiday hours; with no parts, the list is empty.
        Dim currentDate As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
        Dim phParts As List(Of ObsaTo.Core.Timesheet.PHPart) = CType(GetDayFromList(mTimesheetAPIv2_0.Days, currentDate), ObsaTo.Core.Timesheet.Day).PHParts
        Dim periods As New List(Of clPeriod)
        For partIndex As Integer = 0 To phParts.Count - 1
            periods.Add(New clPeriod(New clTime(currentDate, phParts(partIndex).StartDate), New clTime(currentDate, phParts(partIndex).EndDate)))
        Next

        With _comodFiles.GarviDex.BusinessHours
            ' The strip is built from the business hours span and block length, the shared
            ' StripWidth and the holiday periods gathered above.
            _timeStrip = New TimeStrip(_rowOffset, StripWidth, _lastHour, .Span, .BlockLength, periods)
        End With

        ' BoundsSpecified.Location applies only the position, so the zero width and height are
        ' ignored. The strip sits 35 pixels lower outside capture mode.
        _timeStrip.SetBounds(120 - _rowOffset, If(AppSettings.ControlHelpers.CaptureInProgress, 0, 35), 0, 0, BoundsSpecified.Location)
        SetControlParent(_timeStrip, GetTimeStripParent())
        SetControlAnchor(_timeStrip, AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right)

        ' When the day has holiday parts, the instruction label is coloured as an alert and
        ' ShowAllShifts is turned on. The closing text differs depending on whether PubHols has an
        ' entry for the date.
        If phParts.Count > 0 Then
            If _comodFiles.PubHols.PubHolEntry(currentDate) IsNot Nothing Then
                SetLabelText(GetInstructionLabel(Me), ConcatStrings(GetObjectByIndex(621578),
                                                                    FormatValue(BaseDate.AddDays(_currentDayIndex), GetObjectByIndex(621676)),
                                                                    GetObjectByIndex(621700)))
            Else
                CType(GetInstructionLabel(Me), Label).Text = CStr(GetObjectByIndex(621578)) &
                                                             CStr(FormatValue(BaseDate.AddDays(_currentDayIndex), GetObjectByIndex(621676))) &
                                                             StringTable.StringTable.GetMessageText(621740)
            End If
            CType(GetInstructionLabel(Me), Control).BackColor = GetAlertColor()
            SetControlForeColor(GetInstructionLabel(Me), GetWhiteColor())
            ShowAllShifts = True
        Else
            CType(GetInstructionLabel(Me), Label).Text = CStr(ConcatStrings(StringTable.StringTable.GetMessageText(621578),
                                                                            Format(BaseDate.AddDays(_currentDayIndex), CStr(GetObjectByIndex(621676))),
                                                                            StringTable.StringTable.GetMessageText(24932)))
        End If

        ' The reload-sales button is shown only when both settings hold; it is never hidden here.
        If _comodFiles.GarviDex.UsingRalderex AndAlso _comodFiles.LocOpts.ProcessSalesOnThisPC Then
            SetControlVisible(GetReloadSalesButton(Me), True)
        End If

        ' The saved filter option is restored between IsLocked = True and False. Capture mode, or
        ' any saved value other than the three listed, leaves the radios as they are.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            IsLocked = True
            Select Case _comodFiles.LocOpts.Time.LastSelectedEndOfDayOption
                Case modEnums.enmEndOfDayOpts.SHOW_ALL
                    CType(GetShowAllStaffRadio(Me), RadioButton).Checked = True
                Case modEnums.enmEndOfDayOpts.HIDE_MATCH_ROSTER
                    radOnlyShowExceptions.Checked = True
                Case modEnums.enmEndOfDayOpts.HIDE_NO_PAY
                    SetRadioChecked(radHideNoPay, True)
            End Select
            IsLocked = False
        End If

        ' With no department filter, the empty name selects the day's default department info,
        ' whose bookmark is used below.
        Dim departmentName As String = ""
        If GetStringListCount(msDepartmentFilter) > 0 Then
            departmentName = msDepartmentFilter(0)
        End If

        ' The bookmark restores the scroll position to a saved staff member, but only when there
        ' are more lines than strips. When every line fits, no scrolling is needed.
        With CType(GetDayFromList(mTimesheetAPIv2_0.Days, mtTimesheetStartDate.AddDays(miDayIndexBase14)), ObsaTo.Core.Timesheet.Day).DepartmentInfo(departmentName).Bookmark
            ResetScroll()
            UpdateSelectedStaffIndex()
            If .StaffCode <> "" AndAlso _visibleLineCount > SHIFT_SELECTOR_COUNT Then
                Dim staffCodes As List(Of String) = BuildStaffCodeList()
                For codeIndex As Integer = 0 To staffCodes.Count - 1
                    If staffCodes(codeIndex) = .StaffCode Then
                        miTopVisibleLine = codeIndex
                        mbIgnoreScroll = True
                        ' Maximum is set before Value because WinForms ScrollBar rejects a Value
                        ' above Maximum. mbIgnoreScroll is raised around both assignments.
                        CType(GetMainScrollBar(Me), ScrollBar).Maximum = miTopVisibleLine
                        SetScrollValue(GetMainScrollBar(Me), miTopVisibleLine)
                        mbIgnoreScroll = False
                        Exit For
                    End If
                Next
            End If
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                RefreshMe(True)
            End If
        End With

        ' Day notes are refreshed after the main refresh, using the caller's leave flag.
        RefreshDayNotes(ProcessLeaveIntoRoster)

        CType(GetHideLabelsPanel(Me), Control).Visible = False
        ' The department combo is filled only when the clock-on department prompt is on and
        ' departments exist. Its handler is detached while items are added and index 0 is
        ' selected, then attached again, so filling it does not run HandleEndOfDayClick.
        If Global.ClockOn.Rules.ClockOnHelpers.IsDeptPromptEnabled() AndAlso CountDepartments(_comodFiles.Depts.Items) > 0 Then
            CType(GetHideLabelsPanel(Me), Control).Visible = True
            With CType(GetShowDeptComboBox(Me), ComboBox)
                RemoveSelectedIndexChangedHandler(GetShowDeptComboBox(Me), New EventHandler(AddressOf HandleEndOfDayClick))
                .Items.Clear()
                AddComboItem(.Items, GetObjectByIndex(621808))
                For deptIndex As Integer = 0 To _comodFiles.Depts.Items.Count - 1
                    AddComboItem(.Items, _comodFiles.Depts.Items(deptIndex).Name)
                Next
                .SelectedIndex = 0
                AddHandler cmbShowDept.SelectedIndexChanged, New EventHandler(AddressOf HandleEndOfDayClick)
            End With
        End If

        ' The sort list is rebuilt from empty each time. The department entry is added only when
        ' departments exist, so positions of the last three entries shift by one depending on
        ' that.
        ClearComboItems(GetComboItems(cboSort))
        AddComboItem(GetComboItems(cboSort), StringTable.StringTable.GetMessageText(619076))
        AddComboItem(CType(GetSortCombo(Me), ComboBox).Items, GetObjectByIndex(270124))
        AddComboItem(GetComboItems(GetSortCombo(Me)), GetObjectByIndex(245464))
        AddComboItem(CType(GetSortCombo(Me), ComboBox).Items, GetObjectByIndex(25432))
        AddComboItem(GetComboItems(GetSortCombo(Me)), GetObjectByIndex(257944))
        AddComboItem(CType(GetSortCombo(Me), ComboBox).Items, StringTable.StringTable.GetMessageText(621846))
        If CountDepartments(_comodFiles.GarviDex.Departments) > 0 Then
            AddComboItem(GetComboItems(GetSortCombo(Me)), StringTable.StringTable.GetMessageText(44968))
        End If
        CType(GetComboItems(GetSortCombo(Me)), ComboBox.ObjectCollection).Add(StringTable.StringTable.GetMessageText(619120))
        cboSort.Items.Add(StringTable.StringTable.GetMessageText(619144))
        AddComboItem(GetComboItems(cboSort), GetObjectByIndex(304398))

        ' _isInitializing is raised only while index 0 is selected. OnSortOptionChanged is then
        ' called directly once, so the sort is applied exactly here.
        _isInitializing = True
        SetComboSelectedIndex(GetSortCombo(Me), 0)
        _isInitializing = False
        OnSortOptionChanged(Nothing, New EventArgs())

        RefreshMe(True)

        ' Day navigation stops at the period edges: Previous is off on day 0, and Next is off on
        ' day 6 (weekly) or day 13 (fortnightly).
        btnPreviousDay.Enabled = miDayIndexBase14 <> 0
        SetControlEnabled(btnNextDay, Not (miDayIndexBase14 = If(IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6)))

        ' This only warns; the form stays open for a non-admin who is denied review of a confirmed
        ' day.
        If IsPermissionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) AndAlso Not _comodFiles.Access.IsAdmin() AndAlso DayIsConfirmed Then
            ShowMessageBox(Me, StringTable.StringTable.GetMessageText(621886), GetObjectByIndex(143256), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If

        UpdateButtonStates()

        ' Refreshes stay blocked unless the caller asks for them to be released. The second
        ' argument is True only off the bridge path.
        If UnblockCallsToRefreshMeAtEnd Then
            UnblockCallsToRefreshMe(True, Not RosterSerialisation.RosterBridge.IsSupported(Username))
        End If

        ' Undo history is reset after all loading edits above, so it starts from the state the
        ' form has just loaded.
        _comodMain.rstUndoRedo.Reset()
        RefreshTimesheetData()
        NotifyParentForm()
    End Sub

#End Region


End Class
End Namespace
