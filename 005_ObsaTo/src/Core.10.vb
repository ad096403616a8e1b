' Wraps server requests for HR task libraries, task templates, task sets, leave, staff leave,
' lists, location options and location holidays, each sent through SendAPIQuery with a Query whose
' name/value pairs pick the operation. Most get methods fill two out parameters: an original copy
' and a second copy that the caller edits. The update methods take those two copies, send only the
' JSON difference between them, and can optionally replace both copies with the record the server
' sends back. Every method that writes returns True at once, without contacting the server, when
' mbDoNotChangeDataOnServer is set. Edits should therefore follow a get-then-update order so the
' two copies share a baseline.
Partial Public Class Core

#Region "Tasks"

    ' Task Library

    Public Function HR_UpdateTaskLibrary(AuditDescription As String, Client As String, ByRef OrigTaskLib As HRTaskLibrary, ByRef UpdatedTaskLib As HRTaskLibrary, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        ' The early True leaves every ByRef argument, including outWarnings and
        ' RefreshLocalCopies, exactly as the caller passed it.
        If mbDoNotChangeDataOnServer Then Return True

        Dim LibraryResult As New Result(Of HRTaskLibrary)
        ' The diff carries only what changed from the original to the updated copy, so both copies
        ' must describe the same record for the update to be meaningful.
        Dim sJSON As String = GetJSONDiff(OrigTaskLib, UpdatedTaskLib)
        ' Spaces are stripped before comparing, so a diff written as "{ }" also counts as no
        ' change.
        If sJSON.Replace(" ", "") = "{}" Then
            ' There may be changes to save, but we aren't checking for equality on complex object fields for now, 
            ' so all we know for sure is that they aren't saving a top-level change.
            If RefreshLocalCopies.DoRefresh Then
                ' With no top-level change there is nothing to post, but a requested refresh still
                ' re-reads the library by UpdatedTaskLib.Mongo_Id, passing both copies by
                ' reference. RefreshFailed and FailReason are not touched on this path, and
                ' outWarnings keeps the caller's value.
                Return HR_GetTaskLibrary(Client, UpdatedTaskLib.Mongo_Id, OrigTaskLib, UpdatedTaskLib, outError)
            Else
                Return True
            End If
        Else
            ' With no original the record id is sent as "0", because If yields 0 and ToString
            ' turns it into text.
            Dim params As New Query("Libraries", True, "Update", sJSON, "Id", (If(OrigTaskLib Is Nothing, 0, OrigTaskLib.Mongo_Id)).ToString)
            ' The Refresh parameter asks the server to return the saved record in the result's
            ' ReadItem, which the refresh step below reads.
            If RefreshLocalCopies.DoRefresh Then params.Parameters.Add(New QueryParameter("Refresh", "True"))
            Dim bSuccess As Boolean = _
                SendAPIQuery(RequestType.Post, AuditDescription, Client, "HRTasks", LibraryResult, params, outError)
            ' outWarnings is replaced by a new list on every posted update, even a failed one, so
            ' warnings from earlier calls never carry over.
            outWarnings = New List(Of String)
            For i As Integer = 0 To LibraryResult.Warnings.Count - 1
                outWarnings.Add(LibraryResult.Warnings.Item(i))
            Next
            ' The local copies are refreshed only when the post succeeded and a refresh was
            ' requested. On failure RefreshLocalCopies keeps its incoming values.
            If bSuccess AndAlso RefreshLocalCopies.DoRefresh Then
                If Not LibraryResult.ReadItemFailed Then
                    If FASTER Then
                        ' In this branch only OrigTaskLib is assigned here, and UpdatedTaskLib is
                        ' handed to APIClone alongside the returned item.
                        OrigTaskLib = APIClone(LibraryResult.ReadItem, UpdatedTaskLib)
                    Else
                        ' Each copy gets its own serialise/deserialise round trip, so the original
                        ' and the editable copy are built as separate objects from the returned
                        ' record.
                        OrigTaskLib = ObsaTo.Core.JSONDeserialise(Of HRTaskLibrary)(ObsaTo.Core.JSONSerialise(LibraryResult.ReadItem))
                        UpdatedTaskLib = ObsaTo.Core.JSONDeserialise(Of HRTaskLibrary)(ObsaTo.Core.JSONSerialise(LibraryResult.ReadItem))
                    End If
                End If
                ' These flags are written whenever a refresh was attempted, so a failed read is
                ' reported even though the post itself succeeded and bSuccess is returned as True.
                RefreshLocalCopies.RefreshFailed = LibraryResult.ReadItemFailed
                RefreshLocalCopies.FailReason = LibraryResult.ReadItemFailReason
            End If
            Return bSuccess
        End If
    End Function

    Public Function HR_DeleteTaskLibrary(AuditDescription As String, Client As String, TaskLibId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        ' A delete expects no result data, so an empty string is passed as the result target.
        Return SendAPIQuery(RequestType.Delete, AuditDescription, Client, "HRTasks", "", New Query("DELETE", TaskLibId), outError)
    End Function

    ' Task Template

    Public Function HR_GetTaskTemplates(Client As String, ByRef outTaskTemplates As HRTaskTemplateList, ByRef outError As String) As Boolean
        ' The Templates flag alone, with no Id, selects the whole template list.
        Return SendAPIQuery(RequestType.Get, "", Client, "HRTasks", outTaskTemplates, New Query("Templates", True), outError)
    End Function

    Public Function HR_GetTaskTemplate(Client As String, TaskTemplateId As Long, ByRef outTaskTemplate As HRTaskTemplate, ByRef outError As String) As Boolean
        ' Adding an Id beside the Templates flag narrows the request to one template.
        Return SendAPIQuery(RequestType.Get, "", Client, "HRTasks", outTaskTemplate, New Query("Templates", True, "Id", TaskTemplateId), outError)
    End Function

    Public Function HR_GetTaskTemplate(Client As String, TaskTemplateId As Long, ByRef outOrigTaskTemplate As HRTaskTemplate, ByRef outTaskTemplateToChange As HRTaskTemplate, ByRef outError As String) As Boolean
        ' When FASTER is set, the overload that fills both copies in one call is used. Otherwise
        ' the template is fetched once and the editable copy is built from its JSON, so later
        ' edits to it do not show up in the original.
        If FASTER Then
            Return SendAPIQuery(RequestType.Get, "", Client, "HRTasks", outOrigTaskTemplate, outTaskTemplateToChange, New Query("Templates", True, "Id", TaskTemplateId), outError)
        Else
            ' On failure outTaskTemplateToChange is left unchanged and only outError is
            ' meaningful.
            If SendAPIQuery(RequestType.Get, "", Client, "HRTasks", outOrigTaskTemplate, New Query("Templates", True, "Id", TaskTemplateId), outError) Then
                outTaskTemplateToChange = ObsaTo.Core.JSONDeserialise(Of HRTaskTemplate)(ObsaTo.Core.JSONSerialise(outOrigTaskTemplate))
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Function HR_UpdateTaskTemplate(AuditDescription As String, Client As String, ByRef OrigTaskTemplate As HRTaskTemplate, ByRef UpdatedTaskTemplate As HRTaskTemplate, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim TaskTemplateResult As New Result(Of HRTaskTemplate)
        Dim sJSON As String = GetJSONDiff(OrigTaskTemplate, UpdatedTaskTemplate)
        ' The rules for the task library update apply here too: spaces are stripped, and an empty
        ' diff means no top-level change was made.
        If sJSON.Replace(" ", "") = "{}" Then
            ' There may be changes to save, but we aren't checking for equality on complex object fields for now, 
            ' so all we know for sure is that they aren't saving a top-level change.
            If RefreshLocalCopies.DoRefresh Then
                ' This overload refills both template copies by reference from a fresh server
                ' read, so after it returns they match again.
                Return HR_GetTaskTemplate(Client, UpdatedTaskTemplate.Mongo_Id, OrigTaskTemplate, UpdatedTaskTemplate, outError)
            Else
                Return True
            End If
        Else
            ' A missing original yields an id of "0", as for libraries, while
            ' UpdateLocationOptions uses -1 in the same case.
            Dim params As New Query("Templates", True, "Update", sJSON, "Id", (If(OrigTaskTemplate Is Nothing, 0, OrigTaskTemplate.Mongo_Id)).ToString)
            If RefreshLocalCopies.DoRefresh Then params.Parameters.Add(New QueryParameter("Refresh", "True"))
            Dim bSuccess As Boolean = _
                SendAPIQuery(RequestType.Post, AuditDescription, Client, "HRTasks", TaskTemplateResult, params, outError)
            outWarnings = New List(Of String)
            For i As Integer = 0 To TaskTemplateResult.Warnings.Count - 1
                outWarnings.Add(TaskTemplateResult.Warnings.Item(i))
            Next
            ' RefreshFailed and FailReason are set only inside this branch, so a failed post
            ' leaves them as the caller passed them.
            If bSuccess AndAlso RefreshLocalCopies.DoRefresh Then
                If Not TaskTemplateResult.ReadItemFailed Then
                    If FASTER Then
                        OrigTaskTemplate = APIClone(TaskTemplateResult.ReadItem, UpdatedTaskTemplate)
                    Else
                        OrigTaskTemplate = ObsaTo.Core.JSONDeserialise(Of HRTaskTemplate)(ObsaTo.Core.JSONSerialise(TaskTemplateResult.ReadItem))
                        UpdatedTaskTemplate = ObsaTo.Core.JSONDeserialise(Of HRTaskTemplate)(ObsaTo.Core.JSONSerialise(TaskTemplateResult.ReadItem))
                    End If
                End If
                RefreshLocalCopies.RefreshFailed = TaskTemplateResult.ReadItemFailed
                RefreshLocalCopies.FailReason = TaskTemplateResult.ReadItemFailReason
            End If
            Return bSuccess
        End If
    End Function

    Public Function HR_CreateTaskTemplate(AuditDescription As String, Client As String, TaskLibraryId As Long, NewTaskTemplate As HRTaskTemplate, ByRef outTaskTemplateId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        ' Diffing against a freshly constructed HRTaskTemplate sends only the fields that differ
        ' from a default template, and LibraryId places the new template in its library.
        ' outTaskTemplateId stays unchanged when mbDoNotChangeDataOnServer short-circuits.
        Return SendAPIQuery(RequestType.Post, AuditDescription, Client, "HRTasks", outTaskTemplateId, New Query("Templates", True, "Create", GetJSONDiff(Of HRTaskTemplate)(New HRTaskTemplate, NewTaskTemplate), "LibraryId", TaskLibraryId), outError)
    End Function

    Public Function HR_DeleteTaskTemplate(AuditDescription As String, Client As String, TaskTemplateId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        ' The operation name DeleteTemplate, not DELETE, separates template deletion from library
        ' deletion on the same HRTasks endpoint.
        Return SendAPIQuery(RequestType.Delete, AuditDescription, Client, "HRTasks", "", New Query("DeleteTemplate", TaskTemplateId), outError)
    End Function

    ' Tasks Set
    Public Function HR_CreateTaskFromTemplate(AuditDescription As String, Client As String, TaskTemplateId As Long, ByRef outTaskSetId As Long, ByRef outError As String) As Boolean
        ' Returning True here leaves outTaskSetId unchanged, so callers cannot rely on it holding
        ' a new id.
        If mbDoNotChangeDataOnServer Then Return True
        Dim sTaskSetIdRaw As String = ""
        ' The reply is read as raw text because the new task set id comes back as a string.
        If SendAPIQuery(RequestType.Post, AuditDescription, Client, "HRTasks", sTaskSetIdRaw, New Query("Create", True, "Template", TaskTemplateId), outError) = False Then
            Return False
        Else
            ' The assignment converts the string reply to Long implicitly, so the reply must be
            ' numeric text or the conversion throws.
            outTaskSetId = sTaskSetIdRaw
            Return True
        End If
    End Function

#End Region

#Region "Leave"
    Public Function GetLeave(Client As String, ByRef outOrigLeave As LeaveList, ByRef outLeaveToChange As LeaveList, ByRef outError As String) As Boolean
        If FASTER Then
            ' An empty Query asks the Leave endpoint for its whole list. Both copies come from
            ' this one fetch.
            Return SendAPIQuery(RequestType.Get, "", Client, "Leave", outOrigLeave, outLeaveToChange, New Query(), outError)
        Else
            If SendAPIQuery(RequestType.Get, "", Client, "Leave", outOrigLeave, New Query(), outError) Then
                outLeaveToChange = ObsaTo.Core.JSONDeserialise(Of LeaveList)(ObsaTo.Core.JSONSerialise(outOrigLeave))
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Unlike the other updates, the copies are passed by value and there is no refresh option, so
    ''' the caller's copies are never replaced after saving.
    ''' </summary>
    Public Function UpdateLeave(AuditDescription As String, Client As String, OrigLeave As LeaveList, UpdatedLeave As LeaveList, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim LeaveResult As New Result(Of LeaveList)
        Dim sJSON As String = GetJSONDiff(OrigLeave, UpdatedLeave)
        ' For an empty diff True is returned without a request, and outWarnings keeps whatever the
        ' caller passed in.
        If sJSON.Replace(" ", "") = "{}" Then
            ' There may be changes to save, but we aren't checking for equality on complex object fields for now, 
            ' so all we know for sure is that they aren't saving a top-level change.
            Return True
        Else
            ' No record id is sent. The leave list is updated as a whole, identified only by
            ' Client.
            Dim params As New Query("Update", sJSON)
            Dim bSuccess As Boolean = _
                SendAPIQuery(RequestType.Post, AuditDescription, Client, "Leave", LeaveResult, params, outError)
            outWarnings = New List(Of String)
            For i As Integer = 0 To LeaveResult.Warnings.Count - 1
                outWarnings.Add(LeaveResult.Warnings.Item(i))
            Next
            Return bSuccess
        End If
    End Function
#End Region

#Region "Staff Att"

    Public Function GetStaffLeave(Client As String, StartDate As Date, EndDate As Date, ByRef outLeaveToChange As StaffLeaveList, ByRef outError As String) As Boolean
        ' Both dates are formatted as four-digit year, two-digit month and two-digit day joined by
        ' hyphens. The time part of each Date is dropped, so the range is sent as whole days.
        Return SendAPIQuery(RequestType.Get, "", Client, "Leave", outLeaveToChange, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError)
    End Function

#End Region

#Region "Lists"
    Public Function GetLists(Client As String, Rosters As Boolean, Rotations As Boolean, Templates As Boolean, Timesheets As Boolean, Paysheets As Boolean, ByRef outResult As Lists, ByRef outError As String) As Boolean
        ' Each flag that is True adds one parameter, so all False sends an empty Query, and the
        ' request then names no list type.
        Dim Params As New Query()
        If Rosters Then Params.Parameters.Add(New QueryParameter("Rosters", True))
        If Rotations Then Params.Parameters.Add(New QueryParameter("Rotations", True))
        If Templates Then Params.Parameters.Add(New QueryParameter("Templates", True))
        If Timesheets Then Params.Parameters.Add(New QueryParameter("Timesheets", True))
        If Paysheets Then Params.Parameters.Add(New QueryParameter("Paysheets", True))
        Return SendAPIQuery(RequestType.Get, "", Client, "Lists", outResult, Params, outError)
    End Function
#End Region

#Region "Locations"
    ''' <summary>
    ''' The Copy parameter passes CopyFromLocationId, which the other overload does not send.
    ''' </summary>
    Public Function CreateLocationOptions(Client As String, LocationName As String, CopyFromLocationId As Long, ByRef outLocationId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim sMongoId As String = ""
        ' The new id arrives as text and is converted to Long implicitly, but only on success. A
        ' failed call leaves outLocationId untouched.
        Dim bSuccess As Boolean = SendAPIQuery(RequestType.Post, "", Client, "LocOpts", sMongoId, New Query("Create", LocationName, "Copy", CopyFromLocationId), outError)
        If bSuccess Then
            outLocationId = sMongoId
        End If
        Return bSuccess
    End Function

    ''' <summary>
    ''' This overload differs from the one above only in sending no Copy parameter.
    ''' </summary>
    Public Function CreateLocationOptions(Client As String, LocationName As String, ByRef outLocationId As Long, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim sMongoId As String = ""
        Dim bSuccess As Boolean = SendAPIQuery(RequestType.Post, "", Client, "LocOpts", sMongoId, New Query("Create", LocationName), outError)
        If bSuccess Then
            outLocationId = sMongoId
        End If
        Return bSuccess
    End Function

    Public Function GetLocationOptions(Client As String, LocationId As Long, ByRef outOrigLocationOptions As LocationOptions, ByRef outLocationOptionsToChange As LocationOptions, ByRef outError As String) As Boolean
        ' Both copies are filled for an edit-then-UpdateLocationOptions cycle, using the same
        ' FASTER choice as the other paired getters.
        If FASTER Then
            Return SendAPIQuery(RequestType.Get, "", Client, "LocOpts", outOrigLocationOptions, outLocationOptionsToChange, New Query("LocationId", LocationId), outError)
        Else
            If SendAPIQuery(RequestType.Get, "", Client, "LocOpts", outOrigLocationOptions, New Query("LocationId", LocationId), outError) Then
                outLocationOptionsToChange = ObsaTo.Core.JSONDeserialise(Of LocationOptions)(ObsaTo.Core.JSONSerialise(outOrigLocationOptions))
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>Returns the first (lowest ID) LocationOptions record available in the database for the given client.</summary>
    Public Function GetFirstLocationOptionsAvailable(Client As String, ByRef outOrigLocationOptions As LocationOptions, ByRef outLocationOptionsToChange As LocationOptions, ByRef outError As String) As Boolean
        If FASTER Then
            ' GetFirstAvailable takes the place of a location id, so the caller does not need to
            ' know any id in advance.
            Return SendAPIQuery(RequestType.Get, "", Client, "LocOpts", outOrigLocationOptions, outLocationOptionsToChange, New Query("GetFirstAvailable", True), outError)
        Else
            If SendAPIQuery(RequestType.Get, "", Client, "LocOpts", outOrigLocationOptions, New Query("GetFirstAvailable", True), outError) Then
                outLocationOptionsToChange = ObsaTo.Core.JSONDeserialise(Of LocationOptions)(ObsaTo.Core.JSONSerialise(outOrigLocationOptions))
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' This overload returns a plain list for reading rather than an edit pair, limited to the
    ''' fields the caller names.
    ''' </summary>
    Public Function GetLocationOptions(Client As String, FieldNames As List(Of String), ByRef outLocationOptionsList As List(Of LocationOptions), ByRef outError As String) As Boolean
        Dim oResult As New ResultList(Of LocationOptions).ResultListItem
        Dim Fields As String = ""
        ' Names are joined with tabs and no trailing separator, so {"A", "B"} becomes "A" & vbTab
        ' & "B". An empty list sends an empty Fields value.
        For iFieldIdx As Integer = 0 To FieldNames.Count - 1
            Fields &= (If(iFieldIdx = 0, "", vbTab)) & FieldNames(iFieldIdx)
        Next
        Dim result As Boolean = SendAPIQuery(RequestType.Get, "", Client, "LocOpts", oResult, New Query("Fields", Fields), outError)
        ' outLocationOptionsList is assigned only on success, so on failure it keeps its prior
        ' value.
        If result Then
            outLocationOptionsList = oResult.Items
        End If
        Return result
    End Function

    Public Function GetNewLocationIdFromOldLocationId(Client As String, OldLocationId As Long, LocationName As String, ByRef outNewLocationId As Long, ByRef outError As String) As Boolean
        Dim oResult As New Result(Of Object)
        ' OldLocationId and LocationName go together in one Convert request, and only the id of
        ' the result is used.
        Dim result As Boolean = SendAPIQuery(RequestType.Get, "", Client, "LocOpts", oResult, New Query("Convert", OldLocationId, "Name", LocationName), outError)
        If result Then
            ' The new id is read from the result's MongoId property and not from any item, which
            ' is why the result type is Object.
            outNewLocationId = oResult.MongoId
        End If
        Return result
    End Function

    Public Function UpdateLocationOptions(AuditDescription As String, Client As String, OrigLocationOptions As LocationOptions, UpdatedLocationOptions As LocationOptions, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim oResult As New Result(Of LocationOptions)
        Dim sJSON As String = GetJSONDiff(OrigLocationOptions, UpdatedLocationOptions)
        ' Unlike the other updates, an empty diff returns True with no refresh, and there are no
        ' warnings to report.
        If sJSON.Replace(" ", "") = "{}" Then
            Return True
        Else
            ' With no original, -1 is sent as LocationId, where the task updates send 0.
            Dim nLocationId As Long = If(OrigLocationOptions Is Nothing, -1, OrigLocationOptions.Mongo_Id)
            Dim Params As New Query("Update", sJSON, "LocationId", nLocationId)
            Return SendAPIQuery(RequestType.Post, AuditDescription, Client, "LocOpts", oResult, Params, outError)
        End If
    End Function

    Public Function GetUsernamesForEmailAddresses(Client As String, LocationId As Long, ByRef outEmailAddressUsernameList As List(Of EmailAddressUsername), ByRef outError As String) As Boolean
        Dim oResult As EmailAddressUsernames = Nothing
        ' oResult starts as Nothing and is filled only by a successful call. Items is read only
        ' after success is known.
        Dim result As Boolean = SendAPIQuery(RequestType.Get, "", Client, "LocOpts", oResult, New Query("GetUsernames", LocationId), outError)
        If result Then
            outEmailAddressUsernameList = oResult.Items
        End If
        Return result
    End Function
#End Region

#Region "Location Holidays"
    Public Function GetLocHols(Client As String, ByRef outOrigLocHols As PubHols, ByRef outLocHolsToChange As PubHols, ByRef outError As String) As Boolean
        If FASTER Then
            ' An empty Query fetches the holiday set for the whole client, and the two copies
            ' later feed UpdateLocHols.
            Return SendAPIQuery(RequestType.Get, "", Client, "LocHols", outOrigLocHols, outLocHolsToChange, New Query(), outError)
        Else
            If SendAPIQuery(RequestType.Get, "", Client, "LocHols", outOrigLocHols, New Query(), outError) Then
                outLocHolsToChange = ObsaTo.Core.JSONDeserialise(Of PubHols)(ObsaTo.Core.JSONSerialise(outOrigLocHols))
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Function UpdateLocHols(AuditDescription As String, Client As String, ByRef OrigLocHols As PubHols, ByRef UpdatedLocHols As PubHols, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim PubHolsResult As New Result(Of PubHols)
        Dim sJSON As String = GetJSONDiff(OrigLocHols, UpdatedLocHols)
        ' The diff rules match the task updates: spaces are stripped and "{}" means no top-level
        ' change.
        If sJSON.Replace(" ", "") = "{}" Then
            ' There may be changes to save, but we aren't checking for equality on complex object fields for now, 
            ' so all we know for sure is that they aren't saving a top-level change.
            If RefreshLocalCopies.DoRefresh Then
                ' For a refresh with an empty diff, GetLocHols refills both copies by reference
                ' from a fresh read, so they match the server again. RefreshFailed stays untouched
                ' here.
                Return GetLocHols(Client, OrigLocHols, UpdatedLocHols, outError)
            Else
                Return True
            End If
        Else
            ' As with leave, no record id is sent, because the holiday set is identified only by
            ' Client.
            Dim params As New Query("Update", sJSON)
            If RefreshLocalCopies.DoRefresh Then params.Parameters.Add(New QueryParameter("Refresh", "True"))
            Dim bSuccess As Boolean = _
                SendAPIQuery(RequestType.Post, AuditDescription, Client, "LocHols", PubHolsResult, params, outError)
            outWarnings = New List(Of String)
            For i As Integer = 0 To PubHolsResult.Warnings.Count - 1
                outWarnings.Add(PubHolsResult.Warnings.Item(i))
            Next
            ' The refresh handling matches HR_UpdateTaskLibrary: the copies are replaced only when
            ' the returned item was read, and the failure flags are written whenever a refresh was
            ' attempted after a successful post.
            If bSuccess AndAlso RefreshLocalCopies.DoRefresh Then
                If Not PubHolsResult.ReadItemFailed Then
                    If FASTER Then
                        OrigLocHols = APIClone(PubHolsResult.ReadItem, UpdatedLocHols)
                    Else
                        OrigLocHols = ObsaTo.Core.JSONDeserialise(Of PubHols)(ObsaTo.Core.JSONSerialise(PubHolsResult.ReadItem))
                        UpdatedLocHols = ObsaTo.Core.JSONDeserialise(Of PubHols)(ObsaTo.Core.JSONSerialise(PubHolsResult.ReadItem))
                    End If
                End If
                RefreshLocalCopies.RefreshFailed = PubHolsResult.ReadItemFailed
                RefreshLocalCopies.FailReason = PubHolsResult.ReadItemFailReason
            End If
            Return bSuccess
        End If
    End Function
#End Region

End Class
