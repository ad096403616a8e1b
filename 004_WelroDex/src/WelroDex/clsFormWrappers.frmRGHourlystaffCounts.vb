' Builds a report table of staff hours, or staff counts, per hour of each day for the selected
' sites and date range, and then lays out the report grid around it. GetData walks each selected
' site's rosters day by day and shift split by shift, cuts each split into clock-hour pieces, and
' totals them per day under a department-and-hour key before adding rows. It then sorts the rows,
' fills side totals, and adds a column per day plus weekly subtotal columns. Copies of the shared
' GarviDex and Access settings are taken first and put back both on success and on failure.
Imports C1.Win.C1Report
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clsFormWrappers
    Partial Public Class frmRGHourlystaffCounts
        Inherits frmRGRosteredHours


#Region "Sub Class GetData() As DataTable"

        ''' <summary>
        ''' Overrides the base report's data step. It returns HoursDataTable after filling it and
        ''' configuring the grid columns, so the columns it adds must match the names AddRow and the
        ''' side-total map write into.
        ''' </summary>
        Public Overrides Function GetData() As DataTable
            Dim tUtils As New Utils()

            ' The table is first made with the default heading, and is made again below only when
            ' a period is ticked in the period selector.
            MakeDataTable(CStr(LoadResourceString(52312)))
            _ReportGroup.RemoveFilterRow()
            _ReportGroup.AllowSorting = True
            ReportGrid.AllowFiltering = False
            ShowTotalsAtTop = True

            Dim userNme As String = Cloud.Session.modSession.Username
            ' These copies are assigned back to _comodFiles.GarviDex and _comodFiles.Access at the
            ' end and in the Catch block. Whatever the per-site loading does to the shared
            ' settings is therefore undone once the report is built.
            Dim CloneGarviDex As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
            Dim CloneAccess As clAccess = CType(_comodMain.Clone(_comodFiles.Access), clAccess)

            Dim tDate As Date = SRPeriodSel.dtpStart.Value
            ' Only the date part is kept, so a roster day at midnight on the end date still passes
            ' the inclusive range test below.
            Dim SelStart As Date = tDate.Date
            tDate = SRPeriodSel.dtpEnd.Value
            Dim SelEnd As Date = tDate.Date

            ' Rosters are passed through AdjustForDummysites_FromCentralised either when subsite
            ' reporting is both ticked and enabled in settings, or when this location is the
            ' payroll bureau of a centralised setup.
            Dim AdjustRosters As Boolean = SRSites.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
            If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                AdjustRosters = True
            End If

            LoadLeaveRolesForSites()

            Dim siteKey As String
            Dim StaffCounts As Boolean
            Dim ComSiteFiles As clsSiteFiles
            Dim RosterList As List(Of Roster)
            Dim FirstRosterDay As Date
            Dim DayDate As Date
            Dim HourTotals As SortedList(Of String, Single)
            Dim RosterDay As Roster.Day
            Dim IncludeShift As Boolean
            Dim RosterShift As Roster.Shift
            Dim CurrentShift As Roster.Shift
            Dim HourStart As Date
            Dim HourEnd As Date
            Dim SplitEnd As Date
            Dim SplitDone As Boolean
            Dim HourNo As Integer
            Dim HourValue As Single
            Dim HourKey As String
            Dim tKey As String
            Dim tDept As String
            Dim tHour As String
            Dim tValue As Single

            Try
                Dim PeriodEnding As String = CStr(LoadResourceString(52312))
                If SRPeriodSel.chkPeriod.CheckedItems.Count > 0 Then
                    ' Uses only the first ticked period. Its text is split on a resource
                    ' separator, the second part is trimmed and parsed as a date, and it is
                    ' reformatted to become the table heading.
                    PeriodEnding = Format(CDate(Trim(Split(CStr(SRPeriodSel.chkPeriod.CheckedItems(0)), LoadResourceString(530622))(1))), LoadResourceString(52292))
                    MakeDataTable(PeriodEnding)
                End If

                Dim SiteStaff As New SortedList(Of String, String)
                StaffCounts = rdStaffCounts.Checked

                ' SRSites(False) is used both as the loop bound and as the progress total. Each
                ' index is mapped to a site key through the keys of SelectedSitesList(True).
                For iSite As Integer = 0 To SRSites(False) - 1
                    siteKey = SRSites.SelectedSitesList(True).Keys(iSite)
                    ShowProgress(iSite + 1, SRSites(False), Global.StringTable.StringTable.GetMessageText(551822))

                    ComSiteFiles = Global.CompilerShims.RosterHelpers.GetSiteFiles(Me, siteKey, CloneGarviDex, CloneAccess)

                    ' A site whose account does not load adds no rows, but it is still unlocked at
                    ' the end of the iteration.
                    If Global.CompilerShims.RosterHelpers.TryLoadAccount(siteKey) Then
                        RosterList = ComSiteFiles.Site_ListOfRosters(Me, SelStart, SelEnd)

                        If AdjustRosters Then
                            For RosterCount As Integer = 0 To RosterList.Count - 1
                                RosterList(RosterCount) = ComSiteFiles.AdjustForDummysites_FromCentralised(RosterList(RosterCount))
                            Next
                        End If

                        For Each tRoster As Roster In RosterList
                            FirstRosterDay = tRoster.StartDate
                            For iDay As Integer = 0 To tRoster.Days.Count - 1
                                DayDate = FirstRosterDay.AddDays(iDay)
                                ' The totals are reset for every roster day, so each AddRow call
                                ' below carries one day's figures only. Two rosters covering the
                                ' same date would give separate rows.
                                HourTotals = New SortedList(Of String, Single)

                                ' Rosters can reach outside the selected window, and their days
                                ' outside it are skipped.
                                If DayDate >= SelStart And DayDate <= SelEnd Then
                                    RosterDay = tRoster.Days(DayDate)
                                    IncludeShift = True

                                    For iShift As Integer = 0 To RosterDay.Shifts.Count - 1
                                        RosterShift = RosterDay.Shifts(iShift)
                                        If IncludeShift Then
                                            CurrentShift = RosterShift
                                            Dim tStaffCode = RosterShift.StaffCode

                                            For iSplit As Integer = 0 To CurrentShift.Splits.Count - 1
                                                ' Splits whose role appears in StaffListsByName for
                                                ' this site are left out of both the hours and the
                                                ' counts.
                                                If Not StaffListsByName(siteKey).Contains(CurrentShift.Splits(iSplit).Role) Then
                                                    HourStart = CurrentShift.Splits(iSplit).StartTime
                                                    SplitEnd = CurrentShift.Splits(iSplit).EndTime
                                                    SplitDone = False

                                                    ' Walks the split one clock hour at a time. The exit
                                                    ' test follows the first pass, so even a split whose
                                                    ' end is not after its start adds one entry.
                                                    Do Until SplitDone
                                                        tDate = HourStart.Date
                                                        ' The end of the current clock hour is built from
                                                        ' the date plus the hour plus one. A piece starting
                                                        ' at 23:xx therefore ends at midnight of the next
                                                        ' day.
                                                        HourEnd = tDate.AddHours(HourStart.Hour + 1)
                                                        If HourEnd > SplitEnd Then
                                                            HourEnd = SplitEnd
                                                        End If
                                                        HourNo = HourStart.Hour
                                                        ' In hours mode a split from 08:30 to 10:15 gives
                                                        ' hour 8 = 0.5, hour 9 = 1.0 and hour 10 = 0.25,
                                                        ' measured in whole minutes.
                                                        HourValue = CSng(DateDiff(DateInterval.Minute, HourStart, HourEnd) / 60)

                                                        ' In counts mode each clock hour the split touches
                                                        ' counts 1 whatever the overlap, so the same 08:30
                                                        ' to 10:15 split gives 1 each for hours 8, 9 and 10.
                                                        ' The next start is moved to the full hour boundary.
                                                        If StaffCounts Then
                                                            HourValue = 1.0F
                                                            tDate = HourStart.Date
                                                            HourEnd = tDate.AddHours(HourStart.Hour + 1)
                                                        End If

                                                        HourStart = HourEnd
                                                        SplitDone = HourStart >= SplitEnd

                                                        HourKey = CurrentShift.Splits(iSplit).Department & CStr(LoadResourceString(33444)) & HourNo.ToString()
                                                        If Not chkshowbyDept.Checked Then
                                                            ' Without the by-department option the key has
                                                            ' nothing before the separator, so all departments
                                                            ' add into one total per hour.
                                                            HourKey = LoadResourceString(33444) & HourNo.ToString()
                                                        End If

                                                        If HourTotals.ContainsKey(HourKey) Then
                                                            HourTotals(HourKey) += HourValue
                                                        Else
                                                            HourTotals.Add(HourKey, HourValue)
                                                        End If
                                                    Loop
                                                End If
                                            Next

                                            CurrentShift = Nothing
                                        End If
                                    Next

                                    For iKey As Integer = 0 To HourTotals.Count - 1
                                        tKey = HourTotals.Keys(iKey)
                                        ' The part before the first '~' is taken as the department
                                        ' (empty when not grouping by department) and the part
                                        ' after it as the hour. This relies on the separator used
                                        ' when building the key.
                                        tDept = CStr(tKey.Split(New Char() {"~"c})(0))
                                        tHour = tKey.Split(New Char() {"~"c})(1)
                                        tValue = HourTotals(tKey)
                                        AddRow(siteKey, DayDate, tDept, tHour, tValue)
                                    Next
                                End If
                            Next
                        Next
                    End If

                    Global.CompilerShims.RosterHelpers.UnlockForm(Nothing, userNme, True, False)
                Next

                _comodLockForm.ForceReEnableControls(Nothing)

            Catch ex As Exception
                ' On any failure the form is unlocked and the shared settings are restored before
                ' the original exception is rethrown unchanged.
                Global.CompilerShims.RosterHelpers.UnlockForm(Nothing, userNme, True, False)
                _comodFiles.GarviDex = CloneGarviDex
                _comodFiles.Access = CloneAccess
                Throw
            End Try

            Dim tSortOrder As String = Global.StringTable.StringTable.GetMessageText(1037816)
            If chkShowSplitDept.Checked Then
                ' With split departments shown, an extra sort key is placed between the two fixed
                ' parts of the sort order.
                tSortOrder = tSortOrder & LoadResourceString(65396)
            End If
            tSortOrder = tSortOrder & Global.StringTable.StringTable.GetMessageText(1037842)

            Dim Result() As DataRow = HoursDataTable.Select("", tSortOrder)
            ' CopyToDataTable throws when it has no rows, so an empty result keeps the unsorted,
            ' empty table.
            If Result.Length > 0 Then
                HoursDataTable = Result.CopyToDataTable
            End If

            Dim SideTotal As Single
            For Each drRow As Object In HoursDataTable.Rows
                ' Each key of DataTableColumnHeadingsForSideTotals names a total column that
                ' receives the sum of its listed columns, with DBNull treated as 0. For example,
                ' values of 2, DBNull and 1.5 give 3.5.
                For Each iSemName As String In DataTableColumnHeadingsForSideTotals.Keys
                    SideTotal = 0.0F
                    For Each iColName As String In DataTableColumnHeadingsForSideTotals(iSemName)
                        SideTotal = CSng(SideTotal + If(Not IsDBNull(drRow(iColName)), drRow(iColName), 0))
                    Next
                    drRow(iSemName) = SideTotal
                Next
            Next

            ShrinkToFit = False
            ' The first four grid columns repeat on each page when the day columns overflow the
            ' page width.
            ColumnsToRepeatOnOverflow = 4

            Dim SiteCol As clGRidActions.ClColumnProperties = GridActions.addColumn(CStr(LoadResourceString(319492)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            SiteCol.PageBreak = True
            SiteCol.GroupBy = True

            If chkshowbyDept.Checked Then
                Dim DeptCol As clGRidActions.ClColumnProperties = GridActions.addColumn(CStr(LoadResourceString(44968)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                DeptCol.PageBreak = False
                DeptCol.GroupBy = True
            End If

            Dim HourCol As clGRidActions.ClColumnProperties = GridActions.addColumn(CStr(LoadResourceString(429556)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            HourCol.PageBreak = False
            HourCol.GroupBy = False

            ' Hidden column whose value is used below as the key into PageIndexes to set the site
            ' column's page number.
            GridActions.addColumn(CStr(LoadResourceString(43298)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

            Dim SubTotalNo As Integer = 1
            Dim SubTotalAdded As Boolean = False
            Dim ColWidth As Integer = 70

            tDate = SRPeriodSel.dtpStart.Value
            Dim FirstDay As Date = tDate.Date
            tDate = SRPeriodSel.dtpEnd.Value
            ' Inclusive count minus one: a range from the 1st to the 14th gives 13, so the loop
            ' adds 14 day columns.
            Dim tDays As Long = DateDiff(DateInterval.Day, FirstDay, tDate.Date)

            Dim tJobReq As clGRidActions.ClColumnProperties
            Dim ColName As String
            Dim SubTotalName As String

            For iCol As Long = 0 To tDays
                SubTotalAdded = False
                tDate = SRPeriodSel.dtpStart.Value
                tDate = tDate.Date
                tDate = tDate.AddDays(iCol)
                ColName = tDate.ToString(CStr(LoadResourceString(69968)))

                tJobReq = GridActions.addColumn(ColName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                tJobReq.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                tJobReq.ColumnFormat = CStr(LoadResourceString(496520))
                tJobReq.WordWrap = True
                tJobReq.WordWrapColWidth = ColWidth
                tJobReq.Visible = True
                tJobReq.AllowDraggingForColumn = False

                ' In times mode the numeric day column stays in the grid but is hidden. A text
                ' column named after it is added beside it at 1.5 times the width, which is 105.
                If rdTimes.Checked Then
                    tJobReq.Visible = False
                    Dim TimesCol As clGRidActions.ClColumnProperties = GridActions.addColumn(CStr(ColName & LoadResourceString(578030)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    TimesCol.WordWrap = True
                    TimesCol.WordWrapColWidth = CInt(ColWidth * 1.5)
                    TimesCol.AllowDraggingForColumn = False
                End If

                tJobReq = Nothing

                ' A subtotal follows every seventh day (iCol 0 to 6, 7 to 13, and so on). For 14
                ' days, subtotals come after iCol 6 and 13, so no closing one is added below.
                If (iCol + 1) Mod 7 = 0 Then
                    SubTotalName = CStr(LoadResourceString(246926) & SubTotalNo.ToString() & Global.StringTable.StringTable.GetMessageText(257816))
                    SubTotalNo += 1
                    SubTotalAdded = True

                    Dim SubTotalCol As clGRidActions.ClColumnProperties = GridActions.addColumn(SubTotalName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    SubTotalCol.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                    SubTotalCol.ColumnFormat = CStr(LoadResourceString(496520))
                    SubTotalCol.WordWrap = True
                    SubTotalCol.WordWrapColWidth = ColWidth
                    SubTotalCol.AllowDraggingForColumn = False
                End If
            Next

            ' SubTotalAdded is reset for each day, so it only shows whether the last day closed a
            ' week. For 10 days, subtotal 1 follows day 7 and this adds subtotal 2 for days 8 to
            ' 10.
            If Not SubTotalAdded Then
                SubTotalName = CStr(LoadResourceString(246926)) & SubTotalNo.ToString() & Global.StringTable.StringTable.GetMessageText(257816)

                Dim LastTotalCol As clGRidActions.ClColumnProperties = GridActions.addColumn(SubTotalName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                LastTotalCol.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                LastTotalCol.ColumnFormat = CStr(LoadResourceString(496520))
                LastTotalCol.WordWrap = True
                LastTotalCol.WordWrapColWidth = ColWidth
            End If

            Dim FirstHourCol As Integer
            Dim LastHourCol As Integer
            For Each drNurse As Object In HoursDataTable.Rows
                ' The site column's value is replaced by the page number that PageIndexes holds
                ' for this row's hidden key.
                drNurse(LoadResourceString(319492)) = Global.CompilerShims.RosterHelpers.PageIndexes(CStr(drNurse(LoadResourceString(43298)))).PageNumber

                FirstHourCol = HoursDataTable.Columns.IndexOf(CStr(LoadResourceString(429556))) + 1
                ' The cleared range lies strictly between the hour column and the column named by
                ' resource 528106. Zero values in it are blanked to DBNull so empty hours print as
                ' blank rather than as 0.
                LastHourCol = HoursDataTable.Columns.IndexOf(CStr(LoadResourceString(528106))) - 1
                For iCol As Integer = FirstHourCol To LastHourCol
                    If Not IsDBNull(drNurse(iCol)) AndAlso drNurse(iCol) = 0 Then
                        drNurse(iCol) = DBNull.Value
                    End If
                Next
            Next

            GridActions.ShowGrandTotal = True
            _ReportGroup.ShowGroups = True
            _ReportGroup.FilterRow = True

            ' Titles are refreshed only after the heading and the columns are final.
            TitleValuesChanged(Nothing, Nothing)

            ' Unlocks once more after the layout, then puts back the settings copied at the start
            ' so later reports see the pre-report values.
            Global.CompilerShims.RosterHelpers.UnlockForm(Nothing, userNme, True, False)

            _comodFiles.GarviDex = CloneGarviDex
            _comodFiles.Access = CloneAccess

            Return HoursDataTable
        End Function

#End Region


    End Class
End Class
End Namespace
