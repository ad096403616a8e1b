' Handles the roster editor's buttons: tracking unsaved edits, saving through a chain of checks,
' and switching the finalised state. The flag mbChangedForNewLook is set by MarkChanged and by
' finalise toggles, and read by the save handler to choose between a save prompt and a budget-only
' warning. On save, any failed check exits early, before the lock is released and the close event
' raised.
Imports System.Threading
Imports ObsaTo
Imports WelroDex
Imports App
Imports MessageDialogs
Imports RosterComparisons

Namespace RosterForms2
Partial Friend Class RosterEditor
    Inherits WelroDex.uctRosterAPIv2_0

    ''' <summary>
    ''' Setting this flag makes OnSaveClicked ask to save rather than only warn about budget.
    ''' </summary>
    Private Sub MarkChanged()
        mbChangedForNewLook = True

    End Sub

    Private Sub OnDailyNotesChanged(sender As Object, e As EventArgs)
        ' The label follows the notes box's visibility, not its content.
        lblDailyNotes.Visible = ntbDailyNotes.Visible
    End Sub

    Private Sub OnAddRowClicked(sender As Object, e As EventArgs)
        Me.AddEmptyRow()
    End Sub

    Private Sub OnSaveClicked(sender As Object, e As EventArgs)
        Dim response As System.Windows.Forms.DialogResult
        Dim reason As String
        Dim message As String

        ' Read-only rosters return here, so the editor is neither unlocked nor closed.
        If RosterHelpers.IsReadOnly Then
            Exit Sub
        End If

        If mbChangedForNewLook Then
            Dim budgetText As String = ""
            ' When OverBudget returns True its text leads the question, otherwise a plain save
            ' prompt is shown; Cancel reaches the final Else and exits with nothing changed.
            response = MessageBoxCompat.ShowMessage(Me, If(OverBudget(budgetText), budgetText & ", save anyway?", "Save changes?"), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Nothing)

            If response = DialogResult.Yes Then
                ' For a published normal roster, any difference from GeneratedRoster within the
                ' user's accessible departments stops the save after showing a message.
                If RosterUtilsv2_0.modAPIRosterv2_0.Published(CurrentRoster) Then
                    If RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                        If RosterComparison.HasDifferencesV2_1(GeneratedRoster, CurrentRoster, _comodFiles.Access.AccessibleDepartments()) Then
                            MessageBoxCompat.ShowMessage(Me, "Roster finalised.", MsgBoxStyle.OkOnly, Nothing)
                            Exit Sub
                        End If
                    End If
                End If

                reason = ""
                ' A True result means a staff start problem, and the reason filled in is shown to
                ' the user.
                If Me.CheckStaffStartAfter(reason) Then
                    MessageBoxCompat.ShowMessage(Me.ParentForm, "" & reason & "", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If

                If Not ConfirmRosterChange(Me.ParentForm, Nothing, Nothing, CurrentRoster) Then
                    Exit Sub
                End If

                If Not ValidateRosterEdit(Me.ParentForm, Nothing, Nothing, CurrentRoster) Then
                    Exit Sub
                End If

                ' The checks run in order: staff start, confirmation, validation, then SaveRoster;
                ' a False from any of them keeps the editor open and locked.
                If Not Me.SaveRoster() Then
                    Exit Sub
                End If
            ElseIf response = DialogResult.No Then
                ' Discarding clears the flag and deletes roster files with False, then falls
                ' through to unlock and close.
                mbChangedForNewLook = False
                RosterHelpers.DeleteRosterFiles(False)
            Else
                Exit Sub
            End If
        Else
            ' With no unsaved edits only the budget is checked; answering No keeps the editor
            ' open.
            message = ""
            If Me.OverBudget(message) Then
                If (MessageBox.Show(Me, message & ", continue finalise?", "Over Budget", Windows.Forms.MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No) Then Exit Sub
            End If
        End If

        ' Reached after a successful save, a discard, or an unchanged roster that passed the
        ' budget prompt.
        RosterHelpers.IsLocked = False
        RaiseNeedsCloseEvent()

    End Sub

    Private Sub OnFinaliseClicked(sender As Object, e As EventArgs)
        Dim display As Boolean
        display = False

        ' The button caption doubles as the finalised state.
        If nlbtnFinalise.Text = "Unfinalise" Then
            nlbtnFinalise.Text = "Finalise"
            nlbtnFinalise.Style = NewButton.NewButtonStyle.UNLOCK
            CurrentRoster.Finalised = False
            nbtAdd.Enabled = True
            Me.cboCopyFrom.Enabled = True
            display = True
        ElseIf MessageBox.Show(Me, "" & If(RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, "", "") & "" & If(RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, "", "") & "", If(RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, "Confirm", "Confirm"), Windows.Forms.MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            nlbtnFinalise.Text = "Unfinalise"
            nlbtnFinalise.Style = NewButton.NewButtonStyle.LOCK
            CurrentRoster.Finalised = True
            ' Unfinalising stays possible only for admins or users not denied that permission.
            nlbtnFinalise.Enabled = _comodFiles.Access.IsAdmin() OrElse Not _comodFiles.Access.Allowed(enumUserPerm.DENY_UNFINALISE_ROSTERS)
            nbtAdd.Enabled = False
            Me.cboCopyFrom.Enabled = False
            display = True
        End If

        If display Then
            ' This can only narrow Delete to the DeleteRosters right, never enable it.
            If btnDelete.Enabled Then
                btnDelete.Enabled = Access.DeleteRosters
            End If

            ' Either toggle counts as an edit, so the next save prompts before closing.
            mbChangedForNewLook = True
            Call CallRefresh()

            SaveSnapshotRoster()

            RosterHelpers.DeleteRosterFiles(Not RosterHelpers.IsReadOnly)
        End If

    End Sub

    Public Overrides Function IsPublished() As Boolean
        IsPublished = RosterUtilsv2_0.modAPIRosterv2_0.Published(CurrentRoster)
    End Function

    Public Overrides Function IsShiftsChanged() As Boolean
#Region "Check if a roster shift was changed"

        ' Only normal rosters are compared; other roster types always report no shift changes.
        If RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
            Return RosterComparison.HasDifferencesV2_1(GeneratedRoster, CurrentRoster, _comodFiles.Access.AccessibleDepartments())
        End If
        Return False

#End Region

    End Function

End Class
End Namespace
