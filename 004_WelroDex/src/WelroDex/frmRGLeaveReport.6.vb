' Builds, for each selected site, the site's group data and a list of leave names taken from the
' pay group in effect now, keyed by site in GroupsBySite and LeaveNamesBySite. Both maps are
' cleared first. The loop then loads each site's files, fills the maps and unlocks the form. The
' groups and GarviDex settings copied beforehand are restored at the end.
Namespace WelroDex
Partial Public Class frmRGLeaveReport
    Inherits frmRGBaseReport

    Public Sub LoadLeaveRolesForSites1()

        Dim oSite As String
        Dim oSiteGroup As clGroups
        Dim oSiteGarviDex As clGarviDexSettings
        Dim oSiteAccess As clAccess
        Dim xSiteCount As Integer
        Dim xSiteInd As Integer
        Dim oSiteFile As clsSiteFiles
        Dim oSiteAwards As clGroups
        Dim oPayGroup As clGroups.clPayGroup
        Dim xColumn As clGroups.clColumn
        Dim oPayRole As clGroups.clRole
        Dim oList As List(Of String)
        Dim oUsername As String

        ClearGroupList(GroupsBySite)

        ClearStringListMap(LeaveNamesBySite)

        oSite = ""

        oUsername = Cloud.Session.modSession.Username

        ' Copies of the active site's groups and GarviDex settings are taken before any site loads,
        ' so they can be written back once the loop ends.
        oSiteGroup = _comodMain.Clone(Of clGroups)(_comodFiles.Groups)
        oSiteGarviDex = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        oSiteAccess = _comodMain.Clone(_comodFiles.Access)

        ' The selection call gives the site count, so with three sites the loop covers indexes 0
        ' to 2. With no sites the bound is -1 and the loop body never runs.
        xSiteCount = _siteListSelection(False) - 1

        For xSiteInd = 0 To xSiteCount

            oSite = CStr(_siteListSelection.SelectedSitesList(True).Keys(xSiteInd))

            ' Site files are fetched before the site name is validated, using the copied settings
            ' and access.
            oSiteFile = CompilerShims.RosterHelpers.GetSiteFiles(Me, oSite, oSiteGarviDex, oSiteAccess)

            If ValidateStringInput(oSite) Then

                oSiteAwards = CType(GetSiteGroups(oSiteFile, Me), clGroups)

                ' A site already in a map keeps its first entry, so later duplicates are not
                ' added.
                If GroupsBySite.ContainsKey(oSite) = False Then

                    GroupsBySite.Add(oSite, oSiteAwards)

                End If

                If LeaveNamesBySite.ContainsKey(oSite) = False Then

                    ' Leave names come only from the pay group in effect at the current time.
                    oPayGroup = CType(GetGroupAtPeriod(oSiteAwards, GetCurrentTime()), clGroups.clPayGroup)

                    oList = New List(Of String)

                    For Each oPayRole In oPayGroup.Roles

                        If oPayRole.IsLeave = True Then

                            oList.Add(oPayRole.Name)

                        End If

                    Next

                    ' A column flagged as leave is added only when no role or earlier column has
                    ' the same name. If role "Annual" and column "Annual" are both leave, the list
                    ' holds "Annual" once.
                    For Each xColumn In oPayGroup.Columns

                        If xColumn.IsLeave = True Then

                            If oList.Contains(xColumn.Name) = False Then

                                oList.Add(xColumn.Name)

                            End If

                        End If

                    Next

                    LeaveNamesBySite.Add(oSite, oList)

                End If

            End If

            ' The form is unlocked for the current user after every site, whether or not its name
            ' validated.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, oUsername, True, False)

        Next

        _comodFiles.Groups = oSiteGroup
        _comodFiles.GarviDex = oSiteGarviDex

    End Sub

End Class
End Namespace
