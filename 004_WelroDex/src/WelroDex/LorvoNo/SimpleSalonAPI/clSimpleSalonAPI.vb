' Fetches operators, roster types and rosters for one or more company IDs from a remote JSON API,
' holding a bearer token on the shared config object. Each fetch method splits a comma-separated
' company list, calls Login to get or renew the token, builds a JSON body by substituting values
' into a template string, and posts it through CallSimpleSalonEndPoint. That call retries with
' growing pauses while the body reports an invalid token. A reply that begins with {"success is
' treated as an error object, and token failures jump back to a retry label up to a fixed count.
' Login must run before the request headers are built, because the URL and Authorization header
' are read from the token it sets.
Namespace WelroDex.LorvoNo.SimpleSalonAPI
    Public Class clSimpleSalonAPI

        ''' <summary>
        ''' Captured once from the config at construction; Login reads credentials through
        ''' DomeCredentials instead.
        ''' </summary>
        Private m_SSCreds As BridaToClasses.clSimpleSalonCredentials
        Private m_SSConfig As BridaToClasses.clLorvoNoConfig
        ''' <summary>
        ''' Stays False under the parameterless constructor, so only the two-argument constructor
        ''' can make token changes persist.
        ''' </summary>
        Private m_SaveConfig As Boolean


        ''' <summary>
        ''' The token is stored on the config object rather than in this class, so clients built on
        ''' the same config instance see the same token.
        ''' </summary>
        Public Property AuthToken As AuthTokenInfo
            Get
                Return m_SSConfig.AuthToken
            End Get
            Set(value As AuthTokenInfo)
                m_SSConfig.AuthToken = value 'Updates the readonly Credentials private copy too
                ' WriteConfig runs only when m_SaveConfig (the constructor's SaveConfig) is True;
                ' otherwise token changes here stay in memory.
                If m_SaveConfig Then m_SSConfig.WriteConfig(m_SSConfig.OrgName)
            End Set
        End Property
        ''' <summary>
        ''' Read from the config on every access, so it reflects later changes to the config's
        ''' credentials.
        ''' </summary>
        ReadOnly Property DomeCredentials As BridaToClasses.clSimpleSalonCredentials
            Get
                Return m_SSConfig.DomeCredentials
            End Get
        End Property
        ''' <summary>
        ''' Returns one entry per company ID keyed by that ID, plus an aggregate entry when several
        ''' IDs succeed; it returns Nothing when the success flag is False at the end, with details
        ''' in ErrorInfo.
        ''' </summary>
        Public Function getOperators(ByVal forCompanyId As String,
                                     ByRef ErrorInfo As ssClasses.SSError,
                                     Optional ByVal TestOnly As Boolean = False) As SortedList(Of String, ssClasses.SSoperators)
            Dim cuid As String = ""
            ' No trimming is done, so an input such as "5, 7" posts the second ID with a leading
            ' space.
            Dim xCompanyIDs As List(Of String) = forCompanyId.Split(",").ToList
            Dim SSoperatorsList As New List(Of ssClasses.SSoperators)
            Dim SSoperatorsListUnsorted As New SortedList(Of String, ssClasses.SSoperators)
            Dim ReturnSuccess As Boolean = False
            ' The ||#|| marker is replaced by each company ID in turn, which places the ID inside
            ' the JSON string value.
            Dim oModels As String = "{""companyId"":""||#||""}"

            For Each cuid In xCompanyIDs
                Dim oModel As String = oModels.Replace("||#||", cuid) '{"companyId":111}

                ' The substring "111" is replaced anywhere in the body, including inside a longer
                ' ID; for example "1115" becomes "1095" in test mode.
                If TestOnly Then
                    oModel = oModel.Replace("111", "109") '{"companyId":109}
                Else
                    oModel = oModel.Replace("111", "212")
                End If
                ' Reset for each company, so every ID gets its own budget of token retries.
                Dim cycle As Integer = 0

RetryToken:
                ' Must precede the header and URL lines below, which dereference
                ' AuthToken.TokenItem set or renewed here.
                Login()
                Dim wc As New System.Net.WebClient

                ' The endpoint base comes from the token response, so a renewed token can change
                ' the target host.
                Dim uriCreateRecord As String = Me.AuthToken.TokenItem.api_url & StringResources.StringTable.ResourceString03

                wc.Headers.Add(Net.HttpRequestHeader.ContentType, "application/json")
                wc.Headers.Add(Net.HttpRequestHeader.UserAgent, "WCRMProActivation")
                wc.Headers.Add("Authorization: Bearer " & Me.AuthToken.TokenItem.token)

                Dim resp As String = CallSimpleSalonEndPoint(wc, uriCreateRecord, "POST", oModel)
                wc.Dispose()
                Try ' response format is same as POST error FORMAT

                    ' Only error replies start with this prefix, so anything else is parsed as an
                    ' operator list.
                    If resp.StartsWith("{""success") Then
                        ' Trace: cycle goes 1 through 4 with a retry each time; at 5 there is no
                        ' retry, and the invalid-token test below also fails, so the reply is
                        ' parsed as an error after at most five requests.
                        If resp.Contains("401 Unauthorised") Then
                            cycle += 1
                            If cycle < 5 Then GoTo RetryToken

                        End If
                        ' Clearing the token forces Login to authenticate from the stored
                        ' credentials. This path shares the retry counter with the 401 path.
                        If resp.Contains("token is invalid") AndAlso cycle < 5 Then
                            cycle += 1
                            Me.AuthToken = Nothing
                            GoTo RetryToken

                        End If
                        Dim result As ssClasses.SSError = JSONUtils.JSON_Deserialise(Of ssClasses.SSError)(resp)
                        Me.Logout()
                        ErrorInfo = result
                        ' Skips setting ReturnSuccess, so a True left by an earlier company in the
                        ' loop survives this failure.
                        GoTo RetryLogin

                    End If

                    Dim SSOpsList As ssClasses.SSoperators = JSONUtils.JSON_Deserialise(Of ssClasses.SSoperators)(resp)
                    ' SortedList.Add throws on a repeated key, so an input like "5,5" fails on the
                    ' second ID and is reported through the Catch as JSON_SERIALISER_FAIL.
                    SSoperatorsListUnsorted.Add(cuid, SSOpsList)
                    ReturnSuccess = True

                Catch ex As Exception
                    Dim xError As New ssClasses.SSError
                    xError.error = New ssClasses.SSError.cError
                    xError.success = False
                    xError.error.code = "JSON_SERIALISER_FAIL"
                    xError.error.message = ex.ToString
                    Me.Logout()
                    ErrorInfo = xError
                    ReturnSuccess = False
                End Try
RetryLogin:
                Me.Logout()
                Continue For 'for to next cuid
            Next
            Dim iopscount As Integer = SSoperatorsList.Count
            ' ReturnSuccess is set True by each parsed reply and False only in the Catch, so the
            ' outcome follows the last company that reached either point.
            If ReturnSuccess Then
                ' For input "5,7" with both replies parsed, keys "5" and "7" are followed by a
                ' third key "5,7" holding both operator lists concatenated in key order.
                If SSoperatorsListUnsorted.Count > 1 Then ' the call to get all operators, request was comma delimited list
                    Dim AggregateOperatorList As New ssClasses.SSoperators
                    ' Taken from the first entry in the list's key order, not from every company.
                    AggregateOperatorList.success = SSoperatorsListUnsorted.Values(0).success
                    AggregateOperatorList.operators = New List(Of ssClasses.SSoperators.Operator)
                    For Each Key In SSoperatorsListUnsorted.Keys
                        AggregateOperatorList.operators.AddRange(SSoperatorsListUnsorted(Key).operators)
                    Next
                    SSoperatorsListUnsorted.Add(forCompanyId, AggregateOperatorList)
                End If
                Return SSoperatorsListUnsorted
            Else
                Return Nothing
            End If

        End Function
        ''' <summary>
        ''' Uses the same token-retry and error-reply pattern as getOperators, but sends a single
        ''' request.
        ''' </summary>
        Public Function getRosterTypesList(ByVal ForCompanyID As String,
                        ByRef ErrorInfo As ssClasses.SSError, ByVal TestOnly As Boolean) As ssClasses.RosterTypesList

            Dim xType As String = "{""companyId"":""||#||""}"
            ' Only the first ID of a comma-separated list is queried; the others are ignored.
            Dim CUID As String = (ForCompanyID.Split(",").ToList)(0)
            Dim oModel As String = xType.Replace("||#||", CUID)

            If TestOnly Then
                oModel = oModel.Replace("111", "109")
            Else
                oModel = oModel.Replace("111", "212")
            End If
            Dim cycle As Integer = 0
RetryToken:
            Login()
            Dim ReturnSuccess As Boolean = False
            Dim wc As New Net.WebClient

            Dim uriCreateRecord As String = Me.AuthToken.TokenItem.api_url & StringResources.StringTable.ResourceString05
            Dim RTList As ssClasses.RosterTypesList = Nothing

            wc.Headers.Add(Net.HttpRequestHeader.ContentType, "application/json")
            wc.Headers.Add(Net.HttpRequestHeader.UserAgent, "WCRMProActivation")
            wc.Headers.Add("Authorization: Bearer " & Me.AuthToken.TokenItem.token)

            Dim resp As String = CallSimpleSalonEndPoint(wc, uriCreateRecord, "POST", oModel)
            wc.Dispose()
            Try ' response format is same as POST error FORMAT

                ' An error reply leaves ReturnSuccess False, so the caller gets Nothing and reads
                ' the cause from ErrorInfo.
                If resp.StartsWith("{""success") Then
                    If resp.Contains("401 Unauthorised") Then
                        cycle += 1
                        If cycle < 5 Then GoTo RetryToken
                    End If
                    If resp.Contains("token is invalid") AndAlso cycle < 5 Then
                        cycle += 1
                        Me.AuthToken = Nothing
                        GoTo RetryToken
                    End If
                    Dim result As ssClasses.SSError = JSONUtils.JSON_Deserialise(Of ssClasses.SSError)(resp)
                    Me.Logout()
                    ErrorInfo = result
                    Me.Logout()
                Else
                    RTList = JSONUtils.JSON_Deserialise(Of ssClasses.RosterTypesList)(resp)
                    ReturnSuccess = True
                End If

            Catch ex As Exception
                Dim xError As New ssClasses.SSError With {.error = New ssClasses.SSError.cError, .success = False}
                xError.error.code = "JSON_SERIALISER_FAIL"
                xError.error.message = ex.ToString
                ErrorInfo = xError
                Me.Logout()
            End Try
            Me.Logout()

            If ReturnSuccess Then
                Return RTList
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' No return type is declared, so the result is an Object: either a merged SSRosterList or
        ''' an SSError from the first company that failed.
        ''' </summary>
        Public Function getSSRosterList(ByVal Sitemap As BridaToClasses.clSimpleSalonSiteMappings.clSiteMapping,
                                        ByVal FromDate As Date, ByVal ToDate As Date, Optional ByVal TestOnly As Boolean = False)
            Dim CUID As String = ""
            Dim CUIDs As List(Of String) = (Sitemap.SiteCompanyID.Split(",").ToList)
            Dim RostersList As List(Of ssClasses.SSRosterList) = New List(Of ssClasses.SSRosterList)
            Dim rosters As ssClasses.SSRosterList = Nothing
            ' The two timestamp placeholders and ||B|| are replaced per company with the converted
            ' range and the inclusive flag.
            Dim oModels As String = "{""companyId"":""||#||"",""fromDate"":""2018-01-01T01:00:00.000Z"",""toDate"":""2018-09-06T03:50:06.897Z"",""inclusive"":||B||}"

            For i As Integer = 0 To CUIDs.Count - 1
                CUID = CUIDs(i)
                ' Both ends are converted from local time to UTC and formatted with milliseconds
                ' and a Z suffix to match the template.
                Dim XDate As Date = FromDate.ToUniversalTime
                Dim XFromDate As String = XDate.ToString("yyyy-MM-ddTHH:mm:ss.fffZ")
                ' One day is added to the end before conversion, so the whole of ToDate falls
                ' inside the range sent with inclusive set to true.
                Dim XToDate As Date = ToDate.AddDays(1)
                XDate = XToDate.ToUniversalTime
                Dim XToDateinclusivedate As String = XDate.ToString("yyyy-MM-ddTHH:mm:ss.fffZ")
                Dim Inclusive As Boolean = True
                Dim oModel As String = oModels.Replace("||#||", CUID)
                oModel = oModel.Replace("2018-01-01T01:00:00.000Z", XFromDate)
                oModel = oModel.Replace("2018-09-06T03:50:06.897Z", XToDateinclusivedate)
                oModel = oModel.Replace("||B||", Inclusive.ToString.ToLower)
                oModel = oModel.Replace("2018-01-01T01:00:00.000Z", XFromDate)

                If TestOnly Then
                    oModel = oModel.Replace("111", "109")
                Else
                    oModel = oModel.Replace("111", "212")
                End If
                Dim cycle As Integer = 0
RetryToken:
                Login()
                Dim wc As New Net.WebClient
                Dim uriCreateRecord As String = Me.AuthToken.TokenItem.api_url & StringResources.StringTable.ResourceString04
                wc.Headers.Add(Net.HttpRequestHeader.ContentType, "application/json")
                wc.Headers.Add(Net.HttpRequestHeader.UserAgent, "WCRMProActivation")
                wc.Headers.Add("Authorization: Bearer " & Me.AuthToken.TokenItem.token)
                Dim resp As String = CallSimpleSalonEndPoint(wc, uriCreateRecord, "POST", oModel)
                wc.Dispose()
                Try ' response format is same as POST error FORMAT
                    If resp.StartsWith("{""success") Then
                        If resp.Contains("401 Unauthorised") Then
                            cycle += 1
                            If cycle < 5 Then GoTo RetryToken
                        End If
                        If resp.Contains("token is invalid") AndAlso cycle < 5 Then
                            cycle += 1
                            Me.AuthToken = Nothing
                            GoTo RetryToken
                        End If
                        Dim ToStoreResult As ssClasses.SSError = JSONUtils.JSON_Deserialise(Of ssClasses.SSError)(resp)
                        Me.Logout()
                        ' Returning here discards rosters already fetched for earlier companies in
                        ' the list.
                        Return ToStoreResult
                    End If

                    Dim SSRosters As ssClasses.SSRosterList = JSONUtils.JSON_Deserialise(Of ssClasses.SSRosterList)(resp)
                    rosters = SSRosters
                    RostersList.Add(SSRosters)
                Catch ex As Exception
                    Dim xError As New ssClasses.SSError
                    xError.error = New ssClasses.SSError.cError
                    xError.success = False
                    xError.error.code = "JSON_SERIALISER_FAIL"
                    xError.error.message = ex.ToString
                    Me.Logout()
                    ' Parse failures also abort the loop and return an error object instead of
                    ' partial results.
                    Return xError
                End Try
                Me.Logout()
            Next

            ' Each company either adds a list or returns early, so reaching here means at least
            ' one list exists.
            If RostersList.Count > 0 Then
                rosters = RostersList(0)
                ' Later companies' rosters are appended into the first list object itself, which
                ' is then returned as the merged result.
                For j As Integer = 1 To RostersList.Count - 1
                    Dim xRosters As ssClasses.SSRosterList = RostersList(j)
                    For k As Integer = 0 To xRosters.rosters.Count - 1
                        rosters.rosters.Add(xRosters.rosters(k))
                    Next
                Next
            End If
            Return rosters
        End Function

        ''' <summary>
        ''' Does nothing and always returns True, so the many Logout calls in the fetch methods have
        ''' no effect on the token.
        ''' </summary>
        Public Function Logout() As Boolean
            Return True
        End Function
        ''' <summary>
        ''' Ensures AuthToken holds a usable token and returns that token's success flag.
        ''' </summary>
        Public Function Login() As Boolean
            If Me.AuthToken Is Nothing Then
                Dim xToken As New AuthTokenInfo
                ' A first login goes through the AuthToken setter, so the new token is written to
                ' the stored config when m_SaveConfig is True.
                xToken.RequestItem = New AuthTokenRequest(Me.DomeCredentials.UserId, Me.DomeCredentials.Password, Me.DomeCredentials.CompanyId)
                xToken.TokenItem = xToken.RequestItem.Authenticate()
                Me.AuthToken = xToken
            ElseIf CDate(Me.AuthToken.TokenItem.expiry).Date < Now.AddDays(1).Date Then ' then need new key - also keys roll over at mid night UTC hence take 1 day off local datetime to allow UTC
                ' Renewal changes the existing token object in place without calling the setter,
                ' so it is not written back to the config here.
                With Me.AuthToken
                    .RequestItem = New AuthTokenRequest()
                    .TokenItem = .RequestItem.Authenticate()
                End With
            End If
            Return Me.AuthToken.TokenItem.success
        End Function

        ''' <summary>
        ''' Calls a SS Auth End Point with a GET or POST specified in GETORPOST
        ''' and uses [JSON] as the relaying json string or URI parameters
        ''' </summary>
        ''' <param name="WC"></param>
        ''' <param name="URI"></param>
        ''' <param name="GETORPOST"></param>
        ''' <param name="JSON"></param>
        ''' <param name="IsAuthRequest"></param>
        ''' <returns></returns>
        Public Shared Function CallSimpleSalonAuthEndPoint(ByRef WC As Net.WebClient, ByVal URI As String, ByVal GETORPOST As String, ByVal JSON As String, Optional ByVal IsAuthRequest As Boolean = False) As String
            ' Shared and stateless; if the reply contains "Unauthorized" it only breaks into an
            ' attached debugger and still returns the reply.
            Dim response As String = WC.UploadString(New Uri(URI), GETORPOST, JSON)
            If response.Contains("Unauthorized") Then
                If Debugger.IsAttached Then Debugger.Break()
            End If
            Return response
        End Function
        ''' <summary>
        ''' Sends the request and, while the reply says the token is invalid, waits and retries with
        ''' the pause doubling each time.
        ''' </summary>
        Public Function CallSimpleSalonEndPoint(ByRef WC As Net.WebClient, ByVal URI As String, ByVal GETORPOST As String, ByVal JSON As String, Optional ByVal IsAuthRequest As Boolean = False) As String
            Dim response As String
            Dim pause As Integer = 1
            Dim pauseLimit As Integer = 120 'seconds
            Dim nResponse As String = ""
            ' Pauses run 1, 2, 4, 8, 16, 32 and 64 seconds; after the 64-second wait the pause
            ' becomes 128, ending the loop after seven requests and 127 seconds of sleep.
            Do While Not pause > pauseLimit
                nResponse = WC.UploadString(New Uri(URI), GETORPOST, JSON)
                If nResponse.Contains("token is invalid") Then
                    Threading.Thread.Sleep(pause * 1000)
                    pause = pause * 2
                Else
                    Dim tmp As Boolean = nResponse.Contains("Unauthorized")
                    response = nResponse
                    Return response
                End If
            Loop
            ' Reached only when every attempt reported an invalid token, so the caller gets that
            ' last reply and handles it through its own retry count.
            response = nResponse
            Return response

        End Function
        Public Sub New()
            ' Builds a config with the parameterless constructor; this client never writes token
            ' changes back because m_SaveConfig stays False.
            m_SSConfig = New BridaToClasses.clLorvoNoConfig
            m_SSCreds = m_SSConfig.DomeCredentials

        End Sub
        ''' <summary>
        ''' A client on Config's credentials and token; with SaveConfig a new token is written
        ''' back to the stored settings.
        ''' </summary>
        Public Sub New(ByVal Config As BridaToClasses.clLorvoNoConfig, ByVal SaveConfig As Boolean)
            ' The caller's config object is kept, not copied, so token updates made here are
            ' visible through that same instance.
            m_SSConfig = Config
            m_SSCreds = m_SSConfig.DomeCredentials
            m_SaveConfig = SaveConfig
        End Sub

    End Class

End Namespace
