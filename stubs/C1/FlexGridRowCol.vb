' Stand-in for the rows, columns, nodes and ranges of the C1.Win.C1FlexGrid grid library that the program
' compiles against. A row holds its cells (by column object, so inserting or moving columns keeps the data).
Imports System.ComponentModel

Namespace C1.Win.C1FlexGrid

    Friend Class CellData
        Public Data As Object
        Public Style As CellStyle
        Public Image As Image
        Public Check As CheckEnum
        Public UserData As Object
    End Class

    ' What rows and columns share.
    Public MustInherit Class RowCol
        Friend Grid As C1FlexGridBase
        Friend Owner As RowColCollection
        Friend _index As Integer
        Friend _visible As Boolean = True
        Friend _size As Integer = -1
        Private _style As CellStyle
        Private _dataType As Type
        Private _allowEditing As Boolean = True
        Private _allowMerging As Boolean

        Public ReadOnly Property Index As Integer
            Get
                Return _index
            End Get
        End Property

        Public Overridable Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
                Changed()
            End Set
        End Property

        Public Property UserData As Object

        Public Property DataType As Type
            Get
                Return _dataType
            End Get
            Set(value As Type)
                _dataType = value
                Changed()
            End Set
        End Property

        Public Property Format As String
        Public Property ComboList As String
        Public Property DataMap As IDictionary
        Public Property EditMask As String
        Public Property ImageMap As IDictionary
        Public Property Editor As Control
        Public Property AllowResizing As Boolean = True
        Public Property AllowDragging As Boolean = True
        Public Property AllowSorting As Boolean = True

        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(value As Boolean)
                _allowEditing = value
            End Set
        End Property

        Public Property AllowMerging As Boolean
            Get
                Return _allowMerging
            End Get
            Set(value As Boolean)
                _allowMerging = value
                Changed()
            End Set
        End Property

        Public Property Selected As Boolean

        Public Property Style As CellStyle
            Get
                Return _style
            End Get
            Set(value As CellStyle)
                _style = value
                Changed()
            End Set
        End Property

        ' The row's (column's) own style, made on first use.
        Public ReadOnly Property StyleNew As CellStyle
            Get
                If _style Is Nothing OrElse _style.Name <> "" Then
                    Dim basedOn As CellStyle = _style
                    _style = New CellStyle(Grid, "", If(basedOn, If(Grid Is Nothing, Nothing, Grid.Styles.Normal)))
                End If
                Return _style
            End Get
        End Property

        Public ReadOnly Property StyleDisplay As CellStyle
            Get
                Return If(_style, If(Grid Is Nothing, Nothing, Grid.Styles.Normal))
            End Get
        End Property

        Public ReadOnly Property IsVisible As Boolean
            Get
                Return _visible
            End Get
        End Property

        Friend Sub Changed()
            If Grid IsNot Nothing Then Grid.LayoutChanged()
        End Sub

        ' Kept in the row's (column's) own style.
        Public Property TextAlign As TextAlignEnum
            Get
                Dim v As Object = Nothing
                If Style IsNot Nothing AndAlso Style.TryGetValue("TextAlign", v) Then Return CType(v, TextAlignEnum)
                Return TextAlignEnum.GeneralCenter
            End Get
            Set(value As TextAlignEnum)
                StyleNew.TextAlign = value
            End Set
        End Property

        ' Moves the row (column) to another position.
        Public Sub Move(index As Integer)
            If Owner IsNot Nothing Then Owner.Move(_index, index)
        End Sub

        Public Sub Clear(flags As ClearFlags)
            If Grid Is Nothing Then Return
            If TypeOf Me Is Row Then
                Grid.ClearCells(_index, 0, _index, Grid.Cols.Count - 1, flags)
            Else
                Grid.ClearCells(0, _index, Grid.Rows.Count - 1, _index, flags)
            End If
        End Sub
    End Class

    Public Class Row
        Inherits RowCol

        Friend ReadOnly Cells As New Dictionary(Of Column, CellData)
        Friend DataItem As Object
        Friend _isNode As Boolean
        Friend _level As Integer
        Friend _collapsed As Boolean
        Friend HiddenByNode As Boolean
        Friend SubtotalGroup As String
        Private _node As Node

        Friend Function Cell(col As Column, create As Boolean) As CellData
            Dim d As CellData = Nothing
            If Not Cells.TryGetValue(col, d) AndAlso create Then
                d = New CellData()
                Cells(col) = d
            End If
            Return d
        End Function

        Default Public Property Item(col As Integer) As Object
            Get
                Return Grid.GetData(_index, col)
            End Get
            Set(value As Object)
                Grid.SetData(_index, col, value)
            End Set
        End Property

        Default Public Property Item(colName As String) As Object
            Get
                Return Grid.GetData(_index, colName)
            End Get
            Set(value As Object)
                Grid.SetData(_index, colName, value)
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return _size
            End Get
            Set(value As Integer)
                _size = value
                Changed()
            End Set
        End Property

        ' Hidden also while a node above it is collapsed.
        Public Overrides Property Visible As Boolean
            Get
                Return _visible AndAlso Not HiddenByNode
            End Get
            Set(value As Boolean)
                MyBase.Visible = value
            End Set
        End Property

        Public Property HeightDisplay As Integer
            Get
                If Not Visible Then Return 0
                Return If(_size >= 0, _size, Grid.Rows.DefaultSize)
            End Get
            Set(value As Integer)
                Height = value
            End Set
        End Property

        Public ReadOnly Property Top As Integer
            Get
                Return Grid.RowTop(_index)
            End Get
        End Property

        Public ReadOnly Property Bottom As Integer
            Get
                Return Grid.RowTop(_index) + HeightDisplay
            End Get
        End Property

        ' The bound list item (a DataRowView for a DataTable) behind this row, if any.
        Public ReadOnly Property DataSource As Object
            Get
                Return DataItem
            End Get
        End Property

        Public Property IsNode As Boolean
            Get
                Return _isNode
            End Get
            Set(value As Boolean)
                _isNode = value
                If Not value Then _collapsed = False
                Changed()
            End Set
        End Property

        ' The node of a node row (Nothing for other rows).
        Public ReadOnly Property Node As Node
            Get
                If Not _isNode Then Return Nothing
                If _node Is Nothing Then _node = New Node(Me)
                Return _node
            End Get
        End Property

        Public Property Caption As String
            Get
                If Grid.Cols.Fixed > 0 Then Return CStr(Grid.GetData(_index, 0))
                Return ""
            End Get
            Set(value As String)
                If Grid.Cols.Fixed > 0 Then Grid.SetData(_index, 0, value)
            End Set
        End Property
    End Class

    Public Class Column
        Inherits RowCol

        Friend BoundProperty As PropertyDescriptor
        Private _name As String
        Private _caption As String

        Public Property Name As String
            Get
                Return If(_name, "")
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        ' Text of the column's header cell (its cell in row 0 when the grid has fixed rows).
        Public Property Caption As String
            Get
                If Grid IsNot Nothing AndAlso Grid.Rows.Fixed > 0 Then
                    Dim v As Object = Grid.GetData(0, _index)
                    Return If(v Is Nothing, "", v.ToString())
                End If
                Return If(_caption, "")
            End Get
            Set(value As String)
                _caption = value
                If Grid IsNot Nothing AndAlso Grid.Rows.Fixed > 0 Then Grid.SetData(0, _index, value, False)
            End Set
        End Property

        Friend ReadOnly Property StoredCaption As String
            Get
                Return _caption
            End Get
        End Property

        Public Property TextAlignFixed As TextAlignEnum = TextAlignEnum.CenterCenter

        ' Sort order used by Sort with SortFlags.UseColSort.
        Public Property Sort As SortFlags = SortFlags.None

        Public Property Width As Integer
            Get
                Return _size
            End Get
            Set(value As Integer)
                _size = value
                Changed()
            End Set
        End Property

        Public Property WidthDisplay As Integer
            Get
                If Not _visible Then Return 0
                Return If(_size >= 0, _size, Grid.Cols.DefaultSize)
            End Get
            Set(value As Integer)
                Width = value
            End Set
        End Property

        Public ReadOnly Property Left As Integer
            Get
                Return Grid.ColLeft(_index)
            End Get
        End Property

        Public ReadOnly Property Right As Integer
            Get
                Return Grid.ColLeft(_index) + WidthDisplay
            End Get
        End Property

        Default Public Property Item(row As Integer) As Object
            Get
                Return Grid.GetData(row, _index)
            End Get
            Set(value As Object)
                Grid.SetData(row, _index, value)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ' Rows or columns of a grid: a count that can be set, fixed and frozen leading items, default size.
    Public MustInherit Class RowColCollection
        Implements IEnumerable

        Friend ReadOnly Grid As C1FlexGridBase
        Friend ReadOnly Items As New List(Of RowCol)
        Private _fixed As Integer
        Private _frozen As Integer
        Private _defaultSize As Integer
        Private _minSize As Integer
        Private _maxSize As Integer
        Friend DefaultSizeSet As Boolean

        Friend Sub New(grid As C1FlexGridBase, defaultSize As Integer)
            Me.Grid = grid
            _defaultSize = defaultSize
        End Sub

        Friend MustOverride Function CreateItem() As RowCol

        ' A default size that follows the grid's font until the program sets one.
        Friend Sub SetFontDefaultSize(value As Integer)
            If DefaultSizeSet Then Return
            _defaultSize = value
            Grid.LayoutChanged()
        End Sub

        Friend Sub Renumber(Optional from As Integer = 0)
            For i As Integer = Math.Max(0, from) To Items.Count - 1
                Items(i)._index = i
            Next
        End Sub

        Friend Function InsertItem(index As Integer, item As RowCol) As RowCol
            item.Grid = Grid
            item.Owner = Me
            Items.Insert(index, item)
            Renumber(index)
            Grid.LayoutChanged()
            Return item
        End Function

        Public Property Count As Integer
            Get
                Return Items.Count
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                If value = Items.Count Then Return
                Do While Items.Count < value
                    Dim item As RowCol = CreateItem()
                    item.Grid = Grid
                    item.Owner = Me
                    item._index = Items.Count
                    Items.Add(item)
                Loop
                If Items.Count > value Then Items.RemoveRange(value, Items.Count - value)
                If _fixed > value Then _fixed = value
                Grid.CountChanged()
            End Set
        End Property

        Public Property Fixed As Integer
            Get
                Return _fixed
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                If value > Count Then Count = value
                _fixed = value
                Grid.CountChanged()
            End Set
        End Property

        Public Property Frozen As Integer
            Get
                Return _frozen
            End Get
            Set(value As Integer)
                _frozen = Math.Max(0, value)
                Grid.LayoutChanged()
            End Set
        End Property

        Public Property DefaultSize As Integer
            Get
                Return _defaultSize
            End Get
            Set(value As Integer)
                _defaultSize = value
                DefaultSizeSet = True
                Grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>
        ''' Only stored here. Nothing in this stub clamps a row height or column width to MinSize or
        ''' MaxSize. The library applies these limits when rows or columns are resized or
        ''' auto-sized.
        ''' </summary>
        Public Property MinSize As Integer
            Get
                Return _minSize
            End Get
            Set(value As Integer)
                _minSize = value
            End Set
        End Property

        Public Property MaxSize As Integer
            Get
                Return _maxSize
            End Get
            Set(value As Integer)
                _maxSize = value
            End Set
        End Property

        Public Sub Remove(index As Integer)
            RemoveRange(index, 1)
        End Sub

        Public Sub RemoveRange(index As Integer, count As Integer)
            Items.RemoveRange(index, count)
            If _fixed > Items.Count Then _fixed = Items.Count
            Renumber(index)
            Grid.CountChanged()
        End Sub

        Public Sub Move(oldIndex As Integer, newIndex As Integer)
            If oldIndex = newIndex Then Return
            Dim item As RowCol = Items(oldIndex)
            Items.RemoveAt(oldIndex)
            Items.Insert(newIndex, item)
            Renumber(Math.Min(oldIndex, newIndex))
            Grid.LayoutChanged()
        End Sub

        Public Sub InsertRange(index As Integer, count As Integer)
            For i As Integer = 0 To count - 1
                InsertItem(index, CreateItem())
            Next
        End Sub

        Public Sub Clear()
            Count = _fixed
        End Sub

        ' Visible items' sizes in pixels up to (not including) index.
        Friend Function Offset(index As Integer) As Integer
            Dim x As Integer = 0
            For i As Integer = 0 To Math.Min(index, Items.Count) - 1
                x += SizeOf(i)
            Next
            Return x
        End Function

        Friend MustOverride Function SizeOf(index As Integer) As Integer

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class RowCollection
        Inherits RowColCollection

        Friend Sub New(grid As C1FlexGridBase)
            MyBase.New(grid, 20)
        End Sub

        Friend Overrides Function CreateItem() As RowCol
            Return New Row()
        End Function

        Friend Overrides Function SizeOf(index As Integer) As Integer
            Return CType(Items(index), Row).HeightDisplay
        End Function

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return CType(Items(index), Row)
            End Get
        End Property

        Public Function Add() As Row
            Return Insert(Count)
        End Function

        ' Appends the given number of rows at the end of the collection.
        Public Sub Add(count As Integer)
            For i As Integer = 1 To count
                Add()
            Next
        End Sub

        Public Function Insert(index As Integer) As Row
            Return CType(InsertItem(index, New Row()), Row)
        End Function

        ' Inserts a node row (an outline row at the given level).
        Public Function InsertNode(index As Integer, level As Integer) As Node
            Dim r As Row = Insert(index)
            r._isNode = True
            r._level = level
            Grid.UpdateNodeVisibility()
            Return r.Node
        End Function

        Public Function AddNode(level As Integer) As Node
            Return InsertNode(Count, level)
        End Function

        Public Overloads Sub Remove(row As Row)
            If row IsNot Nothing AndAlso Items.Contains(row) Then Remove(row.Index)
        End Sub

        Public Function Contains(row As Row) As Boolean
            Return Items.Contains(row)
        End Function

        Public Function IndexOf(row As Row) As Integer
            Return Items.IndexOf(row)
        End Function

        ' Rows selected in ListBox selection mode.
        Public ReadOnly Property Selected As Row()
            Get
                Return Items.Where(Function(r) r.Selected).Cast(Of Row)().ToArray()
            End Get
        End Property
    End Class

    Public Class ColumnCollection
        Inherits RowColCollection

        Friend Sub New(grid As C1FlexGridBase)
            MyBase.New(grid, 100)
        End Sub

        Friend Overrides Function CreateItem() As RowCol
            Return New Column()
        End Function

        Friend Overrides Function SizeOf(index As Integer) As Integer
            Return CType(Items(index), Column).WidthDisplay
        End Function

        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return CType(Items(index), Column)
            End Get
        End Property

        ' The column with this Name (exact first, then ignoring case); Nothing when there is none.
        Default Public ReadOnly Property Item(name As String) As Column
            Get
                Dim i As Integer = IndexOf(name)
                Return If(i < 0, Nothing, CType(Items(i), Column))
            End Get
        End Property

        Public Function IndexOf(name As String) As Integer
            If name Is Nothing Then Return -1
            For i As Integer = 0 To Items.Count - 1
                If CType(Items(i), Column).Name = name Then Return i
            Next
            For i As Integer = 0 To Items.Count - 1
                If String.Equals(CType(Items(i), Column).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Function IndexOf(col As Column) As Integer
            Return Items.IndexOf(col)
        End Function

        Public Function Contains(name As String) As Boolean
            Return IndexOf(name) >= 0
        End Function

        Public Function Add() As Column
            Return Insert(Count)
        End Function

        ' Appends the given number of columns at the end of the collection.
        Public Sub Add(count As Integer)
            For i As Integer = 1 To count
                Add()
            Next
        End Sub

        Public Function Insert(index As Integer) As Column
            Return CType(InsertItem(index, New Column()), Column)
        End Function

        Public Overloads Sub Remove(name As String)
            Dim i As Integer = IndexOf(name)
            If i >= 0 Then Remove(i)
        End Sub
    End Class

    ' An outline node: a node row and the rows under it (up to the next node of the same or a higher level).
    Public Class Node
        Private ReadOnly _row As Row

        Friend Sub New(row As Row)
            _row = row
        End Sub

        Public ReadOnly Property Row As Row
            Get
                Return _row
            End Get
        End Property

        Public Property Level As Integer
            Get
                Return _row._level
            End Get
            Set(value As Integer)
                _row._level = value
                _row.Changed()
            End Set
        End Property

        ' The value in the tree column of the node row.
        Public Property Data As Object
            Get
                Return _row.Grid.GetData(_row.Index, _row.Grid.Tree.TreeColumn)
            End Get
            Set(value As Object)
                _row.Grid.SetData(_row.Index, _row.Grid.Tree.TreeColumn, value)
            End Set
        End Property

        Public Property Key As Object
            Get
                Return _row.UserData
            End Get
            Set(value As Object)
                _row.UserData = value
            End Set
        End Property

        Public Property Collapsed As Boolean
            Get
                Return _row._collapsed
            End Get
            Set(value As Boolean)
                _row.Grid.SetCollapsed(_row, value)
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return Not _row._collapsed
            End Get
            Set(value As Boolean)
                _row.Grid.SetCollapsed(_row, Not value)
            End Set
        End Property

        ' Index of the last row that belongs to this node.
        Friend Function LastRow() As Integer
            Dim rows As RowCollection = _row.Grid.Rows
            Dim i As Integer = _row.Index + 1
            Do While i < rows.Count
                Dim r As Row = rows(i)
                If r._isNode AndAlso r._level <= _row._level Then Exit Do
                i += 1
            Loop
            Return i - 1
        End Function

        ' The node row and every row under it.
        Public Function GetCellRange() As CellRange
            Return _row.Grid.GetCellRange(_row.Index, 0, LastRow(), _row.Grid.Cols.Count - 1)
        End Function

        ' The nodes one level below this one.
        Public ReadOnly Property Nodes As Node()
            Get
                Dim list As New List(Of Node)
                Dim childLevel As Integer = Integer.MaxValue
                For i As Integer = _row.Index + 1 To LastRow()
                    Dim r As Row = _row.Grid.Rows(i)
                    If r._isNode Then
                        If r._level < childLevel Then childLevel = r._level
                    End If
                Next
                For i As Integer = _row.Index + 1 To LastRow()
                    Dim r As Row = _row.Grid.Rows(i)
                    If r._isNode AndAlso r._level = childLevel Then list.Add(r.Node)
                Next
                Return list.ToArray()
            End Get
        End Property

        Public ReadOnly Property Children As Integer
            Get
                Return Nodes.Length
            End Get
        End Property

        Public ReadOnly Property FirstChild As Node
            Get
                Dim n() As Node = Nodes
                Return If(n.Length = 0, Nothing, n(0))
            End Get
        End Property

        Public ReadOnly Property Parent As Node
            Get
                For i As Integer = _row.Index - 1 To 0 Step -1
                    Dim r As Row = _row.Grid.Rows(i)
                    If r._isNode AndAlso r._level < _row._level Then Return r.Node
                Next
                Return Nothing
            End Get
        End Property

        Public Sub Expand()
            Expanded = True
        End Sub

        Public Sub Collapse()
            Collapsed = True
        End Sub
    End Class

    ' The outline tree settings: which column shows it, how it is drawn, and showing nodes up to a level.
    Public Class GridTree
        Private ReadOnly _grid As C1FlexGridBase
        Private _column As Integer = -1

        Friend Sub New(grid As C1FlexGridBase)
            _grid = grid
        End Sub

        Public Property Column As Integer
            Get
                Return _column
            End Get
            Set(value As Integer)
                _column = value
                _grid.Invalidate()
            End Set
        End Property

        Friend ReadOnly Property TreeColumn As Integer
            Get
                Return If(_column >= 0, _column, _grid.Cols.Fixed)
            End Get
        End Property

        Public Property Style As TreeStyleFlags = TreeStyleFlags.Complete
        Public Property LineColor As Color = Color.DarkGray
        Public Property LineStyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Dot
        Public Property Indent As Integer = 15

        ' Expands nodes above the level and collapses nodes at it.
        Public Sub Show(level As Integer)
            _grid.ShowTreeLevel(level)
        End Sub
    End Class

    ' A block of cells r1..r2 x c1..c2 (the ends may be given in either order).
    Public Structure CellRange
        Public r1 As Integer
        Public c1 As Integer
        Public r2 As Integer
        Public c2 As Integer
        Friend Grid As C1FlexGridBase

        Public ReadOnly Property TopRow As Integer
            Get
                Return Math.Min(r1, r2)
            End Get
        End Property

        Public ReadOnly Property BottomRow As Integer
            Get
                Return Math.Max(r1, r2)
            End Get
        End Property

        Public ReadOnly Property LeftCol As Integer
            Get
                Return Math.Min(c1, c2)
            End Get
        End Property

        Public ReadOnly Property RightCol As Integer
            Get
                Return Math.Max(c1, c2)
            End Get
        End Property

        Public ReadOnly Property IsSingleCell As Boolean
            Get
                Return r1 = r2 AndAlso c1 = c2
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean
            Get
                If Grid Is Nothing Then Return False
                Return TopRow >= 0 AndAlso LeftCol >= 0 AndAlso BottomRow < Grid.Rows.Count AndAlso RightCol < Grid.Cols.Count
            End Get
        End Property

        Public Function Contains(row As Integer, col As Integer) As Boolean
            Return row >= TopRow AndAlso row <= BottomRow AndAlso col >= LeftCol AndAlso col <= RightCol
        End Function

        Public Function ContainsRow(row As Integer) As Boolean
            Return row >= TopRow AndAlso row <= BottomRow
        End Function

        Public Function ContainsCol(col As Integer) As Boolean
            Return col >= LeftCol AndAlso col <= RightCol
        End Function

        ' The value of the top-left cell; setting it sets every cell of the range.
        Public Property Data As Object
            Get
                Return Grid.GetData(TopRow, LeftCol)
            End Get
            Set(value As Object)
                For r As Integer = TopRow To BottomRow
                    For c As Integer = LeftCol To RightCol
                        Grid.SetData(r, c, value)
                    Next
                Next
            End Set
        End Property

        Public ReadOnly Property DataDisplay As String
            Get
                Return Grid.GetDataDisplay(TopRow, LeftCol)
            End Get
        End Property

        Public Property Style As CellStyle
            Get
                Return Grid.GetCellStyle(TopRow, LeftCol)
            End Get
            Set(value As CellStyle)
                Grid.SetCellStyle(Me, value)
            End Set
        End Property

        ' One new style given to every cell of the range, made on first use.
        Public ReadOnly Property StyleNew As CellStyle
            Get
                Dim s As CellStyle = Grid.GetCellStyle(TopRow, LeftCol)
                If s Is Nothing OrElse s.Name <> "" Then
                    s = New CellStyle(Grid, "", If(s, Grid.Styles.Normal))
                End If
                Grid.SetCellStyle(Me, s)
                Return s
            End Get
        End Property

        Public Property UserData As Object
            Get
                Return Grid.GetUserData(TopRow, LeftCol)
            End Get
            Set(value As Object)
                For r As Integer = TopRow To BottomRow
                    For c As Integer = LeftCol To RightCol
                        Grid.SetUserData(r, c, value)
                    Next
                Next
            End Set
        End Property

        Public Property Image As Image
            Get
                Return Grid.GetCellImage(TopRow, LeftCol)
            End Get
            Set(value As Image)
                For r As Integer = TopRow To BottomRow
                    For c As Integer = LeftCol To RightCol
                        Grid.SetCellImage(r, c, value)
                    Next
                Next
            End Set
        End Property

        Public Property Checkbox As CheckEnum
            Get
                Return Grid.GetCellCheck(TopRow, LeftCol)
            End Get
            Set(value As CheckEnum)
                For r As Integer = TopRow To BottomRow
                    For c As Integer = LeftCol To RightCol
                        Grid.SetCellCheck(r, c, value)
                    Next
                Next
            End Set
        End Property

        ' The cells' text, rows separated by new lines and columns by tabs.
        Public ReadOnly Property Clip As String
            Get
                Dim sb As New System.Text.StringBuilder()
                For r As Integer = TopRow To BottomRow
                    If r > TopRow Then sb.Append(vbCr)
                    For c As Integer = LeftCol To RightCol
                        If c > LeftCol Then sb.Append(vbTab)
                        sb.Append(Grid.GetDataDisplay(r, c))
                    Next
                Next
                Return sb.ToString()
            End Get
        End Property

        Public Sub Clear(flags As ClearFlags)
            Grid.ClearCells(TopRow, LeftCol, BottomRow, RightCol, flags)
        End Sub

        Public Sub Normalize()
            Dim t As Integer = TopRow, b As Integer = BottomRow, l As Integer = LeftCol, rc As Integer = RightCol
            r1 = t : r2 = b : c1 = l : c2 = rc
        End Sub
    End Structure

    Public Class HitTestInfo
        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer
        Private ReadOnly _type As HitTestTypeEnum
        Private ReadOnly _x As Integer
        Private ReadOnly _y As Integer

        Friend Sub New(row As Integer, col As Integer, type As HitTestTypeEnum, x As Integer, y As Integer)
            _row = row : _col = col : _type = type : _x = x : _y = y
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return _col
            End Get
        End Property

        Public ReadOnly Property Type As HitTestTypeEnum
            Get
                Return _type
            End Get
        End Property

        Public ReadOnly Property X As Integer
            Get
                Return _x
            End Get
        End Property

        Public ReadOnly Property Y As Integer
            Get
                Return _y
            End Get
        End Property

        Public ReadOnly Property Point As Point
            Get
                Return New Point(_x, _y)
            End Get
        End Property
    End Class

End Namespace
