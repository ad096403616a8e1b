' Fills an object graph by reflection from a parsed JSON tree, steered by a flat schema that maps
' backslash-joined paths to FieldInfo entries. GetNodeSchema and DoGetNodeSchema walk a type's
' fields, immediate base type first, and register one path per field plus nested paths for the
' elements of ID lists, dictionary-like fields, arrays, collections and embedded classes.
' DeserialiseJSONNodeTree then walks the JSON members, builds the same kind of path for each name,
' looks it up in the schema, and assigns or recurses according to the field's type. Both sides
' must build identical path strings for a member to land in its field. The Extract functions
' separately pull string, number, date and object text out of raw JSON by scanning indexes.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Bson
Imports ObsaTo.JSONParser

Partial Public Class Core

#Region "JSON Deserialisation"

  ' MUCH more efficient. Came up with this after writing existing
  ' parser. It basically works the same way a xml document parser
  ' would work - parsing the complete contents of the string into a
  ' tree structure before deserialising the objects. Not only does
  ' this have the benefit that the entire term of the string is checked
  ' for matching braces etc. Existing parser was OK, but needed further
  ' work to check matching terms, and has a few bugs with some JSON.
  Private Shared Sub DeserialiseJSONNodeTree(ByRef Path As String,
                                             ByRef outObject As Object,
                                             ByVal Schema As clsSchema,
                                             ByVal JSONObject As JSONParser.JSONObject)

    ' A Nothing tree leaves outObject untouched. Each member name is appended to Path with a
    ' backslash, for example Path "Root" and member "Name" give "Root\Name", which must equal a
    ' path registered by DoGetNodeSchema.
    If JSONObject IsNot Nothing Then
      For i As Integer = 0 To JSONObject.Count - 1
        Dim NodePath As String = Path & "\" & JSONObject(i).Name

        'Try to identify if item is in the list, if not then the schema may have changed.
        Dim FieldItem As Integer = Schema.IndexOf(NodePath)
        ' -1 means the schema has no entry for this path, so the JSON member is skipped without
        ' error.
        If FieldItem <> -1 Then
          If Schema(FieldItem).FieldInfo Is Nothing Then
            'Schema has changed. Field is no longer present in class. Do nothing with field as it
            'is no longer important.
          Else
            With Schema(FieldItem).FieldInfo
              ' TypeCode.Object covers every non-primitive field: dictionary-like types, ID lists,
              ' arrays, collections, embedded classes and Nullable fields. Primitives, strings and
              ' dates fall to Case Else.
              Select Case Type.GetTypeCode(.FieldType)
                Case TypeCode.Object

                  ' Dictionary-like branch. The JSON value is expected to be an array, one element
                  ' per entry. The first generic type is used as the key and the second as the
                  ' item.
                  If FieldIsAnAPIDictionaryListType(Schema(FieldItem).FieldInfo) Then
                    ' Dictionary/List type field
                    Dim StringKeyField As String = GetKeyFieldName(Schema(FieldItem).FieldInfo)

                    Dim ValueType As Type = GenericArguments(.FieldType)(0)
                    Dim ValueClassConstructor As ConstructorInfo = Nothing

                    ' The key constructor is looked up once, outside the loop, and only for object
                    ' keys. Primitive keys are read straight from the JSON.
                    If Type.GetTypeCode(ValueType) = TypeCode.Object Then
                      ValueClassConstructor = GenericArguments(.FieldType)(0).GetConstructor(System.Type.EmptyTypes)
                    End If

                    Dim KeyFieldObject As Object = Nothing

                    Dim ItemCollectionType As Type = GenericArguments(.FieldType)(1)
                    Dim ItemConstructor As ConstructorInfo = Nothing
                    ' The interface is found by its non-generic name, so only types exposing the
                    ' non-generic ICollection count as collection items.
                    Dim ItemIsCollection As Boolean = ItemCollectionType.GetInterface("ICollection") IsNot Nothing

                    Dim ItemClassConstructor As ConstructorInfo = Nothing
                    Dim ItemItemClassSerialised As Boolean = False
                    If Type.GetTypeCode(ItemCollectionType) = TypeCode.Object Then
                      ItemConstructor = ItemCollectionType.GetConstructor(System.Type.EmptyTypes)
                      If ItemIsCollection Then
                        ' For a collection item, its first generic argument is the element type.
                        ' ItemItemClassSerialised records whether elements need their own object
                        ' and recursion, or are stored as raw values.
                        ItemClassConstructor = ItemCollectionType.GetGenericArguments()(0).GetConstructor(System.Type.EmptyTypes)

                        'Check the type of items in collection.
                        ItemItemClassSerialised = (Type.GetTypeCode(ItemCollectionType.GetGenericArguments(0)) = TypeCode.Object)

                      End If
                    End If
                    Dim ItemClass As Object = Nothing

                    ' Object keys are built from the value of the entry's first member. They are
                    ' deserialised under NodePath\KeyType\StringKeyField, the path DoGetNodeSchema
                    ' registers for dictionary keys. Primitive keys are read from the member named
                    ' StringKeyField.
                    For Ind As Integer = 0 To JSONObject(i).Value.ArrayVal.Count - 1
                      If Type.GetTypeCode(ValueType) = TypeCode.Object Then
                        If ValueClassConstructor Is Nothing Then
                          ' The exception is raised only when an entry actually needs a key
                          ' object, so an empty JSON array never reaches it.
                          Throw New Exception("Unable to deserialise class '" & ValueType.Name & "' as it does not have a parameterless constructor.")
                        End If

                        KeyFieldObject = ValueClassConstructor.Invoke({})

                        DeserialiseJSONNodeTree(NodePath & "\" & ValueType.Name & "\" & StringKeyField, KeyFieldObject, Schema, JSONObject(i).Value.ArrayVal(Ind).ObjVal.Item(0).Value.ObjVal)
                      Else
                        KeyFieldObject = JSONObject(i).Value.ArrayVal(Ind).ObjVal.Item(StringKeyField)
                        ' A missing key member leaves KeyFieldObject as Nothing, and the whole
                        ' entry is then skipped.
                        If KeyFieldObject IsNot Nothing Then KeyFieldObject = KeyFieldObject.Value
                      End If

                      'If key is valid then deserialise the object / value.
                      If KeyFieldObject IsNot Nothing Then

                        If Type.GetTypeCode(ItemCollectionType) = TypeCode.Object Then
                          If ItemConstructor Is Nothing Then
                            Throw New Exception("Unable to deserialise class '" & ItemCollectionType.Name & "' as it does not have a parameterless constructor.")
                          End If

                          ' A fresh item instance is made for every entry, so entries never share
                          ' an object.
                          ItemClass = ItemConstructor.Invoke({})

                          If ItemIsCollection Then

                            If ItemItemClassSerialised Then
                              If ItemClassConstructor Is Nothing Then
                                Throw New Exception("Unable to deserialise class '" & ItemCollectionType.GetGenericArguments(0).Name & "' as it does not have a parameterless constructor.")
                              End If
                              ' Elements come from the entry's "Items" member. If it is absent,
                              ' the supplied empty JSONArray is used and the collection stays
                              ' empty. The path NodePath\ItemType\Items matches what the schema
                              ' registers for collection items.
                              With CType(JSONObject(i).Value.ArrayVal(Ind).ObjVal.GetValue("Items", New JSONArray), JSONArray)
                                'object should be an array of objects.
                                For IndCol As Integer = 0 To .Count - 1

                                  Dim ItemItemClass As Object = ItemClassConstructor.Invoke({})

                                  DeserialiseJSONNodeTree(NodePath & "\" & ItemCollectionType.Name & "\Items", ItemItemClass, Schema, .Item(IndCol).ObjVal)
                                  ' ItemClass is typed Object, so Add is resolved at run time
                                  ' through late binding.
                                  ItemClass.Add(ItemItemClass)
                                Next
                              End With
                            Else
                              With CType(JSONObject(i).Value.ArrayVal(Ind).ObjVal.GetValue("Items", New JSONArray), JSONArray)
                                'object should be an array of objects.
                                For IndCol As Integer = 0 To .Count - 1
                                  ItemClass.Add(.Item(IndCol).Value)
                                Next
                              End With
                            End If

                          Else
                            ' A non-collection object item is filled from the entry object itself
                            ' under NodePath\ItemTypeName, the path registered for non-collection
                            ' dictionary items.
                            DeserialiseJSONNodeTree(NodePath & "\" & ItemCollectionType.Name, ItemClass, Schema, JSONObject(i).Value.ArrayVal(Ind).ObjVal)
                          End If
                        Else

                          ' A primitive item comes from the entry's "Value" member. When that
                          ' member is absent a default is used: DateTime gets New Date, String
                          ' gets an empty string, and other types get 0.
                          If JSONObject(i).Value.ArrayVal(Ind).Value("Value") Is Nothing Then
                            Select Case Type.GetTypeCode(ItemCollectionType)
                              Case TypeCode.Object : ItemClass = Nothing
                              Case TypeCode.DateTime : ItemClass = New Date
                              Case TypeCode.String : ItemClass = ""
                              Case Else : ItemClass = 0
                            End Select
                          Else
                            ItemClass = JSONObject(i).Value.ArrayVal(Ind).Value("Value").Value
                          End If

                        End If
                        ' The dictionary is neither created nor cleared here; the field must
                        ' already hold an instance. The item is stored through its late-bound
                        ' default indexer, keyed by KeyFieldObject.
                        .GetValue(outObject)(KeyFieldObject) = ItemClass
                      End If
                    Next

                  ' ID-list branch. The JSON value is an object holding "mlNextAPI_ID" and a
                  ' "Values" array.
                  ElseIf .FieldType.BaseType Is GetType(APIIDList) Then

                    Dim ValueType As TypeCode = Type.GetTypeCode(.FieldType.GetGenericArguments(0).GetType)
                    Dim ValueClassConstructor As ConstructorInfo = Nothing
                    Dim ValueClassName As String = ""

                    If ValueType = TypeCode.Object Then
                      ValueClassConstructor = .FieldType.GetGenericArguments(0).GetConstructor(System.Type.EmptyTypes)
                      ValueClassName = .FieldType.GetGenericArguments(0).Name
                    End If

                    Dim ItemArray As ICollection = .GetValue(outObject)

                    ' The counter is written directly into the private mlNextAPI_ID field declared
                    ' on the list's base type, converted from the JSON number to Long.
                    Dim NextAPI_ID As Object = JSONObject(i).Value.Value("mlNextAPI_ID")
                    If NextAPI_ID IsNot Nothing Then

                      'Add a mlNextAPI_ID parameter
                      'This is used to maintain ID uniquness after a synchronisation.
                      Schema(FieldItem).FieldInfo.FieldType.BaseType.GetField("mlNextAPI_ID", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(ItemArray, CLng(NextAPI_ID.NumVal))
                    End If

                    ' A missing "Values" member leaves ValuesArray as Nothing, so no items are
                    ' added. Existing list contents are never cleared here; new items are
                    ' appended.
                    Dim Values As Object = JSONObject(i).Value.Value("Values")
                    Dim ValuesArray As JSONParser.JSONArray = Nothing
                    If Values IsNot Nothing Then
                      ValuesArray = Values.arrayval
                    End If

                    If ValuesArray IsNot Nothing Then
                      For Item As Integer = 0 To ValuesArray.Count - 1

                        If ValueType = TypeCode.Object Then
                          If ValueClassConstructor Is Nothing Then
                            Throw New Exception("Unable to deserialise class '" & ValueClassName & "' as it does not have a parameterless constructor.")
                          End If

                          Dim ItemClass As Object = ValueClassConstructor.Invoke({})
                          ' The new item is added to the list before being filled. The list holds
                          ' the same reference, so the recursive call completes it in place.
                          .GetValue(outObject).Add(ItemClass)

                          DeserialiseJSONNodeTree(NodePath & "\" & ValueClassName, ItemClass, Schema, ValuesArray(Item).ObjVal)
                        Else
                          'Straight value
                          .GetValue(outObject).Add(ValuesArray(Item).Value)
                        End If
                      Next
                    End If

                    ' The whole JSON object is then passed back in at NodePath. Any member with a
                    ' registered path, such as NodePath\mlNextAPI_ID, is therefore applied through
                    ' the schema, and SetValue writes the same list reference back.
                    Dim ListClass As Object = .GetValue(outObject)
                    DeserialiseJSONNodeTree(NodePath, ListClass, Schema, JSONObject(i).Value.ObjVal)
                    .SetValue(outObject, ListClass)

                  ' Array branch. The JSON value must be an array, and its length decides the size
                  ' of the field's array.
                  ElseIf .FieldType.IsArray Then

                    Dim ValueType As TypeCode = Type.GetTypeCode(.FieldType.GetElementType)
                    Dim ValueClassConstructor As ConstructorInfo = Nothing
                    Dim ValueClassName As String = ""

                    If ValueType = TypeCode.Object Then
                      ValueClassConstructor = .FieldType.GetElementType.GetConstructor(System.Type.EmptyTypes)
                      ' The last two characters are dropped from the array type name, so
                      ' "Widget[]" gives "Widget". This matches the element type name
                      ' DoGetNodeSchema uses for array paths.
                      ValueClassName = .FieldType.Name.Substring(0, .FieldType.Name.Length - 2)
                    End If

                    ' The existing array is reused and overwritten in place when its length
                    ' matches. Otherwise a new array is built: a field holding 3 elements with a
                    ' 5-element JSON array gets a new 5-element array.
                    If .GetValue(outObject) Is Nothing OrElse .GetValue(outObject).Length <> JSONObject(i).Value.ArrayVal.Count Then
                      ' The array type's constructor takes the length as its single Integer
                      ' argument.
                      Dim ItemArray As Object = .FieldType.GetConstructor(New Type() {GetType(Integer)}).Invoke(New Object() {JSONObject(i).Value.ArrayVal.Count})

                      .SetValue(outObject, ItemArray)
                    End If

                    For Ind As Integer = 0 To JSONObject(i).Value.ArrayVal.Count - 1
                      'Deserialize object within array.
                      If ValueType = TypeCode.Object Then
                        If ValueClassConstructor Is Nothing Then
                          Throw New Exception("Unable to deserialise class '" & ValueClassName & "' as it does not have a parameterless constructor.")
                        End If
                        Dim ItemClass As Object = ValueClassConstructor.Invoke({})
                        ' The element is stored before it is filled, so the recursive call
                        ' completes the object already held in the array.
                        .GetValue(outObject)(Ind) = ItemClass
                        DeserialiseJSONNodeTree(NodePath & "\" & ValueClassName, ItemClass, Schema, JSONObject(i).Value.ArrayVal(Ind).ObjVal)
                      Else
                        'Straight value
                        .GetValue(outObject)(Ind) = JSONObject(i).Value.ArrayVal(Ind).Value
                      End If
                    Next

                  ' Collection branch: types exposing the non-generic ICollection or
                  ' IAPIUnorderedUniqueList. Unlike dictionaries, the JSON replaces the contents
                  ' rather than merging into them.
                  ElseIf .FieldType.GetInterface("ICollection") IsNot Nothing OrElse .FieldType.GetInterface("IAPIUnorderedUniqueList") IsNot Nothing Then
                    ' Collections i.e. Arrays, Generic classes that implement ICollection(List, Collection, etc)
                    'clear list if it exists then add the items of the array.

                    Dim ValueType As TypeCode = Type.GetTypeCode(GenericArguments(.FieldType)(0))
                    Dim ValueClassConstructor As ConstructorInfo = Nothing
                    Dim ValueClassName As String = ""

                    If ValueType = TypeCode.Object Then
                      ValueClassConstructor = GenericArguments(.FieldType)(0).GetConstructor(System.Type.EmptyTypes)


                      ' A non-generic subclass has no generic arguments of its own, so the base
                      ' type's are used. For a class inheriting List(Of Bar) this gives "Bar".
                      Dim Types As Type() = .FieldType.GetGenericArguments()
                      If Types.Count = 0 Then

                        Types = .FieldType.BaseType.GetGenericArguments()

                      End If

                      ValueClassName = Types(0).Name

                    End If

                    ' A Nothing field gets a new instance from its parameterless constructor. An
                    ' existing collection is cleared first, so only the JSON items remain
                    ' afterwards.
                    If .GetValue(outObject) Is Nothing Then
                      'proceed to create the list object.
                      Dim ConstructorToInvoke As ConstructorInfo = Schema(FieldItem).FieldInfo.FieldType.GetConstructor(System.Type.EmptyTypes)
                      If ConstructorToInvoke Is Nothing Then
                        'error
                        Throw New Exception("Unable to deserialise class '" & NodePath & "' as it does not have a parameterless constructor.")
                      Else
                        .SetValue(outObject, ConstructorToInvoke.Invoke({}))
                      End If
                    Else
                      .GetValue(outObject).Clear()

                    End If

                    Dim ItemsArray As JSONParser.JSONArray = JSONObject(i).Value.ArrayVal
                    ' The JSON value must be an array. Object elements are added before recursion
                    ' so they are filled in place; other elements are added as their raw JSON
                    ' value.
                    For Item As Integer = 0 To ItemsArray.Count - 1
                      If ValueType = TypeCode.Object Then
                        If ValueClassConstructor Is Nothing Then
                          Throw New Exception("Unable to deserialise class '" & ValueClassName & "' as it does not have a parameterless constructor.")
                        End If

                        Dim ItemClass As Object = ValueClassConstructor.Invoke({})
                        .GetValue(outObject).Add(ItemClass)

                        DeserialiseJSONNodeTree(NodePath & "\" & ValueClassName, ItemClass, Schema, ItemsArray.Item(Item).ObjVal)
                      Else
                        'Straight value
                        .GetValue(outObject).Add(ItemsArray.Item(Item).Value)
                      End If
                    Next

                  Else ' basic class

                    ' A type that is not Nullable is treated as an embedded class or structure. It
                    ' is created through Activator when missing and filled recursively at
                    ' NodePath, where DoGetNodeSchema registers its fields as NodePath\Child. It
                    ' is reassigned afterwards so an updated structure copy is written back.
                    If Nullable.GetUnderlyingType(.FieldType) Is Nothing Then
                      ' a basic type embedded within the class
                      If .GetValue(outObject) Is Nothing Then
                        .SetValue(outObject, Activator.CreateInstance(.FieldType))
                      End If

                      Dim ItemClass As Object = .GetValue(outObject)
                      DeserialiseJSONNodeTree(NodePath, ItemClass, Schema, JSONObject(i).Value.ObjVal)

                      .SetValue(outObject, ItemClass)

                    Else
                      ' Nullable fields receive the raw JSON value directly, without passing
                      ' through GetBasicTypeValue.
                      If JSONObject(i).Value Is Nothing Then
                        .SetValue(outObject, Nothing)
                      Else
                        .SetValue(outObject, JSONObject(i).Value.Value)
                      End If

                    End If
                  End If

                Case Else

                  ' For a boxed structure, the box is held in a ValueType variable so SetValue
                  ' writes into that box. The box is then assigned back through the ByRef
                  ' outObject, so the caller sees the updated structure.
                  If outObject.GetType.IsValueType Then
                    'work around/fix
                    'Use this instead of boxing if outobject is a structure.
                    'Structures are value types. Changed class to a structure.
                    Dim xObject As ValueType = outObject
                    .SetValue(xObject, GetBasicTypeValue(Type.GetTypeCode(.FieldType), JSONObject(i).Value))
                    outObject = xObject
                  Else
                    .SetValue(outObject, GetBasicTypeValue(Type.GetTypeCode(.FieldType), JSONObject(i).Value))

                  End If

              End Select
            End With
          End If
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' Maps a field's type code to the matching Visual Basic conversion of the JSON value; Int32 with
  ''' "42" gives 42 through CInt. The conversions throw on unparseable or out-of-range input, for
  ''' example 300 for a Byte field. Fractional numbers round half to even, so CInt turns 2.5 into 2.
  ''' </summary>
  Private Shared Function GetBasicTypeValue(ByVal TypeCode As TypeCode, ByVal Value As JSONParser.JSONValue) As Object
    Select Case TypeCode
      Case TypeCode.Boolean : Return CBool(Value.value)
      Case TypeCode.Byte : Return CByte(Value.Value)
      Case TypeCode.Decimal : Return CDec(Value.Value)
      Case TypeCode.Double : Return CDbl(Value.Value)
      Case TypeCode.Int16 : Return System.Convert.ToInt16(Value.Value)
      Case TypeCode.Int32 : Return CInt(Value.Value)
      Case TypeCode.Int64 : Return CLng(Value.Value)
      Case TypeCode.SByte : Return CSByte(Value.Value)
      Case TypeCode.Single : Return CSng(Value.Value)
      Case TypeCode.UInt16 : Return CUShort(Value.Value)
      Case TypeCode.UInt32 : Return CUInt(Value.Value)
      Case TypeCode.UInt64 : Return CULng(Value.Value)

      ' CChar keeps only the first character of a string value, so "abc" gives "a".
      Case TypeCode.Char : Return CChar(Value.Value)
      Case TypeCode.String : Return CStr(Value.Value)
      ' CDate parses a string using the current culture's date settings.
      Case TypeCode.DateTime : Return CDate(Value.Value)

      ' Type codes with no conversion here, such as Empty, DBNull or Object, raise an exception
      ' naming the code.
      Case Else : Throw New Exception("Unexpected TypeCode: " & TypeCode.ToString())
    End Select
  End Function

  ''' <summary>
  ''' The opening quote is assumed to sit right after the colon, so the text starts at IndexOfColon
  ''' + 2. In "a":"x\"y" the colon is at 3. The quote at 7 follows a backslash, so the search moves
  ''' on to the quote at 9. The result is x\"y, unescaped to x"y, and outEndIndex is 9, the closing
  ''' quote.
  ''' </summary>
  Private Shared Function ExtractJSONStringValue(ByVal JSON As String, ByVal IndexOfColon As Integer, ByRef outEndIndex As Integer) As String
    ' Note: IndexOfColon is the index of the colon between the object name and its
    '       simple value
    outEndIndex = JSON.IndexOf("""", IndexOfColon + 2)
    While JSON.Substring(outEndIndex - 1, 1) = "\"
      outEndIndex = JSON.IndexOf("""", outEndIndex + 1)
    End While
    ' The escape replacements run in the order listed, each over the whole extracted text.
    Return JSON.Substring(IndexOfColon + 2, outEndIndex - IndexOfColon - 2) _
        .Replace("\\", "\") _
        .Replace("\""", """") _
        .Replace("\/", "/") _
        .Replace("\n", ControlChars.Lf) _
        .Replace("\r", ControlChars.Cr) _
        .Replace("\t", ControlChars.Tab)
  End Function

  ''' <summary>
  ''' The number ends just before whichever comes first among a comma, a closing brace or a closing
  ''' bracket after the colon. In {"n":42,"m":1} the colon is at 4, the comma at 7 and the brace at
  ''' 13. outEndIndex becomes 6 and "42" is returned; surrounding whitespace is not trimmed.
  ''' </summary>
  Private Shared Function ExtractJSONNumericValue(ByVal JSON As String, ByVal IndexOfColon As Integer,
                                                  ByRef outEndIndex As Integer) As String
    ' Note: IndexOfColon is the index of the colon between the object name and its
    '       simple value

    Dim CommaPos As Integer = JSON.IndexOf(",", IndexOfColon + 1)
    Dim CloseBracePos As Integer = JSON.IndexOf("}", IndexOfColon + 1)
    Dim CloseBraketPos As Integer = JSON.IndexOf("]", IndexOfColon + 1)
    ' A closing bracket wins over the brace only when it exists and comes earlier.
    If CloseBraketPos < CloseBracePos AndAlso CloseBraketPos > -1 Then CloseBracePos = CloseBraketPos
    outEndIndex = CloseBracePos - 1
    If CommaPos < CloseBracePos AndAlso CommaPos <> -1 Then
      outEndIndex = CommaPos - 1
    End If

    Return JSON.Substring(IndexOfColon + 1, outEndIndex - IndexOfColon)
  End Function

  ''' <summary>
  ''' The text is read from a fixed offset after the colon up to the next quote and parsed with
  ''' CDate. outEndIndex is set one past that quote.
  ''' </summary>
  Private Shared Function ExtractJSONDateValue(ByVal JSON As String, ByVal IndexOfColon As Integer, ByRef outEndIndex As Integer) As Date

    Dim IndexOfStart As Integer = IndexOfColon + 11

    outEndIndex = JSON.IndexOf("""", IndexOfStart) + 1
    Return CDate(JSON.Substring(IndexOfStart, outEndIndex - IndexOfStart - 1))

  End Function

  ''' <summary>
  ''' The opening brace is assumed to sit right after the colon, so counting starts at level 1 from
  ''' IndexOfColon + 2. In {"o":{"a":{}}} the colon is at 4. The brace at 10 raises the level to 2,
  ''' and the closing braces at 11 and 12 bring it back to 0. outEndIndex becomes 12 and the result
  ''' is {"a":{}}.
  ''' </summary>
  Private Shared Function ExtractJSONObjectValue(ByVal JSON As String, ByVal IndexOfColon As Integer,
                                                 ByRef outEndIndex As Integer) As String
    ' Note: IndexOfColon is the index of the colon between the object name and its
    '       value

    Dim BraceLevel As Integer = 1 ' we're looking inside the first brace
    Dim SearchFromIndex As Integer = IndexOfColon + 2
    While BraceLevel > 0
      Dim OpenBrace As Integer = JSON.IndexOf("{", SearchFromIndex)
      Dim CloseBrace As Integer = JSON.IndexOf("}", SearchFromIndex)
      If OpenBrace < CloseBrace AndAlso OpenBrace > -1 Then
        BraceLevel += 1
        SearchFromIndex = OpenBrace + 1
      Else
        BraceLevel -= 1
        SearchFromIndex = CloseBrace + 1
      End If
    End While
    outEndIndex = SearchFromIndex - 1
    Return JSON.Substring(IndexOfColon + 1, SearchFromIndex - IndexOfColon - 1)
  End Function

  ''' <summary>
  ''' The base type's fields are registered under the same Path before the type's own fields. Only
  ''' the immediate base type is visited this way; deeper ancestors are not walked separately.
  ''' </summary>
  Private Shared Sub GetNodeSchema(ByRef Path As String, ByRef sch As clsSchema, ByVal Type As Type)

    'Get the base classe's schema first.
    'Use this to add the incremental variables. If add to the shared start of the
    'arrays in the calling routine then the order will be these incremenetal items
    'at the start of the array (Not including the old list parameter.)
    'We then need to convert this list into an array. We will then be able to cut out the last
    'X few items from the old schema to add to the new schema.

    If Type.BaseType Is Nothing OrElse Type.BaseType.Name = "Object" Then
      DoGetNodeSchema(Path, sch, Type)
      Exit Sub
    End If

    DoGetNodeSchema(Path, sch, Type.BaseType)
    DoGetNodeSchema(Path, sch, Type)

  End Sub

  ''' <summary>
  ''' Registers every serialisable field of one type under Path, then recurses into the element, key
  ''' and item types so that nested paths exist for DeserialiseJSONNodeTree. Types whose base type
  ''' name starts with APICustomMongoListMember also get Path\_id, mapped to that base type's
  ''' private _id field.
  ''' </summary>
  Private Shared Sub DoGetNodeSchema(ByRef Path As String, ByRef outSchema As clsSchema, ByVal Type As Type)

    'Add array reference if array.
    If Type.BaseType IsNot Nothing AndAlso Type.BaseType.Name.StartsWith("APICustomMongoListMember") Then
      outSchema.Add(New clsSchema.Item(Path & "\_id", Type.BaseType.GetField("_id", BindingFlags.NonPublic Or BindingFlags.Instance)))
    End If

    Dim BindingFlag As BindingFlags = BindingFlags.NonPublic Or
                                      BindingFlags.Instance Or
                                      BindingFlags.Public
    For Each Field As FieldInfo In Type.GetFields(BindingFlag)
      ' Fields carrying APINonSerialisedAttribute are left out, together with all their nested
      ' paths, so matching JSON members are ignored.
      If Field.GetCustomAttributes(GetType(APINonSerialisedAttribute), False).Count = 0 Then
        outSchema.Add(New clsSchema.Item(Path & "\" & Field.Name, Type.GetField(Field.Name, BindingFlag)))

        ' Only object-typed fields get nested entries; primitives are registered by their own path
        ' alone.
        If Type.GetTypeCode(Field.FieldType) = TypeCode.Object Then
          If Field.FieldType.BaseType Is GetType(APIIDList) Then
            ' This entry matches the NodePath\mlNextAPI_ID lookup made when an ID-list object is
            ' passed back into the deserialiser.
            outSchema.Add(New clsSchema.Item(Path & "\" & Field.Name & "\mlNextAPI_ID",
                                             Field.FieldType.BaseType.GetField("mlNextAPI_ID",
                                                                               BindingFlags.NonPublic Or
                                                                               BindingFlags.Instance)))

            Dim ItemArrayItemType As Type = Field.FieldType.GetGenericArguments(0)
            If Type.GetTypeCode(ItemArrayItemType) = TypeCode.Object Then

              ' Element fields are registered under Path\Field\ElementTypeName, the same path used
              ' when deserialising each ID-list value.
              GetNodeSchema(Path & "\" & Field.Name & "\" & ItemArrayItemType.Name,
                            outSchema, ItemArrayItemType.BaseType)

              GetNodeSchema(Path & "\" & Field.Name & "\" & ItemArrayItemType.Name,
                            outSchema, ItemArrayItemType)
            End If
          ElseIf FieldIsAnAPIDictionaryListType(Field) Then
            Dim KeyType As Type = GenericArguments(Field.FieldType)(0)
            Dim TypeStruct As Type = GenericArguments(Field.FieldType)(1)
            If Type.GetTypeCode(KeyType) = TypeCode.Object Then

              Dim StringKeyField As String = GetKeyFieldName(Field)

              ' Produces NodePath\KeyType\StringKeyField, the exact path used to deserialise
              ' object keys.
              GetNodeSchema(Path & "\" & Field.Name & "\" & KeyType.Name & "\" & StringKeyField,
                            outSchema, KeyType)
            End If
            If Type.GetTypeCode(TypeStruct) = TypeCode.Object Then
              ' Non-collection items register under Path\Field\ItemType. Collection items register
              ' their element type under Path\Field\ItemType\Items, matching the paths used for
              ' dictionary items.
              If TypeStruct.GetInterface("ICollection") Is Nothing Then
                GetNodeSchema(Path & "\" & Field.Name & "\" & TypeStruct.Name,
                              outSchema, TypeStruct)
              Else

                GetNodeSchema(Path & "\" & Field.Name & "\" & TypeStruct.Name & "\Items",
                              outSchema, TypeStruct.GetGenericArguments(0))
              End If
            End If

          ElseIf Field.FieldType.IsArray Then 'IsArray replaces inherits from Array which does not work.

            Dim ItemArrayItemType As Type = Field.FieldType.GetElementType

            If Type.GetTypeCode(ItemArrayItemType) = TypeCode.Object Then
              ' Uses the element type name, which the deserialiser rebuilds by trimming "[]" from
              ' the array type name.
              GetNodeSchema(Path & "\" & Field.Name & "\" & ItemArrayItemType.Name,
                            outSchema, ItemArrayItemType)
            End If

          ElseIf Field.FieldType.GetInterface("ICollection") IsNot Nothing Then
            Dim ItemType As Type = GenericArguments(Field.FieldType)(0)
            If Type.GetTypeCode(ItemType) = TypeCode.Object Then
              ' Element fields go under Path\Field\ItemTypeName, matching the collection branch's
              ' ValueClassName.
              GetNodeSchema(Path & "\" & Field.Name & "\" & ItemType.Name,
                            outSchema, ItemType)
            End If
          Else
            ' Embedded classes and Nullable fields register their members directly under
            ' Path\FieldName, matching the recursion at the same NodePath in the deserialiser.
            GetNodeSchema(Path & "\" & Field.Name, outSchema, Field.FieldType)
          End If
        End If
      End If
    Next
  End Sub
#End Region


End Class
