' Declares a public class in the WelroDex namespace, adding no members here.
Namespace WelroDex
Public Class frmNewLookPayLevelsCreate
End Class
End Namespace
