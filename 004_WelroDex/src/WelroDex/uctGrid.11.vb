' Provides column-level operations for the uctGrid control through two helper classes that each
' hold a reference to the parent grid. One class adds, inserts, reorders, clears and counts
' columns, and the other reads and changes settings of one column by index. Every add and insert
' goes through one private routine. It builds the column with the parent's InitialiseGridColumn,
' fills combo items, puts the column into mGrid.Columns with a matching entry in mGrid.mColInfo,
' and then calls ResizeCols. The two collections are kept in step position by position: inserts
' use the same index in both, moves swap the two colInfo entries, and Clear empties both. Removing
' a column loses its cell values, so the moves copy those values out first and write them back
' after the column is reinserted.
Namespace WelroDex
Partial Public Class uctGrid
    Inherits UserControl

    Public Class columnAddInfo

        ''' <summary>
        ''' Set once in the constructor, and every member reaches mGrid and the grid's settings
        ''' through it.
        ''' </summary>
        Private _parentGrid As uctGrid

        Public Sub New(ByVal Parent As uctGrid)
            _parentGrid = Parent
        End Sub

        ''' <summary>
        ''' Appends a column using the parent's AutoResizeColumns setting, passing the colours flag
        ''' as False together with black and white.
        ''' </summary>
        Public Sub Add(ByVal Width As Integer, _
                       ByVal HeaderText As String, _
                       ByVal Type As enumType, _
                       ByVal [ReadOnly] As Boolean, _
                       ByVal Tag As Object, _
                       Optional ByVal ComboList As List(Of String) = Nothing)

            AddColumn(Width, _
                _parentGrid.AutoResizeColumns, _
                Type, _
                HeaderText, _
                [ReadOnly], _
                Tag, _
                False, _
                Color.Black, _
                Color.White, _
                ComboList)

        End Sub

        'Same as the Add above, except that it also defines the colours of the column.
        Public Sub Add(ByVal Width As Integer, _
                       ByVal HeaderText As String, _
                       ByVal Type As enumType, _
                       ByVal [ReadOnly] As Boolean, _
                       ByVal Tag As Object, _
                       ByVal ForeColour As Color, _
                       ByVal BackColour As Color, _
                       Optional ByVal ComboList As List(Of String) = Nothing)

            ' Passes the colours flag as True, so InitialiseGridColumn receives the caller's
            ' colours.
            AddColumn(Width, _
                _parentGrid.AutoResizeColumns, _
                Type, _
                HeaderText, _
                [ReadOnly], _
                Tag, _
                True, _
                ForeColour, _
                BackColour, _
                ComboList)

        End Sub

        ''' <summary>
        ''' A valid Index runs from 1 to mColInfo.Count - 1, and index 0 or an out-of-range value
        ''' does nothing. For example, moving index 2 leaves that column at index 1 and the former
        ''' column 1 at index 2.
        ''' </summary>
        Public Sub MoveColumnLeft(ByVal Index As Integer)
            'Will move the specified column index one place left in the grid
            Dim NewCol As DataGridViewColumn
            Dim RowData() As Object
            Dim RowIndex As Integer
            Dim NewRowIndex As Integer
            Dim ColInfo As uctGrid.colInfo
            Dim TargetDisplayIndex As Integer

            If Index > 0 Then
                If Index < _parentGrid.mGrid.mColInfo.Count Then
                    'We take out the column and re-insert it one column to the left
                    NewCol = _parentGrid.mGrid.Columns(Index)

                    'Save the column's data, as it is lost when the column is removed from the grid
                    ReDim RowData(0 To _parentGrid.mGrid.Rows.Count - 1)

                    For RowIndex = 0 To _parentGrid.mGrid.Rows.Count - 1
                        ' RowData is indexed by row, so it must be sized to the row count before
                        ' this loop runs.
                        RowData(RowIndex) = _parentGrid.mGrid.Rows(RowIndex).Cells(Index).Value
                    Next

                    'Before we delete the original column, we must save its display index
                    TargetDisplayIndex = NewCol.DisplayIndex
                    _parentGrid.mGrid.Columns.RemoveAt(Index)
                    ' After RemoveAt(2) the old column 1 is still at 1, so Insert(1) puts the
                    ' saved column there and pushes the neighbour to 2.
                    _parentGrid.mGrid.Columns.Insert(Index - 1, NewCol)

                    'Put the values back into the moved column, now one place to the left
                    For NewRowIndex = 0 To _parentGrid.mGrid.Rows.Count - 1
                        ' Row order is unchanged, so row n's saved value goes back into row n at
                        ' the new position.
                        _parentGrid.mGrid.Rows(NewRowIndex).Cells(Index - 1).Value = RowData(NewRowIndex)
                    Next

                    ' DisplayIndex is set by hand so the on-screen order follows the new
                    ' collection order. For example, a column shown at 2 is now shown at 1, and
                    ' the neighbour now at Index takes display slot 2.
                    _parentGrid.mGrid.Columns(Index - 1).DisplayIndex = TargetDisplayIndex - 1
                    _parentGrid.mGrid.Columns(Index).DisplayIndex = TargetDisplayIndex

                    'Swap the column information on the col info list
                    ColInfo = _parentGrid.mGrid.mColInfo(Index - 1)
                    ' ColInfo holds the left entry before it is overwritten, and both slots get
                    ' clones of the swapped entries, so mColInfo follows the columns.
                    _parentGrid.mGrid.mColInfo(Index - 1) = uctGrid.Clone(Of uctGrid.colInfo)(_parentGrid.mGrid.mColInfo(Index))
                    _parentGrid.mGrid.mColInfo(Index) = uctGrid.Clone(Of uctGrid.colInfo)(ColInfo)
                End If
            End If

        End Sub

        ''' <summary>
        ''' A valid Index runs from 0 to mColInfo.Count - 2, because the last column has no place to
        ''' its right, and any other value does nothing.
        ''' </summary>
        Public Sub MoveColumnRight(ByVal Index As Integer)
            Dim NewCol As DataGridViewColumn
            Dim RowIndex As Integer
            Dim TargetDisplayIndex As Integer
            Dim ColInfo As uctGrid.colInfo
            Dim NewRowIndex As Integer
            Dim RowData() As Object

            'Will move the specified column index one place right in the grid
            If Index >= 0 Then
                ' With three columns Count - 1 is 2, so indices 0 and 1 can move and 2 is ignored.
                If Index < _parentGrid.mGrid.mColInfo.Count - 1 Then
                    'We take out the column and re-insert it one column to the right
                    NewCol = _parentGrid.mGrid.Columns(Index)

                    'Save the column's data, as it is lost when the column is removed from the grid
                    ReDim RowData(0 To _parentGrid.mGrid.Rows.Count - 1)

                    For RowIndex = 0 To _parentGrid.mGrid.Rows.Count - 1
                        RowData(RowIndex) = _parentGrid.mGrid.Rows(RowIndex).Cells(Index).Value
                    Next

                    'Before we delete the original column, we must save its display index
                    TargetDisplayIndex = NewCol.DisplayIndex
                    _parentGrid.mGrid.Columns.RemoveAt(Index)
                    ' After RemoveAt(Index) the right neighbour slides into Index, so inserting at
                    ' Index + 1 puts the moved column after it.
                    _parentGrid.mGrid.Columns.Insert(Index + 1, NewCol)

                    'Now set all of the cell data into the moved column, one place to the right
                    For NewRowIndex = 0 To _parentGrid.mGrid.Rows.Count - 1
                        _parentGrid.mGrid.Rows(NewRowIndex).Cells(Index + 1).Value = RowData(NewRowIndex)
                    Next

                    ' This mirrors the left move: the moved column is shown one place further
                    ' right, and the neighbour takes the old display slot.
                    _parentGrid.mGrid.Columns(Index + 1).DisplayIndex = TargetDisplayIndex + 1
                    _parentGrid.mGrid.Columns(Index).DisplayIndex = TargetDisplayIndex

                    'Swap the column information on the col info list
                    ColInfo = _parentGrid.mGrid.mColInfo(Index + 1)
                    ' This is the same swap as in MoveColumnLeft, mirrored, and it keeps mColInfo
                    ' lined up with the columns.
                    _parentGrid.mGrid.mColInfo(Index + 1) = uctGrid.Clone(Of uctGrid.colInfo)(_parentGrid.mGrid.mColInfo(Index))
                    _parentGrid.mGrid.mColInfo(Index) = uctGrid.Clone(Of uctGrid.colInfo)(ColInfo)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Index reaches AddColumn as InsertAt, so the new column and its colInfo entry both go in
        ''' at that position.
        ''' </summary>
        Public Sub Insert(ByVal Index As Integer, _
                          ByVal Width As Integer, _
                          ByVal HeaderText As String, _
                          ByVal Type As enumType, _
                          ByVal [ReadOnly] As Boolean, _
                          ByVal Tag As Object, _
                          Optional ByVal ComboList As List(Of String) = Nothing)

            'Will insert a column at position Index
            AddColumn(Width, _
                _parentGrid.AutoResizeColumns, _
                Type, _
                HeaderText, _
                [ReadOnly], _
                Tag, _
                False, _
                Color.Black, _
                Color.White, _
                ComboList, _
                Index)

        End Sub

        ''' <summary>
        ''' This variant passes the colours flag as True together with the caller's colours.
        ''' </summary>
        Public Sub Insert(ByVal Index As Integer, _
                  ByVal Width As Integer, _
                  ByVal HeaderText As String, _
                  ByVal Type As enumType, _
                  ByVal [ReadOnly] As Boolean, _
                  ByVal Tag As Object, _
                  ByVal ForeColour As Color, _
                  ByVal BackColour As Color, _
                  Optional ByVal ComboList As List(Of String) = Nothing)

            'Will insert a column at position Index
            AddColumn(Width, _
                _parentGrid.AutoResizeColumns, _
                Type, _
                HeaderText, _
                [ReadOnly], _
                Tag, _
                True, _
                ForeColour, _
                BackColour, _
                ComboList, _
                Index)

        End Sub

        ''' <summary>
        ''' An InsertAt of -1 means append; any other value inserts at that position in both Columns
        ''' and mColInfo.
        ''' </summary>
        Private Sub AddColumn(ByVal Width As Integer, _
                        ByVal AutoResizeColumns As Boolean, _
                        ByVal Type As enumType, _
                        ByVal HeaderText As String, _
                        ByVal [ReadOnly] As Boolean, _
                        ByVal Tag As Object, _
                        ByVal Colors As Boolean, _
                        ByVal ForeColour As Color, _
                        ByVal BackColour As Color, _
                        ByVal ComboList As List(Of String), _
                        Optional ByVal InsertAt As Integer = -1)
            Dim NewCol As DataGridViewColumn
            Dim Index As Integer

            NewCol = New DataGridViewColumn
            ' Tag and the colour settings go only to the column here, while the colInfo entry
            ' below records type, width, header text and read-only state.
            _parentGrid.InitialiseGridColumn(NewCol, Type, HeaderText, [ReadOnly], Colors, ForeColour, BackColour, Width, AutoResizeColumns, Tag)

            ' Only the two combo types take a list, and when ComboList is Nothing the column gets
            ' no items.
            If Type = enumType.COMBO OrElse _
               Type = enumType.EDITABLE_COMBO Then

                If ComboList IsNot Nothing Then

                    For Index = 0 To ComboList.Count - 1
                        ' Items are added in list order, so the drop-down shows them in the order
                        ' of ComboList.
                        DirectCast(NewCol, Windows.Forms.DataGridViewComboBoxColumn).Items.Add(ComboList.Item(Index))
                    Next

                End If

            End If

            ' Both branches change Columns and mColInfo together, so position i in each refers to
            ' the same column.
            If InsertAt = -1 Then
                _parentGrid.mGrid.Columns.Add(NewCol)
                _parentGrid.mGrid.mColInfo.Add(New uctGrid.colInfo(Type, Width, HeaderText, [ReadOnly], True))
            Else
                _parentGrid.mGrid.Columns.Insert(InsertAt, NewCol)
                _parentGrid.mGrid.mColInfo.Insert(InsertAt, New uctGrid.colInfo(Type, Width, HeaderText, [ReadOnly], True))
            End If
            ' Column widths are worked out again after every add or insert.
            _parentGrid.ResizeCols()

        End Sub

        Public Sub Clear()

            _parentGrid.mGrid.Columns.Clear()
            ' The column list is replaced with a new empty one at the same time the grid columns
            ' are removed, so both start again at zero.
            _parentGrid.mGrid.mColInfo = New List(Of uctGrid.colInfo)

        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                ' This counts the grid's columns, not the mColInfo entries.
                Return _parentGrid.mGrid.ColumnCount
            End Get
        End Property

    End Class

    Partial Public Class columnInfo
        ''' <summary>
        ''' Holds the parent grid and a column position that is fixed at construction, so after a
        ''' move or insert it refers to whichever column now sits at that index.
        ''' </summary>
        Private _parentGrid As uctGrid
        Private _columnIndex As Integer

        Public Sub New(ByVal Parent As uctGrid, ByVal ColIndex As Integer)
            _parentGrid = Parent
            _columnIndex = ColIndex
        End Sub

        Public ReadOnly Property Width() As Integer
            Get
                ' Reads the live width from the grid column, not the width stored in colInfo.
                Return _parentGrid.mGrid.Columns(_columnIndex).Width
            End Get
        End Property

        Public Property [ReadOnly]() As Boolean
            Get
                Return _parentGrid.mGrid.Columns(_columnIndex).ReadOnly
            End Get
            Set(value As Boolean)
                ' The setter writes colInfo first and then the grid column, so the two agree, and
                ' the getter reads only the grid column.
                _parentGrid.mGrid.mColInfo.Item(_columnIndex).ReadOnly = value
                _parentGrid.mGrid.Columns(_columnIndex).ReadOnly = value
            End Set
        End Property

        ''' <summary>
        ''' This property is write-only, so the bold state cannot be read back through it.
        ''' </summary>
        Public WriteOnly Property Bold() As Boolean
            Set(value As Boolean)
                Dim RowIndex As Integer
                Dim MaxRowIndex As Integer

                ' With no rows MaxRowIndex is -1, and the loop runs zero times.
                MaxRowIndex = _parentGrid.mGrid.Rows.Count - 1

                For RowIndex = 0 To MaxRowIndex
                    ' Each cell gets its own Font, built from the grid's font with only the style
                    ' changed. Only the rows that exist now are changed, and rows added later keep
                    ' their default style.
                    _parentGrid.mGrid.Rows.Item(RowIndex).Cells.Item(_columnIndex).Style.Font = New Font(_parentGrid.mGrid.Font, If(value, FontStyle.Bold, FontStyle.Regular))
                Next
            End Set
        End Property

    End Class

End Class
End Namespace
