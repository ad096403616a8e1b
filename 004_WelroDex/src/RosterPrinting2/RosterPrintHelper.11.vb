' Builds and styles the rows of a roster wage grid. The grid has one column per day and then a
' total column: indices 0–6 and 7 for a weekly roster, or 0–13 and 14 when
' GarviDex.FortnightlyRoster is set. AddWageRow adds a formatted row of values.
' FillDepartmentAverages and WriteRowTotals sum rows down and across. ApplyCellStyles and
' WriteRatioCell read a value row and a divisor row at offsets from a base row and write a result
' into a third row.
Imports WelroDex._comodFiles

Namespace RosterPrinting2
Partial Module RosterPrintHelper

    ''' <summary>
    ''' Recalculates and restyles the percentage cell for one day column and then for the total
    ''' column. The total cell is not otherwise refreshed when a single day changes. If columnIndex
    ''' is already the total column, that cell is processed twice.
    ''' </summary>
    Public Sub ShowRosterPeriod(ByVal hf As Form, ByVal selRowIndex As Integer, ByVal valueRowOffset As Integer,
            ByVal divisorRowOffset As Integer, ByVal targetRowOffset As Integer, ByVal columnIndex As Integer,
            ByRef dg1 As DataGridView, ByVal deptColours As Boolean)

        Dim totalColumn As Integer = CInt(IIf(GarviDex.FortnightlyRoster, 14, 7))

        ApplyCellStyles(hf, selRowIndex, valueRowOffset, divisorRowOffset, targetRowOffset, columnIndex, dg1, deptColours)

        ApplyCellStyles(hf, selRowIndex, valueRowOffset, divisorRowOffset, targetRowOffset, totalColumn, dg1, deptColours)

    End Sub

    Public Sub AddWageRow(ByVal hf As Form,
            ByVal roNS As Boolean,
            ByVal rowNum As Integer, ByVal bS As String, ByVal fn As String,
            ByVal fgC As Color, ByVal bgC As Color,
            ByVal tL As List(Of Single), ByVal foreC As Color, ByVal bacC As Color,
            ByVal toleranceHighlight As Boolean,
            ByRef dg1 As DataGridView, Optional hidden As Boolean = False)

        ' The upper bound is inclusive, so this gives 8 or 15 empty strings, one for each day plus
        ' the total column.
        Dim headerData(CInt(IIf(GarviDex.FortnightlyRoster, 14, 7))) As String

        dg1.Rows.Add(headerData)

        ' Assumes rowNum is the index of the row just added. The return value of Rows.Add is not
        ' used, so a mismatched rowNum styles a different row.
        dg1.Rows(rowNum).ReadOnly = roNS

        dg1.Rows(rowNum).HeaderCell.Value = bS

        dg1.Rows(rowNum).HeaderCell.Tag = fn

        dg1.Rows(rowNum).DefaultCellStyle.ForeColor = fgC

        dg1.Rows(rowNum).DefaultCellStyle.BackColor = bgC

        For daysInPayElement As Integer = 0 To headerData.Length - 1

            Dim cellL As DataGridViewCell = dg1.Rows(rowNum).Cells(daysInPayElement)

            ' Cells beyond the supplied values stay blank and keep the row's default colours.
            If daysInPayElement < tL.Count Then

                cellL.Value = Format(tL(daysInPayElement), General.Number_Format)

                If toleranceHighlight = True AndAlso
                        SiteSettings.HighlightAboveWageTolerance = True Then

                    ' A zero is highlighted too, so empty days stand out along with days over the
                    ' tolerance.
                    If tL(daysInPayElement) > SiteSettings.WagePercentTolerance OrElse
                            tL(daysInPayElement) = 0 Then

                        cellL.Style.ForeColor = Color.FromArgb(Colours.Standard.ErrorShiftTextColour)

                        cellL.Style.BackColor = Color.FromArgb(Colours.Standard.ErrorShiftFillColour)

                        cellL.Style.Font = New Font(hf.Font, FontStyle.Bold)

                        ' Highlighted cells skip the normal colouring below. Otherwise the error
                        ' colours would be overwritten.
                        GoTo SkipFormatting

                    End If

                End If

                ' The total column takes the row colours (fgC/bgC) and keeps its font. Day cells
                ' take foreC/bacC with a regular font.
                If daysInPayElement = headerData.Length - 1 Then

                    cellL.Style.ForeColor = fgC
                    cellL.Style.BackColor = bgC

                Else

                    cellL.Style.ForeColor = foreC
                    cellL.Style.BackColor = bacC

                    cellL.Style.Font =
                            New Font(hf.Font, FontStyle.Regular)

                End If

            End If

SkipFormatting:

            cellL = Nothing

        Next

        dg1.Rows(rowNum).Visible = Not hidden

    End Sub

    Private Function SafeScaledSum(ByVal shifthours As Single, ByVal payhours As Single) As Single

        SafeScaledSum = 0

        Try

            ' Adds pay hours divided by 0.3 to the shift hours. For example, payhours 3 and
            ' shifthours 2 give 3 / 0.3 + 2 = 12. The Double result is narrowed to Single.
            SafeScaledSum = ((payhours / 0.3) + shifthours)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Despite the name, this adds rather than averages. It sums the same relative row (rowStart)
    ''' from each department block and writes the sum into the block that follows the last
    ''' department. For example, with rowsPerDept 5, three departments and rowStart 2, it reads rows
    ''' 2, 7 and 12 and writes row 17.
    ''' </summary>
    Public Sub FillDepartmentAverages(ByVal columnIndex As Integer, ByVal rowStart As Integer, ByVal rowsPerDept As Integer, ByRef dg1 As DataGridView)

        Dim totalRowIndex As Integer = rowsPerDept * GarviDex.Departments.Count

        Dim dayTotal As Single = 0

        For deptNum As Integer = 0 To GarviDex.Departments.Count - 1

            Dim deptRowIndex As Integer = deptNum * rowsPerDept

            dayTotal += ParseFloatOrZero(CStr(dg1.Rows(deptRowIndex + rowStart).Cells(columnIndex).Value))

        Next

        ' A zero sum is shown as blank rather than "0".
        dg1.Rows(totalRowIndex + rowStart).Cells(columnIndex).Value = IIf(dayTotal = 0, "", Format(dayTotal, General.Number_Format))

        ' Refreshes the total column of the row just written, so the sum across days matches the
        ' new cell.
        WriteRowTotals(totalRowIndex + rowStart, dg1)

    End Sub

    Private Sub WriteRowTotals(ByVal rowIndex As Integer, ByRef dg1 As DataGridView)

        Dim totalColumn As Integer = CInt(IIf(GarviDex.FortnightlyRoster, 14, 7))

        Dim rowTotal As Single = 0

        Dim lastDayColumn As Integer = totalColumn - 1

        For dayNum As Integer = 0 To lastDayColumn

            Dim cellText As String = CStr(dg1.Rows(rowIndex).Cells(dayNum).Value)

            ' Empty cells are skipped. Text that CDbl cannot convert is silently left out of the
            ' total.
            If cellText <> "" Then

                Try

                    rowTotal += CDbl(cellText)

                Catch ex As Exception

                End Try

            End If

        Next

        dg1.Rows(rowIndex).Cells(totalColumn).Value = IIf(rowTotal = 0, "", Format(rowTotal, General.Number_Format))

    End Sub

    Private Function ParseFloatOrZero(ByVal value As String) As Single

        Dim result As Single = 0

        ' On a parse failure, including Nothing, TryParse leaves result at 0, so bad text counts
        ' as zero.
        Single.TryParse(value, result)

        Return result

    End Function

    Private Sub ApplyCellStyles(ByVal hf As Form, ByVal selRowIndex As Integer, ByVal valueRowOffset As Integer,
            ByVal divisorRowOffset As Integer, ByVal targetRowOffset As Integer, ByVal columnIndex As Integer,
            ByRef dg1 As DataGridView, ByVal deptColours As Boolean)

        Dim foreColour As Color
        Dim backColour As Color

        Dim deptName As String = CStr(dg1.Rows(selRowIndex).HeaderCell.Tag)

        Dim valueText As String = CStr(dg1.Rows(selRowIndex + valueRowOffset).Cells(columnIndex).Value)

        Dim divisorText As String = CStr(dg1.Rows(selRowIndex + divisorRowOffset).Cells(columnIndex).Value)

        ' Empty text counts as 0. Any other text must convert with CSng, since this line is
        ' outside the Try.
        Dim valueTotal As Single = CSng(IIf(valueText = "", 0, valueText))

        Dim divisorTotal As Single = CSng(IIf(divisorText = "", 0, divisorText))

        Dim percentValue As Single = 100

        If divisorTotal <> 0 Then

            Try

                ' For example, value 250 and divisor 1000 give 25.00.
                percentValue = CSng(Math.Round(valueTotal / divisorTotal * 100, 2))

            Catch ex As Exception

                percentValue = 100

            End Try

        Else

            ' With no divisor the percentage becomes 0. This leaves the cell blank and, for any
            ' tolerance of zero or more, not highlighted.
            percentValue = 0

        End If

        Dim styleL As DataGridViewCellStyle = dg1.Rows(selRowIndex + targetRowOffset).Cells(columnIndex).Style

        If percentValue > SiteSettings.WagePercentTolerance AndAlso SiteSettings.HighlightAboveWageTolerance Then

            styleL.BackColor = Color.FromArgb(Colours.Standard.ErrorShiftFillColour)

            styleL.ForeColor = Color.FromArgb(Colours.Standard.ErrorShiftTextColour)

            styleL.Font = New Font(hf.Font, FontStyle.Bold)

        Else

            If deptColours Then

                ' Rows whose header tag equals resource string 248014 keep their current colours
                ' and only get the regular font.
                If deptName <> CStr(GetResourceString(248014)) Then

                    Colours.GetDeptColours(deptName, foreColour, backColour)

                    styleL.ForeColor = foreColour
                    styleL.BackColor = backColour

                End If

            Else

                styleL.BackColor = hf.BackColor
                styleL.ForeColor = hf.ForeColor

            End If

            styleL.Font = New Font(hf.Font, FontStyle.Regular)

        End If

        styleL = Nothing

        ' The value is written after styling. A zero percentage is shown as blank.
        dg1.Rows(selRowIndex + targetRowOffset).Cells(columnIndex).Value = IIf(percentValue = 0, "", Format(percentValue, General.Number_Format))

    End Sub

    ''' <summary>
    ''' Writes the plain ratio, with no ×100, rounding, formatting or styling. A zero divisor writes
    ''' the number 0, not a blank.
    ''' </summary>
    Public Sub WriteRatioCell(ByVal hf As Form, ByVal selRowIndex As Integer, ByVal valueRowOffset As Integer,
            ByVal divisorRowOffset As Integer, ByVal targetRowOffset As Integer, ByVal columnIndex As Integer,
            ByRef dg1 As DataGridView)

        Dim valueText As String = CStr(dg1.Rows(selRowIndex + valueRowOffset).Cells(columnIndex).Value)

        Dim divisorText As String = CStr(dg1.Rows(selRowIndex + divisorRowOffset).Cells(columnIndex).Value)

        Dim valueTotal As Single = CSng(IIf(valueText = "", 0, valueText))

        Dim divisorTotal As Single = CSng(IIf(divisorText = "", 0, divisorText))

        If divisorTotal = 0 Then

            dg1.Rows(selRowIndex + targetRowOffset).Cells(columnIndex).Value = 0

        Else

            dg1.Rows(selRowIndex + targetRowOffset).Cells(columnIndex).Value = valueTotal / divisorTotal

        End If

    End Sub

End Module
End Namespace
