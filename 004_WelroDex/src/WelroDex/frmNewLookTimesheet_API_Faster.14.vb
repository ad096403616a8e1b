' Toggles the selected day between confirmed and reopened, and rebuilds the timesheet grid from
' collated rows. SubmitTimesheet2 reads the finalise button's text to choose a direction. Where
' several departments are involved it asks the user first, then calls TryConfirmDay. Only on
' success does it update the read-only state, the day list, the audit log, the button and the
' notes. It then decides whether the finalise-all button should show. LoadCollatedRows pushes
' pending grid edits into _timesheet before regrouping it, so the collated view includes them.
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session
Imports WelroDex.frmNewLookTimesheet_API
Imports WelroDex._comodMain

Namespace WelroDex

Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form

    Implements INewLookTimesheet, iSubmitTimesheetForm

    Private Sub SubmitTimesheet2(sender As Object, e As EventArgs)

        Dim lastDay As Integer
        Dim auditText As String

        Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)

            Dim methodName As String = CStr(GetMemberName(GetCurrentMethod()))

            auditText = CStr(ConcatStrings(New String() {
                DirectCast(GetFinaliseLabel(Me), ButtonBase).Text,
                StringTable.StringTable.GetMessageText(4832),
                If(CountStrings(_departments) = 0, "", JoinSelectedNames()),
                CStr(LookupValue(4832)),
                _startDate.AddDays(_timesheetSource.GetDayIndexBase()).ToString(CStr(LookupValue(12760)))}))

            ' A match with message 982756 takes the reopening path: it clears read-only, marks the
            ' day Open and sets new button text. The other path confirms the day and sets the
            ' button back to 982756, so successive clicks alternate between the two paths.
            If CompareStrings(GetButtonText(GetFinaliseLabel(Me)), StringTable.StringTable.GetMessageText(982756), False) = 0 Then

                If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso CountStrings(_departments) > 1 Then
                    Dim departmentList As String = String.Join(CStr(LookupValue(4824)), _departments)
                    ' Answering No returns early with nothing changed. Leaving the Using block
                    ' still disposes the overlay.
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatTwoStrings(LookupValue(982780), departmentList)), MsgBoxStyle.YesNo, LookupValue(982928)) = DialogResult.No Then
                        Return
                    End If
                End If

                SetEditorFlagAt(_timesheetSource, CountEditorRows(_timesheetSource), False)

                ' Every state change below depends on TryConfirmDay returning True. On False, only
                ' the finalise-all check after this block runs.
                If _timesheetSource.TryConfirmDay(True, IsValidCode(modSession.Username), _originalTimesheet, _timesheet) Then

                    ' The changed flag is reset only for users whose roster bridge is not
                    ' supported.
                    If Not RosterSerialisation.RosterBridge.IsSupported(modSession.Username) Then
                        SetChanged(_timesheetSource, False)
                    End If

                    _timesheetSource.SetReadOnly(False, "")

                    scrDays.SetItemRole(_timesheetSource.GetDayIndexBase(), ClientControls.ButtonListPanel.ButtonRole.Open)

                    modSportal.Send_BridaToAudit(modSession.Username, _comodFiles.Access.UserName, "", methodName, auditText, False)

                    DirectCast(GetFinaliseLabel(Me), ButtonBase).Text = CStr(LookupValue(980948))
                    ' After reopening, the button stays usable only for users allowed to complete
                    ' end of day.
                    DirectCast(GetFinaliseLabel(Me), Control).Enabled = IsPermissionAllowed(_comodFiles.Access, enumUserPerm.COMPLETE_END_OF_DAY)

                    SetNotesReadOnlyFlag(_timesheetSource, False)

                End If

            Else

                If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso CountStrings(_departments) > 1 Then
                    Dim departmentList As String = String.Join(CStr(LookupValue(4824)), _departments)
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatTwoStrings(StringTable.StringTable.GetMessageText(982980), departmentList)), MsgBoxStyle.YesNo, LookupValue(983124)) = DialogResult.No Then
                        Return
                    End If
                End If

                If _timesheetSource.TryConfirmDay(False, IsValidCode(modSession.Username), _originalTimesheet, _timesheet) Then

                    If Not RosterSerialisation.RosterBridge.IsSupported(modSession.Username) Then
                        SetChanged(_timesheetSource, False)
                    End If

                    _timesheetSource.SetReadOnly(True, StringTable.StringTable.GetMessageText(983172))

                    DirectCast(GetScreenDays(Me), ClientControls.ButtonListPanel).SetItemRole(CountEditorRows(_timesheetSource), ClientControls.ButtonListPanel.ButtonRole.Locked)

                    modSportal.Send_BridaToAudit(modSession.Username, _comodFiles.Access.UserName, "", methodName, auditText, False)

                    SetButtonText(GetFinaliseLabel(Me), StringTable.StringTable.GetMessageText(982756))
                    ' After confirming, the button is enabled unless the user holds the
                    ' deny-review permission. Administrators are enabled either way.
                    DirectCast(GetFinaliseLabel(Me), Control).Enabled = Not IsPermissionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) OrElse IsAdministrator(_comodFiles.Access)

                    SetNotesReadOnlyFlag(_timesheetSource, True)

                End If

            End If

            ' The button is hidden first and shown again only by the loop below. If every day
            ' carries the editor flag, it stays hidden.
            nlbFinaliseAll.Visible = False

            ' A fortnightly range checks days 0 to 13, which is 14 days. Otherwise days 0 to 6 are
            ' checked.
            If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, _startDate, _endDate) Then
                lastDay = 13
            Else
                lastDay = 6
            End If

            For day As Integer = 0 To lastDay
                ' The first day without the flag decides visibility and ends the method. The
                ' button then shows only when the form is editable and finalising all timesheets
                ' is enabled.
                If Not HasEditorFlag(_timesheetSource, day) Then
                    SetControlVisible(nlbFinaliseAll, Not _isReadOnly AndAlso _comodFiles.GarviDex.Custom.EnableFinalisingAllTimesheets)
                    Return
                End If
            Next

        End Using

    End Sub

    Private Sub LoadCollatedRows(sender As Object, e As EventArgs)

        Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)

            ' In read-only mode the grid is not synced back, and the dirty flag is left as it is.
            If Not _isReadOnly Then
                SyncTimesheetWithGrid(False, True)
                _isDirty = False
            End If

            BuildTimesheetGrid(AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(_timesheet))

        End Using

    End Sub

    Private Sub SetUndoRedoState() Implements iSubmitTimesheetForm.SetUndoRedoState

    End Sub

End Class
End Namespace
