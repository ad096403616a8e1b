' Builds a table of wage cost per clock hour for each selected site and day, then sets up the grid
' columns that show it. GetData reads each site's timesheets for the chosen period. It spreads the
' wage of every split that is not on a leave role across the clock hours the split covers, and
' adds one row per site, day and hour key through AddRow. After the site loop it re-sorts
' HoursDataTable, fills the side-total columns, adds the grouping, daily and weekly total columns,
' and blanks zero cells. Copies of the shared settings and access objects are taken first and
' written back to _comodFiles both at the end and in the catch block.
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGHourlyStaffCosts
        Inherits frmRGRosteredHours

        ''' <summary>
        ''' Returns HoursDataTable. Rows reach it only through AddRow inside the site loop, and the
        ''' sorting, side totals, page indexes and zero blanking are all applied afterwards to that
        ''' same table.
        ''' </summary>
        Public Overrides Function GetData() As DataTable

            Dim SiteCode As String
            Dim UserName As String
            Dim ls As clGarviDexSettings
            Dim AccessCopy As clAccess

            Dim PeriodStart As Date
            Dim PeriodEnd As Date

            Dim PayRoll As Boolean

            Dim Criteria As String

            Dim FoundRows As DataRow()

            Dim WeekTotalAdded As Boolean
            Dim ColumnWidth As Integer
            Dim SiteCount As Integer
            Dim SiteFiles As clsSiteFiles
            Dim Award As CustomisedAward
            Dim TimeSheets As List(Of Timesheet)
            Dim TimeSheetStart As Date
            Dim LastDayIndex As Integer
            Dim ThisDay As Date
            Dim HourTotals As SortedList(Of String, Single)
            Dim TimeSheetDay As Timesheet.Day
            Dim LastShiftIndex As Integer
            Dim CurrentShift As Timesheet.Shift
            Dim LastSplitIndex As Integer
            Dim SplitStart As Date
            Dim SplitEnd As Date
            Dim SplitMinutes As Single
            Dim WagePerMinute As Single
            Dim SplitDone As Boolean
            Dim HourOfDay As Integer
            Dim HourWage As Single
            Dim HourKey As String
            Dim LastKeyIndex As Integer
            Dim KeyText As String
            Dim Department As String
            Dim HourText As String
            Dim Wage As Single
            Dim AccumBucketForTotalForStaffNCategory As Single
            Dim WeekNumber As Long
            Dim DateHeading As String
            Dim c1 As clGRidActions.ClColumnProperties
            Dim WeekTotalHeading As String
            Dim FirstBlankColumn As Integer
            Dim LastBlankColumn As Integer
            Dim IncludeShifts As Boolean
            Dim SplitWage As Single
            Dim ShiftAward As CustomisedAward
            Dim HourEnd As Date
            Dim WeekTotalNumber As Integer
            Dim WeekEndsOn As String
            Dim StaffKey As String

            Dim u As New Utils

            ' The table is first built under a default week-ending heading. It is rebuilt further
            ' down when a period is ticked, so the heading follows the ticked period's date.
            MakeDataTable(StringTable.StringTable.GetMessageText(52312))

            _ReportGroup.RemoveFilterRow()
            _ReportGroup.AllowSorting = True

            ReportGrid.AllowFiltering = False

            ShowTotalsAtTop = True

            UserName = WelroDex.Cloud.Session.modSession.Username
            ' Both copies are taken before the site loop. The values in _comodFiles can then be
            ' put back at the end of the method, or in the catch block before rethrowing, whatever
            ' the per-site loading does to them.
            ls = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
            AccessCopy = CType(CloneAccessSettings(_comodFiles.Access), clAccess)
            PeriodStart = SRPeriodSel.dtpStart.Value.Date
            PeriodEnd = SRPeriodSel.dtpEnd.Value.Date
            ' Payroll adjustment applies when sub-sites are reported separately and the setting
            ' allows it. The next block also turns it on whenever this location is the central
            ' payroll bureau, whatever the checkbox says.
            PayRoll = SRSites.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty

            If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then
                    PayRoll = True
                End If
            End If

            ' Fills LeaveRolesByKey, which the split loop indexes by site code to leave out splits
            ' on leave roles.
            LoadLeaveRolesForSites()

            Try
                WeekEndsOn = CStr(LookupText(52312))

                If SRPeriodSel.chkPeriod.CheckedItems.Count > 0 Then
                    ' Takes the first ticked period and splits its text on a separator. It parses
                    ' the second part as a date and reformats it. A ticked item without a second
                    ' part throws here, and the catch block rethrows after restoring the settings.
                    WeekEndsOn = Format(CDate(Split(CStr(SRPeriodSel.chkPeriod.CheckedItems(0)), CStr(LookupText(530622)))(1).Trim()), CStr(LookupText(52292)))
                    MakeDataTable(WeekEndsOn)
                End If

                ' SRSites(False) serves as the site count both here and as the progress total. The
                ' loop therefore visits indices 0 to count minus one of SelectedSitesList(True).
                SiteCount = SRSites(False) - 1

                For SiteIndex As Integer = 0 To SiteCount

                    SiteCode = SRSites.SelectedSitesList(True).Keys(SiteIndex)
                    ShowProgress(SiteIndex + 1, SRSites(False), CStr(LookupText(551822)))

                    ' Site files and the award are loaded before the site code is checked. Only
                    ' the timesheet work below depends on ValidateString.
                    SiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, SiteCode, ls, AccessCopy)
                    Award = CType(GetCustomisedAward(SiteFiles, Me), CustomisedAward)

                    If ValidateString(SiteCode) Then

                        TimeSheets = SiteFiles.Site_ListOfTimeSheets(Me, PeriodStart, PeriodEnd, False, False, True)

                        ' Each timesheet is replaced in the list by its adjusted version, so the
                        ' loop below only ever sees adjusted sheets.
                        If PayRoll Then
                            For TimeSheetIndex As Integer = 0 To TimeSheets.Count - 1
                                TimeSheets(TimeSheetIndex) = CType(AdjustForDummySites(SiteFiles, TimeSheets(TimeSheetIndex)), Timesheet)
                            Next
                        End If

                        For Each ts As Timesheet In TimeSheets

                            ' The award used to price splits is chosen per timesheet, starting
                            ' from the site's award.
                            ShiftAward = CType(UseCustomisedAward(ts, Award), CustomisedAward)
                            TimeSheetStart = ts.StartDate
                            LastDayIndex = ts.Days.Count - 1

                            For DayIndex As Integer = 0 To LastDayIndex

                                ' Days are addressed by their offset from the sheet's start date,
                                ' and days outside the period are skipped. A sheet that straddles
                                ' a period boundary therefore adds only its in-period days.
                                ThisDay = TimeSheetStart.AddDays(DayIndex)
                                ' A fresh list for each day keeps the hour totals of different
                                ' days apart. They are turned into rows once all shifts of the day
                                ' are done.
                                HourTotals = New SortedList(Of String, Single)

                                If ThisDay >= PeriodStart And ThisDay <= PeriodEnd Then

                                    TimeSheetDay = CType(GetDayByDate(ts.Days, ThisDay), Timesheet.Day)
                                    IncludeShifts = True
                                    LastShiftIndex = TimeSheetDay.Shifts.Count - 1

                                    For ShiftIndex As Integer = 0 To LastShiftIndex

                                        CurrentShift = TimeSheetDay.Shifts(ShiftIndex)

                                        If IncludeShifts Then
                                            With CurrentShift
                                                LastSplitIndex = .Splits.Count - 1

                                                For SplitIndex As Integer = 0 To LastSplitIndex

                                                    ' Splits whose role is a leave role for this site
                                                    ' add no cost.
                                                    If Not LeaveRolesByKey(SiteCode).Contains(.Splits(SplitIndex).Role) Then

                                                        SplitStart = .Splits(SplitIndex).StartTime
                                                        SplitEnd = .Splits(SplitIndex).EndTime
                                                        SplitWage = WelroDex.TimesheetUtilsv2_0._Split.modAPISplit.TotalWage(.Splits(SplitIndex), True, ts.PayGroups.Columns, ShiftAward)
                                                        SplitMinutes = DateDiff(DateInterval.Minute, SplitStart, SplitEnd)

                                                        ' Handles a split with no measurable length. When
                                                        ' start equals end and the split still carries wage,
                                                        ' it is placed at 9:00 for 7.6 hours, which is 456
                                                        ' minutes, so the wage is spread from 9:00 to 16:36.
                                                        ' A zero wage, or a gap under one minute, leaves
                                                        ' SplitMinutes at 0.
                                                        If SplitMinutes = 0 Then
                                                            If SplitStart = SplitEnd Then
                                                                If SplitWage <> 0 Then
                                                                    SplitStart = New Date(SplitStart.Year, SplitStart.Month, SplitStart.Day, 9, 0, 0)
                                                                    SplitEnd = SplitStart.AddHours(7.6)
                                                                End If
                                                            End If
                                                            SplitMinutes = DateDiff(DateInterval.Minute, SplitStart, SplitEnd)
                                                        End If

                                                        ' When SplitMinutes is 0, this Single division gives
                                                        ' a non-finite value rather than an exception. The
                                                        ' guard on the next block keeps that value from ever
                                                        ' being used.
                                                        WagePerMinute = SplitWage / SplitMinutes
                                                        SplitDone = False

                                                        If SplitMinutes <> 0 Then
                                                            ' Walks the split one clock hour at a time. Example:
                                                            ' 8:30 to 10:15 with a wage of 105 is 105 minutes at
                                                            ' 1 per minute. Hour 8 gets 30, hour 9 gets 60 and
                                                            ' hour 10 gets 15, which add back to 105.
                                                            Do Until SplitDone

                                                                ' Marks the end of the current clock hour, capped at
                                                                ' the split's end so the last piece can be partial.
                                                                HourEnd = SplitStart.Date.AddHours(SplitStart.Hour + 1)
                                                                If HourEnd > SplitEnd Then
                                                                    HourEnd = SplitEnd
                                                                End If

                                                                HourOfDay = SplitStart.Hour
                                                                ' Dividing by 60 and then multiplying by 60 leaves
                                                                ' the piece's minutes times the per-minute rate,
                                                                ' passed through Single.
                                                                HourWage = CSng(DateDiff(DateInterval.Minute, SplitStart, HourEnd) / 60) * 60 * WagePerMinute
                                                                SplitStart = HourEnd
                                                                ' While the start is before the end, HourEnd is
                                                                ' always later than SplitStart, so every pass moves
                                                                ' forward. The loop stops once the piece reaches
                                                                ' SplitEnd, and a split whose end precedes its start
                                                                ' stops after one piece.
                                                                SplitDone = SplitStart >= SplitEnd

                                                                ' With department grouping on, the key holds the
                                                                ' department, a separator and the hour. Otherwise it
                                                                ' holds only the separator and the hour, so all
                                                                ' departments share one bucket per hour.
                                                                HourKey = .Splits(SplitIndex).Department & LookupText(33444) & HourOfDay.ToString()
                                                                If Not chkshowbyDept.Checked Then
                                                                    HourKey = LookupText(33444) & HourOfDay.ToString()
                                                                End If

                                                                ' Repeated keys, from several shifts or splits on
                                                                ' the same day, are summed into one bucket.
                                                                If HourTotals.ContainsKey(HourKey) Then
                                                                    HourTotals(HourKey) += HourWage
                                                                Else
                                                                    HourTotals.Add(HourKey, HourWage)
                                                                End If

                                                            Loop
                                                        End If

                                                    End If

                                                Next
                                            End With
                                        End If

                                    Next

                                    ' SortedList orders its keys as strings, so hour 10 comes
                                    ' before hour 9 here. The final row order is set by the sort
                                    ' after the site loop.
                                    LastKeyIndex = HourTotals.Count - 1

                                    For KeyIndex As Integer = 0 To LastKeyIndex
                                        KeyText = HourTotals.Keys(KeyIndex)
                                        ' Each key is split in two: the first part goes to AddRow
                                        ' as the department and the second as the hour.
                                        Department = KeyText.Split(New Char() {"~"c})(0)
                                        HourText = KeyText.Split(New Char() {"~"c})(1)
                                        Wage = HourTotals(KeyText)
                                        AddRow(SiteCode, ThisDay, Department, HourText, Wage)
                                    Next

                                End If

                            Next

                        Next

                    End If

                    ' The form is unlocked once per site inside the loop, again in the catch
                    ' block, and once more after the layout.
                    CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)

                Next

                ' Reached only when every site finished without an exception.
                _comodLockForm.ForceReEnableControls(Nothing)

            Catch ex As Exception
                CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)
                _comodFiles.GarviDex = ls
                _comodFiles.Access = AccessCopy
                ' Rethrowing keeps the original exception, after the shared settings have been
                ' restored.
                Throw
            End Try

            Criteria = CStr(LookupText(1037816))

            If chkShowSplitDept.Checked Then
                Criteria = Criteria & StringTable.StringTable.GetMessageText(65396)
            End If

            Criteria = Criteria & LookupText(1037842)

            ' An empty filter selects every row, ordered by Criteria.
            FoundRows = HoursDataTable.Select("", Criteria)

            ' CopyToDataTable throws on an empty set of rows, so the table is replaced only when
            ' the select returned rows.
            If FoundRows.Length > 0 Then
                HoursDataTable = FoundRows.CopyToDataTable
            End If

            ' For each row, every side-total column is recomputed as the sum of its listed source
            ' columns, counting DBNull as 0.
            For Each r As Object In HoursDataTable.Rows

                For Each StaffKey In DataTableColumnHeadingsForSideTotals.Keys

                    AccumBucketForTotalForStaffNCategory = 0

                    For Each ColHeading As String In DataTableColumnHeadingsForSideTotals(StaffKey)
                        'get the total for the selected staff/datecategory combination
                        AccumBucketForTotalForStaffNCategory += If(IsDBNull(r(ColHeading)), 0, r(ColHeading))
                    Next

                    ' Assigns rather than adds, so the column holds exactly the sum of its
                    ' sources.
                    r(StaffKey) = AccumBucketForTotalForStaffNCategory

                Next

            Next

            ShrinkToFit = False

            ColumnsToRepeatOnOverflow = 4

            ' This first column receives each row's page index in the loop further down, and it
            ' drives both page breaks and grouping.
            With GridActions.addColumn(CStr(LookupText(319492)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .PageBreak = True
                .GroupBy = True
            End With

            If chkshowbyDept.Checked Then
                With GridActions.addColumn(StringTable.StringTable.GetMessageText(44968), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .PageBreak = False
                    .GroupBy = True
                End With
            End If

            With GridActions.addColumn(StringTable.StringTable.GetMessageText(429556), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .PageBreak = False
                .GroupBy = False
            End With

            ' This column's value is later the key used to look up each row's page index.
            SetColumnIsPrivate(GridActions.addColumn(StringTable.StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)

            WeekTotalNumber = 1
            WeekTotalAdded = False
            ColumnWidth = 70

            'add the dates
            WeekNumber = DateDiff(DateInterval.Day, SRPeriodSel.dtpStart.Value.Date, SRPeriodSel.dtpEnd.Value.Date)

            ' WeekNumber is a difference in days, so the loop bound is inclusive. For example, the
            ' 1st to the 14th gives 13, and so fourteen date columns.
            For WeekCount As Long = 0 To WeekNumber

                ' Reset for each day, so after the loop it shows only whether the last date column
                ' was followed by a week total.
                WeekTotalAdded = False

                DateHeading = SRPeriodSel.dtpStart.Value.Date.AddDays(WeekCount).ToString(CStr(LookupText(69968)))

                c1 = GridActions.addColumn(DateHeading, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                c1.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                c1.ColumnFormat = CStr(LookupText(496520))
                c1.WordWrap = True
                c1.WordWrapColWidth = ColumnWidth
                SetColumnVisible(c1, True)
                c1.AllowDraggingForColumn = False

                ' In times mode the numeric date column stays in the grid but hidden. A companion
                ' text column 1.5 times as wide, 105, is added after it.
                If CType(GetTimesRadio(Me), RadioButton).Checked Then
                    SetColumnVisible(c1, False)
                    With GridActions.addColumn(CStr(DateHeading & LookupText(578030)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                        .WordWrap = True
                        .WordWrapColWidth = CInt(ColumnWidth * 1.5)
                        .AllowDraggingForColumn = False
                    End With
                End If

                c1 = Nothing

                ' A week total follows every seventh day column. For a
                ' 14-day period that is after indices 6 and 13.
                If (WeekCount + 1) Mod 7 = 0 Then
                    WeekTotalHeading = CStr(LookupText(246926) & WeekTotalNumber.ToString() & StringTable.StringTable.GetMessageText(257816))
                    WeekTotalNumber += 1
                    WeekTotalAdded = True
                    With GridActions.addColumn(WeekTotalHeading, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                        .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                        .ColumnFormat = CStr(LookupText(496520))
                        .WordWrap = True
                        .WordWrapColWidth = ColumnWidth
                        .AllowDraggingForColumn = False
                    End With
                End If

            Next

            ' A closing week total is added when the last day column was not followed by one. In
            ' the 10-day case that happens after index 9.
            If Not WeekTotalAdded Then
                WeekTotalHeading = CStr(LookupText(246926) & WeekTotalNumber.ToString() & StringTable.StringTable.GetMessageText(257816))
                With GridActions.addColumn(WeekTotalHeading, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                    .ColumnFormat = CStr(LookupText(496520))
                    .WordWrap = True
                    .WordWrapColWidth = ColumnWidth
                End With
            End If

            For Each r As Object In HoursDataTable.Rows

                ' Sets each row's page index by looking up the private column's value in
                ' PageIndexes.
                r(LookupText(319492)) = CompilerShims.RosterHelpers.PageIndexes(CStr(r(LookupText(43298)))).PageIndex

                ' The range runs strictly between the column named by LookupText(429556) and the
                ' one named by LookupText(528106). Zeros in that range become DBNull so the cells
                ' display empty.
                FirstBlankColumn = HoursDataTable.Columns.IndexOf(CStr(LookupText(429556))) + 1
                LastBlankColumn = HoursDataTable.Columns.IndexOf(CStr(LookupText(528106))) - 1

                For ColumnIndex As Integer = FirstBlankColumn To LastBlankColumn
                    If Not IsDBNull(r(ColumnIndex)) AndAlso r(ColumnIndex) = 0 Then
                        r(ColumnIndex) = DBNull.Value
                    End If
                Next

            Next

            ' The grand total is turned on only after every total column exists.
            GridActions.ShowGrandTotal = True

            _ReportGroup.ShowGroups = True
            SetFilterRow(_ReportGroup, True)

            TitleValuesChanged(Nothing, Nothing)

            CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)

            ' Writes back the copies taken at the start, the same as the catch block does, so the
            ' shared objects end as they began.
            _comodFiles.GarviDex = ls
            _comodFiles.Access = AccessCopy

            Return HoursDataTable

        End Function

    End Class


End Class
End Namespace
