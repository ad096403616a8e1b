' Client-side wrappers for the HR contract and custom-field parts of a server API. They cover
' contract templates (create, update, delete, PDF content), contracts sent to staff (creation,
' status, download, signing, storage, recall) and custom field libraries. Each method builds a
' Query, passes it through SendAPIQuery to the "HRContracts" or "HRCustomFields" resource, returns
' a Boolean and puts any error text in outError. File content goes up in two steps:
' HR_BeginUploadFile_Internal yields a session id, which is then either closed by
' HR_EndUploadFile_Internal or named in a later query as UploadId or PDF. Every method that issues
' a POST or DELETE first checks mbDoNotChangeDataOnServer. The FASTER flag chooses how an
' untouched original and an editable copy are produced.
Imports System.Collections.Generic
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Math
Imports System.Runtime.InteropServices

Partial Public Class Core

    ''' <summary>
    ''' Sends only the fields that differ between the two copies. When RefreshLocalCopies.DoRefresh
    ''' is set, both ByRef copies are replaced by what the server holds afterwards. The return value
    ''' covers the save alone; a failed refresh is reported through RefreshLocalCopies.RefreshFailed
    ''' and FailReason.
    ''' </summary>
    Public Function HR_UpdateContractTemplate(AuditDescription As String, Client As String, ByRef OrigContractTemplate As HRContractTemplate, ByRef UpdatedContractTemplate As HRContractTemplate, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        ' With mbDoNotChangeDataOnServer set, this reports success without contacting the server
        ' and leaves every ByRef argument as it came in. The other writing methods below use the
        ' same guard.
        If mbDoNotChangeDataOnServer Then Return True
        Dim result As New Result(Of HRContractTemplate)
        Dim JSONDiff As String = GetJSONDiff(Of HRContractTemplate)(OrigContractTemplate, UpdatedContractTemplate)
        ' Spaces are removed first so that an empty diff written as "{ }" is also treated as no
        ' change.
        If JSONDiff.Replace(" ", "") = "{}" Then
            ' No differences, nothing to save
            If RefreshLocalCopies.DoRefresh Then
                ' Nothing is saved, but a requested refresh still reloads both copies from the
                ' server by passing the same references to HR_GetContractTemplate. The result of
                ' that fetch becomes the result of this call.
                Return HR_GetContractTemplate(Client, UpdatedContractTemplate.Mongo_Id, OrigContractTemplate, UpdatedContractTemplate, outError)
            End If
            Return True
        Else
            ' A Nothing original sends id 0. GetJSONDiff has already received that Nothing
            ' original above.
            Dim Q As New Query("Templates", True, "Update", JSONDiff, "Id", (If(OrigContractTemplate Is Nothing, 0, OrigContractTemplate.Mongo_Id)).ToString)
            ' The Refresh parameter asks the server to read the item back after updating it. That
            ' read-back is what result.ReadItem and ReadItemFailed hold below.
            If RefreshLocalCopies.DoRefresh Then Q.Parameters.Add(New QueryParameter("Refresh", True))
            Dim Success As Boolean = SendAPIQuery(RequestType.POST, AuditDescription, Client, "HRContracts", result, Q, outError)
            ' outWarnings is replaced with a new list on this path, so warnings from an earlier
            ' call never carry over. On the no-change path it is left untouched.
            outWarnings = New List(Of String)
            For N As Integer = 0 To result.Warnings.Count - 1
                outWarnings.Add(result.Warnings(N))
            Next
            ' Local copies change only when the save succeeded and a refresh was asked for. A
            ' failed save leaves RefreshFailed and FailReason as they were.
            If Success AndAlso RefreshLocalCopies.DoRefresh Then
                If Not result.ReadItemFailed Then
                    If FASTER Then
                        ' APIClone builds the original from the server item and passes
                        ' UpdatedContractTemplate as its second argument.
                        OrigContractTemplate = APIClone(Of HRContractTemplate)(result.ReadItem, UpdatedContractTemplate)
                    Else
                        ' Serialising and deserialising twice produces two separate objects, so
                        ' later edits to the updated copy do not alter the original. The next diff
                        ' relies on that.
                        OrigContractTemplate = JSONDeserialise(Of HRContractTemplate)(JSONSerialise(result.ReadItem))
                        UpdatedContractTemplate = JSONDeserialise(Of HRContractTemplate)(JSONSerialise(result.ReadItem))
                    End If
                End If
                ' Set even when ReadItemFailed is True. In that case both local copies keep their
                ' pre-save contents, and the caller learns why from FailReason.
                RefreshLocalCopies.RefreshFailed = result.ReadItemFailed
                RefreshLocalCopies.FailReason = result.ReadItemFailReason
            End If
            Return Success
        End If
    End Function

    ''' <summary>
    ''' Replaces the "content" slot of an existing template. The session id from the begin step is
    ''' what the end step closes, so the two calls must run in this order.
    ''' </summary>
    Public Function HR_ReplaceContractTemplatePDFContent(AuditDescription As String, Client As String, ContractTemplateId As Long, PDFBytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim SessionId As String = ""
        If Not HR_BeginUploadFile_Internal(AuditDescription, Client, HRDocumentType_Internal.CONTRACT_TEMPLATE, ContractTemplateId, "content", Nothing, PDFBytes, Callback, SessionId, outError) Then Return False
        Return HR_EndUploadFile_Internal(AuditDescription, Client, SessionId, Nothing, Callback, "", outError)
    End Function

    Public Function HR_DeleteContractTemplatePDFContent(AuditDescription As String, Client As String, ContractTemplateId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Return SendAPIQuery(Of String)(RequestType.DELETE, AuditDescription, Client, "HRContracts", "", New Query("DeletePDFContent", ContractTemplateId), outError)
    End Function

    ''' <summary>
    ''' The diff is taken against a freshly constructed HRContractTemplate, so only fields that
    ''' differ from a new object's defaults are sent. The new id comes back through
    ''' outContractTemplateId.
    ''' </summary>
    Public Function HR_CreateContractTemplate(AuditDescription As String, Client As String, ContractLibraryId As Long, NewContractTemplate As HRContractTemplate, ByRef outContractTemplateId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Return SendAPIQuery(RequestType.POST, AuditDescription, Client, "HRContracts", outContractTemplateId, New Query("Templates", True, "Create", GetJSONDiff(Of HRContractTemplate)(New HRContractTemplate, NewContractTemplate), "LibraryId", ContractLibraryId), outError)
    End Function

    Public Function HR_CreateContractTemplate(AuditDescription As String, Client As String, ContractLibraryId As Long, NewContractTemplate As HRContractTemplate, PDFBytes() As Byte, ByRef outContractTemplateId As Long, ByRef Callback As Progress, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' The template does not exist yet, so the PDF is uploaded against the library
        ' (CONTRACT_TEMPLATE_LIBRARY with ContractLibraryId). The create query then names the
        ' upload by UploadId, where the other overload sends LibraryId.
        Dim SessionId As String = ""
        ' Create reference to file to be uploaded
        If Not HR_BeginUploadFile_Internal(AuditDescription, Client, HRDocumentType_Internal.CONTRACT_TEMPLATE_LIBRARY, ContractLibraryId, "content", Nothing, PDFBytes, Callback, SessionId, outError) Then Return False
        ' Create contract template by resuming upload
        Return SendAPIQuery(RequestType.POST, AuditDescription, Client, "HRContracts", outContractTemplateId, New Query("Templates", True, "Create", GetJSONDiff(Of HRContractTemplate)(New HRContractTemplate, NewContractTemplate), "UploadId", SessionId), outError)
    End Function

    Public Function HR_DeleteContractTemplate(AuditDescription As String, Client As String, ContractTemplateId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Return SendAPIQuery(Of String)(RequestType.DELETE, AuditDescription, Client, "HRContracts", "", New Query("DeleteTemplate", ContractTemplateId), outError)
    End Function

    ''' <summary>
    ''' The empty Query asks for the whole sent-contract list for the client.
    ''' </summary>
    Public Function HR_GetContractsSent(Client As String, ByRef outContractsSent As HRContractList, ByRef outError As String) As Boolean
        Return SendAPIQuery(RequestType.GET, "", Client, "HRContracts", outContractsSent, New Query, outError)
    End Function

    Public Function HR_GetContractSent(Client As String, ContractSentId As Long, ByRef outContractSent As HRContract, ByRef outError As String) As Boolean
        Return SendAPIQuery(RequestType.GET, "", Client, "HRContracts", outContractSent, New Query("Id", ContractSentId), outError)
    End Function

    Public Function HR_GetSentContractStatus(Client As String, StaffId As Long, UnfinalisedOnly As Boolean, ByRef outContractStatus As List(Of HRContractSentStatus), ByRef outError As String) As Boolean
        ' Queries by staff id. The Unfinalised flag is added only when requested, so omitting it
        ' asks for all statuses.
        Dim Q As New Query("Sent", StaffId)
        If UnfinalisedOnly Then Q.Parameters.Add(New QueryParameter("Unfinalised", True))
        Dim result As HRContractStatusList = Nothing
        If Not SendAPIQuery(RequestType.GET, "", Client, "HRContracts", result, Q, outError) Then Return False
        ' Only the first item's Sent list is used, and any further items are ignored. An empty
        ' reply gives an empty list rather than Nothing, so on success outContractStatus is never
        ' Nothing.
        If result.Items.Count = 0 Then
            outContractStatus = New List(Of HRContractSentStatus)
        Else
            outContractStatus = result.Items(0).Sent
        End If
        Return True
    End Function

    Public Function HR_DownloadSentContract(Client As String, SentContractId As Long, FinalisedVersion As Boolean, ByRef outBytes As Byte(), ByRef Callback As Progress, ByRef outError As String) As Boolean
        ' Ids of zero or below are rejected before any request. For example, 0 produces the error
        ' "Invalid Sent Contract Id #0".
        If SentContractId <= 0 Then
            outError = "Invalid Sent Contract Id #" & SentContractId
            Return False
        End If
        ' FinalisedVersion picks the stored slot: True reads "finalised" and False reads the
        ' original "content".
        Return HR_DownloadFile_Internal(Client, HRDocumentType_Internal.IN_FLIGHT_CONTRACT, SentContractId, If(FinalisedVersion, "finalised", "content"), outBytes, Callback, outError)
    End Function

    ' Callers will need to check the unfinalised collection, find the contract(s), and check that the workflow status includes them (and if
    ' not, check each one of the workflows in the status collection until they find the one relating to the user, and then respond accordingly.
    Public Function HR_GetUnfinalisedSentContracts(Client As String, ByRef outContractStatusList As HRContractStatusList, ByRef outError As String) As Boolean
        ' Returns the whole unfinalised collection. Working out which workflow applies to a given
        ' user is left to the caller, as the note above describes.
        Return SendAPIQuery(RequestType.GET, "", Client, "HRContracts", outContractStatusList, New Query("Unfinalised", True), outError)
    End Function

    ''' <summary>
    ''' Uses the fixed client "webserver" and an empty audit description. The signer's name, email
    ''' and IP address travel as query parameters with the "Sign" action.
    ''' </summary>
    Public Function HR_WebServer_Only_MarkSentContractSignedByEmployee(SentContractId As Long, Name As String, Email As String, IPAddress As String, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Return SendAPIQuery(Of String)(RequestType.POST, "", "webserver", "HRContracts", "", New Query("Sign", SentContractId, "Name", Name, "Email", Email, "IPAddress", IPAddress), outError)
    End Function

    ''' <summary>
    ''' Same shape as the employee signing call, but with the "Countersign" action.
    ''' </summary>
    Public Function HR_WebServer_Only_MarkSentContractCounterSigned(SentContractId As Long, Name As String, Email As String, IPAddress As String, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Return SendAPIQuery(Of String)(RequestType.POST, "", "webserver", "HRContracts", "", New Query("Countersign", SentContractId, "Name", Name, "Email", Email, "IPAddress", IPAddress), outError)
    End Function

    ''' <summary>
    ''' Performs the same id check and slot choice as HR_DownloadSentContract, but is called with
    ''' the Client supplied by the web server.
    ''' </summary>
    Public Function HR_WebServer_Only_DownloadSentContractContentForSigning(Client As String, SentContractId As Long, FinalisedVersion As Boolean, ByRef outBytes As Byte(), ByRef Callback As Progress, ByRef outError As String) As Boolean
        If SentContractId <= 0 Then
            outError = "Invalid Sent Contract Id #" & SentContractId
            Return False
        End If
        Return HR_DownloadFile_Internal(Client, HRDocumentType_Internal.IN_FLIGHT_CONTRACT, SentContractId, If(FinalisedVersion, "finalised", "content"), outBytes, Callback, outError)
    End Function

    ''' <summary>
    ''' First uploads the signed PDF into the contract's "finalised" slot. The "Store" query then
    ''' links that upload by UploadId and records which UserType signed.
    ''' </summary>
    Public Function HR_WebServer_Only_StoreSignedContractForCounterSignature(UserType As UserType, SentContractId As Long, SignedPDFBytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        If SentContractId <= 0 Then
            outError = "Invalid Sent Contract Id #" & SentContractId
            Return False
        End If
        Dim SessionId As String = ""
        If Not HR_BeginUploadFile_Internal("store signed document", "webserver", HRDocumentType_Internal.IN_FLIGHT_CONTRACT, SentContractId, "finalised", Nothing, SignedPDFBytes, Callback, SessionId, outError) Then Return False
        Return SendAPIQuery(Of String)(RequestType.POST, "", "webserver", "HRContracts", "", New Query("Store", SentContractId, "UserType", UserType.ToString(), "UploadId", SessionId), outError)
    End Function

    ''' <summary>
    ''' Uploads into the "finalised" slot, then sends "Finalise" with the upload id plus DocName and
    ''' DocCat. These give the name and category under which the document is filed.
    ''' </summary>
    Public Function HR_WebServer_Only_TransferSignedContractToEmployeeStorage(UserType As UserType, SentContractId As Long, SignedPDFBytes() As Byte, DocName As String, DocCategory As String, ByRef Callback As Progress, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim SessionId As String = ""
        If Not HR_BeginUploadFile_Internal("transfer signed document", "webserver", HRDocumentType_Internal.IN_FLIGHT_CONTRACT, SentContractId, "finalised", Nothing, SignedPDFBytes, Callback, SessionId, outError) Then Return False
        Return SendAPIQuery(Of String)(RequestType.POST, "", "webserver", "HRContracts", "", New Query("Finalise", SentContractId, "UserType", UserType.ToString(), "UploadId", SessionId, "DocName", DocName, "DocCat", DocCategory), outError)
    End Function

    ''' <summary>
    ''' Passes Nothing for OverrideSignatures, so none of the signature override parameters are
    ''' added in the full overload.
    ''' </summary>
    Public Function HR_CreateContractToSendFromTemplate(AuditDescription As String, Client As String, ForStaffId As Long, ContractTemplateId As Long, OverrideTitle As String, OverrideHTML As String, ByRef outContractToSendId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Return HR_CreateContractToSendFromTemplate(AuditDescription, Client, ForStaffId, ContractTemplateId, OverrideTitle, OverrideHTML, Nothing, outContractToSendId, outError)
    End Function

    Public Function HR_CreateContractToSendFromTemplate(AuditDescription As String, Client As String, ForStaffId As Long, ContractTemplateId As Long, OverrideTitle As String, OverrideHTML As String, OverrideSignatures As HRSignatures, ByRef outContractToSendId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' Rejects a counter-signature request whose workflow has no target. For example, StaffId
        ' 0, OrgChartEntryId 0 and Email "" fail, while any one of the three being set lets the
        ' request through.
        If (OverrideSignatures IsNot Nothing AndAlso OverrideSignatures.CounterRequired AndAlso OverrideSignatures.CounterWorkflow.StaffId < 1 AndAlso OverrideSignatures.CounterWorkflow.OrgChartEntryId < 1 AndAlso OverrideSignatures.CounterWorkflow.Email = "") Then
            outError = "Counter-signature requires a valid workflow"
            Return False
        End If
        Dim result As String = ""
        Dim Q As New Query("Create", True, "Template", ContractTemplateId, "StaffId", ForStaffId)
        ' An empty string means no override, and the parameter is left out entirely.
        If OverrideTitle <> "" Then Q.Parameters.Add(New QueryParameter("OverrideTitle", OverrideTitle))
        If OverrideHTML <> "" Then Q.Parameters.Add(New QueryParameter("OverrideHTML", OverrideHTML))
        If OverrideSignatures IsNot Nothing Then
            Q.Parameters.Add(New QueryParameter("OverrideSig", True))
            ' EmpSigRequired is sent only when True, so False is conveyed by the parameter's
            ' absence.
            If OverrideSignatures.EmployeeRequired Then Q.Parameters.Add(New QueryParameter("EmpSigRequired", OverrideSignatures.EmployeeRequired))
            If OverrideSignatures.CounterRequired Then
                ' The counter workflow goes as a JSON diff against a default HRWorkflowIdentifier,
                ' so only the fields that are set are sent.
                Q.Parameters.Add(New QueryParameter("CounterSig", GetJSONDiff(Of HRWorkflowIdentifier)(New HRWorkflowIdentifier, OverrideSignatures.CounterWorkflow)))
            End If
        End If
        If Not SendAPIQuery(Of String)(RequestType.POST, AuditDescription, Client, "HRContracts", result, Q, outError) Then Return False
        ' The server's string reply is converted implicitly to the Long id. A non-numeric reply
        ' would raise a conversion error here instead of returning False.
        outContractToSendId = result
        Return True
    End Function

    Public Function HR_CreateContractToSendFromHTML(AuditDescription As String, Client As String, ForStaffId As Long, Title As String, Category As String, HTML As String, Signatures As HRSignatures, ByRef outContractToSendId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' Signatures is used without a Nothing check, so callers must always supply one here and
        ' in the PDF variant.
        If (Signatures.CounterRequired AndAlso Signatures.CounterWorkflow.StaffId < 1 AndAlso Signatures.CounterWorkflow.OrgChartEntryId < 1 AndAlso Signatures.CounterWorkflow.Email = "") Then
            outError = "Counter-signature requires a valid workflow"
            Return False
        End If
        Dim result As String = ""
        ' The HTML body is sent directly as a query parameter with the title and category. No file
        ' upload is involved.
        Dim Q As New Query("Create", True, "HTML", HTML, "StaffId", ForStaffId, "Title", Title, "Category", Category)
        If Signatures.EmployeeRequired Then Q.Parameters.Add(New QueryParameter("EmpSigRequired", Signatures.EmployeeRequired))
        If Signatures.CounterRequired Then Q.Parameters.Add(New QueryParameter("CounterSig", GetJSONDiff(Of HRWorkflowIdentifier)(New HRWorkflowIdentifier, Signatures.CounterWorkflow)))
        If Not SendAPIQuery(Of String)(RequestType.POST, AuditDescription, Client, "HRContracts", result, Q, outError) Then Return False
        outContractToSendId = result
        Return True
    End Function

    Public Function HR_CreateContractToSendFromPDF(AuditDescription As String, Client As String, ForStaffId As Long, Title As String, Category As String, PDFBytes() As Byte, HTML As String, Signatures As HRSignatures, Placeholders As List(Of Placeholder), ByRef outContractToSendId As Long, ByRef Callback As Progress, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        If (Signatures.CounterRequired AndAlso Signatures.CounterWorkflow.StaffId < 1 AndAlso Signatures.CounterWorkflow.OrgChartEntryId < 1 AndAlso Signatures.CounterWorkflow.Email = "") Then
            outError = "Counter-signature requires a valid workflow"
            Return False
        End If

        Dim SessionId As String = ""
        ' The PDF is uploaded as an employee document keyed by the staff id, with the extra Name
        ' "CONTRACT". The create query then refers to it through its session id under "PDF".
        Dim x_extra As New HR_StaffDoc_Extra : x_extra.Name = "CONTRACT"
        If Not HR_BeginUploadFile_Internal(AuditDescription, Client, HRDocumentType_Internal.EMPLOYEE_DOCUMENT, ForStaffId, "content", x_extra, PDFBytes, Callback, SessionId, outError) Then Return False

        Dim result As String = ""
        Dim Q As New Query("Create", True, "PDF", SessionId, "StaffId", ForStaffId, "Title", Title, "Category", Category)
        ' The optional HTML is included only when non-empty.
        If HTML <> "" Then Q.Parameters.Add(New QueryParameter("HTML", HTML))

        If Signatures.EmployeeRequired Then Q.Parameters.Add(New QueryParameter("EmpSigRequired", Signatures.EmployeeRequired))
        If Signatures.CounterRequired Then
            Q.Parameters.Add(New QueryParameter("CounterSig", GetJSONDiff(Of HRWorkflowIdentifier)(New HRWorkflowIdentifier, Signatures.CounterWorkflow)))
        End If
        ' Builds a JSON array by hand from each serialised placeholder. Two items give
        ' "[{...},{...}]" and an empty list gives "[]". Placeholders itself must not be Nothing.
        Dim p As String = "["
        For N As Integer = 0 To Placeholders.Count - 1
            If N > 0 Then p &= ","
            p &= JSONSerialise(Placeholders(N))
        Next
        p &= "]"
        Q.Parameters.Add(New QueryParameter("Placeholders", p))

        If Not SendAPIQuery(Of String)(RequestType.POST, AuditDescription, Client, "HRContracts", result, Q, outError) Then Return False
        outContractToSendId = result
        Return True
    End Function

    Public Function HR_UpdateSentContractCounterSignDetails(AuditDescription As String, Client As String, SentContractId As Long, Name As String, Email As String, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' Sends the new counter-signer name under "Countersig" together with the email, addressed
        ' by the "ContractSent" id.
        Return SendAPIQuery(Of String)(RequestType.POST, AuditDescription, Client, "HRContracts", "", New Query("ContractSent", SentContractId, "Countersig", Name, "Email", Email), outError)
    End Function

    Public Function HR_UpdateSentContractCounterSignOrgChartID(AuditDescription As String, Client As String, SentContractId As Long, OrgChartID As String, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' Alternative to the name and email call: points the counter-signature at an org chart
        ' entry, passed as a string.
        Return SendAPIQuery(Of String)(RequestType.POST, AuditDescription, Client, "HRContracts", "", New Query("ContractSent", SentContractId, "OrgChartID", OrgChartID), outError)
    End Function

    Public Function HR_RecallSentContract(AuditDescription As String, Client As String, SentContractId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' Posts a "Recall" for the sent contract and expects no content back.
        Return SendAPIQuery(Of String)(RequestType.POST, AuditDescription, Client, "HRContracts", "", New Query("Recall", SentContractId), outError)
    End Function

    'Useful function to identify existence of custom field libraries for companies. If there is a custom field library that is the company's default, it will be returned. 
    Public Function HR_GetDefaultCustomFieldLibrary(Client As String, SiteGroupId As Long, ByRef outAlreadyUsingCustomFieldLibraries As Boolean, ByRef outCustomFieldLibraryId As Long, ByRef outError As String) As Boolean
        ' The server returns the default library id for the site group.
        If Not SendAPIQuery(RequestType.GET, "", Client, "HRCustomFields", outCustomFieldLibraryId, New Query("Default", SiteGroupId), outError) Then Return False
        ' The flag is derived purely from the returned id: 0 or a negative id gives True, and an
        ' id such as 42 gives False.
        outAlreadyUsingCustomFieldLibraries = outCustomFieldLibraryId < 1
        Return True
    End Function

    Public Function HR_GetCustomFieldLibraries(Client As String, ByRef outCustomFieldLibs As HRCustomFieldLibraryList, ByRef outError As String) As Boolean
        ' The empty Query lists all of the client's custom field libraries.
        Return SendAPIQuery(RequestType.GET, "", Client, "HRCustomFields", outCustomFieldLibs, New Query, outError)
    End Function

    Public Function HR_GetCustomFieldLibrary(Client As String, CustomFieldLibId As Long, ByRef outOrigCustomFieldLib As HRCustomFieldLibrary, ByRef outCustomFieldLibToChange As HRCustomFieldLibrary, ByRef outError As String) As Boolean
        ' With FASTER, a SendAPIQuery overload that takes two outputs fills both copies from one
        ' request.
        If FASTER Then
            Return SendAPIQuery(RequestType.GET, "", Client, "HRCustomFields", outOrigCustomFieldLib, outCustomFieldLibToChange, New Query("Id", CustomFieldLibId), outError)
        Else
            Dim result As Boolean = SendAPIQuery(RequestType.GET, "", Client, "HRCustomFields", outOrigCustomFieldLib, New Query("Id", CustomFieldLibId), outError)
            If result Then
                ' The JSON round trip gives the editable copy its own objects, separate from the
                ' original. It runs only on success, so on failure outCustomFieldLibToChange keeps
                ' whatever the caller passed in.
                outCustomFieldLibToChange = JSONDeserialise(Of HRCustomFieldLibrary)(JSONSerialise(outOrigCustomFieldLib))
            End If
            Return result
        End If
    End Function

End Class
