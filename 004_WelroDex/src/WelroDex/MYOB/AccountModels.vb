' Plain public-field classes hold a contact's buying details, nesting credit, terms, payment and
' refund records, with no methods or validation.
Namespace WelroDex.MYOB

    ''' <summary>
    ''' Its nested record fields (Credit, Terms, PaymentDetails, TaxCode, FreightTaxCode) stay
    ''' Nothing until a caller assigns them, so readers must check before dereferencing.
    ''' </summary>
    Public Class _BuyingDetails
        Public PurchaseLayout As Object
        Public PrintedForm As Object
        Public PurchaseOrderDelivery As Object
        Public ExpenseAccount As _Key_Name_DisplayID
        Public PaymentMemo As Object
        Public PurchaseComment As Object
        ''' <summary>
        ''' Single keeps about seven significant digits, so larger or finer rates and costs are
        ''' rounded when stored.
        ''' </summary>
        Public SupplierBillingRate As Single
        Public ShippingMethod As Object
        Public IsReportable As Boolean
        Public CostPerHour As Single
        Public Credit As _BuyingCredit
        Public ABN As Object
        Public ABNBranch As Object
        Public TaxIdNumber As Object
        Public TaxCode As _Key_Code
        Public FreightTaxCode As _Key_Code
        Public UseSuppliersTaxCode As Boolean
        Public Terms As _BuyingTerms
        Public PaymentDetails As _BuyingPaymentDetails
        Public PhotoURI As Object
        Public URI As Object
        Public RowVersion As Long
    End Class

    Public Class _BuyingPaymentDetails
        ''' <summary>
        ''' These bank fields are untyped, so they keep the value as supplied and stay Nothing when unset.
        ''' </summary>
        Public BSBNumber As Object
        Public BankAccountNumber As Object
        Public BankAccountName As Object
        Public StatementText As Object
        Public StatementCode As Object
        Public StatementReference As Object
        ''' <summary>
        ''' Refund stays Nothing until assigned, so refund details may be absent.
        ''' </summary>
        Public Refund As _Refund
    End Class

    Public Class _Refund
        Public PaymentMethod As Object
        Public CardNumber As Object
        Public NameOnCard As Object
        Public Notes As Object
    End Class

    Public Class _BuyingTerms
        Public PaymentIsDue As Object
        ''' <summary>
        ''' These day counts are plain integers with no range check.
        ''' </summary>
        Public DiscountDate As Integer = 0
        Public BalanceDueDate As Integer = 0
        Public DiscountForEarlyPayment As Single = 0
        Public VolumeDiscount As Single = 0
    End Class

    Public Class _BuyingCredit
        ''' <summary>
        ''' The three amounts are independent, and nothing here keeps Available consistent with
        ''' Limit or PastDue.
        ''' </summary>
        Public Limit As Single = 0
        Public Available As Single = 0
        Public PastDue As Single = 0
    End Class

    Public Class _Custom
        ''' <summary>
        ''' Untyped, so any value is kept as supplied.
        ''' </summary>
        Public Label As Object
        Public Value As Object
    End Class
    
End Namespace
