' Holds the code-side part of the sales settings form: disposal of its component container, a
' string-table lookup, and a set of shared accessors. Each accessor takes the form as an untyped
' Object, casts it back to this class and hands out one of its controls, so code that only holds
' an Object reference can still reach the form's controls. One helper binds a department table to
' a combo box so that the shown text and the selected value are both the department name.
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
        ' Try/Finally makes the base form dispose even when disposing the container throws.
        Try
            ' The container is released only on an explicit Dispose call, not from the finalizer,
            ' and is skipped when no container was ever created.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' The message text comes from the shared string table by numeric id and is returned as Object,
    ''' so callers convert it themselves.
    ''' </summary>
    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' The accessors from here on all follow one pattern. A target that is not this form throws
    ''' InvalidCastException, and Nothing casts to Nothing, so reading the control then throws
    ''' NullReferenceException.
    ''' </summary>
    Friend Shared Function GetCurrentUnitsListBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).lbCurrentUnits
    End Function

    Friend Shared Function GetDefaultDeptCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).cmbDefaultDept
    End Function

    Friend Shared Function GetDeptToLinkComboBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).cmbDepttoLink
    End Function

    Friend Shared Function GetPosUnitTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).txtPosUnit
    End Function

    Friend Shared Function GetSalesTypeComboBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).cbSalesType
    End Function

    Friend Shared Sub SetComboSelectedItem(ByVal target As Object, ByVal item As Object)
        ' Selecting a combo item is delegated to the SMS send form's helper, so both forms share
        ' one behaviour for it.
        Global.WelroDex.frmSMSSend.SetComboSelectedItem(target, item)
    End Sub

    Friend Shared Function GetClientIdLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).lblClientID
    End Function

    Friend Shared Function GetClientIdTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).txtClientID
    End Function

    Friend Shared Function GetClientSecretLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).lblClientSecret
    End Function

    Friend Shared Function GetDeptsControl(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).tcDepts
    End Function

    Friend Shared Function GetMyobPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).pnlMYOB
    End Function

    Friend Shared Function GetPharmacyCodeLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).lblPharmacyCode
    End Function

    Friend Shared Function GetPharmacyCodeTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).txtPharmacyCode
    End Function

    Friend Shared Function GetRalderexPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).pnlRalderex
    End Function

    Friend Shared Function GetSecretTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSalesSettings).txtSecret
    End Function

    ' Outside a capture the scanned tills are ticked in the till combo's own list.
    Friend Shared Function GetUnitsListBox(ByVal target As Object) As CheckedListBox
        ' Unlike the other accessors, this one returns a typed CheckedListBox, so callers can use
        ' checked-item members without casting.
        Return DirectCast(target, frmSalesSettings).cmbTills.cb
    End Function

    ' The linked departments show and return their names, as the default link combo does.
    Private Shared Sub BindUnitstoCombo(ByVal combo As ComboBox, ByVal linkedDepts As DataTable)
        ' Both members are set before DataSource, so the list binds once with the right column
        ' instead of first showing each row's ToString text. SelectedValue then yields the
        ' department name string, not a row.
        combo.DisplayMember = "Department Name"
        combo.ValueMember = "Department Name"
        combo.DataSource = linkedDepts
    End Sub
End Class
End Namespace
