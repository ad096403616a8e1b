' Declares the form's buttons, labels, tab control, grid and detail panel as event-bound fields,
' along with the flags, two clock time objects and fixed-size label and strip arrays that the rest
' of the class shares; the constructor only builds the layout through InitializeComponent.
Option Explicit On
Option Strict On

Imports C1.Win.C1FlexGrid
Imports C1.C1Report
Imports C1.C1Pdf

Namespace WelroDex
Partial Public Class frmViewTimesheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in this partial class attach to these controls,
    ''' and Protected keeps them reachable from derived forms.
    ''' </summary>
    Protected WithEvents btnPrintTimesheet As System.Windows.Forms.Button
    Protected WithEvents btnPrintSummary As System.Windows.Forms.Button
    Protected WithEvents btnTickAll As System.Windows.Forms.Button
    Protected WithEvents btnUntickAll As System.Windows.Forms.Button
    Protected WithEvents lblCountHeading As System.Windows.Forms.Label
    Protected WithEvents lblCount As System.Windows.Forms.Label
    Protected WithEvents pnlDetail As System.Windows.Forms.Panel
    Protected WithEvents optPayPeriod As WelroDex.uctGroupOption
    Protected WithEvents OneWeekTabs As System.Windows.Forms.TabControl
    Protected WithEvents OneWeekGrid As System.Windows.Forms.DataGridView
    Protected WithEvents btnAwardCompare As System.Windows.Forms.Button

    Protected mbForSingleStaffMember As Boolean = False
    ''' <summary>
    ''' Each of the two names gets its own New instance rather than sharing one.
    ''' </summary>
    Protected mclkWeek1, mclkWeek2 As New clClockTimes
    Private _reportFlags As Integer = -1
    Protected mbViewingAtCentral As Boolean = False
    Protected mbPreview As Boolean = False
    Private _isLoadingData As Boolean = False
    Private SkipSiteCheck As Boolean = False
    Private IsFortnightly As Boolean = False
    Private _selectedDates As New List(Of Date)
    Private _hasChanges As Boolean = False
    Protected mbAllowConsolidationReport As Boolean = False
    Private _initialised As Boolean = False

    Protected mbAtGuild As Boolean = False
    Private _checkedWeekIndex As Integer = -1

    ''' <summary>
    ''' Visual Basic bounds are upper indices, so these arrays hold seven entries, 0 to 6, and
    ''' _totalLabels holds three.
    ''' </summary>
    Protected mroShift(6) As RosterStrip
    Protected mlblDay(6) As Label
    Protected mlblPaid(6) As Label
    Private _totalLabels(2) As Label

    Protected mbInitialized As Boolean = False
    ''' <summary>
    ''' This initializer runs inside New before InitializeComponent is called.
    ''' </summary>
    Private _garviDexSettings As clGarviDexSettings = Clone(GarviDex)

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
