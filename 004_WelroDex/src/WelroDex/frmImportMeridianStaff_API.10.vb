' Imports the staff rows the user ticked in the list view into the payroll setup, one mapped site
' at a time. ImportStaffFromFile walks the site list and reads each site's current staff through
' _comodSerialise.ReadStaff. It asks BuildImportRows to turn the ticked rows belonging to that
' site into string arrays, loads the site's pay groups, and hands the rows to
' AddStaffMember_NewTABS together with the shared counts, delete list and error text used in the
' final summary. After the loop it offers deletions, reports totals, may open an accruals import
' for TABS and PAY2G2, uploads the bulk import audit and closes the form. BuildImportRows lays out
' its array slots one way for FLAREHR, another for ASCENDER, and a third for all other payroll
' formats.
Imports WelroDex.MessageBox

Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import in one pass and ends by closing the form. A site whose staff cannot be
    ''' read is skipped without a message. A False result from AddStaffMember_NewTABS stops the
    ''' remaining sites, but the summary, the deletion dialog and the accruals step still run.
    ''' </summary>
    Private Sub ImportStaffFromFile(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim nAddedCount As Integer
        Dim nUpdatedCount As Integer
        Dim oDeletes As List(Of frmImportDelete_API.delInfo)
        Dim lSiteList As List(Of String)
        Dim sErrors As String = ""
        Dim sMessage As String = ""
        Dim i As Integer
        Dim MainCount As Integer
        Dim lMeridianAPIStaff As ObsaTo.Core.StaffList
        Dim lMeridianStaff As ObsaTo.Core.StaffList
        Dim lSites As List(Of String())
        Dim nOurSite As Integer
        Dim iExSite As Integer
        Dim oImportAccruals As frmNewLookImportAccruals
        Dim oImportAccruals_Old As frmImportAccruals
        Dim sBatch As String = ""

        nAddedCount = 0
        nUpdatedCount = 0
        oDeletes = New List(Of frmImportDelete_API.delInfo)

        ' The default site list comes from the store mappings of the current payroll format.
        lSiteList = _comodFiles.GlobalSettings.GetSiteListFromStoreMappings(_softwareSettings.PayrollFormat)

        ' For FLAREHR and ASCENDER the store-mapping list is discarded and replaced by the keys of
        ' SiteCompanyFiles, so these formats import only sites that have a company file entry.
        If _softwareSettings.PayrollFormat = enmPayrollFormat.FLAREHR OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.ASCENDER Then
            lSiteList.Clear()

            For i = 0 To SiteCompanyFiles.Keys.Count - 1
                lSiteList.Add(SiteCompanyFiles.Keys(i))
            Next
        End If

        ' With no sites the progress bar is left untouched and the loop does nothing. The user
        ' then goes straight to the summary, which shows the fallback message because every count
        ' is zero.
        If lSiteList.Count > 0 Then
            pbEmployees.Value = 0
            pbEmployees.Visible = True
            pbEmployees.Maximum = lSiteList.Count
        End If

        sErrors = ""

        For MainCount = 0 To lSiteList.Count - 1
            ' DoEvents lets the form repaint between sites. The bar shows the index of the site
            ' being processed, so with three sites it reads 0, 1 and 2 against a maximum of 3, and
            ' it is hidden before reaching the end.
            Application.DoEvents()

            'Update the progress bar
            pbEmployees.Value = MainCount

            ' Both staff lists are created fresh for each site, so staff read for a previous site
            ' take no part in this site's matching.
            lMeridianAPIStaff = New ObsaTo.Core.StaffList
            lMeridianStaff = New ObsaTo.Core.StaffList

            Dim bStaffChanged As Boolean = False
            Dim oStaffExt As clStaffExt = Nothing

            'Read all staff for a site
            If _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments,
                                          False,
                                          lSiteList(MainCount),
                                          Nothing,
                                          lMeridianAPIStaff,
                                          lMeridianStaff,
                                          False,
                                          False,
                                          bStaffChanged,
                                          False,
                                          False,
                                          False,
                                          True,
                                          oStaffExt,
                                          False) = False Then
                ' A failed read skips only this site, and nothing is added to sErrors for it.
                Continue For
            End If

            ' The second list filled by ReadStaff is the one used to match ticked rows to existing
            ' staff for this site.
            lSites = BuildImportRows(lSiteList(MainCount), lMeridianStaff)

            ' Pay groups are loaded only when the site exists in GarviDex.Sites. Otherwise the pay
            ' groups and _selectedPayGroup keep whatever the previous site or earlier code left.
            nOurSite = _comodFiles.GarviDex.Sites.IndexOf(lSiteList(MainCount))

            If nOurSite <> -1 Then
                sBatch = _comodFiles.GarviDex.Sites(nOurSite).PayGroupBatch

                ' A site that pays through another main site takes that main site's batch. If the
                ' main site name is not found, the site's own batch stays in sBatch.
                If _comodFiles.GarviDex.Sites(nOurSite).SeparatePayrollForMainSite <> "" Then
                    iExSite = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(nOurSite).SeparatePayrollForMainSite)
                    If iExSite <> -1 Then sBatch = _comodFiles.GarviDex.Sites(iExSite).PayGroupBatch
                End If

                ' When batches are off or the batch name is empty, the unbatched pay groups are
                ' read by passing an empty batch name.
                If _comodFiles.GarviDex.UsePayGroupBatches AndAlso sBatch <> "" Then
                    _comodSerialise.CentralisedReadPayGroups(sBatch)
                Else
                    _comodSerialise.CentralisedReadPayGroups("")
                End If

                ' The pay group selected is the one that applies at the current moment.
                _selectedPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)
            End If

            If lSites.Count > 0 Then
                ' Rows are processed only when BuildImportRows produced at least one for this
                ' site.
                If AddStaffMember_NewTABS(lMeridianAPIStaff, lMeridianStaff, lSiteList(MainCount), lSites, nAddedCount, nUpdatedCount, oDeletes, sErrors) = False Then
                    Exit For
                End If
            End If
        Next

        pbEmployees.Value = 0
        pbEmployees.Visible = False

        ' Controls are re-enabled before any of the dialogs below are shown.
        _comodLockForm.ForceReEnableControls(Nothing)

        ' The pay groups read per batch inside the loop are replaced by the unbatched set, so the
        ' last site's batch does not stay loaded.
        If _comodFiles.GarviDex.UsePayGroupBatches Then _comodSerialise.CentralisedReadPayGroups("")

        'Give the user the option to delete staff
        If oDeletes.Count > 0 Then
            ' The delete dialog receives the entries collected across all sites in one list.
            Dim oImportDelete As New frmImportDelete_API(oDeletes, _softwareSettings.PayrollFormat)
            oImportDelete.ShowDialog(Me)
        End If

        sMessage = ""

        ' The summary puts separator texts only between parts that are present. For example, 0
        ' added, 4 updated and 2 deleted gives the updated part, a separator, then the deleted
        ' part.
        If nAddedCount > 0 Then
            sMessage = sMessage & CStr(nAddedCount) & LookupByIndex(343780)
        End If

        If nUpdatedCount > 0 Then
            If sMessage <> "" Then sMessage &= LookupByIndex(343838)
            sMessage = sMessage & CStr(nUpdatedCount) & LookupByIndex(343848)
        End If

        If oDeletes.Count > 0 Then
            If sMessage <> "" Then sMessage = sMessage & LookupByIndex(125730)
            sMessage = sMessage & CStr(oDeletes.Count) & LookupByIndex(343906)
        End If

        ' When nothing was added, updated or deleted, a fixed message text is shown instead of an
        ' empty box.
        modMessageBox.Show(Me, If(sMessage = "", StringResources2.StringTable.GetMessageText(343990), sMessage), LookupByIndex(143256))

        ' Errors are shown in a second box after the summary, behind a heading text.
        If sErrors <> "" Then
            modMessageBox.Show(Me, LookupByIndex(344088) & sErrors, LookupByIndex(143256))
        End If

        ' The accruals import is offered only for TABS and PAY2G2, and only when
        ' chkBranchToAccrualImport is ticked. It reuses the file chosen in ofdMain.
        If _softwareSettings.PayrollFormat = enmPayrollFormat.TABS OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.PAY2G2 Then
            If chkBranchToAccrualImport.Checked Then
                ' CaptureInProgress chooses between frmNewLookImportAccruals and
                ' frmImportAccruals. Both get the same arguments and file name, and each is shown
                ' only if it is not already disposed after construction.
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    oImportAccruals = New frmNewLookImportAccruals(_canEditStaff, True, _softwareSettings, _globalSettings, Me)
                    oImportAccruals.txtFileToImport.Text = ofdMain.FileName

                    If Not oImportAccruals.IsDisposed Then
                        oImportAccruals.Enabled = True
                        oImportAccruals.ShowDialog(Me)
                    End If
                Else
                    oImportAccruals_Old = New frmImportAccruals(_canEditStaff, True, _softwareSettings, _globalSettings, Me)
                    oImportAccruals_Old.txtFileToImport.Text = ofdMain.FileName

                    If Not oImportAccruals_Old.IsDisposed Then
                        oImportAccruals_Old.Enabled = True
                        oImportAccruals_Old.ShowDialog(Me)
                    End If
                End If
            End If
        End If

        ' Audit upload errors are swallowed, so a failed upload cannot stop the form from closing.
        Try
            If _bulkImportAudit IsNot Nothing Then
                'Set the process finished date
                _bulkImportAudit.ProcessFinished = Now
                _bulkImportAudit.UpLoadFile()
            End If
        Catch ex As Exception
            'Don't do anything
        End Try

        ' For TABS the imported file is sent to the recycle bin after the import, and any failure
        ' there is ignored.
        If _softwareSettings.PayrollFormat = enmPayrollFormat.TABS Then
            Try
                My.Computer.FileSystem.DeleteFile(ofdMain.FileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            Catch ex As Exception
            End Try
        End If

        ' Close is reached on every path, including when AddStaffMember_NewTABS stopped the loop
        ' early.
        Close()
    End Sub

    ''' <summary>
    ''' Returns one string array for each ticked list view row that belongs to the site
    ''' sColumnToOutput, using lMeridianAPIStaff to find the staff record matching each row. Each
    ''' array is newly allocated inside the loop, so rows in lSites never share storage. An empty
    ''' result makes the caller skip the site.
    ''' </summary>
    Private Function BuildImportRows(ByVal sColumnToOutput As String, ByVal lMeridianAPIStaff As ObsaTo.Core.StaffList) As List(Of String())
        Dim lSites As New List(Of String())
        Dim i As Integer
        Dim j As Integer

        ' Only ticked rows are considered.
        For i = 0 To lvwStaff.CheckedItems.Count - 1
            'Is it for the site in file
            Dim sData As String = ""
            ' For FLAREHR and ASCENDER rows, the Tag holds the external payroll code as text. A
            ' StaffRecord2 tag leaves sData empty, so the payroll code for other formats starts
            ' empty.
            If (TypeOf (lvwStaff.CheckedItems(i).Tag) Is StaffRecord2) = False Then
                sData = lvwStaff.CheckedItems(i).Tag
            End If

            Dim sMeridianPayrollCode As String = sData
            Dim sStaffsIPN As String = ""

            ' The default layout has 16 slots, 0 to 15, and the FLAREHR and ASCENDER branches
            ' enlarge it.
            Dim sCustom(15) As String

            If _softwareSettings.PayrollFormat = enmPayrollFormat.FLAREHR Then
                ReDim sCustom(16)
                ' The row's site is found by the full site name shown in the second column.
                Dim sSiteIndex As String = _comodFiles.GarviDex.Sites.IndexOfFullSiteName(lvwStaff.CheckedItems(i).SubItems(1).Text)
                If sSiteIndex <> -1 Then
                    ' A site paid through a main site is replaced by that main site, so the
                    ' payroll code is looked up among the main site's staff. If the main site is
                    ' missing, the index becomes -1 and no lookup happens.
                    If _comodFiles.GarviDex.Sites(sSiteIndex).SeparatePayrollForMainSite <> "" Then
                        sSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(sSiteIndex).SeparatePayrollForMainSite)
                    End If
                End If

                Dim bFound As Boolean = False

                If sSiteIndex <> -1 Then
                    Dim nStaffIndex As Integer = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(lMeridianAPIStaff, sMeridianPayrollCode, _comodFiles.GarviDex.Sites(sSiteIndex).SiteName, True, False, False)

                    ' A match counts only when the index is in range and the staff member is
                    ' attached to the site being built. The payroll code slot then takes the staff
                    ' member's first site, and the IPN slot takes the staff code.
                    If nStaffIndex <> -1 AndAlso nStaffIndex < lMeridianAPIStaff.Items.Count AndAlso lMeridianAPIStaff.Items(nStaffIndex).Sites.Contains(sColumnToOutput) Then
                        sMeridianPayrollCode = lMeridianAPIStaff.Items(nStaffIndex).Sites(0)
                        sStaffsIPN = lMeridianAPIStaff.Items(nStaffIndex).Code
                        bFound = True
                    End If
                End If

                ' A row is kept when its tag equals this site, or when the matched staff member
                ' belongs to this site but lists a different site first. For example, staff with
                ' sites A then B gives a row when building B, because sMeridianPayrollCode becomes
                ' A.
                If lvwStaff.CheckedItems(i).Tag = sColumnToOutput OrElse (bFound AndAlso sMeridianPayrollCode <> sColumnToOutput) Then
                    sCustom(0) = lvwStaff.CheckedItems(i).Text
                    sCustom(1) = lvwStaff.CheckedItems(i).SubItems(1).Text
                    sCustom(2) = lvwStaff.CheckedItems(i).SubItems(2).Text

                    ' Slots 3 and 4 take columns 4 and 3 in swapped order, and slots 5 to 8 take
                    ' columns 9, 5, 10 and 11, so slot order does not follow column order.
                    sCustom(3) = lvwStaff.CheckedItems(i).SubItems(4).Text

                    sCustom(4) = lvwStaff.CheckedItems(i).SubItems(3).Text

                    sCustom(5) = lvwStaff.CheckedItems(i).SubItems(9).Text

                    sCustom(6) = lvwStaff.CheckedItems(i).SubItems(5).Text

                    sCustom(7) = lvwStaff.CheckedItems(i).SubItems(10).Text
                    sCustom(8) = lvwStaff.CheckedItems(i).SubItems(11).Text

                    ' Slots 9 and 10 are always blank for FLAREHR.
                    sCustom(9) = ""
                    sCustom(10) = ""

                    sCustom(11) = lvwStaff.CheckedItems(i).SubItems(7).Text
                    sCustom(12) = sMeridianPayrollCode
                    sCustom(13) = sStaffsIPN
                    sCustom(14) = lvwStaff.CheckedItems(i).SubItems(8).Text
                    sCustom(15) = lvwStaff.CheckedItems(i).SubItems(6).Text
                    sCustom(16) = lvwStaff.CheckedItems(i).SubItems(12).Text

                    lSites.Add(sCustom)
                End If

            ElseIf _softwareSettings.PayrollFormat = enmPayrollFormat.ASCENDER Then
                Dim nOurSite As Integer

                ' ASCENDER rows have 18 fixed slots followed by one slot per rate column and one
                ' per boolean column. With 2 rate columns and 1 boolean column the array has 21
                ' slots, 0 to 20.
                ReDim sCustom(17 + RateColumnNames.Count + BooleanColumnNames.Count)

                ' The lookup site is taken straight from the third column's text, with no
                ' main-site redirection.
                nOurSite = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(lMeridianAPIStaff, sMeridianPayrollCode, lvwStaff.CheckedItems(i).SubItems(2).Text, True, False, False)

                Dim bFound As Boolean = False

                If nOurSite <> -1 AndAlso nOurSite < lMeridianAPIStaff.Items.Count AndAlso lMeridianAPIStaff.Items(nOurSite).Sites.Contains(sColumnToOutput) Then
                    sMeridianPayrollCode = lMeridianAPIStaff.Items(nOurSite).Sites(0)
                    sStaffsIPN = lMeridianAPIStaff.Items(nOurSite).Code
                    bFound = True
                End If

                If lvwStaff.CheckedItems(i).Tag = sColumnToOutput OrElse (bFound AndAlso sMeridianPayrollCode <> sColumnToOutput) Then
                    ' nCode of -1 shifts columns down by one against the FLAREHR layout: slot 5
                    ' reads column 9, slot 8 column 10, slot 11 column 7, slot 14 column 8 and
                    ' slot 16 column 11. Slots 7, 9 and 10 are blank, and slot 17 is never set.
                    Dim nCode As Integer = -1

                    sCustom(0) = lvwStaff.CheckedItems(i).Text
                    sCustom(1) = lvwStaff.CheckedItems(i).SubItems(1).Text
                    sCustom(2) = lvwStaff.CheckedItems(i).SubItems(2).Text
                    sCustom(3) = lvwStaff.CheckedItems(i).SubItems(4).Text
                    sCustom(4) = lvwStaff.CheckedItems(i).SubItems(3).Text
                    sCustom(5) = lvwStaff.CheckedItems(i).SubItems(10 + nCode).Text
                    sCustom(6) = lvwStaff.CheckedItems(i).SubItems(5).Text
                    sCustom(7) = ""
                    sCustom(8) = lvwStaff.CheckedItems(i).SubItems(11 + nCode).Text

                    sCustom(9) = ""
                    sCustom(10) = ""

                    sCustom(11) = lvwStaff.CheckedItems(i).SubItems(8 + nCode).Text
                    sCustom(12) = sMeridianPayrollCode
                    sCustom(13) = sStaffsIPN
                    sCustom(14) = lvwStaff.CheckedItems(i).SubItems(9 + nCode).Text
                    sCustom(15) = lvwStaff.CheckedItems(i).SubItems(6).Text
                    sCustom(16) = lvwStaff.CheckedItems(i).SubItems(12 + nCode).Text
                    'Add Custom Fields

                    Dim nStartCustomCol As Integer = 13 + nCode

                    ' Custom columns start at column 12. Rate j goes to slot 18 + j from column 12
                    ' + j, but only when the row has that column, so a short row leaves the slot
                    ' unset.
                    For j = 0 To RateColumnNames.Count - 1
                        If nStartCustomCol + j <= lvwStaff.CheckedItems(i).SubItems.Count - 1 Then sCustom(18 + j) = lvwStaff.CheckedItems(i).SubItems(nStartCustomCol + j).Text
                    Next

                    ' Boolean columns follow the rate columns. With 2 rates, boolean 0 goes to
                    ' slot 20 from column 14.
                    For j = 0 To BooleanColumnNames.Count - 1
                        If nStartCustomCol + RateColumnNames.Count + j <= lvwStaff.CheckedItems(i).SubItems.Count - 1 Then sCustom(18 + RateColumnNames.Count + j) = lvwStaff.CheckedItems(i).SubItems(nStartCustomCol + RateColumnNames.Count + j).Text
                    Next

                    lSites.Add(sCustom)
                End If
            Else
                Dim oRecord As StaffRecord2

                ' In this branch the Tag is used as a StaffRecord2.
                oRecord = lvwStaff.CheckedItems(i).Tag

                'Check what the default site is
                Dim nDefaultSite As Integer = -1
                ' Staff are matched by email, and an empty email skips the lookup so the row stays
                ' unmatched.
                If oRecord.Email <> "" Then nDefaultSite = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(lMeridianAPIStaff, oRecord.Email, False)

                ' On a match, the payroll code becomes the staff member's first site and the IPN
                ' slot takes the email. The row is then kept when StaffId equals this site, or
                ' when a match lists a different site first. An unmatched row is kept only through
                ' StaffId.
                If nDefaultSite <> -1 AndAlso nDefaultSite < lMeridianAPIStaff.Items.Count AndAlso lMeridianAPIStaff.Items(nDefaultSite).Sites.Contains(sColumnToOutput) Then
                    sMeridianPayrollCode = lMeridianAPIStaff.Items(nDefaultSite).Sites(0)
                    sStaffsIPN = oRecord.Email
                End If

                'Check if the site ties
                If (oRecord.StaffId = sColumnToOutput) OrElse (sMeridianPayrollCode <> "" AndAlso sMeridianPayrollCode <> sColumnToOutput) Then
                    sCustom(0) = lvwStaff.CheckedItems(i).Text

                    For SecondCount As Integer = 1 To 7
                        sCustom(SecondCount) = lvwStaff.CheckedItems(i).SubItems(SecondCount).Text
                    Next

                    ' An unset import date, which compares equal to Nothing, gives an empty slot
                    ' instead of the default date text.
                    sCustom(8) = If(oRecord.ImportDate = Nothing, "", CStr(oRecord.ImportDate))
                    ' Slot 9 joins two message texts. The first is chosen by IsNew and the second
                    ' by IsValid, each picking between the same two texts.
                    sCustom(9) = (If(oRecord.IsNew, StringResources2.StringTable.GetMessageText(12138), StringResources2.StringTable.GetMessageText(12132))) & (If(oRecord.IsValid, StringResources2.StringTable.GetMessageText(12138), StringResources2.StringTable.GetMessageText(12132)))
                    sCustom(10) = oRecord.Role
                    sCustom(11) = oRecord.Department
                    sCustom(12) = sMeridianPayrollCode
                    sCustom(13) = sStaffsIPN
                    ' Phone and reference are filled only for TABS and PAY2G2, and other formats
                    ' get blanks.
                    If _softwareSettings.PayrollFormat = enmPayrollFormat.TABS OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.PAY2G2 Then
                        sCustom(14) = oRecord.Phone
                        sCustom(15) = oRecord.Reference
                    Else
                        sCustom(14) = ""
                        sCustom(15) = ""
                    End If

                    lSites.Add(sCustom)
                End If

            End If
        Next

        ' Rows come back in the order of the ticked items.
        Return lSites
    End Function

End Class
End Namespace
