' Orders ListView items by the text of one chosen column, and declares a parameterless delegate
' type on the budget control. Compare reads both items' text in that column, then compares them as
' numbers, as dates, or as strings, using the first kind that both values fit. Descending order
' swaps the operands instead of negating the result.
Namespace WelroDex
    Partial Public Class uctBudget
        Inherits UserControl

#Region "Year View code "
        Public Class ListViewComparer
            Implements IComparer

            ''' <summary>
            ''' Zero-based sub-item index, where 0 is the item's own text.
            ''' </summary>
            Private _columnIndex As Integer
            Private _sortOrder As SortOrder

            Public Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder)
                _columnIndex = column_number
                _sortOrder = sort_order
            End Sub

            Public Function Compare(ByVal x As Object,
                ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
                ' Get the subitem values.
                Dim item_x As ListViewItem = CType(x, ListViewItem)
                Dim item_y As ListViewItem = CType(y, ListViewItem)

                ' Get the sub-item values.
                Dim string_x As String
                ' An item with too few sub-items sorts as an empty string instead of throwing.
                If item_x.SubItems.Count <= _columnIndex Then
                    string_x = ""
                Else
                    string_x = item_x.SubItems(_columnIndex).Text
                End If

                Dim string_y As String
                If item_y.SubItems.Count <= _columnIndex Then
                    string_y = ""
                Else
                    string_y = item_y.SubItems(_columnIndex).Text
                End If

                ' Compare them, swapping the values
                ' when we're sorting descending.
                Dim result As Integer
                If _sortOrder = SortOrder.Ascending Then
                    ' Numbers are tried first, so "10" sorts after "9", where a string compare
                    ' would put it first. A mixed pair, one numeric and one not, falls through to
                    ' the date or string test.
                    If IsNumeric(string_x) And IsNumeric(string_y) Then
                        result = CDbl(string_x).CompareTo(CDbl(string_y))
                    ElseIf (IsDate(string_x) And IsDate(string_y)) Then
                        result = DateTime.Parse(string_x).CompareTo(DateTime.Parse(string_y))
                    Else
                        result = String.Compare(string_x, string_y)
                    End If
                Else
                    ' Same tests with x and y swapped, which reverses the order.
                    If IsNumeric(string_x) And IsNumeric(string_y) Then
                        result = CDbl(string_y).CompareTo(CDbl(string_x))
                    ElseIf (IsDate(string_x) And IsDate(string_y)) Then
                        result = DateTime.Parse(string_y).CompareTo(DateTime.Parse(string_x))
                    Else
                        result = String.Compare(string_y, string_x)
                    End If
                End If

                Return result
            End Function
        End Class
#End Region

        ''' <summary>
        ''' Handlers of this type receive no sender or event arguments.
        ''' </summary>
        Public Delegate Sub ChangedEventHandler()

    End Class
End Namespace
