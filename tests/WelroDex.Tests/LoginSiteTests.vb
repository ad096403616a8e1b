Imports ObsaTo
Imports WelroDex

''' <summary>
''' Log in, log out and back in and switch site against the vendor API stand-in.
''' The sign-in request itself (CreateAccessFromUserLogin, RequestAuthDetails, CreateMFAToken,
''' SetMFAKey, RequestPasswordReset) and the saved-logins file (LocationOptionsFile) are named
''' only by hidden text and are not run here.
''' </summary>
Public Class LoginSiteTests

    Private Const Manager = "manager@harbour.test"
    Private Shared ReadOnly Config As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

    ''' <summary>Runs body, then puts the location settings files that WriteLocationSettings/ReadTheXML write in the user's folder back as they were.</summary>
    Private Shared Sub KeepingSettings(body As Action)
        Dim settings = IO.Path.Combine(Config, _comodFiles.sLocationFile)
        Dim files = {settings, settings & ".TMP", settings & ".tmp", Config & _comodFiles.sLocationFile}
        Dim saved = files.Select(Function(f) If(IO.File.Exists(f), IO.File.ReadAllBytes(f), Nothing)).ToList
        Try
            body()
        Finally
            For i = 0 To files.Length - 1
                If saved(i) Is Nothing Then IO.File.Delete(files(i)) Else IO.File.WriteAllBytes(files(i), saved(i))
            Next
        End Try
    End Sub

    ''' <summary>The MFA token remembered at one login is read back from the location settings at the next start and signs the user's API connection in, as LoginForm.doLogin hands it on.</summary>
    <Fact>
    Public Sub RememberedMfaTokenSignsTheNextLoginIn()
        KeepingSettings(
            Sub()
                WithApi(
                    Sub(api)
                        _comodFiles.AppCredentials = New clLocation
                        _comodFiles.AppCredentials(Manager) = New MFAToken With {.Token = "mfa-318274", .UTCExpiry = Date.UtcNow.AddHours(8)}
                        WriteLocationSettings()
                        _comodFiles.AppCredentials = Nothing
                        ReadLocationSettings()
                        Dim user As New Core(Manager, New Net.NetworkCredential("", "Manager#2024").SecurePassword, 0, False, "", "")
                        user.SetRoutingServer(False, api.ROUTING_SERVER)
                        Dim pg As Core.PayGroups = Nothing, err = ""
                        Assert.False(PayGroupUtilsv2_0.modAPIPayGroupv2_0.Read(user, "harbourbar", pg, err))
                        Assert.Contains("MFA", err)
                        user.SetMFAToken(_comodFiles.AppCredentials(Manager).Token, _comodFiles.AppCredentials(Manager).UTCExpiry)
                        Assert.True(PayGroupUtilsv2_0.modAPIPayGroupv2_0.Read(user, "harbourbar", pg, err), err)
                    End Sub)
            End Sub)
    End Sub

    ''' <summary>Switching from the cafe to the bar (LoadSite as frmNewLookMain.CheckSiteAccess calls it, with no form to lock: DoProcess's form lock stops on hidden text) moves the session to the bar and loads the bar's settings.</summary>
    <Fact>
    Public Sub SwitchingSiteLoadsTheOtherSitesSettings()
        WithApi(
            Sub(api)
                Dim err = "", id As Long, w As List(Of String) = Nothing
                Dim office = "Office " & Guid.NewGuid.ToString("N")
                Assert.True(api.CreateLocationOptions("harbourbar", office, id, err), err)
                Dim us0 As Core.UserSettings = Nothing, us As Core.UserSettings = Nothing
                Assert.True(api.GetUserSettings("harbourbar", us0, us, err), err)
                us.SetupComplete = True
                us.SiteSettingsInitialised = True
                Assert.True(api.UpdateUserSettings("setup", "harbourbar", us0, us, w, err), err)
                ' GarviDex settings are the vendor's own; the stand-in holds them as a document of its data folder.
                Dim data = ApiData
                IO.Directory.CreateDirectory(IO.Path.Combine(data, "harbourbar", "GarviDex"))
                IO.File.WriteAllText(IO.Path.Combine(data, "harbourbar", "GarviDex", "_.json"), "{Sites:[{SiteName:""harbourbar""}]}")

                _comodMain.BridaToAPIv2_0 = api
                _comodFiles.AppCredentials = New clLocation With {.Username = "harbourcafe", .LocationName = "Back office", .APILocId = id}
                _comodFiles.Access = New clAccess With {.MainSiteName = "Harbour Cafe"}
                Cloud.Session.modSession.Username = "harbourcafe"
                Dim helpers = GetType(clStaff).Assembly.GetType("App.RosterHelpers")
                helpers.GetField("ItemCount").SetValue(Nothing, CInt(id))
                Dim bar As New clAccess.Site With {.Name = "Harbour Bar", .Username = "harbourbar"}
                Assert.True(CBool(Run("App.RosterHelpers", "LoadSite", Nothing, True, bar, bar.Username, True)))
                Assert.Equal("harbourbar", Cloud.Session.modSession.Username)
                Assert.Equal("harbourbar", helpers.GetField("CurrentUsername").GetValue(Nothing))
                Assert.Equal("Harbour Bar", helpers.GetField("DefaultSiteName").GetValue(Nothing))
                Assert.True(_comodFiles.SiteSettings.SetupComplete)
            End Sub)
    End Sub

    ''' <summary>The new-look login dialog (frmNewLookUserLoginAdd) hands back what is typed in its own boxes when its Save is clicked; shown in engineer mode, the one mode whose checks do not stop at CheckEmailAddress's hidden-text Replace.</summary>
    <Fact>
    Public Sub NewLookLoginDialogHandsBackWhatIsTypedInItsOwnBoxes()
        Using f As New frmNewLookUserLoginAdd(True, False, "", "")
            f.Show()
            CType(Member(f, "ntbDisplay"), TextBox).Text = "jo"
            CType(Member(f, "ntbEmail"), TextBox).Text = "Secret#1"
            CType(Member(f, "nbtDone"), Button).PerformClick()
            Assert.False(f.retCancelled)
            Assert.Equal("jo", f.retDisplayName)
            Assert.Equal("Secret#1", f.retEmail)
        End Using
    End Sub

    ''' <summary>The MFA token store (clLocation): a token within two minutes of its expiry is dropped and never handed out; a new token for the same e-mail replaces the old entry.</summary>
    <Fact>
    Public Sub MfaTokenNearItsExpiryIsNotHandedOut()
        Dim loc As New clLocation
        loc(Manager) = New MFAToken With {.Token = "old", .UTCExpiry = Date.UtcNow.AddMinutes(5)}
        loc("owner@harbour.test") = New MFAToken With {.Token = "o", .UTCExpiry = Date.UtcNow.AddMinutes(1)}
        Assert.Equal("old", loc(Manager).Token)
        Assert.Equal("", loc("owner@harbour.test").Token)
        loc(Manager) = New MFAToken With {.Token = "new", .UTCExpiry = Date.UtcNow.AddHours(1)}
        Assert.Equal("new", loc(Manager).Token)
        Assert.Equal(1, loc.rawMFATokens.Count)
    End Sub

    ''' <summary>A time-stamped copy of the location settings (name.+yyMMddHHmmss) is found as the newest one, as ReadLocationSettings' ReadTheObject resolves the name.</summary>
    <Fact>
    Public Sub TimeStampedLocationSettingsAreFoundAsTheNewestCopy()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, "stamped-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            Dim name = IO.Path.Combine(dir, _comodFiles.sLocationFile)
            IO.File.WriteAllText(name & ".+250303091500", "")
            IO.File.WriteAllText(name & ".+250304101500", "")
            Assert.Equal(name & ".+250304101500", Cloud.Session.modSession.GetLocalFileInstance(name, False))
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

End Class
