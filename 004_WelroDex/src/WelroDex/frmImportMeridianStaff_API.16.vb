' Holds two helpers nested in the import form: a plain record with one staff entry's fields, and a
' comparer that orders ListView rows by the text in a single column. The record is filled only
' through its constructor. The comparer keeps the column index it was built with and uses it on
' every comparison.
Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

    Private Class StaffRecord2
        Public StaffId As String
        Public ImportDate As Date
        Public IsNew As Boolean
        Public IsValid As Boolean
        Public Department As String
        Public Role As String
        Public Email As String
        Public Phone As String
        ''' <summary>
        ''' These defaults are always overwritten by the constructor, so they matter only if a
        ''' caller passes Nothing.
        ''' </summary>
        Public Location As String = ""
        Public Notes As String = ""
        Public Reference As String = ""

        Public Sub New(ByVal pStaffId As String, ByVal pImportDate As Date, ByVal pIsNew As Boolean, ByVal pIsValid As Boolean, ByVal pDepartment As String, ByVal pRole As String, ByVal pEmail As String, ByVal pPhone As String, ByVal pLocation As String, ByVal pNotes As String, ByVal pReference As String)
            StaffId = pStaffId
            ImportDate = pImportDate
            IsNew = pIsNew
            IsValid = pIsValid
            Department = pDepartment
            Role = pRole
            Email = pEmail
            Phone = pPhone
            Location = pLocation
            Notes = pNotes
            Reference = pReference
        End Sub
    End Class

    Partial Public Class ListViewItemComparer
        Implements IComparer

        ''' <summary>
        ''' Zero-based SubItems index; index 0 is the item's own text.
        ''' </summary>
        Private _sortColumn As Integer

        Public Sub New(ByVal column As Integer)
            _sortColumn = column
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Try
                ' Culture-sensitive text comparison, so numbers sort as text: "10" comes before
                ' "9".
                Compare = String.Compare(CType(x, ListViewItem).SubItems(_sortColumn).Text, CType(y, ListViewItem).SubItems(_sortColumn).Text)
            Catch ex As Exception
                ' A non-ListViewItem argument or a column past an item's SubItems count makes the
                ' pair compare as equal.
                Compare = 0
            End Try
        End Function
    End Class

End Class
End Namespace
