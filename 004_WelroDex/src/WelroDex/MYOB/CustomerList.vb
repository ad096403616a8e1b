' Plain data containers for customer and supplier lists, each holding a page of Items plus
' NextPageLink and Count. A customer item nests _SellingDetails, which in turn nests _SellingTerms
' (with _SellingCredit) and _SellingPaymentDetails, while a supplier item carries _BuyingDetails
' instead. The constructors only set scalar defaults, and no method links the classes. Every
' nested object or list therefore stays Nothing until a caller creates or fills it.
Namespace WelroDex.MYOB

    ' implementation of customer list and items
    Public Class _CustomerList

        ''' <summary>
        ''' No constructor creates this list, so it is Nothing until assigned and must be checked
        ''' before iterating.
        ''' </summary>
        Public Items As List(Of Item)

        Public NextPageLink As Object
        Public Count As Object

        Public Class Item
            Public UID As Guid
            Public CompanyName As Object
            Public LastName As Object
            Public FirstName As Object
            Public IsIndividual As Boolean
            Public DisplayID As Object
            Public IsActive As Boolean
            Public Addresses As List(Of _Address)
            Public Notes As Object
            Public Identifiers As List(Of _Custom)
            Public CustomList1 As _Custom
            Public CustomList2 As _Custom
            Public CustomList3 As _Custom
            Public CustomField1 As _Custom
            Public CustomField2 As _Custom
            Public CustomField3 As _Custom
            ''' <summary>
            ''' Single keeps about seven significant digits, so 1234567.89 is stored as 1234567.875.
            ''' </summary>
            Public CurrentBalance As Single
            Public SellingDetails As _SellingDetails
            Public ForeignCurrency As _ForeignCurrency

            ''' <summary>
            ''' A new customer starts as an active organisation with zero balance. Addresses,
            ''' Identifiers, the custom fields, SellingDetails and ForeignCurrency are left Nothing.
            ''' </summary>
            Public Sub New()
                IsIndividual = False
                IsActive = True
                UID = New Guid("00000000-0000-0000-0000-000000000000")
                CurrentBalance = 0
            End Sub
        End Class

    End Class

    Public Class _SellingDetails
        Public SaleLayout As String
        Public PrintedForm As Object
        Public InvoiceDelivery As String
        Public ItemPriceLevel As Object
        Public IncomeAccount As _Key_Name_DisplayID
        Public ReceiptMemo As Object
        Public SalesPerson As _Key_Name
        Public SaleComment As Object
        Public ShippingMethod As Object
        Public HourlyBillingRate As Single
        Public ABN As Object
        Public ABNBranch As Object
        Public TaxCode As _Key_Code
        Public FreightTaxCode As _Key_Code
        Public UseCustomerTaxCode As Boolean
        Public Terms As _SellingTerms
        Public PaymentDetails As _SellingPaymentDetails
        Public PhotoURI As Object
        Public URI As Object
        Public RowVersion As Object

        ''' <summary>
        ''' Only the two strings carry non-default values here. TaxCode, IncomeAccount, Terms and
        ''' PaymentDetails stay Nothing and need their own instances before their fields can be set.
        ''' </summary>
        Public Sub New()
            SaleLayout = "Item Invoice"
            InvoiceDelivery = "Print"
            HourlyBillingRate = 0
            UseCustomerTaxCode = False
        End Sub
    End Class

    Public Class _SellingPaymentDetails
        Public Method As Object
        ''' <summary>
        ''' These Integer fields hold at most 2,147,483,647 and keep no leading zeros, so 012345 is
        ''' stored as 12345.
        ''' </summary>
        Public CardNumber As Integer
        Public NameOnCard As Object
        Public BSBNumber As Integer
        Public BankAccountNumber As Integer
        Public BankAccountName As Object
        Public Notes As Object

        ''' <summary>
        ''' Setting CardNumber to zero matches the Integer default, as do BSBNumber and
        ''' BankAccountNumber, which are not set here.
        ''' </summary>
        Public Sub New()
            CardNumber = 0
        End Sub
    End Class

    Public Class _SellingTerms
        Public PaymentIsDue As Object
        Public DiscountDate As Integer
        Public BalanceDueDate As Integer
        Public DiscountForEarlyPayment As Single
        Public MonthlyChargeForLatePayment As Single
        Public VolumeDiscount As Single
        Public Credit As _SellingCredit
        Public TaxIdNumber As Object
        Public Memo As Object

        ''' <summary>
        ''' Every numeric field already defaults to zero. Credit is not created, so a caller must
        ''' assign a _SellingCredit before reading Limit or OnHold.
        ''' </summary>
        Public Sub New()
            DiscountDate = 0
            BalanceDueDate = 0
            DiscountForEarlyPayment = 0
            MonthlyChargeForLatePayment = 0
            VolumeDiscount = 0
        End Sub

    End Class

    ''' <summary>
    ''' Without a constructor, the amounts start at 0 and OnHold at False.
    ''' </summary>
    Public Class _SellingCredit
        Public Limit As Single
        Public Available As Single
        Public PastDue As Single
        Public OnHold As Boolean
    End Class


    ''' <summary>
    ''' Mirrors _CustomerList item for item, except that each supplier holds BuyingDetails and has
    ''' no SellingDetails or ForeignCurrency.
    ''' </summary>
    Public Class _SupplierList

        Public Items As List(Of Item)

        Public NextPageLink As Object
        Public Count As Object

        Public Class Item
            Public UID As Guid
            Public CompanyName As Object
            Public LastName As Object
            Public FirstName As Object
            Public IsIndividual As Boolean
            Public DisplayID As Object
            Public IsActive As Boolean
            Public Addresses As List(Of _Address)
            Public Notes As Object
            Public Identifiers As List(Of _Custom)
            Public CustomList1 As _Custom
            Public CustomList2 As _Custom
            Public CustomList3 As _Custom
            Public CustomField1 As _Custom
            Public CustomField2 As _Custom
            Public CustomField3 As _Custom
            Public CurrentBalance As Single
            Public BuyingDetails As _BuyingDetails

            ''' <summary>
            ''' These are the same defaults as a customer item. BuyingDetails and the lists stay
            ''' Nothing until assigned.
            ''' </summary>
            Public Sub New()
                IsIndividual = False
                IsActive = True
                UID = New Guid("00000000-0000-0000-0000-000000000000")
                CurrentBalance = 0
            End Sub
        End Class

    End Class
End Namespace
