' Handles an edit to a day cell of the sales grid by reformatting the entry, writing the new
' figure into that roster day's department info and recalculating the rows, totals and variance
' that depend on it. Rows come in blocks of LINES_PER_DEPARTMENT lines per department or cost
' centre, each line at a fixed offset. The row's remainder within its block selects the projected
' sales, actual sales or XLotto branch. Every model write first passes the old and new values to
' SaveChanges, and the summary block is refreshed when sales are kept by cost centre or site-level
' department.
Option Explicit On
Option Strict Off

Imports ObsaTo.Core
Imports WelroDex.RosterSvc
Imports WelroDex.BridaToSvc

Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl

    ' left out of the build: nothing calls it (edits go through grd_AfterEdit), and the old program's WorkingArea.SALES_NAME stands nowhere
#If False Then
    Private Sub grdSales_CellEndEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)

        Dim vUtils As Utils
        Dim vBaseRow As Integer
        Dim vDay As Integer
        Dim vValue As String
        Dim vTotalCol As Integer
        Dim vDepartment As String
        Dim vSingle As Single
        Dim vValue1 As String
        Dim vSingle1 As Single
        Dim vRow As Integer
        Dim vCostCentre As String
        Dim vWages As String
        Dim vActual As Single
        Dim vCnt As Integer
        Dim vKey As String
        Dim vSalesRow As Integer
        Dim vSalesValue As String
        Dim vXDepartment As String
        Dim vXLotto As Single
        Dim vTotal As Single
        Dim vRows As Integer

        ' While mbNoUpdate is set the method returns before any formatting, model write or
        ' recalculation.
        If mbNoUpdate Then Exit Sub

        ' Only columns tagged with "Day" are handled; a tag such as "Day3" yields the day offset 3
        ' once "Day" is stripped, added to RosterDate to find the roster day.
        If Not grdSales.Cols(e.Col).Tag.Contains("Day") Then Exit Sub

        vUtils = New Utils

        ' Converts the grid row to an index counted from the first non-fixed row, which is what
        ' the block arithmetic below needs.
        vBaseRow = e.Row - grdSales.Rows.Fixed

        vDay = grdSales.Cols(e.Col).Tag.Replace("Day", "")

        If vBaseRow = -1 Then Exit Sub

        If vDay = -1 Then Exit Sub

        ' The raw value is kept as a string before the cell is reformatted; each branch turns an
        ' empty string into zero rather than calling CSng on it.
        vValue = vUtils.ToDbl(grdSales.Rows(e.Row).Item(e.Col))

        grdSales.Rows(e.Row).Item(e.Col) = FormattedCellValue(e.Row, vUtils.ToDbl(grdSales.Rows(e.Row).Item(e.Col)))

        vTotalCol = grdSales.Cols.IndexOf("Total")

        ' The remainder picks the line within a block: base row 2 * LINES_PER_DEPARTMENT gives 0,
        ' so the first line of the third block takes this branch.
        If vBaseRow Mod LINES_PER_DEPARTMENT = 0 Then

            vDepartment = grdSales.Rows(e.Row).UserData

            vSingle = 0

            If vValue <> "" Then

                vSingle = CSng(vValue)

            End If

            ' With XLotto shown, the projected sales line holds the subtotal of this entry and the
            ' XLotto line below it, so that line and its row total must be refreshed too.
            If _comodFiles.GarviDex.ShowXLottoFigures Then

                vValue1 = vUtils.ToDbl(grdSales.Rows(e.Row + XLOTTO_LINE_OFFSET).Item(e.Col))

                vSingle1 = GetSubTotal(vSingle, CSng(IIf(vValue1 = "", 0, vValue1)))

                grdSales.Rows(e.Row + PROJ_SALES_LINE_OFFSET).Item(e.Col) = _
                    FormattedCellValue(e.Row + PROJ_SALES_LINE_OFFSET, vSingle1)

                _RecalcRowTotal(e.Row + PROJ_SALES_LINE_OFFSET)

            End If

            _RecalcRowTotal(e.Row)

            ' Rows tagged with SALES_NAME are only recalculated in the grid; no model entry is
            ' written for them.
            If vDepartment <> WorkingArea.SALES_NAME Then

                ' SaveChanges is called before the assignment so it still reads the old
                ' ProjectedSales value.
                SaveChanges(e.Col, 0, mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(vDay)).DepartmentInfo(vDepartment).ProjectedSales, vSingle)

                mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(vDay)).DepartmentInfo(vDepartment).ProjectedSales = vSingle

            End If

            _RecalcPercentage(vBaseRow, PROJ_WAGES_LINE_OFFSET, PROJ_SALES_LINE_OFFSET, PROJ_WAGE_PCNT_LINE_OFFSET, e.Col)

            ' The summary block starts after all cost centre blocks, at LINES_PER_DEPARTMENT times
            ' their count, so its wage percentage is recalculated from that row.
            If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then

                vRows = LINES_PER_DEPARTMENT * _comodFiles.GarviDex.CostCentres.Count()

                _RecalcPercentage(vRows, PROJ_WAGES_LINE_OFFSET, PROJ_SALES_LINE_OFFSET, PROJ_WAGE_PCNT_LINE_OFFSET, e.Col)

                If _comodFiles.GarviDex.ShowXLottoFigures Then

                    _RecalcGrandTotal(e.Col, PROJ_SALES_LINE_OFFSET)

                End If

            Else

                ' Without cost-centre sales, the summary block follows the department blocks and
                ' is recalculated only under site-level sales by department.
                If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then

                    vRows = LINES_PER_DEPARTMENT * _comodFiles.GarviDex.Departments.Count()

                    _RecalcPercentage(vRows, PROJ_WAGES_LINE_OFFSET, PROJ_SALES_LINE_OFFSET, PROJ_WAGE_PCNT_LINE_OFFSET, e.Col)

                    If _comodFiles.GarviDex.ShowXLottoFigures Then

                        _RecalcGrandTotal(e.Col, PROJ_SALES_LINE_OFFSET)

                    End If

                End If

            End If

            _RecalSalesPerLabourHrs(vBaseRow, PROJ_SALES_LINE_OFFSET, ROSTER_HRS_LINE_OFFSET, PROJ_SALES_PER_LABOUR_HOUR_LINE_OFFSET, e.Col)

        ElseIf vBaseRow Mod LINES_PER_DEPARTMENT = ACT_SALES_LINE_OFFSET Then

            ' vRow is the block's first line, base-relative; adding Rows.Fixed below turns it back
            ' into a grid index to read the block's UserData.
            vRow = vBaseRow - ACT_SALES_LINE_OFFSET

            vCostCentre = grdSales.Rows(vRow + grdSales.Rows.Fixed).UserData

            vWages = vUtils.ToDbl(grdSales.Rows(vRow + ACT_WAGES_LINE_OFFSET + grdSales.Rows.Fixed).Item(e.Col))

            vActual = 0

            If vValue <> "" Then

                vActual = CSng(vValue)

            End If

            _RecalcRowTotal(e.Row)

            If vCostCentre <> WorkingArea.SALES_NAME Then

                SaveChanges(e.Col, ACT_SALES_LINE_OFFSET, mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(vDay)).DepartmentInfo(vCostCentre).OverrideActualSales, vActual)

                ' An empty key stands for the whole site: every non-empty entry's override is
                ' cleared first, so after this edit only the site-wide entry holds an actual sales
                ' override.
                If vCostCentre = "" Then

                    For vCnt = 0 To mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(vDay)).DepartmentInfo.Count - 1

                        vKey = mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(vDay)).DepartmentInfo.Keys(vCnt)

                        If vKey <> "" Then

                            mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(vDay)).DepartmentInfo(vKey).OverrideActualSales = 0

                        End If

                    Next

                End If

                mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(vDay)).DepartmentInfo(vCostCentre).OverrideActualSales = vActual

            End If

            _RecalcPercentage(vRow, ACT_WAGES_LINE_OFFSET, ACT_SALES_LINE_OFFSET, ACT_WAGE_PCNT_LINE_OFFSET, e.Col)

            If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then

                vRows = LINES_PER_DEPARTMENT * _comodFiles.GarviDex.CostCentres.Count()

                _RecalcPercentage(vRows, ACT_WAGES_LINE_OFFSET, ACT_SALES_LINE_OFFSET, ACT_WAGE_PCNT_LINE_OFFSET, e.Col)

            Else

                If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then

                    vRows = LINES_PER_DEPARTMENT * _comodFiles.GarviDex.Departments.Count()

                    _RecalcPercentage(vRows, ACT_WAGES_LINE_OFFSET, ACT_SALES_LINE_OFFSET, ACT_WAGE_PCNT_LINE_OFFSET, e.Col)

                End If

            End If

            _RecalSalesPerLabourHrs(vRow, ACT_SALES_LINE_OFFSET, ACT_HRS_LINE_OFFSET, ACT_SALES_PER_LABOUR_HOUR_LINE_OFFSET, e.Col)

        ElseIf _comodFiles.GarviDex.ShowXLottoFigures AndAlso vBaseRow Mod LINES_PER_DEPARTMENT = XLOTTO_LINE_OFFSET Then

            ' vSalesRow is a grid index, not base-relative, pointing at the first line of the
            ' edited XLotto line's block.
            vSalesRow = e.Row - XLOTTO_LINE_OFFSET

            vSalesValue = vUtils.ToDbl(grdSales.Rows(e.Row - XLOTTO_LINE_OFFSET).Item(e.Col))

            vXDepartment = grdSales.Rows(vSalesRow).UserData

            vXLotto = 0

            If vValue <> "" Then

                vXLotto = CSng(vValue)

            End If

            ' The projected line is rebuilt from the department's own sales cell plus the new
            ' XLotto figure, with an empty sales cell counted as zero.
            vTotal = GetSubTotal(CSng(IIf(vSalesValue = "", 0, vSalesValue)), vXLotto)

            grdSales.Rows(vSalesRow + PROJ_SALES_LINE_OFFSET).Item(e.Col) = _
                FormattedCellValue(vSalesRow + PROJ_SALES_LINE_OFFSET, vTotal)

            _RecalcRowTotal(e.Row)

            _RecalcRowTotal(vSalesRow + PROJ_SALES_LINE_OFFSET)

            If vXDepartment <> WorkingArea.SALES_NAME Then

                ' XLotto figures live in their own model entry, keyed by "XLotto" before the
                ' department name, apart from the department's ProjectedSales.
                SaveChanges(e.Col, XLOTTO_LINE_OFFSET, _
                            mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(vDay)).DepartmentInfo("XLotto" & vXDepartment).ProjectedSales, vXLotto)

                mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(vDay)).DepartmentInfo("XLotto" & vXDepartment).ProjectedSales = vXLotto

            End If

            ' _RecalcPercentage takes a base-relative row, so Rows.Fixed is subtracted from the
            ' grid index here.
            _RecalcPercentage(vSalesRow - grdSales.Rows.Fixed, PROJ_WAGES_LINE_OFFSET, PROJ_SALES_LINE_OFFSET, PROJ_WAGE_PCNT_LINE_OFFSET, e.Col)

            If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then

                vRows = LINES_PER_DEPARTMENT * _comodFiles.GarviDex.CostCentres.Count()

                _RecalcPercentage(vRows, PROJ_WAGES_LINE_OFFSET, PROJ_SALES_LINE_OFFSET, PROJ_WAGE_PCNT_LINE_OFFSET, e.Col)

                ' The grand total is refreshed here without checking ShowXLottoFigures, since this
                ' branch only runs when that setting is on.
                _RecalcGrandTotal(e.Col, PROJ_SALES_LINE_OFFSET)

            Else

                If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then

                    vRows = LINES_PER_DEPARTMENT * _comodFiles.GarviDex.Departments.Count()

                    _RecalcPercentage(vRows, PROJ_WAGES_LINE_OFFSET, PROJ_SALES_LINE_OFFSET, PROJ_WAGE_PCNT_LINE_OFFSET, e.Col)

                    _RecalcGrandTotal(e.Col, PROJ_SALES_LINE_OFFSET)

                End If

            End If

        End If

        ' Runs after any branch, or after none when the edited line has no handler, so the column
        ' width and total label follow every edit.
        grdSales.AutoSizeCol(e.Col)

        ShowTotalLabel()

        ' While a capture is in progress the variance recalculation runs under a WaitingOverlay on
        ' the parent form, which the Using block disposes when it finishes.
        If AppSettings.ControlHelpers.CaptureInProgress Then

            Using vOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)

                _RecalcVariance()

            End Using

        Else

            _RecalcVariance()

        End If

    End Sub
#End If

End Class

End Namespace
