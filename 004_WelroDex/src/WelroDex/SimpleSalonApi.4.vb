' Signs in to a remote salon API, signs out again, and defines mapping records plus a lookup from
' company and operator to a code. Authenticate serializes the request with TOJSON, adds headers
' that include an HMAC-SHA256 partner token built by ComputePartnerToken, posts through
' CallSimpleSalonAuthEndPoint and deserializes the reply into AuthTokenRes. LogOut needs the token
' and api_url from that result and reports success when the logout reply can be parsed.
' BridaToCode depends on IndexOfExtSysId returning a negative index when nothing matches.
Imports System.Web.Script.Serialization
Imports System.Net
Imports System.Text
Imports System.Security.Cryptography

Namespace WelroDex
Partial Public Class SimpleSalonAPI


    Partial Public Class AuthTokenRequest

        ''' <summary>
        ''' Deserialization failures are swallowed, so callers get a new empty AuthTokenRes instead
        ''' of an exception and must check its fields to detect failure.
        ''' </summary>
        Public Function Authenticate() As AuthTokenRes
            Dim wRes As AuthTokenRes
            Dim jsonString As String
            Dim webClient As WebClient
            Dim json_string As String
            Dim js As JavaScriptSerializer

            webClient = New System.Net.WebClient()
            jsonString = TOJSON()
            wRes = New AuthTokenRes

            webClient.Headers.Add(HttpRequestHeader.ContentType, "application/json")
            webClient.Headers.Add(HttpRequestHeader.UserAgent, "Retail_Roster")
            ' The partner token is derived from company_id, so company_id has to be set before
            ' Authenticate is called.
            webClient.Headers.Add("partner-token", ComputePartnerToken())
            webClient.Headers.Add("partner-secret", SS_Partner_Token)

            json_string = CallSimpleSalonAuthEndPoint(webClient, SimpleSalonAPI.SS_Login_API_URI, "", jsonString, True)
            ' The client can be disposed here because the whole response is already held in
            ' json_string.
            webClient.Dispose()

            js = New JavaScriptSerializer
            Dim d As Object
            Dim res As Object

            Try
                ' The reply is parsed twice: untyped so the error fields can be read by key, and
                ' typed to fill AuthTokenRes.
                d = js.Deserialize(json_string, GetType(Object))
                res = js.Deserialize(json_string, GetType(AuthTokenRes))
                If json_string.StartsWith("") Then
                    Dim msg As String
                    Dim lng As String
                    msg = ""
                    lng = ""
                    ' Each lookup has its own Try, so a missing key leaves only that part empty
                    ' and the other is still read.
                    Try
                        msg = CStr(d("")("message"))
                    Catch ex As Exception
                    End Try

                    Try
                        lng = CStr(d("")("long"))
                    Catch ex As Exception
                    End Try

                    ' stamp receives the server's message and long text joined together, which
                    ' gives callers the error description.
                    res.stamp = "" & msg & "" & lng
                End If

                ' wRes is replaced only after both parses and the stamp step succeed; otherwise
                ' the empty result from above is returned.
                wRes = res
            Catch ex As Exception
            End Try

            Return wRes

        End Function

        ''' <summary>
        ''' Returns False only when the reply cannot be parsed as AuthTokenRes, so a reply that
        ''' parses but describes an error still counts as True.
        ''' </summary>
        Public Function LogOut(AuthRes As AuthTokenRes) As Boolean
            Dim ret As Boolean
            Dim json_string As String
            Dim webClient As WebClient
            Dim url As String
            Dim tokenBody As String
            Dim js As JavaScriptSerializer

            webClient = New System.Net.WebClient()
            tokenBody = "" & AuthRes.token & ""
            ' The URL is built from the api_url returned at login, so AuthRes must come from a
            ' successful Authenticate.
            url = AuthRes.api_url & SS_LogOut_API_EP
            webClient.Headers.Add(HttpRequestHeader.ContentType, "application/json")
            webClient.Headers.Add(HttpRequestHeader.UserAgent, "Retail_Roster")
            json_string = CallSimpleSalonAuthEndPoint(webClient, url, "", tokenBody, True)
            webClient.Dispose()
            js = New JavaScriptSerializer
            Dim d As Object
            Try
                d = js.Deserialize(json_string, GetType(AuthTokenRes))
            Catch ex As Exception
                ret = False
                Return ret
            End Try
            ret = True

            Return ret
        End Function

        ''' <summary>
        ''' Each of the 32 hash bytes becomes two lowercase hex digits, giving 64 characters; for
        ''' example, byte 10 becomes "0a".
        ''' </summary>
        Public Function Sha256_UNI(fromstr As String) As String
            Dim _ret As String
            Dim _NumArray As Byte()

            Dim _sha256 As SHA256Managed = New SHA256Managed()
            Dim inbuf = Encoding.UTF8.GetBytes(fromstr)
            _NumArray = _sha256.ComputeHash(inbuf)

            _ret = ""

            For Each bt In _NumArray
                _ret = _ret & String.Format("{0:x2}", bt)
            Next
            Return _ret
        End Function

        ''' <summary>
        ''' The HMAC key is SS_SignKey and the message is the partner token followed by company_id;
        ''' for example, token "P1" and company "42" sign "P142".
        ''' </summary>
        Private Function ComputePartnerToken() As String
            Dim _UuidStr As String
            Dim _NumArray As Byte()
            Dim stCode As String
            Dim hashCode As String

            stCode = ""
            hashCode = ""

            stCode = SimpleSalonAPI.SS_Partner_Token & ""
            stCode = stCode & company_id

            ' If either input is empty, no hash is computed and the header receives an empty
            ' value.
            If (company_id = "") Then Return hashCode
            If (SimpleSalonAPI.SS_Partner_Token = "") Then Return hashCode

            Try
                Using _HMAC As HMACSHA256 = New HMACSHA256(Encoding.UTF8.GetBytes(SimpleSalonAPI.SS_SignKey))
                    Dim inbuf = Encoding.UTF8.GetBytes(stCode)
                    Dim outBuf = _HMAC.ComputeHash(inbuf)
                    hashCode = ""
                    _UuidStr = ""

                    _NumArray = outBuf

                    For index = 0 To _NumArray.Length - 1
                        Dim bt As Byte = _NumArray(index)
                        _UuidStr += String.Format("{0:x2}", bt)
                    Next

                    hashCode = _UuidStr.ToLower()
                End Using
            Catch ex As Exception
                ' Any exception during hashing also results in an empty token instead of
                ' propagating.
                hashCode = ""
            End Try

            Return hashCode
        End Function

    End Class

    ''' <summary>
    ''' Plain data record whose fields all default to empty strings or False, so unset fields are
    ''' never Nothing.
    ''' </summary>
    Public Class RoleMappingAction
        Public CompanyID As String = ""
        Public ExtSysId As String = ""
        Public ExtDescription As String = ""
        Public BridaToRole As String = ""
        Public IsAllowance As Boolean = False
        Public IsTSRole As Boolean = False
        Public DoNotApplyInBridaTo As Boolean = False
        Public Create_as_Allowance As Boolean = False
        Public SSColor As String = ""
    End Class

    Public Class SimpleSalonOperatorCodeMap
        Public CompanyID As String = ""
        Public BridaToCode As String = ""
        Public OperatorId As String = ""
    End Class

    Partial Public Class SimpleSalonOperatorMapping

        ''' <summary>
        ''' Returns the matching item's BridaToCode, or an empty string when IndexOfExtSysId reports
        ''' a negative index.
        ''' </summary>
        Public Function BridaToCode(CompanyId As String, OperatorId As String) As String
            Dim _res As String
            Dim _itemIndex As Integer

            _itemIndex = IndexOfExtSysId(CompanyId, OperatorId)

            If _itemIndex >= 0 Then
                _res = Items(_itemIndex).BridaToCode
            Else
                _res = ""
            End If

            Return _res
        End Function

    End Class

End Class 'SimpleSalonAPI
End Namespace
