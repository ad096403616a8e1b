Imports System.IO
Imports System.Web
Imports System.Xml
Imports StringTable.StringTable

Namespace CloudStorage

    Module StorageClient

        Private _bucket As String = AwsCredentials.CredentialLoader.BucketName + GetMessageText(243522)

        Private Function SendRequestText(ByVal requestType As enumRequestType, ByVal key As String, ByVal headers() As QueryParameter, ByRef responseHeaders As System.Net.WebHeaderCollection, ByRef errorMessage As String, ByVal ParamArray QueryParameters() As QueryParameter) As String

            Return ReadResponseText(CreateSignedRequest(requestType, key, New Byte() {}, headers, QueryParameters), responseHeaders, errorMessage)

        End Function

        Private Function SendRequestBytes(ByVal requestType As enumRequestType, ByVal key As String, ByVal headers() As QueryParameter, ByRef responseHeaders As System.Net.WebHeaderCollection, ByRef errorMessage As String, ByVal ParamArray QueryParameters() As QueryParameter) As Byte()

            Return ReadResponseBytes(CreateSignedRequest(requestType, key, New Byte() {}, headers, QueryParameters), responseHeaders, errorMessage)

        End Function

        Private Function CreateSignedRequest(ByVal requestType As enumRequestType, ByVal key As String, ByVal payload() As Byte, ByVal headers() As QueryParameter, ByVal ParamArray URIParameters() As QueryParameter) As System.Net.HttpWebRequest

            Dim url As String = BuildObjectUrl(key, URIParameters.ToList)

            ' One timestamp feeds both the amz date header and the signature, so the signed time
            ' always matches the sent time. Taking a second Now for either would break the
            ' signature when the second changes between calls.
            Dim localTime As Date = Now
            Dim utcTime As Date = localTime.ToUniversalTime

            Dim amzDate As String = Format(utcTime, GetMessageText(132170)) + GetMessageText(174018) + Format(utcTime, GetMessageText(22994)) + GetMessageText(23642)

            Dim authorization As String = BuildAuthorizationHeader(requestType, key, URIParameters.ToList, headers.ToList, payload, utcTime)

            Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)

            request.Method = requestType.ToString

            request.Headers.Add(GetMessageText(209684), amzDate)
            request.Headers.Add(GetMessageText(209640), ToHex(Sha256Bytes(payload)))

            Dim range() As String

            For i As Integer = 0 To headers.Count - 1

                If headers(i).Name.ToUpper <> GetMessageText(209708) Then

                    request.Headers.Add(headers(i).Name, headers(i).Value)

                Else

                    ' This header is not added to Headers but applied through AddRange, because
                    ' HttpWebRequest does not accept a range header set by name. The value must be
                    ' six characters followed by "start-end". Without "-" the index into range
                    ' fails, and non-numeric parts make CLng throw.
                    range = headers(i).Value.Substring(6).Split("-"c)

                    request.AddRange(CLng(range(0)), CLng(range(1)))

                End If

            Next

            ' Added after the loop because it signs everything above it. Changing any signed
            ' header after this point invalidates the request.
            request.Headers.Add(GetMessageText(16056), authorization)

            Return request

        End Function

        Private Function ReadResponseText(ByVal request As System.Net.HttpWebRequest, ByRef responseHeaders As System.Net.WebHeaderCollection, ByRef errorMessage As String) As String

            Try

                Using response As System.Net.WebResponse = request.GetResponse

                    responseHeaders = response.Headers

                    Using reader As New StreamReader(response.GetResponseStream)
                        Return reader.ReadToEnd
                    End Using

                End Using

            Catch ex As System.Net.WebException

                ' When the server sent an error body, that body is returned and also put into
                ' errorMessage. Callers must therefore test errorMessage, not the return value.
                ' responseHeaders is left unchanged on failure.
                Using errorResponse As System.Net.HttpWebResponse = CType(ex.Response, System.Net.HttpWebResponse)

                    If errorResponse IsNot Nothing Then

                        Using reader As New StreamReader(errorResponse.GetResponseStream)

                            errorMessage = reader.ReadToEnd
                            Return errorMessage

                        End Using

                    End If

                End Using

                errorMessage = ex.Message

                Return errorMessage

            End Try

        End Function

        Private Function ReadResponseBytes(ByVal request As System.Net.HttpWebRequest, ByRef responseHeaders As System.Net.WebHeaderCollection, ByRef errorMessage As String) As Byte()

            Try

                Using response As System.Net.WebResponse = request.GetResponse

                    responseHeaders = response.Headers

                    Using responseStream As System.IO.Stream = response.GetResponseStream

                        Dim buffer() As Byte = New Byte(1048575) {}

                        Dim total As Long = 0
                        Dim bytesRead As Integer = 0

readMore:

                        bytesRead = responseStream.Read(buffer, CInt(total), CInt(1048576 - total))

                        total = total + bytesRead
                        If bytesRead > 0 Then GoTo readMore

                        ' Read returns 0 once the buffer is full because the count asked for drops
                        ' to 0, so one call yields at most 1,048,576 bytes and callers must
                        ' request ranges no larger than that. A zero-byte body becomes ReDim
                        ' buffer(-1), which is an empty array.
                        If total < 1048576 Then ReDim Preserve buffer(CInt(total - 1))

                        Return buffer

                    End Using
                End Using

            Catch ex As System.Net.WebException

                Using errorResponse As System.Net.HttpWebResponse = CType(ex.Response, System.Net.HttpWebResponse)

                    If errorResponse IsNot Nothing Then

                        Using reader As New StreamReader(errorResponse.GetResponseStream)

                            errorMessage = reader.ReadToEnd

                            Return New Byte() {}

                        End Using

                    End If

                End Using

                errorMessage = ex.Message

                Return New Byte() {}

            End Try

        End Function

        Private Function BuildObjectUrl(ByVal key As String, ByVal parameters As List(Of QueryParameter)) As String

            Dim query As String = ""

            If parameters.Count > 0 Then
                query = GetMessageText(23088) + System.Uri.EscapeDataString(parameters(0).Name) + GetMessageText(33450) + System.Uri.EscapeDataString(parameters(0).Value)
                For i As Integer = 1 To parameters.Count - 1
                    query = query + GetMessageText(30276) + System.Uri.EscapeDataString(parameters(i).Name) + GetMessageText(33450) + System.Uri.EscapeDataString(parameters(i).Value)
                Next
            End If

            Return GetMessageText(15580) + _bucket + GetMessageText(243532) + EncodePath(key.Replace(GetMessageText(17466), GetMessageText(17368))) + query

        End Function

        Private Function IsLastRange(ByVal responseHeaders As System.Net.WebHeaderCollection, ByVal rangeEnd As Long) As Boolean

            If responseHeaders Is Nothing Then Return False

            Dim contentRange As String = responseHeaders("Content-Range")
            If contentRange Is Nothing Then Return False

            Dim total As Long
            If Not Long.TryParse(contentRange.Substring(contentRange.LastIndexOf("/"c) + 1), total) Then Return False

            Return rangeEnd + 1 >= total

        End Function

        Private Function BuildAuthorizationHeader(ByVal requestType As enumRequestType, ByVal key As String, ByVal queryParameters As List(Of QueryParameter), ByVal headers As List(Of QueryParameter), ByVal payload As Byte(), ByVal requestTime As Date) As String

            Dim dateText As String = Format(requestTime, GetMessageText(132170))
            Dim timeText As String = dateText + GetMessageText(174018) + Format(requestTime, GetMessageText(22994)) + GetMessageText(23642)

            Dim canonicalUri As String = EncodePath(key.Replace(GetMessageText(17466), GetMessageText(17368)))
            Dim canonicalQuery As String = BuildCanonicalQuery(queryParameters)
            Dim canonicalHeaders As String = BuildCanonicalHeaders(headers, payload, timeText)
            Dim signedHeaders As String = BuildSignedHeaders(headers)
            Dim payloadHash As String = ToHex(Sha256Bytes(payload))

            Dim canonicalRequest As String = requestType.ToString + GetMessageText(12150) + canonicalUri + GetMessageText(12150) + canonicalQuery + GetMessageText(12150) + canonicalHeaders + GetMessageText(12150) + signedHeaders + GetMessageText(12150) + payloadHash

            Dim scope As String = dateText + GetMessageText(209128)

            Dim stringToSign As String = GetMessageText(209194) + timeText + GetMessageText(12150) + scope + GetMessageText(12150) + ToHex(Sha256Text(canonicalRequest))

            Dim signingKey() As Byte = GetSigningKey(dateText)
            Dim signature As String = ToHex(HmacSha256(stringToSign, signingKey))

            Return GetMessageText(209232) + AwsCredentials.CredentialLoader.AccessKeyId + GetMessageText(17368) + dateText + GetMessageText(209292) + signedHeaders + GetMessageText(209388) + signature

        End Function

        Private Function EncodePath(ByVal path As String) As String

            ' Each segment is escaped separately, and GetMessageText(17368) is placed before every
            ' part. An empty key therefore yields that separator alone.
            Dim parts() As String = path.Split("/"c)

            Dim encoded As String = ""

            For i As Integer = 0 To parts.Count - 1
                encoded = encoded + GetMessageText(17368) + System.Uri.EscapeDataString(parts(i))
            Next

            Return encoded

        End Function

        Private Function BuildCanonicalQuery(ByVal parameters As List(Of QueryParameter)) As String

            Dim pairs As New List(Of String)

            For i As Integer = 0 To parameters.Count - 1
                pairs.Add(System.Uri.EscapeDataString(parameters(i).Name) + GetMessageText(33450) + System.Uri.EscapeDataString(parameters(i).Value))
            Next

            ' The pairs are sorted after escaping, because the signature compares the encoded
            ' text.
            pairs.Sort()

            Dim query As String = ""

            For i As Integer = 0 To pairs.Count - 1
                query = query + If(query = "", "", GetMessageText(30276)) + pairs(i)
            Next

            Return query

        End Function

        Private Function BuildCanonicalHeaders(ByVal headers As List(Of QueryParameter), ByVal payload() As Byte, ByVal amzDate As String) As String

            Dim lines As New List(Of String)

            For i As Integer = 0 To headers.Count - 1
                lines.Add(headers(i).Name.ToLower + GetMessageText(24932) + headers(i).Value.Trim)
            Next

            ' The host line uses the same _bucket text as the URL from BuildObjectUrl. If the two
            ' differ, the request no longer matches its signature.
            lines.Add(GetMessageText(209542) + _bucket + GetMessageText(243532))
            lines.Add(GetMessageText(209556) + ToHex(Sha256Bytes(payload)))
            lines.Add(GetMessageText(209602) + amzDate)

            ' The lines are sorted so their order matches the name order from BuildSignedHeaders.
            ' Every caller header is added both here and there, so the two lists stay paired.
            lines.Sort()

            Dim result As String = ""

            For i As Integer = 0 To lines.Count - 1
                result = result + lines(i) + GetMessageText(12150)
            Next

            Return result

        End Function

        Private Function BuildSignedHeaders(ByVal headers As List(Of QueryParameter)) As String

            Dim names As New List(Of String)

            For i As Integer = 0 To headers.Count - 1
                names.Add(headers(i).Name.ToLower)
            Next

            names.Add(GetMessageText(209628))
            names.Add(GetMessageText(209640))
            names.Add(GetMessageText(209684))

            names.Sort()

            Dim result As String = ""

            For i As Integer = 0 To names.Count - 1
                result = result + If(result = "", "", GetMessageText(33868)) + names(i)
            Next

            Return result

        End Function

        Private Function ToHex(ByVal bytes() As Byte) As String

            Dim builder As New System.Text.StringBuilder

            For i As Integer = 0 To bytes.Length - 1
                ' Hex omits leading zeros, so byte 10 gives one character and is padded. This
                ' keeps two characters per byte, so a 32-byte hash always becomes 64 characters.
                Dim part As String = Hex(bytes(i))
                If part.Length = 1 Then part = GetMessageText(5324) + part
                builder.Append(part)
            Next

            Return builder.ToString.ToLower

        End Function

        Private Function Sha256Text(ByVal text As String) As Byte()

            Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create

                Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(text)

                Return sha.ComputeHash(bytes)

            End Using

        End Function

        Private Function Sha256Bytes(ByVal bytes() As Byte) As Byte()

            Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create

                Return sha.ComputeHash(bytes)

            End Using

        End Function

        ''' <summary>
        ''' The key is a chain of HMACs, each keyed by the one before, so the order of steps cannot
        ''' change. It depends only on dateText and the secret, so it is the same for every request
        ''' on one UTC day.
        ''' </summary>
        Private Function GetSigningKey(ByVal dateText As String) As Byte()

            Dim secretKey() As Byte = System.Text.Encoding.UTF8.GetBytes(GetMessageText(209414) + AwsCredentials.CredentialLoader.AccessKey)
            Dim dateKey() As Byte = HmacSha256(dateText, secretKey)
            Dim regionKey() As Byte = HmacSha256(GetMessageText(209426), dateKey)
            Dim serviceKey() As Byte = HmacSha256(GetMessageText(209458), regionKey)

            Return HmacSha256(GetMessageText(209466), serviceKey)

        End Function

        Private Function HmacSha256(ByVal text As String, ByVal key() As Byte) As Byte()

            Using hmac As New System.Security.Cryptography.HMACSHA256(key)

                Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(text)

                Return hmac.ComputeHash(bytes)

            End Using

        End Function

        Public Function TryListKeys(ByVal prefix As String, ByRef keys As List(Of String), ByRef errorMessage As String, Optional ByRef sizes As List(Of Long) = Nothing) As Boolean

            Dim continuationToken As String
            Dim parameters() As QueryParameter
            Dim isTruncated As Boolean
            Dim elementName As String
            Dim index As Integer

            prefix = prefix.Replace(GetMessageText(17466), GetMessageText(17368))

            continuationToken = ""
            keys = New List(Of String)
            ' sizes is always replaced, so a value passed in by the caller is discarded.
            sizes = New List(Of Long)

            Do

                parameters = New QueryParameter(0) {}
                parameters(0) = New QueryParameter(GetMessageText(243564), GetMessageText(80294))

                If continuationToken <> "" Then
                    ReDim Preserve parameters(1)
                    parameters(1) = New QueryParameter(GetMessageText(243586), continuationToken)
                End If

                If prefix <> "" Then
                    ' Grows the array by one, so the prefix always lands last, whether or not a
                    ' token was added.
                    ReDim Preserve parameters(parameters.Length)
                    parameters(parameters.Length - 1) = New QueryParameter(GetMessageText(243626), prefix)
                End If

                Dim response As String = SendRequestText(enumRequestType.GET, "", New QueryParameter() {}, Nothing, errorMessage, parameters)

                If errorMessage <> "" Then Return False

                continuationToken = ""
                isTruncated = False

                Using reader As XmlReader = XmlReader.Create(New StringReader(response))

                    While reader.Read

                        If reader.NodeType = XmlNodeType.Element Then

                            elementName = reader.Name

                            If elementName = GetMessageText(243642) Then

                                isTruncated = CBool(reader.ReadInnerXml)

                            ElseIf elementName = GetMessageText(243668) Then

                                continuationToken = reader.ReadInnerXml

                            ElseIf elementName = GetMessageText(243714) Then

                                ' Keys and sizes are appended in document order, so index i in
                                ' both lists describes the same object.
                                keys.Add(HttpUtility.HtmlDecode(reader.ReadInnerXml))

                            ElseIf elementName = GetMessageText(28168) Then

                                sizes.Add(CLng(HttpUtility.HtmlDecode(reader.ReadInnerXml)))

                            End If

                        End If

                    End While

                End Using

                ' A continuation token is kept only while the listing is truncated, which ends the
                ' loop on the last page.
                If Not isTruncated Then continuationToken = ""

            Loop While continuationToken <> ""

            ' Drops the entry equal to the prefix itself. It is removed from both lists so they
            ' stay aligned.
            If prefix.EndsWith(GetMessageText(17368)) Then

                index = keys.IndexOf(prefix)

                If index <> -1 Then
                    keys.RemoveAt(index)
                    sizes.RemoveAt(index)
                End If

            End If

            ' errorMessage is only written on failure, so a non-empty value passed in by the
            ' caller also makes this return False.
            Return errorMessage = ""

        End Function

        Public Function TryGetLastModified(ByVal key As String, ByRef lastModified As Date, ByRef errorMessage As String) As Boolean

            Dim responseHeaders As System.Net.WebHeaderCollection = Nothing

            SendRequestText(enumRequestType.HEAD, key, New QueryParameter() {}, responseHeaders, errorMessage)

            ' A HEAD response has no body, so only the error text and the headers show the
            ' outcome.
            If errorMessage <> "" OrElse responseHeaders Is Nothing Then Return False

            lastModified = CDate(responseHeaders(GetMessageText(243724)))

            Return errorMessage = ""

        End Function

        Public Function TryDownloadFile(ByVal key As String, ByVal fileName As String, ByRef errorMessage As String,
                            Optional ByRef bytesReceived As Long = 0
                          ) As Boolean

            Dim path As String = GetFileNameFromPath(fileName)

            If Not My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.GetParentPath(path)) Then
                My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.GetParentPath(path))
            End If

            ' FileMode.Create truncates any existing file. If a chunk fails, the bytes already
            ' written stay on disk.
            Using fileStream As New FileStream(path, FileMode.Create, FileAccess.Write, FileShare.Read)

                Dim rangeStart As Long = 0
                Dim rangeEnd As Long = 1048575
                Dim chunk() As Byte

                Do

                    Dim responseHeaders As System.Net.WebHeaderCollection = Nothing

                    ' Objects are read in 1 MB ranges. For a 2.5 MB object the ranges are
                    ' 0-1048575, 1048576-2097151 and 2097152-3145727; the last returns 524288
                    ' bytes, which ends the loop.
                    chunk = SendRequestBytes(enumRequestType.GET, key, New QueryParameter() {New QueryParameter(GetMessageText(243754), GetMessageText(243768) + CStr(rangeStart) + GetMessageText(25248) + CStr(rangeEnd))}, responseHeaders, errorMessage)

                    If errorMessage <> "" Then Return False

                    If chunk.Length = 0 Then Exit Do

                    fileStream.Write(chunk, 0, chunk.Length)

                    ' bytesReceived adds to the caller's value rather than starting at zero.
                    bytesReceived = bytesReceived + chunk.Length

                    ' DoEvents lets the form repaint between chunks, but other UI events can run
                    ' while the download is in progress.
                    Application.DoEvents()

                    If chunk.Length < 1048576 OrElse IsLastRange(responseHeaders, rangeEnd) Then Exit Do

                    rangeStart = rangeEnd + 1

                    rangeEnd = rangeStart + 1048576 - 1

                Loop

                fileStream.Close()

            End Using

            GC.Collect()

            Return True

        End Function

        Public Function TryReadBlobContent(ByVal key As String, ByRef content() As Byte, ByRef errorMessage As String,
                            Optional ByRef bytesReceived As Long = 0
                          ) As Boolean

            ' For an empty object the first chunk is empty, so this returns True with content
            ' still Nothing.
            content = Nothing

            Dim rangeStart As Long = 0
            Dim rangeEnd As Long = 1048575
            Dim chunk() As Byte

readChunk:

            Dim responseHeaders As System.Net.WebHeaderCollection = Nothing

            chunk = SendRequestBytes(enumRequestType.GET, key, New QueryParameter() {New QueryParameter(GetMessageText(243754), GetMessageText(243768) + CStr(rangeStart) + GetMessageText(25248) + CStr(rangeEnd))}, responseHeaders, errorMessage)

            If errorMessage <> "" Then Return False

            If chunk.Length <> 0 Then

                If content Is Nothing Then

                    ReDim content(0 To chunk.Length - 1)

                Else

                    ReDim Preserve content(0 To content.Length - 1 + chunk.Length)

                End If

                ' The chunk is copied into the tail that was just added, at offset old length.
                Array.Copy(chunk, 0, content, content.Length - chunk.Length, chunk.Length)

                bytesReceived = bytesReceived + chunk.Length

                Application.DoEvents()

                If chunk.Length >= 1048576 AndAlso Not IsLastRange(responseHeaders, rangeEnd) Then

                    rangeStart = rangeEnd + 1

                    rangeEnd = rangeStart + 1048576 - 1

                    GoTo readChunk

                End If

            End If

            GC.Collect()

            Return True

        End Function

        Public Function GetFileNameFromPath(ByVal path As String) As String

            ' With no separator, position is -1 and the whole path is treated as the file name.
            Dim position As Integer = path.LastIndexOf(GetMessageText(17466))

            Dim original As String = path.Substring(position + 1, path.Length - 1 - position)
            Dim cleaned As String = path.Substring(position + 1, path.Length - 1 - position)
            Dim invalid() As Char = IO.Path.GetInvalidFileNameChars

            ' Removes every character not allowed in a file name from the last segment only.
            For i As Integer = 0 To invalid.Length - 1
                cleaned = cleaned.Replace(CStr(invalid(i)), "")
            Next

            Return path.Replace(original, cleaned)

        End Function

        Private Class QueryParameter
            Public Name As String, Value As String
            Sub New(ByVal parameterName As String, ByVal parameterValue As String)
                Name = parameterName
                Value = parameterValue
            End Sub
        End Class

        ''' <summary>
        ''' The member names are sent as the HTTP method through ToString and are part of the signed
        ''' request, so renaming them changes the verb sent.
        ''' </summary>
        Private Enum enumRequestType
            HEAD = 0
            [GET] = 1
        End Enum

    End Module

End Namespace
