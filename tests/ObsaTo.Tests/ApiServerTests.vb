' Runs ObsaTo's Core client against a local API server. ApiServerFixture starts the server once
' through its bash script and hands over its host and port. ApiServerTests then builds a fresh
' Core for each step through UserCore or SiteCore. Most tests follow one cycle: a Get call fills
' an original and a copy, the test changes the copy, an Update or Replace call sends both, and a
' second Get shows what the server kept. The fixture is shared, so every test in the class writes
' to the same data folder and may see notes, staff or mappings left by another test.
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports ObsaTo

''' <summary>
''' Starts the vendor API stand-in (stubs/ApiServer/start.sh) on a free 127.0.0.1 port with an
''' empty data folder, for the ObsaTo tests that need a server.
''' </summary>
Public Class ApiServerFixture
    Implements IDisposable

    Public ReadOnly Server As String
    Private ReadOnly mPort As Integer
    Private ReadOnly mProcess As Process
    Private ReadOnly mData As String

    Public Sub New()
        ' Binding to port 0 lets the operating system pick a free loopback port. The listener is
        ' stopped at once so the script can bind that same port itself.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        mPort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim dir As String = Path.GetDirectoryName(GetType(ApiServerFixture).Assembly.Location)
        ' Walks up from the test assembly's folder one level at a time until it finds a folder
        ' holding the script. GetDirectoryName returns Nothing past the root, which ends the
        ' search with an error.
        While Not File.Exists(Path.Combine(dir, "stubs", "ApiServer", "start.sh"))
            dir = Path.GetDirectoryName(dir)
            If dir Is Nothing Then Throw New Exception("stubs/ApiServer/start.sh not found above the test assembly")
        End While
        ' A new GUID in "N" form (32 hex digits, no hyphens) gives each fixture a folder of its
        ' own, so separate runs never share server data.
        mData = Path.Combine(Path.GetTempPath, "apiserver-tests-" & Guid.NewGuid.ToString("N"))
        ' Both paths are wrapped in double quotes so that spaces in them survive bash's word
        ' splitting. The port goes unquoted as the first argument.
        Dim psi As New ProcessStartInfo("bash", """" & Path.Combine(dir, "stubs", "ApiServer", "start.sh") & """ " & mPort & " """ & mData & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        ' Standard output is redirected because the script's first line is the server's URL.
        ' ReadLine blocks until that line arrives, so the constructor does not return before the
        ' URL is printed.
        mProcess = Process.Start(psi)
        Dim url As String = mProcess.StandardOutput.ReadLine
        ' ReadLine gives Nothing when the output closes before any line is written, for instance
        ' when the script exits early.
        If url Is Nothing Then Throw New Exception("The API stand-in did not start")
        Server = url.Replace("https://", "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill and WaitForExit can throw, for instance when the process has already exited. The
        ' exception is swallowed so the folder and certificate files below are still removed.
        Try
            mProcess.Kill()
            mProcess.WaitForExit(5000)
        Catch ex As Exception
        End Try
        If Directory.Exists(mData) Then Directory.Delete(mData, True)
        ' start.sh gave Mono's HttpListener the certificate for this port only.
        Dim listener As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "httplistener", CStr(mPort))
        File.Delete(listener & ".cer")
        File.Delete(listener & ".pvk")
    End Sub
End Class

''' <summary>The stand-in through ObsaTo.Core's own calls: registration, sign-in, data of several endpoints, documents.</summary>
Public Class ApiServerTests
    Implements IClassFixture(Of ApiServerFixture)

    ''' <summary>
    ''' Host and port of the shared server. xUnit builds the fixture once for this class and passes
    ''' it to each test instance's constructor.
    ''' </summary>
    Private ReadOnly mServer As String

    Public Sub New(fx As ApiServerFixture)
        mServer = fx.Server
    End Sub

    Private Function UserCore(Email As String, Password As String) As Core
        ' A user client signs in with an e-mail and a password. NetworkCredential turns the plain
        ' test password into the SecureString the constructor takes.
        Dim c As New Core(Email, New NetworkCredential("", Password).SecurePassword, 0)
        c.SetRoutingServer(False, mServer)
        Return c
    End Function

    Private Function SiteCore(Key As String, Secret As String) As Core
        ' A site client signs its requests with an API key and a secret instead of a user
        ' password.
        Dim c As New Core(Key, Secret, 0)
        c.SetRoutingServer(False, mServer)
        Return c
    End Function

    Private Function Cafe() As Core
        ' The key and secret the server accepts for the cafe site. The refusal test pairs the same
        ' key with a different secret.
        Return SiteCore("hh-cafe-7f3a", "lPiGNredCdLK918mwXqNLTsASjaWiPiOx8PWiJtdUTs=")
    End Function

    <Fact>
    Public Sub RegistersAMachineAndReinstallsItsLocation()
        Dim err As String = ""
        Dim access As Core.Access = Nothing, accessCopy As Core.Access = Nothing
        ' The user's Access lists the sites it may reach, keyed by site name. That site's APIKey
        ' and APISecret then build a second client acting as a machine of the site.
        Assert.True(UserCore("owner@harbour.test", "Harbour#2024").GetAccess("", access, accessCopy, err), err)
        Dim site As Core.AccessSite = access.Sites("harbourbar")
        Dim machine As Core = SiteCore(site.APIKey, site.APISecret)
        Dim locationId As Long
        ' The new location's id comes back through locationId. It is then looked for both in the
        ' listing and by a direct read.
        Assert.True(machine.CreateLocationOptions("harbourbar", "Back office", locationId, err), err)

        Dim offered As List(Of Core.LocationOptions) = Nothing
        Assert.True(machine.GetLocationOptions("harbourbar", New List(Of String) From {"LocationName"}, offered, err), err)
        Assert.Contains(offered, Function(l) l.Mongo_Id = locationId AndAlso l.LocationName = "Back office")
        Dim chosen As Core.LocationOptions = Nothing, chosenCopy As Core.LocationOptions = Nothing
        ' The overload taking an id returns that single location, as an original and a copy.
        Assert.True(machine.GetLocationOptions("harbourbar", locationId, chosen, chosenCopy, err), err)
        Assert.Equal("Back office", chosen.LocationName)
    End Sub

    <Fact>
    Public Sub SignInNeedsThePasswordAndTheUsersMFAToken()
        Dim err As String = ""
        Dim a As Core.Access = Nothing, b As Core.Access = Nothing
        Assert.False(UserCore("owner@harbour.test", "wrong").GetAccess("", a, b, err))
        Assert.Contains("incorrect", err)
        ' This account needs an MFA token. The password alone fails, and after SetMFAToken with an
        ' expiry an hour ahead, the same client signs in and sees one site.
        Dim manager As Core = UserCore("manager@harbour.test", "Manager#2024")
        Assert.False(manager.GetAccess("", a, b, err))
        Assert.Contains("MFA", err)
        manager.SetMFAToken("mfa-318274", Date.UtcNow.AddHours(1))
        Assert.True(manager.GetAccess("", a, b, err), err)
        Assert.Equal(1, a.Sites.Count)
    End Sub

    <Fact>
    Public Sub ARequestSignedWithAnotherSecretOrForAnotherCompanyIsRefused()
        Dim err As String = ""
        Dim m As Core.Mappings = Nothing, mCopy As Core.Mappings = Nothing
        ' The key is right but the secret is not, so the request signature is rejected.
        Assert.False(SiteCore("hh-cafe-7f3a", "2Q/zPL5C7mr/jrQxh/xVpwlEYJgTAOFLsOb95hpHr8c=").GetMappings("harbourcafe", m, mCopy, err))
        Assert.Contains("Signature", err)
        ' Valid cafe credentials are refused for a different company, with a "No access" error.
        Assert.False(Cafe().GetMappings("hillsidebakery", m, mCopy, err))
        Assert.Contains("No access", err)
    End Sub

    <Fact>
    Public Sub UpdatesAndReplacesAreReadBack()
        Dim api As Core = Cafe()
        Dim err As String = ""
        Dim warnings As List(Of String) = Nothing
        Dim orig As Core.Mappings = Nothing, changed As Core.Mappings = Nothing
        Assert.True(api.GetMappings("harbourcafe", orig, changed, err), err)
        ' Entries are added to the copy only, and UpdateMappings receives both objects. The
        ' read-back after it shows what the server stored.
        changed.SiteInfo("POS1") = New Core.DBSiteInfo With {.DBName = "tills", .JobNumber = "J7"}
        changed.SiteInfo("POS2") = New Core.DBSiteInfo With {.DBName = "kiosk"}
        Assert.True(api.UpdateMappings("add tills", "harbourcafe", orig, changed, warnings, err), err)
        Assert.True(api.GetMappings("harbourcafe", orig, changed, err), err)
        ' This is a second change set. The assertions show that the removal and the rename both
        ' took, and that JobNumber J7, set only in the first update, survived this one.
        changed.SiteInfo.Remove("POS2")
        changed.SiteInfo("POS1").DBName = "tills2"
        Assert.True(api.UpdateMappings("edit tills", "harbourcafe", orig, changed, warnings, err), err)
        Assert.True(api.GetMappings("harbourcafe", orig, changed, err), err)
        Assert.Equal(1, orig.SiteInfo.Count)
        Assert.Equal("tills2", orig.SiteInfo("POS1").DBName)
        Assert.Equal("J7", orig.SiteInfo("POS1").JobNumber)

        ' A new Mappings replaces the whole set without any original to compare against. A count
        ' of 1 shows POS1 from the earlier steps did not come back.
        Dim replacement As New Core.Mappings
        replacement.SiteInfo("POS9") = New Core.DBSiteInfo With {.DBName = "new"}
        Assert.True(api.ReplaceMappings("replace", "harbourcafe", replacement, New Core.LocalCopyRefresh(True), warnings, err), err)
        Assert.Equal(1, replacement.SiteInfo.Count)
        Assert.True(replacement.SiteInfo.ContainsKey("POS9"))
    End Sub

    <Fact>
    Public Sub NotesGetServerIdsAndChangeByThem()
        Dim api As Core = Cafe()
        Dim err As String = ""
        Dim warnings As List(Of String) = Nothing
        Dim orig As Core.Notes = Nothing, changed As Core.Notes = Nothing
        Assert.True(api.GetNotes("harbourcafe", orig, changed, err), err)
        ' New notes are added without an API_ID. After UpdateNotes, orig holds two notes carrying
        ' distinct ids from the server.
        changed.Items.Add(New Core.Note With {.Text = "Deliveries at 6", .FromDate = #3/4/2024#})
        changed.Items.Add(New Core.Note With {.Text = "Stocktake"})
        changed.Items(0).StaffIds.Add(11L)
        ' The same LocalCopyRefresh object serves both updates, and RefreshFailed is checked after
        ' the first.
        Dim refresh As New Core.LocalCopyRefresh(True)
        Assert.True(api.UpdateNotes("notes", "harbourcafe", orig, changed, refresh, warnings, err), err)
        Assert.False(refresh.RefreshFailed)
        Assert.Equal(2, orig.Items.Count)
        Assert.NotEqual(orig.Items(0).API_ID, orig.Items(1).API_ID)

        ' The second round adds a staff id to the first note and removes the second note. The
        ' fresh read must show one note holding both staff ids.
        changed.Items(0).StaffIds.Add(12L)
        changed.Items.RemoveAt(1)
        Assert.True(api.UpdateNotes("notes", "harbourcafe", orig, changed, refresh, warnings, err), err)
        Assert.True(api.GetNotes("harbourcafe", orig, changed, err), err)
        Assert.Equal(1, orig.Items.Count)
        Assert.Equal("Deliveries at 6", orig.Items(0).Text)
        Assert.Equal(2, orig.Items(0).StaffIds.Count)
    End Sub

    <Fact>
    Public Sub StaffAreRecordsWithIdsReadAsAListAndOneByOne()
        Dim api As Core = Cafe()
        Dim err As String = ""
        Dim warnings As List(Of String) = Nothing
        Dim orig As Core.StaffList = Nothing, changed As Core.StaffList = Nothing
        Assert.True(api.GetStaff("harbourcafe", orig, changed, err), err)
        ' Staff added without ids have a positive Mongo_Id in orig after the update.
        changed.Items.Add(New Core.StaffListItem With {.FirstName = "Ana", .Surname = "Silva"})
        changed.Items.Add(New Core.StaffListItem With {.FirstName = "Ben", .Surname = "Ng"})
        Assert.True(api.UpdateStaff("hire", "harbourcafe", orig, changed, New Core.LocalCopyRefresh(True), warnings, err), err)
        Assert.Equal(2, orig.Items.Count)
        Dim ben As Core.StaffListItem = orig.Items.Cast(Of Core.StaffListItem).First(Function(s) s.FirstName = "Ben")
        Assert.True(ben.Mongo_Id > 0)

        Dim one As Core.StaffListItem = Nothing, oneCopy As Core.StaffListItem = Nothing
        Dim notes As String = "", notesCopy As String = ""
        Assert.True(api.GetStaffItemWithNotes("harbourcafe", ben.Mongo_Id, one, oneCopy, False, Nothing, Nothing, False, Nothing, Nothing, notes, notesCopy, err), err)
        oneCopy.Surname = "Ng-Lee"
        notesCopy = "Prefers mornings"
        ' With LocalCopyRefresh(False), the test re-reads the record itself to see the surname and
        ' notes the server kept.
        Assert.True(api.UpdateStaffItemWithNotes("edit", "harbourcafe", one, oneCopy, False, Nothing, Nothing, False, Nothing, Nothing, notes, notesCopy, New Core.LocalCopyRefresh(False), err), err)
        Assert.True(api.GetStaffItemWithNotes("harbourcafe", ben.Mongo_Id, one, oneCopy, False, Nothing, Nothing, False, Nothing, Nothing, notes, notesCopy, err), err)
        Assert.Equal("Ng-Lee", one.Surname)
        Assert.Equal("Prefers mornings", notes)
        ' The list read must agree with the single-record read.
        Assert.True(api.GetStaff("harbourcafe", orig, changed, err), err)
        Assert.Contains(orig.Items.Cast(Of Core.StaffListItem), Function(s) s.Surname = "Ng-Lee")
    End Sub

    <Fact>
    Public Sub SettingsWrittenWithPatchComeBackInTheCombinedRead()
        Dim api As Core = Cafe()
        Dim err As String = ""
        Dim warnings As List(Of String) = Nothing
        Dim orig As Core.UserSettings = Nothing, changed As Core.UserSettings = Nothing
        Assert.True(api.GetUserSettings("harbourcafe", orig, changed, err), err)
        changed.BusinessName = "Harbour Cafe Pty Ltd"
        Assert.True(api.UpdateUserSettings("name", "harbourcafe", orig, changed, warnings, err), err)

        Dim gd As Core.GarviDexSettings = Nothing, us As Core.UserSettings = Nothing, pd As Core.PayDetails = Nothing
        Dim staff As Core.StaffList = Nothing, groups As Core.PayGroups = Nothing, award As Core.CustomisedAward = Nothing
        ' One call fills six objects; only the user settings are checked here.
        Assert.True(api.GetGarviDexSettingsAndUserSettingsAndPayDetailsAndStaffAndPayGroups("harbourcafe", gd, us, pd, staff, groups, award, err), err)
        Assert.Equal("Harbour Cafe Pty Ltd", us.BusinessName)
    End Sub

    <Fact>
    Public Sub UploadsADocumentInPartsAndDownloadsItByOffset()
        Dim api As Core = Cafe()
        Dim err As String = ""
        ' An upper bound of 2500000 gives 2,500,001 bytes. Seed 7 keeps the content the same on
        ' every run.
        Dim bytes(2500000) As Byte
        Dim rnd As New Random(7)
        rnd.NextBytes(bytes)
        ' The file is stored as a POLICY with id 31. Assert.Equal compares the two arrays byte by
        ' byte, so any lost, doubled or reordered part fails the test.
        Assert.True(api.HR_UploadFile("policy", "harbourcafe", Core.HRDocumentType.POLICY, 31, bytes, Nothing, err), err)
        Dim back() As Byte = Nothing
        Assert.True(api.HR_DownloadFile("harbourcafe", Core.HRDocumentType.POLICY, 31, back, Nothing, err), err)
        Assert.Equal(bytes, back)
        ' No document 32 was uploaded, so this download returns False.
        Assert.False(api.HR_DownloadFile("harbourcafe", Core.HRDocumentType.POLICY, 32, back, Nothing, err))
    End Sub

    <Fact>
    Public Sub TheUpgradeCheckAnswersTheCurrentVersion()
        Dim err As String = ""
        Dim v As Core.VersionDetails = Nothing
        Assert.True(Cafe().GetUpgradeVersion("harbourcafe", "WelroDex", Path.GetTempPath, New List(Of String), v, err), err)
        ' ApiData.json holds the program's own version (its build carries none), so no upgrade is offered.
        Assert.Equal("0.0.0.0", String.Join(".", v.Version.Major, v.Version.Minor, v.Version.Build, v.Version.Revision))
        Assert.Empty(v.DLLs)
    End Sub

End Class
