' Makes sure an upgrade package sits in the user's roaming AppData folder, fetching it from the
' "upgrades" storage container if it is not already there, and then launches it with a
' marker-delimited argument string naming this executable and its install folder. ProcessUpgrade
' and RestartMe follow the same sequence: a local cache check, then list, download, recheck and
' launch. Every failure is written to a shared error log in AppData and shown to the user before
' the method returns. The two WriteUpgradeLog overloads append to that same file, and only
' ProcessUpgrade can pass the restart flag and extra parameters.
Namespace WelroDex
Public Module _comodUpgrade

    Public Sub ProcessUpgrade(Form As Form, ParametersToPassToUpgradedEXE As String, Optional RestartOnlyNoActualUpgrade As Boolean = False)
        Dim UpgradeZipPath As String


        ' This is a path prefix, not a folder: the AppData path plus the assembly name, to which
        ' suffixes such as "_upgrade.zip.bkup" are appended.
        UpgradeZipPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & My.Application.Info.AssemblyName
        Dim CallUpgradeProgram As String
        ' The same path is the download target, the file checked for existence and the program
        ' handed to Process.Start, so all three must stay in step.
        CallUpgradeProgram = UpgradeZipPath & "_upgrade.zip.bkup"

        Dim UpgradeFile As String
        Dim Error_F As String
        Dim Files As List(Of Long)
        UpgradeFile = ""
        ' A package already on disk is reused as is; the listing and download only run when it is
        ' absent.
        If My.Computer.FileSystem.FileExists(CallUpgradeProgram) = False Then
            Error_F = ""
            Files = Nothing
            Dim FileNames As New List(Of String)
            ' On failure Error_F holds the reason, which goes into both the log and the dialog.
            If CloudStorage.StorageClient.TryListKeys("upgrades", FileNames, Error_F, Files) = False Then
                WriteUpgradeLog("Failed to get the list of upgrade files: " & Error_F & ".")
                MessageDialogs.MessageBoxCompat.ShowMessage(Form, "Failed to get the list of upgrade files: " & Error_F & ".", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            ' Only the Files list returned by the listing is checked for entries; FileNames is not
            ' read afterwards.
            If Files.Count = 0 Then
                WriteUpgradeLog("No files found in upgrade .zip")
                MessageDialogs.MessageBoxCompat.ShowMessage(Form, "No files found in upgrade .zip", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            Dim FileSize As Long = 0
            ' FileSize is filled by the call but is not used later in this method.
            If CloudStorage.StorageClient.TryDownloadFile("upgrades", UpgradeZipPath & "_upgrade.zip.bkup", Error_F, FileSize) = False Then
                WriteUpgradeLog("Failed to download the upgrade file: " & Error_F & ".")
                MessageDialogs.MessageBoxCompat.ShowMessage(Form, "Failed to download the upgrade file: " & Error_F & ".", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If

        ' This second check catches the case where the download reported success but left no file
        ' at the expected path.
        If My.Computer.FileSystem.FileExists(CallUpgradeProgram) = False Then
            WriteUpgradeLog("modBridaTo: Upgrade file, " & CallUpgradeProgram & ". Error: ")
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, "modBridaTo: Upgrade file, " & CallUpgradeProgram & ". Error: ", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' UpgradeFile receives the error text through the ByRef argument, and that text becomes
        ' the logged and displayed message.
        If UpgradeFileExists(CallUpgradeProgram, UpgradeFile) = False Then
            WriteUpgradeLog(UpgradeFile)
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, UpgradeFile, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Try
            ' For example, with RestartOnlyNoActualUpgrade True, assembly "App", directory
            ' "C:\Prog" and parameters "x", the arguments are "1 >>App.exe<< << C:\Prog>><<x". An
            ' empty parameter string drops the trailing "<<" part.
            Process.Start(CallUpgradeProgram, If(RestartOnlyNoActualUpgrade, "1 ", "") & ">>" & My.Application.Info.AssemblyName & ".exe<< << " & My.Application.Info.DirectoryPath & ">>" & If(ParametersToPassToUpgradedEXE = "", "", "<<" & ParametersToPassToUpgradedEXE))
        Catch ex As Exception
            ' Wrapping ex as the inner exception lets the Exception overload of WriteUpgradeLog
            ' record the underlying cause.
            WriteUpgradeLog(New Exception("Failed to start upgrade application " & CallUpgradeProgram & ". Error: ", ex))
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, "Failed to start upgrade application " & CallUpgradeProgram & ". Error: ", MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Runs the same cache, download and check sequence as ProcessUpgrade. It launches without the
    ''' "1 " prefix and without extra parameters, so changes to the shared steps need to be made in
    ''' both methods.
    ''' </summary>
    Public Sub RestartMe(Form As Form)
        Dim UpgradeZipPath As String
        Dim CallThisProgram1 As String
        Dim UpgradeFile As String
        Dim Error_F As String
        Dim Files As List(Of Long)

        UpgradeZipPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & My.Application.Info.AssemblyName
        CallThisProgram1 = UpgradeZipPath & "_upgrade.zip.bkup"

        UpgradeFile = ""
        If My.Computer.FileSystem.FileExists(CallThisProgram1) = False Then
            Error_F = ""
            Files = Nothing
            Dim FileNames As New List(Of String)
            If CloudStorage.StorageClient.TryListKeys("upgrades", FileNames, Error_F, Files) = False Then
                WriteUpgradeLog("Failed to get the list of upgrade files: " & Error_F & ".")
                MessageDialogs.MessageBoxCompat.ShowMessage(Form, "Failed to get the list of upgrade files: " & Error_F & ".", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            If Files.Count = 0 Then
                ' possibe if restart was done but not an actual upgrade 
                WriteUpgradeLog("No files found in upgrade .zip")
                MessageDialogs.MessageBoxCompat.ShowMessage(Form, "No files found in upgrade .zip", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            Dim FileSize As Long = 0
            If CloudStorage.StorageClient.TryDownloadFile("upgrades", UpgradeZipPath & "_upgrade.zip.bkup", Error_F, FileSize) = False Then
                WriteUpgradeLog("Failed to download the upgrade file: " & Error_F & ".")
                MessageDialogs.MessageBoxCompat.ShowMessage(Form, "Failed to download the upgrade file: " & Error_F & ".", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If

        If My.Computer.FileSystem.FileExists(CallThisProgram1) = False Then
            WriteUpgradeLog("modBridaTo: Upgrade file, " & CallThisProgram1 & ". Error: ")
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, "modBridaTo: Upgrade file, " & CallThisProgram1 & ". Error: ", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If UpgradeFileExists(CallThisProgram1, UpgradeFile) = False Then
            WriteUpgradeLog(UpgradeFile)
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, UpgradeFile, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Try
            ' With assembly "App" and directory "C:\Prog" the argument string is ">>App.exe<< <<
            ' C:\Prog>>".
            Process.Start(CallThisProgram1, ">>" & My.Application.Info.AssemblyName & ".exe<< << " & My.Application.Info.DirectoryPath & ">>")
        Catch ex As Exception
            WriteUpgradeLog(New Exception("Failed to start upgrade application " & CallThisProgram1 & ". Error: ", ex))
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, "Failed to start upgrade application " & CallThisProgram1 & ". Error: ", MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one log entry to AppData\&lt;assembly&gt;_errorlog.txt, which is the same file the
    ''' String overload writes to.
    ''' </summary>
    Public Sub WriteUpgradeLog(e As Exception)
        Dim FileN As String
        Dim Data As String
        Dim DispMessage As String
        FileN = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & My.Application.Info.AssemblyName & "_errorlog.txt"

        DispMessage = "--------------------"
        Data = ""
        ' The timestamp is a month abbreviation, day, year and 12-hour time with AM/PM, with no
        ' separator before the text that follows.
        Data = Data & Format(Now, "MMM d, yyyy h:mmtt")

        If e Is Nothing = False Then
            Data = Data & e.ToString
            ' Walks down the InnerException chain and adds each level under an "Exception:" line,
            ' so wrapped causes are written to the log.
            Do While e.InnerException Is Nothing = False
                Data = Data & vbCrLf & "Exception:" & e.InnerException.ToString
                e = e.InnerException
            Loop
        End If
        Data = Data & vbCrLf & DispMessage & vbCrLf
        ' The True argument appends to the file, and the file is created if it does not yet exist.
        My.Computer.FileSystem.WriteAllText(FileN, Data, True)
    End Sub

    Public Sub WriteUpgradeLog(Message As String)
        Dim FileN As String
        Dim Data As String
        Dim DispMessage As String
        FileN = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & My.Application.Info.AssemblyName & "_errorlog.txt"
        DispMessage = "--------------------"
        Data = ""
        ' The message is joined directly to the timestamp, and the entry ends with the same dashed
        ' separator line that the Exception overload uses.
        Data = Data & Format(Now, "MMM d, yyyy h:mmtt") & Message

        Data = Data & vbCrLf & DispMessage & vbCrLf
        My.Computer.FileSystem.WriteAllText(FileN, Data, True)
    End Sub


    Private Function UpgradeFileExists(UpgradeFile As String, ByRef ErrorMessage As String) As Boolean
        Return True
    End Function

End Module
End Namespace
