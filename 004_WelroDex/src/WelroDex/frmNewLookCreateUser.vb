' Builds a frmCreateUser variant that adds its own designer initialization.
Namespace WelroDex
Public Class frmNewLookCreateUser
    Inherits frmCreateUser

    Public Sub New()
        ' The base form finishes constructing before this form's InitializeComponent runs.
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
End Namespace
