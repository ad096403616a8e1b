' Wraps server API calls for HR organisation chart entries, policy libraries, policies and
' sent-policy status as Boolean methods. Each method hands its results back through ByRef
' parameters and puts failure text into outError. Most calls go through SendAPIQuery with a
' resource name ("HROrgCharts" or "HRPolicies") and a Query built from the arguments. Write
' methods first check mbDoNotChangeDataOnServer and, when it is set, report success without
' sending anything. Update methods send only a JSON diff between an original and an edited copy,
' and the two-copy Get methods supply that pair and also serve refreshes when there is nothing to
' send. PDF content goes up through HR_BeginUploadFile_Internal before a policy is created or, for
' a replacement, is completed with HR_EndUploadFile_Internal.
Imports Newtonsoft.Json.Linq

Partial Public Class Core

#Region "Member variables"
#End Region 'MEMBER VARIABLES


#Region "Write methods"

#Region "HR - Organisation Chart"
    ''' <summary>
    ''' Sends the changes between two copies of an org chart entry as one POST update. Both copies
    ''' are ByRef because a refresh overwrites them with the server's version, so callers must keep
    ''' working with the variables they passed rather than with references taken earlier.
    ''' </summary>
    Public Function HR_UpdateOrgChartEntry(ByVal AuditDescription As String, ByVal Client As String, ByRef OrigOrgChartEntry As HROrgChartEntry, ByRef UpdatedOrgChartEntry As HROrgChartEntry, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        ' With server changes switched off this reports success and leaves both copies,
        ' outWarnings and RefreshLocalCopies untouched.
        If mbDoNotChangeDataOnServer Then Return True

        Dim InputFromTheServer As New Result(Of HROrgChartEntry)

        ' The diff holds only the fields that differ between the original and the updated entry,
        ' and it is the update body the server receives.
        Dim JSONDiff As String = GetJSONDiff(Of HROrgChartEntry)(OrigOrgChartEntry, UpdatedOrgChartEntry)
        ' Spaces are stripped before comparing, so an empty diff written as "{ }" becomes "{}" and
        ' is also treated as no change.
        If JSONDiff.Replace(" ", "") = "{}" Then
            'Ignore blank update, unless we just need to refresh local copies
            If RefreshLocalCopies.DoRefresh Then
                ' With nothing to send, a requested refresh becomes a plain read by the updated
                ' copy's Mongo_Id, which replaces both ByRef copies. RefreshFailed and FailReason
                ' are not written on this path.
                Return HR_GetOrgChartEntry(Client, UpdatedOrgChartEntry.Mongo_Id, OrigOrgChartEntry, UpdatedOrgChartEntry, outError)
            End If
            Return True
        End If

        ' The Id parameter comes from the original copy, so when the original is Nothing the id
        ' sent is "0".
        Dim q As New Query("OrgChartEntries", True, "Update", JSONDiff, "Id", (If(OrigOrgChartEntry Is Nothing, 0, OrigOrgChartEntry.Mongo_Id)).ToString())
        ' The Refresh parameter goes with the read-back handling below, which runs only when
        ' DoRefresh is set.
        If RefreshLocalCopies.DoRefresh Then
            q.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If

        ' Success reflects only the request itself. Whether the item could be read back is
        ' reported separately through ReadItemFailed.
        Dim Success As Boolean = SendAPIQuery(Of Result(Of HROrgChartEntry))(RequestType.POST, AuditDescription, Client, "HROrgCharts", InputFromTheServer, q, outError)

        ' outWarnings is always replaced with a new list, even when the request failed, and is
        ' filled with the server's warnings in order.
        outWarnings = New List(Of String)
        For i = 0 To InputFromTheServer.Warnings.Count - 1
            outWarnings.Add(InputFromTheServer.Warnings(i))
        Next i

        ' Local copies are replaced only when the request succeeded and a refresh was asked for.
        ' On failure both copies and the refresh status keep their earlier values.
        If Success AndAlso RefreshLocalCopies.DoRefresh Then
            If InputFromTheServer.ReadItemFailed = False Then
                ' With FASTER, APIClone gets the read item and the updated copy, and its result
                ' becomes the original. Otherwise each copy comes from its own JSON round trip, so
                ' the two are distinct objects and editing one leaves the other alone.
                If FASTER Then
                    OrigOrgChartEntry = APIClone(Of HROrgChartEntry)(InputFromTheServer.ReadItem, UpdatedOrgChartEntry)
                Else
                    OrigOrgChartEntry = JSONDeserialise(Of HROrgChartEntry)(JSONSerialise(InputFromTheServer.ReadItem))
                    UpdatedOrgChartEntry = JSONDeserialise(Of HROrgChartEntry)(JSONSerialise(InputFromTheServer.ReadItem))
                End If
            End If
            ' The refresh status is written whenever this block runs, so any earlier flag and
            ' reason on the passed structure are overwritten, including after a successful read.
            RefreshLocalCopies.RefreshFailed = InputFromTheServer.ReadItemFailed
            RefreshLocalCopies.FailReason = InputFromTheServer.ReadItemFailReason
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Deletes by id with a DELETE request. The string response is discarded.
    ''' </summary>
    Public Function HR_DeleteOrgChartEntry(ByVal AuditDescription As String, ByVal Client As String, ByVal OrgChartId As Int64, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim response As String = ""
        Return SendAPIQuery(Of String)(RequestType.DELETE, AuditDescription, Client, "HROrgCharts", response, New Query("DeleteOrgChartEntry", OrgChartId), outError)
    End Function

#End Region 'ORGANISATION CHART

#Region "HR - Document Management - Policies"

    Public Function HR_GetDefaultPolicyLibrary(ByVal Client As String, ByVal SiteGroupId As Int64, ByRef outAlreadyUsingPolicyLibraries As Boolean, ByRef outPolicyLibraryId As Int64, ByRef outError As String) As Boolean
        ' A failed request returns False before outAlreadyUsingPolicyLibraries is set.
        If SendAPIQuery(Of Int64)(RequestType.GET, "", Client, "HRPolicies", outPolicyLibraryId, New Query("Libraries", True, "Default", SiteGroupId), outError) = False Then Return False
        ' The flag is derived from the returned id: for example 0 gives True, while 1 or more
        ' gives False.
        outAlreadyUsingPolicyLibraries = (outPolicyLibraryId < 1)
        Return True
    End Function
    Public Function HR_GetPolicyLibraries(ByVal Client As String, ByRef outPolicyLibs As HRPolicyLibraryList, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of HRPolicyLibraryList)(RequestType.GET, "", Client, "HRPolicies", outPolicyLibs, New Query("Libraries", True), outError)
    End Function
    ''' <summary>
    ''' Returns the original and editable pair that HR_UpdatePolicyLibrary diffs. Without FASTER the
    ''' second copy is a JSON round trip of the first, so edits to it do not reach the original.
    ''' </summary>
    Public Function HR_GetPolicyLibrary(ByVal Client As String, ByVal PolicyLibId As Int64, ByRef outOrigPolicyLib As HRPolicyLibrary, ByRef outPolicyLibToChange As HRPolicyLibrary, ByRef outError As String) As Boolean
        If FASTER Then
            Return SendAPIQuery(Of HRPolicyLibrary)(RequestType.GET, "", Client, "HRPolicies", outOrigPolicyLib, outPolicyLibToChange, New Query("Libraries", True, "Id", PolicyLibId), outError)
        Else
            If SendAPIQuery(Of HRPolicyLibrary)(RequestType.GET, "", Client, "HRPolicies", outOrigPolicyLib, New Query("Libraries", True, "Id", PolicyLibId), outError) = False Then Return False
            outPolicyLibToChange = JSONDeserialise(Of HRPolicyLibrary)(JSONSerialise(outOrigPolicyLib))
            Return True
        End If
    End Function
    Public Function HR_CreatePolicyLibrary(ByVal AuditDescription As String, ByVal Client As String, ByVal NewLib As HRPolicyLibrary, ByRef outPolicyLibraryId As Int64, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' In Visual Basic a Nothing string also equals "", so a missing name is rejected here
        ' before any request is made.
        If NewLib.Name = "" Then outError = "Name required for new Policy Library" : Return False

        ' Diffing against a newly constructed library sends only the fields set away from their
        ' defaults. The server's new id comes back in outPolicyLibraryId.
        Return SendAPIQuery(Of Int64)(RequestType.POST, AuditDescription, Client, "HRPolicies", outPolicyLibraryId, New Query("Libraries", True, "Create", GetJSONDiff(Of HRPolicyLibrary)(New HRPolicyLibrary, NewLib)), outError)
    End Function
    ''' <summary>
    ''' Follows the same skip, diff and refresh flow as HR_UpdateOrgChartEntry, using the
    ''' "Libraries" query on HRPolicies.
    ''' </summary>
    Public Function HR_UpdatePolicyLibrary(ByVal AuditDescription As String, ByVal Client As String, ByRef OrigPolicyLib As HRPolicyLibrary, ByRef UpdatedPolicyLib As HRPolicyLibrary, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim InputFromTheServer As New Result(Of HRPolicyLibrary)

        Dim JSONDiff As String = GetJSONDiff(Of HRPolicyLibrary)(OrigPolicyLib, UpdatedPolicyLib)
        If JSONDiff.Replace(" ", "") = "{}" Then
            'Ignore blank update, unless we just need to refresh local copies
            If RefreshLocalCopies.DoRefresh Then
                ' An empty diff with a refresh request rereads the library into both ByRef copies
                ' through the two-copy getter.
                Return HR_GetPolicyLibrary(Client, UpdatedPolicyLib.Mongo_Id, OrigPolicyLib, UpdatedPolicyLib, outError)
            End If
            Return True
        End If

        Dim q As New Query("Libraries", True, "Update", JSONDiff, "Id", (If(OrigPolicyLib Is Nothing, 0, OrigPolicyLib.Mongo_Id)).ToString())
        If RefreshLocalCopies.DoRefresh Then
            q.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If

        Dim Success As Boolean = SendAPIQuery(Of Result(Of HRPolicyLibrary))(RequestType.POST, AuditDescription, Client, "HRPolicies", InputFromTheServer, q, outError)

        outWarnings = New List(Of String)
        For i = 0 To InputFromTheServer.Warnings.Count - 1
            outWarnings.Add(InputFromTheServer.Warnings(i))
        Next i

        If Success AndAlso RefreshLocalCopies.DoRefresh Then
            If InputFromTheServer.ReadItemFailed = False Then
                If FASTER Then
                    OrigPolicyLib = APIClone(Of HRPolicyLibrary)(InputFromTheServer.ReadItem, UpdatedPolicyLib)
                Else
                    OrigPolicyLib = JSONDeserialise(Of HRPolicyLibrary)(JSONSerialise(InputFromTheServer.ReadItem))
                    UpdatedPolicyLib = JSONDeserialise(Of HRPolicyLibrary)(JSONSerialise(InputFromTheServer.ReadItem))
                End If
            End If
            RefreshLocalCopies.RefreshFailed = InputFromTheServer.ReadItemFailed
            RefreshLocalCopies.FailReason = InputFromTheServer.ReadItemFailReason
        End If
        Return Success
    End Function
    Public Function HR_DeletePolicyLibrary(ByVal AuditDescription As String, ByVal Client As String, ByVal PolicyLibraryId As Int64, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim response As String = ""
        ' Library deletion uses the "DELETECATEGORY" query name with the library id.
        Return SendAPIQuery(Of String)(RequestType.DELETE, AuditDescription, Client, "HRPolicies", response, New Query("DELETECATEGORY", PolicyLibraryId), outError)
    End Function

    Public Function HR_GetPolicies(ByVal Client As String, ByRef outPolicies As HRPolicyList, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of HRPolicyList)(RequestType.GET, "", Client, "HRPolicies", outPolicies, New Query("Policies", True), outError)
    End Function
    ''' <summary>
    ''' Single-copy read for display. The overload below returns the pair HR_UpdatePolicy needs.
    ''' </summary>
    Public Function HR_GetPolicy(ByVal Client As String, ByVal PolicyId As Int64, ByRef outPolicy As HRPolicy, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of HRPolicy)(RequestType.GET, "", Client, "HRPolicies", outPolicy, New Query("Policies", True, "Id", PolicyId), outError)
    End Function
    Public Function HR_GetPolicy(ByVal Client As String, ByVal PolicyId As Int64, ByRef outOrigPolicy As HRPolicy, ByRef outPolicyToChange As HRPolicy, ByRef outError As String) As Boolean
        If FASTER Then
            Return SendAPIQuery(Of HRPolicy)(RequestType.GET, "", Client, "HRPolicies", outOrigPolicy, outPolicyToChange, New Query("Policies", True, "Id", PolicyId), outError)
        Else
            If SendAPIQuery(Of HRPolicy)(RequestType.GET, "", Client, "HRPolicies", outOrigPolicy, New Query("Policies", True, "Id", PolicyId), outError) = False Then Return False
            outPolicyToChange = JSONDeserialise(Of HRPolicy)(JSONSerialise(outOrigPolicy))
            Return True
        End If
    End Function
    ''' <summary>
    ''' Fetches a policy's revision history. The Boolean from SendAPIQuery is returned typed as
    ''' Object.
    ''' </summary>
    Public Function HR_GetPolicyRevisionHistory(ByVal Client As String, ByVal PolicyId As Int64, ByRef outHistory As HRPolicyRevisionHistory, ByRef outError As String) As Object
        Return SendAPIQuery(Of HRPolicyRevisionHistory)(RequestType.GET, "", Client, "HRPolicies", outHistory, New Query("Policies", True, "History", PolicyId), outError)
    End Function
    ''' <summary>
    ''' Follows the same flow as the other updates, and an empty diff with a refresh request goes
    ''' through the two-copy HR_GetPolicy overload.
    ''' </summary>
    Public Function HR_UpdatePolicy(ByVal AuditDescription As String, ByVal Client As String, ByRef OrigPolicy As HRPolicy, ByRef UpdatedPolicy As HRPolicy, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim InputFromTheServer As New Result(Of HRPolicy)

        Dim JSONDiff As String = GetJSONDiff(Of HRPolicy)(OrigPolicy, UpdatedPolicy)
        If JSONDiff.Replace(" ", "") = "{}" Then
            'Ignore blank update, unless we just need to refresh local copies
            If RefreshLocalCopies.DoRefresh Then
                Return HR_GetPolicy(Client, UpdatedPolicy.Mongo_Id, OrigPolicy, UpdatedPolicy, outError)
            End If
            Return True
        End If

        Dim q As New Query("Policies", True, "Update", JSONDiff, "Id", (If(OrigPolicy Is Nothing, 0, OrigPolicy.Mongo_Id)).ToString())
        If RefreshLocalCopies.DoRefresh Then
            q.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If

        Dim Success As Boolean = SendAPIQuery(Of Result(Of HRPolicy))(RequestType.POST, AuditDescription, Client, "HRPolicies", InputFromTheServer, q, outError)

        outWarnings = New List(Of String)
        For i = 0 To InputFromTheServer.Warnings.Count - 1
            outWarnings.Add(InputFromTheServer.Warnings(i))
        Next i

        If Success AndAlso RefreshLocalCopies.DoRefresh Then
            If InputFromTheServer.ReadItemFailed = False Then
                If FASTER Then
                    OrigPolicy = APIClone(Of HRPolicy)(InputFromTheServer.ReadItem, UpdatedPolicy)
                Else
                    OrigPolicy = JSONDeserialise(Of HRPolicy)(JSONSerialise(InputFromTheServer.ReadItem))
                    UpdatedPolicy = JSONDeserialise(Of HRPolicy)(JSONSerialise(InputFromTheServer.ReadItem))
                End If
            End If
            RefreshLocalCopies.RefreshFailed = InputFromTheServer.ReadItemFailed
            RefreshLocalCopies.FailReason = InputFromTheServer.ReadItemFailReason
        End If
        Return Success
    End Function
    ''' <summary>
    ''' Replaces the PDF in two steps: the begin step uploads the bytes against the policy id under
    ''' "content" and fills Response, which the end step then takes. If either step fails, the
    ''' method stops and returns False with outError set by that step.
    ''' </summary>
    Public Function HR_ReplacePolicyPDFContent(ByVal AuditDescription As String, ByVal Client As String, ByVal PolicyId As Int64, ByVal PDFBytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim Response As String = ""

        If HR_BeginUploadFile_Internal(AuditDescription, Client, HRDocumentType_Internal.POLICY, PolicyId, "content", Nothing, PDFBytes, Callback, Response, outError) = False Then Return False

        If HR_EndUploadFile_Internal(AuditDescription, Client, Response, Nothing, Callback, "", outError) = False Then Return False

        'EVERYTHING UPLOADED
        Return True
    End Function
    ''' <summary>
    ''' Removes only the PDF content, addressed by policy id, through the "DeletePDFContent" query.
    ''' </summary>
    Public Function HR_DeletePolicyPDFContent(ByVal AuditDescription As String, ByVal Client As String, ByVal PolicyId As Int64, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim response As String = ""
        Return SendAPIQuery(Of String)(RequestType.DELETE, AuditDescription, Client, "HRPolicies", response, New Query("DeletePDFContent", PolicyId), outError)
    End Function

    ''' <summary>
    ''' Creates a policy with no content inside the given library. Only fields that differ from a
    ''' new HRPolicy are sent.
    ''' </summary>
    Public Function HR_CreatePolicy(ByVal AuditDescription As String, ByVal Client As String, ByVal PolicyLibraryId As Int64, ByVal NewPolicy As HRPolicy, ByRef outPolicyId As Int64, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Return SendAPIQuery(Of Int64)(RequestType.POST, AuditDescription, Client, "HRPolicies", outPolicyId, New Query("Policies", True, "Create", GetJSONDiff(Of HRPolicy)(New HRPolicy, NewPolicy), "LibraryId", PolicyLibraryId), outError)
    End Function
    ''' <summary>
    ''' A revision is created like a new policy, with RevisionOf naming the current policy id. The
    ''' revision's own id comes back in outRevisedPolicyId.
    ''' </summary>
    Public Function HR_CreatePolicyRevision(ByVal AuditDescription As String, ByVal Client As String, ByVal PolicyLibraryId As Int64, ByVal CurrentPolicyId As Int64, ByVal RevisedPolicy As HRPolicy, ByRef outRevisedPolicyId As Int64, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Return SendAPIQuery(Of Int64)(RequestType.POST, AuditDescription, Client, "HRPolicies", outRevisedPolicyId, New Query("Policies", True, "Create", GetJSONDiff(Of HRPolicy)(New HRPolicy, RevisedPolicy), "LibraryId", PolicyLibraryId, "RevisionOf", CurrentPolicyId), outError)
    End Function

    ''' <summary>
    ''' The bytes are uploaded against the library id as POLICY_LIBRARY, and whatever the upload
    ''' writes into Response is sent as UploadId on the create request. If the upload fails, no
    ''' create request is sent.
    ''' </summary>
    Public Function HR_CreatePolicy(ByVal AuditDescription As String, ByVal Client As String, ByVal PolicyLibraryId As Int64, ByVal NewPolicy As HRPolicy, ByVal PDFBytes() As Byte, ByRef outPolicyId As Int64, ByRef Callback As Progress, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim Response As String = ""
        If HR_BeginUploadFile_Internal(AuditDescription, Client, HRDocumentType_Internal.POLICY_LIBRARY, PolicyLibraryId, "content", Nothing, PDFBytes, Callback, Response, outError) = False Then Return False

        Return SendAPIQuery(Of Int64)(RequestType.POST, AuditDescription, Client, "HRPolicies", outPolicyId, New Query("Policies", True, "Create", GetJSONDiff(Of HRPolicy)(New HRPolicy, NewPolicy), "UploadId", Response), outError)
    End Function
    ''' <summary>
    ''' Same upload-then-create order as the PDF overload of HR_CreatePolicy, with RevisionOf added
    ''' so the new policy is filed as a revision of CurrentPolicyId.
    ''' </summary>
    Public Function HR_CreatePolicyRevision(ByVal AuditDescription As String, ByVal Client As String, ByVal PolicyLibraryId As Int64, ByVal CurrentPolicyId As Int64, ByVal RevisedPolicy As HRPolicy, ByVal PDFBytes() As Byte, ByRef outRevisedPolicyId As Int64, ByRef Callback As Progress, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim Response As String = ""
        If HR_BeginUploadFile_Internal(AuditDescription, Client, HRDocumentType_Internal.POLICY_LIBRARY, PolicyLibraryId, "content", Nothing, PDFBytes, Callback, Response, outError) = False Then Return False

        Return SendAPIQuery(Of Int64)(RequestType.POST, AuditDescription, Client, "HRPolicies", outRevisedPolicyId, New Query("Policies", True, "Create", GetJSONDiff(Of HRPolicy)(New HRPolicy, RevisedPolicy), "UploadId", Response, "RevisionOf", CurrentPolicyId), outError)
    End Function
    Public Function HR_DeletePolicy(ByVal AuditDescription As String, ByVal Client As String, ByVal PolicyId As Int64, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' The request carries the body {"Deleted":true}, and the policy id is added as a separate
        ' ID parameter.
        Dim q As New Query("DeletePolicy", "{""Deleted"":true}")
        q.Parameters.Add(New QueryParameter("ID", PolicyId))
        Return SendAPIQuery(Of String)(RequestType.DELETE, AuditDescription, Client, "HRPolicies", "", q, outError)
    End Function

    Public Function HR_GetPoliciesSent(ByVal Client As String, ByRef outPoliciesSent As HRPolicySentList, ByRef outError As String) As Boolean
        ' A Query with no arguments asks for the whole sent-policy list for the client.
        Return SendAPIQuery(Of HRPolicySentList)(RequestType.GET, "", Client, "HRPolicies", outPoliciesSent, New Query, outError)
    End Function
    Public Function HR_GetPolicySent(ByVal Client As String, ByVal PolicySentId As Int64, ByRef outPolicySent As HRPolicySent, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of HRPolicySent)(RequestType.GET, "", Client, "HRPolicies", outPolicySent, New Query("Id", PolicySentId), outError)
    End Function

    ''' <summary>
    ''' Staff overload: asks for sent status filtered by ForStaffId, optionally only unfinalised
    ''' entries, and returns a flat list.
    ''' </summary>
    Public Function HR_GetSentPolicyStatus(ByVal Client As String, ByVal StaffId As Int64, ByVal UnfinalisedOnly As Boolean, ByRef outPolicyStatus As List(Of HRPolicySentStatus), ByRef outError As String) As Boolean
        Dim q As New Query("Sent", "", "ForStaffId", StaffId)
        If UnfinalisedOnly Then q.Parameters.Add(New QueryParameter("Unfinalised", True))

        Dim InResults As HRPolicyStatusList = Nothing
        If SendAPIQuery(Of HRPolicyStatusList)(RequestType.GET, "", Client, "HRPolicies", InResults, q, outError) = False Then Return False

        ' Only the first item's Sent list is used. An empty reply yields an empty list rather than
        ' Nothing.
        If InResults.Items.Count = 0 Then outPolicyStatus = New List(Of HRPolicySentStatus) Else outPolicyStatus = InResults.Items(0).Sent
        Return True
    End Function

    ''' <summary>
    ''' Policy overload: returns the whole status list for a policy id, optionally across all
    ''' revisions or only unfinalised entries.
    ''' </summary>
    Public Function HR_GetSentPolicyStatus(ByVal Client As String, ByVal PolicyId As Int64, ByVal IncludeAllRevisions As Boolean, ByVal UnfinalisedOnly As Boolean, ByRef outPolicyStatusList As HRPolicyStatusList, ByRef outError As String) As Boolean
        Dim q As New Query("Sent", PolicyId.ToString)
        If IncludeAllRevisions Then q.Parameters.Add(New QueryParameter("IncludeAllRevisions", True))
        If UnfinalisedOnly Then q.Parameters.Add(New QueryParameter("Unfinalised", True))
        Return SendAPIQuery(Of HRPolicyStatusList)(RequestType.GET, "", Client, "HRPolicies", outPolicyStatusList, q, outError)
    End Function

#End Region 'DOCUMENT MANAGEMENT

#End Region 'WRITE

End Class
