' Recalculates the derived cells of the sales grid after edits: day-column row totals, grand
' totals across departments, and variance values. The rows are laid out after the fixed rows in
' blocks of LINES_PER_DEPARTMENT, one block per department and then a grand-total block.
' SaveChanges handles an edited cell. In split-sales mode it sums that line across the departments
' into the grand-total block, and that total row is then summed across its day columns.
Imports C1

Namespace WelroDex
Partial Public Class uctSales
    Inherits UserControl

    Private Function GetSubTotal(ByVal Sales As Single, ByVal XLotto As Single) As Single
        Dim SubTotal As Single = 0
        Try
            ' For example, Sales 10 and XLotto 3 give 3 / 0.3 + 10 = 20.
            SubTotal = XLotto / 0.3 + Sales
        Catch
        End Try
        Return SubTotal
    End Function

    Private Sub SaveChanges(ByVal Grid_ColIndex As Integer, ByVal RowOffset As Integer, ByVal OldVal As Single, ByVal NewVal As Single)
        Dim ValidRowCount As Integer = 0
        ' The DayColCount column marks where the editable day columns end; a missing column gives
        ' -1, which is treated as fatal below.
        ValidRowCount = CInt(grdSales.Cols.IndexOf("DayColCount"))

        If ValidRowCount < 0 Then Throw New Exception("Error, please contact support immediately.")

        ' Edits in DayColCount or any column to its right never raise Changed, and neither does an
        ' edit that leaves the value as it was.
        If Grid_ColIndex >= ValidRowCount Then
            'NOP
        Else
            If OldVal <> NewVal Then
                RaiseEvent Changed()
            End If
        End If

        If mbSplitSales Then
            _RecalcGrandTotal(Grid_ColIndex, RowOffset)
        End If
    End Sub

    Private Sub _RecalcGrandTotal(ByVal ColIndex As Integer, ByVal RowOffset As Integer)
        Dim col As Integer
        Dim deptOffset As Integer

        Dim datT As Single

        Dim datU As Utils
        Dim nDeps As Integer

        ' The grand-total block follows all department blocks. If LINES_PER_DEPARTMENT were 10,
        ' with 2 departments and 1 fixed row, it would start at row 21.
        col = CInt(LINES_PER_DEPARTMENT * _comodFiles.GarviDex.Departments.Count + grdSales.Rows.Fixed)

        datT = 0

        datU = New Utils

        nDeps = _comodFiles.GarviDex.Departments.Count - 1

        For deptH As Integer = 0 To nDeps
            deptOffset = CInt(deptH * LINES_PER_DEPARTMENT + grdSales.Rows.Fixed)

            ' Adds the same line (RowOffset) from each department block in the edited column.
            datT += datU.ToDbl(grdSales.Rows(deptOffset + RowOffset).Item(ColIndex))
        Next

        grdSales.Rows(col + RowOffset).Item(ColIndex) = FormattedCellValue(col + RowOffset, datT)

        ' The grand-total row's own week and overall totals must be refreshed after its day cell
        ' changes.
        _RecalcRowTotal(col + RowOffset)
    End Sub

    Private Sub _RecalcSalesPerLabourHourTotal(ByVal ColIndex As Integer, ByVal RowOffset As Integer)
        Dim total As Single
        Dim datU As Utils
        Dim prevCol As Integer
        Dim wage As Double
        Dim prevHours As Double

        datU = New Utils

        prevCol = CInt(LINES_PER_DEPARTMENT * _comodFiles.GarviDex.Departments.Count + grdSales.Rows.Fixed)

        total = 0
        ' The divisor is the cell three rows above the target row in the grand-total block; the
        ' dividend is the cell nine rows above it.
        prevHours = datU.ToDbl(grdSales.Rows(prevCol + RowOffset - 3).Item(ColIndex))

        ' A zero divisor yields 0 instead of dividing.
        If prevHours = 0 Then
            total = 0
        Else
            wage = 0.0
            If Not String.IsNullOrEmpty(CStr(grdSales.Rows(prevCol + RowOffset - 9).Item(ColIndex))) Then
                wage = datU.ToDbl(grdSales.Rows(prevCol + RowOffset - 9).Item(ColIndex))
            End If
            total = wage / prevHours
        End If

        grdSales.Rows(prevCol + RowOffset).Item(ColIndex) = FormattedCellValue(prevCol + RowOffset, total)

        _RecalcRowTotal(prevCol + RowOffset)
    End Sub

    Private Function GetVal(ByVal sVal As String) As Single
        Dim fVal As Single = 0
        ' A string that fails to parse leaves 0.
        Single.TryParse(sVal, fVal)

        Return fVal
    End Function

    Private Sub _RecalcRowTotal(ByVal RowIndex As Integer)
        Dim datU As Utils

        Dim colIdx As Integer
        Dim colIdx2 As Integer
        Dim colIdx3 As Integer

        Dim totalRow As Single
        Dim totalWeek1 As Single
        Dim totalWeek2 As Single

        Dim maxCol As Integer
        Dim colH As Integer

        Dim d As String

        datU = New Utils

        colIdx = CInt(grdSales.Cols.IndexOf("DayColCount"))
        colIdx2 = CInt(grdSales.Cols.IndexOf("DayColCountWeek1"))
        colIdx3 = CInt(grdSales.Cols.IndexOf("DayColCountWeek2"))

        totalRow = 0
        totalWeek1 = 0
        totalWeek2 = 0

        ' Fortnightly rosters sum DayCol0 to DayCol13, and other rosters sum DayCol0 to DayCol6.
        maxCol = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

        colH = 0
        Do Until colH > maxCol
            d = datU.ToDbl(grdSales.Rows(RowIndex).Item("DayCol" & colH.ToString()))

            ' Empty cells are skipped, and values that fail conversion are ignored by the empty
            ' Catch blocks.
            If d <> "" Then
                Try
                    totalRow += CDbl(d)
                Catch
                End Try

                ' Day columns 7 and above belong to the second week; lower ones belong to the
                ' first.
                If colH >= 7 Then
                    Try
                        totalWeek2 += CDbl(d)
                    Catch
                    End Try
                Else
                    Try
                        totalWeek1 += CDbl(d)
                    Catch
                    End Try
                End If
            End If

            colH += 1
        Loop

        grdSales.Rows(RowIndex).Item(colIdx) = FormattedCellValue(RowIndex, totalRow)

        ' Week totals are written only when the grid has those named columns.
        If colIdx2 <> -1 Then
            grdSales.Rows(RowIndex).Item(colIdx2) = FormattedCellValue(RowIndex, totalWeek1)
        End If

        If colIdx3 <> -1 Then
            grdSales.Rows(RowIndex).Item(colIdx3) = FormattedCellValue(RowIndex, totalWeek2)
        End If
    End Sub

    Private Sub _RecalcVariance()
        Dim finalCount As Integer
        Dim currHours As Integer
        Dim currDept As Integer

        Dim colCache As List(Of String)

        ' Without split sales there is a single block, so only offset 0 is updated.
        If mbSplitSales = False Then
            UpdateVarianceValues(0)
            Exit Sub
        End If

        colCache = New List(Of String)()

        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
            ' The block count comes from the cost centres or the departments; the list is cloned
            ' rather than used directly.
            colCache = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.CostCentres)
        Else
            colCache = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.GetAllDepartmentNames())
        End If

        finalCount = colCache.Count() - 1

        currDept = 0
        Do Until currDept > finalCount
            currHours = currDept * LINES_PER_DEPARTMENT

            UpdateVarianceValues(currHours)

            currDept = currDept + 1
        Loop

        ' The last block in the grid, the grand-total block, gets its variance last.
        UpdateVarianceValues(CType(grdSales, C1.Win.C1FlexGrid.C1FlexGrid).Rows.Count - LINES_PER_DEPARTMENT)
    End Sub
End Class
End Namespace
