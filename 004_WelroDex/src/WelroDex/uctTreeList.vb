' Presents a tree of nodes with extra text columns inside a single ListView running in virtual
' mode. Nodes live in nested NodesCollection objects. Whenever the root collection reports a
' change, the control flattens every root node and the descendants of expanded nodes, in
' depth-first order, into a private visible-row list. That list's count becomes the ListView's
' virtual size. Rows are fetched on demand from that list and owner-drawn with a 16-pixel indent
' per level plus an expand glyph, and glyph clicks or double-clicks splice children into or out of
' the list. Column changes go through a collection that mirrors them into the ListView and raises
' events so every node's sub-items shift to stay aligned with the column numbers.
Namespace WelroDex

    ''' <summary>
    ''' User control wrapping lvwMain and imlMain. The visible-row list NodesList is the one source
    ''' that row retrieval, drawing and click handling all index by ListView item index.
    ''' </summary>
    Public Class uctTreeList

        ''' <summary>
        ''' Visible rows in display order. Each entry's position equals its ListView item index, so
        ''' RetrieveVirtualItem, DrawSubItem and the click handlers index it directly. It starts
        ''' with room for 64 rows.
        ''' </summary>
        Private ReadOnly NodesList As List(Of Node) = New List(Of Node)(64)
        ''' <summary>
        ''' Scratch rectangle reused during drawing, first as the 16x16 glyph box and then as the
        ''' text box. LinearGradientBrush reads whatever it holds last, so it must be set before
        ''' that call.
        ''' </summary>
        Private nhOffset As Rectangle
        Private ReadOnly ColourTop As Color = SystemColors.HotTrack
        Private ReadOnly ColourBottom As Color = SystemColors.ControlLight
        ''' <summary>
        ''' One Blend shared by every selection brush this control creates.
        ''' </summary>
        Private ReadOnly GradientBlend As System.Drawing.Drawing2D.Blend = New System.Drawing.Drawing2D.Blend
        ''' <summary>
        ''' Root collection at level 0. Only this collection's NodesChanged is handled, so the
        ''' visible list is rebuilt when roots are added, inserted, removed or cleared through it.
        ''' </summary>
        Private WithEvents mNodes As NodesCollection = New NodesCollection(0)
        Private WithEvents mListViewColumns As ListViewColumnCollection

        Public Sub New()

            InitializeComponent()

            Me.mListViewColumns = New ListViewColumnCollection(Me.lvwMain)

            ' DoubleBuffered is protected on Control, so it is reached through reflection with
            ' NonPublic binding. This turns on double buffering for the owner-drawn list to reduce
            ' flicker.
            GetType(Control).GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(Me.lvwMain, True, Nothing)

        End Sub

#Region "Node classes"

        ''' <summary>
        ''' Formatting and text for one extra column of a node. New instances use the system window
        ''' text and window colours.
        ''' </summary>
        Public Class NodeSubItem

            Public Sub New()

                Me.ForeColour = Color.FromKnownColor(KnownColor.WindowText)
                Me.BackColour = Color.FromKnownColor(KnownColor.Window)

            End Sub

            Property Bold As Boolean

            Property ForeColour As Color

            Property BackColour As Color

            Public Text As String

        End Class

        ''' <summary>
        ''' Tree node with per-column text and formatting. Column 0 is the node's own Text, Bold and
        ''' colours. Column k (k &gt;= 1) is stored at position k-1 of mSubItems, which grows on
        ''' demand when a setter touches a higher column.
        ''' </summary>
        Public Class Node : Inherits TreeNode

            Public Sub New()

                Me.ForeColour = Color.FromKnownColor(KnownColor.WindowText)
                Me.BackColour = Color.FromKnownColor(KnownColor.Window)
                Me.mSubItems = New List(Of NodeSubItem)

            End Sub

            ''' <summary>
            ''' Shadows the TreeNode property with a plain stored flag. The control reads it to
            ''' decide which children are visible, and the click handler toggles it.
            ''' </summary>
            <System.ComponentModel.Browsable(True)>
            Public Shadows Property IsExpanded As Boolean

            ''' <summary>
            ''' Created on first access, one level deeper than this node's rawLevel at that moment,
            ''' so nodes added through it are indented one step further.
            ''' </summary>
            Public Shadows ReadOnly Property Nodes As NodesCollection
                Get

                    If _Nodes Is Nothing Then

                        _Nodes = New NodesCollection(Me.rawLevel + 1)

                    End If

                    Return _Nodes

                End Get

            End Property

            ''' <summary>
            ''' Depth used as the ListView indent count, 0 for roots. Collections set it when nodes
            ''' are added, and SetRawLevel pushes it down the subtree.
            ''' </summary>
            Protected Friend Property rawLevel As Integer

            Public Property Bold As Boolean

            Public Property ForeColour As Color

            Public Property BackColour As Color

            Private _Nodes As NodesCollection

            Private mSubItems As List(Of NodeSubItem)

            ''' <summary>
            ''' Drops every extra column's text and formatting; column 0 is kept.
            ''' </summary>
            Public Sub ClearSubItems()

                Me.mSubItems = New List(Of NodeSubItem)

            End Sub

            ''' <summary>
            ''' Removes column Index by deleting list position Index-1, so later columns move down
            ''' by one. Index 0 and indexes beyond the stored count are ignored.
            ''' </summary>
            Public Sub RemoveSubItem(ByVal Index As Integer)

                If Index > 0 AndAlso Index <= Me.mSubItems.Count Then

                    Me.mSubItems.RemoveAt(Index - 1)

                End If

            End Sub

            ''' <summary>
            ''' Inserts a blank entry so that column Index and everything after it shift one column
            ''' right. It is ignored when Index is more than one past the stored count: with 2
            ''' stored entries, Index 3 appends and Index 4 does nothing.
            ''' </summary>
            Public Sub InsertSubItem(ByVal Index As Integer)

                If Index > Me.mSubItems.Count + 1 Then

                    Exit Sub

                End If

                Me.mSubItems.Insert(Index - 1, New NodeSubItem())

            End Sub

            ''' <summary>
            ''' Index 0 reads and writes Text. Reading a column with no stored entry returns an
            ''' empty string. Writing pads the list with default entries first: setting column 3 on
            ''' a node with 1 entry adds two entries and writes the third.
            ''' </summary>
            Default Public Property SubItems(ByVal Index As Integer) As String
                Get

                    If Index = 0 Then

                        Return Text

                    ElseIf Index <= Me.mSubItems.Count Then

                        Return Me.mSubItems(Index - 1).Text

                    Else

                        Return ""

                    End If

                End Get
                Set(ByVal value As String)

                    If Index = 0 Then

                        Me.Text = value

                    Else

                        While Index > Me.mSubItems.Count

                            Me.mSubItems.Add(New NodeSubItem())

                        End While

                        Me.mSubItems(Index - 1).Text = value

                    End If

                End Set

            End Property

            ''' <summary>
            ''' Same indexing as SubItems: column 0 maps to the node's own Bold, unset columns read
            ''' as False, and the setter pads missing entries.
            ''' </summary>
            Public Property SubItemBold(ByVal Index As Integer) As Boolean
                Get
                    If Index = 0 Then

                        Return Me.Bold

                    ElseIf Index > Me.mSubItems.Count Then

                        Return False

                    Else

                        Return Me.mSubItems(Index - 1).Bold

                    End If

                End Get
                Set(ByVal value As Boolean)

                    If Index = 0 Then

                        Me.Bold = value

                    Else

                        While Index > Me.mSubItems.Count

                            Me.mSubItems.Add(New NodeSubItem())

                        End While

                        Me.mSubItems(Index - 1).Bold = value

                    End If

                End Set

            End Property

            ''' <summary>
            ''' Unset columns read as the system window text colour, matching the NodeSubItem
            ''' default. The setter pads missing entries as SubItems does.
            ''' </summary>
            Public Property SubItemForeColour(ByVal Index As Integer) As Color
                Get
                    If Index = 0 Then

                        Return Me.ForeColour

                    ElseIf Index > Me.mSubItems.Count Then

                        Return Color.FromKnownColor(KnownColor.WindowText)

                    Else

                        Return Me.mSubItems(Index - 1).ForeColour

                    End If

                End Get
                Set(ByVal value As Color)

                    If Index = 0 Then

                        Me.ForeColour = value

                        Exit Property

                    End If

                    While Index > Me.mSubItems.Count

                        Me.mSubItems.Add(New NodeSubItem())

                    End While

                    Me.mSubItems(Index - 1).ForeColour = value

                End Set

            End Property

            ''' <summary>
            ''' Unset columns read as the system window colour, the NodeSubItem default. The setter
            ''' pads missing entries.
            ''' </summary>
            Public Property SubItemBackColour(ByVal Index As Integer) As Color
                Get
                    If Index = 0 Then

                        Return Me.BackColour

                    ElseIf Index > Me.mSubItems.Count Then

                        Return Color.FromKnownColor(KnownColor.Window)

                    Else

                        Return Me.mSubItems(Index - 1).BackColour

                    End If

                End Get
                Set(ByVal value As Color)

                    If Index = 0 Then

                        Me.BackColour = value

                    Else

                        While Index > Me.mSubItems.Count

                            Me.mSubItems.Add(New NodeSubItem())

                        End While

                        Me.mSubItems(Index - 1).BackColour = value

                    End If

                End Set

            End Property

            ''' <summary>
            ''' Writes the values to columns 1, 2, ... in order through the default indexer.
            ''' Existing entries past the supplied values are left as they are.
            ''' </summary>
            Public Sub SetSubItems(ByVal ParamArray SubItems() As String)

                For iLoop As Integer = 0 To SubItems.Count - 1

                    Me(iLoop + 1) = SubItems(iLoop)

                Next

            End Sub

        End Class

        ''' <summary>
        ''' Child list for one tree level. Members that take a Node relevel it to this collection's
        ''' depth, and every mutating member raises NodesChanged so the owning control can rebuild
        ''' its visible rows.
        ''' </summary>
        Public Class NodesCollection : Inherits System.Collections.ObjectModel.Collection(Of Node)

            Public Sub New(ByVal Level As Integer)

                Me.Level = Level

            End Sub

            ''' <summary>
            ''' Depth given to nodes placed in this collection.
            ''' </summary>
            Private Level As Integer

            Public Event NodesChanged As NodesChangedEventHandler
            Public Delegate Sub NodesChangedEventHandler()

            ''' <summary>
            ''' Relevels the whole incoming subtree before adding it, so a node moved from another
            ''' depth is indented correctly.
            ''' </summary>
            Public Overloads Sub Add(ByVal Item As Node)

                SetRawLevel(Item, Me.Level)

                MyBase.Add(Item)

                RaiseEvent NodesChanged()

            End Sub

            ''' <summary>
            ''' Copies every node of the other collection into this one, releveling each.
            ''' NodesChanged is raised once at the end rather than per node. The source collection
            ''' keeps its nodes.
            ''' </summary>
            Public Overloads Sub AddRange(ByVal NodesCollection As NodesCollection)

                Dim nExistingCount As Integer = NodesCollection.Count - 1
                Dim iIndex As Integer = 0

                While iIndex <= nExistingCount

                    SetRawLevel(NodesCollection(iIndex), Me.Level)

                    MyBase.Add(NodesCollection(iIndex))

                    iIndex += 1

                End While

                RaiseEvent NodesChanged()

            End Sub

            ''' <summary>
            ''' Depth-first: sets the node to Level and each child to Level + 1, recursing through
            ''' all descendants whether expanded or not. Reading Node.Nodes creates an empty child
            ''' collection for leaf nodes.
            ''' </summary>
            Private Sub SetRawLevel(ByRef Node As Node, ByVal Level As Integer)

                Node.rawLevel = Level

                Dim nChildCount As Integer = Node.Nodes.Count - 1
                Dim iIndex As Integer = 0

                While iIndex <= nChildCount

                    SetRawLevel(Node.Nodes(iIndex), Level + 1)

                    iIndex += 1

                End While

            End Sub

            ''' <summary>
            ''' Builds a fresh node at this level with Text as column 0 and the remaining values as
            ''' columns 1 onward. It appends the node and returns it for further formatting.
            ''' </summary>
            Public Overloads Function Add(ByVal Text As String, ByVal ParamArray SubItems As String()) As Node

                Dim tnNode As New Node()

                tnNode.rawLevel = Me.Level
                tnNode.Text = Text

                Dim nExistingCount As Integer = SubItems.Count - 1
                Dim iIndex As Integer = 0

                While iIndex <= nExistingCount

                    tnNode(iIndex + 1) = SubItems(iIndex)

                    iIndex += 1

                End While

                MyBase.Add(tnNode)

                RaiseEvent NodesChanged()

                Return tnNode

            End Function

            Public Overloads Sub Clear()

                MyBase.Clear()

                RaiseEvent NodesChanged()

            End Sub

            ''' <summary>
            ''' Declared as a new public member rather than an override, so Clear does not route
            ''' through it; each one raises NodesChanged on its own.
            ''' </summary>
            Public Overloads Sub ClearItems()

                MyBase.ClearItems()

                RaiseEvent NodesChanged()

            End Sub

            ''' <summary>
            ''' Returns the lazy LINQ concatenation of this collection with second and raises
            ''' NodesChanged. The collection's own contents are not altered.
            ''' </summary>
            Public Overloads Function Concat(ByVal second As System.Collections.Generic.IEnumerable(Of Node)) As System.Collections.Generic.IEnumerable(Of Node)

                Dim ieResult As System.Collections.Generic.IEnumerable(Of Node) = Enumerable.Concat(Of Node)(Me, second)

                RaiseEvent NodesChanged()

                Return ieResult

            End Function

            ''' <summary>
            ''' Relevels the subtree before inserting at Index; later nodes shift down one position.
            ''' </summary>
            Public Overloads Sub Insert(ByVal Index As Integer, ByVal Item As Node)

                SetRawLevel(Item, Me.Level)

                MyBase.Insert(Index, Item)

                RaiseEvent NodesChanged()

            End Sub

            ''' <summary>
            ''' Same as Insert but calls the protected base InsertItem hook directly. Because it is
            ''' a new member rather than an override, base Add does not call it.
            ''' </summary>
            Public Overloads Sub InsertItem(ByVal Index As Integer, ByVal Item As Node)

                SetRawLevel(Item, Me.Level)

                MyBase.InsertItem(Index, Item)

                RaiseEvent NodesChanged()

            End Sub

            ''' <summary>
            ''' Text-and-values form of Insert: builds the node at this level, fills columns 1
            ''' onward, inserts it at Index and returns it.
            ''' </summary>
            Public Overloads Function Insert(ByVal Index As Integer, ByVal Text As String, ByVal ParamArray SubItems As String()) As Node

                Dim tnNode As New Node()

                tnNode.rawLevel = Me.Level
                tnNode.Text = Text

                Dim iSubItemsCount As Integer = SubItems.Count - 1

                For iIndex As Integer = 0 To iSubItemsCount

                    tnNode(iIndex + 1) = SubItems(iIndex)

                Next

                MyBase.Insert(Index, tnNode)

                RaiseEvent NodesChanged()

                Return tnNode

            End Function

            ''' <summary>
            ''' Removes the node by reference; the removed node keeps its rawLevel.
            ''' </summary>
            Public Overloads Sub Remove(ByVal Item As Node)

                MyBase.Remove(Item)

                RaiseEvent NodesChanged()

            End Sub

            Public Overloads Sub RemoveAt(ByVal Index As Integer)

                MyBase.RemoveAt(Index)

                RaiseEvent NodesChanged()

            End Sub

            Public Overloads Sub RemoveItem(ByVal Index As Integer)

                MyBase.RemoveItem(Index)

                RaiseEvent NodesChanged()

            End Sub

        End Class

#End Region

#Region "Column classes"

        ''' <summary>
        ''' Column list kept in step with lvwOwner.Columns: each method changes this collection and
        ''' the ListView's column list at the same index, so positions line up when changes go
        ''' through here. Insert and remove raise events the control uses to shift node sub-items.
        ''' Add raises none, since appended columns read as empty until a node sets them.
        ''' </summary>
        Public Class ListViewColumnCollection : Inherits System.Collections.ObjectModel.Collection(Of ListViewColumn)

            Private lvwOwner As System.Windows.Forms.ListView

            Public Sub New(ByVal ListView As System.Windows.Forms.ListView)

                Me.lvwOwner = ListView

            End Sub

            Public Event ColumnRemoved As ColumnRemovedEventHandler
            Public Delegate Sub ColumnRemovedEventHandler(ByVal ColumnIndex As Integer)
            Public Event ColumnInserted As ColumnInsertedEventHandler
            Public Delegate Sub ColumnInsertedEventHandler(ByVal ColumnIndex As Integer)
            Public Event ColumnsCleared As ColumnsClearedEventHandler
            Public Delegate Sub ColumnsClearedEventHandler()

            Public Overloads Sub Add(ByVal Text As String)

                MyBase.Add(New ListViewColumn(Text))

                Me.lvwOwner.Columns.Add(Text)

            End Sub

            Public Overloads Sub Add(ByVal Value As ListViewColumn)

                MyBase.Add(Value)

                Me.lvwOwner.Columns.Add(Value)

            End Sub

            ''' <summary>
            ''' Keeps the header itself when it is already a ListViewColumn; otherwise it stores a
            ''' new ListViewColumn copying Text and Width. The ListView always receives the header
            ''' passed in.
            ''' </summary>
            Public Overloads Sub Add(ByVal Value As System.Windows.Forms.ColumnHeader)

                MyBase.Add(If(TryCast(Value, ListViewColumn), New ListViewColumn(Value.Text, Value.Width)))

                Me.lvwOwner.Columns.Add(Value)

            End Sub

            Public Overloads Sub Add(ByVal Text As String, ByVal Width As Integer)

                MyBase.Add(New ListViewColumn(Text, Width))

                Me.lvwOwner.Columns.Add(Text, Width)

            End Sub

            Public Overloads Sub Add(ByVal Text As String, ByVal Width As Integer, ByVal TextAlign As System.Windows.Forms.HorizontalAlignment)

                MyBase.Add(New ListViewColumn(Text, Width, TextAlign))

                Me.lvwOwner.Columns.Add(Text, Width, TextAlign)

            End Sub

            ''' <summary>
            ''' Raises ColumnsCleared so the control also wipes every node's extra-column data.
            ''' </summary>
            Public Overloads Sub Clear()

                MyBase.Clear()

                Me.lvwOwner.Columns.Clear()

                RaiseEvent ColumnsCleared()

            End Sub

            ''' <summary>
            ''' ColumnInserted carries the column index, which Node.InsertSubItem treats as the
            ''' column number, so existing values at that column and after move one column right.
            ''' </summary>
            Public Overloads Sub Insert(ByVal Index As Integer, ByVal Text As String)

                MyBase.Insert(Index, New ListViewColumn(Text))

                Me.lvwOwner.Columns.Insert(Index, Text)

                RaiseEvent ColumnInserted(Index)

            End Sub

            Public Overloads Sub Insert(ByVal Index As Integer, ByVal Value As System.Windows.Forms.ColumnHeader)

                MyBase.Insert(Index, If(TryCast(Value, ListViewColumn), New ListViewColumn(Value.Text, Value.Width)))

                Me.lvwOwner.Columns.Insert(Index, Value)

                RaiseEvent ColumnInserted(Index)

            End Sub

            Public Overloads Sub Insert(ByVal Index As Integer, ByVal Value As ListViewColumn)

                MyBase.Insert(Index, Value)

                Me.lvwOwner.Columns.Insert(Index, Value)

                RaiseEvent ColumnInserted(Index)

            End Sub

            Public Overloads Sub Insert(ByVal Index As Integer, ByVal Text As String, ByVal Width As Integer)

                MyBase.Insert(Index, New ListViewColumn(Text, Width))

                Me.lvwOwner.Columns.Insert(Index, Text, Width)

                RaiseEvent ColumnInserted(Index)

            End Sub

            Public Overloads Sub Insert(ByVal Index As Integer, ByVal Text As String, ByVal Width As Integer, ByVal TextAlign As System.Windows.Forms.HorizontalAlignment)

                MyBase.Insert(Index, New ListViewColumn(Text, Width, TextAlign))

                Me.lvwOwner.Columns.Insert(Index, Text, Width, TextAlign)

                RaiseEvent ColumnInserted(Index)

            End Sub

            ''' <summary>
            ''' Finds the header's position in the ListView's columns, which matches this
            ''' collection's position. It removes the entry here and the header there, then reports
            ''' the index. When the header is not found, nothing is removed here and -1 is reported,
            ''' which RemoveSubItem ignores.
            ''' </summary>
            Public Overloads Sub Remove(ByVal Column As System.Windows.Forms.ColumnHeader)

                Dim iIndex As Integer = Me.lvwOwner.Columns.IndexOf(Column)

                If iIndex >= 0 Then MyBase.RemoveAt(iIndex)

                Me.lvwOwner.Columns.Remove(Column)

                RaiseEvent ColumnRemoved(iIndex)

            End Sub

            ''' <summary>
            ''' The index is read before removal, since the column can no longer be found
            ''' afterwards. It is the column number reported to the control.
            ''' </summary>
            Public Overloads Sub Remove(ByVal Column As ListViewColumn)

                Dim iIndex As Integer = Me.IndexOf(Column)

                MyBase.Remove(Column)

                Me.lvwOwner.Columns.Remove(Column)

                RaiseEvent ColumnRemoved(iIndex)

            End Sub

            Public Overloads Sub RemoveAt(ByVal Index As Integer)

                MyBase.RemoveAt(Index)

                Me.lvwOwner.Columns.RemoveAt(Index)

                RaiseEvent ColumnRemoved(Index)

            End Sub

        End Class

        Partial Public Class ListViewColumn : Inherits System.Windows.Forms.ColumnHeader

            Public Sub New()

            End Sub

            Public Sub New(ByVal Text As String)

                Me.Text = Text

            End Sub

            Public Sub New(ByVal Text As String, ByVal Width As Integer)

                Me.Text = Text
                Me.Width = Width

            End Sub

            ''' <summary>
            ''' Chains to the text-and-width constructor, then sets alignment.
            ''' </summary>
            Public Sub New(ByVal Text As String, ByVal Width As Integer, ByVal TextAlign As System.Windows.Forms.HorizontalAlignment)

                Me.New(Text, Width)
                Me.TextAlign = TextAlign

            End Sub

        End Class

#End Region

#Region "Properties"

        ''' <summary>
        ''' Content serialization makes the designer write out the collection's items rather than
        ''' try to replace the read-only property.
        ''' </summary>
        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property Nodes As NodesCollection
            Get
                Return Me.mNodes
            End Get
        End Property

        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property Columns As ListViewColumnCollection
            Get
                Return Me.mListViewColumns
            End Get
        End Property

        ''' <summary>
        ''' Passes straight through to the inner ListView.
        ''' </summary>
        <System.ComponentModel.Browsable(True)> _
        Public Property GridLines As Boolean
            Get
                Return Me.lvwMain.GridLines
            End Get
            Set(ByVal value As Boolean)
                Me.lvwMain.GridLines = value
            End Set
        End Property

#End Region

#Region "Control"

        ''' <summary>
        ''' Suspends the control and the inner ListView together. ResumeLayout resumes them in
        ''' reverse order so the calls nest.
        ''' </summary>
        Public Overloads Sub SuspendLayout()

            MyBase.SuspendLayout()

            Me.lvwMain.SuspendLayout()

        End Sub

        Public Overloads Sub ResumeLayout()

            Me.lvwMain.ResumeLayout()

            MyBase.ResumeLayout()

        End Sub

        ''' <summary>
        ''' Repaints the list when a property value changes.
        ''' </summary>
        Private Sub Properties_PropertyValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)

            Me.lvwMain.Invalidate()

        End Sub

        ''' <summary>
        ''' Leaves column headers to the system renderer, while rows are drawn by DrawSubItem.
        ''' </summary>
        Private Sub lvwMain_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles lvwMain.DrawColumnHeader

            e.DrawDefault = True

        End Sub

        ''' <summary>
        ''' Paints one cell from the node at NodesList(ItemIndex) rather than from the ListViewItem,
        ''' so colours and bold come from the Node. Column 0 draws the background, a 16x16 glyph at
        ''' the indent and the node text to its right. Other columns draw the sub-item text across
        ''' the full cell.
        ''' </summary>
        Private Sub lvwMain_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles lvwMain.DrawSubItem

            Dim iIndent As Integer
            Dim iTextLeft As Integer
            Dim renDrawBounds As Rectangle
            Dim tfAlignment As TextFormatFlags
            Dim tfTextFormat As TextFormatFlags
            Dim renVerticalBounds As Rectangle
            Dim fnFont As Font
            Dim colForeColour As Color
            Dim colBackColour As Color
            Dim lgbBackground As System.Drawing.Drawing2D.LinearGradientBrush
            Dim fnSelectedFont As Font
            Dim colSelectedForeColour As Color
            Dim colSelectedBackColour As Color
            Dim lgbSelectedBackground As System.Drawing.Drawing2D.LinearGradientBrush

            With e

                ' IndentCount is the node's rawLevel, so each level pushes the glyph 16 pixels
                ' right. For example, level 2 with cell X of 0 puts the glyph at 32 and the text
                ' at 48.
                iIndent = CType(.Item, ListViewItem).IndentCount * 16

                renVerticalBounds = .Bounds
                iTextLeft = renVerticalBounds.X + iIndent + 16

                renDrawBounds = .Bounds

                ' Maps the column's alignment to TextRenderer flags so drawn text follows the
                ' column setting.
                Select Case Me.lvwMain.Columns(.ColumnIndex).TextAlign

                    Case HorizontalAlignment.Left

                        tfAlignment = TextFormatFlags.Default

                    Case HorizontalAlignment.Right

                        tfAlignment = TextFormatFlags.Right

                    Case HorizontalAlignment.Center

                        tfAlignment = TextFormatFlags.HorizontalCenter

                End Select

                ' Single line, with an ellipsis when the text is too wide for the cell.
                tfTextFormat = TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine Or TextFormatFlags.WordEllipsis Or tfAlignment

                If .ColumnIndex = 0 Then

                    ' A bold copy of the item font is created only when needed and disposed at the
                    ' end of this branch.
                    If Me.NodesList(.ItemIndex).Bold Then

                        fnFont = New Font(CType(.Item, ListViewItem).Font, FontStyle.Bold)

                    Else

                        fnFont = CType(.Item, ListViewItem).Font

                    End If

                    colForeColour = Me.NodesList(.ItemIndex).ForeColour
                    colBackColour = Me.NodesList(.ItemIndex).BackColour

                    ' The fill is shrunk by one pixel at the top and right, leaving that edge of
                    ' the cell unpainted.
                    renDrawBounds = .Bounds
                    renDrawBounds.Y = renDrawBounds.Y + 1
                    renDrawBounds.Height = renDrawBounds.Height - 1
                    renDrawBounds.Width = renDrawBounds.Width - 1

                    Using sbBackground As New SolidBrush(colBackColour)
                        .Graphics.FillRectangle(sbBackground, renDrawBounds)
                    End Using

                    ' nhOffset first holds the 16x16 glyph box at the indent.
                    Me.nhOffset.Height = 16
                    Me.nhOffset.Width = 16
                    Me.nhOffset.X = .Bounds.X + iIndent
                    Me.nhOffset.Y = .Bounds.Y

                    ' Glyph choice is image 1 when the item is checked, image 2 for a non-zero
                    ' StateImageIndex, and image 0 otherwise. RetrieveVirtualItem sets 0 for a
                    ' collapsed parent and 1 for an expanded node. Leaves keep the ListViewItem
                    ' default of -1, which also selects image 2.
                    If CType(.Item, ListViewItem).Checked Then

                        .Graphics.DrawImage(Me.imlMain.Images(1), Me.nhOffset)

                    ElseIf CType(.Item, ListViewItem).StateImageIndex <> 0 Then

                        .Graphics.DrawImage(Me.imlMain.Images(2), Me.nhOffset)

                    Else

                        .Graphics.DrawImage(Me.imlMain.Images(0), Me.nhOffset)

                    End If

                    ' nhOffset is then reused as the text box from iTextLeft to the cell's right
                    ' edge. Its width is held at 1 or more because a narrow column can leave no
                    ' room, and the gradient brush built from this rectangle needs a non-zero
                    ' size.
                    Me.nhOffset.Height = .Bounds.Height
                    Me.nhOffset.Width = Math.Max(.Bounds.Right - iTextLeft, 1)
                    Me.nhOffset.X = iTextLeft
                    Me.nhOffset.Y = .Bounds.Y

                    ' Selected rows get the gradient behind the text only, leaving the glyph on
                    ' the plain background. Their text is drawn in the highlight text colour
                    ' instead of the node's colour.
                    If (.ItemState And ListViewItemStates.Selected) <> 0 Then

                        lgbBackground = Me.LinearGradientBrush()

                        .Graphics.FillRectangle(lgbBackground, Me.nhOffset)

                        lgbBackground.Dispose()

                        TextRenderer.DrawText(.Graphics, Me.NodesList(.ItemIndex).Text, fnFont, Me.nhOffset, SystemColors.HighlightText, tfTextFormat)

                    Else

                        TextRenderer.DrawText(.Graphics, Me.NodesList(.ItemIndex).Text, fnFont, Me.nhOffset, colForeColour, tfTextFormat)

                    End If

                    ' Disposes the font only when it is the bold copy made above; the item's own
                    ' font is not owned here.
                    If fnFont IsNot CType(.Item, ListViewItem).Font Then fnFont.Dispose()

                Else

                    ' Sub-item formatting is looked up by column index, which Node maps to its
                    ' stored entries; unset columns fall back to the defaults.
                    If Me.NodesList(.ItemIndex).SubItemBold(.ColumnIndex) Then

                        fnSelectedFont = New Font(.Item.Font, FontStyle.Bold)

                    Else

                        fnSelectedFont = .Item.Font

                    End If

                    colSelectedForeColour = Me.NodesList(.ItemIndex).SubItemForeColour(.ColumnIndex)
                    colSelectedBackColour = Me.NodesList(.ItemIndex).SubItemBackColour(.ColumnIndex)

                    ' renDrawBounds still holds the full cell from above; this applies the same
                    ' one-pixel inset as column 0.
                    renDrawBounds.Y = renDrawBounds.Y + 1
                    renDrawBounds.Height = renDrawBounds.Height - 1
                    renDrawBounds.Width = renDrawBounds.Width - 1

                    Using sbSelectedBackground As New SolidBrush(colSelectedBackColour)
                        .Graphics.FillRectangle(sbSelectedBackground, renDrawBounds)
                    End Using

                    If (.ItemState And ListViewItemStates.Selected) <> 0 Then

                        ' The brush is built from nhOffset as last set by a column-0 draw, while
                        ' the fill covers this cell's full bounds.
                        lgbSelectedBackground = Me.LinearGradientBrush()

                        .Graphics.FillRectangle(lgbSelectedBackground, .Bounds)

                        lgbSelectedBackground.Dispose()

                        TextRenderer.DrawText(.Graphics, Me.NodesList(.ItemIndex)(.ColumnIndex), fnSelectedFont, .Bounds, SystemColors.HighlightText, tfTextFormat)

                    Else

                        TextRenderer.DrawText(.Graphics, Me.NodesList(.ItemIndex)(.ColumnIndex), fnSelectedFont, .Bounds, colSelectedForeColour, tfTextFormat)

                    End If

                    If fnSelectedFont IsNot .Item.Font Then fnSelectedFont.Dispose()

                End If

            End With

        End Sub

        ''' <summary>
        ''' Vertical gradient (90 degrees) from ColourTop at the top of nhOffset to ColourBottom at
        ''' its bottom, using the shared blend. The caller owns the returned brush and disposes it.
        ''' </summary>
        Private Function LinearGradientBrush() As System.Drawing.Drawing2D.LinearGradientBrush

            Dim lgbBrush As System.Drawing.Drawing2D.LinearGradientBrush

            lgbBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.nhOffset, Me.ColourTop, Me.ColourBottom, 90)
            lgbBrush.Blend = Me.GradientBlend

            Return lgbBrush

        End Function

#End Region

#Region "Mouse events"

        ''' <summary>
        ''' Single and double clicks share one handler; MouseEventArgs.Clicks tells them apart.
        ''' </summary>
        Private Sub lvwMain_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwMain.MouseClick

            Me.uctTreeList_Click(sender, e)

        End Sub

        Private Sub lvwMain_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwMain.MouseDoubleClick

            Me.uctTreeList_Click(sender, e)

        End Sub

        ''' <summary>
        ''' Toggles a node's expansion when the left button hits its 16-pixel glyph, or on a
        ''' double-click anywhere in the row. Clicks on nodes without children do nothing beyond a
        ''' redraw.
        ''' </summary>
        Private Sub uctTreeList_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

            Dim iIndent As Integer
            Dim iIndentEnd As Integer
            Dim lviItem As ListViewItem
            Dim lviOwner As System.Windows.Forms.ListView
            Dim nvnNode As Node

            If e.Button <> MouseButtons.Left Then
                Exit Sub
            End If

            lviOwner = CType(sender, System.Windows.Forms.ListView)
            lviItem = lviOwner.GetItemAt(e.X, e.Y)

            If lviItem Is Nothing Then
                Exit Sub
            End If

            ' Redraws the clicked row before any toggle, so it is repainted even when the click
            ' exits early.
            lviOwner.RedrawItems(lviItem.Index, lviItem.Index, True)

            nvnNode = Me.NodesList(lviItem.Index)

            ' Glyph span in X: a level-1 node covers 16 to 32.
            iIndent = lviItem.IndentCount * 16
            iIndentEnd = iIndent + 16

            ' Outside the glyph, only a double-click (Clicks of 2) gets through.
            If e.X < iIndent Or e.X > iIndentEnd Then

                If e.Clicks <= 1 Then
                    Exit Sub
                End If

            End If

            If nvnNode.Nodes.Count = 0 Then
                Exit Sub
            End If

            ' The stored flag is flipped first, then the visible rows are updated to match the new
            ' state.
            nvnNode.IsExpanded = Not nvnNode.IsExpanded

            lviItem.Checked = Not lviItem.Checked

            Me.ToggleCheckbox(lviItem.Index, nvnNode.IsExpanded)

        End Sub

        ''' <summary>
        ''' Splices the node's visible descendants into or out of NodesList just after its position.
        ''' It then resizes the virtual list so the ListView asks for the changed rows.
        ''' </summary>
        Private Sub ToggleCheckbox(ByVal Index As Integer, ByVal Expanded As Boolean)

            Dim nvnNode As Node
            Dim iRemoveCount As Integer

            nvnNode = Me.NodesList(Index)

            Index = Index + 1

            If Expanded Then

                ' Index is passed by reference and advances with each insert. A node at 2 with
                ' child A (expanded, children A1 and A2) and child B yields A at 3, A1 at 4, A2 at
                ' 5 and B at 6.
                Me.RecursivelyInsertVirtualItemsInVirtualNodes(Index, nvnNode)

            Else

                ' Counts the run of deeper rows after the node, which is exactly its visible
                ' descendants, and removes them in one call.
                iRemoveCount = Me.iGetCorrectInsertionIndex(Index - 1)

                Me.NodesList.RemoveRange(Index, iRemoveCount)

            End If

            Me.lvwMain.VirtualListSize = Me.NodesList.Count

        End Sub

        ''' <summary>
        ''' Depth-first insertion of a node's children, recursing only into children already marked
        ''' expanded so their remembered state is restored.
        ''' </summary>
        Private Sub RecursivelyInsertVirtualItemsInVirtualNodes(ByRef Index As Integer, ByVal Node As Node)

            For Each nvnCurrent As Node In Node.Nodes

                Me.NodesList.Insert(Index, nvnCurrent)

                Index += 1

                If nvnCurrent.IsExpanded Then
                    Me.RecursivelyInsertVirtualItemsInVirtualNodes(Index, nvnCurrent)
                End If

            Next

        End Sub

        ''' <summary>
        ''' Counts consecutive rows after Index whose rawLevel is greater than the row at Index. It
        ''' stops at the first row at the same or a shallower level, or at the end of the list. For
        ''' levels 0 | 1 2 1 | 0 starting at Index, the result is 3.
        ''' </summary>
        Private Function iGetCorrectInsertionIndex(ByVal Index As Integer) As Integer

            Dim iRemoveCount As Integer = 0

            Dim iCurrentLevel As Integer = Me.NodesList(Index).rawLevel

            Dim iPotentialMatch As Integer = Index + 1

            While iPotentialMatch < Me.NodesList.Count

                If Me.NodesList(iPotentialMatch).rawLevel <= iCurrentLevel Then
                    Exit While
                End If

                iPotentialMatch += 1

                iRemoveCount += 1

            End While

            Return iRemoveCount

        End Function

        ''' <summary>
        ''' Builds the ListViewItem for a row on demand from NodesList. Nothing is cached here, so
        ''' each request reflects the node's current data.
        ''' </summary>
        Private Sub lvwMain_RetrieveVirtualItem(ByVal sender As Object, ByVal e As System.Windows.Forms.RetrieveVirtualItemEventArgs) Handles lvwMain.RetrieveVirtualItem

            Dim iOffset As Integer
            Dim iLast As Integer
            Dim lviItem As ListViewItem
            Dim nvnNode As Node

            lviItem = New ListViewItem

            nvnNode = Me.NodesList(e.ItemIndex)

            lviItem.Text = nvnNode.Text

            ' Adds one entry per column, taken from node columns 1 through the column count. The
            ' ListViewItem already has its Text entry, and columns with no value come back as
            ' empty strings.
            iLast = Me.lvwMain.Columns.Count - 1

            iOffset = 0

            While iOffset <= iLast

                lviItem.SubItems.Add(nvnNode.SubItems(iOffset + 1))

                iOffset = iOffset + 1

            End While

            ' The indent count carries the depth that drawing and click hit-testing multiply by
            ' 16.
            lviItem.IndentCount = nvnNode.rawLevel

            ' The state image index marks expanded nodes with 1 and collapsed parents with 0;
            ' DrawSubItem reads it to pick the glyph.
            If nvnNode.IsExpanded Then
                lviItem.StateImageIndex = 1
            ElseIf nvnNode.Nodes.Count > 0 Then
                lviItem.StateImageIndex = 0
            End If

            nvnNode = Nothing

            e.Item = lviItem

        End Sub

#End Region

#Region "Node/column methods"

        ''' <summary>
        ''' Applies colours to one column on every node in the tree, collapsed or not; column 0
        ''' changes the nodes' own colours. Setting a column a node has not stored yet pads its
        ''' sub-item list.
        ''' </summary>
        Public Sub SetNodeSubItemsColours(ByVal ColumnIndex As Integer, ByVal ForeColour As Color, ByVal BackColour As Color)

            Me.RecursivelySetNodeSubItemsColours(Me.Nodes, ColumnIndex, ForeColour, BackColour)

        End Sub

        Private Sub RecursivelySetNodeSubItemsColours(ByVal Nodes As NodesCollection, ByVal ColumnIndex As Integer, ByVal ForeColour As Color, ByVal BackColour As Color)

            For iIndex As Integer = 0 To Nodes.Count - 1

                Nodes(iIndex).SubItemForeColour(ColumnIndex) = ForeColour
                Nodes(iIndex).SubItemBackColour(ColumnIndex) = BackColour

                Me.RecursivelySetNodeSubItemsColours(Nodes(iIndex).Nodes, ColumnIndex, ForeColour, BackColour)

            Next

        End Sub

        ''' <summary>
        ''' Bold counterpart of SetNodeSubItemsColours, reaching the whole tree in the same way.
        ''' </summary>
        Public Sub SetNodeSubItemsBold(ByVal ColumnIndex As Integer, ByVal Bold As Boolean)

            Me.RecursivelySetNodeSubItemsBold(Me.Nodes, ColumnIndex, Bold)

        End Sub

        Private Sub RecursivelySetNodeSubItemsBold(ByVal Nodes As NodesCollection, ByVal ColumnIndex As Integer, ByVal Bold As Boolean)

            For iIndex As Integer = 0 To Nodes.Count - 1

                Nodes(iIndex).SubItemBold(ColumnIndex) = Bold

                Me.RecursivelySetNodeSubItemsBold(Nodes(iIndex).Nodes, ColumnIndex, Bold)

            Next

        End Sub

        ''' <summary>
        ''' Appends each node in order and descends only into expanded nodes, producing the
        ''' depth-first visible order that NodesList must hold.
        ''' </summary>
        Private Sub RebuildDictionaries(ByVal Nodes As NodesCollection)

            For Each nvnNode As Node In Nodes

                Me.NodesList.Add(nvnNode)

                If nvnNode.IsExpanded Then
                    Me.RebuildDictionaries(nvnNode.Nodes)
                End If

            Next

        End Sub

        ''' <summary>
        ''' Full rebuild: the list is cleared and refilled from the roots, the virtual size updated,
        ''' virtual mode turned on and the list repainted.
        ''' </summary>
        Private Sub NodesCollection_NodesChanged() Handles mNodes.NodesChanged

            Me.NodesList.Clear()

            Me.RebuildDictionaries(Me.mNodes)

            Me.lvwMain.VirtualListSize = Me.NodesList.Count

            Me.lvwMain.VirtualMode = True

            Me.lvwMain.Invalidate()

        End Sub

        ''' <summary>
        ''' Keeps node data aligned with columns: inserting column k moves each node's value at k to
        ''' k+1 across the whole tree.
        ''' </summary>
        Private Sub Columns_ColumnInserted(ByVal ColumnIndex As Integer) Handles mListViewColumns.ColumnInserted

            Me.InsertColumn(Me.mNodes, ColumnIndex)

        End Sub

        Private Sub InsertColumn(ByVal Nodes As NodesCollection, ByVal ColumnIndex As Integer)

            For iIndex As Integer = 0 To Nodes.Count - 1

                Nodes(iIndex).InsertSubItem(ColumnIndex)

                If Nodes(iIndex).Nodes.Count > 0 Then
                    Me.InsertColumn(Nodes(iIndex).Nodes, ColumnIndex)
                End If

            Next

        End Sub

        Private Sub Columns_ColumnRemoved(ByVal ColumnIndex As Integer) Handles mListViewColumns.ColumnRemoved

            Me.RemoveColumn(Me.mNodes, ColumnIndex)

        End Sub

        ''' <summary>
        ''' Removes column ColumnIndex from every node in the tree; later columns shift down one.
        ''' </summary>
        Private Sub RemoveColumn(ByVal Nodes As NodesCollection, ByVal ColumnIndex As Integer)

            For iIndex As Integer = 0 To Nodes.Count - 1

                Nodes(iIndex).RemoveSubItem(ColumnIndex)

                If Nodes(iIndex).Nodes.Count > 0 Then
                    Me.RemoveColumn(Nodes(iIndex).Nodes, ColumnIndex)
                End If

            Next

        End Sub

        ''' <summary>
        ''' When all columns are removed, every node in the tree loses its extra-column data. Text
        ''' and the node's own formatting stay.
        ''' </summary>
        Private Sub Columns_ColumnsCleared() Handles mListViewColumns.ColumnsCleared

            Me.RecursivelyClearSubItems(Me.mNodes)

        End Sub

        Private Sub RecursivelyClearSubItems(ByVal Nodes As NodesCollection)

            For iIndex As Integer = 0 To Nodes.Count - 1

                Nodes(iIndex).ClearSubItems()

                If Nodes(iIndex).Nodes.Count > 0 Then
                    Me.RecursivelyClearSubItems(Nodes(iIndex).Nodes)
                End If

            Next

        End Sub

#End Region

    End Class

End Namespace
