Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSalesSettings
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents btnRefreshCompanyFiles As System.Windows.Forms.Button
    Friend WithEvents cbCompanyFiles As System.Windows.Forms.ComboBox
    Friend WithEvents pnlMYOB As System.Windows.Forms.Panel
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnUnlink As System.Windows.Forms.Button
    Friend WithEvents chkUseAPI As WelroDex.uctGroupCheck

    Public POSInterfaceSetttings As POSSalesSettings
    Public NewLookDropDowncheckBox As NewCombo

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, so the component
            ' container must not be touched. The Nothing check covers a form whose container was
            ' never created.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' The base Dispose sits in Finally so the form's own window handle and controls are
            ' still released when disposing a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
