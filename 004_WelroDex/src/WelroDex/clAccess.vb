' Holds the users and sites and answers permission questions for whoever is signed in. Each User
' keeps one APIPermission for the main site and a list of them for other sites, keyed by site
' name. Its IsAdmin, AccessibleDepartments and default Allowed members pick the entry whose name
' equals Session.Username. The outer class tracks the signed-in user by an index into Users. Most
' of its queries check the system-engineer flag first, then whether the index is valid, then hand
' off to that user. The per-site permissions are not serialized, so the two Get…BeforeClone
' functions and SetAPIPermissionsAfterClone carry them across a serialized copy.
Imports WelroDex.Cloud

Namespace WelroDex
<Serializable()> _
Public Class clAccess

    <Serializable()> _
    Public Class User
        Public Username, Password, EmailForgot As String
        Public Permissions As enumUserPerm
        Private rawIsAdmin As Boolean
        Public MainSiteUnavailable As Boolean
        Public AvailableSiteNames As List(Of String)
        Private rawAccessibleDepartments As List(Of String)

        ''' <summary>
        ''' Being NonSerialized, these two fields come back as Nothing on a deserialized copy until
        ''' SetAPIPermissionsAfterClone fills them.
        ''' </summary>
        <NonSerialized()> _
        Private mMainSiteAPIPermissions As APIPermission
        <NonSerialized()> _
        Private mAPIPermissions As List(Of APIPermission)
        ''' <summary>
        ''' Reads admin status from the entry for the site named by Session.Username. That is the
        ''' main-site entry when the name equals the main site's credential name, otherwise the
        ''' first matching site entry; with no match it is False.
        ''' </summary>
        Public Property IsAdmin() As Boolean
            Get
                If Session.Username = _comodFiles.AppCredentials.Username Then
                    Return mMainSiteAPIPermissions.IsAdmin
                End If
                For i As Integer = 0 To mAPIPermissions.Count - 1
                    If mAPIPermissions(i).SiteName = Session.Username Then
                        Return mAPIPermissions(i).IsAdmin
                    End If
                Next
                Return False
            End Get
            Set(value As Boolean)
                rawIsAdmin = value
            End Set
        End Property
        ''' <summary>
        ''' The main-site entry matches on its own stored SiteName, which only SetAPIPermissions
        ''' fills in. When nothing matches, a new empty list is returned, and an empty list is read
        ''' elsewhere as no department restriction.
        ''' </summary>
        Public Property AccessibleDepartments() As List(Of String)
            Get
                If mMainSiteAPIPermissions.SiteName = Session.Username Then
                    Return mMainSiteAPIPermissions.AccessibleDepartments
                End If
                For i As Integer = 0 To mAPIPermissions.Count - 1
                    If mAPIPermissions(i).SiteName = Session.Username Then
                        Return mAPIPermissions(i).AccessibleDepartments
                    End If
                Next
                Return New List(Of String)
            End Get
            Set(value As List(Of String))
                rawAccessibleDepartments = value
            End Set
        End Property
        ''' <summary>
        ''' Stores the main-site entry and the site list after passing each through Clone. The two
        ''' getters below return the live fields, so a caller can read them before copying an object
        ''' and restore them after.
        ''' </summary>
        Public Sub SetAPIPermissionsAfterClone(ByVal MainSiteAPIPermissions As APIPermission, _
                                               ByVal APIPermissions As List(Of APIPermission))
            mMainSiteAPIPermissions = Clone(MainSiteAPIPermissions)
            mAPIPermissions = Clone(APIPermissions)
        End Sub
        Public Function GetMainSiteAPIPermissionsBeforeClone() As APIPermission
            Return mMainSiteAPIPermissions
        End Function
        Public Function GetAPIPermissionsBeforeClone() As List(Of APIPermission)
            Return mAPIPermissions
        End Function

        ''' <summary>
        ''' Starts with an empty main-site entry and an empty list, so the lookups above find no
        ''' match rather than hitting Nothing.
        ''' </summary>
        Protected Sub New()
            MainSiteUnavailable = False
            mMainSiteAPIPermissions = New APIPermission
            mAPIPermissions = New List(Of APIPermission)
        End Sub

        ''' <summary>A user with the given login name and password, no permissions and no sites yet.</summary>
        Public Sub New(ByVal Username As String, ByVal Password As String)
            Me.New()
            Me.Username = Username
            Me.Password = Password
            Me.AvailableSiteNames = New List(Of String)
        End Sub
        <Serializable()> _
        Public Class APIPermission
            Public SiteName As String
            Public Desktop As enumUserPerm
            Public IsAdmin As Boolean
            Public AccessibleDepartments As List(Of String)

            Public Sub New()
                AccessibleDepartments = New List(Of String)
            End Sub
        End Class

        ''' <summary>
        ''' Inserts or updates permissions for one site. The main site overwrites the single
        ''' main-site entry, including its SiteName. Any other site updates the first entry with
        ''' that name, or appends a new entry when none exists.
        ''' </summary>
        Public Sub SetAPIPermissions(ByVal SiteName As String, _
                                     ByVal Permissions As SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails.Permissions)
            If SiteName = _comodFiles.AppCredentials.Username Then
                mMainSiteAPIPermissions.SiteName = SiteName
                mMainSiteAPIPermissions.Desktop = Permissions.Desktop
                mMainSiteAPIPermissions.IsAdmin = Permissions.IsAdmin
                mMainSiteAPIPermissions.AccessibleDepartments = Permissions.Depts
                Exit Sub
            End If
            For k As Integer = 0 To mAPIPermissions.Count - 1
                If mAPIPermissions(k).SiteName = SiteName Then

                    mAPIPermissions(k).Desktop = Permissions.Desktop
                    mAPIPermissions(k).IsAdmin = Permissions.IsAdmin
                    mAPIPermissions(k).AccessibleDepartments = Permissions.Depts
                    Exit Sub
                End If
            Next

            Dim NewPermission As New APIPermission
            NewPermission.SiteName = SiteName
            NewPermission.Desktop = Permissions.Desktop
            NewPermission.IsAdmin = Permissions.IsAdmin
            NewPermission.AccessibleDepartments = Permissions.Depts
            mAPIPermissions.Add(NewPermission)
        End Sub
        ''' <summary>
        ''' Sets or clears only the given permission bits for a site, creating its entry when
        ''' missing. For example, Desktop 5 with Desktop flag 2 and value True gives 7 (5 Or 2).
        ''' Desktop 5 with flag 4 and value False gives 1 (5 And Not 4).
        ''' </summary>
        Private Sub SetAPIDesktopPermissions(ByVal SiteName As String, _
                                             ByVal Desktop As enumUserPerm, ByVal value As Boolean)
            If SiteName = _comodFiles.AppCredentials.Username Then
                mMainSiteAPIPermissions.Desktop = If(value, mMainSiteAPIPermissions.Desktop Or Desktop, mMainSiteAPIPermissions.Desktop And Not Desktop)
                Exit Sub
            End If
            For k As Integer = 0 To mAPIPermissions.Count - 1
                If mAPIPermissions(k).SiteName = SiteName Then
                    mAPIPermissions(k).Desktop = If(value, mAPIPermissions(k).Desktop Or Desktop, mAPIPermissions(k).Desktop And Not Desktop)
                    Exit Sub
                End If
            Next

            Dim NewPermission As New APIPermission
            NewPermission.SiteName = SiteName
            ' A new entry only ever gains bits, so clearing a bit on an unknown site leaves its
            ' Desktop at zero.
            If value Then NewPermission.Desktop = Desktop
            mAPIPermissions.Add(NewPermission)
        End Sub
        ''' <summary>
        ''' This is the default property, so user(flag) reads it, as AllowedPayrollOrHR does. An
        ''' admin entry returns True for every flag. Otherwise any shared bit counts: Desktop 5 with
        ''' Action 4 gives 4, which is nonzero, so the result is True.
        ''' </summary>
        Default Public Property Allowed(ByVal Action As enumUserPerm) As Boolean
            Get
                If Session.Username = _comodFiles.AppCredentials.Username Then

                    If mMainSiteAPIPermissions.IsAdmin Then Return True
                    Return (mMainSiteAPIPermissions.Desktop And Action) <> 0
                End If

                For i As Integer = 0 To mAPIPermissions.Count - 1
                    Dim Permission As APIPermission = mAPIPermissions(i)
                    If Permission.SiteName = Session.Username Then
                        If Permission.IsAdmin Then Return True
                        Return (Permission.Desktop And Action) <> 0
                    End If
                Next
                Return False
            End Get
            Set(value As Boolean)
                ' Writes to the entry of the current session's site, creating that entry if
                ' needed.
                SetAPIDesktopPermissions(Session.Username, Action, value)
            End Set
        End Property
        ''' <summary>
        ''' Setting True adds the name only once. Setting False removes the first occurrence, and
        ''' because of the no-duplicate add, that is the only one.
        ''' </summary>
        Public Property SiteIsAvailable(ByVal SiteName As String) As Boolean
            Get
                Return AvailableSiteNames.Contains(SiteName)
            End Get
            Set(value As Boolean)
                If Not value Then
                    Dim index As Integer = AvailableSiteNames.IndexOf(SiteName)
                    If index <> -1 Then AvailableSiteNames.RemoveAt(index)
                Else
                    If Not AvailableSiteNames.Contains(SiteName) Then AvailableSiteNames.Add(SiteName)
                End If
            End Set
        End Property
    End Class

    <Serializable()> _
    Public Class Site
        Public Name, Server, Username, InstallCode, APIKey, APISecret As String
        Public PureAPIIsCentralisedPayrollBureau As Boolean
    End Class

    Public Users As New List(Of User)
    Public Sites As New List(Of Site)
    Public LoadAllSites As Boolean = False
    Public IncludeAvailability As Boolean = False
    Private rawRestrictDepartments As Boolean = False
    Public MainSiteName As String
    Public PureAPIMainSiteIsCentralisedPayrollBureau As Boolean
    ''' <summary>
    ''' -1 means nobody is signed in.
    ''' </summary>
    Private miLoggedInUserIndex As Integer = -1
    Private mbIsSystemEngineer As Boolean = False
    Public PureAPIMasqueradingAs As String
    Private mUserType As SecurityUtilsv2_0.UserType
    ''' <summary>
    ''' The words a user's list entry shows between the name and the e-mail address. Its text is not
    ''' in this repository, so the entry shows the two side by side.
    ''' </summary>
    Public Shared ReadOnly ViewLoginHistoryPhrase As String = String.Empty

    Public Sub New()

    End Sub
    Public Sub New(ByVal UserType As SecurityUtilsv2_0.UserType)
        mUserType = UserType
    End Sub

    Public ReadOnly Property UserType As SecurityUtilsv2_0.UserType
        Get
            Return mUserType
        End Get
    End Property
    ''' <summary>
    ''' With any users present, the value comes from the first user's accessible departments: it is
    ''' True when that list is non-empty. The stored value is used only when Users is Nothing or
    ''' empty.
    ''' </summary>
    Public Property RestrictDepartments() As Boolean
        Get
            If Users Is Nothing Then Return rawRestrictDepartments
            If Users.Count > 0 Then
                Return Users(0).AccessibleDepartments.Count > 0
            End If
            Return rawRestrictDepartments
        End Get
        Set(value As Boolean)
            rawRestrictDepartments = value
        End Set
    End Property
    ''' <summary>
    ''' Matches on Site.Username, which IndexOfSiteCode also treats as the site code, not on
    ''' Site.Name.
    ''' </summary>
    Public Function SitesContains(ByVal UserName As String) As Boolean
        For Site As Integer = 0 To Sites.Count - 1
            If Sites(Site).Username = UserName Then
                Return True
            End If
        Next
        Return False
    End Function

    Public ReadOnly Property LoggedInUserIndex() As Integer
        Get
            Return miLoggedInUserIndex
        End Get
    End Property

    ''' <summary>True when LoggedInUserIndex is set and points at an entry of Users.</summary>
    Private Function HasLoggedInUser() As Boolean
        Return LoggedInUserIndex <> -1 AndAlso LoggedInUserIndex < Users.Count
    End Function

    ''' <summary>
    ''' Takes the index without a range check; HasLoggedInUser guards later reads. A real index
    ''' clears the engineer flag, while -1 leaves it as it is.
    ''' </summary>
    Public Sub ForceLoggedInUserIndex(ByVal ToIndex As Integer)
        miLoggedInUserIndex = ToIndex
        If ToIndex <> -1 Then
            If mbIsSystemEngineer Then
                mbIsSystemEngineer = False
            End If
        End If
    End Sub

    Public Function IndexOfUser(ByVal Username As String) As Integer
        For i As Integer = 0 To Users.Count - 1
            If Users(i).Username = Username Then
                Return i
            End If
        Next
        Return -1
    End Function

    Public Function IndexOfSite(ByVal SiteName As String) As Integer
        For i As Integer = 0 To Sites.Count - 1
            If Sites(i).Name = SiteName Then
                Return i
            End If
        Next
        Return -1
    End Function

    Public Function IndexOfSiteCode(ByVal SiteCode As String) As Integer
        For i As Integer = 0 To Sites.Count - 1
            If Sites(i).Username = SiteCode Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' An out-of-range index is ignored, and the signed-in user cannot be deleted. Removing an
    ''' earlier user shifts the signed-in index down so it still points at the same person; for
    ''' example, signed in at 3, deleting 1 leaves the index at 2.
    ''' </summary>
    Public Sub DeleteUser(ByVal UserIndex As Integer)
        If UserIndex >= 0 AndAlso UserIndex < Users.Count Then
            If UserIndex = LoggedInUserIndex Then

            Else
                If LoggedInUserIndex > UserIndex Then
                    miLoggedInUserIndex -= 1
                End If
                Users.RemoveAt(UserIndex)
            End If
        End If
    End Sub

    Public ReadOnly Property IsSystemEngineer() As Boolean
        Get
            Return mbIsSystemEngineer
        End Get
    End Property

    ''' <summary>
    ''' Sets the engineer flag when the engineering level is requested; both paths return True.
    ''' </summary>
    Friend Function AttemptLogin(ByVal UseEngineeringLevel As Boolean, ByVal Form As Form, ByVal Username As String, ByVal Password As String, Optional ByVal NFSL As AppSettings.ControlHelpers.WaitingOverlay = Nothing) As Boolean
        If UseEngineeringLevel Then
            mbIsSystemEngineer = True
            Return True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Engineers pass every check. Otherwise the signed-in user's default Allowed decides, and with
    ''' nobody signed in the answer is False.
    ''' </summary>
    Public Function Allowed(ByVal Action As enumUserPerm) As Boolean
        If mbIsSystemEngineer Then Return True
        If HasLoggedInUser() Then
            Return Users(LoggedInUserIndex).Allowed(Action)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Each gate below returns False early. After the gates, an MFA token is required, then
    ''' engineers pass.
    ''' </summary>
    Public Function AllowedPayrollOrHR() As Boolean

        If Not Debugger.IsAttached Then
            Return False
        End If

        If Not _comodFiles.GarviDex.EnablePayroll AndAlso Not _comodFiles.GarviDex.EnableHR Then
            Return False
        End If

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            Return False
        End If

        If _comodMain.BridaToAPIv2_0.HasMFAToken Then

            If mbIsSystemEngineer Then
                Return True
            End If

            If HasLoggedInUser() Then

                ' A user lacking the payroll bit still reaches the HR check. For example, with
                ' both modules enabled and DENY_HR_MODULE not set, the result is True.
                If _comodFiles.GarviDex.EnablePayroll Then
                    If Users(LoggedInUserIndex)(enumUserPerm.PAYROLL_MODULE) Then Return True
                End If

                If _comodFiles.GarviDex.EnableHR Then
                    ' IsAdmin is checked first because User.Allowed returns True for every flag on
                    ' an admin, which would make an admin look denied.
                    Return Users(LoggedInUserIndex).IsAdmin OrElse Not Users(LoggedInUserIndex)(enumUserPerm.DENY_HR_MODULE)
                End If

                Return False
            End If

            Return False

        Else

            Return False

        End If

    End Function

    Public Function SiteIsAvailable(ByVal SiteName As String) As Boolean
        If mbIsSystemEngineer Then Return True
        If HasLoggedInUser() Then
            Return Users(LoggedInUserIndex).SiteIsAvailable(SiteName)
        End If
        Return False
    End Function

    ''' <summary>
    ''' MainSiteUnavailable starts False, so a new signed-in user sees the main site as available.
    ''' </summary>
    Public Function MainSiteIsAvailable() As Boolean
        If mbIsSystemEngineer Then Return True
        If HasLoggedInUser() Then

            Return Not Users(LoggedInUserIndex).MainSiteUnavailable
        End If
        Return False
    End Function

    Public Function LoggedInAsSystemEngineer() As Boolean
        Return mbIsSystemEngineer
    End Function

    ''' <summary>
    ''' Signed in with engineer credentials, at the engineering level or at the user level the login
    ''' offers instead (CreateAccessFromUserLogin sets PureAPIMasqueradingAs only on those paths).
    ''' </summary>
    Public ReadOnly Property LoggedInAsDataOperator() As Boolean
        Get
            Return mbIsSystemEngineer OrElse Not String.IsNullOrEmpty(PureAPIMasqueradingAs)
        End Get
    End Property

    ''' <summary>
    ''' Deleting a finalised roster is left to a system engineer, as the roster form does for a
    ''' finalised or confirmed roster.
    ''' </summary>
    Public ReadOnly Property DeleteRosters() As Boolean
        Get
            Return mbIsSystemEngineer
        End Get
    End Property

    ''' <summary>Administrators, and users not denied it, may unfinalise a roster.</summary>
    Public ReadOnly Property CanUnfinalise() As Boolean
        Get
            ' IsAdmin comes first for the same reason as in AllowedPayrollOrHR: Allowed reports an
            ' admin as having every flag set, including deny flags.
            Return IsAdmin() OrElse Not Allowed(enumUserPerm.DENY_UNFINALISE_ROSTERS)
        End Get
    End Property

    ''' <summary>
    ''' Engineers count as admins. Otherwise admin status comes from the signed-in user's entry for
    ''' the current session's site.
    ''' </summary>
    Public Function IsAdmin() As Boolean
        If mbIsSystemEngineer Then
            Return True
        End If
        If Not HasLoggedInUser() Then
            Return False
        End If
        Return Users(LoggedInUserIndex).IsAdmin
    End Function

    ''' <summary>
    ''' An engineer has no Users entry, so reading returns an empty string and writing is ignored,
    ''' as it is with nobody signed in.
    ''' </summary>
    Public Property EmailForgot() As String
        Get
            If mbIsSystemEngineer Then
                Return ""
            End If
            If Not HasLoggedInUser() Then
                Return ""
            End If
            Return Users(LoggedInUserIndex).EmailForgot
        End Get
        Set(value As String)
            If mbIsSystemEngineer Then
                Exit Property
            End If
            If Not HasLoggedInUser() Then
                Exit Property
            End If
            Users(LoggedInUserIndex).EmailForgot = value
        End Set
    End Property

    ''' <summary>
    ''' Both accessors act on the signed-in user only; with nobody signed in, reading returns an
    ''' empty string and writing does nothing.
    ''' </summary>
    Public Property UserName() As String
        Get
            If HasLoggedInUser() Then
                Return Users(LoggedInUserIndex).Username
            End If
            Return ""
        End Get
        Set(value As String)
            If HasLoggedInUser() Then
                Users(LoggedInUserIndex).Username = value
            End If
        End Set
    End Property

    Public Property Password() As String
        Get
            If HasLoggedInUser() Then
                Return Users(LoggedInUserIndex).Password
            End If
            Return ""
        End Get
        Set(value As String)
            If HasLoggedInUser() Then
                Users(LoggedInUserIndex).Password = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Checks every user, so any admin's password passes. Admin status is judged per user for the
    ''' current session's site.
    ''' </summary>
    Public Function IsValidAdminPassword(ByVal Password As String) As Boolean
        For i As Integer = 0 To Users.Count - 1
            If Password = Users(i).Password Then
                If Users(i).IsAdmin() Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Expects a valid signed-in index unless an engineer is signed in. An empty department list
    ''' means no restriction, so every department is accepted.
    ''' </summary>
    Public Function UserAssignedToDepartment(ByVal Department As String) As Boolean
        Dim UserIndex As Integer = Access.LoggedInUserIndex
        If Access.LoggedInAsSystemEngineer Then Return True
        If Users(UserIndex).AccessibleDepartments.Count > 0 Then
            Return Users(UserIndex).AccessibleDepartments.Contains(Department)
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' True when the user is unrestricted or lists every department in _comodFiles.Depts. For
    ''' example, if Depts holds A, B and C, a user listing A and C fails on B and gets False.
    ''' </summary>
    Public Function AllDepartmentsAccessible() As Boolean
        If mbIsSystemEngineer Then
            Return True
        End If
        If Users(LoggedInUserIndex).AccessibleDepartments.Count = 0 Then
            Return True
        End If
        For Dept As Integer = 0 To _comodFiles.Depts.Items.Count - 1
            If Not Users(LoggedInUserIndex).AccessibleDepartments.Contains(_comodFiles.Depts.Items(Dept).Name) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' An engineer gets a new empty list, which callers such as UserAssignedToDepartment read as
    ''' unrestricted. Otherwise the signed-in user's list for the current site is returned.
    ''' </summary>
    Public Function AccessibleDepartments() As List(Of String)
        If mbIsSystemEngineer Then
            Return New List(Of String)
        Else
            Return Users(LoggedInUserIndex).AccessibleDepartments
        End If
    End Function

End Class
End Namespace
