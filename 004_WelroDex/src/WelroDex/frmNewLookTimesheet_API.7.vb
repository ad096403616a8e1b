' Handles the click that takes a reviewed timesheet to the pre-submit view. In read-only mode it
' only reloads the stored timesheet and shows its collated rows. Otherwise it first settles
' unsaved edits, then any end-of-day or shift-summary warnings, then validation. After that it
' reloads the timesheet, refills it from clock times and rosters, and runs the award interpreter
' to collate pay rows. Those rows are checked for pay groups and minimum hours before being shown.
' The opening NotifyParentForm/RefreshDepartments calls with True arguments are matched on each
' abort path by the same pair with False, before Exit Sub.
Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm, INewLookTimesheet

    Private Sub SubmitReviewedTimesheet_Click(sender As Object, e As EventArgs)

        Dim submittingMethod As modEnums.enmSubmittingMethod
        Dim interpreter As AwardUtilsv2_0.modAPIAwardv2_0.Interpreter
        Dim clockDay As clClockTimes.clDay
        Dim clockTimesWeek1 As clClockTimes
        Dim clockTimesWeek2 As clClockTimes
        Dim clockTimes As ObsaTo.Core.ClockTimes
        Dim roster As ObsaTo.Core.Roster
        Dim payGroup As ObsaTo.Core.PayGroup
        Dim baseTimesheet As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS
        Dim customisedAward As ObsaTo.Core.CustomisedAward
        Dim collatedRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
        Dim markConfirmed As Boolean
        Dim departmentHeader As String
        Dim departmentResult As DialogResult
        Dim lastButtonIndex As Integer
        Dim buttonIndex As Integer
        Dim shiftSummary As String
        Dim dayIndex As Integer
        Dim lastStaffIndex As Integer
        Dim staffIndex As Integer
        Dim dayDate As DateTime
        Dim shiftIndex As Integer
        Dim externalClockTimes As ObsaTo.Core.ClockTimes
        Dim externalWeek1 As clClockTimes
        Dim externalWeek2 As clClockTimes
        Dim secondWeekRoster As ObsaTo.Core.Roster
        Dim rosterDayIndex As Integer
        Dim lastRowIndex As Integer
        Dim rowIndex As Integer
        Dim collatedRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow
        Dim staffBelowMinHours As List(Of String)
        Dim lastStaffItemIndex As Integer
        Dim staffItemIndex As Integer
        Dim staffItem As ObsaTo.Core.StaffListItem
        Dim staffFullName As String
        Dim staffRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow
        Dim workedMinutes As Integer
        Dim lastRowDayIndex As Integer
        Dim rowDayIndex As Integer
        Dim warningNames As String
        Dim lastNameIndex As Integer
        Dim nameIndex As Integer
        Dim methodAfterSubmit As modEnums.enmSubmittingMethod
        Dim lastDayIndex As Integer
        Dim saveChangesResult As DialogResult
        Dim submitted As clSubmitted
        Dim shiftSummaryResult As DialogResult
        Dim otherClockTimes As ObsaTo.Core.ClockTimes
        Dim legacyRoster1 As SolriNia.Core.Roster
        Dim legacyRoster2 As SolriNia.Core.Roster
        Dim otherRoster As ObsaTo.Core.Roster
        Dim rosterFile As clRoster
        Dim rosterAdded As Boolean
        Dim errorMessage As String

        submittingMethod = _comodFiles.LocOpts.Time.Submitting.Method

        ' A method of 0 or CONFIRM_BUT_DONT_SUBMIT hides the submit, adjustments and
        ' mark-already-sent buttons up front; the same check is repeated at the end because the
        ' submit button's visibility is reset there.
        If submittingMethod = 0 OrElse submittingMethod = modEnums.enmSubmittingMethod.CONFIRM_BUT_DONT_SUBMIT Then

            SetControlVisible(GetSubmitButton(Me), False)
            SetControlVisible(GetAdjustmentsButton(Me), False)
            CType(GetMarkAlreadySentButton(Me), Control).Visible = False

        End If

        NotifyParentForm(True, True)

        RefreshDepartments(True, True)

        ' Read-only mode skips all recalculation: rows are collated straight from the stored
        ' timesheet, and the method returns whether or not the read succeeds.
        If _isReadOnly Then

            Using readOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)

                submitted = Nothing

                If _comodSerialise.StandAloneReadTimesheet(Me, Cloud.Session.modSession.Username, StartDate, _originalTimesheet, _timesheet, submitted, True, False, True) Then

                    ' The form-level _payGroup is refreshed from the loaded timesheet's pay groups
                    ' so later code works from the same legacy-format group.
                    _payGroup = CType(ConvertPayGroupToLegacyFormat(_timesheet.PayGroups), clGroups.clPayGroup)

                    ShowPreSubmitView(AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(_timesheet))

                    SetControlVisible(pnlCalc, False)

                Else

                    NotifyParentForm(True, False)

                    RefreshDepartments(False, False)

                End If

            End Using

            Exit Sub

        End If

        Using waitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)

            If _timesheetSource.Changed Then

                ' Unsaved edits give a three-way choice: Cancel aborts, Yes confirms or unconfirms
                ' the selected day, No carries on without touching confirmation.
                saveChangesResult = ShowMessageWithButtons(Me, LookupByIndex(625482), LookupByIndex(625590), MessageBoxButtons.YesNoCancel)

                If saveChangesResult = DialogResult.Cancel Then

                    NotifyParentForm(True, False)

                    RefreshDepartments(False, False)

                    Exit Sub

                End If

                If saveChangesResult = DialogResult.Yes Then

                    ' The flag is the opposite of the selected day's current state, so an
                    ' unconfirmed day becomes confirmed; only that direction also marks the day's
                    ' button as Confirmed below.
                    markConfirmed = Not _timesheetSource.IsDayConfirmed(GetSelectedIndex(GetScrDays(Me)))

                    If Not _timesheetSource.TryConfirmDay(markConfirmed, False, _originalTimesheet, _timesheet) Then

                        NotifyParentForm(True, False)

                        RefreshDepartments(False, False)

                        Exit Sub

                    End If

                    If markConfirmed Then

                        ApplyRowAction(scrDays, GetSelectedIndex(GetScrDays(Me)), ClientControls.ButtonListPanel.ButtonRole.Confirmed)

                    End If

                End If

            End If

            ' With end-of-day by department, a non-empty department header means there is
            ' something to warn about; an empty header skips this whole block, including the
            ' locking.
            If _comodFiles.GarviDex.EndOfDayByDepartment Then

                departmentHeader = BuildDepartmentHeader()

                If CompareStrings(departmentHeader, "", False) <> 0 Then

                    ' DefaultButton2 makes No the default, and any answer other than Yes,
                    ' including Cancel, aborts.
                    departmentResult = MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatThreeStrings(LookupByIndex(983374), departmentHeader, LookupByIndex(983500))), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing)

                    If departmentResult <> DialogResult.Yes Then

                        NotifyParentForm(True, False)

                        RefreshDepartments(False, False)

                        Exit Sub

                    End If

                    If Not ValidateEntries() Then

                        NotifyParentForm(True, False)

                        RefreshDepartments(False, False)

                        Exit Sub

                    End If

                    ' Once validated, the timesheet is marked unchanged and made read-only, so the
                    ' day buttons are locked next and the finalise button is relabelled.
                    _timesheetSource.Changed = False

                    _timesheetSource.SetReadOnly(True, CStr(LookupByIndex(983172)))

                    ' A fortnightly timesheet has 14 day buttons (indexes 0 to 13) and a weekly
                    ' one has 7 (0 to 6).
                    If LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate) Then
                        lastButtonIndex = 13
                    Else
                        lastButtonIndex = 6
                    End If

                    For buttonIndex = 0 To lastButtonIndex

                        ApplyRowAction(scrDays, buttonIndex, ClientControls.ButtonListPanel.ButtonRole.Locked)

                    Next

                    SetButtonText(GetNlbFinalise(Me), StringTable.StringTable.GetMessageText(982756))

                    ' When the DENY_REVIEW_CONFIRMED_END_OF_DAY check passes, only admins get an
                    ' enabled finalise button; otherwise it is enabled for everyone.
                    If IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) Then
                        SetEnabled(nlbFinalise, _comodFiles.Access.IsAdmin())
                    Else
                        SetEnabled(nlbFinalise, True)
                    End If

                End If

            Else

                ' Without department mode the shift summary plays the same role: a non-empty
                ' summary needs an explicit Yes, and an empty one lets the submission go ahead
                ' without a prompt.
                shiftSummary = BuildShiftSummary()

                If CompareStrings(shiftSummary, "", False) <> 0 Then

                    shiftSummaryResult = MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatThreeStrings(LookupByIndex(983374), shiftSummary, StringTable.StringTable.GetMessageText(983500))), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing)

                    If shiftSummaryResult <> DialogResult.Yes Then

                        NotifyParentForm(True, False)

                        RefreshDepartments(False, False)

                        Exit Sub

                    End If

                End If

            End If

            If Not ValidateEntries() Then

                NotifyParentForm(True, False)

                RefreshDepartments(False, False)

                Exit Sub

            End If

            ' The grid is hidden and the progress bar reset and shown before the long calculation.
            ' DoEvents lets the panel paint while the loop below runs on the UI thread.
            ngrSubmit.Visible = False

            SetProgressValue(GetCalcButton(Me), 0)

            RefreshControl(npbCalc)

            CType(GetCalcPanel(Me), Control).Visible = True

            Application.DoEvents()

            submitted = Nothing

            ' The timesheet is reloaded into _originalTimesheet and _timesheet, so everything
            ' after this works from freshly read data rather than the on-screen copy.
            _comodSerialise.ReadSubmitted(Nothing, Cloud.Session.modSession.Username, StartDate, App.RosterHelpers.CurrentStaff, _originalTimesheet, _timesheet, submitted, False, True, False)

            lastDayIndex = _timesheet.Days.Count - 1

            ' Removes the logged-in user's own shift from every day. Only staff whose code matches
            ' the session username qualify, and day index n maps to StartDate plus n days. For
            ' example, index 3 removes that user's shift on the fourth day; FindShiftIndex
            ' returning -1 means there is nothing to remove.
            For dayIndex = 0 To lastDayIndex

                lastStaffIndex = App.RosterHelpers.CurrentStaff.Count - 1

                For staffIndex = 0 To lastStaffIndex

                    If CompareTextValues(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(staffIndex).Code) Then

                        dayDate = StartDate.AddDays(dayIndex)

                        shiftIndex = FindShiftIndex(_timesheet.Days(dayDate), App.RosterHelpers.CurrentStaff(staffIndex).Code)

                        If shiftIndex <> -1 Then

                            CType(GetDayAtDate(_timesheet.Days, dayDate), ObsaTo.Core.Timesheet.Day).Shifts.RemoveAt(shiftIndex)

                        End If

                    End If

                Next

            Next

            interpreter = New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(_timesheet)

            ' Progress events from the interpreter drive RefreshView until the handler is detached
            ' right after allocation.
            AddHandler interpreter.ProgressChanged, AddressOf RefreshView

            ' Clock information is taken for the day just past the period; the offset is chosen
            ' between 14 and 7 by the fortnightly check.
            clockDay = CType(GetClockInfoForDay(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff, StartDate.AddDays(CDbl(SelectByCondition(LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), 14, 7))), False), clClockTimes.clDay)

            clockTimesWeek1 = Nothing
            clockTimesWeek2 = Nothing
            clockTimes = Nothing

            otherClockTimes = Nothing

            ' Clock times are read for 7 or 14 days from StartDate. Week 1 always covers days 0 to
            ' 6, and week 2 covers days 7 to 13 only for a fortnightly timesheet. If the read
            ' fails, both weeks stay Nothing.
            If ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, Cloud.Session.modSession.Username, StartDate, StartDate.AddDays(If(Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate), 7, 14)), otherClockTimes, clockTimes, False, False) Then

                clockTimesWeek1 = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(clockTimes, StartDate, StartDate.AddDays(6))

                If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate) Then

                    clockTimesWeek2 = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(clockTimes, StartDate.AddDays(7), StartDate.AddDays(13))

                End If

            End If

            ' When an external clock source is configured, its times are read under
            ' ExternalClockFileUsername and merged per current staff into week 1 and, if
            ' fortnightly, week 2.
            If _comodFiles.GarviDex.ReadClockTimesFromExternalLocation Then

                externalClockTimes = Nothing

                otherClockTimes = Nothing

                ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, _comodFiles.GarviDex.ExternalClockFileUsername, StartDate, StartDate.AddDays(If(Not LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), 7, 14)), otherClockTimes, externalClockTimes, False, False)

                externalWeek1 = CType(ConvertClockTimesForPrinting(externalClockTimes, StartDate.AddDays(7)), clClockTimes)

                clockTimesWeek1 = CType(MergeClockTimes(App.RosterHelpers.CurrentStaff, clockTimesWeek1, externalWeek1), clClockTimes)

                If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate) Then

                    externalWeek2 = CType(ConvertClockTimesForPrinting(externalClockTimes, StartDate.AddDays(14)), clClockTimes)

                    clockTimesWeek2 = CType(MergeClockTimes(App.RosterHelpers.CurrentStaff, clockTimesWeek2, externalWeek2), clClockTimes)

                End If

            End If

            ' Every output argument of ReadRoster is cleared before the call, so nothing left from
            ' earlier runs leaks into the result.
            roster = Nothing

            legacyRoster1 = Nothing
            legacyRoster2 = Nothing
            otherRoster = Nothing
            rosterFile = Nothing
            rosterAdded = False

            _comodSerialise.ReadRoster(Me, StartDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, legacyRoster1, legacyRoster2, roster, otherRoster, rosterFile, False, False, rosterAdded, True, True, False)

            ' A fortnightly timesheet with a weekly roster needs a second read starting 7 days
            ' later, joined onto the first roster with SetSecondWeek.
            If LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate) Then

                If Not _comodFiles.GarviDex.FortnightlyRoster Then

                    secondWeekRoster = Nothing

                    legacyRoster2 = Nothing
                    legacyRoster1 = Nothing
                    otherRoster = Nothing
                    rosterFile = Nothing
                    rosterAdded = False

                    _comodSerialise.ReadRoster(Me, StartDate.AddDays(7), App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, legacyRoster2, legacyRoster1, secondWeekRoster, otherRoster, rosterFile, False, False, rosterAdded, True, True, False)

                    RosterUtilsv2_0.modAPIRosterv2_0.SetSecondWeek(roster, secondWeekRoster, _comodFiles.StaffAPI)

                End If

            End If

            ' UpdateDay runs for all 14 day indexes whatever the timesheet length, filling each
            ' day from roster and clock data.
            For rosterDayIndex = 0 To 13

                TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(_timesheet, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, New List(Of String), StartDate, rosterDayIndex, roster, clockTimesWeek1, clockTimesWeek2, False, False, clockDay, _comodFiles.GarviDex, _comodFiles.SiteSettings, _comodFiles.Groups.GetPayGroupAt(StartDate), Nothing)

            Next

            ' The legacy pay group is converted back to the new format for looking up the base
            ' timesheet.
            payGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(_payGroup)

            errorMessage = ""

            baseTimesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, StartDate, EndDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Cloud.Session.modSession.Username, Not _comodFiles.GarviDex.FortnightlyTimesheet, payGroup, errorMessage, "")

            ' The customised award stored with the timesheet or the one from the server feeds the
            ' allocation below, together with the base timesheet.
            customisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

            ' Allocation turns all paid shifts into pay minutes and returns collated rows, which
            ' are looked up by staff code further down.
            collatedRows = interpreter.AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, StartDate, True, App.RosterHelpers.GetTimesheetForDate(Me, StartDate, True), Nothing, baseTimesheet, False, Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate), customisedAward, False, False, True)

            RemoveHandler interpreter.ProgressChanged, AddressOf RefreshView

            lastRowIndex = CountCollatedRows(collatedRows.Keys) - 1

            For rowIndex = 0 To lastRowIndex

                ' Rows are visited by position through their keys. Only staff who show on the
                ' timesheet are checked, and the first one without a pay group stops the
                ' submission with a message naming them.
                collatedRow = collatedRows(collatedRows.Keys.ElementAtOrDefault(rowIndex))

                If ShouldShowOnTimesheet(App.RosterHelpers.CurrentStaff, collatedRow.StaffCode, False) Then

                    If GetPayGroupForStaff(App.RosterHelpers.CurrentStaff, collatedRow.StaffCode, _payGroup) Is Nothing Then

                        errorMessage = ""

                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatThreeStrings(LookupByIndex(983560), _comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, collatedRow.StaffCode, True, False, errorMessage, False), StringTable.StringTable.GetMessageText(983606))), MsgBoxStyle.OkOnly, Nothing)

                        ' This abort also restores the submit grid and hides the calculation
                        ' panel, because both were switched at the start of the calculation.
                        SetControlVisible(GetSubmitGrid(Me), True)

                        pnlCalc.Visible = False

                        NotifyParentForm(True, False)

                        RefreshDepartments(False, False)

                        Exit Sub

                    End If

                End If

            Next

            ' A True result from ValidateAdjustments only shows a message; the submission still
            ' goes on.
            If TimesheetUtilsv2_0.modAPITimesheetv2_0.ValidateAdjustments(_timesheet) Then

                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(983690), MsgBoxStyle.OkOnly, Nothing)

            End If

            ' The minimum-hours check runs only for usernames in MinHoursWarningUsers, and only
            ' covers staff with MinHours set and above zero.
            If MinHoursWarningUsers.Contains(Cloud.Session.modSession.Username) Then

                staffBelowMinHours = New List(Of String)

                lastStaffItemIndex = GetStaffListCount(_comodFiles.StaffAPI.Items) - 1

                For staffItemIndex = 0 To lastStaffItemIndex

                    staffItem = _comodFiles.StaffAPI.Items(staffItemIndex)

                    If staffItem.MinHours.Set Then

                        If staffItem.MinHours.Value > 0.0F Then

                            staffFullName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(Cloud.Session.modSession.Username, staffItem, Not _comodFiles.LocOpts.ShowSurnameLast, False, _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XERO_API, False, False, False, False, False)

                            staffRow = Nothing

                            ' Minutes are summed over all days of the staff member's collated row
                            ' and compared with MinHours times 60. For example, MinHours 7.5 gives
                            ' 450 minutes, so a total of 440 lists the name.
                            If collatedRows.TryGetValue(CStr(GetStaffCode(staffItem)), staffRow) Then

                                workedMinutes = 0

                                lastRowDayIndex = staffRow.Days.Count() - 1

                                For rowDayIndex = 0 To lastRowDayIndex

                                    workedMinutes = workedMinutes + GetDayTotalMinutes(staffRow.Days(rowDayIndex))

                                Next

                                If Not (workedMinutes >= staffItem.MinHours.Value * 60.0F) Then

                                    If Not staffBelowMinHours.Contains(staffFullName) Then

                                        staffBelowMinHours.Add(staffFullName)

                                    End If

                                End If

                            Else

                                ' Staff with no collated row at all count as below minimum. Each
                                ' name is listed once.
                                If Not staffBelowMinHours.Contains(staffFullName) Then

                                    staffBelowMinHours.Add(staffFullName)

                                End If

                            End If

                        End If

                    End If

                Next

                If GetStringListCount(staffBelowMinHours) > 0 Then

                    ' The names are joined with message text 4824 between them and shown in one
                    ' combined warning.
                    warningNames = staffBelowMinHours(0)

                    lastNameIndex = GetStringListCount(staffBelowMinHours) - 1

                    For nameIndex = 1 To lastNameIndex

                        warningNames = warningNames & StringTable.StringTable.GetMessageText(4824) & staffBelowMinHours(nameIndex)

                    Next

                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatTwoStrings(LookupByIndex(983770), warningNames)), MsgBoxStyle.OkOnly, Nothing)

                End If

            End If

            ' The pre-submit view is shown while the waiting overlay is still up; an early Exit
            ' Sub inside the Using block still disposes the overlay.
            ShowPreSubmitView(collatedRows)

        End Using

        SetControlVisible(pnlCalc, False)

        ' The submit button appears only with SUBMIT_TIMESHEETS permission and either no
        ' department restriction or access to all departments. The method check after it can hide
        ' it again.
        SetControlVisible(GetSubmitButton(Me), _comodFiles.Access.Allowed(enumUserPerm.SUBMIT_TIMESHEETS) AndAlso (Not _comodFiles.Access.RestrictDepartments OrElse _comodFiles.Access.AllDepartmentsAccessible()))

        methodAfterSubmit = _comodFiles.LocOpts.Time.Submitting.Method

        If methodAfterSubmit = 0 OrElse methodAfterSubmit = modEnums.enmSubmittingMethod.CONFIRM_BUT_DONT_SUBMIT Then

            nbtSubmit.Visible = False

            SetControlVisible(GetAdjustmentsButton(Me), False)

            CType(GetMarkAlreadySentButton(Me), Control).Visible = False

        End If

    End Sub

End Class
End Namespace
