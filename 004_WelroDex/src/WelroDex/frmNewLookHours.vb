Imports SolriNia.Core
Imports ObsaTo.Core
Imports System.ComponentModel
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class frmNewLookHours

    ''' <summary>
    ''' Pairs each hidden frmHours control with the new-look control designed here; the designer
    ''' shrinks and hides the old ones.
    ''' </summary>
    Private Sub ConnectNewLookControls()

        AppSettings.ControlHelpers.CopyListViewSettings(lvwSummary, nlvMain, True)
        AppSettings.ControlHelpers.ReplaceControl(radHours, nraShowHours)
        AppSettings.ControlHelpers.ReplaceControl(radTimes, nraShowTimes)
        AppSettings.ControlHelpers.ReplaceControl(chkIncludeWorkedHoursOnly, nckWorkedOnly)
        AppSettings.ControlHelpers.ReplaceControl(btnPrint, nbtPrint)
        AppSettings.ControlHelpers.ReplaceControl(btnClose, nbtDone)
        nlvMain.OverrideNewLookColor = True
    End Sub


    ''' <summary>
    ''' Designer constructor: it links no controls and loads no data.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each constructor builds the controls, links them, then passes its arguments to the matching
    ''' Initialise overload. Linking needs the controls InitializeComponent creates.
    ''' </summary>
    Public Sub New(ByVal DepartmentFilter As List(Of String), ByVal StartDate As Date, ByVal Roster As clRoster, ByVal rstAPIv1_0 As SolriNia.Core.Roster, ByVal rstAPIv2_0 As ObsaTo.Core.Roster, ByVal PayUse As clGroups.clPayGroup, ByVal Initialised As Boolean)
        ' This call is required by the designer.
        InitializeComponent()

        ' Connect new controls to old ones.
        Call ConnectNewLookControls()

        Call Initialise(DepartmentFilter, StartDate, Roster, rstAPIv1_0, rstAPIv2_0, PayUse, Initialised)

    End Sub

    Public Sub New(ByVal DepartmentFilter As List(Of String), ByVal StartDate As Date, ByVal Roster As clRoster, ByVal PayUse As clGroups.clPayGroup, ByVal Initialised As Boolean)
        ' This call is required by the designer.
        InitializeComponent()

        ' Connect new controls to old ones.
        Call ConnectNewLookControls()

        Call Initialise(DepartmentFilter, StartDate, Roster, PayUse, Initialised)

    End Sub

    Public Sub New(ByVal DepartmentFilter As List(Of String), ByVal Pays As clPays, ByVal PayUse As clGroups.clPayGroup, ByVal Initialised As Boolean)
        ' This call is required by the designer.
        InitializeComponent()

        ' Connect new controls to old ones.
        Call ConnectNewLookControls()

        Call Initialise(DepartmentFilter, Pays, PayUse, Initialised)

    End Sub


    Public Sub UpdateBrandTheme()
        ' **** Set the background and foreground according to the brand-theme.
        Me.BackColor = modNewLookColours.REBRAND_BG
        Me.nraShowHours.BackColor = modNewLookColours.REBRAND_BG
        Me.nraShowHours.ForeColor = modNewLookColours.REBRAND_FG
        Me.nraShowTimes.BackColor = modNewLookColours.REBRAND_BG
        Me.nraShowTimes.ForeColor = modNewLookColours.REBRAND_FG
        ' The designer sets this check box's ForeColor to Transparent; this gives it REBRAND_FG.
        Me.nckWorkedOnly.BackColor = modNewLookColours.REBRAND_BG
        Me.nckWorkedOnly.ForeColor = modNewLookColours.REBRAND_FG
    End Sub

    Private Sub frmNewLookHours_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Load runs after the constructor, so these colours replace the designer values.
        Call UpdateBrandTheme()
    End Sub
End Class
End Namespace
