' Reads JSON arrays back into collections, builds a reflection schema of serialisable fields keyed
' by backslash-joined paths, and exposes the public JSON serialisation entry points, all as shared
' members of the partial Core class. DoGetNodeSBSchema walks a type's instance fields and
' registers a SchemaItem at 'Path\FieldName' for each one. It sorts object-typed fields into ID
' list, dictionary list, array, collection or nested class, and recurses through GetNodeSBSchema
' for class elements, keys and values; GetNodeSBSchema then stores the merged field-name list on
' the node at Path. On reading, RecurseJSONCollection looks item schemas up by the same paths and
' threads the last character read through ByRef, so each step resumes where the previous one
' stopped. The serialise overloads wrap the output of SerialiseJSONNode or
' SerialiseJSONAPIDictionaryList_Intern in braces or brackets, with a flag separating MongoDB
' output from plain output.
Option Explicit On

Imports System.Reflection
Imports System.IO
Imports System.Linq.Enumerable
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports Newtonsoft.Json

Partial Public Class Core

#Region "De-serialisation"

#Region "JSON"

    'NOTE: This class assumes the incoming JSON to be well-formed (i.e. was created by this very API)

    Private Shared Sub RecurseJSONCollection(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal FromStream As Stream, ByRef outLastCharRead As [Char]?, ByRef intoObject As Object, ByRef outClone As Object, ByVal PerformClone As Boolean)

        ' Object items are read as nested JSON objects using the schema at the element path; any
        ' other item type is read one value at a time. The opening '[' is expected to be consumed
        ' already, and on every normal exit outLastCharRead holds the first non-whitespace
        ' character after the closing ']', so the caller can continue with ',' or '}'.
        If SchemaItem.Collection.ItemTypeCode = TypeCode.Object Then

            'NOTE: We assume the incoming JSON to be well-formed (i.e. was created by this very API)

            'Read the next non-whitespace character, which would be either an opening brace (indicating that we are at the start of a collection of classes) or a closing square bracket (indicating that this is an empty collection)
            GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)

            Select Case outLastCharRead
                Case "{"c
                    'Basic check
                Case "]"c
                    'We're at the end of an empty collection, so quit out now
                    GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                    Exit Sub
                Case Else
                    Throw New Exception("Invalid JSON: Expected '{' or ']' but found '" & outLastCharRead & "' instead")
            End Select

            ' The item schema is looked up at the collection path plus ItemClassName, which is the
            ' key DoGetNodeSBSchema registers for a collection field whenever ItemClassName equals
            ' ItemType.Name.
            Dim PathI As String = Path & "\" & SchemaItem.Collection.ItemClassName, SchemaItemI As clsSBSchema.SchemaItem = Schema.GetSchema(PathI)

            Do 'Loop is ended when we detect a closing square bracket 

                ' The clone gets its own freshly created instance rather than a reference to Item,
                ' and both are passed to the same RecurseJSONObject call.
                Dim Item As Object = SchemaItem.Collection.CreateItem(), ItemClone As Object = Nothing
                If PerformClone Then ItemClone = SchemaItem.Collection.CreateItem()
                RecurseJSONObject(Schema, SchemaItemI, PathI, True, FromStream, outLastCharRead, Item, ItemClone, PerformClone)
                ' intoObject and outClone are typed Object, so Add is resolved late-bound at run
                ' time; they must be objects that expose an Add method taking one item.
                intoObject.Add(Item)
                If PerformClone Then outClone.Add(ItemClone)

                ' The character left after the item decides whether another item follows.
                Select Case outLastCharRead.Value

                    Case ","c
                        'Read the next non-whitespace character, which would either be the next opening curly bracket (indicating start of another item in the collection) or a closing square bracket (indicating end of the collection)
                        GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)

                    Case "]"c
                        GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                        Exit Sub

                    Case Else
                        Throw New Exception("Invalid JSON: Expected ',' or ']' but found '" & outLastCharRead & "' instead")

                End Select

            Loop

        Else

            Do 'Loop is ended when we detect a closing square bracket

                ' A Nothing result is treated as the end of the collection: one more character is
                ' read and the sub exits without checking for ',' or ']'.
                Dim Value As Object = RecurseJSONValue(FromStream, outLastCharRead, True, False)
                If Value Is Nothing Then
                    GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                    Exit Sub
                End If

                intoObject.Add(Value)
                ' Primitive values go as they are into both lists; unlike the object branch, no
                ' second instance is made.
                If PerformClone Then outClone.Add(Value)

                Select Case outLastCharRead.Value
                    ' No character is read after ','; the next RecurseJSONValue call starts
                    ' reading straight after the comma.
                    Case ","c
                        'Continue with the loop
                    Case "]"c
                        GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                        Exit Sub
                    Case Else
                        Throw New Exception("Invalid JSON: Expected ',' or ']' but found '" & outLastCharRead & "' instead")
                End Select

            Loop

        End If

    End Sub

    Private Shared Function ProcessEscapedStringValue(ByVal Value As [Char]) As [Char]

        Select Case Value
            Case """"c, "/"c, "\"c
                'Return the same character
                Return Value
            Case "b"c
                Return CHAR_BACK
            Case "f"c
                Return CHAR_FORMFEED
            Case "n"c
                Return CHAR_LF
            Case "r"c
                Return CHAR_CR
            Case "t"c
                Return CHAR_TAB
            Case Else
                'NOTE: There is no special treatment for Unicode characters (where the value would start with a "u")
                Throw New Exception("Invalid JSON: Unknown string escape character '" & Value & "'")
        End Select

    End Function

#End Region

#End Region

#Region "Serialisation"

#Region "SB"

    ''' <summary>
    ''' Collects the serialisable field names for Type and stores them as the Fields list of the
    ''' node already registered at Path. When Type has a base class other than Object, the base
    ''' fields come first and the type's own fields are appended, skipping names already present;
    ''' for example, base {A, B} and own {B, C} give {A, B, C}. Only Type.BaseType is merged
    ''' explicitly. If nothing is registered at Path, the field items are still added but the list
    ''' is dropped, and a later call for the same Path replaces an earlier list.
    ''' </summary>
    Private Shared Sub GetNodeSBSchema(ByRef Path As String, ByRef sch As clsSBSchema, ByVal Type As Type)

        Dim FieldNames As List(Of String)
        If Type.BaseType Is Nothing OrElse Type.BaseType.Name = "Object" Then
            FieldNames = DoGetNodeSBSchema(Path, sch, Type)
        Else
            FieldNames = DoGetNodeSBSchema(Path, sch, Type.BaseType)
            ' ToList materialises the filtered names before AddRange runs, so Contains checks only
            ' against the base-type names.
            FieldNames.AddRange(DoGetNodeSBSchema(Path, sch, Type).Where(Function(n) Not FieldNames.Contains(n)).ToList())
        End If

        Dim ExistingNode As clsSBSchema.SchemaItem = Nothing
        If sch.TryGetValue(Path, ExistingNode) Then
            ExistingNode.Fields = FieldNames
        End If

    End Sub

    ''' <summary>
    ''' Registers a SchemaItem at Path\FieldName for each instance field of Type, public or not,
    ''' that lacks APINonSerialisedAttribute, and returns those names in reflection order.
    ''' Object-typed fields are classified in a fixed order: APIIDList subclass, APIDictionaryList,
    ''' array, ICollection or IAPIUnorderedUniqueList, and otherwise nested class; the first match
    ''' wins. Every class-typed element, key or value needs a parameterless constructor, and a
    ''' missing one throws while the schema is built.
    ''' </summary>
    Private Shared Function DoGetNodeSBSchema(ByRef Path As String, ByRef outSchema As clsSBSchema, ByVal Type As Type) As List(Of String)

        Dim Result As New List(Of String)

        Const bf As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        For Each fld In Type.GetFields(bf)
            'NOTE: For simplicity, we do not perform any look-up in the Schema cache (hence the Path passed in will only reflect where the class is used and will not look "pretty")

            If fld.GetCustomAttributes(GetType(APINonSerialisedAttribute), False).Count = 0 Then
                Result.Add(fld.Name)
                Dim fldSchemaItem As New clsSBSchema.SchemaItem(Type.GetField(fld.Name, bf), System.Type.GetTypeCode(fld.FieldType))
                outSchema.AddSchemaItem(Path & "\" & fld.Name, fldSchemaItem)

                ' Non-Object type codes such as strings, numbers and dates need nothing beyond the
                ' SchemaItem just registered.
                If fldSchemaItem.FieldTypeCode = TypeCode.Object Then
                    Dim CustomAttributesData As ReadOnlyCollection(Of CustomAttributeData)
                    ' Only a field whose direct base type is APIIDList matches here; a deeper
                    ' subclass falls through to the later branches.
                    If fld.FieldType.BaseType = GetType(APIIDList) Then

                        fldSchemaItem.APIType = clsSBSchema.APIType.APIIDList
                        fldSchemaItem.APIIDList = New clsSBSchema.APIIDList(fld)
                        With fldSchemaItem.APIIDList
                            CustomAttributesData = fld.GetCustomAttributesData()
                            ' Attributes are matched by type name and scanned from last to first,
                            ' so if several are present, the last one in the returned list
                            ' supplies APIUniqueOrBlank from its first constructor argument.
                            For CustomAttributeIndex = CustomAttributesData.Count - 1 To 0 Step -1
                                If CustomAttributesData(CustomAttributeIndex).Constructor.DeclaringType.Name = "APIUniqueOrBlankAttribute" Then
                                    .APIUniqueOrBlank = CStr(CustomAttributesData(CustomAttributeIndex).ConstructorArguments(0).Value)
                                    Exit For
                                End If
                            Next

                            .ItemTypeCode = System.Type.GetTypeCode(.ItemType)
                            outSchema.Add(Path & "\" & fld.Name & "\" & .ItemType.Name, New clsSBSchema.SchemaItem(.ItemType))
                            If .ItemTypeCode = TypeCode.Object Then
                                ' The constructor comes from the field type's first generic
                                ' argument, while ItemType is read from the APIIDList object built
                                ' from the field.
                                .ItemConstructor = fld.FieldType.GetGenericArguments()(0).GetConstructor(System.Type.EmptyTypes)
                                If .ItemConstructor Is Nothing Then Throw New Exception("Unable to deserialise class '" & .ItemType.Name & "' as it does not have a parameterless constructor.")
                            End If
                            If .ItemTypeCode = TypeCode.Object Then
                                ' Both calls target the same path. The first registers the items
                                ' for the base type's fields; the second merges base and own
                                ' fields again and leaves the final Fields list on the node.
                                GetNodeSBSchema(Path:=Path & "\" & fld.Name & "\" & .ItemType.Name, sch:=outSchema, Type:=.ItemType.BaseType)
                                GetNodeSBSchema(Path:=Path & "\" & fld.Name & "\" & .ItemType.Name, sch:=outSchema, Type:=.ItemType)
                            End If
                        End With

                    ElseIf FieldIsAnAPIDictionaryListType(fld) Then

                        fldSchemaItem.APIType = clsSBSchema.APIType.APIDictionaryList
                        With fldSchemaItem.APIDictionaryList

                            ' GetKeyFieldName throws when the field has no APIKeyFieldName
                            ' attribute or a blank one, so every dictionary list field must
                            ' declare its key name.
                            .KeyName = GetKeyFieldName(fld)

                            ' Generic argument 0 is taken as the key type and argument 1 as the
                            ' value type.
                            .KeyType = Core.GenericArguments(fld.FieldType)(0)
                            .KeyTypeCode = System.Type.GetTypeCode(.KeyType)

                            .ValueType = Core.GenericArguments(fld.FieldType)(1)
                            ' GetInterface finds the interface by name, so ValueTypeIsCollection
                            ' is True for any value type that implements ICollection.
                            .ValueTypeIsCollection = .ValueType.GetInterface("ICollection") IsNot Nothing

                            If .ValueType.IsGenericType Then
                                ' APIMaintainOrder is only assigned for generic value types; for a
                                ' non-generic one it keeps whatever value the item already held.
                                .APIMaintainOrder = .ValueType.GetGenericTypeDefinition = GetType(APIOrderedDictionaryList(Of ,))
                            End If

                            CustomAttributesData = .ValueType.GetCustomAttributesData()
                            For CustomAttributeIndex = CustomAttributesData.Count - 1 To 0 Step -1
                                ' The attribute is looked for on the value type, not on the field,
                                ' and its presence alone sets the flag.
                                If CustomAttributesData(CustomAttributeIndex).Constructor.DeclaringType.Name = "APIMaintainKeysDespiteDefaultValuesAttribute" Then
                                    .APIMaintainKeysDespiteDefaultValues = True
                                    Exit For
                                End If
                            Next

                            ' The key schema and a class key's own fields are both registered
                            ' under the key field name.
                            outSchema.Add(Path & "\" & fld.Name & "\" & .KeyName, New clsSBSchema.SchemaItem(.KeyType))
                            ' A class key needs a parameterless constructor, and its fields are
                            ' registered beneath the key path.
                            If .KeyTypeCode = TypeCode.Object Then
                                .KeyConstructor = .KeyType.GetConstructor(System.Type.EmptyTypes)
                                If .KeyConstructor Is Nothing Then Throw New Exception("Unable to deserialise class '" & .KeyType.Name & "' as it does not have a parameterless constructor.")
                                GetNodeSBSchema(Path:=Path & "\" & fld.Name & "\" & .KeyName, sch:=outSchema, Type:=.KeyType)
                            End If

                            .ValueTypeCode = System.Type.GetTypeCode(.ValueType)
                            If .ValueTypeCode = TypeCode.Object Then
                                .ValueConstructor = .ValueType.GetConstructor(System.Type.EmptyTypes)
                                If .ValueConstructor Is Nothing Then Throw New Exception("Unable to deserialise class '" & .ValueType.Name & "' as it does not have a parameterless constructor.")
                                outSchema.Add(Path & "\" & fld.Name & "\" & .ValueType.Name, New clsSBSchema.SchemaItem(.ValueType))
                                ' Collection values get an extra 'Items' level. For example, field
                                ' Prices with value type List(Of Quote) registers
                                ' ...\Prices\List`1 for the list and ...\Prices\List`1\Items for
                                ' its elements, with Quote's fields under the latter.
                                If .ValueTypeIsCollection Then
                                    .ValueItemType = .ValueType.GetGenericArguments()(0)
                                    outSchema.Add(Path & "\" & fld.Name & "\" & .ValueType.Name & "\Items", New clsSBSchema.SchemaItem(.ValueItemType))
                                    .ValueItemTypeCode = System.Type.GetTypeCode(.ValueItemType)
                                    If .ValueItemTypeCode = TypeCode.Object Then
                                        .ValueItemConstructor = .ValueItemType.GetConstructor(System.Type.EmptyTypes)
                                        If .ValueItemConstructor Is Nothing Then Throw New Exception("Unable to deserialise class '" & .ValueItemType.Name & "' as it does not have a parameterless constructor.")
                                        GetNodeSBSchema(Path:=Path & "\" & fld.Name & "\" & .ValueType.Name & "\Items", sch:=outSchema, Type:=.ValueItemType)
                                    End If
                                Else
                                    GetNodeSBSchema(Path:=Path & "\" & fld.Name & "\" & .ValueType.Name, sch:=outSchema, Type:=.ValueType)
                                End If
                            Else
                                ' Primitive values all share the fixed sub-path 'Value'.
                                outSchema.Add(Path & "\" & fld.Name & "\Value", New clsSBSchema.SchemaItem(.ValueType))
                            End If

                        End With

                    ElseIf fld.FieldType.IsArray Then

                        'NOTE: Could establish the rank of the Array and adjust the Constructor accordingly. For now, we only support one-dimensional.
                        With fldSchemaItem.Array
                            ' The array is built through its constructor taking a single Integer,
                            ' the length of a one-dimensional array.
                            .Constructor = fld.FieldType.GetConstructor(New Type() {GetType(Integer)})
                            .ItemType = fld.FieldType.GetElementType
                            .ItemTypeCode = System.Type.GetTypeCode(.ItemType)
                            If .ItemTypeCode = TypeCode.Object Then
                                .ItemConstructor = .ItemType.GetConstructor(System.Type.EmptyTypes)
                                If .ItemConstructor Is Nothing Then Throw New Exception("Unable to deserialise class '" & .ItemType.Name & "' as it does not have a parameterless constructor.")
                                ' Class elements are recursed into under
                                ' Path\FieldName\ElementTypeName.
                                GetNodeSBSchema(Path:=Path & "\" & fld.Name & "\" & .ItemType.Name, sch:=outSchema, Type:=.ItemType)
                            End If
                        End With

                    ElseIf fld.FieldType.GetInterface("ICollection") IsNot Nothing OrElse fld.FieldType.GetInterface("IAPIUnorderedUniqueList") IsNot Nothing Then

                        ' The interfaces are matched by name, and this branch is reached only
                        ' after the APIIDList, dictionary list and array checks fail, so arrays
                        ' never land here.
                        fldSchemaItem.IsCollection = True
                        With fldSchemaItem.Collection
                            ' The collection type itself must have a parameterless constructor,
                            ' whatever its item type.
                            .Constructor = fld.FieldType.GetConstructor(System.Type.EmptyTypes)
                            If .Constructor Is Nothing Then Throw New Exception("Unable to deserialise class '" & fld.FieldType.Name & "' as it does not have a parameterless constructor.")
                            .ItemType = Core.GenericArguments(fld.FieldType)(0)
                            .ItemTypeCode = System.Type.GetTypeCode(.ItemType) 'NOTE: This will be TypeCode.Object for any class
                            If .ItemTypeCode = TypeCode.Object Then
                                outSchema.Add(Path & "\" & fld.Name & "\" & .ItemType.Name, New clsSBSchema.SchemaItem(.ItemType))
                                Dim g As Type() = fld.FieldType.GetGenericArguments()
                                If g.Count = 0 Then g = fld.FieldType.BaseType.GetGenericArguments() 'Sometimes (due to the compiler) a class inheriting a generic superclass doesn't list the constructor parameter
                                ' ItemClassName is what RecurseJSONCollection appends to the path
                                ' when reading items. For example, a non-generic class inheriting
                                ' List(Of Quote) takes its name from the base type's arguments and
                                ' yields 'Quote'.
                                .ItemClassName = g(0).Name
                                .ItemConstructor = .ItemType.GetConstructor(System.Type.EmptyTypes)
                                If .ItemConstructor Is Nothing Then Throw New Exception("Unable to deserialise class '" & .ItemClassName & "' as it does not have a parameterless constructor.")
                                GetNodeSBSchema(Path:=Path & "\" & fld.Name & "\" & .ItemType.Name, sch:=outSchema, Type:=.ItemType)
                            End If
                        End With

                    Else

                        ' Any other object-typed field is treated as a nested class whose fields
                        ' live under Path\FieldName.
                        GetNodeSBSchema(Path:=Path & "\" & fld.Name, sch:=outSchema, Type:=fld.FieldType)

                    End If

                End If
            End If
        Next

        Return Result

    End Function

#End Region

#Region "JSON"

    ''' <summary>
    ''' Serialises an ordinary object as a JSON object with the MongoDB flag on;
    ''' DoNotSerialiseFieldNames is passed through unchanged to SerialiseJSONNode.
    ''' </summary>
    Public Shared Function JSONSerialise(ByVal ToSerialise As Object, ByVal ParamArray DoNotSerialiseFieldNames() As String) As String
        Return JSONSerialise_Intern(True, ToSerialise, DoNotSerialiseFieldNames)
    End Function

    ''' <summary>
    ''' Identical to JSONSerialise except that the MongoDB flag is off.
    ''' </summary>
    Public Shared Function JSONSerialiseNonMongo(ByVal ToSerialise As Object, ByVal ParamArray DoNotSerialiseFieldNames() As String) As String
        Return JSONSerialise_Intern(False, ToSerialise, DoNotSerialiseFieldNames)
    End Function

    Private Shared Function JSONSerialise_Intern(ByVal ForMongoDB As Boolean, ByVal ToSerialise As Object, ByVal ParamArray DoNotSerialiseFieldNames() As String) As String

        ' Nothing serialises as the empty object '{}'.
        If ToSerialise Is Nothing Then
            Return "{}"
        Else
            ' Dictionary lists need a key field name, which only the generic overloads accept, so
            ' they are rejected here.
            If ValueIsAnAPIDictionaryListType(ToSerialise) Then Throw New Exception("Wrong overload used for serialising an APIDictionaryList")

            Dim Result As String = ""
            ' Activator.CreateInstance builds a fresh instance of the runtime type, which is
            ' passed alongside the value; a type without a public parameterless constructor makes
            ' this throw. The enclosing braces are added around whatever SerialiseJSONNode leaves
            ' in Result.
            SerialiseJSONNode(ForMongoDB, Result, ToSerialise, ToSerialise.GetType, System.Activator.CreateInstance(ToSerialise.GetType), DoNotSerialiseFieldNames)
            Return "{" & Result & "}"
        End If

    End Function

    ''' <summary>
    ''' MaintainKeysDespiteDefaultValues is honoured only here; the non-Mongo overload always passes
    ''' False.
    ''' </summary>
    Public Shared Function JSONSerialise(Of TKey, TValue)(ByVal MaintainKeysDespiteDefaultValues As Boolean, ByVal APIKeyFieldName As String, ByVal ToSerialise As APIDictionaryList(Of TKey, TValue)) As String
        Return JSONSerialise_Intern(MaintainKeysDespiteDefaultValues, True, APIKeyFieldName, ToSerialise)
    End Function
    Public Shared Function JSONSerialiseNonMongo(Of TKey, TValue)(ByVal APIKeyFieldName As String, ByVal ToSerialise As APIDictionaryList(Of TKey, TValue)) As String
        Return JSONSerialise_Intern(False, False, APIKeyFieldName, ToSerialise)
    End Function
    Private Shared Function JSONSerialise_Intern(Of TKey, TValue)(ByVal MaintainKeysDespiteDefaultValues As Boolean, ByVal ForMongoDB As Boolean, ByVal APIKeyFieldName As String, ByVal ToSerialise As APIDictionaryList(Of TKey, TValue)) As String
        ' Nothing serialises as the empty array '[]', not '{}'.
        If ToSerialise Is Nothing Then
            Return "[]"
        Else
            ' The type codes come from the generic arguments. For example, a String TKey gives
            ' KeysAreNotObjects True, while a class TValue gives KeyValuesAreNotObjects False.
            Dim KeysAreNotObjects As Boolean = System.Type.GetTypeCode(GetType(TKey)) <> TypeCode.Object,
                KeyValuesAreNotObjects As Boolean = System.Type.GetTypeCode(GetType(TValue)) <> TypeCode.Object,
                ValueInstance As Object = Nothing
            ' A fresh value instance is made only when the list is non-empty and its values are
            ' classes, and its type is the runtime type of the first value. An empty list or
            ' primitive values pass Nothing.
            If ToSerialise.Count > 0 AndAlso Not KeyValuesAreNotObjects Then ValueInstance = System.Activator.CreateInstance(ToSerialise.Values(0).GetType)
            Dim ContentsSerialised As String = SerialiseJSONAPIDictionaryList_Intern(MaintainKeysDespiteDefaultValues, ForMongoDB, KeysAreNotObjects, KeyValuesAreNotObjects, APIKeyFieldName, ToSerialise, ValueInstance)
            Return "[" & ContentsSerialised & "]"
        End If
    End Function

    ''' <summary>
    ''' Ordered dictionary lists follow the same path, but MaintainKeysDespiteDefaultValues is fixed
    ''' to False in both the Mongo and the non-Mongo form.
    ''' </summary>
    Public Shared Function JSONSerialise(Of TKey, TValue)(ByVal KeyFieldName As String, ByVal ToSerialise As APIOrderedDictionaryList(Of TKey, TValue)) As String
        Return JSONSerialise_Intern(MaintainKeysDespiteDefaultValues:=False, ForMongoDB:=True, APIKeyFieldName:=KeyFieldName, ToSerialise:=ToSerialise)
    End Function
    Public Shared Function JSONSerialiseNonMongo(Of TKey, TValue)(ByVal KeyFieldName As String, ByVal ToSerialise As APIOrderedDictionaryList(Of TKey, TValue)) As String
        Return JSONSerialise_Intern(MaintainKeysDespiteDefaultValues:=False, ForMongoDB:=False, APIKeyFieldName:=KeyFieldName, ToSerialise:=ToSerialise)
    End Function
    ''' <summary>
    ''' Mirrors the APIDictionaryList version step for step; only the parameter type differs.
    ''' </summary>
    Private Shared Function JSONSerialise_Intern(Of TKey, TValue)(ByVal MaintainKeysDespiteDefaultValues As Boolean, ByVal ForMongoDB As Boolean, ByVal APIKeyFieldName As String, ByVal ToSerialise As APIOrderedDictionaryList(Of TKey, TValue)) As String
        If ToSerialise Is Nothing Then
            Return "[]"
        Else
            Dim KeysAreNotObjects As Boolean = System.Type.GetTypeCode(GetType(TKey)) <> TypeCode.Object,
                KeyValuesAreNotObjects As Boolean = System.Type.GetTypeCode(GetType(TValue)) <> TypeCode.Object,
                ValueInstance As Object = Nothing
            If ToSerialise.Count > 0 AndAlso Not KeyValuesAreNotObjects Then ValueInstance = System.Activator.CreateInstance(ToSerialise.Values(0).GetType)
            Dim ContentsSerialised As String = SerialiseJSONAPIDictionaryList_Intern(MaintainKeysDespiteDefaultValues, ForMongoDB, KeysAreNotObjects, KeyValuesAreNotObjects, APIKeyFieldName, ToSerialise, ValueInstance)
            Return "[" & ContentsSerialised & "]"
        End If
    End Function

    ''' <summary>
    ''' Reads the key field name from the member's APIKeyFieldName attribute, ignoring inherited
    ''' attributes. It throws when the attribute is missing or its Name is empty, naming the member
    ''' as Type.Member, or just Member when ReflectedType is Nothing.
    ''' </summary>
    Private Shared Function GetKeyFieldName(ByVal ForMember As MemberInfo) As String

        Dim Attributes As Attribute() = ForMember.GetCustomAttributes(GetType(APIKeyFieldName), False)
        If Attributes.Count = 0 Then Throw New Exception("APIKeyFieldName attribute was not specified for APIDictionaryList '" & If(ForMember.ReflectedType Is Nothing, "", ForMember.ReflectedType.Name & ".") & ForMember.Name & "'")
        ' Only the first attribute returned is used.
        Dim Result As String = DirectCast(Attributes(0), APIKeyFieldName).Name
        If Result = "" Then Throw New Exception("APIKeyFieldName attribute cannot be blank for APIDictionaryList '" & If(ForMember.ReflectedType Is Nothing, "", ForMember.ReflectedType.Name & ".") & ForMember.Name & "'")
        Return Result

    End Function

#End Region

#End Region

End Class
