' Builds a staff-by-day hours table across the selected sites by overriding GetData on a
' rostered-hours report form, then lays out the grid columns that show it. For each site it loads
' rosters and timesheets for the chosen period, optionally adjusts them for sub-sites and strips
' leave roles, and adds empty shifts so staff who appear only on timesheets still get rows. Each
' qualifying shift then fills one row per staff and site, with a column per date holding hours
' and, optionally, shift times. The rows are then sorted and side totals summed. Shared settings
' and access are cloned first and restored at the end or on failure.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGRosterHoursRENNEVEL
        Inherits frmRGRosteredHours

        ''' <summary>
        ''' Returns HoursDataTable after filling it site by site. The date keys written into rows
        ''' use the same format as the day column captions added later, so data and columns line up
        ''' by name.
        ''' </summary>
        Public Overrides Function GetData() As DataTable
            Dim strOrg As String
            Dim sitecode As String
            Dim savedAccess As clAccess
            Dim RosterStartDate As Date
            Dim RosterEndDate As Date
            Dim adjustDummySites As Boolean
            Dim sortOrder As String
            Dim sortedRows As DataRow()
            Dim s As Integer
            Dim weekTotalAdded As Boolean
            Dim colWidth As Integer
            Dim siteFiles As clsSiteFiles
            Dim leaveRoles As List(Of String)
            Dim rosters As List(Of Roster)
            Dim timesheets As List(Of Timesheet)
            Dim staffOnTimesheets As SortedList(Of Date, List(Of String))
            Dim currentTimesheet As Timesheet
            Dim workTimesheet As Timesheet
            Dim tsDate As Date
            Dim currentRoster As Roster
            Dim workRoster As Roster
            Dim rosDate As Date
            Dim rosterStart As Date
            Dim dayDate As Date
            Dim rosterDay As Roster.Day
            Dim shift As Roster.Shift
            Dim selShift As Roster.Shift
            Dim StaffCode As String
            Dim strFullName As String
            Dim TotMins As Integer
            Dim tsHours As Single
            Dim strFilter As String
            Dim dtRow As DataRow
            Dim StaffDept As String
            Dim staffItem As StaffListItem
            Dim dateKey As String
            Dim splitMins As Long
            Dim strTimes As String
            Dim strSplits As String
            Dim splitDept As String
            Dim splitNo As Integer
            Dim deptTimes As String
            Dim endTime As String
            Dim sideTotal As Single
            Dim dateCaption As String
            Dim dayCol As clGRidActions.ClColumnProperties
            Dim weekCaption As String
            Dim foundRows As DataRow()
            Dim savedSettings As clGarviDexSettings
            Dim newShift As Roster.Shift
            Dim weekEnding As String

            strOrg = Cloud.Session.modSession.Username
            MakeDataTable(StringTable.StringTable.GetMessageText(52312))
            RemoveFilterRow3(GetReportGroup(Me))
            SetAllowSorting(GetReportGroup(Me), True)
            SetAllowFiltering(ReportGrid, False)
            ShowTotalsAtTop = True
            ' The clones are passed to GetSiteFiles and written back to _comodFiles on both the
            ' success path and the Catch path, so per-site loading cannot leave the shared
            ' settings and access changed after the report ends.
            savedSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
            savedAccess = CType(CloneAccess(_comodFiles.Access), clAccess)
            RosterStartDate = SRPeriodSel.dtpStart.Value.Date
            RosterEndDate = SRPeriodSel.dtpEnd.Value.Date
            ' Sub-site adjustment applies when the user asks to report by sub-site and the setting
            ' allows it, or unconditionally when this location is the centralised payroll bureau.
            adjustDummySites = SRSites.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
            If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                adjustDummySites = True
            End If
            ' _dates collects each report date for which GetTimeForTS returned timesheet data (-2
            ' or a value of zero or more).
            _dates = New List(Of Date)

            Try
                weekEnding = StringTable.StringTable.GetMessageText(52312)
                If SRPeriodSel.chkPeriod.CheckedItems.Count > 0 Then
                    weekEnding = Format(CDate(Split(CStr(SRPeriodSel.chkPeriod.CheckedItems(0)), StringTable.StringTable.GetMessageText(530622), -1, CompareMethod.Binary)(1).Trim()), StringTable.StringTable.GetMessageText(52292))
                    MakeDataTable(weekEnding)
                End If

                ' Sites are processed one at a time. The form is unlocked after each site, whether
                ' or not its account loaded, so a site that fails TryLoadAccount adds no rows but
                ' still ends its step.
                For siteIdx As Integer = 0 To SRSites(False) - 1
                    sitecode = SRSites.SelectedSitesList(True).Keys(siteIdx)
                    ShowProgress(siteIdx + 1, SRSites(False), StringTable.StringTable.GetMessageText(551822))
                    siteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, sitecode, savedSettings, savedAccess)
                    If CompilerShims.RosterHelpers.TryLoadAccount(sitecode) Then
                        leaveRoles = New List(Of String)
                        ' leaveRoles stays an empty list unless leave is excluded. It is only
                        ' consulted when chkExcludeLeave is checked.
                        If chkExcludeLeave.Checked Then
                            leaveRoles = siteFiles.Site_LeaveRoles(Nothing)
                        End If
                        rosters = siteFiles.Site_ListOfRosters(Me, RosterStartDate, RosterEndDate)
                        timesheets = siteFiles.Site_ListOfTimeSheets(Me, RosterStartDate, RosterEndDate, False, False, True)
                        ' Maps each date to the distinct staff codes that have a non-blank shift
                        ' on a timesheet that day. The roster pass below removes rostered staff,
                        ' leaving only staff who worked without being rostered.
                        staffOnTimesheets = New SortedList(Of Date, List(Of String))

                        For tsIdx As Integer = 0 To timesheets.Count - 1
                            If adjustDummySites Then
                                ' The adjusted timesheet replaces the list entry, so GetTimeForTS
                                ' later sees the same adjusted data used here.
                                timesheets(tsIdx) = CType(siteFiles.AdjustForDummysites_FromCentralised(timesheets(tsIdx)), Timesheet)
                            End If
                            currentTimesheet = timesheets(tsIdx)
                            If chkExcludeLeave.Checked Then
                                ' Leave roles are removed before staff are collected, so staff
                                ' whose only timesheet entries were leave are not added as
                                ' unrostered workers.
                                currentTimesheet = CompilerShims.RosterHelpers.RemoveRolesFromTimesheet(timesheets(tsIdx), leaveRoles)
                                timesheets(tsIdx) = currentTimesheet
                            End If
                            workTimesheet = currentTimesheet
                            For dayIdx As Integer = 0 To workTimesheet.Days.Count - 1
                                ' Day keys are derived from StartDate plus the index, which
                                ' assumes Days holds consecutive dates from StartDate.
                                tsDate = workTimesheet.StartDate.AddDays(dayIdx)
                                For shiftIdx As Integer = 0 To workTimesheet.Days(tsDate).Shifts.Count - 1
                                    If workTimesheet.Days(tsDate).Shifts(shiftIdx).StaffCode <> "" Then
                                        If Not staffOnTimesheets.ContainsKey(tsDate) Then
                                            staffOnTimesheets.Add(tsDate, New List(Of String))
                                        End If
                                        If Not staffOnTimesheets(tsDate).Contains(workTimesheet.Days(tsDate).Shifts(shiftIdx).StaffCode) Then
                                            staffOnTimesheets(tsDate).Add(workTimesheet.Days(tsDate).Shifts(shiftIdx).StaffCode)
                                        End If
                                    End If
                                Next
                            Next
                            workTimesheet = Nothing
                        Next

                        For rosterIdx As Integer = 0 To rosters.Count - 1
                            If adjustDummySites Then
                                rosters(rosterIdx) = CType(siteFiles.AdjustForDummysites_FromCentralised(rosters(rosterIdx)), Roster)
                            End If
                            currentRoster = rosters(rosterIdx)
                            If chkExcludeLeave.Checked Then
                                currentRoster = CompilerShims.RosterHelpers.RemoveRolesFromRoster(rosters(rosterIdx), leaveRoles)
                                rosters(rosterIdx) = currentRoster
                            End If
                            workRoster = currentRoster
                            For rosDayIdx As Integer = 0 To workRoster.Days.Count - 1
                                rosDate = workRoster.StartDate.AddDays(rosDayIdx)
                                For rosShiftIdx As Integer = 0 To workRoster.Days(rosDate).Shifts.Count - 1
                                    If workRoster.Days(rosDate).Shifts(rosShiftIdx).StaffCode <> "" Then
                                        ' A rostered staff member is crossed off that date's list.
                                        ' A date is dropped once its list empties, so the check
                                        ' below only fires for dates with unrostered staff.
                                        If staffOnTimesheets.ContainsKey(rosDate) Then
                                            If staffOnTimesheets(rosDate).Contains(workRoster.Days(rosDate).Shifts(rosShiftIdx).StaffCode) Then
                                                staffOnTimesheets(rosDate).Remove(workRoster.Days(rosDate).Shifts(rosShiftIdx).StaffCode)
                                                If staffOnTimesheets(rosDate).Count = 0 Then
                                                    staffOnTimesheets.Remove(rosDate)
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                ' Each staff code still listed for this date gets a new Shift with
                                ' only its StaffCode set and no splits. This makes the report loop
                                ' below produce a row for them, with roster minutes of zero before
                                ' the timesheet lookup.
                                If staffOnTimesheets.ContainsKey(rosDate) Then
                                    If staffOnTimesheets(rosDate).Count > 0 Then
                                        For staffIdx As Integer = 0 To staffOnTimesheets(rosDate).Count - 1
                                            newShift = New Roster.Shift()
                                            newShift.StaffCode = staffOnTimesheets(rosDate)(staffIdx)
                                            workRoster.Days(rosDate).Shifts.Add(newShift)
                                        Next
                                    End If
                                End If
                            Next
                            workRoster = Nothing
                        Next

                        ' Rosters are walked a second time, now including the added shifts, to
                        ' produce report cells.
                        For Each siteRoster As Roster In rosters
                            rosterStart = siteRoster.StartDate
                            For dayOffset As Integer = 0 To siteRoster.Days.Count - 1
                                dayDate = rosterStart.AddDays(dayOffset)
                                ' Roster weeks can extend past the selected period, so days
                                ' outside RosterStartDate to RosterEndDate are skipped.
                                If dayDate >= RosterStartDate And dayDate <= RosterEndDate Then
                                    rosterDay = siteRoster.Days(dayDate)
                                    For shiftNo As Integer = 0 To rosterDay.Shifts.Count - 1
                                        shift = rosterDay.Shifts(shiftNo)
                                        ' An empty staff selection means every staff member.
                                        ' Otherwise the code must be listed under this site's key,
                                        ' so picking a staff member at one site does not include
                                        ' the same code at another.
                                        If SrStaffSel.SelectedStaff.Count = 0 OrElse (SrStaffSel.SelectedStaff.ContainsKey(sitecode) AndAlso SrStaffSel.SelectedStaff(sitecode).Contains(shift.StaffCode)) Then
                                            selShift = shift
                                            StaffCode = shift.StaffCode
                                            strFullName = siteFiles.FullStaffName(StaffCode, rdSurnameFirstName.Checked, Nothing)
                                            TotMins = 0
                                            tsHours = 0
                                            For splitIdx As Integer = 0 To selShift.Splits.Count - 1
                                                splitMins = DateDiff(DateInterval.Minute, selShift.Splits(splitIdx).StartTime, selShift.Splits(splitIdx).EndTime)
                                                TotMins = CInt(TotMins + splitMins)
                                            Next
                                            tsHours = GetTimeForTS(dayDate, StaffCode, siteFiles, timesheets)
                                            ' Timesheet results override the roster. A value of -2
                                            ' forces zero minutes, and a value of zero or more
                                            ' replaces the rostered minutes. Any other negative
                                            ' value keeps the rostered total. Both overriding
                                            ' cases record the date in _dates.
                                            If tsHours = -2 Then
                                                TotMins = 0
                                                If Not _dates.Contains(dayDate) Then
                                                    _dates.Add(dayDate)
                                                End If
                                            ElseIf tsHours >= 0 Then
                                                TotMins = CInt(tsHours)
                                                If Not _dates.Contains(dayDate) Then
                                                    _dates.Add(dayDate)
                                                End If
                                            End If

                                            ' The filter is built around the escaped staff and
                                            ' site codes, so a second shift for the same pair
                                            ' reuses the existing row rather than adding a
                                            ' duplicate. A later shift on the same day overwrites
                                            ' that date's cell, it does not add to it.
                                            strFilter = StringTable.StringTable.GetMessageText(578046) & EscapeSqlText(_utils, StaffCode) & StringTable.StringTable.GetMessageText(69460)
                                            strFilter = strFilter & StringTable.StringTable.GetMessageText(515364) & EscapeSqlText(_utils, sitecode) & StringTable.StringTable.GetMessageText(32296)
                                            foundRows = HoursDataTable.Select(strFilter)
                                            dtRow = Nothing
                                            StaffDept = ""
                                            staffItem = CType(GetStaffRecord(siteFiles, StaffCode), StaffListItem)
                                            ' Only the first department from the staff member's
                                            ' site record is shown. The cell stays blank when they
                                            ' have none.
                                            If staffItem.SiteInfo(sitecode).Departments.Count > 0 Then
                                                StaffDept = CStr(GetUniqueItem(staffItem.SiteInfo(sitecode).Departments, 0))
                                            End If
                                            ' Terminated staff keep their row but their name gets
                                            ' a message-text prefix, so they can be told apart.
                                            If staffItem.TerminationDate.Set Then
                                                strFullName = StringTable.StringTable.GetMessageText(578076) & strFullName
                                            End If
                                            If foundRows.Length <> 0 Then
                                                dtRow = foundRows(0)
                                            Else
                                                dtRow = HoursDataTable.NewRow()
                                                HoursDataTable.Rows.Add(dtRow)
                                            End If
                                            dtRow(StringTable.StringTable.GetMessageText(319492)) = siteFiles.SiteName()
                                            dtRow(StringTable.StringTable.GetMessageText(272256)) = strFullName
                                            dtRow(StringTable.StringTable.GetMessageText(44968)) = StaffDept
                                            dtRow(StringTable.StringTable.GetMessageText(441094)) = staffItem.PayGroup
                                            dateKey = dayDate.ToString(StringTable.StringTable.GetMessageText(1037056))
                                            ' Hours are formatted as text from minutes over 60.
                                            ' Numeric side totals are summed from these cells
                                            ' later.
                                            dtRow(dateKey) = Format(TotMins / 60, StringTable.StringTable.GetMessageText(17134))

                                            If rdTimes.Checked Then
                                                If selShift.Splits.Count > 0 Then
                                                    If chkShowSplitDept.Checked Then
                                                        strSplits = ""
                                                        splitDept = ""
                                                        splitNo = 0
                                                        While splitNo <= selShift.Splits.Count - 1
                                                            splitDept = selShift.Splits(splitNo).Department
                                                            deptTimes = ""
                                                            deptTimes = deptTimes & selShift.Splits(splitNo).StartTime.ToString(StringTable.StringTable.GetMessageText(571962))
                                                            endTime = ""
                                                            For nextSplit As Integer = splitNo + 1 To selShift.Splits.Count - 1
                                                                If selShift.Splits(nextSplit).Department <> splitDept Then
                                                                    endTime = selShift.Splits(nextSplit - 1).EndTime.ToString(StringTable.StringTable.GetMessageText(571962))
                                                                    splitNo = nextSplit - 1
                                                                    Exit For
                                                                End If
                                                            Next
                                                            If endTime <> "" Then
                                                                deptTimes = deptTimes & StringTable.StringTable.GetMessageText(5448) & endTime & StringTable.StringTable.GetMessageText(12150)
                                                            Else
                                                                ' No department change was found after splitNo, so
                                                                ' this range runs to the last split's end time and
                                                                ' splitNo is set to the end, which finishes the
                                                                ' While loop.
                                                                splitNo = selShift.Splits.Count - 1
                                                                deptTimes = deptTimes & StringTable.StringTable.GetMessageText(5448) & selShift.Splits(splitNo).EndTime.ToString(StringTable.StringTable.GetMessageText(571962))
                                                            End If
                                                            ' Times are lowercased before the department is
                                                            ' prefixed, so only the time text changes case.
                                                            deptTimes = LCase(deptTimes)
                                                            If splitDept <> "" Then
                                                                deptTimes = splitDept & StringTable.StringTable.GetMessageText(12150) & deptTimes
                                                            End If
                                                            strSplits = strSplits & deptTimes & StringTable.StringTable.GetMessageText(12150)
                                                            splitNo += 1
                                                        End While
                                                        dtRow(dateKey & StringTable.StringTable.GetMessageText(578030)) = strSplits
                                                    Else
                                                        ' Without department detail, the cell shows only the
                                                        ' first split's start and the last split's end. Gaps
                                                        ' between splits are not shown.
                                                        strTimes = selShift.Splits(0).StartTime.ToString(StringTable.StringTable.GetMessageText(571962))
                                                        strTimes = strTimes & StringTable.StringTable.GetMessageText(5448) & selShift.Splits(selShift.Splits.Count - 1).EndTime.ToString(StringTable.StringTable.GetMessageText(571962))
                                                        strTimes = LCase(strTimes)
                                                        dtRow(dateKey & StringTable.StringTable.GetMessageText(578030)) = strTimes
                                                    End If
                                                End If
                                            End If
                                            dtRow(StringTable.StringTable.GetMessageText(67442)) = StaffCode
                                            dtRow(StringTable.StringTable.GetMessageText(43298)) = sitecode
                                            selShift = Nothing
                                        End If
                                    Next
                                End If
                            Next
                        Next
                    End If
                    CompilerShims.RosterHelpers.UnlockForm(Nothing, strOrg, True, False)
                Next
                ' Runs only when every site completes. On an exception the form is unlocked, the
                ' saved settings and access are restored, and the original exception is rethrown.
                _comodLockForm.ForceReEnableControls(Nothing)

            Catch ex As Exception
                CompilerShims.RosterHelpers.UnlockForm(Nothing, strOrg, True, False)
                _comodFiles.GarviDex = savedSettings
                _comodFiles.Access = savedAccess
                Throw

            End Try

            sortOrder = StringTable.StringTable.GetMessageText(578084)
            ' Rows are re-copied in sorted order. The length check is needed because
            ' CopyToDataTable cannot build a table from zero rows, so an empty result leaves the
            ' existing table as it is.
            sortedRows = HoursDataTable.Select("", sortOrder)
            If sortedRows.Length > 0 Then
                HoursDataTable = sortedRows.CopyToDataTable()
            End If

            For Each row As Object In HoursDataTable.Rows
                ' Each side-total heading maps to the columns it sums. DBNull cells count as zero,
                ' and each side total is also added into one running total column on the same row.
                For Each headingKey As String In DataTableColumnHeadingsForSideTotals.Keys
                    sideTotal = 0
                    For Each colName As String In DataTableColumnHeadingsForSideTotals(headingKey)
                        sideTotal += If(IsDBNull(row(colName)), 0, row(colName))
                    Next
                    row(headingKey) = sideTotal
                    row(StringTable.StringTable.GetMessageText(579680)) += sideTotal
                Next
            Next

            ShrinkToFit = False
            ' Matches the four columns added first (site, second group, and the two hidden code
            ' columns), which are repeated when the date columns overflow a page.
            ColumnsToRepeatOnOverflow = 4
            GridActions.ResetCols()
            Dim siteCol As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ' The site column groups rows and forces a page break, so each site starts on a new
            ' page.
            SetPageBreak(siteCol, True)
            siteCol.GroupBy = True
            GridActions.addColumn(StringTable.StringTable.GetMessageText(26730), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
            GridActions.addColumn(StringTable.StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            GridActions.addColumn(StringTable.StringTable.GetMessageText(67442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            s = 1
            weekTotalAdded = False
            colWidth = 70

            ' One column is added per day from start to end inclusive. A period of 1 to 10 of a
            ' month gives dayNo 0 to 9.
            For dayNo As Long = 0 To DateDiff(DateInterval.Day, SRPeriodSel.dtpStart.Value.Date, SRPeriodSel.dtpEnd.Value.Date)
                weekTotalAdded = False
                dateCaption = SRPeriodSel.dtpStart.Value.Date.AddDays(dayNo).ToString(StringTable.StringTable.GetMessageText(1037056))
                dayCol = GridActions.addColumn(dateCaption, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                SetNumericAction(dayCol, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
                dayCol.ColumnFormat = StringTable.StringTable.GetMessageText(496520)
                dayCol.WordWrap = True
                dayCol.WordWrapColWidth = colWidth
                dayCol.Visible = True
                dayCol.AllowDraggingForColumn = False
                If rdTimes.Checked Then
                    dayCol.Visible = False
                    Dim timesCol As clGRidActions.ClColumnProperties = GridActions.addColumn(dateCaption & StringTable.StringTable.GetMessageText(578030), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    timesCol.WordWrap = True
                    timesCol.WordWrapColWidth = CInt(colWidth * 1.5)
                    timesCol.AllowDraggingForColumn = False
                End If
                dayCol = Nothing
                ' A week-total column follows every seventh day (dayNo 6, 13, …), numbered by s.
                ' For a 10-day range the week 1 total follows dayNo 6, and the check below adds a
                ' week 2 total after dayNo 9.
                If dayNo Mod 7 = 6 Then
                    weekCaption = StringTable.StringTable.GetMessageText(246926) & s.ToString() & StringTable.StringTable.GetMessageText(257816)
                    s += 1
                    weekTotalAdded = True
                    Dim weekCol As clGRidActions.ClColumnProperties = GridActions.addColumn(weekCaption, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    SetNumericAction(weekCol, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
                    weekCol.ColumnFormat = StringTable.StringTable.GetMessageText(496520)
                    weekCol.WordWrap = True
                    weekCol.WordWrapColWidth = colWidth
                    weekCol.AllowDraggingForColumn = False
                End If
            Next

            ' weekTotalAdded is reset at the start of each day, so it is only True here when the
            ' final day closed a full week. For a 14-day range no extra column is added.
            If Not weekTotalAdded Then
                weekCaption = StringTable.StringTable.GetMessageText(246926) & s.ToString() & StringTable.StringTable.GetMessageText(257816)
                Dim lastWeekCol As clGRidActions.ClColumnProperties = GridActions.addColumn(weekCaption, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                SetNumericAction(lastWeekCol, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
                lastWeekCol.ColumnFormat = StringTable.StringTable.GetMessageText(496520)
                lastWeekCol.WordWrap = True
                lastWeekCol.WordWrapColWidth = colWidth
            End If

            ' The final total column is followed by a grand total row. The filter row is turned
            ' off to match the filtering disabled at the start.
            Dim totalCol As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(579404), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            SetNumericAction(totalCol, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
            totalCol.ColumnFormat = StringTable.StringTable.GetMessageText(496520)
            totalCol.WordWrap = True
            totalCol.WordWrapColWidth = colWidth
            GridActions.ShowGrandTotal = True
            CType(GetReportGroup(Me), FlexGroupControl).FilterRow = False
            TitleValuesChanged(Nothing, Nothing)
            ' The form is unlocked and the settings and access restored on the normal path too,
            ' mirroring the Catch block before the table is returned.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, strOrg, True, False)
            _comodFiles.GarviDex = savedSettings
            _comodFiles.Access = savedAccess
            Return HoursDataTable

        End Function

    End Class
End Class
End Namespace
