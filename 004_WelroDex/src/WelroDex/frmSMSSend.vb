Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSMSSend
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Public NewLookrosterObject As clRoster

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is only released on an explicit Dispose call, not from the finalizer,
            ' where other managed objects may already have been collected.
            If disposing Then
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' Placed in Finally so the base form is still disposed when disposing the component
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
