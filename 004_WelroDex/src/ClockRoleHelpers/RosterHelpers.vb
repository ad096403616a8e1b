' Picks the role and department for a clock-on by filtering role names for a group and showing a
' selection dialog. The results go into two module-level fields. Callers run
' PromptForRoleAndDepartment, then read SelectedRole and SelectedDepartment, which stay empty if
' no prompt applies or the dialog is cancelled.
Imports ClockOn.Rules
Imports AppSettings

Namespace ClockRoleHelpers
Friend Module RosterHelpers

    Public SelectedDepartment As String = ""
    Public SelectedRole As String = ""

    Public Function GetAvailableRoleNames(ByVal groupName As String) As List(Of String)
        ' Starts from the worked role names. It removes each role, as of Now, whose applicable
        ' groups exclude groupName; names that match no role stay in the list.
        Dim rows = ClockOnHelpers.GetWorkedRoleNames()
        Dim roles = CType(Nothing, WelroDex.clGroups).At(Now).Roles
        For i As Integer = 0 To roles.Count - 1
            If Not roles(i).ApplicGroups.Contains(groupName) Then
                If rows.Contains(roles(i).Name) Then
                    rows.Remove(roles(i).Name)
                End If
            End If
        Next
        Return rows
    End Function

    Public Sub PromptForRoleAndDepartment(ByVal groupName As String)
        ' Cleared first, so an early exit or a cancel leaves both empty.
        SelectedRole = ""
        SelectedDepartment = ""

        Dim SelectedTo As WelroDex.frmNewLookClockRoleSelect = Nothing

        If Not (ClockOnHelpers.IsRolePromptEnabled() Or ClockOnHelpers.IsDeptPromptEnabled()) OrElse Not ControlHelpers.CaptureInProgress Then
            Exit Sub
        End If

        ' When both prompts are enabled the dialog asks for both; otherwise it asks only for the
        ' enabled one.
        If ClockOnHelpers.IsDeptPromptEnabled() AndAlso ClockOnHelpers.IsRolePromptEnabled() Then
            SelectedTo = New WelroDex.frmNewLookClockRoleSelect(groupName, WelroDex.frmNewLookClockRoleSelect.enPromptFor.Both)
        ElseIf ClockOnHelpers.IsDeptPromptEnabled() Then
            SelectedTo = New WelroDex.frmNewLookClockRoleSelect(groupName, WelroDex.frmNewLookClockRoleSelect.enPromptFor.Department)
        ElseIf ClockOnHelpers.IsRolePromptEnabled() Then
            SelectedTo = New WelroDex.frmNewLookClockRoleSelect(groupName, WelroDex.frmNewLookClockRoleSelect.enPromptFor.Role)
        Else
            SelectedTo = Nothing 'disallowed at any level anyway
            GoTo DontWarn
        End If

        Try
        ' Values are copied only on OK, and the Finally disposes the form either way.
        If SelectedTo.ShowDialog() = Windows.Forms.DialogResult.OK Then

            SelectedRole = SelectedTo.SelectedRole

            SelectedDepartment = SelectedTo.SelectedDepartment

        End If
        Finally
            SelectedTo.Dispose()
        End Try

DontWarn:

    End Sub

End Module
End Namespace
