' Exposes per-column settings of the grid control through small wrapper objects that hold only a
' column index and go back to the owning grid's inner grid on every access, so no value is cached.
' columnInfo reads and writes colours, visibility, header text and tag on the grid column, and
' changing the type rebuilds the column at the same position. clsComboList is created fresh by
' ComboList and edits the drop-down items of combo-type columns, checking the type recorded in
' mColInfo before casting the column. Both depend on mColInfo entries and grid columns staying
' aligned by index.
Imports System.ComponentModel

Namespace WelroDex
Partial Public Class uctGrid
    Inherits UserControl


#Region " Members "

    Partial Public Class columnInfo

        Public Shadows WriteOnly Property BackColour() As Color
            Set(ByVal Value As Color)
                ' Each existing cell's own style is set as well as the column default, because a
                ' cell style takes precedence over the column default; with zero rows the loop is
                ' skipped and only the default changes.
                For i As Integer = 0 To Me._parentGrid.mGrid.Rows.Count - 1
                    Me._parentGrid.mGrid.Rows(i).Cells(Me._columnIndex).Style.BackColor = Value
                Next
                ' The column default is set so that rows added later also get the colour.
                Me._parentGrid.mGrid.Columns(Me._columnIndex).DefaultCellStyle.BackColor = Value
            End Set
        End Property

        Public Shadows WriteOnly Property ForeColour() As Color
            Set(ByVal Value As Color)
                ' Works the same way as BackColour, but for the text colour.
                For i As Integer = 0 To Me._parentGrid.mGrid.Rows.Count - 1
                    Me._parentGrid.mGrid.Rows(i).Cells(Me._columnIndex).Style.ForeColor = Value
                Next
                Me._parentGrid.mGrid.Columns(Me._columnIndex).DefaultCellStyle.ForeColor = Value
            End Set
        End Property

        Public Shadows Property Visible() As Boolean
            Get
                Return Me._parentGrid.mGrid.Columns(Me._columnIndex).Visible
            End Get
            Set(ByVal Value As Boolean)
                Me._parentGrid.mGrid.Columns(Me._columnIndex).Visible = Value
            End Set
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property [Type]() As enumType
            Get
                Return Me._parentGrid.mGrid.mColInfo(Me._columnIndex).Type
            End Get
            Set(ByVal Value As enumType)
                ' The recorded type is changed first, then a new column is built from the old
                ' column's header text, read-only flag, colours, width and tag, so only the type
                ' changes.
                Me._parentGrid.mGrid.mColInfo(Me._columnIndex).Type = Value
                Dim newcol As New DataGridViewColumn
                Dim oldCol As DataGridViewColumn
                oldCol = Me._parentGrid.mGrid.Columns(Me._columnIndex)
                Me._parentGrid.InitialiseGridColumn(newcol, Value, oldCol.HeaderText, _
                        oldCol.ReadOnly, True, oldCol.DefaultCellStyle.ForeColor, _
                            oldCol.DefaultCellStyle.BackColor, oldCol.Width, Me._parentGrid.AutoResizeColumns, oldCol.Tag)
                oldCol = Nothing
                ' Removing and then inserting at the same index keeps the column's position; the
                ' mColInfo entry stays in place, so index alignment with Columns holds.
                Me._parentGrid.mGrid.Columns.RemoveAt(Me._columnIndex)
                Me._parentGrid.mGrid.Columns.Insert(Me._columnIndex, newcol)
            End Set
        End Property

        Public Sub Remove()
            ' Removes from both lists so they stay aligned; any wrapper holding a later index now
            ' reaches the column that followed.
            Me._parentGrid.mGrid.Columns.RemoveAt(Me._columnIndex)
            Me._parentGrid.mGrid.mColInfo.RemoveAt(Me._columnIndex)
        End Sub

        Public ReadOnly Property ComboList() As clsComboList
            Get
                ' A new wrapper is returned on each call; it stores no items itself, so the items
                ' live only on the grid column.
                Return New clsComboList(Me._columnIndex, Me._parentGrid)
            End Get
        End Property

        Public Property HeaderText() As String
            Get
                ' Indices past the last column return an empty string here and are ignored by the
                ' setter instead of throwing.
                If Me._columnIndex < Me._parentGrid.mGrid.ColumnCount Then
                    Return CStr(Me._parentGrid.mGrid.Columns(Me._columnIndex).HeaderText)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                If Me._columnIndex < Me._parentGrid.mGrid.ColumnCount Then
                    Me._parentGrid.mGrid.Columns(Me._columnIndex).HeaderText = Value
                End If
            End Set
        End Property

        Public Property Tag() As Object
            Get
                ' Uses the same bounds guard as HeaderText, returning Nothing when the index is
                ' past the last column.
                If Me._columnIndex < Me._parentGrid.mGrid.ColumnCount Then
                    Return Me._parentGrid.mGrid.Columns(Me._columnIndex).Tag
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As Object)
                If Me._columnIndex < Me._parentGrid.mGrid.ColumnCount Then
                    Me._parentGrid.mGrid.Columns(Me._columnIndex).Tag = Value
                End If
            End Set
        End Property


    End Class

    Partial Public Class clsComboList

        ' Methods to act on an uctGrid column combolist
        ' The Column cannot be directly populated as it is read only

        Private _columnIndex As Integer
        Private _owner As uctGrid

        Public Sub New(ByVal ColumnIndex As Integer, ByVal Owner As uctGrid)
            _columnIndex = ColumnIndex
            _owner = Owner
        End Sub

        Public Sub Populate(ByVal ParamArray ComboList() As String)
            Dim arrComboList As New List(Of String)
            For c As Integer = 0 To ComboList.Length - 1
                arrComboList.Add(ComboList(c))
            Next
            ' Copies the arguments into a list and reuses the list overload; for example,
            ' Populate("A", "B") clears the column and adds A then B, and calling it with no
            ' arguments just clears the items.
            Me.Populate(arrComboList)
        End Sub

        Public ReadOnly Property Items() As List(Of String)
            Get
                Dim collItems As New List(Of String)
                ' Columns of other types give an empty list; the list is a copy, so changing it
                ' does not affect the column.
                If Me._owner.mGrid.mColInfo(Me._columnIndex).Type = enumType.COMBO _
                        OrElse Me._owner.mGrid.mColInfo(Me._columnIndex).Type = enumType.EDITABLE_COMBO Then
                    ' The cast relies on combo-type columns being DataGridViewComboBoxColumn
                    ' instances; each item is converted with CStr.
                    Dim c As DataGridViewComboBoxCell.ObjectCollection = CType(Me._owner.mGrid.Columns.Item(Me._columnIndex), DataGridViewComboBoxColumn).Items
                    For ci As Integer = 0 To c.Count - 1
                        collItems.Add(CStr(c.Item(ci)))
                    Next
                    c = Nothing
                End If
                Return collItems
            End Get
        End Property

        Public Function Contains(ByVal Item As String) As Boolean
            ' Both combo types are checked the same way, and any other type returns False without
            ' touching the column.
            If Me._owner.mGrid.mColInfo(Me._columnIndex).Type = enumType.COMBO Then
                Return CType(Me._owner.mGrid.Columns.Item(Me._columnIndex), DataGridViewComboBoxColumn).Items.Contains(Item)
            ElseIf Me._owner.mGrid.mColInfo(Me._columnIndex).Type = enumType.EDITABLE_COMBO Then
                Return CType(Me._owner.mGrid.Columns.Item(Me._columnIndex), DataGridViewComboBoxColumn).Items.Contains(Item)
            Else
                Return False
            End If
        End Function

        Public Sub Add(ByVal Item As String)
            ' The nested checks exit unless the type is COMBO or EDITABLE_COMBO, so items are only
            ' added to combo columns.
            If Not Me._owner.mGrid.mColInfo(Me._columnIndex).Type = enumType.COMBO Then
                If Not Me._owner.mGrid.mColInfo(Me._columnIndex).Type = enumType.EDITABLE_COMBO Then Exit Sub
            End If
            CType(Me._owner.mGrid.Columns.Item(Me._columnIndex), DataGridViewComboBoxColumn).Items.Add(Item)
        End Sub

        Public Sub Populate(ByVal ComboList As List(Of String))
            If Me._owner.mGrid.mColInfo(Me._columnIndex).Type = enumType.COMBO _
                    OrElse Me._owner.mGrid.mColInfo(Me._columnIndex).Type = enumType.EDITABLE_COMBO Then
                ' The bounds check runs only after the mColInfo lookup, so an index that is too
                ' large for mColInfo fails before this point.
                If Me._columnIndex < Me._owner.mGrid.Columns.Count Then
                    With CType(Me._owner.mGrid.Columns.Item(Me._columnIndex), DataGridViewComboBoxColumn).Items
                        ' Clearing first makes Populate replace the items; duplicates in the list
                        ' are added as they are.
                        .Clear()
                        For c As Integer = 0 To ComboList.Count - 1
                            .Add(ComboList(c))
                        Next
                    End With
                End If
            End If
        End Sub

    End Class

#End Region

End Class
End Namespace
