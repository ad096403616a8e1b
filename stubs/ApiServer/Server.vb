' Stand-in for the vendor's cloud API (version 2.1) and its sign-in service, as ObsaTo.Core
' speaks to them: https://<server>/2.1/<Endpoint>?client=..., the verb named by the request type,
' POST parameters as Core's gzipped JSON Query, replies in Core's own JSON with the status
' reason "OK". Callers sign each request with an API key and secret (HMAC-SHA256), or get tokens
' from /Auth with email and password. Companies, sites, users, passwords and the current version
' come from the data file (ApiData.json); what clients write is kept in the Store.
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Threading
Imports Newtonsoft.Json.Linq
Imports ObsaTo

Public Class Server

    Private Const CHUNK_BYTES As Integer = 1048576
    Private ReadOnly mData As JObject
    Private ReadOnly mStore As Store
    Private ReadOnly mListener As New HttpListener
    Private ReadOnly mSessions As New Dictionary(Of String, Session)
    Private ReadOnly mUploads As New Dictionary(Of String, Upload)

    ''' <summary>Who is calling: a user signed in by token, or a site signing with its API key.</summary>
    Private Class Caller
        Public Company As JObject
        Public User As JObject
        Public Site As JObject

        Public Function Sites() As List(Of String)
            If User IsNot Nothing Then Return User("Sites").Select(Function(s) CStr(s)).ToList
            Return Company("Sites").Select(Function(s) CStr(s("Code"))).ToList
        End Function

        Public Function Identity() As String
            Return If(User IsNot Nothing, "User=" & CStr(User("Email")), "Site=" & CStr(Site("Code")))
        End Function

        Public Function DefaultSite() As String
            Return If(Site IsNot Nothing, CStr(Site("Code")), Sites.FirstOrDefault)
        End Function
    End Class

    Private Class Session
        Public Who As Caller
        Public IsRefresh As Boolean
        Public Expires As Date
    End Class

    Private Class Upload
        Public Client, Collection, FileKey, Name, Category, Comment As String
        Public IsStaffDoc As Boolean
        Public TotalParts As Integer
        Public Parts As New Dictionary(Of Integer, Byte())
    End Class

    Private Class Reply
        Public Status As Integer = 200
        Public Reason As String = "OK"
        Public Body As Byte() = {}
        Public Headers As New Dictionary(Of String, String)

        Public Sub New(Status As Integer, Reason As String, Text As String)
            Me.Status = Status
            Me.Reason = Reason
            Body = Encoding.UTF8.GetBytes(Text)
        End Sub
    End Class

    Public Sub New(DataFile As String, DataFolder As String)
        mData = JObject.Parse(File.ReadAllText(DataFile))
        mStore = New Store(DataFolder)
    End Sub

    ''' <summary>Listens on 127.0.0.1 (named localhost too, the name the certificate carries).</summary>
    Public Sub Start(Port As Integer)
        mListener.Prefixes.Add("https://127.0.0.1:" & Port & "/")
        mListener.Prefixes.Add("https://localhost:" & Port & "/")
        mListener.Start()
        Dim t As New Thread(Sub()
                                While mListener.IsListening
                                    Try
                                        Dim ctx As HttpListenerContext = mListener.GetContext
                                        ThreadPool.QueueUserWorkItem(Sub() Handle(ctx))
                                    Catch ex As Exception
                                    End Try
                                End While
                            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub [Stop]()
        mListener.Stop()
    End Sub

    Private Sub Handle(ctx As HttpListenerContext)
        Dim r As Reply
        Try
            r = Process(ctx.Request)
        Catch ex As Exception
            r = New Reply(500, "Internal Server Error", ex.Message)
        End Try
        Try
            ctx.Response.StatusCode = r.Status
            ctx.Response.StatusDescription = r.Reason
            For Each h In r.Headers
                ctx.Response.Headers.Add(h.Key, h.Value)
            Next
            ctx.Response.ContentLength64 = r.Body.Length
            ctx.Response.OutputStream.Write(r.Body, 0, r.Body.Length)
            ctx.Response.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Function Process(req As HttpListenerRequest) As Reply
        Dim body As Byte()
        Using ms As New MemoryStream
            req.InputStream.CopyTo(ms)
            body = ms.ToArray
        End Using
        Dim rawLength As Integer = body.Length
        ' Core labels its uploads gzip whether or not they are compressed.
        If body.Length > 2 AndAlso body(0) = &H1F AndAlso body(1) = &H8B Then
            Using gz As New GZipStream(New MemoryStream(body), CompressionMode.Decompress), ms As New MemoryStream
                gz.CopyTo(ms)
                body = ms.ToArray
            End Using
        End If

        Dim rawUrl As String = req.RawUrl
        Dim pathPart As String = rawUrl.Split("?"c)(0)
        Dim urlParams As New List(Of KeyValuePair(Of String, String))
        If rawUrl.Contains("?") Then
            For Each part As String In rawUrl.Substring(rawUrl.IndexOf("?"c) + 1).Split("&"c)
                Dim nv() As String = part.Split("="c)
                urlParams.Add(New KeyValuePair(Of String, String)(Uri.UnescapeDataString(nv(0)), If(nv.Length = 2, Uri.UnescapeDataString(nv(1)), "")))
            Next
        End If
        Dim params As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each p In urlParams
            params(p.Key) = p.Value
        Next
        Dim endpoint As String = Uri.UnescapeDataString(pathPart.Substring(pathPart.LastIndexOf("/"c) + 1))
        Dim isRaw As Boolean = req.HttpMethod = "POST" AndAlso (endpoint = "HRStorageServer" OrElse endpoint = "Email")
        If req.HttpMethod = "POST" AndAlso Not isRaw AndAlso body.Length > 0 Then
            For Each qp As Core.QueryParameter In Core.JSONDeserialise(Of Core.Query)(Encoding.UTF8.GetString(body)).Parameters
                params(qp.Name) = qp.Value
            Next
        End If

        If pathPart = "/Auth" Then Return SignIn(req, params)
        If Not pathPart.StartsWith("/2.1/") Then Return New Reply(404, "Not Found", "Unknown path " & pathPart)

        Dim reason As String = ""
        Dim who As Caller = Authenticate(req, rawUrl, urlParams, rawLength, reason)
        If who Is Nothing Then Return New Reply(403, "Forbidden", reason)

        Dim client As String = If(params.ContainsKey("client"), params("client"), "")
        If client = "" Then client = who.DefaultSite
        If Not who.Sites.Contains(client, StringComparer.OrdinalIgnoreCase) Then Return New Reply(403, "Forbidden", "No access to client " & client)

        Select Case endpoint
            Case "Upgrades"
                Dim v() As String = (CStr(mData("Version")) & ".0.0.0").Split("."c)
                Return Json("{Version:{Major:" & CInt(v(0)) & ",Minor:" & CInt(v(1)) & ",Build:" & CInt(v(2)) & ",Revision:" & CInt(v(3)) & "},DLLs:[]}")
            Case "HRStorage", "HRStorageServer"
                Return Documents(req, endpoint, client, params, body)
            Case "Email"
                ' Core posts the message as XmlSerializer output; it is kept as sent, as the next record.
                Dim msg As Core.EmailMessage = CType(New Xml.Serialization.XmlSerializer(GetType(Core.EmailMessage)).Deserialize(New MemoryStream(body)), Core.EmailMessage)
                Dim id As Long = mStore.NextId(client, "Email")
                mStore.Write(client, "Email", CStr(id), JObject.Parse(Newtonsoft.Json.JsonConvert.SerializeObject(msg)))
                Return Json("{MongoId:NumberLong(" & id & "),Warnings:[]}")
        End Select
        Return Generic(req.HttpMethod, endpoint, client, params, who)
    End Function

    Private Shared Function Json(Text As String) As Reply
        Return New Reply(200, "OK", Text)
    End Function

#Region "Sign-in"
    Private Function FindUser(Email As String, ByRef outCompany As JObject) As JObject
        For Each c As JObject In mData("Companies")
            For Each u As JObject In c("Users")
                If String.Equals(CStr(u("Email")), Email, StringComparison.OrdinalIgnoreCase) Then
                    outCompany = c
                    Return u
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' /Auth?Email=... signs in (the Authorization header carries the password, AES-encrypted with
    ''' a key derived from the email); /Auth?Refresh=... swaps a refresh token for a new session.
    ''' </summary>
    Private Function SignIn(req As HttpListenerRequest, params As Dictionary(Of String, String)) As Reply
        Dim who As Caller
        If params.ContainsKey("Refresh") Then
            Dim s As Session = Nothing
            SyncLock mSessions
                mSessions.TryGetValue(params("Refresh"), s)
            End SyncLock
            If s Is Nothing OrElse Not s.IsRefresh OrElse req.Headers("Token") <> params("Refresh") Then Return New Reply(403, "Forbidden", "Token is invalid or expired")
            Return Json(NewTokens(s.Who, params("Refresh")))
        End If
        Dim company As JObject = Nothing
        Dim email As String = If(params.ContainsKey("Email"), params("Email"), "")
        Dim user As JObject = FindUser(email, company)
        If user Is Nothing OrElse DecryptPassword(req.Headers("Authorization"), email) <> CStr(user("Password")) Then
            Return New Reply(403, "Forbidden", "Email or password is incorrect")
        End If
        If CStr(user("MFAToken")) <> "" AndAlso req.Headers("MFA") <> CStr(user("MFAToken")) Then
            Return New Reply(403, "Forbidden", "MFA token required")
        End If
        who = New Caller With {.Company = company, .User = user}
        If params.ContainsKey("MasqueradeAs") Then
            Dim other As JObject = Nothing
            who.User = FindUser(params("MasqueradeAs"), other)
            If who.User Is Nothing OrElse other IsNot company Then Return New Reply(403, "Forbidden", "Cannot act as " & params("MasqueradeAs"))
        End If
        Return Json(NewTokens(who, ""))
    End Function

    Private Function NewTokens(Who As Caller, RefreshToken As String) As String
        Dim minutes As Double = If(mData("TokenMinutes") Is Nothing, 60, CDbl(mData("TokenMinutes")))
        Dim session As String = Guid.NewGuid.ToString("N")
        Dim expires As Date = Date.UtcNow.AddMinutes(minutes)
        SyncLock mSessions
            If RefreshToken = "" Then
                RefreshToken = Guid.NewGuid.ToString("N")
                mSessions(RefreshToken) = New Session With {.Who = Who, .IsRefresh = True, .Expires = Date.MaxValue}
            End If
            mSessions(session) = New Session With {.Who = Who, .Expires = expires}
        End SyncLock
        Return "{RefreshToken:""" & RefreshToken & """,SessionToken:""" & session & """,TokenExpiry:ISODate(""" & Core.GetISODateString(expires) & """)}"
    End Function

    Private Shared Function DecryptPassword(Encrypted As String, Email As String) As String
        Try
            Dim salt(23) As Byte
            Using key As New Rfc2898DeriveBytes(Email, salt, 2400), rm As New RijndaelManaged
                Dim aesKey() As Byte = key.GetBytes(32)
                Dim iv() As Byte = key.GetBytes(16)
                Using cs As New CryptoStream(New MemoryStream(Convert.FromBase64String(Encrypted)), rm.CreateDecryptor(aesKey, iv), CryptoStreamMode.Read), sr As New StreamReader(cs)
                    Return sr.ReadToEnd
                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A session token, or an API key whose request signature checks out: the signed text is the
    ''' verb, the sorted headers Core signs, the sorted query and the path, as Core.GetAuthHeader makes it.
    ''' </summary>
    Private Function Authenticate(req As HttpListenerRequest, RawUrl As String, UrlParams As List(Of KeyValuePair(Of String, String)), RawLength As Integer, ByRef outReason As String) As Caller
        If req.Headers("Token") IsNot Nothing Then
            Dim s As Session = Nothing
            SyncLock mSessions
                mSessions.TryGetValue(req.Headers("Token"), s)
            End SyncLock
            If s Is Nothing OrElse s.IsRefresh OrElse s.Expires < Date.UtcNow Then
                outReason = "Token is invalid or expired"
                Return Nothing
            End If
            Return s.Who
        End If
        Dim apiKey As String = req.Headers("API_KEY")
        For Each c As JObject In mData("Companies")
            For Each site As JObject In c("Sites")
                If apiKey Is Nothing OrElse CStr(site("APIKey")) <> apiKey Then Continue For
                Dim headers As New List(Of String)
                For Each n As String In {"API_KEY", "Accept-Encoding", "x-api-date", "Content-Encoding", "x-api-ip-passthru", "UploadId", "UploadPartNo", "UploadChecksum"}
                    If req.Headers(n) IsNot Nothing Then headers.Add(n & ": " & If(n.EndsWith("Encoding"), "gzip", req.Headers(n)))
                Next
                headers.Add("Accept: gzip")
                Dim query As List(Of KeyValuePair(Of String, String)) = UrlParams.ToList
                query.Sort(Function(x, y) x.Key.CompareTo(y.Key))
                Dim queryText As String = String.Join(vbLf, query.Select(Function(p) p.Key & "=" & p.Value))
                ' Core signs the Content-Length it sets before writing the body; an unset length signs as -1.
                For Each contentLength As String In {"-1", CStr(RawLength)}
                    Dim signed As List(Of String) = headers.ToList
                    If req.HttpMethod = "POST" Then signed.AddRange({"Content-Type: application/json", "Content-Length: " & contentLength})
                    signed.Sort()
                    Dim text As String = req.HttpMethod & vbLf & String.Join(vbLf, signed) & vbLf & queryText & vbLf & RawUrl
                    Using hmac As New HMACSHA256(Convert.FromBase64String(CStr(site("APISecret"))))
                        If Convert.ToBase64String(hmac.ComputeHash(Encoding.UTF8.GetBytes(text))) = req.Headers("Authorization") Then
                            Return New Caller With {.Company = c, .Site = site}
                        End If
                    End Using
                Next
                outReason = "Signature does not match"
                Return Nothing
            Next
        Next
        outReason = If(apiKey Is Nothing, "No credentials given", "Unknown API key")
        Return Nothing
    End Function
#End Region

#Region "Stored documents"
    ' Parameters that address a record (a numeric id; 0 or less asks for a new one) or name a
    ' document, and those that only shape a read or a reply.
    Private Shared ReadOnly RecordParams As String() = {"Id", "LocationId"}
    Private Shared ReadOnly KeyParams As String() = {"StartDate", "Name", "Week", "Area", "Payrun", "Type"}
    Private Shared ReadOnly Modifiers As String() = {"client", "AuditDesc", "Refresh", "ShiftsOnly", "PayrollOnly", "TwoDatesOnly",
        "IncludeStates", "NET45", "Get_Audit", "GetFirstAvailable", "Fields", "UserType", "EndDate", "Copy", "Create", "Software", "CheckDLLs", "Sites", "StaffDetail", "HRDetail"}
    ' Core classes of endpoints whose name is not the class name (for the ids of new list items).
    Private Shared ReadOnly RootTypes As New Dictionary(Of String, String) From {
        {"LocOpts", "LocationOptions"}, {"Staff", "StaffListItem"}, {"Rosters", "Roster"}, {"Templates", "Roster"},
        {"Rotations", "Roster"}, {"Timesheets", "Timesheet"}, {"Availability", "AvailabilityList"},
        {"LocHols", "PubHols"}, {"GarviDex", "GarviDexSettings"}}
    ' Endpoints that are collections of records, written as a whole through their list class.
    Private Shared ReadOnly ListTypes As New Dictionary(Of String, String) From {{"Staff", "StaffList"}}
    ' Endpoints whose documents are stored by Name and listed as Core's RosterList (of RosterDetail).
    Private Shared ReadOnly NamedLists As String() = {"Templates"}
    ' Endpoints whose reads Core takes as a ResultList.
    Private Shared ReadOnly ResultLists As String() = {"PayGroups", "CustomisedAwards"}

    Private Shared Function IsJson(Value As String) As Boolean
        Return Value IsNot Nothing AndAlso (Value.TrimStart.StartsWith("{") OrElse Value.TrimStart.StartsWith("["))
    End Function

    Private Shared Function IsFlag(Name As String, Value As String) As Boolean
        Return String.Equals(Value, "True", StringComparison.OrdinalIgnoreCase) AndAlso Not Name.EndsWith("Also") AndAlso
            Not Modifiers.Contains(Name, StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>The endpoint's collection; a True flag such as Templates or Batches names a part of it.</summary>
    Private Shared Function CollectionOf(Endpoint As String, Params As Dictionary(Of String, String)) As String
        Dim flags As List(Of String) = Params.Where(Function(p) IsFlag(p.Key, p.Value)).Select(Function(p) p.Key).ToList
        ' What is written with Publish is read back with Published=true.
        If Params.ContainsKey("Publish") AndAlso Not flags.Contains("Published") Then flags.Add("Published")
        Return String.Join(".", {Endpoint}.Concat(flags.OrderBy(Function(n) n)))
    End Function

    Private Shared Function KeyOf(Params As Dictionary(Of String, String)) As String
        Return String.Join("&", KeyParams.Where(Function(k) Params.ContainsKey(k)).Select(Function(k) k & "=" & Params(k)))
    End Function

    Private Shared Function RecordOf(Params As Dictionary(Of String, String)) As String
        Dim n As String = RecordParams.FirstOrDefault(Function(k) Params.ContainsKey(k))
        Return If(n Is Nothing, "", Params(n))
    End Function

    Private Shared Function RootType(Endpoint As String) As Type
        Dim name As String = If(RootTypes.ContainsKey(Endpoint), RootTypes(Endpoint), Endpoint)
        Return GetType(Core).GetNestedType(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
    End Function

    ''' <summary>A record as read back: side parts (%Detail...) only in Staff's own wrapper.</summary>
    Private Function View(Endpoint As String, Doc As JObject, Whole As Boolean) As JObject
        Dim main As JObject = CType(Doc.DeepClone, JObject)
        For Each p As JProperty In main.Properties.Where(Function(x) x.Name.StartsWith("%") OrElse (Endpoint = "Staff" AndAlso x.Name = "Notes")).ToList
            p.Remove()
        Next
        If Not (Whole AndAlso Endpoint = "Staff") Then Return main
        Return New JObject From {{"Staff", main}, {"Detail", If(Doc("%Detail"), New JObject)}, {"HRDetail", If(Doc("%HRDetail"), New JObject)}, {"Notes", If(Doc("Notes"), "")}}
    End Function

    ''' <summary>All records of a collection as {Items:[...]}, else its single document.</summary>
    Private Function ReadWhole(Client As String, Collection As String, Endpoint As String, Who As Caller) As JObject
        Dim keys As List(Of String) = mStore.Keys(Client, Collection)
        If keys.Any(Function(k) IsNumeric(k)) Then
            Return New JObject From {{"Items", New JArray(keys.Where(Function(k) IsNumeric(k)).Select(Function(k) View(Endpoint, mStore.Read(Client, Collection, k), False)))}}
        End If
        Return If(mStore.Read(Client, Collection, "_"), New JObject)
    End Function

    ''' <summary>Access starts as the data file has it: the caller's sites with their keys, and the company's users.</summary>
    Private Function SeedAccess(Who As Caller) As JObject
        Dim sites As New JArray
        For Each s As JObject In Who.Company("Sites")
            If Who.Sites.Contains(CStr(s("Code"))) Then
                sites.Add(New JObject From {{"Site", s("Code")}, {"Name", s("Code")}, {"Server", If(s("Server"), "")}, {"InstallCode", If(s("InstallCode"), "")}, {"APIKey", s("APIKey")}, {"APISecret", s("APISecret")}})
            End If
        Next
        Dim users As New JArray
        For Each u As JObject In Who.Company("Users")
            users.Add(New JObject From {{"Username", u("Email")}, {"Email", u("Email")}, {"IsAdmin", If(u("IsAdmin"), False)}, {"AllowSites", u("Sites").DeepClone}})
        Next
        Dim main As JObject = Who.Company("Sites").OfType(Of JObject).First(Function(s) CStr(s("Code")) = Who.DefaultSite)
        Return New JObject From {{"Users", users}, {"Sites", sites}, {"MainSiteName", main("Description")}}
    End Function

    ''' <summary>Stores each list item as its record (keeping its side parts); drops records no longer listed.</summary>
    Private Sub WriteRecords(Client As String, Collection As String, Items As JArray)
        Dim ids As New List(Of String)
        For Each item As JObject In Items.OfType(Of JObject)
            Dim id As String = MongoJson.KeyText(item("_id"))
            ids.Add(id)
            Dim old As JObject = mStore.Read(Client, Collection, id)
            If old IsNot Nothing Then
                For Each p As JProperty In old.Properties.Where(Function(x) x.Name.StartsWith("%") OrElse x.Name = "Notes")
                    If item(p.Name) Is Nothing Then item(p.Name) = p.Value.DeepClone
                Next
            End If
            mStore.Write(Client, Collection, id, item)
        Next
        For Each k As String In mStore.Keys(Client, Collection).Where(Function(x) IsNumeric(x) AndAlso Not ids.Contains(x))
            mStore.Delete(Client, Collection, k)
        Next
    End Sub

    Private Function Generic(Method As String, Endpoint As String, Client As String, Params As Dictionary(Of String, String), Who As Caller) As Reply
        Dim coll As String = CollectionOf(Endpoint, Params)
        Dim recordId As String = RecordOf(Params)
        Dim key As String = KeyOf(Params)
        ' Access is what one user (or one site's key) may reach; it starts from the data file.
        If Endpoint = "Access" Then
            key = Who.Identity
            If mStore.Read(Client, coll, key) Is Nothing Then mStore.Write(Client, coll, key, SeedAccess(Who))
        End If

        If Method = "GET" Then
            If Params.ContainsKey("Sites") AndAlso Not IsJson(Params("Sites")) Then
                ' One read across several sites: a ResultList of each site's document.
                Dim items As New JArray
                Dim warnings As New JArray
                For Each s As String In Params("Sites").Split(ControlChars.Tab)
                    If Who.Sites.Contains(s) Then items.Add(ReadWhole(s, coll, Endpoint, Who)) Else warnings.Add("No access to " & s)
                Next
                Return Json(MongoJson.Write(New JObject From {{"Warnings", warnings}, {"ReadItem", New JObject From {{"Items", items}}}}))
            End If
            Dim extras As List(Of String) = Params.Where(Function(p) p.Key.EndsWith("Also") AndAlso p.Value.ToLower = "true").Select(Function(p) p.Key.Substring(0, p.Key.Length - 4)).ToList
            If extras.Count > 0 Then
                Dim wrapper As New JObject From {{Endpoint, ReadWhole(Client, coll, Endpoint, Who)}}
                For Each x As String In extras
                    If x = "CustomisedAwards" Then
                        wrapper("CustomisedAward") = If(ReadWhole(Client, x, x, Who)("CustomisedAward"), New JObject)
                    Else
                        wrapper(x) = ReadWhole(Client, x, x, Who)
                    End If
                Next
                Return Json(MongoJson.Write(wrapper))
            End If
            If Params.ContainsKey("GetFirstAvailable") Then recordId = mStore.Keys(Client, coll).FirstOrDefault(Function(k) IsNumeric(k))
            If recordId <> "" Then
                Dim rec As JObject = mStore.Read(Client, coll, recordId)
                If rec Is Nothing Then Return New Reply(404, "Not Found", "No record " & recordId & " in " & coll)
                Return Json(MongoJson.Write(View(Endpoint, rec, True)))
            End If
            If key <> "" Then Return Json(MongoJson.Write(If(mStore.Read(Client, coll, key), New JObject)))
            If NamedLists.Contains(Endpoint) Then
                ' The list read: one RosterDetail a stored document, named by its key, with the
                ' document's own fields that RosterDetail holds.
                Dim items As New JArray
                For Each k As String In mStore.Keys(Client, coll).Where(Function(x) x.StartsWith("Name="))
                    Dim item As New JObject
                    For Each p As JProperty In mStore.Read(Client, coll, k).Properties
                        If GetType(Core.RosterDetail).GetField(p.Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) IsNot Nothing Then item(p.Name) = p.Value
                    Next
                    item("msTemplateName") = k.Substring(5)
                    items.Add(item)
                Next
                Return Json(MongoJson.Write(New JObject From {{"mItems", items}}))
            End If
            Dim whole As JObject = ReadWhole(Client, coll, Endpoint, Who)
            If ResultLists.Contains(Endpoint) Then
                ' These endpoints answer a ResultList, with at least one item.
                whole = New JObject From {{"Warnings", New JArray}, {"ReadItem", New JObject From {{"Items", If(whole("Items"), New JArray(whole))}}}}
            End If
            Return Json(MongoJson.Write(whole))
        End If

        If Method = "DELETE" Then
            If recordId = "" AndAlso key = "" Then
                ' Core names the record to delete under parameters such as Delete or DeleteTemplate.
                recordId = Params.Where(Function(p) p.Key.StartsWith("Delete", StringComparison.OrdinalIgnoreCase) AndAlso IsNumeric(p.Value)).Select(Function(p) p.Value).FirstOrDefault
            End If
            mStore.Delete(Client, coll, If(recordId <> "", recordId, If(key <> "", key, "_")))
            Return Json("{}")
        End If

        ' POST, PUT, PATCH: create, replace or patch the addressed document. Without an id, a
        ' collection of records (Staff) is written as its list, {Items:[...]}, one record per item.
        Dim creating As Boolean = Params.ContainsKey("Create") OrElse (IsNumeric(recordId) AndAlso Val(recordId) <= 0)
        If creating Then recordId = CStr(mStore.NextId(Client, coll))
        Dim listLevel As Boolean = recordId = "" AndAlso key = "" AndAlso (ListTypes.ContainsKey(Endpoint) OrElse mStore.Keys(Client, coll).Any(Function(k) IsNumeric(k)))
        Dim docKey As String = If(recordId <> "", recordId, If(key <> "", key, "_"))
        Dim doc As JObject = If(listLevel, ReadWhole(Client, coll, Endpoint, Who), mStore.Read(Client, coll, docKey))
        If doc Is Nothing Then
            doc = New JObject
            If creating AndAlso Params.ContainsKey("Copy") Then doc = If(mStore.Read(Client, coll, Params("Copy")), doc)
        End If
        If recordId <> "" Then doc("_id") = New JRaw("NumberLong(" & recordId & ")")
        Dim root As Type = RootType(If(listLevel AndAlso ListTypes.ContainsKey(Endpoint), ListTypes(Endpoint), Endpoint))
        For Each p In Params
            If RecordParams.Contains(p.Key) OrElse KeyParams.Contains(p.Key) OrElse (Modifiers.Contains(p.Key) AndAlso p.Key <> "Create") OrElse IsFlag(p.Key, p.Value) Then Continue For
            If p.Key = "Create" AndAlso Not IsJson(p.Value) Then
                doc(If(Endpoint = "LocOpts", "LocationName", "Name")) = p.Value
            ElseIf IsJson(p.Value) Then
                Dim body As JToken = MongoJson.Parse(p.Value)
                If TypeOf body IsNot JObject Then
                    doc(p.Key) = body
                ElseIf p.Key = "Replace" AndAlso listLevel Then
                    ' Replaces the given records only; new ones get an id.
                    For Each item As JObject In If(TryCast(body("Items"), JArray), New JArray).OfType(Of JObject)
                        If item("_id") Is Nothing Then item("_id") = New JRaw("NumberLong(" & mStore.NextId(Client, coll) & ")")
                        Dim old As JToken = CType(doc("Items"), JArray).FirstOrDefault(Function(x) MongoJson.KeyText(x("_id")) = MongoJson.KeyText(item("_id")))
                        If old IsNot Nothing Then old.Remove()
                        CType(doc("Items"), JArray).Add(item)
                    Next
                ElseIf p.Key = "Replace" Then
                    Dim id As JToken = doc("_id")
                    doc = CType(body, JObject)
                    If id IsNot Nothing Then doc("_id") = id
                ElseIf p.Key.StartsWith("Update") AndAlso p.Key.Length > 6 Then
                    Dim part As JObject = If(TryCast(doc("%" & p.Key.Substring(6)), JObject), New JObject)
                    MongoJson.ApplyDiff(part, CType(body, JObject), Nothing)
                    doc("%" & p.Key.Substring(6)) = part
                Else
                    MongoJson.ApplyDiff(doc, CType(body, JObject), root)
                End If
            Else
                doc(p.Key) = p.Value
            End If
        Next
        If listLevel Then
            WriteRecords(Client, coll, If(TryCast(doc("Items"), JArray), New JArray))
            doc = ReadWhole(Client, coll, Endpoint, Who)
        Else
            mStore.Write(Client, coll, docKey, doc)
        End If

        If Params.ContainsKey("Create") Then Return Json(recordId)
        Dim result As New JObject From {{"MongoId", New JRaw("NumberLong(" & If(IsNumeric(recordId), recordId, "0") & ")")}, {"Warnings", New JArray}}
        If Params.ContainsKey("Refresh") Then result("ReadItem") = View(Endpoint, doc, Not listLevel)
        Return Json(MongoJson.Write(result))
    End Function
#End Region

#Region "HR documents"
    ''' <summary>
    ''' Uploads: BeginUpload opens a session, each part (at most 1 MiB, MD5-checked) is posted to
    ''' HRStorageServer, EndUpload joins them. Downloads: blocks of at most 1 MiB from Offset, with
    ''' the whole size in FileBytes and the block's MD5 in FileChecksum.
    ''' </summary>
    Private Function Documents(req As HttpListenerRequest, Endpoint As String, Client As String, Params As Dictionary(Of String, String), Body As Byte()) As Reply
        If Params.ContainsKey("BeginUpload") Then
            Dim up As New Upload With {.Client = Client, .TotalParts = CInt(Params("TotalParts")),
                .Collection = "HRDocuments." & Params("Type") & "." & Params("BeginUpload")}
            up.IsStaffDoc = Params.ContainsKey("Name") OrElse Params.ContainsKey("ReplaceS3GUID")
            up.FileKey = If(Params.ContainsKey("ReplaceS3GUID"), Params("ReplaceS3GUID"), If(Params.ContainsKey("Filename"), Params("Filename"), Guid.NewGuid.ToString("N")))
            Dim id As String = Guid.NewGuid.ToString("N")
            SyncLock mUploads
                mUploads(id) = up
            End SyncLock
            Return Json("{UploadId:""" & id & """}")
        End If

        If Endpoint = "HRStorageServer" AndAlso req.HttpMethod = "POST" Then
            Dim up As Upload = Nothing
            SyncLock mUploads
                mUploads.TryGetValue(If(req.Headers("UploadId"), ""), up)
            End SyncLock
            If up Is Nothing Then Return New Reply(404, "Not Found", "No such upload")
            If Body.Length > CHUNK_BYTES Then Return New Reply(413, "Request Entity Too Large", "A part may hold at most " & CHUNK_BYTES & " bytes")
            If MD5Text(Body) <> req.Headers("UploadChecksum") Then Return New Reply(400, "Bad Request", "Checksum did not match")
            SyncLock up.Parts
                up.Parts(CInt(req.Headers("UploadPartNo"))) = Body
            End SyncLock
            Return Json("")
        End If

        If Params.ContainsKey("EndUpload") Then
            Dim up As Upload = Nothing
            SyncLock mUploads
                If mUploads.TryGetValue(Params("EndUpload"), up) Then mUploads.Remove(Params("EndUpload"))
            End SyncLock
            If up Is Nothing Then Return New Reply(404, "Not Found", "No such upload")
            Using ms As New MemoryStream
                For n As Integer = 1 To up.TotalParts
                    If Not up.Parts.ContainsKey(n) Then Return New Reply(400, "Bad Request", "Part " & n & " was not uploaded")
                    ms.Write(up.Parts(n), 0, up.Parts(n).Length)
                Next
                Directory.CreateDirectory(mStore.Folder(up.Client, up.Collection))
                File.WriteAllBytes(mStore.BinaryFile(up.Client, up.Collection, up.FileKey), ms.ToArray)
            End Using
            Dim meta As JObject = If(mStore.Read(up.Client, up.Collection, up.FileKey), New JObject)
            For Each n As String In {"Name", "Category", "Comment", "OnboardingWFDetails"}
                If Params.ContainsKey(n) Then meta(n) = Params(n)
            Next
            mStore.Write(up.Client, up.Collection, up.FileKey, meta)
            Return Json(If(up.IsStaffDoc, up.FileKey, ""))
        End If

        Dim coll As String = "HRDocuments." & If(Params.ContainsKey("Type"), Params("Type"), "") & "." & If(Params.ContainsKey("Id"), Params("Id"), "")
        If Params.ContainsKey("Delete") Then
            coll = "HRDocuments." & Params("Type") & "." & Params("Delete")
            File.Delete(mStore.BinaryFile(Client, coll, Params("Filename")))
            mStore.Delete(Client, coll, Params("Filename"))
            Return Json("")
        End If

        If Params.ContainsKey("Download") Then
            Dim f As String = mStore.BinaryFile(Client, coll, Params("Download"))
            If Not File.Exists(f) Then Return New Reply(404, "Not Found", "File not found")
            Dim all() As Byte = File.ReadAllBytes(f)
            Dim offset As Integer = If(Params.ContainsKey("Offset"), CInt(Params("Offset")), 0)
            Dim block(Math.Max(0, Math.Min(CHUNK_BYTES, all.Length - offset)) - 1) As Byte
            Array.Copy(all, offset, block, 0, block.Length)
            Dim r As New Reply(200, "OK", "") With {.Body = block}
            r.Headers("FileBytes") = CStr(all.Length)
            r.Headers("FileChecksum") = MD5Text(block)
            Return r
        End If

        ' The documents held for one staff member (HEAD version).
        Dim staffColl As String = "HRDocuments.EMPLOYEE_DOCUMENT." & If(Params.ContainsKey("Id"), Params("Id"), "")
        Return Json(MongoJson.Write(New JObject From {{"Files", New JArray(mStore.Keys(Client, staffColl).Select(Function(k) New JObject From {{"Name", k}}))}}))
    End Function

    Private Shared Function MD5Text(Data As Byte()) As String
        Using md5 As MD5 = MD5.Create
            Return BitConverter.ToString(md5.ComputeHash(Data)).Replace("-", "")
        End Using
    End Function
#End Region

End Class
