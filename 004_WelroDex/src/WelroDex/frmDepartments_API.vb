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
    ''' Both pay category lists start empty rather than Nothing, so code that reads them before they
    ''' are filled gets no items instead of a null reference.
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
    Private ColumnIndex As Integer
    Private SortColumnIndex As Integer
    Private PayGroupColumnIndex As Integer

    Friend Shared ActiveInstance As frmDepartments_API

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure MyBase.Dispose still runs if disposing the component container
        ' throws, so the form's own resources are always released.
        Try
            ' Components are only disposed on an explicit Dispose call. When disposing is False
            ' the call comes from finalization, where other managed objects may already be
            ' finalized and must not be touched.
            If disposing Then
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
