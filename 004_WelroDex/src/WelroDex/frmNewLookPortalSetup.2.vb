' Partial subclass of frmPortalSetup whose HandleFormLoad handler simply calls
' InitaliseForNewLook.
Namespace WelroDex
Partial Public Class frmNewLookPortalSetup
    Inherits WelroDex.frmPortalSetup


    Private Sub HandleFormLoad(sender As Object, e As EventArgs)
        InitaliseForNewLook()
    End Sub


End Class
End Namespace
