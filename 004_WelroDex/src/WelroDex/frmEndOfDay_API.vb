' Holds the state fields of a Windows Forms window, such as timesheet, roster and clock-time
' objects, and releases its component container when the form is disposed.
Imports ObsaTo.Core
Imports ObsaTo
Imports ObsaTo.Interfaces
Imports System.Web.Script.Serialization
Imports System.ServiceModel
Imports SolriNia.Interfaces
Imports ObsaTo.modEnums

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private _workingTimesheet As Timesheet
    Protected miTopVisibleLine As Integer
    Private _isRefreshing As Boolean
    Private _endOfDayDate As Date
    Protected mbIgnoreScroll As Boolean

    Private _timeStrip As TimeStrip
    Private _rosterStrips As RosterStripAPIv2_0()
    Private ClockStrips As RosterStripAPIv2_0()

    Private HeaderLabels() As Label
    Private StatusLabels() As Label
    Private DetailLabels() As Label
    Private _defaultClockTimes As clClockTimes
    Private _clockTimes As clClockTimes
    Private _currentDay As clClockTimes.clDay

    Protected mtTimesheetEndDate As Date
    Private _isInitialized As Boolean

    Private _roster As Roster

    Private _payGroup As Core.PayGroup

    Private _selectedDate As Date
    Private _clockFileName As String

    Private _previousDay As Core.Roster.Day

    Private _endDay As Core.Roster.Day
    Private _access As clAccess

    ''' <summary>
    ''' This field is public, so code outside the form can read or set this date directly.
    ''' </summary>
    Public retReloadStartDate As Date

    Private _clockTimesRecord As Core.ClockTimes

    Private _clockTimesDraft As clClockTimes
    Private _clockTimesOriginal As clClockTimes

    Private _firstRun As Boolean

    Private _isFirstDisplay As Boolean
    Private _parentForm As _comodMain.iSubmitTimesheetForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form's own disposal still runs even if disposing the
        ' components throws.
        Try
            ' Components are released only on an explicit Dispose call; when disposing is False
            ' the call comes from finalization, where other managed objects must not be touched.
            If disposing Then
                ' Skips disposal when the container is Nothing.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
