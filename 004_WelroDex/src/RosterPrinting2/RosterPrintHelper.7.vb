' Turns a computed roster of paid and rostered time into a ListView grid, and turns such a grid
' into print data. PrintRoster reads clock times, fills pays and a clHoursRoster from them, and
' rebuilds the ListView columns. It then adds two items per staff member through
' AddRowToPrintListView, which builds each cell with AddDayCell and AddHoursSubItem, and appends
' two totals rows through AddTotalsRow. BuildPrintData copies a filled ListView into a clPrintData
' section, and its dollar text and row styling expect the layout PrintRoster produces. Every
' method takes its column layout from GarviDex.FortnightlyRoster: either seven day columns and a
' total, or fourteen day columns with a total after each week and a grand total.
Imports ObsaTo
Imports WelroDex
Imports WelroDex.ClockTimeUtilsv2_0
Imports WelroDex.modEnums
Imports WelroDex.Cloud.Session

Namespace RosterPrinting2
Partial Module RosterPrintHelper

    ''' <summary>
    ''' Appends one section to oPrintData on each call and creates oPrintData first when it is
    ''' Nothing, so repeated calls with the same object collect several sections; the same object is
    ''' also returned.
    ''' </summary>
    Private Function BuildPrintData(ByRef oPrintData As clPrintData, ByRef _LvRoster As ListView, ByVal arrGroupCodes As List(Of String), ByVal dtStartDate As Date, ByVal oStaff As clStaff, ByVal GroupName As String) As clPrintData

        If oPrintData Is Nothing Then
            oPrintData = New clPrintData()
        End If

        Dim oSection As clPrintData.SectionDetail

        ' With no group codes the title starts with a fixed message, otherwise with GroupName. The
        ' end date is 13 days after the start for a fortnightly roster and 6 for a weekly one, so
        ' a start on the 1st ends on the 14th or the 7th.
        If arrGroupCodes.Count = 0 Then
            oSection = oPrintData.Sections.Add(StringTable.StringTable.GetMessageText(522200) & Format(dtStartDate, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(dtStartDate.AddDays(IIf(GarviDex.FortnightlyRoster, 13, 6)), StringTable.StringTable.GetMessageText(226154)), IIf(GarviDex.FortnightlyRoster, 10, 20), 20)
        Else
            oSection = oPrintData.Sections.Add(GroupName & StringTable.StringTable.GetMessageText(16286) & Format(dtStartDate, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(dtStartDate.AddDays(IIf(GarviDex.FortnightlyRoster, 13, 6)), StringTable.StringTable.GetMessageText(226154)), IIf(GarviDex.FortnightlyRoster, 10, 20), 20)
        End If

        Dim oHeadingRow As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

        ' One heading cell per ListView column, in order, so the printed columns line up with the
        ' ListView's columns.
        For ixCol As Integer = 0 To _LvRoster.Columns.Count - 1
            oHeadingRow.Cells.AddText(_LvRoster.Columns(ixCol).Text)
        Next

        oSection.HeadingRows.Add(oHeadingRow)

        For ixItem As Integer = 0 To _LvRoster.Items.Count - 1
            Dim oPrintRow As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            oPrintRow.Cells.AddText(_LvRoster.Items(ixItem).Text)

            ' Column 0, the name, is already added, so this loop starts at 1. The dollar list held
            ' in SubItems(1).Tag has no entry for the name column, hence index ixCol - 1.
            For ixCol As Integer = 1 To _LvRoster.Columns.Count - 1
                Dim DollarText As String = ""
                Access.Allowed(enumUserPerm.SEE_FINANCIALS)
                ' Only items whose first day sub-item carries a Tag get dollar text, and
                ' AddRowToPrintListView sets that Tag only on each staff member's total-hours
                ' item. CBool of the stored amount's string is False for zero, so days with no
                ' wage print without an amount.
                If ixCol > 0 AndAlso _LvRoster.Items(ixItem).SubItems(1).Tag IsNot Nothing AndAlso Access.Allowed(enumUserPerm.SEE_FINANCIALS) AndAlso CBool(_LvRoster.Items(ixItem).SubItems(1).Tag(ixCol - 1).ToString()) Then
                    DollarText = StringTable.StringTable.GetMessageText(32352) & Format(_LvRoster.Items(ixItem).SubItems(1).Tag(ixCol - 1), StringTable.StringTable.GetMessageText(17134))
                End If
                oPrintRow.Cells.AddText(_LvRoster.Items(ixItem).SubItems(ixCol).Text & StringTable.StringTable.GetMessageText(4824) & DollarText)
            Next

            oSection.Rows.Add(oPrintRow)
        Next

        ' Column 0 is left aligned and bold, and every other column is right aligned with a left
        ' border. The last column, the grand total, is then restyled bold at size 14 for both
        ' roster lengths.
        oSection.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, IIf(GarviDex.FortnightlyRoster, 10, 14), FontStyle.Bold)

        For ixCol As Integer = 1 To _LvRoster.Columns.Count - 1
            oSection.ApplyColumnStyle(ixCol, modPrint.enumTextAlignment.MiddleRight, IIf(GarviDex.FortnightlyRoster, 10, 14), FontStyle.Regular, clPrintData.enumBorders.LEFT)
        Next

        oSection.ApplyColumnStyle(_LvRoster.Columns.Count - 1, modPrint.enumTextAlignment.MiddleRight, 14, FontStyle.Bold, clPrintData.enumBorders.LEFT)
        ' The last two rows are styled bold. With the layout from PrintRoster these are the two
        ' totals rows that AddTotalsRow appends.
        oSection.ApplyRowStyle(oSection.Rows.Count - 2, modPrint.enumTextAlignment.MiddleRight, IIf(GarviDex.FortnightlyRoster, 10, 14), FontStyle.Bold, clPrintData.enumBorders.LEFT)
        oSection.ApplyRowStyle(oSection.Rows.Count - 1, modPrint.enumTextAlignment.MiddleRight, IIf(GarviDex.FortnightlyRoster, 10, 14), FontStyle.Bold, clPrintData.enumBorders.LEFT)

        Return oPrintData

    End Function

    ''' <summary>
    ''' Rebuilds _LvRoster from scratch: it clears the control, adds columns for the current roster
    ''' length, fills a pair of items for each staff member with time to show, and ends with two
    ''' totals rows.
    ''' </summary>
    Public Sub PrintRoster(ByVal ByCode As String, ByVal oStaff As clStaff, ByRef _LvRoster As ListView, ByVal arrWeekDayNames As List(Of String), ByVal dtStartDate As Date, ByVal bGetCounts As Boolean, ByVal CurrentRoster As clRoster, ByRef CurrentSubmitted As clSubmitted, ByVal ShowDollars As Boolean)

        Dim HoursRoster As New clHoursRoster()

        Dim RosterType As enumRosterType = App.RosterHelpers.RosterType
        ' The pay group only decides which roles count toward worked hours below. A normal roster
        ' uses the submitted pay groups when there are any and otherwise the group in force at
        ' dtStartDate; other roster types use Groups.Current.
        Dim oPayGroup As clGroups.clPayGroup = If(CurrentSubmitted.PayGroups.Groups.Count > 0, If(RosterType = enumRosterType.NORMAL_ROSTER, CurrentSubmitted.PayGroups, Groups.Current), If(RosterType = enumRosterType.NORMAL_ROSTER, Groups.GetPayGroupAt(dtStartDate), Groups.Current))

        Dim CurrentPays As New clPays()
        Dim RosterClockTimes As New clClockTimes
        Dim RosterClockTimesExternal As New clClockTimes

        Dim ClockTimes As Core.ClockTimes = Nothing

        Dim ClockTimes_MyFile As Core.ClockTimes = Nothing
        ' Clock times are read for 14 days from dtStartDate even for a weekly roster, then split
        ' into days 0-6 and days 7-13. If the read fails, both sets stay as the empty objects
        ' created above.
        Dim ClockTimeRead As Boolean = modAPIClockTimev2_0.Read(Nothing, modSession.Username, dtStartDate, dtStartDate.AddDays(14), ClockTimes_MyFile, ClockTimes, False, False)

        If ClockTimeRead Then
            RosterClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ClockTimes, dtStartDate, dtStartDate.AddDays(6))
            RosterClockTimesExternal = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ClockTimes, dtStartDate.AddDays(7), dtStartDate.AddDays(13))
        End If

        ' When this setting is on, a second read under the external clock file user is merged into
        ' each week's set for the current staff. A failed external read leaves the sets from the
        ' first read as they are.
        If GarviDex.ReadClockTimesFromExternalLocation Then
            Dim ClockTimes_fromExternalLocation As Core.ClockTimes = Nothing
            Dim ClockTimes_MyFile_fromExternalLocation As Core.ClockTimes = Nothing
            Dim ClockTimeRead_fromExternalLocation As Boolean = modAPIClockTimev2_0.Read(Nothing, GarviDex.ExternalClockFileUsername, dtStartDate, dtStartDate.AddDays(14), ClockTimes_MyFile_fromExternalLocation, ClockTimes_fromExternalLocation, False, False)

            If ClockTimeRead_fromExternalLocation Then
                Dim RosterClockTimes_fromExternalLocation As clClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ClockTimes_fromExternalLocation, dtStartDate, dtStartDate.AddDays(6))
                Dim RosterClockTimesExternal_fromExternalLocation As clClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ClockTimes_fromExternalLocation, dtStartDate.AddDays(7), dtStartDate.AddDays(13))

                RosterClockTimes = _comodMain.MergeClockTimes(App.RosterHelpers.CurrentStaff, RosterClockTimes, RosterClockTimes_fromExternalLocation)
                RosterClockTimesExternal = _comodMain.MergeClockTimes(App.RosterHelpers.CurrentStaff, RosterClockTimesExternal, RosterClockTimesExternal_fromExternalLocation)
            End If
        End If

        ' Fill receives the result of _comodMain.Clone rather than CurrentSubmitted itself, which
        ' the caller passes ByRef.
        Dim RosterSubmitted As clSubmitted = _comodMain.Clone(CurrentSubmitted)

        CurrentPays.Fill(CurrentRoster, RosterClockTimes, RosterClockTimesExternal, RosterSubmitted)

        ' Without bGetCounts the role list is Nothing and is passed on as Nothing to every minute
        ' calculation below.
        Dim TotalStaffRoles As List(Of String) = If(bGetCounts, _comodMain.GetRolesCountedInWorkedHours(oPayGroup, False, True), Nothing)

        _LvRoster.Clear()

        HoursRoster.FillFromPays(ByCode, oStaff, CurrentPays, arrWeekDayNames, GlobalSettings.Roster.SortPrintedRoster)

        _LvRoster.Columns.Add(StringTable.StringTable.GetMessageText(29224), 128, HorizontalAlignment.Left)

        ' The day columns share the width left after the 128-pixel name column and a margin: 17
        ' columns for a fortnight, 8 for a week. A 1000-pixel ListView gives (1000 - 156) / 17 ≈
        ' 49.6, rounded to 50, for a fortnight; a 700-pixel one gives 32, which is raised to the
        ' 45 minimum.
        Dim DayWidth As Integer = (CInt((_LvRoster.Width - 156) / IIf(GarviDex.FortnightlyRoster, 17, 8)))

        If DayWidth < 45 Then
            DayWidth = 45
        End If

        Dim ixDay As Integer
        For ixDay = 0 To 6
            If RosterType = enumRosterType.NORMAL_ROSTER Then
                _LvRoster.Columns.Add(Format(dtStartDate.AddDays(ixDay), StringTable.StringTable.GetMessageText(246070)), DayWidth, HorizontalAlignment.Center)
            Else
                _LvRoster.Columns.Add(_comodMain.GetWeekdayNameFromIndex(ixDay, GarviDex.StartingWeekDayIndex, True) & StringTable.StringTable.GetMessageText(17374), DayWidth, HorizontalAlignment.Center)
            End If
        Next

        ' The fortnightly layout is days 0-6, week 1 total, days 7-13, week 2 total, then the
        ' grand total added after this block; the weekly layout is days 0-6 and the grand total.
        ' AddTotalsRow and AddRowToPrintListView add their sub-items in this same order.
        If GarviDex.FortnightlyRoster Then
            _LvRoster.Columns.Add(StringTable.StringTable.GetMessageText(235826), DayWidth, HorizontalAlignment.Center)
            For ixDay = 7 To 13
                If RosterType = enumRosterType.NORMAL_ROSTER Then
                    _LvRoster.Columns.Add(Format(dtStartDate.AddDays(ixDay), StringTable.StringTable.GetMessageText(246070)), DayWidth, HorizontalAlignment.Center)
                Else
                    _LvRoster.Columns.Add(_comodMain.GetWeekdayNameFromIndex(ixDay, GarviDex.StartingWeekDayIndex, True) & StringTable.StringTable.GetMessageText(17374), DayWidth, HorizontalAlignment.Center)
                End If
            Next
            _LvRoster.Columns.Add(StringTable.StringTable.GetMessageText(235862), DayWidth, HorizontalAlignment.Center)
        End If
        _LvRoster.Columns.Add(StringTable.StringTable.GetMessageText(181262), DayWidth, HorizontalAlignment.Center)

        ' Per-day minute totals indexed by day 0-13: TotalWeek1 collects the staff-name items and
        ' rowsIn1_TotalFortnight the total-hours items. WeekdayHoursTotal collects per-day wages,
        ' which are added only during the total-hours pass.
        Dim TotalWeek1(13) As Integer
        Dim rowsIn1_TotalFortnight(13) As Integer

        Dim WeekdayHoursTotal(13) As Single

        Dim RowCount As Integer = 0

        For Each oRow As clHoursRoster.clRow In HoursRoster.Rows

            ' Staff with no paid dollars, no paid minutes and no rostered minutes are left out
            ' entirely.
            If oRow.HasPaidDollars OrElse oRow.PaidMinutes(TotalStaffRoles) > 0 OrElse oRow.MinutesRostered(TotalStaffRoles) > 0 Then
                Dim StaffCodeIndex As Integer = oStaff.IndexOf(oRow.StaffCode, True)
                Dim Employee As New clStaff.Entry
                ' An unknown staff code leaves a new blank entry, so the hidden-from-non-admins
                ' check still receives an object.
                If StaffCodeIndex <> -1 Then Employee = oStaff(StaffCodeIndex)

                ' Each staff member gets two consecutive items, first the name item and then the
                ' total-hours item. Both use the same alternate-row flag because RowCount rises
                ' only once per staff member.
                AddRowToPrintListView(oStaff, Employee, oRow, TotalWeek1, WeekdayHoursTotal, (RowCount Mod 2 = 0), TotalStaffRoles, False, _LvRoster, ShowDollars)

                AddRowToPrintListView(oStaff, Employee, oRow, rowsIn1_TotalFortnight, WeekdayHoursTotal, (RowCount Mod 2 = 0), TotalStaffRoles, True, _LvRoster, ShowDollars)
                RowCount += 1
            End If
        Next oRow

        ' The first totals row sums the name items and carries no dollar list.
        AddTotalsRow(StringTable.StringTable.GetMessageText(522224), TotalWeek1, Nothing, _LvRoster)

        Dim TotalHours As New List(Of Single)
        Dim TotalWeek1Hours As Single = 0

        ' TotalHours is built in the same order as the columns after the name, so each index
        ' equals a column index minus one. For a weekly roster TotalWeek2Hours stays 0, and the
        ' last entry is the week 1 sum.
        For ixDays As Integer = 0 To 6
            TotalHours.Add(WeekdayHoursTotal(ixDays))
            TotalWeek1Hours += WeekdayHoursTotal(ixDays)
        Next

        Dim TotalWeek2Hours As Single = 0

        If GarviDex.FortnightlyRoster Then

            TotalHours.Add(TotalWeek1Hours)

            For ixDays As Integer = 7 To 13
                TotalHours.Add(WeekdayHoursTotal(ixDays))
                TotalWeek2Hours += WeekdayHoursTotal(ixDays)
            Next

            TotalHours.Add(TotalWeek2Hours)

        End If

        TotalHours.Add(TotalWeek1Hours + TotalWeek2Hours)

        AddTotalsRow(StringTable.StringTable.GetMessageText(522246), rowsIn1_TotalFortnight, TotalHours, _LvRoster)

    End Sub

    ''' <summary>
    ''' Adds a coloured totals item whose sub-items follow the column layout, with each minute total
    ''' converted to hours by AddHoursSubItem. If five days have 480 minutes and two days have 0,
    ''' the week total is 2400, shown as 2400 / 60 = 40.
    ''' </summary>
    Private Sub AddTotalsRow(ByVal RowHeaderTitle As String, ByVal rowsTotalIn As Integer(), ByVal oSubItemsTag As List(Of Single), ByRef _LvRoster As ListView)
        Dim oListViewItem As ListViewItem = _LvRoster.Items.Add(RowHeaderTitle)
        oListViewItem.Tag = oSubItemsTag
        oListViewItem.BackColor = Color.DarkSeaGreen
        oListViewItem.ForeColor = Color.White

        Dim TotalWeek1 As Integer = 0
        Dim TotalWeek2 As Integer = 0

        For ixDays As Integer = 0 To 6
            TotalWeek1 += rowsTotalIn(ixDays)
            AddHoursSubItem(oListViewItem, rowsTotalIn(ixDays))
        Next

        If GarviDex.FortnightlyRoster Then
            AddHoursSubItem(oListViewItem, TotalWeek1)

            For ixDays As Integer = 7 To 13
                TotalWeek2 += rowsTotalIn(ixDays)
                AddHoursSubItem(oListViewItem, rowsTotalIn(ixDays))
            Next

            AddHoursSubItem(oListViewItem, TotalWeek2)
        End If

        AddHoursSubItem(oListViewItem, TotalWeek1 + TotalWeek2)

    End Sub

    ''' <summary>
    ''' Adds one item for a staff row and returns it. Each day's minutes are added into rowsIn by
    ''' day index, and for the total-hours item each counted day's wage is added into
    ''' WeekdayHoursTotal. Both arrays are shared across calls, so they end up as sums over all
    ''' staff.
    ''' </summary>
    Public Function AddRowToPrintListView(ByVal oStaffList As clStaff, ByVal oStaff As clStaff.Entry, ByVal oRow As clHoursRoster.clRow, ByRef rowsIn As Integer(), ByRef WeekdayHoursTotal As Single(), ByVal AlternateRowColour As Boolean, ByVal TotalStaffRoles As List(Of String), ByVal UseTotalHoursCount As Boolean, ByRef _LvRoster As ListView, ByVal ShowDollars As Boolean) As ListViewItem

        Dim oListViewItem As ListViewItem
        ' The total-hours item gets a fixed label, while the name item carries the staff code in
        ' its Tag.
        If UseTotalHoursCount Then
            oListViewItem = _LvRoster.Items.Add(StringTable.StringTable.GetMessageText(522260))
        Else
            oListViewItem = _LvRoster.Items.Add(_comodMain.StaffName(oStaffList, True, LocOpts.ShowSurnameLast, oRow.StaffCode, False, False, "", False))
            _LvRoster.Items(_LvRoster.Items.Count - 1).Tag = oRow.StaffCode
        End If
        ' Without this setting, sub-items would take the item's colours and the per-cell colours
        ' set later would not show.
        oListViewItem.UseItemStyleForSubItems = False

        If AlternateRowColour Then
            oListViewItem.BackColor = Color.FromArgb(Colours.Standard.AlternateRowBackColour)
        End If

        Dim ShowDoll As Boolean = True

        ' Dollars are suppressed when the user lacks financial access. They are also suppressed
        ' when the user lacks admin financial access and the staff member is hidden from
        ' non-admins.
        If Not Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
            If RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(oStaff) Then ShowDoll = False
        End If

        If Not Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then ShowDoll = False

        Dim TotalDollars As New List(Of Single)

        Dim TotalWeek1 As Integer = 0
        Dim TotalDollarWeek1 As Single = 0

        For ixDay As Integer = 0 To 6

            Dim DayMinutesWorked As Integer = AddDayCell(oListViewItem, oRow.Days(ixDay), AlternateRowColour, TotalStaffRoles, UseTotalHoursCount, ShowDollars)
            rowsIn(ixDay) += DayMinutesWorked
            TotalWeek1 += DayMinutesWorked

            If ShowDoll Then
                ' A day counts as paid when its paid splits run from a start to a different end
                ' time, or when its wage is above zero. Only the total-hours item records wages,
                ' and for that item TotalDollars gets one entry per day, with 0 for each day that
                ' fails the test.
                If (oRow.Days(ixDay).PaidSplits.Count > 0 AndAlso Not (oRow.Days(ixDay).PaidSplits.Item(0).Span.StartTime = oRow.Days(ixDay).PaidSplits(oRow.Days(ixDay).PaidSplits.Count - 1).Span.EndTime)) OrElse oRow.Days(ixDay).TotalDayWage > 0 Then
                    If UseTotalHoursCount Then
                        WeekdayHoursTotal(ixDay) += oRow.Days(ixDay).TotalDayWage
                        TotalDollars.Add(oRow.Days(ixDay).TotalDayWage)
                        TotalDollarWeek1 += oRow.Days(ixDay).TotalDayWage
                    End If
                Else
                    TotalDollars.Add(0)
                End If
            Else
                TotalDollars.Add(0)
            End If
        Next

        Dim TotalDollarWeek2 As Single = 0

        If GarviDex.FortnightlyRoster Then

            ' The week 1 dollar total takes the position of the week 1 total column. TotalWeek1 is
            ' then reset and reused for the week 2 minutes.
            TotalDollars.Add(TotalDollarWeek1)

            AddHoursSubItem(oListViewItem, TotalWeek1)

            TotalWeek1 = 0

            For ixDay As Integer = 7 To 13
                Dim DayMinutesWorked As Integer = AddDayCell(oListViewItem, oRow.Days(ixDay), AlternateRowColour, TotalStaffRoles, UseTotalHoursCount, ShowDollars)
                rowsIn(ixDay) += DayMinutesWorked
                TotalWeek1 += DayMinutesWorked

                If ShowDoll Then
                    ' In week 2 the same test applies as in week 1: a non-zero split span or a
                    ' wage above zero.
                    If (oRow.Days(ixDay).PaidSplits.Count > 0 AndAlso Not (oRow.Days(ixDay).PaidSplits.Item(0).Span.StartTime = oRow.Days(ixDay).PaidSplits(oRow.Days(ixDay).PaidSplits.Count - 1).Span.EndTime)) OrElse oRow.Days(ixDay).TotalDayWage > 0 Then
                        If UseTotalHoursCount Then
                            WeekdayHoursTotal(ixDay) += oRow.Days(ixDay).TotalDayWage
                            TotalDollarWeek2 += oRow.Days(ixDay).TotalDayWage
                            TotalDollars.Add(oRow.Days(ixDay).TotalDayWage)
                        End If
                    Else
                        TotalDollars.Add(0)
                    End If
                Else
                    TotalDollars.Add(0)
                End If
            Next

            TotalDollars.Add(TotalDollarWeek2)
            AddHoursSubItem(oListViewItem, TotalWeek1)
        End If
        ' The grand dollar total ends the list. For the total-hours item the list then has 8
        ' entries on a weekly roster and 17 on a fortnightly one, one per column after the name.
        TotalDollars.Add(TotalDollarWeek1 + TotalDollarWeek2)
        ' The last cell shows the row's own paid or rostered minute figure from clHoursRoster, not
        ' the sum of the day cells.
        If UseTotalHoursCount Then
            AddHoursSubItem(oListViewItem, CInt(oRow.PaidMinutes(TotalStaffRoles)))
        Else
            AddHoursSubItem(oListViewItem, CInt(oRow.MinutesRostered(TotalStaffRoles)))
        End If

        ' The dollar list is stored on the first day sub-item, which is where BuildPrintData reads
        ' it.
        If UseTotalHoursCount Then oListViewItem.SubItems.Item(1).Tag = TotalDollars

        Return oListViewItem

    End Function

    ''' <summary>
    ''' A value of zero shows a fixed message text instead of a number; otherwise the minutes are
    ''' shown as hours, so 450 becomes 7.5 before formatting. Every cell added here gets the totals
    ''' colours.
    ''' </summary>
    Private Sub AddHoursSubItem(ByVal _oListViewItem As ListViewItem, ByVal MinutesWorked As Integer)

        Dim oSubItem As ListViewItem.ListViewSubItem

        If MinutesWorked = 0 Then
            oSubItem = _oListViewItem.SubItems.Add(StringTable.StringTable.GetMessageText(25248))
        Else
            oSubItem = _oListViewItem.SubItems.Add(Format(MinutesWorked / 60, StringTable.StringTable.GetMessageText(17134)))
        End If

        oSubItem.BackColor = Color.DarkSeaGreen
        oSubItem.ForeColor = Color.White

    End Sub

    ''' <summary>
    ''' Adds one day cell and returns the minutes it represents, or 0 when the day has no splits.
    ''' The ShowDollars parameter decides both tests: when True, paid splits decide emptiness and
    ''' paid minutes are used; when False, roster splits and the day's default indexer are used.
    ''' </summary>
    Public Function AddDayCell(ByVal oListViewItem As ListViewItem, ByVal oDay As clHoursRoster.clDay, ByVal AlternateRowColour As Boolean, ByVal TotalStaffRoles As List(Of String), ByVal ShowDollars As Boolean, ByVal UseTotalHoursCount As Boolean) As Integer
        Dim DayMinutesWorked As Integer = 0

        Dim ShowDay As Boolean = False

        If ShowDollars Then
            ShowDay = (oDay.PaidSplits Is Nothing OrElse oDay.PaidSplits.Count = 0)
        Else
            ShowDay = (oDay.RosterSplits Is Nothing OrElse oDay.RosterSplits.Count = 0)
        End If

        ' Empty days get the zero message and add nothing to any total.
        If ShowDay Then
            Dim Temp_oSubItem As ListViewItem.ListViewSubItem = oListViewItem.SubItems.Add(StringTable.StringTable.GetMessageText(25248))
            If AlternateRowColour Then
                Temp_oSubItem.BackColor = Color.FromArgb(Colours.Standard.AlternateRowBackColour)
            End If
        Else
            Dim oDayHours As New ListViewItem.ListViewSubItem
            Dim DayTotalMins As Integer = 0

            If ShowDollars Then
                DayTotalMins = oDay.PaidMinutes(TotalStaffRoles)
            Else
                DayTotalMins = oDay(TotalStaffRoles)
            End If

            ' When UseTotalHoursCount is False the cell shows the day's time detail text. When it
            ' is True the cell shows the minutes as hours, or the zero message for 0, so 390
            ' minutes shows as 6.5.
            If Not UseTotalHoursCount Then
                oDayHours = oListViewItem.SubItems.Add(oDay.GetTimeDetail(ShowDollars))
            Else
                If DayTotalMins = 0 Then
                    oDayHours = oListViewItem.SubItems.Add(StringTable.StringTable.GetMessageText(25248))
                Else
                    oDayHours = oListViewItem.SubItems.Add(Format(DayTotalMins / 60, StringTable.StringTable.GetMessageText(17134)))
                End If
            End If

            DayMinutesWorked = DayTotalMins

            If AlternateRowColour Then
                oDayHours.BackColor = Color.FromArgb(Colours.Standard.AlternateRowBackColour)
            End If

        End If

        Return DayMinutesWorked

    End Function

End Module
End Namespace
