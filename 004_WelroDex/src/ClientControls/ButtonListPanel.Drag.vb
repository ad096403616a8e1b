' Tracks a left-button press on an item button and finishes the move on mouse-up over another item
' button. The item list, its data and colour lists move in step, and the selected index is shifted
' to stay on the same item before the buttons are redrawn and the move is reported. The handlers
' are hooked to each NewButton as it is added to the panel.
Imports WelroDex

Namespace ClientControls
Partial Friend Class ButtonListPanel

    ' Dragging an item button onto another moves that item there, like the roster's draggable
    ' tabs: the list, its data and roles move together, the selection follows its item, and
    ' ItemDragDropped reports the move.
    Private _allowDrag As Boolean = False
    ''' <summary>
    ''' Index of the item button pressed; -1 means no drag is pending.
    ''' </summary>
    Private _dragFromIndex As Integer = -1

    ''' <summary>DragIndex is where the item was; DropIndex is where it is now.</summary>
    Public Event ItemDragDropped(ByVal DragIndex As Integer, ByVal DropIndex As Integer)

    Public Property AllowDrag As Boolean
        Get
            Return _allowDrag
        End Get
        Set(value As Boolean)
            _allowDrag = value
            ' Turning dragging off drops a press already made, so its mouse-up cannot still move
            ' an item.
            If Not value Then _dragFromIndex = -1
        End Set
    End Property

    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        MyBase.OnControlAdded(e)
        ' OnControlAdded runs for each child added, so buttons created when the list is redrawn
        ' get the handlers too.
        If TypeOf e.Control Is NewButton Then
            AddHandler e.Control.MouseDown, AddressOf ItemButton_MouseDown
            AddHandler e.Control.MouseUp, AddressOf ItemButton_MouseUp
        End If
    End Sub

    Private Shared Function IsItemButton(ByVal button As NewButton) As Boolean
        ' The back and forward page buttons are not items and are never dragged or dropped on.
        Return button IsNot Nothing AndAlso button.Style <> NewButton.NewButtonStyle.BACK AndAlso button.Style <> NewButton.NewButtonStyle.FORWARD
    End Function

    Private Sub ItemButton_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim button As NewButton = TryCast(sender, NewButton)
        If _allowDrag AndAlso e.Button = MouseButtons.Left AndAlso IsItemButton(button) Then
            ' An item button's Tag holds the index of its item in _Items.
            _dragFromIndex = CInt(button.Tag)
        Else
            _dragFromIndex = -1
        End If
    End Sub

    Private Sub ItemButton_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Cleared before any exit, so every mouse-up ends the drag.
        Dim fromIndex As Integer = _dragFromIndex
        _dragFromIndex = -1
        If fromIndex < 0 OrElse Not _allowDrag Then Exit Sub

        ' The mouse-up is raised on the pressed button, so the drop target is found from the
        ' cursor position instead.
        Dim target As NewButton = TryCast(GetChildAtPoint(PointToClient(Control.MousePosition)), NewButton)
        If Not IsItemButton(target) Then Exit Sub
        Dim toIndex As Integer = CInt(target.Tag)
        If toIndex = fromIndex OrElse toIndex < 0 OrElse toIndex >= _Items.Count Then Exit Sub

        MoveItem(_Items, fromIndex, toIndex)
        ' The data and colour lists can be shorter than _Items; each is moved only when both
        ' indexes fall inside it.
        If fromIndex < _ItemData.Count AndAlso toIndex < _ItemData.Count Then MoveItem(_ItemData, fromIndex, toIndex)
        If fromIndex < _ItemColorData.Count AndAlso toIndex < _ItemColorData.Count Then MoveItem(_ItemColorData, fromIndex, toIndex)

        ' Keeps the selection on its item. Moving 1 to 3 shifts a selected 2 down to 1; moving 3
        ' to 1 shifts a selected 1 up to 2.
        If _SelectedIndex = fromIndex Then
            _SelectedIndex = toIndex
        ElseIf fromIndex < _SelectedIndex AndAlso _SelectedIndex <= toIndex Then
            _SelectedIndex -= 1
        ElseIf toIndex <= _SelectedIndex AndAlso _SelectedIndex < fromIndex Then
            _SelectedIndex += 1
        End If

        DrawButtons()
        RaiseEvent ItemDragDropped(fromIndex, toIndex)
    End Sub

    ''' <summary>
    ''' Removing first and then inserting leaves the item at toIndex in the final list: A,B,C,D
    ''' moving 0 to 2 gives B,C,A,D.
    ''' </summary>
    Private Shared Sub MoveItem(Of T)(ByVal list As List(Of T), ByVal fromIndex As Integer, ByVal toIndex As Integer)
        Dim item As T = list(fromIndex)
        list.RemoveAt(fromIndex)
        list.Insert(toIndex, item)
    End Sub

End Class
End Namespace
