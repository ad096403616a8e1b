' Windows Forms designer partial class for a form with a tab page holding a split container, with
' a tree view on one side and a list view with its combo box, check boxes, context menus and
' buttons on the other. It also keeps the form's data tables, user settings and change flags. Its
' shared helpers take an untyped object, cast it to this form and return its OK button or tree
' view. A separate helper looks up message text by id.
Imports ObsaTo.Core

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DepRoleLinkOnly
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even when disposing the component container
        ' throws.
        Try
            ' Components are released only on an explicit dispose (disposing True), not on the
            ' finalizer path. The container may be Nothing when the designer added no components.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents tcdept As System.Windows.Forms.TabControl
    Friend WithEvents tpDepRoleLink As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents DepartmentTree2 As System.Windows.Forms.TreeView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ViewByCombo As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowFirst As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowAll As System.Windows.Forms.CheckBox
    Friend WithEvents RoleListView As System.Windows.Forms.ListView
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents TreeviewContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveFrom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListViewContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lvadd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvremove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pnlLink As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents butExit As System.Windows.Forms.Button
    Friend WithEvents butAddRole As System.Windows.Forms.Button
    Friend WithEvents butRemove As System.Windows.Forms.Button

#Region "Variables"

    Private _utilities As Utils

    Private _loadStage As Integer
    Private _isDirty As Boolean


#End Region

#Region "Datatables"

    Private _departmentTable2 As DataTable

    Private _departmentTable As DataTable

    Private _userTable As DataTable

#End Region

#Region "Variables"
    Private _selectedUserView As tUserView
    Private _currentUserSettings As UserSettings
    Private _defaultUserSettings As UserSettings
    Private _hasChanges As Boolean
#End Region

    ''' <summary>
    ''' Passes the id straight to the string table and returns its text typed as Object.
    ''' </summary>
    Friend Shared Function LoadResourceObject(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetOkButton(ByVal target As Object) As Object
        ' DirectCast throws InvalidCastException when target is not this form type, and a Nothing
        ' target ends in a NullReferenceException on member access.
        Return DirectCast(target, DepRoleLinkOnly).OkButton
    End Function

    Friend Shared Function GetTreeView(ByVal target As Object) As TreeView
        ' The cast behaves the same way here as in GetOkButton.
        Return DirectCast(target, DepRoleLinkOnly).DepartmentTree2
    End Function

    ''' <summary>
    ''' The form can only run with the user settings read; without them it closes, as the other
    ''' settings forms do when the read fails.
    ''' </summary>
    Private Sub CheckRunForms(ByVal form As Form)
        ' Closes the form passed in, which need not be this instance, and does nothing when the
        ' settings are present.
        If _currentUserSettings Is Nothing Then form.Close()
    End Sub
End Class
End Namespace
