' Receives the login reply. success stays False unless the deserialised JSON sets it.
Namespace WelroDex.LorvoNo.SimpleSalonAPI
Public Class AuthTokenRes

    Public success As Boolean = False
    Public api_url As String = ""
    Public expiry As String = ""
    Public token As String = ""
    Public ssMessage As String = ""
End Class

End Namespace
