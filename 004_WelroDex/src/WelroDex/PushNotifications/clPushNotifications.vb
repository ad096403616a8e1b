' Builds a push-notification record, keeps it in sync with a database record class and posts it to
' a server as JSON. SaveNewMsgToLocalSQL fills the fields and adds one send-to group per target
' before calling DoNotificationWork. MapSQLToJS copies a database record and its group rows into
' this shape. Update serialises the whole object and reports whether the server answered 200.
' Every method writes to the same public fields and the SendTo list.
Imports System.Net
Imports ObsaTo

Namespace WelroDex.PushNotifications
    <Serializable()>
    Public Class clPushNotifications

        ''' <summary>
        ''' All fields are strings, including times and the HasObject flag, so the serialised JSON
        ''' carries them as text.
        ''' </summary>
        Public PushNotificationID As String
        Public SiteCode As String
        Public SiteCodeNoteId As String
        Public Title As String
        Public Body As String
        Public HasObject As String
        Public ObjectAsJson As String
        Public DelayUntil_UTC As String
        Public WhenCreated As String
        Public WhoCreated As String
        Public WhenSent As String
        Public WhenSent_UTC As String
        Public ExpiresOn As String
        Public Action As UpdateActions

        ''' <summary>
        ''' Created in the constructor; SaveNewMsgToLocalSQL appends to it without clearing, so
        ''' calling it twice on one instance keeps the earlier groups.
        ''' </summary>
        Public SendTo As List(Of clSendToGroups)
        ''' <summary>
        ''' For Dept and Staff, ListOfStaffCodesorDepts must not be Nothing because its Count is
        ''' read. An empty list adds no groups but still calls DoNotificationWork. A PushToListType
        ''' outside the three cases does nothing after the fields are set.
        ''' </summary>
        Public Sub SaveNewMsgToLocalSQL(ByVal SiteCode As String, _
                                        ByVal PushToListType As ePushWhat, _
                                        ByVal Title As String, _
                                        ByVal Body As String, _
                                        ByVal ListOfStaffCodesorDepts As List(Of String), _
                                        ByVal ExpiryDate As Date)

            'at this point need to create a local push notification so we can save the code to the sqlDB
            Action = UpdateActions.Update
            Me.Body = Body
            Me.Title = Title
            Me.HasObject = "N"
            Me.ObjectAsJson = ""
            ' Date is converted implicitly to a String here, so its text follows the current
            ' culture's date format.
            Me.ExpiresOn = ExpiryDate
            ' Set one day in the past, in UTC, so the delay time has already passed when the
            ' record is created.
            Me.DelayUntil_UTC = Now.AddDays(-1).ToUniversalTime
            Me.SiteCode = SiteCode
            ' Two messages built within the same second get the same id.
            Me.SiteCodeNoteId = MakeSiteId()

            Select Case PushToListType
                Case ePushWhat.Site
                    Dim NewSendToGroup As New clSendToGroups
                    ' The group is added to the list before its fields are set; because it is a
                    ' reference, the fields set below still show in SendTo.
                    SendTo.Add(NewSendToGroup)
                    NewSendToGroup.SiteCode = SiteCode
                    NewSendToGroup.SendToGroupType = ePushWhat.Site
                    ' A site-wide push uses the site code itself as the group string, giving
                    ' exactly one group.
                    NewSendToGroup.SendToGroupString = SiteCode
                    DoNotificationWork(Me)
                Case ePushWhat.Dept
                    ' Each entry becomes its own group, so three department codes give three
                    ' groups sharing this SiteCode.
                    For i = 0 To ListOfStaffCodesorDepts.Count - 1
                        Dim NewSendToGroup As New clSendToGroups
                        SendTo.Add(NewSendToGroup)
                        NewSendToGroup.SiteCode = SiteCode
                        NewSendToGroup.SendToGroupType = ePushWhat.Dept
                        NewSendToGroup.SendToGroupString = ListOfStaffCodesorDepts(i)
                    Next
                    DoNotificationWork(Me)
                Case ePushWhat.Staff
                    For i = 0 To ListOfStaffCodesorDepts.Count - 1
                        Dim NewSendToGroup As New clSendToGroups
                        SendTo.Add(NewSendToGroup)
                        NewSendToGroup.SiteCode = SiteCode
                        NewSendToGroup.SendToGroupType = ePushWhat.Staff
                        NewSendToGroup.SendToGroupString = ListOfStaffCodesorDepts(i)
                    Next
                    DoNotificationWork(Me)
            End Select
        End Sub
        ''' <summary>
        ''' Holds a target note with the device ids it goes to.
        ''' </summary>
        Class clSendNote
            Public SiteCode As String
            Public SitenoteId As String
            Public Title As String
            Public Body As String

            Public DeviceList As List(Of String)
            ''' <summary>
            ''' DeviceList is created here so callers can Add to it straight away.
            ''' </summary>
            Public Sub New()
                DeviceList = New List(Of String)
            End Sub

        End Class

        ''' <summary>
        ''' The numbers are explicit; they are copied as SendToGroupType on each group.
        ''' </summary>
        Public Enum ePushWhat
            Site = 0
            Dept = 1
            Staff = 2
        End Enum

        ''' <summary>
        ''' Every string starts as "" rather than Nothing, so a fresh object serialises with empty
        ''' strings. SendTo is created so SaveNewMsgToLocalSQL can add to it.
        ''' </summary>
        Public Sub New()
            SendTo = New List(Of clSendToGroups)
            Me.PushNotificationID = ""
            Me.SiteCode = ""
            Me.SiteCodeNoteId = ""
            Me.Title = ""
            Me.Body = ""
            Me.HasObject = "N"
            Me.ObjectAsJson = ""
            Me.DelayUntil_UTC = ""
            Me.WhenCreated = ""
            Me.WhoCreated = ""
            Me.WhenSent = ""
            Me.WhenSent_UTC = ""
            Me.ExpiresOn = ""
            ' Action is the only field MapSQLToJS leaves alone, so this default stays after
            ' mapping.
            Me.Action = UpdateActions.Update
        End Sub
        Public Function MakeSiteId() As String
            ' Uses local time at one-second resolution, giving a 14-digit string of year, month,
            ' day, hour, minute and second.
            Return Format(Now, "yyyyMMddHHmmss")
        End Function
        ''' <summary>
        ''' SendToObject must not be Nothing because it is iterated.
        ''' </summary>
        Public Sub MapSQLToJS(ByVal FromObject As cls_v2_PushNotifications, ByVal SendToObject As List(Of cls_v2_SendToGroups))
            Me.SiteCode = FromObject.SiteCode
            Me.Body = FromObject.Body
            Me.DelayUntil_UTC = FromObject.DelayUntil_UTC
            Me.ExpiresOn = FromObject.ExpiresOn
            Me.HasObject = FromObject.HasObject
            Me.ObjectAsJson = FromObject.ObjectAsJson
            Me.PushNotificationID = FromObject.PushNotificationID
            ' The list is replaced rather than appended to, so groups from an earlier call or from
            ' SaveNewMsgToLocalSQL are dropped.
            Me.SendTo = New List(Of clSendToGroups)
            Me.SiteCodeNoteId = FromObject.SiteCodeNoteId
            Me.Title = FromObject.Title
            Me.WhenCreated = FromObject.WhenCreated
            Me.WhenSent = FromObject.WhenSent
            Me.WhenSent_UTC = FromObject.WhenSent_UTC
            Me.WhoCreated = FromObject.WhoCreated

            ' Each database group row becomes one clSendToGroups with the same ids and strings;
            ' the row order is kept.
            For Each mySendTo In SendToObject
                Dim newSendTo As New clSendToGroups
                SendTo.Add(newSendTo)
                newSendTo.PushNotificationsID = mySendTo.PushNotificationsID
                newSendTo.SendToGroupID = mySendTo.SendToGroupID
                newSendTo.SendToGroupString = mySendTo.SendToGroupString
                newSendTo.SendToGroupType = mySendTo.SendToGroupType
                newSendTo.SiteCode = mySendTo.SiteCode
                newSendTo.SiteCodeNoteId = mySendTo.SiteCodeNoteId
            Next
        End Sub
        ' left out of the build: nothing calls it, and it writes the ids that the record classes keep read-only
#If False Then
        Public Sub MapJSToSQL(ByRef ToObject As cls_v2_PushNotifications, ByRef SendToObject As List(Of cls_v2_SendToGroups), ByVal SqlC As clsSqlConnection)
            With ToObject
                .SiteCode = Me.SiteCode
                .Body = Me.Body
                .DelayUntil_UTC = Me.DelayUntil_UTC
                .ExpiresOn = Me.ExpiresOn
                .HasObject = Me.HasObject
                .ObjectAsJson = Me.ObjectAsJson
                .PushNotificationID = Me.PushNotificationID
                .SiteCodeNoteId = Me.SiteCodeNoteId
                .Title = Me.Title
                .WhenCreated = Me.WhenCreated
                .WhenSent = Me.WhenSent
                .WhenSent_UTC = Me.WhenSent_UTC
                .WhoCreated = Me.WhoCreated

            End With

            For Each mySendTo In SendTo
                Dim newSendTo As New cls_v2_SendToGroups(SqlC.Connection, "", "", False)
                SendToObject.Add(newSendTo)
                newSendTo.PushNotificationsID = mySendTo.PushNotificationsID
                newSendTo.SendToGroupID = mySendTo.SendToGroupID
                newSendTo.SendToGroupString = mySendTo.SendToGroupString
                newSendTo.SendToGroupType = mySendTo.SendToGroupType
                newSendTo.SiteCode = mySendTo.SiteCode
                newSendTo.SiteCodeNoteId = mySendTo.SiteCodeNoteId
            Next
        End Sub
#End If
        ''' <summary>
        ''' Returns True only when the whole POST succeeds with status 200; any exception on the way
        ''' returns False.
        ''' </summary>
        Public Function Update(ByVal ToServer As String) As Boolean
            Try
                Dim Res As Boolean = True
                Dim userpass As String = "USERNAME:PASSWORD"
                Dim encodedData As Byte()
                Dim Page As String = "UpdatePushNotifications_v2.aspx"
                ' The page name is appended directly, so ToServer must already end with a slash.
                Dim ServerPage As String = ToServer & Page
                Dim request As HttpWebRequest = DirectCast(HttpWebRequest.Create(ServerPage), HttpWebRequest)
                request.Method = "POST"
                Dim cJSON As String = ""

                Try
                    ' If serialisation fails the error is swallowed and cJSON stays "", so an
                    ' empty body with ContentLength 0 is still posted.
                    cJSON = JSONUtils.JSON_Serialise(Me) ' his converts it into a string
                Catch ex As Exception

                End Try
                encodedData = System.Text.Encoding.UTF8.GetBytes(cJSON) 'must be bytes
                request.ContentType = "application/json"
                request.Headers.Add("Authorization: Basic " + Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(userpass)))
                ' ContentLength has to be set before GetRequestStream, because the request headers
                ' are sent when the stream is opened.
                request.ContentLength = encodedData.Length
                Using PostStream As IO.Stream = request.GetRequestStream()
                    PostStream.Write(encodedData, 0, encodedData.Length)
                End Using
                ' HttpWebRequest raises a WebException for error status codes, which sends control
                ' to the outer Catch and returns False.
                Dim response As HttpWebResponse = request.GetResponse
                Console.WriteLine(response.StatusDescription)
                Using Sr As IO.Stream = response.GetResponseStream
                    ' The reply body is only written to the console; it is not parsed.
                    Console.WriteLine(New System.IO.StreamReader(Sr).ReadToEnd)
                End Using
                ' A success code other than 200, such as 204, gives False even though no exception
                ' was raised.
                Res = response.StatusCode = HttpStatusCode.OK
                ' Close is skipped if reading the body throws, since the response is not in a
                ' Using block.
                response.Close()

                Return Res
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
