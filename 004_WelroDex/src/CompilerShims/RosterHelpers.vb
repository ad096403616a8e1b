' Keeps a string-to-string settings list in memory, backed by two files in the temp folder: a
' plain JSON file and a compressed copy of it. Reading Values loads lazily through LoadSettings,
' which first rebuilds the plain file from the compressed one when only the compressed one exists.
' Setting Values writes the plain file through SyncFiles, while Refresh also compresses it,
' deletes the plain file and clears the list so the next read reloads from disk. The module also
' offers a column name list, labels for setting names and a cached name/value list read from a
' table.
Imports WelroDex

Namespace CompilerShims
Partial Friend Module RosterHelpers
    Public IsReady As Boolean


    Private _loadedValues As clUnSortedList(Of String, String)

    Public Declare Auto Function IsWindow Lib "user32.dll" Alias "IsWindow" (ByVal p0 As IntPtr) As Boolean

    ''' <summary>
    ''' The first argument wins: RunCycle(2, 5) bumps only _lastSyncTicks, and RunCycle(0, 0)
    ''' changes nothing.
    ''' </summary>
    Public Sub RunCycle(Optional a As Integer = 0, Optional b As Integer = 0)
        If a <> 0 Then
            _lastSyncTicks += 1
        ElseIf b <> 0 Then
            _pendingSyncTicks += 1
        End If
    End Sub

    ''' <summary>
    ''' An argument of 1 gives the temp folder joined with the first looked-up name, which
    ''' LoadSettings reads as JSON; any other value gives the path that gets decompressed into it.
    ''' </summary>
    Public Function BuildKey(a As Int32) As String
        Dim fullpath As String = CStr(GetTempFolder())
        Dim s1 As String = CStr(GetStringById(527862))
        Dim s2 As String = CStr(GetStringById(527894))

        If a = 1 Then Return CStr(ConcatStrings(fullpath, s1))
        Return fullpath + s2
    End Function

    Public Sub LoadSettings()
        Dim json As String = ""
        Dim ManCacheFile As String = BuildKey(1)
        Dim CacheFile As String = BuildKey(2)

        ' Decompressing only when the plain file is absent keeps an existing plain file from being
        ' overwritten by the compressed copy.
        If My.Computer.FileSystem.FileExists(CacheFile) And Not My.Computer.FileSystem.FileExists(ManCacheFile) Then
            DecompressFile(CacheFile, ManCacheFile)
        End If

        If My.Computer.FileSystem.FileExists(ManCacheFile) Then
            json = My.Computer.FileSystem.ReadAllText(ManCacheFile)
        End If

        ' A missing or empty plain file yields a new empty list rather than Nothing.
        If json <> "" Then
            _loadedValues = JSONUtils.JSON_Deserialise(Of clUnSortedList(Of String, String))(json)
        Else
            _loadedValues = New clUnSortedList(Of String, String)
        End If
    End Sub

    Public Sub Refresh()
        SyncFiles(True)
    End Sub

    Public Sub SyncFiles(Optional blnwritingtodisk As Boolean = False)
        Dim jsonstring As String
        Dim ManCacheFile As String = BuildKey(1)
        Dim VerCacheFile As String = BuildKey(2)

        jsonstring = ""

        ' A Nothing or empty list serialises to nothing, so clearing every value leaves both files
        ' on disk as they were.
        If Not _loadedValues Is Nothing AndAlso _loadedValues.Count() <> 0 Then
            jsonstring = JSONUtils.JSON_Serialise(_loadedValues)
        End If

        If jsonstring <> "" Then
            Dim blnWritten As Boolean = False
            Try
                ' Write failures are swallowed, and compression below runs only after a successful
                ' write.
                My.Computer.FileSystem.WriteAllText(ManCacheFile, jsonstring, False)
                blnWritten = True
            Catch ex As Exception
            End Try

            ' The old compressed file is deleted before compressing, and the plain file is deleted
            ' afterwards. The list is set to Nothing only once that delete succeeds, so the next
            ' Values read reloads through LoadSettings. If compression throws, the plain file and
            ' the in-memory list both stay.
            If blnwritingtodisk AndAlso blnWritten Then
                Try
                    DeleteFile(VerCacheFile)
                Catch ex As Exception
                End Try

                Try
                    CompressFile(ManCacheFile, VerCacheFile)
                    Try
                        DeleteFile(ManCacheFile)
                        _loadedValues = Nothing
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' The getter loads only when the list is Nothing. The setter writes the plain file only and
    ''' never compresses it.
    ''' </summary>
    Public Property Values() As clUnSortedList(Of String, String)
        Get
            'ensure that we have populated the cache if it is empty
            If _loadedValues Is Nothing Then
                LoadSettings()
            End If
            Return _loadedValues
        End Get
        Set(value As clUnSortedList(Of String, String))
            _loadedValues = value

            'write the data to the cache
            SyncFiles()
        End Set
    End Property

    Public Sub ResetPageIndex()
        ClearSortedSiteFiles(SortedSiteFiles)
        PageIndexes.Clear()
        ClearUnsortedSiteFiles(OpenSites)
    End Sub

    ''' <summary>
    ''' The getter returns the SiteFilesByKey instance itself, and the setter replaces that
    ''' reference.
    ''' </summary>
    Public Property SortedSiteFiles() As SortedList(Of Int64, SortedList(Of String, clsSiteFiles))
        Get
            Return SiteFilesByKey
        End Get
        Set(value As SortedList(Of Int64, SortedList(Of String, clsSiteFiles)))
            SiteFilesByKey = value
        End Set
    End Property

    Public Function BuildFileList() As List(Of String)
        Dim scolumns As New List(Of String)
        ' These eight texts are sorted, and the ninth is appended after the sort so it always
        ' comes last.
        scolumns.AddRange({StringTable.GetMessageText(277058), StringTable.GetMessageText(371774), StringTable.GetMessageText(371822), StringTable.GetMessageText(371812), StringTable.GetMessageText(371794), StringTable.GetMessageText(371830), StringTable.GetMessageText(371804), StringTable.GetMessageText(371784)})
        scolumns.Sort()
        scolumns.Add(StringTable.GetMessageText(527924))

        Return scolumns
    End Function

    ''' <summary>
    ''' Matching is exact. Unrecognised names, and "ServiciFilePW", map to an empty string.
    ''' </summary>
    Public Function ResolveFileKind(sName As String) As String
        Select Case sName
            Case "usePortal"
                Return "Use Bridato Portal"
            Case "useSupportPortal"
                Return "Use Support Portal"
            Case "Sitename"
                Return "Site Name"
            Case "2fPW"
                Return "2FA Security Question"
            Case "IRP5PW"
                Return "IRP5 Generator Password"
            Case "docPW"
                Return "Directors Email to Employee Password"
            Case "ServiciFilePW"
                Return ""
            Case "portalverified"
                Return "Use WL Sportal on branch login"
            Case "email"
                Return "WLCloudBox call responses email address"
            Case Else
                Return ""
        End Select
    End Function

    Private _cachedSummary As SortedList(Of String, String)
    Public ReadOnly Property SportalValues() As SortedList(Of String, String)
        Get
            Try
                ' The list is rebuilt whenever it is Nothing or empty, so a table with no rows is
                ' queried again on every read.
                If _cachedSummary Is Nothing OrElse _cachedSummary.Count() = 0 Then
                    _cachedSummary = New SortedList(Of String, String)
                    Dim tbl As DataTable = modSportal.Get_SportalTable(StringTable.GetMessageText(527934))

                    If tbl.Rows.Count() > 0 Then
                        For Each r As Object In tbl.Rows
                            Dim sName As String = CStr(_dataUtilities.DBValue(r(StringTable.GetMessageText(528106))))
                            Dim sValue As String = CStr(_dataUtilities.DBValue(r(StringTable.GetMessageText(47838))))


                            ' Among duplicate names the first non-empty value wins: rows (A, ""),
                            ' (A, "x"), (A, "y") end as A = "x".
                            If _cachedSummary.ContainsKey(sName) = False Then
                                _cachedSummary.Add(sName, sValue)
                            End If

                            If _cachedSummary.Item(sName) = "" AndAlso sValue <> "" Then
                                _cachedSummary.Item(sName) = sValue
                            End If
                        Next

                    End If
                End If
            Catch ex As Exception

            End Try

            Return _cachedSummary
        End Get
    End Property

End Module
End Namespace
