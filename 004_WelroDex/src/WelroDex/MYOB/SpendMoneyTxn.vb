' Data holders for a paged list of spend-money transactions, where each Item carries header values
' and its Lines as _SpendMoneyTxnLine objects. The Date property follows the same pattern as the
' journal dates: a stored Date reads back as text formatted with API_Date_Format, while any other
' stored value passes through unchanged.
Namespace WelroDex.MYOB

    Public Class _SpendMoneyTxnList
        Public Items As List(Of Item)
        Public NextPageLink As Object
        Public Count As Object

        Public Class Item
            Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
            Public PayFrom As Object
            Public Account As _Key_Name_DisplayID
            Public Contact As _Key_Name_Type

            Public Property [Date] As Object
                Get
                    Return If(TypeOf _Date Is Date, Format(_Date, API_Date_Format), _Date)
                End Get
                Set(value As Object)
                    _Date = value
                End Set
            End Property
            Private _Date As Object

            Public PayeeAddress As Object
            Public StatementParticulars As Object
            Public StatementCode As Object
            Public StatementReference As Object
            Public PaymentNumber As Object
            Public AmountPaid As Single = 0
            Public IsTaxInclusive As Boolean = False
            Public TotalTax As Single = 0
            Public Memo As Object
            ''' <summary>
            ''' Lines starts as an empty list, so callers can Add rows straight away, unlike the
            ''' journal Item, whose Lines is Nothing until it is assigned.
            ''' </summary>
            Public Lines As List(Of _SpendMoneyTxnLine) = New List(Of _SpendMoneyTxnLine)
            Public ChequePrinted As Boolean = False
            Public DeliveryStatus As Object
            Public Category As _Key_Name_DisplayID
            Public URI As Object
            Public RowVersion As Long = 0
        End Class

    End Class

    Public Class _SpendMoneyTxnLine
        ''' <summary>
        ''' RowID has no initializer, so a new line reads 0 until it is set.
        ''' </summary>
        Public RowID As Integer
        Public Account As _Key_Name_DisplayID
        Public Job As _Key_Name_Number
        Public TaxCode As _Key_Code
        Public Amount As Single
        Public Memo As Object
        Public RowVersion As Long
    End Class

End Namespace
