' Confirms or saves one day of a timesheet at end of day. ConfirmDay works out the day from the
' timesheet start date and a day index. Unless the day is saved as incomplete, it asks the user to
' confirm in several cases: no worked shifts, missing sales, or a permission warning. It then
' checks shift splits. Finally it either hands both timesheets back to the caller or checks
' accruals on a cloned copy, saves the day, submits and refreshes. Any refusal returns False, and
' every path that reaches the end deletes the auto-saved timesheet.
Option Explicit On

Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Imports WelroDex.Cloud
Imports WelroDex.Cloud.FilePaths
Imports System.ServiceModel
Imports WelroDex.TimesheetUtilsv2_0._Shift.modAPIShift
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits Form

    Protected Function ConfirmDay(ByVal SaveAsIncomplete As Boolean, NoWriteBackToServer As Boolean, ByRef outOrigTimesheet As Timesheet, ByRef outTimesheetToChange As Timesheet) As Boolean
        Dim tmpTimesheet As Timesheet
        Dim mtDay As Date

        Dim iShift As Integer, lShiftCount As Integer
        Dim lCSRowIndex, lCSRowCount As Integer

        Dim bNoShiftsWorked As Boolean
        Dim bSalesEntered As Boolean

        Dim ca As CustomisedAward

        ' The day index counts days from the timesheet start date, so index 0 is the start date
        ' and index 8 is eight days later.
        mtDay = mtTimesheetStartDate.AddDays(miDayIndexBase14)

        If Not SaveAsIncomplete Then

            ' Every check in this block is skipped when saving as incomplete, so an incomplete
            ' save never shows these prompts.
            If Not ShowMinEngageExceptions(False) Then
                StartupHelpers.StartupTasks.RunStartupTask()
                Return False
            End If

            'Check whether any shift on this day has worked minutes.
            bNoShiftsWorked = True
            ' If the day has no shifts, Count - 1 is -1 and the loop never runs. bNoShiftsWorked
            ' then stays True and the user is asked to confirm an empty day.
            lShiftCount = mTimesheetAPIv2_0.Days(mtDay).Shifts.Count - 1

            For iShift = 0 To lShiftCount
                If TotalMinutesInclRoles(mTimesheetAPIv2_0.Days(mtDay).Shifts(iShift)) <> 0 Then
                    bNoShiftsWorked = False
                    Exit For
                End If
            Next

            If bNoShiftsWorked Then

                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & If(_finalisingAllDays, Format(mtDay, ""), "") & "", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                    RunPendingUpdate()
                    Return False
                End If

            ElseIf _comodFiles.SiteSettings.ShowSales OrElse (_comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre) Then

                If Not DayIsConfirmed Then

                    'Check that sales have been entered in each column of the sales grid.
                    bSalesEntered = True
                    lCSRowCount = grdSales.ColumnCount - 1

                    For lCSRowIndex = 0 To lCSRowCount
                        ' Only the first row of the grid is read. When end of day is not by
                        ' department, any blank column fails. When it is by department, a blank
                        ' column fails only if its header is in msDepartmentFilter.
                        If grdSales.Rows(0).Cells(lCSRowIndex).Value Is Nothing OrElse grdSales.Rows(0).Cells(lCSRowIndex).Value.ToString() = "" Then
                            If Not _comodFiles.GarviDex.EndOfDayByDepartment Then
                                bSalesEntered = False
                                Exit For
                            End If
                            If msDepartmentFilter.Contains(grdSales.Columns(lCSRowIndex).HeaderText) Then
                                bSalesEntered = False
                                Exit For
                            End If
                        End If
                    Next

                    ' Existing sales data counts as entered, so the prompt appears only when both
                    ' the grid check fails and _hasSalesData is False.
                    If Not bSalesEntered AndAlso Not _hasSalesData Then

                        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then

                            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                                RunPendingUpdate()
                                Return False
                            End If

                        ElseIf _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then

                            If _comodFiles.GarviDex.EndOfDayByDepartment Then
                                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                                    StartupHelpers.StartupTasks.RunStartupTask()
                                    Return False
                                End If
                            Else
                                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                                    RunPendingUpdate()
                                    Return False
                                End If
                            End If

                        Else

                            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & If(_finalisingAllDays, "", "") & "", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                                RunPendingUpdate()
                                Return False
                            End If

                        End If

                        ' This is reached only if the user chose Yes, because choosing No returns
                        ' above.
                        mbSalesAlreadyShown = True

                    End If

                End If

            End If

            ' Non-admin users who hold this permission get an OK/Cancel warning with Cancel as the
            ' default button, and cancelling abandons the confirmation.
            If IsPermissionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) AndAlso Not _comodFiles.Access.IsAdmin() Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & If(_finalisingAllDays, "", "") & "", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                    RunPendingUpdate()
                    Return False
                End If
            End If

        End If

        ' Shift splits are validated even when saving as incomplete.
        If _comodFiles.GarviDex.EndOfDayByDepartment Then
            If Not ValidateShiftSplits(mtDay) Then Return False
        End If

        ' The award used for pay allocation is resolved here. The CustomisedAwardBatches item with
        ' an empty key supplies the award that is passed in.
        ca = _comodMain.UseCustomisedAwardFromTimesheetOrServer(mTimesheetAPIv2_0, _comodFiles.CustomisedAwardBatches.Items(String.Empty).CustomisedAward)

        ' In this mode nothing is saved or submitted. The caller gets the secondary and current
        ' timesheets through the ByRef parameters, which stay unassigned in the other branch.
        If NoWriteBackToServer Then

            outOrigTimesheet = _secondaryTimesheet
            outTimesheetToChange = mTimesheetAPIv2_0

        Else

            ' The user's optional allowances are copied into a fresh dictionary, so the timesheet
            ' does not share the settings dictionary.
            mTimesheetAPIv2_0.OptAllow = AllowanceHelpers.AllowanceUtils.CloneToDictionary(_comodFiles.UserSettings.OptAllow)

            If _isInitialized Then

                If Not SaveAsIncomplete Then

                    ' Allocation runs on a clone, so the pay minutes it computes are used only to
                    ' validate accruals and never change the timesheet being saved.
                    tmpTimesheet = _comodMain.Clone(Of Timesheet)(mTimesheetAPIv2_0)
                    tmpTimesheet.OptAllow = AllowanceHelpers.AllowanceUtils.CloneToDictionary(_comodFiles.UserSettings.OptAllow)

                    ' When initialised, allocation starts from BaseDate minus seven days. The
                    ' uninitialised branch below passes BaseDate itself and is otherwise the same.
                    Call New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(tmpTimesheet).AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI _
                        , BaseDate.AddDays(-7) _
                        , True _
                        , Nothing _
                        , Nothing _
                        , Nothing _
                        , False _
                        , Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) _
                        , ca _
                        , False _
                        , False _
                        , True _
                    )

                    If Not ValidateAccruals(tmpTimesheet) Then
                        StartupHelpers.StartupTasks.RunStartupTask()
                        Return False
                    End If

                End If

            Else

                If Not SaveAsIncomplete Then

                    tmpTimesheet = _comodMain.Clone(Of Timesheet)(mTimesheetAPIv2_0)
                    tmpTimesheet.OptAllow = AllowanceHelpers.AllowanceUtils.CloneToDictionary(_comodFiles.UserSettings.OptAllow)

                    Call New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(tmpTimesheet).AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI _
                        , BaseDate _
                        , True _
                        , Nothing _
                        , Nothing _
                        , Nothing _
                        , False _
                        , Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) _
                        , ca _
                        , False _
                        , False _
                        , True _
                    )

                    If Not ValidateAccruals(tmpTimesheet) Then
                        RunPendingUpdate()
                        Return False
                    End If

                End If

            End If

            ' Saving happens only after every prompt and validation has passed. SaveAsIncomplete
            ' is passed through so the day is stored in that state.
            SaveDayDetails(SaveAsIncomplete, mtDay)

            ' Both the secondary timesheet and the current timesheet go to the submit write, and
            ' the form is refreshed afterwards to show the saved state.
            _comodSerialise.WriteSubmitted_API(Me, Cloud.Session.modSession.Username, mtTimesheetStartDate, _comodFiles.StaffAPI, True, _secondaryTimesheet, mTimesheetAPIv2_0, False)

            RefreshMe(True)

        End If

        ' Every successful path reaches this line, including the no-write-back path, so the
        ' auto-save is cleared even when nothing is saved here.
        _comodMain.DeleteAutoSaveTimesheet()

        Return True

    End Function

End Class
End Namespace
