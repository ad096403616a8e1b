' Fills the timesheet settings form from the stored user, site and location settings, and lets the
' user cancel it. On load, the user settings are read first, and a failed read closes the form.
' The load then reads the location options and sets the controls for how timesheets are submitted,
' how default pay is worked out, auto-adjust minutes, clock-on department handling, automatic
' breaks and notes. Where a stored value cannot be read or shown, the load falls back to a
' computed date, the first list item or the control's minimum.
Imports WelroDex.modEnums

Namespace WelroDex
Partial Public Class frmNewLookSettingsTimesheets
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Everything runs inside the Using block, so the waiting overlay is disposed when loading
    ''' ends, including on an early exit.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)

            ' True only when payroll is centralised and this location is the bureau; it is passed
            ' to the user-settings read.
            Dim admin As Boolean = _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau

            '------------------------------------------------------
            'Check for Web User Settings - START
            '------------------------------------------------------
            If Not _comodSerialise.ReadUserSettingsAPI2_0(Me, WelroDex.Cloud.Session.modSession.Username, LoadedUserSettings, PendingUserSettings, True, admin) Then
                ' If the user settings cannot be read, the form closes before any control is
                ' filled.
                Close()
                Exit Sub
            End If
            '------------------------------------------------------
            'Check for Web User Settings - END
            '------------------------------------------------------

            Try
                ndtFirstTimesheet.Value = _comodFiles.SiteSettings.StartDateOfFirstTimesheet
            Catch ex As Exception
                ' Fallback: step forward from today until the Monday-based day index (Monday 0 to
                ' Sunday 6) matches the starting weekday. For example, on a Wednesday (index 2)
                ' with a start index of 0, it adds five days to reach Monday, keeping the current
                ' time of day.
                Dim firstDate As Date = Now
                Do While Weekday(firstDate, FirstDayOfWeek.Monday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex
                    firstDate = firstDate.AddDays(1)
                Loop
                ndtFirstTimesheet.Value = firstDate
            End Try

            ' This read must come before the submitting options are taken from LocOpts below.
            _comodSerialise.ReadLocOpts(Me, "", "")

            Dim submit As clLocOpts.SubmittingInfo = _comodFiles.LocOpts.Time.Submitting

            ' Only the email and file methods load extra options; SUBMIT_LOCAL checks no radio
            ' button.
            Select Case submit.Method
                Case enmSubmittingMethod.NO_SUBMIT
                    nraNoSubmit.Checked = True
                Case enmSubmittingMethod.SUBMIT_TO_CENTRAL
                    nraHeadOffice.Checked = True
                Case enmSubmittingMethod.EMAIL_TO_PAYROLL
                    nraEmail.Checked = True
                    nckReadReceipt.Checked = submit.RequestReadReceipt
                Case enmSubmittingMethod.SUBMIT_TO_FILE
                    nraFile.Checked = True
                    nckShowDollarFigures.Checked = submit.ShowDollarsIntimesheet
                    Dim fmt As enmPayrollFormat = _comodFiles.GarviDex.PayrollFormat
                    ' For the VIEWPOINT payroll format the location goes in the editable text box;
                    ' for other formats it goes in the label.
                    If fmt = enmPayrollFormat.VIEWPOINT Then
                        ntbFilePath.Text = submit.SubmitToFileLocation
                    Else
                        nlbFile.Text = submit.SubmitToFileLocation
                    End If
                    nckListPaidTimes.Checked = submit.CreateClockTimesFile
                Case enmSubmittingMethod.SUBMIT_TO_DB
                    nraDB.Checked = True
                Case enmSubmittingMethod.SUBMIT_LOCAL
                Case enmSubmittingMethod.CONFIRM_BUT_DONT_SUBMIT
                    nraEndOfDayOnly.Checked = True
            End Select
            submit = Nothing

            Dim defaults As clSiteSettings.clDefaultPay = _comodFiles.SiteSettings.TCP.DefaultPays
            ' A DefaultMethod of 0 is handled like the two pay-by-roster methods. Those load four
            ' early and late tolerances, while pay-by-clock loads the in, out and break leeways.
            If defaults.DefaultMethod = 0 OrElse defaults.DefaultMethod = enmDefaultMethod.PAY_BY_ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES OrElse defaults.DefaultMethod = enmDefaultMethod.PAY_BY_ROSTER_INCLUDING_EMPLOYEES_WITH_CLOCK_TIMES Then
                nudInLate.Value = defaults.ClockInTolerance
                nudOutEarly.Value = defaults.ClockOutTolerance
                nudInEarly.Value = defaults.ClockInEarlyTolerance
                nudOutLate.Value = defaults.ClockOutLateTolerance
                nraPayByRoster.Checked = True
                nckClearNoClock.Checked = (defaults.DefaultMethod = enmDefaultMethod.PAY_BY_ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES)
                nckIncludeClockNoRoster.Checked = (defaults.DefaultMethod = enmDefaultMethod.PAY_BY_ROSTER_INCLUDING_EMPLOYEES_WITH_CLOCK_TIMES)
            Else
                nudInLeeway.Value = defaults.ClockInTolerance
                nudOutLeeway.Value = defaults.ClockOutTolerance
                nudBreakLeeway.Value = defaults.BreakTolerance
                nraPayByClock.Checked = True
            End If
            defaults = Nothing

            ' The adjust panel is enabled only for pay-by-clock, or for pay-by-roster when
            ' employees with clock times but no roster are included.
            pnlAdjust.Enabled = nraPayByClock.Checked OrElse nckIncludeClockNoRoster.Checked

            Try
                ncoAdjust.Text = _comodFiles.SiteSettings.AutoAdjustMinutes.ToString
            Catch ex As Exception
                ' If the stored minutes cannot be read or shown, the first item in the list is
                ' selected.
                ncoAdjust.SelectedIndex = 0
            End Try

            ' The clock-department option is shown only when clock-on prompts for a role or a
            ' department; otherwise it is hidden and the end-of-day action is not loaded.
            If _comodFiles.SiteSettings.PromptForRoleAtClockon OrElse _comodFiles.SiteSettings.PromptForDeptAtClockon Then
                Dim clockText As String
                If _comodFiles.SiteSettings.PromptForDeptAtClockon Then
                    clockText = ""
                Else
                    clockText = ""
                End If
                nckUseClockDept.Text = "" & clockText & ""

                ' Fill-within-interval checks both boxes, replace-with-closest clears the split
                ' box, and any other action leaves the split box untouched.
                Select Case _comodFiles.SiteSettings.EndOfDayActions
                    Case clSiteSettings.enUMEndofDayActionsFromClockon.FILL_ONLY_WITHIN_CLOCK_INTERVAL
                        nckUseClockDept(False) = True
                        nckSplitDept.Checked = True
                    Case clSiteSettings.enUMEndofDayActionsFromClockon.REPLACE_WITH_CLOSEST_CLOCK_INTERVAL
                        nckUseClockDept(False) = True
                        nckSplitDept.Checked = False
                    Case Else
                        nckUseClockDept(False) = False
                End Select
            Else
                nckUseClockDept.Visible = False
            End If

            nckInsertBreaks(False) = _comodFiles.SiteSettings.Breaks.Use
            Try
                ' A NumericUpDown rejects values outside its Minimum to Maximum range, so an
                ' out-of-range stored value falls back to the minimum.
                nudBreakMins.Value = _comodFiles.SiteSettings.Breaks.InsertMinutes
            Catch ex As Exception
                nudBreakMins.Value = nudBreakMins.Minimum
            End Try

            Try
                nudBreakLonger.Value = _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan
            Catch ex As Exception
                nudBreakLonger.Value = nudBreakLonger.Minimum
            End Try

            nckSnapPaid.Checked = _comodFiles.SiteSettings.SnapPaid

            nchkOnlyShowWorkedHours.Checked = _comodFiles.SiteSettings.OnlyShowWorkedHours

            ' When auto pays are disabled, both pay radio buttons are locked, but the values
            ' loaded above still show.
            nraPayByClock.Enabled = Not _comodFiles.GarviDex.Custom.DisableAutoPays
            nraPayByRoster.Enabled = Not _comodFiles.GarviDex.Custom.DisableAutoPays

            nchkNotesPerDept.Checked = _comodFiles.SiteSettings.TSNotesByDept
        End Using
    End Sub

    Private Sub OnCancelClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Setting DialogResult to Cancel lets the caller tell a cancel apart from a save.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace
