' Pairs a login request object with the token reply it produced.
Namespace WelroDex.LorvoNo.SimpleSalonAPI
Public Class AuthTokenInfo
    Public RequestItem As SimpleSalonAPI.AuthTokenRequest
    Public TokenItem As AuthTokenRes
End Class
End Namespace
