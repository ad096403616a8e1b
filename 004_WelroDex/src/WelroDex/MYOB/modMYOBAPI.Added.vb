Namespace WelroDex.MYOB
    Partial Public Module modMYOBAPI

        ' Resources of the accounting API that the sales calls read, update and delete; a record's
        ' UID follows the trailing slash.
        Private Const APIGET_SALES_RECEIVE_MONEY_TXN As String = "Banking/ReceiveMoneyTxn"
        Private Const APIGET_SALES_CUSTOMERPAYMENT As String = "Sale/CustomerPayment"
        Private Const APIGET_SALES_SERVICEINVOICE As String = "Sale/Invoice/Service"
        Private Const APIUPDATE_SALES_SERVICEINVOICE As String = "Sale/Invoice/Service/"
        Private Const APIDELETE_SALES_SERVICEINVOICE As String = "Sale/Invoice/Service/"
        Private Const APIDELETE_SALES_CUSTOMERPAYMENT As String = "Sale/CustomerPayment/"

        ''' <summary>Employment basis written to a payroll details record (the name is the value sent).</summary>
        Private Enum enmEmploymentBasis
            FullTime
            PartTime
            Casual
        End Enum

        ''' <summary>Employment status written beside the basis.</summary>
        Private Enum enmEmploymentStatus
            Active
            Retired
            Terminated
            Other
        End Enum

        ''' <summary>
        ''' Gets a fresh access token through the sign-in loop of EnsureAuthenticated and records when
        ''' it was got. On failure sError says so and the call that needed the token stops.
        ''' </summary>
        Private Function GetUpToDateToken(ByVal fOwner As Form, ByRef sError As String) As Boolean
            If Not EnsureAuthenticated(fOwner) Then
                sError = "No access token could be got for the accounting API."
                Return False
            End If
            LastTokenTime = Now
            Return True
        End Function

    End Module
End Namespace
