' Fetches data from the payroll API through TryGetAPIResponse, looping until that call reports no
' more data, and adds retry handling for the web-auth format. The caller's form, if given, is
' disabled with a wait cursor for the whole exchange. The form is restored on most failure paths
' and, when ReenableFormOnSuccess is True, on success. Module-level state (ConnectionName,
' CurrentOrgName, CheckedVersion, AccessToken, AuthorizationCode, ExpectedUrl, RequestTimer) is
' read and written here, so the order of prompts and checks affects later calls.
Namespace WelroDex.XeroJSON
    Partial Public Module modXero

        ''' <summary>
        ''' Queries the Xero/QBO Payroll API for the data from the provided endpoints with the provided parameters.
        ''' </summary>
        ''' <param name="Form"></param>
        ''' <param name="PayrollFormat"></param>
        ''' <param name="ResponseNode"></param>
        ''' <param name="outData"></param>
        ''' <param name="RequestURLEndpoint"></param>
        ''' <param name="Parameters"></param>
        ''' <param name="ForceTokenRenewal"></param>
        ''' <param name="outError"></param>
        ''' <param name="ReenableFormOnSuccess"></param>
        ''' <param name="AlreadyCheckingVersion"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetAPIResponse(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, ResponseNode As String,
                                       ByRef outData As String, RequestURLEndpoint As String, Parameters As String, ForceTokenRenewal As Boolean,
                                       ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True, Optional AlreadyCheckingVersion As Boolean = False) As Boolean

            ' bMoreData is a local passed to TryGetAPIResponse on every pass, and nothing else in
            ' this function changes it, so that call alone decides when the loop ends.
            Dim bMoreData As Boolean
            ' iAttempt starts at 1 and rises once per successful pass, so ForceTokenRenewal is
            ' applied only while iAttempt is 1.
            Dim iAttempt As Integer
            Dim iTimeoutSeconds As Integer

            If Form IsNot Nothing Then
                Form.UseWaitCursor = True
                Form.Enabled = False
            End If

            ' outData starts empty so every pass's result reaches TryGetAPIResponse through the
            ' same variable.
            outData = ""

            bMoreData = True
            iAttempt = 1

            Do While bMoreData

                If PayrollFormat = modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE Then

                    ' Switching to a different organisation requires a fresh token before any
                    ' request. ConnectionName is updated only after the prompt succeeds, so a
                    ' cancelled prompt leaves the next call prompting again.
                    If ConnectionName <> CurrentOrgName Then
                        If Not PromptForXeroToken(Form) Then
                            If Form IsNot Nothing Then
                                Form.UseWaitCursor = False
                                Form.Enabled = True
                            End If
                            Return False
                        End If
                        ConnectionName = CurrentOrgName
                    End If

                    outError = ""
                    ' Starts at 60 seconds, so the short-wait branch below is reached only if
                    ' TryGetAPIResponse has lowered this value.
                    iTimeoutSeconds = 60

                    ' CheckedVersion gates the version check. AlreadyCheckingVersion lets a caller
                    ' skip it entirely.
                    If Not AlreadyCheckingVersion AndAlso Not CheckedVersion Then
                        If Not CheckXeroVersion(Form, PayrollFormat, outError) Then
                            Return False
                        End If
                    End If

' A jump back here retries the same pass without incrementing iAttempt. A first-pass retry
' therefore still forces token renewal when ForceTokenRenewal is set.
TRY_AGAIN:
                    If Not TryGetAPIResponse(Form, PayrollFormat, iTimeoutSeconds, ResponseNode, outData, RequestURLEndpoint, Parameters,
                                             iAttempt = 1 AndAlso ForceTokenRenewal, outError, iAttempt, bMoreData) Then

                        If HasPendingAuth Then

                            ' Waits the returned number of seconds plus 100 ms while pumping
                            ' messages to keep the UI responsive. For example, a value of 5 gives
                            ' a 5100 ms wait, then a retry.
                            If iTimeoutSeconds < 60 Then

                                RequestTimer = New Stopwatch
                                RequestTimer.Start()
                                Do While RequestTimer.ElapsedMilliseconds < iTimeoutSeconds * 1000 + 100
                                    My.Application.DoEvents()
                                Loop
                                RequestTimer.Stop()
                                GoTo TRY_AGAIN

                            ElseIf outError.ToLower.Contains(GetString(289392)) OrElse outError.ToLower.Contains(StringResources2.StringTable.GetMessageText(289420)) Then

                                ' These snapshots detect whether IsFormActive changed the token or
                                ' authorization code. A retry happens only on such a change,
                                ' otherwise the call fails instead of looping.
                                Dim sTokenBefore As String = AccessToken
                                Dim sCodeBefore As String = AuthorizationCode

                                If IsFormActive(Form) Then
                                    If AccessToken <> sTokenBefore OrElse AuthorizationCode <> sCodeBefore Then
                                        GoTo TRY_AGAIN
                                    End If
                                End If

                                If Form IsNot Nothing Then
                                    Form.UseWaitCursor = False
                                    Form.Enabled = True
                                End If
                                Return False

                            Else

                                If Form IsNot Nothing Then
                                    Form.UseWaitCursor = False
                                    Form.Enabled = True
                                End If
                                Return False

                            End If

                        ElseIf (outError.ToLower.StartsWith(GetString(289448)) AndAlso outError.ToLower.EndsWith(StringResources2.StringTable.GetMessageText(289510))) OrElse outError.ToLower = GetString(289616) Then

                            ' These snapshots let the code tell whether the prompt produced new
                            ' credentials or a new expected URL.
                            Dim sTokenBeforePrompt As String = AccessToken
                            Dim sUrlBeforePrompt As String = ExpectedUrl

                            If Not PromptForXeroToken(Form) Then
                                If Form IsNot Nothing Then
                                    Form.UseWaitCursor = False
                                    Form.Enabled = True
                                End If
                                Return False
                            End If

                            ' The prompt succeeded but changed nothing, so retrying would repeat
                            ' the same error. The call fails instead.
                            If AccessToken = sTokenBeforePrompt AndAlso ExpectedUrl = sUrlBeforePrompt Then
                                If Form IsNot Nothing Then
                                    Form.UseWaitCursor = False
                                    Form.Enabled = True
                                End If
                                Return False
                            End If

                            GoTo TRY_AGAIN

                        ElseIf outError.ToLower.StartsWith(GetString(289798)) Then

                            ' This error leads to a retry only while the form is active. An
                            ' inactive or absent form ends the call with failure.
                            If Not IsFormActive(Form) Then
                                If Form IsNot Nothing Then
                                    Form.UseWaitCursor = False
                                    Form.Enabled = True
                                End If
                                Return False
                            End If

                            GoTo TRY_AGAIN

                        ElseIf outError.ToLower.StartsWith(GetString(289858)) Then

                            ' Fixed pause of 3100 ms, with messages pumped, before retrying the
                            ' same request.
                            RequestTimer = New Stopwatch
                            RequestTimer.Start()
                            Do While RequestTimer.ElapsedMilliseconds < 3100
                                My.Application.DoEvents()
                            Loop
                            RequestTimer.Stop()
                            GoTo TRY_AGAIN

                        Else

                            If Form IsNot Nothing Then
                                Form.UseWaitCursor = False
                                Form.Enabled = True
                            End If
                            Return False

                        End If

                    End If

                Else

                    ' Non-web-auth formats get a single request per pass with a 60-second timeout
                    ' and no retry branches. Any failure ends the call.
                    If Not AlreadyCheckingVersion AndAlso Not CheckedVersion Then
                        If Not CheckXeroVersion(Form, PayrollFormat, outError) Then
                            Return False
                        End If
                    End If

                    If Not TryGetAPIResponse(Form, PayrollFormat, 60, ResponseNode, outData, RequestURLEndpoint, Parameters,
                                             iAttempt = 1 AndAlso ForceTokenRenewal, outError, iAttempt, bMoreData) Then
                        If Form IsNot Nothing Then
                            Form.UseWaitCursor = False
                            Form.Enabled = True
                        End If
                        Return False
                    End If

                End If

                ' Reached only after a successful pass, so the next pass is treated as a
                ' continuation rather than a first attempt.
                iAttempt += 1

            Loop

            If Form IsNot Nothing Then
                ' With ReenableFormOnSuccess False, the form stays disabled with a wait cursor.
                ' This lets a caller chain further requests before restoring it.
                If ReenableFormOnSuccess Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True

        End Function

    End Module
End Namespace
