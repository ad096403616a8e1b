' Declares a form type whose behavior comes entirely from frmPayLevelAutoAdjust.
Namespace WelroDex
''' <summary>
''' Adds no members, so everything is inherited unchanged.
''' </summary>
Public Class frmNewLookPayLevelAutoAdjust
    Inherits frmPayLevelAutoAdjust
End Class
End Namespace
