Imports C1.Win.C1FlexGrid
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAccrualImportLayout
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents FieldSelectionTab As System.Windows.Forms.TabPage
    Friend WithEvents FieldSelectPage As System.Windows.Forms.TabPage
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents KeyFieldsPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents KeyFieldsLabel As System.Windows.Forms.Label
    Friend WithEvents fpAccrualCodeFields As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents AccrualCodeFieldsLabel As System.Windows.Forms.Label
    Friend WithEvents FileViewGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents FieldSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents fpcolpos As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ColumnPositionLabel As System.Windows.Forms.Label
    Friend WithEvents ReviewButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents LayoutGroupBox As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These two radio buttons choose the layout of the file, with data either down the rows or
    ''' across the columns.
    ''' </summary>
    Friend WithEvents DataDownRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AccrualAcrossRadioButton As System.Windows.Forms.RadioButton

    Private StatusLabel As Label
    Private SelectedRange As CellRange
    Private LayoutMapping As ColumnMappingSet
    Private SecondLayoutMapping As ColumnMappingSet
    Public SiteCode As String
    Public PayGroupBatch As String
    Public AccrualCodeList As List(Of String)
    Public ForPayrollFormat As modEnums.enmPayrollFormat
    Public Mappings As clGlobalSettings

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are only disposed on an explicit Dispose call; when called from the
            ' finalizer with disposing False, other managed objects may already have been
            ' finalized and must not be touched.
            If disposing Then
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' MyBase.Dispose sits in Finally so the form's own window handle and controls are
            ' still released when disposing a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
