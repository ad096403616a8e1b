' Keeps a pay roster view in step with the chosen day tab. It counts rows with paid work for a
' badge, switches which controls are visible, refreshes the daily hours total and paints clock
' markers over a shift strip. Selecting a tab records the day index, raises TabSelected, then
' either prints the hours summary and refreshes the hours label, or resets scrolling, rebuilds the
' strips and raises DateSelected. The routines share mPays, mroShift, the department filter and
' the CaptureInProgress setting, which skips several tab and layout steps.
Namespace WelroDex
Partial Class uctPays
    Inherits UserControl

    ' Repeats NewDepartmentFilter of uctPays.3.vb (line 94), the copy that is built.
#If False Then
    Public Property NewDepartmentFilter As List(Of String)
#End If

    ''' <summary>
    ''' Counts rows, not hours. Each row of the current day adds one as soon as any paid split with
    ''' a non-empty span passes the filter, because Exit For leaves only the split loop. For
    ''' example, rows with one, two and no matching splits give "Hrs: 2". When rostering by employee
    ''' the label is left untouched.
    ''' </summary>
    Private Sub UpdateTotalHoursSize()
        Dim lUseHours As Integer
        Dim I As Integer
        Dim J As Integer
        Dim oSplit As clPays.clSplit

        If mbRosterByEmployee Then
            Exit Sub
        End If

        lUseHours = 0
        If mPays.Days(GetCurrentDayIndex()).Rows.Count > 0 Then
            For I = 0 To mPays.Days(GetCurrentDayIndex()).Rows.Count - 1
                For J = 0 To mPays.Days(GetCurrentDayIndex()).Rows(I).PaidSplits.Count - 1
                    oSplit = mPays.Days(GetCurrentDayIndex()).Rows(I).PaidSplits(J)
                    If oSplit.Span.StartTime <> oSplit.Span.EndTime Then
                        ' An empty NewDepartmentFilter lets every department count; otherwise the
                        ' split's department must appear in GetDepartmentFilter().
                        If NewDepartmentFilter.Count > 0 Then
                            If GetDepartmentFilter().Contains(oSplit.Department) Then
                                lUseHours += 1
                                Exit For
                            End If
                        Else
                            lUseHours += 1
                            Exit For
                        End If
                    End If
                    oSplit = Nothing
                Next
            Next
        End If

        ' AutoSize is set before Width is read, so the right-edge placement below uses the width
        ' of the new text; height is then fixed at 20.
        _totalHoursLabel.Parent = pnlStaffCount
        _totalHoursLabel.AutoSize = True
        _totalHoursLabel.Text = "Hrs: " & CStr(lUseHours)
        ' A bold Font is built only when the current one is not bold, so repeated calls do not
        ' keep creating fonts.
        If Not _totalHoursLabel.Font.Bold Then
            _totalHoursLabel.Font = New Font(_totalHoursLabel.Font, FontStyle.Bold)
        End If
        _totalHoursLabel.Size = New Size(_totalHoursLabel.Width, 20)
        _totalHoursLabel.Left = _totalHoursLabel.Parent.Width - 0 - _totalHoursLabel.Width
        _totalHoursLabel.Top = pnlStaffCount.Top - 10

        ' Moccasin is the background outside capture in both themes; during capture it becomes the
        ' rebrand colour in dark mode or white otherwise.
        If modRebrand.ENABLE_REBRAND AndAlso _comodMain.UseRebrandDarkMode() Then
            _totalHoursLabel.BackColor = If(AppSettings.ControlHelpers.CaptureInProgress, GetRebrandBackColour(), Color.Moccasin)
            _totalHoursLabel.ForeColor = Color.White
        Else
            _totalHoursLabel.BackColor = If(AppSettings.ControlHelpers.CaptureInProgress, Color.White, Color.Moccasin)
            _totalHoursLabel.ForeColor = Color.Black
        End If

        _totalHoursLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        _totalHoursLabel.TextAlign = ContentAlignment.MiddleRight
        _totalHoursLabel.Visible = True
        _totalHoursLabel.BringToFront()
    End Sub

    Public Sub tbcPays_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tbcPays.Selecting
        ' Outside capture a missing selected tab ends the handler; during capture it continues,
        ' and each later SelectedTab use is guarded by the same capture check through AndAlso.
        If Not AppSettings.ControlHelpers.CaptureInProgress AndAlso tbcPays.SelectedTab Is Nothing Then
            Exit Sub
        End If

        If mroShift Is Nothing Then
            Exit Sub
        End If

        If mroShift(0) Is Nothing Then
            Exit Sub
        End If

        ' The day index is stored before TabSelected is raised, so handlers of that event can read
        ' miLastSelectedTabIndex.
        miLastSelectedTabIndex = GetCurrentDayIndex()
        RaiseEvent TabSelected(GetCurrentDayIndex())

        ' During capture this branch is never taken, so only the day-tab path runs.
        If Not AppSettings.ControlHelpers.CaptureInProgress AndAlso tbcPays.SelectedTab.Name = tabHours.Name Then
            radHours.Visible = True
            radTimes.Visible = True
            chkIncludeWorkedHoursOnly.Visible = True
            chkCostPerShift.Visible = False

            ' Staff is fetched only the first time it is needed and then reused.
            If mTSStaff Is Nothing Then
                mTSStaff = App.RosterHelpers.CurrentStaff
            End If

            RosterPrinting2.RosterPrintHelper.PrintRoster(App.RosterHelpers.CurrentUsername,
                                                               mTSStaff,
                                                               lvwSummary,
                                                               GetDepartmentFilter(),
                                                               App.RosterHelpers.RosterDate,
                                                               chkIncludeWorkedHoursOnly.Checked,
                                                               mRoster,
                                                               mSubmitted,
                                                               radHours.Checked)

            RefreshHourLabel()
            lblDailyCost.Visible = False
        Else
            radHours.Visible = False
            radTimes.Visible = False
            chkIncludeWorkedHoursOnly.Visible = False

            If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                chkCostPerShift.Visible = True
            Else
                chkCostPerShift.Visible = False
            End If

            lblDailyCost.Visible = True

            ' The flag is raised only while vscRoster is set to 0, and miTopVisibleLine is zeroed
            ' to match before the strips are rebuilt.
            mbIgnoreScroll = True
            vscRoster.Value = 0
            mbIgnoreScroll = False

            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                ' The shift container is moved into the selected page, so one set of strip
                ' controls serves every day tab.
                GetShiftControlParent().Parent = tbcPays.SelectedTab
            End If

            miTopVisibleLine = 0
            InitialiseRosterAndTimeStrips()
            UpdateDailyHours()

            ' The day name comes from RosterDate plus the day index: a Monday RosterDate with
            ' index 2 yields "Wednesday". The second argument is filled only for normal rosters.
            If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                RaiseEvent DateSelected(Format(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), "dddd"), Format(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), ResolveByIndex(219148)))
            Else
                RaiseEvent DateSelected(Format(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), "dddd"), "")
            End If
        End If

        ' Runs on both paths once the shift guards have passed.
        RefreshTimesheetNotes()
    End Sub

    ''' <summary>
    ''' The role list stays Nothing unless worked-hours-only is checked. mPays returns minutes,
    ''' shown as hours to two decimals, so 450 displays "7.50". Layout is skipped during capture;
    ''' otherwise the total sits 10 pixels from the parent's right edge with its heading directly to
    ''' its left.
    ''' </summary>
    Private Sub RefreshHourLabel()
        Dim values As List(Of String) = Nothing

        If chkIncludeWorkedHoursOnly.Checked Then
            values = _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True)
        End If

        lblDailyHours.Text = Format(mPays(GetDepartmentFilter(), values) / 60, "0.00")

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            lblDailyHoursHeading.Text = ResolveByIndex(691236) & IIf(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(125882), StringTable.StringTable.GetMessageText(125904)) & ResolveByIndex(24932)
            lblDailyHours.Left = lblDailyHours.Parent.Width - 10 - lblDailyHours.Width
            lblDailyHoursHeading.Left = lblDailyHours.Left - lblDailyHoursHeading.Width
        End If
    End Sub


    ''' <summary>
    ''' Draws one vertical line per clock time from the top to the bottom of mroShift(Index), at its
    ''' Left plus TimeToTextLength's offset, with the time written below. Altered times are blue,
    ''' ahead of clock-in or clock-out colour. Clock-in text starts at the line and clock-out text
    ''' ends at it. An empty ClockTimes gives iLast of -1, so nothing is drawn. Pens and brushes
    ''' live for one call and are disposed at the end.
    ''' </summary>
    Private Sub DrawLines(ByVal gr As Graphics, ByVal rowUse As clPays.clRow, ByVal Index As Integer)
        Dim I As Integer
        Dim iLast As Integer
        Dim x As Integer
        Dim strText As String
        Dim src As StringFormat
        Dim clr As Color
        Dim clrOut As Color

        Dim pn As Pen

        Dim br As SolidBrush
        Dim bg As SolidBrush

        Dim lclk As clPays.clRow

        lclk = rowUse
        Dim pnLine As Pen

        pnLine = New Pen(Brushes.Blue, 2)
        Dim pnGrey As Pen

        clr = CreateColorFromRgbCode(_comodFiles.Colours.Standard.ClockInLineColor)
        clrOut = CreateColorFromRgbCode(_comodFiles.Colours.Standard.ClockOutLineColor)

        pn = New Pen(clr, 2)
        pnGrey = New Pen(clrOut, 2)

        bg = New SolidBrush(clr)
        br = New SolidBrush(clrOut)

        iLast = lclk.ClockTimes.Count - 1

        For I = 0 To iLast
            x = mroShift(Index).Left + TimeToTextLength(mroShift(Index), lclk.ClockTimes(I).ClockTime)

            If lclk.ClockTimes(I).IsAltered Then
                gr.DrawLine(pnLine, x, mroShift(Index).Top, x, mroShift(Index).Bottom)
            ElseIf lclk.ClockTimes(I).IsClockIn Then
                gr.DrawLine(pn, x, mroShift(Index).Top, x, mroShift(Index).Bottom)
            Else
                gr.DrawLine(pnGrey, x, mroShift(Index).Top, x, mroShift(Index).Bottom)
            End If

            strText = lclk.ClockTimes(I).ClockTime.ToString(True, False)

            src = New StringFormat

            If lclk.ClockTimes(I).IsClockIn Then
                src.Alignment = StringAlignment.Near
            Else
                src.Alignment = StringAlignment.Far
            End If

            If lclk.ClockTimes(I).IsAltered Then
                gr.DrawString(strText, Me.Font, Brushes.Blue, x, mroShift(Index).Bottom, src)
            ElseIf lclk.ClockTimes(I).IsClockIn Then
                gr.DrawString(strText, Me.Font, bg, x, mroShift(Index).Bottom, src)
            Else
                gr.DrawString(strText, Me.Font, br, x, mroShift(Index).Bottom, src)
            End If

            src.Dispose()
        Next

        pnLine.Dispose()
        pn.Dispose()
        pnGrey.Dispose()
        bg.Dispose()
        br.Dispose()

        lclk = Nothing
    End Sub

End Class
End Namespace
