' Partial timesheet-settings form that checks the chosen first timesheet date, then saves pay,
' tolerance, break, end-of-day and submission choices. The date must fall on the payroll starting
' weekday and, under a centralised bureau with fortnightly timesheets, line up with the bureau's
' fortnight cycle. Site settings are sent to the cloud and converted into version 2 user settings.
' Local options are reread, edited and saved in that order. Checkbox handlers keep the two roster
' options mutually exclusive and keep the adjust panel enabled only when clock times feed the pay.
Namespace WelroDex
    Partial Public Class frmNewLookSettingsTimesheets
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Any failed check focuses the date picker, shows a message and returns before anything is
        ''' written, leaving the form open.
        ''' </summary>
        Private Sub SaveTimesheetSettings(ByVal sender As Object, ByVal e As EventArgs)

            ' Weekday with Monday first gives 1 to 7, so subtracting 1 gives a 0-based index; a
            ' Wednesday gives 3 - 1 = 2 and must equal StartingWeekDayIndex.
            If Weekday(ndtFirstTimesheet.Value.Date, FirstDayOfWeek.Monday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex Then
                ndtFirstTimesheet.Focus()
                ' Adding 1 turns the 0-based index back into the 1-based day number WeekdayName
                ' expects.
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Timesheet first day does not match day selected in Payroll Settings. Must start on " & WeekdayName(_comodFiles.GarviDex.StartingWeekDayIndex + 1, False, FirstDayOfWeek.Monday) & ".", MsgBoxStyle.Exclamation, Nothing)
                Exit Sub
            End If

            'Fortnight Processing
            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                ' Both dates take the same dd/MM/yyyy string round trip back to Date, which drops
                ' the time part so they compare as whole days.
                Dim theEndDate As Date = Format(ndtFirstTimesheet.Value.Date, "dd/MM/yyyy")
                Dim theDate As Date = Format(_comodFiles.GarviDex.CentralisedPayrollStartDate, "dd/MM/yyyy")
                ' A first timesheet earlier than the bureau start date is rejected.
                If theDate > theEndDate Then
                    ndtFirstTimesheet.Focus()
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & CStr(theDate) & ".", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
                If _comodFiles.GarviDex.FortnightlyTimesheet Then
                    ' Only the first site's weekly and alternate-fortnight flags are consulted.
                    If Not _comodFiles.GarviDex.Sites(0).ProcessWeekly Then
                        ' Steps forward from the bureau start in 14-day jumps until reaching or
                        ' passing the first timesheet date. Example: start 1 Jan with first
                        ' timesheet 15 Jan lands exactly on 15 Jan. A first timesheet of 22 Jan
                        ' moves past it to 29 Jan.
                        Do While theDate < theEndDate
                            theDate = theDate.AddDays(14)
                        Loop
                        Dim differentDate As Boolean = (theDate <> theEndDate)
                        Dim validDate As Boolean = True
                        ' On alternate fortnights the date is valid only when it is not a bureau
                        ' date; otherwise it must land exactly on one. The 15 Jan case passes the
                        ' normal rule, and the 22 Jan case passes only the alternate rule.
                        If _comodFiles.GarviDex.Sites(0).ProcessOnAlternateFortnights Then
                            validDate = differentDate
                        Else
                            validDate = Not differentDate
                        End If
                        If Not validDate Then
                            ndtFirstTimesheet.Focus()
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "First Timesheet Start Date does not divide equally into centralised payroll bureau processing dates. Please correct.", MsgBoxStyle.OkOnly, Nothing)
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' The overlay sits in a Using block, so it is disposed when the block ends, including
            ' on an exception.
            Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                _comodFiles.SiteSettings.StartDateOfFirstTimesheet = CDate(Format(ndtFirstTimesheet.Value.Date, ""))

                Dim q As clSiteSettings.clDefaultPay
                q = _comodFiles.SiteSettings.TCP.DefaultPays
                q.ClockInTolerance = 0
                q.ClockOutTolerance = 0
                ' Clear-no-clock is tested before include-clock, so it wins if both are checked,
                ' although the handlers below keep them exclusive. AutoAdjustMinutes stays 1
                ' unless clock-without-roster is included.
                If nraPayByRoster.Checked Then
                    If nckClearNoClock.Checked Then
                        q.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES
                    ElseIf nckIncludeClockNoRoster.Checked Then
                        q.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER_INCLUDING_EMPLOYEES_WITH_CLOCK_TIMES
                    Else
                        q.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER
                    End If
                    _comodFiles.SiteSettings.AutoAdjustMinutes = 1
                    If nckIncludeClockNoRoster.Checked Then
                        _comodFiles.SiteSettings.AutoAdjustMinutes = CInt(ncoAdjust.SelectedItem)
                    End If
                    q.ClockInTolerance = CInt(nudInLate.Value)
                    q.ClockOutTolerance = CInt(nudOutEarly.Value)
                    q.ClockInEarlyTolerance = CInt(nudInEarly.Value)
                    q.ClockOutLateTolerance = CInt(nudOutLate.Value)
                Else
                    ' The clock-times branch leaves ClockInEarlyTolerance and
                    ' ClockOutLateTolerance at their previous values. Only this branch sets
                    ' UseBreakTolerance.
                    q.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_CLOCK_TIMES
                    _comodFiles.SiteSettings.AutoAdjustMinutes = CInt(ncoAdjust.SelectedItem)
                    q.ClockInTolerance = CInt(nudInLeeway.Value)
                    q.ClockOutTolerance = CInt(nudOutLeeway.Value)
                    q.UseBreakTolerance = True
                    q.BreakTolerance = CInt(nudBreakLeeway.Value)
                End If
                q = Nothing

                ' With the option on, split-department picks fill-within-interval and otherwise
                ' replace-with-closest; with it off, no end-of-day action is taken.
                If nckUseClockDept(False) Then
                    If nckSplitDept.Checked Then
                        _comodFiles.SiteSettings.EndOfDayActions = clSiteSettings.enUMEndofDayActionsFromClockon.FILL_ONLY_WITHIN_CLOCK_INTERVAL
                    Else
                        _comodFiles.SiteSettings.EndOfDayActions = clSiteSettings.enUMEndofDayActionsFromClockon.REPLACE_WITH_CLOSEST_CLOCK_INTERVAL
                    End If
                Else
                    _comodFiles.SiteSettings.EndOfDayActions = clSiteSettings.enUMEndofDayActionsFromClockon.NO_ACTION
                End If

                _comodFiles.SiteSettings.Breaks.Use = nckInsertBreaks(False)
                _comodFiles.SiteSettings.Breaks.InsertMinutes = CInt(nudBreakMins.Value)
                _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan = CInt(nudBreakLonger.Value)
                _comodFiles.SiteSettings.SnapPaid = nckSnapPaid.Checked
                _comodFiles.SiteSettings.OnlyShowWorkedHours = nchkOnlyShowWorkedHours.Checked
                _comodFiles.SiteSettings.TSNotesByDept = nchkNotesPerDept.Checked

                ' Local options are reloaded before the Submitting fields are changed, and
                ' SaveLocalOptions writes them back afterwards.
                _comodSerialise.ReadLocOpts(Me, "", "")
                With _comodFiles.LocOpts.Time.Submitting
                    ' Reset first so dollar figures are shown only when the file method is chosen
                    ' and its box is checked.
                    .ShowDollarsIntimesheet = False
                    ' Select Case True takes the first checked radio button in the listed order;
                    ' if none is checked, the method falls to SUBMIT_LOCAL.
                    Select Case True
                        Case nraNoSubmit.Checked
                            .Method = modEnums.enmSubmittingMethod.NO_SUBMIT
                        Case nraEndOfDayOnly.Checked
                            .Method = modEnums.enmSubmittingMethod.CONFIRM_BUT_DONT_SUBMIT
                        Case nraEmail.Checked
                            .Method = modEnums.enmSubmittingMethod.EMAIL_TO_PAYROLL
                            .RequestReadReceipt = nckReadReceipt.Checked
                        Case nraHeadOffice.Checked
                            .Method = modEnums.enmSubmittingMethod.SUBMIT_TO_CENTRAL
                        Case nraFile.Checked
                            .Method = modEnums.enmSubmittingMethod.SUBMIT_TO_FILE
                            .ShowDollarsIntimesheet = nckShowDollarFigures.Checked
                            ' The VIEWPOINT format takes its path from the text box. Every other
                            ' format uses the label filled by the folder browser.
                            Select Case _comodFiles.GarviDex.PayrollFormat
                                Case modEnums.enmPayrollFormat.VIEWPOINT
                                    .SubmitToFileLocation = ntbFilePath.Text
                                Case Else
                                    .SubmitToFileLocation = nlbFile.Text
                            End Select
                            .CreateClockTimesFile = nckListPaidTimes.Checked
                        Case nraDB.Checked
                            .Method = modEnums.enmSubmittingMethod.SUBMIT_TO_DB
                        Case Else
                            .Method = modEnums.enmSubmittingMethod.SUBMIT_LOCAL
                    End Select
                End With
                SaveLocalOptions(Me)

                ' Runs on first setup only. The leave template gets a one-week span starting on
                ' the next date, today included, that falls on the payroll starting weekday. The
                ' loop advances at most six days, and the date keeps Now's time of day.
                If Not _comodFiles.SiteSettings.SetupComplete Then
                    _comodFiles.SiteSettings.LeaveTemplate.Use = True
                    _comodFiles.SiteSettings.LeaveTemplate.WeekCount = 1
                    Dim aDate As Date = Now
                    Do While Weekday(aDate, FirstDayOfWeek.Monday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex
                        aDate = aDate.AddDays(1)
                    Loop
                    _comodFiles.SiteSettings.LeaveTemplate.StartDate = aDate
                End If
                ' Set after the template block, so later saves skip that initialisation.
                _comodFiles.SiteSettings.SetupComplete = True
                modSportal.SendSiteSettings(Cloud.Session.modSession.Username, _comodFiles.SiteSettings)

                'Convert from settings to user settings V2
                UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclSiteSettings(PendingUserSettings, _comodFiles.SiteSettings)
                ' Copied after the conversion so the department flag comes from the department
                ' settings, whatever the conversion set.
                PendingUserSettings.Departments.Use = _comodFiles.Depts.Use
                _comodSerialise.WriteUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, LoadedUserSettings, PendingUserSettings, True, False)
            End Using

            ' Reached only after every save step, so closing with OK means the settings were
            ' written.
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End Sub

        Private Sub LoadPayOptionChecks()
            ' Each panel is visible only while the nssMain(False) text equals the value it is
            ' compared with.
            nlpGeneral.Visible = (nssMain(False) = "General Settings")
            nlpAutomaticPays.Visible = (nssMain(False) = "")
        End Sub

        Private Sub BrowseFolderClick(ByVal sender As Object, ByVal e As EventArgs)
            ' Any failure assigning the starting folder from the label is swallowed, so the dialog
            ' still opens.
            Try
                FolderBrowserDialog1.SelectedPath = nlbFile.Text
            Catch ex As Exception
            End Try

            ' The label changes only on OK; cancelling keeps the previous path.
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                nlbFile.Text = FolderBrowserDialog1.SelectedPath
            End If
        End Sub

        ''' <summary>
        ''' While unchecking the other box, its handler is detached so ClearNoClockChanged does not
        ''' run during the change. It is reattached straight after, which mirrors
        ''' ClearNoClockChanged.
        ''' </summary>
        Private Sub UpdateClearNoClockState(ByVal sender As Object, ByVal e As EventArgs) Handles nckIncludeClockNoRoster.CheckedChanged
            If nckIncludeClockNoRoster.Checked Then
                RemoveHandler nckClearNoClock.CheckedChanged, AddressOf ClearNoClockChanged
                If nckClearNoClock.Checked Then
                    nckClearNoClock.Checked = False
                End If
                AddHandler nckClearNoClock.CheckedChanged, AddressOf ClearNoClockChanged
            End If
            ' Enabled when paying by clock or including clock-without-roster, the two cases where
            ' the save reads ncoAdjust.
            pnlAdjust.Enabled = nraPayByClock.Checked OrElse nckIncludeClockNoRoster.Checked
        End Sub

        Private Sub ClearNoClockChanged(ByVal sender As Object, ByVal e As EventArgs)
            If nckClearNoClock.Checked Then
                ' Detaching UpdateClearNoClockState means this forced uncheck does not run that
                ' handler's logic.
                RemoveHandler nckIncludeClockNoRoster.CheckedChanged, AddressOf UpdateClearNoClockState
                If nckIncludeClockNoRoster.Checked Then
                    nckIncludeClockNoRoster.Checked = False
                End If
                AddHandler nckIncludeClockNoRoster.CheckedChanged, AddressOf UpdateClearNoClockState
            End If
        End Sub

        Private Sub UpdateAdjustPanelVisibility(ByVal sender As Object, ByVal e As EventArgs)
            ' Same enable rule as UpdateClearNoClockState, applied when either pay option changes.
            pnlAdjust.Enabled = nraPayByClock.Checked OrElse nckIncludeClockNoRoster.Checked
        End Sub
    End Class
End Namespace
