' Lets rows be reordered by dragging them within the grid, and edits multiline text cells in a
' floating text box. MouseDown records the row under column 0 and a drag-threshold box. MouseMove
' starts DoDragDrop once the pointer leaves that box, with a 20 ms timer that scrolls the grid
' while the pointer is over the column headers or a visible horizontal scroll bar.
' QueryContinueDrag moves the row on drop. mDragRow is the shared drag state: clearing it ends the
' drop logic and makes the timer shut itself down. A click on a multiline column opens txtEdit
' over the cell, scrolling keeps it aligned, and leaving it writes the text back to the held cell.
Option Strict On
Option Explicit On
Option Infer Off

Namespace WelroDex
    Partial Public Class uctGrid
        Inherits System.Windows.Forms.UserControl


        ''' <summary>
        ''' When mDragRow has been cleared by a drop or cancel, the tick stops and disposes its own
        ''' timer, so it cannot outlive the drag.
        ''' </summary>
        Private Sub mtmrDragScroll_Tick(ByVal sender As Object, ByVal e As System.EventArgs)

            Dim pt As Point
            Dim iEndCell As Integer
            Dim iGridWidth As Integer
            Dim i As Integer

            If mDragRow Is Nothing Then
                DirectCast(sender, System.Windows.Forms.Timer).Stop()
                DirectCast(sender, System.Windows.Forms.Timer).Dispose()
                mtmrDragScroll = Nothing
                Return
            End If

            ' This is the height of a visible horizontal scroll bar, or 0 if there is none; it
            ' forms the bottom hot zone that scrolls down.
            iGridWidth = 0
            iEndCell = mGrid.Controls.Count - 1
            For i = 0 To iEndCell
                If TypeOf mGrid.Controls(i) Is HScrollBar Then
                    If mGrid.Controls(i).Visible Then
                        iGridWidth = mGrid.Controls(i).Height
                    End If
                End If
            Next i

            ' The Static counter survives between ticks, so a scroll happens only every 5th tick
            ' in a hot zone (about 100 ms at the 20 ms interval). It resets to 0 whenever the
            ' pointer is outside both zones.
            Static iScrollCount As Integer = 0

            pt = mGrid.PointToClient(MousePosition)

            If pt.Y < mGrid.ColumnHeadersHeight Then
                iScrollCount = iScrollCount + 1
                If iScrollCount = 5 Then
                    ' Scrolling up stops at row 0 and keeps the current first displayed column.
                    If mGrid.FirstDisplayedCell.RowIndex > 0 Then
                        mGrid.FirstDisplayedCell = mGrid.Rows(mGrid.FirstDisplayedCell.RowIndex - 1).Cells(mGrid.FirstDisplayedCell.ColumnIndex)
                    End If
                    iScrollCount = 0
                End If
            Else
                pt = mGrid.PointToClient(MousePosition)
                If pt.Y > mGrid.Height - iGridWidth Then
                    iScrollCount = iScrollCount + 1
                    If iScrollCount = 5 Then
                        ' Example: with 20 rows, first displayed row 10 and 8 fully shown rows, 18
                        ' >= 19 is false, so the grid scrolls to row 11. At row 11, 19 >= 19 stops
                        ' further scrolling.
                        If mGrid.FirstDisplayedCell.RowIndex + mGrid.DisplayedRowCount(False) >= mGrid.RowCount - 1 Then
                            iScrollCount = 0
                            Exit Sub
                        End If
                        mGrid.FirstDisplayedCell = mGrid.Rows(mGrid.FirstDisplayedCell.RowIndex + 1).Cells(mGrid.FirstDisplayedCell.ColumnIndex)
                        iScrollCount = 0
                    End If
                Else
                    iScrollCount = 0
                End If
            End If

        End Sub


        ''' <summary>
        ''' DoDragDrop blocks until the drop or cancel. The tick may already have disposed the timer
        ''' and set the field to Nothing, hence the IsNot Nothing check after it.
        ''' </summary>
        Private Sub mGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            If mbAllowRowDrag = True Then
                If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then
                    If mrecDragBox <> Rectangle.Empty Then
                        If mrecDragBox.Contains(e.X, e.Y) = False Then

                            ' The control's name goes into the drag data, and the other handlers
                            ' act only when mDragRow.Text equals Me.Name.
                            mDragRow = New CellContext(Me.mGrid.Rows(miRowToMove), Me.Name)
                            mtmrDragScroll = New System.Windows.Forms.Timer()
                            AddHandler mtmrDragScroll.Tick, AddressOf mtmrDragScroll_Tick
                            mtmrDragScroll.Interval = 20
                            mtmrDragScroll.Enabled = True
                            mGrid.DoDragDrop(mDragRow, DragDropEffects.Move)
                            If mtmrDragScroll IsNot Nothing Then
                                mtmrDragScroll.Stop()
                                mtmrDragScroll.Dispose()
                                mtmrDragScroll = Nothing
                            End If

                        End If
                    End If
                End If
            End If
        End Sub


        Private Sub mGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim ht As DataGridView.HitTestInfo
            Dim sz As Size

            If mbAllowRowDrag = True Then

                ' The box is cleared first, so a click outside column 0 or on the header row
                ' leaves no armed drag.
                mrecDragBox = Rectangle.Empty
                ht = mGrid.HitTest(e.X, e.Y)
                If ht.ColumnIndex <> 0 Then
                    Exit Sub
                End If

                miRowToMove = ht.RowIndex

                If miRowToMove = -1 Then
                    Exit Sub
                End If

                ' The box is DragSize centred on the click. For example, a 4x4 size at (50,30)
                ' gives a box at (48,28) of size 4x4.
                sz = SystemInformation.DragSize
                mrecDragBox = New Rectangle(New Point(CInt(e.X - (sz.Width / 2)), _
                    CInt(e.Y - (sz.Height / 2))), sz)

            End If

        End Sub


        Private Sub mGrid_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs)

            Dim iRowHovered As Integer
            Dim iWantedHeight As Integer
            Dim iEndCtrl As Integer
            Dim i As Integer
            Dim pt As Point
            Dim iOriginalRow As Integer

            ' On Drop, the target is chosen as follows: the first displayed row if the pointer is
            ' over the headers, the last displayed row (partial rows included) if it is over the
            ' horizontal scroll bar, and otherwise the hit-tested row. A -1 result, such as empty
            ' space below the rows, moves nothing.
            If e.Action = DragAction.Drop Then

                If mDragRow Is Nothing Then
                    Exit Sub
                End If

                If mDragRow.Text = Me.Name Then

                    iWantedHeight = 0
                    iEndCtrl = mGrid.Controls.Count - 1

                    For i = 0 To iEndCtrl
                        If TypeOf mGrid.Controls(i) Is HScrollBar Then
                            If mGrid.Controls(i).Visible Then
                                iWantedHeight = mGrid.Controls(i).Height
                            End If
                        End If
                    Next

                    iRowHovered = -1

                    pt = mGrid.PointToClient(MousePosition)

                    If pt.Y < mGrid.ColumnHeadersHeight Then
                        iRowHovered = mGrid.FirstDisplayedCell.RowIndex
                    Else
                        pt = mGrid.PointToClient(MousePosition)
                        If pt.Y > mGrid.Height - iWantedHeight Then
                            iRowHovered = mGrid.FirstDisplayedCell.RowIndex + mGrid.DisplayedRowCount(True) - 1
                        Else
                            pt = mGrid.PointToClient(MousePosition)
                            iRowHovered = mGrid.HitTest(pt.X, pt.Y).RowIndex
                        End If
                    End If

                    If iRowHovered > -1 Then

                        ' Removal uses miRowToMove from MouseDown, and insertion uses an index
                        ' into the already shortened list. For example, dragging row 2 onto row 5
                        ' of 8 puts the row at index 5, just after the row that was at 5.
                        iOriginalRow = mDragRow.Row.Index
                        RaiseEvent usrRowOrderChanging(iOriginalRow, iRowHovered)
                        mGrid.Rows.RemoveAt(miRowToMove)
                        mGrid.Rows.Insert(iRowHovered, mDragRow.Row)
                        RaiseEvent usrRowOrderChanged(iOriginalRow, iRowHovered)
                        Me.mGrid.Rows(iRowHovered).Cells(0).Selected = True

                    End If
                End If

                ' Clearing mDragRow on both Drop and Cancel also makes the next timer tick dispose
                ' the scroll timer.
                mDragRow = Nothing

            ElseIf e.Action = DragAction.Cancel Then

                mDragRow = Nothing

            End If

        End Sub


        ''' <summary>
        ''' The Move effect is set only for this control's own drag; otherwise Effect is left
        ''' unchanged.
        ''' </summary>
        Private Sub mGrid_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

            If mbAllowRowDrag = True Then
                If mDragRow Is Nothing Then
                    Return
                End If
                If mDragRow.Text = Me.Name Then
                    e.Effect = DragDropEffects.Move
                End If
            End If

        End Sub


        Private Sub mGrid_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)

            ' This realigns the edit box to the current cell. Its text is still saved to
            ' miColHold/miRowHold on leave.
            If txtEdit.Visible Then
                MoveEditBox(mGrid.CurrentCell.ColumnIndex, mGrid.CurrentCell.RowIndex)
            End If

        End Sub


        Private Sub MoveEditBox(ByVal ColIndex As Integer, ByVal RowIndex As Integer)

            Dim iTop As Integer
            Dim iHeight As Integer
            Dim rec As Rectangle

            ' With cutOverflow True, a partly hidden cell gives only its visible part.
            rec = mGrid.GetCellDisplayRectangle(ColIndex, RowIndex, True)

            iTop = rec.Top
            ' The box is three cell heights tall. If it would pass the grid's bottom, it moves up
            ' two cell heights so its bottom meets the cell's bottom. Example: top 200, height 20,
            ' grid 240 gives 260 > 240, so the top becomes 160 and the box ends at 220.
            iHeight = rec.Height * 3
            If iTop + iHeight > mGrid.Height Then
                iTop = iTop - (iHeight - rec.Height)
            End If
            Me.txtEdit.SetBounds(rec.Left, iTop, rec.Width, iHeight)

        End Sub

        ''' <summary>
        ''' The value is written to the cell saved at click time, not to CurrentCell, after the box
        ''' is hidden.
        ''' </summary>
        Private Sub txtEdit_Leave(sender As Object, e As EventArgs)
            mbIgnoreEdit = True
            Me.txtEdit.Visible = False
            Me(miColHold, miRowHold).Value = Me.txtEdit.Text
        End Sub

        Private Sub mGrid_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles mGrid.CellMouseClick
            ' Clicks are ignored while the box is open, and on the column header row (-1) or row
            ' headers (column -1).
            If txtEdit.Visible = True Then
                Return
            End If

            If e.RowIndex <= -1 Then
                Return
            End If

            If e.ColumnIndex > -1 Then
                If mGrid.mColInfo(e.ColumnIndex).Type = enumType.MULTILINE_TEXT Then

                    miColHold = e.ColumnIndex
                    miRowHold = e.RowIndex

                    MoveEditBox(e.ColumnIndex, e.RowIndex)
                    ' The text box is read-only if either the column info or the cell itself is
                    ' read-only.
                    Me.txtEdit.ReadOnly = mGrid.mColInfo(e.ColumnIndex).ReadOnly OrElse Me(e.ColumnIndex, e.RowIndex).ReadOnly
                    Me.txtEdit.Text = CStr(Me(e.ColumnIndex, e.RowIndex).Value)
                    Me.txtEdit.Visible = True
                    Me.txtEdit.Focus()
                End If
            End If

        End Sub

    End Class
End Namespace
