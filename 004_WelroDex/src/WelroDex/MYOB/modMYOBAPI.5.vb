' Fetches superannuation funds, accounts, tax codes, suppliers, supplier payments and spend-money
' transactions through ExecuteWithFormLock. Each call passes the form, payroll format, an endpoint
' path, a query string and a result object for the call to fill. List fetches page through
' results: they make a first request, append its Items, then cut NextPageLink down to its query
' string and request again until no next link remains. Paging requests pass False for the
' re-enable argument, so the form is re-enabled only after the last page, and only when
' ReenableFormOnSuccess is True. Single-item lookups filter by an encoded name and take the first
' match.
Imports System.Web
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports WelroDex.MYOB

Namespace WelroDex.MYOB
    Partial Public Module modMYOBAPI


        ''' <summary>
        ''' Collects every page of superannuation funds into outSuperFunds. The first request sends
        ''' an empty query string, so no filter is applied.
        ''' </summary>
        Public Function GetSuperFunds(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                  ByRef outSuperFunds As List(Of _SuperFundList.Item), ByRef outError As String, Optional ByVal ReenableFormOnSuccess As Boolean = True) As Boolean

            Dim sNext As String

            Dim strParams As String
            Dim oResult As _SuperFundList


            oResult = New _SuperFundList

            ' The list is created before any request, so a caller gets an empty list rather than
            ' Nothing when the first request fails. It keeps the earlier pages when a later one
            ' fails.
            outSuperFunds = New List(Of _SuperFundList.Item)

            strParams = ""
            ' The eighth argument is False here even when the caller asked for re-enabling, so the
            ' form is not released between pages; re-enabling happens once at the end.
            If ExecuteWithFormLock(Form, PayrollFormat, "Contact/Superannuation", strParams, False, oResult, outError, False, False) = False Then
                Return False
            End If

            outSuperFunds.AddRange(oResult.Items)

            If oResult.NextPageLink Is Nothing = False Then
                ' Only the text after the last "?" is kept. For example, a next link ending in
                ' "?$top=400&$skip=400" yields "$top=400&$skip=400". If the link had no "?",
                ' LastIndexOf gives -1 and the whole link is used.
                sNext = oResult.NextPageLink.ToString.Substring(oResult.NextPageLink.ToString.LastIndexOf("?") + 1)
                ' oResult is reused for every page, so the loop ends only because each request
                ' refills NextPageLink. A page without a next link sets it to Nothing.
                While oResult.NextPageLink Is Nothing = False

                    If ExecuteWithFormLock(Form, PayrollFormat, "Contact/Superannuation", sNext, False, oResult, outError, False, False) = False Then
                        Return False
                    End If

                    outSuperFunds.AddRange(oResult.Items)

                    ' When this page has no next link, sNext keeps its old value, but the loop
                    ' condition then fails and it is never sent.
                    If oResult.NextPageLink Is Nothing = False Then
                        sNext = oResult.NextPageLink.ToString.Substring(oResult.NextPageLink.ToString.LastIndexOf("?") + 1)
                    End If
                End While

            End If

            ' Reached only after all pages succeed. The early returns above skip this, so any
            ' re-enabling after a failure is left to ExecuteWithFormLock or the caller.
            If ReenableFormOnSuccess = True Then
                If Not Form Is Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True
        End Function

        ''' <summary>
        ''' Percent is replaced first so the escapes added later are not escaped again. A single
        ''' quote is doubled as an OData string-literal escape rather than percent-encoded. Example:
        ''' "Tom's A&amp;B" becomes "Tom''s%20A%26B".
        ''' </summary>
        Public Function ODataEncode(ByVal Unencoded As String) As String
            Return Unencoded.Replace("%", "%25").Replace(" ", "%20").Replace("&", "%26").Replace("+", "%2B").Replace("#", "%23").Replace("'", "''").Replace("=", "%3D")
        End Function

        Public Function GetAccount(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                   ByVal AccountName As String,
                                   ByRef outAccount As _AccountList.Item, ByRef outError As String, Optional ByVal ReenableFormOnSuccess As Boolean = True) As Boolean

            Dim oResult As _AccountList
            oResult = New _AccountList()

            ' This is a single request, so ReenableFormOnSuccess is passed straight through
            ' instead of being handled after a paging loop. The filter matches the Name field
            ' exactly.
            If ExecuteWithFormLock(Form, PayrollFormat, "Contact/Account", "$filter=Name eq '" & ODataEncode(AccountName) & "'", False, oResult, outError, ReenableFormOnSuccess, False) = False Then
                Return False
            End If

            ' When several accounts share the name, the first item returned wins and the rest are
            ' ignored.
            If oResult.Count > 0 Then
                outAccount = oResult.Items(0)
                Return True


            Else
                ' This message replaces any outError text; the name appears unencoded.
                outError = "No Account exists with name " & AccountName & "."
                Return False
            End If
        End Function


        Public Function GetTaxCode(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                   ByVal TaxCodeName As String,
                                   ByRef outTaxCode As _TaxCodeList.Item, ByRef outError As String, Optional ByVal ReenableFormOnSuccess As Boolean = True) As Boolean

            Dim oResult As _TaxCodeList
            oResult = New _TaxCodeList()

            ' The filter matches on the Code field, although the error text below calls it a name.
            If ExecuteWithFormLock(Form, PayrollFormat, "Contact/TaxCode", "$filter=Code eq '" & ODataEncode(TaxCodeName) & "'", False, oResult, outError, ReenableFormOnSuccess, False) = False Then
                Return False
            End If

            If oResult.Count > 0 Then
                outTaxCode = oResult.Items(0)
                Return True
            Else
                outError = "No TaxCode exists with name " & TaxCodeName & "."
                Return False
            End If
        End Function

        Public Function GetSuppliers(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                  ByRef outSuppliers As List(Of _SupplierList.Item), ByRef outError As String, Optional ByVal OverrideParameters As String = "", Optional ByVal ReenableFormOnSuccess As Boolean = True) As Boolean

            ' An empty OverrideParameters limits results to contacts flagged as suppliers. Any
            ' other value replaces that filter entirely, so callers must add the IsSupplier
            ' condition themselves if they need it.
            If OverrideParameters = "" Then
                Return GetSuppliersWithParameters(Form, PayrollFormat, "?$filter=IsSupplier eq true", outSuppliers, outError, ReenableFormOnSuccess)
            Else
                Return GetSuppliersWithParameters(Form, PayrollFormat, OverrideParameters, outSuppliers, outError, ReenableFormOnSuccess)
            End If
        End Function

        Public Function GetSupplier(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                   ByVal SupplierName As String,
                                   ByRef outSupplier As _SupplierList.Item, ByRef outError As String, Optional ByVal ReenableFormOnSuccess As Boolean = True) As Boolean

            Dim oResult As List(Of _SupplierList.Item)
            oResult = New List(Of _SupplierList.Item)

            'the below behaviour was changed as the SupplierName could not be found in MYOB since they also contain fine print usernames on the same text field
            If GetSuppliersWithParameters(Form, PayrollFormat, "?$filter=contains(CompanyName, '" & ODataEncode(SupplierName) & "')", oResult, outError, ReenableFormOnSuccess) = False Then
                Return False
            End If


            ' contains() can match several companies; every page is fetched, but only the first
            ' item of the combined list is returned.
            If oResult.Count > 0 Then
                outSupplier = oResult.Item(0)
                Return True
            Else
                outError = "No supplier exists with name " & SupplierName & "."
                Return False
            End If
        End Function

        ''' <summary>
        ''' Shared paging loop for supplier queries. Parameters is sent as given on the first
        ''' request, and later requests use only the query part of each NextPageLink. As in
        ''' GetSuperFunds, outSuppliers keeps pages already gathered if a later request fails.
        ''' </summary>
        Private Function GetSuppliersWithParameters(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Parameters As String, ByRef outSuppliers As List(Of _SupplierList.Item), ByRef outError As String, Optional ByVal ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim sNext As String, oResult As _SupplierList

            oResult = New _SupplierList()
            outSuppliers = New List(Of _SupplierList.Item)

            ' Paging requests always pass False here. The caller's ReenableFormOnSuccess is
            ' applied once, after the loop.
            If ExecuteWithFormLock(Form, PayrollFormat, "Contact/Supplier", Parameters, False, oResult, outError, False, False) = False Then
                Return False
            End If

            outSuppliers.AddRange(oResult.Items)

            If oResult.NextPageLink Is Nothing = False Then
                sNext = oResult.NextPageLink.ToString.Substring(oResult.NextPageLink.ToString.LastIndexOf("?") + 1)
                While oResult.NextPageLink Is Nothing = False

                    If ExecuteWithFormLock(Form, PayrollFormat, "Contact/Supplier", sNext, False, oResult, outError, False, False) = False Then
                        Return False
                    End If

                    outSuppliers.AddRange(oResult.Items)

                    If oResult.NextPageLink Is Nothing = False Then
                        sNext = oResult.NextPageLink.ToString.Substring(oResult.NextPageLink.ToString.LastIndexOf("?") + 1)
                    End If
                End While

            End If


            ' The form is unlocked only when it was supplied and the caller asked for it, and only
            ' after the last page.
            If ReenableFormOnSuccess = True Then
                If Not Form Is Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If


            Return True
        End Function

        ''' <summary>
        ''' Gathers every supplier payment whose Date falls within StartDate and EndDate, following
        ''' next-page links like the other list fetches.
        ''' </summary>
        Public Function GetSupplierPayments(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                           ByVal StartDate As Date,
                                           ByVal EndDate As Date,
                                           ByRef outPayments As List(Of _SupplierPaymentList.Item), ByRef outError As String, Optional ByVal ReenableFormOnSuccess As Boolean = True) As Boolean

            Dim sNext As String

            Dim strParams As String
            Dim oResult As _SupplierPaymentList

            oResult = New _SupplierPaymentList
            outPayments = New List(Of _SupplierPaymentList.Item)

            ' Both bounds are inclusive (ge and le). Formatting with yyyy-MM-dd drops any time of
            ' day, so a payment on EndDate is included whatever time EndDate carries.
            strParams = "?$filter=Date ge '" & Format(StartDate, "yyyy-MM-dd") & "' and Date le '" & Format(EndDate, "yyyy-MM-dd") & "'"
            If ExecuteWithFormLock(Form, PayrollFormat, "Banking/SupplierPayment", strParams, False, oResult, outError, False, False) = False Then
                Return False
            End If

            outPayments.AddRange(oResult.Items)


            If oResult.NextPageLink Is Nothing = False Then

                sNext = oResult.NextPageLink.ToString.Substring(oResult.NextPageLink.ToString.LastIndexOf("?") + 1)
                While oResult.NextPageLink Is Nothing = False

                    ' The success branch is nested here instead of returning early. When no next
                    ' link comes back, Exit While leaves the loop directly, which has the same
                    ' effect as the loop test in GetSuperFunds.
                    If ExecuteWithFormLock(Form, PayrollFormat, "Banking/SupplierPayment", sNext, False, oResult, outError, False, False) Then

                        outPayments.AddRange(oResult.Items)

                        If oResult.NextPageLink Is Nothing = False Then
                            sNext = oResult.NextPageLink.ToString.Substring(oResult.NextPageLink.ToString.LastIndexOf("?") + 1)
                        Else
                            Exit While
                        End If
                    Else
                        ' Returns with outError set by ExecuteWithFormLock and with the pages
                        ' gathered so far still in outPayments.
                        Return False
                    End If
                End While
            End If


            ' Reached after the last page or straight after the first request when there was only
            ' one page.
            If ReenableFormOnSuccess = True Then
                If Not Form Is Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True
        End Function

        ''' <summary>
        ''' Gathers spend-money transactions over an inclusive date range. The filter and paging are
        ''' the same as in GetSupplierPayments, against the Banking/SpendMoneyTxn endpoint.
        ''' </summary>
        Public Function GetSpendMoneyTxns(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                          ByVal StartDate As Date,
                                          ByVal EndDate As Date,
                                           ByRef outTransactions As List(Of _SpendMoneyTxnList.Item), ByRef outError As String, Optional ByVal ReenableFormOnSuccess As Boolean = True) As Boolean

            Dim sNext As String

            Dim strParams As String
            Dim oResult As _SpendMoneyTxnList

            oResult = New _SpendMoneyTxnList
            outTransactions = New List(Of _SpendMoneyTxnList.Item)

            strParams = "?$filter=Date ge '" & Format(StartDate, "yyyy-MM-dd") & "' and Date le '" & Format(EndDate, "yyyy-MM-dd") & "'"
            If ExecuteWithFormLock(Form, PayrollFormat, "Banking/SpendMoneyTxn", strParams, False, oResult, outError, False, False) = False Then
                Return False
            End If

            outTransactions.AddRange(oResult.Items)

            If oResult.NextPageLink Is Nothing = False Then
                sNext = oResult.NextPageLink.ToString.Substring(oResult.NextPageLink.ToString.LastIndexOf("?") + 1)
                While oResult.NextPageLink Is Nothing = False

                    ' Each page's items are appended before its next link is checked, so the final
                    ' page is never dropped.
                    If ExecuteWithFormLock(Form, PayrollFormat, "Banking/SpendMoneyTxn", sNext, False, oResult, outError, False, False) = True Then
                        outTransactions.AddRange(oResult.Items)
                        If oResult.NextPageLink Is Nothing = False Then
                            sNext = oResult.NextPageLink.ToString.Substring(oResult.NextPageLink.ToString.LastIndexOf("?") + 1)
                        Else
                            Exit While
                        End If
                    Else
                        ' A failed page ends the fetch at once, and outTransactions keeps only the
                        ' pages read before it.
                        Return False
                    End If
                End While
            End If

            ' The form is released only on full success and only when the caller did not ask to
            ' keep it locked.
            If ReenableFormOnSuccess = True Then
                If Not Form Is Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True
        End Function
    End Module
End Namespace
