' Fills the summary block of the sales grid, which sits below the per-department rows. It adds up
' each department's daily figures into day columns and week-total columns, plus a grand-total
' column when the roster is fortnightly. UpdateGrandTotals reads the SalesData list and the
' settings and permissions exposed by _comodFiles. It writes row captions, sums week one (day
' indices 0 to 6) and, if FortnightlyRoster is set, week two (7 to 13). Each number passes through
' FormatCellValue and then SetGridRowValue, which reaches the grid row by late binding. Because
' every row position is computed from SalesData.Count, the block moves whenever that list changes
' size.
Imports WelroDex.Forecast
Imports System.ServiceModel
Imports SolriNia
Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl
#Region " EVENT HANDLERS & METHODS "
    ''' <summary>
    ''' Recomputes every cell of the summary block from scratch on each call, so it can be called
    ''' repeatedly without accumulating stale values.
    ''' </summary>
    Private Sub UpdateGrandTotals()
        ' Does nothing at all when there are no departments; the grid is left exactly as it was,
        ' including any earlier summary values and the editing state of those rows.
        If _comodFiles.GarviDex.Departments.Count > 0 Then
            ' The whole summary is only built for sites with SiteLevelSalesByDepartment set;
            ' otherwise the method returns without touching the grid.
            If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                'Totals for Week 1 & Week 2 and Overall Grand Total Column
                Dim _projectedSalesTotal As Double = 0.0
                ' The accumulators without a suffix hold week one and the W2 ones hold week two.
                ' They are declared once, outside the day loops, so they collect across all days
                ' of their week and all departments. The grand totals later add each pair
                ' together.
                Dim _projectedSalesTotalW2 As Double = 0.0
                Dim _actualSalesTotal As Double = 0.0
                Dim _actualSalesTotalW2 As Double = 0.0
                Dim _salesVarTotal As Double = 0.0
                Dim _salesVarTotalW2 As Double = 0.0
                Dim _projectedWagesTotal As Double = 0.0
                Dim _projectedWagesTotalW2 As Double = 0.0
                Dim _actualWagesTotal As Double = 0.0
                Dim _actualWagesTotalW2 As Double = 0.0
                Dim _wagesVarTotal As Double = 0.0
                Dim _wagesVarTotalW2 As Double = 0.0
                Dim _projWagePercnt As Double = 0.0
                Dim _projWagePercntW2 As Double = 0.0
                Dim _actualWagePercnt As Double = 0.0
                Dim _actualWagePercntW2 As Double = 0.0
                ' Hours accumulators follow the same pattern as sales and wages and are never
                ' masked by permissions.
                Dim _rosteredHoursTotal As Double = 0.0
                Dim _rosteredHoursTotalW2 As Double = 0.0
                Dim _actualHoursTotal As Double = 0.0
                Dim _actualHoursTotalW2 As Double = 0.0
                Dim _hoursVarTotal As Double = 0.0
                Dim _hoursVarTotalW2 As Double = 0.0
                ' Sales-per-labour-hour figures are added up across departments and days like the
                ' other metrics, not recomputed from summed sales and hours.
                Dim _projSalesPerLabourHourTotal As Double = 0.0
                Dim _projSalesPerLabourHourTotalW2 As Double = 0.0
                Dim _actualSalesPerLabourHourTotal As Double = 0.0
                Dim _actualSalesPerLabourHourTotalW2 As Double = 0.0
                Dim _salesPerLabourHourVarTotal As Double = 0.0
                Dim _salesPerLabourHourVarTotalW2 As Double = 0.0

                'ROW CAPTIONS
                grdSales(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1, GetResourceString(29224)) = GetResourceString(580370) & SALES_TXT
                ' Every summary row index follows the same formula: the department blocks take
                ' SalesData.Count times TOTAL_ROWS rows, and each metric adds its own offset plus
                ' one. For instance, with 3 entries, a block height of 15 and an offset of 0, the
                ' row would be 3*15+0+1 = 46. The column is addressed by a key taken from a
                ' resource string rather than by number.
                grdSales(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_ROW + 1, GetResourceString(29224)) = GetResourceString(522642) & SALES_TXT
                grdSales(SalesData.Count * TOTAL_ROWS + SALES_VARIANCE_ROW + 1, GetResourceString(29224)) = SALES_TXT & GetResourceString(1008358)
                grdSales(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGES_ROW + 1, GetResourceString(29224)) = GetResourceString(1008380)
                grdSales(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGES_ROW + 1, GetResourceString(29224)) = GetResourceString(1009592)
                grdSales(SalesData.Count * TOTAL_ROWS + WAGES_VARIANCE_ROW + 1, GetResourceString(29224)) = GetResourceString(1009622)
                grdSales(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, GetResourceString(29224)) = GetResourceString(1009652)
                grdSales(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, GetResourceString(29224)) = GetResourceString(1008474)
                grdSales(SalesData.Count * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, GetResourceString(29224)) = GetResourceString(1008504)
                grdSales(SalesData.Count * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, GetResourceString(29224)) = GetResourceString(500112)
                grdSales(SalesData.Count * TOTAL_ROWS + ACTUAL_HOURS_ROW + 1, GetResourceString(29224)) = GetResourceString(1009688)
                grdSales(SalesData.Count * TOTAL_ROWS + HOURS_VARIANCE_ROW + 1, GetResourceString(29224)) = GetResourceString(1008566)
                ' Composite captions are built by concatenating resource strings around SALES_TXT,
                ' so their wording depends on the resource table and on that constant together.
                grdSales(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, GetResourceString(29224)) = GetResourceString(522492) & SALES_TXT & GetResourceString(522872)
                grdSales(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, GetResourceString(29224)) = GetResourceString(522642) & SALES_TXT & GetResourceString(522872)
                grdSales(SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, GetResourceString(29224)) = SALES_TXT & GetResourceString(1008598)

                'WEEK 1
                For j As Integer = 0 To 6
                    ' The explicit = 0.0 initialisers matter. A VB local declared inside a loop
                    ' without an initialiser keeps its value from the previous pass, which would
                    ' make each day's cell include earlier days.
                    Dim _dayProjectedSales As Double = 0.0
                    Dim _dayActualSales As Double = 0.0
                    Dim _daySalesVar As Double = 0.0
                    Dim _dayProjectedWages As Double = 0.0
                    Dim _dayActualWages As Double = 0.0
                    Dim _dayWagesVar As Double = 0.0
                    Dim _dayProjWagePercnt As Double = 0.0
                    Dim _dayActualWagePercnt As Double = 0.0
                    Dim _dayRosteredHours As Double = 0.0
                    Dim _dayActualHours As Double = 0.0
                    Dim _dayHoursVar As Double = 0.0
                    Dim _dayProjSalesPerLabourHour As Double = 0.0
                    Dim _dayActualSalesPerLabourHour As Double = 0.0
                    Dim _daySalesPerLabourHourVar As Double = 0.0
                    ' Inner loop over departments. For a fixed day j it builds the single-day sum
                    ' across all departments and, in the same pass, feeds the week-one running
                    ' totals.
                    For i As Integer = 0 To SalesData.Count - 1
                        ' Example: two departments projecting 100 each on every day give 200 in
                        ' each day cell and 1400 in the week-one total.
                        _dayProjectedSales += SalesData(i).ProjectedSales(j)
                        _dayActualSales += SalesData(i).ActualSales(j)
                        _daySalesVar += SalesData(i).SalesVariance(j)
                        ' Wages are replaced by 0.0 when the user has SHOW_SALES_PERCENTAGE but
                        ' lacks SEE_FINANCIALS. Under that combination every wages day, week and
                        ' grand-total cell shows zero. Non-short-circuit And evaluates both
                        ' permission checks on every call.
                        _dayProjectedWages += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).ProjectedWages(j))
                        _dayActualWages += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).ActualWages(j))
                        _dayWagesVar += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).WagesVariance(j))
                        ' The day wage percentages are recalculated on every department pass from
                        ' the running sums. Only the value left after the last department is
                        ' written, and it is a ratio of the day's summed wages to summed sales,
                        ' not a sum of per-department percentages. If SalesData is empty, the loop
                        ' never runs and both percentages stay 0.0.
                        _dayProjWagePercnt = CalculateWagePercentage(_dayProjectedWages, _dayProjectedSales)
                        _dayActualWagePercnt = CalculateWagePercentage(_dayActualWages, _dayActualSales)
                        _dayRosteredHours += SalesData(i).RosteredHours(j)
                        _dayActualHours += SalesData(i).ActualHours(j)
                        _dayHoursVar += SalesData(i).HoursVariance(j)
                        ' Rates are added across departments here; if each department reports 50
                        ' per hour, two departments produce 100 in the day cell.
                        _dayProjSalesPerLabourHour += SalesData(i).ProjectedSalesPerLabourHour(j)
                        _dayActualSalesPerLabourHour += SalesData(i).ActualSalesPerLabourHour(j)
                        _daySalesPerLabourHourVar += SalesData(i).SalesPerLabourHourVariance(j)

                        ' Week-one totals add the same per-department values as the day sums just
                        ' above, so each total equals the sum of the seven day cells written for
                        ' that row.
                        _projectedSalesTotal += SalesData(i).ProjectedSales(j)
                        _actualSalesTotal += SalesData(i).ActualSales(j)
                        _salesVarTotal += SalesData(i).SalesVariance(j)
                        ' The same permission mask used for the day wages is applied here, keeping
                        ' the week totals consistent with the masked day cells.
                        _projectedWagesTotal += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).ProjectedWages(j))
                        _actualWagesTotal += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).ActualWages(j))
                        _wagesVarTotal += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).WagesVariance(j))
                        ' Like the day percentages, this is recomputed on each pass. After the
                        ' final department of day 6, it reflects week-one summed wages over
                        ' week-one summed sales.
                        _projWagePercnt = CalculateWagePercentage(_projectedWagesTotal, _projectedSalesTotal)
                        _actualWagePercnt = CalculateWagePercentage(_actualWagesTotal, _actualSalesTotal)
                        _rosteredHoursTotal += SalesData(i).RosteredHours(j)
                        _actualHoursTotal += SalesData(i).ActualHours(j)
                        _hoursVarTotal += SalesData(i).HoursVariance(j)
                        _projSalesPerLabourHourTotal += SalesData(i).ProjectedSalesPerLabourHour(j)
                        _actualSalesPerLabourHourTotal += SalesData(i).ActualSalesPerLabourHour(j)
                        _salesPerLabourHourVarTotal += SalesData(i).SalesPerLabourHourVariance(j)
                    Next

                    'UPDATE GRID
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1, _dayProjectedSales))
                    ' Day j of week one goes to column j + 1, so days 0 to 6 fill columns 1 to 7.
                    ' FormatCellValue is given the row index alongside the number, and the
                    ' formatted result is what the grid stores.
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_ROW + 1, _dayActualSales))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + SALES_VARIANCE_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + SALES_VARIANCE_ROW + 1, _daySalesVar))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGES_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGES_ROW + 1, _dayProjectedWages))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGES_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGES_ROW + 1, _dayActualWages))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + WAGES_VARIANCE_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + WAGES_VARIANCE_ROW + 1, _dayWagesVar))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, _dayProjWagePercnt))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, _dayActualWagePercnt))
                    ' The wage-percent variance is actual minus projected for that day;
                    ' percentages of 25 projected and 28 actual give 3, and the reverse gives -3.
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, _dayActualWagePercnt - _dayProjWagePercnt))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, _dayRosteredHours))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_HOURS_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_HOURS_ROW + 1, _dayActualHours))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + HOURS_VARIANCE_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + HOURS_VARIANCE_ROW + 1, _dayHoursVar))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, _dayProjSalesPerLabourHour))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, _dayActualSalesPerLabourHour))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, j + 1, FormatCellValue(SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, _daySalesPerLabourHourVar))
                Next

                'WEEK 1 TOTALS
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1, _projectedSalesTotal))
                ' Week-one totals are written once, after all seven days, into TOTAL_WEEK1_COL.
                ' This happens whether or not the roster is fortnightly.
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_ROW + 1, _actualSalesTotal))
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + SALES_VARIANCE_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + SALES_VARIANCE_ROW + 1, _salesVarTotal))
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGES_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGES_ROW + 1, _projectedWagesTotal))
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGES_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGES_ROW + 1, _actualWagesTotal))
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + WAGES_VARIANCE_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + WAGES_VARIANCE_ROW + 1, _wagesVarTotal))
                ' Week-one wage percentages come from the summed week figures held in
                ' _projWagePercnt and _actualWagePercnt, not from averaging the seven day
                ' percentages.
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, _projWagePercnt))
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, _actualWagePercnt))
                ' Week-level variance follows the day rule: actual week percentage minus projected
                ' week percentage.
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, _actualWagePercnt - _projWagePercnt))
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, _rosteredHoursTotal))
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_HOURS_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_HOURS_ROW + 1, _actualHoursTotal))
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + HOURS_VARIANCE_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + HOURS_VARIANCE_ROW + 1, _hoursVarTotal))
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, _projSalesPerLabourHourTotal))
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, _actualSalesPerLabourHourTotal))
                SetGridRowValue(SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, TOTAL_WEEK1_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, _salesPerLabourHourVarTotal))

                ' Week two, its totals and the grand-total column are only written for fortnightly
                ' rosters. For weekly rosters, GRAND_TOTAL_COL is not written by this method.
                If _comodFiles.GarviDex.FortnightlyRoster Then
                    'WEEK 2
                    For j As Integer = 7 To 13
                        ' Fresh per-day accumulators for week two, again reset each day by their
                        ' initialisers; indices 7 to 13 are read from the same per-department
                        ' arrays.
                        Dim _dayProjectedSales As Double = 0.0
                        Dim _dayActualSales As Double = 0.0
                        Dim _daySalesVar As Double = 0.0
                        Dim _dayProjectedWages As Double = 0.0
                        Dim _dayActualWages As Double = 0.0
                        Dim _dayWagesVar As Double = 0.0
                        Dim _dayProjWagePercnt As Double = 0.0
                        Dim _dayActualWagePercnt As Double = 0.0
                        Dim _dayRosteredHours As Double = 0.0
                        Dim _dayActualHours As Double = 0.0
                        Dim _dayHoursVar As Double = 0.0
                        Dim _dayProjSalesPerLabourHour As Double = 0.0
                        Dim _dayActualSalesPerLabourHour As Double = 0.0
                        Dim _daySalesPerLabourHourVar As Double = 0.0
                        ' Same department loop as week one, but the running totals go into the W2
                        ' variables so the two weeks stay separate until the grand total.
                        For i As Integer = 0 To SalesData.Count - 1
                            _dayProjectedSales += SalesData(i).ProjectedSales(j)
                            _dayActualSales += SalesData(i).ActualSales(j)
                            _daySalesVar += SalesData(i).SalesVariance(j)
                            _dayProjectedWages += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).ProjectedWages(j))
                            _dayActualWages += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).ActualWages(j))
                            _dayWagesVar += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).WagesVariance(j))
                            ' Recomputed per department pass; the value after the last department
                            ' is the day-level ratio for this week-two day.
                            _dayProjWagePercnt = CalculateWagePercentage(_dayProjectedWages, _dayProjectedSales)
                            _dayActualWagePercnt = CalculateWagePercentage(_dayActualWages, _dayActualSales)
                            _dayRosteredHours += SalesData(i).RosteredHours(j)
                            _dayActualHours += SalesData(i).ActualHours(j)
                            _dayHoursVar += SalesData(i).HoursVariance(j)
                            _dayProjSalesPerLabourHour += SalesData(i).ProjectedSalesPerLabourHour(j)
                            _dayActualSalesPerLabourHour += SalesData(i).ActualSalesPerLabourHour(j)
                            _daySalesPerLabourHourVar += SalesData(i).SalesPerLabourHourVariance(j)

                            ' Week-two totals add exactly the values summed into the week-two day
                            ' cells, with the same wages masking applied.
                            _projectedSalesTotalW2 += SalesData(i).ProjectedSales(j)
                            _actualSalesTotalW2 += SalesData(i).ActualSales(j)
                            _salesVarTotalW2 += SalesData(i).SalesVariance(j)
                            _projectedWagesTotalW2 += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).ProjectedWages(j))
                            _actualWagesTotalW2 += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).ActualWages(j))
                            _wagesVarTotalW2 += If(_comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), 0.0, SalesData(i).WagesVariance(j))
                            ' Week-two percentages are taken from the W2 running sums only, so
                            ' they are independent of week one.
                            _projWagePercntW2 = CalculateWagePercentage(_projectedWagesTotalW2, _projectedSalesTotalW2)
                            _actualWagePercntW2 = CalculateWagePercentage(_actualWagesTotalW2, _actualSalesTotalW2)
                            _rosteredHoursTotalW2 += SalesData(i).RosteredHours(j)
                            _actualHoursTotalW2 += SalesData(i).ActualHours(j)
                            _hoursVarTotalW2 += SalesData(i).HoursVariance(j)
                            _projSalesPerLabourHourTotalW2 += SalesData(i).ProjectedSalesPerLabourHour(j)
                            _actualSalesPerLabourHourTotalW2 += SalesData(i).ActualSalesPerLabourHour(j)
                            _salesPerLabourHourVarTotalW2 += SalesData(i).SalesPerLabourHourVariance(j)
                        Next

                        'UPDATE GRID
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1, _dayProjectedSales))
                        ' Week-two days use column j + 2, so indices 7 to 13 land in columns 9 to
                        ' 15. Column 8, between the two weeks, is not written by either day loop.
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_ROW + 1, _dayActualSales))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + SALES_VARIANCE_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + SALES_VARIANCE_ROW + 1, _daySalesVar))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGES_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGES_ROW + 1, _dayProjectedWages))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGES_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGES_ROW + 1, _dayActualWages))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + WAGES_VARIANCE_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + WAGES_VARIANCE_ROW + 1, _dayWagesVar))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, _dayProjWagePercnt))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, _dayActualWagePercnt))
                        ' Day-level wage percent variance for week two, computed as actual minus
                        ' projected like week one.
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, _dayActualWagePercnt - _dayProjWagePercnt))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, _dayRosteredHours))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_HOURS_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_HOURS_ROW + 1, _dayActualHours))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + HOURS_VARIANCE_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + HOURS_VARIANCE_ROW + 1, _dayHoursVar))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, _dayProjSalesPerLabourHour))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, _dayActualSalesPerLabourHour))
                        SetGridRowValue(SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, j + 2, FormatCellValue(SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, _daySalesPerLabourHourVar))
                    Next

                    'WEEK 2 TOTALS
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1, _projectedSalesTotalW2))
                    ' Week-two totals go into TOTAL_WEEK2_COL after all seven week-two days have
                    ' been processed.
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_ROW + 1, _actualSalesTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + SALES_VARIANCE_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + SALES_VARIANCE_ROW + 1, _salesVarTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGES_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGES_ROW + 1, _projectedWagesTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGES_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGES_ROW + 1, _actualWagesTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + WAGES_VARIANCE_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + WAGES_VARIANCE_ROW + 1, _wagesVarTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, _projWagePercntW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, _actualWagePercntW2))
                    ' Week-two percent variance uses the W2 week percentages, mirroring the
                    ' week-one total.
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, _actualWagePercntW2 - _projWagePercntW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, _rosteredHoursTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_HOURS_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_HOURS_ROW + 1, _actualHoursTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + HOURS_VARIANCE_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + HOURS_VARIANCE_ROW + 1, _hoursVarTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, _projSalesPerLabourHourTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, _actualSalesPerLabourHourTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, TOTAL_WEEK2_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, _salesPerLabourHourVarTotalW2))

                    'GRAND TOTALS
                    Dim _projWagePercntTotal As Double = CalculateWagePercentage(_projectedWagesTotal + _projectedWagesTotalW2, _projectedSalesTotal + _projectedSalesTotalW2)
                    ' Grand-total percentages are recomputed from the combined fortnight sums. For
                    ' example, week one with wages 200 on sales 1000 and week two with 300 on 1000
                    ' gives CalculateWagePercentage(500, 2000), not a blend of the two week
                    ' percentages.
                    Dim _actualWagePercntTotal As Double = CalculateWagePercentage(_actualWagesTotal + _actualWagesTotalW2, _actualSalesTotal + _actualSalesTotalW2)
                    ' Every other grand-total cell is simply the week-one total plus the week-two
                    ' total for that row.
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1, _projectedSalesTotal + _projectedSalesTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_ROW + 1, _actualSalesTotal + _actualSalesTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + SALES_VARIANCE_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + SALES_VARIANCE_ROW + 1, _salesVarTotal + _salesVarTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGES_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGES_ROW + 1, _projectedWagesTotal + _projectedWagesTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGES_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGES_ROW + 1, _actualWagesTotal + _actualWagesTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + WAGES_VARIANCE_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + WAGES_VARIANCE_ROW + 1, _wagesVarTotal + _wagesVarTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, _projWagePercntTotal))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, _actualWagePercntTotal))
                    ' Fortnight variance is the difference between the two recomputed grand-total
                    ' percentages, not the sum of the two weekly variances.
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, _actualWagePercntTotal - _projWagePercntTotal))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, _rosteredHoursTotal + _rosteredHoursTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_HOURS_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_HOURS_ROW + 1, _actualHoursTotal + _actualHoursTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + HOURS_VARIANCE_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + HOURS_VARIANCE_ROW + 1, _hoursVarTotal + _hoursVarTotalW2))
                    ' Sales-per-labour-hour grand totals add the two weekly sums, so they keep the
                    ' additive behaviour used for days and weeks.
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, _projSalesPerLabourHourTotal + _projSalesPerLabourHourTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, _actualSalesPerLabourHourTotal + _actualSalesPerLabourHourTotalW2))
                    SetGridRowValue(SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, GRAND_TOTAL_COL, FormatCellValue(SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, _salesPerLabourHourVarTotal + _salesPerLabourHourVarTotalW2))
                End If

                'TOTAL ROWS ARE READ ONLY
                For r As Integer = SalesData.Count * TOTAL_ROWS + PROJECTED_SALES_ROW + 1 To SalesData.Count * TOTAL_ROWS + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1
                    ' Every row from the first summary offset to the last is locked, including any
                    ' row whose offset lies between them, so the range relies on
                    ' PROJECTED_SALES_ROW being the lowest offset and
                    ' SALES_PER_LABOUR_HOUR_VARIANCE_ROW the highest. The cast to the C1FlexGrid
                    ' type is needed to reach Rows and AllowEditing.
                    CType(grdSales, C1.Win.C1FlexGrid.C1FlexGrid).Rows(r).AllowEditing = False
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes one cell in two steps: it fetches a row object from the grid, then assigns value at
    ''' index col on that object. The value is expected to be already formatted by the caller.
    ''' </summary>
    Private Sub SetGridRowValue(ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
        ' The member to call is named by a resource string and invoked through CallByName as a
        ' property get with the row index. The member is resolved only at run time, so a wrong
        ' name or an out-of-range row fails when the method runs.
        Dim gridRow As Object = CallByName(grdSales, GetResourceString(1004724), CallType.Get, row)
        ' Late-bound indexed assignment on the returned row object, using col as the index.
        gridRow(col) = value
    End Sub
#End Region
End Class
End Namespace
