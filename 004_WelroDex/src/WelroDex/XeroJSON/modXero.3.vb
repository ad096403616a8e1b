' Sends a request body to a URL through PostAPIMessageInternal and reports success as a Boolean,
' with response and error text returned through the ByRef arguments. While it runs, the caller's
' form shows a wait cursor and is disabled, and every failure path restores it. For payroll
' formats other than XERO_WEB_AUTH_ONCE, one attempt is made. For that format the call loops,
' reading the error text to decide whether to wait, get new credentials or give up. Along the way
' it reads and updates shared session state such as ConnectionName, AccessToken,
' AuthorizationCode, ExpectedUrl, HasPendingAuth and RequestTimer.
Imports System.Web.Script.Serialization
Imports WelroDex.Cloud
Imports WelroDex.Cloud.Session

Namespace WelroDex.XeroJSON
Partial Public Module modXero

#Region "API Functions"

    ''' <summary>
    ''' Posts the api message.
    ''' </summary>
    ''' <param name="Form">The form.</param>
    ''' <param name="PostURL">The post URL.</param>
    ''' <param name="ToPost">To post.</param>
    ''' <param name="ForceTokenRenewal">if set to <c>true</c> [force token renewal].</param>
    ''' <param name="outResponse">The out response.</param>
    ''' <param name="outError">The out error.</param>
    ''' <returns></returns>
    Public Function PostAPIMessage(ByVal Form As Form,
                                   ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                   ByVal PostURL As String,
                                   ByVal ToPost As String,
                                   ByVal ForceTokenRenewal As Boolean,
                                   ByRef outResponse As String,
                                   ByRef outError As String,
                                   Optional ByVal ForceCreateNewRecord As Boolean = False,
                                   Optional ByVal ReenableFormOnSuccess As Boolean = True,
                                   Optional IsDelete As Boolean = False) As Boolean

        ' Passed as the second argument of PostAPIMessageInternal, and read by the
        ' pending-authorisation branch as a number of seconds to wait.
        Dim Retries As Integer

        ' Form may be Nothing, so every change to the form below is guarded and the function still
        ' works without a window.
        If Form IsNot Nothing Then

            Form.UseWaitCursor = True
            Form.Enabled = False

        End If

        ' When server changes are disabled, nothing is sent and execution falls through to return
        ' True, so callers see a skipped post as a success.
        If Not modSession.DisableChangesToDataOnServer Then

            If PayrollFormat <> modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE Then

                ' A single attempt with 60 as the second argument. On failure, outError keeps
                ' whatever the internal call wrote, and the form is restored before returning
                ' False.
                If Not PostAPIMessageInternal(Form,
                                              60,
                                              PostURL,
                                              ToPost,
                                              ForceTokenRenewal,
                                              outResponse,
                                              outError,
                                              ForceCreateNewRecord,
                                              IsDelete,
                                              False) Then

                    If Form IsNot Nothing Then

                        Form.UseWaitCursor = False
                        Form.Enabled = True

                    End If

                    Return False

                End If

            Else

                ' A change of organisation must first pass IsFormActive. ConnectionName is only
                ' updated once that succeeds, so a refused switch is retried on the next call.
                If ConnectionName <> CurrentOrgName Then

                    If Not IsFormActive(Form) Then

                        If Form IsNot Nothing Then

                            Form.UseWaitCursor = False
                            Form.Enabled = True

                        End If

                        Return False

                    End If

                    ConnectionName = CurrentOrgName

                End If

                ' Cleared so the text checks below only see errors from this attempt.
                outError = ""
                Retries = 60

                ' The loop ends only when the internal call returns True. Each failing pass must
                ' therefore wait, obtain new credentials, or return False, or the same request
                ' would repeat forever.
                Do Until PostAPIMessageInternal(Form,
                                                Retries,
                                                PostURL,
                                                ToPost,
                                                ForceTokenRenewal,
                                                outResponse,
                                                outError,
                                                ForceCreateNewRecord,
                                                IsDelete,
                                                False)

                    If HasPendingAuth Then

                        If Retries < 60 Then

                            RequestTimer = New Stopwatch()
                            RequestTimer.Start()

                            ' A busy-wait that pumps window messages through DoEvents so the UI
                            ' stays responsive. For example, Retries = 30 waits until 30 × 1000 +
                            ' 100 = 30,100 ms have elapsed.
                            While RequestTimer.ElapsedMilliseconds < Retries * 1000 + 100

                                My.Application.DoEvents()

                            End While

                            RequestTimer.Stop()

                        ElseIf outError.ToLower().Contains(GetString(289392)) OrElse
                               outError.ToLower().Contains(GetString(289420)) Then

                            ' The token and code are captured before IsFormActive runs, so the
                            ' comparison afterwards can tell whether that call produced new
                            ' credentials.
                            Dim PreviousToken As String = AccessToken
                            Dim PreviousCode As String = AuthorizationCode

                            If Not IsFormActive(Form) Then

                                If Form IsNot Nothing Then

                                    Form.UseWaitCursor = False
                                    Form.Enabled = True

                                End If

                                Return False

                            End If

                            ' Neither credential changed, so retrying would repeat the same
                            ' failure; the loop stops here instead.
                            If AccessToken = PreviousToken AndAlso AuthorizationCode = PreviousCode Then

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

                    ElseIf (outError.ToLower().StartsWith(GetString(289448)) AndAlso
                            outError.ToLower().EndsWith(GetString(289510))) OrElse
                           outError.ToLower() = StringTable.StringTable.GetMessageText(289616) Then

                        ' The token and expected URL are captured before IsFormActive, so a change
                        ' to either shows that the retry has something new to use.
                        Dim PreviousToken As String = AccessToken
                        Dim PreviousUrl As String = ExpectedUrl

                        If Not IsFormActive(Form) Then

                            If Form IsNot Nothing Then

                                Form.UseWaitCursor = False
                                Form.Enabled = True

                            End If

                            Return False

                        End If

                        ' Both values are unchanged, so another attempt would fail the same way
                        ' and the function returns False.
                        If AccessToken = PreviousToken AndAlso ExpectedUrl = PreviousUrl Then

                            If Form IsNot Nothing Then

                                Form.UseWaitCursor = False
                                Form.Enabled = True

                            End If

                            Return False

                        End If

                    ElseIf outError.ToLower().StartsWith(GetString(289798)) Then

                        ' The request is retried only if PromptForXeroToken reports success; a
                        ' refused or failed prompt ends the call.
                        If Not PromptForXeroToken(Form) Then

                            If Form IsNot Nothing Then

                                Form.UseWaitCursor = False
                                Form.Enabled = True

                            End If

                            Return False

                        End If

                    ElseIf outError.ToLower().StartsWith(GetString(289858)) Then

                        ' A fixed pause of 3100 ms before the loop retries the same request,
                        ' pumping messages while it waits.
                        RequestTimer = New Stopwatch()
                        RequestTimer.Start()

                        While RequestTimer.ElapsedMilliseconds < 3100

                            My.Application.DoEvents()

                        End While

                        RequestTimer.Stop()

                    Else

                        ' Any error text that matches none of the recognised patterns ends the
                        ' loop with False, and outError still holds the message.
                        If Form IsNot Nothing Then

                            Form.UseWaitCursor = False
                            Form.Enabled = True

                        End If

                        Return False

                    End If

                Loop

            End If

        End If

        ' If ReenableFormOnSuccess is False, the form stays disabled with a wait cursor, and
        ' re-enabling it is left to the caller.
        If Form IsNot Nothing AndAlso ReenableFormOnSuccess Then

            Form.UseWaitCursor = False
            Form.Enabled = True

        End If

        ' Reached after a successful post, or when posting was skipped because server changes are
        ' disabled.
        Return True

    End Function

#End Region

End Module
End Namespace
