Namespace WelroDex
''' <summary>
''' A combo box whose items can be ticked. Opening it shows the items as a checked list under the
''' box (the box's own list is one pixel high); the box's text lists the ticked items joined with
''' ValueSeparator.
''' </summary>
Public Class uctComboboxChecklist
    Inherits ComboBox

    Public Event ItemCheck As ItemCheckEventHandler

    Private ReadOnly _popup As ToolStripDropDown
    Private ReadOnly _list As CheckedListBox

    ''' <summary>
    ''' Whether a click on an item ticks it at once (else a second click does).
    ''' </summary>
    Public Property CheckOnClick As Boolean = True
    ''' <summary>
    ''' Whether the first item is a "select all" entry that the box's text leaves out.
    ''' </summary>
    Public Property IncludeSelectAll As Boolean
    ''' <summary>
    ''' Whether the first item is left out of the box's text.
    ''' </summary>
    Public Property IgnoreFirstItemCheckedOnClick As Boolean
    ''' <summary>
    ''' Put between the ticked items in the box's text; empty gives ", ".
    ''' </summary>
    Public Property ValueSeparator As String = ", "

    Public Sub New()
        MyBase.New()
        _list = New CheckedListBox
        _list.BorderStyle = BorderStyle.None
        _list.IntegralHeight = False
        AddHandler _list.ItemCheck, AddressOf List_ItemCheck
        Dim host As New ToolStripControlHost(_list)
        host.Margin = Padding.Empty
        host.Padding = Padding.Empty
        host.AutoSize = False
        _popup = New ToolStripDropDown
        _popup.Padding = Padding.Empty
        _popup.Items.Add(host)
    End Sub

    ''' <summary>
    ''' The items with their ticks, as in a CheckedListBox: Add(item, checked) adds one ticked or
    ''' not.
    ''' </summary>
    Public Shadows ReadOnly Property Items As CheckedListBox.ObjectCollection
        Get
            Return _list.Items
        End Get
    End Property

    Public Function GetItemChecked(ByVal index As Integer) As Boolean
        Return _list.GetItemChecked(index)
    End Function

    ''' <summary>
    ''' Ticks or clears an item, raising ItemCheck first as a CheckedListBox does.
    ''' </summary>
    Public Sub SetItemChecked(ByVal index As Integer, ByVal value As Boolean)
        _list.SetItemChecked(index, value)
        ShowCheckedText()
    End Sub

    ''' <summary>
    ''' The ticked items, in list order.
    ''' </summary>
    Public ReadOnly Property CheckedItems As CheckedListBox.CheckedItemCollection
        Get
            Return _list.CheckedItems
        End Get
    End Property

    Private Sub ShowCheckedText()
        Dim sep As String = If(String.IsNullOrEmpty(ValueSeparator), ", ", ValueSeparator)
        Dim parts As New List(Of String)
        Dim first As Integer = If(IncludeSelectAll OrElse IgnoreFirstItemCheckedOnClick, 1, 0)
        For i As Integer = first To Items.Count - 1
            If GetItemChecked(i) Then parts.Add(GetItemText(Items(i)))
        Next
        Me.Text = String.Join(sep, parts)
    End Sub

    Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
        MyBase.OnDropDown(e)
        BeginInvoke(New MethodInvoker(AddressOf ShowList))
    End Sub

    Private Sub ShowList()
        Me.DroppedDown = False
        _list.CheckOnClick = CheckOnClick
        _list.Font = Me.Font
        Dim rows As Integer = Math.Max(1, Math.Min(Items.Count, Math.Max(1, MaxDropDownItems)))
        Dim host As ToolStripControlHost = DirectCast(_popup.Items(0), ToolStripControlHost)
        host.Size = New Size(Math.Max(Me.Width, DropDownWidth), rows * _list.ItemHeight + 4)
        _popup.Show(Me, New Point(0, Me.Height))
    End Sub

    ''' <summary>
    ''' Hands the list's ItemCheck on; the box's text follows once the tick has changed.
    ''' </summary>
    Private Sub List_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs)
        RaiseEvent ItemCheck(Me, e)
        If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf ShowCheckedText))
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then _popup.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
