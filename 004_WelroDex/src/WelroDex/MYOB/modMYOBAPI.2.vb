' Sends requests to a web API and turns the replies into results for the rest of the module.
' ExecuteAndDeserialize builds a URL, sends it through SendHttpRequest and deserializes the
' returned JSON into a typed object. SendWithUiLock locks the owner form and passes a typed
' request to PostJsonPayload, which serializes it and sends it through TrySendRequest. Both
' sending routines choose a flow by payroll format: MYOB_WEB_AUTH_ONCE authenticates once and
' re-authenticates when needed, while the other refreshes a token before sending. Failed sends are
' retried in loops that pick a branch by matching string-table texts against the error text, with
' one counter capping the retries.
Imports System.Net
Imports System.Web.Script.Serialization

Namespace WelroDex.MYOB

    Partial Public Module modMYOBAPI

        ''' <summary>
        ''' Returns True and fills oResponse only after a send succeeds. On False, sResponseText
        ''' holds whatever was last set, and it can be empty after a capped retry because those
        ''' branches clear it before deciding. bForceRefresh only matters outside the
        ''' MYOB_WEB_AUTH_ONCE flow.
        ''' </summary>
        Private Function ExecuteAndDeserialize(Of TResponse)(ByVal fOwner As Form, ByVal pff As modEnums.enmPayrollFormat, ByVal sCallType As String, _
                                        ByVal sURLSuffix As String, ByVal bForceRefresh As Boolean, ByRef oResponse As TResponse, _
                                        ByRef sResponseText As String, _
                                        ByVal bIsPost As Boolean) As Boolean

            sResponseText = String.Empty
            ' One retry counter shared by two branches, with caps at 1 and 2. It starts at 0 and
            ' is never reset within a call.
            Dim iDriverErrors As Integer
            ' Passed as the last argument of SendHttpRequest, where it is bOmitRequestBody.
            ' Starting True means the first attempt sends no encoded RequestBody header, and a
            ' failure matching text 261938 turns it off for later attempts.
            Dim bContinueThroughPages As Boolean = True

            ' Both guards return before any network call. The company URL is only required when a
            ' call type is given, because with an empty sCallType the address can fall back to
            ' ActiveUrl.
            If IsInitialised = False Then
                sResponseText = Resources2.StringTable.GetMessageText(261704)
                ExecuteAndDeserialize = False
                Exit Function
            End If
            If sCallType <> String.Empty Then
                If CompanyUrl = String.Empty Then
                    sResponseText = Resources2.StringTable.GetMessageText(261782)
                    ExecuteAndDeserialize = False
                    Exit Function
                End If
            End If

            Dim sResponseData As String = String.Empty

            If pff = modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE Then
                ' mbAPITokenRetrievedAtLeastOnce is module state shared with PostJsonPayload, so
                ' once either routine authenticates, both skip this step and only re-authenticate
                ' from the retry loop.
                If mbAPITokenRetrievedAtLeastOnce = False Then
                    If EnsureAuthenticated(fOwner) = False Then
                        ' Failure paths in this flow restore the owner form and its cursor,
                        ' undoing any lock the caller applied. fOwner may be Nothing.
                        If fOwner IsNot Nothing Then
                            fOwner.UseWaitCursor = False
                            fOwner.Enabled = True
                        End If
                        ExecuteAndDeserialize = False
                        Exit Function
                    End If
                    mbAPITokenRetrievedAtLeastOnce = True
                End If

                ' Cleared so the checks in the loop see only text produced by this call's sends.
                sResponseText = String.Empty
                ' The address is CompanyUrl, text 17368 and sCallType, plus text 23088 and the
                ' suffix only when sURLSuffix is non-empty; with an empty CompanyUrl, ActiveUrl
                ' replaces the first two parts. It is rebuilt on each pass, so every retry targets
                ' the same address.
                While Not SendHttpRequest(If(CompanyUrl = String.Empty, _
                                             ActiveUrl, _
                                             CompanyUrl & Resources2.StringTable.GetMessageText(17368)) & _
                                          sCallType & _
                                          If(sURLSuffix = String.Empty, _
                                             String.Empty, _
                                             Resources2.StringTable.GetMessageText(23088) & sURLSuffix), _
                                          sResponseData, sResponseText, bIsPost, bContinueThroughPages)

                    ' The first matching branch decides. Texts 261856, 261902 and 261938 are
                    ' matched against lowercased error text, 261968 case-sensitively. This branch
                    ' retries after a successful EnsureAuthenticated without touching
                    ' iDriverErrors, so only a failed authentication ends the repetition.
                    If sResponseText.ToLower.Contains(Resources2.StringTable.GetMessageText(261856)) Then
                        If EnsureAuthenticated(fOwner) = True Then
                            Continue While
                        Else
                            If fOwner IsNot Nothing Then
                                fOwner.UseWaitCursor = False
                                fOwner.Enabled = True
                            End If
                            ExecuteAndDeserialize = False
                            Exit Function
                        End If

                    ElseIf sResponseText.ToLower.Contains(Resources2.StringTable.GetMessageText(261902)) Then
                        ' Pauses 3100 ms before the next attempt, spinning on DoEvents so the UI
                        ' keeps handling messages. RequestTimer is module-level and replaced each
                        ' time. iDriverErrors is left unchanged here.
                        sResponseText = String.Empty
                        RequestTimer = New Stopwatch
                        RequestTimer.Start()
                        While RequestTimer.ElapsedMilliseconds < 3100
                            My.Application.DoEvents()
                        End While
                        RequestTimer.Stop()

                    ElseIf sResponseText.ToLower.Contains(Resources2.StringTable.GetMessageText(261938)) Then
                        sResponseText = String.Empty
                        ' Trace: a first 261938 failure finds the counter at 0, turns off
                        ' bContinueThroughPages and retries with the counter at 1; a second such
                        ' failure returns False. A 261968 failure at that point raises the counter
                        ' to 2 and still retries once, since that branch only stops at 2.
                        If iDriverErrors = 1 Then
                            If fOwner IsNot Nothing Then
                                fOwner.UseWaitCursor = False
                                fOwner.Enabled = True
                            End If
                            ExecuteAndDeserialize = False
                            Exit Function
                        End If
                        bContinueThroughPages = False
                        iDriverErrors += 1

                    ElseIf sResponseText.Contains(Resources2.StringTable.GetMessageText(261968)) Then
                        sResponseText = String.Empty
                        ' From 0, three 261968 failures in a row go 0→1, 1→2, then stop, allowing
                        ' two retries in total; an earlier 261938 retry uses up one of them.
                        If iDriverErrors = 2 Then
                            If fOwner IsNot Nothing Then
                                fOwner.UseWaitCursor = False
                                fOwner.Enabled = True
                            End If
                            ExecuteAndDeserialize = False
                            Exit Function
                        End If
                        iDriverErrors += 1

                    Else
                        ' Any other error text ends the call at once with no retry.
                        If fOwner IsNot Nothing Then
                            fOwner.UseWaitCursor = False
                            fOwner.Enabled = True
                        End If
                        ExecuteAndDeserialize = False
                        Exit Function
                    End If
                End While

            Else

                ' The token is fetched again when a refresh is forced, no AccessToken is held, or
                ' LastTokenTime is earlier than two minutes from now. An exception from
                ' GetUpToDateToken becomes a False result with its message in sResponseText.
                If bForceRefresh OrElse AccessToken = String.Empty OrElse LastTokenTime < Now.AddMinutes(2) Then
                    Try
                        If GetUpToDateToken(fOwner, sResponseText) = False Then
                            ExecuteAndDeserialize = False
                            Exit Function
                        End If
                    Catch exc As Exception
                        sResponseText = exc.Message
                        ExecuteAndDeserialize = False
                        Exit Function
                    End Try
                End If
                WaitWithMessagePump()

                While Not SendHttpRequest(If(CompanyUrl = String.Empty, _
                                             ActiveUrl, _
                                             CompanyUrl & Resources2.StringTable.GetMessageText(17368)) & _
                                          sCallType & _
                                          If(sURLSuffix = String.Empty, _
                                             String.Empty, _
                                             Resources2.StringTable.GetMessageText(23088) & sURLSuffix), _
                                          sResponseData, sResponseText, bIsPost, bContinueThroughPages)

                    ' Here 261968 is checked before 261938, the reverse of the branch above, so
                    ' text containing both is handled differently. This flow has no
                    ' re-authentication or pause branch, and its failure paths leave the owner
                    ' form as they find it.
                    If sResponseText.Contains(Resources2.StringTable.GetMessageText(261968)) Then
                        sResponseText = String.Empty
                        If iDriverErrors = 2 Then
                            ExecuteAndDeserialize = False
                            Exit Function
                        End If
                        iDriverErrors += 1

                    ElseIf sResponseText.ToLower.Contains(Resources2.StringTable.GetMessageText(261938)) Then
                        sResponseText = String.Empty
                        If iDriverErrors = 1 Then
                            ExecuteAndDeserialize = False
                            Exit Function
                        End If
                        bContinueThroughPages = False
                        iDriverErrors += 1

                    Else
                        ExecuteAndDeserialize = False
                        Exit Function
                    End If
                End While

            End If

            ' Reached only after a successful send, when sResponseData holds the body read by
            ' SendHttpRequest. MaxJsonLength is raised so large bodies are not rejected by the
            ' serializer's default limit. Invalid JSON makes Deserialize throw out of this
            ' function rather than return False.
            Dim oSerialiser As JavaScriptSerializer = New JavaScriptSerializer
            oSerialiser.MaxJsonLength = Integer.MaxValue
            oResponse = oSerialiser.Deserialize(Of TResponse)(sResponseData)
            ExecuteAndDeserialize = True

        End Function

        ''' <summary>
        ''' Locks the owner form, then either skips the server or calls PostJsonPayload. When the
        ''' session's DisableChangesToDataOnServer is True it returns True without sending, leaving
        ''' both output strings unchanged. The form is released on failure or when bSendToServer is
        ''' True; a success with bSendToServer False leaves it disabled with a wait cursor for the
        ''' caller to release.
        ''' </summary>
        Private Function SendWithUiLock(Of TRequest)(ByVal fOwner As Form, ByVal pff As modEnums.enmPayrollFormat, ByVal sCallType As String, _
                               ByVal oRequest As TRequest, ByVal bForceRefresh As Boolean, _
                        ByRef sResponseData As String, ByRef sResponseText As String, _
                               ByVal bIsPost As Boolean, _
                            Optional ByVal bSendToServer As Boolean = True) As Boolean

            If fOwner IsNot Nothing Then
                fOwner.Enabled = False
                fOwner.UseWaitCursor = True
            End If

            SendWithUiLock = False
            If WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer = True Then
                SendWithUiLock = True
            Else
                SendWithUiLock = PostJsonPayload(fOwner, pff, sCallType, oRequest, bForceRefresh, _
                        sResponseData, sResponseText, bIsPost)
            End If

            ' SendWithUiLock is read here as the result value assigned above.
            If bSendToServer OrElse SendWithUiLock = False Then
                If fOwner IsNot Nothing Then
                    fOwner.UseWaitCursor = False
                    fOwner.Enabled = True
                End If
            End If
        End Function

        ''' <summary>
        ''' Serializes oRequest and sends it through TrySendRequest, retrying on matched error texts
        ''' in the same way as ExecuteAndDeserialize. On True the reply is in sResponseData. Unlike
        ''' ExecuteAndDeserialize, it does not check CompanyUrl first, and it disables the form
        ''' itself.
        ''' </summary>
        Private Function PostJsonPayload(Of TRequest)(ByVal fOwner As Form, ByVal pff As modEnums.enmPayrollFormat, ByVal sCallType As String, _
                               ByVal oRequest As TRequest, ByVal bForceRefresh As Boolean, _
                        ByRef sResponseData As String, ByRef sResponseText As String, _
                               ByVal bIsPost As Boolean) As Boolean

            If fOwner IsNot Nothing Then
                fOwner.UseWaitCursor = True
                fOwner.Enabled = False
            End If

            sResponseText = String.Empty

            Dim bContinueThroughPages As Boolean = True
            ' Plays the role of iDriverErrors: one counter shared by the 261938 branch, which
            ' stops at 1, and the 261968/262170 branch, which stops at 2.
            Dim iAuthAttempts As Integer

            If IsInitialised = False Then
                sResponseText = Resources2.StringTable.GetMessageText(261704)
                PostJsonPayload = False
                Exit Function
            End If

            If pff = modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE Then
                If mbAPITokenRetrievedAtLeastOnce = False Then
                    If EnsureAuthenticated(fOwner) = False Then
                        If fOwner IsNot Nothing Then
                            fOwner.UseWaitCursor = False
                            fOwner.Enabled = True
                        End If
                        PostJsonPayload = False
                        Exit Function
                    End If
                    mbAPITokenRetrievedAtLeastOnce = True
                End If

                ' Serialized once before the loop, so every retry resends identical JSON.
                Dim sDeserialised As String = (New JavaScriptSerializer() With {.MaxJsonLength = Integer.MaxValue}).Serialize(oRequest)

                ' The base address is CompanyUrl, or on a non-legacy endpoint with OverrideHost
                ' set, CompanyUrl rewritten the same way SendHttpRequest rewrites its URL.
                Dim sPublicToken As String = CompanyUrl
                If IsLegacyEndpoint = False AndAlso OverrideHost <> String.Empty Then
                    ' InStr is 1-based and starts searching at character 7; Substring(i - 1)
                    ' converts to a 0-based index and keeps the separator found. For example, a
                    ' separator found at position 15 means text 89760 and OverrideHost replace the
                    ' first 14 characters. The separator must occur at or after position 7, since
                    ' InStr returns 0 otherwise.
                    Dim i As Integer = InStr(7, CompanyUrl, Resources2.StringTable.GetMessageText(24932), CompareMethod.Binary)
                    sPublicToken = Resources2.StringTable.GetMessageText(89760) & OverrideHost & CompanyUrl.Substring(i - 1)
                End If

                sResponseText = String.Empty

                ' The address is the base, text 17368 and sCallType, with no suffix.
                ' bContinueThroughPages is passed last and cleared after a 261938 failure, as in
                ' ExecuteAndDeserialize.
                While Not TrySendRequest(sPublicToken & Resources2.StringTable.GetMessageText(17368) & sCallType, _
                                         sDeserialised, True, bIsPost, sResponseData, sResponseText, bContinueThroughPages)
                    If sResponseText.ToLower.Contains(Resources2.StringTable.GetMessageText(261856)) Then
                        If EnsureAuthenticated(fOwner) = True Then
                            Continue While
                        Else
                            If fOwner IsNot Nothing Then
                                fOwner.UseWaitCursor = False
                                fOwner.Enabled = True
                            End If
                            PostJsonPayload = False
                            Exit Function
                        End If

                    ElseIf sResponseText.ToLower.Contains(Resources2.StringTable.GetMessageText(261902)) Then
                        sResponseText = String.Empty
                        RequestTimer = New Stopwatch
                        RequestTimer.Start()
                        While RequestTimer.ElapsedMilliseconds < 3100
                            My.Application.DoEvents()
                        End While
                        RequestTimer.Stop()

                    ElseIf sResponseText.ToLower.Contains(Resources2.StringTable.GetMessageText(261938)) Then
                        ' Unlike the matching branch in ExecuteAndDeserialize, this one does not
                        ' clear sResponseText before retrying.
                        If iAuthAttempts = 1 Then
                            If fOwner IsNot Nothing Then
                                fOwner.UseWaitCursor = False
                                fOwner.Enabled = True
                            End If
                            PostJsonPayload = False
                            Exit Function
                        End If
                        bContinueThroughPages = False
                        iAuthAttempts += 1

                    ElseIf sResponseText.Contains(Resources2.StringTable.GetMessageText(261968)) OrElse _
                            sResponseText.Contains(Resources2.StringTable.GetMessageText(262170)) Then
                        ' Texts 261968 and 262170 share this branch and the same counter budget.
                        If iAuthAttempts = 2 Then
                            If fOwner IsNot Nothing Then
                                fOwner.UseWaitCursor = False
                                fOwner.Enabled = True
                            End If
                            PostJsonPayload = False
                            Exit Function
                        End If
                        iAuthAttempts += 1

                    Else
                        If fOwner IsNot Nothing Then
                            fOwner.UseWaitCursor = False
                            fOwner.Enabled = True
                        End If
                        PostJsonPayload = False
                        Exit Function
                    End If
                End While

            Else

                ' Same token refresh rule as ExecuteAndDeserialize. No failure path in this flow
                ' restores the owner form; SendWithUiLock does that itself when the result is
                ' False.
                If bForceRefresh OrElse AccessToken = String.Empty OrElse LastTokenTime < Now.AddMinutes(2) Then
                    Try
                        If GetUpToDateToken(fOwner, sResponseText) = False Then
                            PostJsonPayload = False
                            Exit Function
                        End If
                    Catch exc As Exception
                        sResponseText = exc.Message
                        PostJsonPayload = False
                        Exit Function
                    End Try
                End If
                WaitWithMessagePump()

                Dim sDeserialised As String = (New JavaScriptSerializer() With {.MaxJsonLength = Integer.MaxValue}).Serialize(oRequest)

                Dim sPublicToken As String = CompanyUrl
                If IsLegacyEndpoint = False AndAlso OverrideHost <> String.Empty Then
                    Dim i As Integer = InStr(7, CompanyUrl, Resources2.StringTable.GetMessageText(24932), CompareMethod.Binary)
                    sPublicToken = Resources2.StringTable.GetMessageText(89760) & OverrideHost & CompanyUrl.Substring(i - 1)
                End If

                While Not TrySendRequest(sPublicToken & Resources2.StringTable.GetMessageText(17368) & sCallType, _
                                         sDeserialised, True, bIsPost, sResponseData, sResponseText, bContinueThroughPages)
                    ' As in the matching flow of ExecuteAndDeserialize, these texts are checked
                    ' before 261938, and any other text returns False immediately.
                    If sResponseText.Contains(Resources2.StringTable.GetMessageText(261968)) OrElse _
                            sResponseText.Contains(Resources2.StringTable.GetMessageText(262170)) Then
                        If iAuthAttempts = 2 Then
                            PostJsonPayload = False
                            Exit Function
                        End If
                        iAuthAttempts += 1

                    ElseIf sResponseText.ToLower.Contains(Resources2.StringTable.GetMessageText(261938)) Then
                        If iAuthAttempts = 1 Then
                            PostJsonPayload = False
                            Exit Function
                        End If
                        bContinueThroughPages = False
                        iAuthAttempts += 1

                    Else
                        PostJsonPayload = False
                        Exit Function
                    End If
                End While

            End If

            ' Reached only when a send returned True. The form stays disabled here for the caller
            ' to release.
            PostJsonPayload = True

        End Function

        ''' <summary>
        ''' Sends one request. On True, sResponseData holds the body and sResponseText is left
        ''' alone; on a WebException, sResponseText gets the error text and sResponseData is left
        ''' unchanged. bOmitRequestBody True suppresses the encoded RequestBody header. When the
        ''' debug API form is open, each success or WebException is logged there.
        ''' </summary>
        Private Function SendHttpRequest(ByVal sURL As String, ByRef sResponseData As String, _
                                         ByRef sResponseText As String, ByVal bIsPost As Boolean, _
                                         ByVal bOmitRequestBody As Boolean) As Boolean
            Dim sRequestURL As String
            Dim oRequest As HttpWebRequest
            Dim sr As IO.StreamReader
            Dim bytes As Byte()
            Dim i As Integer
            Dim sResponseTextThisTime As String
            Dim sHeaderInfo As String
            Dim oErrorResponse As HttpWebResponse
            Dim oTimer As Stopwatch

            sRequestURL = sURL
            ' Replaces everything before the first separator at or after character 7 with text
            ' 89760 and OverrideHost, matching the rewrite in PostJsonPayload.
            If IsLegacyEndpoint = False AndAlso OverrideHost <> String.Empty Then
                i = InStr(7, sURL, Resources2.StringTable.GetMessageText(24932), CompareMethod.Binary)
                sRequestURL = Resources2.StringTable.GetMessageText(89760) & OverrideHost & sURL.Substring(i - 1)
            End If

            oRequest = CType(WebRequest.Create(sRequestURL), HttpWebRequest)
            ' Converts seconds to milliseconds, so a TimeoutSeconds of 30 gives 30000. When
            ' TimeoutEnabled is off, the HttpWebRequest default applies.
            If TimeoutEnabled Then
                oRequest.Timeout = TimeoutSeconds * 1000
            End If
            ' Only the legacy endpoint gets this header, whose value is text 98698 followed by
            ' AccessToken.
            If IsLegacyEndpoint Then
                oRequest.Headers.Add(Resources2.StringTable.GetMessageText(16056), _
                                     Resources2.StringTable.GetMessageText(98698) & AccessToken)
            End If
            If bOmitRequestBody = False Then
                If RequestBody <> String.Empty Then
                    ' RequestBody, separator 24932 and RequestContentType are joined, UTF-8
                    ' encoded and Base64-encoded into one header value. The request itself carries
                    ' no body, and nothing is added when RequestBody is empty.
                    bytes = System.Text.Encoding.UTF8.GetBytes(RequestBody & Resources2.StringTable.GetMessageText(24932) & RequestContentType)
                    oRequest.Headers.Add(Resources2.StringTable.GetMessageText(263078), Convert.ToBase64String(bytes))
                End If
            End If
            oRequest.Headers.Add(Resources2.StringTable.GetMessageText(263116), Resources2.StringTable.GetMessageText(263146))
            oRequest.Headers.Add(Resources2.StringTable.GetMessageText(263198), Resources2.StringTable.GetMessageText(263236))
            If IsLegacyEndpoint Then
                oRequest.Headers.Add(Resources2.StringTable.GetMessageText(263244), Resources2.StringTable.GetMessageText(263278))
                ' Legacy replies get an extra header and automatic gzip/deflate decompression, so
                ' the reader below receives plain text.
                oRequest.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
            End If
            ' bIsPost chooses between two method strings from the string table.
            oRequest.Method = If(bIsPost, Resources2.StringTable.GetMessageText(185458), Resources2.StringTable.GetMessageText(25018))

            WaitWithMessagePump()

            oTimer = New Stopwatch
            oTimer.Start()
            Try
                ' Reads the whole body into sResponseData; the Using block also disposes the
                ' response after the explicit closes.
                Using oWebResponse As HttpWebResponse = CType(oRequest.GetResponse(), HttpWebResponse)
                sr = New IO.StreamReader(oWebResponse.GetResponseStream())
                sResponseTextThisTime = sr.ReadToEnd()
                sResponseData = sResponseTextThisTime
                sr.Close()
                oWebResponse.Close()
                End Using
                oTimer.Stop()

                ' A debug row holds the elapsed milliseconds, the request URL, an empty column and
                ' the body in Tag. It is skipped when the debug form is absent or disposed.
                If _comodMain.gfrmDebugAPI IsNot Nothing AndAlso _comodMain.gfrmDebugAPI.IsDisposed = False Then
                    Dim oNewItem As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(oTimer.ElapsedMilliseconds))
                    oNewItem.SubItems.Add(sRequestURL)
                    oNewItem.SubItems.Add("")
                    oNewItem.Tag = sResponseData
                End If
                SendHttpRequest = True

            Catch exw As WebException
                ' exw.Response is Nothing when no server reply arrived, for example on a timeout;
                ' the error text then comes from exw.Message below.
                oErrorResponse = CType(exw.Response, HttpWebResponse)
                If oErrorResponse IsNot Nothing Then
                    sr = New IO.StreamReader(oErrorResponse.GetResponseStream())
                    sHeaderInfo = ""
                    ' GetValues returns Nothing when the named header is absent, so indexing
                    ' throws; the empty Catch then leaves sHeaderInfo empty and the body alone is
                    ' used.
                    Try
                        sHeaderInfo = Resources2.StringTable.GetMessageText(263306) & _
                                      oErrorResponse.Headers.GetValues(Resources2.StringTable.GetMessageText(263344))(0)
                    Catch exHeader As Exception
                    End Try
                    ' The header part, separator 4824 and error body together form the text that
                    ' the callers' retry checks search.
                    sResponseText = sHeaderInfo & Resources2.StringTable.GetMessageText(4824) & sr.ReadToEnd()
                    sr.Close()
                    oErrorResponse.Close()
                End If
                ' This function never clears sResponseText, so text left from an earlier attempt
                ' survives here unless the caller cleared it; only an empty value takes the
                ' exception message.
                If sResponseText = String.Empty Then
                    sResponseText = exw.Message
                End If
                oTimer.Stop()

                If _comodMain.gfrmDebugAPI IsNot Nothing AndAlso _comodMain.gfrmDebugAPI.IsDisposed = False Then
                    Dim oNewItem2 As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(oTimer.ElapsedMilliseconds))
                    oNewItem2.SubItems.Add(sRequestURL)
                    oNewItem2.SubItems.Add("")
                    oNewItem2.Tag = sResponseText
                End If
                SendHttpRequest = False

            Catch ex As Exception
                sResponseText = ex.Message
                SendHttpRequest = False
            End Try
        End Function

    End Module
End Namespace
