' Switches the session to a site and reloads that site's settings into the shared _comodFiles and
' _comodMain state, returning False at the first step that stops the load. It connects (or just
' picks the username when access-level sites are off), then runs PrepAfterSwitchingSites before
' any settings are read. It reads each settings area through the matching v2_0 API module and
' converts the result into the older clXxx objects that the rest of the program uses. The order of
' reads matters: tUS feeds locations, departments, site settings, global settings and colours, and
' x feeds pay levels, auto-adjust and qualification. Payroll-bureau locations follow a shorter
' path that skips site-level data and staff.
Imports WelroDex
Imports ObsaTo.Core

Namespace App
Partial Module RosterHelpers

#Region "InitialiseAfterLogin"
    ''' <summary>
    ''' NoInlining keeps this method as its own frame, so it is never merged into its caller.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function LoadSite(ByVal Parent As Form, ByVal UsingAccessLevelSites As Boolean, ByVal Site As clAccess.Site, ByVal PrevSiteName As String, Optional ByVal GoToMainForm As Boolean = True) As Boolean
        Dim bIsPayrollBureau As Boolean
        Dim tUS As UserSettings
        Dim LocList2 As List(Of LocationOptions)
        Dim locMappings As Mappings
        Dim x As PayDetails
        Dim y As PubHols
        Dim strServer As String
        Dim strUsername As String
        Dim strInstallCode As String
        Dim s2 As clAccess.Site
        Dim payg As PayGroups
        Dim sca As CustomisedAwards
        Dim intcount As Integer
        Dim intI As Integer
        Dim strAbbreviatedLocationName As String
        Dim intBureauLocID As Integer
        Dim intM As Integer
        Dim intL As Integer
        Dim locHolidays As PubHols
        Dim avail As AvailabilityList
        Dim par As ObsaTo.Core.Parallel
        Dim oldUS As UserSettings
        Dim slReturned As StaffList
        Dim newUS As UserSettings

        ' There are three connect cases. If the previous site name matches the credentials
        ' username, or the chosen site uses that username, the app credentials are used. Otherwise
        ' the chosen Site's own server, username and install code are used. Only this last case
        ' checks the ConnectToSite result and stops on failure.
        If UsingAccessLevelSites Then
            strServer = _comodFiles.AppCredentials.Server
            strUsername = _comodFiles.AppCredentials.Username
            strInstallCode = _comodFiles.AppCredentials.InstallCode
            If CompareStrings(PrevSiteName, _comodFiles.AppCredentials.Username, False) = 0 Then
                StartupHelpers.StartupTasks.ConnectToSite(Parent, DirectCast(ConcatStrings(strServer, LookupText(210402)), String), DirectCast(ReadPath(_comodFiles.Paths, strServer & DirectCast(LookupText(210402), String), strUsername), String), strUsername, strInstallCode, WelroDex.Cloud.Session.modSession.OrigUsername, False)
                CurrentUsername = strUsername
                DefaultSiteName = _comodFiles.Access.MainSiteName
            ElseIf Site.Username = _comodFiles.AppCredentials.Username Then
                StartupHelpers.StartupTasks.ConnectToSite(Parent, DirectCast(ConcatStrings(strServer, LookupText(210402)), String), _comodFiles.Paths(strServer & DirectCast(LookupText(210402), String), strUsername), strUsername, strInstallCode, _comodFiles.AppCredentials.LocationName, False)
                CurrentUsername = strUsername
                DefaultSiteName = _comodFiles.Access.MainSiteName
            Else
                s2 = Site
                If Not StartupHelpers.StartupTasks.ConnectToSite(Parent, DirectCast(ConcatStrings(s2.Server, LookupText(210402)), String), DirectCast(ReadPath(_comodFiles.Paths, ConcatStrings(s2.Server, LookupText(210402)), s2.Username), String), s2.Username, s2.InstallCode, DirectCast(GetOriginalLocation(), String), False) Then
                    Return False
                End If
                CurrentUsername = s2.Username
                DefaultSiteName = s2.Name
                s2 = Nothing
            End If
            ' Clears the API auth site name and the token-retrieved flag after any connection, so
            ' neither is carried over from the previous site.
            _comodMain.gsSiteNameToUseForAuthThroughAPI = ""
            MYOB.modMYOBAPI.mbAPITokenRetrievedAtLeastOnce = False
        Else
            ' With no access-level sites there is no connect step. The username is the first
            ' GarviDex site's name when ShowInactive is set, and the original username otherwise.
            If ShowInactive Then
                CurrentUsername = _comodFiles.GarviDex.Sites(0).SiteName
            Else
                CurrentUsername = DirectCast(GetOriginalUsername(), String)
            End If
            DefaultSiteName = _comodFiles.Access.MainSiteName
        End If

        ' Must succeed before anything below reads settings for the newly current site.
        If Not _comodMain.PrepAfterSwitchingSites(Parent, False) Then
            Return False
        End If

        ' Bureau handling needs both flags: a centralised bureau setup and this location being the
        ' bureau.
        bIsPayrollBureau = _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau

        If bIsPayrollBureau Then
            If Not IsFormOpen(Parent) Then
                Return False
            End If
            ' A bureau reads pay groups centrally and starts from empty site settings, since no
            ' site-level settings are fetched for it.
            ReadPayGroupsCentralised("")
            _comodFiles.SiteSettings = New clSiteSettings()
        Else
            _comodFiles.Batches = New clBatches()
            payg = Nothing
            ' A failed pay-group read stops the load. A failed customised-awards read does not; an
            ' empty CustomisedAwards is stored under the "" key instead.
            If Not PayGroupUtilsv2_0.modAPIPayGroupv2_0.Read(Parent, WelroDex.Cloud.Session.modSession.Username, payg, False, False) Then
                Return False
            End If
            _comodFiles.Groups = DirectCast(ConvertPayGroupsToOldFormat(payg), clGroups)
            sca = Nothing
            If CustomisedAwardsUtilsv2_0.modAPICustomisedAwardsv2_0.Read(Parent, WelroDex.Cloud.Session.modSession.Username, sca, False, False) Then
                _comodFiles.CustomisedAwardBatches.Items("") = sca
            Else
                _comodFiles.CustomisedAwardBatches.Items("") = New CustomisedAwards()
            End If
        End If

        ' A site list of zero entries cannot continue, so a message is shown and False is
        ' returned.
        If GetSiteCount(_comodFiles.GarviDex.Sites) = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Parent, StringTable.StringTable.GetMessageText(835758), MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        If bIsPayrollBureau Then
            ' A bureau location goes on past this point only while CaptureInProgress is set;
            ' otherwise the message is shown and the load stops.
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Parent, DirectCast(LookupText(835866), String) & DirectCast(GetAssemblyName(GetApplicationInfo(GetApplication())), String) & StringTable.StringTable.GetMessageText(835902), MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If
        End If

        ' ItemCount is reused to hold the clock point location id.
        ItemCount = CInt(GetClockPointLocationId())
        _comodFiles.Depts = New clDepartments()

        tUS = Nothing
        ' The success result of this read is not checked; tUS is used directly by the steps that
        ' follow.
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Parent, WelroDex.Cloud.Session.modSession.Username, Nothing, tUS, False, False)

        LocList2 = New List(Of LocationOptions)()
        LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.List(Parent, WelroDex.Cloud.Session.modSession.Username, New List(Of String)(), LocList2, True, False)

        ' Builds gLocations from the clock location abbreviations by searching LocList2 for a
        ' matching LocationName and taking the first match's Mongo_Id. For example, with keys "A"
        ' and "B" and only "A" listed with id 7, just (7, "A") is added: "B" keeps -1 and is
        ' skipped. A matched id of 0 is skipped too.
        _comodMain.gLocations = New List(Of _comodMain.LocationDetail)()
        intcount = tUS.Clock.LocAbbrevs.Count - 1
        For intI = 0 To intcount
            strAbbreviatedLocationName = tUS.Clock.LocAbbrevs.Keys(intI)
            intBureauLocID = -1
            intM = LocList2.Count - 1
            For intL = 0 To intM
                If CompareStrings(strAbbreviatedLocationName, LocList2(intL).LocationName, False) = 0 Then
                    intBureauLocID = CInt(LocList2(intL).Mongo_Id)
                    Exit For
                End If
            Next
            If intBureauLocID > 0 Then
                Dim locAbbrev = tUS.Clock.LocAbbrevs(strAbbreviatedLocationName)
                _comodMain.gLocations.Add(New _comodMain.LocationDetail(intBureauLocID, strAbbreviatedLocationName))
            End If
        Next

        If Not bIsPayrollBureau Then
            ' Departments and site settings come from tUS only for non-bureau locations. A bureau
            ' keeps the empty objects set above.
            _comodFiles.Depts = DirectCast(ConvertDepartmentsForPrinting(tUS), clDepartments)
            _comodFiles.SiteSettings = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(tUS)

            ' With site-level setup, the site's departments are copied into GarviDex when in use.
            ' With rostering by department, the copy runs the other way and use is forced on.
            ' Clone keeps the two lists separate.
            If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                If _comodFiles.Depts.Use Then
                    _comodFiles.GarviDex.Departments = _comodMain.Clone(Of clGarviDexSettings.clDepartments)(_comodFiles.Depts.Items)
                    _comodFiles.GarviDex.SeparateSalesByDepartment = _comodFiles.SiteSettings.SiteLevelSalesByDepartment
                End If
            ElseIf _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT Then
                _comodFiles.Depts.Use = True
                _comodFiles.Depts.Items = _comodMain.Clone(Of clGarviDexSettings.clDepartments)(_comodFiles.GarviDex.Departments)
            End If

            ' The results of the holiday and availability reads are not checked; whatever comes
            ' back is converted.
            locHolidays = Nothing
            LocHolsUtilsv2_0.modAPILocHolsv2_0.Read(Parent, WelroDex.Cloud.Session.modSession.Username, Nothing, locHolidays, False, False)
            _comodFiles.LocHols = DirectCast(ConvertPubHolsForPrinting(locHolidays), clPubHols)

            avail = Nothing
            AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.Read(Parent, WelroDex.Cloud.Session.modSession.Username, Nothing, avail, False, False)
            _comodFiles.Avail = AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertToclAvailabilityForPrinting(avail)
        End If

        locMappings = Nothing
        ' Mappings are read on both paths. Global settings combine tUS, these mappings and the
        ' Xero flag.
        MappingUtilsv2_0.modAPIMappingsv2_0.Read(Parent, WelroDex.Cloud.Session.modSession.Username, Nothing, locMappings, False, False)
        _comodFiles.GlobalSettings = DirectCast(ConvertGlobalSettingsForPrinting(tUS, locMappings, _comodMain.UsingXero(False)), clGlobalSettings)

        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            'Reconstitute payroll related settings
            par = New ObsaTo.Core.Parallel()
            ' Global settings are overwritten from the parallel payroll data only when this read
            ' succeeds.
            If ParallelUtilsv2_0.modAPIParallelsv2_0.Read(Parent, WelroDex.Cloud.Session.modSession.Username, New ObsaTo.Core.Parallel(), par, True, False) Then
                ParallelUtilsv2_0.modAPIParallelsv2_0.PopulateclGlobalSettings(_comodFiles.GlobalSettings, par)
            End If
        End If

        ' Colours are replaced from tUS before ApplyPastelColours runs, so that call works on the
        ' new site's colours.
        _comodFiles.Colours = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclColoursForPrinting(tUS)
        ApplyPastelColours()

        x = Nothing
        ' x is read once and reused for pay levels, auto-adjust qualifications and, after the
        ' public holidays, the single qualification.
        PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.Read(Parent, WelroDex.Cloud.Session.modSession.Username, Nothing, x, False, False)
        _comodFiles.PayLevels = DirectCast(ConvertPayLevelsForPrinting(x), clPayLevels)
        _comodFiles.PayLevelAutoAdjust = DirectCast(ConvertQualificationsForPrinting(x), clQualifications)

        y = Nothing
        PubHolsUtilsv2_0.modAPIPubHolsv2_0.Read(Parent, WelroDex.Cloud.Session.modSession.Username, "", Nothing, y, False, False)
        _comodFiles.PubHols = DirectCast(ConvertPubHolsForPrinting(y), clPubHols)
        _comodFiles.Qualification = DirectCast(ConvertQualificationForPrinting(x), clQualification)

        _comodSerialise.ReadLocOpts(Parent, "", "")

        If Not bIsPayrollBureau Then
            ' On first use, a user-settings write marks site settings as initialised, but only if
            ' the form is still displayed. The in-memory SiteSettings object is not changed by
            ' this write.
            If _comodFiles.SiteSettings.NotInitialised Then
                If Not IsFormDisplayed(Parent) Then
                    Return False
                End If
                oldUS = New UserSettings()
                newUS = New UserSettings()
                newUS.SiteSettingsInitialised = True
                UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Nothing, WelroDex.Cloud.Session.modSession.Username, oldUS, newUS, True)
            End If

            slReturned = New StaffList()
            ' Staff are loaded for CurrentUsername, which was set by the connect step, and
            ' GoToMainForm is passed through.
            _comodSerialise.ReadStaff(Parent, _comodMain.gbUsingSiteLevelDepartments, False, CurrentUsername, CurrentStaff, Nothing, slReturned, False, False, False, GoToMainForm, True, False, True, Nothing, False)

            ' Setup completeness is checked after the staff read; an incomplete setup shows a
            ' message and returns False.
            If Not _comodFiles.SiteSettings.SetupComplete Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Parent, DirectCast(LookupText(835978), String), MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If
        End If

        ' The background check runs only when the caller is going on to the main form.
        If GoToMainForm Then
            RunBackgroundCheck()
        End If

        Return True
    End Function
#End Region

End Module
End Namespace
