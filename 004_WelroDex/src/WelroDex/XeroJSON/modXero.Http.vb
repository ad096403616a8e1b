Imports System.Web.Script.Serialization

Namespace WelroDex.XeroJSON
    Partial Public Module modXero

        ''' <summary>
        ''' Fetches page iPage of RequestURLEndpoint (under the API base, with Parameters) and adds
        ''' it to outData: the first page as it came, later pages' records appended to the list the
        ''' reply holds under ResponseNode. bMoreData stays set while a page comes back full. On a
        ''' refused call outError holds the reply and iTimeoutSeconds the wait the service asked
        ''' for, when it asked one under a minute.
        ''' </summary>
        Private Function TryGetAPIResponse(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef iTimeoutSeconds As Integer,
                                           ByVal ResponseNode As String, ByRef outData As String, ByVal RequestURLEndpoint As String,
                                           ByVal Parameters As String, ByVal ForceTokenRenewal As Boolean, ByRef outError As String,
                                           ByVal iPage As Integer, ByRef bMoreData As Boolean) As Boolean
            Dim reply As String = ""
            Dim status As Integer
            Dim retryAfter As Integer

            outError = ""
            bMoreData = False
            If (ForceTokenRenewal OrElse String.IsNullOrEmpty(AccessToken)) AndAlso Not PromptForXeroToken(Form) Then
                outError = "The Xero sign-in did not complete."
                Return False
            End If

            Try
                WaitForWebAuthorization(PayrollFormat)
                Dim url As String = Xero.XeroHttp.AddQuery(Xero.XeroHttp.AddQuery(ApiUrl(RequestURLEndpoint), Parameters), "page=" & iPage.ToString())
                Dim request As Net.HttpWebRequest = Xero.XeroHttp.CreateRequest("GET", url, iTimeoutSeconds, "application/json", AccessToken, ExpectedUrl, AuthorizationCode,
                                                                                If(PayrollFormat = modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE, "RSA-SHA1", "HMAC-SHA1"),
                                                                                Function(baseString, secret) ComputeSignature(baseString, PayrollFormat, "&" & secret))
                If Not Xero.XeroHttp.Exchange(request, Nothing, Nothing, reply, status, retryAfter, outError) Then
                    If retryAfter > 0 AndAlso retryAfter < 60 Then iTimeoutSeconds = retryAfter
                    Return False
                End If

                Dim serializer As New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}
                Dim page As Dictionary(Of String, Object) = TryCast(serializer.DeserializeObject(reply), Dictionary(Of String, Object))
                Dim key As String = FindKey(page, ResponseNode)
                Dim records As Object() = If(key Is Nothing, Nothing, TryCast(page(key), Object()))
                bMoreData = records IsNot Nothing AndAlso records.Length >= Xero.XeroHttp.PAGE_SIZE

                If outData = "" OrElse records Is Nothing Then
                    outData = reply
                Else
                    Dim merged As Dictionary(Of String, Object) = TryCast(serializer.DeserializeObject(outData), Dictionary(Of String, Object))
                    Dim mergedKey As String = FindKey(merged, ResponseNode)
                    Dim earlier As Object() = If(mergedKey Is Nothing, Nothing, TryCast(merged(mergedKey), Object()))
                    If earlier Is Nothing Then
                        outData = reply
                    Else
                        Dim all As New List(Of Object)(earlier)
                        all.AddRange(records)
                        merged(mergedKey) = all.ToArray()
                        outData = serializer.Serialize(merged)
                    End If
                End If
                Return True
            Catch ex As Exception
                outError = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Sends ToPost to PostURL: DELETE when IsDelete (with no body when ToPost is empty), PUT
        ''' when a new record must be made, else POST. outResponse holds the reply; on a refused
        ''' call outError holds it and Retries the wait the service asked for, when under a
        ''' minute. The callers pass IsRetry False; it changes nothing here.
        ''' </summary>
        Private Function PostAPIMessageInternal(ByVal Form As Form, ByRef Retries As Integer, ByVal PostURL As String, ByVal ToPost As String,
                                                ByVal ForceTokenRenewal As Boolean, ByRef outResponse As String, ByRef outError As String,
                                                ByVal ForceCreateNewRecord As Boolean, ByVal IsDelete As Boolean, ByVal IsRetry As Boolean) As Boolean
            Dim status As Integer
            Dim retryAfter As Integer

            outError = ""
            If (ForceTokenRenewal OrElse String.IsNullOrEmpty(AccessToken)) AndAlso Not PromptForXeroToken(Form) Then
                outError = "The Xero sign-in did not complete."
                Return False
            End If

            Try
                Dim method As String = If(IsDelete, "DELETE", If(ForceCreateNewRecord, "PUT", "POST"))
                Dim body As String = If(IsDelete AndAlso String.IsNullOrEmpty(ToPost), Nothing, ToPost)
                Dim request As Net.HttpWebRequest = Xero.XeroHttp.CreateRequest(method, ApiUrl(PostURL), Retries, "application/json", AccessToken, ExpectedUrl, AuthorizationCode,
                                                                                If(Certificate IsNot Nothing, "RSA-SHA1", "HMAC-SHA1"),
                                                                                Function(baseString, secret) If(Certificate IsNot Nothing, CreateRsaSignature(baseString, secret), ComputeSignature(baseString, modEnums.enmPayrollFormat.XERO_API, "&" & secret)))
                If Xero.XeroHttp.Exchange(request, body, "application/json", outResponse, status, retryAfter, outError) Then Return True
                If retryAfter > 0 AndAlso retryAfter < 60 Then Retries = retryAfter
                Return False
            Catch ex As Exception
                outError = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>An endpoint under the API base the sign-in settings chose (an absolute URL as it stands).</summary>
        Private Function ApiUrl(ByVal endpoint As String) As String
            If endpoint.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then Return endpoint
            Return If(ApiBase, "").TrimEnd("/"c) & "/" & endpoint.TrimStart("/"c)
        End Function

        ''' <summary>The reply's key named like ResponseNode, whatever its case; Nothing when none.</summary>
        Private Function FindKey(ByVal reply As Dictionary(Of String, Object), ByVal name As String) As String
            If reply Is Nothing OrElse String.IsNullOrEmpty(name) Then Return Nothing
            For Each key As String In reply.Keys
                If String.Equals(key, name, StringComparison.OrdinalIgnoreCase) Then Return key
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Asks the user for the code of the authorisation page, fills it in, ticks stay-authorised
        ''' when asked, and submits the page. Cancel leaves the page as it is and steps the sign-in
        ''' back.
        ''' </summary>
        Private Sub AutomateXeroAuth(ByVal wb As WebBrowser)
            Using frm As New frmXeroAuth

            ' The timer is paused while the dialog waits on the user.
            If ApiStopwatch IsNot Nothing Then ApiStopwatch.Stop()

            frm.Text = Global.StringTable.StringTable.GetMessageText(296504)
            frm.Incorrect = IsLoaded
            frm.Authorisation = False
            frm.chkStayAuthed.Visible = Not IsLoaded
            frm.ShowDialog(OwnerForm)

            If ApiStopwatch IsNot Nothing Then ApiStopwatch.Start()

            If frm.retCancelled Then
                WB_RunCount -= 1
                CachedRefreshToken = Global.StringTable.StringTable.GetMessageText(296574)
                Exit Sub
            End If

            For Each elem As HtmlElement In wb.Document.GetElementsByTagName(Global.StringTable.StringTable.GetMessageText(296736))
                Dim elemType As String = elem.GetAttribute(Global.StringTable.StringTable.GetMessageText(296750))
                If elem.Name = Global.StringTable.StringTable.GetMessageText(296788) OrElse (elemType IsNot Nothing AndAlso elemType = Global.StringTable.StringTable.GetMessageText(296822)) Then
                    elem.SetAttribute(Global.StringTable.StringTable.GetMessageText(26234), frm.retAuthCode)
                    Exit For
                End If
            Next

            If Not IsLoaded AndAlso frm.chkStayAuthed.Checked Then
                For Each box As HtmlElement In wb.Document.GetElementsByTagName(Global.StringTable.StringTable.GetMessageText(296736))
                    Dim boxType As String = box.GetAttribute(Global.StringTable.StringTable.GetMessageText(296750))
                    If box.Name = Global.StringTable.StringTable.GetMessageText(296880) OrElse (boxType IsNot Nothing AndAlso boxType = Global.StringTable.StringTable.GetMessageText(296904)) Then
                        box.InvokeMember("Click")
                        Exit For
                    End If
                Next
            End If
            End Using

            For Each link As HtmlElement In wb.Document.GetElementsByTagName(Global.StringTable.StringTable.GetMessageText(188440))
                If link.InnerText = Global.StringTable.StringTable.GetMessageText(188550) OrElse
                   link.InnerText = Global.StringTable.StringTable.GetMessageText(252502) OrElse
                   link.InnerText = Global.StringTable.StringTable.GetMessageText(296968) Then
                    link.InvokeMember("Click")
                    Exit For
                End If
            Next

            ' A later page asking again counts as a retry.
            IsLoaded = True
        End Sub

    End Module
End Namespace
