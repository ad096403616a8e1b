' Drives an embedded browser through a multi-page sign-in and organisation-selection sequence,
' reacting each time a page finishes loading. Each load advances the module-level counter
' _retryCount, and its value picks which stage of page checks runs. Each stage looks for known
' text or markup in the page body and does one of three things: fills fields and clicks an element
' to move on, stores a value such as _employeeNote or _tenantId, or writes a result string into
' _callbackUrl. These module fields persist between loads, so one call's outcome shapes the checks
' the next load makes.
Namespace WelroDex.Xero
Partial Public Module modXero

    ''' <summary>
    ''' Runs once per completed page load, so the stage it acts on depends on how many loads came
    ''' before it. A counter above 4 matches no case, and the handler then does nothing but
    ''' increment it.
    ''' </summary>
    Private Sub HandleDocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        Dim browser As WebBrowser = DirectCast(sender, WebBrowser)
        ' Set before any document access so script errors on the loaded page don't show dialogs
        ' while the handler reads it.
        browser.ScriptErrorsSuppressed = True
        Try
            ' Advancing first means the first load after the counter is zeroed runs stage 1, the
            ' second stage 2, and so on.
            _retryCount = _retryCount + 1
            ' A page carrying this marker is treated as the stage-3 page whatever the count was.
            ' For example, a count of 1 becomes 3, so the organisation-list logic runs instead of
            ' stage 1.
            If StringContains(DirectCast(GetDocumentBody(browser.Document), HtmlElement).InnerHtml, LookupString(292114)) Then
                _retryCount = 3
            End If

            Dim stage As Integer = _retryCount
            Select Case stage
                Case 1
                    ' _isDebugLogging works as a two-step toggle here. The first sighting of this
                    ' text only raises the flag; a later sighting with the flag already raised
                    ' clears it and records the result in _callbackUrl.
                    If StringContains(DirectCast(GetDocumentBody(GetBrowserDocument(browser)), HtmlElement).InnerHtml, LookupString(292158)) Then
                        If _isDebugLogging Then
                            _isDebugLogging = False
                            _callbackUrl = CStr(LookupString(292232))
                        Else
                            _isDebugLogging = True
                        End If
                    ElseIf StringContains(GetElementInnerText(GetDocumentBody(browser.Document)), LookupString(292308)) Then
                        _isDebugLogging = False
                        _callbackUrl = StringTable.StringTable.GetMessageText(292362)
                    ElseIf CStr(GetElementHtml(GetDocumentBody(GetBrowserDocument(browser)))).Contains(CStr(LookupString(292738))) Then
                        _isDebugLogging = False
                        _callbackUrl = CStr(LookupString(292738))
                    ElseIf DirectCast(GetDocumentBody(GetBrowserDocument(browser)), HtmlElement).InnerHtml.Contains(CStr(LookupString(292878))) Then
                        _isDebugLogging = False
                        ' The result string is built from a prefix, the stored user name and a
                        ' suffix; the branch below builds the same string through
                        ' ConcatThreeStrings.
                        _callbackUrl = StringTable.StringTable.GetMessageText(293012) & LastXeroUserName & CStr(LookupString(293148))
                    ElseIf StringContains(DirectCast(GetDocumentBody(GetBrowserDocument(browser)), HtmlElement).InnerHtml, StringTable.StringTable.GetMessageText(293442)) Then
                        _isDebugLogging = False
                        _callbackUrl = CStr(ConcatThreeStrings(LookupString(293012), LastXeroUserName, LookupString(293148)))
                    Else
                        ' With no known message on the page, the stored user name and password are
                        ' written into two elements by id, then a matching element is activated to
                        ' submit them.
                        SetElementAttribute(FindElementById(GetBrowserDocument(browser), StringTable.StringTable.GetMessageText(293540)), LookupString(26234), LastXeroUserName)
                        SetElementAttribute(FindElementById(browser.Document, LookupString(293570)), StringTable.StringTable.GetMessageText(26234), LastXeroPassword)
                        ' Only the first element whose inner text matches is activated; Exit For
                        ' stops a second activation if several match.
                        For Each link As HtmlElement In FindElementsByTag(GetBrowserDocument(browser), LookupString(188440))
                            If CompareStrings(GetElementInnerText(link), LookupString(252502), False) = 0 Then
                                InvokeElementMember(link, LookupString(188480))
                                Exit For
                            End If
                        Next
                    End If

                Case 2
                    ' The inner text is read once and reused for both checks, unlike stage 3,
                    ' which re-reads it after possibly changing the page.
                    Dim pageText As String = CStr(GetElementInnerText(GetDocumentBody(GetBrowserDocument(browser))))
                    If StringContains(pageText, LookupString(293606)) Then
                        _callbackUrl = CStr(LookupString(293670))
                    ElseIf StringContains(pageText, StringTable.StringTable.GetMessageText(294170)) Then
                        ' _isUpdatePending is raised only after CheckXML has returned without
                        ' throwing.
                        CheckXML(browser)
                        _isUpdatePending = True
                    End If

                Case 3
                    Dim bodyText As String = CStr(GetElementInnerText(DirectCast(GetBrowserDocument(browser), HtmlDocument).Body))
                    ' Decrementing undoes this load's increment, so the next load also lands in
                    ' stage 3. For example, 3 drops to 2 here and the next call raises it back to
                    ' 3.
                    If bodyText.Contains(CStr(LookupString(264044))) Then
                        _retryCount = _retryCount - 1
                    ElseIf StringContains(bodyText, LookupString(294170)) Then
                        CheckXML(browser)
                        _retryCount = _retryCount - 1
                        _isUpdatePending = True
                    ElseIf StringContains(bodyText, LookupString(294232)) Then
                        _isDebugLogging = False
                        _callbackUrl = CStr(LookupString(294314))
                    ElseIf StringContains(bodyText, StringTable.StringTable.GetMessageText(294542)) Then
                        ' _callbackUrl is set after this loop whether or not a matching element
                        ' was found and activated.
                        For Each link As HtmlElement In FindElementsByTag(GetBrowserDocument(browser), StringTable.StringTable.GetMessageText(188440))
                            If CStr(GetElementInnerText(link)) = CStr(LookupString(294600)) Then
                                InvokeElementMember(link, LookupString(188480))
                                Exit For
                            End If
                        Next
                        _callbackUrl = CStr(LookupString(293012)) & LastXeroUserName & CStr(LookupString(293148))
                    ElseIf StringContains(DirectCast(GetDocumentBody(GetBrowserDocument(browser)), HtmlElement).InnerHtml, StringTable.StringTable.GetMessageText(292878)) Then
                        _isDebugLogging = False
                        _callbackUrl = StringTable.StringTable.GetMessageText(293012) & LastXeroUserName & CStr(LookupString(293148))
                    Else
                        If StringContains(DirectCast(GetDocumentBody(GetBrowserDocument(browser)), HtmlElement).InnerHtml, LookupString(292114)) Then
                            Dim html As String = DirectCast(GetDocumentBody(browser.Document), HtmlElement).InnerHtml
                            ' The slice starts 75 characters past the marker and ends 7 characters
                            ' before the next occurrence of the end marker. The replacements that
                            ' follow reduce the markup to tab-separated text.
                            Dim startPos As Integer = FindSubstringIndex(html, StringTable.StringTable.GetMessageText(292114)) + 75
                            If startPos <> -1 Then
                                Dim endPos As Integer = html.IndexOf(StringTable.StringTable.GetMessageText(294650), startPos)
                                If endPos <> -1 Then
                                    html = CStr(GetSubstring(html, startPos, endPos - startPos - 7))
                                    html = html.Replace(StringTable.StringTable.GetMessageText(12144), "")
                                    html = CStr(ReplaceText(html, LookupString(12150), ""))
                                    html = CStr(ReplaceText(html, LookupString(294672), StringTable.StringTable.GetMessageText(12144)))
                                    html = CStr(ReplaceText(html, StringTable.StringTable.GetMessageText(294706), ""))
                                    html = CStr(ReplaceText(html, LookupString(33400), LookupString(12144)))
                                    html = CStr(ReplaceText(html, LookupString(30282), LookupString(30276)))
                                    html = CStr(ReplaceText(html, LookupString(294728), LookupString(12144)))
                                    ' After splitting, index 0 is skipped and the list is read as
                                    ' (value, name) pairs at odd/even indices. For example, {x,
                                    ' id1, OrgA, id2, OrgB} gives pairCount 2 and checks OrgA at 2
                                    ' and OrgB at 4.
                                    Dim parts As String() = CType(SplitText(html, New Char() {vbTab}), String())
                                    Dim pairCount As Integer = CInt((parts.Count() - 1) / 2)
                                    Dim lastIndex As Integer = parts.Count() - 1
                                    For index As Integer = 2 To lastIndex Step 2
                                        ' A name matches either the trimmed upper-case default
                                        ' organisation name or its HTML-encoded form, so names
                                        ' with escaped characters in the markup still match. The
                                        ' value just before the matching name becomes
                                        ' _employeeNote.
                                        If CompareStrings(CStr(TrimText(ToUpperText(parts(index)))).ToString(), TrimText(ToUpperText(LastDefaultOrgName)), False) = 0 OrElse
                                           CompareStrings(ToStringValue(TrimText(parts(index).ToUpper())), CStr(TrimText(ToUpperText(HtmlEncodeText(TrimText(LastDefaultOrgName.ToUpper()))))).ToString(), False) = 0 Then
                                            _employeeNote = CStr(ToStringValue(parts(index - 1).Trim()))
                                            Exit For
                                        End If
                                    Next
                                    ' The chosen value is written only when at least one pair was
                                    ' found and _employeeNote is non-empty. _employeeNote is not
                                    ' reset in this method, so it keeps any value it held from an
                                    ' earlier call.
                                    If pairCount > 0 Then
                                        If CompareStrings(_employeeNote, "", False) <> 0 Then
                                            SetElementAttribute(FindElementById(GetBrowserDocument(browser), StringTable.StringTable.GetMessageText(292114)), StringTable.StringTable.GetMessageText(26234), _employeeNote)
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' The body text is read again here because the attribute write above may
                        ' have run. The checks below then proceed in priority order, and only the
                        ' first match acts.
                        bodyText = CStr(GetElementInnerText(GetDocumentBody(browser.Document)))
                        If bodyText.Contains(CStr(LookupString(294756))) Then
                            _callbackUrl = CStr(LookupString(294830))
                        ElseIf bodyText.Contains(CStr(LookupString(294542))) Then
                            For Each link As HtmlElement In browser.Document.GetElementsByTagName(CStr(LookupString(188440)))
                                If CompareStrings(GetElementInnerText(link), LookupString(294600), False) = 0 Then
                                    InvokeElementMember(link, LookupString(188480))
                                    Exit For
                                End If
                            Next
                            _callbackUrl = CStr(ConcatThreeStrings(LookupString(293012), LastXeroUserName, LookupString(293148)))
                        ElseIf StringContains(bodyText, StringTable.StringTable.GetMessageText(294908)) Then
                            _callbackUrl = CStr(LookupString(294992))
                        ElseIf StringContains(bodyText, ConcatStrings(StringTable.StringTable.GetMessageText(295138), LastDefaultOrgName.Trim())) Then
                            ' This branch and the next activate the same element; they differ only
                            ' in whether the organisation name appears raw or HTML-encoded after
                            ' the prefix text.
                            DirectCast(FindElementById(GetBrowserDocument(browser), LookupString(295194)), HtmlElement).InvokeMember(StringTable.StringTable.GetMessageText(188480))
                        ElseIf StringContains(bodyText, ConcatStrings(StringTable.StringTable.GetMessageText(295138), HtmlEncodeText(TrimText(LastDefaultOrgName)))) Then
                            InvokeElementMember(FindElementById(GetBrowserDocument(browser), LookupString(295194)), LookupString(188480))
                        ElseIf CompareStrings(GetElementAttribute(FindElementById(GetBrowserDocument(browser), LookupString(292114)), StringTable.StringTable.GetMessageText(26234)), "", False) <> 0 AndAlso
                               CompareStrings(_employeeNote, "", False) = 0 Then
                            ' Reached when the element already holds a value but no organisation
                            ' matched in the list above; the result then names the default
                            ' organisation.
                            _callbackUrl = CStr(ConcatStrings(StringTable.StringTable.GetMessageText(248468), LastDefaultOrgName))
                        ElseIf StringContains(GetElementOuterHtml(browser.Document.Body), LookupString(295224)) Then
                            _callbackUrl = CStr(LookupString(295408)) & LastDefaultOrgName
                        ElseIf StringContains(bodyText, StringTable.StringTable.GetMessageText(295502)) Then
                            DirectCast(GetBrowserDocument(browser), HtmlDocument).GetElementById(CStr(LookupString(295194))).InvokeMember(CStr(LookupString(188480)))
                        ElseIf bodyText.Contains(StringTable.StringTable.GetMessageText(295576)) AndAlso bodyText.Contains(CStr(LookupString(295636))) Then
                            InvokeElementMember(FindElementById(GetBrowserDocument(browser), StringTable.StringTable.GetMessageText(295706)), StringTable.StringTable.GetMessageText(188480))
                        ElseIf bodyText.Contains(StringTable.StringTable.GetMessageText(295734)) AndAlso
                               StringContains(DirectCast(GetDocumentUrl(GetBrowserDocument(browser)), Uri).AbsoluteUri, LookupString(295814)) Then
                            _callbackUrl = StringTable.StringTable.GetMessageText(295848)
                        Else
                            ' As a last resort the same element is activated if it exists.
                            ' Otherwise the whole body text is appended to the result so the
                            ' unrecognised page content is kept.
                            Dim button As HtmlElement = DirectCast(GetBrowserDocument(browser), HtmlDocument).GetElementById(CStr(LookupString(295194)))
                            If button IsNot Nothing Then
                                InvokeElementMember(button, StringTable.StringTable.GetMessageText(188480))
                            Else
                                _callbackUrl = CStr(LookupString(296060)) & bodyText
                            End If
                        End If
                    End If

                ' Stage 4 checks further only while _callbackUrl is still empty, so a result
                ' recorded on an earlier load is not overwritten here.
                Case 4
                    If CStr(GetElementHtml(GetDocumentBody(GetBrowserDocument(browser)))).Contains(StringTable.StringTable.GetMessageText(292878)) Then
                        _isDebugLogging = False
                        _callbackUrl = CStr(ConcatThreeStrings(LookupString(293012), LastXeroUserName, LookupString(293148)))
                    ElseIf _callbackUrl = "" Then
                        If StringContains(GetElementHtml(GetDocumentBody(GetBrowserDocument(browser))), LookupString(296146)) Then
                            _callbackUrl = StringTable.StringTable.GetMessageText(296180)
                        ElseIf FindElementById(browser.Document, LookupString(296286)) IsNot Nothing Then
                            ' A non-empty value is stored as _tenantId. An empty one is recorded
                            ' as a result string instead, so the two outcomes never happen
                            ' together.
                            Dim tenantValue As String = CStr(GetElementAttribute(FindElementById(GetBrowserDocument(browser), StringTable.StringTable.GetMessageText(296286)), StringTable.StringTable.GetMessageText(26234)))
                            If tenantValue <> "" Then
                                _tenantId = tenantValue
                            Else
                                _callbackUrl = CStr(LookupString(296308))
                            End If
                        End If
                    End If
            End Select

        Catch ex As Exception
            ' Any exception from the page checks becomes the result: a prefix with the message,
            ' then a separator and the stack trace. These replace whatever _callbackUrl held
            ' before.
            _callbackUrl = CStr(ConcatStrings(LookupString(296418), GetExceptionMessage(ex)))
            _callbackUrl = CStr(ConcatThreeStrings(_callbackUrl, LookupString(12150), CStr(GetExceptionStackTrace(ex)).ToString()))
        End Try
    End Sub

End Module
End Namespace
