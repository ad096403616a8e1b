' Handles a timesheet form's end-of-day controls and its re-filtering by department. The finalise
' handler toggles the selected day between confirmed and editable states through
' _timesheetSource.TryConfirmDay. It then updates the day list's button role and the finalise
' caption, sends an audit record and decides whether the finalise-all control is shown.
' SwitchDepartments works in three modes, chosen by whether the submit panel is visible and
' whether the form is read-only. In editing mode it first resolves unsaved changes with a
' Yes/No/Cancel prompt.
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm, frmNewLookTimesheet_API.INewLookTimesheet

    ''' <summary>
    ''' The finalise button toggles on its own caption. On success the else branch makes the day
    ''' read-only, marks it Completed and sets the caption to the 982756 text, so the next click
    ''' takes the first branch, which makes the day editable and marks it Normal. Either branch
    ''' exits unchanged on a No to the multi-department prompt, and Using still disposes the
    ''' overlay.
    ''' </summary>
    Private Sub OnFinaliseClick(sender As Object, e As EventArgs)
        Dim strDetails As String
        Dim intDay As Integer
        Dim intLastDay As Integer

        Using New AppSettings.ControlHelpers.WaitingOverlay(CType(GetParentForm(Me), Form))
            ' Audit details are built before any state changes: caption, separator, the joined
            ' selected departments (empty when none are selected), separator, then the start date
            ' plus the editor row count, formatted with 12760. CountEditorRows is used throughout
            ' as the current day's index, so a Monday start with a count of 2 gives Wednesday's
            ' date.
            Dim strEvent As String = CStr(GetMemberName(GetCurrentMethod()))
            Dim strParts(4) As String
            strParts(0) = CStr(GetButtonText(nlbFinalise))
            strParts(1) = CStr(LookupValue(4832))
            strParts(2) = If(_departments.Count = 0, "", JoinSelectedNames())
            strParts(3) = CStr(LookupValue(4832))
            strParts(4) = _startDate.AddDays(CountEditorRows(_timesheetSource)).ToString(StringTable.GetMessageText(12760))
            strDetails = CStr(ConcatStrings(strParts))
            Dim strDepartments As String

            If CompareStrings(CType(GetFinaliseLabel(Me), ButtonBase).Text, LookupValue(982756), False) = 0 Then
                ' The prompt appears only when end-of-day is per department and more than one
                ' department is selected; names are joined with separator 4824.
                If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso CountStrings(_departments) > 1 Then
                    strDepartments = String.Join(CStr(LookupValue(4824)), _departments)

                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupValue(982780)) & strDepartments, MsgBoxStyle.YesNo, StringTable.GetMessageText(982928)) = System.Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If

                ' Clears the current day's editor flag before TryConfirmDay. Every later step
                ' needs TryConfirmDay to return True, so a failure leaves the caption, role and
                ' read-only state untouched.
                SetEditorFlagAt(_timesheetSource, CountEditorRows(_timesheetSource), False)

                If _timesheetSource.TryConfirmDay(True, IsValidCode(Cloud.Session.modSession.Username), _originalTimesheet, _timesheet) Then
                    ' Changed is cleared here only when RosterBridge does not support the user;
                    ' the other branch tests IsValidCode instead.
                    If Not RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username) Then
                        _timesheetSource.Changed = False
                    End If

                    SetEndOfDayReadOnly(_timesheetSource, False, "")
                    SetComboItem(GetScreenDays(Me), CountEditorRows(_timesheetSource), ClientControls.ButtonListPanel.ButtonRole.Normal)

                    ' Both branches send the same audit record, with the method name as the event.
                    modSportal.Send_BridaToAudit(Cloud.Session.modSession.Username, CStr(GetAccessUserName(_comodFiles.Access)), "", strEvent, strDetails, False)

                    SetButtonText(GetFinaliseLabel(Me), LookupValue(980948))
                    ' After reopening, the button stays enabled only for users allowed
                    ' COMPLETE_END_OF_DAY.
                    CType(GetFinaliseLabel(Me), Control).Enabled = IsPermissionAllowed(_comodFiles.Access, enumUserPerm.COMPLETE_END_OF_DAY)
                End If
            Else
                If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso CountStrings(_departments) > 1 Then
                    strDepartments = String.Join(CStr(LookupValue(4824)), _departments)

                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatTwoStrings(LookupValue(982980), strDepartments)), MsgBoxStyle.YesNo, LookupValue(983124)) = System.Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If

                If _timesheetSource.TryConfirmDay(False, IsValidCode(Cloud.Session.modSession.Username), _originalTimesheet, _timesheet) Then
                    If Not IsValidCode(Cloud.Session.modSession.Username) Then
                        _timesheetSource.Changed = False
                    End If

                    ' Locks the day with message 983172 as the reason, the same text
                    ' OnValidateBeforeClose shows.
                    SetEndOfDayReadOnly(_timesheetSource, True, LookupValue(983172))
                    CType(GetScreenDays(Me), ClientControls.ButtonListPanel).SetItemRole(CountEditorRows(_timesheetSource), ClientControls.ButtonListPanel.ButtonRole.Completed)

                    modSportal.Send_BridaToAudit(Cloud.Session.modSession.Username, CStr(GetAccessUserName(_comodFiles.Access)), "", strEvent, strDetails, False)

                    nlbFinalise.Text = CStr(LookupValue(982756))
                    ' Enabled unless DENY_REVIEW_CONFIRMED_END_OF_DAY applies, though
                    ' administrators are enabled either way.
                    SetButtonEnabled(nlbFinalise, Not IsPermissionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) OrElse IsAdministrator(_comodFiles.Access))
                End If
            End If

            ' Finalise-all is hidden first and then shown once any day in the period is
            ' unconfirmed, provided the form is not read-only and the custom setting allows it.
            ' Weekly periods check days 0–6 and fortnightly ones 0–13; a fortnight with only day
            ' 13 unconfirmed still shows it.
            SetControlVisible(GetFinaliseAllLabel(Me), False)

            If _comodFiles.GarviDex.FortnightlyTimesheet Then
                intLastDay = 13
            Else
                intLastDay = 6
            End If

            For intDay = 0 To intLastDay
                If Not _timesheetSource.GetDayConfirmed(intDay) Then
                    CType(GetFinaliseAllLabel(Me), Control).Visible = Not _isReadOnly AndAlso _comodFiles.GarviDex.Custom.EnableFinalisingAllTimesheets
                    Exit For
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' If the base-index day has its editor flag set, the user is warned with the locked-day text
    ''' and the row is kept; otherwise the editor row is cleared.
    ''' </summary>
    Private Sub OnValidateBeforeClose(sender As Object, e As EventArgs)
        If HasEditorFlag(_timesheetSource, _timesheetSource.GetDayIndexBase()) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupValue(983172)), MsgBoxStyle.OkOnly, Nothing)
        Else
            ClearEditorRow(_timesheetSource)
        End If
    End Sub

    Private Sub OnLockDayClick(sender As Object, e As EventArgs)
        ' The source toggles first, so the caption reflects the new row flag: 982732 when it is
        ' set, 981414 when it is clear.
        _timesheetSource.OnLockDayClicked()

        If HasRowFlag(_timesheetSource, _timesheetSource.GetDayIndexBase()) Then
            CType(GetLockDayButton(Me), ButtonBase).Text = CStr(LookupValue(982732))
        Else
            SetButtonText(GetLockDayButton(Me), LookupValue(981414))
        End If
    End Sub

    ''' <summary>
    ''' Returns True once the filter is applied and the view refreshed. Returns False on cancel, on
    ''' a failed read or confirm, or when there is no timesheet source.
    ''' </summary>
    Public Function SwitchDepartments(Departments As List(Of String)) As Boolean Implements frmNewLookTimesheet_API.INewLookTimesheet.SwitchDepartments

        If ngrSubmit.Visible Then
            ' Departments are stored before the read, so they stay switched even if it fails.
            _departments = Departments

            If _isReadOnly Then
                Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
                    ' The read-only summary reloads the timesheet; on failure parent options are
                    ' shown and False is returned.
                    If Not _comodSerialise.StandAloneReadTimesheet(Me, Cloud.Session.modSession.Username, _startDate, _originalTimesheet, _timesheet, Nothing, True, False, True) Then
                        ShowParentOptions(True, True)
                        Return False
                    End If

                    ' The old-format pay group is refreshed from the reloaded pay groups; the
                    ' editable path converts it back before use.
                    _payGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupFormat(_timesheet.PayGroups)

                    ShowPreSubmit(AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(_timesheet))
                    pnlCalc.Visible = False
                End Using

                Return True
            End If

            If _timesheetSource IsNot Nothing Then
                _timesheetSource.msDepartmentFilter = _departments
            End If

            ' Editable summary: fetches the last timesheet and the eight-, four- or two-week base,
            ' then the interpreter allocates paid shifts to pay minutes as collated rows. Both the
            ' base and allocation calls receive the negated fortnightly flag for the current
            ' dates.
            Dim paygroups As Core.PayGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(_payGroup)

            Dim tmCurr As Core.Timesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetLastTimesheet(_comodMain.BridaToAPIv2_0, Cloud.Session.modSession.Username, _startDate, _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, _startDate, _endDate), "")
            Dim collatedtime As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, _startDate, _endDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Cloud.Session.modSession.Username, Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, _startDate, _endDate), paygroups, "", "")

            Dim interp As AwardUtilsv2_0.modAPIAwardv2_0.Interpreter = New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(_timesheet)

            Dim customisedAward As Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
            Dim rows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow) = interp.AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, _startDate, True, tmCurr, Nothing, collatedtime, False, Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, _startDate, _endDate), customisedAward, False, False, True)

            ShowPreSubmit(rows)

            Return True
        ElseIf _isReadOnly Then
            ' Read-only mode only redisplays the selected day and re-locks it with message 865946.
            _departments = Departments

            ShowEndOfDay(scrDays.SelectedIndex, False, False)

            If _timesheetSource IsNot Nothing Then
                _timesheetSource.SetReadOnly(True, StringTable.GetMessageText(865946))
            End If

            UpdateDateLabel()

            Return True
        Else

            ' Cancel keeps the auto-save and the old departments. No deletes the auto-save and
            ' switches without confirming. Yes confirms or reopens first and aborts if that fails.
            If _timesheetSource IsNot Nothing AndAlso _timesheetSource.Changed Then

                Dim dlgRes As System.Windows.Forms.DialogResult
                dlgRes = WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.GetMessageText(625482), StringTable.GetMessageText(625590), System.Windows.Forms.MessageBoxButtons.YesNoCancel)

                If dlgRes = System.Windows.Forms.DialogResult.Cancel Then
                    Return False
                ElseIf dlgRes = System.Windows.Forms.DialogResult.No Then
                    ' No discards the auto-save and carries on switching.
                    _comodMain.DeleteAutoSaveTimesheet()
                ElseIf dlgRes = System.Windows.Forms.DialogResult.Yes Then

                    Using New AppSettings.ControlHelpers.WaitingOverlay(Me)

                        ' True when the selected day is not yet confirmed, and only then is its
                        ' role reset to Normal. A failed TryConfirmDay returns before the undo
                        ' history or departments change.
                        Dim blnSubmitted As Boolean = Not _timesheetSource.GetDayConfirmed(scrDays.SelectedIndex)

                        If Not _timesheetSource.TryConfirmDay(blnSubmitted, RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username), _originalTimesheet, _timesheet) Then
                            Return False
                        End If

                        If blnSubmitted Then
                            scrDays.SetItemRole(scrDays.SelectedIndex, ClientControls.ButtonListPanel.ButtonRole.Normal)
                        End If

                    End Using

                End If
            End If

            ' Undo history is cleared and the filter switched only after any unsaved changes are
            ' resolved.
            _comodMain.rstUndoRedo.Reset()
            _departments = Departments

            ShowEndOfDay(scrDays.SelectedIndex, False, False)

            If _timesheetSource IsNot Nothing Then
                _timesheetSource.msDepartmentFilter = _departments

                ' Day states, end-of-day buttons, the date label and undo/redo state are refreshed
                ' with the new filter. Without a source the departments still switch, but False is
                ' returned.
                ApplyDayStates()
                UpdateEndOfDayButtons()
                UpdateDateLabel()
                SetUndoRedoState()
                Return True
            Else
                Return False
            End If
        End If
    End Function
End Class
End Namespace
