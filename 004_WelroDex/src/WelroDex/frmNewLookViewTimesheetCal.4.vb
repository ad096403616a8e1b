' Sets up a timesheet calendar view for a staff member or a site and decides which step it opens
' on. Init flags the session user, decides whether a consolidation report is allowed, and defaults
' the date range to the week or fortnight ending on the day before the week start. It then builds
' one read-only roster strip per day with day and pay labels, and picks the starting step before
' calling RefreshStep. PopulateTabs fills the tab strip and resets the breakdown grid.
Namespace WelroDex
Partial Public Class frmNewLookViewTimesheetCal
    Inherits frmViewTimesheet

#Region " PARTIAL - Handling initialisation "
    Protected Overrides Sub Init(ByVal StaffIndex As Integer)
        Dim dtCurDate As Date
        Dim iLastrow As Integer
        Dim iCurrentTop As Integer
        Dim bAlternate As Boolean

        ' mbAtGuild is true only when the session username equals one of four strings from the
        ' message table.
        mbAtGuild = (Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183306) OrElse
                     Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183326) OrElse
                     Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(134248) OrElse
                     Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(236252))

        ' Preview hides the date-range option. Otherwise, consolidation is allowed only for
        ' central viewing with multi-store staff and CreateUnreallocTS off. It is blocked by the
        ' first site that uses alternate fortnights (when timesheets are fortnightly) or overrides
        ' the starting weekday.
        If mbPreview Then
            optDateRange.Visible = False
        ElseIf mbViewingAtCentral AndAlso
            _comodFiles.GarviDex.AllowAssigningStaffToMultipleStores AndAlso
            Not _comodFiles.GarviDex.CreateUnreallocTS Then

            mbAllowConsolidationReport = True

            For iSite As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                If _comodFiles.GarviDex.FortnightlyTimesheet Then
                    If _comodFiles.GarviDex.Sites(iSite).ProcessOnAlternateFortnights Then
                        mbAllowConsolidationReport = False
                        Exit For
                    End If
                End If

                If _comodFiles.GarviDex.Sites(iSite).OverrideStartingWeekDayIndexPlusOne > 0 Then
                    mbAllowConsolidationReport = False
                    Exit For
                End If
            Next
        End If

        dtCurDate = Now
        ' Weekday with Monday first, minus one, gives Monday=0 … Sunday=6. With
        ' StartingWeekDayIndex 0 the target is 6, so on a Wednesday (2) the loop steps back three
        ' days to Sunday. If today already matches, it stays put.
        Do While Weekday(dtCurDate, FirstDayOfWeek.Monday) - 1 <> (_comodFiles.GarviDex.StartingWeekDayIndex + 6) Mod 7
            dtCurDate = dtCurDate.AddDays(-1)
        Loop

        ' Going back 13 or 6 days makes the range cover 14 or 7 days, inclusive of dtpTo. The
        ' values keep Now's time of day.
        dtpFrom.Value = dtCurDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, -13, -6))
        dtpTo.Value = dtCurDate

        Me.PopulateTabs()

        ' Row count follows FortnightlyRoster, not FortnightlyTimesheet, so the two settings can
        ' give different lengths for the strips and the default range.
        iLastrow = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

        ReDim mroShift(iLastrow)
        ReDim mlblDay(iLastrow)
        ReDim mlblPaid(iLastrow)

        ' Create as many lblDay as necessary - 1 for Monday, 1 for Tuesday etc
        For iRow As Integer = 0 To iLastrow
            bAlternate = (iRow Mod 2 = 1)
            ' Rows are 39 pixels high and stack with no gap below a 50-pixel header band. Row 3
            ' starts at 50 + 3*39 = 167.
            iCurrentTop = 50 + iRow * 39

            mlblDay(iRow) = New Label
            mlblDay(iRow).Parent = pnlStrips
            mlblDay(iRow).TextAlign = ContentAlignment.MiddleLeft
            mlblDay(iRow).BackColor = Color.White
            mlblDay(iRow).SetBounds(4, iCurrentTop, 86, 39)

            With _comodFiles.GarviDex.BusinessHours
                ' bAlternate is true on odd rows and is passed to each strip.
                mroShift(iRow) = New RosterStrip(bAlternate, .Span, 6, CInt(.BlockLength), CInt(.BlockLength), 0,
                                                 New List(Of RosterStrip.RoleInfo), New List(Of Color), New List(Of Color),
                                                 Nothing, Nothing, Nothing,
                                                 StringTable.StringTable.GetMessageText(236272), 60,
                                                 Color.Black, Color.GreenYellow, Color.Black, Color.GreenYellow,
                                                 False, False, False, False, Nothing, Nothing, False, "", False, True, True)
            End With

            ' Strips are disabled, so they only display shifts.
            mroShift(iRow).Enabled = False
            mroShift(iRow).Name = StringTable.StringTable.GetMessageText(236304) & CStr(iRow)
            mroShift(iRow).Parent = pnlStrips
            mroShift(iRow).BackColor = Color.White
            ' Strip width grows with the form. At Width 749 it is 540, spanning x 100 to 640, and
            ' the pay label sits at x 660.
            mroShift(iRow).SetBounds(100, iCurrentTop, 540 + Me.Width - 749, 39)
            mroShift(iRow).ClockTimeDisplay = RosterStrip.enmClockTimeDisplay.NORMAL

            ' Pay Labels added here
            mlblPaid(iRow) = New Label
            mlblPaid(iRow).Parent = pnlStrips
            mlblPaid(iRow).TextAlign = ContentAlignment.MiddleRight
            mlblPaid(iRow).BackColor = Color.White
            mlblPaid(iRow).SetBounds(660 + Me.Width - 749, iCurrentTop, 40, 39)
        Next

        ' Caption positions and widths match the day, strip and pay columns laid out above.
        CreateCaption(0, StringTable.StringTable.GetMessageText(219000), ContentAlignment.MiddleLeft, 4, 86, True, StringTable.StringTable.GetMessageText(236332), pnlStrips)
        CreateCaption(1, StringTable.StringTable.GetMessageText(236348), ContentAlignment.MiddleCenter, 100, 540 + Me.Width - 749, True, StringTable.StringTable.GetMessageText(236372), pnlStrips)
        CreateCaption(2, StringTable.StringTable.GetMessageText(236392), ContentAlignment.MiddleRight, 655 + Me.Width - 749, 40, False, StringTable.StringTable.GetMessageText(236416), pnlStrips)

        miStaffIndex = StaffIndex
        ' A StaffIndex of -1 means the view is not for a single staff member.
        mbForSingleStaffMember = (StaffIndex <> -1)

        ' Starting step: central viewing uses 0, preview uses 2, and the fallback case uses 1
        ' after loading pay periods. Pre-submit leaves miCurrentStep unchanged, hides Next and
        ' Previous, and picks the one- or two-week tabs and grid.
        If mbViewingAtCentral Then
            miCurrentStep = 0
        ElseIf mbPreview Then
            msFullSiteName = _comodFiles.GarviDex.GetFullSiteName(msSiteName)
            miCurrentStep = 2
        ElseIf IsFromPreSubmit Then
            Me.btnNext.Visible = False
            CType(GetPrevButton(Me), Control).Visible = False

            ' Identify whether to show a 1 or 2 week TimeSheet range
            With Me
                .tbcUse = If(_comodFiles.GarviDex.FortnightlyTimesheet, .tbc2Weeks, .OneWeekTabs)
                .grdUse = If(_comodFiles.GarviDex.FortnightlyTimesheet, .grd2Weeks, .OneWeekGrid)
            End With
        Else
            msFullSiteName = _comodFiles.GarviDex.GetFullSiteName(msSiteName)
            miCurrentStep = 1
            FillPayPeriodList()
        End If

        ' This flag is set before RefreshStep runs.
        mbInitialized = True

        RefreshStep()
    End Sub
#End Region

#Region " PARTIAL - Recreate Clock Arrows "
    Protected Overrides Sub ShowFlipClockTimes()
        ' The flip-times checkbox shows only on step 3.
        CType(GetFlipTimesCheckBox(Me), Control).Visible = (miCurrentStep = 3)
    End Sub

#End Region

    Private Sub PopulateTabs()
        Dim _arrStoresOrderByRoles As New List(Of String)
        Dim _arrStores As New List(Of Object)

        Dim _comboText As String

        ' The label runs from mtStartDate to 13 or 6 days later. For a start of the 1st, a
        ' fortnightly roster gives the 1st to the 14th.
        _comboText = Format(Me.mtStartDate, StringTable.StringTable.GetMessageText(237936)) &
                     StringTable.StringTable.GetMessageText(5448) &
                     Format(Me.mtStartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), StringTable.StringTable.GetMessageText(237936))

        ' The two lists are parallel: index 0 pairs the date-range text with its data value, and
        ' index 1 uses the same string for both.
        _arrStoresOrderByRoles.Add(_comboText)
        _arrStores.Add(StringTable.StringTable.GetMessageText(247056))

        _arrStoresOrderByRoles.Add(StringTable.StringTable.GetMessageText(235908))
        _arrStores.Add(StringTable.StringTable.GetMessageText(235908))

        scrTabs.SetItemsAndData(_arrStoresOrderByRoles, _arrStores)

        ' The breakdown grid is reset every time the tabs are populated.
        ConfigureBreakdownGrid()
    End Sub

    Private Sub ConfigureBreakdownGrid()
        With ngrdBreakdown
            .RowHeadersVisible = True
            .RowHeadersWidth = 240
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            ' Clearing rows and columns discards anything shown before.
            .Rows.Clear()
            .Columns.Clear()
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightBlue
            .TopLeftHeaderCell.Value = StringTable.StringTable.GetMessageText(219000)
            ' The top-left header cell shares the column header style.
            .TopLeftHeaderCell.Style = .ColumnHeadersDefaultCellStyle
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End With
    End Sub

End Class
End Namespace
