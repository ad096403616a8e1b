' Keeps one file in memory as base64 text along with its MD5 hash, file name, site code and
' virtual storage path, and moves it between local disk and the dramerex_filestore table. AddFile
' loads a local file. WriteToServer inserts it after passing the base64 through ScrambleDataStr.
' ReadFromServer finds a row by storage path, MD5 and site code and restores the unscrambled
' content and metadata, and GetFileToDisk decodes the base64 back into a file. The FileStoreFile
' getter calls ReadFromServer when the content is empty and the id is positive, so storage path,
' site code and MD5 must already be set.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Convert
Imports System.Security.Cryptography

Namespace WelroDex.SportalRestAPI
Public Module modDramerexFileStore
    <Serializable()> Public Class DramerexFileStore
        ' fields
        Dim sComment As String = "Dramerex Database FileStore"
        ''' <summary>
        ''' Only ids above zero let the FileStoreFile getter query the database, so -1 or 0 never
        ''' trigger a load.
        ''' </summary>
        Dim nFileStoreId As Long = -1  ' -1 = NEW entry , # = edit entry 
        Dim sFileStoreOriginalFormatMD5 As String = ""
        Dim sFileStoreSiteCode As String = ""
        Dim sFileStoreFileName As String = ""
        ''' <summary>
        ''' An empty value is treated as not yet loaded by the FileStoreFile getter.
        ''' </summary>
        Dim sFileStoreFile As String = "" ' base64 encoded version of orignal file 
        Dim sVirtualStoragePath As String = ""
        Dim oUtils As New Utils
        ' properties
        Public Property FileStoreId() As Long
            Get
                Return nFileStoreId
            End Get
            Set(ByVal value As Long)
                nFileStoreId = value
            End Set
        End Property
        Public Property FileStoreOriginalFormatMD5() As String
            Get
                Return sFileStoreOriginalFormatMD5
            End Get
            Set(ByVal value As String)
                sFileStoreOriginalFormatMD5 = value
            End Set
        End Property
        Public Property FileStoreSiteCode() As String
            Get
                Return sFileStoreSiteCode
            End Get
            Set(ByVal value As String)
                sFileStoreSiteCode = value
            End Set
        End Property
        Public Property FileStoreFileName() As String
            Get
                Return sFileStoreFileName
            End Get
            Set(ByVal value As String)
                sFileStoreFileName = value
            End Set
        End Property
        ''' <summary>
        ''' XmlIgnore keeps the content out of XML serialization, so a deserialized instance carries
        ''' only metadata and reloads the content on first read if its id is positive.
        ''' </summary>
        <XmlIgnore()> Public Property FileStoreFile() As String
            Get
                ' If ReadFromServer finds no row the field stays empty, "" is returned, and every
                ' later read queries again.
                If sFileStoreFile = "" Then
                    If nFileStoreId > 0 Then
                        Me.ReadFromServer(Me.FileStoreSiteCode, Me.FileStoreOriginalFormatMD5)
                    End If

                End If
                Return sFileStoreFile
            End Get
            Set(ByVal value As String)
                sFileStoreFile = value
            End Set
        End Property
        Public Property VirtualStoragePath() As String
            Get
                Return sVirtualStoragePath
            End Get
            Set(ByVal value As String)
                sVirtualStoragePath = value
            End Set
        End Property
        ' methods
        Function ConvertFileToBase64(fileName As String) As String
            Dim fileData() As Byte = File.ReadAllBytes(fileName)
            Return Convert.ToBase64String(fileData)
        End Function
        ''' <summary>
        ''' The storage path goes through oUtils.RemoveInvalidPathNameChars before it is kept, and
        ''' it later acts as a key in every query.
        ''' </summary>
        Public Sub New(ByVal SiteCode As String, ByVal VirtualPathForStorage As String)
            Me.FileStoreSiteCode = SiteCode
            Me.VirtualStoragePath = oUtils.RemoveInvalidPathNameChars(VirtualPathForStorage, "")
        End Sub
        ''' <summary>
        ''' Streams the whole file through MD5 and builds a 32-character string, two lowercase hex
        ''' digits per byte of the 16-byte hash, for example byte 10 becomes "0a".
        ''' </summary>
        Public Function MD5Value(ByVal Filename As String) As String
            Using md5Hasher As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Using FS As IO.FileStream = IO.File.OpenRead(Filename)
            Dim MD5ValueStr As String = ""

            'Compute Hash For Each FileStream Opened
            ' For the location to start reading.
            FS.Position = 0

            'Compute Hash For Each FileStream 
            Dim MD5Bytes As Byte() = md5Hasher.ComputeHash(FS)

            'Write Each Byte Hash To A Hex String
            For i As Integer = 0 To MD5Bytes.Length - 1
                MD5ValueStr += MD5Bytes(i).ToString("x2")
            Next

            ' The Using blocks also dispose both objects when Return leaves them.
            FS.Close()
            Return MD5ValueStr.ToLower
            End Using
            End Using
        End Function
        ''' <summary>
        ''' The file is read twice, once for the hash and once for base64. GetName drops the
        ''' directory, so "C:\docs\a.pdf" is stored as "a.pdf".
        ''' </summary>
        Public Sub AddFile(ByVal Filename As String)
            Dim sFilenameOnly As String = My.Computer.FileSystem.GetName(Filename)
            Me.FileStoreOriginalFormatMD5 = Me.MD5Value(Filename)
            Me.FileStoreFile = Me.ConvertFileToBase64(Filename)
            Me.FileStoreFileName = sFilenameOnly
        End Sub
        ''' <summary>
        ''' Example: SaveToPath "C:\out" becomes "C:\out\", an empty one becomes the temp folder,
        ''' and a name like "x/y\z.txt" is reduced to "z.txt", giving "C:\out\z.txt".
        ''' </summary>
        Public Function GetFileToDisk(Optional ByVal SaveToPath As String = "", Optional ByVal SaveTofilenameOnly As String = "") As String
            Dim compressed_bytes() As Byte
            Dim FullPathFileName As String = ""
            If SaveToPath = "" Then
                SaveToPath = IO.Path.GetTempPath
            End If
            If Not SaveToPath.EndsWith("\") Then
                SaveToPath = SaveToPath & "\"
            End If
            If SaveTofilenameOnly = "" Then
                SaveTofilenameOnly = Me.FileStoreFileName
            Else
                SaveTofilenameOnly = SaveTofilenameOnly.Split("\"c, "/"c)(SaveTofilenameOnly.Split("\"c, "/"c).Length - 1)
            End If
            FullPathFileName = SaveToPath & SaveTofilenameOnly
            ' Reading FileStoreFile here may trigger a database load. Decoding happens before the
            ' delete, so bad base64 throws before any existing file is touched.
            compressed_bytes = Convert.FromBase64String(Me.FileStoreFile)
            Try
                ' Any existing file is removed first. Errors such as a missing file are ignored
                ' because WriteAllBytes creates or overwrites the target anyway.
                My.Computer.FileSystem.DeleteFile(FullPathFileName, CType(0, FileIO.UIOption), CType(0, FileIO.RecycleOption))
            Catch ex As Exception
                'nada , continue and try to save it 
            End Try
            IO.File.WriteAllBytes(FullPathFileName, compressed_bytes)
            Return FullPathFileName
        End Function
        ''' <summary>
        ''' Returns True when Run_SportalSqlCmd returns anything but Nothing. With an empty file
        ''' name every row under the path and site is deleted, just as in DeleteFolderFromServer.
        ''' </summary>
        Public Function DeleteFileFromServer() As Boolean
            Dim bResult As Boolean = True
            Dim this_sql As String = ""
            this_sql = "delete from dramerex_filestore where dramerex_filestore_virtual_storage_path = '" & SqlText(Me.VirtualStoragePath) & "' and dramerex_filestore_site_code = '" & SqlText(Me.FileStoreSiteCode) & "'"
            If FileStoreFileName <> "" Then
                this_sql = this_sql & " and dramerex_filestore_filename = '" & SqlText(Me.FileStoreFileName) & "'"
            End If
            If Not modSportal.Run_SportalSqlCmd(this_sql) Is Nothing Then
                bResult = True
            Else
                bResult = False
            End If
            Return bResult
        End Function
        Public Function DeleteFolderFromServer() As Boolean
            Dim bResult As Boolean = True
            Dim sDeleteSql As String = "delete from dramerex_filestore where dramerex_filestore_virtual_storage_path = '" & SqlText(Me.VirtualStoragePath) & "' and dramerex_filestore_site_code = '" & SqlText(Me.FileStoreSiteCode) & "'"
            If Not modSportal.Run_SportalSqlCmd(sDeleteSql) Is Nothing Then
                bResult = True
            Else
                bResult = False
            End If
            Return bResult
        End Function
        ''' <summary>
        ''' The storage path comes from Me.VirtualStoragePath, not a parameter. Only the first
        ''' matching row is used. On a null table or no rows it returns False and leaves every field
        ''' unchanged.
        ''' </summary>
        Public Function ReadFromServer(ByVal SiteCode As String, ByVal MD5Str As String) As Boolean
            Dim dt As DataTable
            Dim sql As String = "select * from dramerex_filestore where dramerex_filestore_virtual_storage_path = '" & SqlText(Me.VirtualStoragePath) & "' and dramerex_filestore_original_MD5 = '" & SqlText(MD5Str) & "' and dramerex_filestore_site_code = '" & SqlText(SiteCode) & "'"

            dt = restModSportal.Get_SportalTable(sql)
            If dt Is Nothing Then
                Return False
            End If
            If dt.Rows.Count <= 0 Then
                Return False
            End If

            Dim sScrambledData As String = CType(dt.Rows(0)("dramerex_filestore_file_data"), String)
            ' unscramble the scrambled data...
            Me.FileStoreFile = modSportal_SharedClasses.UnScrambleDataStr(sScrambledData)
            Me.VirtualStoragePath = CType(dt.Rows(0)("dramerex_filestore_virtual_storage_path"), String)
            Me.FileStoreFileName = CType(dt.Rows(0)("dramerex_filestore_filename"), String)
            Me.FileStoreId = CType(dt.Rows(0)("dramerex_filestore_id"), Long)
            Me.FileStoreSiteCode = CType(dt.Rows(0)("dramerex_filestore_site_code"), String)
            Return True
        End Function
        ''' <summary>
        ''' Always inserts and ignores FileStoreId, so writing an entry that was read earlier adds
        ''' another row rather than replacing it.
        ''' </summary>
        Public Function WriteToServer(ByVal SiteCode As String) As Boolean
            Dim sql As String = ""
            Dim bWriteUpdateSql As Boolean = True
            Dim sScrambledData As String = ""
            Dim sResult As String
            ' scramble the unscrambled data for writing...
            sScrambledData = modSportal_SharedClasses.ScrambleDataStr(Me.FileStoreFile)

            sql = "insert into dramerex_filestore(dramerex_filestore_site_code, dramerex_filestore_original_MD5, dramerex_filestore_file_data, dramerex_filestore_virtual_storage_path, dramerex_filestore_filename) values('" & _
                SqlText(SiteCode) & "','" & _
                SqlText(Me.FileStoreOriginalFormatMD5) & "'," & _
                sScrambledData & ", '" & _
                SqlText(Me.VirtualStoragePath) & "', '" & _
                SqlText(Me.FileStoreFileName) & "')"
            sResult = modSportal.Run_SportalSqlCmd(sql)

            ' A Nothing result throws with the full SQL text. Otherwise success means the result
            ' string equals exactly "True".
            If sResult Is Nothing Then
                Throw New Exception("Sql could not be generated : " & sql)
            End If
            bWriteUpdateSql = (sResult = "True")
            Return bWriteUpdateSql
        End Function
        ''' <summary>
        ''' Doubles single quotes so a value can sit inside a quoted SQL literal, for example
        ''' O'Brien becomes O''Brien. Nothing passes through and joins into the string as empty.
        ''' </summary>
        Private Shared Function SqlText(ByVal value As String) As String
            If value Is Nothing Then
                Return value
            End If
            Return value.Replace("'", "''")
        End Function

    End Class

End Module
End Namespace
