Imports System.Text.RegularExpressions

Namespace JSONParser
    Module modMain
        Friend Function DefaultValue(ByVal OfType As JSONValue.Type) As Object
            Select Case OfType
                Case JSONValue.Type.ARRAY
                    Return New JSONArray
                Case JSONValue.Type.BOOLEAN
                    Return CBool(0)
                Case JSONValue.Type.ISO_DATE, JSONValue.Type.TIMESTAMP
                    Return New Date
                Case JSONValue.Type.NUMBER, JSONValue.Type.LONG
                    Return 0
                Case JSONValue.Type.OBJECT
                    ' A missing object yields Nothing, so JPath callers expecting OBJECT must
                    ' check for it.
                    Return Nothing
                Case JSONValue.Type.OBJECT_ID
                    Return ""
                Case Else
                    Return ""
            End Select
        End Function
    End Module

    <Serializable(), System.Reflection.Obfuscation(Exclude:=True, applytomembers:=True)>
    Public Class JSONObject
        Private mItems As New List(Of JSONPair)

        Default Public Property Item(ByVal Index As Integer) As JSONPair
            Get
                Return mItems.Item(Index)
            End Get
            Set(value As JSONPair)
                mItems.Item(Index) = value
            End Set
        End Property

        ' Gets or sets an elements value in the JSONObject
        ' If the element doesn't already exist, it will be automatically added
        Default Public Property Item(ByVal Name As String) As JSONValue
            Get
                For I As Integer = 0 To mItems.Count - 1
                    If mItems(I).Name = Name Then Return mItems(I).Value
                Next
                Return Nothing
            End Get
            Set(value As JSONValue)
                For I As Integer = 0 To mItems.Count - 1
                    If mItems(I).Name = Name Then
                        ' Replaces the whole JSONValue of the first matching pair. Callers holding
                        ' the old JSONValue no longer see changes.
                        mItems(I).Value = value
                        Exit Property
                    End If
                Next
                ' JSON Name doesn't already exist, add the new JSONPair
                mItems.Add(New JSONPair(Name, value))
            End Set
        End Property

        ' Adds a new JSONPair to the JSONObject
        Public Sub Add(ByVal JSONPair As JSONPair)
            ' Duplicate names are not checked. Lookups always act on the first match.
            mItems.Add(JSONPair)
        End Sub

        ' Adds a new JSONValue to the JSONObject using pass by value
        Public Sub Add(ByVal Name As String, ByVal ValueType As JSONValue.Type, ByVal Value As Object)
            mItems.Add(New JSONPair(Name, New JSONValue(ValueType, Value)))
        End Sub

        Public Function JPath(ByVal Path As String, ByVal ExpectedType As JSONValue.Type) As Object
            ' Split the JPath on "/" or "\"
            Dim JPathSplit() As String = Path.Split("/"c, "\"c)
            Dim tJsonValue As Object = Me
            For I As Integer = 0 To JPathSplit.Count - 1
                ' Only plain unsigned digits count as an array index. "-1" or "+1" is looked up as
                ' a name.
                If Regex.IsMatch(JPathSplit(I), "^[0-9]+$") Then
                    If TypeOf tJsonValue Is JSONArray Then
                        ' Digit strings beyond the Integer range throw OverflowException on this
                        ' conversion.
                        Dim intIndex As Integer = JPathSplit(I)
                        Dim intCount As Integer = DirectCast(tJsonValue, JSONArray).Count
                        If intIndex >= intCount Then
                            ' An index equal to or greater than Count throws. For "list/1" on a
                            ' one-element array, the message reads "only contains 1 element at
                            ' position 2".
                            Throw New Exception("JSONArray only contains " & intCount & " element" & If(intCount <> 1, "s", "") & " at position " & I + 1 & " in JPath")
                        Else
                            ' Unwraps the JSONValue so that the next segment sees the raw
                            ' JSONObject, JSONArray or scalar.
                            tJsonValue = DirectCast(tJsonValue, JSONArray).Item(intIndex).Value
                        End If
                    Else
                        Throw New Exception("JSONArray not found at position " & I + 1 & " in JPath")
                    End If
                Else
                    ' Names are resolved by a late-bound GetValue call on whatever the previous
                    ' segment produced, so a name segment only works while the current value is a
                    ' JSONObject.
                    tJsonValue = tJsonValue.GetValue(JPathSplit(I), Nothing)
                    ' A missing name and a name whose stored value is Nothing look the same here.
                    ' Both stop the walk and fall through to the type default.
                    If tJsonValue Is Nothing Then Exit For
                End If
                If I = JPathSplit.Count - 1 Then
                    ' This is the last element in the JPath
                    ' Return this value, converting it if necessary to the specified type
                    Select Case ExpectedType
                        Case JSONValue.Type.NUMBER, JSONValue.Type.LONG
                            ' NUMBER and LONG both come back as Double.
                            Return CDbl(tJsonValue)
                        Case JSONValue.Type.OBJECT
                            Return tJsonValue
                        Case JSONValue.Type.ARRAY
                            Return CType(tJsonValue, JSONArray)
                        Case JSONValue.Type.BOOLEAN
                            Return CBool(tJsonValue)
                        Case JSONValue.Type.ISO_DATE, JSONValue.Type.TIMESTAMP
                            Return CDate(tJsonValue)
                        Case Else
                            Return CStr(tJsonValue)
                    End Select
                End If
            Next
            ' Reached only through Exit For, because the last segment always returns inside the
            ' loop.
            Return DefaultValue(ExpectedType)
        End Function

        ' Finds or creates a value in the JSONObject using the name and data type specified
        ' The DefaultValue is set as the value of a newly created element
        Public Function FindOrCreateValue(ByVal Name As String, ByVal ValueType As JSONValue.Type, Optional ByVal DefaultValue As Object = Nothing) As JSONValue
            For I As Integer = 0 To mItems.Count - 1
                If mItems(I).Name = Name Then
                    ' Returns the JSONValue itself, so changes to it alter this object.
                    Return mItems(I).Value
                End If
            Next
            ' JSON Name doesn't already exist, add the new JSONPair
            mItems.Add(New JSONPair(Name, New JSONValue(ValueType, DefaultValue)))
            Return mItems(mItems.Count - 1).Value
        End Function

        ' Creates or sets an element in the JSONObject to the specified values
        ' If the JSONValue exists it will be overwritten with the new value
        Public Sub CreateOrSetValue(ByVal Name As String, ByVal ValueType As JSONValue.Type, ByVal SetToValue As Object)
            For I As Integer = 0 To mItems.Count - 1
                If mItems(I).Name = Name Then
                    ' Writes into the existing JSONValue, which keeps its old ValueType. The
                    ' ValueType argument is only used when a new pair is created.
                    mItems(I).Value.Value = SetToValue
                    Exit Sub
                End If
            Next
            ' JSON Name doesn't already exist, add the new JSONPair
            mItems.Add(New JSONPair(Name, New JSONValue(ValueType, SetToValue)))
        End Sub

        ' Gets or Creates and returns a value from the JSONObject
        ' If the JSONValue exists, its value is returned else a new JSONValue is created and returned
        Public Function GetOrCreateValue(ByVal Name As String, ByVal ValueType As JSONValue.Type) As Object
            For I As Integer = 0 To mItems.Count - 1
                If mItems(I).Name = Name Then
                    Return mItems(I).Value.Value
                End If
            Next
            ' JSON Name doesn't already exist, add the new JSONPair
            mItems.Add(New JSONPair(Name, New JSONValue(ValueType, DefaultValue(ValueType))))
            Return mItems(mItems.Count - 1).Value.Value
        End Function

        ' Returns the value of a variable in a JSONObject using its Name.
        ' If the variable name does not exist in the JSONObject, the ReturnIfNotFound parameter is returned
        Public Function GetValue(ByVal Name As String, ByVal ReturnIfNotFound As Object) As Object
            For I As Integer = 0 To mItems.Count - 1
                If mItems(I).Name = Name Then
                    Return mItems(I).Value.Value
                End If
            Next
            Return ReturnIfNotFound
        End Function

        ' Removes a value from a JSONObject if a value with the specified name exists
        ' otherwise does nothing.
        Public Sub RemoveValueIfFound(ByVal Name As String)
            ' Scans from the end, so with duplicate names the last one is removed.
            For I As Integer = mItems.Count - 1 To 0 Step -1
                If mItems(I).Name = Name Then mItems.RemoveAt(I) : Exit Sub
            Next
        End Sub

        ' Returns the number of items in the JSONObject
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        ' Returns the JSONObject as a JSON string
        Public Overrides Function ToString() As String
            Dim strReturn As String = "{"

            ' The first item is written without a comma so that separators fall only between
            ' items. An empty object gives "{}".
            If (mItems.Count > 0) Then
                strReturn = strReturn & modJSONParser.ConvertToJSONString(mItems(0))
            End If

            For I As Integer = 1 To mItems.Count - 1
                strReturn = strReturn & "," & modJSONParser.ConvertToJSONString(mItems(I))
            Next
            Return strReturn & "}"
        End Function

    End Class

    <Serializable(), System.Reflection.Obfuscation(Exclude:=True, applytomembers:=True)>
    Public Class JSONPair
        Public Name As String
        Public Value As JSONValue

        Sub New(ByVal Name As String, ByVal Value As JSONValue)
            Me.Name = Name
            Me.Value = Value
        End Sub

        Public Overrides Function ToString() As String
            Return modJSONParser.ConvertToJSONString(Me)
        End Function
    End Class

    <Serializable(), System.Reflection.Obfuscation(Exclude:=True, applytomembers:=True)>
    Public Class JSONArray
        Implements IEnumerable(Of JSONValue)

        Private mItems As New List(Of JSONValue)

        Default Public Property Item(ByVal Index As Integer) As JSONValue
            Get
                Return mItems.Item(Index)
            End Get
            Set(value As JSONValue)
                mItems.Item(Index) = value
            End Set
        End Property

        ' Adds a new JSONValue to the JSONArray
        Public Sub Add(ByVal JSONValue As JSONValue)
            mItems.Add(JSONValue)
        End Sub

        ' Adds an entire JSONArray to the current JSONArray
        Public Sub AddRange(ByVal JSONArray As JSONArray)
            ' Works because JSONArray enumerates its own JSONValue items.
            mItems.AddRange(JSONArray)
        End Sub

        ' Inserts an element at a specific postion in the JSONArray
        Public Sub Insert(ByVal Index As Integer, ByVal JSONValue As JSONValue)
            ' An Index equal to Count appends. A larger Index throws ArgumentOutOfRangeException.
            mItems.Insert(Index, JSONValue)
        End Sub

        ' Removes an element from a specific postion in the JSONArray
        Public Sub RemoveAt(ByVal Index As Integer)
            mItems.RemoveAt(Index)
        End Sub

        ' Returns the number of items in the JSONArray
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        ' Empties the JSONArray
        Public Sub Clear()
            mItems.Clear()
        End Sub

        ' Checks to see if the JSONArray contains an element with the specified value
        Public Function Contains(ByVal Value As Object) As Boolean
            For I As Integer = 0 To mItems.Count - 1
                ' The check runs per element in scan order. A match found before any object
                ' element returns True without throwing.
                If mItems(I).ValueType = JSONValue.Type.OBJECT Then Throw New Exception("Cannot use Contains if the JSONArray contains objects")
                ' Compares with late binding, so a Double 3 matches an Integer 3.
                If mItems(I).Value = Value Then Return True
            Next
            Return False
        End Function

        ' Removes the last element in the JSONArray with the specified value
        Public Sub Remove(ByVal Value As Object)
            For I As Integer = mItems.Count - 1 To 0 Step -1
                ' Scanning from the end, an object element reached before a match throws, even if
                ' a match lies earlier.
                If mItems(I).ValueType = JSONValue.Type.OBJECT Then Throw New Exception("Cannot use Remove if the JSONArray contains objects")
                If mItems(I).Value = Value Then mItems.RemoveAt(I) : Exit Sub
            Next
        End Sub

        ' Returns the JSONArray as a JSON string
        Public Overrides Function ToString() As String
            Dim strReturn As String = "["
            If (mItems.Count > 0) Then
                strReturn = strReturn & modJSONParser.ConvertToJSONString(mItems(0))
            End If
            For I As Integer = 1 To mItems.Count - 1
                strReturn = strReturn & "," & modJSONParser.ConvertToJSONString(mItems(I))
            Next
            Return strReturn & "]"
        End Function

        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of JSONValue) Implements System.Collections.Generic.IEnumerable(Of JSONValue).GetEnumerator
            Return mItems.GetEnumerator
        End Function

        Private Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return mItems.GetEnumerator
        End Function
    End Class

    <Serializable(), System.Reflection.Obfuscation(Exclude:=True, applytomembers:=True)>
    Public Class JSONValue
        Public Enum Type As Integer
            [STRING] ' "This is a String"
            [NUMBER] ' 123.4567890123456
            [OBJECT] ' {a:0,b:"R",c:[e:100],d:false}
            [ARRAY] ' [4,3,2,1]
            [BOOLEAN] ' true
            [OBJECT_ID] ' ObjectId("56bf46722fb2d1c8184864ed")
            [ISO_DATE] ' ISODate("2016-02-14T21:07:44Z")
            [TIMESTAMP] ' Timestamp(0, 1589548576) // used internallly by MongoDB
            [LONG] ' NumberLong("5915341079805952")
        End Enum

        Public ValueType As Type
        Public StringVal As String
        ''' <summary>
        ''' LONG shares this Double field, so whole numbers above 2^53 are not stored exactly.
        ''' </summary>
        Public NumVal As Double
        Public ObjVal As JSONObject
        Public ArrayVal As JSONArray
        Public BoolVal As Boolean
        Public DateVal As Date

        Public Sub New(ByVal ValueType As Type)
            Me.ValueType = ValueType
            Me.Value = Value
        End Sub

        Public Sub New(ByVal ValueType As Type, ByVal Value As Object)
            Me.ValueType = ValueType
            Me.Value = Value    ' Pass by value;
        End Sub

        Public Overrides Function ToString() As String
            Return modJSONParser.ConvertToJSONString(Me.Value)
        End Function

        Public Function JPath(ByVal Path As String, ByVal ExpectedType As JSONValue.Type) As Object
            ' Only object values can be walked. An ARRAY value returns the default for
            ' ExpectedType.
            If ObjVal Is Nothing Then Return DefaultValue(ExpectedType) Else Return ObjVal.JPath(Path, ExpectedType)
        End Function

        Public Property Value As Object
            Get
                ' ValueType selects the single backing field in use. The other fields are ignored,
                ' and BOOLEAN falls under Case Else.
                Select Case Me.ValueType
                    Case Type.STRING, Type.OBJECT_ID
                        Return StringVal
                    Case Type.NUMBER, Type.LONG
                        Return NumVal
                    Case Type.OBJECT
                        Return ObjVal
                    Case Type.ARRAY
                        Return ArrayVal
                    Case Type.ISO_DATE, Type.TIMESTAMP
                        Return DateVal
                    Case Else
                        Return BoolVal
                End Select
            End Get
            Set(value As Object)
                Select Case Me.ValueType
                    Case Type.STRING, Type.OBJECT_ID
                        ' Each assignment converts the Object to the field type, so a value that
                        ' cannot convert, such as "abc" into NUMBER, throws InvalidCastException.
                        StringVal = value
                    Case Type.NUMBER, Type.LONG
                        NumVal = value
                    Case Type.OBJECT
                        ObjVal = value
                    Case Type.ARRAY
                        ArrayVal = value
                    Case Type.ISO_DATE, Type.TIMESTAMP
                        DateVal = value
                    Case Else
                        BoolVal = value
                End Select
            End Set
        End Property
    End Class

End Namespace

Namespace Serializers
    Public Class JSONSerializer

        ''' <summary>
        ''' Dates are written as the day only, so the time of day is lost on a round trip. On
        ''' reading, date strings become DateTime with no time zone conversion.
        ''' </summary>
        Private Shared SerializerSettings As New Newtonsoft.Json.JsonSerializerSettings With {
            .DateFormatString = "yyyy-MM-dd",
            .DateParseHandling = Newtonsoft.Json.DateParseHandling.DateTime,
            .DateTimeZoneHandling = Newtonsoft.Json.DateTimeZoneHandling.Unspecified
        }

        Public Shared Function JSONStringify(Of T)(obj As T) As String
            Return Newtonsoft.Json.JsonConvert.SerializeObject(obj, SerializerSettings)
        End Function

        Public Shared Function JSONObjectify(Of T)(json As String) As T
            Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of T)(json, SerializerSettings)
        End Function
    End Class
End Namespace
