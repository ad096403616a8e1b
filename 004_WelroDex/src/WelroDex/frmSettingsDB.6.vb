' Responds to a form event by handing this form to CloseForm.
Namespace WelroDex
Partial Class frmSettingsDB
    Inherits System.Windows.Forms.Form

    Private Sub HandleFormEvent(sender As Object, e As EventArgs)
        CloseForm(Me)
    End Sub
End Class
End Namespace
