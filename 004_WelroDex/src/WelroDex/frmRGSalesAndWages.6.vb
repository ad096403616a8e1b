' Builds a sales-and-wages report table for every selected site across the chosen date range. For
' each distinct site it loads that site's settings, rosters, timesheets and staff list. It then
' adds one detail row per day and cost centre, taking sales, wages, hours and staff counts from
' the timesheets, and lets positive roster override sales replace the timesheet sales. The detail
' rows are then grouped by site, department and reporting period into a second table, which is the
' one returned. The week, month or day radio buttons only change the period label, so the grouping
' is what turns daily rows into weekly or monthly totals.
Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0._Day

Namespace WelroDex
Partial Public Class frmRGSalesAndWages
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Returns a new totals table built by CreateWageTable; it has no rows when no site or day
    ''' produced detail rows.
    ''' </summary>
    Public Function GetDramerexData_V2() As DataTable
        Dim oResultsTable As DataTable = CreateWageTable()
        Dim dtStartDate, dtEndDate As Date
        Dim dtCheckedDate As Date

        ' Each picker value is formatted with a string-table format and parsed back with CDate, so
        ' the loop below works on the resulting dates rather than on the raw picker values.
        dtCheckedDate = _dateRangeSelection.dtpStart.Value
        dtStartDate = CDate(Format(dtCheckedDate.Date, StringTable.StringTable.GetMessageText(12760)))
        dtCheckedDate = _dateRangeSelection.dtpEnd.Value
        dtEndDate = CDate(Format(dtCheckedDate.Date, StringTable.StringTable.GetMessageText(12760)))

        ' Records site codes already handled, so a code that appears more than once in the
        ' selection is reported only once.
        Dim lstProcessedSites As New List(Of String)
        ' The value returned by _siteListSelection(False) sets the upper bound of the site loop,
        ' so it must not exceed the number of keys in SelectedSitesList(True).
        Dim intSiteCount As Integer = _siteListSelection(False) - 1

        For intSiteIndex As Integer = 0 To intSiteCount
            Dim strSiteCode As String = _siteListSelection.SelectedSitesList(True).Keys(intSiteIndex)

            If Not lstProcessedSites.Contains(strSiteCode) Then
                lstProcessedSites.Add(strSiteCode)

                Dim oSiteFiles As New clsSiteFiles(strSiteCode, _comodFiles.GarviDex, _comodFiles.Access, Nothing)
                Dim oGarviDex As GarviDexSettings = oSiteFiles.Site_GarviDex()
                Dim oGlobalSettings As clGlobalSettings = GetGlobalSettings(oSiteFiles)
                Dim oSiteSettings As clSiteSettings = GetSiteSettings(oSiteFiles)
                Dim oDepartments As Departments = oSiteFiles.Site_Departments(False)
                Dim oCustomisedAward As CustomisedAward = GetCustomisedAward(oSiteFiles, Me)

                ' Spreads the roster's fixed amount evenly over a 7-day or 14-day roster; it stays
                ' 0 when no amount is set.
                Dim sngDailySpread As Single = 0
                If oGlobalSettings.Roster.SpreadAmountAcrossBudgets <> 0 Then
                    sngDailySpread = oGlobalSettings.Roster.SpreadAmountAcrossBudgets / If(oGarviDex.FortnightlyRoster, 14, 7)
                End If
                ' The last day takes the remainder, so the daily shares add back to the full
                ' amount despite Single rounding. For example, with 100 over a weekly roster, six
                ' days get 100/7 and the last gets 100 minus six of those.
                Dim sngLastDaySpread As Single = oGlobalSettings.Roster.SpreadAmountAcrossBudgets - sngDailySpread * If(oGarviDex.FortnightlyRoster, 13, 6)

                ' Splits by department only when departments are in use, at least one exists, the
                ' site setting allows it and the user ticked the per-department box.
                Dim blnByDepartment As Boolean = oDepartments.Use AndAlso oDepartments.Items.Count > 0 AndAlso oSiteSettings.SiteLevelSalesByDepartment
                blnByDepartment = blnByDepartment AndAlso chkSalesPerDept.Checked

                ' Each entry here gives one row per day. An empty string stands for the whole site
                ' and makes the sales code below sum every department.
                Dim lstCostCentres As New List(Of String)
                If blnByDepartment Then
                    Dim intDeptCount As Integer = oDepartments.Items.Count - 1
                    For intDeptIndex As Integer = 0 To intDeptCount
                        lstCostCentres.Add(oDepartments.Items.Keys(intDeptIndex))
                    Next
                ElseIf oGarviDex.CostCentres.Count = 0 Then
                    lstCostCentres.Add("")
                Else
                    Dim intCostCentreCount As Integer = oGarviDex.CostCentres.Count - 1
                    For intCostCentreIndex As Integer = 0 To intCostCentreCount
                        lstCostCentres.Add(oGarviDex.CostCentres(intCostCentreIndex))
                    Next
                End If

                ' Rosters and timesheets are loaded once per site for the whole range, then
                ' filtered per day below with ContainsKey.
                Dim oRosters As List(Of Roster) = oSiteFiles.Site_ListOfRosters(Nothing, dtStartDate, dtEndDate)
                Dim oTimesheets As List(Of Timesheet) = oSiteFiles.Site_ListOfTimeSheets(Nothing, dtStartDate, dtEndDate, False, False, True)
                Dim oStaffList As StaffList = oSiteFiles.Site_Stafflist()

                ' The day loop includes both ends, so a range from the 1st to the 7th gives Days =
                ' 6 and seven iterations.
                Dim tsDays As TimeSpan = dtEndDate - dtStartDate
                Dim intDayCount As Integer = tsDays.Days

                For iDay As Integer = 0 To intDayCount
                    ' Reset at the start of each day. Below, it switches to the last-day share
                    ' when a timesheet ends on that day.
                    Dim sngSpread As Single = sngDailySpread
                    Dim dtDay As Date = dtStartDate.AddDays(iDay)

                    Dim intCentreCount As Integer = lstCostCentres.Count - 1
                    For intCentreIndex As Integer = 0 To intCentreCount
                        Dim oRow As DataRow = oResultsTable.NewRow()
                        ' The row is added to the table first and filled in afterwards. A row
                        ' whose day has no timesheet keeps the table's defaults for hours and
                        ' staff counts.
                        oResultsTable.Rows.Add(oRow)
                        oRow(StringTable.StringTable.GetMessageText(43298)) = strSiteCode
                        oRow(StringTable.StringTable.GetMessageText(46654)) = GetSiteName(oSiteFiles)

                        Dim strPeriod As String = dtDay.ToString(StringTable.StringTable.GetMessageText(12760))
                        If rdWeekly.Checked Then
                            ' With Monday as the first day, Weekday returns 1 for Monday to 7 for
                            ' Sunday. Adding 7 minus that value gives the Sunday of the same week,
                            ' so a Wednesday (3) moves forward 4 days.
                            Dim intWeekday As Integer = Weekday(dtDay, FirstDayOfWeek.Monday)
                            dtCheckedDate = dtDay.AddDays(7 - intWeekday)
                            Dim dtWeekEnding As Date = dtCheckedDate.Date
                            strPeriod = dtWeekEnding.ToString(StringTable.StringTable.GetMessageText(12760))
                        ElseIf rdMonthly.Checked Then
                            ' Monthly periods join two formatted parts of the date with a
                            ' string-table separator, so every day of a month gets the same label.
                            strPeriod = dtDay.ToString(StringTable.StringTable.GetMessageText(581098)) & StringTable.StringTable.GetMessageText(25248) & dtDay.ToString(StringTable.StringTable.GetMessageText(581110))
                        End If
                        oRow(StringTable.StringTable.GetMessageText(495742)) = strPeriod

                        Dim strCostCentre As String = lstCostCentres(intCentreIndex)
                        oRow(StringTable.StringTable.GetMessageText(44968)) = strCostCentre

                        Dim sngActualWages As Single = 0
                        Dim sngActualSales As Single = 0

                        Dim intTimesheetCount As Integer = oTimesheets.Count - 1
                        For intTimesheetIndex As Integer = 0 To intTimesheetCount
                            Dim oTimesheet As Timesheet = oTimesheets(intTimesheetIndex)
                            ' Picks the award for this timesheet, passing the site's customised
                            ' award for UseCustomisedAward to choose from.
                            Dim oTimesheetAward As CustomisedAward = UseCustomisedAward(oTimesheet, oCustomisedAward)

                            ' Only timesheets that hold this day contribute. When several do, the
                            ' values assigned from the last matching one are what the row keeps.
                            If oTimesheet.Days.Items.ContainsKey(dtDay) Then
                                ' Role names are split by IsWorked, so worked and non-worked
                                ' minutes and staff are counted separately below.
                                Dim lstWorkedRoles As New List(Of String)
                                Dim lstNonWorkedRoles As New List(Of String)
                                Dim oPayGroup As PayGroup = oTimesheet.PayGroups

                                Dim intRoleCount As Integer = oPayGroup.Roles.Count - 1
                                For intRoleIndex As Integer = 0 To intRoleCount
                                    If oPayGroup.Roles(intRoleIndex).IsWorked Then
                                        lstWorkedRoles.Add(oPayGroup.Roles(intRoleIndex).Name)
                                    Else
                                        lstNonWorkedRoles.Add(oPayGroup.Roles(intRoleIndex).Name)
                                    End If
                                Next

                                ' A zero-day gap between this day and the timesheet's end date
                                ' marks the roster's final day, which uses the remainder share of
                                ' the spread.
                                tsDays = dtDay - GetEndDate(oTimesheet)
                                If tsDays.Days = 0 Then
                                    sngSpread = sngLastDaySpread
                                End If

                                ' A named cost centre reads that single department entry. The
                                ' empty whole-site entry adds up ActualSales across all department
                                ' entries for the day.
                                If strCostCentre <> "" Then
                                    sngActualSales = oTimesheet.Days(dtDay).DepartmentInfo(strCostCentre).ActualSales
                                Else
                                    Dim intDeptInfoCount As Integer = oTimesheet.Days(dtDay).DepartmentInfo.Count - 1
                                    For intDeptInfoIndex As Integer = 0 To intDeptInfoCount
                                        Dim strDeptKey As String = oTimesheet.Days(dtDay).DepartmentInfo.Keys(intDeptInfoIndex)
                                        sngActualSales += oTimesheet.Days(dtDay).DepartmentInfo(strDeptKey).ActualSales
                                    Next
                                End If
                                sngActualSales = CSng(Math.Round(sngActualSales, 2))

                                ' Wages are worked out only for users with the SEE_FINANCIALS
                                ' permission. For everyone else they stay 0, so the percentage
                                ' column becomes 0 where sales exist.
                                If IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS) Then
                                    ' By department, the cost centre goes in as the department
                                    ' argument. Otherwise it goes in as the last argument with the
                                    ' department left empty. The same pattern is used for minutes
                                    ' below.
                                    If blnByDepartment Then
                                        sngActualWages = modAPIDay.ActualWages(oTimesheet.Days(dtDay), strSiteCode, oTimesheet.PayGroups.Columns, oStaffList, strCostCentre, oGlobalSettings.Roster.PercentageBudgetLoading, sngSpread, oTimesheetAward, "")
                                    Else
                                        sngActualWages = modAPIDay.ActualWages(oTimesheet.Days(dtDay), strSiteCode, oTimesheet.PayGroups.Columns, oStaffList, "", oGlobalSettings.Roster.PercentageBudgetLoading, sngSpread, oTimesheetAward, strCostCentre)
                                    End If
                                    sngActualWages = CSng(Math.Round(sngActualWages, 2))
                                End If

                                Dim intStaffWorking As Integer = 0
                                Dim intStaffNonWorked As Integer = 0
                                Dim intMinutesWorked As Integer = 0
                                Dim intMinutesNotWorked As Integer = 0

                                If blnByDepartment Then
                                    ' The staff count is passed in and set by ActualMinutes /
                                    ' ActualMinutesInRoles, which is how intStaffWorking and
                                    ' intStaffNonWorked get their values.
                                    intMinutesWorked = CInt(modAPIDay.ActualMinutes(oTimesheet.Days(dtDay), oStaffList, strCostCentre, lstWorkedRoles, "", intStaffWorking))
                                    intMinutesNotWorked = CInt(modAPIDay.ActualMinutesInRoles(oTimesheet.Days(dtDay), oStaffList, strCostCentre, lstNonWorkedRoles, "", intStaffNonWorked))
                                Else
                                    intMinutesWorked = CInt(modAPIDay.ActualMinutes(oTimesheet.Days(dtDay), oStaffList, "", lstWorkedRoles, strCostCentre, intStaffWorking))
                                    intMinutesNotWorked = CInt(modAPIDay.ActualMinutesInRoles(oTimesheet.Days(dtDay), oStaffList, "", lstNonWorkedRoles, strCostCentre, intStaffNonWorked))
                                End If

                                ' Minutes become hours rounded to two places, so 450 minutes is
                                ' stored as 7.5.
                                oRow(StringTable.StringTable.GetMessageText(580724)) = Math.Round(intMinutesWorked / 60, 2)
                                oRow(StringTable.StringTable.GetMessageText(580764)) = Math.Round(intMinutesNotWorked / 60, 2)
                                oRow(StringTable.StringTable.GetMessageText(580812)) = intStaffWorking
                                oRow(StringTable.StringTable.GetMessageText(580854)) = intStaffNonWorked
                            End If
                        Next

                        Dim intRosterCount As Integer = oRosters.Count - 1
                        For intRosterIndex As Integer = 0 To intRosterCount
                            Dim oRoster As Roster = oRosters(intRosterIndex)

                            ' Roster override sales are checked after the timesheets. Any positive
                            ' total replaces the timesheet sales, and a later roster beats an
                            ' earlier one.
                            If oRoster.Days.Items.ContainsKey(dtDay) Then
                                Dim sngOverrideSales As Single = 0

                                If strCostCentre = "" Then
                                    Dim intRosterDeptCount As Integer = oRoster.Days(dtDay).DepartmentInfo.Count - 1
                                    For intRosterDeptIndex As Integer = 0 To intRosterDeptCount
                                        Dim strRosterDeptKey As String = oRoster.Days(dtDay).DepartmentInfo.Keys(intRosterDeptIndex)
                                        sngOverrideSales += oRoster.Days(dtDay).DepartmentInfo(strRosterDeptKey).OverrideActualSales
                                    Next
                                Else
                                    sngOverrideSales = oRoster.Days(dtDay).DepartmentInfo(strCostCentre).OverrideActualSales
                                End If

                                ' A zero or negative override is ignored, so the timesheet sales
                                ' stand.
                                If sngOverrideSales > 0 Then
                                    sngActualSales = CSng(Math.Round(sngOverrideSales, 2))
                                End If
                            End If
                        Next

                        oRow(SalesColumnName) = sngActualSales
                        oRow(StringTable.StringTable.GetMessageText(580344)) = sngActualWages
                        ' The wage percentage is written only when sales are positive, which
                        ' avoids dividing by zero. For example, wages 250 and sales 1000 give 100
                        ' * 250 / 1000 = 25, formatted with a string-table format.
                        If sngActualSales > 0 Then
                            oRow(StringTable.StringTable.GetMessageText(580386)) = Format(100 * sngActualWages / sngActualSales, StringTable.StringTable.GetMessageText(34454))
                        End If
                    Next
                Next
            End If
        Next

        ' Has the same columns as the detail table, so the caller gets one layout whether or not
        ' any rows were grouped.
        Dim oTotalsTable As DataTable = CreateWageTable()

        If oResultsTable.Rows.Count > 0 Then
            ' Detail rows that share site code, site name, department and period label are merged.
            ' Sales, wages and hours are summed, while staff counts are averaged over the days in
            ' the group. Period labels sort as strings.
            Dim lstTotals = (From oDataRow In oResultsTable.AsEnumerable() _
                             Group oDataRow By SiteCode = oDataRow(StringTable.StringTable.GetMessageText(43298)), _
                                               SiteName = oDataRow(StringTable.StringTable.GetMessageText(46654)), _
                                               Department = oDataRow(StringTable.StringTable.GetMessageText(44968)), _
                                               Period = oDataRow(StringTable.StringTable.GetMessageText(495742)) _
                             Into Group _
                             Order By SiteName, Department, Period _
                             Select SiteCode, SiteName, Department, Period, _
                                    Sales = Group.Sum(Function(oGroupRow) CDec(oGroupRow(SalesColumnName))), _
                                    TotalWages = Group.Sum(Function(oGroupRow) CDec(oGroupRow(StringTable.StringTable.GetMessageText(580344)))), _
                                    TotalHoursWorked = Group.Sum(Function(oGroupRow) CDec(oGroupRow(StringTable.StringTable.GetMessageText(580724)))), _
                                    TotalHoursNotWorked = Group.Sum(Function(oGroupRow) CDec(oGroupRow(StringTable.StringTable.GetMessageText(580764)))), _
                                    TotalStaffWorking = Group.Average(Function(oGroupRow) CDec(oGroupRow(StringTable.StringTable.GetMessageText(580812)))), _
                                    TotalNonWorked = Group.Average(Function(oGroupRow) CDec(oGroupRow(StringTable.StringTable.GetMessageText(580854))))).ToList()

            For Each oTotal In lstTotals
                Dim oTotalRow As DataRow = oTotalsTable.NewRow()
                oTotalRow(StringTable.StringTable.GetMessageText(43298)) = oTotal.SiteCode
                oTotalRow(StringTable.StringTable.GetMessageText(46654)) = oTotal.SiteName
                oTotalRow(StringTable.StringTable.GetMessageText(44968)) = oTotal.Department
                oTotalRow(StringTable.StringTable.GetMessageText(495742)) = oTotal.Period
                oTotalRow(SalesColumnName) = oTotal.Sales
                oTotalRow(StringTable.StringTable.GetMessageText(580344)) = oTotal.TotalWages
                oTotalRow(StringTable.StringTable.GetMessageText(580724)) = oTotal.TotalHoursWorked
                oTotalRow(StringTable.StringTable.GetMessageText(580764)) = oTotal.TotalHoursNotWorked
                oTotalRow(StringTable.StringTable.GetMessageText(580812)) = oTotal.TotalStaffWorking
                oTotalRow(StringTable.StringTable.GetMessageText(580854)) = oTotal.TotalNonWorked
                ' The percentage is recomputed from the summed figures rather than averaged from
                ' the daily percentages, and only when total sales are positive. For example, days
                ' of 100/400 and 200/600 give 300/1000, which is 30.
                If oTotal.Sales > 0 Then
                    oTotalRow(StringTable.StringTable.GetMessageText(580386)) = Format(100 * oTotal.TotalWages / oTotal.Sales, StringTable.StringTable.GetMessageText(34454))
                End If
                oTotalsTable.Rows.Add(oTotalRow)
            Next
        End If

        Return oTotalsTable

    End Function

End Class
End Namespace
