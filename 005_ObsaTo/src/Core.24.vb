' Turns objects into JSON text and carries API calls to the server, converting each reply into the
' requested type. Collections are serialised one item at a time: scalar elements go through
' FormatJSONValueForOutput, and object elements go through SerialiseJSONNode against a blank
' instance of the item's type. The finished array is then passed on together with a blank-object
' array for comparison. Before each API call, POST queries are stamped with the audit description,
' and the body is fetched through either the HTTP helpers (when UseHTTP is set) or GetResponse.
' GetToken fills the session and refresh token fields that later calls rely on.
Imports System.Reflection
Imports System.Text
Partial Public Class Core

#Region "Disk IO"
  ''' <summary>
  ''' Writes a collection member as a JSON array under the member's name. Both the real collection
  ''' and EmptyObject go through the same inner serialiser and are wrapped in brackets. An empty
  ''' collection, or a missing EmptyObject, becomes "[]".
  ''' </summary>
  Private Shared Sub SerialiseJSONCollection(ByVal ForMongoDB As Boolean, ByRef JSON As String, ByVal ToSerialise As Object, ByVal MemberInfo As MemberInfo, ByVal EmptyObject As Object)
    If ToSerialise Is Nothing Then Return
    Dim sJSONEmptyObject As String = ""
    ' Returns the items joined by commas with no brackets, so callers add "[" and "]" themselves.
    Dim sJSONToSerialise As String = SerialiseJSONCollection_Intern(ForMongoDB, ToSerialise)
    'Prepare the empty object for easy comparison
    If EmptyObject IsNot Nothing Then
      sJSONEmptyObject = SerialiseJSONCollection_Intern(ForMongoDB, EmptyObject)
    End If
    AddJSONPairIfChanged(ForMongoDB, JSON, MemberInfo.Name, "[" & sJSONToSerialise & "]", "[" & sJSONEmptyObject & "]")
  End Sub
  Private Shared Function SerialiseJSONCollection_Intern(ByVal ForMongoDB As Boolean, ByVal ToSerialise As Object) As String
    ' The element type decides the path. List(Of Integer) or List(Of String) has one non-Object
    ' type code and takes the scalar path. A list of classes takes the object path.
    Dim GenArguments As Type() = GenericArguments(ToSerialise.GetType)
    Dim HasPrimitiveTypeArg As Boolean = GenArguments.Count = 1 AndAlso Type.GetTypeCode(GenArguments(0)) <> TypeCode.Object
    Dim Buf As String = ""
    ' Count and indexing both go through ICollection, so ToSerialise must support both. Zero items
    ' returns "" before anything else is read.
    Dim itemCount As Integer = TryCast(ToSerialise, ICollection).Count
    If itemCount = 0 Then Return ""
    'Examine the first item in the collection to see what this is
    Dim FirstItemName As String = TryCast(ToSerialise, ICollection)(0).GetType.Name
    'Serialise each item in collection
    Dim EmptyObject As Object = Nothing
    For iItemIndex As Integer = 0 To itemCount - 1
      If HasPrimitiveTypeArg Then
        ' The element type is passed as DeclaredType so that a null string element is written as
        ' "" rather than 0. Example: a List(Of Integer) holding 1 and 2 gives "1,2".
        Buf &= If(Buf = "", "", ",") & FormatJSONValueForOutput(ForMongoDB, TryCast(ToSerialise, ICollection)(iItemIndex), GenArguments(0))
      Else
        Dim SubBuf As String = ""
        Dim Obj As Object = TryCast(ToSerialise, ICollection)(iItemIndex)
        ' A null element adds nothing to SubBuf, so it still appears as "{}" in the array, which
        ' keeps the positions of the other elements.
        If Obj Is Nothing Then
          '.. nothing to do
        Else
          'Only create the empty object if we haven't already done it
          If EmptyObject Is Nothing AndAlso Not HasPrimitiveTypeArg Then
            Try
              ' EmptyObject is built once, from the runtime type of the first non-null item, and
              ' is then reused for every later item. The item type therefore needs a parameterless
              ' constructor.
              EmptyObject = Activator.CreateInstance(Obj.GetType)
            Catch ex As Exception
              ' Wraps the failure with the item's ToString text so that the failing type can be
              ' identified.
              Throw New Exception("Error creating new " & Obj.ToString, ex)
            End Try
          End If
          ' Serialises the item into SubBuf with an empty string array. The item is compared
          ' against EmptyObject.
          SerialiseJSONNode(ForMongoDB, SubBuf, Obj, Obj.GetType, EmptyObject, New String() {})
        End If
        Buf &= If(Buf = "", "", ",") & "{" & SubBuf & "}"
      End If
    Next
    Return Buf
  End Function
  ''' <param name="DeclaredType">The type a null Value was declared as, where the caller knows it: a
  ''' null string is written as "".</param>
  Private Shared Function FormatJSONValueForOutput(ByVal ForMongoDB As Boolean, ByVal Value As Object, Optional ByVal DeclaredType As Type = Nothing) As String
    ' A null Value has no runtime type to test, so only DeclaredType can select the String branch.
    ' Any other null falls through to "0".
    If Value Is Nothing Then
      If TypeOf Value Is Boolean Then
        Return "false"
      ElseIf TypeOf Value Is DateTime OrElse TypeOf Value Is DateTime? Then
        If ForMongoDB Then
          Return "ISODate(""" & GetISODateString(New DateTime(0)) & """)"
        Else
          Return GetDateString(CDate(Value))
        End If
      ElseIf TypeOf Value Is Long AndAlso ForMongoDB Then
        Return "NumberLong(0)"
      ElseIf TypeOf Value Is String OrElse DeclaredType Is GetType(String) Then
        Return """"""
      Else
        Return CStr(0)
      End If
    End If

    ' CStr gives "True" or "False", which is lowercased to the JSON literals.
    If TypeOf Value Is Boolean Then
      Return CStr(Value).ToLower
    ElseIf TypeOf Value Is Long AndAlso ForMongoDB Then
      ' For MongoDB, a Long is wrapped as NumberLong(n) so the shell keeps it as 64-bit. For
      ' example, 5 becomes NumberLong(5).
      Return "NumberLong(" & CStr(Value) & ")"
    ElseIf TypeOf Value Is DateTime OrElse TypeOf Value Is DateTime? Then
      If ForMongoDB Then
        ' For MongoDB, dates are written as ISODate(...) using GetISODateString. Other targets get
        ' the offset form from GetDateString.
        Return "ISODate(""" & GetISODateString(CDate(Value)) & """)"
      Else
        Return GetDateString(CDate(Value))
      End If
    ElseIf TypeOf Value Is String Then
      ' Backslashes are doubled first so that the backslashes added by the later replacements are
      ' not doubled again. For example, a"b becomes a\"b.
      Dim sTemp As String = CStr(Value).Replace("\", "\\")
      sTemp = sTemp.Replace("""", "\""")
      sTemp = sTemp.Replace("/", "\/")
      sTemp = sTemp.Replace(ControlChars.Lf, "\n")
      sTemp = sTemp.Replace(ControlChars.Cr, "\r")
      sTemp = sTemp.Replace(ControlChars.Tab, "\t")
      For i As Integer = sTemp.Count - 1 To 0 Step -1
        If AscW(sTemp(i)) > 255 Then
          sTemp = sTemp.Substring(0, i) & "\u" & AscW(sTemp(i)).ToString("X4") & sTemp.Substring(i + 1)
        End If
      Next
      Return """" & sTemp & """"
    ElseIf TypeOf Value Is Double OrElse TypeOf Value Is Single OrElse TypeOf Value Is Decimal Then
      ' The invariant culture keeps "." as the decimal separator, so 1.5 is never written as
      ' "1,5".
      Return Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)
    Else
      Return CStr(Value)
    End If
  End Function
  ''' <summary>
  ''' Writes the value's own clock time with its UTC offset, in quotes. For example, a local zone
  ''' 5:30 ahead gives Hours 5 and Minutes 30, producing "+05:30".
  ''' </summary>
  Private Shared Function GetDateString(ByVal DateTime As DateTime) As String
    'Date will be in the local time zone. Return a ISO 8601 UTC date
    Dim dtUTC As DateTime = DateTime.ToUniversalTime
    ' Local minus UTC gives the zone offset. A value whose Kind is already Utc converts to itself,
    ' so the difference is zero and the Z form is used.
    Dim tsDiff As TimeSpan = DateTime - dtUTC
    Dim sResult As String = """" & Format(DateTime, "s") & If(DateTime.Millisecond = 0, "", "." & Format(DateTime.Millisecond, "000"))
    If tsDiff.Hours = 0 AndAlso tsDiff.Minutes = 0 Then
      Return sResult & "Z"""
    Else
      ' For negative offsets, Format already supplies the minus sign and the minutes are made
      ' positive. For example, 3:30 behind gives Hours -3 and Minutes -30, producing "-03:30".
      Return sResult & If(tsDiff.Hours >= 0, "+", "") & Format(Math.Truncate(CDec(tsDiff.Hours)), "00") & ":" & Format(Math.Abs(tsDiff.Minutes), "00") & """"
    End If
  End Function
  ''' <summary>
  ''' No time-zone conversion is done here: the value's clock time is written as is, with
  ''' milliseconds when they are non-zero, and marked Z.
  ''' </summary>
  Public Shared Function GetISODateString(ByVal DateTime As DateTime) As String
    Return Format(DateTime, "s") & If(DateTime.Millisecond = 0, "", "." & Format(DateTime.Millisecond, "000")) & "Z"
  End Function
  ''' <summary>
  ''' Finds the element type of a collection. List(Of T) derives straight from Object and yields its
  ''' own T. A class deriving from a generic list yields the base list's arguments, looking up only
  ''' one level.
  ''' </summary>
  Private Shared Function GenericArguments(ByVal ForType As Type) As Type()
    If ForType.BaseType.Name = "Object" Then
      Return ForType.GetGenericArguments
    Else
      Return ForType.BaseType.GetGenericArguments
    End If
  End Function
  ''' <summary>
  ''' True only when the runtime type of val is built from the open generic APIDictionaryList or
  ''' APIOrderedDictionaryList. Null gives False.
  ''' </summary>
  Private Shared Function ValueIsAnAPIDictionaryListType(val As Object) As Boolean
    If val Is Nothing Then Return False
    Dim t As Type = val.GetType
    If Not t.IsGenericType Then
      Return False
    End If
    Dim t2 As Type = t.GetGenericTypeDefinition
    If t2 Is GetType(APIDictionaryList(Of ,)) OrElse
       t2 Is GetType(APIOrderedDictionaryList(Of ,)) Then
      Return True
    End If
    Return False
  End Function
  ''' <summary>
  ''' Applies the same test as ValueIsAnAPIDictionaryListType, but to the field's declared type, so
  ''' it works even when the field's value is null.
  ''' </summary>
  Private Shared Function FieldIsAnAPIDictionaryListType(fi As FieldInfo) As Boolean
    If fi Is Nothing Then Return False
    Dim t As Type = fi.FieldType
    If Not t.IsGenericType Then
      Return False
    End If
    Dim t2 As Type = t.GetGenericTypeDefinition
    If t2 Is GetType(APIDictionaryList(Of ,)) OrElse
       t2 Is GetType(APIOrderedDictionaryList(Of ,)) Then
      Return True
    End If
    Return False
  End Function
#End Region

#Region "HTTP Interface"
  ' This is the routing server
  Public ReadOnly Property HasMFAToken As Boolean
    Get
      ' Only checks that a token is stored. The expiry held in mtMFATokenExpiresAt is not
      ' consulted here.
      Return msMFAToken <> ""
    End Get
  End Property
  ''' <summary>
  ''' An explicit URL takes priority over isTest. With neither given, ROUTING_SERVER keeps its
  ''' current value.
  ''' </summary>
  Public Sub SetRoutingServer(isTest As Boolean, Optional bridatoAPIUrl As String = "")
    If bridatoAPIUrl <> "" Then
      ROUTING_SERVER = bridatoAPIUrl
    ElseIf isTest Then
      RouteToTestingServer()
    End If
  End Sub
  Public Sub RouteToTestingServer()
    ROUTING_SERVER = ROUTING_SERVER_TEST
  End Sub
  Public Function GetUserType() As UserType
    Return mUserType
  End Function
  Public Sub SetMFAToken(MFAToken As String, UTCExpiresAt As DateTime)
    msMFAToken = MFAToken
    ' The expiry is stored in local time, in line with mtTokenExpiresAt in GetToken.
    mtMFATokenExpiresAt = UTCExpiresAt.ToLocalTime
  End Sub
  ''' <summary>
  ''' Generic version for types with a constructor. The response is converted by ConvertToObject,
  ''' which fills outToChange as well as returning outOrig. For strings, both outputs receive the
  ''' same converted text.
  ''' </summary>
  Private Function SendHTTPAPIQuery(Of objType As New)(ByVal RequestType As RequestType, ByVal AuditDescription As String, ByVal Client As String, ByVal EndPoint As String, ByRef outOrig As objType, ByRef outToChange As objType, ByVal Query As Query, ByRef outError As String, Optional ByRef outResponse As String = "") As Boolean
    If RequestType = RequestType.POST Then
      For i As Integer = 0 To Query.Parameters.Count - 1
        ' The audit parameter is added to the caller's Query object itself. Sending the same Query
        ' as a second POST therefore throws here.
        If Query.Parameters(i).Name = AUDIT_DESCRIPTION Then Throw New Exception("Query parameter name 'AuditDesc is reserved by the system")
      Next

      Query.Parameters.Add(New QueryParameter(AUDIT_DESCRIPTION, AuditDescription))
    End If
    If GetHTTPResponse(RequestType, EndPoint, Client, Query, outResponse) Then
      Try
        If GetType(objType) Is GetType(String) Then
          outOrig = CType(CTypeDynamic(outResponse, GetType(objType)), objType)
          outToChange = outOrig
        Else
          outOrig = ConvertToObject(Of objType)(outResponse, outToChange)
        End If
        Return True
      Catch ex As Exception
        outError = ex.Message
        Return False
      End Try
    End If

    ' When the request fails, the response text doubles as the error message.
    outError = outResponse
    Return False
  End Function
  ''' <summary>
  ''' Same flow as the version above but with a single result. Non-string types go through
  ''' JSONDeserialise, and there is no constructor constraint.
  ''' </summary>
  Private Function SendHTTPAPIQuery(Of objType)(ByVal RequestType As RequestType, ByVal AuditDescription As String, ByVal Client As String, ByVal EndPoint As String, ByRef outResult As objType, ByVal Query As Query, ByRef outError As String, Optional ByRef outResponse As String = "") As Boolean
    If RequestType = RequestType.POST Then
      For i As Integer = 0 To Query.Parameters.Count - 1
        If Query.Parameters(i).Name = AUDIT_DESCRIPTION Then Throw New Exception("Query parameter name 'AuditDesc is reserved by the system")
      Next

      Query.Parameters.Add(New QueryParameter(AUDIT_DESCRIPTION, AuditDescription))
    End If
    If GetHTTPResponse(RequestType, EndPoint, Client, Query, outResponse) Then
      Try
        If GetType(objType) Is GetType(String) Then
          outResult = CType(CTypeDynamic(outResponse, GetType(objType)), objType)
        Else
          outResult = JSONDeserialise(Of objType)(outResponse)
        End If

        Return True
      Catch ex As Exception
        outError = ex.Message
        Return False
      End Try
    End If

    outError = outResponse
    Return False
  End Function
  ''' <summary>
  ''' Single-result version for types with a constructor, converted through the one-argument
  ''' ConvertToObject.
  ''' </summary>
  Private Function SendHTTPAPIQueryFaster(Of objType As New)(ByVal RequestType As RequestType, ByVal AuditDescription As String, ByVal Client As String, ByVal EndPoint As String, ByRef outResult As objType, ByVal Query As Query, ByRef outError As String, Optional ByRef outResponse As String = "") As Boolean
    If RequestType = RequestType.POST Then
      For i As Integer = 0 To Query.Parameters.Count - 1
        If Query.Parameters(i).Name = AUDIT_DESCRIPTION Then Throw New Exception("Query parameter name 'AuditDesc is reserved by the system")
      Next
      Query.Parameters.Add(New QueryParameter(AUDIT_DESCRIPTION, AuditDescription))
    End If
    If GetHTTPResponse(RequestType, EndPoint, Client, Query, outResponse) Then
      Try
        If GetType(objType) Is GetType(String) Then
          outResult = CType(CTypeDynamic(outResponse, GetType(objType)), objType)
        Else
          outResult = ConvertToObject(Of objType)(outResponse)
        End If

        Return True
      Catch ex As Exception
        outError = ex.Message
        Return False
      End Try
    End If

    outError = outResponse
    Return False
  End Function
  ''' <summary>
  ''' With GetRefreshTokenAsWell set, logs in by email (adding MasqueradeAs when set) and replaces
  ''' the refresh token too. Otherwise it swaps the stored refresh token for a new session token, so
  ''' a full login must have run before this path.
  ''' </summary>
  Private Function GetToken(ByVal GetRefreshTokenAsWell As Boolean, ByRef outError As String) As Boolean
    Dim Query As Query
    If GetRefreshTokenAsWell Then
      Query = New Query({"Email", msEmail})
      If msMasqueradeAsEmail <> "" Then
        Query.Parameters.Add(New QueryParameter("MasqueradeAs", msMasqueradeAsEmail))
      End If
    Else
      Query = New Query({"Refresh", msRefreshToken})
    End If

    ' GetResponse writes the body into outError, so on success outError holds the token JSON that
    ' is parsed next. On failure it holds whatever GetResponse left there.
    If GetResponse(GetRefreshTokenAsWell, Not GetRefreshTokenAsWell, RequestType.GET, "Auth", "", Query, outError, Nothing, False, Nothing) Then
      Try
        Dim tr As TokenResult = JSONDeserialise(Of TokenResult)(outError)
        If GetRefreshTokenAsWell Then
          msRefreshToken = tr.RefreshToken
        End If

        ' The session token and its expiry are always replaced. The refresh token changes only on
        ' the full login path above.
        msSessionToken = tr.SessionToken
        mtTokenExpiresAt = tr.TokenExpiry.ToLocalTime
        Return True
      Catch ex As Exception
        outError = ex.Message
        Return False
      End Try
    End If
    Return False
  End Function
  ''' <summary>
  ''' Public entry point for calls that need both an untouched copy and an editable copy of the
  ''' result. With UseHTTP set, the whole call is handed to SendHTTPAPIQuery, and outResponseHeaders
  ''' is not filled.
  ''' </summary>
  Public Function SendAPIQuery(Of objType As New)(ByVal RequestType As RequestType, ByVal AuditDescription As String, ByVal Client As String, ByVal EndPoint As String, ByRef outOrig As objType, ByRef outToChange As objType, ByVal Query As Query, ByRef outError As String, Optional ByRef outResponse As String = "", Optional ByRef outResponseHeaders As List(Of String) = Nothing) As Boolean
    If UseHTTP Then
      Return SendHTTPAPIQuery(RequestType, AuditDescription, Client, EndPoint, outOrig, outToChange, Query, outError, outResponse)
    End If
    If RequestType = RequestType.POST Then
      For i As Integer = 0 To Query.Parameters.Count - 1
        If Query.Parameters(i).Name = AUDIT_DESCRIPTION Then Throw New Exception("Query parameter name 'AuditDesc is reserved by the system")
      Next
      Query.Parameters.Add(New QueryParameter(AUDIT_DESCRIPTION, AuditDescription))
    End If
    If GetResponse(False, False, RequestType, EndPoint, Client, Query, outResponse, outResponseHeaders, False, Nothing) Then
      Try
        ' Any type whose type code is not Object (String, Integer, Boolean and so on) is converted
        ' from the raw body. For example, "42" becomes 42 for an Integer. Class types are parsed
        ' by ConvertToObject.
        If Type.GetTypeCode(GetType(objType)) = TypeCode.Object Then
          outOrig = ConvertToObject(Of objType)(outResponse, outToChange)
        Else
          outOrig = CType(CTypeDynamic(outResponse, GetType(objType)), objType)
          outToChange = outOrig
        End If
        Return True
      Catch ex As Exception
        outError = ex.Message
        Return False
      End Try
    Else
      outResponse.Split(New [Char]() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
      outError = outResponse
      Return False
    End If

  End Function
  ''' <summary>
  ''' Single-result version of the public call. Class types are parsed with JSONDeserialise. When
  ''' UseHTTP is set, only a String result skips JSON parsing, so other scalar types follow that
  ''' route's JSON path.
  ''' </summary>
  Public Function SendAPIQuery(Of objType)(ByVal RequestType As RequestType, ByVal AuditDescription As String, ByVal Client As String, ByVal EndPoint As String, ByRef outResult As objType, ByVal Query As Query, ByRef outError As String, Optional ByRef outResponse As String = "", Optional ByVal ExtraHeaders As List(Of String) = Nothing, Optional ByRef outResponseHeaders As List(Of String) = Nothing) As Boolean
    If UseHTTP Then
      Return SendHTTPAPIQuery(RequestType, AuditDescription, Client, EndPoint, outResult, Query, outError, outResponse)
    End If
    If RequestType = RequestType.POST Then
      For i As Integer = 0 To Query.Parameters.Count - 1
        If Query.Parameters(i).Name = AUDIT_DESCRIPTION Then Throw New Exception("Query parameter name 'AuditDesc is reserved by the system")
      Next
      Query.Parameters.Add(New QueryParameter(AUDIT_DESCRIPTION, AuditDescription))
    End If
    If GetResponse(False, False, RequestType, EndPoint, Client, Query, outResponse, outResponseHeaders, False, Nothing) Then
      Try
        If Type.GetTypeCode(GetType(objType)) = TypeCode.Object Then
          outResult = JSONDeserialise(Of objType)(outResponse)
        Else
          outResult = CType(CTypeDynamic(outResponse, GetType(objType)), objType)
        End If

        Return True
      Catch ex As Exception
        outError = ex.Message
        Return False
      End Try
    Else
      outResponse.Split(New [Char]() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
      outError = outResponse
      Return False
    End If

  End Function
  ''' <summary>
  ''' Requires a constructor. In this direct path the body still goes through JSONDeserialise, while
  ''' the UseHTTP route uses ConvertToObject.
  ''' </summary>
  Public Function SendAPIQueryFaster(Of objType As New)(ByVal RequestType As RequestType, ByVal AuditDescription As String, ByVal Client As String, ByVal EndPoint As String, ByRef outResult As objType, ByVal Query As Query, ByRef outError As String, Optional ByRef outResponse As String = "", Optional ByVal ExtraHeaders As List(Of String) = Nothing, Optional ByRef outResponseHeaders As List(Of String) = Nothing) As Boolean
    If UseHTTP Then
      Return SendHTTPAPIQueryFaster(RequestType, AuditDescription, Client, EndPoint, outResult, Query, outError, outResponse)
    End If
    If RequestType = RequestType.POST Then
      For i As Integer = 0 To Query.Parameters.Count - 1
        If Query.Parameters(i).Name = AUDIT_DESCRIPTION Then Throw New Exception("Query parameter name 'AuditDesc is reserved by the system")
      Next
      Query.Parameters.Add(New QueryParameter(AUDIT_DESCRIPTION, AuditDescription))
    End If
    If GetResponse(False, False, RequestType, EndPoint, Client, Query, outResponse, outResponseHeaders, False, Nothing) Then
      Try
        If Type.GetTypeCode(GetType(objType)) = TypeCode.Object Then
          outResult = JSONDeserialise(Of objType)(outResponse)
        Else
          outResult = CType(CTypeDynamic(outResponse, GetType(objType)), objType)
        End If

        Return True
      Catch ex As Exception
        outError = ex.Message
        Return False
      End Try
    Else
      outResponse.Split(New [Char]() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
      outError = outResponse
      Return False
    End If

  End Function
  ''' <summary>
  ''' Sends a raw byte body instead of query parameters. CompressRawData and ExtraHeaders are handed
  ''' to GetResponseToRawData, and no audit description is added. A String result receives the
  ''' response text, and any other type is parsed as JSON.
  ''' </summary>
  Private Function SendAPIRawQuery(Of objType)(ByVal Client As String, ByVal EndPoint As String, ByRef outResult As objType, ByVal RawData As Byte(), ByVal CompressRawData As Boolean, ByRef outError As String, Optional ByRef outResponse As String = "", Optional ByVal ExtraHeaders As List(Of String) = Nothing, Optional ByRef outResponseHeaders As List(Of String) = Nothing) As Boolean
    If GetResponseToRawData(EndPoint, Client, RawData, CompressRawData, ExtraHeaders, outResponse, outResponseHeaders) Then
      Try
        If GetType(objType) Is GetType(String) Then
          outResult = CType(CTypeDynamic(outResponse, GetType(objType)), objType)
        Else
          outResult = JSONDeserialise(Of objType)(outResponse)
        End If

        Return True
      Catch ex As Exception
        outError = ex.Message
        Return False
      End Try
    Else
      outError = outResponse
      Return False
    End If
  End Function


#End Region


End Class
