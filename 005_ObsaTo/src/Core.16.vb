' Moves HR documents to and from the storage server in checksummed chunks, and wraps the task,
' template and timesheet calls of the same API. An upload is a three-step sequence:
' HR_BeginUploadFile_Internal opens the upload and gets an UploadId, sends every part with its
' number and MD5 checksum, and HR_EndUploadFile_Internal then closes that same id and reports
' 100%. A download makes a first request, reads the total size and the piece checksum from the
' response headers through FindHeader, then asks for further pieces by offset until the size is
' reached. Task and template updates send only the JSON diff between an untouched original copy
' and an edited copy, and can replace both copies with the server's read-back so later diffs start
' from matching objects. The FASTER flag chooses between getting both copies straight from
' SendAPIQuery and cloning one of them by a JSON round trip.
Imports Newtonsoft.Json

Partial Public Class Core

    ' UPLOAD ****************************************************************************************************
    ' Repeats CHUNK_SIZE_BYTES in Core.vb (lines 9-17).
#If False Then
    Private Const CHUNK_SIZE_BYTES As Integer = (1024 * 1024)
#End If


#Region "Documents - upload **********************************************************************************"
    ''' <summary>
    ''' Splits Bytes into CHUNK_SIZE_BYTES parts, announces the part count and how the document is
    ''' named in a BeginUpload query, then posts each part raw to HRStorageServer. Success leaves
    ''' outUploadId set, and the caller must pass it to HR_EndUploadFile_Internal to finish. The
    ''' first failing call stops the loop and returns False with outError from that call.
    ''' </summary>
    Private Function HR_BeginUploadFile_Internal(AuditDescription As String, Client As String, ByVal Type As HRDocumentType_Internal, ByVal DocumentId As Long, ByVal S3Filename As String, StaffDocExtra As HR_StaffDoc_Extra, ByVal Bytes() As Byte, ByRef Callback As Progress, ByRef outUploadId As String, ByRef outError As String) As Boolean

        Dim HowManyParts As Integer
        Dim j As Integer

        Dim RemainderLen As Integer
        Dim Result As UploadResponse
        Dim Query As Query
        Dim Stuff() As Byte
        Dim Response As String
        Dim Headers As List(Of String)
        Dim Requests As List(Of String)

        ' Worked example with a 1,048,576-byte chunk: 2,500,000 bytes gives quotient 2 and
        ' remainder 402,848, so three parts are sent, the last one 402,848 bytes long.
        RemainderLen = Bytes.Length Mod CHUNK_SIZE_BYTES

        HowManyParts = Bytes.Length \ CHUNK_SIZE_BYTES
        ' An empty array has quotient and remainder both zero, so it still counts as one part and
        ' a single empty part is sent.
        If RemainderLen > 0 OrElse HowManyParts = 0 Then
            HowManyParts += 1
        End If

        ' The part limit is checked before any server call, so an oversized file never begins an
        ' upload on the server.
        If HowManyParts > 8 Then
            outError = "Maximum size of file upload is 8MB"
            Return False
        End If

        Response = Nothing
        Result = Nothing

        Query = New Query("BeginUpload", DocumentId, "Type", Type.ToString, "TotalParts", HowManyParts, "UserType", mUserType.ToString)
        ' Three naming modes: with no staff-document extra the trimmed S3 filename is sent; with
        ' an extra but no GUID to replace its Name is sent; otherwise the GUID of the document
        ' being replaced is sent.
        If StaffDocExtra Is Nothing Then
            Query.Parameters.Add(New QueryParameter("Filename", S3Filename.Trim))
        ElseIf StaffDocExtra.S3GUIDToReplace = "" Then
            Query.Parameters.Add(New QueryParameter("Name", StaffDocExtra.Name))
        Else
            Query.Parameters.Add(New QueryParameter("ReplaceS3GUID", StaffDocExtra.S3GUIDToReplace))
        End If
        If Not SendAPIQuery(RequestType.POST, AuditDescription, Client, "HRStorage", Result, Query, outError) Then
            Return False
        End If

        ' An empty UploadId counts as failure, because every part header and the final EndUpload
        ' call depend on it.
        If Result.UploadId = "" Then
            outError = "No UploadId was returned"
            Return False
        End If

        ' The id is handed out before any part is sent, so the caller still holds it when a later
        ' part fails.
        outUploadId = Result.UploadId

        ' A single part sends the caller's own array; with several parts the first chunk is copied
        ' into a buffer of exactly CHUNK_SIZE_BYTES.
        If HowManyParts = 1 Then
            Stuff = Bytes
        Else
            ReDim Stuff(CHUNK_SIZE_BYTES - 1)
            System.Array.Copy(Bytes, 0, Stuff, 0, CHUNK_SIZE_BYTES)
        End If

        Response = ""
        Headers = New List(Of String)
        Headers.Add("UploadId: " + outUploadId)
        Headers.Add("UploadPartNo: 1")
        ' The checksum is computed over exactly the bytes of this part, so the server can check
        ' each part on its own.
        Headers.Add("UploadChecksum: " + CalcMD5Checksum(Stuff))
        Requests = Nothing
        If Not SendAPIRawQuery(Client, "HRStorageServer", "", Stuff, False, outError, Response, Headers, Requests) Then
            Return False
        End If

        ' Part 1 was sent before the loop, so it starts at 2; with only one part the loop body
        ' never runs.
        For j = 2 To HowManyParts
            Dim StartingPos As Integer
            Dim PctDone As Integer

            ' Progress is the share of parts already sent: with three parts, part 2 reports 33 and
            ' part 3 reports 67. No 100 is reported here; HR_EndUploadFile_Internal reports it.
            PctDone = CInt(((j - 1) / HowManyParts) * 100)
            If Callback IsNot Nothing Then Callback(PctDone)

            StartingPos = (j - 1) * CHUNK_SIZE_BYTES

            ' Only the final part is cut to the remainder; when the length is an exact multiple of
            ' the chunk size the last part is full size.
            If j = HowManyParts AndAlso RemainderLen > 0 Then
                'last part
                ReDim Stuff(RemainderLen - 1)
                System.Array.Copy(Bytes, StartingPos, Stuff, 0, RemainderLen)
            Else
                ReDim Stuff(CHUNK_SIZE_BYTES - 1)
                System.Array.Copy(Bytes, StartingPos, Stuff, 0, CHUNK_SIZE_BYTES)
            End If

            ' Each part gets a new header list so that part number and checksum match the bytes
            ' about to be sent.
            Headers = New List(Of String)
            Headers.Add("UploadId: " + outUploadId)
            Headers.Add("UploadPartNo: " + j.ToString)
            Headers.Add("UploadChecksum: " + CalcMD5Checksum(Stuff))
            If Not SendAPIRawQuery(Client, "HRStorageServer", "", Stuff, False, outError, Response, Headers, Requests) Then
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Closes the upload named by UploadId. For a new staff document (no GUID to replace) the name,
    ''' category, comment and onboarding details travel with this call; a replacement or a non-staff
    ''' document sends only the id and user type. The server's string reply goes into
    ''' outS3GUIDForStaffDoc, and the callback gets 100 only after that call succeeds.
    ''' </summary>
    Private Function HR_EndUploadFile_Internal(AuditDescription As String, Client As String, ByVal UploadId As String, StaffDocExtra As HR_StaffDoc_Extra, ByRef Callback As Progress, ByRef outS3GUIDForStaffDoc As String, ByRef outError As String) As Boolean

        Dim Query As Query

        Query = New Query("EndUpload", UploadId, "UserType", mUserType.ToString)
        If StaffDocExtra IsNot Nothing Then
            If StaffDocExtra.S3GUIDToReplace = "" Then
                Query.Parameters.Add(New QueryParameter("Name", StaffDocExtra.Name))
                Query.Parameters.Add(New QueryParameter("Category", StaffDocExtra.Category))
                Query.Parameters.Add(New QueryParameter("Comment", StaffDocExtra.Comment))
                Query.Parameters.Add(New QueryParameter("OnboardingWFDetails", StaffDocExtra.OnboardingWFDetails))
            End If
        End If

        If Not SendAPIQuery(RequestType.POST, AuditDescription, Client, "HRStorage", outS3GUIDForStaffDoc, Query, outError) Then
            Return False
        End If

        If Callback IsNot Nothing Then Callback(100)

        Return True

    End Function

    ''' <summary>
    ''' Finds the first header whose name matches Header without regard to case and is followed by a
    ''' colon. The value begins after the name, the colon and one more character, as in "Name:
    ''' value": for "FileBytes: 1234" that is 9 + 2 = 11 characters, leaving "1234".
    ''' </summary>
    Private Function FindHeader(InHeaders As List(Of String), Header As String, ByRef outValue As String) As Boolean
        Dim FindString As String
        Dim i As Integer

        FindString = Header.ToUpper + ":"
        For i = 0 To InHeaders.Count - 1
            If InHeaders(i).ToUpper.StartsWith(FindString) Then
                outValue = InHeaders(i).Substring(Header.Length + 2)
                Return True
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Returns the MD5 hash as uppercase hexadecimal with the dashes removed, 32 characters, the
    ''' form compared against the server's checksum header.
    ''' </summary>
    Private Function CalcMD5Checksum(Data As Byte()) As String
        Using md5Hash As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Return System.BitConverter.ToString(md5Hash.ComputeHash(Data)).Replace("-", "")
        End Using
    End Function

    ''' <summary>
    ''' The first request carries no offset and returns the first piece plus FileBytes (total size)
    ''' and FileChecksum (checksum of that piece) headers. Further requests pass the count of bytes
    ''' already held as Offset, check each piece's checksum and append it, until the total reaches
    ''' the announced size.
    ''' </summary>
    Private Function HR_DownloadFile_Internal(Client As String, ByVal Type As HRDocumentType_Internal, ByVal DocumentId As Long, ByVal S3Filename As String, ByRef outBytes() As Byte, ByRef Callback As Progress, ByRef outError As String) As Boolean
        Dim S3Checksum As String = ""
        Dim Response As String
        Dim Headers As List(Of String)
        Dim Query As Query
        Dim S3FileSize As String = ""
        Dim FileSize As Long
        Dim NewPart() As Byte

        Response = ""
        Headers = Nothing
        Query = New Query("Download", S3Filename, "Id", DocumentId, "Type", Type.ToString)
        ' On failure the raw response text itself becomes the error message.
        If Not Me.GetResponse(False, False, RequestType.GET, "HRStorageServer", Client, Query, Response, Headers, True, outBytes) Then
            Dim S() As String

            S = Response.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            outError = Response
            Return False
        End If

        ' The size header is required, because it alone decides when the loop stops.
        If Not Me.FindHeader(Headers, "FileBytes", S3FileSize) Then
            outError = "Unable to determine file size"
            Return False
        End If

        If Not Long.TryParse(S3FileSize, FileSize) Then
            outError = "Invalid file size '" + S3FileSize + "'"
            Return False
        End If

        ' The checksum covers only the bytes of this response, not the whole file.
        If Me.FindHeader(Headers, "FileChecksum", S3Checksum) Then
            If S3Checksum <> Me.CalcMD5Checksum(outBytes) Then
                outError = "Checksum did not match - please try again"
                Return False
            End If
        Else
            outError = "Unable to find Checksum"
            Return False
        End If

        While outBytes.Count < FileSize
            Dim PctDone As Integer

            ' Example: 1,048,576 bytes held of 2,500,000 gives 41.94, reported as 42.
            PctDone = CInt(outBytes.Count / FileSize * 100)
            If Callback IsNot Nothing Then Callback(PctDone)

            NewPart = Nothing
            ' Offset equals the bytes already received, so each request asks the server for the
            ' next unread piece.
            Query = New Query("Download", S3Filename, "Id", DocumentId, "Type", Type.ToString, "Offset", outBytes.Count)
            If Not Me.GetResponse(False, False, RequestType.GET, "HRStorageServer", Client, Query, Response, Headers, True, NewPart) Then
                Dim S() As String
                S = Response.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                outError = Response
                Return False
            End If

            If Me.FindHeader(Headers, "FileChecksum", S3Checksum) Then
                If S3Checksum <> Me.CalcMD5Checksum(NewPart) Then
                    outError = "Checksum did not match - please try again"
                    Return False
                End If
            Else
                outError = "Unable to find Checksum"
                Return False
            End If

            ' The array grows by the piece length and the piece goes into the new tail: holding
            ' 1,048,576 and receiving 1,048,576 more gives length 2,097,152, with the copy
            ' starting at index 1,048,576.
            ReDim Preserve outBytes(outBytes.Length + NewPart.Length - 1)
            System.Array.Copy(NewPart, 0, outBytes, outBytes.Length - NewPart.Length, NewPart.Length)
        End While

        ' The loop exits only once the count reaches or passes the size, so receiving more bytes
        ' than announced is reported as an error.
        If outBytes.Count > FileSize Then
            outError = "Received " + outBytes.Count.ToString + " bytes, but was expecting " + FileSize.ToString
            Return False
        ElseIf outBytes.Count = FileSize Then
            If Callback IsNot Nothing Then Callback(100)
            Return True
        Else
            outError = "Unexpected error - should never reach here"
            Return False
        End If

    End Function
#End Region

#Region "Tasks **********************************************************************************"
    ''' <summary>
    ''' The ForCompleted parameter is added only when True; otherwise the query carries no
    ''' parameters.
    ''' </summary>
    Function GetTaskList(ByVal Client As String, ByRef outTaskList As TaskList, ForCompleted As Boolean, ByRef outError As String) As Boolean
        Dim ThisQuery As Query

        ThisQuery = New Query()
        If ForCompleted Then ThisQuery.Parameters.Add(New QueryParameter("ForCompleted", "True"))
        Return Me.SendAPIQuery(RequestType.GET, "", Client, "Tasks", outTaskList, ThisQuery, outError)
    End Function

    ''' <summary>
    ''' Returns two copies of the same task: outOrigTask stays as the baseline for UpdateTask's diff
    ''' and outTaskToChange is the one to edit. Without FASTER the second copy is a JSON round trip
    ''' of the first, so editing it leaves the baseline unchanged.
    ''' </summary>
    Function GetTask(ByVal Client As String, ByVal TaskId As Long, ByRef outOrigTask As Task, ByRef outTaskToChange As Task, ByRef outError As String) As Boolean
        Dim Result As Boolean

        If FASTER Then
            Return Me.SendAPIQuery(Of Task)(RequestType.GET, "", Client, "Tasks", outOrigTask, outTaskToChange, New Query("Tasks", True, "Id", TaskId), outError)
        End If

        Result = Me.SendAPIQuery(Of Task)(RequestType.GET, "", Client, "Tasks", outOrigTask, New Query("Tasks", True, "Id", TaskId), outError)
        If Result Then
            outTaskToChange = JSONDeserialise(Of Task)(JSONSerialise(outOrigTask))
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Sends only the JSON diff between OrigTask and UpdatedTask. With DoRefresh set, the server
    ''' returns the stored task and both copies are replaced by it so that they match;
    ''' RefreshLocalCopies then reports whether that read-back failed. When
    ''' mbDoNotChangeDataOnServer is set it returns True without any call.
    ''' </summary>
    Function UpdateTask(ByVal AuditDescription As String, ByVal Client As String, ByRef OrigTask As Task, ByRef UpdatedTask As Task, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        Dim Update As String
        Dim Result As New Result(Of Task)
        Dim Query As Query
        Dim Success As Boolean

        'Note: If RefreshLocalCopies.DoRefresh = False : in this case, we still re-write the original task to reset the audit number
        '                                                ensuring that a subsequent (potentially incorrect) update returns not-modified

        If mbDoNotChangeDataOnServer Then Return True

        'Calculate just the changes
        Update = GetJSONDiff(Of Task)(OrigTask, UpdatedTask)

        ' An empty diff sends no update; with DoRefresh set both copies are still reloaded through
        ' GetTask.
        If Update.Replace(" ", "") = "{}" Then
            'Data hasn't changed, no need to update
            If RefreshLocalCopies.DoRefresh Then
                Return GetTask(Client, UpdatedTask.Mongo_Id, OrigTask, UpdatedTask, outError)
            Else
                Return True
            End If
        End If

        ' A missing original sends Id 0.
        Query = New Query("Tasks", True, "Update", Update, "Id", If(OrigTask Is Nothing, 0, OrigTask.Mongo_Id).ToString)
        If RefreshLocalCopies.DoRefresh Then Query.Parameters.Add(New QueryParameter("Refresh", "True"))
        Success = Me.SendAPIQuery(RequestType.POST, AuditDescription, Client, "Tasks", Result, Query, outError)

        ' Warnings are copied whether or not the update succeeded, and the list is always replaced
        ' by a new one.
        outWarnings = New List(Of String)
        For i As Integer = 0 To Result.Warnings.Count - 1
            outWarnings.Add(Result.Warnings(i))
        Next

        If Success AndAlso RefreshLocalCopies.DoRefresh Then
            If Not Result.ReadItemFailed Then
                If FASTER Then
                    OrigTask = Me.APIClone(Of Task)(Result.ReadItem, UpdatedTask)
                Else
                    OrigTask = JSONDeserialise(Of Task)(JSONSerialise(Result.ReadItem))
                    ' Each copy comes from its own round trip, so the two objects share no
                    ' references.
                    UpdatedTask = JSONDeserialise(Of Task)(JSONSerialise(Result.ReadItem))    'This is so that post-update, the Updated matches with the Orig
                End If
            End If
            ' The refresh outcome is recorded only when the update succeeded and a refresh was
            ' asked for.
            RefreshLocalCopies.RefreshFailed = Result.ReadItemFailed
            RefreshLocalCopies.FailReason = Result.ReadItemFailReason
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Posts only the task id; the server's string reply is discarded. MarkTaskIncomplete below
    ''' works the same way with the opposite action.
    ''' </summary>
    Function MarkTaskComplete(ByVal AuditDescription As String, ByVal Client As String, ByVal TaskId As Long, ByRef outError As String) As Boolean
        Dim Result As String = ""
        Dim Query As Query

        If mbDoNotChangeDataOnServer Then Return True

        Query = New Query("MarkComplete", TaskId)
        Return Me.SendAPIQuery(RequestType.POST, AuditDescription, Client, "Tasks", Result, Query, outError)
    End Function

    Function MarkTaskIncomplete(ByVal AuditDescription As String, ByVal Client As String, ByVal TaskId As Long, ByRef outError As String) As Boolean
        Dim Result As String = ""
        Dim Query As Query

        If mbDoNotChangeDataOnServer Then Return True

        Query = New Query("MarkIncomplete", TaskId)
        Return Me.SendAPIQuery(RequestType.POST, AuditDescription, Client, "Tasks", Result, Query, outError)
    End Function

    ''' <summary>
    ''' Diffs NewTask against a default Task, so only fields that differ from the defaults are sent.
    ''' The reply is converted to the new id with CLng, which throws if it is not numeric. When
    ''' mbDoNotChangeDataOnServer is set, outTaskId is left unchanged.
    ''' </summary>
    Function CreateTask(ByVal AuditDescription As String, ByVal Client As String, ByVal NewTask As Task, ByRef outTaskId As Long, ByRef outError As String) As Boolean
        Dim Insert As String
        Dim Result As String = ""
        Dim Query As Query

        If mbDoNotChangeDataOnServer Then Return True

        Insert = GetJSONDiff(Of Task)(New Task, NewTask)
        Query = New Query("Create", Insert)
        If Not Me.SendAPIQuery(RequestType.POST, AuditDescription, Client, "Tasks", Result, Query, outError) Then
            Return False
        End If

        outTaskId = CLng(Result)
        Return True

    End Function

    ''' <summary>
    ''' Uses the DELETE verb, with the task id as the only parameter.
    ''' </summary>
    Function DeleteTask(ByVal AuditDescription As String, ByVal Client As String, ByVal TaskId As Long, ByRef outError As String) As Boolean

        Dim Result As String = ""
        Dim Query As Query

        If mbDoNotChangeDataOnServer Then Return True

        Query = New Query("DeleteTask", TaskId)
        Return Me.SendAPIQuery(RequestType.DELETE, AuditDescription, Client, "Tasks", Result, Query, outError)

    End Function

#End Region

#Region "Templates **********************************************************************************"
    ''' <summary>
    ''' Asks the Templates endpoint for the audit list of the named template.
    ''' </summary>
    Function GetTemplateAudit(ByVal Client As String, ByVal Name As String, ByRef outAudit As AuditList, ByRef outError As String) As Boolean
        Return Me.SendAPIQuery(RequestType.GET, "", Client, "Templates", outAudit, New Query("Name", Name, "Get_Audit", "true"), outError)
    End Function
    ''' <summary>
    ''' Fetches every template at once, with no query parameters.
    ''' </summary>
    Function GetTemplates(ByVal Client As String, ByRef outResult As RosterList, ByRef outError As String) As Boolean

        Return Me.SendAPIQuery(RequestType.GET, "", Client, "Templates", outResult, New Query(), outError)

    End Function

    ''' <summary>
    ''' Reads the named template, re-dates it to StartDate..EndDate and fills in missing days. The
    ''' original copy is processed even when the read fails, while the editable copy is set only on
    ''' success. Without FASTER the clone is taken after that processing, so it carries the adjusted
    ''' dates.
    ''' </summary>
    Function GetTemplates(ByVal Client As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Name As String, ByRef outOrigTemplate As Roster, ByRef outTemplateToChange As Roster, ByRef outError As String) As Boolean

        Dim Result As Boolean

        If FASTER Then
            Result = Me.SendAPIQuery(Of Roster)(RequestType.GET, "", Client, "Templates", outOrigTemplate, outTemplateToChange, New Query("Name", Name), outError)
            outOrigTemplate = Me.UpdateDatesForTemplateOrRotationAfterMongoRead(outOrigTemplate, StartDate, EndDate)
            Me.CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigTemplate)
            If Result Then
                outTemplateToChange = Me.UpdateDatesForTemplateOrRotationAfterMongoRead(outTemplateToChange, StartDate, EndDate)
                Me.CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outTemplateToChange)
            End If
            Return Result
        End If

        Result = Me.SendAPIQuery(Of Roster)(RequestType.GET, "", Client, "Templates", outOrigTemplate, New Query("Name", Name), outError)
        outOrigTemplate = Me.UpdateDatesForTemplateOrRotationAfterMongoRead(outOrigTemplate, StartDate, EndDate)
        Me.CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigTemplate)
        If Result Then
            outTemplateToChange = Me.JSONDeserialise(Of Roster)(Me.JSONSerialise(outOrigTemplate))
        End If
        Return Result

    End Function


    Function UpdateTemplate(ByVal AuditDescription As String, ByVal Client As String, ByVal Name As String, ByRef OrigTemplate As Roster, ByRef UpdatedTemplate As Roster, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean

        Dim Update As String
        Dim Result As New Result(Of Roster)
        Dim Query As Query
        Dim Success As Boolean
        Dim TempTemplate As Roster
        Dim NewTemplate As Roster

        'Note: If RefreshLocalCopies.DoRefresh = False : in this case, we still re-write the original task to reset the audit number
        '                                                ensuring that a subsequent (potentially incorrect) update returns not-modified

        If mbDoNotChangeDataOnServer Then Return True

        ' The diff baseline is an empty Roster when there is no original, otherwise the original
        ' converted as it would be for writing.
        If OrigTemplate Is Nothing Then
            TempTemplate = New Roster
        Else
            TempTemplate = Me.UpdateDatesForTemplateOrRotationBeforeMongoWrite(OrigTemplate)
        End If
        ' The baseline's private start and end date fields are set by reflection to the same fixed
        ' date, so these fields always hold the same value in the baseline. Roster must have these
        ' private instance fields, or GetField returns Nothing and SetValue throws.
        Dim tField As Reflection.FieldInfo
        tField = GetType(Roster).GetField("mtStartDate", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        tField.SetValue(TempTemplate, New DateTime(2000, 1, 1))
        tField = GetType(Roster).GetField("mtEndDate", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        tField.SetValue(TempTemplate, New DateTime(2000, 1, 1))
        ' The edited template is converted the same way before writing, so both sides of the diff
        ' have the same form.
        NewTemplate = Me.UpdateDatesForTemplateOrRotationBeforeMongoWrite(UpdatedTemplate)

        'Calculate just the changes
        Update = GetJSONDiff(Of Roster)(TempTemplate, NewTemplate)

        If Update.Replace(" ", "") = "{}" Then
            'Data hasn't changed, no need to update
            If RefreshLocalCopies.DoRefresh Then
                ' The refreshed copies are read with the updated template's own start and end dates.
                Return GetTemplates(Client, UpdatedTemplate.StartDate, UpdatedTemplate.EndDate, Name, OrigTemplate, UpdatedTemplate, outError)
            Else
                Return True
            End If
        End If

        ' The update is keyed by template name, not by an id.
        Query = New Query("Name", Name, "Update", Update)
        If RefreshLocalCopies.DoRefresh Then Query.Parameters.Add(New QueryParameter("Refresh", "True"))
        Success = Me.SendAPIQuery(RequestType.POST, AuditDescription, Client, "Templates", Result, Query, outError)

        outWarnings = New List(Of String)
        For i As Integer = 0 To Result.Warnings.Count - 1
            outWarnings.Add(Result.Warnings(i))
        Next

        ' Both copies are rebuilt from the read-back with the caller's dates. OrigTemplate is
        ' built first, while UpdatedTemplate still holds the caller's dates; the later calls then
        ' use the dates of the re-dated UpdatedTemplate.
        If Success AndAlso RefreshLocalCopies.DoRefresh Then
            If Not Result.ReadItemFailed Then
                If FASTER Then
                    OrigTemplate = Me.UpdateDatesForTemplateOrRotationAfterMongoRead(Result.ReadItem, UpdatedTemplate.StartDate, UpdatedTemplate.EndDate)
                    CreateMissingDaysAndNullDepartmentInfo(UpdatedTemplate.StartDate, UpdatedTemplate.EndDate, OrigTemplate)

                    'This is so that the original and updated match:
                    UpdatedTemplate = Me.UpdateDatesForTemplateOrRotationAfterMongoRead(Result.ReadItem, UpdatedTemplate.StartDate, UpdatedTemplate.EndDate)
                    CreateMissingDaysAndNullDepartmentInfo(UpdatedTemplate.StartDate, UpdatedTemplate.EndDate, UpdatedTemplate)
                Else
                    OrigTemplate = Me.UpdateDatesForTemplateOrRotationAfterMongoRead(JSONDeserialise(Of Roster)(JSONSerialise(Result.ReadItem)), UpdatedTemplate.StartDate, UpdatedTemplate.EndDate)
                    CreateMissingDaysAndNullDepartmentInfo(UpdatedTemplate.StartDate, UpdatedTemplate.EndDate, OrigTemplate)

                    'This is so that the original and updated match:
                    UpdatedTemplate = Me.UpdateDatesForTemplateOrRotationAfterMongoRead(JSONDeserialise(Of Roster)(JSONSerialise(Result.ReadItem)), UpdatedTemplate.StartDate, UpdatedTemplate.EndDate)
                    CreateMissingDaysAndNullDepartmentInfo(UpdatedTemplate.StartDate, UpdatedTemplate.EndDate, UpdatedTemplate)
                End If
            End If
            RefreshLocalCopies.RefreshFailed = Result.ReadItemFailed
            RefreshLocalCopies.FailReason = Result.ReadItemFailReason
        End If
        Return Success

    End Function

    ''' <summary>
    ''' Deletes by name with the DELETE verb; the typed Result only receives the reply.
    ''' </summary>
    Function DeleteTemplate(ByVal AuditDescription As String, ByVal Client As String, ByVal Name As String, ByRef outError As String) As Boolean

        Dim Result As New Result(Of Roster)
        Dim Query As Query

        If mbDoNotChangeDataOnServer Then Return True

        Query = New Query("Name", Name)
        Return Me.SendAPIQuery(RequestType.DELETE, AuditDescription, Client, "Templates", Result, Query, outError)

    End Function

#End Region

#Region "Timesheet / Paysheet **********************************************************************************"
    ''' <summary>
    ''' The start date is sent as yyyy-MM-dd to key the audit lookup.
    ''' </summary>
    Function GetTimesheetAudit(ByVal Client As String, ByVal StartDate As Date, ByRef outAudit As AuditList, ByRef outError As String) As Boolean
        Return Me.SendAPIQuery(RequestType.GET, "", Client, "Timesheets", outAudit, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "Get_Audit", "true"), outError)
    End Function
    ''' <summary>
    ''' The first client becomes the request's client and every other one is appended to Param, each
    ''' preceded by a tab: for A, B, C the call goes out as A with Clients set to tab-B-tab-C. A
    ''' single client sends an empty Param; the list must not be empty, since Clients(0) is read.
    ''' </summary>
    Function CheckTimesheetStatus(ByVal Clients As List(Of String), ByVal Type As TimesheetType, ByVal EndDate As Date, ByRef outResult As TimesheetStatusList, ByRef outError As String) As Boolean
        Dim URL As String
        Dim Param As String
        Dim i As Integer

        URL = "Timesheets"
        If Type = TimesheetType.PAYROLL Then URL = "Paysheets"

        Param = ""
        For i = 1 To Clients.Count - 1
            Param = Param + vbTab + Clients(i)
        Next

        Return Me.SendAPIQuery(Of TimesheetStatusList)(RequestType.GET, "", Clients(0), URL, outResult, New Query("EndDate", Format(EndDate, "yyyy-MM-dd"), "Clients", Param), outError)

    End Function

    ''' <summary>
    ''' outExists is False when the returned audit string is "{}", and it is set whether or not the
    ''' read succeeded. Without FASTER the editable copy is a JSON round-trip clone made only on
    ''' success.
    ''' </summary>
    Function GetExistingTimesheet(ByVal Client As String, ByVal Type As TimesheetType, ByVal StartDate As Date, ByRef outOrigTimesheet As Timesheet, ByRef outTimesheetToChange As Timesheet, ByRef outExists As Boolean, ByRef outError As String) As Boolean
        Dim URL As String
        Dim Result As Boolean
        Dim Audit As String

        URL = "Timesheets"
        If Type = TimesheetType.PAYROLL Then URL = "Paysheets"
        Audit = ""
        If FASTER Then
            Result = Me.SendAPIQuery(Of Timesheet)(RequestType.GET, "", Client, URL, outOrigTimesheet, outTimesheetToChange, New Query("StartDate", Format(StartDate, "yyyy-MM-dd")), outError, Audit, Nothing)
            outExists = Audit <> "{}"
            Return Result
        End If

        Result = Me.SendAPIQuery(Of Timesheet)(RequestType.GET, "", Client, URL, outOrigTimesheet, New Query("StartDate", Format(StartDate, "yyyy-MM-dd")), outError, Audit, Nothing)

        If Result Then
            outTimesheetToChange = Me.JSONDeserialise(Of Timesheet)(Me.JSONSerialise(outOrigTimesheet))
        End If
        outExists = Audit <> "{}"
        Return Result

    End Function
#End Region

End Class
