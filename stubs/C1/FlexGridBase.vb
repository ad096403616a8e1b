' Stand-in for the grid control of the C1.Win.C1FlexGrid library that the program compiles against
' (C1FlexGridBase and C1FlexGrid): this part holds the cells and their data, binding to a data source,
' styles, outline nodes and subtotals, sorting, finding and sizing. Drawing, selection and editing are in
' FlexGridView.vb; files and printing in FlexGridFiles.vb.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Drawing.Printing

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGridBase
        Inherits Util.BaseControls.ScrollableControl
        Implements ISupportInitialize

        Private ReadOnly _rows As RowCollection
        Private ReadOnly _cols As ColumnCollection
        Private ReadOnly _styles As CellStyleCollection
        Private ReadOnly _tree As GridTree
        Private _redraw As Boolean = True
        Private _updateCount As Integer
        Private _dataSource As Object
        Private _dataMember As String = ""
        Private _boundList As IList
        Private _writingThrough As Boolean

        Public Event AfterDataRefresh As EventHandler
        Public Event DataSourceChanged As EventHandler
        Public Event CellChanged As RowColEventHandler
        Public Event GridChanged As GridChangedEventHandler
        Public Event BeforeSort As SortColEventHandler
        Public Event AfterSort As SortColEventHandler
        Public Event BeforeCollapse As RowColEventHandler
        Public Event AfterCollapse As RowColEventHandler

        Public Sub New()
            _rows = New RowCollection(Me)
            _cols = New ColumnCollection(Me)
            _styles = New CellStyleCollection(Me)
            _tree = New GridTree(Me)
            _rows.SetFontDefaultSize(Font.Height + 6)
            _cols.Count = 10
            _cols.Fixed = 1
            _rows.Count = 50
            _rows.Fixed = 1
            InitView()
        End Sub

        Public ReadOnly Property Rows As RowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return _cols
            End Get
        End Property

        ' The colour of the text in the scrollable cells: the Normal style's own, not one taken
        ' from the parent control.
        Public Overrides Property ForeColor As Color
            Get
                If _styles Is Nothing Then Return SystemColors.WindowText
                Return _styles.Normal.ForeColor
            End Get
            Set(value As Color)
                If _styles IsNot Nothing Then _styles.Normal.ForeColor = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property Styles As CellStyleCollection
            Get
                Return _styles
            End Get
        End Property

        Public ReadOnly Property Tree As GridTree
            Get
                Return _tree
            End Get
        End Property

        ' --- settings that only shape behaviour or look ---
        Public Property AllowEditing As Boolean = True
        Public Property AllowMerging As AllowMergingEnum = AllowMergingEnum.None
        Public Property AllowMergingFixed As AllowMergingEnum = AllowMergingEnum.None
        Public Property AllowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
        Public Property AllowFiltering As Boolean
        Public Property AllowDragging As AllowDraggingEnum = AllowDraggingEnum.Columns
        Public Property AllowFreezing As AllowFreezingEnum = AllowFreezingEnum.None
        Public Property AllowResizing As AllowResizingEnum = AllowResizingEnum.Columns
        Public Property AllowAddNew As Boolean
        Public Property AllowDelete As Boolean
        Public Property SubtotalPosition As SubtotalPositionEnum = SubtotalPositionEnum.AboveData
        Public Property ExtendLastCol As Boolean
        Public Property AutoClipboard As Boolean
        Public Property AutoResize As Boolean
        Public Property DrawMode As DrawModeEnum = DrawModeEnum.Normal
        Public Property VisualStyle As VisualStyle = VisualStyle.Custom
        Public Property ShowCursor As Boolean
        Public Property HighLight As HighLightEnum = HighLightEnum.Always
        Public Property KeyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
        Public Property KeyActionTab As KeyActionEnum = KeyActionEnum.None
        Public Property StyleInfo As String
        Public Property EditOptions As EditFlags = EditFlags.None

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        Public Sub ResetVisualStyle()
            VisualStyle = VisualStyle.Custom
        End Sub

        ' --- data ---

        Default Public Property Item(row As Integer, col As Integer) As Object
            Get
                Return GetData(row, col)
            End Get
            Set(value As Object)
                SetData(row, col, value)
            End Set
        End Property

        Default Public Property Item(row As Integer, colName As String) As Object
            Get
                Return GetData(row, colName)
            End Get
            Set(value As Object)
                SetData(row, colName, value)
            End Set
        End Property

        Private Function ColIndex(colName As String) As Integer
            Dim c As Integer = _cols.IndexOf(colName)
            If c < 0 Then Throw New ArgumentException("Column '" & colName & "' not found.")
            Return c
        End Function

        Public Function GetData(row As Integer, col As Integer) As Object
            Dim r As Row = _rows(row)
            Dim c As Column = _cols(col)
            If r.DataItem IsNot Nothing AndAlso c.BoundProperty IsNot Nothing Then
                Return c.BoundProperty.GetValue(r.DataItem)
            End If
            Dim d As CellData = r.Cell(c, False)
            Return If(d Is Nothing, Nothing, d.Data)
        End Function

        Public Function GetData(row As Integer, colName As String) As Object
            Return GetData(row, ColIndex(colName))
        End Function

        Public Function SetData(row As Integer, col As Integer, value As Object) As Boolean
            Return SetData(row, col, value, True)
        End Function

        Public Function SetData(row As Integer, colName As String, value As Object) As Boolean
            Return SetData(row, ColIndex(colName), value, True)
        End Function

        ' Stores a value; with coerce, a value is turned into the column's data type where it can be.
        Public Function SetData(row As Integer, col As Integer, value As Object, coerce As Boolean) As Boolean
            Dim r As Row = _rows(row)
            Dim c As Column = _cols(col)
            Dim ok As Boolean = True
            If coerce AndAlso row >= _rows.Fixed Then
                Dim t As Type = c.DataType
                If t IsNot Nothing Then ok = TryCoerce(value, t, value)
            End If
            If r.DataItem IsNot Nothing AndAlso c.BoundProperty IsNot Nothing Then
                _writingThrough = True
                Try
                    Dim v As Object = value
                    If v Is Nothing AndAlso TypeOf r.DataItem Is DataRowView Then v = DBNull.Value
                    c.BoundProperty.SetValue(r.DataItem, v)
                    Dim editable As IEditableObject = TryCast(r.DataItem, IEditableObject)
                    If editable IsNot Nothing Then editable.EndEdit()
                Finally
                    _writingThrough = False
                End Try
            Else
                r.Cell(c, True).Data = value
            End If
            Invalidate()
            RaiseEvent CellChanged(Me, New RowColEventArgs(row, col))
            Return ok
        End Function

        Public Sub SetData(range As CellRange, value As Object)
            range.Grid = Me
            range.Data = value
        End Sub

        Friend Shared Function TryCoerce(value As Object, t As Type, ByRef result As Object) As Boolean
            result = value
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return True
            Dim u As Type = If(Nullable.GetUnderlyingType(t), t)
            If u.IsInstanceOfType(value) Then Return True
            If TypeOf value Is String AndAlso CStr(value).Trim() = "" AndAlso u IsNot GetType(String) Then
                result = Nothing
                Return True
            End If
            Try
                If u Is GetType(Boolean) AndAlso TypeOf value Is String Then
                    result = CBool(value)
                ElseIf u Is GetType(Date) Then
                    result = CDate(value)
                ElseIf u.IsEnum Then
                    result = [Enum].Parse(u, value.ToString())
                Else
                    result = Convert.ChangeType(value, u, CultureInfo.CurrentCulture)
                End If
                Return True
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is ArgumentException
                result = value
                Return False
            End Try
        End Function

        ' The text a cell shows: its value looked up in the data map and formatted.
        Public Function GetDataDisplay(row As Integer, col As Integer) As String
            Dim v As Object = GetData(row, col)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            Dim c As Column = _cols(col)
            Dim cs As CellStyle = GetCellStyle(row, col)
            Dim map As IDictionary = c.DataMap
            If map Is Nothing AndAlso cs IsNot Nothing Then map = cs.DataMap
            If map IsNot Nothing AndAlso map.Contains(v) Then
                Dim m As Object = map(v)
                Return If(m Is Nothing, "", m.ToString())
            End If
            If row >= _rows.Fixed Then
                Dim fmt As String = c.Format
                If String.IsNullOrEmpty(fmt) AndAlso cs IsNot Nothing Then fmt = cs.Format
                If Not String.IsNullOrEmpty(fmt) AndAlso TypeOf v Is IFormattable Then
                    Return DirectCast(v, IFormattable).ToString(fmt, CultureInfo.CurrentCulture)
                End If
                If TypeOf v Is Date AndAlso CDate(v).TimeOfDay = TimeSpan.Zero Then Return CDate(v).ToShortDateString()
            End If
            Return v.ToString()
        End Function

        Public Function GetUserData(row As Integer, col As Integer) As Object
            Dim d As CellData = _rows(row).Cell(_cols(col), False)
            Return If(d Is Nothing, Nothing, d.UserData)
        End Function

        Public Sub SetUserData(row As Integer, col As Integer, value As Object)
            _rows(row).Cell(_cols(col), True).UserData = value
        End Sub

        Public Function GetCellStyle(row As Integer, col As Integer) As CellStyle
            Dim d As CellData = _rows(row).Cell(_cols(col), False)
            Return If(d Is Nothing, Nothing, d.Style)
        End Function

        Public Sub SetCellStyle(row As Integer, col As Integer, style As CellStyle)
            _rows(row).Cell(_cols(col), True).Style = style
            Invalidate()
        End Sub

        Public Sub SetCellStyle(row As Integer, col As Integer, styleName As String)
            SetCellStyle(row, col, _styles(styleName))
        End Sub

        Public Sub SetCellStyle(range As CellRange, style As CellStyle)
            For r As Integer = range.TopRow To range.BottomRow
                For c As Integer = range.LeftCol To range.RightCol
                    _rows(r).Cell(_cols(c), True).Style = style
                Next
            Next
            Invalidate()
        End Sub

        Public Function GetCellImage(row As Integer, col As Integer) As Image
            Dim d As CellData = _rows(row).Cell(_cols(col), False)
            Return If(d Is Nothing, Nothing, d.Image)
        End Function

        Public Sub SetCellImage(row As Integer, col As Integer, image As Image)
            _rows(row).Cell(_cols(col), True).Image = image
            Invalidate()
        End Sub

        ' A Boolean column shows its value as a check box; other cells have a check only once one is set.
        Public Function GetCellCheck(row As Integer, col As Integer) As CheckEnum
            Dim d As CellData = _rows(row).Cell(_cols(col), False)
            If d IsNot Nothing AndAlso d.Check <> CheckEnum.None Then Return d.Check
            If row >= _rows.Fixed AndAlso _cols(col).DataType Is GetType(Boolean) Then
                Dim v As Object = GetData(row, col)
                If v Is Nothing OrElse TypeOf v Is DBNull Then Return CheckEnum.Unchecked
                Return If(CBool(v), CheckEnum.Checked, CheckEnum.Unchecked)
            End If
            Return CheckEnum.None
        End Function

        Public Sub SetCellCheck(row As Integer, col As Integer, check As CheckEnum)
            If _cols(col).DataType Is GetType(Boolean) AndAlso row >= _rows.Fixed Then
                SetData(row, col, check = CheckEnum.Checked OrElse check = CheckEnum.TSChecked)
            Else
                _rows(row).Cell(_cols(col), True).Check = check
                Invalidate()
            End If
        End Sub

        Public Function GetCellRange(row As Integer, col As Integer) As CellRange
            Return GetCellRange(row, col, row, col)
        End Function

        Public Function GetCellRange(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer) As CellRange
            Dim rg As New CellRange()
            rg.r1 = r1 : rg.c1 = c1 : rg.r2 = r2 : rg.c2 = c2
            rg.Grid = Me
            Return rg
        End Function

        Friend Sub ClearCells(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, flags As ClearFlags)
            For r As Integer = Math.Max(0, Math.Min(r1, r2)) To Math.Min(_rows.Count - 1, Math.Max(r1, r2))
                For c As Integer = Math.Max(0, Math.Min(c1, c2)) To Math.Min(_cols.Count - 1, Math.Max(c1, c2))
                    If (flags And ClearFlags.Content) <> 0 Then
                        Dim row As Row = _rows(r)
                        If row.DataItem IsNot Nothing AndAlso _cols(c).BoundProperty IsNot Nothing Then
                            SetData(r, c, Nothing, False)
                        Else
                            Dim d As CellData = row.Cell(_cols(c), False)
                            If d IsNot Nothing Then d.Data = Nothing : d.Image = Nothing : d.Check = CheckEnum.None
                        End If
                    End If
                    Dim cd As CellData = _rows(r).Cell(_cols(c), False)
                    If cd IsNot Nothing Then
                        If (flags And ClearFlags.Style) <> 0 Then cd.Style = Nothing
                        If (flags And ClearFlags.UserData) <> 0 Then cd.UserData = Nothing
                    End If
                Next
            Next
            Invalidate()
        End Sub

        Public Sub Clear()
            Clear(ClearFlags.All)
        End Sub

        Public Sub Clear(flags As ClearFlags)
            ClearCells(0, 0, _rows.Count - 1, _cols.Count - 1, flags)
        End Sub

        Public Sub Clear(flags As ClearFlags, range As CellRange)
            ClearCells(range.r1, range.c1, range.r2, range.c2, flags)
        End Sub

        Public Sub Clear(flags As ClearFlags, row As Integer, col As Integer)
            ClearCells(row, col, row, col, flags)
        End Sub

        Public Sub Clear(flags As ClearFlags, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            ClearCells(r1, c1, r2, c2, flags)
        End Sub

        ' Adds a row whose cells take the tab-separated parts of the text, from column 0.
        Public Function AddItem(item As String) As Row
            Return AddItem(item, _rows.Count)
        End Function

        Public Function AddItem(item As String, index As Integer) As Row
            Dim parts() As String = If(item, "").Split(ControlChars.Tab)
            Dim r As Row = _rows.Insert(index)
            If item <> "" Then
                For c As Integer = 0 To Math.Min(parts.Length, _cols.Count) - 1
                    SetData(r.Index, c, parts(c))
                Next
            End If
            Return r
        End Function

        Public Function AddItem(items() As Object) As Row
            Return AddItem(items, _rows.Count, 0)
        End Function

        Public Function AddItem(items() As Object, index As Integer, colStart As Integer) As Row
            Dim r As Row = _rows.Insert(index)
            If items IsNot Nothing Then
                For i As Integer = 0 To items.Length - 1
                    If colStart + i >= _cols.Count Then Exit For
                    SetData(r.Index, colStart + i, items(i))
                Next
            End If
            Return r
        End Function

        Public Sub RemoveItem()
            If _rows.Count > _rows.Fixed Then _rows.Remove(_rows.Count - 1)
        End Sub

        Public Sub RemoveItem(index As Integer)
            _rows.Remove(index)
        End Sub

        ' --- updating ---

        Public Property Redraw As Boolean
            Get
                Return _redraw
            End Get
            Set(value As Boolean)
                _redraw = value
                If value Then LayoutChanged()
            End Set
        End Property

        Public Sub BeginUpdate()
            _updateCount += 1
            _redraw = False
        End Sub

        Public Sub EndUpdate()
            If _updateCount > 0 Then _updateCount -= 1
            If _updateCount = 0 Then Redraw = True
        End Sub

        Friend Sub CountChanged()
            If _cursorRow >= _rows.Count Then _cursorRow = _rows.Count - 1
            If _cursorCol >= _cols.Count Then _cursorCol = _cols.Count - 1
            If _selRow >= _rows.Count Then _selRow = _cursorRow
            If _selCol >= _cols.Count Then _selCol = _cursorCol
            LayoutChanged()
            RaiseEvent GridChanged(Me, New GridChangedEventArgs(-1, -1))
        End Sub

        Friend Sub LayoutChanged()
            _layoutDirty = True
            _scrollDirty = True
            _hasNodes = Nothing
            If Not _redraw Then Return
            Invalidate()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            If _rows IsNot Nothing Then _rows.SetFontDefaultSize(Font.Height + 6)
        End Sub

        ' --- data binding ---

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Bind()
                RaiseEvent DataSourceChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return _dataMember
            End Get
            Set(value As String)
                _dataMember = If(value, "")
                Bind()
            End Set
        End Property

        ' Columns come from the list's item properties (a column already named so keeps its settings),
        ' rows from its items. Changes to the list are followed.
        Private Sub Bind()
            FinishEditing(True)
            Dim oldBinding As IBindingList = TryCast(_boundList, IBindingList)
            If oldBinding IsNot Nothing Then RemoveHandler oldBinding.ListChanged, AddressOf BoundListChanged
            _boundList = Nothing
            For Each c As Column In _cols.Items
                c.BoundProperty = Nothing
            Next
            If _dataSource Is Nothing Then
                ' unbinding drops the bound rows; a grid that was never bound keeps its rows
                If _rows.Items.Any(Function(r) CType(r, Row).DataItem IsNot Nothing) Then _rows.Count = _rows.Fixed
                CountChanged()
                Return
            End If
            _boundList = ResolveList(_dataSource, _dataMember)
            Dim props As PropertyDescriptorCollection = ItemProperties(_boundList)
            Dim fixedCols As List(Of RowCol) = _cols.Items.Take(_cols.Fixed).ToList()
            Dim newCols As New List(Of RowCol)(fixedCols)
            For Each p As PropertyDescriptor In props
                If Not p.IsBrowsable Then Continue For
                Dim existing As Column = Nothing
                For Each c As Column In _cols.Items.Skip(_cols.Fixed)
                    If String.Equals(c.Name, p.Name, StringComparison.OrdinalIgnoreCase) AndAlso Not newCols.Contains(c) Then existing = c : Exit For
                Next
                If existing Is Nothing Then
                    existing = New Column()
                    existing.Grid = Me
                    existing.Owner = _cols
                    existing.Name = p.Name
                    existing.DataType = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                End If
                existing.BoundProperty = p
                newCols.Add(existing)
            Next
            _cols.Items.Clear()
            _cols.Items.AddRange(newCols)
            _cols.Renumber()
            If _rows.Fixed > 0 Then
                For c As Integer = _cols.Fixed To _cols.Count - 1
                    Dim col As Column = _cols(c)
                    Dim cap As String = If(col.StoredCaption, col.BoundProperty.DisplayName)
                    _rows(0).Cell(col, True).Data = cap
                Next
            End If
            LoadBoundRows()
            If oldBinding IsNot Nothing OrElse TypeOf _boundList Is IBindingList Then
                Dim bl As IBindingList = TryCast(_boundList, IBindingList)
                If bl IsNot Nothing Then AddHandler bl.ListChanged, AddressOf BoundListChanged
            End If
            RaiseEvent AfterDataRefresh(Me, EventArgs.Empty)
        End Sub

        ' The list behind a data source: a table's view, a data set's table (by DataMember or the first).
        Private Shared Function ResolveList(source As Object, member As String) As IList
            Dim ds As DataSet = TryCast(source, DataSet)
            If ds IsNot Nothing Then
                If ds.Tables.Count = 0 Then Return New List(Of Object)()
                Dim t As DataTable = If(member <> "" AndAlso ds.Tables.Contains(member), ds.Tables(member), ds.Tables(0))
                Return t.DefaultView
            End If
            Dim ls As IListSource = TryCast(source, IListSource)
            If ls IsNot Nothing Then Return ls.GetList()
            Dim list As IList = TryCast(source, IList)
            If list IsNot Nothing Then Return list
            Dim items As IEnumerable = TryCast(source, IEnumerable)
            If items IsNot Nothing AndAlso Not TypeOf source Is String Then Return items.Cast(Of Object)().ToList()
            Return New List(Of Object) From {source}
        End Function

        Private Shared Function ItemProperties(list As IList) As PropertyDescriptorCollection
            Dim typed As ITypedList = TryCast(list, ITypedList)
            If typed IsNot Nothing Then Return typed.GetItemProperties(Nothing)
            Dim itemType As Type = Nothing
            For Each t As Type In list.GetType().GetInterfaces()
                If t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is GetType(IList(Of )) Then itemType = t.GetGenericArguments()(0)
            Next
            If (itemType Is Nothing OrElse itemType Is GetType(Object)) AndAlso list.Count > 0 AndAlso list(0) IsNot Nothing Then itemType = list(0).GetType()
            If itemType Is Nothing Then Return New PropertyDescriptorCollection(Nothing)
            Return TypeDescriptor.GetProperties(itemType)
        End Function

        Private Sub LoadBoundRows()
            Dim fixedRows As List(Of RowCol) = _rows.Items.Take(_rows.Fixed).ToList()
            _rows.Items.Clear()
            _rows.Items.AddRange(fixedRows)
            If _boundList IsNot Nothing Then
                For Each item As Object In _boundList
                    Dim r As New Row()
                    r.Grid = Me
                    r.Owner = _rows
                    r.DataItem = item
                    _rows.Items.Add(r)
                Next
            End If
            _rows.Renumber()
            CountChanged()
        End Sub

        Private Sub BoundListChanged(sender As Object, e As ListChangedEventArgs)
            If _writingThrough Then Return
            Select Case e.ListChangedType
                Case ListChangedType.ItemChanged
                    Invalidate()
                Case ListChangedType.PropertyDescriptorAdded, ListChangedType.PropertyDescriptorChanged, ListChangedType.PropertyDescriptorDeleted
                    Bind()
                Case Else
                    LoadBoundRows()
                    RaiseEvent AfterDataRefresh(Me, EventArgs.Empty)
            End Select
        End Sub

        ' --- outline tree and subtotals ---

        Friend Sub SetCollapsed(row As Row, collapsed As Boolean)
            If row._collapsed = collapsed Then Return
            Dim e As New RowColEventArgs(row.Index, -1)
            RaiseEvent BeforeCollapse(Me, e)
            If e.Cancel Then Return
            row._collapsed = collapsed
            UpdateNodeVisibility()
            RaiseEvent AfterCollapse(Me, New RowColEventArgs(row.Index, -1))
        End Sub

        ' A row is hidden while a node above it, of a lower level, is collapsed.
        Friend Sub UpdateNodeVisibility()
            Dim collapsedLevel As Integer = Integer.MaxValue
            For i As Integer = _rows.Fixed To _rows.Count - 1
                Dim r As Row = _rows(i)
                If r._isNode Then
                    If r._level <= collapsedLevel Then collapsedLevel = Integer.MaxValue
                    r.HiddenByNode = collapsedLevel <> Integer.MaxValue
                    If r._collapsed AndAlso Not r.HiddenByNode AndAlso SubtotalPosition = SubtotalPositionEnum.AboveData Then collapsedLevel = r._level
                Else
                    r.HiddenByNode = collapsedLevel <> Integer.MaxValue
                End If
            Next
            LayoutChanged()
        End Sub

        Friend Sub ShowTreeLevel(level As Integer)
            For i As Integer = _rows.Fixed To _rows.Count - 1
                Dim r As Row = _rows(i)
                If r._isNode Then r._collapsed = r._level >= level
            Next
            UpdateNodeVisibility()
        End Sub

        Public Sub Subtotal(aggregate As AggregateEnum)
            If aggregate = AggregateEnum.Clear Then
                For i As Integer = _rows.Count - 1 To _rows.Fixed Step -1
                    If _rows(i)._isNode Then _rows.Items.RemoveAt(i)
                Next
                _rows.Renumber()
                UpdateNodeVisibility()
                CountChanged()
            End If
        End Sub

        Public Sub Subtotal(aggregate As AggregateEnum, level As Integer, groupOn As Integer, totalOn As Integer)
            Subtotal(aggregate, level, groupOn, groupOn, totalOn, "")
        End Sub

        Public Sub Subtotal(aggregate As AggregateEnum, level As Integer, groupOn As Integer, totalOn As Integer, caption As String)
            Subtotal(aggregate, level, groupOn, groupOn, totalOn, caption)
        End Sub

        ' Inserts a node row for each run of rows with the same values in columns groupFrom..groupTo
        ' (one run for all rows when groupTo is below 0), holding the aggregate of column totalOn and the
        ' caption ("{0}" gives the group's value). A node already made for the same run and level is reused.
        Public Sub Subtotal(aggregate As AggregateEnum, level As Integer, groupFrom As Integer, groupTo As Integer, totalOn As Integer, caption As String)
            If aggregate = AggregateEnum.Clear Then
                Subtotal(aggregate)
                Return
            End If
            Dim groups As New List(Of Integer())
            Dim start As Integer = -1, last As Integer = -1
            Dim key As String = Nothing
            For i As Integer = _rows.Fixed To _rows.Count - 1
                Dim r As Row = _rows(i)
                If r._isNode Then
                    If r._level <= level AndAlso start >= 0 AndAlso groupTo >= 0 Then
                        groups.Add({start, last})
                        start = -1
                    End If
                    Continue For
                End If
                Dim k As String = GroupKey(i, groupFrom, groupTo)
                If start >= 0 AndAlso k = key Then
                    last = i
                Else
                    If start >= 0 Then groups.Add({start, last})
                    start = i : last = i : key = k
                End If
            Next
            If start >= 0 Then groups.Add({start, last})
            Dim captionCol As Integer = If(_tree.Column >= 0, _tree.Column, If(groupTo >= 0, groupTo, _cols.Fixed))
            Dim below As Boolean = SubtotalPosition = SubtotalPositionEnum.BelowData
            For g As Integer = groups.Count - 1 To 0 Step -1
                Dim first As Integer = groups(g)(0), lastRow As Integer = groups(g)(1)
                Dim nodeIndex As Integer = If(below, lastRow + 1, first - 1)
                Dim node As Row = Nothing
                If nodeIndex >= _rows.Fixed AndAlso nodeIndex < _rows.Count Then
                    Dim cand As Row = _rows(nodeIndex)
                    If cand._isNode AndAlso cand._level = level AndAlso cand.SubtotalGroup = groupFrom & ":" & groupTo Then node = cand
                End If
                If node Is Nothing Then
                    nodeIndex = If(below, lastRow + 1, first)
                    node = _rows.Insert(nodeIndex)
                    node._isNode = True
                    node._level = level
                    node.SubtotalGroup = groupFrom & ":" & groupTo
                    node.Style = If(groupTo < 0, _styles("GrandTotal"), _styles("Subtotal" & Math.Max(0, Math.Min(5, level))))
                    If Not below Then first += 1 : lastRow += 1
                    If captionCol < _cols.Count Then
                        Dim groupText As String = If(groupTo >= 0 AndAlso groupTo < _cols.Count, GetDataDisplay(first, groupTo), "")
                        Dim text As String = If(String.IsNullOrEmpty(caption), groupText, caption.Replace("{0}", groupText))
                        node.Cell(_cols(captionCol), True).Data = text
                    End If
                End If
                If aggregate <> AggregateEnum.None AndAlso totalOn >= 0 AndAlso totalOn < _cols.Count Then
                    node.Cell(_cols(totalOn), True).Data = Me.Aggregate(aggregate, first, totalOn, lastRow, totalOn, AggregateFlags.ExcludeNodes)
                End If
            Next
            UpdateNodeVisibility()
            CountChanged()
        End Sub

        Private Function GroupKey(row As Integer, groupFrom As Integer, groupTo As Integer) As String
            If groupTo < 0 Then Return ""
            Dim sb As New System.Text.StringBuilder()
            For c As Integer = Math.Max(0, Math.Min(groupFrom, groupTo)) To Math.Min(_cols.Count - 1, Math.Max(groupFrom, groupTo))
                Dim v As Object = GetData(row, c)
                sb.Append(If(v Is Nothing OrElse TypeOf v Is DBNull, "", v.ToString())).Append(ControlChars.Tab)
            Next
            Return sb.ToString()
        End Function

        ' The aggregate of the numbers in a block of cells (Count counts the cells that are not empty).
        Public Function Aggregate(function_ As AggregateEnum, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, flags As AggregateFlags) As Double
            Dim sum As Double = 0, count As Integer = 0, filled As Integer = 0
            Dim max As Double = Double.MinValue, min As Double = Double.MaxValue
            For r As Integer = Math.Max(0, Math.Min(r1, r2)) To Math.Min(_rows.Count - 1, Math.Max(r1, r2))
                If (flags And AggregateFlags.ExcludeNodes) <> 0 AndAlso _rows(r)._isNode Then Continue For
                If (flags And AggregateFlags.HiddenRows) = 0 AndAlso Not _rows(r).Visible Then Continue For
                For c As Integer = Math.Max(0, Math.Min(c1, c2)) To Math.Min(_cols.Count - 1, Math.Max(c1, c2))
                    Dim v As Object = GetData(r, c)
                    If v Is Nothing OrElse TypeOf v Is DBNull OrElse v.ToString() = "" Then Continue For
                    filled += 1
                    Dim d As Double
                    If TypeOf v Is Boolean Then Continue For
                    If Not Double.TryParse(v.ToString(), NumberStyles.Any, CultureInfo.CurrentCulture, d) Then Continue For
                    sum += d : count += 1
                    If d > max Then max = d
                    If d < min Then min = d
                Next
            Next
            Select Case function_
                Case AggregateEnum.Sum, AggregateEnum.Percent : Return sum
                Case AggregateEnum.Count : Return filled
                Case AggregateEnum.Average : Return If(count = 0, 0, sum / count)
                Case AggregateEnum.Max : Return If(count = 0, 0, max)
                Case AggregateEnum.Min : Return If(count = 0, 0, min)
                ' Std, Var, StdPop and VarPop land here and give 0 in this stub, while C1FlexGrid
                ' computes the standard deviation and variance of the numbers in the block.
                Case Else : Return 0
            End Select
        End Function

        Public Function Aggregate(function_ As AggregateEnum, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer) As Double
            Return Aggregate(function_, r1, c1, r2, c2, AggregateFlags.None)
        End Function

        Public Function Aggregate(function_ As AggregateEnum, range As CellRange, flags As AggregateFlags) As Double
            Return Aggregate(function_, range.r1, range.c1, range.r2, range.c2, flags)
        End Function

        Public Function Aggregate(function_ As AggregateEnum, range As CellRange) As Double
            Return Aggregate(function_, range.r1, range.c1, range.r2, range.c2, AggregateFlags.None)
        End Function

        Public Function Aggregate(function_ As AggregateEnum) As Double
            Dim s As CellRange = Selection
            Return Aggregate(function_, s.r1, s.c1, s.r2, s.c2, AggregateFlags.None)
        End Function

        ' --- finding and sorting ---

        Public Function FindRow(value As String, rowStart As Integer, col As Integer, caseSensitive As Boolean, fullMatch As Boolean, wrap As Boolean) As Integer
            Return FindRowWith(Function(r)
                                   Dim v As Object = GetData(r, col)
                                   Dim s As String = If(v Is Nothing OrElse TypeOf v Is DBNull, "", v.ToString())
                                   Dim cmp As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
                                   Return If(fullMatch, String.Equals(s, If(value, ""), cmp), s.StartsWith(If(value, ""), cmp))
                               End Function, rowStart, wrap)
        End Function

        Public Function FindRow(value As Object, rowStart As Integer, col As Integer, wrap As Boolean) As Integer
            Return FindRowWith(Function(r)
                                   Dim v As Object = GetData(r, col)
                                   If value Is Nothing Then Return v Is Nothing OrElse TypeOf v Is DBNull
                                   If v Is Nothing Then Return False
                                   Return Object.Equals(v, value) OrElse v.ToString() = value.ToString()
                               End Function, rowStart, wrap)
        End Function

        Private Function FindRowWith(test As Func(Of Integer, Boolean), rowStart As Integer, wrap As Boolean) As Integer
            Dim first As Integer = Math.Max(rowStart, 0)
            For r As Integer = first To _rows.Count - 1
                If test(r) Then Return r
            Next
            If wrap Then
                For r As Integer = _rows.Fixed To Math.Min(first, _rows.Count) - 1
                    If test(r) Then Return r
                Next
            End If
            Return -1
        End Function

        Public Sub Sort(order As SortFlags, col As Integer)
            Sort(order, col, col)
        End Sub

        Public Sub Sort(order As SortFlags, colName As String)
            Dim c As Integer = ColIndex(colName)
            Sort(order, c, c)
        End Sub

        Public Sub Sort(order As SortFlags, col As Column)
            Sort(order, col.Index, col.Index)
        End Sub

        Public Sub Sort(order As SortFlags, range As CellRange)
            SortRows(order, range.TopRow, range.BottomRow, range.LeftCol, range.RightCol)
        End Sub

        ' Sorts the scrollable rows on columns col1..col2. Node rows stay where they are; the rows
        ' between them are sorted on their own.
        Public Sub Sort(order As SortFlags, col1 As Integer, col2 As Integer)
            SortRows(order, _rows.Fixed, _rows.Count - 1, col1, col2)
        End Sub

        Public Sub Sort(comparer As IComparer)
            Dim rows As List(Of RowCol) = _rows.Items.Skip(_rows.Fixed).ToList()
            rows.Sort(Function(a, b) comparer.Compare(a, b))
            _rows.Items.RemoveRange(_rows.Fixed, rows.Count)
            _rows.Items.AddRange(rows)
            _rows.Renumber()
            LayoutChanged()
        End Sub

        Private Sub SortRows(order As SortFlags, top As Integer, bottom As Integer, col1 As Integer, col2 As Integer)
            If col1 < 0 OrElse col2 < 0 Then Return
            FinishEditing(False)
            Dim cols As New List(Of Integer)
            For c As Integer = Math.Min(col1, col2) To Math.Min(Math.Max(col1, col2), _cols.Count - 1)
                cols.Add(c)
            Next
            Dim cmp As Comparison(Of Row) =
                Function(a, b)
                    For Each c As Integer In cols
                        Dim o As SortFlags = order
                        If (order And SortFlags.UseColSort) <> 0 Then o = _cols(c).Sort
                        If (o And (SortFlags.Ascending Or SortFlags.Descending)) = 0 Then Continue For
                        Dim res As Integer = CompareCells(a, b, c, o)
                        If res <> 0 Then Return If((o And SortFlags.Descending) <> 0, -res, res)
                    Next
                    Return 0
                End Function
            Dim i As Integer = Math.Max(top, _rows.Fixed)
            Do While i <= bottom AndAlso i < _rows.Count
                If _rows(i)._isNode Then i += 1 : Continue Do
                Dim j As Integer = i
                Do While j + 1 <= bottom AndAlso j + 1 < _rows.Count AndAlso Not _rows(j + 1)._isNode
                    j += 1
                Loop
                Dim block As List(Of Row) = _rows.Items.GetRange(i, j - i + 1).Cast(Of Row)().ToList()
                Dim sorted As List(Of Row) = block.OrderBy(Function(x) x, Comparer(Of Row).Create(cmp)).ToList()
                For k As Integer = 0 To sorted.Count - 1
                    _rows.Items(i + k) = sorted(k)
                Next
                i = j + 1
            Loop
            _rows.Renumber()
            LayoutChanged()
        End Sub

        Private Function CompareCells(a As Row, b As Row, col As Integer, flags As SortFlags) As Integer
            Dim va As Object, vb As Object
            If (flags And SortFlags.AsDisplayed) <> 0 Then
                va = GetDataDisplay(a.Index, col) : vb = GetDataDisplay(b.Index, col)
            Else
                va = GetData(a.Index, col) : vb = GetData(b.Index, col)
            End If
            Dim na As Boolean = va Is Nothing OrElse TypeOf va Is DBNull OrElse (TypeOf va Is String AndAlso CStr(va) = "")
            Dim nb As Boolean = vb Is Nothing OrElse TypeOf vb Is DBNull OrElse (TypeOf vb Is String AndAlso CStr(vb) = "")
            If na OrElse nb Then Return If(na = nb, 0, If(na, -1, 1))
            If TypeOf va Is Date AndAlso TypeOf vb Is Date Then Return Date.Compare(CDate(va), CDate(vb))
            Dim da As Double, db As Double
            If Not TypeOf va Is String AndAlso Not TypeOf vb Is String AndAlso
               Double.TryParse(va.ToString(), da) AndAlso Double.TryParse(vb.ToString(), db) Then Return da.CompareTo(db)
            If TypeOf va Is IComparable AndAlso va.GetType() Is vb.GetType() AndAlso Not TypeOf va Is String Then
                Return DirectCast(va, IComparable).CompareTo(vb)
            End If
            Dim opts As CompareOptions = If((flags And SortFlags.IgnoreCase) <> 0, CompareOptions.IgnoreCase, CompareOptions.None)
            Return String.Compare(va.ToString(), vb.ToString(), CultureInfo.CurrentCulture, opts)
        End Function

        ' Sort started from a column header click.
        Friend Sub SortFromHeader(col As Integer)
            Dim c As Column = _cols(col)
            Dim order As SortFlags = If((c.Sort And SortFlags.Ascending) <> 0, SortFlags.Descending, SortFlags.Ascending)
            Dim e As New SortColEventArgs(col, order)
            RaiseEvent BeforeSort(Me, e)
            If e.Cancel Then Return
            If Not e.Handled Then
                For Each other As Column In _cols.Items
                    other.Sort = SortFlags.None
                Next
                c.Sort = e.Order
                Sort(e.Order, col)
            End If
            RaiseEvent AfterSort(Me, New SortColEventArgs(col, e.Order))
        End Sub

        ' --- sizing ---

        Friend Function MeasureCell(g As Graphics, row As Integer, col As Integer, maxWidth As Integer) As Size
            Dim st As CellStyle = DisplayStyle(row, col, False)
            Dim text As String = GetDataDisplay(row, col)
            Dim flags As TextFormatFlags = TextFormatFlags.NoPrefix
            Dim sz As Size
            If st.WordWrap AndAlso maxWidth > 0 Then
                sz = TextRenderer.MeasureText(g, If(text = "", " ", text), st.Font, New Size(maxWidth, Integer.MaxValue), flags Or TextFormatFlags.WordBreak)
            Else
                sz = TextRenderer.MeasureText(g, If(text = "", " ", text), st.Font, New Size(Integer.MaxValue, Integer.MaxValue), flags)
                If text = "" Then sz.Width = 0
            End If
            Dim m As Margins = st.Margins
            Dim extra As Integer = m.Left + m.Right + 2
            If GetCellImage(row, col) IsNot Nothing Then extra += GetCellImage(row, col).Width + 2
            If GetCellCheck(row, col) <> CheckEnum.None Then extra += 16
            If col = _tree.TreeColumn AndAlso row >= _rows.Fixed AndAlso HasNodes() Then extra += TreeIndent(row)
            Return New Size(sz.Width + extra, sz.Height + m.Top + m.Bottom + 2)
        End Function

        Public Sub AutoSizeCols()
            AutoSizeCols(0, _cols.Count - 1, 0)
        End Sub

        Public Sub AutoSizeCols(col1 As Integer, col2 As Integer, extraSpace As Integer)
            AutoSizeCols(0, col1, _rows.Count - 1, col2, extraSpace, AutoSizeFlags.None)
        End Sub

        ''' <summary>
        ''' flags is ignored in this stub, so hidden rows and hidden columns are always skipped and
        ''' SameSize never gives the columns one common width; C1FlexGrid uses IgnoreHidden,
        ''' IgnoreMerged and SameSize to decide these.
        ''' </summary>
        Public Sub AutoSizeCols(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer, extraSpace As Integer, flags As AutoSizeFlags)
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
                For c As Integer = Math.Max(0, col1) To Math.Min(col2, _cols.Count - 1)
                    If Not _cols(c)._visible Then Continue For
                    Dim w As Integer = 0
                    For r As Integer = Math.Max(0, row1) To Math.Min(row2, _rows.Count - 1)
                        Dim row As Row = _rows(r)
                        If Not row.Visible Then Continue For
                        If row._isNode AndAlso GetData(r, c) IsNot Nothing AndAlso AllowMerging = AllowMergingEnum.Nodes Then Continue For
                        w = Math.Max(w, MeasureCell(g, r, c, 0).Width)
                    Next
                    w += extraSpace
                    If _cols.MinSize > 0 Then w = Math.Max(w, _cols.MinSize)
                    If _cols.MaxSize > 0 Then w = Math.Min(w, _cols.MaxSize)
                    _cols(c)._size = Math.Max(w, 8)
                Next
            End Using
            LayoutChanged()
        End Sub

        Public Sub AutoSizeCol(col As Integer)
            AutoSizeCols(col, col, 0)
        End Sub

        Public Sub AutoSizeCol(col As Integer, extraSpace As Integer)
            AutoSizeCols(col, col, extraSpace)
        End Sub

        Public Sub AutoSizeRows()
            AutoSizeRows(0, 0, _rows.Count - 1, _cols.Count - 1, 0, AutoSizeFlags.None)
        End Sub

        Public Sub AutoSizeRow(row As Integer)
            AutoSizeRows(row, 0, row, _cols.Count - 1, 0, AutoSizeFlags.None)
        End Sub

        ''' <summary>
        ''' flags is ignored here as well, so hidden columns are always skipped and SameSize never
        ''' evens out the row heights, unlike C1FlexGrid, which honours the AutoSizeFlags it is
        ''' given.
        ''' </summary>
        Public Sub AutoSizeRows(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer, extraSpace As Integer, flags As AutoSizeFlags)
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
                For r As Integer = Math.Max(0, row1) To Math.Min(row2, _rows.Count - 1)
                    Dim h As Integer = 0
                    For c As Integer = Math.Max(0, col1) To Math.Min(col2, _cols.Count - 1)
                        If Not _cols(c)._visible Then Continue For
                        h = Math.Max(h, MeasureCell(g, r, c, _cols(c).WidthDisplay).Height)
                    Next
                    h += extraSpace
                    If _rows.MinSize > 0 Then h = Math.Max(h, _rows.MinSize)
                    If _rows.MaxSize > 0 Then h = Math.Min(h, _rows.MaxSize)
                    _rows(r)._size = Math.Max(h, _rows.DefaultSize)
                Next
            End Using
            LayoutChanged()
        End Sub

        ' "cols,fixedCols,...,Columns:n{Width:w;Name:"x";Caption:"y";Visible:False;}" as the designer writes it.
        Public Property ColumnInfo As String
            Get
                Dim sb As New System.Text.StringBuilder()
                sb.Append(_cols.Count).Append(","c).Append(_cols.Fixed).Append(",0,0,0,").Append(_rows.DefaultSize).Append(",Columns:")
                For Each c As Column In _cols.Items
                    Dim parts As New List(Of String)
                    If c.Width >= 0 Then parts.Add("Width:" & c.Width & ";")
                    If c.Name <> "" Then parts.Add("Name:""" & c.Name & """;")
                    If c.StoredCaption IsNot Nothing Then parts.Add("Caption:""" & c.StoredCaption & """;")
                    If Not c._visible Then parts.Add("Visible:False;")
                    If parts.Count > 0 Then sb.Append(c.Index).Append("{"c).Append(String.Concat(parts)).Append("}"c).Append(ControlChars.Tab)
                Next
                Return sb.ToString()
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then Return
                Dim head As String = value
                Dim colsPart As String = ""
                Dim p As Integer = value.IndexOf("Columns:", StringComparison.Ordinal)
                If p >= 0 Then head = value.Substring(0, p) : colsPart = value.Substring(p + 8)
                Dim nums() As String = head.Split(","c)
                Dim n As Integer
                If nums.Length >= 2 Then
                    If Integer.TryParse(nums(0), n) Then _cols.Count = n
                    If Integer.TryParse(nums(1), n) Then _cols.Fixed = n
                End If
                For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(colsPart, "(\d+)\{([^}]*)\}")
                    Dim idx As Integer = CInt(m.Groups(1).Value)
                    If idx >= _cols.Count Then Continue For
                    Dim c As Column = _cols(idx)
                    For Each kv As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(m.Groups(2).Value, "(\w+):(""[^""]*""|[^;]*);")
                        Dim v As String = kv.Groups(2).Value.Trim(""""c)
                        Select Case kv.Groups(1).Value
                            Case "Width" : If Integer.TryParse(v, n) Then c.Width = n
                            Case "Name" : c.Name = v
                            Case "Caption" : c.Caption = v
                            Case "Visible" : c.Visible = Not String.Equals(v, "False", StringComparison.OrdinalIgnoreCase)
                            Case "AllowEditing" : c.AllowEditing = Not String.Equals(v, "False", StringComparison.OrdinalIgnoreCase)
                        End Select
                    Next
                Next
            End Set
        End Property

        ' --- filters: the grid has no filter editor, so no column filter is ever defined; the definition
        ' stays as set and applying or clearing filters leaves every row as it is ---

        Public Property FilterDefinition As String = ""

        ''' <summary>
        ''' Only a repaint in this stub; in C1FlexGrid, ApplyFilters runs each column's filter and
        ''' hides the rows that fail it.
        ''' </summary>
        Public Sub ApplyFilters()
            Invalidate()
        End Sub

        ''' <summary>
        ''' Only the stored definition string is emptied here, while C1FlexGrid's ClearFilter
        ''' removes the column filters and shows again the rows they had hidden.
        ''' </summary>
        Public Sub ClearFilter()
            FilterDefinition = ""
            Invalidate()
        End Sub
    End Class

    <Flags()>
    Public Enum AutoSizeFlags
        None = 0
        IgnoreHidden = 1
        IgnoreMerged = 2
        SameSize = 4
    End Enum

    Public Class C1FlexGrid
        Inherits C1FlexGridBase
    End Class

End Namespace
