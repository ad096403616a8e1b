' Imports an accrual file for several sites and fills the converted-data grid with one row per
' staff accrual, marking rows whose imported value differs from the current balance.
' RunAccrualImport2 first clones the form-level accrual, staff, pay group and balance state. It
' then loads the file into a C1FlexGrid to count rows per mapped site, and has each entry of
' _multiSiteImports parse the file for its site. Terminated staff are dropped, and each remaining
' accrual is compared with the balance read through GetAccrualHours. Because that comparison reads
' form-level fields, each site's data is swapped into those fields in turn, and the clones are put
' back after the summary counts go to InitializeAccrualGrid.
Option Explicit On

Imports ObsaTo
Imports WelroDex.clsGenericAccrImport
Imports System.IO

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False only when the chosen format or file extension is not handled. A failed
    ''' conversion, or a file that fails the CSV check, throws out of the method instead.
    ''' </summary>
    Private Function RunAccrualImport2() As Boolean
        Dim siteAccrualsBackup As clAccruals
        Dim staffListBackup As clStaff
        Dim payGroupBackup As clGroups.clPayGroup
        Dim balancesBackup As ObsaTo.Core.SiteAccrualBalances
        Dim accrualDateBackup As DateTime

        Dim filename As String
        Dim result As Boolean
        Dim fileExtension As String
        Dim fileFormatToUse As clsGenericAccrImport.eFormatType
        Dim importErrors As System.Collections.Generic.List(Of String)
        Dim dataFormat As Integer

        Dim lastRow As Integer
        Dim siteCountInFile As Integer
        Dim totalAccruals As Integer
        Dim totalErrors As Integer
        Dim staffWithAccruals As Integer
        Dim staffWithoutAccruals As Integer
        Dim terminatedStaff As Integer

        Dim locationCounts As System.Collections.Generic.SortedList(Of String, Integer)
        Dim siteRowCounts As System.Collections.Generic.SortedList(Of String, Integer)
        Dim siteRowsWithValues As System.Collections.Generic.SortedList(Of String, Integer)
        Dim siteAccrualCounts As System.Collections.Generic.SortedList(Of String, Integer)

        Dim tempFilenamePrefix As String
        Dim tempFilename As String
        Dim errorString As String

        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim col As Integer
        Dim row As Integer
        Dim cellValue As Object
        Dim location As String
        Dim prefix As String
        Dim siteName As String
        Dim mappingIndex As Integer

        Dim missingSites As System.Collections.Generic.List(Of String)
        Dim siteFullNames As System.Collections.Generic.SortedList(Of String, String)
        Dim siteIndex As Integer
        Dim allSitesIndex As Integer

        Dim batchId As String
        Dim siteCode As String
        Dim fileMapping As clsGenericAccrImport.clsFileMapping
        Dim accrualInfo As System.Collections.Generic.SortedList(Of String, System.Collections.Generic.List(Of clsGenericAccrImport.clsGenericAccrualInfo))
        Dim terminatedCodes As System.Collections.Generic.List(Of Object)
        Dim i As Integer
        Dim j As Integer
        Dim errIdx As Integer
        Dim errorLine As String
        Dim staffIndex As Integer
        Dim staffRow As Integer
        Dim accrualRow As Integer
        Dim hasAccrual As Boolean
        Dim matchedSite As Integer
        Dim siteIdx As Integer
        Dim staffIdx As Integer
        Dim accrualCode As String
        Dim payGroupName As String
        Dim groupIdx As Integer
        Dim accrualIdx As Integer
        Dim currentHours As Double
        Dim currentMinutes As Integer
        Dim importMinutes As Integer
        Dim lastProcessedDate As DateTime
        Dim startDate As Nullable(Of DateTime)
        Dim startsBeforeLastPay As Nullable(Of Boolean)

        Dim msg As String
        Dim errorCount As Integer
        Dim idx As Integer

        ' Each piece of form-level state is cloned, or kept as Nothing, so the per-site loop can
        ' overwrite goAccruals, _staffList, mpayUse, _siteAccrualBalances and _accrualDate and the
        ' originals can be restored at the end.
        If goAccruals Is Nothing Then
            siteAccrualsBackup = Nothing
        Else
            siteAccrualsBackup = _comodMain.Clone(Of clAccruals)(goAccruals)
        End If

        If _staffList Is Nothing Then
            staffListBackup = Nothing
        Else
            staffListBackup = _comodMain.Clone(Of clStaff)(_staffList)
        End If

        If mpayUse Is Nothing Then
            payGroupBackup = Nothing
        Else
            payGroupBackup = _comodMain.Clone(Of clGroups.clPayGroup)(mpayUse)
        End If

        If _siteAccrualBalances Is Nothing Then
            balancesBackup = Nothing
        Else
            balancesBackup = _comodMain.Clone(Of ObsaTo.Core.SiteAccrualBalances)(_siteAccrualBalances)
        End If

        accrualDateBackup = _accrualDate
        filename = txtFileToImport.Text
        result = True
        ' The extension is upper-cased, so comparisons with the string-table values ignore the
        ' case of the file name.
        fileExtension = My.Computer.FileSystem.GetFileInfo(txtFileToImport.Text).Extension.ToUpper()
        importErrors = New System.Collections.Generic.List(Of String)

        dataFormat = CInt(GetCboDataFormat(Me).SelectedValue / 1000)
        lastRow = 0
        siteCountInFile = 0
        totalAccruals = 0
        totalErrors = 0
        staffWithAccruals = 0
        staffWithoutAccruals = 0
        terminatedStaff = 0
        locationCounts = New System.Collections.Generic.SortedList(Of String, Integer)
        siteRowCounts = New System.Collections.Generic.SortedList(Of String, Integer)
        siteRowsWithValues = New System.Collections.Generic.SortedList(Of String, Integer)
        siteAccrualCounts = New System.Collections.Generic.SortedList(Of String, Integer)
        UctGridConvertedData.usrRows.Clear()
        ' The grid starts with six columns. The seventh text column, 50 wide, is added only when
        ' exactly six exist, so repeated imports do not add it again; it receives each row's full
        ' site name.
        If UctGridConvertedData.usrColumns.Count = 6 Then
            UctGridConvertedData.usrColumns.Add(50, Global.StringTable.StringTable.GetMessageText(320590), uctGrid.enumType.TEXT, True, Nothing, Nothing)
        End If

        ' Only format 6 with one of two extensions held in the string table is imported. Anything
        ' else goes to the Else branch, which shows a message and returns False.
        If dataFormat = 6 AndAlso (fileExtension = Global.StringTable.StringTable.GetMessageText(312498) OrElse fileExtension = Global.StringTable.StringTable.GetMessageText(312536)) Then

            ' The prefix keeps the path through the last occurrence of the delimiter from string
            ' 17466. The remaining name gets the marker from string 312180 put in front, so the
            ' converted file has a new name under the same prefix.
            tempFilenamePrefix = Mid(txtFileToImport.Text, 1, InStrRev(txtFileToImport.Text, Global.StringTable.StringTable.GetMessageText(17466)))
            tempFilename = Mid(txtFileToImport.Text, InStrRev(txtFileToImport.Text, Global.StringTable.StringTable.GetMessageText(17466)) + 1)
            tempFilename = Global.StringTable.StringTable.GetMessageText(312180) & tempFilename
            tempFilename = tempFilenamePrefix & tempFilename
            errorString = ""

            'Check need to convert TABS file to dataSource file format
            If fileExtension = Global.StringTable.StringTable.GetMessageText(312498) Then
                ' A file with the first extension is converted first. On success, later steps read
                ' the converted file instead of the original; on failure, the converter's error
                ' text is thrown.
                If clsGenericAccrImport.MakeCSVGuildFromTABS(Me, txtFileToImport.Text, tempFilename, errorString) = True Then
                    filename = tempFilename
                    Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(333584) & tempFilename & Global.StringTable.StringTable.GetMessageText(312314), MsgBoxStyle.OkOnly, Nothing)
                Else
                    Throw New System.Exception(errorString & Global.StringTable.StringTable.GetMessageText(312344))
                End If
            End If

            ' Both a converted file and a file already in the second extension must pass the CSV
            ' check.
            If Not clsGenericAccrImport.ValidFileFormat(filename, clsGenericAccrImport.eFileFormatType.CSV) Then
                Throw New System.Exception(txtFileToImport.Text & Global.StringTable.StringTable.GetMessageText(333694))
            End If

            grid = New C1.Win.C1FlexGrid.C1FlexGrid
            ' With no fixed rows or columns, row 0 holds the header line as ordinary data. Its
            ' cells become column names so later lookups can address columns by header text, and
            ' the data loops start at row 1, which makes lastRow the number of data rows.
            grid.Rows.Fixed = 0
            grid.Cols.Fixed = 0
            grid.LoadGrid(filename, C1.Win.C1FlexGrid.FileFormatEnum.TextComma)
            lastRow = grid.Rows.Count - 1

            If lastRow > 0 Then
                For col = 0 To grid.Cols.Count - 1
                    grid.Cols(col).Name = CStr(grid(0, col))
                Next
            End If

            ' Per-site row counts are gathered only for the TABS payroll format. For other formats
            ' siteRowCounts stays empty, so every site in the loop below is recorded as missing
            ' and skipped.
            If _garviDexSettings.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                For row = 1 To grid.Rows.Count - 1
                    If grid(row, 0) Is Nothing Then
                        cellValue = ""
                    Else
                        ' Reads the member named by string 25192 from the first cell through late
                        ' binding. An empty cell gives an empty location.
                        cellValue = CallByName(grid(row, 0), Global.StringTable.StringTable.GetMessageText(25192), CallType.Get)
                    End If
                    location = CStr(cellValue)
                    prefix = ""
                    siteName = ""

                    ' A location with exactly one delimiter is split, so A, delimiter, B gives
                    ' location A and prefix B. With two or more delimiters the prefix stays empty
                    ' and Replace joins the pieces, so A, delimiter, B, delimiter, C becomes ABC.
                    If Split(location, Global.StringTable.StringTable.GetMessageText(12144)).Length = 2 Then
                        prefix = Split(location, Global.StringTable.StringTable.GetMessageText(12144))(1)
                        location = Split(location, Global.StringTable.StringTable.GetMessageText(12144))(0)
                    End If
                    location = Replace(location, Global.StringTable.StringTable.GetMessageText(12144), "")

                    ' The first store mapping that matches both location and prefix names the
                    ' site. Rows with no match add nothing to any count.
                    For mappingIndex = 0 To _globalSettings.StoreMapping.Count - 1
                        If _globalSettings.StoreMapping(mappingIndex).MeridianLocation = location And _globalSettings.StoreMapping(mappingIndex).Prefix = prefix Then
                            siteName = _globalSettings.StoreMapping(mappingIndex).SiteName
                            Exit For
                        End If
                    Next

                    If siteName <> "" Then
                        If Not siteRowCounts.ContainsKey(siteName) Then
                            siteRowCounts.Add(siteName, 0)
                        End If
                        If Not siteRowsWithValues.ContainsKey(siteName) Then
                            siteRowsWithValues.Add(siteName, 0)
                        End If

                        ' A row counts as having values when either named column is nonzero. If a
                        ' column is missing or a cell cannot be compared, the exception is
                        ' swallowed and the row still counts in siteRowCounts.
                        Try
                            If grid(row, Global.StringTable.StringTable.GetMessageText(333744)) <> 0 Or grid(row, Global.StringTable.StringTable.GetMessageText(333762)) <> 0 Then
                                siteRowsWithValues(siteName) += 1
                            End If
                        Catch ex As Exception
                        End Try

                        siteRowCounts(siteName) += 1
                        If Not locationCounts.ContainsKey(location) Then
                            locationCounts.Add(location, 0)
                        End If
                        locationCounts(location) += 1
                    End If
                Next
                siteCountInFile = siteRowCounts.Count
            End If

            missingSites = New System.Collections.Generic.List(Of String)
            For siteIndex = 0 To siteRowCounts.Count - 1
                If Not _multiSiteImports.ContainsKey(siteRowCounts.Keys(siteIndex)) Then
                    missingSites.Add(siteRowCounts.Keys(siteIndex))
                End If
            Next

            ' Maps each short site name to its full name for messages. SortedList.Add throws if
            ' two configured sites share a SiteName.
            siteFullNames = New System.Collections.Generic.SortedList(Of String, String)
            For allSitesIndex = 0 To _garviDexSettings.Sites.Count - 1
                siteFullNames.Add(_garviDexSettings.Sites(allSitesIndex).SiteName, _garviDexSettings.Sites(allSitesIndex).FullSiteName)
            Next

            Me.Cursor = Cursors.WaitCursor
            missingSites.Clear()

            ' Each configured multi-site import is processed on its own. Result is reset per site,
            ' so one empty site does not stop later sites from filling the grid.
            For Each siteImport As clImportAccruals.clMultiSiteAccImport In _multiSiteImports.Values
                result = True
                batchId = siteImport.PayGroupBatchID
                siteCode = siteImport.SiteCode

                ' A site with no rows in the file is listed by full name, or by code when the
                ' settings have no such site, and is skipped.
                If Not siteRowCounts.ContainsKey(siteCode) Then
                    Try
                        missingSites.Add(siteFullNames(siteCode))
                    Catch ex As Exception
                        missingSites.Add(siteCode)
                    End Try
                    Continue For
                End If

                ' The mapping is looked up by format and batch. GetInfoforSite then fills
                ' GenericImport's AccrualInfo, keyed by staff, and its ErrorList, and DoEvents
                ' lets the form repaint between sites.
                fileMapping = Helpers.ImportHelpers.LookupAccrualMapping(CType(CInt(GetCboDataFormat(Me).SelectedValue \ 1000), modEnums.enmPayrollFormat), batchId)
                siteImport.GetInfoforSite(fileFormatToUse, _garviDexSettings, _globalSettings, filename, fileMapping, batchId, siteCode)
                Application.DoEvents()

                totalErrors += siteImport.GenericImport.ErrorList.Count
                totalAccruals += siteImport.GenericImport.AccrualInfo.Count

                If Not siteAccrualCounts.ContainsKey(siteCode) Then
                    siteAccrualCounts.Add(siteCode, 0)
                End If

                ' Counts staff with at least one nonzero accrual for this site. Only the number of
                ' keys in siteAccrualCounts, one per site that reached this point, is passed to
                ' InitializeAccrualGrid.
                For i = 0 To siteImport.GenericImport.AccrualInfo.Count - 1
                    For j = 0 To siteImport.GenericImport.AccrualInfo.Values(i).Count - 1
                        If siteImport.GenericImport.AccrualInfo.Values(i)(j).AccrualValue <> 0 Then
                            siteAccrualCounts(siteCode) += 1
                            Exit For
                        End If
                    Next
                Next

                If siteImport.GenericImport.ErrorList.Count > 0 Then
                    For errIdx = 0 To siteImport.GenericImport.ErrorList.Count - 1
                        ' Each error is prefixed with the site's full name, so the combined
                        ' message shows which site it came from.
                        errorLine = siteFullNames(siteCode)
                        errorLine = errorLine & siteImport.GenericImport.ErrorList(errIdx)
                        importErrors.Add(errorLine)
                    Next
                End If

                accrualInfo = siteImport.GenericImport.AccrualInfo
                ' Terminated codes are collected in one pass and removed from AccrualInfo
                ' afterwards, because removing keys while enumerating Keys would throw. Codes are
                ' deduplicated, so terminatedStaff counts each code once.
                terminatedCodes = New System.Collections.Generic.List(Of Object)

                For Each staffKey As String In accrualInfo.Keys
                    staffIndex = FindStaffIndex(siteImport.StaffList, staffKey, True)
                    If siteImport.StaffList(staffIndex).IsTerminated Then
                        If Not terminatedCodes.Contains(siteImport.StaffList(staffIndex).Code) Then
                            terminatedCodes.Add(siteImport.StaffList(staffIndex).Code)
                        End If
                    End If
                Next

                terminatedStaff += terminatedCodes.Count

                For Each code As Object In terminatedCodes
                    siteImport.GenericImport.AccrualInfo.Remove(CStr(code))
                Next

                ' Each staff entry left after the removal counts toward staffWithAccruals if any
                ' of its values is nonzero, and toward staffWithoutAccruals otherwise.
                For staffRow = 0 To siteImport.GenericImport.AccrualInfo.Count - 1
                    hasAccrual = False
                    For accrualRow = 0 To siteImport.GenericImport.AccrualInfo.Values(staffRow).Count - 1
                        If siteImport.GenericImport.AccrualInfo.Values(staffRow)(accrualRow).AccrualValue <> 0 Then
                            hasAccrual = True
                            Exit For
                        End If
                    Next
                    If hasAccrual Then
                        staffWithAccruals += 1
                    Else
                        staffWithoutAccruals += 1
                    End If
                Next

                ' A site reaches the grid only when at least one staff entry survives. The grid
                ' stays disabled while rows are added.
                result = result And siteImport.GenericImport.AccrualInfo.Count > 0
                UctGridConvertedData.Enabled = False

                If result Then
                    ' The import's site code must match a configured SiteName; otherwise none of
                    ' its rows are shown.
                    matchedSite = -1
                    For siteIdx = 0 To _garviDexSettings.Sites.Count - 1
                        If _garviDexSettings.Sites(siteIdx).SiteName = siteImport.SiteCode Then
                            matchedSite = siteIdx
                            Exit For
                        End If
                    Next

                    If matchedSite >= 0 Then
                        ' Swaps this site's data into the form-level fields that GetAccrualHours
                        ' and the pay group lookup read. The backups put the originals back at the
                        ' end.
                        goAccruals = siteImport.SiteAccruals
                        _staffList = siteImport.StaffList
                        mpayUse = siteImport.PayGroupsForBatch
                        _siteAccrualBalances = siteImport.APIBalances
                        _accrualDate = siteImport.APIEndDateOfLastTSProcessed

                        For Each staffKey As String In siteImport.GenericImport.AccrualInfo.Keys
                            ' Staff not found in the site's list, which gives a negative index,
                            ' add no rows.
                            staffIdx = FindStaffIndex(siteImport.StaffList, staffKey, False)
                            If staffIdx >= 0 Then
                                For Each accrualItem As clsGenericAccrImport.clsGenericAccrualInfo In accrualInfo(staffKey)
                                    ' The mapped database code is used first. When it is empty,
                                    ' the item's BridaToAccrualCode is taken only if the staff
                                    ' member's pay group in mpayUse defines an accrual with that
                                    ' name; items still without a code add no row.
                                    accrualCode = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, accrualItem.FileAccrualtext, _garviDexSettings.Sites(matchedSite).PayGroupBatch, msSiteName, _garviDexSettings.Sites(matchedSite).SeparatePayrollForMainSite)

                                    If accrualCode = "" Then
                                        payGroupName = _staffList(staffIdx).PayGroup
                                        For groupIdx = 0 To mpayUse.Groups.Count - 1
                                            If mpayUse.Groups(groupIdx).Name = payGroupName Then
                                                For accrualIdx = 0 To mpayUse.Groups(groupIdx).Accruals.Count - 1
                                                    If mpayUse.Groups(groupIdx).Accruals(accrualIdx).Name = accrualItem.BridaToAccrualCode Then
                                                        accrualCode = accrualItem.BridaToAccrualCode
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If

                                    If accrualCode <> "" Then
                                        If accrualItem.StartDate.HasValue Then
                                            lastProcessedDate = siteImport.SiteAccruals.EndDateOfLastTSProcessed
                                            startDate = accrualItem.StartDate
                                            startsBeforeLastPay = lastProcessedDate > startDate
                                        End If

                                        ' Balances are compared in whole minutes, and a row is
                                        ' flagged True only when they differ by more than one
                                        ' minute. A current 7.5 hours is 450; an import of 7.52
                                        ' gives 451 and is not flagged, while 7.55 gives 453 and
                                        ' is flagged.
                                        currentHours = GetAccrualHours(_staffList, _siteAccrualBalances, accrualCode, staffIdx)
                                        currentMinutes = CInt(currentHours * 60)
                                        importMinutes = CInt(accrualItem.AccrualValue * 60)

                                        If currentMinutes <> importMinutes And Math.Abs(currentMinutes - importMinutes) > 1 Then
                                            ' Row values follow the column order: flag, surname,
                                            ' first name, accrual code, current hours, imported
                                            ' value, full site name.
                                            UctGridConvertedData.usrRows.Add(siteImport.SiteCode, New Object() {True, siteImport.StaffList(staffIdx).Surname, siteImport.StaffList(staffIdx).FirstName, accrualCode, currentHours, accrualItem.AccrualValue, _garviDexSettings.Sites(matchedSite).FullSiteName})
                                        Else
                                            UctGridConvertedData.usrRows.Add(siteImport.SiteCode, New Object() {False, siteImport.StaffList(staffIdx).Surname, siteImport.StaffList(staffIdx).FirstName, accrualCode, currentHours, accrualItem.AccrualValue, _garviDexSettings.Sites(matchedSite).FullSiteName})
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Next

            Me.Cursor = Cursors.Default
            UctGridConvertedData.Enabled = True
            UctGridConvertedData.usrSort(6, System.Windows.Forms.SortOrder.Ascending, 1)

            ' All collected errors go into one message: the count, a heading, then each
            ' site-prefixed error followed by a separator.
            If importErrors.Count > 0 Then
                errorCount = importErrors.Count
                msg = errorCount.ToString() & Global.StringTable.StringTable.GetMessageText(333782)
                msg = msg & Global.StringTable.StringTable.GetMessageText(333896)
                For idx = 0 To importErrors.Count - 1
                    msg = msg & importErrors(idx) & Global.StringTable.StringTable.GetMessageText(12150)
                Next
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.OkOnly, Global.StringTable.StringTable.GetMessageText(333998))
            End If

            missingSites.Sort()
            ' Success is reported for a processed file even when individual sites were skipped or
            ' produced no rows.
            result = True
            Me.Cursor = Cursors.Default
        Else
            Me.Cursor = Cursors.Default
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(334056), MsgBoxStyle.OkOnly, Nothing)
            result = False
        End If

        ' Runs after both branches. When the file was not handled, every count passed here is
        ' still zero.
        InitializeAccrualGrid(lastRow, siteCountInFile, siteAccrualCounts.Count, totalAccruals, totalErrors, staffWithAccruals, staffWithoutAccruals, terminatedStaff)

        ' Restores the state cloned at the start, so the per-site swaps do not outlive the import.
        goAccruals = siteAccrualsBackup
        _staffList = staffListBackup
        mpayUse = payGroupBackup
        _siteAccrualBalances = balancesBackup
        _accrualDate = accrualDateBackup

        Return result
    End Function

End Class
End Namespace
