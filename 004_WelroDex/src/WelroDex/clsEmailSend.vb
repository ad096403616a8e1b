' Builds and sends one HTML mail message from the public fields a caller sets. The caller fills
' the address, subject, body and attachment fields, then calls SendEmail. SendEmail calls
' BuildEmailMessage to turn those fields into a MailMessage, picks the testing or live SMTP client
' through UsingTestingServer, and sends. BuildEmailMessage passes each recipient string to
' ReadInAddress and keeps each streamed attachment's MemoryStream in attachmentStreams, which
' SendEmail disposes after a successful send. cmimeContainer holds in-memory attachments as bytes,
' converting bitmaps and strings when it is constructed.
Imports System.Net.Mail
Imports System.Net.Mime
Namespace WelroDex
Partial Public Class clsEmailSend
#Region "Publicly declared variables for from, to, cc, bcc, message and attachments, as well as subject lines"
    ''' <summary>
    ''' Used only for the reply headers; BuildEmailMessage never makes it the From address.
    ''' </summary>
    Public fromEmail As String = ""
    ''' <summary>
    ''' Each recipient field is one string holding a list; BuildEmailMessage normalizes its
    ''' separators and ReadInAddress splits it. In debug mode toEmail only appears in the body.
    ''' </summary>
    Public toEmail As String = ""
    Public ccEmail As String = ""
    Public bccEmail As String = ""
    Public emailBody As String = ""
    ''' <summary>
    ''' Paths of files on disk, each added as its own Attachment; a path that cannot be opened
    ''' throws while the message is built.
    ''' </summary>
    Public emailAttachments As List(Of String) = New List(Of String)
    Public subject As String = ""
    ''' <summary>
    ''' In-memory attachments keyed by a caller-chosen string; the SortedList yields them in key
    ''' order, and adding a duplicate key throws.
    ''' </summary>
    Public streamedAttachments As SortedList(Of String, cmimeContainer) = New SortedList(Of String, cmimeContainer)
    Public sendAsNoReply As Boolean = False
    ''' <summary>
    ''' When True, the message goes only to debugEmailAddForSend and the real To list is written
    ''' into the body.
    ''' </summary>
    Public debugMode As Boolean = False
    Public debugEmailAddForSend As String = ""
    Public noReplayEmail As String = StringTable.StringTable.GetMessageText(6004)
    Public Enum eMimeType
        CSVString
        Image
        ByteArray
    End Enum
    Public Class cmimeContainer
        Public FileName As String
        Public AttachmentType As eMimeType
        Public Item() As Byte
        ''' <summary>
        ''' Encodes the bitmap as JPEG into a memory stream and returns the stream's bytes; the
        ''' Finally disposes the stream even when Save throws.
        ''' </summary>
        Public Shared Function ConvertBitMapToByteArray(Item As Bitmap) As Byte()
            Dim ms As New System.IO.MemoryStream
            Try
                Item.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                Return ms.ToArray
            Finally
                If Not ms Is Nothing Then
                    ms.Dispose()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Converts Item to bytes by AttachmentType: Image expects a Bitmap, CSVString expects a
        ''' string encoded as UTF-8, and anything else expects a Byte array used as is. A mismatched
        ''' object makes the cast throw. For example, the CSVString "a,b" becomes the three bytes
        ''' 97, 44, 98.
        ''' </summary>
        Public Sub New(FilenameToUse As String, AttachmentType As eMimeType, Item As Object)
            Me.FileName = ""
            Me.AttachmentType = eMimeType.CSVString
            Me.Item = Nothing
            Me.FileName = FilenameToUse
            Me.AttachmentType = AttachmentType
            Select Case AttachmentType
                Case eMimeType.Image
                    Me.Item = ConvertBitMapToByteArray(CType(Item, Bitmap))
                Case eMimeType.CSVString
                    Me.Item = System.Text.Encoding.UTF8.GetBytes(CStr(Item))
                Case Else
                    Me.Item = CType(Item, Byte())
            End Select
        End Sub
        ''' <summary>
        ''' An empty container; BuildEmailMessage skips it until both FileName and Item are set.
        ''' </summary>
        Public Sub New()
            Me.FileName = ""
            Me.AttachmentType = eMimeType.CSVString
            Me.Item = Nothing

        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Live and testing server settings are read once per instance, when the object is created.
    ''' </summary>
    Dim smtpHost As String = StringTable.StringTable.GetMessageText(638170)
    Dim smtpPort As Integer = 587
    Dim smtpUserName As String = StringTable.StringTable.GetMessageText(638208)
    Dim smtpPassword As String = StringTable.StringTable.GetMessageText(638224)

    Dim testSmtpHost As String = StringTable.StringTable.GetMessageText(638366)
    Dim testSmtpPort As Integer = 587
    Dim testSmtpUserName As String = StringTable.StringTable.GetMessageText(638418)
    Dim testSmtpPassword As String = StringTable.StringTable.GetMessageText(638450)
    ''' <summary>
    ''' 30000 milliseconds, so a send waits up to 30 seconds; the timeout, SSL and
    ''' explicit-credential settings apply to both clients.
    ''' </summary>
    Dim smtpTimeout As Integer = 30000
    Dim smtpEnableSsl As Boolean = True
    Dim smtpUseDefaultCredentials As Boolean = False

    ''' <summary>
    ''' Filled by BuildEmailMessage; SendEmail disposes these streams only after a send that
    ''' succeeds.
    ''' </summary>
    Private attachmentStreams As New List(Of System.IO.MemoryStream)

#Region "3rd Thing Sets up the SMTP server"

    ''' <summary>
    ''' The two client builders differ only in host, port and credentials.
    ''' </summary>
    Private Function GetLiveSmtpClient() As System.Net.Mail.SmtpClient
        Dim smtpClient As New SmtpClient(smtpHost, smtpPort)
        Dim credentials = New System.Net.NetworkCredential(smtpUserName, smtpPassword)

        With smtpClient
            .Port = smtpPort
            .Timeout = smtpTimeout
            .EnableSsl = smtpEnableSsl
            .UseDefaultCredentials = smtpUseDefaultCredentials
            .Credentials = credentials
        End With

        Return smtpClient
    End Function

    Private Function GetTestingSmtpClient() As System.Net.Mail.SmtpClient
        Dim smtpClient As New SmtpClient(testSmtpHost, testSmtpPort)
        Dim credentials = New System.Net.NetworkCredential(testSmtpUserName, testSmtpPassword)

        With smtpClient
            .Port = testSmtpPort
            .Timeout = smtpTimeout
            .EnableSsl = smtpEnableSsl
            .UseDefaultCredentials = smtpUseDefaultCredentials
            .Credentials = credentials
        End With

        Return smtpClient

    End Function
#End Region

#Region "5th Thing Checks whether or not we are to use a testing server"

    ''' <summary>
    ''' Reads an environment variable first. Only when it is empty or missing does it fall back to a
    ''' trimmed app setting, and then to a fixed default text. The result is True only when the
    ''' chosen value equals one fixed text exactly, case included; the environment value is compared
    ''' untrimmed. Any exception yields False, so the live server is the fallback.
    ''' </summary>
    Public Function UsingTestingServer() As Boolean
        Dim isTestingServer As Boolean = False

        Try
            Dim str As String = System.Environment.GetEnvironmentVariable(StringTable.StringTable.GetMessageText(638938))
            If String.IsNullOrEmpty(str) Then
                str = System.Configuration.ConfigurationManager.AppSettings.Item(StringTable.StringTable.GetMessageText(638958))
                If Not String.IsNullOrEmpty(str) Then
                    str = str.Trim
                Else
                    str = StringTable.StringTable.GetMessageText(638978)
                End If

            End If
            isTestingServer = (str = StringTable.StringTable.GetMessageText(638990))

        Catch
            isTestingServer = False
        End Try

        Return isTestingServer
    End Function

#End Region

#Region "Build Email Message"


    ''' <summary>
    ''' Works in this order: subject, file attachments, streamed attachments, recipients or debug
    ''' address, footer, reply headers, From, then body. Each call appends to attachmentStreams, so
    ''' building twice keeps both sets of streams.
    ''' </summary>
    Public Function BuildEmailMessage() As System.Net.Mail.MailMessage
        Dim mailMsg As MailMessage
        Dim fromAddress As String
        Dim body As String = emailBody

        mailMsg = New MailMessage With {
                .Subject = subject
            }

        'SET THE FILE ATTACHMENTS
        If Not emailAttachments Is Nothing Then
            For Each s As String In emailAttachments
                Dim attachment As System.Net.Mail.Attachment
                attachment = New System.Net.Mail.Attachment(s)
                mailMsg.Attachments.Add(attachment)
            Next
        End If

        'SET THE STREAMED ATTACHMENTS
        If Not streamedAttachments Is Nothing Then
            If streamedAttachments.Count > 0 Then
                For Each container As cmimeContainer In streamedAttachments.Values
                    ' Containers without a file name or without bytes are skipped silently.
                    If Not container.FileName = "" Then
                        If Not container.Item Is Nothing Then
                            Dim ms As New System.IO.MemoryStream
                            ms.Write(container.Item, 0, container.Item.Length)
                            ' After Write the stream's position is at its end, so it is rewound
                            ' for the Attachment to read from the first byte.
                            ms.Seek(0, System.IO.SeekOrigin.Begin)
                            ' Every streamed attachment gets the same media type whatever its
                            ' AttachmentType; only the name differs.
                            Dim ct As New ContentType With {
                                    .MediaType = StringTable.StringTable.GetMessageText(638482),
                                    .Name = container.FileName
                                }
                            Dim attachment As New System.Net.Mail.Attachment(ms, ct)
                            mailMsg.Attachments.Add(attachment)
                            attachmentStreams.Add(ms)
                        End If
                    End If
                Next
            End If
        End If

        If debugMode Then
            If debugEmailAddForSend = "" Then
                ' The default is stored back into the field, so later builds on this instance
                ' reuse it.
                debugEmailAddForSend = StringTable.StringTable.GetMessageText(12578)
            End If
            mailMsg.To.Add(debugEmailAddForSend)
            ' The prefix and footer go on a local copy, so emailBody itself is left as set.
            body = StringTable.StringTable.GetMessageText(638534) & toEmail & StringTable.StringTable.GetMessageText(70422) & body
        Else
            'SET TO ADDRESS
            Dim toStr As String = toEmail.Replace(StringTable.StringTable.GetMessageText(21468), StringTable.StringTable.GetMessageText(33868))
            ' The Replace rewrites one separator text into the one ReadInAddress splits on, so
            ' lists may use either separator.
            Call ReadInAddress(mailMsg, toStr, RecipientKind.ToAddress)

            'SET CC ADDRESS
            Dim ccStr As String = ccEmail.Replace(StringTable.StringTable.GetMessageText(21468), StringTable.StringTable.GetMessageText(33868))
            Call ReadInAddress(mailMsg, ccStr, RecipientKind.CCAddress)

            'SET BBC ADDRESS
            Dim bccStr As String = bccEmail.Replace(StringTable.StringTable.GetMessageText(21468), StringTable.StringTable.GetMessageText(33868))
            Call ReadInAddress(mailMsg, bccStr, RecipientKind.BBCAddress)
        End If

        ' The footer is appended after the debug prefix, so in debug mode the body reads prefix,
        ' original body, footer.
        body &= GetNoReplyFooter()

        'SET THE HEADERS
        If Not fromEmail = "" Then
            ' The reply headers carry the caller's address only when it is set and differs from
            ' the no-reply address.
            If Not fromEmail = noReplayEmail Then
                mailMsg.Headers.Add(StringTable.StringTable.GetMessageText(638614), fromEmail)
                mailMsg.Headers.Add(StringTable.StringTable.GetMessageText(497446), fromEmail)
                mailMsg.Headers.Add(StringTable.StringTable.GetMessageText(638640), fromEmail)
            End If
        End If

        'SET THE FROM ADDRESS
        fromAddress = fromEmail
        ' Both branches leave fromAddress equal to noReplayEmail, so From is always the no-reply
        ' address.
        If Not fromAddress = noReplayEmail Then
            fromAddress = noReplayEmail
        End If
        Dim fromMail As New MailAddress(fromAddress)
        mailMsg.From = fromMail

        'SET THE MESSAGE BODY
        mailMsg.Body = body

        'SET THE IS HTML FORMAT TRUE
        mailMsg.IsBodyHtml = True

        Return mailMsg

    End Function


    Private Function GetNoReplyFooter() As String
        Dim tmp As String = ""
        ' When sendAsNoReply is False the footer is empty and the body is unchanged.
        If sendAsNoReply Then
            tmp = StringTable.StringTable.GetMessageText(6054) & StringTable.StringTable.GetMessageText(6192) & StringTable.StringTable.GetMessageText(6334) & StringTable.StringTable.GetMessageText(638660) & StringTable.StringTable.GetMessageText(6670)
        End If
        Return tmp
    End Function
#End Region

#Region "SendEmail"

    Public Function SendEmail() As Boolean
        Dim RetVal As Boolean = False

        ' Building runs outside the Try, so a malformed address or an unreadable attachment file
        ' throws to the caller instead of returning False.
        Dim mail As MailMessage = BuildEmailMessage()
        Dim smtpMail As SmtpClient
        If UsingTestingServer() Then
            smtpMail = GetTestingSmtpClient()
        Else
            smtpMail = GetLiveSmtpClient()
        End If

        ' Any send failure is caught and reported only as False.
        Try
            smtpMail.Send(mail)

            For Each ms As System.IO.MemoryStream In attachmentStreams
                ms.Dispose()
            Next
            RetVal = True
        Catch ex As Exception
            RetVal = False
        Finally
            mail.Dispose()
            smtpMail.Dispose()
        End Try

        Return RetVal
    End Function
#End Region

#Region "Read in the attached address for to / cc / bcc"

    Private Sub ReadInAddress(ByRef Message As MailMessage, ByVal AddStr As String, ByVal RecieveType As RecipientKind)
        ' Splits on one separator text. Empty entries from doubled or trailing separators are
        ' dropped after trimming.
        Dim Arr() As String = Split(AddStr, StringTable.StringTable.GetMessageText(33868))
        Dim UBnd As Integer = Arr.Length - 1

        Dim i As Integer = 0
        Dim t As String

        Do While i <= UBnd
            t = Arr(i).Trim
            If Not t = "" Then
                ' Entries lacking one marker text are skipped without notice. An entry that
                ' contains the marker but is still malformed makes the MailAddress constructor
                ' throw.
                If t.Contains(StringTable.StringTable.GetMessageText(105506)) Then
                    Dim NewMail As MailAddress
                    NewMail = New MailAddress(t)

                    Select Case RecieveType
                        Case RecipientKind.ToAddress
                            ' Contains compares MailAddress values, so an address listed twice is
                            ' added once to that list. The same address can still appear in both
                            ' To and CC.
                            If Not Message.To.Contains(NewMail) Then
                                Message.To.Add(NewMail)
                            End If
                        Case RecipientKind.CCAddress
                            If Not Message.CC.Contains(NewMail) Then
                                Message.CC.Add(NewMail)
                            End If
                        Case RecipientKind.BBCAddress
                            If Not Message.Bcc.Contains(NewMail) Then
                                Message.Bcc.Add(NewMail)
                            End If
                        Case Else
                    End Select
                End If
            End If

            i += 1
        Loop
    End Sub

#End Region

    ''' <summary>Which list of the message an address goes in.</summary>
    Private Enum RecipientKind
        ToAddress
        CCAddress
        BBCAddress
    End Enum

End Class
End Namespace
