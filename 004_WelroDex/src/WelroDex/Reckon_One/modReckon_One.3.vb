' Wraps the remote pay-run and employee endpoints behind Boolean-returning functions that put the
' response in ByRef outputs and failure text in outError. Every network call goes through
' SendApiRequest, which forwards to SendReportRequest except when a call that sets the v2 header
' is made while DisableChangesToDataOnServer is on; then it reports success without sending
' anything. GetPayRuns reads a list, pages through it and fetches one full record. The create,
' update and leave calls send a serialised payload. CreateEmployee chains three calls: it posts a
' new record, reads that record back by its returned id, then writes back an expanded record.
Imports System.Reflection
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session

Namespace WelroDex.Reckon_One
Partial Public Module modReckon_One

    ''' <summary>
    ''' Looks for a pay run whose name contains a fixed resource string and also StartDate formatted
    ''' with a resource format string. On the first match it fetches that run by Id, sets outPayRun
    ''' and outPayRunExists, and returns True. If nothing matches, or any request fails, it returns
    ''' False. outPayRunExists is never set to False here, so callers must set it before the call.
    ''' </summary>
    Public Function GetPayRuns(ByVal form As Form, ByVal StartDate As Date, ByRef outPayRun As PayRun, ByRef outPayRunExists As Boolean, ByRef outError As String) As Boolean
        Dim dataStr As String = ""
        If Not SendApiRequest(form,
                              CStr(GetStringResource(276940)),
                              CStr(GetStringResource(25018)),
                              dataStr,
                              False,
                              Nothing,
                              outError) Then
            Return False
        End If

        ' The first response is the unpaged list request. It is searched before any paging starts.
        Dim outPayRuns As List(Of PayRuns) = JSON_Deserialise(Of List(Of PayRuns))(dataStr)

        For index = 0 To outPayRuns.Count - 1
            If outPayRuns(index).PayRunName.Contains(CStr(GetStringResource(70954))) Then
                If outPayRuns(index).PayRunName.Contains(StartDate.ToString(CStr(GetStringResource(131112)))) Then
                    Dim payRunData As String = ""
                    ' The detail URL is the pay-run base path followed by the list entry's Id. The
                    ' result is deserialised into the full PayRun shape, not the summary PayRuns
                    ' shape.
                    If Not SendApiRequest(form,
                                          StringResources2.StringTable.GetMessageText(276974) & outPayRuns(index).Id,
                                          CStr(GetStringResource(25018)),
                                          payRunData,
                                          False,
                                          Nothing,
                                          outError) Then
                        Return False
                    End If
                    outPayRun = JSON_Deserialise(Of PayRun)(payRunData)
                    outPayRunExists = True
                    Return True
                End If
            End If
        Next

        ' Paging continues only if the response contains the marker string or the list holds
        ' exactly 50 entries. With 12 entries and no marker, the function stops here and returns
        ' False.
        If Not dataStr.Contains(StringResources2.StringTable.GetMessageText(276316)) AndAlso outPayRuns.Count <> 50 Then
            Return False
        End If

        ' skip begins at 50 because the first 50 entries have already been checked above.
        Dim getMore As Boolean = True
        Dim skip As Integer = 50

        Do While getMore
            ' This call uses the long positional overload. The trailing values fill
            ' throwsExceptions, maxRetries, retryCount and suppressNullKeyDisallow, in the order
            ' SendApiRequest declares them.
            If Not SendApiRequest(form,
                                  StringResources2.StringTable.GetMessageText(276940),
                                  StringResources2.StringTable.GetMessageText(25018),
                                  dataStr,
                                  False,
                                  Nothing,
                                  outError,
                                  False,
                                  1,
                                  skip,
                                  True) Then
                Return False
            End If

            outPayRuns = JSON_Deserialise(Of List(Of PayRuns))(dataStr)

            ' The next round runs only while the marker is present and the page holds 50 or more
            ' entries. For example, a full page of 50 with the marker moves skip from 50 to 100. A
            ' page of 30 clears getMore. That last page is still searched below before the loop
            ' ends.
            If dataStr.Contains(CStr(GetStringResource(276316))) AndAlso outPayRuns.Count >= 50 Then
                skip += 50
            Else
                getMore = False
            End If

            For payRunIndex = 0 To outPayRuns.Count - 1
                If outPayRuns(payRunIndex).PayRunName.Contains(CStr(GetStringResource(70954))) Then
                    If outPayRuns(payRunIndex).PayRunName.Contains(StartDate.ToString(CStr(GetStringResource(131112)))) Then
                        Dim payRunData As String = ""
                        If Not SendApiRequest(form,
                                              CStr(GetStringResource(276974)) & outPayRuns(payRunIndex).Id,
                                              CStr(GetStringResource(25018)),
                                              payRunData,
                                              False,
                                              Nothing,
                                              outError) Then
                            Return False
                        End If
                        outPayRun = JSON_Deserialise(Of PayRun)(payRunData)
                        outPayRunExists = True
                        Return True
                    End If
                End If
            Next
        Loop

        ' Reached only after the last page has been searched without a match.
        Return False

    End Function


    ''' <summary>
    ''' Creates a pay run by sending the caller's serialised PayRunData to the pay-run collection
    ''' URL with the v2 header set. The raw response text goes to outInfo. When server changes are
    ''' disabled, nothing is sent, outInfo is left as it was and the result is True.
    ''' </summary>
    Public Function CreatePayRun(ByVal form As Form, ByVal PayRunData As String, ByRef outInfo As String, ByRef outError As String) As Boolean
        If Not SendApiRequest(form,
                              CStr(GetStringResource(276940)),
                              CStr(GetStringResource(15884)),
                              outInfo,
                              True,
                              PayRunData,
                              outError) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Sends PayRunData to the URL for one pay run. The empty-string literal in the ByRef outInfo
    ''' slot means the response text is thrown away. Like the other v2 calls, it reports success
    ''' without sending while server changes are disabled.
    ''' </summary>
    Public Function UpdatePayRun(ByVal form As Form, ByVal PayRunID As String, ByVal PayRunData As String, ByRef outError As String) As Boolean
        If Not SendApiRequest(form,
                              CStr(GetStringResource(276974)) & PayRunID,
                              CStr(GetStringResource(25028)),
                              "",
                              True,
                              PayRunData,
                              outError) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' This delete does not set the v2 header, so SendApiRequest would not block it. The
    ''' DisableChangesToDataOnServer check is made here instead. PayRunID is ByRef but is never
    ''' reassigned.
    ''' </summary>
    Public Function DeletePayRun(ByVal form As Form, ByRef PayRunID As String, ByRef outError As String) As Boolean
        If DisableChangesToDataOnServer Then
            Return True
        Else
            If Not SendApiRequest(form,
                                  StringResources2.StringTable.GetMessageText(276974) & PayRunID,
                                  StringResources2.StringTable.GetMessageText(185458),
                                  "",
                                  False,
                                  Nothing,
                                  outError) Then Return False
        End If


        Return True
    End Function

    ''' <summary>
    ''' The URL is built as pay-run base, run ID, a resource path segment, employee ID, then a
    ''' resource suffix. Swapping the ID arguments would target a different resource. The response
    ''' text is discarded.
    ''' </summary>
    Public Function AddLeaveToExistingPayrun(ByVal form As Form, ByVal PayRunID As String, ByVal EmployeeID As String, ByVal PayRunData As String, ByRef outError As String) As Boolean
        If Not SendApiRequest(form,
                              CStr(GetStringResource(276974)) & PayRunID & CStr(GetStringResource(277010)) & EmployeeID & StringResources2.StringTable.GetMessageText(277036),
                              CStr(GetStringResource(15884)),
                              "",
                              True,
                              PayRunData,
                              outError) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Runs three dependent requests. First it posts a minimal v2 record. Then it reads the created
    ''' record back by the id that post returned. Finally it sends back an update that copies the
    ''' read-back fields and adds the hire date, personal, tax, super, bank and pay-setup data. Only
    ''' the first super record and the first bank account are used.
    ''' </summary>
    Public Function CreateEmployee(ByVal Form As Form, ByVal SiteName As String, ByVal StaffItem As ObsaTo.Core.StaffListItem, ByVal ContactDetails As ObsaTo.Core.FlareEmployeeContactDetails, ByVal BankDetails As List(Of ObsaTo.Core.FlareEmployeeBankAccount), ByVal TaxDetails As ObsaTo.Core.FlareEmployeeTaxDetails, SuperDetails As ObsaTo.Core.FlareEmployeeSuperDetails, ByRef outError As String) As Boolean

        Dim CreateEmployeeDetails As New CreateEmployeeClassv2API

        ' The display name is FirstName, a resource separator string, then Surname.
        CreateEmployeeDetails.name = StaffItem.FirstName + StringResources2.StringTable.GetMessageText(4832) + StaffItem.Surname
        CreateEmployeeDetails.firstName = StaffItem.FirstName
        CreateEmployeeDetails.surname = StaffItem.Surname
        CreateEmployeeDetails.status = StringResources2.StringTable.GetMessageText(243138)
        Dim createAddressInfo As New CreateEmployeeAddress
        createAddressInfo.line1 = ContactDetails.addressLine1
        createAddressInfo.line2 = ContactDetails.addressLine2
        ' A blank state is replaced with a default from the resource table. postcode and the
        ' address lines are passed through unchanged.
        createAddressInfo.state = If(ContactDetails.state = "", StringResources2.StringTable.GetMessageText(277058), ContactDetails.state)
        createAddressInfo.postcode = ContactDetails.postalCode
        createAddressInfo.country = StringResources2.StringTable.GetMessageText(214240)
        createAddressInfo.type = StringResources2.StringTable.GetMessageText(277066)

        CreateEmployeeDetails.addresses = New List(Of CreateEmployeeAddress)
        CreateEmployeeDetails.addresses.Add(createAddressInfo)

        Dim electricalAddressInfo As New ElectronicAddress
        electricalAddressInfo.type = StringResources2.StringTable.GetMessageText(101256)
        electricalAddressInfo.address = ContactDetails.email

        CreateEmployeeDetails.electronicAddresses = New List(Of ElectronicAddress)
        CreateEmployeeDetails.electronicAddresses.Add(electricalAddressInfo)

        Dim PhoneNumberInfo As New PhoneNumber
        PhoneNumberInfo.type = StringResources2.StringTable.GetMessageText(277082)
        PhoneNumberInfo.number = ContactDetails.mobilePhone
        CreateEmployeeDetails.phoneNumbers = New List(Of PhoneNumber)
        CreateEmployeeDetails.phoneNumbers.Add(PhoneNumberInfo)

        Dim outInfoString As String = JSON_Serialise(CreateEmployeeDetails)
        Dim returnedID As String = ""

        ' ignoreCookieContainerProtection is set only on this create call. The response body is
        ' parsed below for the new record's id.
        If Not SendApiRequest(form:=Form,
                              url:=StringResources2.StringTable.GetMessageText(253036),
                              acceptheader:=StringResources2.StringTable.GetMessageText(15884),
                              outInfo:=returnedID,
                              useV2APIHeader:=True,
                              postData:=outInfoString,
                              outError:=outError,
                              ignoreCookieContainerProtection:=True) Then
            Return False
        End If

        Dim ReturnedEmployeeIDDeserialised As ReturnedEmployeeID = JSON_Deserialise(Of ReturnedEmployeeID)(returnedID)


        Dim returnedEmployeeData As String = ""

        ' The read-back uses the base employee URL plus the returned id, without the v2 header.
        ' Its fields seed the update so that values the server filled in are sent back unchanged.
        If Not SendApiRequest(form:=Form,
                              url:=StringResources2.StringTable.GetMessageText(276522) & ReturnedEmployeeIDDeserialised.id,
                              acceptheader:=StringResources2.StringTable.GetMessageText(25018),
                              outInfo:=returnedEmployeeData,
                              useV2APIHeader:=False,
                              postData:="",
                              outError:=outError) Then
            Return False
        End If

        Dim returnedEmployee As EmployeeInfo = JSON_Deserialise(Of EmployeeInfo)(returnedEmployeeData)

        Dim updateEmployeeData As New UpdateEmployee

        updateEmployeeData.Description = returnedEmployee.Description
        updateEmployeeData.FirstNameBranchName = returnedEmployee.FirstNameBranchName
        updateEmployeeData.SurnameBusinessName = returnedEmployee.SurnameBusinessName
        updateEmployeeData.IsCustomer = returnedEmployee.IsCustomer.Value
        updateEmployeeData.IsPerson = returnedEmployee.IsPerson.Value
        updateEmployeeData.IsEmployee = returnedEmployee.IsEmployee.Value
        updateEmployeeData.IsActive = returnedEmployee.IsActive.Value
        updateEmployeeData.IsSupplier = returnedEmployee.IsSupplier.Value

        updateEmployeeData.Email = returnedEmployee.Email
        updateEmployeeData.MobileNumber = returnedEmployee.MobileNumber
        updateEmployeeData.IsBusinessAddressDifferent = False

        updateEmployeeData.Addresses = New List(Of Address)

        ' Only the first address whose AddressType equals the same resource type given to the
        ' created address is kept. Exit For stops after that match, so all other addresses are
        ' left out of the update.
        If returnedEmployee.Addresses.Count > 0 Then
            For index = 0 To returnedEmployee.Addresses.Count - 1
                If returnedEmployee.Addresses(index).AddressType = StringResources2.StringTable.GetMessageText(277066) Then
                    updateEmployeeData.Addresses.Add(returnedEmployee.Addresses(index))
                    Exit For
                End If
            Next
        End If

        updateEmployeeData.EmployeeData = New EmployeeDataUpdate

        With updateEmployeeData.EmployeeData
            ' The hire date falls back to today's date when StartDate is not Set or still holds
            ' the default Date value. Both branches use the same resource format string.
            .HireDate = If(StaffItem.StartDate.Set = False OrElse StaffItem.StartDate.Value = New Date, Now.Date.ToString(StringResources2.StringTable.GetMessageText(12760)), StaffItem.StartDate.Value.ToString(StringResources2.StringTable.GetMessageText(12760)))
        End With


        ' PersonalDetail and PaySetup are created only when they are Nothing. This lets a
        ' constructor that already fills them keep its objects.
        If updateEmployeeData.EmployeeData.PersonalDetail Is Nothing Then updateEmployeeData.EmployeeData.PersonalDetail = New PersonalDetailUpdate

        If StaffItem.DOB.Set Then updateEmployeeData.EmployeeData.PersonalDetail.DateOfBirth = StaffItem.DOB.Value.ToString(StringResources2.StringTable.GetMessageText(12760))

        Dim genderID As Integer = 0

        ' Each branch accepts two alternative resource strings. Anything else, including an empty
        ' gender, maps to 3.
        If StaffItem.Gender = StringResources2.StringTable.GetMessageText(23732) OrElse StaffItem.Gender = StringResources2.StringTable.GetMessageText(275622) Then
            genderID = 1
        ElseIf StaffItem.Gender = StringResources2.StringTable.GetMessageText(32774) OrElse StaffItem.Gender = StringResources2.StringTable.GetMessageText(275606) Then
            genderID = 2
        Else
            genderID = 3
        End If

        updateEmployeeData.EmployeeData.PersonalDetail.GenderId = genderID

        updateEmployeeData.EmployeeData.PersonalDetail.PayrollEmail = ContactDetails.email

        updateEmployeeData.EmployeeData.BaseRateAmount = StaffItem.BaseHourlyRate
        updateEmployeeData.EmployeeData.BaseRateAmountType = 2

        ''Tax
        updateEmployeeData.EmployeeData.Tax = New EmployeeTaxUpdateData

        With updateEmployeeData.EmployeeData.Tax
            ' Dependant count and the estimated tax offset are sent as strings through CStr.
            .Tfn = TaxDetails.tfn
            .IsHelpOrTsl = TaxDetails.hasHELPDebt
            .NumberOfChildren = CStr(TaxDetails.numberOfDependantChildren)
            .TaxOffset = CStr(TaxDetails.taxOffsetEstimatedAmount)
            .IsStaturotyRate = False
            .Residency = 1
        End With

        ''Add the super information
        Dim superAccount As New EmployeeSuperAccountUpdateData

        If updateEmployeeData.EmployeeData.PaySetup Is Nothing Then updateEmployeeData.EmployeeData.PaySetup = New PaySetupUpdate

        updateEmployeeData.EmployeeData.PaySetup.Supers = New EmployeeSupersUpdate

        ' If there are no super records, the update goes out with an empty Supers object and no
        ' account.
        If SuperDetails.superRecords.Count > 0 Then
            superAccount.SuperFund = SuperDetails.superRecords(0).fundName
            updateEmployeeData.EmployeeData.PaySetup.Supers.SuperAccounts.Add(superAccount)
        End If

        ''Pay run information
        updateEmployeeData.EmployeeData.PaySetup.Allowances = New List(Of Allowance)
        updateEmployeeData.EmployeeData.PaySetup.Deductions = New List(Of Deduction)
        updateEmployeeData.EmployeeData.PaySetup.Earnings = New List(Of Earning)
        updateEmployeeData.EmployeeData.PaySetup.CompanyContributions = New List(Of CompanyContribution)

        Dim paymentContainer As New PaymentUpdate
        updateEmployeeData.EmployeeData.Payments = New List(Of PaymentUpdate)

        ' When BankDetails is empty, Payments is sent as an empty list.
        If BankDetails.Count > 0 Then
            paymentContainer.AccountName = BankDetails(0).bankAccountName
            paymentContainer.Bsb = BankDetails(0).bankAccountBsb
            paymentContainer.AccountNumber = BankDetails(0).bankAccountNumber

            updateEmployeeData.EmployeeData.Payments.Add(paymentContainer)
        End If

        ''Leaves
        updateEmployeeData.EmployeeData.Leaves = New List(Of Leaf)

        Dim returnOutDataString As String = JSON_Serialise(updateEmployeeData)
        Dim returnOutInfoString As String = ""

        ' The final write targets the same employee URL as the read-back and sends the whole
        ' rebuilt record. Its response is stored but never used.
        If Not SendApiRequest(Form,
                              StringResources2.StringTable.GetMessageText(276522) & ReturnedEmployeeIDDeserialised.id,
                              StringResources2.StringTable.GetMessageText(25028),
                              returnOutInfoString,
                              True,
                              returnOutDataString,
                              outError) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Every endpoint call in this module goes through here. Any call that sets useV2APIHeader
    ''' while DisableChangesToDataOnServer is on returns True without a request, and outInfo keeps
    ''' its incoming value. Calls without the v2 header, such as reads and DeletePayRun, are always
    ''' forwarded. The optional arguments are passed to SendReportRequest in a different order:
    ''' maxRetries, retryCount and suppressNullKeyDisallow come before throwsExceptions. Callers
    ''' must therefore match them by name or by this function's own order.
    ''' </summary>
    Private Function SendApiRequest(ByVal form As Form, ByVal url As String, ByVal acceptheader As String, ByRef outInfo As String, useV2APIHeader As Boolean, ByVal postData As Object, ByRef outError As String, Optional throwsExceptions As Boolean = False, Optional maxRetries As Integer = 1, Optional retryCount As Integer = 0, Optional suppressNullKeyDisallow As Boolean = False, Optional ignoreCookieContainerProtection As Boolean = False) As Boolean
        If Not useV2APIHeader OrElse Not DisableChangesToDataOnServer Then
            Return SendReportRequest(form,
                                     url,
                                     acceptheader,
                                     outInfo,
                                     useV2APIHeader,
                                     CStr(postData),
                                     outError,
                                     maxRetries,
                                     retryCount,
                                     suppressNullKeyDisallow,
                                     throwsExceptions,
                                     ignoreCookieContainerProtection)
        Else
            Return True
        End If
    End Function

End Module

End Namespace
