' Handlers for a timesheet form's day toolbar: they refresh labels and visibility from the
' timesheet source and the site and group settings, finalise or unfinalise the current day, save
' allowances and toggle day locking. The shared fields _timesheetSource, _timesheet,
' _originalTimesheet, _comodFiles and _isReadOnly carry state between them, and the current day
' index comes from GetEditorCount(_timesheetSource). Finalising confirms the day through
' TryConfirmDay, switches read-only state and buttons, and sends an audit record. It then rechecks
' the week or fortnight so the finalise-all button shows while any day is still unconfirmed.
Imports WelroDex.Cloud.Session

Imports SolriNia
Imports ObsaTo.Core
Imports SolriNia.GeneralData.Employee

Namespace WelroDex

    Partial Public Class frmNewLookTimesheet_API
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Does nothing until a timesheet source exists. Sales labels show when ShowSales is on, or
        ''' when cost centres are used and forced for sales, but stay hidden under department
        ''' end-of-day unless sales are kept at site level by department.
        ''' </summary>
        Private Sub RefreshSalesControls(sender As Object, e As System.EventArgs)
            If _timesheetSource Is Nothing Then Exit Sub

            PopulateDayList()

            If _timesheetSource.IsDayLocked(GetEditorCount(_timesheetSource)) Then
                nbtLockDay.Text = "Unlock Day"
            Else
                nbtLockDay.Text = "Lock Day"
            End If

            UpdateFinaliseState()

            If _comodFiles.SiteSettings.ShowSales OrElse (_comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre) Then
                If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso Not _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                    nlblWageSalesPcnt.Visible = False
                    nlbWagePcntTxt.Visible = False
                    nlbSales.Visible = False
                Else
                    nlblWageSalesPcnt.Visible = True
                    nlbWagePcntTxt.Visible = True
                    nlbSales.Visible = True
                End If
            Else
                nlblWageSalesPcnt.Visible = False
                nlbWagePcntTxt.Visible = False
                nlbSales.Visible = False
            End If

            ' The caption is set even when the label is hidden, so it is already correct when it
            ' becomes visible.
            nlbSales.Text = If(_comodFiles.SiteSettings.UseSales, "Sales", "Cust")

            ' Travel buttons show under an attached debugger, or when the group uses a travel log
            ' and has a non-empty LogBookTSCol. The next line hides them in read-only mode,
            ' debugger or not.
            nbtLoadTravel.Visible = Debugger.IsAttached OrElse (_comodFiles.Groups.Current.UsesTravelLog AndAlso _comodFiles.Groups.Current.LogBookTSCol <> "")
            nbtLoadTravel.Visible = nbtLoadTravel.Visible AndAlso Not _isReadOnly

            nbtEditTravel.Visible = Debugger.IsAttached OrElse (_comodFiles.Groups.Current.UsesTravelLog AndAlso _comodFiles.Groups.Current.LogBookTSCol <> "")
            nbtEditTravel.Visible = nbtEditTravel.Visible AndAlso Not _isReadOnly
            nbtEditTravel.Visible = nbtEditTravel.Visible

        End Sub

        ''' <summary>
        ''' Reads Item(0) before looping, so the list must not be empty; OnFinaliseClick checks
        ''' Count = 0 before calling. Codes A, B and C give "A,B,C", and a single code gives "A".
        ''' </summary>
        Private Function JoinValidationMessages() As String
            Dim strStaff As String

            strStaff = AdjustmentCodes.Item(0)
            For index = 1 To AdjustmentCodes.Count - 1
                strStaff = strStaff & "," & AdjustmentCodes.Item(index)
            Next

            Return strStaff

        End Function

        Private Sub OnFinaliseClick(sender As Object, e As System.EventArgs)

            ' The overlay lasts for the whole handler, and each Exit Sub inside the Using still
            ' disposes it.
            Using waitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)

                ' The handler's own name serves as the audit record's old-value field.
                Dim strOldValue As String = System.Reflection.MethodBase.GetCurrentMethod().Name

                ' Built before either branch, so it records the caption at click time, the joined
                ' codes and the day's date. An editor count of 2 gives the date two days after
                ' StartDate, formatted dd/MM/yyyy.
                Dim strNewValue As String = nlbFinalise.Text & " - " & If(AdjustmentCodes.Count = 0, "", JoinValidationMessages()) & " - " & StartDate.AddDays(GetEditorCount(_timesheetSource)).ToString("dd/MM/yyyy")

                ' Any caption other than "UnFinalise" is treated as a finalise request.
                If nlbFinalise.Text <> "UnFinalise" Then

                    If _comodFiles.GarviDex.EndOfDayByDepartment Then
                        ' A confirmation is asked only when more than one cost centre code is
                        ' linked, and answering No leaves everything unchanged.
                        If AdjustmentCodes.Count > 1 Then

                            Dim strStaffCode As String = String.Join(",", AdjustmentCodes)

                            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are You Sure You Wish To Finalise? Cost Centres Linked = " & vbCrLf & strStaffCode, MsgBoxStyle.YesNo, "Warning") = DialogResult.No Then
                                Exit Sub
                            End If

                        End If
                    End If

                    ' State changes only when TryConfirmDay succeeds. The change flag is cleared
                    ' only when the username fails IsValidTextInput.
                    If _timesheetSource.TryConfirmDay(False, IsValidTextInput(modSession.Username), _originalTimesheet, _timesheet) Then
                        If Not IsValidTextInput(modSession.Username) Then
                            SetEditorChanged(_timesheetSource, False)
                        End If
                        _timesheetSource.SetReadOnly(True, "Timesheet Has Been Finalised")
                        ApplyRowAction(scrDays, _timesheetSource.GetDayIndexBase(), ClientControls.ButtonListPanel.ButtonRole.Confirmed)
                        modSportal.Send_BridaToAudit(modSession.Username, GetUserName(_comodFiles.Access), "", strOldValue, strNewValue, False)
                        nlbFinalise.Text = "UnFinalise"
                        ' The button stays usable for unfinalising unless review of confirmed days
                        ' is denied, and admins can always use it.
                        nlbFinalise.Enabled = Not IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) OrElse _comodFiles.Access.IsAdmin()
                        nbtSave.Enabled = False
                        ApplyNotesReadOnly(_timesheetSource, True)
                    End If

                Else

                    If _comodFiles.GarviDex.EndOfDayByDepartment Then
                        If AdjustmentCodes.Count > 1 Then

                            Dim strStaffCode As String = String.Join(",", AdjustmentCodes)

                            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are You Sure You Wish To UnFinalise? Cost Centres Linked = " & vbCrLf & strStaffCode, MsgBoxStyle.YesNo, "Warning") = DialogResult.No Then
                                Exit Sub
                            End If

                        End If
                    End If

                    ' The day's confirmed flag is cleared before TryConfirmDay is called with
                    ' True.
                    _timesheetSource.SetDayConfirmed(GetEditorCount(_timesheetSource), False)

                    If _timesheetSource.TryConfirmDay(True, IsValidTextInput(modSession.Username), _originalTimesheet, _timesheet) Then
                        If Not IsValidTextInput(modSession.Username) Then
                            SetEditorChanged(_timesheetSource, False)
                        End If
                        _timesheetSource.SetReadOnly(False, "")
                        ApplyRowAction(scrDays, GetEditorCount(_timesheetSource), ClientControls.ButtonListPanel.ButtonRole.Unconfirmed)
                        modSportal.Send_BridaToAudit(modSession.Username, GetUserName(_comodFiles.Access), "", strOldValue, strNewValue, False)
                        nlbFinalise.Text = "Finalise"
                        nlbFinalise.Enabled = IsActionAllowed(_comodFiles.Access, enumUserPerm.COMPLETE_END_OF_DAY)
                        ' Save is re-enabled for system engineers, admins, or users not denied
                        ' end-of-day changes.
                        nbtSave.Enabled = CheckSystemEngineer(_comodFiles.Access) OrElse _comodFiles.Access.IsAdmin() OrElse Not IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_MODIFY_END_OF_DAY)
                        ApplyNotesReadOnly(_timesheetSource, False)
                    End If

                End If

                nlbFinaliseAll.Visible = False

                ' Upper bound 13 checks 14 days for a fortnightly sheet, otherwise 7. The first
                ' unconfirmed day shows finalise-all and leaves the handler. If every day is
                ' confirmed, it stays hidden.
                For dayIndex As Integer = 0 To If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), 13, 6)
                    If Not _timesheetSource.IsDayConfirmed(dayIndex) Then
                        nlbFinaliseAll.Visible = Not _isReadOnly AndAlso _comodFiles.GarviDex.Custom.EnableFinalisingAllTimesheets
                        Exit Sub
                    End If
                Next

            End Using

        End Sub

        Private Sub OnSaveAllowancesClick(sender As Object, e As System.EventArgs)
            ' When CanEditDay returns True, the message is shown and nothing is saved.
            If CanEditDay(_timesheetSource, GetEditorCount(_timesheetSource)) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Timesheet Has Been Finalised", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            FinalizeEditor(_timesheetSource)

            ' With an editor count of 0, the saved-at-least-once flag is reset after finalising
            ' the editor.
            If GetEditorCount(_timesheetSource) = 0 Then
                _timesheet.AllowancesSavedAtLeastOnce = False
            End If
        End Sub

        Private Sub UpdateLockDayButton(sender As Object, e As System.EventArgs)
            ' Toggles the lock first, then labels the button from the resulting state, in the same
            ' way as RefreshSalesControls.
            _timesheetSource.OnLockDayClick()

            If _timesheetSource.IsDayLocked(GetEditorCount(_timesheetSource)) Then
                nbtLockDay.Text = "Unlock Day"
            Else
                nbtLockDay.Text = "Lock Day"
            End If
        End Sub
    End Class


End Namespace
