Imports WelroDex
Namespace WelroDex
''' <summary>
''' Keeps the inherited dialog's behaviour but hides most of its controls behind restyled
''' replacements.
''' </summary>
Public Class frmNewLookPayrollPart
    Inherits frmPayrollPart

    Public Sub New()
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub
End Class
End Namespace
