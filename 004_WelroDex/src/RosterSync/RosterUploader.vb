' Connects to a remote rostering REST service and links local staff records with its roster
' entries. Execute builds each request from the base address, the version path and an endpoint,
' and sends the module-level token in a header. It returns the body, one response header and any
' error text, and ExecuteAPI passes straight through to it. PromptForSecret must run before any
' request, because it sets the token that every call sends. LoadStaffProfile picks a service id
' from the roster, posts the staff details twice and reads the created context back for a key.
' ImportTimesheet copies payroll ids from matching roster entries into staff records and saves
' them if any changed.
Imports WelroDex
Imports WelroDex.JSONUtils
Imports WelroDex._comodFiles
Imports ObsaTo.Core
Imports WelroDex._comodSerialise
Imports WelroDex._comodMain
Imports WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem

Namespace RosterSync
Module RosterUploader

    ''' <summary>
    ''' Execute joins this base, the version path, a slash and the endpoint, so the base must end
    ''' with a slash. LoadStaffProfile also strips this base and the version from a returned header.
    ''' </summary>
    Private CronRosterURI As String = "https://core.shifts.example/"
    Private CronRosterCoreVSN2 As String = "api/v2"

    ''' <summary>
    ''' Cron Rostering demands authentication tokens
    ''' </summary> 
    Private gsAuthToken As String = ""
    ''' <summary>
    ''' How we classify our system
    ''' </summary>
    Private gsTokenSystem As String = ""

#Region "Cron Rostering REST APIs"

    ''' <summary>
    ''' API call to send either a GET or POST request to Cron Rostering and retrieve the result
    ''' </summary>
    ''' <param name="sResponse">Body of the response</param>
    ''' <param name="sAuthToken">Token returned in the response headers</param>
    ''' <param name="sAPIEndPoint">Endpoint to execute</param>
    ''' <param name="sMethod">GET/POST</param>
    ''' <param name="bSendPayLoad">Set to True to write the payload to the request</param>
    ''' <param name="PayLoad">Payload to send</param>
    ''' <param name="sError">Error returned by the API</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Execute(ByRef sResponse As Object, ByRef sAuthToken As String, ByVal sAPIEndPoint As String, ByVal sMethod As String, ByVal bSendPayLoad As Boolean, ByVal PayLoad As String, ByRef sError As String) As Boolean
        Try
            ' Or-ing adds TLS 1.2 to the protocols already enabled instead of replacing them, and
            ' this setting applies process-wide. A failure here is ignored, so the request is
            ' still attempted.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or System.Net.SecurityProtocolType.Tls12
        Catch ex As Exception
        End Try

        Dim S As New Stopwatch
        S.Start()

        Try
            ' For example, an endpoint "items" gives the base address followed by "api/v2/items".
            Dim sURI As String = CronRosterURI & CronRosterCoreVSN2 & "/" & sAPIEndPoint

            Dim request As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(sURI)

            ' The same string-table text is used for both Accept and ContentType.
            request.Accept = StringTable.StringTable.GetMessageText(15960)

            request.ContentType = StringTable.StringTable.GetMessageText(15960)

            ' The header always carries the module token gsAuthToken; the sAuthToken parameter is
            ' output only and is never sent.
            request.Headers.Add(StringTable.StringTable.GetMessageText(16056), StringTable.StringTable.GetMessageText(243024) & gsAuthToken)

            request.Method = sMethod

            If bSendPayLoad Then
                ' An empty payload is rejected before any network call, so no request goes out.
                If PayLoad = "" Then
                    sError = StringTable.StringTable.GetMessageText(243040)
                    S.Stop()
                    Execute = False
                    Exit Function
                End If
                Using streamWriter As System.IO.Stream = request.GetRequestStream()
                    ' The payload is written as UTF-8 bytes; the stream must be closed before
                    ' GetResponse sends the request.
                    Dim byteStream As Byte() = System.Text.Encoding.UTF8.GetBytes(PayLoad)
                    streamWriter.Write(byteStream, 0, byteStream.Length)
                    streamWriter.Close()
                End Using
            End If

            ' HttpWebRequest throws WebException for error status codes, so this block is reached
            ' only for success responses.
            Using response2 As System.Net.HttpWebResponse = CType(request.GetResponse(), System.Net.HttpWebResponse)
                ' The named response header is returned through sAuthToken and overwrites the
                ' caller's value. It is Nothing when the header is absent. LoadStaffProfile uses
                ' this value as a location.
                sAuthToken = response2.Headers.Item(StringTable.StringTable.GetMessageText(138186))
                Using sr As New System.IO.StreamReader(response2.GetResponseStream())
                    sResponse = sr.ReadToEnd()

                    S.Stop()
                    Execute = True
                End Using
            End Using

        Catch ex As System.Net.WebException
            ' A response is present when the server replied with an error status. Its body becomes
            ' the error text, and an empty body falls back to the exception message.
            If ex.Response IsNot Nothing Then

                Using errorResponse As System.IO.Stream = ex.Response.GetResponseStream()
                    Using errorResponseReader As New System.IO.StreamReader(errorResponse)
                        Dim er As String = errorResponseReader.ReadToEnd()

                        If er <> "" Then
                            sError = er
                        Else
                            sError = "API returned the following error: " & ex.Message
                        End If
                    End Using
                End Using
            Else
                sError = "API returned the following error: " & ex.Message
            End If

            S.Stop()
            Execute = False

        Catch ex As Exception
            ' Any other failure, such as a malformed address, returns just the exception message.
            sError = ex.Message
            S.Stop()
            Execute = False
        End Try

    End Function

    ''' <summary>
    ''' Forwards to Execute. VB converts the String response and the Object payload to Execute's
    ''' parameter types and copies the response back on return.
    ''' </summary>
    Private Function ExecuteAPI(ByRef sResponse As String, ByRef sAuthToken As String, ByVal sAPIEndPoint As String, ByVal sMethod As String, ByVal bSendPayLoad As Boolean, ByVal PayLoad As Object, ByRef sError As String) As Boolean
        Return Execute(sResponse, sAuthToken, sAPIEndPoint, sMethod, bSendPayLoad, PayLoad, sError)
    End Function

    ''' <summary>
    ''' Replaces the module token on every call, even with empty text. It returns a string-table
    ''' message when the token is empty and empty text otherwise, and callers treat non-empty text
    ''' as failure.
    ''' </summary>
    Public Function PromptForSecret(ByVal frmSender As System.Windows.Forms.Form, ByVal pAuthToken As String, ByVal pSystem As String) As String
        gsAuthToken = pAuthToken
        If pSystem <> "" Then
            gsTokenSystem = pSystem
        End If
        PromptForSecret = ""
        If gsAuthToken = "" Then
            PromptForSecret = StringTable.StringTable.GetMessageText(184358)
        End If
    End Function

#End Region

#Region "Helper Functions"

    ''' <summary>
    ''' Runs a GET with no payload and deserialises the body as a list. On failure lEntries is left
    ''' untouched and sError holds the reason.
    ''' </summary>
    Public Function LoadRosterEntries(ByRef lEntries As List(Of RosterEntry), ByRef sError As String) As Boolean
        Dim sResponse As String = ""
        Dim sAuthToken As String = ""
        If ExecuteAPI(sResponse, sAuthToken, StringTable.StringTable.GetMessageText(243112), "GET", False, "", sError) = True Then
            lEntries = JSON_Deserialise(Of List(Of RosterEntry))(sResponse)
            LoadRosterEntries = True
        Else
            LoadRosterEntries = False
        End If
    End Function

    Public Function LoadStaffProfile(ByRef sAPIKey As String, ByRef sError As String, ByVal sFirstName As String, ByVal sLastName As String, ByVal sEmail As String, ByVal sPhone As String, ByVal sMobile As String) As Boolean
        Dim lEntries As New List(Of RosterEntry)

        If LoadRosterEntries(lEntries, sError) = False Then
            Return False
        End If

        Dim sServiceId As String = ""

        ' The first entry, in service order, with the matching status and role wins. Later matches
        ' are ignored.
        For iEntry As Integer = 0 To lEntries.Count - 1
            If lEntries(iEntry).Status = StringTable.StringTable.GetMessageText(243138) Then
                If lEntries(iEntry).Roles.Contains(StringTable.StringTable.GetMessageText(243154)) Then
                    sServiceId = CStr(lEntries(iEntry).Id)
                    Exit For
                End If
            End If
        Next

        ' When no entry qualifies, the method stops with an error and nothing is posted.
        If sServiceId = "" Then
            sError = StringTable.StringTable.GetMessageText(243192)
            Return False
        End If

        Dim Details As New ExportContext
        With Details
            .FirstName = sFirstName
            .LastName = sLastName
            .Email = sEmail
            ' Empty phone or mobile text becomes Nothing rather than an empty string in the
            ' payload.
            .Phone = If(sPhone = "", Nothing, sPhone)
            .Mobile = If(sMobile = "", Nothing, sMobile)
            .ServiceId = sServiceId
        End With

        Dim sPayLoad As String = JSON_Serialise(Details)
        Dim sAuthToken As String = ""
        Dim sResponse As String = ""

        ' On success, sAuthToken now holds the response header that is used as a location below.
        If ExecuteAPI(sResponse, sAuthToken, StringTable.StringTable.GetMessageText(243254), "POST", True, sPayLoad, sError) = False Then
            Return False
        End If

        ' Strips from the header the base address (after one string-table text is replaced by
        ' another), the version and a suffix. For example, a header of that prefix followed by
        ' "123" leaves sLocation as "123".
        Dim sLocation As String = sAuthToken.Replace(CronRosterURI.Replace(StringTable.StringTable.GetMessageText(243278), StringTable.StringTable.GetMessageText(243292)) & CronRosterCoreVSN2 & StringTable.StringTable.GetMessageText(243304), "")

        sResponse = ""
        ' The second POST sends the same payload to a path built around sLocation. It overwrites
        ' sAuthToken again.
        If ExecuteAPI(sResponse, sAuthToken, StringTable.StringTable.GetMessageText(243332) & sLocation & StringTable.StringTable.GetMessageText(243358), "POST", True, sPayLoad, sError) = False Then
            Return False
        End If

        ' Reads the created context back and replaces Details entirely with the service's copy.
        If TryLoadExportContext(Details, sError, sLocation) = False Then
            Return False
        End If

        ' When the property is absent, sAPIKey keeps the caller's value and the method still
        ' returns True.
        If Details.Properties.ContainsKey(StringTable.StringTable.GetMessageText(243396)) Then
            sAPIKey = Details.Properties(StringTable.StringTable.GetMessageText(243396))
        End If

        Return True
    End Function

    ''' <summary>
    ''' Appends the key to a string-table path and runs a GET. Details is replaced only on success
    ''' and left untouched on failure.
    ''' </summary>
    Public Function TryLoadExportContext(ByRef Details As ExportContext, ByRef sError As String, ByVal sAPIKey As String) As Boolean
        Dim sAPIDetails As String = ""
        Dim sAuthToken As String = ""
        If ExecuteAPI(sAPIDetails, sAuthToken, StringTable.StringTable.GetMessageText(243332) & sAPIKey, "GET", False, "", sError) = True Then
            Details = JSON_Deserialise(Of ExportContext)(sAPIDetails)
            TryLoadExportContext = True
        Else
            TryLoadExportContext = False
        End If
    End Function

    Public Function ExportStaffRoster(ByRef sAPIKey As String, ByRef sError As String, ByVal sFirstName As String, ByVal sLastName As String, ByVal sEmail As String, ByVal sPhone As String, ByVal sMobile As String) As Boolean
        ' The token comes from GarviDex.Flare.APIKey. Any message returned ends the export before
        ' the service is called.
        sError = PromptForSecret(Nothing, GarviDex.Flare.APIKey, "")
        If sError <> "" Then
            Return False
        End If

        ' LoadStaffProfile maps empty phone and mobile to Nothing again. VB compares Nothing as
        ' equal to empty text, so the result is the same.
        If LoadStaffProfile(sAPIKey, sError, sFirstName, sLastName, sEmail, If(sPhone = "", Nothing, sPhone), If(sMobile = "", Nothing, sMobile)) = False Then
            Return False
        End If

        Return True
    End Function

#End Region

#Region "BridaTo Cloud Helper Functions"

    ''' <summary>
    ''' Returns True only when every eligible staff member in the timesheet was matched to a roster
    ''' entry. Failures are shown to the user only when the roster itself cannot be loaded.
    ''' </summary>
    Public Function ImportTimesheet(ByVal frmSender As System.Windows.Forms.Form, ByVal sKey As String, ByVal oTimesheet As Timesheet, ByVal pAuthToken As String) As Boolean

        Dim shifts As New List(Of RosterEntry)

        ' The returned message is ignored, so an empty token still goes on to the request.
        PromptForSecret(frmSender, pAuthToken, "")

        Dim sError As String = ""

        If LoadRosterEntries(shifts, sError) Then

            Dim oStaffList As StaffList = Nothing
            Dim oStaffIDList As StaffList = Nothing
            Dim unmatched As New List(Of String)
            Dim sx As New List(Of String)

            Dim startdate As DateTime

            Dim dayIndex As Integer
            Dim shiftIndex As Integer
            Dim entryIndex As Integer

            Dim staffIndex As Integer
            Dim serviceIndex As Integer = 0

            Dim staffCode As String = ""

            ' Covers days 0 to 13 for a fortnightly roster and 0 to 6 otherwise. For example, a
            ' fortnight starting on the 1st ends on the 14th.
            For dayIndex = 0 To If(GarviDex.FortnightlyRoster, 13, 6)
                startdate = oTimesheet.StartDate
                Dim dayDate As DateTime = startdate.AddDays(dayIndex)

                For shiftIndex = 0 To oTimesheet.Days(dayDate).Shifts.Count - 1

                    staffCode = oTimesheet.Days(dayDate).Shifts(shiftIndex).StaffCode
                    If staffCode <> "" Then

                        ' sx ends up holding each distinct non-empty staff code that appears on
                        ' the timesheet.
                        If sx.Contains(staffCode) = False Then

                            sx.Add(staffCode)

                        End If

                    End If
                Next
            Next

            Dim changed As Boolean = False

            ' A failed staff read returns False without showing any message. The loop below walks
            ' oStaffIDList, but both lists are written back.
            If StaffUtilsv2_0.modAPIStaffv2_0.Read(frmSender, sKey, gbUsingSiteLevelDepartments, False, False, oStaffList, oStaffIDList, True, False, False, False) = True Then

                For staffIndex = 0 To oStaffIDList.Items.Count - 1

                    Dim oStaffListItem As StaffListItem = oStaffIDList.Items(staffIndex)

                    ' A staff member is matched only if all of these hold: rostered on the
                    ' timesheet, has info for this site, has no payroll code yet, and is either
                    ' payroll staff or still onboarding.
                    If sx.Contains(oStaffListItem.Code) Then

                        If oStaffListItem.SiteInfo.ContainsKey(sKey) Then

                            If oStaffListItem.ExternalPayrollCode = "" Then

                                If oStaffListItem.IsNonPayroll = False OrElse oStaffListItem.SiteInfo(sKey).Onboarding = OnboardingStatus.ONBOARDING Then

                                    ' The display name serves only as the entry in the unmatched
                                    ' list.
                                    Dim key As String = FullName(sKey, oStaffListItem, Not LocOpts.ShowSurnameLast, False, False, False, False, False, False, False)

                                    ' Use Flare ID to match the rostering records
                                    Dim flareID As String = CStr(oStaffListItem.SiteInfo(sKey).FlareId)

                                    ' Staff with no stored id are skipped silently and are not
                                    ' reported as unmatched.
                                    If flareID <> "" Then

                                        Dim found As Boolean = False

                                        For entryIndex = 0 To shifts.Count - 1
                                            ' CDbl throws for non-numeric text, and nothing in
                                            ' this method catches that. The first entry with the
                                            ' id ends the search, whatever its Staff value.
                                            If shifts(entryIndex).Id = CDbl(flareID) Then
                                                If shifts(entryIndex).Staff IsNot Nothing Then
                                                    oStaffListItem.ExternalPayrollCode = CStr(shifts(entryIndex).Staff.PayrollId)
                                                    ' Marking the member onboarded and payroll means
                                                    ' that member no longer passes the filter on a later
                                                    ' import.
                                                    oStaffListItem.SiteInfo(sKey).Onboarding = OnboardingStatus.ONBOARDED
                                                    oStaffListItem.IsNonPayroll = False
                                                    changed = True
                                                ElseIf unmatched.Contains(key) = False Then
                                                    unmatched.Add(key)
                                                End If
                                                found = True
                                                Exit For
                                            End If
                                        Next

                                        ' No roster entry carries this id, so the member is
                                        ' reported as unmatched.
                                        If found = False Then
                                            If unmatched.Contains(key) = False Then
                                                unmatched.Add(key)
                                            End If
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If

                Next

            Else
                Return False
            End If

            If changed Then
                ' Staff are written back once, and only when at least one member changed.
                WriteStaffAPI2_0(frmSender, sKey, False, oStaffList, oStaffIDList, True, False)
            End If

            If unmatched.Count > 0 Then
                ' The names are joined with a string-table separator. The method returns False
                ' even though the matched changes were already saved above.
                Dim list As String = unmatched(0)

                For serviceIndex = 1 To unmatched.Count - 1

                    list = list & StringTable.StringTable.GetMessageText(4824) & unmatched(serviceIndex)
                Next

                Return False
            End If

            Return True

        Else
            ' The load error text is appended to a string-table message and shown to the user.
            MessageDialogs.MessageBoxCompat.ShowMessage(frmSender, StringTable.StringTable.GetMessageText(243404) & sError, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

    End Function
#End Region

    ''' <summary>
    ''' Serialised as the POST payload in LoadStaffProfile and filled again from the GET in
    ''' TryLoadExportContext. Properties supplies the returned key.
    ''' </summary>
    Public Class ExportContext
        Public FirstName As String
        Public LastName As String
        Public Email As String
        Public Phone As String
        Public Mobile As String
        Public ServiceId As String
        ''' <summary>
        ''' Both members are created with the instance, so a newly built context never has them as
        ''' Nothing.
        ''' </summary>
        Public Options As New ConnectionOptions
        Public Properties As New SortedList(Of String, String)
    End Class

    Public Class ConnectionOptions
        Public Id As Integer = 0
        Public Name As String = Nothing
        Public Code As String = ""
        Public Enabled As Boolean = False
    End Class

    Public Class StaffDetails
        Public FirstName As String
        Public LastName As String
        Public Email As String
        Public Phone As String
        Public Mobile As String
        Public Position As String
        Public PayrollId As Integer
    End Class

    Public Class ShiftInfo
        Public Id As Integer
    End Class

    Public Class PayRate2
        Public Id As Integer
    End Class

    Public Class StaffProfile
        Public Code As String
        Public Name As String
        Public Description As String
        Public Shift As ShiftInfo
        Public Notes As String
        Public PayRate As PayRate2
    End Class

    ''' <summary>
    ''' One item of the list from LoadRosterEntries. Status, Roles and Id choose the service id,
    ''' while Id and Staff.PayrollId drive the timesheet import.
    ''' </summary>
    Public Class RosterEntry
        Public Name As String
        Public Staff As StaffDetails
        Public Email As String
        Public Roles As List(Of Object)
        Public Profile As StaffProfile
        Public Address As String
        Public Suburb As String
        Public State As String
        Public Postcode As String
        Public Created As DateTime
        Public Phone As String
        Public Mobile As String
        Public Notes As String
        Public Status As String
        Public Reference As String
        Public Id As Integer
        ''' <summary>
        ''' The person behind the entry, as the staff import reads it: status, payroll number and
        ''' names.
        ''' </summary>
        Public Person As PersonDetails
        Public DateOfBirth As String
    End Class

    ''' <summary>
    ''' Status is compared with the same active text as RosterEntry.Status.
    ''' </summary>
    Public Class PersonDetails
        Public Status As String
        Public EmployeeNumber As Integer
        Public Surname As String
        Public FirstName As String
    End Class

End Module
End Namespace
