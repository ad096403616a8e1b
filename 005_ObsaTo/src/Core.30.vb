' Builds JSON change fragments for list-valued and dictionary-valued fields by comparing an old
' and a new value of the same field. Each routine matches old entries to new ones, by Mongo_Id for
' lists and by serialised key for dictionaries. Unmatched old entries get a deletion marker,
' matched ones are diffed through ProcessJSONDiffNode or ProcessJSONCollection_Intern, and
' remaining new entries are diffed against a blank instance. The _Intern routines write bare
' comma-separated entries into a scratch builder and report changes through ByRef flags. Their
' wrappers decide whether, and under which field name, that array reaches the caller's builder.
' Comma placement everywhere depends on whether the target builder is still empty.
Imports System.IO
Imports System.Reflection
Imports System.Text

Partial Public Class Core

    ''' <summary>
    ''' Writes one JSON object per changed, deleted or inserted list item. Mongo_Id is read
    ''' late-bound from each element. Matched new items are removed from NewValue, so the caller's
    ''' new collection is shortened as a side effect and the insert pass below sees only the
    ''' leftovers.
    ''' </summary>
    Private Sub ProcessJSONAPIMongoList_Intern(ByRef sb As StringBuilder, ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal UseObjectID As Boolean, ByVal ForceIncludeValuesRegardlessOfChange As Boolean)
        ' Type code of the first generic argument of the item type's base class. The insert pass
        ' uses it to get the null form that an unset id is compared against.
        Dim tcValue As TypeCode = Type.GetTypeCode(SchemaItem.Collection.ItemType.BaseType.GetGenericArguments()(0))
        Dim ChildSchema As clsSBSchema.SchemaItem = Nothing
        If (SchemaItem.IsCollection) Then
            ' Items of an object type get their own schema, looked up under Path plus the item
            ' type name, and that extended path is also what the recursive diff receives;
            ' otherwise the list's own SchemaItem is reused.
            If (SchemaItem.Collection.ItemTypeCode = TypeCode.Object) Then
                ChildSchema = Schema.GetSchema(Path & "\" & SchemaItem.Collection.ItemType.Name)
            End If
        End If
        If (Not (OldValue Is Nothing)) Then
            For OldItemIdx As Integer = 0 To (TryCast(OldValue, ICollection).Count - 1)
                Dim OldItem As Object = TryCast(OldValue, ICollection)(OldItemIdx)
                ' With no new list every old item is deleted. The id is wrapped as ObjectId("...")
                ' when UseObjectID is set and formatted as a plain JSON value otherwise, e.g.
                ' {"_id":ObjectId("a1"),"API_Del":true}.
                If (NewValue Is Nothing) Then
                    sb.Append(If(sb.Length = 0, "", ",") & "{""_id"":" & If(UseObjectID, "ObjectId(""" & OldItem.Mongo_Id & """)", FormatJSONValueForOutput(True, OldItem.Mongo_Id)) & ",""API_Del"":true}")
                Else
                    Dim NewIdx As Integer = (-1)
                    ' Linear search by id that stops at the first match, so n old and m new items
                    ' cost up to n*m comparisons.
                    For NewItemIdx As Integer = 0 To (TryCast(NewValue, ICollection).Count - 1)
                        If ((TryCast(NewValue, ICollection)(NewItemIdx).Mongo_Id = OldItem.Mongo_Id)) Then
                            NewIdx = NewItemIdx
                            Exit For
                        End If
                    Next
                    ' An old id that is absent from the new list means the item was removed.
                    If (NewIdx = (-1)) Then
                        sb.Append(If(sb.Length = 0, "", ",") & "{""_id"":" & If(UseObjectID, "ObjectId(""" & OldItem.Mongo_Id & """)", FormatJSONValueForOutput(True, OldItem.Mongo_Id)) & ",""API_Del"":true}")
                    Else
                        Dim bIdChanged As Boolean = False
                        Dim ThisSB As New StringBuilder()
                        ' ThisSB collects the item's changed fields without braces or an id, and
                        ' bIdChanged is handed to the diff so it can flag a change.
                        If (ChildSchema Is Nothing) Then
                            ProcessJSONDiffNode(ThisSB, Schema, SchemaItem, Path, True, OldItem, TryCast(NewValue, ICollection)(NewIdx), ForceIncludeValuesRegardlessOfChange, bIdChanged, False)
                        Else
                            ProcessJSONDiffNode(ThisSB, Schema, ChildSchema, Path & "\" & SchemaItem.Collection.ItemType.Name, True, OldItem, TryCast(NewValue, ICollection)(NewIdx), ForceIncludeValuesRegardlessOfChange, bIdChanged, False)
                        End If

                        ' A matched item is written only when its diff produced text, the diff
                        ' flagged a change, or values are forced. The id always leads so the
                        ' receiver can locate the item.
                        If (ThisSB.Length > 0 Or bIdChanged Or ForceIncludeValuesRegardlessOfChange) Then
                            sb.Append(If(sb.Length = 0, "", ",") & "{""_id"":" & If(UseObjectID, "ObjectId(""" & OldItem.Mongo_Id & """)", FormatJSONValueForOutput(True, OldItem.Mongo_Id)) & "," & ThisSB.ToString & "}")
                        End If
                        ' Dropping the matched item keeps it out of the insert pass. Because this
                        ' shrinks NewValue, the inner search bound is re-read each time the inner
                        ' For starts.
                        NewValue.RemoveAt(NewIdx)
                    End If
                End If
            Next
        End If
        If (Not (NewValue Is Nothing)) Then
            Dim NewList As ICollection = TryCast(NewValue, ICollection)
            Dim TypeArg As Object = Nothing
            ' A default instance of the first new item's runtime type serves as the old side for
            ' inserts, so every field that differs from its default is emitted. It stays Nothing
            ' for an empty list or for non-object items.
            If ((NewList.Count > 0) AndAlso (Type.GetTypeCode(NewList(0).GetType()) = TypeCode.Object)) Then
                TypeArg = Activator.CreateInstance(NewList(0).GetType())
            End If
            For NewItemIdx As Integer = 0 To (NewList.Count - 1)
                ' Only items whose id is Nothing, or formats to the null JSON value for tcValue,
                ' are written here as inserts. Leftover items that carry an id are not emitted by
                ' this pass.
                If ((NewList(NewItemIdx).Mongo_Id Is Nothing) OrElse (FormatJSONValueForOutput(True, NewList(NewItemIdx).Mongo_Id) = NullJSONVal(tcValue))) Then
                    Dim ThisSB As New StringBuilder()
                    If (ChildSchema Is Nothing) Then
                        ProcessJSONDiffNode(ThisSB, Schema, SchemaItem, Path, True, TypeArg, TryCast(NewValue, ICollection)(NewItemIdx), ForceIncludeValuesRegardlessOfChange, False, False)
                    Else
                        ProcessJSONDiffNode(ThisSB, Schema, ChildSchema, Path & "\" & SchemaItem.Collection.ItemType.Name, True, TypeArg, TryCast(NewValue, ICollection)(NewItemIdx), ForceIncludeValuesRegardlessOfChange, False, False)
                    End If
                    ' An insert has no _id member, only braces around its diff against the blank
                    ' instance.
                    sb.Append(If(sb.Length = 0, "", ",") & "{" & ThisSB.ToString & "}")
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Appends a dictionary field's changes under a prefixed field name. Unchanged key order gives
    ''' "%DL%Name":[...], and a new order reported by the inner routine gives
    ''' "%DO%Name":{Order:[...],Changes:[...]}.
    ''' </summary>
    Private Sub ProcessJSONAPIDictionaryList(ByRef sb As StringBuilder, ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal ForceIncludeValuesRegardlessOfChange As Boolean)
        Dim NewOrder As String = ""
        Dim APIDictionaryList As clsSBSchema.APIDictionaryList = SchemaItem.APIDictionaryList
        Dim sbTemp As New StringBuilder()
        ProcessJSONAPIDictionaryList_Intern(sbTemp, Schema, SchemaItem, Path, OldValue, NewValue, ForceIncludeValuesRegardlessOfChange, NewOrder)

        ' Without an order change the field is skipped entirely when no entry changed.
        If (NewOrder = "") Then
            If (sbTemp.Length > 0) Then

                sb.Append(If(sb.Length = 0, "", ",") & """%DL%" & SchemaItem.FieldInfo.Name & """:[" & sbTemp.ToString() & "]")

            End If
        Else

            ' An order change forces output even when Changes is empty. Order and Changes are
            ' written as unquoted member names.
            sb.Append(If(sb.Length = 0, "", ",") & """%DO%" & SchemaItem.FieldInfo.Name & """:{Order:[" & NewOrder & "],Changes:[" & sbTemp.ToString() & "]}")

        End If
    End Sub

    ''' <summary>
    ''' Diffs two dictionary-like values entry by entry, reading Count, Keys(i) and Values(i)
    ''' late-bound by position. Keys are compared by their JSON text: object keys are serialised
    ''' with SerialiseJSONNode and wrapped in braces, and other keys go through
    ''' FormatJSONValueForOutput. outNewOrder is reset here and only filled when the order of simple
    ''' keys changed.
    ''' </summary>
    Private Sub ProcessJSONAPIDictionaryList_Intern(ByRef sb As StringBuilder, ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal ForceIncludeValuesRegardlessOfChange As Boolean, ByRef outNewOrder As String)
        Dim APIDictionaryList As clsSBSchema.APIDictionaryList = SchemaItem.APIDictionaryList
        outNewOrder = ""
        ' Despite its name, tcKey is the type code of the value type. bSimpleValue decides whether
        ' a changed value is written bare or wrapped in braces.
        Dim tcKey As TypeCode = Type.GetTypeCode(APIDictionaryList.ValueType)
        Dim bSimpleValue As Boolean = (tcKey <> TypeCode.Object)
        ' Holds the keys of old entries that were found in the new dictionary, and the insert pass
        ' skips these.
        Dim AllNewJSON As New List(Of String)
        Dim ChildSchema As clsSBSchema.SchemaItem = Nothing
        If (APIDictionaryList.ValueTypeCode = TypeCode.Object) Then
            ChildSchema = Schema.GetSchema(Path & "\" & APIDictionaryList.ValueType.Name)
        End If
        ' OldOrderSimple receives matched keys in old order and NewOrderSimple receives all new
        ' keys in new order, both only for non-object keys. Together they feed the reorder check
        ' at the end.
        Dim OldOrderSimple As New List(Of String)
        Dim NewOrderSimple As New List(Of String)

        If (Not (OldValue Is Nothing)) Then
            For OldItemIdx As Integer = 0 To (OldValue.Count - 1)
                Dim OldItem As Object = OldValue.Values(OldItemIdx)
                Dim OldItemKey As Object = OldValue.Keys(OldItemIdx)
                Dim OldItemKeyJSON As String = ""
                If (APIDictionaryList.KeyTypeCode = TypeCode.Object) Then
                    SerialiseJSONNode(True, OldItemKeyJSON, OldItemKey, OldItemKey.GetType(), Nothing)
                    OldItemKeyJSON = "{" & OldItemKeyJSON & "}"
                Else
                    OldItemKeyJSON = FormatJSONValueForOutput(True, OldItemKey)
                End If
                Dim lNewIdx As Integer = (-1)
                If (NewValue Is Nothing) Then
                    sb.Append(If(sb.Length = 0, "", ",") & "{API_Del:" & OldItemKeyJSON & "}")
                Else
                    Dim NewItem As Object = Nothing
                    ' Each new key is re-serialised for every old entry, so matching costs up to
                    ' n*m key serialisations.
                    For NewItemIdx As Integer = 0 To (NewValue.Count - 1)

                        Dim NewItemKeyJSON As String = ""
                        If (APIDictionaryList.KeyTypeCode = TypeCode.Object) Then
                            SerialiseJSONNode(True, NewItemKeyJSON, NewValue.Keys(NewItemIdx), NewValue.Keys(NewItemIdx).GetType(), Nothing)
                            NewItemKeyJSON = "{" & NewItemKeyJSON & "}"
                        Else
                            NewItemKeyJSON = FormatJSONValueForOutput(True, NewValue.Keys(NewItemIdx))
                        End If
                        If (NewItemKeyJSON = OldItemKeyJSON) Then
                            NewItem = NewValue.Values(NewItemIdx)
                            ' Recording the match here both excludes the key from inserts and adds
                            ' it to the old order. Deleted keys never enter OldOrderSimple, so a
                            ' pure deletion is not counted as a reorder.
                            AllNewJSON.Add(OldItemKeyJSON)
                            If (APIDictionaryList.KeyTypeCode <> TypeCode.Object) Then
                                OldOrderSimple.Add(OldItemKeyJSON)
                            End If
                            lNewIdx = NewItemIdx
                            Exit For
                        End If
                    Next
                    If (lNewIdx = (-1)) Then
                        sb.Append(If(sb.Length = 0, "", ",") & "{API_Del:" & OldItemKeyJSON & "}")
                    Else
                        Dim SubItemsChanged As Boolean = False
                        Dim ThisSB As New StringBuilder()
                        ' Collection values are diffed as a whole. The result is kept as
                        ' "Items":[...] only when values are forced or bIdChanged is set, and
                        ' SubItemsChanged stays False on this branch.
                        If APIDictionaryList.ValueTypeIsCollection Then
                            Dim bIdChanged As Boolean = False
                            Dim ThisSB2 As New StringBuilder()
                            ProcessJSONCollection_Intern(ThisSB2, Schema, SchemaItem, Path, OldItem, NewItem, ForceIncludeValuesRegardlessOfChange, bIdChanged)
                            If (ForceIncludeValuesRegardlessOfChange Or bIdChanged) Then
                                ThisSB.Append("""Items"":[" & ThisSB2.ToString() & "]")
                            End If
                        ElseIf (ChildSchema Is Nothing) Then
                            ProcessJSONDiffNode(ThisSB, Schema, SchemaItem, Path, True, OldItem, NewItem, ForceIncludeValuesRegardlessOfChange, SubItemsChanged, False)
                        Else
                            ProcessJSONDiffNode(ThisSB, Schema, ChildSchema, Path & "\" & APIDictionaryList.ValueType.Name, True, OldItem, NewItem, ForceIncludeValuesRegardlessOfChange, SubItemsChanged, False)
                        End If

                        ' Matched entries are written only when something changed, as
                        ' {"<KeyName>":key,"Value":...}. Simple values go in bare and object
                        ' values inside braces.
                        If (ThisSB.Length > 0 Or SubItemsChanged) Then
                            If (bSimpleValue) Then
                                sb.Append(If(sb.Length = 0, "", ",") & "{""" & APIDictionaryList.KeyName & """:" & OldItemKeyJSON & ",""Value"":" & ThisSB.ToString & "}")
                            Else
                                sb.Append(If(sb.Length = 0, "", ",") & "{""" & APIDictionaryList.KeyName & """:" & OldItemKeyJSON & ",""Value"":{" & ThisSB.ToString & "}}")
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If (Not (NewValue Is Nothing)) Then
            Dim TypeArg As Object = Nothing
            ' A blank instance of the first value's runtime type is the baseline for new entries,
            ' as in the list routine.
            If ((NewValue.Count > 0) AndAlso (Type.GetTypeCode(NewValue.Values(0).GetType()) = TypeCode.Object)) Then
                TypeArg = Activator.CreateInstance(NewValue.Values(0).GetType())
            End If
            For NewItemIdx As Integer = 0 To (NewValue.Count - 1)

                Dim NewItemKey As Object = NewValue.Keys(NewItemIdx)
                Dim NewItemKeyJSON As String = ""
                If (APIDictionaryList.KeyTypeCode = TypeCode.Object) Then
                    SerialiseJSONNode(True, NewItemKeyJSON, NewItemKey, NewItemKey.GetType(), Nothing)
                    NewItemKeyJSON = "{" & NewItemKeyJSON & "}"
                Else
                    NewItemKeyJSON = FormatJSONValueForOutput(True, NewItemKey)
                    ' Every simple new key is recorded, including keys already matched, so
                    ' NewOrderSimple holds the full new order.
                    NewOrderSimple.Add(NewItemKeyJSON)
                End If

                ' Keys matched in the first pass were already diffed there.
                If (Not AllNewJSON.Contains(NewItemKeyJSON)) Then

                    Dim NewItemValue As Object = NewValue.Values(NewItemIdx)
                    Dim SubItemsChanged As Boolean = False
                    Dim ThisSB As New StringBuilder()
                    If APIDictionaryList.ValueTypeIsCollection Then
                        Dim bIdChanged As Boolean = False
                        Dim ThisSB2 As New StringBuilder()
                        ProcessJSONCollection_Intern(ThisSB2, Schema, SchemaItem, Path, TypeArg, NewItemValue, ForceIncludeValuesRegardlessOfChange, bIdChanged)
                        If (ForceIncludeValuesRegardlessOfChange Or bIdChanged) Then
                            ThisSB.Append("""Items"":[" & ThisSB2.ToString() & "]")
                        End If
                    ElseIf (ChildSchema Is Nothing) Then
                        ProcessJSONDiffNode(ThisSB, Schema, SchemaItem, Path, True, TypeArg, NewItemValue, ForceIncludeValuesRegardlessOfChange, SubItemsChanged, True)
                    Else
                        ProcessJSONDiffNode(ThisSB, Schema, ChildSchema, Path & "\" & APIDictionaryList.ValueType.Name, True, TypeArg, NewItemValue, ForceIncludeValuesRegardlessOfChange, SubItemsChanged, True)
                    End If

                    ' APIMaintainKeysDespiteDefaultValues keeps a new key even when its value
                    ' equals the default and produced no diff. A simple value then becomes {}
                    ' rather than an empty Value.
                    If (ThisSB.Length > 0 Or SubItemsChanged Or APIDictionaryList.APIMaintainKeysDespiteDefaultValues) Then
                        If (bSimpleValue) Then
                            sb.Append(If(sb.Length = 0, "", ",") & "{""" & APIDictionaryList.KeyName & """:" & NewItemKeyJSON & ",""Value"":" & If(ThisSB.Length = 0, "{}", ThisSB.ToString) & "}")
                        Else
                            sb.Append(If(sb.Length = 0, "", ",") & "{""" & APIDictionaryList.KeyName & """:" & NewItemKeyJSON & ",""Value"":{" & ThisSB.ToString & "}}")
                        End If
                    End If
                End If
            Next
        End If

        ' Order is tracked only for non-object keys. Old keys 1,2,3 and new 2,1,3 give [1,2,3]
        ' against [2,1,3], which differ at index 0, so outNewOrder becomes "2,1,3". Old 1,2,3 and
        ' new 1,3 give [1,3] on both sides and no new order. An added key makes the counts differ,
        ' so the full new order is always reported.
        If (APIDictionaryList.APIMaintainOrder AndAlso APIDictionaryList.KeyTypeCode <> TypeCode.Object) Then
            Dim bNewOrder As Boolean = False
            If (NewOrderSimple.Count = OldOrderSimple.Count) Then
                For i As Integer = 0 To (NewOrderSimple.Count - 1)
                    If (NewOrderSimple(i) <> OldOrderSimple(i)) Then
                        bNewOrder = True
                        Exit For
                    End If
                Next
            Else
                bNewOrder = True
            End If
            If (bNewOrder) Then
                outNewOrder = ""
                For NewOrderIdx As Integer = 0 To (NewOrderSimple.Count - 1)
                    outNewOrder &= If(outNewOrder = "", "", ",") & NewOrderSimple(NewOrderIdx)
                Next
            End If
        End If

        APIDictionaryList = Nothing
    End Sub

    ''' <summary>
    ''' Appends a plain collection field as "Name":[...] built by ProcessJSONCollection_Intern. This
    ''' happens only when values are forced or the inner routine set bIdChanged, and otherwise any
    ''' text in sbTemp is discarded.
    ''' </summary>
    Private Sub ProcessJSONCollection(ByRef sb As StringBuilder, ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal ForceIncludeValuesRegardlessOfChange As Boolean)
        Dim bIdChanged As Boolean = False
        Dim sbTemp As New StringBuilder()
        ProcessJSONCollection_Intern(sbTemp, Schema, SchemaItem, Path, OldValue, NewValue, ForceIncludeValuesRegardlessOfChange, bIdChanged)

        If (ForceIncludeValuesRegardlessOfChange Or bIdChanged) Then

            sb.Append(If(sb.Length = 0, "", ",") & """" & SchemaItem.FieldInfo.Name & """:[" & sbTemp.ToString & "]")

        End If
    End Sub

End Class
