' Handles the OK button of the clock settings form: it checks the dates the user entered, then
' copies every control into `_comodFiles.SiteSettings` and saves them. The first-timesheet date is
' checked against the configured starting weekday. For a centralised payroll bureau it is also
' checked against the bureau's payroll start date and fortnight alignment. When rotating rosters
' are on, the rotation start date goes through the same checks. Any failed check selects the tab
' holding the faulty control, focuses it, shows a message and exits before anything is written, so
' a rejected save leaves the settings untouched. After validation the settings are sent through
' `modSportal`, converted into `_apiSettings`, written out, and the form closes.
Imports App
Imports MessageDialogs
Imports OnBoardingSupport
Imports WelroDex
Imports ObsaTo

Namespace RosterSettings
Partial Friend Class ClockSettingsForm
    Inherits Form

#Region "Class Level Data"

#End Region

    ''' <summary>
    ''' Validation runs top to bottom and stops at the first failure. All writes to `SiteSettings`
    ''' come after every check has passed.
    ''' </summary>
    Private Sub SaveSettings(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' The helper returns an Object, and `CType` throws `InvalidCastException` if that object
        ' is not a `DateTimePicker`.
        Dim firstTimesheetPicker As DateTimePicker = CType(GetFirstTimesheetPicker(Me), DateTimePicker)

        ' `Weekday` with Monday as the first day gives 1 to 7, and subtracting 1 puts it on the
        ' same 0-based scale as `StartingWeekDayIndex`, where Monday is 0. For example, a
        ' Wednesday gives 3, which becomes index 2.
        If Weekday(firstTimesheetPicker.Value, FirstDayOfWeek.Monday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex Then

            ' The tab page is looked up by the name of the picker's parent, so the picker must sit
            ' directly on its tab page.
            tbcMain.SelectedTab = tbcMain.TabPages(firstTimesheetPicker.Parent.Name)

            firstTimesheetPicker.Focus()

            ' Adding 1 converts the 0-based index back into the 1-based weekday number that
            ' `WeekdayName` expects under a Monday-first week.
            MessageBoxCompat.ShowMessage(Me, "Please set the payroll start date to a valid " _
                                         & WeekdayName(_comodFiles.GarviDex.StartingWeekDayIndex + 1, False, FirstDayOfWeek.Monday) _
                                         & ".",
                                         MsgBoxStyle.Exclamation, Nothing)

            Exit Sub

        End If

        If _comodFiles.GarviDex.CentralisedPayrollBureau Then

            ' Formatting to a day-month-year string and parsing it back with `CDate` drops the
            ' time of day, so the comparisons below are date-only. `CDate` parses using the
            ' current culture.
            Dim firstTimesheetDate As Date = CDate(Format(firstTimesheetPicker.Value, "dd/MM/yyyy"))

            Dim payrollStartDate As Date = CDate(Format(_comodFiles.GarviDex.CentralisedPayrollStartDate, "dd/MM/yyyy"))

            ' The first timesheet may not start before the bureau's payroll start date. An equal
            ' date is accepted.
            If Date.Compare(payrollStartDate, firstTimesheetDate) > 0 Then

                tbcMain.SelectedTab = tbcMain.TabPages(firstTimesheetPicker.Parent.Name)

                firstTimesheetPicker.Focus()

                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(407266) _
                                             & CStr(payrollStartDate) _
                                             & ".",
                                             MsgBoxStyle.OkOnly, Nothing)

                Exit Sub

            End If

            If _comodFiles.GarviDex.FortnightlyTimesheet Then

                ' A result of -1 means the selected roster name has no entry in `Sites`, and the
                ' fortnight alignment check is skipped.
                Dim siteIndex As Integer = _comodFiles.GarviDex.Sites.IndexOf(_selectedRosterName)

                If siteIndex <> -1 Then

                    If _comodFiles.GarviDex.Sites(siteIndex).ProcessWeekly = False Then

                        ' Steps the payroll start forward a fortnight at a time until it is on or
                        ' after the first timesheet date. For example, with a payroll start of 1
                        ' Jan and a first timesheet of 15 Jan, the loop stops at 15 Jan, which is
                        ' aligned. With a first timesheet of 22 Jan, it stops at 29 Jan, which is
                        ' offset.
                        Do While Date.Compare(payrollStartDate, firstTimesheetDate) < 0

                            payrollStartDate = payrollStartDate.AddDays(14)

                        Loop

                        Dim isOffset As Boolean = Date.Compare(payrollStartDate, firstTimesheetDate) <> 0

                        Dim isValid As Boolean = True

                        ' A site processed on alternate fortnights must be offset from the bureau
                        ' cycle. Any other fortnightly site must land exactly on it.
                        If _comodFiles.GarviDex.Sites(siteIndex).ProcessOnAlternateFortnights Then

                            isValid = isOffset

                        Else

                            isValid = Not isOffset

                        End If

                        If isValid = False Then

                            tbcMain.SelectedTab = tbcMain.TabPages(firstTimesheetPicker.Parent.Name)

                            firstTimesheetPicker.Focus()

                            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(255848), MsgBoxStyle.OkOnly, Nothing)

                            Exit Sub

                        End If

                    End If

                End If

            End If

        End If

        ' The rotation start date gets the same weekday, bureau start and fortnight checks, but
        ' only when rotating rosters are enabled.
        If chkRotate.Checked Then

            If Weekday(dtpRotate.Value, FirstDayOfWeek.Monday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex Then

                ' The rotation picker sits one container deeper than the first-timesheet picker,
                ' so its tab is found through the grandparent's name.
                tbcMain.SelectedTab = tbcMain.TabPages(dtpRotate.Parent.Parent.Name)

                dtpRotate.Focus()

                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(407388) _
                                             & WeekdayName(_comodFiles.GarviDex.StartingWeekDayIndex + 1, False, FirstDayOfWeek.Monday) _
                                             & ".",
                                             MsgBoxStyle.Exclamation, Nothing)

                Exit Sub

            End If

            If _comodFiles.GarviDex.CentralisedPayrollBureau Then

                Dim rotateStartDate As Date = CDate(Format(dtpRotate.Value, "dd/MM/yyyy"))

                Dim rotatePayrollStartDate As Date = CDate(Format(_comodFiles.GarviDex.CentralisedPayrollStartDate, "dd/MM/yyyy"))

                If Date.Compare(rotatePayrollStartDate, rotateStartDate) > 0 Then

                    tbcMain.SelectedTab = tbcMain.TabPages(dtpRotate.Parent.Parent.Name)

                    dtpRotate.Focus()

                    MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(407498) _
                                                 & CStr(rotatePayrollStartDate) _
                                                 & ".",
                                                 MsgBoxStyle.OkOnly, Nothing)

                    Exit Sub

                End If

                If _comodFiles.GarviDex.FortnightlyTimesheet Then

                    Dim rotateSiteIndex As Integer = _comodFiles.GarviDex.Sites.IndexOf(_selectedRosterName)

                    If rotateSiteIndex <> -1 Then

                        If _comodFiles.GarviDex.Sites(rotateSiteIndex).ProcessWeekly = False Then

                            ' Same fortnight stepping as above, applied to the rotation start
                            ' date.
                            Do While Date.Compare(rotatePayrollStartDate, rotateStartDate) < 0

                                rotatePayrollStartDate = rotatePayrollStartDate.AddDays(14)

                            Loop

                            Dim isRotateOffset As Boolean = Date.Compare(rotatePayrollStartDate, rotateStartDate) <> 0

                            Dim isRotateValid As Boolean = True

                            If _comodFiles.GarviDex.Sites(rotateSiteIndex).ProcessOnAlternateFortnights Then

                                isRotateValid = isRotateOffset

                            Else

                                isRotateValid = Not isRotateOffset

                            End If

                            If isRotateValid = False Then

                                tbcMain.SelectedTab = tbcMain.TabPages(dtpRotate.Parent.Parent.Name)

                                dtpRotate.Focus()

                                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(255848), MsgBoxStyle.OkOnly, Nothing)

                                Exit Sub

                            End If

                        End If

                    End If

                End If

            End If

        End If

        ' Enabling staff onboarding requires an onboarding configuration for the site. If loading
        ' it returns `Nothing`, the save is refused.
        If CType(GetStaffOnboardingCheck(Me), uctGroupCheck).Checked Then

            If SportalHelpers.LoadOnBoardingConfig(CStr(GetSportalSiteCode())) Is Nothing Then

                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(407620), MsgBoxStyle.OkOnly, Nothing)

                Exit Sub

            End If

        End If

        ' Writing starts here; every validation has passed by this point.
        With _comodFiles.SiteSettings

            ' The date is stored through the same string round trip, so it carries no time of day.
            .StartDateOfFirstTimesheet = CDate(Format(firstTimesheetPicker.Value, "dd/MM/yyyy"))

            With .TCP

                .ShowYesterdaysEOD = chkShowYesterday.Checked
                .ShowYesterdaysEODBefore = CType(GetYesterdaysEodBeforePicker(Me), DateTimePicker).Value
                .ShowWhenLate = chkShowWhenLate.Checked
                .LateMinutes = CInt(updLateMinutes.Value)

            End With

            With .RotatingRosters

                .Use = chkRotate.Checked
                .WeekCount = CInt(updRotate.Value)
                ' `.Date` drops the time portion directly rather than through a string.
                .StartDate = dtpRotate.Value.Date

            End With

            .EnableClockNotes = chkEnableClockNotes.Checked
            .SecondsForClockNotes = CInt(updSecondsForNotes.Value)
            .SnapPaid = chkSnapPaid.Checked
            .ClockRoleDeptMandatory = chkClockDeptRoleMandatory.Checked
            .EnableMobileClockProximityCheck = CType(GetMobileClockProximityCheck(Me), uctGroupCheck).Checked

            With .TCP.DefaultPays

                ' Both tolerances are reset to zero and then overwritten by whichever branch runs.
                ' `ClockInEarlyTolerance` and `ClockOutLateTolerance` are set only in roster mode,
                ' and `UseBreakTolerance` and `BreakTolerance` only in clock-times mode, so the
                ' other mode's fields keep their earlier values.
                .ClockInTolerance = 0
                .ClockOutTolerance = 0

                If grpPayByRoster.Checked Then

                    ' In pay-by-roster mode, this check box chooses the variant that leaves out
                    ' employees without clock times.
                    If chkClearSplitsWithNoClockTimes.Checked Then

                        .DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES

                    Else

                        .DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER

                    End If

                    ' Pay-by-roster mode fixes the auto-adjust at 1 minute. Clock-times mode takes
                    ' it from the combo box selection instead.
                    _comodFiles.SiteSettings.AutoAdjustMinutes = 1

                    .ClockInTolerance = CInt(updClockInLate.Value)
                    .ClockOutTolerance = CInt(updClockOutEarly.Value)

                    .ClockInEarlyTolerance = CInt(updClockInEarly.Value)

                    .ClockOutLateTolerance = CInt(updClockOutLate.Value)

                Else

                    .DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_CLOCK_TIMES

                    _comodFiles.SiteSettings.AutoAdjustMinutes = CInt(cboAdjust.SelectedItem)

                    .ClockInTolerance = CInt(updClockInTolerance.Value)
                    .ClockOutTolerance = CInt(updClockOutTolerance.Value)

                    .UseBreakTolerance = grpBreakTolerance.Checked
                    .BreakTolerance = CInt(updBreakTolerance.Value)

                End If

            End With

            With .Breaks

                .Use = grpInsertBreaks.Checked
                .InsertMinutes = CInt(updBreakMinutes.Value)
                .InsertWhenLongerThan = CInt(updBreakLonger.Value)

            End With

            .ShowSales = chkShowSales.Checked
            .UseSales = radSales.Checked

            .WagePercentTolerance = CSng(updWagePercent.Value)
            .HighlightAboveWageTolerance = chkHighlightPercent.Checked
            .UseLinkedRoles = chkUseLinkedRoles.Checked
            .PromptForRoleAtClockon = CType(GetRolePromptInTimeCheck(Me), CheckBox).Checked
            .PromptForDeptAtClockon = chkDeptpromptintime.Checked

            ' The radio buttons are tested in order. The fill-forward-and-back radio maps to the
            ' closest-interval replacement, the replace-only-within-interval radio maps to filling
            ' within the interval, and no selection gives `NO_ACTION`.
            If CType(GetFillFwdAndBackRadio(Me), RadioButton).Checked Then

                .EndOfDayActions = clSiteSettings.enUMEndofDayActionsFromClockon.REPLACE_WITH_CLOSEST_CLOCK_INTERVAL

            ElseIf CType(GetReplaceOnlyWithinIntervalRadio(Me), RadioButton).Checked Then

                .EndOfDayActions = clSiteSettings.enUMEndofDayActionsFromClockon.FILL_ONLY_WITHIN_CLOCK_INTERVAL

            Else

                .EndOfDayActions = clSiteSettings.enUMEndofDayActionsFromClockon.NO_ACTION

            End If

            .AllowDeptFilteringInTime = chkDeptFilterInTime1.Checked
            .DisableShowingStaffFromFilter = chkDisableShowingStaffFromFilter.Checked
            .SiteLevelSalesByDepartment = chkSalesPercentByDept.Checked
            .StaffOnboardingEnabled = chkEnableStaffOnboarding.Checked
            .UseCombinedLeaveForm = CType(GetUseCombinedLeaveFormCheck(Me), CheckBox).Checked

        End With

        ' The settings are sent before `SetupComplete` is set below, so the sent copy carries the
        ' flag's earlier value.
        modSportal.SendSiteSettings(RosterHelpers.CurrentUsername, _comodFiles.SiteSettings)

        _comodFiles.SiteSettings.SetupComplete = True

        ' Colours and site settings are copied into `_apiSettings` first, because the write below
        ' saves that object together with `_userSettings`.
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclColours(_apiSettings, _comodFiles.Colours)
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclSiteSettings(_apiSettings, _comodFiles.SiteSettings)

        _comodSerialise.WriteUserSettingsAPI2_0(Me,
                                                Cloud.Session.modSession.Username,
                                                _userSettings, _apiSettings,
                                                False, False)

        ' `IsLoaded` is cleared before closing, so the form reads as not loaded once it is gone.
        IsLoaded = False

        Me.Close()

    End Sub

End Class
End Namespace
