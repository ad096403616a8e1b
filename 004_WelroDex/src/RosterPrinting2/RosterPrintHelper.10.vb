' Builds one block of rows in a roster wage grid, either for one department or for the whole
' store, from the roster's projected figures and the submitted actuals. FillRosterGrid works out
' each figure for every day of a one- or two-week roster and appends a total as the last list
' element. It then passes each list to AddWageRow at row deptIndex * rowsPerDept plus an offset.
' The rows are built in this order: projected sales, the lotto rows (only when ShowXLottoFigures
' is set), actual sales, budget, wages, two heading rows, rostered hours, actual hours, variance
' and two sales-per-hour rows. The per-hour rows reuse lists built earlier, so those sections must
' run first.
Imports WelroDex

Namespace RosterPrinting2
    Partial Module RosterPrintHelper
        ''' <summary>
        ''' Fills the rows for block deptIndex. With byDepartment set, a valid deptIndex filters
        ''' every figure by that department's name. A deptIndex equal to the department count takes
        ''' a string-table name and reads column 0 of the budget arrays. Without byDepartment the
        ''' name stays empty. budgetWages is indexed (day, department) and budgetTotals by
        ''' department. Offsets 0, 1 and 2 are fixed for projected sales and the two lotto rows; the
        ''' other offsets come from the caller.
        ''' </summary>
        Public Sub FillRosterGrid(owner As Form, roster As clRoster, payGroup As clGroups.clPayGroup, budgetWages(,) As Single, budgetTotals() As Single, deptIndex As Integer, ByRef grid As DataGridView, rowsPerDept As Integer, actualSalesRow As Integer, budgetRow As Integer, wagesRow As Integer, headingRow1 As Integer, headingRow2 As Integer, actualHoursRow As Integer, rosteredHoursRow As Integer, varianceRow As Integer, projectedRateRow As Integer, actualRateRow As Integer, byDepartment As Boolean, submitted As clSubmitted, Optional useFormColours As Boolean = False, Optional lottoUsesColours As Boolean = True)
            Dim salesPercentOnly As Boolean
            Dim deptName As String
            Dim foreColour, backColour As Color
            Dim countedRoles, departments As List(Of String)
            Dim projectedSales As List(Of Single)
            Dim projectedTotal As Single
            Dim actualSales As List(Of Single)
            Dim runningTotal As Single
            Dim budgets As List(Of Single)
            Dim spreadPerDay, spreadLastDay As Single
            Dim wages, rosteredHours, actualHours, hoursVariance, projectedPerHour, actualPerHour As List(Of Single)
            Dim salesDay As Integer
            Dim lottoTotals, lottoSales As List(Of Single)
            Dim lottoGrandTotal, lottoSalesTotal As Single
            Dim lottoDay As Integer
            Dim lottoDayTotal As Single
            Dim actualDay As Integer
            Dim daySales As Single
            Dim budgetDay As Integer
            Dim daySpread As Single
            Dim wageDay As Integer
            Dim dayWages As Single
            Dim rowIndex, staffIndex As Integer
            Dim hideStaff As Boolean
            Dim staffEntry As clStaff.Entry
            Dim itemIndex As Integer
            Dim staffItem As ObsaTo.Core.StaffListItem
            Dim rosterDay, hoursDay, varianceDay As Integer
            Dim variance As Single
            Dim projectedRateDay As Integer
            Dim projectedRate As Single
            Dim actualRateDay As Integer
            Dim actualRate, wageSpread As Single

            salesPercentOnly = False
            ' Set only when the user may see sales percentages but not financials; only the budget
            ' and wages rows receive it.
            If IsPermissionAllowed(_comodFiles.Access, enumUserPerm.SHOW_SALES_PERCENTAGE) And Not IsPermissionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS) Then
                salesPercentOnly = True
            End If
            deptName = ""
            ' The form's colours are the starting values, and a department block also hands them
            ' to GetDeptColours with its name.
            foreColour = owner.ForeColor
            backColour = owner.BackColor
            ' Rostered and actual hours are both filtered by this role list, so the two hour rows
            ' and their variance compare the same roles.
            countedRoles = _comodMain.GetRolesCountedInWorkedHours(payGroup, False, True)
            departments = New List(Of String)
            ' Cost centres form the list only when cost centres are used and sales are forced by
            ' them. The list's count also marks the total block and divides the budget spread.
            If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
                departments = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.CostCentres)
            Else
                departments = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.GetAllDepartmentNames())
            End If
            If byDepartment Then
                ' A deptIndex equal to the count is one past the last department, so it selects
                ' the total block instead of indexing out of range.
                If deptIndex <> departments.Count Then
                    deptName = departments(deptIndex)
                    _comodFiles.Colours.GetDeptColours(deptName, foreColour, backColour)
                Else
                    deptName = StringTable.StringTable.GetMessageText(248014)
                End If
            End If

            ' Projected sales
            projectedSales = New List(Of Single)
            projectedTotal = 0
            ' Day indices run 0..13 for a fortnightly roster and 0..6 otherwise. Every day-loop
            ' list below then gets one extra element, at index 14 or 7, holding the period total.
            For salesDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                projectedSales.Add(roster.Days(salesDay).ProjectedSales(deptName))
                projectedTotal += projectedSales(salesDay)
            Next
            projectedSales.Add(projectedTotal)
            If byDepartment Then
                ' Block row offset 0. With useFormColours off, the figure cells are drawn black on
                ' white, while the block colours are still passed separately.
                AddWageRow(owner, useFormColours, deptIndex * rowsPerDept, CStr(deptName & If(_comodFiles.SiteSettings.UseSales, GetResourceString(522476), GetResourceString(522446))), deptName, foreColour, backColour, projectedSales, CType(IIf(useFormColours, foreColour, Color.Black), Color), CType(IIf(useFormColours, backColour, Color.White), Color), False, grid, False)
            Else
                AddWageRow(owner, useFormColours, deptIndex * rowsPerDept, CStr(GetResourceString(522492)) & If(_comodFiles.SiteSettings.UseSales, StringTable.StringTable.GetMessageText(522544), StringTable.StringTable.GetMessageText(522516)), "", foreColour, backColour, projectedSales, CType(IIf(useFormColours, foreColour, Color.Black), Color), CType(IIf(useFormColours, backColour, Color.White), Color), False, grid, False)
            End If

            ' Lotto sales
            If _comodFiles.GarviDex.ShowXLottoFigures Then
                lottoTotals = New List(Of Single)
                lottoSales = New List(Of Single)
                lottoGrandTotal = 0
                lottoSalesTotal = 0
                ' Each day's lotto projection is kept alone in lottoSales and is also added to
                ' that day's projected sales in lottoTotals; for example, 800 of sales and 200 of
                ' lotto give 1000. Both lists then get their own total.
                For lottoDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                    lottoSales.Add(roster.Days(lottoDay).ProjectedSales(CStr(GetResourceString(189624))))
                    lottoSalesTotal += lottoSales(lottoDay)
                    lottoDayTotal = projectedSales(lottoDay) + lottoSales(lottoDay)
                    lottoTotals.Add(lottoDayTotal)
                    lottoGrandTotal += lottoDayTotal
                Next
                lottoSales.Add(lottoSalesTotal)
                lottoTotals.Add(lottoGrandTotal)
                If lottoUsesColours Then
                    If byDepartment Then
                        AddWageRow(owner, useFormColours, deptIndex * rowsPerDept + 1, deptName & CStr(GetResourceString(522558)), CStr(GetResourceString(189624)), foreColour, backColour, lottoSales, CType(IIf(useFormColours, foreColour, Color.Black), Color), CType(IIf(useFormColours, backColour, Color.White), Color), False, grid, False)
                    Else
                        AddWageRow(owner, useFormColours, deptIndex * rowsPerDept + 1, CStr(GetResourceString(522578)), "", foreColour, backColour, lottoSales, CType(IIf(useFormColours, foreColour, Color.Black), Color), CType(IIf(useFormColours, backColour, Color.White), Color), False, grid, False)
                    End If
                Else
                    If byDepartment Then
                        AddWageRow(owner, True, deptIndex * rowsPerDept + 1, deptName & StringTable.StringTable.GetMessageText(522558), CStr(GetResourceString(189624)), foreColour, backColour, New List(Of Single), CType(IIf(useFormColours, foreColour, Color.Black), Color), CType(IIf(useFormColours, backColour, Color.White), Color), False, grid, False)
                    Else
                        AddWageRow(owner, True, deptIndex * rowsPerDept + 1, CStr(GetResourceString(522578)), "", foreColour, backColour, lottoSales, CType(IIf(useFormColours, foreColour, Color.Black), Color), CType(IIf(useFormColours, backColour, Color.White), Color), False, grid, False)
                    End If
                End If
                ' Offset 2 holds sales plus lotto and is drawn with the block colours.
                AddWageRow(owner, True, deptIndex * rowsPerDept + 2, CStr(GetResourceString(522608)), "", foreColour, backColour, lottoTotals, foreColour, backColour, True, grid, False)
            End If

            ' Actual sales
            actualSales = New List(Of Single)
            runningTotal = 0
            For actualDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                daySales = 0
                ' A non-zero override replaces the submitted figure outright and skips the lotto
                ' adjustment. An override of zero counts as absent, so the submitted sales are
                ' used instead.
                If GetOverrideActualSales(roster.Days(actualDay), deptName) <> 0 Then
                    daySales = GetOverrideActualSales(roster.Days(actualDay), deptName)
                Else
                    daySales = submitted.ActualSales(actualDay, deptName)
                    If _comodFiles.GarviDex.ShowXLottoFigures Then
                        If GetOverrideActualSales(roster.Days(actualDay), StringTable.StringTable.GetMessageText(189624)) <> 0 Then
                            ' Lotto actuals are divided by 0.3 before being added, so 30 of lotto
                            ' adds 100 to the day.
                            daySales += GetOverrideActualSales(roster.Days(actualDay), GetResourceString(189624)) / 0.3
                        Else
                            daySales += submitted.ActualSales(actualDay, CStr(GetResourceString(189624))) / 0.3
                        End If
                    End If
                End If
                runningTotal += daySales
                actualSales.Add(daySales)
            Next
            actualSales.Add(runningTotal)
            AddWageRow(owner, useFormColours, deptIndex * rowsPerDept + actualSalesRow, StringTable.StringTable.GetMessageText(522642) & If(_comodFiles.SiteSettings.UseSales, StringTable.StringTable.GetMessageText(522544), StringTable.StringTable.GetMessageText(522516)), "", foreColour, backColour, actualSales, CType(IIf(useFormColours, foreColour, Color.Black), Color), CType(IIf(useFormColours, backColour, Color.White), Color), False, grid, False)

            ' Budget
            budgets = New List(Of Single)
            spreadPerDay = 0
            If _comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets <> 0 Then
                ' The spread amount is shared equally over the days, and the last day takes the
                ' remainder so that the shares add back to the whole. For example, 100 over 7 days
                ' gives about 14.2857 per day, and the last day gets 100 minus six shares, which
                ' absorbs Single rounding. When the amount is zero, both shares stay zero.
                spreadPerDay = CSng(_comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets / IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
            End If
            spreadLastDay = CSng(_comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets - spreadPerDay * IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
            ' Each department block takes an equal fraction of the spread; for example, 100 across
            ' 4 departments adds 25 per block over the period.
            If byDepartment AndAlso departments.Count > 0 Then
                spreadPerDay /= departments.Count
                spreadLastDay /= departments.Count
            End If
            For budgetDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                daySpread = spreadPerDay
                If budgetDay = IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                    daySpread = spreadLastDay
                End If
                ' The total block reads column 0 of the budget arrays.
                If deptIndex <> departments.Count Then
                    budgets.Add(budgetWages(budgetDay, deptIndex) + daySpread)
                Else
                    budgets.Add(budgetWages(budgetDay, 0) + daySpread)
                End If
            Next
            If deptIndex <> departments.Count Then
                ' The total column adds the sum of the daily shares, so the days add up to it.
                budgets.Add(budgetTotals(deptIndex) + spreadPerDay * CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) + spreadLastDay)
            Else
                budgets.Add(budgetTotals(0) + spreadPerDay * CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) + spreadLastDay)
            End If
            ' Budget row; it and the wages row are the only rows given salesPercentOnly.
            AddWageRow(owner, True, deptIndex * rowsPerDept + budgetRow, StringTable.StringTable.GetMessageText(522660), "", foreColour, backColour, budgets, foreColour, backColour, False, grid, salesPercentOnly)

            ' Wages
            wages = New List(Of Single)
            runningTotal = 0
            For wageDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                ' The wage rows add the same daily spread share as the budget rows, so the spread
                ' appears equally on both sides.
                wageSpread = spreadPerDay
                If wageDay = IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                    wageSpread = spreadLastDay
                End If
                dayWages = 0
                ' Sums this department's wage for the day across every submitted row. The staff
                ' code is looked up in the submitted staff list. The nested scan over staff list
                ' items runs only for a found member and can set hideStaff only when the user
                ' lacks admin financial permission.
                For rowIndex = 0 To submitted.Rows.Count - 1
                    staffIndex = FindStaffIndex(submitted.Staff, submitted.Rows(rowIndex).StaffCode, True)
                    hideStaff = False
                    If staffIndex = -1 Then
                        hideStaff = True
                    Else
                        staffEntry = submitted.Staff(staffIndex)
                        For itemIndex = 0 To _comodFiles.StaffAPI.Items.Count - 1
                            staffItem = _comodFiles.StaffAPI.Items(itemIndex)
                            If staffItem.Code = staffEntry.Code AndAlso Not IsPermissionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                                ' When the central override is set, it decides. Otherwise the
                                ' member's own staff list item's HideFromNonAdminUsers flag decides.
                                If staffEntry.CentralOverrideHideFromNonAdminUsersSet AndAlso staffEntry.CentralOverrideHideFromNonAdminUsersValue Then
                                    hideStaff = True
                                ElseIf Not staffEntry.CentralOverrideHideFromNonAdminUsersSet AndAlso staffItem.HideFromNonAdminUsers Then
                                    hideStaff = True
                                End If
                            End If
                            staffItem = Nothing
                        Next
                    End If
                    ' Rows whose staff code is not found (-1) are still counted; only found
                    ' members flagged as hidden are left out.
                    If staffIndex = -1 OrElse Not hideStaff Then
                        dayWages += submitted.Rows(rowIndex).Days(wageDay).GetDepartmentWage(deptName, False, submitted.Columns)
                    End If
                Next
                ' Applies the percentage loading and then the spread share: 500 of wages with a 10
                ' per cent loading and a 14.29 share gives 500 + 50 + 14.29 = 564.29.
                dayWages += dayWages * (_comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100) + wageSpread
                runningTotal += dayWages
                wages.Add(dayWages)
            Next
            wages.Add(runningTotal)
            AddWageRow(owner, True, deptIndex * rowsPerDept + wagesRow, StringTable.StringTable.GetMessageText(522694), "", foreColour, backColour, wages, foreColour, backColour, False, grid, salesPercentOnly)
            ' Two heading rows with empty lists separate the money rows from the hour rows.
            AddWageRow(owner, True, deptIndex * rowsPerDept + headingRow1, CStr(GetResourceString(522722)), "", foreColour, backColour, New List(Of Single), foreColour, backColour, True, grid, False)
            AddWageRow(owner, True, deptIndex * rowsPerDept + headingRow2, CStr(GetResourceString(522750)), "", foreColour, backColour, New List(Of Single), foreColour, backColour, True, grid, False)

            ' Rostered hours
            rosteredHours = New List(Of Single)
            runningTotal = 0
            For rosterDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                ' Minutes are converted to hours, so 450 minutes give 7.5.
                rosteredHours.Add(CSng(roster.Days(rosterDay).MinutesRosteredForDepartment(deptName, countedRoles) / 60))
                runningTotal += rosteredHours(rosterDay)
            Next
            rosteredHours.Add(runningTotal)
            AddWageRow(owner, True, deptIndex * rowsPerDept + rosteredHoursRow, StringTable.StringTable.GetMessageText(522780), "", foreColour, backColour, rosteredHours, foreColour, backColour, False, grid, False)

            ' Actual hours
            actualHours = New List(Of Single)
            runningTotal = 0
            For hoursDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                ' The same day's actual hours are fetched twice, once for the running total and
                ' once for the list.
                runningTotal += submitted.ActualHours(hoursDay, deptName, countedRoles)
                actualHours.Add(submitted.ActualHours(hoursDay, deptName, countedRoles))
            Next
            actualHours.Add(runningTotal)
            AddWageRow(owner, True, deptIndex * rowsPerDept + actualHoursRow, StringTable.StringTable.GetMessageText(522812), "", foreColour, backColour, actualHours, foreColour, backColour, False, grid, False)

            ' Hours variance
            hoursVariance = New List(Of Single)
            runningTotal = 0
            For varianceDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                variance = 0
                ' A positive value means more hours worked than rostered: 8 actual hours against
                ' 450 rostered minutes gives 0.5. Only the minutes are divided by 60.
                variance = CSng(submitted.ActualHours(varianceDay, deptName, countedRoles) - roster.Days(varianceDay).MinutesRosteredForDepartment(deptName, countedRoles) / 60)
                runningTotal += variance
                hoursVariance.Add(variance)
            Next
            hoursVariance.Add(runningTotal)
            AddWageRow(owner, True, deptIndex * rowsPerDept + varianceRow, StringTable.StringTable.GetMessageText(522840), "", foreColour, backColour, hoursVariance, foreColour, backColour, False, grid, False)

            ' Projected sales per rostered hour
            projectedPerHour = New List(Of Single)
            runningTotal = 0
            For projectedRateDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                ' Single division by zero gives infinity or NaN rather than throwing, so the rate
                ' is computed first and then replaced with 0 when the day has no rostered hours.
                projectedRate = projectedSales(projectedRateDay) / rosteredHours(projectedRateDay)
                If rosteredHours(projectedRateDay) = 0 Then
                    projectedRate = 0
                End If
                projectedPerHour.Add(projectedRate)
            Next
            ' The total column divides total sales by total hours instead of averaging the daily
            ' rates; for example, 7000 over 280 hours gives 25.
            runningTotal = projectedSales(CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))) / rosteredHours(CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)))
            If rosteredHours(CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))) = 0 Then
                runningTotal = 0
            End If
            projectedPerHour.Add(runningTotal)
            AddWageRow(owner, True, deptIndex * rowsPerDept + projectedRateRow, CStr(StringTable.StringTable.GetMessageText(522492) & If(_comodFiles.SiteSettings.UseSales, GetResourceString(522544), StringTable.StringTable.GetMessageText(522516)) & GetResourceString(522872)), "", foreColour, backColour, projectedPerHour, foreColour, backColour, False, grid, False)

            ' Actual sales per actual hour
            actualPerHour = New List(Of Single)
            runningTotal = 0
            For actualRateDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                ' Uses the actual sales list, which already holds any overrides and the lotto
                ' adjustment, against actual hours; a day with zero hours shows 0.
                actualRate = actualSales(actualRateDay) / actualHours(actualRateDay)
                If actualHours(actualRateDay) = 0 Then
                    actualRate = 0
                End If
                actualPerHour.Add(actualRate)
            Next
            ' As with the projected rate, the total uses period totals, so a day with sales but no
            ' hours still adds its sales to the numerator.
            runningTotal = actualSales(CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))) / actualHours(CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)))
            If actualHours(CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))) = 0 Then
                runningTotal = 0
            End If
            actualPerHour.Add(runningTotal)
            AddWageRow(owner, True, deptIndex * rowsPerDept + actualRateRow, CStr(GetResourceString(522642)) & CStr(If(_comodFiles.SiteSettings.UseSales, StringTable.StringTable.GetMessageText(522544), GetResourceString(522516))) & CStr(GetResourceString(522872)), "", foreColour, backColour, actualPerHour, foreColour, backColour, False, grid, False)
        End Sub
    End Module
End Namespace
