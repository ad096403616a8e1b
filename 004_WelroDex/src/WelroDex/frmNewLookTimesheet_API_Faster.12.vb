' Handles the timesheet form's close prompt, Back navigation, printing, day-button states,
' end-of-day controls and the submitted-staff grid. Edits flow one way: grid clicks set _isDirty,
' and before leaving, closing busy or printing, SyncTimesheetWithGrid copies the grid into the
' timesheet under a waiting overlay unless the form is read-only, after which _isDirty is cleared.
' Day state is read from _timesheetSource by day index, with 7 days or 14 for fortnightly
' timesheets. mWeekEndingDate is the shared date anchor for print conversion, future pay rates,
' the print title and the day label.
Imports ObsaTo.Web
Imports ObsaTo.Core
Imports PrintSubs
Imports WelroDex.frmNewLookTimesheet_API

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits Form
    Implements _comodMain.iSubmitTimesheetForm, frmNewLookTimesheet_API.INewLookTimesheet

    ''' <summary>
    ''' Base date for the day label, print conversion and future rates; the label adds the selected
    ''' day index to it, so index 0 shows this date itself.
    ''' </summary>
    Private mWeekEndingDate As DateTime

    ''' <summary>
    ''' Closes at once when nothing was edited; otherwise asks Yes/No/Cancel. Cancel keeps the form
    ''' open, No closes and drops the edits, and Yes closes only if TryConfirmDay succeeds.
    ''' </summary>
    Private Sub ConfirmClose(ByVal sender As Object, ByVal e As EventArgs)
        Dim result As Windows.Forms.DialogResult
        Dim confirmDay As Boolean

        If Not IsEditorChanged(_timesheetSource) Then
            RaiseEvent NeedsClose()
            Exit Sub
        End If

        result = ShowMessage(Me, LookupValue(625482), LookupValue(625590), MessageBoxButtons.YesNoCancel)

        Select Case result
            Case Windows.Forms.DialogResult.Cancel
                Exit Sub
            Case Windows.Forms.DialogResult.Yes
                Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                    ' Confirms the selected day only if it does not already carry the editor flag;
                    ' an already flagged day is saved without being confirmed again.
                    confirmDay = Not HasEditorFlag(_timesheetSource, GetSelectedIndex(scrDays))

                    ' A failed save or confirm exits without raising NeedsClose, so the form stays
                    ' open with its edits.
                    If Not _timesheetSource.TryConfirmDay(confirmDay, False, _originalTimesheet, _timesheet) Then
                        Exit Sub
                    End If

                    ' Only a day that was confirmed just now is switched to Completed; other day
                    ' buttons keep their roles.
                    If confirmDay Then
                        SetComboItem(GetScreenDays(Me), GetSelectedIndex(GetScreenDays(Me)), ClientControls.ButtonListPanel.ButtonRole.Completed)
                    End If
                End Using

                ' Raised after the Using block, so the overlay is already disposed when the close
                ' is handled.
                RaiseEvent NeedsClose()
            Case Windows.Forms.DialogResult.No
                RaiseEvent NeedsClose()
        End Select

    End Sub

    ''' <summary>
    ''' Back button: saves grid edits to the timesheet unless read-only, then returns to the main
    ''' panel. It hides the pre-submit panel and submit grid, shows the department switch but not
    ''' the scan-type switch, and restores the department choice without selecting all.
    ''' </summary>
    Private Sub HideAndRelease(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nlbBack.Click

        If Not _isReadOnly Then
            Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                If Not _isReadOnly Then
                    SyncTimesheetWithGrid(False, True)
                End If

                ' Cleared only after the sync, so a later close check does not prompt again for
                ' edits already copied.
                _isDirty = False
            End Using
        End If

        SetControlVisible(GetMainPanel(Me), True)
        CType(GetPreSubmitPanel(Me), Control).Visible = False
        CType(GetSubmitGrid(Me), Control).Visible = False

        ShowParentOptions(True, False)
        UpdateDepartmentSelection(False, False)

    End Sub

    Private Sub ShowParentOptions(ByVal showSwitchDepartments As Boolean, ByVal showSwitchScanType As Boolean)

        ' CType throws InvalidCastException if the parent is some other form type, and a parent of
        ' Nothing fails when the method is called.
        CType(ParentForm, frmNewLookMain).ShowCboOptions(showSwitchDepartments, showSwitchScanType)

    End Sub

    ''' <summary>
    ''' Does nothing unless departments are in use and at least one exists. With selectAll, the
    ''' parent's indexed setting for actionFromUser is set to the inverse of the multi-department
    ''' roster option before selecting everything; otherwise the main option is set to False.
    ''' </summary>
    Private Sub UpdateDepartmentSelection(ByVal selectAll As Boolean, ByVal actionFromUser As Boolean)
        Dim f As frmNewLookMain

        If Not _comodFiles.Depts.Use Then Exit Sub

        If Not CountDepartments(_comodFiles.Depts.Items) > 0 Then Exit Sub

        f = CType(GetParentForm(Me), frmNewLookMain)

        If selectAll Then
            f(actionFromUser) = Not _comodFiles.GlobalSettings.Roster.MultiDepts
            f.AutomaticallySelectAll()
        Else
            SetMainOption(f, actionFromUser, False)
        End If

    End Sub

    ''' <summary>
    ''' Builds two printable versions of the current timesheet and opens the print options dialog.
    ''' An editable timesheet is synced first so unsaved grid edits are printed.
    ''' </summary>
    Private Sub PrintSubmittedTimesheet(ByVal sender As Object, ByVal e As EventArgs)

        If Not _isReadOnly Then
            SyncTimesheetWithGrid(False, True)
        End If

        ' The conversion is anchored on mWeekEndingDate rather than the timesheet start date used
        ' when opening a staff timesheet from the grid.
        Dim submittedTimesheet As clSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(mWeekEndingDate, _timesheet, False, Nothing)

        If Not _isReadOnly Then
            ' Runs after the conversion above but before both print data sets are built from it.
            PayrollExport.PayrollExporter.ApplyFutureRates(Me, mWeekEndingDate, _payDetails, _originalPayDetails)
        End If

        ' The payroll argument is True only for WAGELINK, E_PAYROLL_CSV, WAGELINK_DEPARTMENT_XMLS,
        ' XML and XML_DEPARTMENTS. Sites(0) needs at least one site. Financial figures depend on
        ' the SEE_FINANCIALS permission.
        Dim submitted As clPrintData = modConvertToPrintableData.ConvertSubmittedTimesheetData(Me,
                                                                   App.RosterHelpers.CurrentStaff,
                                                                   mWeekEndingDate,
                                                                   submittedTimesheet,
                                                                   False,
                                                                   True,
                                                                   False,
                                                                   _comodFiles.LocOpts.Time.Submitting.ShowDollarsIntimesheet,
                                                                   (_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK OrElse
                                                                    _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.E_PAYROLL_CSV OrElse
                                                                    _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse
                                                                    _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML OrElse
                                                                    _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML_DEPARTMENTS),
                                                                   _comodFiles.LocOpts.ShowSurnameLast,
                                                                   _comodFiles.GarviDex.Sites(0).FullSiteName,
                                                                   IsPermissionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS),
                                                                   True,
                                                                   True,
                                                                   True,
                                                                   True,
                                                                   False,
                                                                   False,
                                                                   False,
                                                                   _comodFiles.GlobalSettings.PayGroupOnTSSummary)

        ' Same call as above except the fifth argument is True and the last is always False, so
        ' the pay-group summary setting applies only to the first version.
        Dim submittedCopy As clPrintData = modConvertToPrintableData.ConvertSubmittedTimesheetData(Me,
                                                                   App.RosterHelpers.CurrentStaff,
                                                                   mWeekEndingDate,
                                                                   submittedTimesheet,
                                                                   True,
                                                                   True,
                                                                   False,
                                                                   _comodFiles.LocOpts.Time.Submitting.ShowDollarsIntimesheet,
                                                                   (_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK OrElse
                                                                    _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.E_PAYROLL_CSV OrElse
                                                                    _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse
                                                                    _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML OrElse
                                                                    _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML_DEPARTMENTS),
                                                                   _comodFiles.LocOpts.ShowSurnameLast,
                                                                   _comodFiles.GarviDex.Sites(0).FullSiteName,
                                                                   IsPermissionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS),
                                                                   True,
                                                                   True,
                                                                   True,
                                                                   True,
                                                                   False,
                                                                   False,
                                                                   False,
                                                                   False)

        ' Both are passed to the dialog empty; neither is filled in this method.
        Dim pd As New clPrintData
        Dim extraData As New clPrintData

        ' Title is a message text followed by mWeekEndingDate formatted with a looked-up format
        ' string.
        Dim title As String = CStr(ConcatTwoStrings(StringTable.StringTable.GetMessageText(170306), FormatValue(mWeekEndingDate, LookupValue(226916))))

        ' Receives both print versions before the dialog is created.
        PrintRoster(submittedTimesheet, mWeekEndingDate, App.RosterHelpers.CurrentStaff, _payGroup, submittedCopy, submitted)

        Dim frm As New DataLibrary.PrintOptionsForm(StringTable.StringTable.GetMessageText(987228),
                                                    CStr(LookupValue(225988)),
                                                    title,
                                                    submitted,
                                                    New CustomisedAward,
                                                    True,
                                                    False,
                                                    StringTable.StringTable.GetMessageText(224146),
                                                    submittedCopy,
                                                    pd,
                                                    False,
                                                    "",
                                                    True,
                                                    False,
                                                    False,
                                                    extraData,
                                                    "",
                                                    False)

        ' The department print handler is attached before the dialog is shown and detached after
        ' it closes.
        ExecuteAction(frm, New DepartmentPrinting.PrintOptionsForm.PrintRequestedHandler(AddressOf _comodMain.RosterPrintDepartments))
        ShowDialogOn(frm, Me)
        RunSecondaryAction(frm, New DepartmentPrinting.PrintOptionsForm.PrintRequestedHandler(AddressOf _comodMain.RosterPrintDepartments))
        ' Disposed here because ShowDialogOn is modal and the handler has already been detached.
        frm.Dispose()

    End Sub

    Private Sub UpdateDateLabel()

        ' Shows mWeekEndingDate plus the selected day index; with index 3 and a base of the 10th,
        ' the label shows the 13th.
        CType(GetFirstNewLabel(Me), Label).Text = CStr(ConcatTwoStrings(LookupValue(987250), FormatValue(mWeekEndingDate.AddDays(GetSelectedIndex(GetScreenDays(Me))), LookupValue(219136))))

    End Sub

    Private Sub RefreshDateLabel()

        UpdateDateLabel()

    End Sub

    ''' <summary>
    ''' Colours each day button from the timesheet source: days 0–6, or 0–13 for fortnightly
    ''' timesheets. The editor flag takes precedence, so a day that is both flagged and has day data
    ''' shows Confirmed rather than Completed.
    ''' </summary>
    Private Sub ApplyDayStates()
        Dim d As Integer
        Dim lastDay As Integer

        If _comodFiles.GarviDex.FortnightlyTimesheet Then
            lastDay = 13
        Else
            lastDay = 6
        End If

        For d = 0 To lastDay

            If HasEditorFlag(_timesheetSource, d) Then
                SetComboItem(scrDays, d, ClientControls.ButtonListPanel.ButtonRole.Confirmed)
            ElseIf _timesheetSource.GetDayAt(d) Then
                CType(GetScreenDays(Me), ClientControls.ButtonListPanel).SetItemRole(d, ClientControls.ButtonListPanel.ButtonRole.Completed)
            Else
                SetComboItem(scrDays, d, ClientControls.ButtonListPanel.ButtonRole.Normal)
            End If

        Next

    End Sub

    Private Sub UpdateEndOfDayButtons()

        ' A read-only timesheet locks end-of-day editing and skips the finalise button updates
        ' below.
        If _isReadOnly Then
            SetEndOfDayReadOnly(_timesheetSource, True, LookupValue(865946))
            Exit Sub
        End If

        ' Checks the editor flag at the index equal to the editor's row count. When it is set,
        ' editing is locked and the finalise button is relabelled for reviewing.
        If HasEditorFlag(_timesheetSource, CountEditorRows(_timesheetSource)) Then
            SetEndOfDayReadOnly(_timesheetSource, True, StringTable.StringTable.GetMessageText(983172))
            SetButtonText(nlbFinalise, LookupValue(982756))
            ' Review stays enabled unless the deny-review permission is granted, and admins can
            ' always review.
            SetButtonEnabled(GetFinaliseLabel(Me), Not IsPermissionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) OrElse _comodFiles.Access.IsAdmin())
        Else
            _timesheetSource.SetReadOnly(False, "")
            SetButtonText(GetFinaliseLabel(Me), LookupValue(980948))
            ' Without COMPLETE_END_OF_DAY the button is shown but disabled.
            SetButtonEnabled(nlbFinalise, IsPermissionAllowed(_comodFiles.Access, enumUserPerm.COMPLETE_END_OF_DAY))
        End If

    End Sub

    Private Sub OpenTimesheetFromGrid(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim staffCode As String
        Dim submitted As clSubmitted
        Dim staff As clStaff

        ' Only clicks on the row header (column -1) of a data row open a timesheet; cell and
        ' column-header clicks are ignored.
        If GetCellEventColumnIndex(e) <> -1 Then Exit Sub

        If GetRowIndex(e) < 0 Then Exit Sub

        ' The staff code comes from the row header cell's tag, not from the displayed text.
        staffCode = CStr(ToStringValue(GetCellTag(CType(GetGridRows(ngrSubmit), DataGridViewRowCollection)(GetRowIndex(e)).HeaderCell)))

        submitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(GetTimesheetStartDate(_timesheet), _timesheet, False, Nothing)

        ' Falls back to the current staff list when the converted timesheet carries no staff.
        If submitted.Staff Is Nothing OrElse CountStaffEntries(submitted.Staff) = 0 Then
            staff = App.RosterHelpers.CurrentStaff
        Else
            staff = submitted.Staff
        End If

        ' A staff code not found in the chosen list shows a message instead of opening the
        ' calendar view.
        If staff.IndexOf(staffCode, True) <> -1 Then
            ShowDialogOn(New frmNewLookViewTimesheetCal(staff, submitted, False, _comodFiles.AppCredentials.Username, _comodFiles.LocOpts.ShowSurnameLast, staffCode, True), Me)
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(987286), MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Shows the hand cursor over data-row headers to show they open a timesheet, and the default
    ''' cursor everywhere else.
    ''' </summary>
    Private Sub HandleCellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)

        If GetColumnIndex(e) = -1 And e.RowIndex >= 0 Then
            SetCursor(GetSubmitGrid(Me), GetHandCursor())
        Else
            SetCursor(ngrSubmit, GetDefaultCursor())
        End If

    End Sub

    ''' <summary>
    ''' Syncs and clears _isDirty only when editable; a read-only form leaves the flag unchanged.
    ''' </summary>
    Private Sub CloseFormBusy(ByVal sender As Object, ByVal e As EventArgs)

        Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            If Not _isReadOnly Then
                SyncTimesheetWithGrid(False, True)
                _isDirty = False
            End If
        End Using

    End Sub

    Private Sub OnGridCellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim rowIndex As Integer = GetRowIndex(e)
        Dim columnIndex As Integer = GetCellEventColumnIndex(e)

        ' Any click on a data cell counts as an edit, even if no value changes. Header clicks have
        ' index -1 and leave the flag alone.
        If rowIndex >= 0 Then
            If columnIndex >= 0 Then
                _isDirty = True
            End If
        End If

    End Sub

End Class


End Namespace
