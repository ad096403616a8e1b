Namespace WelroDex
Partial Public Class frmStaffSelect_API
    Inherits System.Windows.Forms.Form

#Region "  Classes "
    Partial Private Class ColumnComparer
        Implements IComparer

        ' Specifies the column to be sorted - used when comparing two ListViewitems

        ' Specifies the value that keeps a row at the top of the list

        Public Sub New(ByVal ColumnIndex As Integer, ByVal MatchText As String)
            _columnIndex = ColumnIndex
            _matchText = MatchText
        End Sub

        ' This compares two listview items (may be either regular rows or the title (Create) row)
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

            '-- If the first item is a title row
            If CType(x, ListViewItem).Text = _matchText Then
                If CType(y, ListViewItem).Text = _matchText Then
                    ' Two matching rows count as equal.
                    Return 0
                End If
                ' Matching rows sort before all others, whatever the sorted column.
                Return -1
            End If

            '-- If only the second item is a title row
            If CType(y, ListViewItem).Text = _matchText Then
                ' Mirrors the -1 above; the sort needs Compare(a,b) and Compare(b,a) to have
                ' opposite signs.
                Return 1
            End If

            '-- Regular rows are compared on the sorted column
            Return String.Compare(CType(x, ListViewItem).SubItems(_columnIndex).Text, CType(y, ListViewItem).SubItems(_columnIndex).Text)

        End Function

    End Class
#End Region

#Region " Interface Implementation "
    Public Interface iParent
        ''' <summary>
        ''' The ByRef flag lets the parent also report a choice made in another department.
        ''' </summary>
        Function ExtAlreadyChosen(ByVal StaffCode As String, ByRef outInAnotherDept As Boolean) As Boolean
    End Interface
#End Region

End Class
End Namespace
