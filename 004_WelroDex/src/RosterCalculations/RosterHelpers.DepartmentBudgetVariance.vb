Namespace RosterCalculations
Partial Module RosterHelpers

    Partial Public Class DepartmentBudgetVariance

        ''' <summary>
        ''' The department's name ("" for the whole site) and its wages less budget, as text.
        ''' </summary>
        Public Sub New(ByVal DepartmentName As String, ByVal Amount As Object)
            Me.DepartmentName = DepartmentName
            Me.Variance = ParseAmount(Amount)
        End Sub

    End Class

End Module
End Namespace
