' Holds one stored file as a Base64 string together with its MD5 hash, file name, site code and
' virtual storage path, and moves it between local disk and the server-side file store. AddFile
' fills the object from a local file; WriteToServer, ReadFromServer and the two delete methods
' then act on the server using these properties. GetFileToDisk writes the content back out as
' bytes. FileStoreFile is loaded lazily: reading it while empty on an object with a positive
' FileStoreId triggers ReadFromServer. Each server method checks ManageUpDates to choose between a
' helper that takes the whole object and a hand-built SQL command.
Imports System.IO
Imports System.Security.Cryptography

Namespace WelroDex
<System.Serializable()> Public Class SportalFileStore
    Private SPC_DataFldSplitter As String = Chr(216)
    Public Property FileStoreId As Long = -1
    Public Property FileStoreOriginalFormatMD5 As String = ""
    Public Property FileStoreSiteCode As String = ""
    Private PrivateFileStoreFileName As String = ""
    Public Property FileStoreFileName() As String
        Get
            Return PrivateFileStoreFileName
        End Get
        Set(value As String)
            PrivateFileStoreFileName = value
        End Set
    End Property
    Private PrivateFileStoreFile As String = ""
    ''' <summary>
    ''' Kept out of XML serialization, so a serialized copy carries only the metadata and the
    ''' content is fetched again when the property is read.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property FileStoreFile() As String
        Get
            ' An empty backing field with FileStoreId above zero means the object describes a
            ' stored record whose content has not been fetched. The getter then returns whatever
            ' the field holds after ReadFromServer, which may still be empty. A new object keeps
            ' FileStoreId at -1, so it never reaches the server here.
            If PrivateFileStoreFile = "" Then
                If FileStoreId > 0 Then
                    ReadFromServer(FileStoreSiteCode, FileStoreOriginalFormatMD5)
                Else
                    Return PrivateFileStoreFile
                End If
            End If

            Return PrivateFileStoreFile
        End Get
        Set(value As String)
            PrivateFileStoreFile = value
        End Set
    End Property

    Public Property VirtualStoragePath As String = ""
    Private ManageUpDates As Boolean = True
    Private U As New Utils

    'Pass this a file name, get back the full binary for storage in the database
    Public Function ConvertFileToBase64(fileName As String) As String
        Return Convert.ToBase64String(System.IO.File.ReadAllBytes(fileName))
    End Function

    Sub New(ByVal SiteCode As String, ByVal VirtualPathForStorage As String)
        Me.FileStoreSiteCode = SiteCode
        ' The path is cleaned once here; every server command and the server's matching of folders
        ' use this cleaned value.
        Me.VirtualStoragePath = U.RemoveInvalidPathNameChars(VirtualPathForStorage, "")
    End Sub

    Public Function MD5Value(ByVal Filename As String) As String
        Dim MD5Bytes() As Byte
        Dim FileObj As System.IO.FileStream
        Dim i As Integer
        Dim Result As String

        Using TheMD5 = MD5.Create()

        FileObj = File.OpenRead(Filename)
        Try
        Result = ""
        FileObj.Position = 0 ' Make sure that we are looking at the beginning of the file!

        MD5Bytes = TheMD5.ComputeHash(FileObj)
        Finally
        FileObj.Close()
        End Try
        End Using

        ' Each byte becomes two lowercase hex digits, for example 10 becomes "0a". The 16-byte MD5
        ' therefore yields a 32-character string, the form stored in FileStoreOriginalFormatMD5.
        For i = 0 To MD5Bytes.Length - 1
            Result = Result & MD5Bytes(i).ToString("x2")
        Next i

        Return Result.ToLower
    End Function

    Public Sub AddFile(ByVal Filename As String)
        Dim MyFName As String
        Dim myMD5 As String
        ' GetName keeps only the last path component, for example "C:\docs\report.pdf" gives
        ' "report.pdf". The directory is not stored.
        MyFName = My.Computer.FileSystem.GetName(Filename)
        ' The file is read twice, once for the hash and once for the Base64 content. If it changes
        ' between the reads, the hash and the content can differ.
        myMD5 = MD5Value(Filename)
        Me.FileStoreOriginalFormatMD5 = myMD5
        Me.FileStoreFileName = MyFName
        Me.FileStoreFile = ConvertFileToBase64(Filename)

    End Sub

    Public Function GetFileToDisk(Optional SaveToPath As String = "", Optional SaveTofilenameOnly As String = "") As String
        Dim imageBytes As Byte()
        Dim imageWritePath As String = ""

        If SaveToPath = "" Then
            SaveToPath = System.IO.Path.GetTempPath()
        End If
        ' A path such as "C:\out" becomes "C:\out\", so the simple concatenation below gives
        ' "C:\out\x.pdf".
        If Not SaveToPath.EndsWith("\") Then
            SaveToPath += "\"
        End If
        If SaveTofilenameOnly = "" Then
            SaveTofilenameOnly = Me.FileStoreFileName
        Else
            ' Keeps only the text after the last backslash or forward slash, so a supplied name cannot point
            ' outside SaveToPath.
            SaveTofilenameOnly = SaveTofilenameOnly.Split("\"c, "/"c)(SaveTofilenameOnly.Split("\"c, "/"c).Length - 1)
        End If

        imageWritePath = SaveToPath & SaveTofilenameOnly
        ' Reading FileStoreFile may trigger a server load. An empty or invalid Base64 string makes
        ' FromBase64String throw before anything is written.
        imageBytes = Convert.FromBase64String(Me.FileStoreFile)

        ' Any existing file is removed first, and a failed delete, such as one for a file that
        ' does not exist, is ignored. WriteAllBytes still throws if the target cannot be written.
        Try
            My.Computer.FileSystem.DeleteFile(imageWritePath, CType(0, FileIO.UIOption), CType(0, FileIO.RecycleOption))
        Catch ex As Exception
        End Try
        System.IO.File.WriteAllBytes(imageWritePath, imageBytes)

        Return imageWritePath
    End Function

    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then
            Return Value
        End If
        ' Doubles every single quote so the value stays inside the N'...' literal, for example
        ' O'Brien becomes O''Brien.
        Return Value.Replace("'", "''")
    End Function

    Public Function DeleteFileFromServer() As Boolean
        Dim SysAdminCmd As String
        DeleteFileFromServer = True
        SysAdminCmd = ""
        ' When ManageUpDates is set, the helper's outcome is not checked, so this method returns
        ' True.
        If Me.ManageUpDates = True Then
            DeleteFileFromSportalFileStore(Me)
        Else
            SysAdminCmd = "SystemAdmin_Delete_File_From_FileStore @SiteCode = N'[SiteCode]', @VirtualStorageLocationPath=N'[VirtualPath]'"
            If Me.FileStoreFileName <> "" Then
                ' The placeholder named [MD5] is filled with FileStoreFileName, not the hash.
                ' Without a name, the command names only the site and the virtual path.
                SysAdminCmd += " , @FileStoreFileName = N'[MD5]'"
            End If
            SysAdminCmd = SysAdminCmd.Replace("[MD5]", SqlText(Me.FileStoreFileName))
            SysAdminCmd = SysAdminCmd.Replace("[SiteCode]", SqlText(Me.FileStoreSiteCode))
            SysAdminCmd = SysAdminCmd.Replace("[VirtualPath]", SqlText(Me.VirtualStoragePath))
            If Run_SportalSqlCmd(SysAdminCmd) Is Nothing Then
                DeleteFileFromServer = False
            Else
                DeleteFileFromServer = True
            End If
        End If
    End Function

    Public Function DeleteFolderFromServer() As Boolean
        Dim SysAdminCmd As String
        DeleteFolderFromServer = True
        If Me.ManageUpDates = True Then
            DeleteFolderFromSportalFileStore(Me)
        Else
            ' This is the same command as the file delete, but with no file name parameter, so it
            ' addresses everything under the virtual path for the site.
            SysAdminCmd = "SystemAdmin_Delete_File_From_FileStore @SiteCode = N'[SiteCode]', @VirtualStorageLocationPath=N'[VirtualPath]'"
            SysAdminCmd = SysAdminCmd.Replace("[SiteCode]", SqlText(Me.FileStoreSiteCode)).Replace("[VirtualPath]", SqlText(Me.VirtualStoragePath))
            If Run_SportalSqlCmd(SysAdminCmd) Is Nothing Then
                DeleteFolderFromServer = False
            Else
                DeleteFolderFromServer = True
            End If
        End If
    End Function

    Public Function ReadFromServer(ByVal SiteCode As String, ByVal MD5Str As String) As Boolean
        Dim SysAdminCmd As String
        Dim dt As System.Data.DataTable
        Dim ReaD64Str As String
        ReadFromServer = True
        If Me.ManageUpDates = True Then
            ' Here the result comes from the helper, and the SiteCode and MD5Str arguments are not
            ' used on this branch.
            ReadFromServer = GetFileFromSportalFileStore(Me)
        Else
            SysAdminCmd = "SystemAdmin_Get_File_From_FileStore @SiteCode = N'[SiteCode]', @FileStoreMD5 = N'[MD5]', @VirtualStorageLocationPath=N'[VirtualPath]'"
            SysAdminCmd = SysAdminCmd.Replace("[MD5]", SqlText(MD5Str)).Replace("[SiteCode]", SqlText(SiteCode)).Replace("[VirtualPath]", SqlText(Me.VirtualStoragePath))
            dt = Get_SportalTable(SysAdminCmd)
            If dt Is Nothing Then
                Return False
            End If
            ' Only the first row is used. Its values replace this object's content, path, name, id
            ' and site code, so a match can move the object to the stored path.
            If dt.Rows.Count > 0 Then
                ReaD64Str = CStr(dt.Rows(0).Item("Base64_Str"))
                Me.FileStoreFile = UnScrambleDataStr(ReaD64Str)
                Me.VirtualStoragePath = CStr(dt.Rows(0).Item("VirtualStorageLocationPath"))
                Me.FileStoreFileName = CStr(dt.Rows(0).Item("FileStoreFileName"))
                Me.FileStoreId = CLng(dt.Rows(0).Item("FileStoreId"))
                Me.FileStoreSiteCode = CStr(dt.Rows(0).Item("FileStore_SiteCode"))

                ReadFromServer = True
            Else
                Return False
            End If
        End If
    End Function

    Public Function WriteToServer(ByVal SiteCode As String) As Boolean
        Dim SysAdminCmd As String
        Dim ReaD64Str As String
        Dim SQLReturn As String
        SysAdminCmd = ""
        WriteToServer = True
        If Me.ManageUpDates = True Then
            WriteToServer = WriteFileToSportalFileStore(Me)
        Else
            ReaD64Str = ""
            ' The content is passed through ScrambleDataStr before it is embedded in the command.
            ' ReadFromServer reverses this with UnScrambleDataStr.
            ReaD64Str = ScrambleDataStr(Me.FileStoreFile)
            SysAdminCmd = "SystemAdmin_Write_File_To_FlieStore_Manage @FileStoreMD5 = N'[MD5]', @FileStoreSiteCode = N'[SiteCode]', @FileStoreBin64Str = N'[FileStoreBin64Str]', @FileStoreFileName = N'[FileStoreFileName]', @VirtualStoragePath = N'[VirtualStoragePath]'"
            SysAdminCmd = SysAdminCmd.Replace("[MD5]", SqlText(Me.FileStoreOriginalFormatMD5))
            SysAdminCmd = SysAdminCmd.Replace("[SiteCode]", SqlText(SiteCode))
            SysAdminCmd = SysAdminCmd.Replace("[VirtualStoragePath]", SqlText(Me.VirtualStoragePath))
            SysAdminCmd = SysAdminCmd.Replace("[FileStoreBin64Str]", SqlText(ReaD64Str))
            SysAdminCmd = SysAdminCmd.Replace("[FileStoreFileName]", SqlText(Me.FileStoreFileName))
            SQLReturn = Run_SportalSqlCmd(SysAdminCmd)
            If SQLReturn Is Nothing Then
                ' A Nothing result from the command is treated as a failure and raises an
                ' exception instead of returning False.
                Throw New Exception("Error writing file to server - FileStoreId" & SysAdminCmd)
            Else
                ' Only the exact reply "0" counts as success, and any other reply returns False.
                If SQLReturn = "0" Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

End Class
End Namespace
