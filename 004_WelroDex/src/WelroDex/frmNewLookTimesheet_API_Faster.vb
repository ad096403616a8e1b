Imports ObsaTo.Core

Namespace WelroDex
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm
    Implements frmNewLookTimesheet_API.INewLookTimesheet

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Private _startDate As Date
    Private _endDate As Date
    Private _anchorDate As Date

    Private _timesheetSource As TimesheetEditing.EndOfDayTimesheetForm

    Private _isReadOnly As Boolean

    Private _payDetails As PayDetails
    Private _originalPayDetails As PayDetails

    Private _payGroup As clGroups.clPayGroup

    Private _needsCloseHandler As frmNewLookTimesheet_API.INewLookTimesheet.NeedsCloseEventHandler

    ''' <summary>
    ''' Shared, so this single field is common to every instance of the form.
    ''' </summary>
    Private Shared _currentInstance As frmNewLookTimesheet_API_Faster

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            ' disposing is False when called from the finalizer, where managed components must not
            ' be touched; _components stays Nothing when the designer adds no components.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' Finally guarantees the base form is still disposed, releasing its window handle and
            ' child controls, even if disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
