' Holds a Windows form's state: a flex grid, string-keyed lookup tables, a data table and a list
' of column names. It also provides construction and the disposal that releases the components
' container.
Imports System.ServiceModel
Imports Renci.SshNet
Imports System.Security.Cryptography
Imports WelroDex.WebReference
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report
Imports SolriNia.BridaToAPI
Imports ObsaTo.BridaToAPI
Imports MemCompressor

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMultiSiteTimeSheets
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Private _resultGrid As New C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Starts as True, so filtering counts as suspended until something clears this flag.
    ''' </summary>
    Private _filteringSuspended As Boolean = True

    ''' <summary>
    ''' SortedList keeps its keys in string order and rejects a duplicate key on Add, so each key
    ''' maps to exactly one list.
    ''' </summary>
    Private _submissionsByKey As New SortedList(Of String, List(Of clSubmitted))
    Private _settingsByKey As New SortedList(Of String, String)
    Private _entryNamesByUser As New SortedList(Of String, SortedList(Of String, String))
    Private _entryCodesByUser As New SortedList(Of String, List(Of String))
    Private _staffByCode As New SortedList(Of String, clStaff)
    ''' <summary>
    ''' Declared without New, so it stays Nothing until it is assigned.
    ''' </summary>
    Private _timeSheetTable As DataTable
    Private _filterApplied As Boolean = True
    Private _columnNames As New List(Of String)

    Public Sub New()

        ' This call is required by the designer.
        BuildLayout()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is released only on an explicit Dispose call (disposing True), not on
            ' the finalizer path.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is still disposed even if disposing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
