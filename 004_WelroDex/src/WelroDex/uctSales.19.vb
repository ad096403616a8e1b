' Fills derived rows of the sales grid. UpdateVarianceValues writes three variance rows (sales,
' wages, wage percent) for each data column. Each value is the difference between the two rows
' directly above it, formatted by FormattedCellValue for the target row. _RecalcPercentage runs
' _CalcPercent for the given column, then again for the PROFIT_CENTER_ID and MO_CNT columns when
' the grid has them.
Namespace WelroDex
Partial Public Class uctSales
    Inherits UserControl

    ''' <summary>
    ''' Each target row is RowIndex plus its offset constant plus the fixed header rows. For
    ''' example, RowIndex 3 with offset 2 and one fixed row gives row 6, which receives row 4 minus
    ''' row 5.
    ''' </summary>
    Private Sub UpdateVarianceValues(ByVal RowIndex As Integer)
        'We got 6 sets of values to add...

        Dim WageIst As Integer
        Dim WAge_Pcnt_Ist As Integer
        Dim u As Utils
        Dim SalesColIndx As Integer
        Dim wageTotal As Single
        Dim wageTotalV As Single
        Dim salesTotal As Single
        Dim salesTotalV As Single
        Dim wagePcntTotal As Single
        Dim wagePcntTotalV As Single

        'Get Sales row
        SalesColIndx = RowIndex + SALES_VARIANCE_LINE_OFFSET + grdSales.Rows.Fixed

        'Get Wages rows
        WageIst = RowIndex + WAGES_VARIANCE_LINE_OFFSET + grdSales.Rows.Fixed
        WAge_Pcnt_Ist = RowIndex + WAGE_PCNT_VARIANCE_LINE_OFFSET + grdSales.Rows.Fixed

        u = New Utils

        ' Leaves the grid unchanged when the sales or wages target row would be negative.
        If SalesColIndx < 0 Then Exit Sub
        If WageIst < 0 Then Exit Sub
        If WAge_Pcnt_Ist < -1 Then Exit Sub

        For Col_idx As Integer = grdSales.Cols.Fixed To grdSales.Cols.Count - 1

            salesTotal = 0 : salesTotalV = 0 : wageTotal = 0 : wageTotalV = 0 : wagePcntTotal = 0 : wagePcntTotalV = 0

            salesTotal = u.ToDbl(grdSales.Rows(SalesColIndx - 2).Item(Col_idx))
            salesTotalV = u.ToDbl(grdSales.Rows(SalesColIndx - 1).Item(Col_idx))

            wageTotal = u.ToDbl(grdSales.Rows(WageIst - 2).Item(Col_idx))
            wageTotalV = u.ToDbl(grdSales.Rows(WageIst - 1).Item(Col_idx))

            wagePcntTotal = u.ToDbl(grdSales.Rows(WAge_Pcnt_Ist - 2).Item(Col_idx))
            wagePcntTotalV = u.ToDbl(grdSales.Rows(WAge_Pcnt_Ist - 1).Item(Col_idx))

            ' For example, 1200 in the first source row and 1000 in the second gives 200. A first
            ' row lower than the second gives a negative variance.
            grdSales.Rows(SalesColIndx).Item(Col_idx) = FormattedCellValue(SalesColIndx, salesTotal - salesTotalV)
            grdSales.Rows(WageIst).Item(Col_idx) = FormattedCellValue(WageIst, wageTotal - wageTotalV)
            grdSales.Rows(WAge_Pcnt_Ist).Item(Col_idx) = FormattedCellValue(WAge_Pcnt_Ist, wagePcntTotal - wagePcntTotalV)

        Next

    End Sub

    Private Sub _RecalcPercentage(ByVal TopRowIndex As Integer, _
                                  ByVal WageLineOffset As Integer, _
                                  ByVal SalesLineOffset As Integer, _
                                  ByVal PCLineOffset As Integer, _
                                  ByVal Actual_ColIndex As Integer)

        Dim colIndex As Integer
        Dim rowIndex As Integer
        Dim pcIndex As Integer

        ' IndexOf gives -1 for a column name the grid lacks, and the checks below use that to skip
        ' _CalcPercent.
        colIndex = grdSales.Cols.IndexOf("MO_COUNT")
        rowIndex = grdSales.Cols.IndexOf("PROFIT_CENTER_ID")
        pcIndex = grdSales.Cols.IndexOf("MO_CNT")

        ' The passed column is always recalculated, and the extra columns follow only when they
        ' are present.
        _CalcPercent(TopRowIndex, WageLineOffset, SalesLineOffset, PCLineOffset, Actual_ColIndex)

        If rowIndex <> -1 Then
            _CalcPercent(TopRowIndex, WageLineOffset, SalesLineOffset, PCLineOffset, rowIndex)
        End If

        If pcIndex <> -1 Then
            _CalcPercent(TopRowIndex, WageLineOffset, SalesLineOffset, PCLineOffset, pcIndex)
        End If
    End Sub

End Class

End Namespace
