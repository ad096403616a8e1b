' Prepares the staff edit form when it loads. A snapshot of the staff record is taken into mOrig
' and PendingStaffItem is cloned from it. Every control is then configured from global settings
' and filled from mOrig. Settings such as the payroll and parallel payroll formats, centralised
' payroll bureau mode, department options, onboarding and accruals decide which tabs, grid columns
' and controls exist, show or can be edited. Order matters: rate grid columns 2 and 3 are added
' before the grid is populated, and plain field values are written before the central-override
' block reloads and locks them. Tabs removed early may be added back later, and the load ends by
' loading accruals, re-enabling controls, skinning the form and centring it.
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.LocationOptionsUtilsv2_0
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as the form's load handler and does not read sender or e. In designer mode it returns
    ''' at once. Otherwise it runs straight through with no other early exit, so each block works on
    ''' the control state left by the blocks above it.
    ''' </summary>
    Private Sub LoadStaffEditForm(sender As Object, e As System.EventArgs)

        Dim oPayrollFormat As PayrollExporter.IAppInfo
        Dim oParallelPayrollFormat As PayrollExporter.IAppInfo
        Dim oParallelDB As PayrollExporter.IAppInfo
        Dim bHasManualAllowances As Boolean
        Dim dtQualifications As DataTable
        Dim sButtonTitle As String
        Dim sParallelButtonTitle As String
        Dim sParallelDBButtonTitle As String
        Dim bShowPayCol As Boolean
        Dim bFreeTextPayCol As Boolean
        Dim sColTitle As String
        Dim bShowParallelCol As Boolean
        Dim bFreeTextParallelCol As Boolean
        Dim sParallelColTitle As String
        Dim iSite As Integer
        Dim iMainSite As Integer
        Dim oSite As clGarviDexSettings.clSite
        Dim iOtherStore As Integer
        Dim sOtherSite As String
        Dim iSiteIndex As Integer
        Dim sSeparateSite As String
        Dim iItem As Integer
        Dim iCol As Integer
        Dim iRow As Integer
        Dim iDeptItem As Integer
        Dim iDept As Integer
        Dim iDepartment As Integer
        Dim iGroup As Integer
        Dim sGender As String
        Dim oContact As Contact
        Dim bAllowBook As Boolean
        Dim iRole As Integer
        Dim iTemplate As Integer
        Dim iRateRow As Integer
        Dim lstLocations As List(Of LocationOptions)
        Dim iLoc As Integer
        Dim lstLocNames As APIUnorderedUniqueList(Of String)
        Dim oLocItem As ListViewItem
        Dim dictQuals As APIDictionaryList(Of String, Qualification)
        Dim lstAddedQuals As List(Of String)
        Dim iKey As Integer
        Dim sKey As String
        Dim iQual As Integer
        ' Attained and expiry are held as Object so they can carry either the stored value or
        ' DBNull.Value for an empty table cell. The site-level pair below works the same way.
        Dim oAttained As Object
        Dim oExpiry As Object
        Dim dictSiteQuals As APIDictionaryList(Of String, Qualification)
        Dim iSiteQual As Integer
        Dim iSiteKey As Integer
        Dim sSiteQualKey As String
        Dim iSiteQualIdx As Integer
        Dim oSiteAttained As Object
        Dim oSiteExpiry As Object
        Dim oFocusStyle As Object
        Dim iGridRow As Integer

        ' In the designer the load stops here and nothing below runs.
        If Me.DesignMode Then
            Exit Sub
        End If

        ' Only an edit takes a snapshot of mStaffMemberToChange here; for a new staff member,
        ' mOrig is used as it already stands. FASTER chooses between APIClone and a JSON round
        ' trip, which serialises with an empty string array and then deserialises into a
        ' StaffListItem. Staff values read later in this load come from mOrig.
        If mbForEdit Then
            If FASTER Then
                mOrig = APIClone(Of StaffListItem)(mStaffMemberToChange)
            Else
                mOrig = JSONDeserialise(Of StaffListItem)(CStr(SerialiseToJson(mStaffMemberToChange, New String() {})))
            End If
        End If

        ' PendingStaffItem is cloned from mOrig after the snapshot above, so it starts from the
        ' values the controls are filled from below. This load does not write to PendingStaffItem
        ' again.
        PendingStaffItem = _comodMain.Clone(Of StaffListItem)(mOrig)

        ' The accruals tab is taken out of the main tab control whenever it is present. The
        ' TabPagesContain check limits the removal to the case where the page is actually in the
        ' collection.
        If frmNewLookStaffEdit_API.TabPagesContain(DirectCast(GetMainTabControl(Me), TabControl).TabPages, GetAccrualsTab(Me)) Then
            DirectCast(GetTabPages(GetMainTabControl(Me)), TabControl.TabPageCollection).Remove(DirectCast(GetAccrualsTab(Me), TabPage))
        End If

        ' With parallel payrolls, the staff info panel is moved to sit 2 pixels below the parallel
        ' payroll code box. Without them, that box and its label are hidden and the panel keeps
        ' its designed position.
        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            SetControlTop(GetPnlStaffInfo(Me), DirectCast(GetParallelPayrollCodeBox(Me), Control).Bottom + 2)
        Else
            SetControlVisible(lblParallelPayrollCode, False)
            SetControlVisible(GetParallelPayrollCodeBox(Me), False)
        End If

        ' OpenPayrollFormat may return Nothing, and then the refresh button is simply hidden.
        ' Otherwise TimesheetColumnTitle is called with False, False and sButtonTitle, and its
        ' return value is dropped. The caption becomes resource text 419716 followed by whatever
        ' sButtonTitle holds afterwards. The button shows only when CanRefreshTimesheetColumnCodes
        ' accepts the format.
        oPayrollFormat = DirectCast(OpenPayrollFormat(Me, _comodFiles.GarviDex.PayrollFormat), PayrollExporter.IAppInfo)
        If oPayrollFormat IsNot Nothing Then
            sButtonTitle = ""
            oPayrollFormat.TimesheetColumnTitle(False, False, sButtonTitle)
            DirectCast(GetRefreshButton(Me), ButtonBase).Text = CStr(ResolveControlIndex(419716)) & sButtonTitle
            SetControlVisible(btnDBRefresh, CanRefreshTimesheetColumnCodes(oPayrollFormat))
        Else
            btnDBRefresh.Visible = False
        End If

        ' The parallel refresh button follows the same rule using the parallel format. When
        ' parallel payrolls are off, this block is skipped and the button keeps its designed
        ' state.
        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            oParallelPayrollFormat = DirectCast(OpenPayrollFormat(Me, _comodFiles.GarviDex.ParallelPayrollFormat), PayrollExporter.IAppInfo)
            If oParallelPayrollFormat Is Nothing Then
                btnDBParallelRefresh.Visible = False
            Else
                sParallelButtonTitle = ""
                oParallelPayrollFormat.TimesheetColumnTitle(False, False, sParallelButtonTitle)
                DirectCast(GetParallelRefreshButton(Me), ButtonBase).Text = CStr(ConcatStrings(ResolveControlIndex(419716), sParallelButtonTitle))
                SetControlVisible(GetParallelRefreshButton(Me), CanRefreshTimesheetColumnCodes(oParallelPayrollFormat))
            End If
        End If

        ' Each branch of this Select adds exactly one column to the rates grid, so the main
        ' payroll column is always column 2 and the parallel column added below is always column
        ' 3. Format 0 still gets a blank, hidden column to hold that position. The hide calls on
        ' columns 2 and 3 and the read-only loop near the end depend on those fixed indices.
        Select Case _comodFiles.GarviDex.PayrollFormat
            Case 0
                SetButtonText(GetHideOnTimesheetCheck(Me), ResolveControlIndex(419820))
                DirectCast(GetUsrColumns(GetRatesGrid(Me)), uctGrid.columnAddInfo).Add(110, "", uctGrid.enumType.TEXT, False, Nothing, Nothing)
                DirectCast(GetUsrColumn(grdRates, 2), uctGrid.columnInfo).Visible = False
            Case modEnums.enmPayrollFormat.PAYPAC
                SetButtonText(GetHideOnTimesheetCheck(Me), ResolveControlIndex(419752))
                DirectCast(GetUsrColumns(GetRatesGrid(Me)), uctGrid.columnAddInfo).Add(110, StringResources2.StringTable.GetMessageText(330756), uctGrid.enumType.TEXT, False, Nothing, Nothing)
            Case modEnums.enmPayrollFormat.ATTACHE, modEnums.enmPayrollFormat.ATTACHE_BI
                SetButtonText(GetHideOnTimesheetCheck(Me), StringResources2.StringTable.GetMessageText(419890))
                DirectCast(GetUsrColumns(GetRatesGrid(Me)), uctGrid.columnAddInfo).Add(110, CStr(ResolveControlIndex(136974)), uctGrid.enumType.TEXT, False, Nothing, Nothing)
            Case Else
                ' Formats outside the named cases are asked for their column settings. bShowPayCol
                ' and bFreeTextPayCol are reset to False and passed to TimesheetColumnTitle, which
                ' returns the title and may change the flags. Not shown gives a hidden text
                ' column. Shown but not free text gives an editable combo filled from
                ' GetPayCategoryNames. Shown and free text gives a plain text column. Without an
                ' opened format, a blank hidden column is added instead.
                If oPayrollFormat IsNot Nothing Then
                    SetButtonText(GetHideOnTimesheetCheck(Me), ConcatStrings(ResolveControlIndex(419960), PayrollExporter.GetAppTitle(oPayrollFormat)))
                    bShowPayCol = False
                    bFreeTextPayCol = False
                    sColTitle = oPayrollFormat.TimesheetColumnTitle(bShowPayCol, bFreeTextPayCol, "")
                    If Not bShowPayCol Then
                        grdRates.usrColumns.Add(110, sColTitle, uctGrid.enumType.TEXT, False, Nothing, Nothing)
                        SetColumnInfoVisible(GetUsrColumn(grdRates, 2), False)
                    ElseIf Not bFreeTextPayCol Then
                        DirectCast(GetUsrColumns(GetRatesGrid(Me)), uctGrid.columnAddInfo).Add(110, sColTitle, uctGrid.enumType.EDITABLE_COMBO, False, Nothing, Nothing)
                        DirectCast(GetColumnComboList(GetUsrColumn(GetRatesGrid(Me), 2)), uctGrid.clsComboList).Populate(GetPayCategoryNames())
                    Else
                        ' A free-text title equal to message text 134854 is swapped for resource
                        ' 420020 before the column is added. Any other title is used unchanged.
                        If CompareStrings(sColTitle, StringResources2.StringTable.GetMessageText(134854), False) = 0 Then
                            sColTitle = CStr(ResolveControlIndex(420020))
                        End If
                        grdRates.usrColumns.Add(110, sColTitle, uctGrid.enumType.TEXT, False, Nothing, Nothing)
                    End If
                Else
                    DirectCast(GetUsrColumns(GetRatesGrid(Me)), uctGrid.columnAddInfo).Add(110, "", uctGrid.enumType.TEXT, False, Nothing, Nothing)
                    SetColumnInfoVisible(GetUsrColumn(grdRates, 2), False)
                End If
        End Select

        ' The parallel column repeats the main column's rules at index 3. For formats outside the
        ' named cases, the parallel format is opened again as oParallelDB. Every branch again adds
        ' exactly one column.
        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            Select Case _comodFiles.GarviDex.ParallelPayrollFormat
                Case 0
                    grdRates.usrColumns.Add(110, "", uctGrid.enumType.TEXT, False, Nothing, Nothing)
                    DirectCast(GetRatesGrid(Me), uctGrid).usrColumns(3).Visible = False
                Case modEnums.enmPayrollFormat.PAYPAC
                    grdRates.usrColumns.Add(110, CStr(ResolveControlIndex(330756)), uctGrid.enumType.TEXT, False, Nothing, Nothing)
                Case modEnums.enmPayrollFormat.ATTACHE, modEnums.enmPayrollFormat.ATTACHE_BI
                    DirectCast(GetUsrColumns(grdRates), uctGrid.columnAddInfo).Add(110, StringResources2.StringTable.GetMessageText(136974), uctGrid.enumType.TEXT, False, Nothing, Nothing)
                Case Else
                    oParallelDB = DirectCast(OpenPayrollFormat(Me, _comodFiles.GarviDex.ParallelPayrollFormat), PayrollExporter.IAppInfo)
                    If oParallelDB Is Nothing Then
                        DirectCast(GetUsrColumns(GetRatesGrid(Me)), uctGrid.columnAddInfo).Add(110, "", uctGrid.enumType.TEXT, False, Nothing, Nothing)
                        SetColumnInfoVisible(GetUsrColumn(grdRates, 3), False)
                    Else
                        ' If the earlier parallel block left the refresh button hidden, its
                        ' caption and visibility are recomputed here from oParallelDB. If that
                        ' block already made it visible, this step is skipped.
                        If Not GetControlVisible(GetParallelRefreshButton(Me)) Then
                            sParallelDBButtonTitle = ""
                            oParallelDB.TimesheetColumnTitle(False, False, sParallelDBButtonTitle)
                            SetButtonText(GetParallelRefreshButton(Me), ConcatStrings(ResolveControlIndex(419716), sParallelDBButtonTitle))
                            SetControlVisible(GetParallelRefreshButton(Me), CanRefreshTimesheetColumnCodes(oParallelDB))
                        End If
                        bShowParallelCol = False
                        bFreeTextParallelCol = False
                        sParallelColTitle = oParallelDB.TimesheetColumnTitle(bShowParallelCol, bFreeTextParallelCol, "")
                        If Not bShowParallelCol Then
                            DirectCast(GetUsrColumns(GetRatesGrid(Me)), uctGrid.columnAddInfo).Add(110, sParallelColTitle, uctGrid.enumType.TEXT, False, Nothing, Nothing)
                            SetColumnInfoVisible(GetUsrColumn(GetRatesGrid(Me), 3), False)
                        ElseIf Not bFreeTextParallelCol Then
                            DirectCast(GetUsrColumns(grdRates), uctGrid.columnAddInfo).Add(110, sParallelColTitle, uctGrid.enumType.EDITABLE_COMBO, False, Nothing, Nothing)
                            DirectCast(GetColumnComboList(GetUsrColumn(grdRates, 3)), uctGrid.clsComboList).Populate(GetPayCategoryNames())
                        Else
                            ' Same title substitution as for the main column, here done with the =
                            ' operator against resource 134854.
                            If sParallelColTitle = CStr(ResolveControlIndex(134854)) Then
                                sParallelColTitle = CStr(ResolveControlIndex(420020))
                            End If
                            DirectCast(GetUsrColumns(grdRates), uctGrid.columnAddInfo).Add(110, sParallelColTitle, uctGrid.enumType.TEXT, False, Nothing, Nothing)
                        End If
                    End If
            End Select
        End If

        ' PopulateRateGrid runs only after columns 2 and 3 exist. The base-rate write to column 1,
        ' row 0 and the call to LoadRateGrid further down both come after it.
        PopulateRateGrid(False, StringResources2.StringTable.GetMessageText(143210), CStr(ResolveControlIndex(143210)), 0.0F, "", "", False)

        ' One condition governs three things: the add qualification button, the remove
        ' qualification button and whether the qualifications grid is enabled. It is False in one
        ' case only: centralised bureau on, this location not the bureau, and
        ' QualsControlledByCentral True. So a site under a central bureau with centrally
        ' controlled qualifications gets both buttons hidden and the grid disabled. The bureau
        ' itself, or any site when qualifications are not centrally controlled, keeps them.
        SetControlVisible(GetAddQualificationButton(Me), Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse (_comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso mPayDetails.QualsControlledByCentral) OrElse (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso Not mPayDetails.QualsControlledByCentral))
        btnRemoveQualification.Visible = Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse (_comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso mPayDetails.QualsControlledByCentral) OrElse (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso Not mPayDetails.QualsControlledByCentral)
        DirectCast(GetQualificationsGrid(Me), Control).Enabled = Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse (_comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso mPayDetails.QualsControlledByCentral) OrElse (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso Not mPayDetails.QualsControlledByCentral)

        ' ResizeColumn is called for columns 0 and 1 only. The payroll columns 2 and 3 are not
        ' resized here.
        DirectCast(GetRatesGrid(Me), uctGrid).ResizeColumn(110, 0)
        DirectCast(GetRatesGrid(Me), uctGrid).ResizeColumn(60, 1)

        ' When accruals can be shown, the pay level label, pay level combo, both auto-adjust
        ' panels and the rates grid are hidden. The later visibility steps for the combo and
        ' panels are each guarded by Not CanShowAccruals, so they do not show these again.
        ' lblPayLevel is set later without that guard.
        If CanShowAccruals() Then
            SetControlVisible(GetPayLevelLabel(Me), False)
            SetControlVisible(GetPayLevelCombo(Me), False)
            DirectCast(GetPayLevelAutoAdjustPanel(Me), Control).Visible = False
            DirectCast(GetPayLevelAutoAdjustDatePanel(Me), Control).Visible = False
            SetControlVisible(GetRatesGrid(Me), False)
        End If

        ' The contracted hours check starts hidden and is shown only when the custom
        ' ShowContractedHours setting is on. Under a centralised bureau it is then editable only
        ' at the bureau location; otherwise it is always editable. Its checked state is still set
        ' from mOrig.ContractHrs near the end of the load, whether or not it is shown.
        SetControlVisible(chkContractedHours, False)
        If _comodFiles.GarviDex.Custom.ShowContractedHours Then
            SetControlVisible(GetContractedHoursCheck(Me), True)
            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                SetControlEnabled(GetContractedHoursCheck(Me), _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
            Else
                SetControlEnabled(GetContractedHoursCheck(Me), True)
            End If
        End If

        ' The hours label keeps its designed text for fortnightly timesheets and takes resource
        ' 338540 otherwise.
        If Not _comodFiles.GarviDex.FortnightlyTimesheet Then
            SetLabelText(lblHours, ResolveControlIndex(338540))
        End If

        ' The manual hours button carries the stored minutes in its Tag as a HoursTotal. The
        ' manual-hours group check is set from UseManualMins. Both come from mOrig in edit and new
        ' modes alike.
        SetControlTag(GetManualHoursButton(Me), New HoursTotal(mOrig.ManualMins))
        DirectCast(GetChkManualHours(Me), uctGroupCheck)(False) = mOrig.UseManualMins

        ' At the bureau location of a centralised bureau, several controls are hidden: the display
        ' name, exclude-from-budgets, limit-hours and minimum-rostered-hours controls. The
        ' contractor check is visible only for one specific payroll format.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            SetControlVisible(GetLblDisplayName(Me), False)
            SetControlVisible(txtDisplayName, False)
            SetControlVisible(chkExcludeFromBudgets, False)
            DirectCast(GetLimitHoursCheck(Me), Control).Visible = False
            DirectCast(GetMinRosteredHoursCheck(Me), Control).Visible = False
            DirectCast(GetContractorCheck(Me), Control).Visible = (_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO)
        End If

        ' Under a centralised bureau, the auto pay check is shown for three formats, including
        ' format 0. Later steps set its visibility again from mbIsNonPayroll and force it visible
        ' when mOrig.AutoPay is True, so those later steps decide what the user finally sees.
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_MERIDIAN OrElse _comodFiles.GarviDex.PayrollFormat = 0 OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES Then
                SetControlVisible(chkAutoPay, True)
            End If
        End If

        ' The store combo is filled with every configured site, but only at the bureau of a
        ' centralised bureau. Each entry is added with the full site name twice and a SiteDetail
        ' holding the short site name and the site's SeparatePayrollForMainSite value.
        ' mSelectedMainSiteCode is read back from that SiteDetail further down.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            For iSite = 0 To _comodFiles.GarviDex.Sites.Count - 1
                oSite = _comodFiles.GarviDex.Sites(iSite)
                DirectCast(GetCboStore(Me), uctSortedCombo).Add(oSite.FullSiteName, oSite.FullSiteName, New SiteDetail(oSite.SiteName, oSite.SeparatePayrollForMainSite), True)
                oSite = Nothing
            Next
            DirectCast(GetCboStore(Me), uctSortedCombo).RefreshAndSort()

            ' For an edit, a staff member with no sites gets the first store. Otherwise the store
            ' whose SiteName equals mOrig.Sites(0) is selected by full name, falling back to the
            ' first store if setting the text throws. The loop has no exit, so if two sites shared
            ' that name the later one is selected. If none matches, the combo keeps whatever
            ' RefreshAndSort left.
            If mbForEdit Then
                If GetUniqueListCount(mOrig.Sites) = 0 Then
                    DirectCast(GetCboStore(Me), uctSortedCombo).SelectFirstItem(False)
                Else
                    For iMainSite = 0 To _comodFiles.GarviDex.Sites.Count - 1
                        If Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectEqual(_comodFiles.GarviDex.Sites(iMainSite).SiteName, mOrig.Sites(0), False) Then
                            Try
                                SetSortedComboText(GetCboStore(Me), _comodFiles.GarviDex.Sites(iMainSite).FullSiteName)
                            Catch ex As Exception
                                DirectCast(GetCboStore(Me), uctSortedCombo).SelectFirstItem(False)
                            End Try
                        End If
                    Next
                End If

                ' Each other-store item whose Tag is in mOrig.Sites is checked. If that site has a
                ' non-empty SeparatePayrollForMainSite that is missing from mOrig.Sites, the item
                ' tagged with that main site is checked too. For example, with Sites = {"B"} and
                ' site B naming "A" as its separate-payroll main site, both the B and A items end
                ' up checked. A site that IndexOf cannot find (-1) gets only its own item checked.
                For iOtherStore = 0 To GetListViewItemCount(GetListViewItems(lvwOtherStores)) - 1
                    sOtherSite = CStr(ToStringValue(GetListViewItemTag(GetListViewItem(lvwOtherStores.Items, iOtherStore))))
                    If mOrig.Sites.Contains(sOtherSite) Then
                        SetListViewItemChecked(GetListViewItem(GetListViewItems(lvwOtherStores), iOtherStore), True)
                        iSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(sOtherSite)
                        If iSiteIndex <> -1 Then
                            If CompareStrings(_comodFiles.GarviDex.Sites(iSiteIndex).SeparatePayrollForMainSite, "", False) <> 0 Then
                                sSeparateSite = _comodFiles.GarviDex.Sites(iSiteIndex).SeparatePayrollForMainSite
                                If Not mOrig.Sites.Contains(sSeparateSite) Then
                                    For iItem = 0 To DirectCast(GetListViewItems(GetOtherStoresListView(Me)), ListView.ListViewItemCollection).Count - 1
                                        If Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectEqual(DirectCast(GetListViewItems(GetOtherStoresListView(Me)), ListView.ListViewItemCollection)(iItem).Tag, sSeparateSite, False) Then
                                            SetListViewItemChecked(DirectCast(GetListViewItems(GetOtherStoresListView(Me)), ListView.ListViewItemCollection)(iItem), True)
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                ' For a new staff member, the store matching the current site msSiteName is
                ' selected. If setting the text fails, the first item is selected instead.
                For iMainSite = 0 To GetSiteCount(_comodFiles.GarviDex.Sites) - 1
                    If _comodFiles.GarviDex.Sites(iMainSite).SiteName = msSiteName Then
                        Try
                            SetSortedComboText(cboStore, _comodFiles.GarviDex.Sites(iMainSite).FullSiteName)
                        Catch ex As Exception
                            cboStore.SelectFirstItem(False)
                        End Try
                    End If
                Next
            End If

            ' The selected store's SiteDetail supplies mSelectedMainSiteCode, so it reflects
            ' whichever store the steps above chose. The store and other-store controls are shown,
            ' and flagged as required, only for payroll staff; other stores also need
            ' AllowAssigningStaffToMultipleStores. This bureau branch hides the notes box, while
            ' the other branch shows it and clears both required flags.
            mSelectedMainSiteCode = DirectCast(GetSortedComboSelectedKey(GetCboStore(Me)), SiteDetail).SiteName
            DirectCast(GetLblStore(Me), Control).Visible = Not mbIsNonPayroll
            SetControlVisible(GetCboStore(Me), Not mbIsNonPayroll)
            mbStoreReq = Not mbIsNonPayroll
            SetControlVisible(GetOtherStoresListView(Me), Not mbIsNonPayroll AndAlso _comodFiles.GarviDex.AllowAssigningStaffToMultipleStores)
            mbOtherStoresReq = If(mbIsNonPayroll, False, _comodFiles.GarviDex.AllowAssigningStaffToMultipleStores)
            SetControlVisible(GetNotesTextBox(Me), False)
        Else
            DirectCast(GetNotesTextBox(Me), Control).Visible = True
            SetControlVisible(GetLblStore(Me), False)
            DirectCast(GetCboStore(Me), Control).Visible = False
            mbStoreReq = False
            DirectCast(GetOtherStoresListView(Me), Control).Visible = False
            mbOtherStoresReq = False
        End If

        ' One allowance row is added per manual pay column. Cell 0 shows the alias, or the column
        ' Name when the alias is empty. Cell 1 holds mOrig.DefaultAllows for that Name. The row's
        ' tag is the Name, so the row stays tied to the column key whatever caption it shows. For
        ' example, a manual column named "TOOL" with alias "Tool allowance" shows the alias but is
        ' tagged "TOOL". With no manual columns, the allowances section is hidden.
        bHasManualAllowances = False
        For iCol = 0 To GetColumnCount(mpayUse.Columns) - 1
            If mpayUse.Columns(iCol).IsManual Then
                iRow = DirectCast(GetGridRows(GetDgvAllow(Me)), DataGridViewRowCollection).Add()
                DirectCast(GetGridCell(DirectCast(GetGridRow(GetGridRows(dgvAllow), iRow), DataGridViewRow).Cells, 0), DataGridViewCell).Value = If(mpayUse.Columns(iCol).Alias = "", mpayUse.Columns(iCol).Name, mpayUse.Columns(iCol).Alias)
                DirectCast(GetGridCell(GetRowCells(GetGridRow(dgvAllow.Rows, iRow)), 1), DataGridViewCell).Value = mOrig.DefaultAllows(mpayUse.Columns(iCol).Name)
                SetBandTag(GetGridRow(DirectCast(GetDgvAllow(Me), DataGridView).Rows, iRow), mpayUse.Columns(iCol).Name)
                bHasManualAllowances = True
            End If
        Next
        If Not bHasManualAllowances Then
            HideAllowances()
        End If

        ' Department assignment is allowed only away from the bureau location of a centralised
        ' bureau. ROSTER_BY_DEPARTMENT always allows it. ALLOW_SETUP_AT_SITE follows Depts.Use as
        ' it stands before the site settings are read below. Any other option leaves it False. The
        ' inner If repeats the outer condition, so within this Select that inner condition is
        ' always True.
        mbAllowSetDept = False
        If Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            Select Case _comodFiles.GarviDex.DepartmentOption
                Case modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT
                    mbAllowSetDept = True
                Case modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE
                    If Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        mbAllowSetDept = _comodFiles.Depts.Use
                    End If
            End Select
        End If

        If mbAllowSetDept Then
            ' With site-level departments, ReadSiteSettings is called before Depts.Use is checked.
            ' When site departments are in use, DepartmentList is set to a clone of them and the
            ' combo is filled from the same items. Otherwise the combo falls back to the global
            ' department list. Without site-level departments, the global list is always used and
            ' DepartmentList is not set here.
            If _comodMain.gbUsingSiteLevelDepartments Then
                _comodSerialise.ReadSiteSettings(Me, False, False, True)
                If _comodFiles.Depts.Use Then
                    DepartmentList = _comodMain.Clone(Of clGarviDexSettings.clDepartments)(_comodFiles.Depts.Items)
                    For iDeptItem = 0 To _comodFiles.Depts.Items.Count - 1
                        AddComboItem(GetComboItems(GetDepartmentCombo(Me)), _comodFiles.Depts.Items(iDeptItem).Name)
                    Next
                Else
                    For iDept = 0 To GetDepartmentCount(_comodFiles.GarviDex.Departments) - 1
                        AddComboItem(GetComboItems(cboDepartment), _comodFiles.GarviDex.Departments(iDept).Name)
                    Next
                End If
            Else
                For iDepartment = 0 To GetDepartmentCount(_comodFiles.GarviDex.Departments) - 1
                    DirectCast(GetComboItems(cboDepartment), ComboBox.ObjectCollection).Add(_comodFiles.GarviDex.Departments(iDepartment).Name)
                Next
            End If

            ' The default department is looked up from mOrig for msSiteName. If setting that text
            ' throws, the first combo entry is selected instead.
            Try
                SetComboText(GetDepartmentCombo(Me), StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(mOrig, msSiteName, _comodFiles.GarviDex))
            Catch ex As Exception
                SetComboSelectedIndex(GetDepartmentCombo(Me), 0)
            End Try
        End If

        ' The department grid, label and combo are shown or hidden together from mbAllowSetDept.
        SetControlVisible(grdDepts, mbAllowSetDept)
        SetControlVisible(lblDepartment, mbAllowSetDept)
        SetControlVisible(GetDepartmentCombo(Me), mbAllowSetDept)

        ' A non-administrator holding the DENY_ASSIGN_STAFF_DEPT permission sees the department
        ' controls disabled. Administrators are not restricted here even when that permission is
        ' set.
        If Not IsAdministrator(_comodFiles.Access) AndAlso IsAllowed(_comodFiles.Access, enumUserPerm.DENY_ASSIGN_STAFF_DEPT) Then
            SetControlEnabled(grdDepts, False)
            lblDepartment.Enabled = False
            DirectCast(GetDepartmentCombo(Me), Control).Enabled = False
        End If

        SetControlVisible(lblPayLevel, Not mbIsNonPayroll)
        If Not CanShowAccruals() Then
            SetControlVisible(GetPayLevelCombo(Me), Not mbIsNonPayroll)
        End If
        If Not CanShowAccruals() Then
            DirectCast(GetPayLevelAutoAdjustPanel(Me), Control).Visible = Not mbIsNonPayroll
        End If
        If Not CanShowAccruals() Then
            DirectCast(GetPayLevelAutoAdjustDatePanel(Me), Control).Visible = Not mbIsNonPayroll
        End If

        ' When pay group batches are off, the pay group combo is cleared and rebuilt from
        ' mpayUse.Groups in order. With batches on, it keeps its existing items.
        If Not _comodFiles.GarviDex.UsePayGroupBatches Then
            DirectCast(GetComboItems(GetCboPayGroup(Me)), ComboBox.ObjectCollection).Clear()
            For iGroup = 0 To mpayUse.Groups.Count - 1
                AddComboItem(GetComboItems(GetCboPayGroup(Me)), mpayUse.Groups(iGroup).Name)
            Next
        End If

        ' Edit mode fills the identity and personal fields from mOrig. The window title wraps the
        ' staff member's full name between two resource strings. The display name is read through
        ' this site's SiteInfo entry, mOrig.SiteInfo(msSiteName).
        If mbForEdit Then
            Me.Text = CStr(ConcatThreeStrings(ResolveControlIndex(420056), StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(msSiteName, mOrig, True, False, _comodMain.UsingXero(False), IsPayrollMode(), False, False, False, False), ResolveControlIndex(32296)))
            DirectCast(GetTxtFirstName(Me), TextBox).Text = mOrig.FirstName
            SetTextBoxText(txtSurname, mOrig.Surname)
            SetTextBoxText(txtDisplayName, mOrig.SiteInfo(msSiteName).DispName)
            txtMobile.Text = FormatMobile(mOrig.MobileNo)
            SetTextBoxText(GetTxtEmail(Me), mOrig.Email)
            ' NumericUpDown.Value throws when the value lies outside the control's Minimum and
            ' Maximum, so the leave work-day length and shifts-per-week values have to fit the
            ' designed ranges. The shifts-per-week check mirrors MaxShiftsPerWeek.Set and is
            ' editable only with mbCanEditStaffExt.
            DirectCast(GetWdlUpDown(Me), NumericUpDown).Value = New Decimal(mOrig.LengthofWorkDayForLeave)
            updShiftPerWeek.Value = New Decimal(mOrig.MaxShiftsPerWeek.Value)
            chkShiftPerWeek(False) = mOrig.MaxShiftsPerWeek.Set
            SetControlEnabled(chkShiftPerWeek, mbCanEditStaffExt)

            ' An unset date of birth is shown by passing an empty string to the date control
            ' rather than a date.
            If mOrig.DOB.Set Then
                DirectCast(GetDobPicker(Me), uctDate).Value = CStr(mOrig.DOB.Value)
            Else
                SetDateValue(GetDobPicker(Me), "")
            End If

            ' Pay group, pay level, auto-adjust, cost centre and gender are each set inside their
            ' own Try, so one bad value does not stop the load. Only the pay group falls back to
            ' index 0; the others leave the control as it was. PopulatePayLevels and
            ' PopulatePayLevelAutoAdjust fill the pay-level combos only after this block.
            Try
                SetComboText(GetCboPayGroup(Me), mOrig.PayGroup)
            Catch ex As Exception
                SetComboSelectedIndex(cboPayGroup, 0)
            End Try

            Try
                SetComboText(cboPayLevel, mOrig.PayLevel)
            Catch ex As Exception
            End Try

            If mOrig.PayLevelAdjustDate.Set Then
                SetDateValue(dtePayLevelAutoAdjustDate, DateToString(mOrig.PayLevelAdjustDate.Value.Date))
            End If

            Try
                SetComboText(cboPayLevelAutoAdjust, mOrig.PayLevelAdjust)
            Catch ex As Exception
            End Try

            Try
                DirectCast(GetCostCentreCombo(Me), ComboBox).Text = mOrig.CostCentre
            Catch ex As Exception
            End Try

            ' Two stored gender values are mapped to display values through resource strings, and
            ' any other value is shown as stored. If the upper-cased stored value equals resource
            ' 420098, resource 321170 is shown instead, taking precedence over that mapping.
            Try
                sGender = mOrig.Gender
                If CompareStrings(mOrig.Gender, ResolveControlIndex(23732), False) = 0 Then
                    sGender = CStr(ResolveControlIndex(275622))
                ElseIf mOrig.Gender = CStr(ResolveControlIndex(32774)) Then
                    sGender = CStr(ResolveControlIndex(275606))
                End If
                DirectCast(GetCmbGender(Me), ComboBox).Text = CStr(If(CompareStrings(UCase(mOrig.Gender), ResolveControlIndex(420098), False) = 0, ResolveControlIndex(321170), sGender))
            Catch ex As Exception
            End Try

            ' With an onboarding API key configured and staff onboarding enabled, the employment
            ' status combo is shown and set from the SiteInfo entry under _siteKey. Once a status
            ' is stored, the combo is disabled, so an existing status cannot be changed here.
            If _comodFiles.GarviDex.Flare.APIKey <> "" AndAlso _comodFiles.SiteSettings.StaffOnboardingEnabled Then
                cbFlareStatus.Visible = True
                SetComboSelectedItem(GetFlareStatusCombo(Me), mOrig.SiteInfo(_siteKey).FlareEmployStatus)
                If mOrig.SiteInfo(_siteKey).FlareEmployStatus <> "" Then
                    cbFlareStatus.Enabled = False
                End If
                SetControlVisible(lblFlareBasis, True)
            End If
        Else
            ' A new staff member gets resource 420116 as the window title. With mbOnboarding set
            ' and this not being the bureau location of a centralised bureau, the employment
            ' status combo is shown as in edit mode and the title gains resource 420166. The date
            ' of birth starts empty.
            SetFormText(Me, ResolveControlIndex(420116))
            If mbOnboarding Then
                If Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    DirectCast(GetFlareStatusCombo(Me), Control).Visible = True
                    SetComboSelectedItem(GetFlareStatusCombo(Me), mOrig.SiteInfo(_siteKey).FlareEmployStatus)
                    If CompareStrings(mOrig.SiteInfo(_siteKey).FlareEmployStatus, "", False) <> 0 Then
                        SetControlEnabled(cbFlareStatus, False)
                    End If
                    SetControlVisible(GetFlareBasisLabel(Me), True)
                    SetFormText(Me, ConcatStrings(GetFormText(Me), ResolveControlIndex(420166)))
                End If
            End If
            SetDateValue(dteDOB, "")
        End If

        ' The pay level lists are built after the edit-mode text was set on those combos. The base
        ' hourly rate goes into column 1, row 0 of the rates grid before LoadRateGrid runs.
        PopulatePayLevelAutoAdjust()
        PopulatePayLevels()
        SetCellInfoValue(GetGridValue(GetRatesGrid(Me), 1, 0), mOrig.BaseHourlyRate)
        LoadRateGrid()

        ' Payroll-only controls follow mbIsNonPayroll. Hide-on-timesheet is shown away from a
        ' centralised bureau or at its bureau location. One panel shows only for two payroll
        ' formats. The service-item and supplier checks follow global job-cost and supplier
        ' settings and are editable only away from a centralised bureau or at its bureau.
        SetControlVisible(lblPayrollCode, Not mbIsNonPayroll)
        SetControlVisible(txtPayrollCode, Not mbIsNonPayroll)
        chkAlwaysShowOnEndOfDay.Visible = Not mbIsNonPayroll
        SetControlVisible(GetHideOnEndOfDayCheckBox(Me), mbCanEditStaffExt)
        SetControlVisible(GetHideOnTimesheetCheck(Me), Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
        SetControlVisible(chkHideOnPayroll, Not mbIsNonPayroll)
        SetControlVisible(chkAutoPay, Not mbIsNonPayroll)
        SetControlVisible(lblDOB, True)
        SetControlVisible(GetDobPicker(Me), True)
        SetControlVisible(pnlReckon, _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE)
        SetControlVisible(GetChkEnableServiceItemsPerEmp(Me), _comodFiles.GlobalSettings.MYOB.EmpJobCost)
        chkCreateTSAsSupplier.Visible = _comodFiles.GlobalSettings.MYOB.EnableSuppliers
        SetControlEnabled(chkEnableServiceItemsPerEmp, Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
        SetControlEnabled(GetCreateTsAsSupplierCheck(Me), If(_comodFiles.GarviDex.CentralisedPayrollBureau, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, True))

        ' When mOrig.EmpJob exists, the service item combo is cleared and then holds at most the
        ' single stored value, selected at index 0. An empty value leaves the combo empty. The
        ' enable check mirrors EmpJob.Set either way.
        If mOrig.EmpJob IsNot Nothing Then
            ClearComboItems(GetComboItems(GetServiceItemsCombo(Me)))
            chkEnableServiceItemsPerEmp(False) = mOrig.EmpJob.Set
            If CompareStrings(mOrig.EmpJob.Value, "", False) <> 0 Then
                DirectCast(GetComboItems(GetServiceItemsCombo(Me)), ComboBox.ObjectCollection).Add(mOrig.EmpJob.Value)
                DirectCast(GetServiceItemsCombo(Me), ComboBox).SelectedIndex = 0
            End If
        End If

        SetCheckBoxChecked(chkCreateTSAsSupplier, mOrig.IsSupplier)
        SetTextBoxText(GetTxtPayrollCode(Me), mOrig.ExternalPayrollCode)

        ' The parallel payroll code is loaded only when parallel payrolls run, matching the box's
        ' visibility set near the start.
        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            SetTextBoxText(GetParallelPayrollCodeBox(Me), mOrig.ParallelPayrollCode)
        End If

        DirectCast(GetHideOnPayrollCheck(Me), CheckBox).Checked = mOrig.HideOnReports
        SetCheckBoxChecked(chkContractor, mOrig.IsContractor)
        SetCheckBoxChecked(chkAutoPay, mOrig.AutoPay)
        ' A staff member already on auto pay always has the auto pay check visible, even when
        ' mbIsNonPayroll hid it a few steps earlier.
        If mOrig.AutoPay Then
            SetControlVisible(GetAutoPayCheck(Me), True)
        End If

        ' The location text box is filled from ExternalPayrollLoc only while IsLoadingData is
        ' True.
        If IsLoadingData Then
            SetTextBoxText(GetTxtTabsLoc(Me), mOrig.ExternalPayrollLoc)
        End If

        ' Extended fields load only with mbCanEditStaffExt, most of them from this site's SiteInfo
        ' entry. Hiding on end of day forces hide-on-timesheet checked and disabled. The later
        ' assignment from mOrig.HideOnTimesheet after this block sets its checked value again,
        ' while the disabled state stays.
        If mbCanEditStaffExt Then
            DirectCast(GetAlwaysShowOnEndOfDayCheck(Me), CheckBox).Checked = mOrig.SiteInfo(msSiteName).AlwaysShowOnEOD
            SetCheckBoxChecked(GetHideOnEndOfDayCheckBox(Me), mOrig.SiteInfo(msSiteName).HideOnEOD)
            If GetCheckBoxChecked(chkHideOnEndOfDay) Then
                SetCheckBoxChecked(chkHideOnTimesheet, True)
                SetControlEnabled(GetHideOnTimesheetCheck(Me), False)
            End If
            SetCheckBoxChecked(chkExcludeFromBudgets, mOrig.SiteInfo(msSiteName).ExcludeFromBudget)
            DirectCast(GetLimitHoursCheck(Me), uctGroupCheck)(False) = mOrig.MaxHours.Set
            DirectCast(GetMinRosteredHoursCheck(Me), uctGroupCheck)(False) = mOrig.MinHours.Set
            SetNumericValue(updLimitHours, New Decimal(mOrig.MaxHours.Value))
            SetNumericValue(updMinHrs, New Decimal(mOrig.MinHours.Value))
            DirectCast(GetHideOnClockListCheck(Me), CheckBox).Checked = mOrig.SiteInfo(msSiteName).HideOnClockList
            SetCheckBoxChecked(chkUsePassword, mOrig.ClockWithPassword)
            SetCheckBoxChecked(GetHideOnPrintedRosterCheck(Me), mOrig.SiteInfo(msSiteName).HideOnPrintedRoster)

            ' For non-payroll staff, the start date is written into mOrig itself: Set comes from
            ' HasStartDate and Value from GetStartDate. This is the only write this load makes to
            ' mOrig, and it happens after PendingStaffItem was cloned.
            If mbIsNonPayroll Then
                mOrig.StartDate.Set = RosterRules2.StaffRosterHelpers.HasStartDate(CStr(GetStaffListItemCode(mOrig)))
                mOrig.StartDate.Value = RosterRules2.StaffRosterHelpers.GetStartDate(mOrig.Code)
            End If

            ' SiteStaffLink is fetched for the session user and this staff code. It feeds the
            ' mobile clock-in decision below and SetMobileAccess.
            SiteStaffLink = DirectCast(Global.Support.LateBinding.VbInteropHelpers.FetchStaffLink(modSession.Username, GetStaffListItemCode(mOrig)), cls_v2_SiteStaffLink)

            ' Mobile clocking uses one of two setups. The app setup applies when the staff code
            ' ends with resource suffix 420228, or the link's app clock-in value equals resource
            ' 12138, and in both cases the site's enabled flag also equals 12138. It sets the
            ' new-app check from AllowMobileClock and turns it on for a new staff member when the
            ' site enables mobile clocking by default. If the stored mobile password lacks the
            ' suffix, it fills the client box, the username from the email box and a new
            ' GUID-based password ending in the suffix.
            If RosterRules2.StaffRosterHelpers.AllowsMobileClock(CStr(GetStaffListItemCode(mOrig))) Then
                If (CStr(CStr(GetStaffListItemCode(mOrig))).EndsWith(CStr(ResolveControlIndex(420228))) OrElse Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectEqual(GetMobileClockinWithApp(SiteStaffLink), ResolveControlIndex(12138), False)) AndAlso CompareStrings(modSportal.SportalSiteRec.SiteEnabled, StringResources2.StringTable.GetMessageText(12138), False) = 0 Then
                    chkNewMobileApp(False) = mOrig.AllowMobileClock
                    If _comodFiles.SiteSettings.EnableMobileClockingByDefault Then
                        If Not DirectCast(GetChkNewMobileApp(Me), uctGroupCheck)(False) Then
                            If Not mbForEdit Then
                                chkNewMobileApp(False) = True
                            End If
                        End If
                    End If
                    If Not RosterRules2.StaffRosterHelpers.GetMobileClockPassword(CStr(GetStaffListItemCode(mOrig))).EndsWith(StringResources2.StringTable.GetMessageText(420228)) Then
                        SetTextBoxText(GetMobileClientBox(Me), ResolveControlIndex(420246))
                        SetTextBoxText(GetMobileUsernameBox(Me), GetTextBoxText(GetTxtEmail(Me)))
                        SetTextBoxText(GetMobilePasswordBox(Me), ConcatStrings(Guid.NewGuid().ToString(), ResolveControlIndex(420228)))
                    End If
                Else
                    ' Otherwise the older mobile setup is used. The mobile check mirrors
                    ' AllowMobileClock and the client box gets the session user name. When the
                    ' staff code ends in the 420228 suffix, the stored password is shown with that
                    ' suffix removed. For example, a code and a password both ending in the suffix
                    ' show the password without it, while a code without the suffix shows the
                    ' password unchanged.
                    DirectCast(GetChkMobile(Me), uctGroupCheck)(False) = mOrig.AllowMobileClock
                    SetTextBoxText(GetMobileClientBox(Me), modSession.Username)
                    SetTextBoxText(txtMobileUsername, mOrig.MobileClockUsername)
                    If StringEndsWith(CStr(GetStaffListItemCode(mOrig)), StringResources2.StringTable.GetMessageText(420228)) Then
                        DirectCast(GetMobilePasswordBox(Me), TextBox).Text = CStr(StringReplace(mOrig.MobileClockPassword, ResolveControlIndex(420228), ""))
                    Else
                        DirectCast(GetMobilePasswordBox(Me), TextBox).Text = mOrig.MobileClockPassword
                    End If
                End If
            End If

            ' The leave template tab is removed here. It comes back further down only when a role
            ' allows booking and the site leave template setting is off.
            SetMobileAccess(SiteStaffLink)
            RemoveTabPage(GetTabPages(GetMainTabControl(Me)), tabLeaveTemplate)
            SetCheckBoxChecked(GetHideFromNonAdminCheckBox(Me), mOrig.HideFromNonAdminUsers)
            ' Standard shift templates come from the roster helpers as a clone. The template start
            ' picker shows their stored start date, or today when there are none or that lookup
            ' throws.
            mStandardShifts = _comodMain.Clone(Of List(Of ShiftTemplate))(RosterRules2.StaffRosterHelpers.GetShiftTemplatesForStaff(msSiteName, mOrig.Code))

            Try
                If mStandardShifts Is Nothing OrElse mStandardShifts.Count = 0 Then
                    SetDateTimePickerValue(GetStartTemplateFromPicker(Me), GetCurrentDateTime().Date)
                Else
                    DirectCast(GetStartTemplateFromPicker(Me), DateTimePicker).Value = RosterRules2.StaffRosterHelpers.GetShiftTemplateStartDate(msSiteName, CStr(GetStaffListItemCode(mOrig))).Date
                End If
            Catch ex As Exception
                SetDateTimePickerValue(GetStartTemplateFromPicker(Me), GetCurrentDateTime().Date)
            End Try

            ' Only the first contact in mOrig.Contacts is shown. With no contacts, these boxes are
            ' left as they are.
            If GetContactCount(mOrig.Contacts) > 0 Then
                oContact = mOrig.Contacts(0)
                SetTextBoxText(txtEmpContactName, oContact.Name)
                DirectCast(GetContactAddressTextBox(Me), TextBox).Text = oContact.Address
                SetTextBoxText(txtEmpContactEmail, oContact.Email)
                SetTextBoxText(GetContactMobileTextBox(Me), oContact.Mobile)
                SetTextBoxText(GetContactPhoneTextBox(Me), oContact.Phone)
                SetTextBoxText(GetContactRelationshipTextBox(Me), oContact.Relation)
                oContact = Nothing
            End If
        End If

        ' These fields load in both modes, regardless of mbCanEditStaffExt. The
        ' onboard-this-employee check is hidden and cleared at this point.
        DirectCast(GetHideOnTimesheetCheck(Me), CheckBox).Checked = mOrig.HideOnTimesheet
        DirectCast(GetChkTerminate(Me), uctGroupCheck)(False) = mOrig.TerminationDate.Set
        SetControlVisible(GetChkOnboardThisEmployee(Me), False)
        DirectCast(GetChkOnboardThisEmployee(Me), CheckBox).Checked = False
        DirectCast(GetContractedHoursCheck(Me), uctGroupCheck)(False) = mOrig.ContractHrs.Set
        SetNumericValue(updContractedHours, New Decimal(mOrig.ContractHrs.Value))
        txtNotes.Text = mNoteToChange

        ' DateTimePicker.Value throws outside the picker's MinDate and MaxDate range, so an
        ' out-of-range termination value falls back to the current date and time. The terminate
        ' check itself follows TerminationDate.Set.
        Try
            SetDateTimePickerValue(dtpTerminate, mOrig.TerminationDate.Value)
        Catch ex As Exception
            SetDateTimePickerValue(GetDtpTerminate(Me), GetCurrentDateTime())
        End Try

        ' The start date comes from mOrig.StartDate. For non-payroll staff with mbCanEditStaffExt
        ' set, this value was just refreshed from the roster helpers.
        If mOrig.StartDate.Set Then
            SetDateValue(dteStart, CStr(mOrig.StartDate.Value))
        Else
            SetDateValue(GetDteStart(Me), "")
        End If

        ' Each central override pairs a Set flag from CentralOverrides with the value from mOrig.
        ' The site-level values (exclude from budgets, hide on clock list) are read from the first
        ' SiteInfo entry. They fall back to unchecked when mOrig has no SiteInfo entries.
        DirectCast(GetChkOverrideExcludeFromBudgetsSet(Me), uctGroupCheck)(False) = mOrig.CentralOverrides.ExcludeFromBudget
        If GetSiteInfoCount(mOrig.SiteInfo) > 0 Then
            SetCheckBoxChecked(chkOverrideExcludeFromBudgetsValue, mOrig.SiteInfo(mOrig.SiteInfo.Keys(0)).ExcludeFromBudget)
        Else
            chkOverrideExcludeFromBudgetsValue.Checked = False
        End If

        DirectCast(GetChkOverrideLimitHoursSet(Me), uctGroupCheck)(False) = mOrig.CentralOverrides.MaxHours
        DirectCast(GetOverrideLimitHoursCheckBox(Me), uctGroupCheck)(False) = mOrig.MaxHours.Set
        SetNumericValue(updOverrideLimitHoursValue, New Decimal(mOrig.MaxHours.Value))
        DirectCast(GetChkOverrideMinHoursSet(Me), uctGroupCheck)(False) = mOrig.CentralOverrides.MinHours
        DirectCast(GetOverrideMinHoursCheckBox(Me), uctGroupCheck)(False) = mOrig.MinHours.Set
        SetNumericValue(updOverrideMinHoursValue, New Decimal(mOrig.MinHours.Value))
        DirectCast(GetChkOverrideHideFromNonAdminSet(Me), uctGroupCheck)(False) = mOrig.CentralOverrides.HideFromNonAdminUsers
        DirectCast(GetOverrideHideFromNonAdminCheckBox(Me), CheckBox).Checked = mOrig.HideFromNonAdminUsers
        DirectCast(GetChkOverrideHideOnClockListSet(Me), uctGroupCheck)(False) = mOrig.CentralOverrides.HideOnClockList
        If mOrig.SiteInfo.Count > 0 Then
            SetCheckBoxChecked(GetOverrideHideOnClockListCheckBox(Me), mOrig.SiteInfo(mOrig.SiteInfo.Keys(0)).HideOnClockList)
        Else
            OverrideHideOnClockListCheck.Checked = False
        End If
        chkOverrideMobileSet(False) = mOrig.CentralOverrides.Mobile
        DirectCast(GetOverrideMobileTextBox(Me), TextBox).Text = FormatMobile(mOrig.MobileNo)
        DirectCast(GetChkOverrideEmailSet(Me), uctGroupCheck)(False) = mOrig.CentralOverrides.Email
        OverrideEmailTextBox.Text = mOrig.Email
        ' ApplyCentralOverrides runs once every override control holds its stored state. The leave
        ' work-day length is then written again from mOrig.
        ApplyCentralOverrides()
        DirectCast(GetWdlUpDown(Me), NumericUpDown).Value = New Decimal(mOrig.LengthofWorkDayForLeave)

        ' For every override that is Set, the matching everyday control is disabled and reloaded
        ' from mOrig, so the central value shows and cannot be edited here. The budget and
        ' clock-list cases read the first SiteInfo key, so those overrides being Set presumes at
        ' least one SiteInfo entry.
        If DirectCast(GetChkOverrideLimitHoursSet(Me), uctGroupCheck)(False) Then
            SetControlEnabled(GetLimitHoursCheck(Me), False)
            DirectCast(GetLimitHoursCheck(Me), uctGroupCheck)(False) = mOrig.MaxHours.Set
            updLimitHours.Value = New Decimal(mOrig.MaxHours.Value)
        End If

        If DirectCast(GetChkOverrideMinHoursSet(Me), uctGroupCheck)(False) Then
            DirectCast(GetMinRosteredHoursCheck(Me), Control).Enabled = False
            chkMinRosteredHrs(False) = mOrig.MinHours.Set
            SetNumericValue(GetUpdMinHrs(Me), New Decimal(mOrig.MinHours.Value))
        End If

        If chkOverrideExcludeFromBudgetsSet(False) Then
            DirectCast(GetExcludeFromBudgetsCheck(Me), Control).Enabled = False
            SetCheckBoxChecked(GetExcludeFromBudgetsCheck(Me), mOrig.SiteInfo(mOrig.SiteInfo.Keys(0)).ExcludeFromBudget)
        End If

        If DirectCast(GetChkOverrideHideFromNonAdminSet(Me), uctGroupCheck)(False) Then
            SetControlEnabled(HideFromNonAdminCheck, False)
            SetCheckBoxChecked(GetHideFromNonAdminCheckBox(Me), mOrig.HideFromNonAdminUsers)
        End If

        If chkOverrideHideOnClockListSet(False) Then
            SetControlEnabled(GetHideOnClockListCheck(Me), False)
            SetCheckBoxChecked(GetHideOnClockListCheck(Me), mOrig.SiteInfo(mOrig.SiteInfo.Keys(0)).HideOnClockList)
        End If

        If DirectCast(GetChkOverrideMobileSet(Me), uctGroupCheck)(False) Then
            SetControlEnabled(txtMobile, False)
            DirectCast(GetTxtMobile(Me), TextBox).Text = FormatMobile(mOrig.MobileNo)
        End If

        If DirectCast(GetChkOverrideEmailSet(Me), uctGroupCheck)(False) Then
            SetControlEnabled(GetTxtEmail(Me), False)
            SetTextBoxText(txtEmail, mOrig.Email)
        End If

        ' Focus starts on the payroll code box.
        FocusControl(GetTxtPayrollCode(Me))

        ' ShowSurnameLast gives first name tab index 1 and surname 2; otherwise surname comes
        ' first.
        If _comodFiles.LocOpts.ShowSurnameLast Then
            DirectCast(GetTxtFirstName(Me), Control).TabIndex = 1
            DirectCast(GetTxtSurname(Me), Control).TabIndex = 2
        Else
            SetTabIndex(GetTxtSurname(Me), 1)
            txtFirstName.TabIndex = 2
        End If

        ' For an edit, the onboarding controls follow the stored status. DO_NOT_ONBOARD checks the
        ' exclude box. ONBOARDING and ONBOARDED hide and clear it. EXPORTED hides and clears it
        ' and fills the exported-for-payroll label. Any other status leaves the box visible but
        ' cleared.
        If _comodFiles.GarviDex.Flare.APIKey <> "" AndAlso _comodFiles.SiteSettings.StaffOnboardingEnabled Then
            If mbForEdit Then
                Select Case mOrig.SiteInfo(_siteKey).Onboarding
                    Case Core.OnboardingStatus.DO_NOT_ONBOARD
                        SetCheckBoxChecked(GetExcludeFromOnboardingCheckBox(Me), True)
                    Case Core.OnboardingStatus.ONBOARDING, Core.OnboardingStatus.ONBOARDED
                        SetControlVisible(chkExcludeFromOnboarding, False)
                        SetCheckBoxChecked(GetExcludeFromOnboardingCheckBox(Me), False)
                    Case Core.OnboardingStatus.EXPORTED
                        DirectCast(GetExcludeFromOnboardingCheckBox(Me), Control).Visible = False
                        DirectCast(GetExcludeFromOnboardingCheckBox(Me), CheckBox).Checked = False
                        DirectCast(GetExportedForPayrollLabel(Me), Label).Text = CStr(ResolveControlIndex(420262))
                    Case Else
                        DirectCast(GetExcludeFromOnboardingCheckBox(Me), CheckBox).Checked = False
                End Select

                ' A positive stored onboarding id is shown with a resource prefix and triggers
                ' LoadDocuments. Zero or a negative id leaves both untouched.
                If mOrig.SiteInfo(_siteKey).FlareId > 0L Then
                    SetLabelText(GetLblFlareId(Me), ConcatStrings(ResolveControlIndex(420318), LongToString(mOrig.SiteInfo(_siteKey).FlareId)))
                    LoadDocuments()
                End If
            Else
                ' For a new staff member at a non-bureau site of a centralised bureau, the exclude
                ' box is hidden. In every new-staff case it starts cleared.
                If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    SetControlVisible(GetExcludeFromOnboardingCheckBox(Me), False)
                End If
                chkExcludeFromOnboarding.Checked = False
            End If
        Else
            ' Without onboarding configured, the onboarding tab and id label are removed or
            ' hidden. The exclude box is left checked and hidden, so it reads as excluded.
            RemoveControl(GetControlControls(GetMainTabControl(Me)), GetTabOnboarding(Me))
            SetControlVisible(GetLblFlareId(Me), False)
            DirectCast(GetExcludeFromOnboardingCheckBox(Me), CheckBox).Checked = True
            DirectCast(GetExcludeFromOnboardingCheckBox(Me), Control).Visible = False
        End If

        ' Accrual editing depends on the pay group in force now. If that group does not use
        ' accruals, editing is disabled. If it does and there is no centralised bureau, nothing
        ' here changes the accrual controls. The two bureau cases follow.
        If _comodFiles.Groups.GetPayGroupAt(GetCurrentDateTime()).UsesAccruals() Then
            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    ' At the bureau location, accrual editing is disabled when the store combo
                    ' does not report -1 and SyncSites returns True for the selected main site.
                    ' The qualifications tab is removed when qualifications are not centrally
                    ' controlled. If the first entry in mOrig.Sites differs from msSiteName, the
                    ' accruals list, adjust button and as-at picker are disabled.
                    If DirectCast(GetCboStore(Me), uctSortedCombo)(False) <> -1 AndAlso SiteSync.SyncHelpers.SyncSites(Me, CStr(GetMainSiteName(DirectCast(DirectCast(GetCboStore(Me), uctSortedCombo).SelectedKey, SiteDetail))), False) Then
                        DisableAccrualEditing()
                    End If
                    If Not mPayDetails.QualsControlledByCentral Then
                        RemoveTabPage(GetTabPages(GetMainTabControl(Me)), GetTabQualifications(Me))
                    End If
                    If GetUniqueListCount(mOrig.Sites) > 0 AndAlso mOrig.Sites(0) <> msSiteName Then
                        SetControlEnabled(lvwAccruals, False)
                        SetControlEnabled(GetAdjustButton(Me), False)
                        SetControlEnabled(GetAccrueAsAtPicker(Me), False)
                    End If
                Else
                    ' At a non-bureau site, controls are re-enabled first. When the site maintains
                    ' accruals or the staff member is non-payroll, an empty start date becomes
                    ' editable along with Label2. For payroll staff whose first site differs from
                    ' the session user name, double-click on the accruals list is detached and
                    ' adjusting is disabled. Removing the handler through a new delegate works
                    ' because .NET matches delegates by target and method. Otherwise accrual
                    ' editing is disabled.
                    _comodLockForm.ForceReEnableControls(Me)
                    If _comodFiles.GarviDex.SiteMaintainsAccruals OrElse mOrig.IsNonPayroll Then
                        If CompareStrings(GetUctDateValue(GetDteStart(Me)), "", False) = 0 Then
                            dteStart.Enabled = True
                            SetControlEnabled(Label2, True)
                        End If
                        If mOrig.Sites.Count > 0 AndAlso Not mbIsNonPayroll AndAlso Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectNotEqual(mOrig.Sites(0), modSession.Username, False) Then
                            RemoveDoubleClickHandler(GetAccrualsListView(Me), New EventHandler(AddressOf OnAccrualDoubleClick))
                            SetControlEnabled(GetAdjustButton(Me), False)
                        End If
                    Else
                        DisableAccrualEditing()
                    End If
                End If
            End If
        Else
            DisableAccrualEditing()
        End If

        ' Stored templates with week 0 are treated as week 1, then one combo entry is built per
        ' template from resource text and the week number. For example, weeks 0 and 2 give entries
        ' ending in 1 and 2. With no templates, a single empty ShiftTemplate is added, so with
        ' mbCanEditStaffExt set mStandardShifts is never Nothing or empty after this block.
        If mbCanEditStaffExt Then
            If mStandardShifts IsNot Nothing AndAlso mStandardShifts.Count > 0 Then
                ClearComboItems(DirectCast(GetTemplateNameComboBox(Me), ComboBox).Items)
                For iTemplate = 0 To GetShiftTemplateCount(mStandardShifts) - 1
                    If mStandardShifts(iTemplate).Week = 0 Then
                        mStandardShifts(iTemplate).Week = 1
                    End If
                    AddComboItem(GetComboItems(cbTemplateName), ConcatStrings(StringResources2.StringTable.GetMessageText(246926), IntToString(mStandardShifts(iTemplate).Week)))
                Next
            Else
                If mStandardShifts Is Nothing Then
                    mStandardShifts = New List(Of ShiftTemplate)()
                End If
                mStandardShifts.Add(New ShiftTemplate())
            End If

            ' The leave template tab removed earlier is added back when at least one role allows
            ' booking and the site-wide leave template setting is off. The loop stops at the first
            ' such role.
            bAllowBook = False
            For iRole = 0 To GetRoleCount(mpayUse.Roles) - 1
                If mpayUse.Roles(iRole).AllowBook Then
                    bAllowBook = True
                    Exit For
                End If
            Next
            If bAllowBook AndAlso Not _comodFiles.SiteSettings.LeaveTemplate.Use Then
                AddTabPage(GetTabPages(GetMainTabControl(Me)), GetLeaveTemplateTab(Me))
            End If
        End If

        ' With only extended editing allowed, the rates panel and grid stay enabled, but columns 1
        ' and 2 of every rate row are made read-only. The parallel column 3 is not touched.
        If mbCanOnlyEditStaffExt Then
            DirectCast(GetPanel9(Me), Control).Enabled = True
            SetControlEnabled(GetRatesGrid(Me), True)
            For iRateRow = 0 To DirectCast(GetUsrRows(GetRatesGrid(Me)), uctGrid.rowAddInfo).Count - 1
                SetCellReadOnly(GetGridValue(GetRatesGrid(Me), 1, iRateRow), True)
                DirectCast(GetGridValue(GetRatesGrid(Me), 2, iRateRow), uctGrid.cellInfo).ReadOnly = True
            Next
        End If

        ' When locations are used, the list is rebuilt from this site's location options whenever
        ' the List call returns True; a False result leaves the list view as it was. Only
        ' locations with a non-zero clock method, not superseded and with a non-blank name are
        ' listed. Each is checked when the staff member's LocNames contains that exact name and is
        ' tagged with the name. Without locations, the locations tab is removed if present.
        If mbCanEditStaffExt Then
            If RosterRules2.StaffRosterHelpers.UsesLocations() Then
                lstLocations = Nothing
                If modAPILocationOptionsv2_0.List(Me, msSiteName, New List(Of String)(), lstLocations, False, False) Then
                    DirectCast(GetListViewItems(GetLocationsListView(Me)), ListView.ListViewItemCollection).Clear()
                    For iLoc = 0 To lstLocations.Count - 1
                        If lstLocations(iLoc).Time.ClockMethod <> 0 AndAlso Not lstLocations(iLoc).Superseded AndAlso CompareStrings(lstLocations(iLoc).LocationName.Trim(), "", False) <> 0 Then
                            lstLocNames = mOrig.SiteInfo(_siteKey).LocNames
                            oLocItem = DirectCast(GetLocationsListView(Me), ListView).Items.Add("")
                            SetListViewItemChecked(oLocItem, lstLocNames.Count > 0 AndAlso lstLocNames.Contains(lstLocations(iLoc).LocationName))
                            DirectCast(GetListViewSubItems(oLocItem), ListViewItem.ListViewSubItemCollection).Add(lstLocations(iLoc).LocationName)
                            oLocItem.Tag = lstLocations(iLoc).LocationName
                        End If
                    Next
                End If
            ElseIf frmNewLookStaffEdit_API.TabPagesContain(GetTabPages(tbcMain), GetTabLocations(Me)) Then
                DirectCast(GetMainTabControl(Me), TabControl).TabPages.Remove(tabLocations)
            End If
        End If

        ' The qualifications table is built only while the qualifications tab is still present,
        ' since the accruals block may have removed it. The first two columns share one type and
        ' the last two another. Rows hold internal code, name, attained and expiry, with
        ' DBNull.Value for any unset value.
        dtQualifications = New DataTable()
        If frmNewLookStaffEdit_API.TabPagesContain(GetTabPages(tbcMain), GetTabQualifications(Me)) Then
            With dtQualifications
                DirectCast(.Columns, DataColumnCollection).Add(CStr(ResolveControlIndex(245602)), ResolveTypeFromHandle(GetTypeHandleFromToken(16777226)))
                .Columns.Add(StringResources2.StringTable.GetMessageText(303272), ResolveTypeFromHandle(GetTypeHandleFromToken(16777226)))
                AddDataColumn(.Columns, StringResources2.StringTable.GetMessageText(420342), ResolveTypeFromHandle(GetTypeHandleFromToken(16777325)))
                AddDataColumn(.Columns, StringResources2.StringTable.GetMessageText(420372), ResolveTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777325)))

                ' The qualification catalogue is read before any IndexOf lookup. Staff
                ' qualifications whose key is not in the catalogue (IndexOf returns -1) are
                ' skipped.
                _comodSerialise.ReadQualifications(Nothing, False, True, True)

                dictQuals = New APIDictionaryList(Of String, Qualification)()
                If mOrig.SiteInfo.ContainsKey(msSiteName) Then
                    dictQuals = mOrig.SiteInfo(msSiteName).Qualifications
                End If

                ' lstAddedQuals records the names already shown. This site's rows are all added,
                ' even when two keys map to the same name. The bureau loop below adds a
                ' qualification only if its name is not yet recorded. For example, a name held
                ' both here and at another of the staff member's sites appears once, with this
                ' site's values.
                lstAddedQuals = New List(Of String)()
                If dictQuals IsNot Nothing Then
                    For iKey = 0 To dictQuals.Count - 1
                        sKey = dictQuals.Keys(iKey)
                        iQual = _comodFiles.Qualification.IndexOf(sKey)
                        If iQual <> -1 Then
                            oAttained = DBNull.Value
                            oExpiry = DBNull.Value
                            If dictQuals(sKey).Attained.Set Then
                                oAttained = dictQuals(sKey).Attained.Value
                            End If
                            If dictQuals(sKey).Expiry.Set Then
                                oExpiry = dictQuals(sKey).Expiry.Value
                            End If
                            AddDataRow(.Rows, New Object() {_comodFiles.Qualification(iQual).InternalCode, _comodFiles.Qualification(iQual).Name, oAttained, oExpiry})
                            If Not lstAddedQuals.Contains(_comodFiles.Qualification(iQual).Name) Then
                                lstAddedQuals.Add(_comodFiles.Qualification(iQual).Name)
                            End If
                        End If
                    Next
                End If

                ' At the bureau location, qualifications from every site in mOrig.Sites that has a
                ' SiteInfo entry are merged in by name.
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    For iSiteQual = 0 To GetUniqueListCount(mOrig.Sites) - 1
                        dictSiteQuals = New APIDictionaryList(Of String, Qualification)()
                        If mOrig.SiteInfo.ContainsKey(CStr(ToStringValue(mOrig.Sites(iSiteQual)))) Then
                            dictSiteQuals = mOrig.SiteInfo(CStr(ToStringValue(mOrig.Sites(iSiteQual)))).Qualifications
                            For iSiteKey = 0 To GetQualificationCount(dictSiteQuals) - 1
                                sSiteQualKey = dictSiteQuals.Keys(iSiteKey)
                                iSiteQualIdx = _comodFiles.Qualification.IndexOf(sSiteQualKey)
                                If iSiteQualIdx <> -1 Then
                                    If Not lstAddedQuals.Contains(_comodFiles.Qualification(iSiteQualIdx).Name) Then
                                        oSiteAttained = DBNull.Value
                                        oSiteExpiry = DBNull.Value
                                        If dictSiteQuals(sSiteQualKey).Attained.Set Then
                                            oSiteAttained = dictSiteQuals(sSiteQualKey).Attained.Value
                                        End If
                                        If dictSiteQuals(sSiteQualKey).Expiry.Set Then
                                            oSiteExpiry = dictSiteQuals(sSiteQualKey).Expiry.Value
                                        End If
                                        AddDataRow(.Rows, New Object() {_comodFiles.Qualification(iSiteQualIdx).InternalCode, _comodFiles.Qualification(iSiteQualIdx).Name, oSiteAttained, oSiteExpiry})
                                        lstAddedQuals.Add(_comodFiles.Qualification(iSiteQualIdx).Name)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            End With

            ' The table is bound to the grid. Columns 1 to 3 get fixed widths, column 1 is made
            ' non-editable and column 0 is hidden. Selection works by whole row, and the focused
            ' cell uses the selection highlight colour with white text.
            SetGridDataSource(GetQualificationsGrid(Me), dtQualifications)
            SetColumnWidth(GetGridColumnAt(GetGridColumns(GetQualificationsGrid(Me)), 1), 240)
            SetColumnWidth(GetGridColumnAt(GetGridColumns(GetQualificationsGrid(Me)), 2), 100)
            SetColumnWidth(GetGridColumnAt(GetGridColumns(grdQualifications), 3), 100)
            SetRowColAllowEditing(DirectCast(GetQualificationsGrid(Me), C1FlexGridBase).Cols(1), False)
            SetRowColVisible(GetGridColumnAt(GetGridColumns(GetQualificationsGrid(Me)), 0), False)
            SetGridSelectionMode(grdQualifications, SelectionModeEnum.Row)

            oFocusStyle = GetCellStyleFocus(DirectCast(grdQualifications, C1FlexGridBase).Styles)
            SetCellBackColor(oFocusStyle, GetSelectionHighlightColor())
            SetCellForeColor(oFocusStyle, Color.White)

            ' Colours are applied per qualification row, starting at row 1 to skip the header row
            ' at 0. The value in the column named by resource 303272, the second table column,
            ' picks the fore and back colours written into that row's own style.
            For iGridRow = 1 To GetGridRowCount(GetFlexGridRows(GetQualificationsGrid(Me))) - 1
                _comodFiles.Colours.GetQualificationColours(DirectCast(GetQualificationsGrid(Me), C1FlexGridBase).Rows(iGridRow)(CStr(ResolveControlIndex(303272))).ToString(), DirectCast(GetRowColStyleNew(GetGridRowAt(DirectCast(GetQualificationsGrid(Me), C1FlexGridBase).Rows, iGridRow)), CellStyle).ForeColor, DirectCast(GetRowColStyleNew(GetGridRowAt(DirectCast(grdQualifications, C1FlexGridBase).Rows, iGridRow)), CellStyle).BackColor)
            Next
        End If

        ' The log book check reflects UseLogBook and is shown only when the current pay group uses
        ' the travel log. There it is editable unless only extended editing is allowed.
        DirectCast(GetUseLogBookCheckBox(Me), CheckBox).Checked = mOrig.UseLogBook
        SetControlEnabled(GetUseLogBookCheckBox(Me), True)
        If _comodFiles.Groups.Current.UsesTravelLog Then
            chkUseLogBook.Visible = True
            SetControlEnabled(GetUseLogBookCheckBox(Me), Not mbCanOnlyEditStaffExt)
        Else
            SetControlVisible(GetUseLogBookCheckBox(Me), False)
        End If

        ' Accruals load last, after all visibility and enabling decisions. ForceReEnableControls
        ' then runs again before the form is skinned, fitted to the screen and centred on its
        ' parent.
        SetNumericValue(GetAvgWeeklyHoursBox(Me), New Decimal(mOrig.AvgWeeklyHrs))
        LoadAccruals(False)
        _comodLockForm.ForceReEnableControls(Me)
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Me.CenterToParent()
    End Sub

End Class
End Namespace
