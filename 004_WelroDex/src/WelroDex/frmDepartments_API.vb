' Holds the data for a department and staff form: a staff object, two pay-category lists, staff
' lists, user settings, two parallel objects and grid column positions. Shared helpers take an
' untyped object, cast it to this form and return one of its controls. Other shared helpers pass
' through to a message lookup and a staff-index lookup. Dispose releases the designer container
' before the base form.
Imports System.ServiceModel

Imports ObsaTo

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDepartments_API
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend _staff As clStaff = New clStaff()
    ''' <summary>
    ''' Both pay-category lists start empty rather than Nothing, so callers can add to them without
    ''' a null check.
    ''' </summary>
    Public mTrackCats As List(Of Xero.modXero.clsPayCat) = New List(Of Xero.modXero.clsPayCat)
    Public mParallelTrackCats As List(Of Xero.modXero.clsPayCat) = New List(Of Xero.modXero.clsPayCat)
    Friend mDepartmentsUpdated As Boolean
    Private AllStaff As ObsaTo.Core.StaffList
    Private DisplayedStaff As ObsaTo.Core.StaffList
    Private SessionUserSettings As ObsaTo.Core.UserSettings
    Private SecondaryUserSettings As ObsaTo.Core.UserSettings
    Private _primaryParallel As ObsaTo.Core.Parallel
    Private _secondaryParallel As ObsaTo.Core.Parallel

    Private IncludeMyobJobColumn As Boolean = False
    Private IncludeParallelMyobColumn As Boolean = False
    Private CheckRowIndex As Integer = 1
    Private CheckColumnOffset As Integer = 3
    ''' <summary>
    ''' These three indexes start at 0 until code assigns them.
    ''' </summary>
    Private ColumnIndex As Integer
    Private SortColumnIndex As Integer
    Private PayGroupColumnIndex As Integer

    ''' <summary>
    ''' Shared, so every instance reads and writes this one slot.
    ''' </summary>
    Friend Shared ActiveInstance As frmDepartments_API

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the component container
        ' throws.
        Try
            If disposing Then
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up message text by numeric id and returns it typed as Object.
    ''' </summary>
    Friend Shared Function ResolveResourceObject(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Passes all three arguments through unchanged and returns the same index.
    ''' </summary>
    Friend Shared Function IndexOfStaff(ByVal a As Object, ByVal b As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.IndexOfStaff(a, b, IncludeTerminated)
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException if target is another type, and Nothing fails when the
    ''' control is read.
    ''' </summary>
    Friend Shared Function GetAddImageButton(ByVal target As Object) As Object
        Return DirectCast(target, frmDepartments_API).btnAddImage
    End Function

    Friend Shared Function GetDepartmentDeleteButton(ByVal target As Object) As Object
        Return DirectCast(target, frmDepartments_API).btnDepartmentDelete
    End Function

    Friend Shared Function GetDepartmentEditButton(ByVal target As Object) As Object
        Return DirectCast(target, frmDepartments_API).btnDepartmentEdit
    End Function

    Friend Shared Function GetMainGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmDepartments_API).fgMain
    End Function

    Friend Shared Function GetMoveDeptUpButton(ByVal target As Object) As Object
        Return DirectCast(target, frmDepartments_API).btnMoveDeptUp
    End Function

    Friend Shared Function GetRosterByDeptCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmDepartments_API).chkRosterByDept
    End Function
End Class
End Namespace
