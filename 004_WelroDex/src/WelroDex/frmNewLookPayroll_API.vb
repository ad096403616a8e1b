Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmNewLookPayroll_API
    Inherits frmPayroll_API

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents nckSelectAll As NewCheckBox
    Friend WithEvents nbtUnprocess As NewButton
    Friend WithEvents pbRefresh As PictureBox

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from a finalizer, so managed components are
            ' left alone. _components stays Nothing when the designer adds no non-control
            ' components.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' The base Dispose runs in Finally, so the inherited form's cleanup still happens if
            ' disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
