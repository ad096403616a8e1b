Option Explicit On
Imports VB = Microsoft.VisualBasic

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component list throws.
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' may already be finalized, so they are only released on an explicit Dispose.
            If disposing Then
                ' _components can be Nothing when no component on the form was added to the
                ' container.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' The base form releases its own window and control resources, so it runs last.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Private _isAdministrator As Boolean
    ''' <summary>
    ''' Public, so code outside this form can set it; it is False until then.
    ''' </summary>
    Public DisableProcessing As Boolean

    'BEP-183
    Private _centralExportPrefix As String

End Class
End Namespace
