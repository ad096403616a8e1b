' Submits the current timesheet to the configured payroll, as the handler for the form's submit
' button. It checks the user's permission first. It then loads the settings, optionally switches
' to the parallel payroll, and works out a payroll display name from the submitting method and the
' payroll format. The submit button's caption picks one of two paths. The first re-reads the
' stored timesheet for _startDate and can refresh its pay groups and rates before export. The
' other validates the on-screen grid, copies _timesheet, confirms its days, allocates pay minutes
' and exports that copy. Both paths export through PayrollExporter.ProcessSubmitted, and each ends
' by raising NeedsClose.
Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm, frmNewLookTimesheet_API.INewLookTimesheet

    ''' <summary>
    ''' Declares no Handles clause, so it runs only if it is wired to the button elsewhere. Every
    ''' early Exit Sub leaves before the NeedsClose raised at the end. Cancelling either final
    ''' confirmation dialog does not exit early, so it still reaches that last NeedsClose.
    ''' </summary>
    Private Sub SubmitTimesheet_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim submitParallel As Boolean

        Dim garviDex As clGarviDexSettings
        Dim glob As clGlobalSettings

        Dim statusChanged As Boolean

        Dim payrollName As String

        Dim retResult As DialogResult

        Dim submitMethod As modEnums.enmSubmittingMethod

        Dim payrollFormat As modEnums.enmPayrollFormat
        Dim origPayrollFormat As modEnums.enmPayrollFormat

        Dim choosePayrollDays As Boolean
        Dim updatePayGroups As Boolean
        Dim updateRates As Boolean

        Dim storedOriginal As ObsaTo.Core.Timesheet
        Dim storedTimesheet As ObsaTo.Core.Timesheet
        Dim storedSubmitted As clSubmitted
        Dim payGroup As clGroups.clPayGroup
        Dim partForm As frmPayrollPart
        Dim dayCount As Integer

        Dim manualCols As String
        Dim daysToCheck As List(Of Date)
        Dim submitTimesheet As ObsaTo.Core.Timesheet
        Dim lastCol As Integer
        Dim colIdx As Integer
        Dim columnHasValue As Boolean
        Dim colName As String
        Dim gridCol As Integer
        Dim lastRow As Integer
        Dim rowIdx As Integer
        Dim dayIdx As Integer
        Dim dayDate As Date
        Dim datesStr As String
        Dim lastDay As Integer
        Dim staffDetails As ObsaTo.Core.StaffDetailList

        ' The permission check comes before any settings are read or dialogs shown, so a user
        ' without submit rights changes nothing.
        If Not IsPermissionAllowed(_comodFiles.Access, enumUserPerm.SUBMIT_TIMESHEETS) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupValue(880828)), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        submitParallel = False

        'Set the garviDex paths
        garviDex = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        ' Reads the global settings into _comodFiles before the clone below, so glob starts from
        ' freshly read values rather than whatever was loaded earlier.
        _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)

        glob = _comodMain.Clone(Of clGlobalSettings)(_comodFiles.GlobalSettings)

        ' In the parallel chooser, Cancel abandons the submit and No selects the parallel payroll.
        ' Any other result keeps the main payroll.
        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            retResult = New frmNewLookParallelPayrollChooser().ShowDialog(Me)
            If retResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
            If retResult = Windows.Forms.DialogResult.No Then
                submitParallel = True
            End If
        End If

        ' Parallel mode swaps the payroll format and global settings on garviDex and glob before
        ' the payroll name is chosen below, so the name shown to the user is the parallel
        ' payroll's name.
        If submitParallel Then
            garviDex.PayrollFormat = garviDex.ParallelPayrollFormat
            glob = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(_comodFiles.GlobalSettings)
        End If

        statusChanged = False

        ' Acts as the default name. It stays in effect when the submitting method is neither file
        ' nor database, or when the format matches no case below.
        payrollName = CStr(LookupValue(984448))

        submitMethod = _comodFiles.LocOpts.Time.Submitting.Method

        ' For file submission only the TABS and SMOOTHPAY formats get their own names; any other
        ' format keeps the default from above.
        Select Case submitMethod
            Case modEnums.enmSubmittingMethod.SUBMIT_TO_FILE
                origPayrollFormat = garviDex.PayrollFormat
                If origPayrollFormat = modEnums.enmPayrollFormat.TABS Then
                    payrollName = StringTable.StringTable.GetMessageText(985186)
                ElseIf origPayrollFormat = modEnums.enmPayrollFormat.SMOOTHPAY Then
                    payrollName = StringTable.StringTable.GetMessageText(985212)
                End If

            Case modEnums.enmSubmittingMethod.SUBMIT_TO_DB
                payrollFormat = garviDex.PayrollFormat
                ' Compares the format as a plain integer. Several codes share one name: for
                ' example, codes 4, 21, 47 and 68 all take the same lookup value.
                Select Case CInt(payrollFormat)
                    Case 4, 21, 47, 68
                        payrollName = CStr(LookupValue(149172))
                    Case 5, 36, 58
                        payrollName = StringTable.StringTable.GetMessageText(129706)
                    Case 10
                        payrollName = CStr(LookupValue(984856))
                    Case 15, 46
                        payrollName = StringTable.StringTable.GetMessageText(176074)
                        ' Only a system engineer is asked this, and only when the MYOB timesheet
                        ' status on glob differs from the compared value. Answering Yes changes
                        ' glob and sets statusChanged, so the status is set again at the end of
                        ' the method.
                        If IsSystemEngineerCheck(_comodFiles.Access) Then
                            If glob.MYOB.TimesheetStatus <> CStr(LookupValue(365742)) Then
                                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(365756), MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
                                    statusChanged = True
                                    glob.MYOB.TimesheetStatus = StringTable.StringTable.GetMessageText(365742)
                                End If
                            End If
                        End If
                    Case 16, 26
                        payrollName = CStr(LookupValue(129706))
                    Case 18, 20
                        payrollName = CStr(LookupValue(141802))
                    Case 23
                        payrollName = CStr(LookupValue(984790))
                    Case 24
                        payrollName = CStr(LookupValue(984528))
                    Case 25
                        payrollName = CStr(LookupValue(984492))
                    Case 27
                        payrollName = CStr(LookupValue(984764))
                    Case 28
                        payrollName = CStr(LookupValue(984712))
                    Case 29
                        payrollName = StringTable.StringTable.GetMessageText(984824)
                    Case 31
                        payrollName = CStr(LookupValue(984572))
                    Case 33
                        payrollName = StringTable.StringTable.GetMessageText(984886)
                    Case 38, 71
                        payrollName = CStr(LookupValue(146052))
                    Case 40
                        payrollName = CStr(LookupValue(984608))
                    Case 42
                        payrollName = CStr(LookupValue(984638))
                    Case 43
                        payrollName = CStr(LookupValue(984670))
                    Case 50
                        payrollName = CStr(LookupValue(984950))
                    Case 51
                        payrollName = CStr(LookupValue(984996))
                    Case 53
                        payrollName = StringTable.StringTable.GetMessageText(985030)
                    Case 56
                        payrollName = StringTable.StringTable.GetMessageText(142402)
                    Case 59
                        payrollName = CStr(LookupValue(988412))
                    Case 65
                        payrollName = StringTable.StringTable.GetMessageText(985072)
                    Case 66
                        payrollName = StringTable.StringTable.GetMessageText(985120)
                    Case 67
                        payrollName = StringTable.StringTable.GetMessageText(144984)
                    Case 72
                        payrollName = CStr(LookupValue(168972))
                    Case 73
                        payrollName = CStr(LookupValue(985150))
                End Select
        End Select

        ' The button caption decides the path. A match works from the timesheet read back from
        ' storage, while the Else branch works from the in-memory _timesheet and the grid.
        If DirectCast(GetSubmitButton(Me), ButtonBase).Text = CStr(LookupValue(982116)) Then

            choosePayrollDays = False
            updatePayGroups = False
            updateRates = False

            ' The rates question is asked only after pay-group updating is accepted, so
            ' updateRates can be True only when updatePayGroups is.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupValue(985246)), MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
                updatePayGroups = True
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupValue(985350)), MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
                    updateRates = True
                End If
            End If

            Using waitForm As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                waitForm.ClearImage()

                ' Builds the confirmation text piece by piece and inserts the extra fragment only
                ' when pay groups will be updated. DefaultButton2 makes Cancel the default, so
                ' pressing Enter does not submit.
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ToStringValue(
                        ConcatenateObjects(
                            ConcatenateObjects(
                                ConcatenateObjects(
                                    ConcatenateObjects(
                                        ConcatenateObjects(
                                            ConcatenateObjects(
                                                ConcatenateObjects(
                                                    ConcatenateObjects(LookupValue(985514), IIf(updatePayGroups, LookupValue(985538), "")),
                                                    LookupValue(988450)),
                                                payrollName),
                                            LookupValue(17374)),
                                        LookupValue(4824)),
                                    StringTable.StringTable.GetMessageText(985640)),
                                LookupValue(4824)),
                            LookupValue(985806)))),
                        MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = Windows.Forms.DialogResult.OK Then

                    EndBusyState(waitForm)

                    storedOriginal = Nothing
                    storedTimesheet = Nothing
                    storedSubmitted = Nothing

                    ' Loads the stored original, the stored timesheet and the submitted record for
                    ' _startDate. If the read fails, the form closes and nothing is exported.
                    If Not _comodSerialise.StandAloneReadTimesheet(Me, Cloud.Session.modSession.Username, _startDate, storedOriginal, storedTimesheet, storedSubmitted, True, True, True) Then
                        Close()
                        Exit Sub
                    End If

                    If updatePayGroups Then
                        ' Takes the pay group in effect at _startDate, not the current date.
                        payGroup = CType(GetGroupsAt(_comodFiles.Groups, _startDate), clGroups.clPayGroup)

                        ' Refreshing rates re-reads pay details and applies future rates for
                        ' _startDate. It then stores staff and updated rates onto storedTimesheet
                        ' before the pay groups are assigned.
                        If updateRates Then
                            _comodSerialise.ReadPayDetailsAPI2_0(Me, Cloud.Session.modSession.Username, _payDetails, _originalPayDetails, True)
                            PayrollExport.PayrollExporter.ApplyFutureRates(Me, _startDate, _payDetails, _originalPayDetails)
                            TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaffAndUpdateRates(storedTimesheet, _comodFiles.StaffAPI, _originalPayDetails, _startDate, Cloud.Session.modSession.Username)
                        End If

                        storedTimesheet.PayGroups = CType(ToNewPayGroupFormat(payGroup), ObsaTo.Core.PayGroup)

                        ' Writes the timesheet back so the stored copy holds the new pay groups
                        ' (and rates) before the export below reads storedTimesheet.
                        _comodSerialise.StandAloneWriteTimesheet(Me, Cloud.Session.modSession.Username, _startDate, App.RosterHelpers.CurrentStaff, Nothing, False, storedOriginal, storedTimesheet, True, True, True, False)
                    End If

                    If choosePayrollDays Then
                        partForm = New frmPayrollPart(GetTimesheetEndDate(storedTimesheet))
                        ShowDialogOn(partForm, Me)
                        If partForm.retCancelled Then Exit Sub

                        dayCount = CInt(RoundValue(SubtractDates(_startDate.Date, storedTimesheet.EndDate.Date).TotalDays))

                        For dayIdx = 0 To dayCount
                            ' Clears the shifts of each day the user did not select, so those days
                            ' contribute nothing to the export.
                            If Not partForm.retDaysToProcess(dayIdx) Then
                                DirectCast(GetDayEntry(storedTimesheet.Days, _startDate.AddDays(dayIdx)), ObsaTo.Core.Timesheet.Day).Shifts.Clear()
                            End If
                        Next
                    End If

                    ' Exports the stored original and the stored timesheet. NeedsClose is raised
                    ' here only when processing reports success.
                    If PayrollExport.PayrollExporter.ProcessSubmitted(Me, submitParallel, garviDex, glob.MYOB, False, _comodFiles.GarviDex.Sites(0).FullSiteName, Cloud.Session.modSession.Username, _startDate, Nothing, storedOriginal, storedTimesheet, _payDetails, _originalPayDetails, True, False, True) Then
                        RaiseEvent NeedsClose()
                    End If
                End If
            End Using

        Else

            Using waitImage As New AppSettings.ControlHelpers.WaitingOverlay(Me)

                ' With end-of-day locking, every day must be locked before submitting. The 6 or 13
                ' matches the last day index of a weekly or fortnightly sheet, the same range the
                ' holiday loop uses.
                If _comodFiles.GarviDex.LockEndOfDay Then
                    If Not TimesheetUtilsv2_0.modAPITimesheetv2_0.AllDaysLocked(_timesheet, If(Not _comodFiles.GarviDex.FortnightlyTimesheet, 6, 13)) Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupValue(985888)), MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If
                End If

                'manual pay columns that hold no value in any row
                manualCols = ""
                ' Collects each manual pay column that is blank in every grid row. Each name is
                ' appended with a trailing separator: if manual columns A and B are both empty
                ' everywhere, manualCols ends as A, separator, B, separator.
                lastCol = CountColumns(_payGroup.Columns) - 1
                For colIdx = 0 To lastCol
                    If _payGroup.Columns(colIdx).IsManual Then
                        columnHasValue = False
                        colName = _payGroup.Columns(colIdx).Name
                        gridCol = GetColIndexInGrid(colName)
                        lastRow = GetGridRowCount(ngrSubmit) - 1
                        ' The scan keeps going after the first non-empty cell; the outcome depends
                        ' only on whether any cell in that column has a value.
                        For rowIdx = 0 To lastRow
                            If GetCellValue(GetCellAt(DirectCast(GetGridRowAt(GetGridRows(ngrSubmit), rowIdx), DataGridViewRow).Cells, gridCol)) <> "" Then
                                columnHasValue = True
                            End If
                        Next
                        If Not columnHasValue Then
                            manualCols = CStr(JoinThreeStrings(manualCols, GetColumnNameOrAlias(_payGroup.Columns(colIdx)), LookupValue(4824)))
                        End If
                    End If
                Next

                If manualCols <> "" Then
                    ' No is the default button, so accepting the warning needs an explicit Yes;
                    ' answering No abandons the submit.
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(JoinThreeStrings(LookupValue(985970), manualCols, StringTable.StringTable.GetMessageText(986084))), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If

                'days whose public holiday parts don't match
                daysToCheck = New List(Of Date)
                ' Holidays are looked up in the groups for the current date, not _startDate. The
                ' check covers every day of the timesheet from _startDate.
                If Not HasNoPublicHolidays(GetGroupsAt(_comodFiles.Groups, GetCurrentDateTime())) Then
                    ' Counts the range as 0 to 13 for a fortnight and 0 to 6 otherwise, judged
                    ' from _startDate and _endDate. Each day whose public holiday parts disagree
                    ' with the holiday data is collected.
                    For dayIdx = 0 To If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, _startDate, _endDate), 13, 6)
                        dayDate = _startDate.AddDays(dayIdx)
                        If Not _comodMain.CheckIfPubHolsMatchTimesheet(dayDate, _timesheet.Days(dayDate).PHParts) Then
                            daysToCheck.Add(dayDate)
                        End If
                    Next
                End If

                If CountDates(daysToCheck) > 0 Then
                    datesStr = ""
                    ' Puts the separator only between dates, because it is added only once
                    ' datesStr is non-empty. For two dates d1 and d2, the result is d1, separator,
                    ' d2, each formatted with the looked-up date format.
                    For Each checkDate As Date In daysToCheck
                        If CompareStrings(datesStr, "", False) <> 0 Then
                            datesStr = datesStr & StringTable.StringTable.GetMessageText(4824)
                        End If
                        datesStr = CStr(ConcatTwoStrings(datesStr, FormatValue(checkDate.Date, LookupValue(217818))))
                    Next
                    ' Answering No stops the submit so the listed days can be corrected first.
                    If MessageBox.modMessageBox.Show(Me, CStr(JoinThreeStrings(LookupValue(986138), datesStr, LookupValue(986322))), CStr(LookupValue(143256)), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If

                'write screen off to the api object
                SyncTimesheetWithGrid(False, False)

                ' Builds submitTimesheet from _timesheet after the grid sync above, either through
                ' APIClone or through a JSON serialise and deserialise round trip. The
                ' confirmation flags and pay allocation below are applied to this object, and
                ' _timesheet is passed only as the grid source.
                If ObsaTo.Core.FASTER Then
                    submitTimesheet = ObsaTo.Core.APIClone(Of ObsaTo.Core.Timesheet)(_timesheet)
                Else
                    submitTimesheet = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(CStr(SerialiseToJson(_timesheet, New String() {""})))
                End If

                ' Marks every day confirmed, addressing each by the timesheet's own start date
                ' plus the index. A seven-day sheet sets indexes 0 to 6.
                lastDay = CountDays(submitTimesheet.Days) - 1
                For dayIdx = 0 To lastDay
                    submitTimesheet.Days(GetTimesheetStartDate(submitTimesheet).AddDays(dayIdx).Date).IsConfirmed = True
                Next

                ' Hides the overlay while the user answers the confirmation, then shows it again
                ' only once processing starts.
                waitImage.ClearImage()

                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(JoinThreeStrings(LookupValue(988524), payrollName, StringTable.StringTable.GetMessageText(986452))), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = Windows.Forms.DialogResult.OK Then

                    waitImage.ShowWaitingImage()

                    ' Works on the copied timesheet. Pay details are re-read first so the
                    ' allocation and export use current values rather than those loaded when the
                    ' form opened.
                    Dim interp As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(submitTimesheet)
                    _comodSerialise.ReadPayDetailsAPI2_0(Me, Cloud.Session.modSession.Username, _payDetails, _originalPayDetails, True)
                    Dim groupForDate As ObsaTo.Core.PayGroup = CType(ToNewPayGroupFormat(GetGroupsAt(_comodFiles.Groups, _startDate)), ObsaTo.Core.PayGroup)
                    Dim baseTSError As String = ""
                    ' Fetches the multi-week base timesheet for the period. Its weekly or
                    ' fortnightly mode comes from the same date-based fortnight test used for the
                    ' holiday check.
                    Dim baseTS As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, _startDate, _endDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Cloud.Session.modSession.Username, Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, _startDate, _endDate), groupForDate, baseTSError, "")
                    Dim customAward As ObsaTo.Core.CustomisedAward = CType(UseCustomisedAward(submitTimesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), ObsaTo.Core.CustomisedAward)
                    ' Allocates the paid shifts to pay minutes on submitTimesheet before export,
                    ' using the base timesheet, the customised award and the timesheet for
                    ' _startDate.
                    interp.AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, _startDate, True, App.RosterHelpers.GetTimesheetForDate(Me, _startDate, False), Nothing, baseTS, False, Not _comodFiles.GarviDex.FortnightlyTimesheet, customAward, False, False, True)

                    If _comodFiles.GarviDex.EnablePayroll Then
                        staffDetails = Nothing
                        ' Reads staff details for the date a week before _startDate. A failed read
                        ' abandons the submit after the allocation but before anything is
                        ' exported.
                        If Not StaffUtilsv2_0.modAPIStaffv2_0.ReadDetail(Me, Cloud.Session.modSession.Username, _startDate.AddDays(-7), staffDetails, True) Then
                            Exit Sub
                        End If
                        TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaffDetail(submitTimesheet, _comodFiles.StaffAPI, staffDetails)
                    End If

                    ' Exports against _originalTimesheet. If processing does not succeed, the
                    ' timesheet and staff are saved instead, and NeedsClose is raised either way.
                    If PayrollExport.PayrollExporter.ProcessSubmitted(Me, submitParallel, garviDex, glob.MYOB, False, _comodFiles.GarviDex.Sites(0).FullSiteName, Cloud.Session.modSession.Username, _startDate, Nothing, _originalTimesheet, submitTimesheet, _payDetails, _originalPayDetails, False, False, False) Then
                        RaiseEvent NeedsClose()
                    Else
                        PayrollExport.PayrollExporter.SaveTimesheetAndStaff(Me, garviDex, _startDate, Nothing, _originalTimesheet, submitTimesheet, False, False, False, False)
                        RaiseEvent NeedsClose()
                    End If
                End If
            End Using

        End If

        ' Reached after either path completes, including when a final confirmation dialog is
        ' cancelled, but not after an early Exit Sub.
        RaiseEvent NeedsClose()

        ' statusChanged can be True only after the system engineer prompt for formats 15 and 46.
        ' In that case glob's MYOB timesheet status is set to another looked-up value here.
        If statusChanged Then
            glob.MYOB.TimesheetStatus = CStr(LookupValue(147072))
        End If

    End Sub

End Class
End Namespace
