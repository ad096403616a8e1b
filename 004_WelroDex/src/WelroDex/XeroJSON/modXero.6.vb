' Builds lists of current employees and their leave balances from a payroll API, reading one of
' two JSON shapes chosen by the module-level Version. Each function first fetches the whole
' employee list and deserialises it with JSON_Deserialise. It then drops ended or non-current
' staff and makes one more GetAPIResponse call per remaining employee for detail or leave data.
' Results are appended to the caller's ByRef list, so that list must already exist and any entries
' it holds are kept. Only a failed first request returns False; a failed per-employee request just
' skips that employee.
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Web
Imports WelroDex.BridaToAPI1_0.SolriNia
Imports System.ServiceModel
Imports WelroDex.BridaToAPI2_1.Service_1_0_Client
Imports WelroDex.BridaToAPI2_1
Namespace WelroDex.XeroJSON
Partial Module modXero

    ''' <summary>
    ''' Fills outEmployeeInfo with one BasicEmployeeData per current employee, with a Rate taken
    ''' from that employee's detail response. Returns False only when the initial list request
    ''' fails.
    ''' </summary>
    Public Function GetEmployeeDetails(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outEmployeeInfo As List(Of BasicEmployeeData), ByRef outError As String) As Boolean
        Dim Response As String = ""
        Dim Response1 As String
        Dim ResponseNZ As String
        Dim allEmployeeDetails As Employees
        Dim allEmployeesNZ As EmployeesNZ
        Dim employeeNZDetails As EmployeesNZ
        Dim employeeDetails As EmployeeInfo


        If GetAPIResponse(Form, PayrollFormat, "Employees", Response, GetString(176882), "", False, outError, False, False) = False Then Return False

        ' Version picks the branch, so the list response and every detail response must be in the
        ' same shape for the deserialise calls to match.
        If Version = enumXeroVersion.NZ Then

            allEmployeesNZ = JSON_Deserialise(Of EmployeesNZ)(Response)

            For x As Int32 = 0 To allEmployeesNZ.employees.Count - 1

                ' An employee with any endDate counts as ended in this branch and gets no detail
                ' request.
                If allEmployeesNZ.employees(x).endDate.HasValue Then Continue For

                ResponseNZ = ""

                ' The detail path is the employee ID wrapped between two fixed strings. When the
                ' request fails the employee is left out entirely, yet the function still returns
                ' True.
                If GetAPIResponse(Form, PayrollFormat, GetString(297862), ResponseNZ, GetString(297894) & allEmployeesNZ.employees(x).employeeID & GetString(297992), "", False, outError, False, False) = False Then Continue For

                employeeNZDetails = JSON_Deserialise(Of EmployeesNZ)(ResponseNZ)

                Dim thisEmployee As New BasicEmployeeData
                thisEmployee.PayrollCode = allEmployeesNZ.employees(x).employeeID
                thisEmployee.FirstName = allEmployeesNZ.employees(x).firstName
                thisEmployee.LastName = allEmployeesNZ.employees(x).lastName
                ' Unlike the other branch, which copies the detail value as-is, this one converts
                ' dateOfBirth with ToString, so its text follows that type's default formatting.
                thisEmployee.DateOfBirth = allEmployeesNZ.employees(x).dateOfBirth.ToString()
                thisEmployee.Email = allEmployeesNZ.employees(x).email
                thisEmployee.Mobile = allEmployeesNZ.employees(x).phoneNumber
                thisEmployee.Gender = allEmployeesNZ.employees(x).gender
                thisEmployee.StartDate = allEmployeesNZ.employees(x).startDate

                ' Only the first salary-and-wages entry whose status matches the fixed string sets
                ' Rate. If none matches, Rate keeps the default of a new BasicEmployeeData.
                For i As Int32 = 0 To employeeNZDetails.salaryAndWages.Count - 1
                    If employeeNZDetails.salaryAndWages(i).status = GetString(243138) Then
                        ' If ratePerUnit has no value, reading .Value throws. The catch leaves
                        ' Rate unchanged, and the rounding below still runs.
                        Try
                            thisEmployee.Rate = employeeNZDetails.salaryAndWages(i).ratePerUnit.Value
                        Catch ex As Exception
                        End Try

                        ' Rounds to four decimals. For example, 25.123456 becomes 251234.56, then
                        ' Math.Round gives 251235, and dividing by 10000 gives 25.1235.
                        thisEmployee.Rate = Math.Round(thisEmployee.Rate * 10000, 0) / 10000
                        Exit For
                    End If
                Next

                outEmployeeInfo.Add(thisEmployee)

            Next

        Else

            allEmployeeDetails = JSON_Deserialise(Of Employees)(Response)

            For x As Int32 = 0 To allEmployeeDetails.EmployeeRecords.Count - 1

                ' A Nothing Status is rejected first, so the "Current" comparison below never sees
                ' it.
                If allEmployeeDetails.EmployeeRecords(x).Status Is Nothing Then Continue For

                If allEmployeeDetails.EmployeeRecords(x).Status <> "Current" Then Continue For

                Response1 = ""

                ' Here the detail path is built by appending the employee ID to "Employees/". The
                ' response is read as a list, and only its first element is used below.
                If GetAPIResponse(Form, PayrollFormat, GetString(298026), Response1, "Employees/" & allEmployeeDetails.EmployeeRecords(x).EmployeeID, "", False, outError, False, False) = False Then Continue For

                employeeDetails = JSON_Deserialise(Of EmployeeInfo)(Response1)

                Dim thisEmployee As New BasicEmployeeData
                thisEmployee.PayrollCode = employeeDetails.Employees(0).EmployeeID
                thisEmployee.FirstName = employeeDetails.Employees(0).FirstName
                thisEmployee.LastName = employeeDetails.Employees(0).LastName
                thisEmployee.DateOfBirth = employeeDetails.Employees(0).DateOfBirth
                thisEmployee.Email = employeeDetails.Employees(0).Email
                ' Mobile is the one field taken from the list record rather than from the detail
                ' record.
                thisEmployee.Mobile = allEmployeeDetails.EmployeeRecords(x).Mobile
                thisEmployee.Gender = employeeDetails.Employees(0).Gender
                thisEmployee.StartDate = employeeDetails.Employees(0).StartDate

                For i As Int32 = 0 To employeeDetails.Employees(0).PayTemplate.EarningsLines.Count - 1
                    ' The rate comes from the pay-template earnings line whose EarningsRateID
                    ' equals the employee's OrdinaryEarningsRateID. The first such line wins.
                    If employeeDetails.Employees(0).PayTemplate.EarningsLines(i).EarningsRateID = employeeDetails.Employees(0).OrdinaryEarningsRateID Then
                        Try
                            thisEmployee.Rate = employeeDetails.Employees(0).PayTemplate.EarningsLines(i).RatePerUnit.Value
                        Catch ex As Exception
                        End Try

                        thisEmployee.Rate = Math.Round(thisEmployee.Rate * 10000, 0) / 10000
                        Exit For
                    End If
                Next

                outEmployeeInfo.Add(thisEmployee)

            Next
        End If

        Return True

    End Function

    ''' <summary>
    ''' Fills outAccrualInfo with one BasicAccrualData per current employee, each holding one
    ''' BasicAccrual per leave balance. Returns False only when the initial list request fails.
    ''' </summary>
    Public Function GetAccrualDetails(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outAccrualInfo As List(Of BasicAccrualData), ByRef outError As String) As Boolean
        Dim Response As String = ""
        ' One prefix serves two purposes: it is the endpoint argument of the list request and the
        ' start of every per-employee leave-balance path.
        Dim EndpointPrefix As String = GetString(298164)
        Dim Response1 As String
        Dim allEmployeeDetails As Employees
        Dim allEmployeesNZ As EmployeesNZ
        Dim leaveBalancesNZ As EmployeesNZ
        Dim EmployeesProcessNZ As EmployeeNZ
        Dim LeaveBalance As LeaveBalanceNZ
        Dim employeeDetails As EmployeeInfo

        If GetAPIResponse(Form, PayrollFormat, "Employees", Response, EndpointPrefix, "", False, outError, False, False) = False Then Return False

        If Version = enumXeroVersion.NZ Then

            allEmployeesNZ = JSON_Deserialise(Of EmployeesNZ)(Response)

            For x As Int32 = 0 To allEmployeesNZ.employees.Count - 1

                EmployeesProcessNZ = allEmployeesNZ.employees(x)

                If Not EmployeesProcessNZ.endDate.HasValue Then

                    Response1 = ""

                    ' Path example: prefix & "abc" & "/leavebalances". When this request fails,
                    ' the employee is silently omitted.
                    If GetAPIResponse(Form, PayrollFormat, GetString(298260), Response1, EndpointPrefix & EmployeesProcessNZ.employeeID & "/leavebalances", "", False, outError, False, False) Then

                        leaveBalancesNZ = JSON_Deserialise(Of EmployeesNZ)(Response1)

                        Dim thisEmployee As New BasicAccrualData

                        thisEmployee.PayrollCode = EmployeesProcessNZ.employeeID
                        thisEmployee.FirstName = EmployeesProcessNZ.firstName
                        thisEmployee.LastName = EmployeesProcessNZ.lastName

                        Dim BasicAccrual As BasicAccrual

                        For y As Int32 = 0 To leaveBalancesNZ.leaveBalances.Count - 1

                            LeaveBalance = leaveBalancesNZ.leaveBalances(y)
                            BasicAccrual = New BasicAccrual()

                            ' A leave balance with no numeric value is dropped. The BasicAccrual
                            ' created just above is then discarded unused.
                            If Not LeaveBalance.balance.HasValue Then Continue For

                            BasicAccrual.AccrualName = LeaveBalance.name
                            BasicAccrual.AccrualHours = LeaveBalance.balance.Value

                            thisEmployee.Accruals.Add(BasicAccrual)
                            LeaveBalance = Nothing
                        Next

                        outAccrualInfo.Add(thisEmployee)

                    End If

                End If

                EmployeesProcessNZ = Nothing

            Next

        Else

            allEmployeeDetails = JSON_Deserialise(Of Employees)(Response)

            For x As Int32 = 0 To allEmployeeDetails.EmployeeRecords.Count - 1

                ' Same current-only filter as in GetEmployeeDetails, so both functions return the
                ' same set of employees for one API state.
                If allEmployeeDetails.EmployeeRecords(x).Status Is Nothing Then Continue For

                If allEmployeeDetails.EmployeeRecords(x).Status <> "Current" Then Continue For

                Response1 = ""

                If GetAPIResponse(Form, PayrollFormat, GetString(298026), Response1, "Employees/" & allEmployeeDetails.EmployeeRecords(x).EmployeeID, "", False, outError, False, False) = False Then Continue For

                employeeDetails = JSON_Deserialise(Of EmployeeInfo)(Response1)

                Dim thisEmployee As New BasicAccrualData

                ' Identity fields come from the list record, while the balances below come from
                ' the first element of the detail response.
                thisEmployee.PayrollCode = allEmployeeDetails.EmployeeRecords(x).EmployeeID
                thisEmployee.FirstName = allEmployeeDetails.EmployeeRecords(x).FirstName
                thisEmployee.LastName = allEmployeeDetails.EmployeeRecords(x).LastName

                Dim BasicAccrual As BasicAccrual

                ' Every leave balance is copied, with no value check here, and NumberOfUnits is
                ' used as the hours.
                For y As Int32 = 0 To employeeDetails.Employees(0).LeaveBalances.Count - 1

                    BasicAccrual = New BasicAccrual

                    BasicAccrual.AccrualName = employeeDetails.Employees(0).LeaveBalances(y).LeaveName
                    BasicAccrual.AccrualHours = employeeDetails.Employees(0).LeaveBalances(y).NumberOfUnits
                    thisEmployee.Accruals.Add(BasicAccrual)
                Next

                outAccrualInfo.Add(thisEmployee)

            Next
        End If

        ' True means the list request succeeded, even if some or all employees were skipped.
        Return True

    End Function

End Module
End Namespace
