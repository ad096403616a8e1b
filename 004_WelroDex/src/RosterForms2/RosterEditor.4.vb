' Constructor for the roster editor form. After the designer builds its controls, it swaps several
' of them for restyled replacements and sets the base-class flags. It then prepares
' double-buffered panels and applies option-driven button visibility, tab styling and the brand
' theme. The fields below hold the editor's rosters, timesheet and editing state.
Imports AppSettings
Imports WelroDex
Imports WelroDex._comodFiles
Imports ObsaTo.Core

Namespace RosterForms2
Partial Class RosterEditor
    Inherits uctRosterAPIv2_0

    Private _submittedRecord As New clSubmitted()
    Private _timesheet As New Timesheet()
    ''' <summary>
    ''' Both public rosters start as new Roster instances rather than Nothing.
    ''' </summary>
    Public CurrentRoster As New Roster()
    Public GeneratedRoster As New Roster()
    Private _isLoading As Boolean = False
    Private _pendingAction As New InstanceHolder()
    Private _hasPendingChanges As Boolean = False
    Private _selectedDepartments As New List(Of String)
    Private _isInitialised As Boolean = True
    Private _allowEdit As Boolean = False
    Private _forceRefresh As Boolean = False
    Private _isEditable As Boolean = False
    Public CanPublish As Boolean = False

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.MaximumSize = Size.Empty

        ' This runs after InitializeComponent so that the designer-built controls exist before
        ' they are swapped for the restyled ones.
        ControlHelpers.ReplaceControl(lblDailyHours, nlbHoursRostered)
        ControlHelpers.ReplaceControl(lblDailyCost, nlbCost)
        ControlHelpers.ReplaceControl(txtDailyNotes, ntbDailyNotes)
        ControlHelpers.ReplaceControl(btnClearDay, nbtnClearDay)
        ControlHelpers.ReplaceControl(chkCostPerShift, nlchkCostPerShift)
        ControlHelpers.ReplaceControl(lblChildCount, nllblChildCount)
        ControlHelpers.CopyNumericUpDownSettings(updChildrenPerDay, nlnudChildCount)

        mbInitialised = True

        mbAlwaysShowAnExtraRow = False

        SetControlFlag(Me, True)
        PreparePanel(pnlMain)
        ApplyControlSetting(GetBufferedControl(GetTopPanel(Me)))
        ' CType throws InvalidCastException if the main or below-top panel is not a Panel.
        ApplyControlSetting(modNewControls.DoubleBuffered(CType(GetMainPanel(Me), System.Windows.Forms.Panel)))
        ApplyControlSetting(modNewControls.DoubleBuffered(CType(GetBelowTopPanel(Me), System.Windows.Forms.Panel)))

        ' The Finalise button is shown only when the application setting allows finalising
        ' rosters.
        nlbtnFinalise.Visible = GarviDex.AllowFinalisingRosters

        mbIndicateOT = _comodFiles.Colours.IndicateOT

        'Reset font size
        If LOCOpts.Roster.NLRosterTabsOverride Then

            ' Tab font size and width are changed only when the override option is set; otherwise
            ' the designer's values stay.
            scrDays.SetFontSize(LOCOpts.Roster.NlRosterTabFontSize)

            SetComboIndexStep(scrDays, LOCOpts.Roster.NLRosterTabWidth)

        End If

        ' The brand theme is applied last, after the controls have been replaced and the panels
        ' prepared.
        If modRebrand.ENABLE_REBRAND Then
            UpdateParentBrandTheme()
        End If

    End Sub

#End Region

End Class
End Namespace
