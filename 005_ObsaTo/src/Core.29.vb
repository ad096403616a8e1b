' Builds a JSON change description by comparing an original and a new object graph field by field,
' guided by a clsSBSchema that maps backslash-separated paths to schema items. ProcessJSONDiffNode
' is the recursive entry point: it writes atomic values directly, and for object nodes it walks
' the schema's fields and hands each list-like field to a specialised writer. Those writers return
' their fragments wrapped under marker keys such as "%UL%" or "%IL%". Every writer appends into a
' caller-owned StringBuilder and puts a comma before a fragment only when the builder already
' holds text. Fragments are built in a temporary builder first, so that an empty result can be
' dropped.
Option Explicit On

Imports Newtonsoft.Json
Imports System.Reflection
Imports System.Text
Imports System.IO
Imports Microsoft.VisualBasic

Partial Public Class Core

  ''' <summary>
  ''' Writes the diff of ObjOrig against ObjNew into sb without surrounding braces; the caller adds
  ''' the braces. For an atomic value it writes only the formatted new value, and it reports through
  ''' outAtomicValueChanged whether that value was written. For an object it writes a
  ''' comma-separated list of "field":value or "field":{...} pairs, one for each APIChange field
  ''' that produced output.
  ''' </summary>
  Private Sub ProcessJSONDiffNode(ByRef sb As System.Text.StringBuilder, ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem,
                                   ByVal Path As String, ByVal PathAlreadyLookedUp As Boolean,
                                   ByVal ObjOrig As Object, ByVal ObjNew As Object, ByVal ForceIncludeValuesRegardlessOfChange As Boolean,
                                   ByRef outAtomicValueChanged As Boolean, Optional ForceAddingNewAPIIds As Boolean = False)

    Dim Schema2 As clsSBSchema.SchemaItem
    Dim i As Integer
    Dim SchemaItem2 As clsSBSchema.SchemaItem

    ' Reset before any early exit, so callers never see a stale flag from a previous call.
    outAtomicValueChanged = False

    ' When both sides are absent there is nothing to compare, so nothing is written.
    If ObjOrig Is Nothing AndAlso ObjNew Is Nothing Then
      Exit Sub
    End If

    ' The type of whichever side is present decides the branch; strings, numbers, dates and the
    ' like count as atomic because their TypeCode is not Object.
    Select Case Type.GetTypeCode((If(ObjOrig Is Nothing, ObjNew, ObjOrig)).GetType)


      Case Is <> TypeCode.Object
        'an ObjOrig or ObjNew IS an atomic value when Type.GetTypeCode returns anything other than TypeCode.Object
        'if it's a collection we will recurse to deal with each item...
        ObjNew = ConvertObjectIfNull(ObjNew, ObjOrig)
        ' Each side is passed through ConvertObjectIfNull with the other side as reference, so the
        ' late-bound <> below has two operands even when one value was absent.
        ObjOrig = ConvertObjectIfNull(ObjOrig, ObjNew)

        ' With ForceInclude set, an unchanged 5 against 5 is still written as the new value and
        ' the flag is set; without it, only a difference such as 5 against 6 writes 6.
        If ForceIncludeValuesRegardlessOfChange OrElse ObjNew <> ObjOrig Then
          outAtomicValueChanged = True
          sb.Append(FormatJSONValueForOutput(True, ObjNew))
        End If


      Case Else

        ' During recursion the caller has already resolved the schema item, so looking it up again
        ' by Path is skipped.
        If PathAlreadyLookedUp Then
          'then Schema2 is actually already an incoming parameter (for use in recursion)
          Schema2 = SchemaItem
        Else
          Schema2 = Schema.GetSchema(Path)

        End If

        If Schema2 IsNot Nothing Then
          ' Object-shaped schema nodes are diffed member by member in the order of Schema2.Fields.
          If Schema2.RootTypeCode = TypeCode.Object OrElse Schema2.FieldTypeCode = TypeCode.Object Then
            For i = 0 To Schema2.Fields.Count - 1 Step 1

              ' Child paths append the field name after a backslash, e.g. Path "Root" and field
              ' "Name" give "Root\Name".
              Dim Path2 As String = Path & "\" & Schema2.Fields.Item(i)

              SchemaItem2 = Schema.GetSchema(Path2)

              ' In debug builds execution halts when a listed field has no schema entry; otherwise
              ' that field is silently skipped by the check below.
              If SchemaItem2 Is Nothing Then
#If DEBUG Then
                Stop
#End If
              End If

              ' Only fields marked APIChange take part in the diff; a missing parent yields
              ' Nothing for that side, so additions and removals are still compared.
              If SchemaItem2 IsNot Nothing AndAlso SchemaItem2.APIChange Then
                Dim Obj1, Obj2 As Object

                Obj1 = If(ObjOrig Is Nothing, Nothing, SchemaItem2.GetValue(ObjOrig))
                Obj2 = If(ObjNew Is Nothing, Nothing, SchemaItem2.GetValue(ObjNew))


                ' The order of the tests matters: the list interfaces are checked before
                ' IsCollection, so a field implementing one of them never reaches the generic
                ' collection writer. A type check passes if either side implements the interface.
                If TypeOf Obj1 Is IAPIUnorderedUniqueList OrElse TypeOf Obj2 Is IAPIUnorderedUniqueList Then

                  ProcessJSONAPIUnorderedUniqueList(sb, Schema, SchemaItem2, Path2, Obj1, Obj2)
                ElseIf TypeOf Obj1 Is IAPIMongoList OrElse TypeOf Obj2 Is IAPIMongoList Then

                  ProcessJSONAPIMongoList(sb, Schema, SchemaItem2, Path2, Obj1, Obj2, True, ForceIncludeValuesRegardlessOfChange)
                ElseIf TypeOf Obj1 Is IAPICustomMongoList OrElse TypeOf Obj2 Is IAPICustomMongoList Then

                  ProcessJSONAPIMongoList(sb, Schema, SchemaItem2, Path2, Obj1, Obj2, False, ForceIncludeValuesRegardlessOfChange)

                ElseIf SchemaItem2.IsCollection Then

                  ProcessJSONCollection(sb, Schema, SchemaItem2, Path2, Obj1, Obj2, ForceIncludeValuesRegardlessOfChange)
                Else

                  Select Case SchemaItem2.APIType
                    Case clsSBSchema.APIType.APIIDList
                      ProcessJSONAPIIDList(sb, Schema, SchemaItem2, Path2, Obj1, Obj2, ForceIncludeValuesRegardlessOfChange, ForceAddingNewAPIIds)
                    Case clsSBSchema.APIType.APIDictionaryList
                      ProcessJSONAPIDictionaryList(sb, Schema, SchemaItem2, Path2, Obj1, Obj2, ForceIncludeValuesRegardlessOfChange)

                    Case Else
                      Dim bIncludedAtomicChange As Boolean = False
                      Dim sb2 As New StringBuilder

                      ' The recursion uses the field's own APIForceInclude rather than the
                      ' caller's force flag. It passes PathAlreadyLookedUp so SchemaItem2 is
                      ' reused, and it always clears ForceAddingNewAPIIds.
                      ProcessJSONDiffNode(sb2, Schema, SchemaItem2, Path2, True, Obj1, Obj2, SchemaItem2.APIForceInclude, bIncludedAtomicChange, False)

                      If Obj1 IsNot Nothing OrElse Obj2 IsNot Nothing Then
                        ' The runtime type of whichever value exists chooses between wrapping the
                        ' child output in braces (object) or writing it bare (atomic).
                        Select Case Type.GetTypeCode(If(Obj1 Is Nothing, Obj2.GetType, Obj1.GetType))
                          Case TypeCode.Object
                            If bIncludedAtomicChange OrElse sb2.Length > 0 Then
                              ' Nested objects are emitted only when something inside changed,
                              ' giving e.g. "Address":{"City":"X"}.
                              sb.Append((If(sb.Length = 0, "", ",")) & """" & Schema2.Fields.Item(i) & """:{" & sb2.ToString & "}")
                            End If

                          Case Else
                            ' Atomic output that is exactly "" (an empty quoted string) is dropped
                            ' unless the recursion reported a written value; anything longer than
                            ' two characters is always kept.
                            If bIncludedAtomicChange OrElse sb2.Length > 2 OrElse (sb2.Length > 0 AndAlso sb2.ToString <> """""") Then
                              sb.Append((If(sb.Length = 0, "", ",")) & """" & Schema2.Fields.Item(i) & """:" & sb2.ToString)
                            End If
                        End Select
                      End If
                  End Select
                End If

              End If
            Next i

          Else

            ' A non-object schema node is handled as a single field: its value is read through the
            ' schema item and diffed under the same Path, then keyed by FieldInfo.Name.
            If Schema2.APIChange Then

              Dim Obj1, Obj2 As Object

              Obj1 = If(ObjOrig Is Nothing, Nothing, Schema2.GetValue(ObjOrig))
              Obj2 = If(ObjNew Is Nothing, Nothing, Schema2.GetValue(ObjNew))

              Dim bIncludedAtomicChange As Boolean = False
              Dim sb2 As New StringBuilder


              ProcessJSONDiffNode(sb2, Schema, Schema2, Path, True, Obj1, Obj2, Schema2.APIForceInclude, bIncludedAtomicChange, False)

              If Obj1 IsNot Nothing OrElse Obj2 IsNot Nothing Then
                Select Case Type.GetTypeCode(If(Obj1 Is Nothing, Obj2.GetType, Obj1.GetType))

                  Case TypeCode.Object
                    If bIncludedAtomicChange OrElse sb2.Length > 0 Then
                      sb.Append((If(sb.Length = 0, "", ",")) & """" & Schema2.FieldInfo.Name & """:{" & sb2.ToString & "}")
                    End If

                  Case Else
                    If bIncludedAtomicChange OrElse sb2.Length > 2 OrElse (sb2.Length > 0 AndAlso sb2.ToString <> """""") Then
                      sb.Append((If(sb.Length = 0, "", ",")) & """" & Schema2.FieldInfo.Name & """:" & sb2.ToString)
                    End If
                End Select
              End If
            End If
          End If

        Else
          'means an API field not being serialized - do nothing
        End If

    End Select


  End Sub

  ''' <summary>
  ''' Wraps the add/del entries of an unordered unique list under the key "%UL%" plus the field
  ''' name, and writes nothing when there are no entries.
  ''' </summary>
  Private Sub ProcessJSONAPIUnorderedUniqueList(ByRef sb As System.Text.StringBuilder, ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem,
                                        ByVal Path As String, ByVal OldValue As Object, ByVal NewValue As Object)

    Dim sb2 As New StringBuilder

    ProcessJSONAPIUnorderedUniqueList_Intern(sb2, Schema, SchemaItem, Path, OldValue, NewValue)


    ' When the field carries exactly one APIMaintainFirstItemAttribute and both lists are
    ' non-empty, a changed first element is also recorded. For example, an old list [a,b] and a
    ' new list [b,a] add {"1st":b} even though membership is unchanged.
    If SchemaItem.FieldInfo.GetCustomAttributes(GetType(APIMaintainFirstItemAttribute), False).Count = 1 Then
      If NewValue IsNot Nothing AndAlso OldValue IsNot Nothing Then
        If CType(NewValue, IAPIUnorderedUniqueList).Count > 0 AndAlso CType(OldValue, IAPIUnorderedUniqueList).Count > 0 Then
          Dim o As Object = CType(NewValue, IAPIUnorderedUniqueList).Item(0)
          If o <> CType(OldValue, IAPIUnorderedUniqueList).Item(0) Then
            sb2.Append((If(sb2.Length = 0, "", ",")) & "{""1st"":" & FormatJSONValueForOutput(True, o) & "}")
          End If
        End If
      End If
    End If

    ' Output looks like "%UL%Tags":[{"add":"x"},{"del":"y"}]; an empty diff leaves sb untouched.
    If sb2.Length > 0 Then
      sb.Append((If(sb.Length = 0, "", ",")) & """%UL%" & SchemaItem.FieldInfo.Name & """:[" & sb2.ToString & "]")
    End If

  End Sub

  ''' <summary>
  ''' Compares membership only, using late-bound = with nested linear scans, so the cost is
  ''' proportional to the old count times the new count. For example, old [a,b] and new [b,c]
  ''' produce {"add":c},{"del":a}. A missing list on one side turns every element of the other side
  ''' into an add or a del.
  ''' </summary>
  Private Sub ProcessJSONAPIUnorderedUniqueList_Intern(ByRef sb As System.Text.StringBuilder, ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem,
                                      ByVal Path As String, ByVal OldValue As Object, ByVal NewValue As Object)
    'do new before old so we see the additions first
    If NewValue IsNot Nothing Then
      For i As Integer = 0 To CType(NewValue, IAPIUnorderedUniqueList).Count - 1 Step 1
        Dim o As Object = CType(NewValue, IAPIUnorderedUniqueList).Item(i)
        If OldValue Is Nothing Then
          'add this one
          sb.Append((If(sb.Length = 0, "", ",")) & "{""add"":" & FormatJSONValueForOutput(True, o) & "}")
        Else
          Dim bFound As Boolean = False
          For i2 As Integer = 0 To CType(OldValue, IAPIUnorderedUniqueList).Count - 1 Step 1
            Dim o2 As Object = CType(OldValue, IAPIUnorderedUniqueList).Item(i2)
            If o2 = o Then
              bFound = True
              Exit For
            End If
          Next
          If Not bFound Then
            'add this one
            sb.Append((If(sb.Length = 0, "", ",")) & "{""add"":" & FormatJSONValueForOutput(True, o) & "}")
          End If
        End If
      Next
    End If

    If OldValue IsNot Nothing Then
      For i As Integer = 0 To CType(OldValue, IAPIUnorderedUniqueList).Count - 1 Step 1
        Dim o As Object = CType(OldValue, IAPIUnorderedUniqueList).Item(i)
        If NewValue Is Nothing Then
          'delete this one
          sb.Append((If(sb.Length = 0, "", ",")) & "{""del"":" & FormatJSONValueForOutput(True, o) & "}")
        Else
          Dim bFound As Boolean = False
          For i2 As Integer = 0 To CType(NewValue, IAPIUnorderedUniqueList).Count - 1 Step 1
            Dim o2 As Object = CType(NewValue, IAPIUnorderedUniqueList).Item(i2)
            If o2 = o Then
              bFound = True
              Exit For
            End If
          Next
          If Not bFound Then
            'delete this one
            sb.Append((If(sb.Length = 0, "", ",")) & "{""del"":" & FormatJSONValueForOutput(True, o) & "}")
          End If
        End If

      Next
    End If
  End Sub


  ''' <summary>
  ''' Wraps the API ID list entries under "%IL%" plus the field name, or "%IL/Code%Items" when the
  ''' list defines the unique field name "Code".
  ''' </summary>
  Private Sub ProcessJSONAPIIDList(ByRef sb As System.Text.StringBuilder, ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem,
                                     ByVal Path As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal ForceIncludeValuesRegardlessOfChange As Boolean, ByVal ForceAddingNewAPIIds As Boolean)

    Dim sb2 As New StringBuilder

    ProcessJSONAPIIDList_Intern(sb2, Schema, SchemaItem, Path, OldValue, NewValue, ForceIncludeValuesRegardlessOfChange, ForceAddingNewAPIIds)
    If sb2.Length > 0 Then
      sb.Append((If(sb.Length = 0, "", ",")) & """%IL" & (If(SchemaItem.APIIDList.APIUniqueOrBlank = "", "", "/" &
                SchemaItem.APIIDList.APIUniqueOrBlank)) & "%" & SchemaItem.FieldInfo.Name & """:[" & sb2.ToString & "]")
    End If

  End Sub

  Private Sub ProcessJSONAPIIDList_Intern(ByRef sb As System.Text.StringBuilder, ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem,
                                      ByVal Path As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal ForceIncludeValuesRegardlessOfChange As Boolean,
                                              ByVal ForceAddingNewAPIIds As Boolean)
    Dim SchemaItemOfArrayItemsIfApplicable As clsSBSchema.SchemaItem = Nothing

    ' Items of object type are diffed against their own schema entry at Path\ItemTypeName; for
    ' other item types SchemaItem itself is reused.
    If SchemaItem.APIIDList.ItemTypeCode = TypeCode.Object Then
      SchemaItemOfArrayItemsIfApplicable = Schema.GetSchema(Path & "\" & SchemaItem.APIIDList.ItemType.Name)
    End If

    If OldValue IsNot Nothing Then

      For i As Integer = 0 To CType(OldValue, ICollection).Count - 1 Step 1

        Dim o As APIIDListMember = CType(CType(OldValue, ICollection)(i), APIIDListMember)
        ' If the new list is absent, every old member becomes {"API_Del":id}.
        If NewValue Is Nothing Then
          sb.Append((If(sb.Length = 0, "", ",")) & "{""API_Del"":" & o.API_ID & "}")
        Else
          Dim APIUniqueValue As String = ""

          If SchemaItem.APIIDList.APIUniqueOrBlank <> "" Then
            ' The unique field is read by reflection as a public instance field and converted to a
            ' string, so it must exist on the member type.
            APIUniqueValue = CStr(o.GetType.GetField(SchemaItem.APIIDList.APIUniqueOrBlank, BindingFlags.Public Or BindingFlags.Instance).GetValue(o))
          End If

          Dim bFoundPostKillPrevious As Boolean = False

          If APIUniqueValue <> "" Then
            Dim iCol As ICollection = CType(NewValue, ICollection)
            For i2 As Integer = 0 To iCol.Count - 1 Step 1
              Dim o2 As APIIDListMember = CType(iCol(i2), APIIDListMember)
              ' When a new member has the same unique value but a different API_ID, the old entry
              ' is treated as replaced. The old ID is deleted, and the new member's API_ID is
              ' zeroed so that the add pass below re-emits it as a new item.
              If o2.GetType.GetField(SchemaItem.APIIDList.APIUniqueOrBlank, BindingFlags.Public Or BindingFlags.Instance).GetValue(o2) = APIUniqueValue Then
                If o2.API_ID <> o.API_ID Then
                  'set the API_ID of the items carrying the old API_ID to zero
                  Dim iObj As Integer

                  ' Any new members still carrying the old ID are zeroed through the private
                  ' mlAPI_ID field, so none of them is later matched by ID to the deleted entry.
                  For iObj = 0 To iCol.Count - 1 Step 1
                    If iCol(iObj).API_ID = o.API_ID Then
                      GetType(APIIDListMember).GetField("mlAPI_ID", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(iCol(iObj), 0)
                    End If
                  Next
                  sb.Append((If(sb.Length = 0, "", ",")) & "{""API_Del"":" & o.API_ID & "}")
                  GetType(APIIDListMember).GetField("mlAPI_ID", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(o2, 0) 'this is hokey.....
                  bFoundPostKillPrevious = True
                  Exit For
                End If
              End If
            Next
          End If

          ' Members are otherwise paired by API_ID. When ForceAddingNewAPIIds is set, this pairing
          ' is skipped, so unmatched old members produce no output and every new member is written
          ' as an add.
          If Not bFoundPostKillPrevious AndAlso Not ForceAddingNewAPIIds Then
            'find API_ID... could move all matched ones to a list to delete later but that may not handle custom (APIUnique) lists
            Dim iMatch As Integer = -1
            Dim i2 As Integer
            For i2 = 0 To CType(NewValue, ICollection).Count - 1 Step 1
              If CType(CType(NewValue, ICollection)(i2), APIIDListMember).API_ID = o.API_ID Then
                iMatch = i2
                Exit For
              End If
            Next
            If iMatch = -1 Then
              sb.Append((If(sb.Length = 0, "", ",")) & "{""API_Del"":" & o.API_ID & "}")
            Else
              Dim bIncludedAtomicChange As Boolean = False
              Dim sb2 As New StringBuilder
              If SchemaItemOfArrayItemsIfApplicable Is Nothing Then

                ProcessJSONDiffNode(sb2, Schema, SchemaItem, Path, True, o, CType(NewValue, ICollection)(iMatch), ForceIncludeValuesRegardlessOfChange, bIncludedAtomicChange)
              Else

                ProcessJSONDiffNode(sb2, Schema, SchemaItemOfArrayItemsIfApplicable, Path & "\" & SchemaItem.APIIDList.ItemType.Name, True, o, CType(NewValue, ICollection)(iMatch), ForceIncludeValuesRegardlessOfChange, bIncludedAtomicChange)
              End If

              If sb2.Length > 0 OrElse bIncludedAtomicChange Then
                ' A matched pair is written as {"API_ID":7,...changes...} only when the element
                ' diff produced something.
                sb.Append((If(sb.Length = 0, "", ",")) & "{""API_ID"":" & o.API_ID & "," & sb2.ToString & "}")
              End If

              ' The matched element is removed from the caller's new collection through a
              ' late-bound RemoveAt, so later old members cannot match it again. The add pass then
              ' sees only unmatched members.
              NewValue.RemoveAt(iMatch)
            End If
          End If
        End If
      Next
    End If
    'handle added items / changed items
    If NewValue IsNot Nothing Then
      Dim iCol As ICollection = CType(NewValue, ICollection)
      Dim TestObj As Object = Nothing

      'create a test object if needed so we can figure out if there's an APIAddControlJSON tag and act appropriately....
      If iCol.Count > 0 AndAlso Type.GetTypeCode(CType(iCol(0), Object).GetType) = TypeCode.Object Then
        ' New members are diffed against a freshly constructed instance of the first element's
        ' type, which requires a parameterless constructor. This makes every field that differs
        ' from a default instance appear in the add entry.
        TestObj = Activator.CreateInstance(CType(iCol(0), Object).GetType)
      End If

      For i As Integer = 0 To iCol.Count - 1 Step 1
        ' The ByRef changed flag receives a literal here, so its result is discarded; adds are
        ' identified by API_ID 0 or by the force flag.
        If iCol(i).API_ID = 0 OrElse ForceAddingNewAPIIds Then
          Dim sb2 As New StringBuilder

          If SchemaItemOfArrayItemsIfApplicable Is Nothing Then

            ProcessJSONDiffNode(sb2, Schema, SchemaItem, Path, True, TestObj, iCol(i), ForceIncludeValuesRegardlessOfChange, False, True)
          Else


            ProcessJSONDiffNode(sb2, Schema, SchemaItemOfArrayItemsIfApplicable, Path & "\" & SchemaItem.APIIDList.ItemType.Name, True, TestObj, iCol(i), ForceIncludeValuesRegardlessOfChange, False, True)
          End If

          ' Temporary IDs are negative positions in the list as it stands after removals. For
          ' example, two unmatched members left at indexes 0 and 1 become API_ID -1 and -2.
          sb.Append((If(sb.Length = 0, "", ",")) & "{""API_ID"":-" & CStr(i + 1) & (If(sb2.Length = 0, "", ",")) & sb2.ToString & "}")
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' Wraps the Mongo-style list diff as a plain "field":[...] pair, with UseObjectID passed through
  ''' to the inner writer.
  ''' </summary>
  Private Sub ProcessJSONAPIMongoList(ByRef sb As StringBuilder, ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem,
                                      ByVal Path As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal UseObjectID As Boolean, ByVal ForceIncludeValuesRegardlessOfChange As Boolean)

    Dim sb2 As New StringBuilder

    ProcessJSONAPIMongoList_Intern(sb2, Schema, SchemaItem, Path, OldValue, NewValue, UseObjectID, ForceIncludeValuesRegardlessOfChange)

    ' When values are forced, the field is emitted even with no entries, giving "field":[].
    If sb2.Length > 0 OrElse ForceIncludeValuesRegardlessOfChange Then
      sb.Append((If(sb.Length = 0, "", ",")) & """" & SchemaItem.FieldInfo.Name & """:[" & sb2.ToString & "]")
    End If
  End Sub


End Class
