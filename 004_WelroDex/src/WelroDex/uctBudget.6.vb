' Fills, totals and formats a budget control's costing grid (grdCosting) and formats its
' maximum-budget grid (dgMaximumBudget). LoadData fills the costing grid with wages or hours,
' depending on the dollars option, and then calls SetGridStyle. SetGridStyle can build subtotal
' and grand-total rows through ShowTotals before it sets alignment, number formats, bold columns
' and alternating row colours. Toggling the subtotal checkbox rebinds the grid to an unsorted
' dtCosting before restyling, while a user sort restyles without adding totals again.
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Partial Public Class uctBudget
    Inherits System.Windows.Forms.UserControl

#Region "Grid"
    Private Sub SetGridStyle(Optional addTotals As Boolean = True)
        Dim intRow As Integer
        Dim p As Integer

        ' During a capture, NewLookSetGridStyle is used instead; NewLookAdjustGridSize is detached
        ' from SizeChanged around that call so restyling does not trigger it, and it is reattached
        ' afterwards.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            RemoveHandler CType(grdCosting, C1.Win.C1FlexGrid.C1FlexGrid).SizeChanged, AddressOf NewLookAdjustGridSize
            NewLookSetGridStyle()
            AddHandler CType(grdCosting, C1.Win.C1FlexGrid.C1FlexGrid).SizeChanged, AddressOf NewLookAdjustGridSize

            Exit Sub
        End If

        ' The after-sort handler passes False so existing subtotal rows are not added a second
        ' time.
        If addTotals Then
            ShowTotals()
        End If

        With CType(grdCosting, C1.Win.C1FlexGrid.C1FlexGrid)

            .AllowEditing = False
            .AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Both
            .Cols.Frozen = 2

            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
            .Rows(0).AllowMerging = True

            ' Columns from index 2 on are right-aligned; columns 0 and 1 are the grouping columns
            ' that ShowTotals sorts and subtotals on.
            For p = 0 To .Cols.Count - 1
                If p > 1 Then
                    .Cols(p).Style.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                End If

                If .Cols(p).Name.Contains(GetLocalizedText(181262)) OrElse .Cols(p).Name.Contains(GetLocalizedText(235826)) OrElse .Cols(p).Name.Contains(GetLocalizedText(235862)) Then
                    .Cols(p).Style.Font = New Font(Me.Font.FontFamily, 8, FontStyle.Bold)
                End If

                If .Cols(p).Name.Contains(GetLocalizedText(573026)) Then
                    .Cols(p).StyleNew.Format = "##,##0.00"
                Else
                    .Cols(p).StyleNew.Format = GetLocalizedText(552036)
                End If

            Next

            ' Only data rows at even indices are shaded, and subtotal node rows are skipped; with
            ' one fixed row, rows 2, 4 and 6 get the alternate colour.
            For intRow = .Rows.Fixed To .Rows.Count - 1
                If Not .Rows(intRow).IsNode Then
                    If intRow Mod 2 = 0 Then
                        If AppSettings.ControlHelpers.CaptureInProgress AndAlso ENABLE_REBRAND AndAlso IsRebrandDarkModeEnabled() Then
                            .Rows(intRow).StyleNew.BackColor = ALT_ROW
                        Else
                            .Rows(intRow).StyleNew.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                        End If
                    End If
                End If
            Next

            .AutoSizeCols()

        End With

    End Sub
    Private Sub ShowTotals()

        With CType(grdCosting, C1.Win.C1FlexGrid.C1FlexGrid)

            .SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData

            ' With subtotals on, Gross Wage is moved to index 0 so it becomes the first sort key
            ' and the level-1 grouping column.
            If chkShowSubtotal.Checked Then
                .Cols.Move(.Cols("Gross Wage").Index, 0)
            End If

            ' Sorting on columns 0 and 1 keeps rows with equal key values next to each other, so
            ' each group gets a single subtotal row.
            .Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 0, 1)

            .Tree.Column = 0
            .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf

            Dim intCol As Integer

            ' For every numeric column, a level-1 sum is grouped on column 0 when subtotals are
            ' on, and a level-0 grand total with group column -1 sums all rows.
            For intCol = 2 To .Cols.Count - 1
                If chkShowSubtotal.Checked Then
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, 0, intCol, GetLocalizedText(35848))
                End If
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, intCol, "Total")
            Next

            ' Expanding the outline to level 2 keeps the data rows visible under their subtotal
            ' nodes.
            .Tree.Show(2)

            ' Puts Gross Wage back at index 1 once the totals are built.
            If .Cols(0).Name.Contains("Gross Wage") Then
                .Cols.Move(0, 1)
            End If

        End With

    End Sub
    Private Sub chkShowSubtotal_CheckedChanged(sender As Object, e As EventArgs)
        ResetBinding()
        SetGridStyle()
    End Sub
    ''' <summary>
    ''' Adds one right-aligned column, 100 pixels wide, to dgMaximumBudget for the given department
    ''' name.
    ''' </summary>
    Private Sub SetupBudgetDepartments(DepartmentName As String)
        Dim Column As New DataGridViewColumn
        With Column
            .HeaderText = DepartmentName
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Format = ""
            .CellTemplate = New DataGridViewTextBoxCell()
            .CellTemplate.Style.Format = ""
            .Width = 100
            dgMaximumBudget.Columns.Add(Column)

        End With

    End Sub
    ''' <summary>
    ''' Zero values show as blank, and other values get thousands separators and two decimals:
    ''' "1234.5" becomes "1,234.50". Any value that fails to convert is blanked by the Catch.
    ''' </summary>
    Private Sub dgMaximumBudget_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
        If e.ColumnIndex >= 0 Then
            Dim intValue As Single = 0

            Try
                If TypeOf e.Value Is String Then

                    If e.Value <> "" Then
                        intValue = CSng(e.Value)
                        If intValue <> 0 Then
                            e.Value = Format(intValue, "##,##0.00")
                        Else
                            e.Value = ""
                        End If
                    End If

                Else
                    If e.Value = 0 Then
                        e.Value = ""
                    Else
                        intValue = CSng(e.Value)
                        e.Value = Format(intValue, "##,##0.00")
                    End If

                End If

            Catch ex As Exception

                e.Value = ""

            End Try
        End If

    End Sub

#End Region

    Public Sub LoadData()

        If radDollars.Checked Then
            FillWages()
            SetGridStyle()

            Exit Sub
        End If

        FillHours(Nothing)
        SetGridStyle()

    End Sub

    Public Sub grdCosting_AfterSort(sender As Object, e As C1.Win.C1FlexGrid.SortColEventArgs)
        SetGridStyle(False)

    End Sub

    Private Sub ResetBinding()

        ' The grid property whose name comes from the message table is set to Nothing, the table's
        ' sort is cleared, and the property is then set back to dtCosting, so the grid rebuilds
        ' from unsorted data without the earlier subtotal rows.
        CallByName(grdCosting, StringTable.StringTable.GetMessageText(1004440), CallType.Set, New Object() {Nothing})

        dtCosting.DefaultView.Sort = String.Empty

        CallByName(grdCosting, StringTable.StringTable.GetMessageText(1004440), CallType.Set, New Object() {dtCosting})

    End Sub


End Class
End Namespace
