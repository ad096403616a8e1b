' Wraps a remote HR API for four kinds of library: custom fields, custom placeholders, document
' categories and onboarding templates. Each kind repeats the same get, create, update and delete
' pattern, and every call goes through SendAPIQuery. The get methods hand back two copies of one
' library; the caller edits one, and the update methods send only the JSON difference between the
' pair, then optionally overwrite both with the server's re-read item so the next edit starts from
' a fresh baseline. Every write method first checks the shared mbDoNotChangeDataOnServer flag, and
' the shared FASTER flag picks between a cloning path and a JSON round-trip copy path.
Option Explicit On
Imports Newtonsoft.Json
Imports System.Net
Imports Newtonsoft.Json.Serialization

Partial Public Class Core

  '=========================== API Access: HR.CustomFieldLibraries & HR.CustomFields
  ' Custom Field Libraries
  Public Function HR_CreateCustomFieldLibrary(AuditDescription As String, Client As String, NewLib As HRCustomFieldLibrary,
                                       ByRef outCustomFieldLibraryId As Long, ByRef outError As String) As Boolean
    ' With the shared flag set, the call reports success without contacting the server and never
    ' assigns outCustomFieldLibraryId, so a caller cannot tell a skipped write from a real one.
    If mbDoNotChangeDataOnServer Then Return True
    ' VB string equality treats Nothing as equal to "", so a library with no name at all is also
    ' rejected here, before any request is built.
    If NewLib.Name = "" Then outError = "Name required for new Custom Field Library" : Return False
    ' Diffing against a freshly constructed library makes the create payload hold the fields of
    ' NewLib that differ from a default instance.
    Dim Q As New Query("Libraries", True, "Create", GetJSONDiff(Of HRCustomFieldLibrary)(New HRCustomFieldLibrary(), NewLib))
    ' The new library's id comes back through outCustomFieldLibraryId, while the Boolean result
    ' and outError report success or failure.
    Return SendAPIQuery(Of Long)(RequestType.POST, AuditDescription, Client, "HRCustomFields",
                                outCustomFieldLibraryId, Q, outError)
  End Function
  Public Function HR_UpdateCustomFieldLibrary(AuditDescription As String, Client As String,
                                              ByRef OrigCustomFieldLib As HRCustomFieldLibrary,
                                              ByRef UpdatedCustomFieldLib As HRCustomFieldLibrary,
                                              ByRef RefreshLocalCopies As LocalCopyRefresh,
                                              ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
    ' As with create, a set flag returns True and leaves outWarnings, RefreshLocalCopies and both
    ' library copies as the caller passed them.
    If mbDoNotChangeDataOnServer Then Return True
    Dim oResult As New Result(Of HRCustomFieldLibrary)
    ' The pair is expected to be the two copies handed out by the matching get method:
    ' OrigCustomFieldLib as the last known server state and UpdatedCustomFieldLib carrying the
    ' caller's edits.
    Dim JSONDiffs As String = GetJSONDiff(OrigCustomFieldLib, UpdatedCustomFieldLib)
    ' Spaces are stripped so that "{ }" and "{}" both count as no change, and in that case nothing
    ' is posted.
    If JSONDiffs.Replace(" ", "") = "{}" Then
      ' no change
      If RefreshLocalCopies.DoRefresh Then
        ' Reloading uses the id from the updated copy, whereas the post below takes it from the
        ' original copy, so both copies must carry the same Mongo_Id. The reload replaces both
        ' ByRef copies with fresh ones.
        Return HR_GetCustomFieldLibrary(Client, UpdatedCustomFieldLib.Mongo_Id, OrigCustomFieldLib, UpdatedCustomFieldLib, outError)
      Else
        Return True
      End If
    End If
    ' The id comes from the original copy and falls back to 0 when that copy is Nothing.
    Dim Q As New Query("Libraries", True, "Update", JSONDiffs, "Id", If(OrigCustomFieldLib Is Nothing, 0, OrigCustomFieldLib.Mongo_Id).ToString)
    ' This parameter pairs with the ReadItem handling below, because the returned Result is only
    ' consulted for a re-read item when DoRefresh is set.
    If RefreshLocalCopies.DoRefresh Then Q.Parameters.Add(New QueryParameter("Refresh", "True"))
    Dim OpResult As Boolean = SendAPIQuery(Of Result(Of HRCustomFieldLibrary))(RequestType.POST, AuditDescription, Client, "HRCustomFields",
                                    oResult, Q, outError)
    ' A new warnings list is built on every path past the no-change check, even when the post
    ' failed, so the caller's list is replaced rather than appended to.
    outWarnings = New List(Of String)
    For n As Integer = 0 To oResult.Warnings.Count - 1
      outWarnings.Add(oResult.Warnings(n))
    Next
    ' Both copies are replaced only when three things hold: the post succeeded, a refresh was
    ' asked for, and the server's read did not fail. If the read fails, the caller's copies keep
    ' their pre-update contents, with the local edits still in UpdatedCustomFieldLib.
    If OpResult AndAlso RefreshLocalCopies.DoRefresh Then
      If Not oResult.ReadItemFailed Then
        ' FASTER hands the read item and the edited copy to APIClone and stores its return as the
        ' new original. The other branch serialises the read item twice, so the two copies share
        ' no objects and editing one cannot alter the baseline of the next diff.
        If FASTER Then
          OrigCustomFieldLib = APIClone(oResult.ReadItem, UpdatedCustomFieldLib)
        Else
          OrigCustomFieldLib = JSONDeserialise(Of HRCustomFieldLibrary)(JSONSerialise(oResult.ReadItem))
          UpdatedCustomFieldLib = JSONDeserialise(Of HRCustomFieldLibrary)(JSONSerialise(oResult.ReadItem))
        End If
      End If
      ' RefreshFailed and FailReason are written only inside this block, so after a failed post
      ' they keep whatever values the caller's LocalCopyRefresh already held.
      RefreshLocalCopies.RefreshFailed = oResult.ReadItemFailed
      RefreshLocalCopies.FailReason = oResult.ReadItemFailReason
    End If
    ' The result reflects only the post. A failed refresh still returns True when the update
    ' itself went through, so callers must check RefreshLocalCopies.RefreshFailed separately.
    Return OpResult
  End Function
  Public Function HR_DeleteCustomFieldLibrary(AuditDescription As String, Client As String, CustomFieldLibId As Long,
                                       ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    ' Only the id is sent, and the empty string fills the result slot because no returned value is
    ' used.
    Return SendAPIQuery(Of String)(RequestType.Delete, AuditDescription, Client, "HRCustomFields",
                                "", New Query("Id", CustomFieldLibId), outError)
  End Function

  '=========================== API Access: HR.CustomPlaceholderLibraries
  ' Custom Placeholder Libraries
  Public Function HR_GetDefaultCustomPlaceholderLibrary(Client As String, SiteGroupId As Long,
                                                        ByRef outAlreadyUsingCustomPlaceholderLibraries As Boolean,
                                                        ByRef outCustomPlaceholderLibraryId As Long, ByRef outError As String) As Boolean
    ' If the request fails, the method returns False before assigning
    ' outAlreadyUsingCustomPlaceholderLibraries.
    If Not SendAPIQuery(Of Long)(RequestType.GET, "", Client, ENDPOINT,
                                outCustomPlaceholderLibraryId, New Query("Default", SiteGroupId), outError) Then Return False
    ' An id below 1 sets the flag. For example, a returned 0 makes it True, while a returned 57
    ' makes it False and leaves 57 in outCustomPlaceholderLibraryId.
    outAlreadyUsingCustomPlaceholderLibraries = (outCustomPlaceholderLibraryId < 1)
    Return True
  End Function
  Public Function HR_GetCustomPlaceholderLibraries(Client As String, ByRef outCustomPlaceholderLibs As HRCustomPlaceholderLibraryList, ByRef outError As String) As Boolean
    ' An empty Query sends no parameters, so the whole list comes back unfiltered.
    Return SendAPIQuery(Of HRCustomPlaceholderLibraryList)(RequestType.GET, "", Client, ENDPOINT,
                                                           outCustomPlaceholderLibs, New Query, outError)
  End Function
  Public Function HR_GetCustomPlaceholderLibrary(Client As String, CustomPlaceholderLibId As Long,
                                                         ByRef outOrigCustomPlaceholderLib As HRCustomPlaceholderLibrary, ByRef outCustomPlaceholderLibToChange As HRCustomPlaceholderLibrary,
                                                         ByRef outError As String) As Boolean
    ' With FASTER, one overload of SendAPIQuery fills both out copies from a single response.
    ' Otherwise the first copy is fetched and the second is made by a JSON round trip, giving a
    ' separate object graph that the caller can edit freely.
    If FASTER Then
      Return SendAPIQuery(Of HRCustomPlaceholderLibrary)(RequestType.GET, "", Client, ENDPOINT,
                                             outOrigCustomPlaceholderLib, outCustomPlaceholderLibToChange, New Query("Id", CustomPlaceholderLibId), outError)
    Else
      If Not SendAPIQuery(Of HRCustomPlaceholderLibrary)(RequestType.GET, "", Client, ENDPOINT,
                                             outOrigCustomPlaceholderLib, New Query("Id", CustomPlaceholderLibId), outError) Then Return False
      ' This detached copy is the one the update method later diffs against the untouched
      ' outOrigCustomPlaceholderLib.
      outCustomPlaceholderLibToChange = JSONDeserialise(Of HRCustomPlaceholderLibrary)(JSONSerialise(outOrigCustomPlaceholderLib))
      Return True
    End If
  End Function
  Public Function HR_CreateCustomPlaceholderLibrary(AuditDescription As String, Client As String, NewLib As HRCustomPlaceholderLibrary,
                                       ByRef outCustomPlaceholderLibraryId As Long, ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    ' As for custom fields, an empty or Nothing name fails here with its own message and no
    ' request is sent.
    If NewLib.Name = "" Then outError = "Name required for new Custom Placeholder Library" : Return False
    Dim Q As New Query("Libraries", True, "Create", GetJSONDiff(Of HRCustomPlaceholderLibrary)(New HRCustomPlaceholderLibrary(), NewLib))
    Return SendAPIQuery(Of Long)(RequestType.POST, AuditDescription, Client, ENDPOINT,
                                outCustomPlaceholderLibraryId, Q, outError)
  End Function
  Public Function HR_UpdateCustomPlaceholderLibrary(AuditDescription As String, Client As String,
                                                    ByRef OrigCustomPlaceholderLib As HRCustomPlaceholderLibrary,
                                                    ByRef UpdatedCustomPlaceholderLib As HRCustomPlaceholderLibrary,
                                                    ByRef RefreshLocalCopies As LocalCopyRefresh,
                                                    ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    Dim oResult As New Result(Of HRCustomPlaceholderLibrary)
    Dim JSONDiffs As String = GetJSONDiff(OrigCustomPlaceholderLib, UpdatedCustomPlaceholderLib)
    ' The same no-change rule applies as in the custom field update: a "{}" diff after stripping
    ' spaces skips the post entirely.
    If JSONDiffs.Replace(" ", "") = "{}" Then
      ' no change
      If RefreshLocalCopies.DoRefresh Then
        ' The reload goes through HR_GetCustomPlaceholderLibrary, so FASTER decides here too how
        ' the two copies are produced.
        Return HR_GetCustomPlaceholderLibrary(Client, UpdatedCustomPlaceholderLib.Mongo_Id, OrigCustomPlaceholderLib, UpdatedCustomPlaceholderLib, outError)
      Else
        Return True
      End If
    End If
    Dim Q As New Query("Libraries", True, "Update", JSONDiffs, "Id", If(OrigCustomPlaceholderLib Is Nothing, 0, OrigCustomPlaceholderLib.Mongo_Id).ToString)
    ' Without this parameter, the ReadItem fields of oResult are never read below.
    If RefreshLocalCopies.DoRefresh Then Q.Parameters.Add(New QueryParameter("Refresh", "True"))
    Dim OpResult As Boolean = SendAPIQuery(Of Result(Of HRCustomPlaceholderLibrary))(RequestType.POST, AuditDescription, Client, ENDPOINT,
                                    oResult, Q, outError)
    ' Warnings are copied even when OpResult is False, so the server's warnings survive a failed
    ' update.
    outWarnings = New List(Of String)
    For n As Integer = 0 To oResult.Warnings.Count - 1
      outWarnings.Add(oResult.Warnings(n))
    Next
    If OpResult AndAlso RefreshLocalCopies.DoRefresh Then
      If Not oResult.ReadItemFailed Then
        If FASTER Then
          OrigCustomPlaceholderLib = APIClone(oResult.ReadItem, UpdatedCustomPlaceholderLib)
        Else
          OrigCustomPlaceholderLib = JSONDeserialise(Of HRCustomPlaceholderLibrary)(JSONSerialise(oResult.ReadItem))
          UpdatedCustomPlaceholderLib = JSONDeserialise(Of HRCustomPlaceholderLibrary)(JSONSerialise(oResult.ReadItem))
        End If
      End If
      ' On a failed read, both copies are left untouched, and these two fields carry the reason
      ' back to the caller.
      RefreshLocalCopies.RefreshFailed = oResult.ReadItemFailed
      RefreshLocalCopies.FailReason = oResult.ReadItemFailReason
    End If
    Return OpResult
  End Function
  Public Function HR_DeleteCustomPlaceholderLibrary(AuditDescription As String, Client As String, CustomPlaceholderLibId As Long,
                                       ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    ' ENDPOINT replaces the literal service name used by the custom field calls, and the query
    ' carries only the id.
    Return SendAPIQuery(Of String)(RequestType.Delete, AuditDescription, Client, ENDPOINT,
                                "", New Query("Id", CustomPlaceholderLibId), outError)
  End Function

  '=========================== API Access: DocCats
  Public Function HR_GetDefaultDocCatLib(Client As String, SiteGroupId As Long,
                                         ByRef outAlreadyUsingDocCatLibs As Boolean,
                                         ByRef outDocCatLibId As Long, ByRef outError As String) As Boolean
    ' Document categories use the "HRDocCats" service, and unlike the other library kinds here,
    ' their queries are built without the "Libraries", True prefix.
    If Not SendAPIQuery(Of Long)(RequestType.GET, "", Client, "HRDocCats",
                                         outDocCatLibId, New Query("Default", SiteGroupId), outError) Then Return False
    ' As for placeholders, a returned id below 1 sets outAlreadyUsingDocCatLibs to True.
    outAlreadyUsingDocCatLibs = (outDocCatLibId < 1)
    Return True
  End Function
  Public Function HR_GetDocCats(Client As String, ByRef outDocCats As List(Of String), ByRef outError As String) As Boolean
    ' The full library list is fetched just to collect category names, so this costs the same
    ' request as HR_GetDocCatLibs.
    Dim DocCatLibs As HRDocumentCategoryLibraryList = Nothing
    If Not SendAPIQuery(Of HRDocumentCategoryLibraryList)(RequestType.GET, "", Client, "HRDocCats",
                                         DocCatLibs, New Query, outError) Then Return False
    ' outDocCats is only assigned after a successful fetch, so on failure the caller's list is
    ' left as it was.
    outDocCats = New List(Of String)
    ' Categories from every library are merged into one list without duplicates, keeping
    ' first-seen order. For example, libraries holding ["A","B"] and ["B","C"] give ["A","B","C"].
    For L As Integer = 0 To DocCatLibs.Items.Count - 1
      With DocCatLibs.Items(L)
        For C As Integer = 0 To .Categories.Count - 1
          ' List.Contains is a linear, case-sensitive scan, so "Pay" and "pay" both survive, and
          ' the merge grows with the square of the category count.
          If Not outDocCats.Contains(.Categories(C)) Then outDocCats.Add(.Categories(C))
        Next
      End With
    Next
    Return True
  End Function
  Public Function HR_GetDocCatLibs(Client As String, ByRef outDocCatLibs As HRDocumentCategoryLibraryList, ByRef outError As String) As Boolean
    Return SendAPIQuery(Of HRDocumentCategoryLibraryList)(RequestType.GET, "", Client, "HRDocCats",
                                         outDocCatLibs, New Query, outError)
  End Function
  Public Function HR_CreateDocCatLib(AuditDescription As String, Client As String, NewLib As HRDocumentCategoryLibrary, ByRef outDocCatLibId As Long, ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    If NewLib.Name = "" Then outError = "Name required for new Document Category Library" : Return False
    ' The create payload is the diff of NewLib against a default instance, sent without the
    ' "Libraries" prefix.
    Dim Q As New Query("Create", GetJSONDiff(Of HRDocumentCategoryLibrary)(New HRDocumentCategoryLibrary(), NewLib))
    Return SendAPIQuery(Of Long)(RequestType.POST, AuditDescription, Client, "HRDocCats",
                                outDocCatLibId, Q, outError)
  End Function
  Public Function HR_GetDocCatLib(Client As String, DocCatLibId As Long,
                                         ByRef outOrigDocCatLib As HRDocumentCategoryLibrary, ByRef outDocCatLibToChange As HRDocumentCategoryLibrary,
                                         ByRef outError As String) As Boolean
    If FASTER Then
      ' The id is passed as text here, whereas the placeholder and onboarding getters pass the
      ' Long itself.
      Return SendAPIQuery(Of HRDocumentCategoryLibrary)(RequestType.GET, "", Client, "HRDocCats",
                                             outOrigDocCatLib, outDocCatLibToChange, New Query("Id", DocCatLibId.ToString), outError)
    Else
      If Not SendAPIQuery(Of HRDocumentCategoryLibrary)(RequestType.GET, "", Client, "HRDocCats",
                                             outOrigDocCatLib, New Query("Id", DocCatLibId.ToString), outError) Then Return False
      ' This serialise-then-deserialise copy is the one HR_UpdateDocCatLib later diffs against the
      ' untouched outOrigDocCatLib.
      outDocCatLibToChange = JSONDeserialise(Of HRDocumentCategoryLibrary)(JSONSerialise(outOrigDocCatLib))
      Return True
    End If
  End Function
  Public Function HR_UpdateDocCatLib(AuditDescription As String, Client As String,
                                              ByRef OrigDocCatLib As HRDocumentCategoryLibrary,
                                              ByRef UpdatedDocCatLib As HRDocumentCategoryLibrary,
                                              ByRef RefreshLocalCopies As LocalCopyRefresh,
                                              ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    Dim oResult As New Result(Of HRDocumentCategoryLibrary)
    Dim JSONDiffs As String = GetJSONDiff(OrigDocCatLib, UpdatedDocCatLib)
    If JSONDiffs.Replace(" ", "") = "{}" Then
      ' no change
      If RefreshLocalCopies.DoRefresh Then
        ' Reloading through HR_GetDocCatLib overwrites both ByRef copies, so any caller-held
        ' references to the old objects no longer match what is passed back.
        Return HR_GetDocCatLib(Client, UpdatedDocCatLib.Mongo_Id, OrigDocCatLib, UpdatedDocCatLib, outError)
      Else
        Return True
      End If
    End If
    ' The update query holds just the diff and the id, with 0 used when there is no original copy.
    Dim Q As New Query("Update", JSONDiffs, "Id", If(OrigDocCatLib Is Nothing, 0, OrigDocCatLib.Mongo_Id).ToString)
    If RefreshLocalCopies.DoRefresh Then Q.Parameters.Add(New QueryParameter("Refresh", "True"))
    Dim OpResult As Boolean = SendAPIQuery(Of Result(Of HRDocumentCategoryLibrary))(RequestType.POST, AuditDescription, Client, "HRDocCats",
                                    oResult, Q, outError)
    outWarnings = New List(Of String)
    For n As Integer = 0 To oResult.Warnings.Count - 1
      outWarnings.Add(oResult.Warnings(n))
    Next
    ' The refresh handling matches the other update methods, so a failed post leaves the local
    ' copies and the refresh status fields untouched.
    If OpResult AndAlso RefreshLocalCopies.DoRefresh Then
      If Not oResult.ReadItemFailed Then
        If FASTER Then
          OrigDocCatLib = APIClone(oResult.ReadItem, UpdatedDocCatLib)
        Else
          OrigDocCatLib = JSONDeserialise(Of HRDocumentCategoryLibrary)(JSONSerialise(oResult.ReadItem))
          UpdatedDocCatLib = JSONDeserialise(Of HRDocumentCategoryLibrary)(JSONSerialise(oResult.ReadItem))
        End If
      End If
      RefreshLocalCopies.RefreshFailed = oResult.ReadItemFailed
      RefreshLocalCopies.FailReason = oResult.ReadItemFailReason
    End If
    Return OpResult
  End Function
  Public Function HR_DeleteDocCatLib(AuditDescription As String, Client As String, DocCatId As Long,
                                       ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    ' The parameter is named DocCatId, but it goes straight into the "Id" query of the library
    ' service.
    Return SendAPIQuery(Of String)(RequestType.Delete, AuditDescription, Client, "HRDocCats",
                                "", New Query("Id", DocCatId), outError)
  End Function

  '=========================== API Access: HR.OnboardingLibraries
  Public Function HR_GetDefaultOnboardingTemplateLibrary(Client As String, SiteGroupId As Long,
                                                         ByRef outAlreadyUsingOnboardingLibraries As Boolean,
                                                         ByRef outOnboardingLibraryId As Long, ByRef outError As String) As Boolean
    ' Onboarding queries carry the "Libraries", True prefix on every call, including this default
    ' lookup keyed by SiteGroupId.
    If Not SendAPIQuery(Of Long)(RequestType.GET, "", Client, "HROnboarding",
                                outOnboardingLibraryId, New Query("Libraries", True, "Default", SiteGroupId), outError) Then Return False
    ' The same rule applies: an id below 1 sets outAlreadyUsingOnboardingLibraries to True, and 1
    ' or more sets it False.
    outAlreadyUsingOnboardingLibraries = (outOnboardingLibraryId < 1)
    Return True
  End Function
  Public Function HR_GetOnboardingTemplateLibraries(Client As String, ByRef outOnboardingLibs As HROnboardingLibraryList, ByRef outError As String) As Boolean
    ' Only the prefix is sent, so the query carries no filter.
    Return SendAPIQuery(Of HROnboardingLibraryList)(RequestType.GET, "", Client, "HROnboarding",
                                                           outOnboardingLibs, New Query("Libraries", True), outError)
  End Function
  Public Function HR_GetOnboardingTemplateLibrary(Client As String, OnboardingLibId As Long,
                                                         ByRef outOrigOnboardingLib As HROnboardingLibrary, ByRef outOnboardingLibToChange As HROnboardingLibrary,
                                                         ByRef outError As String) As Boolean
    ' Both branches fetch with the same query. They differ only in how the second, editable copy
    ' is produced.
    If FASTER Then
      Return SendAPIQuery(Of HROnboardingLibrary)(RequestType.GET, "", Client, "HROnboarding",
                                             outOrigOnboardingLib, outOnboardingLibToChange, New Query("Libraries", True, "Id", OnboardingLibId), outError)
    Else
      If Not SendAPIQuery(Of HROnboardingLibrary)(RequestType.GET, "", Client, "HROnboarding",
                                             outOrigOnboardingLib, New Query("Libraries", True, "Id", OnboardingLibId), outError) Then Return False
      outOnboardingLibToChange = JSONDeserialise(Of HROnboardingLibrary)(JSONSerialise(outOrigOnboardingLib))
      Return True
    End If
  End Function
  Public Function HR_CreateOnboardingTemplateLibrary(AuditDescription As String, Client As String, NewLib As HROnboardingLibrary,
                                       ByRef outOnboardingLibraryId As Long, ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    ' A library with an empty or Nothing name is refused with this message before any diff is
    ' computed.
    If NewLib.Name = "" Then outError = "Name required for new Onboarding Workflow Library" : Return False
    Dim Q As New Query("Libraries", True, "Create", GetJSONDiff(Of HROnboardingLibrary)(New HROnboardingLibrary(), NewLib))
    Return SendAPIQuery(Of Long)(RequestType.POST, AuditDescription, Client, "HROnboarding",
                                outOnboardingLibraryId, Q, outError)
  End Function
  Public Function HR_UpdateOnboardingTemplateLibrary(AuditDescription As String, Client As String,
                                              ByRef OrigOnboardingLib As HROnboardingLibrary,
                                              ByRef UpdatedOnboardingLib As HROnboardingLibrary,
                                              ByRef RefreshLocalCopies As LocalCopyRefresh,
                                              ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
    If mbDoNotChangeDataOnServer Then Return True
    Dim oResult As New Result(Of HROnboardingLibrary)
    Dim JSONDiffs As String = GetJSONDiff(OrigOnboardingLib, UpdatedOnboardingLib)
    ' An unchanged pair skips the post, so no audit description is sent for a no-op update.
    If JSONDiffs.Replace(" ", "") = "{}" Then
      ' no change
      If RefreshLocalCopies.DoRefresh Then
        ' Without a refresh, the caller keeps its current copies, and True is returned even though
        ' nothing was sent.
        Return HR_GetOnboardingTemplateLibrary(Client, UpdatedOnboardingLib.Mongo_Id, OrigOnboardingLib, UpdatedOnboardingLib, outError)
      Else
        Return True
      End If
    End If
    Dim Q As New Query("Libraries", True, "Update", JSONDiffs, "Id", If(OrigOnboardingLib Is Nothing, 0, OrigOnboardingLib.Mongo_Id).ToString)
    ' Requesting the refresh in the same post avoids a second round trip after the update.
    If RefreshLocalCopies.DoRefresh Then Q.Parameters.Add(New QueryParameter("Refresh", "True"))
    Dim OpResult As Boolean = SendAPIQuery(Of Result(Of HROnboardingLibrary))(RequestType.POST, AuditDescription, Client, "HROnboarding",
                                    oResult, Q, outError)
    ' The caller always receives a fresh list here, possibly empty, once the method gets past the
    ' no-change check.
    outWarnings = New List(Of String)
    For n As Integer = 0 To oResult.Warnings.Count - 1
      outWarnings.Add(oResult.Warnings(n))
    Next
    If OpResult AndAlso RefreshLocalCopies.DoRefresh Then
      If Not oResult.ReadItemFailed Then
        If FASTER Then
          ' After this assignment OrigOnboardingLib holds APIClone's result built from the
          ' server's read item, and that result becomes the baseline for the next diff.
          OrigOnboardingLib = APIClone(oResult.ReadItem, UpdatedOnboardingLib)
        Else
          OrigOnboardingLib = JSONDeserialise(Of HROnboardingLibrary)(JSONSerialise(oResult.ReadItem))
          UpdatedOnboardingLib = JSONDeserialise(Of HROnboardingLibrary)(JSONSerialise(oResult.ReadItem))
        End If
      End If
      ' Both status fields reflect the server's read attempt, so a caller can retry the get when
      ' RefreshFailed is True.
      RefreshLocalCopies.RefreshFailed = oResult.ReadItemFailed
      RefreshLocalCopies.FailReason = oResult.ReadItemFailReason
    End If
    ' Success here means only that the post succeeded, so the refresh outcome must be checked in
    ' RefreshLocalCopies.
    Return OpResult
  End Function

End Class
