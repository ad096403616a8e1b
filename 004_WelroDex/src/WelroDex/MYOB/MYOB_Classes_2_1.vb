' Plain data classes for payment terms, currencies, customer payments, service bills and supplier
' payments. Each list class holds one page of Items along with NextPageLink and Count. Several
' Item classes keep their dates as Object and hand back a DateTime as a formatted string, passing
' other values through unchanged. Constructors set UID to the empty Guid and amounts to zero, and
' they leave every List field as Nothing until something assigns it.
Namespace WelroDex.MYOB
Public Class _ServiceInvoiceTerms
    Public PaymentIsDue As Object
    ''' <summary>
    ''' DiscountDate and BalanceDueDate are Integer counts that default to 0, not DateTime values.
    ''' </summary>
    Public DiscountDate As Integer = 0
    Public BalanceDueDate As Integer = 0
    Public DiscountForEarlyPayment As Single = 0.0
    Public MonthlyChargeForLatePayment As Single = 0.0
End Class

Public Class _ForeignCurrency

    Public UID As Guid
    Public Code As Object
    Public CurrencyName As Object
    Public URI As Object

    Sub New(ByVal UID As Guid)
        ' The passed UID always overwrites this empty Guid, so the field ends up equal to the
        ' argument.
        Me.UID = New System.Guid("00000000-0000-0000-0000-000000000000")
        Me.UID = UID
    End Sub

    ''' <summary>
    ''' Passing True to Obsolete makes any compiled direct call an error, while reflection-based
    ''' creation can still use it; UID then starts as the empty Guid.
    ''' </summary>
    <Obsolete("Do not use parameterless constructor - it's only for serialisation", True)>
    Sub New()
        UID = New System.Guid("00000000-0000-0000-0000-000000000000")
    End Sub

End Class

Public Class _CustomerPaymentList
    Public Items As List(Of Item)
    Public NextPageLink As Object
    Public Count As Object

    Public Class Item
        Public UID As Guid
        Public DepositTo As Object
        Public Account As _Key_Name_DisplayID
        Public Customer As _Key_Name
        Public ReceiptNumber As Object
        Private mDate As Object
        ''' <summary>
        ''' The getter turns a stored DateTime into a "dd-MMM-yyyy" string, with the month
        ''' abbreviation taken from the current culture, and returns anything else, including
        ''' Nothing or an existing string, unchanged. A value read back after setting a DateTime is
        ''' therefore a String, not a DateTime.
        ''' </summary>
        Public Property [Date] As Object
            Get
                If TypeOf mDate Is DateTime Then Return Format(mDate, "dd-MMM-yyyy")
                If TypeOf mDate Is DateTime = False Then Return mDate
            End Get
            Set(value As Object)
                ' The setter stores the value without conversion, so formatting happens only on
                ' each read.
                mDate = value
            End Set
        End Property
        Public AmountReceived As Single
        Public PaymentMethod As Object
        Public Memo As Object
        ''' <summary>
        ''' Each _Invoice here records how much of AmountReceived was applied to that invoice.
        ''' </summary>
        Public Invoices As List(Of _Invoice)
        Public URI As Object
        Public RowVersion As Int64

        ''' <summary>
        ''' Items set up here have an empty UID and zero amounts, while Invoices stays Nothing until
        ''' filled.
        ''' </summary>
        Sub New()
            UID = New System.Guid("00000000-0000-0000-0000-000000000000")
            AmountReceived = 0.0
            RowVersion = 0
        End Sub

    End Class
End Class

''' <summary>
''' AmountApplied defaults to zero and RowID to 0, and UID starts as the empty Guid.
''' </summary>
Public Class _Invoice
    Public RowID As Integer
    Public Number As Object
    Public UID As Guid
    Public AmountApplied As Single
    Public Type As Object
    Public URI As Object

    Sub New()
        RowID = 0
        UID = New System.Guid("00000000-0000-0000-0000-000000000000")
        AmountApplied = 0.0
    End Sub
End Class

Public Class _ServiceBillList
    Public Items As List(Of Item)
    Public NextPageLink As Object
    Public Count As Object

    Public Class Item
        Public UID As System.Guid
        Public Number As Object
        Private mDate As Object
        ''' <summary>
        ''' Same read rule as the other Date properties: a DateTime is formatted and any other value
        ''' is returned as stored.
        ''' </summary>
        Public Property [Date] As Object
            Get
                If TypeOf mDate Is DateTime Then Return Format(mDate, "dd-MMM-yyyy")
                If TypeOf mDate Is DateTime = False Then Return mDate
            End Get
            Set(value As Object)
                mDate = value
            End Set
        End Property
        Public SupplierInvoiceNumber As Object
        Public Supplier As _Key_Name
        Public ShipToAddress As Object
        Public Terms As _ServiceBillTerms
        Public IsTaxInclusive As Boolean
        Public IsReportable As Boolean
        Public Lines As List(Of _ServiceLine)
        Public SubTotal As Single
        Public Freight As Single
        Public FreightTaxCode As _Key_Code
        Public TotalTax As Single
        Public TotalAmount As Single
        Public Category As _Key_Name_DisplayID
        Public Comment As Object
        Public ShippingMethod As Object
        Private mPromisedDate As Object
        ''' <summary>
        ''' PromisedDate follows the same formatting rule as Date.
        ''' </summary>
        Public Property PromisedDate As Object
            Get
                If TypeOf mPromisedDate Is DateTime Then Return Format(mPromisedDate, "dd-MMM-yyyy")
                If TypeOf mPromisedDate Is DateTime = False Then Return mPromisedDate
            End Get
            Set(value As Object)
                mPromisedDate = value
            End Set
        End Property
        Public JournalMemo As Object
        Public BillDeliveryStatus As Object
        Public AppliedToDate As Single
        Public BalanceDueAmount As Single
        Public Status As String
        Public URI As Object
        Public RowVersion As Int64

        ''' <summary>
        ''' A new bill starts as not tax inclusive, reportable, with all totals at zero and Status
        ''' "Open"; Lines, Terms and Supplier remain Nothing.
        ''' </summary>
        Sub New()
            UID = New System.Guid("00000000-0000-0000-0000-000000000000")
            IsTaxInclusive = False
            IsReportable = True
            SubTotal = 0.0
            Freight = 0.0
            TotalTax = 0.0
            TotalAmount = 0.0
            AppliedToDate = 0.0
            BalanceDueAmount = 0.0
            Status = "Open"
            RowVersion = 0
        End Sub

    End Class

End Class

''' <summary>
''' These terms have the same fields as _ServiceInvoiceTerms except MonthlyChargeForLatePayment.
''' </summary>
Public Class _ServiceBillTerms
    Public PaymentIsDue As Object
    Public DiscountDate As Integer = 0
    Public BalanceDueDate As Integer = 0
    Public DiscountForEarlyPayment As Single = 0.0

End Class

Public Class _SupplierPaymentList
    Public Items As List(Of Item)
    Public NextPageLink As Object
    Public Count As Object

    Public Class Item

        Public UID As System.Guid
        Public PayFrom As Object
        Public Account As _Key_Name_DisplayID
        Public Supplier As _Key_Name
        Public PayeeAddress As Object
        Public StatementParticulars As Object
        Public StatementCode As Object
        Public StatementReference As Object
        Public PaymentNumber As Object
        Private mDate As Object
        ''' <summary>
        ''' The stored value is formatted on read as "dd-MMM-yyyy" only when it is a DateTime.
        ''' </summary>
        Public Property [Date] As Object
            Get
                If TypeOf mDate Is DateTime Then Return Format(mDate, "dd-MMM-yyyy")
                If TypeOf mDate Is DateTime = False Then Return mDate
            End Get
            Set(value As Object)
                mDate = value
            End Set
        End Property
        Public AmountPaid As Single
        Public Memo As Object
        ''' <summary>
        ''' Each _Bill line holds the part of AmountPaid applied to one purchase.
        ''' </summary>
        Public Lines As List(Of _Bill)
        Public DeliveryStatus As Object
        Public URI As Object
        Public RowVersion As Int64

        Sub New()
            UID = New System.Guid("00000000-0000-0000-0000-000000000000")
            AmountPaid = 0.0
            RowVersion = 0
        End Sub
    End Class
End Class

''' <summary>
''' With no constructor, RowID, AmountApplied and RowVersion take the language default of zero, and
''' the object fields stay Nothing.
''' </summary>
Public Class _Bill
    Public RowID As Integer
    Public Type As Object
    Public Purchase As _Key_Number
    Public AmountApplied As Single

    Public RowVersion As Int64
End Class

End Namespace
