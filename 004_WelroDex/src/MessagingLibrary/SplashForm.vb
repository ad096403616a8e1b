Imports ObsaTo.Core
Imports WelroDex
Imports WelroDex._comodEnums
Imports WelroDex._comodFiles
Imports WelroDex._comodGeneralUtils
Imports WelroDex._comodMain
Imports WelroDex._comodSerialise
Imports WelroDex.modStrings

Namespace MessagingLibrary
Friend Class SplashForm

#Region "Public Variables"
    ''' <summary>
    ''' Set to True only as the last step of Autologin, after the site has loaded.
    ''' </summary>
    Public _proceedToApp As Boolean
    Public _loginAttempted As Boolean
    Public _showLoginPrompt As Boolean
    ''' <summary>
    ''' Set together with Close() on every exit except a failed command-line setup and the designer
    ''' check.
    ''' </summary>
    Public _closeRequested As Boolean
    ''' <summary>Set when the splash closed for an upgrade instead of going on to the program.</summary>
    Public _cancelled As Boolean
#End Region

#Region "Form Show"
    Private Sub Frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Version.Text = String.Format("Version {0}.{1}.{2}.{3}", My.Application.Info.Version.Major, _
        My.Application.Info.Version.Minor, _
        My.Application.Info.Version.Build, _
        My.Application.Info.Version.Revision)

        Copyright.Text = My.Application.Info.Copyright
    End Sub
#End Region

#Region "Autologin"
    ''' <summary>
    ''' Handles Shown rather than Load, so the splash is visible and can own the dialogs it raises.
    ''' </summary>
    Private Sub Autologin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        Dim showNewLook As Boolean
        showNewLook = True

        Dim upgradeArgs As String = ""
        Dim exePath As String = ""
        Dim settingsArg As String = ""
        Dim userName As String = ""
        Dim siteArg As String = ""

        ' Runs only with exactly five arguments: exe path, settings, password, user name and site,
        ' in that order. Any other count skips this block and the later five-argument branches.
        If My.Application.CommandLineArgs.Count = 5 Then
            exePath = My.Application.CommandLineArgs(0)
            settingsArg = My.Application.CommandLineArgs(1)
            userName = My.Application.CommandLineArgs(3)
            siteArg = My.Application.CommandLineArgs(4)

            ' Setup must succeed before the password is stored. On failure the form closes without
            ' setting any flag.
            If Not SetupPureAPIFromCommandLine(Me, userName, settingsArg, True) Then
                Close()
                Exit Sub
            End If

            gsSystemEngineerPasswordFromCommandLine = My.Application.CommandLineArgs(2)

            ' Joins the five arguments with marker strings. The result is used only by
            ' ProcessUpgrade and stays empty when there are not five arguments.
            upgradeArgs = String.Concat(New String() {"ARG_QUOTE", exePath, "ARG_SEPARATOR", My.Application.CommandLineArgs(1), "ARG_SEPARATOR", gsSystemEngineerPasswordFromCommandLine, "ARG_SEPARATOR", userName, "ARG_SEPARATOR", siteArg, "ARG_QUOTE"})

            AppCredentials.Username = userName
        End If

        gLocations = New List(Of LocationDetail)

        Dim locationOptions As ObsaTo.Core.LocationOptions = Nothing
        ' Location options come from the local file first. They are fetched again from the API
        ' further down only when no file exists.
        Licensing.LocationOptionsFile.Read(Me, locationOptions)
        LocOpts = LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.ConvertToOldLocOptsFormat(locationOptions, gCurrentLoginSettings)

        ' The client is created before the upgrade check and login because both use it. It takes
        ' the value DisableChangesToDataOnServer has at this moment.
        BridaToAPIv2_0 = New ObsaTo.Core(AppCredentials.APIKey, AppCredentials.APISecret, 0, WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer, "")
        BridaToAPIv2_0.SetRoutingServer(gbTestingMode, gsApiServer)
        WelroDex.Cloud.Session.modSession.ForceLoginDetails("", AppCredentials.Username, "", True)

        ' Skip the upgrade check when the marker file is present or when debugging.
        Dim skipUpgrade As Boolean = False
        ' A failed file check is swallowed and leaves skipUpgrade False, so the upgrade check
        ' still runs.
        Try
            skipUpgrade = My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\NoUpgradeCheck.txt")
        Catch ex As Exception
        End Try

        If Not System.Diagnostics.Debugger.IsAttached Then
            If Not skipUpgrade Then
                Dim upgradeAvailable As Boolean = False
                ' A False return means the check did not complete, so the splash closes and is
                ' marked cancelled. upgradeAvailable is filled in by the call.
                If Not UpgradeUtilsv2_0.modAPIUpgradev2_0.UpgradeIfRequired(BridaToAPIv2_0, Me, pbrCloudProgress, GetNewLookProgressBar(), AppCredentials.Username, My.Application.Info.DirectoryPath, upgradeAvailable, False, False) Then
                    Close()
                    _closeRequested = True
                    _cancelled = True
                    Exit Sub
                End If

                If upgradeAvailable Then
                    _comodUpgrade.ProcessUpgrade(Me, upgradeArgs, False)
                    Close()
                    _closeRequested = True
                    _cancelled = True
                    Exit Sub
                End If
            End If
        End If

        ' With five arguments, server changes start disabled. Enabling them takes two Yes answers,
        ' and each prompt defaults to No.
        If My.Application.CommandLineArgs.Count = 5 Then
            WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer = True
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Changes to data on the server are disabled. Do you want to enable them?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Yes Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are you sure you want to allow changes to data on the server?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Yes Then
                    WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer = False
                End If
            End If
        End If

        ' Routes to a test server if required
        Dim testingFileExists As Boolean = False
        Try
            testingFileExists = My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\TestingServer.txt")
        Catch ex As Exception
        End Try

        ' Offered only with no arguments, the marker file present, and a session user name
        ' starting with "test".
        If My.Application.CommandLineArgs.Count = 0 AndAlso testingFileExists AndAlso WelroDex.Cloud.Session.modSession.Username <> "" AndAlso WelroDex.Cloud.Session.modSession.Username.StartsWith("test") Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Do you want to connect to the testing server?", MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                gbTestingMode = True
                BridaToAPIv2_0.RouteToTestingServer()
            End If
        End If

        Dim loginForm As LoginDialogs2.LoginForm
        ' During capture, the older login form is used and the splash is hidden while it is open,
        ' then shown again afterwards.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            loginForm = New LoginDialogs.LoginForm(True, showNewLook, True)
        Else
            loginForm = New LoginDialogs2.LoginForm(True, showNewLook, False)
        End If

        If AppSettings.ControlHelpers.CaptureInProgress Then
            Me.Hide()
        End If

        loginForm.ShowDialog(Me)

        ' A completed login closes the splash with _proceedToApp left False.
        If loginForm._loginCompleted Then
            Close()
            _closeRequested = True
            Exit Sub
        End If

        If AppSettings.ControlHelpers.CaptureInProgress Then
            Me.Show()
        End If

        If Not _comodSerialise.ReadGarviDexSettingsFromAPI(Me, GarviDex, False, False, False) Then
            Close()
            _closeRequested = True
            Exit Sub
        End If

        App.RosterHelpers.HeaderTitle = GarviDex.RegLine1
        App.RosterHelpers.HeaderSubtitle = GarviDex.RegLine2

        ' Machine settings are read first so their other values are kept. They are rewritten only
        ' when either value differs from the loaded settings.
        If Machine.SRTM <> GarviDex.SRTM OrElse Machine.Lite <> (GarviDex.Version = modEnums.enmVersion.LITE) Then
            ReadMachineSettings()
            Machine.SRTM = GarviDex.SRTM
            Machine.Lite = (GarviDex.Version = modEnums.enmVersion.LITE)
            WriteMachineSettings()
        End If

        If Not Licensing.LocationOptionsFile.LocationFileExists() Then
            If My.Application.CommandLineArgs.Count <> 5 Then
                ' Only when there is no local location file and there are not five arguments.
                LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.Read(Me, WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.ItemCount, gOrigLocationOptions, locationOptions, False, False)
                LocOpts = LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.ConvertToOldLocOptsFormat(locationOptions, gCurrentLoginSettings)
            End If
        End If

        ' ItemCount is overwritten here, after its previous value was passed to Read above.
        App.RosterHelpers.ItemCount = CInt(GetClockPointLocId())

        ' Loads the site chosen in the login dialog.
        If Not App.RosterHelpers.LoadSite(Me, loginForm._siteSelected, loginForm._selectedSite, "", True) Then
            Close()
            _closeRequested = True
            Exit Sub
        End If

        If _comodFiles.Access.LoggedInAsSystemEngineer() Then
            BridaToAPIv2_0.ShowDebugWindow()
        End If

        _proceedToApp = True
        _closeRequested = True
    End Sub

    ''' <summary>
    ''' Base version returns Nothing. A subclass can override it to give UpgradeIfRequired a second
    ''' progress bar.
    ''' </summary>
    Protected Overridable Function GetNewLookProgressBar() As NewProgressBar

        Return Nothing

    End Function

#End Region

End Class
End Namespace
