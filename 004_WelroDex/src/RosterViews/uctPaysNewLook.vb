' Shows a roster's pay view on top of the base pays control, with shift controls hosted in
' pnlPays. ApplyBrandTheme recolours the panels and scrDays, then calls UpdateBrandThemePays.
' LoadRoster runs setup in a fixed order: it fills the sort combo and day buttons, initialises
' base state, reads location options, applies the stored sort, then refreshes, loads departments
' and updates the hours labels. The shared helpers take Object arguments and cast them to the
' expected type.
Imports WelroDex
Imports WelroDex.NewLook.Colours
Imports ClientControls
Imports RosterCalculations

Namespace RosterViews
Partial Class uctPaysNewLook
    Inherits WelroDex.uctPays

    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlPays As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBelowTop As System.Windows.Forms.Panel
    Friend WithEvents picPrint As System.Windows.Forms.PictureBox
    Friend WithEvents nlblHours As System.Windows.Forms.Label
    Friend WithEvents nllbHoursFor As System.Windows.Forms.Label
    Friend WithEvents scrDays As ButtonListPanel
    Friend WithEvents chkRosterByStaffMember As WelroDex.NewCheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents cboDepartments As WelroDex.NewCombo
    Friend WithEvents nlchkCostPerShift As WelroDex.NewCheckBox
    Friend WithEvents nlbCostFor As WelroDex.NewLabel
    Friend WithEvents nlbCost As WelroDex.NewLabel
    Friend WithEvents cboSort As WelroDex.NewCombo

    ''' <summary>
    ''' Sort option read from location options in LoadRoster and passed to ApplyRosterSort.
    ''' </summary>
    Private _rosterSortOption As modEnums.enmRosterSort

    ''' <summary>
    ''' Each panel is checked for Nothing so that theming does not raise a null reference if it runs
    ''' before a panel has been created.
    ''' </summary>
    Public Sub ApplyBrandTheme()
        MyBase.BackColor = modNewLookColours.REBRAND_MAGENTA
        If Not IsNothing(pnlMain) Then
            pnlMain.BackColor = REBRAND_BG
        End If
        If Not IsNothing(pnlTop) Then
            pnlTop.BackColor = REBRAND_MAGENTA
        End If
        If Not IsNothing(pnlBelowTop) Then
            pnlBelowTop.BackColor = REBRAND_MAGENTA
        End If
        If Not IsNothing(pnlPays) Then
            pnlPays.BackColor = REBRAND_BG
        End If
        If Not IsNothing(scrDays) Then
            scrDays.BackColor = REBRAND_DEEP_BLUE
        End If
        Me.UpdateBrandThemePays()
    End Sub

    Public Overrides Function GetShiftControlParent() As Control
        Return pnlPays
    End Function

    Public Sub LoadRoster(ByRef clR As clRoster, ByRef rApi10 As SolriNia.Core.Roster, ByRef rApi As ObsaTo.Core.Roster, ByVal RosterWksPerFortnight As Integer, ByVal TimeIncrement As Integer)

      Dim lstCustomColumns As New List(Of String)
      Dim iLastDay As Integer
      Dim iDay As Integer

      RosterHelpers.PopulateColumnCombos(cboSort, New NewCombo, New clSubmitted)

      ' 13 gives offsets 0 to 13, which is fourteen day headings for a fortnight; 6 gives seven
      ' headings for a single week.
      If _comodFiles.GarviDex.FortnightlyRoster Then
         iLastDay = 13
      Else
         iLastDay = 6
      End If

      For iDay = 0 To iLastDay
         lstCustomColumns.Add(Format(clR.RosterStartDate.AddDays(iDay), ""))
      Next

      scrDays.SetItems(lstCustomColumns)

      ExtInitialise(clR, rApi10, rApi, RosterWksPerFortnight, TimeIncrement)
      ExtInit()

      ' The sort option and the HideCosts flag below are read from LocOpts only after this call.
      Call _comodSerialise.ReadLocOpts(Me.ParentForm, "", "")

      _rosterSortOption = _comodFiles.LocOpts.Roster.RosterSortingOption
      ApplyRosterSort(_rosterSortOption)

      Call ExtSetupTabAndRosterStrips()
      cboDepartments.CheckBoxes = _comodFiles.GlobalSettings.Roster.MultiDepts
      RefreshMe(0)
      LoadDepartments()
      UpdateHoursLabels()

      ' With SEE_FINANCIALS, the cost checkbox is ticked unless HideCosts is set, and otherwise
      ' keeps its current state; without it, the checkbox is hidden and mbCostsShowing is cleared.
      If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
         If Not _comodFiles.LocOpts.Roster.HideCosts Then
            nlchkCostPerShift.Checked = True
         End If
      Else
         nlchkCostPerShift.Visible = False
         mbCostsShowing = False
      End If
    End Sub

    Friend Shared Function CheckAllDepartmentsAccessible(ByVal access As Object) As Boolean
        Return Global.CompilerShims.RosterHelpers.CheckAllDepartmentsAccessible(access)
    End Function

    ''' <summary>
    ''' DirectCast raises InvalidCastException if target is not a clAccess; GetRosterByStaffCheck
    ''' below casts to uctPaysNewLook in the same way.
    ''' </summary>
    Friend Shared Function GetIsSystemEngineer(ByVal target As Object) As Boolean
        Return DirectCast(target, clAccess).IsSystemEngineer
    End Function

    Friend Shared Function GetRosterByStaffCheck(ByVal target As Object) As Object
        Return DirectCast(target, uctPaysNewLook).chkRosterByStaffMember
    End Function
End Class
End Namespace
