' Checks whether sandbox provisioning is still pending, and runs the accruals import from the main
' form. ImportAccruals works on cloned site settings (LSS) and cloned global settings (GS),
' swapping both to their parallel-payroll variants when the user picks a parallel run. It then
' takes one of three routes: a bulk TABS import, an import for one chosen site, or a direct import
' into site 0. Each route passes LSS and GS to the import form it opens.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

#Region "Regions"
#Region "Non-GUI Functions"
    ''' <summary>
    ''' Returns True only when the status call succeeds and AllDone is still False after it, meaning
    ''' provisioning has not finished. The ErrID and ErrMsg values are not read after the call.
    ''' </summary>
    Private Function CheckFlareSandboxProvisioning() As Boolean
        Dim AllDone As Boolean
        Dim ErrID As String
        Dim ErrMsg As String

        ' A non-empty API key plus a completed webhook settles the answer, so the status call is
        ' skipped.
        If GarviDex.Flare.APIKey <> "" Then
            If GarviDex.Flare.WebHookComplete Then
                Return False
            End If
        End If

        AllDone = False
        ErrID = ""
        ErrMsg = ""
        If BridaToAPIv2_0.CheckFlareProvisioningStatus(UseFlareSandbox, Username, AllDone, ErrID, ErrMsg) Then
            If Not AllDone Then
                Return True
            End If
        End If

        Return False
    End Function
#End Region 'Non-GUI Functions

#Region "Import"
    ''' <summary>
    ''' Shows the settings-dependent dialogs in order and hands control to one accruals import form.
    ''' Cancelling the parallel chooser, leaving the import selector, or cancelling site selection
    ''' stops the import.
    ''' </summary>
    Private Sub ImportAccruals()
        Dim RowIndex As Integer
        Dim SiteName As String
        Dim IsParallelPayroll As Boolean
        Dim LSS As clGarviDexSettings
        Dim GS As clGlobalSettings
        Dim ParallelResult As System.Windows.Forms.DialogResult
        Dim q As frmNewLookImportAccruals
        Dim LocalOnly As Boolean
        Dim ImportForm As frmImportAccruals
        Dim SelectSiteForm As frmSelectSite
        Dim SiteImportForm As frmImportAccruals
        Dim fImportSelect As frmImportSelect
        Dim SiteIndex As Integer
        Dim LayoutIndex As Integer
        Dim Found As Boolean
        Dim PayGroupBatch As String
        Dim MainSiteIndex As Integer

        RowIndex = -1
        SiteName = ""
        ' The site list is built afresh on each site-selection import, so sites added or layouts
        ' changed since the last call are picked up.
        Dim _cachedSitesList As List(Of frmSelectSite.clSite) = Nothing
        ' Stays False unless the parallel chooser returns No.
        IsParallelPayroll = False

        'LSS will hold all of the site settings needed for the import
        LSS = Clone(Of clGarviDexSettings)(GarviDex)
        'Read in the global settings
        Call Global.WelroDex.ReadGlobalSettings(Me, False, True, True, False)
        'and GS will hold the Global Settings
        GS = Clone(Of clGlobalSettings)(GlobalSettings)

        ' In the chooser, Cancel aborts, No selects the parallel payroll and any other result
        ' keeps the regular one.
        If GarviDex.RunningParallelPayrolls Then
            Dim ParallelChooser As New frmNewLookParallelPayrollChooser
            ParallelResult = ParallelChooser.ShowDialog(Me)
            If ParallelResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            If ParallelResult = System.Windows.Forms.DialogResult.No Then IsParallelPayroll = True
        End If

        ' GS is rebuilt from the live GlobalSettings here, so the clone made above is replaced.
        If IsParallelPayroll Then
            LSS.PayrollFormat = LSS.ParallelPayrollFormat
            GS = CType(ToParallelSettings(GlobalSettings), clGlobalSettings)
        End If

        ' Bureaus and locations with more than two sites choose a site. Others go straight to site
        ' 0.
        If GarviDex.ThisLocationIsPayrollBureau OrElse GarviDex.Sites.Count > 2 Then
            LocalOnly = True

            ' Only TABS offers a choice between a bulk import and a single-site import. Other
            ' formats keep LocalOnly True.
            If GarviDex.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                fImportSelect = New frmImportSelect(frmImportSelect.eImportType.Accruals, IsParallelPayroll, LSS, GS)
                fImportSelect.ShowDialog()

                If fImportSelect.ReturnResult = frmImportSelect.eReturnResult.Exited Then Exit Sub
                LocalOnly = fImportSelect.ReturnResult = frmImportSelect.eReturnResult.Single_Import
            End If

            ' The cursor is reset before the IsDisposed check, so it is restored even when the
            ' form is not shown.
            If Not LocalOnly AndAlso GarviDex.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                Me.Cursor = Cursors.WaitCursor
                ImportForm = New frmImportAccruals(IsParallelPayroll, True, LSS, GS, Me)
                Me.Cursor = Cursors.Default

                ' A form that is already disposed after construction is not shown.
                If ImportForm.IsDisposed Then Exit Sub
                ImportForm.Enabled = True
                ImportForm.ShowDialog(Me)
            ElseIf LocalOnly Then
                ' Builds the selectable sites. Each clSite keeps its index into GarviDex.Sites.
                If _cachedSitesList Is Nothing Then
                    _cachedSitesList = New List(Of frmSelectSite.clSite)

                    For SiteIndex = 0 To GarviDex.Sites.Count - 1
                        Found = False

                        ' With no custom layouts, every site passes this filter. Otherwise the
                        ' site's pay group batch must match one of the layouts.
                        If GlobalSettings.ListOF_CustomAccrualImportLayout.Count > 0 Then
                            For LayoutIndex = 0 To GlobalSettings.ListOF_CustomAccrualImportLayout.Count - 1
                                PayGroupBatch = GarviDex.Sites(SiteIndex).PayGroupBatch
                                ' A site paid under a main site uses the main site's batch. For
                                ' example, if site 3 names site 0, site 0's PayGroupBatch is
                                ' compared. When the lookup gives -1, the site keeps its own
                                ' batch.
                                MainSiteIndex = FindSiteIndex(GarviDex.Sites, GarviDex.Sites(SiteIndex).SeparatePayrollForMainSite)
                                If MainSiteIndex <> -1 Then PayGroupBatch = GarviDex.Sites(MainSiteIndex).PayGroupBatch

                                If GlobalSettings.ListOF_CustomAccrualImportLayout(LayoutIndex).PayGroupBatch = PayGroupBatch Then
                                    Found = True
                                    Exit For
                                End If
                            Next
                        Else
                            Found = True
                        End If

                        If Found Then
                            ' For non-TABS formats, a site is listed only when SyncSites returns
                            ' False for it.
                            If GarviDex.PayrollFormat = modEnums.enmPayrollFormat.TABS OrElse Not SiteSync.SyncHelpers.SyncSites(Me, GarviDex.Sites(SiteIndex).SiteName, True) Then
                                _cachedSitesList.Add(New frmSelectSite.clSite(GarviDex.Sites(SiteIndex).FullSiteName, SiteIndex, GarviDex.Sites(SiteIndex).SiteName))
                            End If
                        End If
                    Next
                End If

                ' If no site passes the filters, a message is shown and no import form opens.
                If _cachedSitesList.Count > 0 Then
                    SelectSiteForm = New frmSelectSite(_cachedSitesList)
                    SelectSiteForm.ShowDialog(Me)

                    If SelectSiteForm.retCancelled Then
                        ForceReEnableControls(Nothing)
                        Exit Sub
                    End If

                    ' retIndex indexes GarviDex.Sites, because each clSite was built with its
                    ' SiteIndex.
                    RowIndex = SelectSiteForm.retIndex
                    ' The name is read from Sites, not from the dialog.
                    SiteName = GarviDex.Sites(RowIndex).SiteName
                    ForceReEnableControls(Nothing)

                    SiteImportForm = New frmImportAccruals(IsParallelPayroll, LSS, GS, RowIndex, SiteName)
                    If SiteImportForm.IsDisposed Then Exit Sub
                    SiteImportForm.ShowDialog(Me)
                Else
                    ShowMessage(Me, StringTable.StringTable.GetMessageText(883810), GetResourceByIndex(143256))
                    ForceReEnableControls(Nothing)
                End If
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(884002), MsgBoxStyle.OkOnly, Nothing)
            End If
        Else
            ' This path always imports into the first site, so Sites(0) must exist. For example, a
            ' non-bureau location with two sites imports into site 0.
            RowIndex = 0
            SiteName = GarviDex.Sites(0).SiteName
            ForceReEnableControls(Nothing)

            q = New frmNewLookImportAccruals(RowIndex, SiteName, IsParallelPayroll, LSS, GS)
            If q.IsDisposed Then Exit Sub
            q.ShowDialog(Me)
        End If

    End Sub
#End Region 'Import
#End Region 'Regions

End Class
End Namespace
