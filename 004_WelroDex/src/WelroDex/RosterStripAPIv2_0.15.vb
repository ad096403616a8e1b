' Handles clicks on the strip's right-click menu items that set the role and department of one
' roster slot. Both handlers pick the slot the same way: slot 0 when ShiftRef.Roles.ShiftIndex is
' 1, otherwise the slot at mAction.FirstMinute. Both do nothing when ShiftRef is Nothing, and
' after writing they repaint, raise SelectionChanged and then BackupRosterStrip.
Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

#Region "Strip Event Handlers"

    Private Sub tsmiRole_Click(sender As Object, e As System.EventArgs)
        Dim clickedButton As ToolStripMenuItem = sender
        If ShiftRef Is Nothing Then Exit Sub
        If clickedButton.Name.Contains("BACKCAT_ShiftRoleButton") Then
            ' The text after "|" is read as a department index, so "BACKCAT_ShiftRoleButton|3"
            ' sets the slot's department to 3; a name with no "|" has no element 1 and indexing
            ' fails.
            Dim shiftRoleName As String() = clickedButton.Name.Split("|"c)
            If ShiftRef.Roles.ShiftIndex = 1 Then
                DeptIndex(0) = CInt(shiftRoleName(1))
            Else
                DeptIndex(mAction.FirstMinute) = CInt(shiftRoleName(1))
            End If
        End If
        ' The role is written to the same slot as above, replacing any role already assigned.
        If ShiftRef.Roles.ShiftIndex = 1 Then
            ' Tag holds the role number, written through the control's default indexed property.
            Me(0) = CInt(clickedButton.Tag)
        Else
            Me(mAction.FirstMinute) = CInt(clickedButton.Tag)
        End If
        Me.Refresh()
        RaiseEvent SelectionChanged(Me)
        RaiseEvent BackupRosterStrip(Me, Nothing)
    End Sub

    Private Sub tsmiDept_Click(sender As Object, e As System.EventArgs)
        Dim clickedButton As ToolStripMenuItem = sender
        If ShiftRef Is Nothing Then Exit Sub
        Me.mnuRightClick.Close()
        ' A ShiftIndex of zero or less makes the click only close the menu.
        If ShiftRef.Roles.ShiftIndex > 0 Then
            If ShiftRef.Roles.ShiftIndex = 1 Then
                Dim shiftDeptName As String = GetDeptName(DeptIndex(0))
                ' The test uses the department already in the slot, not the clicked one, and
                ' passes when restrictions are off, for a system engineer, or when the user's
                ' department list is empty.
                If Not _comodFiles.Access.RestrictDepartments OrElse _comodFiles.Access.IsSystemEngineer _
                   OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 _
                   OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(shiftDeptName) Then
                    DeptIndex(0) = CInt(clickedButton.Tag)
                End If
                ' Unless PersistRoleOnDeptSelect is set, the role is reset to -1 even when the
                ' access test kept the old department.
                If Not PersistRoleOnDeptSelect Then
                    Me(0) = -1
                End If
            Else
                Dim selectedDeptKey As String = GetDeptName(DeptIndex(mAction.FirstMinute))
                If Not _comodFiles.Access.RestrictDepartments OrElse _comodFiles.Access.IsSystemEngineer _
                   OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 _
                   OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(selectedDeptKey) Then
                    DeptIndex(mAction.FirstMinute) = CInt(clickedButton.Tag)
                End If
                If Not PersistRoleOnDeptSelect Then
                    Me(mAction.FirstMinute) = -1
                End If
            End If
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub
#End Region

End Class
End Namespace
