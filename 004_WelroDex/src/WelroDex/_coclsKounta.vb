' Pulls daily sales totals from the Kounta REST API and signs the user in through an embedded
' browser. GetSalesData fetches one list of sales through GetKountaAPIData, which first calls
' ManuallyAuthenticateWithKounta when no token is held or the token is stale. Sign-in opens a
' WebBrowser form and pumps messages until WebBrowser1_DocumentCompleted, driven by the browser's
' page loads, fills KountaToken or KountaAuthToken. These private fields are the state shared by
' all the methods, and they persist for the life of the instance.
Imports System.IO
Imports System.Net
Imports System.Text

Namespace WelroDex
Public Class _coclsKounta
    ''' <summary>
    ''' Target type for deserialising the sales JSON array. Its fields are nullable so that missing
    ''' or null JSON values arrive as Nothing instead of failing the deserialisation.
    ''' </summary>
    Public Class KountaSales
        Public id As Integer?
        Public status As [String]
        Public notes As [String]
        Public site_id As Integer?
        Public register_id As Integer?
        Public staff_id As Integer?
        Public total As Double?
        Public total_tax As Double?
        Public paid As Double?
        Public tips As Double?
        Public deleted As Boolean?
        Public order_type As [String]
        Public created_at As DateTime?
        Public updated_at As DateTime?
    End Class
    ''' <summary>
    ''' Holds the time the current token was captured, not a server-supplied expiry.
    ''' GetKountaAPIData treats the token as stale once this is more than five minutes old.
    ''' </summary>
    Private KountaTokenExpiryDateTime As DateTime = Now

    ''' <summary>
    ''' Bearer value sent on every API request; an empty value forces a fresh sign-in.
    ''' </summary>
    Private KountaToken As String = ""
    ''' <summary>
    ''' Set by the browser handler to end the sign-in wait with a non-token outcome, either the
    ''' finish marker or an exception message.
    ''' </summary>
    Private KountaAuthToken As String = ""

    Private KountaManualSignInGoodToContinue As Boolean = False

    ''' <summary>
    ''' outSales must have at least DaysIndex + 1 slots. Totals are added to the existing values, so
    ''' the caller must zero the array first. For example, StartDate 1 Mar with DaysIndex 2 fills
    ''' slots 0 to 2 for 1, 2 and 3 Mar.
    ''' </summary>
    Public Function GetSalesData(ByVal Form As Form, ByVal CompanyID As String, ByVal StartDate As Date, ByVal DaysIndex As Integer, ByRef outSales() As Double, ByRef outError As String) As Boolean

        Dim ResultsTxt As String = ""
        ' Page number 0 means no page parameter is appended, so only the first response is read.
        If GetKountaAPIData(Form, CompanyID, "/sales?deleted=false&updated_at=" & StartDate.AddDays(DaysIndex).Date.ToString("yyyy-MM-dd") & "&site_id=" & StartDate.Date.ToString("yyyy-MM-dd"), "", ResultsTxt, "", outError, 0) = False Then Return False

        Dim dd = JSONUtils.JSON_Deserialise(Of List(Of KountaSales))(ResultsTxt)
        Dim ld As Integer = DaysIndex
        Dim NewDate As Date

        ' Every sale is rescanned once per day slot. A sale created on 2 Mar with total 50
        ' therefore only matches idx 1 in the example above, and 50 is added to outSales(1).
        For idx As Integer = 0 To ld
            For i As Integer = 0 To dd.Count - 1
                ' A deleted value of Nothing makes this condition Nothing, which If treats as
                ' false, so sales with no deleted flag are skipped.
                If Not dd(i).deleted Then
                    If dd(i).status.ToUpper <> "COMPLETED" Then Continue For

                    ' Sales without a creation time cannot be bucketed by day and are ignored.
                    If dd(i).created_at IsNot Nothing Then
                        NewDate = dd(i).created_at
                    Else
                        Continue For
                    End If

                    If NewDate.Date = StartDate.AddDays(idx).Date Then
                        outSales(idx) += dd(i).total
                    End If
                End If
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns True with the body in OutResult, or False with OutError holding the server's error
    ''' body or an exception message. Every call, successful or not, is logged to the debug list
    ''' when that form is open.
    ''' </summary>
    Private Function GetKountaAPIData(ByVal Form As Form, ByVal CompanyID As String, ByVal URLPath As String, ByVal Method As String, ByRef OutResult As String, ByVal PostData As String, ByRef OutError As String, ByVal PageNumber As Integer) As Boolean
        Dim time As New Stopwatch
        time.Start()

        Dim SendData As Boolean = False
        If Method = "" OrElse Method = "" Then SendData = True

        ' Token age check with worked numbers: for a token captured at 10:00, a call at 10:04
        ' gives a CheckTime of 09:59 and reuses it, while a call at 10:06 gives 10:01 and triggers
        ' re-authentication.
        Dim CheckTime As DateTime = Now
        CheckTime = CheckTime.AddMinutes(-5)

        If KountaToken = "" OrElse CheckTime > KountaTokenExpiryDateTime Then
            If ManuallyAuthenticateWithKounta(OutError) = False Then Return False
        End If

        ' A page suffix is only built for non-sending requests with a positive page number.
        Dim PageParam As String = If(SendData OrElse PageNumber <= 0, "", If(URLPath.Contains(""), "", "") & "" & PageNumber.ToString)

        Dim URL As String = "" & CompanyID & "" & URLPath & PageParam

        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(URL), HttpWebRequest)
            Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
            proxy.Credentials = CredentialCache.DefaultCredentials
            ' Forces TLS 1.2 process-wide before the request is sent; this affects every later
            ' HttpWebRequest in the application too.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            request.Proxy = proxy
            request.UseDefaultCredentials = True
            request.KeepAlive = False
            request.Accept = ""
            request.AutomaticDecompression = DecompressionMethods.GZip
            request.Headers.Add("", "" & KountaToken)
            request.Method = Method
            request.ContentType = ""

            ' The body must be written before GetResponse, since the request stream cannot be
            ' opened once the request has been sent.
            If SendData Then
                Using dataStream As Stream = request.GetRequestStream()
                    Dim bytes() As Byte = Encoding.UTF8.GetBytes(PostData)
                    dataStream.Write(bytes, 0, bytes.Length)
                    dataStream.Close()
                End Using
            End If

            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Using reader As New StreamReader(response.GetResponseStream())
                    OutResult = reader.ReadToEnd
                    time.Stop()
                    If gfrmDebugAPI IsNot Nothing AndAlso gfrmDebugAPI.IsDisposed = False Then
                        Dim item As ListViewItem = gfrmDebugAPI.lvwMain.Items.Add(CStr(time.ElapsedMilliseconds))
                        item.SubItems.Add(URL)
                        item.SubItems.Add(OutResult)
                        item.Tag = OutResult
                    End If
                    Return True
                End Using
            End Using

        Catch ex As WebException
            ' An HTTP error status still carries a response, so its body is returned as the error
            ' text; network failures have no response and fall back to the exception message.
            If ex.Response IsNot Nothing Then
                Using ErrorStream As Stream = ex.Response.GetResponseStream()
                    Using ErrorReader As New StreamReader(ErrorStream)
                        Dim ErrorText As String = ErrorReader.ReadToEnd
                        OutError = ErrorText
                    End Using
                End Using
            Else
                OutError = "" & ex.Message
            End If

            time.Stop()
            If gfrmDebugAPI IsNot Nothing AndAlso gfrmDebugAPI.IsDisposed = False Then
                Dim item As ListViewItem = gfrmDebugAPI.lvwMain.Items.Add(CStr(time.ElapsedMilliseconds))
                item.SubItems.Add(URL)
                item.SubItems.Add(OutError)
                item.Tag = OutError
            End If
            Return False

        Catch ex As Exception
            OutError = ex.Message
            time.Stop()
            If gfrmDebugAPI IsNot Nothing AndAlso gfrmDebugAPI.IsDisposed = False Then
                Dim item As ListViewItem = gfrmDebugAPI.lvwMain.Items.Add(CStr(time.ElapsedMilliseconds))
                item.SubItems.Add(URL)
                item.SubItems.Add(OutError)
                item.Tag = OutError
            End If
            Return False
        End Try
    End Function

    Public Function GetKountaTokenFromAPI(ByVal Form As Form) As Boolean
        Dim NeedsLogin As Boolean = False
        Dim LoginURL As String = ""

        Do
            If NeedsLogin Then
                Process.Start(LoginURL)
                If MessageDialogs.MessageBoxCompat.ShowMessage(Form, "Authenticatation Issue, You might need to try changing your browsers Security and Privacy setting to allow third party cookies. Would you like to try Logging in again?", MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then
                    Return False
                End If
            End If
        Loop While NeedsLogin

        Return True
    End Function
#Region "Manual Authenticate With Kounta"

    ''' <summary>
    ''' Blocks the caller while keeping the UI responsive, and returns True only when a token was
    ''' captured. Any non-empty KountaAuthToken, whether the finish marker or an exception message,
    ''' returns False with that text in OutError.
    ''' </summary>
    Public Function ManuallyAuthenticateWithKounta(ByRef OutError As String) As Boolean
        Dim Browser As WebBrowser

nextlogin:

        ' Both tokens are cleared so the wait loop below only ends on values set by this sign-in
        ' attempt.
        KountaToken = ""
        KountaAuthToken = ""

        ' System engineers get the API debug window, which GetKountaAPIData then fills with
        ' request timings and responses.
        If _comodFiles.Access.LoggedInAsSystemEngineer() Then
            If gfrmDebugAPI Is Nothing OrElse gfrmDebugAPI.IsDisposed Then gfrmDebugAPI = New frmDebugAPI
            gfrmDebugAPI.Show()
        End If

        Browser = New WebBrowser
        Dim BrowserForm As New Form
        BrowserForm.Size = New Size(500, 500)
        Browser.Dock = DockStyle.Fill
        BrowserForm.Controls.Add(Browser)
        BrowserForm.Show()
        Browser.ScriptErrorsSuppressed = True
        AddHandler Browser.DocumentCompleted, AddressOf WebBrowser1_DocumentCompleted

        Dim dt As String = ""

        Dim ascii As New ASCIIEncoding
        ' The state value is the Base64 of the current tick count, so it differs on each attempt.
        Dim statenum As String = Convert.ToBase64String(ascii.GetBytes(DateTime.Now.Ticks.ToString))

        Browser.Navigate("https://accounts.kounta.com/oauth20/authorization?response_type=code&client_id=YOUR_KOUNTA_CLIENT_ID" & dt & "&redirect_uri=https%3A%2F%2Fapp.example%2FKountaAPIReceiver.aspx&state=" & statenum)

        Dim goodtocontinue As Boolean = KountaManualSignInGoodToContinue

        Dim time As New Stopwatch
        time.Start()

        ' DoEvents lets the browser load pages and raise DocumentCompleted, the only place the
        ' tokens are set while this loop runs.
        Do While KountaToken = "" AndAlso KountaAuthToken = "" AndAlso (goodtocontinue OrElse KountaManualSignInGoodToContinue = False)
            Application.DoEvents()

            ' After 300000 ms with no outcome, the attempt gives up with an empty error text.
            If time.ElapsedMilliseconds >= (5 * 60000) Then 'wait 5 minutes before bailing
                OutError = ""
                Return False
            End If
        Loop

        ' The handler is detached so later navigations of this browser no longer change the shared
        ' token fields.
        RemoveHandler Browser.DocumentCompleted, AddressOf WebBrowser1_DocumentCompleted

        If KountaAuthToken <> "" Then
            OutError = KountaAuthToken
            Return False
        End If

        ' The flag restarts the whole sign-in from a cleared state.
        If KountaManualSignInGoodToContinue Then GoTo nextlogin

        Return True
    End Function

    ''' <summary>
    ''' Runs on each page load during sign-in and decides the outcome from the current URL or the
    ''' page body. Any exception is turned into KountaAuthToken text, which also ends the wait in
    ''' ManuallyAuthenticateWithKounta.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)
        Dim w As WebBrowser = sender
        Try
            Dim urlstring = w.Url.ToString()

            ' posstartindex is the first "%20" anywhere in the URL and is only used when the
            ' authorization address is found.
            Dim posfoundindex As Integer = urlstring.IndexOf("https://accounts.kounta.com/oauth20/Authorization?response_type=code")
            Dim posstartindex As Integer = urlstring.IndexOf("%20")

            If posfoundindex <> -1 Then
                ' The token is taken from 14 characters after "%20" up to the "You%27ve" marker.
                ' For example, with "%20" at index 100 and the marker at 150, the substring starts
                ' at 114 and is 36 characters long.
                KountaToken = urlstring.Substring(posstartindex + 14, urlstring.IndexOf("You%27ve") - posstartindex - 14)
                ' The capture time starts the five-minute window checked in GetKountaAPIData.
                KountaTokenExpiryDateTime = Now
            ElseIf w.Document.Body IsNot Nothing Then
                Dim BodyText As String = w.Document.Body.InnerText

                ' Reaching the account finish page counts as completion rather than a token.
                If BodyText.Contains("https://accounts.kounta.com/oauth20/Account?finish=Kudos%20to%20you!%20You%27ve%20connected%20Kounta%20to%20BridaTo%20and%20we%27ve%20successfully%20received%20your%20data.%20BridaTo%20will%20extend%20the%20functionality%20of%20Kounta%20and%20keep%20our%20data%20and%20codes%20in%20sync.") OrElse BodyText.Contains("") OrElse BodyText.Contains("") Then
                    KountaAuthToken = "Finished"
                ElseIf Not BodyText.Contains("") Then
                    If BodyText.Contains("") Then
                        ' The login is cancelled by clicking the button with the exact cancel
                        ' text, enabling it first in case the page disabled it.
                        For Each obj As Object In w.Document.GetElementsByTagName("button")
                            Dim ele As HtmlElement = CType(obj, HtmlElement)
                            If ele.InnerText = "I don't recognize this, cancel the login." Then
                                ele.Enabled = True
                                ele.InvokeMember("click")
                                Exit For
                            End If
                        Next
                    Else
                        ' AcceptButton is clicked several times with its value changed in between,
                        ' followed by a click on a matching button. GetElementById returning
                        ' Nothing here throws, and that exception is recorded as the outcome.
                        w.Document.GetElementById("AcceptButton").InvokeMember("click")
                        w.Document.GetElementById("AcceptButton").SetAttribute("Value", "")
                        w.Document.GetElementById("AcceptButton").InvokeMember("click")
                        w.Document.GetElementById("AcceptButton").SetAttribute("Value", "")
                        w.Document.GetElementById("AcceptButton").InvokeMember("click")

                        For Each o As Object In w.Document.GetElementsByTagName("button")
                            Dim ele As HtmlElement = CType(o, HtmlElement)
                            If ele.InnerText.Contains("") Then
                                ele.Enabled = True
                                ele.InvokeMember("click")
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            KountaAuthToken = "Exception Error: " & ex.Message
        End Try
    End Sub
#End Region


End Class
End Namespace
