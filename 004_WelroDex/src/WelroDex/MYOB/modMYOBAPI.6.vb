' Fetches MYOB sales records (receive-money transactions, customer payments and service invoices)
' by date range, invoice UID or tracker ID, and updates or deletes single service invoices and
' customer payments. Every GET function builds an OData $filter query and hands it to
' ExecuteWithFormLock. It appends that page's Items to a fresh output list, then keeps requesting
' while the response carries a NextPageLink. Paging calls pass False in the argument slot that the
' delete functions fill with ReenableFormOnSuccess, so the form stays locked between pages; each
' GET re-enables it itself only after the last page. The update and delete functions each make a
' single helper call and pass their re-enable flag straight through.
Option Explicit On

Namespace WelroDex.MYOB
    Partial Public Module modMYOBAPI

#Region "GET functions"

        ''' <summary>
        ''' Returns receive-money transactions whose Date falls between StartDate and EndDate, with
        ''' both ends inclusive through ge and le. Each bound is formatted as yyyy-MM-dd, so any
        ''' time of day on the arguments is dropped before it reaches the filter. Returns False as
        ''' soon as any page request fails, leaving outError as ExecuteWithFormLock set it; True
        ''' means every page was fetched.
        ''' </summary>
        Public Function GetReceiveMoneyTxns(Form As Form,
                                             PayrollFormat As modEnums.enmPayrollFormat,
                                             StartDate As DateTime,
                                             EndDate As DateTime,
                                             ByRef outTransactions As List(Of _ReceiveMoneyTxnList.Item),
                                             ByRef outError As String,
                                             Optional ReenableFormOnSuccess As Boolean = True) As Boolean

            ' One response object is reused for every page. The loop condition reads its
            ' NextPageLink after each request, so the loop ends only when a response leaves that
            ' link as Nothing.
            Dim returnTransactions As New _ReceiveMoneyTxnList
            ' Holds the query text for the following page, rebuilt from each response's
            ' NextPageLink.
            Dim nextLink As String

            ' The output list is replaced before the first request, so anything the caller passed
            ' in is discarded. If a later page fails, the list still holds the pages gathered
            ' before the failure.
            outTransactions = New List(Of _ReceiveMoneyTxnList.Item)

            'get initial transactions
            If Not ExecuteWithFormLock(Form,
                                       PayrollFormat,
                                       APIGET_SALES_RECEIVE_MONEY_TXN,
                                       "?$filter=Date ge datetime'" & Format(StartDate, "yyyy-MM-dd") & "' and Date le datetime'" & Format(EndDate, "yyyy-MM-dd") & "'",
                                       False,
                                       returnTransactions,
                                       outError,
                                       False,
                                       False) Then Return False

            ' The first page is added before the loop, so a result that fits in one page needs no
            ' further request.
            outTransactions.AddRange(returnTransactions.Items)

            ' The next query is cut from the NextPageLink text at the last "$skip=" marker. If the
            ' marker is absent, LastIndexOf returns -1, the start index becomes 0, and the whole
            ' link text is passed as the query.
            Do While returnTransactions.NextPageLink IsNot Nothing
                'there are more transactions to get

                'we have not got all transactions... change filter
                nextLink = returnTransactions.NextPageLink.ToString().Substring(returnTransactions.NextPageLink.ToString().LastIndexOf("$skip=") + 1)

                ' Same endpoint and flags as the first request; only the query changes, so the
                ' re-enable slot stays False until all pages are in.
                If Not ExecuteWithFormLock(Form,
                                           PayrollFormat,
                                           APIGET_SALES_RECEIVE_MONEY_TXN,
                                           nextLink,
                                           False,
                                           returnTransactions,
                                           outError,
                                           False,
                                           False) Then Return False

                ' Pages are appended in the order received, so output order follows the service's
                ' paging order.
                outTransactions.AddRange(returnTransactions.Items)

            Loop

            ' Reached only after every page succeeded. Failure paths return earlier and leave the
            ' form in whatever state ExecuteWithFormLock set.
            If ReenableFormOnSuccess Then
                ' A Nothing form is skipped here rather than dereferenced.
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            ' True with an empty list is possible when the filter matches nothing.
            Return True

        End Function

        ''' <summary>
        ''' Collects customer payments dated within an inclusive StartDate to EndDate range, with
        ''' bounds cut to yyyy-MM-dd, paging the same way as the receive-money query.
        ''' </summary>
        Public Function GetCustomerPayments(Form As Form,
                                             PayrollFormat As modEnums.enmPayrollFormat,
                                             StartDate As DateTime,
                                             EndDate As DateTime,
                                             ByRef outPayments As List(Of _CustomerPaymentList.Item),
                                             ByRef outError As String,
                                             Optional ReenableFormOnSuccess As Boolean = True) As Boolean

            Dim returnPayments As New _CustomerPaymentList
            Dim nextLink As String

            ' A fresh list each call; on failure it keeps the pages appended so far.
            outPayments = New List(Of _CustomerPaymentList.Item)

            'get initial payments
            If Not ExecuteWithFormLock(Form,
                                       PayrollFormat,
                                       APIGET_SALES_CUSTOMERPAYMENT,
                                       "?$filter=Date ge datetime'" & Format(StartDate, "yyyy-MM-dd") & "' and Date le datetime'" & Format(EndDate, "yyyy-MM-dd") & "'",
                                       False,
                                       returnPayments,
                                       outError,
                                       False,
                                       False) Then Return False

            outPayments.AddRange(returnPayments.Items)

            ' Repeats until a response carries no NextPageLink; each response overwrites
            ' returnPayments.
            Do While returnPayments.NextPageLink IsNot Nothing
                'there are more payments to get

                nextLink = returnPayments.NextPageLink.ToString().Substring(returnPayments.NextPageLink.ToString().LastIndexOf("$skip=") + 1)

                ' The re-enable slot is False so the form is not released between pages.
                If Not ExecuteWithFormLock(Form,
                                           PayrollFormat,
                                           APIGET_SALES_CUSTOMERPAYMENT,
                                           nextLink,
                                           False,
                                           returnPayments,
                                           outError,
                                           False,
                                           False) Then Return False

                outPayments.AddRange(returnPayments.Items)

            Loop

            ' Form unlocking happens here, once, after the final page.
            If ReenableFormOnSuccess Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True

        End Function

        ''' <summary>
        ''' Overload that selects payments by StoredTransactionUID instead of by date. The Guid
        ''' appears inside guid'...' in its default ToString form, which is 32 hex digits in
        ''' hyphen-separated groups.
        ''' </summary>
        Public Function GetCustomerPayments(Form As Form,
                                             PayrollFormat As modEnums.enmPayrollFormat,
                                             InvoiceUID As Guid,
                                             ByRef outPayments As List(Of _CustomerPaymentList.Item),
                                             ByRef outError As String,
                                             Optional ReenableFormOnSuccess As Boolean = True) As Boolean

            Dim returnPayments As New _CustomerPaymentList
            Dim nextLink As String

            outPayments = New List(Of _CustomerPaymentList.Item)

            'get initial payments
            If Not ExecuteWithFormLock(Form,
                                       PayrollFormat,
                                       APIGET_SALES_CUSTOMERPAYMENT,
                                       "?$filter=StoredTransactionUID eq guid'" & InvoiceUID.ToString & "'",
                                       False,
                                       returnPayments,
                                       outError,
                                       False,
                                       False) Then Return False

            ' Adds the first page; several payments against one invoice may span further pages.
            outPayments.AddRange(returnPayments.Items)

            ' Paging follows the same NextPageLink rule as the date-range overload.
            Do While returnPayments.NextPageLink IsNot Nothing
                'there are more payments to get

                nextLink = returnPayments.NextPageLink.ToString().Substring(returnPayments.NextPageLink.ToString().LastIndexOf("$skip=") + 1)

                If Not ExecuteWithFormLock(Form,
                                           PayrollFormat,
                                           APIGET_SALES_CUSTOMERPAYMENT,
                                           nextLink,
                                           False,
                                           returnPayments,
                                           outError,
                                           False,
                                           False) Then Return False

                outPayments.AddRange(returnPayments.Items)

            Loop

            ' Skipped when the caller wants to keep the form locked for later calls.
            If ReenableFormOnSuccess Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True

        End Function

        ''' <summary>
        ''' Looks up service invoices by TrackerInvoiceId, always under MYOB_WEB_AUTH_ONCE rather
        ''' than a format chosen by the caller. For example, an id of 1052 is concatenated as
        ''' decimal text to give "?$filter=TrackerInvoiceId eq 1052&amp;$top=1". The $top=1 limits
        ''' each page to one item.
        ''' </summary>
        Public Function GetServiceInvoiceByTrackerId(Form As Form,
                                                     TrackerInvoiceId As Long,
                                                     ByRef outServiceInvoices As List(Of _ServiceInvoiceList.Item),
                                                     ByRef outError As String,
                                                     Optional ReenableFormOnSuccess As Boolean = True) As Boolean

            Dim returnInvoices As New _ServiceInvoiceList
            Dim nextLink As String

            outServiceInvoices = New List(Of _ServiceInvoiceList.Item)

            'get initial Invoices
            If Not ExecuteWithFormLock(Form,
                                       modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE,
                                       APIGET_SALES_SERVICEINVOICE,
                                       "?$filter=TrackerInvoiceId eq " & TrackerInvoiceId & "&$top=1",
                                       False,
                                       returnInvoices,
                                       outError,
                                       False,
                                       False) Then Return False

            ' The next-page loop still runs, so the output can hold more than one item if a
            ' response supplies a NextPageLink.
            outServiceInvoices.AddRange(returnInvoices.Items)

            Do While returnInvoices.NextPageLink IsNot Nothing
                'there are more Invoices to get

                'we have not got all Invoices... change filter
                nextLink = returnInvoices.NextPageLink.ToString().Substring(returnInvoices.NextPageLink.ToString().LastIndexOf("$skip=") + 1)

                ' Uses the same fixed format as the first request so every page comes from the
                ' same source.
                If Not ExecuteWithFormLock(Form,
                                           modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE,
                                           APIGET_SALES_SERVICEINVOICE,
                                           nextLink,
                                           False,
                                           returnInvoices,
                                           outError,
                                           False,
                                           False) Then Return False

                outServiceInvoices.AddRange(returnInvoices.Items)

            Loop

            ' Only the success path reaches this unlock.
            If ReenableFormOnSuccess Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True

        End Function

        ''' <summary>
        ''' Fetches service invoices whose TrackerInvoiceId lies in an inclusive range, under the
        ''' fixed MYOB_WEB_AUTH_ONCE format. For example, 100 and 120 give
        ''' "?$filter=TrackerInvoiceId ge 100 and TrackerInvoiceId le 120". If From exceeds To, no
        ''' value can meet both conditions. No $top is sent, so the page size is left to the
        ''' service.
        ''' </summary>
        Public Function GetServiceInvoicesByTrackerIdRange(Form As Form,
                                                     FromTrackerInvoiceId As Long,
                                                     ToTrackerInvoiceId As Long,
                                                     ByRef outServiceInvoices As List(Of _ServiceInvoiceList.Item),
                                                     ByRef outError As String,
                                                     Optional ReenableFormOnSuccess As Boolean = True) As Boolean

            Dim returnInvoices As New _ServiceInvoiceList
            Dim nextLink As String

            ' Cleared up front so a failed call never returns stale invoices from the caller.
            outServiceInvoices = New List(Of _ServiceInvoiceList.Item)

            'get initial Invoices
            If Not ExecuteWithFormLock(Form,
                                       modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE,
                                       APIGET_SALES_SERVICEINVOICE,
                                       "?$filter=TrackerInvoiceId ge " & FromTrackerInvoiceId & " and TrackerInvoiceId le " & ToTrackerInvoiceId,
                                       False,
                                       returnInvoices,
                                       outError,
                                       False,
                                       False) Then Return False

            outServiceInvoices.AddRange(returnInvoices.Items)

            ' Keeps fetching until the last page, then falls through to the unlock.
            Do While returnInvoices.NextPageLink IsNot Nothing
                'there are more Invoices to get

                nextLink = returnInvoices.NextPageLink.ToString().Substring(returnInvoices.NextPageLink.ToString().LastIndexOf("$skip=") + 1)

                ' Fixed format again, matching the first request of this range query.
                If Not ExecuteWithFormLock(Form,
                                           modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE,
                                           APIGET_SALES_SERVICEINVOICE,
                                           nextLink,
                                           False,
                                           returnInvoices,
                                           outError,
                                           False,
                                           False) Then Return False

                outServiceInvoices.AddRange(returnInvoices.Items)

            Loop

            ' The form is released here only when ReenableFormOnSuccess is True.
            If ReenableFormOnSuccess Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True

        End Function

        ''' <summary>
        ''' Service invoices dated within an inclusive range. Unlike the tracker-ID lookups, this
        ''' uses the caller's PayrollFormat for every page.
        ''' </summary>
        Public Function GetServiceInvoices(Form As Form,
                                             PayrollFormat As modEnums.enmPayrollFormat,
                                             StartDate As DateTime,
                                             EndDate As DateTime,
                                             ByRef outServiceInvoices As List(Of _ServiceInvoiceList.Item),
                                             ByRef outError As String,
                                             Optional ReenableFormOnSuccess As Boolean = True) As Boolean

            Dim returnInvoices As New _ServiceInvoiceList
            Dim nextLink As String

            ' A new list each call; failed pages leave earlier results in place.
            outServiceInvoices = New List(Of _ServiceInvoiceList.Item)

            'get initial Invoices
            If Not ExecuteWithFormLock(Form,
                                       PayrollFormat,
                                       APIGET_SALES_SERVICEINVOICE,
                                       "?$filter=Date ge datetime'" & Format(StartDate, "yyyy-MM-dd") & "' and Date le datetime'" & Format(EndDate, "yyyy-MM-dd") & "'",
                                       False,
                                       returnInvoices,
                                       outError,
                                       False,
                                       False) Then Return False

            outServiceInvoices.AddRange(returnInvoices.Items)

            ' Loop exit depends entirely on the service ceasing to return NextPageLink.
            Do While returnInvoices.NextPageLink IsNot Nothing
                'there are more Invoices to get

                'we have not got all Invoices... change filter
                nextLink = returnInvoices.NextPageLink.ToString().Substring(returnInvoices.NextPageLink.ToString().LastIndexOf("$skip=") + 1)

                ' The caller's PayrollFormat is reused so all pages come through the same setting.
                If Not ExecuteWithFormLock(Form,
                                           PayrollFormat,
                                           APIGET_SALES_SERVICEINVOICE,
                                           nextLink,
                                           False,
                                           returnInvoices,
                                           outError,
                                           False,
                                           False) Then Return False

                outServiceInvoices.AddRange(returnInvoices.Items)

            Loop

            ' Unlock runs once after all pages, not after each request.
            If ReenableFormOnSuccess Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            ' Reports success only after the full set of pages is collected.
            Return True

        End Function

#End Region

#Region "UPDATE functions"

        ''' <summary>
        ''' Sends the invoice object to the update endpoint, appending the invoice's UID to the
        ''' path, so UID must identify the existing record being changed. Unlike the GETs,
        ''' ReenableFormOnSuccess is passed straight through, leaving SendWithUiLock to decide
        ''' whether the form is unlocked.
        ''' </summary>
        Public Function UpdateServiceInvoice(Form As Form,
                                             PayrollFormat As modEnums.enmPayrollFormat,
                                             ServiceInvoice As _ServiceInvoiceList.Item,
                                             ByRef outError As String,
                                             Optional ReenableFormOnSuccess As Boolean = True) As Boolean

            Return SendWithUiLock(Form,
                                  PayrollFormat,
                                  APIUPDATE_SALES_SERVICEINVOICE & ServiceInvoice.UID.ToString(),
                                  ServiceInvoice,
                                  False,
                                  "",
                                  outError,
                                  True,
                                  ReenableFormOnSuccess)

        End Function

        ''' <summary>
        ''' Deletes one service invoice by appending its UID to the delete endpoint and sending an
        ''' empty query. The final argument is True, where the GET calls pass False.
        ''' </summary>
        Public Function DeleteServiceInvoice(Form As Form,
                                             PayrollFormat As modEnums.enmPayrollFormat,
                                             InvoiceUID As Guid,
                                             ByRef outError As String,
                                             Optional ReenableFormOnSuccess As Boolean = True) As Boolean

            ' Exists only to fill the result-object argument ExecuteWithFormLock takes; nothing
            ' reads it afterward.
            Dim dummyResult As New _ServiceInvoiceList.Item

            Return ExecuteWithFormLock(Form,
                                       PayrollFormat,
                                       APIDELETE_SALES_SERVICEINVOICE & InvoiceUID.ToString(),
                                       "",
                                       False,
                                       dummyResult,
                                       outError,
                                       ReenableFormOnSuccess,
                                       True)

        End Function

        ''' <summary>
        ''' Deletes one customer payment by UID in a single call. It mirrors DeleteServiceInvoice,
        ''' including the empty query and the pass-through re-enable flag.
        ''' </summary>
        Public Function DeleteCustomerPayment(Form As Form,
                                             PayrollFormat As modEnums.enmPayrollFormat,
                                             PaymentUID As Guid,
                                             ByRef outError As String,
                                             Optional ReenableFormOnSuccess As Boolean = True) As Boolean

            ' A placeholder result object of the payment type; the delete's outcome is carried
            ' only by the Boolean and outError.
            Dim dummyResult As New _CustomerPaymentList.Item

            Return ExecuteWithFormLock(Form,
                                       PayrollFormat,
                                       APIDELETE_SALES_CUSTOMERPAYMENT & PaymentUID.ToString(),
                                       "",
                                       False,
                                       dummyResult,
                                       outError,
                                       ReenableFormOnSuccess,
                                       True)

        End Function

#End Region

    End Module
End Namespace
