' Plain container for one push message: target device tokens, title, body, and a data string.
Namespace WelroDex.PushNotifications
Public Class PushNotificationData

    Public deviceFirebaseTokens() As String
    Public title As String
    Public body As String
    Public data As String

End Class
End Namespace
