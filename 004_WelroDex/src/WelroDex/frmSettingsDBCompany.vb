Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSettingsDBCompany
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Public retFileName As String
    Public retJobNumber As String

    Private _payrollFormat As modEnums.enmPayrollFormat
    Private selMYOB As clGlobalSettings.MyobSettings
    Private strAuthSecret As String

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, where other managed
            ' objects must not be touched. _components may be Nothing if the designer added no
            ' components.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base form still releases its window handle even if disposing
            ' a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
