Imports WelroDex

Namespace LoginDialogs2
    Friend Class LoginForm
        Public _siteSelected As Boolean
        Public _selectedSite As clAccess.Site
        Public _loginCompleted As Boolean = True
        Public Shared SiteSelectionShown As Boolean

        Protected bDoLogin As Boolean
        Protected _allowSiteSwitch As Boolean
        Protected _rememberLogin As Boolean

        Protected Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

        End Sub

        Public Sub New(ByVal pbDoLogin As Boolean, ByVal pbAllowSiteSwitch As Boolean, ByVal pbRememberLogin As Boolean)

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            bDoLogin = pbDoLogin
            _allowSiteSwitch = pbAllowSiteSwitch
            _rememberLogin = pbRememberLogin
        End Sub

        Private Sub frmLogin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
            Dim vsAppParentPath As String = My.Computer.FileSystem.GetParentPath(My.Application.Info.DirectoryPath)

            If My.Computer.FileSystem.FileExists(vsAppParentPath & StringTable.StringTable.GetMessageText(231464)) Then
                If My.Computer.Keyboard.CtrlKeyDown AndAlso My.Computer.Keyboard.ShiftKeyDown Then
                    chkTSAutoAuth.Visible = True
                End If
            End If
        End Sub

        Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
                Exit Sub
            End If

            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
            cboAction.SelectedIndex = 0

            If _comodMain.gsSystemEngineerPasswordFromCommandLine <> "" Then
                txtPassword.Enabled = False
            End If
        End Sub

        Private Sub frmLogin_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
            Dim vCollAPIUsernames As List(Of ObsaTo.Core.EmailAddressUsername)
            Dim vAPILogin As clLocOpts.clAPILoginEntry
            Dim viAPIPos, viPos As Integer
            Dim vsAppParentPath As String

            If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
                Exit Sub
            End If

            lnkForgot.Text = StringTable.StringTable.GetMessageText(227610)

            If App.RosterHelpers.ItemCount > -1 Then
                vCollAPIUsernames = Nothing
                If WelroDex.LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.GetUsernamesFromEmailAddresses(Me, WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.ItemCount, vCollAPIUsernames, True, True) Then
                    _comodSerialise.ReadLocOpts(Me, "", "")

                    For viAPIPos = 0 To _comodFiles.LocOpts.APILogins.Count - 1
                        vAPILogin = _comodFiles.LocOpts.APILogins(viAPIPos)
                        For viPos = 0 To vCollAPIUsernames.Count - 1
                            If vCollAPIUsernames(viPos).Email = vAPILogin.Email Then
                                If vCollAPIUsernames(viPos).Username.Trim <> "" Then
                                    vAPILogin.DisplayName = vCollAPIUsernames(viPos).Username
                                End If
                            End If
                        Next
                        vAPILogin = Nothing
                    Next

                    _comodSerialise.WriteLocOpts(Me)
                End If
            End If

            doLoadUsers()

            'Load previously typed username into username field
            Try
                If cboUsername.SelectedIndex = -1 Then
                    cboUsername.Text = _comodFiles.LocOpts.LastUsername
                End If
            Catch ex As Exception
            End Try

            If cboUsername.SelectedIndex <> -1 Then
                txtPassword.Focus()
            End If

            If My.Computer.Keyboard.CtrlKeyDown AndAlso My.Computer.Keyboard.ShiftKeyDown Then
                Exit Sub
            End If

            vsAppParentPath = My.Computer.FileSystem.GetParentPath(My.Application.Info.DirectoryPath)
            If My.Computer.FileSystem.FileExists(vsAppParentPath & StringTable.StringTable.GetMessageText(231464)) Then
                If _comodFiles.LocOpts.ForceTSAutoAuth Then
                    chkTSAutoAuth.Checked = _comodFiles.LocOpts.ForceTSAutoAuth
                    chkTSAutoAuth.Visible = _comodFiles.LocOpts.ForceTSAutoAuth
                    cboUsername.Text = _comodFiles.LocOpts.TSAutoAuthUsername
                    txtPassword.Text = _comodFiles.LocOpts.TSAutoAuthPassword
                    Call OK()
                End If
            End If
        End Sub

#Region "LOGIN CONTROLS"
        Private Sub doLoadUsers()
            Dim viI As Integer
            Dim viMax As Integer
            Dim vlCollLoadedAPINames As List(Of String)

            cboUsername.Items.Clear()
            _comodSerialise.ReadLocOpts(Me, "", "")
            _comodFiles.LocOpts.APILogins.Sort(Function(x As clLocOpts.clAPILoginEntry, y As clLocOpts.clAPILoginEntry) x.DisplayName.CompareTo(y.DisplayName))
            cboUsername.Sorted = False

            vlCollLoadedAPINames = New List(Of String)
            viMax = _comodFiles.LocOpts.APILogins.Count - 1
            For viI = 0 To viMax
                If vlCollLoadedAPINames.Contains(_comodFiles.LocOpts.APILogins(viI).DisplayName.Trim) Then
                    cboUsername.Items.Add(New LoginEntryItem(_comodFiles.LocOpts.APILogins(viI), True))
                Else
                    cboUsername.Items.Add(New LoginEntryItem(_comodFiles.LocOpts.APILogins(viI), False))
                    vlCollLoadedAPINames.Add(_comodFiles.LocOpts.APILogins(viI).DisplayName.Trim)
                End If
            Next

            If _comodMain.gsSystemEngineerPasswordFromCommandLine = "" Then
                cboUsername.Items.Add(StringTable.StringTable.GetMessageText(231492))
            End If

            If cboUsername.Items.Count = 2 Then
                cboUsername.SelectedIndex = 0
            End If

            If _comodFiles.LocOpts.APILogins.Count = 0 Then
                'No existing logins
                Call doAddUser()
            End If
        End Sub
#End Region

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            Call OK()
        End Sub

        Private Sub txtPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress
            If e.KeyChar = ControlChars.Cr Then
                e.Handled = True
                Call OK()
            End If
        End Sub

        Private Sub OK()
            If AppSettings.ControlHelpers.CaptureInProgress Then
                Using vWaiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                    doLogin(vWaiting)
                End Using
            Else
                doLogin(Nothing)
            End If
        End Sub

        Private Sub doLogin(Optional ByVal pWaiting As AppSettings.ControlHelpers.WaitingOverlay = Nothing)
            Dim vbReadOnly As Boolean
            Dim vloSelectedUser As LoginEntryItem
            Dim vbMFASetupRequired As Boolean
            Dim vsMFAUsername, vsMFAReference As String
            Dim viMax, viPos As Integer
            Dim vfrmSelectSite As frmSelectSite
            Dim vbMFARequired As Boolean
            Dim vsMFAToken As String
            Dim vbOfferReadOnly, vbIsBureauSite As Boolean
            Dim vlSites As List(Of frmSelectSite.clSite) = Nothing

            If cboUsername.SelectedIndex = -1 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(231520), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            _comodSerialise.ReadLocOpts(Me, "", "")
            _comodFiles.LocOpts.LastUsername = cboUsername.Text
            _comodSerialise.WriteLocOpts(Me)

            vbReadOnly = False
            vbOfferReadOnly = False
            vloSelectedUser = DirectCast(cboUsername.SelectedItem, LoginEntryItem)
            vbMFASetupRequired = False
            vbMFARequired = False
            vsMFAUsername = ""
            vsMFAReference = ""

            If Not _comodMain.CreateAccessFromUserLogin(Me, vloSelectedUser.Email, txtPassword.Text, vloSelectedUser.DisplayName, My.Computer.Keyboard.CtrlKeyDown AndAlso My.Computer.Keyboard.ShiftKeyDown, vbOfferReadOnly, False, vbMFASetupRequired, vbMFARequired, _comodMain.gbAllowMax24HoursMFAToken, vsMFAUsername, vsMFAReference) Then
                Exit Sub
            End If

            If vbMFARequired Then
                If _comodMain.gsLastMFATokenWasFor <> vsMFAUsername Then
                    vsMFAToken = _comodFiles.AppCredentials(vsMFAUsername).Token
                    If vsMFAToken = "" Then
                        If pWaiting IsNot Nothing Then
                            pWaiting.ClearImage()
                        End If
                        Dim vfrmMFA As New frmNewLookMFA(vsMFAUsername, vsMFAReference, False)
                        vfrmMFA.ShowDialog(Me)
                        If vfrmMFA.retCancelled Then
                            Exit Sub
                        End If
                        If pWaiting IsNot Nothing Then
                            pWaiting.ShowWaitingImage()
                        End If
                        _comodMain.gsLastMFATokenWasFor = vsMFAUsername
                    Else
                        _comodMain.BridaToAPIv2_0.SetMFAToken(vsMFAToken, _comodFiles.AppCredentials(vsMFAUsername).UTCExpiry)
                    End If
                End If
            ElseIf vbMFASetupRequired Then
                If Not vbMFARequired Then
                    If pWaiting IsNot Nothing Then
                        pWaiting.ClearImage()
                    End If
                    Dim vfrmMFASetup As New frmNewLookMFASetup(vsMFAUsername, vsMFAReference)
                    vfrmMFASetup.ShowDialog(Me)
                    If vfrmMFASetup.retCancelled Then
                        Exit Sub
                    End If
                    If pWaiting IsNot Nothing Then
                        pWaiting.ShowWaitingImage()
                    End If
                End If
            End If

            If vbOfferReadOnly Then
                If pWaiting IsNot Nothing Then
                    pWaiting.ClearImage()
                End If
                vbReadOnly = MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(231574), MsgBoxStyle.YesNo, StringTable.StringTable.GetMessageText(231652)) = System.Windows.Forms.DialogResult.Yes
                If pWaiting IsNot Nothing Then
                    pWaiting.ShowWaitingImage()
                End If
            End If

            If Not _comodFiles.Access.AttemptLogin(vbReadOnly, Me, cboUsername.Text, txtPassword.Text, pWaiting) Then
                For Each vCtl As Object In Me.Controls
                    CallByName(vCtl, StringTable.StringTable.GetMessageText(29776), CallType.Let, False)
                Next
                If pWaiting IsNot Nothing Then
                    pWaiting.ClearImage()
                End If
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(231752), MsgBoxStyle.OkOnly, Nothing)
                For Each vCtl As Object In Me.Controls
                    CallByName(vCtl, StringTable.StringTable.GetMessageText(29776), CallType.Let, True)
                Next
                txtPassword.SelectAll()
                txtPassword.Focus()
                Exit Sub
            End If

            If bDoLogin Then
                If Not AppSettings.ControlHelpers.CaptureInProgress Then
                    vlSites = New List(Of frmSelectSite.clSite)

                    viMax = _comodFiles.Access.Sites.Count - 1
                    For viPos = 0 To viMax
                        If _comodFiles.Access.SiteIsAvailable(_comodFiles.Access.Sites(viPos).Username) Then
                            vbIsBureauSite = False
                            If _comodFiles.Access.Sites(viPos).PureAPIIsCentralisedPayrollBureau Then
                                vbIsBureauSite = True
                            End If
                            If Not vbIsBureauSite OrElse _rememberLogin Then
                                vlSites.Add(New frmSelectSite.clSite(_comodFiles.Access.Sites(viPos).Name, viPos, _comodFiles.Access.Sites(viPos).Username))
                            End If
                        End If
                    Next

                    If Not _comodFiles.Access.PureAPIMainSiteIsCentralisedPayrollBureau OrElse Application.ProductName = StringTable.StringTable.GetMessageText(231670) Then
                        If _comodFiles.Access.MainSiteIsAvailable() Then
                            vlSites.Insert(0, New frmSelectSite.clSite(_comodFiles.Access.MainSiteName, -1, _comodFiles.AppCredentials.Username))
                        End If
                    End If

                    If vlSites.Count > 1 Then
                        If pWaiting IsNot Nothing Then
                            pWaiting.ClearImage()
                        End If
                        vfrmSelectSite = New frmSelectSite(vlSites)
                        SiteSelectionShown = True
                        vfrmSelectSite.ShowDialog(Me)
                        vfrmSelectSite.Dispose()
                        If vfrmSelectSite.retCancelled Then
                            Me.Close()
                            Exit Sub
                        End If
                        _siteSelected = Not (vfrmSelectSite.retIndex = -1)
                        If _siteSelected Then
                            _selectedSite = _comodMain.Clone(Of clAccess.Site)(_comodFiles.Access.Sites(vfrmSelectSite.retIndex))
                        End If
                    Else
                        If Not _allowSiteSwitch OrElse Not _comodFiles.Access.MainSiteIsAvailable() Then
                            If vlSites.Count > 0 AndAlso vlSites(0).Index <> -1 Then
                                _siteSelected = True
                                _selectedSite = _comodMain.Clone(Of clAccess.Site)(_comodFiles.Access.Sites(vlSites(0).Index))
                            End If
                        End If
                    End If

                    If vlSites.Count = 0 Then
                        If Not _comodFiles.Access.MainSiteIsAvailable() Then
                            If pWaiting IsNot Nothing Then
                                pWaiting.ClearImage()
                            End If
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(211204), MsgBoxStyle.OkOnly, Nothing)
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                End If
            End If

            If pWaiting IsNot Nothing Then
                pWaiting.ShowWaitingImage()
            End If

            _comodSerialise.ReadLocOpts(Me, "", "")
            If chkTSAutoAuth.Visible AndAlso chkTSAutoAuth.Checked Then
                _comodFiles.LocOpts.ForceTSAutoAuth = True
                _comodFiles.LocOpts.TSAutoAuthUsername = cboUsername.Text
                _comodFiles.LocOpts.TSAutoAuthPassword = txtPassword.Text
            Else
                _comodFiles.LocOpts.ForceTSAutoAuth = False
            End If
            _comodSerialise.WriteLocOpts(Me)

            vloSelectedUser = DirectCast(cboUsername.SelectedItem, LoginEntryItem)
            If vbReadOnly Then
                _comodMain.gsPureAPILoggedInUserDescription = StringTable.StringTable.GetMessageText(231718)
            Else
                _comodMain.gsPureAPILoggedInUserDescription = vloSelectedUser.DisplayName
            End If

            _loginCompleted = False
            Me.Close()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
            Me.Close()
        End Sub

        Private Sub lnkForgot_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkForgot.LinkClicked
            Dim vsEmail, vsMessage As String

            If cboUsername.SelectedIndex = -1 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(231520), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            vsEmail = DirectCast(cboUsername.SelectedItem, LoginEntryItem).Email
            vsMessage = ""
            If WelroDex.SecurityUtilsv2_0.modAPISecurityv2_0.RequestPasswordReset(Me, vsEmail, vsMessage, True, False) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(229568) & vsEmail & StringTable.StringTable.GetMessageText(17374), MsgBoxStyle.OkOnly, Nothing)
            End If
        End Sub

        Private Sub cboUsername_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUsername.SelectedIndexChanged
            If cboUsername.Text = StringTable.StringTable.GetMessageText(231492) Then
                If My.Application.CommandLineArgs.Count = 5 OrElse Debugger.IsAttached Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(231790), MsgBoxStyle.OkOnly, Nothing)
                    Try
                        cboUsername.Text = _comodFiles.LocOpts.LastUsername
                    Catch ex As Exception
                    End Try
                    If cboUsername.SelectedIndex = cboUsername.Items.Count - 1 Then
                        cboUsername.SelectedIndex = -1
                    End If
                    If cboUsername.SelectedIndex <> -1 Then
                        txtPassword.Focus()
                    End If
                Else
                    Call doAddUser()
                End If
            End If
        End Sub

        Private Sub doAddUser()
            Dim frm As frmUserLoginAdd
            Dim lAPILogin As clLocOpts.clAPILoginEntry

            If AppSettings.ControlHelpers.CaptureInProgress Then
                frm = New frmNewLookUserLoginAdd(False, False, "", "")
            Else
                frm = New frmUserLoginAdd(False, False, "", "")
            End If
            frm.ShowDialog(Me)

            If frm.retCancelled Then
                Try
                    cboUsername.Text = _comodFiles.LocOpts.LastUsername
                Catch ex As Exception
                End Try
                If cboUsername.SelectedIndex = cboUsername.Items.Count - 1 Then
                    cboUsername.SelectedIndex = -1
                End If
                If cboUsername.SelectedIndex <> -1 Then
                    txtPassword.Focus()
                End If
            Else
                lAPILogin = New clLocOpts.clAPILoginEntry
                lAPILogin.Email = frm.retEmail
                lAPILogin.DisplayName = frm.retDisplayName
                _comodSerialise.ReadLocOpts(Me, "", "")
                _comodFiles.LocOpts.APILogins.Add(lAPILogin)
                _comodSerialise.WriteLocOpts(Me)
                doLoadUsers()
                cboUsername.Text = frm.retDisplayName
                txtPassword.Focus()
            End If
            frm.Dispose()
        End Sub

        Private Sub cboAction_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAction.SelectedIndexChanged
            Dim frm As frmUserLoginAdd
            Dim vloSelectedUser As LoginEntryItem
            Dim viI As Integer

            If cboUsername.SelectedIndex > -1 Then
                If cboUsername.SelectedIndex < cboUsername.Items.Count - 1 Then
                    Select Case cboAction.SelectedIndex
                        Case 1
                            If My.Application.CommandLineArgs.Count = 5 OrElse Debugger.IsAttached Then
                                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(231790), MsgBoxStyle.OkOnly, Nothing)
                            Else
                                vloSelectedUser = DirectCast(cboUsername.SelectedItem, LoginEntryItem)
                                If AppSettings.ControlHelpers.CaptureInProgress Then
                                    frm = New frmNewLookUserLoginAdd(False, True, vloSelectedUser.DisplayName, vloSelectedUser.Email)
                                Else
                                    frm = New frmUserLoginAdd(False, True, vloSelectedUser.DisplayName, vloSelectedUser.Email)
                                End If
                                frm.ShowDialog(Me)
                                If Not frm.retCancelled Then
                                    If frm.retDisplayName <> vloSelectedUser.DisplayName Then
                                        If WelroDex.SecurityUtilsv2_0.modAPISecurityv2_0.UpdateDisplayName(Me, vloSelectedUser.Email, frm.retPassword, frm.retDisplayName, True, False) Then
                                            _comodSerialise.ReadLocOpts(Me, "", "")
                                            For viI = 0 To _comodFiles.LocOpts.APILogins.Count - 1
                                                If _comodFiles.LocOpts.APILogins(viI).Email = vloSelectedUser.Email Then
                                                    _comodFiles.LocOpts.APILogins(viI).DisplayName = frm.retDisplayName
                                                    Exit For
                                                End If
                                            Next
                                            _comodSerialise.WriteLocOpts(Me)
                                            doLoadUsers()
                                            cboUsername.Text = frm.retDisplayName
                                            txtPassword.Focus()
                                        End If
                                    End If
                                End If
                            End If
                        Case 2
                            If My.Application.CommandLineArgs.Count = 5 OrElse Debugger.IsAttached Then
                                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(231790), MsgBoxStyle.OkOnly, Nothing)
                            ElseIf MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(231922) & cboUsername.Text & StringTable.StringTable.GetMessageText(232020), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = System.Windows.Forms.DialogResult.OK Then
                                vloSelectedUser = DirectCast(cboUsername.SelectedItem, LoginEntryItem)
                                _comodSerialise.ReadLocOpts(Me, "", "")
                                For viI = _comodFiles.LocOpts.APILogins.Count - 1 To 0 Step -1
                                    If _comodFiles.LocOpts.APILogins(viI).Email = vloSelectedUser.Email Then
                                        _comodFiles.LocOpts.APILogins.RemoveAt(viI)
                                    End If
                                Next
                                _comodSerialise.WriteLocOpts(Me)
                                doLoadUsers()
                            End If
                    End Select
                End If
            End If

            cboAction.SelectedIndex = 0
        End Sub

        Private Class LoginEntryItem
            Private _entry As clLocOpts.clAPILoginEntry
            Private _showEmail As Boolean

            Public Sub New(ByVal pEntry As clLocOpts.clAPILoginEntry, ByVal pbShowEmail As Boolean)
                _entry = pEntry
                _showEmail = pbShowEmail
            End Sub

            Public ReadOnly Property DisplayName As String
                Get
                    If _entry.DisplayName.Trim <> "" Then
                        Return _entry.DisplayName
                    Else
                        Return _entry.Email
                    End If
                End Get
            End Property

            Public ReadOnly Property Email As String
                Get
                    Return _entry.Email
                End Get
            End Property

            Public Overrides Function ToString() As String
                If _showEmail Then
                    Return _entry.DisplayName & StringTable.StringTable.GetMessageText(44902) & _entry.Email & StringTable.StringTable.GetMessageText(16844)
                Else
                    Return DisplayName
                End If
            End Function
        End Class
    End Class
End Namespace
