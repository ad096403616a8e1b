' Rebuilds the pays screen's roster area from scratch each time it runs. It sizes the shift
' selector strips to the available height and replaces the scrollbar. It then builds one tab per
' visible staff member or per roster day; in capture mode these become button-list items instead
' of tabs. Next it adds the hours tab, time strip, optional staff-count strip and totals heading,
' then one pays row per selector. The mbIniting flag stays True from before the controls are
' cleared until just before the final refresh. The per-row arrays are sized before any row is
' created.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Friend Class uctPays
    Inherits UserControl

    ''' <summary>
    ''' The arrays are sized from the maximum selector count, and the count may be lowered
    ''' afterwards. For example, a weekly by-employee roster with room for 10 strips creates 7 rows
    ''' while the arrays keep 10 slots.
    ''' </summary>
    Sub ExtSetupTabAndRosterStrips()

        Dim DateHdg As List(Of String)
        Dim Data As List(Of Object)
        Dim TotalsColLeft As Integer
        Dim IsPubHol As Boolean
        Dim StaffOrderIdx As Integer
        Dim tmpStaffIdx As Integer
        Dim ShowStaff As Boolean
        Dim J As Integer

        'Sets up the right no of shift Slector strips and if necessary the time strip.
        Dim Lbl As Label
        Dim CurrentRow As Integer
        Dim LV As ListView

        ' In capture mode the width comes from the shift parent rather than the control, and
        ' height picks the strip size at a 984 threshold. For example, a height of 1000 gives the
        ' large selector height.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            SHIFT_SELECTOR_WIDTH = GetShiftParent(Me).Width - SHIFT_SELECTOR_WIDTH_OFFSET
            SHIFT_SELECTOR_HEIGHT = If(Me.Height >= 984, NEW_LOOK_LARGE_SHIFT_SELECTOR_HEIGHT, NEW_LOOK_SMALL_SHIFT_SELECTOR_HEIGHT)
        Else
            SHIFT_SELECTOR_WIDTH = Me.Width - SHIFT_SELECTOR_WIDTH_OFFSET
        End If

        'Calc the max SSs that will fit in the height of the SS panel
        'based on the strips being scaled to fill the height of the panel.
        MAX_SHIFT_SELECTOR_COUNT = GetMaxVisibleShiftSelectorCount(If(AppSettings.ControlHelpers.CaptureInProgress, GetShiftControlParent().Height, Me.Height))
        SHIFT_SELECTOR_COUNT = MAX_SHIFT_SELECTOR_COUNT

        ' These are zero-based arrays, so each has exactly MAX_SHIFT_SELECTOR_COUNT slots, one per
        ' possible strip.
        ReDim mlblStaff(0 To SHIFT_SELECTOR_COUNT - 1)
        ReDim mroShift(0 To SHIFT_SELECTOR_COUNT - 1)
        ReDim mroRoster(0 To SHIFT_SELECTOR_COUNT - 1)
        ReDim lblDate(0 To SHIFT_SELECTOR_COUNT - 1)
        ReDim mlblShiftHours(0 To SHIFT_SELECTOR_COUNT - 1)

        mbIniting = True

        ' Existing tab pages are cleared only outside capture mode; in capture mode DateHdg and
        ' Data feed the button list panel instead.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            tbcPays.TabPages.Clear()
        End If

        ' Clearing the shift parent also removes the previous scrollbar, so a fresh VScrollBar is
        ' created and parented before it is repositioned and given its handler.
        GetShiftParent(Me).Controls.Clear()
        SetRosterScrollBar(Me, New VScrollBar)
        GetRosterScrollBar(Me).Parent = GetShiftParent(Me)

        ' By-employee mode shows one strip per roster day, 14 or 7, capped by what fits. For
        ' example, a fortnightly roster with room for 10 gives 10 strips.
        If mbRosterByEmployee Then
            SHIFT_SELECTOR_COUNT = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
            If SHIFT_SELECTOR_COUNT > MAX_SHIFT_SELECTOR_COUNT Then
                SHIFT_SELECTOR_COUNT = MAX_SHIFT_SELECTOR_COUNT
            End If
        Else
            SHIFT_SELECTOR_COUNT = MAX_SHIFT_SELECTOR_COUNT
        End If

        RepositionScrollbar()
        AddHandler CType(GetRosterScrollBar(Me), VScrollBar).ValueChanged, AddressOf vscRoster_ValueChanged
        GetRosterScrollBar(Me).Visible = True

        DateHdg = New List(Of String)
        Data = New List(Of Object)

        If mbRosterByEmployee Then
            ' The staff list is loaded only when not already held, so later calls reuse it.
            If mTSStaff Is Nothing Then
                mTSStaff = App.RosterHelpers.CurrentStaff
            End If

            ' Staff follow the roster's code order. Codes not found (-1) and terminated staff are
            ' skipped. An empty department filter shows everyone; otherwise the user must match
            ' the staff member's departments.
            For StaffOrderIdx = 0 To mPays.StaffCodeOrderFromRoster.Count - 1
                tmpStaffIdx = FindStaffIndex(mTSStaff, mPays.StaffCodeOrderFromRoster(StaffOrderIdx), True)
                If tmpStaffIdx <> -1 AndAlso Not mTSStaff(tmpStaffIdx).IsTerminated Then
                    ShowStaff = True
                    If GetDepartmentFilter().Count > 0 Then
                        ShowStaff = RosterRules2.StaffRosterHelpers.StaffMatchesDepartments(modSession.Username, mTSStaff(tmpStaffIdx).Code, GetDepartmentFilter())
                    End If

                    If ShowStaff Then
                        If AppSettings.ControlHelpers.CaptureInProgress Then
                            DateHdg.Add(mTSStaff(tmpStaffIdx).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False))
                            Data.Add(tmpStaffIdx)
                        Else
                            ' Each tab name ends with the staff index, not the tab position,
                            ' because skipped staff make the two differ.
                            tbcPays.TabPages.Add(mTSStaff(tmpStaffIdx).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False))
                            GetPaysTabControl(Me).TabPages(GetPaysTabControl(Me).TabPages.Count - 1).Name = StringTable.GetMessageText(1005006) & CStr(tmpStaffIdx)
                            GetPaysTabControl(Me).TabPages(tbcPays.TabPages.Count - 1).UseVisualStyleBackColor = True
                        End If
                    End If
                End If
            Next
        Else
            ' Date mode builds one entry per roster day starting at RosterDate: J runs 0–6 for
            ' weekly or 0–13 for fortnightly, and only normal rosters use the first date format.
            For J = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                        DateHdg.Add(Format(App.RosterHelpers.RosterDate.AddDays(J), StringTable.GetMessageText(246650)))
                    Else
                        DateHdg.Add(Format(App.RosterHelpers.RosterDate.AddDays(J), CStr(ResolveByIndex(219136))))
                    End If
                Else
                    If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                        GetPaysTabControl(Me).TabPages.Add(Format(App.RosterHelpers.RosterDate.AddDays(J), ResolveByIndex(246070)))
                    Else
                        GetPaysTabControl(Me).TabPages.Add(Format(App.RosterHelpers.RosterDate.AddDays(J), CStr(ResolveByIndex(219136))))
                    End If
                    ' TabPages(J) is the page just added, because the pages were cleared earlier,
                    ' so page position equals day offset.
                    GetPaysTabControl(Me).TabPages(J).Name = ResolveByIndex(1005006) & CStr(J)
                    GetPaysTabControl(Me).TabPages(J).UseVisualStyleBackColor = True
                End If
            Next
        End If

        ' In date mode Data stays empty, so the button list gets headings only; outside capture
        ' the day-group panel is moved onto the selected tab.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            CType(GetButtonListPanel(Me), ClientControls.ButtonListPanel).SetItemsAndData(DateHdg, Data)
        Else
            GetDayGroupPanel(Me).Parent = tbcPays.SelectedTab
        End If

        ' The hours tab is appended after the staff or day tabs, so it is always last.
        GetPaysTabControl(Me).TabPages.Add(GetHoursTabPage(Me))

        With _comodFiles.GarviDex.BusinessHours
            ' The time strip covers the business-hours span in block-length steps at the
            ' selectors' width. It is shifted left by TIME_STRIP_OVERHANG, and only its location
            ' is set afterwards.
            mtiTimes = New TimeStrip(TIME_STRIP_OVERHANG, SHIFT_SELECTOR_WIDTH, TIME_STRIP_HEIGHT,
                                     .Span,
                                     .BlockLength, New List(Of clPeriod))
            mtiTimes.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        End With

        mtiTimes.SetBounds(SHIFT_SELECTORS_LEFT - TIME_STRIP_OVERHANG,
                           If(AppSettings.ControlHelpers.CaptureInProgress, STAFF_STRIP_HEIGHT, FIRST_SHIFT_SELECTOR_TOP - SHIFT_SELECTOR_PADDING),
                           0, 0, BoundsSpecified.Location)
        mtiTimes.Parent = GetShiftParent(Me)

        If AppSettings.ControlHelpers.CaptureInProgress Then
            lblNewLookTime.Parent = GetShiftParent(Me)
            lblNewLookTime.AutoSize = False
            lblNewLookTime.SetBounds(0, STAFF_STRIP_HEIGHT, SHIFT_SELECTORS_LEFT, TIME_STRIP_HEIGHT - 3)
            lblNewLookTime.TextAlign = ContentAlignment.MiddleCenter
            lblNewLookTime.Text = ResolveByIndex(526024)
            lblNewLookTime.Font = New Font(CStr(ResolveByIndex(304838)), 10.0F, FontStyle.Bold, GraphicsUnit.Point)
            lblNewLookTime.BackColor = Color.FromArgb(255, 243, 243, 243)
            lblNewLookTime.ForeColor = Color.Black
        End If

        ' The staff-count strip and its heading label exist only in date mode.
        If Not mbRosterByEmployee Then
            AddStaffHourPanel(CType(GetShiftParent(Me), Panel))

            ' Create and position labels on staff strip
            Lbl = New Label
            Lbl.Parent = pnlStaffCount

            If AppSettings.ControlHelpers.CaptureInProgress Then
                lblNewLookStaffBorder.Parent = pnlStaffCount
                lblNewLookStaffBorder.AutoSize = False
                lblNewLookStaffBorder.SetBounds(0, 0, SHIFT_SELECTORS_LEFT, STAFF_STRIP_HEIGHT)
                lblNewLookStaffBorder.BackColor = Color.FromArgb(255, 242, 242, 242)
                lblNewLookStaffBorder.SendToBack()

                Lbl.AutoSize = False
                Lbl.SetBounds(1, 1, 144, STAFF_STRIP_HEIGHT - 2)
                Lbl.TextAlign = ContentAlignment.MiddleCenter
                Lbl.Text = ResolveByIndex(319548)
                Lbl.Font = New Font(StringTable.GetMessageText(304838), 10.0F, FontStyle.Bold)
                Lbl.BackColor = GetTransparentColor()
            Else
                Lbl.Text = StringTable.GetMessageText(1005026)
                Lbl.Font = New Font(Lbl.Font, FontStyle.Bold)
                Lbl.SetBounds(6, 0, 140, STAFF_STRIP_HEIGHT)
                Lbl.BackColor = GetMoccasinColour()
            End If

            Lbl.Visible = True
        End If

        setupStaffHourStrips(_comodFiles.GarviDex.BusinessHours.Span, _comodFiles.GarviDex.BusinessHours.BlockLength)

        ' The totals column sits 7 pixels past the selectors plus TOTALS_OFFSET, and the heading
        ' is placed a further 19 pixels right.
        TotalsColLeft = SHIFT_SELECTORS_LEFT + SHIFT_SELECTOR_WIDTH + TOTALS_OFFSET + 7

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            Dim TotalsHdg As New Label
            TotalsHdg.Parent = GetShiftControlParent()
            TotalsHdg.Text = ResolveByIndex(573026)
            TotalsHdg.AutoSize = True
            TotalsHdg.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            TotalsHdg.Font = New Font(TotalsHdg.Font, FontStyle.Bold Or FontStyle.Underline)
            TotalsHdg.Top = FIRST_SHIFT_SELECTOR_TOP - 14
            TotalsHdg.Visible = True
            TotalsHdg.Left = TotalsColLeft + 19
        End If

        ' Public-holiday status is checked only for normal rosters and only against RosterDate.
        ' The same value is passed to every row.
        IsPubHol = False
        If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
            IsPubHol = _comodMain.IsPubHol(App.RosterHelpers.RosterDate, _comodFiles.PubHols, _comodFiles.LocHols, True)
        End If

        ' Rows must be created after the arrays are resized, one per selector, using the final
        ' count.
        For CurrentRow = 0 To SHIFT_SELECTOR_COUNT - 1
            CreatePaysRow(CurrentRow, IsPubHol, TotalsColLeft)
        Next

        ' The first tab is selected before the strips are initialised. If no staff passed the
        ' filters, index 0 is the hours tab.
        GetPaysTabControl(Me).SelectedIndex = 0
        InitialiseRosterAndTimeStrips()

        LV = GetSummaryListView(Me)
        ' The summary list view is filled from the staff, department filter, date, roster and
        ' submitted data, along with the worked-hours and hours option states, then stored back.
        RosterPrinting2.RosterPrintHelper.PrintRoster(App.RosterHelpers.CurrentUsername, mTSStaff, LV, GetDepartmentFilter(), App.RosterHelpers.RosterDate, CType(GetIncludeWorkedHoursOnlyCheckBox(Me), CheckBox).Checked, mRoster, mSubmitted, CType(GetHoursRadioButton(Me), RadioButton).Checked)
        SetSummaryListView(Me, LV)

        RefreshHourLabel()

        ' The flag is cleared before the refresh, so the repaint runs with initialisation
        ' finished.
        mbIniting = False

        GetShiftParent(Me).Refresh()

        ' The capture layout is applied last, once every control it arranges exists.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ControlTools.ControlLayout.Apply(Me)
        End If

    End Sub


End Class
End Namespace
