Imports System.Security.Cryptography
Imports System.Text

Namespace WelroDex.Doshii
''' <summary>
''' Makes a JSON Web Token signed with HMAC-SHA256: header.payload.signature, each part
''' base64url-encoded, as clDoshii_API sends it in its Authorization header.
''' </summary>
Public Class JWTEncode

    Public Function Encode(ByVal Payload As Dictionary(Of String, Object), ByVal Key As Byte()) As String
        Dim header As String = "{""alg"":""HS256"",""typ"":""JWT""}"
        Dim body As String = Newtonsoft.Json.JsonConvert.SerializeObject(Payload)
        Dim unsigned As String = Base64Url(Encoding.UTF8.GetBytes(header)) & "." & Base64Url(Encoding.UTF8.GetBytes(body))
        Using hmac As New HMACSHA256(Key)
            Return unsigned & "." & Base64Url(hmac.ComputeHash(Encoding.UTF8.GetBytes(unsigned)))
        End Using
    End Function

    Private Shared Function Base64Url(ByVal Data As Byte()) As String
        Return Convert.ToBase64String(Data).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
    End Function

End Class
End Namespace
