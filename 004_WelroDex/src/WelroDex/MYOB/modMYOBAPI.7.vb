' Fetches MYOB journal transactions, customers, timesheets, employees and entitlements as typed
' lists, and pairs timesheets or payroll details with their employees. Each list fetch builds an
' OData query, calls ExecuteWithFormLock for the first page, then keeps following NextPageLink and
' appending each page's Items until no link is left. Every fetch starts its out list afresh, so a
' failed call leaves a partial or empty list along with outError. Only on success, and only when
' ReenableFormOnSuccess is set and a Form is given, is the form's wait cursor cleared and the form
' enabled again.
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.Windows

Namespace WelroDex.MYOB
    Partial Public Module modMYOBAPI
        ''' <summary>
        ''' Returns 0 on any failed page, and on success returns True converted to Integer, which VB
        ''' makes -1, so callers should test for nonzero rather than for 1.
        ''' </summary>
        Public Function GetJournalTransactions(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, ForAccountNames As List(Of String), StartDate As Date, EndDate As Date, ByRef outEntries As List(Of _JournalTransactionList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Integer
            Dim entries As New _JournalTransactionList

            outEntries = New List(Of _JournalTransactionList.Item)

            Dim ODataQuery As String

            ' ForAccountNames must hold at least one name, because index 0 is read without a
            ' check. Names go through ODataEncode before being placed inside single quotes.
            ODataQuery = "$filter=Date ge datetime'" & Format(StartDate, "yyyy-MM-dd") & "' and Date le datetime'" & Format(EndDate, "yyyy-MM-dd") & "' and (JournalAccount/Name eq '" & ODataEncode(ForAccountNames(0)) & "'"

            ' Each further name adds an "or" clause, so for names A and B the filter ends
            ' "(JournalAccount/Name eq 'A' or JournalAccount/Name eq 'B')". The parentheses keep
            ' the "or" from escaping the two date conditions.
            For i = 1 To ForAccountNames.Count - 1
                ODataQuery &= " or JournalAccount/Name eq '" & ODataEncode(ForAccountNames(i)) & "'"
            Next
            ODataQuery &= ")"

            If ExecuteWithFormLock(Of _JournalTransactionList)(Form, PayrollFormat, "GeneralLedger/JournalTransaction", ODataQuery, False, entries, outError, False, False) = False Then
                Return 0
            End If

            ' The first page is kept before paging starts, so a one-page result needs no loop
            ' pass.
            outEntries.AddRange(entries.Items)

            Do While entries.NextPageLink IsNot Nothing
                ' Keeps only the query after the last "?", so a link ending
                ' "...JournalTransaction?$skip=400" becomes "$skip=400". If there is no "?",
                ' LastIndexOf gives -1, the start index becomes 0, and the whole link is passed
                ' on.
                Dim NextPage As String = entries.NextPageLink.ToString.Substring(entries.NextPageLink.ToString.LastIndexOf("?") + 1)

                ' The loop relies on each call replacing both Items and NextPageLink in entries;
                ' it ends when a page comes back without a link.
                If ExecuteWithFormLock(Of _JournalTransactionList)(Form, PayrollFormat, "GeneralLedger/JournalTransaction", NextPage, False, entries, outError, False, False) = False Then
                    Return 0
                End If

                outEntries.AddRange(entries.Items)
            Loop

            ' A failed page returns earlier, so this form reset runs only on the success path.
            If ReenableFormOnSuccess = True AndAlso Form IsNot Nothing Then
                Form.UseWaitCursor = False
                Form.Enabled = True
            End If

            Return True
        End Function

        Public Function GetCustomers(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, ByRef outCustomers As List(Of _CustomerList.Item), ByRef outError As String, Optional OverrideParameters As String = "", Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            ' VB's "=" treats Nothing as equal to "", so a Nothing override is passed on as an
            ' empty query. Both branches otherwise send the same parameters.
            If OverrideParameters = "" Then
                Return FetchCustomerPages(Form, PayrollFormat, "", outCustomers, outError, ReenableFormOnSuccess)
            End If
            Return FetchCustomerPages(Form, PayrollFormat, OverrideParameters, outCustomers, outError, ReenableFormOnSuccess)
        End Function

        Public Function GetCustomer(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, CustomerName As String, ByRef outCustomer As _CustomerList.Item, ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim outCustomers As New List(Of _CustomerList.Item)

            ' Matches on DisplayID exactly, and when several customers match, the first one
            ' returned is used.
            If Not FetchCustomerPages(Form, PayrollFormat, "$filter=DisplayID eq '" & ODataEncode(CustomerName) & "'", outCustomers, outError, ReenableFormOnSuccess) Then
                Return False
            End If
            If outCustomers.Count > 0 Then
                outCustomer = outCustomers(0)
                Return True
            End If

            ' On this path outCustomer keeps whatever value the caller passed in.
            outError = "Customer account not found for Customer name: " & CustomerName & "'"

            Return False
        End Function

        ''' <summary>
        ''' Shared by GetCustomers and GetCustomer. An empty ODataQuery requests the first page with
        ''' no filter, and later pages use the query taken from each NextPageLink.
        ''' </summary>
        Private Function FetchCustomerPages(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, ODataQuery As String, ByRef outCustomers As List(Of _CustomerList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim jCustomers As New _CustomerList
            Dim NextPage As String

            outCustomers = New List(Of _CustomerList.Item)

            If Not ExecuteWithFormLock(Of _CustomerList)(Form, PayrollFormat, "Contact/Customer", ODataQuery, False, jCustomers, outError, False, False) Then
                Return False
            End If

            outCustomers.AddRange(jCustomers.Items)

            Do While jCustomers.NextPageLink IsNot Nothing
                NextPage = jCustomers.NextPageLink.ToString.Substring(jCustomers.NextPageLink.ToString.LastIndexOf("?") + 1)

                If Not ExecuteWithFormLock(Of _CustomerList)(Form, PayrollFormat, "Contact/Customer", NextPage, False, jCustomers, outError, False, False) Then
                    Return False
                End If

                outCustomers.AddRange(jCustomers.Items)
            Loop

            If ReenableFormOnSuccess Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True
        End Function

        Public Function GetTimesheets(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, EndDate As Date, ByRef outTimesheets As List(Of _TimesheetList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim jtimesheets As New _TimesheetList

            outTimesheets = New List(Of _TimesheetList.Item)

            ' Both dates are written as yyyy-MM-dd and compared with ge and le, so both ends of
            ' the range are included.
            If ExecuteWithFormLock(Of _TimesheetList)(Form, PayrollFormat, "Payroll/Timesheet", "$filter=Date ge datetime'" & Format(StartDate, "yyyy-MM-dd") & "' and Date le datetime'" & Format(EndDate, "yyyy-MM-dd") & "'", False, jtimesheets, outError, False, False) = False Then
                Return False
            End If

            outTimesheets.AddRange(jtimesheets.Items)

            Do While jtimesheets.NextPageLink IsNot Nothing
                Dim NextPage As String = jtimesheets.NextPageLink.ToString.Substring(jtimesheets.NextPageLink.ToString.LastIndexOf("?") + 1)

                If ExecuteWithFormLock(Of _TimesheetList)(Form, PayrollFormat, "Payroll/Timesheet", NextPage, False, jtimesheets, outError, False, False) = False Then
                    ' Returning 0 from a Boolean function converts to False, the same failure
                    ' result as the first page.
                    Return 0
                End If

                outTimesheets.AddRange(jtimesheets.Items)
            Loop

            If ReenableFormOnSuccess = True AndAlso Form IsNot Nothing Then
                Form.UseWaitCursor = False
                Form.Enabled = True
            End If

            Return True
        End Function

        Public Function GetTimesheetsWithEmployeeDetails(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, EndDate As Date, ByRef outTimesheets As Dictionary(Of _TimesheetList.Item, _EmployeeList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim timesheets As New List(Of _TimesheetList.Item)
            Dim employees As New List(Of _EmployeeList.Item)

            ' False is passed here so the form stays disabled between the two fetches. Only the
            ' employee fetch that follows honours the caller's ReenableFormOnSuccess.
            If Not GetTimesheets(Form, PayrollFormat, StartDate, EndDate, timesheets, outError, False) Then
                Return False
            End If

            If Not GetEmployees(Form, PayrollFormat, employees, outError, ReenableFormOnSuccess) Then
                Return False
            End If

            outTimesheets = New Dictionary(Of _TimesheetList.Item, _EmployeeList.Item)

            ' The nested scan costs timesheets times employees comparisons. A timesheet whose
            ' Employee.UID matches no employee is left out of the result, and when several
            ' employees share a UID, only the first is paired.
            For t = 0 To timesheets.Count - 1
                For e = 0 To employees.Count - 1
                    If timesheets(t).Employee.UID = employees(e).UID Then
                        outTimesheets.Add(timesheets(t), employees(e))
                        Exit For
                    End If
                Next
            Next

            Return True
        End Function

        Public Function GetEmployeesWithPayrollDetails(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, TerminatedAfter As Date, ByRef outEmployees As Dictionary(Of _EmployeeList.Item, _EmployeePayrollDetailsList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim employees As New List(Of _EmployeeList.Item)
            Dim employeePayrollDetails As New List(Of _EmployeePayrollDetailsList.Item)

            ' The employee fetch is told not to re-enable the form, leaving that to the payroll
            ' details call that follows. TerminatedAfter is only passed through to
            ' GetEmployeePayrollDetails.
            If Not GetEmployees(Form, PayrollFormat, employees, outError, False) Then
                Return False
            End If

            If Not GetEmployeePayrollDetails(Form, PayrollFormat, TerminatedAfter, employeePayrollDetails, outError, ReenableFormOnSuccess) Then
                Return False
            End If

            outEmployees = New Dictionary(Of _EmployeeList.Item, _EmployeePayrollDetailsList.Item)

            ' Employees with no matching payroll details record are dropped from the dictionary,
            ' and an employee is paired with the first details record whose Employee.UID matches.
            For e = 0 To employees.Count - 1
                For epd = 0 To employeePayrollDetails.Count - 1
                    If employeePayrollDetails(epd).Employee.UID = employees(e).UID Then
                        outEmployees.Add(employees(e), employeePayrollDetails(epd))
                        Exit For
                    End If
                Next
            Next

            Return True
        End Function

        Public Function GetEmployees(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, ByRef outEmployees As List(Of _EmployeeList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim jemployees As New _EmployeeList
            Dim NextPage As String

            outEmployees = New List(Of _EmployeeList.Item)

            ' An empty query asks for employees with no filter, leaving page size to the server,
            ' so paging below is what gathers the full list.
            If Not ExecuteWithFormLock(Of _EmployeeList)(Form, PayrollFormat, "Contact/Employee", "", False, jemployees, outError, False, False) Then
                Return False
            End If

            outEmployees.AddRange(jemployees.Items)

            Do While jemployees.NextPageLink IsNot Nothing
                NextPage = jemployees.NextPageLink.ToString.Substring(jemployees.NextPageLink.ToString.LastIndexOf("?") + 1)

                If Not ExecuteWithFormLock(Of _EmployeeList)(Form, PayrollFormat, "Contact/Employee", NextPage, False, jemployees, outError, False, False) Then
                    Return False
                End If

                outEmployees.AddRange(jemployees.Items)
            Loop

            If ReenableFormOnSuccess Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True
        End Function

        Public Function GetEntitlements(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, ByRef outEntitlements As List(Of _EntitlementList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim NextPage As String
            Dim jEntitlements As New _EntitlementList

            outEntitlements = New List(Of _EntitlementList.Item)

            ' Entitlements are fetched without a filter and paged the same way as employees, using
            ' the query after the last "?" of each NextPageLink.
            If Not ExecuteWithFormLock(Of _EntitlementList)(Form, PayrollFormat, "Payroll/Entitlement", "", False, jEntitlements, outError, False, False) Then
                Return False
            End If

            outEntitlements.AddRange(jEntitlements.Items)

            Do While jEntitlements.NextPageLink IsNot Nothing
                NextPage = jEntitlements.NextPageLink.ToString.Substring(jEntitlements.NextPageLink.ToString.LastIndexOf("?") + 1)

                If Not ExecuteWithFormLock(Of _EntitlementList)(Form, PayrollFormat, "Payroll/Entitlement", NextPage, False, jEntitlements, outError, False, False) Then
                    Return False
                End If

                outEntitlements.AddRange(jEntitlements.Items)
            Loop

            ' As in the other fetches, failure returns earlier and leaves the form as
            ' ExecuteWithFormLock left it. The form is only re-enabled here when a Form was given.
            If ReenableFormOnSuccess = True Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True
        End Function

    End Module
End Namespace
