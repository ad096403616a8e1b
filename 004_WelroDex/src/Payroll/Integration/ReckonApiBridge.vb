' Sends payroll request XML to a remote payroll service over HTTP and turns the replies into
' results the rest of the program can use. LoadPayrollCredentials must run first, because every
' request is wrapped in an envelope that carries companyFileName, payrollUserId and
' payrollPassword. Before posting, SendPayrollRequest and SubmitQbxmlPayload get a token whenever
' accessToken is empty or the company file has changed. They use EnsureReckonToken for the
' auth-once format and AuthorizeViaBrowser otherwise; the browser flow drives a WebBrowser whose
' DocumentCompleted handler fills the login form and takes the tokens from the callback URL. The
' module-level fields hold the credentials and the token and pass signals between that handler and
' the wait loop. SendEmployeeRecord, FetchItemServiceNames and BuildVendorSummaries build request
' XML or map parsed replies on top of this transport.
Imports WelroDex
Imports WelroDex.modEnums

Namespace Payroll.Integration
Partial Module ReckonApiBridge
    ''' <summary>
    ''' Flat record filled by BuildVendorSummaries from one vendor entry. ContactName is set only
    ''' when the vendor's company name is shared with another vendor and the vendor has a Name of
    ''' its own.
    ''' </summary>
    Public Class VendorSummary
        Public CompanyName As String
        Public ContactName As String
        Public Email As String
        Public IsActive As Boolean
        Public ListId As String
        Public EditSequence As String
    End Class

    ''' <summary>
    ''' Login-form credentials, typed into the page by Browser_DocumentCompleted. payrollUserId and
    ''' payrollPassword below are instead embedded in every request envelope.
    ''' </summary>
    Private myobEmail As String = ""
    Private myobPassword As String = ""
    Private payrollUserId As String = ""
    Private payrollPassword As String = ""
    ''' <summary>
    ''' The two start from separate string-table entries. Whenever they differ, the next send
    ''' re-authorizes and then copies companyFileName into lastCompanyFileName.
    ''' </summary>
    Private companyFileName As String = StringTable.StringTable.GetMessageText(272636)
    Private lastCompanyFileName As String = StringTable.StringTable.GetMessageText(272648)
    ''' <summary>
    ''' callbackToken and authError are the signals that AuthorizeViaBrowser's wait loop polls. Only
    ''' Browser_DocumentCompleted fills them, and each browser attempt resets them to empty.
    ''' </summary>
    Private callbackToken As String = ""
    ''' <summary>
    ''' Set to Now at the moment the handler takes a token from the callback URL.
    ''' </summary>
    Private tokenReceivedAt As Date = Now
    Private retryCount As Integer = 0
    ''' <summary>
    ''' AuthorizeViaBrowser reads this flag when it navigates. If the flag turns True during the
    ''' wait, the wait ends, and the outer loop starts a new browser attempt for as long as it stays
    ''' True.
    ''' </summary>
    Private restartAuthorization As Boolean = False
    Private authError As String
    ''' <summary>
    ''' An empty value means no token is held and forces authorization on the next send. It is
    ''' written ByRef by EnsureReckonToken or from the callback URL, and cleared by
    ''' SendPayrollRequest when one specific error text comes back.
    ''' </summary>
    Private accessToken As String = ""

    ''' <summary>
    ''' Reads the four credentials from the settings object and switches the active company file. If
    ''' the new file differs from lastCompanyFileName, the next send re-authorizes.
    ''' </summary>
    Public Sub LoadPayrollCredentials(ByVal companyFile As String, ByVal settings As WelroDex.clGlobalSettings.MyobSettings)
        myobEmail = _comodMain.GetMyMYOBEmailForPayrollSystem(settings)
        myobPassword = _comodMain.GetMyMYOBPasswordForPayrollSystem(settings)
        payrollUserId = _comodMain.GetUserIdForPayrollSystem(settings)
        payrollPassword = _comodMain.GetPasswordForPayrollSystem(settings)
        companyFileName = companyFile
    End Sub

    ''' <summary>
    ''' Posts one enveloped request and parses the cleaned reply into a message-set response through
    ''' the interop session manager. There is no previous-year retry and no token-refresh retry
    ''' here. It returns True only when ResolveResponseText hands back an empty string, and
    ''' errorMessage carries the failure text otherwise.
    ''' </summary>
    Public Function SubmitQbxmlPayload(ByVal owner As Form, ByVal payrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal requestXml As String, ByRef response As Interop.QBFC10.IMsgSetResponse, ByRef errorMessage As String, Optional ByVal mode As SyncMode = SyncMode.Post, Optional ByVal empInfo As clDBEmpInfo = Nothing) As Boolean
        Dim result As Boolean
        Dim requestText As String
        Dim payload As String
        Dim closingElement As String
        Dim requestTime As Date
        Dim sessionManager As Interop.QBFC10.QBSessionManager
        Dim webRequest As System.Net.HttpWebRequest
        Dim dataStream As System.IO.Stream

        Dim timer As Stopwatch
        timer = New Stopwatch
        timer.Start()

        ' Gives ResolveResponseText a non-null employee object when the caller passes none.
        If empInfo Is Nothing Then empInfo = New clDBEmpInfo

        sessionManager = New Interop.QBFC10.QBSessionManager
        requestTime = Now
        requestTime = requestTime.AddMinutes(-14)

        ' Authorization gate shared with SendPayrollRequest. The auth-once format writes the token
        ' straight into accessToken through the ByRef argument. Every other format uses the
        ' browser flow, which reports its failure in errorMessage and stops the send.
        If accessToken = "" OrElse lastCompanyFileName <> companyFileName Then
            If payrollFormat = WelroDex.modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
                EnsureReckonToken(owner, accessToken)
            ElseIf Not AuthorizeViaBrowser(errorMessage) Then
                Return False
            End If

            ' Remembering the company file makes later calls for the same file skip the gate while
            ' accessToken stays filled.
            If lastCompanyFileName <> companyFileName Then
                lastCompanyFileName = companyFileName
            End If
        End If

        ' The endpoint, content type, host, extra header and method all come from the string
        ' table. The authorization header is a string-table prefix followed by the current
        ' accessToken, so a token gained in the gate above is used at once.
        webRequest = CType(System.Net.WebRequest.Create(StringTable.StringTable.GetMessageText(272708)), System.Net.HttpWebRequest)
        webRequest.ContentType = StringTable.StringTable.GetMessageText(15960)
        webRequest.Host = StringTable.StringTable.GetMessageText(272772)
        webRequest.Headers.Add(StringTable.StringTable.GetMessageText(16056), StringTable.StringTable.GetMessageText(98698) & accessToken)
        webRequest.Headers.Add(StringTable.StringTable.GetMessageText(272804), StringTable.StringTable.GetMessageText(272858))
        webRequest.Method = StringTable.StringTable.GetMessageText(15884)

        ' requestText keeps the caller's XML unchanged for ResolveResponseText. Only payload gets
        ' the character replacements and removals before it is wrapped.
        requestText = requestXml
        payload = requestXml
        payload = payload.Replace(StringTable.StringTable.GetMessageText(7064), StringTable.StringTable.GetMessageText(272926))
        payload = payload.Replace(StringTable.StringTable.GetMessageText(272934), StringTable.StringTable.GetMessageText(272946))
        payload = payload.Replace(StringTable.StringTable.GetMessageText(12150), "")
        payload = payload.Replace(StringTable.StringTable.GetMessageText(4824), "")
        payload = payload.Replace(StringTable.StringTable.GetMessageText(30332), "")

        closingElement = StringTable.StringTable.GetMessageText(272954)
        ' Envelope order is fixed: prefix, company file name with one substring replaced, trimmed
        ' payload, separator, closingElement, then the user id and password between their own
        ' delimiters. SendPayrollRequest builds the same shape with a year and its trailer in
        ' place of closingElement.
        payload = StringTable.StringTable.GetMessageText(272978) & companyFileName.Replace(StringTable.StringTable.GetMessageText(17466), StringTable.StringTable.GetMessageText(34154)) & StringTable.StringTable.GetMessageText(273012) & payload.Trim() & StringTable.StringTable.GetMessageText(273050) & closingElement & StringTable.StringTable.GetMessageText(273098) & payrollUserId & StringTable.StringTable.GetMessageText(273134) & payrollPassword & StringTable.StringTable.GetMessageText(273170)

        ' Opening the request stream starts the connection. The body is written as UTF-8 bytes and
        ' the stream is closed before the response is requested.
        dataStream = webRequest.GetRequestStream()

        Try
            Dim mybytearray As Byte() = System.Text.Encoding.UTF8.GetBytes(payload)
            dataStream.Write(mybytearray, 0, mybytearray.Length)
            dataStream.Close()
        Finally
            If dataStream IsNot Nothing Then
                dataStream.Dispose()
            End If
        End Try

        Try
            Dim myWebResponse As System.Net.HttpWebResponse
            myWebResponse = CType(webRequest.GetResponse(), System.Net.HttpWebResponse)

            Try
                Dim sr As New IO.StreamReader(myWebResponse.GetResponseStream())
                Try
                    Dim st As String = sr.ReadToEnd()
                    st = st.Substring(1, st.Length - 2).Replace(StringTable.StringTable.GetMessageText(272926), StringTable.StringTable.GetMessageText(7064)).Replace(StringTable.StringTable.GetMessageText(30658), "")
                    st = st.Replace(StringTable.StringTable.GetMessageText(273180), "")
                    st = st.Replace(StringTable.StringTable.GetMessageText(273234), "")

                    ' Parses the cleaned text into the response object; a parse failure also lands
                    ' in the general Catch.
                    response = sessionManager.ToMsgSetResponse(st, StringTable.StringTable.GetMessageText(163680), 2, 0)
                    timer.Stop()

                    ' The debug window is open only in some sessions, for example when
                    ' AuthorizeViaBrowser opened it for a system engineer. Each call adds a row
                    ' with elapsed milliseconds, the endpoint, the payload sent, and the cleaned
                    ' reply as the Tag.
                    If _comodMain.gfrmDebugAPI IsNot Nothing Then
                        If Not _comodMain.gfrmDebugAPI.IsDisposed Then
                            Dim itmapi As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(timer.ElapsedMilliseconds))
                            itmapi.SubItems.Add(StringTable.StringTable.GetMessageText(272708))
                            itmapi.SubItems.Add(payload)
                            itmapi.Tag = st
                        End If
                    End If

                    ' Success is decided only by the text this returns, not by the parsed response
                    ' itself.
                    errorMessage = ResolveResponseText(empInfo, mode, requestText, response, errorMessage)

                    If errorMessage = "" Then
                        result = True
                    Else
                        result = False
                    End If
                Finally
                    If sr IsNot Nothing Then
                        sr.Dispose()
                    End If
                End Try
            Finally
                If myWebResponse IsNot Nothing Then
                    myWebResponse.Dispose()
                End If
            End Try
        Catch wex As System.Net.WebException
            Dim responseStream As System.IO.Stream

            If wex.Response IsNot Nothing Then
                responseStream = wex.Response.GetResponseStream()
                Try
                    Dim reader As New System.IO.StreamReader(responseStream)
                    Try
                        Dim responseText As String = reader.ReadToEnd()
                        errorMessage = wex.Message.ToString() & StringTable.StringTable.GetMessageText(72780) & ExtractErrorDetail(responseText)
                    Finally
                        If reader IsNot Nothing Then
                            reader.Dispose()
                        End If
                    End Try
                Finally
                    If responseStream IsNot Nothing Then
                        responseStream.Dispose()
                    End If
                End Try
            Else
                errorMessage = StringTable.StringTable.GetMessageText(180582) & wex.Message
            End If

            timer.Stop()

            If _comodMain.gfrmDebugAPI IsNot Nothing Then
                If Not _comodMain.gfrmDebugAPI.IsDisposed Then
                    Dim debugItem As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(timer.ElapsedMilliseconds))
                    debugItem.SubItems.Add(StringTable.StringTable.GetMessageText(272708))
                    debugItem.SubItems.Add(payload)
                    debugItem.Tag = errorMessage
                End If
            End If
            result = False
        Catch exx As Exception
            errorMessage = exx.Message
            timer.Stop()

            If _comodMain.gfrmDebugAPI IsNot Nothing Then
                If Not _comodMain.gfrmDebugAPI.IsDisposed Then
                    Dim itmapi As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(timer.ElapsedMilliseconds))
                    itmapi.SubItems.Add(StringTable.StringTable.GetMessageText(272708))
                    itmapi.SubItems.Add(payload)
                    itmapi.Tag = errorMessage
                End If
            End If
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Repeats the token call until it no longer asks for a browser step. Each browser step opens
    ''' authUrl in the default browser and waits for the user to confirm. OK tries the call again,
    ''' while Cancel, or a failed call, returns False. The token is written through the ByRef
    ''' argument.
    ''' </summary>
    Public Function EnsureReckonToken(ByVal owner As Form, ByRef token As String) As Boolean
        Dim needsBrowser As Boolean
        Dim authUrl As String

        needsBrowser = False
        authUrl = ""

        Do
            ' Falls back to the signed-in session user name when no site name has been chosen, and
            ' stores it so later calls reuse it.
            If _comodMain.gsSiteNameToUseForAuthThroughAPI = "" Then
                _comodMain.gsSiteNameToUseForAuthThroughAPI = WelroDex.Cloud.Session.modSession.Username
            End If

            If Not WelroDex.OAuthUtilsv2_0.modAPIOAuthv2_0.GetReckonToken(owner, _comodMain.gsSiteNameToUseForAuthThroughAPI, needsBrowser, authUrl, token, True, False) Then
                Return False
            End If

            If Not needsBrowser Then
                Return True
            End If

            ' Process.Start opens the URL in the user's default browser, so the dialog below is
            ' what pauses the loop until sign-in is done.
            Process.Start(authUrl)

            If MessageDialogs.MessageBoxCompat.ShowMessage(owner, StringTable.StringTable.GetMessageText(187442), MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then
                Return False
            End If
        Loop While needsBrowser

        Return True
    End Function

    ''' <summary>
    ''' Builds a complete request around one query fragment: fixed opening pieces, the version text
    ''' placed between two of them, the fragment chosen by part, then two closing pieces. A part
    ''' with no Case adds no fragment, which leaves only the wrapper. FetchItemServiceNames sends
    ''' this output directly as the request XML.
    ''' </summary>
    Public Function BuildHeaderValue(ByVal part As MessagePart, Optional ByVal qbxmlVersion As String = "2.0") As String
        Dim header As String
        header = ""
        header += StringTable.StringTable.GetMessageText(164654)
        header = header & StringTable.StringTable.GetMessageText(273406) & qbxmlVersion & StringTable.StringTable.GetMessageText(273444)
        header += StringTable.StringTable.GetMessageText(164750)
        header += StringTable.StringTable.GetMessageText(273454)

        Select Case part
            Case MessagePart.Vendor
                header += StringTable.StringTable.GetMessageText(273536)
            Case MessagePart.Emp
                header += StringTable.StringTable.GetMessageText(273618)
            Case MessagePart.Vehicle
                header += StringTable.StringTable.GetMessageText(273686)
            Case MessagePart.Billing
                header += StringTable.StringTable.GetMessageText(273748)
            Case MessagePart.User
                header += StringTable.StringTable.GetMessageText(273816)
            Case MessagePart.EmployeeActivities
                header += StringTable.StringTable.GetMessageText(273890)
        End Select

        header += StringTable.StringTable.GetMessageText(164842)
        header += StringTable.StringTable.GetMessageText(164874)

        Return header
    End Function

    ''' <summary>
    ''' Main send path. It authorizes through the same gate as SubmitQbxmlPayload, wraps the XML
    ''' with the current year, and posts it through PostAndReadResponse, returning the cleaned reply
    ''' text in responseText. On failure it looks at the error text. One marker triggers a resend
    ''' with the previous year, another re-acquires the token and resends once, and a third clears
    ''' accessToken so the next call re-authorizes.
    ''' </summary>
    Public Function SendPayrollRequest(ByVal owner As Form, _
                ByVal payrollFormat As WelroDex.modEnums.enmPayrollFormat, _
                ByVal requestXml As String, ByRef responseText As String, ByRef errorMessage As String, _
                Optional ByVal mode As SyncMode = SyncMode.Post, Optional ByVal empInfo As clDBEmpInfo = Nothing) As Boolean

        If empInfo Is Nothing Then empInfo = New clDBEmpInfo

        Dim tokenRefreshed As Boolean
        Dim body As String
        Dim request As String
        Dim innerRequest As String
        Dim today As Date
        Dim currentYear As String
        Dim previousYear As String
        Dim trailer As String

        tokenRefreshed = False

        If accessToken = "" OrElse lastCompanyFileName <> companyFileName Then
            If payrollFormat = WelroDex.modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
                EnsureReckonToken(owner, accessToken)
            ElseIf Not AuthorizeViaBrowser(errorMessage) Then
                Return False
            End If

            If lastCompanyFileName <> companyFileName Then
                lastCompanyFileName = companyFileName
            End If
        End If

        ' body is passed on as PostAndReadResponse's requestBody argument. The version that is
        ' wrapped and sent is request.
        body = requestXml
        request = requestXml

        ' Both years come from Now: if Now is in year Y, currentYear is "Y" and previousYear is
        ' the text of Y minus 1.
        today = Now
        currentYear = CStr(today.Year)
        today = Now
        today = today.AddYears(-1)
        previousYear = CStr(today.Year)
        ' The trailer sits right after the year, where SubmitQbxmlPayload puts its closing
        ' element.
        trailer = StringTable.StringTable.GetMessageText(273954)

        ' Same payload clean-up as SubmitQbxmlPayload, so the XML reaches the service in the same
        ' form on both paths.
        request = request.Replace(StringTable.StringTable.GetMessageText(7064), StringTable.StringTable.GetMessageText(272926))
        request = request.Replace(StringTable.StringTable.GetMessageText(272934), StringTable.StringTable.GetMessageText(272946))
        request = request.Replace(StringTable.StringTable.GetMessageText(12150), "")
        request = request.Replace(StringTable.StringTable.GetMessageText(4824), "")
        request = request.Replace(StringTable.StringTable.GetMessageText(30332), "")
        ' Kept unwrapped for the previous-year fallback, which wraps it afresh.
        innerRequest = request

        ' First attempt, using the current year.
        request = StringTable.StringTable.GetMessageText(272978) & companyFileName.Replace(StringTable.StringTable.GetMessageText(17466), StringTable.StringTable.GetMessageText(34154)) & StringTable.StringTable.GetMessageText(273012) & request.Trim() & StringTable.StringTable.GetMessageText(273050) & currentYear & trailer & StringTable.StringTable.GetMessageText(273098) & payrollUserId & StringTable.StringTable.GetMessageText(273134) & payrollPassword & StringTable.StringTable.GetMessageText(273170)

        If PostAndReadResponse(request, body, responseText, errorMessage, mode, empInfo) Then
            Return True
        End If

        ' The previous-year retry wraps innerRequest again and also applies the company-file
        ' substitution to the payload itself, which the first attempt does not do. The result of
        ' this second post is returned as is, with no further retries.
        If errorMessage.Contains(StringTable.StringTable.GetMessageText(273986)) Then
            request = StringTable.StringTable.GetMessageText(272978) & companyFileName.Replace(StringTable.StringTable.GetMessageText(17466), StringTable.StringTable.GetMessageText(34154)) & StringTable.StringTable.GetMessageText(273012) & innerRequest.Trim().Replace(StringTable.StringTable.GetMessageText(17466), StringTable.StringTable.GetMessageText(34154)) & StringTable.StringTable.GetMessageText(273050) & previousYear & trailer & StringTable.StringTable.GetMessageText(273098) & payrollUserId & StringTable.StringTable.GetMessageText(273134) & payrollPassword & StringTable.StringTable.GetMessageText(273170)
            Return PostAndReadResponse(request, body, responseText, errorMessage, mode, empInfo)
        End If

        ' Re-acquires a token through EnsureReckonToken whatever the payroll format is. It then
        ' resends the same current-year request once and returns that outcome.
        If errorMessage.ToLower().Contains(StringTable.StringTable.GetMessageText(274018)) AndAlso Not tokenRefreshed Then
            EnsureReckonToken(owner, accessToken)
            tokenRefreshed = True
            Return PostAndReadResponse(request, body, responseText, errorMessage, mode, empInfo)
        End If

        ' Clearing accessToken makes the authorization gate run on the next call rather than on
        ' this one.
        If errorMessage.Contains(StringTable.StringTable.GetMessageText(274080)) Then
            accessToken = ""
            Return False
        End If

        ' A failed post that left errorMessage empty is still reported as success.
        If errorMessage = "" Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' One HTTP attempt with no authorization and no retry. requestXml must already be enveloped.
    ''' On success responseText gets the cleaned reply and errorMessage is left untouched, so any
    ''' earlier text in it survives. On failure errorMessage is replaced.
    ''' </summary>
    Public Function PostAndReadResponse(ByVal requestXml As String, ByVal requestBody As String, ByRef responseText As String, ByRef errorMessage As String, Optional ByVal mode As SyncMode = SyncMode.Post, Optional ByVal empInfo As clDBEmpInfo = Nothing) As Boolean
        Dim postOK As Boolean

        Dim myStream As System.IO.Stream

        Dim WebRequest As System.Net.HttpWebRequest

        Dim timer As Stopwatch
        timer = New Stopwatch
        timer.Start()

        Try

            WebRequest = CType(System.Net.WebRequest.Create(StringTable.StringTable.GetMessageText(272708)), System.Net.HttpWebRequest)

            WebRequest.ContentType = StringTable.StringTable.GetMessageText(15960)
            WebRequest.Host = StringTable.StringTable.GetMessageText(272772)
            WebRequest.Headers.Add(StringTable.StringTable.GetMessageText(16056), StringTable.StringTable.GetMessageText(98698) & accessToken)
            WebRequest.Headers.Add(StringTable.StringTable.GetMessageText(272804), StringTable.StringTable.GetMessageText(272858))

            WebRequest.Method = StringTable.StringTable.GetMessageText(15884)

            ' The request stream is opened inside the Try, so a connection failure here is caught
            ' and mapped like a failed response.
            myStream = WebRequest.GetRequestStream()

            Try
                ' Send the data.
                Dim byte1 As Byte()
                byte1 = System.Text.Encoding.UTF8.GetBytes(requestXml)
                myStream.Write(byte1, 0, byte1.Length)
                myStream.Close()

            Finally
                ' Clean up.
                If myStream IsNot Nothing Then
                    myStream.Dispose()
                End If
            End Try
            Dim myHttpWebResponse As System.Net.HttpWebResponse

            myHttpWebResponse = CType(WebRequest.GetResponse(), System.Net.HttpWebResponse)

            Try
                Dim rawText As String
                Dim st As String
                Dim responseReader As System.IO.StreamReader
                responseReader = New System.IO.StreamReader(myHttpWebResponse.GetResponseStream())
                Try
                    rawText = responseReader.ReadToEnd()
                    st = rawText
                    ' Same trimming and restoration as SubmitQbxmlPayload: the first and last
                    ' characters are removed, then the replacement made before sending is undone.
                    ' rawText.Length equals st.Length at this point because st was just copied
                    ' from rawText.
                    st = st.Substring(1, rawText.Length - 2).Replace(StringTable.StringTable.GetMessageText(272926), StringTable.StringTable.GetMessageText(7064))
                    st = st.Replace(StringTable.StringTable.GetMessageText(30658), "")
                    st = st.Replace(StringTable.StringTable.GetMessageText(273180), "")
                    st = st.Replace(StringTable.StringTable.GetMessageText(273234), "")

                    responseText = st
                    timer.Stop()

                    If _comodMain.gfrmDebugAPI IsNot Nothing Then
                        If Not _comodMain.gfrmDebugAPI.IsDisposed Then
                            Dim debugItem As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(timer.ElapsedMilliseconds))
                            debugItem.SubItems.Add(StringTable.StringTable.GetMessageText(272708))
                            debugItem.SubItems.Add(requestXml)
                            ' Unlike SubmitQbxmlPayload, the debug row keeps the raw body from
                            ' before clean-up.
                            debugItem.Tag = rawText
                        End If
                    End If

                    postOK = True

                Finally
                    If responseReader IsNot Nothing Then
                        responseReader.Dispose()
                    End If
                End Try

            Finally
                If myHttpWebResponse IsNot Nothing Then
                    myHttpWebResponse.Dispose()
                End If
            End Try


        Catch wex As System.Net.WebException
            Dim errorStream As System.IO.Stream
            Dim errorReader As System.IO.StreamReader
            Dim textReceived As String

            If wex.Response IsNot Nothing Then
                errorStream = wex.Response.GetResponseStream()
                Try
                    errorReader = New System.IO.StreamReader(errorStream)
                    Try
                        textReceived = errorReader.ReadToEnd()

                        errorMessage = wex.Message.ToString() & StringTable.StringTable.GetMessageText(72780) & ExtractErrorDetail(textReceived)

                    Finally
                        If errorReader IsNot Nothing Then
                            errorReader.Dispose()
                        End If
                    End Try

                Finally
                    If errorStream IsNot Nothing Then
                        errorStream.Dispose()
                    End If
                End Try
            Else
                errorMessage = StringTable.StringTable.GetMessageText(180582) & wex.Message
            End If

            timer.Stop()

            If _comodMain.gfrmDebugAPI IsNot Nothing Then
                If Not _comodMain.gfrmDebugAPI.IsDisposed Then
                    Dim debugItem As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(timer.ElapsedMilliseconds))
                    debugItem.SubItems.Add(StringTable.StringTable.GetMessageText(272708))
                    debugItem.SubItems.Add(requestXml)
                    debugItem.Tag = errorMessage
                End If
            End If
            postOK = False

        Catch exx As Exception
            errorMessage = exx.Message
            timer.Stop()

            If _comodMain.gfrmDebugAPI IsNot Nothing Then
                If Not _comodMain.gfrmDebugAPI.IsDisposed Then
                    Dim debugItem As ListViewItem = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(timer.ElapsedMilliseconds))
                    debugItem.SubItems.Add(StringTable.StringTable.GetMessageText(272708))
                    debugItem.SubItems.Add(requestXml)
                    debugItem.Tag = errorMessage
                End If
            End If
            postOK = False

        End Try

        Return postOK
    End Function

    ''' <summary>
    ''' Uses only mode and errorMessage. Post mode always yields "", which callers read as success.
    ''' Every other mode passes the incoming errorMessage back unchanged.
    ''' </summary>
    Public Function ResolveResponseText(ByVal empInfo As clDBEmpInfo, ByVal mode As SyncMode, ByVal requestText As String, ByVal response As Interop.QBFC10.IMsgSetResponse, ByRef errorMessage As String) As String
        Dim result As String
        If mode <> SyncMode.Post Then
            result = errorMessage
        Else
            result = ""
        End If
        Return result
    End Function

    ''' <summary>
    ''' Removes three string-table fragments, splits on colons and joins everything after the first
    ''' colon without the colons, e.g. "a:b:c" gives "bc". Text with no colon makes parts(1) throw,
    ''' and the Catch then returns the cleaned text as a whole.
    ''' </summary>
    Private Function ExtractErrorDetail(ByVal text As String) As String
        Dim detail As String
        Dim parts As String()
        Dim lastIndex As Integer

        detail = ""
        Try
            text = text.Replace(StringTable.StringTable.GetMessageText(184102), "")
            text = text.Replace(StringTable.StringTable.GetMessageText(13352), "")
            text = text.Replace(StringTable.StringTable.GetMessageText(7064), "")
            parts = text.Split(":"c)
            detail = parts(1)
            If parts.Count() > 1 Then
                lastIndex = parts.Count() - 1
                For index As Integer = 2 To lastIndex
                    detail = detail & parts(index)
                Next
            End If
            ' Adds extra text from the string table when the extracted detail contains a given
            ' marker.
            If detail.Contains(StringTable.StringTable.GetMessageText(274178)) Then
                detail = detail & StringTable.StringTable.GetMessageText(274280)
            End If
        Catch ex As Exception
            detail = text
        End Try
        Return detail
    End Function

    ''' <summary>
    ''' Signs in through an embedded WebBrowser. Each pass resets the signals, creates a browser,
    ''' hooks DocumentCompleted and navigates to a URL made from the route host, the formatted
    ''' routing server and a time stamp. It then pumps messages until the handler sets callbackToken
    ''' or authError, or restartAuthorization turns True. It gives up after 300000 ms, which is five
    ''' minutes. It returns True once a pass ends without authError while restartAuthorization is
    ''' False.
    ''' </summary>
    Public Function AuthorizeViaBrowser(ByRef errorMessage As String) As Boolean
        Dim routeHost As String
        Dim routeServer As String
        Dim stamp As String
        Dim restartRequested As Boolean
        Dim timer As Stopwatch
        Dim browser As WebBrowser

        Do
            retryCount = 0
            callbackToken = ""
            authError = ""

            If _comodFiles.Access.LoggedInAsSystemEngineer() Then
                If _comodMain.gfrmDebugAPI Is Nothing OrElse _comodMain.gfrmDebugAPI.IsDisposed Then
                    _comodMain.gfrmDebugAPI = New frmDebugAPI()
                End If
                _comodMain.gfrmDebugAPI.Show()
            End If

            browser = New WebBrowser()

            ' With a debugger attached, the browser is placed in a visible 500 by 500 form so the
            ' pages can be watched. Otherwise it is never shown.
            If Debugger.IsAttached Then
                Dim hostForm As New Form
                hostForm.Size = New System.Drawing.Size(500, 500)
                browser.Dock = DockStyle.Fill
                hostForm.Controls.Add(browser)
                hostForm.Show()
            End If

            browser.ScriptErrorsSuppressed = True
            AddHandler browser.DocumentCompleted, AddressOf Browser_DocumentCompleted

            routeHost = StringTable.StringTable.GetMessageText(274490)
            routeServer = String.Format(StringTable.StringTable.GetMessageText(274566), _comodMain.BridaToAPIv2_0.ROUTING_SERVER)
            ' Testing mode swaps in a different route host from the string table.
            If _comodMain.gbTestingMode Then
                routeHost = StringTable.StringTable.GetMessageText(274606)
            End If

            Dim encoding As New System.Text.ASCIIEncoding
            Dim startedAt As Date = Date.Now
            Dim ticks As Long = startedAt.Ticks
            ' The stamp is the Base64 of the ASCII digits of the current tick count, e.g. ticks
            ' 123 gives the bytes of "123" and so "MTIz", which makes each navigation URL
            ' different.
            stamp = Convert.ToBase64String(encoding.GetBytes(ticks.ToString()))

            browser.Navigate(StringTable.StringTable.GetMessageText(274682) & routeHost & StringTable.StringTable.GetMessageText(274798) & routeServer & StringTable.StringTable.GetMessageText(274936) & stamp)

            ' A snapshot of the flag, so that only a change to True during this wait ends it
            ' early.
            restartRequested = restartAuthorization
            timer = New Stopwatch
            timer.Start()

            ' DocumentCompleted runs on this same UI thread, so without Application.DoEvents the
            ' handler would never fire and the loop could only end by timing out.
            Do Until callbackToken <> "" OrElse authError <> "" OrElse (Not restartRequested AndAlso restartAuthorization)
                Application.DoEvents()
                If timer.ElapsedMilliseconds >= 300000 Then
                    errorMessage = StringTable.StringTable.GetMessageText(187868)
                    Return False
                End If
            Loop

            ' Unhooking stops later page loads of this browser from writing callbackToken,
            ' accessToken or authError.
            RemoveHandler browser.DocumentCompleted, AddressOf Browser_DocumentCompleted

            ' Returns the message the handler set, such as a rejected login or an exception during
            ' form filling.
            If authError <> "" Then
                errorMessage = authError
                Return False
            End If
        Loop While restartAuthorization

        Return True
    End Function

    ''' <summary>
    ''' Called after each page load and acts on the first case that matches. A callback URL yields
    ''' the tokens. An empty body waits for the next load. Error phrases set authError. Another
    ''' phrase leaves the page alone. A further phrase clicks a confirm button. Any other page is
    ''' treated as the login form and filled in.
    ''' </summary>
    Private Sub Browser_DocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)
        Dim browser As System.Windows.Forms.WebBrowser

        browser = CType(sender, WebBrowser)

        Dim url As String
        Dim bodyText As String
        Dim startIndex As Integer
        Dim tokenIndex As Integer

        Try

            url = browser.Url.ToString()

            ' Both positions are searched on every load, but the substrings below are taken only
            ' when the first marker is present.
            startIndex = url.IndexOf(StringTable.StringTable.GetMessageText(187938))
            tokenIndex = url.IndexOf(StringTable.StringTable.GetMessageText(187974))

            If startIndex <> -1 Then
                ' callbackToken starts 16 characters past the first marker and ends where the
                ' second one begins, e.g. markers at 40 and 80 give url.Substring(56, 24).
                ' accessToken runs from 14 characters past the second marker up to a third marker.
                callbackToken = url.Substring(startIndex + 16, tokenIndex - startIndex - 16)
                accessToken = url.Substring(tokenIndex + 14, url.IndexOf(StringTable.StringTable.GetMessageText(188006)) - tokenIndex - 14)
                tokenReceivedAt = Now
                Exit Sub
            End If

            ' A page without a body yet is skipped and is handled again on its next completed
            ' load.
            If browser.Document.Body Is Nothing Then Exit Sub

            bodyText = browser.Document.Body.InnerText

            ' Any of the three phrases ends the wait with a fixed string-table error.
            If bodyText.Contains(StringTable.StringTable.GetMessageText(188034)) OrElse bodyText.Contains(StringTable.StringTable.GetMessageText(188092)) OrElse bodyText.Contains(StringTable.StringTable.GetMessageText(188136)) Then
                authError = StringTable.StringTable.GetMessageText(188198)
                Exit Sub
            End If

            ' Pages showing this phrase are left alone until the next load.
            If bodyText.Contains(StringTable.StringTable.GetMessageText(188294)) Then
                Exit Sub
            End If

            ' Clicks the first element of the given tag whose text equals the label exactly, then
            ' waits for the page that follows.
            If bodyText.Contains(StringTable.StringTable.GetMessageText(188376)) Then
                For Each element As HtmlElement In browser.Document.GetElementsByTagName(StringTable.StringTable.GetMessageText(188440))
                    If element.InnerText = StringTable.StringTable.GetMessageText(188456) Then
                        element.Enabled = True
                        element.InvokeMember(StringTable.StringTable.GetMessageText(188480))
                        Exit For
                    End If
                Next
                Exit Sub
            End If

            ' Login form: each field gets the same member call, then its value attribute set from
            ' myobEmail or myobPassword, and the password field gets the call once more. If an id
            ' is missing, GetElementById returns Nothing, the resulting exception is caught, and
            ' authError ends the wait.
            browser.Document.GetElementById(StringTable.StringTable.GetMessageText(188494)).InvokeMember(StringTable.StringTable.GetMessageText(188514))
            browser.Document.GetElementById(StringTable.StringTable.GetMessageText(188494)).SetAttribute(StringTable.StringTable.GetMessageText(26234), myobEmail)
            browser.Document.GetElementById(StringTable.StringTable.GetMessageText(188530)).InvokeMember(StringTable.StringTable.GetMessageText(188514))
            browser.Document.GetElementById(StringTable.StringTable.GetMessageText(188530)).SetAttribute(StringTable.StringTable.GetMessageText(26234), myobPassword)
            browser.Document.GetElementById(StringTable.StringTable.GetMessageText(188530)).InvokeMember(StringTable.StringTable.GetMessageText(188514))

            ' Submits by clicking the first element of the tag whose text contains the label.
            For Each element As HtmlElement In browser.Document.GetElementsByTagName(StringTable.StringTable.GetMessageText(188440))
                If element.InnerText.Contains(StringTable.StringTable.GetMessageText(188550)) Then
                    element.Enabled = True
                    element.InvokeMember(StringTable.StringTable.GetMessageText(188480))
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' This catches any failure in the handler, including a negative substring length when
            ' the second or third marker is missing from the callback URL.
            authError = StringTable.StringTable.GetMessageText(188568) & ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Builds an employee request from fixed header pieces, tagged employee fields and a footer,
    ''' and sends it through SendPayrollRequest in the default Post mode. Every free-text field goes
    ''' through XmlText. A failure or exception shows a message with the staff member's full name
    ''' and the error, and returns False.
    ''' </summary>
    Public Function SendEmployeeRecord(ByVal owner As Form, ByVal payrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal siteName As String, _
                               ByVal staff As ObsaTo.Core.StaffListItem,
                               ByVal contact As ObsaTo.Core.FlareEmployeeContactDetails,
                               ByVal bankAccounts As List(Of ObsaTo.Core.FlareEmployeeBankAccount),
                               ByVal taxDetails As ObsaTo.Core.FlareEmployeeTaxDetails,
                               ByVal superDetails As ObsaTo.Core.FlareEmployeeSuperDetails) As Boolean

        Dim header As String
        header = ""
        header += StringTable.StringTable.GetMessageText(164654)
        header += StringTable.StringTable.GetMessageText(165788)
        header += StringTable.StringTable.GetMessageText(164750)
        header += StringTable.StringTable.GetMessageText(164768)

        Dim footer As String
        footer = ""
        footer += StringTable.StringTable.GetMessageText(164842)
        footer += StringTable.StringTable.GetMessageText(164874)

        Dim xml As String

        xml = ""

        xml += StringTable.StringTable.GetMessageText(274992)
        xml += StringTable.StringTable.GetMessageText(275026)
        xml += StringTable.StringTable.GetMessageText(275056)

        xml = xml & StringTable.StringTable.GetMessageText(275110) & XmlText(staff.FirstName) & StringTable.StringTable.GetMessageText(275138)
        xml = xml & StringTable.StringTable.GetMessageText(275168) & XmlText(staff.Surname) & StringTable.StringTable.GetMessageText(275194)

        xml += StringTable.StringTable.GetMessageText(275222)
        xml = xml & StringTable.StringTable.GetMessageText(275260) & XmlText(contact.addressLine1) & StringTable.StringTable.GetMessageText(275280)
        xml = xml & StringTable.StringTable.GetMessageText(275302) & XmlText(contact.addressLine2) & StringTable.StringTable.GetMessageText(275322)
        xml = xml & StringTable.StringTable.GetMessageText(275344) & XmlText(contact.city) & StringTable.StringTable.GetMessageText(275362)
        xml = xml & StringTable.StringTable.GetMessageText(275382) & XmlText(contact.postalCode) & StringTable.StringTable.GetMessageText(275412)
        xml += StringTable.StringTable.GetMessageText(275444)

        ' The contact record's mobile number wins over the staff record's, and the element is left
        ' out when both are empty.
        Dim mobile As String
        If contact.mobilePhone <> "" Then
            mobile = contact.mobilePhone
        Else
            mobile = staff.MobileNo
        End If
        If mobile <> "" Then
            xml = xml & StringTable.StringTable.GetMessageText(275484) & XmlText(mobile) & StringTable.StringTable.GetMessageText(275506)
        End If

        ' The tax number element is always written, and it is empty when the value is Nothing.
        xml = xml & StringTable.StringTable.GetMessageText(275530) & XmlText(taxDetails.tfn) & StringTable.StringTable.GetMessageText(275546)

        ' Same precedence as mobile: the contact email first, then the staff email.
        If contact.email <> "" OrElse staff.Email <> "" Then
            xml = xml & StringTable.StringTable.GetMessageText(275564) & XmlText(If(contact.email <> "", contact.email, staff.Email)) & StringTable.StringTable.GetMessageText(275584)
        End If

        ' Takes the contact's gender, falls back to the staff value when that text is empty, and
        ' maps the result to one of two string-table values. The first value applies when it
        ' equals one entry exactly or equals another entry after upper-casing.
        Dim gender As String
        gender = contact.gender.ToString
        If gender = "" Then gender = staff.Gender.ToString

        If gender = StringTable.StringTable.GetMessageText(50742) OrElse gender.ToUpper = StringTable.StringTable.GetMessageText(32774) Then
            gender = StringTable.StringTable.GetMessageText(275606)
        Else
            gender = StringTable.StringTable.GetMessageText(275622)
        End If
        If gender <> "" Then
            xml = xml & StringTable.StringTable.GetMessageText(275634) & gender & StringTable.StringTable.GetMessageText(275654)
        End If

        ' The start date is written only when the staff value is marked Set, using the
        ' string-table format.
        If staff.StartDate.Set Then
            xml = xml & StringTable.StringTable.GetMessageText(275676) & staff.StartDate.Value.ToString(StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(275702)
        End If

        ' #12:00:00 AM# is the default Date value, so it counts as no date. The contact's birth
        ' date is used when present. Otherwise the staff DOB is used if it is marked Set and is
        ' not the default.
        If (IsDate(contact.dateOfBirth) AndAlso contact.dateOfBirth <> #12:00:00 AM#) OrElse (IsDate(staff.DOB.Value) AndAlso staff.DOB.Set AndAlso staff.DOB.Value <> #12:00:00 AM#) Then
            xml = xml & StringTable.StringTable.GetMessageText(275730) & If(IsDate(contact.dateOfBirth) AndAlso contact.dateOfBirth <> #12:00:00 AM#, contact.dateOfBirth.ToString(StringTable.StringTable.GetMessageText(12760)), staff.DOB.Value.ToString(StringTable.StringTable.GetMessageText(12760))) & StringTable.StringTable.GetMessageText(275756)
        End If

        xml += StringTable.StringTable.GetMessageText(275784)
        ' Picks one of two string-table values according to the FortnightlyTimesheet setting.
        xml = xml & StringTable.StringTable.GetMessageText(275830) & If(_comodFiles.GarviDex.FortnightlyTimesheet, StringTable.StringTable.GetMessageText(275856), StringTable.StringTable.GetMessageText(158660)) & StringTable.StringTable.GetMessageText(275876)
        xml += StringTable.StringTable.GetMessageText(275904)
        xml += StringTable.StringTable.GetMessageText(276052)
        xml += StringTable.StringTable.GetMessageText(276100)
        xml += StringTable.StringTable.GetMessageText(276132)

        ' The request is sent as header, body and footer joined in that order.
        Dim requestXml As String = header + xml + footer

        Dim responseText As String = ""

        Try
            Dim errorText As String

            errorText = ""
            ' errorText is filled by SendPayrollRequest and shown after the staff name and a
            ' separator. The Catch below shows Err.Description instead.
            If SendPayrollRequest(owner, payrollFormat, requestXml, responseText, errorText) = False Then
                WelroDex.MessageBox.modMessageBox.Show(owner, StringTable.StringTable.GetMessageText(276168) & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(siteName, staff, Not _comodFiles.LocOpts.ShowSurnameLast, False, False, _comodFiles.GarviDex.CentralisedPayrollBureau, False, False, False, False) & StringTable.StringTable.GetMessageText(4824) & errorText, StringTable.StringTable.GetMessageText(164134))
                Return False
            End If
        Catch ex As Exception
            WelroDex.MessageBox.modMessageBox.Show(owner, StringTable.StringTable.GetMessageText(276168) & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(siteName, staff, Not _comodFiles.LocOpts.ShowSurnameLast, False, False, _comodFiles.GarviDex.CentralisedPayrollBureau, False, False, False, False) & StringTable.StringTable.GetMessageText(4824) & Err.Description, StringTable.StringTable.GetMessageText(164134))
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns "" for Nothing. Otherwise it escapes the XML special characters, e.g. "A&amp;B"
    ''' becomes "A&amp;amp;B", so user text cannot break the request structure.
    ''' </summary>
    Private Function XmlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return System.Security.SecurityElement.Escape(value)
    End Function

    ''' <summary>
    ''' Fills itemNames, which must already exist, with the distinct service item names of the
    ''' resolved company. It resolves the company through the database factory, loads credentials,
    ''' and sends the BuildHeaderValue request for MessagePart.User. It then deserializes the reply
    ''' and collects each FullName once. Every failure path shows errorText and returns False, and
    ''' errorText is still empty when the failure came from resolving the company or from a reply
    ''' with no item list.
    ''' </summary>
    Public Function FetchItemServiceNames(ByVal owner As Form, ByVal settings As WelroDex.clGlobalSettings.MyobSettings, ByVal siteName As String, ByRef itemNames As List(Of String)) As Boolean

        itemNames.Clear()

        Dim companyName As String
        companyName = ""

        Dim errorText As String
        errorText = ""

        ' A special site-name value from the string table stands for the signed-in session user.
        If siteName = StringTable.StringTable.GetMessageText(25274) Then
            siteName = WelroDex.Cloud.Session.modSession.Username
        End If

        Dim resolvedText As String = ""
        Dim advanced As WelroDex.clGlobalSettings.MyobSettings.clMYOBAdvanced = Nothing

        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(owner, settings, siteName, companyName, resolvedText, False, False, advanced) Then

            ' This must run before the send, because it sets companyFileName and the payroll
            ' credentials that go into the envelope.
            LoadPayrollCredentials(companyName, settings)

            Dim responseText As String
            responseText = ""

            If SendPayrollRequest(owner, _comodFiles.GarviDex.PayrollFormat, BuildHeaderValue(MessagePart.User, StringTable.StringTable.GetMessageText(166844)), responseText, errorText) Then

                Dim session As clDB_Reckon_Hosted.QBXML

                session = GenericXmlSerializer.DeserializeObject(Of clDB_Reckon_Hosted.QBXML)(responseText)

                If session.QBXMLMsgsRs.ItemServiceQueryRs IsNot Nothing AndAlso _
                    session.QBXMLMsgsRs.ItemServiceQueryRs.ItemServiceRet IsNot Nothing Then

                    Dim lastIndex As Integer

                    lastIndex = session.QBXMLMsgsRs.ItemServiceQueryRs.ItemServiceRet.Count - 1

                    ' The Contains check keeps only the first occurrence of each name, so a name
                    ' repeated in the reply is added once.
                    For index As Integer = 0 To lastIndex
                        If Not itemNames.Contains(session.QBXMLMsgsRs.ItemServiceQueryRs.ItemServiceRet(index).FullName) Then
                            itemNames.Add(session.QBXMLMsgsRs.ItemServiceQueryRs.ItemServiceRet(index).FullName)
                        End If
                    Next

                    Return True
                End If
            End If
        End If

        WelroDex.MessageBox.modMessageBox.Show(owner, errorText, StringTable.StringTable.GetMessageText(276220))
        Return False
    End Function

    ''' <summary>
    ''' Makes one summary per vendor that has a non-empty company name, using two passes. The first
    ''' pass finds company names used by more than one such vendor. The second copies fields across,
    ''' and where a company name is shared it puts the vendor's Name in ContactName. Among vendors
    ''' with a shared company name and no Name, only the first is kept. For example, A with name x,
    ''' A, A and B give A/x, A and B.
    ''' </summary>
    Public Function BuildVendorSummaries(ByVal session As clDB_Reckon_Hosted.QBXML) As List(Of VendorSummary)
        Dim summaries As List(Of VendorSummary)
        summaries = New List(Of VendorSummary)

        'We need to find all duplicates
        'Option 1 - when company name is duplicated

        Dim Duplicated_CompanyName As List(Of String)
        Dim Duplicated_FullName As List(Of String)

        Duplicated_CompanyName = New List(Of String)


        ' For each vendor, the inner loop stops at its first other match, and Contains keeps each
        ' duplicated name in the list only once.
        For i As Integer = 0 To session.QBXMLMsgsRs.VendorQueryRs.VendorRet.Count - 1
            Dim vendor As clDB_Reckon_Hosted.VendorRet = session.QBXMLMsgsRs.VendorQueryRs.VendorRet(i)

            If vendor.CompanyName Is Nothing = False AndAlso vendor.CompanyName <> "" Then
                For a As Integer = 0 To session.QBXMLMsgsRs.VendorQueryRs.VendorRet.Count - 1
                    If session.QBXMLMsgsRs.VendorQueryRs.VendorRet(a).CompanyName Is Nothing = False AndAlso session.QBXMLMsgsRs.VendorQueryRs.VendorRet(a).CompanyName <> "" Then
                        If session.QBXMLMsgsRs.VendorQueryRs.VendorRet(a).CompanyName = vendor.CompanyName AndAlso i <> a Then
                            If Duplicated_CompanyName.Contains(vendor.CompanyName) Then
                                Exit For
                            Else
                                Duplicated_CompanyName.Add(vendor.CompanyName)
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
            vendor = Nothing
        Next

        ' Holds the duplicated company names already emitted once without a contact name, so later
        ' nameless entries with the same name are skipped.
        Duplicated_FullName = New List(Of String)
        For i As Integer = 0 To session.QBXMLMsgsRs.VendorQueryRs.VendorRet.Count - 1
            Dim vendor As clDB_Reckon_Hosted.VendorRet = session.QBXMLMsgsRs.VendorQueryRs.VendorRet(i)

            If vendor.CompanyName Is Nothing = False AndAlso vendor.CompanyName <> "" Then

                Dim client As New VendorSummary

                client.CompanyName = vendor.CompanyName

                ' Vendors with a unique company name never reach this block, so their ContactName
                ' stays Nothing.
                If Duplicated_CompanyName.Contains(vendor.CompanyName) Then
                    If vendor.Name IsNot Nothing AndAlso vendor.Name <> "" Then
                        client.ContactName = vendor.Name
                    Else
                        If Duplicated_FullName.Contains(vendor.CompanyName) Then
                            Continue For
                        End If
                        Duplicated_FullName.Add(vendor.CompanyName)
                    End If
                End If
                client.Email = vendor.Email
                client.IsActive = vendor.IsActive.Value

                client.ListId = vendor.ListID
                client.EditSequence = vendor.EditSequence

                summaries.Add(client)

            End If
            vendor = Nothing
        Next
        Return summaries
    End Function

End Module
End Namespace
