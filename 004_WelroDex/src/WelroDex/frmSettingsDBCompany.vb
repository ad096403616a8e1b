' Holds a settings form's disposal logic, a few fields, and shared helpers that take an untyped
' target, cast it to this form and return one of its controls. Callers holding only an Object can
' reach the form's auth, cloud file, job number, location, Xero and tracking controls. Two further
' helpers forward to a string-table lookup and to the Xero module's process starter.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSettingsDBCompany
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Public so the code that shows the form can read them afterwards; nothing in this file
    ''' assigns them.
    ''' </summary>
    Public retFileName As String
    Public retJobNumber As String

    Private _payrollFormat As modEnums.enmPayrollFormat
    Private selMYOB As clGlobalSettings.MyobSettings
    Private strAuthSecret As String

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' Components are released only on explicit disposal, not when called from finalization
            ' with disposing False.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the id straight through and returns Object, so callers use the result late-bound.
    ''' </summary>
    Friend Shared Function LookupResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function StartProcess(ByVal fileName As Object) As Object
        Return Global.WelroDex.Xero.modXero.StartProcess(fileName)
    End Function

    ''' <summary>
    ''' The DirectCast throws InvalidCastException for any other object type, and a Nothing target
    ''' fails with NullReferenceException on the member access.
    ''' </summary>
    Friend Shared Function GetAuthSecretBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDBCompany).txtAuthSecret
    End Function

    Friend Shared Function GetAuthStoreIdBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDBCompany).txtAuthStoreID
    End Function

    Friend Shared Function GetCloudFileCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDBCompany).cboCloudFile
    End Function

    Friend Shared Function GetCoFileLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDBCompany).lblCoFile
    End Function

    Friend Shared Function GetCompanyUrlBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDBCompany).txtCompanyURL
    End Function

    Friend Shared Function GetJobNumberBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDBCompany).txtJobNumber
    End Function

    Friend Shared Function GetJobNumberCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDBCompany).chkJobNumber
    End Function

    Friend Shared Function GetLocationBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDBCompany).txtLocation
    End Function

    Friend Shared Function GetXeroAuthButton(ByVal target As Object) As Object
        Return DirectCast(target, frmSettingsDBCompany).btnXeroSingleAuth
    End Function

    ''' <summary>
    ''' These last two return TextBox and ComboBox rather than Object, so callers need no cast or
    ''' late binding.
    ''' </summary>
    Friend Shared Function GetTaldetecCompanyNoBox(ByVal target As Object) As TextBox
        Return DirectCast(target, frmSettingsDBCompany).txtTaldetecCoNo
    End Function

    Friend Shared Function GetTrackingCategoriesBox(ByVal target As Object) As ComboBox
        Return DirectCast(target, frmSettingsDBCompany).cbTrackingCats
    End Function
End Class
End Namespace
