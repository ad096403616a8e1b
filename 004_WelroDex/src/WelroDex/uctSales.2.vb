' Builds the six text rows of the sales grid for one sales entry: projected, actual and variance
' sales, then projected, actual and variance wages. Each method reads one array of
' SalesData(SalesIndex), formats the first seven values as money and appends their week total. On
' a fortnightly roster it also appends every value from index 7 onward, their subtotal and a grand
' total. Each row is written through AddOrUpdateRow at SalesIndex * TOTAL_ROWS plus that row's
' constant plus one, so every entry owns its own block of rows. The three wage rows show zero
' unless the user has SEE_FINANCIALS.
Imports System.Xml.Serialization
Imports SolriNia.BridaToAPI
Imports ObsaTo.ObsaTo0
Imports System.ServiceModel

Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl

#Region "Sales Table"

    ''' <summary>
    ''' Only the projected sales label can carry the department name; the actual and variance sales
    ''' rows always use the generic label.
    ''' </summary>
    Private Sub UpdateProjectedSalesIntoTable(SalesIndex As Integer)

        Dim line As List(Of String)
        Dim WeeklySales As Double

        line = New List(Of String)
        ' The department name is used only when departments exist and the site setting splits
        ' sales by department; otherwise the resource format string is filled with SALES_TXT.
        If _comodFiles.GarviDex.Departments.Count > 0 AndAlso _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
            line.Add(String.Format("{0} ({1})", SalesData(SalesIndex).DepartmentName, SALES_TXT))
        Else
            line.Add(String.Format(My.Resources.KPA_COLUMN_NAME, SALES_TXT))
        End If

        ' Indexes 0 to 6 are read unconditionally, so each sales array needs at least seven
        ' entries or indexing throws.
        For Day As Integer = 0 To 6

            Dim Value As Double = SalesData(SalesIndex).ProjectedSales(Day)

            line.Add(Format(Value, MONEY_FORMAT))

            ' The total adds the raw doubles, not the formatted strings, so it is not affected by
            ' rounding in the displayed cells.
            WeeklySales += Value
        Next

        line.Add(Format(WeeklySales, MONEY_FORMAT))
        If _comodFiles.GarviDex.FortnightlyRoster Then
            Dim SundayValue = 0.0
            ' If the array holds exactly seven values, the loop below runs zero times, SundayValue
            ' stays 0 and both added totals equal the first-week total.
            Dim LastSale As Integer = SalesData(SalesIndex).ProjectedSales.Count - 1
            For Sale As Integer = 7 To LastSale
                Dim Value As Double = SalesData(SalesIndex).ProjectedSales(Sale)
                SundayValue += Value
                line.Add(Format(Value, MONEY_FORMAT))
            Next
            ' Despite its name, SundayValue is the sum of every value from index 7 to the end,
            ' which is the second week's total.
            line.Add(Format(SundayValue, MONEY_FORMAT))
            line.Add(Format(WeeklySales + SundayValue, MONEY_FORMAT))
        End If
        ' The row index puts each entry in its own block: for example, with SalesIndex 1, a block
        ' size of 6 and a row constant of 2, the row is 1*6+2+1 = 9. The +1 skips one leading row.
        AddOrUpdateRow((SalesIndex * TOTAL_ROWS) + PROJECTED_SALES_ROW + 1, line, False)

        ' Passing line.Count lets the styling cover every cell built. A weekly row has 9 cells:
        ' label, 7 days and total. A 14-value fortnightly row has 18 cells: 9 + 7 + subtotal +
        ' grand total.
        StyleSales(SalesIndex, PROJECTED_SALES_ROW, line.Count)

    End Sub

    ''' <summary>
    ''' Same layout as the projected sales row, but read from ActualSales.
    ''' </summary>
    Private Sub UpdateActualSalesIntoTable(SalesIndex As Integer)

        Dim line As List(Of String)
        Dim WeeklySales As Double

        line = New List(Of String)
        line.Add(String.Format(My.Resources.KPA_COLUMN_NAME, SALES_TXT))

        For Day As Integer = 0 To 6

            Dim Value As Double = SalesData(SalesIndex).ActualSales(Day)

            line.Add(Format(Value, MONEY_FORMAT))

            WeeklySales += Value
        Next

        line.Add(Format(WeeklySales, MONEY_FORMAT))
        If _comodFiles.GarviDex.FortnightlyRoster Then
            Dim SundayValue = 0.0
            Dim LastSale As Integer = SalesData(SalesIndex).ActualSales.Count - 1
            For Sale As Integer = 7 To LastSale
                Dim Value As Double = SalesData(SalesIndex).ActualSales(Sale)
                SundayValue += Value
                line.Add(Format(Value, MONEY_FORMAT))
            Next
            line.Add(Format(SundayValue, MONEY_FORMAT))
            line.Add(Format(WeeklySales + SundayValue, MONEY_FORMAT))
        End If
        AddOrUpdateRow((SalesIndex * TOTAL_ROWS) + ACTUAL_SALES_ROW + 1, line, False)

        StyleSales(SalesIndex, ACTUAL_SALES_ROW, line.Count)

    End Sub

    ''' <summary>
    ''' Reads the stored SalesVariance values rather than computing projected minus actual here, and
    ''' styles the row with StyleGrid instead of StyleSales.
    ''' </summary>
    Private Sub UpdateSalesVarianceIntoTable(SalesIndex As Integer)

        Dim line As List(Of String)
        Dim WeeklySales As Double
        line = New List(Of String)
        ' The label is built by concatenation, not through the resource format string used by the
        ' other sales rows.
        line.Add(SALES_TXT & My.Resources.VARIANCE)

        For Day As Integer = 0 To 6

            Dim Value As Double = SalesData(SalesIndex).SalesVariance(Day)

            line.Add(Format(Value, MONEY_FORMAT))

            WeeklySales += Value
        Next

        line.Add(Format(WeeklySales, MONEY_FORMAT))

        If _comodFiles.GarviDex.FortnightlyRoster Then
            '-- work out variance for week
            Dim SundayValue = 0.0
            Dim LastSale As Integer = SalesData(SalesIndex).SalesVariance.Count - 1
            For Sale As Integer = 7 To LastSale
                Dim Value As Double = SalesData(SalesIndex).SalesVariance(Sale)
                SundayValue += Value
                line.Add(Format(Value, MONEY_FORMAT))
            Next
            line.Add(Format(SundayValue, MONEY_FORMAT))
            line.Add(Format(WeeklySales + SundayValue, MONEY_FORMAT))
        End If
        AddOrUpdateRow((SalesIndex * TOTAL_ROWS) + SALES_VARIANCE_ROW + 1, line, False)
        StyleGrid(SalesIndex, SALES_VARIANCE_ROW, line.Count)
    End Sub

    ''' <summary>
    ''' Wage rows repeat the sales layout but mask values by permission.
    ''' </summary>
    Private Sub UpdateProjectedWagesIntoTable(SalesIndex As Integer)

        Dim line As List(Of String)
        Dim WeeklyWages As Double
        line = New List(Of String)
        line.Add(My.Resources.PROJECTED_WAGES)
        For Day As Integer = 0 To 6

            Dim Value As Double = SalesData(SalesIndex).ProjectedWages(Day)
            ' Permission is checked for each value. A masked value is set to 0 before it is added,
            ' so the totals also show zero rather than revealing the hidden sum.
            If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                Value = 0
            End If
            line.Add(Format(Value, MONEY_FORMAT))

            WeeklyWages += Value
        Next

        line.Add(Format(WeeklyWages, MONEY_FORMAT))

        If _comodFiles.GarviDex.FortnightlyRoster Then
            Dim SundayValue = 0.0
            Dim LastProjectedWage As Integer = SalesData(SalesIndex).ProjectedWages.Count - 1
            For Wage As Integer = 7 To LastProjectedWage
                Dim Value As Double = SalesData(SalesIndex).ProjectedWages(Wage)
                ' The same masking applies to the second-week values, keeping the subtotal and
                ' grand total consistent with the visible cells.
                If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                    Value = 0
                End If
                line.Add(Format(Value, MONEY_FORMAT))
                SundayValue += Value
            Next
            line.Add(Format(SundayValue, MONEY_FORMAT))
            line.Add(Format(WeeklyWages + SundayValue, MONEY_FORMAT))
        End If
        AddOrUpdateRow((SalesIndex * TOTAL_ROWS) + PROJECTED_WAGES_ROW + 1, line, False)
        StyleGrid(SalesIndex, PROJECTED_WAGES_ROW, line.Count)
    End Sub

    ''' <summary>
    ''' Same as the projected wages row, but read from ActualWages.
    ''' </summary>
    Private Sub UpdateActualWagesIntoTable(SalesIndex As Integer)

        Dim line As List(Of String)
        Dim WeeklyWages As Double
        line = New List(Of String)
        line.Add(My.Resources.ACTUAL_WAGES)
        For Day As Integer = 0 To 6

            Dim Value As Double = SalesData(SalesIndex).ActualWages(Day)
            If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                Value = 0
            End If
            line.Add(Format(Value, MONEY_FORMAT))

            WeeklyWages += Value
        Next
        line.Add(Format(WeeklyWages, MONEY_FORMAT))

        If _comodFiles.GarviDex.FortnightlyRoster Then
            Dim SundayValue = 0.0

            Dim LastWage As Integer = SalesData(SalesIndex).ActualWages.Count - 1
            For Wage As Integer = 7 To LastWage
                Dim Value As Double = SalesData(SalesIndex).ActualWages(Wage)
                If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                    Value = 0
                End If
                line.Add(Format(Value, MONEY_FORMAT))
                SundayValue += Value
            Next
            line.Add(Format(SundayValue, MONEY_FORMAT))
            line.Add(Format(WeeklyWages + SundayValue, MONEY_FORMAT))
        End If
        AddOrUpdateRow((SalesIndex * TOTAL_ROWS) + ACTUAL_WAGES_ROW + 1, line, False)
        StyleGrid(SalesIndex, ACTUAL_WAGES_ROW, line.Count)

    End Sub

    ''' <summary>
    ''' Same as the other wage rows, but read from WagesVariance.
    ''' </summary>
    Private Sub UpdateWagesVarianceIntoTable(SalesIndex As Integer)

        Dim line As List(Of String)
        Dim WeeklyWages As Double
        ' SundayValue is declared outside the fortnightly branch here; it is only added to and
        ' shown inside that branch, so the result matches the other rows.
        Dim SundayValue = 0.0

        line = New List(Of String)
        line.Add(My.Resources.VARIANCE)

        For Day As Integer = 0 To 6
            Dim Value As Double = SalesData(SalesIndex).WagesVariance(Day)
            If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                Value = 0
            End If
            line.Add(Format(Value, MONEY_FORMAT))

            WeeklyWages += Value
        Next

        line.Add(Format(WeeklyWages, MONEY_FORMAT))

        If _comodFiles.GarviDex.FortnightlyRoster Then
            '-- work out variance for week
            Dim LastWage As Integer = SalesData(SalesIndex).WagesVariance.Count - 1
            For Wage As Integer = 7 To LastWage
                Dim Value As Double = SalesData(SalesIndex).WagesVariance(Wage)
                If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                    Value = 0
                End If
                line.Add(Format(Value, MONEY_FORMAT))
                SundayValue += Value
            Next
            line.Add(Format(SundayValue, MONEY_FORMAT))
            line.Add(Format(WeeklyWages + SundayValue, MONEY_FORMAT))
        End If
        ' The Boolean argument is False in every call in this region, so all six rows are written
        ' the same way.
        AddOrUpdateRow((SalesIndex * TOTAL_ROWS) + WAGES_VARIANCE_ROW + 1, line, False)
        StyleGrid(SalesIndex, WAGES_VARIANCE_ROW, line.Count)

    End Sub

#End Region

End Class
End Namespace
