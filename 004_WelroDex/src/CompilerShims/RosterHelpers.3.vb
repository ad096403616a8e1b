Imports WelroDex
Imports WelroDex.Cloud.Session
Namespace CompilerShims
Partial Module RosterHelpers
    '********************************************************************************************************
    'GetSiteFiles
    '********************************************************************************************************
    Public Function GetSiteFiles(ByVal ownerForm As Form, ByVal siteName As String, Optional ByVal settings As clGarviDexSettings = Nothing, Optional ByVal access As clAccess = Nothing) As clsSiteFiles
        Dim oldCursor As Cursor
        Dim formIndex As Integer
        Dim siteList As SortedList(Of String, clsSiteFiles)
        Dim siteFiles As clsSiteFiles

        ' A new Form supplies a handle, so the per-window cache still has a key when no owner is
        ' passed.
        If ownerForm Is Nothing Then
            ownerForm = New Form
        End If
        oldCursor = ownerForm.Cursor
        ownerForm.Cursor = Cursors.WaitCursor
        ' Walks backwards because RemoveAt shifts every later key down one, so a forward loop
        ' would skip the entry after each removal.
        For formIndex = FormSiteLists().Keys.Count - 1 To 0 Step -1
            ' Keys are window handles stored as Long; IsWindow is false once that window has
            ' closed, so its cached site list is dropped here.
            If Not IsWindow(CType(FormSiteLists().Keys(formIndex), IntPtr)) Then
                FormSiteLists().RemoveAt(formIndex)
            End If
        Next
        If Not FormSiteLists().ContainsKey(ownerForm.Handle.ToInt64) Then
            Try
                Dim formSites As SortedList(Of Long, SortedList(Of String, clsSiteFiles))
                formSites = FormSiteLists()
                formSites.Add(ownerForm.Handle.ToInt64, New SortedList(Of String, clsSiteFiles))
            Catch ex As Exception
                Dim keysText As String
                keysText = ""
                Dim keyIndex As Integer
                For keyIndex = 0 To FormSiteLists().Keys.Count - 1
                    keysText = keysText & FormSiteLists().Keys(keyIndex).ToString & StringTable.StringTable.GetMessageText(16830)
                Next
                Dim handleValue As Long
                handleValue = ownerForm.Handle.ToInt64
                Dim errorText As String
                errorText = StringTable.StringTable.GetMessageText(528166) & keysText & CStr(GetStringById(4824))
                errorText = errorText & CStr(GetStringById(528246)) & handleValue.ToString & StringTable.StringTable.GetMessageText(4824)
                errorText = errorText & CStr(GetStringById(4824)) & ex.Message
                modSportal.SendEmailViaCloud(CStr(GetStringById(6004)), CStr(GetStringById(12578)), CStr(GetStringById(528274)), errorText, Nothing)
                Throw ex
            End Try
        End If
        siteList = FormSiteLists()(ownerForm.Handle.ToInt64)

        If settings Is Nothing Then
            settings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        End If
        If access Is Nothing Then
            access = _comodMain.Clone(_comodFiles.Access)
        End If
        ' A site already opened by another window is reused from OpenSites rather than built
        ' again.
        If Not siteList.ContainsKey(siteName) Then
            If Not OpenSites.ContainsKey(siteName) Then
                siteFiles = New clsSiteFiles(siteName, settings, access, Nothing)
                Try
                    OpenSites.Add(siteName, siteFiles)
                Catch ex As Exception
                    Dim keysText As String
                    keysText = ""
                    Dim lastKey As Integer
                    lastKey = OpenSites.Keys.Count - 1
                    Dim keyIndex As Integer
                    For keyIndex = 0 To lastKey
                        keysText = keysText & OpenSites.Keys(keyIndex).ToString & StringTable.StringTable.GetMessageText(16830)
                    Next
                    Dim failedName As String
                    failedName = siteName
                    Dim errorText As String
                    errorText = CStr(GetStringById(528390)) & keysText & StringTable.StringTable.GetMessageText(4824)
                    errorText = errorText & CStr(GetStringById(528246)) & failedName & CStr(GetStringById(4824))
                    errorText = errorText & CStr(GetStringById(4824)) & ex.Message
                    modSportal.SendEmailViaCloud(CStr(GetStringById(6004)), CStr(GetStringById(12578)), CStr(GetStringById(528446)), errorText, Nothing)
                    Throw ex
                End Try
                PlaceholderAction()
            Else
                siteFiles = OpenSites(siteName)
            End If
            Try
                If Not siteList.ContainsKey(siteName) Then
                    siteList.Add(siteName, siteFiles)
                End If
            Catch ex As Exception
                Dim keysText As String
                keysText = ""
                Dim lastKey As Integer
                lastKey = siteList.Keys.Count - 1
                Dim keyIndex As Integer
                For keyIndex = 0 To lastKey
                    keysText = keysText & siteList.Keys(keyIndex).ToString & StringTable.StringTable.GetMessageText(16830)
                Next
                Dim failedName As String
                failedName = siteName
                Dim errorText As String
                errorText = StringTable.StringTable.GetMessageText(528538) & keysText & CStr(GetStringById(4824))
                errorText = errorText & CStr(GetStringById(528246)) & failedName & CStr(GetStringById(4824))
                errorText = errorText & CStr(GetStringById(4824)) & ex.Message
                modSportal.SendEmailViaCloud(CStr(GetStringById(6004)), CStr(GetStringById(12578)), CStr(GetStringById(528584)), errorText, Nothing)
                Throw ex
            End Try
        End If
        Dim result As clsSiteFiles = siteList(siteName)
        If ownerForm IsNot Nothing Then
            ownerForm.Cursor = oldCursor
        End If
        Return result
    End Function
    '********************************************************************************************************
    'TryLoadAccount
    '********************************************************************************************************
    Public Function TryLoadAccount(ByVal accountName As String) As Boolean
        Dim result As Boolean
        Dim server As String
        Dim siteName As String
        Dim password As String
        Dim siteIndex As Integer
        Dim lastSite As Integer
        Dim accessIndex As Integer
        Dim payrollSite As clGarviDexSettings.clSite
        Dim accessSite As clAccess.Site
        Dim loaded As Boolean

        server = ""
        siteName = ""
        password = ""
        loaded = True
        If modSession.Username = accountName Then
            result = True
            Return result
        End If
        If PageIndexes.ContainsKey(accountName) Then
            Try
                server = PageIndexes(accountName).Title
                siteName = PageIndexes(accountName).LookupKey
                password = PageIndexes(accountName).Owner
                result = StartupHelpers.StartupTasks.ConnectToSite(Nothing, server & CStr(GetStringById(210402)), _comodFiles.Paths(server & CStr(GetStringById(210402)), siteName), siteName, password, False)
                Return result
            Catch ex As Exception
            End Try
        End If
        If modSession.Username = accountName Then
            result = True
            Return result
        End If

        ' The loop below replaces this index with the first access site whose Username matches
        ' exactly; with no match the FindSiteIndex result stays.
        siteIndex = FindSiteIndex(_comodFiles.Access, accountName)
        lastSite = CountAccessSites(_comodFiles.Access.Sites) - 1
        For accessIndex = 0 To lastSite
            If _comodFiles.Access.Sites(accessIndex).Username = accountName Then
                siteIndex = accessIndex
                Exit For
            End If
        Next
        ' Expects the server at argument 0, the site at 3 and the password at 4, so they are read
        ' only when at least five arguments are given.
        If My.Application.CommandLineArgs.Count > 4 Then
            server = My.Application.CommandLineArgs(0)
            siteName = My.Application.CommandLineArgs(3)
            password = My.Application.CommandLineArgs(4)
        End If

        ' On a payroll bureau the settings sites take over from the command-line values.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            siteIndex = FindSettingsSiteIndex(_comodFiles.GarviDex.Sites, accountName)
            If siteIndex >= 0 Then
                payrollSite = _comodFiles.GarviDex.Sites(siteIndex)
                server = payrollSite.Server
                siteName = payrollSite.SiteName
                password = payrollSite.Password
                ' A payroll site linked to a main site connects with the main site's server, site
                ' name and password instead.
                If payrollSite.SeparatePayrollForMainSite <> "" Then
                    siteIndex = _comodFiles.GarviDex.Sites.IndexOf(payrollSite.SeparatePayrollForMainSite)
                    Dim mainSite As clGarviDexSettings.clSite
                    mainSite = _comodFiles.GarviDex.Sites(siteIndex)
                    server = mainSite.Server
                    siteName = mainSite.SiteName
                    password = mainSite.Password
                End If
                payrollSite = Nothing
                ' If ConnectSite throws, loaded stays True.
                Try
                    loaded = StartupHelpers.StartupTasks.ConnectToSite(Nothing, server & CStr(GetStringById(210402)), _comodFiles.Paths(server & CStr(GetStringById(210402)), siteName), siteName, password, False)
                Catch ex As Exception
                End Try
            End If
        Else
            ' No matching access site: log in again as the current session user.
            If siteIndex < 0 Then
                UnlockForm(Nothing, modSession.Username, True, False)
            Else
                accessSite = _comodFiles.Access.Sites(siteIndex)
                ' The ConnectSite result is not kept, so this branch returns True.
                StartupHelpers.StartupTasks.ConnectToSite(Nothing, accessSite.Server & CStr(GetStringById(210402)), _comodFiles.Paths(accessSite.Server & CStr(GetStringById(210402)), accessSite.Username), accessSite.Username, accessSite.InstallCode, False)
                App.RosterHelpers.CurrentUsername = accessSite.Username
                App.RosterHelpers.DefaultSiteName = accessSite.Name
                accountName = accessSite.Username
                accessSite = Nothing
            End If
        End If
        result = loaded
        Return result
    End Function
    '********************************************************************************************************
    'UnlockForm
    '********************************************************************************************************
    Public Function UnlockForm(ByVal lockedForm As Form, ByVal accountName As String, Optional ByVal enableControls As Boolean = True, Optional ByVal silent As Boolean = False) As Boolean
        ForceLogin("", accountName, "", True)
        If enableControls Then
            _comodLockForm.ForceReEnableControls(Nothing)
        End If

        Return True
    End Function
    '********************************************************************************************************
    'FormatValuePair
    '********************************************************************************************************
    Public Function FormatValuePair(ByVal firstValue As Single, ByVal secondValue As Single) As String
        Return New Point(firstValue, secondValue).ToString
    End Function
End Module
End Namespace
