' Builds signed requests and runs backend calls for the UI. BuildSignatureBase sorts and joins
' query and header parameters around a string-table prefix and the requested path, and
' ComputeHmacSignature signs that text with HMAC-SHA256 under a Base64 key. Each public wrapper
' fills an ApiRequest from its arguments and hands it to _comodLockForm.DoProcess together with a
' worker delegate. It then reads the returned request: on success it copies the matching result
' field out and returns True. On failure it shows the request's ClientAddress text in a message
' box, unless errors are suppressed, and returns False.
Imports System.Security.Cryptography
Imports System.Text
Imports WelroDex.MessageBox.modMessageBox

Namespace WelroDex.SecurityUtilsv2_0
Partial Public Module modAPISecurityv2_0
    ''' <summary>
    ''' The result depends only on the sorted order of both parameter lists, so the caller's
    ''' ordering does not change the signature. ReqParams is sorted in place, which reorders the
    ''' caller's list.
    ''' </summary>
    Private Function BuildSignatureBase(ByVal HTTPPostMethod As String, ByVal SecretKey As String, ByVal ReqParams As List(Of String), ByVal HeaderParams As List(Of String), ByVal RequestedPath As String) As String
        Dim RequestedPathEncoded As String = ""

        ' List(Of String).Sort uses the default string comparer, which is culture-sensitive, so
        ' the server must order the parameters the same way or signatures will differ.
        ReqParams.Sort()
        For i As Integer = 0 To ReqParams.Count - 1
            ' String-table entry 12150 goes between items and not before the first, so ["b","a"]
            ' gives "a" + sep + "b". An empty list gives "".
            RequestedPathEncoded += If(RequestedPathEncoded = "", "", StringResources2.StringTable.GetMessageText(12150)) & ReqParams(i)
        Next


        ' Header values are URL-unescaped before sorting, so escaped and plain forms of the same
        ' value sign identically. They are ordered by their decoded text.
        Dim headerParamsUnescaped As New List(Of String)
        For i As Integer = 0 To HeaderParams.Count - 1
            headerParamsUnescaped.Add(Uri.UnescapeDataString(HeaderParams(i)))
        Next

        Dim ReqHeaderParamsEncoded As String = ""
        headerParamsUnescaped.Sort()
        For i As Integer = 0 To headerParamsUnescaped.Count - 1
            ReqHeaderParamsEncoded += If(ReqHeaderParamsEncoded = "", "", StringResources2.StringTable.GetMessageText(12150)) & headerParamsUnescaped(i)
        Next

        ' The layout is prefix 16094, then params, a separator, headers, a separator, then the
        ' path. Both separators are always present, so empty lists still leave their slots and
        ' keep field positions fixed.
        Dim DataToHash As String = StringResources2.StringTable.GetMessageText(16094) & RequestedPathEncoded & StringResources2.StringTable.GetMessageText(12150) & ReqHeaderParamsEncoded & StringResources2.StringTable.GetMessageText(12150) & RequestedPath

        Return ComputeHmacSignature(DataToHash, SecretKey)
    End Function

    ''' <summary>
    ''' Returns the Base64 of the 32-byte HMAC-SHA256 digest, which is always 44 characters ending
    ''' in one "=". The input text is encoded as UTF-8.
    ''' </summary>
    Private Function ComputeHmacSignature(ByVal StringToHash As String, ByVal SecretKey As String) As String
        ' SecretKey must be valid Base64. Convert.FromBase64String throws FormatException here,
        ' before the Try, so nothing is left to dispose.
        Dim hashingAlgorithm As HMACSHA256 = New HMACSHA256(Convert.FromBase64String(SecretKey))
        Try
            Dim dataBuffer As Byte() = Encoding.UTF8.GetBytes(StringToHash)
            Return Convert.ToBase64String(hashingAlgorithm.ComputeHash(dataBuffer))
        Finally
            If Not hashingAlgorithm Is Nothing Then _
                hashingAlgorithm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' outAuthDetails is assigned only on success, so on failure the caller's value is left
    ''' unchanged.
    ''' </summary>
    Public Function GetAPIKeysAndSecrets(ByVal Form As Form, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByVal DisplayNameMoveToServerFromLocOpts As String, ByRef outAuthDetails As modAPISecurityv2_0.AuthDetails, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim inParams As New ApiRequest
        ' Email and Password travel as ApiKey and ApiSecret, and MasqueradeAs travels as
        ' RoutingServer3.
        inParams.ApiKey = Email
        inParams.ApiSecret = Password
        inParams.RoutingServer3 = MasqueradeAs

        inParams.CoreApi = _comodMain.BridaToAPIv2_0
        ' This is the only wrapper that tolerates a missing BridaToAPIv2_0. In that case DeviceId
        ' is left at its default.
        If _comodMain.BridaToAPIv2_0 IsNot Nothing Then
            inParams.DeviceId = _comodMain.BridaToAPIv2_0.ROUTING_SERVER
        End If
        inParams.UserEmail = DisplayNameMoveToServerFromLocOpts

        ' DoProcess runs RequestAuthDetails with inParams and returns the request that holds the
        ' outcome. The result replaces inParams, so every check below reads the processed object.
        inParams = _comodLockForm.DoProcess(Form, AddressOf RequestAuthDetails, inParams, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        ' A Nothing result counts as failure and shows no message, even when errors are not
        ' suppressed.
        If inParams IsNot Nothing AndAlso inParams.IsSuccessful = True Then
            outAuthDetails = inParams.AuthInfo
            Return True
        Else
            If inParams IsNot Nothing AndAlso SuppressAllErrorMessages = False Then
                ' The message text is read from ClientAddress, and the assembly name serves as the
                ' caption.
                Show(Form, inParams.ClientAddress, My.Application.Info.AssemblyName)
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' SiteName is carried in HostName. This is the only wrapper that sets it.
    ''' </summary>
    Public Function GetUserList(ByVal Form As Form, ByVal SiteName As String, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByRef outUserList As modAPISecurityv2_0.UserList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim inParams As New ApiRequest
        inParams.HostName = SiteName
        inParams.ApiKey = Email
        inParams.ApiSecret = Password
        inParams.RoutingServer3 = MasqueradeAs

        inParams.CoreApi = _comodMain.BridaToAPIv2_0
        ' BridaToAPIv2_0 must be set, because ROUTING_SERVER is read from it without a Nothing
        ' check. The same precondition holds for every wrapper below.
        inParams.DeviceId = _comodMain.BridaToAPIv2_0.ROUTING_SERVER

        ' The worker is RequestUserList. On success, Users is copied into outUserList.
        inParams = _comodLockForm.DoProcess(Form, AddressOf RequestUserList, inParams, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If inParams IsNot Nothing AndAlso inParams.IsSuccessful = True Then
            outUserList = inParams.Users
            Return True
        Else
            If inParams IsNot Nothing AndAlso SuppressAllErrorMessages = False Then
                Show(Form, inParams.ClientAddress, My.Application.Info.AssemblyName)
            End If
            Return False
        End If
    End Function

    Public Function GetBackupList(ByVal Form As Form, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByRef outBackupList As modAPISecurityv2_0.BackupList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim inParams As New ApiRequest
        inParams.ApiKey = Email
        inParams.ApiSecret = Password
        inParams.RoutingServer3 = MasqueradeAs

        inParams.CoreApi = _comodMain.BridaToAPIv2_0
        inParams.DeviceId = _comodMain.BridaToAPIv2_0.ROUTING_SERVER

        ' The worker is FetchBackupList. outBackupList is assigned only when the call succeeds.
        inParams = _comodLockForm.DoProcess(Form, AddressOf FetchBackupList, inParams, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If inParams IsNot Nothing AndAlso inParams.IsSuccessful = True Then
            outBackupList = inParams.BackupSets
            Return True
        Else
            If inParams IsNot Nothing AndAlso SuppressAllErrorMessages = False Then
                Show(Form, inParams.ClientAddress, My.Application.Info.AssemblyName)
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns only a success flag. Any data produced by the worker stays on the discarded request.
    ''' </summary>
    Public Function Backup(ByVal Form As Form, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByVal BackupName As String, ByVal Collection As ObsaTo.Core.BackupCollection, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim inParams As New ApiRequest
        inParams.ApiKey = Email
        inParams.ApiSecret = Password
        inParams.RoutingServer3 = MasqueradeAs
        ' BackupName is carried in PassthroughIp and the collection in Backups, the same mapping
        ' that both Restore overloads use.
        inParams.PassthroughIp = BackupName
        inParams.Backups = Collection

        inParams.CoreApi = _comodMain.BridaToAPIv2_0
        inParams.DeviceId = _comodMain.BridaToAPIv2_0.ROUTING_SERVER

        ' The worker passed here is FetchBackupListWithDetails.
        inParams = _comodLockForm.DoProcess(Form, AddressOf FetchBackupListWithDetails, inParams, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If inParams IsNot Nothing AndAlso inParams.IsSuccessful = True Then
            Return True
        Else
            If inParams IsNot Nothing AndAlso SuppressAllErrorMessages = False Then
                Show(Form, inParams.ClientAddress, My.Application.Info.AssemblyName)
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' This overload leaves ExpiryDate unset. Otherwise it matches the DemoExpiry overload below,
    ''' which uses the same worker.
    ''' </summary>
    Public Function Restore(ByVal Form As Form, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByVal BackupName As String, ByVal Collection As ObsaTo.Core.BackupCollection, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim inParams As New ApiRequest
        inParams.ApiKey = Email
        inParams.ApiSecret = Password
        inParams.RoutingServer3 = MasqueradeAs
        inParams.PassthroughIp = BackupName
        inParams.Backups = Collection

        inParams.CoreApi = _comodMain.BridaToAPIv2_0
        inParams.DeviceId = _comodMain.BridaToAPIv2_0.ROUTING_SERVER

        inParams = _comodLockForm.DoProcess(Form, AddressOf FetchBackupByOptionalId, inParams, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If inParams IsNot Nothing AndAlso inParams.IsSuccessful = True Then
            Return True
        Else
            If inParams IsNot Nothing AndAlso SuppressAllErrorMessages = False Then
                Show(Form, inParams.ClientAddress, My.Application.Info.AssemblyName)
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Identical to the Restore overload above except that DemoExpiry is passed to the worker
    ''' through ExpiryDate.
    ''' </summary>
    Public Function Restore(ByVal Form As Form, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByVal BackupName As String, ByVal Collection As ObsaTo.Core.BackupCollection, ByVal DemoExpiry As Date, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim inParams As New ApiRequest
        inParams.ApiKey = Email
        inParams.ApiSecret = Password
        inParams.RoutingServer3 = MasqueradeAs
        inParams.PassthroughIp = BackupName
        inParams.Backups = Collection
        inParams.ExpiryDate = DemoExpiry

        inParams.CoreApi = _comodMain.BridaToAPIv2_0
        inParams.DeviceId = _comodMain.BridaToAPIv2_0.ROUTING_SERVER

        inParams = _comodLockForm.DoProcess(Form, AddressOf FetchBackupByOptionalId, inParams, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If inParams IsNot Nothing AndAlso inParams.IsSuccessful = True Then
            Return True
        Else
            If inParams IsNot Nothing AndAlso SuppressAllErrorMessages = False Then
                Show(Form, inParams.ClientAddress, My.Application.Info.AssemblyName)
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' The worker is FetchSitesDepartments. On success, SitesDepartments is copied into
    ''' outSiteDepartmentsList, and on failure that argument is left untouched.
    ''' </summary>
    Public Function GetSitesDepartmentList(ByVal Form As Form, ByVal Email As String, ByVal Password As String, ByVal MasqueradeAs As String, ByRef outSiteDepartmentsList As modAPISecurityv2_0.SitesDepartmentList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim inParams As New ApiRequest
        inParams.ApiKey = Email
        inParams.ApiSecret = Password
        inParams.RoutingServer3 = MasqueradeAs

        inParams.CoreApi = _comodMain.BridaToAPIv2_0
        inParams.DeviceId = _comodMain.BridaToAPIv2_0.ROUTING_SERVER

        inParams = _comodLockForm.DoProcess(Form, AddressOf FetchSitesDepartments, inParams, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If inParams IsNot Nothing AndAlso inParams.IsSuccessful = True Then
            outSiteDepartmentsList = inParams.SitesDepartments
            Return True
        Else
            If inParams IsNot Nothing AndAlso SuppressAllErrorMessages = False Then
                Show(Form, inParams.ClientAddress, My.Application.Info.AssemblyName)
            End If
            Return False
        End If
    End Function

End Module
End Namespace
