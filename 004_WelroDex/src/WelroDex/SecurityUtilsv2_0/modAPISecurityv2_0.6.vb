' Runs account and site-access operations against a remote API, and every public function follows
' the same pattern. It fills a request object with the caller's values plus the routing server
' from the Core object, hands it to _comodLockForm.DoProcess with a worker delegate, and turns the
' returned object into a Boolean and ByRef outputs. A Nothing result means failure with outError
' left untouched, so callers cannot count on outError being set. RequestPasswordReset reads its
' GUID from MfaCode, the same field ResetPassword fills from RequestGUID.
Imports C1.C1Zip
Imports System.Web
Imports System.IO.Compression

Namespace WelroDex.SecurityUtilsv2_0
Partial Public Module modAPISecurityv2_0

    Public Function UpdateDisplayName(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal DisplayName As String, ByRef outError As String) As Boolean
        Dim TempRet As ApiRequest

        TempRet = New ApiRequest

        TempRet.StatusText = BridaToAPIv2_0.PassThroughIPFromWebServer
        TempRet.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
        ' The email is carried in ApiKey, the password in ApiSecret and the new display name in
        ' UserEmail.
        TempRet.ApiKey = Email
        TempRet.ApiSecret = Password
        TempRet.UserEmail = DisplayName
        ' CoreApi passes the Core object to the worker together with the request.
        TempRet.CoreApi = BridaToAPIv2_0


        ' DoProcess returns a request object that replaces TempRet. On failure its ClientAddress
        ' holds the error text that is copied to outError.
        TempRet = _comodLockForm.DoProcess(Nothing, AddressOf SubmitSiteAccessChange, TempRet, "", "", False, True, False)
        If TempRet Is Nothing Then
            Return False
        ElseIf TempRet.IsSuccessful Then
            Return True
        Else
            outError = TempRet.ClientAddress
            Return False
        End If
    End Function

    Public Function WriteLoginSettings(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal OrigLoginSettings As ObsaTo.Core.LoginSettings, ByVal ChangedLoginSettings As ObsaTo.Core.LoginSettings, ByRef outError As String) As Boolean
        Dim TempRet As ApiRequest

        TempRet = New ApiRequest

        TempRet.StatusText = BridaToAPIv2_0.PassThroughIPFromWebServer
        TempRet.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
        TempRet.ApiKey = Email
        TempRet.ApiSecret = Password

        ' ErrorMessage here carries the difference between the original and changed settings, not
        ' an error.
        TempRet.ErrorMessage = BridaToAPIv2_0.GetLoginSettingsDiffString(OrigLoginSettings, ChangedLoginSettings)
        TempRet.CoreApi = BridaToAPIv2_0

        ' When the difference string, with every occurrence of string-table text 4832 removed,
        ' equals text 16108, the function returns True without calling DoProcess.
        If TempRet.ErrorMessage.Replace(Global.StringTable.StringTable.GetMessageText(4832), "") = Global.StringTable.StringTable.GetMessageText(16108) Then
            Return True
        End If

        TempRet = _comodLockForm.DoProcess(Nothing, AddressOf SendUpdateRequest, TempRet, "", "", False, True, False)

        If TempRet Is Nothing Then
            Return False
        ElseIf TempRet.IsSuccessful Then
            Return True
        Else
            outError = TempRet.ClientAddress
            Return False
        End If
    End Function

    Public Function RequestPasswordReset(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByRef outGUID As String, ByRef outError As String) As Boolean
        Dim TempRet As ApiRequest


        TempRet = New ApiRequest

        TempRet.StatusText = BridaToAPIv2_0.PassThroughIPFromWebServer
        TempRet.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
        ' Only the email is sent, and no password is set on this request.
        TempRet.ApiKey = Email


        TempRet = _comodLockForm.DoProcess(Nothing, AddressOf SendDetailedRequest, TempRet, "", "", False, True, False)

        If TempRet Is Nothing Then
            Return False
        ElseIf TempRet.IsSuccessful Then
            ' On success the identifier comes back in MfaCode and is returned through outGUID. On
            ' failure outGUID keeps its previous value.
            outGUID = TempRet.MfaCode
            Return True
        Else
            outError = TempRet.ClientAddress
            Return False
        End If
    End Function

    Public Function ResetPassword(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal RequestGUID As String, ByRef outError As String) As Boolean
        Dim TempRet As ApiRequest

        TempRet = New ApiRequest

        TempRet.StatusText = BridaToAPIv2_0.PassThroughIPFromWebServer
        TempRet.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
        TempRet.ApiKey = Email
        TempRet.ApiSecret = Password
        TempRet.MfaCode = RequestGUID


        TempRet = _comodLockForm.DoProcess(Nothing, AddressOf SendQueryRequest, TempRet, "", "", False, True, False)

        If TempRet Is Nothing Then
            Return False
        ElseIf TempRet.IsSuccessful Then
            Return True
        Else
            outError = TempRet.ClientAddress
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unlike the other functions, this one takes the pass-through IP from its own argument rather
    ''' than from the Core object. It reads the outcome from RetVal and Error instead of
    ''' IsSuccessful and ClientAddress.
    ''' </summary>
    Public Function GetPureAPIDetailsFromAccess(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal ForSite As String, _
                                                ByRef outAPIKey As String, ByRef outAPISecret As String, _
                                                ByVal PassthroughIPFromWebServer As String, ByRef outError As String) As Boolean
        Dim TempRet As PureAPIDetails

        TempRet = New PureAPIDetails

        TempRet.PassthroughIPFromWebServer = PassthroughIPFromWebServer
        TempRet.RoutingServer = BridaToAPIv2_0.ROUTING_SERVER

        TempRet.SiteName = ForSite


        TempRet = _comodLockForm.DoProcess(Nothing, AddressOf FetchSiteDetails, TempRet, "", "", False, True, False)

        If TempRet Is Nothing Then
            Return False
        ElseIf TempRet.RetVal Then
            ' Exactly one item must come back. With zero items or two or more, the call fails and
            ' outError ends with the count; for example, 2 items gives "...error number: 2". A
            ' notification email naming the site and the current user is also attempted.
            If TempRet.Items.Count = 1 Then
                outAPIKey = TempRet.Items(0).APIKey
                outAPISecret = TempRet.Items(0).APISecret
                Return True
            Else
                outError = "System error. Please contact BridaTo and let us know about this error number: " & TempRet.Items.Count
                ' Any exception raised while sending the notification is caught, so the function
                ' still returns False with outError already set.
                Try
                    modSportal.SendEmailViaCloud("tech@vendor.example", "GetPureAPIDetailsFromAccess bad Items count", _
                                      "A Published Cloud Roster code tried to get API Details but by the time it got to the corespondant code (GetPureAPIDetailsFromAccess), we did not have only 1 entry. " & _
                                      ForSite & vbNewLine & vbNewLine & _
                                      "User: " & _comodFiles.AppCredentials.Username, _
                                      "System error. Please contact BridaTo and let us know about this error number: " & TempRet.Items.Count, Nothing)
                Catch ex As Exception
                End Try
                Return False
            End If
        Else
            outError = TempRet.Error
            Return False
        End If
    End Function

End Module
End Namespace
