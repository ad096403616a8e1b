' Rebuilds the per-window site lists and the shared PageIndexes table from the access and settings
' data, maps the report wizard's steps to text, and decides which sites a staff member or site
' counts as having. RefreshSiteAccess works on clones of _comodFiles.Access and GarviDex, adding
' the main site and any renamed main-site entry before registering each reachable site username.
' HasSeparatePayroll and CanAccessSite read the same settings flags, CentralisedPayrollBureau,
' ThisLocationIsPayrollBureau and PrintSubSitesSeperatelty, and the bureau case is checked first
' in both.
Namespace CompilerShims
Partial Module RosterHelpers

    ''' <summary>
    ''' Site usernames go into PageIndexes only once. A username already there keeps its existing
    ''' entry even if the site's details have changed, so callers that need fresh entries must
    ''' remove them first.
    ''' </summary>
    Public Sub RefreshSiteAccess(ByVal ThisWindow As Form)

        ' Each window gets its own SortedList, keyed by the numeric value of its handle. It is
        ' created on first use and emptied on later calls.
        If GetWindowSiteFiles().ContainsKey(ThisWindow.Handle.ToInt64) = False Then
            GetWindowSiteFiles().Add(ThisWindow.Handle.ToInt64,
                                     New SortedList(Of String, WelroDex.clsSiteFiles))
        Else
            GetWindowSiteFiles()(ThisWindow.Handle.ToInt64).Clear()
        End If

        Dim SiteUserNames As New List(Of String)

        ' SiteUsernameKey and currentUsername read the same session username. SiteUsernameKey is
        ' the one passed to UnlockForm at the end.
        Dim SiteUsernameKey As String = WelroDex.Cloud.Session.modSession.Username

        ' These copies are written back over GarviDex and Access at the end, and only if the Try
        ' block completes.
        Dim savedSettings As WelroDex.clGarviDexSettings = WelroDex._comodMain.Clone(Of WelroDex.clGarviDexSettings)(WelroDex._comodFiles.GarviDex)

        Dim passToAccessCopy As WelroDex.clAccess = DirectCast(CloneAccess(WelroDex._comodFiles.Access), WelroDex.clAccess)

        Dim currentUsername As String = WelroDex.Cloud.Session.modSession.Username

        Dim siteName As String = ""

        Try
            ' The main-site additions below go into accessCopy and settingsCopy, not into the
            ' objects held by _comodFiles.
            Dim accessCopy As WelroDex.clAccess = DirectCast(CloneAccess(WelroDex._comodFiles.Access), WelroDex.clAccess)
            Dim settingsCopy As WelroDex.clGarviDexSettings = WelroDex._comodMain.Clone(Of WelroDex.clGarviDexSettings)(WelroDex._comodFiles.GarviDex)
            ' If the main site is not available, mainSite keeps whatever the Site constructor
            ' sets, and the rename logic further down compares against that Username.
            Dim mainSite As New WelroDex.clAccess.Site

            '****************************************** Add main site cloud username *******************************************
            If CheckMainSiteAvailable(WelroDex._comodFiles.Access) Then
                mainSite.Username = WelroDex._comodFiles.AppCredentials.Username
                mainSite.Name = WelroDex._comodFiles.Access.MainSiteName
                mainSite.InstallCode = WelroDex._comodFiles.AppCredentials.InstallCode
                mainSite.APIKey = WelroDex._comodFiles.AppCredentials.APIKey
                mainSite.APISecret = WelroDex._comodFiles.AppCredentials.APISecret
                mainSite.Server = WelroDex._comodFiles.AppCredentials.Server

                ' The main site's username is added to the logged-in user's names, and the site to
                ' accessCopy.Sites, before the loop below that checks availability against
                ' accessCopy.
                accessCopy.Users(accessCopy.LoggedInUserIndex).AvailableSiteNames.Add(WelroDex._comodFiles.AppCredentials.Username)
                accessCopy.Sites.Add(mainSite)
            End If
            '*********************************************************** End Add main site cloud username *********************************************************************

            For Each mySite As WelroDex.clAccess.Site In accessCopy.Sites
                'See if this site username is in the access list of sites.
                '****************************************** Add any sub site cloud username *******************************************
                If IsSiteAvailable(accessCopy, mySite.Username) OrElse mySite.Username = WelroDex.Cloud.Session.modSession.Username Then

                    If Not SiteUserNames.Contains(mySite.Username) Then
                        SiteUserNames.Add(mySite.Username)
                    End If

                    If Not PageIndexes.ContainsKey(mySite.Username) Then
                        Dim SubSiteStaff As New PageIndex(mySite.Username,
                                                          mySite.Name, mySite.Name, mySite.Name, mySite.APIKey, mySite.APISecret,
                                                          mySite.Username,
                                                          mySite.InstallCode, "", "",
                                                          #1/1/1900#, "")

                        PageIndexes.Add(mySite.Username, SubSiteStaff)
                    End If

                End If
            Next

            ' Indexing is used here instead of For Each because an updated clone replaces the
            ' entry at siteIndex.
            For siteIndex As Integer = 0 To settingsCopy.Sites.Count - 1
                Dim siteWasUpdated As Boolean = False

                ' This matches the entry whose SiteName equals a fixed string-table text, and
                ' renames a clone of that entry to a real username.
                If settingsCopy.Sites(siteIndex).SiteName = Global.StringTable.StringTable.GetMessageText(25274) Then
                    Dim siteCopy As WelroDex.clGarviDexSettings.clSite = WelroDex._comodMain.Clone(Of WelroDex.clGarviDexSettings.clSite)(settingsCopy.Sites(siteIndex))

                    ' With the main username "A": Separate "A" gives SiteName "A" and Separate "".
                    ' Separate "B" gives SiteName "B" and Separate "A". An empty Separate gives
                    ' SiteName "A".
                    If siteCopy.SeparatePayrollForMainSite <> "" And siteCopy.SeparatePayrollForMainSite = mainSite.Username Then
                        siteCopy.SiteName = siteCopy.SeparatePayrollForMainSite
                        siteCopy.SeparatePayrollForMainSite = ""
                    ElseIf siteCopy.SeparatePayrollForMainSite <> "" And siteCopy.SeparatePayrollForMainSite <> mainSite.Username Then
                        siteCopy.SiteName = siteCopy.SeparatePayrollForMainSite
                        siteCopy.SeparatePayrollForMainSite = mainSite.Username
                    Else
                        siteCopy.SiteName = mainSite.Username
                    End If

                    ' The renamed entry takes the main site's install code as its password.
                    siteCopy.Password = mainSite.InstallCode
                    siteName = siteCopy.SiteName
                    settingsCopy.Sites(siteIndex) = siteCopy
                    siteWasUpdated = True
                Else
                    siteName = settingsCopy.Sites(siteIndex).SiteName
                End If

                ' Entries without a name are skipped entirely.
                If siteName IsNot Nothing AndAlso siteName <> "" Then
                    ' Renamed entries are always registered. Other entries are registered if the
                    ' live Access object lists the site, or in every case when this location is
                    ' the centralised payroll bureau.
                    If (siteWasUpdated OrElse WelroDex._comodFiles.Access.SiteIsAvailable(siteName)) Or
                       (settingsCopy.CentralisedPayrollBureau AndAlso settingsCopy.ThisLocationIsPayrollBureau) Then

                        If Not SiteUserNames.Contains(siteName) Then
                            SiteUserNames.Add(siteName)
                        End If

                        If Not PageIndexes.ContainsKey(siteName) Then
                            Dim Payroll_Bureau_Username As String = siteName

                            ' For a renamed entry whose Separate value still differs from its
                            ' SiteName, that Separate value becomes the payroll username. In the
                            ' "B"/"A" example above, siteName "B" is stored with payroll username
                            ' "A".
                            If siteWasUpdated Then
                                If settingsCopy.Sites(siteIndex).SeparatePayrollForMainSite <> "" AndAlso settingsCopy.Sites(siteIndex).SeparatePayrollForMainSite <> settingsCopy.Sites(siteIndex).SiteName Then
                                    Payroll_Bureau_Username = settingsCopy.Sites(siteIndex).SeparatePayrollForMainSite
                                End If
                            End If

                            Dim siteFiles As New PageIndex(siteName,
                                                           settingsCopy.Sites(siteIndex).FullSiteName, settingsCopy.Sites(siteIndex).FullSiteName, settingsCopy.Sites(siteIndex).FullSiteName, "", "",
                                                           Payroll_Bureau_Username,
                                                           settingsCopy.Sites(siteIndex).Password, "", "",
                                                           #1/1/1900#, "")

                            PageIndexes.Add(siteName, siteFiles)
                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            Throw ex

        End Try

        ' The values taken before the Try are put back, replacing whatever _comodFiles held at
        ' this point.
        WelroDex._comodFiles.GarviDex = savedSettings
        WelroDex._comodFiles.Access = passToAccessCopy

        UnlockForm(Nothing, SiteUsernameKey, True, False)

    End Sub


    ''' <summary>
    ''' The report wizard's steps, as the reports number them: sites, period, staff, then the
    ''' report's own options.
    ''' </summary>
    Public Enum ListIndex
        SelectSites = 0
        SelectPeriod = 1
        SelectStaff = 2
        ''' <summary>
        ''' Staff and StaffSelection share the value 2 with SelectStaff, so all three give the same
        ''' text.
        ''' </summary>
        Staff = 2
        StaffSelection = 2
        SelectOptions = 3
    End Enum

    ''' <summary>
    ''' This returns the word at the step's position. For example, SelectSites (0) gives "Our" and
    ''' SelectOptions (3) gives "The". Values below 0 or above 3 give an empty string.
    ''' </summary>
    Public Function GetListItemText(ByVal what As ListIndex) As String

        Dim RetS As String

        Dim Choices As New List(Of String)()

        Choices.Add("Our")
        Choices.Add("Your")
        Choices.Add("Each")
        Choices.Add("The")

        If CInt(what) < 0 Then
            GetListItemText = ""
            Exit Function
        End If

        If CInt(what) > Choices.Count - 1 Then
            RetS = ""
            GoTo exitkk
        End If


        RetS = Choices.Item(CInt(what))


exitkk:
        GetListItemText = RetS

    End Function


    ''' <summary>
    ''' FindSettingsSiteIndex returns a negative index when the username is not among the GarviDex
    ''' sites, and the result is then False.
    ''' </summary>
    Public Function HasSeparatePayroll(SiteUsername As String) As Boolean

        Dim thelocation As Integer = FindSettingsSiteIndex(WelroDex._comodFiles.GarviDex.Sites, SiteUsername)

        If thelocation >= 0 Then

            ' In bureau mode, a site counts as separate exactly when its
            ' SeparatePayrollForMainSite is set.
            If (WelroDex._comodFiles.GarviDex.CentralisedPayrollBureau = True) And (WelroDex._comodFiles.GarviDex.ThisLocationIsPayrollBureau) Then
                HasSeparatePayroll = WelroDex._comodFiles.GarviDex.Sites(thelocation).SeparatePayrollForMainSite <> ""
                Exit Function
            End If

            ' Otherwise, when sub-sites print separately, every site except the one at index 0
            ' counts as separate.
            If WelroDex._comodFiles.GarviDex.PrintSubSitesSeperatelty = True Then
                HasSeparatePayroll = thelocation > 0
            Else
                HasSeparatePayroll = False
            End If

        Else
            HasSeparatePayroll = False
        End If

    End Function

    ''' <summary>
    ''' The result starts as True and is only narrowed by the branches below. Example: a staff
    ''' member with sites {"A","B"} and "B" selected is refused when AllowMonthlySite is set,
    ''' because only Sites(0) is compared, and accepted when it is not set.
    ''' </summary>
    Public Function CanAccessSite(ALLOWEDPayrollcloseperiod As WelroDex.clGarviDexSettings, staffItem As ObsaTo.Core.StaffListItem,
                                  ThisSelectedSite As String,
                                  AllowMonthlySite As Boolean,
                                  ThisSiteIsOnlyMainOrSubSite As Boolean
                                  ) As Boolean

        '20-4-2017 - Added Payroll Bureau / Centralised Payroll exception to super bureau.

        CanAccessSite = True

        ' The bureau case ignores ThisSiteIsOnlyMainOrSubSite and PrintSubSitesSeperatelty.
        If ALLOWEDPayrollcloseperiod.CentralisedPayrollBureau = True AndAlso ALLOWEDPayrollcloseperiod.ThisLocationIsPayrollBureau = True Then

            If AllowMonthlySite = True Then
                CanAccessSite = (staffItem.Sites.Count > 0) AndAlso (staffItem.Sites(0) = ThisSelectedSite)
            Else
                CanAccessSite = (staffItem.Sites.Count > 0) AndAlso staffItem.Sites.Contains(ThisSelectedSite)
            End If

            Exit Function
        End If

        If ALLOWEDPayrollcloseperiod.PrintSubSitesSeperatelty = True Then

            ' A known name or a monthly roster requires the selected site to be the staff member's
            ' first site. Otherwise any listed site is enough.
            If ThisSiteIsOnlyMainOrSubSite = True Then

                If IsKnownName(ThisSelectedSite) Then
                    CanAccessSite = (staffItem.Sites.Count > 0) AndAlso (staffItem.Sites(0) = ThisSelectedSite)
                ElseIf AllowMonthlySite = True Then
                    CanAccessSite = (staffItem.Sites.Count > 0) AndAlso (staffItem.Sites(0) = ThisSelectedSite)
                Else
                    CanAccessSite = (staffItem.Sites.Count > 0) AndAlso staffItem.Sites.Contains(ThisSelectedSite)
                End If

            Else

                ''8-1-2017 - Allow monthly roster site to be selected even with just a single staff member on site.
                If staffItem.Sites.Count = 1 Then
                    CanAccessSite = True
                ElseIf AllowMonthlySite = True Then
                    CanAccessSite = (staffItem.Sites.Count > 0) AndAlso (staffItem.Sites(0) = ThisSelectedSite)
                Else
                    CanAccessSite = (staffItem.Sites.Count > 0) AndAlso staffItem.Sites.Contains(ThisSelectedSite)
                End If

            End If

        Else

            ' Without separate sub-site printing, only monthly rosters restrict access. In every
            ' other case the result stays True.
            If AllowMonthlySite = True Then

                ''8-1-2017 - Allow monthly roster site to be selected even with just a single staff member on site.
                If staffItem.Sites.Count = 1 Then
                    CanAccessSite = True
                Else
                    CanAccessSite = (staffItem.Sites.Count > 0) AndAlso (staffItem.Sites(0) = ThisSelectedSite)
                End If

            End If

        End If

    End Function

End Module
End Namespace
