' Confirms one day of the timesheet held on this form, and returns False whenever a check or
' prompt stops it. When the day is not being saved as incomplete, it first runs the end-of-day
' check and then asks the user about missing shift times, missing sales and review permission.
' Next it runs the department split check and resolves the award. It then either saves the day
' through a trial award allocation on a clone, or hands the original and working timesheets back
' through the ByRef parameters. The form fields mTimesheetAPIv2_0, mtTimesheetStartDate and
' miDayIndexBase14 carry the state shared across these steps.
Imports ObsaTo.Core
Imports wl = WelroDex

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

    ''' <summary>
    ''' Confirms the current day.
    ''' </summary>
    ''' <param name="SaveAsIncomplete">Confirm the day as incomplete so that you can finish processing the rest of the week later.</param>
    ''' <returns>True if saved, False if not.</returns>
    Protected Function ConfirmDay(ByVal SaveAsIncomplete As Boolean,
                                  ByVal NoWriteBackToServer As Boolean, ByRef outOrigTimesheet As ObsaTo.Core.Timesheet, ByRef outTimesheetToChange As ObsaTo.Core.Timesheet) As Boolean

        Dim ltDate As Date
        Dim lCustomisedAward As CustomisedAward
        Dim lbNoShiftTimes As Boolean
        Dim lbSalesEntered As Boolean

        ' The day being confirmed is the start date plus the day index, so an index of 9 gives the
        ' date nine days after the timesheet starts.
        ltDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)

        ' Saving as incomplete skips every check and prompt in this block, but the department
        ' split check below still runs.
        If Not SaveAsIncomplete Then

            ' A failed end-of-day check aborts before any prompt is shown.
            If Not RunEndOfDayCheck(False) Then
                RunStaticAction()
                Return False
            End If

            ' The day counts as having no shift times until a shift with non-zero minutes (roles
            ' included) is found, so a day with no shifts at all also gets the prompt.
            lbNoShiftTimes = True
            For liShiftIndex As Integer = 0 To mTimesheetAPIv2_0.Days(ltDate).Shifts.Count - 1
                If TimesheetUtilsv2_0._Shift.modAPIShift.TotalMinutesInclRoles(mTimesheetAPIv2_0.Days(ltDate).Shifts(liShiftIndex)) <> 0 Then
                    lbNoShiftTimes = False
                    Exit For
                End If
            Next

            If lbNoShiftTimes Then
                ' DefaultButton2 makes No the default, and answering No returns False without
                ' saving anything.
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupById(622518) & If(UseAlternateMessage, Format(ltDate, StringTable.StringTable.GetMessageText(247290)), LookupById(622572)) & LookupById(622592)), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                    StartupHelpers.StartupTasks.RunStartupTask()
                    Return False
                End If

            ElseIf _comodFiles.SiteSettings.ShowSales OrElse (_comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre) Then

                ' Sales are only checked when the day has shift times, a sales setting applies and
                ' the day is not already confirmed.
                If Not DayIsConfirmed Then

                    ' Only the first row of the sales grid is scanned. Without department end of
                    ' day any blank cell means sales are missing; with it, only blanks under
                    ' headers contained in msDepartmentFilter count.
                    lbSalesEntered = True
                    For liColumn As Integer = 0 To grdSales.ColumnCount - 1
                        If grdSales.Rows(0).Cells(liColumn).Value Is Nothing OrElse grdSales.Rows(0).Cells(liColumn).Value.ToString = "" Then
                            If Not _comodFiles.GarviDex.EndOfDayByDepartment Then
                                lbSalesEntered = False
                                Exit For
                            ElseIf msDepartmentFilter.Contains(grdSales.Columns(liColumn).HeaderText) Then
                                lbSalesEntered = False
                                Exit For
                            End If
                        End If
                    Next

                    ' ReviewPending suppresses the missing-sales prompt even when a cell is blank.
                    If Not lbSalesEntered AndAlso Not ReviewPending Then

                        ' The prompt is chosen by setting, with forced cost-centre sales taking
                        ' priority over site-level sales by department, and a general message
                        ' otherwise.
                        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
                            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupById(622650)), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                                RunStaticAction()
                                Return False
                            End If

                        ElseIf _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                            If Not _comodFiles.GarviDex.EndOfDayByDepartment Then
                                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(622994), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                                    RunStaticAction()
                                    Return False
                                End If
                            Else
                                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupById(622824)), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                                    StartupHelpers.StartupTasks.RunStartupTask()
                                    Return False
                                End If
                            End If

                        Else
                            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupById(623166) & If(UseAlternateMessage, LookupById(623252), LookupById(622572)) & LookupById(622592)), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                                StartupHelpers.StartupTasks.RunStartupTask()
                                Return False
                            End If
                        End If

                        'this is to avoid the unconfirm message displaying over and over if the user has deliberately decided not to do sales
                        Me.mbSalesAlreadyShown = True

                    End If
                End If
            End If

            ' Non-admin users holding this permission get an OK/Cancel warning, and Cancel aborts
            ' the confirm.
            If IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) Then
                If Not IsAdminUser(_comodFiles.Access) Then
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupById(623272) & If(UseAlternateMessage, StringTable.StringTable.GetMessageText(623252), LookupById(622572)) & LookupById(623372)), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                        StartupHelpers.StartupTasks.RunStartupTask()
                        Return False
                    End If
                End If
            End If

        End If

        ' Returning False from HasOverlappingSplits aborts here even for incomplete saves.
        If _comodFiles.GarviDex.EndOfDayByDepartment Then
            If Not HasOverlappingSplits(ltDate) Then
                Return False
            End If
        End If

        ' The award is resolved before the write-back choice, but only the allocation calls below
        ' use it.
        lCustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(mTimesheetAPIv2_0, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        ' With NoWriteBackToServer set, nothing is allocated or saved and the caller receives both
        ' timesheets instead.
        If Not NoWriteBackToServer Then

            ' The working timesheet gets its own dictionary copy of the user's optional allowances
            ' before it is saved.
            mTimesheetAPIv2_0.OptAllow = AllowanceHelpers.AllowanceUtils.CloneToDictionary(_comodFiles.UserSettings.OptAllow)

            ' Both branches run the allocation on a clone, so mTimesheetAPIv2_0 is not touched by
            ' it. They differ in the base date (a week earlier when SkipValidation is set) and in
            ' the cleanup called when the accrual update is refused.
            If SkipValidation Then
                If Not SaveAsIncomplete Then
                    Dim tsToUse As ObsaTo.Core.Timesheet

                    tsToUse = _comodMain.Clone(Of ObsaTo.Core.Timesheet)(mTimesheetAPIv2_0)
                    tsToUse.OptAllow = AllowanceHelpers.AllowanceUtils.CloneToDictionary(_comodFiles.UserSettings.OptAllow)

                    Dim amtt As New wl.AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(tsToUse)

                    ' The argument after the fortnight test is True when the start and end dates
                    ' do not form a fortnightly timesheet.
                    amtt.AllocateAllPaidShiftsToPayMinutes(Me, wl.Cloud.Session.modSession.Username, _comodFiles.StaffAPI, BaseDate.AddDays(-7), True, Nothing, Nothing, Nothing, False, Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), lCustomisedAward, False, False, True)

                    ' Refusing the accrual update returns False before SaveDayDetails, so no part
                    ' of the day is saved.
                    If Not ConfirmAccrualUpdate(tsToUse) Then
                        RunStaticAction()
                        Return False
                    End If
                End If
            Else
                ' Incomplete saves skip the allocation and accrual confirmation and go straight to
                ' saving the day.
                If Not SaveAsIncomplete Then
                    Dim tsToCheck As ObsaTo.Core.Timesheet

                    tsToCheck = _comodMain.Clone(Of ObsaTo.Core.Timesheet)(mTimesheetAPIv2_0)
                    tsToCheck.OptAllow = AllowanceHelpers.AllowanceUtils.CloneToDictionary(_comodFiles.UserSettings.OptAllow)

                    Dim amttCheck As New wl.AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(tsToCheck)

                    amttCheck.AllocateAllPaidShiftsToPayMinutes(Me, wl.Cloud.Session.modSession.Username, _comodFiles.StaffAPI, BaseDate, True, Nothing, Nothing, Nothing, False, Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), lCustomisedAward, False, False, True)

                    If Not ConfirmAccrualUpdate(tsToCheck) Then
                        StartupHelpers.StartupTasks.RunStartupTask()
                        Return False
                    End If
                End If
            End If

            ' The day details are saved first, then the submitted timesheet is written with both
            ' the original and working timesheets, and then the form is refreshed.
            SaveDayDetails(SaveAsIncomplete, ltDate)

            _comodSerialise.WriteSubmitted_API(Me, wl.Cloud.Session.modSession.Username, mtTimesheetStartDate, _comodFiles.StaffAPI, True, OriginalTimesheet, mTimesheetAPIv2_0, False)

            RefreshMe(True)

        Else
            ' These assignments are the only place the ByRef outputs are set, so on every other
            ' path they keep whatever the caller passed in.
            outOrigTimesheet = OriginalTimesheet
            outTimesheetToChange = mTimesheetAPIv2_0

        End If

        ' The auto-saved timesheet is deleted on both success paths, while every failure path
        ' returns earlier and leaves it in place.
        _comodMain.DeleteAutoSaveTimesheet()
        Return True

    End Function

End Class

End Namespace
