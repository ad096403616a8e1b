' Builds four rows of the sales grid for one sales entry: projected wage percentage, actual wage
' percentage, wage-percentage variance and rostered hours. Each Update routine reads the entry's
' daily arrays from SalesData. It collects a label, seven first-week values and a weekly total
' into a string list, then adds second-week days, a second-week total and a fortnight total when
' the roster is fortnightly. The list goes to AddOrUpdateRow and then StyleGrid. ShowSalesPcnt is
' checked once per routine, and when it is false every percentage cell is written as a formatted
' zero, while rostered hours always show.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Decides whether wage percentages may be shown: users with SEE_FINANCIALS always see them.
    ''' Users without it see them only when their username is in
    ''' SitesToShowSalesPcntWithNoFinancialAccess and they also hold SHOW_SALES_PERCENTAGE, so list
    ''' membership alone is not enough.
    ''' </summary>
    Private Function ShowSalesPcnt() As Boolean
        Dim result As Boolean

        ' Defaults to hidden, so any user who matches neither branch gets False.
        result = False
        'always show if user may see financials
        If IsAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS) Then
            result = True
        ElseIf SitesToShowSalesPcntWithNoFinancialAccess.Contains(modSession.Username) Then
            'no financial access - show only if in list and sales percentage allowed
            If _comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) Then
                result = True
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Fills the projected wage percentage row for the sales entry at SalesIndex, using the
    ''' ProjectedWagePercent, ProjectedSales and ProjectedWages arrays of SalesData(SalesIndex).
    ''' </summary>
    Private Sub UpdateProjectedWagePercentIntoTable(ByVal SalesIndex As Integer)
        Dim rosterIndex As Integer
        Dim reportIndex As Integer
        Dim lastIndex As Integer
        Dim rowValues As List(Of String)
        Dim showPcnt As Boolean
        Dim totalProjectedWage As Double
        Dim totalProjectedSales As Double
        Dim totalProjectedWageWeek2 As Double
        Dim totalProjectedSalesWeek2 As Double
        Dim wagePercent As Double
        Dim dailyWagePercent As Double
        Dim weeklyWagePercent As Double
        Dim week2WagePercent As Double
        Dim totalWagePercent As Double

        rowValues = New List(Of String)
        ' The first cell is the row label; day cells follow from position 1.
        rowValues.Add(StringTable.StringTable.GetMessageText(522722))

        totalProjectedSales = 0
        totalProjectedWage = 0
        totalProjectedSalesWeek2 = 0
        totalProjectedWageWeek2 = 0

        ' Read once so every cell in the row follows the same permission decision.
        showPcnt = ShowSalesPcnt()

        'first week
        For rosterIndex = 0 To 6
            wagePercent = 0
            ' Hidden percentages still produce a cell holding a formatted zero, which keeps the
            ' column count the same for every user.
            If showPcnt Then wagePercent = SalesData(SalesIndex).ProjectedWagePercent(rosterIndex)
            rowValues.Add(CStr(FormatValue(wagePercent, GetResourceString(1008350))))
            ' Sales and wages are summed even when percentages are hidden; only the displayed
            ' results are zeroed.
            totalProjectedSales += SalesData(SalesIndex).ProjectedSales(rosterIndex)
            totalProjectedWage += SalesData(SalesIndex).ProjectedWages(rosterIndex)
        Next

        weeklyWagePercent = 0
        ' The weekly figure is derived from summed wages and summed sales, not from the seven
        ' daily percentages, so it can differ from their average.
        If showPcnt Then weeklyWagePercent = CalculateWagePercentage(totalProjectedWage, totalProjectedSales)
        rowValues.Add(Format(weeklyWagePercent, CStr(GetResourceString(1008350))))

        'fortnightly - second week
        If _comodFiles.GarviDex.FortnightlyRoster Then
            ' The second week runs from index 7 to the last stored value. With 14 values this
            ' covers days 7 to 13. With only 7 values the loop is skipped, but the week-two and
            ' fortnight totals are still appended.
            lastIndex = CountValues(SalesData(SalesIndex).ProjectedWagePercent) - 1
            For reportIndex = 7 To lastIndex
                dailyWagePercent = 0
                If showPcnt Then dailyWagePercent = SalesData(SalesIndex).ProjectedWagePercent(reportIndex)
                rowValues.Add(CStr(FormatValue(dailyWagePercent, StringTable.StringTable.GetMessageText(1008350))))
                totalProjectedSalesWeek2 += SalesData(SalesIndex).ProjectedSales(reportIndex)
                totalProjectedWageWeek2 += SalesData(SalesIndex).ProjectedWages(reportIndex)
            Next

            week2WagePercent = 0
            If showPcnt Then week2WagePercent = CalculateWagePercentage(totalProjectedWageWeek2, totalProjectedSalesWeek2)
            rowValues.Add(CStr(FormatValue(week2WagePercent, GetResourceString(1008350))))

            'fortnight total
            totalWagePercent = 0
            ' The fortnight percentage recombines both weeks' raw sums rather than combining the
            ' two weekly percentages.
            If showPcnt Then totalWagePercent = CalculateWagePercentage(totalProjectedWage + totalProjectedWageWeek2, totalProjectedSales + totalProjectedSalesWeek2)
            rowValues.Add(Format(totalWagePercent, CStr(GetResourceString(1008350))))
        End If

        'AddOrUpdateRow is really a wrapper to add/update $ signs, so if passing in the row from stored
        'data then calls this function to take care of adding $ signs. So if you pass in a wage percent + $ signs
        'then it comes out with' $ $. So to bypass this, set first param to false - otherwise the true default
        'assumes a flag for every field in the row for whether to add the dollar sign or not.
        AddOrUpdateRow(SalesIndex * TOTAL_ROWS + PROJECTED_WAGE_PERCENT_ROW + 1, rowValues, True)
        ' The count passed here is the full cell count, label included: 9 for a weekly roster, or
        ' 18 for a fortnight with 14 daily values.
        StyleGrid(SalesIndex, PROJECTED_WAGE_PERCENT_ROW, rowValues.Count)
    End Sub

    ''' <summary>
    ''' Fills the actual wage percentage row in the same layout as the projected row, using the
    ''' ActualWagePercent, ActualSales and ActualWages arrays.
    ''' </summary>
    Private Sub UpdateActualWagePercentIntoTable(ByVal SalesIndex As Integer)
        Dim rosterIndex As Integer
        Dim reportIndex As Integer
        Dim lastIndex As Integer
        Dim showPcnt As Boolean
        Dim rowValues As List(Of String)
        Dim totalActualWage As Double
        Dim totalActualSales As Double
        Dim totalActualWageWeek2 As Double
        Dim totalActualSalesWeek2 As Double
        Dim wagePercent As Double
        Dim dailyWagePercent As Double
        Dim weeklyWagePercent As Double
        Dim week2WagePercent As Double
        Dim totalWagePercent As Double

        rowValues = New List(Of String)
        rowValues.Add(CStr(GetResourceString(1008474)))
        totalActualSales = 0
        totalActualWage = 0
        totalActualSalesWeek2 = 0
        totalActualWageWeek2 = 0

        ' One permission check governs the daily, weekly, week-two and fortnight cells alike.
        showPcnt = ShowSalesPcnt()

        'first week
        For rosterIndex = 0 To 6
            wagePercent = 0
            If showPcnt Then wagePercent = SalesData(SalesIndex).ActualWagePercent(rosterIndex)
            rowValues.Add(CStr(FormatValue(wagePercent, StringTable.StringTable.GetMessageText(1008350))))
            totalActualSales += SalesData(SalesIndex).ActualSales(rosterIndex)
            totalActualWage += SalesData(SalesIndex).ActualWages(rosterIndex)
        Next 'rosterIndex

        weeklyWagePercent = 0
        ' As with projections, the weekly actual percentage comes from the week's total wages and
        ' sales.
        If showPcnt Then weeklyWagePercent = CalculateWagePercentage(totalActualWage, totalActualSales)
        rowValues.Add(CStr(FormatValue(weeklyWagePercent, GetResourceString(1008350))))

        'fortnightly - second week
        If _comodFiles.GarviDex.FortnightlyRoster Then
            ' The second-week length is taken from ActualWagePercent, so ActualSales and
            ' ActualWages must hold at least that many entries.
            lastIndex = SalesData(SalesIndex).ActualWagePercent.Count - 1
            For reportIndex = 7 To lastIndex
                dailyWagePercent = 0
                If showPcnt Then dailyWagePercent = SalesData(SalesIndex).ActualWagePercent(reportIndex)
                rowValues.Add(CStr(FormatValue(dailyWagePercent, GetResourceString(1008350))))
                totalActualSalesWeek2 += SalesData(SalesIndex).ActualSales(reportIndex)
                totalActualWageWeek2 += SalesData(SalesIndex).ActualWages(reportIndex)
            Next

            week2WagePercent = 0
            If showPcnt Then week2WagePercent = CalculateWagePercentage(totalActualWageWeek2, totalActualSalesWeek2)
            rowValues.Add(CStr(FormatValue(week2WagePercent, StringTable.StringTable.GetMessageText(1008350))))

            'fortnight total
            totalWagePercent = 0
            ' The fortnight actual percentage is calculated from combined two-week totals.
            If showPcnt Then totalWagePercent = CalculateWagePercentage(totalActualWage + totalActualWageWeek2, totalActualSales + totalActualSalesWeek2)
            rowValues.Add(CStr(FormatValue(totalWagePercent, GetResourceString(1008350))))
        End If

        ' The grid row is the entry's block offset (SalesIndex times TOTAL_ROWS) plus this row's
        ' position plus one, so each sales entry owns a contiguous block of TOTAL_ROWS rows.
        AddOrUpdateRow(SalesIndex * TOTAL_ROWS + ACTUAL_WAGE_PERCENT_ROW + 1, rowValues, True)
        StyleGrid(SalesIndex, ACTUAL_WAGE_PERCENT_ROW, CountStrings(rowValues))

    End Sub

    ''' <summary>
    ''' Fills the variance row: daily cells come straight from WagePercentVariance, while the weekly
    ''' and fortnight cells are recomputed as actual percentage minus projected percentage from
    ''' summed figures.
    ''' </summary>
    Private Sub UpdateWagePercentVarianceIntoTable(ByVal SalesIndex As Integer)
        Dim rosterIndex As Integer
        Dim reportIndex As Integer
        Dim lastIndex As Integer
        Dim wagePercentVariance As Double
        Dim showPcnt As Boolean
        Dim totalProjectedWage As Double
        Dim totalProjectedSales As Double
        Dim totalActualWage As Double
        Dim totalActualSales As Double
        Dim totalProjectedWageWeek2 As Double
        Dim totalProjectedSalesWeek2 As Double
        Dim totalActualWageWeek2 As Double
        Dim totalActualSalesWeek2 As Double
        Dim actualWagePercent As Double
        Dim projectedWagePercent As Double
        Dim actualWagePercentWeek2 As Double
        Dim projectedWagePercentWeek2 As Double
        Dim weeklyVariance As Double
        Dim week2Variance As Double
        Dim totalVariance As Double
        Dim rowValues As List(Of String)

        rowValues = New List(Of String)
        rowValues.Add(CStr(GetResourceString(1008504)))
        totalProjectedSales = 0
        totalProjectedWage = 0
        totalProjectedSalesWeek2 = 0
        totalProjectedWageWeek2 = 0
        totalActualSales = 0
        totalActualWage = 0
        totalActualSalesWeek2 = 0
        totalActualWageWeek2 = 0

        showPcnt = ShowSalesPcnt()

        'first week
        For rosterIndex = 0 To 6
            wagePercentVariance = 0
            ' Daily variances are taken as stored; only the totals are derived in this routine.
            If showPcnt Then wagePercentVariance = SalesData(SalesIndex).WagePercentVariance(rosterIndex)
            rowValues.Add(Format(wagePercentVariance, StringTable.StringTable.GetMessageText(1008350)))
            totalProjectedSales += SalesData(SalesIndex).ProjectedSales(rosterIndex)
            totalProjectedWage += SalesData(SalesIndex).ProjectedWages(rosterIndex)
            totalActualSales += SalesData(SalesIndex).ActualSales(rosterIndex)
            totalActualWage += SalesData(SalesIndex).ActualWages(rosterIndex)
        Next

        ' Both percentages are computed regardless of permission; only the subtraction result is
        ' gated below.
        actualWagePercent = CalculateWagePercentage(totalActualWage, totalActualSales)
        projectedWagePercent = CalculateWagePercentage(totalProjectedWage, totalProjectedSales)
        weeklyVariance = 0
        ' A positive result means actual wages ran above projection. For example, 31.5 actual
        ' minus 30 projected gives 1.5.
        If showPcnt Then weeklyVariance = actualWagePercent - projectedWagePercent
        rowValues.Add(Format(weeklyVariance, StringTable.StringTable.GetMessageText(1008350)))

        'fortnightly - second week
        If _comodFiles.GarviDex.FortnightlyRoster Then
            ' Loop length follows ActualWagePercent, yet the loop also indexes WagePercentVariance
            ' and the projected arrays, so all must be at least this long.
            lastIndex = CountValues(SalesData(SalesIndex).ActualWagePercent) - 1
            For reportIndex = 7 To lastIndex
                wagePercentVariance = 0
                If showPcnt Then wagePercentVariance = SalesData(SalesIndex).WagePercentVariance(reportIndex)
                rowValues.Add(CStr(FormatValue(wagePercentVariance, GetResourceString(1008350))))
                totalProjectedSalesWeek2 += SalesData(SalesIndex).ProjectedSales(reportIndex)
                totalProjectedWageWeek2 += SalesData(SalesIndex).ProjectedWages(reportIndex)
                totalActualSalesWeek2 += SalesData(SalesIndex).ActualSales(reportIndex)
                totalActualWageWeek2 += SalesData(SalesIndex).ActualWages(reportIndex)
            Next

            actualWagePercentWeek2 = CalculateWagePercentage(totalActualWageWeek2, totalActualSalesWeek2)
            projectedWagePercentWeek2 = CalculateWagePercentage(totalProjectedWageWeek2, totalProjectedSalesWeek2)
            week2Variance = 0
            If showPcnt Then week2Variance = actualWagePercentWeek2 - projectedWagePercentWeek2
            rowValues.Add(Format(week2Variance, StringTable.StringTable.GetMessageText(1008350)))

            'fortnight variance is actuals minus projected over both weeks
            totalVariance = 0
            ' The fortnight variance subtracts two percentages, each built from four summed values
            ' spanning both weeks. It is not the sum of the two weekly variances.
            If showPcnt Then totalVariance = CalculateWagePercentage(totalActualWage + totalActualWageWeek2, totalActualSales + totalActualSalesWeek2) - CalculateWagePercentage(totalProjectedWage + totalProjectedWageWeek2, totalProjectedSales + totalProjectedSalesWeek2)
            rowValues.Add(Format(totalVariance, CStr(GetResourceString(1008350))))
        End If

        ' Unlike the two percentage rows, this call passes False as the last argument.
        AddOrUpdateRow(SalesIndex * TOTAL_ROWS + WAGE_PERCENT_VARIANCE_ROW + 1, rowValues, False)
        StyleGrid(SalesIndex, WAGE_PERCENT_VARIANCE_ROW, CountStrings(rowValues))

    End Sub

    ''' <summary>
    ''' Fills the rostered hours row from RosteredHours. Hours are not financial, so this row
    ''' ignores ShowSalesPcnt and always shows real values.
    ''' </summary>
    Private Sub UpdateRosteredHoursIntoTable(ByVal SalesIndex As Integer)
        Dim rosterIndex As Integer
        Dim reportIndex As Integer
        Dim lastIndex As Integer
        Dim rosteredHours As Double
        Dim dailyRosteredHours As Double
        Dim totalRosteredHours As Double
        Dim totalRosteredHoursWeek2 As Double
        Dim rowValues As List(Of String)

        rowValues = New List(Of String)
        rowValues.Add(CStr(GetResourceString(500112)))
        totalRosteredHours = 0
        totalRosteredHoursWeek2 = 0

        'first week
        For rosterIndex = 0 To 6
            ' Each day's hours are both shown and added to the weekly total, so the total matches
            ' the displayed cells.
            rosteredHours = SalesData(SalesIndex).RosteredHours(rosterIndex)
            rowValues.Add(Format(rosteredHours, CStr(GetResourceString(1008350))))
            totalRosteredHours += rosteredHours
        Next

        ' The weekly total is a plain sum of the seven day values. For example, 8, 8, 0, 6, 6, 4
        ' and 0 hours give 32.
        rowValues.Add(CStr(FormatValue(totalRosteredHours, GetResourceString(1008350))))

        'fortnightly
        If _comodFiles.GarviDex.FortnightlyRoster Then
            ' The second-week range depends on how many values RosteredHours holds, as in the
            ' percentage rows.
            lastIndex = CountValues(SalesData(SalesIndex).RosteredHours) - 1
            For reportIndex = 7 To lastIndex
                dailyRosteredHours = SalesData(SalesIndex).RosteredHours(reportIndex)
                rowValues.Add(CStr(FormatValue(dailyRosteredHours, StringTable.StringTable.GetMessageText(1008350))))
                totalRosteredHoursWeek2 += dailyRosteredHours
            Next
            rowValues.Add(CStr(FormatValue(totalRosteredHoursWeek2, StringTable.StringTable.GetMessageText(1008350))))

            'fortnight total
            rowValues.Add(CStr(FormatValue(totalRosteredHours + totalRosteredHoursWeek2, GetResourceString(1008350))))
        End If

        ' The target row index is computed like the other rows, using ROSTERED_HOURS_ROW as this
        ' row's position in the entry's block.
        AddOrUpdateRow(SalesIndex * TOTAL_ROWS + ROSTERED_HOURS_ROW + 1, rowValues, False)
        StyleGrid(SalesIndex, ROSTERED_HOURS_ROW, CountStrings(rowValues))

    End Sub
End Class
End Namespace
