' Logs in to the MYOB web API through an embedded browser and fetches company files and accounts.
' HandleDocumentCompleted runs after each page load: it takes the login token from the page
' address, or works out which page is showing from its text, then fills in fields or clicks
' buttons to move on. Results and failure messages go into the shared PendingLoginToken and
' PendingRefreshToken fields. When a code has to be typed in, HandleAuthorisationDialog asks the
' user for it. GetCompanyFileList and GetAccounts hand their requests to ExecuteWithFormLock, and
' GetAccounts keeps following page links until no more are returned.
Namespace WelroDex.MYOB
    Partial Public Module modMYOBAPI

        Private Sub HandleDocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs)
            Dim Browser As WebBrowser = DirectCast(sender, WebBrowser)
            ' Script errors are turned off on every load, so a script error on a page raises no
            ' prompt that would stop this handler from driving the page.
            Browser.ScriptErrorsSuppressed = True

            Try
                Dim PageUrl As String = Browser.Url.ToString()
                ' The address is checked first, so once a code appears in it the page body is
                ' never looked at.
                Dim CodePos As Integer = PageUrl.IndexOf(Resources2.StringTable.GetMessageText(222884))

                If CodePos <> -1 Then
                    ' Takes everything from six characters past where the looked-up marker starts,
                    ' through to the end of the address.
                    PendingLoginToken = PageUrl.Substring(CodePos + 6)
                ElseIf Browser.Document.Title.ToUpper() <> Resources2.StringTable.GetMessageText(263854) Then
                    If Browser.Document.Body IsNot Nothing Then
                        Dim BodyText As String = Browser.Document.Body.InnerText

                        ' These checks run in order and the first match wins, so a page whose text
                        ' fits more than one of them gets only the earlier branch.
                        If BodyText.Contains(Resources2.StringTable.GetMessageText(263878)) OrElse BodyText.Contains(Resources2.StringTable.GetMessageText(188092)) Then
                            ' These branches record a looked-up message in PendingRefreshToken and
                            ' leave the page as it is.
                            PendingRefreshToken = Resources2.StringTable.GetMessageText(263966)
                        ElseIf BodyText.Contains(Resources2.StringTable.GetMessageText(264044)) Then
                        ElseIf BodyText.Contains(Resources2.StringTable.GetMessageText(264152)) Then
                            ' Only the first button whose text matches exactly is clicked.
                            For Each Element As HtmlElement In Browser.Document.GetElementsByTagName("button")
                                If Element.InnerText = Resources2.StringTable.GetMessageText(264370) Then
                                    Element.InvokeMember("click")
                                    Exit For
                                End If
                            Next
                        ElseIf BodyText.Contains(Resources2.StringTable.GetMessageText(264404)) Then
                            PendingRefreshToken = Resources2.StringTable.GetMessageText(264490)
                        ElseIf BodyText.Contains(Resources2.StringTable.GetMessageText(264758)) Then
                            PendingRefreshToken = Resources2.StringTable.GetMessageText(264802)
                        ElseIf BodyText.Contains(Resources2.StringTable.GetMessageText(265002)) OrElse BodyText.Contains(Resources2.StringTable.GetMessageText(265056)) Then
                            ' The True or False that the dialog returns is not used here. After a
                            ' cancel, the message it stored in PendingRefreshToken is what shows
                            ' the outcome.
                            HandleAuthorisationDialog(Browser)
                            IsDebugEnabled = True
                        Else
                            ' This is the fallback when none of the known texts match. A page that
                            ' offers this element is always moved on before the password or
                            ' username checks are tried.
                            Dim NextButton As HtmlElement = Browser.Document.GetElementById(Resources2.StringTable.GetMessageText(265110))

                            If NextButton IsNot Nothing Then
                                NextButton.InvokeMember("click")
                            ElseIf Browser.Document.Body.InnerText.Contains(Resources2.StringTable.GetMessageText(232406)) Then
                                ' The same looked-up text is used twice: as the text to search for
                                ' in the body, and as the ID of the field that receives
                                ' LastPassword.
                                Browser.Document.GetElementById(Resources2.StringTable.GetMessageText(232406)).SetAttribute(Resources2.StringTable.GetMessageText(26234), LastPassword)

                                For Each Element As HtmlElement In Browser.Document.GetElementsByTagName("button")
                                    If Element.InnerText = "OK" Then
                                        Element.InvokeMember("click")
                                        Exit For
                                    End If
                                Next
                            ElseIf Browser.Document.Body.InnerText.Contains(Resources2.StringTable.GetMessageText(101256)) AndAlso Browser.Document.Body.InnerText.Contains(Resources2.StringTable.GetMessageText(265136)) Then
                                ' The username step is taken only when the page body contains both
                                ' of the looked-up texts.
                                Browser.Document.GetElementById(Resources2.StringTable.GetMessageText(265148)).SetAttribute(Resources2.StringTable.GetMessageText(26234), LastUsername)

                                For Each Element As HtmlElement In Browser.Document.GetElementsByTagName("button")
                                    If Element.InnerText.Contains(Resources2.StringTable.GetMessageText(265136)) Then
                                        Element.InvokeMember("click")
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Any exception in the handler, for example from a null Url or a missing element,
                ' is stored as a looked-up prefix plus the exception message, and is not thrown
                ' again.
                PendingRefreshToken = Resources2.StringTable.GetMessageText(265168) & ex.Message
            End Try
        End Sub

        Private Function HandleAuthorisationDialog(ByRef Browser As WebBrowser) As Boolean
            ' The stopwatch is paused while the modal dialog is open and started again on both
            ' exit paths, so the time spent waiting for the user is left out of _apiStopwatch.
            _apiStopwatch.Stop()

            Using xeroForm As New frmXeroAuth
            xeroForm.Text = Resources2.StringTable.GetMessageText(265254)
            ' On the first call IsWebAuthActive is False, so the stay-authorised box is shown.
            ' After a successful return it is True, so later calls hide the box and pass True to
            ' Incorrect.
            xeroForm.Incorrect = IsWebAuthActive
            xeroForm.Authorisation = False
            xeroForm.Label1.Text = "myAPI Authorisation Code"
            xeroForm.Size = New System.Drawing.Size(xeroForm.Width + 50, xeroForm.Height + 50)
            xeroForm.chkStayAuthed.Visible = Not IsWebAuthActive
            xeroForm.ShowDialog(ActiveForm)

            If xeroForm.retCancelled Then
                _apiStopwatch.Start()
                ' A cancel lowers ApiErrorCount by one and returns False without touching the
                ' page.
                ApiErrorCount -= 1
                PendingRefreshToken = Resources2.StringTable.GetMessageText(265324)
                Return False
            End If

            _apiStopwatch.Start()
            Browser.Document.GetElementById(Resources2.StringTable.GetMessageText(265486)).SetAttribute(Resources2.StringTable.GetMessageText(26234), xeroForm.retAuthCode)

            If Not IsWebAuthActive AndAlso xeroForm.chkStayAuthed.Checked Then
                ' The stay-authorised element on the page is clicked only if the box was offered
                ' in the dialog and the user ticked it.
                Browser.Document.GetElementById(Resources2.StringTable.GetMessageText(265500)).InvokeMember("click")
            End If

            ' Clicks the first button whose text is either "OK" or the looked-up label.
            For Each Element As HtmlElement In Browser.Document.GetElementsByTagName("button")
                If Element.InnerText = "OK" Then
                    Element.InvokeMember("click")
                    Exit For
                ElseIf Element.InnerText = Resources2.StringTable.GetMessageText(253020) Then
                    Element.InvokeMember("click")
                    Exit For
                End If
            Next
            End Using

            IsWebAuthActive = True
            Return True
        End Function

        Public Function GetCompanyFileList(Form As Form, PayrollFormat As enmPayrollFormat, ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            If Not IsInitialised Then
                ' Raises an error if IsInitialised is False, before the form is touched.
                Err.Raise(vbObjectError + 1, Resources2.StringTable.GetMessageText(261704))
            End If

            If Form IsNot Nothing Then
                Form.UseWaitCursor = True
                Form.Enabled = False
            End If

            ' Clears CompanyUrl and replaces _companyFiles with a new empty list, so results from
            ' an earlier call cannot remain.
            CompanyUrl = ""
            _companyFiles = New Collections.Generic.List(Of _CompanyFileList.Item)

            If Not ExecuteWithFormLock(Of Collections.Generic.List(Of _CompanyFileList.Item))(Form, PayrollFormat, "", "", False, _companyFiles, outError, False, False) Then
                ' On failure the form is left disabled with the wait cursor showing, so the caller
                ' has to restore it.
                Return False
            End If

            ' Passing False keeps the form locked after success, so the caller can make more calls
            ' before unlocking it.
            If ReenableFormOnSuccess Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True
        End Function

        Public Function GetAccounts(Form As Form, PayrollFormat As enmPayrollFormat, AccountTypes As Collections.Generic.List(Of String), ByRef outAccounts As Collections.Generic.List(Of _AccountList.Item), ByRef outError As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
            Dim oret As New _AccountList
            Dim Query As String
            Dim i As Integer
            Dim NextPageUrl As String

            outAccounts = New Collections.Generic.List(Of _AccountList.Item)

            ' Builds an OData filter. For example, the types {"Bank","Income"} give $filter=(Type
            ' eq 'Bank' or Type eq 'Income'). An empty list throws here, because item 0 does not
            ' exist.
            Query = "$filter=(Type eq '" & AccountTypes(0) & "'"

            For i = 1 To (AccountTypes.Count - 1)
                Query = Query & " or Type eq '" & AccountTypes(i) & "'"
            Next
            Query = Query & ")"

            If Not ExecuteWithFormLock(Of _AccountList)(Form, PayrollFormat, "Account", Query, False, oret, outError, False, False) Then
                Return False
            End If

            ' The items from each page are added to outAccounts in the order the pages arrive. If
            ' a later page fails, outAccounts keeps the pages already added.
            outAccounts.AddRange(oret.Items)

            Do While Not oret.NextPageLink Is Nothing
                ' Only the text after the last slash in the link is passed on as the query. For
                ' example, a/b/c?x=1 becomes c?x=1.
                NextPageUrl = oret.NextPageLink.ToString.Substring(oret.NextPageLink.ToString.LastIndexOf("/") + 1)

                ' The same oret is passed for every page. The loop stops once a response leaves
                ' NextPageLink as Nothing.
                If Not ExecuteWithFormLock(Of _AccountList)(Form, PayrollFormat, "Account", NextPageUrl, False, oret, outError, False, False) Then
                    Return False
                End If

                outAccounts.AddRange(oret.Items)
            Loop

            If ReenableFormOnSuccess Then
                If Form IsNot Nothing Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If

            Return True
        End Function
    End Module
End Namespace
