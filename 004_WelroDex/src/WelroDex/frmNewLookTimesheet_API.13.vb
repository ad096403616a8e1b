' Handles the timesheet form's submit action. It checks the permission, clones the payroll
' settings and switches the copy to the parallel payroll format if the user picks it, then follows
' one of two paths chosen by the submit button's caption. The resubmit path reloads the stored
' timesheet, can recalculate pay and write it back, then passes it to
' PayrollExporter.ProcessSubmitted. The normal path checks locked days, unused manual columns and
' public holidays, saves, then copies the timesheet and marks every day confirmed. It reallocates
' pay minutes on the copy and exports it, falling back to RunSubmitWorkflow when export returns
' False.
Imports ObsaTo.Core
Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every early exit leaves the method before any export. An exit inside a Using block still
    ''' disposes the waiting overlay.
    ''' </summary>
    Private Sub SubmitTimesheet(sender As System.Object, e As System.EventArgs)
        Dim useParallelFormat As Boolean
        Dim submitSettings As clGarviDexSettings
        Dim globalCopy As clGlobalSettings
        Dim payrollFormatName As String
        Dim chooserResult As System.Windows.Forms.DialogResult
        Dim recalculatePay As Boolean
        Dim applyRates As Boolean
        Dim deptsFilteredResubmit As Boolean
        Dim loadedOriginal As ObsaTo.Core.Timesheet
        Dim loadedTimesheet As ObsaTo.Core.Timesheet
        Dim payGroup As clGroups.clPayGroup
        Dim baseTimesheets As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS
        Dim staffDetails As ObsaTo.Core.StaffDetailList
        Dim unusedColumns As String
        Dim unmatchedHolidays As List(Of DateTime)
        Dim timesheetCopy As ObsaTo.Core.Timesheet
        Dim deptNoteSubmit As String
        Dim deptsFilteredSubmit As Boolean
        Dim lastColumn As Integer
        Dim columnIndex As Integer
        Dim hasValues As Boolean
        Dim columnName As String
        Dim gridColumn As Integer
        Dim lastRow As Integer
        Dim rowIndex As Integer
        Dim dayIndex As Integer
        Dim dayDate As DateTime
        Dim lastDay As Integer
        Dim dayNumber As Integer
        Dim staffDetailsSubmit As ObsaTo.Core.StaffDetailList
        Dim deptNoteResubmit As String
        Dim holidayList As String
        Dim statusChanged As Boolean
        Dim customAward As ObsaTo.Core.CustomisedAward

        ' The permission is checked before any settings are read or dialogs shown, so a denied
        ' user sees only this message.
        If Not IsActionAllowed(_comodFiles.Access, enumUserPerm.SUBMIT_TIMESHEETS) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupByIndex(880828)), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        useParallelFormat = False
        ' The parallel format is written into this object below, so _comodFiles.GarviDex keeps its
        ' own PayrollFormat.
        submitSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        ' Global settings are read first, so globalCopy is taken from their state after this read.
        _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)
        ' The MYOB status changes below are made on this copy, and the copy is what
        ' ProcessSubmitted receives. _comodFiles.GlobalSettings is not modified by those
        ' assignments.
        globalCopy = _comodMain.Clone(Of clGlobalSettings)(_comodFiles.GlobalSettings)

        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            ' Cancel aborts the whole submit and No selects the parallel format. Any other result
            ' keeps the primary format.
            chooserResult = New frmNewLookParallelPayrollChooser().ShowDialog(Me)
            If chooserResult = DialogResult.Cancel Then
                Exit Sub
            End If
            If chooserResult = DialogResult.No Then
                useParallelFormat = True
            End If
        End If

        If useParallelFormat Then
            ' Only the cloned settings get the parallel format. globalCopy is replaced by a
            ' converted object built from the live global settings, so the MYOB values passed to
            ' export match that format.
            submitSettings.PayrollFormat = submitSettings.ParallelPayrollFormat
            globalCopy = CType(ConvertGlobalToParallelSettings(_comodFiles.GlobalSettings), clGlobalSettings)
        End If

        ' The name is taken after the possible switch, so the confirmation text names the format
        ' actually used.
        payrollFormatName = GetPayrollFormatName(submitSettings.PayrollFormat)
        statusChanged = False

        ' For the two Xero formats, a system engineer can be offered a change to the timesheet
        ' status on the copied MYOB settings. statusChanged records that the offer was accepted,
        ' for use at the end of the method.
        If submitSettings.PayrollFormat = modEnums.enmPayrollFormat.XERO_API OrElse submitSettings.PayrollFormat = modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE Then
            If _comodFiles.Access.IsSystemEngineer Then
                If globalCopy.MYOB.TimesheetStatus <> StringTable.StringTable.GetMessageText(365742) Then
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(365756), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                        statusChanged = True
                        globalCopy.MYOB.TimesheetStatus = CStr(LookupByIndex(365742))
                    End If
                End If
            End If
        End If

        ' A caption equal to this message text selects the resubmit path. Any other caption runs
        ' the normal submit.
        If CStr(GetButtonText(GetSubmitButton(Me))) = StringTable.StringTable.GetMessageText(982116) Then
            recalculatePay = False
            applyRates = False
            ' The rates question is asked only after recalculation is accepted, so applyRates can
            ' be True only when recalculatePay is True.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(985246), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                recalculatePay = True
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupByIndex(985350)), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                    applyRates = True
                End If
            End If

            Using resubmitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                ShowWorkspace(resubmitOverlay)
                deptNoteResubmit = CStr(LookupByIndex(985472))
                ' The department note is shown only when the departments are filtered: at least
                ' one adjustment code, but not one per department. For example, 3 codes and 5
                ' departments gives True, while 0 codes, or 5 codes and 5 departments, gives
                ' False.
                deptsFilteredResubmit = AdjustmentCodes.Count > 0 AndAlso AdjustmentCodes.Count <> _comodFiles.Depts.Items.Count

                ' DefaultButton2 makes Cancel the default, so pressing Enter does not resubmit.
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupByIndex(985514) & IIf(recalculatePay, LookupByIndex(985538), "") & LookupByIndex(985574) & If(deptsFilteredResubmit, StringTable.StringTable.GetMessageText(4832) & deptNoteResubmit, "") & LookupByIndex(63582) & payrollFormatName & StringTable.StringTable.GetMessageText(17374) & StringTable.StringTable.GetMessageText(4824) & LookupByIndex(985640) & LookupByIndex(4824) & LookupByIndex(985806)), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.OK Then
                    resubmitOverlay.ShowWaitingImage()
                    loadedOriginal = Nothing
                    loadedTimesheet = Nothing

                    ' Fills loadedOriginal and loadedTimesheet by reference. If the read fails,
                    ' the form closes and nothing is recalculated or exported.
                    If Not _comodSerialise.StandAloneReadTimesheet(Me, Cloud.Session.modSession.Username, StartDate, loadedOriginal, loadedTimesheet, Nothing, True, True, True) Then
                        Close()
                        Exit Sub
                    End If

                    ' Without recalculation, the stored timesheet is exported exactly as it was
                    ' loaded.
                    If recalculatePay Then
                        payGroup = CType(GetGroupAtDate(_comodFiles.Groups, StartDate), clGroups.clPayGroup)
                        If applyRates Then
                            ' The pay details are reloaded first, future rates are applied to
                            ' them, and then the staff rates are stored on the loaded timesheet.
                            ' This order lets the timesheet receive the updated rates.
                            _comodSerialise.ReadPayDetailsAPI2_0(Me, Cloud.Session.modSession.Username, PrimaryPayDetails, SecondaryPayDetails, True)
                            PayrollExport.PayrollExporter.ApplyFutureRates(Me, StartDate, PrimaryPayDetails, SecondaryPayDetails)
                            TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaffAndUpdateRates(loadedTimesheet, _comodFiles.StaffAPI, SecondaryPayDetails, StartDate, Cloud.Session.modSession.Username)
                        End If
                        ' The pay groups are set before the base timesheets are fetched, because
                        ' the fetch reads loadedTimesheet.PayGroups.
                        loadedTimesheet.PayGroups = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(payGroup)
                        baseTimesheets = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, StartDate, EndDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Cloud.Session.modSession.Username, Not _comodFiles.GarviDex.FortnightlyTimesheet, loadedTimesheet.PayGroups, "", "")

                        Dim resubmitInterpreter As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(loadedTimesheet)
                        customAward = CType(UseCustomisedAward(loadedTimesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), ObsaTo.Core.CustomisedAward)
                        ' The interpreter was built on loadedTimesheet, so the paid shifts are
                        ' allocated to pay minutes on that object, using the customised award and
                        ' base timesheets found above.
                        resubmitInterpreter.AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, StartDate, True, CType(OpenTimesheetWindow(Me, StartDate, True), ObsaTo.Core.Timesheet), Nothing, baseTimesheets, False, Not LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), customAward, False, False, True)

                        If _comodFiles.GarviDex.EnablePayroll Then
                            staffDetails = Nothing
                            ' Staff details are read from one week before StartDate. A failed read
                            ' ends the method without writing or exporting anything.
                            If Not StaffUtilsv2_0.modAPIStaffv2_0.ReadDetail(Me, Cloud.Session.modSession.Username, StartDate.AddDays(-7), staffDetails, True) Then
                                Exit Sub
                            End If
                            TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaffDetail(loadedTimesheet, App.RosterHelpers.CurrentStaff, staffDetails)
                        End If

                        ' Both the original and the recalculated timesheet are written, so the
                        ' stored copy matches what is exported next.
                        _comodSerialise.StandAloneWriteTimesheet(Me, Cloud.Session.modSession.Username, StartDate, App.RosterHelpers.CurrentStaff, Nothing, False, loadedOriginal, loadedTimesheet, True, True, True, False)
                    End If

                    ' The form is asked to close here only when ProcessSubmitted returns True.
                    If PayrollExport.PayrollExporter.ProcessSubmitted(Me, useParallelFormat, submitSettings, globalCopy.MYOB, False, _comodFiles.GarviDex.Sites(0).FullSiteName, Cloud.Session.modSession.Username, StartDate, Nothing, loadedOriginal, loadedTimesheet, PrimaryPayDetails, SecondaryPayDetails, True, False, True) Then
                        RaiseEvent NeedsClose()
                    End If
                End If
            End Using
        Else
            Using submitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                If _comodFiles.GarviDex.LockEndOfDay Then
                    ' When LockEndOfDay is set, every day must be locked. The last day index is 13
                    ' for a fortnightly timesheet and 6 otherwise, covering 14 or 7 days.
                    If Not TimesheetUtilsv2_0.modAPITimesheetv2_0.AllDaysLocked(_timesheet, If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), 13, 6)) Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(985888), MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If
                End If

                'Manual pay columns that nobody has entered a value in
                unusedColumns = ""
                ' Each manual column is checked against every grid row. A column is listed only if
                ' none of its cells holds a value, and the separator text is appended after each
                ' listed name.
                lastColumn = _payGroup.Columns.Count - 1
                For columnIndex = 0 To lastColumn
                    If _payGroup.Columns(columnIndex).IsManual Then
                        hasValues = False
                        columnName = _payGroup.Columns(columnIndex).Name
                        ' Pay group positions and grid positions are separate, so the grid column
                        ' is found by name.
                        gridColumn = GetColIndexInGrid(columnName)
                        lastRow = GetRowCount(GetSubmitGrid(Me)) - 1
                        For rowIndex = 0 To lastRow
                            If CType(GetSubmitGrid(Me), DataGridView).Rows(rowIndex).Cells(gridColumn).Value <> "" Then
                                hasValues = True
                            End If
                        Next
                        If Not hasValues Then
                            unusedColumns = unusedColumns & GetColumnNameOrAlias(_payGroup.Columns(columnIndex)) & LookupByIndex(4824)
                        End If
                    End If
                Next

                If unusedColumns <> "" Then
                    ' DefaultButton2 makes No the default, so pressing Enter abandons the submit
                    ' when columns are empty.
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(985970) & unusedColumns & CStr(LookupByIndex(986084)), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                        Exit Sub
                    End If
                End If

                'Public holidays that don't match the timesheet
                unmatchedHolidays = New List(Of DateTime)
                ' Whether to check holidays is decided by the pay group in force now, not at
                ' StartDate. The days checked are StartDate plus 0 to 6, or plus 0 to 13 for a
                ' fortnightly timesheet.
                If Not PayGroupHasNoPublicHolidays(GetGroupAtDate(_comodFiles.Groups, Now)) Then
                    For dayIndex = 0 To If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), 13, 6)
                        dayDate = StartDate.AddDays(dayIndex)
                        If Not _comodMain.CheckIfPubHolsMatchTimesheet(dayDate, _timesheet.Days(dayDate).PHParts) Then
                            unmatchedHolidays.Add(dayDate)
                        End If
                    Next
                End If

                If unmatchedHolidays.Count > 0 Then
                    holidayList = ""
                    ' The separator goes only between dates, so two mismatched dates give the
                    ' first date, the separator, then the second date.
                    For Each holidayDate As DateTime In unmatchedHolidays
                        If holidayList <> "" Then
                            holidayList = holidayList & CStr(LookupByIndex(4824))
                        End If
                        holidayList = holidayList & Format(holidayDate.Date, StringTable.StringTable.GetMessageText(217818))
                    Next
                    If MessageBox.modMessageBox.Show(Me, CStr(LookupByIndex(986138)) & holidayList & StringTable.StringTable.GetMessageText(986322), CStr(LookupByIndex(143256)), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                        Exit Sub
                    End If
                End If

                ' The timesheet is saved before it is copied and exported, so the stored state
                ' includes the user's latest edits.
                SaveSubmittedTimesheet(False, False)

                ' Both branches produce an independent copy: one by API clone, the other by a JSON
                ' round trip. The confirmation flags below change only the copy, never _timesheet.
                If ObsaTo.Core.FASTER Then
                    timesheetCopy = ObsaTo.Core.APIClone(Of ObsaTo.Core.Timesheet)(_timesheet)
                Else
                    timesheetCopy = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(CStr(SerialiseToJson(_timesheet, New String() {""})))
                End If

                ' Days are keyed by date. For a copy with 14 days, StartDate through StartDate+13
                ' are each set to confirmed.
                lastDay = timesheetCopy.Days.Count - 1
                For dayNumber = 0 To lastDay
                    timesheetCopy.Days(timesheetCopy.StartDate.AddDays(dayNumber).Date).IsConfirmed = True
                Next

                submitOverlay.ClearImage()
                deptNoteSubmit = StringTable.StringTable.GetMessageText(985472)
                ' Same filter rule as the resubmit path: some adjustment codes, but fewer or more
                ' than the number of departments.
                deptsFilteredSubmit = AdjustmentCodes.Count > 0 AndAlso AdjustmentCodes.Count <> _comodFiles.Depts.Items.Count

                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupByIndex(986388)) & If(deptsFilteredSubmit, CStr(LookupByIndex(4832)) & deptNoteSubmit, "") & StringTable.StringTable.GetMessageText(63582) & payrollFormatName & CStr(LookupByIndex(986452)), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.OK Then
                    HideWorkspace(submitOverlay)

                    Dim submitInterpreter As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(timesheetCopy)
                    ' Fills PrimaryPayDetails and SecondaryPayDetails, which the export below
                    ' receives.
                    _comodSerialise.ReadPayDetailsAPI2_0(Me, Cloud.Session.modSession.Username, PrimaryPayDetails, SecondaryPayDetails, True)
                    ' The timesheet check runs only for E_PAYROLL_CSV with a non-empty API key,
                    ' and it inspects _timesheet rather than the copy.
                    If submitSettings.PayrollFormat = modEnums.enmPayrollFormat.E_PAYROLL_CSV AndAlso _comodFiles.GarviDex.Flare.APIKey <> "" Then
                        RunTimesheetCheck(Me, Cloud.Session.modSession.Username, _timesheet, _comodFiles.GarviDex.Flare.APIKey)
                    End If
                    Dim submitPayGroup As ObsaTo.Core.PayGroup = CType(ConvertLegacyPayGroup(GetGroupAtDate(_comodFiles.Groups, StartDate)), ObsaTo.Core.PayGroup)
                    ' The base timesheets are fetched for the pay group in force at StartDate. The
                    ' weekly flag is the opposite of the fortnightly load.
                    Dim submitBaseTimesheets As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, StartDate, EndDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Cloud.Session.modSession.Username, Not LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), submitPayGroup, "", "")
                    Dim submitAward As ObsaTo.Core.CustomisedAward = CType(UseCustomisedAward(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), ObsaTo.Core.CustomisedAward)
                    ' The interpreter was built on timesheetCopy, so the pay minute allocation
                    ' lands on the copy that gets exported. The award was chosen from _timesheet.
                    submitInterpreter.AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, StartDate, True, CType(OpenTimesheetWindow(Me, StartDate, False), ObsaTo.Core.Timesheet), Nothing, submitBaseTimesheets, False, Not LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), submitAward, False, False, True)

                    If _comodFiles.GarviDex.EnablePayroll Then
                        staffDetailsSubmit = Nothing
                        If Not StaffUtilsv2_0.modAPIStaffv2_0.ReadDetail(Me, Cloud.Session.modSession.Username, StartDate.AddDays(-7), staffDetailsSubmit, True) Then
                            Exit Sub
                        End If
                        TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaffDetail(timesheetCopy, _comodFiles.StaffAPI, staffDetailsSubmit)
                    End If

                    ' If ProcessSubmitted returns False, RunSubmitWorkflow gets the same settings,
                    ' original and copy. The form is asked to close in both cases.
                    If Not PayrollExport.PayrollExporter.ProcessSubmitted(Me, useParallelFormat, submitSettings, globalCopy.MYOB, False, _comodFiles.GarviDex.Sites(0).FullSiteName, Cloud.Session.modSession.Username, StartDate, Nothing, _originalTimesheet, timesheetCopy, PrimaryPayDetails, SecondaryPayDetails, False, False, False) Then
                        RunSubmitWorkflow(Me, submitSettings, StartDate, Nothing, _originalTimesheet, timesheetCopy, False, False, False, False)
                        RaiseEvent NeedsClose()
                    Else
                        RaiseEvent NeedsClose()
                    End If
                End If
            End Using
        End If

        ' Reached by every path that did not exit early, including a declined confirmation.
        RaiseEvent NeedsClose()
        ' When the status was changed earlier, the copied MYOB settings receive another status
        ' text after submission.
        If statusChanged Then
            globalCopy.MYOB.TimesheetStatus = CStr(LookupByIndex(147072))
        End If
    End Sub

End Class
End Namespace
