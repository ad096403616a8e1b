' Sends requests to the Reckon API and signs the user in through an embedded browser.
' SendReportRequest refreshes the module's token in ResponseBody when it is missing or stale,
' builds the final URI from string resources, SelectedBookId and its flags, sends the request, and
' reports either the response body or an error text. AuthenticateWithReckon opens a browser
' sign-in page and pumps the message loop until CapturedValue or LastAuthError is filled, the
' five-minute limit passes, or IsBusy requires another attempt. When the debug form is open, each
' request is logged to it with its timing, URI and result.
Imports System.Web
Imports System.IO
Namespace WelroDex.Reckon_One
Partial Public Module modReckon_One

    ''' <summary>
    ''' Cleared at the start of every sign-in attempt; any non-empty value stops the wait loop in
    ''' AuthenticateWithReckon and is returned as OutError.
    ''' </summary>
    Private LastAuthError As String

    ' -----------------------------------------------------
    ' -----------------------------------------------------
    Private Function SendReportRequest(objAttachedForm As Form, _
                               strRequestURI As String, _
                               strRequestMethod As String, _
                               ByRef strResponseBody As String, _
                               blnHasRequestBody As Boolean, _
                               strRequestBody As String, _
                               ByRef strErrorResponse As String, _
                               intStartRecord As Integer, _
                               intRecordCount As Integer, _
                               Optional blnIncludeResourceList As Boolean = False, _
                               Optional blnIncludeFullList As Boolean = False, _
                               Optional blnOrderAsc As Boolean = False) As Boolean
        Dim blnSuccess As Boolean = False
        Dim dteDateTime_Now As Date

        Dim strContentTypes As String
        Dim strFinalRequestURI As String
        Dim strRecordCountParam As String

        Dim objHttpWebRequest As Net.HttpWebRequest

        Dim byteData() As Byte
        Dim strErrorBody As String

        Dim objHttpRequestTimer As New Stopwatch

        Call objHttpRequestTimer.Start()

        dteDateTime_Now = Now()
        ' ResponseBody is reused only while LoadedAt falls within the last 178 minutes. For
        ' example, with LoadedAt at 10:00, a call at 12:57 compares 09:59 and reuses the token,
        ' while a call at 12:59 compares 10:01 and refreshes it.
        dteDateTime_Now = dteDateTime_Now.AddMinutes(-178)

        If ResponseBody <> "" AndAlso dteDateTime_Now <= LoadedAt Then
            ' do nothing
        Else
            If Global.Payroll.Integration.ReckonApiBridge.EnsureReckonToken(objAttachedForm, ResponseBody) = True Then
                ' LoadedAt moves forward only when the refresh reports success, so a failed
                ' refresh is tried again on the next call.
                LoadedAt = Now()
            End If
        End If

        strContentTypes = "application/json"

        If blnOrderAsc = True Then
            strContentTypes = CStr(GetStringResource(277166))
        End If

        ' The record-count parameter is left out for requests that carry a body and whenever the
        ' count is zero or negative.
        If blnHasRequestBody = True OrElse intRecordCount <= 0 Then
            strRecordCountParam = ""
        Else
            strRecordCountParam = CStr(GetStringResource(277234)) & intRecordCount.ToString()
        End If

        ' With blnIncludeFullList, strRequestURI is appended to the base as it stands. Otherwise
        ' it is placed after SelectedBookId and a separator, followed by the optional
        ' resource-list suffix and the record count.
        strFinalRequestURI = Global.StringTable.StringTable.GetMessageText(277252) & _
            If(blnOrderAsc, CStr(GetStringResource(277308)), "") & _
            If(blnIncludeFullList, strRequestURI, _
               SelectedBookId & Global.StringTable.StringTable.GetMessageText(17368) & strRequestURI & _
               If(blnIncludeResourceList, CStr(GetStringResource(277318)), "") & strRecordCountParam)

        Try

            objHttpWebRequest = CType(System.Net.HttpWebRequest.Create(strFinalRequestURI), Net.HttpWebRequest)
            objHttpWebRequest.ContentType = CStr(GetStringResource(15960))
            objHttpWebRequest.Host = "api.reckon.com"
            objHttpWebRequest.Headers.Add(CStr(GetStringResource(272804)), strContentTypes)
            ' The token is sent in a header whose value is a resource-string prefix followed by
            ' ResponseBody, so ResponseBody must be refreshed before this line.
            objHttpWebRequest.Headers.Add(CStr(GetStringResource(16056)), CStr(GetStringResource(98698)) & ResponseBody)
            objHttpWebRequest.Method = strRequestMethod

            ' The body is written as UTF-8 before GetResponse, because the request is only sent
            ' once the response is asked for.
            If blnHasRequestBody = True Then

                Using objStreamWriter_RequestBody As Stream = objHttpWebRequest.GetRequestStream()

                    byteData = System.Text.Encoding.UTF8.GetBytes(strRequestBody)

                    objStreamWriter_RequestBody.Write(byteData, 0, byteData.Length)
                    objStreamWriter_RequestBody.Close()

                End Using

            End If

            Using objHttpWebResponse As Net.HttpWebResponse = CType(objHttpWebRequest.GetResponse(), Net.HttpWebResponse)

                Using objStreamReader_ResponseBody As New StreamReader(objHttpWebResponse.GetResponseStream())

                    strResponseBody = objStreamReader_ResponseBody.ReadToEnd()

                    ' The timer is stopped before logging, so the logged time covers the token
                    ' check, the send and the full read of the body.
                    Call objHttpRequestTimer.Stop()

                    If Not (gfrmDebugAPI Is Nothing) Then
                        If gfrmDebugAPI.IsDisposed = False Then

                            With gfrmDebugAPI.lvwMain.Items.Add(objHttpRequestTimer.ElapsedMilliseconds.ToString())
                                .SubItems.Add(strFinalRequestURI)
                                .SubItems.Add(strResponseBody)
                                .Tag = strResponseBody
                            End With

                        End If
                    End If

                    ' True is returned only when the whole response body has been read.
                    ' strErrorResponse is not touched on this path.
                    blnSuccess = True

                End Using

            End Using

        Catch objErrHttpWebRequest As Net.WebException

            ' When the server replied with an error status, its body becomes the error text. When
            ' there was no response at all, for example on a connection failure, the exception
            ' message is used with an "Error: " prefix.
            If Not (objErrHttpWebRequest.Response Is Nothing) Then

                Using objErrResponseStream As Stream = objErrHttpWebRequest.Response.GetResponseStream()

                    Using objStreamReader As New StreamReader(objErrResponseStream)

                        strErrorBody = objStreamReader.ReadToEnd()
                        strErrorResponse = strErrorBody

                    End Using

                End Using

            Else

                strErrorResponse = "Error: " & objErrHttpWebRequest.Message()

            End If

            Call objHttpRequestTimer.Stop()

            If Not (gfrmDebugAPI Is Nothing) Then
                If gfrmDebugAPI.IsDisposed = False Then

                    With gfrmDebugAPI.lvwMain.Items.Add(CStr(objHttpRequestTimer.ElapsedMilliseconds))
                        .SubItems.Add(strFinalRequestURI)
                        .SubItems.Add(strErrorResponse)
                        .Tag = strErrorResponse
                    End With

                End If
            End If

            blnSuccess = False

        Catch objErr As Exception

            ' Any other failure, including a bad URI or a header that cannot be set, returns only
            ' the exception message.
            strErrorResponse = objErr.Message

            Call objHttpRequestTimer.Stop()

            If Not (gfrmDebugAPI Is Nothing) Then
                If gfrmDebugAPI.IsDisposed = False Then

                    With gfrmDebugAPI.lvwMain.Items.Add(CStr(objHttpRequestTimer.ElapsedMilliseconds))
                        .SubItems.Add(strFinalRequestURI)
                        .SubItems.Add(strErrorResponse)
                        .Tag = strErrorResponse
                    End With

                End If
            End If

            blnSuccess = False

        End Try

        Return blnSuccess

    End Function

    ' -----------------------------------------------------
    ' -----------------------------------------------------
    Public Function AuthenticateWithReckon(ByRef OutError As String) As Boolean
        Dim wbCntrl As WebBrowser

        Dim blnWasBusy As Boolean

        Dim RandString As String

        Dim timer As Stopwatch

        Dim blnSuccess As Boolean = False

        Dim strDataGramRequestURI As String

' Each pass through this label starts over with a new browser and clears the shared state, so
' values from an earlier attempt cannot end the new wait.
repeatThis:

        RetryCount = 0
        CapturedValue = ""
        LastAuthError = ""

        If _comodFiles.Access.LoggedInAsSystemEngineer() = True Then

            If gfrmDebugAPI Is Nothing OrElse gfrmDebugAPI.IsDisposed = True Then
                gfrmDebugAPI = New frmDebugAPI
            End If

            Call gfrmDebugAPI.Show()

        End If

        wbCntrl = New WebBrowser
        wbCntrl.ScriptErrorsSuppressed = True

        AddHandler wbCntrl.DocumentCompleted, AddressOf OnBrowserDocumentCompleted

        strDataGramRequestURI = CStr(GetStringResource(277328))

        ' An array bound of 17 gives 18 random bytes. These encode to 24 Base64 characters without
        ' padding, and the result is escaped because Base64 can contain '+' and '/'.
        Dim RandBytes(17) As Byte
        Using RandInit As New System.Security.Cryptography.RNGCryptoServiceProvider
            RandInit.GetBytes(RandBytes)
        End Using
        RandString = Uri.EscapeDataString(Convert.ToBase64String(RandBytes))

        Call wbCntrl.Navigate(CStr(GetStringResource(274682)) & strDataGramRequestURI & CStr(GetStringResource(277404)) & RandString)

        ' If IsBusy was already set when the wait began, only a captured value, an auth error or
        ' the timeout can end the loop. If it was clear, the loop also ends as soon as IsBusy
        ' becomes set.
        blnWasBusy = IsBusy

        timer = New Stopwatch : timer.Start()

        While CapturedValue = "" AndAlso LastAuthError = "" AndAlso (blnWasBusy = True OrElse IsBusy = False)

            ' DoEvents lets the browser navigate and raise DocumentCompleted while this method
            ' blocks the UI thread.
            Call Application.DoEvents()

            ' 300000 ms is five minutes, measured from the navigation in this attempt and not from
            ' the first attempt.
            If timer.ElapsedMilliseconds >= 300000 Then
                OutError = "Unable to Authenticate."
                blnSuccess = False
                GoTo exitHere
            End If

        End While

        RemoveHandler wbCntrl.DocumentCompleted, AddressOf OnBrowserDocumentCompleted

        If LastAuthError <> "" Then
            OutError = LastAuthError
            blnSuccess = False
            GoTo exitHere
        End If

        ' IsBusy is still set here when the loop ended because it changed during the wait, so the
        ' whole sign-in is started again.
        If IsBusy = True Then
            GoTo repeatThis
        End If

        blnSuccess = True

exitHere:

        Return blnSuccess

    End Function

End Module
End Namespace
