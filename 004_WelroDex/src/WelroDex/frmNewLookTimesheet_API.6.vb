' Switches the set of departments the timesheet form shows and rebuilds whichever view is open.
' When the pre-submit grid is visible, the collated pay rows are recomputed. In read-only mode
' they come from a fresh read of the stored timesheet. Otherwise the edited shifts are reallocated
' through the award interpreter. Outside the pre-submit grid, the day editor is reopened for the
' selected day, after the user has chosen to keep, drop or cancel any unsaved entries. The new
' list is stored in AdjustmentCodes before any rebuild, because the department filter is copied
' from there.
Option Explicit On

Imports clGroups.clShift
Imports clGroups.clDay
Imports ClassLibrary1.modGlobal
Imports WelroDex.Cloud.Session
Imports WelroDex.MessageBox
Imports WelroDex.FormUtils
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0
Imports WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0
Imports WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0
Imports WelroDex.dlgFromToDate
Imports ObsaTo.Core
Imports ObsaTo.Utility
Imports SolriNia
Imports WelroDex.SignupUtils
Imports DataSources
Imports ObsaTo.Exceptions

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form
    Implements iSubmitTimesheetForm
    Implements INewLookTimesheet

#Region "Declarations"
#End Region

    ''' <summary>
    ''' Returns True once a view has been rebuilt with the new departments. False means the switch
    ''' stopped: a failed read or confirm, the user's Cancel, or no timesheet source after
    ''' reopening.
    ''' </summary>
    Public Function SwitchDepartments(ByVal Departments As System.Collections.Generic.List(Of String)) As Boolean Implements INewLookTimesheet.SwitchDepartments
        If Me.ngrSubmit.Visible Then
            AdjustmentCodes = Departments
            If Me._isReadOnly Then
                Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
                    ' Rereads the timesheet for this user and start date, passing
                    ' _originalTimesheet and _timesheet. If the read fails, the parent form is
                    ' notified and the pre-submit grid is left as it was.
                    If _comodSerialise.StandAloneReadTimesheet(Me, Username, StartDate, _originalTimesheet, _timesheet, Nothing, True, False, True) = False Then
                        NotifyParentForm(True, True)
                        Return False
                    End If
                    'we don't use the GUI to update anything in this case 
                    'so we need to do the paygroup
                    _payGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupFormat(Me._timesheet.PayGroups)

                    ' Rows are collated straight from the stored timesheet rather than
                    ' reallocated, because nothing can be edited in read-only mode.
                    Dim collatedTimesheetRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow) = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(_timesheet)
                    ShowPreSubmitView(collatedTimesheetRows)
                    pnlCalc.Visible = False
                End Using
                Return True
            Else
                If Me._timesheetSource IsNot Nothing Then
                    'we changed departments that we are viewing
                    Me._timesheetSource.msDepartmentFilter = Me.AdjustmentCodes
                End If
                ' The form holds its pay group in the old format, so it is converted before it is
                ' passed to the base-period lookup below.
                Dim nSetPayGroup As PayGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(Me._payGroup)
                Dim nTimesheet As ObsaTo.Core.Timesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetLastTimesheet(BridaToAPIv2_0, Username, StartDate, FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), "")
                ' The fortnightly check is negated here, and the interpreter call below receives
                ' the same negated value.
                Dim GenericSetGeneric As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(BridaToAPIv2_0, StartDate, EndDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Username, Not FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), nSetPayGroup, "", "")
                Dim interpreter As New Interpreter(_timesheet)
                Dim useCustomeAwardDefinitionObj As CustomisedAward = UseCustomisedAwardFromTimesheetOrServer(_timesheet, CustomisedAwardBatches.Items("").CustomisedAward)
                ' Allocates every paid shift of _timesheet to pay minutes. It uses the timesheet
                ' from GetLastTimesheet, the base period and the customised award, and produces
                ' the rows that the pre-submit view shows.
                Dim collatedTimesheetRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow) = interpreter.AllocateAllPaidShiftsToPayMinutes(Me, Username, StaffAPI, StartDate, True, nTimesheet, Nothing, GenericSetGeneric, False, Not FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate), useCustomeAwardDefinitionObj, False, False, True)
                ShowPreSubmitView(collatedTimesheetRows)
                Return True
            End If
        End If

        If Me._isReadOnly Then
            AdjustmentCodes = Departments
            OpenTimesheetForm(Me.scrDays.SelectedIndex, Me._includeAdjustments, False, False)
            If Me._timesheetSource IsNot Nothing Then
                'we changed departments that we are viewing
                Me._timesheetSource.SetReadOnly(True, "")
            End If
            UpdateDateLabel()
            Return True

        Else
            If Me._timesheetSource IsNot Nothing AndAlso Me._timesheetSource.Changed Then
                Dim ans As DialogResult
                ans = modMessageBox.Show(Me, "Data has been, entered on the screen" & vbCrLf & _
                           "Do you want to keep the data?", "Warning", _
                           MessageBoxButtons.YesNoCancel)
                Select Case ans
                    Case System.Windows.Forms.DialogResult.Cancel
                        ' Cancel keeps the auto-saved copy and returns False, so the day grid is
                        ' not reloaded.
                        Return False

                    ' No drops the auto-saved copy and falls through to the reload below, so the
                    ' unsaved entries on screen are dropped.
                    Case System.Windows.Forms.DialogResult.No
                        DeleteAutoSaveTimesheet()
                    Case System.Windows.Forms.DialogResult.Yes
                        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
                            ' A day that is not yet confirmed is confirmed as a copy. bCopy is
                            ' kept so the day's button can be drawn dotted afterwards.
                            Dim bCopy As Boolean = Not Me._timesheetSource.IsDayConfirmed(Me.scrDays.SelectedIndex)
                            ' If confirming fails, the switch stops and the entries on screen stay
                            ' as they are.
                            If Me._timesheetSource.TryConfirmDay(bCopy, RosterSerialisation.RosterBridge.IsSupported(Username), _originalTimesheet, _timesheet) = False Then
                                Return False
                            End If
                            If bCopy Then
                                Me.scrDays.SetItemRole(Me.scrDays.SelectedIndex, ClientControls.ButtonListPanel.ButtonRole.Dotted)
                            End If
                        End Using
                End Select
            End If
            ' Undo history belongs to the old department view, so it is cleared before the grid is
            ' rebuilt.
            rstUndoRedo.Reset()
            Me.AdjustmentCodes = Departments
            OpenTimesheetForm(Me.scrDays.SelectedIndex, Me._includeAdjustments, False, False)
            If Me._timesheetSource IsNot Nothing Then
                'we changed departments that we are viewing
                Me._timesheetSource.msDepartmentFilter = Me.AdjustmentCodes
                PopulateDayList()
                UpdateFinaliseState()
                UpdateDateLabel()
                SetUndoRedoState()
                Return True
            End If
            ' Reached only when reopening left no timesheet source, so the day list, finalise
            ' state and labels are not refreshed.
            Return False
        End If
    End Function


End Class
End Namespace
