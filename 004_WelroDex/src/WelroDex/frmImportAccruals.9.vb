' Reads an accrual file chosen on the form and fills the converted-data grid with rows for the
' accruals it can map to a database accrual code. A TABS export is first turned into a CSV file,
' and some spreadsheet files are first turned into XLSX. After each conversion txtFileToImport
' holds the new path, so later steps work on the converted file. Site, pay-group batch and payroll
' format come from the shared settings and the data-format combo, and the parsing itself is done
' by clsGenericAccrImport. The form counters RowIndex, FieldCount and PendingSiteCount are set
' here, and terminated staff are reported rather than imported.
Imports WelroDex.Cloud.Session

Namespace WelroDex
    Partial Public Class frmImportAccruals
        Inherits Form

#Region "Form Methods"
        ''' <summary>
        ''' Returns False when a spreadsheet conversion fails or the import is not carried through.
        ''' A failed TABS conversion or CSV check throws instead, so the caller must handle
        ''' exceptions as well as the return value. The path actually read is the one in
        ''' txtFileToImport.
        ''' </summary>
        Private Function ImportAccruals(ByVal fn As String) As Boolean
            Dim bok As Boolean
            Dim fileTypeString As String
            Dim _fileFormatType As clsGenericAccrImport.eFormatType
            Dim ename As String
            Dim efiletype As String
            Dim siteIdx As Integer
            Dim payGroupBatch As String
            Dim _payrollFormat As modEnums.enmPayrollFormat
            Dim clfm As clsGenericAccrImport.clsFileMapping
            Dim clAccrualImport As clsGenericAccrImport
            Dim bcontinue As Boolean
            Dim tabsCsvFile As String
            Dim tabsError As String
            Dim xlsxFile As String
            Dim xlsbError As String
            Dim dbSortedList As SortedList(Of String, List(Of clsGenericAccrImport.clsGenericAccrualInfo))
            Dim terminatedStaff As List(Of Object)
            Dim staffIdx As Integer
            Dim payGroup As String
            Dim acode As String
            Dim bfirsttimethru As Boolean?
            Dim terminatedList As String
            Dim errText As String

            bok = True

' After a successful spreadsheet conversion, control jumps back here so the new file's extension
' picks the branch again.
CheckFileType:
            fileTypeString = My.Computer.FileSystem.GetFileInfo(txtFileToImport.Text).Extension
            fileTypeString = fileTypeString.ToUpper()
            ename = ""

            ' The TABS route is taken only when the combo value divided by 1000 equals the TABS
            ' format and the extension matches this resource string. The same extension falls into
            ' the spreadsheet branch below when TABS is not selected.
            If cboDataFormat.SelectedValue / 1000 = modEnums.enmPayrollFormat.TABS AndAlso fileTypeString.ToUpper() = CStr(GetResourceString(312498)) Then
                ename = CStr(GetResourceString(21468))

                ' The converted file goes in the same folder as the source, with a resource prefix
                ' added to the file name. For example, folder plus prefix plus the original name.
                Dim tabsPath As String = Mid(txtFileToImport.Text, 1, InStrRev(txtFileToImport.Text, CStr(GetResourceString(17466))))
                tabsCsvFile = Mid(txtFileToImport.Text, InStrRev(txtFileToImport.Text, CStr(GetResourceString(17466))) + 1)
                tabsCsvFile = GetResourceString(312180) & tabsCsvFile
                tabsCsvFile = tabsPath & tabsCsvFile
                tabsError = ""

                ' A failed conversion throws with the converter's message, so nothing after this
                ' point runs for a bad TABS file.
                If Not clsGenericAccrImport.MakeCSVGuildFromTABS(Me, txtFileToImport.Text, tabsCsvFile, tabsError) Then
                    Throw New Exception(tabsError & StringTable.GetMessageText(312344))
                End If

                txtFileToImport.Text = tabsCsvFile
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetResourceString(333584) & tabsCsvFile & GetResourceString(312314), MsgBoxStyle.OkOnly, Nothing)

                ' The converted file is checked as CSV before continuing. A file that fails the
                ' check aborts the import by throwing.
                If Not clsGenericAccrImport.ValidFileFormat(txtFileToImport.Text, clsGenericAccrImport.eFileFormatType.CSV) Then
                    Throw New Exception(txtFileToImport.Text & GetResourceString(334378))
                End If

            ElseIf fileTypeString.StartsWith(StringTable.GetMessageText(312510)) Or fileTypeString = CStr(GetResourceString(312498)) Then
                ' Only these three extensions are converted. Any other extension reaching this
                ' branch is read directly as a spreadsheet.
                Select Case fileTypeString
                    Case CStr(GetResourceString(312470)), CStr(GetResourceString(312484)), CStr(GetResourceString(312498))
                        Me.Cursor = Cursors.Default

                        Dim xlsPath As String = Mid(txtFileToImport.Text, 1, InStrRev(txtFileToImport.Text, CStr(GetResourceString(17466))))
                        xlsxFile = Mid(txtFileToImport.Text, InStrRev(txtFileToImport.Text, CStr(GetResourceString(17466))) + 1)
                        xlsxFile = GetResourceString(312180) & xlsxFile
                        xlsxFile = xlsPath & xlsxFile
                        xlsbError = ""

                        ' On success the textbox is pointed at the converted file and bok is reset
                        ' before rechecking. On failure bok stays False, so the grid is never
                        ' filled and the error summary is shown below.
                        If clsGenericAccrImport.ConvertXLSBtoXLSX(txtFileToImport.Text, xlsxFile, xlsbError) Then
                            txtFileToImport.Text = xlsxFile
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(334428)) & xlsxFile & StringTable.GetMessageText(312314), MsgBoxStyle.OkOnly, Nothing)
                            bok = True
                            GoTo CheckFileType
                        Else
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, xlsbError & GetResourceString(312670), MsgBoxStyle.OkOnly, Nothing)
                            bok = False
                            _fileFormatType = clsGenericAccrImport.eFormatType.XLFile
                        End If

                    Case Else
                        _fileFormatType = clsGenericAccrImport.eFormatType.XLFile
                End Select

            Else
                ' Anything not recognised above is treated as a delimited file. The Select only
                ' sets the name passed to the importer as ename for the listed extensions and
                ' leaves it empty otherwise.
                _fileFormatType = clsGenericAccrImport.eFormatType.DelimitedFile

                Select Case fileTypeString
                    Case CStr(GetResourceString(312536))
                        ename = CStr(GetResourceString(21468))

                    Case CStr(GetResourceString(312548))
                        ename = StringTable.GetMessageText(12144)

                    Case CStr(GetResourceString(334538))
                        ename = CStr(GetResourceString(12144))

                    Case CStr(GetResourceString(312498))
                        ename = CStr(GetResourceString(12144))
                        _fileFormatType = clsGenericAccrImport.eFormatType.XMLFile
                End Select
            End If

            ' Outside a central bureau, a lone site still carrying the placeholder name takes the
            ' current site name, so the IndexOf lookup below can find it.
            If Not _garviDexSettings.CentralisedPayrollBureau Then
                If _garviDexSettings.Sites.Count = 1 Then
                    If _garviDexSettings.Sites(0).SiteName = StringTable.GetMessageText(25274) Then
                        _garviDexSettings.Sites(0).SiteName = msSiteName
                    End If
                End If
            End If

            siteIdx = _garviDexSettings.Sites.IndexOf(msSiteName)

            ' An empty or placeholder site name falls back to the first site.
            If msSiteName = "" OrElse msSiteName = StringTable.GetMessageText(25274) Then
                siteIdx = 0
            End If

            ' A fourth command-line argument takes precedence over the bureau site name and the
            ' username for this first choice.
            If My.Application.CommandLineArgs.Count > 3 Then
                efiletype = My.Application.CommandLineArgs(3)
            ElseIf _garviDexSettings.CentralisedPayrollBureau AndAlso _garviDexSettings.ThisLocationIsPayrollBureau Then
                efiletype = _garviDexSettings.Sites(siteIdx).SiteName
            Else
                efiletype = modSession.Username
            End If

            payGroupBatch = _garviDexSettings.Sites(miSiteIndex).PayGroupBatch
            ' The value handed to the importer is the name of the site at miSiteIndex. The
            ' username replaces it when that name is the placeholder text or empty.
            efiletype = _garviDexSettings.Sites(miSiteIndex).SiteName

            If efiletype = StringTable.GetMessageText(25274) Then
                efiletype = modSession.Username
            End If

            If efiletype = "" Then
                efiletype = modSession.Username
            End If

            clfm = Nothing
            ' Integer division keeps only the thousands part of the combo value. For example, 4002
            ' \ 1000 gives 4, which is then used as the payroll format.
            _payrollFormat = CType(CInt(cboDataFormat.SelectedValue \ 1000), modEnums.enmPayrollFormat)
            clfm = Helpers.ImportHelpers.LookupAccrualMapping(_payrollFormat, payGroupBatch)

            ' ErrorList and AccrualInfo are read straight after construction, and the timestamp
            ' passed here is the current time.
            clAccrualImport = New clsGenericAccrImport(_fileFormatType, txtFileToImport.Text, ename, _garviDexSettings.PayrollFormat, _staffList, clfm, Now, payGroupBatch, efiletype, _globalSettings)

            bcontinue = True

            ' When parse errors exist, the user chooses whether to go on. Answering No leads to
            ' the error summary branch.
            If clAccrualImport.ErrorList.Count > 0 Then
                bcontinue = MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.GetMessageText(334550), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, GetResourceString(334696)) = DialogResult.Yes
            End If

            ' RowIndex starts at the error count and later gains one for each staff key in the
            ' parsed data.
            RowIndex = clAccrualImport.ErrorList.Count

            If bcontinue And bok Then
                UctGridConvertedData.usrRows.Clear()

                dbSortedList = clAccrualImport.AccrualInfo
                terminatedStaff = New List(Of Object)

                ' FieldCount starts at the number of staff keys and is reduced by the terminated
                ' count once the loop ends.
                PendingSiteCount = dbSortedList.Keys.Count
                FieldCount = dbSortedList.Keys.Count
                RowIndex += dbSortedList.Keys.Count

                For Each ln As String In dbSortedList.Keys
                    staffIdx = FindStaffIndex(_staffList, ln, True)

                    ' The first time a terminated staff member is met, they are recorded and their
                    ' accruals are skipped. They are listed to the user at the end.
                    If _staffList(staffIdx).IsTerminated Then
                        If Not terminatedStaff.Contains(_staffList(staffIdx)) Then
                            terminatedStaff.Add(_staffList(staffIdx))
                            Continue For
                        End If
                    End If

                    For Each gl As clsGenericAccrImport.clsGenericAccrualInfo In dbSortedList(ln)
                        ' The accrual text from the file is mapped through the database mappings
                        ' for the chosen site's pay-group batch and site name. An empty result
                        ' means no mapping was found.
                        acode = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, gl.FileAccrualtext, _garviDexSettings.Sites(siteIdx).PayGroupBatch, msSiteName, _garviDexSettings.Sites(siteIdx).SeparatePayrollForMainSite)

                        ' As a fallback, the importer's own accrual code is accepted when it names
                        ' an accrual in the staff member's pay group. Otherwise acode stays empty
                        ' and no row is added.
                        If acode = "" Then
                            payGroup = _staffList(staffIdx).PayGroup

                            For groupIdx As Integer = 0 To mpayUse.Groups.Count - 1 Step 1
                                If mpayUse.Groups(groupIdx).Name = payGroup Then
                                    Dim subAccrualLimit As Integer = mpayUse.Groups(groupIdx).Accruals.Count - 1

                                    For subBreak As Integer = 0 To subAccrualLimit Step 1
                                        If mpayUse.Groups(groupIdx).Accruals(subBreak).Name = gl.BridaToAccrualCode Then
                                            acode = gl.BridaToAccrualCode
                                            Exit For
                                        End If
                                    Next subBreak
                                End If
                            Next groupIdx
                        End If

                        ' Each row holds a ticked flag, surname, first name, accrual code, current
                        ' hours from the site balances and the imported value.
                        Select Case _payrollFormat
                            Case modEnums.enmPayrollFormat.TABS
                                ' For TABS, only accruals whose start date is later than
                                ' _accrualDate are added.
                                bfirsttimethru = _accrualDate < gl.StartDate

                                If bfirsttimethru Then
                                    If acode <> "" Then
                                        UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, _staffList(staffIdx).Surname, _staffList(staffIdx).FirstName, acode, GetAccrualHours(_staffList, _siteAccrualBalances, acode, staffIdx), gl.AccrualValue})
                                    End If
                                End If

                            Case Else
                                If acode <> "" Then
                                    UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, _staffList(staffIdx).Surname, _staffList(staffIdx).FirstName, acode, GetAccrualHours(_staffList, _siteAccrualBalances, acode, staffIdx), gl.AccrualValue})
                                End If
                        End Select
                    Next gl
                Next ln

                ' Columns 1 and 2 of each row hold surname and first name, so the grid ends up
                ' ordered by staff name.
                UctGridConvertedData.usrSort(1, SortOrder.Ascending, 2)

                ' For example, ten staff keys with two terminated leaves FieldCount at eight.
                FieldCount -= terminatedStaff.Count

                If terminatedStaff.Count <> 0 Then
                    terminatedList = StringTable.GetMessageText(334730)

                    For Each terminated As Object In terminatedStaff
                        terminatedList = terminatedList & terminated.ToString() & GetResourceString(12150)
                    Next terminated

                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, terminatedList, MsgBoxStyle.OkOnly, GetResourceString(334892))
                End If
            Else
                ' This branch also runs after a failed spreadsheet conversion, when the error list
                ' may be empty. In that case the summary shows only its heading.
                errText = CStr(GetResourceString(334928))

                For loopIdx As Integer = 0 To clAccrualImport.ErrorList.Count - 1 Step 1
                    errText = errText & clAccrualImport.ErrorList(loopIdx) & GetResourceString(12150)
                Next loopIdx

                MessageDialogs.MessageBoxCompat.ShowMessage(Me, errText, MsgBoxStyle.OkOnly, StringTable.GetMessageText(334988))
                bok = False
            End If

            ' True only when no conversion failed and the grid was filled.
            Return bok
        End Function
#End Region
    End Class
End Namespace
