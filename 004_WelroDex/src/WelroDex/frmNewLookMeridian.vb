Namespace WelroDex
Public Class frmNewLookMeridian

    Private Sub frmNewLookMeridian_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Replaces the designer's header height of 35, only once the form is shown.
        DirectCast(ngrd, uctGrid).usrColHeaderHeight = 50
    End Sub
End Class
End Namespace
