Imports System.Net
Imports System.IO

Namespace WelroDex.PushNotifications
' left out of the build: nothing uses it (pushes go through clsPushNotificationsFirebaseV1), and its reply type MessageResult and GZipDecompressString stand nowhere
#If False Then
''' <summary>
''' Posts a JSON message for a list of device tokens to the cloud messaging send endpoint, and can
''' also write to the Windows event log.
''' </summary>
Public Class clsPushNotificationsLegacyAPI
    Implements IPushNotificationService

#Region "JSON CLASSES"

    Public Class Notification
        Public title As String
        Public text As String
        Public click_action As String = "FCM_PLUGIN_ACTIVITY"
        Public icon As String = "fcm_push_icon" '<----- THIS ID WITHOUT THE .png EXTENSION MUST MATCH THE RESOURCE RAW VALUE ON THE APP INCLUDED IN ITS PLUGIN
    End Class

    ''' <summary>
    ''' Field names stay lowercase with underscores because they become the JSON keys of the
    ''' request.
    ''' </summary>
    Public Class Message
        Public registration_ids As String() '<--- LIST OF USER DEVICE TOKENS
        Public notification As Notification
        Public data
    End Class

#End Region

#Region "FIELDS"

    Public FireBasePushNotificationsURL As String = "https://fcm.googleapis.com/fcm/send"
    Public SERVER_FIREBASE_KEY As String = "<FIREBASE_SERVER_KEY>"

#End Region

    Private Sub Log(ByVal data As Object)

        Dim oMsg As String
        Dim sSource As String
        Dim sMachine As String
        Dim sLog As String

        sSource = My.Application.Info.Description & " WEBSERVICE"
        sMachine = "."
        sLog = "Application"

        Dim _EventLog As EventLog

        ' The source is registered on first use only, which needs administrative rights; later
        ' calls reuse it.
        If EventLog.SourceExists(sSource, sMachine) = False Then
            EventLog.CreateEventSource(sSource, sLog)
        End If

        _EventLog = New EventLog(sLog, sMachine, sSource)

        oMsg = ""

        ' Only a List(Of String) is joined, and every item gets a trailing separator, so {"a","b"}
        ' becomes "a, b, ".
        If TypeOf data Is List(Of String) Then

            For Each item As Object In data

                oMsg = CStr(oMsg & item & ", ")

            Next

        Else

            oMsg = CStr(data)

        End If

        ' The match ignores case; kiosk-exit messages are written once as Error and skip the
        ' Information entry.
        If oMsg.ToUpper.Contains("FULLKIOSKEXIT") Then
            _EventLog.WriteEntry(oMsg, EventLogEntryType.Error)
            Exit Sub
        End If


        _EventLog.WriteEntry(oMsg, EventLogEntryType.Information)

    End Sub


    Public Function SendPushNotifications(ByRef outError As String, ByRef failedDeviceList As List(Of String), ByVal msgData As PushNotificationData) As Boolean Implements IPushNotificationService.SendPushNotifications

        Dim request As WebRequest = Nothing
        Dim responseStream As Stream = Nothing
        Dim response As WebResponse = Nothing

        Try

            Dim MyMessage As New Message
            Dim MyNotification As New Notification

            MyMessage.registration_ids = msgData.deviceFirebaseTokens '<---- ID OF MY DEVICE (TOKEN IS GENERATED AND STORED IN LOCAL STORAGE AUTOMATICALLY IN THE WEB APP index.html)

            MyNotification.title = msgData.title

            MyNotification.text = msgData.body

            MyMessage.notification = MyNotification

            MyMessage.data = msgData.data

            Dim oLanguageMessage As Object = JSONUtils.JSON_Serialise(MyMessage) '<--- JSON ENCODED MY-MESSAGE OBJECT (GOOGLE MESSAGE)

            '  Create the request 
            request = WebRequest.Create(FireBasePushNotificationsURL) 'FIREBASE URL


            '  Set up our timeout for 10 seconds
            request.Method = "POST"
            ' Milliseconds, so 10 seconds.
            request.Timeout = 10000
            request.ContentType = "application/json"
            request.Headers.Add(String.Concat("Authorization:key=", SERVER_FIREBASE_KEY))

            'NOTE: use application/json For JSON, and, don't use ascii, but utf8

            '  Get the byte array of our query string to send in the POST

            Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(oLanguageMessage) '<--- ENCODE INTO BINARY IN UTF8 FORMAT

            '  Write out our body of the form
            responseStream = request.GetRequestStream()
            ' The body must be fully written and closed before GetResponse sends the request.
            responseStream.Write(byteArray, 0, byteArray.Length)
            responseStream.Close()

            '  Get our request
            response = request.GetResponse()

            '  Get the status code
            Select Case CType(response, HttpWebResponse).StatusCode

                Case HttpStatusCode.OK

                    ' The reply body is gzip-decompressed before deserialising, and the result is
                    ' not used further.
                    Dim MyResponseObject = JSONUtils.JSON_Deserialise(GZipDecompressString(New StreamReader(response.GetResponseStream()).ReadToEnd()), GetType(MessageResult))

                Case Else

            End Select

            ' Returns True whenever no exception occurred, whatever the status code.
            Return True

        Catch ex As Exception
            Throw
        Finally
            '  Close
            If Not responseStream Is Nothing Then responseStream.Close()
            If Not response Is Nothing Then response.Close()
        End Try

    End Function

End Class
#End If
End Namespace
