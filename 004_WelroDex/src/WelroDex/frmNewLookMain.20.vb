' Routes a clicked menu item, matched on its Text, to the settings, import or onboarding dialog it
' stands for, opening each modally over the main form. Many branches share one sequence: re-read
' the global settings, clone GarviDex and GlobalSettings into ls and gs, and ask the parallel
' payroll chooser which payroll to use when parallel payrolls run. When the parallel payroll is
' picked, they rewrite the copies before handing them to the dialog. Branches tied to a site build
' frmSelectSite.clSite lists that carry each site's index in GarviDex.Sites, and skip the picker
' when only one site qualifies. Cancelling any chooser or picker leaves the method without opening
' the target form.
Imports WelroDex.clsControlStatePersist
Imports System.Data.SqlClient
Imports WelroDex.modEnums
Imports WelroDex.Cloud.Session
Imports WelroDex.frmPickWithScroll

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Text must equal a Case label exactly, and a Text that matches no label does nothing. Some
    ''' branches read item.Tag through CBool as a switch between two import paths.
    ''' </summary>
    Private Sub ProcessMenuItem(ByVal item As MenuItem)
        Select Case item.Text
            Case "MenuSettingsPayLevels"
                ' Without the SEE_FINANCIALS permission only a message is shown and no pay level
                ' form is built.
                If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                    ' Stays empty when pay group batches are off, so the pay levels form is then
                    ' built with an empty batch name.
                    Dim payGroupBatch As String = ""

                    If GarviDex.UsePayGroupBatches = True Then
                        Dim batchNames As List(Of String) = GarviDex.GetPayGroupBatchNames()
                        Dim items As New List(Of frmPickWithScroll.clsItem)
                        For n As Integer = 0 To batchNames.Count - 1
                            ' The batch name is passed as both constructor arguments of each
                            ' picker item.
                            items.Add(New frmPickWithScroll.clsItem(batchNames(n), batchNames(n)))
                        Next

                        Dim pick As New frmPickWithScroll("Select the pay group batch", items, True)
                        pick.ShowDialog(Me)
                        ' Cancelling the batch picker ends the method before the debug window or
                        ' the pay levels form appears.
                        If pick.retCancelled = True Then Exit Sub

                        payGroupBatch = pick.retChoice
                    End If

                    ' The API debug window only opens while a debugger is attached, and it opens
                    ' before the pay levels dialog.
                    If Debugger.IsAttached Then
                        _comodMain.BridaToAPIv2_0.ShowDebugWindow()
                    End If

                    Dim f As New frmNewLookSettingsPayLevels(payGroupBatch)
                    f.ShowDialog(Me)
                Else
                    Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You do not have permission to view pay levels.", MsgBoxStyle.OkOnly, Nothing)
                End If

            Case "SelectSiteOnboardingRoleForm"
                Dim _sides As New List(Of frmSelectSite.clSite)
                For n As Integer = 0 To GarviDex.Sites.Count - 1
                    ' Only sites with no SeparatePayrollForMainSite are offered. Each clSite keeps
                    ' n, so the chosen index points into GarviDex.Sites.
                    If GarviDex.Sites(n).SeparatePayrollForMainSite = "" Then
                        _sides.Add(New frmSelectSite.clSite(GarviDex.Sites(n).FullSiteName, n, GarviDex.Sites(n).SiteName))
                    End If
                Next

                ' A count of zero also takes the Else branch, so the site picker opens with an
                ' empty list.
                If _sides.Count = 1 Then
                    ' Index is the n stored when the clSite was built, so this is the lone
                    ' qualifying site in GarviDex.Sites.
                    Dim f1 As New frmNewLookStoreRoles(GarviDex.Sites(_sides(0).Index))
                    f1.ShowDialog(Me)
                Else
                    Dim f As New frmNewLookSelectSite(_sides)
                    f.ShowDialog(Me)
                    If f.retCancelled = True Then Exit Sub

                    Dim f2 As New frmNewLookStoreRoles(GarviDex.Sites(f.retIndex))
                    f2.ShowDialog(Me)
                End If

            Case "MenuSettingsDBMap"
                Dim isParallel As Boolean = False
                Dim ls As clGarviDexSettings = Clone(Of clGarviDexSettings)(GarviDex)
                ' ReadGlobalSettings runs before GlobalSettings is cloned, so gs starts from
                ' whatever that call left in GlobalSettings.
                ReadGlobalSettings(Me, False, True, True, True)
                Dim gs As clGlobalSettings = Clone(Of clGlobalSettings)(GlobalSettings)

                If GarviDex.RunningParallelPayrolls = True Then
                    Dim chooser As New frmNewLookParallelPayrollChooser
                    ' The chooser's DialogResult picks the payroll: Cancel leaves, No means the
                    ' parallel payroll, and any other result keeps the main payroll.
                    Dim var_formType As DialogResult = chooser.ShowDialog(Me)

                    If var_formType = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    If var_formType = Windows.Forms.DialogResult.No Then
                        isParallel = True
                    End If
                End If

                If isParallel = True Then
                    ' Only the copies ls and gs are switched to the parallel payroll, so GarviDex's
                    ' own PayrollFormat is left as it was.
                    ls.PayrollFormat = ls.ParallelPayrollFormat
                    ' gs is rebuilt from GlobalSettings rather than from the clone, so the clone
                    ' made above is dropped on this path.
                    gs = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(GlobalSettings)
                End If

                ' Tests GarviDex.PayrollFormat, the main payroll's format, even when the parallel
                ' payroll was chosen.
                If GarviDex.PayrollFormat = enmPayrollFormat.NONE Then
                    ' Indexing with (0) needs at least one pay group batch name and at least one
                    ' site. The form gets the first of each.
                    Dim f As New frmNewLookSettingsDBMap(GarviDex.GetPayGroupBatchNames()(0), GarviDex.Sites(0).SiteName, isParallel, ls.PayrollFormat, gs)
                    f.ShowDialog(Me)
                Else
                    ' The accrual mapping form gets Nothing as its first argument and the chosen
                    ' payroll's format and settings.
                    Dim f As New Global.PayrollMapping.AccrualMappingForm(Nothing, isParallel, ls.PayrollFormat, gs)
                    f.ShowDialog(Me)
                End If

            Case "MenuEmployeesImportAccruals"
                ' The site list is built on each call that gets past the Tag check, so its indexes
                ' refer to GarviDex.Sites as it is when the picker opens.
                Dim _cachedSites As List(Of frmSelectSite.clSite) = Nothing

                Dim isParallel As Boolean = False
                Dim ls As clGarviDexSettings = Clone(Of clGarviDexSettings)(GarviDex)
                ' The same reload, clone and chooser sequence as the DB map branch runs before the
                ' Tag decides which import form opens.
                ReadGlobalSettings(Me, False, True, True, True)
                Dim gs As clGlobalSettings = Clone(Of clGlobalSettings)(GlobalSettings)

                If GarviDex.RunningParallelPayrolls = True Then
                    Dim chooser As New frmNewLookParallelPayrollChooser
                    Dim var_formType As DialogResult = chooser.ShowDialog(Me)

                    If var_formType = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    If var_formType = Windows.Forms.DialogResult.No Then
                        isParallel = True
                    End If
                End If

                If isParallel = True Then
                    ls.PayrollFormat = ls.ParallelPayrollFormat
                    gs = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(GlobalSettings)
                End If

                ' A True Tag opens the accrual import straight away with no site picker, passing
                ' this form as the last argument.
                If CBool(item.Tag) = True Then
                    Dim fAccr As New frmNewLookImportAccruals(isParallel, True, ls, gs, Me)
                    ' A form that is already disposed once constructed is never shown.
                    If fAccr.IsDisposed Then Exit Sub
                    fAccr.Enabled = True
                    fAccr.ShowDialog(Me)
                    Exit Sub
                End If

                Dim _site As String = ""

                If _cachedSites Is Nothing Then
                    _cachedSites = New List(Of frmSelectSite.clSite)
                    For n As Integer = 0 To GarviDex.Sites.Count - 1
                        Dim hasLayout As Boolean = False

                        ' With no custom accrual import layouts, every site counts as having one.
                        ' Otherwise a site qualifies only when some layout's PayGroupBatch equals
                        ' the batch worked out below.
                        If GlobalSettings.ListOF_CustomAccrualImportLayout.Count > 0 Then
                            For l As Integer = 0 To GlobalSettings.ListOF_CustomAccrualImportLayout.Count - 1
                                Dim batch As String = GarviDex.Sites(n).PayGroupBatch
                                ' A site that names a main site in SeparatePayrollForMainSite is
                                ' matched on the main site's batch. For example, if site B names A
                                ' and A's batch is "Weekly", B matches a layout for "Weekly"
                                ' whatever B's own batch is. When FindSiteIndex returns -1, the
                                ' site's own batch is used.
                                Dim mainIndex As Integer = FindSiteIndex(GarviDex.Sites, GarviDex.Sites(n).SeparatePayrollForMainSite)
                                If mainIndex <> -1 Then
                                    batch = GarviDex.Sites(mainIndex).PayGroupBatch
                                End If

                                If GlobalSettings.ListOF_CustomAccrualImportLayout(l).PayGroupBatch = batch Then
                                    hasLayout = True
                                    Exit For
                                End If
                            Next
                        Else
                            hasLayout = True
                        End If

                        If hasLayout = True Then
                            ' OrElse short-circuits, so SyncSites is only called when the format
                            ' is neither TABS nor NONE. In that case the site is listed only if
                            ' SyncSites returns False.
                            If GarviDex.PayrollFormat = enmPayrollFormat.TABS OrElse GarviDex.PayrollFormat = enmPayrollFormat.NONE OrElse Global.SiteSync.SyncHelpers.SyncSites(Me, GarviDex.Sites(n).SiteName, True) = False Then
                                _cachedSites.Add(New frmSelectSite.clSite(GarviDex.Sites(n).FullSiteName, n, GarviDex.Sites(n).SiteName))
                            End If
                        End If
                    Next
                End If

                ' Only this early exit calls ForceReEnableControls. The cancel exits after the
                ' picker do not.
                If _cachedSites.Count <= 0 Then
                    Global.WelroDex.MessageBox.modMessageBox.Show(Me, "There are no sites available to import accruals for.")
                    _comodLockForm.ForceReEnableControls(Nothing)
                    Exit Sub
                End If

                Dim f As New frmSelectSite(_cachedSites)
                f.ShowDialog(Me)
                If f.retCancelled = True Then Exit Sub

                ' retIndex indexes GarviDex.Sites, not the picker list, because each clSite was
                ' built with n.
                _site = GarviDex.Sites(f.retIndex).SiteName

                ' The accrual form gets both the index into GarviDex.Sites and that site's
                ' SiteName, plus the payroll choice and the copied settings.
                Dim accr As New frmNewLookImportAccruals(f.retIndex, _site, isParallel, ls, gs)
                If accr.IsDisposed Then Exit Sub
                accr.ShowDialog(Me)

            Case "MenuSettingsPublicHolidays"
                ' When SeparatePubHolsByArea is False, a single holiday form opens with an empty
                ' area argument; otherwise the per-area form opens. Both are disposed after
                ' closing, which the other branches do not do.
                If GarviDex.SeparatePubHolsByArea = False Then
                    Dim f As New frmNewLookSettingsPublicHolidays("")
                    f.ShowDialog(Me)
                    f.Dispose()
                Else
                    Dim f As New frmNewLookPubHolsArea
                    f.ShowDialog(Me)
                    f.Dispose()
                End If

            Case "MenuSettingsStoreMapping"
                Dim isParallel As Boolean = False
                Dim ls As clGarviDexSettings = Clone(Of clGarviDexSettings)(GarviDex)
                ' The last ReadGlobalSettings argument is False here, whereas the DB map and
                ' accrual branches pass True.
                ReadGlobalSettings(Me, False, True, True, False)
                Dim gs As clGlobalSettings = Clone(Of clGlobalSettings)(GlobalSettings)

                If GarviDex.RunningParallelPayrolls = True Then
                    Dim chooser As New frmNewLookParallelPayrollChooser
                    Dim var_formType As DialogResult = chooser.ShowDialog(Me)

                    If var_formType = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    If var_formType = Windows.Forms.DialogResult.No Then
                        isParallel = True
                    End If
                End If

                If isParallel = True Then
                    ls.PayrollFormat = ls.ParallelPayrollFormat
                    gs = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(GlobalSettings)
                End If

                ' The store map form gets the chosen payroll's format from ls rather than
                ' GarviDex.PayrollFormat.
                Dim f As New frmNewLookStoreMap(isParallel, ls.PayrollFormat, gs)
                f.ShowDialog(Me)

            Case "MenuSettingsPayroll"
                ' Payroll settings open directly, with no chooser and no cloned settings.
                Dim f1 As New frmNewLookSettingsPayroll
                f1.ShowDialog(Me)

            Case "MenuSettingsPayrollConnection"
                Dim isParallel As Boolean = False
                Dim ls As clGarviDexSettings = Clone(Of clGarviDexSettings)(GarviDex)
                ReadGlobalSettings(Me, False, True, True, False)
                Dim gs As clGlobalSettings = Clone(Of clGlobalSettings)(GlobalSettings)

                If GarviDex.RunningParallelPayrolls = True Then
                    Dim chooser As New frmNewLookParallelPayrollChooser
                    Dim var_formType As DialogResult = chooser.ShowDialog(Me)

                    If var_formType = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    If var_formType = Windows.Forms.DialogResult.No Then
                        isParallel = True
                    End If
                End If

                If isParallel = True Then
                    ls.PayrollFormat = ls.ParallelPayrollFormat
                    gs = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(GlobalSettings)
                End If

                ' Uses the same chooser outcome as the other branches: isParallel, the format in
                ' ls and gs all describe the payroll that was picked.
                Dim f As New frmNewLookSettingsPayrollConnection(isParallel, ls.PayrollFormat, gs)
                f.ShowDialog(Me)

            Case "MenuSettingsQualifications"
                Dim f As New frmNewLookSettingsQualifications_API
                f.ShowDialog(Me)

            Case "MenuSettingsStoreMappingMulti"
                Dim _sides As New List(Of frmSelectSite.clSite)
                For n As Integer = 0 To GarviDex.Sites.Count - 1
                    If GarviDex.Sites(n).SeparatePayrollForMainSite = "" Then
                        _sides.Add(New frmSelectSite.clSite(GarviDex.Sites(n).FullSiteName, n, GarviDex.Sites(n).SiteName))
                    End If
                Next

                If _sides.Count = 1 Then
                    ' A single qualifying site opens the department setup form for it directly;
                    ' otherwise the site picker chooses one first.
                    Dim f1 As New Global.DepartmentSetup.DepartmentSetupForm(GarviDex.Sites(_sides(0).Index))
                    f1.ShowDialog(Me)
                Else
                    Dim f As New frmNewLookSelectSite(_sides)
                    f.ShowDialog(Me)
                    If f.retCancelled = True Then Exit Sub

                    Dim f2 As New Global.DepartmentSetup.DepartmentSetupForm(GarviDex.Sites(f.retIndex))
                    f2.ShowDialog(Me)
                End If

            Case "MenuEmployeesImportNEW", "MenuEmployeesImportMERIDIAN", "MenuEmployeesImportNEW_FLARE", "HubEmployeesImportNEW", "HubEmployeesImportNEW_FLARE"
                ' A Tag of Nothing converts to False, which sends the item down the older staff
                ' import path below.
                Dim useNewImport As Boolean = CBool(item.Tag)
                Dim isParallel As Boolean = False
                Dim ls As clGarviDexSettings = Clone(Of clGarviDexSettings)(GarviDex)
                ReadGlobalSettings(Me, False, True, True, False)
                Dim gs As clGlobalSettings = Clone(Of clGlobalSettings)(GlobalSettings)

                If GarviDex.RunningParallelPayrolls = True Then
                    Dim chooser As New frmNewLookParallelPayrollChooser
                    Dim var_formType As DialogResult = chooser.ShowDialog(Me)

                    If var_formType = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    If var_formType = Windows.Forms.DialogResult.No Then
                        isParallel = True
                    End If
                End If

                If isParallel = True Then
                    ls.PayrollFormat = ls.ParallelPayrollFormat
                    gs = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(GlobalSettings)
                End If

                If useNewImport = False Then
                    ' The older staff import gets only gs.MYOB from the global settings and is
                    ' shown without an owner window.
                    Dim fStaff As New frmNewLookImportStaff_API(isParallel, ls, gs.MYOB)
                    If fStaff.IsDisposed Then Exit Sub
                    fStaff.ShowDialog()
                    Exit Sub
                End If

                ' Keyed by pay group batch name, or by "" when batches are off. It is only filled
                ' for ASCENDER payrolls or when the Flare HR bulk import is enabled.
                Dim _groups As New SortedList(Of String, clGroups)

                If GarviDex.PayrollFormat = enmPayrollFormat.ASCENDER OrElse GarviDex.Custom.EnableFlareHRBulkStaffImport = True Then
                    If GarviDex.UsePayGroupBatches = True Then
                        For n As Integer = 0 To GarviDex.GetPayGroupBatchNames().Count - 1
                            ' Each batch is read and then Groups is added under that batch's name.
                            ' A batch name that appears twice would make SortedList.Add throw on
                            ' the second Add.
                            CentralisedReadPayGroups(GarviDex.GetPayGroupBatchNames()(n))
                            _groups.Add(GarviDex.GetPayGroupBatchNames()(n), Groups)
                        Next
                    Else
                        CentralisedReadPayGroups("")
                        _groups.Add("", Groups)
                    End If
                End If

                ' For the user "supportuser" this branch is taken only when the item text contains
                ' "_ASCENDER". Otherwise an ASCENDER payroll falls through to the Flare check or
                ' the Meridian import.
                If GarviDex.PayrollFormat = enmPayrollFormat.ASCENDER AndAlso (modSession.Username <> "supportuser" OrElse item.Text.Contains("_ASCENDER")) Then
                    Dim f As New frmNewLookBulkImport_API(_groups, isParallel, ls.PayrollFormat)
                    If f.IsDisposed Then Exit Sub
                    f.ShowDialog()
                ElseIf GarviDex.Custom.EnableFlareHRBulkStaffImport = True Then
                    ' Builds the same bulk import form with the same arguments as the ASCENDER
                    ' branch.
                    Dim f As New frmNewLookBulkImport_API(_groups, isParallel, ls.PayrollFormat)
                    If f.IsDisposed Then Exit Sub
                    f.ShowDialog()
                Else
                    ' The Meridian staff import gets the full ls and gs copies, unlike the bulk
                    ' import, which gets only the groups, isParallel and the format.
                    Dim f As New frmImportMeridianStaff_API(isParallel, ls, gs)
                    If f.IsDisposed Then Exit Sub
                    f.ShowDialog()
                End If

            Case "MenuEmployeesImportMeridian"
                Dim isParallel As Boolean = False
                Dim ls As clGarviDexSettings = Clone(Of clGarviDexSettings)(GarviDex)
                ReadGlobalSettings(Me, False, True, True, False)
                Dim gs As clGlobalSettings = Clone(Of clGlobalSettings)(GlobalSettings)

                If GarviDex.RunningParallelPayrolls = True Then
                    Dim chooser As New frmNewLookParallelPayrollChooser
                    Dim var_formType As DialogResult = chooser.ShowDialog(Me)

                    If var_formType = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    If var_formType = Windows.Forms.DialogResult.No Then
                        isParallel = True
                    End If
                End If

                If isParallel = True Then
                    ls.PayrollFormat = ls.ParallelPayrollFormat
                    gs = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(GlobalSettings)
                End If

                ' The Attache form is chosen from the format of the payroll that was picked.
                If ls.PayrollFormat = enmPayrollFormat.ATTACHE_SINGLE_FILE Then
                    ' The Attache form gets only the payroll choice and the settings, not the
                    ' format.
                    Dim f As New frmAttache(isParallel, gs)
                    f.ShowDialog(Me)
                Else
                    Dim f As New frmNewLookMeridian(isParallel, ls.PayrollFormat, gs)
                    f.ShowDialog(Me)
                End If

            Case "HubEmployeesProvision"
                ' When not licensed, no onboarding form opens. RemoveMenuItemByKey gets the roster
                ' tag's menu items and the licensing text instead.
                If NotLicensedForOnboarding() Then
                    RemoveMenuItemByKey(GetMenuItems(GetRosterTag(Me)), "Not currently licensed for this feature, please contact us to upgrade your licensing to enable this feature." & vbCrLf & vbCrLf & "Alternatively you can add individual employees from the grid.")
                Else
                    Dim f As New frmNewLookProvisionOnboarding
                    f.ShowDialog(Me)
                End If

            Case "HubLinkToExisting"
                If NotLicensedForOnboarding() Then
                    RemoveMenuItemByKey(GetMenuItems(GetRosterTag(Me)), "Not currently licensed for this feature, please contact us to upgrade your licensing to enable this feature." & vbCrLf & vbCrLf & "Alternatively you can add individual employees from the grid.")
                Else
                    ' Opens under the same licence check as provisioning.
                    Dim f As New frmNewLookOnboardingLinkToExisting
                    f.ShowDialog(Me)
                End If

            Case "MenuSettingsUsersAndSites"
                ' Users and sites are handled entirely by LoadUsersAndSites on _comodMain, with
                ' this form as the argument.
                _comodMain.LoadUsersAndSites(Me)

            Case "MenuSettingsReloadSites"
                ' Reloads sites and payroll settings in place, without opening a dialog.
                LoadSitesAndPayrollSettings()

            Case "MenuSettingsSalonConfig"
                ' The salon config form opens only when CheckLicence returns True. It is built
                ' with False and shown without an owner window.
                If CheckLicence() Then
                    Dim f As New frmLorvoNoConfig(False)
                    f.ShowDialog()
                End If
        End Select

    End Sub

End Class


End Namespace
