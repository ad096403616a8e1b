' Keeps shared Xero connection state in module-level fields and works through three steps that
' read and write it. SetLoginDetails loads scopes, API base and redirect address from the string
' table according to the payroll format, and clears the cached token when the login settings
' change. PromptForXeroToken asks modAPIOAuthv2_0 for a token and opens the browser as often as
' that call asks. CheckXeroVersion fetches organisation data through GetAPIResponse and records
' whether the organisation is NZ or AU. The endpoint fields are set only by SetLoginDetails, so it
' needs to run before the other steps.
Imports System.Security.Cryptography.X509Certificates
Imports WelroDex.OAuthUtilsv2_0

Namespace WelroDex.XeroJSON
    Partial Public Module modXero
        ''' <summary>
        ''' These fields are module-level, so one copy is shared by every caller in the process. The
        ''' Saved* fields hold the last login settings so later calls can detect a change.
        ''' </summary>
        Dim ApiBase As String
        Dim RedirectUrl As String
        Dim Scopes As String
        Dim SavedUserName As String
        Dim SavedPassword As String
        Dim SavedUseManualWebAuth As Boolean
        Dim SavedUseFullManualWebAuth As Boolean
        Dim SavedOrgName As String
        Dim ExpiresInSeconds As Integer
        Dim CachedAccessToken As String
        Dim CachedRefreshToken As String
        Dim IsLoginPending As Boolean
        ''' <summary>
        ''' Setting this to Now marks the current token as already expired.
        ''' </summary>
        Public mtXeroTokenExpiresAt As Date
        Dim AccessToken As String
        Dim ExpectedUrl As String
        Dim ExpiryOffset As Integer
        Dim IsAuthenticated As Boolean
        Dim RequestTimer As Stopwatch
        Dim TenantId As String
        Dim ConnectionName As String
        Dim CurrentOrgName As String
        Dim HasPendingAuth As Boolean
        Dim AuthorizationCode As String
        ''' <summary>
        ''' CheckXeroVersion sets Version and CheckedVersion, and SetLoginDetails clears
        ''' CheckedVersion when the login settings change.
        ''' </summary>
        Public Version As enumXeroVersion
        Public CheckedVersion As Boolean
        Dim ApiStopwatch As Stopwatch
        Dim OwnerForm As Form
        Dim IsInitialized As Boolean
        Dim IsLoaded As Boolean
        Dim Certificate As X509Certificate2

        Private Declare Function UrlMkSetSessionOption Lib "urlmon.dll" (ByVal dwOption As Integer, ByVal pBuffer As String, ByVal dwBufferLength As Integer, ByVal dwReserved As Integer) As Integer


        ''' <summary>
        ''' Joins the base64 pieces, decodes them and builds the certificate, caching it in
        ''' Certificate as well as returning it. Text that is not valid base64 makes
        ''' Convert.FromBase64String throw.
        ''' </summary>
        Private Function LoadCertificate() As X509Certificate2
            Dim certFile As String
            certFile = "CERTIFICATE_PFX_BASE64_PART_1"
            certFile += "CERTIFICATE_PFX_BASE64_PART_2"
            certFile += "CERTIFICATE_PFX_BASE64_PART_3"
            certFile += "CERTIFICATE_PFX_BASE64_PART_4"
            Certificate = New X509Certificate2(Convert.FromBase64String(certFile))
            Return Certificate
        End Function

        Public Sub SetLoginDetails(ByVal Form As Form, ByVal PayrollFormat As enmPayrollFormat, ByVal SiteName As String, ByVal XeroUserName As String, ByVal XeroPassword As String, ByVal UseManualWebAuth As Boolean, ByVal UseFullManualWebAuth As Boolean, ByVal DefaultOrgName_RequiredIfMultipleOrgs As String)
            ' A blank site name, or one equal to the string-table sentinel, falls back to the
            ' session user name.
            If SiteName = GetString(25274) OrElse SiteName = "" Then
                SiteName = WelroDex.Cloud.Session.modSession.Username
            End If

            ' The web-auth-once format only sets endpoints and the organisation name, skipping the
            ' registry check and the credential-change reset.
            If PayrollFormat = enmPayrollFormat.XERO_WEB_AUTH_ONCE Then
                Scopes = Global.StringTable.StringTable.GetMessageText(288680)
                ApiBase = Global.StringTable.StringTable.GetMessageText(288700)
                RedirectUrl = GetString(288764)
                CurrentOrgName = SiteName
            Else
                Scopes = Global.StringTable.StringTable.GetMessageText(281440)
                ApiBase = GetString(281312)
                RedirectUrl = GetString(281376)

                ' If the registry value differs from the expected one, the DWORD is written and a
                ' message is shown. The sub then returns, so the debug window and IsLoginPending
                ' are not set on that call.
                If My.Computer.Registry.GetValue(GetString(260792) & If(Environment.Is64BitOperatingSystem, GetString(260852), "") & Global.StringTable.StringTable.GetMessageText(260880), My.Application.Info.AssemblyName & GetString(261030), "") <> GetString(261042) Then
                    Try
                        My.Computer.Registry.SetValue(Global.StringTable.StringTable.GetMessageText(260792) & If(Environment.Is64BitOperatingSystem, GetString(260852), "") & GetString(260880), My.Application.Info.AssemblyName & GetString(261030), 11000, Microsoft.Win32.RegistryValueKind.DWord)
                        MessageDialogs.MessageBoxCompat.ShowMessage(Form, GetString(261056) & My.Application.Info.AssemblyName, MsgBoxStyle.OkOnly, Nothing)
                    Catch ex As Exception
                        MessageDialogs.MessageBoxCompat.ShowMessage(Form, GetString(261124) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                    End Try
                    Return
                End If

                ' The reset is skipped when either manual flag stays on. For example, saved manual
                ' True and new manual True make the first Not False, so the stored settings are
                ' kept.
                If Not (UseManualWebAuth = SavedUseManualWebAuth AndAlso UseManualWebAuth) AndAlso Not (UseFullManualWebAuth = SavedUseFullManualWebAuth AndAlso UseFullManualWebAuth) Then

                    ' A change in any one of the five settings is enough to trigger the reset.
                    If XeroUserName <> SavedUserName OrElse XeroPassword <> SavedPassword OrElse UseManualWebAuth <> SavedUseManualWebAuth OrElse UseFullManualWebAuth <> SavedUseFullManualWebAuth OrElse DefaultOrgName_RequiredIfMultipleOrgs <> SavedOrgName Then

                        SavedUserName = XeroUserName
                        SavedPassword = XeroPassword
                        SavedUseManualWebAuth = UseManualWebAuth
                        SavedUseFullManualWebAuth = UseFullManualWebAuth

                        SavedOrgName = DefaultOrgName_RequiredIfMultipleOrgs
                        ' Clearing the token and expiring it forces a fresh login, and clearing
                        ' CheckedVersion makes the organisation version be detected again.
                        AccessToken = ""
                        mtXeroTokenExpiresAt = Now
                        CheckedVersion = False
                    End If
                End If
            End If

            ' The debug window is shown only for system engineers and is recreated if it was
            ' closed and disposed.
            If _comodFiles.Access.IsSystemEngineer Then
                If _comodMain.gfrmDebugAPI Is Nothing OrElse _comodMain.gfrmDebugAPI.IsDisposed Then
                    _comodMain.gfrmDebugAPI = New frmDebugAPI()
                End If
                _comodMain.gfrmDebugAPI.Show()
            End If

            IsLoginPending = True

        End Sub

        ''' <summary>
        ''' Returns False on a failed token request or when the user cancels. Otherwise it repeats
        ''' for as long as the token call asks for the browser to be opened.
        ''' </summary>
        Private Function PromptForXeroToken(Form As Form) As Boolean
            Dim OpenBrowser As Boolean
            Dim LoginUrl As String
            OpenBrowser = False
            LoginUrl = ""
            Do
                If modAPIOAuthv2_0.GetXeroToken(Form, CurrentOrgName, OpenBrowser, LoginUrl, AccessToken, ExpectedUrl, "", AuthorizationCode, True, False) = False Then
                    Return False
                End If
                If OpenBrowser Then
                    ' Process.Start on a URL opens it in the default browser, and the user presses
                    ' OK after logging in to retry the token call.
                    Process.Start(LoginUrl)
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Form, Global.StringTable.StringTable.GetMessageText(288528), MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then Return False
                End If
            Loop While OpenBrowser
            '===
            HasPendingAuth = AuthorizationCode <> ""
            ' An authorization code that is still held afterwards is recorded as a pending
            ' authorization.
            Return True
        End Function


        ''' <summary>
        ''' Returns True and sets CheckedVersion only when the request and the parsing succeed.
        ''' </summary>
        Public Function CheckXeroVersion(Form As Form, PayrollFormat As enmPayrollFormat, ByRef outError As String) As Boolean
            Dim JSON As String = ""
            Dim Org As OrginasationData
            Dim V As String


            Try
                If GetAPIResponse(Form, PayrollFormat, GetString(296994), JSON, GetString(297024), "", True, outError, True, True) = False Then Return False

                Org = JSONUtils.JSON_Deserialise(Of OrginasationData)(JSON)
                ' Data that cannot be deserialised defaults the version to AU.
                If Org Is Nothing Then
                    Version = enumXeroVersion.AU
                Else
                    ' Only the first organisation is read. An empty list throws, which the Catch
                    ' below turns into a message and a False result.
                    V = Org.Organisations(0).Version

                    If V = Global.StringTable.StringTable.GetMessageText(297120) Then
                        Version = enumXeroVersion.NZ
                    Else
                        Version = enumXeroVersion.AU
                    End If
                End If

                CheckedVersion = True

                Return True
            Catch ex As Exception
                ' The message joins the exception text and any inner exception text.
                MessageDialogs.MessageBoxCompat.ShowMessage(Form, ex.Message & Global.StringTable.StringTable.GetMessageText(4832) & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ""), MsgBoxStyle.OkOnly, Nothing)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Returns Object, so comparisons made with its result elsewhere in the module are
        ''' late-bound.
        ''' </summary>
        Friend Function GetString(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function
    End Module

End Namespace
