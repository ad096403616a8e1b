' Checks a remote API for a newer application build or changed DLLs and, when either is reported,
' downloads them from cloud storage while a progress bar advances. UpgradeIfRequired collects the
' local DLL names, hands DoUpgrade to _comodLockForm.DoProcess, then turns the returned context
' into a Boolean, a restart flag and an optional message box. DoUpgrade first totals the sizes of
' everything it will fetch into lTotalBytes, then downloads while passing lDownloadedBytes to each
' download call. A Windows Forms timer reads both counters every half second through
' UpdatePercentage and pushes the percentage to whichever progress bar is live. The counters and
' both progress bar references are module-level, so they are shared by every call, and the
' counters are reset before each download run.
Imports System.Collections.ObjectModel
Imports WelroDex.MessageBox.modMessageBox
Imports ObsaTo
Imports StringTable.StringTable

Namespace WelroDex.UpgradeUtilsv2_0
Public Module modAPIUpgradev2_0

    ''' <summary>
    ''' Carries the inputs into DoUpgrade (API core, site, DLL folder and bare DLL names) and the
    ''' results back out (Success, ErrorMessage, NeedRestart). DoUpgrade fills a fresh instance
    ''' rather than the one it was given.
    ''' </summary>
    Private Class UpgradeContext
        Public APICore As ObsaTo.Core
        Public SiteName As String
        Public DLLDirectory As String
        Public DLLFiles As List(Of String)
        Public NeedRestart As Boolean = False
        Public ErrorMessage As String
        Public Success As Boolean
    End Class

    ''' <summary>
    ''' Written by DoUpgrade and read on each timer tick. UpdatePercentage divides the downloaded
    ''' count by this total.
    ''' </summary>
    Private lTotalBytes As Long = 0
    Private lDownloadedBytes As Long = 0
    Private oNewProgressBar As NewProgressBar
    Private oProgressBar As ToolStripProgressBar
    ''' <summary>
    ''' Last computed percentage, kept in a field so the two updaters can read it after re-invoking
    ''' themselves without parameters.
    ''' </summary>
    Private nPercentage As Integer = 0

    ''' <summary>
    ''' Returns True only when DoProcess gives back a context with Success set. outNeedRestart is
    ''' written only in that case, so the caller's initial value survives any failure. A Nothing
    ''' context yields False with no message. A failed context shows its ErrorMessage unless
    ''' SuppressAllErrorMessages is set.
    ''' </summary>
    Public Function UpgradeIfRequired(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Form As Form, ByVal ProgressBar As ToolStripProgressBar, ByVal NewProgressBar As NewProgressBar, ByVal SiteName As String, ByVal FullPathToParentDirForDLLFiles As String, ByRef outNeedRestart As Boolean, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim oResult As Boolean

        oProgressBar = ProgressBar
        oNewProgressBar = NewProgressBar
        Dim oValues As New UpgradeContext
        oValues.SiteName = SiteName
        oValues.DLLDirectory = FullPathToParentDirForDLLFiles
        oValues.APICore = BridaToAPIv2_0
        ' Only the top level of the folder is searched, with a file pattern taken from the string
        ' table. GetName below strips the paths, so DLLFiles holds bare file names.
        Dim sDLLFiles As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(FullPathToParentDirForDLLFiles, FileIO.SearchOption.SearchTopLevelOnly, GetMessageText(17146))
        oValues.DLLFiles = New List(Of String)
        For count = 0 To sDLLFiles.Count - 1
            oValues.DLLFiles.Add(My.Computer.FileSystem.GetName(sDLLFiles(count)))
        Next
        ' DoUpgrade is passed as a delegate together with oValues, and the context DoProcess
        ' returns is what the branches below inspect.
        Dim oReturnedValues As UpgradeContext = _comodLockForm.DoProcess(Form, New _comodLockForm.delRoutineToCall(AddressOf DoUpgrade), oValues, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        If oReturnedValues Is Nothing Then
            oResult = False
        ElseIf oReturnedValues.Success Then
            outNeedRestart = oReturnedValues.NeedRestart
            oResult = True
        Else
            If Not SuppressAllErrorMessages Then
                Call Show(Form, oReturnedValues.ErrorMessage, My.Application.Info.AssemblyName)
            End If
            oResult = False
        End If

        Return oResult
    End Function

    Private Sub UpdatePercentage(ByVal sender As Object, ByVal e As EventArgs)
        ' Nothing is counted until DoUpgrade has totalled the sizes, and returning here also
        ' prevents a division by zero.
        If lTotalBytes = 0 Then Return
        ' CaptureInProgress picks which of the two bars is live, and the same flag later picks the
        ' updater. A missing or disposed bar makes the tick do nothing.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            If oNewProgressBar Is Nothing Then Return
            If oNewProgressBar.IsDisposed Then Return
        Else
            If oProgressBar Is Nothing Then Return
            If oProgressBar.IsDisposed Then Return
        End If

        ' Static, so the last shown value survives across ticks and across later upgrade runs.
        Static nOldPercentage As Integer = 0
        ' Example: 250 of 1,000 bytes gives 25. The clamp below caps the value at 100 if the
        ' downloaded count passes the total.
        nPercentage = CInt(lDownloadedBytes / lTotalBytes * 100)
        If nPercentage > 100 Then
            nPercentage = 100
        End If
        ' Skips the cross-thread call and redraw when the rounded value has not changed.
        If nPercentage = nOldPercentage Then Return
        nOldPercentage = nPercentage
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Call UpdateNewProgressBar()
        Else
            Call UpdateToolStripProgressBar()
        End If
    End Sub

    Private Sub UpdateNewProgressBar()
        ' When called off the control's thread, the method re-invokes itself on that thread and
        ' reads nPercentage there.
        If oNewProgressBar.InvokeRequired Then
            oNewProgressBar.Invoke(New MethodInvoker(AddressOf UpdateNewProgressBar))
        Else
            oNewProgressBar.Value = nPercentage
            oNewProgressBar.Refresh()
        End If
    End Sub

    Private Sub UpdateToolStripProgressBar()
        ' A ToolStripProgressBar is not itself a Control, so its parent ToolStrip is used for the
        ' thread check and the refresh.
        Dim oParent As ToolStrip = oProgressBar.GetCurrentParent
        If oParent.InvokeRequired Then
            oParent.Invoke(New MethodInvoker(AddressOf UpdateToolStripProgressBar))
        Else
            oProgressBar.Value = nPercentage
            oParent.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Success comes from GetUpgradeVersion. Nothing is downloaded when that call fails, or when
    ''' neither a different build nor any DLL is reported.
    ''' </summary>
    Private Function DoUpgrade(ByVal update As _comodLockForm.delUpdatePercentage, ByVal DataObject As UpgradeContext) As UpgradeContext
        Dim oData As New UpgradeContext

        Dim oVersionDetails As ObsaTo.Core.VersionDetails = Nothing
        oData.Success = DataObject.APICore.GetUpgradeVersion(DataObject.SiteName, My.Application.Info.AssemblyName, DataObject.DLLDirectory, DataObject.DLLFiles, oVersionDetails, oData.ErrorMessage)
        If oData.Success Then
            Dim oWLCVersion As Version = My.Application.Info.Version
            Dim bNewVersionAvailable As Boolean
            If oWLCVersion.Major = oVersionDetails.Version.Major AndAlso _
            oWLCVersion.Minor = oVersionDetails.Version.Minor AndAlso _
            oWLCVersion.Build = oVersionDetails.Version.Build Then
                bNewVersionAvailable = Not (oWLCVersion.Revision = oVersionDetails.Version.Revision)
            Else
                bNewVersionAvailable = True
            End If
            If bNewVersionAvailable OrElse oVersionDetails.DLLs.Count > 0 Then
                ' Working folder under the user's application data folder, ending with the
                ' assembly name.
                Dim sTempDir As String = String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), GetMessageText(17160), My.Application.Info.AssemblyName)
                ' The timer is disposed in Finally, so every early Return below still releases it.
                Dim oTimer As New Windows.Forms.Timer
                Try
                    AddHandler oTimer.Tick, AddressOf UpdatePercentage
                    oTimer.Interval = 500
                    oTimer.Start()
                    lTotalBytes = 0
                    lDownloadedBytes = 0

                    Dim oFileLengths As New List(Of Long)
                    ' This key is listed only to add its size to the total. It is the same key
                    ' downloaded last, and an empty listing is treated as an error.
                    If Not CloudStorage.StorageClient.TryListKeys(GetMessageText(17212), New List(Of String), oData.ErrorMessage, oFileLengths) Then
                        oData.Success = False
                        Return oData
                    End If
                    If oFileLengths.Count = 0 Then
                        oData.ErrorMessage = GetMessageText(17256)
                        oData.Success = False
                        Return oData
                    End If
                    For count = 0 To oFileLengths.Count - 1
                        lTotalBytes += oFileLengths(count)
                    Next

                    oFileLengths = New List(Of Long)
                    Dim oDLLNames As List(Of String) = Nothing
                    If Not CloudStorage.StorageClient.TryListKeys(GetMessageText(17356), oDLLNames, oData.ErrorMessage, oFileLengths) Then
                        oData.Success = False
                        Return oData
                    End If
                    ' A listed DLL key adds to the total only when its name, after dropping its
                    ' first four characters, matches a required DLL file name case-insensitively.
                    For count = 0 To oFileLengths.Count - 1
                        For dllCount = 0 To oVersionDetails.DLLs.Count - 1
                            If oVersionDetails.DLLs(dllCount).File.ToLower = oDLLNames(count).Substring(4).ToLower Then
                                lTotalBytes += oFileLengths(count)
                            End If
                        Next
                    Next

                    If bNewVersionAvailable Then
                        Dim oUpgradeFiles As New List(Of String)
                        ' Key prefix is the assembly name followed by the four remote version
                        ' parts joined by string-table separators. The error text below repeats
                        ' the same parts.
                        Dim sUpgradeFolder As String = String.Concat(My.Application.Info.AssemblyName, GetMessageText(17368), oVersionDetails.Version.Major.ToString, GetMessageText(17374), oVersionDetails.Version.Minor.ToString, GetMessageText(17374), oVersionDetails.Version.Build.ToString, GetMessageText(17374), oVersionDetails.Version.Revision.ToString)
                        If Not CloudStorage.StorageClient.TryListKeys(sUpgradeFolder, oUpgradeFiles, oData.ErrorMessage, oFileLengths) Then
                            oData.Success = False
                            Return oData
                        End If
                        For count = 0 To oFileLengths.Count - 1
                            lTotalBytes += oFileLengths(count)
                        Next
                        If oUpgradeFiles.Count = 0 Then
                            oData.ErrorMessage = String.Concat(GetMessageText(17380), oVersionDetails.Version.Major.ToString, GetMessageText(17374), oVersionDetails.Version.Minor.ToString, GetMessageText(17374), oVersionDetails.Version.Build.ToString, GetMessageText(17374), oVersionDetails.Version.Revision.ToString)
                            oData.Success = False
                            Return oData
                        End If
                        For count = 0 To oUpgradeFiles.Count - 1
                            ' Local name is the temp folder plus a separator plus the key with the
                            ' folder prefix and the one character after it removed.
                            Dim sLocalFile As String = String.Concat(sTempDir, GetMessageText(17466), oUpgradeFiles(count).Substring(sUpgradeFolder.Length + 1))
                            If Not CloudStorage.StorageClient.TryDownloadFile(oUpgradeFiles(count), sLocalFile, oData.ErrorMessage, lDownloadedBytes) Then
                                oData.Success = False
                                Return oData
                            End If
                            ' Each upgrade file is decompressed in place right after its download.
                            ' NeedRestart is set only once every file has been fetched and
                            ' unpacked.
                            If Not DecompressFile(sLocalFile, oData.ErrorMessage) Then
                                oData.Success = False
                                Return oData
                            End If
                        Next
                        oData.NeedRestart = True
                    End If

                    For count = 0 To oVersionDetails.DLLs.Count - 1
                        ' Each DLL is first saved beside the application under its own name plus a
                        ' suffix, then copied over the real name with overwrite. A failed copy
                        ' aborts with the exception message. A failed delete of the suffixed copy
                        ' is ignored.
                        If Not CloudStorage.StorageClient.TryDownloadFile(String.Concat(GetMessageText(17356), oVersionDetails.DLLs(count).File), String.Concat(My.Application.Info.DirectoryPath, GetMessageText(17466), oVersionDetails.DLLs(count).File, GetMessageText(17472)), oData.ErrorMessage, lDownloadedBytes) Then
                            oData.Success = False
                            Return oData
                        End If
                        Try
                            My.Computer.FileSystem.CopyFile(String.Concat(My.Application.Info.DirectoryPath, GetMessageText(17466), oVersionDetails.DLLs(count).File, GetMessageText(17472)), String.Concat(My.Application.Info.DirectoryPath, GetMessageText(17466), oVersionDetails.DLLs(count).File), True)
                            Try
                                My.Computer.FileSystem.DeleteFile(String.Concat(My.Application.Info.DirectoryPath, GetMessageText(17466), oVersionDetails.DLLs(count).File, GetMessageText(17472)), FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                            Catch
                            End Try
                        Catch ex As Exception
                            oData.ErrorMessage = ex.Message
                            oData.Success = False
                            Return oData
                        End Try
                    Next

                    ' A failure here clears NeedRestart even if upgrade files were already
                    ' unpacked, so the caller sees a plain failure.
                    If Not CloudStorage.StorageClient.TryDownloadFile(GetMessageText(17212), String.Concat(sTempDir, GetMessageText(17484)), oData.ErrorMessage, lDownloadedBytes) Then
                        oData.NeedRestart = False
                        oData.Success = False
                        Return oData
                    End If
                    ' Reached only on the success path. The early exits rely on Finally alone.
                    oTimer.Stop()
                    RemoveHandler oTimer.Tick, AddressOf UpdatePercentage
                Finally
                    If oTimer IsNot Nothing Then
                        oTimer.Dispose()
                    End If
                End Try
            End If
            oWLCVersion = Nothing
        End If

        Return oData
    End Function

    ''' <summary>
    ''' Replaces the file's contents with the inflated bytes, sizing the output array from the
    ''' length the compressed data reports. Any exception is returned as sError with False.
    ''' </summary>
    Private Function DecompressFile(ByVal sFile As String, ByRef sError As String) As Boolean
        Try
            Dim bCompressed As Byte() = My.Computer.FileSystem.ReadAllBytes(sFile)
            Dim oInflator As New Aced.Compression.AcedInflator
            Dim bDecompressed(Aced.Compression.AcedInflator.GetDecompressedLength(bCompressed, 0) - 1) As Byte
            oInflator.Decompress(bCompressed, 0, bDecompressed, 0)
            My.Computer.FileSystem.WriteAllBytes(sFile, bDecompressed, False)
            Return True
        Catch ex As Exception
            sError = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fingerprints a file from its first 128 bytes, its last 128 bytes and its length, hashed with
    ''' MD5 and returned as 24 Base64 characters. Example: a 200-byte file reads bytes 0-127 and
    ''' 72-199, so the two blocks overlap. A file of 127 bytes or fewer contributes only its length.
    ''' </summary>
    Private Function GetFileHash(ByVal File As String) As String
        Dim bytes As New List(Of Byte)
        Dim lengthLong As Long = 0
        Using buffer As IO.FileStream = New IO.FileStream(File, IO.FileMode.Open, IO.FileAccess.Read)
            Using sr As New IO.BinaryReader(buffer)
                lengthLong = buffer.Length
                If lengthLong > 127 Then
                    sr.BaseStream.Position = 0
                    bytes.AddRange(sr.ReadBytes(128))
                    sr.BaseStream.Position = (lengthLong - 128)
                    bytes.AddRange(sr.ReadBytes(128))
                    sr.Close()
                    buffer.Close()
                End If
            End Using
        End Using
        ' Appends the eight bytes of the length in the machine's byte order, so files with equal
        ' end blocks but different sizes hash differently.
        bytes.AddRange(System.BitConverter.GetBytes(lengthLong))
        Dim hash As Byte()
        Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
            hash = md5.ComputeHash(bytes.ToArray())
        End Using
        Return Convert.ToBase64String(hash)
    End Function
End Module
End Namespace
