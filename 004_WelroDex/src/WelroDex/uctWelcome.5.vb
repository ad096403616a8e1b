' Adds a do-nothing checkbox change handler to this partial user control.
Imports ObsaTo
Namespace WelroDex
Partial Friend Class uctWelcome
    Inherits System.Windows.Forms.UserControl
#Region "Check Boxes"
    ''' <summary>
    ''' Its signature fits System.EventHandler, so standard control events can bind here.
    ''' </summary>
    Public Sub CheckboxChanged(sender As Object, e As System.EventArgs)
    End Sub
#End Region

End Class
End Namespace
