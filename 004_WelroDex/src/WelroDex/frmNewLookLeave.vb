' Fills the checked department list with every allowed department and ticks them all, but only
' when restrictions apply; otherwise the list is left empty.
Namespace WelroDex
Partial Public Class frmNewLookLeave
    Inherits frmCombinedLeaveUnavailability

    Public Overrides Sub LoadNewLookDepts()
        'Lets show departments instead of just permissions 
        cboDepartments.Items.Clear()
        For i = 0 To AllowedDepartments.Count - 1
            If Not IgnoreDeptRestrictions() Then
                cboDepartments.Items.Add(AllowedDepartments(i))
            End If
        Next
        ' An empty list gives -1, so the loop is skipped.
        Dim xx = cboDepartments.Items.Count - 1
        For DeptCount As Integer = 0 To xx
            If Not IgnoreDeptRestrictions() Then
                cboDepartments.SetItemChecked(DeptCount, True)
            End If
        Next
    End Sub

End Class
End Namespace
