' Orders rows for a sort by comparing, as text, the sub-item in one chosen column of each row; the
' column index is fixed when the comparer is built.
Imports SolriNia
Imports ObsaTo
Imports System.Net.Mail
Imports C1.Win.C1FlexGrid
Imports System.Web.Script.Serialization
Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

    ''Sorts list columns.
    Partial Public Class ListViewItemComparer
        Implements IComparer
        ''' <summary>
        ''' Zero-based index of the compared column, so each comparer instance sorts by one column
        ''' only.
        ''' </summary>
        Dim columnNumber As Integer
        Public Sub New(ByVal column_number As Integer)
            columnNumber = column_number
        End Sub
        ''Compare the values in the two columns.
        Public Function Compare(ByVal x As Object,
                                ByVal y As Object) As Integer _
            Implements System.Collections.IComparer.Compare

            Dim item_x As ListViewItem.ListViewSubItem = CType(x,
                ListViewItem.ListViewSubItemCollection).Item(columnNumber)
            Dim item_y As ListViewItem.ListViewSubItem = CType(y,
                ListViewItem.ListViewSubItemCollection).Item(columnNumber)
            Try
                ' Text order, not numeric: "10" sorts before "9".
                Return String.Compare(item_x.Text, item_y.Text)
            Catch
                ' Any exception from the comparison makes the two rows count as equal.
                Return 0
            End Try

        End Function
    End Class
    
End Class
End Namespace
