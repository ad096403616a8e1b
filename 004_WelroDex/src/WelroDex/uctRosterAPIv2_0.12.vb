' Builds the hours summary list view for the roster control from an hours roster loaded for the
' roster date, or for now when the roster type is not 0. RefreshHours lays out a name column and
' one column per day, then adds a row for each staff member with rostered minutes. It calls
' RefreshHoursAddWeekToRowAndGetMinutes once per day cell, and that helper returns the day's
' minutes so RefreshHours can keep per-day, per-week and per-row totals. In hours mode
' RefreshHoursAddTotal writes week subtotals, row totals and a footer row of column totals. The
' method ends by setting and right-aligning the daily hours label and its heading.
Imports C1.C1Pdf
Imports System.Drawing.Printing
Imports C1.Win.C1Command
Imports C1.C1Zip
Imports C1.C1Report

Imports WelroDex.RosterUtilsv2_0.modAPIRosterv2_0
Imports WelroDex.RosterUtilsv2_0.enumRosterAPIv2_0


Namespace WelroDex
Partial Class uctRosterAPIv2_0
    Inherits UserControl
    Implements frmStaffSelect_API.iParent, RosterForms.RosterForm.ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier

#Region "Hours"
    Private Sub RefreshHours()
        Dim Roster As New clHoursRoster
        ' This role list decides which minutes count, both in the row filter and in each day cell,
        ' so the summary and the per-day figures stay consistent.
        Dim RostersSplittingRoles As List(Of String) = _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True)
        Dim ListItem As ListViewItem
        Dim TotalItem As ListViewItem
        Dim TotalSubItem As ListViewItem.ListViewSubItem
        Dim iColWidth As Integer
        Dim iTotMinutes As Integer
        Dim iDay, iWeekDays, iStaffIndex As Integer
        Dim iDayMins, iStaffWeekMins, iStaffHundredths As Integer

        ' Clear removes columns as well as items, so every call rebuilds the whole grid.
        lvwSummary.Clear()

        Roster.FillFromRosterAPIv2_0(Cloud.Session.modSession.Username, If(App.RosterHelpers.RosterType = 0, App.RosterHelpers.RosterDate, Now), mpayUse, _comodFiles.StaffAPI, mRoster, msNewDepartmentFilter, _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, False, True, False)

        lvwSummary.Columns.Add(StringTable.StringTable.GetMessageText(29224), 128, HorizontalAlignment.Left)

        ' The divisor is the number of non-name columns: 14 days, or 17 with two week totals and a
        ' grand total, when fortnightly; 7 or 8 when weekly. For example, a width of 716 in weekly
        ' hours mode gives (716 - 156) / 8 = 70.
        iColWidth = (lvwSummary.Width - 156) / IIf(_comodFiles.GarviDex.FortnightlyRoster, IIf(radTimes.Checked, 14, 17), IIf(radTimes.Checked, 7, 8))
        If iColWidth < 45 Then iColWidth = 45

        For iDay = 0 To 6
            ' Roster type 0 shows real dates from the roster date, while other types show weekday
            ' names counted from the configured starting weekday.
            If App.RosterHelpers.RosterType = 0 Then
                lvwSummary.Columns.Add(Format(App.RosterHelpers.RosterDate.AddDays(iDay), StringTable.StringTable.GetMessageText(246070)), iColWidth, HorizontalAlignment.Center)
            Else
                lvwSummary.Columns.Add(_comodMain.GetWeekdayNameFromIndex(iDay, _comodFiles.GarviDex.StartingWeekDayIndex, True) & StringTable.StringTable.GetMessageText(17374), iColWidth, HorizontalAlignment.Center)
            End If
        Next iDay

        If _comodFiles.GarviDex.FortnightlyRoster Then 'Only show week 2 if fortnightly
            ' The week 1 total column sits between the two weeks, matching the
            ' RefreshHoursAddTotal call made after day 6 for each row.
            If radHours.Checked Then lvwSummary.Columns.Add(StringTable.StringTable.GetMessageText(235826), iColWidth, HorizontalAlignment.Center)
            For iDay = 7 To 13
                If App.RosterHelpers.RosterType = 0 Then
                    lvwSummary.Columns.Add(Format(App.RosterHelpers.RosterDate.AddDays(iDay), StringTable.StringTable.GetMessageText(246070)), iColWidth, HorizontalAlignment.Center)
                Else
                    lvwSummary.Columns.Add(_comodMain.GetWeekdayNameFromIndex(iDay, _comodFiles.GarviDex.StartingWeekDayIndex, True) & StringTable.StringTable.GetMessageText(17374), iColWidth, HorizontalAlignment.Center)
                End If
            Next iDay
            If radHours.Checked Then lvwSummary.Columns.Add(StringTable.StringTable.GetMessageText(235862), iColWidth, HorizontalAlignment.Center)
        End If

        If radHours.Checked Then lvwSummary.Columns.Add(StringTable.StringTable.GetMessageText(181262), iColWidth, HorizontalAlignment.Center)

        ' Despite the name, this array is indexed by day 0 to 13 and collects column totals across
        ' all shown staff.
        Dim iMinutesPerWeek(13) As Integer
        Dim iFirstWeekTotal As Integer = 0
        Dim iSecondWeekTotal As Integer = 0
        Dim iRow As Integer = 0

        For iStaffIndex = 0 To Roster.Rows.Count - 1
            ' Staff with no counted minutes get no row, and iRow only advances for shown rows, so
            ' alternate shading follows visible rows.
            If Roster.Rows(iStaffIndex).MinutesRostered(RostersSplittingRoles) > 0 Then
                ListItem = lvwSummary.Items.Add(_comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, Roster.Rows(iStaffIndex).StaffCode, False, False, "", False))
                ' Without this the sub-item colours set below would be ignored in favour of the
                ' item style.
                ListItem.UseItemStyleForSubItems = False
                If iRow Mod 2 = 0 Then ListItem.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)

                iStaffHundredths = 0
                iStaffWeekMins = 0
                For iWeekDays = 0 To 6
                    iDayMins = RefreshHoursAddWeekToRowAndGetMinutes(ListItem, Roster.Rows(iStaffIndex).Days(iWeekDays), iRow Mod 2 = 0, RostersSplittingRoles)
                    iMinutesPerWeek(iWeekDays) += iDayMins
                    iStaffWeekMins += iDayMins
                    ' Each day is rounded to hundredths of an hour before summing, so a row total
                    ' can differ from the raw minutes: three 20-minute days give 33 + 33 + 33 =
                    ' 99, shown as 0.99, not 1.00.
                    iStaffHundredths += Math.Round(iDayMins * 100 / 60, 0)
                Next iWeekDays

                If _comodFiles.GarviDex.FortnightlyRoster Then
                    iFirstWeekTotal += iStaffWeekMins
                    ' In times mode the helper returns 0 for every day, so these totals only
                    ' matter when hours are shown.
                    If radHours.Checked Then RefreshHoursAddTotal(ListItem, iStaffWeekMins)
                    ' Reset so the second week's subtotal counts only days 7 to 13.
                    iStaffWeekMins = 0
                    For iWeekDays = 7 To 13
                        iDayMins = RefreshHoursAddWeekToRowAndGetMinutes(ListItem, Roster.Rows(iStaffIndex).Days(iWeekDays), iRow Mod 2 = 0, RostersSplittingRoles)
                        iMinutesPerWeek(iWeekDays) += iDayMins
                        iStaffWeekMins += iDayMins
                        iStaffHundredths += Math.Round(iDayMins * 100 / 60, 0)
                    Next iWeekDays
                    iSecondWeekTotal += iStaffWeekMins
                    If radHours.Checked Then RefreshHoursAddTotal(ListItem, iStaffWeekMins)
                End If

                If radHours.Checked Then
                    If iStaffHundredths = 0 Then
                        TotalSubItem = ListItem.SubItems.Add(StringTable.StringTable.GetMessageText(25248))
                    Else
                        TotalSubItem = ListItem.SubItems.Add(Format(iStaffHundredths / 100, StringTable.StringTable.GetMessageText(17134)))
                    End If
                    TotalSubItem.BackColor = msColours.clHoursSummaryTotalBackColour
                    TotalSubItem.ForeColor = Color.White
                End If

                iRow += 1
            End If
        Next iStaffIndex

        ' The footer row is only built in hours mode; the times view has no total columns for it
        ' to line up with.
        If radHours.Checked Then
            TotalItem = lvwSummary.Items.Add(StringTable.StringTable.GetMessageText(237476))
            TotalItem.BackColor = msColours.clHoursSummaryTotalBackColour
            TotalItem.ForeColor = Color.White
            iTotMinutes = 0
            ' The footer grand total sums raw minutes, unlike the row totals which sum rounded
            ' hundredths, so the two can disagree slightly.
            For iDay = 0 To 6
                iTotMinutes += iMinutesPerWeek(iDay)
                RefreshHoursAddTotal(TotalItem, iMinutesPerWeek(iDay))
            Next iDay
            If _comodFiles.GarviDex.FortnightlyRoster Then
                RefreshHoursAddTotal(TotalItem, iFirstWeekTotal)
                For iDay = 7 To 13
                    iTotMinutes += iMinutesPerWeek(iDay)
                    RefreshHoursAddTotal(TotalItem, iMinutesPerWeek(iDay))
                Next iDay
                RefreshHoursAddTotal(TotalItem, iSecondWeekTotal)
            End If
            RefreshHoursAddTotal(TotalItem, iTotMinutes)
        End If

        ' A partial department filter, non-empty but not covering all departments, selects a
        ' different heading text from the unfiltered case.
        _lblDailyHoursHeading.Text = If(msNewDepartmentFilter.Count > 0 AndAlso msNewDepartmentFilter.Count <> _comodFiles.GarviDex.Departments.Count, StringTable.StringTable.GetMessageText(1005936), StringTable.StringTable.GetMessageText(1005902)) & StringTable.StringTable.GetMessageText(1005970) & IIf(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(125882), StringTable.StringTable.GetMessageText(125904)) & StringTable.StringTable.GetMessageText(24932)

        ' The daily figure comes from the roster for the roster date, filtered by department and
        ' counted roles, with the site break settings applied, then converted from minutes to
        ' hours.
        lblDailyHours.Text = Format(RosterUtilsv2_0.modAPIRosterv2_0.MinutesRosteredForDepartment(mRoster, App.RosterHelpers.RosterDate, msNewDepartmentFilter, RostersSplittingRoles, _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes) / 60, StringTable.StringTable.GetMessageText(17134))

        ' Checking for size 9 makes this enlargement happen once: after the first call the font is
        ' 12 and the block is skipped.
        If lblDailyHours.Font.Size = 9 Then
            lblDailyHours.Top += 5
            lblDailyHours.Font = New Font(lblDailyHours.Font.Name, 12, FontStyle.Bold)
            lblDailyCost.Visible = False
        End If
        ' The label is right-aligned 10 pixels from its parent's edge except during a capture, and
        ' the heading is always placed directly to its left.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            lblDailyHours.Left = lblDailyHours.Parent.Width - 10 - lblDailyHours.Width
        End If
        _lblDailyHoursHeading.Left = lblDailyHours.Left - _lblDailyHoursHeading.Width
    End Sub

    ''' <summary>
    ''' Adds one total cell: zero shows the placeholder text from message 25248, otherwise minutes
    ''' are shown as hours, for example 450 becomes 7.5, using the total colours.
    ''' </summary>
    Private Sub RefreshHoursAddTotal(ByVal ListItem As ListViewItem, ByVal Total As Integer)
        Dim CstSubItem As ListViewItem.ListViewSubItem
        If Total = 0 Then
            CstSubItem = ListItem.SubItems.Add(StringTable.StringTable.GetMessageText(25248))
        Else
            CstSubItem = ListItem.SubItems.Add(Format(Total / 60, StringTable.StringTable.GetMessageText(17134)))
        End If
        CstSubItem.BackColor = msColours.clHoursSummaryTotalBackColour
        CstSubItem.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' Every branch adds exactly one sub-item, keeping the cells aligned with the day columns.
    ''' Minutes are returned only in hours mode for a day with splits; times mode and days without
    ''' splits return 0.
    ''' </summary>
    Private Function RefreshHoursAddWeekToRowAndGetMinutes(ByVal ListItem As ListViewItem, ByVal DayDet As clHoursRoster.clDay, ByVal IsAltLine As Boolean, ByVal InclRoles As List(Of String)) As Integer
        Dim iMinutes As Integer = 0
        If radTimes.Checked Then
            Dim TimeSubItem As ListViewItem.ListViewSubItem = ListItem.SubItems.Add(DayDet.GetTimeDetail(False))
            If IsAltLine Then
                TimeSubItem.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
            End If
        ElseIf DayDet.RosterSplits IsNot Nothing AndAlso DayDet.RosterSplits.Count > 0 Then
            Dim HoursSubItem As ListViewItem.ListViewSubItem
            ' The default indexed property on the day returns its minutes counted for the given
            ' roles.
            Dim iDayMinutes As Integer = DayDet(InclRoles)
            If iDayMinutes = 0 Then
                HoursSubItem = ListItem.SubItems.Add(StringTable.StringTable.GetMessageText(25248))
            Else
                HoursSubItem = ListItem.SubItems.Add(Format(iDayMinutes / 60, StringTable.StringTable.GetMessageText(17134)))
            End If
            iMinutes = iDayMinutes
            If IsAltLine Then
                HoursSubItem.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
            End If
        Else
            ' A day with no splits still needs a cell, shaded like the rest of the row, so later
            ' columns do not shift left.
            Dim EmptySubItem As ListViewItem.ListViewSubItem = ListItem.SubItems.Add(StringTable.StringTable.GetMessageText(25248))
            If IsAltLine Then
                EmptySubItem.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
            End If
        End If
        Return iMinutes
    End Function

#End Region

End Class
End Namespace
