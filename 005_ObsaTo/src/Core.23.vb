Option Explicit On
Imports System.Reflection

Partial Public Class Core

#Region "To JSON"
  ''' <summary>
  ''' Serialise an object into JSON format. Fields not marked with the APINonSerialisedAttribute and properties marked with the APIChangeAttribute will be serialised.
  ''' </summary>
  ''' <param name="ForMongoDB">Indicates whether the object will be serialised for MongoDB or for REST API</param>
  ''' <param name="JSON">On return will contain the JSON representation of the serialised object</param>
  ''' <param name="ToSerialise">Reference to the object to be serialised</param>
  ''' <param name="ObjectType">The type of object to be serialised</param>
  ''' <param name="EmptyObject">A reference to an object of the same type as the ToSerialise object that contains the default values for fields / properties to enable only changed values to be serialised. Pass null to disable change comparison.</param>
  ''' <param name="DoNotSerialiseFieldNames">A list of field names that are not to be included in the JSON document. Used when an object needs to be split across two different documents in MongoDB.</param>
  Private Shared Sub SerialiseJSONNode(ByVal ForMongoDB As Boolean, ByRef JSON As String, ByVal ToSerialise As Object, ByVal ObjectType As Type, ByVal EmptyObject As Object, ByVal ParamArray DoNotSerialiseFieldNames() As String)

    'does the Type have a base type? If so, serialise that first
    If ToSerialise IsNot Nothing Then
      ' Only types whose TypeCode is Object have their members walked. Strings, numbers, dates and
      ' enums (which report their underlying type's code) are written as a single value.
      Select Case Type.GetTypeCode(ObjectType)
        Case TypeCode.Object
          ' Base types are serialised first, so their members come before the derived type's. The
          ' walk stops at a base type whose simple name is Object.
          If ObjectType.BaseType IsNot Nothing Then
            If ObjectType.BaseType.Name <> "Object" Then
              Dim BaseTypeJSON As String = ""
              'then serialise base type
              SerialiseJSONNode(ForMongoDB, BaseTypeJSON, ToSerialise, ObjectType.BaseType, EmptyObject, DoNotSerialiseFieldNames)
              If BaseTypeJSON <> "" Then
                JSON &= If(JSON = "", "", ",") & BaseTypeJSON
              End If
            End If
          End If
        Case Else
          'just serialise the base object value
          JSON &= FormatJSONValueForOutput(ForMongoDB, ToSerialise)
          ' Exiting here keeps the reflection walk below away from simple types such as String.
          Exit Sub
      End Select

      'get current type information
      Dim Fields() As Reflection.FieldInfo = ObjectType.GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.DeclaredOnly)
      Dim lCurrValue As Object
      Dim lEmptyValue As Object

      For Each FieldInfo As Reflection.FieldInfo In Fields

        If FieldInfo.GetCustomAttributes(GetType(APINonSerialisedAttribute), False).Count = 0 Then
          ' Names are compared exactly, case included, and the list is passed on to base types.
          If Array.Exists(DoNotSerialiseFieldNames, Function(Value As String) Value = FieldInfo.Name) = False Then

            lCurrValue = FieldInfo.GetValue(ToSerialise)
            ' With no EmptyObject every default is Nothing, so each value is compared against
            ' empty text.
            lEmptyValue = If(EmptyObject Is Nothing, Nothing, FieldInfo.GetValue(EmptyObject))

            ' Nothing members are never written, in either mode.
            If lCurrValue IsNot Nothing Then
              ' The order of these checks matters. The list types below are read through
              ' ICollection in their own serialisers, and arrays implement ICollection. Each must
              ' therefore be tested before the general ICollection branch, or it would be written
              ' as a plain collection.
              If TypeOf lCurrValue Is IAPIMongoList OrElse TypeOf lCurrValue Is IAPICustomMongoList Then
                SerialiseJSONMongoList(ForMongoDB, JSON, lCurrValue, FieldInfo, lEmptyValue)
              ElseIf TypeOf lCurrValue Is APIIDList Then
                SerialiseJSONAPIIDList(ForMongoDB, JSON, lCurrValue, FieldInfo, lEmptyValue)
              ElseIf ValueIsAnAPIDictionaryListType(lCurrValue) = True Then
                Dim lKeyFieldName As String = GetKeyFieldName(FieldInfo) 'this returns a name for the key that could be used in there even is no key field is defined for the object value to allow these to round-trip
                Dim lKeyType As Type = GenericArguments(lCurrValue.GetType)(0)
                Dim lDictValueType As Type = GenericArguments(lCurrValue.GetType)(1)

                Dim lCustomAttributes As ObjectModel.ReadOnlyCollection(Of CustomAttributeData) = FieldInfo.GetCustomAttributesData
                Dim lMaintainKeysDespiteDefaultValues As Boolean = False
                For lCustomAttributeCtr As Integer = lCustomAttributes.Count - 1 To 0 Step -1
                  ' The attribute is matched by class name through CustomAttributeData, so any
                  ' attribute with that simple name counts, whatever its namespace.
                  If lCustomAttributes(lCustomAttributeCtr).Constructor.DeclaringType.Name = "APIMaintainKeysDespiteDefaultValuesAttribute" Then
                    lMaintainKeysDespiteDefaultValues = True
                    Exit For
                  End If
                Next
                ' KeysArePrimitive is True when the key type's TypeCode is not Object, e.g.
                ' Integer or String keys. DictValuesArePrimitive follows the same rule for values.
                SerialiseJSONAPIDictionaryList(lMaintainKeysDespiteDefaultValues, ForMongoDB, Not (Type.GetTypeCode(lKeyType) = TypeCode.Object), Not (Type.GetTypeCode(lDictValueType) = TypeCode.Object), lKeyFieldName, JSON, lCurrValue, FieldInfo, lEmptyValue)

              ElseIf TypeOf lCurrValue Is Array Then
                SerialiseJSONArray(ForMongoDB, JSON, lCurrValue, FieldInfo, lEmptyValue)

              ElseIf TypeOf lCurrValue Is ICollection Then
                SerialiseJSONCollection(ForMongoDB, JSON, lCurrValue, FieldInfo, lEmptyValue)

              ElseIf TypeOf lCurrValue Is IAPIUnorderedUniqueList Then
                Dim lItemType As Type = GenericArguments(lCurrValue.GetType)(0)

                SerialiseJSONAPIUnorderedUniqueList(ForMongoDB, JSON, lCurrValue, FieldInfo, lEmptyValue)

              Else
                Dim lString As String = ""
                Dim lCurrValueType As Type = lCurrValue.GetType

                ' The DoNotSerialiseFieldNames list is not passed down, so exclusions apply only
                ' to this object and its base types, never to nested objects.
                SerialiseJSONNode(ForMongoDB, lString, lCurrValue, lCurrValueType, lEmptyValue)
                Dim EmptyString As String = ""
                If lEmptyValue IsNot Nothing Then
                  ' The default value is serialised with no default of its own, so EmptyString
                  ' holds its full form rather than a list of changes.
                  SerialiseJSONNode(ForMongoDB, EmptyString, lEmptyValue, lCurrValueType, Nothing)
                End If

                Select Case Type.GetTypeCode(lCurrValueType)
                  Case TypeCode.Object
                    ' In MongoDB mode, a nested object that matches its default in every field is
                    ' left out. For the REST API an empty {} is still written, since
                    ' AddJSONPairIfChanged always appends in that mode.
                    If lString = "" Then
                      If ForMongoDB Then
                        'skip field
                      Else
                        AddJSONPairIfChanged(ForMongoDB, JSON, FieldInfo.Name, "{" & lString & "}", "{" & EmptyString & "}")
                      End If
                    Else
                      AddJSONPairIfChanged(ForMongoDB, JSON, FieldInfo.Name, "{" & lString & "}", "{" & EmptyString & "}")
                    End If
                  Case TypeCode.String
                    ' Members marked APIObjectIdAttribute are written as ObjectId(...) in both
                    ' modes, which is MongoDB shell syntax rather than plain JSON.
                    If FieldInfo.GetCustomAttributes(GetType(APIObjectIdAttribute), False).Count = 1 Then
                      AddJSONPairIfChanged(ForMongoDB, JSON, FieldInfo.Name, "ObjectId(" & lString & ")", "ObjectId(" & EmptyString & ")")
                    Else
                      ' A value whose text is just two quote characters is an empty string. In
                      ' MongoDB mode such a value is left out even when the default differs.
                      If lString = """""" AndAlso ForMongoDB Then
                        'skip field
                      Else
                        AddJSONPairIfChanged(ForMongoDB, JSON, FieldInfo.Name, lString, EmptyString)
                      End If
                    End If
                  Case Else
                    If lString = """""" AndAlso ForMongoDB Then
                      'skip field
                    Else
                      AddJSONPairIfChanged(ForMongoDB, JSON, FieldInfo.Name, lString, EmptyString)
                    End If

                End Select
              End If
            End If

          End If
        End If
      Next

      'get current type information
      Dim Properties() As Reflection.PropertyInfo = ObjectType.GetProperties(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.DeclaredOnly)

      For Each PropertyInfo As Reflection.PropertyInfo In Properties

        ' Properties are written only when they carry exactly one APIChangeAttribute; fields need
        ' no such marker.
        If PropertyInfo.GetCustomAttributes(GetType(APIChangeAttribute), False).Count = 1 Then
          If PropertyInfo.GetCustomAttributes(GetType(APINonSerialisedAttribute), False).Count = 0 Then
            If Array.Exists(DoNotSerialiseFieldNames, Function(Value As String) Value = PropertyInfo.Name) = False Then

              lCurrValue = PropertyInfo.GetValue(ToSerialise, Nothing)
              lEmptyValue = If(EmptyObject Is Nothing, Nothing, PropertyInfo.GetValue(EmptyObject, Nothing))

              If lCurrValue IsNot Nothing Then
                If TypeOf lCurrValue Is IAPIMongoList OrElse TypeOf lCurrValue Is IAPICustomMongoList Then
                  SerialiseJSONMongoList(ForMongoDB, JSON, lCurrValue, PropertyInfo, lEmptyValue)
                ElseIf TypeOf lCurrValue Is APIIDList Then
                  SerialiseJSONAPIIDList(ForMongoDB, JSON, lCurrValue, PropertyInfo, lEmptyValue)
                ElseIf ValueIsAnAPIDictionaryListType(lCurrValue) = True Then
                  Dim lKeyFieldName As String = GetKeyFieldName(PropertyInfo) 'this returns a name for the key that could be used in there even is no key field is defined for the object value to allow these to round-trip
                  Dim lKeyType As Type = GenericArguments(lCurrValue.GetType)(0)
                  Dim lDictValueType As Type = GenericArguments(lCurrValue.GetType)(1)

                  Dim lCustomAttributes As ObjectModel.ReadOnlyCollection(Of CustomAttributeData) = PropertyInfo.GetCustomAttributesData
                  Dim lMaintainKeysDespiteDefaultValues As Boolean = False
                  For lCustomAttributeCtr As Integer = lCustomAttributes.Count - 1 To 0 Step -1
                    If lCustomAttributes(lCustomAttributeCtr).Constructor.DeclaringType.Name = "APIMaintainKeysDespiteDefaultValuesAttribute" Then
                      lMaintainKeysDespiteDefaultValues = True
                      Exit For
                    End If
                  Next
                  SerialiseJSONAPIDictionaryList(lMaintainKeysDespiteDefaultValues, ForMongoDB, Not (Type.GetTypeCode(lKeyType) = TypeCode.Object), Not (Type.GetTypeCode(lDictValueType) = TypeCode.Object), lKeyFieldName, JSON, lCurrValue, PropertyInfo, lEmptyValue)

                ElseIf TypeOf lCurrValue Is Array Then
                  SerialiseJSONArray(ForMongoDB, JSON, lCurrValue, PropertyInfo, lEmptyValue)

                ElseIf TypeOf lCurrValue Is ICollection Then
                  SerialiseJSONCollection(ForMongoDB, JSON, lCurrValue, PropertyInfo, lEmptyValue)

                ElseIf TypeOf lCurrValue Is IAPIUnorderedUniqueList Then
                  SerialiseJSONAPIUnorderedUniqueList(ForMongoDB, JSON, lCurrValue, PropertyInfo, lEmptyValue)

                Else
                  Dim lString As String = ""
                  Dim lCurrValueType As Type = lCurrValue.GetType

                  SerialiseJSONNode(ForMongoDB, lString, lCurrValue, lCurrValueType, lEmptyValue)
                  Dim lEmptyString As String = ""
                  If lEmptyValue IsNot Nothing Then
                    SerialiseJSONNode(ForMongoDB, lEmptyString, lEmptyValue, lCurrValueType, Nothing)
                  End If

                  Select Case Type.GetTypeCode(lCurrValue.GetType)
                    Case TypeCode.Object
                      If lString = "" Then
                        If ForMongoDB Then
                          'skip field
                        Else
                          AddJSONPairIfChanged(ForMongoDB, JSON, PropertyInfo.Name, "{" & lString & "}", "{" & lEmptyString & "}")
                        End If
                      Else
                        AddJSONPairIfChanged(ForMongoDB, JSON, PropertyInfo.Name, "{" & lString & "}", "{" & lEmptyString & "}")
                      End If
                    Case TypeCode.String
                      If PropertyInfo.GetCustomAttributes(GetType(APIObjectIdAttribute), False).Count = 1 Then
                        AddJSONPairIfChanged(ForMongoDB, JSON, PropertyInfo.Name, "ObjectId(" & lString & ")", "ObjectId(" & lEmptyString & ")")
                      Else
                        If lString = """""" AndAlso ForMongoDB Then
                          'skip field
                        Else
                          AddJSONPairIfChanged(ForMongoDB, JSON, PropertyInfo.Name, lString, lEmptyString)
                        End If
                      End If
                    Case Else
                      If lString = """""" AndAlso ForMongoDB Then
                        'skip field
                      Else
                        AddJSONPairIfChanged(ForMongoDB, JSON, PropertyInfo.Name, lString, lEmptyString)
                      End If
                  End Select
                End If
              End If

            End If
          End If
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' Adds a JSON field / value pair to the end of the passed JSON string if there was a change.
  ''' </summary>
  ''' <param name="ForMongoDB">Indicates whether the name should be enclosed in quotes</param>
  ''' <param name="JSON">On input contains the JSON string to which the field / value pair will be added (if it has chanegd), on output, can be the same string extended with the addition of the field / value pair</param>
  ''' <param name="FieldName">The field name inside the object to be compressed</param>
  ''' <param name="Value">The value to be compressed NOTE: if the value relates to a string data type then it should be delimited by double quotes</param>
  ''' <param name="OrigValue">The default value to compare the new value to - if they are the same then the filed/value pair is not added</param>
  Private Shared Sub AddJSONPairIfChanged(ByVal ForMongoDB As Boolean, ByRef JSON As String, ByVal FieldName As String, ByVal Value As String, ByVal OrigValue As String)

    ' Only the MongoDB branch compares with the default; for the REST API the pair is always
    ' appended. MongoDB field names are left unquoted unless they contain a dot, e.g. Name:1 but
    ' "Address.City":1.
    If ForMongoDB Then
      If OrigValue <> Value Then
        Dim lFieldName As String = If(FieldName.Contains("."), """" & FieldName & """", FieldName)
        ' JSON holds a list of pairs without braces, and callers add the braces, so a comma is
        ' needed only after existing text.
        JSON &= If(JSON = "", "", ",") & lFieldName & ":" & Value
      End If
    Else
      JSON &= If(JSON = "", "", ",") & """" & FieldName & """:" & Value
    End If

  End Sub

  ''' <summary>
  ''' Adds a JSON field / value pair to the end of the passed JSON string
  ''' </summary>
  ''' <param name="ForMongoDB">Indicates ehther the name should be enclosed in quotes</param>
  ''' <param name="JSON">On input contains the JSON string to which the field / value pair will be added (if it has chanegd), on output, can be the same string extended with the addition of the field / value pair</param>
  ''' <param name="FieldName">The field name inside the object to be compressed</param>
  ''' <param name="Value">The value to be compressed</param>
  Private Shared Sub AddJSONPair(ByVal ForMongoDB As Boolean, ByRef JSON As String, ByVal FieldName As String, ByVal Value As String)

    If ForMongoDB Then
      Dim lFieldName As String = If(FieldName.Contains("."), """" & FieldName & """", FieldName)
      JSON &= If(JSON = "", "", ",") & lFieldName & ":" & Value
    Else
      JSON &= If(JSON = "", "", ",") & """" & FieldName & """:" & Value
    End If

  End Sub

#Region "IAPIUnorderedUniqueList"
  Private Shared Sub SerialiseJSONAPIUnorderedUniqueList(ByVal ForMongoDB As Boolean, ByRef JSON As String, ByVal ToSerialise As Object, ByVal MemberInfo As System.Reflection.MemberInfo, ByVal EmptyObject As Object)
    If ToSerialise Is Nothing = False Then
      Dim lEmptySerialisation As String = ""
      Dim lSerialisation As String = SerialiseJSONAPIUnorderedUniqueList_Intern(ForMongoDB, ToSerialise)

      If EmptyObject Is Nothing = False Then
        lEmptySerialisation = SerialiseJSONAPIUnorderedUniqueList_Intern(ForMongoDB, EmptyObject)
      End If

      ' The comparison is on the joined text, so the same items in another order count as a
      ' change, even though the list is unordered.
      AddJSONPairIfChanged(ForMongoDB, JSON, MemberInfo.Name, "[" & lSerialisation & "]", "[" & lEmptySerialisation & "]")
    End If
  End Sub

  Private Shared Function SerialiseJSONAPIUnorderedUniqueList_Intern(ByVal ForMongoDB As Boolean, ByVal ToSerialise As Object) As String
    Dim lSerialisation As String = ""

    Dim lMax As Integer = CType(ToSerialise, IAPIUnorderedUniqueList).Count
    If lMax = 0 Then
      Return ""
    End If

    For lCtr As Integer = 0 To lMax - 1

      ' Items are written through FormatJSONValueForOutput as simple values; their members are not
      ' walked.
      lSerialisation &= If(lSerialisation = "", "", ",") & FormatJSONValueForOutput(ForMongoDB, CType(ToSerialise, IAPIUnorderedUniqueList)(lCtr))

    Next

    Return lSerialisation

  End Function

#End Region

#Region "IAPIMongoList"
  ''' <summary>
  ''' Compresses the contents of a List(Of T) where members of that list may not be unique - such a list does not support set style list modifiers (add, remove) or flag based 
  ''' change notifications.
  ''' </summary>
  ''' <param name="ForMongoDB">Indicates whether the name should be enclosed in quotes</param>
  ''' <param name="JSON">On input contains the JSON string to which the field / value pair will be added (if it has chanegd), on output, can be the same string extended with the addition of the field / value pair</param>
  ''' <param name="Value">The value to be compressed</param>
  ''' <param name="MemberInfo">The member information on the field within the object to be compressed</param>
  Private Shared Sub SerialiseJSONMongoList(ByVal ForMongoDB As Boolean, ByRef JSON As String, ByVal Value As Object, ByVal MemberInfo As MemberInfo, ByVal EmptyValue As Object)

    If Value IsNot Nothing Then
      Dim lItemTypes() As Type = GenericArguments(Value.GetType)

      Dim lEmptyItem As Object = Nothing
      ' A default item is made only when the list has one generic argument of an object type and a
      ' default list was given. Activator.CreateInstance needs a parameterless constructor here.
      ' Without a default item, items are written in full.
      Dim lPrimitiveType As Boolean = lItemTypes.Count = 1 AndAlso Not Type.GetTypeCode(lItemTypes(0)) = TypeCode.Object
      If lItemTypes.Count = 1 AndAlso lPrimitiveType = False AndAlso EmptyValue IsNot Nothing Then
        lEmptyItem = Activator.CreateInstance(GenericArguments(EmptyValue.GetType())(0))
      End If

      Dim lEmptyString As String = ""
      Dim lSerialisation As String = SerialiseJSONMongoList_Intern(ForMongoDB, Value, lEmptyItem)

      If EmptyValue IsNot Nothing Then
        lEmptyString = SerialiseJSONMongoList_Intern(ForMongoDB, EmptyValue, lEmptyItem)
      End If

      ' In MongoDB mode a list with no written items is left out; the REST API always gets the
      ' pair, possibly as [].
      If lSerialisation <> "" OrElse Not ForMongoDB Then
        AddJSONPairIfChanged(ForMongoDB, JSON, MemberInfo.Name, "[" & lSerialisation & "]", "[" & lEmptyString & "]")

      End If

    End If

  End Sub

  ''' <summary>
  ''' Serialise the contents of a list that implements the IAPIMongoList interface
  ''' </summary>
  ''' <param name="Value">The value object being serialised</param>
  ''' <param name="EmptyObject">The Empty object for the passed Value variable (of the same type)</param>
  ''' <returns>String containing the serialisation of the list</returns>
  Private Shared Function SerialiseJSONMongoList_Intern(ByVal ForMongoDB As Boolean, ByVal Value As Object, ByVal EmptyObject As Object) As String

    Dim lSerialisation As String = ""

    Dim lCtr As Integer = TryCast(Value, ICollection).Count - 1
    For Ctr As Integer = 0 To lCtr

      Dim lItem As Object = TryCast(Value, ICollection).Cast(Of Object)().ElementAt(Ctr)
      ' Nothing items, and items with no text after comparison, are dropped. Positions in the
      ' written array can therefore differ from those in the list.
      If lItem Is Nothing = False Then

        Dim lItemSerialisation As String = ""

        SerialiseJSONNode(ForMongoDB, lItemSerialisation, lItem, lItem.GetType, EmptyObject)

        If lItemSerialisation <> "" Then
          lSerialisation &= If(lSerialisation = "", "", ",") & "{" & lItemSerialisation & "}"
        End If

      End If
    Next

    Return lSerialisation

  End Function

#End Region

#Region "APIIDListMember"
  Private Shared Sub SerialiseJSONAPIIDList(ByVal ForMongoDB As Boolean, ByRef JSON As String, ByVal Value As Object, ByVal MemberInfo As MemberInfo, ByVal EmptyValue As Object)

    If Value IsNot Nothing Then
      Dim lEmptyMember As Object = Nothing
      ' Members are compared against a fresh instance of the first member's runtime type, which
      ' needs a parameterless constructor. An empty list produces no text, so nothing is written
      ' for it in either mode.
      If TryCast(Value, ICollection).Count > 0 Then
        lEmptyMember = Activator.CreateInstance(TryCast(Value, ICollection).Cast(Of Object)().ElementAt(0).GetType)
      End If

      Dim lSerialisation As String = SerialiseJSONAPIIDList_Intern(ForMongoDB, Value, lEmptyMember)

      If lSerialisation <> "" Then
        ' This reads the private mlNextAPI_ID field declared on the immediate base type of the
        ' list's runtime type. If the list class does not derive directly from the type declaring
        ' that field, GetField returns Nothing and this line throws. The value is wrapped in
        ' NumberLong in both modes.
        Dim llNextAPI_ID As Long = CType(Value.GetType().BaseType.GetField("mlNextAPI_ID", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance).GetValue(Value), Long)

        If ForMongoDB Then
          AddJSONPair(ForMongoDB, JSON, MemberInfo.Name, "{mlNextAPI_ID:NumberLong(" & llNextAPI_ID & "),Values:[" & lSerialisation & "]}")
        Else
          AddJSONPair(ForMongoDB, JSON, MemberInfo.Name, "{""mlNextAPI_ID"":NumberLong(" & llNextAPI_ID & "),""Values"":[" & lSerialisation & "]}")
        End If


      End If

    End If

  End Sub

  ''' <summary>
  ''' Serialise the contents of a list that uses the APIIDListMember object as it's base type
  ''' </summary>
  ''' <param name="Value">The value object being serialised</param>
  ''' <param name="EmptyValue">The Empty object for the passed Value variable (of the same type)</param>
  ''' <returns>String containing the serialisation of the list</returns>
  Private Shared Function SerialiseJSONAPIIDList_Intern(ByVal ForMongoDB As Boolean, ByVal Value As Object, ByVal EmptyValue As Object) As String

    Dim lSerialisation As String = ""

    Dim lCtr As Integer = TryCast(Value, ICollection).Count - 1
    For Ctr As Integer = 0 To lCtr

      Dim lItem As APIIDListMember = CType(TryCast(Value, ICollection).Cast(Of Object)().ElementAt(Ctr), APIIDListMember)
      If lItem Is Nothing = False Then

        Dim lItemSerialisation As String = ""

        SerialiseJSONNode(ForMongoDB, lItemSerialisation, lItem, lItem.GetType, EmptyValue)

        If lItemSerialisation <> "" Then
          'as API IDs don't get included in the member serialisation (as they are zero by default - will be mapped to the API ID at unserialisation time), for members that have the value need to insert this first in the string
          If lItem.API_ID = 0 Then
            If ForMongoDB Then
              ' Example: a member with API_ID 0 and a changed Name is written as
              ' {mlAPI_ID:NumberLong(0),Name:...} in MongoDB mode.
              lItemSerialisation = "mlAPI_ID:NumberLong(0)," & lItemSerialisation
            Else
              lItemSerialisation = """mlAPI_ID"":NumberLong(0)," & lItemSerialisation
            End If
          End If

          lSerialisation &= If(lSerialisation = "", "", ",") & "{" & lItemSerialisation & "}"
        End If

      End If
    Next

    Return lSerialisation

  End Function

#End Region

#Region "APIDictionaryListMember"

  ''' <summary>
  ''' Expands the contents of the Object and adds it's JSON to the JSON String
  ''' </summary>
  ''' <param name="JSON">The JSON String to which the field objects should be added</param>
  ''' <param name="Value">The object being added</param>
  ''' <param name="MemberInfo">Member information about the member being processed</param>
  Private Shared Sub SerialiseJSONAPIDictionaryList(ByVal MaintainKeysDespiteDefaultValues As Boolean, ByVal ForMongoDB As Boolean, ByVal KeysArePrimitive As Boolean, ByVal DictValuesArePrimitive As Boolean, ByVal KeyFieldName As String, ByRef JSON As String, ByVal Value As Object, ByVal MemberInfo As MemberInfo, ByVal EmptyValue As Object)

    If Value IsNot Nothing Then

      Dim lEmptyMember As Object = Nothing
      ' Value is late-bound here and in the helper: it must expose Count, plus Keys and Values
      ' that can be indexed by position. A default member is made only for object values, from the
      ' first value's runtime type, and that type needs a parameterless constructor.
      If Value.Count > 0 AndAlso DictValuesArePrimitive = False Then
        lEmptyMember = Activator.CreateInstance(Value.Values(0).GetType)
      End If

      Dim lSerialisation As String = SerialiseJSONAPIDictionaryList_Intern(MaintainKeysDespiteDefaultValues, ForMongoDB, KeysArePrimitive, DictValuesArePrimitive, KeyFieldName, Value, lEmptyMember)

      If lSerialisation <> "" Then

        ' Entries are written as an array of objects. Each holds the key under KeyFieldName plus
        ' either a Value pair or the value's own fields, e.g. [{Id:k,Value:v}] when KeyFieldName
        ' is Id. When no entry produces text, the whole member is left out in both modes.
        AddJSONPair(ForMongoDB, JSON, MemberInfo.Name, "[" & lSerialisation & "]")

      End If

    End If

  End Sub

  ''' <summary>
  ''' Serialise the contents of a list that uses the APIDictionaryListMember object as it's base type
  ''' </summary>
  ''' <param name="Value">The value object being serialised</param>
  ''' <param name="EmptyValue">The Empty object for the passed Value variable (of the same type)</param>
  ''' <returns>String containing the serialisation of the list</returns>
  Private Shared Function SerialiseJSONAPIDictionaryList_Intern(ByVal MaintainKeysDespiteDefaultValues As Boolean, ByVal ForMongoDB As Boolean, ByVal KeysArePrimitive As Boolean, ByVal DictValuesArePrimitive As Boolean, ByVal KeyFieldName As String, ByVal Value As Object, ByVal EmptyValue As Object) As String

    Dim lSerialisation As String = ""

    Dim bIsCollection As Boolean = False
    Dim bClassChecked As Boolean = False
    For lCtr As Integer = 0 To Value.Count - 1

      Dim lKey As Object = Value.Keys(lCtr)
      Dim lValue As Object = Value.Values(lCtr)

      Dim lValueSerialisation As String = ""
      If lValue IsNot Nothing Then

        If bClassChecked = False Then
          ' The collection check is made once, on the first non-null value, and that answer is
          ' used for every later value in the dictionary.
          bIsCollection = lValue.GetType().GetInterface("ICollection") Is Nothing = False
          bClassChecked = True
        End If

        If bIsCollection Then
          ' The Items wrapper below is always added, so a collection value never gives empty text.
          ' Its entry is therefore always written, even when the collection equals the default.
          SerialiseJSONAPIDictionaryListCollection(ForMongoDB, lValueSerialisation, lValue, EmptyValue)

          If ForMongoDB Then
            lValueSerialisation = "Items:[" & lValueSerialisation & "]"
          Else
            lValueSerialisation = """Items"":[" & lValueSerialisation & "]"
          End If
        Else
          SerialiseJSONNode(ForMongoDB, lValueSerialisation, lValue, lValue.GetType, EmptyValue)
        End If

        Dim lKeySerialisation As String = ""
        If KeysArePrimitive Then
          lKeySerialisation = FormatJSONValueForOutput(ForMongoDB, lKey)
        Else
          ' Object keys are serialised with no default object, so they are never reduced to just
          ' their changed fields.
          SerialiseJSONNode(ForMongoDB, lKeySerialisation, lKey, lKey.GetType, Nothing)
          lKeySerialisation = "{" & lKeySerialisation & "}"
        End If
        Dim lOuterSerialisation As String = ""
        AddJSONPair(ForMongoDB, lOuterSerialisation, KeyFieldName, lKeySerialisation)
        ' An entry whose value matches its default gives empty text and is dropped along with its
        ' key, unless the member carries APIMaintainKeysDespiteDefaultValuesAttribute.
        If lValueSerialisation <> "" OrElse MaintainKeysDespiteDefaultValues = True Then
          If DictValuesArePrimitive Then
            ' Simple values go under a pair named Value; object values have their fields merged
            ' into the same object as the key.
            AddJSONPair(ForMongoDB, lOuterSerialisation, "Value", lValueSerialisation)
            lSerialisation &= If(lSerialisation = "", "", ",") & "{" & lOuterSerialisation & "}"
          Else
            lSerialisation &= If(lSerialisation = "", "", ",") & "{" & lOuterSerialisation & If(lValueSerialisation = "", "", ",") & lValueSerialisation & "}"
          End If
        End If
      End If
    Next

    Return lSerialisation

  End Function
#End Region

  Private Shared Sub SerialiseJSONAPIDictionaryListCollection(ByVal ForMongoDB As Boolean, ByRef JSON As String, ByVal ToSerialise As Object, ByVal EmptyObject As Object)
    If ToSerialise Is Nothing = False Then
      Dim lEmptySerialisation As String = ""
      Dim lSerialisation As String = SerialiseJSONCollection_Intern(ForMongoDB, ToSerialise)

      If EmptyObject Is Nothing = False Then
        lEmptySerialisation = SerialiseJSONCollection_Intern(ForMongoDB, EmptyObject)
      End If

      ' When the collection matches its default, JSON is left as passed in, which callers pass as
      ' empty.
      If lSerialisation <> lEmptySerialisation Then
        JSON = lSerialisation
      End If
    End If
  End Sub

#Region "Arrays"

  Private Shared Sub SerialiseJSONArray(ByVal ForMongoDB As Boolean, ByRef JSON As String, ByVal ToSerialise As Object, ByVal MemberInfo As System.Reflection.MemberInfo, ByVal EmptyObject As Object)
    If ToSerialise Is Nothing = False Then
      Dim lEmptySerialisation As String = ""
      Dim lSerialisation As String = SerialiseJSONArray_Intern(ForMongoDB, ToSerialise)

      If EmptyObject Is Nothing = False Then
        lEmptySerialisation = SerialiseJSONArray_Intern(ForMongoDB, EmptyObject)
      End If

      ' Arrays are compared as whole texts, so a reordered array counts as changed.
      AddJSONPairIfChanged(ForMongoDB, JSON, MemberInfo.Name, "[" & lSerialisation & "]", "[" & lEmptySerialisation & "]")
    End If
  End Sub

  Private Shared Function SerialiseJSONArray_Intern(ByVal ForMongoDB As Boolean, ByVal ToSerialise As Object) As String
    Dim lSerialisation As String = ""

    Dim lMax As Integer = TryCast(ToSerialise, Array).Length
    If lMax = 0 Then
      Return ""
    End If

    Dim lItemType As Type = ToSerialise.GetType.GetElementType
    Dim lTypeName As String = lItemType.Name

    ' Whether elements are simple is decided from the declared element type, not from each item.
    Dim bIsPrimitive As Boolean = Type.GetTypeCode(lItemType) <> TypeCode.Object
    Dim lEmptyMember As Object = Nothing

    For lCtr As Integer = 0 To lMax - 1

      Dim lItemSerialisation As String = ""

      Dim lItem As Object = TryCast(ToSerialise, Array)(lCtr)

      If lItem IsNot Nothing Then

        ' One default is made from the first non-null item's runtime type and reused for every
        ' later element; that type needs a parameterless constructor.
        If lEmptyMember Is Nothing AndAlso bIsPrimitive = False Then
          lEmptyMember = Activator.CreateInstance(lItem.GetType)
        End If

        SerialiseJSONNode(ForMongoDB, lItemSerialisation, lItem, lItem.GetType, lEmptyMember)

      End If
      ' A Nothing element of an object array is still written as {}, so element positions are
      ' kept.
      If bIsPrimitive = True Then
        lSerialisation &= If(lSerialisation = "", "", ",") & lItemSerialisation
      Else
        lSerialisation &= If(lSerialisation = "", "", ",") & "{" & lItemSerialisation & "}"
      End If
    Next

    Return lSerialisation

  End Function

#End Region

#End Region

End Class
