' Wraps server API calls for one client's settings, lookups and editable records, all sent through
' SendAPIQuery as a resource name plus a Query of name/value parameters. Reads pass 0 and an empty
' audit text. Writes pass 1 with the caller's AuditDescription, and each write returns True
' without sending when mbDoNotChangeDataOnServer is set. Editable records follow a get-then-update
' cycle: a Get method fills an original and a working copy, the caller edits the working copy, and
' the Update method sends only the JSON difference between the two. The token methods share one
' pattern: a failure whose error text begins with a "PERMANENT REDIRECT" line becomes a True
' result that asks the caller to authorise.
Imports Newtonsoft.Json

Partial Public Class Core

#Region "Constants"

#End Region

#Region "GarviDex"

    ''' <summary>
    ''' Fetches the settings for one client with an empty query. outGarviDexSettings only holds
    ''' server data when True is returned.
    ''' </summary>
    Public Function GetGarviDexSettings(ByVal Client As String, ByRef outGarviDexSettings As GarviDexSettings, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of GarviDexSettings)(0, "", Client, "GarviDex", outGarviDexSettings, New Query(), outError, "", Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Fetches settings for several sites in one call. The client argument is empty, so the sites
    ''' are chosen only by the Sites parameter. The reply is wrapped in a ResultList.
    ''' </summary>
    Public Function GetGarviDexSettings(ByVal SiteNames As List(Of String),
                                        ByVal FieldNames As List(Of String),
                                        ByRef outGarviDexSettingsList As List(Of GarviDexSettings),
                                        ByRef outWarnings As List(Of String),
                                        ByRef outError As String) As Boolean

        Dim rl As New ResultList(Of GarviDexSettings)

        ' Site names are joined with tabs, so {"North","South"} becomes "North" & vbTab & "South".
        ' An empty list gives "", and SiteNames must not be Nothing because Count is read.
        Dim sSiteList As String = ""
        For p = 0 To SiteNames.Count - 1
            sSiteList = sSiteList & If(p = 0, "", vbTab) & SiteNames(p)
        Next

        ' Field names are joined the same way. An empty FieldNames list sends an empty Fields
        ' value.
        Dim sFieldList As String = ""
        For f = 0 To FieldNames.Count - 1
            sFieldList = sFieldList & If(f = 0, "", vbTab) & FieldNames(f)
        Next

        Dim OK As Boolean = SendAPIQuery(Of ResultList(Of GarviDexSettings))(0, "", "", "GarviDex", rl,
                                                                             New Query(New String() {"Sites", sSiteList,
                                                                                                     "Fields", sFieldList}), outError, "", Nothing, Nothing)

        If OK Then
            ' Both outputs are assigned only on success. On failure outGarviDexSettingsList and
            ' outWarnings keep whatever the caller passed in.
            outGarviDexSettingsList = rl.ReadItem.Items
            ' A fresh list is created, so warnings from an earlier call are never mixed in. Each
            ' warning string is copied across.
            outWarnings = New List(Of String)
            For p = 0 To rl.Warnings.Count - 1
                outWarnings.Add(rl.Warnings(p))
            Next
        End If
        Return OK
    End Function

    Public Function GetGarviDexSettingsAndDepartments(ByVal Client As String,
                                                      ByRef outGarviDexSettings As GarviDexSettings,
                                                      ByRef outDepartments As Departments,
                                                      ByRef outError As String) As Boolean

        Dim rdWrapped As New GarviDexWithExtras

        ' The DepartmentsAlso flag asks for departments in the same GarviDexWithExtras response as
        ' the settings, so one query fills both outputs.
        Dim OK As Boolean = SendAPIQuery(Of GarviDexWithExtras)(0, "", Client, "GarviDex",
                                                                rdWrapped, New Query(New String() {"DepartmentsAlso", True}), outError, "", Nothing, Nothing)
        If OK Then
            outGarviDexSettings = rdWrapped.GarviDex
            ' A missing part is replaced by an empty instance. On a True result callers can read
            ' members without checking for Nothing. On failure both outputs are left untouched.
            If outGarviDexSettings Is Nothing Then
                outGarviDexSettings = New GarviDexSettings
            End If
            outDepartments = rdWrapped.Departments
            If outDepartments Is Nothing Then
                outDepartments = New Departments
            End If
        End If
        Return OK
    End Function
    Public Function GetGarviDexSettingsAndUserSettingsAndPayDetailsAndStaffAndPayGroups(ByVal Client As String,
                                                                                        ByRef outGarviDexSettings As GarviDexSettings,
                                                                                        ByRef outUserSettings As UserSettings,
                                                                                        ByRef outPayDetails As PayDetails,
                                                                                        ByRef outStaff As StaffList,
                                                                                        ByRef outPayGroups As PayGroups,
                                                                                        ByRef outCustomisedAward As CustomisedAward,
                                                                                        ByRef outError As String) As Boolean

        Dim rdWrapped As New GarviDexWithExtras

        ' Five flags request the extra parts in one response. Each part is then unpacked below
        ' with the same rule: Nothing becomes a new empty instance.
        Dim OK As Boolean = SendAPIQuery(Of GarviDexWithExtras)(0, "", Client, "GarviDex", rdWrapped, New Query(New String() {"UserSettingsAlso", True, "PayDetailsAlso", True, "StaffAlso", True, "PayGroupsAlso", True, "CustomisedAwardsAlso", True}), outError, "", Nothing, Nothing)
        If OK Then
            outGarviDexSettings = rdWrapped.GarviDex
            If outGarviDexSettings Is Nothing Then
                outGarviDexSettings = New GarviDexSettings
            End If
            outUserSettings = rdWrapped.UserSettings
            If outUserSettings Is Nothing Then
                outUserSettings = New UserSettings
            End If
            outPayDetails = rdWrapped.PayDetails
            If outPayDetails Is Nothing Then
                outPayDetails = New PayDetails
            End If
            outStaff = rdWrapped.Staff
            If outStaff Is Nothing Then
                outStaff = New StaffList
            End If
            outPayGroups = rdWrapped.PayGroups
            If outPayGroups Is Nothing Then
                outPayGroups = New PayGroups
            End If
            outCustomisedAward = rdWrapped.CustomisedAward
            If outCustomisedAward Is Nothing Then
                outCustomisedAward = New CustomisedAward
            End If
        End If
        Return OK
    End Function

    ''' <summary>
    ''' Returns the JSON difference between two login settings objects. It uses the same GetJSONDiff
    ''' that the Update methods send to the server, with the original first and the changed copy
    ''' second.
    ''' </summary>
    Public Function GetLoginSettingsDiffString(ByVal OrigLoginSettings As LoginSettings,
                                               ByVal ChangedLoginSettings As LoginSettings) As String
        Return GetJSONDiff(Of LoginSettings)(OrigLoginSettings, ChangedLoginSettings)
    End Function

#End Region

#Region "BSB"

    Public Function GetBSBDetails(ByVal Client As String,
                                  ByVal Match As String,
                                  ByVal Fields As List(Of String),
                                  ByVal Sort As String,
                                  ByRef outResult As BSBList,
                                  ByRef outError As String) As Boolean

        ' The first field is taken on its own and each later one is prefixed with a tab, so
        ' {"Bank","State"} gives "Bank" & vbTab & "State". An empty list gives "", and Fields must
        ' not be Nothing.
        Dim sFieldList As String = ""
        If Fields.Count > 0 Then
            sFieldList = Fields(0)
        End If
        For n = 1 To Fields.Count - 1
            sFieldList = sFieldList & vbTab & Fields(n)
        Next

        ' Sent to the Lookup resource with the BSB flag. Match and Sort are passed exactly as
        ' given, and the reply fills outResult.
        Return SendAPIQuery(Of BSBList)(0, "", Client, "Lookup",
                                       outResult, New Query(New String() {"BSB", True,
                                                                          "Match", Match,
                                                                          "Fields", sFieldList,
                                                                          "Sort", Sort}), outError, "", Nothing, Nothing)

    End Function

#End Region

#Region "Mappings"
    Public Function GetMappings(ByVal Client As String,
                                ByRef outOrigMappings As Mappings,
                                ByRef outMappingsToChange As Mappings,
                                ByRef outError As String) As Boolean
        ' When FASTER is set, one SendAPIQuery overload fills both the original and the working
        ' copy directly, and its result is returned unchanged.
        If FASTER Then
            Return SendAPIQuery(Of Mappings)(0, "", Client, "Mappings",
                                outOrigMappings, outMappingsToChange, New Query, outError, "", Nothing)
        Else
            ' Without FASTER, the original is fetched first and the working copy is derived from
            ' it only when that fetch succeeds.
            Dim OK As Boolean = SendAPIQuery(Of Mappings)(0, "", Client, "Mappings",
                                outOrigMappings, New Query, outError, "", Nothing, Nothing)
            If OK Then
                ' The serialise/deserialise round trip builds a separate object graph, so editing
                ' the working copy cannot alter the original that UpdateMappings later diffs
                ' against.
                outMappingsToChange = JSONDeserialise(Of Mappings)(JSONSerialise(outOrigMappings))
            End If
            Return OK
        End If
    End Function
    Public Function UpdateMappings(ByVal AuditDescription As String,
                                   ByVal Client As String,
                                   ByVal OrigMappings As Mappings,
                                   ByVal UpdatedMappings As Mappings,
                                   ByRef outWarnings As List(Of String),
                                   ByRef outError As String) As Boolean

        ' Returns True without contacting the server. outWarnings is not assigned on this path, so
        ' callers must not rely on it being set.
        If mbDoNotChangeDataOnServer Then
            Return True
        End If

        Dim rl As New Result(Of Mappings)
        ' The argument order matters: the original comes first, so the diff describes the caller's
        ' changes relative to it.
        Dim sDiffString As String = GetJSONDiff(OrigMappings, UpdatedMappings)

        ' Spaces are stripped before the comparison, so "{ }" also counts as no change. In that
        ' case nothing is sent, True is returned, and outWarnings stays unassigned.
        If sDiffString.Replace(" ", "") = "{}" Then
            Return True
        End If
        ' Only the difference is sent, under the Update parameter, so server fields the caller did
        ' not touch are not in the request.
        Dim OK As Boolean = SendAPIQuery(Of Result(Of Mappings))(1, AuditDescription, Client, "Mappings", rl, New Query(New String() {"Update", sDiffString}), outError, "", Nothing, Nothing)
        ' Warnings are copied whether or not the send succeeded, unlike the multi-site read above,
        ' which copies them only on success.
        outWarnings = New List(Of String)
        For p = 0 To rl.Warnings.Count - 1
            outWarnings.Add(rl.Warnings(p))
        Next
        Return OK
    End Function
    Public Function ReplaceMappings(ByVal AuditDescription As String,
                                    ByVal Client As String,
                                    ByRef Replacement As Mappings,
                                    ByRef RefreshLocalCopy As LocalCopyRefresh,
                                    ByRef outWarnings As List(Of String),
                                    ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then
            Return True
        End If

        Dim rl As New Result(Of Mappings)
        ' The whole object is serialised rather than diffed, so the request carries the complete
        ' local copy under Replace.
        Dim sReplacementObject As String = JSONSerialise(Replacement)
        Dim q As New Query(New String() {"Replace", sReplacementObject})
        ' Refresh asks the server to return the stored result in rl.ReadItem, which is used below
        ' to update the caller's object.
        If RefreshLocalCopy.DoRefresh Then
            q.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If

        Dim OK As Boolean = SendAPIQuery(Of Result(Of Mappings))(1, AuditDescription, Client, "Mappings", rl, q, outError, "", Nothing, Nothing)
        outWarnings = New List(Of String)
        For p = 0 To rl.Warnings.Count - 1
            outWarnings.Add(rl.Warnings(p))
        Next
        ' Replacement is overwritten only when the send succeeded, a refresh was requested and the
        ' read item did not fail. In every other case it keeps the caller's value.
        If OK AndAlso RefreshLocalCopy.DoRefresh Then
            If Not rl.ReadItemFailed Then
                If FASTER Then
                    ' Under FASTER, APIClone builds the copy. Otherwise a JSON round trip produces
                    ' an independent object from the server's item.
                    Replacement = APIClone(Of Mappings)(rl.ReadItem)
                Else
                    Replacement = JSONDeserialise(Of Mappings)(JSONSerialise(rl.ReadItem))
                End If
            End If
            ' RefreshFailed and FailReason are set from rl whenever a requested refresh was sent.
            RefreshLocalCopy.RefreshFailed = rl.ReadItemFailed
            RefreshLocalCopy.FailReason = rl.ReadItemFailReason
        End If
        Return OK
    End Function

    Public Function UpdateMobileStaffList(ByVal AuditDescription As String,
                                          ByVal Client As String,
                                          ByVal MobileStaffListFileLines As List(Of String),
                                          ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then
            Return True
        End If

        Dim q As New Query
        ' Each file line becomes its own parameter, numbered from zero in list order, so three
        ' lines give Line0, Line1 and Line2. An empty list sends a query with no parameters.
        For n = 0 To MobileStaffListFileLines.Count - 1
            q.Parameters.Add(New QueryParameter("Line" & n, MobileStaffListFileLines(n)))
        Next
        ' A new Roster is passed only as the reply target and is never read back. The caller
        ' receives only the Boolean result and outError.
        Return SendAPIQuery(Of Roster)(1, AuditDescription, Client, "Mobile", New Roster, q, outError, "", Nothing, Nothing)
    End Function

#End Region

#Region "Notes"

    Public Function GetNotes(ByVal Client As String,
                             ByRef outOrigNotes As Notes,
                             ByRef outNotesToChange As Notes,
                             ByRef outError As String) As Boolean
        ' Same two-copy fetch as GetMappings: under FASTER one overload fills both copies,
        ' otherwise the working copy is a JSON round-trip copy of the original made after a
        ' successful fetch.
        If FASTER Then
            Return SendAPIQuery(Of Notes)(0, "", Client, "Notes", outOrigNotes, outNotesToChange, New Query, outError, "", Nothing)
        Else
            Dim OK As Boolean = SendAPIQuery(Of Notes)(0, "", Client, "Notes", outOrigNotes, New Query, outError, "", Nothing, Nothing)
            If OK Then
                outNotesToChange = JSONDeserialise(Of Notes)(JSONSerialise(outOrigNotes))
            End If
            Return OK
        End If
    End Function

    Public Function UpdateNotes(ByVal AuditDescription As String,
                                ByVal Client As String,
                                ByRef OrigNotes As Notes,
                                ByRef UpdatedNotes As Notes,
                                ByRef RefreshLocalCopies As LocalCopyRefresh,
                                ByRef outWarnings As List(Of String),
                                ByRef outError As String) As Boolean

        ' Returns True without sending. OrigNotes, UpdatedNotes and outWarnings are left as they
        ' are.
        If mbDoNotChangeDataOnServer Then
            Return True
        End If

        Dim rl As New Result(Of Notes)
        Dim sDiffString As String = GetJSONDiff(OrigNotes, UpdatedNotes)

        ' An empty diff sends no update. If a refresh was requested, GetNotes reloads both copies
        ' from the server and its result is returned. On that path outWarnings and the
        ' RefreshLocalCopies fields are not set.
        If sDiffString.Replace(" ", "") = "{}" Then
            If RefreshLocalCopies.DoRefresh Then
                Return GetNotes(Client, OrigNotes, UpdatedNotes, outError)
            Else
                Return True
            End If
        End If

        Dim q As New Query(New String() {"Update", sDiffString})
        ' Refresh is added only on request, so the server returns the stored notes in rl.ReadItem
        ' only when the caller asked for them.
        If RefreshLocalCopies.DoRefresh Then
            q.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If
        Dim OK As Boolean = SendAPIQuery(Of Result(Of Notes))(1, AuditDescription, Client, "Notes", rl, q, outError, "", Nothing, Nothing)
        outWarnings = New List(Of String)
        For p = 0 To rl.Warnings.Count - 1
            outWarnings.Add(rl.Warnings(p))
        Next
        ' Local copies change only when the send succeeded, a refresh was requested and the read
        ' item is usable. A failed send leaves both copies as the caller had them.
        If OK AndAlso RefreshLocalCopies.DoRefresh Then
            If Not rl.ReadItemFailed Then
                If FASTER Then
                    ' Under FASTER the server item is cloned into OrigNotes, with UpdatedNotes
                    ' passed to APIClone as its second argument.
                    OrigNotes = APIClone(Of Notes)(rl.ReadItem, UpdatedNotes)
                Else
                    ' Two separate round trips give OrigNotes and UpdatedNotes independent object
                    ' graphs. Both then match the server, ready for the next diff.
                    OrigNotes = JSONDeserialise(Of Notes)(JSONSerialise(rl.ReadItem))
                    UpdatedNotes = JSONDeserialise(Of Notes)(JSONSerialise(rl.ReadItem))
                End If
            End If
            ' These fields are written even when the read item failed, so the caller can see why
            ' the local copies were not replaced.
            RefreshLocalCopies.RefreshFailed = rl.ReadItemFailed
            RefreshLocalCopies.FailReason = rl.ReadItemFailReason
        End If
        Return OK
    End Function
#End Region

#Region "OAuth"
    ''' <summary>
    ''' Asks the OAuth resource for the token stored for the provider flagged in the query. A True
    ''' result means either a token was returned or authorisation is required, and outAuthRequired
    ''' tells which.
    ''' </summary>
    Public Function GetXeroToken(ByVal Client As String,
                                 ByRef outAuthRequired As Boolean,
                                 ByRef outAuthURL As String,
                                 ByRef outAccessToken As String,
                                 ByRef outAccessTokenSecret As String,
                                 ByRef outLegalName As String,
                                 ByRef outOAuth2TenantId As String,
                                 ByRef outError As String) As Boolean
        Dim GetTokenQuery As New Query
        GetTokenQuery.Parameters.Add(New QueryParameter("Xero", True))
        ' Reset first so the success path always reports False. outAuthURL is not assigned on that
        ' path.
        outAuthRequired = False
        Dim ot As New OAuthToken
        If SendAPIQuery(Of OAuthToken)(0, "", Client, "OAuth", ot, GetTokenQuery, outError, "", Nothing, Nothing) Then
            outAccessToken = ot.AccessToken
            outAccessTokenSecret = ot.AccessTokenSecret
            outOAuth2TenantId = ot.TenantId
            ' An empty tenant id selects LegalName as the name. Any other tenant id selects
            ' TenantName.
            If outOAuth2TenantId = "" Then
                outLegalName = ot.LegalName
            Else
                outLegalName = ot.TenantName
            End If
            Return True
        End If
        ' Failure path: the error text is split on CR and on LF with empty entries dropped, so a
        ' CRLF pair never produces a blank line between entries.
        Dim s As String() = outError.Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        ' For example, an error of "Permanent Redirect" + CRLF + "X" gives {"Permanent
        ' Redirect","X"}. The first entry matches case-insensitively through ToUpper, and "X"
        ' becomes the authorisation URL.
        If s.Length > 1 AndAlso s(0).ToUpper = "PERMANENT REDIRECT" Then
            outAuthURL = s(1)
            outError = ""
            outAuthRequired = True
            Return True
        End If
        ' Any other failure returns False, leaving outError as SendAPIQuery set it.
        Return False

    End Function

    Public Function UnlinkFromXero(ByVal Client As String,
                                   ByRef outError As String) As Boolean
        ' Unlinking uses the same provider key with the value "Unlink" instead of True. An empty
        ' string serves as the reply target.
        Dim GetTokenQuery As New Query
        GetTokenQuery.Parameters.Add(New QueryParameter("Xero", "Unlink"))
        Return SendAPIQuery(Of String)(0, "", Client, "OAuth", "", GetTokenQuery, outError, "", Nothing, Nothing)
    End Function

    Public Function GetMYOBToken(ByVal Client As String,
                                 ByRef outAuthRequired As Boolean,
                                 ByRef outAuthURL As String,
                                 ByRef outAccessToken As String,
                                 ByRef outError As String) As Boolean
        Dim GetTokenQuery As New Query
        GetTokenQuery.Parameters.Add(New QueryParameter("MYOB", True))
        outAuthRequired = False
        Dim ot As New OAuthToken
        ' Same flow as GetXeroToken but only the access token is returned. No secret, tenant or
        ' name fields are read.
        If SendAPIQuery(Of OAuthToken)(0, "", Client, "OAuth", ot, GetTokenQuery, outError, "", Nothing, Nothing) Then
            outAccessToken = ot.AccessToken
            Return True
        End If
        ' On failure, the same redirect detection turns the second error line into outAuthURL and
        ' returns True with outAuthRequired set.
        Dim s As String() = outError.Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        If s.Length > 1 AndAlso s(0).ToUpper = "PERMANENT REDIRECT" Then
            outAuthURL = s(1)
            outError = ""
            outAuthRequired = True
            Return True
        End If
        Return False
    End Function
    Public Function UnlinkFromMYOB(ByVal Client As String,
                                       ByRef outError As String) As Boolean
        Dim GetTokenQuery As New Query
        GetTokenQuery.Parameters.Add(New QueryParameter("MYOB", "Unlink"))
        Return SendAPIQuery(Of String)(0, "", Client, "OAuth", "", GetTokenQuery, outError, "", Nothing, Nothing)
    End Function

    Public Function GetMYOBAdvancedToken(ByVal Client As String,
                                         ByVal MYOBAdvancedURL As String,
                                         ByVal ClientId As String,
                                         ByVal ClientSecret As String,
                                         ByRef outAuthRequired As Boolean,
                                         ByRef outAuthURL As String,
                                         ByRef outAccessToken As String,
                                         ByRef outError As String) As Boolean
        ' The instance URL, client id and client secret all travel as query parameters alongside
        ' the provider flag.
        Dim GetTokenQuery As New Query(New String() {"MYOBAdvanced", True,
                                                     "URL", MYOBAdvancedURL,
                                                     "ClientId", ClientId,
                                                     "ClientSecret", ClientSecret})
        outAuthRequired = False
        Dim ot As New OAuthToken
        If SendAPIQuery(Of OAuthToken)(0, "", Client, "OAuth", ot, GetTokenQuery, outError, "", Nothing, Nothing) Then
            outAccessToken = ot.AccessToken
            Return True
        End If
        Dim s As String() = outError.Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        If s.Length > 1 AndAlso s(0).ToUpper = "PERMANENT REDIRECT" Then
            ' Unlike the other providers, the authorisation URL is built locally from
            ' MYOBAdvancedURL. The second error line is used only inside the state value.
            outAuthURL = MYOBAdvancedURL
            ' A trailing slash is ensured so the path below is joined to the base rather than run
            ' into its last segment.
            If Not outAuthURL.EndsWith("/") Then
                outAuthURL &= "/"
            End If
            ' The client id, the redirect address on ROUTING_SERVER and the scope "api
            ' offline_access" are escaped. The state is Client, a colon, then the second error
            ' line.
            outAuthURL &= String.Format("identity/connect/authorize?response_type=code&client_id={0}&redirect_uri={1}&scope={2}&state={3}:{4}",
                                        Uri.EscapeDataString(ClientId),
                                        Uri.EscapeDataString(String.Format("https://{0}/myobadvanced", ROUTING_SERVER)),
                                        Uri.EscapeDataString("api offline_access"),
                                        Client,
                                        s(1))
            outError = ""
            outAuthRequired = True
            Return True
        End If
        Return False
    End Function
    Public Function UnlinkFromMYOBAdvanced(ByVal Client As String,
                                           ByVal MYOBAdvancedURL As String,
                                           ByVal ClientId As String,
                                           ByRef outError As String) As Boolean
        ' Unlinking sends the instance URL and client id but not the client secret.
        Dim GetTokenQuery As New Query(New String() {"MYOBAdvanced", "Unlink",
                                                     "URL", MYOBAdvancedURL,
                                                     "ClientId", ClientId
                                                     })
        Return SendAPIQuery(Of String)(0, "", Client, "OAuth", "", GetTokenQuery, outError, "", Nothing, Nothing)
    End Function

    Public Function GetReckonToken(ByVal Client As String,
                                 ByRef outAuthRequired As Boolean,
                                 ByRef outAuthURL As String,
                                 ByRef outAccessToken As String,
                                 ByRef outError As String) As Boolean
        Dim GetTokenQuery As New Query
        GetTokenQuery.Parameters.Add(New QueryParameter("Reckon", True))
        outAuthRequired = False
        Dim ot As New OAuthToken
        If SendAPIQuery(Of OAuthToken)(0, "", Client, "OAuth", ot, GetTokenQuery, outError, "", Nothing, Nothing) Then
            ' Only the access token is copied on success. The redirect handling below matches the
            ' other providers.
            outAccessToken = ot.AccessToken
            Return True
        End If
        Dim s As String() = outError.Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        If s.Length > 1 AndAlso s(0).ToUpper = "PERMANENT REDIRECT" Then
            outAuthURL = s(1)
            outError = ""
            outAuthRequired = True
            Return True
        End If
        Return False
    End Function

    Public Function UnlinkFromReckon(ByVal Client As String,
                                     ByRef outError As String) As Boolean
        Dim GetTokenQuery As New Query
        GetTokenQuery.Parameters.Add(New QueryParameter("Reckon", "Unlink"))
        Return SendAPIQuery(Of String)(0, "", Client, "OAuth", "", GetTokenQuery, outError, "", Nothing, Nothing)
    End Function

    Public Function GetIPayrollToken(ByVal Client As String,
                                     ByVal ForTesting As Boolean,
                                     ByVal ForNewZealand As Boolean,
                                     ByRef outAuthRequired As Boolean,
                                     ByRef outAuthURL As String,
                                     ByRef outAccessToken As String,
                                     ByRef outError As String) As Boolean

        ' The two Boolean options are sent as text through ToString, giving "True" or "False".
        Dim GetTokenQuery As New Query(New String() {"IPayroll", True, "ForTesting", ForTesting.ToString, "NZ", ForNewZealand.ToString})
        outAuthRequired = False
        Dim ot As New OAuthToken
        If SendAPIQuery(Of OAuthToken)(0, "", Client, "OAuth", ot, GetTokenQuery, outError, "", Nothing, Nothing) Then
            outAccessToken = ot.AccessToken
            Return True
        End If
        Dim s As String() = outError.Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        ' A redirect reply yields the URL from the second error line, just as for the other simple
        ' providers.
        If s.Length > 1 AndAlso s(0).ToUpper = "PERMANENT REDIRECT" Then
            outAuthURL = s(1)
            outError = ""
            outAuthRequired = True
            Return True
        End If
        Return False
    End Function

    Public Function UnlinkFromIPayroll(ByVal Client As String,
                                     ByRef outError As String) As Boolean
        Dim GetTokenQuery As New Query
        ' Sends the provider key with "Unlink". The reply content is not used, so only the Boolean
        ' result and outError reach the caller.
        GetTokenQuery.Parameters.Add(New QueryParameter("IPayroll", "Unlink"))
        Return SendAPIQuery(Of String)(0, "", Client, "OAuth", "", GetTokenQuery, outError, "", Nothing, Nothing)
    End Function
#End Region

#Region "Parallel"
    Public Function GetParallel(ByVal Client As String,
                                    ByRef outOrigParallel As Parallel,
                                    ByRef outParallelToChange As Parallel,
                                    ByRef outError As String) As Boolean
        ' Same two-copy fetch as GetMappings, applied to the Parallel resource.
        If FASTER Then
            Return SendAPIQuery(Of Parallel)(0, "", Client, "Parallel",
                                outOrigParallel, outParallelToChange, New Query, outError, "", Nothing)
        Else
            Dim OK As Boolean = SendAPIQuery(Of Parallel)(0, "", Client, "Parallel",
                                outOrigParallel, New Query, outError, "", Nothing, Nothing)
            If OK Then
                outParallelToChange = JSONDeserialise(Of Parallel)(JSONSerialise(outOrigParallel))
            End If
            Return OK
        End If
    End Function

    Public Function UpdateParallel(ByVal AuditDescription As String,
                                       ByVal Client As String,
                                       ByVal OrigParallel As Parallel,
                                       ByVal UpdatedParallel As Parallel,
                                       ByRef outWarnings As List(Of String),
                                       ByRef outError As String) As Boolean

        ' Returns True without sending, and outWarnings is left unassigned.
        If mbDoNotChangeDataOnServer Then
            Return True
        End If

        Dim rl As New Result(Of Parallel)
        Dim sDiffString As String = GetJSONDiff(OrigParallel, UpdatedParallel)

        ' An empty diff, even one written with spaces such as "{ }", skips the call and returns
        ' True.
        If sDiffString.Replace(" ", "") = "{}" Then
            Return True
        End If
        Dim OK As Boolean = SendAPIQuery(Of Result(Of Parallel))(1, AuditDescription, Client, "Parallel", rl, New Query(New String() {"Update", sDiffString}), outError, "", Nothing, Nothing)
        outWarnings = New List(Of String)
        ' Warnings are copied even when OK is False, so the caller always gets a fresh list once
        ' the query has been sent.
        For p = 0 To rl.Warnings.Count - 1
            outWarnings.Add(rl.Warnings(p))
        Next
        Return OK
    End Function

#End Region

#Region "PayDetails"
    Public Function GetPayDetails(ByVal Client As String,
                                  ByRef outOrigPayDetails As PayDetails,
                                  ByRef outPayDetailsToChange As PayDetails,
                                  ByRef outError As String) As Boolean
        ' Same two-copy fetch as the other Get methods. There is no matching update method for
        ' this resource here.
        If FASTER Then
            Return SendAPIQuery(Of PayDetails)(0, "", Client, "PayDetails",
                                outOrigPayDetails, outPayDetailsToChange, New Query, outError, "", Nothing)
        Else
            ' Without FASTER, the working copy is made only after a successful fetch. On failure
            ' outPayDetailsToChange keeps the caller's value.
            Dim OK As Boolean = SendAPIQuery(Of PayDetails)(0, "", Client, "PayDetails",
                                outOrigPayDetails, New Query, outError, "", Nothing, Nothing)
            If OK Then
                outPayDetailsToChange = JSONDeserialise(Of PayDetails)(JSONSerialise(outOrigPayDetails))
            End If
            Return OK
        End If
    End Function

#End Region

End Class
