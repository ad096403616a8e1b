' Refreshes the roster control's daily summary: the heading, the hours label and, when costs are
' shown and the user may see financials, the cost label. In by-employee mode the figures cover one
' staff member across fourteen days; otherwise they cover the current day for the department
' filter. Each call switches the labels' font size between 9 and 12, recolours the heading for
' confirmed, finalised or holiday days, and then right-aligns the labels. The linked hours form is
' refreshed first, except while a capture is in progress.
Namespace WelroDex
Partial Class uctRosterAPIv2_0
    Inherits UserControl

    Private Sub UpdateDailyHours()

        Dim roles As List(Of String)
        Dim dCost As Single
        Dim awd As ObsaTo.Core.CustomisedAward
        Dim staffIndex As Integer
        Dim selStaff As clStaff.Entry
        Dim lastDay As Integer, dayIndex As Integer
        Dim dteDate As Date
        Dim index As Integer
        Dim dailySpread As Single, lastDaySpread As Single
        Dim stCurStaffCode As String
        Dim curStaffIndex As Integer
        Dim dHours As Long
        Dim daysPart As Integer, minutes As Integer
        Dim bIsHoliday As Boolean, showConfirmed As Boolean
        Dim extraText As String
        Dim partDay As Boolean
        Dim daysParts As List(Of clPeriod)
        Dim hdaysPart As Integer, part As Integer
        Dim curStaff As String

        ' While a capture is in progress the parent's hours form is not refreshed, and the labels
        ' are not repositioned further down.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            If CType(Me.Parent, RosterForms.RosterForm)._hoursForm IsNot Nothing Then
                CType(Me.Parent, RosterForms.RosterForm)._hoursForm.RefreshHoursAPIv2_0(mpayUse, mRoster, msNewDepartmentFilter, "")
            End If
        End If

        roles = _comodMain.GetAllRoles(mpayUse)

        If mbCostsShowing AndAlso _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then

            ' The font-size check means the label moves up 5 pixels only once, when it switches
            ' from 12 to 9 points. Repeated calls with costs showing leave it where it is, and the
            ' else branch reverses the move.
            If lblDailyHours.Font.Size = 12 Then
                lblDailyHours.Top = lblDailyHours.Top - 5
                lblDailyHours.Font = New Font(lblDailyHours.Font.Name, 9, FontStyle.Bold)
                lblDailyCost.Visible = True
            End If

            dCost = 0

            ' Account for the below paradigm for scenarios where the company's awards be local and yet other
            ' wages costing must take place against an award on the server
            awd = _comodMain.UseCustomisedAwardFromTimesheetOrServer(mtshCost, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

            ' In by-employee mode, shift wages are summed day by day only when the staff code is
            ' not in CurrentStaff or CanViewStaffEntry returns False. Otherwise dCost stays 0
            ' before the loading is added.
            If mbRosterByEmployee Then
                curStaff = GetStaffCodeForRosterByEmployee()
                staffIndex = App.RosterHelpers.CurrentStaff.IndexOf(curStaff, True)
                selStaff = If(staffIndex = -1, Nothing, App.RosterHelpers.CurrentStaff(staffIndex))

                If staffIndex = -1 OrElse Not RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, selStaff, False, False) Then
                    ' Index 13 spans a fortnightly roster and index 6 spans a weekly one, both
                    ' counted from RosterDate.
                    lastDay = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                    For dayIndex = 0 To lastDay
                        dteDate = App.RosterHelpers.RosterDate.AddDays(dayIndex)
                        ' IndexOfShift returns -1 when the staff member has no shift that day, so
                        ' that day adds nothing.
                        index = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(mtshCost.Days(dteDate), curStaff)
                        If index <> -1 Then
                            dCost = dCost + TimesheetUtilsv2_0._Shift.modAPIShift.GetDepartmentWage(mtshCost.Days(dteDate).Shifts(index), msNewDepartmentFilter, False, mtshCost.PayGroups.Columns, awd)
                        End If
                    Next
                End If
            Else
                ' In by-day mode the cost is the filtered wage for the single day selected by
                ' GetCurrentDayIndex.
                dCost = TimesheetUtilsv2_0._Day.modAPIDay.Wage(mtshCost.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())), Cloud.Session.modSession.Username, mtshCost.PayGroups.Columns, _comodFiles.StaffAPI, msNewDepartmentFilter, True, awd)
            End If

            ' Adds the budget loading percentage. For example, a cost of 200 with a 10 percent
            ' loading becomes 220.
            dCost = dCost + dCost * (_comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100)

            If Not mbRosterByEmployee Then
                ' Spreads a fixed amount over the roster's days. Rounding remainders go to the
                ' last day, so the days sum to the full amount. For example, a spread of 100 on a
                ' weekly roster gives 14.29 per day and 100 - 14.29*6 = 14.26 on day 6.
                If _comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets <> 0 Then
                    dailySpread = Math.Round(_comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets / IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7), 2)
                    lastDaySpread = _comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets - dailySpread * IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                    If GetCurrentDayIndex() = IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                        dCost = dCost + lastDaySpread
                    Else
                        dCost = dCost + dailySpread
                    End If
                End If
            End If

            If AppSettings.ControlHelpers.CaptureInProgress Then
                lblDailyCost.Text = Format(dCost, "")
            Else
                lblDailyCost.Text = Format(dCost, "")
                ' Right-aligns the cost label 10 pixels from its parent's right edge.
                lblDailyCost.Left = lblDailyCost.Parent.Width - 10 - lblDailyCost.Width
            End If

        Else

            ' Restores the 12-point layout when costs are hidden, the reverse of the 9-point
            ' switch above.
            If lblDailyHours.Font.Size = 9 Then
                lblDailyHours.Top = lblDailyHours.Top + 5
                lblDailyHours.Font = New Font(lblDailyHours.Font.Name, 12, FontStyle.Bold)
                lblDailyCost.Visible = False
            End If

            If AppSettings.ControlHelpers.CaptureInProgress Then
                lblDailyCost.Text = ""
            End If

        End If

        If mbRosterByEmployee Then

            stCurStaffCode = GetStaffCodeForRosterByEmployee()
            curStaffIndex = App.RosterHelpers.CurrentStaff.IndexOf(stCurStaffCode, True)

            If curStaffIndex <> -1 Then
                ' The heading says "Department " only when the filter holds some but not all
                ' departments. An empty filter, or one matching every department, gives "Rostered
                ' ".
                _lblDailyHoursHeading.Text = If(msNewDepartmentFilter.Count > 0 AndAlso msNewDepartmentFilter.Count <> _comodFiles.GarviDex.Departments.Count, "Department ", "Rostered ") & "Hours for " & App.RosterHelpers.CurrentStaff(curStaffIndex).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False) & ""
            Else
                _lblDailyHoursHeading.Text = If(msNewDepartmentFilter.Count > 0 AndAlso msNewDepartmentFilter.Count <> _comodFiles.GarviDex.Departments.Count, "Department ", "Rostered ") & ""
            End If

            ' With a skin ready, the colours are reset to Nothing. Otherwise system colours are
            ' set explicitly.
            If Helpers2.SkinModule.IsSkinReady Then
                _lblDailyHoursHeading.ForeColor = Nothing
                _lblDailyHoursHeading.BackColor = Nothing
            Else
                _lblDailyHoursHeading.ForeColor = SystemColors.Highlight
                _lblDailyHoursHeading.BackColor = SystemColors.ButtonFace
            End If

            dHours = 0

            ' Always covers fourteen days from RosterDate, whether or not the roster is
            ' fortnightly.
            For daysPart = 0 To 13
                minutes = 0
                ' An empty department filter counts all of the staff member's rostered minutes for
                ' the roles. Otherwise only minutes in the filtered departments are counted.
                If msNewDepartmentFilter.Count <> 0 Then
                    minutes = CInt(Rostering.Calculations.RosterCalculations2.MinutesRosteredForStaffByRoles(mRoster.Days(App.RosterHelpers.RosterDate.AddDays(daysPart)), stCurStaffCode, msNewDepartmentFilter, roles, _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes))
                Else
                    minutes = CInt(Rostering.Calculations.RosterCalculations2.MinutesRosteredForNamedStaff(mRoster.Days(App.RosterHelpers.RosterDate.AddDays(daysPart)), stCurStaffCode, roles, _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes))
                End If
                ' Hours are accumulated as rounded hundredths, so each day rounds separately. For
                ' example, 450 minutes adds 750, and 50 minutes adds 83, not 83.33.
                dHours = CLng(dHours + Math.Round(minutes * 100 / 60, 0))
            Next

            ' Divides by 100 to turn the accumulated hundredths back into hours.
            lblDailyHours.Text = Format(dHours / 100, "")

        Else

            bIsHoliday = False
            ' Public holidays are looked up only for a normal roster, so other roster types never
            ' get the holiday colouring.
            If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                bIsHoliday = _comodMain.IsPubHol(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), _comodFiles.PubHols, _comodFiles.LocHols, True)
            End If

            showConfirmed = False
            extraText = ""
            If mSubmitted.DayIsConfirmed(GetCurrentDayIndex()) Then
                extraText = ""
                showConfirmed = True
            End If

            ' A finalised roster shows as confirmed and overrides any text set for a confirmed
            ' day.
            If RosterIsFinalised() Then
                extraText = "" & If(App.RosterHelpers.RosterType = modEnums.enumRosterType.TEMPLATE, "", "") & ""
                showConfirmed = True
            End If

            partDay = False
            daysParts = _comodMain.GetDaysParts(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
            ' An empty list gives -1 here, so the loop does not run and partDay stays False.
            hdaysPart = daysParts.Count - 1

            For part = 0 To hdaysPart
                ' A day part that does not contain both 00:00 and 24:00 makes the day partial. A
                ' partial holiday then falls through to the default colours rather than red.
                If Not PeriodContainsTime(daysParts(part), New clTime(0, 0), True) OrElse Not PeriodContainsTime(daysParts(part), New clTime(24, 0), True) Then
                    partDay = True
                End If
            Next

            ' Green marks a confirmed day that is not a holiday. A confirmed holiday falls to the
            ' red or default branches.
            If showConfirmed AndAlso Not bIsHoliday Then
                ' With Monday as day 1, StartingWeekDayIndex 2 and day index 6 give (2+6) Mod 7 +
                ' 1 = 2, which is Tuesday.
                _lblDailyHoursHeading.Text = If(msNewDepartmentFilter.Count > 0 AndAlso msNewDepartmentFilter.Count <> _comodFiles.GarviDex.Departments.Count, "Department ", "Rostered ") & "Hours for " & WeekdayName((_comodFiles.GarviDex.StartingWeekDayIndex + GetCurrentDayIndex()) Mod 7 + 1, False, FirstDayOfWeek.Monday) & "" & extraText & ""
                _lblDailyHoursHeading.BackColor = Color.Green
                _lblDailyHoursHeading.ForeColor = Color.White
            ElseIf bIsHoliday AndAlso Not partDay Then
                _lblDailyHoursHeading.Text = If(msNewDepartmentFilter.Count > 0 AndAlso msNewDepartmentFilter.Count <> _comodFiles.GarviDex.Departments.Count, "Department ", "Rostered ") & "Hours for " & WeekdayName((_comodFiles.GarviDex.StartingWeekDayIndex + GetCurrentDayIndex()) Mod 7 + 1, False, FirstDayOfWeek.Monday) & ""
                _lblDailyHoursHeading.BackColor = Color.DarkRed
                _lblDailyHoursHeading.ForeColor = Color.White
            Else
                _lblDailyHoursHeading.Text = If(msNewDepartmentFilter.Count > 0 AndAlso msNewDepartmentFilter.Count <> _comodFiles.GarviDex.Departments.Count, "Department ", "Rostered ") & "Hours for " & WeekdayName((_comodFiles.GarviDex.StartingWeekDayIndex + GetCurrentDayIndex()) Mod 7 + 1, False, FirstDayOfWeek.Monday) & ""
                If Not Helpers2.SkinModule.IsSkinReady Then
                    _lblDailyHoursHeading.ForeColor = SystemColors.Highlight
                    _lblDailyHoursHeading.BackColor = SystemColors.ButtonFace
                Else
                    _lblDailyHoursHeading.ForeColor = Nothing
                    _lblDailyHoursHeading.BackColor = Nothing
                End If
            End If

            ' Total rostered minutes for the filtered departments and roles, divided by 60 to show
            ' hours.
            lblDailyHours.Text = Format(Rostering.Calculations.RosterCalculations2.TotalMinutesForRolesAndDepartments(mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())), msNewDepartmentFilter, roles, _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes) / 60, "")

            ' Staff-per-hour figures are refreshed only in by-day mode.
            UpdateStaffPerHour()

        End If

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            lblDailyHours.Left = lblDailyHours.Parent.Width - 10 - lblDailyHours.Width
        End If

        ' The heading sits just left of whichever label is wider. The cost label is considered
        ' only while costs are shown.
        If lblDailyCost.Width > lblDailyHours.Width AndAlso mbCostsShowing Then
            _lblDailyHoursHeading.Left = lblDailyCost.Left - _lblDailyHoursHeading.Width
        Else
            _lblDailyHoursHeading.Left = lblDailyHours.Left - _lblDailyHoursHeading.Width
        End If

    End Sub

End Class

End Namespace
