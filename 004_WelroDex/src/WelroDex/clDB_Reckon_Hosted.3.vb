' Implements part of a payroll exporter interface for a Reckon hosted company file by sending
' qbXML requests through ReckonApiBridge and deserializing each reply into a QBXML object.
' Start_Next_Store clears the per-store state and then fetches wage items and, depending on the
' mapping flags, classes, customers and service items, keeping each response in a field.
' Read_Current_Timesheets queries time tracking for a week or a fortnight from a start date. It
' matches each entry to a staff member and converts its duration to decimal hours. Bridge failures
' are shown in a message box and reported by returning False.
Imports Payroll.Integration

Namespace WelroDex
Partial Public Class clDB_Reckon_Hosted
 Implements PayrollExporter.IAppInfo
#Region "IDB"
 


    ''' <summary>
    ''' Returns True only when every request it issues succeeds. outError is set only when the
    ''' service item query fails or an exception reaches the outer Try, for example a
    ''' deserialization error. Bridge failures in the other queries are only shown to the user.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                    ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, _
                                     ByVal FileName As String, ByVal UserID As String, ByVal Password As String, _
                                     ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        Try
            _isWeekly = IsWeekly
            Dim resultString As String

            ' Every cached response and the employee cursor are reset here, so nothing from the
            ' previous store is carried into this one.
            _companyFilePath = ""
            _employeeLines = New List(Of clEmpLines)
            _existingEmployees = New QBXML
            _employeeInfoXml = New QBXML
            _employeeInfo = New clDBEmpInfo
            _payrollWageResponse = New QBXML
            _classQueryXml = New QBXML
            _customerQueryXml = New QBXML
            _itemServiceResponse = New QBXML
            _currentEmployeeIndex = 0
            ' The mappings are saved before any request is sent, so they are kept even if a later
            ' query fails.
            SaveMappings(FileName, Mappings)

            resultString = ""
            Try
                Dim errormsg As String = ""
                If Not ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, _
                                      ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.PayrollItemWageQuery, ""), _
                                      resultString, errormsg, ReckonApiBridge.SyncMode.QBXMLRq, Nothing) _
                    Then
                    MessageBox.Show(_parentForm, errormsg, "Error")
                    Return False
                End If
            Catch ex As Exception
                MessageBox.Show(_parentForm, Err.Description, "Error")
                Return False
            End Try
            ' A reply that cannot be deserialized throws here and is caught by the outer Try,
            ' which puts the description into outError.
            _payrollWageResponse = GenericXmlSerializer.DeserializeObject(Of QBXML)(resultString)

            ' Classes and customers are fetched only when pay is split by department or by role.
            If Mappings.ByDepartment OrElse Mappings.ByRole Then

                ' Classes are queried when PromptCred is off or when both splits are on. For
                ' example, with ByDepartment on, ByRole off and PromptCred on, only the customer
                ' query below runs. With both splits on, both queries run.
                If Not Mappings.PromptCred OrElse (Mappings.ByDepartment AndAlso Mappings.ByRole) Then
                    resultString = ""
                    Try
                        Dim errormsg As String = ""
                        If Not ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, _
                                              ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.ClassQuery, ""), _
                                              resultString, errormsg, ReckonApiBridge.SyncMode.QBXMLRq, Nothing) _
                            Then
                            MessageBox.Show(_parentForm, errormsg, "Error")
                            Return False
                        End If
                    Catch ex As Exception
                        MessageBox.Show(_parentForm, Err.Description, "Error")
                        Return False
                    End Try
                    _classQueryXml = GenericXmlSerializer.DeserializeObject(Of QBXML)(resultString)
                End If

                ' This condition is the counterpart of the class query condition above, so at
                ' least one of the two queries runs whenever this block is entered.
                If Mappings.PromptCred OrElse (Mappings.ByDepartment AndAlso Mappings.ByRole) Then
                    resultString = ""
                    Try
                        Dim errormsg As String = ""
                        If Not ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, _
                                              ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.CustomerQuery, ""), _
                                              resultString, errormsg, ReckonApiBridge.SyncMode.QBXMLRq, Nothing) _
                            Then
                            MessageBox.Show(_parentForm, errormsg, "Error")
                            Return False
                        End If
                    Catch ex As Exception
                        MessageBox.Show(_parentForm, Err.Description, "Error")
                        Return False
                    End Try
                    _customerQueryXml = GenericXmlSerializer.DeserializeObject(Of QBXML)(resultString)
                End If

            End If


            ' This query has no inner Try, so an exception thrown here goes to the outer handler
            ' and is written to outError rather than shown in a message box.
            If Mappings.EmpJobCost Then
                Dim errormsg As String = ""
                resultString = ""
                If Not ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, _
                                      ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.ItemServiceQuery, ""), _
                                      resultString, errormsg, ReckonApiBridge.SyncMode.QBXMLRq, Nothing) Then
                    MessageBox.Show(_parentForm, errormsg, "Error")
                    outError = errormsg
                    Return False
                Else
                    _itemServiceResponse = GenericXmlSerializer.DeserializeObject(Of QBXML)(resultString)
                End If
            End If


            Return True
        Catch ex As Exception
            outError = DescribeException(ex)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Always succeeds with an empty name.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        outResult = ""
        Return True

    End Function

    ''' <summary>
    ''' Builds a TimeTrackingQueryRq for the pay period and sends it. For each returned entry whose
    ''' entity matches a staff member, it adds that member's hours under the entry's wage item name.
    ''' </summary>
    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                            ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets

        Dim resultString As String
        Dim errormsg As String
        Dim mEmp As QBXML
        Dim UseDate As Date

        Dim headerString As String
        ' The header and suffix are both empty, so the request sent is just the
        ' TimeTrackingQueryRq element.
        headerString = "" & "" & "" & "" & ""

        Dim suffixString As String
        suffixString = ""
        suffixString &= ""
        suffixString &= ""

        Dim getString As String

        getString = "<TimeTrackingQueryRq requestID=""5"">"
        getString &= "     <TxnDateRangeFilter>"

        ' The invariant culture keeps the yyyy-MM-dd date format the same on every machine locale.
        getString &= "        <FromTxnDate>" & StartDate.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture) & "</FromTxnDate>"

        ' Both ends of the range are inclusive, so adding 6 days covers seven days and adding 13
        ' days covers fourteen.
        UseDate = StartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))
        getString &= "        <ToTxnDate>" & UseDate.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture) & "</ToTxnDate>"
        getString &= "      </TxnDateRangeFilter>"
        getString &= "</TimeTrackingQueryRq>"


        Dim requestString As String
        requestString = headerString & getString & suffixString

        resultString = ""

        Try
            errormsg = ""
            If ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, requestString, resultString, errormsg, ReckonApiBridge.SyncMode.QBXMLRq, Nothing) = False Then
                MessageBox.Show(_parentForm, errormsg, "Error")
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(_parentForm, Err.Description, "Error")
            Return False
        End Try

        ' outResult is created before the empty-reply check, so the caller gets an empty object
        ' even when False is returned.
        outResult = New clDBTSInfo

        If resultString = "" Then
            Return False
        End If

        Try

            mEmp = GenericXmlSerializer.DeserializeObject(Of QBXML)(resultString)

            Dim y As Integer
            Dim EmpIndex As Integer
            Dim TimeString As String
            Dim NumHours As Short
            Dim NumMins As Short
            Dim Numsecs As Short

            ' When the reply has no query result or no entries, the method returns True with an
            ' empty result.
            If mEmp.QBXMLMsgsRs.TimeTrackingQueryRs IsNot Nothing AndAlso mEmp.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet IsNot Nothing Then
                y = 0

                While y <= mEmp.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet.Count - 1
                    ' Entries whose entity list ID matches no staff member give -1 and are
                    ' skipped.
                    EmpIndex = FindEmployeeIndex(CurrentStaff, GetEntityListId(GetTimeTrackingEntityRef(mEmp.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet(y))))

                    If EmpIndex <> -1 Then
                        TimeString = mEmp.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet(y).Duration
                        ' The duration has the form PT7H30M0S. These replacements turn it into
                        ' "7,30,0", which splits into hours, minutes and seconds.
                        TimeString = TimeString.Replace("PT", "")
                        TimeString = TimeString.Replace("H", ",")
                        TimeString = TimeString.Replace("M", ",")
                        TimeString = TimeString.Replace("S", "")

                        NumHours = 0
                        NumMins = 0
                        Numsecs = 0
                        Dim TimeParts() As String = Split(TimeString, ",")
                        ' Minutes sit at index 1 only when hours are present. For example, "PT45M"
                        ' becomes "45," and splits into ["45", ""], so minutes are read from index
                        ' 0. Seconds are always read from the last part.
                        Dim HasHours As Boolean = mEmp.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet(y).Duration.Contains("H")
                        If HasHours Then
                            ' The string part is converted implicitly to Short. A non-numeric part
                            ' throws, and the Catch below turns that into outError and a False
                            ' result.
                            NumHours = TimeParts(0)
                        End If
                        If mEmp.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet(y).Duration.Contains("M") Then
                            NumMins = TimeParts(If(HasHours, 1, 0))
                        End If
                        If mEmp.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet(y).Duration.Contains("S") Then
                            Numsecs = TimeParts(UBound(TimeParts))
                        End If

                        Dim tempNumHours As Single
                        ' For PT7H30M0S this gives 7 + 30/60 + 0/3600 = 7.5 hours.
                        tempNumHours = NumHours + (NumMins / 60) + (Numsecs / 3600)

                        Dim WageRef As String
                        WageRef = GetPayrollItemWageRefName(mEmp.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet(y).PayrollItemWageRef)

                        AddTimeSheetEntry(outResult, CurrentStaff(EmpIndex).LastName, CurrentStaff(EmpIndex).FirstName, WageRef, tempNumHours)
                    End If

                    y = y + 1
                End While


            End If
            ' Returns True even when the response holds no time entries. A failure while parsing
            ' sets outError and falls through to False.
            Return True
        Catch ex As Exception
            ' The exception is described in outError and the method falls through to return False.
            outError = DescribeException(ex)
        End Try

        Return False

    End Function


    ''' <summary>
    ''' Returns True without assigning outResult.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As List(Of String), _
                             ByVal RunningParallel As Boolean, _
                             ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs

        Return True

    End Function

#End Region

End Class

End Namespace
