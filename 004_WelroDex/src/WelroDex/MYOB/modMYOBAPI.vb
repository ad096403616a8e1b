' Holds module-wide session state for a remote accounting API and prepares it for requests.
' SetLoginDetails records credentials, the endpoint choice and timeout settings, clears the cached
' token, auth code and company file list when those details change, and picks ActiveUrl.
' SelectCompanyFile then resolves a company file name or Id to its URI, fetching the list first if
' none is cached, and keeps that file's credentials. EnsureAuthenticated loops over token
' retrieval with a browser login step. ExecuteWithFormLock wraps a request so the calling form
' stays disabled with a wait cursor while it runs.
Imports System.Net
Imports System.Web

Namespace WelroDex.MYOB
    Partial Public Module modMYOBAPI
        ''' <summary>
        ''' Joined from three message texts; only the middle one passes through
        ''' HttpUtility.UrlEncode.
        ''' </summary>
        Private SavedAppSetting As String = StringTable.StringTable.GetMessageText(260180) & HttpUtility.UrlEncode(StringTable.StringTable.GetMessageText(41200)) & StringTable.StringTable.GetMessageText(260378)
        ''' <summary>
        ''' Starts at the same value SetLoginDetails assigns for the legacy endpoint, until
        ''' SetLoginDetails picks another.
        ''' </summary>
        Private ActiveUrl As String = StringTable.StringTable.GetMessageText(260456)
        Public Const DATE_FORMAT As String = "yyyy-MM-dd HH:mm:ss"
        Private LastUsername As String
        Private LastPassword As String
        Private SelectedCompanyName As String
        ''' <summary>
        ''' Empty means no company file is selected; SelectCompanyFile clears it before each lookup.
        ''' </summary>
        Private CompanyUrl As String = ""
        Private RequestBody As String
        Private RequestContentType As String
        Private IsLegacyEndpoint As Boolean
        Private OverrideHost As String = ""
        Private UseManualWebAuth As Boolean = False
        Private ApiErrorCount As Integer = 0
        Private PendingLoginToken As String
        Private PendingRefreshToken As String
        Private IsInitialised As Boolean = False
        Private LastTokenTime As DateTime = Now
        Private AccessToken As String
        Private AuthCode As String
        Private TimeoutEnabled As Boolean
        Private TimeoutSeconds As Integer
        Private RequestTimer As System.Diagnostics.Stopwatch
        ''' <summary>
        ''' Nothing means the list has not been fetched, and the CompanyFiles getter raises an error
        ''' in that state.
        ''' </summary>
        Private _companyFiles As List(Of _CompanyFileList.Item) = Nothing
        Public mbAPITokenRetrievedAtLeastOnce As Boolean = False
        Private _apiStopwatch As New System.Diagnostics.Stopwatch()
        Private ActiveForm As Form
        Private IsDebugEnabled As Boolean = False
        Private IsWebAuthActive As Boolean = False
        Private _cachedSuperFunds As List(Of _SuperFundList.Item) = Nothing

        Private Declare Function UrlMkSetSessionOption Lib "urlmon.dll" (ByVal dwOption As Integer, ByVal pBuffer As String, ByVal dwBufferLength As Integer, ByVal dwReserved As Integer) As Integer

        ''' <summary>
        ''' Repeats the token call while it reports bContinueCheckingSession, and each pass opens
        ''' tcFileTimeToLoad through the shell and waits for the user. A failed token call or a
        ''' Cancel click returns False at once. The loop ends with True only when a call succeeds
        ''' without asking to continue.
        ''' </summary>
        Private Function EnsureAuthenticated(ByVal Form As System.Windows.Forms.Form) As Boolean
            Dim bSuccess As Boolean = False
            Dim bContinueCheckingSession As Boolean = False
            Dim tcFileTimeToLoad As String = ""
            Do
                ' Falls back to the session user name when no site name is set, and that fallback
                ' stays in the shared field for later calls.
                If _comodMain.gsSiteNameToUseForAuthThroughAPI = "" Then
                    _comodMain.gsSiteNameToUseForAuthThroughAPI = WelroDex.Cloud.Session.modSession.Username
                End If
                bSuccess = WelroDex.OAuthUtilsv2_0.modAPIOAuthv2_0.GetMYOBToken(Form, _comodMain.gsSiteNameToUseForAuthThroughAPI, bContinueCheckingSession, tcFileTimeToLoad, AccessToken, True, False)
                If bSuccess = False Then
                    Return bSuccess
                End If
                If bContinueCheckingSession = True Then
                    Diagnostics.Process.Start(tcFileTimeToLoad)
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Form, "A web page has been opened on your default internet browser.  Please complete the login process and grant security access to enable automated integration. When complete, you will have to close the browser too. Click Cancel to go back to enter password details manually.", MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then
                        bSuccess = False
                        Return bSuccess
                    End If
                End If
            Loop While bContinueCheckingSession = True
            Return bSuccess
        End Function

        Public Property CompanyFiles As List(Of _CompanyFileList.Item)
            Get
                If _companyFiles Is Nothing Then
                    ' Raised instead of returning Nothing, so callers see a missing fetch rather
                    ' than an empty list; assigning Nothing through the setter restores this
                    ' state.
                    Err.Raise(-2147221503, Description:="Company files has not been retrieved from MYOB yet. You need to call the function ""GetCompanyFileList"" first.")
                End If
                Return _companyFiles
            End Get
            Set(ByVal value As List(Of _CompanyFileList.Item))
                _companyFiles = value
            End Set
        End Property

        ''' <summary>
        ''' Sets the endpoint and credentials that the other routines rely on, and IsInitialised
        ''' becomes True only when this routine reaches its end.
        ''' </summary>
        Sub SetLoginDetails(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal MyMYOBUserName As String, ByVal MyMYOBPassword As String, ByVal UseCloud As Boolean, ByVal UseManualWebAuth As Boolean, ByVal EnableTimeout As Boolean, ByVal TimeoutSeconds As Integer, Optional ByVal RemoteIPAddress As String = "")
            If PayrollFormat <> modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE Then
                ' If the registry value under this key differs from the expected text, the code
                ' writes DWORD 11000, tells the user and exits. All login fields and IsInitialised
                ' stay unchanged in that case, so a later call passes this check only if the write
                ' succeeded.
                If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE" & If(Environment.Is64BitOperatingSystem, "\Wow6432Node", "") & StringTable.StringTable.GetMessageText(260880), My.Application.Info.AssemblyName & StringTable.StringTable.GetMessageText(261030), "") <> StringTable.StringTable.GetMessageText(261042) Then
                    Try
                        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE" & If(Environment.Is64BitOperatingSystem, "\Wow6432Node", "") & StringTable.StringTable.GetMessageText(260880), My.Application.Info.AssemblyName & StringTable.StringTable.GetMessageText(261030), 11000, Microsoft.Win32.RegistryValueKind.DWord)
                        MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(261056) & My.Application.Info.AssemblyName, MsgBoxStyle.OkOnly, Nothing)
                    Catch ex As Exception
                        MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(261124) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                    End Try
                    Exit Sub
                End If

                Dim sUserAgent As String
                sUserAgent = StringTable.StringTable.GetMessageText(261188)
                UrlMkSetSessionOption(&H10000001, sUserAgent, sUserAgent.Length, 0)

                ' The cached token, auth code and company list are kept only when manual web auth
                ' was on before and stays on. Otherwise any change in user name, password,
                ' UseCloud, the manual flag or the remote host clears them. Example: two calls
                ' with manual auth True and different passwords keep the old token.
                If UseManualWebAuth <> modMYOBAPI.UseManualWebAuth OrElse UseManualWebAuth = False Then
                    If MyMYOBUserName <> LastUsername OrElse MyMYOBPassword <> LastPassword OrElse UseCloud <> IsLegacyEndpoint OrElse UseManualWebAuth <> modMYOBAPI.UseManualWebAuth OrElse OverrideHost <> RemoteIPAddress Then
                        AccessToken = ""
                        AuthCode = ""
                        _companyFiles = Nothing
                    End If
                End If
            End If

            Try
                ' ORs TLS 1.2 into the protocols already enabled instead of replacing them; any
                ' failure is ignored and the previous setting stays.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or System.Net.SecurityProtocolType.Tls12
            Catch
            End Try

            If _comodFiles.Access.IsSystemEngineer Then
                ' Reuses one debug window and creates a new one only when none exists or the old
                ' one has been disposed.
                If _comodMain.gfrmDebugAPI Is Nothing OrElse _comodMain.gfrmDebugAPI.IsDisposed Then
                    _comodMain.gfrmDebugAPI = New frmDebugAPI()
                End If
                _comodMain.gfrmDebugAPI.Show()
            End If

            LastUsername = MyMYOBUserName
            LastPassword = MyMYOBPassword
            OverrideHost = RemoteIPAddress
            IsLegacyEndpoint = UseCloud
            modMYOBAPI.UseManualWebAuth = UseManualWebAuth
            ' UseCloud takes precedence. A remote host counts only when it is non-empty and, once
            ' trimmed, differs from the stored text; it is then placed between two fixed texts to
            ' form the URL.
            If IsLegacyEndpoint Then
                ActiveUrl = StringTable.StringTable.GetMessageText(260456)
            ElseIf OverrideHost <> "" AndAlso Trim(OverrideHost) <> StringTable.StringTable.GetMessageText(261492) Then
                ActiveUrl = StringTable.StringTable.GetMessageText(89760) & OverrideHost & StringTable.StringTable.GetMessageText(261588)
            Else
                ActiveUrl = StringTable.StringTable.GetMessageText(261514)
            End If
            TimeoutEnabled = EnableTimeout
            modMYOBAPI.TimeoutSeconds = TimeoutSeconds
            IsInitialised = True
        End Sub

        Public Function SelectCompanyFile(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal MYOBDBName As String, ByVal MYOBDBUserName As String, ByVal MYOBDBPassword As String, ByRef outError As String, Optional ByVal ReEnableFormOnSuccess As Boolean = True) As Boolean
            If Form IsNot Nothing Then
                Form.UseWaitCursor = True
                Form.Enabled = False
            End If

            ' An empty cached list is treated like an unfetched one and triggers a fresh fetch.
            If _companyFiles Is Nothing OrElse _companyFiles.Count = 0 Then
                If GetCompanyFileList(Form, PayrollFormat, outError, False) = False Then
                    Return False
                End If
            End If

            CompanyUrl = ""
            ' Searches from the end, so when several entries match by name or by Id text, the last
            ' one in the list wins.
            For i As Integer = _companyFiles.Count - 1 To 0 Step -1
                If _companyFiles(i).Name = MYOBDBName OrElse _companyFiles(i).Id.ToString() = MYOBDBName Then
                    CompanyUrl = CompanyFiles(i).URI.ToString()
                    Exit For
                End If
            Next

            If CompanyUrl = "" Then
                outError = StringTable.StringTable.GetMessageText(261630) & MYOBDBName & StringTable.StringTable.GetMessageText(32296)
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
                Return False
            End If

            ' The company file credentials are stored in RequestBody and RequestContentType as
            ' they stand.
            SelectedCompanyName = MYOBDBName
            RequestBody = MYOBDBUserName
            RequestContentType = MYOBDBPassword
            ' With ReEnableFormOnSuccess False the form stays disabled, which lets a caller chain
            ' further calls under one lock.
            If ReEnableFormOnSuccess Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If
            Return True
        End Function

        Private Function ExecuteWithFormLock(Of T)(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal sRequestPath As String, ByVal sRequestContent As String, ByVal bOption As Boolean, ByRef Result As T, ByRef outError As String, Optional ByVal ReEnableFormOnSuccess As Boolean = True, Optional ByVal IsDataChange As Boolean = False) As Boolean
            If Form IsNot Nothing Then
                Form.Enabled = False
                Form.UseWaitCursor = True
            End If
            Dim bSuccess As Boolean = False
            ' When server changes are disabled for the session, a data-changing request reports
            ' success without being sent, and Result is left as passed in.
            If IsDataChange AndAlso WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer Then
                bSuccess = True
            Else
                bSuccess = ExecuteAndDeserialize(Of T)(Form, PayrollFormat, sRequestPath, sRequestContent, bOption, Result, outError, IsDataChange)
            End If
            ' Failure always unlocks the form; success unlocks it only when ReEnableFormOnSuccess
            ' is True.
            If ReEnableFormOnSuccess OrElse Not bSuccess Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If
            Return bSuccess
        End Function

        ''' <summary>
        ''' DirectCast throws InvalidCastException for a non-String argument, and Nothing fails on
        ''' .Length.
        ''' </summary>
        Friend Function GetStringLength(ByVal target As Object) As Integer
            Return DirectCast(target, String).Length
        End Function
    End Module
End Namespace
