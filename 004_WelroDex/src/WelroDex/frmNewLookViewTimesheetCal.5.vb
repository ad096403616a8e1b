' Draws a calendar-style timesheet: one row per day of the current week or fortnight, each with a
' day label, a roster strip and a paid-hours label. RefreshShifts rebuilds every strip from the
' selected submitted row and overlays that staff member's clock times, and ResizeControls lays the
' same rows out against the form width. The remaining handlers keep the tab panels, the flip-clock
' option, the tick-all box and the wizard's next button in step with the controls they watch. The
' day index is shared across mlblDay, mroShift and mlblPaid, so with fortnightly rosters each
' array needs fourteen entries.
Imports WelroDex.modEnums

Namespace WelroDex
Partial Public Class frmNewLookViewTimesheetCal
    Inherits frmViewTimesheet

    Protected Overrides Sub RefreshShifts(ByVal ForWeek2 As Boolean)
        Dim sRange As String
        Dim s As String
        Dim a As Integer, tmp As Integer, lastDay As Integer
        Dim PH As List(Of clPeriod)
        Dim mDay As clSubmitted.clDay
        Dim CT As clClockTimes, CTd As Integer, CTe As Integer
        Dim mBH As clGarviDexSettings.clBusHours, paid As Single
        Dim tmpSPLITS As List(Of clSubmitted.clPaidSplit), spcnt As Integer, ee As clSubmitted.clPaidSplit
        Dim lSetTimes As List(Of RosterStrip.clSetTimes)
        Dim tmpclock As clClockTimes.clClock
        Dim mWhichCT As clClockTimes

        ' The header runs from the start date to 13 days later on fortnightly rosters, or 6 days
        ' otherwise, so a start on the 1st ends on the 14th or the 7th.
        sRange = Format(msubUse.TimeSheetStartDate, GetIconByIndex(237936)) & Global.StringTable.StringTable.GetMessageText(5448) & Format(msubUse.TimeSheetStartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), Global.StringTable.StringTable.GetMessageText(237936))
        DirectCast(GetTabsScroller(Me), Global.ClientControls.ButtonListPanel).Items(0) = sRange

        ' The loop below is inclusive, so this gives 14 or 7 day rows.
        lastDay = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

        For a = 0 To lastDay
            PH = msubUse.DayPHParts(a)
            ' The day's public holiday parts are passed when clearing and again to AddSplit, so
            ' holiday periods stay marked on the rebuilt strip.
            mroShift(a).Clear(PH, False, False)

            mBH = _comodFiles.GarviDex.BusinessHours
            ' Business hours set the strip's span and block size, and role names and colours are
            ' fetched for this day index.
            mroShift(a).Initialise(mBH.Span, mBH.BlockLength, mBH.BlockLength, 0, Color.Black, Color.GreenYellow, Color.Black, Color.GreenYellow, modRolesDepts.AllRoleNames(True, mpayUse, True, a, False), modRolesDepts.AllRoleTextColours(True, mpayUse, True, a, False), modRolesDepts.AllRoleFillColours(True, mpayUse, True, a, False), Nothing, Nothing, Nothing, True)
            mBH = Nothing

            mDay = Nothing
            mlblDay(a).Text = Format(mtStartDate.AddDays(a), "ddd d MMMM")

            ' A row index of -1 means no row is selected: mDay stays Nothing, so the paid label is
            ' blank and no splits are drawn, though clock times are still overlaid.
            If miRowIndex <> -1 Then
                mDay = msubUse.Rows(miRowIndex).Days(a)
            End If

            ' Any day with at least one public holiday part gets a light yellow label.
            If msubUse.DayPHParts(a).Count > 0 Then
                mlblDay(a).ForeColor = Color.Black
                mlblDay(a).BackColor = Color.LightYellow
            Else
                mlblDay(a).ForeColor = Color.Black
                mlblDay(a).BackColor = Color.White
            End If

            If mDay Is Nothing Then
                mlblPaid(a).Text = ""
            Else
                ' The paid minutes are divided by 60 before display. For example, 450 gives 7.50. A zero
                ' result leaves the label blank instead of showing 0.00.
                paid = mDay.TotalMinutes / 60
                If paid <> 0 Then
                    mlblPaid(a).Text = Format(paid, "0.00")
                Else
                    mlblPaid(a).Text = ""
                End If

                ' Merged splits are drawn in list order, each labelled by role type or, failing
                ' that, allowance name.
                tmpSPLITS = mDay.GetMergedSplits(msubUse.Columns)

                For spcnt = 0 To tmpSPLITS.Count - 1
                    ee = tmpSPLITS(spcnt)
                    s = ee.RoleType

                    'if the pay split is an allowance, then the role type is empty and the allowance name is shown
                    If s = "" Then
                        s = ee.AllowanceName
                    End If

                    mroShift(a).AddSplit(PH, ee.Span, s, "", ee.Department, False, enmSplitEnds.NORMAL, False, False, "")
                    ee = Nothing
                Next
            End If

            'clock times
            If a <= 6 Then
                mWhichCT = ClockTimesWeek1
            Else
                mWhichCT = ClockTimesWeek2
            End If
            CT = Clone(Of clClockTimes)(mWhichCT)

            CTd = a Mod 7 ' This is to fix the CT issue for fortnightly rosters
            ' For a = 9, CTd is 2, so the third day of the week-2 times is searched. A result of
            ' -1 means this staff code has no entry that day and the strip gets no clock marks.
            tmp = ctEntryIndex(CT.Days(CTd).Entries, msStaffCode)

            If tmp <> -1 Then
                lSetTimes = New List(Of RosterStrip.clSetTimes)
                ' Each clock is copied field by field into a set-times record, in stored order,
                ' and the whole list is handed to the strip in one call.
                For CTe = 0 To CT.Days(CTd).Entries(tmp).ClockTimes.Count - 1
                    tmpclock = CT.Days(CTd).Entries(tmp).ClockTimes(CTe)
                    lSetTimes.Add(New RosterStrip.clSetTimes(tmpclock.Time, tmpclock.IsAdded, tmpclock.IsMobile,
                                        tmpclock.IsMobileManual, tmpclock.GPSx, tmpclock.GPSy, tmpclock.MobileTimeDiffMins,
                                        tmpclock.MobileManualLocation, tmpclock.Department, tmpclock.ClockedIntoRole, tmpclock.IsClockIn))
                    tmpclock = Nothing
                Next
                mroShift(a).SetClockTimes(lSetTimes)
            End If
        Next

        ' The view returns to the first tab after every refresh.
        DirectCast(GetTabsScroller(Me), Global.ClientControls.ButtonListPanel).ShowPage(False, 0)
    End Sub

    Protected Overrides Sub ResizeControls()
        Dim a As Integer, b As Control
        Dim cv As Integer, lastDay As Integer

        ' Layout only runs once initialised, but the form is repainted either way.
        If mbInitialized Then
            'Replace the captions
            For a = GetStripsPanel(Me).Controls.Count - 1 To 0 Step -1
                b = pnlStrips.Controls(a)
                If b.Name = "Name" Then
                    GetStripsPanel(Me).Controls.Remove(b)
                    ' Widths grow with the form beyond 749 pixels: a width of 849 gives this
                    ' caption and the strips 640 pixels.
                    CreateCaption(1, "Rosters", ContentAlignment.MiddleCenter, 100, 540 + GetWidth(Me) - 749, True, "Name", pnlStrips)
                ElseIf b.Name = Global.StringTable.StringTable.GetMessageText(236416) Then
                    GetStripsPanel(Me).Controls.Remove(b)
                    CreateCaption(2, GetIconByIndex(561922), ContentAlignment.MiddleRight, 655 + GetWidth(Me) - 749, 40, False, Global.StringTable.StringTable.GetMessageText(236416), pnlStrips)
                End If
            Next

            lastDay = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

            For a = 0 To lastDay
                ' Rows are 39 pixels tall from y = 50, so day 13 sits at y = 557.
                cv = 50 + a * 39
                SetBoundsRect(mlblDay(a), 4, cv, 86, 39)
                SetBoundsRect(mroShift(a), 100, cv, 540 + GetWidth(Me) - 749, 39)
                SetBoundsRect(mlblPaid(a), 660 + GetWidth(Me) - 749, cv, 40, 39)
            Next

            InvalidateControl2(GetStripsPanel(Me))
            UpdateSurface(pnlStrips)
        End If

        InvalidateSurface(Me)
        UpdateSurface(Me)
    End Sub

    Private Sub ApplyClockOptions(sender As Object, e As EventArgs)
        ' Stored options are read first so that saving writes the flip setting together with the
        ' rest before it is applied.
        Call ReadLocOpts(Me, "", "")
        LocOpts.Time.FlipClockTimes = DirectCast(GetFlipTimesCheckBox(Me), CheckBox).Checked
        SaveFormLocation(Me)
        SetClockTimeFlipped(GetChecked(GetFlipTimesCheckBox(Me)))
    End Sub

    Private Sub RefreshStepView(sender As Object, e As EventArgs)
        ' Only step 3 shows the tabs, so other steps ignore this event.
        If miCurrentStep <> 3 Then Return
        DirectCast(GetTabsScroller(Me), Global.ClientControls.ButtonListPanel).ShowPage(False, 0)
    End Sub

    Private Sub UpdatePanelVisibility()
        ' With no tab selected, panel visibility and the print caption are left as they were.
        If GetSelectedIndex(GetTabsScroller(Me)) = -1 Then Return

        pnlStrips.Visible = CompareObjectsEqual3(GetSelectedItemValue(GetTabsScroller(Me)), GetIconByIndex(247056), False)
        SetControlVisible(pnlBreakdown, CompareObjectsEqual3(GetSelectedItemValue(GetTabsScroller(Me)), Global.StringTable.StringTable.GetMessageText(235908), False))
        btnPrint.Text = If(CompareObjectsEqual3(DirectCast(GetTabsScroller(Me), Global.ClientControls.ButtonListPanel).SelectedItemData, Global.StringTable.StringTable.GetMessageText(247056), False), GetIconByIndex(598306), GetIconByIndex(238260))
    End Sub

    Private Sub RefreshTickAllItems(sender As Object, e As EventArgs)
        Dim a As Integer

        ' Every name item is set to match the tick-all box, then its caption is switched.
        For a = 0 To GetItemCount(GetItems(GetNamesListView3(Me))) - 1
            SetListItemChecked(GetItemAt(GetItems(GetNamesListView3(Me)), a), GetChecked(GetTickAllCheckBox(Me)))
        Next

        SetButtonText63(nchkTickAll, If(nchkTickAll.Checked, Global.StringTable.StringTable.GetMessageText(906312), Global.StringTable.StringTable.GetMessageText(906264)))
    End Sub

    Private Sub UpdateNavigationButtons(ByVal sender As Object, ByVal e As EventArgs)
        SetControlVisible(GetTickAllCheckBox(Me), GetControlVisible(GetNewStep2Panel(Me)))
        ' Tick-all is checked only when the checked count equals the item count, which also holds
        ' for an empty list.
        SetCheckBoxChecked(nchkTickAll, GetListItemCount(nlvwNames.CheckedItems()) = GetItemCount(GetItems(GetNamesListView3(Me))))

        SetButtonText63(GetNextButton2(Me), If(DirectCast(GetNewStep2Panel(Me), Control).Visible, GetIconByIndex(990388), Global.StringTable.StringTable.GetMessageText(229556)))
        SetButtonStyle(GetNextButton2(Me), CType(If(GetControlVisible(GetNewStep2Panel(Me)), 0, 7), NewButton.NewButtonStyle))

        SetButtonInvertBorder(nbtnNext, DirectCast(GetNewStep2Panel(Me), Control).Visible)
        SetButtonHighlight(nbtnNext, GetControlVisible(npnlStep2))

        ' While step 2 is visible, the next button aligns with the detail panel; otherwise it sits
        ' 146 pixels right of the previous button.
        SetControlLeft(GetNextButton2(Me), If(GetControlVisible(npnlStep2), DirectCast(GetDetailPanel3(Me), Control).Left, GetControlLeft(GetNewPrevButton(Me)) + 146))
    End Sub

End Class
End Namespace
