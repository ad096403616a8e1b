' Connects one site to the SimpleSalon REST API, signs it in and fetches its rosters over a date
' range, merging the results from each of the site's company IDs. Shared endpoint strings are set
' once, and each instance holds its site record, program settings and current token. A token lives
' in a site record's LastAuthToken; a branch site borrows its master site's token, which is read
' from and saved back to the master's record. getSSRosterList calls Login before every request
' attempt, and Logout saves the site record, including that token.
#Region "Imports"

Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Net
Imports JsonHelpers

#End Region 'Imports

Namespace WelroDex
Partial Public Class SimpleSalonAPI

#Region "Members"

    Public Shared SS_Login_API_URI As String
    Public Shared SS_LogOut_API_EP As String
    Public Shared SS_OPERATOR_LIST_EP As String
    Public Shared SS_ROSTER_LIST_EP As String
    Public Shared SS_ROSTER_TYPES_LIST_EP As String
    Public Shared SS_RESOURCES_LIST_EP As String
    Public Shared SS_RESOTER_EP As String
    Public Sitecode As String
    Public Shared SS_Partner_Token As String
    Public Shared SS_SignKey As String

    Public AuthToken As AuthTokenInfo
    Public GarviDex As clGarviDexSettings
    Public Staff As clStaff
    Public UseSiteInfo As SimpleSalonSiteInfo
    Private _rateLimiter As clRateLimitChecker
#End Region 'Members

#Region "Implemented Functions"

    ''' <summary>
    ''' Runs once, before the type is first used; the endpoint paths set here are appended to the
    ''' api_url of whichever token is current.
    ''' </summary>
    Shared Sub New()
        SS_Login_API_URI = "https://apimanager.simplesalon.co.nz/Authenticate"
        SS_LogOut_API_EP = "/Logout"
        SS_OPERATOR_LIST_EP = "/Operator/Get/List"
        SS_ROSTER_LIST_EP = "/Roster/Get/List"
        SS_ROSTER_TYPES_LIST_EP = "/RosterType/Get/List"
        SS_RESOURCES_LIST_EP = "/Resource/Get/List"
        SS_RESOTER_EP = CStr(LookupString(655284))

        SS_Partner_Token = "<partner-token>"
        SS_SignKey = "<sign-key>"
    End Sub

    ''' <summary>
    ''' The client for one site: its SimpleSalon settings and the program's settings of the site.
    ''' </summary>
    Public Sub New(ByVal SiteInfo As SimpleSalonSiteInfo, ByVal GarviDex As clGarviDexSettings)
        Me.UseSiteInfo = SiteInfo
        Me.Sitecode = If(SiteInfo Is Nothing, "", SiteInfo.SiteCode)
        Me.GarviDex = GarviDex
        _rateLimiter = New clRateLimitChecker
    End Sub

    ''' <summary>
    ''' Returns the success flag of the site's token after taking one of three paths: the site's own
    ''' stored credentials, the master site itself, or a branch borrowing the master's token.
    ''' </summary>
    Public Function Login() As Boolean
        Dim MasterSS As SimpleSalonSiteInfo
        Dim checkTime As Date
        Dim Refreshed As AuthTokenRes

        ' With its own credentials the site keeps its token in UseSiteInfo and also sets
        ' AuthToken, which the roster request reads.
        If UseSiteInfo.UseMasterSiteAuthentication = False Then
            If UseSiteInfo.LastAuthToken Is Nothing = False Then
                checkTime = CDate(UseSiteInfo.LastAuthToken.TokenItem.expiry)
                ' Renews when the expiry's date falls before tomorrow's date: an expiry later
                ' today gives today < tomorrow, so the token is replaced a day early rather than
                ' at the moment it lapses.
                If checkTime.Date < Now.AddDays(1).Date Then
                    With UseSiteInfo.LastAuthToken
                        .RequestItem = New AuthTokenRequest
                        .TokenItem = .RequestItem.Authenticate
                    End With
                End If
            Else
                ' There is no token yet, so one is created with a parameterless AuthTokenRequest,
                ' as in the renewal above.
                UseSiteInfo.LastAuthToken = New AuthTokenInfo
                With UseSiteInfo.LastAuthToken
                    .RequestItem = New AuthTokenRequest
                    .TokenItem = .RequestItem.Authenticate
                End With
            End If
            AuthToken = UseSiteInfo.LastAuthToken
            Return UseSiteInfo.LastAuthToken.TokenItem.success
        End If

        ' A master site reuses its saved token and signs in with its own credentials only when it
        ' has none.
        If UseSiteInfo.IsMasterSite Then
            AuthToken = UseSiteInfo.LastAuthToken
            If AuthToken Is Nothing Then
                SignInWithOwnCredentials(UseSiteInfo)
                AuthToken = UseSiteInfo.LastAuthToken
            End If
        Else
            'here we are using the master site to authenticate a branch or franchise site
            MasterSS = New SimpleSalonSiteInfo(UseSiteInfo.SiteCodeForMasterSite)
            MasterSS.doRead()
            AuthToken = MasterSS.LastAuthToken
            If AuthToken Is Nothing Then
                AuthToken = New AuthTokenInfo
                SignInWithOwnCredentials(MasterSS)
                MasterSS.doWrite()
                AuthToken = MasterSS.LastAuthToken
            End If
            ' The branch keeps a copy of the master's token, which Logout writes to the branch's
            ' own record.
            UseSiteInfo.LastAuthToken = AuthToken
        End If

        ' Only a successful token whose expiry has passed in UTC is refreshed, reusing the request
        ' that first obtained it.
        If AuthToken.TokenItem.success Then
            If CDate(AuthToken.TokenItem.expiry) < Now.ToUniversalTime Then
                Refreshed = AuthToken.RequestItem.Authenticate
                AuthToken.TokenItem = Refreshed
                Dim SiteList As New List(Of SimpleSalonSiteInfo)
                UseSiteInfo.LastAuthToken = AuthToken
                SiteList.Add(UseSiteInfo)
            End If
        End If

        Return UseSiteInfo.LastAuthToken.TokenItem.success
    End Function

    ''' <summary>
    ''' Stores a new token in Site.LastAuthToken, signed in with the site's own user name, password
    ''' and first company ID (this throws if CompanyIDs is empty). The site record is not saved.
    ''' </summary>
    Private Shared Sub SignInWithOwnCredentials(Site As SimpleSalonSiteInfo)
        Site.LastAuthToken = New AuthTokenInfo
        With Site.LastAuthToken
            .RequestItem = New AuthTokenRequest(Site.UserName, Site.Password, Site.CompanyIDs.Item(0))
            .TokenItem = .RequestItem.Authenticate
        End With
    End Sub

    ''' <summary>
    ''' Makes no API call; it persists the site record with its current token and always returns
    ''' True.
    ''' </summary>
    Public Function Logout() As Boolean
        UseSiteInfo.doWrite()
        Return True
    End Function

    ''' <summary>
    ''' Returns a merged SSRosterList, an SSError from the first company ID that fails, or Nothing
    ''' when CompanyIDs is empty.
    ''' </summary>
    Public Function getSSRosterList(ByVal FromDate As DateTime, ByVal ToDate As DateTime, Optional ByVal TestOnly As Boolean = False) As Object
        Dim rosterData As String = ""
        Dim urlParams As String
        Dim baseUrl As String
        Dim authTokens As List(Of String)
        Dim SSOutput As List(Of SSRosterList)
        Dim SSRosters As SSRosterList
        Dim fromDateStr As String
        Dim toDateStr As String
        Dim includeCanceled As Boolean
        Dim wClient As WebClient
        Dim SSurlFull As String
        Dim resp As String
        Dim errCounter As Integer
        ' Timeouts and denials add to the same counter, so one company ID gets at most five
        ' attempts in all.
        Dim retryCount As Integer = 5
        Dim LastError As SSError = Nothing
        Dim NextList As SSRosterList

        authTokens = UseSiteInfo.CompanyIDs

        SSOutput = New List(Of SSRosterList)
        SSRosters = Nothing
        baseUrl = CStr(LookupString(653068))
        For l = 0 To authTokens.Count - 1
            rosterData = authTokens(l)
            fromDateStr = FromDate.ToString("yyyy-MM-dd")
            ' The end bound is one day past ToDate: a ToDate on day 10 is sent as day 11.
            toDateStr = ToDate.AddDays(1).ToString("yyyy-MM-dd")
            includeCanceled = True

            urlParams = baseUrl.Replace("{id}", rosterData)
            ' "{yyyy-MM-dd}" is not a substring of "{yyyy-MM-dd_to}", so that second placeholder
            ' survives until the TestOnly branch below fills it.
            urlParams = urlParams.Replace("{yyyy-MM-dd}", fromDateStr)
            urlParams = urlParams.Replace(CStr(LookupString(654710)), toDateStr)
            urlParams = urlParams.Replace("{includeCanceled}", includeCanceled.ToString.ToLower)
            urlParams = urlParams.Replace("{yyyy-MM-dd}", fromDateStr)

            If TestOnly = True Then
                urlParams = urlParams.Replace("{yyyy-MM-dd_to}", "not")
            Else
                urlParams = urlParams.Replace("{yyyy-MM-dd_to}", CStr(LookupString(114552)))
            End If

            errCounter = 0
            Do
                ' Login runs before each attempt, so a lapsed token is refreshed and a token
                ' cleared after a denial leads to a fresh sign-in.
                Login()
                wClient = New WebClient()
                SSurlFull = AuthToken.TokenItem.api_url & SS_ROSTER_LIST_EP
                wClient.Headers.Add(HttpRequestHeader.ContentType, CStr(LookupString(15960)))
                wClient.Headers.Add(HttpRequestHeader.UserAgent, CStr(LookupString(163660)))
                wClient.Headers.Add(CStr(LookupString(98054)) & AuthToken.TokenItem.token)
                resp = CallSimpleSalonEndPoint(wClient, SSurlFull, "GET", urlParams, False)
                ' A new client is made and disposed for every attempt.
                wClient.Dispose()
                Try
                    ' Any response that does not begin with the string-table marker is taken as
                    ' roster JSON; if parsing fails, the Catch below handles it.
                    If resp.StartsWith(CStr(LookupString(652566))) = False Then
                        NextList = JsonHelper.FROMJS(Of SSRosterList)(resp)
                        SSRosters = NextList
                        SSOutput.Add(NextList)
                        Exit Do
                    End If

                    ' On the fifth timeout the code falls through to the denial check and then to
                    ' parsing the response as an error.
                    If resp.Contains("Connection timed out") Then
                        errCounter += 1
                        If errCounter < retryCount Then
                            Continue Do
                        End If
                    End If

                    ' Clears the master site's saved token so the next Login authenticates afresh;
                    ' this path adds to errCounter and the fifth denial is parsed as an error.
                    If resp.Contains("Authentication was denied.") Then
                        errCounter += 1
                        Dim UseFromSiteInfo = New SimpleSalonSiteInfo(UseSiteInfo.SiteCodeForMasterSite)
                        UseFromSiteInfo.doRead()
                        UseFromSiteInfo.LastAuthToken = Nothing
                        UseFromSiteInfo.doWrite()
                        If errCounter < retryCount Then
                            Continue Do
                        End If
                    End If

                    ' Any other response ends the whole call, and rosters already gathered for
                    ' earlier company IDs are discarded.
                    LastError = JsonHelper.FROMJS(Of SSError)(resp)
                    Logout()
                    Return LastError
                Catch ex As Exception
                    ' Exceptions, parse failures included, become an SSError whose message holds
                    ' the exception text.
                    Dim ErrorResult As New SSError
                    ErrorResult.error = New SSError.cError
                    ErrorResult.success = False
                    ErrorResult.error.code = CStr(LookupString(652644))
                    ErrorResult.error.message = ex.ToString
                    Logout()
                    Return ErrorResult
                End Try
            Loop

            ' Saves the site record after each company ID that succeeds.
            Logout()
        Next

        ' The first parsed list becomes the result and the others' rosters are appended to it:
        ' lists with 3 and 2 rosters give the first list object holding 5.
        If SSOutput.Count > 0 Then
            SSRosters = SSOutput(0)
            For d = 1 To SSOutput.Count - 1
                NextList = SSOutput.Item(d)
                For r = 0 To NextList.rosters.Count - 1
                    SSRosters.rosters.Add(NextList.rosters.Item(r))
                Next
            Next
        End If

        Return SSRosters
    End Function

#End Region 'Implemented Functions

    ''' <summary>
    ''' Returns the string-table entry as an Object, so callers wrap it in CStr.
    ''' </summary>
    Friend Shared Function LookupString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>Runs a command on the portal database, where the site information is kept.</summary>
    Friend Shared Sub RunDramerexCommand(ByVal sql As String)
        Global.WelroDex.SportalRestAPI.restModSportal.Run_SportalSqlCmd(sql)
    End Sub
End Class
End Namespace
