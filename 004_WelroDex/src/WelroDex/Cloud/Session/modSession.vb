Imports System.IO


Namespace WelroDex.Cloud.Session


    ''' <summary>
    ''' Contains global objects related to the current
    ''' user session on the client device.
    ''' 
    ''' Use this module to reference session Username, etc.
    ''' </summary>
    Public Module modSession

        <Flags()> _
        Public Enum enumStatus As Integer
            OK = 0
            ALL = 512
            ' The same GetRosterFileDates calls pass CType(0, enumStatus) in their twins
            ' (frmJobsByRoleOld, frmMultiSiteTimeSheets.5): suppress nothing.
            None = OK
            Submitted = OK
            ' App.RosterHelpers.LoadRosterDatesIntoList passes this name for the same call.
            [Default] = OK
            ' RosterPrinting3.PrintReports passes this name; no twin of its call passes 0, so it
            ' has its own flag (GetRosterFileDates reads none of them; only ALL is ever tested).
            ROSTER = 1
        End Enum

        Public Username As String

        Public DisableChangesToDataOnServer As Boolean

        Private _OrigSqlUsername As String
        Private _OrigHost As String
        Private _OrigSqlPassword As String
        Private _OrigLocation As String
        Private _OrigUserDesc As String
        Private _Host As String

        ' The key material is in no file of the program; like the zeroed salt of Core's password
        ' encryption, these stand as zeroed placeholders of Rijndael's sizes (256-bit key, 128-bit IV).
        Private _DataKey As Byte() = New Byte(31) {}
        Private _DataIV As Byte() = New Byte(15) {}
        Private _TrackerKey As Byte() = New Byte(31) {}
        Private _TrackerIV As Byte() = New Byte(15) {}

        Public ReadOnly Property OrigHost As String
            Get
                Return _OrigHost
            End Get
        End Property

        Public ReadOnly Property OrigUsername As String
            Get
                Return _OrigSqlUsername
            End Get
        End Property

        Public ReadOnly Property OrigPassword As String
            Get
                Return _OrigSqlPassword
            End Get
        End Property

        Public ReadOnly Property OrigLocation As String
            Get
                Return _OrigLocation
            End Get
        End Property

        Public ReadOnly Property OrigUserDesc As String
            Get
                Return _OrigUserDesc
            End Get
        End Property

        Public ReadOnly Property Host As String
            Get
                Return _Host
            End Get
        End Property

        ''' <summary>
        ''' Username is always replaced. The original SQL username changes only when
        ''' alsoForceOrigLoginDetails is True. The original host, password, location and description
        ''' are never changed here.
        ''' </summary>
        Public Sub ForceLoginDetails _
            ( _
                Stub As String, _
                newUsername As String, _
                Stub2 As String, _
                alsoForceOrigLoginDetails As Boolean _
            )
            Username = newUsername
            If Not alsoForceOrigLoginDetails Then
                Exit Sub
            End If
            _OrigSqlUsername = newUsername
        End Sub

        ''' <summary>
        ''' Reads an encrypted, compressed file from disk
        ''' and returns its contents as a string.
        ''' </summary>
        Public Function ReadTheXML _
            ( _
                useTrackerKey As Boolean, _
                Directory As String, _
                FileName As String, _
                Optional Stub As Boolean = False, _
                Optional Stub1 As Boolean = False, _
                Optional ByRef outSuccess As Boolean = False, _
                Optional Stub3 As Boolean = False, _
                Optional Stub4 As Boolean = False _
            ) As String

            ' The flag is reset first, so any exit before the end reports failure.
            outSuccess = False
            ' A missing or unreadable file yields "" rather than Nothing.
            Dim outString As String = "" ' In case it fails; at least we return an empty string

            Dim WholeFile As String = Directory
            ' Directory must not be Nothing. This call is outside the Try and would throw to the
            ' caller.
            If Not WholeFile.EndsWith("\") Then
                WholeFile += "\"
            End If
            WholeFile += FileName

            If My.Computer.FileSystem.FileExists(WholeFile) Then
                Dim fx As FileStream = Nothing ' file stream for reading the file
                If My.Computer.FileSystem.FileExists(WholeFile) Then
                    Try
                        fx = New FileStream(WholeFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        Dim rm As New System.Security.Cryptography.RijndaelManaged
                        Dim Stream As System.Security.Cryptography.CryptoStream
                        Dim Decryptor As System.Security.Cryptography.ICryptoTransform
                        If useTrackerKey Then
                            ' A key or IV of Nothing makes this throw, and the Catch below reports
                            ' it as a read error.
                            Decryptor = rm.CreateDecryptor(_TrackerKey, _TrackerIV)
                        Else
                            Decryptor = rm.CreateDecryptor(_DataKey, _DataIV)
                        End If
                        Stream = New System.Security.Cryptography.CryptoStream( _
                                fx, _
                            Decryptor, _
                            System.Security.Cryptography.CryptoStreamMode.Read)

                        ' The buffer is sized to the encrypted file, which is never smaller than
                        ' the decrypted data it holds. CInt throws OverflowException for files
                        ' over Integer.MaxValue bytes, and the Catch below reports that as a read
                        ' error.
                        Dim outBytes As Byte() = _
                            New Byte(CInt(fx.Length() - 1)) {}
                        Stream.Read(outBytes, 0, CInt(fx.Length))
                        Stream.Close()
                        Decryptor.Dispose()

                        Dim inflator As New Aced.Compression.AcedInflator()
                        Dim unencryptedAndDecompressedBytes() As Byte = _
                            New Byte(Aced.Compression.AcedInflator.GetDecompressedLength(outBytes, 0) - 1) {}
                        inflator.Decompress(outBytes, 0, unencryptedAndDecompressedBytes, 0)

                        ' Done: At this point the byte array "unencryptedAndDecompressedBytes" holds our serializedObject  
                        ' or serializedCollection.
                        outString = System.Text.Encoding.ASCII.GetString(unencryptedAndDecompressedBytes)

                        ' Done: a string should be holding our serialized object at this point in time.

                        fx.Close()
                        fx.Dispose()

                        outSuccess = True
                    Catch ex1 As Exception
                        Dim UseEx As Exception = Nothing
                        UseEx = ex1
                        Try
                            ' fx is Nothing if the FileStream constructor failed. The empty Catch
                            ' absorbs the resulting exception.
                            fx.Close()
                            fx.Dispose()
                        Catch
                        End Try
                        Dim errString As String = "Error reading: " & WholeFile & ": "
                        ' Inner exceptions are walked, so the message shows the root cause from
                        ' the crypto or compression layer.
                        While UseEx IsNot Nothing
                            errString += ControlChars.NewLine + UseEx.Message
                            UseEx = UseEx.InnerException
                        End While
                        MsgBox(errString)
                    End Try
                End If
                ' This repeats the close for the path where the Try never ran or failed before
                ' closing. Errors from a second close are ignored.
                Try
                    fx.Close()
                    fx.Dispose()
                Catch
                End Try
                ' The backup is taken only after the file decrypted and decompressed without
                ' error.
                If outSuccess Then
                    Try
                        ' Keep a backup of the file that was read successfully.
                        My.Computer.FileSystem.CopyFile(WholeFile, WholeFile + ".TMP", True)
                    Catch
                    End Try
                End If
            End If

            Return outString

        End Function

        ''' <summary>
        ''' Compresses the ASCII bytes of JSON, encrypts them with the data or tracker key, and
        ''' writes them to a ".new" file. The target is replaced from that file only when its
        ''' contents differ.
        ''' </summary>
        Public Function WriteTheXML _
            ( _
                useTrackerKey As Boolean, _
                Directory As String, _
                FileName As String, _
                JSON As String, _
                Optional Stub As Boolean = False, _
                Optional Stub1 As Boolean = False, _
                Optional ByRef Stub2 As String = "", _
                Optional Stub3 As Boolean = False _
            ) As Boolean

            ' The result is True only when the temp file was copied over the target.
            WriteTheXML = False
            Dim WholeFile As String = Directory

            ' The directory is created before the file name is appended, so a missing folder does
            ' not fail the write.
            If Not My.Computer.FileSystem.DirectoryExists(WholeFile) Then
                My.Computer.FileSystem.CreateDirectory(WholeFile)
            End If

            If Not WholeFile.EndsWith("\") Then
                WholeFile += "\"
            End If
            WholeFile += FileName

            Dim fx As FileStream = Nothing ' file stream for writing the file

            Try
                ' ASCII encoding turns any character above 127 into "?". Only ASCII text survives
                ' a write and read unchanged.
                Dim bytesToCompress() As Byte = System.Text.Encoding.ASCII.GetBytes(JSON)

                ' FileMode.Create truncates any temp file left by an earlier run. FileShare.Read
                ' lets readers open it but blocks other writers.
                fx = New FileStream(WholeFile + ".new", FileMode.Create, FileAccess.ReadWrite, FileShare.Read)

                Dim compressor As New Aced.Compression.AcedDeflator()
                Dim unencryptedAndCompressedBytes() As Byte = _
                    compressor.Compress(bytesToCompress, _
                        0, _
                        bytesToCompress.Length, _
                        Aced.Compression.AcedCompressionLevel.Maximum, _
                        0, _
                        0)

                fx.Position = 0

                Dim Encryptor As System.Security.Cryptography.ICryptoTransform
                Dim rm As New System.Security.Cryptography.RijndaelManaged

                If useTrackerKey Then
                    Encryptor = rm.CreateEncryptor(_TrackerKey, _TrackerIV)
                Else
                    Encryptor = rm.CreateEncryptor(_DataKey, _DataIV)
                End If

                ' Write to a temp file first, then copy it over the original.
                Dim encryptingStream As New System.Security.Cryptography.CryptoStream(fx, Encryptor, System.Security.Cryptography.CryptoStreamMode.Write)
                encryptingStream.Write(unencryptedAndCompressedBytes, 0, unencryptedAndCompressedBytes.Length)
                ' Closing the CryptoStream writes the final padded block. The temp file is
                ' incomplete until then, so the compare and copy must come after this line.
                encryptingStream.Close()
                Encryptor.Dispose()
                fx.Close()
                fx.Dispose()
                Try
                    ' When FilesAreTheSame reports a match, nothing is copied and the result stays
                    ' False. A False result can mean unchanged content as well as a failure.
                    If Not FilesAreTheSame(WholeFile, WholeFile + ".new") Then
                        My.Computer.FileSystem.CopyFile(WholeFile + ".new", WholeFile, True)
                        WriteTheXML = True
                    End If
                Catch OurEx2 As Exception
                    MsgBox("Error reading: " & WholeFile & ": " & OurEx2.Message)
                End Try
                Try
                    My.Computer.FileSystem.DeleteFile(WholeFile + ".new", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
                Catch
                End Try
            Catch OurEx As Exception
                Try
                    fx.Close()
                    fx.Dispose()
                Catch
                End Try
                MsgBox("Error reading: " & WholeFile & ": " & OurEx.Message)
            End Try

            ' This runs after both the success and the error paths, so no temp file is left behind
            ' when the copy fails.
            If My.Computer.FileSystem.FileExists(WholeFile + ".new") Then
                Try
                    My.Computer.FileSystem.DeleteFile(WholeFile + ".new", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
                Catch
                End Try
            End If

        End Function

        ''' <summary>
        ''' Reads an encrypted, compressed XML file and deserializes it as objType. On a missing
        ''' file or a failure, it returns DefaultReturnObject, and it may restore the file from its
        ''' ".TMP" backup first.
        ''' </summary>
        Public Function ReadTheObject(Of objType)( _
            useTrackerKey As Boolean, _
            Directory As String, _
            FileName As String, _
            DefaultReturnObject As objType, _
            Optional DoNotBackUpOrRestoreOnFail As Boolean = False, _
            Optional SuppressErrors As Boolean = False, _
            Optional ByRef outSuccess As Boolean = False, _
            Optional NoTimeStamp As Boolean = False) As objType

            outSuccess = False
            ' Reading needs the data key and IV to have been set. Without them an error is raised
            ' to the caller instead of a default being returned.
            If _DataKey Is Nothing OrElse _
               _DataIV Is Nothing Then
                ' Application not setup to read anything
                Err.Raise(vbObjectError, "FTIO:ReadTheXML:", "Serialize module not set up to read anything yet.")
                Return DefaultReturnObject
            End If

            Dim WholeFile As String = Directory
            If Not WholeFile.EndsWith("\") Then
                WholeFile += "\"
            End If
            WholeFile += FileName

            ' The name is resolved to the newest time-stamped instance. GetLocalFileInstance
            ' returns "" when there is none, and the FileExists test below then returns the
            ' default.
            If Not NoTimeStamp Then
                WholeFile = GetLocalFileInstance(WholeFile, False)
            End If

            If Not My.Computer.FileSystem.FileExists(WholeFile) Then
                ' If the file doesn't exist, just return what was passed in!
                Return DefaultReturnObject
            End If

            Dim useSuccess As Boolean = False

            Dim fx As FileStream = Nothing ' file stream for reading the file
            ' Every failure path returns the caller's default object.
            Dim returnMe As objType = DefaultReturnObject

            If My.Computer.FileSystem.FileExists(WholeFile) Then
                Try
                    fx = New FileStream(WholeFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Dim rm As New System.Security.Cryptography.RijndaelManaged()
                    Dim Decryptor As System.Security.Cryptography.ICryptoTransform

                    If useTrackerKey Then
                        Decryptor = rm.CreateDecryptor(_TrackerKey, _TrackerIV)
                    Else
                        Decryptor = rm.CreateDecryptor(_DataKey, _DataIV)
                    End If

                    Dim decrypter As New System.Security.Cryptography.CryptoStream( _
                        fx, _
                        Decryptor, _
                        System.Security.Cryptography.CryptoStreamMode.Read)

                    Dim outBytes As Byte() = New Byte(CInt(fx.Length() - 1)) {}
                    decrypter.Read(outBytes, 0, CType(fx.Length(), Integer))
                    decrypter.Close()
                    Decryptor.Dispose()

                    Dim inflator As New Aced.Compression.AcedInflator()
                    Dim unencryptedAndDecompressedBytes() As Byte = _
                        New Byte(Aced.Compression.AcedInflator.GetDecompressedLength(outBytes, 0) - 1) {}
                    inflator.Decompress(outBytes, 0, unencryptedAndDecompressedBytes, 0)

                    ' Done: At this point the byte array "unencryptedAndDecompressedBytes" holds our serializedObject  
                    ' or serializedCollection, but MIGHT also hold a bunch of zeros at the end,
                    ' since we initialized the array to a fixed size and then decompressed into it without knowing how big
                    ' the final deserialized object was going to be.
                    Dim stream2 As New MemoryStream(unencryptedAndDecompressedBytes)
                    ' However, if we use the MemoryStream to represent the byte array (which saves a conversion
                    ' to a string), then the Serializer shouldn't get confused by extra nulls, 
                    ' since it knows how many bytes are in the serialized object.

                    Dim deserializer As New System.Xml.Serialization.XmlSerializer(GetType(objType))
                    ' Now we can deserialize the object into our return value.
                    returnMe = CType(deserializer.Deserialize(stream2), objType)

                    fx.Close()
                    fx.Dispose()
                    useSuccess = True
                Catch ex1 As Exception
                    Dim UseEx As Exception = Nothing
                    UseEx = ex1
                    Try
                        fx.Close()
                        fx.Dispose()
                    Catch
                    End Try
                    If Not SuppressErrors Then
                        Dim errString As String = "Error reading: " & WholeFile & ": "
                        While UseEx IsNot Nothing
                            errString += ControlChars.NewLine + UseEx.Message
                            UseEx = UseEx.InnerException
                        End While
                        MsgBox(errString)
                    End If
                    ' Recovery copies the backup over the file and retries once. The retry passes
                    ' True for DoNotBackUpOrRestoreOnFail, so it never recurses again and never
                    ' rewrites the backup.
                    If (Not DoNotBackUpOrRestoreOnFail) AndAlso My.Computer.FileSystem.FileExists(WholeFile + ".TMP") Then
                        ' The file could not be read, so restore it from the backup
                        ' copy and try again.
                        Try
                            My.Computer.FileSystem.CopyFile(WholeFile + ".TMP", WholeFile, True)
                        Catch
                            ' Could not restore from backup for some unknown reason.
                        End Try
                        If Not SuppressErrors Then
                            MsgBox("The last executing instance of our program may have crashed.  The last file was recovered from a backup.  No data should be lost.")
                        End If
                        ' outSuccess is passed ByRef, so the retry's result reaches the caller.
                        Return ReadTheObject(useTrackerKey, Directory, FileName, DefaultReturnObject, True, SuppressErrors, outSuccess, NoTimeStamp)
                    End If
                    returnMe = DefaultReturnObject
                End Try
            End If
            Try
                fx.Close()
                fx.Dispose()
            Catch
            End Try
            ' The backup is refreshed only after a successful read. A file that fails to decrypt,
            ' decompress or deserialize never replaces a good backup.
            If useSuccess AndAlso ((Not DoNotBackUpOrRestoreOnFail)) Then
                Try
                    ' The read succeeded, so keep a backup copy of the good file.
                    My.Computer.FileSystem.CopyFile(WholeFile, WholeFile + ".TMP", True)
                Catch
                    ' Couldn't back it up.
                End Try
            End If
            outSuccess = useSuccess
            ReadTheObject = returnMe
        End Function

        ''' <summary>
        ''' Returns the path of the newest time-stamped copy of a file in the same folder. It can
        ''' return the exact path when no stamp is wanted and that file exists.
        ''' </summary>
        Public Function GetLocalFileInstance _
            ( _
                FullPathToFile As String, _
                FullPathIncludesTimeStamp As Boolean _
            ) As String

            Dim filePastNoNumber As String = FullPathToFile
            If FullPathIncludesTimeStamp Then
                ' Paths of 14 characters or fewer are left unchanged, because they cannot hold a
                ' stamp.
                If filePastNoNumber.Length() > 14 Then
                    ' The time stamp takes up the last 14 characters, e.g.
                    '      abcdefghijklmnop.txt.+240131235959
                    filePastNoNumber = filePastNoNumber.Substring(0, filePastNoNumber.Length() - 14)
                End If
            End If

            Dim ourDir As String
            ourDir = My.Computer.FileSystem.GetParentPath(filePastNoNumber)

            Dim myTimes As List(Of Date) = New List(Of System.DateTime)()

            If My.Computer.FileSystem.DirectoryExists(ourDir) Then
                Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
                files = My.Computer.FileSystem.GetFiles(ourDir, FileIO.SearchOption.SearchTopLevelOnly, My.Computer.FileSystem.GetName(filePastNoNumber) & ".*")
                If files.Count() > 0 Then
                    For a As Integer = 0 To files.Count() - 1
                        Dim fileName As String = My.Computer.FileSystem.GetName(files(a))
                        ' For an unstamped path, an exact name match is returned as is, before any
                        ' stamped instance is considered.
                        If Not FullPathIncludesTimeStamp Then
                            If fileName = My.Computer.FileSystem.GetName(FullPathToFile) Then
                                Return FullPathToFile
                            End If
                        End If
                        Dim Base As String = ""
                        Dim oldTime As Object = ParseFileTime(fileName, Base)
                        If oldTime IsNot Nothing Then
                            myTimes.Add(CDate(oldTime))
                        End If
                    Next
                End If
            End If

            ' The stamp is 14 characters, matching the length stripped and parsed elsewhere. For
            ' example, 31 Jan 2024 23:59:59 gives ".+240131235959".
            If myTimes.Count <> 0 Then
                ' The sort is ascending, so the last entry is the newest time.
                myTimes.Sort()
                ' Pick the latest datetime, then insert it as a suffix.
                Return filePastNoNumber + Format _
                    ( _
                        myTimes(myTimes.Count() - 1), _
                        ".+yyMMddHHmmss" _
                    )
            End If

            ' The empty string means no file was found. Callers test it with FileExists rather
            ' than opening it.
            Return ""

        End Function

        ''' <summary>
        ''' Reads the time stamp from the last 14 characters of a file name.
        ''' Returns Nothing if there is none.
        ''' </summary>
        Private Function ParseFileTime(fileName As String, ByRef baseName As String) As Object
            ' Names too short to hold a stamp are reported as having none. The whole name is then
            ' the base name.
            If fileName.Length() <= 14 Then
                baseName = fileName
                Return Nothing
            End If

            Dim stamp As String = fileName.Substring(fileName.Length() - 14)
            Dim fileTime As Object = Nothing
            ' Any conversion or date-range failure leaves fileTime as Nothing, which marks the
            ' name as unstamped.
            Try
                fileTime = System.DateTime.ParseExact( _
                    stamp, _
                    "'.+'yyMMddHHmmss", _
                    System.Globalization.CultureInfo.InvariantCulture)
            Catch
            End Try

            If fileTime Is Nothing Then
                baseName = fileName
                Return Nothing
            End If

            ' baseName is the name with the 14-character stamp removed.
            baseName = fileName.Substring(0, fileName.Length - 14)
            Return fileTime
        End Function

    End Module

End Namespace
