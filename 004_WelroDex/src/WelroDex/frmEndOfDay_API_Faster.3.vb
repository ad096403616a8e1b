' Loads and prepares the end-of-day review form for one day of a weekly or fortnightly timesheet.
' It reads clock times, lists, the submitted timesheet and the roster through the API, reconciling
' public holidays and picking a stored or rotating roster. It then sizes the shift rows, time
' strip, filters and sort list, and restores the scroll position. Screen refreshes are blocked at
' the start, and every early exit unblocks them before closing the form. At the end they are
' unblocked only when the caller asks for it.
Imports System.Linq
Imports System.Xml.Serialization
Imports ObsaTo
Imports System.Security.AccessControl

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole load in a fixed order: validate settings, read data, reconcile holidays, pick
    ''' the roster, lay out controls, then refresh. Later steps rely on fields filled by earlier
    ''' ones, such as _roster, mTimesheetAPIv2_0, _payGroup and miDayIndexBase14.
    ''' </summary>
    Protected Sub ProcessShown(ProcessLeaveIntoRoster As Boolean, UnblockCallsToRefreshMeAtEnd As Boolean, NextUnsubmittedTimesheetDate As Date)

        Dim ClockTimesAPI As ObsaTo.Core.ClockTimes = Nothing
        Dim ListsAPI As ObsaTo.Core.Lists = Nothing
        Dim clkDay As clClockTimes
        Dim lstClockTimes As List(Of clClockTimes)
        Dim datRosterDate As Date
        Dim blnRosterFound As Boolean
        Dim blnShowNotes As Boolean
        Dim datDay As Date
        Dim lstPHParts As List(Of ObsaTo.Core.Timesheet.PHPart)
        Dim lstPeriods As List(Of clPeriod)
        Dim Dept As String
        Dim deltaT As TimeSpan
        Dim intNumOfIdents As Integer
        Dim intNumOfIdentsTS As Integer
        Dim bkmDept As ObsaTo.Core.Timesheet.Bookmark
        Dim lstStaffCodes As List(Of String)

        _selectedDate = NextUnsubmittedTimesheetDate

        ' Refreshes stay blocked while the fields below are half-filled. Each Close path first
        ' calls UnblockCallsToRefreshMe(False, False) so the block never outlives the form.
        BlockCallsToRefreshMe()

        ' Shifts the week-start index by one and wraps 7 to 0, so it can be compared with
        ' DayOfWeek, where Sunday is 0. For example, index 5 becomes 6 (Saturday) and index 6
        ' becomes 0 (Sunday).
        Dim intWeekDay As Integer = _comodFiles.GarviDex.StartingWeekDayIndex + 1
        If intWeekDay = 7 Then
            intWeekDay = 0
        End If

        ' If the configured week start disagrees with the weekday of the first timesheet's start
        ' date, the form tells the user and closes without reading anything.
        If intWeekDay <> _comodFiles.SiteSettings.StartDateOfFirstTimesheet.DayOfWeek Then
            UnblockCallsToRefreshMe(False, False)
            If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
                ShowMessageBox(Me, LookupById(620780), LookupById(620730), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Else
                Global.WelroDex.MessageBox.modMessageBox.Show(Me, LookupById(620404), Global.StringTable.StringTable.GetMessageText(620730), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If
            Close()
            Exit Sub
        End If

        _payGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(_comodFiles.Groups.GetPayGroupAt(mtTimesheetStartDate))

        ClockTimesAPI = Nothing
        ' A failed read of the user's clock times closes the form. Read fills ClockTimesAPI
        ' through its output argument.
        If Not ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, WelroDex.Cloud.Session.modSession.Username, mtTimesheetStartDate, mtTimesheetEndDate, Nothing, ClockTimesAPI, False, False) Then
            UnblockCallsToRefreshMe(False, False)
            Close()
            Exit Sub
        End If

        ' Splits the API clock times into the first week (start to start+6) and the second week
        ' (start+7 to start+13). The second-week object is filled even for weekly timesheets.
        _clockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ClockTimesAPI, mtTimesheetStartDate, mtTimesheetStartDate.AddDays(6))
        ClockTimesAlternate = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ClockTimesAPI, mtTimesheetStartDate.AddDays(7), mtTimesheetStartDate.AddDays(13))

        ' Reads the single day right after the timesheet period, which is start+14 for a fortnight
        ' and start+7 for a week. A one-day range yields one day, so Days(0) is that day.
        Dim intDays As Integer = If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 14, 7)
        clkDay = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ClockTimesAPI, mtTimesheetStartDate.AddDays(intDays), mtTimesheetStartDate.AddDays(intDays))
        _clockDay = clkDay.Days(0)

        Dim blnPromptDept As Boolean = If(_comodFiles.UserSettings IsNot Nothing, _comodFiles.UserSettings.PromptDeptAtClockon, False)
        ' Location names are used only when location abbreviations are enabled and department
        ' prompting is off. If prompting is on, the location pass is skipped.
        Dim blnUseLocations As Boolean = If(_comodFiles.UserSettings IsNot Nothing AndAlso _comodFiles.UserSettings.Clock.UseLocations AndAlso _comodFiles.UserSettings.Clock.ShowLocAbbrev, Not blnPromptDept, False)

        ' Collects the first week, plus the second week for fortnightly timesheets, so the
        ' location pass below covers every displayed day.
        lstClockTimes = (New clClockTimes() {_clockTimes}).ToList()
        If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) Then
            lstClockTimes.Add(ClockTimesAlternate)
        End If

        If blnUseLocations Then
            ' Keys locations by ID for lookup. SortedList.Add throws if two locations share an ID.
            Dim dicLocations As New SortedList(Of Integer, _comodMain.LocationDetail)
            For intLoc As Integer = 0 To _comodMain.gLocations.Count - 1
                dicLocations.Add(_comodMain.gLocations(intLoc).ID, _comodMain.gLocations(intLoc))
            Next

            For intList As Integer = 0 To lstClockTimes.Count - 1
                Dim ClockTimesEx As clClockTimes = lstClockTimes(intList)
                For intDay As Integer = 0 To ClockTimesEx.Days.Count() - 1
                    For intEntry As Integer = 0 To ClockTimesEx.Days(intDay).Entries.Count - 1
                        For intClock As Integer = 0 To ClockTimesEx.Days(intDay).Entries(intEntry).ClockTimes.Count - 1
                            Dim ClockEntry As clClockTimes.clClock = ClockTimesEx.Days(intDay).Entries(intEntry).ClockTimes(intClock)
                            ' An entry gets the location's name only when its LocID is known and
                            ' its Department is empty. Departments that are already set and
                            ' unknown IDs are left alone.
                            If dicLocations.ContainsKey(ClockEntry.LocID) Then
                                If ClockEntry.Department = "" Then
                                    ClockEntry.Department = dicLocations(ClockEntry.LocID).Name
                                End If
                            End If
                            ClockEntry = Nothing
                        Next
                    Next
                Next
            Next
        End If

        ' Reads a second user's clock times when external reading is enabled. It reuses
        ' ClockTimesAPI, which is fine because the own-user data was already converted above. This
        ' merge runs after the location pass, so merged external entries do not get location names
        ' filled in. The week-after day in _clockDay is not merged.
        If _comodFiles.GarviDex.ReadClockTimesFromExternalLocation AndAlso ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, _comodFiles.GarviDex.ExternalClockFileUsername, mtTimesheetStartDate, mtTimesheetEndDate, Nothing, ClockTimesAPI, False, False) Then
            Dim clkExternal As clClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ClockTimesAPI, mtTimesheetStartDate, mtTimesheetStartDate.AddDays(6))
            _clockTimes = _comodMain.MergeClockTimes(Global.App.RosterHelpers.CurrentStaff, _clockTimes, clkExternal)
            If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) Then
                Dim clkExternalAlt As clClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ClockTimesAPI, mtTimesheetStartDate.AddDays(7), mtTimesheetStartDate.AddDays(13))
                ClockTimesAlternate = _comodMain.MergeClockTimes(Global.App.RosterHelpers.CurrentStaff, ClockTimesAlternate, clkExternalAlt)
            End If
        End If

        ListsAPI = Nothing
        ' A failed lists read closes the form. ListsAPI later supplies the rosters and timesheets
        ' scanned below.
        If Not ListUtilsv2_0.modAPIListv2_0.Get(Me, WelroDex.Cloud.Session.modSession.Username, True, False, False, True, False, ListsAPI, False) Then
            UnblockCallsToRefreshMe(False, False)
            Close()
            Exit Sub
        End If

        ' Fills OriginalTimesheet, mTimesheetAPIv2_0 and the previous-day and next-day rosters. A
        ' failure closes the form.
        If Not _comodSerialise.ReadSubmitted_APIWithPrevAndNextDay(Me, WelroDex.Cloud.Session.modSession.Username, mtTimesheetStartDate, mtTimesheetEndDate, _comodFiles.StaffAPI, OriginalTimesheet, mTimesheetAPIv2_0, PreviousDayRoster, NextDayRoster, False) Then
            UnblockCallsToRefreshMe(False, False)
            Close()
            Exit Sub
        End If

        ' Converts the day offset into an index from 0 to 13 across the fortnight. With
        ' SkipValidation the day sits in the second week. For example, offset 2 becomes 9, which
        ' is start+9.
        miDayIndexBase14 = If(SkipValidation, _dayOffset + 7, _dayOffset)

        ' In normal use, only the day being reviewed is checked for holiday mismatches. Yes
        ' replaces its PHParts in memory, No keeps the stored ones, and Cancel closes the form.
        If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
            If Not _comodMain.CheckIfPubHolsMatchTimesheet(RosterDate, mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).PHParts) Then
                Dim dlgResult As DialogResult = Global.WelroDex.MessageBox.modMessageBox.Show(Me, Global.StringTable.StringTable.GetMessageText(621104), Global.StringTable.StringTable.GetMessageText(143256), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                If dlgResult = DialogResult.Cancel Then
                    UnblockCallsToRefreshMe(False, False)
                    Close()
                    Exit Sub
                End If
                If dlgResult = DialogResult.Yes Then
                    mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).PHParts = _comodMain.GetPHPartsForDay(RosterDate, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                End If
            End If
        ElseIf Not IsReadOnly Then
            If Not _comodFiles.Groups.GetPayGroupAt(GetCurrentTime()).NoPubHols() Then
                Dim lstPubHolDates As New List(Of Date)
                Dim intLastDay As Integer = If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6)
                For intDay As Integer = 0 To intLastDay
                    Dim datCheck As Date = mtTimesheetStartDate.AddDays(intDay)
                    If Not _comodMain.CheckIfPubHolsMatchTimesheet(datCheck, mTimesheetAPIv2_0.Days(datCheck).PHParts) Then
                        lstPubHolDates.Add(datCheck)
                    End If
                Next

                If lstPubHolDates.Count > 0 Then
                    Dim dlgPubHols As DialogResult = Global.WelroDex.MessageBox.modMessageBox.Show(Me, Global.StringTable.StringTable.GetMessageText(621104), LookupById(143256), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                    If dlgPubHols = DialogResult.Cancel Then
                        UnblockCallsToRefreshMe(False, False)
                        Close()
                        Exit Sub
                    End If
                    If dlgPubHols = DialogResult.Yes Then
                        For intDate As Integer = 0 To lstPubHolDates.Count - 1
                            Dim datPubHol As Date = lstPubHolDates(intDate)
                            mTimesheetAPIv2_0.Days(datPubHol).PHParts = _comodMain.GetPHPartsForDay(datPubHol, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                        Next
                        _comodSerialise.WriteSubmitted(Me, WelroDex.Cloud.Session.modSession.Username, mtTimesheetStartDate, Global.App.RosterHelpers.CurrentStaff, Nothing, True, OriginalTimesheet, mTimesheetAPIv2_0, True, False, True)
                    End If
                End If
            End If
        End If

        ' Always copies all 14 days of holiday parts into _timesheet, whether the period is weekly
        ' or fortnightly. The copies are made with _comodMain.Clone.
        For intDay As Integer = 0 To 13
            _timesheet.Days(mtTimesheetStartDate.AddDays(intDay)).PHParts = _comodMain.Clone(Of List(Of ObsaTo.Core.Timesheet.PHPart))(mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(intDay)).PHParts)
        Next

        _timesheet.PayGroups = _comodMain.Clone(Of ObsaTo.Core.PayGroup)(_payGroup)

        ' Names of roles not marked as worked are appended to ExcludedRoles. The list is not
        ' cleared here.
        For intRole As Integer = 0 To _payGroup.Roles.Count - 1
            If Not _payGroup.Roles(intRole).IsWorked Then
                ExcludedRoles.Add(_payGroup.Roles(intRole).Name)
            End If
        Next

        btnLockDay.Visible = _comodFiles.GarviDex.LockEndOfDay AndAlso Not _comodFiles.GarviDex.EndOfDayByDepartment
        ' The button caption reflects the lock state of the reviewed day, which is chosen by
        ' miDayIndexBase14.
        btnLockDay.Text = If(mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).IsLocked, Global.StringTable.StringTable.GetMessageText(621360), LookupById(619590))

        ' When a second-week day is shown under a fortnightly roster, the roster start moves back
        ' a week. This mirrors the +7 day index above.
        datRosterDate = BaseDate
        If SkipValidation Then
            If _comodFiles.GarviDex.FortnightlyRoster Then
                datRosterDate = BaseDate.AddDays(-7)
            End If
        End If

        blnRosterFound = False
        ' Searches ListsAPI.Rosters for one whose start date equals datRosterDate. The search
        ' stops at the first match.
        For intRoster As Integer = 0 To ListsAPI.Rosters.Count - 1
            If GetRosterStartDate(ListsAPI.Rosters(intRoster)) = datRosterDate Then
                blnRosterFound = True
                Exit For
            End If
        Next

        ' With rotating rosters and no stored roster, the roster is built from the rotation
        ' position and then saved with WriteRoster. Otherwise the stored roster is read for
        ' datRosterDate, even when none was found.
        If _comodFiles.SiteSettings.RotatingRosters.Use AndAlso Not blnRosterFound Then
            If SkipValidation AndAlso _comodFiles.GarviDex.FortnightlyRoster Then
                deltaT = BaseDate.AddDays(-7) - _comodFiles.SiteSettings.RotatingRosters.StartDate
                ' VB evaluates this as ((Days \ 14) Mod WeekCount) + 1, giving a 1-based position
                ' in the rotation. For example, 28 days after the start with WeekCount 3 gives 28
                ' \ 14 = 2, then 2 Mod 3 = 2, then 3.
                intNumOfIdents = CInt(deltaT.Days \ 14 Mod _comodFiles.SiteSettings.RotatingRosters.WeekCount + 1)
                _comodSerialise.ReadRotatingRoster(Me, BaseDate.AddDays(-7), intNumOfIdents, Global.App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, Nothing, _roster, Nothing, False, False, False, False, True)
                _comodSerialise.WriteRoster(Me, BaseDate.AddDays(-7), Nothing, Nothing, False, _comodFiles.StaffAPI, New ObsaTo.Core.Roster(), _roster, Nothing, True, True, False)
            Else
                deltaT = BaseDate - _comodFiles.SiteSettings.RotatingRosters.StartDate
                ' Same 1-based rotation position, stepping by 7 or 14 days. For example, a weekly
                ' roster 21 days after the start with WeekCount 2 gives 21 \ 7 = 3, then 3 Mod 2 =
                ' 1, then 2.
                intNumOfIdentsTS = CInt(deltaT.Days \ If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) Mod _comodFiles.SiteSettings.RotatingRosters.WeekCount + 1)
                _comodSerialise.ReadRotatingRoster(Me, BaseDate, intNumOfIdentsTS, Global.App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, Nothing, _roster, Nothing, False, False, False, False, True)
                _comodSerialise.WriteRoster(Me, BaseDate, Nothing, Nothing, False, _comodFiles.StaffAPI, New ObsaTo.Core.Roster(), _roster, Nothing, True, True, False)
            End If
        Else
            _comodSerialise.ReadRoster_APIWithPrevAndNextDay(Me, datRosterDate, _comodFiles.StaffAPI, _roster, PreviousDayRoster, NextDayRoster, False)
        End If

        If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) Then
            If Not _comodFiles.GarviDex.FortnightlyRoster Then
                If SkipValidation Then
                    ' A fortnightly timesheet shown against a weekly roster on a second-week day
                    ' calls SetSecondWeek on _roster.
                    RosterUtilsv2_0.modAPIRosterv2_0.SetSecondWeek(_roster, _roster, _comodFiles.StaffAPI)
                End If
            End If
        End If

        ' Row spacing is set to 12 only when a roster exists, either stored or from the rotation.
        ' Otherwise the current spacing is kept.
        If blnRosterFound OrElse _comodFiles.SiteSettings.RotatingRosters.Use Then
            RowSpacing = 12
        End If

        ColumnWidth = Me.Width - 223
        ' The row count depends on the form height. VB array bounds are inclusive, so (count - 1)
        ' gives exactly count slots in each array.
        SHIFT_SELECTOR_COUNT = CalculateShiftSelectorCount(GetControlHeight2(Me), False)
        _rosterStrips = New RosterStripAPIv2_0(SHIFT_SELECTOR_COUNT - 1) {}
        ClockStrips = New RosterStripAPIv2_0(SHIFT_SELECTOR_COUNT - 1) {}
        ClockLabels = New System.Windows.Forms.Label(SHIFT_SELECTOR_COUNT - 1) {}
        HoursLabels = New System.Windows.Forms.Label(SHIFT_SELECTOR_COUNT - 1) {}
        ConfirmedLabels = New System.Windows.Forms.Label(SHIFT_SELECTOR_COUNT - 1) {}

        ' Notes are hidden for a central payroll bureau using ADP, or, without a bureau, when
        ' submitting goes to the database. In every other case they are shown.
        blnShowNotes = True
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.ADP Then
                blnShowNotes = False
            End If
        Else
            If _comodFiles.LocOpts.Time.Submitting.Method = modEnums.enmSubmittingMethod.SUBMIT_TO_DB Then
                blnShowNotes = False
            End If
        End If
        grpNotes.Visible = blnShowNotes

        GetMainScrollBar(Me).Parent = GetShiftControlParent()
        LayoutScrollBar()

        ' Outside capture mode, if ListsAPI shows this period's timesheet as already submitted,
        ' the user gets a message and the form closes. RunStartupTask still runs on that path.
        If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
            For intTimesheet As Integer = 0 To ListsAPI.Timesheets.Count - 1
                If ListsAPI.Timesheets(intTimesheet).Submitted Then
                    If GetTimesheetStartDate(ListsAPI.Timesheets(intTimesheet)) = mtTimesheetStartDate Then
                        If _comodFiles.SiteSettings.TCP.ShowYesterdaysEOD Then
                            ' The message is built from three lookups, with the configured time
                            ' formatted in between.
                            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupById(621384) & Format(_comodFiles.SiteSettings.TCP.ShowYesterdaysEODBefore, LookupById(222032)) & Global.StringTable.StringTable.GetMessageText(17374), MsgBoxStyle.OkOnly, Nothing)
                        Else
                            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupById(621472), MsgBoxStyle.OkOnly, Nothing)
                        End If
                        Global.StartupHelpers.StartupTasks.RunStartupTask()
                        UnblockCallsToRefreshMe(False, False)
                        Close()
                        Exit Sub
                    End If
                End If
            Next
        End If

        Global.StartupHelpers.StartupTasks.RunStartupTask()

        ' The API timesheet gets its own cloned pay group, separate from the one given to
        ' _timesheet above.
        mTimesheetAPIv2_0.PayGroups = _comodMain.Clone(Of ObsaTo.Core.PayGroup)(_payGroup)

        AccrualStore = modAccruals.GetAccrualBalancesAtStartDateOfRoster(Nothing, WelroDex.Cloud.Session.modSession.Username, mtTimesheetStartDate, Global.App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, True)

        ' Each holiday part of the reviewed day becomes a period on that date. The time strip uses
        ' these periods; with no holiday parts the list is empty.
        datDay = mtTimesheetStartDate.AddDays(miDayIndexBase14)
        lstPHParts = mTimesheetAPIv2_0.Days(datDay).PHParts
        lstPeriods = New List(Of clPeriod)
        For intPart As Integer = 0 To lstPHParts.Count - 1
            lstPeriods.Add(New clPeriod(New clTime(datDay, lstPHParts(intPart).StartDate), New clTime(datDay, lstPHParts(intPart).EndDate)))
        Next

        With _comodFiles.GarviDex.BusinessHours
            _timeStrip = New TimeStrip(_stripIndex, ColumnWidth, _hourIndex, .Span, .BlockLength, lstPeriods)
        End With
        ' Only the location is applied, because of BoundsSpecified.Location, so the zero width and
        ' height are ignored. The strip sits 35 pixels lower outside capture mode.
        _timeStrip.SetBounds(120 - _stripIndex, If(Global.AppSettings.ControlHelpers.CaptureInProgress, 0, 35), 0, 0, BoundsSpecified.Location)
        _timeStrip.Parent = GetTimeStripParent()
        _timeStrip.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

        ' A holiday day gets a red instruction label. The text ending differs depending on whether
        ' the date has a PubHols entry. _includePublicHolidays is only ever set to True here.
        If lstPHParts.Count > 0 Then
            If _comodFiles.PubHols.PubHolEntry(datDay) Is Nothing Then
                lblInstruct.Text = LookupById(621578) & Format(BaseDate.AddDays(_dayOffset), LookupById(621676)) & LookupById(621740)
            Else
                lblInstruct.Text = LookupById(621578) & Format(BaseDate.AddDays(_dayOffset), LookupById(621676)) & LookupById(621700)
            End If
            lblInstruct.BackColor = Color.DarkRed
            lblInstruct.ForeColor = Color.White
            _includePublicHolidays = True
        Else
            lblInstruct.Text = LookupById(621578) & Format(BaseDate.AddDays(_dayOffset), LookupById(621676)) & Global.StringTable.StringTable.GetMessageText(24932)
        End If

        If _comodFiles.GarviDex.UsingRalderex Then
            If _comodFiles.LocOpts.ProcessSalesOnThisPC Then
                GetReloadSalesButton(Me).Visible = True
            End If
        End If

        If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
            ' mbInitialising is held True while the saved radio choice is restored. Enum values
            ' without a case leave every radio unchanged.
            mbInitialising = True

            Dim enmValue As modEnums.enmEndOfDayOpts = _comodFiles.LocOpts.Time.LastSelectedEndOfDayOption

            Select Case enmValue
                Case modEnums.enmEndOfDayOpts.SHOW_ALL
                    GetShowAllStaffRadio(Me).Checked = True

                Case modEnums.enmEndOfDayOpts.HIDE_MATCH_ROSTER
                    GetShowExceptionsRadio(Me).Checked = True

                Case modEnums.enmEndOfDayOpts.HIDE_NO_PAY
                    GetHideNoPayRadio(Me).Checked = True

            End Select

            mbInitialising = False
        End If

        ' With no department filter, the bookmark is looked up under the empty department key.
        ' Otherwise the first filter entry is used.
        Dept = ""
        If msDepartmentFilter.Count > 0 Then
            Dept = msDepartmentFilter(0)
        End If

        bkmDept = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(Dept).Bookmark

        ResetScrollPosition()
        RefreshStaffCount()

        If bkmDept.StaffCode <> "" Then
            ' The bookmarked staff member is scrolled to the top only when there are more lines
            ' than visible rows. If the code is not in the list, the position stays reset.
            If VisibleLineCount > SHIFT_SELECTOR_COUNT Then
                lstStaffCodes = BuildStaffList()
                For intLine As Integer = 0 To lstStaffCodes.Count - 1
                    If lstStaffCodes(intLine) = bkmDept.StaffCode Then
                        miTopVisibleLine = intLine
                        mbIgnoreScroll = True
                        ' Maximum is set before Value because a ScrollBar rejects a Value outside
                        ' Minimum to Maximum. mbIgnoreScroll is held True around both assignments.
                        GetMainScrollBar(Me).Maximum = miTopVisibleLine
                        GetMainScrollBar(Me).Value = miTopVisibleLine
                        mbIgnoreScroll = False
                        Exit For
                    End If
                Next
            End If
        End If

        If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
            RefreshMe(True)
        End If

        bkmDept = Nothing

        ' Day notes are rebuilt after the refresh, and the caller's ProcessLeaveIntoRoster flag is
        ' passed through.
        RebuildDayNotes(ProcessLeaveIntoRoster)

        pnlhidelabels.Visible = False

        If Global.ClockOn.Rules.ClockOnHelpers.IsDeptPromptEnabled() Then
            If _comodFiles.Depts.Items.Count > 0 Then
                GetHideLabelsPanel(Me).Visible = True
                With cmbShowDept
                    ' The handler is detached while the list is refilled and index 0 is selected,
                    ' so RedrawClockTimes does not run during setup. It is reattached afterwards.
                    ' Item 0 is the all-departments entry, and department names follow in order.
                    RemoveHandler cmbShowDept.SelectedIndexChanged, AddressOf RedrawClockTimes
                    .Items.Clear()
                    .Items.Add(LookupById(621808))
                    For intDept As Integer = 0 To _comodFiles.Depts.Items.Count - 1
                        .Items.Add(_comodFiles.Depts.Items(intDept).Name)
                    Next
                    .SelectedIndex = 0
                    AddHandler cmbShowDept.SelectedIndexChanged, AddressOf RedrawClockTimes
                End With
            End If
        End If

        cboSort.Items.Clear()
        cboSort.Items.Add(LookupById(619076))
        cboSort.Items.Add(Global.StringTable.StringTable.GetMessageText(270124))
        cboSort.Items.Add(Global.StringTable.StringTable.GetMessageText(245464))
        cboSort.Items.Add(Global.StringTable.StringTable.GetMessageText(25432))
        cboSort.Items.Add(LookupById(257944))
        cboSort.Items.Add(LookupById(621846))
        ' The department sort option exists only when departments are defined. Without it, every
        ' later option moves up one index.
        If _comodFiles.GarviDex.Departments.Count > 0 Then
            cboSort.Items.Add(LookupById(44968))
        End If
        cboSort.Items.Add(Global.StringTable.StringTable.GetMessageText(619120))
        cboSort.Items.Add(LookupById(619144))
        cboSort.Items.Add(LookupById(304398))

        ' _isPrinting is held True while the first option is selected. The explicit handler call
        ' below then applies the sort once, whether or not the index actually changed.
        _isPrinting = True
        cboSort.SelectedIndex = 0
        _isPrinting = False

        cboSort_SelectedIndexChanged(Nothing, New EventArgs())

        RefreshMe(True)

        ' Previous is disabled on the first day of the period. Next is disabled on its last day,
        ' which is index 6 weekly or 13 fortnightly.
        GetPreviousDayButton(Me).Enabled = miDayIndexBase14 <> 0
        GetNextDayButton(Me).Enabled = Not (miDayIndexBase14 = If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6))

        ' Users with this permission who are not admins are only told that the day is confirmed;
        ' the form stays open.
        If IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) Then
            If Not _comodFiles.Access.IsAdmin() Then
                If DayIsConfirmed Then
                    ShowMessageBox(Me, LookupById(621886), LookupById(143256), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            End If
        End If

        UpdateProcessedState()

        ' When the caller passes False, refreshes stay blocked after this method returns.
        If UnblockCallsToRefreshMeAtEnd = True Then
            UnblockCallsToRefreshMe(True, False)
        End If

    End Sub


End Class
End Namespace
