' Runs when the staff import form loads. It sets up the open-file dialog, and for some formats the
' staff list columns, according to the configured payroll format, then reads the chosen file into
' text through a reader for that format. The first line of that text goes to ParseArguments or
' ParseCommandLine as a comma-separated header, and the remaining lines become data rows. For each
' site whose staff ReadStaff loads, the rows belonging to that site go to ImportStaffRow or
' ImportMeridianStaff. The method then reports rows that no site matched, offers the accrual
' import when the list stayed empty, and reattaches the item-checked handler.
Imports ObsaTo
Imports WelroDex.Cloud.Session
Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

    Private Sub OnImportFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sLine As String
        Dim sHeaders As List(Of String)
        Dim sPells() As String
        Dim sRows As List(Of String)
        Dim iMatched As Integer
        Dim iTotal As Integer
        Dim bOverride As Boolean
        Dim bError As Boolean = False
        Dim StaffList As Core.StaffList
        Dim StaffList_WrongStore As Core.StaffList
        Dim siteMapping As List(Of clGlobalSettings.clStoreMapping)
        Dim siteLines As List(Of String)
        Dim rows As List(Of ListViewItem)
        Dim result As DialogResult
        Dim frmAccruals As frmImportAccruals
        Dim frmNewLook As frmNewLookImportAccruals

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' The branch-to-accrual checkbox starts hidden and unticked. Only the TABS and
        ' MICROPAY_MERIDIAN branches below show it again.
        CType(GetBranchToAccrualImportCheckBox(Me), Control).Visible = False
        CType(GetBranchToAccrualImportCheckBox(Me), CheckBox).Checked = False

        ' _isImporting is false for the four formats listed here and true for every other format.
        Select Case _softwareSettings.PayrollFormat
            Case modEnums.enmPayrollFormat.TABS, modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE, modEnums.enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES, modEnums.enmPayrollFormat.FLAREHR
                _isImporting = False
            Case Else
                _isImporting = True
        End Select

        If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.LANDMARK Then
            ' OrElse short-circuits, so CDbl runs only after TryParse has accepted the client ID.
            ' LANDMARK needs an ID that parses as an Integer and is not zero, or the form closes.
            ' The literal 0 passed to TryParse only discards the parsed value.
            If Not Integer.TryParse(_comodFiles.GarviDex.TABSClientID, 0) OrElse CDbl(_comodFiles.GarviDex.TABSClientID) = 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupByIndex(147112)), MsgBoxStyle.OkOnly, Nothing)
                Close()
                Exit Sub
            End If
        End If

        ' _hasChanges is set when the session user matches either of two looked-up names.
        If modSession.Username = StringTable.StringTable.GetMessageText(134248) OrElse modSession.Username = CStr(LookupByIndex(236252)) Then
            _hasChanges = True
        End If

        If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE Then
            ofdMain.Title = StringTable.StringTable.GetMessageText(339474)
            ofdMain.DefaultExt = CStr(LookupByIndex(339568))
            ofdMain.Filter = CStr(LookupByIndex(339578))
        ElseIf _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
            ofdMain.Title = CStr(LookupByIndex(339670))
            ofdMain.DefaultExt = StringTable.StringTable.GetMessageText(339752)
            ofdMain.Filter = StringTable.StringTable.GetMessageText(339762)
            ' For TABS the checkbox is shown and ticked only when at least one custom accrual
            ' import layout is configured.
            CType(GetBranchToAccrualImportCheckBox(Me), Control).Visible = (_comodFiles.GlobalSettings.ListOF_CustomAccrualImportLayout.Count > 0)
            CType(GetBranchToAccrualImportCheckBox(Me), CheckBox).Checked = _comodFiles.GlobalSettings.ListOF_CustomAccrualImportLayout.Count > 0
        ElseIf _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.LANDMARK Then
            ofdMain.Title = CStr(LookupByIndex(339848))
            ofdMain.DefaultExt = _comodFiles.GarviDex.TABSClientID
            ' For LANDMARK the client ID itself becomes the default extension, and it is spliced
            ' twice into the filter pattern.
            ofdMain.Filter = CStr(LookupByIndex(339930)) & _comodFiles.GarviDex.TABSClientID & StringTable.StringTable.GetMessageText(339974) & _comodFiles.GarviDex.TABSClientID & CStr(LookupByIndex(339992))
        ElseIf _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.FLAREHR OrElse _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
            ofdMain.Title = CStr(LookupByIndex(340034)) & If(_softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.FLAREHR, CStr(LookupByIndex(140890)), StringTable.StringTable.GetMessageText(133298)) & StringTable.StringTable.GetMessageText(340070)
            ofdMain.DefaultExt = CStr(LookupByIndex(340104))
            ofdMain.Filter = CStr(LookupByIndex(340114))

            ' The argument texts are assigned before the columns are added, so those columns carry
            ' the new header texts.
            ModeArgument = CStr(LookupByIndex(320590))
            SourceArgument = CStr(LookupByIndex(25382))
            ReportArgument = CStr(LookupByIndex(337080))
            ImportArgument = CStr(LookupByIndex(320626))
            StaffArgument = StringTable.StringTable.GetMessageText(340200)

            lvwStaff.Columns.Clear()
            lvwStaff.Columns.Add(StringTable.StringTable.GetMessageText(320574))
            lvwStaff.Columns.Add(ModeArgument)
            lvwStaff.Columns.Add(SourceArgument)
            lvwStaff.Columns.Add(ReportArgument)
            lvwStaff.Columns.Add(ExportArgument)
            lvwStaff.Columns.Add(ImportArgument)
            lvwStaff.Columns.Add(LimitArgument)
            lvwStaff.Columns.Add(StaffArgument)
            lvwStaff.Columns.Add(ArchiveArgument)
            lvwStaff.Columns.Add(DateArgument)
            ' The Region column exists only for FLAREHR, so ASCENDER lists have one column fewer
            ' before Output and Gender.
            If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.FLAREHR Then
                lvwStaff.Columns.Add(RegionArgument)
            End If
            lvwStaff.Columns.Add(OutputArgument)
            lvwStaff.Columns.Add(GenderArgument)

            If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
                ' Sorting both name lists makes the rate and boolean columns appear in
                ' alphabetical order, whatever order the names were collected in.
                RateColumnNames.Sort()
                BooleanColumnNames.Sort()
                For iCol As Integer = 0 To RateColumnNames.Count - 1
                    lvwStaff.Columns.Add(RateColumnNames(iCol))
                Next
                For iCol As Integer = 0 To BooleanColumnNames.Count - 1
                    lvwStaff.Columns.Add(BooleanColumnNames(iCol))
                Next
                lvwStaff.Columns.Add(_rowName19)
            End If

            ' At this point the list has no items, so columns are sized to their headers. They are
            ' resized again once the rows have been added.
            lvwStaff.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            btnImportBens.Visible = False
            Label4.Visible = False
            lblDelete.Visible = False
        ElseIf _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_MERIDIAN Then
            CType(GetBranchToAccrualImportCheckBox(Me), Control).Visible = True
            CType(GetBranchToAccrualImportCheckBox(Me), CheckBox).Checked = True
        End If

        ' If the last used folder can't be read, the error is ignored and the dialog opens in its
        ' default folder.
        Try
            ofdMain.InitialDirectory = _comodFiles.LocOpts.Control.LastSelectedMeridianDir
        Catch ex As Exception
        End Try

        ' Cancelling the file dialog closes the form before any settings are touched.
        If ofdMain.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            Close()
            Exit Sub
        End If

        ' The local options are read before the chosen folder is stored and written back after, so
        ' the new folder is saved together with the rest of the options.
        _comodSerialise.ReadLocOpts(Me, "", "")

        Try
            _comodFiles.LocOpts.Control.LastSelectedMeridianDir = My.Computer.FileSystem.GetParentPath(ofdMain.FileName)
        Catch ex As Exception
        End Try

        _comodSerialise.WriteLocOpts(Me)

        sLine = ""

        ' The site list comes from the store mappings. For FLAREHR and ASCENDER it is cleared and
        ' refilled by the file reader, which also fills SiteCompanyFiles.
        sHeaders = _comodFiles.GlobalSettings.GetSiteListFromStoreMappings(_softwareSettings.PayrollFormat)

        If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
            sLine = BuildStaffImportReport()
        ElseIf _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.LANDMARK Then
            sLine = BuildStaffImportList()
        ElseIf _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE Then
            sLine = ReadAttacheFile()
        ElseIf _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.FLAREHR Then
            sHeaders.Clear()
            sLine = ReadFlareHrFile(sHeaders, SiteCompanyFiles)
        ElseIf _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
            sHeaders.Clear()
            sLine = ReadAscenderFile(sHeaders, SiteCompanyFiles)
        Else
            ' For the remaining formats the reader signals failure through bError, and the form
            ' then closes.
            sLine = ReadSettingSafely(bError)
            If bError Then
                Close()
                Exit Sub
            End If
        End If

        ' Empty text means there is nothing to import, so the form closes.
        If sLine = "" Then
            Close()
            Exit Sub
        End If

        _bulkImportAudit = New clsBulkStaffFileImportAudit(modSession.Username, _comodFiles.Access, ofdMain.FileName)
        ' The text is split on both CR and LF characters with empty entries removed, so CRLF pairs
        ' and blank lines leave no empty elements. For example, "H", CRLF, "A", CRLF, CRLF, "B"
        ' gives {"H","A","B"}. Element 0 is always the header.
        sPells = sLine.Split(Global.Microsoft.VisualBasic.ControlChars.CrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries)

        If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.FLAREHR OrElse _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
            ' The header line is split on commas. If parsing rejects it, the form closes.
            If Not ParseArguments(sPells(0).Split(","c)) Then
                Close()
                Exit Sub
            End If
        Else
            ' For MICROPAY_MERIDIAN the import file name and the archive column name are set
            ' before the header is parsed.
            If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_MERIDIAN Then
                _importFileName = CStr(LookupByIndex(101256))
                ArchiveArgument = StringTable.StringTable.GetMessageText(340226)
            End If
            If Not ParseCommandLine(sPells(0).Split(","c)) Then
                Close()
                Exit Sub
            End If
        End If

        ' A file that holds only its header line has no staff rows, so an error is shown and the
        ' form closes.
        If sPells.Length = 1 Then
            MessageBox.modMessageBox.Show(Me, CStr(LookupByIndex(340250)), CStr(LookupByIndex(143256)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Close()
            Exit Sub
        End If

        sRows = New List(Of String)
        ' Every line after the header is copied into sRows, which later steps match against each
        ' site.
        For iLine As Integer = 1 To sPells.Length - 1
            sRows.Add(sPells(iLine))
        Next
        sPells = Nothing

        iMatched = 0
        iTotal = sRows.Count
        bOverride = False

        ' Only a system engineer is asked about the override. Cancel closes the form, Yes sets
        ' bOverride, and No continues without it.
        If IsSystemEngineerLoggedIn(_comodFiles.Access) Then
            result = ShowMessage(Me, LookupByIndex(340312), LookupByIndex(143256), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
            If result = Windows.Forms.DialogResult.Cancel Then
                Close()
                Exit Sub
            End If
            If result = Windows.Forms.DialogResult.Yes Then
                bOverride = True
            End If
        End If

        ' The progress bar is shown only when there are sites. Its value is set to the site index
        ' before each site, so it ends on count minus one before being reset.
        If sHeaders.Count > 0 Then
            pbStores.Value = 0
            pbStores.Visible = True
            pbStores.Maximum = sHeaders.Count
        End If

        ' The handler is detached while the list is filled, so OnStaffItemChecked does not run for
        ' items checked during population. It is attached again at the end of this method.
        RemoveHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked

        ' ImportStaffRow collects its items into rows, and all of them are added in one AddRange
        ' after the loop.
        rows = New List(Of ListViewItem)

        For siteCounter As Integer = 0 To sHeaders.Count - 1
            ' DoEvents lets the form repaint, including the progress bar, between sites.
            Application.DoEvents()
            pbStores.Value = siteCounter

            ' Each site gets fresh staff lists, so staff from one site never carry into the next.
            StaffList = New ObsaTo.Core.StaffList
            StaffList_WrongStore = New ObsaTo.Core.StaffList

            ' A site whose staff fail to load is skipped, and none of its rows count as matched.
            If _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, sHeaders(siteCounter), Nothing, StaffList, StaffList_WrongStore, True, False, False, False, True, False, True, Nothing, False) Then

                siteMapping = _comodFiles.GlobalSettings.GetMeridienLocations(sHeaders(siteCounter), _softwareSettings.PayrollFormat, _globalSettings.MYOB)
                siteLines = New List(Of String)

                If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.FLAREHR OrElse _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
                    ' The site's entry in SiteCompanyFiles is used to pick its rows, and iMatched
                    ' sums the matches across sites. For example, with 10 rows, if site A matches
                    ' 4 and site B matches 5, iMatched is 9 and the warning later reports 1 of 10.
                    siteLines = getMeridianRate(SiteCompanyFiles(sHeaders(siteCounter)), sRows)
                    iMatched += siteLines.Count
                    ' A false result from the row import stops the whole import and closes the
                    ' form.
                    If Not ImportStaffRow(rows, StaffList, StaffList_WrongStore, siteLines, SiteCompanyFiles(sHeaders(siteCounter)), sHeaders(siteCounter), Nothing, bOverride) Then
                        Close()
                        Exit Sub
                    End If
                Else
                    ' The other formats select rows by the site's Meridian location mappings
                    ' instead of SiteCompanyFiles.
                    siteLines = getWagelochLocationStaff(siteMapping, sRows)
                    iMatched += siteLines.Count
                    If Not ImportMeridianStaff(StaffList, StaffList_WrongStore, siteLines, siteMapping, sHeaders(siteCounter), Nothing, bOverride) Then
                        Close()
                        Exit Sub
                    End If
                End If

            End If
        Next

        pbStores.Value = 0
        pbStores.Visible = False

        lvwStaff.Items.AddRange(rows.ToArray())

        ' Columns are sized to their content now that items exist, then sized again by header.
        lvwStaff.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lvwStaff.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

        _comodLockForm.ForceReEnableControls(Nothing)

        _comodSerialise.CentralisedReadPayGroups("")

        ' The warning shows the number of rows no site matched and the total row count, followed
        ' by a roster built from all rows.
        If iMatched <> iTotal Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupByIndex(340524)) & CStr(iTotal - iMatched) & CStr(LookupByIndex(340546)) & CStr(iTotal) & StringTable.StringTable.GetMessageText(340566) & BuildTabDelimitedRoster(sRows), MsgBoxStyle.OkOnly, Nothing)
        End If

        If lvwStaff.Items.Count = 0 Then
            ' An empty list leads to the accrual import only when the branch-to-accrual checkbox
            ' is ticked and the user answers Yes. Both accrual forms are given the same selected
            ' file name.
            If CType(GetBranchToAccrualImportCheckBox(Me), CheckBox).Checked Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(340722), MsgBoxStyle.YesNo, LookupByIndex(143256)) = Windows.Forms.DialogResult.Yes Then
                    ' CaptureInProgress decides whether the new-look accrual form or the classic
                    ' accrual form is opened.
                    If AppSettings.ControlHelpers.CaptureInProgress Then
                        frmNewLook = New frmNewLookImportAccruals(_canEditStaff, True, _softwareSettings, _globalSettings, Me)
                        SetTextBoxText(GetFileToImportTextBox(frmNewLook), ofdMain.FileName)
                        ' The dialog is shown only if the form has not already been disposed.
                        If Not frmNewLook.IsDisposed Then
                            frmNewLook.Enabled = True
                            frmNewLook.ShowDialog(Me)
                        End If
                    Else
                        frmAccruals = New frmImportAccruals(_canEditStaff, True, _softwareSettings, _globalSettings, Me)
                        SetTextBoxText(GetFileToImportTextBox(frmAccruals), ofdMain.FileName)
                        If Not frmAccruals.IsDisposed Then
                            frmAccruals.Enabled = True
                            frmAccruals.ShowDialog(Me)
                        End If
                    End If
                Else
                    ShowMessageBox(Me, LookupByIndex(340952), StringTable.StringTable.GetMessageText(143256))
                End If

                Try
                    If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                        ' Only a TABS source file is removed, and it goes to the Recycle Bin. Any
                        ' failure to delete it is ignored.
                        My.Computer.FileSystem.DeleteFile(ofdMain.FileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                    End If
                Catch ex As Exception
                End Try

                Close()
            Else
                ShowMessageBox(Me, LookupByIndex(340952), LookupByIndex(143256))
                Close()
            End If
        End If

        ' Both calls run after the list has been filled and the column widths set.
        analyzeStaff()
        HideBaseRate()

        ' ImportOk starts false each time the form loads.
        ImportOk = False

        ' The handler detached before population is attached again, so user checks from here on
        ' reach OnStaffItemChecked.
        AddHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked

    End Sub

End Class
End Namespace
