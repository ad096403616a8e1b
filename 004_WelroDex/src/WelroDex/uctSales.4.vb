Imports wc = WelroDex._comodFiles
Imports ObsaTo

Namespace WelroDex
Partial Public Class uctSales
    Inherits UserControl

    'Has details on each day's sales figures

    Private Sub UpdateActualHoursIntoTable(SalesIndex As Integer)

        'The Sales data for each employee contains only values to write to the table for each day
        'All other column/row values and text are written as part of a calculation
        Dim RowValues As List(Of String)
        Dim TotalActualHours As Double
        Dim SecondWeekActualHours As Double
        Dim DayActualHours As Double
        Dim SecondWeekDayActualHours As Double

        ' Columns are built in this order: 0 label, 1-7 first week days, 8 first week total.
        ' Fortnightly rosters add 9-15 second week days, 16 second week total and 17 grand total.
        ' AddOrUpdateRow picks total styles by these positions, so the order must not change.
        RowValues = New List(Of String)
        RowValues.Add("Actual Hours (/wk):")
        TotalActualHours = 0
        SecondWeekActualHours = 0

        'Add 7 cells for each day's data 
        For I = 0 To 6
            ' The first seven entries are read even on weekly rosters, so a list with fewer than
            ' seven throws here.
            DayActualHours = SalesData(SalesIndex).ActualHours(I)
            RowValues.Add(Format(DayActualHours, "0.00"))
            ' Totals add the unrounded values, so they can differ from the shown cells. Three days
            ' of 1.004 each show 1.00, but the total shows 3.01.
            TotalActualHours += DayActualHours
        Next

        RowValues.Add(Format(TotalActualHours, "0.00"))

        If wc.GarviDex.FortnightlyRoster Then
            ' The second week takes every entry from index 7 on. Only a 14-entry list puts its
            ' totals in columns 16 and 17. With exactly 7 entries the loop adds nothing and the
            ' second week total shows 0.00.
            For J = 7 To SalesData(SalesIndex).ActualHours.Count - 1
                SecondWeekDayActualHours = SalesData(SalesIndex).ActualHours(J)
                RowValues.Add(Format(SecondWeekDayActualHours, "0.00"))
                SecondWeekActualHours += SecondWeekDayActualHours
            Next

            RowValues.Add(Format(SecondWeekActualHours, "0.00"))

            'Add a the actual sales to the end - our Grand total for each Employee
            RowValues.Add(Format(TotalActualHours + SecondWeekActualHours, "0.00"))
        End If

        ' The row is written only after every cell is built, so an error above leaves the grid row
        ' as it was.
        AddOrUpdateRow((SalesIndex * TOTAL_ROWS) + ACTUAL_HOURS_ROW + 1, RowValues, False)
        ' RowValues.Count passes the width actually written: 9 columns for weekly rosters, 18 for
        ' fortnightly.
        StyleGrid(SalesIndex, ACTUAL_HOURS_ROW, RowValues.Count)

    End Sub
    Private Sub UpdateHoursVarianceIntoTable(SalesIndex As Integer)


        Dim RowValues As List(Of String)
        Dim TotalVariance As Double
        Dim SecondWeekVariance As Double
        Dim DayVariance As Double
        Dim SecondWeekDayVariance As Double

        RowValues = New List(Of String)
        RowValues.Add("Hours Variance (/wk):")
        TotalVariance = 0
        SecondWeekVariance = 0

        'Add 7 cells for each day's data 
        For I = 0 To 6
            DayVariance = SalesData(SalesIndex).HoursVariance(I)
            RowValues.Add(Format(DayVariance, "0.00"))
            TotalVariance += DayVariance
        Next

        RowValues.Add(Format(TotalVariance, "0.00"))

        If wc.GarviDex.FortnightlyRoster Then
            For J = 7 To SalesData(SalesIndex).HoursVariance.Count - 1
                SecondWeekDayVariance = SalesData(SalesIndex).HoursVariance(J)
                RowValues.Add(Format(SecondWeekDayVariance, "0.00"))
                SecondWeekVariance += SecondWeekDayVariance
            Next

            RowValues.Add(Format(SecondWeekVariance, "0.00"))

            'Add a the actual sales to the end - our Grand total for each Employee
            RowValues.Add(Format(TotalVariance + SecondWeekVariance, "0.00"))
        End If

        AddOrUpdateRow((SalesIndex * TOTAL_ROWS) + HOURS_VARIANCE_ROW + 1, RowValues, False)
        StyleGrid(SalesIndex, HOURS_VARIANCE_ROW, RowValues.Count)

    End Sub

    Private Sub UpdateProjectedSalesPerLabourHourIntoTable(SalesIndex As Integer)

        'The Sales data for each employee contains only values to write to the table for each day
        'All other column/row values and text are written as part of a calculation
        Dim RowValues As List(Of String)
        Dim TotalProjectedSales As Double
        Dim SecondWeekProjectedSales As Double
        Dim DayProjectedSales As Double
        Dim SecondWeekDayProjectedSales As Double

        RowValues = New List(Of String)
        ' SALES_TXT is placed inside the label, so the label text follows whatever that setting
        ' holds.
        RowValues.Add("Projected " & SALES_TXT & " Per Labour Hour (/wk):")
        TotalProjectedSales = 0
        SecondWeekProjectedSales = 0

        'Add 7 cells for each day's data 
        For I = 0 To 6
            DayProjectedSales = SalesData(SalesIndex).ProjectedSalesPerLabourHour(I)
            RowValues.Add(Format(DayProjectedSales, "0.00"))
            TotalProjectedSales += DayProjectedSales
        Next

        RowValues.Add(Format(TotalProjectedSales, "0.00"))

        If wc.GarviDex.FortnightlyRoster Then
            For J = 7 To SalesData(SalesIndex).ProjectedSalesPerLabourHour.Count - 1
                SecondWeekDayProjectedSales = SalesData(SalesIndex).ProjectedSalesPerLabourHour(J)
                RowValues.Add(Format(SecondWeekDayProjectedSales, "0.00"))
                SecondWeekProjectedSales += SecondWeekDayProjectedSales
            Next

            RowValues.Add(Format(SecondWeekProjectedSales, "0.00"))

            'Add a the actual sales to the end - our Grand total for each Employee
            RowValues.Add(Format(TotalProjectedSales + SecondWeekProjectedSales, "0.00"))
        End If

        AddOrUpdateRow((SalesIndex * TOTAL_ROWS) + PROJECTED_SALES_PER_LABOUR_HOUR_ROW + 1, RowValues, False)
        StyleGrid(SalesIndex, PROJECTED_SALES_PER_LABOUR_HOUR_ROW, RowValues.Count)

    End Sub

    Private Sub UpdateActualSalesPerLabourHourIntoTable(SalesIndex As Integer)

        'The Sales data for each employee contains only values to write to the table for each day
        'All other column/row values and text are written as part of a calculation
        Dim RowValues As List(Of String)
        Dim TotalActualSales As Double
        Dim SecondWeekActualSales As Double
        Dim DayActualSales As Double
        Dim SecondWeekDayActualSales As Double

        RowValues = New List(Of String)
        RowValues.Add("Actual " & SALES_TXT & " Per Labour Hour (/wk):")
        TotalActualSales = 0
        SecondWeekActualSales = 0

        'Add 7 cells for each day's data 
        For I = 0 To 6
            DayActualSales = SalesData(SalesIndex).ActualSalesPerLabourHour(I)
            RowValues.Add(Format(DayActualSales, "0.00"))
            TotalActualSales += DayActualSales
        Next

        RowValues.Add(Format(TotalActualSales, "0.00"))

        If wc.GarviDex.FortnightlyRoster Then
            For J = 7 To SalesData(SalesIndex).ActualSalesPerLabourHour.Count - 1
                SecondWeekDayActualSales = SalesData(SalesIndex).ActualSalesPerLabourHour(J)
                RowValues.Add(Format(SecondWeekDayActualSales, "0.00"))
                SecondWeekActualSales += SecondWeekDayActualSales
            Next

            RowValues.Add(Format(SecondWeekActualSales, "0.00"))

            'Add a the actual sales to the end - our Grand total for each Employee
            RowValues.Add(Format(TotalActualSales + SecondWeekActualSales, "0.00"))
        End If

        AddOrUpdateRow((SalesIndex * TOTAL_ROWS) + ACTUAL_SALES_PER_LABOUR_HOUR_ROW + 1, RowValues, False)
        StyleGrid(SalesIndex, ACTUAL_SALES_PER_LABOUR_HOUR_ROW, RowValues.Count)

    End Sub

    Private Sub UpdateSalesPerLabourHourVarianceHourIntoTable(SalesIndex As Integer)

        Dim RowValues As List(Of String)
        Dim TotalVariance As Double
        Dim SecondWeekVariance As Double
        Dim DayVariance As Double
        Dim SecondWeekDayVariance As Double

        RowValues = New List(Of String)
        RowValues.Add(SALES_TXT & " Per Labour Hour Variance (/wk):")
        TotalVariance = 0
        SecondWeekVariance = 0

        'Add 7 cells for each day's data 
        For I = 0 To 6
            DayVariance = SalesData(SalesIndex).SalesPerLabourHourVariance(I)
            RowValues.Add(Format(DayVariance, "0.00"))
            TotalVariance += DayVariance
        Next

        RowValues.Add(Format(TotalVariance, "0.00"))

        If wc.GarviDex.FortnightlyRoster Then
            For J = 7 To SalesData(SalesIndex).SalesPerLabourHourVariance.Count - 1
                SecondWeekDayVariance = SalesData(SalesIndex).SalesPerLabourHourVariance(J)
                RowValues.Add(Format(SecondWeekDayVariance, "0.00"))
                SecondWeekVariance += SecondWeekDayVariance
            Next

            RowValues.Add(Format(SecondWeekVariance, "0.00"))

            'Add a the actual sales to the end - our Grand total for each Employee
            RowValues.Add(Format(TotalVariance + SecondWeekVariance, "0.00"))
        End If

        StyleGrid(SalesIndex, SALES_PER_LABOUR_HOUR_VARIANCE_ROW, RowValues.Count)
        AddOrUpdateRow((SalesIndex * TOTAL_ROWS) + SALES_PER_LABOUR_HOUR_VARIANCE_ROW + 1, RowValues, False)

    End Sub
    ''' <summary>
    ''' Column 0 is the label and is written as given. Every column from 1 goes through
    ''' FormattedCellValue.
    ''' </summary>
    Private Sub AddOrUpdateRow(RowIndex As Integer, RowData As List(Of String), IsPercentageRow As Boolean)

        grdSales(RowIndex, 0) = RowData(0)

        ' On percentage rows each cell's text is compared to numbers, so the text is converted to
        ' a number first. Text from column 1 on must therefore read as a number, or the comparison
        ' throws.
        For I = 1 To RowData.Count - 1
            grdSales(RowIndex, I) = FormattedCellValue(RowIndex, RowData(I))

            'If this was a percentage row
            If IsPercentageRow Then
                'And the value was positive, larger than 0 and is greater than our tolerance
                If RowData(I) > 0 AndAlso RowData(I) > wc.SiteSettings.WagePercentTolerance Then
                    'Highlight the cell if this setting is turned on
                    If wc.SiteSettings.HighlightAboveWageTolerance Then
                        Select Case I
                            ' These are the first week, second week and grand total columns, which
                            ' get the total highlight style instead of the day style.
                            Case 8, 16, 17
                                grdSales.SetCellStyle(RowIndex, I, grdSales.Styles("HighlightTotal"))
                            Case Else
                                grdSales.SetCellStyle(RowIndex, I, grdSales.Styles("Highlight"))
                        End Select

                    End If
                End If
            End If
        Next

    End Sub
End Class
End Namespace
