' Sends requests to the routing server and returns the reply text or bytes, a success flag and the
' response headers through ByRef arguments. Each request builds an escaped query string, a UTC
' date header, a gzip JSON body for POST, and an Authorization value: either a signature over the
' header list from GetAuthHeader, or, when fetching a refresh token, an AES-encrypted password.
' GetResponse and GetResponseToRawData wrap their _Internal workers and retry once when the reply
' equals EXPIRED_TOKEN_TEXT and GetToken(False) succeeds. Calls share mtLastAccess for rate
' limiting, the token fields and the debug log.
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.IO.Compression

Partial Public Class Core
    ' Repeats EXPIRED_TOKEN_TEXT, BUFFER_BYTES in Core.vb (lines 9-17).
#If False Then
    Private Const EXPIRED_TOKEN_TEXT As String = "Forbidden" & vbNewLine & "Token is invalid or expired"
    Private Const BUFFER_BYTES As Integer = 1024 * 256
#End If

    ''' <summary>
    ''' Compresses a request body into memory, so its length is known before the headers are signed.
    ''' </summary>
    Private Shared Function GzipBytes(Data() As Byte) As Byte()
        ' Example: 1,000 bytes of JSON go in and the gzip header, deflate data and trailer come
        ' out as one array.
        Using oMemStream As New MemoryStream()
            Using oCompStream As New GZipStream(oMemStream, CompressionMode.Compress)
                oCompStream.Write(Data, 0, Data.Length)
            End Using
            ' ToArray is read only after the inner Using has disposed the GZipStream, because
            ' disposal writes the final block and trailer; reading earlier would return a
            ' truncated stream.
            Return oMemStream.ToArray
        End Using
    End Function

    ''' <summary>
    ''' Writes a request body once the headers are set; a failure is passed back in outResponse.
    ''' </summary>
    Private Shared Function WriteRequestBody(oHttpRequest As WebRequest, Body() As Byte, ByRef outResponse As String) As Boolean
        Try
            ' GetRequestStream commits the request headers, so callers must finish every header,
            ' including Authorization, before calling this.
            Using oReqStream As Stream = oHttpRequest.GetRequestStream()
                oReqStream.Write(Body, 0, Body.Length)
            End Using
            Return True
        Catch ex As Exception
            ' The method swallows the exception, and the caller returns False at once, so no
            ' response is read and no DOWN debug entry is logged.
            outResponse = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Plain-HTTP, API-key-only request path with no token handling or rate limiting, and no
    ''' response headers or binary output. Success needs both no exception from GetResponse and a
    ''' status description of exactly "OK".
    ''' </summary>
    Private Function GetHTTPResponse(ByVal RequestType As RequestType,
                                     ByVal EndPoint As String,
                                     ByVal Client As String,
                                     ByVal Query As Query,
                                     ByRef outResponse As String) As Boolean
        ' Timing for the DOWN debug entry starts here, so it covers building, sending and reading.
        Dim tStartProcessing As Date = Now
        Dim bSuccessFlag As Boolean = False

        ' Example: Client "c1" and a GET parameter x=1 give "client=c1&x=1". An empty Client gives
        ' no leading "client=" and no stray "&".
        Dim sURLParameters As String = If(Client = "", "", "client=" & Uri.EscapeDataString(Client))
        If RequestType <> Core.RequestType.POST Then
            For Each qp In Query.Parameters
                sURLParameters &= If(sURLParameters = "", "", "&") & Uri.EscapeDataString(qp.Name) & "=" & Uri.EscapeDataString(qp.Value)
            Next
        End If

        ' EscapeDataString also escapes "/", so an EndPoint containing a slash becomes one
        ' %2F-encoded path segment rather than nested segments.
        Dim sEndPoint As String = Uri.EscapeDataString(EndPoint) & If(sURLParameters = "", "", "?" & sURLParameters)

        Dim qs As New QueryString(sURLParameters)

        ' The same query string is parsed into qs so GetAuthHeader can sign exactly what is sent
        ' in the URL.
        Dim oHttpRequest As HttpWebRequest = CType(WebRequest.Create("http://" & ROUTING_SERVER & "/" & API_VERSION & "/" & sEndPoint), HttpWebRequest)
        Dim oProxy As IWebProxy = WebRequest.DefaultWebProxy
        oProxy.Credentials = CredentialCache.DefaultCredentials
        oHttpRequest.Proxy = oProxy
        oHttpRequest.UseDefaultCredentials = True
        oHttpRequest.KeepAlive = False

        ' The comparison ignores case. Only this endpoint gets 600000 ms (ten minutes) for both
        ' the whole request and each read or write.
        If EndPoint.ToUpper = "SERVERSTAFF" Then
            oHttpRequest.Timeout = 600000
            oHttpRequest.ReadWriteTimeout = 600000
        End If

        oHttpRequest.Method = RequestType.ToString

        Dim lRequestHeaders As New List(Of String)

        lRequestHeaders.Add("API_KEY: " & msAPIKey)

        ' The date uses invariant culture and UTC, so day and month names are English and the
        ' value does not depend on the machine's locale or time zone.
        Dim sDateString As String = Now.ToUniversalTime.ToString("ddd, dd MMM yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & " GMT"
        lRequestHeaders.Add("x-api-date: " & sDateString)

        ' The Query is serialised for every method. For non-POST calls the text is used only by
        ' the debug log, and its parameters travel in the URL instead.
        Dim sPostXML As String = JSONSerialise(Query)
        Dim btCompressed() As Byte = Nothing
        If RequestType = Core.RequestType.POST Then
            btCompressed = GzipBytes(System.Text.Encoding.UTF8.GetBytes(sPostXML))
            lRequestHeaders.Add("Content-Encoding: gzip")
            lRequestHeaders.Add("Content-Type: application/json")
            oHttpRequest.ContentType = "application/json"
            ' ContentLength is the compressed size, which is why GzipBytes compresses into memory
            ' before anything is sent.
            oHttpRequest.ContentLength = btCompressed.Length
            lRequestHeaders.Add("Content-Length: " & oHttpRequest.ContentLength)
        End If

        If msPassthroughIPFromWebServer <> "" Then
            lRequestHeaders.Add("x-api-ip-passthru: " & msPassthroughIPFromWebServer)
        End If

        ' The UP debug entry logs the uncompressed JSON, not the gzip bytes actually sent.
        If mbDebugging Then AddDebugItem(ROUTING_SERVER, "UP", EndPoint, sPostXML, 0, 0, 0, 0)
        For ixHeader As Integer = 0 To lRequestHeaders.Count - 1
            ' HttpWebRequest refuses Content-Type and Content-Length in its Headers collection, so
            ' those are set through properties and stay in the list only for signing.
            If Not lRequestHeaders(ixHeader).ToUpper.StartsWith("CONTENT-TYPE: ") AndAlso
                        Not lRequestHeaders(ixHeader).ToUpper.StartsWith("CONTENT-LENGTH: ") Then     'STOPS MAXIUM LENGTH OF HEADER ALLOWED
                oHttpRequest.Headers.Add(lRequestHeaders(ixHeader))
            End If
        Next
        ' This is added after the copy loop, so it reaches the signature list but not the request
        ' headers.
        lRequestHeaders.Add("Accept: gzip")

        Dim sResponseStatus As String = ""
        ' The signature list carries every header built so far, including Content-Type,
        ' Content-Length and "Accept: gzip", so any header change here alters what gets signed.
        oHttpRequest.Headers.Add("Authorization", GetAuthHeader(RequestType,
                                                                msAPIKey,
                                                                msAPISecret,
                                                                lRequestHeaders,
                                                                "/" & API_VERSION & "/" & sEndPoint,
                                                                qs,
                                                                sResponseStatus))

        ' The body is written only after Authorization is set. A failed write returns False with
        ' the exception text in outResponse.
        If btCompressed IsNot Nothing AndAlso Not WriteRequestBody(oHttpRequest, btCompressed, outResponse) Then Return False

        Dim oHTTPResponse As WebResponse = Nothing
        ' An HTTP error status raises WebException but still carries the server's response, which
        ' is then read like a normal reply. Any other exception is discarded, leaving
        ' oHTTPResponse Nothing and outResponse unchanged.
        Try
            oHTTPResponse = oHttpRequest.GetResponse
            bSuccessFlag = True
        Catch webex As WebException
            oHTTPResponse = webex.Response
            If oHTTPResponse Is Nothing Then outResponse = webex.Message
        Catch ex As Exception
        End Try
        mtLastAccess = Now
        Dim sStatusDescription As String = ""
        ' A status description other than "OK" clears the success flag even when GetResponse did
        ' not throw.
        If Not oHTTPResponse Is Nothing Then
            sStatusDescription = CType(oHTTPResponse, HttpWebResponse).StatusDescription
            If sStatusDescription = "OK" Then
                sStatusDescription = ""
            Else
                bSuccessFlag = False
            End If

            Try
                Using responseStream As Stream = oHTTPResponse.GetResponseStream()
                    Using reader As New StreamReader(responseStream)
                        outResponse = reader.ReadToEnd()
                    End Using
                End Using
            Catch ex As Exception
                outResponse = ex.Message
            Finally
                Try
                    oHTTPResponse.Close()
                Catch
                End Try
            End Try
        End If

        ' Example: a reply with description "Forbidden" and body "Token is invalid or expired"
        ' becomes those two lines joined by vbNewLine, the form the wrappers compare with
        ' EXPIRED_TOKEN_TEXT.
        If sStatusDescription <> "" Then
            outResponse = sStatusDescription & vbNewLine & outResponse
        End If

        Dim lSQL_Ms As Long = 0
        Dim lAPI_Ms As Long = 0
        Dim lResponse_Ms As Long = 0
        ' The server timing headers go only into the debug log. A missing header leaves 0.
        If Not oHTTPResponse Is Nothing Then
            Dim sValues As String() = oHTTPResponse.Headers.GetValues("SQL_Ms")
            If Not sValues Is Nothing AndAlso sValues.Length > 0 Then
                Try
                    ' The string is converted implicitly to Long. A non-numeric value throws
                    ' inside the Try and the figure stays 0.
                    lSQL_Ms = sValues(0)
                Catch
                End Try
            End If
            sValues = oHTTPResponse.Headers.GetValues("API_Ms")
            If Not sValues Is Nothing AndAlso sValues.Length > 0 Then
                Try
                    lAPI_Ms = sValues(0)
                Catch
                End Try
            End If
            sValues = oHTTPResponse.Headers.GetValues("Response_Ms")
            If Not sValues Is Nothing AndAlso sValues.Length > 0 Then
                Try
                    lResponse_Ms = sValues(0)
                Catch
                End Try
            End If
        End If

        If mbDebugging Then AddDebugItem(ROUTING_SERVER, "DOWN", EndPoint, outResponse, lSQL_Ms, lAPI_Ms, lResponse_Ms, (Now - tStartProcessing).TotalMilliseconds)

        Return bSuccessFlag
    End Function

    ''' <summary>
    ''' Only ordinary calls are retried, never token fetches, so a failed refresh cannot recurse. At
    ''' most one retry happens.
    ''' </summary>
    Private Function GetResponse(ByVal GettingRefreshToken As Boolean,
                                 ByVal GettingSessionToken As Boolean,
                                 ByVal RequestType As RequestType,
                                 ByVal EndPoint As String,
                                 ByVal Client As String,
                                 ByVal Query As Query,
                                 ByRef outResponse As String,
                                 ByRef outResponseHeaders As List(Of String),
                                 ByVal ExpectBinaryResponse As Boolean,
                                 ByRef outResponseBytes() As Byte) As Boolean

        Dim bSuccessFlag As Boolean = GetResponse_Internal(GettingRefreshToken, GettingSessionToken, RequestType, EndPoint, Client, Query, outResponse, outResponseHeaders, ExpectBinaryResponse, outResponseBytes)

        ' The check needs an exact match of the whole reply, so any extra text in the body stops
        ' the retry.
        If Not GettingRefreshToken AndAlso
                        Not GettingSessionToken AndAlso
                        mbUseTokens AndAlso
                        outResponse = EXPIRED_TOKEN_TEXT Then
            ' If GetToken fails, outResponse holds its message and the first attempt's flag,
            ' normally False, is returned.
            If GetToken(False, outResponse) Then
                bSuccessFlag = GetResponse_Internal(False, False, RequestType, EndPoint, Client, Query, outResponse, outResponseHeaders, ExpectBinaryResponse, outResponseBytes)
            End If
        End If

        Return bSuccessFlag

    End Function

    ''' <summary>
    ''' Token mode first makes sure valid tokens exist and then waits for the rate limit. It uses
    ''' HTTPS, disables keep-alive, and asks for automatic gzip decompression. Response headers are
    ''' copied to outResponseHeaders.
    ''' </summary>
    Private Function GetResponse_Internal(ByVal GettingRefreshToken As Boolean,
                                 ByVal GettingSessionToken As Boolean,
                                 ByVal RequestType As RequestType,
                                 ByVal EndPoint As String,
                                 ByVal Client As String,
                                 ByVal Query As Query,
                                 ByRef outResponse As String,
                                 ByRef outResponseHeaders As List(Of String),
                                 ByVal ExpectBinaryResponse As Boolean,
                                 ByRef outResponseBytes() As Byte) As Boolean

        If mbUseTokens Then
            ' With no refresh token, a full login via GetToken(True) runs first, unless this call
            ' is that login itself.
            If msRefreshToken = "" AndAlso Not GettingRefreshToken Then
                If msEmail = "" OrElse msPassword.Length = 0 Then
                    outResponse = "Email and/or Password cannot be blank"
                    ' Return Nothing in a Boolean function yields False.
                    Return Nothing
                End If

                If Not GetToken(True, outResponse) Then Return Nothing

            Else
                ' Example: a session token expiring 90 seconds from now is earlier than now plus
                ' two minutes, so it is renewed before the call rather than failing mid-request.
                If mtTokenExpiresAt < Now.AddMinutes(2) AndAlso Not GettingRefreshToken AndAlso Not GettingSessionToken Then
                    If Not GetToken(False, outResponse) Then Return Nothing
                End If
            End If
        Else
            If msAPIKey = "" OrElse msAPISecret = "" Then
                outResponse = "API Key and/or Secret cannot be blank"
                Return False
            End If
        End If

        'API rate limiting
        If miMillisecsBetweenQueries > 0 Then
            ' This is a busy wait on mtLastAccess, which is stamped after each response, so
            ' consecutive calls are spaced by at least miMillisecsBetweenQueries measured from the
            ' previous reply.
            Do
            Loop Until ((Now - mtLastAccess).TotalMilliseconds >= miMillisecsBetweenQueries)
        End If

        Dim bSuccessFlag As Boolean = False

        Dim sURLParameters As String = If(Client = "", "", "client=" & Uri.EscapeDataString(Client))
        If RequestType <> Core.RequestType.POST Then
            For Each qp In Query.Parameters
                sURLParameters &= If(sURLParameters = "", "", "&") & Uri.EscapeDataString(qp.Name) & "=" & Uri.EscapeDataString(qp.Value)
            Next
        End If

        Dim sEndPoint As String = Uri.EscapeDataString(EndPoint) & If(sURLParameters = "", "", "?" & sURLParameters)

        Dim qs As New QueryString(sURLParameters)

        ' Token requests omit the API_VERSION segment, so token endpoints sit directly under the
        ' server root.
        Dim oHttpRequest As HttpWebRequest = CType(WebRequest.Create("https://" & ROUTING_SERVER & If(GettingRefreshToken OrElse GettingSessionToken, "", "/" & API_VERSION) & "/" & sEndPoint), HttpWebRequest)
        Dim oProxy As IWebProxy = WebRequest.DefaultWebProxy
        oProxy.Credentials = CredentialCache.DefaultCredentials
        oHttpRequest.Proxy = oProxy
        oHttpRequest.UseDefaultCredentials = True
        oHttpRequest.KeepAlive = False

        If EndPoint.ToUpper = "SERVERSTAFF" Then
            oHttpRequest.Timeout = 600000
            oHttpRequest.ReadWriteTimeout = 600000
        End If

        oHttpRequest.Method = RequestType.ToString

        Dim lRequestHeaders As New List(Of String)

        ' The refresh-token request sends no Token header, because its credentials travel in
        ' Authorization. The session-token request sends the refresh token, and ordinary calls
        ' send the session token.
        If mbUseTokens Then
            If Not GettingRefreshToken Then
                If GettingSessionToken Then
                    lRequestHeaders.Add("Token: " & msRefreshToken)
                Else
                    lRequestHeaders.Add("Token: " & msSessionToken)
                End If
            End If
            If msMFAToken <> "" Then lRequestHeaders.Add("MFA: " & msMFAToken)
        Else
            lRequestHeaders.Add("API_KEY: " & msAPIKey)
        End If

        ' Accept is a restricted header, so it is set through the property, while Accept-Encoding
        ' can go through the list.
        lRequestHeaders.Add("Accept-Encoding: gzip")
        oHttpRequest.Accept = "gzip"

        Dim sDateString As String = Now.ToUniversalTime.ToString("ddd, dd MMM yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & " GMT"
        lRequestHeaders.Add("x-api-date: " & sDateString)

        ' These reroute headers are added directly to the request and never enter lRequestHeaders,
        ' so they are not part of the signed list. Other user types send none.
        Select Case mUserType
            Case UserType.DEMO_CLIENT
                oHttpRequest.Headers.Add("REROUTE-DATABASE: DEMO_CLIENT")
            Case UserType.DEMO_BRIDATO
                oHttpRequest.Headers.Add("REROUTE-DATABASE: DEMO_BRIDATO")
            Case UserType.TESTING
                oHttpRequest.Headers.Add("REROUTE-DATABASE: TESTING")
        End Select

        ' With automatic decompression set, both the text and the binary reads below receive
        ' already-decompressed bytes.
        oHttpRequest.AutomaticDecompression = DecompressionMethods.GZip
        outResponse = ""

        Dim sPostXML As String = JSONSerialise(Query)
        Dim btCompressed() As Byte = Nothing
        If RequestType = Core.RequestType.POST Then
            btCompressed = GzipBytes(System.Text.Encoding.UTF8.GetBytes(sPostXML))
            lRequestHeaders.Add("Content-Encoding: gzip")
            lRequestHeaders.Add("Content-Type: application/json")
            oHttpRequest.ContentType = "application/json"
            oHttpRequest.ContentLength = btCompressed.Length
            lRequestHeaders.Add("Content-Length: " & oHttpRequest.ContentLength)
        End If

        If msPassthroughIPFromWebServer <> "" Then
            lRequestHeaders.Add("x-api-ip-passthru: " & msPassthroughIPFromWebServer)
        End If

        If mbDebugging Then AddDebugItem(ROUTING_SERVER, "UP", EndPoint, sPostXML, 0, 0, 0, 0)
        For ixHeader As Integer = 0 To lRequestHeaders.Count - 1
            If Not lRequestHeaders(ixHeader).ToUpper.StartsWith("CONTENT-TYPE: ") AndAlso
                        Not lRequestHeaders(ixHeader).ToUpper.StartsWith("CONTENT-LENGTH: ") Then     'STOPS MAXIUM LENGTH OF HEADER ALLOWED
                oHttpRequest.Headers.Add(lRequestHeaders(ixHeader))
            End If
        Next
        lRequestHeaders.Add("Accept: gzip")

        ' In token mode, only the refresh-token request carries Authorization. Session and
        ' ordinary calls rely on the Token header alone.
        If mbUseTokens Then
            If GettingRefreshToken Then
                oHttpRequest.Headers.Add("Authorization", GetEncryptedPassword)
            End If
        Else
            oHttpRequest.Headers.Add("Authorization", GetAuthHeader(RequestType,
                                                                msAPIKey,
                                                                msAPISecret,
                                                                lRequestHeaders,
                                                                "/" & API_VERSION & "/" & sEndPoint,
                                                                qs,
                                                                ""))
        End If

        ' Request headers cannot change after the body stream is opened, which is why this write
        ' comes after every header is added.
        If btCompressed IsNot Nothing AndAlso Not WriteRequestBody(oHttpRequest, btCompressed, outResponse) Then Return False

        Dim tStartDownload As Date = Now
        Dim oHTTPResponse As WebResponse = Nothing
        Try
            oHTTPResponse = oHttpRequest.GetResponse
            bSuccessFlag = True
        Catch webex As WebException
            oHTTPResponse = webex.Response
            If oHTTPResponse Is Nothing Then outResponse = webex.Message
        Catch ex As Exception
        End Try
        mtLastAccess = Now
        Dim sStatusDescription As String = ""
        If Not oHTTPResponse Is Nothing Then

            ' A new list replaces the caller's list only when a response exists. Otherwise
            ' outResponseHeaders is left as passed in.
            outResponseHeaders = New List(Of String)
            For ix As Integer = 0 To oHTTPResponse.Headers.Count - 1
                outResponseHeaders.Add(oHTTPResponse.Headers.Keys(ix) & ": " & oHTTPResponse.Headers(ix))
            Next

            sStatusDescription = CType(oHTTPResponse, HttpWebResponse).StatusDescription
            If sStatusDescription = "OK" Then
                sStatusDescription = ""
            Else
                bSuccessFlag = False
            End If

            ' Binary reading happens only on success. Error replies are always read as text, so
            ' their message reaches outResponse.
            If ExpectBinaryResponse AndAlso bSuccessFlag Then
                Try
                    Dim buffer() As Byte = New Byte(BUFFER_BYTES - 1) {}
                    outResponseBytes = Nothing
                    Using responseStream As Stream = oHTTPResponse.GetResponseStream()
                        Dim iBytesRead As Integer = 0
                        Do
                            ' Example: a 300,000-byte body read as 262,144 and then 37,856 bytes
                            ' grows the array to 262,144 and then 300,000. The final zero-byte
                            ' read resizes to the same length and copies nothing, which ends the
                            ' loop.
                            iBytesRead = responseStream.Read(buffer, 0, buffer.Length)
                            If outResponseBytes Is Nothing Then
                                ReDim outResponseBytes(iBytesRead - 1)
                            Else
                                ReDim Preserve outResponseBytes(outResponseBytes.Length + iBytesRead - 1)
                            End If
                            ' New bytes are copied into the tail of the array that was just grown,
                            ' which is why the offset is the new length minus the bytes read.
                            Array.Copy(buffer, 0, outResponseBytes, outResponseBytes.Length - iBytesRead, iBytesRead)
                        Loop While iBytesRead <> 0
                    End Using
                Catch ex As Exception
                    outResponse = ex.Message
                Finally
                    Try
                        oHTTPResponse.Close()
                    Catch
                    End Try
                End Try
            Else
                ' StreamReader picks the text encoding from a byte-order mark and otherwise
                ' assumes UTF-8.
                Try
                    Using responseStream As Stream = oHTTPResponse.GetResponseStream()
                        Using reader As New StreamReader(responseStream)
                            outResponse = reader.ReadToEnd()
                        End Using
                    End Using
                Catch ex As Exception
                    outResponse = ex.Message
                Finally
                    Try
                        oHTTPResponse.Close()
                    Catch
                    End Try
                End Try
            End If
        End If

        ' This prefix produces the exact text that GetResponse compares with EXPIRED_TOKEN_TEXT.
        If sStatusDescription <> "" Then
            outResponse = sStatusDescription & vbNewLine & outResponse
        End If

        Dim lSQL_Ms As Long = 0
        Dim lAPI_Ms As Long = 0
        Dim lResponse_Ms As Long = 0
        If Not oHTTPResponse Is Nothing Then
            Dim sValues As String() = oHTTPResponse.Headers.GetValues("SQL_Ms")
            If Not sValues Is Nothing AndAlso sValues.Length > 0 Then
                Try
                    lSQL_Ms = sValues(0)
                Catch
                End Try
            End If
            sValues = oHTTPResponse.Headers.GetValues("API_Ms")
            If Not sValues Is Nothing AndAlso sValues.Length > 0 Then
                Try
                    lAPI_Ms = sValues(0)
                Catch
                End Try
            End If
            sValues = oHTTPResponse.Headers.GetValues("Response_Ms")
            If Not sValues Is Nothing AndAlso sValues.Length > 0 Then
                Try
                    lResponse_Ms = sValues(0)
                Catch
                End Try
            End If
        End If

        ' Unlike GetHTTPResponse, the elapsed time here starts after the request body is sent, so
        ' it measures only waiting for and reading the reply.
        If mbDebugging Then AddDebugItem(ROUTING_SERVER, "DOWN", EndPoint, outResponse, lSQL_Ms, lAPI_Ms, lResponse_Ms, (Now - tStartDownload).TotalMilliseconds)
        Return bSuccessFlag
    End Function

    ''' <summary>
    ''' Produces the Authorization value for the refresh-token request: msPassword AES-encrypted
    ''' under a key and IV derived only from msEmail, so a given email and password always yield the
    ''' same string.
    ''' </summary>
    Private Function GetEncryptedPassword() As String
        Dim salt() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0} 'Has to be 24 Bytes
        Dim AESKey As Byte()
        Dim blkBit As Byte()
        ' PBKDF2 (Rfc2898DeriveBytes, HMAC-SHA1 by default) runs 2400 iterations. Successive
        ' GetBytes calls continue one output stream, so the 32-byte AES-256 key and the 16-byte IV
        ' are different bytes.
        Using pvtKey As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(msEmail, salt, 2400)
            AESKey = pvtKey.GetBytes(32)
            blkBit = pvtKey.GetBytes(16)
        End Using

        ' RijndaelManaged defaults to a 128-bit block, CBC mode and PKCS7 padding, which the
        ' server must mirror to decrypt.
        Using rm As New RijndaelManaged()
            Dim encypterMethod As ICryptoTransform = rm.CreateEncryptor(AESKey, blkBit)

            Using msEncrypt As New MemoryStream()
                Using csEncrypt As New CryptoStream(msEncrypt, encypterMethod, CryptoStreamMode.Write)
                    Using swEncrypt As New StreamWriter(csEncrypt)
                        ' NetworkCredential converts the stored password into a plain string.
                        ' StreamWriter encodes it as UTF-8 without a byte-order mark.
                        swEncrypt.Write((New NetworkCredential("", msPassword)).Password)
                    End Using
                    ' The writer's disposal has already flushed the CryptoStream's final padded
                    ' block. Example: a 10-character ASCII password pads to 16 bytes and encodes
                    ' as 24 Base64 characters.
                    Return Convert.ToBase64String(msEncrypt.ToArray)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Sends a raw byte payload through GetResponseToRawData_Internal and retries once after a
    ''' successful GetToken(False) if the reply equals EXPIRED_TOKEN_TEXT.
    ''' </summary>
    Private Function GetResponseToRawData(ByVal EndPoint As String,
                                          ByVal Client As String,
                                          ByVal RawData() As Byte,
                                          ByVal CompressRawData As Boolean,
                                          ByVal ExtraHeaders As List(Of String),
                                          ByRef outResponse As String,
                                          ByRef outResponseHeaders As List(Of String)) As Boolean

        Dim bSuccessFlag As Boolean = GetResponseToRawData_Internal(EndPoint, Client, RawData, CompressRawData, ExtraHeaders, outResponse, outResponseHeaders)

        ' Unlike GetResponse, there are no token-fetch flags here, because this path is never used
        ' to obtain tokens.
        If mbUseTokens AndAlso
                        outResponse = EXPIRED_TOKEN_TEXT Then
            If GetToken(False, outResponse) Then
                bSuccessFlag = GetResponseToRawData_Internal(EndPoint, Client, RawData, CompressRawData, ExtraHeaders, outResponse, outResponseHeaders)
            End If
        End If

        Return bSuccessFlag
    End Function

End Class
