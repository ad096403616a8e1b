' Imports an external accrual file and lists, in the converted-data grid, every mapped accrual
' whose balance differs from the balance the program already holds. RunImport drives the flow: it
' picks the file path (text box, SFTP download or file dialog) and has clImportAccruals parse it
' into SiteInfos. It then matches each parsed site to a configured site and calls AddAccrualRows
' to compare balances staff member by staff member. SiteInfos is shared form state, so
' AddAccrualRows only works after a successful read has filled it.
Imports ObsaTo
Imports ObsaTo.Core
Imports System.IO
Imports Renci.SshNet
Imports Renci.SshNet.Sftp

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits Form

    Private Function SelectImportFile() As String
        Dim fileName As String
        Dim fileDialog As OpenFileDialog

        ' A path already typed in the text box is used as is, and no dialog is shown.
        fileName = GetFileToImportTextBox(Me).Text

        If fileName = "" Then
            fileDialog = New OpenFileDialog
            fileDialog.Filter = StringTable.StringTable.GetMessageText(335658)

            ' On cancel the form is closed, but the method still returns the dialog's empty
            ' FileName. RunImport treats that empty string as the signal to stop.
            If fileDialog.ShowDialog() = DialogResult.Cancel OrElse fileDialog.FileName = "" Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(335710), MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
            End If

            fileName = fileDialog.FileName
        End If

        Return fileName
    End Function

    Private Sub RunImport()
        Dim importer As clImportAccruals
        Dim errorMessage As String
        Dim lastSite, siteNumber As Integer
        Dim lastFile, fileIndex As Integer
        Dim siteName As String
        Dim settingsIndex As Integer
        Dim siteKey As String
        Dim filePath As String

        ' The text box path is the default. It is replaced by an SFTP download when the session
        ' user matches the string-table entry, or by a dialog prompt while capture is in progress.
        filePath = GetFileToImportTextBox(Me).Text

        If Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(135358) Then
            filePath = DownloadAccrualFile()
        ElseIf AppSettings.ControlHelpers.CaptureInProgress Then
            filePath = SelectImportFile()
            If filePath = "" Then Exit Sub
        End If

        ' While the file is read, progress runs on a fixed 0 to 100 scale driven by the importer's
        ' UpdateProgress event. The handler is detached afterwards so later imports do not stack
        ' handlers.
        SetProgressRange(100)

        importer = New clImportAccruals
        AddHandler importer.UpdateProgress, AddressOf SetProgressValue
        errorMessage = ""
        SiteInfos = importer.ReadAscender(Cloud.Session.modSession.Username, filePath, errorMessage)
        RemoveHandler importer.UpdateProgress, AddressOf SetProgressValue

        ResetProgress()

        ' A non-empty errorMessage after ReadAscender means the read failed. The grid is left
        ' untouched and the method stops.
        If errorMessage <> "" Then
            MessageBox.modMessageBox.Show(Me, errorMessage, StringTable.StringTable.GetMessageText(143256))
            Exit Sub
        End If

        ' Previously added rows are cleared first, so the grid shows only differences from this
        ' import.
        ClearRowAddInfo(GetUsrRows(GetUctGridConvertedData(Me)))

        SetProgressRange(SiteInfos.Count)

        lastSite = SiteInfos.Count - 1
        For siteNumber = 0 To lastSite
            siteName = ""

            ' The first company file whose CompanyFile equals the parsed site supplies the site
            ' name. If none matches, siteName stays empty and the settings lookups below will most
            ' likely return -1, skipping the site.
            lastFile = _globalSettings.MYOB.CompanyFiles.Count - 1
            For fileIndex = 0 To lastFile
                If _globalSettings.MYOB.CompanyFiles(fileIndex).CompanyFile = SiteInfos(siteNumber).Site Then
                    siteName = _globalSettings.MYOB.CompanyFiles(fileIndex).SiteName
                    Exit For
                End If
            Next

            ' The settings lookup tries the short site name first and falls back to the full site
            ' name.
            settingsIndex = _garviDexSettings.Sites.IndexOf(siteName)
            If settingsIndex = -1 Then
                settingsIndex = _garviDexSettings.Sites.IndexOfFullSiteName(siteName)
            End If

            If settingsIndex <> -1 Then
                ' A site whose name equals the string-table entry is keyed by the session username
                ' instead of by its own name.
                siteKey = If(_garviDexSettings.Sites(settingsIndex).SiteName = StringTable.StringTable.GetMessageText(25274), Cloud.Session.modSession.Username, _garviDexSettings.Sites(settingsIndex).SiteName)

                ' In multi-site mode each site uses its own staff list and API balances. Rows are
                ' added only when the site has an entry in _multiSiteImports and its balances load
                ' successfully. Otherwise the form's single staff list and balances are used.
                If MultiSiteImport Then
                    _comodSerialise.CentralisedReadPayGroups(_garviDexSettings.Sites(settingsIndex).PayGroupBatch)

                    If _multiSiteImports.ContainsKey(siteKey) Then
                        If _multiSiteImports(siteKey).SetAccrualBalancesGarvidexAndStaff(siteKey) Then
                            AddAccrualRows(_multiSiteImports(siteKey).StaffList, _multiSiteImports(siteKey).APIBalances, siteNumber, siteKey, settingsIndex)
                        End If
                    End If
                Else
                    AddAccrualRows(_staffList, _siteAccrualBalances, siteNumber, siteKey, settingsIndex)
                End If
            End If

            ' Progress is counted in sites here: after the first of three sites it reads 1 of 3.
            SetProgressValue(siteNumber + 1)
        Next

        RunStartupTask()
        ResetProgress()
    End Sub

    Private Function DownloadAccrualFile() As String
        Dim accrualFile As String
        Dim connection As SftpConnectionInfo
        Dim sftp As SftpClient
        Dim localFolder As String
        Dim foundIndex, lastIndex, fileIndex As Integer
        Dim remoteName, newName As String
        Dim listing As IEnumerable(Of SftpFile)

        ' The client is built from the connection object's LookupValueA to C values. LookupValueD
        ' is the remote folder that is both listed and downloaded from.
        connection = New SftpConnectionInfo()
        sftp = New SftpClient(connection.LookupValueA, connection.LookupValueB, connection.LookupValueC)

        Try
            sftp.Connect()

            If sftp.IsConnected Then
                ' The local download folder sits under the global path for this host and user, and
                ' is created on first use.
                localFolder = _comodFiles.Paths.[Global](CStr(GetSessionHost()), Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(335746)

                If Not Directory.Exists(localFolder) Then
                    Directory.CreateDirectory(localFolder)
                End If

                listing = sftp.ListDirectory(connection.LookupValueD, Nothing)

                If listing.Count > 0 Then
                    foundIndex = -1
                    lastIndex = listing.Count - 1

                    For fileIndex = 0 To lastIndex
                        ' Only the first listed file whose upper-cased name contains the
                        ' string-table text is downloaded; any later matches are ignored.
                        If listing(fileIndex).Name.ToUpper().Contains(StringTable.StringTable.GetMessageText(335778)) Then
                            foundIndex = fileIndex
                            Exit For
                        End If
                    Next

                    If foundIndex <> -1 Then
                        remoteName = listing(foundIndex).Name

                        ' File.Create overwrites any local file with the same remote name, so a
                        ' repeated download replaces the earlier copy.
                        Using localStream As Stream = File.Create(localFolder & StringTable.StringTable.GetMessageText(17466) & remoteName)
                            sftp.DownloadFile(connection.LookupValueD & StringTable.StringTable.GetMessageText(17466) & remoteName, localStream, Nothing)
                        End Using

                        ' The downloaded file is renamed in place to a timestamped name. If a file
                        ' with that name already exists, the rename throws and the catch returns
                        ' an empty path.
                        newName = StringTable.StringTable.GetMessageText(335792) & Date.Now.ToString(StringTable.StringTable.GetMessageText(335840)) & StringTable.StringTable.GetMessageText(26342)

                        My.Computer.FileSystem.RenameFile(localFolder & StringTable.StringTable.GetMessageText(17466) & remoteName, newName)

                        accrualFile = localFolder & StringTable.StringTable.GetMessageText(17466) & newName
                        sftp.Disconnect()
                        Return accrualFile
                    End If
                End If

                sftp.Disconnect()
            End If

        Catch ex As Exception
            MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(335868) & ex.Message, StringTable.StringTable.GetMessageText(143256))
        End Try

        ' This runs after an exception or when no file matched, and disconnects before the empty
        ' result is returned.
        If sftp IsNot Nothing Then
            If sftp.IsConnected Then
                sftp.Disconnect()
            End If
        End If

        accrualFile = ""
        Return accrualFile
    End Function

    ''' <summary>
    ''' Compares each parsed staff accrual for one site with the held balance and adds a grid row
    ''' under siteKey when they differ.
    ''' </summary>
    Private Sub AddAccrualRows(staff As clStaff, balances As SiteAccrualBalances, dataIndex As Integer, siteKey As String, siteIndex As Integer)
        Dim lastInfo, infoIndex As Integer
        Dim lastAccrual, accrualIndex As Integer
        Dim staffIndex As Integer
        Dim mappedCode As String
        Dim currentHours, fileHours As Double

        lastInfo = SiteInfos(dataIndex).AccrualInfo.Count - 1
        For infoIndex = 0 To lastInfo
            ' Staff are matched by external payroll code for this site first, then by first name
            ' and surname. Entries with no match are skipped.
            staffIndex = staff.IndexOfExternalPayrollCode(siteKey, SiteInfos(dataIndex).AccrualInfo(infoIndex).StaffID, False)

            If staffIndex = -1 Then
                staffIndex = staff.IndexOfName(SiteInfos(dataIndex).AccrualInfo(infoIndex).FirstName & StringTable.StringTable.GetMessageText(4832) & SiteInfos(dataIndex).AccrualInfo(infoIndex).Surname, False, False, siteKey)
            End If

            If staffIndex <> -1 Then
                lastAccrual = SiteInfos(dataIndex).AccrualInfo(infoIndex).Accrual.Count - 1
                For accrualIndex = 0 To lastAccrual
                    ' An empty mapped code means the file's accrual code has no mapping for this
                    ' payroll format or site, so that accrual is ignored.
                    mappedCode = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, SiteInfos(dataIndex).AccrualInfo(infoIndex).Accrual(accrualIndex).AccrualCode, _garviDexSettings.Sites(siteIndex).PayGroupBatch, siteKey, _garviDexSettings.Sites(siteIndex).SeparatePayrollForMainSite)

                    If mappedCode <> "" Then
                        ' Both values are rounded to four decimals before comparing. For example,
                        ' 7.60004 and 7.6 both become 7.6000 and produce no row, while 7.6001
                        ' against 7.6 does.
                        currentHours = Math.Round(GetAccrualHours(staff, balances, mappedCode, staffIndex) * 10000.0, 0) / 10000.0
                        fileHours = Math.Round(SiteInfos(dataIndex).AccrualInfo(infoIndex).Accrual(accrualIndex).Hours * 10000.0, 0) / 10000.0

                        If Math.Round(currentHours * 10000.0, 0) <> Math.Round(fileHours * 10000.0, 0) Then
                            ' The row starts with True, followed by the full site name, surname,
                            ' first name, mapped code, the held hours and the file hours.
                            GetUsrRows(GetUctGridConvertedData(Me)).Add(siteKey, New Object() {True, _garviDexSettings.Sites(siteIndex).FullSiteName, staff(staffIndex).Surname, staff(staffIndex).FirstName, mappedCode, currentHours, fileHours})
                        End If
                    End If
                Next
            End If
        Next
    End Sub

End Class
End Namespace
