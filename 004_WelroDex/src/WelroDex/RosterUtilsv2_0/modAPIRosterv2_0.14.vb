' Adds to the shift comparer a helper locating a shift's first split with a non-empty role.
Imports ObsaTo.Core.Roster

Namespace WelroDex.RosterUtilsv2_0
Partial Public Module modAPIRosterv2_0

    Partial Private Class RosterShiftComparer
        Implements IComparer(Of Shift)

        Private Function FindFirstNonEmptyRoleIndex(ShiftToCheck As Shift) As Integer
            Dim i2 As Integer

            ' First match in split order wins; no splits or all-empty roles yield 0.
            For i2 = 0 To ShiftToCheck.Splits.Count - 1
                If ShiftToCheck.Splits(i2).Role <> "" Then
                    Return i2
                End If
            Next

            'problem
            Return 0
        End Function
    End Class

End Module
End Namespace
