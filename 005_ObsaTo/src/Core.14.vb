' Fetches, publishes, deletes and updates a client's rosters through SendAPIQuery and
' SendAPIQueryFaster, then shapes each result before returning it. Every successful date-ranged
' read runs CreateMissingDaysAndNullDepartmentInfo over the requested range and writes that range
' into the private mtStartDate and mtEndDate fields by reflection. When a read also returns an
' editable copy, it comes from APIClone if FASTER is set, or from a JSONSerialise/JSONDeserialise
' round trip otherwise. Every write returns True without contacting the server while
' mbDoNotChangeDataOnServer is set. UpdateRoster sends only a JSON diff of the two rosters and, on
' request, replaces both caller copies with the roster the server reads back.
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Reflection

Partial Public Class Core

#Region "Extra Methods"

#Region "Rosters"

    ''' <summary>
    ''' Makes one Rosters request with TimesheetAlso set, so the roster and the timesheet arrive
    ''' together in a RosterWithExtras. Returns False, leaving the ByRef outputs unassigned,
    ''' whenever the query fails; outError then carries whatever the query call wrote.
    ''' </summary>
    Public Function GetRostersAndTimesheets(Client As String, StartDate As Date, EndDate As Date, ByRef outOrigRoster As Roster, ByRef outRosterToChange As Roster, ByRef outTimesheet As Timesheet, ByRef outError As String) As Boolean
        ' Container the query fills; its Roster and Timesheet members are copied out only after a
        ' successful call.
        Dim lResult As New RosterWithExtras
        ' FASTER only picks the transport and the way the editable copy is made; the query
        ' parameters and the post-processing are the same in both branches.
        If FASTER Then
            If SendAPIQueryFaster(0, "", Client, "Rosters", lResult,
            New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "TimesheetAlso", True),
            outError) Then

                outOrigRoster = lResult.Roster
                outTimesheet = lResult.Timesheet
                ' Runs on the original before the copy is taken, so the editable roster also has
                ' an entry for every date in the range.
                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRoster)
                ' The range is written straight into private fields, so renaming mtStartDate or
                ' mtEndDate in Roster or Timesheet makes GetField return Nothing and this call
                ' throw instead of failing to compile.
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, EndDate)
                GetType(Timesheet).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outTimesheet, StartDate)
                GetType(Timesheet).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outTimesheet, EndDate)
                ' The editable roster is a separate value from outOrigRoster, so later edits can
                ' be diffed against the untouched original, as UpdateRoster does with GetJSONDiff.
                outRosterToChange = APIClone(outOrigRoster)

                Return True
            Else
                Return False
            End If
        Else
            If SendAPIQuery(0, "", Client, "Rosters", lResult,
            New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "TimesheetAlso", True),
            outError) Then

                outOrigRoster = lResult.Roster
                outTimesheet = lResult.Timesheet
                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRoster)
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, EndDate)
                GetType(Timesheet).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outTimesheet, StartDate)
                GetType(Timesheet).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outTimesheet, EndDate)
                ' Serialising and then deserialising gives a new Roster object rather than a
                ' second reference to outOrigRoster.
                outRosterToChange = JSONDeserialise(Of Roster)(JSONSerialise(outOrigRoster))

                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Same flow as GetRostersAndTimesheets, but it asks for StaffAlso and returns the staff list
    ''' instead of a timesheet. Only the roster gets the reflected date range.
    ''' </summary>
    Public Function GetRostersAndStaff(Client As String, StartDate As Date, EndDate As Date, ByRef outOrigRoster As Roster, ByRef outRosterToChange As Roster, ByRef outStaff As StaffList, ByRef outError As String) As Boolean
        Dim lResult As New RosterWithExtras
        If FASTER Then
            If SendAPIQueryFaster(0, "", Client, "Rosters", lResult,
            New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "StaffAlso", True),
            outError) Then

                outOrigRoster = lResult.Roster
                outStaff = lResult.Staff
                ' The staff list is reordered in place by SortTerminatedLast before the caller
                ' sees it, in both branches.
                outStaff.SortTerminatedLast()
                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRoster)
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, EndDate)
                outRosterToChange = APIClone(outOrigRoster)
                Return True
            Else
                Return False
            End If
        Else
            If SendAPIQuery(0, "", Client, "Rosters", lResult,
            New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "StaffAlso", True),
            outError) Then

                outOrigRoster = lResult.Roster
                outStaff = lResult.Staff
                outStaff.SortTerminatedLast()
                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRoster)
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, EndDate)
                outRosterToChange = JSONDeserialise(Of Roster)(JSONSerialise(outOrigRoster))
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds SubmittedFlagsAlso to the staff request and passes lResult.IsSubmitted through
    ''' unchanged; the flag list is not realigned or checked against the staff list here.
    ''' </summary>
    Public Function GetRostersAndStaffAndSubmittedFlags(Client As String, StartDate As Date, EndDate As Date, ByRef outOrigRoster As Roster, ByRef outRosterToChange As Roster, ByRef outStaff As StaffList, ByRef outSubmittedFlags As List(Of Boolean), ByRef outError As String) As Boolean
        Dim lResult As New RosterWithExtras
        If FASTER Then
            If SendAPIQueryFaster(0, "", Client, "Rosters", lResult,
            New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "StaffAlso", True, "SubmittedFlagsAlso", True),
            outError) Then

                outOrigRoster = lResult.Roster
                outStaff = lResult.Staff
                outStaff.SortTerminatedLast()
                outSubmittedFlags = lResult.IsSubmitted
                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRoster)
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, EndDate)
                outRosterToChange = APIClone(outOrigRoster)
                Return True
            Else
                Return False
            End If
        Else
            If SendAPIQuery(0, "", Client, "Rosters", lResult,
            New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "StaffAlso", True, "SubmittedFlagsAlso", True),
            outError) Then

                outOrigRoster = lResult.Roster
                outStaff = lResult.Staff
                outStaff.SortTerminatedLast()
                outSubmittedFlags = lResult.IsSubmitted
                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRoster)
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, EndDate)
                outRosterToChange = JSONDeserialise(Of Roster)(JSONSerialise(outOrigRoster))
                Return True
            Else
                Return False
            End If
        End If
    End Function


    ''' <summary>
    ''' With an empty Query and no date range, no days are filled in and no range fields are set;
    ''' the RosterList is returned exactly as the query produced it.
    ''' </summary>
    Public Function GetRosters(Client As String, ByRef outResult As RosterList, ByRef outError As String) As Boolean
        Return SendAPIQuery(0, "", Client, "Rosters", outResult, New Query(), outError)
    End Function

    ''' <summary>
    ''' The Published filter is sent as the text "true", not as a Boolean as in the "Also"
    ''' parameters above.
    ''' </summary>
    Public Function GetPublishedRosters(Client As String, ByRef outResult As RosterList, ByRef outError As String) As Boolean
        Return SendAPIQuery(0, "", Client, "Rosters", outResult, New Query("Published", "true"), outError)
    End Function

    ''' <summary>
    ''' The parameters are sent as FromDate/ToDate rather than StartDate/EndDate, and the result is
    ''' a RosterList, so no day filling or range setting happens.
    ''' </summary>
    Public Function GetRosters(Client As String, FromStartDate As Date, ToStartDate As Date, ByRef outResult As RosterList, ByRef outError As String) As Boolean
        Return SendAPIQuery(0, "", Client, "Rosters", outResult, New Query("FromDate", Format(FromStartDate, "yyyy-MM-dd"), "ToDate", Format(ToStartDate, "yyyy-MM-dd")), outError)
    End Function

    ''' <summary>
    ''' When FASTER is set, the query call fills both ByRef rosters itself, so each one is filled in
    ''' and given the range separately. Otherwise only the original is fetched and the copy is made
    ''' afterwards.
    ''' </summary>
    Public Function GetRosters(Client As String, StartDate As Date, EndDate As Date, ByRef outOrigRoster As Roster, ByRef outRosterToChange As Roster, ByRef outError As String) As Boolean
        If FASTER Then
            If SendAPIQuery(0, "", Client, "Rosters", outOrigRoster, outRosterToChange, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError) Then
                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRoster)
                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outRosterToChange)
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, EndDate)
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outRosterToChange, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outRosterToChange, EndDate)

                Return True
            Else
                Return False
            End If
        Else
            ' This overload takes a single roster, so outRosterToChange stays untouched until the
            ' round trip below.
            If SendAPIQuery(0, "", Client, "Rosters", outOrigRoster, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError) Then

                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRoster)
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, EndDate)
                outRosterToChange = JSONDeserialise(Of Roster)(JSONSerialise(outOrigRoster))

                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Single published roster for a range; unlike the plain reads, no editable copy is produced.
    ''' </summary>
    Public Function GetPublishedRosters(Client As String, StartDate As Date, EndDate As Date, ByRef outResult As Roster, ByRef outError As String) As Boolean
        If SendAPIQuery(0, "", Client, "Rosters", outResult, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "Published", "true"), outError) Then
            CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outResult)
            GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outResult, StartDate)
            GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outResult, EndDate)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Narrows the published read to one StaffCode, which is passed as given, including when it is
    ''' empty.
    ''' </summary>
    Public Function GetPublishedRosters(Client As String, StartDate As Date, EndDate As Date, StaffCode As String, ByRef outResult As Roster, ByRef outError As String) As Boolean
        If SendAPIQuery(0, "", Client, "Rosters", outResult, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "StaffCode", StaffCode, "Published", "true"), outError) Then
            CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outResult)
            GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outResult, StartDate)
            GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outResult, EndDate)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The whole roster is serialised into the Publish parameter, and only StartDate locates it on
    ''' the server. The returned Result is discarded, and the ByRef Roster is never reassigned.
    ''' </summary>
    Public Function PublishRoster(AuditDescription As String, Client As String, StartDate As Date, ByRef Roster As Roster, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then
            Return True
        Else
            Dim lResult As New Result(Of Roster)
            ' The numeric first argument and the audit description differ from the read calls; the
            ' description is only sent on these write paths.
            Return SendAPIQuery(1, AuditDescription, Client, "Rosters", lResult, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "Publish", JSONSerialise(Roster)), outError)
        End If
    End Function

    ''' <summary>
    ''' Identified only by StartDate plus the Published flag; no end date is sent.
    ''' </summary>
    Public Function DeletePublishedRoster(AuditDescription As String, Client As String, StartDate As Date, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then
            Return True
        Else
            Dim lResult As New Result(Of Roster)
            Return SendAPIQuery(2, AuditDescription, Client, "Rosters", lResult, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "Published", "true"), outError)
        End If
    End Function

    ''' <summary>
    ''' Identical to the two-roster GetRosters except that PreSubmit "True" leads the parameter
    ''' list; both the FASTER and the fallback branches mirror that method.
    ''' </summary>
    Public Function GetRostersPreSubmit(Client As String, StartDate As Date, EndDate As Date, ByRef outOrigRoster As Roster, ByRef outRosterToChange As Roster, ByRef outError As String) As Boolean
        If FASTER Then
            If SendAPIQuery(0, "", Client, "Rosters", outOrigRoster, outRosterToChange, New Query("PreSubmit", "True", "StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError) Then
                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRoster)
                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outRosterToChange)
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, EndDate)
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outRosterToChange, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outRosterToChange, EndDate)

                Return True
            Else
                Return False
            End If
        Else
            If SendAPIQuery(0, "", Client, "Rosters", outOrigRoster, New Query("PreSubmit", "True", "StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError) Then

                CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outOrigRoster)
                GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, StartDate)
                GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outOrigRoster, EndDate)
                outRosterToChange = JSONDeserialise(Of Roster)(JSONSerialise(outOrigRoster))

                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Touches every calendar date from StartDate to EndDate inclusive, with the time of day
    ''' ignored. A start of Monday 10:00 and an end of Wednesday 09:00 visits Monday, Tuesday and
    ''' Wednesday, three passes. An end before the start runs no passes.
    ''' </summary>
    Private Sub CreateMissingDaysAndNullDepartmentInfo(StartDate As Date, EndDate As Date, ByRef inoutRoster As Roster)
        Dim lDate As Date

        ' Stripping the time first makes the comparison with EndDate.Date work on whole days, so a
        ' late start time cannot skip the last day.
        lDate = StartDate.Date
        Do While lDate <= EndDate.Date
            ' Assigning each entry back to itself invokes both the getter and the setter of the
            ' Days indexer for every date. What that creates or stores is decided by the Roster
            ' indexers, not here.
            inoutRoster.Days(lDate) = inoutRoster.Days(lDate)
            ' The same self-assignment is applied to the blank-keyed DepartmentInfo entry of each
            ' day.
            inoutRoster.Days(lDate).DepartmentInfo("") = inoutRoster.Days(lDate).DepartmentInfo("")

            lDate = lDate.AddDays(1)
        Loop

    End Sub

    ''' <summary>
    ''' Staff-filtered read with no editable copy, post-processed the same way as
    ''' GetPublishedRosters.
    ''' </summary>
    Public Function GetRosters(Client As String, StartDate As Date, EndDate As Date, StaffCode As String, ByRef outResult As Roster, ByRef outError As String) As Boolean
        If SendAPIQuery(0, "", Client, "Rosters", outResult, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "StaffCode", StaffCode), outError) Then
            CreateMissingDaysAndNullDepartmentInfo(StartDate, EndDate, outResult)
            GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outResult, StartDate)
            GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(outResult, EndDate)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True immediately while mbDoNotChangeDataOnServer is set, leaving outWarnings and
    ''' RefreshLocalCopies unassigned. On a refresh, both ByRef rosters are replaced and
    ''' RefreshLocalCopies reports whether the re-read worked. The return value reflects only
    ''' whether the update was sent.
    ''' </summary>
    Public Function UpdateRoster(AuditDescription As String, Client As String, StartDate As Date, ByRef OrigRoster As Roster, ByRef UpdatedRoster As Roster, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then
            Return True
        Else
            Dim lResult As New Result(Of Roster)
            ' Only the differences between the two rosters are sent, so OrigRoster must be the
            ' unchanged copy obtained with UpdatedRoster.
            Dim lJSONUpdate As String = GetJSONDiff(Of Roster)(OrigRoster, UpdatedRoster)
            Dim lQuery As Query
            Dim lReturnVal As Boolean
            Dim li As Integer

            ' Only spaces are removed before the comparison, so "{ }" counts as no change, but a
            ' diff containing tabs or newlines would be sent.
            If lJSONUpdate.Replace(" ", "") = "{}" Then
                ' With nothing to send, a requested refresh becomes a plain two-roster GetRosters
                ' call that overwrites both rosters. outWarnings is not assigned on this path, and
                ' RefreshLocalCopies.RefreshFailed is not set.
                Return If(RefreshLocalCopies.DoRefresh, GetRosters(Client, StartDate, UpdatedRoster.EndDate, OrigRoster, UpdatedRoster, outError), True)
            Else
                lQuery = New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(UpdatedRoster.EndDate, "yyyy-MM-dd"), "Update", lJSONUpdate)
                ' Refresh asks the server to return the updated roster in the same call, which
                ' ends up in lResult.ReadItem.
                If RefreshLocalCopies.DoRefresh Then lQuery.Parameters.Add(New QueryParameter("Refresh", "True"))
                lReturnVal = SendAPIQuery(1, AuditDescription, Client, "Rosters", lResult, lQuery, outError)
                ' Warnings are copied whether or not the send succeeded, replacing any list the
                ' caller passed in.
                outWarnings = New List(Of String)
                For li = 0 To lResult.Warnings.Count - 1
                    outWarnings.Add(lResult.Warnings(li))
                Next
                ' Refresh status is recorded only when the send succeeded, so after a failed send
                ' RefreshFailed and FailReason keep their previous values.
                If lReturnVal AndAlso RefreshLocalCopies.DoRefresh Then
                    ' When the re-read failed, both caller rosters stay as they were, and only the
                    ' flag and reason below report it.
                    If Not lResult.ReadItemFailed Then
                        GetType(Roster).GetField("mtStartDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(lResult.ReadItem, StartDate)
                        GetType(Roster).GetField("mtEndDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(lResult.ReadItem, UpdatedRoster.EndDate)
                        ' In the FASTER branch, OrigRoster comes from the two-argument APIClone,
                        ' which also receives UpdatedRoster. In the fallback branch, two separate
                        ' round trips give two independent objects.
                        If FASTER Then
                            OrigRoster = APIClone(lResult.ReadItem, UpdatedRoster)
                        Else
                            OrigRoster = JSONDeserialise(Of Roster)(JSONSerialise(lResult.ReadItem))
                            UpdatedRoster = JSONDeserialise(Of Roster)(JSONSerialise(lResult.ReadItem))
                        End If
                        ' The server copy is filled in the same way as a fresh read, so both
                        ' refreshed rosters have entries for every date up to
                        ' UpdatedRoster.EndDate.
                        CreateMissingDaysAndNullDepartmentInfo(StartDate, UpdatedRoster.EndDate, OrigRoster)
                        CreateMissingDaysAndNullDepartmentInfo(StartDate, UpdatedRoster.EndDate, UpdatedRoster)
                    End If
                    RefreshLocalCopies.RefreshFailed = lResult.ReadItemFailed
                    RefreshLocalCopies.FailReason = lResult.ReadItemFailReason
                End If
                Return lReturnVal
            End If
        End If
    End Function

#End Region

#End Region

End Class
