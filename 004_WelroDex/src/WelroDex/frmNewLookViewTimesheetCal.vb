Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookViewTimesheetCal
    Inherits WelroDex.frmViewTimesheet

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed members are released only when disposing is True. On the finalizer path they may
        ' already have been finalized, so they are left alone.
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' Runs on both paths so the base form always releases its own resources. It comes after
        ' the container so the base cleanup runs last.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Not WithEvents, so no Handles clause can bind to this control's events. Any handlers must be
    ''' attached with AddHandler.
    ''' </summary>
    Public nlchkHideZeroColumns As NewCheckBox

End Class
End Namespace
