' Sums each data row's daily wage-cost cells into week and period totals, then rewrites each
' department's sales-per-labour-hour and wage-percentage lines from those totals. _calcWkTotal
' walks every non-fixed row of grdSales and writes the Total column, plus Wk1Total and Wk2Total
' where the grid has them. On a department's ratio line, it passes the department's first line and
' a column to _calSalesPerLabourHrs or _CalcPercent, which read the department's other lines in
' that column and overwrite the ratio cell.
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports BridaTo_Data_Connector.DataConnector
Imports C1.C1Report
Imports C1.Win.C1Input
Imports ObsaTo.ObsaTo
Imports ObsaTo.MetaData
Imports C1.Win.C1Chart

Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Row order matters here: a ratio line is recomputed only when the loop reaches it, from
    ''' whatever its department's sales, hours or wages lines hold in the total columns at that
    ''' moment.
    ''' </summary>
    Private Sub _calcWkTotal()

        ' These positions are replaced by the column lookups below, so the week cells are always
        ' found by column name, not by this arithmetic.
        Dim wk1TotalCell As Integer = IIf(_comodFiles.GarviDex.FortnightlyRoster, 14 + WK1_TOTAL_COL_OFFSET + grdSales.Cols.Fixed, -1)
        Dim wk2TotalCell As Integer = IIf(_comodFiles.GarviDex.FortnightlyRoster, 14 + WK2_TOTAL_COL_OFFSET + grdSales.Cols.Fixed, -1)
        Dim totalCell As Integer

        Dim r As Integer
        Dim deptRow As Integer
        Dim topRow As Integer
        Dim wk1Total As Single
        Dim wk2Total As Single

        Dim nLoopCtr As Integer
        Dim iLastCol As Integer
        Dim sCtl As String
        Dim iCol As Integer
        Dim sValue As String

        Dim dblTotal As Double
        Dim oUtils As Utils

        'find the total columns
        wk1TotalCell = grdSales.Cols.IndexOf("Wk1Total")
        wk2TotalCell = grdSales.Cols.IndexOf("Wk2Total")
        totalCell = grdSales.Cols.IndexOf("Total")
        oUtils = New Utils

        For r = grdSales.Rows.Fixed To grdSales.Rows.Count - 1
            wk1Total = 0
            wk2Total = 0
            ' deptRow counts from zero at the first data row, so deptRow Mod LINES_PER_DEPARTMENT
            ' is the line's position inside its department block, and deptRow minus that position
            ' is the department's first line.
            deptRow = r - grdSales.Rows.Fixed
            ' Fortnightly rosters read WageCost_P0 to WageCost_P13, weekly ones WageCost_P0 to
            ' WageCost_P6; in the weekly case no index reaches 7, so wk2Total stays 0.
            iLastCol = IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

            'sum the daily values of each week
            For nLoopCtr = 0 To iLastCol
                sCtl = "WageCost_P" & nLoopCtr.ToString
                iCol = grdSales.Cols.IndexOf(sCtl)
                ' ToDbl's result is held as text; an empty string means no usable value and the
                ' day is skipped, otherwise Val turns it back into a number.
                sValue = oUtils.ToDbl(grdSales.Rows(r).Item(iCol))
                If sValue <> "" Then
                    'the first seven days belong to week 1
                    If nLoopCtr < 7 Then
                        Try
                            wk1Total = wk1Total + Val(sValue)
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            wk2Total = wk2Total + Val(sValue)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next nLoopCtr

            ' Example: days summing 100 in week 1 and 80 in week 2 give a Total of 180; on ratio
            ' lines this sum is then overwritten by the ratio calculations below.
            dblTotal = wk1Total + wk2Total
            grdSales.Rows(r).Item(totalCell) = FormattedCellValue(r, dblTotal)

            ' On every row, the first department's sales-per-hour and projected wage-percentage
            ' cells in the Total column are recomputed from the totals written so far.
            _calSalesPerLabourHrs(0, PROJ_SALES_LINE_OFFSET, ROSTER_HRS_LINE_OFFSET, PROJ_SALES_PER_LABOUR_HOUR_LINE_OFFSET, totalCell)

            _calSalesPerLabourHrs(0, ACT_SALES_LINE_OFFSET, ACT_HRS_LINE_OFFSET, ACT_SALES_PER_LABOUR_HOUR_LINE_OFFSET, totalCell)

            _CalcPercent(0, PROJ_WAGES_LINE_OFFSET, PROJ_SALES_LINE_OFFSET, PROJ_WAGE_PCNT_LINE_OFFSET, totalCell)

            'if a week total cell is -1 there is no column for it
            If wk1TotalCell <> -1 Then
                grdSales.Rows(r).Item(wk1TotalCell) = FormattedCellValue(r, wk1Total)
            End If
            If wk2TotalCell <> -1 Then
                grdSales.Rows(r).Item(wk2TotalCell) = FormattedCellValue(r, wk2Total)
            End If

            ' topRow is the department's first line counted from the first data row; the helpers
            ' add the fixed-row count themselves.
            topRow = 0
            'projected sales per labour hour of the department
            If deptRow Mod LINES_PER_DEPARTMENT = PROJ_SALES_PER_LABOUR_HOUR_LINE_OFFSET Then
                topRow = deptRow - PROJ_SALES_PER_LABOUR_HOUR_LINE_OFFSET
                _calSalesPerLabourHrs(topRow, PROJ_SALES_LINE_OFFSET, ROSTER_HRS_LINE_OFFSET, PROJ_SALES_PER_LABOUR_HOUR_LINE_OFFSET, totalCell)
                If wk1TotalCell <> -1 Then
                    _calSalesPerLabourHrs(topRow, PROJ_SALES_LINE_OFFSET, ROSTER_HRS_LINE_OFFSET, PROJ_SALES_PER_LABOUR_HOUR_LINE_OFFSET, wk1TotalCell)
                End If
                If wk2TotalCell <> -1 Then
                    _calSalesPerLabourHrs(topRow, PROJ_SALES_LINE_OFFSET, ROSTER_HRS_LINE_OFFSET, PROJ_SALES_PER_LABOUR_HOUR_LINE_OFFSET, wk2TotalCell)
                End If
            End If

            'actual sales per labour hour of the department
            If deptRow Mod LINES_PER_DEPARTMENT = ACT_SALES_PER_LABOUR_HOUR_LINE_OFFSET Then
                topRow = deptRow - ACT_SALES_PER_LABOUR_HOUR_LINE_OFFSET
                _calSalesPerLabourHrs(topRow, ACT_SALES_LINE_OFFSET, ACT_HRS_LINE_OFFSET, ACT_SALES_PER_LABOUR_HOUR_LINE_OFFSET, totalCell)
                If wk1TotalCell <> -1 Then
                    _calSalesPerLabourHrs(topRow, ACT_SALES_LINE_OFFSET, ACT_HRS_LINE_OFFSET, ACT_SALES_PER_LABOUR_HOUR_LINE_OFFSET, wk1TotalCell)
                End If
                If wk2TotalCell <> -1 Then
                    _calSalesPerLabourHrs(topRow, ACT_SALES_LINE_OFFSET, ACT_HRS_LINE_OFFSET, ACT_SALES_PER_LABOUR_HOUR_LINE_OFFSET, wk2TotalCell)
                End If
            End If

            'projected wages as percentage of projected sales
            If deptRow Mod LINES_PER_DEPARTMENT = PROJ_WAGE_PCNT_LINE_OFFSET Then
                _CalcPercent(deptRow - PROJ_WAGE_PCNT_LINE_OFFSET, PROJ_WAGES_LINE_OFFSET, PROJ_SALES_LINE_OFFSET, PROJ_WAGE_PCNT_LINE_OFFSET, totalCell)
                If wk1TotalCell <> -1 Then
                    _CalcPercent(deptRow - PROJ_WAGE_PCNT_LINE_OFFSET, PROJ_WAGES_LINE_OFFSET, PROJ_SALES_LINE_OFFSET, PROJ_WAGE_PCNT_LINE_OFFSET, wk1TotalCell)
                End If
                If wk2TotalCell <> -1 Then
                    _CalcPercent(deptRow - PROJ_WAGE_PCNT_LINE_OFFSET, PROJ_WAGES_LINE_OFFSET, PROJ_SALES_LINE_OFFSET, PROJ_WAGE_PCNT_LINE_OFFSET, wk2TotalCell)
                End If
            End If

            'actual wages as percentage of actual sales
            If deptRow Mod LINES_PER_DEPARTMENT = ACT_WAGE_PCNT_LINE_OFFSET Then
                _CalcPercent(deptRow - ACT_WAGE_PCNT_LINE_OFFSET, ACT_WAGES_LINE_OFFSET, ACT_SALES_LINE_OFFSET, ACT_WAGE_PCNT_LINE_OFFSET, totalCell)
                If wk1TotalCell <> -1 Then
                    _CalcPercent(deptRow - ACT_WAGE_PCNT_LINE_OFFSET, ACT_WAGES_LINE_OFFSET, ACT_SALES_LINE_OFFSET, ACT_WAGE_PCNT_LINE_OFFSET, wk1TotalCell)
                End If
                If wk2TotalCell <> -1 Then
                    _CalcPercent(deptRow - ACT_WAGE_PCNT_LINE_OFFSET, ACT_WAGES_LINE_OFFSET, ACT_SALES_LINE_OFFSET, ACT_WAGE_PCNT_LINE_OFFSET, wk2TotalCell)
                End If
            End If
        Next r
    End Sub

    ''' <summary>
    ''' Writes sales divided by labour hours into one department's ratio line for one column; the
    ''' three offsets pick the sales, hours and result lines below TopRowIndex.
    ''' </summary>
    Private Sub _calSalesPerLabourHrs(ByVal TopRowIndex As Integer, _
                                      ByVal SalesLineOffset As Integer, _
                                      ByVal LaburHrsLineOffset As Integer, _
                                      ByVal PCLineOffset As Integer, _
                                      ByVal ColIndex As Integer)
        'ratio to Sales figure
        Dim strSales As String
        Dim strlabourHrs As String
        Dim sngSales As Single
        Dim sngLabourHrs As Single

        Dim ouUtils As Utils

        ' Turns the department-relative index into a grid row index by skipping the fixed header
        ' rows.
        TopRowIndex = TopRowIndex + grdSales.Rows.Fixed

        ouUtils = New Utils

        strSales = ouUtils.ToDbl(grdSales.Rows(TopRowIndex + SalesLineOffset).Item(ColIndex))
        strlabourHrs = ouUtils.ToDbl(grdSales.Rows(TopRowIndex + LaburHrsLineOffset).Item(ColIndex))

        ' Empty cells count as 0, so a missing sales figure gives a ratio of 0 rather than a
        ' conversion error.
        sngSales = CSng(IIf(strSales = "", 0, strSales))
        sngLabourHrs = CSng(IIf(strlabourHrs = "", 0, strlabourHrs))

        ' Zero hours would divide by zero, so the ratio cell is set to 0 instead; for example 1200
        ' sales over 40 hours gives 30, while 1200 over 0 hours gives 0.
        If sngLabourHrs = 0 Then
            grdSales.Rows(TopRowIndex + PCLineOffset).Item(ColIndex) = FormattedCellValue(TopRowIndex + PCLineOffset, 0)
        Else
            grdSales.Rows(TopRowIndex + PCLineOffset).Item(ColIndex) = FormattedCellValue(TopRowIndex + PCLineOffset, sngSales / sngLabourHrs)
        End If
    End Sub

End Class
End Namespace
