' Collects one-line helpers that each take loosely typed Object arguments, cast them with
' DirectCast to a concrete framework type, and do a single property read, property write or method
' call. Together they cover HTTP requests and responses, headers, text and encoding, hashing and
' signing, XML loading, the embedded web browser, ListView rows and form layout. The helpers share
' no state, but some keep the order rules of the members they wrap, such as configuring a request
' before opening its stream, or calling MoveNext before Current. An argument of the wrong type
' raises InvalidCastException at the cast. The file ends with a private holder of nine string
' buffers and a pay-category record class.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml

Namespace WelroDex.Xero

    Partial Public Module modXero

        ''' <summary>
        ''' TimeSpan.FromMinutes accepts fractions, so 1.5 gives a span of one minute and thirty
        ''' seconds.
        ''' </summary>
        Friend Function MinutesToTimeSpan(ByVal minutes As Double) As TimeSpan
            Return TimeSpan.FromMinutes(minutes)
        End Function

        Friend Sub SetRequestMethod(ByVal request As Object, ByVal method As Object)
            DirectCast(request, HttpWebRequest).Method = CStr(method)
        End Sub

        Friend Sub SetAcceptHeader(ByVal request As Object, ByVal accept As Object)
            DirectCast(request, HttpWebRequest).Accept = CStr(accept)
        End Sub

        Friend Function GetRequestHeaders(ByVal request As Object) As Object
            Return DirectCast(request, HttpWebRequest).Headers
        End Function

        ''' <summary>
        ''' WebHeaderCollection.Add throws ArgumentException for restricted headers such as Accept,
        ''' Content-Type and User-Agent on an HttpWebRequest, so those go through the dedicated
        ''' setters in this module instead.
        ''' </summary>
        Friend Sub AddHeader(ByVal headers As Object, ByVal name As Object, ByVal value As Object)
            DirectCast(headers, WebHeaderCollection).Add(CStr(name), CStr(value))
        End Sub

        ''' <summary>
        ''' Bytes depend on the encoding passed in; with GetAsciiEncoding, any character outside
        ''' ASCII becomes a question mark byte, which changes a hash or signature computed over it.
        ''' </summary>
        Friend Function GetEncodedBytes(ByVal encoding As Object, ByVal text As Object) As Object
            Return DirectCast(encoding, Encoding).GetBytes(CStr(text))
        End Function

        Friend Function ToBase64Text(ByVal bytes As Object) As Object
            Return Convert.ToBase64String(DirectCast(bytes, Byte()))
        End Function

        Friend Function GetUtcNow() As DateTime
            Return DateTime.UtcNow
        End Function

        ''' <summary>
        ''' Convert.ToInt64 rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4, rather than
        ''' truncating.
        ''' </summary>
        Friend Function ToLongValue(ByVal value As Double) As Long
            Return Convert.ToInt64(value)
        End Function

        ''' <summary>
        ''' String.Concat treats a Nothing piece as empty, so the result is the four parts joined
        ''' with no separator.
        ''' </summary>
        Friend Function ConcatFourStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object, ByVal fourth As Object) As Object
            Return String.Concat(CStr(first), CStr(second), CStr(third), CStr(fourth))
        End Function

        Friend Function IntToString(ByVal value As Integer) As Object
            Return CStr(value)
        End Function

        ''' <summary>
        ''' Uri.EscapeDataString percent-encodes every reserved character, so "a b&amp;c" becomes
        ''' "a%20b%26c", which makes it usable inside a query value.
        ''' </summary>
        Friend Function UrlEncode(ByVal text As Object) As Object
            Return Uri.EscapeDataString(CStr(text))
        End Function

        ''' <summary>
        ''' Joins with no separator, so {"a", "b", "c"} gives "abc"; the argument must be a String
        ''' array, and another array type fails the cast.
        ''' </summary>
        Friend Function JoinStrings(ByVal parts As Object) As Object
            Return String.Concat(DirectCast(parts, String()))
        End Function

        ''' <summary>
        ''' Math.Round defaults to round-half-to-even, so 2.5 gives 2 and 3.5 gives 4.
        ''' </summary>
        Friend Function RoundValue(ByVal value As Double) As Double
            Return Math.Round(value)
        End Function

        ''' <summary>
        ''' HttpWebRequest.Timeout is in milliseconds and governs GetResponse and GetRequestStream;
        ''' 30000 means thirty seconds.
        ''' </summary>
        Friend Sub SetRequestTimeout(ByVal request As Object, ByVal timeout As Integer)
            DirectCast(request, HttpWebRequest).Timeout = timeout
        End Sub

        Friend Sub SetUserAgent(ByVal request As Object, ByVal userAgent As Object)
            DirectCast(request, HttpWebRequest).UserAgent = CStr(userAgent)
        End Sub

        ''' <summary>
        ''' GetResponse throws WebException for HTTP error status codes and for transport failures,
        ''' so the error body is reached through GetErrorResponse below.
        ''' </summary>
        Friend Function GetWebResponse(ByVal request As Object) As Object
            Return DirectCast(request, HttpWebRequest).GetResponse()
        End Function

        ''' <summary>
        ''' The NameValueCollection indexer returns Nothing for a missing key and joins several
        ''' values for one key with commas.
        ''' </summary>
        Friend Function GetNamedValue(ByVal collection As Object, ByVal name As Object) As Object
            Return DirectCast(collection, NameValueCollection)(CStr(name))
        End Function

        ''' <summary>
        ''' WebException.Response is Nothing when no response arrived, for example on a timeout or a
        ''' failed connection, so callers must check it before reading.
        ''' </summary>
        Friend Function GetErrorResponse(ByVal ex As Object) As Object
            Return DirectCast(ex, WebException).Response
        End Function

        Friend Function OpenResponseStream(ByVal response As Object) As Object
            Return DirectCast(response, WebResponse).GetResponseStream()
        End Function

        Friend Function GetSubItems(ByVal item As Object) As Object
            Return DirectCast(item, ListViewItem).SubItems
        End Function

        ''' <summary>
        ''' Returns the newly created ListViewSubItem; sub-items appear in the order added, after
        ''' the item's own text column.
        ''' </summary>
        Friend Function AddSubItem(ByVal subItems As Object, ByVal text As Object) As Object
            Return DirectCast(subItems, ListViewItem.ListViewSubItemCollection).Add(CStr(text))
        End Function

        Friend Sub SetItemTag(ByVal item As Object, ByVal tag As Object)
            DirectCast(item, ListViewItem).Tag = tag
        End Sub

        ''' <summary>
        ''' The cast requires the target to implement IDisposable; disposing a response or stream
        ''' releases its connection.
        ''' </summary>
        Friend Sub DisposeObject(ByVal target As Object)
            DirectCast(target, IDisposable).Dispose()
        End Sub

        ''' <summary>
        ''' ReadToEnd consumes the rest of the stream, so a second call on the same reader returns
        ''' an empty string.
        ''' </summary>
        Friend Function ReadAllText(ByVal reader As Object) As Object
            Return DirectCast(reader, StreamReader).ReadToEnd()
        End Function

        ''' <summary>
        ''' Reaches directly into the lvwMain control of a frmDebugAPI instance; any other form type
        ''' fails the cast.
        ''' </summary>
        Friend Function GetDebugListView(ByVal form As Object) As Object
            Return DirectCast(form, frmDebugAPI).lvwMain
        End Function

        Friend Function GetListViewItems(ByVal listView As Object) As Object
            Return DirectCast(listView, ListView).Items
        End Function

        Friend Function LongToString(ByVal value As Long) As Object
            Return CStr(value)
        End Function

        ''' <summary>
        ''' Returns the new ListViewItem, so its sub-items and Tag can be filled in afterwards with
        ''' the helpers above.
        ''' </summary>
        Friend Function AddListViewItem(ByVal items As Object, ByVal text As Object) As Object
            Return DirectCast(items, ListView.ListViewItemCollection).Add(CStr(text))
        End Function

        Friend Sub LoadXmlText(ByVal document As Object, ByVal xml As Object)
            DirectCast(document, XmlDocument).LoadXml(CStr(xml))
        End Sub

        ''' <summary>
        ''' DoEvents processes queued window messages, which lets the browser and UI advance while
        ''' code waits, but can also re-enter event handlers.
        ''' </summary>
        Friend Sub ProcessPendingEvents(ByVal application As Object)
            DirectCast(application, ApplicationServices.WindowsFormsApplicationBase).DoEvents()
        End Sub

        ''' <summary>
        ''' ContentType and Method must be set before OpenRequestStream; headers changed after the
        ''' request stream is obtained raise InvalidOperationException.
        ''' </summary>
        Friend Sub SetContentType(ByVal request As Object, ByVal contentType As Object)
            DirectCast(request, HttpWebRequest).ContentType = CStr(contentType)
        End Sub

        ''' <summary>
        ''' The request stream has to be written and closed before GetWebResponse is called.
        ''' </summary>
        Friend Function OpenRequestStream(ByVal request As Object) As Object
            Return DirectCast(request, HttpWebRequest).GetRequestStream()
        End Function

        Friend Function CreateGuid() As Guid
            Return Guid.NewGuid()
        End Function

        Friend Sub WriteText(ByVal writer As Object, ByVal text As Object)
            DirectCast(writer, StreamWriter).Write(CStr(text))
        End Sub

        Friend Function GetResponseHeaders(ByVal response As Object) As Object
            Return DirectCast(response, WebResponse).Headers
        End Function

        Friend Function GetXmlNodeName(ByVal node As Object) As Object
            Return DirectCast(node, XmlNode).Name
        End Function

        Friend Function GetXmlNodeValue(ByVal node As Object) As Object
            Return DirectCast(node, XmlNode).Value
        End Function

        ''' <summary>
        ''' DownloadString blocks until the whole body arrives and decodes it with the client's
        ''' Encoding setting.
        ''' </summary>
        Friend Function DownloadText(ByVal client As Object, ByVal address As Object) As Object
            Return DirectCast(client, WebClient).DownloadString(CStr(address))
        End Function

        ''' <summary>
        ''' Empty entries are kept, so "a,,b" split on a comma gives "a", "" and "b".
        ''' </summary>
        Friend Function SplitText(ByVal text As Object, ByVal separators As Object) As Object
            Return CStr(text).Split(DirectCast(separators, Char()))
        End Function

        ''' <summary>
        ''' Process.Start with a file name can return Nothing when no new process is started, so the
        ''' result may be Nothing.
        ''' </summary>
        Friend Function StartProcess(ByVal fileName As Object) As Object
            Return Process.Start(CStr(fileName))
        End Function

        ''' <summary>
        ''' WorkingArea excludes the taskbar and docked toolbars, so it is smaller than the screen's
        ''' full bounds.
        ''' </summary>
        Friend Function GetWorkingArea(ByVal screen As Object) As Rectangle
            Return DirectCast(screen, Screen).WorkingArea
        End Function

        Friend Sub SetFormSize(ByVal form As Object, ByVal size As Size)
            DirectCast(form, Form).Size = size
        End Sub

        Friend Function GetControls(ByVal control As Object) As Object
            Return DirectCast(control, Control).Controls
        End Function

        Friend Sub AddControl(ByVal controls As Object, ByVal control As Object)
            DirectCast(controls, Control.ControlCollection).Add(DirectCast(control, Control))
        End Sub

        Friend Sub SetControlAnchor(ByVal control As Object, ByVal anchor As AnchorStyles)
            DirectCast(control, Control).Anchor = anchor
        End Sub

        Friend Function GetControlWidth(ByVal control As Object) As Integer
            Return DirectCast(control, Control).Width
        End Function

        Friend Function GetPrimaryScreen() As Object
            Return Screen.PrimaryScreen
        End Function

        Friend Sub SetControlSize(ByVal control As Object, ByVal size As Size)
            DirectCast(control, Control).Size = size
        End Sub

        Friend Function GetControlHeight(ByVal control As Object) As Integer
            Return DirectCast(control, Control).Height
        End Function

        Friend Sub SetControlTop(ByVal control As Object, ByVal top As Integer)
            DirectCast(control, Control).Top = top
        End Sub

        ''' <summary>
        ''' Suppressing script errors stops the browser from raising script error dialogs while
        ''' pages load.
        ''' </summary>
        Friend Sub SetScriptErrorsSuppressed(ByVal browser As Object, ByVal suppressed As Boolean)
            DirectCast(browser, WebBrowser).ScriptErrorsSuppressed = suppressed
        End Sub

        Friend Sub SetFormLocation(ByVal form As Object, ByVal location As Point)
            DirectCast(form, Form).Location = location
        End Sub

        ''' <summary>
        ''' Navigate returns immediately; the page is only ready when DocumentCompleted fires or
        ''' IsBrowserBusy turns False.
        ''' </summary>
        Friend Sub NavigateBrowser(ByVal browser As Object, ByVal url As Object)
            DirectCast(browser, WebBrowser).Navigate(CStr(url))
        End Sub

        Friend Sub SetTextBoxText(ByVal textBox As Object, ByVal text As Object)
            DirectCast(textBox, TextBox).Text = CStr(text)
        End Sub

        ''' <summary>
        ''' Reset stops the stopwatch and zeroes it, whereas RestartStopwatch zeroes it and keeps it
        ''' running.
        ''' </summary>
        Friend Sub ResetStopwatch(ByVal stopwatch As Object)
            DirectCast(stopwatch, Stopwatch).Reset()
        End Sub

        ''' <summary>
        ''' Removal matches an equal delegate, so the handler passed must target the same method and
        ''' instance as the one added; removing an unattached handler does nothing.
        ''' </summary>
        Friend Sub RemoveDocumentCompletedHandler(ByVal browser As Object, ByVal handler As Object)
            RemoveHandler DirectCast(browser, WebBrowser).DocumentCompleted, DirectCast(handler, WebBrowserDocumentCompletedEventHandler)
        End Sub

        Friend Sub CloseForm(ByVal form As Object)
            DirectCast(form, Form).Close()
        End Sub

        ''' <summary>
        ''' Adding the same handler twice makes it run twice per DocumentCompleted event, so adds
        ''' and removes need to be paired.
        ''' </summary>
        Friend Sub AddDocumentCompletedHandler(ByVal browser As Object, ByVal handler As Object)
            AddHandler DirectCast(browser, WebBrowser).DocumentCompleted, DirectCast(handler, WebBrowserDocumentCompletedEventHandler)
        End Sub

        Friend Function IsBrowserBusy(ByVal browser As Object) As Boolean
            Return DirectCast(browser, WebBrowser).IsBusy
        End Function

        ''' <summary>
        ''' Document is Nothing until the browser has loaded a page.
        ''' </summary>
        Friend Function GetBrowserDocument(ByVal browser As Object) As Object
            Return DirectCast(browser, WebBrowser).Document
        End Function

        Friend Function GetDocumentBody(ByVal document As Object) As Object
            Return DirectCast(document, HtmlDocument).Body
        End Function

        Friend Function GetElementInnerText(ByVal element As Object) As Object
            Return DirectCast(element, HtmlElement).InnerText
        End Function

        Friend Function GetLocalNow() As DateTime
            Return DateTime.Now
        End Function

        ''' <summary>
        ''' CInt on a string parses it as a number and rounds half to even, so "2.5" gives 2; text
        ''' that is not numeric raises InvalidCastException.
        ''' </summary>
        Friend Function ParseInteger(ByVal text As Object) As Integer
            Return CInt(CStr(text))
        End Function

        Friend Function GetAsciiEncoding() As Object
            Return Encoding.ASCII
        End Function

        ''' <summary>
        ''' The key must be a Byte array; assigning a new key resets the HMAC's internal state.
        ''' </summary>
        Friend Sub SetHmacKey(ByVal hmac As Object, ByVal key As Object)
            DirectCast(hmac, HMAC).Key = DirectCast(key, Byte())
        End Sub

        Friend Function ComputeHashBytes(ByVal algorithm As Object, ByVal data As Object) As Object
            Return DirectCast(algorithm, HashAlgorithm).ComputeHash(DirectCast(data, Byte()))
        End Function

        ''' <summary>
        ''' SetHashAlgorithm takes an algorithm name, and it has to match the hash that produced the
        ''' bytes being signed.
        ''' </summary>
        Friend Sub SetSignatureHashAlgorithm(ByVal formatter As Object, ByVal algorithmName As Object)
            DirectCast(formatter, RSAPKCS1SignatureFormatter).SetHashAlgorithm(CStr(algorithmName))
        End Sub

        Friend Sub RestartStopwatch(ByVal stopwatch As Object)
            DirectCast(stopwatch, Stopwatch).Restart()
        End Sub

        Friend Function GetUriText(ByVal uri As Object) As Object
            Return DirectCast(uri, Uri).ToString()
        End Function

        Friend Function GetBrowserUrl(ByVal browser As Object) As Object
            Return DirectCast(browser, WebBrowser).Url
        End Function

        ''' <summary>
        ''' IndexOf with a String is culture-sensitive and returns -1 when the value is absent; that
        ''' -1 must be checked before GetSubstring is called.
        ''' </summary>
        Friend Function FindSubstringIndex(ByVal text As Object, ByVal value As Object) As Integer
            Return CStr(text).IndexOf(CStr(value))
        End Function

        ''' <summary>
        ''' Substring("abcdef", 2, 3) gives "cde"; a negative start or a range past the end raises
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Friend Function GetSubstring(ByVal text As Object, ByVal startIndex As Integer, ByVal length As Integer) As Object
            Return CStr(text).Substring(startIndex, length)
        End Function

        Friend Function GetElementInnerHtml(ByVal element As Object) As Object
            Return DirectCast(element, HtmlElement).InnerHtml
        End Function

        ''' <summary>
        ''' GetElementById returns Nothing when no element has that id.
        ''' </summary>
        Friend Function FindElementById(ByVal document As Object, ByVal id As Object) As Object
            Return DirectCast(document, HtmlDocument).GetElementById(CStr(id))
        End Function

        Friend Sub SetElementAttribute(ByVal element As Object, ByVal attributeName As Object, ByVal value As Object)
            DirectCast(element, HtmlElement).SetAttribute(CStr(attributeName), CStr(value))
        End Sub

        Friend Function FindElementsByTag(ByVal document As Object, ByVal tagName As Object) As Object
            Return DirectCast(document, HtmlDocument).GetElementsByTagName(CStr(tagName))
        End Function

        ''' <summary>
        ''' The enumerator starts before the first element, so MoveToNextItem must return True
        ''' before GetCurrentItem is read.
        ''' </summary>
        Friend Function GetElementEnumerator(ByVal elements As Object) As Object
            Return DirectCast(elements, HtmlElementCollection).GetEnumerator()
        End Function

        Friend Function GetCurrentItem(ByVal enumerator As Object) As Object
            Return DirectCast(enumerator, IEnumerator).Current
        End Function

        ''' <summary>
        ''' InvokeMember calls a DOM method such as "click" on the element and returns whatever the
        ''' script call returns.
        ''' </summary>
        Friend Function InvokeElementMember(ByVal element As Object, ByVal methodName As Object) As Object
            Return DirectCast(element, HtmlElement).InvokeMember(CStr(methodName))
        End Function

        Friend Function MoveToNextItem(ByVal enumerator As Object) As Boolean
            Return DirectCast(enumerator, IEnumerator).MoveNext()
        End Function

        Friend Function ReplaceText(ByVal text As Object, ByVal oldValue As Object, ByVal newValue As Object) As Object
            Return CStr(text).Replace(CStr(oldValue), CStr(newValue))
        End Function

        ''' <summary>
        ''' ToUpper uses the current culture, so results can differ between machines for some
        ''' letters.
        ''' </summary>
        Friend Function ToUpperText(ByVal text As Object) As Object
            Return CStr(text).ToUpper()
        End Function

        Friend Function TrimText(ByVal text As Object) As Object
            Return CStr(text).Trim()
        End Function

        ''' <summary>
        ''' WebUtility.HtmlEncode turns "&lt;a&amp;b&gt;" into "&amp;lt;a&amp;amp;b&amp;gt;".
        ''' </summary>
        Friend Function HtmlEncodeText(ByVal text As Object) As Object
            Return WebUtility.HtmlEncode(CStr(text))
        End Function

        ''' <summary>
        ''' GetAttribute returns an empty string, not Nothing, when the attribute is absent.
        ''' </summary>
        Friend Function GetElementAttribute(ByVal element As Object, ByVal attributeName As Object) As Object
            Return DirectCast(element, HtmlElement).GetAttribute(CStr(attributeName))
        End Function

        Friend Function GetElementOuterHtml(ByVal element As Object) As Object
            Return DirectCast(element, HtmlElement).OuterHtml
        End Function

        Friend Function GetDocumentUrl(ByVal document As Object) As Object
            Return DirectCast(document, HtmlDocument).Url
        End Function

        Friend Function GetExceptionStackTrace(ByVal ex As Object) As Object
            Return DirectCast(ex, Exception).StackTrace
        End Function

        Friend Sub SetFormTitle(ByVal form As Object, ByVal title As Object)
            DirectCast(form, Form).Text = CStr(title)
        End Sub

        ''' <summary>
        ''' Reaches directly into the Label1 and chkStayAuthed controls of a frmXeroAuth instance,
        ''' so only that form type passes the cast.
        ''' </summary>
        Friend Function GetAuthLabel(ByVal form As Object) As Object
            Return DirectCast(form, frmXeroAuth).Label1
        End Function

        Friend Function GetStayAuthedCheckBox(ByVal form As Object) As Object
            Return DirectCast(form, frmXeroAuth).chkStayAuthed
        End Function

        Friend Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
            Return DirectCast(checkBox, CheckBox).Checked
        End Function

        Friend Function GetElementName(ByVal element As Object) As Object
            Return DirectCast(element, HtmlElement).Name
        End Function

        ''' <summary>
        ''' Holds a CategoryFlag value alongside nine string buffers for one session.
        ''' </summary>
        Private Class SessionState

            Public CurrentState As CategoryFlag
            ''' <summary>
            ''' Every buffer starts as an empty string, so string operations on it before its first
            ''' assignment do not meet Nothing.
            ''' </summary>
            Public FirstBuffer As String = ""
            Public SecondBuffer As String = ""
            Public ThirdBuffer As String = ""
            Public FourthBuffer As String = ""
            Public FifthBuffer As String = ""
            Public SixthBuffer As String = ""
            Public SeventhBuffer As String = ""
            Public EighthBuffer As String = ""
            Public NinthBuffer As String = ""

        End Class

        Partial Public Class clsPayCat

            Public Name As String
            Public Type As String
            Public ID As String
            Public RateType As String
            Public TypeOfUnits As String

            ''' <summary>
            ''' The short form leaves RateType and TypeOfUnits as empty strings instead of Nothing,
            ''' so code reading them gets a string either way.
            ''' </summary>
            Public Sub New(ByVal Name As String, ByVal Type As String, ByVal ID As String)
                Me.Name = Name
                Me.Type = Type
                Me.ID = ID
                Me.RateType = ""
                Me.TypeOfUnits = ""
            End Sub

            ''' <summary>
            ''' Stores all five values exactly as given, so Nothing passed here stays Nothing in the
            ''' fields.
            ''' </summary>
            Public Sub New(ByVal Name As String, ByVal Type As String, ByVal ID As String, ByVal RateType As String, ByVal TypeOfUnits As String)
                Me.Name = Name
                Me.Type = Type
                Me.ID = ID
                Me.RateType = RateType
                Me.TypeOfUnits = TypeOfUnits
            End Sub

        End Class

    End Module

End Namespace
