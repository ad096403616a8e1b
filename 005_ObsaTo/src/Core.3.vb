' Wraps server API calls for one client: reading and saving clock times, sending email, logging
' errors and slow loads, setting face locks, and provisioning and onboarding through the Flare
' service. Most methods build a Query of name/value pairs and pass it to SendAPIQuery with a
' RequestType and an endpoint name. They return its Boolean success, with failure text in
' outError. Clock times are read as an original/editable pair, and UpdateClockTimes posts only the
' JSON difference between the two, optionally refreshing both from the server's reply. The Flare
' methods cache the service key per client in msFlareAPIKeySiteCode/msFlareAPIKey and fetch it
' again when the client changes or the key is empty.
Imports System.IO
Imports System.Xml.Serialization
Imports Newtonsoft.Json

Partial Public Class Core
#Region "clocktimes"
    ''' <summary>
    ''' Sends no query parameters, so the server decides which clock times come back.
    ''' </summary>
    Public Function GetClockTimes(Client As String, ByRef outResult As ClockTimesList, ByRef outError As String) As Boolean
        Return SendAPIQuery(RequestType.GET, "", Client, "ClockTimes", outResult, New Query(), outError, "", Nothing, Nothing)
    End Function
    Public Function GetClockTimes(Client As String, FromStartDate As Date, ToStartDate As Date, ByRef outResult As ClockTimesList, ByRef outError As String) As Boolean
        ' Passes the Date values as they are under FromDate/ToDate, unlike the StartDate/EndDate
        ' overloads, which send text formatted yyyy-MM-dd.
        Return SendAPIQuery(RequestType.GET, "", Client, "ClockTimes", outResult, New Query("FromDate", FromStartDate, "ToDate", ToStartDate), outError, "", Nothing, Nothing)
    End Function
    ''' <summary>
    ''' Gets all clock times from the start date to the end date for a specified client.
    ''' </summary>
    ''' <param name="outOrigClockTimes">The retrieved clock times, ready to save using UpdateClockTimes()</param>
    ''' <param name="outClockTimesToChange">The clock times object to modify</param>
    Public Function GetClockTimes(Client As String, StartDate As Date, EndDate As Date,
                                  ByRef outOrigClockTimes As ClockTimes, ByRef outClockTimesToChange As ClockTimes, ByRef outError As String) As Boolean
        ' There are two ways to build the pair. With FASTER set, one SendAPIQuery call fills both
        ' objects; otherwise the second object is a JSON round-trip copy of the first. Either way
        ' both end with every day of the range present, the range dates set and the times sorted,
        ' so GetJSONDiff later compares like with like.
        If FASTER Then
            If SendAPIQuery(RequestType.GET, "", Client, "ClockTimes", outOrigClockTimes, outClockTimesToChange, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError, "", Nothing) Then
                ' Run after the fetch so that dates with no stored clock times still exist as days
                ' in both copies.
                CreateMissingDays(StartDate, EndDate, outOrigClockTimes)
                CreateMissingDays(StartDate, EndDate, outClockTimesToChange)
                'Add the StartDate and EndDate via reflection, as they don't come back from the server
                GetType(ClockTimes).GetField("mtStartDate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(outOrigClockTimes, StartDate)
                GetType(ClockTimes).GetField("mtEndDate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(outOrigClockTimes, EndDate)
                GetType(ClockTimes).GetField("mtStartDate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(outClockTimesToChange, StartDate)
                GetType(ClockTimes).GetField("mtEndDate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(outClockTimesToChange, EndDate)
                ' Sort only after the missing days are added, so the new days are walked too.
                SortClockTimes(outOrigClockTimes)
                SortClockTimes(outClockTimesToChange)
                Return True
            Else
                ' On failure neither object gets days, dates or sorting, and outError holds the
                ' message from SendAPIQuery.
                Return False
            End If
        Else
            If SendAPIQuery(RequestType.GET, "", Client, "ClockTimes", outOrigClockTimes, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError, "", Nothing, Nothing) Then
                CreateMissingDays(StartDate, EndDate, outOrigClockTimes)
                'Add the StartDate and EndDate via reflection, as they don't come back from the server
                GetType(ClockTimes).GetField("mtStartDate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(outOrigClockTimes, StartDate)
                GetType(ClockTimes).GetField("mtEndDate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(outOrigClockTimes, EndDate)
                SortClockTimes(outOrigClockTimes)
                ' Serialising and then deserialising gives an object separate from the original,
                ' so edits to outClockTimesToChange leave outOrigClockTimes as the baseline for
                ' the diff. Copying after the fill and sort means both start with the same days
                ' and order.
                outClockTimesToChange = JSONDeserialise(Of ClockTimes)(JSONSerialise(outOrigClockTimes))
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Sorts each entry's Times list in place with TimeSorter. The set of days and the order of
    ''' entries within a day are not changed.
    ''' </summary>
    Private Sub SortClockTimes(ByRef ToSort As ClockTimes)
        For DayCount = 0 To ToSort.Days.Count - 1
            Dim dt As Date = ToSort.Days.Keys(DayCount)
            With ToSort.Days(dt)
                For EntryCount = 0 To .Entries.Count - 1
                    .Entries(EntryCount).Times.Sort(New TimeSorter)
                Next
            End With
        Next
    End Sub
    ''' <summary>
    ''' Walks each calendar date from StartDate to EndDate inclusive and ignores the time of day:
    ''' Monday 10:00 to Wednesday 08:00 covers Monday, Tuesday and Wednesday. If EndDate falls
    ''' before StartDate, nothing is added.
    ''' </summary>
    Private Sub CreateMissingDays(StartDate As Date, EndDate As Date, ByRef inoutClockTimes As ClockTimes)
        Dim CurrDate As Date = StartDate.Date
        While CurrDate <= EndDate.Date
            ' Assigning each date to itself relies on the Days indexer returning a value for a
            ' date it lacks. Days that already exist are written back unchanged.
            inoutClockTimes.Days(CurrDate) = inoutClockTimes.Days(CurrDate)
            CurrDate = CurrDate.AddDays(1)
        End While
    End Sub
    ''' <summary>
    ''' Unlike the paired overload, this adds no missing days and sets no start or end date; it only
    ''' sorts the result and returns SendAPIQuery's success.
    ''' </summary>
    Public Function GetClockTimes(Client As String, StartDate As Date, EndDate As Date, StaffId As Long, ByRef outResult As ClockTimes, ByRef outError As String) As Boolean
        Dim ret As Boolean = SendAPIQuery(RequestType.GET, "", Client, "ClockTimes", outResult, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "StaffId", StaffId), outError, "", Nothing, Nothing)
        SortClockTimes(outResult)
        Return ret
    End Function
    Public Function UpdateClockTimes(AuditDescription As String,
                                     Client As String, StartDate As Date,
                                     ByRef OrigClockTimes As ClockTimes, ByRef UpdatedClockTimes As ClockTimes,
                                     ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String),
                                     ByRef outError As String) As Boolean
        ' While mbDoNotChangeDataOnServer is set, this reports success without posting, and
        ' neither copy nor outWarnings is touched.
        If mbDoNotChangeDataOnServer Then Return True
        Dim result As New Result(Of ClockTimes)
        ' The diff between the untouched original and the edited copy is what gets posted, not the
        ' whole object.
        Dim json As String = GetJSONDiff(OrigClockTimes, UpdatedClockTimes)
        ' Spaces are removed before the test, so "{ }" also counts as no change.
        If json.Replace(" ", "") = "{}" Then
            If RefreshLocalCopies.DoRefresh Then
                'No change - user didn't toggle a single checkbox!
                Return GetClockTimes(Client, StartDate, UpdatedClockTimes.EndDate, OrigClockTimes, UpdatedClockTimes, outError)
            Else
                Return True
            End If
        End If
        ' The server gets the range and the diff; Refresh asks it to return the updated clock
        ' times in result.ReadItem.
        Dim qry As New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(UpdatedClockTimes.EndDate, "yyyy-MM-dd"), "Update", json)
        If RefreshLocalCopies.DoRefresh Then qry.Parameters.Add(New QueryParameter("Refresh", "True"))
        Dim ret As Boolean = SendAPIQuery(RequestType.POST, AuditDescription, Client, "ClockTimes", result, qry, outError, "", Nothing, Nothing)
        ' outWarnings is always replaced with a new list and filled even when the post failed.
        outWarnings = New List(Of String)
        For WarningCount = 0 To result.Warnings.Count - 1
            outWarnings.Add(result.Warnings(WarningCount))
        Next
        If ret AndAlso RefreshLocalCopies.DoRefresh Then
            ' ReadItemFailed means the update was sent but re-reading failed; the caller's copies
            ' are then left as they were.
            If Not result.ReadItemFailed Then
                'The result of the update has the StartDate (not EndDate) so set it here
                GetType(ClockTimes).GetField("mtStartDate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(result.ReadItem, StartDate)
                ' EndDate is read from UpdatedClockTimes here, before that reference may be
                ' replaced below.
                GetType(ClockTimes).GetField("mtEndDate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(result.ReadItem, UpdatedClockTimes.EndDate)
                ' Sorting before copying gives both refreshed copies the same time order.
                SortClockTimes(result.ReadItem)
                If FASTER Then
                    OrigClockTimes = APIClone(result.ReadItem, UpdatedClockTimes)
                Else
                    ' Two separate deserialisations yield two independent objects, so the new
                    ' original and the new editable copy don't share state.
                    OrigClockTimes = JSONDeserialise(Of ClockTimes)(JSONSerialise(result.ReadItem))
                    UpdatedClockTimes = JSONDeserialise(Of ClockTimes)(JSONSerialise(result.ReadItem))
                End If
            End If
            ' These are set whenever the post succeeded with a refresh requested, so a caller can
            ' tell a failed re-read (ret True, RefreshFailed True) from a failed update (ret
            ' False).
            RefreshLocalCopies.RefreshFailed = result.ReadItemFailed
            RefreshLocalCopies.FailReason = result.ReadItemFailReason
        End If
        Return ret
    End Function
    Public Function AddSingleClockTime(Client As String, LocationId As Long,
                                       StaffId As Long, ClockTime As Date, IsClockIn As Boolean,
                                       Department As String, Role As String,
                                       OptAllows As List(Of OptAllowance.Input),
                                       ByRef outError As String) As Boolean
        ' ClockTime is sent to the minute, and IsClockIn as lower-case "true" or "false".
        Dim qry As New Query("AddSingleClockTime", True, "LocationId", LocationId, "StaffId", StaffId, "ClockTime", Format(ClockTime, "yyyy-MM-dd HH:mm"), "IsClockIn", IsClockIn.ToString.ToLower, "Department", Department, "Role", Role)
        For OptAllowCount = 0 To OptAllows.Count - 1
            ' Each allowance is serialised into its own numbered parameter starting at 1, so two
            ' allowances become OptAllowJSON1 and OptAllowJSON2. An empty list adds none; Nothing
            ' would fail at Count.
            qry.Parameters.Add(New QueryParameter("OptAllowJSON" & (OptAllowCount + 1), JSONSerialise(OptAllows(OptAllowCount))))
        Next
        Return SendAPIQuery(RequestType.POST, "", Client, "ClockTimes", "", qry, outError, "", Nothing, Nothing)
    End Function
#End Region
  ''' <summary>
  ''' Serialises the message to XML bytes and sends them raw to the Email endpoint; outResult
  ''' receives the server's Result.
  ''' </summary>
  Public Function SendEmail(Client As String, Email As EmailMessage, ByRef outResult As Result(Of EmailMessage), ByRef outError As String) As Boolean
    Dim rawBytes() As Byte
    Using MemStream As New MemoryStream
      Dim XSer As New XmlSerializer(GetType(EmailMessage))
      XSer.Serialize(MemStream, Email)
      ' The bytes are taken inside the Using block, before the stream is disposed.
      rawBytes = MemStream.ToArray
    End Using

    Return SendAPIRawQuery(Client, "Email", outResult, rawBytes, True, outError, "", Nothing, Nothing)
  End Function
  Public Function LogError(Client As String, Software As String, Major As Integer, Minor As Integer, Build As Integer, Revision As Integer, [Exception] As Exception, ByRef outError As String) As Boolean
    ' The exception is sent as its full ToString text, which in .NET includes the type, message
    ' and stack trace. The version goes as four separate parameters.
    Return SendAPIQuery(RequestType.POST, "", Client, "ErrorLog", "", New Query("Software", Software, "Major", Major, "Minor", Minor, "Build", Build, "Revision", Revision, "Exception", [Exception].ToString), outError, "", Nothing, Nothing)
  End Function
  Public Function LogSlowTimesheetLoad(Client As String, TimesheetStartDate As Date,
                                       ReadMongoMilliseconds As Long, CalcAutoPayMilliseconds As Long, CalcAwardMilliseconds As Long, CreateTimesheetStripsMilliseconds As Long,
                                       TotalMilliseconds As Long, ByRef outError As String) As Boolean
    ' Goes to the same ErrorLog endpoint as LogError but with timing parameter names, in
    ' milliseconds, plus the timesheet start as yyyy-MM-dd.
    Dim qry As New Query("StartDate", Format(TimesheetStartDate, "yyyy-MM-dd"), "ReadMongo", ReadMongoMilliseconds, "AutoPay", CalcAutoPayMilliseconds, "Award", CalcAwardMilliseconds,
                           "TSStrips", CreateTimesheetStripsMilliseconds, "Total", TotalMilliseconds)
    Return SendAPIQuery(RequestType.POST, "", Client, "ErrorLog", "", qry, outError, "", Nothing, Nothing)
  End Function

#Region "FaceInOut"
  Public Function GetFaceLock(Client As String, LocationId As Long, AutoExpireLockInMins As Integer, ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    ' Set_Face_Lock carries the location, and ExpiryMins gives how many minutes the lock lasts
    ' unless released.
    Return SendAPIQuery(RequestType.POST, "", Client, "FaceLock", "", New Query("Set_Face_Lock", LocationId, "ExpiryMins", AutoExpireLockInMins), outError, "", Nothing, Nothing)
  End Function
  Public Function ReleaseFaceLock(Client As String, LocationId As Long, ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    ' Clears the lock for the location. Like setting it, this is skipped with success while
    ' mbDoNotChangeDataOnServer is set.
    Return SendAPIQuery(RequestType.POST, "", Client, "FaceLock", "", New Query("Clear_Face_Lock", LocationId), outError, "", Nothing, Nothing)
  End Function
#End Region

#Region "FlareHR"
  Public Function ProvisionFlareAccount(UseFlareSandbox As Boolean, Client As String,
                                        Email As String, Company As String, FirstName As String, Surname As String,
                                        ABNorACN As String,
                                        Address1 As String, Address2 As String, City As String, State As String, Postcode As String,
                                        Phone As String,
                                        DefaultSuperFundUSI As String,
                                        ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    'Provision only returns the result status (Succeeded etc) then we must call again to get the key, for security.
    If Not SendAPIQuery(RequestType.POST, "", Client, "FlareHR", "", New Query("Live", Not UseFlareSandbox, "Provision", Email, "Company", Company, "FirstName", FirstName, "Surname", Surname, "ABNACN", ABNorACN, "Address1", Address1, "Address2", Address2, "City", City, "State", State, "Postcode", Postcode, "Phone", Phone, "DefaultSuperFundUSI", DefaultSuperFundUSI), outError, "", Nothing, Nothing) Then Return False

    ' The literal arguments fill the ByRef status outputs, so a caller only sees success and
    ' outError. A still-provisioning state also returns True.
    Return CheckFlareProvisioningStatus(UseFlareSandbox, Client, False, "", outError)
  End Function
  Public Function CheckFlareProvisioningStatus(UseFlareSandbox As Boolean, Client As String, ByRef outStillProvisioning As Boolean, ByRef outProvisioningStatus As String, ByRef outError As String) As Boolean
    Dim result As FlareAPIKey = Nothing
    ' The GET returns the key record. A non-empty Error means the account is not ready yet and is
    ' reported as status, not as failure.
    If Not SendAPIQuery(RequestType.GET, "", Client, "FlareHR", result, New Query("Live", Not UseFlareSandbox), outError, "", Nothing, Nothing) Then Return False
    If result.Error <> "" Then
      outStillProvisioning = True
      outProvisioningStatus = result.Error
      Return True
    End If
    ' The key is cached only once provisioning has finished.
    SetFlareDetails(Client, result)
    Return True
  End Function
  ''' <summary>
  ''' Links the BridaTo client to an existing Flare account.
  ''' </summary>
  ''' <param name="FlareAPIKey">Input the 'security.APIKey' from Flare's API login response.
  ''' To authenticate that the client owns the Flare account, the client must first log in to Flare then
  ''' open Flare's API login page and cut n paste the above APIKey value into our SaaS.</param>
  Public Function LinkToExistingFlareAccount(UseFlareSandbox As Boolean, Client As String, FlareAPIKey As String, ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    ' The pasted key goes up as the Link parameter; checking it is left to the server.
    Return SendAPIQuery(RequestType.POST, "", Client, "FlareHR", "", New Query("Live", Not UseFlareSandbox, "Link", FlareAPIKey), outError, "", Nothing, Nothing)
  End Function
  ''' <summary>
  ''' The cache holds one client at a time, and the other Flare methods use the site code to tell
  ''' whether the cached key belongs to the client they were given.
  ''' </summary>
  Private Sub SetFlareDetails(Client As String, key As FlareAPIKey)
    msFlareAPIKeySiteCode = Client
    msFlareAPIKey = key.APIKey
    mbFlareDebugging = key.Debug
  End Sub
  Public Function CheckFlareWebhookValidity(UseFlareSandbox As Boolean, Client As String,
                                            WebhookSubscriptionId As String,
                                            ByRef outStillProvisioning As Boolean, ByRef outProvisioningStatus As String,
                                            ByRef outValid As Boolean, ByRef outInvalidStatus As String,
                                            ByRef outError As String) As Boolean
    ' The key is fetched only when the cache holds another client or no key, so repeated checks
    ' for one client make one key request.
    If msFlareAPIKeySiteCode <> Client OrElse msFlareAPIKey = "" Then
      Dim result As FlareAPIKey = Nothing
      If Not SendAPIQuery(RequestType.GET, "", Client, "FlareHR", result, New Query("Live", Not UseFlareSandbox), outError, "", Nothing, Nothing) Then Return False
      If result.Error <> "" Then
        outStillProvisioning = True
        outProvisioningStatus = result.Error
        Return True
      End If
      SetFlareDetails(Client, result)
    End If

    outStillProvisioning = False
    Dim Resp As String = ""
    ' Reads the subscription by id; a request failure returns False with outError from
    ' GetResponseFromFlare.
    If Not GetResponseFromFlare(Client, UseFlareSandbox, "Webhooks/" & WebhookSubscriptionId, Resp, outError, "") Then Return False
    Dim json As JSONParser.JSONObject = Nothing
    Try
      json = ConvertToJSONObject(Resp)
    Catch ex As Exception
      outError = ex.Message
      Return False
    End Try
    ' Only "Succeeded" counts as valid. Any other status, or "" when the field is absent, stays in
    ' outInvalidStatus with outValid False. True means the check ran, not that the webhook is
    ' valid.
    outInvalidStatus = json.GetValue("subscriptionStatus", "")
    outValid = False
    If outInvalidStatus = "Succeeded" Then
      'Now in operation
      outValid = True
      outInvalidStatus = ""
    End If
    Return True
  End Function
  ''' <summary>
  ''' Looks the employee up by email. If found, it only stores the id against the staff code and
  ''' returns. Otherwise it creates the employee, stores the id, sets the employment basis with the
  ''' pay group read back and, if asked, sets the status to Recruited.
  ''' </summary>
  Public Function BeginFlareOnboarding(UseFlareSandbox As Boolean, Client As String,
                                       BridaToStaffCode As String, FirstName As String, Surname As String, Email As String, EmploymentBasis As FlareEmploymentBasis,
                                       FinishOnboardingAndSendEmail As Boolean,
                                       ByRef outFlareEmployeeId As Long, ByRef outStillProvisioning As Boolean, ByRef outProvisioningStatus As String, ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    If msFlareAPIKeySiteCode <> Client OrElse msFlareAPIKey = "" Then
      Dim result As FlareAPIKey = Nothing
      If Not SendAPIQuery(RequestType.GET, "", Client, "FlareHR", result, New Query("Live", Not UseFlareSandbox), outError, "", Nothing, Nothing) Then Return False
      If result.Error <> "" Then
        outStillProvisioning = True
        outProvisioningStatus = result.Error
        Return True
      End If
      SetFlareDetails(Client, result)
    End If

    outStillProvisioning = False
    Dim json As JSONParser.JSONObject = Nothing
    Dim Resp As String = ""

    ' -1 stands for no employee id, both here and as the default when the field is missing.
    outFlareEmployeeId = -1

    'Does employee exist in Flare?
    If GetResponseFromFlare(Client, UseFlareSandbox, "Employees/Summaries?email=" & Uri.EscapeDataString(Email), Resp, outError, "") Then
      'Employees/Summaries?email=... returns just one match (EMail must be unique)
      'So if valid JSON, we just take that value as the FlareEmpId
      Resp = Resp.Substring(1, Resp.Length - 2)
      ' The summaries response is a JSON array of one object. Dropping the first and last
      ' characters turns [{"employeeId":5}] into {"employeeId":5} before parsing.
      Try
        json = ConvertToJSONObject(Resp)
      Catch ex As Exception
        outError = ex.Message
        Return False
      End Try
      If json IsNot Nothing Then
        outFlareEmployeeId = json.GetValue("employeeId", -1)
        ' An object without employeeId ends the call with False and outError left as it was.
        If outFlareEmployeeId = -1 Then Return False
      End If
      ' For an existing employee the payroll and status steps below are skipped; the result is
      ' that of storing the id.
      Return SendAPIQuery(RequestType.POST, "", Client, "FlareHR", "", New Query("SetFlareEmpId", outFlareEmployeeId, "StaffCode", BridaToStaffCode), outError, "", Nothing, Nothing)
    Else
      ' Only this exact 404 message is read as no such employee and cleared so creation can go
      ' ahead; any other error stops here.
      If outError = "The remote server returned an error: (404) Not Found." Then outError = "" Else Return False
    End If

    'No; create employee in Flare
    If Not PostToFlare(Client, UseFlareSandbox, "Employees", JSONSerialise(New Employee(FirstName, Surname, Email)), Resp, outError, "", False) Then Return False
    ' The new id comes from the create response and is used by every later step.
    outFlareEmployeeId = JSONDeserialise(Of CreateResponse)(Resp).employeeId
    ' The failed lookup may have left text in outError, so it is cleared after a successful
    ' create.
    outError = ""

    'set FlareEmpId in BridaTo for this staff member
    If Not SendAPIQuery(RequestType.POST, "", Client, "FlareHR", "", New Query("SetFlareEmpId", outFlareEmployeeId, "StaffCode", BridaToStaffCode), outError, "", Nothing, Nothing) Then Return False

    'Retrieve PayGroup. Retry loop because it's not immediately available
    Dim pg As EmployeePayrollDetails
    Dim Tries As Integer
    ' Allows four attempts with three 500 ms pauses: Tries goes 0, 1, 2, 3, and the fourth failure
    ' returns False after about 1.5 seconds of waiting.
    Do Until GetResponseFromFlare(Client, UseFlareSandbox, "Employees/" & outFlareEmployeeId & "/PayrollDetails", Resp, outError, "")
      If Tries >= 3 Then Return False
      Threading.Thread.Sleep(500)
      Tries += 1
    Loop
    ' The pay group read back is echoed in the post below, since that post sends payGroup with the
    ' employment basis.
    pg = JSONDeserialise(Of EmployeePayrollDetails)(Resp)

    'Send EmploymentBasis to Flare to change "Details (CONTINUOUS)" to "Details (Completed)"
    'Flare's response header Location: value cannot be extracted from PostToFlare()
    If Not PostToFlare(Client, UseFlareSandbox, "Employees/" & outFlareEmployeeId & "/PayrollDetails", "{""employmentBasis"":""" & EmploymentBasis.ToString & """,""payGroup"":{""type"":""" & pg.payGroup.type & """,""id"":" & pg.payGroup.id & ",""title"":""" & pg.payGroup.title & """},""paymentPeriod"":1}", Resp, outError, "", True) Then Return False

    If FinishOnboardingAndSendEmail Then
      'Then we must send another call to send the PayId at Flare
      'https://WebClientAPI.FlareHR.com.au/v1/employees/123456/status
      'Resp should be blank; its location header includes the payid
      Dim LocationHeader As String = ""
      ' The GET fills LocationHeader, and the status POST then sends it on.
      If Not GetResponseFromFlare(Client, UseFlareSandbox, "Employees/" & outFlareEmployeeId & "/Status", Resp, outError, LocationHeader) Then Return False
      If Not PostToFlare(Client, UseFlareSandbox, "Employees/" & outFlareEmployeeId & "/Status", "{""status"":""Recruited""}", Resp, outError, LocationHeader, False) Then Return False
    End If

    Return True
  End Function
  Public Function GetFlareOnboardedStaff(Client As String, ByRef outOnboardedStaff As FlareOnboarded, ByRef outError As String) As Boolean
    Return SendAPIQuery(RequestType.GET, "", Client, "FlareHR", outOnboardedStaff, New Query("ListOnboarded", True), outError, "", Nothing, Nothing)
  End Function
#End Region
End Class
