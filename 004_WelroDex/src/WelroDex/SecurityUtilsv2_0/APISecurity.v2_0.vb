' Wraps calls to a remote API for setting, clearing and creating MFA tokens, with private workers
' that also fetch auth details, change a password and list users. Each public function packs its
' arguments into an ApiRequest and hands that request to DoProcess with a worker delegate. It then
' reads the result fields back from whatever DoProcess returns. Each worker builds a request body
' from string-table fragments and JSON-escaped values, then sends it with CallApi to the Core's
' ROUTING_SERVER along with its PassThroughIPFromWebServer. On failure the raw response is kept in
' ClientAddress. On success the response is deserialised into the returned request: MFA token
' results go into HttpMethod and RequestTime.
Imports System.Web.HttpUtility

Namespace WelroDex.SecurityUtilsv2_0
    Partial Public Module modAPISecurityv2_0
#Region "MFA"

        ''' <summary>
        ''' Returns True only when DoProcess returns a request whose IsSuccessful is True. If
        ''' DoProcess returns Nothing, the result is False and no ByRef output is written. On an
        ''' unsuccessful result only outError is set, so outMFAToken and outExpiry keep the caller's
        ''' values.
        ''' </summary>
        Public Function SetMFAKey(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal MFAKey As String, ByVal RememberMe As Boolean, ByRef outMFAToken As String, ByRef outExpiry As Date, ByRef outError As String) As Boolean
            Dim Obj As New ApiRequest
            Dim SetMFAKeyReturn As Boolean = False
            ' ####################################################
            Obj.CoreApi = BridaToAPIv2_0
            ' ApiRequest fields are reused as carriers, and the worker reads them back under the
            ' same names. ApiKey holds the email, ApiSecret the password, RequestUrl the MFA key
            ' and IsAuthenticated the RememberMe flag.
            Obj.ApiKey = Email
            Obj.ApiSecret = Password
            Obj.RequestUrl = MFAKey
            Obj.IsAuthenticated = RememberMe

            ' These two values become the first two CallApi arguments inside the worker.
            Obj.StatusText = BridaToAPIv2_0.PassThroughIPFromWebServer
            Obj.DeviceId = BridaToAPIv2_0.ROUTING_SERVER

            ' Obj is replaced by whatever DoProcess returns, which may be Nothing, hence the check
            ' below. The request built above is not read again here.
            Obj = DoProcess(Nothing, AddressOf RequestMFAToken, Obj, "", "", False, True, False)
            If Not Obj Is Nothing Then
                If Obj.IsSuccessful = True Then
                    ' The token is stored on the Core instance before the outputs are filled, so
                    ' later calls through the same Core can use it.
                    BridaToAPIv2_0.SetMFAToken(Obj.HttpMethod, Obj.RequestTime)
                    outMFAToken = Obj.HttpMethod
                    outExpiry = Obj.RequestTime
                    SetMFAKeyReturn = True
                Else
                    ' On failure the worker places the raw CallApi response text in ClientAddress.
                    outError = Obj.ClientAddress
                End If
            End If
            ' ####################################################
            Return SetMFAKeyReturn
        End Function

        ''' <summary>
        ''' UserEmail travels in SessionToken and MFACode in RequestUrl. Only a success flag and an
        ''' error text come back, and no token is stored.
        ''' </summary>
        Public Function ClearMFAKey(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal UserEmail As String, ByVal MFACode As String, ByRef outError As String) As Boolean
            Dim Obj As New ApiRequest
            Dim ClearMFAKeyReturn As Boolean = False
            ' ####################################################
            Obj.CoreApi = BridaToAPIv2_0
            Obj.ApiKey = Email
            Obj.ApiSecret = Password
            Obj.SessionToken = UserEmail
            Obj.RequestUrl = MFACode

            Obj.StatusText = BridaToAPIv2_0.PassThroughIPFromWebServer
            Obj.DeviceId = BridaToAPIv2_0.ROUTING_SERVER

            Obj = DoProcess(Nothing, AddressOf RequestClearMFA, Obj, "", "", False, True, False)
            If Not Obj Is Nothing Then
                If Obj.IsSuccessful = True Then
                    ClearMFAKeyReturn = True
                Else
                    outError = Obj.ClientAddress
                End If
            End If
            ' ####################################################
            Return ClearMFAKeyReturn
        End Function

        ''' <summary>
        ''' Same flow as SetMFAKey, but the worker sends an MFACode field instead of MFAKey and
        ''' passes True as CallApi's third argument.
        ''' </summary>
        Public Function CreateMFAToken(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal MFACode As String, ByVal RememberMe As Boolean, ByRef outMFAToken As String, ByRef outExpiry As Date, ByRef outError As String) As Boolean
            Dim Obj As New ApiRequest
            Dim CreateMFATokenReturn As Boolean = False

            ' ####################################################
            Obj.CoreApi = BridaToAPIv2_0
            Obj.ApiKey = Email
            Obj.ApiSecret = Password
            Obj.RequestUrl = MFACode
            Obj.IsAuthenticated = RememberMe

            Obj.StatusText = BridaToAPIv2_0.PassThroughIPFromWebServer
            Obj.DeviceId = BridaToAPIv2_0.ROUTING_SERVER

            Obj = DoProcess(Nothing, AddressOf RequestMFATokenWithPassword, Obj, "", "", False, True, False)
            If Not Obj Is Nothing Then
                If Obj.IsSuccessful = True Then
                    BridaToAPIv2_0.SetMFAToken(Obj.HttpMethod, Obj.RequestTime)
                    outMFAToken = Obj.HttpMethod
                    outExpiry = Obj.RequestTime
                    CreateMFATokenReturn = True
                Else
                    outError = Obj.ClientAddress
                End If
            End If
            ' ####################################################
            Return CreateMFATokenReturn
        End Function

#End Region

#Region "server"

        Private Function RequestMFAToken(ByVal updatePercentage As delUpdatePercentage, ByVal request As ApiRequest) As ApiRequest
            Dim obj As New ApiRequest
            Dim response As String
            Dim Commands As String
            Dim Token As MFAToken

            response = ""
            ' With RememberMe set, the body gains `, output64:=""`, an output64 field with an
            ' empty quoted value. Otherwise nothing is added.
            If request.IsAuthenticated = True Then Commands = ", output64:=""""" Else Commands = ""

            ' Every caller-supplied value goes through EscapeJSONStringValue before concatenation.
            ' On failure the response is returned at once, before any parsing is attempted.
            obj.IsSuccessful = CallApi(request.DeviceId, request.StatusText, False, GetString(13436), GetString(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiKey) & ", Password:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiSecret) & ", MFAKey:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.RequestUrl) & StringTable.StringTable.GetMessageText(13352) & Commands & "}", response)
            If obj.IsSuccessful = False Then obj.ClientAddress = response : Return obj

            ' The MFAToken is unpacked into the returned request: Token goes into HttpMethod and
            ' UTCExpiry into RequestTime, which the public callers then read.
            Token = ObsaTo.Core.JSONDeserialise(Of MFAToken)(response)
            obj.HttpMethod = Token.Token
            obj.RequestTime = Token.UTCExpiry
            Token = Nothing
            Return obj

        End Function

        Private Function RequestClearMFA(ByVal updatePercentage As delUpdatePercentage, ByVal request As ApiRequest) As ApiRequest
            Dim response As String
            Dim obj As New ApiRequest

            response = ""
            ' The body ends with fragment 7542 rather than a literal closing brace. No early
            ' return is needed because nothing is parsed on success.
            obj.IsSuccessful = CallApi(request.DeviceId, request.StatusText, False, GetString(13436), GetString(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiKey) & ", Password:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiSecret) & ", VelbetixAdminEmail:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.SessionToken) & ", IDKey:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.RequestUrl) & StringTable.StringTable.GetMessageText(7542), response)
            If obj.IsSuccessful = False Then obj.ClientAddress = response
            Return obj
        End Function

        Private Function RequestMFATokenWithPassword(ByVal updatePercentage As delUpdatePercentage, ByVal request As ApiRequest) As ApiRequest
            Dim obj As New ApiRequest
            Dim response As String
            Dim Commands As String
            Dim Token As MFAToken

            response = ""
            If request.IsAuthenticated = True Then Commands = ", output64:=""""" Else Commands = ""

            ' Apart from the MFACode field name and the True third argument, this builds the same
            ' body as RequestMFAToken.
            obj.IsSuccessful = CallApi(request.DeviceId, request.StatusText, True, GetString(13436), GetString(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiKey) & ", Password:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiSecret) & " , MFACode:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.RequestUrl) & StringTable.StringTable.GetMessageText(13352) & Commands & "}", response)

            If obj.IsSuccessful = False Then obj.ClientAddress = response : Return obj

            ' Assumes a successful response is valid MFAToken JSON, since Token is used right
            ' after deserialisation.
            Token = ObsaTo.Core.JSONDeserialise(Of MFAToken)(response)
            obj.HttpMethod = Token.Token
            obj.RequestTime = Token.UTCExpiry
            Token = Nothing
            Return obj
        End Function

        Private Function RequestAuthDetails(ByVal updatePercentage As delUpdatePercentage, ByVal request As ApiRequest) As ApiRequest
            Dim obj As New ApiRequest
            Dim response As String

            response = ""
            ' The new password is read from UserEmail. The MFACode clause is added only when
            ' RoutingServer3 is non-empty. For example, RoutingServer3 = "" yields a body with no
            ' MFACode part. Under VB string comparison, Nothing also equals "", so Nothing omits
            ' it too.
            obj.IsSuccessful = CallApi(request.DeviceId, request.StatusText, True, GetString(13436), GetString(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiKey) & ", Password:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiSecret) & ", newPassword:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.UserEmail) & GetString(13352) & If(request.RoutingServer3 = "", "", ", MFACode:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.RoutingServer3) & GetString(13352)) & "}", response)

            If obj.IsSuccessful = False Then obj.ClientAddress = response : Return obj

            ' The parsed AuthDetails is returned in AuthInfo. The other result fields stay at
            ' their defaults.
            obj.AuthInfo = ObsaTo.Core.JSONDeserialise(Of AuthDetails)(response)
            Return obj

        End Function

        Private Function RequestPasswordChange(ByVal updatePercentage As delUpdatePercentage, ByVal request As ApiRequest) As ApiRequest
            Dim obj As New ApiRequest
            Dim response As String

            response = ""
            ' Uses its own fragments 13790, 13880 and 7542 around the escaped ApiKey and
            ' ApiSecret. Only the success flag and the error text are meaningful in the result.
            obj.IsSuccessful = CallApi(request.DeviceId, request.StatusText, True, GetString(13436), GetString(13790) & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiKey) & GetString(13880) & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiSecret) & GetString(7542), response)

            If obj.IsSuccessful = False Then obj.ClientAddress = response : Return obj

            Return obj

        End Function

        Private Function RequestUserList(ByVal updatePercentage As delUpdatePercentage, ByVal request As ApiRequest) As ApiRequest
            Dim obj As New ApiRequest
            Dim response As String

            response = ""
            ' HostName is sent as the Lockview value, and MFACode is optional under the same rule
            ' as RequestAuthDetails.
            obj.IsSuccessful = CallApi(request.DeviceId, request.StatusText, True, GetString(13436), GetString(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiKey) & ", Password:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.ApiSecret) & ", Lockview:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.HostName) & GetString(13352) & If(request.RoutingServer3 = "", "", ", MFACode:=" & ObsaTo.modJSONParser.EscapeJSONStringValue(request.RoutingServer3) & StringTable.StringTable.GetMessageText(13352)) & "}", response)

            If obj.IsSuccessful = False Then obj.ClientAddress = response : Return obj

            ' The parsed UserList is returned in Users.
            obj.Users = ObsaTo.Core.JSONDeserialise(Of UserList)(response)
            Return obj
        End Function
#End Region

        ''' <summary>
        ''' Returns Object, so the &amp; concatenations in the workers convert the value to text at
        ''' run time. Some workers call StringTable.GetMessageText directly, which is the same
        ''' lookup.
        ''' </summary>
        Friend Function GetString(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function
    End Module
End Namespace
