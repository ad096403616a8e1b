' Stand-in for the grid control of the C1.Win.C1FlexGrid library that the program compiles against:
' this part lays out, draws and scrolls the cells, keeps the cursor and selection, handles mouse and
' keys, and edits a cell with a text box or a combo box.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGridBase

        Private _cursorRow As Integer = -1
        Private _cursorCol As Integer = -1
        Private _selRow As Integer = -1
        Private _selCol As Integer = -1
        Private _mouseRow As Integer = -1
        Private _mouseCol As Integer = -1
        Private _rowPos() As Integer
        Private _colPos() As Integer
        Private _layoutDirty As Boolean = True
        Private _scrollDirty As Boolean = True
        Private _hasNodes As Boolean?
        Private _editor As Control
        Private _editRow As Integer = -1
        Private _editCol As Integer = -1
        Private _finishing As Boolean
        Private _resizeCol As Integer = -1
        Private _resizeStartX As Integer
        Private _resizeStartWidth As Integer
        Private _dragSelecting As Boolean
        Private _pressCol As Integer = -1
        Private _pressX As Integer
        Private _draggingCol As Boolean

        Public Event BeforeRowColChange As RangeEventHandler
        Public Event AfterRowColChange As RangeEventHandler
        Public Event RowColChange As EventHandler
        Public Event EnterCell As EventHandler
        Public Event LeaveCell As EventHandler
        Public Event BeforeSelChange As RangeEventHandler
        Public Event AfterSelChange As RangeEventHandler
        Public Event SelChange As EventHandler
        Public Event BeforeEdit As RowColEventHandler
        Public Event StartEdit As RowColEventHandler
        Public Event SetupEditor As RowColEventHandler
        Public Event ValidateEdit As ValidateEditEventHandler
        Public Event AfterEdit As RowColEventHandler
        Public Event ChangeEdit As EventHandler
        Public Event KeyDownEdit As KeyEditEventHandler
        Public Event KeyPressEdit As KeyPressEditEventHandler
        Public Event CellChecked As RowColEventHandler
        Public Event CellButtonClick As RowColEventHandler
        Public Event BeforeMouseDown As BeforeMouseDownEventHandler
        Public Event OwnerDrawCell As OwnerDrawCellEventHandler
        Public Event AfterResizeColumn As RowColEventHandler
        Public Event AfterResizeRow As RowColEventHandler
        Public Event AfterScroll As RangeEventHandler
        Public Event BeforeDragColumn As DragRowColEventHandler
        Public Event AfterDragColumn As DragRowColEventHandler

        Private Sub InitView()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            AutoScroll = True
            BackColor = SystemColors.Window
            _cursorRow = _rows.Fixed : _cursorCol = _cols.Fixed
            _selRow = _cursorRow : _selCol = _cursorCol
        End Sub

        ' --- layout ---

        Private Sub EnsureLayout()
            If Not _layoutDirty AndAlso _rowPos IsNot Nothing AndAlso _rowPos.Length = _rows.Count + 1 AndAlso _colPos.Length = _cols.Count + 1 Then Return
            ReDim _rowPos(_rows.Count)
            For i As Integer = 0 To _rows.Count - 1
                _rowPos(i + 1) = _rowPos(i) + _rows(i).HeightDisplay
            Next
            ReDim _colPos(_cols.Count)
            For i As Integer = 0 To _cols.Count - 1
                _colPos(i + 1) = _colPos(i) + _cols(i).WidthDisplay
            Next
            _layoutDirty = False
        End Sub

        ' Top of a row and left of a column in grid coordinates (before scrolling).
        Friend Function RowTop(index As Integer) As Integer
            EnsureLayout()
            Return _rowPos(Math.Max(0, Math.Min(index, _rows.Count)))
        End Function

        Friend Function ColLeft(index As Integer) As Integer
            EnsureLayout()
            Return _colPos(Math.Max(0, Math.Min(index, _cols.Count)))
        End Function

        Private ReadOnly Property FixedRowCount As Integer
            Get
                Return Math.Min(_rows.Count, _rows.Fixed + _rows.Frozen)
            End Get
        End Property

        Private ReadOnly Property FixedColCount As Integer
            Get
                Return Math.Min(_cols.Count, _cols.Fixed + _cols.Frozen)
            End Get
        End Property

        ' The scroll range follows the rows and columns; it is brought up to date before it is used.
        Private Sub UpdateScrollSize()
            If Not _scrollDirty Then Return
            _scrollDirty = False
            EnsureLayout()
            AutoScrollMinSize = New Size(_colPos(_cols.Count), _rowPos(_rows.Count))
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            UpdateScrollSize()
            MyBase.OnLayout(levent)
        End Sub

        Private ReadOnly Property ScrollX As Integer
            Get
                Return -AutoScrollPosition.X
            End Get
        End Property

        Private ReadOnly Property ScrollY As Integer
            Get
                Return -AutoScrollPosition.Y
            End Get
        End Property

        Private Function ScreenY(row As Integer) As Integer
            Return RowTop(row) - If(row < FixedRowCount, 0, ScrollY)
        End Function

        Private Function ScreenX(col As Integer) As Integer
            Return ColLeft(col) - If(col < FixedColCount, 0, ScrollX)
        End Function

        Public Function GetCellRect(row As Integer, col As Integer) As Rectangle
            Return New Rectangle(ScreenX(col), ScreenY(row), _cols(col).WidthDisplay, _rows(row).HeightDisplay)
        End Function

        Public Function GetCellRect(row As Integer, col As Integer, show As Boolean) As Rectangle
            If show Then ShowCell(row, col)
            Return GetCellRect(row, col)
        End Function

        Public Function GetCellRectDisplay(row As Integer, col As Integer) As Rectangle
            Return GetCellRect(row, col)
        End Function

        Public Sub ShowCell(row As Integer, col As Integer)
            If row < 0 OrElse row >= _rows.Count Then Return
            Dim fixedH As Integer = RowTop(FixedRowCount)
            Dim fixedW As Integer = ColLeft(FixedColCount)
            Dim x As Integer = ScrollX, y As Integer = ScrollY
            If row >= FixedRowCount Then
                Dim top As Integer = RowTop(row) - fixedH
                Dim bottom As Integer = RowTop(row) + _rows(row).HeightDisplay
                If top < y Then y = top
                If bottom - y > ClientSize.Height Then y = bottom - ClientSize.Height
            End If
            If col >= FixedColCount AndAlso col < _cols.Count Then
                Dim left As Integer = ColLeft(col) - fixedW
                Dim right As Integer = ColLeft(col) + _cols(col).WidthDisplay
                If right - x > ClientSize.Width Then x = right - ClientSize.Width
                If left < x Then x = left
            End If
            SetScroll(x, y)
        End Sub

        Private Sub SetScroll(x As Integer, y As Integer)
            UpdateScrollSize()
            Dim p As New Point(Math.Max(0, x), Math.Max(0, y))
            If p.X <> ScrollX OrElse p.Y <> ScrollY Then
                AutoScrollPosition = p
                Invalidate()
            End If
        End Sub

        Public Property ScrollPosition As Point
            Get
                Return AutoScrollPosition
            End Get
            Set(value As Point)
                SetScroll(-value.X, -value.Y)
            End Set
        End Property

        ' First scrollable row at the top of the view; setting it scrolls.
        Public Property TopRow As Integer
            Get
                Dim y As Integer = ScrollY + RowTop(FixedRowCount)
                For r As Integer = FixedRowCount To _rows.Count - 1
                    If RowTop(r + 1) > y Then Return r
                Next
                Return -1
            End Get
            Set(value As Integer)
                If value < FixedRowCount OrElse value >= _rows.Count Then
                    SetScroll(ScrollX, 0)
                Else
                    SetScroll(ScrollX, RowTop(value) - RowTop(FixedRowCount))
                End If
            End Set
        End Property

        Public ReadOnly Property BottomRow As Integer
            Get
                Dim y As Integer = ScrollY + ClientSize.Height
                Dim last As Integer = -1
                For r As Integer = FixedRowCount To _rows.Count - 1
                    If RowTop(r) >= y Then Exit For
                    last = r
                Next
                Return last
            End Get
        End Property

        Public Property LeftCol As Integer
            Get
                Dim x As Integer = ScrollX + ColLeft(FixedColCount)
                For c As Integer = FixedColCount To _cols.Count - 1
                    If ColLeft(c + 1) > x Then Return c
                Next
                Return -1
            End Get
            Set(value As Integer)
                If value >= FixedColCount AndAlso value < _cols.Count Then SetScroll(ColLeft(value) - ColLeft(FixedColCount), ScrollY)
            End Set
        End Property

        ''' <summary>
        ''' Scrolling raises no AfterScroll in this stub, and neither does the wheel handler below.
        ''' C1FlexGrid raises AfterScroll after the view has scrolled.
        ''' </summary>
        Protected Overrides Sub OnScroll(se As ScrollEventArgs)
            MyBase.OnScroll(se)
            FinishEditing(False)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            FinishEditing(False)
            MyBase.OnMouseWheel(e)
            Invalidate()
        End Sub

        ' --- hit testing ---

        Private Function RowAt(y As Integer) As Integer
            Dim fixedH As Integer = RowTop(FixedRowCount)
            Dim gy As Integer = If(y < fixedH, y, y + ScrollY)
            Dim first As Integer = If(y < fixedH, 0, FixedRowCount)
            Dim last As Integer = If(y < fixedH, FixedRowCount - 1, _rows.Count - 1)
            For r As Integer = first To last
                If gy >= RowTop(r) AndAlso gy < RowTop(r + 1) Then Return r
            Next
            Return -1
        End Function

        Private Function ColAt(x As Integer) As Integer
            Dim fixedW As Integer = ColLeft(FixedColCount)
            Dim gx As Integer = If(x < fixedW, x, x + ScrollX)
            Dim first As Integer = If(x < fixedW, 0, FixedColCount)
            Dim last As Integer = If(x < fixedW, FixedColCount - 1, _cols.Count - 1)
            For c As Integer = first To last
                If gx >= ColLeft(c) AndAlso gx < ColLeft(c + 1) Then Return c
            Next
            Return -1
        End Function

        Public Function HitTest(x As Integer, y As Integer) As HitTestInfo
            EnsureLayout()
            Dim r As Integer = RowAt(y), c As Integer = ColAt(x)
            Dim t As HitTestTypeEnum = HitTestTypeEnum.None
            If r >= 0 AndAlso c >= 0 Then
                If r < _rows.Fixed AndAlso c >= _cols.Fixed AndAlso AllowResizing <> AllowResizingEnum.None AndAlso
                   Math.Abs(x - (ScreenX(c) + _cols(c).WidthDisplay)) <= 3 Then
                    t = HitTestTypeEnum.ColumnResize
                ElseIf r < _rows.Fixed Then
                    t = HitTestTypeEnum.ColumnHeader
                ElseIf c < _cols.Fixed Then
                    t = HitTestTypeEnum.RowHeader
                ElseIf _rows(r)._isNode AndAlso c = _tree.TreeColumn AndAlso SymbolRect(r, c).Contains(x, y) Then
                    t = HitTestTypeEnum.OutlineTree
                ElseIf GetCellCheck(r, c) <> CheckEnum.None AndAlso CheckRect(r, c).Contains(x, y) Then
                    t = HitTestTypeEnum.Checkbox
                Else
                    t = HitTestTypeEnum.Cell
                End If
            End If
            Return New HitTestInfo(r, c, t, x, y)
        End Function

        Public Function HitTest(pt As Point) As HitTestInfo
            Return HitTest(pt.X, pt.Y)
        End Function

        ' Where the mouse is now.
        Public Function HitTest() As HitTestInfo
            Return HitTest(PointToClient(Control.MousePosition))
        End Function

        Public ReadOnly Property MouseRow As Integer
            Get
                Return _mouseRow
            End Get
        End Property

        Public ReadOnly Property MouseCol As Integer
            Get
                Return _mouseCol
            End Get
        End Property

        ' --- cursor and selection ---

        Public Property SelectionMode As SelectionModeEnum = SelectionModeEnum.Default

        Public Property Row As Integer
            Get
                Return _cursorRow
            End Get
            Set(value As Integer)
                [Select](value, _cursorCol)
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return _cursorCol
            End Get
            Set(value As Integer)
                [Select](_cursorRow, value)
            End Set
        End Property

        Public Property RowSel As Integer
            Get
                Return _selRow
            End Get
            Set(value As Integer)
                [Select](_cursorRow, _cursorCol, value, _selCol, False)
            End Set
        End Property

        Public Property ColSel As Integer
            Get
                Return _selCol
            End Get
            Set(value As Integer)
                [Select](_cursorRow, _cursorCol, _selRow, value, False)
            End Set
        End Property

        Public ReadOnly Property Selection As CellRange
            Get
                Select Case SelectionMode
                    Case SelectionModeEnum.Row, SelectionModeEnum.RowRange, SelectionModeEnum.ListBox
                        Return GetCellRange(_cursorRow, _cols.Fixed, _selRow, _cols.Count - 1)
                    Case SelectionModeEnum.Column, SelectionModeEnum.ColumnRange
                        Return GetCellRange(_rows.Fixed, _cursorCol, _rows.Count - 1, _selCol)
                    Case Else
                        Return GetCellRange(_cursorRow, _cursorCol, _selRow, _selCol)
                End Select
            End Get
        End Property

        Public ReadOnly Property CursorCell As CellRange
            Get
                Return GetCellRange(_cursorRow, _cursorCol)
            End Get
        End Property

        Public Overloads Sub [Select](row As Integer, col As Integer)
            [Select](row, col, row, col, True)
        End Sub

        Public Overloads Sub [Select](row As Integer, col As Integer, show As Boolean)
            [Select](row, col, row, col, show)
        End Sub

        Public Overloads Sub [Select](range As CellRange)
            [Select](range.r1, range.c1, range.r2, range.c2, True)
        End Sub

        Public Overloads Sub [Select](range As CellRange, show As Boolean)
            [Select](range.r1, range.c1, range.r2, range.c2, show)
        End Sub

        Public Overloads Sub [Select](row As Integer, col As Integer, rowSel As Integer, colSel As Integer)
            [Select](row, col, rowSel, colSel, True)
        End Sub

        ' Moves the cursor to (row, col) and extends the selection to (rowSel, colSel); -1 clears.
        Public Overloads Sub [Select](row As Integer, col As Integer, rowSel As Integer, colSel As Integer, show As Boolean)
            row = Math.Max(-1, Math.Min(row, _rows.Count - 1))
            col = Math.Max(-1, Math.Min(col, _cols.Count - 1))
            rowSel = Math.Max(-1, Math.Min(rowSel, _rows.Count - 1))
            colSel = Math.Max(-1, Math.Min(colSel, _cols.Count - 1))
            Dim oldRange As CellRange = Selection
            Dim oldCursor As CellRange = CursorCell
            Dim newRange As CellRange = GetCellRange(row, col, rowSel, colSel)
            Dim cursorMoves As Boolean = row <> _cursorRow OrElse col <> _cursorCol
            Dim selMoves As Boolean = cursorMoves OrElse rowSel <> _selRow OrElse colSel <> _selCol
            If Not selMoves Then
                If show AndAlso row >= 0 Then ShowCell(row, col)
                Return
            End If
            If cursorMoves Then
                Dim e As New RangeEventArgs(oldCursor, GetCellRange(row, col))
                RaiseEvent BeforeRowColChange(Me, e)
                If e.Cancel Then Return
            End If
            Dim se As New RangeEventArgs(oldRange, newRange)
            RaiseEvent BeforeSelChange(Me, se)
            If se.Cancel Then Return
            If cursorMoves AndAlso _editor IsNot Nothing AndAlso Not FinishEditing(False) Then Return
            If cursorMoves Then RaiseEvent LeaveCell(Me, EventArgs.Empty)
            _cursorRow = row : _cursorCol = col : _selRow = rowSel : _selCol = colSel
            If show AndAlso row >= 0 Then ShowCell(row, col)
            Invalidate()
            If cursorMoves Then
                RaiseEvent AfterRowColChange(Me, New RangeEventArgs(oldCursor, CursorCell))
                RaiseEvent RowColChange(Me, EventArgs.Empty)
                RaiseEvent EnterCell(Me, EventArgs.Empty)
            End If
            RaiseEvent AfterSelChange(Me, New RangeEventArgs(oldRange, Selection))
            RaiseEvent SelChange(Me, EventArgs.Empty)
            ' GridChanged also tells of a changed selection (AfterSelChange).
            RaiseEvent GridChanged(Me, New GridChangedEventArgs(row, col))
        End Sub

        Private Function IsSelected(row As Integer, col As Integer) As Boolean
            If row < _rows.Fixed OrElse col < _cols.Fixed OrElse _cursorRow < 0 Then Return False
            If HighLight = HighLightEnum.Never OrElse (HighLight = HighLightEnum.WithFocus AndAlso Not ContainsFocus) Then Return False
            Select Case SelectionMode
                Case SelectionModeEnum.ListBox
                    Return _rows(row).Selected OrElse Selection.ContainsRow(row)
                Case SelectionModeEnum.Row, SelectionModeEnum.RowRange
                    Return Selection.ContainsRow(row)
                Case SelectionModeEnum.Column, SelectionModeEnum.ColumnRange
                    Return Selection.ContainsCol(col)
                Case SelectionModeEnum.Cell
                    Return False
                Case Else
                    Return Selection.Contains(row, col) AndAlso Not (row = _cursorRow AndAlso col = _cursorCol)
            End Select
        End Function

        ' --- styles as shown ---

        ' The style a cell is drawn with: the cell's, row's and column's own styles over the built-in
        ' ones (Fixed, Frozen, Alternate, Highlight) over Normal.
        Friend Function DisplayStyle(row As Integer, col As Integer, selected As Boolean) As CellStyle
            Dim layers As New List(Of CellStyle)(6)
            Dim normal As CellStyle = _styles.Normal
            If selected Then layers.Add(_styles.Highlight)
            Dim own As CellStyle = GetCellStyle(row, col)
            If own IsNot Nothing Then layers.Add(own)
            Dim fixedRow As Boolean = row < _rows.Fixed, fixedCol As Boolean = col < _cols.Fixed
            If fixedRow OrElse fixedCol Then
                ' header cells take the style of a fixed row or column, not of the data they head
                If fixedRow AndAlso _rows(row).Style IsNot Nothing Then layers.Add(_rows(row).Style)
                If fixedCol AndAlso _cols(col).Style IsNot Nothing Then layers.Add(_cols(col).Style)
                layers.Add(_styles.Fixed)
            Else
                If _rows(row).Style IsNot Nothing Then layers.Add(_rows(row).Style)
                If _cols(col).Style IsNot Nothing Then layers.Add(_cols(col).Style)
                If row < FixedRowCount OrElse col < FixedColCount Then
                    layers.Add(_styles.Frozen)
                ElseIf (row - _rows.Fixed) Mod 2 = 1 Then
                    layers.Add(_styles.Alternate)
                End If
            End If
            layers.Add(normal)
            Dim result As New CellStyle(Nothing, "", Nothing)
            For Each key As String In {"BackColor", "ForeColor", "Font", "TextAlign", "WordWrap", "ImageAlign", "Margins",
                                       "Border.Style", "Border.Color", "Border.Width", "Border.Direction", "Format", "DataMap"}
                Dim v As Object = Nothing
                Dim found As Boolean = False
                For Each s As CellStyle In layers
                    If s.TryGetValue(key, v, If(s Is normal, Nothing, normal)) Then found = True : Exit For
                Next
                If Not found Then v = CellStyle.DefaultValue(key, Me)
                If v IsNot Nothing Then result.Values(key) = v
            Next
            Return result
        End Function

        Public Function GetCellStyleDisplay(row As Integer, col As Integer) As CellStyle
            Return DisplayStyle(row, col, False)
        End Function

        ' --- merging ---

        Private Function MergeMode(row As Integer, col As Integer) As AllowMergingEnum
            If (row < _rows.Fixed OrElse col < _cols.Fixed) AndAlso AllowMergingFixed <> AllowMergingEnum.None Then Return AllowMergingFixed
            Return AllowMerging
        End Function

        Private Function CellText(row As Integer, col As Integer) As String
            Return GetDataDisplay(row, col)
        End Function

        ' The block of cells drawn as one with (row, col).
        Public Function GetMergedRange(row As Integer, col As Integer) As CellRange
            Dim mode As AllowMergingEnum = MergeMode(row, col)
            Dim rg As CellRange = GetCellRange(row, col)
            If mode = AllowMergingEnum.None OrElse row < 0 OrElse col < 0 Then Return rg
            If mode = AllowMergingEnum.FixedOnly AndAlso row >= _rows.Fixed AndAlso col >= _cols.Fixed Then Return rg
            Dim text As String = CellText(row, col)
            If mode = AllowMergingEnum.Spill OrElse mode = AllowMergingEnum.Nodes Then
                If text = "" OrElse (mode = AllowMergingEnum.Nodes AndAlso Not _rows(row)._isNode) Then Return rg
                Dim c2 As Integer = col
                Do While c2 + 1 < _cols.Count AndAlso (c2 + 1 >= FixedColCount OrElse col < FixedColCount) AndAlso CellText(row, c2 + 1) = ""
                    c2 += 1
                Loop
                rg.c2 = c2
                Return rg
            End If
            If text = "" Then Return rg
            If _cols(col).AllowMerging Then
                Dim r1 As Integer = row, r2 As Integer = row
                Dim limit1 As Integer = If(row < _rows.Fixed, 0, _rows.Fixed)
                Dim limit2 As Integer = If(row < _rows.Fixed, _rows.Fixed - 1, _rows.Count - 1)
                Do While r1 - 1 >= limit1 AndAlso CellText(r1 - 1, col) = text
                    r1 -= 1
                Loop
                Do While r2 + 1 <= limit2 AndAlso CellText(r2 + 1, col) = text
                    r2 += 1
                Loop
                rg.r1 = r1 : rg.r2 = r2
            End If
            If _rows(row).AllowMerging AndAlso rg.r1 = rg.r2 Then
                Dim c1 As Integer = col, c2 As Integer = col
                Dim limit1 As Integer = If(col < _cols.Fixed, 0, _cols.Fixed)
                Dim limit2 As Integer = If(col < _cols.Fixed, _cols.Fixed - 1, _cols.Count - 1)
                Do While c1 - 1 >= limit1 AndAlso CellText(row, c1 - 1) = text
                    c1 -= 1
                Loop
                Do While c2 + 1 <= limit2 AndAlso CellText(row, c2 + 1) = text
                    c2 += 1
                Loop
                rg.c1 = c1 : rg.c2 = c2
            End If
            Return rg
        End Function

        ' --- drawing ---

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not _redraw Then Return
            UpdateScrollSize()
            EnsureLayout()
            Dim g As Graphics = e.Graphics
            Using b As New SolidBrush(_styles.EmptyArea.BackColor)
                g.FillRectangle(b, ClientRectangle)
            End Using
            Dim fr As Integer = FixedRowCount, fc As Integer = FixedColCount
            Dim fixedH As Integer = RowTop(fr), fixedW As Integer = ColLeft(fc)
            Dim firstRow As Integer = fr, lastRow As Integer = _rows.Count - 1
            Do While firstRow <= lastRow AndAlso RowTop(firstRow + 1) - ScrollY <= fixedH
                firstRow += 1
            Loop
            Dim firstCol As Integer = fc, lastCol As Integer = _cols.Count - 1
            Do While firstCol <= lastCol AndAlso ColLeft(firstCol + 1) - ScrollX <= fixedW
                firstCol += 1
            Loop
            Dim lastVisRow As Integer = firstRow - 1
            For r As Integer = firstRow To lastRow
                If RowTop(r) - ScrollY >= ClientSize.Height Then Exit For
                lastVisRow = r
            Next
            Dim lastVisCol As Integer = firstCol - 1
            For c As Integer = firstCol To lastCol
                If ColLeft(c) - ScrollX >= ClientSize.Width Then Exit For
                lastVisCol = c
            Next
            Dim state As GraphicsState = g.Save()
            PaintRegion(g, New Rectangle(fixedW, fixedH, ClientSize.Width, ClientSize.Height), firstRow, lastVisRow, firstCol, lastVisCol)
            PaintRegion(g, New Rectangle(fixedW, 0, ClientSize.Width, fixedH), 0, fr - 1, firstCol, lastVisCol)
            PaintRegion(g, New Rectangle(0, fixedH, fixedW, ClientSize.Height), firstRow, lastVisRow, 0, fc - 1)
            PaintRegion(g, New Rectangle(0, 0, fixedW, fixedH), 0, fr - 1, 0, fc - 1)
            g.Restore(state)
            If Focused AndAlso _cursorRow >= _rows.Fixed AndAlso _cursorCol >= _cols.Fixed AndAlso _editor Is Nothing AndAlso
               SelectionMode <> SelectionModeEnum.Row AndAlso SelectionMode <> SelectionModeEnum.ListBox AndAlso SelectionMode <> SelectionModeEnum.RowRange Then
                Dim rc As Rectangle = GetCellRect(_cursorRow, _cursorCol)
                If rc.Width > 2 AndAlso rc.Height > 2 Then ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(rc, -1, -1))
            End If
            PaintBorder(g)
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintRegion(g As Graphics, clip As Rectangle, r1 As Integer, r2 As Integer, c1 As Integer, c2 As Integer)
            If r2 < r1 OrElse c2 < c1 OrElse clip.Width <= 0 OrElse clip.Height <= 0 Then Return
            g.SetClip(clip)
            Dim done As New HashSet(Of Long)
            Dim lastCol As Integer = _cols.Count - 1
            Do While lastCol > 0 AndAlso Not _cols(lastCol)._visible
                lastCol -= 1
            Loop
            For r As Integer = r1 To r2
                If Not _rows(r).Visible Then Continue For
                Dim c As Integer = c1
                Do While c <= c2
                    If Not _cols(c)._visible Then c += 1 : Continue Do
                    Dim mr As CellRange = GetMergedRange(r, c)
                    If mr.IsSingleCell Then
                        Dim rc As Rectangle = GetCellRect(r, c)
                        If ExtendLastCol AndAlso c = lastCol AndAlso rc.Right < ClientSize.Width Then rc.Width = ClientSize.Width - rc.Left
                        PaintCell(g, r, c, rc, IsSelected(r, c))
                    Else
                        ' a merged block is drawn once, with the data and style of its first cell
                        Dim key As Long = CLng(mr.TopRow) * 100000L + mr.LeftCol
                        If Not done.Contains(key) Then
                            done.Add(key)
                            Dim a As Rectangle = GetCellRect(mr.TopRow, mr.LeftCol)
                            Dim b As Rectangle = GetCellRect(mr.BottomRow, mr.RightCol)
                            PaintCell(g, mr.TopRow, mr.LeftCol, Rectangle.FromLTRB(a.Left, a.Top, b.Right, b.Bottom), IsSelected(r, c))
                        End If
                        c = Math.Max(c, mr.RightCol)
                    End If
                    c += 1
                Loop
            Next
            g.ResetClip()
        End Sub

        Friend Sub PaintCell(g As Graphics, row As Integer, col As Integer, bounds As Rectangle, selected As Boolean)
            Dim st As CellStyle = DisplayStyle(row, col, selected)
            Dim text As String = GetDataDisplay(row, col)
            Dim img As Image = GetCellImage(row, col)
            Dim check As CheckEnum = GetCellCheck(row, col)
            If check <> CheckEnum.None AndAlso _cols(col).DataType Is GetType(Boolean) Then text = ""
            Dim drawBack As Boolean = True, drawContent As Boolean = True
            If DrawMode = DrawModeEnum.OwnerDraw Then
                Dim oe As New OwnerDrawCellEventArgs(g, row, col, st, bounds, text, img)
                RaiseEvent OwnerDrawCell(Me, oe)
                st = If(oe.Style, st)
                text = oe.Text : img = oe.Image
                If oe.Handled Then drawBack = oe.DrawBack : drawContent = oe.DrawContent
            End If
            If drawBack Then
                Using b As New SolidBrush(st.BackColor)
                    g.FillRectangle(b, bounds)
                End Using
                If st.Border.Style <> BorderStyleEnum.None AndAlso st.Border.Width > 0 Then
                    Using p As New Pen(st.Border.Color, st.Border.Width)
                        If st.Border.Direction <> BorderDirEnum.Horizontal Then g.DrawLine(p, bounds.Right - 1, bounds.Top, bounds.Right - 1, bounds.Bottom - 1)
                        If st.Border.Direction <> BorderDirEnum.Vertical Then g.DrawLine(p, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1)
                    End Using
                End If
            End If
            If Not drawContent Then Return
            Dim m As Margins = st.Margins
            Dim content As Rectangle = Rectangle.FromLTRB(bounds.Left + m.Left, bounds.Top + m.Top, bounds.Right - m.Right - 1, bounds.Bottom - m.Bottom - 1)
            If col = _tree.TreeColumn AndAlso row >= _rows.Fixed AndAlso HasNodes() Then
                Dim r As Row = _rows(row)
                Dim indent As Integer = TreeIndent(row) - _tree.Indent
                If r._isNode AndAlso (_tree.Style And TreeStyleFlags.Symbols) <> 0 Then
                    Dim sr As Rectangle = SymbolRect(row, col)
                    g.FillRectangle(Brushes.White, sr)
                    Using p As New Pen(If(_tree.LineColor.IsEmpty, Color.Gray, _tree.LineColor))
                        g.DrawRectangle(p, sr)
                    End Using
                    Dim midY As Integer = sr.Top + sr.Height \ 2
                    g.DrawLine(Pens.Black, sr.Left + 2, midY, sr.Right - 2, midY)
                    If r._collapsed Then g.DrawLine(Pens.Black, sr.Left + sr.Width \ 2, sr.Top + 2, sr.Left + sr.Width \ 2, sr.Bottom - 2)
                End If
                content.X += indent + _tree.Indent : content.Width -= indent + _tree.Indent
            End If
            If check <> CheckEnum.None Then
                Dim cr As Rectangle = CheckRect(row, col)
                ControlPaint.DrawCheckBox(g, cr, If(check = CheckEnum.Checked OrElse check = CheckEnum.TSChecked, ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
                If text <> "" Then content.X = cr.Right + 2 : content.Width = bounds.Right - m.Right - content.X
            End If
            If img IsNot Nothing AndAlso st.ImageAlign <> ImageAlignEnum.Hide Then
                Dim ir As New Rectangle(content.X, bounds.Top + (bounds.Height - img.Height) \ 2, img.Width, img.Height)
                Select Case st.ImageAlign
                    Case ImageAlignEnum.CenterCenter, ImageAlignEnum.CenterTop, ImageAlignEnum.CenterBottom
                        ir.X = bounds.Left + (bounds.Width - img.Width) \ 2
                    Case ImageAlignEnum.RightCenter, ImageAlignEnum.RightTop, ImageAlignEnum.RightBottom
                        ir.X = bounds.Right - img.Width - m.Right
                End Select
                If st.ImageAlign = ImageAlignEnum.Stretch OrElse st.ImageAlign = ImageAlignEnum.Scale Then ir = bounds
                g.DrawImage(img, ir)
                If ir.X = content.X Then content.X += img.Width + 2 : content.Width -= img.Width + 2
            End If
            If text <> "" AndAlso content.Width > 0 Then
                TextRenderer.DrawText(g, text, st.Font, content, st.ForeColor, TextFlags(st, row, col))
            End If
        End Sub

        Private Function TextFlags(st As CellStyle, row As Integer, col As Integer) As TextFormatFlags
            Dim f As TextFormatFlags = TextFormatFlags.NoPrefix
            f = f Or If(st.WordWrap, TextFormatFlags.WordBreak, TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis)
            Dim a As TextAlignEnum = st.TextAlign
            Dim name As String = a.ToString()
            If name.StartsWith("General") Then
                Dim v As Object = GetData(row, col)
                Dim numeric As Boolean = v IsNot Nothing AndAlso (TypeOf v Is Integer OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal OrElse
                                                                   TypeOf v Is Single OrElse TypeOf v Is Long OrElse TypeOf v Is Short OrElse TypeOf v Is Date)
                f = f Or If(numeric AndAlso row >= _rows.Fixed, TextFormatFlags.Right, TextFormatFlags.Left)
            ElseIf name.StartsWith("Center") Then
                f = f Or TextFormatFlags.HorizontalCenter
            ElseIf name.StartsWith("Right") Then
                f = f Or TextFormatFlags.Right
            End If
            If name.EndsWith("Top") Then
                f = f Or TextFormatFlags.Top
            ElseIf name.EndsWith("Bottom") Then
                f = f Or TextFormatFlags.Bottom
            Else
                f = f Or TextFormatFlags.VerticalCenter
            End If
            Return f
        End Function

        ' Space before the text of a cell in the tree column: one indent per level and one for the symbol.
        Friend Function TreeIndent(row As Integer) As Integer
            Dim r As Row = _rows(row)
            Dim level As Integer = If(r._isNode, r._level, NodeLevelAbove(row) + 1)
            Return (Math.Max(0, level) + 1) * _tree.Indent
        End Function

        Friend Function HasNodes() As Boolean
            If Not _hasNodes.HasValue Then
                _hasNodes = False
                For i As Integer = _rows.Fixed To _rows.Count - 1
                    If _rows(i)._isNode Then _hasNodes = True : Exit For
                Next
            End If
            Return _hasNodes.Value
        End Function

        Private Function NodeLevelAbove(row As Integer) As Integer
            For i As Integer = row - 1 To _rows.Fixed Step -1
                If _rows(i)._isNode Then Return _rows(i)._level
            Next
            Return -1
        End Function

        Private Function SymbolRect(row As Integer, col As Integer) As Rectangle
            Dim b As Rectangle = GetCellRect(row, col)
            Dim x As Integer = b.Left + 2 + Math.Max(0, _rows(row)._level) * _tree.Indent
            Return New Rectangle(x, b.Top + (b.Height - 9) \ 2, 9, 9)
        End Function

        Private Function CheckRect(row As Integer, col As Integer) As Rectangle
            Dim b As Rectangle = GetCellRect(row, col)
            Dim text As String = If(_cols(col).DataType Is GetType(Boolean), "", GetDataDisplay(row, col))
            Dim x As Integer = If(text = "", b.Left + (b.Width - 13) \ 2, b.Left + 3)
            Return New Rectangle(x, b.Top + (b.Height - 13) \ 2, 13, 13)
        End Function

        ' --- mouse ---

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Dim be As New BeforeMouseDownEventArgs(e)
            RaiseEvent BeforeMouseDown(Me, be)
            If be.Cancel Then Return
            If Not Focused Then Focus()
            Dim ht As HitTestInfo = HitTest(e.X, e.Y)
            If e.Button = MouseButtons.Left Then
                Select Case ht.Type
                    Case HitTestTypeEnum.ColumnResize
                        _resizeCol = ht.Column
                        _resizeStartX = e.X
                        _resizeStartWidth = _cols(ht.Column).WidthDisplay
                    Case HitTestTypeEnum.ColumnHeader
                        ' sorts on release, or moves the column when it is dragged
                        _pressCol = ht.Column
                        _pressX = e.X
                        _draggingCol = False
                    Case HitTestTypeEnum.OutlineTree
                        Dim n As Node = _rows(ht.Row).Node
                        n.Collapsed = Not n.Collapsed
                    Case HitTestTypeEnum.Cell, HitTestTypeEnum.Checkbox, HitTestTypeEnum.RowHeader
                        Dim col As Integer = If(ht.Type = HitTestTypeEnum.RowHeader, Math.Max(_cursorCol, _cols.Fixed), ht.Column)
                        If SelectionMode = SelectionModeEnum.ListBox AndAlso (ModifierKeys And Keys.Control) <> 0 Then
                            _rows(ht.Row).Selected = Not _rows(ht.Row).Selected
                            [Select](ht.Row, col)
                        ElseIf (ModifierKeys And Keys.Shift) <> 0 AndAlso SelectionMode <> SelectionModeEnum.Cell AndAlso SelectionMode <> SelectionModeEnum.Row Then
                            [Select](_cursorRow, _cursorCol, ht.Row, col, True)
                        Else
                            If SelectionMode = SelectionModeEnum.ListBox Then
                                For Each r As Row In _rows.Items
                                    r.Selected = False
                                Next
                                _rows(ht.Row).Selected = True
                            End If
                            [Select](ht.Row, col)
                            _dragSelecting = SelectionMode = SelectionModeEnum.Default OrElse SelectionMode = SelectionModeEnum.CellRange OrElse SelectionMode = SelectionModeEnum.RowRange
                        End If
                        If ht.Type = HitTestTypeEnum.Checkbox AndAlso _cursorRow = ht.Row AndAlso _cursorCol = ht.Column Then ToggleCheck(ht.Row, ht.Column)
                End Select
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            Dim ht As HitTestInfo = HitTest(e.X, e.Y)
            _mouseRow = ht.Row
            _mouseCol = ht.Column
            If _resizeCol >= 0 Then
                _cols(_resizeCol).Width = Math.Max(4, _resizeStartWidth + e.X - _resizeStartX)
            ElseIf _pressCol >= 0 AndAlso e.Button = MouseButtons.Left Then
                ' Only columns can be dragged in this stub. C1FlexGrid also lets the user drag
                ' rows when AllowDragging is Rows or Both.
                If Math.Abs(e.X - _pressX) > 4 AndAlso (AllowDragging = AllowDraggingEnum.Columns OrElse AllowDragging = AllowDraggingEnum.Both) AndAlso
                   _cols(_pressCol).AllowDragging Then _draggingCol = True
            ElseIf _dragSelecting AndAlso e.Button = MouseButtons.Left AndAlso ht.Row >= _rows.Fixed AndAlso ht.Column >= _cols.Fixed Then
                [Select](_cursorRow, _cursorCol, ht.Row, ht.Column, False)
            End If
            Cursor = If(_resizeCol >= 0 OrElse ht.Type = HitTestTypeEnum.ColumnResize, Cursors.VSplit, Cursors.Default)
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _dragSelecting = False
            If _pressCol >= 0 Then
                Dim col As Integer = _pressCol
                _pressCol = -1
                Dim target As Integer = ColAt(e.X)
                If _draggingCol Then
                    _draggingCol = False
                    If target >= _cols.Fixed AndAlso target <> col Then
                        Dim de As New DragRowColEventArgs(col, target)
                        RaiseEvent BeforeDragColumn(Me, de)
                        If Not de.Cancel Then
                            _cols.Move(col, de.Position)
                            RaiseEvent AfterDragColumn(Me, New DragRowColEventArgs(col, de.Position))
                        End If
                    End If
                ElseIf target = col AndAlso AllowSorting <> AllowSortingEnum.None AndAlso _cols(col).AllowSorting AndAlso RowAt(e.Y) = _rows.Fixed - 1 Then
                    SortFromHeader(col)
                End If
            End If
            ' Only column widths change by mouse here, so AfterResizeRow is never raised.
            ' C1FlexGrid also lets the user resize rows by dragging their borders when
            ' AllowResizing allows rows.
            If _resizeCol >= 0 Then
                Dim c As Integer = _resizeCol
                _resizeCol = -1
                RaiseEvent AfterResizeColumn(Me, New RowColEventArgs(-1, c))
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            _mouseRow = -1
            _mouseCol = -1
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            Dim ht As HitTestInfo = HitTest()
            If ht.Type = HitTestTypeEnum.Cell AndAlso ht.Row = _cursorRow AndAlso ht.Column = _cursorCol Then StartEditing(ht.Row, ht.Column)
        End Sub

        ' --- keys ---

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End, Keys.Enter
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim r As Integer = _cursorRow, c As Integer = _cursorCol
            Dim page As Integer = Math.Max(1, BottomRow - TopRow)
            Select Case e.KeyCode
                Case Keys.Up : r = NextVisibleRow(r, -1)
                Case Keys.Down : r = NextVisibleRow(r, 1)
                Case Keys.Left : c = NextVisibleCol(c, -1)
                Case Keys.Right : c = NextVisibleCol(c, 1)
                Case Keys.PageUp : r = Math.Max(_rows.Fixed, r - page)
                Case Keys.PageDown : r = Math.Min(_rows.Count - 1, r + page)
                Case Keys.Home : If e.Control Then r = NextVisibleRow(_rows.Fixed - 1, 1) Else c = NextVisibleCol(_cols.Fixed - 1, 1)
                Case Keys.End : If e.Control Then r = NextVisibleRow(_rows.Count, -1) Else c = NextVisibleCol(_cols.Count, -1)
                Case Keys.Enter
                    If KeyActionEnter = KeyActionEnum.MoveDown Then r = NextVisibleRow(r, 1)
                    If KeyActionEnter = KeyActionEnum.MoveAcross Then c = NextVisibleCol(c, 1)
                Case Keys.F2
                    StartEditing(r, c)
                    e.Handled = True
                    Return
                Case Keys.Space
                    If r >= _rows.Fixed AndAlso c >= _cols.Fixed AndAlso GetCellCheck(r, c) <> CheckEnum.None Then ToggleCheck(r, c)
                    Return
                Case Keys.C
                    ' AutoClipboard only copies in this stub. In C1FlexGrid it also handles cut,
                    ' paste and delete.
                    If e.Control AndAlso AutoClipboard Then Clipboard.SetText(Selection.Clip)
                    Return
                Case Else
                    Return
            End Select
            e.Handled = True
            If e.Shift AndAlso SelectionMode <> SelectionModeEnum.Cell AndAlso SelectionMode <> SelectionModeEnum.Row Then
                [Select](_cursorRow, _cursorCol, If(r = _cursorRow, _selRow, r), If(c = _cursorCol, _selCol, c), True)
            Else
                [Select](r, c)
            End If
        End Sub

        Private Function NextVisibleRow(r As Integer, dir As Integer) As Integer
            Dim i As Integer = r + dir
            Do While i >= _rows.Fixed AndAlso i < _rows.Count
                If _rows(i).Visible Then Return i
                i += dir
            Loop
            Return r
        End Function

        Private Function NextVisibleCol(c As Integer, dir As Integer) As Integer
            Dim i As Integer = c + dir
            Do While i >= _cols.Fixed AndAlso i < _cols.Count
                If _cols(i)._visible Then Return i
                i += dir
            Loop
            Return c
        End Function

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar = " "c AndAlso GetCheckSafe() Then Return
            If StartEditing(_cursorRow, _cursorCol) AndAlso TypeOf _editor Is TextBoxBase Then
                Dim tb As TextBoxBase = DirectCast(_editor, TextBoxBase)
                tb.Text = e.KeyChar.ToString()
                tb.SelectionStart = tb.TextLength
                e.Handled = True
            End If
        End Sub

        Private Function GetCheckSafe() As Boolean
            Return _cursorRow >= 0 AndAlso _cursorCol >= 0 AndAlso GetCellCheck(_cursorRow, _cursorCol) <> CheckEnum.None
        End Function

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        ' --- editing ---

        ' The control editing the current cell, Nothing while no cell is edited.
        Public Property Editor As Control
            Get
                Return _editor
            End Get
            Set(value As Control)
                If _editor IsNot Nothing AndAlso value IsNot Nothing AndAlso value IsNot _editor Then
                    RemoveEditor()
                    ShowEditor(value, _editRow, _editCol)
                End If
            End Set
        End Property

        Private Function CanEdit(row As Integer, col As Integer) As Boolean
            If row < _rows.Fixed OrElse col < _cols.Fixed OrElse row >= _rows.Count OrElse col >= _cols.Count Then Return False
            Return AllowEditing AndAlso _cols(col).AllowEditing AndAlso _rows(row).AllowEditing
        End Function

        Private Sub ToggleCheck(row As Integer, col As Integer)
            If Not CanEdit(row, col) Then Return
            Dim e As New RowColEventArgs(row, col)
            RaiseEvent BeforeEdit(Me, e)
            If e.Cancel Then Return
            Dim now As CheckEnum = GetCellCheck(row, col)
            Dim nextState As CheckEnum = If(now = CheckEnum.Checked OrElse now = CheckEnum.TSChecked, CheckEnum.Unchecked, CheckEnum.Checked)
            Dim ve As New ValidateEditEventArgs(row, col, nextState)
            RaiseEvent ValidateEdit(Me, ve)
            If ve.Cancel Then Return
            SetCellCheck(row, col, nextState)
            RaiseEvent CellChecked(Me, New RowColEventArgs(row, col))
            RaiseEvent AfterEdit(Me, New RowColEventArgs(row, col))
        End Sub

        Public Function StartEditing() As Boolean
            Return StartEditing(_cursorRow, _cursorCol)
        End Function

        ' Opens an editor on the cell: the column's own editor, a combo box for a combo list or data
        ' map, else a text box. A Boolean cell is toggled instead.
        Public Function StartEditing(row As Integer, col As Integer) As Boolean
            If Not CanEdit(row, col) Then Return False
            If _editor IsNot Nothing AndAlso Not FinishEditing(False) Then Return False
            If GetCellCheck(row, col) <> CheckEnum.None AndAlso _cols(col).DataType Is GetType(Boolean) Then
                ToggleCheck(row, col)
                Return False
            End If
            Dim e As New RowColEventArgs(row, col)
            RaiseEvent BeforeEdit(Me, e)
            If e.Cancel Then Return False
            If row <> _cursorRow OrElse col <> _cursorCol Then [Select](row, col)
            ShowCell(row, col)
            Dim c As Column = _cols(col)
            Dim cs As CellStyle = GetCellStyle(row, col)
            Dim comboList As String = If(c.ComboList, If(cs Is Nothing, Nothing, cs.ComboList))
            Dim map As IDictionary = If(c.DataMap, If(cs Is Nothing, Nothing, cs.DataMap))
            Dim ed As Control = c.Editor
            If ed Is Nothing Then
                If map IsNot Nothing OrElse Not String.IsNullOrEmpty(comboList) Then
                    Dim cb As New ComboBox()
                    If map IsNot Nothing Then
                        cb.DropDownStyle = ComboBoxStyle.DropDownList
                        For Each v As Object In map.Values
                            cb.Items.Add(If(v Is Nothing, "", v.ToString()))
                        Next
                    Else
                        ' A ComboList of "..." just becomes a list item here, and CellButtonClick
                        ' is never raised. C1FlexGrid shows an ellipsis button in the cell for it
                        ' and raises CellButtonClick when that button is clicked.
                        cb.DropDownStyle = If(comboList.StartsWith("|"), ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
                        For Each part As String In comboList.Split("|"c)
                            If part <> "" Then cb.Items.Add(part)
                        Next
                    End If
                    ed = cb
                Else
                    ' An EditMask on the column or cell style is ignored in this stub, which
                    ' always opens a plain text box. C1FlexGrid applies the mask to the input
                    ' while the cell is edited.
                    ed = New TextBox() With {.BorderStyle = System.Windows.Forms.BorderStyle.None}
                End If
            End If
            ShowEditor(ed, row, col)
            RaiseEvent StartEdit(Me, New RowColEventArgs(row, col))
            RaiseEvent SetupEditor(Me, New RowColEventArgs(row, col))
            Return True
        End Function

        Private Sub ShowEditor(ed As Control, row As Integer, col As Integer)
            _editor = ed
            _editRow = row
            _editCol = col
            Dim text As String = GetDataDisplay(row, col)
            Dim cb As ComboBox = TryCast(ed, ComboBox)
            If cb IsNot Nothing AndAlso cb.DropDownStyle = ComboBoxStyle.DropDownList Then
                cb.SelectedIndex = cb.FindStringExact(text)
            Else
                ed.Text = text
            End If
            ed.Font = DisplayStyle(row, col, False).Font
            ed.Bounds = GetCellRect(row, col)
            If Not Controls.Contains(ed) Then Controls.Add(ed)
            ed.Visible = True
            ed.BringToFront()
            AddHandler ed.KeyDown, AddressOf EditorKeyDown
            AddHandler ed.KeyPress, AddressOf EditorKeyPress
            AddHandler ed.TextChanged, AddressOf EditorTextChanged
            AddHandler ed.Leave, AddressOf EditorLeave
            ed.Focus()
            If TypeOf ed Is TextBoxBase Then DirectCast(ed, TextBoxBase).SelectAll()
        End Sub

        Private Sub RemoveEditor()
            Dim ed As Control = _editor
            If ed Is Nothing Then Return
            _editor = Nothing
            RemoveHandler ed.KeyDown, AddressOf EditorKeyDown
            RemoveHandler ed.KeyPress, AddressOf EditorKeyPress
            RemoveHandler ed.TextChanged, AddressOf EditorTextChanged
            RemoveHandler ed.Leave, AddressOf EditorLeave
            Dim own As Boolean = _editRow >= 0 AndAlso _editCol >= 0 AndAlso _editCol < _cols.Count AndAlso ed IsNot _cols(_editCol).Editor
            Controls.Remove(ed)
            If own Then ed.Dispose() Else ed.Visible = False
            Invalidate()
        End Sub

        Public Function FinishEditing() As Boolean
            Return FinishEditing(False)
        End Function

        ' Ends the edit, storing the editor's value unless cancel; ValidateEdit may keep the edit open.
        Public Function FinishEditing(cancel As Boolean) As Boolean
            Return FinishEditing(cancel, True)
        End Function

        Private Function FinishEditing(cancel As Boolean, refocus As Boolean) As Boolean
            If _editor Is Nothing OrElse _finishing Then Return True
            refocus = refocus AndAlso _editor.ContainsFocus
            _finishing = True
            Try
                Dim row As Integer = _editRow, col As Integer = _editCol
                If Not cancel AndAlso row < _rows.Count AndAlso col < _cols.Count Then
                    Dim ve As New ValidateEditEventArgs(row, col, CheckEnum.None)
                    RaiseEvent ValidateEdit(Me, ve)
                    If ve.Cancel Then Return False
                    Dim value As Object = _editor.Text
                    Dim map As IDictionary = _cols(col).DataMap
                    If map Is Nothing AndAlso GetCellStyle(row, col) IsNot Nothing Then map = GetCellStyle(row, col).DataMap
                    If map IsNot Nothing Then
                        For Each k As Object In map.Keys
                            If String.Equals(If(map(k) Is Nothing, "", map(k).ToString()), CStr(value)) Then value = k : Exit For
                        Next
                    End If
                    Dim t As Type = _cols(col).DataType
                    Dim ok As Boolean = True
                    If t IsNot Nothing AndAlso map Is Nothing Then ok = TryCoerce(value, t, value)
                    RemoveEditor()
                    If ok Then
                        SetData(row, col, value)
                        RaiseEvent AfterEdit(Me, New RowColEventArgs(row, col))
                    End If
                Else
                    RemoveEditor()
                End If
                If refocus Then Focus()
                Return True
            Finally
                _finishing = False
            End Try
        End Function

        Private Sub EditorKeyDown(sender As Object, e As KeyEventArgs)
            Dim ke As New KeyEditEventArgs(_editRow, _editCol, e.KeyData)
            RaiseEvent KeyDownEdit(Me, ke)
            If ke.Handled Then e.Handled = True : Return
            Select Case e.KeyCode
                Case Keys.Escape
                    FinishEditing(True)
                    e.Handled = True
                Case Keys.Enter, Keys.Tab
                    If FinishEditing(False) AndAlso e.KeyCode = Keys.Enter AndAlso KeyActionEnter = KeyActionEnum.MoveDown Then
                        [Select](NextVisibleRow(_cursorRow, 1), _cursorCol)
                    End If
                    e.Handled = True
                    e.SuppressKeyPress = True
                Case Keys.Up, Keys.Down
                    If Not TypeOf sender Is ComboBox Then
                        Dim dir As Integer = If(e.KeyCode = Keys.Up, -1, 1)
                        If FinishEditing(False) Then [Select](NextVisibleRow(_cursorRow, dir), _cursorCol)
                        e.Handled = True
                    End If
            End Select
        End Sub

        Private Sub EditorKeyPress(sender As Object, e As KeyPressEventArgs)
            Dim ke As New KeyPressEditEventArgs(_editRow, _editCol, e.KeyChar)
            RaiseEvent KeyPressEdit(Me, ke)
            If ke.Handled Then e.Handled = True
        End Sub

        Private Sub EditorTextChanged(sender As Object, e As EventArgs)
            RaiseEvent ChangeEdit(Me, EventArgs.Empty)
        End Sub

        Private Sub EditorLeave(sender As Object, e As EventArgs)
            FinishEditing(False, False)
        End Sub
    End Class

End Namespace
