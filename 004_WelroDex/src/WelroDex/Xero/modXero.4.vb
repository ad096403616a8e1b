' Fetches a paged API response by calling SendAPIRequest once per page and merging the nodes from
' each page under one root element, whose children are returned through outNode. While it runs,
' the caller's form is disabled and shows a wait cursor. On failure the form is always restored;
' on success it is restored only when ReenableFormOnSuccess is set. For the XERO_WEB_AUTH_ONCE
' format, each request sits in a retry loop that, depending on the error text and whether a token
' is stored, waits, re-authorises through EnsureXeroAuthorised, or gives up. LastClientId is
' module state kept between calls.
#Region "Imports"

Imports System.Xml

#End Region

Namespace WelroDex.Xero
Partial Public Module modXero

    ''' <summary>
    ''' Holds the ClientId that was last authorised, so EnsureXeroAuthorised runs before the request
    ''' only when ClientId differs from it.
    ''' </summary>
    Private LastClientId As String

    Public Function GetAPIResponse(ByVal Form As Form _
                            , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                            , ByVal ResponseNode As String _
                            , ByRef outNode As XmlNodeList _
                            , ByVal RequestURL As String _
                            , ByVal Parameters As String _
                            , ByVal ForceTokenRenewal As Boolean _
                            , ByRef outError As String _
                            , Optional ByVal ReenableFormOnSuccess As Boolean = True _
                            ) As Boolean

        Dim DT As XmlDocument
        Dim outNodes As XmlNodeList
        Dim HasMorePages As Boolean
        Dim PageNumber As Integer
        Dim WaitSeconds As Integer
        Dim MaxNodeCount As Integer
        Dim LoopCount As Integer
        Dim OldAccessToken As String
        Dim OldResponseKey As String
        Dim LastAccessToken As String
        Dim LastRefreshToken As String

        If Form IsNot Nothing Then
            Form.UseWaitCursor = True
            Form.Enabled = False
        End If

        outNode = Nothing
        HasMorePages = True

        DT = New XmlDocument
        ' The root element is named after ResponseNode, and every page's nodes are appended
        ' beneath it, so the caller sees a single flat list.
        DT.AppendChild(DT.CreateNode(XmlNodeType.Element, ResponseNode, LookupString(289370)))

        PageNumber = 1

        Do While HasMorePages 'one request per page

            outNodes = Nothing

            If PayrollFormat <> modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE Then

                ' ForceTokenRenewal applies only to page 1, so later pages reuse the same token.
                ' SendAPIRequest also sets HasMorePages, which is what ends the page loop.
                If Not SendAPIRequest(Form, PayrollFormat, 60, ResponseNode, outNodes, RequestURL, Parameters, If(PageNumber = 1, ForceTokenRenewal, False), outError, PageNumber, HasMorePages) Then
                    GoTo ExitFailed
                End If

            Else

                If LastClientId <> ClientId Then
                    If Not EnsureXeroAuthorised(Form) Then GoTo ExitFailed
                    LastClientId = ClientId
                End If

                outError = ""
                WaitSeconds = 60

                Do While Not SendAPIRequest(Form, PayrollFormat, WaitSeconds, ResponseNode, outNodes, RequestURL, Parameters, If(PageNumber = 1, ForceTokenRenewal, False), outError, PageNumber, HasMorePages)

                    If HasStoredToken Then

                        ' A WaitSeconds below 60 means pause for that long plus 100 ms, pumping
                        ' events so the form stays responsive, then retry. For example, 5 seconds
                        ' gives a 5100 ms pause.
                        If WaitSeconds < 60 Then
                            RequestTimer = New Stopwatch
                            RequestTimer.Start()
                            Do While RequestTimer.ElapsedMilliseconds < WaitSeconds * 1000 + 100
                                My.Application.DoEvents()
                            Loop
                            RequestTimer.Stop()
                            Continue Do
                        End If

                        If outError.ToLower().Contains(LookupString(289392)) OrElse outError.ToLower().Contains(LookupString(289420)) Then
                            OldAccessToken = AccessToken
                            OldResponseKey = PendingResponseKey
                            If Not EnsureXeroAuthorised(Form) Then GoTo ExitFailed
                            ' Retry only if authorisation changed the access token or the pending
                            ' key. Otherwise the same request would fail the same way.
                            If AccessToken <> OldAccessToken OrElse PendingResponseKey <> OldResponseKey Then Continue Do
                        End If

                        GoTo ExitFailed

                    Else

                        ' These looked-up message texts trigger re-authorisation, and the request
                        ' is retried only when the access or refresh token actually changed.
                        If (outError.ToLower().StartsWith(LookupString(289448)) AndAlso outError.ToLower().EndsWith(LookupString(289510))) OrElse outError.ToLower() = LookupString(289616) Then
                            LastAccessToken = AccessToken
                            LastRefreshToken = RefreshToken
                            If Not EnsureXeroAuthorised(Form) Then GoTo ExitFailed
                            If AccessToken <> LastAccessToken OrElse RefreshToken <> LastRefreshToken Then Continue Do
                            GoTo ExitFailed
                        End If

                        If outError.ToLower().StartsWith(LookupString(289798)) Then
                            If EnsureXeroAuthorised(Form) Then Continue Do
                            GoTo ExitFailed
                        End If

                        ' This error gets a fixed pause of about 3.1 seconds before retrying, with
                        ' no limit on the number of attempts.
                        If outError.ToLower().StartsWith(LookupString(289858)) Then
                            RequestTimer = New Stopwatch
                            RequestTimer.Start()
                            Do While RequestTimer.ElapsedMilliseconds < 3100
                                My.Application.DoEvents()
                            Loop
                            RequestTimer.Stop()
                            Continue Do
                        End If

                        GoTo ExitFailed

                    End If

                Loop

            End If

            ' An empty page gives -1 here, so the copy loop is skipped.
            MaxNodeCount = outNodes.Count - 1

            For LoopCount = 0 To MaxNodeCount
                ' ImportNode makes a deep copy into DT, because the returned nodes belong to
                ' another document.
                DT.DocumentElement.AppendChild(DT.ImportNode(outNodes.Item(LoopCount), True))
            Next

            PageNumber += 1

        Loop

        outNode = DT.ChildNodes(0).ChildNodes

        If Form IsNot Nothing AndAlso ReenableFormOnSuccess Then
            Form.UseWaitCursor = False
            Form.Enabled = True
        End If

        Return True

ExitFailed:

        ' The failure path ignores ReenableFormOnSuccess, and outError keeps whatever text the
        ' last request or check left in it.
        If Form IsNot Nothing Then
            Form.UseWaitCursor = False
            Form.Enabled = True
        End If

        Return False

    End Function

End Module
End Namespace
