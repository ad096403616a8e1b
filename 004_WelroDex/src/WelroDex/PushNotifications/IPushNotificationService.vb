' Declares how update actions are numbered and how push notifications are sent.
Imports WelroDex.PushNotifications

Namespace WelroDex.PushNotifications
''' <summary>
''' Numbering starts at 1, so an unset value of 0 matches no action.
''' </summary>
Public Enum UpdateActions
    Update = 1
    Delete = 2
    UpdateandSendNow = 3
End Enum

Public Interface IPushNotificationService
    ''' <summary>
    ''' Returns success; error text and failed devices come back through the ByRef arguments.
    ''' </summary>
    Function SendPushNotifications(ByRef outError As String, ByRef failedDeviceList As List(Of String), pushNotificationData As PushNotificationData) As Boolean
End Interface
End Namespace
