' Wraps a remote payroll REST API for employees, pay details, pay items, entitlements, timesheets,
' subaccounts, projects and project tasks, and turns its JSON replies into the plain classes
' declared here. Every public call goes through HTTP_POST, which builds the request URL from the
' base URL, the module's current endpoint name and version, and a function path. Before each
' request it fetches a new bearer token through GetMYOBAdvancedTokenFromAPI when none is held or
' the held one is more than five minutes old, and it retries failed GET requests. The token, its
' timestamp, the endpoint name and the version are module-level state shared by all calls; the
' subaccount, project and task lookups change the endpoint name and version for their single call
' and restore them afterwards. Most functions report success as a Boolean with results and error
' text in ByRef parameters, while the three lookups return a list that is empty on failure.
Imports System.Net
Imports System.IO
Imports System.Text

Namespace WelroDex.MYOB_Advanced
Public Module _comodMYOB_Advanced_API

    ''' <summary>
    ''' Time the cached token was obtained; HTTP_POST fetches a new token once this is more than
    ''' five minutes in the past. It starts at load time, but the empty token below still forces a
    ''' fetch on the first request.
    ''' </summary>
    Private MYOBAdvanced_TokenTime As Date = Now
    ''' <summary>
    ''' Cached bearer token, written through a ByRef argument by the token helper and sent in every
    ''' request header; an empty string means no token has been fetched yet.
    ''' </summary>
    Private MYOBAdvanced_AccessToken As String = ""
    ''' <summary>
    ''' Endpoint segment used in every request URL. HTTP_POST swaps in a different segment for NZ
    ''' only while this still holds the value it was initialised with, so temporary overrides in the
    ''' lookup functions bypass that substitution.
    ''' </summary>
    Private MYOBAdvanced_EndpointName As String = StringTable.StringTable.GetMessageText(269132)
    ''' <summary>
    ''' Version segment placed after the endpoint in every request URL; the lookup functions set it
    ''' to this same initial value for their call and then restore the prior value.
    ''' </summary>
    Private MYOBAdvanced_EndpointVersion As String = StringTable.StringTable.GetMessageText(269148)
    ''' <summary>
    ''' Shared between calls to WaitBetweenRequests to measure the gap since the previous call; it
    ''' stays Nothing until the first call.
    ''' </summary>
    Private swThrottle As Stopwatch

    ''' <summary>
    ''' Result of GetEmployees: the employee list plus one PayDetails per employee in the same order
    ''' when pay details were requested, otherwise an empty pay-detail list.
    ''' </summary>
    Public Class EmployeeDataWithPayDetails
        Public EmployeeData As List(Of EmployeeData)
        Public EmployeePayDetails As List(Of PayDetails)
    End Class


    ''' <summary>
    ''' One employee record as read from the employee list request; each field is wrapped in a
    ''' one-value class to match the API's JSON objects that hold a value property.
    ''' </summary>
    Public Class EmployeeData
        Public id As String
        Public rowNumber As Integer?
        Public note As StringValue
        Public EmployeeID As StringValue
        Public EmployeeName As StringValue
        Public LastModifiedDateTime As DateTimeValue
        Public MainContact As MainContact
        Public EmployeeSettings As EmployeeSettings
        Public EmploymentHistory As List(Of EmploymentHistory)
        Public Status As StringValue
        Public custom As StringValue
    End Class

    Public Class MainContact
        Public id As String
        Public rowNumber As Integer?
        Public note As StringValue
        Public DateOfBirth As DateTimeValue
        Public Email As StringValue
        Public Fax As StringValue
        Public FaxType As StringValue
        Public FirstName As StringValue
        Public Gender As StringValue
        Public LastName As StringValue
        Public MaritalStatus As StringValue
        Public MiddleName As StringValue
        Public Phone1 As StringValue
        Public Phone1Type As StringValue
        Public Phone2 As StringValue
        Public Phone2Type As StringValue
        Public Phone3 As StringValue
        Public Phone3Type As StringValue
        Public SpousePartnerName As StringValue
        Public Title As StringValue
        Public Web As StringValue
        Public custom As StringValue
    End Class

    Public Class EmploymentHistory
        Public id As String
        Public rowNumber As Integer?
        Public note As StringValue
        Public Active As BooleanValue
        Public ApprenticeTrainee As BooleanValue
        Public EmployeeID As StringValue
        Public EmploymentBasis As StringValue
        Public EmploymentStatus As StringValue
        Public EndDate As DateTimeValue
        Public LineNbr As IntegerValue
        Public Position As StringValue
        Public RehireEligible As BooleanValue
        Public ServiceBreak As BooleanValue
        Public StartDate As DateTimeValue
        Public StartReason As StringValue
        Public Terminated As BooleanValue
        Public TerminationReason As StringValue
        Public custom As StringValue
    End Class

    Public Class EmployeeSettings
        Public id As String
        Public rowNumber As Integer?
        Public note As StringValue
        Public BranchID As StringValue
        Public Calendar As StringValue
        Public CurrencyID As StringValue
        Public CurrencyRateTypeID As StringValue
        Public DepartmentID As StringValue
        Public EmployeeClass As StringValue
        Public EmployeeRefNbr As StringValue
        Public EnableCurrencyOverride As BooleanValue
        Public EnableRateOverride As BooleanValue
        Public LaborItem As StringValue
        Public RegularHoursValidation As StringValue
        Public ReportsTo As StringValue
        Public RouteEmails As BooleanValue
        Public Salesperson As StringValue
        Public TimeCardIsRequired As BooleanValue
        Public custom As StringValue
    End Class

    ''' <summary>
    ''' The value wrappers use nullable types so that a JSON null can be held without turning into
    ''' zero, False or a default date.
    ''' </summary>
    Public Class DoubleValue
        Public value As Double?
    End Class

    Public Class DateTimeValue
        Public value As Date?
    End Class

    Public Class StringValue
        Public value As String
    End Class

    Public Class IntegerValue
        Public value As Integer?
    End Class

    Public Class BooleanValue
        Public value As Boolean?
    End Class

    Public Class DecimalValue
        Public value As Decimal?
    End Class

    ''' <summary>
    ''' Pay details for one employee; GetEmployees also builds partial instances holding only
    ''' EmployeeID and Employeename when no pay-detail request is made or it fails.
    ''' </summary>
    Public Class PayDetails
        Public id As String
        Public rowNumber As Integer?
        Public note As StringValue
        Public Code As StringValue
        Public EmployeeID As StringValue
        Public Employeename As StringValue
        Public EntitlementBalance As List(Of EntitlementBalance)
        Public PayGroups As List(Of PayGroup)
        Public PayrollPostingClass As StringValue
        Public PayrollPostingClassDescription As StringValue
        Public Rate As StringValue
        Public Status As StringValue
        Public custom As StringValue
    End Class


    Public Class EntitlementBalance
        Public id As String
        Public rowNumber As Integer?
        Public note As StringValue
        Public Accrual As DoubleValue
        Public ClosingBalance As DoubleValue
        Public Earned As DoubleValue
        Public EntitlementID As StringValue
        Public Name As StringValue
        Public Units As StringValue
        Public custom As StringValue
    End Class

    Public Class PayGroup
        Public id As String
        Public rowNumber As Integer?
        Public note As StringValue
        Public AnnualSalary As DoubleValue
        Public CalendarID As StringValue
        Public DailyRate As DoubleValue
        Public DaysPerPay As DoubleValue
        Public DefaultPayGroup As BooleanValue
        Public Description As StringValue
        Public EffectiveDate As DateTimeValue
        Public EmployeePayGroupCode As IntegerValue
        Public ExpiryDate As DateTimeValue
        Public FrequencyAmount As DoubleValue
        Public HourlyRate As DoubleValue
        Public HoursPerDay As DoubleValue
        Public HoursPerPay As DoubleValue
        Public HoursPerYear As DoubleValue
        Public Litho As StringValue
        Public PayGroupID As StringValue
        Public PieceRate As StringValue
        Public Rate4 As StringValue
        Public Rate5 As StringValue
        Public Rate6 As StringValue
        Public Rate7 As StringValue
        Public SpecialRate As StringValue
        Public custom As StringValue
    End Class

    ''' <summary>
    ''' One pay item from the pay item list; GetPayItems converts only active ones, using
    ''' Description, Type and PayItemID.
    ''' </summary>
    Public Class PayItems
        Public id As String
        Public rowNumber As Integer?
        Public note As StringValue
        Public Active As BooleanValue
        Public Description As StringValue
        Public EntitlementID As StringValue
        Public PayItemID As StringValue
        Public Paysliplabel As StringValue
        Public Type As StringValue
        Public custom As StringValue
    End Class

    ''' <summary>
    ''' Only these three fields are read by GetEntitlements.
    ''' </summary>
    Public Class Entitlements
        Public Active As BooleanValue
        Public Description As StringValue
        Public EntitlementID As StringValue
    End Class


    ''' <summary>
    ''' Body shape for creating a timesheet; the detail list is created up front so callers can add
    ''' rows directly. CreateTimesheet itself takes the JSON as a string, so serialising this is
    ''' left to the caller.
    ''' </summary>
    Public Class Timesheet
        Public TimesheetDetail As New List(Of TimesheetDetails)
    End Class

    ''' <summary>
    ''' The fields down to Timesheetdate are created with New so callers can set their value at
    ''' once; the subaccount and project fields start as Nothing and must be created before a value
    ''' is set.
    ''' </summary>
    Public Class TimesheetDetails
        Public Amount As New DoubleValue
        Public EmployeeID As New StringValue
        Public ExtemployeeID As New StringValue
        Public Extpayitemdescription As New StringValue
        Public PayItemDescription As New StringValue
        Public ExtpayitemID As New StringValue
        Public Payeffectivedate As New StringValue
        Public PayItemID As New StringValue
        Public PayrunID As New StringValue
        Public Quantity As New DoubleValue
        Public Timesheetdate As New StringValue
        Public Extsubaccount As StringValue
        Public SubaccountID As StringValue
        Public Extproject As StringValue
        Public Project As StringValue
        Public Extprojecttask As StringValue
        Public ProjectTask As StringValue
    End Class

    ''' <summary>
    ''' Reply to CreateTimesheet; only Batchnumber is examined.
    ''' </summary>
    Public Class BatchFromCreatedTimesheet
        Public id As String
        Public Batchnumber As StringValue
    End Class

    ''' <summary>
    ''' One timesheet batch; GetTimesheets reads these first from the list request and again one by
    ''' id, and it uses the per-id copy when checking details and dates.
    ''' </summary>
    Public Class TimesheetData
        Public id As String
        Public rowNumber As Integer?
        Public note As StringValue
        Public Batchnumber As StringValue
        Public Datasourcetype As StringValue
        Public TimesheetDetail As List(Of ReadTimesheetDetails)
        Public custom As StringValue
    End Class

    Public Class TimesheetDataToDelete
        Public entity As New List(Of TimesheetDataDelete)
    End Class

    Public Class TimesheetDataDelete
        Public Batchnumber As String
        Public Datasourcetype As String
    End Class

    ''' <summary>
    ''' One detail row of a batch read back from the API. Payeffectivedate is a string that
    ''' GetTimesheets parses as a date, and a non-empty PayrunID makes DeleteTimesheets refuse to
    ''' delete the batch.
    ''' </summary>
    Public Class ReadTimesheetDetails
        Public id As String
        Public rowNumber As Integer?
        Public note As StringValue
        Public Amount As DoubleValue
        Public EmployeeID As StringValue
        Public Employeename As StringValue
        Public ExtemployeeID As StringValue
        Public Extemployeename As StringValue
        Public Extpayitemdescription As StringValue
        Public ExtpayitemID As StringValue
        Public Extsubaccount As StringValue
        Public Payeffectivedate As StringValue
        Public PayItemDescription As StringValue
        Public PayItemID As StringValue
        Public PayrunID As StringValue
        Public Quantity As DoubleValue
        Public Status As StringValue
        Public SubaccountID As StringValue
        Public Timesheetdate As StringValue
        Public TimesheetImportBatchID As IntegerValue
        Public TimesheetImportDetailID As StringValue
        Public custom As StringValue
    End Class

    ''' <summary>
    ''' Subaccount row returned by GetSubAccounts.
    ''' </summary>
    Public Class SubAccounts
        Public id As String
        Public rowNumber As Integer?
        Public note As StringValue
        Public Active As BooleanValue
        Public Description As StringValue
        Public Secured As BooleanValue
        Public SubaccountCD As StringValue
        Public SubaccountID As IntegerValue
    End Class

    ''' <summary>
    ''' Project row returned by GetProjects; unlike most records here, rowNumber is a plain Integer
    ''' rather than a nullable one.
    ''' </summary>
    Public Class Projects
        Public id As String
        Public rowNumber As Integer
        Public note As StringValue
        Public Assets As DoubleValue
        Public Customer As StringValue
        Public Description As StringValue
        Public Expenses As DoubleValue
        Public ExternalRefNbr As StringValue
        Public Hold As BooleanValue
        Public Income As DoubleValue
        Public LastModifiedDateTime As DateTimeValue
        Public Liabilities As DoubleValue
        Public ProjectID As StringValue
        Public ProjectTemplateID As StringValue
        Public Status As StringValue
        Public custom As StringValue
    End Class

    ''' <summary>
    ''' Project task row returned by GetProjectTasks; Default is bracketed because it is a Visual
    ''' Basic keyword.
    ''' </summary>
    Public Class ProjectTasks
        Public id As String
        Public rowNumber As Integer
        Public note As StringValue
        Public [Default] As BooleanValue
        Public Description As StringValue
        Public ExternalRefNbr As StringValue
        Public LastModifiedDateTime As DateTimeValue
        Public ProjectID As StringValue
        Public ProjectTaskID As StringValue
        Public Status As StringValue
        Public custom As StringValue
    End Class


    ''' <summary>
    ''' Reads the employee list and, when GetPayDetails is set, one pay-detail request per active
    ''' employee with a non-empty ID. It returns False only when the list request fails; individual
    ''' pay-detail failures are swallowed so that one bad employee does not stop the batch.
    ''' </summary>
    Public Function GetEmployees(form As Form, _
                        URL As String, _
                        AuthID As String, _
                        AuthSecret As String, _
                        GetPayDetails As Boolean, _
                        ByRef outEmployees As EmployeeDataWithPayDetails, _
                        ByRef outError As String) As Boolean

        Dim strResponse As String = ""
        If HTTP_POST(form, _
                     URL, _
                     AuthID, _
                     AuthSecret, _
                     StringTable.StringTable.GetMessageText(269172), _
                     "GET", _
                     strResponse, _
                     Nothing, _
                     outError, _
                     0) = False Then Return False
        ' This list is both returned to the caller and drives the pay-detail loop, so its order
        ' defines the order of EmployeePayDetails.
        Dim EmployeeDetails As List(Of EmployeeData) = JSONUtils.JSON_Deserialise(Of List(Of EmployeeData))(strResponse)
        Dim Employees As New List(Of PayDetails)
        If GetPayDetails Then
            For i As Integer = 0 To EmployeeDetails.Count - 1
                Dim PayDetail As New PayDetails

                ' ID and name are set first so that the entry still identifies the employee when
                ' no pay detail is fetched. The name wrapper is the same object as the one in the
                ' employee record, not a separate instance.
                PayDetail.EmployeeID = New StringValue
                PayDetail.EmployeeID.value = EmployeeDetails(i).EmployeeID.value
                PayDetail.Employeename = EmployeeDetails(i).EmployeeName
                ' Employees whose status is anything other than the exact text Active keep a
                ' pay-detail entry holding only ID and name.
                If EmployeeDetails(i).Status.value = "Active" Then
                    If EmployeeDetails(i).EmployeeID.value <> "" Then
                        ' On success the PayDetail variable is replaced through the ByRef argument
                        ' by the deserialised reply, so the ID and name set above give way to
                        ' whatever the reply contains.
                        If GetEmployeePayDetails(form, URL, AuthID, AuthSecret, EmployeeDetails(i).EmployeeID.value, PayDetail, outError) = False Then
                            ' Clearing outError keeps one employee's failure from surfacing after
                            ' GetEmployees returns True; the entry keeps only ID and name.
                            outError = ""
                        End If
                    End If
                End If
                ' Added for every employee whatever its status, so EmployeePayDetails(i) matches
                ' EmployeeData(i).
                Employees.Add(PayDetail)
            Next
        End If
        outEmployees = New EmployeeDataWithPayDetails
        outEmployees.EmployeeData = EmployeeDetails
        outEmployees.EmployeePayDetails = Employees
        Return True
    End Function


    ''' <summary>
    ''' Requests the active pay details of one employee and replaces outPayDetails with the whole
    ''' deserialised reply; on failure outPayDetails is left as it was and outError holds the
    ''' reason.
    ''' </summary>
    Public Function GetEmployeePayDetails(form As Form, _
                            URL As String, _
                            AuthID As String, _
                            AuthSecret As String, _
                            EmployeeID As String, _
                            ByRef outPayDetails As PayDetails, _
                            ByRef outError As String) As Boolean

        Dim strResponse As String = ""
        If HTTP_POST(form, _
                     URL, _
                     AuthID, _
                     AuthSecret, _
                     "Employee/GetEmployeePayDetail?employeeID=" & EmployeeID & "&status=Active", _
                     "GET", _
                     strResponse, _
                     Nothing, _
                     outError, _
                     0) = False Then Return False
        outPayDetails = JSONUtils.JSON_Deserialise(Of PayDetails)(strResponse)

        Return True

    End Function

    ''' <summary>
    ''' Sends the caller's JSON as a PUT body; the reply text is read but not parsed, so True only
    ''' means the HTTP call succeeded. HTTP_POST never retries PUT requests.
    ''' </summary>
    Public Function UpdateEmployeePayDetails(form As Form, _
                                URL As String, _
                                AuthID As String, _
                                AuthSecret As String, _
                                ByRef PayDetailsToUpdate As String, _
                                ByRef outError As String) As Boolean
        Dim strResponse As String = ""
        If HTTP_POST(form, _
                     URL, _
                     AuthID, _
                     AuthSecret, _
                     "Employee/updatePayDetails", _
                     "PUT", _
                     strResponse, _
                     PayDetailsToUpdate, _
                     outError, _
                     0) = False Then Return False
        Return True

    End Function

    ''' <summary>
    ''' Fills outPayItems with the active pay items as clsPayCat entries. The list must already
    ''' exist because it is cleared, not created, and the clear happens only after a successful
    ''' request, so on failure the caller's list keeps its earlier contents.
    ''' </summary>
    Public Function GetPayItems(form As Form, _
                            URL As String, _
                            AuthID As String, _
                            AuthSecret As String, _
                            ByRef outPayItems As List(Of Xero.modXero.clsPayCat), _
                            ByRef outError As String) As Boolean

        Dim strResponse As String = ""
        If HTTP_POST(form, _
                     URL, _
                     AuthID, _
                     AuthSecret, _
                     "Timesheets/GetPayItems", _
                     "GET", _
                     strResponse, _
                     Nothing, _
                     outError, _
                     0) = False Then Return False
        Dim PayItemList As List(Of PayItems) = JSONUtils.JSON_Deserialise(Of List(Of PayItems))(strResponse)
        outPayItems.Clear()
        For i As Integer = 0 To PayItemList.Count - 1
            ' A null Active value compares as Nothing, which If treats as false, so such items are
            ' skipped together with inactive ones.
            If PayItemList(i).Active.value = True Then
                ' A null Type is replaced by a fixed message-table text so that every clsPayCat
                ' gets a non-null type.
                outPayItems.Add(New Xero.modXero.clsPayCat(PayItemList(i).Description.value, If(PayItemList(i).Type.value Is Nothing, StringTable.StringTable.GetMessageText(269448), PayItemList(i).Type.value), PayItemList(i).PayItemID.value))
            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' Same pattern as GetPayItems for leave entitlements: the caller's list is cleared only after
    ''' a successful request, and each active entitlement becomes a clsPayCat with an empty type.
    ''' </summary>
    Public Function GetEntitlements(form As Form, _
                       URL As String, _
                       AuthID As String, _
                       AuthSecret As String, _
                       ByRef outEntitlements As List(Of Xero.modXero.clsPayCat), _
                       ByRef outError As String) As Boolean

        Dim strResponse As String = ""
        If HTTP_POST(form, _
                     URL, _
                     AuthID, _
                     AuthSecret, _
                     "Timesheets/GetLeaveTypes", _
                     "GET", _
                     strResponse, _
                     Nothing, _
                     outError, _
                     0) = False Then Return False
        Dim EntitlementList As List(Of Entitlements) = JSONUtils.JSON_Deserialise(Of List(Of Entitlements))(strResponse)
        outEntitlements.Clear()

        For i As Integer = 0 To EntitlementList.Count - 1
            If EntitlementList(i).Active.value = True Then
                outEntitlements.Add(New Xero.modXero.clsPayCat(EntitlementList(i).Description.value, "", EntitlementList(i).EntitlementID.value))
            End If
        Next

        Return True

    End Function


    ''' <summary>
    ''' Sends the timesheet JSON as a PUT body and reads the batch number from the reply. A missing
    ''' reply object, batch field or batch value all count as success; only a batch number equal to
    ''' one fixed message-table text is reported as failure.
    ''' </summary>
    Public Function CreateTimesheet(form As Form, _
                            URL As String, _
                            AuthID As String, _
                            AuthSecret As String, _
                            Timesheet As String, _
                            ByRef outError As String) As Boolean

        Dim strResponse As String = ""
        If HTTP_POST(form, _
                     URL, _
                     AuthID, _
                     AuthSecret, _
                     StringTable.StringTable.GetMessageText(225988), _
                     "PUT", _
                     strResponse, _
                     Timesheet, _
                     outError, _
                     0) = False Then Return False

        ' Parsed only to detect that failure marker; the batch number itself is not returned to
        ' the caller.
        Dim batchID As BatchFromCreatedTimesheet = JSONUtils.JSON_Deserialise(Of BatchFromCreatedTimesheet)(strResponse)
        If batchID Is Nothing Then Return True
        If batchID.Batchnumber Is Nothing Then Return True
        If batchID.Batchnumber.value Is Nothing Then Return True
        If batchID.Batchnumber.value = StringTable.StringTable.GetMessageText(269488) Then
            ' The error text carries the whole submitted JSON so the caller can see which
            ' timesheet was rejected.
            outError = "Error creating timesheet: " & Timesheet
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Appends to TimesheetDetails every batch whose first detail row has a pay effective date
    ''' equal to TimesheetDate; the list must already exist and is not cleared. Full pages of 100
    ''' are probed by the date of their first batch that has details, moving forward while that date
    ''' is before the target, then the code steps back one page and scans that page from last to
    ''' first.
    ''' </summary>
    Public Function GetTimesheets(Form As Form, _
                                  URL As String, _
                                  AuthID As String, _
                                  AuthSecret As String, _
                                  TimesheetDate As Date, _
                                  ByRef TimesheetDetails As List(Of TimesheetData), _
                                  ByRef outError As String) As Boolean

        Dim strResponse As String = ""
        ' Number of records to skip, passed to HTTP_POST, which turns a positive value into a
        ' paging parameter on the GET.
        Dim intRecordsToSkip As Integer = 0
        ' False while probing pages; True once the page to scan has been chosen, which also drops
        ' an extra message-table suffix from the list path.
        Dim blnReadRemaining As Boolean = False
        Dim AllTimesheets As List(Of TimesheetData)
        Dim strFirstResponse As String
        Dim FirstTimesheet As TimesheetData
        Dim intIndex As Integer
        Dim TSDate As Date

ReadTimesheets:
        ' Re-entered through the ReadTimesheets label for every probe and for the final page read.
        If HTTP_POST(Form, _
                     URL, _
                     AuthID, _
                     AuthSecret, _
                     StringTable.StringTable.GetMessageText(225988) & If(blnReadRemaining = False, StringTable.StringTable.GetMessageText(269712), ""), _
                     "GET", _
                     strResponse, _
                     Nothing, _
                     outError, _
                     intRecordsToSkip) = False Then
            Return False
        End If
        AllTimesheets = JSONUtils.JSON_Deserialise(Of List(Of TimesheetData))(strResponse)

        If blnReadRemaining = False Then
            If AllTimesheets IsNot Nothing Then
                ' Only a page of exactly 100 entries is treated as full; a shorter page is taken
                ' as the last and is not probed further.
                If AllTimesheets.Count = 100 Then
                    strFirstResponse = ""
                    ' The list entries are fetched again by id to read their details, because the
                    ' date check needs a detail row.
                    If HTTP_POST(Form, _
                                 URL, _
                                 AuthID, _
                                 AuthSecret, _
                                 StringTable.StringTable.GetMessageText(269734) & AllTimesheets(0).id & StringTable.StringTable.GetMessageText(269758), _
                                 "GET", _
                                 strFirstResponse, _
                                 Nothing, _
                                 outError, _
                                 0) = False Then
                        Return False
                    End If
                    FirstTimesheet = JSONUtils.JSON_Deserialise(Of TimesheetData)(strFirstResponse)
                    intIndex = 0
                    If FirstTimesheet IsNot Nothing Then
                        If FirstTimesheet.TimesheetDetail IsNot Nothing Then
                            ' Steps through the page until a batch with at least one detail row is
                            ' found or the last entry has been fetched; if none has details, no
                            ' date can be read and probing stops on this page.
                            Do While FirstTimesheet.TimesheetDetail.Count = 0 AndAlso intIndex < AllTimesheets.Count - 1
                                strFirstResponse = ""
                                intIndex = intIndex + 1
                                If HTTP_POST(Form, _
                                             URL, _
                                             AuthID, _
                                             AuthSecret, _
                                             StringTable.StringTable.GetMessageText(269734) & AllTimesheets(intIndex).id & StringTable.StringTable.GetMessageText(269758), _
                                             "GET", _
                                             strFirstResponse, _
                                             Nothing, _
                                             outError, _
                                             0) = False Then
                                    Return False
                                End If
                                FirstTimesheet = JSONUtils.JSON_Deserialise(Of TimesheetData)(strFirstResponse)
                            Loop
                        End If
                    End If
                    If FirstTimesheet IsNot Nothing Then
                        If FirstTimesheet.TimesheetDetail IsNot Nothing Then
                            If FirstTimesheet.TimesheetDetail.Count > 0 Then
                                ' This date decides the paging direction. Example: the target is
                                ' the 10th, page 0 is full and its first dated batch is the 3rd,
                                ' so the skip becomes 100 and page 1 is probed; if that starts on
                                ' the 12th, probing stops with a skip of 100.
                                TSDate = CDate(FirstTimesheet.TimesheetDetail(0).Payeffectivedate.value)
                                If TSDate.Date < TimesheetDate.Date Then
                                    ' Moves the probe forward one full page and restarts the read
                                    ' from the label.
                                    intRecordsToSkip = intRecordsToSkip + 100
                                    strResponse = ""
                                    AllTimesheets = New List(Of TimesheetData)
                                    GoTo ReadTimesheets
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Probing overshoots by one page, so the skip is stepped back 100. In the example
            ' above, a skip of 100 becomes 0 and page 0 is read again in scan mode; with a skip of
            ' 0 the page already read is scanned as is.
            If intRecordsToSkip >= 100 Then
                intRecordsToSkip = intRecordsToSkip - 100
                blnReadRemaining = True
                strResponse = ""
                AllTimesheets = New List(Of TimesheetData)
                GoTo ReadTimesheets
            End If
        End If

        ' Scans from the last entry towards the first, fetching each batch by id so its detail
        ' rows are available.
        For i As Integer = AllTimesheets.Count - 1 To 0 Step -1
            Dim strDetailResponse As String = ""
            If HTTP_POST(Form, _
                         URL, _
                         AuthID, _
                         AuthSecret, _
                         StringTable.StringTable.GetMessageText(269734) & AllTimesheets(i).id & StringTable.StringTable.GetMessageText(269758), _
                         "GET", _
                         strDetailResponse, _
                         Nothing, _
                         outError, _
                         0) = False Then
                Return False
            End If
            Dim SingleTimesheet As TimesheetData = JSONUtils.JSON_Deserialise(Of TimesheetData)(strDetailResponse)
            If SingleTimesheet.TimesheetDetail.Count > 0 Then
                If SingleTimesheet.TimesheetDetail(0).Payeffectivedate IsNot Nothing Then
                    If SingleTimesheet.TimesheetDetail(0).Payeffectivedate.value IsNot Nothing Then
                        ' Batches whose first detail has no parseable pay effective date are
                        ' passed over without stopping the scan.
                        If IsDate(SingleTimesheet.TimesheetDetail(0).Payeffectivedate.value) Then
                            TSDate = CDate(SingleTimesheet.TimesheetDetail(0).Payeffectivedate.value)
                            ' The first batch dated before the target ends the whole call with
                            ' success, since the scan works backwards and everything before it is
                            ' taken as older.
                            If TSDate.Date < TimesheetDate.Date Then
                                Return True
                            End If
                            TSDate = CDate(SingleTimesheet.TimesheetDetail(0).Payeffectivedate.value)
                            ' Batches dated after the target are skipped; only exact date matches
                            ' are collected.
                            If TSDate.Date = TimesheetDate.Date Then
                                TimesheetDetails.Add(SingleTimesheet)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Deletes the given timesheet batches, but first checks them all and deletes nothing when any
    ''' batch has a detail row with a non-empty PayrunID; in that case it returns False with a
    ''' message listing those batches.
    ''' </summary>
    Public Function DeleteTimesheets(form As Form, _
                           URL As String, _
                           AuthID As String, _
                           AuthSecret As String, _
                           TimesheetDetails As List(Of TimesheetData), _
                           ByRef outError As String) As Boolean

        Dim strError As String = ""
        For j As Integer = 0 To TimesheetDetails.Count - 1
            ' At most one row per batch is reported: the loop exits at the first row with a pay
            ' run ID, and also at that row when the batch has no batch number, so such a batch is
            ' not listed and is still deleted below.
            For i As Integer = 0 To TimesheetDetails(j).TimesheetDetail.Count - 1
                If TimesheetDetails(j).TimesheetDetail(i).PayrunID IsNot Nothing AndAlso TimesheetDetails(j).TimesheetDetail(i).PayrunID.value <> "" Then
                    If TimesheetDetails(j).Batchnumber Is Nothing OrElse TimesheetDetails(j).Batchnumber.value = "" Then Exit For
                    ' On the first hit the message is still empty, so no line break is added and
                    ' the heading is set; the first batch text follows the heading with no
                    ' separator, and each later batch starts on a new line.
                    If strError <> "" Then strError = strError & vbNewLine
                    If strError = "" Then strError = "The following timesheets total the same amount as the invoice, but will not be automatically deleted because they belong to an official pay run:"
                    strError = strError & "Timesheet Batch:" & TimesheetDetails(j).Batchnumber.value & " within payrun ID: " & TimesheetDetails(j).TimesheetDetail(i).PayrunID.value
                    Exit For
                End If
            Next
        Next

        If strError <> "" Then
            outError = strError
            Return False
        End If

        ' Deletes batch by batch in list order and stops at the first failure; batches already
        ' deleted stay deleted. DELETE requests are not retried by HTTP_POST.
        For i As Integer = 0 To TimesheetDetails.Count - 1
            If HTTP_POST(form, _
                              URL, _
                              AuthID, _
                              AuthSecret, _
                              StringTable.StringTable.GetMessageText(269734) & TimesheetDetails(i).id, _
                              "DELETE", _
                              "", _
                              Nothing, _
                              outError, _
                              0) = False Then

                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Reads subaccounts from a different endpoint by temporarily setting the shared endpoint name
    ''' and version, then restoring them on both the failure and the success path so later calls use
    ''' the previous values. On failure it returns an empty list and outError holds the reason.
    ''' </summary>
    Public Function GetSubAccounts(form As Form, _
                                   URL As String, _
                                   AuthID As String, _
                                   AuthSecret As String, _
                                   ByRef outError As String) As List(Of SubAccounts)

        ' Saved before the override because every other call in the module builds its URL from
        ' these shared fields.
        Dim PrevEndpoint As String = MYOBAdvanced_EndpointName
        Dim PrevVersion As String = MYOBAdvanced_EndpointVersion
        MYOBAdvanced_EndpointName = "Timesheets"
        MYOBAdvanced_EndpointVersion = StringTable.StringTable.GetMessageText(269148)
        Dim strResponse As String = ""
        If HTTP_POST(form, _
                     URL, _
                     AuthID, _
                     AuthSecret, _
                     "GetTimesheetSubaccounts", _
                     "GET", _
                     strResponse, _
                     Nothing, _
                     outError, _
                     0) = False Then
            ' Restored before returning so that a failed lookup does not leave later requests
            ' pointed at the override endpoint.
            MYOBAdvanced_EndpointName = PrevEndpoint
            MYOBAdvanced_EndpointVersion = PrevVersion
            Return New List(Of SubAccounts)
        End If
        MYOBAdvanced_EndpointName = PrevEndpoint
        MYOBAdvanced_EndpointVersion = PrevVersion
        Return JSONUtils.JSON_Deserialise(Of List(Of SubAccounts))(strResponse)

    End Function

    ''' <summary>
    ''' Same temporary endpoint override and restore as GetSubAccounts, reading the project list; an
    ''' empty list means the request failed.
    ''' </summary>
    Public Function GetProjects(form As Form, _
                                URL As String, _
                                AuthID As String, _
                                AuthSecret As String, _
                                ByRef outError As String) As List(Of Projects)

        Dim PrevEndpoint As String = MYOBAdvanced_EndpointName
        Dim PrevVersion As String = MYOBAdvanced_EndpointVersion
        MYOBAdvanced_EndpointName = "Timesheets"
        MYOBAdvanced_EndpointVersion = StringTable.StringTable.GetMessageText(269148)
        Dim strResponse As String = ""
        If HTTP_POST(form, _
                     URL, _
                     AuthID, _
                     AuthSecret, _
                     "Projects", _
                     "GET", _
                     strResponse, _
                     Nothing, _
                     outError, _
                     0) = False Then
            MYOBAdvanced_EndpointName = PrevEndpoint
            MYOBAdvanced_EndpointVersion = PrevVersion
            Return New List(Of Projects)
        End If
        MYOBAdvanced_EndpointName = PrevEndpoint
        MYOBAdvanced_EndpointVersion = PrevVersion
        Return JSONUtils.JSON_Deserialise(Of List(Of Projects))(strResponse)

    End Function

    ''' <summary>
    ''' Same temporary endpoint override and restore as GetSubAccounts, reading project tasks; an
    ''' empty list means the request failed.
    ''' </summary>
    Public Function GetProjectTasks(form As Form, _
                                URL As String, _
                                AuthID As String, _
                                AuthSecret As String, _
                                ByRef outError As String) As List(Of ProjectTasks)

        Dim PrevEndpoint As String = MYOBAdvanced_EndpointName
        Dim PrevVersion As String = MYOBAdvanced_EndpointVersion
        MYOBAdvanced_EndpointName = "Timesheets"
        MYOBAdvanced_EndpointVersion = StringTable.StringTable.GetMessageText(269148)
        Dim strResponse As String = ""
        If HTTP_POST(form, _
                     URL, _
                     AuthID, _
                     AuthSecret, _
                     "ProjectTasks", _
                     "GET", _
                     strResponse, _
                     Nothing, _
                     outError, _
                     0) = False Then
            MYOBAdvanced_EndpointName = PrevEndpoint
            MYOBAdvanced_EndpointVersion = PrevVersion
            Return New List(Of ProjectTasks)
        End If
        MYOBAdvanced_EndpointName = PrevEndpoint
        MYOBAdvanced_EndpointVersion = PrevVersion
        Return JSONUtils.JSON_Deserialise(Of List(Of ProjectTasks))(strResponse)

    End Function


    ''' <summary>
    ''' Sends one request with the method given in REQ_TYPE and returns the reply body in strOutput.
    ''' It refreshes the token when needed, adds paging for GETs, logs to the debug window when it
    ''' is open, and retries GETs on failure. Only PUT and one other method taken from the message
    ''' table send JSONInput as a body.
    ''' </summary>
    Private Function HTTP_POST(form As Form, _
                               URL As String, _
                               AuthID As String, _
                               AuthSecret As String, _
                               [Function] As String, _
                               REQ_TYPE As String, _
                               ByRef strOutput As String, _
                               JSONInput As String, _
                               ByRef strError As String, _
                               intMoreRecordsAfter As Integer) As Boolean

        Dim successful As Boolean
        Dim blnSendsBody As Boolean
        Dim dtTokenCheck As Date
        Dim strPaging As String
        Dim strEndpoint As String
        Dim full_stri As String
        Dim httpreq As HttpWebRequest
        Dim wbproxy As IWebProxy
        Dim stpwatchDC As Stopwatch
        Dim intRetries As Integer = 0

RetryRequest:
        ' A new stopwatch per attempt, so the logged time covers only the latest attempt.
        stpwatchDC = New Stopwatch
        stpwatchDC.Start()
        blnSendsBody = False
        If REQ_TYPE = StringTable.StringTable.GetMessageText(15884) OrElse REQ_TYPE = "PUT" Then
            blnSendsBody = True
        End If

        ' Token check, for example: token taken at 10:00; at 10:06 the check time is 10:01, which
        ' is later, so a new token is fetched; at 10:04 the check time is 9:59 and the cached
        ' token is reused.
        dtTokenCheck = Now
        dtTokenCheck = dtTokenCheck.AddMinutes(-5)
        If MYOBAdvanced_AccessToken = "" OrElse dtTokenCheck > MYOBAdvanced_TokenTime Then
            ' If no token can be obtained, the call returns False before any request is sent and
            ' strError is left as it was passed in.
            If GetMYOBAdvancedTokenFromAPI(form, _
                                           URL, _
                                           AuthID, _
                                           AuthSecret) = False Then
                successful = False
                Return successful
            End If
            ' The timestamp is set here, not in the token function, so only refreshes made through
            ' this path reset the five-minute window.
            MYOBAdvanced_TokenTime = Now
        End If

        ' Requests with a body never get paging, even when a skip count is passed.
        If blnSendsBody Then
            strPaging = ""
        ElseIf intMoreRecordsAfter > 0 Then
            ' The paging text is one of two message-table strings, chosen by whether the function
            ' path already contains the first of them, then a third string and the skip count.
            strPaging = If([Function].Contains(StringTable.StringTable.GetMessageText(23088)), StringTable.StringTable.GetMessageText(30276), StringTable.StringTable.GetMessageText(23088)) & StringTable.StringTable.GetMessageText(187352) & intMoreRecordsAfter.ToString()
        Else
            strPaging = ""
        End If

        ' Removes one trailing character equal to the separator used below so that joining the
        ' base URL does not double it; only one such character is removed.
        If URL.EndsWith(StringTable.StringTable.GetMessageText(17368)) Then
            URL = URL.Substring(0, URL.Length - 1)
        End If

        strEndpoint = MYOBAdvanced_EndpointName
        If MYOBAdvanced_EndpointName = StringTable.StringTable.GetMessageText(269132) Then
            ' The NZ substitution applies only while the endpoint name still holds its initial
            ' value.
            If _comodFiles.GarviDex.Country = modEnums.enmCountry.NZ Then
                strEndpoint = StringTable.StringTable.GetMessageText(270192)
            End If
        End If

        ' Full URL: base URL, a fixed path text, endpoint, separator, version, separator, function
        ' path, then any paging text.
        full_stri = URL & StringTable.StringTable.GetMessageText(270208) & strEndpoint & StringTable.StringTable.GetMessageText(17368) & MYOBAdvanced_EndpointVersion & StringTable.StringTable.GetMessageText(17368) & [Function] & strPaging

        Try
            httpreq = DirectCast(WebRequest.Create(full_stri), HttpWebRequest)
            wbproxy = WebRequest.DefaultWebProxy
            wbproxy.Credentials = CredentialCache.DefaultCredentials
            ' ServicePointManager.SecurityProtocol is process-wide, so this assignment affects
            ' every other .NET web request in the application.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            httpreq.Proxy = wbproxy
            httpreq.UseDefaultCredentials = True
            ' With keep-alive off, each attempt uses its own connection.
            httpreq.KeepAlive = False
            httpreq.Accept = "application/json"
            httpreq.AutomaticDecompression = DecompressionMethods.GZip
            ' Authorization-style header whose value is a fixed prefix followed by the cached
            ' token, so a refreshed token is used on every retry.
            httpreq.Headers.Add(StringTable.StringTable.GetMessageText(16056), StringTable.StringTable.GetMessageText(98698) & MYOBAdvanced_AccessToken)
            httpreq.Method = REQ_TYPE
            httpreq.ContentType = "application/json"

            If blnSendsBody Then
                Using requestStream As Stream = httpreq.GetRequestStream()
                    ' The body is encoded as UTF-8 to match the JSON content type set above.
                    Dim bytes As Byte() = Encoding.UTF8.GetBytes(JSONInput)
                    requestStream.Write(bytes, 0, bytes.Length)
                    requestStream.Close()
                End Using
            End If

            Using resps As HttpWebResponse = DirectCast(httpreq.GetResponse(), HttpWebResponse)
                Using srr As New StreamReader(resps.GetResponseStream())
                    strOutput = srr.ReadToEnd()
                    stpwatchDC.Stop()
                    ' Each successful call adds a row to the debug list with elapsed milliseconds,
                    ' the URL and the reply, but only while that form exists and is not disposed.
                    If _comodMain.gfrmDebugAPI IsNot Nothing Then
                        If Not _comodMain.gfrmDebugAPI.IsDisposed Then
                            Dim li As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(stpwatchDC.ElapsedMilliseconds))
                            li.SubItems.Add(full_stri)
                            li.SubItems.Add(strOutput)
                            li.Tag = strOutput
                        End If
                    End If
                    successful = True
                End Using
            End Using

        Catch ex As WebException
            ' The server's error body is preferred over the exception message because it usually
            ' carries the API's own explanation.
            If ex.Response IsNot Nothing Then
                Using errorStream As Stream = ex.Response.GetResponseStream()
                    Using errorReader As New StreamReader(errorStream)
                        strError = errorReader.ReadToEnd()
                    End Using
                End Using
            Else
                strError = StringTable.StringTable.GetMessageText(180582) & ex.Message
            End If

            ' Retry rules, shared with the general catch below: only GET is retried. An error
            ' containing one message-table text allows retries while the count is 0, 1 or 2,
            ' giving up to four attempts; any other error gets one retry. Each retry clears
            ' strError and goes back through the token check.
            If strError.ToLower().Contains(StringTable.StringTable.GetMessageText(270228)) Then
                If REQ_TYPE = "GET" Then
                    If intRetries <= 2 Then
                        strError = ""
                        intRetries = intRetries + 1
                        GoTo RetryRequest
                    End If
                End If
            End If
            If REQ_TYPE = "GET" Then
                If intRetries < 1 Then
                    strError = ""
                    intRetries = intRetries + 1
                    GoTo RetryRequest
                End If
            End If

            ' The WebException path logs only the final failed attempt, after all retries have
            ' been used.
            If _comodMain.gfrmDebugAPI IsNot Nothing Then
                If Not _comodMain.gfrmDebugAPI.IsDisposed Then
                    Dim li As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(stpwatchDC.ElapsedMilliseconds))
                    li.SubItems.Add(full_stri)
                    li.SubItems.Add(strError)
                    li.Tag = strError
                End If
            End If
            stpwatchDC.Stop()
            successful = False

        Catch ex As Exception
            strError = ex.Message
            If _comodMain.gfrmDebugAPI IsNot Nothing Then
                If Not _comodMain.gfrmDebugAPI.IsDisposed Then
                    Dim li As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(stpwatchDC.ElapsedMilliseconds))
                    li.SubItems.Add(full_stri)
                    li.SubItems.Add(strError)
                    li.Tag = strError
                End If
            End If

            If strError.ToLower().Contains(StringTable.StringTable.GetMessageText(270228)) Then
                If REQ_TYPE = "GET" Then
                    If intRetries <= 2 Then
                        strError = ""
                        intRetries = intRetries + 1
                        GoTo RetryRequest
                    End If
                End If
            End If
            If REQ_TYPE = "GET" Then
                If intRetries < 1 Then
                    strError = ""
                    intRetries = intRetries + 1
                    GoTo RetryRequest
                End If
            End If

            stpwatchDC.Stop()
            successful = False
        End Try

        ' True only when a reply body was read; strError holds the last attempt's error otherwise.
        Return successful
    End Function

    ''' <summary>
    ''' Throttle for spacing out calls: the first call only starts the stopwatch; each later call
    ''' busy-waits while pumping UI messages until 1100 ms have passed since the previous call
    ''' returned, then restarts. For example, a call 300 ms after the previous one waits about 800
    ''' ms.
    ''' </summary>
    Private Sub WaitBetweenRequests()
        If swThrottle Is Nothing Then
            swThrottle = New Stopwatch
            swThrottle.Start()
            Return
        End If
        Do While swThrottle.ElapsedMilliseconds < 1100
            My.Application.DoEvents()
        Loop
        swThrottle.Restart()
    End Sub

    ''' <summary>
    ''' Gets a token into the cached token field through the OAuth helper, looping while the helper
    ''' reports that the user must authorise in a browser. It returns False when the helper fails or
    ''' the user cancels the prompt; it does not set the token timestamp, which HTTP_POST does.
    ''' </summary>
    Public Function GetMYOBAdvancedTokenFromAPI(Form As Form, URL As String, AuthID As String, AccessSecret As String) As Boolean
        Dim blnAuthorisationRequired As Boolean = False
        Dim strAuthorisationURL As String = ""
        Do
            ' The site name is shared global state, so once defaulted to the session user name it
            ' keeps that value for later calls.
            If _comodMain.gsSiteNameToUseForAuthThroughAPI = "" Then
                'Haven't logged in yet
                _comodMain.gsSiteNameToUseForAuthThroughAPI = Cloud.Session.modSession.Username
            End If

            ' The cached token field is passed ByRef, so a successful call replaces the token used
            ' by HTTP_POST.
            If OAuthUtilsv2_0.modAPIOAuthv2_0.GetMYOBAdvancedToken(Form, _comodMain.gsSiteNameToUseForAuthThroughAPI, URL, AuthID, AccessSecret, blnAuthorisationRequired, strAuthorisationURL, MYOBAdvanced_AccessToken, True, False) = False Then
                Return False
            End If

            If blnAuthorisationRequired Then
                ' The authorisation URL from the helper is handed to Process.Start, then an
                ' OK/Cancel prompt with message-table text waits for the user; OK repeats the
                ' token request, Cancel abandons it.
                Process.Start(strAuthorisationURL)
                If MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(187442), MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then
                    Return False
                End If
            End If
        Loop While blnAuthorisationRequired

        Return True
    End Function

End Module
End Namespace
