' Fills two per-site maps, pay code groups and settings, for each selected site whose account
' loads. The shared groups, settings and access objects are cloned before the loop and put back
' afterwards, so the per-site loading does not leave its changes in those shared slots.
Imports CompilerShims

Namespace WelroDex
Partial Public Class frmRGAccruals
Inherits frmRGBaseReport

    Public Sub LoadPayGroupsForSites()

        GroupList.Clear()

        SoftSettings.Clear()

        ' Kept so the same user is passed to UnlockForm after every site.
        Dim initialUser As String = Cloud.Session.modSession.Username

        Dim savedGroups As clGroups = _comodMain.Clone(Of clGroups)(_comodFiles.Groups)
        Dim savedGarviDex As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        Dim savedAccess As clAccess = _comodMain.Clone(_comodFiles.Access)

        Dim relatedSelectedStaff = _staffSelection.SelectedStaff

        ' With zero selected sites this is -1, so the loop body never runs.
        Dim highIndex As Integer = _siteListSelection(False) - 1
        Dim lowIndex As Integer = 0
        For s As Integer = lowIndex To highIndex
            ShowProgress(s, highIndex + 1, "Loading Paycodes Groups For Each Site . . .")

            Dim qSiteNumber As String = _siteListSelection.SelectedSitesList(False).Keys(s)

            Dim siteFile As clsSiteFiles = RosterHelpers.GetSiteFiles(Me, qSiteNumber, Nothing, Nothing)

            If RosterHelpers.TryLoadAccount(qSiteNumber) Then
                ' An empty staff selection lets every site through; otherwise only sites keyed in
                ' the selection qualify.
                If relatedSelectedStaff.Count = 0 OrElse relatedSelectedStaff.ContainsKey(qSiteNumber) Then

                    Dim cachedGroups As clGroups = siteFile.Site_Groups_V1(Me)
                    Dim cachedSettings As ObsaTo.Core.GarviDexSettings = siteFile.Site_GarviDex()

                    GroupList.Add(qSiteNumber, cachedGroups)
                    SoftSettings.Add(qSiteNumber, cachedSettings)

                End If
            End If

            ' Runs for every site, including those whose account failed to load.
            RosterHelpers.UnlockForm(Nothing, initialUser, True, False)
        Next s

        _comodFiles.Groups = savedGroups
        _comodFiles.GarviDex = savedGarviDex
        _comodFiles.Access = savedAccess

    End Sub

End Class
End Namespace
