Imports ObsaTo

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form
#Region "declarations"
    '===========================================
    ' declarations
    '===========================================
    Private _dayOffset As Integer
    Protected miDayIndexBase14 As Integer
    Protected miTopVisibleLine As Integer
    Private _isInitialised As Boolean
    Private _selectedDate As Date

    Protected mbIgnoreScroll As Boolean
    Private _timeStrip As TimeStrip

    ''' <summary>
    ''' These arrays stay Nothing until they are dimensioned, so indexing them before that throws.
    ''' </summary>
    Private _rosterStrips() As RosterStripAPIv2_0
    Private ClockStrips() As RosterStripAPIv2_0
    Private ClockLabels() As Label
    Private HoursLabels() As Label
    Private ConfirmedLabels() As Label
    Private _clockTimes As clClockTimes
    Private ClockTimesAlternate As clClockTimes
    Private _clockDay As clClockTimes.clDay
    Private BaseDate As Date

    'start and end date of the { selected } timesheet 
    Protected mtTimesheetStartDate As Date
    Protected mtTimesheetEndDate As Date

    Private SkipValidation As Boolean

    Private _roster As Core.Roster


    Private _payGroup As Core.PayGroup
    Private RosterDate As Date
    Private _statusText As String
    ''' <summary>
    ''' Dim at class level is Private in Visual Basic, the same as the fields around it.
    ''' </summary>
    Dim PreviousDayRoster As Core.Roster.Day

    Dim NextDayRoster As Core.Roster.Day

    Private mblnInThirdDivision As Boolean

    Private mlsSites As List(Of frmSelectSite.clSite)
    Private _access As clAccess

    Public retReloadStartDate As Date


#End Region 'DECLARATIONS
End Class
End Namespace
