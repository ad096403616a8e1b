' Wraps the HR web API for sent policies, site groups, staff documents and task libraries in
' Boolean-returning methods, each reporting failure through outError. Data comes back through
' ByRef parameters filled by SendAPIQuery or by the internal upload, download and delete helpers.
' Every method that changes server data first checks the shared mbDoNotChangeDataOnServer flag
' and, when it is set, returns True without sending anything, so its out parameters keep whatever
' the caller passed in. The Get methods for site groups and task libraries return two copies of an
' item: an untouched baseline and an editable copy. HR_UpdateSiteGroup later diffs those two
' copies, so callers must fetch, edit only the second copy, then update. The webserver-only
' signing methods always act as the fixed client "webserver" with an empty audit description.
Option Explicit On
Option Strict On

Imports System.IO.Compression
Imports Newtonsoft.Json
Imports System.Net

Partial Public Class Core

    '
    ' Sent Policies - normally these are accessed directly from documents produced in the desktop application, since sent
    '                 policy creation is tied to the workflow set up there.
    '   However, as of 11.5.0, it's possible to create "simple" policies in the web portal.
    '   Hence the API supports a much simpler system of creating sent policies directly. The caller can send
    ' placeholder values along with the policy id, and optionally override the signatures/counter-signatures.
    '   That's as opposed to the sent policy system used by the client, which involves sending a document
    ' "stamped" with relevant placeholders belonging to a specific staff member, and then accompanied
    ' by the associated workflow.
    '   The wlServer code will then handle creating a sent-policy object using all the placeholdesr and
    ' workflows, and then create a document component, and create the PDF outputs to be downloaded
    ' into these workflows.
    '
    ' In the HR workflows, there can be multiple sent-policy containers built for a single policy/staff combination,
    ' owing to deferred counter-signatory workflows.
    '


    '========================================================================================================================================
    '
    '
    ' GETTERS, RECALL, CHECKING
    '
    '
    '========================================================================================================================================

    Public Function HR_GetSentPolicyStatus(ByVal Client As String, ByVal PolicyId As Long, ByVal StaffId As Long, ByVal IncludeAllRevisions As Boolean, ByVal UnfinalisedOnly As Boolean, ByRef outPolicyStatus As List(Of HRPolicySentStatus), ByRef outError As String) As Boolean

        ' Asks the HRPolicies endpoint for send records of one policy for one staff member. The
        ' optional flags below are only added when True, so a False value and an absent parameter
        ' look the same to the server.
        Dim aQuery As New Query("Sent", PolicyId.ToString(), "ForStaffId", StaffId.ToString())
        If IncludeAllRevisions Then aQuery.Parameters.Add(New QueryParameter("IncludeAllRevisions", True.ToString()))
        If UnfinalisedOnly Then aQuery.Parameters.Add(New QueryParameter("Unfinalised", True.ToString()))

        Dim aList As HRPolicyStatusList = Nothing

        ' SendAPIQuery fills aList. On failure outError is already set, and outPolicyStatus is
        ' left as the caller passed it.
        If (Not SendAPIQuery(Of HRPolicyStatusList)(RequestType.GET, "", Client, "HRPolicies", aList, aQuery, outError)) Then

            Return False

        End If

        ' Only the first list item is read. An empty result still gives the caller an empty,
        ' non-Nothing list, so the caller can loop over it without a null check.
        If (aList.Items.Count = 0) Then

            outPolicyStatus = New List(Of HRPolicySentStatus)

        Else

            ' Hands back the item's own Sent list rather than a copy, so changes the caller makes
            ' to it also change aList.Items(0).
            outPolicyStatus = aList.Items(0).Sent

        End If

        Return True

    End Function

    Public Function HR_DownloadSentPolicy(ByVal Client As String, ByVal SentPolicyId As Long, ByVal FinalisedVersion As Boolean, ByRef outBytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean

        ' Zero and negative ids are rejected locally before any request is made. For example, -3
        ' gives "Invalid Sent Policy Id #-3".
        If (SentPolicyId <= 0) Then

            outError = "Invalid Sent Policy Id #" + SentPolicyId.ToString()
            Return False

        End If

        ' The Boolean picks which stored file of the in-flight policy is fetched: "finalised" for
        ' the signed output and "content" for the document as sent. Both the bytes and the
        ' progress reporting are handled by HR_DownloadFile_Internal.
        Return HR_DownloadFile_Internal(Client, HRDocumentType_Internal.IN_FLIGHT_POLICY, SentPolicyId, If(FinalisedVersion, "finalised", "content"), outBytes, Callback, outError)

    End Function

    Public Function HR_GetUnfinalisedSentPolicies(ByVal Client As String, ByRef outPolicyStatusList As HRPolicyStatusList, ByRef outError As String) As Boolean

        ' Unlike HR_GetSentPolicyStatus, this query names no policy or staff member. The whole
        ' HRPolicyStatusList is passed to the caller instead of only the first item's Sent list.
        Dim aQuery As New Query("Unfinalised", True.ToString())

        Return SendAPIQuery(Of HRPolicyStatusList)(RequestType.GET, "", Client, "HRPolicies", outPolicyStatusList, aQuery, outError)

    End Function


    '========================================================================================================================================
    '
    '
    ' SENDING
    '
    '
    '========================================================================================================================================

    Public Function HR_CreatePolicyToSend(ByVal AuditDescription As String, ByVal Client As String, ByVal ForStaffId As Long, ByVal PolicyId As Long, ByVal OverrideSignatures As HRSignatures, ByVal Placeholders As List(Of Placeholder), ByRef outPolicySentId As Long, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' If a counter-signature is specified, but the workflow identifier doesn't specify one of the exactly three options for it,
        ' throw up an error here - don't let the function silently fall back to a potential default, it might be unsafe/unwanted.
        If (OverrideSignatures IsNot Nothing) Then

            ' The employee signature needs no workflow check; only a required counter-signature
            ' must name who counter-signs.
            If (OverrideSignatures.CounterRequired) Then

                ' All three identifiers must be missing before this fails, because And joins them.
                ' StaffId 0, OrgChartEntryId 0 and an Email of "" is rejected. StaffId 0,
                ' OrgChartEntryId 12 and no email passes.
                If (OverrideSignatures.CounterWorkflow.StaffId < 1 And OverrideSignatures.CounterWorkflow.OrgChartEntryId < 1 And OverrideSignatures.CounterWorkflow.Email = "") Then

                    outError = "Counter-signature requires a valid workflow"
                    Return False

                End If

            End If

        End If

        ' Receives the new sent-policy id as a string. It is converted to a Long only after the
        ' request succeeds.
        Dim PolicySentID As String = ""

        ' Names the policy to send and the staff member it is built for. The signature and
        ' placeholder parameters are appended to this same query.
        Dim aQuery As New Query("Create", PolicyId.ToString(), "StaffId", ForStaffId.ToString())

        If (OverrideSignatures IsNot Nothing) Then

            ' OverrideSig is sent whenever an override object is supplied. That tells the server
            ' to use the flags that follow rather than the policy's own signature settings.
            aQuery.Parameters.Add(New QueryParameter("OverrideSig", True.ToString()))
            ' EmpSigRequired is only added when True, so its value is always "True". Leaving it
            ' out is how "not required" is expressed.
            If (OverrideSignatures.EmployeeRequired) Then aQuery.Parameters.Add(New QueryParameter("EmpSigRequired", OverrideSignatures.EmployeeRequired.ToString()))
            ' The counter-signature workflow is diffed against a freshly built
            ' HRWorkflowIdentifier. The parameter therefore carries the workflow fields set away
            ' from a new instance's values, as JSON.
            If (OverrideSignatures.CounterRequired) Then aQuery.Parameters.Add(New QueryParameter("CounterSig", GetJSONDiff(Of HRWorkflowIdentifier)(New HRWorkflowIdentifier, OverrideSignatures.CounterWorkflow)))

        End If

        ' If there are no placeholder entries, send an empty JSON array - that will force the server to do nothing wrt to sending any placeholders.
        Dim sJSON As String = "["
        ' Builds a JSON array by hand from each serialised placeholder, comma-separated. Two
        ' placeholders give "[{...},{...}]", and an empty list gives "[]".
        For i = 0 To Placeholders.Count - 1

            If (i > 0) Then sJSON += ","
            sJSON += JSONSerialise(Placeholders(i))

        Next
        sJSON += "]"

        ' The Placeholders parameter is always sent, even when it holds only the empty array.
        aQuery.Parameters.Add(New QueryParameter("Placeholders", sJSON))

        ' On failure the method returns before outPolicySentId is touched, so the caller's value
        ' survives.
        If (Not SendAPIQuery(Of String)(RequestType.POST, AuditDescription, Client, "HRPolicies", PolicySentID, aQuery, outError)) Then Return False

        ' The id returned as a string is converted with CLng; for example "4521" becomes 4521.
        outPolicySentId = CLng(PolicySentID)

        Return True

    End Function

    Public Function HR_UpdateSentPolicyCounterSignDetails(ByVal AuditDescription As String, ByVal Client As String, ByVal SentPolicyId As Long, ByVal Name As String, ByVal Email As String, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' Sets the counter-signer of an existing sent policy by name and email. The orgchart
        ' variant below sets it by orgchart id instead.
        Return SendAPIQuery(Of String)(RequestType.POST, AuditDescription, Client, "HRPolicies", "", New Query("PolicySent", SentPolicyId.ToString(), "Countersig", Name, "Email", Email), outError)

    End Function

    Public Function HR_UpdateSentPolicyCounterSignOrgChartID(ByVal AuditDescription As String, ByVal Client As String, ByVal SentPolicyId As Long, ByVal OrgChartID As String, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' Sends the orgchart id as the string the caller supplied; no format check is made here.
        Return SendAPIQuery(Of String)(RequestType.POST, AuditDescription, Client, "HRPolicies", "", New Query("PolicySent", SentPolicyId.ToString(), "OrgChartID", OrgChartID), outError)

    End Function

    Public Function HR_RecallSentPolicy(ByVal AuditDescription As String, ByVal Client As String, ByVal SentPolicyId As Long, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' Recall is a POST carrying only the sent-policy id. Nothing is returned apart from
        ' success and outError.
        Return SendAPIQuery(Of String)(RequestType.POST, AuditDescription, Client, "HRPolicies", "", New Query("Recall", SentPolicyId.ToString()), outError)

    End Function

    '========================================================================================================================================
    '
    '
    ' SIGNING ETC
    '
    '
    '========================================================================================================================================

    Public Function HR_WebServer_Only_MarkSentPolicySignedByEmployee(ByVal SentPolicyId As Long, ByVal Name As String, ByVal Email As String, ByVal IPAddress As String, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' Records the employee's signature with the signer's name, email and IP address, acting as
        ' the "webserver" client rather than a named client.
        Return SendAPIQuery(Of String)(RequestType.POST, "", "webserver", "HRPolicies", "", New Query("Sign", SentPolicyId.ToString(), "Name", Name, "Email", Email, "IPAddress", IPAddress), outError)

    End Function


    '20.5.21
    Public Function HR_WebServer_Only_MarkSentPolicyCounterSigned(ByVal SentPolicyId As Long, ByVal Name As String, ByVal Email As String, ByVal IPAddress As String, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' Same shape as the employee signing call, but sends "Countersign" so the server records
        ' the second signature instead.
        Return SendAPIQuery(Of String)(RequestType.POST, "", "webserver", "HRPolicies", "", New Query("Countersign", SentPolicyId.ToString(), "Name", Name, "Email", Email, "IPAddress", IPAddress), outError)

    End Function

    Public Function HR_WebServer_Only_DownloadSentPolicyContentForSigning(ByVal Client As String, ByVal SentPolicyId As Long, ByVal FinalisedVersion As Boolean, ByRef outBytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean

        ' Applies the same id check and file choice as HR_DownloadSentPolicy, for use by the
        ' signing web pages.
        If (SentPolicyId <= 0) Then

            outError = "Invalid Sent Policy Id #" + SentPolicyId.ToString()
            Return False

        End If

        Return HR_DownloadFile_Internal(Client, HRDocumentType_Internal.IN_FLIGHT_POLICY, SentPolicyId, If(FinalisedVersion, "finalised", "content"), outBytes, Callback, outError)

    End Function


    Public Function HR_WebServer_Only_StoreSignedPolicyForCounterSignature(ByVal UserType As UserType, ByVal SentPolicyId As Long, ByVal SignedPDFBytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' The id is checked only after the no-change flag, so a bad id still returns True while
        ' that flag is set.
        If (SentPolicyId <= 0) Then

            outError = "Invalid Sent Policy Id #" + SentPolicyId.ToString()
            Return False

        End If

        ' Filled by the upload helper with the id the server assigned to the uploaded bytes.
        Dim sActualUploadId As String = ""
        ' The PDF is uploaded before the Store request because that request refers to the upload
        ' by sActualUploadId. If the upload fails, no Store request is sent.
        If (Not HR_BeginUploadFile_Internal("store signed document", "webserver", HRDocumentType_Internal.IN_FLIGHT_POLICY, SentPolicyId, "finalised", Nothing, SignedPDFBytes, Callback, sActualUploadId, outError)) Then Return False

        ' UserType is sent by name through ToString. The server also gets the upload id so it can
        ' attach the stored PDF to this sent policy.
        Return SendAPIQuery(Of String)(RequestType.POST, "", "webserver", "HRPolicies", "", New Query("Store", SentPolicyId.ToString(), "UserType", UserType.ToString(), "UploadId", sActualUploadId), outError)

    End Function


    Public Function HR_WebServer_Only_TransferSignedPolicyToEmployeeStorage(ByVal UserType As UserType, ByVal SentPolicyId As Long, ByVal SignedPDFBytes() As Byte, ByVal DocName As String, ByVal DocCategory As String, ByRef Callback As Progress, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        Dim sActualUploadId As String = ""
        ' Uploads the signed PDF into the policy's "finalised" slot, as the store method does.
        ' This method has no local id check, so a non-positive id reaches the upload helper.
        If (Not HR_BeginUploadFile_Internal("transfer signed document", "webserver", HRDocumentType_Internal.IN_FLIGHT_POLICY, SentPolicyId, "finalised", Nothing, SignedPDFBytes, Callback, sActualUploadId, outError)) Then Return False

        ' The Finalise request adds the document name and category, so the server can file the
        ' signed copy among the employee's documents.
        Return SendAPIQuery(Of String)(RequestType.POST, "", "webserver", "HRPolicies", "", New Query("Finalise", SentPolicyId.ToString(), "UserType", UserType.ToString(), "UploadId", sActualUploadId, "DocName", DocName, "DocCat", DocCategory), outError)


    End Function


    '========================================================================================================================================
    '
    '
    ' SITE GROUPS
    '
    ' NB Site Groups work in parallel with Task Library, Checklists, Reviews etc. 
    '
    '========================================================================================================================================

    Public Function HR_GetDefaultSiteGroup(ByVal Client As String, ByRef outAlreadyUsingSiteGroups As Boolean, ByRef outSiteGroupId As Long, ByRef outError As String) As Boolean

        ' Asks HRSiteGroups for its default entry; the returned Long is written straight into
        ' outSiteGroupId.
        If (Not SendAPIQuery(Of Long)(RequestType.GET, "", Client, "HRSiteGroups", outSiteGroupId, New Query("Default", True.ToString()), outError)) Then Return False

        ' The flag is derived only from the returned id. An id of 0 sets it to True, and an id of
        ' 7 sets it to False.
        outAlreadyUsingSiteGroups = (outSiteGroupId < 1)

        Return True

    End Function


    Public Function HR_GetSiteGroups(ByVal Client As String, ByRef outSiteGroups As HRSiteGroupList, ByRef outError As String) As Boolean

        ' An empty Query lists all site groups for the client.
        Return SendAPIQuery(Of HRSiteGroupList)(RequestType.GET, "", Client, "HRSiteGroups", outSiteGroups, New Query(), outError)

    End Function


    Public Function HR_CreateSiteGroup(ByVal AuditDescription As String, ByVal Client As String, ByVal NewSiteGroup As HRSiteGroup, ByRef outSiteGroupId As Long, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' Only the name is validated locally; every other field is left for the server to judge.
        If (NewSiteGroup.Name = "") Then

            outError = "Name required for new Site Group"
            Return False

        End If

        ' Diffing against a new HRSiteGroup puts only the fields set away from a fresh instance
        ' into the create JSON.
        Dim sJSON As String = GetJSONDiff(Of HRSiteGroup)(New HRSiteGroup, NewSiteGroup)

        Dim aQuery As New Query("Create", sJSON)

        ' The server's new site group id comes back as a Long in outSiteGroupId.
        Return SendAPIQuery(Of Long)(RequestType.POST, AuditDescription, Client, "HRSiteGroups", outSiteGroupId, aQuery, outError)

    End Function


    Public Function HR_GetSiteGroup(ByVal Client As String, ByVal SiteGroupId As Long, ByRef outOrigSiteGroup As HRSiteGroup, ByRef outSiteGroupToChange As HRSiteGroup, ByRef outError As String) As Boolean

        Dim aQuery As New Query("Id", SiteGroupId.ToString())

        ' With FASTER set, one SendAPIQuery overload fills both the baseline and the editable
        ' copy.
        If (FASTER) Then

            Return SendAPIQuery(Of HRSiteGroup)(RequestType.GET, "", Client, "HRSiteGroups", outOrigSiteGroup, outSiteGroupToChange, aQuery, outError)

        Else

            ' Without FASTER, the baseline is fetched and then round-tripped through JSON to make
            ' an independent copy. Edits to outSiteGroupToChange then leave the baseline that
            ' HR_UpdateSiteGroup diffs against unchanged.
            If (SendAPIQuery(Of HRSiteGroup)(RequestType.GET, "", Client, "HRSiteGroups", outOrigSiteGroup, aQuery, outError)) Then

                outSiteGroupToChange = JSONDeserialise(Of HRSiteGroup)(JSONSerialise(outOrigSiteGroup))

                Return True

            End If

            Return False

        End If

    End Function


    Function HR_UpdateSiteGroup(ByVal AuditDescription As String, ByVal Client As String, ByRef OrigSiteGroup As HRSiteGroup, ByRef UpdatedSiteGroup As HRSiteGroup, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' 19.4.19
        Dim aResult As New Result(Of HRSiteGroup)

        ' Only the differences between the baseline and the edited copy are sent, so fields the
        ' caller did not touch are not written back.
        Dim sJSON As String = GetJSONDiff(Of HRSiteGroup)(OrigSiteGroup, UpdatedSiteGroup)

        ' Spaces are removed before comparing, so "{ }" also counts as no change. In that case no
        ' update is sent.
        If (sJSON.Replace(" ", "") = "{}") Then

            If (RefreshLocalCopies.DoRefresh) Then

                ' With nothing to send but a refresh requested, both local copies are simply
                ' re-read from the server by the edited copy's Mongo_Id.
                Return HR_GetSiteGroup(Client, UpdatedSiteGroup.Mongo_Id, OrigSiteGroup, UpdatedSiteGroup, outError)

            Else

                Return True

            End If

        End If

        ' The id comes from the baseline; a Nothing baseline sends Id "0". When Refresh is added,
        ' the server is asked to return the stored item so the local copies can be rebuilt.
        Dim aQuery As New Query("Update", sJSON, "Id", If(OrigSiteGroup Is Nothing, 0, OrigSiteGroup.Mongo_Id).ToString())
        If (RefreshLocalCopies.DoRefresh) Then aQuery.Parameters.Add(New QueryParameter("Refresh", True.ToString()))

        ' The send result is kept rather than returned at once, so that warnings and refresh data
        ' can still be handled below.
        Dim bSent As Boolean = SendAPIQuery(Of Result(Of HRSiteGroup))(RequestType.POST, AuditDescription, Client, "HRSiteGroups", aResult, aQuery, outError)

        ' 19.4.19 Added warning returns
        outWarnings = New List(Of String)
        ' Warnings are copied into a new list whether or not the send succeeded, so outWarnings is
        ' always replaced.
        For i = 0 To aResult.Warnings.Count - 1
            outWarnings.Add(aResult.Warnings(i))
        Next

        ' 6.4.20 Added readitem ret
        If (bSent AndAlso RefreshLocalCopies.DoRefresh) Then

            ' The local copies are overwritten only when the server's read-back succeeded.
            ' Otherwise the caller keeps its own edited pair.
            If (Not aResult.ReadItemFailed) Then

                If (FASTER) Then

                    OrigSiteGroup = APIClone(Of HRSiteGroup)(aResult.ReadItem, UpdatedSiteGroup)

                Else

                    ' Two separate JSON round trips give the baseline and the editable copy
                    ' distinct objects, matching what HR_GetSiteGroup produces.
                    OrigSiteGroup = JSONDeserialise(Of HRSiteGroup)(JSONSerialise(aResult.ReadItem))
                    UpdatedSiteGroup = JSONDeserialise(Of HRSiteGroup)(JSONSerialise(aResult.ReadItem))

                End If

            End If

            ' Both refresh fields are written whenever a refresh was requested and the send
            ' succeeded. That tells the caller whether the copies are fresh even though the method
            ' returns True.
            RefreshLocalCopies.RefreshFailed = aResult.ReadItemFailed
            RefreshLocalCopies.FailReason = aResult.ReadItemFailReason

        End If

        ' The return value reflects only the update request; a failed refresh is reported through
        ' RefreshLocalCopies, not here.
        Return bSent

    End Function

    ' 7.2.20
    Public Function HR_DeleteSiteGroup(ByVal AuditDescription As String, ByVal Client As String, ByVal SiteGroupId As Long, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' Deletion is a DELETE request keyed only by site group id.
        Return SendAPIQuery(Of String)(RequestType.DELETE, AuditDescription, Client, "HRSiteGroups", "", New Query("Id", SiteGroupId.ToString()), outError)

    End Function


    '========================================================================================================================================
    '
    '
    ' FTP-LIKE DOCUMENT HANDLING - STAFF
    '
    '
    '========================================================================================================================================

    Public Function HR_UploadStaffDoc(ByVal AuditDescription As String, ByVal Client As String, ByVal StaffId As Long, ByVal Name As String, ByVal Category As String, ByVal Comment As String, ByVal OnboardingWFDetails As String, ByVal Bytes() As Byte, ByRef Callback As Progress, ByRef outS3GUID As String, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' Each staff document method below rejects non-positive staff ids locally before calling
        ' its internal helper.
        If (StaffId <= 0) Then

            outError = "Invalid Staff Id #" + StaffId.ToString()
            Return False

        End If

        ' Name, category, comment and onboarding details are passed through unchanged. The helper
        ' returns the stored file's GUID in outS3GUID.
        Return HR_UploadStaffDoc_Internal(AuditDescription, Client, StaffId, Name, Category, Comment, OnboardingWFDetails, Bytes, Callback, outS3GUID, outError)

    End Function


    Public Function HR_ReplaceStaffDocContent(ByVal AuditDescription As String, ByVal Client As String, ByVal StaffId As Long, ByVal S3GUIDToReplace As String, ByVal Bytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        If (StaffId <= 0) Then

            outError = "Invalid Staff Id #" + StaffId.ToString()
            Return False

        End If

        ' Replaces the content stored under an existing GUID, so the document keeps its identity
        ' and only the bytes change.
        Return HR_ReplaceStaffDocContent_Internal(AuditDescription, Client, StaffId, S3GUIDToReplace, Bytes, Callback, outError)

    End Function


    Public Function HR_DeleteStaffDoc(ByVal AuditDescription As String, ByVal Client As String, ByVal StaffId As Long, ByVal S3GUID As String, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        If (StaffId <= 0) Then

            outError = "Invalid Staff Id #" + StaffId.ToString()
            Return False

        End If

        ' Deletes by staff id and GUID under the employee-document type, sharing the generic
        ' delete helper with other HR document types.
        Return HR_DeleteFile_Internal(AuditDescription, Client, HRDocumentType_Internal.EMPLOYEE_DOCUMENT, StaffId, S3GUID, outError)

    End Function


    Public Function HR_DownloadStaffDoc(ByVal Client As String, ByVal StaffId As Long, ByVal S3GUID As String, ByRef outBytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean

        If (StaffId <= 0) Then

            outError = "Invalid Staff Id #" + StaffId.ToString()
            Return False

        End If

        ' The GUID names the stored file directly; there is no finalised/content choice as there
        ' is for sent policies.
        Return HR_DownloadFile_Internal(Client, HRDocumentType_Internal.EMPLOYEE_DOCUMENT, StaffId, S3GUID, outBytes, Callback, outError)

    End Function


    Public Function HR_ListStaffDocs(ByVal Client As String, ByVal StaffId As Long, ByRef outFiles As FileList, ByRef outError As String) As Boolean

        ' Listing does not check the staff id locally. HRDocumentVersion.HEAD is converted with
        ' CStr and sent as the Type parameter.
        Return SendAPIQuery(Of FileList)(RequestType.GET, "", Client, "HRStorageServer", outFiles, New Query("Type", CStr(HRDocumentVersion.HEAD), "Id", StaffId.ToString()), outError)

    End Function


    '========================================================================================================================================
    '
    '
    ' TASK LIBRARIES, TEMPLATES ETC.
    '
    '
    ' Note the change to versioning system in 15.11.18: now, any number of task libraries can be created, assigned to site groups,
    ' and templates in those libraries can be assigned to payroll types and task librries. They are no longer strictly based
    ' upon versions, but reflect separate task libraries with different intended purposes (though this is chosen by the admin party).
    '
    ' Note that as before, only those library members / template assignments that have a "virs" value >= the globally-assigned
    ' HR task library version will be visible in the client.
    '
    ' Note that the client does not see the concept of multiple libraries.
    '
    '========================================================================================================================================

    Public Function HR_GetDefaultTaskLibrary(ByVal Client As String, ByVal SiteGroupId As Long, ByRef outAlreadyUsingTaskTemplateLibraries As Boolean, ByRef outTaskTemplateLibraryId As Long, ByRef outError As String) As Boolean

        ' The site group id is sent as the value of "Default", so the default library is resolved
        ' for that group. "Libraries" marks the HRTasks query as one about libraries rather than
        ' tasks.
        If (Not SendAPIQuery(Of Long)(RequestType.GET, "", Client, "HRTasks", outTaskTemplateLibraryId, New Query("Libraries", True.ToString(), "Default", SiteGroupId.ToString()), outError)) Then Return False

        ' Derived the same way as the site group flag: a returned id of 0 sets True, and 3 sets
        ' False.
        outAlreadyUsingTaskTemplateLibraries = (outTaskTemplateLibraryId < 1)

        Return True

    End Function


    Public Function HR_GetTaskLibraries(ByVal Client As String, ByRef outTaskLibs As HRTaskLibraryList, ByRef outError As String) As Boolean

        ' Lists all task libraries for the client; only the Libraries marker is sent.
        Return SendAPIQuery(Of HRTaskLibraryList)(RequestType.GET, "", Client, "HRTasks", outTaskLibs, New Query("Libraries", True.ToString()), outError)

    End Function


    Public Function HR_GetTaskLibrary(ByVal Client As String, ByVal TaskLibId As Long, ByRef outOrigTaskLib As HRTaskLibrary, ByRef outTaskLibToChange As HRTaskLibrary, ByRef outError As String) As Boolean

        ' Follows the same two-copy pattern as HR_GetSiteGroup, so the caller gets a baseline and
        ' an independent editable library.
        If (FASTER) Then

            Return SendAPIQuery(Of HRTaskLibrary)(RequestType.GET, "", Client, "HRTasks", outOrigTaskLib, outTaskLibToChange, New Query("Libraries", True.ToString(), "Id", TaskLibId.ToString()), outError)

        Else

            If (SendAPIQuery(Of HRTaskLibrary)(RequestType.GET, "", Client, "HRTasks", outOrigTaskLib, New Query("Libraries", True.ToString(), "Id", TaskLibId.ToString()), outError)) Then

                ' The JSON round trip keeps the editable copy from sharing objects with the
                ' baseline.
                outTaskLibToChange = JSONDeserialise(Of HRTaskLibrary)(JSONSerialise(outOrigTaskLib))

                Return True

            End If

            Return False

        End If

    End Function


    Public Function HR_CreateTaskLibrary(ByVal AuditDescription As String, ByVal Client As String, ByVal NewLib As HRTaskLibrary, ByRef outTaskLibraryId As Long, ByRef outError As String) As Boolean

        ' 30.10.2023
        If (mbDoNotChangeDataOnServer) Then Return True

        ' As with site groups, only a missing name is rejected locally.
        If (NewLib.Name = "") Then

            outError = "Name required for new Task Library"
            Return False

        End If

        ' The library fields are diffed against a new HRTaskLibrary and sent as the Create value,
        ' alongside the Libraries marker.
        Dim aQuery As New Query("Libraries", True.ToString(), "Create", GetJSONDiff(Of HRTaskLibrary)(New HRTaskLibrary, NewLib))

        ' The new library's id is returned through outTaskLibraryId when the POST succeeds.
        Return SendAPIQuery(Of Long)(RequestType.POST, AuditDescription, Client, "HRTasks", outTaskLibraryId, aQuery, outError)

    End Function


End Class
