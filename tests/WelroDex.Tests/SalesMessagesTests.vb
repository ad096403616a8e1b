Imports System.Reflection
Imports ObsaTo
Imports WelroDex

''' <summary>
''' Staff order, batch mobile clock-in, POS settings, message centre e-mail,
''' template list and the location options the create wizard saves, through the program's
''' own modules (Friend ones by reflection), against the vendor API stand-in where they use it.
''' </summary>
Public Class SalesMessagesTests

    Private Const Site = "harbourcafe"

    ''' <summary>The staff order lists saved codes first, then active staff not saved; a moved member gives the new order on Done.</summary>
    <Fact>
    Public Sub StaffOrderStartsFromTheSavedOrderAndReturnsTheMovedOne()
        _comodFiles.LocOpts = New clLocOpts
        _comodFiles.GarviDex = New clGarviDexSettings
        _comodFiles.StaffAPI = New Core.StaffList
        Dim staff As New clStaff
        For Each c In {"1", "2", "3", "4"}
            staff.Add(New clStaff.Entry With {.Code = c, .FirstName = "N" & c, .Surname = "S", .TermDateSet = c = "3", .TermDate = Today.AddDays(-3)})
        Next
        GetType(clStaff).Assembly.GetType("App.RosterHelpers").GetField("CurrentStaff").SetValue(Nothing, staff)
        Using f As New frmNewLookSortStaffMemberOrder(New List(Of String) From {"4", "1"})
            Member(f, "frmNewLookSortStaffMemberOrder_Load")
            Dim lv = CType(Member(f, "nlvStaffs"), ListView)
            Assert.Equal({"4", "1", "2"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) CStr(i.Tag)))
            Assert.NotEqual(IntPtr.Zero, lv.Handle) ' a list without its window has no selection
            lv.Items(0).Selected = True
            Member(f, "nbtDown_Click")
            Member(f, "nbtDone_Click")
            Assert.Equal({"1", "4", "2"}, f.retRosterStaffCodeOrder)
        End Using
    End Sub

    ''' <summary>Enabling one member for the mobile clock (as the batch form does) is saved to the vendor API for that member only.</summary>
    <Fact>
    Public Sub BatchMobileClockEnableIsSavedForTheTickedMemberOnly()
        WithApi(Sub(api)
                    Const S = "WelroDex.StaffUtilsv2_0.modAPIStaffv2_0"
                    Dim list As New Core.StaffList
                    For Each c In {"1", "2"}
                        list.Items.Add(New Core.StaffListItem With {.Email = c & "@harbour.test"})
                    Next
                    Dim w As Object() = {api, Site, New Core.StaffList, list, ""}
                    Assert.True(CBool(Run(S, "Write", w)), CStr(w(4)))
                    Dim orig As Core.StaffList = Nothing, current As Core.StaffList = Nothing, err = ""
                    Assert.True(api.GetStaff(Site, orig, current, err), err)
                    _comodFiles.StaffAPI = current
                    Dim code = current.Items.Cast(Of Core.StaffListItem).Single(Function(i) i.Email = "2@harbour.test").Code
                    Const H = "RosterRules2.StaffRosterHelpers"
                    Run(H, "SetAllowMobileClock", code, True)
                    Run(H, "SetMobileClockUsername", code, "2@harbour.test")
                    w = {api, Site, orig, current, ""}
                    Assert.True(CBool(Run(S, "Write", w)), CStr(w(4)))
                    Assert.True(api.GetStaff(Site, orig, current, err), err)
                    Dim byMail = orig.Items.Cast(Of Core.StaffListItem).ToDictionary(Function(i) i.Email)
                    Assert.True(byMail("2@harbour.test").AllowMobileClock)
                    Assert.Equal("2@harbour.test", byMail("2@harbour.test").MobileClockUsername)
                    Assert.False(byMail("1@harbour.test").AllowMobileClock)
                End Sub)
    End Sub

    ''' <summary>The POS settings the sales settings form saves reach the vendor API and come back with the API switch, venue and unit links.</summary>
    <Fact>
    Public Sub PosSettingsAreSavedToTheApiAndReadBack()
        WithApi(Sub(api)
                    Const U = "WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0"
                    Dim g As New clGlobalSettings With {.UsingPOSInterface = True}
                    With g.POSInterfaceSettings
                        .PosInterfaceType = modEnums.enmSalesType.HANDL
                        .UsingAPI = True
                        .StoreID = "venue-9"
                        .PosUnitDepartmentMapping.AddUnitToDept_Or_CC("Kitchen", "U7")
                    End With
                    Dim changed As New Core.UserSettings
                    Run(U, "ConvertFromclGlobalPOSSettings", changed, g)
                    Dim w As Object() = {api, Site, New Core.UserSettings, changed, ""}
                    Assert.True(CBool(Run(U, "Write", w)), CStr(w(4)))
                    Dim r As Object() = {api, Site, Nothing, Nothing, ""}
                    Assert.True(CBool(Run(U, "Read", r)), CStr(r(4)))
                    Dim back = CType(Run(U, "ConvertToclGlobalSettingsForPrinting", r(2), New Core.Mappings, False), clGlobalSettings).POSInterfaceSettings
                    Assert.True(back.UsingAPI)
                    Assert.Equal("venue-9", back.StoreID)
                    Assert.Equal(modEnums.enmSalesType.HANDL, back.PosInterfaceType)
                    Assert.Equal({"U7"}, back.PosUnitDepartmentMapping.PosUnitsFor("Kitchen"))
                End Sub)
    End Sub

    ''' <summary>Client ID typed for handl survives the settings being saved while Ralderex, with its fixed login, is picked, then handl again.</summary>
    <Fact>
    Public Sub OwnPosLoginSurvivesASaveWithAFixedLoginProvider()
        Const U = "WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0"
        Dim g As New clGlobalSettings
        g.POSInterfaceSettings.PosInterfaceType = modEnums.enmSalesType.HANDL
        g.POSInterfaceSettings.Credentials.Username = "client-1"
        Dim saved As New Core.UserSettings
        g.POSInterfaceSettings.PosInterfaceType = modEnums.enmSalesType.RALDEREX
        Run(U, "ConvertFromclGlobalPOSSettings", saved, g)
        Dim fixedLogin = saved.POS.Username
        g.POSInterfaceSettings.PosInterfaceType = modEnums.enmSalesType.HANDL
        Run(U, "ConvertFromclGlobalPOSSettings", saved, g)
        Assert.Equal("client-1", saved.POS.Username)
        g.POSInterfaceSettings.Credentials.Username = "client-2"
        g.POSInterfaceSettings.PosInterfaceType = modEnums.enmSalesType.RALDEREX
        Run(U, "ConvertFromclGlobalPOSSettings", saved, g)
        Assert.Equal(fixedLogin, saved.POS.Username)
    End Sub

    ''' <summary>The unavailability report, run again on the same site files for another period, gets that period's availability, not the first one's.</summary>
    <Fact>
    Public Sub SiteAvailabilityForASecondPeriodIsThatPeriods()
        WithApi(Sub(api)
                    Dim list As New Core.AvailabilityList
                    Dim staff As New Core.AvailabilityListItem With {.StaffId = 7}
                    For Each m In {1, 3}
                        staff.Items.Add(New Core.AvailabilityItem With {.StartDate = New Date(2025, m, 1), .EndDate = New Date(2025, m, 28)})
                    Next
                    list.Items.Add(staff)
                    IO.Directory.CreateDirectory(IO.Path.Combine(ApiData, Site, "Availability"))
                    IO.File.WriteAllText(IO.Path.Combine(ApiData, Site, "Availability", "_.json"), Core.JSONSerialise(list))
                    _comodMain.BridaToAPIv2_0 = api
                    Cloud.Session.modSession.Username = Site
                    _comodFiles.Access = New clAccess
                    _comodFiles.AppCredentials = New clLocation With {.LocationName = "Back office"}
                    _comodFiles.UserSettings = New Core.UserSettings
                    Dim gd As New clGarviDexSettings
                    gd.Sites.Add(New clGarviDexSettings.clSite With {.SiteName = Site, .FullSiteName = "Harbour Cafe"})
                    _comodFiles.GarviDex = gd
                    Try
                        Dim files As New clsSiteFiles(Site, gd, _comodFiles.Access)
                        Assert.Equal(New Date(2025, 1, 1), files.Site_Avail_V1(New Date(2025, 1, 1), New Date(2025, 1, 31)).Single.StartDate)
                        ' March is asked for ten minutes on, past the cache's five-minute window.
                        Dim cache = Member(files, "AvailabilityCache")
                        cache.GetType.GetField("mLastUpdated", All).SetValue(cache, Now.AddMinutes(-10))
                        Assert.Equal(New Date(2025, 3, 1), files.Site_Avail_V1(New Date(2025, 3, 1), New Date(2025, 3, 31)).Single.StartDate)
                    Finally
                        _comodMain.BridaToAPIv2_0 = Nothing
                    End Try
                End Sub)
    End Sub

    ''' <summary>Options read where none were saved yet convert back for saving, and e-mails sent survive the round trip.</summary>
    <Fact>
    Public Sub LocationOptionsConvertBothWaysFromEmptyAndWithSentEmails()
        Const L = "WelroDex.LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0"
        Dim login As Core.LoginSettings = Nothing
        Dim old = CType(Run(L, "ConvertToOldLocOptsFormat", New Core.LocationOptions, Nothing), clLocOpts)
        Assert.Equal(0, CType(Run(L, "ConvertToNewLocOptsFormat", old, login), Core.LocationOptions).Time.Emails.Sent.Count)
        Dim opts As New Core.LocationOptions
        opts.Time.Emails.Sent("7") = New Date(2025, 3, 3)
        old = CType(Run(L, "ConvertToOldLocOptsFormat", opts, Nothing), clLocOpts)
        Assert.Equal(New Date(2025, 3, 3), CType(Run(L, "ConvertToNewLocOptsFormat", old, login), Core.LocationOptions).Time.Emails.Sent("7"))
    End Sub

    ''' <summary>The template list read from the vendor API names each template saved there.</summary>
    <Fact>
    Public Sub SavedTemplatesAreListedByName()
        WithApi(Sub(api)
                    Const T = "WelroDex.RosterUtilsv2_0._Template.modAPITemplate"
                    Dim monday As New Date(2025, 3, 3)
                    For Each name In {"Summer", "Winter"}
                        Dim w As Object() = {api, New Core.GarviDexSettings, New Core.UserSettings, New Core.StaffList, New Core.PayGroups, "", Site, name, Nothing, New Core.Roster(monday, monday.AddDays(6)), ""}
                        Assert.True(CBool(Run(T, "Write", w)), CStr(w(10)))
                    Next
                    _comodMain.BridaToAPIv2_0 = api
                    Dim r As Object() = {Nothing, Site, Nothing, False}
                    Assert.True(CBool(Run(T, "List", r)))
                    Dim list = CType(r(2), Core.RosterList)
                    Assert.Equal({"Summer", "Winter"}, Enumerable.Range(0, list.Count).Select(Function(i) list(i).TemplateName))
                End Sub)
    End Sub

    ''' <summary>The message centre's blind-copied message (to the sender, staff in BCC) and a per-person one are sent through the vendor API.</summary>
    <Fact>
    Public Sub MessageCentreEmailsAreSentThroughTheApi()
        WithApi(Sub(api)
                    Dim toAll As New Core.EmailMessage("office@harbour.test", "office@harbour.test", "Rosters", "Out now", "", "", "", False)
                    toAll.BCC.AddRange({"1@harbour.test", "2@harbour.test"})
                    Dim mails As New List(Of Core.EmailMessage) From {toAll, New Core.EmailMessage("office@harbour.test", "3@harbour.test", "Rosters", "Out now", "", "", "", False)}
                    Dim err = ""
                    Assert.True(EmailUtilsv2_0.modAPIEmailsv2_0.Send(api, Site, mails, err, 0L), err)
                    Assert.Equal("", err)
                End Sub)
    End Sub

    ''' <summary>When listing or reading published rosters fails, the e-mail to support still names the location but carries none of its keys.</summary>
    <Fact>
    Public Sub PublishedRosterFailureEmailLeavesOutTheLocationKeys()
        WithApi(Sub(api)
                    Dim name = Guid.NewGuid.ToString("N"), secret = Guid.NewGuid.ToString("N")
                    _comodMain.BridaToAPIv2_0 = api
                    Cloud.Session.modSession.Username = Site
                    _comodFiles.Access = New clAccess
                    _comodFiles.GarviDex = New clGarviDexSettings
                    _comodFiles.AppCredentials = New clLocation With {.Username = name, .InstallCode = secret, .APIKey = secret, .APISecret = secret}
                    Const R = "WelroDex.RosterUtilsv2_0.modAPIRosterv2_0"
                    Assert.False(CBool(Run(R, "ListPublished", Nothing, "nosuchsite", Nothing, False)))
                    Assert.False(CBool(Run(R, "ReadPublishedCopy", Nothing, "nosuchsite", Today, Today.AddDays(6), Nothing, False, True)))
                    ' The stand-in keeps each e-mail as a file of its data folder.
                    Dim sent = ""
                    For Each f In IO.Directory.GetFiles(IO.Path.Combine(ApiData, Site, "Email"), "*.json")
                        Dim mail = IO.File.ReadAllText(f)
                        If mail.Contains(name) Then sent &= mail
                    Next
                    Assert.Equal(2, (sent.Length - sent.Replace(name, "").Length) \ name.Length)
                    Assert.DoesNotContain(secret, sent)
                End Sub)
    End Sub

    ''' <summary>The delete icon beside an attachment in the message centre takes that attachment off the list.</summary>
    <Fact>
    Public Sub MessageCentreDeleteIconRemovesItsAttachment()
        Dim f = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(frmNewLookMessageCentre)), frmNewLookMessageCentre)
        GC.SuppressFinalize(f)
        Dim file = IO.Path.GetTempFileName
        Try
            Dim paths As New List(Of String) From {file}
            GetType(frmNewLookMessageCentre).GetField("_attachmentPaths", All).SetValue(f, paths)
            Dim panel As New Panel
            GetType(frmNewLookMessageCentre).GetProperty("PnlAttachments", All).SetValue(f, panel)
            f.LoadAttachments()
            f.DelAttachment(panel.Controls(0).Controls.OfType(Of PictureBox).Single, EventArgs.Empty)
            Assert.Empty(paths)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>The audit row sent to the portal marks the version as test mode only when the program runs in test mode.</summary>
    <Fact>
    Public Sub AuditRowIsMarkedTestModeOnlyInTestMode()
        Dim port = FreePort()
        Using portal As New Net.HttpListener
            portal.Prefixes.Add("http://127.0.0.1:" & port & "/")
            portal.Start()
            _comodFiles.GarviDex = New clGarviDexSettings With {.PortalURL = "portal"}
            _comodFiles.AppCredentials = New clLocation
            _comodFiles.LocOpts = New clLocOpts
            _comodFiles.Access = New clAccess
            Cloud.Session.modSession.Username = Site
            modSportal.WhichSportalServer = "http://127.0.0.1:" & port
            For Each testing In {False, True}
                _comodMain.gbTestingMode = testing
                Dim body = Task.Run(Function()
                                        Dim c = portal.GetContext
                                        Dim text = New IO.StreamReader(c.Request.InputStream).ReadToEnd
                                        c.Response.Close()
                                        Return text
                                    End Function)
                Try
                    modSportal.Send_BridaToAudit(Site, "manager", "WelroDex", "Save", "Roster")
                Finally
                    _comodMain.gbTestingMode = False
                End Try
                Assert.True(body.Wait(60000), "nothing reached the portal")
                Assert.Equal(testing, body.Result.Contains("(TestMode)"))
            Next
        End Using
    End Sub

End Class
