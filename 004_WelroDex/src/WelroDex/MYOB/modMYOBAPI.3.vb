' Sends HTTP requests to a web API and reports the outcome through a Boolean result plus ByRef
' response and error text. TrySendRequest builds the request's headers from module-level state
' (IsLegacyEndpoint, AccessToken, RequestBody, RequestContentType, the timeout settings), writes
' the body, and reads back either the response or the error. Before each response is awaited,
' WaitWithMessagePump spaces calls at least 500 ms apart using the shared RequestTimer. Every call
' that ends in a response or a WebException adds a row to gfrmDebugAPI when that form is open.
' AuthBrowser_Navigated watches a WebBrowser's URL and stores a token into PendingLoginToken.
Imports ObsaTo.Core
Imports System.IO
Imports MemCompressor
Imports System.Threading
Imports System.Windows.Forms
Imports SolriNia
Imports System.Net.Mail
Imports System.Net

Imports WelroDex.Payroll
Imports WelroDex.Cloud
Imports WelroDex.Cloud.Session
Imports WelroDex.EmailUtilsv2_0

Imports System.Web
Imports System.Security.Cryptography

Imports C1.C1Pdf
 
Imports System.Net.Cache


Namespace WelroDex.MYOB
    Partial Public Module modMYOBAPI


#Region "API Calls"

        ''' <summary>
        ''' Returns True only when a response was read; on False, ErrorText holds a message.
        ''' ResponseText is assigned only on success. With SkipCredentials True, the legacy branch
        ''' leaves out the header built from RequestBody.
        ''' </summary>
        Private Function TrySendRequest(ByVal uri As String, ByVal parameters As String, ByVal UseStreamWriter As Boolean, ByVal UsePost As Boolean, ByRef ResponseText As String, ByRef ErrorText As String, ByVal SkipCredentials As Boolean) As Boolean

            Dim req1 As HttpWebRequest
            Dim res1 As HttpWebResponse
            Dim res2 As HttpWebResponse
            Dim reader As StreamReader
            Dim reader2 As StreamReader
            Dim Bytes() As Byte
            Dim strm As Stream
            Dim writer As StreamWriter
            Dim ErrorPrefix As String
            Dim EmailBody As String
            Dim EmailMsg As ObsaTo.Core.EmailMessage
            Dim SendResult As String

            Dim PdfBytes2() As Byte
            Dim PdfBytes() As Byte

            Dim DebugiTem As ListViewItem

            Dim TimerStopper As Stopwatch = Nothing

            req1 = DirectCast(HttpWebRequest.Create(uri), HttpWebRequest)

            Try

                ' The body is encoded as UTF-8 up front, but only the non-StreamWriter branch
                ' sends these bytes.
                Bytes = System.Text.Encoding.UTF8.GetBytes(parameters)

                If TimeoutEnabled = True Then
                    ' The request timeout is in milliseconds, so a TimeoutSeconds of 30 becomes
                    ' 30000.
                    req1.Timeout = TimeoutSeconds * 1000
                End If

                ' A request to this one URI gets no extra headers, whatever IsLegacyEndpoint is.
                If uri = StringTable.StringTable.GetMessageText(262506) Then
                Else
                    If IsLegacyEndpoint = True Then
                        ' The header value is a fixed prefix followed by the current AccessToken,
                        ' so the token must be set before calling.
                        req1.Headers.Add(StringTable.StringTable.GetMessageText(16056), StringTable.StringTable.GetMessageText(98698) & AccessToken)

                        If SkipCredentials = False Then
                            If RequestBody <> "" Then
                                ' The header value is the Base64 of the UTF-8 bytes of
                                ' RequestBody, a fixed separator and RequestContentType. For
                                ' example, body "abc" and type "xyz" encode "abc", then the
                                ' separator, then "xyz".
                                PdfBytes2 = System.Text.Encoding.UTF8.GetBytes(RequestBody & StringTable.StringTable.GetMessageText(24932) & RequestContentType)
                                req1.Headers.Add(StringTable.StringTable.GetMessageText(263078), Convert.ToBase64String(PdfBytes2))
                            End If
                        End If

                        req1.Headers.Add(StringTable.StringTable.GetMessageText(263116), StringTable.StringTable.GetMessageText(263146))
                        req1.Headers.Add(StringTable.StringTable.GetMessageText(263198), StringTable.StringTable.GetMessageText(263236))
                        req1.Headers.Add(StringTable.StringTable.GetMessageText(263244), StringTable.StringTable.GetMessageText(263278))

                        ' Compressed responses are expanded before ReadToEnd sees them; only the
                        ' legacy branch turns this on.
                        req1.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
                    Else
                        req1.Headers.Add(StringTable.StringTable.GetMessageText(16056), StringTable.StringTable.GetMessageText(263386))
                        req1.Headers.Add(StringTable.StringTable.GetMessageText(263244), StringTable.StringTable.GetMessageText(15708))
                        req1.Headers.Add(StringTable.StringTable.GetMessageText(263116), "")
                        req1.Headers.Add(StringTable.StringTable.GetMessageText(263198), StringTable.StringTable.GetMessageText(263236))

                        ' Unlike the legacy branch, this header is added even when RequestBody is
                        ' empty and SkipCredentials is True.
                        PdfBytes = System.Text.Encoding.UTF8.GetBytes(RequestBody & StringTable.StringTable.GetMessageText(24932) & RequestContentType)
                        req1.Headers.Add(StringTable.StringTable.GetMessageText(263078), Convert.ToBase64String(PdfBytes))

                        req1.Host = StringTable.StringTable.GetMessageText(263402)
                    End If
                End If

                If UsePost = True Then
                    req1.Method = StringTable.StringTable.GetMessageText(25028)
                Else
                    req1.Method = StringTable.StringTable.GetMessageText(15884)
                End If

                ' Writing through a StreamWriter sets no ContentLength. Disposing the writer
                ' flushes the text into the request stream before it closes.
                If UseStreamWriter = True Then
                    req1.ContentType = StringTable.StringTable.GetMessageText(15960)

                    strm = req1.GetRequestStream()
                    writer = New StreamWriter(strm)
                    Try
                        writer.Write(parameters)
                    Finally
                        If writer IsNot Nothing Then
                            writer.Dispose()
                        End If
                    End Try
                    strm.Close()
                Else
                    req1.ContentType = StringTable.StringTable.GetMessageText(89354)
                    ' ContentLength must match the bytes written, which is why Bytes was computed
                    ' from the same parameters string.
                    req1.ContentLength = Bytes.Length

                    Dim postReqStream As Stream = req1.GetRequestStream()
                    postReqStream.Write(Bytes, 0, Bytes.Length)
                    postReqStream.Close()
                End If

                ' The throttle runs after the body is sent and before the response is awaited.
                WaitWithMessagePump()

                ' Timing starts only here, so the elapsed time shown in the debug list covers the
                ' wait for and the reading of the response, not the throttle.
                TimerStopper = New Stopwatch
                TimerStopper.Start()

                res1 = DirectCast(req1.GetResponse, HttpWebResponse)

                reader = New StreamReader(res1.GetResponseStream())
                Try
                    ResponseText = reader.ReadToEnd
                Finally
                    reader.Close()
                    res1.Close()
                End Try

                ' An empty body falls back to a value from the response headers. If that lookup
                ' fails, ResponseText stays empty and the call still counts as a success.
                If ResponseText = "" Then
                    Try
                        ResponseText = res1.Headers(StringTable.StringTable.GetMessageText(263434))
                    Catch ex As System.Exception
                    End Try
                End If

                TimerStopper.Stop()

                If gfrmDebugAPI IsNot Nothing Then
                    If gfrmDebugAPI.IsDisposed = False Then
                        DebugiTem = gfrmDebugAPI.lvwMain.Items.Add(CStr(TimerStopper.ElapsedMilliseconds))
                        DebugiTem.SubItems.Add(uri)
                        DebugiTem.SubItems.Add(parameters)
                        DebugiTem.Tag = ResponseText
                    End If
                End If

                TrySendRequest = True
            Catch Wex As System.Net.WebException
                ' Wex.Response is Nothing when no HTTP response arrived, for example on a timeout.
                ' Then only Wex.Message is reported.
                res2 = CType(Wex.Response, HttpWebResponse)

                If res2 IsNot Nothing Then
                    reader2 = New StreamReader(res2.GetResponseStream())

                    ErrorPrefix = ""
                    Try
                        ' GetValues returns Nothing when the header is absent, so indexing it
                        ' throws. The catch then leaves the prefix empty.
                        ErrorPrefix = StringTable.StringTable.GetMessageText(263306) & res2.Headers.GetValues(StringTable.StringTable.GetMessageText(263344))(0)
                    Catch ex As System.Exception
                    End Try

                    ErrorText = ErrorPrefix & StringTable.StringTable.GetMessageText(4824) & reader2.ReadToEnd()

                    ' Only errors containing this text trigger the email. It carries the error,
                    ' URI, parameters, the request's header names and the raw response headers.
                    If ErrorText.Contains(StringTable.StringTable.GetMessageText(157676)) Then
                        EmailBody = ""
                        EmailBody &= StringTable.StringTable.GetMessageText(72780)
                        EmailBody = EmailBody & StringTable.StringTable.GetMessageText(263454)
                        EmailBody = EmailBody & StringTable.StringTable.GetMessageText(263518) & ErrorText & StringTable.StringTable.GetMessageText(72780)
                        EmailBody = EmailBody & StringTable.StringTable.GetMessageText(263540) & uri & StringTable.StringTable.GetMessageText(72780)
                        EmailBody = EmailBody & StringTable.StringTable.GetMessageText(263558) & parameters & StringTable.StringTable.GetMessageText(72780)
                        EmailBody &= StringTable.StringTable.GetMessageText(263588)
                        EmailBody &= StringTable.StringTable.GetMessageText(263670)
                        EmailBody &= String.Join(", ", req1.Headers.AllKeys)
                        EmailBody = EmailBody & StringTable.StringTable.GetMessageText(263716)
                        EmailBody = EmailBody & res2.Headers.ToString

                        EmailMsg = New ObsaTo.Core.EmailMessage(StringTable.StringTable.GetMessageText(6004), StringTable.StringTable.GetMessageText(12578), _comodFiles.GarviDex.RegLine1 & StringTable.StringTable.GetMessageText(4832) & _comodFiles.GarviDex.RegLine2 & StringTable.StringTable.GetMessageText(16838) & modSession.Username & StringTable.StringTable.GetMessageText(263764), EmailBody, "", "", "", False)

                        SendResult = ""
                        ' SendResult is passed in but never read afterwards, so a failed send does
                        ' not change this function's result.
                        modAPIEmailsv2_0.Send(BridaToAPIv2_0, modSession.Username, EmailMsg, SendResult, 0)
                    End If

                    reader2.Close()
                    res2.Close()
                End If

                ' If no body was read, the exception's own message is used.
                If ErrorText = "" Then
                    ErrorText = Wex.Message
                End If

                If TimerStopper IsNot Nothing Then
                    TimerStopper.Stop()
                End If

                If gfrmDebugAPI IsNot Nothing Then
                    If gfrmDebugAPI.IsDisposed = False Then
                        ' TimerStopper is Nothing when the failure happened before the response
                        ' wait began, such as while writing the body, so the row shows 0.
                        DebugiTem = gfrmDebugAPI.lvwMain.Items.Add(CStr(If(TimerStopper IsNot Nothing, TimerStopper.ElapsedMilliseconds, 0L)))
                        DebugiTem.SubItems.Add(uri)
                        DebugiTem.SubItems.Add(parameters)
                        DebugiTem.Tag = ErrorText
                    End If
                End If

                TrySendRequest = False
            Catch ex As System.Exception
                ErrorText = ex.Message
                TrySendRequest = False
            End Try
        End Function

        ''' <summary>
        ''' The first call only starts RequestTimer and does not wait. Later calls pump Windows
        ''' messages until 500 ms have passed since the last restart. For example, 120 ms elapsed
        ''' means about 380 ms of DoEvents. Restart then measures the next gap from now.
        ''' </summary>
        Private Sub WaitWithMessagePump()
            If RequestTimer Is Nothing Then
                RequestTimer = New Stopwatch
                RequestTimer.Start()
            Else
                Do While RequestTimer.ElapsedMilliseconds < 500
                    My.Application.DoEvents()
                Loop
                RequestTimer.Restart()
            End If
        End Sub

        Private Sub AuthBrowser_Navigated(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim BrowserUrl As String
            Dim CodeIndex As Integer

            ' Each navigation rechecks the full URL, so a later match overwrites
            ' PendingLoginToken.
            BrowserUrl = CType(sender, WebBrowser).Url.ToString
            CodeIndex = BrowserUrl.IndexOf(StringTable.StringTable.GetMessageText(222884))

            If CodeIndex <> -1 Then
                ' The token is everything from six characters past the marker's position to the
                ' end of the URL. With the marker at index 40, the token starts at index 46.
                PendingLoginToken = BrowserUrl.Substring(CodeIndex + 6)
            End If
        End Sub
#End Region

    End Module
End Namespace
