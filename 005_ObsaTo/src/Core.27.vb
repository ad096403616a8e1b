' Builds the JSON change fragments for collection-valued members by comparing an old and a new
' value of one field or property. Each list kind has a FieldInfo and a PropertyInfo overload that
' differ only in where the member name comes from. Both overloads call a shared _Intern function
' that returns comma-joined per-item change objects, then append them to the ByRef JSON
' accumulator under a key. That key carries a %UL%, %IL%, %DL% or %DO% prefix, and Mongo lists use
' the bare member name. Item-level differences go through ProcessJSONDiffNode and scalar values
' through FormatJSONValueForOutput. The ID and Mongo variants remove matched items from the new
' collection during their delete pass, so the add pass that follows sees only unmatched items.
Option Explicit On
Imports Newtonsoft.Json
Imports System.IO.Compression
Imports System.Web
Imports System.Reflection

Partial Public Class Core

    ''' <summary>
    ''' The FieldInfo overload matches the PropertyInfo overload below line for line, so a change to
    ''' one needs the same change in the other.
    ''' </summary>
    Private Sub ProcessJSONAPIUnorderedUniqueList(ByRef JSON As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal FieldInfo As FieldInfo)
        Dim output As String = ProcessJSONAPIUnorderedUniqueList_Intern(OldValue, NewValue)
        ' Set membership alone cannot show that a different item became first. So when the member
        ' carries APIMaintainFirstItemAttribute and both lists are non-empty, the first items are
        ' compared separately. Example: old [a,b] and new [b,a] give no add or del, but yield
        ' {"1st":b}.
        If FieldInfo.GetCustomAttributes(GetType(APIMaintainFirstItemAttribute), False).Count = 1 AndAlso Not NewValue Is Nothing AndAlso Not OldValue Is Nothing AndAlso TryCast(NewValue, IAPIUnorderedUniqueList).Count > 0 AndAlso TryCast(OldValue, IAPIUnorderedUniqueList).Count > 0 Then
            Dim NewVal As Object = TryCast(NewValue, IAPIUnorderedUniqueList).Item(0)
            Dim OldVal As Object = TryCast(OldValue, IAPIUnorderedUniqueList).Item(0)
            If NewVal <> OldVal Then
                ' A comma is prefixed only when output already holds an entry; the same idiom
                ' joins fragments throughout the file.
                output &= If(output = "", "", ",") & "{""1st"":" & FormatJSONValueForOutput(True, NewVal) & "}"
            End If
        End If
        ' An unchanged list appends nothing, so JSON is left exactly as it was.
        If output <> "" Then
            ' Example: with JSON already holding "a":1 and a member named Tags, this appends
            ' ,"%UL%Tags":[{"add":"x"}].
            JSON &= If(JSON = "", "", ",") & """%UL%" & FieldInfo.Name & """:[" & output & "]"
        End If
    End Sub

    Private Sub ProcessJSONAPIUnorderedUniqueList(ByRef JSON As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal PropertyInfo As PropertyInfo)
        Dim output As String = ProcessJSONAPIUnorderedUniqueList_Intern(OldValue, NewValue)
        If PropertyInfo.GetCustomAttributes(GetType(APIMaintainFirstItemAttribute), False).Count = 1 AndAlso Not NewValue Is Nothing AndAlso Not OldValue Is Nothing AndAlso TryCast(NewValue, IAPIUnorderedUniqueList).Count > 0 AndAlso TryCast(OldValue, IAPIUnorderedUniqueList).Count > 0 Then
            Dim NewVal As Object = TryCast(NewValue, IAPIUnorderedUniqueList).Item(0)
            Dim OldVal As Object = TryCast(OldValue, IAPIUnorderedUniqueList).Item(0)
            If NewVal <> OldVal Then
                output &= If(output = "", "", ",") & "{""1st"":" & FormatJSONValueForOutput(True, NewVal) & "}"
            End If
        End If
        If output <> "" Then
            JSON &= If(JSON = "", "", ",") & """%UL%" & PropertyInfo.Name & """:[" & output & "]"
        End If
    End Sub

    ''' <summary>
    ''' Treats both lists as sets, using late-bound Object equality and a linear scan per item, so
    ''' the cost is old count times new count. Example: old [a,b] and new [b,c] give
    ''' {"add":c},{"del":a}. All add entries come before all del entries.
    ''' </summary>
    Private Function ProcessJSONAPIUnorderedUniqueList_Intern(ByVal OldValue As Object, ByVal NewValue As Object) As String
        Dim output As String = ""
        If Not NewValue Is Nothing Then
            Dim NewCount As Integer = TryCast(NewValue, IAPIUnorderedUniqueList).Count
            For Newi = 0 To NewCount - 1
                Dim NewVal As Object = TryCast(NewValue, IAPIUnorderedUniqueList).Item(Newi)
                ' With no old list, every new item counts as added.
                If OldValue Is Nothing Then
                    output &= If(output = "", "", ",") & "{""add"":" & FormatJSONValueForOutput(True, NewVal) & "}"
                Else
                    'Check if the new value exists in the old
                    Dim found As Boolean = False
                    Dim OldCount As Integer = TryCast(OldValue, IAPIUnorderedUniqueList).Count
                    For Oldi = 0 To OldCount - 1
                        If TryCast(OldValue, IAPIUnorderedUniqueList).Item(Oldi) = NewVal Then
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        output &= If(output = "", "", ",") & "{""add"":" & FormatJSONValueForOutput(True, NewVal) & "}"
                    End If
                End If
            Next
        End If
        ' The second pass mirrors the first: old items missing from the new list become del
        ' entries, or all of them when the new list is Nothing.
        If Not OldValue Is Nothing Then
            Dim OldCount As Integer = TryCast(OldValue, IAPIUnorderedUniqueList).Count
            For Oldi = 0 To OldCount - 1
                Dim OldVal As Object = TryCast(OldValue, IAPIUnorderedUniqueList).Item(Oldi)
                If NewValue Is Nothing Then
                    output &= If(output = "", "", ",") & "{""del"":" & FormatJSONValueForOutput(True, OldVal) & "}"
                Else
                    'Check if the old value exists in the new
                    Dim found As Boolean = False
                    Dim NewCount As Integer = TryCast(NewValue, IAPIUnorderedUniqueList).Count
                    For Newi = 0 To NewCount - 1
                        If TryCast(NewValue, IAPIUnorderedUniqueList).Item(Newi) = OldVal Then
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        output &= If(output = "", "", ",") & "{""del"":" & FormatJSONValueForOutput(True, OldVal) & "}"
                    End If
                End If
            Next
        End If
        Return output
    End Function

    ''' <summary>
    ''' The key embeds the unique field name when one is given, e.g. "%IL/Name%Items" versus
    ''' "%IL%Items".
    ''' </summary>
    Private Sub ProcessJSONAPIIDList(ByRef JSON As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal FieldInfo As FieldInfo, ByVal UniqueOrBlankField As String, ByVal ForceIncludeValuesRegardlessOfChange As Boolean, ByVal ForceAddingNewAPIIds As Boolean)
        Dim output As String = ProcessJSONAPIIDList_Intern(OldValue, NewValue, UniqueOrBlankField, ForceIncludeValuesRegardlessOfChange, ForceAddingNewAPIIds)
        If output <> "" Then
            JSON &= If(JSON = "", "", ",") & """%IL" & If(UniqueOrBlankField = "", "", "/" & UniqueOrBlankField) & "%" & FieldInfo.Name & """:[" & output & "]"
        End If
    End Sub

    Private Sub ProcessJSONAPIIDList(ByRef JSON As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal PropertyInfo As PropertyInfo, ByVal UniqueOrBlankField As String, ByVal ForceIncludeValuesRegardlessOfChange As Boolean, ByVal ForceAddingNewAPIIds As Boolean)
        Dim output As String = ProcessJSONAPIIDList_Intern(OldValue, NewValue, UniqueOrBlankField, ForceIncludeValuesRegardlessOfChange, ForceAddingNewAPIIds)
        If output <> "" Then
            JSON &= If(JSON = "", "", ",") & """%IL" & If(UniqueOrBlankField = "", "", "/" & UniqueOrBlankField) & "%" & PropertyInfo.Name & """:[" & output & "]"
        End If
    End Sub

    ''' <summary>
    ''' Matches members by API_ID in a delete/update pass over the old list. It then emits each
    ''' remaining member whose API_ID is 0, or every remaining member when ForceAddingNewAPIIds is
    ''' set, as new. Both passes change the collection passed as NewValue: matched members are
    ''' removed and some API_IDs are zeroed, so the caller sees that collection altered afterwards.
    ''' </summary>
    Private Function ProcessJSONAPIIDList_Intern(ByVal OldValue As Object, ByVal NewValue As Object, ByVal UniqueOrBlankField As String, ByVal ForceIncludeValuesRegardlessOfChange As Boolean, ByVal ForceAddingNewAPIIds As Boolean) As String
        Dim output As String = ""
        'First delete old values, that are no longer found in the new list
        If Not OldValue Is Nothing Then
            ' Members are read by index through late binding and cast to APIIDListMember, so the
            ' old collection must be indexable and hold only that type.
            Dim OldCount As Integer = TryCast(OldValue, ICollection).Count
            For Oldi = 0 To OldCount - 1
                Dim OldVal As APIIDListMember = CType(TryCast(OldValue, ICollection)(Oldi), APIIDListMember)
                If NewValue Is Nothing Then
                    output &= If(output = "", "", ",") & "{""API_Del"":" & OldVal.API_ID & "}"
                Else
                    'Check if the old value exists in the new
                    Dim sUniqueField As String = ""
                    If UniqueOrBlankField <> "" Then
                        ' The unique field is read by reflection as a public instance field. A
                        ' name that is no such field makes GetField return Nothing, and the
                        ' GetValue call then throws.
                        sUniqueField = CStr(OldVal.GetType.GetField(UniqueOrBlankField, BindingFlags.Instance Or BindingFlags.Public).GetValue(OldVal))
                    End If
                    Dim found As Boolean = False
                    ' An empty unique value skips this search, so such members are matched by
                    ' API_ID alone.
                    If sUniqueField <> "" Then
                        '*************IT IS POSSIBLE THAT A value used as the unique FIELD could be DELETED from one old and ADDED as a new one on the NEW list
                        Dim NewListICollection As ICollection = TryCast(NewValue, ICollection)
                        Dim NewCount_UniqueSearch As Integer = NewListICollection.Count
                        For Newi_UniqueSearch = 0 To NewCount_UniqueSearch - 1
                            Dim NewVal_UniqueSearch As APIIDListMember = CType(NewListICollection(Newi_UniqueSearch), APIIDListMember)
                            'Check for Unique Fields
                            If NewVal_UniqueSearch.GetType.GetField(UniqueOrBlankField, BindingFlags.Instance Or BindingFlags.Public).GetValue(NewVal_UniqueSearch) = sUniqueField AndAlso NewVal_UniqueSearch.API_ID <> OldVal.API_ID Then
                                'iBlank the API_ID, because the new name record's API_ID must already be set and exist on the list...so NewVal_UniqueSearch.API_ID = OldVal.API_ID would have already matched if this name had a record already, it didn't so this new record becomes the current one with the right name
                                For ResetUniqueCheckI = 0 To NewListICollection.Count - 1
                                    ' Any new member still holding the old API_ID is zeroed as
                                    ' well, so the add pass below emits it as new instead of it
                                    ' keeping an ID that is being deleted.
                                    If NewListICollection(ResetUniqueCheckI).API_ID = OldVal.API_ID Then
                                        'Clear the API_ID from here so there is no conflict
                                        CType(GetType(APIIDListMember).GetField("mlAPI_ID", BindingFlags.NonPublic Or BindingFlags.Instance), FieldInfo).SetValue(NewListICollection(ResetUniqueCheckI), 0)
                                    End If
                                Next
                                ' Example: old {API_ID 5, Name "A"} and a new member {API_ID 7,
                                ' Name "A"} emit {"API_Del":5}. Then that member, and any member
                                ' holding 5, get API_ID 0 and reappear as new entries in the add
                                ' pass.
                                output &= If(output = "", "", ",") & "{""API_Del"":" & OldVal.API_ID & "}"
                                ' Zeroing writes the private mlAPI_ID field by reflection, so
                                ' renaming that field only fails at run time.
                                CType(GetType(APIIDListMember).GetField("mlAPI_ID", BindingFlags.NonPublic Or BindingFlags.Instance), FieldInfo).SetValue(NewVal_UniqueSearch, 0)
                                found = True
                                Exit For
                            End If
                        Next
                    End If
                    ' With ForceAddingNewAPIIds set, unmatched old members are not deleted here
                    ' and nothing is removed from the new list. Every new member is then emitted
                    ' as new below.
                    If found = False AndAlso ForceAddingNewAPIIds = False Then
                        Dim NewIdx As Integer = -1
                        Dim NewCount As Integer = TryCast(NewValue, ICollection).Count
                        For Newi = 0 To NewCount - 1
                            Dim NewVal As APIIDListMember = CType(TryCast(NewValue, ICollection)(Newi), APIIDListMember)
                            If NewVal.API_ID = OldVal.API_ID Then
                                NewIdx = Newi
                                Exit For
                            End If
                        Next
                        ' No new member shares this API_ID, so the old record is reported as
                        ' deleted.
                        If NewIdx = -1 Then
                            output &= If(output = "", "", ",") & "{""API_Del"":" & OldVal.API_ID & "}"
                        Else
                            Dim exists As Boolean = False
                            Dim tempoutput As String = ""
                            'Since there are no arrays in APIIDListMember children, the ForceIncludeValuesRegardlessOfChange into the ProcessJSONDiffNode is already forced to false since there are only basic values within APIIDList(Of APIIDListMember) children.
                            ProcessJSONDiffNode(tempoutput, OldVal, TryCast(NewValue, ICollection)(NewIdx), ForceIncludeValuesRegardlessOfChange, exists, False)
                            ' A matched member with no value changes emits nothing unless
                            ' ProcessJSONDiffNode sets exists.
                            If tempoutput <> "" OrElse exists = True Then
                                output &= If(output = "", "", ",") & "{""API_ID"":" & CStr(OldVal.API_ID) & "," & tempoutput & "}"
                            End If
                            ' Removing the matched member shrinks the new list, so later searches
                            ' and the add pass's negative IDs refer to the shortened list.
                            NewValue.RemoveAt(NewIdx)
                        End If
                    End If
                End If
            Next
        End If
        If Not NewValue Is Nothing Then
            Dim NewVal As ICollection = TryCast(NewValue, ICollection)
            Dim FirstValue As Object = Nothing
            ' A fresh instance of the element type is the baseline, so the diff reports each value
            ' that differs from a default-constructed member. Primitive and string elements get
            ' Nothing instead.
            If NewVal.Count > 0 AndAlso Type.GetTypeCode(NewVal(0).GetType) = TypeCode.Object Then
                FirstValue = Activator.CreateInstance(NewVal(0).GetType)
            End If
            For Newi = 0 To NewVal.Count - 1
                ' Members already matched in the first pass were removed, so only members with
                ' API_ID 0, or all members when forced, remain to be added here.
                If NewVal(Newi).API_ID = 0 OrElse ForceAddingNewAPIIds = True Then
                    'Add New Member if we haven't already matched above
                    Dim tempoutput As String = ""
                    ProcessJSONDiffNode(tempoutput, FirstValue, NewVal(Newi), ForceIncludeValuesRegardlessOfChange, False, True)
                    ' New members get provisional negative IDs from their position in the
                    ' remaining list. Example: if the remaining list is [x,y], they get API_ID -1
                    ' and -2.
                    output &= If(output = "", "", ",") & "{""API_ID"":-" & CStr(Newi + 1) & If(tempoutput = "", "", ",") & tempoutput & "}"
                End If
            Next
        End If
        Return output
    End Function

    Private Sub ProcessJSONAPIMongoList(ByRef JSON As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal FieldInfo As FieldInfo, ByVal UseObjectID As Boolean, ByVal ForceIncludeValuesRegardlessOfChange As Boolean)
        Dim output As String = ProcessJSONAPIMongoList_Intern(OldValue, NewValue, UseObjectID, ForceIncludeValuesRegardlessOfChange)
        'Fix for requirement that a forced API list should always provide an empty list when nothing is present
        If output <> "" OrElse ForceIncludeValuesRegardlessOfChange = True Then
            JSON &= If(JSON = "", "", ",") & """" & FieldInfo.Name & """:[" & output & "]"
        End If
    End Sub

    Private Sub ProcessJSONAPIMongoList(ByRef JSON As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal PropertyInfo As PropertyInfo, ByVal UseObjectID As Boolean, ByVal ForceIncludeValuesRegardlessOfChange As Boolean)
        Dim output As String = ProcessJSONAPIMongoList_Intern(OldValue, NewValue, UseObjectID, ForceIncludeValuesRegardlessOfChange)
        'Fix for requirement that a forced API list should always provide an empty list when nothing is present
        If output <> "" OrElse ForceIncludeValuesRegardlessOfChange = True Then
            JSON &= If(JSON = "", "", ",") & """" & PropertyInfo.Name & """:[" & output & "]"
        End If
    End Sub

    ''' <summary>
    ''' Matches members by Mongo_Id. The id's TypeCode is captured from the first item seen, so the
    ''' add pass can compare new ids with the null JSON form of that type.
    ''' </summary>
    Private Function ProcessJSONAPIMongoList_Intern(ByVal OldValue As Object, ByVal NewValue As Object, ByVal UseObjectID As Boolean, ByVal ForceIncludeValuesRegardlessOfChange As Boolean) As String
        Dim output As String = ""
        Dim Mongo_IdTypeCode As Nullable(Of TypeCode) = Nothing
        'First delete old values, that are no longer found in the new list
        If Not OldValue Is Nothing Then
            Dim OldCount As Integer = TryCast(OldValue, ICollection).Count
            For Oldi = 0 To OldCount - 1
                Dim OldVal As Object = TryCast(OldValue, ICollection)(Oldi)
                If Mongo_IdTypeCode Is Nothing Then
                    Mongo_IdTypeCode = Type.GetTypeCode(OldVal.Mongo_Id.GetType)
                End If
                If NewValue Is Nothing Then
                    ' With UseObjectID, the id is written in the Mongo shell form ObjectId("..."),
                    ' which is not strict JSON; otherwise it is formatted as an ordinary value.
                    output &= If(output = "", "", ",") & "{""_id"":" & If(UseObjectID, "ObjectId(""" & OldVal.Mongo_Id & """)", FormatJSONValueForOutput(True, OldVal.Mongo_Id)) & ",""API_Del"":true}"
                Else
                    Dim matchedIndex As Integer = -1
                    Dim NewCount As Integer = TryCast(NewValue, ICollection).Count
                    For Newi = 0 To NewCount - 1
                        ' Ids are compared with late-bound equality, so the old and new ids must
                        ' be of comparable types.
                        If TryCast(NewValue, ICollection)(Newi).Mongo_Id = OldVal.Mongo_Id Then
                            matchedIndex = Newi
                            Exit For
                        End If
                    Next
                    If matchedIndex = -1 Then
                        output &= If(output = "", "", ",") & "{""_id"":" & If(UseObjectID, "ObjectId(""" & OldVal.Mongo_Id & """)", FormatJSONValueForOutput(True, OldVal.Mongo_Id)) & ",""API_Del"":true}"
                    Else
                        Dim exists As Boolean = False
                        Dim innerOutput As String = ""
                        ProcessJSONDiffNode(innerOutput, OldVal, TryCast(NewValue, ICollection)(matchedIndex), ForceIncludeValuesRegardlessOfChange, exists, False)
                        ' Unlike the ID list, a forced run emits every matched member even when
                        ' nothing changed, carrying only its _id.
                        If innerOutput <> "" OrElse exists = True OrElse ForceIncludeValuesRegardlessOfChange = True Then
                            output &= If(output = "", "", ",") & "{""_id"":" & If(UseObjectID, "ObjectId(""" & OldVal.Mongo_Id & """)", FormatJSONValueForOutput(True, OldVal.Mongo_Id)) & "," & innerOutput & "}"
                        End If
                        ' Removing the match keeps it out of the add pass and shortens the list
                        ' for later old members.
                        NewValue.RemoveAt(matchedIndex)
                    End If
                End If
            Next
        End If
        If Not NewValue Is Nothing Then
            Dim NewVal As ICollection = TryCast(NewValue, ICollection)
            Dim FirstValue As Object = Nothing
            If NewVal.Count > 0 AndAlso Type.GetTypeCode(NewVal(0).GetType) = TypeCode.Object Then
                FirstValue = Activator.CreateInstance(NewVal(0).GetType)
            End If
            For Newi = 0 To NewVal.Count - 1
                ' When no old items were seen, the type code comes from the first new item that
                ' has an id.
                If Mongo_IdTypeCode Is Nothing AndAlso Not NewVal(Newi).Mongo_Id Is Nothing Then
                    Mongo_IdTypeCode = Type.GetTypeCode(NewVal(Newi).Mongo_Id.GetType)
                End If
                ' A member is new when its id is Nothing or formats to the same text as
                ' NullJSONVal for the captured type. The type code is always set by this point
                ' whenever the id is not Nothing, so the CType never converts Nothing.
                If NewVal(Newi).Mongo_Id Is Nothing OrElse FormatJSONValueForOutput(True, NewVal(Newi).Mongo_Id) = NullJSONVal(CType(Mongo_IdTypeCode, TypeCode)) Then
                    'Add New Member if we haven't already matched above
                    Dim tempoutput As String = ""
                    ProcessJSONDiffNode(tempoutput, FirstValue, TryCast(NewValue, ICollection)(Newi), ForceIncludeValuesRegardlessOfChange, False, False)
                    ' New members carry no _id and are written as bare objects of their differing
                    ' values.
                    output &= If(output = "", "", ",") & "{" & tempoutput & "}"
                End If
            Next
        End If
        Return output
    End Function

    ''' <summary>
    ''' The dictionary list uses only the FieldInfo overload; the _Intern call also fills order
    ''' through its ByRef parameter.
    ''' </summary>
    Private Sub ProcessJSONAPIDictionaryList(ByVal MaintainOrder As Boolean, ByVal MaintainKeysDespiteDefaultValues As Boolean, ByVal KeyType As Type, ByVal DictValueType As Type, ByVal KeyFieldName As String, ByRef JSON As String, ByVal OldValue As Object, ByVal NewValue As Object, ByVal FieldInfo As FieldInfo, ByVal ForceIncludeValuesRegardlessOfChange As Boolean)
        Dim order As String = ""
        Dim output As String = ProcessJSONAPIDictionaryList_Intern(MaintainOrder, MaintainKeysDespiteDefaultValues, KeyType, DictValueType, KeyFieldName, OldValue, NewValue, ForceIncludeValuesRegardlessOfChange, order)
        ' When order stays empty, a changed dictionary list is written under the %DL% prefix, and
        ' an unchanged one writes nothing.
        If order = "" Then
            If output <> "" Then
                JSON &= If(JSON = "", "", ",") & """%DL%" & FieldInfo.Name & """:[" & output & "]"
            End If
        Else
            ' A non-empty order switches to the %DO% form, which is written even when there are no
            ' changes. Its Order and Changes keys are unquoted, unlike the other keys.
            JSON &= If(JSON = "", "", ",") & """%DO%" & FieldInfo.Name & """:{Order:[" & order & "],Changes:[" & output & "]}"
        End If
    End Sub

End Class
