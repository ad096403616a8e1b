Namespace WelroDex.PushNotifications

    ''' <summary>
    ''' Serializable so every field is kept when an instance is serialized.
    ''' </summary>
    <Serializable> _
    Public Class clSendToGroups

        Public SendToGroupID As String
        Public SiteCode As String
        Public SiteCodeNoteId As String
        Public PushNotificationsID As String
        Public SendToGroupType As String
        Public SendToGroupString As String

    End Class


End Namespace
