Imports Newtonsoft.Json

Partial Public Class Core

    '/// <summary>
    '/// Update a single staff item, optionally with its detail and HR detail, along with its notes
    '/// </summary>
    '/// <param name="AuditDescription">Description for audit</param>
    '/// <param name="Client">Client database</param>
    '/// <param name="outError">Will be set to error message if an error encountered</param>
    '/// <returns>True if the item was updated and (if required) local copies refreshed</returns>
    Public Function UpdateStaffItemWithNotes(ByVal AuditDescription As String, ByVal Client As String, ByRef OrigStaff As StaffListItem, ByRef UpdatedStaff As StaffListItem, ByVal DetailAsWell As Boolean, ByRef OrigDetail As StaffDetailListItem, ByRef UpdatedDetail As StaffDetailListItem, ByVal HRDetailAsWell As Boolean, ByRef OrigHRDetail As HRStaffListItem, ByRef UpdatedHRDetail As HRStaffListItem, ByRef OrigNotes As String, ByRef UpdatedNotes As String, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outError As String) As Boolean
        ' When this flag is set, every method that writes returns True without sending anything,
        ' and ByRef arguments and out values are left untouched.
        If mbDoNotChangeDataOnServer Then Return True
        Dim ResultWrapper As New Result(Of StaffWithNotes)
        Dim JSON As String = GetJSONDiff(Of StaffListItem)(OrigStaff, UpdatedStaff)
        Dim DetailJSON As String = "{}"
        If DetailAsWell Then
            DetailJSON = GetJSONDiff(Of StaffDetailListItem)(OrigDetail, UpdatedDetail)
        End If
        Dim HRDetailJSON As String = "{}"
        If HRDetailAsWell Then
            HRDetailJSON = GetJSONDiff(Of HRStaffListItem)(OrigHRDetail, UpdatedHRDetail)
        End If
        ' The spaces are stripped so a diff written as "{ }" also counts as empty. The update is
        ' skipped only when all three diffs are empty and the notes match. If a refresh was asked
        ' for, the item is read back instead of written; otherwise True is returned with no
        ' request.
        If JSON.Replace(" ", "") = "{}" AndAlso DetailJSON.Replace(" ", "") = "{}" AndAlso HRDetailJSON.Replace(" ", "") = "{}" AndAlso OrigNotes = UpdatedNotes Then
            If RefreshLocalCopies.DoRefresh Then
                Return GetStaffItemWithNotes(Client, OrigStaff.Mongo_Id, OrigStaff, UpdatedStaff, DetailAsWell, OrigDetail, UpdatedDetail, HRDetailAsWell, OrigHRDetail, UpdatedHRDetail, OrigNotes, UpdatedNotes, outError)
            Else
                Return True
            End If
        End If
        ' Id defaults to 0 when there is no original item.
        Dim Id As Long = 0
        If OrigStaff IsNot Nothing Then
            Id = OrigStaff.Mongo_Id
        End If
        Dim Query As New Query("Id", CStr(Id), "Update", JSON)
        If DetailAsWell Then
            Query.Parameters.Add(New QueryParameter("UpdateDetail", DetailJSON))
        End If
        If HRDetailAsWell Then
            Query.Parameters.Add(New QueryParameter("UpdateHRDetail", HRDetailJSON))
        End If
        ' Notes are sent only when they differ, so unchanged notes add no parameter.
        If UpdatedNotes <> OrigNotes Then
            Query.Parameters.Add(New QueryParameter("Notes", UpdatedNotes))
        End If
        If RefreshLocalCopies.DoRefresh Then
            ' "Refresh" asks the server to return the stored item in ReadItem, so no second read
            ' is needed.
            Query.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If
        Dim resp As Boolean = SendAPIQuery(Of Result(Of StaffWithNotes))(RequestType.POST, AuditDescription, Client, "Staff", ResultWrapper, Query, outError, "", Nothing, Nothing)
        If resp Then
            If RefreshLocalCopies.DoRefresh Then
                ' When the read-back fails, the update itself has still been sent and resp stays
                ' True. The local copies are left as they were, and RefreshFailed and FailReason
                ' carry the outcome to the caller.
                If Not ResultWrapper.ReadItemFailed Then
                    If FASTER Then
                        OrigStaff = APIClone(Of StaffListItem)(ResultWrapper.ReadItem.Staff, UpdatedStaff)
                        If DetailAsWell Then
                            OrigDetail = APIClone(Of StaffDetailListItem)(ResultWrapper.ReadItem.Detail, UpdatedDetail)
                        End If
                        If HRDetailAsWell Then
                            OrigHRDetail = APIClone(Of HRStaffListItem)(ResultWrapper.ReadItem.HRDetail, UpdatedHRDetail)
                        End If
                    Else
                        ' The JSON round trip builds a separate object graph. UpdatedStaff is then
                        ' cloned from OrigStaff rather than from the response, so the two start
                        ' equal but editing one never touches the other.
                        OrigStaff = JSONDeserialise(Of StaffListItem)(JSONSerialise(ResultWrapper.ReadItem.Staff))
                        UpdatedStaff = JSONDeserialise(Of StaffListItem)(JSONSerialise(OrigStaff))
                        If DetailAsWell Then
                            OrigDetail = JSONDeserialise(Of StaffDetailListItem)(JSONSerialise(ResultWrapper.ReadItem.Detail))
                            UpdatedDetail = JSONDeserialise(Of StaffDetailListItem)(JSONSerialise(OrigDetail))
                        End If
                        If HRDetailAsWell Then
                            OrigHRDetail = JSONDeserialise(Of HRStaffListItem)(JSONSerialise(ResultWrapper.ReadItem.HRDetail))
                            UpdatedHRDetail = JSONDeserialise(Of HRStaffListItem)(JSONSerialise(OrigHRDetail))
                        End If
                    End If
                    ' Notes are plain strings, so both locals can take the same returned value.
                    OrigNotes = ResultWrapper.ReadItem.Notes
                    UpdatedNotes = ResultWrapper.ReadItem.Notes
                End If
                RefreshLocalCopies.RefreshFailed = ResultWrapper.ReadItemFailed
                RefreshLocalCopies.FailReason = ResultWrapper.ReadItemFailReason
            End If
        End If
        Return resp
    End Function

    '/// <summary>
    '/// Retrieve basic staff items and detail items, with the ability to change this data and push the diffs back
    '/// Audited
    '/// </summary>
    '/// <param name="Client"></param>
    '/// <param name="outStaff">Staff list</param>
    '/// <param name="outStaffToChange">Staff list clone for the user to make changes on</param>
    '/// <param name="outError"></param>
    '/// <returns></returns>
    '/// <remarks>Use APIClone() to ensure the user can make changes to outStaffToChange without altering the state of outStaff</remarks>
    Public Function GetStaff(ByVal Client As String, ByRef outOrigStaff As StaffList, ByRef outStaffToChange As StaffList, ByRef outError As String) As Boolean
        If FASTER Then
            Dim resp As Boolean = SendAPIQuery(Of StaffList)(RequestType.GET, "", Client, "Staff", outOrigStaff, outStaffToChange, New Query, outError, "", Nothing)
            ' Both lists are sorted, so the editable copy keeps the same order as the original and
            ' a later diff compares like with like.
            If resp Then outOrigStaff.SortTerminatedLast() : outStaffToChange.SortTerminatedLast()
            Return resp
        Else
            Dim resp As Boolean = SendAPIQuery(Of StaffList)(RequestType.GET, "", Client, "Staff", outOrigStaff, New Query, outError, "", Nothing, Nothing)
            If resp Then
                ' Sorting happens before the clone, so outStaffToChange inherits the
                ' terminated-last order.
                outOrigStaff.SortTerminatedLast() : outStaffToChange = JSONDeserialise(Of StaffList)(JSONSerialise(outOrigStaff))
            End If
            Return resp
        End If
    End Function

    '/// <summary>
    '/// Retrieve detailed staff records - just list of detail for now - may build into Staff item response in due course
    '/// </summary>
    '/// <param name="Client"></param>
    '/// <param name="ExcludeStaffTerminatedBefore"></param>
    '/// <param name="outStaffDetail">Detailed staff records</param>
    '/// <param name="outError"></param>
    '/// <returns></returns>
    Public Function GetStaffDetail(ByVal Client As String, ByVal ExcludeStaffTerminatedBefore As Date, ByRef outStaffDetail As StaffDetailList, ByRef outError As String) As Boolean
        ' The cut-off date is sent as text with a four-digit year and two-digit month and day,
        ' independent of the current culture.
        Dim Query As New Query("DetailList", Format(ExcludeStaffTerminatedBefore, "yyyy-MM-dd"))
        Dim detail As StaffDetailList_Internal = Nothing
        Dim resp As Boolean = SendAPIQuery(Of StaffDetailList_Internal)(RequestType.GET, "", Client, "Staff", detail, Query, outError, "", Nothing, Nothing)
        If resp Then
            outStaffDetail = New StaffDetailList
            For i As Integer = 0 To detail.Items.Count - 1
                ' Results are keyed by Mongo_Id, so callers look items up by Id rather than by
                ' position.
                outStaffDetail(detail.Items(i).Mongo_Id) = detail.Items(i)
            Next
        End If
        Return resp
    End Function

    ' /// <summary>
    ' /// Retrieve staff records, filtered according to which fields do not have values
    ' /// </summary>
    ' /// <param name="Client">Client database to open</param>
    ' /// <param name="FieldsToCheck">List of fields to check - record will be selected if any of these fields are not set</param>
    ' /// <returns>True if query was successful (and outResult is set)</returns>
    Public Function GetStaffWithFieldsNotSet(ByVal Client As String, ByVal FieldsToCheck As List(Of FieldNotSetDetails), ByRef outResult As FieldsNotSet, ByRef outError As String) As Boolean
        ' Entries are tab-separated, and each entry is itself a name and a type separated by a
        ' tab. For example, a StaffDetail field X of type T1 and a staff field Y of type T2 give
        ' "detail.X<tab>T1<tab>Y<tab>T2". An empty list sends "".
        Dim s = ""
        For i As Integer = 0 To FieldsToCheck.Count - 1
            If s <> "" Then s &= vbTab
            s &= Pack(FieldsToCheck(i))
        Next
        Return SendAPIQuery(Of FieldsNotSet)(RequestType.GET, "", Client, "Staff", outResult, New Query("GetMissingFields", s), outError, "", Nothing, Nothing)
    End Function
    Private Function Pack(details As FieldNotSetDetails)
        ' Fields in the StaffDetail collection get a "detail." prefix; all others go by their bare
        ' name. The type is sent by its enum name.
        Return If(details.Collection = FieldNotSetCollection.StaffDetail, "detail.", "") & details.FieldName & vbTab & details.Type.ToString
    End Function

    Public Function GetHRStaffList(ByVal Client As String, ByVal ExcludeStaffTerminatedBefore As Date, ByRef outHRStaffList As HRStaffList, ByRef outError As String) As Boolean
        ' The cut-off date uses the same yyyy-MM-dd text form as GetStaffDetail.
        Dim Query As New Query("HRStaffList", Format(ExcludeStaffTerminatedBefore, "yyyy-MM-dd"))
        Dim detail As StaffHRList_Internal = Nothing
        Dim resp As Boolean = SendAPIQuery(Of StaffHRList_Internal)(RequestType.GET, "", Client, "Staff", detail, Query, outError, "", Nothing, Nothing)
        If resp Then
            outHRStaffList = New HRStaffList
            For i As Integer = 0 To detail.Items.Count - 1
                ' Results are keyed by Mongo_Id, in the same way as GetStaffDetail.
                outHRStaffList(detail.Items(i).Mongo_Id) = detail.Items(i)
            Next
        End If
        Return resp
    End Function

    '/// <summary>
    '/// Retrieve full list of items from archive - fields returned will reflect those in archive
    '/// </summary>
    '/// <param name="Client"></param>
    '/// <returns></returns>
    '/// <remarks>outArchivedStaff is returned as a StaffList for convenience - the contents will reflect whatever is in the Archive</remarks>
    Public Function GetArchivedStaff(ByVal Client As String, ByRef outArchivedStaff As StaffList, ByRef outError As String) As Boolean
        ' The result is deserialised as a StaffList, so any archive fields that StaffList does not
        ' declare are dropped.
        Return SendAPIQuery(Of StaffList)(RequestType.GET, "", Client, "Staff", outArchivedStaff, New Query("FromArchive", True), outError, "", Nothing, Nothing)
    End Function

    '/// <summary>
    '/// Retrieve basic staff items and details of pay groups and departments in use
    '/// UnAudited
    '/// </summary>
    '/// <param name="Client"></param>
    '/// <param name="outOrigStaff"></param>
    '/// <param name="outStaffToChange"></param>
    '/// <param name="outDepartments"></param>
    '/// <returns></returns>
    '/// <param name="outError"></param>
    '/// <remarks>Use APIClone() to ensure the user can make changes to outStaffToChange without altering the state of outStaff</remarks>
    Public Function GetStaffWithDepartments(ByVal Client As String, ByRef outOrigStaff As StaffList, ByRef outStaffToChange As StaffList, ByRef outDepartments As Departments, ByRef outError As String) As Boolean
        Dim wrapper As New StaffWithExtras
        Dim resp As Boolean = SendAPIQuery(Of StaffWithExtras)(RequestType.GET, "", Client, "Staff", wrapper, New Query("DepartmentsAlso", True), outError, "", Nothing, Nothing)
        If resp Then
            outOrigStaff = wrapper.Staff
            outOrigStaff.SortTerminatedLast()
            outDepartments = wrapper.Departments
            ' The editable copy is built after sorting, so it shares the original's order.
            If FASTER Then
                outStaffToChange = APIClone(Of StaffList)(outOrigStaff)
            Else
                outStaffToChange = JSONDeserialise(Of StaffList)(JSONSerialise(outOrigStaff))
            End If

        End If
        Return resp
    End Function

    '// <summary>
    '// Get staff, including states that staff can be related to
    '// </summary>
    '// <param name="Client"></param>
    '// <param name="outStaff">Staff with states - {} if none set up for staff</param>
    '// <returns></returns>
    '// <remarks>Uses settings info</remarks>
    Public Function GetStaffWithStates(ByVal Client As String, ByRef outStaff As StaffListWithStates, ByRef outError As String) As Boolean
        Dim wrapper As New StaffWithExtras
        Dim resp As Boolean = SendAPIQuery(Of StaffWithExtras)(RequestType.GET, "", Client, "Staff", wrapper, New Query("IncludeStates", True), outError, "", Nothing, Nothing)
        If resp Then
            outStaff = wrapper.StaffWithStates
            ' The server may omit the states list. An empty list is substituted so callers need
            ' not check for Nothing.
            If outStaff Is Nothing Then
                outStaff = New StaffListWithStates
            End If
        End If
        Return resp
    End Function

    '/// <summary>
    '/// Get staff, including states that staff can be related to, and the pay groups set up
    '/// </summary>
    '/// <param name="Client"></param>
    '/// <param name="outStaff">Staff with states - {} if none set up for staff</param>
    '/// <returns></returns>
    '/// <remarks>Uses settings info</remarks>
    Public Function GetStaffWithStatesAndPayGroups(ByVal Client As String, ByRef outStaff As StaffListWithStates, ByRef outPayGroups As PayGroups, ByRef outError As String) As Boolean
        Dim wrapper As New StaffWithExtras
        Dim resp As Boolean = SendAPIQuery(Of StaffWithExtras)(RequestType.GET, "", Client, "Staff", wrapper, New Query("IncludeStates", True, "PayGroupsAlso", True), outError, "", Nothing, Nothing)
        If resp Then
            outPayGroups = wrapper.PayGroups
            ' Missing pay groups are replaced with an empty collection, as are missing states
            ' below.
            If outPayGroups Is Nothing Then
                outPayGroups = New PayGroups
            End If
            outStaff = wrapper.StaffWithStates
            If outStaff Is Nothing Then
                outStaff = New StaffListWithStates
            End If
        End If
        Return resp
    End Function

    '/// <summary>
    '/// Update descriptions on one or more staff members
    '/// </summary>
    '/// <param name="AuditDescription">Description for audit</param>
    '/// <param name="Client">Client database</param>
    '/// <param name="OrigStaff">Original version of items (as they exist on server)</param>
    '/// <param name="UpdatedStaff">Staff to update</param>
    '/// <param name="outError">Will be set to error message if an error encountered</param>
    '/// <param name="RefreshLocalCopies">If required, OrigStaff and UpdatedStaff local copies will be refreshed up to date with database after the update</param>
    '/// <returns>True if items were updated and (if required) local copies refreshed</returns>
    Public Function UpdateStaff(ByVal AuditDescription As String, ByVal Client As String, ByRef OrigStaff As StaffList, ByRef UpdatedStaff As StaffList, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim ResultWrapper As New Result(Of StaffList)
        Dim JSON As String = GetJSONDiff(Of StaffList)(OrigStaff, UpdatedStaff)
        If JSON.Replace(" ", "") = "{}" Then
            If RefreshLocalCopies.DoRefresh Then
                ' With no differences, a refresh is done by reloading the whole list, which
                ' replaces both ByRef lists.
                Return GetStaff(Client, OrigStaff, UpdatedStaff, outError)
            Else
                Return True
            End If
        End If
        Dim Query As New Query("Update", JSON)
        If RefreshLocalCopies.DoRefresh Then
            Query.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If
        Dim resp As Boolean = SendAPIQuery(Of Result(Of StaffList))(RequestType.POST, AuditDescription, Client, "Staff", ResultWrapper, Query, outError, "", Nothing, Nothing)
        ' A new warnings list is always assigned, even when the request returns False.
        outWarnings = New List(Of String)
        For i = 0 To ResultWrapper.Warnings.Count - 1
            outWarnings.Add(ResultWrapper.Warnings(i))
        Next
        If resp Then
            If RefreshLocalCopies.DoRefresh Then
                If Not ResultWrapper.ReadItemFailed Then
                    If FASTER Then
                        OrigStaff = APIClone(Of StaffList)(ResultWrapper.ReadItem, UpdatedStaff)
                        ' Both lists are sorted here, because in this path UpdatedStaff comes from
                        ' APIClone and not from the sorted OrigStaff.
                        OrigStaff.SortTerminatedLast()
                        UpdatedStaff.SortTerminatedLast()
                    Else
                        OrigStaff = JSONDeserialise(Of StaffList)(JSONSerialise(ResultWrapper.ReadItem))
                        OrigStaff.SortTerminatedLast()
                        ' OrigStaff is sorted before it is cloned, so UpdatedStaff inherits the
                        ' same order and items line up by index for the next diff.
                        UpdatedStaff = JSONDeserialise(Of StaffList)(JSONSerialise(OrigStaff))
                    End If
                End If
                RefreshLocalCopies.RefreshFailed = ResultWrapper.ReadItemFailed
                RefreshLocalCopies.FailReason = ResultWrapper.ReadItemFailReason
            End If
        End If
        Return resp
    End Function

    '/// <summary>
    '/// Replace one or more staff items
    '/// </summary>
    '/// <param name="AuditDescription">Description for audit</param>
    '/// <param name="Client">Client database</param>
    '/// <param name="ReplacementMembers">User supplied new members, including items with new AND existing Ids. On return will be an up to date version of the list on the server</param>
    '/// <param name="outError">Will be set to error message if an error encountered</param>
    Public Function ReplaceSelectedStaffMembers(ByVal AuditDescription As String, ByVal Client As String, ByRef ReplacementMembers As StaffList, ByRef RefreshLocalCopy As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim ResultWrapper As New Result(Of StaffList)
        Dim JSON As String = JSONSerialise(ReplacementMembers)
        Dim Query As New Query("Replace", JSON)
        If RefreshLocalCopy.DoRefresh Then
            Query.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If
        Dim resp As Boolean = SendAPIQuery(Of Result(Of StaffList))(RequestType.POST, AuditDescription, Client, "Staff", ResultWrapper, Query, outError, "", Nothing, Nothing)
        ' A new warnings list is always assigned, even when the request returns False.
        outWarnings = New List(Of String)
        For i = 0 To ResultWrapper.Warnings.Count - 1
            outWarnings.Add(ResultWrapper.Warnings(i))
        Next
        If resp AndAlso RefreshLocalCopy.DoRefresh Then
            If Not ResultWrapper.ReadItemFailed Then
                If FASTER Then
                    ReplacementMembers = APIClone(Of StaffList)(ResultWrapper.ReadItem)
                Else
                    ReplacementMembers = JSONDeserialise(Of StaffList)(JSONSerialise(ResultWrapper.ReadItem))
                End If
            End If
            RefreshLocalCopy.RefreshFailed = ResultWrapper.ReadItemFailed
            RefreshLocalCopy.FailReason = ResultWrapper.ReadItemFailReason
        End If
        Return resp
    End Function

    '/// <summary>
    '/// Update image on the server for this staff item
    '/// </summary>
    '/// <param name="Client">Client database</param>
    '/// <param name="StaffId">Update staff with this Id</param>
    '/// <param name="JPEGBytes">Bytes from 128x128 JPEG image</param>
    '/// <param name="outS3GUID">Id in AWS S3 storage</param>
    '/// <param name="outError">Will be set to error message if an error encountered</param>
    '/// <returns></returns>
    Public Function UpdateStaffImage(ByVal Client As String, ByVal StaffId As Long, ByVal JPEGBytes() As Byte, ByRef outS3GUID As String, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' Size is checked before decoding so oversized buffers are never handed to System.Drawing.
        ' A buffer of exactly 1048576 bytes is still accepted.
        If JPEGBytes.Length > CHUNK_SIZE_BYTES Then
            outError = "Image cannot be larger than 1MB"
            Return False
        End If
        ' Any exception raised while decoding becomes "Invalid image". The format and size returns
        ' inside the block exit through both Using blocks, so the stream and image are disposed.
        Try
            Using ms As New System.IO.MemoryStream(JPEGBytes)
                Using img As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                    ' RawFormat reflects the decoded content, so a PNG passed as JPEGBytes is
                    ' rejected whatever its origin.
                    If Not img.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Jpeg) Then
                        outError = "Expected JPEG image"
                        Return False
                    End If
                    If img.Width <> 128 OrElse img.Height <> 128 Then
                        outError = "JPEG must be 128x128 pixels"
                        Return False
                    End If
                End Using
            End Using
        Catch ex As Exception
            outError = "Invalid image"
            Return False
        End Try
        Dim HeaderList As New List(Of String)
        HeaderList.Add("UploadId: " & StaffId)
        ' The whole image goes as part 1 of 1, which relies on the size check above keeping it
        ' within a single chunk.
        HeaderList.Add("UploadPartNo: 1")
        ' The checksum is computed over exactly the bytes sent as the body.
        HeaderList.Add("UploadChecksum: " & CalcMD5Checksum(JPEGBytes))
        Dim Response As List(Of String) = Nothing
        Return SendAPIRawQuery(Of String)(Client, "StaffImageStorage", "", JPEGBytes, False, outError, outS3GUID, HeaderList, Response)
    End Function

    '/// <summary>
    '/// Deletes staff image
    '/// </summary>
    '/// <param name="AuditDescription">Description for audit</param>
    '/// <param name="Client">Client</param>
    '/// <param name="StaffId">Staff image to delete</param>
    '/// <param name="outError">Will be set to error message if an error encountered</param>
    '/// <returns></returns>
    Public Function DeleteStaffImage(ByVal AuditDescription As String, ByVal Client As String, ByVal StaffId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Return SendAPIQuery(Of String)(RequestType.Delete, AuditDescription, Client, "Staff", "", New Query("DeleteImage", StaffId), outError, "", Nothing, Nothing)
    End Function

    Public Function ValidateStaffSiteRemoval(ByVal Client As String, ByVal StaffId As Long, ByVal SitesToRemove As List(Of String), ByRef outStaffSiteUsage As StaffSiteUsage, ByRef outError As String) As Boolean
        ' An empty list returns an empty usage result without a request. This guard is also what
        ' keeps SitesToRemove(0) below from failing.
        If SitesToRemove.Count = 0 Then
            outStaffSiteUsage = New StaffSiteUsage
            Return True
        End If
        ' Site names are joined with tabs, so "A", "B", "C" is sent as "A<tab>B<tab>C".
        Dim Join = SitesToRemove(0)
        For i As Integer = 1 To SitesToRemove.Count - 1
            Join &= vbTab & SitesToRemove(i)
        Next
        Dim q As New Query("ValidateSiteRemoval", Join, "StaffId", StaffId)
        Return SendAPIQuery(Of StaffSiteUsage)(RequestType.GET, "", Client, "Staff", outStaffSiteUsage, q, outError, "", Nothing, Nothing)
    End Function

    '/// <summary>
    '/// Retrieve record of Staff audit actions
    '/// </summary>
    '/// <param name="Client">Client database</param> 
    '/// <param name="StaffId">Staff to get history for</param>
    '/// <param name="outAudit">Recent audit</param>
    '/// <param name="outError">Will be set to error message if an error encountered</param>
    '/// <returns></returns>
    '/// <remarks>Audit order (newest first) is the same as stored on the server</remarks>
    Public Function GetStaffAudit(ByVal Client As String, ByVal StaffId As Long, ByRef outAudit As AuditList, ByRef outError As String) As Boolean
        ' The audit is read through the same "Staff" endpoint, selected by the "Get_Audit"
        ' parameter.
        Return SendAPIQuery(Of AuditList)(RequestType.GET, "", Client, "Staff", outAudit, New Query("Id", CStr(StaffId), "Get_Audit", "true"), outError, "", Nothing, Nothing)
    End Function

    Public Function HR_UploadFile(ByVal AuditDescription As String, ByVal Client As String, ByVal Type As HRDocumentType, ByVal DocumentId As Long, ByVal Bytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' Version is filled in by the begin step and has to be passed to the end step. The end
        ' step is never called if the begin step fails.
        Dim Version As String = ""
        If Not HR_BeginUploadFile_Internal(AuditDescription, Client, Type, DocumentId, "content", Nothing, Bytes, Callback, Version, outError) Then Return False
        Return HR_EndUploadFile_Internal(AuditDescription, Client, Version, Nothing, Callback, "", outError)
    End Function

    Public Function HR_DownloadFile(ByVal Client As String, ByVal Type As HRDocumentType, ByVal DocumentId As Long, ByRef outBytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean
        Return HR_DownloadFile_Internal(Client, Type, DocumentId, "content", outBytes, Callback, outError)
    End Function

    Public Function HR_DeleteFile(ByVal AuditDescription As String, ByVal Client As String, ByVal Type As HRDocumentType, ByVal DocumentId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Return HR_DeleteFile_Internal(AuditDescription, Client, Type, DocumentId, "content", outError)
    End Function
    Private Function HR_DeleteFile_Internal(ByVal AuditDescription As String, ByVal Client As String, ByVal Type As HRDocumentType_Internal, ByVal DocumentId As Long, ByVal Filename As String, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' The document type is sent by its enum name, and the current user type goes with every
        ' delete.
        Dim q As New Query("Delete", DocumentId, "Type", Type.ToString, "Filename", Filename, "UserType", mUserType.ToString)
        Return SendAPIQuery(Of String)(RequestType.Delete, AuditDescription, Client, "HRStorage", "", q, outError, "", Nothing, Nothing)
    End Function

    Private Function HR_UploadStaffDoc_Internal(ByVal AuditDescription As String, ByVal Client As String, ByVal StaffId As Long, ByVal Name As String, ByVal Category As String, ByVal Comment As String, ByVal OnboardingWFDetails As String, ByVal Bytes() As Byte, ByRef Callback As Progress, ByRef outS3GUID As String, ByRef outError As String) As Boolean
        Dim Extra As New HR_StaffDoc_Extra
        Extra.Name = Name
        Extra.Category = Category
        Extra.Comment = Comment
        Extra.OnboardingWFDetails = OnboardingWFDetails
        Dim Version As String = ""
        ' Employee documents pass an empty file name. Their name, category, comment and onboarding
        ' details travel in Extra and are given to both the begin and end steps.
        If Not HR_BeginUploadFile_Internal(AuditDescription, Client, HRDocumentType_Internal.EMPLOYEE_DOCUMENT, StaffId, "", Extra, Bytes, Callback, Version, outError) Then Return False
        Return HR_EndUploadFile_Internal(AuditDescription, Client, Version, Extra, Callback, outS3GUID, outError)
    End Function
    Private Function HR_ReplaceStaffDocContent_Internal(ByVal AuditDescription As String, ByVal Client As String, ByVal StaffId As Long, ByVal S3GUIDToReplace As String, ByVal Bytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean
        Dim Extra As New HR_StaffDoc_Extra
        ' Only S3GUIDToReplace is set, so the name, category and comment fields of Extra stay at
        ' their defaults.
        Extra.S3GUIDToReplace = S3GUIDToReplace
        Dim Version As String = ""
        If Not HR_BeginUploadFile_Internal(AuditDescription, Client, HRDocumentType_Internal.EMPLOYEE_DOCUMENT, StaffId, "", Extra, Bytes, Callback, Version, outError) Then Return False
        Return HR_EndUploadFile_Internal(AuditDescription, Client, Version, Extra, Callback, "", outError)
    End Function

End Class
