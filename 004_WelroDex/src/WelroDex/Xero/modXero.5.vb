' Posts a payload to a Xero URL for a form, locking the form while the call runs and deciding
' whether to retry after a failure. PostAPIMessage passes the work to PostAPIMessageInternal. For
' the web-auth-once format it wraps that call in a loop that picks a step from the lower-cased
' error text: reauthorise through EnsureXeroAuthorised, pause, or give up. AccessToken,
' RefreshToken and PendingResponseKey are compared before and after reauthorisation to tell
' whether new credentials were actually obtained.
Imports System.Web.Script.Serialization
Imports C1.C1Pdf
Imports WelroDex.Cloud.Session
Imports BridaTo_API_2_1.xeroAPI
Imports MemCompressor
Imports BridaTo_API_1_0

Namespace WelroDex.Xero
    Public Module modXero

        ''' <summary>
        ''' Current access token; a snapshot of it is compared after reauthorisation to see whether
        ''' a new token arrived.
        ''' </summary>
        Private AccessToken As String
        ''' <summary>
        ''' Refresh token, compared alongside AccessToken in one of the reauthorisation branches.
        ''' </summary>
        Private RefreshToken As String
        ''' <summary>
        ''' Stopwatch used by the wait loops; each pause creates a fresh instance.
        ''' </summary>
        Private RequestTimer As Stopwatch
        ''' <summary>
        ''' Client id for which EnsureXeroAuthorised last succeeded, so authorisation is skipped
        ''' while ClientId stays the same.
        ''' </summary>
        Private AuthorisedClientId As String
        ' Repeats ClientId, HasStoredToken and PendingResponseKey of modXero.vb (line 45), the copies that are built.
#If False Then
        Private ClientId As String
        Private HasStoredToken As Boolean
        Private PendingResponseKey As String
#End If

#Region "General Functions"

        ''' <summary>
        ''' Returns True when the post succeeds, or when changes to server data are disabled; in
        ''' that case nothing is sent and outResponse and outError keep whatever the caller passed
        ''' in.
        ''' </summary>
        Public Function PostAPIMessage(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, PostURL As String, ToPost As String, ForceTokenRenewal As Boolean, ByRef outResponse As String, ByRef outError As String, Optional ForceCreateNewRecord As Boolean = False, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim CallDurationInSeconds As Integer
            Dim PreviousAccessToken As String
            Dim PreviousResponseKey As String
            Dim PreviousRefreshToken As String

            ' The wait cursor and disabled form block user input during the call, and every
            ' failure exit below undoes this.
            If Form IsNot Nothing Then
                Form.UseWaitCursor = True
                Form.Enabled = False
            End If

            If Not modSession.DisableChangesToDataOnServer Then
                ' Every format other than web-auth-once gets a single 60 second attempt with no
                ' retry handling.
                If PayrollFormat <> modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE Then
                    If Not PostAPIMessageInternal(Form, PayrollFormat, 60, PostURL, ToPost, ForceTokenRenewal, outResponse, outError, ForceCreateNewRecord) Then
                        If Form IsNot Nothing Then
                            Form.UseWaitCursor = False
                            Form.Enabled = True
                        End If
                        Return False
                    End If
                Else
                    ' Authorisation runs only when ClientId differs from the last authorised one,
                    ' for example after switching to another client.
                    If AuthorisedClientId <> ClientId Then
                        If Not EnsureXeroAuthorised(Form) Then
                            If Form IsNot Nothing Then
                                Form.UseWaitCursor = False
                                Form.Enabled = True
                            End If
                            Return False
                        End If
                        ' Recorded only after authorisation succeeds, so a failed attempt is tried
                        ' again on the next call.
                        AuthorisedClientId = ClientId
                    End If

                    ' Starts from an empty error so text left by the caller is not carried into
                    ' the checks below.
                    outError = ""
                    CallDurationInSeconds = 60

                    ' The post repeats until PostAPIMessageInternal succeeds. After each failure
                    ' the error text chooses the next step: reauthorise, wait, or return False.
                    Do Until PostAPIMessageInternal(Form, PayrollFormat, CallDurationInSeconds, PostURL, ToPost, ForceTokenRenewal, outResponse, outError, ForceCreateNewRecord)
                        If HasStoredToken Then
                            If CallDurationInSeconds < 60 Then
                                RequestTimer = New Stopwatch
                                RequestTimer.Start()
                                Do While RequestTimer.ElapsedMilliseconds < CallDurationInSeconds * 1000 + 100
                                    My.Application.DoEvents()
                                Loop
                                RequestTimer.Stop()
                            ElseIf outError.ToLower.Contains(CStr(StringResources2.StringTable.GetMessageText(289392))) OrElse outError.ToLower.Contains(CStr(LookupString(289420))) Then
                                ' These snapshots let the check below return False when
                                ' EnsureXeroAuthorised succeeds but leaves the token and response
                                ' key unchanged, rather than retrying with identical credentials.
                                PreviousAccessToken = AccessToken
                                PreviousResponseKey = PendingResponseKey
                                If Not EnsureXeroAuthorised(Form) OrElse (AccessToken = PreviousAccessToken AndAlso PendingResponseKey = PreviousResponseKey) Then
                                    If Form IsNot Nothing Then
                                        Form.UseWaitCursor = False
                                        Form.Enabled = True
                                    End If
                                    Return False
                                End If
                            Else
                                If Form IsNot Nothing Then
                                    Form.UseWaitCursor = False
                                    Form.Enabled = True
                                End If
                                Return False
                            End If
                        ElseIf (outError.ToLower.StartsWith(CStr(LookupString(289448))) AndAlso outError.ToLower.EndsWith(CStr(LookupString(289510)))) OrElse outError.ToLower = CStr(LookupString(289616)) Then
                            ' Same guard as the stored-token branch, but here the refresh token is
                            ' compared instead of the pending response key.
                            PreviousAccessToken = AccessToken
                            PreviousRefreshToken = RefreshToken
                            If Not EnsureXeroAuthorised(Form) OrElse (AccessToken = PreviousAccessToken AndAlso RefreshToken = PreviousRefreshToken) Then
                                If Form IsNot Nothing Then
                                    Form.UseWaitCursor = False
                                    Form.Enabled = True
                                End If
                                Return False
                            End If
                        ElseIf outError.ToLower.StartsWith(CStr(StringResources2.StringTable.GetMessageText(289798))) Then
                            ' In this branch any successful reauthorisation leads to a retry,
                            ' without checking whether the tokens changed.
                            If Not EnsureXeroAuthorised(Form) Then
                                If Form IsNot Nothing Then
                                    Form.UseWaitCursor = False
                                    Form.Enabled = True
                                End If
                                Return False
                            End If
                        ElseIf outError.ToLower.StartsWith(CStr(LookupString(289858))) Then
                            ' Waits about 3.1 seconds while pumping UI messages with DoEvents so
                            ' the window stays responsive, then loops back to retry the same post.
                            RequestTimer = New Stopwatch
                            RequestTimer.Start()
                            Do While RequestTimer.ElapsedMilliseconds < 3100
                                My.Application.DoEvents()
                            Loop
                            RequestTimer.Stop()
                        Else
                            ' Any error text not matched above ends the loop with a failure.
                            If Form IsNot Nothing Then
                                Form.UseWaitCursor = False
                                Form.Enabled = True
                            End If
                            Return False
                        End If
                    Loop
                End If
            End If

            ' When ReenableFormOnSuccess is False, the form is left disabled with the wait cursor
            ' on, and the caller must restore it.
            If Form IsNot Nothing AndAlso ReenableFormOnSuccess Then
                Form.UseWaitCursor = False
                Form.Enabled = True
            End If
            Return True
        End Function

#End Region

    End Module
End Namespace
