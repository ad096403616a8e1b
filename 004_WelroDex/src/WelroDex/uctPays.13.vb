' Keeps the pays roster's rows in step with the control's size and the user's options. On resize
' it works out how many shift-selector rows fit. It then removes or creates row controls and
' resizes the five parallel row arrays to match. Unless rostering by employee, it also replaces
' the time strip above the rows and refreshes the staff-per-hour figures. The check-box handlers
' re-read the location options, change one setting and write them back, then refresh the totals
' that setting affects.
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Partial Friend Class uctPays
  Inherits UserControl

#Region " Constants "

#End Region

#Region " WithEvents and Objects "

#End Region

#Region " Member Vars "

#End Region

#Region " Properties "

#End Region

#Region " Methods "

  ''' <summary>
  ''' Returns at once until initialisation has finished and the roster scrollbar exists, so layout
  ''' events during construction do nothing.
  ''' </summary>
  Private Sub uctPays_Resize(sender As Object, e As EventArgs) Handles Me.Resize

    Dim iShifts As Integer
    Dim iMaxShifts As Integer
    Dim iCount As Integer
    Dim iLastHeight As Integer

    Dim iLeft As Integer
    Dim bPublicHoliday As Boolean
    Dim oCtl As Object

    Dim I As Integer

    If mbInitialised = False Then

      Exit Sub

    ElseIf vscRoster Is Nothing Then

      Exit Sub

    End If

    If AppSettings.ControlHelpers.CaptureInProgress Then

      iLastHeight = SHIFT_SELECTOR_HEIGHT

      ' Below 984 pixels of height the small selector height is used, from 984 up the large one.
      ' If the height changed, the strips are rebuilt and this resize pass stops there.
      SHIFT_SELECTOR_HEIGHT = If(Me.Height < 984, NEW_LOOK_SMALL_SHIFT_SELECTOR_HEIGHT, NEW_LOOK_LARGE_SHIFT_SELECTOR_HEIGHT)

      If SHIFT_SELECTOR_HEIGHT <> iLastHeight Then

        ExtSetupTabAndRosterStrips()
        Exit Sub

      End If

    End If

    iShifts = SHIFT_SELECTOR_COUNT

    ' During a capture the fit is measured against the shift control parent, otherwise against
    ' this control's own height.
    iMaxShifts = GetMaxVisibleShiftSelectorCount(If(AppSettings.ControlHelpers.CaptureInProgress, GetShiftControlParent().Height, Me.Height))

    iCount = iMaxShifts

    If iCount > 0 Then

      If mbRosterByEmployee Then

        ' By employee there is one row per day, 14 for a fortnightly roster and 7 otherwise,
        ' capped at what fits; 14 days with room for 10 gives 10 rows.
        iCount = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))

        If iCount > iMaxShifts Then
          iCount = iMaxShifts
        End If

      Else

        iCount = iMaxShifts

      End If

      If AppSettings.ControlHelpers.CaptureInProgress Then
        SHIFT_SELECTOR_WIDTH = Me.Parent.Width - SHIFT_SELECTOR_WIDTH_OFFSET
      Else
        SHIFT_SELECTOR_WIDTH = Me.Width - SHIFT_SELECTOR_WIDTH_OFFSET
      End If

      ' When shrinking, trailing rows are taken off their parents before the arrays are cut, so no
      ' control is left parented without an array slot; going from 12 to 9 removes rows 11, 10 and
      ' 9.
      If iCount < iShifts Then

        MAX_SHIFT_SELECTOR_COUNT = iMaxShifts
        SHIFT_SELECTOR_COUNT = iCount

        'Reset Scroller
        RepositionScrollbar()

        'Remove the excess Strips...
        For I = iShifts - 1 To iCount Step -1

          GetShiftControlParent().Controls.Remove(mlblStaff(I))
          GetShiftControlParent().Controls.Remove(mroShift(I))
          GetShiftControlParent().Controls.Remove(mroRoster(I))

          ' Date labels sit on this control's parent, not on the shift control parent.
          Me.Parent.Controls.Remove(lblDate(I))

          GetShiftControlParent().Controls.Remove(mlblShiftHours(I))

        Next I

        ' ReDim Preserve keeps the leading entries, so all five arrays stay the same length and
        ' index by row.
        ReDim Preserve mlblStaff(SHIFT_SELECTOR_COUNT - 1)
        ReDim Preserve mroShift(SHIFT_SELECTOR_COUNT - 1)
        ReDim Preserve mroRoster(SHIFT_SELECTOR_COUNT - 1)
        ReDim Preserve lblDate(SHIFT_SELECTOR_COUNT - 1)
        ReDim Preserve mlblShiftHours(SHIFT_SELECTOR_COUNT - 1)

        RecalcScrollMax()

      ElseIf iCount > iShifts Then

        MAX_SHIFT_SELECTOR_COUNT = iMaxShifts
        SHIFT_SELECTOR_COUNT = iCount

        'Reset Scroller
        RepositionScrollbar()

        ' When growing, the arrays are widened first so CreatePaysRow can fill the new slots, from
        ' the old count up to the new count minus one.
        ReDim Preserve mlblStaff(SHIFT_SELECTOR_COUNT - 1)
        ReDim Preserve mroShift(SHIFT_SELECTOR_COUNT - 1)
        ReDim Preserve mroRoster(SHIFT_SELECTOR_COUNT - 1)
        ReDim Preserve lblDate(SHIFT_SELECTOR_COUNT - 1)
        ReDim Preserve mlblShiftHours(SHIFT_SELECTOR_COUNT - 1)

        'Setup the additional selectors
        For I = iShifts To iCount - 1

          iLeft = SHIFT_SELECTORS_LEFT + SHIFT_SELECTOR_WIDTH + TOTALS_OFFSET

          bPublicHoliday = False

          ' Public holidays are only looked up for roster type 0, and always for the roster date,
          ' so every new row gets the same flag.
          If App.RosterHelpers.RosterType = 0 Then
            bPublicHoliday = _comodMain.IsPubHol(App.RosterHelpers.RosterDate, _comodFiles.PubHols, _comodFiles.LocHols, True)
          End If

          CreatePaysRow(I, bPublicHoliday, iLeft)

          RefreshShiftControlFromFilter(I)

        Next I

        RecalcScrollMax()

      Else

        ' Same row count: only the scrollbar is repositioned.
        RepositionScrollbar()

      End If

    End If

    If mbRosterByEmployee = True Then
      Exit Sub
    End If

    ' The time strip is rebuilt on each resize because its width follows SHIFT_SELECTOR_WIDTH.
    mtiTimes = Nothing

    ' Only the first TimeStrip found is removed and disposed. Exit For also stops enumeration of
    ' the collection just changed.
    For Each oCtl In Me.Parent.Controls

      If TypeOf oCtl Is TimeStrip Then
        Me.Parent.Controls.Remove(CType(oCtl, Control))
        CType(oCtl, Control).Dispose()
        Exit For
      End If

    Next

    With _comodFiles.GarviDex.BusinessHours

      ' The strip spans the business hours at the current selector width, starting with an empty
      ' period list.
      mtiTimes = New TimeStrip(TIME_STRIP_OVERHANG, SHIFT_SELECTOR_WIDTH, TIME_STRIP_HEIGHT,
                                .Span, .BlockLength, New List(Of clPeriod))

      'Stretch the time strip
      mtiTimes.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

    End With

    ' Only the location is set. During a capture the top is the staff strip height, otherwise it
    ' sits just above the first selector.
    mtiTimes.SetBounds(SHIFT_SELECTORS_LEFT - TIME_STRIP_OVERHANG,
                       If(AppSettings.ControlHelpers.CaptureInProgress, STAFF_STRIP_HEIGHT, FIRST_SHIFT_SELECTOR_TOP - SHIFT_SELECTOR_PADDING), 0, 0, BoundsSpecified.Location)

    mtiTimes.Parent = Me.Parent

    UpdateStaffPerHour()

  End Sub

  Private Sub chkIncludeWorkedHoursOnly_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkIncludeWorkedHoursOnly.CheckedChanged

    If mbInitialised = False Then
      Exit Sub
    End If

    ReadLocOpts(ParentForm, "", "")

    ' The box means worked hours only, so the stored flag is its inverse.
    LocOpts.Roster.IncludeNonWorkedHoursInPays = (chkIncludeWorkedHoursOnly.Checked = False)

    WriteLocOpts(ParentForm)

    ' Falls back to the current staff the first time.
    If mTSStaff Is Nothing Then
      mTSStaff = App.RosterHelpers.CurrentStaff
    End If

    RosterPrinting2.RosterPrintHelper.PrintRoster(App.RosterHelpers.CurrentUsername, mTSStaff, lvwSummary, GetDepartmentFilter(), App.RosterHelpers.RosterDate, chkIncludeWorkedHoursOnly.Checked, mRoster, mSubmitted, radHours.Checked)

    RefreshHourLabel()

  End Sub

  Private Sub txtNotes_DoubleClick(sender As Object, e As EventArgs) Handles txtNotes.DoubleClick

    MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, txtNotes.Text, MsgBoxStyle.OkOnly, Nothing)

  End Sub

  Private Sub chkCostPerShift_CheckedChanged(sender As Object, e As EventArgs) Handles chkCostPerShift.CheckedChanged

    ' Without the financials permission the toggle changes neither the view nor the stored option.
    If Not Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
      Exit Sub
    End If

    mbCostsShowing = chkCostPerShift.Checked

    If mbInitialised Then
      ' The refresh waits for initialisation, but the daily totals are reset either way.
      RefreshMe(0)
    End If

    'Need to reset daily totals
    UpdateDailyHours()

    ReadLocOpts(ParentForm, "", "")

    ' Costs are hidden when the box is cleared.
    LocOpts.Roster.HideCosts = Not chkCostPerShift.Checked

    WriteLocOpts(Me.ParentForm)

  End Sub

  Public Sub UpdateBrandThemePays()

    Dim i As Integer
    Dim fFore As Color
    Dim bAlt As Boolean
    Dim iMax As Integer

    Me.Parent.BackColor = REBRAND_BG
    Me.BackColor = REBRAND_BG

    'setup headers'
    pnlStaffCount.ForeColor = Color.White
    pnlStaffCount.BackColor = REBRAND_BG

    _totalHoursLabel.ForeColor = Color.White
    _totalHoursLabel.BackColor = REBRAND_BG

    'setup data'
    If mlblStaff Is Nothing Then
      Exit Sub
    End If

    ' Only rows holding a filtered day are recoloured, counting from the top visible line; with
    ' the top line at 5 and 8 days, rows 0 to 2 are coloured.
    iMax = mlblStaff.Count - 1
    For i = 0 To iMax

      ' Odd rows get the alternate back colour on the staff label.
      bAlt = i Mod 2 = 1

      If miTopVisibleLine + i >= mFiltered.Days.Count Then
        Continue For
      End If

      If i < mroShift.Count Then

        If mroShift(i) IsNot Nothing Then

          mroShift(i).BackColor = REBRAND_BG
          mroRoster(i).BackColor = REBRAND_BG
          mroShift(i).BackColor = REBRAND_BG

          mlblStaff(i).ForeColor = If(_comodMain.UseRebrandDarkMode(), Color.White, SystemColors.ControlText)

          mlblShiftHours(i).ForeColor = If(_comodMain.UseRebrandDarkMode(), Color.White, Color.Black)

          ' The alternate colour comes from the rebrand palette when rebranding is on, otherwise
          ' from the standard new-look colour.
          If modRebrand.ENABLE_REBRAND Then
            fFore = NewLook.Colours.modNewLookColours.ALT_ROW
          Else
            fFore = Color.FromArgb(Colours.Standard.NewLookAltBackColor)
          End If

          mlblStaff(i).BackColor = If(bAlt, fFore, REBRAND_BG)

        End If

      End If

    Next

  End Sub

#End Region

  ''' <summary>
  ''' Builds the pays view for the roster the form last handed over (UpdateRosterObjectRef), as
  ''' the new-look control's LoadRoster does: sizes at the control's own width and height, reads
  ''' the pays, sets up the tabs and strips, then shows the first rows.
  ''' </summary>
  Public Sub InitializePays()
    ExtInitialise(mRoster, mRosterAPIv1_0, mRosterAPIv2_0, Me.Width, Me.Height)
    ExtInit()
    ExtSetupTabAndRosterStrips()
    RefreshMe(0)
  End Sub

  ''' <summary>
  ''' An object the hosting form may hand the pays view; the roster form's designer sets it to
  ''' Nothing and no code reads it.
  ''' </summary>
  Public Property Guest As Object

End Class
End Namespace
