' Handlers for a roster form that toggle the current roster's finalised state, open alert and
' manual-roster windows, mark mouse-wheel events handled and order checklist items.
' ConfirmFinalise flips _currentRoster2.Finalised, asking for confirmation only when finalising,
' then adjusts the edit button and re-applies the by-employee view. LoadFinalisedDates mirrors
' that flag into the shared _comodFiles.FinalisedRosters list, keyed by start date for normal
' rosters and by department filter otherwise.
Imports WelroDex
Imports WelroDex.modAlert
Imports WelroDex.MessageBox
Imports App

Namespace RosterForms
Friend Partial Class RosterForm
    Inherits System.Windows.Forms.Form

    Private Sub ConfirmFinalise(sender As System.Object, e As System.EventArgs)
        Dim bOK As Boolean

        bOK = False
        ' The finalising branch sets this caption to message 778016, so a match means this click
        ' unfinalises, with no prompt.
        If CompareStrings(GetButtonText(btnFinaliseRoster), StringTable.GetMessageText(778016), False) = 0 Then
            btnFinaliseRoster.Text = "Finalise Roster"
            _currentRoster2.Finalised = False
            bOK = True
        Else
            ' The prompt text and title use different message parts when RosterType is 0; only a
            ' Yes answer finalises, and No leaves bOK false so nothing below runs.
            If modMessageBox.Show(Me, ConcatStrings(New String() {StringTable.GetMessageText(782014), If(RosterHelpers.RosterType = 0, StringTable.GetMessageText(37594), StringTable.GetMessageText(782056)), StringTable.GetMessageText(782076), If(RosterHelpers.RosterType = 0, StringTable.GetMessageText(37594), StringTable.GetMessageText(782056)), StringTable.GetMessageText(23088)}), If(RosterHelpers.RosterType = 0, StringTable.GetMessageText(782344), StringTable.GetMessageText(782306)), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                btnFinaliseRoster.Text = StringTable.GetMessageText(778016)
                _currentRoster2.Finalised = True
                ' After finalising, the button stays usable for unfinalising only for admins or
                ' users not denied that permission.
                SetControlEnabled(btnFinaliseRoster, IsAdminUser(_comodFiles.Access) OrElse Not IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_UNFINALISE_ROSTERS))
                bOK = True
            End If
        End If

        If bOK Then
            ' A disabled edit button takes the delete button's enabled state; an enabled one ends
            ' up enabled only if a system engineer is logged in.
            If Not IsControlEnabled(GetEditButton(Me)) Then
                SetControlEnabled(GetEditButton(Me), btnDelete.Enabled)
            Else
                SetControlEnabled(GetEditButton(Me), IsSystemEngineerLoggedIn(_comodFiles.Access))
            End If
            ApplyRosterByEmployee(GetFormInstance(Me), IsCheckBoxChecked(chkRosterByEmployee))
            ' The argument is true unless the roster helpers report read-only.
            DeleteRosterFile(Not RosterHelpers.IsReadOnly)
            _isLoading = True
        End If

    End Sub

    Private Sub ShowAlerts(sender As System.Object, e As System.EventArgs)
        Dim objAlert As New frmAlerts(Alerts)

        ' ShowDialog blocks until the alerts window closes, so Dispose runs only afterwards.
        objAlert.ShowDialog()
        objAlert.Dispose()
    End Sub

    Private Sub HandleMouseWheel(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        ' DirectCast throws InvalidCastException unless the event actually arrived as
        ' HandledMouseEventArgs.
        SetMouseHandled(DirectCast(e, HandledMouseEventArgs), True)
    End Sub

    Private Sub OpenManualRoster(sender As System.Object, e As System.EventArgs)
        Dim objManual As New frmManualRoster(StaffRoster)

        SetFormTopMost(objManual, True)
        ShowControl(objManual)

    End Sub

    Private Sub LoadFinalisedDates()
        Dim i As Integer
        Dim objDate As clFinalisedRosters.Dates

        If _currentRoster2.Finalised Then
            objDate = New clFinalisedRosters.Dates()
            If RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                objDate.RosterStartDate = RosterHelpers.RosterDate
                ' The contains check keeps one entry per start date, so finalising the same roster
                ' twice adds nothing.
                If Not ContainsFinalisedDate(_comodFiles.FinalisedRosters, objDate.RosterStartDate) Then
                    _comodFiles.FinalisedRosters.Add(objDate)
                End If
            Else
                ' Entries for other roster types carry no start date and are matched by the
                ' department filter as template name instead.
                objDate.RosterStartDate = Nothing
                objDate.TemplateName = RosterHelpers.DepartmentFilter
                If Not ContainsFinalisedTemplate(_comodFiles.FinalisedRosters, objDate.TemplateName) Then
                    _comodFiles.FinalisedRosters.Add(objDate)
                End If
            End If
        Else
            ' Only the last matching entry is removed before exiting; with matches at indices 0
            ' and 2, index 2 goes and index 0 stays.
            For i = _comodFiles.FinalisedRosters.Count - 1 To 0 Step -1
                If RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                    If CompareDates(_comodFiles.FinalisedRosters(i).RosterStartDate, RosterHelpers.RosterDate) = 0 Then
                        RemoveDateAt(_comodFiles.FinalisedRosters, i)
                        Exit Sub
                    End If
                Else
                    If CompareStrings(_comodFiles.FinalisedRosters(i).TemplateName, RosterHelpers.DepartmentFilter, False) = 0 Then
                        RemoveDateAt(_comodFiles.FinalisedRosters, i)
                        Exit Sub
                    End If
                End If
            Next
        End If
    End Sub

    Private Function CompareChecklistItems(item1 As String, item2 As String) As Integer
        ' Orders two items by their positions in the checklist; item1 at index 3 and item2 at
        ' index 1 give 3.CompareTo(1) = 1, so item1 sorts after.
        Return CType(GetChecklistControl(Me), uctComboboxChecklist).Items.IndexOf(item1).CompareTo(GetListBoxIndexOf(GetChecklistItems(GetChecklistControl(Me)), item2))
    End Function

End Class
End Namespace
