Namespace WelroDex.SecurityUtilsv2_0
Partial Public Module modAPISecurityv2_0

    ''' <summary>
    ''' Requests the backup list and returns a new ApiRequest rather than changing pars. On success
    ''' BackupSets is filled. On failure the raw response text is put in ClientAddress for the
    ''' caller to report.
    ''' </summary>
    Private Function FetchBackupList(ByVal progress As _comodLockForm.delUpdatePercentage, ByVal pars As ApiRequest) As ApiRequest
        Dim POST_Data, rawResponse As String
        Dim res As New ApiRequest

        ' Credentials and the routing server are JSON-escaped, so quotes or backslashes in them
        ' cannot break the payload. The routing segment is left out entirely when RoutingServer3
        ' is empty.
        POST_Data = GetString(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiKey) & _
                    GetString(13232) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiSecret) & _
                    GetString(13984) & _
                    If(pars.RoutingServer3 = "", "", GetString(13734) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.RoutingServer3) & StringTable.StringTable.GetMessageText(13352)) & _
                    GetString(13428)
        rawResponse = ""
        res.IsSuccessful = CallApi(pars.DeviceId, pars.StatusText, False, GetString(13436), POST_Data, rawResponse)
        If res.IsSuccessful Then
            ' Deserialising happens only on success, so BackupSets stays unset after a failed
            ' call.
            res.BackupSets = ObsaTo.Core.JSONDeserialise(Of BackupList)(rawResponse)
        Else
            res.ClientAddress = rawResponse
        End If

        Return res
    End Function

    ''' <summary>
    ''' Same as FetchBackupList, but the request also carries PassthroughIp and the Backups value.
    ''' </summary>
    Private Function FetchBackupListWithDetails(ByVal progress As _comodLockForm.delUpdatePercentage, ByVal pars As ApiRequest) As ApiRequest
        Dim POST_Data, rawResponse As String
        Dim res As New ApiRequest

        POST_Data = StringTable.StringTable.GetMessageText(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiKey) & _
                    GetString(13232) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiSecret) & _
                    GetString(14052) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.PassthroughIp) & _
                    GetString(14102) & pars.Backups & _
                    GetString(14162) & _
                    If(pars.RoutingServer3 = "", "", GetString(13734) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.RoutingServer3) & StringTable.StringTable.GetMessageText(13352)) & _
                    GetString(13428)
        rawResponse = ""
        res.IsSuccessful = CallApi(pars.DeviceId, pars.StatusText, False, GetString(13436), POST_Data, rawResponse)
        If res.IsSuccessful Then
            res.BackupSets = ObsaTo.Core.JSONDeserialise(Of BackupList)(rawResponse)
        Else
            res.ClientAddress = rawResponse
        End If

        Return res
    End Function

    ''' <summary>
    ''' Same request shape as FetchBackupListWithDetails, with an optional date filter added after
    ''' the routing segment.
    ''' </summary>
    Private Function FetchBackupByOptionalId(ByVal progress As _comodLockForm.delUpdatePercentage, ByVal pars As ApiRequest) As ApiRequest
        Dim POST_Data, rawResponse, dateFilter As String
        Dim res As New ApiRequest

        ' With no ExpiryDate the filter stays empty and the payload has no date segment.
        dateFilter = ""
        If pars.ExpiryDate.HasValue Then
            dateFilter = GetString(14170) & Format(pars.ExpiryDate.Value, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(14162)
        End If
        POST_Data = GetString(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiKey) & _
                    StringTable.StringTable.GetMessageText(13232) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiSecret) & _
                    GetString(14228) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.PassthroughIp) & _
                    StringTable.StringTable.GetMessageText(14102) & pars.Backups & _
                    GetString(14162) & _
                    If(pars.RoutingServer3 = "", "", StringTable.StringTable.GetMessageText(13734) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.RoutingServer3) & StringTable.StringTable.GetMessageText(13352)) & _
                    dateFilter & _
                    GetString(13428)
        rawResponse = ""
        res.IsSuccessful = CallApi(pars.DeviceId, pars.StatusText, False, GetString(13436), POST_Data, rawResponse)
        If res.IsSuccessful Then
            res.BackupSets = ObsaTo.Core.JSONDeserialise(Of BackupList)(rawResponse)
        Else
            res.ClientAddress = rawResponse
        End If

        Return res
    End Function

    ''' <summary>
    ''' Fills SitesDepartments instead of BackupSets. Unlike the backup fetches, it passes True as
    ''' the third CallApi argument.
    ''' </summary>
    Private Function FetchSitesDepartments(ByVal progress As _comodLockForm.delUpdatePercentage, ByVal pars As ApiRequest) As ApiRequest
        Dim POST_Data, rawResponse As String
        Dim res As New ApiRequest

        POST_Data = StringTable.StringTable.GetMessageText(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiKey) & _
                    GetString(13232) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiSecret) & _
                    GetString(14280) & _
                    If(pars.RoutingServer3 = "", "", StringTable.StringTable.GetMessageText(13734) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.RoutingServer3) & GetString(13352)) & _
                    StringTable.StringTable.GetMessageText(13428)
        rawResponse = ""
        res.IsSuccessful = CallApi(pars.DeviceId, pars.StatusText, True, GetString(13436), POST_Data, rawResponse)
        If res.IsSuccessful Then
            res.SitesDepartments = ObsaTo.Core.JSONDeserialise(Of SitesDepartmentList)(rawResponse)
        Else
            res.ClientAddress = rawResponse
        End If

        Return res
    End Function

    ''' <summary>
    ''' When server changes are switched off, this reports success without building or sending
    ''' anything. Only IsSuccessful is set in that case.
    ''' </summary>
    Private Function SubmitDataChange(ByVal progress As _comodLockForm.delUpdatePercentage, ByVal pars As ApiRequest) As ApiRequest
        Dim POST_Data, rawResponse As String
        Dim res As New ApiRequest

        If WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer Then
            res.IsSuccessful = True
        Else
            POST_Data = GetString(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiKey) & _
                        StringTable.StringTable.GetMessageText(13232) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiSecret) & _
                        GetString(14344) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.SessionToken) & _
                        StringTable.StringTable.GetMessageText(14404) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ResponseBody) & _
                        StringTable.StringTable.GetMessageText(13352) & _
                        If(pars.RoutingServer3 = "", "", GetString(13734) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.RoutingServer3) & GetString(13352)) & _
                        GetString(13428)
            rawResponse = ""
            res.IsSuccessful = CallApi(pars.DeviceId, pars.StatusText, False, GetString(13436), POST_Data, rawResponse)
            If Not res.IsSuccessful Then
                res.ClientAddress = rawResponse
            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' Builds one string with the ForceMFA flag first, then every modification, then every removal,
    ''' in list order. Booleans are lowercased, so True becomes "true".
    ''' </summary>
    Private Function BuildSiteAccessUpdateQuery(ByVal a As UserSiteAccessChanges) As String
        Dim tmp As String
        Dim i As Integer
        tmp = GetString(14452) & a.ForceMFA.ToString.ToLower & GetString(12144)
        For i = 0 To a.ToModify.Count - 1
            Dim m As UserSiteAccessChanges.Modification = a.ToModify(i)
            Dim s As String
            ' Departments are joined with the separator. For example, three departments A, B and C
            ' give A, separator, B, separator, C. An empty list gives an empty string.
            If m.Depts.Count > 0 Then
                s = m.Depts(0)
                For j As Integer = 1 To m.Depts.Count - 1
                    s &= GetString(12150) & m.Depts(j)
                Next
            Else
                s = ""
            End If
            ' tmp already holds the ForceMFA value here and so is never empty. Every entry is
            ' therefore preceded by the separator.
            tmp &= If(tmp = "", "", GetString(12144)) & _
                   m.Site & GetString(12150) & _
                   m.CrossRosterCheck.ToString.ToLower & GetString(12150) & _
                   m.CrossAvailCheck.ToString.ToLower & StringTable.StringTable.GetMessageText(12144) & _
                   m.IsAdmin.ToString.ToLower & GetString(12144) & _
                   m.Desktop & StringTable.StringTable.GetMessageText(12144) & _
                   s & GetString(14474)
        Next
        ' Removals contribute only the site value, followed by two fixed suffixes.
        For i = 0 To a.ToRemove.Count - 1
            tmp &= If(tmp = "", "", StringTable.StringTable.GetMessageText(12144)) & a.ToRemove(i) & GetString(14490) & GetString(14512)
        Next
        Return (tmp)
    End Function

    ''' <summary>
    ''' Like SubmitDataChange, but it also sends RequestBody when that has non-blank text. Server
    ''' changes switched off again means success with no call.
    ''' </summary>
    Private Function SubmitDataChangeWithBody(ByVal progress As _comodLockForm.delUpdatePercentage, ByVal pars As ApiRequest) As ApiRequest
        Dim POST_Data, rawResponse, bodyPart As String
        Dim res As New ApiRequest

        If WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer Then
            res.IsSuccessful = True
        Else
            bodyPart = ""
            ' RequestBody must not be Nothing, because Trim would throw. Whitespace-only text
            ' omits the body segment, and sent text is trimmed first.
            If pars.RequestBody.Trim() <> "" Then
                bodyPart = StringTable.StringTable.GetMessageText(14526) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.RequestBody.Trim()) & GetString(13352)
            End If
            POST_Data = GetString(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiKey) & _
                        GetString(13232) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiSecret) & _
                        StringTable.StringTable.GetMessageText(14586) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.SessionToken) & _
                        GetString(14404) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ResponseBody) & _
                        GetString(13352) & _
                        bodyPart & _
                        If(pars.RoutingServer3 = "", "", StringTable.StringTable.GetMessageText(13734) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.RoutingServer3) & GetString(13352)) & _
                        GetString(13428)
            rawResponse = ""
            res.IsSuccessful = CallApi(pars.DeviceId, pars.StatusText, False, StringTable.StringTable.GetMessageText(13436), POST_Data, rawResponse)
            If Not res.IsSuccessful Then
                res.ClientAddress = rawResponse
            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' Sends the user's email with the credentials. Unlike the other requests, no routing segment
    ''' is added. Returns success without a call when server changes are switched off.
    ''' </summary>
    Private Function SubmitSiteAccessChange(ByVal progress As _comodLockForm.delUpdatePercentage, ByVal pars As ApiRequest) As ApiRequest
        Dim POST_Data, rawResponse As String
        Dim res As New ApiRequest

        If WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer Then
            res.IsSuccessful = True
        Else
            POST_Data = StringTable.StringTable.GetMessageText(13152) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiKey) & _
                        GetString(13232) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.ApiSecret) & _
                        StringTable.StringTable.GetMessageText(14646) & ObsaTo.modJSONParser.EscapeJSONStringValue(pars.UserEmail) & _
                        StringTable.StringTable.GetMessageText(7542)
            rawResponse = ""
            res.IsSuccessful = CallApi(pars.DeviceId, pars.StatusText, False, GetString(13436), POST_Data, rawResponse)
            If Not res.IsSuccessful Then
                res.ClientAddress = rawResponse
            End If
        End If

        Return res
    End Function

End Module
End Namespace
