' Loads the payroll system's employees, and optionally its vendors, into a clDBEmpInfo collection,
' and builds employee-modify requests that push changed wage rates back. Read_Staff_Details caches
' the employee query response in _existingEmployees. Write_Staff_Record looks up each employee's
' ListID and EditSequence in that cache, so it only produces requests after a successful read. A
' setting in Mappings decides whether each rate request is sent at once or appended to
' _companyFilePath to go out with other updates. _currentEmployeeIndex is shared state that
' numbers those requests across calls.
Imports ObsaTo.Core
Imports Payroll.Integration


Namespace WelroDex
Partial Public Class clDB_Reckon_Hosted
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Returns True on success. If the employee query fails, a message box is shown and False is
    ''' returned without setting outError; later failures set outError instead. Each earning that
    ''' has a wage reference adds one entry, so an employee with three earnings appears three times.
    ''' An employee with no earnings list gets a single entry with rate 0 and an empty wage name.
    ''' </summary>
    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Dim Ret As EmployeeRet
        Dim BaseRate As Single
        Dim BaseWageName As String
        Dim EmployeeXML As QBXML
        Dim VendorXML As QBXML
        Dim Vendors As List(Of ReckonApiBridge.VendorSummary)
        Dim VendorCompany As String
        Dim VendorContact As String

        Try
            Dim ResponseXML As String = ""

            Try
                Dim ErrorText As String = ""
                ' The query is sent synchronously and ResponseXML receives the reply text. On a
                ' False return the error is shown to the user rather than copied to outError.
                If Not ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.EmployeeQuery, StringTable.StringTable.GetMessageText(166844)), ResponseXML, ErrorText, ReckonApiBridge.SyncMode.Synchronous, Nothing) Then
                    MessageBox.modMessageBox.Show(_parentForm, ErrorText, StringTable.StringTable.GetMessageText(165838))
                    Read_Staff_Details = False
                    Exit Function
                End If
            Catch
                ' An exception from the send is reported the same way, through a message box, and
                ' does not reach the outer handler.
                MessageBox.modMessageBox.Show(_parentForm, Err.Description, StringTable.StringTable.GetMessageText(165838))
                Read_Staff_Details = False
                Exit Function
            End Try

            ' Both are reset before parsing, so an empty response leaves an empty result and an
            ' empty cached QBXML. Write_Staff_Record tests each level of the cache for Nothing
            ' before walking it.
            outResult = New clDBEmpInfo
            _existingEmployees = New QBXML

            If ResponseXML <> "" Then
                EmployeeXML = GenericXmlSerializer.DeserializeObject(Of QBXML)(ResponseXML)

                ' statusCode is converted to Double. A negative status loads nothing, but the
                ' method still continues to the vendor step and can return True.
                If Not (CDbl(EmployeeXML.QBXMLMsgsRs.EmployeeQueryRs.statusCode) < 0) Then
                    If EmployeeXML.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet IsNot Nothing Then
                        ' The cache is replaced only when employees were actually returned.
                        _existingEmployees = EmployeeXML

                        For i As Integer = 0 To EmployeeXML.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet.Count - 1
                            Ret = EmployeeXML.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet(i)

                            ' A single employee without payroll info aborts the whole read with
                            ' False, and any entries already added stay in outResult.
                            If Ret.EmployeePayrollInfo Is Nothing Then
                                outError = StringTable.StringTable.GetMessageText(163688) & Ret.Name & StringTable.StringTable.GetMessageText(163776)
                                Read_Staff_Details = False
                                Exit Function
                            End If

                            If Ret.EmployeePayrollInfo.Earnings IsNot Nothing Then
                                For EarningCtr As Integer = 0 To Ret.EmployeePayrollInfo.Earnings.Count - 1
                                    ' Reset for each earning so that a missing FullName yields an
                                    ' empty name rather than the previous earning's name.
                                    BaseWageName = ""
                                    If Ret.EmployeePayrollInfo.Earnings(EarningCtr).PayrollItemWageRef IsNot Nothing Then
                                        If Ret.EmployeePayrollInfo.Earnings(EarningCtr).PayrollItemWageRef.FullName IsNot Nothing Then
                                            BaseWageName = Ret.EmployeePayrollInfo.Earnings(EarningCtr).PayrollItemWageRef.FullName
                                        End If

                                        If Ret.EmployeePayrollInfo.Earnings(EarningCtr).Rate IsNot Nothing Then
                                            ' A Rate such as "25.50" becomes 25.5. A missing rate
                                            ' is stored as 0 rather than keeping the earlier
                                            ' earning's value.
                                            BaseRate = CSng(Ret.EmployeePayrollInfo.Earnings(EarningCtr).Rate)
                                        Else
                                            BaseRate = 0
                                        End If

                                        ' The fourth argument is the inverse of IsActive, so an
                                        ' active employee passes False and a missing IsActive also
                                        ' passes False. The seventh and last arguments are True
                                        ' and False here, while vendor entries pass the opposite
                                        ' pair. PayPeriod is compared as text against a
                                        ' message-table value.
                                        outResult.Add(
                                            CStr(If(Ret.ListID Is Nothing, "", Ret.ListID)),
                                            CStr(If(Ret.LastName Is Nothing, "", Ret.LastName)),
                                            If(Ret.FirstName Is Nothing, "", Ret.FirstName),
                                            If(Ret.IsActive Is Nothing, False, Not CBool(Ret.IsActive)),
                                            BaseRate,
                                            BaseWageName,
                                            True,
                                            0,
                                            If(Ret.EmployeePayrollInfo.PayPeriod Is Nothing, False, CType(Ret.EmployeePayrollInfo.PayPeriod, String) = StringTable.StringTable.GetMessageText(158660)),
                                            "",
                                            If(Ret.EditSequence Is Nothing, "", CType(Ret.EditSequence, String)),
                                            False)
                                    End If
                                Next
                            Else
                                ' Same fields as the per-earning entry, with rate 0 and an empty
                                ' wage name.
                                outResult.Add(
                                    CStr(If(Ret.ListID Is Nothing, "", Ret.ListID)),
                                    CStr(If(Ret.LastName Is Nothing, "", Ret.LastName)),
                                    If(Ret.FirstName Is Nothing, "", Ret.FirstName),
                                    If(Ret.IsActive Is Nothing, False, Not CBool(Ret.IsActive)),
                                    0,
                                    "",
                                    True,
                                    0,
                                    If(Ret.EmployeePayrollInfo.PayPeriod Is Nothing, False, CType(Ret.EmployeePayrollInfo.PayPeriod, String) = StringTable.StringTable.GetMessageText(158660)),
                                    "",
                                    If(Ret.EditSequence Is Nothing, "", CType(Ret.EditSequence, String)),
                                    False)
                            End If

                            Ret = Nothing
                        Next i
                    End If
                End If
            End If


            'Employees are loaded first, contractors second.

            If Mappings.EnableSuppliers = True Then
                ' Only reached when suppliers are enabled. Unlike the employee query, failures
                ' here are returned in outError without a message box.
                ResponseXML = ""

                Try
                    Dim VendorError As String = ""
                    If Not ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.VendorQuery, StringTable.StringTable.GetMessageText(166844)), ResponseXML, VendorError, ReckonApiBridge.SyncMode.Synchronous, Nothing) Then
                        outError = VendorError
                        Read_Staff_Details = False
                        Exit Function
                    End If
                Catch
                    outError = Err.Description
                    Read_Staff_Details = False
                    Exit Function
                End Try

                ' Reset before parsing and then holds the vendor response only when vendors were
                ' returned.
                _employeeInfoXml = New QBXML

                If ResponseXML <> "" Then
                    VendorXML = GenericXmlSerializer.DeserializeObject(Of QBXML)(ResponseXML)

                    ' Here statusCode is compared directly rather than through CDbl. A negative
                    ' status skips the vendors but still returns True.
                    If Not (VendorXML.QBXMLMsgsRs.VendorQueryRs.statusCode < 0) Then
                        If VendorXML.QBXMLMsgsRs.VendorQueryRs.VendorRet IsNot Nothing Then
                            _employeeInfoXml = VendorXML
                            Vendors = ReckonApiBridge.BuildVendorSummaries(VendorXML)

                            For j As Integer = 0 To Vendors.Count - 1
                                VendorCompany = Vendors(j).CompanyName
                                VendorContact = Vendors(j).ContactName

                                ' Vendors with an empty CompanyName are skipped. ContactName goes
                                ' in the last-name position and CompanyName in the first-name
                                ' position.
                                If VendorCompany <> "" Then
                                    outResult.Add(
                                    Vendors(j).ListId,
                                    VendorContact,
                                    VendorCompany,
                                    Not Vendors(j).IsActive,
                                    0,
                                    "",
                                    False,
                                    0,
                                    False,
                                    "",
                                    Vendors(j).EditSequence, True)
                                End If
                            Next
                        End If
                    End If
                End If
            End If

            ' Also reached when either response was empty or had a negative status, so True does
            ' not mean any records were loaded.
            Read_Staff_Details = True


        Catch ex As Exception
            ' Unexpected errors, such as a deserialization failure or a failed CBool or CSng
            ' conversion, end here with the message in outError.
            outError = DescribeException(ex)
            Read_Staff_Details = False
        End Try
    End Function


    ''' <summary>
    ''' Delegates to Finish_Current_Store with False flags, Nothing, freshly created empty
    ''' collections and an empty string, so no data from the current store is passed on.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

        Finish_Current_Store(SiteName, FullSiteName, False, Nothing, Nothing, Nothing, False, False, New clDepartments, New APIDictionaryList(Of String, Allowance), "")

    End Sub

    ''' <summary>
    ''' Builds at most one employee-modify request for EmpInf, using the data cached by
    ''' Read_Staff_Details. Returns True whenever nothing needed sending. Send failures show a
    ''' message box and return False without setting outError.
    ''' </summary>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Try
            ' When server changes are disabled, success is reported without building or sending
            ' anything.
            If Cloud.Session.modSession.DisableChangesToDataOnServer = True Then
                Write_Staff_Record = True
                Exit Function
            End If


            'The WageItems are typically of two types:
            '    Base Rate: This rate is constant throughout the pay period.  It may vary from pay period to pay period.  It may be different to a rate paid for overtime or other forms of wages.
            '    Not Base Rate: The rate can vary from hour to hour depending on whether the hours worked were over time or not.

            'We loop through the employee records read earlier searching for the underlying employee record.
            'We then write the wage (earning) items passed to here in the clDBEmpInfo.Wages collection.

            Dim TotalXML As String = ""
            ' The header fragments are joined in this fixed order. They precede the rate XML only
            ' when the request is sent immediately.
            TotalXML = TotalXML & StringTable.StringTable.GetMessageText(164654)
            TotalXML = TotalXML & StringTable.StringTable.GetMessageText(164700)
            TotalXML = TotalXML & StringTable.StringTable.GetMessageText(164750)
            TotalXML = TotalXML & StringTable.StringTable.GetMessageText(164768)

            Dim XMLClosing As String = ""
            ' These closing fragments are likewise used only for immediate sending.
            XMLClosing = XMLClosing & StringTable.StringTable.GetMessageText(164842)
            XMLClosing = XMLClosing & StringTable.StringTable.GetMessageText(164874)

            'Need to check if rate is actually different.  If not don't supply xml tag.

            Dim RatesXML As String = ""

            'Test if we need to send an update request for the rate.
            Dim FoundUpdattable As Boolean = False

            ' Rate requests are built only when this setting is on, and only for employees present
            ' in the cached query.
            If Mappings.UpdateRatesInXero = True Then
                If _existingEmployees.QBXMLMsgsRs IsNot Nothing Then
                    If _existingEmployees.QBXMLMsgsRs.EmployeeQueryRs IsNot Nothing Then
                        If _existingEmployees.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet IsNot Nothing Then
                            For i As Integer = 0 To _existingEmployees.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet.Count - 1
                                ' Matching is by ListID against EmpInf.RecordID. An employee
                                ' missing from the cache silently produces no request.
                                If _existingEmployees.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet(i).ListID = EmpInf.RecordID Then
                                    ' A matching value here forces a request even when no wage
                                    ' rate changed.
                                    If _existingEmployees.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet(i).EmployeePayrollInfo.IsUsingTimeDataToCreatePaychecks = StringTable.StringTable.GetMessageText(166862) Then
                                        FoundUpdattable = True
                                    End If

                                    ' A wage counts as changed only when NewRateSet is True and
                                    ' NewRate differs. For example, current 25.00 and new 25.00
                                    ' does not trigger a request.
                                    For j As Integer = 0 To EmpInf.Wages.Count - 1
                                        If EmpInf.Wages(j).NewRateSet = True Then
                                            If EmpInf.Wages(j).CurrentRate <> EmpInf.Wages(j).NewRate Then
                                                FoundUpdattable = True
                                            End If
                                        End If
                                    Next

                                    If FoundUpdattable = True Then

                                        ' The running index is embedded between message-table
                                        ' fragments, so each request in a batch carries a
                                        ' different number. The index is incremented for every
                                        ' matched employee, even when no request is built.
                                        RatesXML = RatesXML & StringTable.StringTable.GetMessageText(166876) & CStr(_currentEmployeeIndex) & StringTable.StringTable.GetMessageText(33400)
                                        RatesXML = RatesXML & "<EmployeeMod>"
                                        RatesXML = RatesXML & "<ListID>" & EmpInf.RecordID & "</ListID>"
                                        ' The EditSequence comes from the earlier read, so it
                                        ' reflects the record as it was when employees were
                                        ' loaded.
                                        RatesXML = RatesXML & "<EditSequence>" & _existingEmployees.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet(i).EditSequence & "</EditSequence>"
                                        RatesXML = RatesXML & StringTable.StringTable.GetMessageText(167028)

                                        'For each wage we write one entry.
                                        For j As Integer = 0 To EmpInf.Wages.Count - 1
                                            ' Every wage is written, not just changed ones. An
                                            ' unchanged wage keeps its current rate, e.g.
                                            ' CurrentRate 22.5 with NewRateSet False is written as
                                            ' 22.50.
                                            Dim NewRateToWriteToDB As Single = EmpInf.Wages(j).CurrentRate
                                            If EmpInf.Wages(j).NewRateSet = True Then
                                                If EmpInf.Wages(j).CurrentRate <> EmpInf.Wages(j).NewRate Then
                                                    NewRateToWriteToDB = EmpInf.Wages(j).NewRate
                                                End If
                                            End If
                                            RatesXML = RatesXML & "<EarningsMod>"
                                            RatesXML = RatesXML & "<PayrollItemWageRef>"
                                            ' The name is encoded so that characters such as & or
                                            ' < in a wage name do not break the XML.
                                            RatesXML = RatesXML & "<FullName>" & System.Net.WebUtility.HtmlEncode(EmpInf.Wages(j).WageName) & "</FullName>"
                                            RatesXML = RatesXML & "</PayrollItemWageRef>"
                                            ' The rate is rounded to two decimals as text, e.g.
                                            ' 25.456 becomes "25.46".
                                            RatesXML = RatesXML & "<Rate>" & Format(NewRateToWriteToDB, "0.00") & "</Rate>"
                                            RatesXML = RatesXML & "</EarningsMod>"

                                        Next


                                        RatesXML = RatesXML & StringTable.StringTable.GetMessageText(167164)
                                        RatesXML = RatesXML & StringTable.StringTable.GetMessageText(167308)
                                        RatesXML = RatesXML & StringTable.StringTable.GetMessageText(167362)
                                        RatesXML = RatesXML & StringTable.StringTable.GetMessageText(167394)
                                    End If
                                    ' Exit For stops at the first matching ListID, so any later
                                    ' duplicate in the cache is ignored.
                                    _currentEmployeeIndex += 1
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If

            End If

            ' An empty RatesXML means nothing is sent or queued for this employee.
            If RatesXML <> "" Then
                'If we aren't sending each update directly then queue it up with the other updates.

                If Mappings.CreateXeroEntriesIndividually = True Then
                    ' The request is wrapped with the header and closing fragments only in this
                    ' path.
                    Dim DataToTransmit As String = ""
                    DataToTransmit = TotalXML & RatesXML & XMLClosing

                    Dim ReqID As String = ""
                    Try
                        Dim strError As String = ""
                        ' ReqID receives the response text. A False return shows the employee's
                        ' name and the error, then stops with False.
                        If ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, DataToTransmit, ReqID, strError, ReckonApiBridge.SyncMode.Synchronous, Nothing) = False Then
                            MessageBox.modMessageBox.Show(_parentForm, "Error updating wage rates for: " & EmpInf.FullName(False) & vbCrLf & vbCrLf & strError, StringTable.StringTable.GetMessageText(164134))
                            Return False
                        End If
                    Catch
                        ' Exceptions during the send are shown the same way instead of reaching
                        ' the outer handler.
                        MessageBox.modMessageBox.Show(_parentForm, "Error updating wage rates for: " & EmpInf.FullName(False) & vbCrLf & vbCrLf & Err.Description, StringTable.StringTable.GetMessageText(164134))
                        Return False
                    End Try
                Else
                    ' In batch mode only the bare rate XML is appended, without header or closing
                    ' fragments. Whatever later sends _companyFilePath must supply them.
                    _companyFilePath = _companyFilePath & RatesXML
                End If
            End If
        Catch ex As Exception
            ' Failures while building the request land here with the message in outError.
            outError = DescribeException(ex)
            Return False
        End Try

        ' Also reached when no request was needed or the update was only queued.
        Write_Staff_Record = True
    End Function
End Class
End Namespace
