' Builds JSON fragments that describe how a value changed between an old and a new version:
' dictionaries, collections, base-class fields and whole objects. ProcessJSONAPIDictionaryList and
' ProcessJSONCollection wrap their _Intern functions, which return comma-joined fragments that the
' wrappers append to a caller-held JSON string under the property name. Nested objects are handed
' to ProcessJSONDiffNode, and items of lists whose base is APICustomMongoListMember also go
' through GetBaseClassDiff. GetJSONFastDiff is the top-level entry: it builds or reuses a cached
' schema for the type, then diffs the APIClone results of both objects. Every fragment is built by
' string concatenation, adding a comma only when the target already holds text.
Option Explicit On
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Text
Imports Newtonsoft.Json

Partial Public Class Core

#Region "JSON Generation"


  ''' <summary>MaintainOrder will, for dictionary properties, check if the order of keys has also changed and include a "New Order" entry in the JSON if so.</summary>
  Private Sub ProcessJSONAPIDictionaryList(MaintainOrder As Boolean, MaintainKeysDespiteDefaultValues As Boolean, KeyType As Type, DictValueType As Type, KeyFieldName As String, ByRef JSON As String, OldValue As Object, NewValue As Object, PropertyInfo As System.Reflection.PropertyInfo, ForceIncludeValuesRegardlessOfChange As Boolean)
    ' Receives the comma-joined new key order from the _Intern call; it stays empty when ordering
    ' is off or unchanged.
    Dim SORTChanges As String = ""
    Dim Changes As String = ProcessJSONAPIDictionaryList_Intern(MaintainOrder, MaintainKeysDespiteDefaultValues, KeyType, DictValueType, KeyFieldName, OldValue, NewValue, ForceIncludeValuesRegardlessOfChange, SORTChanges)
    ' With no order to report, the property is written as "%DL%Name":[...] and left out entirely
    ' when no entry changed. Once the order differs, a "%DO%Name" object with both Order and
    ' Changes arrays is written, even if Changes is empty.
    If SORTChanges = "" Then
      If Changes <> "" Then JSON &= If(JSON = "", "", ",") & """%DL%" & PropertyInfo.Name & """:[" & Changes & "]"
    Else
      JSON &= If(JSON = "", "", ",") & """%DO%" & PropertyInfo.Name & """:{Order:[" & SORTChanges & "],Changes:[" & Changes & "]}"
    End If

  End Sub
  ''' <summary>Core logic of ProcessJSONAPIDictionaryList</summary>
  Private Function ProcessJSONAPIDictionaryList_Intern(MaintainOrder As Boolean, MaintainKeysDespiteDefaultValues As Boolean, KeyType As Type, DictValueType As Type, KeyFieldName As String, OldValue As Object, NewValue As Object, ForceIncludeValuesRegardlessOfChange As Boolean, ByRef outNewOrder As String) As String

    outNewOrder = ""
    Dim OutChanges As String = ""

    ' Type codes split keys and values into primitives, which are formatted directly, and objects
    ' (TypeCode.Object), which are serialised and wrapped in braces.
    Dim TypeCodeKey As TypeCode = System.Type.GetTypeCode(KeyType)
    Dim TypeCodeValue As TypeCode = System.Type.GetTypeCode(DictValueType)
    Dim DictValueIsCollection As Boolean = DictValueType.GetInterface("ICollection") IsNot Nothing

    ' NewOldInnerKVs holds the serialised keys found in both versions so that Step 2 can skip
    ' them. The two order lists are filled only for non-object keys, because only those take part
    ' in the order check.
    Dim NewOldInnerKVs As New List(Of String)
    Dim NewOrderJSON As New List(Of String), OrigOrderJSON As New List(Of String)

    'Step 1: Note deletions and value changes
    ' Loop through all the list items of the OldValue. For each node, try to match it to its same item in the NewValue. If it doesn't appear in the NewValue, note it as a deleted value. 
    If OldValue IsNot Nothing Then
      ' Entries are read by position, and old and new entries are matched by their serialised key
      ' text rather than by key equality.
      For KVIndex As Integer = 0 To OldValue.Count - 1
        Dim VOrigInner As Object = OldValue.Values(KVIndex)
        Dim VOrigInnerKey As Object = OldValue.Keys(KVIndex)
        Dim KeyJSON_Old As String = ""
        If TypeCodeKey <> TypeCode.Object Then
          KeyJSON_Old = FormatJSONValueForOutput(True, VOrigInnerKey)
        Else
          SerialiseJSONNode(True, KeyJSON_Old, VOrigInnerKey, VOrigInnerKey.GetType, Nothing)
          KeyJSON_Old = "{" & KeyJSON_Old & "}"
        End If

        Dim NewIndex_ThisOldKVPair As Integer = -1
        If NewValue Is Nothing Then
          'This key has been deleted from the new version of the dictionary, so just save the key
          OutChanges &= If(OutChanges = "", "", ",") & "{API_Del:" & KeyJSON_Old & "}"
        Else
          'First, check if this key/value is still present and unchanged in the NewValue list - we don't know which
          'items have been added or removed or changed yet, so loop through the current NewValue list.
          Dim VInnerNew As Object = Nothing
          ' Linear search over the new entries for each old key, so the cost grows with the
          ' product of both counts; the first entry with identical key JSON wins.
          For NewCheckIndex As Integer = 0 To NewValue.Count - 1
            'This inner value might be an object - convert it to JSON to check it against other items in the list
            Dim KeyJSON_New As String = ""
            If TypeCodeKey <> TypeCode.Object Then
              KeyJSON_New = FormatJSONValueForOutput(True, NewValue.Keys(NewCheckIndex))
            Else
              SerialiseJSONNode(True, KeyJSON_New, NewValue.Keys(NewCheckIndex), NewValue.Keys(NewCheckIndex).GetType, Nothing)
              KeyJSON_New = "{" & KeyJSON_New & "}"
            End If

            If KeyJSON_New = KeyJSON_Old Then
              'We've found it - save the index
              VInnerNew = NewValue.Values(NewCheckIndex)
              NewOldInnerKVs.Add(KeyJSON_Old)
              ' OrigOrderJSON collects only the keys that survive, in their old order. Deleted
              ' keys therefore do not by themselves make the order differ.
              If TypeCodeKey <> TypeCode.Object Then OrigOrderJSON.Add(KeyJSON_Old)
              NewIndex_ThisOldKVPair = NewCheckIndex
              Exit For
            End If
          Next

          'Match found check
          If NewIndex_ThisOldKVPair = -1 Then
            'No match - this inner value is not present in the new list, so just save the key
            OutChanges &= If(OutChanges = "", "", ",") & "{API_Del:" & KeyJSON_Old & "}"
          Else
            'Match found
            Dim ValueChanged As Boolean = False
            Dim InnerChanges As String = ""
            ' For collection values, the flag returned by ProcessJSONCollection_Intern is set by a
            ' count change or by any item change, not only by reordering.
            If DictValueIsCollection Then
              'Collection
              Dim OrderChanged As Boolean = False
              Dim ListChanges As String = ProcessJSONCollection_Intern(VOrigInner, VInnerNew, ForceIncludeValuesRegardlessOfChange, OrderChanged)
              If ForceIncludeValuesRegardlessOfChange OrElse OrderChanged Then InnerChanges = """Items"":[" & ListChanges & "]"
            Else
              'Nested class
              ProcessJSONDiffNode(InnerChanges, VOrigInner, VInnerNew, ForceIncludeValuesRegardlessOfChange, ValueChanged, False)
            End If

            If InnerChanges <> "" OrElse ValueChanged Then
              ' Primitive values take InnerChanges as it stands, while object values have it
              ' wrapped in braces to form a JSON object.
              If TypeCodeValue <> TypeCode.Object Then
                OutChanges &= If(OutChanges = "", "", ",") & "{""" & KeyFieldName & """:" & KeyJSON_Old & ",""Value"":" & InnerChanges & "}"
              Else
                OutChanges &= If(OutChanges = "", "", ",") & "{""" & KeyFieldName & """:" & KeyJSON_Old & ",""Value"":{" & InnerChanges & "}}"
              End If
            End If

          End If
        End If
      Next
    End If

    ' Baseline that new entries are diffed against: a fresh instance of the first new value's
    ' type, applied to every new entry. It is Nothing when values are primitives, and it needs a
    ' parameterless constructor.
    Dim DefInner As Object = If(NewValue IsNot Nothing AndAlso NewValue.Count > 0 AndAlso System.Type.GetTypeCode(NewValue.Values(0).GetType) = TypeCode.Object, Activator.CreateInstance(NewValue.Values(0).GetType), Nothing)

    'Step 2: Process new values
    ' Only looking for inner key values which didn't appear in the OldValue list.
    If NewValue IsNot Nothing Then
      For KVIndex As Integer = 0 To NewValue.Count - 1
        Dim VNewInnerKey As Object = NewValue.Keys(KVIndex)
        Dim KeyJSON As String = ""
        If TypeCodeKey <> TypeCode.Object Then
          KeyJSON = FormatJSONValueForOutput(True, VNewInnerKey)
          NewOrderJSON.Add(KeyJSON)
        Else
          SerialiseJSONNode(True, KeyJSON, VNewInnerKey, VNewInnerKey.GetType, Nothing)
          KeyJSON = "{" & KeyJSON & "}"
        End If

        ' Keys matched in Step 1 were already diffed there, so only added keys are handled here.
        If Not NewOldInnerKVs.Contains(KeyJSON) Then
          Dim VNewInner As Object = NewValue.Values(KVIndex)
          Dim ValueChanged = False, InnerChanges As String = ""
          If DictValueIsCollection Then
            'Collection
            Dim OrderChanged As Boolean = False
            ' For collection values, DefInner is an empty instance of the collection type.
            ' ProcessJSONCollection_Intern then sees zero old items and flags a change whenever
            ' the new collection has items.
            Dim ListChanges As String = ProcessJSONCollection_Intern(DefInner, VNewInner, ForceIncludeValuesRegardlessOfChange, OrderChanged)
            If ForceIncludeValuesRegardlessOfChange OrElse OrderChanged Then InnerChanges = """Items"":[" & ListChanges & "]"
          Else
            'Nested class
            ProcessJSONDiffNode(InnerChanges, DefInner, VNewInner, ForceIncludeValuesRegardlessOfChange, ValueChanged, True)
          End If

          ' MaintainKeysDespiteDefaultValues keeps an added key even when its value equals the
          ' default. A primitive value with no diff is then written as {}.
          If InnerChanges <> "" OrElse ValueChanged OrElse MaintainKeysDespiteDefaultValues Then
            If TypeCodeValue <> TypeCode.Object Then
              OutChanges &= If(OutChanges = "", "", ",") & "{""" & KeyFieldName & """:" & KeyJSON & ",""Value"":" & If(InnerChanges = "", "{}", InnerChanges) & "}"
            Else
              OutChanges &= If(OutChanges = "", "", ",") & "{""" & KeyFieldName & """:" & KeyJSON & ",""Value"":{" & InnerChanges & "}}"
            End If
          End If
        End If
      Next
    End If

    ' Example: old keys "a","b","c" and new keys "a","c","b" give equal counts, but index 1
    ' differs ("b" vs "c"), so the order "a","c","b" is output.
    If MaintainOrder Then
      If TypeCodeKey <> TypeCode.Object Then
        Dim Different As Boolean = False
        If NewOrderJSON.Count = OrigOrderJSON.Count Then
          'Count is the same, so see if the order has also changed
          For OrderIndex As Integer = 0 To NewOrderJSON.Count - 1
            If NewOrderJSON(OrderIndex) <> OrigOrderJSON(OrderIndex) Then
              Different = True
              Exit For
            End If
          Next
        Else
          ' A differing count also means an added key. For example, old "a","b" and new
          ' "a","b","d" report the full new order even though the existing keys kept their places.
          Different = True
        End If

        If Different Then
          outNewOrder = ""
          For OrderIndex As Integer = 0 To NewOrderJSON.Count - 1
            outNewOrder &= If(outNewOrder = "", "", ",") & NewOrderJSON(OrderIndex)
          Next
        End If
      End If
    End If

    Return OutChanges
  End Function
  ''' <summary>
  ''' Writes "Name":[...] when values are forced or when the collection changed; otherwise it writes
  ''' nothing.
  ''' </summary>
  Private Sub ProcessJSONCollection(ByRef JSON As String, OldValue As Object, NewValue As Object, MemInfo As System.Reflection.MemberInfo, ForceIncludeValuesRegardlessOfChange As Boolean)
    Dim Changed As Boolean = False

    Dim ListChanges As String = ProcessJSONCollection_Intern(OldValue, NewValue, ForceIncludeValuesRegardlessOfChange, Changed)
    If ForceIncludeValuesRegardlessOfChange Then
      JSON &= If(JSON = "", "", ",") & """" & MemInfo.Name & """:[" & ListChanges & "]"
    Else
      If Changed Then JSON &= If(JSON = "", "", ",") & """" & MemInfo.Name & """:[" & ListChanges & "]"
    End If
  End Sub
  Private Function ProcessJSONCollection_Intern(OldValue As Object, NewValue As Object, ForceIncludeValuesRegardlessOfChange As Boolean, ByRef outChanged As Boolean) As String
    Dim ListChanges As String = ""

    'Get count of items
    Dim ItemCountOrig As Integer = If(OldValue Is Nothing, 0, TryCast(OldValue, ICollection).Count)
    Dim ItemCountNew As Integer = If(NewValue Is Nothing, 0, TryCast(NewValue, ICollection).Count)

    ' Both empty returns without touching outChanged, so callers must set it to False beforehand,
    ' as both callers here do.
    If ItemCountOrig = 0 AndAlso ItemCountNew = 0 Then
      Return ""
    End If

    ' The element type is taken from the first old item, or from the first new item when the old
    ' collection is empty, and it is applied to every item.
    Dim CollToCheckType As Object = If(ItemCountOrig = 0, NewValue, OldValue)

    Dim FirstItemType As Type = TryCast(CollToCheckType, ICollection).Cast(Of Object).ElementAtOrDefault(0).GetType
    Dim FirstItemTypeCode As TypeCode = System.Type.GetTypeCode(FirstItemType)

    ' A count change alone marks the collection as changed. Only the first ItemCountNew positions
    ' are written, so removed trailing items show up only through this flag.
    outChanged = ItemCountNew <> ItemCountOrig

    ' Items are compared by position; an insertion near the front shifts and changes every
    ' following item.
    For LISTIDX = 0 To ItemCountNew - 1
      If FirstItemTypeCode = TypeCode.Object Then
        'We've got a nested class in this list
        Dim CustomBase As Boolean = False
        ' The baseline is the old item at the same index, or a fresh instance of the element type
        ' when the old list is shorter or holds Nothing there.
        Dim TestInst As Object = If(LISTIDX < ItemCountOrig, TryCast(OldValue, ICollection).Cast(Of Object).ElementAtOrDefault(LISTIDX), Nothing)
        If TestInst Is Nothing Then
          TestInst = Activator.CreateInstance(FirstItemType)
        End If
        ' Items whose direct base is a generic APICustomMongoListMember get the fields of their
        ' declared base class diffed separately before the node diff.
        If TestInst.GetType.BaseType IsNot Nothing AndAlso TestInst.GetType.BaseType.IsGenericType AndAlso TestInst.GetType.BaseType.GetGenericTypeDefinition = GetType(APICustomMongoListMember(Of )) Then
          CustomBase = True
        End If

        Dim Diff As String = ""

        If CustomBase AndAlso FirstItemType.BaseType IsNot Nothing AndAlso FirstItemType.BaseType.Name <> "Object" Then
          Diff = GetBaseClassDiff(FirstItemType.BaseType, TestInst, TryCast(NewValue, ICollection).Cast(Of Object).ElementAtOrDefault(LISTIDX))
        End If

        Dim ValueChanged As Boolean = False
        ProcessJSONDiffNode(Diff, TestInst, TryCast(NewValue, ICollection).Cast(Of Object).ElementAtOrDefault(LISTIDX), ForceIncludeValuesRegardlessOfChange, ValueChanged, False)
        ' Each object item is written as {diff} even when its diff is empty, which keeps the
        ' positions aligned.
        If Diff <> "" Then outChanged = True
        ListChanges &= If(ListChanges = "", "", ",") & "{" & Diff & "}"
      Else
        ' Primitive items are compared with late-bound <> on Object. The new value is always
        ' written, so the output is the full new list whenever it is emitted.
        If LISTIDX < ItemCountOrig AndAlso TryCast(OldValue, ICollection).Cast(Of Object).ElementAtOrDefault(LISTIDX) <> TryCast(NewValue, ICollection).Cast(Of Object).ElementAtOrDefault(LISTIDX) Then
          outChanged = True
        End If
        ListChanges &= If(ListChanges = "", "", ",") & FormatJSONValueForOutput(True, TryCast(NewValue, ICollection).Cast(Of Object).ElementAtOrDefault(LISTIDX), FirstItemType)
      End If
    Next

    Return ListChanges
  End Function

  ''' <summary>
  ''' Diffs the fields declared by typ between two objects and returns "field":diff pairs. Either
  ''' object may be Nothing, in which case its field values count as Nothing.
  ''' </summary>
  Private Function GetBaseClassDiff(typ As Type, ObjOrig As Object, ObjNew As Object) As String
    Dim Diff As String = ""

    ' With these flags, GetFields returns typ's own private fields plus public inherited ones, but
    ' not private fields declared by its ancestors.
    For Each field As FieldInfo In typ.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
      Dim OrigFieldValue As Object = If(ObjOrig Is Nothing, Nothing, typ.GetField(field.Name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(ObjOrig))
      Dim NewFieldValue As Object = If(ObjNew Is Nothing, Nothing, typ.GetField(field.Name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(ObjNew))

      Dim ValueChanged As Boolean = False, NodeDiff As String = ""
      ProcessJSONDiffNode(NodeDiff, OrigFieldValue, NewFieldValue, False, ValueChanged, False)

      ' Fields that are Nothing in both objects produce no output.
      If OrigFieldValue IsNot Nothing OrElse NewFieldValue IsNot Nothing Then
        If System.Type.GetTypeCode(If(OrigFieldValue Is Nothing, NewFieldValue.GetType, OrigFieldValue.GetType)) = TypeCode.Object Then
          If ValueChanged OrElse NodeDiff <> "" Then Diff &= If(Diff = "", "", ",") & """" & field.Name & """:{" & NodeDiff & "}"
        Else
          ' A primitive diff that is only an empty JSON string literal counts as no change unless
          ' ValueChanged is set.
          If ValueChanged OrElse (NodeDiff <> "" AndAlso NodeDiff <> """""") Then Diff &= If(Diff = "", "", ",") & """" & field.Name & """:" & NodeDiff
        End If

      End If
    Next


    Return Diff
  End Function

  ''' <summary>
  ''' Maps a type code to a literal for an empty value. Dates and 64-bit integers use shell-style
  ''' ISODate(...) and NumberLong(0) wrappers.
  ''' </summary>
  Private Function NullJSONVal(ForTypeCode As TypeCode) As String
    Select Case ForTypeCode
      Case TypeCode.String : Return """"""
      Case TypeCode.DateTime : Return "ISODate(""" & GetISODateString(Nothing) & """)"
      Case TypeCode.Object : Return "{}"
      Case TypeCode.Int64 : Return "NumberLong(0)"
      ' Integer 0 is returned through the String function, so it becomes "0".
      Case Else : Return 0
    End Select
  End Function
  ''' <summary>
  ''' Top-level diff of two instances of T. It returns the changes wrapped in braces, and a missing
  ''' original is treated as a freshly constructed T.
  ''' </summary>
  Private Function GetJSONFastDiff(Of T As New)(OriginalObject As T, UpdatedObject As T) As String
    Dim Diff As New StringBuilder

    If OriginalObject Is Nothing Then OriginalObject = Activator.CreateInstance(Of T)()

    ' Both objects must have the same runtime type, since the schema is built from T and both
    ' objects are walked against it.
    If (OriginalObject.GetType <> UpdatedObject.GetType) Then
      Throw New Exception("Original object is of type '" & OriginalObject.GetType.Name & "', but updated object is of type '" & UpdatedObject.GetType.Name & "'.")
    End If

    Dim ObjectSchema As clsSBSchema = Nothing
    ' The lookup and the insert happen under one lock, so two threads cannot both build a schema
    ' and add it for the same type.
    SyncLock Schemas
      ' The cache is keyed by the type's AssemblyQualifiedName, as in APIClone.
      If Not Schemas.TryGetValue(GetType(T).AssemblyQualifiedName, ObjectSchema) Then
        'We haven't generated this schema before - generate and save it now
        ObjectSchema = New clsSBSchema
        ObjectSchema.AddRoot(Of T)()
        GetNodeSBSchema(GetType(T).Name, ObjectSchema, GetType(T))
        Schemas.Add(GetType(T).AssemblyQualifiedName, ObjectSchema)
      End If
    End SyncLock

    Dim OrigClone As Object = APIClone(Of T)(OriginalObject), UpdatedClone As Object = APIClone(Of T)(UpdatedObject)
    Dim ValueChanged As Boolean = False
    ' This overload walks the cached schema, starting from T's name, and writes into the
    ' StringBuilder.
    ProcessJSONDiffNode(Diff, ObjectSchema, Nothing, GetType(T).Name, False, OrigClone, UpdatedClone, False, ValueChanged, False)

    Return "{" & Diff.ToString & "}"

  End Function
#End Region

End Class
