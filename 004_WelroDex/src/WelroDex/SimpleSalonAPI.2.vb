' Fetches operator, roster-type and resource lists from the Simple Salon API for the site's
' company IDs. Each fetch calls Login so AuthToken supplies the API base URL and bearer token,
' posts a "companies[0]=" filter through CallSimpleSalonEndPoint, and calls Logout afterwards. A
' response beginning with an HTML doctype counts as a failure. The operator and roster-type
' fetches clear the master site's stored auth token and retry once when the credential-failure
' text appears. Successful responses are deserialized from JSON, and failures make the functions
' return Nothing.
Imports System.Net
Imports System.Threading

Namespace WelroDex
Partial Public Class SimpleSalonAPI

    ''' <summary>
    ''' Queries each company separately and merges every company's operators into the first
    ''' successful result, so one call covers all companies in UseSiteInfo.CompanyIDs.
    ''' </summary>
    Public Function getSSOperatorsList(ByRef ErrorInfo As SSError, Optional TestOnly As Boolean = False)
        Dim OperatorsList As List(Of SSoperators)
        Dim ret As SSoperators
        Dim ss As System.Net.WebClient
        Dim json As String
        Dim id As String
        Dim GotResult As Boolean
        Dim EP As String
        Dim myError As SSError
        Dim se As SSoperators
        Dim count As Integer
        Dim oper As SSoperators
        Dim lpO As Integer
        Dim lpB As Integer
        Dim site As String
        Dim FilterList As List(Of String)
        Dim FilterTemplate As String
        Dim lpF As Integer
        Dim TokenCleared As Boolean
        site = ""
        ' With an empty ID list the loop never runs, GotResult stays False and the function
        ' returns Nothing.
        FilterList = Me.UseSiteInfo.CompanyIDs
        OperatorsList = New List(Of SSoperators)
        ret = Nothing
        GotResult = False
        FilterTemplate = "companies[0]=<SITEID>"
        For lpF = 0 To FilterList.Count - 1
            site = FilterList(lpF)
            id = FilterTemplate.Replace("<SITEID>", site)
            If TestOnly = True Then
                id = id.Replace("<NEW_LINE>", "HELLFAIL")
            Else
                id = id.Replace("<NEW_LINE>", vbLf)
            End If
            ' Both retry guards are reset for each company, so every company gets its own
            ' rate-limit and credential-retry budget.
            count = 0
            TokenCleared = False
Reauth:
            ' Jumping back here repeats Login, so the headers below are always built from the
            ' token obtained after any cleared credentials.
            Login()
            ss = New System.Net.WebClient
            EP = AuthToken.TokenItem.api_url & SS_OPERATOR_LIST_EP
            ss.Headers.Add(System.Net.HttpRequestHeader.ContentType, "application/json")
            ss.Headers.Add(System.Net.HttpRequestHeader.UserAgent, "bridato")
            ss.Headers.Add(Net.HttpRequestHeader.Authorization, "Bearer " & AuthToken.TokenItem.token)
            ' This call sits before the Try, so an exception raised by the upload goes to the
            ' caller instead of becoming an SSError.
            json = CallSimpleSalonEndPoint(ss, EP, "POST", id)
            ss.Dispose()
            Try
                If json.StartsWith("<!DOCTYPE html>") Then
                    If json.Contains("Too Many Requests") Then
                        count = count + 1
                        ' The first four rate-limited pages jump back to Reauth (count 1 to 4). On
                        ' the fifth, count is 5 and the page is parsed as an error instead.
                        If count < 5 Then GoTo Reauth
                    End If
                    If json.Contains("Incorrect login name or password.") AndAlso TokenCleared = False Then
                        ' Clearing and saving the master site's LastAuthToken before jumping back
                        ' makes the next Login obtain new credentials. TokenCleared stops this
                        ' from looping.
                        Dim siteInfo As New SimpleSalonSiteInfo(UseSiteInfo.SiteCodeForMasterSite)
                        siteInfo.doRead()
                        siteInfo.LastAuthToken = Nothing
                        siteInfo.doWrite()
                        TokenCleared = True
                        GoTo Reauth
                    End If
                    myError = JsonHelpers.JsonHelper.FROMJS(Of SSError)(json)
                    Logout()
                    ' ErrorInfo keeps the latest failure even when another company succeeds, so a
                    ' non-Nothing result can arrive together with an error.
                    ErrorInfo = myError
                Else
                    se = JsonHelpers.JsonHelper.FROMJS(Of SSoperators)(json)
                    ret = se
                    OperatorsList.Add(se)
                    GotResult = True
                End If
            Catch ex As Exception
                myError = New SSError
                myError.error = New SSError.cError
                myError.success = False
                myError.error.code = "ERROR"
                myError.error.message = ex.ToString()
                Logout()
                ErrorInfo = myError
            End Try
            Logout()
        Next
        ' The first list element is changed in place. For example, with lists of 3 and 2
        ' operators, ret ends with 5 operators.
        If OperatorsList.Count > 0 Then
            ret = OperatorsList(0)
            For lpO = 1 To OperatorsList.Count - 1
                oper = OperatorsList(lpO)
                For lpB = 0 To oper.operators.Count - 1
                    ret.operators.Add(oper.operators(lpB))
                Next
            Next
        End If
        ' Nothing means no company returned a non-HTML response.
        If GotResult = False Then Return Nothing
        Return ret
    End Function

    ''' <summary>
    ''' Fetches roster types for the first company only and retries once after clearing stored
    ''' credentials on a login failure.
    ''' </summary>
    Public Function getSSRosterTypesList(ByVal TestOnly As Boolean)
        Dim EP, SiteCode, json As String
        Dim ss As System.Net.WebClient
        Dim GotResult As Boolean
        Dim ret As RosterTypesList
        Dim TokenCleared As Boolean
        ' Indexing element 0 outside the Try throws when CompanyIDs is empty.
        SiteCode = "companies[0]=" & Me.UseSiteInfo.CompanyIDs(0)
        ' TestOnly only chooses which text replaces a "<NEW_LINE>" placeholder, if the company ID
        ' contains one.
        If TestOnly = False Then SiteCode = SiteCode.Replace("<NEW_LINE>", vbLf) _
    Else SiteCode = SiteCode.Replace("<NEW_LINE>", "HELLFAIL")
Reauth:
        Login()
        GotResult = False
        ss = New System.Net.WebClient
        EP = AuthToken.TokenItem.api_url & SS_ROSTER_TYPES_LIST_EP
        ret = Nothing
        ss.Headers.Add(System.Net.HttpRequestHeader.ContentType, "application/json")
        ss.Headers.Add(System.Net.HttpRequestHeader.UserAgent, "bridato")
        ss.Headers.Add(Net.HttpRequestHeader.Authorization, "Bearer " & AuthToken.TokenItem.token)
        json = CallSimpleSalonEndPoint(ss, EP, "POST", SiteCode)
        ss.Dispose()
        Try
            If json.StartsWith("<!DOCTYPE html>") Then
                If json.Contains("Incorrect login name or password.") AndAlso TokenCleared = False Then
                    Dim siteInfo As New SimpleSalonSiteInfo(UseSiteInfo.SiteCodeForMasterSite)
                    siteInfo.doRead()
                    siteInfo.LastAuthToken = Nothing
                    siteInfo.doWrite()
                    TokenCleared = True
                    GoTo Reauth
                End If
                ' The parsed error is not kept, so the caller only sees Nothing.
                JsonHelpers.JsonHelper.FROMJS(Of SSError)(json)
                Logout()
            Else
                ret = JsonHelpers.JsonHelper.FROMJS(Of RosterTypesList)(json)
                GotResult = True
            End If
        Catch ex As Exception
            Dim myError As New SSError()
            myError.error = New SSError.cError()
            myError.success = False
            myError.error.code = "ERROR"
            myError.error.message = ex.ToString()
            Logout()
        End Try
        Logout()
        If GotResult = False Then Return Nothing
        Return ret
    End Function

    ''' <summary>
    ''' Same request pattern as the roster-type fetch but against the resources endpoint, with no
    ''' credential retry, so a login failure simply returns Nothing.
    ''' </summary>
    Public Function getSSResourcesList(ByVal TestOnly As Boolean)
        Dim EP, SiteCode, json As String
        Dim ss As System.Net.WebClient
        Dim GotResult As Boolean
        Dim ret As RosterTypesList
        'This function gets all resources(staff) for a given company
        SiteCode = "companies[0]=" & Me.UseSiteInfo.CompanyIDs(0)
        If TestOnly = False Then SiteCode = SiteCode.Replace("<NEW_LINE>", vbLf) Else SiteCode = SiteCode.Replace("<NEW_LINE>", "HELLFAIL")
        Login()
        GotResult = False
        ss = New System.Net.WebClient
        EP = AuthToken.TokenItem.api_url & SS_RESOURCES_LIST_EP
        ret = Nothing
        ss.Headers.Add(System.Net.HttpRequestHeader.ContentType, "application/json")
        ss.Headers.Add(System.Net.HttpRequestHeader.UserAgent, "bridato")
        ss.Headers.Add(Net.HttpRequestHeader.Authorization, "Bearer " & AuthToken.TokenItem.token)
        json = CallSimpleSalonEndPoint(ss, EP, "POST", SiteCode)
        ss.Dispose()
        Try
            If json.StartsWith("<!DOCTYPE html>") Then
                JsonHelpers.JsonHelper.FROMJS(Of SSError)(json)
                Logout()
            Else
                ' The resource response is deserialized with the RosterTypesList shape.
                ret = JsonHelpers.JsonHelper.FROMJS(Of RosterTypesList)(json)
                GotResult = True
            End If
        Catch ex As Exception
            Dim myError As New SSError()
            myError.error = New SSError.cError()
            myError.success = False
            myError.error.code = "ERROR"
            myError.error.message = ex.ToString()
            Logout()
        End Try
        Logout()
        If GotResult = False Then Return Nothing
        Return ret
    End Function

    Public Shared Function CallSimpleSalonAuthEndPoint(ByRef WC As WebClient, URI As String, GETORPOST As String, JSON As String, Optional IsAuthRequest As Boolean = False) As String
        Dim retDataString As String
        ' Sends a single request with no rate-limit retry. When a debugger is attached, an
        ' "Unauthorized" response pauses execution before the text is returned.
        retDataString = WC.UploadString(New Uri(URI), GETORPOST, JSON)
        If retDataString.Contains("Unauthorized") Then
            If Debugger.IsAttached Then Debugger.Break()
        End If
        Return retDataString
    End Function

    Public Function CallSimpleSalonEndPoint(ByRef WC As WebClient, URI As String, GETORPOST As String, JSON As String, Optional IsAuthRequest As Boolean = False) As String
        Dim retDataString As String
        Dim waitmult As Integer
        Dim waitlimit As Integer

        waitmult = 1
        waitlimit = 120
        retDataString = ""
        ' Doubling waits: requests go out with waitmult 1, 2, 4, 8, 16, 32 and 64, sleeping 127
        ' seconds in total. After that, waitmult 128 exceeds 120 and the last response is returned
        ' even if it is still rate-limited.
        Do While waitmult <= waitlimit
            retDataString = WC.UploadString(New Uri(URI), GETORPOST, JSON)
            If retDataString.Contains("Too Many Requests") = False Then Exit Do
            Thread.Sleep(waitmult * 1000)
            waitmult = waitmult * 2
        Loop
        Return retDataString
    End Function

    Public Sub CheckandBlockRateLimit(IsAuthRequest As Boolean)

        If IsAuthRequest = True Then
            ' Only auth requests are delayed, by a fixed one second.
            Thread.Sleep(1000)
        End If
    End Sub
End Class
End Namespace
