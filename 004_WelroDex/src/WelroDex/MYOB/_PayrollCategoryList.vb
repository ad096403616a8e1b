' Models a paged list of payroll categories, each Item carrying a name, type, URI and row version.
Namespace WelroDex.MYOB
Public Class _PayrollCategoryList

    Public Class Item
        Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
        Public Name
        Public Type
        Public URI
        Public RowVersion As Long = 0
    End Class

    Public Items As List(Of Item)
    Public NextPageLink
    Public Count

End Class
End Namespace
