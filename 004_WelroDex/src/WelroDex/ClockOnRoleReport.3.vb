' For each ticked row in the sites grid, RefreshInfo switches the session to that site, reloads
' settings, staff and public holidays, and passes the staff data to Get_Roster_Clock_Paid_Info.
' After the loop it puts back the previous session: the cloned GarviDex settings, the username and
' the default site name. It then refilters the report table. The username, default site name and
' GarviDex are shared global state that each site's pass overwrites, so restoring them at the end
' is required. AddTimeItem appends one timed row to a DataTable, and BuildKey joins site, date and
' staff into a key.
Imports C1.Win.C1FlexGrid
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class ClockOnRoleReport
  Inherits System.Windows.Forms.Form

  Public Sub RefreshInfo()
    ' These are saved so that the user and default site can be restored after each site's pass has
    ' replaced them.
    Dim sOldUsername As String = App.RosterHelpers.CurrentUsername
    Dim sOldSiteName As String = App.RosterHelpers.DefaultSiteName

    Dim sSiteName As String = "" 'the name of the site to operate with.

    ' The clone keeps the current settings so they can be put back after each site's read
    ' overwrites GarviDex.
    Dim oGarviDexSettings As clGarviDexSettings = Clone(GarviDex)

    Dim sServer As String = AppCredentials.Server
    Dim sUsername As String = AppCredentials.Username
    Dim sInstallCode As String = AppCredentials.InstallCode

    Dim oStaff As clStaff = Nothing
    Dim oStaffList As New ObsaTo.Core.StaffList
    Dim oStaffExt As clStaffExt = Nothing

    ' When at least five arguments are given, indexes 0, 3 and 4 are read.
    If My.Application.CommandLineArgs.Count > 4 Then
      ' These values replace AppCredentials only for the main-site connection; other sites connect
      ' with their own stored server, username and install code.
      sServer = My.Application.CommandLineArgs(0)
      sUsername = My.Application.CommandLineArgs(3)
      sInstallCode = My.Application.CommandLineArgs(4)
    End If

    grdExceptions.BeginUpdate()

    Dim oSitesGrid As C1FlexGrid = grdSites
    Dim iLastRow As Integer = oSitesGrid.Rows.Count - 1
    Dim iCount As Integer

    Dim iSiteindex As Integer
    Dim bUsingMultipleSites As Boolean
    Dim sLoggedInUsername As String
    Dim sSite As String = ""
    Dim oSite As clAccess.Site

    ' Row 0 is the header, so with four rows the site rows checked are 1 to 3.
    For iCount = 1 To iLastRow
      sSite = CStr(grdSites.Rows(iCount)(cns_cg_table_Site))

      ' Only rows whose checkbox column, found by its resource-text name, is true are processed.
      If CBool(oSitesGrid.Rows(iCount)(CStr(GetResourceText(320574)))) Then
        sSiteName = CStr(oSitesGrid.Rows(iCount)(cns_cg_table_Site))
        iSiteindex = GetSiteIndex(Access, sSiteName)
        bUsingMultipleSites = (sSiteName <> sOldSiteName)
        sLoggedInUsername = ""

        ' If the site is not the main site and is not found in Access (index -1), and its name
        ' differs from the starting site, no switch happens and the reads below run against the
        ' current connection.
        If sSiteName = Access.MainSiteName Then
          StartupHelpers.StartupTasks.ConnectToSite(Nothing, sServer & CStr(GetResourceText(210402)), Paths(sServer & CStr(GetResourceText(210402)), sUsername), sUsername, sInstallCode, False)
          App.RosterHelpers.CurrentUsername = sUsername
          App.RosterHelpers.DefaultSiteName = Access.MainSiteName
          sLoggedInUsername = sUsername
        ElseIf Not bUsingMultipleSites Then
          StartupHelpers.StartupTasks.ShowNoMainSite(Nothing, True, False)
          App.RosterHelpers.CurrentUsername = modSession.Username
          If iSiteindex <> -1 Then
            App.RosterHelpers.DefaultSiteName = Access.Sites(iSiteindex).Name
          End If
          sLoggedInUsername = modSession.Username
        ElseIf iSiteindex <> -1 Then
          oSite = Access.Sites(iSiteindex)
          StartupHelpers.StartupTasks.ConnectToSite(Nothing, oSite.Server & CStr(GetResourceText(210402)), Paths(oSite.Server & CStr(GetResourceText(210402)), oSite.Username), oSite.Username, oSite.InstallCode, False)
          App.RosterHelpers.CurrentUsername = oSite.Username
          App.RosterHelpers.DefaultSiteName = oSite.Name
          sLoggedInUsername = oSite.Username
          oSite = Nothing
        End If

        ' Each read runs only if the one before it succeeded, so a site whose settings or staff
        ' fail to load adds nothing and the loop moves on.
        If ReadGarviDexSettings(True, Nothing, GarviDex, False, modSession.enumStatus.OK, True) Then 'read the garvidex settings to pickup the system settings
          If ReadStaff(Nothing, gbUsingSiteLevelDepartments, False, modSession.Username, oStaff, Nothing, oStaffList, False, True, True, True, True, False, False, oStaffExt, False) Then
            ReadPubHols(Nothing, "", False, True, True, True, True)
            ReadLocalPubHols(Nothing, False, True, True, True, True)

            Call Get_Roster_Clock_Paid_Info(sLoggedInUsername, oStaff, oStaffList, oStaffExt)
          End If
        End If
      End If
    Next

    oSitesGrid = Nothing

    ' This returns to the no-main-site state before the saved settings are cloned back, so
    ' GarviDex does not share the saved object.
    StartupHelpers.StartupTasks.ShowNoMainSite(Nothing, True, False)
    GarviDex = Clone(oGarviDexSettings)
    ReadDepartments(Nothing, False, False, True)

    App.RosterHelpers.CurrentUsername = sOldUsername
    App.RosterHelpers.DefaultSiteName = sOldSiteName

    ' Holidays are read again for the restored site so later lookups do not use the last site's
    ' data.
    ReadPubHols(Nothing, "", False, True, True, True, True)
    ReadLocalPubHols(Nothing, False, True, True, True, True)

    DoFiltering(_reportTable)

    ' This pairs with BeginUpdate, so the grid is not redrawn while the sites are read.
    grdExceptions.EndUpdate()

  End Sub

  Public Function BuildKey(Sitename As String, Staffname As String, DateItem As Date) As String

    ' The date is converted to text implicitly, so the key's date part follows the current
    ' culture's format.
    BuildKey = Sitename & g_cKey_Separator & DateItem & g_cKey_Separator & Staffname


  End Function

  Public Sub AddTimeItem(ByVal cg_table As DataTable, ByVal Site As String, ByVal TimeSource As String, ByVal WhichDate As String, ByVal Member As String, ByVal Role As String, TimeIn As DateTime, TimeOut As DateTime, TotalTime As Double, PlainName As String)

    Dim dr As DataRow

    dr = cg_table.NewRow
    dr(cns_cg_table_Site) = Site

    ' WhichDate must have at least three space-separated parts, or indexing throws; only the
    ' second and third parts are kept. The whole string must also be accepted by CDate below.
    dr(cns_cg_table_day) = WhichDate.Split(" "c)(1) & " " & WhichDate.Split(" "c)(2)

    dr(cns_cg_table_Role) = Role
    dr(cns_cg_table_Ref) = CDate(WhichDate)

    dr(cns_cg_table_Member) = Member


    dr(cns_cg_table_In) = TimeIn
    dr(cns_cg_table_Out) = TimeOut


    ' TotalTime is given in minutes and stored as hours, so 450 minutes becomes 7.5.
    dr(cns_cg_table_TotalHours) = TotalTime / 60
    dr(cns_cg_table_Action) = TimeSource
    dr(cns_cg_table_StaffName) = PlainName


    cg_table.Rows.Add(dr)

  End Sub

End Class
End Namespace
