' Wraps the HR onboarding and org-chart endpoints of a remote API as Boolean-returning methods on
' the shared Core class, each building a Query of key/value parameters and passing it to
' SendAPIQuery with a resource name ("HROnboarding" or "HROrgCharts"). Results come back through
' ByRef out parameters, and failures through outError. Every create, update and delete method
' first checks mbDoNotChangeDataOnServer and reports success without a call when it is set.
' Updates follow a read-then-diff pattern: a Get overload returns an original and an editable
' copy, and the Update method sends only the JSON difference between them, optionally reloading
' both copies afterwards.
Imports System.Security
Imports System.Security.Cryptography
Imports System.Net

Imports Newtonsoft
Imports Newtonsoft.Json

Partial Public Class Core

#Region "HR - Onboarding"

    ''' <summary>
    ''' Deletes a template library by sending the library id under the "DELETECATEGORY" query key.
    ''' </summary>
    Public Function HR_DeleteOnboardingTemplateLibrary(AuditDescription As String, Client As String, ContractLibId As Int64, ByRef outError As String) As Boolean

        ' With this flag set, the method returns True without contacting the server and leaves
        ' outError untouched.
        If mbDoNotChangeDataOnServer Then Return True

        ' No data is read back, so an empty string is passed as the result target.
        Return SendAPIQuery(Of String)(RequestType.DELETE, AuditDescription, Client, "HROnboarding", "", New Query("DELETECATEGORY", ContractLibId), outError, "", Nothing, Nothing)
    End Function

    Public Function HR_GetOnboardingTemplates(Client As String, ByRef outOnboardingTemplates As HROnboardingTemplateList, ByRef outError As String) As Boolean

        ' The "Templates" flag selects the template endpoint rather than the workflow endpoint,
        ' which the workflow methods below reach without it.
        Return SendAPIQuery(Of HROnboardingTemplateList)(RequestType.GET, "", Client, "HROnboarding", outOnboardingTemplates, New Query("Templates", True), outError, "", Nothing, Nothing)
    End Function

    Public Function HR_GetOnboardingTemplate(Client As String, OnboardingTemplateId As Int64, ByRef outOnboardingTemplate As HROnboardingTemplate, ByRef outError As String) As Boolean

        Return SendAPIQuery(Of HROnboardingTemplate)(RequestType.GET, "", Client, "HROnboarding", outOnboardingTemplate, New Query("Templates", True, "Id", OnboardingTemplateId), outError, "", Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Returns two separate copies of one template: one kept as the baseline and one for the caller
    ''' to edit, which HR_UpdateOnboardingTemplate later compares.
    ''' </summary>
    Public Function HR_GetOnboardingTemplate(Client As String, OnboardingTemplateId As Int64, ByRef outOrigOnboardingTemplate As HROnboardingTemplate, ByRef outOnboardingTemplateToChange As HROnboardingTemplate, ByRef outError As String) As Boolean

        If FASTER Then
            'NOTE: Use this API call ONLY if you will not be changing the outOrigOnboardingTemplate values as it is passed ByRef to save time.

            Return SendAPIQuery(Of HROnboardingTemplate)(RequestType.GET, "", Client, "HROnboarding", outOrigOnboardingTemplate, outOnboardingTemplateToChange, New Query("Templates", True, "Id", OnboardingTemplateId), outError, "", Nothing)
        End If

        ' Without FASTER, only the original is fetched from the server; the editable copy is made
        ' locally below.
        Dim bReturn As Boolean = SendAPIQuery(Of HROnboardingTemplate)(RequestType.GET, "", Client, "HROnboarding", outOrigOnboardingTemplate, New Query("Templates", True, "Id", OnboardingTemplateId), outError, "", Nothing, Nothing)

        ' Serialising and deserialising yields a new, independent object graph, so edits to the
        ' copy do not alter the original and the later diff can see them. On failure, the copy is
        ' left as it was.
        If bReturn Then outOnboardingTemplateToChange = JSONDeserialise(Of HROnboardingTemplate)(JSONSerialise(outOrigOnboardingTemplate))

        Return bReturn
    End Function

    ''' <summary>
    ''' Both templates and RefreshLocalCopies are ByRef because a refresh replaces the caller's
    ''' objects and records the outcome of the reload.
    ''' </summary>
    Public Function HR_UpdateOnboardingTemplate(AuditDescription As String, Client As String, ByRef OrigOnboardingTemplate As HROnboardingTemplate, ByRef UpdatedOnboardingTemplate As HROnboardingTemplate, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then Return True

        ' Created before the call, so the warnings loop below has an object to read even if
        ' SendAPIQuery does not fill it.
        Dim oReturn As New Result(Of HROnboardingTemplate)

        Dim sJSONDiff As String = GetJSONDiff(OrigOnboardingTemplate, UpdatedOnboardingTemplate)

        ' Spaces are stripped so that both "{}" and "{ }" count as no change.
        If sJSONDiff.Replace(" ", "") = "{}" Then
            'Nothing has changed, don't make the API call
            If RefreshLocalCopies.DoRefresh Then
                ' With no change to send, the refresh is done by re-reading the template, which
                ' overwrites both caller copies with the server's version.
                Return HR_GetOnboardingTemplate(Client, UpdatedOnboardingTemplate.Mongo_Id, OrigOnboardingTemplate, UpdatedOnboardingTemplate, outError)
            Else
                Return True
            End If
        End If

        ' The Id is taken from the original copy, falling back to 0 when that copy is Nothing.
        Dim oQuery As New Query("Templates", True, "Update", sJSONDiff, "Id", If(OrigOnboardingTemplate Is Nothing, 0, OrigOnboardingTemplate.Mongo_Id).ToString)

        ' Refresh asks the server to return the saved item in Result.ReadItem, which is used
        ' below.
        If RefreshLocalCopies.DoRefresh Then oQuery.Parameters.Add(New QueryParameter("Refresh", "True"))

        Dim bReturn As Boolean = SendAPIQuery(Of Result(Of HROnboardingTemplate))(RequestType.POST, AuditDescription, Client, "HROnboarding", oReturn, oQuery, outError, "", Nothing, Nothing)
        ' outWarnings is always replaced with a new list, even when the call fails.
        outWarnings = New List(Of String)
        For i As Integer = 0 To oReturn.Warnings.Count - 1
            outWarnings.Add(oReturn.Warnings.Item(i))
        Next

        If bReturn AndAlso RefreshLocalCopies.DoRefresh Then
            ' The local copies are replaced only when the server managed to read the item back;
            ' otherwise they keep their pre-update state.
            If Not oReturn.ReadItemFailed Then
                If FASTER Then
                    ' With FASTER, APIClone receives the returned item and the updated copy, and
                    ' its result becomes the new original.
                    OrigOnboardingTemplate = APIClone(oReturn.ReadItem, UpdatedOnboardingTemplate)
                Else
                    ' Each copy gets its own round trip, so the two stay independent for the next
                    ' diff.
                    OrigOnboardingTemplate = JSONDeserialise(Of HROnboardingTemplate)(JSONSerialise(oReturn.ReadItem))
                    UpdatedOnboardingTemplate = JSONDeserialise(Of HROnboardingTemplate)(JSONSerialise(oReturn.ReadItem))
                End If
            End If
            ' These are set whenever a refresh was requested and the POST succeeded, so callers
            ' check RefreshFailed rather than the return value to learn whether their copies were
            ' reloaded.
            RefreshLocalCopies.RefreshFailed = oReturn.ReadItemFailed
            RefreshLocalCopies.FailReason = oReturn.ReadItemFailReason
        End If

        Return bReturn
    End Function

    Public Function HR_CreateOnboardingTemplate(AuditDescription As String, Client As String, OnboardingLibraryId As Int64, NewOnboardingTemplate As HROnboardingTemplate, ByRef outOnboardingTemplateId As Long, ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then Return True

        ' Diffing against a freshly constructed template sends only the fields that differ from
        ' their defaults, and LibraryId places the new template in that library.
        Dim oQuery As New Query("Templates", True, "Create", GetJSONDiff(New HROnboardingTemplate, NewOnboardingTemplate), "LibraryId", OnboardingLibraryId)

        Return SendAPIQuery(Of Long)(RequestType.POST, AuditDescription, Client, "HROnboarding", outOnboardingTemplateId, oQuery, outError, "", Nothing, Nothing)
    End Function

    Public Function HR_DeleteOnboardingTemplate(AuditDescription As String, Client As String, OnboardingTemplateId As Int64, ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then Return True

        ' Uses the "DeleteTemplate" key, unlike the library delete above.
        Return SendAPIQuery(Of String)(RequestType.DELETE, AuditDescription, Client, "HROnboarding", "", New Query("DeleteTemplate", OnboardingTemplateId), outError, "", Nothing, Nothing)
    End Function

    Public Function HR_GetOnboardingWorkflows(Client As String, ByRef outOnboardingWorkflowStatusList As HROnboardingWorkflowStatusList, ByRef outError As String) As Boolean

        ' An empty Query requests the full workflow list.
        Return SendAPIQuery(Of HROnboardingWorkflowStatusList)(RequestType.GET, "", Client, "HROnboarding", outOnboardingWorkflowStatusList, New Query, outError, "", Nothing, Nothing)
    End Function

    Public Function HR_GetOnboardingWorkflow(Client As String, OnboardingWorkflowId As Int64, ByRef outOnboardingWorkflow As HROnboardingWorkflow, ByRef outError As String) As Boolean

        ' Passing "Id" without the "Templates" flag addresses a single workflow rather than a
        ' template.
        Return SendAPIQuery(Of HROnboardingWorkflow)(RequestType.GET, "", Client, "HROnboarding", outOnboardingWorkflow, New Query("Id", OnboardingWorkflowId), outError, "", Nothing, Nothing)
    End Function

    Public Function HR_GetOnboardingWorkflowStatus(Client As String, StaffId As Int64, UnfinalisedOnly As Boolean, ByRef outOnboardingWorkflowStatus As List(Of HROnboardingWorkflowSentStatus), ByRef outError As String) As Boolean

        Dim oQuery As New Query("Sent", StaffId)
        ' Without this flag, all sent workflows for the staff member are requested, finalised or
        ' not.
        If UnfinalisedOnly Then oQuery.Parameters.Add(New QueryParameter("Unfinalised", True))

        Dim outStatus As HROnboardingWorkflowStatusList = Nothing

        'Bug in first versions means this return a list of lists
        If Not SendAPIQuery(Of HROnboardingWorkflowStatusList)(RequestType.GET, "", Client, "HROnboarding", outStatus, oQuery, outError, "", Nothing, Nothing) Then Return False

        ' An empty response gives an empty list rather than Nothing. Otherwise only the Sent list
        ' of the first item is returned, and any later items are ignored.
        If outStatus.Items.Count = 0 Then
            outOnboardingWorkflowStatus = New List(Of HROnboardingWorkflowSentStatus)
        Else
            outOnboardingWorkflowStatus = outStatus.Items(0).Sent
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same result type as HR_GetOnboardingWorkflows, filtered by the "Unfinalised" flag.
    ''' </summary>
    Public Function HR_GetUnfinalisedOnboardingWorkflows(Client As String, ByRef outOnboardingWorkflowStatusList As HROnboardingWorkflowStatusList, ByRef outError As String) As Boolean

        Return SendAPIQuery(Of HROnboardingWorkflowStatusList)(RequestType.GET, "", Client, "HROnboarding", outOnboardingWorkflowStatusList, New Query("Unfinalised", True), outError, "", Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Always sends as the fixed client "webserver" with no audit description. Stage, completion
    ''' value, IP address and S3GUID travel as query parameters on the workflow id.
    ''' </summary>
    Public Function HR_WebServer_Only_MarkOnboardingWorkflowStageComplete(OnboardingWorkflowId As Int64, StageIndex As Integer, S3GUID As String, Complete As Boolean, IPAddress As String, ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then Return True

        Return SendAPIQuery(Of String)(RequestType.POST, "", "webserver", "HROnboarding", "", New Query("SetComplete", OnboardingWorkflowId, "Stage", StageIndex, "Value", Complete, "IPAddress", IPAddress, "S3GUID", S3GUID), outError, "", Nothing, Nothing)
    End Function

    Public Function HR_CreateOnboardingWorkflowFromTemplate(AuditDescription As String, Client As String, ForStaffId As Int64, OnboardingTemplateId As Int64, OverrideTitle As String, OverrideStages As List(Of HROnboardingWorkflowStage), ByRef outOnboardingWorkflowId As Long, ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then Return True

        ' Receives the raw response text, which holds the new workflow id.
        Dim sJSON As String = ""
        Dim oQuery As New Query("Create", True, "Template", OnboardingTemplateId, "StaffId", ForStaffId)
        ' An empty OverrideTitle is not sent at all, so the template's own title applies.
        If OverrideTitle <> "" Then oQuery.Parameters.Add(New QueryParameter("OverrideTitle", OverrideTitle))
        ' Builds a JSON array by hand. Two stages give "[{...},{...}]", and an empty list still
        ' sends "[]".
        Dim sOverrideStagesJSON As String = "["
        For i As Integer = 0 To OverrideStages.Count - 1
            If i > 0 Then sOverrideStagesJSON &= ","
            sOverrideStagesJSON &= JSONSerialise(OverrideStages(i))
        Next
        sOverrideStagesJSON &= "]"
        oQuery.Parameters.Add(New QueryParameter("OverrideStages", sOverrideStagesJSON))

        If Not SendAPIQuery(Of String)(RequestType.POST, AuditDescription, Client, "HROnboarding", sJSON, oQuery, outError, "", Nothing, Nothing) Then Return False

        ' The id comes back as text and is converted with CLng.
        outOnboardingWorkflowId = CLng(sJSON)

        Return True
    End Function

#End Region

#Region "HR - Org Chart"

    Public Function HR_GetDefaultOrgChart(Client As String, SiteGroupId As Int64, ByRef outAlreadyUsingOrgChartLibraries As Boolean, ByRef outOrgChartLibraryId As Long, ByRef outError As String) As Boolean

        ' The server returns a library id for the site group's default org chart.
        If Not SendAPIQuery(Of Long)(RequestType.GET, "", Client, "HROrgCharts", outOrgChartLibraryId, New Query("OrgCharts", True, "Default", SiteGroupId), outError, "", Nothing, Nothing) Then Return False

        ' The flag is derived from the id alone: 0 or a negative value sets it True, while an id
        ' such as 42 sets it False.
        outAlreadyUsingOrgChartLibraries = outOrgChartLibraryId < 1

        Return True
    End Function

    Public Function HR_GetOrgCharts(Client As String, ByRef outOrgChartLibs As HROrgChartList, ByRef outError As String) As Boolean

        Return SendAPIQuery(Of HROrgChartList)(RequestType.GET, "", Client, "HROrgCharts", outOrgChartLibs, New Query("OrgCharts", True), outError, "", Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Mirrors the onboarding template Get overload: an original plus an independent editable copy
    ''' for HR_UpdateOrgChart.
    ''' </summary>
    Public Function HR_GetOrgChart(Client As String, OrgChartId As Int64, ByRef outOrigOrgChart As HROrgChart, ByRef outOrgChartToChange As HROrgChart, ByRef outError As String) As Boolean

        If FASTER Then
            'NOTE: Use this API call ONLY if you will not be changing the outOrigOrgChart values as it is passed ByRef to save time.

            Return SendAPIQuery(Of HROrgChart)(RequestType.GET, "", Client, "HROrgCharts", outOrigOrgChart, outOrgChartToChange, New Query("OrgCharts", True, "Id", OrgChartId), outError, "", Nothing)
        End If

        Dim bReturn As Boolean = SendAPIQuery(Of HROrgChart)(RequestType.GET, "", Client, "HROrgCharts", outOrigOrgChart, New Query("OrgCharts", True, "Id", OrgChartId), outError, "", Nothing, Nothing)

        ' The JSON round trip makes the editable copy separate from the original; it is skipped if
        ' the read fails.
        If bReturn Then outOrgChartToChange = JSONDeserialise(Of HROrgChart)(JSONSerialise(outOrigOrgChart))

        Return bReturn
    End Function

    Public Function HR_GetOrgChartDetails(Client As String, OrgChartId As Int64, ByRef outOrgChartDetails As HROrgChartDetails, ByRef outError As String) As Boolean

        ' "Details" returns the chart's contents as HROrgChartDetails rather than the chart
        ' header.
        Return SendAPIQuery(Of HROrgChartDetails)(RequestType.GET, "", Client, "HROrgCharts", outOrgChartDetails, New Query("OrgCharts", True, "Id", OrgChartId, "Details", True), outError, "", Nothing, Nothing)
    End Function

    Public Function HR_CreateOrgChart(AuditDescription As String, Client As String, NewOrgChart As HROrgChart, ByRef outOrgChartId As Long, ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then Return True

        ' This check runs only after the no-change flag, so in that mode even a nameless chart
        ' reports success.
        If NewOrgChart.Name = "" Then
            outError = "Name required for new Org Chart"
            Return False
        End If

        ' Only fields that differ from a default HROrgChart are sent.
        Dim oQuery As New Query("OrgCharts", True, "Create", GetJSONDiff(New HROrgChart, NewOrgChart))

        Return SendAPIQuery(Of Long)(RequestType.POST, AuditDescription, Client, "HROrgCharts", outOrgChartId, oQuery, outError, "", Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Same diff, skip and refresh flow as HR_UpdateOnboardingTemplate, against the "OrgCharts"
    ''' endpoint.
    ''' </summary>
    Public Function HR_UpdateOrgChart(AuditDescription As String, Client As String, ByRef OrigOrgChart As HROrgChart, ByRef UpdatedOrgChart As HROrgChart, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then Return True

        Dim oReturn As New Result(Of HROrgChart)

        Dim sJSONDiff As String = GetJSONDiff(OrigOrgChart, UpdatedOrgChart)

        ' An empty diff, with or without spaces, skips the POST.
        If sJSONDiff.Replace(" ", "") = "{}" Then
            'Nothing has changed, don't make the API call
            If RefreshLocalCopies.DoRefresh Then
                ' Re-reads the chart into both ByRef copies when a refresh was asked for.
                Return HR_GetOrgChart(Client, UpdatedOrgChart.Mongo_Id, OrigOrgChart, UpdatedOrgChart, outError)
            Else
                Return True
            End If
        End If

        ' Falls back to Id 0 when the original copy is Nothing.
        Dim oQuery As New Query("OrgCharts", True, "Update", sJSONDiff, "Id", If(OrigOrgChart Is Nothing, 0, OrigOrgChart.Mongo_Id).ToString)

        If RefreshLocalCopies.DoRefresh Then oQuery.Parameters.Add(New QueryParameter("Refresh", "True"))

        Dim bReturn As Boolean = SendAPIQuery(Of Result(Of HROrgChart))(RequestType.POST, AuditDescription, Client, "HROrgCharts", oReturn, oQuery, outError, "", Nothing, Nothing)
        outWarnings = New List(Of String)
        ' Warnings are copied even when the call returns False.
        For i As Integer = 0 To oReturn.Warnings.Count - 1
            outWarnings.Add(oReturn.Warnings.Item(i))
        Next

        If bReturn AndAlso RefreshLocalCopies.DoRefresh Then
            ' The copies are replaced only if the server read back the saved chart.
            If Not oReturn.ReadItemFailed Then
                If FASTER Then
                    OrigOrgChart = APIClone(oReturn.ReadItem, UpdatedOrgChart)
                Else
                    OrigOrgChart = JSONDeserialise(Of HROrgChart)(JSONSerialise(oReturn.ReadItem))
                    UpdatedOrgChart = JSONDeserialise(Of HROrgChart)(JSONSerialise(oReturn.ReadItem))
                End If
            End If
            ' This records the outcome of the reload, separate from the update's own return value.
            RefreshLocalCopies.RefreshFailed = oReturn.ReadItemFailed
            RefreshLocalCopies.FailReason = oReturn.ReadItemFailReason
        End If

        Return bReturn
    End Function

    Public Function HR_DeleteOrgChart(AuditDescription As String, Client As String, OrgChartId As Int64, ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then Return True

        ' Sends the "DeleteOrgChart" key with the chart id.
        Return SendAPIQuery(Of String)(RequestType.DELETE, AuditDescription, Client, "HROrgCharts", "", New Query("DeleteOrgChart", OrgChartId), outError, "", Nothing, Nothing)
    End Function

    Public Function HR_GetOrgChartEntry(Client As String, OrgChartEntryId As Int64, ByRef outOrigOrgChartEntry As HROrgChartEntry, ByRef outOrgChartEntryToChange As HROrgChartEntry, ByRef outError As String) As Boolean

        If FASTER Then
            'NOTE: Use this API call ONLY if you will not be changing the outOrigOrgChartEntry values as it is passed ByRef to save time.

            Return SendAPIQuery(Of HROrgChartEntry)(RequestType.GET, "", Client, "HROrgCharts", outOrigOrgChartEntry, outOrgChartEntryToChange, New Query("OrgChartEntries", True, "Id", OrgChartEntryId), outError, "", Nothing)
        End If

        ' The "OrgChartEntries" flag targets a single entry within the org-chart resource.
        Dim bReturn As Boolean = SendAPIQuery(Of HROrgChartEntry)(RequestType.GET, "", Client, "HROrgCharts", outOrigOrgChartEntry, New Query("OrgChartEntries", True, "Id", OrgChartEntryId), outError, "", Nothing, Nothing)

        ' Produces an independent editable copy of the entry, as the other Get overloads do.
        If bReturn Then outOrgChartEntryToChange = JSONDeserialise(Of HROrgChartEntry)(JSONSerialise(outOrigOrgChartEntry))

        Return bReturn
    End Function

    Public Function HR_CreateOrgChartEntry(AuditDescription As String, Client As String, OrgChartId As Int64, NewOrgChartEntry As HROrgChartEntry, ByRef outOrgChartEntryId As Long, ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then Return True

        ' At least one of FirstName, Surname or Position must be non-blank after trimming. For
        ' example, FirstName "  ", Surname "" and Position "Manager" passes, but all-blank values
        ' fail before any call.
        If NewOrgChartEntry.FirstName.Trim = "" AndAlso NewOrgChartEntry.Surname.Trim = "" AndAlso NewOrgChartEntry.Position.Trim = "" Then
            outError = "Name or Position is required for new Org Chart Entry"
            Return False
        End If

        ' OrgChartId attaches the new entry to its chart, and only non-default fields are sent.
        Dim oQuery As New Query("OrgChartEntries", True, "Create", GetJSONDiff(New HROrgChartEntry, NewOrgChartEntry), "OrgChartId", OrgChartId)

        Return SendAPIQuery(Of Long)(RequestType.POST, AuditDescription, Client, "HROrgCharts", outOrgChartEntryId, oQuery, outError, "", Nothing, Nothing)
    End Function

    Public Function HR_CreateOrgChartEntries(AuditDescription As String, Client As String, OrgChartId As Int64, NewOrgChartEntries As HROrgChartDetails, ByRef outOrgChartEntryId As Long, ByRef outError As String) As Boolean

        If mbDoNotChangeDataOnServer Then Return True

        ' An empty batch is rejected locally before the size check.
        If NewOrgChartEntries.Items.Count = 0 Then
            outError = "Name required for new Org Chart Entry"
            Return False
        End If

        'There is a size limit, but this very roughly guesses at it
        If GetJSONDiff(New HROrgChartDetails, NewOrgChartEntries).Length > 15000000 Then
            outError = "Too many entries at once"
            Return False
        End If

        ' All entries go in one POST under "CreateEntries".
        Dim oQuery As New Query("OrgChartEntries", True, "CreateEntries", GetJSONDiff(New HROrgChartDetails, NewOrgChartEntries), "OrgChartId", OrgChartId)

        ' The single Long the server returns is placed in outOrgChartEntryId.
        Return SendAPIQuery(Of Long)(RequestType.POST, AuditDescription, Client, "HROrgCharts", outOrgChartEntryId, oQuery, outError, "", Nothing, Nothing)
    End Function

#End Region

End Class
