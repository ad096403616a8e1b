' Designer-generated partial form class for a staff import screen. It disposes the designer's
' component container and declares a list view, a file dialog and fields for import state and
' settings. Its shared helpers each take untyped Object arguments, cast them to the concrete form,
' access, utility or settings type, and forward to string-table, message-box, text-box, quoting or
' site-lookup code elsewhere.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base form's disposal run even if disposing the component container
        ' throws.
        Try
            ' Components are released only when disposing is True, so a finalizer-driven call
            ' leaves other managed objects alone. A null container, meaning no designer
            ' components, is skipped.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents lvwStaff As System.Windows.Forms.ListView
    Friend WithEvents ofdMain As System.Windows.Forms.OpenFileDialog

    Private _selectedPayGroup As clGroups.clPayGroup
    Private _isImporting As Boolean
    Private ExtraColumn As Integer
    Private _extraText As String
    Private _appSettings As clGarviDexSettings
    Private _globalSettings As clGlobalSettings
    Private _bulkImportAudit As clsBulkStaffFileImportAudit
    Private Shared _defaultInstance As frmImportMeridianStaff_API 'Singleton instanciation

    ''' <summary>
    ''' Looks up a message's text in the string table by numeric id and returns it typed as Object.
    ''' </summary>
    Friend Shared Function LookupByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub SetTextBoxText(ByVal textBox As Object, ByVal text As Object)
        Global.WelroDex.Xero.modXero.SetTextBoxText(textBox, text)
    End Sub

    ''' <summary>
    ''' DirectCast throws InvalidCastException unless target is this form type. The label getters
    ''' below follow the same rule.
    ''' </summary>
    Friend Shared Function GetBranchToAccrualImportCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmImportMeridianStaff_API).chkBranchToAccrualImport
    End Function

    Friend Shared Function GetCreateLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmImportMeridianStaff_API).lblCreate
    End Function

    Friend Shared Function GetDeleteLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmImportMeridianStaff_API).lblDelete
    End Function

    Friend Shared Function GetInvalidLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmImportMeridianStaff_API).lblInvalid
    End Function

    Friend Shared Function GetUpdateLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmImportMeridianStaff_API).lblUpdate
    End Function

    ''' <summary>
    ''' Casts to the access object and returns its system-engineer flag. A non-clAccess argument
    ''' throws rather than returning False.
    ''' </summary>
    Friend Shared Function IsSystemEngineer(ByVal target As Object) As Boolean
        Return DirectCast(target, clAccess).IsSystemEngineer
    End Function

    Friend Shared Function GetFileToImportTextBox(ByVal target As Object) As Object
        ' Does no lookup of its own and defers to the accruals import form's helper of the same
        ' name.
        Return Global.WelroDex.frmImportAccruals.GetFileToImportTextBox(target)
    End Function

    Friend Shared Function IsSystemEngineerLoggedIn(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    ''' <summary>
    ''' When caption is Nothing, the two-argument overload runs, so buttons, icon and defaultButton
    ''' are dropped. For example, ShowMessage(owner, "Continue?", Nothing, MessageBoxButtons.YesNo)
    ''' shows no Yes/No buttons.
    ''' </summary>
    Friend Shared Function ShowMessage(ByVal owner As Object, ByVal text As Object, Optional ByVal caption As Object = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        If caption Is Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text))
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon, defaultButton)
    End Function

    ''' <summary>
    ''' Behaves exactly like ShowMessage, including dropping buttons, icon and default button when
    ''' no caption is given.
    ''' </summary>
    Friend Shared Function ShowMessageBox(ByVal owner As Object, ByVal text As Object, Optional ByVal caption As Object = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        If caption Is Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text))
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon, defaultButton)
    End Function

    ''' <summary>
    ''' Converts value to a string and passes it to the utility object's Dquote method.
    ''' </summary>
    Friend Shared Function DoubleQuote(ByVal utils As Object, ByVal value As Object) As Object
        Return DirectCast(utils, Global.WelroDex.Utils).Dquote(CStr(value))
    End Function

    Friend Shared Function FindSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        ' Returns the position that the sites collection's IndexOf reports for the given site
        ' name.
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function
End Class
End Namespace
