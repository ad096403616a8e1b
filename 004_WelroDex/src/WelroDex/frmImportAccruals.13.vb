' Imports an accruals file and turns its per-site results into grid rows. A file is chosen, then
' read by clImportAccruals while its progress events drive the bar. BarText returns the read
' error, and an empty one means success. Each site read is mapped through the store mapping to a
' configured site, filtered by msSiteName, and added to the grid, either from that site's
' multi-site import data or from the single-site staff and balances.
Imports WelroDex.Cloud.Session
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits Form

    Private Sub ProcessAccrualImport()
        Dim pbDate As String, Pay As clImportAccruals, BarText As String
        Dim Interval As Integer, lngX As Integer, lngSite As Integer, SiteName As String
        Dim lngUpper As Integer, lngMap As Integer, VarSite As String, MappedSite As String

        pbDate = SelectImportFile()
        ' With no file chosen, nothing is read and the progress bar is left untouched.
        If pbDate = "" Then Exit Sub
        SetProgressRange(100)

        Pay = New clImportAccruals
        ' The handler is attached only for the read and removed right after, so the bar can be
        ' reused for the site loop.
        AddHandler Pay.UpdateProgress, AddressOf SetProgressValue
        BarText = ""
        SiteInfos = Pay.ReadMicropay(MultiSiteImport, pbDate, _accrualDate, BarText)
        RemoveHandler Pay.UpdateProgress, AddressOf SetProgressValue
        ResetProgress()

        If BarText = "" Then
            ClearRowAddInfo(GetUsrRows(UctGridConvertedData))
            UctGridConvertedData.Enabled = False
            ' The range becomes the site count, and each pass sets lngX + 1, so three sites end at
            ' 3 of 3.
            SetProgressRange(SiteInfos.Count)
            Interval = SiteInfos.Count - 1
            For lngX = 0 To Interval
                MappedSite = ""
                lngUpper = _globalSettings.StoreMapping.Count - 1
                ' The first mapping whose MeridianLocation matches wins. With no match, MappedSite
                ' stays empty.
                For lngMap = 0 To lngUpper
                    If _globalSettings.StoreMapping.Item(lngMap).MeridianLocation = SiteInfos(lngX).Site Then
                        MappedSite = _globalSettings.StoreMapping.Item(lngMap).SiteName
                        Exit For
                    End If
                Next

                lngSite = GetSiteIndex(_garviDexSettings.Sites, MappedSite)
                If lngSite = -1 Then
                    If MultiSiteImport Then
                        lngSite = _garviDexSettings.Sites.IndexOf(MappedSite)
                    Else
                        lngSite = miSiteIndex
                    End If
                End If

                SiteName = ""
                If lngSite <> -1 Then SiteName = _garviDexSettings.Sites(lngSite).SiteName

                If (msSiteName = "" AndAlso lngSite <> -1) OrElse (SiteName <> "" AndAlso msSiteName = SiteName) Then
                    mpayUse = GetGroupAtDate(_comodFiles.Groups, Now)
                    ' A blank site name falls back to the session user name as the key.
                    VarSite = If(_garviDexSettings.Sites(lngSite).SiteName <> "", _garviDexSettings.Sites(lngSite).SiteName, modSession.Username)
                    If MultiSiteImport Then 'ALL SITES ON IMPORT ROSTER LIST ARE PROCESSED
                        _comodSerialise.CentralisedReadPayGroups(_garviDexSettings.Sites(lngSite).PayGroupBatch)
                        ' A site with no entry here adds no rows, and neither does one whose
                        ' balance setup returns False.
                        If _multiSiteImports.ContainsKey(VarSite) Then
                            Dim newStaff As New clStaff
                            If _multiSiteImports(VarSite).SetAccrualBalancesGarvidexAndStaff(VarSite) Then
                                AddAccrualRows(_multiSiteImports(VarSite).StaffList, _multiSiteImports(VarSite).APIBalances, lngX, SiteName, lngSite)
                            End If
                        End If
                    Else 'SINGLE SITE ONLY
                        AddAccrualRows(_staffList, _siteAccrualBalances, lngX, VarSite, lngSite)
                    End If
                End If
                SetProgressValue(lngX + 1)
            Next

            RunStartupTask()
            ResetGrid()
            ResetProgress()
        Else
            MessageBox.Show(Me, BarText, "")
        End If

    End Sub
End Class
End Namespace
