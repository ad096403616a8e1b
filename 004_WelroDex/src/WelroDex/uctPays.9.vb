' Sets up the shared time strip (mtiTimes) and the shift selector rows (mroShift) for two layouts,
' chosen by mbRosterByEmployee: one row per roster day for a single employee, or one row per staff
' member for the current day. Initialisation lazily creates mSubmitted, stores each day's holiday
' periods in it when needed, then refreshes filters and redraws. UpdateOvertimeIndicator maps a
' visible row (miTopVisibleLine plus offset) to a submitted timesheet row and paints its overtime
' spans onto that row's strip.
Namespace WelroDex
Partial Friend Class uctPays
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Appends a coloured cell to the list item. A zero total gives an empty cell rather than a
    ''' number; otherwise the total is divided by 60 before formatting, so 90 becomes 1.5.
    ''' </summary>
    Private Sub RefreshHoursAddTotal(ByVal ListItem As System.Windows.Forms.ListViewItem, ByVal Total As Integer)

        Dim liSub As System.Windows.Forms.ListViewItem.ListViewSubItem

        If Total = 0 Then
            liSub = ListItem.SubItems.Add("")
        Else
            liSub = ListItem.SubItems.Add(Format(Total / 60, ""))
        End If

        liSub.BackColor = Color.DarkSeaGreen
        liSub.ForeColor = Color.White

    End Sub

    Private Sub InitialiseRosterAndTimeStrips()

        ' Created on first use because the staff-per-day branch writes DayPHParts into it.
        If mSubmitted Is Nothing Then mSubmitted = New clSubmitted

        Dim BusinessHours As clGarviDexSettings.clBusHours

        Dim foreColour As Color
        Dim backColour As Color
        Dim stripForeColour As Color
        Dim stripBackColour As Color

        Dim I As Integer
        Dim StaffIndex As Integer

        Dim CurrentDayIndex As Integer

        Dim iDay As Integer

        ' Employee layout: each selector row stands for a day, so the roles loaded below vary by
        ' row.
        If mbRosterByEmployee Then

            BusinessHours = GarviDex.BusinessHours

            ' In this layout the time strip gets an empty period list, so it shows no holiday
            ' parts for any single day.
            mtiTimes.Initialise(TIME_STRIP_OVERHANG, SHIFT_SELECTOR_WIDTH, TIME_STRIP_HEIGHT, BusinessHours.Span, BusinessHours.BlockLength, New List(Of clPeriod))

            stripForeColour = Color.FromArgb(Colours.Standard.StandardShiftTextColour)
            stripBackColour = Color.FromArgb(Colours.Standard.StandardShiftFillColour)

            foreColour = Color.FromArgb(Colours.Standard.ErrorShiftTextColour)
            backColour = Color.FromArgb(Colours.Standard.ErrorShiftFillColour)

            ' Covers 14 days for a fortnightly roster or 7 otherwise, but only rows below
            ' SHIFT_SELECTOR_COUNT are initialised; extra days have no selector.
            For I = 0 To IIf(GarviDex.FortnightlyRoster, 13, 6)

                If I < SHIFT_SELECTOR_COUNT Then

                    If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                        IsPubHol(App.RosterHelpers.RosterDate.AddDays(I), PubHols, LocHols, True)
                    End If

                    mroShift(I).Initialise(BusinessHours.Span, BusinessHours.BlockLength, LocOpts.MinShiftMinutes, 0, stripForeColour, stripBackColour, foreColour, backColour, modRolesDepts.AllRoleNames(True, mpayUse, False, I, False), modRolesDepts.AllRoleTextColours(True, mpayUse, False, I, False), modRolesDepts.AllRoleFillColours(True, mpayUse, False, I, False), modRolesDepts.AllDeptNames(), modRolesDepts.AllDeptTextColours(), modRolesDepts.AllDeptFillColours(), True)

                End If

            Next

            BusinessHours = Nothing

        Else

            ' Staff layout: every selector row shows the same current day.
            If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                IsPubHol(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), PubHols, LocHols, True)
            End If

            CurrentDayIndex = GetCurrentDayIndex()

            ' If the current day falls beyond the roster length, the strips are not
            ' re-initialised, but filters are still refreshed and the control redrawn below.
            If CurrentDayIndex <= IIf(GarviDex.FortnightlyRoster, 13, 6) Then

                BusinessHours = GarviDex.BusinessHours

                stripForeColour = Color.FromArgb(Colours.Standard.StandardShiftTextColour)
                stripBackColour = Color.FromArgb(Colours.Standard.StandardShiftFillColour)

                foreColour = Color.FromArgb(Colours.Standard.ErrorShiftTextColour)
                backColour = Color.FromArgb(Colours.Standard.ErrorShiftFillColour)

                ' Fills all 14 day slots whatever the roster length. Non-normal rosters get empty
                ' period lists, so no holiday parts are marked.
                For iDay = 0 To 13

                    If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                        mSubmitted.DayPHParts(iDay) = GetDaysParts(App.RosterHelpers.RosterDate.AddDays(iDay), PubHols, LocHols, True, Nothing)
                    Else
                        mSubmitted.DayPHParts(iDay) = New List(Of clPeriod)
                    End If

                Next

                ' Unlike the employee layout, the time strip here shows the current day's holiday
                ' periods.
                mtiTimes.Initialise(TIME_STRIP_OVERHANG, SHIFT_SELECTOR_WIDTH, TIME_STRIP_HEIGHT, BusinessHours.Span, BusinessHours.BlockLength, mSubmitted.DayPHParts(CurrentDayIndex))

                ' Each selector is loaded with role lists for the same day index.
                For StaffIndex = 0 To SHIFT_SELECTOR_COUNT - 1

                    mroShift(StaffIndex).Initialise(BusinessHours.Span, BusinessHours.BlockLength, LocOpts.MinShiftMinutes, 0, stripForeColour, stripBackColour, foreColour, backColour, modRolesDepts.AllRoleNames(True, mpayUse, False, CurrentDayIndex, False), modRolesDepts.AllRoleTextColours(True, mpayUse, False, CurrentDayIndex, False), modRolesDepts.AllRoleFillColours(True, mpayUse, False, CurrentDayIndex, False), modRolesDepts.AllDeptNames(), modRolesDepts.AllDeptTextColours(), modRolesDepts.AllDeptFillColours(), True)

                Next

                BusinessHours = Nothing

            End If

        End If

        ' Runs in both layouts, after the strips are set up.
        RefreshFiltersFromPays()

        RefreshMe(0)

    End Sub

    ''' <summary>
    ''' Index is the offset of a visible selector row. A row with no matching timesheet is cleared
    ''' but not refreshed.
    ''' </summary>
    Private Sub UpdateOvertimeIndicator(ByVal Index As Integer)

        Dim TSIndex As Integer
        Dim DayIndex As Integer
        Dim StaffIndex As Integer
        Dim StaffCode As String
        Dim psIndex As Integer
        Dim oPaidSplit As clSubmitted.clPaidSplit
        Dim scIndex As Integer
        Dim bColColourForError As Boolean
        Dim colColour As Object

        TSIndex = -1

        DayIndex = 0

        If mbRosterByEmployee Then

            ' Rows are days here, so with miTopVisibleLine 3 and Index 2 the row shows day 5.
            DayIndex = miTopVisibleLine + Index

            If DayIndex >= 0 Then

                If DayIndex <= IIf(GarviDex.FortnightlyRoster, 13, 6) Then

                    StaffIndex = GetStaffIndexForRosterByEmployee()

                    If StaffIndex <> -1 Then

                        ' Staff list is loaded lazily the first time it is needed.
                        If mTSStaff Is Nothing Then
                            mTSStaff = App.RosterHelpers.CurrentStaff
                        End If

                        StaffCode = mTSStaff(StaffIndex).Code

                        TSIndex = FindRowIndex(mSubmitted.Rows, StaffCode)

                    End If

                End If

            End If

        Else

            DayIndex = GetCurrentDayIndex()

            If DayIndex <= IIf(GarviDex.FortnightlyRoster, 13, 6) Then

                ' Guards against visible rows past the end of the current day's filtered list,
                ' which leave TSIndex at -1.
                If miTopVisibleLine + Index < mFiltered.Days(DayIndex).Rows.Count Then
                    TSIndex = FindRowIndex(mSubmitted.Rows, mFiltered.Days(DayIndex).Rows(miTopVisibleLine + Index).StaffCode)
                End If

            End If

        End If

        ' Cleared before the lookup result is used, so stale indicators go even when no row
        ' matches.
        ClearStripIndicators(mroShift(Index))

        If TSIndex <> -1 Then

            For psIndex = 0 To mSubmitted.Rows(TSIndex).Days(DayIndex).PaidSplits.Count - 1

                oPaidSplit = mSubmitted.Rows(TSIndex).Days(DayIndex).PaidSplits(psIndex)

                ' Only overtime splits get indicators.
                If oPaidSplit.IsOT Then

                    For scIndex = 0 To GetSplitColumnMinutesCount(oPaidSplit) - 1

                        ' Columns with no raw spans are skipped.
                        If oPaidSplit.SplitColumnMinutes(scIndex).rawSpans IsNot Nothing AndAlso oPaidSplit.SplitColumnMinutes(scIndex).rawSpans.Count > 0 Then

                            ' The flag is reset before each call and an indicator is added only if
                            ' it is True afterwards; column scIndex of mSubmitted supplies the
                            ' name for split column scIndex.
                            bColColourForError = False

                            colColour = Colours.GetOTColColour(mSubmitted.Columns(scIndex).Name, bColColourForError)

                            If bColColourForError Then

                                mroShift(Index).AddIndicator(oPaidSplit.SplitColumnMinutes(scIndex).rawSpans, colColour)

                            End If

                        End If

                    Next

                End If

                oPaidSplit = Nothing

            Next

            ' Repaints the strip once after all of its indicators have been added.
            mroShift(Index).Refresh()

        End If

    End Sub

End Class
End Namespace
