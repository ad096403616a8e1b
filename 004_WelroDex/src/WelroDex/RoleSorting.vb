' Labels a shift with the role of its first split that has a role or job, falling back to that
' split's job, or a placeholder.
Namespace WelroDex
Public Class RoleSorting
    Public Sub New()
        MyBase.New()
    End Sub
    Public Function GetFirstRoleJobNameStringAndSort(ByVal Shifts As ObsaTo.Core.Timesheet.Shift) As String
        Dim i As Integer
        For i = 0 To Shifts.Splits.Count - 1

            ' Within a split, a non-empty Role takes priority over Job. A split with both fields
            ' empty is skipped, so splits ("","") then ("","Cook") return "Cook".
            If Shifts.Splits(i).Role = "" Then
                If Shifts.Splits(i).Job <> "" Then
                    Return Shifts.Splits(i).Job
                End If
            Else
                Return Shifts.Splits(i).Role
            End If
        Next

        ' Reached when there are no splits, or when every split has an empty Role and an empty
        ' Job.
        Return "**No Role Specified**"
    End Function
End Class
End Namespace
