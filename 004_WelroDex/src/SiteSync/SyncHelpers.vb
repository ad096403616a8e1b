' Loads pay group data for one site, then returns the session to the default site, and offers a
' helper that shows timesheet or clock settings. SyncSites snapshots the shared GarviDex, Groups
' and Batches state in _comodFiles, connects to the requested site, or to its separate-payroll
' main site, and reads its settings. It then calls LoadPayGroups, which replaces Batches and
' Groups. It reads the accrual flags, reconnects, and puts the snapshots back. The flags must be
' read before that restore, because the restore overwrites the loaded data.
Imports System.Windows.Forms
Imports WelroDex
Imports WelroDex.Cloud.Session
Imports App
Imports AppSettings
Imports RosterSettings

Namespace SiteSync
    Friend Module SyncHelpers

        Public PayCategories As New List(Of WelroDex.Xero.modXero.clsPayCat)

        ''' <summary>
        ''' Returns False when the site name is unknown or its pay groups fail to load. Otherwise it
        ''' reports whether accruals can be handled for that site, as decided at the end.
        ''' </summary>
        Public Function SyncSites(ByVal owner As Form, ByVal siteName As String, Optional ByVal checkAccrualImport As Boolean = False) As Boolean
            ' Snapshots are taken before any connection, because ReadGarviDexSettings and
            ' LoadPayGroups replace these objects. Batches is kept by reference, which is enough
            ' because LoadPayGroups assigns a fresh clBatches rather than changing the old one.
            Dim oGarviDexSettingsOld As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
            Dim oGroupsOld As clGroups = _comodMain.Clone(_comodFiles.Groups)
            Dim oNewSite As clAccess.Site = New clAccess.Site()
            Dim oBatchesOld As clBatches = _comodMain.Clone(_comodFiles.Batches)
            Dim bMainSiteImportsBatches As Boolean = False
            Dim bMainSiteMaintainsAccruals As Boolean
            Dim iSiteIndex As Integer
            Dim iMainSiteIndex As Integer
            Dim oGarviDexSite As clGarviDexSettings.clSite

            ' The default site's Access entry is cloned so the session can reconnect to it after
            ' reading the target site.
            For Each oSite As clAccess.Site In _comodFiles.Access.Sites
                If oSite.Name = RosterHelpers.DefaultSiteName Then
                    oNewSite = _comodMain.Clone(oSite)
                    Exit For
                End If
            Next

            iSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(siteName)
            ' An unknown site exits here, before any connection is made, so no state needs
            ' restoring.
            If iSiteIndex = -1 Then
                Return False
            End If

            ' A site that names a separate-payroll main site is redirected to it, but only if that
            ' main site is also listed. For example, site B naming A loads A's data when A exists,
            ' and B's own data otherwise.
            If _comodFiles.GarviDex.Sites(iSiteIndex).SeparatePayrollForMainSite <> "" Then
                iMainSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(iSiteIndex).SeparatePayrollForMainSite)
                If iMainSiteIndex <> -1 Then
                    iSiteIndex = iMainSiteIndex
                End If
            End If

            oGarviDexSite = _comodFiles.GarviDex.Sites(iSiteIndex)
            ' The same localized suffix is appended to the server both for the connection and for
            ' looking up its path.
            StartupHelpers.StartupTasks.ConnectToSite(owner, oGarviDexSite.Server & Localization.StringTable.GetMessageText(210402), _comodFiles.Paths(oGarviDexSite.Server & Localization.StringTable.GetMessageText(210402), oGarviDexSite.SiteName), oGarviDexSite.SiteName, oGarviDexSite.Password, False)

            ' AndAlso means LoadPayGroups runs only when the settings read succeeds.
            Dim bPayGroupsLoaded As Boolean = _comodSerialise.ReadGarviDexSettings(False, owner, _comodFiles.GarviDex, False, modSession.enumStatus.OK, False) AndAlso LoadPayGroups(owner)

            ' These flags are read now because the restore below overwrites GarviDex and Groups
            ' with the snapshots of the previous site.
            Dim bSeparateSitesEachHaveOwnAccrualSection As Boolean = False
            If bPayGroupsLoaded = True Then
                ' The groups in effect at the current time decide whether accruals are used.
                bSeparateSitesEachHaveOwnAccrualSection = _comodFiles.Groups.At(Now()).UsesAccruals()
                bMainSiteMaintainsAccruals = _comodFiles.GarviDex.SiteMaintainsAccruals
                bMainSiteImportsBatches = _comodFiles.GarviDex.AllowCentralAccrualImport
            End If
            oGarviDexSite = Nothing

            ' Reconnects to the default site unless it is the main site. In that case it shows the
            ' no-main-site notice and falls back to MainSiteName. Both branches restore clones of
            ' the snapshots, so the shared state matches what it was before the call.
            If RosterHelpers.DefaultSiteName <> _comodFiles.Access.MainSiteName AndAlso oNewSite IsNot Nothing Then
                StartupHelpers.StartupTasks.ConnectToSite(owner, oNewSite.Server & Localization.StringTable.GetMessageText(210402), _comodFiles.Paths(oNewSite.Server & Localization.StringTable.GetMessageText(210402), oNewSite.Username), oNewSite.Username, oNewSite.InstallCode, False)
                RosterHelpers.DefaultSiteName = oNewSite.Name
                _comodFiles.GarviDex = _comodMain.Clone(oGarviDexSettingsOld)
                _comodFiles.Batches = oBatchesOld
                _comodFiles.Groups = _comodMain.Clone(oGroupsOld)
            Else
                StartupHelpers.StartupTasks.ShowNoMainSite(owner, False, False)
                RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName
                _comodFiles.GarviDex = _comodMain.Clone(oGarviDexSettingsOld)
                _comodFiles.Batches = oBatchesOld
                _comodFiles.Groups = _comodMain.Clone(oGroupsOld)
            End If

            ' This failure is returned only after the restore, so a failed load still leaves the
            ' previous site's data in place.
            If bPayGroupsLoaded = False Then
                Return False
            End If

            ' Without accruals the result is True. With accruals and checkAccrualImport set, the
            ' result is (Not imports) And maintains. For example, maintains True with import False
            ' gives True, and import True gives False. Otherwise the result is the maintains flag.
            If bSeparateSitesEachHaveOwnAccrualSection = True Then
                If checkAccrualImport = True Then
                    Return Not bMainSiteImportsBatches And bMainSiteMaintainsAccruals
                ElseIf bMainSiteMaintainsAccruals = True Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' Always starts with empty Batches. UsePayGroupBatches chooses between per-batch loading
        ''' and a single pay group file.
        ''' </summary>
        Public Function LoadPayGroups(ByVal owner As Form) As Boolean
            Dim sGroupsAdded As List(Of String)
            Dim sPayGroups As List(Of ObsaTo.Core.PayGroups)
            Dim iLastPayGroupSitetoAdd As Integer
            Dim iFileCount As Integer
            Dim iLastGrouptoAdd As Integer
            Dim oGroupToAdd As clGroups
            Dim oAPIPayGroup As ObsaTo.Core.PayGroups
            Dim oCustomisedAward As ObsaTo.Core.CustomisedAwards

            _comodFiles.Batches = New clBatches

            If _comodFiles.GarviDex.UsePayGroupBatches = True Then

                sGroupsAdded = New List(Of String)

                ' Collects each distinct PayGroupBatch name referenced by the sites.
                iLastPayGroupSitetoAdd = _comodFiles.GarviDex.Sites.Count - 1
                For iCurrent As Integer = 0 To iLastPayGroupSitetoAdd
                    If sGroupsAdded.Contains(_comodFiles.GarviDex.Sites(iCurrent).PayGroupBatch) = False Then
                        sGroupsAdded.Add(_comodFiles.GarviDex.Sites(iCurrent).PayGroupBatch)
                    End If
                Next

                sPayGroups = Nothing
                ' ReadBatches fills sPayGroups by reference. If it fails, Batches is left empty
                ' and Groups is left unchanged.
                If PayGroupUtilsv2_0.modAPIPayGroupv2_0.ReadBatches(owner, modSession.Username, sPayGroups, False, False) = False Then
                    Return False
                End If

                ' In batch mode the groups live in Batches, keyed by batch name, so Groups is
                ' reset to empty.
                _comodFiles.Groups = New clGroups

                iFileCount = sPayGroups.Count - 1
                For iCurrentFile As Integer = 0 To iFileCount
                    ' Names found in the returned data are struck off the list. The names left
                    ' over are referenced by sites but have no data. For example, sites using X
                    ' and Y with only X returned leave Y, which gets an empty clGroups below.
                    If sGroupsAdded.Contains(sPayGroups(iCurrentFile).Batch) = True Then
                        sGroupsAdded.Remove(sPayGroups(iCurrentFile).Batch)
                    End If
                    oGroupToAdd = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupsFormat(sPayGroups(iCurrentFile))
                    _comodFiles.Batches.Add(sPayGroups(iCurrentFile).Batch, oGroupToAdd)
                Next

                iLastGrouptoAdd = sGroupsAdded.Count - 1
                For iCurrentGroup As Integer = 0 To iLastGrouptoAdd
                    _comodFiles.Batches.Add(sGroupsAdded(iCurrentGroup), New clGroups)
                Next

                'Load CustomisedAward File
                If CustomisedAwardsUtilsv2_0.modAPICustomisedAwardsv2_0.ReadBatches(owner, modSession.Username, _comodFiles.CustomisedAwardBatches, True, False) = False Then
                    ' A failed award read falls back to an empty collection instead of failing the
                    ' whole load.
                    _comodFiles.CustomisedAwardBatches = New ObsaTo.Core.CustomisedAwardBatches
                End If

            Else

                'Load PayGroup File
                oAPIPayGroup = Nothing
                If PayGroupUtilsv2_0.modAPIPayGroupv2_0.Read(owner, modSession.Username, oAPIPayGroup, False, False) = False Then
                    Return False
                End If

                ' In single-file mode the one pay group becomes Groups directly.
                _comodFiles.Groups = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupsFormat(oAPIPayGroup)

                'Load CustomisedAward File
                oCustomisedAward = Nothing
                If CustomisedAwardsUtilsv2_0.modAPICustomisedAwardsv2_0.Read(owner, modSession.Username, oCustomisedAward, True, False) = False Then
                    _comodFiles.CustomisedAwardBatches = New ObsaTo.Core.CustomisedAwardBatches
                Else
                    ' A successful read puts the award into the existing CustomisedAwardBatches
                    ' collection rather than a new one.
                    _comodFiles.CustomisedAwardBatches.Items("") = oCustomisedAward
                End If

            End If

            Return True

        End Function

        ''' <summary>
        ''' The dialog gets the first site's name, or an empty name when there are no sites. While
        ''' capture is in progress, the timesheet settings form is shown and Cancel returns False.
        ''' </summary>
        Public Function ShowTimesheetSettings(ByVal owner As Form) As Boolean
            Dim sSite As String = ""
            Dim oFormSettingsTimesheets As frmNewLookSettingsTimesheets
            Dim oClockSettings As ClockSettingsForm

            If _comodFiles.GarviDex.Sites.Count > 0 Then
                sSite = _comodFiles.GarviDex.Sites(0).SiteName
            End If

            If ControlHelpers.CaptureInProgress = True Then
                oFormSettingsTimesheets = New frmNewLookSettingsTimesheets()
                If oFormSettingsTimesheets.ShowDialog(owner) = DialogResult.Cancel Then
                    Return False
                Else
                    Return True
                End If
            End If

            oClockSettings = New ClockSettingsForm(sSite)
            oClockSettings.ShowDialog(owner)
            ' After the clock settings dialog closes, the result is True only when the form
            ' reports it is not loaded.
            If oClockSettings.IsLoaded = False Then
                Return True
            Else
                Return False
            End If

        End Function

    End Module
End Namespace
