' Builds the DataTables behind a budget view of a submitted timesheet, in one of two shapes: wage
' cost per day, or hours and wages per pay-group column. CreateDTColumns lays out the columns for
' either shape. FillWagesDT or FillHoursDT then adds one row for each timesheet row that passes
' the department filter, the pay-group filter and the staff-viewing check. Both fill methods reset
' their ByRef grand total and minute counters to zero and accumulate into them. Both append a
' "Spread Staff" row when the roster's spread amount is nonzero, and they write by column name, so
' the names must match those created here.
Imports C1.Win.C1Chart
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1SuperTooltip

Imports _comodMain._comodMain
Imports _comodFiles
Imports _comodFiles.SydeTia
Imports ObsaTo
Imports WelroDex
Imports WelroDex.Cloud
Imports WelroDex.Cloud.Session
Imports RosterRules2

Imports System.Data.SqlClient
Namespace WelroDex
Partial Public Class uctBudget
    Inherits UserControl


    ''' <summary>
    ''' Returns an empty table in one of two layouts. When bolWages is set, the per-day value
    ''' columns are Double. Otherwise they are String, so FillHoursDT's numbers end up stored as
    ''' text. "Staff" and "Pay Level" are always String.
    ''' </summary>
    Private Function CreateDTColumns(ByRef Timesheet As clSubmitted, ByVal bolWages As Boolean) As DataTable

        Dim ColType As Type

        If bolWages Then
            ColType = GetType(Double)
        Else
            ColType = GetType(String)
        End If     'bolWages

        Dim StaffColumn As DataColumn
        Dim PayLevelColumn As DataColumn
        Dim DayColumn As DataColumn
        Dim WeekTotalColumn As DataColumn
        Dim TotalColumn As DataColumn
        Dim BudgetColumn As DataColumn
        Dim BudgetWageColumn As DataColumn
        Dim DayTotalColumn As DataColumn
        Dim WageTotalColumn As DataColumn

        Dim dt As New DataTable()
        Dim i, c As Integer


        'create column names
        StaffColumn = New DataColumn()
        StaffColumn.ColumnName = "Staff"
        StaffColumn.DataType = GetType(String)
        dt.Columns.Add(StaffColumn)

        PayLevelColumn = New DataColumn()
        PayLevelColumn.ColumnName = "Pay Level"
        PayLevelColumn.DataType = GetType(String)
        dt.Columns.Add(PayLevelColumn)

        If bolWages Then
            ' The upper bound is 13 for a fortnightly roster and 6 otherwise. On a weekly roster
            ' the c = 7 and c = 13 branches never run, so the layout is Staff, Pay Level,
            ' Day0..Day6, Total. A fortnight gives Day0..Day6, Week 1 Total, Day7..Day13, Week 2
            ' Total, Total.
            For c = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                If c = 7 Then
                    WeekTotalColumn = New DataColumn()
                    WeekTotalColumn.ColumnName = "Week 1 Total"
                    WeekTotalColumn.DataType = ColType
                    dt.Columns.Add(WeekTotalColumn)
                End If

                DayColumn = New DataColumn()
                DayColumn.ColumnName = "Day" & c.ToString
                DayColumn.DataType = ColType
                ' The caption is the weekday name (counted from the configured starting weekday),
                ' a line break, then the timesheet start date plus c days. For example, a start of
                ' 3 March gives Day2 the date part "5/3".
                DayColumn.Caption = _comodMain.GetWeekdayNameFromIndex(c, _comodFiles.GarviDex.StartingWeekDayIndex, True).ToString & Environment.NewLine & Timesheet.TimeSheetStartDate.AddDays(c).ToString("d/M")
                dt.Columns.Add(DayColumn)

                If c = 13 Then
                    WeekTotalColumn = New DataColumn()
                    WeekTotalColumn.ColumnName = "Week 2 Total"
                    WeekTotalColumn.DataType = ColType
                    dt.Columns.Add(WeekTotalColumn)
                End If
            Next

            TotalColumn = New DataColumn()
            TotalColumn.ColumnName = "Total"
            TotalColumn.DataType = ColType
            dt.Columns.Add(TotalColumn)
        Else
            'Budget columns - use paygroup column settings
            For i = 0 To Timesheet.PayGroups.Columns.Count - 1

                ' Each pay-group column becomes a pair: "budN" for its amount and "budNTotalWage"
                ' for its wage. N is the column's index, which FillHoursDT relies on when it
                ' writes and removes these columns.
                BudgetColumn = New DataColumn()
                BudgetColumn.ColumnName = "bud" & i.ToString
                BudgetColumn.DataType = ColType
                BudgetColumn.Caption = Timesheet.PayGroups.Columns(i).NameOrAlias
                dt.Columns.Add(BudgetColumn)

                BudgetWageColumn = New DataColumn()
                BudgetWageColumn.ColumnName = "bud" & i.ToString & "TotalWage"
                BudgetWageColumn.DataType = ColType
                BudgetWageColumn.Caption = Timesheet.PayGroups.Columns(i).NameOrAlias
                dt.Columns.Add(BudgetWageColumn)

            Next

            ' The "Spread Staff" column exists only when the spread amount is nonzero. FillHoursDT
            ' checks the same setting before writing to it.
            If _comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets <> 0 Then
                dt.Columns.Add("Spread Staff", ColType)
            End If

            DayTotalColumn = New DataColumn()
            DayTotalColumn.ColumnName = "Total"
            DayTotalColumn.DataType = ColType
            DayTotalColumn.Caption = "Total"
            dt.Columns.Add(DayTotalColumn)

            ' "Total" and "TotalWage" share the caption "Total" and differ only by ColumnName.
            WageTotalColumn = New DataColumn()
            WageTotalColumn.ColumnName = "TotalWage"
            WageTotalColumn.DataType = ColType
            WageTotalColumn.Caption = "Total"
            dt.Columns.Add(WageTotalColumn)
        End If             'bolWages

        Return dt

    End Function

    Public Function FillWagesDT(ByVal subCost As clSubmitted, ByVal msDepartmentFilter As List(Of String), ByRef nGrandTotal As Single, ByRef nTotMinutes As Single, Optional ByVal msPayGroupFilter As List(Of String) = Nothing) As DataTable
        ' Oct 2019 V834 moved dept filter to staff code rather than pay level since cost is attributed based on staff code
        '                for theory hrs filter on pay group
        Dim dtWageTotals As DataTable = CreateDTColumns(subCost, True)

        Dim payGroups As clGroups.clPayGroup = subCost.PayGroups
        Dim staff As clStaff = subCost.Staff

        Dim FixedCosts() As Single = New Single(13) {}
        Dim dWeek1Total, dWeek2Total As Single
        dWeek1Total = 0
        dWeek2Total = 0
        nGrandTotal = 0
        nTotMinutes = 0
        Dim drCurrent As DataRow

        Dim dayCol As Single

        ' The customised award is resolved once here and passed to every per-day wage calculation
        ' in the loop.
        Dim COA As ObsaTo.Core.CustomisedAward = UseCustomisedAwardFromTimesheetOrServer(subCost, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
        For r As Integer = 0 To subCost.Rows.Count - 1
            'If filtering by department then skip if staff not in dept
            If InDepartment(subCost.Rows(r).StaffCode, msDepartmentFilter) Then
                ' A Nothing filter lets every pay group through. Otherwise the row's PayGroup must
                ' be one of the listed strings.
                If msPayGroupFilter Is Nothing OrElse msPayGroupFilter.Contains(subCost.Rows(r).PayGroup) Then

                    'V1302
                    Dim iindex = staff.IndexOf(subCost.Rows(r).StaffCode, True)
                    ' The row is filled only when its staff code is not found in the staff list
                    ' (-1) or when CanViewStaffEntry returns False for the session user. Any other
                    ' row is skipped and adds nothing to the totals.
                    If iindex = -1 OrElse Not StaffRosterHelpers.CanViewStaffEntry(modSession.Username, staff(iindex), False, False) Then
                        drCurrent = dtWageTotals.NewRow()
                        Dim weekTotal, week1Total, week2Total As Single
                        weekTotal = 0
                        week1Total = 0
                        week2Total = 0


                        drCurrent.Item("Staff") = StaffName(staff, True, _comodFiles.LocOpts.ShowSurnameLast, subCost.Rows(r).StaffCode, False, False, "", False)
                        drCurrent.Item("Pay Level") = subCost.Rows(r).PayGroup
                        For c As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                            ' This is the day's wage for the row under the department filter and
                            ' award. The next line adds the percentage budget loading; for
                            ' example, 200 with a loading of 10 becomes 220.
                            dayCol = subCost.Rows(r).Days(c).TotalWage(msDepartmentFilter, subCost.Columns, COA, True)
                            dayCol = dayCol + (dayCol * (_comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100))
                            ' Minutes count towards nTotMinutes only for pay-group columns that
                            ' are in the budget, included in the hours total and not excluded from
                            ' hours paid. They are counted even if the row is later dropped for a
                            ' zero total.
                            For nI = 0 To payGroups.Columns.Count - 1
                                If payGroups.Columns(nI).InBudget AndAlso payGroups.Columns(nI).InclInHrsTot AndAlso Not payGroups.Columns(nI).ExclFromHrsPaid Then
                                    nTotMinutes = nTotMinutes + subCost.Rows(r).Days(c).GetSplitColumnMinutes(nI, msDepartmentFilter)
                                End If
                            Next

                            ' Days 0–6 form week 1 and days 7–13 week 2, so a weekly roster only
                            ' ever fills week1Total.
                            If c < 7 Then
                                week1Total += dayCol
                            Else
                                week2Total += dayCol
                            End If                     'c < 7

                            ' weekTotal is recomputed every day, so after the loop it holds the
                            ' sum over all days.
                            weekTotal = week1Total + week2Total


                            'accumulate staff totals
                            dWeek1Total = dWeek1Total + week1Total
                            dWeek2Total = dWeek2Total + week2Total

                            ' Per-day costs across all included rows accumulate here.
                            FixedCosts(c) += dayCol


                            ' Zero days stay DBNull, so those cells show empty rather than 0.
                            If Not dayCol = 0 Then
                                drCurrent.Item("Day" & c.ToString) = dayCol
                            End If              'dayCol = 0
                        Next
                        ' The week total columns exist only for a fortnightly roster. Writing them
                        ' on a weekly table would fail, since DataRow throws for an unknown column
                        ' name.
                        If _comodFiles.GarviDex.FortnightlyRoster = True Then
                            drCurrent.Item("Week 1 Total") = week1Total
                            drCurrent.Item("Week 2 Total") = week2Total
                        End If

                        drCurrent.Item("Total") = weekTotal

                        ' Rows with a zero total are not added. Adding their zero to nGrandTotal
                        ' leaves it unchanged.
                        If Not weekTotal = 0 Then
                            dtWageTotals.Rows.Add(drCurrent)
                        End If
                        nGrandTotal = nGrandTotal + weekTotal
                    End If
                End If
            End If
        Next

        ' The spread row is added no matter which department or pay-group filters were passed in.
        If _comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets <> 0 Then
            ' add amount specified to be spread over budget dept
            drCurrent = dtWageTotals.NewRow()

            ' This is the per-day share of the spread amount across 7 or 14 days, rounded to cents.
            Dim weekTotal As Single = CSng(Math.Round(_comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets / IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7), 2))
            ' The last day takes whatever the rounded shares leave, so the days add back to the
            ' full amount. For example, 100 on a weekly roster gives 14.29 for six days and 100 −
            ' 85.74 = 14.26 for the last. A fortnightly roster gives 7.14 thirteen times and 7.18
            ' on the last day.
            Dim sum As Single = CSng(_comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets - (weekTotal * IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))


            Dim spreadTotal, week1Total, week2Total As Single
            spreadTotal = 0
            week1Total = 0
            week2Total = 0
            drCurrent.Item("Staff") = "Spread Staff"
            drCurrent.Item("Pay Level") = "Theory Hrs"
            For c As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

                Dim rowValue As Single = weekTotal
                ' Only the final day of the period (6 or 13) takes the remainder value.
                If c = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                    rowValue = sum
                End If

                If c < 7 Then
                    week1Total += rowValue
                Else
                    week2Total += rowValue
                End If                 'c < 7

                spreadTotal = week1Total + week2Total

                dWeek1Total = dWeek1Total + week1Total
                dWeek2Total = dWeek2Total + week2Total

                ' The spread share is added to the same per-day cost array as the staff rows.
                FixedCosts(c) += rowValue

                drCurrent.Item("Day" & c.ToString) = rowValue
            Next        'c

            If _comodFiles.GarviDex.FortnightlyRoster = True Then
                drCurrent.Item("Week 1 Total") = week1Total
                drCurrent.Item("Week 2 Total") = week2Total
            End If

            drCurrent.Item("Total") = spreadTotal

            ' The spread row is always added, and its total (the whole spread amount apart from
            ' Single rounding) goes into nGrandTotal.
            dtWageTotals.Rows.Add(drCurrent)
            nGrandTotal = nGrandTotal + spreadTotal
        End If

        Return dtWageTotals

    End Function

    ''' <summary>
    ''' Produces one row per staff line with hours and loaded wages per pay-group column over the
    ''' whole period. Afterwards it drops any column pair for which no visible minutes were counted.
    ''' </summary>
    Public Function FillHoursDT(ByVal subCost As clSubmitted, ByVal msDepartmentFilter As List(Of String), ByRef nGrandTotal As Single, ByRef nTotMinutes As Single, Optional ByVal msPayGroupFilter As List(Of String) = Nothing) As DataTable


        Dim dtHoursTotals As DataTable = CreateDTColumns(subCost, False)
        Dim payGroups As clGroups.clPayGroup = subCost.PayGroups
        Dim staff As clStaff = subCost.Staff
        ' FixedMinutes and FixedCosts are indexed by pay-group column. FixedMinutes decides which
        ' column pairs survive the cleanup after the loop.
        Dim FixedCosts(payGroups.Columns.Count - 1) As Single
        Dim FixedMinutes(payGroups.Columns.Count - 1) As Single

        nGrandTotal = 0
        nTotMinutes = 0

        Dim sDayTotal As String = "Total"
        Dim sTotalWage As String = "TotalWage"

        Dim drCurrent As DataRow

        Dim COA As ObsaTo.Core.CustomisedAward = UseCustomisedAwardFromTimesheetOrServer(subCost, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
        For r As Integer = 0 To subCost.Rows.Count - 1
            'If filtering by department then skip if staff not in dept
            If InDepartment(subCost.Rows(r).StaffCode, msDepartmentFilter) Then
                'filtering by pay group?
                If msPayGroupFilter Is Nothing OrElse msPayGroupFilter.Contains(subCost.Rows(r).PayGroup) Then
                    'V1302
                    Dim iindex = staff.IndexOf(subCost.Rows(r).StaffCode, True)
                    If iindex = -1 OrElse Not StaffRosterHelpers.CanViewStaffEntry(modSession.Username, staff(iindex), False, False) Then
                        ' not filtering for that pay group or it is

                        ' filter out all staff that have no values over all 13 days if filtering by department
                        Dim bFound As Boolean = False
                        ' These are per-row totals. bFound records whether any column has positive
                        ' minutes.
                        Dim totalMinutes As Single = 0.0
                        Dim WageTotal As Single = 0.0

                        ' do it by values for one staff on all days
                        ' we need these arrays for the souls purpose to know whether or not to skip empty columns
                        Dim staffMinutes(payGroups.Columns.Count - 1) As Single
                        Dim staffWages(payGroups.Columns.Count - 1) As Single

                        For c As Integer = 0 To payGroups.Columns.Count - 1
                            ' This gives the row's minutes for column c under the department
                            ' filter.
                            staffMinutes(c) = subCost.Rows(r).GetSplitColumnMinutes(c, msDepartmentFilter)

                            ' V1302
                            ' TASK 0003 ADDED RULE USER ONLY HAVE ACCESS TO HQ FINANCIALS IF THEY HAVE A RIGHT TO ADMIN OTHERWISE USE SEE_FINANCIALS
                            If staffMinutes(c) > 0 Then
                                bFound = True
                            End If

                            ' Columns excluded from hours paid still get their own cell but stay
                            ' out of the row's Total.
                            If payGroups.Columns(c).ExclFromHrsPaid = False Then
                                totalMinutes = totalMinutes + staffMinutes(c)                           ' total minutes
                            End If

                            ' Each column's wage is summed across every day of the period before
                            ' the loading is applied once to that sum.
                            For nD As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                                staffWages(c) += subCost.Rows(r).Days(nD).GetColumnWage(c, False, subCost.Columns, COA, Me.msDepartmentFilter)
                            Next

                            ' add the loading
                            staffWages(c) += staffWages(c) * (_comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100)

                            ' Admins with SEE_ADMIN_FINANCIALS get every row's wages and minutes
                            ' added to the totals. SEE_FINANCIALS users get them only for staff
                            ' not found in the list or not hidden from non-admins. Otherwise
                            ' nothing is added to WageTotal, FixedMinutes or FixedCosts.
                            If Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                                ' if admin
                                WageTotal += staffWages(c)
                                FixedMinutes(c) += staffMinutes(c)                      ' management can see wages so no problem giving minutes here too
                                FixedCosts(c) += staffWages(c)
                            ElseIf Access.Allowed(enumUserPerm.SEE_FINANCIALS) AndAlso (iindex = -1 OrElse Not StaffRosterHelpers.IsHiddenFromNonAdmins(staff(iindex))) Then
                                WageTotal += staffWages(c)
                                FixedMinutes(c) += staffMinutes(c)                      ' management can see wages so no problem giving minutes here too
                                FixedCosts(c) += staffWages(c)
                            Else
                                WageTotal += 0.0
                                FixedCosts(c) += 0.0
                            End If
                        Next

                        ' Only rows with positive minutes in some column are added. Their
                        ' WageTotal and minutes still go into the grand totals below either way.
                        If bFound Then
                            ' an actual member of staff has been found
                            drCurrent = dtHoursTotals.NewRow()
                            drCurrent.Item("Staff") = StaffName(staff, True, _comodFiles.LocOpts.ShowSurnameLast, subCost.Rows(r).StaffCode, False, False, "", False)

                            drCurrent.Item("Pay Level") = subCost.Rows(r).PayGroup
                            ' one record per staff
                            For c As Integer = 0 To payGroups.Columns.Count - 1

                                Dim CNM As String = "bud" & c.ToString
                                Dim sCTW As String = "bud" & c.ToString & sTotalWage
                                ' Minutes are shown as hours, for example 90 minutes as 1.5. Zero
                                ' cells are left empty.
                                If Not staffMinutes(c) = 0 Then
                                    drCurrent.Item(CNM) = staffMinutes(c) / 60          ' change minutes into hours
                                End If
                                If Not staffWages(c) = 0 Then

                                    drCurrent.Item(sCTW) = staffWages(c)          ' not hrs

                                End If
                            Next

                            ' Total holds hours from columns that are not excluded; TotalWage
                            ' holds only the wages added under the permission rules above.
                            If totalMinutes <> 0 Then drCurrent.Item(sDayTotal) = totalMinutes / 60

                            If Not WageTotal = 0 Then drCurrent.Item(sTotalWage) = WageTotal

                            dtHoursTotals.Rows.Add(drCurrent)
                        End If              '' found an employee?

                        nGrandTotal = nGrandTotal + WageTotal
                        nTotMinutes = nTotMinutes + totalMinutes
                    End If              'V1302 access
                End If                  'payGroupFilter
            End If                      'department filter
        Next                            ' employee row

        Dim i As Integer
        ' This runs after all rows are added, so removing a column pair also discards any values
        ' rows held in it.
        For i = 0 To payGroups.Columns.Count - 1
            If FixedMinutes(i) = 0 Then
                dtHoursTotals.Columns.Remove("bud" & i.ToString & "TotalWage")
                dtHoursTotals.Columns.Remove("bud" & i.ToString)
            End If
        Next

        ' The spread row is added after the column cleanup, so it is never affected by it.
        If _comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets <> 0 Then
            ' add amount specified to be spread over budget dept
            drCurrent = dtHoursTotals.NewRow()

            With _comodFiles.GlobalSettings.Roster
                ' The full spread amount, rounded to two decimals, goes into both cells here,
                ' unlike the per-day split in FillWagesDT.
                Dim hourlyWageRate As Single = CSng(Math.Round(.SpreadAmountAcrossBudgets, 2))
                Dim wageRate As Single = hourlyWageRate

                drCurrent.Item("Staff") = "Spread Staff"
                drCurrent.Item("Pay Level") = "Theory Hrs"
                drCurrent.Item("Spread Staff") = hourlyWageRate
                ' Total is left blank for the spread row because it has no hours.
                drCurrent.Item("Total") = ""
                drCurrent.Item("TotalWage") = wageRate

                ' The whole spread amount is added to nGrandTotal along with the row.
                dtHoursTotals.Rows.Add(drCurrent)
                nGrandTotal = nGrandTotal + wageRate

            End With
        End If

        Return dtHoursTotals

    End Function

End Class          'uctBudget

End Namespace          'WelroDex
