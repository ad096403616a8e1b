Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewComboPopup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed objects are touched only on an explicit Dispose call; when this runs from
            ' the finalizer (disposing False), those objects may already be finalized.
            If disposing Then
                ClearOldControls()
                ' The container can be Nothing when the form holds no designer components, so it
                ' is checked before disposing.
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' Base disposal sits in Finally so the form's own handles are still released if
            ' ClearOldControls or the component disposal throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents pnlSearch As System.Windows.Forms.Panel
    Friend WithEvents nlblSearch As NewLabel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents nlTxtFilter As NewTextBox
    Friend WithEvents nlbtnCancel As NewButton
    Friend WithEvents nlBtnDone As NewButton
    Friend WithEvents fpnlList As System.Windows.Forms.FlowLayoutPanel
    Public WithEvents chkSelectAll As NewCheckBox
    Friend WithEvents nchkAlphaGroup As NewCheckBox
    Friend WithEvents pnldock As System.Windows.Forms.Panel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel

#Region "Global Variables"
    Public ControlList As List(Of Control)
    Public SortedControlList As List(Of Control)
    ' this SortedList will contain the captions of the original list as the key, and the specific list of Controls as the value. 
    ' The Key and the Values will correspond to an index in the Sorted List
    Public ControlByText As SortedList(Of String, List(Of Control))
    Public HiddenControls As List(Of Control)
    Public ReturnIndex As Integer
    Public ReturnStext As String
    ' in our local collection, there could be more than 1 entries (rows) with the same name/caption 
    ' (6 rows in the parent combo with the same value becomes 1 item in the child collection which contains 6 rows with the same text.)
    Private WithEvents SearchTimer As System.Windows.Forms.Timer
    Private _isDirty As Boolean
    Private _checkedIndex As Integer
    Private _maxTextWidth As Integer
    Private _filterActive As Boolean
#End Region

End Class
End Namespace
