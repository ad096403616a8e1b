' Builds the table of sites the signed-in user can open and holds the flags that limit what that
' user sees. The module constructor works out whether the user is restricted to certain
' departments. SyncSites fills the shared PageIndexes list, keyed by site username, from two
' sources: the access site list plus a main site built from the app credentials, and the settings'
' site list. An entry is added only when its key is absent, so repeated calls add only new sites.
' CanSeeFinancials combines two permissions.
Imports WelroDex.Cloud.Session

Imports System.ServiceModel
Imports C1.C1Pdf


Imports WelroDex
Imports System.Runtime.CompilerServices

Namespace CompilerShims
Partial Module RosterHelpers

    ''' <summary>
    ''' Set once in the module constructor; true when the access record limits departments or the
    ''' username is in a fixed list.
    ''' </summary>
    Public RestrictedDepartmentsUser As Boolean = False 'is the user a restricted departments user?
    Private _dataUtilities As New ebutils

    Public OpenSites As New clUnSortedList(Of String, clsSiteFiles)
    ''' <summary>
    ''' Keyed by site username; every add in SyncSites checks ContainsKey first, because
    ''' SortedList.Add throws on a duplicate key.
    ''' </summary>
    Public PageIndexes As New SortedList(Of String, PageIndex)
    Public SiteFilesByKey As New SortedList(Of Long, SortedList(Of String, clsSiteFiles))
    Private _lastSyncTicks As Long = 0
    Private _pendingSyncTicks As Long = 0

    Sub New()

        LoadSportalValues()
        ReservedHook()

        ' A user whose access restricts departments but who can still reach all of them is not
        ' counted as restricted.
        RestrictedDepartmentsUser = _comodFiles.Access.RestrictDepartments AndAlso Not CheckAllDepartmentsAccessible(_comodFiles.Access)

        Dim Users As List(Of String) = {CStr(GetStringById(528126)), CStr(GetStringById(528146))}.ToList()

        ' OrElse keeps a true result from the department check; the username list can only add
        ' restriction, never remove it.
        RestrictedDepartmentsUser = RestrictedDepartmentsUser OrElse Users.Contains(modSession.Username)

    End Sub

    Public Sub SyncSites()

        Dim UserName As String = modSession.Username

        Dim LS As clGarviDexSettings = Clone(_comodFiles.GarviDex)
        Dim cA As clAccess = Clone(_comodFiles.Access)

        Dim SU As String = ""
        ' gA gets the main site appended so the credential lookups below can find the main site's
        ' key and secret by username.
        Dim gA As clAccess = Clone(_comodFiles.Access)

        Dim MainSite As New clAccess.Site
        MainSite.Username = _comodFiles.AppCredentials.Username
        MainSite.Name = _comodFiles.Access.MainSiteName
        MainSite.InstallCode = ""
        MainSite.Server = CStr(GetStringById(188698))
        MainSite.APIKey = _comodFiles.AppCredentials.APIKey
        MainSite.APISecret = _comodFiles.AppCredentials.APISecret
        gA.Sites.Add(MainSite)

        For Each S As clAccess.Site In gA.Sites

            ' The user's own site is always indexed, even when IsSiteAvailable rejects it.
            If IsSiteAvailable(gA, S.Username) OrElse S.Username = modSession.Username Then

                If Not PageIndexes.ContainsKey(S.Username) Then

                    Dim PI As New PageIndex(S.Username, S.Name, S.Name, S.Name, S.APIKey, S.APISecret, S.Username, S.InstallCode, "", "", #1/1/1900#, "")
                    PageIndexes.Add(S.Username, PI)

                End If

            End If

        Next

        For x As Integer = 0 To LS.Sites.Count - 1

            ' A site with this special name is indexed under the current username; only the key
            ' changes, and LS.Sites keeps its entry.
            If LS.Sites(x).SiteName = StringTable.StringTable.GetMessageText(25274) Then

                Dim SiteCopy As clGarviDexSettings.clSite = Clone(LS.Sites(x))
                SiteCopy.SiteName = modSession.Username
                SU = SiteCopy.SiteName

            Else

                SU = LS.Sites(x).SiteName

            End If

            ' On the central payroll bureau every settings site is indexed, whether or not it is
            ' available to this user.
            If IsSiteAvailable(_comodFiles.Access, SU) Or (LS.CentralisedPayrollBureau AndAlso LS.ThisLocationIsPayrollBureau) Then

                If LS.CentralisedPayrollBureau AndAlso LS.ThisLocationIsPayrollBureau Then

                    ' An empty value means the site has no separate payroll main site, so its
                    ' credentials are looked up under its own username.
                    If LS.Sites(x).SeparatePayrollForMainSite = "" Then

                        If Not PageIndexes.ContainsKey(SU) Then

                            Dim SiteIndex As Integer = -1

                            For gr As Integer = 0 To gA.Sites.Count - 1
                                If gA.Sites(gr).Username = SU Then
                                    SiteIndex = gr
                                    Exit For
                                End If
                            Next

                            Dim APIKey As String = ""
                            Dim APISecret As String = ""

                            ' A username not found in gA falls back to the app's own API key and
                            ' secret.
                            If SiteIndex = -1 Then
                                APIKey = _comodFiles.AppCredentials.APIKey
                                APISecret = _comodFiles.AppCredentials.APISecret
                            Else
                                APIKey = gA.Sites(SiteIndex).APIKey
                                APISecret = gA.Sites(SiteIndex).APISecret
                            End If

                            Dim PI As New PageIndex(SU, LS.Sites(x).FullSiteName, LS.Sites(x).FullSiteName, LS.Sites(x).FullSiteName, APIKey, APISecret, SU, LS.Sites(x).Password, "", "", #1/1/1900#, "")
                            PageIndexes.Add(SU, PI)

                        End If

                    Else

                        If Not PageIndexes.ContainsKey(SU) Then

                            Dim y As Integer = LS.Sites.IndexOf(LS.Sites(x).SeparatePayrollForMainSite)

                            Dim SiteIndex As Integer = -1

                            For d As Integer = 0 To gA.Sites.Count - 1
                                ' Credentials come from the main site named in
                                ' SeparatePayrollForMainSite, while the entry is still keyed by
                                ' SU. That main site's username is passed to PageIndex in place of
                                ' SU.
                                If gA.Sites(d).Username = LS.Sites(x).SeparatePayrollForMainSite Then
                                    SiteIndex = d
                                    Exit For
                                End If
                            Next

                            Dim APIKey As String = ""
                            Dim APISecret As String = ""

                            If SiteIndex = -1 Then
                                APIKey = _comodFiles.AppCredentials.APIKey
                                APISecret = _comodFiles.AppCredentials.APISecret
                            Else
                                APIKey = gA.Sites(SiteIndex).APIKey
                                APISecret = gA.Sites(SiteIndex).APISecret
                            End If

                            Dim PI As New PageIndex(SU, LS.Sites(x).FullSiteName, LS.Sites(x).FullSiteName, LS.Sites(x).FullSiteName, APIKey, APISecret, LS.Sites(x).SeparatePayrollForMainSite, LS.Sites(y).Password, "", "", #1/1/1900#, "")
                            PageIndexes.Add(SU, PI)

                        End If

                    End If

                Else

                    ' Off the bureau, a site gets the same lookup and fallback as the bureau case
                    ' with no separate payroll.
                    If Not PageIndexes.ContainsKey(SU) Then

                        Dim SiteIndex As Integer = -1

                        For d As Integer = 0 To gA.Sites.Count - 1
                            If gA.Sites(d).Username = SU Then
                                SiteIndex = d
                                Exit For
                            End If
                        Next

                        Dim APIKey As String = ""
                        Dim APISecret As String = ""

                        If SiteIndex = -1 Then
                            APIKey = _comodFiles.AppCredentials.APIKey
                            APISecret = _comodFiles.AppCredentials.APISecret
                        Else
                            APIKey = gA.Sites(SiteIndex).APIKey
                            APISecret = gA.Sites(SiteIndex).APISecret
                        End If

                        Dim PI As New PageIndex(SU, LS.Sites(x).FullSiteName, LS.Sites(x).FullSiteName, LS.Sites(x).FullSiteName, APIKey, APISecret, SU, LS.Sites(x).Password, "", "", #1/1/1900#, "")
                        PageIndexes.Add(SU, PI)

                    End If

                End If

            End If

        Next

        ' LS and cA are written back to the shared files at the end. gA, which carries the added
        ' main site, is not written back.
        _comodFiles.GarviDex = LS
        _comodFiles.Access = cA

        ' Called only after PageIndexes is fully built.
        UnlockForm(Nothing, UserName, True, False)

    End Sub

    ''' <summary>
    ''' Resets the page index first, then the rest of the state.
    ''' </summary>
    Public Sub RunStartupSync()

        ResetPageIndex()
        ResetState()
    End Sub


    Public Sub ReservedHook()

    End Sub

    Public Sub PlaceholderAction()

    End Sub

    ''' <summary>
    ''' Either permission is enough. For example, a user without SEE_FINANCIALS but with
    ''' SEE_ADMIN_FINANCIALS gets True, and a user with neither gets False.
    ''' </summary>
    Public Function CanSeeFinancials() As Boolean

        If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) = False Then

            Return _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)

        Else

            Return True

        End If

    End Function

End Module

End Namespace
