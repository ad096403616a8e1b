' Positions the roster scrollbar, sets up the staff-count strip panel, and builds one day's row of
' controls: a date label, a staff label, an editable shift strip, a read-only roster strip above
' it, and a shift-hours total label. Layout branches throughout on
' AppSettings.ControlHelpers.CaptureInProgress, which changes spacing, backgrounds and the later
' rebrand colouring. mbRosterByEmployee decides whether rows show dates or staff labels, and
' whether a staff-count strip is created. CreatePaysRow stores into arrays indexed by
' ControlIndex, so those arrays must already be sized to include that index.
Imports System.Drawing.Color
Imports System.Math

Namespace WelroDex
Partial Friend Class uctPays
    Inherits UserControl

#Region "Variables & Constants"

#End Region

#Region "Scroll"

    ''' <summary>
    ''' Pins vscRoster near the right edge, starting at FIRST_SHIFT_SELECTOR_TOP. The Width argument
    ''' of 0 is ignored because BoundsSpecified leaves out Width, so the scrollbar keeps its current
    ''' width.
    ''' </summary>
    Private Sub RepositionScrollbar()

        Dim right = 0

        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' In capture mode the bar sits flush against the shift parent's right edge and
            ' stretches down to that parent's bottom.
            right = CType(GetShiftParent(Me), Control).Width - vscRoster.Width
            vscRoster.SetBounds(right, FIRST_SHIFT_SELECTOR_TOP, 0, CType(GetShiftParent(Me), Control).Height - FIRST_SHIFT_SELECTOR_TOP, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Height)
            Return
        End If

        ' Outside capture mode the tab control width sets the X position, less a fixed 31.
        right = CType(GetPaysTabControl(Me), Control).Width - 31
        ' The height covers every row plus 15. For example, with a count of 7, a selector height
        ' of 20 and a strip height of 15, it is 7 * (20 + 15 + 13) + 15 = 351.
        vscRoster.SetBounds(right, FIRST_SHIFT_SELECTOR_TOP, 0, SHIFT_SELECTOR_COUNT * (SHIFT_SELECTOR_HEIGHT + ROSTER_STRIP_HEIGHT + 13) + 15, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Height)

    End Sub

#End Region

#Region "Staff Hour Strips"

    ''' <summary>
    ''' Shows pnlStaffCount and moves it into Parent. In capture mode it is transparent and spans
    ''' the full width at the origin. Otherwise it is inset 10 on each side, so a 500-wide parent
    ''' gives a 480-wide panel at (10, 10).
    ''' </summary>
    Private Sub AddStaffHourPanel(ByVal Parent As Panel)
        pnlStaffCount.Visible = True
        If AppSettings.ControlHelpers.CaptureInProgress Then
            pnlStaffCount.BackColor = Color.Transparent
            pnlStaffCount.SetBounds(0, 0, Parent.Width, STAFF_STRIP_HEIGHT)
        Else
            pnlStaffCount.BackColor = Color.Moccasin
            pnlStaffCount.SetBounds(10, 10, Parent.Width - (10 * 2), STAFF_STRIP_HEIGHT)
        End If
        pnlStaffCount.Parent = Parent
        ' Anchoring to both left and right makes the panel stretch with its parent's width.
        pnlStaffCount.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        pnlStaffCount.Name = CStr(ResolveByIndex(1005066))
        pnlStaffCount.BringToFront()
    End Sub

    ''' <summary>
    ''' Rostering by employee hides the panel and creates no strip. Otherwise each call builds a new
    ''' StaffStrip covering span in blockLength blocks and places it inside pnlStaffCount.
    ''' </summary>
    Private Sub setupStaffHourStrips(ByVal span As clPeriod, ByVal blockLength As Byte)
        If mbRosterByEmployee Then
            pnlStaffCount.Visible = False
        Else
            pnlStaffCount.Visible = True
            mssStaff = New StaffStrip(SHIFT_SELECTOR_WIDTH, STAFF_STRIP_HEIGHT, span, blockLength)
            mssStaff.Parent = pnlStaffCount
            mssStaff.Anchor = AnchorStyles.Left Or AnchorStyles.Right
            ' Only the location is applied. The strip lines up with the shift selectors, shifted 5
            ' further left outside capture mode.
            mssStaff.SetBounds(SHIFT_SELECTORS_LEFT - If(AppSettings.ControlHelpers.CaptureInProgress, 0, 5), 0, 0, 0, BoundsSpecified.Location)
            mssStaff.BringToFront()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Builds every control for row ControlIndex and parents each one. The strips and the totals
    ''' label start hidden. LeftCoordForTotals is the X position of the hours label; IsPubHol is not
    ''' read here.
    ''' </summary>
    Private Sub CreatePaysRow(ByVal ControlIndex As Integer, ByVal IsPubHol As Boolean, ByVal LeftCoordForTotals As Integer)

        ' Odd indexes (1, 3, 5 …) are the alternate rows that get the alternate colours.
        Dim alt = ControlIndex Mod 2 = 1
        Dim top As Integer

        lblDate(ControlIndex) = New Label()
        With lblDate(ControlIndex)
            .Name = "lblDate" & ControlIndex.ToString
            If App.RosterHelpers.RosterType <> 0 Then
                ' Each row's date is RosterDate plus ControlIndex days, so row 2 shows two days
                ' after it. RosterType picks between two date formats.
                .Text = Format(App.RosterHelpers.RosterDate.AddDays(ControlIndex), CStr(ResolveByIndex(219136)))
            Else
                .Text = Format(App.RosterHelpers.RosterDate.AddDays(ControlIndex), CStr(ResolveByIndex(247290)))
            End If
            ' Make labels bold
            .Font = New Font(.Font, FontStyle.Bold)
            .TextAlign = ContentAlignment.MiddleRight
            .Parent = CType(GetShiftParent(Me), Control)
        End With

        mlblStaff(ControlIndex) = New Label()
        With mlblStaff(ControlIndex)
            .AutoSize = False
            .Name = "mlblStaf" & ControlIndex.ToString
            .Text = CStr(ResolveByIndex(23240))

            'NewLook - Label to look like text box
            If AppSettings.ControlHelpers.CaptureInProgress Then
                .Cursor = Cursors.Hand
                .Font = New Font(.Font, FontStyle.Bold)
                .FlatStyle = FlatStyle.Flat
                If alt Then
                    .BackColor = Color.FromArgb(_comodFiles.Colours.Standard.NewLookAltBackColor)
                End If
            End If
            ' The staff label and the shift strip go under GetShiftControlParent, while the date
            ' label, roster strip and totals label go under GetShiftParent(Me).
            .Parent = GetShiftControlParent()
        End With

        ' Exactly one of the date and staff labels is visible, depending on the rostering mode.
        lblDate(ControlIndex).Visible = mbRosterByEmployee
        mlblStaff(ControlIndex).Visible = Not mbRosterByEmployee

        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' top is the shift strip's Y position. Capture mode uses a pitch of selector height +
            ' padding + strip height; otherwise the pitch is a fixed 48. Example (non-capture,
            ' first top 10, strip height 15, index 3): 10 + 144 + 15 - 1 = 168.
            top = FIRST_SHIFT_SELECTOR_TOP + ControlIndex * (SHIFT_SELECTOR_HEIGHT + SHIFT_SELECTOR_PADDING + ROSTER_STRIP_HEIGHT) - 1
        Else
            top = FIRST_SHIFT_SELECTOR_TOP + ControlIndex * 48 + ROSTER_STRIP_HEIGHT - 1
        End If

        ' The 1pt offsets keep the staff label aligned
        mlblStaff(ControlIndex).SetBounds(STAFF_LABEL_LEFT + 1, top - ROSTER_STRIP_HEIGHT, SHIFT_SELECTORS_LEFT - STAFF_LABEL_LEFT - STAFF_LABEL_PADDING - 1, If(AppSettings.ControlHelpers.CaptureInProgress, SHIFT_SELECTOR_HEIGHT + ROSTER_STRIP_HEIGHT - 3, 22))
        mlblStaff(ControlIndex).TextAlign = ContentAlignment.MiddleCenter

        ' The date label shares the staff label's column but is aligned with the shift strip only.
        lblDate(ControlIndex).SetBounds(STAFF_LABEL_LEFT, _
                                       top, _
                                       SHIFT_SELECTORS_LEFT - STAFF_LABEL_LEFT - STAFF_LABEL_PADDING, _
                                       If(AppSettings.ControlHelpers.CaptureInProgress, SHIFT_SELECTOR_HEIGHT, 22))

        ' The business hours are read once and supply the span and block length for both strips.
        Dim bh As clGarviDexSettings.clBusHours = _comodFiles.GarviDex.BusinessHours
        ' The editable shift strip gets role names and colours filtered by mpayUse, department
        ' names and colours, and the standard and error shift colours. Several of its flags follow
        ' Not mbRosterByEmployee.
        mroShift(ControlIndex) = New RosterStrip(alt, bh.Span, 6, bh.BlockLength, _
                                                 _comodFiles.LocOpts.MinShiftMinutes, _
                                                 bh.BlockLength, _
                                                 modRolesDepts.AllRoleNames(True, mpayUse, False, 0, False),
                                                 modRolesDepts.AllRoleTextColours(True, mpayUse, False, 0, False),
                                                 modRolesDepts.AllRoleFillColours(True, mpayUse, False, 0, False),
                                                 modRolesDepts.AllDeptNames(),
                                                 modRolesDepts.AllDeptTextColours(),
                                                 CType(GetDeptFillColours(), Color()),
                                                 "02",
                                                 _comodFiles.LocOpts.MinShiftMinutes,
                                                 Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftTextColour),
                                                 Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftFillColour),
                                                 Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftTextColour),
                                                 Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftFillColour),
                                                 _comodFiles.GlobalSettings.Roster.AllowRosterUntilCloseOrRequired,
                                                 Not mbRosterByEmployee,
                                                 Not mbRosterByEmployee, Not mbRosterByEmployee,
                                                 Nothing, Nothing,
                                                 True, "", True, False, True)
        ' The roster strip gets empty role lists and no department data. It uses ROSTER colours as
        ' both its normal and error colours, so errors are not shown in a different colour.
        mroRoster(ControlIndex) = New RosterStrip(alt, bh.Span, 6, bh.BlockLength, _
                                                     bh.BlockLength, _
                                                     0, _
                                                     New List(Of RosterStrip.RoleInfo),
                                                     New List(Of System.Drawing.Color),
                                                     New List(Of System.Drawing.Color),
                                                     Nothing, Nothing, Nothing,
                                                     CStr(ResolveByIndex(236272)),
                                                     60,
                                                     ROSTER_TEXT_COLOUR, ROSTER_FILL_COLOUR,
                                                     ROSTER_TEXT_COLOUR, ROSTER_FILL_COLOUR,
                                                     False, False, False, False,
                                                     Nothing, Nothing,
                                                     False, "", True, False, True)
        bh = Nothing

        mroShift(ControlIndex).Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        mroRoster(ControlIndex).Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        mroShift(ControlIndex).Name = StringTable.StringTable.GetMessageText(236304) & ControlIndex
        ' Both strips are created hidden.
        mroShift(ControlIndex).Visible = False
        mroShift(ControlIndex).Parent = GetShiftControlParent()
        mroShift(ControlIndex).SetBounds(SHIFT_SELECTORS_LEFT, top, SHIFT_SELECTOR_WIDTH, SHIFT_SELECTOR_HEIGHT)
        mroShift(ControlIndex).Enabled = True

        mroRoster(ControlIndex).Name = CStr(ResolveByIndex(624506)) & ControlIndex.ToString
        mroRoster(ControlIndex).Visible = False
        mroRoster(ControlIndex).Parent = CType(GetShiftParent(Me), Control)
        ' The roster strip sits ROSTER_STRIP_HEIGHT + 1 above the shift strip and is 15 high.
        ' Disabling it blocks user input, so it is display-only.
        mroRoster(ControlIndex).SetBounds(SHIFT_SELECTORS_LEFT, top - ROSTER_STRIP_HEIGHT - 1, SHIFT_SELECTOR_WIDTH, 15)
        mroRoster(ControlIndex).Enabled = False
        Me.mroRoster(ControlIndex).ForceSmallFont = True
        ' Brings the roster strip in front of overlapping siblings under the shift parent.
        mroRoster(ControlIndex).BringToFront()

        mlblShiftHours(ControlIndex) = New Label()
        mlblShiftHours(ControlIndex).AutoSize = False
        ' The totals label is 50 wide, starts 5 above top, and is 4 taller outside capture mode.
        ' Its top-right anchor keeps it at the right edge on resize.
        mlblShiftHours(ControlIndex).SetBounds(LeftCoordForTotals, _
                                               top - 5, _
                                               50, _
                                               If(AppSettings.ControlHelpers.CaptureInProgress, SHIFT_SELECTOR_HEIGHT, SHIFT_SELECTOR_HEIGHT + 4))
        mlblShiftHours(ControlIndex).Anchor = AnchorStyles.Top Or AnchorStyles.Right
        mlblShiftHours(ControlIndex).Name = "mlShfHrs" & ControlIndex.ToString
        mlblShiftHours(ControlIndex).TextAlign = ContentAlignment.MiddleRight
        mlblShiftHours(ControlIndex).Visible = False
        mlblShiftHours(ControlIndex).Parent = CType(GetShiftParent(Me), Control)
        CType(GetToolTip(Me), ToolTip).SetToolTip(mlblShiftHours(ControlIndex), CStr(ResolveByIndex(624536)))

        ' The remaining colouring applies only when rebranding is enabled and capture is in
        ' progress.
        If Not modRebrand.ENABLE_REBRAND Then Exit Sub
        If Not AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub

        mroRoster(ControlIndex).BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        mroShift(ControlIndex).BackColor = GetRebrandBackColour()

        ' Dark mode switches the staff and hours text to white.
        mlblStaff(ControlIndex).ForeColor = If(_comodMain.UseRebrandDarkMode(), Color.White, SystemColors.ControlText)
        mlblShiftHours(ControlIndex).ForeColor = If(_comodMain.UseRebrandDarkMode(), Color.White, SystemColors.ControlText)

        Dim newFill As Color
        ' Dark mode takes its alternate fill from GetAltRowColour; otherwise it uses the NewLook
        ' alternate colour.
        If _comodMain.UseRebrandDarkMode() Then
            newFill = GetAltRowColour()
        Else
            newFill = Color.FromArgb(_comodFiles.Colours.Standard.NewLookAltBackColor)
        End If

        Dim c = newFill

        ' Only the staff label alternates: odd rows get the alternate fill and even rows the
        ' rebrand back colour. This replaces any back colour set earlier.
        mlblStaff(ControlIndex).BackColor = If(alt, c, GetRebrandBackColour())

    End Sub

End Class
End Namespace
