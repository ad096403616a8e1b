Imports WelroDex
Imports WelroDex.Cloud.Session

Namespace StartupHelpers
''' <summary>
''' Switching the session between the sites a user may reach: the cloud API acts for the site
''' whose username the session holds (modSession.Username).
''' </summary>
Public Module StartupTasks

    ''' <summary>
    ''' Makes the site with this username the session's site. Server, Path and Password named the
    ''' site's folder in the file-based versions and are not needed by the API. Returns False when
    ''' no site is named.
    ''' </summary>
    Public Function ConnectToSite(ByVal Parent As Form, ByVal Server As String, ByVal Path As String, ByVal SiteUsername As String, ByVal Password As String, ByVal SuppressMessages As Boolean) As Boolean
        If String.IsNullOrEmpty(SiteUsername) Then Return False
        modSession.ForceLoginDetails("", SiteUsername, "", False)
        Return True
    End Function

    ''' <summary>
    ''' As above, for callers that also pass the location logging in.
    ''' </summary>
    Public Function ConnectToSite(ByVal Parent As Form, ByVal Server As String, ByVal Path As String, ByVal SiteUsername As String, ByVal Password As String, ByVal Location As String, ByVal SuppressMessages As Boolean) As Boolean
        Return ConnectToSite(Parent, Server, Path, SiteUsername, Password, SuppressMessages)
    End Function

    ''' <summary>
    ''' Returns the session to the site it logged in to. The form's controls are left to the
    ''' caller's lock.
    ''' </summary>
    Public Sub ShowNoMainSite(ByVal Parent As Form, ByVal ReEnableControls As Boolean, ByVal SuppressMessages As Boolean)
        If String.IsNullOrEmpty(modSession.OrigUsername) Then Exit Sub
        modSession.ForceLoginDetails("", modSession.OrigUsername, "", False)
    End Sub

    ''' <summary>
    ''' Stands where a statement of the original was left out; does nothing.
    ''' </summary>
    Public Sub RunStartupTask()
    End Sub

End Module
End Namespace
