' Signs a user in and builds the session's access state from the sites the server returns.
' Credentials come from the command line, an engineer login dialog, or the caller's email and
' password. They are passed to GetAPIKeysAndSecrets, and an empty site list can lead to a backup
' restore and one retry. A main site is then chosen and moved to the front of the list. The
' function fills the shared globals gOrigLoginSettings, gCurrentLoginSettings, _comodFiles.Access,
' AppCredentials and BridaToAPIv2_0. It may also update the display name stored in LocOpts.
Imports System.Runtime.CompilerServices
Imports WelroDex.SecurityUtilsv2_0

Namespace WelroDex
Partial Public Module _comodMain

    ''' <summary>
    ''' Returns False when the engineer dialog is cancelled, the first key fetch fails or no sites
    ''' are found, and True otherwise. outForceMFA and outMFAIsSetUp are only ever set to True here,
    ''' so callers must initialise them. outAllowEngineeringLevel is overwritten near the end.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function CreateAccessFromUserLogin(Form As Form,
                                              Email As String,
                                              Password As String,
                                              DisplayNameMoveToServerFromLocOpts As String,
                                              RequestLoginDetailsForSystemEngineer As Boolean,
                                              ByRef outAllowEngineeringLevel As Boolean,
                                              RunningMachineSetup As Boolean,
                                              ByRef outForceMFA As Boolean,
                                              ByRef outMFAIsSetUp As Boolean,
                                              ByRef outPayrollOrHREnabledForAtLeastOneSite As Boolean,
                                              ByRef EmailForMFA As String,
                                              ByRef PasswordForMFA As String) As Boolean


        ' Reset first because the site loop below only ever sets this flag to True.
        outPayrollOrHREnabledForAtLeastOneSite = False

        Dim Username2 As String = ""
        Dim Password2 As String = ""
        Dim Email2 As String = ""

        ' A non-empty engineer password from the command line takes precedence over
        ' RequestLoginDetailsForSystemEngineer, and no dialog is shown.
        If gsSystemEngineerPasswordFromCommandLine <> "" Then
            Username2 = gsSystemEngineerEmailFromCommandLine
            Password2 = gsSystemEngineerPasswordFromCommandLine
            Email2 = Email
            outAllowEngineeringLevel = True
        Else
            If RequestLoginDetailsForSystemEngineer Then
                Dim frm As frmUserLoginAdd
                ' Both dialog types are held in a frmUserLoginAdd variable, so the result fields
                ' read below are the same whichever one is shown.
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    frm = New frmNewLookUserLoginAdd(True,
                                                     False,
                                                     "",
                                                     "")
                Else
                    frm = New frmUserLoginAdd(True,
                                              False,
                                              "",
                                              "")
                End If
                frm.ShowDialog(Form)
                If frm.retCancelled Then
                    Return False
                End If
                ' The dialog's display name, plus a looked-up suffix, becomes the username. Its
                ' retEmail result becomes Password2, and Email2 keeps the caller's Email.
                Username2 = frm.retDisplayName & CStr(LookupString(229302))
                Password2 = frm.retEmail
                Email2 = Email
            Else
                ' On a plain login Email2 stays empty. That later makes outAllowEngineeringLevel
                ' False and selects the shorter no-sites message.
                Username2 = Email
                Password2 = Password
            End If
            outAllowEngineeringLevel = False
        End If

        ' The MFA outputs get the credentials actually sent to the server. In both engineer paths
        ' these differ from the Email and Password arguments.
        EmailForMFA = Username2
        PasswordForMFA = Password2

        Dim g As AuthDetails = Nothing

        ' g is filled through its ByRef argument, and every later step reads sites and settings
        ' from it.
        If GetAPIKeysAndSecrets(Form,
                                Username2,
                                Password2,
                                Email2,
                                DisplayNameMoveToServerFromLocOpts,
                                g,
                                True,
                                False) = False Then
            Return False
        End If

        ' This branch returns False with a message unless a backup is restored and sites come
        ' back, in which case sign-in continues with those sites.
        If g.Items.Count = 0 Then

            Dim ud As BackupList = Nothing

            ' The restore offer appears only if the backup list loads and has at least one entry.
            ' Otherwise control drops to the no-sites message below.
            If GetBackupList(Form,
                             Username2,
                             Password2,
                             Email2,
                             ud,
                             True,
                             True) Then
                If ud.Items.Count > 0 Then
                    Dim frmBackup As New frmNewLookBackup_API(False, Username2, Password2, Email2)
                    ShowFormDialog(frmBackup, Form)
                    ' Sign-in continues only when the backup form sets retCloseApp. Any other
                    ' outcome returns False with no message.
                    If Not frmBackup.retCloseApp Then
                        Return False
                    End If

                    ' Sites are fetched again after the restore. If this call fails, g is checked
                    ' again by the block below.
                    If GetAPIKeysAndSecrets(Form,
                                            Username2,
                                            Password2,
                                            Email2,
                                            DisplayNameMoveToServerFromLocOpts,
                                            g,
                                            True,
                                            False) Then
                        ' The message names the account only when Email2 is set, that is, in the
                        ' engineer paths.
                        If g.Items.Count = 0 Then
                            Dim sNoSitesMessage As String
                            If Email2 = "" Then
                                sNoSitesMessage = CStr(LookupString(258062))
                            Else
                                sNoSitesMessage = StringTable.StringTable.GetMessageText(258034) & Email2 & CStr(LookupString(32296))
                            End If
                            MessageDialogs.MessageBoxCompat.ShowMessage(Form,
                                                                        sNoSitesMessage & StringTable.StringTable.GetMessageText(258096),
                                                                        MsgBoxStyle.OkOnly,
                                                                        Nothing)
                            Return False
                        End If
                    End If
                End If
            End If

            ' g still has no sites unless the restore above brought some back.
            If g.Items.Count = 0 Then
                Dim sMessage As String
                If Email2 = "" Then
                    sMessage = CStr(LookupString(258062))
                Else
                    sMessage = StringTable.StringTable.GetMessageText(258034) & Email2 & StringTable.StringTable.GetMessageText(32296)
                End If
                MessageDialogs.MessageBoxCompat.ShowMessage(Form,
                                                            sMessage & StringTable.StringTable.GetMessageText(258096),
                                                            MsgBoxStyle.OkOnly,
                                                            Nothing)
                Return False
            End If
        End If

        ' gCurrentLoginSettings is set from Clone of the original rather than from the same
        ' reference.
        gOrigLoginSettings = g.LoginSettings

        gCurrentLoginSettings = Clone(gOrigLoginSettings)

        ' The access object takes its UserType from the first site as returned. This happens
        ' before the main site is moved to the front.
        _comodFiles.Access = New clAccess(g.Items(0).UserType)

        ' With exactly five command-line arguments the user type is also saved to location
        ' settings. The same arguments override the login credentials further down.
        If My.Application.CommandLineArgs.Count = 5 Then
            _comodFiles.AppCredentials.UserType = _comodFiles.Access.UserType
            SaveLocationSettings()
        End If

        ' This is empty on a plain login.
        _comodFiles.Access.PureAPIMasqueradingAs = Email2

        Dim MainSiteDescription As String = g.Items(0).Description

        Dim LoginUsername As String
        ' Stored AppCredentials are preferred here, but the two checks below can replace them. For
        ' example, with a stored key and secret and three sites the stored values stand. With one
        ' site, or with both stored values empty, the first site's name, key and secret are used.
        If String.IsNullOrEmpty(_comodFiles.AppCredentials.Username) = False Then
            LoginUsername = _comodFiles.AppCredentials.Username
        Else
            LoginUsername = g.Items(0).Name
        End If

        Dim LoginAPIKey As String
        If String.IsNullOrEmpty(_comodFiles.AppCredentials.APIKey) Then
            LoginAPIKey = g.Items(0).APIKey
        Else
            LoginAPIKey = _comodFiles.AppCredentials.APIKey
        End If

        Dim LoginAPISecret As String
        If String.IsNullOrEmpty(_comodFiles.AppCredentials.APISecret) Then
            LoginAPISecret = g.Items(0).APISecret
        Else
            LoginAPISecret = _comodFiles.AppCredentials.APISecret
        End If

        If g.Items.Count = 1 OrElse (_comodFiles.AppCredentials.APIKey = "" AndAlso _comodFiles.AppCredentials.APISecret = "") Then
            LoginUsername = g.Items(0).Name
            LoginAPIKey = g.Items(0).APIKey
            LoginAPISecret = g.Items(0).APISecret
        End If

        If _comodFiles.AppCredentials.APIKey = "" AndAlso _comodFiles.AppCredentials.APISecret = "" Then
            LoginUsername = g.Items(0).Name
            LoginAPIKey = g.Items(0).APIKey
            LoginAPISecret = g.Items(0).APISecret
        End If

        Dim perms As AuthDetails.Permissions = g.Items(0).Permissions
        Dim IsCentralisedPayrollBureau As Boolean = g.Items(0).IsCentralisedPayrollBureau
        Dim UseCrossRoster As Boolean = g.Items(0).CrossRosterCheck
        Dim UseCrossAvail As Boolean = g.Items(0).CrossAvailCheck

        ' Argument 1 is split on apisep and needs at least four parts. Parts 2 and 3 lose their
        ' first seven characters, so each must be at least seven long or Substring throws
        ' ArgumentOutOfRangeException.
        If My.Application.CommandLineArgs.Count = 5 Then

            Dim vals As List(Of String) = My.Application.CommandLineArgs(1).Split(apisep).ToList

            LoginUsername = My.Application.CommandLineArgs(3)

            LoginAPIKey = vals(2).Substring(7)

            LoginAPISecret = vals(3).Substring(7)

        End If

        Dim MainSiteFound As Boolean = False
        Dim IsMainSite As Boolean

        ' During machine setup a site matches on its API key and secret together; otherwise it
        ' matches on Name against LoginUsername. Only the first match is used.
        For i As Integer = 0 To g.Items.Count - 1

            If g.Items(i).EnablePayroll OrElse g.Items(i).EnableHR Then
                outPayrollOrHREnabledForAtLeastOneSite = True
            End If

            IsMainSite = False

            If RunningMachineSetup Then
                If g.Items(i).APIKey = LoginAPIKey Then
                    IsMainSite = (g.Items(i).APISecret = LoginAPISecret)
                Else
                    IsMainSite = False
                End If
            Else
                IsMainSite = (g.Items(i).Name = LoginUsername)
            End If

            If IsMainSite Then
                MainSiteDescription = g.Items(i).Description
                IsCentralisedPayrollBureau = g.Items(i).IsCentralisedPayrollBureau
                UseCrossRoster = g.Items(i).CrossRosterCheck
                UseCrossAvail = g.Items(i).CrossAvailCheck
                perms = g.Items(i).Permissions

                ' This moves the match to index 0 while keeping the other sites in order. For
                ' sites [A,B,C] matched at i=2, Insert gives [C,A,B,C] and RemoveAt(3) leaves
                ' [C,A,B].
                g.Items.Insert(0, g.Items(i))
                g.Items.RemoveAt(i + 1)

                MainSiteFound = True
                Exit For
            End If
        Next

        ' The default site name and current username are filled only when they are still empty, so
        ' values set earlier are kept.
        If App.RosterHelpers.DefaultSiteName Is Nothing OrElse App.RosterHelpers.DefaultSiteName = "" Then
            App.RosterHelpers.DefaultSiteName = MainSiteDescription
        End If

        If App.RosterHelpers.CurrentUsername Is Nothing OrElse App.RosterHelpers.CurrentUsername = "" Then
            App.RosterHelpers.CurrentUsername = LoginUsername
        End If

        _comodFiles.Access.MainSiteName = MainSiteDescription

        ' The client is built from the credentials actually used, and the password is wrapped as a
        ' SecureString through NetworkCredential.
        BridaToAPIv2_0 = New ObsaTo.Core(Username2,
                                                   New System.Net.NetworkCredential("", Password2).SecurePassword,
                                                   0,
                                                   Cloud.Session.modSession.DisableChangesToDataOnServer,
                                                   Email2,
                                                   "")

        ' The test-server switch happens before the routing server is set.
        If gbTestingMode Then
            SwitchToTestServer(BridaToAPIv2_0)
        End If
        BridaToAPIv2_0.SetRoutingServer(False, gsApiServer)

        ' The chosen credentials replace the stored ones, so the preference logic above sees them
        ' on the next sign-in.
        _comodFiles.AppCredentials.Username = LoginUsername
        _comodFiles.AppCredentials.APIKey = LoginAPIKey
        _comodFiles.AppCredentials.APISecret = LoginAPISecret

        Dim loginUser As clAccess.User

        loginUser = New clAccess.User(Username2, Password2)
        ' This is flagged when no site matched, in which case every site, including index 0, is
        ' listed as an extra site below.
        loginUser.MainSiteUnavailable = Not MainSiteFound

        _comodFiles.Access.PureAPIMainSiteIsCentralisedPayrollBureau = IsCentralisedPayrollBureau

        ApplyApiPermissions(loginUser, LoginUsername, perms)

        loginUser.AvailableSiteNames = New List(Of String)()

        ' The account-level MFA flags and each site's ForceMFA flag only raise the outputs; none
        ' of them clears a flag.
        If g.ForceMFA Then
            outForceMFA = True
        End If

        If g.MFAIsSetUp Then
            outMFAIsSetUp = True
        End If

        For i2 As Integer = 0 To g.Items.Count - 1
            If g.Items(i2).ForceMFA Then
                outForceMFA = True
            End If
        Next

        Dim item As AuthDetails.Item
        Dim itmSite As clAccess.Site

        ' The loop skips index 0 only when a main site was found, because that site now sits at
        ' index 0. For [C,A,B] with C matched, A and B are added; with no match, all three are
        ' added.
        For i3 As Integer = If(MainSiteFound, 1, 0) To g.Items.Count - 1

            item = g.Items(i3)

            itmSite = New clAccess.Site
            itmSite.Name = item.Description
            itmSite.Username = item.Name

            ' Per-site keys are copied only during machine setup.
            If RunningMachineSetup Then
                itmSite.APIKey = item.APIKey
                itmSite.APISecret = item.APISecret
            End If

            itmSite.PureAPIIsCentralisedPayrollBureau = item.IsCentralisedPayrollBureau

            _comodFiles.Access.Sites.Add(itmSite)

            loginUser.AvailableSiteNames.Add(item.Name)

            ' Each extra site's permissions are applied to the user under that site's Name, just
            ' as the main site's permissions are applied under LoginUsername.
            ApplyApiPermissions(loginUser, item.Name, item.Permissions)

            item = Nothing
        Next

        _comodFiles.Access.LoadAllSites = UseCrossRoster
        _comodFiles.Access.IncludeAvailability = UseCrossAvail

        _comodFiles.Access.Users.Add(loginUser)
        _comodFiles.Access.ForceLoggedInUserIndex(0)

        ' This overwrites the earlier assignments: engineering level is allowed exactly when
        ' Email2 is non-empty, which only happens in the two engineer paths.
        outAllowEngineeringLevel = (Email2 <> "")

        ' With no server display name, LocOpts is neither read nor written.
        If g.Username = "" Then
            Return True
        End If

        ' LocOpts is reloaded, and the first entry whose Email equals Username2 gets the server's
        ' display name. The file is written only when that name changed, and with no matching
        ' entry nothing is written.
        _comodSerialise.ReadLocOpts(Form, "", "")

        For iWL As Integer = 0 To _comodFiles.LocOpts.APILogins.Count - 1
            If _comodFiles.LocOpts.APILogins(iWL).Email = Username2 Then
                If _comodFiles.LocOpts.APILogins(iWL).DisplayName = g.Username Then
                    Return True
                End If
                _comodFiles.LocOpts.APILogins(iWL).DisplayName = g.Username
                _comodSerialise.WriteLocOpts(Form)
                Return True
            End If
        Next

        Return True

    End Function

End Module
End Namespace
