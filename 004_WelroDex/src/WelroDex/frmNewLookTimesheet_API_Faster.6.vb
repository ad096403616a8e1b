' Handles the submit click on a timesheet form: it gathers the current user's timesheet, clock
' times and roster, runs the award interpreter over them and shows the collated pay rows for
' review before submitting. Control passes through a chain of gates: a read-only shortcut, an
' unsaved-changes prompt, an end-of-day or date confirmation, and data validation. Each failed
' gate calls ShowParentOptions(True, False) and UpdateDepartmentSelection(False, False), then
' exits. The shared form fields (_timesheet, _originalTimesheet, _payGroup, _startDate,
' _timesheetSource) are reloaded and rewritten in a fixed order: reload, strip the user's own
' shifts, refill the days from roster and clock times, then interpret.
Namespace WelroDex
    Partial Public Class frmNewLookTimesheet_API_Faster
        Inherits System.Windows.Forms.Form
        Implements _comodMain.iSubmitTimesheetForm, frmNewLookTimesheet_API.INewLookTimesheet

        ''' <summary>
        ''' Handles the submit click and ends with either a pre-submit view or a restored form.
        ''' </summary>
        Private Sub OnSubmitClicked(sender As Object, e As EventArgs)
            ' For both confirm methods, the submit, adjustments and mark-already-sent buttons are
            ' hidden before any work starts; the same Select runs again once the work is done.
            Select Case _comodFiles.LocOpts.Time.Submitting.Method
                Case modEnums.enmSubmittingMethod.CONFIRM_THEN_SUBMIT, modEnums.enmSubmittingMethod.CONFIRM_BUT_DONT_SUBMIT
                    SetControlVisible(GetSubmitButton(Me), False)
                    SetControlVisible(GetAdjustmentsButton(Me), False)
                    SetControlVisible(nbtMarkAlreadySent, False)
            End Select

            ' Every early exit below undoes these two calls with ShowParentOptions(True, False)
            ' and UpdateDepartmentSelection(False, False).
            ShowParentOptions(True, True)
            UpdateDepartmentSelection(True, True)

            ' A read-only timesheet is loaded stand-alone and shown as collated rows, without
            ' prompts, validation or award recalculation.
            If _isReadOnly Then
                Using readOnlyWaiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                    If Not _comodSerialise.StandAloneReadTimesheet(Me, Cloud.Session.modSession.Username, _startDate, _originalTimesheet, _timesheet, Nothing, True, False, True) Then
                        ShowParentOptions(True, False)
                        UpdateDepartmentSelection(False, False)
                        Exit Sub
                    End If
                    ' _payGroup is kept in the old format; the editable path converts it back with
                    ' ConvertFromOldPayGroupFormat before building the base timesheet.
                    _payGroup = ToOldPayGroupFormat(_timesheet.PayGroups)
                    ShowPreSubmit(AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(_timesheet))
                    SetControlVisible(GetCalcPanel(Me), False)
                End Using
                Exit Sub
            End If

            Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                ' On unsaved editor changes, Cancel aborts, No carries on without confirming, and
                ' Yes confirms the selected day first.
                If IsEditorChanged(_timesheetSource) Then
                    Dim saveAnswer As DialogResult = WelroDex.MessageBox.modMessageBox.Show(Me, LookupValue(625482), StringTable.StringTable.GetMessageText(625590), MessageBoxButtons.YesNoCancel)
                    If saveAnswer = DialogResult.Cancel Then
                        ShowParentOptions(True, False)
                        UpdateDepartmentSelection(False, False)
                        Exit Sub
                    End If
                    If saveAnswer = DialogResult.Yes Then
                        ' keepDayState is true when the selected day carries no editor flag; it is
                        ' passed to TryConfirmDay and, on success, marks that day's button as
                        ' Confirmed.
                        Dim keepDayState As Boolean = Not HasEditorFlag(_timesheetSource, GetSelectedIndex(GetScreenDays(Me)))
                        If Not _timesheetSource.TryConfirmDay(keepDayState, False, _originalTimesheet, _timesheet) Then
                            ShowParentOptions(True, False)
                            UpdateDepartmentSelection(False, False)
                            Exit Sub
                        End If
                        If keepDayState Then
                            SetComboItem(GetScreenDays(Me), GetSelectedIndex(GetScreenDays(Me)), ClientControls.ButtonListPanel.ButtonRole.Confirmed)
                        End If
                    End If
                End If

                ' In end-of-day-by-department mode, an empty summary skips this whole block.
                ' DefaultButton2 makes No the default, and only an explicit Yes proceeds.
                If _comodFiles.GarviDex.EndOfDayByDepartment Then
                    Dim departmentSummary As String = BuildDepartmentSummary()
                    If CompareStrings(departmentSummary, "", False) <> 0 Then
                        Dim departmentAnswer As DialogResult = MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupValue(988178) & departmentSummary & StringTable.StringTable.GetMessageText(988286), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing)
                        If departmentAnswer <> DialogResult.Yes Then
                            ShowParentOptions(True, False)
                            UpdateDepartmentSelection(False, False)
                            Exit Sub
                        End If
                        ' Validation runs here and again after the If block, so this branch
                        ' validates twice before the timesheet is locked.
                        If Not ValidateInData() Then
                            ShowParentOptions(True, False)
                            UpdateDepartmentSelection(False, False)
                            Exit Sub
                        End If
                        ' The editor is marked unchanged and set read-only, then every day button
                        ' is switched to Finalised.
                        _timesheetSource.Changed = False
                        _timesheetSource.SetReadOnly(True, LookupValue(983172))
                        ' The upper bound is 13 for a fortnightly timesheet (14 buttons) and 6
                        ' otherwise (7 buttons).
                        For dayButton As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                            SetComboItem(scrDays, dayButton, ClientControls.ButtonListPanel.ButtonRole.Finalised)
                        Next
                        CType(GetFinaliseLabel(Me), ButtonBase).Text = LookupValue(982756)
                        ' The finalise control is enabled unless the user is denied reviewing
                        ' confirmed end of day; administrators get it either way.
                        SetControlEnabled(GetFinaliseLabel(Me), Not IsPermissionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) OrElse IsAdministrator(_comodFiles.Access))
                    End If
                Else
                    ' Outside department mode, a non-empty date header needs a Yes confirmation;
                    ' an empty header skips the prompt.
                    Dim dateHeader As String = BuildDateHeader()
                    If CompareStrings(dateHeader, "", False) <> 0 Then
                        Dim dateAnswer As DialogResult = MessageDialogs.MessageBoxCompat.ShowMessage(Me, JoinThreeStrings(LookupValue(988178), dateHeader, LookupValue(988286)), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing)
                        If dateAnswer <> DialogResult.Yes Then
                            ShowParentOptions(True, False)
                            UpdateDepartmentSelection(False, False)
                            Exit Sub
                        End If
                    End If
                End If

                If Not ValidateInData() Then
                    ShowParentOptions(True, False)
                    UpdateDepartmentSelection(False, False)
                    Exit Sub
                End If

                ' The submit grid is hidden, progress reset to 0 and the calc panel shown. Pending
                ' events are processed so these changes paint before the long calculation begins.
                ngrSubmit.Visible = False
                SetProgressValue(GetCalcButton(Me), 0)
                CType(GetCalcButton(Me), Control).Refresh()
                CType(GetCalcPanel(Me), Control).Visible = True
                ProcessPendingEvents()

                ' Reloads _originalTimesheet and _timesheet, which are refilled from roster and
                ' clock data below.
                _comodSerialise.ReadSubmitted(Nothing, Cloud.Session.modSession.Username, _startDate, App.RosterHelpers.CurrentStaff, _originalTimesheet, _timesheet, Nothing, False, True, False)

                ' Removes the logged-in user's own shift from each day. For example, if staff
                ' entry 3 has the username's code and day 2 holds that code's shift at index 0,
                ' that shift is removed; an index of -1 means there is nothing to remove.
                For dayIndex As Integer = 0 To _timesheet.Days.Count - 1
                    For staffIndex As Integer = 0 To App.RosterHelpers.CurrentStaff.Count - 1
                        If StringsEqual(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(staffIndex).Code) Then
                            Dim shiftDate As DateTime = _startDate.AddDays(dayIndex)
                            Dim shiftIndex As Integer = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(_timesheet.Days(shiftDate), App.RosterHelpers.CurrentStaff(staffIndex).Code)
                            If shiftIndex <> -1 Then
                                CType(GetDayEntry(_timesheet.Days, shiftDate), ObsaTo.Core.Timesheet.Day).Shifts.RemoveAt(shiftIndex)
                            End If
                        End If
                    Next
                Next

                ' RefreshProgress is attached here and detached right after
                ' AllocateAllPaidShiftsToPayMinutes, so progress reaches the calc button only
                ' during allocation.
                Dim awardInterpreter As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(_timesheet)
                AddProgressHandler(awardInterpreter, New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter.ProgressChangedEventHandler(AddressOf RefreshProgress))

                ' staffDay is clock info for the day just after the period: _startDate + 14 when
                ' fortnightly, + 7 otherwise.
                Dim staffDay As clClockTimes.clDay = GetClockInfoForDay(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff, _startDate.AddDays(ToDoubleValue(IfValue(_comodFiles.GarviDex.FortnightlyTimesheet, 14, 7))), False)
                Dim clockTimes As clClockTimes = Nothing
                Dim secondWeekClockTimes As clClockTimes = Nothing
                Dim apiClockTimes As ObsaTo.Core.ClockTimes = Nothing

                ' Clock times are read for the whole period. The first week is converted for days
                ' 0 to 6, and the second week for days 7 to 13 only when fortnightly; if the read
                ' fails, both stay Nothing.
                If ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, Cloud.Session.modSession.Username, _startDate, _startDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 14, 7)), Nothing, apiClockTimes, False, False) Then
                    clockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(apiClockTimes, _startDate, _startDate.AddDays(6))
                    If _comodFiles.GarviDex.FortnightlyTimesheet Then
                        secondWeekClockTimes = ConvertClockTimesForRange(apiClockTimes, _startDate.AddDays(7), _startDate.AddDays(13))
                    End If
                End If

                ' When clock times also come from an external location, they are read under a
                ' separate username and merged per staff member into each week's clock times.
                If _comodFiles.GarviDex.ReadClockTimesFromExternalLocation Then
                    Dim externalClockTimes As ObsaTo.Core.ClockTimes = Nothing
                    ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, _comodFiles.GarviDex.ExternalClockFileUsername, _startDate, _startDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 14, 7)), Nothing, externalClockTimes, False, False)
                    Dim externalWeek As clClockTimes = ConvertClockTimesForWeek(externalClockTimes, _startDate.AddDays(7))
                    clockTimes = MergeStaffClockTimes(App.RosterHelpers.CurrentStaff, clockTimes, externalWeek)
                    If _comodFiles.GarviDex.FortnightlyTimesheet Then
                        Dim externalSecondWeek As clClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(externalClockTimes, _startDate.AddDays(14))
                        secondWeekClockTimes = MergeStaffClockTimes(App.RosterHelpers.CurrentStaff, secondWeekClockTimes, externalSecondWeek)
                    End If
                End If

                Dim roster As ObsaTo.Core.Roster = Nothing
                ' The roster is read from _startDate. A fortnightly timesheet with a weekly roster
                ' reads the following week too and attaches it through SetSecondWeek.
                _comodSerialise.ReadRoster(Me, _startDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, roster, Nothing, Nothing, False, False, False, True, True, False)

                If _comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not _comodFiles.GarviDex.FortnightlyRoster Then
                    Dim secondWeekRoster As ObsaTo.Core.Roster = Nothing
                    _comodSerialise.ReadRoster(Me, _startDate.AddDays(7), App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, secondWeekRoster, Nothing, Nothing, False, False, False, True, True, False)
                    RosterUtilsv2_0.modAPIRosterv2_0.SetSecondWeek(roster, secondWeekRoster, _comodFiles.StaffAPI)
                End If

                ' Fourteen day offsets (0 to 13) are filled whatever the fortnightly setting.
                ' Overlapping shifts are removed from each day right after that day is updated.
                For dayOffset As Integer = 0 To 13
                    TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(_timesheet, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, New List(Of String), _startDate, dayOffset, roster, clockTimes, secondWeekClockTimes, False, False, staffDay, _comodFiles.GarviDex, _comodFiles.SiteSettings, _comodFiles.Groups.GetPayGroupAt(_startDate), Nothing)
                    _timesheetSource.RemoveOverlappingShifts(_timesheet, _startDate.AddDays(dayOffset))
                Next

                Dim payGroup As ObsaTo.Core.PayGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(_payGroup)
                ' The weekly flag passed is the negation of FortnightlyTimesheet, and the
                ' converted pay group feeds the base timesheet used by the interpreter.
                Dim baseTimesheet As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, _startDate, _endDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Cloud.Session.modSession.Username, Not _comodFiles.GarviDex.FortnightlyTimesheet, payGroup, "", "")
                ' The award comes from UseCustomisedAwardFromTimesheetOrServer, with the batch
                ' item keyed by "" supplied as the server-side candidate.
                Dim award As ObsaTo.Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
                Dim collatedRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow) = awardInterpreter.AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, _startDate, True, ShowFormCentered(Me, _startDate, True), Nothing, baseTimesheet, False, Not _comodFiles.GarviDex.FortnightlyTimesheet, award, False, False, True)
                RemoveProgressHandler(awardInterpreter, New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter.ProgressChangedEventHandler(AddressOf RefreshProgress))

                ' Rows are visited by position. The first shown staff row without a pay group
                ' triggers a message naming that staff member, then the submit grid is restored,
                ' the calc panel hidden and the handler exits.
                For rowIndex As Integer = 0 To CountCollatedRows(collatedRows.Keys) - 1
                    Dim row As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = collatedRows(collatedRows.Keys.ElementAtOrDefault(rowIndex))
                    If ShouldShowOnTimesheet(App.RosterHelpers.CurrentStaff, row.StaffCode, False) Then
                        If GetPayGroupFor(App.RosterHelpers.CurrentStaff, row.StaffCode, _payGroup) Is Nothing Then
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, JoinThreeStrings(StringTable.StringTable.GetMessageText(983560), _comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, row.StaffCode, True, False, "", False), LookupValue(983606)), MsgBoxStyle.OkOnly, Nothing)
                            SetControlVisible(ngrSubmit, True)
                            CType(GetCalcPanel(Me), Control).Visible = False
                            ShowParentOptions(True, False)
                            UpdateDepartmentSelection(False, False)
                            Exit Sub
                        End If
                    End If
                Next

                ' When ValidateAdjustments returns true, a message is shown, but processing still
                ' continues to the pre-submit view.
                If TimesheetUtilsv2_0.modAPITimesheetv2_0.ValidateAdjustments(_timesheet) Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupValue(983690), MsgBoxStyle.OkOnly, Nothing)
                End If

                ' The collated rows from the interpreter are shown for review; submission itself
                ' is not done here.
                ShowPreSubmit(collatedRows)
            End Using

            ' After the overlay is disposed, the calc panel is hidden and the button hiding for
            ' the confirm methods is applied again, after ShowPreSubmit has run.
            SetControlVisible(GetCalcPanel(Me), False)
            Select Case _comodFiles.LocOpts.Time.Submitting.Method
                Case modEnums.enmSubmittingMethod.CONFIRM_THEN_SUBMIT, modEnums.enmSubmittingMethod.CONFIRM_BUT_DONT_SUBMIT
                    SetControlVisible(GetSubmitButton(Me), False)
                    SetControlVisible(GetAdjustmentsButton(Me), False)
                    SetControlVisible(GetMarkAlreadySentButton(Me), False)
            End Select
        End Sub

    End Class
End Namespace
