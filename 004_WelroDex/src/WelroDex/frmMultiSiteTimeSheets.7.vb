' Filters the time-sheet table by the chosen staff member plus a fixed condition and binds the
' matching rows to grdTimeSheets. It then builds a three-level subtotal tree summing the fixed and
' dynamic numeric columns. It hides trailing columns and, optionally, dynamic columns with no
' non-zero values. DoFiltering finishes by calling ToggleExpansion, which sets how deep the tree
' opens from the expansion checkboxes.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmMultiSiteTimeSheets
    Inherits Form

#Region "Printing"

#End Region

#Region "Members"

#End Region

#Region "Methods"

    Sub DoFiltering()
        Dim Filter As String = ""
        Dim newT As DataTable
        Dim selectedData() As DataRow
        Dim fg As C1FlexGrid
        Dim grid As C1FlexGrid
        Dim row As Integer
        Dim c As Integer
        Dim x As Integer
        Dim r As Integer
        Dim isBlank As Boolean
        Dim colIndex As Integer
        Dim value As Double

        ' RefreshInfo is expected to load _timeSheetTable when it is missing, because the Select
        ' below reads it directly.
        If _timeSheetTable Is Nothing Then
            RefreshInfo()
        End If

        _filterApplied = True

        ' Empty staff text adds no staff clause, so only the fixed clause filters the rows.
        If cmbStaffList.Text <> "" Then
            Filter = Global.StringTable.StringTable.GetMessageText(515572) & cmbStaffList.Text & Global.StringTable.StringTable.GetMessageText(515610)
        End If

        If _filterApplied Then
            ' The separator text goes in only when a staff clause already exists, so it always
            ' sits between two clauses and never leads the filter.
            If Filter <> "" Then
                Filter = Filter & Global.StringTable.StringTable.GetMessageText(125730)
            End If
            Filter &= Global.StringTable.StringTable.GetMessageText(516774)
        End If

        Me.Cursor = Cursors.WaitCursor

        newT = Nothing
        ' Select returns the matching rows ordered by the sort expression from the string table.
        selectedData = _timeSheetTable.Select(Filter, Global.StringTable.StringTable.GetMessageText(516814))

        ' CopyToDataTable throws on an empty row array, so when nothing matches newT stays Nothing
        ' and the grid is bound to nothing.
        If selectedData.Length > 0 Then
            newT = selectedData.CopyToDataTable()
        End If

        fg = grdTimeSheets
        ' Unbinding, clearing and dropping the grid filter before rebinding removes the previous
        ' data and its subtotal rows.
        fg.DataSource = Nothing
        fg.Clear()
        fg.ClearFilter()
        fg.DataSource = newT

        If newT IsNot Nothing Then
            fg.Cols(Global.StringTable.StringTable.GetMessageText(515242)).Format = Global.StringTable.StringTable.GetMessageText(23478)
            fg.Cols(Global.StringTable.StringTable.GetMessageText(516676)).Format = Global.StringTable.StringTable.GetMessageText(516904)
            fg.Cols(Global.StringTable.StringTable.GetMessageText(515218)).Format = Global.StringTable.StringTable.GetMessageText(516904)
            fg.Cols(Global.StringTable.StringTable.GetMessageText(515242)).Visible = False
        End If

        fg = Nothing

        If newT IsNot Nothing Then
            grid = grdTimeSheets
            ' Tree nodes in column 0 let the subtotal rows at levels 0 to 2 collapse and expand.
            grid.Tree.Column = 0
            grid.Tree.Style = TreeStyleFlags.CompleteLeaf

            ' Existing subtotals are cleared first so that repeated filtering does not stack extra
            ' total rows.
            grid.Subtotal(AggregateEnum.Clear)
            ' Each Subtotal call passes the same number as level and group column, so level 1
            ' totals rows that share a value in column 1. Every summed column gets levels 0, 1 and
            ' 2.
            grid.Subtotal(AggregateEnum.Sum, 0, 0, grid.Cols(Global.StringTable.StringTable.GetMessageText(516676)).Index, Global.StringTable.StringTable.GetMessageText(90944))
            grid.Subtotal(AggregateEnum.Sum, 1, 1, grid.Cols(Global.StringTable.StringTable.GetMessageText(516676)).Index, Global.StringTable.StringTable.GetMessageText(90944))
            grid.Subtotal(AggregateEnum.Sum, 2, 2, grid.Cols(Global.StringTable.StringTable.GetMessageText(516676)).Index, Global.StringTable.StringTable.GetMessageText(90944))
            grid.Subtotal(AggregateEnum.Sum, 0, 0, grid.Cols(Global.StringTable.StringTable.GetMessageText(515218)).Index, Global.StringTable.StringTable.GetMessageText(90944))
            grid.Subtotal(AggregateEnum.Sum, 1, 1, grid.Cols(Global.StringTable.StringTable.GetMessageText(515218)).Index, Global.StringTable.StringTable.GetMessageText(90944))
            grid.Subtotal(AggregateEnum.Sum, 2, 2, grid.Cols(Global.StringTable.StringTable.GetMessageText(515218)).Index, Global.StringTable.StringTable.GetMessageText(90944))
            grid.Subtotal(AggregateEnum.Sum, 0, 0, grid.Cols(Global.StringTable.StringTable.GetMessageText(516924)).Index, Global.StringTable.StringTable.GetMessageText(90944))
            grid.Subtotal(AggregateEnum.Sum, 1, 1, grid.Cols(Global.StringTable.StringTable.GetMessageText(516924)).Index, Global.StringTable.StringTable.GetMessageText(90944))
            grid.Subtotal(AggregateEnum.Sum, 2, 2, grid.Cols(Global.StringTable.StringTable.GetMessageText(516924)).Index, Global.StringTable.StringTable.GetMessageText(90944))

            ' Columns named in _columnNames get the same numeric format and three-level sums as
            ' the fixed columns.
            For row = 0 To _columnNames.Count - 1
                grid.Cols(_columnNames(row)).Format = Global.StringTable.StringTable.GetMessageText(516904)
                grid.Subtotal(AggregateEnum.Sum, 0, 0, grid.Cols(_columnNames(row)).Index, Global.StringTable.StringTable.GetMessageText(90944))
                grid.Subtotal(AggregateEnum.Sum, 1, 1, grid.Cols(_columnNames(row)).Index, Global.StringTable.StringTable.GetMessageText(90944))
                grid.Subtotal(AggregateEnum.Sum, 2, 2, grid.Cols(_columnNames(row)).Index, Global.StringTable.StringTable.GetMessageText(90944))
            Next

            ' Every column from the named one to the last is hidden. The branch below then
            ' re-shows the _columnNames columns that have values, or all of them.
            Dim fromCol As Integer = grid.Cols(Global.StringTable.StringTable.GetMessageText(43298)).Index
            Dim toCol As Integer = grid.Cols.Count - 1

            For c = fromCol To toCol
                grid.Cols(c).Visible = False
            Next

            ' A column counts as blank only when every non-fixed row, subtotal rows included, is
            ' DBNull or zero.
            If chkHideBlankCols.Checked Then
                For x = 0 To _columnNames.Count - 1
                    isBlank = True
                    colIndex = grid.Cols(_columnNames(x)).Index

                    For r = grid.Rows.Fixed To grid.Rows.Count - 1
                        value = 0
                        ' DBNull cells are skipped and leave value at 0, so they never make a
                        ' column non-blank.
                        If Not IsDBNull(grid(r, colIndex)) Then
                            value = CDbl(grid(r, colIndex))
                            If Val(value) <> 0 Then
                                isBlank = False
                            End If
                            If Not String.IsNullOrEmpty(CStr(grid(r, colIndex))) Then
                                If Val(value) <> 0 Then
                                    isBlank = False
                                End If
                            End If
                        End If
                    Next

                    ' Visibility is set once all rows are scanned, so a single non-zero cell
                    ' anywhere keeps the column shown.
                    grid.Cols(colIndex).Visible = Not isBlank
                Next
            Else
                For x = 0 To _columnNames.Count - 1
                    grid.Cols(_columnNames(x)).Visible = True
                Next
            End If

            grid = Nothing
        End If

        Me.Cursor = Cursors.Default
        ' Rows and columns are autosized after rebinding so that their sizes fit the new content.
        grdTimeSheets.AutoSizeRows()
        grdTimeSheets.AutoSizeCols()
        ToggleExpansion()
    End Sub

    ''' <summary>
    ''' Checkboxes are tested in priority order, date then staff then site, and the first one
    ''' checked sets the depth. For example, with only chkExpStaff checked, Tree.Show(2) opens nodes
    ''' down to level 2.
    ''' </summary>
    Sub ToggleExpansion()
        Dim fg As C1FlexGrid = grdTimeSheets

        If Me.chkExpDate.Checked Then
            fg.Tree.Show(3)
        Else
            If Me.chkExpStaff.Checked Then
                fg.Tree.Show(2)
            Else
                If Me.chkExpSite.Checked Then
                    fg.Tree.Show(1)
                Else
                    fg.Tree.Show(0)
                End If
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
