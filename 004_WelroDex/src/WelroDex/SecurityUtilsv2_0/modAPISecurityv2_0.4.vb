' Wraps a set of account and access server calls behind one shared pattern. Each public function
' copies its arguments into a request object and hands it, with a worker delegate, to
' _comodLockForm.DoProcess. It then reads the outcome from the object that call returns, not from
' the one it built. A returned Nothing or an unsuccessful result gives False, and most functions
' then show the returned text in a message box on the given form unless SuppressAllErrorMessages
' is set. Outputs come back through ByRef parameters written only on success, and five of the
' seven functions read ROUTING_SERVER from the shared BridaToAPIv2_0 without a check.
Imports System.Runtime.Serialization.Json

Imports System.Runtime.CompilerServices
Imports ObsaTo

Imports System.ServiceModel
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Imports WelroDex.MessageBox.modMessageBox
Imports WelroDex.EncryptionUtilsv2_0.modEncryptionv2_0
Imports WelroDex.FileUtilsv2_0.modFileIO
Imports WelroDex.StringUtilsv2.modStringUtils
Imports System.Security.Cryptography
Imports WelroDex.modGlobals

Namespace WelroDex.SecurityUtilsv2_0
    Partial Public Module modAPISecurityv2_0

        ''' <summary>
        ''' Sends the site access changes for one user through SubmitDataChange; True comes only
        ''' from a non-Nothing returned request with IsSuccessful set.
        ''' </summary>
        Public Function CreateUser(ByVal Form As Form, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByVal UserEmail As String, ByVal UserSiteAccessChanges As UserSiteAccessChanges, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            'don't forget to check the security area security value before calling this function - only security level 99 do this
            Dim Params As New ApiRequest
            Params.CoreApi = BridaToAPIv2_0
            Params.ApiKey = Email
            Params.ApiSecret = Password
            Params.RoutingServer3 = MasqueradeAs
            Params.SessionToken = UserEmail
            ' BuildSiteAccessUpdateQuery turns the access changes into a query string, and
            ' ResponseBody carries it to the worker.
            Params.ResponseBody = BuildSiteAccessUpdateQuery(UserSiteAccessChanges)
            Params.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            ' Params is replaced by the returned object, so every later check reads the result of
            ' the call rather than the fields set above.
            Params = _comodLockForm.DoProcess(Form, AddressOf SubmitDataChange, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
            If Not Params Is Nothing Then
                If Params.IsSuccessful Then
                    'success
                    CreateUser = True
                    Exit Function
                Else
                    If Not SuppressAllErrorMessages Then
                        ' On failure the text shown comes from ClientAddress of the returned
                        ' request; with SuppressAllErrorMessages set the failure is silent and
                        ' only the False result reports it.
                        MessageBox.modMessageBox.Show(Form, Params.ClientAddress, My.Application.Info.AssemblyName)
                    End If
                End If
            End If
            ' Reached both when DoProcess returns Nothing and when the call fails, so the caller
            ' cannot tell these cases apart from the return value.
            CreateUser = False
        End Function


        ''' <summary>
        ''' Same flow as CreateUser, but it also carries ChangedUserEmail and uses
        ''' SubmitDataChangeWithBody instead of SubmitDataChange.
        ''' </summary>
        Public Function UpdateUser(ByVal Form As Form, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByVal UserEmail As String, ByVal ChangedUserEmail As String, ByVal UserSiteAccessChanges As UserSiteAccessChanges, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            'don't forget to check the security area security value before calling this function - only security level 99 do this
            Dim Params As New ApiRequest
            Params.CoreApi = BridaToAPIv2_0
            Params.ApiKey = Email
            Params.ApiSecret = Password
            Params.RoutingServer3 = MasqueradeAs
            Params.SessionToken = UserEmail
            ' RequestBody is filled only by this function in the module, and it is paired with the
            ' WithBody worker.
            Params.RequestBody = ChangedUserEmail
            Params.ResponseBody = BuildSiteAccessUpdateQuery(UserSiteAccessChanges)
            Params.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            Params = _comodLockForm.DoProcess(Form, AddressOf SubmitDataChangeWithBody, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
            If Not Params Is Nothing Then
                If Params.IsSuccessful Then
                    'success
                    UpdateUser = True
                    Exit Function
                Else
                    If Not SuppressAllErrorMessages Then
                        MessageBox.modMessageBox.Show(Form, Params.ClientAddress, My.Application.Info.AssemblyName)
                    End If
                End If
            End If
            UpdateUser = False
        End Function


        ''' <summary>
        ''' Sends only the new display name, placed in UserEmail, through SubmitSiteAccessChange; no
        ''' site access query is built here.
        ''' </summary>
        Public Function UpdateDisplayName(ByVal Form As Form, ByVal Email As String, ByVal Password As String, ByVal DisplayName As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            'don't forget to check the security area security value before calling this function - only security level 99 do this
            Dim Params As New ApiRequest
            Params.CoreApi = BridaToAPIv2_0
            Params.ApiKey = Email
            Params.ApiSecret = Password
            Params.UserEmail = DisplayName
            Params.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            Params = _comodLockForm.DoProcess(Form, AddressOf SubmitSiteAccessChange, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
            If Not Params Is Nothing Then
                If Params.IsSuccessful Then
                    'success
                    UpdateDisplayName = True
                    Exit Function
                Else
                    If Not SuppressAllErrorMessages Then
                        MessageBox.modMessageBox.Show(Form, Params.ClientAddress, My.Application.Info.AssemblyName)
                    End If
                End If
            End If
            UpdateDisplayName = False
        End Function


        ''' <summary>
        ''' Sends only the difference between the original and changed login settings, and skips the
        ''' server entirely when nothing differs.
        ''' </summary>
        Public Function WriteLoginSettings(ByVal Form As Form, ByVal Email As String, ByVal Password As String, ByVal OrigLoginSettings As Core.LoginSettings, ByVal ChangedLoginSettings As Core.LoginSettings, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            'don't forget to check the security area security value before calling this function - only security level 99 do this

            'note masquerading works slightly different here because the servers have to know WHO is changing the settings so they can only be changed while logged in under the normal name
            'otherwise the admin user would find out who the masquerading person was in the freind list!

            Dim Params As New ApiRequest
            Params.CoreApi = BridaToAPIv2_0
            Params.ApiKey = Email
            Params.ApiSecret = Password

            Params.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            ' The diff string from GetLoginSettingsDiffString is carried in ErrorMessage, so here
            ' that field holds outgoing data rather than an error.
            Params.ErrorMessage = BridaToAPIv2_0.GetLoginSettingsDiffString(OrigLoginSettings, ChangedLoginSettings)
            ' Comparisons evaluate left to right, so this reads ((text <> "") = False), which is
            ' true when nothing remains after removing an empty wrapper. A diff of just
            ' "<LoginSettings></LoginSettings>" becomes "" and returns True with no request. A
            ' diff of "<LoginSettings><X>1</X></LoginSettings>" still has content and goes on to
            ' SendUpdateRequest.
            If (Params.ErrorMessage.Replace("<LoginSettings></LoginSettings>", "") <> "" = False) Then
                Return True
            End If
            ' Reached only with a non-empty diff.
            Params = _comodLockForm.DoProcess(Form, AddressOf SendUpdateRequest, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
            If Not Params Is Nothing Then
                If Params.IsSuccessful Then
                    'success
                    Return True
                Else
                    If Not SuppressAllErrorMessages Then
                        MessageBox.modMessageBox.Show(Form, Params.ClientAddress, My.Application.Info.AssemblyName)
                    End If
                End If
            End If

            Return False
        End Function


        ''' <summary>
        ''' Asks for a password reset for Email through SendDetailedRequest and hands back MfaCode
        ''' of the returned request through outGUID.
        ''' </summary>
        Public Function RequestPasswordReset(ByVal Form As Form, ByVal Email As String, ByRef outGUID As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim Params As New ApiRequest
            Params.ApiKey = Email
            Params.StatusText = ""
            ' Unlike the other functions, this one tolerates a missing BridaToAPIv2_0: DeviceId is
            ' then left unset, and CoreApi is never filled in either case.
            If BridaToAPIv2_0 IsNot Nothing Then
                Params.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            End If

            Params = _comodLockForm.DoProcess(Form, AddressOf SendDetailedRequest, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
            If Not Params Is Nothing Then
                If Params.IsSuccessful Then
                    ' outGUID is written only on success; on any False return it keeps the value
                    ' the caller passed in.
                    outGUID = Params.MfaCode
                    Return True
                Else
                    If Not SuppressAllErrorMessages Then
                        MessageBox.modMessageBox.Show(Form, Params.ClientAddress, My.Application.Info.AssemblyName)
                    End If
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' Looks up the API key and secret for one site through FetchSiteDetails, using
        ''' PureAPIDetails, whose success flag is RetVal rather than IsSuccessful.
        ''' </summary>
        Public Function GetPureAPIDetailsFromAccess(ByVal Form As Form, ByVal ForSite As String, ByRef outAPIKey As String, ByRef outAPISecret As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim Params As New PureAPIDetails
            Params.SiteName = ForSite
            Params.RoutingServer = BridaToAPIv2_0.ROUTING_SERVER

            Params = _comodLockForm.DoProcess(Form, AddressOf FetchSiteDetails, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
            If Not Params Is Nothing Then
                If Params.RetVal Then
                    ' Exactly one item must come back. Zero or several items count as failure and
                    ' leave both out parameters unwritten; with two items, for example, the
                    ' message reads "api key and secret 2".
                    If Params.Items.Count = 1 Then
                        outAPIKey = Params.Items(0).APIKey
                        outAPISecret = Params.Items(0).APISecret

                        'got it, finish the process now
                        Return True
                    Else
                        If Not SuppressAllErrorMessages Then
                            MessageBox.modMessageBox.Show(Form, "api key and secret " & Params.Items.Count, My.Application.Info.AssemblyName)
                        End If

                        Try
                            ' The notification is sent even when messages are suppressed, and the
                            ' empty Catch swallows any error so the function still ends in Return
                            ' False.
                            SendEmailViaCloud("admin@company.example", "support@company.example", "new license issued for " & ForSite & " - " & _comodFiles.AppCredentials.Username, "api key and secret " & Params.Items.Count, Nothing)
                        Catch
                        End Try
                    End If
                Else
                    If Not SuppressAllErrorMessages Then
                        ' A RetVal of False shows the Error text, not ClientAddress as the
                        ' ApiRequest functions do.
                        MessageBox.modMessageBox.Show(Form, Params.Error, My.Application.Info.AssemblyName)
                    End If
                End If

            End If

            Return False
        End Function


        ''' <summary>
        ''' Takes its own Core as a parameter that shadows the shared BridaToAPIv2_0, so it works
        ''' against whatever core the caller passes and copies PassThroughIPFromWebServer from it
        ''' into StatusText.
        ''' </summary>
        Public Function GetAPIKeysAndSecrets(ByVal BridaToAPIv2_0 As Core, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByVal DisplayNameMoveToServerFromLocOpts As String, ByRef outAuthDetails As AuthDetails, ByRef outError As String) As Boolean
            Dim Params As New ApiRequest
            Params.CoreApi = BridaToAPIv2_0
            Params.ApiKey = Email
            Params.ApiSecret = Password
            Params.StatusText = BridaToAPIv2_0.PassThroughIPFromWebServer
            Params.RoutingServer3 = MasqueradeAs
            Params.UserEmail = DisplayNameMoveToServerFromLocOpts
            Params.DeviceId = BridaToAPIv2_0.ROUTING_SERVER

            ' Form is Nothing here, and this function shows no message itself; the caller learns
            ' of failure only through the return value and outError.
            Params = _comodLockForm.DoProcess(Nothing, AddressOf RequestAuthDetails, Params, "", "", False)
            If Not Params Is Nothing Then
                If Params.IsSuccessful Then
                    'success
                    outAuthDetails = Params.AuthInfo
                    Return True
                Else
                    ' outError is set only when a request came back unsuccessful; if DoProcess
                    ' returns Nothing, both out parameters stay untouched and False is returned.
                    outError = Params.ClientAddress
                End If
            End If

            Return False
        End Function

    End Module
End Namespace
