Imports System.IO
Imports System.Net
Imports System.Text

Namespace WelroDex.Xero
    ''' <summary>
    ''' The HTTP exchange shared by the Xero modules (XML and JSON): a request signed with the token
    ''' the sign-in handed over, its reply text, and the reply's status. With an OAuth2 tenant id
    ''' the request carries the bearer token and the tenant; without one it is signed as OAuth 1.0a
    ''' (RFC 5849) with the signer the calling module supplies.
    ''' </summary>
    Friend Module XeroHttp

        ''' <summary>The number of records a Xero list reply holds per page.</summary>
        Friend Const PAGE_SIZE As Integer = 100

        ''' <summary>Adds a query parameter to a URL that may already hold a query.</summary>
        Friend Function AddQuery(ByVal url As String, ByVal query As String) As String
            If query = "" Then Return url
            If query.StartsWith("?") OrElse query.StartsWith("&") Then query = query.Substring(1)
            Return url & If(url.Contains("?"), "&", "?") & query
        End Function

        Friend Function CreateRequest(ByVal method As String, ByVal url As String, ByVal timeoutSeconds As Integer, ByVal accept As String,
                                      ByVal accessToken As String, ByVal tokenSecret As String, ByVal tenantId As String,
                                      ByVal signatureMethod As String, ByVal signer As Func(Of String, String, String)) As HttpWebRequest
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
            request.Method = method
            request.Accept = accept
            request.Timeout = Math.Max(1, timeoutSeconds) * 1000
            request.UserAgent = My.Application.Info.AssemblyName
            If tenantId <> "" Then
                request.Headers.Add("Authorization", "Bearer " & accessToken)
                request.Headers.Add("Xero-tenant-id", tenantId)
            Else
                request.Headers.Add("Authorization", OAuth1Header(method, request.RequestUri, accessToken, tokenSecret, signatureMethod, signer))
            End If
            Return request
        End Function

        ''' <summary>
        ''' The OAuth 1.0a Authorization header: the token stands as consumer key and token, and
        ''' the signature base string (method, URL and the sorted query and oauth parameters) is
        ''' signed by signer(baseString, tokenSecret).
        ''' </summary>
        Private Function OAuth1Header(ByVal method As String, ByVal uri As Uri, ByVal accessToken As String, ByVal tokenSecret As String,
                                      ByVal signatureMethod As String, ByVal signer As Func(Of String, String, String)) As String
            Dim oauth As New SortedDictionary(Of String, String)(StringComparer.Ordinal)
            oauth("oauth_consumer_key") = If(accessToken, "")
            oauth("oauth_token") = If(accessToken, "")
            oauth("oauth_nonce") = Guid.NewGuid().ToString("N")
            oauth("oauth_signature_method") = signatureMethod
            oauth("oauth_timestamp") = CLng((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalSeconds).ToString()
            oauth("oauth_version") = "1.0"

            Dim all As New List(Of KeyValuePair(Of String, String))
            For Each pair As KeyValuePair(Of String, String) In oauth
                all.Add(New KeyValuePair(Of String, String)(Uri.EscapeDataString(pair.Key), Uri.EscapeDataString(pair.Value)))
            Next
            Dim query As String = uri.Query.TrimStart("?"c)
            For Each part As String In query.Split("&"c)
                If part = "" Then Continue For
                Dim eq As Integer = part.IndexOf("="c)
                Dim name As String = Uri.UnescapeDataString(If(eq = -1, part, part.Substring(0, eq)))
                Dim value As String = Uri.UnescapeDataString(If(eq = -1, "", part.Substring(eq + 1)))
                all.Add(New KeyValuePair(Of String, String)(Uri.EscapeDataString(name), Uri.EscapeDataString(value)))
            Next
            all.Sort(Function(a, b) If(String.CompareOrdinal(a.Key, b.Key) <> 0, String.CompareOrdinal(a.Key, b.Key), String.CompareOrdinal(a.Value, b.Value)))

            Dim normalised As New StringBuilder
            For Each pair As KeyValuePair(Of String, String) In all
                If normalised.Length > 0 Then normalised.Append("&"c)
                normalised.Append(pair.Key).Append("="c).Append(pair.Value)
            Next
            Dim baseUrl As String = uri.GetLeftPart(UriPartial.Path)
            Dim baseString As String = method.ToUpperInvariant() & "&" & Uri.EscapeDataString(baseUrl) & "&" & Uri.EscapeDataString(normalised.ToString())
            oauth("oauth_signature") = signer(baseString, If(tokenSecret, ""))

            Dim header As New StringBuilder("OAuth ")
            Dim first As Boolean = True
            For Each pair As KeyValuePair(Of String, String) In oauth
                If Not first Then header.Append(", ")
                header.Append(Uri.EscapeDataString(pair.Key)).Append("=""").Append(Uri.EscapeDataString(pair.Value)).Append(""""c)
                first = False
            Next
            Return header.ToString()
        End Function

        ''' <summary>
        ''' Sends the request (with body, when given) and reads the reply. True for a 2xx reply;
        ''' otherwise outError holds the reply text (or the failure's message) and outRetryAfter
        ''' the seconds the service asked to wait (0 when it asked none).
        ''' </summary>
        Friend Function Exchange(ByVal request As HttpWebRequest, ByVal body As String, ByVal contentType As String,
                                 ByRef outResponse As String, ByRef outStatus As Integer, ByRef outRetryAfter As Integer, ByRef outError As String) As Boolean
            Dim timer As Stopwatch = Stopwatch.StartNew()
            outResponse = ""
            outStatus = 0
            outRetryAfter = 0
            Try
                If body IsNot Nothing Then
                    Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
                    request.ContentType = contentType
                    request.ContentLength = bytes.Length
                    Using stream As Stream = request.GetRequestStream()
                        stream.Write(bytes, 0, bytes.Length)
                    End Using
                End If
                Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                    outStatus = CInt(response.StatusCode)
                    outResponse = ReadText(response)
                End Using
                LogDebug(timer, request, body, outResponse)
                Return True
            Catch ex As WebException
                Dim response As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
                If response Is Nothing Then
                    outError = ex.Message
                Else
                    Using response
                        outStatus = CInt(response.StatusCode)
                        Integer.TryParse(response.Headers("Retry-After"), outRetryAfter)
                        outResponse = ReadText(response)
                    End Using
                    outError = If(outResponse <> "", outResponse, outStatus.ToString() & " " & ex.Message)
                End If
                LogDebug(timer, request, body, outError)
                Return False
            End Try
        End Function

        Private Function ReadText(ByVal response As WebResponse) As String
            Using reader As New StreamReader(response.GetResponseStream())
                Return reader.ReadToEnd()
            End Using
        End Function

        ''' <summary>Lists the exchange on the API debug window while it is open.</summary>
        Private Sub LogDebug(ByVal timer As Stopwatch, ByVal request As HttpWebRequest, ByVal body As String, ByVal reply As String)
            timer.Stop()
            If _comodMain.gfrmDebugAPI Is Nothing OrElse _comodMain.gfrmDebugAPI.IsDisposed Then Return
            Dim item As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(timer.ElapsedMilliseconds))
            item.SubItems.Add(request.Method & " " & request.RequestUri.ToString())
            item.SubItems.Add(If(body, ""))
            item.Tag = reply
        End Sub

    End Module
End Namespace
