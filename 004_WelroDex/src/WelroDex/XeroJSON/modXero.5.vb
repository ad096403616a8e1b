' Drives a WebBrowser through a Xero sign-in and organisation choice, one page load at a time,
' from its DocumentCompleted handler. WB_RunCount counts completed loads and picks the step: fill
' in and submit the login form with SavedUserName and SavedPassword, check the next page, match
' SavedOrgName against the organisation list to set TenantId, and finally read a code from the
' page into CachedAccessToken. The step shares module-level state (IsAuthenticated, IsInitialized,
' TenantId and the cached tokens) with the rest of modXero. Many branches end the flow by writing
' a string-table text into CachedRefreshToken, while some step WB_RunCount back so the next load
' is handled as step 3 again.
Imports System.Net

Namespace WelroDex.XeroJSON
    Partial Public Module modXero

        ''' <summary>
        ''' Runs once per completed page load, so a page with frames or a redirect chain advances
        ''' the step each time it fires.
        ''' </summary>
        Private Sub wbXero_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs)

            ' The cast and the suppression happen before the Try, so a sender that is not a
            ' WebBrowser throws out of the handler instead of being recorded in
            ' CachedRefreshToken.
            Dim wb As WebBrowser = CType(sender, WebBrowser)
            wb.ScriptErrorsSuppressed = True
            Try
                ' Counts this load, then the Select below dispatches on it; counts above 4 match
                ' no Case and do nothing.
                WB_RunCount += 1

                ' Whenever this marker is in the page, the count is forced to 3 so the
                ' organisation-list handling runs, whatever step was expected.
                If wb.Document.Body.InnerHtml.Contains(StringResources2.StringTable.GetMessageText(292114)) Then
                    WB_RunCount = 3
                End If

                Select Case WB_RunCount
                    Case 1
                        If wb.Document.Body.InnerHtml.Contains(StringResources2.StringTable.GetMessageText(297336)) Then
                            ' A repeat of this page while IsAuthenticated is already true is
                            ' treated as a failure: the flag flips back to False and a text is
                            ' recorded instead of setting it True again.
                            If IsAuthenticated Then
                                IsAuthenticated = False
                                CachedRefreshToken = StringResources2.StringTable.GetMessageText(297410)
                            Else
                                IsAuthenticated = True
                            End If
                        ElseIf wb.Document.Body.InnerText.Contains(StringResources2.StringTable.GetMessageText(292308)) Then
                            IsAuthenticated = False
                            CachedRefreshToken = StringResources2.StringTable.GetMessageText(297486)
                        ElseIf wb.Document.Body.InnerHtml.Contains(StringResources2.StringTable.GetMessageText(292738)) Then
                            IsAuthenticated = False
                            CachedRefreshToken = StringResources2.StringTable.GetMessageText(292738)
                        ElseIf wb.Document.Body.InnerHtml.Contains(StringResources2.StringTable.GetMessageText(292878)) Then
                            IsAuthenticated = False
                            CachedRefreshToken = StringResources2.StringTable.GetMessageText(293012) + SavedUserName + StringResources2.StringTable.GetMessageText(293148)
                        ElseIf wb.Document.Body.InnerHtml.Contains(StringResources2.StringTable.GetMessageText(293442)) Then
                            IsAuthenticated = False
                            CachedRefreshToken = StringResources2.StringTable.GetMessageText(293012) + SavedUserName + StringResources2.StringTable.GetMessageText(293148)
                        Else
                            'fill in the login form
                            wb.Document.GetElementById(StringResources2.StringTable.GetMessageText(293540)).SetAttribute(StringResources2.StringTable.GetMessageText(26234), SavedUserName)
                            wb.Document.GetElementById(StringResources2.StringTable.GetMessageText(293570)).SetAttribute(StringResources2.StringTable.GetMessageText(26234), SavedPassword)

                            ' Clicks only the first element of this tag whose InnerText equals the
                            ' expected label, then stops, so at most one submit is sent per load.
                            For Each button As HtmlElement In wb.Document.GetElementsByTagName(StringResources2.StringTable.GetMessageText(188440))
                                If button.InnerText = StringResources2.StringTable.GetMessageText(252502) Then
                                    button.InvokeMember(StringResources2.StringTable.GetMessageText(188480))
                                    Exit For
                                End If
                            Next
                        End If

                    ' Second load after the login submit: either records a text or hands over to
                    ' AutomateXeroAuth and sets IsInitialized; with no decrement, the next load
                    ' falls into step 3.
                    Case 2
                        Dim pageText As String = wb.Document.Body.InnerText

                        If pageText.Contains(StringResources2.StringTable.GetMessageText(293606)) Then
                            CachedRefreshToken = StringResources2.StringTable.GetMessageText(293670)
                        ElseIf pageText.Contains(StringResources2.StringTable.GetMessageText(294170)) Then
                            AutomateXeroAuth(wb)
                            IsInitialized = True
                        End If

                    ' Step 3 is reached either by counting or by the forced jump at the top, and
                    ' is checked branch by branch in order; the first match wins.
                    Case 3
                        Dim bodyText As String = wb.Document.Body.InnerText

                        ' Stepping the count back by one means the next load increments it to 3
                        ' again, so this step repeats for as long as this text is shown.
                        If bodyText.Contains(StringResources2.StringTable.GetMessageText(264044)) Then
                            WB_RunCount -= 1
                        ElseIf bodyText.Contains(StringResources2.StringTable.GetMessageText(294170)) Then
                            ' Same hand-over as step 2, but the count is stepped back so the
                            ' following page is also handled as step 3.
                            AutomateXeroAuth(wb)
                            WB_RunCount -= 1
                            IsInitialized = True
                        ElseIf bodyText.Contains(StringResources2.StringTable.GetMessageText(294232)) Then
                            IsAuthenticated = False
                            CachedRefreshToken = StringResources2.StringTable.GetMessageText(294314)
                        ElseIf bodyText.Contains(StringResources2.StringTable.GetMessageText(294542)) Then
                            ' Clicks the first matching button, then records a text naming
                            ' SavedUserName whether or not a button was found.
                            For Each button As HtmlElement In wb.Document.GetElementsByTagName(StringResources2.StringTable.GetMessageText(188440))
                                If button.InnerText = StringResources2.StringTable.GetMessageText(294600) Then
                                    button.InvokeMember(StringResources2.StringTable.GetMessageText(188480))
                                    Exit For
                                End If
                            Next
                            CachedRefreshToken = StringResources2.StringTable.GetMessageText(293012) + SavedUserName + StringResources2.StringTable.GetMessageText(293148)
                        ElseIf wb.Document.Body.InnerHtml.Contains(StringResources2.StringTable.GetMessageText(292878)) Then
                            IsAuthenticated = False
                            CachedRefreshToken = StringResources2.StringTable.GetMessageText(293012) + SavedUserName + StringResources2.StringTable.GetMessageText(293148)
                        Else
                            'organisation list
                            If wb.Document.Body.InnerHtml.Contains(StringResources2.StringTable.GetMessageText(292114)) Then
                                ' Extracts the organisation list from the raw HTML around this
                                ' marker, which is also used below as an element id.
                                Dim html As String = wb.Document.Body.InnerHtml

                                ' The start is taken 75 characters past where the marker begins;
                                ' e.g. a marker at index 100 gives a start of 175.
                                Dim startIndex As Integer = html.IndexOf(StringResources2.StringTable.GetMessageText(292114)) + 75
                                If startIndex <> -1 Then
                                    Dim endIndex As Integer = html.IndexOf(StringResources2.StringTable.GetMessageText(294650), startIndex)
                                    If endIndex <> -1 Then
                                        ' Drops the last 7 characters before the end marker; with
                                        ' start 175 and end 300 the length is 118, covering
                                        ' indexes 175 to 292.
                                        html = html.Substring(startIndex, endIndex - startIndex - 7)

                                        ' The replacements run in this order and each sees the
                                        ' output of the earlier ones, so reordering them changes
                                        ' what the tab split below yields.
                                        html = html.Replace(StringResources2.StringTable.GetMessageText(12144), "")
                                        html = html.Replace(StringResources2.StringTable.GetMessageText(12150), "")
                                        html = html.Replace(StringResources2.StringTable.GetMessageText(294672), StringResources2.StringTable.GetMessageText(12144))
                                        html = html.Replace(StringResources2.StringTable.GetMessageText(294706), "")
                                        html = html.Replace(StringResources2.StringTable.GetMessageText(33400), StringResources2.StringTable.GetMessageText(12144))
                                        html = html.Replace(StringResources2.StringTable.GetMessageText(30282), StringResources2.StringTable.GetMessageText(30276))
                                        html = html.Replace(StringResources2.StringTable.GetMessageText(294728), StringResources2.StringTable.GetMessageText(12144))

                                        Dim parts As String() = html.Split(ControlChars.Tab)

                                        ' VB's / divides as Double and CInt rounds halves to even:
                                        ' 3 parts give 1, 4 parts give 2, 6 parts give 2, and 2
                                        ' parts give 0, so half > 0 needs at least 3 parts.
                                        Dim half As Integer = CInt((parts.Count() - 1) / 2)
                                        Dim lastIndex As Integer = parts.Count() - 1

                                        ' Even indexes from 2 hold names and the part just before
                                        ' each holds its id; part 0 is never read, and the first
                                        ' matching name wins.
                                        For i As Integer = 2 To lastIndex Step 2
                                            ' Compares case-insensitively after trimming, against
                                            ' the name as typed and as HtmlEncode'd, so a name
                                            ' with & matches page text holding &amp;.
                                            If parts(i).ToUpper().Trim().ToString() = SavedOrgName.ToUpper().Trim() OrElse parts(i).ToUpper().Trim().ToString() = WebUtility.HtmlEncode(SavedOrgName.ToUpper().Trim()).ToUpper().Trim().ToString() Then
                                                TenantId = parts(i - 1).Trim().ToString()
                                                Exit For
                                            End If
                                        Next

                                        ' TenantId is not cleared in this handler, so if no name
                                        ' matches it keeps any value set earlier and that value is
                                        ' still written here.
                                        If half > 0 AndAlso TenantId <> "" Then
                                            wb.Document.GetElementById(StringResources2.StringTable.GetMessageText(292114)).SetAttribute(StringResources2.StringTable.GetMessageText(26234), TenantId)
                                        End If
                                    End If
                                End If
                            End If

                            ' Read again after the tenant step so the checks below use the
                            ' document as it now stands.
                            bodyText = wb.Document.Body.InnerText

                            If bodyText.Contains(StringResources2.StringTable.GetMessageText(294756)) Then
                                CachedRefreshToken = StringResources2.StringTable.GetMessageText(294830)
                            ElseIf bodyText.Contains(StringResources2.StringTable.GetMessageText(294542)) Then
                                For Each button As HtmlElement In wb.Document.GetElementsByTagName(StringResources2.StringTable.GetMessageText(188440))
                                    If button.InnerText = StringResources2.StringTable.GetMessageText(294600) Then
                                        button.InvokeMember(StringResources2.StringTable.GetMessageText(188480))
                                        Exit For
                                    End If
                                Next
                                CachedRefreshToken = StringResources2.StringTable.GetMessageText(293012) + SavedUserName + StringResources2.StringTable.GetMessageText(293148)
                            ElseIf bodyText.Contains(StringResources2.StringTable.GetMessageText(294908)) Then
                                CachedRefreshToken = StringResources2.StringTable.GetMessageText(294992)
                            ElseIf bodyText.Contains(StringResources2.StringTable.GetMessageText(295138) + SavedOrgName.Trim()) Then
                                wb.Document.GetElementById(StringResources2.StringTable.GetMessageText(295194)).InvokeMember(StringResources2.StringTable.GetMessageText(188480))
                            ElseIf bodyText.Contains(StringResources2.StringTable.GetMessageText(295138) + WebUtility.HtmlEncode(SavedOrgName.Trim())) Then
                                wb.Document.GetElementById(StringResources2.StringTable.GetMessageText(295194)).InvokeMember(StringResources2.StringTable.GetMessageText(188480))
                            ElseIf wb.Document.GetElementById(StringResources2.StringTable.GetMessageText(292114)).GetAttribute(StringResources2.StringTable.GetMessageText(26234)) <> "" AndAlso TenantId = "" Then
                                CachedRefreshToken = StringResources2.StringTable.GetMessageText(248468) + SavedOrgName
                            ElseIf wb.Document.Body.OuterHtml.Contains(StringResources2.StringTable.GetMessageText(295224)) Then
                                CachedRefreshToken = StringResources2.StringTable.GetMessageText(295408) + SavedOrgName
                            ElseIf bodyText.Contains(StringResources2.StringTable.GetMessageText(295502)) Then
                                wb.Document.GetElementById(StringResources2.StringTable.GetMessageText(295194)).InvokeMember(StringResources2.StringTable.GetMessageText(188480))
                            ElseIf bodyText.Contains(StringResources2.StringTable.GetMessageText(295576)) AndAlso bodyText.Contains(StringResources2.StringTable.GetMessageText(295636)) Then
                                wb.Document.GetElementById(StringResources2.StringTable.GetMessageText(295706)).InvokeMember(StringResources2.StringTable.GetMessageText(188480))
                            ElseIf bodyText.Contains(StringResources2.StringTable.GetMessageText(295734)) AndAlso wb.Document.Url.AbsoluteUri.Contains(StringResources2.StringTable.GetMessageText(295814)) Then
                                CachedRefreshToken = StringResources2.StringTable.GetMessageText(295848)
                            Else
                                ' Fallback: clicks the element if present, otherwise records a
                                ' text followed by the whole page text for inspection.
                                Dim nextButton As HtmlElement = wb.Document.GetElementById(StringResources2.StringTable.GetMessageText(295194))
                                If nextButton IsNot Nothing Then
                                    nextButton.InvokeMember(StringResources2.StringTable.GetMessageText(188480))
                                Else
                                    CachedRefreshToken = StringResources2.StringTable.GetMessageText(296060) + bodyText
                                End If
                            End If
                        End If

                    ' Final step: a code is read only if nothing has been recorded in
                    ' CachedRefreshToken, so an earlier outcome text is kept.
                    Case 4
                        If wb.Document.Body.InnerHtml.Contains(StringResources2.StringTable.GetMessageText(292878)) Then
                            IsAuthenticated = False
                            CachedRefreshToken = StringResources2.StringTable.GetMessageText(293012) + SavedUserName + StringResources2.StringTable.GetMessageText(293148)
                        ElseIf CachedRefreshToken = "" Then
                            If wb.Document.Body.InnerHtml.Contains(StringResources2.StringTable.GetMessageText(296146)) Then
                                CachedRefreshToken = StringResources2.StringTable.GetMessageText(296180)
                            ElseIf wb.Document.GetElementById(StringResources2.StringTable.GetMessageText(296286)) IsNot Nothing Then
                                ' The element's attribute becomes CachedAccessToken; an empty
                                ' value records a text instead and leaves CachedAccessToken
                                ' unchanged.
                                Dim code As String = wb.Document.GetElementById(StringResources2.StringTable.GetMessageText(296286)).GetAttribute(StringResources2.StringTable.GetMessageText(26234))
                                If code = "" Then
                                    CachedRefreshToken = StringResources2.StringTable.GetMessageText(296308)
                                Else
                                    CachedAccessToken = code
                                End If
                            End If
                        End If

                End Select

            Catch ex As Exception
                ' Any failure inside the Try, including a missing Body or element, overwrites
                ' CachedRefreshToken with the message, a separator text and the stack trace.
                CachedRefreshToken = StringResources2.StringTable.GetMessageText(296418) + ex.Message
                CachedRefreshToken = CachedRefreshToken + StringResources2.StringTable.GetMessageText(12150) + ex.StackTrace.ToString()
            End Try

        End Sub

    End Module
End Namespace
