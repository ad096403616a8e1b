' Records customer and supplier payments through SendWithUiLock. One function applies a payment to
' a single service invoice. The other sends a service bill, then pays it with a second send. That
' payment depends on the first send's response text: the new bill's key is taken from the text
' after its last slash. Only the final send in each function receives the caller's
' ReenableFormOnSuccess.
Namespace WelroDex.MYOB
Partial Public Module modMYOBAPI
#Region " Vend Payments "

    Public Function ReceiveServiceInvoicePayment( _
            ByVal Form As Form, _
            ByVal PayrollFormat As enmPayrollFormat, _
            ByVal ServiceInvoiceUID As Guid, _
            ByVal CustomerUID As Guid, _
            ByVal DatePaid As Date, _
            ByVal AmountPaid As Single, _
            ByVal PayIntoAccountUID As Guid, _
            ByRef outError As String, _
            Optional ByVal ReenableFormOnSuccess As Boolean = True) As Boolean

        Dim lPayment As _CustomerPaymentList.Item = Nothing
        Dim lInvoice As _Invoice = Nothing

        lPayment = New _CustomerPaymentList.Item
        With lPayment

            .DepositTo = "Undeposited Funds" ' what the heck is that exactly?

            .Account = New _Key_Name_DisplayID(PayIntoAccountUID)
            .Customer = New _Key_Name(CustomerUID)

            .Date = DatePaid

            .Invoices = New List(Of _Invoice)
            lInvoice = New _Invoice()
            With lInvoice
                ' The whole amount goes to the one invoice, rounded to two decimal places before
                ' it is applied.
                .AmountApplied = Math.Round(AmountPaid, 2)
                .Type = "Service"
                .UID = ServiceInvoiceUID
            End With
            .Invoices.Add(lInvoice)

        End With

        Return SendWithUiLock(Form, PayrollFormat, "CustomerPayment", lPayment, False, "", outError, False, ReenableFormOnSuccess)

    End Function

    Public Function CreateAndPayServiceBill( _
            ByVal Form As Form, _
            ByVal PayrollFormat As enmPayrollFormat, _
            ByVal ServiceBill As _ServiceBillList.Item, _
            ByVal PayFromAccountUID As Guid, _
            ByRef outError As String, _
            Optional ByVal ReenableFormOnSuccess As Boolean = True) As Boolean

        Dim lResponseText As String = ""
        Dim lURI As String = ""
        Dim lReturn As Boolean

        ' The form-re-enable argument is False here, so the form is not handed back between the
        ' two sends. If this send fails, outError holds its error and no payment is attempted.
        If SendWithUiLock(Form, PayrollFormat, "ServiceBill", ServiceBill, False, lResponseText, outError, False, False) = False Then
            Return False
        End If
        ' A response ending in "/ServiceBill/abc" yields "abc". With no slash, LastIndexOf returns
        ' -1 and the whole text is kept.
        lURI = lResponseText.Substring(lResponseText.LastIndexOf("/") + 1)

        Dim lPurchase As _Bill = Nothing
        Dim lPayment As _SupplierPaymentList.Item = Nothing

        lPayment = New _SupplierPaymentList.Item
        With lPayment
            .Supplier = ServiceBill.Supplier
            .PayFrom = "Checking"
            .Account = New _Key_Name_DisplayID(PayFromAccountUID)
            ' The payment carries the bill's own date.
            .Date = ServiceBill.Date
            .DeliveryStatus = "Printed"
            .Lines = New List(Of _Bill)
            lPurchase = New _Bill()
            With lPurchase
                ' The amounts of all bill lines are added together. For each line, Total wins over
                ' TotalForeign; a line with neither adds nothing.
                For lIndex As Integer = 0 To ServiceBill.Lines.Count - 1
                    If ServiceBill.Lines(lIndex).Total IsNot Nothing Then
                        .AmountApplied += ServiceBill.Lines(lIndex).Total
                    ElseIf ServiceBill.Lines(lIndex).TotalForeign IsNot Nothing Then
                        .AmountApplied += ServiceBill.Lines(lIndex).TotalForeign
                    End If
                Next
                .Type = "Service"
                ' New Guid throws if the extracted text is not a GUID, and by then the bill has
                ' already been sent.
                .Purchase = New _Key_Number(New Guid(lURI))
            End With
            .Lines.Add(lPurchase)
        End With

        ' If this send fails, outError carries its error, and the bill sent earlier is not
        ' withdrawn here.
        lReturn = SendWithUiLock(Form, PayrollFormat, "SupplierPayment", lPayment, False, lResponseText, outError, False, ReenableFormOnSuccess)

        Return lReturn

    End Function

#End Region
End Module
End Namespace
