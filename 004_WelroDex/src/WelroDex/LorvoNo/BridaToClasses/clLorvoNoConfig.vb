' Keeps one organisation's salon-integration configuration and the working data built from it.
' ReadConfig loads credentials, mappings and settings through _clSQLSSConfig; WriteConfig and
' WriteAuthtoken save them back. InitialiseForBridaToSites pulls location settings from the cloud
' API into GarviDexCollection and then builds or refreshes SiteMappings, so that bureaus become
' central entries, their members point at them, and stand-alone locations point at "Self".
' LoadRoleMappingsList and LoadStaffLists then visit the enabled, non-central mappings that have a
' company ID, fill the role, staff and operator lists, and the two _GetDataTable functions turn
' those lists into grid rows. SiteMappings, DomeCredentials and OtherSettings must be set,
' normally by ReadConfig, before any other member runs.
Imports WelroDex.LorvoNo.SimpleSalonAPI
Imports WelroDex.LorvoNo.ssClasses
Namespace WelroDex.LorvoNo.BridaToClasses

<Serializable()> _
Public Class clLorvoNoConfig
    Public OrgName As String
    Public DomeCredentials As clSimpleSalonCredentials
    Public SiteMappings As clSimpleSalonSiteMappings
    Public StaffMappings As clSimpleSalonStaffMappings
    Public RosterRoleMappings As clSimpleSalonRosterRoleMappings
    Public AutoBreak As clAutoBreak
    Public OtherSettings As clOtherSettings
    Public NewStaffRequiredPayrollemail As String
    ''' <summary>
    ''' Saved by WriteConfig and WriteAuthtoken, but ReadConfig does not copy it back in, so after a
    ''' read it keeps whatever value it already had.
    ''' </summary>
    Public AuthToken As AuthTokenInfo
    ''' <summary>
    ''' Keyed by Mongo_Id and filled by InitialiseForBridaToSites. WriteConfig does not save it.
    ''' </summary>
    Public GarviDexCollection As SortedList(Of String, ObsaTo.Core.GarviDexSettings)

    ''' <summary>
    ''' This and the next two properties pass straight through to OtherSettings and hold no value of
    ''' their own. Reading or setting them while OtherSettings is Nothing throws
    ''' NullReferenceException.
    ''' </summary>
    Public Property CreateShiftForUnknownStaff As Boolean
        Get
            Return OtherSettings.CreateShiftForUnknownStaff
        End Get
        Set(ByVal value As Boolean)
            OtherSettings.CreateShiftForUnknownStaff = value
        End Set
    End Property

    Public Property IgnoreBlankSSOperators As Boolean
        Get
            Return OtherSettings.IgnoreBlankSSOperators
        End Get
        Set(ByVal value As Boolean)
            OtherSettings.IgnoreBlankSSOperators = value
        End Set
    End Property

    Public Property PreserveBridaToShiftsForUnknownOPS As Boolean
        Get
            Return OtherSettings.PreserveBridaToShiftsForUnknownOPS
        End Get
        Set(ByVal value As Boolean)
            OtherSettings.PreserveBridaToShiftsForUnknownOPS = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False both when the mapping lookup yields Nothing and when the mapping exists but is
    ''' disabled, so callers cannot tell an unknown code from a disabled one.
    ''' </summary>
    Public Function SiteCodeActive(ByVal SiteCode As String) As Boolean
        Dim mapping As clSimpleSalonSiteMappings.clSiteMapping
        mapping = SiteMappings(SiteCode)
        If mapping Is Nothing Then Return False
        If mapping.SiteEnabled Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' GarviDexCollection is keyed by Mongo_Id, so Add here cannot meet a duplicate key. The result
    ''' holds only locations that are themselves the bureau.
    ''' </summary>
    Private Function GetAllPayrollBureauSites() As SortedList(Of String, ObsaTo.Core.GarviDexSettings)
        Dim bureauSL As New SortedList(Of String, ObsaTo.Core.GarviDexSettings)
        For Each l As ObsaTo.Core.GarviDexSettings In GarviDexCollection.Values()
            ' Both flags must be set. A location inside a centralised bureau that is not the
            ' bureau itself is left out here, and GetAllNonPayrollBureauSites leaves it out too.
            If l.CentralisedPayrollBureau Then
                If l.ThisLocationIsPayrollBureau Then
                    bureauSL.Add(l.Mongo_Id, l)
                End If
            End If
        Next

        Return bureauSL
    End Function
    ''' <summary>
    ''' Returns the members listed under a bureau, keeping only those present in GarviDexCollection.
    ''' The result is empty when BureauLoc is not a bureau. A SiteName listed twice in Sites would
    ''' make Add throw.
    ''' </summary>
    Private Function GetPayrollBureauSites(ByVal BureauLoc As String) As SortedList(Of String, ObsaTo.Core.GarviDexSettings)
        Dim bureauSL As New SortedList(Of String, ObsaTo.Core.GarviDexSettings)
        Dim sl As SortedList(Of String, ObsaTo.Core.GarviDexSettings)
        sl = GetAllPayrollBureauSites()
        If sl.ContainsKey(BureauLoc) Then
            ' The bureau's own Sites list is the source of members. For example, if bureau B lists
            ' X and Y but only X was fetched into GarviDexCollection, the result holds X alone.
            For i As Integer = 0 To sl.Item(BureauLoc).Sites.Count - 1
                Dim code As String = sl.Item(BureauLoc).Sites.Item(i).SiteName
                If Me.GarviDexCollection.ContainsKey(code) Then
                    bureauSL.Add(code, Me.GarviDexCollection.Item(code))
                End If
            Next
        End If

        Return bureauSL
    End Function
    ''' <summary>
    ''' Collects every fetched location whose CentralisedPayrollBureau is False, keyed by Mongo_Id.
    ''' InitialiseMappingsSiteList maps each of these to a top-level "Self" entry.
    ''' </summary>
    Private Function GetAllNonPayrollBureauSites() As SortedList(Of String, ObsaTo.Core.GarviDexSettings)
        Dim bureauSL As New SortedList(Of String, ObsaTo.Core.GarviDexSettings)
        For Each l As ObsaTo.Core.GarviDexSettings In GarviDexCollection.Values()
            If l.CentralisedPayrollBureau = False Then
                bureauSL.Add(l.Mongo_Id, l)
            End If
        Next
        Return bureauSL
    End Function
    ''' <summary>
    ''' Only the collections and NewStaffRequiredPayrollemail are created here. The mapping objects,
    ''' DomeCredentials and OtherSettings stay Nothing until ReadConfig or the caller sets them.
    ''' </summary>
    Public Sub New()
        NewStaffRequiredPayrollemail = ""
        GarviDexCollection = New SortedList(Of String, ObsaTo.Core.GarviDexSettings)
        BridaToStaffLists = New SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem))
        SSOperatorLists = New SortedList(Of String, SortedList(Of _
                                                                    String, ssClasses.SSoperators))
        AllBridaToStaff = New SortedList(Of String, ObsaTo.Core.StaffListItem)
        SiteUserSettings = New SortedList(Of String, ObsaTo.Core.UserSettings)
        SitePayGroups = New SortedList(Of String, ObsaTo.Core.PayGroups)
        RosterTypes = New ssClasses.RosterTypesList
        BridaToUserRoles = New List(Of String)
        BridaToTSRoles = New List(Of String)
        BridaToLeaveRoles = New List(Of String)
    End Sub

    ''' <summary>
    ''' Both branches copy the same fields from the database object. The only differences are that a
    ''' failed load keeps the OrgName passed in and returns False, so the caller can tell that
    ''' defaults, rather than stored values, are now in place.
    ''' </summary>
    Public Function ReadConfig(ByVal OrgName As String) As Boolean
        Dim DB As _clSQLSSConfig
        DB = New _clSQLSSConfig(OrgName)

        If DB.LoadFromDatabase() Then
            Me.OrgName = DB.OrgName
            Me.DomeCredentials = DB.DomeCredentials
            Me.SiteMappings = DB.SiteMappings
            Me.StaffMappings = DB.StaffMappings
            Me.RosterRoleMappings = DB.RosterRoleMappings
            Me.AutoBreak = DB.AutoBreak
            Me.OtherSettings = DB.OtherSettings
            Return True
        Else
            Me.OrgName = OrgName
            Me.DomeCredentials = DB.DomeCredentials
            Me.SiteMappings = DB.SiteMappings
            Me.StaffMappings = DB.StaffMappings
            Me.RosterRoleMappings = DB.RosterRoleMappings
            Me.AutoBreak = DB.AutoBreak
            Me.OtherSettings = DB.OtherSettings
            Return False
        End If
    End Function


    ''' <summary>
    ''' Loads the existing record first so that the database object is populated, then overwrites
    ''' every managed field and writes all of them. Returns True whatever UpdateSettings does, so a
    ''' failed save is not reported here.
    ''' </summary>
    Public Function WriteConfig(ByVal OrgName As String) As Boolean
        Dim DB As _clSQLSSConfig
        DB = New _clSQLSSConfig(OrgName)
        DB.LoadFromDatabase()
        DB.OrgName = OrgName
        DB.DomeCredentials = Me.DomeCredentials
        DB.SiteMappings = Me.SiteMappings
        DB.StaffMappings = Me.StaffMappings
        DB.RosterRoleMappings = Me.RosterRoleMappings
        DB.AuthToken = Me.AuthToken
        DB.AutoBreak = Me.AutoBreak
        DB.OtherSettings = Me.OtherSettings
        DB.UpdateSettings(_clSQLSSConfig.eUpdateWhich.AllFields)
        Return True

    End Function

    ''' <summary>
    ''' Uses Me.OrgName, which must already be set, and writes only the token part of the record,
    ''' together with the current DomeCredentials.
    ''' </summary>
    Public Function WriteAuthtoken() As Boolean
        Dim DB As _clSQLSSConfig
        DB = New _clSQLSSConfig(OrgName)
        DB.LoadFromDatabase()
        DB.OrgName = OrgName
        DB.DomeCredentials = Me.DomeCredentials
        DB.AuthToken = Me.AuthToken
        DB.UpdateSettings(_clSQLSSConfig.eUpdateWhich.AuthToken)
        Return True

    End Function

    Private Function InitialiseMappingsSiteList(ByVal SwitchTosites As List(Of clAccess.Site)) As Boolean
        ' Holds every Sitecode already present in SiteMappings, with duplicates collapsed. Codes
        ' are appended as new mappings are added, so no code gets a second mapping during this
        ' run.
        Dim l As New List(Of String)
        For i As Integer = 0 To SiteMappings.Items.Count - 1
            If Not l.Contains(SiteMappings.Items(i).Sitecode) Then l.Add(SiteMappings.Items(i).Sitecode)
        Next

        ' Each entry is "code/companyID". The loop at the end compares the text before the slash
        ' with a mapping's Sitecode and copies the text after it into SiteCompanyID.
        Dim SimpleSalonSites = New List(Of String) From _
            {
                "QUB/13014", _
                "QUB/13015", _
                "QUB/13016", _
                "QUB/13062", _
                "QUB/14001", _
                "QUB/14006", _
                "QUB/14007", _
                "QUB/14008", _
                "QUB/14009", _
                "QUB/14010", _
                "QUB/14014", _
                "QUB/14015", _
                "QUB/14017", _
                "QUB/14018", _
                "QUB/14028", _
                "QUB/14029", _
                "QUB/14030", _
                "QUB/14035", _
                "QUB/14036", _
                "QUB/14037", _
                "QUB/14038", _
                "QUB/14039", _
                "QUB/14044", _
                "QUB/14045", _
                "QUB/14046", _
                "QUB/14047", _
                "QUB/14048", _
                "QUB/14061", _
                "QUB/14063", _
                "QUB/15002", _
                "QUB/15004", _
                "QUB/15008", _
                "QUB/15009", _
                "QUB/15011", _
                "QUB/15012"
            }

        'Initialise new Sites to SS siteMappings
        Dim siteCache = Me.GetAllPayrollBureauSites()
        ' Each bureau is handled in one of two ways: a new bureau gets its own central mapping and
        ' new member mappings, while a bureau already mapped keeps its own mapping and has its
        ' existing members re-pointed at it.
        For Each l_BureauSite In siteCache.Values
            Dim bureauCloudId = l_BureauSite.Mongo_Id
            If Not l.Contains(bureauCloudId) Then

                'add all sites

                Dim s1 As New clSimpleSalonSiteMappings.clSiteMapping
                s1.Sitecode = bureauCloudId
                s1.Sitename = l_BureauSite.RegLine1
                s1.CentralSiteCode = bureauCloudId
                s1.IsCentral = True

                s1.DomeCompanyID = DomeCredentials.CompanyId
                ' New bureau entries start disabled with no company ID, so LoadRoleMappingsList
                ' and LoadStaffLists skip them until someone enables them.
                s1.SiteEnabled = False
                s1.SiteCompanyID = ""
                Me.SiteMappings.Items.Add(s1)

                l.Add(bureauCloudId)

                Dim BureauSites As SortedList(Of String, ObsaTo.Core.GarviDexSettings)
                BureauSites = GetPayrollBureauSites(bureauCloudId)

                ' Maps SiteName to FullSiteName from the bureau's own list, keeping the first
                ' entry when a name repeats. A member then takes its display name from here,
                ' falling back to its RegLine1.
                Dim citiKeyValuePairs As New SortedList(Of String, String)
                For site_count As Integer = 0 To l_BureauSite.Sites.Count - 1
                    If Not citiKeyValuePairs.ContainsKey(l_BureauSite.Sites(site_count).SiteName) Then citiKeyValuePairs.Add(l_BureauSite.Sites(site_count).SiteName, l_BureauSite.Sites(site_count).FullSiteName)
                Next

                For Each l_bureaSiteMember In BureauSites.Values()
                    Dim membercode As String = l_bureaSiteMember.Mongo_Id
                    Dim fullname As String = l_bureaSiteMember.RegLine1
                    If citiKeyValuePairs.ContainsKey(membercode) Then fullname = citiKeyValuePairs(membercode)
                    If Not l.Contains(membercode) Then

                        'This is where we add
                        Dim s2 As New clSimpleSalonSiteMappings.clSiteMapping
                        s2.Sitecode = membercode
                        s2.CentralSiteCode = bureauCloudId
                        ' Overwritten a few lines below by fullname, so a member's final Sitename
                        ' is its FullSiteName, or its RegLine1 when the bureau list has no entry
                        ' for it.
                        s2.Sitename = l_BureauSite.RegLine1
                        s2.IsCentral = False

                        s2.DomeCompanyID = DomeCredentials.CompanyId
                        Me.SiteMappings.Items.Add(s2)
                        l.Add(membercode)
                    End If
                    Me.SiteMappings.Item(membercode).Sitename = fullname
                Next

            Else

                ' The bureau is already mapped, so its central entry is left untouched; only its
                ' members are added or refreshed.
                Dim BureauSites As SortedList(Of String, ObsaTo.Core.GarviDexSettings)
                BureauSites = GetPayrollBureauSites(bureauCloudId)

                Dim citiKeyValuePairs As New SortedList(Of String, String)
                For site_count As Integer = 0 To l_BureauSite.Sites.Count - 1
                    If Not citiKeyValuePairs.ContainsKey(l_BureauSite.Sites(site_count).SiteName) Then citiKeyValuePairs.Add(l_BureauSite.Sites(site_count).SiteName, l_BureauSite.Sites(site_count).FullSiteName)
                Next

                For Each l_bureaSiteMember In BureauSites.Values()
                    Dim membercode As String = l_bureaSiteMember.Mongo_Id
                    Dim fullname As String = l_bureaSiteMember.RegLine1
                    If citiKeyValuePairs.ContainsKey(membercode) Then fullname = citiKeyValuePairs(membercode)
                    If Not l.Contains(membercode) Then
                        'This is where we add
                        Dim s2 As New clSimpleSalonSiteMappings.clSiteMapping
                        s2.Sitecode = membercode
                        s2.CentralSiteCode = bureauCloudId
                        s2.Sitename = l_BureauSite.RegLine1
                        s2.IsCentral = False

                        s2.DomeCompanyID = DomeCredentials.CompanyId
                        Me.SiteMappings.Items.Add(s2)
                        l.Add(membercode)
                    Else
                        ' Re-points an existing mapping at this bureau. For example, a site that a
                        ' past run placed at "Self" now gets CentralSiteCode B and IsCentral
                        ' False, while SiteEnabled, SiteCompanyID and the API keys keep their
                        ' stored values.
                        Dim m As clSimpleSalonSiteMappings.clSiteMapping
                        m = Me.SiteMappings.Item(membercode)
                        m.Sitecode = membercode
                        m.CentralSiteCode = bureauCloudId
                        m.Sitename = l_BureauSite.RegLine1
                        m.IsCentral = False
                        m.DomeCompanyID = DomeCredentials.CompanyId
                    End If
                    Me.SiteMappings.Item(membercode).Sitename = fullname
                Next


            End If
        Next

        ' Stand-alone locations get CentralSiteCode "Self". Later methods read "Self" as "this
        ' site is its own payroll key".
        Dim siteWithoutBureaus = Me.GetAllNonPayrollBureauSites()
        For Each l_bureauLessSite In siteWithoutBureaus.Values()
            Dim nonBureauSiteCode As String = l_bureauLessSite.Mongo_Id
            If Not l.Contains(nonBureauSiteCode) Then
                'Then we have a site with no bureau so add at top level
                Dim s1 As New clSimpleSalonSiteMappings.clSiteMapping
                s1.Sitecode = nonBureauSiteCode
                s1.CentralSiteCode = "Self"
                s1.Sitename = l_bureauLessSite.RegLine1
                s1.IsCentral = False

                s1.DomeCompanyID = DomeCredentials.CompanyId
                Me.SiteMappings.Items.Add(s1)
                l.Add(nonBureauSiteCode)
            Else
                ' An existing mapping is reset to "Self" even if a previous run had placed it
                ' under a bureau, and its other settings are kept.
                Dim m As clSimpleSalonSiteMappings.clSiteMapping
                m = Me.SiteMappings.Item(nonBureauSiteCode)
                m.Sitecode = nonBureauSiteCode
                m.CentralSiteCode = "Self"
                m.Sitename = l_bureauLessSite.RegLine1
                m.IsCentral = False

                m.DomeCompanyID = DomeCredentials.CompanyId
            End If
            Me.SiteMappings.Item(nonBureauSiteCode).Sitename = l_bureauLessSite.RegLine1

        Next


        ' Attaches per-site API credentials by matching each supplied site's Username to a
        ' mapping's Sitecode. Sites with no matching mapping are ignored.
        For i As Integer = 0 To SwitchTosites.Count - 1
            If Me.SiteMappings.Item(SwitchTosites.Item(i).Username) IsNot Nothing Then
                Dim m = Me.SiteMappings.Item(SwitchTosites.Item(i).Username)
                m.APIKey = SwitchTosites.Item(i).APIKey
                m.APISecret = SwitchTosites.Item(i).APISecret
            End If
        Next

        ' Only an empty SiteCompanyID is filled, so stored IDs are never overwritten. Once the
        ' first matching entry has filled it, later entries with the same prefix change nothing.
        ' For example, entry "A/1" gives mapping "A" the company ID "1".
        For Each siteMappingItem In Me.SiteMappings.Items
            For j = 0 To SimpleSalonSites.Count - 1
                If SimpleSalonSites(j).Split("/"c)(0) = siteMappingItem.Sitecode Then
                    If siteMappingItem.SiteCompanyID = "" Then
                        siteMappingItem.SiteCompanyID = SimpleSalonSites(j).Split("/"c)(1)
                    End If
                End If

            Next
        Next

        ' Always True; nothing in the method reports failure through the return value.
        Return True

    End Function

    ''' <summary>
    ''' SiteList is changed in place: the app's own username is appended when missing. Locations
    ''' already in GarviDexCollection keep their earlier settings rather than being refreshed.
    ''' </summary>
    Public Function InitialiseForBridaToSites(ByVal SiteList As List(Of String), ByVal SwitchTosites As List(Of clAccess.Site)) As Boolean
        Dim sites As List(Of String) = New List(Of String)
        Dim allGarviDexSettings As List(Of ObsaTo.Core.GarviDexSettings) = New List(Of ObsaTo.Core.GarviDexSettings)
        Dim limitedsites As List(Of String) = Nothing
        Dim Token As String = ""
        Dim UserName As String = "$A123456"
        Dim Password As String = "9160a6f197466d0edf98cbfcd3504130"

        ' Builds a cloud client with fixed login values, sends it to the testing server in testing
        ' mode, and then sets the routing server from gsApiServer.
        Dim BridaToCloudAPI As New ObsaTo.Core(UserName, Password, 0, False, "")
        If _comodMain.gbTestingMode Then
            BridaToCloudAPI.RouteToTestingServer()
        End If
        BridaToCloudAPI.SetRoutingServer(False, _comodMain.gsApiServer)

        If Not SiteList.Contains(_comodFiles.AppCredentials.Username) Then
            SiteList.Add(_comodFiles.AppCredentials.Username)
        End If

        ' The settings list is read back right after this call and merged into GarviDexCollection.
        BridaToCloudAPI.GetGarviDexSettings(SiteList, sites, allGarviDexSettings, limitedsites, Token)
        For i As Integer = 0 To allGarviDexSettings.Count - 1
            If Not GarviDexCollection.ContainsKey(allGarviDexSettings(i).Mongo_Id) Then
                GarviDexCollection.Add(allGarviDexSettings(i).Mongo_Id, allGarviDexSettings(i))
            End If
        Next

        ' Must run after the merge, because building the mappings reads GarviDexCollection; its
        ' return value is ignored.
        Me.InitialiseMappingsSiteList(SwitchTosites)

        Return True
    End Function
    Public Sub LoadRoleMappingsList()

        ' Rebuilds the salon roster roles into rm and the cloud role-name lists, then merges rm
        ' into RosterRoleMappings. The three role lists restart empty on each call, but
        ' SiteUserSettings and SitePayGroups keep the entries from earlier calls.
        Dim APIa As New clSimpleSalonAPI(Me, False)

        Dim rostertypesList As New ssClasses.RosterTypesList
        Me.BridaToUserRoles = New List(Of String)
        Me.BridaToTSRoles = New List(Of String)
        Me.BridaToLeaveRoles = New List(Of String)
        Dim ss_error As SSError = Nothing
        rostertypesList = APIa.getRosterTypesList(DomeCredentials.CompanyId, ss_error, False)
        ' When the salon call fails, the loop below runs zero times (its upper bound is 0 - 1) and
        ' the merge at the end is skipped, so stored role mappings survive an outage.
        Dim GotRosterTypes As Boolean = rostertypesList IsNot Nothing AndAlso rostertypesList.roster_types IsNot Nothing
        Dim rm As New clSimpleSalonRosterRoleMappings
        Dim rm_item As clSimpleSalonRosterRoleMappings.RoleMap

        rm.Items.Clear()

        'add the default SS role
        rm_item = New clSimpleSalonRosterRoleMappings.RoleMap
        rm_item.DoNotApplyInBridaTo = False
        rm_item.ExtDescription = "SS ROLE".ToUpper
        ' The default role uses the key "-1", so it cannot collide with a salon roster type ID as
        ' long as those IDs are not negative.
        rm_item.ExtSysId = CStr(-1)
        rm_item.IsTSRole = False
        rm_item.SSColor = "#AAAAAA"
        If Not rm.Items.ContainsKey(rm_item.ExtSysId) Then
            rm.Items.Add(rm_item.ExtSysId, rm_item)
        End If
        JSONUtils.JSON_Serialise(RosterRoleMappings)

        For i As Integer = 0 To If(GotRosterTypes, rostertypesList.roster_types.Count, 0) - 1
            Dim rt = rostertypesList.roster_types(i)
            rm_item = New clSimpleSalonRosterRoleMappings.RoleMap
            rm_item.DoNotApplyInBridaTo = False
            rm_item.ExtDescription = rt.name
            rm_item.ExtSysId = CStr(rt.roster_type_id)
            rm_item.IsTSRole = False
            rm_item.SSColor = rt.colour
            ' Keeps the first roster type when an ID repeats.
            If Not rm.Items.ContainsKey(CStr(rt.roster_type_id)) Then
                rm.Items.Add(CStr(rt.roster_type_id), rm_item)
            End If
        Next

        Dim GarviDexSetting As ObsaTo.Core.GarviDexSettings

        'loop through all the site mappings and collect their roles
        For Each l_site As clSimpleSalonSiteMappings.clSiteMapping In Me.SiteMappings.Items
            ' Only enabled, non-central mappings with a company ID are read. IsBureauMasterRecord
            ' is worked out before the central check, but it is only used for the sites that pass
            ' it.
            If Not l_site.SiteEnabled Then Continue For
            If l_site.SiteCompanyID = "" Then Continue For
            Dim IsBureauMasterRecord As Boolean = l_site.CentralSiteCode = "Self"
            If l_site.IsCentral Then Continue For

            Dim thisSite As String = l_site.Sitecode
            Dim UserSettingMulti As ObsaTo.Core.UserSettings = Nothing
            Dim UserSettingBase As ObsaTo.Core.UserSettings = Nothing
            Dim paygroup As ObsaTo.Core.PayGroups = Nothing
            Dim api As ObsaTo.Core = _comodMain.BridaToAPIv2_0
            Dim msg As String = ""

            ' A site with its own API key gets a dedicated client, routed the same way as the
            ' shared one. Otherwise the shared _comodMain.BridaToAPIv2_0 client is used.
            If l_site.APIKey <> "" Then
                api = New ObsaTo.Core(l_site.APIKey, l_site.APISecret, 0, WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer, "")
                If _comodMain.gbTestingMode Then
                    api.RouteToTestingServer()
                End If
                api.SetRoutingServer(False, _comodMain.gsApiServer)
            End If

            ' Item throws KeyNotFoundException when the code is missing, so
            ' InitialiseForBridaToSites must have fetched the site ("Self") or its bureau.
            If IsBureauMasterRecord Then
                GarviDexSetting = Me.GarviDexCollection.Item(l_site.Sitecode)
            Else
                GarviDexSetting = Me.GarviDexCollection.Item(l_site.CentralSiteCode)
            End If

            ' On success, the first settings read for a site are kept, and the names of active
            ' allowances are added to BridaToUserRoles without duplicates.
            If WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(api, thisSite, UserSettingBase, UserSettingMulti, msg) Then
                If Not Me.SiteUserSettings.ContainsKey(thisSite) Then
                    Me.SiteUserSettings.Add(thisSite, UserSettingMulti)
                End If

                For allowance_count As Integer = 0 To UserSettingMulti.Allowances.Count - 1
                    Dim allowanceName As String = UserSettingMulti.Allowances.Keys(allowance_count)
                    If Not UserSettingMulti.Allowances(allowanceName).Inactive Then
                        If Not BridaToUserRoles.Contains(allowanceName) Then
                            BridaToUserRoles.Add(allowanceName)
                        End If
                    End If
                Next
            End If

            ' A failed pay-group read skips only the rest of this site; any user settings already
            ' collected for it stay.
            If Not WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.Read(api, thisSite, paygroup, msg) Then
                Continue For
            End If

            If Not Me.SitePayGroups.ContainsKey(thisSite) Then
                Me.SitePayGroups.Add(thisSite, paygroup)
            End If

            ' A role flagged as both worked and leave is added to both BridaToTSRoles and
            ' BridaToLeaveRoles.
            For role_count As Integer = 0 To paygroup.Current.Roles.Count - 1
                If paygroup.Current.Roles.Item(role_count).IsWorked Then
                    'This is a worked role
                    Dim n As String = paygroup.Current.Roles.Item(role_count).Name
                    If Not BridaToTSRoles.Contains(n) Then
                        BridaToTSRoles.Add(n)
                    End If
                End If

                If paygroup.Current.Roles.Item(role_count).IsLeave Then
                    'add in the Leave Roles
                    Dim leaveName As String = paygroup.Current.Roles.Item(role_count).Name
                    If Not BridaToLeaveRoles.Contains(leaveName) Then
                        BridaToLeaveRoles.Add(leaveName)
                    End If
                End If
            Next
        Next

        If Not GotRosterTypes Then Exit Sub
        'remove the roles which are no longer in SS
        For mapping_item_count As Integer = RosterRoleMappings.Items.Count - 1 To 0 Step -1
            Dim rolename As String = RosterRoleMappings.Items.Keys(mapping_item_count)
            If Not rm.Items.ContainsKey(rolename) Then
                RosterRoleMappings.Items.Remove(rolename)
            End If
            ' The stored entry whose key equals this message-table text gets the same grey colour
            ' as the default role.
            If rolename = StringTable.StringTable.GetMessageText(114552) Then
                'we need to update the RosterRoleMappings with the latest SS color
                Me.RosterRoleMappings.Items.Item(rolename).SSColor = "#AAAAAA"
            End If
        Next

        'add the new SS roles
        For rm_count As Integer = rm.Items.Count - 1 To 0 Step -1
            ' Only missing keys are added, so existing entries keep settings such as
            ' DoNotApplyInBridaTo.
            Dim roleKey As String = rm.Items.Keys(rm_count)
            If Not RosterRoleMappings.Items.ContainsKey(roleKey) Then
                RosterRoleMappings.Items.Add(roleKey, rm.Items(roleKey))
            End If
        Next

    End Sub
    Public Function LoadStaffLists() As Boolean
        Dim StaffLists As New SortedList(Of String, SortedList(Of String, _
                                                                    ObsaTo.Core.StaffListItem))
        Dim OperatorLists As New SortedList(Of String, SortedList(Of _
                                                                  String, ssClasses.SSoperators))
        Dim rolelist As New List(Of String)
        ' Rebuilds the staff and operator lists for every enabled, non-central mapping that has a
        ' company ID. Results are gathered in local lists and only assigned at the end, while
        ' AllBridaToStaff is cleared and refilled in place.
        Dim SimpleSalonAPI As New clSimpleSalonAPI(Me, False)

        Me.AllBridaToStaff.Clear()
        Me.SSOperatorLists.Clear()

        ' Sorts SiteMappings in place by central code, site code and the central flag, joined with
        ' message-table separators. The new order persists, so it sets the row order of both data
        ' tables and what WriteConfig saves next.
        Me.SiteMappings.Items.Sort(Function(site1 As clSimpleSalonSiteMappings.clSiteMapping, site2 As clSimpleSalonSiteMappings.clSiteMapping)
                                       Dim sortKey1 As String = site1.CentralSiteCode & StringTable.StringTable.GetMessageText(33444) & site1.Sitecode & StringTable.StringTable.GetMessageText(33444) & If(site1.IsCentral, StringTable.StringTable.GetMessageText(5324), StringTable.StringTable.GetMessageText(50742))
                                       Dim sortKey2 As String = site2.CentralSiteCode & StringTable.StringTable.GetMessageText(33444) & site2.Sitecode & StringTable.StringTable.GetMessageText(33444) & If(site2.IsCentral, StringTable.StringTable.GetMessageText(5324), StringTable.StringTable.GetMessageText(50742))
                                       Return sortKey1.CompareTo(sortKey2)
                                   End Function)

        For Each l_Site As clSimpleSalonSiteMappings.clSiteMapping In SiteMappings.Items
            If Not l_Site.SiteEnabled Then Continue For

            If l_Site.SiteCompanyID = "" Then
                'we must skip loading operators as we have no SS Operators for this site
                Continue For
            End If

            Dim IsBureauMasterRecord As Boolean = l_Site.CentralSiteCode = "Self"

            If l_Site.IsCentral Then
                Continue For
            End If

            Dim Site As String = l_Site.Sitecode
            Dim StaffList As ObsaTo.Core.StaffList = Nothing
            Dim StaffListAll As ObsaTo.Core.StaffList = Nothing
            Dim API As ObsaTo.Core = _comodMain.BridaToAPIv2_0
            Dim Departments As ObsaTo.Core.Departments = Nothing
            Dim msg As String = ""

            If l_Site.APIKey <> "" Then
                API = New ObsaTo.Core(l_Site.APIKey, l_Site.APISecret, 0, WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer, "")
                If _comodMain.gbTestingMode Then
                    API.RouteToTestingServer()
                End If
                API.SetRoutingServer(False, _comodMain.gsApiServer)
            End If

            ' SortedList.Item throws KeyNotFoundException for a missing key, so every enabled,
            ' non-central site with a company ID must already be in GarviDexCollection, which
            ' InitialiseForBridaToSites fills.
            Dim GarviDexSetting As ObsaTo.Core.GarviDexSettings = Me.GarviDexCollection.Item(l_Site.Sitecode)

            Dim gotStaffList As Boolean
            gotStaffList = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.Read(API, Site, StaffListAll, StaffList, Departments, msg, GarviDexSetting, False, False, "", True, True)

            If gotStaffList Then
                ' Chooses the payroll key: a "Self" site files staff under its own code, and a
                ' member files them under its bureau. For example, member X under bureau B adds
                ' its staff to StaffLists("B").
                Dim K2 As String = Site
                If IsBureauMasterRecord Then
                    If Not StaffLists.ContainsKey(l_Site.Sitecode) Then
                        StaffLists.Add(l_Site.Sitecode, New SortedList(Of _
                                                                    String, ObsaTo.Core.StaffListItem))
                    End If
                    K2 = Site
                Else
                    'all the central staff have to be added to the central site
                    If Not StaffLists.ContainsKey(l_Site.CentralSiteCode) Then
                        StaffLists.Add(l_Site.CentralSiteCode, New SortedList(Of _
                                                                    String, ObsaTo.Core.StaffListItem))
                    End If
                    K2 = l_Site.CentralSiteCode
                End If

                For staff_count As Integer = 0 To StaffList.Items.Count - 1
                    Dim sli As ObsaTo.Core.StaffListItem = StaffList.Items(staff_count)

                    ' Staff with a termination date never enter these lists, so AllBridaToStaff
                    ' also holds only unterminated staff.
                    If sli.TerminationDate.Set Then Continue For

                    ' A staff code seen at several member sites is stored once per payroll key,
                    ' and once overall in AllBridaToStaff. The first occurrence wins.
                    If Not StaffLists.Item(K2).ContainsKey(sli.Code) Then
                        StaffLists.Item(K2).Add(sli.Code, sli)
                    End If

                    If Not Me.AllBridaToStaff.ContainsKey(sli.Code) Then
                        Me.AllBridaToStaff.Add(sli.Code, sli)
                    End If
                Next
            End If

            ' Operator lists use the same key rule as the staff lists, so
            ' _GetDatatableForSSoperators can find both under one key.
            Dim SiteKey As String = l_Site.Sitecode
            If IsBureauMasterRecord Then
                SiteKey = Site
            Else
                SiteKey = l_Site.CentralSiteCode
            End If

            Dim ss_error As SSError
            Dim sslist As SortedList(Of String, ssClasses.SSoperators)
            Dim attempts As Integer = 0
            ' Up to five tries. A result counts only when it is non-empty and its first value
            ' reports success.
            Do
                ss_error = Nothing
                sslist = SimpleSalonAPI.getOperators(l_Site.SiteCompanyID, ss_error, False)
                If sslist IsNot Nothing AndAlso sslist.Count > 0 AndAlso sslist.Values(0).success Then
                    ' The first site for a key stores the whole returned list. For example, if
                    ' members X (company "1") and Y (company "2") share bureau B, X stores its
                    ' list, and Y later adds only its own "2" entry when the call returns it and
                    ' B's list lacks it.
                    If Not OperatorLists.ContainsKey(SiteKey) Then
                        OperatorLists.Add(SiteKey, sslist)
                    ElseIf sslist.ContainsKey(l_Site.SiteCompanyID) AndAlso Not OperatorLists.Item(SiteKey).ContainsKey(l_Site.SiteCompanyID) Then
                        OperatorLists.Item(SiteKey).Add(l_Site.SiteCompanyID, sslist.Item(l_Site.SiteCompanyID))
                    End If
                    Exit Do
                End If

                attempts = attempts + 1
                ' After the fifth failure the code breaks into an attached debugger and gives up,
                ' leaving this site's company without operators.
                If attempts >= 5 Then
                    If Debugger.IsAttached Then Debugger.Break()
                    Exit Do
                End If
            Loop
        Next

        ' Replaces the previous lists as a whole, so keys that were not reloaded in this call
        ' disappear.
        Me.BridaToStaffLists = StaffLists
        Me.SSOperatorLists = OperatorLists

        Return True
    End Function

    ''' <summary>
    ''' Builds an empty table with the column layout shared by both grid tables. Text columns
    ''' default to "", Terminated defaults to False, and Select has no default, so callers must set
    ''' it.
    ''' </summary>
    Private Function GetDataTableColumnsForBridaToStaffList() As DataTable
        'Build datatable
        Dim _dt As New DataTable
        With _dt
            With .Columns.Add
                .ColumnName = StaffDTNames.PayrollSitename
                .DefaultValue = ""
            End With
            With .Columns.Add
                .ColumnName = StaffDTNames.Sitename
                .DefaultValue = ""
            End With
            'And a hidden checkbox
            With .Columns.Add
                .ColumnName = StaffDTNames.Select
                .DataType = GetType(Boolean)
            End With
            With .Columns.Add
                .ColumnName = StaffDTNames.FirstName
                .DefaultValue = ""
            End With
            With .Columns.Add
                .ColumnName = StaffDTNames.Surname
                .DefaultValue = ""
            End With

            'dome operator id column
            With .Columns.Add
                .ColumnName = StaffDTNames.DomeOperatorId
                .DefaultValue = ""
            End With

            With .Columns.Add
                .ColumnName = StaffDTNames.StaffCode
                .DefaultValue = ""
            End With

            With .Columns.Add
                .ColumnName = StaffDTNames.CentralSiteCode
                .DefaultValue = ""
            End With
            With .Columns.Add
                .ColumnName = StaffDTNames.SiteCode
                .DefaultValue = ""
            End With
            With .Columns.Add
                .ColumnName = StaffDTNames.CompanyId
                .DefaultValue = ""
            End With
            'Company ID but need its own column in grid
            With .Columns.Add
                .ColumnName = StaffDTNames.DomeCompanyId
                .DefaultValue = ""
            End With

            With .Columns.Add
                .ColumnName = StaffDTNames.OperatorId
                .DefaultValue = ""
            End With
            'Staff full name
            With .Columns.Add
                .ColumnName = StaffDTNames.FullName
                .DefaultValue = ""
            End With
            With .Columns.Add
                .ColumnName = StaffDTNames.Partname
                .DefaultValue = ""
            End With

            'hidden - for lookup from staffmapping dictionary key
            With .Columns.Add
                .ColumnName = StaffDTNames.StaffLinkID
                .DefaultValue = ""
            End With
            'staff terminated
            With .Columns.Add
                .ColumnName = StaffDTNames.Terminated
                .DataType = GetType(Boolean)
                .DefaultValue = False
            End With

        End With
        Return _dt
    End Function

    Public Function _GetDataTableForBridaTostaffList(Optional ByVal LoadMappedCodes As Boolean = True) As DataTable
        Dim SiteSitenames As New SortedList(Of String, String)
        Dim utilities As New Utils
        ' The "Dummy" entry lets PayrollSitename resolve for stand-alone mappings, whose
        ' CentralSiteCode is "Self". Add throws if a central Sitecode repeats.
        SiteSitenames.Add("Self", "Dummy")
        For Each l_siteMap As clSimpleSalonSiteMappings.clSiteMapping In SiteMappings.Items
            If l_siteMap.IsCentral Then SiteSitenames.Add(l_siteMap.Sitecode, l_siteMap.Sitename)
        Next

        Dim babyDT As DataTable = Me.GetDataTableColumnsForBridaToStaffList()
        Dim loadedSites As New List(Of String)

        Dim sitename As String
        Dim newrow As DataRow
        Dim Mapping As clSimpleSalonStaffMappings = Me.StaffMappings
        Dim SortedListStaffMapping As SortedList(Of String,
                                                 clSimpleSalonStaffMappings.clStaffMapping)
        Dim staffMapping As clSimpleSalonStaffMappings.clStaffMapping

        SortedListStaffMapping = Mapping.getSortedListByStaffCodes()

        For rowCounter As Integer = 0 To SiteMappings.Items.Count - 1
            Dim m = SiteMappings.Items(rowCounter)
            Dim IsBureauMasterRecord As Boolean = m.CentralSiteCode = "Self"

            If m.IsCentral Then Continue For

            Dim Operators As SortedList(Of String, ObsaTo.Core.StaffListItem) = Nothing
            Dim key As String = m.CentralSiteCode

            ' A "Self" site reads its own list. A member reads its bureau's list, but a list
            ' stored under its own code takes precedence.
            If IsBureauMasterRecord Then
                If Me.BridaToStaffLists.ContainsKey(m.Sitecode) Then
                    Operators = Me.BridaToStaffLists.Item(m.Sitecode)
                    key = m.Sitecode
                End If
            Else
                If Me.BridaToStaffLists.ContainsKey(m.CentralSiteCode) Then
                    Operators = Me.BridaToStaffLists.Item(m.CentralSiteCode)
                End If
                If Me.BridaToStaffLists.ContainsKey(m.Sitecode) Then
                    Operators = Me.BridaToStaffLists.Item(m.Sitecode)
                    key = m.Sitecode
                End If
            End If

            If Operators Is Nothing Then Continue For

            loadedSites.Add(key)

            For Counter As Integer = 0 To Operators.Count - 1
                Dim SLI_cache As ObsaTo.Core.StaffListItem = Operators.Values(Counter)
                Dim homeSite As String = CStr(SLI_cache.Sites(0))
                ' A "Self" site checks only the first site in each staff record; a member checks
                ' every listed site. For example, with Sites ["X","Y"], member mapping Y matches
                ' at o = 1.
                Dim lastSiteIndex As Integer = If(IsBureauMasterRecord, 0, SLI_cache.Sites.Count - 1)

                For o As Integer = 0 To lastSiteIndex
                    If SLI_cache.Sites(o) = m.Sitecode Then
                        newrow = babyDT.NewRow
                        Dim payrollSiteCode As String = CStr(SLI_cache.Sites(0))
                        Dim staffSiteCode As String = CStr(SLI_cache.Sites(o))

                        newrow(StaffDTNames.Select) = False
                        newrow(StaffDTNames.CentralSiteCode) = m.CentralSiteCode
                        ' Throws when CentralSiteCode is neither "Self" nor the code of a central
                        ' mapping.
                        newrow(StaffDTNames.PayrollSitename) = SiteSitenames(m.CentralSiteCode)
                        newrow(StaffDTNames.SiteCode) = staffSiteCode

                        ' Used only when the staff member's site has no mapping; it joins the
                        ' fixed text with the payroll site code.
                        sitename = "Fullname of Site Creation" & payrollSiteCode
                        If SiteMappings.Item(staffSiteCode) IsNot Nothing Then
                            sitename = SiteMappings.Item(staffSiteCode).Sitename
                        End If

                        newrow(StaffDTNames.StaffCode) = SLI_cache.Code
                        newrow(StaffDTNames.Sitename) = sitename
                        newrow(StaffDTNames.FirstName) = SLI_cache.FirstName.Trim
                        newrow(StaffDTNames.Surname) = SLI_cache.Surname.Trim
                        newrow(StaffDTNames.DomeOperatorId) = ""
                        newrow(StaffDTNames.OperatorId) = ""
                        newrow(StaffDTNames.CompanyId) = m.SiteCompanyID
                        newrow(StaffDTNames.DomeCompanyId) = m.DomeCompanyID
                        newrow(StaffDTNames.StaffLinkID) = ""

                        If LoadMappedCodes Then
                            ' When a mapping is found, it fills the operator IDs and link for this
                            ' staff code at this particular site.
                            staffMapping = Mapping.getMappingByStaffCode(SortedListStaffMapping, SLI_cache.Code, CStr(SLI_cache.Sites(o)))
                            If staffMapping IsNot Nothing Then
                                newrow(StaffDTNames.DomeOperatorId) = staffMapping.DomeOperatorID
                                newrow(StaffDTNames.OperatorId) = staffMapping.OperatorID
                                newrow(StaffDTNames.StaffLinkID) = staffMapping.StaffLinkID
                            End If
                        End If

                        newrow(StaffDTNames.FullName) = SLI_cache.FirstName.Trim & " " & SLI_cache.Surname.Trim
                        newrow(StaffDTNames.Terminated) = SLI_cache.TerminationDate.Set

                        Dim temp_firstname As String = SLI_cache.FirstName.Trim
                        ' Partname is the first initial plus the surname: "Anna Smith" gives "A
                        ' Smith", and an empty first name gives " Smith".
                        If Len(temp_firstname) > 0 Then
                            temp_firstname = Left(temp_firstname, 1)
                        End If
                        newrow(StaffDTNames.Partname) = temp_firstname & " " & SLI_cache.Surname.Trim

                        babyDT.Rows.Add(newrow)
                    End If
                Next
            Next
        Next

        Return babyDT

    End Function

    ''' <summary>
    ''' Builds one row per named salon operator for each company reachable from the loaded lists.
    ''' Rows carry no staff code unless a stored mapping links the operator to one.
    ''' </summary>
    Public Function _GetDatatableForSSoperators(Optional ByVal LoadMappedCodes As Boolean = True) As DataTable
        Dim Siteitems As New SortedList(Of String, String)
        Siteitems.Add("Self", "Dummy")
        For Each l_siteMap As clSimpleSalonSiteMappings.clSiteMapping In SiteMappings.Items
            If l_siteMap.IsCentral Then Siteitems.Add(l_siteMap.Sitecode, l_siteMap.Sitename)
        Next

        Dim babyDT As DataTable = Me.GetDataTableColumnsForBridaToStaffList()
        Dim loadedCompanyIDs As New List(Of String)

        Dim Mapping As clSimpleSalonStaffMappings = Me.StaffMappings
        Dim SortedListStaffMapping As SortedList(Of String, SortedList(Of String, clSimpleSalonStaffMappings.clStaffMapping))
        SortedListStaffMapping = Mapping.getSortedListByCompanyIdByOperatorID()

        Dim sitename As String
        Dim operatorList As SortedList(Of String, ssClasses.SSoperators)
        Dim newrow As DataRow
        Dim staffMapping As clSimpleSalonStaffMappings.clStaffMapping
        Dim tempfirstname As String
        Dim SS_Operator As ssClasses.SSoperators.Operator
        Dim SitemappingX As clSimpleSalonSiteMappings.clSiteMapping
        Dim isCentralSite As Boolean
        Dim Company_ID As String
        Dim Company_IDs() As String
        Dim CompanyID As String

        For RowCounter As Integer = 0 To SiteMappings.Items.Count - 1

            SitemappingX = SiteMappings.Items(RowCounter)
            isCentralSite = SitemappingX.CentralSiteCode = "Self"

            If SitemappingX.IsCentral Then Continue For

            operatorList = Nothing
            Company_ID = SitemappingX.SiteCompanyID

            ' A site gets rows only when both a staff list and an operator list exist under the
            ' same key.
            If isCentralSite Then
                If Me.BridaToStaffLists.ContainsKey(SitemappingX.Sitecode) AndAlso Me.SSOperatorLists.ContainsKey(SitemappingX.Sitecode) Then
                    operatorList = Me.SSOperatorLists.Item(SitemappingX.Sitecode)
                    Company_ID = SitemappingX.SiteCompanyID
                End If
            Else
                If Me.BridaToStaffLists.ContainsKey(SitemappingX.CentralSiteCode) AndAlso Me.SSOperatorLists.ContainsKey(SitemappingX.CentralSiteCode) Then
                    'get the operator lists for this child sites central site
                    operatorList = Me.SSOperatorLists.Item(SitemappingX.CentralSiteCode)
                End If
            End If

            If operatorList Is Nothing Then Continue For
            ' Each SiteCompanyID string is handled once. When two mappings share it, rows appear
            ' only under the first mapping in list order.
            If loadedCompanyIDs.Contains(Company_ID) Then Continue For
            loadedCompanyIDs.Add(Company_ID)

            'The Company ID is stored as a string of IDs separated by tildes
            'this converts the string to an array of Company IDs and loops through those to get the full list of operators needed
            Company_IDs = SitemappingX.SiteCompanyID.Split("~"c)

            For Index As Integer = 0 To Company_IDs.Length - 1
                CompanyID = Company_IDs(Index)

                ' Company IDs that the operator list lacks are skipped, so a tilde-joined "1~2"
                ' whose list only holds "1" yields rows for "1" alone.
                If Not operatorList.ContainsKey(CompanyID) Then Continue For

                Dim siteCode As String = SitemappingX.Sitecode
                For OperatorCounter As Integer = 0 To operatorList.Item(CompanyID).operators.Count - 1
                    SS_Operator = operatorList.Item(CompanyID).operators(OperatorCounter)

                    ' Operators whose first and last names are both blank are left out.
                    If SS_Operator.firstname.Trim <> "" OrElse SS_Operator.lastname.Trim <> "" Then
                        newrow = babyDT.NewRow

                        newrow(StaffDTNames.Select) = False
                        newrow(StaffDTNames.CentralSiteCode) = SitemappingX.CentralSiteCode
                        ' Throws when CentralSiteCode is neither "Self" nor the code of a central
                        ' mapping, as in the staff table.
                        newrow(StaffDTNames.PayrollSitename) = Siteitems.Item(SitemappingX.CentralSiteCode)
                        newrow(StaffDTNames.SiteCode) = siteCode

                        sitename = "Fullname of Site Creation" & siteCode
                        If SiteMappings.Item(CStr(newrow(StaffDTNames.SiteCode))) IsNot Nothing Then
                            sitename = SiteMappings.Item(CStr(newrow(StaffDTNames.SiteCode))).Sitename
                        End If

                        newrow(StaffDTNames.StaffCode) = ""
                        newrow(StaffDTNames.CompanyId) = SS_Operator.company_id
                        newrow(StaffDTNames.OperatorId) = SS_Operator.operator_id
                        newrow(StaffDTNames.Sitename) = sitename
                        newrow(StaffDTNames.FirstName) = SS_Operator.firstname.Trim
                        newrow(StaffDTNames.Surname) = SS_Operator.lastname.Trim
                        newrow(StaffDTNames.DomeCompanyId) = ""
                        newrow(StaffDTNames.DomeOperatorId) = SS_Operator.dome_operator_id
                        newrow(StaffDTNames.FullName) = SS_Operator.firstname.Trim & " " & SS_Operator.lastname.Trim
                        newrow(StaffDTNames.Terminated) = False

                        If LoadMappedCodes Then
                            ' The lookup uses the operator's own company and operator IDs, not the
                            ' mapping's SiteCompanyID string.
                            staffMapping = Mapping.getMappingbySiteOperatorID(SortedListStaffMapping, CStr(SS_Operator.company_id), CStr(SS_Operator.operator_id))
                            If staffMapping IsNot Nothing Then
                                newrow(StaffDTNames.StaffCode) = staffMapping.StaffCode
                                newrow(StaffDTNames.Terminated) = False
                                ' A mapped staff code that is absent from AllBridaToStaff leaves
                                ' Terminated False.
                                If Me.AllBridaToStaff.ContainsKey(staffMapping.StaffCode) Then
                                    newrow(StaffDTNames.Terminated) = Me.AllBridaToStaff.Item(staffMapping.StaffCode).TerminationDate.Set
                                End If
                            End If
                        End If

                        tempfirstname = SS_Operator.firstname.Trim
                        If Len(tempfirstname) > 0 Then
                            tempfirstname = Left(tempfirstname, 1)
                        End If
                        newrow(StaffDTNames.Partname) = tempfirstname & " " & SS_Operator.lastname.Trim

                        babyDT.Rows.Add(newrow)
                    End If
                Next
            Next
            'we have added all the cloud accessible SS Operators into the Grid
        Next

        Return babyDT
    End Function
    ''' <summary>
    ''' Created empty by the constructor.
    ''' </summary>
    Public RosterTypes As ssClasses.RosterTypesList
    ''' <summary>
    ''' Outer key is the payroll key: the site's own code for "Self" sites and the bureau code for
    ''' members. Inner key is the staff code. LoadStaffLists replaces this list whole.
    ''' </summary>
    Private BridaToStaffLists As SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem))
    ''' <summary>
    ''' Allowance names rebuilt by LoadRoleMappingsList, with no duplicates; BridaToTSRoles and
    ''' BridaToLeaveRoles below are rebuilt the same way from pay-group roles.
    ''' </summary>
    Public BridaToUserRoles As List(Of String)
    Public BridaToTSRoles As List(Of String)
    Public BridaToLeaveRoles As List(Of String)
    ''' <summary>
    ''' Outer key matches BridaToStaffLists. Inner key is the salon company ID.
    ''' </summary>
    Private SSOperatorLists As SortedList(Of String, SortedList(Of String, ssClasses.SSoperators))
    ''' <summary>
    ''' Keyed by staff code; the first occurrence across all sites wins, and LoadStaffLists clears
    ''' and refills it.
    ''' </summary>
    Private AllBridaToStaff As SortedList(Of String, ObsaTo.Core.StaffListItem)
    ''' <summary>
    ''' Keyed by site code. The first successful read for a site is kept across calls, as
    ''' SitePayGroups below is.
    ''' </summary>
    Private SiteUserSettings As SortedList(Of String, ObsaTo.Core.UserSettings)
    Private SitePayGroups As SortedList(Of String, ObsaTo.Core.PayGroups)
End Class
End Namespace
