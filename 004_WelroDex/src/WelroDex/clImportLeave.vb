' Imports leave entries from comma-delimited time-and-attendance lines, one line per call.
' ReadEmployeeLineAndImportLeaveTimes splits the line and finds the staff member, first by
' external payroll code and then by name. It checks the leave type against the staff member's pay
' group and validates the date and both times against formats from the string table. It then hands
' the values to AddLeaveEntry, which builds a one-split leave record and passes it to clAddLeave.
' Failures are added to a ByRef error string through WriteErrors, so one string can collect
' messages across many lines.
Namespace WelroDex
Public Class clImportLeave
    'Read a line from a text file imported from a file contianing time and attendance employee time and leave entries;
    'access relevant employeei staff details and add any leave entries to the employee leave records
    Public Function ReadEmployeeLineAndImportLeaveTimes(ByVal line As String, ByVal siteCode As String, _
                                                        ByVal staff As ObsaTo.Core.StaffList, ByVal usingXero As Boolean, _
                                                        ByVal isPayroll As Boolean, ByVal usingMicropayDalsaLio As Boolean, _
                                                        ByVal businessStartTime As ObsaTo.Core.Time, ByVal businessEndTime As ObsaTo.Core.Time, _
                                                        ByVal payGroupLeaveColumns As SortedList(Of String, List(Of String)), _
                                                        ByVal departmentList As ObsaTo.Core.Departments, _
                                                        ByRef employeeLeave As ObsaTo.Core.LeaveList, ByRef outErrors As String) As Boolean
        Try
            ' Non-breaking spaces are removed before splitting on commas, and quoting is not
            ' handled. Fields are: 0 surname, 1 first name, 2 payroll code, 3 date, 4 start, 5
            ' end, 6 leave type. Reading index 6 needs seven fields, so a shorter line throws here
            ' and is handled by the Catch block.
            Dim entries As String() = line.Replace(ChrW(160), "").Split(","c)
            Dim staffLastName As String = entries(0) 'field in import file is goingto be surname
            Dim staffFirstName As String = entries(1)
            Dim externalPayrollCode As String = entries(2)
            Dim entryType As String = entries(6) 'Vacation
            Dim entryDate As String = entries(3) '=string to be converted to a datetime using M/d/yyyy = 11/6/2020
            Dim entryStartTime As String = entries(4) '05:00pm - string to be parsed into hh:mm() 17:00
            Dim entryEndTime As String = entries(5) '10:00pm

            ' The result is -1 when neither the payroll code nor the name matches a staff item.
            Dim staffIndex As Integer = IdentifyEmployeeViaExternalPayrollCode(staffLastName, staffFirstName, externalPayrollCode, staff, _
                                                                               siteCode, usingXero, isPayroll, usingMicropayDalsaLio)

            If staffIndex <> -1 Then
                With staff.Items(staffIndex)
                    ' If the pay group or the leave type is empty, the line is skipped with no
                    ' error and the function still returns True.
                    If .PayGroup <> "" AndAlso entryType <> "" Then
                        'check entry is valid leave type for pay group (payGroupLeaveColumns)
                        If payGroupLeaveColumns.ContainsKey(.PayGroup) AndAlso payGroupLeaveColumns.Item(.PayGroup).Contains(entryType.ToUpper) Then
                            ' This holds the message from whichever check fails first (date, then
                            ' start, then end). The nested Ifs stop at the first failure, so only
                            ' one of these messages is reported per line.
                            Dim dateErrors As String = ""
                            If ValidateDate(entryDate, dateErrors) = True Then
                                If ValidateTime(entryStartTime, dateErrors) = True Then
                                    If ValidateTime(entryEndTime, dateErrors) = True Then
                                        'then we should be good to construct the leave for this staff member
                                        If CDate(entryStartTime) >= CDate(entryEndTime) Then
                                            WriteErrors(outErrors, staffLastName, staffFirstName, externalPayrollCode, _
                                                        String.Format("End time: {0} occurs before Start time: {1}", entryEndTime, entryStartTime))
                                            Return False
                                        Else
                                            Dim staffCode As String = .Code
                                            Dim defaultDepartment As String = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(staff.Items(staffIndex), siteCode, departmentList)
                                            ' The date is re-parsed with the same string-table
                                            ' format that ValidateDate accepted. Start and end go
                                            ' in as full DateTimes, but AddLeaveEntry keeps only
                                            ' their hour and minute.
                                            AddLeaveEntry(staffCode, DateTime.ParseExact(entryDate, Global.StringTable.StringTable.GetMessageText(12760), System.Globalization.CultureInfo.InvariantCulture), CDate(entryStartTime), CDate(entryEndTime), businessStartTime, businessEndTime, _
                                                          entryType, defaultDepartment, employeeLeave)

                                        End If

                                    Else
                                        WriteErrors(outErrors, staffLastName, staffFirstName, externalPayrollCode, dateErrors)
                                        Return False
                                    End If
                                Else
                                    WriteErrors(outErrors, staffLastName, staffFirstName, externalPayrollCode, dateErrors)
                                    Return False
                                End If
                            Else
                                WriteErrors(outErrors, staffLastName, staffFirstName, externalPayrollCode, dateErrors)
                                Return False
                            End If
                        Else
                            WriteErrors(outErrors, staffLastName, staffFirstName, externalPayrollCode, String.Format("Leave Type: {0} is not an authorised leave type for employee.", entryType))
                            Return False
                        End If
                    End If
                End With
            Else
                ' Reached when IndexOfStaffListItem found no match by payroll code or by name.
                WriteErrors(outErrors, staffLastName, staffFirstName, externalPayrollCode, "Employee not found in BridaTo database.")
                Return False
            End If

        Catch ex As Exception
            ' This appends to outErrors, so messages already collected for earlier lines are kept
            ' when this path is taken.
            outErrors = If(nullChecker(outErrors), outErrors + ";" + vbCrLf, "") + "Unable to read line - requires atl least 6 comma delimited entries:staff surname, first name, external payroll code, entry date, star time, end time, leave type."
            Return False
        End Try
        ' A line skipped at the pay-group check also reaches this point.
        Return True
    End Function

    ''' <summary>
    ''' Checks only that the date matches the exact format from the string table. The parsed value
    ''' is discarded, and the caller re-parses it with the same format.
    ''' </summary>
    Public Function ValidateDate(ByVal entryDate As String, ByRef outError As String) As Boolean
        ' This is the same message id that the caller uses to parse the date, so acceptance here
        ' means the caller's ParseExact succeeds.
        Dim dateFormat As String = Global.StringTable.StringTable.GetMessageText(12760)
        Dim culture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        ' In VB string comparison, Nothing equals String.Empty, so a missing date takes the Else
        ' branch instead of throwing.
        If entryDate <> String.Empty Then
            Try
                Dim parsedDate As DateTime? = DateTime.ParseExact(entryDate, dateFormat, culture)
            Catch ex As Exception
                outError = String.Format(Global.StringTable.StringTable.GetMessageText(641970), entryDate)
                Return False
            End Try
            Return True
        Else
            outError = Global.StringTable.StringTable.GetMessageText(641914)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Accepts only strings that parse exactly with the string-table time format under the
    ''' invariant culture. On failure it sets outError and returns False.
    ''' </summary>
    Public Function ValidateTime(ByVal entryTime As String, ByRef outError As String) As Boolean
        Dim timeFormat As String = Global.StringTable.StringTable.GetMessageText(67500)
        Dim culture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        Dim referenceTime As DateTime = CDate(Global.StringTable.StringTable.GetMessageText(642076))
        ' Nothing also matches String.Empty here, so a missing time gets the empty-time message.
        If entryTime = String.Empty Then
            outError = Global.StringTable.StringTable.GetMessageText(642096)
            Return False
        End If
        Try
            DateTime.ParseExact(entryTime, timeFormat, culture)
        Catch ex As Exception
            outError = String.Format(Global.StringTable.StringTable.GetMessageText(642152), entryTime)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds a label such as "[E12] Ann Smith" for error messages. Empty parts are skipped, and a
    ''' space is added only between parts that are present. For example, code "E12", an empty first
    ''' name and surname "Smith" give "[E12] Smith".
    ''' </summary>
    Public Function FixName(ByVal employeeExternalPayrollCode As String, ByVal employeeFirstName As String, ByVal employeeSurname As String) As String
        Dim staffName As String = ""
        If employeeExternalPayrollCode <> String.Empty Then
            staffName += "[" + employeeExternalPayrollCode + "]"
        End If
        If employeeFirstName <> String.Empty Then
            staffName += (If(staffName <> String.Empty, " ", "") + employeeFirstName)
        End If
        If employeeSurname <> String.Empty Then
            staffName += (If(staffName <> String.Empty, " ", "") + employeeSurname)
        End If
        Return staffName
    End Function

    ''' <summary>
    ''' The first message replaces an empty or Nothing errStr, and later messages are appended after
    ''' ";" and a line break. For example, two failures give "Employee: [E1] A B msg1;" then a new
    ''' line with "Employee: [E2] C D msg2".
    ''' </summary>
    Private Sub WriteErrors(ByRef errStr As String, ByVal employeeSurname As String, ByVal employeeFirstName As String, ByVal employeeExternalPayrollCode As String, ByVal msgStr As String)
        msgStr = "Employee: " + FixName(employeeExternalPayrollCode, employeeFirstName, employeeSurname) + " " + msgStr
        If Not nullChecker(errStr) Then
            errStr = msgStr
        Else
            errStr += ";" + vbCrLf + msgStr
        End If
    End Sub

    'Match an employee to the staff listing
    Private Function IdentifyEmployeeViaExternalPayrollCode(ByVal staffLastName As String, ByVal staffFirstName As String, ByVal externalPayrollCode As String, _
                                                            ByVal staff As ObsaTo.Core.StaffList, ByVal siteCode As String, _
                                                            ByVal usingXero As Boolean, ByVal isPayroll As Boolean, ByVal usingMMCP As Boolean) As Integer
        ' This acts only as a search key. When all three inputs are empty, it keeps its default
        ' values.
        Dim targetStaffItem As New ObsaTo.Core.StaffListItem()
        Dim result As Integer = -1

        If Not String.IsNullOrEmpty(staffLastName) OrElse Not String.IsNullOrEmpty(staffFirstName) OrElse Not String.IsNullOrEmpty(externalPayrollCode) Then
            With targetStaffItem
                .ExternalPayrollCode = externalPayrollCode 'employee code
                .FirstName = staffFirstName
                .Surname = staffLastName
            End With
            ' result is -1 on both paths, so the check below always passes and the lookup always
            ' runs.
            result = -1
        End If

        If result = -1 Then
            result = IndexOfStaffListItem(targetStaffItem, siteCode, staff, usingXero, isPayroll, usingMMCP)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the index in staff of the best match, or -1. The payroll code is tried first, and
    ''' the name is the fallback.
    ''' </summary>
    Private Function IndexOfStaffListItem(ByVal targetItem As ObsaTo.Core.StaffListItem, ByVal siteCode As String, _
                                          ByVal staff As ObsaTo.Core.StaffList, _
                                          ByVal usingXero As Boolean, ByVal isPayroll As Boolean, ByVal usingMMCP As Boolean) As Integer
        Dim externalPayrollCode As String
        Dim fullName As String
        Dim index As Integer = -1

        externalPayrollCode = targetItem.ExternalPayrollCode
        ' The display name is composed with a format string from the string table. The name
        ' lookups below depend on that format producing the same text as the staff records.
        fullName = String.Format(Global.StringTable.StringTable.GetMessageText(642248), targetItem.FirstName, targetItem.Surname)

        If externalPayrollCode <> "" Then
            index = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(staff, siteCode, externalPayrollCode, True, usingMMCP, False)
            ' The name is only tried when the payroll code finds nothing, so a valid code takes
            ' priority even if the name differs.
            If index = -1 AndAlso fullName <> "" Then
                index = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(siteCode, staff, fullName, False, True, usingXero, isPayroll, "", True)
            End If
        Else
            ' With no payroll code, only the name is tried.
            index = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(siteCode, staff, fullName, False, True, usingXero, isPayroll, "", True)
        End If
        Return index
    End Function

    ''' <summary>
    ''' Builds one LeaveListItem holding one LeaveItem, which holds one LeaveSplit, then returns
    ''' clAddLeave's Boolean result. ReadEmployeeLineAndImportLeaveTimes does not use that result.
    ''' </summary>
    Public Function AddLeaveEntry(ByVal staffCode As String, ByVal entryDate As DateTime?, _
                                   ByVal entryStartDateTime As DateTime?, ByVal entryEndDateTime As DateTime?, _
                                   ByVal businessStartTime As ObsaTo.Core.Time, ByVal businessEndTime As ObsaTo.Core.Time, _
                                   ByVal leaveType As String, ByVal defaultDepartment As String, _
                                   ByRef employeeLeave As ObsaTo.Core.LeaveList) As Boolean

        ' All inputs must be present. Otherwise nothing is built and False is returned.
        If staffCode <> "" AndAlso entryDate.HasValue AndAlso entryStartDateTime.HasValue AndAlso entryEndDateTime.HasValue Then

            'check valid entries have been supplied
            'initialise the leave item
            Dim leaveListItem As New ObsaTo.Core.LeaveListItem
            ' CLng throws on a non-numeric staff code. Inside the import routine, that exception
            ' falls to its generic "Unable to read line" message.
            leaveListItem.StaffId = CLng(staffCode)
            Dim leaveItem As New ObsaTo.Core.LeaveItem
            leaveItem.Date = entryDate.Value
            Dim leaveSplit As New ObsaTo.Core.LeaveSplit
            ' The imported leave type is stored as the split's Role, and the staff member's
            ' default department as its Department.
            leaveSplit.Role = leaveType
            leaveSplit.Department = defaultDepartment
            ' Only hour and minute are kept, so 17:00:45 becomes 17:00.
            leaveSplit.Span.StartTime = New ObsaTo.Core.Time(entryStartDateTime.Value.Hour, entryStartDateTime.Value.Minute)
            leaveSplit.Span.EndTime = New ObsaTo.Core.Time(entryEndDateTime.Value.Hour, entryEndDateTime.Value.Minute)
            leaveItem.Splits.Add(leaveSplit)
            leaveListItem.Items.Add(leaveItem)
            'add leaveItem to employeeLeave
            Dim addLeaveLibrary As New clAddLeave(businessStartTime, businessEndTime)
            Return addLeaveLibrary.AddLeaveDateIfNew(leaveListItem, True, employeeLeave, "")
        Else
            Return False
        End If
    End Function

    ''' <summary>True when the text has a value (is neither Nothing nor empty).</summary>
    Private Shared Function nullChecker(ByVal text As String) As Boolean
        Return Not String.IsNullOrEmpty(text)
    End Function
End Class
End Namespace
