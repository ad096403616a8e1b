' Stand-in for the vendor API's document handling: reads the Mongo-style JSON that ObsaTo.Core
' writes (unquoted keys, ISODate(...), NumberLong(...), ObjectId(...)) and applies Core's diffs
' (GetJSONDiff: %UL%, %IL%, %DL%, %DO% keys, Mongo lists keyed by _id, positional collections)
' to a stored document, issuing the ids the server owns (APIIDList mlAPI_ID, Mongo list _id).
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Reflection

Public Module MongoJson

    Private Const RAW_MARK As Char = ChrW(1)

    ''' <summary>Parses Core's JSON; Name(...) values such as ISODate("...") are kept verbatim as JRaw.</summary>
    Public Function Parse(text As String) As JToken
        Dim sb As New StringBuilder
        Dim i As Integer = 0
        While i < text.Length
            Dim c As Char = text(i)
            If c = """"c Then
                Dim j As Integer = SkipString(text, i)
                sb.Append(text, i, j - i)
                i = j
            ElseIf Char.IsLetter(c) Then
                Dim j As Integer = i
                While j < text.Length AndAlso (Char.IsLetterOrDigit(text(j)) OrElse text(j) = "_"c)
                    j += 1
                End While
                If j < text.Length AndAlso text(j) = "("c Then
                    Dim k As Integer = j + 1
                    While k < text.Length AndAlso text(k) <> ")"c
                        k = If(text(k) = """"c, SkipString(text, k), k + 1)
                    End While
                    sb.Append(JsonConvert.ToString(RAW_MARK & text.Substring(i, k + 1 - i)))
                    i = k + 1
                Else
                    sb.Append(text, i, j - i)
                    i = j
                End If
            Else
                sb.Append(c)
                i += 1
            End If
        End While
        Dim t As JToken = JToken.Parse(sb.ToString)
        Dim values As List(Of JValue) = If(TypeOf t Is JContainer, CType(t, JContainer).DescendantsAndSelf.OfType(Of JValue).ToList, New List(Of JValue) From {CType(t, JValue)})
        For Each v As JValue In values
            If v.Type = JTokenType.String AndAlso CStr(v.Value).StartsWith(RAW_MARK) Then
                Dim raw As New JRaw(CStr(v.Value).Substring(1))
                If v.Parent Is Nothing Then Return raw
                v.Replace(raw)
            End If
        Next
        Return t
    End Function

    Private Function SkipString(text As String, start As Integer) As Integer
        Dim i As Integer = start + 1
        While i < text.Length AndAlso text(i) <> """"c
            If text(i) = "\"c Then i += 1
            i += 1
        End While
        Return i + 1
    End Function

    Public Function Write(t As JToken) As String
        Return If(t Is Nothing, "{}", t.ToString(Formatting.None))
    End Function

    ''' <summary>The plain text of a scalar: NumberLong(5) gives 5, ObjectId("a1") gives a1.</summary>
    Public Function KeyText(t As JToken) As String
        If t Is Nothing Then Return ""
        If TypeOf t Is JRaw Then
            Dim s As String = t.ToString
            Dim p As Integer = s.IndexOf("("c)
            Return s.Substring(p + 1, s.Length - p - 2).Trim(""""c)
        End If
        If t.Type = JTokenType.Object OrElse t.Type = JTokenType.Array Then Return t.ToString(Formatting.None)
        Return CStr(CType(t, JValue).Value)
    End Function

    ''' <summary>Applies a Core diff (or a whole document, which merges the same way) to Target.</summary>
    Public Sub ApplyDiff(Target As JObject, Diff As JObject, TargetType As Type)
        For Each p As JProperty In Diff.Properties.ToList
            Dim name As String = p.Name
            If name.StartsWith("%UL%") Then
                ApplyUnorderedList(Target, name.Substring(4), CType(p.Value, JArray))
            ElseIf name.StartsWith("%IL") Then
                Dim field As String = name.Substring(name.IndexOf("%"c, 1) + 1)
                ApplyIDList(Target, field, CType(p.Value, JArray), ItemTypeOf(FieldTypeOf(TargetType, field)))
            ElseIf name.StartsWith("%DL%") Then
                ApplyDictionaryList(Target, name.Substring(4), CType(p.Value, JArray), FieldTypeOf(TargetType, name.Substring(4)))
            ElseIf name.StartsWith("%DO%") Then
                Dim field As String = name.Substring(4)
                ApplyDictionaryList(Target, field, CType(p.Value("Changes"), JArray), FieldTypeOf(TargetType, field))
                OrderDictionaryList(CType(Target(field), JArray), CType(p.Value("Order"), JArray))
            ElseIf p.Value.Type = JTokenType.Array Then
                Target(name) = ApplyArray(TryCast(Target(name), JArray), CType(p.Value, JArray), FieldTypeOf(TargetType, name))
            ElseIf p.Value.Type = JTokenType.Object Then
                Dim inner As JObject = TryCast(Target(name), JObject)
                If inner Is Nothing Then inner = New JObject
                ApplyDiff(inner, CType(p.Value, JObject), FieldTypeOf(TargetType, name))
                Target(name) = inner
            Else
                Target(name) = p.Value.DeepClone
            End If
        Next
        AssignIDListIds(Target)
    End Sub

    Private Sub ApplyUnorderedList(Target As JObject, Field As String, Ops As JArray)
        Dim items As JArray = TryCast(Target(Field), JArray)
        If items Is Nothing Then items = New JArray
        For Each op As JObject In Ops
            For Each p As JProperty In op.Properties
                Dim found As JToken = items.FirstOrDefault(Function(x) KeyText(x) = KeyText(p.Value))
                Select Case p.Name
                    Case "add"
                        If found Is Nothing Then items.Add(p.Value.DeepClone)
                    Case "del"
                        If found IsNot Nothing Then found.Remove()
                    Case "1st"
                        If found IsNot Nothing Then found.Remove()
                        items.AddFirst(p.Value.DeepClone)
                End Select
            Next
        Next
        Target(Field) = items
    End Sub

    Private Sub ApplyIDList(Target As JObject, Field As String, Ops As JArray, ItemType As Type)
        Dim list As JObject = TryCast(Target(Field), JObject)
        If list Is Nothing Then list = New JObject From {{"mlNextAPI_ID", New JRaw("NumberLong(1)")}, {"Values", New JArray}}
        Dim values As JArray = CType(list("Values"), JArray)
        For Each op As JObject In Ops
            If op("API_Del") IsNot Nothing Then
                Dim gone As JToken = values.FirstOrDefault(Function(x) KeyText(x("mlAPI_ID")) = KeyText(op("API_Del")))
                If gone IsNot Nothing Then gone.Remove()
            Else
                Dim apiId As Long = CLng(KeyText(op("API_ID")))
                Dim changes As JObject = CType(op.DeepClone, JObject)
                changes.Remove("API_ID")
                Dim item As JObject = Nothing
                If apiId > 0 Then item = CType(values.FirstOrDefault(Function(x) KeyText(x("mlAPI_ID")) = CStr(apiId)), JObject)
                If item Is Nothing Then
                    item = New JObject From {{"mlAPI_ID", New JRaw("NumberLong(0)")}}
                    values.Add(item)
                End If
                ApplyDiff(item, changes, ItemType)
            End If
        Next
        Target(Field) = list
    End Sub

    ''' <summary>Gives every APIIDList item without an id the list's next id, as the server owns them.</summary>
    Private Sub AssignIDListIds(Target As JObject)
        For Each p As JProperty In Target.Properties
            Dim list As JObject = TryCast(p.Value, JObject)
            If list Is Nothing OrElse list("mlNextAPI_ID") Is Nothing OrElse TypeOf list("Values") IsNot JArray Then Continue For
            Dim nextId As Long = Math.Max(1, CLng(KeyText(list("mlNextAPI_ID"))))
            For Each item As JObject In CType(list("Values"), JArray).OfType(Of JObject)
                Dim id As String = KeyText(item("mlAPI_ID"))
                If id = "" OrElse id = "0" Then
                    item("mlAPI_ID") = New JRaw("NumberLong(" & nextId & ")")
                    nextId += 1
                Else
                    nextId = Math.Max(nextId, CLng(id) + 1)
                End If
            Next
            list("mlNextAPI_ID") = New JRaw("NumberLong(" & nextId & ")")
        Next
    End Sub

    Private Sub ApplyDictionaryList(Target As JObject, Field As String, Ops As JArray, DictType As Type)
        Dim items As JArray = TryCast(Target(Field), JArray)
        If items Is Nothing Then items = New JArray
        Dim valueType As Type = If(DictType Is Nothing, Nothing, GenericArgs(DictType).LastOrDefault)
        For Each op As JObject In Ops
            If op("API_Del") IsNot Nothing Then
                Dim keyName As String = DictionaryKeyName(items, Nothing)
                Dim gone As JToken = items.FirstOrDefault(Function(x) KeyText(x(keyName)) = KeyText(op("API_Del")))
                If gone IsNot Nothing Then gone.Remove()
                Continue For
            End If
            Dim keyProp As JProperty = op.Properties.First(Function(x) x.Name <> "Value")
            Dim item As JObject = CType(items.FirstOrDefault(Function(x) KeyText(x(keyProp.Name)) = KeyText(keyProp.Value)), JObject)
            If item Is Nothing Then
                item = New JObject From {{keyProp.Name, keyProp.Value.DeepClone}}
                items.Add(item)
            End If
            Dim v As JToken = op("Value")
            If TypeOf v Is JObject AndAlso (item("Value") Is Nothing OrElse item("Value").Type = JTokenType.Object) AndAlso CType(v, JObject).Count > 0 Then
                ApplyDiff(item, CType(v, JObject), valueType)
            ElseIf v IsNot Nothing AndAlso Not (TypeOf v Is JObject AndAlso CType(v, JObject).Count = 0) Then
                item("Value") = v.DeepClone
            End If
        Next
        Target(Field) = items
    End Sub

    Private Function DictionaryKeyName(Items As JArray, Fallback As String) As String
        Dim first As JObject = Items.OfType(Of JObject).FirstOrDefault
        Return If(first Is Nothing, Fallback, first.Properties.First.Name)
    End Function

    Private Sub OrderDictionaryList(Items As JArray, Order As JArray)
        If Items Is Nothing OrElse Order Is Nothing OrElse Items.Count = 0 Then Return
        Dim keyName As String = DictionaryKeyName(Items, "")
        Dim ordered As List(Of JToken) = Items.OrderBy(Function(x) Order.ToList.FindIndex(Function(o) KeyText(o) = KeyText(x(keyName)))).ToList
        Items.Clear()
        For Each x As JToken In ordered
            Items.Add(x)
        Next
    End Sub

    ''' <summary>
    ''' Mongo lists (items keyed by _id; new items get a server id, API_Del removes) or plain
    ''' collections, which Core sends position by position with {} for an unchanged item.
    ''' </summary>
    Private Function ApplyArray(Stored As JArray, Diff As JArray, FieldType As Type) As JArray
        Dim idKind As String = MongoIdKind(FieldType)
        Dim isMongo As Boolean = idKind <> "" OrElse
            Diff.OfType(Of JObject).Any(Function(x) x("_id") IsNot Nothing) OrElse
            (Stored IsNot Nothing AndAlso Stored.OfType(Of JObject).Any(Function(x) x("_id") IsNot Nothing))
        Dim itemType As Type = ItemTypeOf(FieldType)
        If Not isMongo Then
            Dim result As New JArray
            For i As Integer = 0 To Diff.Count - 1
                Dim old As JObject = If(Stored IsNot Nothing AndAlso i < Stored.Count, TryCast(Stored(i), JObject), Nothing)
                If TypeOf Diff(i) Is JObject AndAlso old IsNot Nothing Then
                    Dim merged As JObject = CType(old.DeepClone, JObject)
                    ApplyDiff(merged, CType(Diff(i), JObject), itemType)
                    result.Add(merged)
                ElseIf TypeOf Diff(i) Is JObject Then
                    Dim fresh As New JObject
                    ApplyDiff(fresh, CType(Diff(i), JObject), itemType)
                    result.Add(fresh)
                Else
                    result.Add(Diff(i).DeepClone)
                End If
            Next
            Return result
        End If
        Dim items As JArray = If(Stored, New JArray)
        If idKind = "" Then idKind = If(items.OfType(Of JObject).Any(Function(x) TypeOf x("_id") Is JRaw AndAlso x("_id").ToString.StartsWith("ObjectId")), "ObjectId", "Long")
        For Each op As JObject In Diff.OfType(Of JObject)
            Dim changes As JObject = CType(op.DeepClone, JObject)
            changes.Remove("_id")
            changes.Remove("API_Del")
            If op("_id") IsNot Nothing Then
                Dim item As JObject = CType(items.FirstOrDefault(Function(x) KeyText(x("_id")) = KeyText(op("_id"))), JObject)
                If op("API_Del") IsNot Nothing Then
                    If item IsNot Nothing Then item.Remove()
                ElseIf item IsNot Nothing Then
                    ApplyDiff(item, changes, itemType)
                Else
                    item = New JObject From {{"_id", op("_id").DeepClone}}
                    ApplyDiff(item, changes, itemType)
                    items.Add(item)
                End If
            Else
                Dim item As New JObject From {{"_id", NewMongoId(items, idKind)}}
                ApplyDiff(item, changes, itemType)
                items.Add(item)
            End If
        Next
        Return items
    End Function

    Private Function NewMongoId(Items As JArray, Kind As String) As JToken
        Select Case Kind
            Case "ObjectId"
                Return New JRaw("ObjectId(""" & Guid.NewGuid.ToString("N").Substring(0, 24) & """)")
            Case "String"
                Return New JValue(Guid.NewGuid.ToString("N"))
            Case Else
                Dim max As Long = 0
                For Each x As JObject In Items.OfType(Of JObject)
                    Dim n As Long
                    If Long.TryParse(KeyText(x("_id")), n) Then max = Math.Max(max, n)
                Next
                Return New JRaw("NumberLong(" & (max + 1) & ")")
        End Select
    End Function

#Region "Type hints from ObsaTo's own classes"
    Public Function FieldTypeOf(t As Type, Name As String) As Type
        While t IsNot Nothing
            Dim f As FieldInfo = t.GetField(Name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
            If f IsNot Nothing Then Return f.FieldType
            t = t.BaseType
        End While
        Return Nothing
    End Function

    Private Function GenericArgs(t As Type) As Type()
        While t IsNot Nothing AndAlso Not t.IsGenericType
            t = t.BaseType
        End While
        Return If(t Is Nothing, New Type() {}, t.GetGenericArguments)
    End Function

    Public Function ItemTypeOf(ListType As Type) As Type
        If ListType Is Nothing Then Return Nothing
        If ListType.IsArray Then Return ListType.GetElementType
        Return GenericArgs(ListType).FirstOrDefault
    End Function

    ''' <summary>"ObjectId", "Long", "String" for Core's Mongo list types, "" otherwise.</summary>
    Private Function MongoIdKind(ListType As Type) As String
        If ListType Is Nothing OrElse Not ListType.IsGenericType Then Return ""
        Dim def As String = ListType.GetGenericTypeDefinition.Name
        If def.StartsWith("APIMongoList") Then Return "ObjectId"
        If Not def.StartsWith("APICustomMongoList") Then Return ""
        Dim keyType As Type = GenericArgs(ItemTypeOf(ListType).BaseType).FirstOrDefault
        Return If(keyType Is GetType(String), "String", "Long")
    End Function
#End Region

End Module
