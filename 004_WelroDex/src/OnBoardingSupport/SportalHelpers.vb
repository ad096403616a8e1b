' Reads and writes site onboarding configuration and staff onboarding records through modSportal,
' building each query from GetMessageText templates plus site codes and values that are
' quote-doubled or wrapped with Squote. The configuration is stored as XML that is compressed
' before saving and decompressed on load, and its standard email attachments are written to or
' read back from the file store alongside it. Staff records are serialized to XML and scrambled
' before saving, then unscrambled and deserialized on load, and their two declaration attachments
' follow the same file-store round trip. Smaller helpers create random codes checked against the
' database, check email text and encode files as Base64. All database reads go through
' Get_SportalTable and all writes through Run_SportalSqlCmd, and a write counts as successful only
' when its result text equals a fixed message text.
Imports WelroDex
Imports WelroDex.Staff_OnBoarding.OnBoardingConfig
Imports WelroDex.Staff_OnBoarding
Imports StringTable.StringTable

Namespace OnBoardingSupport
Partial Friend Module SportalHelpers
    Public IsaSettingText As String
    Public UelSettingText As String
    Public AqaSettingText As String
    Public AwhSettingText As String
    Public DibSettingText As String
    Public QwkSettingText As String
    Public YbSettingText As String
    ''' <summary>
    ''' Supplies Squote for TryLoadSettings, LoadStaffInfo and GetStaffRecords. It is not assigned
    ''' anywhere in this module.
    ''' </summary>
    Private SharedUtils As Utils
    ''' <summary>
    ''' Returns False when the query yields no table, when the table has no rows, or when JSON
    ''' parsing of the first row's column throws. It returns True only when that parse succeeds. The
    ''' parsed object is neither stored nor returned.
    ''' </summary>
    Public Function TryLoadSettings(siteCode As String) As Boolean
        Dim table As DataTable = modSportal.Get_SportalTable(GetMessageText(484782) & SharedUtils.Squote(siteCode) & GetMessageText(484970))
        If Not table Is Nothing AndAlso table.Rows.Count > 0 Then
            Try
                Dim ConfigData As Object = JSONUtils.JSON_DeserialiseObject(CStr(table.Rows(0).Item(GetMessageText(48710))))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End If
        Return False
    End Function
    Public Function ReadFileAsBase64(filePath As String) As String
        ' Loads the whole file into memory before encoding it, and any exception thrown by
        ' File.ReadAllBytes reaches the caller.
        Return System.Convert.ToBase64String(System.IO.File.ReadAllBytes(filePath))
    End Function
    ''' <summary>
    ''' Returns Nothing when there is no row or the stored column is empty. Otherwise it
    ''' decompresses the stored text, deserializes it from XML and loads each attachment's content
    ''' from the file store.
    ''' </summary>
    Public Function LoadOnBoardingConfig(siteCode As String) As OnBoardingConfig
        Dim Utl As New Utils
        Dim Conf As OnBoardingConfig = Nothing
        Dim strOnBoarding As String = ""
        Dim st_Sql As String = GetMessageText(485098) + Replace(siteCode, "'", "''") + GetMessageText(32296)
        Dim tblOnBoarding As DataTable = modSportal.Get_SportalTable(st_Sql)
        If Not tblOnBoarding Is Nothing AndAlso tblOnBoarding.Rows.Count >= 1 Then
            ' Only the first row is read, and DBValue converts the column's value before CStr is
            ' applied.
            strOnBoarding = CStr(Utl.DBValue(tblOnBoarding.Rows(0)(GetMessageText(48792))))
            If strOnBoarding <> "" Then
                strOnBoarding = StringUtility.StringExtensions.DeCompressStringtoString(strOnBoarding)
                Conf = GenericXmlSerializer.DeserializeObject(Of OnBoardingConfig)(strOnBoarding)
            End If
        End If
        If Not Conf Is Nothing Then
            Dim I As Int32
            For I = 0 To Conf.ListOfStandardEmailAttachments.Count - 1
                Dim Fil As SportalFileStore = Conf.ListOfStandardEmailAttachments(I)
                ' Attachments saved without a virtual path get a default one, so ReadFromServer
                ' always has a path to read from.
                If Fil.VirtualStoragePath = "" Then
                    Fil.VirtualStoragePath = GetMessageText(485328)
                End If
                ' Each attachment is fetched using its own site code and original-format MD5
                ' value.
                Fil.ReadFromServer(Fil.FileStoreSiteCode, Fil.FileStoreOriginalFormatMD5)
            Next
        End If
        Return Conf
    End Function
    Public Function BuildFolderPath(siteCode As String) As String
        Return GetMessageText(454056) + siteCode + GetMessageText(454084)
    End Function
    ''' <summary>
    ''' For Save and other non-Delete actions, the site folder is cleared, every attachment is
    ''' rewritten, and the XML is compressed into the upload text. For Delete, the folder is removed
    ''' and the upload text is empty. In both cases the placeholder in the SQL is replaced with the
    ''' upload text before the command runs.
    ''' </summary>
    Public Function ApplyConfigUpdate(ByRef config As OnBoardingConfig, action As eUpdateactions) As Boolean
        Dim Utl As New Utils
        Dim st_Sql As String = ""
        st_Sql = GetMessageText(485352)
        st_Sql = st_Sql & GetMessageText(485504) & Replace(config.SiteCode, "'", "''") & GetMessageText(32296)
        Dim UploadString As String = ""
        Dim strOnBoarding As String = ""
        If action <> eUpdateactions.Delete Then
            Dim sfs As New SportalFileStore(config.SiteCode, BuildFolderPath(config.SiteCode))
            ' The folder is deleted before the loop writes the attachments, so the current
            ' attachments are written after any earlier folder contents are gone.
            sfs.DeleteFolderFromServer()
            Dim I As Int32
            For I = 0 To config.ListOfStandardEmailAttachments.Count - 1
                Dim O As SportalFileStore = config.ListOfStandardEmailAttachments(I)
                O.WriteToServer(O.FileStoreSiteCode)
            Next
            strOnBoarding = GenericXmlSerializer.SerializeObject(Of OnBoardingConfig)(config)
            UploadString = StringUtility.StringExtensions.CompressStringtoString(strOnBoarding)
            strOnBoarding = strOnBoarding.Replace(GetMessageText(485546), GetMessageText(485582))
            UploadString = Utl.EscapeSql(UploadString)
            strOnBoarding = Utl.EscapeSql(strOnBoarding)
        Else
            UploadString = ""
            strOnBoarding = GetMessageText(31428)
            Dim sfns As New SportalFileStore(config.SiteCode, BuildFolderPath(config.SiteCode))
            sfns.DeleteFolderFromServer()
        End If
        st_Sql = st_Sql.Replace(GetMessageText(485620), UploadString)
        ' The command's result is converted to a string and compared with a fixed message text to
        ' decide success.
        Return modSportal.Run_SportalSqlCmd(st_Sql).ToString() = GetMessageText(50742)
    End Function
    ''' <summary>
    ''' Builds a 6-character candidate and repeats the lookup with a new candidate while the query
    ''' returns rows. A Nothing table or an empty result ends the loop. The upperCase argument is
    ''' not read, because GenerateRandomCode is always called with True.
    ''' </summary>
    Public Function GenerateUniqueCode(Optional upperCase As Boolean = True) As String
        Dim versn As String = GenerateRandomCode(6, True)
        Dim strSb As String = GetMessageText(485650)
        Dim searching As Boolean = True
        Do While searching
            Dim st_Sql As String = strSb & GetMessageText(485784) & versn & GetMessageText(32296)
            Dim tbl As DataTable = modSportal.Get_SportalTable(st_Sql)
            If Not tbl Is Nothing AndAlso tbl.Rows.Count <> 0 Then
                versn = GenerateRandomCode(6, True)
            Else
                searching = False
            End If
        Loop
        Return versn
    End Function
    ''' <summary>
    ''' For each of the ln characters, 4 fresh random bytes become a UInt32 that is reduced modulo
    ''' 35 to pick an index from 0 to 34 in Chars. For example, a value of 100 gives 100 Mod 35 =
    ''' 30, so the character at index 30 is used. Chars must hold at least 35 characters, or
    ''' Substring throws.
    ''' </summary>
    Private Function GenerateRandomCode(Optional ln As Int32 = 8, Optional UpperCase As Boolean = False) As String
        Dim Chars As String = GetMessageText(485824)
        If UpperCase Then
            Chars = GetMessageText(485900)
        End If
        Using randNum As New System.Security.Cryptography.RNGCryptoServiceProvider()
        Dim sb As New System.Text.StringBuilder()
        Dim ltr As Int32
        Dim RandValue As Int32
        Dim randBytes(3) As Byte
        For ltr = 1 To ln Step 1
            randNum.GetBytes(randBytes)
            RandValue = CInt(BitConverter.ToUInt32(randBytes, 0) Mod 35UI)
            sb.Append(Chars.Substring(RandValue, 1))
        Next
        Return sb.ToString()
        End Using
    End Function
    ''' <summary>
    ''' Which onboarding records a staff lookup reads: all of them, or only those by status, or
    ''' the record found by PIN, email or staff code.
    ''' </summary>
    Public Enum StaffLookupMode
        All
        IsNew
        InProgress
        Completed
        ''' <summary>
        ''' The Select Case in LoadStaffInfo has no branch for ByPin, ByEmail or ByStaffCode, so
        ''' these modes add no mode-specific text to the query.
        ''' </summary>
        ByPin
        ByEmail
        ByStaffCode
    End Enum
    ''' <summary>
    ''' Builds the query in this order: base text, mode filter, optional suffix, a fixed separator,
    ''' and then the quoted staff code unless staffCode equals a specific message text. It then
    ''' replaces the site placeholder. Only the first row is used, and the function returns Nothing
    ''' when there are no rows.
    ''' </summary>
    Public Function LoadStaffInfo(staffCode As String, mode As StaffLookupMode, siteCode As String, addSuffix As Boolean) As OnBoardingStaffInfo
        Dim staffInfo As OnBoardingStaffInfo = Nothing
        Dim st_Sq As String = ""
        Dim res As DataTable
        st_Sq = GetMessageText(486004)
        Select Case mode
            Case StaffLookupMode.All
                st_Sq = st_Sq & GetMessageText(487204)
            Case StaffLookupMode.IsNew
                st_Sq += GetMessageText(487264)
            Case StaffLookupMode.InProgress
                st_Sq = st_Sq & GetMessageText(487334)
            Case StaffLookupMode.Completed
                st_Sq = st_Sq & GetMessageText(487420)
        End Select
        If addSuffix Then
            st_Sq = st_Sq & GetMessageText(487484)
        End If
        st_Sq = st_Sq & GetMessageText(4832)
        If staffCode <> GetMessageText(23088) Then
            st_Sq = st_Sq & GetMessageText(43104) & SharedUtils.Squote(staffCode)
        End If
        st_Sq = st_Sq.Replace(GetMessageText(487538), Replace(siteCode, "'", "''"))
        res = modSportal.Get_SportalTable(st_Sq)
        If Not res Is Nothing AndAlso res.Rows.Count > 0 Then
            ' The stored column is unscrambled first and then deserialized from XML, which
            ' reverses the order used by SendStaffEmail.
            staffInfo = GenericXmlSerializer.DeserializeObject(Of OnBoardingStaffInfo)(modSportal_SharedClasses.UnScrambleDataStr(CStr(res.Rows(0)(GetMessageText(464506)))))
            Dim staffTFN As SportalFileStore = staffInfo.TFNDeclarationAttachment
            ' Content is read only when a file name is recorded. If the content is still empty
            ' afterwards, the attachment is replaced with a fresh store that keeps the site code
            ' and virtual path.
            If staffTFN.FileStoreFileName <> "" Then
                staffTFN.ReadFromServer(staffInfo.SiteCode, staffTFN.FileStoreFileName)
            End If
            ' Clearing the local variable only drops this reference and leaves staffInfo's
            ' attachment unchanged.
            staffTFN = Nothing
            If staffInfo.TFNDeclarationAttachment.FileStoreFile = "" Then
                staffInfo.TFNDeclarationAttachment = New SportalFileStore(staffInfo.SiteCode, staffInfo.TFNDeclarationAttachment.VirtualStoragePath)
            End If
            Dim staffSFN As SportalFileStore = staffInfo.SFNDeclarationAttachment
            If staffSFN.FileStoreFileName <> "" Then
                staffSFN.ReadFromServer(staffInfo.SiteCode, staffSFN.FileStoreFileName)
            End If
            staffSFN = Nothing
            If staffInfo.SFNDeclarationAttachment.FileStoreFile = "" Then
                staffInfo.SFNDeclarationAttachment = New SportalFileStore(staffInfo.SiteCode, staffInfo.SFNDeclarationAttachment.VirtualStoragePath)
            End If
        End If
        Return staffInfo
    End Function
    Public Function IsValidEmailFormat(email As String) As Boolean
        Dim regbtn As String = ""
        regbtn = GetMessageText(487558)
        Dim regex As New System.Text.RegularExpressions.Regex(regbtn)
        ' Regex.IsMatch throws ArgumentNullException when email is Nothing.
        Return regex.IsMatch(email)
    End Function
    ''' <summary>
    ''' Lowercases and trims the input first, so a Nothing argument throws. An empty string returns
    ''' True. Otherwise the address needs exactly one "@", neither side may contain the separator
    ''' text, and the domain part must contain a second fixed text. For example, "a@b@c" splits into
    ''' 3 parts and returns False.
    ''' </summary>
    Public Function IsValidEmailAddress(emailAddress As String) As Boolean
        Dim email As Boolean
        emailAddress = emailAddress.ToLower().Trim()
        email = True
        Dim emailRegex As New System.Text.RegularExpressions.Regex(GetMessageText(34492))
        If emailAddress <> "" Then
            Dim Parts() As String = emailAddress.Split("@"c)
            If Parts.Length <> 2 Then
                email = False
            Else
                email = email And Not Parts(0).Contains(GetMessageText(4832)) AndAlso Not Parts(1).Contains(GetMessageText(4832))
                email = email And Parts(1).Contains(GetMessageText(17374))
            End If
        End If
        Return email
    End Function
    ''' <summary>
    ''' Save selects one SQL template, and every other action selects another. The declaration
    ''' attachments are written first, and then the scrambled XML and the staff fields replace
    ''' placeholders in filename, which holds command text rather than a file name. Serialization
    ''' that yields an empty string throws instead of returning False.
    ''' </summary>
    Public Function SendStaffEmail(userName As String, staff As OnBoardingStaffInfo, action As eUpdateactions) As Boolean
        Dim filename As String = ""
        Dim msg As String = ""
        Dim strAction As String

        Select Case action
            Case eUpdateactions.Save
                strAction = GetMessageText(488104)
                filename = GetMessageText(490324) & GetMessageText(4832) & strAction
            Case Else
                filename = GetMessageText(492220)
        End Select

        msg = GetMessageText(5324)
        ' An attachment is written only when it exists and has both a file name and content.
        If staff.TFNDeclarationAttachment Is Nothing = False AndAlso (staff.TFNDeclarationAttachment.FileStoreFileName <> "" And staff.TFNDeclarationAttachment.FileStoreFile <> "") Then
            staff.TFNDeclarationAttachment.WriteToServer(staff.TFNDeclarationAttachment.FileStoreSiteCode)
        End If
        If staff.SFNDeclarationAttachment Is Nothing = False AndAlso (staff.SFNDeclarationAttachment.FileStoreFileName <> "" And staff.SFNDeclarationAttachment.FileStoreFile <> "") Then
            staff.SFNDeclarationAttachment.WriteToServer(staff.SFNDeclarationAttachment.FileStoreSiteCode)
        End If
        Dim st_serialise As String = GenericXmlSerializer.SerializeObject(Of OnBoardingStaffInfo)(staff)
        If st_serialise <> "" Then
            Dim st_ScrambleData As String = modSportal_SharedClasses.ScrambleDataStr(st_serialise)
            filename = filename.Replace(GetMessageText(91464), EscapeSqlValue(staff.SiteCode))
            filename = filename.Replace(GetMessageText(461188), EscapeSqlValue(staff.PinCode))
            filename = filename.Replace(GetMessageText(125316), EscapeSqlValue(staff.FirstName))
            filename = filename.Replace(GetMessageText(461166), EscapeSqlValue(staff.Surname))
            ' A DOB equal to the default Date value is replaced by a fixed text instead of being
            ' formatted.
            filename = filename.Replace(GetMessageText(462148), If(staff.DOB <> Nothing, staff.DOB.ToString(GetMessageText(17108)), GetMessageText(31428)))
            filename = filename.Replace(GetMessageText(125342), EscapeSqlValue(staff.EmployeeEmail))
            filename = filename.Replace(GetMessageText(492510), If(staff.PayrollEmailSent, GetMessageText(12138), GetMessageText(12132)))
            ' A sent-on timestamp is formatted only when its matching sent flag is True, and
            ' otherwise a fixed text is used.
            filename = filename.Replace(GetMessageText(492550), If(staff.PayrollEmailSent, staff.PayrollEmailSentOn.ToString(GetMessageText(34360)), GetMessageText(31428)))
            filename = filename.Replace(GetMessageText(492594), If(staff.WelcomeEmailSent, GetMessageText(12138), GetMessageText(12132)))
            filename = filename.Replace(GetMessageText(492634), If(staff.WelcomeEmailSent, staff.WelcomeEmailSentOn.ToString(GetMessageText(34360)), GetMessageText(31428)))
            ' The local time and the UTC time are both taken from separate Date.Now calls.
            filename = filename.Replace(GetMessageText(492678), Date.Now.ToString(GetMessageText(34360)))
            filename = filename.Replace(GetMessageText(492718), Date.Now.ToUniversalTime().ToString(GetMessageText(34360)))
            filename = filename.Replace(GetMessageText(492754), EscapeSqlValue(st_ScrambleData))
            filename = filename.Replace(GetMessageText(492800), CInt(staff.OnBoardingStatus).ToString())
            filename = filename.Replace(GetMessageText(492840), Replace(userName, "'", "''"))
            ' An empty StaffCode is replaced by a fixed text, and any other value has its quotes
            ' doubled.
            filename = filename.Replace(GetMessageText(492878), If(staff.StaffCode = "", GetMessageText(44792), Replace(staff.StaffCode, "'", "''")))
            filename = filename.Replace(GetMessageText(492904), GetMessageText(31428))
            msg = modSportal.Run_SportalSqlCmd(filename)
            Return msg = GetMessageText(50742)
        Else
            Throw New Exception(GetMessageText(492920))
        End If
    End Function
    ''' <summary>
    ''' Returns the table from Get_SportalTable unchanged, which may be Nothing or empty.
    ''' </summary>
    Public Function GetStaffRecords(siteCode As String) As DataTable
        Dim st_Sql As String = GetMessageText(493034) & GetMessageText(63856) & SharedUtils.Squote(siteCode)
        Dim tlsregcode As DataTable = modSportal.Get_SportalTable(st_Sql + GetMessageText(494436))
        Return tlsregcode
    End Function
End Module
End Namespace
