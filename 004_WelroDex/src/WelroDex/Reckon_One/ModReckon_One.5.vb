Namespace WelroDex.Reckon_One
    Partial Public Module modReckon_One

        Dim Reckon_Token As String

        Private Sub OnBrowserDocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
            Dim wb As WebBrowser = sender
            Try
                Dim sURL As String = wb.Url.ToString
                Dim iStartPos As Integer = sURL.IndexOf(Global.StringTable.StringTable.GetMessageText(187938))
                Dim iEndPos As Integer = sURL.IndexOf(Global.StringTable.StringTable.GetMessageText(187974))
                If iStartPos <> -1 Then
                    ' The offsets 16 and 14 skip from each marker's position to the value that
                    ' follows it. With the start marker at 40 and the end marker at 70, characters
                    ' 56 to 69 are taken. A missing end marker gives a negative length, which
                    ' lands in the Catch.
                    CapturedValue = sURL.Substring(iStartPos + 16, iEndPos - iStartPos - 16)
                    ' Reads from 14 past the end marker up to a third marker. If that marker is
                    ' absent, the length goes negative and the Catch records the error.
                    ResponseBody = sURL.Substring(iEndPos + 14, sURL.IndexOf(Global.StringTable.StringTable.GetMessageText(188006)) - iEndPos - 14)
                    LoadedAt = Now
                ElseIf wb.Document.Body IsNot Nothing Then
                    Dim sHtml As String = wb.Document.Body.InnerText
                    ' The first matching text wins, so the order of these checks decides which
                    ' branch runs for a page that contains several of them.
                    If sHtml.Contains(Global.StringTable.StringTable.GetMessageText(188034)) = True Then
                        Reckon_Token = Global.StringTable.StringTable.GetMessageText(188198)
                    ElseIf sHtml.Contains(Global.StringTable.StringTable.GetMessageText(188092)) = True Then
                        Reckon_Token = Global.StringTable.StringTable.GetMessageText(188198)
                    ElseIf sHtml.Contains(Global.StringTable.StringTable.GetMessageText(188136)) = True Then
                        Reckon_Token = Global.StringTable.StringTable.GetMessageText(188198)
                    ElseIf sHtml.Contains(Global.StringTable.StringTable.GetMessageText(188294)) = True Then
                    ElseIf sHtml.Contains(Global.StringTable.StringTable.GetMessageText(188376)) = True Then
                        For Each ele As HtmlElement In wb.Document.GetElementsByTagName(Global.StringTable.StringTable.GetMessageText(188440))
                            ' Needs an exact match here, whereas the later button search only
                            ' needs the text to contain the value.
                            If ele.InnerText = Global.StringTable.StringTable.GetMessageText(188456) Then
                                ele.Enabled = True
                                ele.InvokeMember(Global.StringTable.StringTable.GetMessageText(188480))
                                Exit For
                            End If
                        Next
                    Else
                        ' An element missing by id throws here, and the Catch records it before
                        ' anything is pressed.
                        wb.Document.GetElementById(Global.StringTable.StringTable.GetMessageText(188494)).InvokeMember(Global.StringTable.StringTable.GetMessageText(188514))
                        wb.Document.GetElementById(Global.StringTable.StringTable.GetMessageText(188494)).SetAttribute(Global.StringTable.StringTable.GetMessageText(26234), FormValue)
                        wb.Document.GetElementById(Global.StringTable.StringTable.GetMessageText(188530)).InvokeMember(Global.StringTable.StringTable.GetMessageText(188514))
                        wb.Document.GetElementById(Global.StringTable.StringTable.GetMessageText(188530)).SetAttribute(Global.StringTable.StringTable.GetMessageText(26234), InputValue)
                        wb.Document.GetElementById(Global.StringTable.StringTable.GetMessageText(188530)).InvokeMember(Global.StringTable.StringTable.GetMessageText(188514))
                        For Each ele As HtmlElement In wb.Document.GetElementsByTagName(Global.StringTable.StringTable.GetMessageText(188440))
                            If ele.InnerText.Contains(Global.StringTable.StringTable.GetMessageText(188550)) = True Then
                                ele.Enabled = True
                                ele.InvokeMember(Global.StringTable.StringTable.GetMessageText(188480))
                                Exit For
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ' Errors share the field used for the token and overwrite any earlier value.
                Reckon_Token = Global.StringTable.StringTable.GetMessageText(188568) & ex.Message
            End Try
        End Sub

    End Module
End Namespace
