' Holds credentials that are posted as JSON to an authentication endpoint and turns the reply into
' an AuthTokenRes. Authenticate serialises the object through TOJSON and adds a header signed by
' sxSignature from company_id. It then posts through clSimpleSalonAPI.CallSimpleSalonAuthEndPoint
' and deserialises the answer. LogOut later takes that AuthTokenRes and uses its token and api_url
' to call a logout address. company_id must be set before Authenticate, or the signature header is
' empty.
Imports System.Text
Imports System.Net
Imports System.Security.Cryptography
Namespace WelroDex.LorvoNo.SimpleSalonAPI
<Serializable>
Public Class AuthTokenRequest

    Public username As String = ""
    Public password As String = ""
    Public company_id As String = ""

    Public Sub New()

    End Sub
    Public Sub New(Username As String, Password As String, CompanyId As String)
        Me.username = Username
        Me.password = Password
        Me.company_id = CompanyId
    End Sub

    Public Function TOJSON() As String

        Return JSONUtils.JSON_Serialise(Me)
    End Function

    Public Function Authenticate() As AuthTokenRes
        Dim apiClient As WebClient
        Dim JSONData As String
        Dim ssURL As String
        Dim requestJSON As String
        Dim respObj As AuthTokenRes
        Dim respData As Object
        Dim respString As String = ""

        apiClient = New WebClient
        requestJSON = TOJSON()
        respObj = New AuthTokenRes
        apiClient.Headers.Add(HttpRequestHeader.ContentType, "application/json")
        apiClient.Headers.Add(HttpRequestHeader.UserAgent, "")
        apiClient.Headers.Add("", sxSignature())
        apiClient.Headers.Add("", StringResources.StringTable.ResourceString08)


        ' The client is disposed right after this call, so the headers added above apply to this
        ' one request only.
        JSONData = clSimpleSalonAPI.CallSimpleSalonAuthEndPoint(apiClient, StringResources.StringTable.ResourceString01, "", requestJSON, True)
        apiClient.Dispose()


        Try
            ' The reply is parsed twice: loosely, so the result member can be indexed by name, and
            ' into AuthTokenRes for the returned object.
            Dim retJ = JSONUtils.JSON_Deserialise(JSONData, GetType(Object))
            respData = JSONUtils.JSON_Deserialise(JSONData, GetType(AuthTokenRes))
            'If there is a result in the response, use that
            If JSONData.StartsWith("{""result""") Then
                ssURL = ""
                respString = ""

                ' Each lookup has its own empty catch, so a missing member leaves its value empty
                ' without losing the other.
                Try
                    ssURL = CStr(retJ("result")(""))
                Catch ex As Exception

                End Try

                Try
                    respString = CStr(retJ("result")(""))
                Catch ex As Exception

                End Try

                respData.ssMessage = "" + ssURL + "" + respString
            End If

            ' A failure anywhere above, including a Nothing reply, is swallowed, and the
            ' AuthTokenRes created before the call is returned instead of an exception.
            respObj = CType(respData, AuthTokenRes)
        Catch ex As Exception

        End Try
        Return respObj
    End Function

    Public Function LogOut(AuthRes As AuthTokenRes) As Boolean
        Dim apiClient As WebClient
        Dim logout_url As String
        Dim jsonData As String
        Dim authToken As String


        apiClient = New WebClient
        ' This text is passed in the argument position where Authenticate passes the request JSON.
        authToken = "Authorization: " + AuthRes.token + " "
        logout_url = AuthRes.api_url + StringResources.StringTable.ResourceString02
        apiClient.Headers.Add(HttpRequestHeader.ContentType, "application/json")
        apiClient.Headers.Add(HttpRequestHeader.UserAgent, "")

        jsonData = clSimpleSalonAPI.CallSimpleSalonAuthEndPoint(apiClient, logout_url, "", authToken, True)
        apiClient.Dispose()
        ' Success means only that the reply deserialises into AuthTokenRes; its contents are not
        ' checked.
        Try
            Dim retJ = JSONUtils.JSON_Deserialise(jsonData, GetType(AuthTokenRes))
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Each hash byte is appended as an unpadded decimal number. For example, bytes 5 and 12 give
    ''' "512", so the 32 bytes yield between 32 and 96 characters.
    ''' </summary>
    Public Function Sha256_UNI(fromstr As String) As String
        Dim hasher As SHA256Managed = New SHA256Managed
        Dim plainBytes As Byte() = Encoding.UTF8.GetBytes(fromstr)
        Dim hashBytes As Byte() = hasher.ComputeHash(plainBytes)
        Dim hash As String = ""
        ' Convert to text 
        ' HashByte contains now the SHA-256 value 
        For Each b As Byte In hashBytes
            hash += String.Format("{0}", b)
        Next
        Return hash
    End Function

    ''' <summary>
    ''' Returns an empty string when company_id or ResourceString08 is empty, or when hashing
    ''' throws. Otherwise it returns an HMAC-SHA256 of ResourceString08 followed by company_id,
    ''' keyed with the UTF-8 bytes of ResourceString09.
    ''' </summary>
    Private Function sxSignature() As String
        Dim sigData As String
        Dim resString As String


        sigData = ""
        resString = ""
        sigData = StringResources.StringTable.ResourceString08 + ""
        sigData = sigData + company_id

        If company_id = "" Then
            Return resString
        End If
        If StringResources.StringTable.ResourceString08 = "" Then
            Return resString
        End If

        Try
            Using hmacHasher As HMACSHA256 = New HMACSHA256(Encoding.UTF8.GetBytes(StringResources.StringTable.ResourceString09))
                Dim hash = hmacHasher.ComputeHash(Encoding.UTF8.GetBytes(sigData))
                resString = ""
                Dim hexString As String = ""


                For Each b As Byte In hash
                    ' {0:x2} pads each byte to two hex digits, so 10 becomes "0a" and 32 bytes
                    ' give 64 characters.
                    hexString += String.Format("{0:x2}", b)
                Next

                resString = hexString.ToLower
            End Using
        Catch ex As Exception
            resString = ""
        End Try

        Return resString

    End Function

End Class

End Namespace
