' Wraps the ClickSend REST API over HTTPS with Basic authentication. A ClickSend instance holds
' the username and API key, and its AccountsDetail and SMSDetail members reach back to it through
' Owner to use the outer class's private request builders. Each public call builds a request,
' passes it to GetResponse, which parses the JSON reply and hands back its "data" object, then
' copies fields into plain result classes such as _Account, _Usage, _History, SMSReply and
' SMSResult. Calls return True or False and report HTTP failures through a ByRef outError string
' instead of throwing. Outgoing text is cleaned in SMSMessage before Send serialises it.
Imports System.Net
Imports System.IO
Imports System.Text
Imports ObsaTo

Namespace WelroDex
''' <summary>
''' Entry point for the API: construct it with credentials, then call through Accounts or SMS, which
''' are wired to this instance in the constructor.
''' </summary>
Public Class ClickSend

    ''' <summary>
    ''' Each ClickSend keeps its own credentials, and its requests send them.
    ''' </summary>
    Private Username As String
    Private APIKey As String

    ''' <summary>
    ''' Account calls; its Owner is set to this instance by the constructor so it can reach the
    ''' private request builders.
    ''' </summary>
    Public Accounts As AccountsDetail
    ''' <summary>
    ''' SMS calls; linked back to this instance the same way as Accounts.
    ''' </summary>
    Public SMS As SMSDetail

    Public Sub New(ByVal Username As String, ByVal APIKey As String)

        ' Owner is assigned right after each detail object is created, because every detail method
        ' dereferences Owner to build its request.
        Accounts = New AccountsDetail
        Accounts.Owner = Me
        SMS = New SMSDetail
        SMS.Owner = Me

        Me.Username = Username
        Me.APIKey = APIKey

    End Sub

    Private Function CreateRequest(ByVal URL As String) As HttpWebRequest

        Dim BdB64 As String
        ' HTTP Basic credentials are the UTF-8 bytes of "username:apikey" encoded as Base64 and
        ' prefixed with "Basic ".
        Dim binaryData() As Byte = Encoding.UTF8.GetBytes(Username & ":" & APIKey)
        BdB64 = "Basic " & Convert.ToBase64String(binaryData)

        Dim hRequest As HttpWebRequest
        hRequest = WebRequest.Create("https://" & URL)
        hRequest.Method = "GET"
        hRequest.Headers.Add("Authorization", BdB64)
        Return hRequest

    End Function

    ''' <summary>
    ''' Same as CreateRequest except the method is PUT; no body is written, so the request is sent
    ''' when GetResponse is called.
    ''' </summary>
    Private Function CreateRequestPut(ByVal URL As String) As HttpWebRequest

        Dim BdB64 As String
        Dim binaryData() As Byte = Encoding.UTF8.GetBytes(Username & ":" & APIKey)
        BdB64 = "Basic " & Convert.ToBase64String(binaryData)

        Dim hRequest As HttpWebRequest
        hRequest = WebRequest.Create("https://" & URL)
        hRequest.Method = "PUT"
        hRequest.Headers.Add("Authorization", BdB64)
        Return hRequest

    End Function

    ''' <summary>
    ''' Builds a POST request and writes the JSON body at once, so the returned request only needs
    ''' GetResponse to complete it.
    ''' </summary>
    Private Function CreateRequestPostBody(ByVal URL As String, ByVal Body As String) As HttpWebRequest

        Dim BdB64 As String
        Dim binaryData() As Byte = Encoding.UTF8.GetBytes(Username & ":" & APIKey)
        BdB64 = "Basic " & Convert.ToBase64String(binaryData)

        Dim ContentData() As Byte = Encoding.UTF8.GetBytes(Body)

        Dim hRequest As HttpWebRequest
        hRequest = WebRequest.Create("https://" & URL)
        hRequest.Method = "POST"
        hRequest.Headers.Add("Authorization", BdB64)
        hRequest.ContentType = "application/json"
        ' ContentLength must be set before GetRequestStream is called, and it uses the UTF-8 byte
        ' count rather than Body.Length, so non-ASCII characters are counted correctly.
        hRequest.ContentLength = ContentData.Length

        Using rStream As New BinaryWriter(hRequest.GetRequestStream)
            rStream.Write(ContentData)
            rStream.Flush()
            rStream.Close()
        End Using

        Return hRequest

    End Function

    ''' <summary>
    ''' Runs a request and parses the reply. On success jr gets the reply's "data" member, with a
    ''' new empty object as the fallback, and True is returned. On failure outError holds the
    ''' server's error body, the exception message, or any other exception's message, and the result
    ''' is False.
    ''' </summary>
    Private Shared Function GetResponse(ByVal hRequest As HttpWebRequest, ByRef jr As JSONParser.JSONObject, _
                                        ByRef outError As String) As Boolean
        Try
            Using Response As WebResponse = hRequest.GetResponse
                Dim Data As String = ""
                Using ResponseStream As Stream = Response.GetResponseStream
                    Using Reader As New StreamReader(ResponseStream)
                        Data = Reader.ReadToEnd()
                        Reader.Close()
                    End Using
                    ResponseStream.Close()
                End Using
                ' The whole body is read into a string before parsing, so the stream and reader
                ' can be disposed first.
                Dim r As JSONParser.JSONObject = modJSONParser.ConvertToJSONObject(Data)
                ' Gives a chance to reject a reply that parsed but reports a failure; with the
                ' current helper every parsed reply passes.
                If IsBankableResponseFail(r, outError) Then Return False
                jr = r.GetValue("data", New JSONParser.JSONObject)
                Return True
            End Using
        Catch eWeb As System.Net.WebException
            Dim ErrorText As String = ""
            ' A WebException without a Response, such as a failed connection, has no body to read,
            ' so its message is used instead.
            If eWeb.Response Is Nothing Then
                outError = eWeb.Message
                Return False
            End If
            ' For HTTP error statuses the server's reply body is returned verbatim as the error
            ' text, so callers can show the API's own explanation.
            Using response As Stream = eWeb.Response.GetResponseStream
                Using reader As New StreamReader(response)
                    ErrorText = reader.ReadToEnd()
                    reader.Close()
                End Using
                response.Close()
            End Using
            outError = ErrorText
            Return False
        Catch ex As Exception
            outError = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Always returns False and leaves outError untouched, so GetResponse never treats a parsed
    ''' reply as a failure.
    ''' </summary>
    Private Shared Function IsBankableResponseFail(ByVal r As JSONParser.JSONObject, ByRef outError As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Fetches message entries for whole days from FromDate through ToDate and returns them as a
    ''' JSON array; it is shared by AccountsDetail.GetHistory and SMSDetail.Poll.
    ''' </summary>
    Private Function GetMessagesBetween(ByRef outMessages As JSONParser.JSONArray, ByRef outError As String, _
                                               ByVal FromDate As Date, ByVal ToDate As Date) As Boolean

        ' Time stamps are UNIX time stamps (seconds since 1970)
        Dim UnixEpoch As New Date(1970, 1, 1, 0, 0, 0)

        ' Start of the first day
        Dim dt As Date = FromDate.Date
        ' FromDate.Date is local midnight; ToUniversalTime shifts it to UTC before subtracting the
        ' epoch. In a UTC+2 zone, local midnight becomes 22:00 UTC of the previous day, giving a
        ' stamp 7200 seconds lower than the UTC midnight stamp.
        Dim Diff As TimeSpan = dt.ToUniversalTime - UnixEpoch
        Dim FromStamp As Integer = CInt(Diff.TotalSeconds)

        ' End of the last day
        dt = ToDate.Date
        ' Moving to the next day's midnight and subtracting one second makes the range inclusive
        ' of the whole last day, ending at 23:59:59 local time.
        dt = dt.AddDays(1)
        Diff = dt.ToUniversalTime - UnixEpoch
        Dim ToStamp As Integer = CInt(Diff.TotalSeconds - 1) ' Substract 1 second from the result

        Dim hRequest As HttpWebRequest = CreateRequest("" & CStr(FromStamp) & "" & CStr(ToStamp))
        Dim jr As JSONParser.JSONObject = Nothing
        If Not GetResponse(hRequest, jr, outError) Then Return False

        Try
            ' GetResponse has already unwrapped the outer "data" object; the message list is the
            ' "data" array inside it.
            outMessages = jr.GetValue("data", New JSONParser.JSONArray)
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Account-level calls for the credentials held by Owner: daily usage, message history,
    ''' sub-user listing and sub-user creation.
    ''' </summary>
    Public Class AccountsDetail

        Friend Owner As ClickSend

        ''' <summary>
        ''' Month is concatenated without padding, so month 3 produces "-3.json", not "-03.json".
        ''' Entries that are missing fields fail in CLng or CInt, and that exception reaches the
        ''' caller because it is thrown outside GetResponse.
        ''' </summary>
        Public Function GetUsage(ByVal Year As Integer, ByVal Month As Integer, ByRef outUsage As List(Of _Usage), _
                                 ByRef outError As String) As Boolean

            Dim hRequest As HttpWebRequest = Owner.CreateRequest("rest.clicksend.com/v3/accounts/daily-usage/" & Year & "-" & Month & ".json")

            Dim jrc As JSONParser.JSONObject = Nothing
            If Not ClickSend.GetResponse(hRequest, jrc, outError) Then Return False
            outUsage = New List(Of _Usage)
            Dim jr As JSONParser.JSONArray = jrc.GetValue("data", New JSONParser.JSONArray)
            For i As Integer = 0 To jr.Count - 1
                Dim jo As JSONParser.JSONObject = jr(i).ObjVal
                outUsage.Add(New ClickSend._Usage(CLng(jo.GetValue("user_id", "")), jo.GetValue("username", ""), _
                                                  CInt(jo.GetValue("usage", ""))))
            Next
            Return True

        End Function

        ''' <summary>
        ''' History covers every entry GetMessagesBetween returns, whatever its status; Poll, by
        ''' contrast, keeps only received ones.
        ''' </summary>
        Public Function GetHistory(ByVal FromDate As Date, ByVal ToDate As Date, ByRef outHistory As List(Of _History), _
                                    ByRef outError As String) As Boolean

            Dim jr As New JSONParser.JSONArray
            If Not Owner.GetMessagesBetween(jr, outError, FromDate, ToDate) Then Return False

            outHistory = New List(Of _History)
            For i As Integer = 0 To jr.Count - 1
                Dim jo As JSONParser.JSONObject = jr(i).ObjVal
                ' The _History Username field is filled from the entry's user_id value.
                outHistory.Add(New ClickSend._History( _
                                    CInt(jo.GetValue("received_timestamp", "")), _
                                    jo.GetValue("from", ""), _
                                    jo.GetValue("to", ""), _
                                    jo.GetValue("body", ""), _
                                    jo.GetValue("status_text", ""), _
                                    jo.GetValue("user_id", "")))
            Next
            Return True

        End Function

        ''' <summary>
        ''' Lists sub-users; outAccounts is created only after the request succeeds, so on failure
        ''' it keeps whatever the caller passed in.
        ''' </summary>
        Public Function List(ByRef outAccounts As List(Of _Account), ByRef outError As String) As Boolean

            Dim hRequest As HttpWebRequest = Owner.CreateRequest("rest.clicksend.com/v3/accounts/users.json")
            Dim jrc As JSONParser.JSONObject = Nothing
            If Not ClickSend.GetResponse(hRequest, jrc, outError) Then Return False
            Dim jr As JSONParser.JSONArray = jrc.GetValue("data", JSONParser.JSONValue.Type.ARRAY)
            outAccounts = New List(Of _Account)
            For i As Integer = 0 To jr.Count - 1
                Dim jo As JSONParser.JSONObject = jr(i).ObjVal
                outAccounts.Add(New ClickSend._Account(CLng(jo.GetValue("user_id", 0)), jo.GetValue("username", ""), _
                                                       jo.GetValue("user_api_key", "")))
            Next
            Return True

        End Function

        ''' <summary>
        ''' Creates a sub-user by POSTing a hand-built JSON object; each value is escaped, so quotes
        ''' or backslashes in the input cannot break the JSON.
        ''' </summary>
        Public Function Create(ByVal Username As String, ByVal Password As String, _
                               ByVal Email As String, ByVal Phone As String, _
                               ByVal FirstName As String, ByVal LastName As String, _
                               ByRef outAccount As ClickSend._Account, _
                               ByRef outError As String) As Boolean

            Dim JsonBody As String = "{" & _
                "" & ControlChars.Quote & "username" & ControlChars.Quote & ":" & ControlChars.Quote & modJSONParser.EscapeJSONStringValue(Username) & ControlChars.Quote & "," & _
                "" & ControlChars.Quote & "user_pass" & ControlChars.Quote & ":" & ControlChars.Quote & modJSONParser.EscapeJSONStringValue(Password) & ControlChars.Quote & "," & _
                "" & ControlChars.Quote & "email" & ControlChars.Quote & ":" & ControlChars.Quote & modJSONParser.EscapeJSONStringValue(Email) & ControlChars.Quote & "," & _
                "" & ControlChars.Quote & "phone" & ControlChars.Quote & ":" & ControlChars.Quote & modJSONParser.EscapeJSONStringValue(Phone) & ControlChars.Quote & "," & _
                "" & ControlChars.Quote & "first_name" & ControlChars.Quote & ":" & ControlChars.Quote & modJSONParser.EscapeJSONStringValue(FirstName) & ControlChars.Quote & "," & _
                "" & ControlChars.Quote & "last_name" & ControlChars.Quote & ":" & ControlChars.Quote & modJSONParser.EscapeJSONStringValue(LastName) & ControlChars.Quote & _
            "}"

            Dim hRequest As HttpWebRequest = Owner.CreateRequestPostBody("rest.clicksend.com/v3/accounts/users.json", JsonBody)
            Dim jr As JSONParser.JSONObject = Nothing
            If Not ClickSend.GetResponse(hRequest, jr, outError) Then Return False
            ' The new account's id, username and API key are read from the reply's "data" object.
            outAccount = New ClickSend._Account(CLng(jr.GetValue("user_id", "")), jr.GetValue("username", ""), jr.GetValue("user_api_key", ""))
            Return True

        End Function

    End Class

    ''' <summary>
    ''' SMS operations: three ways to send, which differ only in the source value, plus polling for
    ''' received replies and marking them as handled.
    ''' </summary>
    Public Class SMSDetail

        Friend Owner As ClickSend

        Public Function SendAndReplyToEmail(ByVal Messages As List(Of SMSMessage), ByVal ReplyToEmail As String, _
                                ByRef outFailedToSend As List(Of SMSResult), ByRef outError As String) As Boolean
            ' The reply-to value is trimmed and embedded in an address under the sms-reply.com
            ' domain, which is used as the message source.
            Return Send("example@" & ReplyToEmail.Trim & ".sms-reply.com", Messages, outFailedToSend, outError)
        End Function

        Public Function SendFromMobileNumber(ByVal Messages As List(Of SMSMessage), ByVal SendingNumber As String, _
                                ByRef outFailedToSend As List(Of SMSResult), ByRef outError As String) As Boolean
            ' The sending number loses any "+" signs, so "+61411111111" is sent as "61411111111".
            Return Send("" & SendingNumber.Replace("+", "") & "", Messages, outFailedToSend, outError)
        End Function

        Public Function SendAnonymous(ByVal Messages As List(Of SMSMessage), _
                                ByRef outFailedToSend As List(Of SMSResult), ByRef outError As String) As Boolean
            ' An empty source is passed, leaving the sender to the server.
            Return Send("", Messages, outFailedToSend, outError)
        End Function

        ''' <summary>
        ''' Serialises all messages into one batch POST. An empty list is rejected before any
        ''' request is made.
        ''' </summary>
        Private Function Send(ByVal Sender As String, ByVal Messages As List(Of SMSMessage), _
                                ByRef outFailedToSend As List(Of SMSResult), ByRef outError As String) As Boolean
            If Messages.Count = 0 Then
                outError = "No messages to send"
                Return False
            End If
            Dim dSms As New Text.StringBuilder("{""messages"":[")
            For i As Integer = 0 To Messages.Count - 1
                Dim sms As SMSMessage = Messages(i)
                ' custom_string carries the message's index in Messages, so AnalyseSendResponse
                ' can map each result back to its original message.
                dSms.Append(If(i = 0, "", ",") & "{""source"":""" & modJSONParser.EscapeJSONStringValue(Sender) & _
                            """,""to"":""" & modJSONParser.EscapeJSONStringValue(sms.Recipient) & _
                            """,""body"":""" & modJSONParser.EscapeJSONStringValue(sms.Message) & _
                            """,""custom_string"":""" & i & """}")
            Next
            dSms.Append("]}")
            Dim hRequest As HttpWebRequest = Owner.CreateRequestPostBody("rest.clicksend.com/v3/sms/send", dSms.ToString)
            Dim jr As JSONParser.JSONObject = Nothing
            If Not ClickSend.GetResponse(hRequest, jr, outError) Then Return False
            ' A True result means only that the batch was accepted; individual failures are
            ' reported through outFailedToSend.
            Return AnalyseSendResponse(Messages, jr, outFailedToSend, outError)
        End Function

        ''' <summary>
        ''' Collects every result whose status is not exactly "SUCCESS". For three messages where
        ''' the second fails, custom_string "1" selects OriginalMessages(1), and one SMSResult with
        ''' its recipient and text is added.
        ''' </summary>
        Private Function AnalyseSendResponse(ByVal OriginalMessages As List(Of SMSMessage), ByVal rSend As JSONParser.JSONObject, _
                                             ByRef outFailedToSend As List(Of SMSResult), ByRef outError As String) As Boolean
            outFailedToSend = New List(Of SMSResult)
            Dim ja As JSONParser.JSONArray = rSend.GetValue("messages", New JSONParser.JSONArray)
            For i As Integer = 0 To ja.Count - 1
                Dim Status As String = ja(i).ObjVal.GetValue("status", "")
                If Status <> "SUCCESS" Then
                    Dim sno As Integer = CInt(ja(i).ObjVal.GetValue("custom_string", ""))
                    Dim r As New SMSResult
                    r.Status = Status
                    r.Recipient = OriginalMessages(sno).Recipient
                    r.Message = OriginalMessages(sno).Message
                    outFailedToSend.Add(r)
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Returns only entries whose status is "RECEIVED" in the date range, converted to SMSReply
        ''' objects that keep message_id for MarkAsPolled.
        ''' </summary>
        Public Function Poll(ByRef outReplies As List(Of SMSReply), ByRef outError As String, _
                            ByVal FromDate As Date, ByVal ToDate As Date) As Boolean

            Dim ja As New JSONParser.JSONArray
            If Not Owner.GetMessagesBetween(ja, outError, FromDate, ToDate) Then Return False
            outReplies = New List(Of SMSReply)
            For i As Integer = 0 To ja.Count - 1
                Dim jo As JSONParser.JSONObject = ja(i).ObjVal
                If jo.GetValue("status", "") = "RECEIVED" Then
                    outReplies.Add(New SMSReply(CInt(jo.GetValue("received_timestamp", "")), jo.GetValue("from", ""), jo.GetValue("body", ""), jo.GetValue("message_id", "")))
                End If
            Next
            Return True

        End Function

        ''' <summary>
        ''' Sends one PUT per reply. Each reply that succeeds is removed from the caller's list, so
        ''' after the call the list holds only the replies that still need marking.
        ''' </summary>
        Public Function MarkAsPolled(ByRef Replies As List(Of SMSReply), ByRef outError As String) As Boolean

            Dim Errors As String = ""
            Dim Result As Boolean = True
            ' Walking backwards keeps RemoveAt from shifting the items that have not been visited
            ' yet.
            For i As Integer = Replies.Count - 1 To 0 Step -1
                Dim hRequest As HttpWebRequest = Owner.CreateRequestPut("" & Replies(i).MessageId)
                Dim jr As JSONParser.JSONObject = Nothing
                Dim ErrorText As String = ""
                If ClickSend.GetResponse(hRequest, jr, ErrorText) Then
                    Replies.RemoveAt(i)
                Else
                    ' A failure does not stop the loop; the error texts are joined with line
                    ' feeds, and the overall result becomes False.
                    Errors = Errors & If(Errors = "", "", vbLf) & ErrorText
                    Result = False
                End If
            Next
            outError = Errors
            Return Result

        End Function

        ''' <summary>
        ''' One PUT marks every reply at once; the reply body is ignored beyond success or failure.
        ''' </summary>
        Public Function MarkAllAsPolled(ByRef outError As String) As Boolean

            Dim hRequest As HttpWebRequest = Owner.CreateRequestPut("")
            Dim jr As JSONParser.JSONObject = Nothing
            If Not ClickSend.GetResponse(hRequest, jr, outError) Then Return False
            Return True

        End Function

    End Class

    ''' <summary>
    ''' Describes one message the server did not accept, as built by AnalyseSendResponse.
    ''' </summary>
    Public Class SMSResult

        Public Status As String
        Public Recipient As String
        Public Message As String

        ''' <summary>
        ''' Counts parts by text length. Up to 160 characters is one part; longer texts use 153 per
        ''' part, rounded up. For example, 306 gives 2 and 320 gives 3 (320/153 = 2.09, truncated to
        ''' 2, plus 1).
        ''' </summary>
        Public Function UsageCount() As Integer
            Const mSize As Integer = 153
            If Me.Message.Length > 160 Then
                If Me.Message.Length Mod mSize = 0 Then
                    Return CInt((Me.Message.Length / mSize))
                Else
                    Return CInt(Math.Truncate(CSng((Me.Message.Length / mSize))) + 1)
                End If
            Else
                Return 1
            End If
        End Function

    End Class

    ''' <summary>
    ''' An outgoing message whose recipient and text are normalised on construction, with UsageCount
    ''' worked out from the cleaned text.
    ''' </summary>
    Public Class SMSMessage

        Public Recipient As String
        Public Message As String
        Public UsageCount As Integer

        Public Sub New(ByVal Recipient As String, ByVal Message As String)

            ' "+" signs are stripped from the recipient, as in SendFromMobileNumber.
            Dim Recip As String = Recipient.Replace("+", "")

            Dim UnCommitted As String = Message
            UnCommitted = UnCommitted.Replace(vbLf, "")
            UnCommitted = UnCommitted.Replace(vbCr, "")
            UnCommitted = UnCommitted.Replace("", "")
            UnCommitted = UnCommitted.Replace("", "")

            ' Dropping line breaks and non-ASCII characters before counting means UsageCount
            ' reflects the text that is actually sent.
            UnCommitted = RemoveNonAscii(UnCommitted)

            Dim sm_length As Single

            ' Uses the same length rule as SMSResult.UsageCount: 161 characters gives 161/153 =
            ' 1.05, truncated to 1, plus 1, which is 2 parts.
            Me.UsageCount = 1
            If UnCommitted.Length > 160 Then

                If UnCommitted.Length Mod 153 = 0 Then
                    Me.UsageCount = CInt(UnCommitted.Length / 153)
                Else
                    sm_length = CSng(UnCommitted.Length / 153)
                    Me.UsageCount = CInt(Math.Truncate(sm_length) + 1)
                End If

            End If

            UnCommitted = UnCommitted.Replace("’", "'")
            UnCommitted = UnCommitted.Replace("“", """")
            UnCommitted = UnCommitted.Replace("”", """")
            UnCommitted = UnCommitted.Replace("‘", "'")

            Me.Recipient = Recip
            Me.Message = UnCommitted

        End Sub

        ''' <summary>
        ''' Re-encodes the text to ASCII with an empty replacement fallback, so any character
        ''' outside ASCII is dropped rather than turned into "?"; for example "café" becomes "caf".
        ''' </summary>
        Private Function RemoveNonAscii(ByVal text As String) As String
            Return System.Text.Encoding.ASCII.GetString( _
                    System.Text.Encoding.Convert(Encoding.UTF8, _
                    System.Text.Encoding.GetEncoding(System.Text.Encoding.ASCII.EncodingName, _
                    New System.Text.EncoderReplacementFallback(String.Empty), _
                    New System.Text.DecoderExceptionFallback()), _
                    System.Text.Encoding.UTF8.GetBytes(text)))
        End Function

    End Class

    ''' <summary>
    ''' A received reply, with its time converted to local time and null strings replaced by empty
    ''' ones.
    ''' </summary>
    Public Class SMSReply

        Public [Date] As Date
        Public From As String
        Public Body As String
        Public MessageId As String

        Public Sub New(ByVal UnixTime As Integer, ByVal From As String, ByVal Body As String, ByVal MessageId As String)

            Dim dt As New Date(1970, 1, 1, 0, 0, 0)
            ' The 1970 base date has Unspecified kind, which ToLocalTime treats as UTC, so adding
            ' the Unix seconds and converting gives the local receive time.
            Me.Date = dt.AddSeconds(UnixTime).ToLocalTime
            Me.From = If(From Is Nothing, "", From)
            Me.Body = If(Body Is Nothing, "", Body)
            Me.MessageId = If(MessageId Is Nothing, "", MessageId)

        End Sub

    End Class

    ''' <summary>
    ''' A sub-user account as returned by AccountsDetail.List and Create.
    ''' </summary>
    Public Class _Account

        Public Id As Long
        Public Username As String
        Public APIKey As String

        Public Sub New(ByVal Id As Long, ByVal Username As String, ByVal APIKey As String)
            Me.Id = Id
            Me.Username = Username
            Me.APIKey = APIKey
        End Sub
    End Class

    ''' <summary>
    ''' One entry of daily usage, filled from the user_id, username and usage fields.
    ''' </summary>
    Public Class _Usage

        Public Id As Long
        Public Username As String
        Public Usage As Integer

        Public Sub New(ByVal Id As Long, ByVal Username As String, ByVal Usage As Integer)
            Me.Id = Id
            Me.Username = Username
            Me.Usage = Usage
        End Sub
    End Class

    ''' <summary>
    ''' One message history entry; like SMSReply, it converts Unix seconds to local time and stores
    ''' empty strings instead of Nothing.
    ''' </summary>
    Public Class _History

        Public [Date] As Date
        Public From As String
        Public [To] As String
        Public Body As String
        Public Status As String
        Public Username As String

        Public Sub New(ByVal UnixTime As Integer, ByVal From As String, ByVal [To] As String, ByVal Body As String, _
                       ByVal Status As String, ByVal Username As String)

            Dim dt As New Date(1970, 1, 1, 0, 0, 0)
            ' The same conversion as SMSReply: Unix seconds are added to the 1970 base, read as
            ' UTC, and converted to local time.
            Me.Date = dt.AddSeconds(UnixTime).ToLocalTime
            Me.From = If(From Is Nothing, "", From)
            Me.To = If([To] Is Nothing, "", [To])
            Me.Body = If(Body Is Nothing, "", Body)
            Me.Status = If(Status Is Nothing, "", Status)
            Me.Username = If(Username Is Nothing, "", Username)

        End Sub

    End Class

End Class
End Namespace
