' A frmEngPass variant that gives nltxtPassword keyboard focus as soon as the form loads.
Imports System.Windows.Forms

Namespace WelroDex
Public Class frmNewLookEngPassword
    Inherits frmEngPass

    Private Sub frmNewLookEngPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        nltxtPassword.Focus()
    End Sub
End Class
End Namespace
