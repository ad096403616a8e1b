' Imports clock-in records from comma-separated text lines and sends them to the server. Each line
' is split into payroll code, first name, surname, date and time. The employee is matched in the
' staff list by external payroll code first, then by a "First.Surname" name. The date and time are
' checked against fixed formats. Each valid entry becomes a ClockTime grouped by staff code in the
' caller's employeeClockTimes list, while each failure adds one line to a shared error string.
' Once every line has been read, WriteClockTimesToServer passes the collected list to
' clAddClockTimes.
Namespace WelroDex
Public Class clImportClockTimes

    ''' <summary>
    ''' Handles one input line and returns False when it adds an error. employeeClockTimes and
    ''' outErrors are shared across calls, so the caller keeps both for the whole file and they only
    ''' grow. Fields after the fifth are ignored.
    ''' </summary>
    Public Function ReadEmployeeLineAndImportClockTimes(ByVal line As String, ByVal siteCode As String, ByVal staff As ObsaTo.Core.StaffList, ByVal clockPointID As Integer, ByVal importedDate As Date, ByVal usingXero As Boolean, ByVal isPayroll As Boolean, ByVal usingMicropayDalsaLio As Boolean, ByRef employeeClockTimes As List(Of clAddClockTimes.ClockTimesItem), ByRef outErrors As String) As Boolean
        Try
            ' Tabs are removed from anywhere in the line, not just the ends. A comma inside a name
            ' would still shift every later field.
            Dim details As String = line.Replace(vbTab, "")
            Dim fields() = details.Split(",")
            Dim empCode As String = fields(0)
            Dim firstName As String = fields(1)
            Dim surname As String = fields(2)
            Dim entryDate As String = fields(3)
            Dim entryTime As String = fields(4)
            Dim index As Integer
            ' Despite its name, this never holds a name: ValidateDate or ValidateTime writes its
            ' error text here, and AddError then uses it as the message.
            Dim fullName As String = ""

            index = GetEmployeeIndex(empCode, firstName, surname, staff, siteCode, usingXero, isPayroll, usingMicropayDalsaLio)

            If index <> -1 Then

                ' AndAlso means the time is only checked when the date is valid, so each line
                ' reports at most one format error.
                If ValidateDate(entryDate, fullName) AndAlso ValidateTime(entryTime, fullName) Then
                    ' Both parts were already validated separately, so this combined parse expects
                    ' a day-first date and a 24-hour time such as "07:30".
                    Dim entryDateTime As Date = Date.ParseExact(entryDate & " " & entryTime, "dd/MM/yyyy HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                    Dim staffCode As String = staff.Items(index).Code
                    CreateClockTimes(staffCode, entryDateTime, clockPointID, importedDate, employeeClockTimes)
                Else
                    AddError(outErrors, empCode, firstName, surname, fullName)
                    Return False
                End If
            Else
                ' With code "E1", first name "Jo" and an empty surname, the error text is
                ' "Employee E1 & Jo - Invalid Line: ".
                AddError(outErrors, empCode, firstName, surname, "Invalid Line: ")
                Return False
            End If
        Catch ex As Exception
            ' Any exception here is appended to what outErrors has collected so far, including a
            ' line with fewer than five fields, which fails at the field reads.
            outErrors = If(String.IsNullOrEmpty(outErrors), "", outErrors & vbCrLf) & "File read error: " & ex.Message & vbCrLf
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Only whether the parse succeeds matters; the parsed value is discarded. "dd" needs two
    ''' digits, so a day written as "5" fails. In VB a Nothing string compares equal to
    ''' String.Empty, so Nothing gets the "Date is Empty" message rather than an exception.
    ''' </summary>
    Public Function ValidateDate(ByVal entryDate As String, ByRef outError As String) As Boolean


        Dim formate As String = "dd/MM/yyyy"
        Dim dateProvider As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

        If entryDate = String.Empty Then
            outError = "Date is Empty"
            Return False
        Else

            Try
                Dim entryDateNullableValue As Date? = Date.ParseExact(entryDate, formate, dateProvider)
                Return True
            Catch ex As Exception
                outError = String.Format("Invalid Date format: {0}", entryDate)
                Return False
            End Try

        End If

    End Function

    ''' <summary>
    ''' "HH:mm" needs a two-digit 24-hour hour, so "19:05" passes while "7:05" and "7:05 PM" fail.
    ''' As in ValidateDate, only success matters and the parsed value is dropped.
    ''' </summary>
    Public Function ValidateTime(ByVal entryTime As String, ByRef outError As String) As Boolean
        Dim formate As String = "HH:mm" '"15:22"
        Dim dateProvider As System.Globalization.CultureInfo
        dateProvider = Globalization.CultureInfo.InvariantCulture
        Dim sampleTime As Date = CDate("15:22")
        If entryTime = String.Empty Then
            outError = "Time is Empty"
            Return False
        Else
            Try
                Dim entryDateTimeNullableValue As DateTime? = Date.ParseExact(entryTime, formate, dateProvider)
                Return True
            Catch ex As Exception
                outError = String.Format("Invalid Time format: {0}", entryTime)
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Joins the non-empty parts with " &amp; " and ends with " - ", so ("E1", "Jo", "") gives "E1
    ''' &amp; Jo - ". When all three parts are empty, the result is "".
    ''' </summary>
    Public Function FixName(ByVal employeeExternalPayrollCode As String _
                             , ByVal employeeFirstName As String _
                             , ByVal employeeSurname As String) As String

        Dim employeeName As String = ""
        If employeeExternalPayrollCode = String.Empty Then
            employeeName = ""
        Else
            employeeName = employeeExternalPayrollCode
        End If
        If employeeFirstName <> String.Empty Then
            employeeName &= If(employeeName <> String.Empty, " & ", "") & employeeFirstName
        End If
        If employeeSurname <> String.Empty Then
            employeeName &= If(employeeName <> String.Empty, " & ", "") & employeeSurname
        End If
        If employeeName <> String.Empty Then
            employeeName &= " - "
        End If


        Return employeeName

    End Function


    ''' <summary>
    ''' Produces "Employee " followed by the FixName text and the message. Earlier errors are kept,
    ''' and each new one goes on its own line.
    ''' </summary>
    Private Sub AddError(ByRef outError As String, ByVal employeeExternalPayrollCode As String, ByVal employeeFirstName As String, ByVal employeeSurname As String, ByVal message As String)

        message = String.Format("Employee {0}", FixName(employeeExternalPayrollCode, employeeFirstName, employeeSurname)) & message

        If String.IsNullOrEmpty(outError) Then
            outError = message
        Else
            outError = outError & vbCrLf & message
        End If

    End Sub

    ''' <summary>
    ''' index starts at -1 and is never set to anything else before the check below, so the staff
    ''' lookup always runs. When all three inputs are empty, the lookup gets a default
    ''' StaffListItem.
    ''' </summary>
    Public Function GetEmployeeIndex(ByVal externalPayrollCode As String, ByVal firstName As String, ByVal lastName As String, ByVal staff As ObsaTo.Core.StaffList, ByVal siteCode As String, ByVal usingXero As Boolean, ByVal isPayroll As Boolean, ByVal usingMicropayDalsaLio As Boolean) As Integer
        Dim currentEmployee As New ObsaTo.Core.StaffListItem
        Dim index As Integer = -1

        If Not String.IsNullOrEmpty(externalPayrollCode) OrElse Not String.IsNullOrEmpty(firstName) OrElse Not String.IsNullOrEmpty(lastName) Then

            currentEmployee = New ObsaTo.Core.StaffListItem With {.ExternalPayrollCode = externalPayrollCode, .FirstName = firstName, .Surname = lastName}
            index = -1

        End If

        If index = -1 Then
            index = GetEmployeeIndexFromStaff(currentEmployee, siteCode, staff, usingXero, isPayroll, usingMicropayDalsaLio)
        End If

        Return index

    End Function

    ''' <summary>
    ''' Returns the staff-list index, or -1 when nothing matches.
    ''' </summary>
    Public Function GetEmployeeIndexFromStaff(ByVal currentEmployee As ObsaTo.Core.StaffListItem, ByVal siteCode As String, ByVal staff As ObsaTo.Core.StaffList, ByVal usingXero As Boolean, ByVal isPayroll As Boolean, ByVal usingMicropayDalsaLio As Boolean) As Integer
        Dim employeeName As String
        Dim externalPayrollCode As String
        Dim index As Integer = -1

        'First try and match on the external payroll code
        externalPayrollCode = currentEmployee.ExternalPayrollCode
        ' With empty names this still produces ".", which is never "", so the name fallback below
        ' is always tried.
        employeeName = String.Format("{0}.{1}", currentEmployee.FirstName, currentEmployee.Surname)

        If externalPayrollCode <> "" Then

            ' A payroll code match is taken as final; the name search runs only when this returns
            ' -1.
            index = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(staff, siteCode, externalPayrollCode, True, usingMicropayDalsaLio, False)

            If index = -1 Then
                If employeeName <> "" Then
                    index = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(siteCode, staff, employeeName, False, True, usingXero, isPayroll, "", True)
                End If
            End If

        Else
            index = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(siteCode, staff, employeeName, False, True, usingXero, isPayroll, "", True)
        End If

        Return index

    End Function

    ''' <summary>
    ''' An empty staff code or a time without a value adds nothing, silently. Entries are grouped by
    ''' staff code: the first time for a code creates its item, and later times are appended to it
    ''' in input order.
    ''' </summary>
    Public Sub CreateClockTimes(ByVal staffCode As String, ByVal entryDateTime As DateTime?, ByVal clockPointID As Long, ByVal importedDate As Date, ByRef employeeClockTimes As List(Of clAddClockTimes.ClockTimesItem))
        Dim clockTime As ObsaTo.Core.ClockTimes.ClockTime
        Dim index As Integer

        If staffCode <> "" AndAlso entryDateTime.HasValue Then

            clockTime = New ObsaTo.Core.ClockTimes.ClockTime
            clockTime.Time = entryDateTime.Value
            ' The import date is written as day without a leading zero, abbreviated month name and
            ' four-digit year. Because no culture is passed, the month name follows the current
            ' culture.
            clockTime.MobileManualLocation = String.Format("Imported on {0}", importedDate.ToString("d MMM yyyy"))
            clockTime.IsAdded = True
            clockTime.LocID = clockPointID

            index = GetClockTimesIndex(employeeClockTimes, staffCode)
            If index = -1 Then

                Dim newClockTimes As New List(Of ObsaTo.Core.ClockTimes.ClockTime)
                newClockTimes.Add(clockTime)
                employeeClockTimes.Add(New clAddClockTimes.ClockTimesItem(staffCode, newClockTimes))
            Else
                employeeClockTimes(index).times.Add(clockTime)

            End If

        End If

        Return

    End Sub

    ''' <summary>
    ''' A linear search that returns the first item with a matching staff code, or -1 when there is
    ''' none.
    ''' </summary>
    Private Function GetClockTimesIndex(ByVal employeeClockTimes As List(Of clAddClockTimes.ClockTimesItem), ByVal staffCode As String) As Integer
        Return employeeClockTimes.FindIndex(Function(ct) ct.staffCode = staffCode)
    End Function

    ''' <summary>
    ''' The business hours, week start and clock-off rules configure a new clAddClockTimes. Its
    ''' AddClockTimes result decides the return value, and it fills outResequencedTimes and
    ''' outError.
    ''' </summary>
    Public Function WriteClockTimesToServer(ByVal siteCode As String, ByVal bridatoAPIObj As ObsaTo.Core, ByVal giClockPointLocID As Long, ByVal employeeClockTimes As List(Of clAddClockTimes.ClockTimesItem), ByVal startingWeekDayIndex As Integer, ByVal businessStartTime As ObsaTo.Core.Time, ByVal businessEndTime As ObsaTo.Core.Time, ByVal assumeForgotClockOffAfterHours As Integer, ByVal putEarlyClockInAtEndOfPerviousDay As Boolean, ByVal earlyClockInCutOff As ObsaTo.Core.Time, ByVal readFromAndWriteToServer As Boolean, ByRef outResequencedTimes As List(Of clAddClockTimes.ClockDetails), ByRef outError As String) As Boolean
        Dim clock As New clAddClockTimes(startingWeekDayIndex, businessStartTime, businessEndTime, assumeForgotClockOffAfterHours, putEarlyClockInAtEndOfPerviousDay, earlyClockInCutOff)

        If Not clock.AddClockTimes(siteCode, giClockPointLocID, bridatoAPIObj, True, True _
           , employeeClockTimes _
           , readFromAndWriteToServer, outResequencedTimes _
           , outError) Then

            Return False
        Else
            Return True
        End If
    End Function

End Class
End Namespace
