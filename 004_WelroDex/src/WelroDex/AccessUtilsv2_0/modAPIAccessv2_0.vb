Namespace WelroDex.AccessUtilsv2_0
    Public Module modAPIAccessv2_0


#Region "Overloaded Routines"

#Region "- Multi-Purpose Routines -"

    'Returns a clAccess object from the give API Access object
    Public Function ConvertToclAccessForPrinting(ByVal Access As ObsaTo.Core.Access) As clAccess
        Dim toReturn As New clAccess
        Dim siteNo, siteCount As Integer
        Dim siteName As String
        Dim site As ObsaTo.Core.AccessSite
        Dim convSite As clAccess.Site

        Dim userNo, userCount As Integer
        Dim username As String
        Dim user As ObsaTo.Core.AccessUser
        Dim convUser As clAccess.User

        Dim k, kCount As Integer

        toReturn.IncludeAvailability = Access.IncludeAvail 'Add the value into the Access object
        toReturn.LoadAllSites = Access.LoadAllSites
        toReturn.MainSiteName = Access.MainSiteName
        toReturn.RestrictDepartments = Access.RestrictDepts

        'Start with Sites
        siteCount = (Access.Sites.Count - 1)
        ' With no sites the upper bound is -1 and the loop body never runs; the same holds for
        ' users, departments and sites below.
        For siteNo = 0 To siteCount
            'Get Name of this site
            siteName = Access.Sites.Keys(siteNo)
            site = Access.Sites(siteName)

            convSite = New clAccess.Site
            convSite.APIKey = site.APIKey
            convSite.APISecret = site.APISecret
            convSite.InstallCode = site.InstallCode
            convSite.Name = site.Name
            convSite.Server = site.Server
            ' The key under which the site is stored is kept as the site's Username.
            convSite.Username = siteName

            toReturn.Sites.Add(convSite)
            site = Nothing
        Next

        'Continue with Users
        userCount = (Access.Users.Count - 1)
        For userNo = 0 To userCount
            'Get Username of this user
            username = Access.Users.Keys(userNo)
            user = Access.Users(username)
            'Create a User Object
            convUser = New clAccess.User(username, user.Password)

            kCount = user.AllowDepts.Count - 1
            ' Each entry is added one by one into the User's own collections rather than assigning
            ' the source lists.
            For k = 0 To kCount
                convUser.AccessibleDepartments.Add(user.AllowDepts(k))
            Next

            kCount = user.AllowSites.Count - 1
            For k = 0 To kCount
                convUser.AvailableSiteNames.Add(user.AllowSites(k))
            Next

            convUser.EmailForgot = user.Email
            convUser.IsAdmin = user.IsAdmin
            convUser.MainSiteUnavailable = user.DisallowMainSite
            convUser.Permissions = user.Permissions
            convUser.Username = username
            toReturn.Users.Add(convUser)
            user = Nothing
        Next

        Return toReturn
    End Function


    'Reads the current Customer's Access for the given site
    Public Function Read(ByVal Form As Form, _
                         ByVal SiteName As String, _
                         ByRef outOrigAccess As ObsaTo.Core.Access, _
                         ByRef outAccessToChange As ObsaTo.Core.Access, _
                         Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim toRead As New AccessRequest
        Dim result As ReadResult

        toRead.SiteName = SiteName
        toRead.CoreApi = BridaToAPIv2_0
        result = _comodLockForm.DoProcess(Form, AddressOf ReadAccess, toRead, "", "", False, ReEnableControlsOnSuccess, False)

        ' On failure the out parameters are left as they were.
        If result IsNot Nothing AndAlso result.Succeeded Then
            outOrigAccess = result.OriginalAccess
            outAccessToChange = result.AccessToChange
            Return True
        Else
            If result IsNot Nothing Then
                MessageBox.Show(Form, result.ErrorMessage, My.Application.Info.AssemblyName)
            End If
            Return False
        End If
    End Function

    'Writes the current Customer's Access for the given site
    Public Function Write(ByVal Form As Form, _
                          ByVal SiteName As String, _
                          ByVal RefreshLocalCopies As Boolean, _
                          ByRef OrigAccess As ObsaTo.Core.Access, _
                          ByRef ChangedAccess As ObsaTo.Core.Access, _
                          Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim toWrite As New AccessRequest

        Dim ErrorHead As String = ""

        toWrite.SiteName = SiteName
        toWrite.OriginalAccess = OrigAccess
        toWrite.ChangedAccess = ChangedAccess
        toWrite.CoreApi = BridaToAPIv2_0
        ' Without this, CopyRefresh keeps the default LocalCopyRefresh(False) from the
        ' AccessRequest constructor. WriteAccess then passes no accesses back, and OrigAccess and
        ' ChangedAccess stay as they were passed in.
        If RefreshLocalCopies Then
            toWrite.CopyRefresh = New ObsaTo.Core.LocalCopyRefresh(True)
        End If

        toWrite = _comodLockForm.DoProcess(Form, AddressOf WriteAccess, toWrite, "", "", False, ReEnableControlsOnSuccess, False)

        ' A Nothing result from DoProcess falls through to return False without showing any
        ' message.
        If toWrite IsNot Nothing Then
            If Not toWrite.ProcessSucceeded Then
                MessageBox.Show(Form, toWrite.Message, My.Application.Info.AssemblyName)

            Else
                If RefreshLocalCopies Then
                    If toWrite.CopyRefresh.RefreshFailed Then
                        ' If the write succeeded but refreshing the local copies failed, the
                        ' accesses are read again so the caller is not left holding stale copies.
                        ' If the user declines the first prompt, OrigAccess and ChangedAccess keep
                        ' the values passed in, and True is still returned because the write
                        ' itself went through.
                        If _comodLockForm.PromptForRetry(Form, toWrite.CopyRefresh.FailReason) Then
                            'Read the Access again until it succeeds or the user gives up
                            Do Until Read(Form, SiteName, OrigAccess, ChangedAccess, ReEnableControlsOnSuccess)
                                If Not _comodLockForm.PromptForRetry(Form, _comodEnums.errCouldNotSave) Then Exit Do
                            Loop
                        End If
                    Else
                        OrigAccess = toWrite.OriginalAccess
                        ChangedAccess = toWrite.ChangedAccess
                    End If
                End If

                ' Messages may be present even when the write succeeded. They are joined with CRLF
                ' and no leading break, for example "A" and "B" become "A" & vbCrLf & "B".
                If toWrite.Messages.Count > 0 Then
                    ErrorHead = ""
                    For c As Integer = 0 To (toWrite.Messages.Count - 1)
                        ErrorHead &= If(ErrorHead = "", "", vbCrLf) & toWrite.Messages(c)
                    Next
                    MessageBox.Show(Form, ErrorHead, My.Application.Info.AssemblyName)
                End If
                Return True
            End If
        End If

        Return False
    End Function

    'Writes the current Customer's Access with a fresh but empty one
    'NOTE: Only used internally for the removing of accesses
    Public Function Replace(ByVal Form As Form, _
                            ByVal SiteName As String, _
                            ByVal Replacement As ObsaTo.Core.Access, _
                            Optional ByVal ReEnableControlsOnSuccess As Boolean = True, _
                            Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim toReplace As New AccessRequest

        toReplace.SiteName = SiteName
        toReplace.ReplacementAccess = Replacement
        toReplace.CoreApi = BridaToAPIv2_0

        ' SuppressAllErrorMessages is passed to DoProcess and also hides the message box below.
        toReplace = _comodLockForm.DoProcess(Form, AddressOf ReplaceAccess, toReplace, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If toReplace IsNot Nothing AndAlso toReplace.ProcessSucceeded Then
            Return True
        ElseIf toReplace IsNot Nothing AndAlso Not SuppressAllErrorMessages Then
            MessageBox.Show(Form, toReplace.Message, My.Application.Info.AssemblyName)
        End If
        Return False
    End Function

#End Region

#Region "- For Plugins -"

    'Reads the current Customer's Access for the given site
    Public Function Read(ByVal BridaToAPIv2_0 As ObsaTo.Core, _
                         ByVal SiteName As String, _
                         ByRef outOrigAccess As ObsaTo.Core.Access, _
                         ByRef outAccessToChange As ObsaTo.Core.Access, _
                         ByRef outError As String) As Boolean
        Dim toRead As New AccessRequest
        Dim result As ReadResult

        toRead.SiteName = SiteName
        toRead.CoreApi = BridaToAPIv2_0
        result = _comodLockForm.DoProcess(Nothing, AddressOf ReadAccess, toRead, "", "", False, True, False)

        ' When DoProcess returns Nothing, outError is left untouched, so callers must not rely on
        ' it to explain a False result.
        If result Is Nothing Then
            Return False
        ElseIf result.Succeeded Then
            outOrigAccess = result.OriginalAccess
            outAccessToChange = result.AccessToChange
            Return True
        Else
            outError = result.ErrorMessage
            Return False
        End If
    End Function


    'Writes the current Customer's Access for the given site
    Public Function Write(ByVal BridaToAPIv2_0 As ObsaTo.Core, _
                          ByVal SiteName As String, _
                          ByVal RefreshLocalCopies As Boolean, _
                          ByRef OrigAccess As ObsaTo.Core.Access, _
                          ByRef ChangedAccess As ObsaTo.Core.Access, _
                          ByRef outError As String) As Boolean
        Dim toWrite As New AccessRequest

        toWrite.SiteName = SiteName
        toWrite.OriginalAccess = OrigAccess
        toWrite.ChangedAccess = ChangedAccess
        toWrite.CoreApi = BridaToAPIv2_0
        ' Unlike the form overload, this one always asks for a refresh. RefreshLocalCopies only
        ' decides whether the refreshed accesses are copied back to the caller.
        toWrite.CopyRefresh = New ObsaTo.Core.LocalCopyRefresh(True)

        toWrite = _comodLockForm.DoProcess(Nothing, AddressOf WriteAccess, toWrite, "", "", False, True, False)

        If toWrite IsNot Nothing Then
            If Not toWrite.ProcessSucceeded Then
                outError = toWrite.Message

            Else
                If RefreshLocalCopies Then
                    If toWrite.CopyRefresh.RefreshFailed Then
                        ' This is a single re-read with no retry prompt. Any read error lands in
                        ' outError, but the messages below replace outError when there are any.
                        ' The return value reflects the write alone.
                        Read(BridaToAPIv2_0, SiteName, OrigAccess, ChangedAccess, outError)
                    Else
                        OrigAccess = toWrite.OriginalAccess
                        ChangedAccess = toWrite.ChangedAccess
                    End If
                End If

                If toWrite.Messages.Count > 0 Then
                    outError = ""
                    For c As Integer = 0 To (toWrite.Messages.Count - 1)
                        outError &= If(outError = "", "", vbCrLf) & toWrite.Messages(c)
                    Next
                End If
                Return True
            End If
        End If

        Return False
    End Function

    'Writes the current Customer's Access with a fresh but empty one
    'NOTE: Only used internally for the removing of accesses
    Public Function Replace(ByVal BridaToAPIv2_0 As ObsaTo.Core, _
                            ByVal SiteName As String, _
                            ByVal Replacement As ObsaTo.Core.Access, _
                            ByRef outError As String) As Boolean
        Dim toReplace As New AccessRequest
        Dim toReturn As AccessRequest

        toReplace.SiteName = SiteName
        toReplace.ReplacementAccess = Replacement
        toReplace.CoreApi = BridaToAPIv2_0

        toReturn = _comodLockForm.DoProcess(Nothing, AddressOf ReplaceAccess, toReplace, "", "", False, True, False)

        If toReturn IsNot Nothing AndAlso toReturn.ProcessSucceeded Then
            Return True
        ElseIf toReturn IsNot Nothing Then
            outError = toReturn.Message
        End If
        Return False
    End Function

#End Region

#End Region

#Region "BackgroundProcess Delegated Routines"

#Region "- Read Access -"

    ''' <summary>
    ''' Reads the given customer's Access via the API for access to the given user
    ''' </summary>
    ''' <param name="UpdatePercentage">The delegated process's update percentage sub</param>
    ''' <param name="pForwarded">The process object storing needed variables to read the access</param>
    ''' <returns>A new result object with the Access filled (if successful)</returns>
    ''' <remarks></remarks>
    Private Function ReadAccess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal pForwarded As AccessRequest) As ReadResult
        'Read the Access first to store it in an object
        Dim toReturn As New ReadResult

        toReturn.Succeeded = pForwarded.CoreApi.GetAccess(pForwarded.SiteName, _
                                                          toReturn.OriginalAccess, _
                                                          toReturn.AccessToChange, _
                                                          toReturn.ErrorMessage)

        Return toReturn
    End Function


    Private Class ReadResult
        Public OriginalAccess As ObsaTo.Core.Access
        Public AccessToChange As ObsaTo.Core.Access

        Public Succeeded As Boolean
        Public ErrorMessage As String

        Public CoreReference As ObsaTo.Core
    End Class

#End Region

#Region "- Write Access -"

    ''' <summary>
    ''' Writes the given customer's Access via the API
    ''' </summary>
    ''' <param name="UpdatePercentage">The delegated process's update percentage sub</param>
    ''' <param name="pForwarded">The process object storing needed variables to write the access</param>
    ''' <returns>A new object holding the results of the write</returns>
    ''' <remarks></remarks>
    Private Function WriteAccess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal pForwarded As AccessRequest) As AccessRequest
        'Create a new object to store the results of the API calls
        Dim toReturn As New AccessRequest

        'Write the access inside the API
        toReturn.ProcessSucceeded = pForwarded.CoreApi.UpdateAccess(GetAuditDescription, _
                                                                    pForwarded.SiteName, _
                                                                    pForwarded.OriginalAccess, _
                                                                    pForwarded.ChangedAccess, _
                                                                    pForwarded.CopyRefresh, _
                                                                    toReturn.Messages, _
                                                                    toReturn.Message)

        'If local copies needed refreshing (e.g. replacing accesses from BridaTo Admin),
        '    pass the accesses and the refresh result back to the calling thread
        If pForwarded.CopyRefresh.DoRefresh Then
            toReturn.OriginalAccess = pForwarded.OriginalAccess
            toReturn.ChangedAccess = pForwarded.ChangedAccess

            'Copy the refresh object into the return one
            toReturn.CopyRefresh.RefreshFailed = pForwarded.CopyRefresh.RefreshFailed
            toReturn.CopyRefresh.FailReason = pForwarded.CopyRefresh.FailReason

        End If

        Return toReturn
    End Function


    ''' <summary>
    ''' Replaces the given customer's Access via the API
    ''' </summary>
    ''' <param name="UpdatePercentage">The delegated process's update percentage sub</param>
    ''' <param name="pForwarded">The process object storing needed variables to replace the access</param>
    ''' <returns>A new object holding the results of the replacement</returns>
    ''' <remarks></remarks>
    Private Function ReplaceAccess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal pForwarded As AccessRequest) As AccessRequest
        'Create a new object to store the results of the API calls
        Dim toReturn As New AccessRequest

        'Write the access inside the API
        toReturn.ProcessSucceeded = pForwarded.CoreApi.ReplaceAccess(GetAuditDescription, _
                                                                     pForwarded.SiteName, _
                                                                     pForwarded.ReplacementAccess, _
                                                                     New ObsaTo.Core.LocalCopyRefresh(False), _
                                                                     toReturn.Message)

        Return toReturn
    End Function


    Private Class AccessRequest
        Public SiteName As String

        Public OriginalAccess As ObsaTo.Core.Access
        Public ChangedAccess As ObsaTo.Core.Access
        Public ReplacementAccess As ObsaTo.Core.Access

        Public CopyRefresh As ObsaTo.Core.LocalCopyRefresh

        Public Messages As List(Of String)

        Public Message As String
        Public ProcessSucceeded As Boolean

        Public CoreApi As ObsaTo.Core

        ''' <summary>
        ''' CopyRefresh and Messages are never Nothing on a new request. WriteAccess reads
        ''' CopyRefresh.DoRefresh and the callers read Messages.Count without checking for Nothing.
        ''' </summary>
        Public Sub New()
            Me.CopyRefresh = New ObsaTo.Core.LocalCopyRefresh(False)
            Me.Messages = New List(Of String)
        End Sub
    End Class

#End Region

#End Region

End Module
End Namespace
