' Creates records through a remote API by way of SendWithUiLock and ExecuteWithFormLock, with
' endpoint paths and fixed field values taken from StringTable message texts. CreateEmployee runs
' a fixed sequence: it posts a new individual, takes the new UID from the tail of the response,
' fetches and edits that employee's payroll details and posts them back, then, if bank accounts
' are given, fetches, edits and posts the payment details. Any failing step shows its error and
' returns False, so each later step runs only after the earlier ones succeed. The super fund
' lookup reads the module-level _cachedSuperFunds and fills it if empty, so the list is shared
' across calls. The other functions each pass one prepared item to a single send call.
Imports Renci.SshNet.Sftp
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports System.Runtime.Serialization.Json
Imports SolriNia
Imports ObsaTo

Namespace WelroDex.MYOB
Partial Public Module modMYOBAPI

#Region " Private Declarations "
#End Region

#Region " Wage Employee Creation API "
#Region " Create an Employee "
    ''' <summary>
    ''' Returns True only when every step below succeeds. Form may be Nothing. When it is set and
    ''' ReenableFormOnSuccess is True, the wait cursor is cleared and the form is enabled on every
    ''' exit, failures included. outSuperFundNotFound is written only when a super fund name finds
    ''' no match; otherwise it keeps whatever the caller passed in.
    ''' </summary>
    Public Function CreateEmployee(ByVal Form As System.Windows.Forms.Form,
                                   ByVal PayrollFormat As enmPayrollFormat,
                                   ByVal StartDate As Date?,
                                   ByVal HourlyRate As Single,
                                   ByVal ContactDetails As ObsaTo.Core.FlareEmployeeContactDetails,
                                   ByVal BankDetails As List(Of ObsaTo.Core.FlareEmployeeBankAccount),
                                   ByVal TaxDetails As ObsaTo.Core.FlareEmployeeTaxDetails,
                                   ByVal SuperDetails As ObsaTo.Core.FlareEmployeeSuperDetails,
                                   ByRef outMYOBEmployeeId As String,
                                   ByRef outSuperFundNotFound As String,
                                   Optional ReenableFormOnSuccess As Boolean = True) As Boolean
        Dim strResponse As String = ""
        Dim strError As String = ""

        ' Only ContactDetails is checked for Nothing here. TaxDetails, SuperDetails and
        ' BankDetails are dereferenced later without a check, so passing Nothing for any of them
        ' throws.
        If ContactDetails Is Nothing Then
            Call MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(268298), MsgBoxStyle.OkOnly, Nothing)
            If Form IsNot Nothing Then
                If ReenableFormOnSuccess Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return False
        End If

        Dim objEmployee As New _EmployeeList.Item
        objEmployee.IsIndividual = True
        objEmployee.FirstName = ContactDetails.firstName
        objEmployee.LastName = ContactDetails.lastName

        Dim strAddress As String = ContactDetails.addressLine1
        If ContactDetails.addressLine2 <> "" Then
            strAddress &= If(strAddress = "", "", StringTable.StringTable.GetMessageText(4832)) & ContactDetails.addressLine2
        End If

        ' An address is attached only when at least one of street, city, state, postcode or mobile
        ' is non-empty. The mobile number goes into Phone1 of that same address.
        If strAddress <> "" OrElse ContactDetails.city <> "" OrElse
            ContactDetails.state <> "" OrElse ContactDetails.postalCode <> "" OrElse
            ContactDetails.mobilePhone <> "" Then
            Dim objAddress As New _Address
            If strAddress <> "" Then
                objAddress.Street = strAddress
            End If
            If ContactDetails.city <> "" Then
                objAddress.City = ContactDetails.city
            End If
            If ContactDetails.state <> "" Then
                objAddress.State = ContactDetails.state
            End If
            If ContactDetails.postalCode <> "" Then
                objAddress.PostCode = ContactDetails.postalCode
            End If
            If ContactDetails.mobilePhone <> "" Then
                objAddress.Phone1 = ContactDetails.mobilePhone
            End If

            objEmployee.Addresses = New List(Of _Address)
            objEmployee.Addresses.Add(objAddress)
        End If

        ' The new employee must exist first, because every later request is addressed by the UID
        ' taken from this response.
        Dim blnResult As Boolean = SendWithUiLock(Of _EmployeeList.Item)(Form, PayrollFormat, StringTable.StringTable.GetMessageText(267518), objEmployee, False, strResponse, strError, False, True)
        If blnResult = False Then
            Call MessageDialogs.MessageBoxCompat.ShowMessage(Form, strError, MsgBoxStyle.OkOnly, Nothing)
            If Form IsNot Nothing Then
                If ReenableFormOnSuccess Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return False
        End If

        ' The UID is the text after the last "/". For example, "a/b/c" gives "c". A response
        ' ending in "/" gives an empty UID.
        Dim strResponseParts As String() = strResponse.Split("/"c)
        Dim strEmployeeUID As String = strResponseParts(strResponseParts.Count - 1)

        Dim objPayrollDetails As _EmployeePayrollDetailsList = Nothing
        ' The payroll details path is the text of message 268454, then the UID, then the text of
        ' message 32296. The fetched object is edited and sent back, so fields not set below keep
        ' their fetched values.
        If ExecuteWithFormLock(Of _EmployeePayrollDetailsList)(Form, PayrollFormat, StringTable.StringTable.GetMessageText(267628), StringTable.StringTable.GetMessageText(268454) & strEmployeeUID & StringTable.StringTable.GetMessageText(32296), False, objPayrollDetails, strError, False, False) = False Then
            Call MessageDialogs.MessageBoxCompat.ShowMessage(Form, strError, MsgBoxStyle.OkOnly, Nothing)
            If Form IsNot Nothing Then
                If ReenableFormOnSuccess Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return False
        End If

        Dim lstWageCategories As New List(Of _WageCategoryList.Item)
        ' The wage categories are fetched fresh on each call and are not cached, unlike the super
        ' funds.
        If GetWagePayrollCategories(Form, PayrollFormat, lstWageCategories, strError, True) = False Then
            Call MessageDialogs.MessageBoxCompat.ShowMessage(Form, strError, MsgBoxStyle.OkOnly, Nothing)
            If Form IsNot Nothing Then
                If ReenableFormOnSuccess Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return False
        End If

        ' The message text must parse as a Guid, or this constructor throws. When no category
        ' matches, this object stays unused.
        Dim objCategory As New _Key_Name_Type(New Guid(StringTable.StringTable.GetMessageText(184542)))
        Dim blnCatFound As Boolean = False
        ' First pass: requires a name match together with the wage type, a RegularRateMultiplier
        ' of exactly 1 and the pay-rate text. The first match wins.
        For i As Integer = 0 To lstWageCategories.Count - 1
            If lstWageCategories(i).Name = StringTable.StringTable.GetMessageText(143210) AndAlso
                lstWageCategories(i).WageType = StringTable.StringTable.GetMessageText(158644) AndAlso
                lstWageCategories(i).HourlyDetails IsNot Nothing AndAlso
                lstWageCategories(i).HourlyDetails.RegularRateMultiplier = 1 AndAlso
                lstWageCategories(i).HourlyDetails.PayRate = StringTable.StringTable.GetMessageText(268516) Then
                objCategory.Name = lstWageCategories(i).Name
                objCategory.Type = lstWageCategories(i).Type
                objCategory.UID = lstWageCategories(i).UID
                objCategory.URI = lstWageCategories(i).URI

                blnCatFound = True
                Exit For
            End If
        Next i

        ' Second pass: drops the name test and keeps the other three conditions, so any hourly
        ' category at multiplier 1 with that pay rate is accepted.
        If blnCatFound = False Then
            For i As Integer = 0 To lstWageCategories.Count - 1
                If lstWageCategories(i).WageType = StringTable.StringTable.GetMessageText(158644) AndAlso
                    lstWageCategories(i).HourlyDetails IsNot Nothing AndAlso
                    lstWageCategories(i).HourlyDetails.RegularRateMultiplier = 1 AndAlso
                    lstWageCategories(i).HourlyDetails.PayRate = StringTable.StringTable.GetMessageText(268516) Then
                    objCategory.Name = lstWageCategories(i).Name
                    objCategory.Type = lstWageCategories(i).Type
                    objCategory.UID = lstWageCategories(i).UID
                    objCategory.URI = lstWageCategories(i).URI

                    blnCatFound = True
                    Exit For

                End If
            Next i
        End If

        ' Assumes the fetched payroll list holds at least one item; an empty list throws here.
        Dim objPayrollDetailsItem As _EmployeePayrollDetailsList.Item = objPayrollDetails.Items(0)
        ' The first three texts each map to their own basis and status pair. Six further texts all
        ' map to PartTime and Terminated, and any unmatched value, including an empty one, gets
        ' FullTime and Other.
        Select Case TaxDetails.employmentBasis
            Case StringTable.StringTable.GetMessageText(268542)
                objPayrollDetailsItem.EmploymentBasis = enmEmploymentBasis.FullTime.ToString
                objPayrollDetailsItem.EmploymentStatus = enmEmploymentStatus.Active.ToString
            Case StringTable.StringTable.GetMessageText(268562)
                objPayrollDetailsItem.EmploymentBasis = enmEmploymentBasis.FullTime.ToString
                objPayrollDetailsItem.EmploymentStatus = enmEmploymentStatus.Retired.ToString
            Case StringTable.StringTable.GetMessageText(268578)
                objPayrollDetailsItem.EmploymentBasis = enmEmploymentBasis.Casual.ToString
                objPayrollDetailsItem.EmploymentStatus = enmEmploymentStatus.Terminated.ToString
            Case StringTable.StringTable.GetMessageText(268602), StringTable.StringTable.GetMessageText(268640), StringTable.StringTable.GetMessageText(268672), StringTable.StringTable.GetMessageText(268694), StringTable.StringTable.GetMessageText(268718), StringTable.StringTable.GetMessageText(268756)
                objPayrollDetailsItem.EmploymentBasis = enmEmploymentBasis.PartTime.ToString
                objPayrollDetailsItem.EmploymentStatus = enmEmploymentStatus.Terminated.ToString
            Case Else
                objPayrollDetailsItem.EmploymentBasis = enmEmploymentBasis.FullTime.ToString
                objPayrollDetailsItem.EmploymentStatus = enmEmploymentStatus.Other.ToString
        End Select

        objPayrollDetailsItem.DateOfBirth = ContactDetails.dateOfBirth
        ' A start date is sent only if it has a value that is not the default Date. Otherwise the
        ' fetched start date is left as it was.
        If StartDate.HasValue = True Then
            If Not StartDate = New Date Then
                objPayrollDetailsItem.StartDate = StartDate.Value
            End If
        End If

        If ContactDetails.email <> "" Then
            ' Every occurrence of the text of message 89182 is removed from the email before it is
            ' used as the payslip address.
            objPayrollDetailsItem.PaySlipEmail = ContactDetails.email.Replace(StringTable.StringTable.GetMessageText(89182), "")
        End If
        objPayrollDetailsItem.PaySlipDelivery = StringTable.StringTable.GetMessageText(268778)
        ' A rate of zero or below leaves the fetched hourly rate unchanged.
        If HourlyRate > 0 Then
            objPayrollDetailsItem.Wage.HourlyRate = HourlyRate
        End If

        ' With no matched category, the pay basis is set to a different text and no category is
        ' added. With a match, the category is appended to the fetched WageCategories list.
        If blnCatFound = False Then
            objPayrollDetailsItem.Wage.PayBasis = StringTable.StringTable.GetMessageText(167790)
        Else
            objPayrollDetailsItem.Wage.PayBasis = StringTable.StringTable.GetMessageText(158644)
            objPayrollDetailsItem.Wage.WageCategories.Add(objCategory)
        End If

        ' Only the first super record is used; any others are ignored.
        If SuperDetails.superRecords.Count > 0 Then
            ' The fund list is fetched only while the module cache is Nothing. After a successful
            ' fetch, later calls reuse it without refreshing.
            If _cachedSuperFunds Is Nothing Then
                If GetSuperFunds(Form, PayrollFormat, _cachedSuperFunds, strError, False) = False Then
                    Call MessageDialogs.MessageBoxCompat.ShowMessage(Form, strError, MsgBoxStyle.OkOnly, Nothing)
                    If Form IsNot Nothing Then
                        If ReenableFormOnSuccess Then
                            Form.UseWaitCursor = False
                            Form.Enabled = True
                        End If
                    End If

                    Return False
                End If
            End If

            ' Names are compared in upper case with every occurrence of the text of message 4832
            ' removed from both sides. The comparison is exact after that and stops at the first
            ' match.
            Dim strSearchSuperName As String = SuperDetails.superRecords(0).fundName.ToUpper.Replace(StringTable.StringTable.GetMessageText(4832), "")
            Dim blnFound As Boolean = False
            For i As Integer = 0 To _cachedSuperFunds.Count - 1
                If _cachedSuperFunds(i).Name.ToString.ToUpper.Replace(StringTable.StringTable.GetMessageText(4832), "") = strSearchSuperName Then
                    objPayrollDetailsItem.Superannuation.SuperannuationFund.UID = _cachedSuperFunds(i).UID
                    blnFound = True

                    Exit For
                End If
            Next i

            ' An unmatched fund does not stop the employee from being created. Its fund UID stays
            ' as fetched, and the caller receives the employee's name and the searched fund name
            ' in outSuperFundNotFound.
            If blnFound = False Then
                outSuperFundNotFound = objEmployee.FirstName & StringTable.StringTable.GetMessageText(4832) & objEmployee.LastName & StringTable.StringTable.GetMessageText(5448) & strSearchSuperName
            End If

            ' The membership number is trimmed and sent only if it is not blank after trimming.
            If SuperDetails.superRecords(0).memberNumber.Trim <> "" Then
                objPayrollDetailsItem.Superannuation.EmployeeMembershipNumber = SuperDetails.superRecords(0).memberNumber.Trim
            End If
        End If

        ' A value of at least nine characters after trimming is sent as three groups of three
        ' joined by the separator text, so anything past the ninth character is dropped. A
        ' shorter value is sent as trimmed.
        If TaxDetails.tfn.Trim.Length >= 9 Then
            objPayrollDetailsItem.Tax.TaxFileNumber = TaxDetails.tfn.Trim.Substring(0, 3) & StringTable.StringTable.GetMessageText(4832) & TaxDetails.tfn.Trim.Substring(3, 3) & StringTable.StringTable.GetMessageText(4832) & TaxDetails.tfn.Trim.Substring(6, 3)
        ElseIf TaxDetails.tfn.Trim <> "" Then
            objPayrollDetailsItem.Tax.TaxFileNumber = TaxDetails.tfn.Trim
        End If

        objPayrollDetailsItem = Nothing

        ' The payroll details are posted to the text of message 268232 followed by the item's own
        ' UID. This overwrites strResponse, which is no longer needed once the employee UID has
        ' been taken.
        blnResult = SendWithUiLock(Of _EmployeePayrollDetailsList.Item)(Form, PayrollFormat, StringTable.StringTable.GetMessageText(268232) & objPayrollDetails.Items(0).UID.ToString, objPayrollDetails.Items(0), False, strResponse, strError, True, True)
        If blnResult = False Then
            Call MessageDialogs.MessageBoxCompat.ShowMessage(Form, strError, MsgBoxStyle.OkOnly, Nothing)
            If Form IsNot Nothing Then
                If ReenableFormOnSuccess Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return False
        End If

        ' Payment details are fetched and posted only when at least one bank account is supplied.
        ' With an empty list, blnResult still holds the True from the payroll post.
        If BankDetails.Count > 0 Then
            Dim objPaymentDetails As _EmployeePaymentDetailsList = Nothing
            If ExecuteWithFormLock(Of _EmployeePaymentDetailsList)(Form, PayrollFormat, StringTable.StringTable.GetMessageText(268804), StringTable.StringTable.GetMessageText(268454) & strEmployeeUID & StringTable.StringTable.GetMessageText(32296), False, objPaymentDetails, strError, False, False) = False Then
                Call MessageDialogs.MessageBoxCompat.ShowMessage(Form, strError, MsgBoxStyle.OkOnly, Nothing)
                If Form IsNot Nothing Then
                    If ReenableFormOnSuccess Then
                        Form.UseWaitCursor = False
                        Form.Enabled = True
                    End If
                End If

                Return False
            End If

            Dim objPaymentDetailsItem As _EmployeePaymentDetailsList.Item = objPaymentDetails.Items(0)
            Dim objAccount As New _BankAccount

            ' Only the first supplied bank account is used.
            With BankDetails(0)
                objAccount.BankAccountName = .bankAccountName
                ' Every occurrence of two separator texts is removed before parsing. The remaining
                ' text must parse as an Integer or the method stops with a message.
                Dim strBSB As String = .bankAccountBsb.Replace(StringTable.StringTable.GetMessageText(25248), "").Replace(StringTable.StringTable.GetMessageText(4832), "")
                Dim intBSB As Integer
                If Integer.TryParse(strBSB, intBSB) = False Then
                    Call MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(268868), MsgBoxStyle.OkOnly, Nothing)
                    If Form IsNot Nothing Then
                        If ReenableFormOnSuccess Then
                            Form.UseWaitCursor = False
                            Form.Enabled = True
                        End If
                    End If

                    Return False
                End If

                ' Parsing drops leading zeros, so "012345" becomes 12345. The final text is
                ' whatever Format produces from that number with the pattern in message 133038.
                strBSB = Format(intBSB, StringTable.StringTable.GetMessageText(133038))
                ' The formatted text is split after its third character, and the text of message
                ' 25248 is inserted at that point. Substring(0, 3) throws if the formatted text is
                ' shorter than three characters.
                objAccount.BSBNumber = strBSB.Substring(0, 3) & StringTable.StringTable.GetMessageText(25248) & strBSB.Substring(3)
                objAccount.BankAccountNumber = .bankAccountNumber
            End With

            objAccount.Unit = StringTable.StringTable.GetMessageText(268894)
            ' The single account is given a value of 100, in the unit named by message 268894.
            objAccount.Value = 100

            objPaymentDetailsItem.BankAccounts = New List(Of _BankAccount)
            objPaymentDetailsItem.BankAccounts.Add(objAccount)
            objPaymentDetailsItem.PaymentMethod = StringTable.StringTable.GetMessageText(268912)
            objPaymentDetailsItem = Nothing

            ' Posted to the text of message 268936 followed by the employee UID taken from the
            ' first response.
            blnResult = SendWithUiLock(Of _EmployeePaymentDetailsList.Item)(Form, PayrollFormat, StringTable.StringTable.GetMessageText(268936) & strEmployeeUID, objPaymentDetails.Items(0), False, strResponse, strError, True, True)
            If blnResult = False Then
                Call MessageDialogs.MessageBoxCompat.ShowMessage(Form, strError, MsgBoxStyle.OkOnly, Nothing)
                If Form IsNot Nothing Then
                    If ReenableFormOnSuccess Then
                        Form.UseWaitCursor = False
                        Form.Enabled = True
                    End If
                End If

                Return False
            End If
        End If

        ' Every failure returned earlier, so reaching this point means all requested steps
        ' succeeded and blnResult is True.
        If Form IsNot Nothing Then
            If ReenableFormOnSuccess Then
                Form.UseWaitCursor = False
                Form.Enabled = True
            End If
        End If

        Return blnResult
    End Function
#End Region

#Region " Create a Timesheet "
    Public Function CreateTimesheet(ByVal Form As System.Windows.Forms.Form,
                                    ByVal PayrollFormat As enmPayrollFormat,
                                    ByVal URI As String,
                                    ByVal Timesheet As _TimesheetList.Item,
                                    ByRef outError As String,
                                    Optional ReenableFormOnSuccess As Boolean = True) As Boolean
        ' The path sent is URI with its first GetStringLength(CompanyUrl) + 1 characters removed.
        ' For example, if that length is 30, the path starts at index 31. The literal "" in the
        ' response slot means the response text is discarded.
        Return SendWithUiLock(Of _TimesheetList.Item)(Form, PayrollFormat, URI.Substring(GetStringLength(CompanyUrl) + 1), Timesheet, False, "", outError, True, ReenableFormOnSuccess)
    End Function
#End Region

#Region " Create a Customer "
    Public Function CreateCustomer(ByVal Form As System.Windows.Forms.Form,
                                     ByVal PayrollFormat As enmPayrollFormat,
                                     ByVal Customer As _CustomerList.Item,
                                     ByRef outError As String,
                                     Optional ReenableFormOnSuccess As Boolean = True) As Boolean
        ' Posts the customer to the endpoint in message 267380. The response text is discarded,
        ' and only success and outError reach the caller.
        Return SendWithUiLock(Of _CustomerList.Item)(Form, PayrollFormat, StringTable.StringTable.GetMessageText(267380), Customer, False, "", outError, False, ReenableFormOnSuccess)
    End Function
#End Region

#Region " Create a Spend Money Transaction "
    Public Function CreateSpendMoneyTxn(ByVal Form As System.Windows.Forms.Form,
                                     ByVal PayrollFormat As enmPayrollFormat,
                                     ByVal SpendMoneyTxn As _SpendMoneyTxnList.Item,
                                     ByRef outError As String,
                                     Optional ReenableFormOnSuccess As Boolean = True) As Boolean
        ' Same pattern as CreateCustomer, but with the spend-money item type and the endpoint in
        ' message 266430.
        Return SendWithUiLock(Of _SpendMoneyTxnList.Item)(Form, PayrollFormat, StringTable.StringTable.GetMessageText(266430), SpendMoneyTxn, False, "", outError, False, ReenableFormOnSuccess)
    End Function
#End Region

#Region " Create a Receive Money Transaction "
    Public Function CreateReceiveMoneyTxn(ByVal Form As System.Windows.Forms.Form,
                                     ByVal PayrollFormat As enmPayrollFormat,
                                     ByVal ReceiveMoneyTxn As _ReceiveMoneyTxnList.Item,
                                     ByRef outError As String,
                                     Optional ReenableFormOnSuccess As Boolean = True) As Boolean
        ' Same pattern again, with the receive-money item type and the endpoint in message 266476.
        Return SendWithUiLock(Of _ReceiveMoneyTxnList.Item)(Form, PayrollFormat, StringTable.StringTable.GetMessageText(266476), ReceiveMoneyTxn, False, "", outError, False, ReenableFormOnSuccess)
    End Function
#End Region

#Region " Create a Service/Item Sale Invoice "
    Public Function CreateServiceInvoice(ByVal Form As System.Windows.Forms.Form,
                                     ByVal PayrollFormat As enmPayrollFormat,
                                     ByVal ServiceInvoice As _ServiceInvoiceList.Item,
                                     ByRef outInvoiceUID As System.Guid,
                                     ByRef outError As String,
                                     Optional ReenableFormOnSuccess As Boolean = True) As Boolean
        Dim strResponse As String = ""

        ' ReenableFormOnSuccess is passed on as given.
        If SendWithUiLock(Of _ServiceInvoiceList.Item)(Form, PayrollFormat, StringTable.StringTable.GetMessageText(266686), ServiceInvoice, False, strResponse, outError, False, ReenableFormOnSuccess) = False Then Return False
        ' The UID is the text after the last occurrence of message 17368. If that text is absent,
        ' LastIndexOf gives -1, so the whole response is parsed. New Guid throws if the extracted
        ' text is not in Guid format.
        outInvoiceUID = New Guid(strResponse.Substring(strResponse.LastIndexOf(StringTable.StringTable.GetMessageText(17368)) + 1))

        Return True
    End Function
#End Region
#End Region

End Module
End Namespace
