' Sends push notifications through the Firebase Cloud Messaging HTTP v1 API, authenticated with a
' Google service account. SendPushNotifications builds one message per device token, then calls
' GetGoogleAccessToken once. That call signs a JWT with the account's PKCS#8 private key, using
' the DER reader, CreateGoogleJWTToken and SignRS256Message, and exchanges it for an OAuth access
' token. Each message is then posted with that bearer token through SendServerWebRequestHTTPS,
' which also returns error response bodies so that unregistered tokens can be recognised. outError
' and failedDeviceList are passed ByRef through the helpers to collect results, and both URL
' fields and _serviceAccount must be set before a send.
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

Namespace WelroDex.PushNotifications

    Public Class clsPushNotificationsFirebaseV1
        Implements IPushNotificationService

#Region "Variables and Objects"

        ''' <summary>
        ''' Token endpoint that GetGoogleAccessToken posts the signed JWT assertion to.
        ''' </summary>
        Private _googleKeyUrl As String
        ''' <summary>
        ''' Supplies client_email, token_uri and private_key to CreateGoogleJWTToken; its other
        ''' fields are not read here.
        ''' </summary>
        Private _serviceAccount As ServiceAccountJSON

        ''' <summary>
        ''' Endpoint that each serialised PushNotification is posted to, with the bearer token
        ''' attached.
        ''' </summary>
        Private _firebaseApiUrl As String

#End Region

#Region "Properties"

        ''' <summary>
        ''' Its field names match the keys of a Google service account key JSON, so the file can be
        ''' deserialised straight into it.
        ''' </summary>
        Public Class ServiceAccountJSON
            Public type As String
            Public project_id As String
            Public private_key_id As String
            Public private_key As String
            Public client_email As String
            Public client_id As String
            Public auth_uri As String
            Public token_uri As String
            Public auth_provider_x509_cert_url As String
            Public client_x509_cert_url As String
            Public universe_domain As String
        End Class

        ''' <summary>
        ''' Serialising this class and the ones below gives the send body shape message.token,
        ''' message.notification.title/body and message.android.notification; the field names are
        ''' lower case because they become the JSON keys.
        ''' </summary>
        Public Class PushNotification
            Public message As New Message
        End Class

        Public Class Message
            Public token As String
            Public notification As New Notification
            Public android As New PushNotificationAndroid
        End Class

        Public Class Notification
            Public title As String
            Public body As String
        End Class

        Public Class PushNotificationAndroid
            Public notification As New AndroidNotification
        End Class

        Public Class AndroidNotification
            Public click_action As String
            Public icon As String
        End Class

#End Region

        ''' <summary>
        ''' outError must be Nothing or empty on entry, because any text already in it counts as a
        ''' failed token request. A True result can still come with tokens in failedDeviceList and
        ''' with per-token send failures in outError, so callers must check all three.
        ''' </summary>
        Public Function SendPushNotifications(ByRef outError As String, ByRef failedDeviceList As List(Of String), pushNotificationData As PushNotificationData) As Boolean Implements IPushNotificationService.SendPushNotifications

            ' An empty token list fails at once, before any access token is requested or any
            ' request is made.
            If pushNotificationData.deviceFirebaseTokens.Count() = 0 Then
                outError = "An error occurred - the message could not be sent."
                SendPushNotifications = False
                Exit Function
            End If

            Dim pushNotifications As New List(Of PushNotification)

            ' Every message shares the same title and body and differs only in its token; the
            ' android section is left at its defaults.
            For Each deviceToken As String In pushNotificationData.deviceFirebaseTokens

                Dim aPushNotification As New PushNotification

                aPushNotification.message.token = deviceToken

                aPushNotification.message.notification.title = pushNotificationData.title

                aPushNotification.message.notification.body = pushNotificationData.body

                pushNotifications.Add(aPushNotification)
            Next

            ' One access token is fetched after all messages are built and is reused for every
            ' send. If fetching it fails, the function returns before any message goes out and
            ' failedDeviceList is left untouched.
            Dim accessToken As String = GetGoogleAccessToken(outError)
            If Not outError = "" Then
                SendPushNotifications = False
                Exit Function
            End If

            ' A send error for one token is recorded and the loop moves on; only an exception
            ' stops the remaining sends.
            For Each item In pushNotifications
                Try
                    Dim strNotificationMessageJSON As String = JSONUtils.JSON_Serialise(item)

                    Dim sendError As String = ""
                    ' On failure, sendResponseText holds the error body read in
                    ' SendServerWebRequestHTTPS's WebException handler, and that body is what the
                    ' UNREGISTERED check searches.
                    Dim sendResponseText As String = SendServerWebRequestHTTPS(_firebaseApiUrl, strNotificationMessageJSON, accessToken, sendError)

                    If Not sendError = "" Then
                        ' Only a token the service reports as unregistered is handed back for removal;
                        ' other failures (network, server, quota) keep the token.
                        If sendResponseText.Contains("UNREGISTERED") Then
                            AddFailedDevice(failedDeviceList, item.message.token)
                        End If

                        AppendFailure(outError, $"Push Notification failed for {item.message.token}: {sendError}")

                        ' A failed response is not parsed for a DELETE command.
                        Continue For
                    End If

                    ' A successful response is parsed loosely. Only a dictionary whose "data"
                    ' entry holds a "command" of "DELETE" has an effect: it marks the token as
                    ' failed.
                    Dim wcfResponse As Object = JSONUtils.JSON_Deserialise(sendResponseText, GetType(Object))

                    If (wcfResponse IsNot Nothing) Then
                        If TypeOf wcfResponse Is Dictionary(Of String, Object) Then
                            Dim dict_Payload As Dictionary(Of String, Object) = CType(wcfResponse, Dictionary(Of String, Object))

                            If dict_Payload.ContainsKey("data") Then
                                Dim dict_Data As Dictionary(Of String, Object) = CType(dict_Payload("data"), Dictionary(Of String, Object))

                                If dict_Data.ContainsKey("command") Then
                                    If dict_Data("command").ToString() = "DELETE" Then
                                        ' AddFailedDevice returns False for a token that is
                                        ' already listed, so a repeated token produces only one
                                        ' failure line.
                                        If AddFailedDevice(failedDeviceList, item.message.token) Then
                                            AppendFailure(outError, $"Push Notification failed for {item.message.token}")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception
                    ' The exception message replaces any failures already gathered in outError,
                    ' and tokens later in the list are not sent.
                    outError = ex.Message
                    SendPushNotifications = False
                    Exit Function

                End Try
            Next

            ' True means every message was attempted. It does not mean every message was
            ' delivered.
            SendPushNotifications = True

        End Function

        ''' <summary>
        ''' Adds the token to failedDeviceList, creating the list first if needed. Returns False when
        ''' the token was already listed.
        ''' </summary>
        Private Function AddFailedDevice(ByRef failedDeviceList As List(Of String), token As String) As Boolean
            ' The list is created on first use, so callers may pass Nothing.
            If (failedDeviceList Is Nothing) Then
                failedDeviceList = New List(Of String)
            End If

            If failedDeviceList.Contains(token) Then
                Return False
            End If

            failedDeviceList.Add(token)
            Return True
        End Function

        ''' <summary>
        ''' Adds the message to outError as a line of its own, separated by CRLF.
        ''' </summary>
        Private Sub AppendFailure(ByRef outError As String, message As String)
            ' In VB, Nothing compares equal to "", so the first message is added without a leading
            ' CRLF. For example, "A" followed by "B" gives "A" & vbCrLf & "B".
            If (Not outError = "") Then
                outError += vbCrLf
            End If
            outError += message
        End Sub

        Private Function GetGoogleAccessToken(ByRef outError As String) As String
            Dim accessToken As String = ""

            Try
                Dim jwtToken As String = CreateGoogleJWTToken()

                Dim dict_Payload As Dictionary(Of String, String) = New Dictionary(Of String, String)()
                ' JWT bearer grant. Because the payload is a Dictionary(Of String, String),
                ' SendServerWebRequestHTTPS sends it form-encoded.
                dict_Payload("grant_type") = "urn:ietf:params:oauth:grant-type:jwt-bearer"
                dict_Payload("assertion") = jwtToken

                ' The empty access token means no Authorization header is added to the token
                ' request itself.
                Dim tokenResponseText As String = SendServerWebRequestHTTPS(_googleKeyUrl, dict_Payload, "", outError)
                If Not outError = "" Then
                    Return accessToken
                End If

                Dim response As Object = JSONUtils.JSON_Deserialise(tokenResponseText, GetType(Object))
                ' The response is read late-bound. A missing "access_token" key throws, the Catch
                ' stores the message in outError, and "" is returned.
                accessToken = response("access_token").ToString()
            Catch ex As Exception
                outError = ex.Message
            End Try

            Return accessToken
        End Function

        ''' <summary>
        ''' The payload's type picks the encoding: a Dictionary(Of String, String) is form-encoded,
        ''' and any other payload must be a string holding JSON. The response body is returned even
        ''' on failure, with outError set.
        ''' </summary>
        Private Function SendServerWebRequestHTTPS(url As String, payload As Object, accessToken As String, ByRef outError As String) As String
            Dim responseText As String = String.Empty

            Try
                Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
                request.Method = "POST"

                If Not String.IsNullOrEmpty(accessToken) Then
                    request.Headers.Add("Authorization", "Bearer " & accessToken)
                End If

                Dim requestBytes As Byte()

                If TypeOf payload Is Dictionary(Of String, String) Then
                    request.ContentType = "application/x-www-form-urlencoded"

                    Dim formData As New StringBuilder()
                    Dim isFirst As Boolean = True

                    ' Pairs are joined with "&", and keys and values are URL-encoded. For example,
                    ' {"a b","x&y"} becomes a+b=x%26y.
                    For Each formField As KeyValuePair(Of String, String) In payload
                        If Not isFirst Then
                            formData.Append("&")
                        End If
                        formData.Append(HttpUtility.UrlEncode(formField.Key))
                        formData.Append("=")
                        formData.Append(HttpUtility.UrlEncode(formField.Value))
                        isFirst = False
                    Next

                    requestBytes = Encoding.UTF8.GetBytes(formData.ToString())
                Else
                    request.ContentType = "application/json"

                    requestBytes = Encoding.UTF8.GetBytes(payload)
                End If

                ' ContentLength must be set before GetRequestStream, and it must equal the number
                ' of bytes written.
                request.ContentLength = requestBytes.Length

                Using requestStream As Stream = request.GetRequestStream()
                    requestStream.Write(requestBytes, 0, requestBytes.Length)
                End Using

                Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    Using reader As New StreamReader(response.GetResponseStream())
                        responseText = reader.ReadToEnd()
                    End Using

                    ' HttpWebRequest throws a WebException for error status codes, so this check
                    ' only catches responses that come back without throwing but are not 200.
                    If response.StatusCode <> HttpStatusCode.OK Then
                        outError = String.Format("The request failed with status {0}: {1}", response.StatusCode, responseText)
                    End If
                End Using

            Catch webEx As WebException
                ' When the server answered, its error body is read into responseText. A
                ' connection-level failure has no response, so responseText stays empty.
                Using errorResponse As HttpWebResponse = CType(webEx.Response, HttpWebResponse)
                    If errorResponse IsNot Nothing Then
                        Using reader As New StreamReader(errorResponse.GetResponseStream())
                            responseText = reader.ReadToEnd()
                        End Using
                    End If
                End Using

                ' webEx.Status is a WebExceptionStatus, such as ProtocolError, not the HTTP status
                ' code.
                outError = String.Format("The request failed with status {0}: {1}", webEx.Status, responseText)

            Catch ex As Exception
                outError = ex.Message
            End Try

            Return responseText
        End Function

        Private Function CreateGoogleJWTToken() As String
            ' iat and exp are whole Unix seconds, and exp is always iat + 3600, giving the
            ' assertion a one-hour lifetime.
            Dim timeNow = DateTime.UtcNow
            Dim timeExpires = timeNow.AddMinutes(60)

            Dim contentDict = New Dictionary(Of String, Object)
            contentDict("iss") = _serviceAccount.client_email ' the project email
            contentDict("scope") = "https://www.googleapis.com/auth/firebase.messaging"
            contentDict("aud") = _serviceAccount.token_uri ' the token uri from service account JSON file
            contentDict("iat") = Math.Round((timeNow - New DateTime(1970, 1, 1)).TotalSeconds)
            contentDict("exp") = Math.Round((timeExpires - New DateTime(1970, 1, 1)).TotalSeconds)

            Dim rsaKey = RSA.Create()

            ' Line feeds are removed first, then the "-----...-----" header and footer are
            ' dropped, leaving only the base64 text of the DER-encoded PKCS#8 key.
            Dim privateKeyBytes As Byte() = Convert.FromBase64String(Regex.Replace(_serviceAccount.private_key.Replace(vbLf, ""), "-----[^-]+-----", ""))

            Dim keyParameters As RSAParameters = ReadRSAParametersFromPKCS8PrivateKey(privateKeyBytes)
            rsaKey.ImportParameters(keyParameters)

            ' The overload below serialises the claims and signs them with the imported key.
            Return CreateGoogleJWTToken(contentDict, rsaKey)

        End Function

        Private Function CreateGoogleJWTToken(payload As Dictionary(Of String, Object), rsaKey As RSA) As String
            Dim jwtHeader = JSONUtils.JSON_Serialise(New Dictionary(Of String, Object) From {{"alg", "RS256"}, {"typ", "JWT"}})

            Dim jwtPayload = JSONUtils.JSON_Serialise(payload)

            Dim bytesJwtHeader = Encoding.UTF8.GetBytes(jwtHeader)
            Dim bytesJwtPayload = Encoding.UTF8.GetBytes(jwtPayload)

            Dim base64UrlJwtHeader = Base64UrlEncode(bytesJwtHeader)
            Dim base64UrlJwtPayload = Base64UrlEncode(bytesJwtPayload)

            ' The signing input is the two base64url parts joined by a dot, and the signature is
            ' appended as a third part.
            Dim rs256String = $"{base64UrlJwtHeader}.{base64UrlJwtPayload}"

            Dim signature = SignRS256Message(rs256String, rsaKey)

            Dim base64UrlSignature = Base64UrlEncode(signature)

            Return $"{base64UrlJwtHeader}.{base64UrlJwtPayload}.{base64UrlSignature}"
        End Function

        ''' <summary>
        ''' Produces base64url without padding. For example, bytes FB FF encode to "+/8=", which
        ''' becomes "-_8".
        ''' </summary>
        Private Function Base64UrlEncode(bytes As Byte()) As String
            Return Convert.ToBase64String(bytes) _
                          .Replace("+", "-") _
                          .Replace("/", "_") _
                          .Replace("=", "")
        End Function

        ''' <summary>
        ''' Hashes the UTF-8 signing input with SHA-256 and signs the hash with
        ''' RSACryptoServiceProvider.SignHash, which uses PKCS#1 v1.5 padding, as RS256 requires.
        ''' </summary>
        Private Function SignRS256Message(unSignedMessage As String, rsaProvider As RSACryptoServiceProvider) As Byte()
            Dim bytesToSign = Encoding.UTF8.GetBytes(unSignedMessage)

            Using sha256 = New SHA256Managed()
                Dim hash = sha256.ComputeHash(bytesToSign)
                Dim signature = rsaProvider.SignHash(hash, CryptoConfig.MapNameToOID("SHA256"))

                Return signature
            End Using
        End Function

        ''' <summary>
        ''' Walks the DER of a PKCS#8 PrivateKeyInfo strictly in order: outer SEQUENCE, version
        ''' INTEGER, AlgorithmIdentifier SEQUENCE {OID, NULL}, then an OCTET STRING holding the
        ''' RSAPrivateKey SEQUENCE. Container lengths are read and discarded because their contents
        ''' are read straight through.
        ''' </summary>
        Private Function ReadRSAParametersFromPKCS8PrivateKey(privateKey As Byte()) As RSAParameters
            Dim param As RSAParameters = Nothing

            Try
                Using memStream As New MemoryStream(privateKey)

                    Using binr As New BinaryReader(memStream) 'wrap Memory Stream with BinaryReader for easy reading

                        ' ReadUInt16 is little-endian, so the bytes 30 81 read as &H8130. Here 30
                        ' is the SEQUENCE tag, and 81 or 82 says that one or two length bytes
                        ' follow, which are then skipped.
                        Dim twoBytes As UShort = binr.ReadUInt16()

                        If twoBytes = &H8130 Then
                            binr.ReadByte() 'advance 1 byte
                        ElseIf twoBytes = &H8230 Then
                            binr.ReadInt16() 'advance 2 bytes
                        Else
                            Throw New Exception("Pkcs8 Private Key invalid (The first two bytes are not 30 81 or 30 82)")
                        End If

                        If Not binr.ReadByte() = &H2 Then
                            Throw New Exception("Pkcs8 Private Key invalid (Version should be an integer)")
                        End If

                        Dim versionLength As Integer = ReadLength(binr)

                        binr.ReadBytes(versionLength)

                        If Not binr.ReadByte() = &H30 Then
                            Throw New Exception("Pkcs8 Private Key invalid (Algorithm identifier should be a sequence)")
                        End If

                        ReadLength(binr)

                        If Not binr.ReadByte() = &H6 Then
                            Throw New Exception("Pkcs8 Private Key invalid (Algorithm identifier should start with an OID)")
                        End If

                        Dim oidLength As Integer = ReadLength(binr)

                        ' The OID is skipped without checking which algorithm it names.
                        binr.ReadBytes(oidLength)

                        If Not binr.ReadByte() = &H5 Then
                            Throw New Exception("Pkcs8 Private Key invalid (Algorithm parameters should be NULL)")
                        End If

                        If Not binr.ReadByte() = &H0 Then
                            Throw New Exception("Pkcs8 Private Key invalid (Algorithm parameters should have a length of 0)")
                        End If

                        If Not binr.ReadByte() = &H4 Then
                            Throw New Exception("Pkcs8 Private Key invalid (Private key should be an octet string)")
                        End If

                        ReadLength(binr)

                        If Not binr.ReadByte() = &H30 Then
                            Throw New Exception("Pkcs8 Private Key invalid (RSA private key should be a sequence)")
                        End If

                        ReadLength(binr)

                        If Not binr.ReadByte() = &H2 Then
                            Throw New Exception("Pkcs8 Private Key invalid (RSA private key version should be an integer)")
                        End If

                        Dim keyVersionLength As Integer = ReadLength(binr)

                        ' The RSAPrivateKey fields follow in a fixed order: modulus,
                        ' publicExponent, privateExponent, prime1, prime2, exponent1, exponent2,
                        ' coefficient.
                        binr.ReadBytes(keyVersionLength)

                        param.Modulus = ReadByteArrayFromPrivateKey(binr, "modulus")
                        param.Exponent = ReadByteArrayFromPrivateKey(binr, "publicExponent")
                        ' ImportParameters requires D to be as long as Modulus and the CRT values
                        ' to be half that length, rounded up. For example, a 256-byte modulus
                        ' gives halfLength 128, so a 127-byte P gets one leading zero.
                        Dim halfLength As Integer = (param.Modulus.Length + 1) \ 2
                        param.D = PadToLength(ReadByteArrayFromPrivateKey(binr, "privateExponent"), param.Modulus.Length)
                        param.P = PadToLength(ReadByteArrayFromPrivateKey(binr, "prime1"), halfLength)
                        param.Q = PadToLength(ReadByteArrayFromPrivateKey(binr, "prime2"), halfLength)
                        param.DP = PadToLength(ReadByteArrayFromPrivateKey(binr, "exponent1"), halfLength)
                        param.DQ = PadToLength(ReadByteArrayFromPrivateKey(binr, "exponent2"), halfLength)
                        param.InverseQ = PadToLength(ReadByteArrayFromPrivateKey(binr, "coefficient"), halfLength)

                    End Using

                End Using

            Catch ex As Exception
                ' Any failure, including reading past the end of the data, is rethrown as one
                ' exception with the cause kept as its inner exception.
                Throw New Exception("Pkcs8 Private Key could not be read", ex)
            End Try

            Return param
        End Function

        ''' <summary>
        ''' Reads one INTEGER: tag 02, then its length, then the value. For example, 02 82 01 01 00
        ''' … has length 257, and dropping the leading zero leaves a 256-byte value.
        ''' </summary>
        Private Function ReadByteArrayFromPrivateKey(reader As BinaryReader, parameterName As String) As Byte()
            Dim beginByte As Byte = reader.ReadByte()

            If Not beginByte = &H2 Then
                Throw New Exception($"Pkcs8 Private Key invalid (There is no integer tag for {parameterName}, found {beginByte})")
            End If

            Dim length As Integer = ReadLength(reader)

            Dim valueBytes As Byte() = reader.ReadBytes(length)

            ' DER adds a leading zero when the top bit is set so the integer stays positive, and
            ' RSAParameters expects the unsigned magnitude without it.
            If valueBytes(0) = &H0 Then
                Dim tempBytes As Byte() = New Byte(valueBytes.Length - 2) {}
                Array.Copy(valueBytes, 1, tempBytes, 0, valueBytes.Length - 1)
                valueBytes = tempBytes
            End If

            Return valueBytes
        End Function

        ''' <summary>
        ''' Left-pads with zeros, which keeps big-endian values unchanged. Arrays that are already
        ''' long enough are returned as they are.
        ''' </summary>
        Private Function PadToLength(valueBytes As Byte(), length As Integer) As Byte()
            If valueBytes.Length >= length Then
                Return valueBytes
            End If

            Dim paddedBytes As Byte() = New Byte(length - 1) {}
            Array.Copy(valueBytes, 0, paddedBytes, length - valueBytes.Length, valueBytes.Length)
            Return paddedBytes
        End Function

        ''' <summary>
        ''' Short form is one byte below &amp;H80. Long form is &amp;H8N followed by N big-endian
        ''' bytes. For example, 30 gives 48, 81 80 gives 128, and 82 01 00 gives 256.
        ''' </summary>
        Private Function ReadLength(ByVal pBinaryReader As BinaryReader) As Integer
            Dim length As Integer = pBinaryReader.ReadByte()

            If length > &H80 Then
                Dim lengthBytesCount As Integer = length - &H80

                length = 0

                For currentLengthByte As Integer = 0 To lengthBytesCount - 1
                    length = length * &H100 + pBinaryReader.ReadByte()
                Next
            End If

            Return length
        End Function

    End Class

End Namespace
