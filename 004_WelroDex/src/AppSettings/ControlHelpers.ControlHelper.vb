Namespace AppSettings
Partial Module ControlHelpers

    ''' <summary>Layout helpers for a control whose contents are rebuilt in one go.</summary>
    Friend NotInheritable Class ControlHelper

        ''' <summary>Holds back layout while the control's children are changed.</summary>
        Public Shared Sub BeginUpdate(ByVal control As Control)
            If control IsNot Nothing Then control.SuspendLayout()
        End Sub

        ''' <summary>Lets layout run again and lays the control out once.</summary>
        Public Shared Sub EndUpdate(ByVal control As Control)
            If control IsNot Nothing Then control.ResumeLayout(True)
        End Sub

        Public Shared Sub ResetLayout(ByVal control As Control)
            If control IsNot Nothing Then control.PerformLayout()
        End Sub



        ''' <summary>Reads every bound value of the control again from its data source.</summary>
        Public Shared Sub RefreshBindings(ByVal control As Control)
            If control Is Nothing Then Exit Sub
            For Each binding As Binding In control.DataBindings
                binding.ReadValue()
            Next
        End Sub

    End Class

End Module
End Namespace
