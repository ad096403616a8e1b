' Builds a report of hours worked per staff member, per day and per time-of-day band, across the
' selected sites and date range, and returns it as the table behind the report grid. GetData reads
' the period, site and staff selections from the form and walks each site's timesheets day by day.
' It cuts every qualifying shift split into clock-hour chunks and tallies hours and shift counts
' per staff, department and band in a per-day sorted list. Each tally becomes a row through
' AddRow, after which site names are filled in, the table is sorted and the grid columns are
' declared. The settings and access objects read at the start are written back on both the normal
' and the failing path, and the form is unlocked on each.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGAvgHourlyStaffCosts
        Inherits frmRGRosteredHours

        ''' <summary>
        ''' Overrides the base report's data load; MakeDataTable rebuilds the table on every call,
        ''' so the returned HoursDataTable holds only this call's rows.
        ''' </summary>
        Public Overrides Function GetData() As DataTable
            Dim SiteCode As String
            Dim UserName As String
            Dim lSet As clGarviDexSettings
            Dim lAcc As clAccess
            Dim StartDate As Date
            Dim EndDate As Date
            Dim AdjustSites As Boolean
            Dim HourBands As SortedList(Of String, String)
            Dim SiteNames As SortedList(Of String, String)
            Dim SortOrder As String
            Dim ColNames As List(Of String)
            Dim SortList() As DataRow
            Dim TempDate As Date
            Dim EveHr As Integer
            Dim EarlyHr As Integer
            Dim DayHr As Integer
            Dim SiteIdx As Integer
            Dim Sites As clsSiteFiles
            Dim PubHols As clPubHols
            Dim Timesheets As List(Of Timesheet)
            Dim TsCount As Integer
            Dim TsIndex As Integer
            Dim TsIdx As Integer
            Dim Sheet As Timesheet
            Dim SheetStart As Date
            Dim DayIdx As Integer
            Dim TheDate As Date
            Dim TsDay As Timesheet.Day
            Dim PubHol As Boolean
            Dim StaffSel As Boolean
            Dim DaySplits As SortedList(Of String, Single())
            Dim ShiftIdx As Integer
            Dim aShift As Timesheet.Shift
            Dim StaffCode As String
            Dim StaffRecord As StaffListItem
            Dim DeptStaffRecord As StaffListItem
            Dim CurShift As Timesheet.Shift
            Dim SplitList As Object
            Dim SplitRec As Object
            Dim PrevShift As Boolean
            Dim SplitIdx As Integer
            Dim UseCol As Boolean
            Dim dtStart As Date
            Dim dtEnd As Date
            Dim HourLen As Long
            Dim ShiftHours As Double
            Dim col As Integer
            Dim column As Integer
            Dim Finished As Boolean
            Dim EndOfHour As Date
            Dim Hrs As Single
            Dim Band As String
            Dim RowKey As String
            Dim NewSplits() As Single
            Dim Splits() As Single
            Dim BandSplits() As Single
            Dim TotSplits() As Single
            Dim KeyIdx As Integer
            Dim FullRowKey As String
            Dim RowStaff As String
            Dim RowDept As String
            Dim RowBand As String
            Dim RowHours As Single
            Dim RowShifts As Single
            Dim StaffName As String
            Dim PayGroup As String
            Dim Rate As Single
            Dim ColHour As Integer
            Dim WeekEnds As String
            Dim i As Integer

            Dim lUtils As New Utils

            ' Creates the table with a default caption first; it is recreated with the week-ending
            ' text further down when a period entry is ticked.
            MakeDataTable(StringResources2.StringTable.GetMessageText(52312))

            ' Sorting is allowed and filtering is off while data loads; the filter row is turned
            ' back on only after the columns are declared near the end.
            CType(GetReportGroup(Me), FlexGroupControl).RemoveFilterRow()
            SetAllowSorting(_ReportGroup, True)
            SetAllowFiltering(ReportGrid, False)
            ShowTotalsAtTop = True

            UserName = Cloud.Session.modSession.Username
            ' These two objects are assigned back to _comodFiles after loading and in the Catch
            ' block, so changes made to those shared fields while loading sites do not outlive the
            ' call.
            lSet = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
            lAcc = CType(CloneAccess(_comodFiles.Access), clAccess)

            ' Only the date part of each picker is kept, so the inclusive range test on each
            ' timesheet day compares whole dates rather than times of day.
            TempDate = GetPickerValue(GetStartPicker(SRPeriodSel))
            StartDate = TempDate.Date
            TempDate = GetPickerValue(SRPeriodSel.dtpEnd)
            EndDate = TempDate.Date

            ' Sub-sites are adjusted only when the box is ticked and the setting allows it; a
            ' location acting as the payroll bureau under centralised payroll forces the
            ' adjustment regardless of the box.
            If IsCheckedBox(GetReportAsSubsitesCheck(SRSites)) Then
                AdjustSites = _comodFiles.GarviDex.PrintSubSitesSeperatelty
            Else
                AdjustSites = False
            End If

            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then AdjustSites = True
            End If

            LoadLeaveRolesForSites()

            ' Maps every hour 0–23 to one of three band labels (19–23, 0–7, 8–18), keyed by the
            ' hour formatted with a fixed pattern. Because all 24 hours are present, the lookup
            ' for a chunk's hour cannot miss, as long as the format used there yields the same
            ' keys.
            HourBands = New SortedList(Of String, String)
            For EveHr = 19 To 23
                HourBands.Add(EveHr.ToString(CStr(LookupString(80660))), StringResources2.StringTable.GetMessageText(1038242))
            Next
            For EarlyHr = 0 To 7
                HourBands.Add(EarlyHr.ToString(CStr(LookupString(80660))), CStr(LookupString(1038274)))
            Next
            For DayHr = 8 To 18
                HourBands.Add(DayHr.ToString(CStr(LookupString(80660))), CStr(LookupString(32746)))
            Next

            ' Site code to full name for every selected site; used after loading to fill the site
            ' name on each row.
            SiteNames = New SortedList(Of String, String)

            Try
                ' When a period is ticked, its text is split on a separator and the second part is
                ' parsed as a date and reformatted as the table caption. An entry without that
                ' separator fails the index and lands in the Catch.
                WeekEnds = CStr(LookupString(52312))
                If SRPeriodSel.chkPeriod.CheckedItems.Count > 0 Then
                    WeekEnds = Format(CDate(Trim(Split(CStr(SRPeriodSel.chkPeriod.CheckedItems(0)), LookupString(530622), -1, CompareMethod.Binary)(1))), CStr(LookupString(52292)))
                    MakeDataTable(WeekEnds)
                End If

                Dim rol As New SortedList(Of String, String)
                Dim roletimes As New SortedList(Of String, List(Of Date))

                ' SRSites(False) is both the loop bound and the progress total. Keys and Values of
                ' the selected list are read by the same index, which a SortedList keeps aligned.
                For SiteIdx = 0 To SRSites(False) - 1
                    SiteCode = SRSites.SelectedSitesList(True).Keys(SiteIdx)
                    If Not SiteNames.ContainsKey(SiteCode) Then
                        SiteNames.Add(SiteCode, SRSites.SelectedSitesList(True).Values(SiteIdx).FullSiteName)
                    End If

                    ShowProgress(SiteIdx + 1, SRSites(False), StringResources2.StringTable.GetMessageText(551822))

                    ' Staff list and public holidays are loaded per site before any timesheet is
                    ' read, since both are needed for every day below.
                    Sites = CompilerShims.RosterHelpers.GetSiteFiles(Me, SiteCode, lSet, lAcc)
                    Sites.Site_Stafflist()
                    PubHols = CType(GetSitePubHols(Sites), clPubHols)

                    If IsBlankText(SiteCode) Then
                        Timesheets = Sites.Site_ListOfTimeSheets(Me, StartDate, EndDate, False, False, True)

                        ' Each timesheet is replaced in the list by its adjusted form, so every
                        ' later step sees only adjusted sheets.
                        If AdjustSites Then
                            For TsIdx = 0 To Timesheets.Count - 1
                                Timesheets(TsIdx) = CType(AdjustDummySitesFromCentralised(Sites, Timesheets(TsIdx)), Timesheet)
                            Next
                        End If

                        TsCount = Timesheets.Count
                        TsIndex = 0

                        Dim SiteSplits As New SortedList(Of String, Single())

                        ' Progress is reported per timesheet within the current site, on top of
                        ' the per-site progress above.
                        For Each Sheet In Timesheets
                            SheetStart = GetTimesheetStartDate(Sheet)
                            TsIndex += 1
                            ShowProgress(TsIndex, TsCount, CStr(LookupString(1038306)))

                            ' Day i of a sheet is the sheet start plus i days; days outside the
                            ' report range or missing from the sheet's day map add nothing.
                            For DayIdx = 0 To Sheet.Days.Count - 1
                                TheDate = SheetStart.AddDays(DayIdx)
                                If TheDate >= StartDate And TheDate <= EndDate Then
                                    If Sheet.Days.Items.ContainsKey(TheDate) Then
                                        TsDay = CType(GetDayByDate(Sheet.Days, TheDate), Timesheet.Day)
                                        PubHol = PubHols.IsPubHol(TheDate.Date)
                                        StaffSel = True
                                        ' A fresh list per day, so tallies never carry over
                                        ' between dates. Element 0 of each array holds hours and
                                        ' element 1 the shift count.
                                        DaySplits = New SortedList(Of String, Single())

                                        For ShiftIdx = 0 To TsDay.Shifts.Count - 1
                                            aShift = TsDay.Shifts(ShiftIdx)
                                            StaffCode = aShift.StaffCode
                                            StaffRecord = Sites.StaffRecord(StaffCode)
                                            DeptStaffRecord = Sites.StaffRecord(StaffCode)

                                            ' A staff member outside the accessible departments is
                                            ' skipped with Continue For, which moves on to the
                                            ' next shift.
                                            If HasDepartmentRestriction(Sites) Then
                                                If Not Sites.AllDepartmentsAccessible() Then
                                                    If Not IsEmployeeInAllowedDepts(Sites, DeptStaffRecord) Then Continue For
                                                End If
                                            End If

                                            ' With no staff filter in use, every shift on the day
                                            ' is counted.
                                            If GetUsingStaffFilter(SrStaffSel) Then
                                                StaffSel = RosterQueries.RosterQueryHelpers.IsStaffVisible(SiteCode, StaffRecord, CStr(GetFilterText(SrStaffSel)), SrStaffSel.SelectedStaff)
                                            Else
                                                StaffSel = True
                                            End If

                                            If StaffSel Then
                                                CurShift = aShift
                                                SplitList = CurShift.Splits
                                                ' PrevShift is reset per shift, not per split. The
                                                ' first chunk of a shift adds 1 to an existing key's
                                                ' count, later chunks add 0, and a key created by
                                                ' any chunk starts at 1. Example: shift A
                                                ' 07:00–09:00 makes the early-band key 1 and the
                                                ' day-band key 1, and the all-hours key stays 1.
                                                ' Shift B 13:00–14:00 the same day then raises the
                                                ' day-band key to 2 and the all-hours key to 2.
                                                PrevShift = False

                                                ' A split counts only if at least one of its
                                                ' timesheet columns is flagged as included in the
                                                ' hours total. An exception while reading the
                                                ' columns is swallowed, keeping whatever UseCol was
                                                ' set to by then.
                                                For SplitIdx = 0 To CurShift.Splits.Count - 1
                                                    UseCol = False
                                                    Try
                                                        For col = 0 To CurShift.Splits(SplitIdx).TSColumns.Count - 1
                                                            column = CurShift.Splits(SplitIdx).TSColumns.Keys(col)
                                                            If Sheet.PayGroups.Columns(column).InclInHrsTot Then UseCol = True
                                                        Next
                                                    Catch ColEx As Exception
                                                    End Try

                                                    dtStart = CurShift.Splits(SplitIdx).StartTime
                                                    dtEnd = CurShift.Splits(SplitIdx).EndTime
                                                    ' Length in whole minutes; splits of zero or
                                                    ' negative length are ignored entirely.
                                                    HourLen = DateDiff(DateInterval.Minute, dtStart, dtEnd)

                                                    If HourLen > 0 Then
                                                        If UseCol Then
                                                            ' Splits whose role appears in the site's
                                                            ' ColumnsByGroup list are left out of the tallies.
                                                            If Not ColumnsByGroup(SiteCode).Contains(CurShift.Splits(SplitIdx).Role) Then
                                                                SplitRec = CurShift.Splits(SplitIdx)
                                                                ShiftHours = HourLen / 60
                                                                Finished = False

                                                                If HourLen <> 0 Then
                                                                    ' Slices the split at each clock-hour boundary.
                                                                    ' Example 18:30–20:15 gives 0.5 h at hour 18, 1 h at
                                                                    ' hour 19 and 0.25 h at hour 20. EndOfHour is built
                                                                    ' from dtStart's own date, so a split running past
                                                                    ' midnight carries on into the next day's hours.
                                                                    Do Until Finished
                                                                        TempDate = dtStart.Date
                                                                        EndOfHour = TempDate.AddHours(dtStart.Hour + 1)
                                                                        If EndOfHour > dtEnd Then EndOfHour = dtEnd

                                                                        ColHour = dtStart.Hour
                                                                        ' Minutes divided by 60, so a 20-minute chunk adds
                                                                        ' about 0.333 h.
                                                                        Hrs = CSng(DateDiff(DateInterval.Minute, dtStart, EndOfHour) / 60)
                                                                        dtStart = EndOfHour
                                                                        ' Finished is set after the chunk is measured, so
                                                                        ' the last partial hour is still tallied in this
                                                                        ' pass.
                                                                        Finished = dtStart >= dtEnd

                                                                        Band = HourBands(ColHour.ToString(StringResources2.StringTable.GetMessageText(80660)))
                                                                        ' Key is staff, department and band joined by a
                                                                        ' separator. Without the department view, the middle
                                                                        ' part is replaced by a fixed piece, merging a staff
                                                                        ' member's departments into one key. The row loop
                                                                        ' splits keys on "~" and reads three parts, so both
                                                                        ' forms must yield three "~"-separated fields.
                                                                        RowKey = StaffCode & StringResources2.StringTable.GetMessageText(33444) & CurShift.Splits(SplitIdx).Department & StringResources2.StringTable.GetMessageText(33444) & CStr(StringToText(Band))
                                                                        If Not IsCheckedBox(chkshowbyDept) Then
                                                                            RowKey = StaffCode & CStr(LookupString(1038350)) & CStr(StringToText(Band))
                                                                        End If

                                                                        ' Same band and staff already seen today: hours
                                                                        ' accumulate and the count follows the PrevShift
                                                                        ' rule.
                                                                        If DaySplits.ContainsKey(RowKey) Then
                                                                            Splits = DaySplits(RowKey)
                                                                            Splits(0) += Hrs
                                                                            Splits(1) += If(Not PrevShift, 1, 0)
                                                                            DaySplits(RowKey) = Splits
                                                                        Else
                                                                            NewSplits = New Single(2) {}
                                                                            NewSplits(0) = Hrs
                                                                            NewSplits(1) = 1
                                                                            DaySplits.Add(RowKey, NewSplits)
                                                                        End If

                                                                        ' Each chunk is also added under a second, fixed
                                                                        ' band label. This gives one all-hours tally per
                                                                        ' staff (and department) per day beside the per-band
                                                                        ' ones, under the same counting rule.
                                                                        Band = CStr(LookupString(1038358))
                                                                        RowKey = StaffCode & StringResources2.StringTable.GetMessageText(33444) & CurShift.Splits(SplitIdx).Department & StringResources2.StringTable.GetMessageText(33444) & CStr(StringToText(Band))
                                                                        If Not IsCheckedBox(GetShowByDeptCheck(Me)) Then
                                                                            RowKey = StaffCode & CStr(LookupString(1038350)) & CStr(StringToText(Band))
                                                                        End If

                                                                        If Not DaySplits.ContainsKey(RowKey) Then
                                                                            TotSplits = New Single(2) {}
                                                                            TotSplits(0) = Hrs
                                                                            TotSplits(1) = 1
                                                                            DaySplits.Add(RowKey, TotSplits)
                                                                        Else
                                                                            BandSplits = DaySplits(RowKey)
                                                                            BandSplits(0) += Hrs
                                                                            BandSplits(1) += If(Not PrevShift, 1, 0)
                                                                            DaySplits(RowKey) = BandSplits
                                                                        End If

                                                                        ' Set after the first chunk, so later chunks of this
                                                                        ' shift, in any split, do not raise counts on keys
                                                                        ' that already exist.
                                                                        PrevShift = True
                                                                    Loop
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next SplitIdx

                                                ' Cleared so the next shift starts with no reference
                                                ' left from this one.
                                                CurShift = Nothing
                                            End If
                                        Next ShiftIdx

                                        ' One row per key for the day. The staff code from the key
                                        ' supplies the name, pay group and base hourly rate from
                                        ' the site's staff records. TheDate and PubHol still refer
                                        ' to the day being processed.
                                        For KeyIdx = 0 To DaySplits.Count - 1
                                            FullRowKey = DaySplits.Keys(KeyIdx)
                                            RowStaff = FullRowKey.Split("~"c)(0)
                                            RowDept = FullRowKey.Split("~"c)(1)
                                            RowBand = FullRowKey.Split("~"c)(2)
                                            RowHours = DaySplits(FullRowKey)(0)
                                            RowShifts = DaySplits(FullRowKey)(1)
                                            StaffName = Sites.FullStaffName(RowStaff, False, Sheet.Staff)
                                            PayGroup = Sites.StaffRecord(RowStaff).PayGroup
                                            Rate = Sites.StaffRecord(RowStaff).BaseHourlyRate

                                            AddRow(SiteCode, TheDate, RowDept, RowBand, RowHours, RowShifts, PubHol, RowStaff, StaffName, HourBands, PayGroup, Rate)
                                        Next KeyIdx
                                    End If
                                End If
                            Next DayIdx
                        Next
                    End If

                    ' Unlocks the form after each site.
                    CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)
                Next SiteIdx

                _comodLockForm.ForceReEnableControls(Nothing)

            Catch ex As Exception
                ' On failure the form is unlocked and the saved objects are restored before
                ' rethrowing. A bare Throw keeps the original exception and stack trace.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)
                _comodFiles.GarviDex = lSet
                _comodFiles.Access = lAcc
                Throw
            End Try

            ' Every row's site code came from a selected site, and SiteNames holds an entry for
            ' each selected site.
            For Each aRow As Object In HoursDataTable.Rows
                aRow(LookupString(1038380)) = SiteNames(CStr(aRow(LookupString(43298))))
            Next

            ' The sort expression is built from fixed pieces, with an extra piece inserted when
            ' the split-department box is ticked.
            SortOrder = CStr(LookupString(1037816))
            If IsCheckedBox(GetShowSplitDeptCheck(Me)) Then
                SortOrder = SortOrder & LookupString(65396)
            End If
            SortOrder = SortOrder & LookupString(1038402)

            ColNames = CStr(LookupString(1037944)).Split(","c).ToList

            ' An empty filter returns all rows in sort order. CopyToDataTable throws on an empty
            ' sequence, so with no rows the unsorted empty table is kept.
            SortList = HoursDataTable.Select("", SortOrder)
            If SortList.Length > 0 Then
                HoursDataTable = SortList.CopyToDataTable
            End If

            ShrinkToFit = False

            ColumnsToRepeatOnOverflow = 4

            ' Site and staff columns each group rows and start a new page. A department group
            ' column sits between them only in the department view.
            Dim SiteCol As clGRidActions.ClColumnProperties = GridActions.addColumn(StringResources2.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            SiteCol.PageBreak = True
            SiteCol.GroupBy = True

            If IsCheckedBox(GetShowByDeptCheck(Me)) Then
                Dim DeptCol As clGRidActions.ClColumnProperties = GridActions.addColumn(CStr(LookupString(44968)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                DeptCol.PageBreak = False
                DeptCol.GroupBy = True
            End If

            Dim StaffCol As clGRidActions.ClColumnProperties = GridActions.addColumn(StringResources2.StringTable.GetMessageText(272256), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            StaffCol.PageBreak = True
            StaffCol.GroupBy = True

            ' Date column with its own format, ahead of the per-name numeric columns.
            GridActions.addColumn(StringResources2.StringTable.GetMessageText(1038002), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringResources2.StringTable.GetMessageText(245938)

            ' Each name in the comma-separated list gets three numeric columns, the bare name and
            ' two suffixed variants, all with the same number format.
            For i = 0 To ColNames.Count - 1
                GridActions.addColumn(ColNames(i), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = LookupString(17134)
                GridActions.addColumn(ColNames(i) & StringResources2.StringTable.GetMessageText(1038058), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringResources2.StringTable.GetMessageText(17134)
                GridActions.addColumn(ColNames(i) & LookupString(1038074), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringResources2.StringTable.GetMessageText(17134)
            Next

            ' Fixed trailing numeric columns after the per-name ones.
            GridActions.addColumn(CStr(LookupString(158660)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = LookupString(17134)
            GridActions.addColumn(CStr(LookupString(1038096)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringResources2.StringTable.GetMessageText(17134)
            GridActions.addColumn(StringResources2.StringTable.GetMessageText(1038124), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = CStr(LookupString(17134))
            GridActions.addColumn(CStr(LookupString(1038158)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = CStr(LookupString(17134))
            GridActions.addColumn(CStr(LookupString(1038176)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringResources2.StringTable.GetMessageText(17134)
            GridActions.addColumn(StringResources2.StringTable.GetMessageText(1038206), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = CStr(LookupString(17134))
            ' Marked private; the first is the same column the site-name loop reads the site code
            ' from.
            GridActions.addColumn(CStr(LookupString(43298)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            GridActions.addColumn(CStr(LookupString(67442)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

            ' Grand total and groups are enabled only after every column exists, and the filter
            ' row returns here.
            GridActions.ShowGrandTotal = True
            SetShowGroups(GetReportGroup(Me), True)
            SetFilterRow(_ReportGroup, True)

            ' Refreshes the report title now that the table and its caption are final.
            TitleValuesChanged(Nothing, Nothing)

            CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)

            ' Writes back the objects saved at the start, as the Catch block does on failure.
            _comodFiles.GarviDex = lSet
            _comodFiles.Access = lAcc

            Return HoursDataTable
        End Function
    End Class
End Class
End Namespace
