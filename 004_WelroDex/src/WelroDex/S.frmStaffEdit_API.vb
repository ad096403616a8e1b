' Fills the staff edit form's rate grid and reacts to a change of store. A store resolves to a pay
' group batch: its own batch, or the batch of its main site when it names a separate main site for
' payroll. LoadRateGrid uses that batch to find the chosen pay level, then sets each rate cell's
' value and lock state from that level's hourly rates. PopulateStoreSelections, run on a store
' change, may ask for confirmation when the new store's payroll settings differ from the previous
' one, then reloads the pay groups and dependent lists while keeping the ticked stores.
' mSelectedMainSiteCode carries the previously chosen store between calls.
Option Explicit On
Imports System.Data.SqlClient
Imports WelroDex.clStaff
Imports WelroDex.clRolD
Imports System.ServiceModel
Imports ObsaTo
Imports ObsaTo.Proxies
Imports ObsaTo.Entities
Imports ObsaTo.WCFs
Imports ObsaTo.Core


Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Column 1 of grdRates holds the rates. Row 0 is looked up with an empty key, and each later
    ''' row is looked up by the Tag of its column 0 cell.
    ''' </summary>
    Private Sub LoadRateGrid()
        Dim mstrBatch As String = ""
        Dim mintPayLevel As Integer
        Dim xRow As Integer
        Dim mlngHr As Single
        Dim mintAgeToCalc As Integer
        Dim mintSite As Integer
        Dim mintMainSite As Integer
        Dim mdteTemp As Date
        Dim mdblUse As Single
        Dim mblnIsHourlyRate As Boolean
        Dim mblnIsAgeHourlyRate As Boolean


        ' -1 means no pay level was found. The batch stays blank when the store is unknown or its
        ' main site can't be found.
        mintPayLevel = -1
        mstrBatch = ""

        If cboStore.Text <> "" Then
            mintSite = FindSiteIndexByFullName(_comodFiles.GarviDex.Sites, cboStore.Text)
            If mintSite <> -1 Then
                ' An empty SeparatePayrollForMainSite means the store uses its own batch;
                ' otherwise the batch of the named main site is used.
                If _comodFiles.GarviDex.Sites(mintSite).SeparatePayrollForMainSite = "" Then
                    mstrBatch = _comodFiles.GarviDex.Sites(mintSite).PayGroupBatch
                Else
                    mintMainSite = FindSiteIndex(_comodFiles.GarviDex.Sites, _comodFiles.GarviDex.Sites(mintSite).SeparatePayrollForMainSite)
                    If mintMainSite <> -1 Then
                        mstrBatch = _comodFiles.GarviDex.Sites(mintMainSite).PayGroupBatch
                    End If
                End If
            End If
        End If

        ' Extract the correct pay level indexes
        If cboPayLevel.SelectedIndex > 0 Then
            ' Index 0 of the pay level combo is never looked up, so selecting it leaves
            ' mintPayLevel at -1.
            mintPayLevel = FindPayLevelIndex(_comodFiles.PayLevels, cboPayLevel.Text, cboPayGroup.Text, mstrBatch)
        End If

        ' With no pay level, every rate cell is unlocked for manual entry and no values are
        ' written.
        If mintPayLevel = -1 Then
            grdRates(1, 0).ReadOnly = False
            For xRow = 1 To grdRates.usrRows.Count - 1
                grdRates(1, xRow).ReadOnly = False
            Next
            Exit Sub
        End If

        ' A level without a pay group never computes rows 1 and up below, so those rows are
        ' unlocked here and only row 0 gets a rate.
        If _comodFiles.PayLevels(mintPayLevel).PayGroup = "" Then
            For xRow = 1 To grdRates.usrRows.Count - 1
                grdRates(1, xRow).ReadOnly = False
            Next
        End If

        If _comodFiles.PayLevels(mintPayLevel).IsAgeBased Then
            mintAgeToCalc = -1

            Try
                ' The conversion runs first so an unusable DOB throws before the age call. The
                ' empty catch then leaves the age at -1.
                mdteTemp = CDate(dteDOB.Value)

                mintAgeToCalc = CalculateEntryAge(New clStaff.Entry With {.DOB = CDate(dteDOB.Value)}, Date.Now)
            Catch ex As Exception
            End Try

            ' With no age, the grid is left as it is, apart from any unlocking done above.
            If mintAgeToCalc > -1 Then
                mblnIsAgeHourlyRate = False
                With _comodFiles.PayLevels(mintPayLevel)
                    ' The flag is False before the call and is read afterwards. If it is still
                    ' False, the returned rate is written and the cell is locked; if it is True,
                    ' the cell's value is left alone and the cell stays editable.
                    mlngHr = .GetHourlyRate(mintAgeToCalc, "", False, mblnIsAgeHourlyRate, "")
                End With
                If Not mblnIsAgeHourlyRate Then grdRates(1, 0).Value = mlngHr
                grdRates(1, 0).ReadOnly = Not mblnIsAgeHourlyRate

                If _comodFiles.PayLevels(mintPayLevel).PayGroup <> "" Then
                    For xRow = 1 To grdRates.usrRows.Count - 1
                        With _comodFiles.PayLevels(mintPayLevel)
                            ' Every row uses the same age and differs only by the key taken from
                            ' its column 0 Tag.
                            mlngHr = .GetHourlyRate(mintAgeToCalc, CStr(grdRates(0, xRow).Tag), False, mblnIsAgeHourlyRate, "")
                        End With
                        If Not mblnIsAgeHourlyRate Then grdRates(1, xRow).Value = mlngHr
                        grdRates(1, xRow).ReadOnly = Not mblnIsAgeHourlyRate
                    Next
                End If
            End If
        Else
            ' Simply set the read only property on each row
            ' of the table depending on the state of the flag
            mblnIsHourlyRate = False
            With _comodFiles.PayLevels(mintPayLevel)
                ' Levels that are not age based pass 0 as the age. For example, a level with an
                ' empty PayGroup reaches here with rows 1 and up already unlocked, so only row 0
                ' gets a value and a lock state.
                mdblUse = .GetHourlyRate(0, "", False, mblnIsHourlyRate, "")
            End With
            If Not mblnIsHourlyRate Then grdRates(1, 0).Value = mdblUse
            grdRates(1, 0).ReadOnly = Not mblnIsHourlyRate

            If _comodFiles.PayLevels(mintPayLevel).PayGroup <> "" Then
                For xRow = 1 To grdRates.usrRows.Count - 1
                    With _comodFiles.PayLevels(mintPayLevel)
                        mdblUse = .GetHourlyRate(0, CStr(grdRates(0, xRow).Tag), False, mblnIsHourlyRate, "")
                    End With
                    If Not mblnIsHourlyRate Then grdRates(1, xRow).Value = mdblUse
                    grdRates(1, xRow).ReadOnly = Not mblnIsHourlyRate
                Next
            End If
        End If

    End Sub


    ''' <summary>
    ''' Ignores sender and e and reruns LoadRateGrid, so it can be attached to any refresh event.
    ''' </summary>
    Private Sub HandleRefreshRequest(sender As Object, e As System.EventArgs)
        LoadRateGrid()
    End Sub


    Private Sub PopulateStoreSelections(sender As Object)
        Dim lstCheckedSites As List(Of String)
        Dim mstrBatch As String
        Dim mstrPayGroup As String
        Dim mstrPrevMainSite As String
        Dim mintSite As Integer
        Dim mintPrevSite As Integer
        Dim mintSiteMain As Integer
        Dim mintPrevSiteMain As Integer
        Dim mintBatchSite As Integer
        Dim mblnSettingsDiffer As Boolean
        Dim xRow As Integer
        Dim mintGroup As Integer

        lstCheckedSites = New List(Of String)

        ' Remember the stores that are currently ticked
        For xRow = 0 To lvwOtherStores.CheckedItems.Count - 1
            ' Ticks are captured by Tag before the lists are reloaded so they can be restored at
            ' the end.
            lstCheckedSites.Add(CStr(lvwOtherStores.CheckedItems(xRow).Tag))
        Next

        ' The staff member's first site joins the saved set, so it ends up ticked whenever it
        ' appears in lvwOtherStores.
        If mStaffMemberToChange.Sites.Count > 0 Then
            If Not lstCheckedSites.Contains(CStr(mStaffMemberToChange.Sites(0))) Then
                lstCheckedSites.Add(CStr(mStaffMemberToChange.Sites(0)))
            End If
        End If

        mintSite = FindSiteIndex(_comodFiles.GarviDex.Sites, DirectCast(GetSortedComboSelectedKey(cboStore), SiteDetail).SiteName)

        ' The comparison only runs in payroll mode once an earlier store has been recorded. A
        ' first selection just records itself below.
        If IsPayrollMode() AndAlso mSelectedMainSiteCode <> "" Then
            mstrPrevMainSite = mSelectedMainSiteCode
            If mintSite <> -1 Then
                mintPrevSite = FindSiteIndex(_comodFiles.GarviDex.Sites, mstrPrevMainSite)
                mblnSettingsDiffer = False

                ' The check is skipped when either store names the other as its
                ' SeparatePayrollForMainSite.
                If (_comodFiles.GarviDex.Sites(mintSite).SeparatePayrollForMainSite = "" OrElse _
                    _comodFiles.GarviDex.Sites(mintSite).SeparatePayrollForMainSite <> mstrPrevMainSite) AndAlso _
                   (_comodFiles.GarviDex.Sites(mintPrevSite).SeparatePayrollForMainSite = "" OrElse _
                    _comodFiles.GarviDex.Sites(mintPrevSite).SeparatePayrollForMainSite <> _comodFiles.GarviDex.Sites(mintSite).SiteName) Then

                    ' Each store is resolved to its main site, or to itself when it names none. If
                    ' either one fails to resolve, mblnSettingsDiffer stays False.
                    mintSiteMain = mintSite
                    If _comodFiles.GarviDex.Sites(mintSite).SeparatePayrollForMainSite <> "" Then
                        mintSiteMain = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(mintSite).SeparatePayrollForMainSite)
                    End If

                    mintPrevSiteMain = mintPrevSite
                    If _comodFiles.GarviDex.Sites(mintPrevSite).SeparatePayrollForMainSite <> "" Then
                        mintPrevSiteMain = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(mintPrevSite).SeparatePayrollForMainSite)
                    End If

                    If mintSiteMain <> -1 AndAlso mintPrevSiteMain <> -1 Then
                        ' A difference in batch, overridden starting weekday or weekly processing
                        ' counts as differing settings.
                        mblnSettingsDiffer = _comodFiles.GarviDex.Sites(mintSiteMain).PayGroupBatch <> _comodFiles.GarviDex.Sites(mintPrevSiteMain).PayGroupBatch
                        mblnSettingsDiffer = mblnSettingsDiffer OrElse _comodFiles.GarviDex.Sites(mintSiteMain).OverrideStartingWeekDayIndexPlusOne <> _comodFiles.GarviDex.Sites(mintPrevSiteMain).OverrideStartingWeekDayIndexPlusOne
                        mblnSettingsDiffer = mblnSettingsDiffer OrElse _comodFiles.GarviDex.Sites(mintSiteMain).ProcessWeekly <> _comodFiles.GarviDex.Sites(mintPrevSiteMain).ProcessWeekly
                    End If
                End If

                If mblnSettingsDiffer Then
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, _comodFiles.GarviDex.Sites(mintSite).FullSiteName & "" & _comodFiles.GarviDex.Sites(mintPrevSite).FullSiteName & "" & _comodFiles.GarviDex.Sites(mintSite).FullSiteName & "", MsgBoxStyle.YesNo, Nothing) = DialogResult.No Then
                        ' On No, the combo returns to the previous store and the recorded code is
                        ' read back from it. The exit then skips every reload.
                        cboStore.SelectByDisplayString(_comodFiles.GarviDex.Sites(mintPrevSite).FullSiteName, False, True)
                        mSelectedMainSiteCode = DirectCast(GetSortedComboSelectedKey(cboStore), SiteDetail).SiteName
                        Exit Sub
                    End If
                End If
            End If
        End If

        mSelectedMainSiteCode = DirectCast(GetSortedComboSelectedKey(cboStore), SiteDetail).SiteName

        mstrBatch = ""
        If mintSite <> -1 Then
            If _comodFiles.GarviDex.Sites(mintSite).SeparatePayrollForMainSite = "" Then
                mstrBatch = _comodFiles.GarviDex.Sites(mintSite).PayGroupBatch
            Else
                ' This is the same batch rule as LoadRateGrid, but here the main site is found
                ' with IndexOf on its code.
                mintBatchSite = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(mintSite).SeparatePayrollForMainSite)
                If mintBatchSite <> -1 Then
                    mstrBatch = _comodFiles.GarviDex.Sites(mintBatchSite).PayGroupBatch
                End If
            End If
        End If

        ' The current pay group text is saved before the combo is cleared so it can be put back
        ' once the list is rebuilt.
        mstrPayGroup = cboPayGroup.Text
        cboPayGroup.Items.Clear()

        ' A batch is passed on only when batches are in use and the store resolved to a non-empty
        ' batch; otherwise an empty batch is read.
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso mintSite <> -1 AndAlso mstrBatch <> "" Then
            InvokeCentralisedReadPayGroups(mstrBatch)
        Else
            InvokeCentralisedReadPayGroups("")
        End If

        ' The group in effect at the current time is cloned into mpayUse, and its group names
        ' become the combo items.
        mpayUse = _comodMain.Clone(Of clGroups.clPayGroup)(DirectCast(GetGroupAtDate(_comodFiles.Groups, Now), clGroups.clPayGroup))

        For mintGroup = 0 To mpayUse.Groups.Count - 1
            cboPayGroup.Items.Add(mpayUse.Groups(mintGroup).Name)
        Next

        Try
            ' Any error from restoring the previous text is ignored.
            cboPayGroup.Text = mstrPayGroup
        Catch ex As Exception
        End Try

        ' The site, department and accrual lists are reloaded before the saved ticks are put back.
        CollectSitesForPayroll()
        LoadDepartments()
        LoadAccruals(True)

        ' Restore the ticks on the other stores
        For xRow = 0 To lvwOtherStores.Items.Count - 1
            If lstCheckedSites.Contains(CStr(lvwOtherStores.Items(xRow).Tag)) Then
                lvwOtherStores.Items(xRow).Checked = True
            End If
        Next

    End Sub

    ' Helpers for LoadRateGrid and the store selection, standing for the project's own calls.

    ' The store combo shows full site names, so the index is looked up by full name.
    Private Shared Function FindSiteIndexByFullName(ByVal sites As Object, ByVal fullSiteName As String) As Integer
        ' Callers treat a returned -1 as no matching site.
        Return DirectCast(sites, clGarviDexSettings.clSites).IndexOfFullSiteName(fullSiteName)
    End Function

    Private Shared Function CalculateEntryAge(ByVal entry As clStaff.Entry, ByVal atDate As Date) As Integer
        Return entry.GetAge(atDate)
    End Function

    Private Shared Sub InvokeCentralisedReadPayGroups(ByVal payGroupBatch As String)
        _comodSerialise.CentralisedReadPayGroups(payGroupBatch)
    End Sub
End Class
End Namespace
