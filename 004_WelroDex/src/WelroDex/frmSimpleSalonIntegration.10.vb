' Fetches roster types from the Simple Salon API for salon sites, builds one mapping editor per
' roster type, and saves the chosen mappings back to the sites. Each API call is given the site's
' GarviDex settings read from BridaTo. The shared _comodFiles.GarviDex is snapshotted before each
' call and put back afterwards. SaveRoleMappings fills the fpRosterTypes panel with editors, and
' LoadRoleMappings, run by the save button, reads those editors back and writes their mappings to
' every accessible site. The site picked in cboRosterTypeSitesList is re-read from storage by each
' of these methods.
Option Explicit On
Option Strict On

Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits Form

    Public Sub ShowSSRosterTypesList()
        Dim sites As List(Of SimpleSalonAPI.SimpleSalonSiteInfo) = BridaToSync.RosterSync2.LoadSiteInfos(Me.AccessibleSites, False, False)
        Dim msite As SimpleSalonAPI.SimpleSalonSiteInfo = BridaToSync.RosterSync2.FindMasterSite(sites)


        Dim maSiteCode As String = CStr(cboRosterTypeSitesList.SelectedValue)
        Dim siteCode As String = maSiteCode 'GET AUTHENTICATION FROM MASTER SITE OVERRIDE OTHER SITES BELONG TO THE LIST
        Dim helper As New Utils
        ' The JSON round trip gives a copy of the site list whose objects are separate from those
        ' in sites.
        Dim SalonTemp As List(Of SimpleSalonAPI.SimpleSalonSiteInfo) = JsonHelpers.JsonHelper.FROMJS(Of List(Of SimpleSalonAPI.SimpleSalonSiteInfo))(JsonHelpers.JsonHelper.JS(sites))

        ' When there is no master site, or the selected site is not the master, only the selected
        ' site is queried. When the master is selected, every loaded site goes through the loop
        ' below.
        If msite Is Nothing OrElse msite.SiteCode <> maSiteCode Then
            'Only the selected site is listed
            SalonTemp = New List(Of SimpleSalonAPI.SimpleSalonSiteInfo)
            Dim siteCodes As New List(Of String)
            siteCodes.Add(maSiteCode)
            SalonTemp = BridaToSync.RosterSync2.LoadSiteInfos(siteCodes, True, False)
        End If

        'GET ROSTER TYPES
        Dim fpRosterTypes As New SortedList(Of String, List(Of SimpleSalonAPI.RosterTypesList))
        Dim Error_list As New SortedList(Of String, List(Of SimpleSalonAPI.SSError))

        Dim sitesscount As Integer = SalonTemp.Count - 1
        For index = 0 To sitesscount
            pbload.Maximum = SalonTemp.Count
            pbload.Value = index + 1
            Application.DoEvents()
            ' Master and disabled sites are skipped, so with three loaded sites where one is the
            ' master, at most two API calls are made.
            If SalonTemp(index).IsMasterSite Then Continue For
            If Not SalonTemp(index).Enabled Then Continue For

            Dim acSiteCode As String = SalonTemp(index).SiteCode
            Dim acsite As SimpleSalonAPI.SimpleSalonSiteInfo = SalonTemp(index)

            lblprogress.Text = "Getting Roster Type Information for " & index.ToString & " of " & (SalonTemp.Count - 1).ToString & " Sites: " & acsite.SiteName
            Application.DoEvents()

            Dim GarvidexSettings As clGarviDexSettings = ExternalInterfaces.BridatoData.devReadGarvidex(acSiteCode)
            ' This snapshot of GarviDex is put back after each site's request, so one site's
            ' settings do not carry into the next.
            Dim Garvidex_Old = _comodMain.Clone(_comodFiles.GarviDex)
            ' The result is either a RosterTypesList or an SSError. Each is grouped by site code,
            ' so repeated codes share one list.
            Dim resobj = (New SimpleSalonAPI(acsite, GarvidexSettings)).getSSRosterTypesList(False)
            If TypeOf resobj Is SimpleSalonAPI.RosterTypesList Then
                If Not fpRosterTypes.ContainsKey(acSiteCode) Then fpRosterTypes.Add(acSiteCode, New List(Of SimpleSalonAPI.RosterTypesList))
                Dim x = CType(resobj, SimpleSalonAPI.RosterTypesList)
                fpRosterTypes(acSiteCode).Add(x)
            ElseIf TypeOf resobj Is SimpleSalonAPI.SSError Then
                If Not Error_list.ContainsKey(acSiteCode) Then Error_list.Add(acSiteCode, New List(Of SimpleSalonAPI.SSError))
                Error_list(acSiteCode).Add(CType(resobj, SimpleSalonAPI.SSError))
            End If
            _comodFiles.GarviDex = Garvidex_Old
        Next

        If System.Diagnostics.Debugger.IsAttached Then Stop
    End Sub

    Private Sub SaveRoleMappings(sender As Object, e As EventArgs)

        Dim maSiteCode As String = CStr(cboRosterTypeSitesList.SelectedValue)
        Dim s As SimpleSalonAPI.SimpleSalonSiteInfo = New SimpleSalonAPI.SimpleSalonSiteInfo(maSiteCode)
        s.doRead()
        If Not s.Enabled Then Exit Sub

        ' With master authentication, s is swapped for the master site, so its credentials,
        ' CompanyIDs and RosterTypeMappings are used from here on. The method exits without a
        ' message if the master cannot be read or is not flagged as master.
        If s.UseMasterSiteAuthentication Then
            Dim ms As SimpleSalonAPI.SimpleSalonSiteInfo = New SimpleSalonAPI.SimpleSalonSiteInfo(s.SiteCodeForMasterSite) 'GET MASTER SITE TO GET CREDENTIALS
            If Not ms.doRead() Then Exit Sub
            If Not ms.IsMasterSite Then Exit Sub
            s = ms
        End If

        'GET GARVIDEX CREDENTIALS
        Dim credentials As clGarviDexSettings = ExternalInterfaces.BridatoData.devReadGarvidex(s.SiteCode)
        Dim Garvidex_Old = _comodMain.Clone(_comodFiles.GarviDex)
        Dim ResObj = (New SimpleSalonAPI(s, credentials)).getSSRosterTypesList(False)
        _comodFiles.GarviDex = Garvidex_Old
        ' Only an SSError stops the method. Any other result is cast to RosterTypesList below.
        If TypeOf ResObj Is SimpleSalonAPI.SSError Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & CType(ResObj, SimpleSalonAPI.SSError).NiceMessage(), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim s2 As New List(Of String)
        ' s2 holds the names of active allowances. s1 holds the distinct names of roles that are
        ' worked or leave. Both lists feed the choices in each mapping editor.
        Dim AllowancesCount As Integer = _comodFiles.SiteSettings.Allowances.Count - 1
        For c = 0 To AllowancesCount
            If _comodFiles.SiteSettings.Allowances(c).Inactive Then Continue For
            s2.Add(_comodFiles.SiteSettings.Allowances(c).Name)
        Next

        Dim s1 As New List(Of String)
        For c = 0 To _comodFiles.Groups.Current.Roles.Count - 1
            Dim r As clGroups.clRole = _comodFiles.Groups.Current.Roles(c)
            If r.IsWorked = False AndAlso r.IsLeave = False Then Continue For
            If s1.Contains(r.Name) Then Continue For
            s1.Add(r.Name)
        Next

        ' Disposing a WinForms control removes it from its parent's collection, so walking
        ' backwards keeps the remaining indexes valid.
        For i As Integer = fpRosterTypes.Controls.Count - 1 To 0 Step -1
            fpRosterTypes.Controls(i).Dispose()
        Next
        fpRosterTypes.Controls.Clear()
        Dim rosterTypes As SimpleSalonAPI.RosterTypesList = CType(ResObj, SimpleSalonAPI.RosterTypesList)

        ' The overlay is disposed at End Using, after every editor has been added.
        Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            With rosterTypes
                For index = 0 To .roster_types.Count - 1
                    Dim rt As SimpleSalonAPI.RosterType = .roster_types(index)

                    'Mapping Start Here
                    'We just need to set the action on each roster types and then pass all sites object save method will do the rest
                    Dim act As SimpleSalonAPI.RoleMappingAction = New SimpleSalonAPI.RoleMappingAction
                    Dim sitet As SimpleSalonAPI.SimpleSalonSiteInfo = s
                    ' A saved mapping is looked up by the roster type id as text and reused.
                    ' Otherwise a default action is built on the site's first CompanyID, which
                    ' needs at least one entry.
                    If sitet.RosterTypeMappings.ContainsKey(CStr(rt.roster_type_id)) Then
                        act = sitet.RosterTypeMappings(CStr(rt.roster_type_id))
                    Else
                        act.CompanyID = sitet.CompanyIDs(0)
                        act.DoNotApplyInBridaTo = False
                        act.ExtDescription = rt.name
                        act.ExtSysId = CStr(rt.roster_type_id)
                        act.IsTSRole = False
                    End If
                    ' The colour is always refreshed from the API, even on a saved mapping.
                    act.SSColor = rt.colour
                    sitet = Nothing

                    Dim mapping As New uct_SimpleSalonRosterTypeToRoleMapping(act, s2, s1)
                    fpRosterTypes.Controls.Add(mapping)
                    Application.DoEvents()
                Next
            End With
        End Using

        ' Layout runs once, after all editors are in the panel.
        ControlTools.ControlLayout.Apply(fpRosterTypes)
        btnSaveRosterTypesMApping.Enabled = True
    End Sub

    Private Sub LoadRoleMappings(sender As Object, e As EventArgs) Handles btnSaveRosterTypesMApping.Click

        Dim maSiteCode As String = CStr(cboRosterTypeSitesList.SelectedValue)
        Dim s As SimpleSalonAPI.SimpleSalonSiteInfo = New SimpleSalonAPI.SimpleSalonSiteInfo(maSiteCode)
        s.doRead()
        If Not s.Enabled Then Exit Sub

        If s.UseMasterSiteAuthentication Then
            Dim ms As SimpleSalonAPI.SimpleSalonSiteInfo = New SimpleSalonAPI.SimpleSalonSiteInfo(s.SiteCodeForMasterSite)
            If Not ms.doRead() Then Exit Sub
            If Not ms.IsMasterSite Then Exit Sub
            s = ms
        End If

        Dim mappings As New SortedList(Of String, SimpleSalonAPI.RoleMappingAction)
        Dim act As SimpleSalonAPI.RoleMappingAction
        ' Only mapping editors are read. SortedList.Add throws if two editors return the same
        ' ExtSysId.
        For Each ctl As Object In fpRosterTypes.Controls
            If TypeOf ctl Is uct_SimpleSalonRosterTypeToRoleMapping Then
                act = New SimpleSalonAPI.RoleMappingAction
                act = CType(ctl, uct_SimpleSalonRosterTypeToRoleMapping).SelectedMapping
                mappings.Add(act.ExtSysId, act)
            End If
        Next

        ' The mappings are written to the site resolved above, which is the master when it
        ' supplies authentication.
        s.RosterTypeMappings = mappings
        s.doWrite()

        Dim sites As List(Of SimpleSalonAPI.SimpleSalonSiteInfo) = BridaToSync.RosterSync2.LoadSiteInfos(Me.AccessibleSites, True, False)
        Dim siteList As List(Of SimpleSalonAPI.SimpleSalonSiteInfo) = sites
        Dim sitesCount As Integer = siteList.Count - 1
        For index = 0 To sitesCount
            ' Every accessible site gets the same SortedList instance, so all sites carry one
            ' shared mapping set into the update script.
            siteList(index).RosterTypeMappings = mappings
        Next
        siteList = Nothing

        BridaToSync.RosterSync2.RunSiteUpdateScript(sites)
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
    End Sub

    Public Sub PruneList(ByVal SSRoster As SimpleSalonAPI.SSRosterList, ByVal CompanyIDs As List(Of String))
        ' Rosters are removed when their company_id, converted to text, is not in CompanyIDs. The
        ' list is modified in place.
        Dim count As Integer = SSRoster.rosters.Count - 1
        ' Going from the end means RemoveAt only shifts items that have already been checked. With
        ' ids A, B, A and only A allowed, index 1 is removed and the two A rosters remain.
        For x = count To 0 Step -1
            If CompanyIDs.Contains(CStr(SSRoster.rosters(x).company_id)) = False Then
                SSRoster.rosters.RemoveAt(x)
            End If
        Next
    End Sub
End Class
End Namespace
