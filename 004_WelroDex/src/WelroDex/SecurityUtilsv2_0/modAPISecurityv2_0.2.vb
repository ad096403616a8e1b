' Builds JSON request bodies from request details and sends them as gzip-compressed, signed HTTP
' POST-style requests through one shared routine. The three Send functions and FetchSiteDetails
' each join fixed text-table fragments with escaped values into a JSON string. They then pass it
' to CallApi or directly to GetAPIResponse, which writes the body, adds headers and a signature
' from BuildSignatureBase, and returns the reply through a ByRef string. Each Send function
' returns success without sending anything when modSession.DisableChangesToDataOnServer is set. On
' failure the reply or error text is stored in ClientAddress or Error of the returned object.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports ObsaTo
Imports WelroDex.Cloud.Session

Namespace WelroDex.SecurityUtilsv2_0
Partial Public Module modAPISecurityv2_0
    ''' <summary>
    ''' Returns a new ApiRequest rather than changing Details, so only IsSuccessful and, on failure,
    ''' ClientAddress are filled in.
    ''' </summary>
    Private Function SendUpdateRequest(AUpdate As _comodLockForm.delUpdatePercentage, Details As ApiRequest) As ApiRequest
        Dim RetVal As New ApiRequest

        ' With the session flag set, nothing is sent and the caller sees success, so code that
        ' follows behaves as if the server accepted the change.
        If (modSession.DisableChangesToDataOnServer) Then
            RetVal.IsSuccessful = True
            Return RetVal
        End If

        ' Each value goes through EscapeJSONStringValue, so quotes or backslashes in the key,
        ' secret or message stay inside their JSON string and cannot break the fixed fragments
        ' around them.
        Dim JSON As String = GetString(13152) & modJSONParser.EscapeJSONStringValue(Details.ApiKey) & StringTable.StringTable.GetMessageText(13232) & modJSONParser.EscapeJSONStringValue(Details.ApiSecret) & StringTable.StringTable.GetMessageText(14720) & modJSONParser.EscapeJSONStringValue(Details.ErrorMessage) & GetString(7542)
        Dim responseFromServer As String = ""

        ' DeviceId is passed as the routing server and StatusText as the passthrough address, and
        ' the endpoint is not treated as read-only.
        RetVal.IsSuccessful = CallApi(Details.DeviceId, Details.StatusText, False, StringTable.StringTable.GetMessageText(13436), JSON, responseFromServer)

        If (Not RetVal.IsSuccessful) Then
            ' The reply text, which may carry a status description prefix, is kept for the caller
            ' only when the call failed.
            RetVal.ClientAddress = responseFromServer
        End If

        Return RetVal
    End Function

    Private Function SendDetailedRequest(AUpdate As _comodLockForm.delUpdatePercentage, Details As ApiRequest) As ApiRequest
        Dim RetVal As New ApiRequest

        If (modSession.DisableChangesToDataOnServer) Then
            RetVal.IsSuccessful = True
            Return RetVal
        End If

        Dim KeyValue As String = Details.ApiKey
        Dim StatusValue As String = Details.StatusText
        Dim JSON As String = StringTable.StringTable.GetMessageText(14786) & modJSONParser.EscapeJSONStringValue(KeyValue) & GetString(13352)

        ' An empty StatusText leaves the field out entirely instead of sending an empty value.
        If (StatusValue <> "") Then
            JSON = JSON & StringTable.StringTable.GetMessageText(14890) & modJSONParser.EscapeJSONStringValue(StatusValue) & GetString(13352)
        End If

        JSON &= GetString(13428)

        Dim responseFromServer As String = ""

        ' The read-only flag makes GetAPIResponse add a URL suffix and an extra signed header
        ' name.
        RetVal.IsSuccessful = CallApi(Details.DeviceId, Details.StatusText, True, StringTable.StringTable.GetMessageText(13436), JSON, responseFromServer)

        If (RetVal.IsSuccessful) Then
            ' The code is the text between the first and second double quote, e.g. a reply
            ' "123456" splits into "", "123456", "" and index 1 gives 123456. The reply must
            ' contain a double quote for this index to exist.
            RetVal.MfaCode = responseFromServer.Split(New Char() {""""c})(1)
        Else
            RetVal.ClientAddress = responseFromServer
        End If

        Return RetVal
    End Function

    Private Function SendQueryRequest(AUpdate As _comodLockForm.delUpdatePercentage, Details As ApiRequest) As ApiRequest
        Dim RetVal As New ApiRequest

        If (modSession.DisableChangesToDataOnServer) Then
            RetVal.IsSuccessful = True
            Return RetVal
        End If

        Dim KeyValue As String = Details.ApiKey
        Dim SecretValue As String = Details.ApiSecret
        Dim CodeValue As String = Details.MfaCode
        ' The key, secret and code fields are appended in that order, each escaped, and the body
        ' is closed by the fragment added last.
        Dim JSON As String = GetString(14970) & modJSONParser.EscapeJSONStringValue(KeyValue) & StringTable.StringTable.GetMessageText(13352)

        JSON = JSON & GetString(15058) & modJSONParser.EscapeJSONStringValue(SecretValue) & StringTable.StringTable.GetMessageText(13352)
        JSON = JSON & StringTable.StringTable.GetMessageText(15120) & modJSONParser.EscapeJSONStringValue(CodeValue) & GetString(13352)
        JSON &= GetString(13428)

        Dim responseFromServer As String = ""

        RetVal.IsSuccessful = CallApi(Details.DeviceId, Details.StatusText, False, StringTable.StringTable.GetMessageText(13436), JSON, responseFromServer)

        If (Not RetVal.IsSuccessful) Then
            RetVal.ClientAddress = responseFromServer
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Uses the application credentials from _comodFiles instead of the fixed pair in CallApi.
    ''' Unlike the Send functions, it does not check the session flag.
    ''' </summary>
    Private Function FetchSiteDetails(AUpdate As _comodLockForm.delUpdatePercentage, Details As PureAPIDetails) As PureAPIDetails
        Dim RetVal As New PureAPIDetails
        Dim responseFromServer As String = ""
        Dim JSON As String = ""

        JSON = GetString(15164) & modJSONParser.EscapeJSONStringValue(Details.SiteName) & GetString(7542)

        Dim NewDetails As PureAPIDetails

        RetVal.RetVal = GetAPIResponse(Details.RoutingServer, Details.PassthroughIPFromWebServer, True, StringTable.StringTable.GetMessageText(15238), _comodFiles.AppCredentials.APIKey, _comodFiles.AppCredentials.APISecret, JSON, responseFromServer)

        If (RetVal.RetVal) Then
            ' Only Items is copied from the deserialised reply. The other fields of the returned
            ' object keep their defaults.
            NewDetails = Core.JSONDeserialise(Of PureAPIDetails)(responseFromServer)
            RetVal.Items = NewDetails.Items
        Else
            RetVal.[Error] = responseFromServer
        End If

        Return RetVal

    End Function

    Private Function CallApi(RoutingServer As String, PassthroughIPFromWebServer As String, ReadOnlyEndpoint As Boolean, Endpoint As String, JSONQuery As String, ByRef outResponse As String) As Boolean

        Return GetAPIResponse(RoutingServer, PassthroughIPFromWebServer, ReadOnlyEndpoint, Endpoint, StringTable.StringTable.GetMessageText(15254), GetString(15338), JSONQuery, outResponse)

    End Function

    ''' <summary>
    ''' Returns True only when GetResponse succeeds and the status description matches the expected
    ''' text. outResponse carries the body, an exception message, or the description followed by the
    ''' body.
    ''' </summary>
    Public Function GetAPIResponse(
                                  RoutingServer As String,
                                  PassthroughIPFromWebServer As String,
                                  ReadOnlyEndpoint As Boolean,
                                  Endpoint As String,
                                  APIKey As String,
                                  APISecret As String,
                                  JSONQuery As String,
                                  ByRef outResponse As String
                                  ) As Boolean

        Dim RetVal As Boolean = False
        Dim SiteBaseURL As String = StringTable.StringTable.GetMessageText(15502)

        ' A non-empty routing server replaces the default base URL with one built around that
        ' server name.
        If (RoutingServer <> "") Then
            SiteBaseURL = GetString(15580) & RoutingServer & GetString(15600)
        End If

        ' The same endpoint path and read-only suffix are rebuilt for the signature below, so both
        ' places must change together.
        Dim myHttpWebRequest As HttpWebRequest = CType(WebRequest.Create(SiteBaseURL & Endpoint & If(ReadOnlyEndpoint, GetString(15614), "")), HttpWebRequest)

        Dim Headers As New List(Of String)

        Headers.Add(StringTable.StringTable.GetMessageText(15640) & APIKey)
        Headers.Add(GetString(15662))

        myHttpWebRequest.Accept = GetString(15708)

        ' The time is read once and converted to UTC, so the date header and the signed headers
        ' describe the same instant.
        Dim SignedDateTime As DateTime = Now()

        Dim SignedDateString As String = Format(SignedDateTime.ToUniversalTime, GetString(15720)) & StringTable.StringTable.GetMessageText(15774)

        Headers.Add(GetString(15786) & SignedDateString)

        myHttpWebRequest.AutomaticDecompression = DecompressionMethods.GZip

        If (PassthroughIPFromWebServer <> "") Then
            Headers.Add(GetString(15814) & PassthroughIPFromWebServer)
        End If

        Dim y As Integer = 0

        ' The headers gathered so far are applied to the request here. Entries added to the list
        ' later only feed the signature input.
        For y = 0 To Headers.Count - 1
            myHttpWebRequest.Headers.Add(Headers.Item(y))
        Next

        myHttpWebRequest.KeepAlive = False

        Headers.Add(GetString(15856))

        myHttpWebRequest.Method = GetString(15884)

        Try
            Dim JSONBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(JSONQuery)

            ' Disposing the GZipStream writes the compressed data into the request stream. Failing
            ' to open that stream returns False with the exception message.
            Using GzStream As New GZipStream(myHttpWebRequest.GetRequestStream, CompressionMode.Compress)
                GzStream.Write(JSONBytes, 0, JSONBytes.Length)
            End Using
        Catch ex As Exception
            outResponse = ex.Message
            Return False
        End Try

        Headers.Add(GetString(15896))

        myHttpWebRequest.ContentType = GetString(15960)

        Headers.Add(StringTable.StringTable.GetMessageText(15996) & myHttpWebRequest.ContentLength)

        Dim UseHeaders As New List(Of String)

        ' Read-only calls add one header name to the set the signature covers.
        If (ReadOnlyEndpoint) Then
            UseHeaders.Add(GetString(16032))
        End If

        Dim Query = BuildSignatureBase(APIKey, APISecret, Headers, UseHeaders, GetString(15600) & Endpoint & If(ReadOnlyEndpoint, GetString(15614), ""))

        'Write authorization header
        myHttpWebRequest.Headers.Add(StringTable.StringTable.GetMessageText(16056), Query)

        Dim responseFromServer As WebResponse = Nothing

        ' A WebException for an HTTP error status can still carry a Response, whose body is read
        ' below. The exception message is used only when there is no response. Other exceptions
        ' leave outResponse as it was and RetVal False.
        Try
            responseFromServer = myHttpWebRequest.GetResponse
            RetVal = True
        Catch ex As WebException
            responseFromServer = ex.Response

            If (responseFromServer Is Nothing) Then
                outResponse = ex.Message
            End If
        Catch ex As Exception
        End Try

        Dim HTTPRetVal As String = ""

        If (Not responseFromServer Is Nothing) Then

            HTTPRetVal = CType(responseFromServer, HttpWebResponse).StatusDescription

            ' The expected description clears HTTPRetVal so no prefix is added. Any other
            ' description forces False, even after GetResponse succeeded.
            If (HTTPRetVal = StringTable.StringTable.GetMessageText(16086)) Then
                HTTPRetVal = ""
            Else
                RetVal = False
            End If

            Try

                ' The body is read fully as text. A read error replaces it with the exception
                ' message, and Close runs regardless, with its own errors ignored.
                Using EndpointResponseStream As Stream = responseFromServer.GetResponseStream

                    Using EndpointResponseReader As StreamReader = New StreamReader(EndpointResponseStream)
                        outResponse = EndpointResponseReader.ReadToEnd
                    End Using

                End Using

            Catch ex As Exception
                outResponse = ex.Message
            Finally
                Try
                    responseFromServer.Close()
                Catch ex As Exception

                End Try

            End Try

        End If

        ' A non-matching description is placed before the body, e.g. description D and body B give
        ' D, a separator text, then B.
        If (HTTPRetVal <> "") Then
            outResponse = HTTPRetVal & StringTable.StringTable.GetMessageText(4824) & outResponse
        End If

        Return RetVal

    End Function
End Module
End Namespace
