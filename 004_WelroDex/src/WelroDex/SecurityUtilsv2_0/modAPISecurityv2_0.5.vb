' Sends each remote account, user, backup and site operation through one pattern. A new ApiRequest
' is filled with the caller's credentials, the pass-through IP and the core's ROUTING_SERVER. It
' is handed, with an operation delegate, to _comodLockForm.DoProcess, and the request object that
' comes back is read for the outcome. IsSuccessful becomes the Boolean result, and on failure the
' ClientAddress field supplies the error text. Request fields are reused for differing data from
' call to call: ApiKey holds the email and ApiSecret the password.
Namespace WelroDex.SecurityUtilsv2_0
    Partial Public Module modAPISecurityv2_0

        Public Function AuthenticateFromMobileApp(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByRef outAuthDetails As AuthDetails, ByRef outError As String) As Boolean
            Dim vm As ApiRequest = New ApiRequest
            ' StatusText carries the pass-through IP as text via CStr; GetUserList is the one
            ' function that reads PassThroughIPFromWebServer directly instead.
            vm.StatusText = CStr(GetPassThroughIp(BridaToAPIv2_0))
            vm.ApiKey = Email
            vm.ApiSecret = Password
            vm.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            ' CType turns a Nothing result into Nothing, which the check below handles; a non-null
            ' result of another type throws InvalidCastException instead of returning False.
            vm = CType(_comodLockForm.DoProcess(Nothing, AddressOf RequestPasswordChange, vm, "", "", False, True, False), ApiRequest)
            Dim R As Boolean = False
            ' A Nothing result returns False without assigning outError, so a False return does
            ' not guarantee an error message.
            If Not (vm Is Nothing) Then
                If vm.IsSuccessful = True Then
                    'Successful
                    R = True
                Else
                    'Failed
                    outError = vm.ClientAddress
                    R = False
                End If
            Else
                R = False
            End If
            ' Success here only means IsSuccessful was True; no out parameter is assigned on that
            ' path.
            Return R
        End Function

        Public Function GetUserList(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByRef outUserList As UserList, ByRef outError As String) As Boolean
            Dim vm As ApiRequest = New ApiRequest
            ' The IP is taken from the property as is, without GetPassThroughIp or CStr.
            vm.StatusText = BridaToAPIv2_0.PassThroughIPFromWebServer
            ' HostName carries the site name, which no other function sends.
            vm.HostName = SiteName
            vm.ApiKey = Email
            vm.ApiSecret = Password
            ' RoutingServer3 carries the masquerade identity; every function except
            ' AuthenticateFromMobileApp sets it.
            vm.RoutingServer3 = MasqueradeAs
            ' CoreApi attaches the whole core object, on top of the ROUTING_SERVER copied into
            ' DeviceId below.
            vm.CoreApi = BridaToAPIv2_0
            vm.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            vm = CType(_comodLockForm.DoProcess(Nothing, AddressOf RequestUserList, vm, "", "", False, True, False), ApiRequest)
            Dim R As Boolean = False
            If Not (vm Is Nothing) Then
                If vm.IsSuccessful = True Then
                    'Successful
                    outUserList = vm.Users
                    R = True
                Else
                    'Failed
                    outError = vm.ClientAddress
                    R = False
                End If
            Else
                ' Both failure paths return False, but only the one with a non-null request fills
                ' outError.
                R = False
            End If
            Return R
        End Function

        Public Function GetBackupList(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByRef outBackupList As BackupList, ByRef outError As String) As Boolean
            Dim vm As ApiRequest = New ApiRequest
            ' Matches GetUserList apart from the IP source and the missing site name.
            vm.StatusText = CStr(GetPassThroughIp(BridaToAPIv2_0))
            vm.ApiKey = Email
            vm.ApiSecret = Password
            vm.RoutingServer3 = MasqueradeAs
            vm.CoreApi = BridaToAPIv2_0
            vm.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            vm = CType(_comodLockForm.DoProcess(Nothing, AddressOf FetchBackupList, vm, "", "", False, True, False), ApiRequest)
            Dim R As Boolean = False
            If Not (vm Is Nothing) Then
                If vm.IsSuccessful = True Then
                    'Successful
                    outBackupList = vm.BackupSets
                    R = True
                Else
                    'Failed
                    outError = vm.ClientAddress
                    R = False
                End If
            Else
                R = False
            End If
            Return R
        End Function

        Public Function Backup(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByVal BackupName As String, ByVal Collection As ObsaTo.Core.BackupCollection, ByRef outError As String) As Boolean
            Dim vm As ApiRequest = New ApiRequest
            vm.StatusText = CStr(GetPassThroughIp(BridaToAPIv2_0))
            vm.ApiKey = Email
            vm.ApiSecret = Password
            vm.RoutingServer3 = MasqueradeAs
            ' The backup name travels in PassthroughIp, and the collection to back up travels in
            ' Backups.
            vm.PassthroughIp = BackupName
            vm.Backups = Collection
            vm.CoreApi = BridaToAPIv2_0
            vm.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            ' The delegate is FetchBackupListWithDetails; only a commit flag is returned and no
            ' data is copied back from vm.
            vm = CType(_comodLockForm.DoProcess(Nothing, AddressOf FetchBackupListWithDetails, vm, "", "", False, True, False), ApiRequest)
            Dim outBackupCommit As Boolean = False
            If Not (vm Is Nothing) Then
                If vm.IsSuccessful = True Then
                    'Successful
                    outBackupCommit = True
                Else
                    'Failed
                    outError = vm.ClientAddress
                    outBackupCommit = False
                End If
            Else
                outBackupCommit = False
            End If
            ' The local is named outBackupCommit, but it is the return value, not a ByRef
            ' parameter.
            Return outBackupCommit
        End Function

        Public Function Restore(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByVal BackupName As String, ByVal Collection As ObsaTo.Core.BackupCollection, ByRef outError As String) As Boolean
            Dim vm As ApiRequest = New ApiRequest
            vm.StatusText = CStr(GetPassThroughIp(BridaToAPIv2_0))
            vm.ApiKey = Email
            vm.ApiSecret = Password
            vm.RoutingServer3 = MasqueradeAs
            ' Restore fills the same fields as Backup; only the delegate, FetchBackupByOptionalId,
            ' differs.
            vm.PassthroughIp = BackupName
            vm.Backups = Collection
            vm.CoreApi = BridaToAPIv2_0
            vm.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            ' The result is success or failure alone; restored data is not copied from vm to the
            ' caller.
            vm = CType(_comodLockForm.DoProcess(Nothing, AddressOf FetchBackupByOptionalId, vm, "", "", False, True, False), ApiRequest)
            Dim R As Boolean = False
            If Not (vm Is Nothing) Then
                If vm.IsSuccessful = True Then
                    'Successful
                    R = True
                Else
                    'Failed
                    outError = vm.ClientAddress
                    R = False
                End If
            Else
                R = False
            End If
            Return R
        End Function

        Public Function GetSitesDepartmentList(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByRef outSiteDepartmentsList As SitesDepartmentList, ByRef outError As String) As Boolean
            Dim vm As ApiRequest = New ApiRequest
            vm.StatusText = CStr(GetPassThroughIp(BridaToAPIv2_0))
            vm.ApiKey = Email
            vm.ApiSecret = Password
            vm.RoutingServer3 = MasqueradeAs
            vm.CoreApi = BridaToAPIv2_0
            vm.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            vm = CType(_comodLockForm.DoProcess(Nothing, AddressOf FetchSitesDepartments, vm, "", "", False, True, False), ApiRequest)
            Dim R As Boolean = False
            If Not (vm Is Nothing) Then
                If vm.IsSuccessful = True Then
                    'Successful
                    outSiteDepartmentsList = vm.SitesDepartments
                    R = True
                Else
                    'Failed
                    outError = vm.ClientAddress
                    R = False
                End If
            Else
                R = False
            End If
            Return R
        End Function

        Public Function CreateUser(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByVal UserEmail As String, ByVal UserSiteAccessChanges As UserSiteAccessChanges, ByRef outError As String) As Boolean
            Dim vm As ApiRequest = New ApiRequest
            vm.StatusText = CStr(GetPassThroughIp(BridaToAPIv2_0))
            vm.ApiKey = Email
            vm.ApiSecret = Password
            ' SessionToken holds the email of the user being created, not a session value.
            vm.SessionToken = UserEmail
            vm.RoutingServer3 = MasqueradeAs
            vm.CoreApi = BridaToAPIv2_0
            vm.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            ' The site-access changes are serialised by BuildSiteAccessUpdateQuery into
            ' ResponseBody before the call, so they go out as part of the request.
            vm.ResponseBody = BuildSiteAccessUpdateQuery(UserSiteAccessChanges)
            ' CreateUser uses SubmitDataChange, while UpdateUser uses SubmitDataChangeWithBody
            ' with the extra RequestBody field.
            vm = CType(_comodLockForm.DoProcess(Nothing, AddressOf SubmitDataChange, vm, "", "", False, True, False), ApiRequest)
            Dim outSuccess As Boolean = False
            If vm IsNot Nothing Then
                If vm.IsSuccessful = True Then
                    'Successful
                    outSuccess = True
                Else
                    'Failed
                    outError = vm.ClientAddress
                    outSuccess = False
                End If
            Else
                outSuccess = False
            End If
            Return outSuccess
        End Function

        Public Function UpdateUser(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByVal UserEmail As String, ByVal ChangedUserEmail As String, ByVal UserSiteAccessChanges As UserSiteAccessChanges, ByRef outError As String) As Boolean
            Dim vm As ApiRequest = New ApiRequest
            vm.StatusText = CStr(GetPassThroughIp(BridaToAPIv2_0))
            vm.ApiKey = Email
            vm.ApiSecret = Password
            vm.RoutingServer3 = MasqueradeAs
            ' As in CreateUser, SessionToken names the existing user's email.
            vm.SessionToken = UserEmail
            ' RequestBody carries the replacement email; this is the only field UpdateUser adds
            ' over CreateUser.
            vm.RequestBody = ChangedUserEmail
            vm.CoreApi = BridaToAPIv2_0
            vm.DeviceId = BridaToAPIv2_0.ROUTING_SERVER
            ' The same serialised access changes go in ResponseBody, so an update can change both
            ' the email and the site access in one request.
            vm.ResponseBody = BuildSiteAccessUpdateQuery(UserSiteAccessChanges)
            vm = CType(_comodLockForm.DoProcess(Nothing, AddressOf SubmitDataChangeWithBody, vm, "", "", False, True, False), ApiRequest)
            Dim outSuccess As Boolean = False
            If vm IsNot Nothing Then
                If vm.IsSuccessful = True Then
                    'Successful
                    outSuccess = True
                Else
                    'Failed
                    outError = vm.ClientAddress
                    outSuccess = False
                End If
            Else
                outSuccess = False
            End If
            ' outError is assigned only when the request comes back non-null with IsSuccessful
            ' False.
            Return outSuccess
        End Function

    End Module
End Namespace
