' Plain data holders with no logic of their own: a list of items plus paging fields, each item
' with descriptive fields and a nested product-level object.
Namespace WelroDex.MYOB

    Public Class _CompanyFileList

        Public Class Item
            Public Id As Guid
            Public Name As Object
            Public LibraryPath As Object
            Public ProductVersion As Object
            Public ProductLevel As _ProductLevel
            Public CheckedOutDate As Object
            Public CheckedOutBy As Object
            Public URI As Object
            Public Country As Object
            Public Sub New()
                Id = New Guid("00000000-0000-0000-0000-000000000000")
            End Sub

            Public Overrides Function ToString() As String
                ' VB's & treats Nothing as an empty string, so Name "Books" with ProductVersion
                ' "3" gives "Books (3)", and with both unset gives " ()".
                Return Name & " (" & ProductVersion & ")"
            End Function
        End Class

        ''' <summary>
        ''' Never created here, so Items stays Nothing until assigned.
        ''' </summary>
        Public Items As List(Of Item)
        Public NextPageLink As Object
        Public Count As Object

    End Class

    Public Class _ProductLevel
        Public Code As Object
        Public Name As Object
    End Class

End Namespace
