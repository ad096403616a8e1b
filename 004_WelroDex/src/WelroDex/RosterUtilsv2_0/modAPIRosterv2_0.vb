' Wraps roster calls on the object in Request.CoreRef and offers two roster-cleanup helpers. Each
' private Fetch, Delete, Publish, Update or Replace function builds a new result object, passes
' the request's title and dates plus fields of that new result to one CoreRef method, and stores
' the call's return value in a single flag on the result. The caller gets back the result object,
' which is never the request it passed in. Published and
' KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudget walk a Roster's days by index, using the
' small Friend helpers at the end for counts, date comparison and casts.
Imports System.ServiceModel
Imports System.Xml.Serialization
Imports System.Math
Imports WelroDex.WLAPI_2_1_AuthToken
Imports WelroDex.ObsaTo

Namespace WelroDex.RosterUtilsv2_0
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

    Partial Public Module modAPIRosterv2_0

        ''' <summary>
        ''' Passes the title, the start date and the result's Audits and Text fields to
        ''' GetRosterAudit, and keeps its return value as IsEnabled.
        ''' </summary>
        Private Function FetchRosterAudit(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ProcessResult
            Dim Result As New ProcessResult
            Result.IsEnabled = Request.CoreRef.GetRosterAudit(Request.Title, Request.StartDate, Result.Audits, Result.Text)
            Return Result
        End Function

        ''' <summary>
        ''' Calls GetRosters with the title only and no dates, unlike FetchRosterList, which calls
        ''' the date-range overload.
        ''' </summary>
        Private Function FetchRosters(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ProcessResult
            Dim Result As New ProcessResult
            Result.IsEnabled = Request.CoreRef.GetRosters(Request.Title, Result.Rosters, Result.Text)
            Return Result
        End Function

        ''' <summary>
        ''' Same shape as FetchRosters, but it calls GetPublishedRosters.
        ''' </summary>
        Private Function FetchPublishedRosters(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ProcessResult
            Dim Result As New ProcessResult
            Result.IsEnabled = Request.CoreRef.GetPublishedRosters(Request.Title, Result.Rosters, Result.Text)
            Return Result
        End Function

        ''' <summary>
        ''' GetAuditDescription() is evaluated as the first argument, before DeleteRoster runs, so
        ''' every delete carries a fresh audit description. The call's return value lands in
        ''' IsActive.
        ''' </summary>
        Private Function DeleteRoster(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As DeleteResult
            Dim Result As New DeleteResult
            Result.IsActive = Request.CoreRef.DeleteRoster(GetAuditDescription(), Request.Title, Request.StartDate, Result.Name)
            Return Result
        End Function

        ''' <summary>
        ''' Same as DeleteRoster, but it targets the published copy through DeletePublishedRoster.
        ''' </summary>
        Private Function DeletePublishedRoster2(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As DeleteResult
            Dim Result As New DeleteResult
            Result.IsActive = Request.CoreRef.DeletePublishedRoster(GetAuditDescription(), Request.Title, Request.StartDate, Result.Name)
            Return Result
        End Function

        ''' <summary>
        ''' Uses the title/start/end overload of GetRosters, which fills both an original and a
        ''' target roster slot on the ReadResult.
        ''' </summary>
        Private Function FetchRosterList(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ReadResult
            Dim Result As New ReadResult
            Result.IsDirty = Request.CoreRef.GetRosters(Request.Title, Request.StartDate, Request.EndDate, Result.OriginalRoster, Result.TargetRoster, Result.Notes)
            Return Result
        End Function

        ''' <summary>
        ''' The published overload is given no OriginalRoster slot, so that field of the result
        ''' keeps its default.
        ''' </summary>
        Private Function FetchPublishedRosterList(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ReadResult
            Dim Result As New ReadResult
            Result.IsDirty = Request.CoreRef.GetPublishedRosters(Request.Title, Request.StartDate, Request.EndDate, Result.TargetRoster, Result.Notes)
            Return Result
        End Function

        ''' <summary>
        ''' Same argument layout as FetchRosterList, but it calls GetRostersPreSubmit.
        ''' </summary>
        Private Function FetchRostersPreSubmit(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ReadResult
            Dim Result As New ReadResult
            Result.IsDirty = Request.CoreRef.GetRostersPreSubmit(Request.Title, Request.StartDate, Request.EndDate, Result.OriginalRoster, Result.TargetRoster, Result.Notes)
            Return Result
        End Function

        ''' <summary>
        ''' Only shift data is requested here, into RosterShifts and Notes. No roster objects are
        ''' passed.
        ''' </summary>
        Private Function FetchRosterShiftsOnly(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ReadResult
            Dim Result As New ReadResult
            Result.IsDirty = Request.CoreRef.GetRosterShiftsOnly(Request.Title, Request.StartDate, Request.EndDate, Result.RosterShifts, Result.Notes)
            Return Result
        End Function

        ''' <summary>
        ''' Differs from FetchRosterShiftsOnly only in calling the For2Dates variant with the same
        ''' start and end dates.
        ''' </summary>
        Private Function FetchRosterShiftsForDates(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ReadResult
            Dim Result As New ReadResult
            Result.IsDirty = Request.CoreRef.GetRosterShiftsOnlyFor2Dates(Request.Title, Request.StartDate, Request.EndDate, Result.RosterShifts, Result.Notes)
            Return Result
        End Function

        ''' <summary>
        ''' Requests roster and timesheet shifts together into two separate result lists.
        ''' </summary>
        Private Function FetchRosterAndTimesheetShifts(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ReadResult
            Dim Result As New ReadResult
            Result.IsDirty = Request.CoreRef.GetRosterAndTimesheetShiftsOnly(Request.Title, Request.StartDate, Request.EndDate, Result.RosterShifts, Result.TimesheetShifts, Result.Notes)
            Return Result
        End Function

        ''' <summary>
        ''' For2Dates variant of FetchRosterAndTimesheetShifts, with identical arguments.
        ''' </summary>
        Private Function FetchRosterAndTimesheetShiftsForDates(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ReadResult
            Dim Result As New ReadResult
            Result.IsDirty = Request.CoreRef.GetRosterAndTimesheetShiftsOnlyFor2Dates(Request.Title, Request.StartDate, Request.EndDate, Result.RosterShifts, Result.TimesheetShifts, Result.Notes)
            Return Result
        End Function

        ''' <summary>
        ''' Adds a Timesheet slot alongside the original and target rosters.
        ''' </summary>
        Private Function FetchRostersAndTimesheets(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ReadResult
            Dim Result As New ReadResult
            Result.IsDirty = Request.CoreRef.GetRostersAndTimesheets(Request.Title, Request.StartDate, Request.EndDate, Result.OriginalRoster, Result.TargetRoster, Result.Timesheet, Result.Notes)
            Return Result
        End Function

        ''' <summary>
        ''' Adds a Staff slot alongside the original and target rosters.
        ''' </summary>
        Private Function FetchRostersAndStaff(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ReadResult
            Dim Result As New ReadResult
            Result.IsDirty = Request.CoreRef.GetRostersAndStaff(Request.Title, Request.StartDate, Request.EndDate, Result.OriginalRoster, Result.TargetRoster, Result.Staff, Result.Notes)
            Return Result
        End Function

        ''' <summary>
        ''' Like FetchRostersAndStaff, plus a Flags slot for submitted flags, which is filled
        ''' through GetRostersAndStaffAndSubmittedFlags.
        ''' </summary>
        Private Function FetchRostersAndStaffWithFlags(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As ReadResult
            Dim Result As New ReadResult
            Result.IsDirty = Request.CoreRef.GetRostersAndStaffAndSubmittedFlags(Request.Title, Request.StartDate, Request.EndDate, Result.OriginalRoster, Result.TargetRoster, Result.Staff, Result.Flags, Result.Notes)
            Return Result
        End Function

        ''' <summary>
        ''' Returns a new RosterRequest, not the input. PreviousRoster is copied onto it after the
        ''' call so the caller gets back the same roster reference it sent.
        ''' </summary>
        Private Function PublishRoster(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As RosterRequest
            Dim Result As New RosterRequest
            Result.IsFlagged = Request.CoreRef.PublishRoster(GetAuditDescription(), Request.Title, Request.StartDate, Request.PreviousRoster, Result.Label)
            Result.PreviousRoster = Request.PreviousRoster
            Return Result
        End Function

        Private Function UpdateRoster(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As RosterRequest
            Dim Result As New RosterRequest
            ' The request's own Refresher object is handed to UpdateRoster, so the refresh state
            ' is read from it after the call returns.
            Result.IsFlagged = Request.CoreRef.UpdateRoster(GetAuditDescription(), Request.Title, Request.StartDate, Request.Roster, Request.PreviousRoster, Request.Refresher, Result.Messages, Result.Label)
            ' Roster, PreviousRoster and the refresh outcome are copied to the result only when
            ' DoRefresh is set. Otherwise those fields stay as a new RosterRequest initialises
            ' them.
            If Request.Refresher.DoRefresh Then
                Result.Roster = Request.Roster
                Result.PreviousRoster = Request.PreviousRoster
                Result.Refresher.RefreshFailed = Request.Refresher.RefreshFailed
                Result.Refresher.FailReason = Request.Refresher.FailReason
            End If
            Return Result
        End Function

        Private Function ReplaceRoster(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Request As RosterRequest) As RosterRequest
            Dim Result As New RosterRequest
            ' A new LocalCopyRefresh(False) is passed instead of Request.Refresher, and NextRoster
            ' is sent rather than Roster. Only IsFlagged and Label come back.
            Result.IsFlagged = Request.CoreRef.ReplaceRoster(GetAuditDescription(), Request.Title, Request.StartDate, Request.NextRoster, New ObsaTo.Core.LocalCopyRefresh(False), Result.Label)
            Return Result
        End Function

        ''' <summary>
        ''' Returns False for Nothing. Otherwise it returns True as soon as any day is marked
        ''' Published; for example, with three days where only the second is published, it stops
        ''' after two checks.
        ''' </summary>
        Public Function Published(ByRef Roster As ObsaTo.Core.Roster) As Boolean
            If Roster Is Nothing Then
                Return False
            End If
            ' Days are reached through GetDayKey by position rather than by computing dates,
            ' unlike the cleanup routine below.
            For DayIndex As Integer = 0 To GetDayListCount(Roster.Days) - 1
                Dim DayKey As DateTime = GetDayKey(Roster.Days, DayIndex)
                If Roster.Days(DayKey).Published Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Each day is looked up as StartDate.AddDays(DayIndex), so the Days collection must hold a
        ''' key for every consecutive date from StartDate up to the count; a missing date fails the
        ''' lookup.
        ''' </summary>
        Public Sub KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudget(ByRef Roster As ObsaTo.Core.Roster)
            Dim Day As ObsaTo.Core.Roster.Day
            Dim AllSplitsEmpty As Boolean
            For DayIndex As Integer = 0 To GetDayListCount(Roster.Days) - 1
                Day = Roster.Days(Roster.StartDate.AddDays(DayIndex))
                ' Shifts and splits are walked from the last index down, so removing one by index
                ' never shifts an item that has not yet been visited.
                For ShiftIndex As Integer = GetShiftCount(Day.Shifts) - 1 To 0 Step -1
                    ' Splits are sorted by StartTime before any removal. The sort applies to every
                    ' shift, including budget shifts that are about to be removed.
                    Day.Shifts(ShiftIndex).Splits.Sort(Function(Split1 As ObsaTo.Core.Roster.Split, Split2 As ObsaTo.Core.Roster.Split) DateTime.Compare(Split1.StartTime, Split2.StartTime))
                    If Day.Shifts(ShiftIndex).AddedForBudget Then
                        ' The flag starts True and is cleared by any split that survives. A
                        ' budget-added shift with no splits at all, or with only removed ones such
                        ' as 09:00-09:00 and 10:00-09:30, is therefore deleted.
                        AllSplitsEmpty = True
                        For SplitIndex As Integer = GetSplitCount(Day.Shifts(ShiftIndex).Splits) - 1 To 0 Step -1
                            ' A split is removed when CompareDates(EndTime, StartTime) returns
                            ' zero or less.
                            If CompareDates(Day.Shifts(ShiftIndex).Splits(SplitIndex).EndTime, Day.Shifts(ShiftIndex).Splits(SplitIndex).StartTime) <= 0 Then
                                RemoveSplitAt(Day.Shifts(ShiftIndex).Splits, SplitIndex)
                            Else
                                AllSplitsEmpty = False
                            End If
                        Next
                        If AllSplitsEmpty Then
                            RemoveShiftAt(Day.Shifts, ShiftIndex)
                        End If
                    Else
                        ' Shifts not added for budget lose their bad splits but are kept, even if
                        ' that leaves them with no splits.
                        For SplitIndex As Integer = GetSplitCount(Day.Shifts(ShiftIndex).Splits) - 1 To 0 Step -1
                            If CompareDates(Day.Shifts(ShiftIndex).Splits(SplitIndex).EndTime, Day.Shifts(ShiftIndex).Splits(SplitIndex).StartTime) <= 0 Then
                                RemoveSplitAt(Day.Shifts(ShiftIndex).Splits, SplitIndex)
                            End If
                        Next
                    End If
                Next
                ' Day is cleared at the end of each pass; the next iteration reassigns it from the
                ' Days lookup.
                Day = Nothing
            Next
        End Sub

        ''' <summary>
        ''' Forwards to CompareDates on AvailabilityForm.
        ''' </summary>
        Friend Function CompareDates(ByVal first As Date, ByVal second As Date) As Integer
            Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
        End Function

        ''' <summary>
        ''' Forwards to GetDayListCount on frmSMSSend, whose result bounds both day loops in this
        ''' module.
        ''' </summary>
        Friend Function GetDayListCount(ByVal target As Object) As Integer
            Return Global.WelroDex.frmSMSSend.GetDayListCount(target)
        End Function

        ''' <summary>
        ''' DirectCast throws InvalidCastException unless target is an APIIDList(Of Shift); Nothing
        ''' casts to Nothing and then fails on Count.
        ''' </summary>
        Friend Function GetShiftCount(ByVal target As Object) As Integer
            Return DirectCast(target, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Shift)).Count
        End Function

        ''' <summary>
        ''' The parameters are typed Object, so a wrong target type only fails at run time in
        ''' DirectCast, and the value is assigned as Object.
        ''' </summary>
        Friend Sub SetDepartment(ByVal target As Object, ByVal value As Object)
            DirectCast(target, Roster2.RosterRecord).Department = value
        End Sub

        ''' <summary>
        ''' Same pattern as SetDepartment, writing RosterDate.
        ''' </summary>
        Friend Sub SetRosterDate(ByVal target As Object, ByVal value As Object)
            DirectCast(target, Roster2.RosterRecord).RosterDate = value
        End Sub

        ''' <summary>
        ''' Same pattern as SetDepartment, writing SiteCode.
        ''' </summary>
        Friend Sub SetSiteCode(ByVal target As Object, ByVal value As Object)
            DirectCast(target, Roster2.RosterRecord).SiteCode = value
        End Sub

        ''' <summary>
        ''' Split-list counterpart of GetShiftCount; it needs an APIIDList(Of Split) and fails the
        ''' same way on any other type or Nothing.
        ''' </summary>
        Friend Function GetSplitCount(ByVal target As Object) As Integer
            Return DirectCast(target, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)).Count
        End Function
    End Module

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
End Namespace
