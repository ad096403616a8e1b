' Fills the other-stores list view with the sites that share a payroll run with the site chosen in
' the store combo. A site is listed only if its name differs from the chosen site and it matches
' on pay group batch (when batches are in use), weekly processing, alternate-fortnight processing
' and override start weekday. It must also pass the separate-payroll grouping check. Both helper
' functions read the shared site list in _comodFiles.GarviDex.Sites.
Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Private Sub CollectSitesForPayroll()

        Dim lSiteIndex As Integer
        Dim NewSite As clGarviDexSettings.clSite

        ' Clearing first means the list stays empty when no store is selected or the selected site
        ' name is not found.
        ClearListViewItems(GetListViewItems(GetOtherStoresListView(Me)))

        If DirectCast(GetSortedComboSelectedKey(GetCboStore(Me)), SiteDetail) Is Nothing Then
            Exit Sub
        End If

        lSiteIndex = FindSiteIndex(_comodFiles.GarviDex.Sites, DirectCast(GetSortedComboSelectedKey(GetCboStore(Me)), SiteDetail).SiteName)

        If lSiteIndex = -1 Then
            Exit Sub
        End If

        For i = 0 To _comodFiles.GarviDex.Sites.Count - 1
            ' NewSite is the selected site, and every criterion below compares candidate site i
            ' against it.
            NewSite = _comodFiles.GarviDex.Sites(lSiteIndex)
            If CompareStrings(_comodFiles.GarviDex.Sites(i).SiteName, NewSite.SiteName, False) <> 0 Then
                ' When batches are turned off, the batch test is skipped and every site passes it.
                If Not _comodFiles.GarviDex.UsePayGroupBatches OrElse IsSamePayGroupBatch(_comodFiles.GarviDex.Sites(lSiteIndex), i) Then
                    If _comodFiles.GarviDex.Sites(i).ProcessWeekly = NewSite.ProcessWeekly Then
                        If _comodFiles.GarviDex.Sites(i).ProcessOnAlternateFortnights = NewSite.ProcessOnAlternateFortnights Then
                            If _comodFiles.GarviDex.Sites(i).OverrideStartingWeekDayIndexPlusOne = NewSite.OverrideStartingWeekDayIndexPlusOne Then
                                If AreSitesInSamePayrollGroup(_comodFiles.GarviDex.Sites(lSiteIndex), _comodFiles.GarviDex.Sites(i)) Then
                                    ' Each item shows the full site name and carries the short
                                    ' site name in its tag.
                                    SetListViewItemTag(AddListViewItem(GetListViewItems(GetOtherStoresListView(Me)), _comodFiles.GarviDex.Sites(i).FullSiteName), _comodFiles.GarviDex.Sites(i).SiteName)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            NewSite = Nothing
        Next

    End Sub

    Private Function AreSitesInSamePayrollGroup(Site As clGarviDexSettings.clSite, CompareSite As clGarviDexSettings.clSite) As Boolean

        ' Two sites with no separate-payroll main site belong to the same group.
        If Site.SeparatePayrollForMainSite = "" AndAlso CompareSite.SeparatePayrollForMainSite = "" Then
            Return True
        End If

        If Site.SeparatePayrollForMainSite = CompareSite.SeparatePayrollForMainSite Then
            Return False
        End If

        ' A site is never grouped with a site whose main site it is, checked in both directions
        ' here and below.
        If Site.SiteName = CompareSite.SeparatePayrollForMainSite Then
            Return False
        End If

        If CompareStrings(Site.SeparatePayrollForMainSite, CompareSite.SiteName, False) = 0 Then
            Return False
        End If

        ' For example, a site whose main site is A and a site with no main site that is not named
        ' A are grouped.
        Return True

    End Function

    Private Function IsSamePayGroupBatch(Site As clGarviDexSettings.clSite, n As Integer) As Boolean

        Dim PayGroupBatch As String
        Dim CompPayGroupBatch As String

        Dim i As Integer
        Dim CompareSite As Integer

        ' A site with a separate-payroll main site takes that main site's batch if the main site
        ' is found. Otherwise it keeps its own batch.
        PayGroupBatch = Site.PayGroupBatch
        CompPayGroupBatch = _comodFiles.GarviDex.Sites(n).PayGroupBatch

        ' With batches off, each site's own batch is compared without substitution.
        If Not _comodFiles.GarviDex.UsePayGroupBatches Then
            Return PayGroupBatch = CompPayGroupBatch
        End If

        If Site.SeparatePayrollForMainSite <> "" Then
            i = FindSiteIndex(_comodFiles.GarviDex.Sites, Site.SeparatePayrollForMainSite)
            If i <> -1 Then
                PayGroupBatch = _comodFiles.GarviDex.Sites(i).PayGroupBatch
            End If
        End If

        If CompareStrings(_comodFiles.GarviDex.Sites(n).SeparatePayrollForMainSite, "", False) <> 0 Then
            CompareSite = FindSiteIndex(_comodFiles.GarviDex.Sites, _comodFiles.GarviDex.Sites(n).SeparatePayrollForMainSite)
            If CompareSite <> -1 Then
                CompPayGroupBatch = _comodFiles.GarviDex.Sites(CompareSite).PayGroupBatch
            End If
        End If

        Return PayGroupBatch = CompPayGroupBatch

    End Function

    Private Sub HandleFormLoad(sender As Object, e As EventArgs)

        LoadDepartments()

    End Sub

    Protected Overridable Sub SetEntitlementVisibility(Visible As Boolean)

        lvwEntitlements.Visible = Visible

    End Sub

End Class
End Namespace
