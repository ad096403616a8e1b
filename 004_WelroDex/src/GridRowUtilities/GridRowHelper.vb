' Helpers over C1FlexGrid rows that pick out detail rows by a cell value or a true flag column,
' group rows by one column's value, set or invert a column across the grid, and hide group rows
' that have no visible detail rows. Most routines skip node (group or subtotal) rows and start at
' Rows.Fixed, so header rows are never touched. The routines share no state, and none needs to be
' called before another. Some take a grid, and others take a row list the caller has already
' collected.
Imports C1.Win.C1FlexGrid

Namespace GridRowUtilities
Module GridRowHelper

    ''' <summary>
    ''' Returns the non-node rows whose value in sCol equals sSearchFor. When iLen is positive, only
    ''' the first iLen characters of each side are compared, so it works as a prefix match. For
    ''' example, iLen=3 and "abcdef" without MatchCase gives "ABC". A cell holding "abcxyz" matches,
    ''' but "Ab" gives "AB" and does not match.
    ''' </summary>
    Public Function FindRowsByValue(ByVal oList As List(Of Row), ByVal sCol As String, ByVal sSearchFor As String, ByVal bInclInvisible As Boolean, ByVal MatchCase As Boolean, ByVal iLen As Integer) As List(Of Row)
        FindRowsByValue = New List(Of Row)

        Dim sSearchForU As String = If(MatchCase, sSearchFor, sSearchFor.ToUpper)

        ' The If() caps the length at the string's own length, so a short search text is compared
        ' whole.
        If iLen > 0 Then sSearchForU = Left(sSearchForU, If(iLen >= Len(sSearchForU), Len(sSearchForU), iLen))

        For iRow As Integer = 0 To oList.Count - 1
            Dim r As Row = oList(iRow)
            If Not r.IsNode Then             'exclude group rows
                If r.Visible OrElse bInclInvisible Then
                    Dim v As String = r.Item(sCol)
                    ' A Nothing cell is left as Nothing rather than upper-cased.
                    If Not MatchCase AndAlso v IsNot Nothing Then v = v.ToUpper
                    If iLen > 0 Then v = Left(v, If(iLen >= Len(v), Len(v), iLen))
                    If sSearchForU = v Then FindRowsByValue.Add(r)
                End If
            End If
        Next 'Row

    End Function

    ''' <summary>
    ''' Buckets detail rows by the text of GroupCol. The keys come out in SortedList order, and each
    ''' list keeps the rows in grid order.
    ''' </summary>
    Public Function GroupRowsByColumn(c1fg As C1FlexGrid, ByVal GroupCol As String, ByVal bInclInvisible As Boolean) As SortedList(Of String, List(Of Row))

        GroupRowsByColumn = New SortedList(Of String, List(Of Row))

        Dim lineitem_GroupCol_key_res As String

        'From Top line to Last line
        For i As Integer = c1fg.Rows.Fixed To c1fg.Rows.Count - 1
            Dim r As Row = c1fg.Rows(i)
            If Not r.IsNode Then    'exclude subtotal rows
                If r.Visible OrElse bInclInvisible Then
                    lineitem_GroupCol_key_res = CStr(r.Item(GroupCol))
                    If GroupRowsByColumn.ContainsKey(lineitem_GroupCol_key_res) = False Then
                        GroupRowsByColumn.Add(lineitem_GroupCol_key_res, New List(Of Row))
                    End If
                    ' Each row is added at most once to its bucket.
                    If GroupRowsByColumn.Item(lineitem_GroupCol_key_res).Contains(r) = False Then
                        GroupRowsByColumn.Item(lineitem_GroupCol_key_res).Add(r)
                    End If
                End If
            End If
        Next 'Row

    End Function

    Public Function CollectVisibleRows(oColl As RowCollection, fromIndex As Integer, Optional bInclInvisible As Boolean = True, Optional bInclSubtotals As Boolean = True) As List(Of Row)

        CollectVisibleRows = New List(Of Row)

        'collect the rows in collection to a list

        For i As Integer = fromIndex To oColl.Count - 1
            Dim r As Row = oColl(i)
            If r.IsNode AndAlso bInclSubtotals Then Continue For
            If Not r.Visible AndAlso bInclInvisible Then Continue For
            CollectVisibleRows.Add(r)
        Next

    End Function

    ''' <summary>
    ''' Returns detail rows whose cell in ColName converts to True. An unknown column name gives an
    ''' empty list.
    ''' </summary>
    Public Function FindRowsWithColumnFlag(c As C1FlexGrid, ByVal ColName As String, ByVal bInclInvisible As Boolean) As List(Of Row)

        FindRowsWithColumnFlag = New List(Of Row)

        With c
            Dim iCol As Integer = .Cols.IndexOf(ColName)
            If iCol < 0 Then Exit Function

            'From Top line to Last line
            For i As Integer = .Rows.Fixed To .Rows.Count - 1
                If Not .Rows(i).IsNode Then    'exclude subtotal rows
                    ' A DBNull cell counts as False, so a blank flag never selects a row.
                    If CBool(If(IsDBNull(.Item(i, iCol)), False, .Item(i, iCol))) AndAlso _
                        (bInclInvisible AndAlso .Rows(i).Visible Or _
                        Not bInclInvisible) Then
                        FindRowsWithColumnFlag.Add(.Rows(i))
                    End If
                End If
            Next
        End With

    End Function

    ''' <summary>
    ''' Tests each visible node row on its own. It scans the rows below the node until it reaches a
    ''' node at the same or a higher level (Level &lt;= its own) or the end of the grid. Deeper
    ''' nested nodes are stepped over, so their detail rows still count. For example, take node L0
    ''' at row 5, node L1 at row 6, a hidden detail at row 7 and a visible detail at row 8. Row 5
    ''' stays visible because row 8 is found first.
    ''' </summary>
    Public Sub ApplyNodeVisibility(ByRef c1FG As C1FlexGrid, ByVal bVisible As Boolean)
        'Show all rows, or hide the group rows that have no visible detail rows below them

        Dim lastRow As Integer = c1FG.Rows.Count - 1
        Dim rNode As Row
        Dim bHide As Boolean

        For n As Integer = c1FG.Rows.Fixed To lastRow
            rNode = c1FG.Rows(n)
            Dim firstCell As Object = rNode(0)

            ' With bVisible set, every row from Rows.Fixed on is shown, node rows included.
            If bVisible Then
                rNode.Visible = True
            ElseIf rNode.IsNode AndAlso rNode.Visible Then

                bHide = True
                Dim nr As Integer = n + 1
                Dim bEndOfData As Boolean = (nr > c1FG.Rows.Count - 1)
                While Not bEndOfData
                    Dim rSub As Row = c1FG.Rows(nr)

                    If rSub.IsNode Then
                        If rSub.Node.Level <= rNode.Node.Level Then Exit While
                    ElseIf rSub.Visible Then
                        bHide = False
                        Exit While
                    End If

                    nr += 1
                    bEndOfData = (nr > c1FG.Rows.Count - 1)
                End While

                ' Only nodes are hidden here. A node that is already hidden is not checked again.
                If bHide Then rNode.Visible = False
            End If
        Next

    End Sub

    Public Function SelectTruthyRows(ThyList As List(Of Row), ByVal sTotalCol As String, bInclInvisible As Boolean) As List(Of Row)

        SelectTruthyRows = New List(Of Row)

        For i As Integer = 0 To ThyList.Count - 1
            Dim r As Row = ThyList(i)
            If Not r.IsNode Then             'exclude group rows
                If CBool(r.Item(sTotalCol)) AndAlso (bInclInvisible AndAlso r.Visible Or Not bInclInvisible) Then
                    SelectTruthyRows.Add(r)
                End If
            End If
        Next 'Row

    End Function

    ''' <summary>
    ''' Cells are written with Redraw off, so the grid repaints once at the end instead of once per
    ''' row.
    ''' </summary>
    Public Sub SetColumnCellValue(c1fg As C1FlexGrid, ByVal CheckboxCol As String, ByVal bVisibleOnly As Boolean, bSet As Boolean)
        'Set the value of the checkbox column in all detail rows, or in the visible ones only

        With c1fg

            Dim iChkCol As Integer = .Cols.IndexOf(CheckboxCol)
            Dim iFstRow As Integer
            Dim iLastRow As Integer

            If iChkCol >= 0 Then

                .Redraw = False

                iFstRow = .Rows.Fixed
                iLastRow = .Rows.Count - 1

                For i As Integer = iFstRow To iLastRow

                    If .Rows(i).IsNode Then Continue For

                    ' AndAlso binds tighter than Or. The test reads (bVisibleOnly AndAlso Visible)
                    ' Or Not bVisibleOnly, so every detail row qualifies when bVisibleOnly is
                    ' False.
                    If bVisibleOnly AndAlso .Rows(i).Visible Or Not bVisibleOnly Then

                        .Item(i, iChkCol) = bSet

                    End If

                Next

                .Redraw = True

            End If

        End With 'c1fg

    End Sub

    ''' <summary>
    ''' Flips the value in GroupCol for each detail row, or for visible detail rows only. A missing
    ''' column leaves the grid untouched, and Redraw is never turned off in that case.
    ''' </summary>
    Public Sub NegateColumnValues(c1fg As C1FlexGrid, ByVal GroupCol As String, ByVal bVisibleOnly As Boolean)
        With c1fg

            Dim iGrpCol As Integer = .Cols.IndexOf(GroupCol)
            If iGrpCol < 0 Then Exit Sub

            'disable for performance improvement
            .Redraw = False

            Dim iFstRow As Integer = .Rows.Fixed
            Dim iLastRow As Integer = .Rows.Count - 1

            For i As Integer = iFstRow To iLastRow

                If .Rows(i).IsNode Then Continue For

                If bVisibleOnly AndAlso .Rows(i).Visible Or Not bVisibleOnly Then
                    .Item(i, iGrpCol) = Not .Item(i, iGrpCol)
                End If

            Next

            .Redraw = True

        End With

    End Sub

End Module
End Namespace
