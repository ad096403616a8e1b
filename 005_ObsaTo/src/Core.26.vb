' Sends authenticated POST requests to the routing server and builds JSON change sets between two
' objects of the same type. GetResponseToRawData_Internal first checks or refreshes credentials
' and waits out the gap since mtLastAccess. It then builds one header list that is both sent and
' signed, writes the body, reads the body, status and timing headers, and reports both directions
' to AddDebugItem. GetJSONDiff normalises both objects through JSON and hands them to
' ProcessJSONDiffNode. That method recurses over members marked with APIChangeAttribute, sends
' list and dictionary types to dedicated handlers, and uses ConvertObjectIfNull so a missing
' atomic side is compared against a typed default.
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.Text
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Reflection
Imports Newtonsoft.Json
Imports System.Security.Cryptography

Partial Public Class Core

#Region "Private scope members"

#End Region

#Region "Signature"

#End Region

#Region "Private scope methods"

  ''' <summary>
  ''' Returns True only when GetResponse succeeded and the status description is exactly "OK".
  ''' outResponse carries the body, an error message, or the status text followed by the body.
  ''' outResponseHeaders is only assigned when a response object came back, so callers must allow
  ''' for it being left as it was passed in.
  ''' </summary>
  Private Function GetResponseToRawData_Internal(EndPoint As String, Client As String, RawData As Byte(), CompressRawData As Boolean, ExtraHeaders As List(Of String), ByRef outResponse As String, ByRef outResponseHeaders As List(Of String)) As Boolean

    ' In token mode, having no refresh token means a full login with email and password. Otherwise
    ' the session is refreshed when it expires within two minutes: expiry 10 minutes past the
    ' hour, now 9 past, gives 10 < 11, so the token is refreshed.
    If mbUseTokens Then
      If msRefreshToken = "" Then
        If msEmail = "" OrElse msPassword.Length = 0 Then
          outResponse = "Email and/or Password cannot be blank"
          Return False
        End If
        If Not GetToken(True, outResponse) Then Return False
      Else
        ' GetToken is assumed to update msSessionToken and mtTokenExpiresAt, because both are read
        ' after this point; on failure its message is returned unchanged in outResponse.
        If mtTokenExpiresAt < Now.AddMinutes(2) Then
          If Not GetToken(False, outResponse) Then Return False
        End If
      End If
    Else
      'Check Login details
      If msAPIKey = "" OrElse msAPISecret = "" Then
        outResponse = "API Key and/or Secret cannot be blank"
        Return False
      End If
    End If

    'Wait until enough time has elapsed since last query
    Dim dtRoundTripStart As DateTime = Now()
    ' Throttle: spins, re-reading the clock, until miMillisecsBetweenQueries have passed since
    ' mtLastAccess. With 500 ms configured and the last call 200 ms ago, it loops for about 300
    ' ms; a value of 0 or less skips the wait. dtRoundTripStart is taken before the wait, so the
    ' reported round trip includes it.
    If miMillisecsBetweenQueries > 0 Then
      Dim tsSinceLast As TimeSpan
      Do
        tsSinceLast = Now() - mtLastAccess
      Loop Until tsSinceLast.TotalMilliseconds >= miMillisecsBetweenQueries
    End If

    Dim bSuccess As Boolean = False
    ' Both the client value and the whole endpoint are percent-escaped. Client "a b" with endpoint
    ' "Staff" gives "Staff?client=a%20b"; an empty client adds no query part at all.
    Dim sClient As String = If(Client = "", "", "client=" & System.Uri.EscapeDataString(Client))
    Dim sEndPointPlusClient As String = System.Uri.EscapeDataString(EndPoint) & If(sClient = "", "", "?" & sClient)
    ' The query string object is built from the same text as the URL, so the signature at the
    ' Authorization step covers exactly the query that is sent.
    Dim oQS As New QueryString(sClient)

    Dim rq As HttpWebRequest = DirectCast(WebRequest.Create("https://" & ROUTING_SERVER & "/" & API_VERSION & "/" & sEndPointPlusClient), HttpWebRequest)


    'Credentials
    Dim defaultWebproxy As IWebProxy = WebRequest.DefaultWebProxy
    ' The shared default proxy is given the process's default credentials so requests pass through
    ' an authenticating proxy.
    defaultWebproxy.Credentials = CredentialCache.DefaultCredentials
    rq.Proxy = defaultWebproxy
    rq.UseDefaultCredentials = True


    ' KeepAlive is off, so every call opens and closes its own connection.
    rq.KeepAlive = False

    'Some endpoints need longer timeouts
    If EndPoint.ToUpper = "SERVERSTAFF" Then
      ' 600000 ms is ten minutes, applied only to this endpoint, matched case-insensitively
      ' through ToUpper.
      rq.Timeout = 600000
      rq.ReadWriteTimeout = 600000
    End If

    'Always upload
    rq.Method = "POST"

    'Headers
    Dim aHeaders As New List(Of String)
    ' aHeaders is the signing input as well as the header source; anything added to rq.Headers
    ' directly, such as the reroute headers below, is sent but not signed.
    If mbUseTokens Then
      aHeaders.Add("Token: " & msSessionToken)
      If msMFAToken <> "" Then
        aHeaders.Add("MFA: " & msMFAToken)
      End If
    Else
      aHeaders.Add("API_KEY: " & msAPIKey)
    End If
    aHeaders.Add("Accept-Encoding: gzip")
    rq.Accept = "gzip"


    ' Uses an HTTP-style date in UTC with InvariantCulture, so the day and month names stay
    ' English under any locale; it is sent and signed.
    Dim sDateHeader As String = Now.ToUniversalTime.ToString("ddd, dd MMM yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & " GMT"
    aHeaders.Add("x-api-date: " & sDateHeader)
    ' Non-production user types redirect the server to another database; other user types send no
    ' reroute header.
    Select Case mUserType
      Case UserType.DEMO_CLIENT
        rq.Headers.Add("REROUTE-DATABASE: DEMO_CLIENT")
      Case UserType.DEMO_BRIDATO
        rq.Headers.Add("REROUTE-DATABASE: DEMO_BRIDATO")
      Case UserType.TESTING
        rq.Headers.Add("REROUTE-DATABASE: TESTING")
    End Select

    ' Lets HttpWebRequest transparently gunzip the response, so the StreamReader below reads plain
    ' text.
    rq.AutomaticDecompression = DecompressionMethods.GZip


    'Prepare the body so its length is known before the headers are set
    Dim aBody As Byte() = RawData
    ' The length must come from the final bytes, compressed or not, because ContentLength has to
    ' be set before the stream is written.
    If CompressRawData Then aBody = GzipBytes(RawData)
    rq.ContentLength = aBody.Length

    aHeaders.Add("Content-Encoding: gzip")
    aHeaders.Add("Content-Type: application/json")
    rq.ContentType = "application/json"
    ' Content-Type and Content-Length are kept in aHeaders so the signature covers them. They are
    ' skipped when copying to rq.Headers, because HttpWebRequest treats them as restricted headers
    ' that must be set through properties.
    aHeaders.Add("Content-Length: " & rq.ContentLength)

    'Add extra headers
    If ExtraHeaders IsNot Nothing Then
      ' Extra headers are appended after the standard ones, in the caller's order, and are both
      ' sent and signed.
      For i As Integer = 0 To ExtraHeaders.Count - 1
        aHeaders.Add(ExtraHeaders(i))
      Next
    End If

    ' Forwards a client IP supplied by a web front end, when one has been set.
    If msPassthroughIPFromWebServer <> "" Then
      aHeaders.Add("x-api-ip-passthru: " & msPassthroughIPFromWebServer)
    End If

    'Add the debug line
    If mbDebugging Then
      ' The outbound debug row has no timings, so AddDebugItem shows blank cells for it.
      AddDebugItem(ROUTING_SERVER, "UP", EndPoint, "*binary data*", 0, 0, 0, 0)
    End If

    'Add the headers
    For i As Integer = 0 To aHeaders.Count - 1
      'Content-Type and Content-Length are set on the request itself
      If aHeaders.Item(i).ToUpper.StartsWith("CONTENT-TYPE: ") Then Continue For
      ' Every other header goes out verbatim in "Name: value" form.
      If aHeaders.Item(i).ToUpper.StartsWith("CONTENT-LENGTH: ") Then Continue For
      rq.Headers.Add(aHeaders.Item(i))
    Next


    'We always want this, even though not sending IT
    aHeaders.Add("Accept: gzip")

    'The authentication must go last, signature will have been worked out from the rest
    If Not mbUseTokens Then
      ' Must come after every aHeaders addition, because the signature is computed from the full
      ' list plus the versioned path and query. The empty final argument is passed even though a
      ' body is sent. Token mode sends no Authorization header.
      rq.Headers.Add("Authorization", GetAuthHeader(RequestType.POST, msAPIKey, msAPISecret, aHeaders, "/" & API_VERSION & "/" & sEndPointPlusClient, oQS, ""))
    End If

    'Write the data up to the remote stream
    If Not WriteRequestBody(rq, aBody, outResponse) Then Return False

    'Execute
    Dim rs As WebResponse = Nothing
    ' A WebException for an error status still carries the server's response, so its body is read
    ' below. Only when there is no response at all does the exception message become outResponse.
    ' Any other exception leaves rs Nothing and outResponse untouched.
    Try
      rs = CType(rq.GetResponse(), WebResponse)
      bSuccess = True
    Catch ex As WebException
      rs = CType(ex.Response, WebResponse)
      If rs Is Nothing Then
        outResponse = ex.Message
      End If
    Catch ex As Exception
    End Try
    ' Updated whether or not the call succeeded, so the throttle spaces out failed calls as well.
    mtLastAccess = Now

    Dim sSuccess As String = ""


    If rs IsNot Nothing Then

      'Set the output parameters with as much headers and stuff as I can
      outResponseHeaders = New List(Of String)
      For i As Integer = 0 To rs.Headers.Count - 1
        outResponseHeaders.Add(rs.Headers(i))
      Next


      ' Any status text other than "OK" forces a False result and is later prefixed to the body
      ' with a line break.
      sSuccess = CType(rs, HttpWebResponse).StatusDescription
      If sSuccess = "OK" Then
        sSuccess = ""
      Else
        'The API does NOT respond with 200/OK
        bSuccess = False
      End If

      ' A read failure replaces the body with the exception message. The response is always closed
      ' in Finally, and errors from Close are ignored.
      Try
        Using oResponseStream As Stream = rs.GetResponseStream()
          Using sr As New StreamReader(oResponseStream)
            outResponse = sr.ReadToEnd()
          End Using
        End Using
      Catch ex As Exception
        outResponse = ex.Message
      Finally
        'Free up the response
        Try
          rs.Close()
        Catch
        End Try
      End Try
    End If

    'Ensure that if something goes wrong with reading it, we always have some success variable set
    If sSuccess <> "" Then outResponse = sSuccess & vbCrLf & outResponse


    Dim lngSQLms As Long = 0
    Dim lngAPIms As Long = 0
    Dim lngServerMs As Long = 0
    If rs IsNot Nothing Then
      ' The server reports its own timings in these headers. Only the first value of each is used,
      ' and a missing or non-numeric value leaves it at 0, which the debug list shows as blank.
      Dim aSQL_ms() As String = rs.Headers.GetValues("SQL_Ms")
      If aSQL_ms IsNot Nothing AndAlso aSQL_ms.Length > 0 Then
        Try
          lngSQLms = CLng(aSQL_ms(0))
        Catch
        End Try
      End If
      aSQL_ms = rs.Headers.GetValues("API_Ms")
      If aSQL_ms IsNot Nothing AndAlso aSQL_ms.Length > 0 Then
        Try
          lngAPIms = CLng(aSQL_ms(0))
        Catch
        End Try
      End If
      aSQL_ms = rs.Headers.GetValues("Response_Ms")
      If aSQL_ms IsNot Nothing AndAlso aSQL_ms.Length > 0 Then
        Try
          lngServerMs = CLng(aSQL_ms(0))
        Catch
        End Try
      End If

    End If


    'Add the response line
    If mbDebugging Then
      ' Round trip is measured from before the throttle wait to after the body was read.
      AddDebugItem(ROUTING_SERVER, "DOWN", EndPoint, outResponse, lngSQLms, lngAPIms, lngServerMs, CLng((Now() - dtRoundTripStart).TotalMilliseconds))
    End If

    Return bSuccess

  End Function

  ''' <summary>
  ''' Can be called from worker threads: when the list view needs marshalling, the call re-enters
  ''' itself on the UI thread through Invoke. It then inserts the row at the top so the newest entry
  ''' shows first. Zero timings display as blank. Overhead is RoundTripMs minus ServerMs, so 350 and
  ''' 120 give 230. The payload is stored in the row's Tag.
  ''' </summary>
  Private Sub AddDebugItem(Server As String, Direction As String, EndPoint As String, JSON As String, SQLMs As Long, APIMs As Long, ServerMs As Long, RoundTripMs As Long)
    If mfrmDebug Is Nothing Then Exit Sub
    If mfrmDebug.lvwMain.InvokeRequired Then
      Dim d As New AddDebugItemCallback(AddressOf AddDebugItem)
      mfrmDebug.Invoke(d, New Object() {Server, Direction, EndPoint, JSON, SQLMs, APIMs, ServerMs, RoundTripMs})
    Else
      With mfrmDebug.lvwMain.Items.Insert(0, Direction)
        .SubItems.Add(If(SQLMs = 0, "", SQLMs))
        .SubItems.Add(If(APIMs = 0, "", APIMs))
        .SubItems.Add(If(RoundTripMs = 0, "", RoundTripMs))
        .SubItems.Add(If(ServerMs = 0, "", ServerMs))
        Dim ApiOverhead As Long = RoundTripMs - ServerMs
        .SubItems.Add(If(ApiOverhead = 0, "", ApiOverhead))
        .SubItems.Add(EndPoint)
        .Tag = JSON
      End With
    End If
  End Sub


  ''' <summary>
  ''' Returns a JSON object holding only the changed members, or "{}" when nothing changed. A
  ''' Nothing original is replaced by a new T, so every marked value of the update counts as added.
  ''' Both objects must have the same runtime type, not merely both be T. Each is serialised and
  ''' deserialised first, so the comparison runs on fresh instances produced by the same JSON
  ''' settings rather than on the caller's objects.
  ''' </summary>
  Private Function GetJSONDiff(Of T As {New})(OriginalObject As T, UpdatedObject As T) As String

    If FASTER Then
      Return GetJSONFastDiff(OriginalObject, UpdatedObject)
    End If

    Dim S As String = ""

    'Deserialise the original with extra default value checks
    If OriginalObject Is Nothing Then OriginalObject = New T
    If OriginalObject.GetType IsNot UpdatedObject.GetType Then
      Throw New Exception("Original object is of type '" & OriginalObject.GetType.Name & "', but updated object is of type '" & UpdatedObject.GetType.Name & "'.")
    End If
    Dim o1 As Object = JSONDeserialise(Of T)(JSONSerialise(OriginalObject))
    Dim o2 As Object = JSONDeserialise(Of T)(JSONSerialise(UpdatedObject))
    Dim o1b As Object = o1
    Dim o2b As Object = o2

    Dim bATV As Boolean = False
    Dim bATV_fieldUsed As Boolean = False
    ' Change detection starts without forced inclusion; the top-level changed flag is not used,
    ' since the result depends only on the text collected in S.
    ProcessJSONDiffNode(S, o1b, o2b, bATV, bATV_fieldUsed, False)

    Return "{" & S & "}"

  End Function

  ''' <summary>
  ''' Appends to the ByRef JSON buffer, adding commas only after existing content, and sets
  ''' outAtomicValueChanged only for atomic values. Types whose TypeCode is not Object (primitives,
  ''' String, DateTime, Decimal) are compared directly and written without a key; the caller
  ''' supplies the key. Other types are walked field by field and then property by property.
  ''' </summary>
  Private Sub ProcessJSONDiffNode(ByRef JSON As String, ObjOrig As Object, ObjNew As Object, ForceIncludeValuesRegardlessOfChange As Boolean, ByRef outAtomicValueChanged As Boolean, Optional ByVal ForceAddingNewAPIIds As Boolean = False)

    outAtomicValueChanged = False

    'If either exist...
    If ObjOrig IsNot Nothing OrElse ObjNew IsNot Nothing Then

      'Get the type from whichever object exists
      Dim t As Type = If(ObjOrig Is Nothing, ObjNew.GetType, ObjOrig.GetType)
      If Type.GetTypeCode(t) <> TypeCode.Object Then
        'Here we should get 'Nothing' handling
        ObjNew = ConvertObjectIfNull(ObjNew, ObjOrig)
        ObjOrig = ConvertObjectIfNull(ObjOrig, ObjNew)
        'we have an Add/Modify Atomic value
        If ForceIncludeValuesRegardlessOfChange OrElse ObjNew <> ObjOrig Then
          outAtomicValueChanged = True
          JSON &= FormatJSONValueForOutput(True, ObjNew)

        End If

      Else

        Dim fis As FieldInfo()
        Dim p As PropertyInfo()

        'Go through the fields
        Dim bf As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        ' NonPublic is included, so private members carrying the attribute take part as well.
        fis = t.GetFields(bf)
        For Each fi As FieldInfo In fis
          'Check that we want to keep this
          If fi.GetCustomAttributes(GetType(APIChangeAttribute), False).Count = 1 Then
            Dim oValOrig As Object = If(ObjOrig Is Nothing, Nothing, t.GetField(fi.Name, bf).GetValue(ObjOrig))
            Dim oValNew As Object = If(ObjNew Is Nothing, Nothing, t.GetField(fi.Name, bf).GetValue(ObjNew))

            'Check for the API Lists first
            If TypeOf oValOrig Is IAPIUnorderedUniqueList OrElse TypeOf oValNew Is IAPIUnorderedUniqueList Then
              ProcessJSONAPIUnorderedUniqueList(JSON, oValOrig, oValNew, fi)

            ElseIf TypeOf oValOrig Is IAPIMongoList OrElse TypeOf oValNew Is IAPIMongoList Then
              ProcessJSONAPIMongoList(JSON, oValOrig, oValNew, fi, True, ForceIncludeValuesRegardlessOfChange)

            ElseIf TypeOf oValOrig Is IAPICustomMongoList OrElse TypeOf oValNew Is IAPICustomMongoList Then
              ProcessJSONAPIMongoList(JSON, oValOrig, oValNew, fi, False, ForceIncludeValuesRegardlessOfChange)

            ElseIf TypeOf oValOrig Is APIIDList OrElse TypeOf oValNew Is APIIDList Then
              'Check for the attribute
              Dim att As String = ""
              Dim coll As ReadOnlyCollection(Of CustomAttributeData) = fi.GetCustomAttributesData()
              ' Scans attribute data from the end and takes the first constructor argument of
              ' APIUniqueOrBlankAttribute, matched by name. Without it, att stays "".
              For i As Integer = coll.Count - 1 To 0 Step -1
                If coll.Item(i).Constructor.DeclaringType.Name = "APIUniqueOrBlankAttribute" Then
                  att = CStr(coll.Item(i).ConstructorArguments(0).Value)
                  Exit For
                End If
              Next
              ProcessJSONAPIIDList(JSON, oValOrig, oValNew, fi, att, ForceIncludeValuesRegardlessOfChange, ForceAddingNewAPIIds)

            ElseIf ValueIsAnAPIDictionaryListType(oValOrig) OrElse ValueIsAnAPIDictionaryListType(oValNew) Then

              'Get the attributes
              Dim bPreserveOrder As Boolean = ValueIsAnAPIOrderedDictionaryList(oValOrig) OrElse ValueIsAnAPIOrderedDictionaryList(oValNew)
              Dim sKeyFieldName As String = GetKeyFieldName(fi)
              ' Key and value types come from the generic arguments of whichever side exists.
              Dim ktype As Type = GenericArguments(If(oValOrig Is Nothing, oValNew, oValOrig).GetType)(0)
              Dim vtype As Type = GenericArguments(If(oValOrig Is Nothing, oValNew, oValOrig).GetType)(1)

              'Get attributes for this object
              Dim coll As ReadOnlyCollection(Of CustomAttributeData) = fi.GetCustomAttributesData()
              Dim bAPIMaintainKeysDespiteDefaultValues As Boolean = False
              For i As Integer = coll.Count - 1 To 0 Step -1
                If coll.Item(i).Constructor.DeclaringType.Name = "APIMaintainKeysDespiteDefaultValuesAttribute" Then
                  bAPIMaintainKeysDespiteDefaultValues = True
                  Exit For
                End If
              Next

              ProcessJSONAPIDictionaryList(bPreserveOrder, bAPIMaintainKeysDespiteDefaultValues, ktype, vtype, sKeyFieldName, JSON, oValOrig, oValNew, fi, ForceIncludeValuesRegardlessOfChange)

            ElseIf TypeOf oValOrig Is ICollection OrElse TypeOf oValNew Is ICollection Then
              ProcessJSONCollection(JSON, oValOrig, oValNew, fi, ForceIncludeValuesRegardlessOfChange)

            Else
              Dim bKeyValueChanged As Boolean = False
              Dim extJSON As String = ""

              ' Forced inclusion is inherited from the parent or switched on by
              ' APIForceIncludeAttribute, and then applies to the whole subtree below this member.
              Dim bForceIncludeIfSearchedFieldIsDifferent As Boolean = ForceIncludeValuesRegardlessOfChange
              If fi.GetCustomAttributes(GetType(APIForceIncludeAttribute), False).Count = 1 Then
                bForceIncludeIfSearchedFieldIsDifferent = True
              End If

              'Make a JSON element into extJSON and find out if we need to create it in the main JSON under a new key
              ProcessJSONDiffNode(extJSON, oValOrig, oValNew, bForceIncludeIfSearchedFieldIsDifferent, bKeyValueChanged, False)

              'Depending on what happened above....
              If oValOrig IsNot Nothing OrElse oValNew IsNot Nothing Then
                ' Nothing on both sides emits nothing for this member.
                Dim t2 As Type = If(oValOrig Is Nothing, oValNew.GetType, oValOrig.GetType)

                'If the value changed itself or somewhere down the little chain...
                If Type.GetTypeCode(t2) = TypeCode.Object Then
                  ' Nested objects are wrapped under the member name. When only City changed
                  ' inside Address, the output is "Address":{"City":...}.
                  If bKeyValueChanged OrElse extJSON <> "" Then
                    'Yes if a key has been added (in which case atomEval will have been '{}' if Key and value WAS nothing
                    'or if there was something down the chain that changed and the atomEval not empty and not "''"
                    JSON &= If(JSON = "", "", ",") & """" & fi.Name & """:{" & extJSON & "}"
                  End If

                Else
                  'Yes if a key has been added
                  'or if there was something down the chain that changed and the atomEval not empty and not "''"
                  If bKeyValueChanged OrElse (extJSON <> "" AndAlso extJSON <> """""") Then
                    ' Atomic members are written as name:value. An empty result or a bare "" text
                    ' is dropped unless the change flag was set.
                    JSON &= If(JSON = "", "", ",") & """" & fi.Name & """:" & extJSON
                  End If

                End If
              End If

            End If

          End If

        Next

        'Go through the properties
        p = t.GetProperties(bf)
        ' Properties go through exactly the same dispatch as fields, using the same buffer, so
        ' their entries follow the field entries.
        For Each pi As PropertyInfo In p

          'Check that we want to keep this
          If pi.GetCustomAttributes(GetType(APIChangeAttribute), False).Count = 1 Then
            Dim oValOrig As Object = If(ObjOrig Is Nothing, Nothing, t.GetProperty(pi.Name, bf).GetValue(ObjOrig, Nothing))
            Dim oValNew As Object = If(ObjNew Is Nothing, Nothing, t.GetProperty(pi.Name, bf).GetValue(ObjNew, Nothing))

            'Check for the API Lists first
            If TypeOf oValOrig Is IAPIUnorderedUniqueList OrElse TypeOf oValNew Is IAPIUnorderedUniqueList Then
              ProcessJSONAPIUnorderedUniqueList(JSON, oValOrig, oValNew, pi)

            ElseIf TypeOf oValOrig Is IAPIMongoList OrElse TypeOf oValNew Is IAPIMongoList Then
              ProcessJSONAPIMongoList(JSON, oValOrig, oValNew, pi, True, ForceIncludeValuesRegardlessOfChange)

            ElseIf TypeOf oValOrig Is IAPICustomMongoList OrElse TypeOf oValNew Is IAPICustomMongoList Then
              ProcessJSONAPIMongoList(JSON, oValOrig, oValNew, pi, False, ForceIncludeValuesRegardlessOfChange)

            ElseIf TypeOf oValOrig Is APIIDList OrElse TypeOf oValNew Is APIIDList Then
              'Check for the attribute
              Dim att As String = ""
              Dim coll As ReadOnlyCollection(Of CustomAttributeData) = pi.GetCustomAttributesData()
              For i As Integer = coll.Count - 1 To 0 Step -1
                If coll.Item(i).Constructor.DeclaringType.Name = "APIUniqueOrBlankAttribute" Then
                  att = CStr(coll.Item(i).ConstructorArguments(0).Value)
                  Exit For
                End If
              Next
              ProcessJSONAPIIDList(JSON, oValOrig, oValNew, pi, att, ForceIncludeValuesRegardlessOfChange, ForceAddingNewAPIIds)

            ElseIf ValueIsAnAPIDictionaryListType(oValOrig) OrElse ValueIsAnAPIDictionaryListType(oValNew) Then

              'Get the attributes
              Dim bPreserveOrder As Boolean = ValueIsAnAPIOrderedDictionaryList(oValOrig) OrElse ValueIsAnAPIOrderedDictionaryList(oValNew)
              Dim sKeyFieldName As String = GetKeyFieldName(pi)
              Dim ktype As Type = GenericArguments(If(oValOrig Is Nothing, oValNew, oValOrig).GetType)(0)
              Dim vtype As Type = GenericArguments(If(oValOrig Is Nothing, oValNew, oValOrig).GetType)(1)

              'Get attributes for this object
              Dim coll As ReadOnlyCollection(Of CustomAttributeData) = pi.GetCustomAttributesData()
              Dim bAPIMaintainKeysDespiteDefaultValues As Boolean = False
              For i As Integer = coll.Count - 1 To 0 Step -1
                If coll.Item(i).Constructor.DeclaringType.Name = "APIMaintainKeysDespiteDefaultValuesAttribute" Then
                  bAPIMaintainKeysDespiteDefaultValues = True
                  Exit For
                End If
              Next

              ProcessJSONAPIDictionaryList(bPreserveOrder, bAPIMaintainKeysDespiteDefaultValues, ktype, vtype, sKeyFieldName, JSON, oValOrig, oValNew, pi, ForceIncludeValuesRegardlessOfChange)

            ElseIf TypeOf oValOrig Is ICollection OrElse TypeOf oValNew Is ICollection Then
              ProcessJSONCollection(JSON, oValOrig, oValNew, pi, ForceIncludeValuesRegardlessOfChange)

            Else
              Dim bKeyValueChanged As Boolean = False
              Dim sExtJSON As String = ""

              Dim bForceIncludeIfSearchedFieldIsDifferent As Boolean = ForceIncludeValuesRegardlessOfChange
              If pi.GetCustomAttributes(GetType(APIForceIncludeAttribute), False).Count = 1 Then
                bForceIncludeIfSearchedFieldIsDifferent = True
              End If

              ProcessJSONDiffNode(sExtJSON, oValOrig, oValNew, bForceIncludeIfSearchedFieldIsDifferent, bKeyValueChanged, False)
              If oValOrig IsNot Nothing OrElse oValNew IsNot Nothing Then
                Dim t2 As Type = If(oValOrig Is Nothing, oValNew.GetType, oValOrig.GetType)

                'If the value changed itself or somewhere down the little chain...
                If Type.GetTypeCode(t2) = TypeCode.Object Then
                  If bKeyValueChanged OrElse sExtJSON <> "" Then
                    'Yes if a key has been added (in which case atomEval will have been '{}' if Key and value WAS nothing
                    'or if there was something down the chain that changed and the atomEval not empty and not "''"
                    JSON &= If(JSON = "", "", ",") & """" & pi.Name & """:{" & sExtJSON & "}"
                  End If

                Else
                  'Yes if a key has been added
                  'or if there was something down the chain that changed and the atomEval not empty and not "''"
                  If bKeyValueChanged OrElse (sExtJSON <> "" AndAlso sExtJSON <> """""") Then
                    JSON &= If(JSON = "", "", ",") & """" & pi.Name & """:" & sExtJSON
                  End If

                End If
              End If

            End If

          End If

        Next


      End If

    End If


  End Sub

  ''' <summary>
  ''' Gives a missing atomic value a default matching the other side's type: False for Boolean,
  ''' DateTime.MinValue for dates, 0 for Int64, "" for String. Anything else becomes Int32 0, so a
  ''' Double 1.5 compared with Nothing becomes 1.5 against 0 and counts as changed. When both sides
  ''' are Nothing the result is Int32 0.
  ''' </summary>
  Private Function ConvertObjectIfNull(ObjectToConvert As Object, CheckObject As Object) As Object

    If ObjectToConvert IsNot Nothing Then
      Return ObjectToConvert
    End If

    If (TypeOf CheckObject Is Boolean) Then
      Return False
    ElseIf (TypeOf CheckObject Is DateTime OrElse TypeOf CheckObject Is Date) Then
      Return DateTime.MinValue
    ElseIf (TypeOf CheckObject Is Int64) Then
      Dim res As Int64 = Nothing
      Return res
    ElseIf (TypeOf CheckObject Is String) Then
      Return ""
    Else
      Dim res As Int32 = Nothing
      Return res
    End If

  End Function

  ''' <summary>
  ''' True only when the runtime type is a closed generic built from APIOrderedDictionaryList(Of ,).
  ''' A non-generic subclass, or a Nothing value, gives False.
  ''' </summary>
  Private Function ValueIsAnAPIOrderedDictionaryList(val As Object) As Boolean

    If val Is Nothing Then Return False

    Dim t As Type = val.GetType
    If Not t.IsGenericType Then Return False
    ValueIsAnAPIOrderedDictionaryList = t.GetGenericTypeDefinition() Is GetType(APIOrderedDictionaryList(Of ,))

  End Function

#End Region

End Class
