' Copies the stored site settings from _comodFiles into the form's controls, and falls back to
' defaults where a stored value cannot be applied. Flags on _comodFiles.GarviDex and its Custom
' settings decide which options are shown or enabled. Some controls' enabled state is worked out
' from other controls after they are loaded, so the order of the steps in LoadSiteSettings
' matters. CleanTextEntry is a separate event handler that strips two lookup strings from a text
' box's contents.
Imports WelroDex

Namespace RosterSettings
    Partial Friend Class ClockSettingsForm
        Inherits System.Windows.Forms.Form

        Private Sub LoadSiteSettings()
            'rotating rosters
            chkRotate(False) = _comodFiles.SiteSettings.RotatingRosters.Use
            ' If the stored week count cannot be assigned, for example because it lies outside the
            ' control's range, the rotation falls back to one week.
            Try
                updRotate.Value = _comodFiles.SiteSettings.RotatingRosters.WeekCount
            Catch ex As Exception
                updRotate.Value = 1
            End Try

            Try
                dtpRotate.Value = _comodFiles.SiteSettings.RotatingRosters.StartDate
            Catch ex As Exception
                ' Fallback start date: step forward from now, keeping the time of day, to the
                ' first day whose weekday matches StartingWeekDayIndex. Weekday with vbMonday
                ' returns 1 for Monday through 7 for Sunday, so subtracting 1 gives a zero-based
                ' index with Monday as 0. Example: on a Wednesday (index 2) with an index of 0,
                ' the loop adds five days and lands on the next Monday.
                Dim startdate As Date = Now
                Do While Weekday(startdate, vbMonday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex
                    startdate = startdate.AddDays(1)
                Loop
                dtpRotate.Value = startdate
            End Try

            'show roster from
            Try
                dtpFirstTimesheet.Value = _comodFiles.SiteSettings.StartDateOfFirstTimesheet
            Catch
                ' Same next-matching-weekday fallback as the rotation start date, used for the
                ' first timesheet date.
                Dim firstdate As Date = Now
                Do While Weekday(firstdate, vbMonday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex
                    firstdate = firstdate.AddDays(1)
                Loop
                dtpFirstTimesheet.Value = firstdate
            End Try

            chkShowYesterday.Checked = _comodFiles.SiteSettings.TCP.ShowYesterdaysEOD
            ' If the stored time cannot be applied, the picker keeps whatever value it already
            ' had.
            Try
                dtpYesterdaysEODBefore.Value = _comodFiles.SiteSettings.TCP.ShowYesterdaysEODBefore
            Catch
            End Try

            ' If the stored minutes cannot be set as text, the first entry in the list is
            ' selected.
            Try
                cboAdjust.Text = _comodFiles.SiteSettings.AutoAdjustMinutes.ToString()
            Catch ex As Exception
                cboAdjust.SelectedIndex = 0
            End Try

            ' Visibility depends only on the GarviDex flag, while the checked state and minutes
            ' below are loaded whether or not the controls are shown.
            chkShowWhenLate.Visible = _comodFiles.GarviDex.LateClockMessage
            updLateMinutes.Visible = _comodFiles.GarviDex.LateClockMessage
            chkShowWhenLate.Checked = _comodFiles.SiteSettings.TCP.ShowWhenLate
            updLateMinutes.Value = _comodFiles.SiteSettings.TCP.LateMinutes

            'mobile clock
            chkEnableMobileClockProximity.Visible = _comodFiles.GarviDex.EnableMobileApp
            chkEnableMobileClockProximity(False) = _comodFiles.SiteSettings.EnableMobileClockProximityCheck

            'clockons and clockoffs
            Dim DefPay As clSiteSettings.clDefaultPay = _comodFiles.SiteSettings.TCP.DefaultPays
            ' Both pay-by-roster methods fill the same four roster tolerance controls and differ
            ' only in chkClearSplitsWithNoClockTimes. Any other method, including an unrecognised
            ' one, goes to the clock-times group, where ClockInTolerance and ClockOutTolerance
            ' fill different controls.
            If DefPay.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER OrElse DefPay.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES Then
                updClockInLate.Value = DefPay.ClockInTolerance
                updClockOutEarly.Value = DefPay.ClockOutTolerance
                updClockInEarly.Value = DefPay.ClockInEarlyTolerance
                updClockOutLate.Value = DefPay.ClockOutLateTolerance
                grpPayByRoster.Checked = True
                chkClearSplitsWithNoClockTimes.Checked = DefPay.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES
            Else
                updClockInTolerance.Value = DefPay.ClockInTolerance
                updClockOutTolerance.Value = DefPay.ClockOutTolerance
                grpBreakTolerance.Checked = DefPay.UseBreakTolerance
                updBreakTolerance.Value = DefPay.BreakTolerance
                grpPayByClockTimes.Checked = True
            End If
            DefPay = Nothing

            'break details
            grpInsertBreaks(False) = _comodFiles.SiteSettings.Breaks.Use
            ' A break value that cannot be applied is replaced with the control's minimum.
            Try
                updBreakMinutes.Value = _comodFiles.SiteSettings.Breaks.InsertMinutes
            Catch ex As Exception
                updBreakMinutes.Value = updBreakMinutes.Minimum
            End Try
            Try
                updBreakLonger.Value = _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan
            Catch ex As Exception
                updBreakLonger.Value = updBreakLonger.Minimum
            End Try

            'linked roles
            chkUseLinkedRoles.Enabled = Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau
            chkUseLinkedRoles.Checked = _comodFiles.SiteSettings.UseLinkedRoles

            'clock on prompts
            chkRolePromptInTime.Checked = _comodFiles.SiteSettings.PromptForRoleAtClockon
            chkDeptPromptInTime.Checked = _comodFiles.SiteSettings.PromptForDeptAtClockon
            chkClockDeptRoleMandatory.Checked = _comodFiles.SiteSettings.ClockRoleDeptMandatory
            chkClockDeptRoleMandatory.Visible = Not _comodFiles.GarviDex.Custom.NoPromptForClockOnRoleOnDesktop
            ' This is enabled only when at least one clock-on prompt is ticked and the custom
            ' no-prompt flag is off. It therefore depends on the two check boxes loaded just
            ' above.
            chkClockDeptRoleMandatory.Enabled = (chkRolePromptInTime.Checked Or chkDeptPromptInTime.Checked) AndAlso Not _comodFiles.GarviDex.Custom.NoPromptForClockOnRoleOnDesktop

            ' End Of day 
            Dim EoD As clSiteSettings.enUMEndofDayActionsFromClockon = _comodFiles.SiteSettings.EndOfDayActions
            ' Any end-of-day value outside the three known actions is shown as no action.
            Select Case EoD
                Case clSiteSettings.enUMEndofDayActionsFromClockon.NO_ACTION
                    rd_EOD_ClockOn_NoAction.Checked = True
                Case clSiteSettings.enUMEndofDayActionsFromClockon.FILL_ONLY_WITHIN_CLOCK_INTERVAL
                    rd_EOD_ClockOn_ReplaceOnlywithinClockInterval.Checked = True
                Case clSiteSettings.enUMEndofDayActionsFromClockon.REPLACE_WITH_CLOSEST_CLOCK_INTERVAL
                    rd_EOD_ClockOn_FillFwdandBack.Checked = True
                Case Else
                    rd_EOD_ClockOn_NoAction.Checked = True
            End Select

            ' This uses the same prompt condition as the mandatory check box, so the end-of-day
            ' options can only be edited when a role or department prompt is on.
            pnlClockOnDeptOrRoleActions.Enabled = chkRolePromptInTime.Checked OrElse chkDeptPromptInTime.Checked

            chkDeptFilterInTime1(False) = _comodFiles.SiteSettings.AllowDeptFilteringInTime
            chkDisableShowingStaffFromFilter.Checked = _comodFiles.SiteSettings.DisableShowingStaffFromFilter

            'sales and wages
            chkShowSales(False) = _comodFiles.SiteSettings.ShowSales
            radGP.Checked = Not _comodFiles.SiteSettings.UseSales
            updWagePercent.Value = _comodFiles.SiteSettings.WagePercentTolerance
            chkHighlightPercent(False) = _comodFiles.SiteSettings.HighlightAboveWageTolerance
            chkSalesPercentByDept.Checked = _comodFiles.SiteSettings.SiteLevelSalesByDepartment
            chkSnapPaid.Checked = _comodFiles.SiteSettings.SnapPaid

            'clock notes
            chkEnableClockNotes(False) = _comodFiles.SiteSettings.EnableClockNotes
            updSecondsForNotes.Value = _comodFiles.SiteSettings.SecondsForClockNotes

            ' The option stays enabled when it is already on, even if departments are not in use,
            ' so a setting that is already on remains editable.
            chkSalesPercentByDept.Enabled = _comodFiles.SiteSettings.SiteLevelSalesByDepartment OrElse _comodFiles.Depts.Use

            chkUseCombinedLeaveForm.Checked = _comodFiles.SiteSettings.UseCombinedLeaveForm
            chkEnableStaffOnboarding.Checked = _comodFiles.SiteSettings.StaffOnboardingEnabled

            ' The pay groups are disabled only after their values are loaded, so the stored method
            ' is still displayed.
            If _comodFiles.GarviDex.Custom.DisableAutoPays Then
                grpPayByRoster.Enabled = False
                grpPayByClockTimes.Enabled = False
            End If
        End Sub

        ''' <summary>
        ''' Strips every occurrence of two lookup strings from the sending text box. The sender is
        ''' cast to TextBox, so attaching this handler to any other control's event throws
        ''' InvalidCastException.
        ''' </summary>
        Private Sub CleanTextEntry(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            Dim cleaned As String = txt.Text
            cleaned = Replace(cleaned, LookupControlById(32296), "")
            cleaned = Replace(cleaned, StringTable.StringTable.GetMessageText(30276), "")
            ' Text is assigned only when something was removed. If the handler is wired to
            ' TextChanged, this stops the assignment from raising the event and re-entering
            ' without end.
            If txt.Text <> cleaned Then
                txt.Text = cleaned
            End If
        End Sub

    End Class
End Namespace
