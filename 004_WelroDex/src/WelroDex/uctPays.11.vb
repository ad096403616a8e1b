' Keeps the control's roster scrollbar range and its daily hours, cost and hourly staff displays
' in step with the pay data. RecalcScrollMax sizes the scrollbar from either the days in the
' roster period or the rows of the current day. UpdateDailyHours fills the hours and cost labels
' for one staff member or for the current day and aligns them to the right edge. In day mode it
' then calls UpdateStaffPerHour to fill the hourly strip. While a capture is in progress, colour,
' heading and layout work is skipped.
Imports ObsaTo

Namespace WelroDex
Partial Friend Class uctPays
    Inherits System.Windows.Forms.UserControl

    Private Sub RecalcScrollMax()
        Dim MaxVal As Integer
        Dim iValue As Integer

        ' Nothing is recalculated when showing by day, no capture is running and the selected
        ' tab's name is empty.
        If Not mbRosterByEmployee AndAlso Not AppSettings.ControlHelpers.CaptureInProgress AndAlso Me.tbcPays.SelectedTab.Name = "" Then Exit Sub

        ' The flag stays True while Minimum, Maximum and Value change below and is cleared at the
        ' end; the old value is saved first so it can be restored.
        mbIgnoreScroll = True
        iValue = vscRoster.Value
        vscRoster.Minimum = 0
        MaxVal = 0

        If mbRosterByEmployee Then
            ' By employee there is one scroll step per day: 14 for fortnightly rosters, otherwise
            ' 7.
            MaxVal = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
        Else
            ' By day there is one step per row of the current day in the filtered data.
            MaxVal = mFiltered.Days(Me.GetCurrentDayIndex).Rows.Count
        End If

        ' With MaxVal 14, Maximum becomes 11; an old value of 12 would reset to 0, while 5 is
        ' kept.
        If MaxVal > Me.SHIFT_SELECTOR_COUNT Then
            vscRoster.Maximum = MaxVal - 3
            vscRoster.LargeChange = Me.SHIFT_SELECTOR_COUNT - 2
            vscRoster.Visible = True
            If iValue > Me.vscRoster.Maximum Then
                Me.vscRoster.Value = 0
            Else
                Me.vscRoster.Value = iValue
            End If
        Else
            ' Everything fits, so the bar is hidden and returned to the top.
            vscRoster.Visible = False
            vscRoster.Maximum = 1
            mbIgnoreScroll = False
            vscRoster.Value = 0
        End If
        mbIgnoreScroll = False
    End Sub

    Private Sub UpdateDailyHours()
        Dim iStaffIndex As Integer
        Dim iDay As Integer
        Dim iRow As Integer
        Dim bHoliday As Boolean
        Dim dAsCount As Single
        Dim isiUseRows As Integer
        Dim sStaffCode As String
        Dim iFilteredStaffIndex As Integer
        Dim dStaffCount As Single
        Dim crPays As System.Collections.Generic.List(Of String)

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            If Helpers2.SkinModule.IsSkinReady Then
                With CType(WelroDex.modMain.rThisSkin, clsSkin2.clTheme)
                    Me._lblDailyHoursHeading.BackColor = .FormBody.BackColor()
                    Me._lblDailyHoursHeading.ForeColor = .FormBody.ForeColor()
                End With
            Else
                Me._lblDailyHoursHeading.BackColor = System.Drawing.SystemColors.ButtonFace
                Me._lblDailyHoursHeading.ForeColor = System.Drawing.SystemColors.Highlight
            End If
        End If

        ' Roles whose time counts in the hours total; whether non-worked hours count follows the
        ' location's roster option.
        crPays = _comodMain.GetRolesCountedInWorkedHours(mpayUse, _comodFiles.LocOpts.Roster.IncludeNonWorkedHoursInPays, True)

        If Me.mbRosterByEmployee Then
            ' In employee mode nothing updates while the hours tab is selected, unless a capture
            ' is running.
            If Not AppSettings.ControlHelpers.CaptureInProgress AndAlso Me.tbcPays.SelectedTab Is Me.tabHours Then Exit Sub

            iStaffIndex = Me.GetStaffIndexForRosterByEmployee
            ' -1 means no staff member could be resolved, so the labels keep their previous text.
            If iStaffIndex = -1 Then Exit Sub

            ' Minutes become hours with two decimals, e.g. 450 minutes shows "7.50".
            lblDailyHours.Text = Format(mPays.MinutesPaidForStaffMemberInDepartment(mTSStaff.Item(iStaffIndex).Code, Me.GetDepartmentFilter, crPays) / 60, "0.00")

            dStaffCount = 0.0!
            ' Cost builds up only when this permission check passes; otherwise "0.00" is shown.
            ' Days 0 to 13 are scanned and wages are summed for rows matching the staff code.
            If mbCostsShowing AndAlso _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) AndAlso iStaffIndex <> -1 AndAlso Not RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, mTSStaff.Item(iStaffIndex), False, False) AndAlso (Not IsStaffEntryValid(mTSStaff.Item(iStaffIndex)) OrElse _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)) Then
                For iDay = 0 To 13
                    For iRow = 0 To mPays.Days(iDay).Rows.Count - 1
                        If mPays.Days(iDay).Rows.Item(iRow).StaffCode = mTSStaff.Item(iStaffIndex).Code Then
                            dStaffCount += mPays.Days(iDay).Rows.Item(iRow).GetTotalDayWage(Me.GetDepartmentFilter)
                        End If
                    Next
                Next
            End If
            Me.lblDailyCost.Text = Format(dStaffCount, "0.00")

            If AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub

            Me._lblDailyHoursHeading.Text = "" & mTSStaff.Item(iStaffIndex).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False) & ""
            ' The hours label sits 10 pixels from the parent's right edge and the heading sits
            ' just left of it; with parent width 300 and label width 50 the label's Left is 240.
            Me.lblDailyHours.Left = Me.lblDailyHours.Parent.Width - 10 - Me.lblDailyHours.Width
            Me._lblDailyHoursHeading.Left = Me.lblDailyHours.Left - Me._lblDailyHoursHeading.Width
            Me.lblDailyCost.Left = Me.lblDailyCost.Parent.Width - 10 - Me.lblDailyCost.Width
            Exit Sub
        End If

        bHoliday = False
        ' The holiday check runs only for RosterType 0, using roster start date plus the current
        ' day index.
        If App.RosterHelpers.RosterType = 0 Then
            bHoliday = _comodMain.IsPubHol(App.RosterHelpers.RosterDate.AddDays(Me.GetCurrentDayIndex), _comodFiles.PubHols, _comodFiles.LocHols, True)
        End If

        lblDailyHours.Text = Format(mPays.Days(Me.GetCurrentDayIndex())(Me.GetDepartmentFilter, crPays) / 60, "0.00")

        dAsCount = 0.0!
        For isiUseRows = 0 To mPays.Days(Me.GetCurrentDayIndex()).Rows.Count - 1
            sStaffCode = mPays.Days(Me.GetCurrentDayIndex()).Rows.Item(isiUseRows).StaffCode
            ' Rows whose staff code is not found in mTSStaff give -1 and add no cost.
            iFilteredStaffIndex = mTSStaff.IndexOf(sStaffCode, True)

            If mbCostsShowing AndAlso _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) AndAlso iFilteredStaffIndex <> -1 AndAlso Not RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, mTSStaff.Item(iFilteredStaffIndex), False, False) AndAlso (Not IsStaffEntryValid(mTSStaff.Item(iFilteredStaffIndex)) OrElse _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)) Then
                dAsCount += mPays.Days(Me.GetCurrentDayIndex()).Rows.Item(isiUseRows).GetTotalDayWage(Me.GetDepartmentFilter)
            End If
        Next
        Me.lblDailyCost.Text = Format(dAsCount, "0.00")

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            If bHoliday Then
                ' (StartingWeekDayIndex + day) Mod 7 + 1 gives 1 to 7 with Monday as 1; start
                ' index 5 and day 3 give 8 Mod 7 + 1 = 2, Tuesday. Holiday headings also turn dark
                ' red with white text.
                Me._lblDailyHoursHeading.Text = "" & WeekdayName((_comodFiles.GarviDex.StartingWeekDayIndex + Me.GetCurrentDayIndex()) Mod 7 + 1, False, FirstDayOfWeek.Monday) & ""
                Me._lblDailyHoursHeading.BackColor = Color.DarkRed
                Me._lblDailyHoursHeading.ForeColor = Color.White
            Else
                Me._lblDailyHoursHeading.Text = "" & WeekdayName((_comodFiles.GarviDex.StartingWeekDayIndex + Me.GetCurrentDayIndex()) Mod 7 + 1, False, FirstDayOfWeek.Monday) & ""
            End If

            Me.lblDailyHours.Left = Me.lblDailyHours.Parent.Width - 10 - Me.lblDailyHours.Width
            Me._lblDailyHoursHeading.Left = Me.lblDailyHours.Left - Me._lblDailyHoursHeading.Width
            Me.lblDailyCost.Left = Me.lblDailyCost.Parent.Width - 10 - Me.lblDailyCost.Width
        End If

        Me.UpdateStaffPerHour()
    End Sub


    Private Sub UpdateStaffPerHour()
        Try
            Dim tsFirst As clTime
            Dim iRows As Integer
            Dim iStaff As Integer

            tsFirst = mssStaff.FirstHour
            iRows = mssStaff.HourCount - 1

            'Fill the strip
            For iStaff = 0 To iRows
                ' Slot iStaff covers the hour offset by 60 × iStaff from FirstHour; the role list
                ' here always includes non-worked hours, unlike the hours label.
                mssStaff.SetStaffDuringHour(iStaff, mPays.Days(Me.GetCurrentDayIndex).StaffPaidForHour(tsFirst + (60 * iStaff), Me.GetDepartmentFilter, _comodMain.GetRolesCountedInWorkedHours(mpayUse, True, True)), 0.0!, Nothing)
            Next

            ' Any exception in this block is swallowed, so the strip can be left partly filled
            ' without an error being shown.
            Me.mssStaff.Refresh()
            Me.UpdateTotalHoursSize()
        Catch ex As Exception
            'Just don't BLODY CRASH!!!
        End Try
    End Sub
End Class
End Namespace
