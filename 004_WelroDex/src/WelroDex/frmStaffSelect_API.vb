' Declares the controls and state of a Windows Forms dialog for picking staff, as one part of a
' partial class. Its own code only disposes the form's component container and offers a shared
' lookup into the string table.
Imports ObsaTo.Core


Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmStaffSelect_API
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private Components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles attach to these controls' events.
    ''' </summary>
    Friend WithEvents StaffListView As System.Windows.Forms.ListView
    Friend WithEvents NameColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents PayGroupColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents CostDifferenceColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents AvailColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents SiteColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents NotAvailableLabel As System.Windows.Forms.Label
    Friend WithEvents KeyGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents AlreadyRosteredLabel As System.Windows.Forms.Label
    Friend WithEvents PartiallyAvailableLabel As System.Windows.Forms.Label
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HeadingLabel As System.Windows.Forms.Label
    Friend WithEvents StaffChecklist As WelroDex.uctComboboxChecklist
    Friend WithEvents CalcCostsButton As System.Windows.Forms.Button

    Private ParentFormName As String
    Private SelectedDepartment As String
    Private PayGroupCode As String
    Private PayGroupName As String
    Private FilterText As String
    Private DepartmentFilter As List(Of String)
    Private ParentCallback As iParent
    Private DeselectText As String
    Private IsLoaded As Boolean
    Private AvailableStaffCodes As List(Of String)
    Private RosteredStaffCodes As List(Of String)

    ''' <summary>
    ''' These are Public, unlike the other state, so code outside the class can read them.
    ''' </summary>
    Public RetStaffCode As String
    Public RetDepartment As String

    Private CurrentDay As Date
    Private DayIndex As Integer
    Private BaseHourlyRate As Single
    Private StaffTimesheet As Timesheet
    Private StaffPayGroup As clGroups.clPayGroup
    Private CurrentRoster As Roster
    Private ThisLineRoster As APIIDList(Of Timesheet.Split)
    Private CostingTimesheet As Timesheet

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base form's Dispose run even if disposing the container throws.
        Try
            ' Components are disposed only on an explicit Dispose call, where disposing is True,
            ' and only when a container exists; during finalization, managed objects are left
            ' alone.
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Shared, so callers need no form instance. The id is passed unchanged to GetMessageText, and
    ''' its text comes back typed as Object.
    ''' </summary>
    Friend Shared Function GetListItemByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function
End Class
End Namespace
