' Fetches a staff export over SFTP with SSH.NET, or reads one the user picked in ofdMain, and
' turns its tab-separated rows into one staff list string. DownloadStaffFiles saves the first
' remote entry whose uppercased name contains a looked-up text into a per-session local folder,
' reads it back, then renames it. ReadSettingSafely reads the picked file and shows any read
' error. The Attache, FlareHR and Ascender readers share it, and ReadCompanyFileImport also fills
' the site and company-file collections from the payroll settings. BuildStaffImportList reads the
' same picked file again and builds the output line by line.
Imports Renci.SshNet
Imports Renci.SshNet.Sftp
Imports System.IO

Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits Form

    ''' <summary>
    ''' Returns "" when the connection fails, the listing is empty or no name matches. Otherwise it
    ''' returns the downloaded file's text. When Connect throws, the client is disposed before
    ''' returning.
    ''' </summary>
    Private Function DownloadStaffFiles() As String
        Dim SftpHost As String = LookupByIndex(135148)
        Dim SftpUsername As String = LookupByIndex(135190)
        Dim SftpPassword As String = StringResources2.StringTable.GetMessageText(135226)
        Dim SourcePath As String = LookupByIndex(342096)
        Dim i As Integer
        Dim DirList As IEnumerable(Of SftpFile)
        Dim FileName As String

        Dim Sftp As New SftpClient(SftpHost, SftpUsername, SftpPassword)
        Try
            Sftp.Connect()
        Catch ex As Exception
            Sftp.Dispose()
            Return ""
        End Try
        ' Connect can return without throwing and still leave the client unconnected, so this
        ' check also returns "".
        If Sftp.IsConnected Then
            DirList = Sftp.ListDirectory(SourcePath)
        Else
            Return ""
        End If

        ' The local folder joins the base path, the session host and the user name, so each
        ' session user gets a separate folder.
        Dim DestPath As String = _comodFiles.Paths & GetSessionHost() & Cloud.Session.modSession.Username & LookupByIndex(342134)

        If Not System.IO.Directory.Exists(DestPath) Then
            System.IO.Directory.CreateDirectory(DestPath)
        End If

        If DirList.Count <= 0 Then
            Sftp.Disconnect()
            Return ""
        End If

        Dim TotalFiles As Integer
        TotalFiles = DirList.Count - 1

        ' i stays -1 as a "not found" marker. The loop stops at the first match, so only one file
        ' is downloaded even if several names match. Because names are uppercased first, a
        ' looked-up text holding lowercase letters can never match.
        i = -1
        For j = 0 To TotalFiles
            If DirList(j).Name.ToUpper().Contains(StringResources2.StringTable.GetMessageText(342168)) Then
                i = j
                Exit For
            End If
        Next

        If i = -1 Then
            Sftp.Disconnect()
            Return ""
        End If

        FileName = DirList(i).Name

        ' The Using block closes the local stream before the file is read back below.
        Using OutputFile As Stream = System.IO.File.OpenWrite(DestPath & StringResources2.StringTable.GetMessageText(17466) & FileName)
            Sftp.DownloadFile(SourcePath & LookupByIndex(17466) & FileName, OutputFile)
        End Using
        Sftp.Disconnect()

        Dim FileCheck As String
        ' The text is read before RenameFile runs, because the rename changes the name in the same
        ' folder. The new name is a looked-up prefix, the current time in a looked-up format, and
        ' a suffix.
        FileCheck = System.IO.File.ReadAllText(DestPath & StringResources2.StringTable.GetMessageText(17466) & FileName)

        My.Computer.FileSystem.RenameFile(DestPath & LookupByIndex(17466) & FileName, LookupByIndex(335792) & Now.ToString(CStr(LookupByIndex(335840))) & LookupByIndex(26342))

        Return FileCheck
    End Function


    ''' <summary>
    ''' Splitting on quotes puts quoted text at odd indices and the text between quotes at even
    ''' ones. Example: a row of "a","b" gives {"", a, ",", b, ""}. That is a Count of 5 and a
    ''' TotalLines of 3, so the loop takes pairs 1–2 and 3–4. Text before the first quote is
    ''' dropped. A row with no quotes is simply split on commas.
    ''' </summary>
    Private Function ParseDelimitedFields(ByVal Row As String) As String()
        Dim AllColumns() As String
        Dim Column As String
        Dim ColumnList() As String

        Column = ""
        ColumnList = Row.Split(ControlChars.Quote)

        If ColumnList.Count = 1 Then
            AllColumns = Row.Split(","c)
            Return AllColumns
        End If

        Dim TotalLines As Integer
        TotalLines = ColumnList.Count - 2

        For i = 1 To TotalLines Step 2
            Column = Column & ColumnList(i)
            Column &= ColumnList(i + 1).Replace(StringResources2.StringTable.GetMessageText(21468), StringResources2.StringTable.GetMessageText(12144))
        Next
        AllColumns = Column.Split(ControlChars.Tab)

        Return AllColumns
    End Function

    ''' <summary>
    ''' NoStaff turns True only when reading throws. In that case the message includes the exception
    ''' text and "" is returned. ReadAttacheFile ignores the flag.
    ''' </summary>
    Private Function ReadSettingSafely(ByRef NoStaff As Boolean) As String
        Dim FileCheck As String

        NoStaff = False
        FileCheck = ""
        Try
            FileCheck = My.Computer.FileSystem.ReadAllText(ofdMain.FileName)
        Catch ex As Exception
            NoStaff = True
            ShowMessageBox(Me, LookupByIndex(343276) & ex.Message, LookupByIndex(143256))
        End Try

        Return FileCheck
    End Function

    ''' <summary>
    ''' The single Attache file is read whole; "" when it cannot be read.
    ''' </summary>
    Private Function ReadAttacheFile() As String
        Dim NoStaff As Boolean
        Return ReadSettingSafely(NoStaff)
    End Function

    Private Function ReadFlareHrFile(ByVal SiteNames As List(Of String), ByVal CompanyFiles As SortedList(Of String, String)) As String
        Return ReadCompanyFileImport(SiteNames, CompanyFiles)
    End Function

    Private Function ReadAscenderFile(ByVal SiteNames As List(Of String), ByVal CompanyFiles As SortedList(Of String, String)) As String
        Return ReadCompanyFileImport(SiteNames, CompanyFiles)
    End Function

    ''' <summary>
    ''' Reads the chosen file and lists each site that has a company file in the payroll settings,
    ''' keyed by site name, with the company file that the file's rows carry as its value.
    ''' </summary>
    Private Function ReadCompanyFileImport(ByVal SiteNames As List(Of String), ByVal CompanyFiles As SortedList(Of String, String)) As String
        Dim NoStaff As Boolean
        Dim FileCheck As String = ReadSettingSafely(NoStaff)
        ' Empty text stops here before the collections change, whether the read failed or the file
        ' was empty.
        If FileCheck = "" Then Return ""

        ' Only entries with a company file whose site is in the site list are added. The
        ' ContainsKey check stops Add from throwing on a repeated site. It also means SiteNames
        ' gets each site once, in settings order.
        For Each coFile In _globalSettings.MYOB.CompanyFiles
            If coFile.CompanyFile <> "" AndAlso _comodFiles.GarviDex.Sites.IndexOf(coFile.SiteName) <> -1 AndAlso Not CompanyFiles.ContainsKey(coFile.SiteName) Then
                CompanyFiles.Add(coFile.SiteName, coFile.CompanyFile)
                SiteNames.Add(coFile.SiteName)
            End If
        Next

        Return FileCheck
    End Function
    ''' <summary>
    ''' Starts from a looked-up header and appends one line per row that gets a value. Any
    ''' exception, including a row with too few cells, shows a message and returns "".
    ''' </summary>
    Private Function BuildStaffImportList() As String
        Dim StaffList As String = ""
        Dim FileLines() As String
        Dim TotalRecords As Integer
        Dim j As Integer
        Dim FileCheck As String
        Dim Cells() As String
        Dim EmploymentType As String
        Dim CheckDate As Date
        Dim x As Integer
        Dim DOB As String
        Dim Days As Date
        Dim BirthdayThisYear As Date
        Dim CurrentDay As Date
        Try
            Days = Now

            FileCheck = My.Computer.FileSystem.ReadAllText(ofdMain.FileName)
            StaffList = LookupByIndex(342762)
            ' Blank lines are removed before counting. The loop starts at index 2, so the first
            ' two remaining lines are never treated as staff.
            FileLines = FileCheck.Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)

            TotalRecords = FileLines.Length - 1
            For j = 2 To TotalRecords
                Cells = FileLines(j).Split(ControlChars.Tab)
                DOB = ""
                EmploymentType = Trim(Cells(16))

                ' Column 16 picks the category. Two types map to fixed values, a third gets an age
                ' band, and any other type shows a message and the row is skipped.
                If EmploymentType = LookupByIndex(32774) Then
                    DOB = LookupByIndex(343322)
                ElseIf EmploymentType = LookupByIndex(52322) Then
                    DOB = LookupByIndex(343344)
                ElseIf EmploymentType = LookupByIndex(23478) Then
                    If DateTime.TryParse(Trim(Cells(62)), CheckDate) Then
                        ' The age is the year difference, minus one when this year's birthday is
                        ' still ahead. Both dates pass through the same format so only month and
                        ' day are compared. Example: a difference of 18 before the birthday gives
                        ' 17.
                        x = Days.Year - CheckDate.Year
                        BirthdayThisYear = CDate(Format(CheckDate, LookupByIndex(16782)) & LookupByIndex(16796))
                        CurrentDay = CDate(Format(Days, LookupByIndex(16782)) & LookupByIndex(16796))
                        If DateDiff(DateInterval.Day, BirthdayThisYear, CurrentDay) < 0 Then
                            x = x - 1
                        End If

                        ' Ages are clamped up to 17, and over 20 share one value, so only 17 to 20
                        ' produce prefix, age and suffix.
                        If x < 17 Then
                            x = 17
                        End If

                        If x > 20 Then
                            DOB = LookupByIndex(343366)
                        Else
                            DOB = LookupByIndex(17924) & x.ToString & LookupByIndex(343388)
                        End If
                    Else
                        ' When the date cannot be parsed, DOB stays "", so this row is left out of
                        ' the list.
                        ShowMessageBox(Me, LookupByIndex(343396) & Cells(3).Trim() & StringResources2.StringTable.GetMessageText(4832) & Cells(2).Trim() & LookupByIndex(343428) & Trim(Cells(62)) & LookupByIndex(343466), LookupByIndex(143256))
                    End If
                Else
                    ShowMessageBox(Me, LookupByIndex(343396) & Trim(Cells(3)) & LookupByIndex(4832) & Trim(Cells(2)) & StringResources2.StringTable.GetMessageText(343494) & Trim(Cells(16)) & StringResources2.StringTable.GetMessageText(343514), LookupByIndex(143256))
                End If

                If DOB <> "" Then
                    ' UsePayrollDept picks cell 6 over cell 5. The remaining fields are joined
                    ' with the same looked-up separator.
                    StaffList &= StringResources2.StringTable.GetMessageText(342014) & IIf(_comodFiles.GarviDex.UsePayrollDept, Trim(Cells(6)), Trim(Cells(5))) & StringResources2.StringTable.GetMessageText(242296) & Trim(Cells(0)) & StringResources2.StringTable.GetMessageText(242296) & Trim(Cells(2)) & LookupByIndex(242296) & Trim(Cells(3)) & LookupByIndex(242296) & DOB & LookupByIndex(242296) & Cells(26).Trim() & LookupByIndex(242296) & Trim(Cells(16)) & StringResources2.StringTable.GetMessageText(242296) & Trim(Cells(15)) & LookupByIndex(343594)
                End If
            Next

        Catch ex As Exception
            ShowMessageBox(Me, LookupByIndex(343606) & ex.Message, StringResources2.StringTable.GetMessageText(143256))
            Return ""
        End Try

        Return StaffList
    End Function

End Class

End Namespace
