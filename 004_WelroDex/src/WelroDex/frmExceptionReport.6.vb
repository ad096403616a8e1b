' Filters, regroups and totals the exception grid in place. Rows get recomputed variance cells and
' are dropped, bottom-up, according to a minutes threshold, three variance checkboxes, a marker
' value and the staff combo text. The remaining rows are then sorted, outlined into two subtotal
' levels and styled by level. Rows removed here are gone from grdExceptions, and nothing in this
' method restores them. ToggleExpansion runs last, after rows and columns have been sized.
Imports System.ServiceModel
Imports C1.Win.C1FlexGrid
Imports C1.C1Schedule
Imports System.Net.Mail
Imports System.Web
Imports Microsoft.VisualBasic.CompilerServices


Namespace WelroDex
Partial Public Class frmExceptionReport
    Inherits Form

    Public Sub DoFiltering()
        Dim sa As Double = 0
        sa = Val(txtThreshold.Text)
        ' Converts the threshold from minutes to hours and rounds it by formatting and then
        ' re-parsing with Val, so 90 becomes 1.5. Non-numeric text gives 0, which switches off the
        ' whole variance test below.
        sa = Val(Format(sa / 60, CStr(GetLocalizedText(17134))))

        ' Without this column nothing can be filtered, so the grid is left exactly as loaded: no
        ' removals, sort, subtotals or styling.
        If grdExceptions.Cols.IndexOf(CStr(GetLocalizedText(29224))) < 0 Then
            Return
        End If

        Dim rowValue As Object
        Dim currentRow As C1.Win.C1FlexGrid.Row
        Dim lateArgs As Object()
        Dim copyBack As Boolean()
        Dim firstValue As Object
        Dim secondValue As Object

        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        grid = grdExceptions

        grid.BeginUpdate()

        ' Each variance column is shown only when its checkbox is ticked. The same checkboxes
        ' later decide which variances can keep a row.
        grid.Cols(CStr(GetLocalizedText(510800))).Visible = CType(chkrvc, CheckBox).Checked

        grid.Cols(CStr(GetLocalizedText(510828))).Visible = CType(chkcvp, CheckBox).Checked

        grid.Cols(CStr(GetLocalizedText(510852))).Visible = chkRVP.Checked

        ' Walks from the last row upward because RemoveItem shifts every later row up by one, and
        ' a downward loop would skip the row after each removal. Fixed and frozen rows are never
        ' visited, so header rows are never removed.
        For i As Integer = grid.Rows.Count - 1 To grid.Rows.Frozen + grid.Rows.Fixed Step -1

            ' A true Stafffilter means the row will be removed. With the variance test on, a row
            ' starts marked and must earn its place. With it off, the row starts unmarked.
            Dim Stafffilter As Boolean = uchkShowVariances(False) And Not (sa = 0)
            Dim min As Double = 0
            Dim HoursToChange As Double = 0
            Dim otherHours As Double = 0

            If uchkShowVariances(False) And Not (sa = 0) Then

                ' Fills the three variance cells from three hour columns, each rounded the same
                ' way as the threshold. The values are the first minus the second, the third minus
                ' the first, and the third minus the second. For hours 8, 6.5 and 9 this gives
                ' 1.5, 1 and 2.5.
                HoursToChange = CDbl(grid.Rows(i)(CStr(GetLocalizedText(510670))))
                otherHours = CDbl(grid.Rows(i)(CStr(GetLocalizedText(510726))))
                min = HoursToChange - otherHours
                grid.Rows(i)(CStr(GetLocalizedText(510800))) = Val(Format(min, CStr(GetLocalizedText(17134))))

                HoursToChange = CDbl(grid.Rows(i)(CStr(GetLocalizedText(510670))))
                otherHours = CDbl(grid.Rows(i)(CStr(GetLocalizedText(510778))))
                min = otherHours - HoursToChange
                grid.Rows(i)(CStr(GetLocalizedText(510852))) = Val(Format(min, CStr(GetLocalizedText(17134))))

                HoursToChange = CDbl(grid.Rows(i)(CStr(GetLocalizedText(510726))))
                otherHours = CDbl(grid.Rows(i)(CStr(GetLocalizedText(510778))))
                min = otherHours - HoursToChange
                grid.Rows(i)(CStr(GetLocalizedText(510828))) = Val(Format(min, CStr(GetLocalizedText(17134))))

                If grid.Rows(i)(CStr(GetLocalizedText(131624))) = CDate(CStr(GetLocalizedText(510878))) Then
                    grid.Rows(i)(CStr(GetLocalizedText(29224))).ToString().Contains(CStr(GetLocalizedText(510900)))
                End If

                currentRow = grid.Rows(i)
                lateArgs = New Object() {currentRow(CStr(GetLocalizedText(510800)))}
                copyBack = New Boolean() {True}
                ' Late-bound call that takes the cell value by reference. If the callee changes
                ' the argument, copyBack writes it back to the cell, so the cell seen by the
                ' second call may differ from the one seen by the first.
                firstValue = NewLateBinding.LateGet(Nothing, Type.GetTypeFromHandle(ResolveHandleFromToken(16777376)), CStr(GetLocalizedText(510916)), lateArgs, Nothing, Nothing, copyBack)
                If copyBack(0) Then
                    currentRow(CStr(GetLocalizedText(510800))) = lateArgs(0)
                End If
                currentRow = grid.Rows(i)
                lateArgs = New Object() {currentRow(CStr(GetLocalizedText(510800)))}
                copyBack = New Boolean() {True}
                secondValue = NewLateBinding.LateGet(Nothing, Type.GetTypeFromHandle(ResolveHandleFromToken(16777376)), CStr(GetLocalizedText(510916)), lateArgs, Nothing, Nothing, copyBack)
                If copyBack(0) Then
                    currentRow(CStr(GetLocalizedText(510800))) = lateArgs(0)
                End If
                ' Unmarks the row when this variance's checkbox is ticked, the first result
                ' reaches the threshold and the second result is nonzero. Because every step only
                ' clears the mark, any one of the three variances passing keeps the row.
                Stafffilter = CBool(Stafffilter And Not (chkrvc.Checked And firstValue >= sa And secondValue <> 0))

                currentRow = grid.Rows(i)
                lateArgs = New Object() {currentRow(CStr(GetLocalizedText(510852)))}
                copyBack = New Boolean() {True}
                firstValue = NewLateBinding.LateGet(Nothing, Type.GetTypeFromHandle(ResolveHandleFromToken(16777376)), CStr(GetLocalizedText(510916)), lateArgs, Nothing, Nothing, copyBack)
                If copyBack(0) Then
                    currentRow(CStr(GetLocalizedText(510852))) = lateArgs(0)
                End If
                currentRow = grid.Rows(i)
                lateArgs = New Object() {currentRow(CStr(GetLocalizedText(510852)))}
                copyBack = New Boolean() {True}
                secondValue = NewLateBinding.LateGet(Nothing, Type.GetTypeFromHandle(ResolveHandleFromToken(16777376)), CStr(GetLocalizedText(510916)), lateArgs, Nothing, Nothing, copyBack)
                If copyBack(0) Then
                    currentRow(CStr(GetLocalizedText(510852))) = lateArgs(0)
                End If
                Stafffilter = CBool(Stafffilter And Not (chkRVP.Checked And firstValue >= sa And secondValue <> 0))

                currentRow = grid.Rows(i)
                lateArgs = New Object() {currentRow(CStr(GetLocalizedText(510828)))}
                copyBack = New Boolean() {True}
                firstValue = NewLateBinding.LateGet(Nothing, Type.GetTypeFromHandle(ResolveHandleFromToken(16777376)), CStr(GetLocalizedText(510916)), lateArgs, Nothing, Nothing, copyBack)
                If copyBack(0) Then
                    currentRow(CStr(GetLocalizedText(510828))) = lateArgs(0)
                End If
                currentRow = grid.Rows(i)
                lateArgs = New Object() {currentRow(CStr(GetLocalizedText(510828)))}
                copyBack = New Boolean() {True}
                secondValue = NewLateBinding.LateGet(Nothing, Type.GetTypeFromHandle(ResolveHandleFromToken(16777376)), CStr(GetLocalizedText(510916)), lateArgs, Nothing, Nothing, copyBack)
                If copyBack(0) Then
                    currentRow(CStr(GetLocalizedText(510828))) = lateArgs(0)
                End If
                Stafffilter = CBool(Stafffilter And Not (CType(chkcvp, CheckBox).Checked And firstValue >= sa And secondValue <> 0))

            End If

            rowValue = grdExceptions.Rows(i)(CStr(GetLocalizedText(29224)))

            ' A row whose value in this column equals this specific text is marked for removal,
            ' regardless of the variance result.
            If rowValue = GetLocalizedText(16318) Then
                Stafffilter = True
            End If

            ' The staff filter is a case-insensitive substring match and can only add removals. An
            ' empty combo, an empty cell or a row already marked leaves the mark unchanged.
            If cmbStaffList.Text <> "" Then
                If rowValue IsNot Nothing Then
                    If Not Stafffilter Then
                        Stafffilter = Not rowValue.ToString().ToUpper().Contains(cmbStaffList.Text.ToUpper())
                    End If
                End If
            End If

            If Stafffilter Then
                grdExceptions.RemoveItem(i)
            End If
        Next

        ' Hides the grid's last column once filtering is done. Its data stays in the grid.
        grdExceptions.Cols(grid.Cols.Count - 1).Visible = False

        grid.EndUpdate()
        grid = Nothing

        grdExceptions.BeginUpdate()

        ' Sorts over columns 0 through 2, each column using the direction set on its own Sort
        ' property. Subtotal starts a new group wherever the grouping value changes, so equal keys
        ' must be adjacent before the outline is built.
        grdExceptions.Cols(0).Sort = SortFlags.Ascending
        grdExceptions.Cols(1).Sort = SortFlags.Ascending
        grdExceptions.Cols(3).Sort = SortFlags.Ascending
        grdExceptions.Sort(SortFlags.UseColSort, 0, 2)

        Dim outlineGrid As C1.Win.C1FlexGrid.C1FlexGrid
        outlineGrid = grdExceptions

        ' Draws the outline tree in column 0, the outermost grouping column used by the level-0
        ' subtotals below.
        outlineGrid.Tree.Column = 0
        outlineGrid.AllowMerging = CType(9, AllowMergingEnum)
        outlineGrid.Tree.Style = TreeStyleFlags.SimpleLeaf

        ' Adds level-1 subtotal node rows wherever column 1 changes, each call summing one listed
        ' column under the same caption.
        outlineGrid.Subtotal(AggregateEnum.Sum, 1, 1, outlineGrid.Cols(CStr(GetLocalizedText(510926))).Index, CStr(GetLocalizedText(90944)))
        outlineGrid.Subtotal(AggregateEnum.Sum, 1, 1, outlineGrid.Cols(CStr(GetLocalizedText(510926))).Index, CStr(GetLocalizedText(90944)))
        outlineGrid.Subtotal(AggregateEnum.Sum, 1, 1, outlineGrid.Cols(CStr(GetLocalizedText(510952))).Index, CStr(GetLocalizedText(90944)))
        outlineGrid.Subtotal(AggregateEnum.Sum, 1, 1, outlineGrid.Cols(CStr(GetLocalizedText(510976))).Index, CStr(GetLocalizedText(90944)))
        outlineGrid.Subtotal(AggregateEnum.Sum, 1, 1, outlineGrid.Cols(CStr(GetLocalizedText(510998))).Index, CStr(GetLocalizedText(90944)))
        outlineGrid.Subtotal(AggregateEnum.Sum, 1, 1, outlineGrid.Cols(CStr(GetLocalizedText(510852))).Index, CStr(GetLocalizedText(90944)))
        outlineGrid.Subtotal(AggregateEnum.Sum, 1, 1, outlineGrid.Cols(CStr(GetLocalizedText(510828))).Index, CStr(GetLocalizedText(90944)))

        ' Adds the level-0 totals, grouped on column 0, over the same summed columns as the inner
        ' level.
        outlineGrid.Subtotal(AggregateEnum.Sum, 0, 0, outlineGrid.Cols(CStr(GetLocalizedText(510926))).Index, CStr(GetLocalizedText(90944)))
        outlineGrid.Subtotal(AggregateEnum.Sum, 0, 0, outlineGrid.Cols(CStr(GetLocalizedText(510952))).Index, CStr(GetLocalizedText(90944)))
        outlineGrid.Subtotal(AggregateEnum.Sum, 0, 0, outlineGrid.Cols(CStr(GetLocalizedText(510976))).Index, CStr(GetLocalizedText(90944)))
        outlineGrid.Subtotal(AggregateEnum.Sum, 0, 0, outlineGrid.Cols(CStr(GetLocalizedText(510998))).Index, CStr(GetLocalizedText(90944)))
        outlineGrid.Subtotal(AggregateEnum.Sum, 0, 0, outlineGrid.Cols(CStr(GetLocalizedText(510852))).Index, CStr(GetLocalizedText(90944)))
        outlineGrid.Subtotal(AggregateEnum.Sum, 0, 0, outlineGrid.Cols(CStr(GetLocalizedText(510828))).Index, CStr(GetLocalizedText(90944)))

        ' Styles only the inserted node rows, by level. Level-0 rows get one row style plus a
        ' separate cell style on a named column, and level-1 rows get another row style. Data rows
        ' keep their existing look.
        For rowIndex As Integer = outlineGrid.Rows.Fixed To outlineGrid.Rows.Count - 1
            If outlineGrid.Rows(rowIndex).IsNode Then
                If outlineGrid.Rows(rowIndex).Node.Level = 0 Then
                    outlineGrid.Rows(rowIndex).Style = outlineGrid.Styles(CStr(GetLocalizedText(496330)))
                    outlineGrid.SetCellStyle(rowIndex, outlineGrid.Cols(CStr(GetLocalizedText(319492))).Index, outlineGrid.Styles(CStr(GetLocalizedText(496350))))
                ElseIf outlineGrid.Rows(rowIndex).Node.Level = 1 Then
                    outlineGrid.Rows(rowIndex).Style = outlineGrid.Styles(CStr(GetLocalizedText(496372)))
                End If
            End If
        Next

        outlineGrid = Nothing

        grdExceptions.EndUpdate()
        ' Sizing happens after EndUpdate so it measures the final rows, subtotal captions and
        ' styles. ToggleExpansion then works on this finished layout.
        grdExceptions.AutoSizeRows()
        grdExceptions.AutoSizeCols()

        ToggleExpansion()
    End Sub
End Class
End Namespace
