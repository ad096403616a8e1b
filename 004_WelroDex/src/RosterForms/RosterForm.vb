#Region " Imports "

Imports WelroDex
Imports WelroDex.modCommon
Imports C1.C1Report
Imports System.Web.Script.Serialization
Imports System.Threading
Imports WelroDex.frmSelectSite
Imports WelroDex.uctRosterAPIv2_0

#End Region

Namespace RosterForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class RosterForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose (disposing True), not on the
            ' finalizer path. _components stays Nothing when the form holds no designer
            ' components, which is why it is checked first.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' MyBase.Dispose sits in Finally so the base form still releases its handle and
            ' resources even if disposing the component list throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

#Region " Public Properties "

    Public _hostControl As Control

#End Region

#Region " Class Variables "

    Private _isLoading As Boolean
    Private _allDepartments As Boolean
    Private _selectedDepartments As List(Of String)
    Private _addedDepartments As List(Of String)
    Private _isLoaded2 As Boolean
    Private _isLoaded As Boolean
    Private _accrualsVisible As Boolean
    Private _autoSavePending As Boolean
    Private _closing As Boolean
    Private _isReadOnly As Boolean
    Private _cloudRoster As clRoster
    Private _currentRoster As clRoster
    Private _legacyRoster As SolriNia.Core.Roster
    Private _legacyRoster2 As SolriNia.Core.Roster
    Private _currentRoster2 As ObsaTo.Core.Roster
    Private StaffRoster As ObsaTo.Core.Roster
    Private _departmentsLoading As Boolean
    Private _pageState As PageState
    Public _hoursForm As frmHours
    Private _submittedRoster As clSubmitted
    Private _timesheet As ObsaTo.Core.Timesheet
    Public Alerts As List(Of modAlert.clsAlertDetail)
    Private _alertDetails As List(Of modAlert.clsAlertDetail)
    Private _sites As List(Of clSite)
    Private _isAccessGranted As Boolean
    Private _access As clAccess
    Private _currentFilter As String
#End Region

    ''' <summary>
    ''' Shared, so a single value serves every RosterForm in the process and keeps the referenced
    ''' form reachable while it is set.
    ''' </summary>
    Private Shared _defaultInstance As RosterForm
End Class
End Namespace
