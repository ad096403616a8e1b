' Wraps a remote payroll REST API for a Windows Forms host. SetCompanyInfo stores the API key and
' business name in module fields, and GetBusinessID resolves that name to the business ID that
' every business-scoped URL embeds, so those two calls must come before the rest. Public methods
' build a relative URL and call CallJsonApi, which pauses, hands the HTTP exchange to CallApi,
' wraps the body as {"Items": ...} and parses it, so the returned array is always read as
' RetJSON(0). Read methods copy fields from that array into list items, and write methods
' hand-build JSON text and POST or DELETE it. Failures come back as a False result with text in a
' ByRef error string rather than as exceptions.
Imports System.Net
Imports System.Text
Imports ObsaTo
Imports ObsaTo.modJSONParser
Imports WelroDex.MYOB
Imports WelroDex.Xero

Namespace WelroDex.KeyPay
Public Module modKeyPay

    ''' <summary>
    ''' Set only by GetBusinessID and concatenated into every business-scoped URL, so a successful
    ''' GetBusinessID must precede any of those calls.
    ''' </summary>
    Private mstrBusinessID As String
    ''' <summary>
    ''' Holds the KeyPayAPI value given to SetCompanyInfo; CallApi sends it as the credential user
    ''' name with an empty password.
    ''' </summary>
    Private mstrSubDomain As String
    ''' <summary>
    ''' Compared with the "name" field of each business returned by the API; the first equal name
    ''' decides the business ID.
    ''' </summary>
    Private mstrBusinessName As String
    Private mblnUseManualWebAuth As Boolean

    'Returns "" if okay.
    'Returns error message if error occured.
    Public Function SetCompanyInfo(ByVal Form As System.Windows.Forms.Form, ByVal KeyPayAPI As String, ByVal OrgName As String, ByVal UseManualWebAuth As Boolean) As String
        Dim strError As String

        ' The fields are assigned before the key is checked, so even an empty key replaces the
        ' previous key, name and flag before the error is returned.
        mstrSubDomain = KeyPayAPI
        mstrBusinessName = OrgName
        mblnUseManualWebAuth = UseManualWebAuth

        strError = ""
        ' An empty key returns a fixed message without contacting the server.
        If KeyPayAPI = "" Then
            Return "The API key specified is not valid."
        End If

        ' An empty OrgName skips the lookup and returns "", leaving any business ID from an
        ' earlier call in place.
        If OrgName <> "" Then
            Call GetBusinessID(Form, strError)
        End If

        ' The Boolean from GetBusinessID is ignored; each of its failure paths fills strError, so
        ' a non-empty string is the only failure signal here.
        Return strError
    End Function

    ''' <summary>
    ''' Lists every business visible to the key and stores the id of the first one whose name equals
    ''' mstrBusinessName.
    ''' </summary>
    Public Function GetBusinessID(ByVal Form As System.Windows.Forms.Form, ByRef outError As String) As Boolean
        Dim RetVal As JSONParser.JSONObject

        RetVal = New JSONParser.JSONObject

        If CallJsonApi(Form, "v1.0/business/", "GET", RetVal, False, Nothing, outError) = False Then Return False

        ' An empty business array skips the loop and falls through to the error below.
        For I As Integer = 0 To RetVal(0).Value.ArrayVal.Count - 1
            ' The first equal name wins; later businesses with the same name are never considered.
            If RetVal(0).Value.ArrayVal(I).ObjVal.GetValue("name", "") = mstrBusinessName Then
                mstrBusinessID = CStr(RetVal(0).Value.ArrayVal(I).ObjVal.GetValue("id", ""))
                GetBusinessID = True
                Exit Function
            End If
        Next

        ' On no match mstrBusinessID is left as it was, so a stale ID from an earlier call stays
        ' usable by the other methods.
        outError = "The business name specified within the registry is invalid: " & mstrBusinessName
        GetBusinessID = False
    End Function


    'Gets all business names.

    Public Function GetBusinesses(ByVal Form As System.Windows.Forms.Form, ByRef outError As String, ByRef CompanyFiles As List(Of _CompanyFileList.Item)) As Boolean

        Dim TempBusiness As JSONParser.JSONObject
        GetBusinesses = True
        TempBusiness = New JSONParser.JSONObject

        ' CompanyFiles is cleared only after the request succeeds, so a failed call leaves the
        ' caller's list as it was.
        If CallJsonApi(Form, "v1.0/business/", "GET", TempBusiness, False, Nothing, outError) = False Then Return False

        CompanyFiles.Clear()
        ' This is the last index, not a count; an empty array gives -1 and the loop body never
        ' runs.
        Dim Businesses As Integer = TempBusiness(0).Value.ArrayVal.Count - 1
        Dim BusinessItem As _CompanyFileList.Item
        For I As Integer = 0 To Businesses
            ' Only Name comes from the API; the other members get blank placeholder values so the
            ' item fits the shared company-file list type.
            BusinessItem = New _CompanyFileList.Item
            BusinessItem.Id = New Guid("00000000-0000-0000-0000-000000000000")
            BusinessItem.Name = TempBusiness(0).Value.ArrayVal(I).ObjVal.GetValue("name", "")
            BusinessItem.LibraryPath = ""
            BusinessItem.ProductLevel = New _ProductLevel
            BusinessItem.CheckedOutDate = ""
            BusinessItem.CheckedOutBy = ""
            BusinessItem.URI = ""
            BusinessItem.Country = ""

            CompanyFiles.Add(BusinessItem)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Fetches the business's pay categories and returns the non-additional ones as name, type and
    ''' id triples.
    ''' </summary>
    Public Function GetPayCats(ByVal Form As System.Windows.Forms.Form, ByRef outPayCats As List(Of modXero.clsPayCat), ByRef outError As String) As Boolean
        Dim iRow As Integer
        Dim RetJSON As JSONParser.JSONObject
        Dim itm As modXero.clsPayCat
        Dim PayCats As List(Of modXero.clsPayCat)
        Dim Name As String, TypeID As String
        Dim Type As String

        PayCats = New List(Of modXero.clsPayCat)
        GetPayCats = False

        RetJSON = New JSONParser.JSONObject

        ' On failure outPayCats is not touched and the function returns False.
        If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/paycategory", "GET", RetJSON, False, Nothing, outError) = False Then Exit Function

        For iRow = 0 To RetJSON(0).Value.ArrayVal.Count - 1
            ' Array entries that are not objects are skipped entirely.
            If RetJSON(0).Value.ArrayVal(iRow).ObjVal IsNot Nothing Then
                'skip over additional lines
                If RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("isAdditional", False) = False Then
                    Name = ""
                    TypeID = ""
                    Type = ""

                    ' Each field is read in its own Try so one unreadable field stays "" while the
                    ' others are still filled.
                    Try
                        Name = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("name", "")
                    Catch Ex As Exception
                    End Try

                    Try
                        TypeID = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("id", "")
                    Catch Ex As Exception
                    End Try

                    Try
                        Type = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("type", "")
                    Catch Ex As Exception
                    End Try

                    ' Constructor order is name, type, id, matching the other lookups in this
                    ' module.
                    itm = New modXero.clsPayCat(Name, Type, TypeID)
                    PayCats.Add(itm)
                End If
            End If
        Next

        ' The caller's list is replaced with a new list only once every row has been read.
        outPayCats = PayCats
        Return True

    End Function

    ''' <summary>
    ''' Looks up the pay category whose name equals the PayCategoryID argument and returns that
    ''' category's id.
    ''' </summary>
    Public Function GetPayCategoryIdFromName(ByVal Form As System.Windows.Forms.Form, ByVal PayCategoryID As String, ByRef outPayCategoryID As String, ByRef outError As String) As Boolean
        Dim iRow As Integer

        'Returns PayCategoryID
        Dim xNodeList As List(Of modXero.clsPayCat)
        Dim TypeID As String
        Dim Type As String
        Dim Name As String
        Dim RetJSON As JSONParser.JSONObject

        GetPayCategoryIdFromName = False

        'Get pay categories directly from webserver.
        xNodeList = New List(Of modXero.clsPayCat)
        RetJSON = New JSONParser.JSONObject

        ' The list is fetched from the server on every call; nothing is cached between lookups.
        If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/paycategory", "GET", RetJSON, False, Nothing, outError) = False Then Exit Function

        ' Unlike GetPayCats, additional categories are not filtered out, and a non-object entry
        ' throws inside the Trys and becomes a row with all fields "".
        For iRow = 0 To RetJSON(0).Value.ArrayVal.Count - 1
            Name = ""
            TypeID = ""
            Type = ""

            Try
                Name = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("name", "")
            Catch Ex As Exception
            End Try

            Try
                TypeID = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("id", "")
            Catch Ex As Exception
            End Try

            Try
                Type = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("type", "")
            Catch Ex As Exception
            End Try

            xNodeList.Add(New modXero.clsPayCat(Name, Type, TypeID))
        Next

        'Compare to local list.
        For iRow = 0 To xNodeList.Count - 1
            ' Exact comparison, first match wins: a row named "Ordinary" with id "12" turns the
            ' argument "Ordinary" into outPayCategoryID "12".
            If xNodeList.Item(iRow).Name = PayCategoryID Then
                outPayCategoryID = xNodeList.Item(iRow).ID
                Return True
            End If
        Next

        ' Reached also when the server returns an empty list; outPayCategoryID is left unset in
        ' that case.
        outError = "Pay Category """ & PayCategoryID & """ could not be found."
        Return False
    End Function
    ''' <summary>
    ''' Same shape as GetPayCategoryIdFromName but against leave types; names here are compared raw,
    ''' without the "N" suffix that GetLeaveCats and GetEmployeeAccruals add.
    ''' </summary>
    Public Function GetLeaveCategoryIdFromName(ByVal Form As System.Windows.Forms.Form, ByVal LeaveCategoryID As String, ByRef outPayCategoryID As String, ByRef outError As String) As Boolean
        Dim iRow As Integer

        'Returns LeaveCategoryID
        Dim xNodeList As List(Of modXero.clsPayCat)
        Dim TypeID As String
        Dim Type As String
        Dim Name As String
        Dim RetJSON As JSONParser.JSONObject

        GetLeaveCategoryIdFromName = False

        'Get leave types directly from webserver.
        xNodeList = New List(Of modXero.clsPayCat)
        RetJSON = New JSONParser.JSONObject

        ' A failed request returns False with outError already filled by CallApi.
        If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/leavetype", "GET", RetJSON, False, Nothing, outError) = False Then Exit Function

        For iRow = 0 To RetJSON(0).Value.ArrayVal.Count - 1
            Name = ""
            TypeID = ""
            Type = ""

            Try
                Name = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("name", "")
            Catch Ex As Exception
            End Try

            Try
                TypeID = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("id", "")
            Catch Ex As Exception
            End Try

            Try
                Type = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("type", "")
            Catch Ex As Exception
            End Try

            xNodeList.Add(New modXero.clsPayCat(Name, Type, TypeID))
        Next

        'Compare to local list.
        For iRow = 0 To xNodeList.Count - 1
            ' A name taken from GetLeaveCats output ends in "N" and matches here only if a leave
            ' type's own name ends the same way.
            If xNodeList.Item(iRow).Name = LeaveCategoryID Then
                outPayCategoryID = xNodeList.Item(iRow).ID
                Return True
            End If
        Next

        outError = "Leave Category """ & LeaveCategoryID & """ could not be found."
        Return False
    End Function
    ''' <summary>
    ''' Reads all employees of the business page by page and returns them only if every page
    ''' succeeds.
    ''' </summary>
    Public Function GetEmployees(ByVal Form As System.Windows.Forms.Form, ByRef outEmps As List(Of clsKeyPayEmployees), ByRef outError As String) As Boolean

        Dim RetJSON As JSONParser.JSONObject
        Dim iRow As Integer, TotalRecs As Integer
        Dim empItem As clsKeyPayEmployees
        Dim Emps As List(Of clsKeyPayEmployees)

        GetEmployees = False
        TotalRecs = 0
        Emps = New List(Of clsKeyPayEmployees)
        ' Each page asks for at most 100 rows, skipping as many as are already collected.
        Do
            RetJSON = New JSONParser.JSONObject
            ' For 230 employees this makes three requests, skip 0, 100 and 200, returning 100, 100
            ' and 30 rows; exactly 200 employees needs a third request that returns 0 rows. A
            ' failure on any page discards the pages already read.
            If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/employee?$skip=" & CStr(Emps.Count) & "&$top=100", "GET", RetJSON, False, Nothing, outError) = False Then Exit Function

            For iRow = 0 To RetJSON(0).Value.ArrayVal.Count - 1
                empItem = New clsKeyPayEmployees
                empItem.ID = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("id", "")
                empItem.StartDate = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("startDate", "")
                empItem.Surname = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("lastName", "")
                empItem.FirstName = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("firstName", "")
                empItem.EmailAddress = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("username", "")  'KeyPay does not provide an e-mail address, so we will just use the username instead to obtain employee list.
                empItem.Gender = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("gender", "")
                empItem.Status = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("status", "")
                empItem.DOB = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("dateOfBirth", "")
                empItem.externalID = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("externalPayrollCode", "")

                empItem.BaseHourly = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("baseHourlyRate", "")

                Emps.Add(empItem)
            Next

            'Get amount of records in this list...
            TotalRecs = RetJSON(0).Value.ArrayVal.Count
        Loop While TotalRecs = 100

        ' outEmps is replaced only after the last page has been read.
        outEmps = Emps
        GetEmployees = True
    End Function

    ''' <summary>
    ''' Returns the unapproved timesheets whose start day falls in the 7-day (weekly) or 14-day
    ''' window ending on EndDate.
    ''' </summary>
    Public Function GetTimesheets(ByVal Form As System.Windows.Forms.Form,
                                  ByVal EndDate As Date, ByVal isWeekly As Boolean,
                                  ByRef outTimesheet As List(Of EmployeeTimesheet), ByRef outError As String) As Boolean

        GetTimesheets = False

        Dim RetVal As String = ""

        ' For an EndDate of day D and weekly mode, the request covers D-7 to D+1, one day wider at
        ' each end than the filter below keeps.
        If Not CallApi(Form, "v1.0/business/" & mstrBusinessID & "/employee/timesheets?fromDate=" & EndDate.AddDays(If(isWeekly = True, -7, -14)).Date.ToString("yyyy-MM-dd") & "&toDate=" & (EndDate.AddDays(1).Date.ToString("yyyy-MM-dd")), "GET", RetVal, False, Nothing, outError) Then Exit Function

        ' The raw response is deserialised straight into timesheet objects, without the Items
        ' wrapping used by CallJsonApi.
        Dim ts = JSONUtils.JSON_Deserialise(Of List(Of EmployeeTimesheet))(RetVal)


        ' Matches are appended to outTimesheet, which is never cleared, so the caller must pass an
        ' initialised list and results accumulate across calls.
        For I As Integer = 0 To ts.Count - 1

            ' Weekly keeps start days from D-6 through D, seven days in all; fortnightly keeps
            ' D-13 through D.
            If CDate(ts(I).startTime).Date >= EndDate.AddDays(If(isWeekly = True, -6, -13)).Date Then  'Get all timesheets within the timeframe.
                If CDate(ts(I).startTime).Date <= EndDate.Date Then
                    ' The status comparison ignores case, so "Approved" and "APPROVED" are both
                    ' excluded and every other status is kept.
                    If ts(I).status.ToLower <> "approved" Then
                        outTimesheet.Add(ts(I))
                    End If
                End If
            End If
        Next

        Return True

    End Function

    Public Function UpdatePayRates(ByVal Form As System.Windows.Forms.Form, ByVal EmployeeCode As String, ByVal NewRate As Single, ByRef outError As String) As Boolean
        Dim xGetRates As String
        Dim instRate As String
        Dim RetStr As String

        UpdatePayRates = False

        xGetRates = ""
        ' The employee's pay-rate document is read as raw text, edited by string replacement and
        ' posted back whole to the same URL.
        If CallApi(Form, "v1.0/business/" & mstrBusinessID & "/employee/" & EmployeeCode & "/payrate", "GET", xGetRates, False, Nothing, outError) = False Then Exit Function

        ' The current rate is cut from the raw response by character position relative to where
        ' the key name "baseHourlyRate" starts in the text.
        instRate = xGetRates.Substring(xGetRates.IndexOf("baseHourlyRate") + 7, 7)

        If CDbl(instRate) <> NewRate Then
            ' Replace changes every occurrence of the extracted text in the body; the new rate is
            ' formatted with three integer digits and five decimals, so 25.5 becomes "025.50000".
            xGetRates = xGetRates.Replace(instRate, Format(NewRate, "000.00000"))
        End If

        RetStr = ""
        ' The result of the POST is the function result; when the rate was already equal the
        ' unchanged document is still posted.
        UpdatePayRates = CallApi(Form, "v1.0/business/" & mstrBusinessID & "/employee/" & EmployeeCode & "/payrate", "POST", RetStr, True, xGetRates, outError)


    End Function


    ''' <summary>
    ''' Deletes the unapproved timesheets in the period that came from one source, only for
    ''' employees that the local staff list marks as eligible.
    ''' </summary>
    Public Function DeleteTimesheets(ByVal Form As System.Windows.Forms.Form, ByVal Timesheets As List(Of EmployeeTimesheet), ByVal EndDate As Date, ByVal IsWeekly As Boolean, ByVal Staff As clStaff, ByRef outError As String) As Boolean
        Dim xPost As New JSONParser.JSONObject

        ' Staff are keyed by external payroll code; entries with no code are skipped and the first
        ' entry for a repeated code wins.
        Dim xStaff As New SortedList(Of String, clStaff.Entry)
        For i As Integer = 0 To Staff.Count - 1
            If Staff(i).ExternalPayrollCode <> "" Then
                If xStaff.ContainsKey(Staff(i).ExternalPayrollCode) = False Then
                    xStaff.Add(Staff(i).ExternalPayrollCode, Staff(i))
                End If
            End If
        Next

        ' The date window and the status test match those in GetTimesheets, so the same timesheets
        ' that were fetched are the ones considered here.
        For I As Integer = 0 To Timesheets.Count - 1
            If CDate(Timesheets(I).startTime).Date >= EndDate.AddDays(If(IsWeekly = True, -6, -13)).Date Then  'Delete all timesheets within the timeframe.
                If CDate(Timesheets(I).startTime).Date <= EndDate.Date Then
                    If Timesheets(I).status.ToLower <> "approved" Then
                        ' Only timesheets whose source equals this exact literal are deleted; the
                        ' comparison is case-sensitive.
                        If Timesheets(I).source = "PayPoint" Then

                            ' Proceed starts False, so a timesheet whose employee id has no
                            ' matching staff entry is never deleted.
                            Dim Proceed As Boolean = False
                            ' The timesheet's employeeId, as text, must equal the staff member's
                            ' ExternalPayrollCode for the lookup to hit.
                            If xStaff.ContainsKey(Timesheets(I).employeeId.ToString) Then
                                With xStaff(Timesheets(I).employeeId.ToString)
                                    ' Staff terminated before the start of the period (EndDate
                                    ' minus 7 or 14 days), non-payroll entries and staff hidden
                                    ' from timesheets are all left alone.
                                    Proceed = Not .WasTerminatedBefore(EndDate.AddDays(If(IsWeekly = True, -7, -14)))
                                    Proceed = Proceed AndAlso Not .IsNonPayrollEntry
                                    Proceed = Proceed AndAlso Not .DoNotShowOnTimesheet
                                End With
                            End If

                            If Proceed Then
                                ' Each delete is a separate request, and with the pause in
                                ' CallJsonApi it takes at least 1.1 seconds.
                                If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/employee/timesheets/" & Timesheets(I).id, "DELETE", xPost, False, Nothing, outError) = False Then
                                    ' An "Unauthorized" response body is cleared and the loop
                                    ' moves on; any other error stops at once, and deletions
                                    ' already made stay done.
                                    If outError <> "Unauthorized" Then
                                        Return False
                                    End If
                                    outError = ""
                                End If
                            End If

                        End If
                    End If
                End If
            End If

        Next

        Return True
    End Function


    ''' <summary>
    ''' Posts a whole batch of timesheets in one request, choosing the JSON layout from the payroll
    ''' format.
    ''' </summary>
    Public Function CreateTimesheets(ByVal Form As System.Windows.Forms.Form, ByVal TimesheetFromBridaTo As clsKeyPayTimesheets, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean
        Dim xPost As New JSONParser.JSONObject
        Dim xXMLContent As String  'This is just a flat string, no processing required.
        CreateTimesheets = False

        Dim ts As String

        ' The KEYPAY format includes replaceExisting and rounds units; every other format omits
        ' replaceExisting and leaves zero units blank.
        Select Case PayrollFormat
            Case modEnums.enmPayrollFormat.KEYPAY
                ts = BuildKeyPayTimesheetPayload(TimesheetFromBridaTo)

                ' The response body is parsed into xPost but never read; only success or failure
                ' matters.
                If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/employee/timesheets", "POST", xPost, True, ts, outError) = False Then
                    Exit Function
                End If
            Case Else
                xXMLContent = BuildTimesheetPayload(TimesheetFromBridaTo)
                If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/employee/timesheets", "POST", xPost, True, xXMLContent, outError) = False Then
                    Exit Function
                End If
        End Select

        CreateTimesheets = True
    End Function

    ''' <summary>
    ''' Builds the request body by string concatenation, grouping lines into an object keyed by
    ''' employee id, each holding an array of that employee's lines.
    ''' </summary>
    Private Function BuildKeyPayTimesheetPayload(ByVal Timesheets As clsKeyPayTimesheets) As String
        'This code will generate a json file in the API format for keypay payroll.

        Dim json As String = ""

        Dim ts As clsKeyPayTimesheets
        ts = Timesheets

        Dim employees As New List(Of String)

        json += "{" & vbCrLf
        json += "  ""fromDate"": """ & ts.fromDate & """," & vbCrLf
        json += "  ""toDate"": """ & ts.toDate & """," & vbCrLf
        json += "  ""approved"": " & ts.approved.ToString.ToLower & "," & vbCrLf
        ' Only the exact text "true" gives true; any other value, including "True", gives false.
        json += "  ""replaceExisting"": " & If(ts.replaceExisting = "true", "true", "false") & "," & vbCrLf
        json += "  ""employeeIdType"": """ & ts.employeeIdType & """," & vbCrLf
        json += "  ""workTypeIdType"": """ & ts.workTypeIdType & """," & vbCrLf
        json += "  ""timesheets"": {" & vbCrLf

        ' The distinct employee count decides when the comma after a group must be left out.
        Dim numEmps As Integer = retNumEmps(ts)
        Dim empCount As Integer = 0

        For emp As Integer = 0 To ts.timesheets.Count - 1

            ' Each employee id is emitted once, at its first appearance; lines for A, B, A give
            ' groups A with the 1st and 3rd lines, then B with the 2nd.
            If employees.Contains(ts.timesheets(emp).employeeId) = False Then
                employees.Add(ts.timesheets(emp).employeeId)


                ' retEmployeeEntry scans the whole batch, so lines of one employee need not be
                ' adjacent in the input.
                Dim lines = retEmployeeEntry(ts, ts.timesheets(emp).employeeId)

                json += """" & ts.timesheets(emp).employeeId & """: [" & vbCrLf

                For e As Integer = 0 To lines.Count - 1
                    ' A comma goes before every line except the first, so the array holds no
                    ' trailing comma.
                    If e > 0 Then
                        If e <= lines.Count - 1 Then
                            json += ","
                        End If
                        json += vbCrLf
                    End If

                    json += "{" & vbCrLf
                    json += "    ""employeeId"": """ & lines(e).employeeId & """," & vbCrLf
                    json += "    ""startTime"": """ & lines(e).startTime & """," & vbCrLf
                    json += "    ""endTime"": """ & lines(e).endTime & """," & vbCrLf
                    ' Units are rounded to four decimals, so 7.123456 is written as 7.1235.
                    json += "    ""units"":" & CStr(Math.Round(lines(e).units, 4)) & "," & vbCrLf
                    ' The id fields are written without quotes, so they must hold numeric text for
                    ' the value to be a JSON number.
                    json += "    ""workTypeId"":" & If(lines(e).workTypeId = "", "", lines(e).workTypeId) & "," & vbCrLf
                    json += " ""locationId"":" & If(lines(e).locationId = "", "", lines(e).locationId) & "," & vbCrLf
                    json += " ""comments"": """ & lines(e).comments & """," & vbCrLf
                    ' Every line is sent as Draft whatever status the input line carries.
                    json += " ""status"": ""Draft""," & vbCrLf
                    json += "    ""rate"":" & CStr(lines(e).rate) & "," & vbCrLf
                    json += " ""leaveCategoryId"":" & If(lines(e).leaveCategoryId = "", "", lines(e).leaveCategoryId) & "," & vbCrLf
                    json += " ""payCategoryId"":" & If(lines(e).payCategoryId = "", "", lines(e).payCategoryId) & "," & vbCrLf
                    json += " ""classificationId"":" & If(lines(e).classificationId = "", "", lines(e).classificationId) & vbCrLf
                    json += "}"
                Next

                empCount += 1
                ' A comma follows every group but the last distinct employee, which is why numEmps
                ' was counted first.
                json += "]" & If(empCount < numEmps, "," & vbCrLf, vbCrLf)
            End If
        Next
        ' The first brace closes the timesheets object and the second closes the root object.
        json += "}" & vbCrLf
        json += "}"

        Return json

    End Function

    ''' <summary>
    ''' Same layout as BuildKeyPayTimesheetPayload but with no replaceExisting member and units
    ''' neither rounded nor written when they are zero.
    ''' </summary>
    Private Function BuildTimesheetPayload(ByVal Timesheets As clsKeyPayTimesheets) As String
        'This code will generate a json file in the API format for keypay payroll.

        Dim json As String = ""

        Dim ts As clsKeyPayTimesheets
        ts = Timesheets

        Dim employees As New List(Of String)

        json += "{" & vbCrLf
        json += "  ""fromDate"": """ & ts.fromDate & """," & vbCrLf
        json += "  ""toDate"": """ & ts.toDate & """," & vbCrLf
        json += "  ""approved"": " & ts.approved.ToString.ToLower & "," & vbCrLf
        json += "  ""employeeIdType"": """ & ts.employeeIdType & """," & vbCrLf
        json += "  ""workTypeIdType"": """ & ts.workTypeIdType & """," & vbCrLf
        json += "  ""timesheets"": {" & vbCrLf

        ' The distinct employee count is used only to drop the comma after the last group.
        Dim numEmps As Integer = retNumEmps(ts)
        Dim empCount As Integer = 0

        For emp As Integer = 0 To ts.timesheets.Count - 1

            If employees.Contains(ts.timesheets(emp).employeeId) = False Then
                employees.Add(ts.timesheets(emp).employeeId)


                Dim lines = retEmployeeEntry(ts, ts.timesheets(emp).employeeId)

                json += """" & ts.timesheets(emp).employeeId & """: [" & vbCrLf

                For e As Integer = 0 To lines.Count - 1
                    If e > 0 Then
                        If e <= lines.Count - 1 Then
                            json += ","
                        End If
                        json += vbCrLf
                    End If

                    json += "{" & vbCrLf
                    json += "    ""employeeId"": """ & lines(e).employeeId & """," & vbCrLf
                    json += "    ""startTime"": """ & lines(e).startTime & """," & vbCrLf
                    json += "    ""endTime"": """ & lines(e).endTime & """," & vbCrLf
                    ' A zero units value leaves nothing after the colon; any other value is
                    ' written through CStr unrounded.
                    json += "    ""units"":" & If(lines(e).units = 0, "", CStr(lines(e).units)) & "," & vbCrLf
                    json += "    ""workTypeId"":" & If(lines(e).workTypeId = "", "", lines(e).workTypeId) & "," & vbCrLf
                    json += " ""locationId"":" & If(lines(e).locationId = "", "", lines(e).locationId) & "," & vbCrLf
                    json += " ""comments"": """ & lines(e).comments & """," & vbCrLf
                    ' Status is always sent as Draft, as in the other builder.
                    json += " ""status"": ""Draft""," & vbCrLf
                    json += "    ""rate"":" & CStr(lines(e).rate) & "," & vbCrLf
                    json += " ""leaveCategoryId"":" & If(lines(e).leaveCategoryId = "", "", lines(e).leaveCategoryId) & "," & vbCrLf
                    json += " ""payCategoryId"":" & If(lines(e).payCategoryId = "", "", lines(e).payCategoryId) & "," & vbCrLf
                    json += " ""classificationId"":" & If(lines(e).classificationId = "", "", lines(e).classificationId) & vbCrLf
                    json += "}"
                Next

                empCount += 1
                json += "]" & If(empCount < numEmps, "," & vbCrLf, vbCrLf)
            End If
        Next
        json += "}" & vbCrLf
        json += "}"

        Return json


    End Function


    ''' <summary>
    ''' Returns every line of one employee in input order; the builders call it once per distinct
    ''' employee.
    ''' </summary>
    Private Function retEmployeeEntry(ByVal ts As clsKeyPayTimesheets, ByVal employeeID As String) As List(Of clsKeyPayTimesheets.clTimesheets)
        retEmployeeEntry = New List(Of clsKeyPayTimesheets.clTimesheets)

        For itm As Integer = 0 To ts.timesheets.Count - 1
            If ts.timesheets(itm).employeeId = employeeID Then
                retEmployeeEntry.Add(ts.timesheets(itm))
            End If
        Next

    End Function

    ''' <summary>
    ''' Counts distinct employee ids using the same first-appearance test as the builders, so the
    ''' result equals the number of groups they emit.
    ''' </summary>
    Private Function retNumEmps(ByVal ts As clsKeyPayTimesheets) As Integer
        Dim employees As New List(Of String)

        retNumEmps = 0
        For emp As Integer = 0 To ts.timesheets.Count - 1
            If employees.Contains(ts.timesheets(emp).employeeId) = False Then
                employees.Add(ts.timesheets(emp).employeeId)
                retNumEmps += 1
            End If
        Next

    End Function

    ''' <summary>
    ''' Fetches the business's leave types and returns them as name, type and id triples with the
    ''' name suffixed.
    ''' </summary>
    Public Function GetLeaveCats(ByVal Form As System.Windows.Forms.Form, ByRef outLeaveCats As List(Of modXero.clsPayCat), ByRef outError As String) As Boolean
        Dim iRow As Integer
        Dim RetJSON As JSONParser.JSONObject
        Dim itm As modXero.clsPayCat
        Dim LeaveCats As List(Of modXero.clsPayCat)
        Dim Name As String, TypeID As String
        Dim Type As String

        LeaveCats = New List(Of modXero.clsPayCat)
        GetLeaveCats = False

        RetJSON = New JSONParser.JSONObject

        ' On failure outLeaveCats is not touched.
        If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/leavetype", "GET", RetJSON, False, Nothing, outError) = False Then Exit Function

        For iRow = 0 To RetJSON(0).Value.ArrayVal.Count - 1
            Name = ""
            TypeID = ""
            Type = ""

            Try
                Name = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("name", "")
            Catch Ex As Exception
            End Try

            Try
                TypeID = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("id", "")
            Catch Ex As Exception
            End Try

            Try
                Type = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("type", "")
            Catch Ex As Exception
            End Try

            ' Non-empty names get "N" appended, so "Annual" becomes "AnnualN"; GetEmployeeAccruals
            ' adds the same suffix so names from both lists line up.
            If Name <> "" Then
                Name = Name & "N"
            End If


            itm = New modXero.clsPayCat(Name, Type, TypeID)
            LeaveCats.Add(itm)
        Next

        ' The caller's list is replaced only after every row has been read.
        outLeaveCats = LeaveCats
        Return True

    End Function

    ''' <summary>
    ''' Posts one leave request for the given employee id and returns whether the call succeeded.
    ''' </summary>
    Public Function CreateLeaveRequest(ByVal Form As System.Windows.Forms.Form, ByVal LeaveRequest As clsLeaveRequest, ByVal EmployeeID As Integer, ByRef outError As String) As Boolean
        Dim xPOST As New JSONParser.JSONObject
        Dim xXMLContent As String

        CreateLeaveRequest = False

        ' The payload builder writes the employee id from the request object, while the URL uses
        ' the EmployeeID argument.
        xXMLContent = BuildLeaveRequestPayload(LeaveRequest)

        If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/employee/" & CStr(EmployeeID) & "/leaverequest", "POST", xPOST, True, xXMLContent, outError) = False Then
            CreateLeaveRequest = False
            Exit Function
        Else
            CreateLeaveRequest = True
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Returns True when the employee already has a request of the same leave category and hours
    ''' whose date range contains the new request's start date.
    ''' </summary>
    Public Function LeaveRequestAlreadyExists(ByVal Form As System.Windows.Forms.Form, ByVal LeaveRequest As clsLeaveRequest, ByVal EmployeeID As Integer, ByRef outError As String) As Boolean

        Dim xGETPOST As New JSONParser.JSONObject
        Dim xLeaveRequests As List(Of clsLeaveRequest)
        Dim iRow As Integer

        LeaveRequestAlreadyExists = False

        xLeaveRequests = New List(Of clsLeaveRequest)

        ' A failed read returns True with outError filled, so a caller that skips existing
        ' requests also skips creating one.
        If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/employee/" & CStr(EmployeeID) & "/leaverequest", "GET", xGETPOST, False, Nothing, outError) = False Then
            Return True
        End If

        ' Each existing request is read field by field; an unreadable field keeps its empty or
        ' zero default.
        For iRow = 0 To xGETPOST(0).Value.ArrayVal.Count - 1
            Dim RequestEntry As clsLeaveRequest
            Dim FromDate As String = "", Notes As String = "", leaveCatID As String = ""
            Dim Hours As Single = 0
            Dim Automaticallyapprove As String = "", EmpID As String = "", ToDate As String = ""

            Try
                EmpID = xGETPOST(0).Value.ArrayVal(iRow).ObjVal.GetValue("employeeId", "")
            Catch Ex As Exception
            End Try

            Try
                Notes = xGETPOST(0).Value.ArrayVal(iRow).ObjVal.GetValue("notes", "")
            Catch Ex As Exception
            End Try

            Try
                FromDate = xGETPOST(0).Value.ArrayVal(iRow).ObjVal.GetValue("startDate", "")
            Catch Ex As Exception
            End Try

            Try
                ' Units that cannot be converted with CSng leave Hours at 0.
                Hours = CSng(xGETPOST(0).Value.ArrayVal(iRow).ObjVal.GetValue("units", ""))
            Catch Ex As Exception
            End Try

            Try
                leaveCatID = xGETPOST(0).Value.ArrayVal(iRow).ObjVal.GetValue("leaveTypeId", "")
            Catch Ex As Exception
            End Try

            Try
                ToDate = xGETPOST(0).Value.ArrayVal(iRow).ObjVal.GetValue("endDate", "")
            Catch Ex As Exception
            End Try

            Try
                Automaticallyapprove = xGETPOST(0).Value.ArrayVal(iRow).ObjVal.GetValue("status", "")
            Catch Ex As Exception
            End Try


            RequestEntry = New clsLeaveRequest(EmpID, Notes, FromDate, Hours, leaveCatID, ToDate, Automaticallyapprove)
            xLeaveRequests.Add(RequestEntry)

        Next iRow
        ' Only the new request's start date is tested, not its end date.
        For iRow = 0 To xLeaveRequests.Count - 1
            'Check if new leave request crosses with any existing leave requests
            If DateWithin(CDate(xLeaveRequests(iRow).FromDate), CDate(xLeaveRequests(iRow).ToDate), CDate(LeaveRequest.FromDate)) Then
                If xLeaveRequests.Item(iRow).LeaveCategoryID = LeaveRequest.LeaveCategoryID Then
                    ' Hours are compared exactly as Single values, so 7.5 against 7.49 counts as a
                    ' different request.
                    If xLeaveRequests.Item(iRow).Hours = LeaveRequest.Hours Then
                        LeaveRequestAlreadyExists = True
                        Exit Function
                    End If
                End If
            End If
        Next

        LeaveRequestAlreadyExists = False
    End Function

    ''' <summary>
    ''' Fetches the business's locations as name and id pairs, stored in clsPayCat with an empty
    ''' type.
    ''' </summary>
    Public Function GetBusinessLocations(ByVal Form As System.Windows.Forms.Form, ByRef outLocations As List(Of modXero.clsPayCat), ByRef outError As String) As Boolean
        Dim iRow As Integer

        Dim RetJSON As JSONParser.JSONObject
        Dim TypeID As String
        Dim Name As String

        GetBusinessLocations = False

        'Get locations directly from webserver.
        RetJSON = New JSONParser.JSONObject

        ' outLocations is cleared only after the request succeeds.
        If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/location", "GET", RetJSON, False, Nothing, outError) = False Then Exit Function

        outLocations.Clear()
        For iRow = 0 To RetJSON(0).Value.ArrayVal.Count - 1
            ' Item is used rather than GetValue, so no default applies when a location lacks an
            ' "id" or "name" member.
            TypeID = RetJSON(0).Value.ArrayVal(iRow).ObjVal.Item("id").Value
            Name = RetJSON(0).Value.ArrayVal(iRow).ObjVal.Item("name").Value

            outLocations.Add(New modXero.clsPayCat(Name, "", TypeID))
        Next

        Return True

    End Function

    ''' <summary>
    ''' Fetches the business's work types in the same way as GetBusinessLocations.
    ''' </summary>
    Public Function GetBusinessWorkTypes(ByVal Form As System.Windows.Forms.Form, ByRef outWorkTypes As List(Of modXero.clsPayCat), ByRef outError As String) As Boolean
        Dim iRow As Integer
        Dim TypeID As String
        Dim RetJSON As JSONParser.JSONObject
        Dim Name As String

        GetBusinessWorkTypes = False

        'Get work types directly from webserver.
        RetJSON = New JSONParser.JSONObject

        ' outWorkTypes is cleared only after the request succeeds.
        If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/worktype", "GET", RetJSON, False, Nothing, outError) = False Then Exit Function

        outWorkTypes.Clear()
        For iRow = 0 To RetJSON(0).Value.ArrayVal.Count - 1
            TypeID = RetJSON(0).Value.ArrayVal(iRow).ObjVal.Item("id").Value
            Name = RetJSON(0).Value.ArrayVal(iRow).ObjVal.Item("name").Value

            outWorkTypes.Add(New modXero.clsPayCat(Name, "", TypeID))
        Next

        Return True

    End Function

    ''' <summary>
    ''' Inclusive on both ends: for a range of day D to D+4, D and D+4 both return True and D+5
    ''' returns False.
    ''' </summary>
    Private Function DateWithin(ByVal FromDate As Date, ByVal ToDate As Date, ByVal TestDate As Date) As Boolean
        DateWithin = False

        If TestDate > ToDate Then
            Exit Function
        End If

        If TestDate < FromDate Then
            Exit Function
        End If

        Return True

    End Function
    ''' <summary>
    ''' Builds the leave request body by concatenation; dates and notes are quoted, while employee
    ''' id, units, leave type id and the approve flag are written bare and must already be valid
    ''' JSON values.
    ''' </summary>
    Private Function BuildLeaveRequestPayload(ByVal LeaveRequest As clsLeaveRequest) As String
        Dim p As String = ""

        p += "{" & vbCrLf

        p += "   ""employeeId"": " & LeaveRequest.EmployeeID & "," & vbCrLf
        p += "    ""startDate"": """ & LeaveRequest.FromDate & """," & vbCrLf
        p += "    ""endDate"": """ & LeaveRequest.ToDate & """," & vbCrLf
        p += "    ""units"": " & CStr(LeaveRequest.Hours) & "," & vbCrLf
        p += "    ""leaveTypeId"": " & LeaveRequest.LeaveCategoryID & "," & vbCrLf
        p += "    ""notes"": """ & LeaveRequest.Notes & """," & vbCrLf
        p += "    ""automaticallyApprove"": " & LeaveRequest.AutomaticallyApprove & vbCrLf
        p += "}"

        BuildLeaveRequestPayload = p
    End Function

    ''' <summary>
    ''' Reads every employee through GetEmployees, then makes one accrual request per employee and
    ''' flattens the results.
    ''' </summary>
    Public Function GetEmployeeAccruals(ByVal Form As System.Windows.Forms.Form, ByRef outAccruals As List(Of clsAccruals), ByRef outError As String) As Boolean
        Dim iRow As Integer
        Dim RetJSON As JSONParser.JSONObject
        Dim Accruals As List(Of clsAccruals)

        Dim ID As String, leaveCatID As String, leaveCatName As String, units As Double
        Dim emps As List(Of clsKeyPayEmployees)
        GetEmployeeAccruals = False

        Accruals = New List(Of clsAccruals)
        emps = New List(Of clsKeyPayEmployees)
        ' RetJSON is reused for each employee because CallJsonApi replaces it on every successful
        ' call.
        RetJSON = New JSONParser.JSONObject

        ' The paging in GetEmployees plus one paused request per employee means 50 employees take
        ' at least 55 seconds in accrual calls alone.
        If GetEmployees(Form, emps, outError) = False Then Exit Function

        For iEmp As Integer = 0 To emps.Count - 1
            'Get the accruals of this employee directly from webserver.
            If CallJsonApi(Form, "v1.0/business/" & mstrBusinessID & "/employee/" & emps(iEmp).ID & "/accrual", "GET", RetJSON, False, Nothing, outError) = False Then Exit Function

            For iRow = 0 To RetJSON(0).Value.ArrayVal.Count - 1
                ID = ""
                leaveCatID = ""
                leaveCatName = ""
                units = 0

                Try
                    ID = emps(iEmp).ID
                Catch ex As Exception
                End Try

                Try
                    leaveCatID = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("leaveTypeId", "")
                Catch ex As Exception
                End Try

                Try
                    leaveCatName = RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("leaveCategoryName", "")
                Catch ex As Exception
                End Try

                Try
                    ' Units are rounded to four decimals and then narrowed to Single; text that
                    ' does not convert leaves 0.
                    units = Math.Round(CDbl(RetJSON(0).Value.ArrayVal(iRow).ObjVal.GetValue("units", "")), 4)
                Catch ex As Exception
                End Try

                ' The "N" suffix matches the names produced by GetLeaveCats.
                If leaveCatName <> "" Then
                    leaveCatName = leaveCatName & "N"
                End If

                Accruals.Add(New clsAccruals(ID, leaveCatID, leaveCatName, CSng(units)))
            Next
        Next

        outAccruals = Accruals
        Return True
    End Function

#Region "Connection"

    'Calls the API and wraps the response into a JSON object.
    Private Function CallJsonApi(ByVal frmBase As System.Windows.Forms.Form, ByVal strAPICall As String, ByVal strMethod As String, ByRef outJSON As JSONParser.JSONObject, ByVal blnBody As Boolean, ByVal varData As Object, ByRef outError As String) As Boolean
        ' Shared entry point for the public methods: it calls CallApi and turns the raw body into
        ' a parsed object whose first member is the returned array.
        Dim strResponse As String = ""
        ' Blocks the calling thread for 1.1 seconds before each request, so consecutive calls are
        ' always spaced at least that far apart.
        System.Threading.Thread.Sleep(1100)
        CallJsonApi = True
        ' On failure outJSON is left as the caller created it and outError carries CallApi's
        ' message.
        If CallApi(frmBase, strAPICall, strMethod, strResponse, blnBody, varData, outError) = False Then Return False
        ' A body "[...]" becomes {"Items":[...]}, and an empty body becomes {"Items":[]}, so
        ' callers see zero rows rather than a parse of empty text.
        strResponse = "{""Items"":" & If(strResponse = "", "[]", strResponse) & "}"
        outJSON = ConvertToJSONObject(strResponse)
    End Function

    'KeyPay Route
    Private Function CallApi(ByVal gfrmBase As System.Windows.Forms.Form, ByVal gstrAPICall As String, ByVal gstrMethod As String, ByRef CallResponse As String, ByVal pblnBody As Boolean, ByVal pvarData As Object, ByRef gstrErrors As String) As Boolean
        ' Sends one HTTP request to the fixed API host, returns the body through CallResponse, and
        ' on any failure returns False with text in gstrErrors.
        Dim strBaseURL As String
        Dim tmOperation As Stopwatch
        Dim lwlCall As ListViewItem

        Try
            ' TLS 1.2 is added to the process-wide protocol flags with Or, keeping any already
            ' enabled; an exception here is ignored.
            ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12
        Catch ex As Exception
        End Try

        strBaseURL = "https://api.keypay.com.au/"
        Dim objTimeZone As TimeZone = TimeZone.CurrentTimeZone
        ' The host is chosen by the machine's time zone; only a standard name of "pacific standard
        ' time", in any case, selects the other host.
        If objTimeZone.StandardName.ToLower = "pacific standard time" Then
            strBaseURL = "https://api.keypay.com/"
        End If

        Dim wb As System.Net.HttpWebRequest
        wb = CType(WebRequest.Create(strBaseURL & gstrAPICall), HttpWebRequest)

        ' The stored API key is the user name and the password is empty.
        wb.Credentials = New System.Net.NetworkCredential(mstrSubDomain, "")

        ' The timing is used only for the rows written to the debug form.
        tmOperation = New Stopwatch
        tmOperation.Start()

        Try
            If pblnBody Then
                ' A call that expects a body but receives an empty string is rejected before any
                ' request is sent.
                If Not (pvarData = "") Then
                    wb.ContentType = "JSON"
                    wb.Method = gstrMethod

                    ' The request stream is written and closed before GetResponse, which sends the
                    ' request.
                    Using newStream As IO.Stream = wb.GetRequestStream()
                        Dim utf8Encoding As Encoding = Encoding.UTF8
                        ' Convert the string into a byte array.
                        Dim byte1() As Byte
                        byte1 = utf8Encoding.GetBytes(pvarData)
                        newStream.Write(byte1, 0, byte1.Length)
                        newStream.Close()
                    End Using

                    Using wres As System.Net.HttpWebResponse = CType(wb.GetResponse(), HttpWebResponse)
                        Using sr As New IO.StreamReader(wres.GetResponseStream)
                            CallResponse = sr.ReadToEnd()
                        End Using
                    End Using

                    tmOperation.Stop()

                    ' When the debug form is open, each call adds a row with the elapsed
                    ' milliseconds, the full URL and the body, and keeps the response in the row's
                    ' Tag.
                    If gfrmDebugAPI Is Nothing Then
                    Else
                        If Not gfrmDebugAPI.IsDisposed Then
                            lwlCall = gfrmDebugAPI.lvwMain.Items.Add(CStr(tmOperation.ElapsedMilliseconds))
                            lwlCall.SubItems.Add(strBaseURL & gstrAPICall)
                            lwlCall.SubItems.Add(If(pblnBody, pvarData, ""))
                            lwlCall.Tag = CallResponse
                        End If
                    End If
                Else
                    gstrErrors = "No data was supplied for this request."
                    Return False
                End If
            Else
                ' Calls without a body set only the method; the GET and DELETE calls in this
                ' module take this path.
                wb.Method = gstrMethod

                Using wres As System.Net.HttpWebResponse = CType(wb.GetResponse(), HttpWebResponse)
                    Using sr As New IO.StreamReader(wres.GetResponseStream)
                        CallResponse = sr.ReadToEnd()
                    End Using
                End Using

                tmOperation.Stop()

                If gfrmDebugAPI Is Nothing Then
                Else
                    If Not gfrmDebugAPI.IsDisposed Then
                        lwlCall = gfrmDebugAPI.lvwMain.Items.Add(CStr(tmOperation.ElapsedMilliseconds))
                        lwlCall.SubItems.Add(strBaseURL & gstrAPICall)
                        lwlCall.SubItems.Add(If(pblnBody, pvarData, ""))
                        lwlCall.Tag = CallResponse
                    End If
                End If
            End If

        Catch ex As WebException
            ' No response at all, such as a failed connection, yields the exception message, or a
            ' fixed message when that is empty.
            If ex.Response Is Nothing Then
                gstrErrors = ex.Message
                If gstrErrors = "" Then
                    gstrErrors = "An unknown error occurred."
                End If

                tmOperation.Stop()

                If gfrmDebugAPI Is Nothing Then
                Else
                    If Not gfrmDebugAPI.IsDisposed Then
                        lwlCall = gfrmDebugAPI.lvwMain.Items.Add(CStr(tmOperation.ElapsedMilliseconds))
                        lwlCall.SubItems.Add(strBaseURL & gstrAPICall)
                        lwlCall.SubItems.Add(If(pblnBody, pvarData, ""))
                        lwlCall.Tag = gstrErrors
                    End If
                End If
                Return False
            Else
                ' For an HTTP error status the response body becomes the error text, which is what
                ' DeleteTimesheets compares with "Unauthorized"; this path adds no row to the
                ' debug form.
                Using wres As System.Net.HttpWebResponse = CType(ex.Response, HttpWebResponse)
                    Using sr As New IO.StreamReader(wres.GetResponseStream)
                        gstrErrors = sr.ReadToEnd()
                        If gstrErrors = "" Then
                            gstrErrors = "An unknown error occurred."
                        End If
                        Return False
                    End Using
                End Using
            End If

        Catch ex As Exception
            ' Any other exception, including one raised while writing the body, returns its
            ' message and is logged to the debug form when it is open.
            gstrErrors = ex.Message
            If gstrErrors = "" Then
                gstrErrors = "An unknown error occurred."
            End If

            tmOperation.Stop()

            If gfrmDebugAPI Is Nothing Then
            Else
                If Not gfrmDebugAPI.IsDisposed Then
                    lwlCall = gfrmDebugAPI.lvwMain.Items.Add(CStr(tmOperation.ElapsedMilliseconds))
                    lwlCall.SubItems.Add(strBaseURL & gstrAPICall)
                    lwlCall.SubItems.Add(If(pblnBody, pvarData, ""))
                    lwlCall.Tag = gstrErrors
                End If
            End If
            Return False
        End Try

        ' Reached only after a response body has been read into CallResponse.
        Return True
    End Function

#End Region

End Module
End Namespace
