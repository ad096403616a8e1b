' Sets up an admin form for the SimpleSalon roster integration: the constructor reads this site's
' SimpleSalon settings, decides whether the form must close and trims tab pages by role, and the
' Load handler then either closes the form or fills it. LoadInfo gathers site infos for the
' accessible sites, fills gaps in company IDs and names, and hands off to LoadCombos, which reads
' the master site's credentials and roster options and binds the site pickers. _siteNames is
' shared state: LoadmAccessibleSites fills it with code-to-name pairs that LoadInfo and LoadCombos
' later read for blank site names.
Imports WelroDex.ExternalInterfaces
Imports WelroDex.ExtIntegrationMatching
Imports WelroDex.Cloud.Session
Imports BridaToSync
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    Private _siteMapping As New ExternalIntegrationSiteMapping
    Private StaffListsMatching As New ExternalIntegrationStaffListsMatching
    Private _staffSearch As New StaffSearch
    Private OpsSearchSs As New StaffSearch
    ''' <summary>
    ''' Cached list of site codes; LoadmAccessibleSites fills it and returns early on later calls
    ''' while it holds any entries.
    ''' </summary>
    Dim mAccessibleSites As New List(Of String)
    ''' <summary>
    ''' Maps site code to display name, kept sorted by code; Add throws on a repeated code.
    ''' </summary>
    Dim _siteNames As New SortedList(Of String, String)

    Dim UtilityHelper As New Utils
    Public WhichInterface As enExternalInterfaces = enExternalInterfaces.SimpleSalon
    ''' <summary>
    ''' Set in the constructor and checked by the Load handler, which closes the form when it is
    ''' True.
    ''' </summary>
    Public CloseMe As Boolean = False
    Private SiteRows As New List(Of Row)
    Private StaffRows As New List(Of Row)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim obj As New SimpleSalonAPI.SimpleSalonSiteInfo(Username)
        obj.doRead()
        ' True when SimpleSalon is neither enabled for this site nor switched on by the custom
        ' flag, or when the user is neither admin nor system engineer.
        CloseMe = Not (obj.Enabled OrElse GarviDex.Custom.UsingSimpleSalon) OrElse Not (Access.IsAdmin OrElse Access.IsSystemEngineer)
        ' System engineers keep every tab page.
        If Access.IsSystemEngineer Then
            Return
        End If
        ' Users who aren't admins lose all tab pages; CloseMe is already True for them, so Load
        ' closes the form.
        If Not Access.IsAdmin Then
            tcSSConfig.TabPages.Clear()
            Return
        End If
        ' On a site that authenticates through a different master site, the site mapping and
        ' roster-type tabs are removed.
        If obj.UseMasterSiteAuthentication AndAlso obj.SiteCodeForMasterSite <> Username Then
            tcSSConfig.TabPages.Remove(tpSiteMapping)
            tcSSConfig.TabPages.Remove(tpRosterTypeToRole)
        End If
        ' Admins never see the lists and roster preview tabs, whatever the master setup.
        tcSSConfig.TabPages.Remove(tpLiists)
        tcSSConfig.TabPages.Remove(tpRosterPreview)
    End Sub

    Private Sub frmSimpleSalonIntegration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If CloseMe Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Error loading configuration", MsgBoxStyle.OkOnly, Nothing)
            Close()
            Return
        End If
        LoadInfo()
        ' Site mapping data is loaded only when that tab is the one showing at start.
        If tcSSConfig.SelectedTab Is tpSiteMapping Then
            LoadSiteInfo()
        End If
    End Sub

    Sub LoadmAccessibleSites()

        ' The site codes gathered here end up stored in mAccessibleSites at the end of this method.
        Dim siteCodes As New List(Of String)
        ' An already filled cache ends the method at once, so the same codes aren't added to
        ' _siteNames twice, which would throw on duplicate keys.
        If mAccessibleSites IsNot Nothing Then
            If mAccessibleSites.Count <> 0 Then
                siteCodes.AddRange(mAccessibleSites)
                Exit Sub
            End If
        End If
        If GarviDex.CentralisedPayrollBureau Then
            ' A payroll bureau location lists itself plus every site in GarviDex.Sites by
            ' SiteName; any other location lists only its own code.
            If GarviDex.ThisLocationIsPayrollBureau = True Then
                siteCodes.Add(Username)
                _siteNames.Add(Username, Access.MainSiteName)
                For x As Integer = 0 To GarviDex.Sites.Count - 1
                    Dim SiteName As String = GarviDex.Sites(x).SiteName
                    siteCodes.Add(GarviDex.Sites(x).SiteName)
                    _siteNames.Add(GarviDex.Sites(x).SiteName, GarviDex.Sites(x).FullSiteName)
                Next
            Else
                siteCodes.Add(Username)
                _siteNames.Add(Username, Access.MainSiteName)

            End If
        Else
            siteCodes.Add(Username)
            _siteNames.Add(Username, Access.MainSiteName)

        End If

        With Access
            For x As Integer = 0 To .Sites.Count - 1
                Dim Uname = .Sites(x).Username
                ' Access sites are added only when available and not already listed, so a bureau
                ' site repeated here is skipped.
                If .SiteIsAvailable(Uname) Then
                    If siteCodes.Contains(Uname) = False Then
                        siteCodes.Add(Uname)
                        _siteNames.Add(Uname, .Sites(x).Name)
                        Continue For
                    End If
                End If

            Next
        End With
        mAccessibleSites = siteCodes

    End Sub

    Sub LoadInfo()

        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
            ' Setting Rows.Count to 1 drops all data rows and keeps only the first row of each
            ' grid.
            grdExtIntSiteMappings.Rows.Count = 1
            grdBridaToStaff.Rows.Count = 1
            grdExtIntStaff.Rows.Count = 1

            Dim pw As New List(Of SimpleSalonAPI.SimpleSalonSiteInfo)
            pw = BridaToSync.RosterSync2.LoadSiteInfos(AccessibleSites, False, True)
            ' Codes still left in MissingSites after the next loop have no stored site info.
            Dim MissingSites As List(Of String) = _comodMain.Clone(Of List(Of String))(AccessibleSites)

            For x As Integer = 0 To pw.Count - 1

                ' Sites with no company IDs fall back to the lookup values for their code.
                If pw(x).CompanyIDs.Count = 0 Then
                    pw(x).CompanyIDs = BridaToSync.RosterSync2.GetLookupValues(pw(x).SiteCode)
                End If
                If pw(x).SiteName = "" Then
                    If _siteNames.ContainsKey(pw(x).SiteCode) Then
                        ' Example: a stored name "North | Main" becomes "North Main"; line breaks
                        ' also become spaces and the ends are trimmed.
                        Dim spw As String = _siteNames(pw(x).SiteCode).Replace(" | ", " ").Replace(vbCrLf, " ").Trim
                        pw(x).SiteName = spw
                    End If
                End If
                MissingSites.Remove(pw(x).SiteCode)

            Next

            For x As Integer = 0 To MissingSites.Count - 1
                ' Each code without stored info gets a fresh non-master SimpleSalon entry, named
                ' from _siteNames when the code is there.
                Dim NewSite As New SimpleSalonAPI.SimpleSalonSiteInfo(MissingSites(x))
                NewSite.InterfaceType = enExternalInterfaces.SimpleSalon
                NewSite.IsMasterSite = False
                NewSite.SiteCode = MissingSites(x)
                If NewSite.SiteName = "" Then
                    If _siteNames.ContainsKey(NewSite.SiteCode) Then
                        Dim nsn As String = _siteNames(NewSite.SiteCode).Replace(" | ", " ").Replace(vbCrLf, " ").Trim
                        NewSite.SiteName = nsn
                    End If
                End If
                pw.Add(NewSite)
            Next

            ' Sorted alphabetically by site name.
            pw.Sort(Function(b, k) b.SiteName.CompareTo(k.SiteName))

            ' LoadCombos reads the site infos again itself; it receives only the name map.
            LoadCombos(_siteNames)
        End Using

    End Sub

    Sub LoadCombos(ByVal SiteNames As SortedList(Of String, String))
        Dim psi As List(Of SimpleSalonAPI.SimpleSalonSiteInfo) = BridaToSync.RosterSync2.LoadSiteInfos(AccessibleSites, False, True)
        Dim HasMasterInfo As Boolean = False
        Dim sc As New List(Of NewCombo)({cboSiteMappingsiteList, cboListsSiteList, cboStaffMappingSiteList, cboRosterSiteList, cboRosterTypeSitesList})
        ' K drives the credential boxes, the roster option checkboxes and whether the site lists
        ' are limited.
        Dim K = BridaToSync.RosterSync2.FindMasterSite(psi)
        ' bx True limits the site lists to the user's own site; it is set False only when the user
        ' is the master site.
        Dim bx As Boolean = True
        Dim u As String = Username
        If K IsNot Nothing Then
            chkUseDomeCred.Checked = K.UseMasterSiteAuthentication
            If K.CompanyIDs.Count = 0 Then
                K.CompanyIDs = BridaToSync.RosterSync2.GetLookupValues(K.SiteCode)
            End If
            ' The box stays empty when the master site still has no company ID.
            txtDomeId.Text = If(K.CompanyIDs.Count > 0, K.CompanyIDs(0), "")
            txtDomeUsername.Text = K.UserName
            txtDomePassword.Text = K.Password
            HasMasterInfo = True
            ' A site that isn't the master gets the config panel disabled and the first split
            ' panel collapsed.
            If Username <> K.SiteCodeForMasterSite Then

                SplitContainer3.Panel1Collapsed = True
                pnlconfig.Enabled = False
                bx = True
            Else
                pnlconfig.Enabled = True
                SplitContainer3.Panel1Collapsed = False
                chkUseDomeCred.Visible = True
                bx = False

            End If
            chkIgnoreopsWithBlankNames.Checked = K.RosterOptions.DoNotImportShiftForOperatorsWithBlankNames
            chkCreateShiftForUnknownStaffasUnassignedShift.Checked = K.RosterOptions.CreateShiftForUnknownStaffasUnassignedShift
            chkKeepExistingShiftsforNonSimpleSalonOperators.Checked = K.RosterOptions.KeepExistingShiftsforNonSimpleSalonOperators
        Else

            ' With no master site info the config panel stays enabled and bx stays True.
            pnlconfig.Enabled = True
            If K IsNot Nothing Then
                chkIgnoreopsWithBlankNames.Checked = K.RosterOptions.DoNotImportShiftForOperatorsWithBlankNames
                chkCreateShiftForUnknownStaffasUnassignedShift.Checked = K.RosterOptions.CreateShiftForUnknownStaffasUnassignedShift
                chkKeepExistingShiftsforNonSimpleSalonOperators.Checked = K.RosterOptions.KeepExistingShiftsforNonSimpleSalonOperators
            End If
        End If
        For x As Integer = 0 To sc.Count - 1
            ' Each picker's binding is dropped before its items are cleared.
            sc(x).DataSource = Nothing
            sc(x).Items.Clear()


        Next
        Dim pq As System.Data.DataTable = New System.Data.DataTable
        With pq
            .Columns.Add("SiteCode")
            .Columns.Add("SiteName")


        End With
        For Each SiteInfo As SimpleSalonAPI.SimpleSalonSiteInfo In psi
            ' Example: with bx True and Username "A1", only the row for A1 is added; with bx False
            ' every loaded site is added.
            If (bx = True AndAlso u = SiteInfo.SiteCode) OrElse bx = False Then
                If SiteInfo.SiteName = "" Then
                    ' The indexer throws when the code isn't in SiteNames, so every blank-named
                    ' site needs a name entry.
                    SiteInfo.SiteName = SiteNames.Item(SiteInfo.SiteCode)
                End If
                Dim r As System.Data.DataRow = pq.NewRow
                r.Item("SiteCode") = SiteInfo.SiteCode
                r.Item("SiteName") = SiteInfo.SiteName
                pq.Rows.Add(r)
            End If

        Next

        For x As Integer = 0 To sc.Count - 1
            sc(x).DataSource = pq
            sc(x).DisplayMember = "SiteName"
            sc(x).ValueMember = "SiteCode"
            If K IsNot Nothing Then
                ' SelectedIndex 0 then overrides the text, selecting the first row, which is the
                ' user's own site when bx is True.
                sc(x).Text = K.SiteName
                sc(x).SelectedIndex = 0
            End If

        Next
        If HasMasterInfo AndAlso bx = False Then
            ' The master user gets the roster-type picker bound to the master site's row alone;
            ' CopyToDataTable needs at least one matching row.
            Dim DTT As System.Data.DataTable = pq.Select("Sitecode = " & UtilityHelper.Squote(K.SiteCode)).CopyToDataTable

            cboRosterTypeSitesList.DataSource = DTT
            cboRosterTypeSitesList.DisplayMember = "SiteName"
            cboRosterTypeSitesList.ValueMember = "SiteCode"
            cboRosterTypeSitesList.SelectedIndex = 0
        End If
    End Sub

    Sub UpdateStaffImport(ByVal Done As Integer, ByVal todo As Integer)

        pbload.Value = Done
        pbload.Maximum = todo
        lblProgress.Text = "Site " & Done.ToString & " of " & todo.ToString
        pbload.Visible = True
        ' DoEvents lets the bar and label repaint while the work runs on the UI thread.
        Application.DoEvents()
    End Sub

    Private Sub grdExtIntSiteMappings_BeforeEdit(sender As Object, e As RowColEventArgs)
        ' Before the mapping is initialised or while it loads, the handler returns without
        ' touching e.Cancel, so the edit isn't blocked here.
        If _siteMapping.Initialised = False Then
            Exit Sub
        End If
        If _siteMapping.Loading = True Then
            Exit Sub
        End If
        ' Editing is allowed only in a non-fixed row and a column past the first whose
        ' AllowEditing is set; a cell in column 0, for example, is cancelled.
        If grdExtIntSiteMappings.Row >= grdExtIntSiteMappings.Rows.Fixed AndAlso grdExtIntSiteMappings.Col > 0 AndAlso grdExtIntSiteMappings.Cols(grdExtIntSiteMappings.Col).AllowEditing Then
        Else
            e.Cancel = True
            Exit Sub
        End If
        e.Cancel = False
    End Sub
End Class
End Namespace
