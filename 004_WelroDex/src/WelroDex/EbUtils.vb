' Declares a subclass that adds nothing to Utils, exposing only its members.
Namespace WelroDex
Public Class ebutils : Inherits Utils
End Class
End Namespace
