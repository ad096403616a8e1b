' Applies department colours to the rows of the sales grid and handles edits made in it.
' StyleSales and StyleGrid colour a single grid row chosen by a sales index and a row offset, and
' StyleGrid also locks that row against editing. grd_AfterEdit turns an edited cell back into a
' SalesData entry and a period index, stores the value, recalculates that entry's derived figures,
' and redraws the entry's rows and the grand totals. Each SalesData entry takes TOTAL_ROWS
' consecutive grid rows starting at grid row 1, with offset 0 holding projected sales and offset 1
' holding actual sales.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
    Partial Public Class uctSales
        Inherits UserControl

        'MEMBER VARIABLES =======================================

        Private Sub StyleSales(ByVal SalesIndex As Integer, ByVal SalesRow As Integer, ByVal ColumnCount As Integer)
            Dim foreColor As Color, backColor As Color
            Dim crSales
            Dim SalesDate As String

            If _comodFiles.GarviDex.Departments.Count > 0 Then
                If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                    _comodFiles.Colours.GetDeptColours(GetDepartmentName(SalesData(SalesIndex)), foreColor, backColor)
                    ' The grid row is SalesIndex * TOTAL_ROWS + SalesRow + 1; for example, with
                    ' TOTAL_ROWS of 6, index 2 and offset 1 give row 14. The style of the row's
                    ' label cell in column 0 is reused when it has one.
                    crSales = grdSales.GetCellStyle(SalesIndex * TOTAL_ROWS + SalesRow + 1, 0)

                    ' A new style is created only when the label cell has no style and
                    ' mbSplitSales is set; otherwise crSales stays Nothing and the cell is left
                    ' unstyled.
                    If crSales Is Nothing Then
                        If mbSplitSales Then
                            ' A freshly generated GUID gives the new style a unique name. The
                            ' style starts as a copy of Normal with its background image cleared.
                            Dim g As Guid = Guid.NewGuid()
                            SalesDate = g.ToString
                            If Not grdSales.Styles.Contains(SalesDate) Then
                                crSales = grdSales.Styles.Add(SalesDate, grdSales.Styles.Normal)
                                crSales.BackgroundImage = Nothing
                            End If
                            crSales = grdSales.Styles(SalesDate)
                        End If
                    End If

                    If crSales IsNot Nothing Then
                        crSales.ForeColor = foreColor
                        crSales.BackColor = backColor
                        ' Only the last column, ColumnCount - 1, receives the style.
                        CType(grdSales, C1.Win.C1FlexGrid.C1FlexGrid).SetCellStyle(SalesIndex * TOTAL_ROWS + SalesRow + 1, ColumnCount - 1, crSales)
                    End If
                End If
            End If
        End Sub

        Private Sub StyleGrid(ByVal SalesIndex As Integer, ByVal SalesRow As Integer, ByVal ColumnCount As Integer)
            Dim DataCol As Integer
            Dim foreColor As Color, backColor As Color
            Dim crSales
            Dim SalesDate As String

            If _comodFiles.GarviDex.Departments.Count > 0 Then
                If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                    ' Every column from 1 to ColumnCount - 1 receives the same department colours,
                    ' and column 0 keeps its own style.
                    For DataCol = 1 To ColumnCount - 1
                        _comodFiles.Colours.GetDeptColours(GetDepartmentName(SalesData(SalesIndex)), foreColor, backColor)
                        crSales = grdSales.GetCellStyle(SalesIndex * TOTAL_ROWS + SalesRow + 1, 0)

                        If crSales Is Nothing Then
                            If mbSplitSales Then
                                Dim g As Guid = Guid.NewGuid()
                                SalesDate = g.ToString
                                If Not grdSales.Styles.Contains(SalesDate) Then
                                    crSales = grdSales.Styles.Add(SalesDate, grdSales.Styles.Normal)
                                    crSales.BackgroundImage = Nothing
                                End If
                                crSales = grdSales.Styles(SalesDate)
                            End If
                        End If

                        If crSales IsNot Nothing Then
                            crSales.ForeColor = foreColor
                            crSales.BackColor = backColor
                            CType(grdSales, C1.Win.C1FlexGrid.C1FlexGrid).SetCellStyle(SalesIndex * TOTAL_ROWS + SalesRow + 1, DataCol, crSales)
                        End If
                    Next
                End If
            End If

            ' Editing is turned off for the row whether or not department colouring was applied.
            CType(grdSales, C1.Win.C1FlexGrid.C1FlexGrid).Rows(SalesIndex * TOTAL_ROWS + SalesRow + 1).AllowEditing = False
        End Sub

        Private Sub grd_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
            Dim sVal As String
            Dim AE_DataCol As Integer
            Dim sIndex As Integer
            Dim strSalesName As String
            Dim iIndex As Integer
            Dim strActualName As String
            Dim iActualIndex As Integer
            Dim AE_grdSales As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

            sVal = CStr(AE_grdSales(e.Row, e.Col))
            ' An empty cell counts as 0, so clearing a cell stores zero instead of being ignored.
            If sVal = "" Then
                sVal = CStr(0)
            End If

            If Not PossibleNumber(sVal) Then
                Exit Sub
            End If

            ' The total columns are calculated values, so edits to them are ignored.
            If e.Col = TOTAL_WEEK1_COL Then
                Exit Sub
            End If
            If e.Col = TOTAL_WEEK2_COL Then
                Exit Sub
            End If
            If e.Col = GRAND_TOTAL_COL Then
                Exit Sub
            End If

            AE_DataCol = e.Col
            ' Columns to the right of TOTAL_WEEK1_COL move one place left to skip that total
            ' column. For example, if TOTAL_WEEK1_COL is 8, column 10 becomes data column 9 and
            ' then period index 8.
            If e.Col > TOTAL_WEEK1_COL Then
                AE_DataCol = e.Col - 1
            End If

            ' The row's offset within its entry's block decides the case: 0 is a projected row and
            ' 1 is an actual row. Any other offset does nothing.
            sIndex = (e.Row - 1) Mod TOTAL_ROWS
            If sIndex = 0 Then
                strSalesName = ""
                If _comodFiles.GarviDex.Departments.Count > 0 Then
                    If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                        ' The entry name comes from the label in column 0 with SALES_TXT removed.
                        ' Without department-level sales it stays empty and is looked up as is.
                        strSalesName = AE_grdSales(e.Row, 0).ToString().Replace("" & SALES_TXT, "")
                    End If
                End If

                iIndex = IndexOfSalesData(strSalesName)
                If iIndex = -1 Then
                    Exit Sub
                End If
                ' Column 0 is the label column, so it maps to no period.
                If AE_DataCol <= 0 Then
                    Exit Sub
                End If

                SalesData(iIndex).ProjectedSales(AE_DataCol - 1) = CDbl(sVal)
                SaveData(strSalesName, AE_DataCol - 1, CheckNumericOnly(sVal), False)
                ' These recalculations run after the new projected value is stored so that the
                ' derived figures use it.
                SalesData(iIndex).AddSalesVariance()
                SalesData(iIndex).AddProjectedWagePercentage()
                SalesData(iIndex).AddWagePercentVariance()
                SalesData(iIndex).AddProjectedSalesPerLabourHour()
                SalesData(iIndex).AddSalesPerLabourHourVariance()

                ' The handler is removed while the table is refreshed and added back afterwards,
                ' so no AfterEdit raised during the refresh runs this method again.
                RemoveHandler CType(grdSales, C1.Win.C1FlexGrid.C1FlexGrid).AfterEdit, AddressOf grd_AfterEdit
                UpdateProjectedSalesIntoTable(iIndex)
                UpdateSalesVarianceIntoTable(iIndex)
                UpdateProjectedWagePercentIntoTable(iIndex)
                UpdateWagePercentVarianceIntoTable(iIndex)
                UpdateProjectedSalesPerLabourHourIntoTable(iIndex)
                UpdateSalesPerLabourHourVarianceHourIntoTable(iIndex)
                UpdateGrandTotals()
                AddHandler CType(grdSales, C1.Win.C1FlexGrid.C1FlexGrid).AfterEdit, AddressOf grd_AfterEdit
            ElseIf sIndex = 1 Then
                strActualName = ""
                If _comodFiles.GarviDex.Departments.Count > 0 Then
                    If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                        ' The actual row has no name of its own, so the name is read from the
                        ' projected row directly above it.
                        strActualName = AE_grdSales(e.Row - 1, 0).ToString().Replace("" & SALES_TXT, "")
                    End If
                End If

                iActualIndex = IndexOfSalesData(strActualName)
                If iActualIndex = -1 Then
                    Exit Sub
                End If
                If AE_DataCol <= 0 Then
                    Exit Sub
                End If

                ' Unlike the projected branch, the stored value goes through CheckNumericOnly and
                ' not CDbl. After that it follows the same save, recalculate and redraw order,
                ' using the actual-sales methods.
                SalesData(iActualIndex).ActualSales(AE_DataCol - 1) = CheckNumericOnly(sVal)
                SaveData(strActualName, AE_DataCol - 1, CheckNumericOnly(sVal), True)
                SalesData(iActualIndex).AddSalesVariance()
                SalesData(iActualIndex).AddActualWagePercentage()
                SalesData(iActualIndex).AddWagePercentVariance()
                SalesData(iActualIndex).AddActualSalesPerLabourHour()
                SalesData(iActualIndex).AddSalesPerLabourHourVariance()

                RemoveHandler CType(grdSales, C1.Win.C1FlexGrid.C1FlexGrid).AfterEdit, AddressOf grd_AfterEdit
                UpdateActualSalesIntoTable(iActualIndex)
                UpdateSalesVarianceIntoTable(iActualIndex)
                UpdateActualWagePercentIntoTable(iActualIndex)
                UpdateWagePercentVarianceIntoTable(iActualIndex)
                UpdateActualSalesPerLabourHourIntoTable(iActualIndex)
                UpdateSalesPerLabourHourVarianceHourIntoTable(iActualIndex)
                UpdateGrandTotals()
                AddHandler CType(grdSales, C1.Win.C1FlexGrid.C1FlexGrid).AfterEdit, AddressOf grd_AfterEdit
            End If
        End Sub

    End Class
End Namespace
