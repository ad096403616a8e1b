Imports ObsaTo.Core

Namespace WelroDex
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBulkImport_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The form owns this, and everything added to it is disposed in Dispose below.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer

    Public mAllowances As List(Of String)
    Public mAltRates As List(Of String)
    ''' <summary>
    ''' Two levels of string keys, each kept in sorted order. A repeated key at either level makes
    ''' Add throw, so check for the key or assign through the indexer.
    ''' </summary>
    Private _importedStaff As SortedList(Of String, SortedList(Of String, StaffListItem))
    Private _importAudit As clsBulkStaffFileImportAudit
    Private _mappings As Mappings
    Private _altMappings As Mappings
    Public ColumnHeadingIndexes As SortedList(Of String, Integer)
    Public mAltRatesInFile As SortedList(Of String, List(Of String))
    Protected PayrollFormat As modEnums.enmPayrollFormat

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' This is False when called from the finalizer, when other managed objects may already
            ' be finalized, so the container is disposed only on an explicit Dispose.
            If disposing Then
                ' This stays Nothing if no component was placed in a container, so the check
                ' avoids a null reference.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' Runs in Finally so the base form still releases its handle and child controls even
            ' if disposing a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
