' Saves the leave dates edited on this form and reports the changes to the portal through
' modSportal.Send_UpdateLeaveRequestStatus before writing them. SaveInfo first matches each date
' in WeekendDates against LeaveDates by date and staff code, and sorts the results into two
' collections keyed by request id and then by date: RequestsToModify (dates dropped, or newly
' flagged for deletion) and NewLeaveList (dates whose description changed). With no
' PortalLeaveRequestId it sends one status update for each affected request, using a fixed note
' when the whole request is affected and a date summary with an hours total otherwise. With a
' PortalLeaveRequestId it instead summarises the staff member's leave from StartDate to EndDate
' for that one request. Finally it flags dates that have no shifts for deletion, saves, refreshes
' the roster, reloads the leave and sets DialogResult to OK.
Namespace WelroDex
    Partial Public Class frmLeaveSpecific
        Inherits System.Windows.Forms.Form

        Public Sub SaveInfo()

            ' OldLeaveDates3Dim holds the two lists in both orders, but only its first row is read
            ' below.
            Dim OldLeaveDates3Dim(,) As clsLeaveDates
            Dim LeaveListLoop As Integer
            Dim CurrentLeaveList As clsLeaveDates
            Dim CompareLeaveList As clsLeaveDates
            Dim NewReqId As Integer
            Dim MatchedReqId As Integer
            Dim LeaveDateLoop As Integer
            Dim CompareDateLoop As Integer
            Dim CurrentLeaveStartDate As clsLeaveDates.clsLeaveDate
            Dim CompareLeaveDate As clsLeaveDates.clsLeaveDate
            Dim WasFound As Boolean

            Dim LeaveReqLoop As Long
            Dim LeaveDatesForReq As List(Of clsLeaveDates.clsLeaveDate)
            Dim NotesForInitialDate As String
            Dim ChangedLeaveDates As List(Of clsLeaveDates.clsLeaveDate)
            Dim TotalDeviceMinutes As Integer
            Dim LeaveDateSet As String
            Dim LeaveDateCtr As Integer
            Dim DateCtr As Integer

            Dim LeaveRequestSplitDateOriginal As Long
            Dim LeaveRequestArray2Send As List(Of clsLeaveDates.clsLeaveDate)
            Dim DateCheckCtr As Integer
            Dim LeaveDatesToSend As List(Of clsLeaveDates.clsLeaveDate)
            Dim LeaveReqLoopCount As Integer
            Dim TotalRequestMinutes As Integer
            Dim NotesForLeaveRequest As String

            Dim TotalMinutes As Integer
            Dim LeaveDatesInPeriod As List(Of clsLeaveDates.clsLeaveDate)
            Dim LeaveDetails As String
            Dim LeaveDateIndex As Integer

            'create a list of the new batch of leave dates that we are about to send ....
            Dim NewLeaveList As SortedList(Of Long, SortedList(Of Date, clsLeaveDates.clsLeaveDate))
            ' The first entry stored for a date wins, because later duplicates are skipped by the
            ' ContainsKey checks, so each date appears at most once per request.
            Dim RequestsToModify As SortedList(Of Long, SortedList(Of Date, clsLeaveDates.clsLeaveDate))

            NewLeaveList = New SortedList(Of Long, SortedList(Of Date, clsLeaveDates.clsLeaveDate))
            RequestsToModify = New SortedList(Of Long, SortedList(Of Date, clsLeaveDates.clsLeaveDate))

            ' When the two lists are Equal, both collections stay empty and no per-request update
            ' is sent below; the portal branch still runs.
            If Not WeekendDates.Equals(LeaveDates) Then

                OldLeaveDates3Dim = New clsLeaveDates(1, 1) {{WeekendDates, LeaveDates},
                                                             {LeaveDates, WeekendDates}}   'this array of LDs contains the list of our current leave dates divided up into two lists

                ' Only row 0 is visited, so WeekendDates is always the list walked and LeaveDates
                ' the list searched, which makes the LeaveListLoop = 0 test below always true.
                For LeaveListLoop = 0 To 0
                    CurrentLeaveList = OldLeaveDates3Dim(LeaveListLoop, 0)
                    CompareLeaveList = OldLeaveDates3Dim(LeaveListLoop, 1)
                    NewReqId = 0
                    MatchedReqId = 0

                    ' NewReqId keeps the walked date's own request id, so an unmatched date can be
                    ' filed under it after the search.
                    For LeaveDateLoop = 0 To CurrentLeaveList.Count - 1
                        CurrentLeaveStartDate = CurrentLeaveList(LeaveDateLoop)
                        NewReqId = CInt(CurrentLeaveStartDate.ReqId)
                        WasFound = False

                        'look for the same date for the same staff member in the other list
                        For CompareDateLoop = 0 To CompareLeaveList.Count - 1
                            CompareLeaveDate = CompareLeaveList(CompareDateLoop)
                            ' A match needs both the same date and the same staff code; the
                            ' request id recorded is the one from LeaveDates, which may differ
                            ' from NewReqId.
                            If CompareLeaveDate.getDateOfLeave = CurrentLeaveStartDate.getDateOfLeave Then
                                If CompareLeaveDate.getStaffCode = CurrentLeaveStartDate.getStaffCode Then
                                    MatchedReqId = CInt(CompareLeaveDate.ReqId)
                                    WasFound = True
                                    ' Only a match that is not Equal ends the search; an Equal
                                    ' match still sets WasFound, and scanning carries on through
                                    ' the rest of LeaveDates.
                                    If Not CompareLeaveDate.Equals(CurrentLeaveStartDate) Then
                                        If LeaveListLoop = 0 Then
                                            ' A date that LeaveDates now flags for deletion, but
                                            ' WeekendDates did not, is treated as a removal and
                                            ' stored as the LeaveDates copy under the matched
                                            ' request id.
                                            If CompareLeaveDate.DeleteThisDate AndAlso Not CurrentLeaveStartDate.DeleteThisDate Then
                                                If Not RequestsToModify.ContainsKey(MatchedReqId) Then
                                                    RequestsToModify.Add(MatchedReqId, New SortedList(Of Date, clsLeaveDates.clsLeaveDate))
                                                End If
                                                If Not RequestsToModify(MatchedReqId).ContainsKey(CurrentLeaveStartDate.getDateOfLeave) Then
                                                    RequestsToModify(MatchedReqId).Add(CurrentLeaveStartDate.getDateOfLeave, CompareLeaveDate)
                                                End If
                                            ElseIf Not CompareLeaveDate.DeleteThisDate AndAlso DescribeLeaveDate(CompareLeaveDate) <> DescribeLeaveDate(CurrentLeaveStartDate) Then
                                                ' A live date whose DescribeLeaveDate text differs
                                                ' is recorded as changed, keeping the LeaveDates
                                                ' copy so the new details are the ones reported.
                                                If Not NewLeaveList.ContainsKey(MatchedReqId) Then
                                                    NewLeaveList.Add(MatchedReqId, New SortedList(Of Date, clsLeaveDates.clsLeaveDate))
                                                End If
                                                If Not NewLeaveList(MatchedReqId).ContainsKey(CompareLeaveDate.getDateOfLeave) Then
                                                    NewLeaveList(MatchedReqId).Add(CompareLeaveDate.getDateOfLeave, CompareLeaveDate)
                                                End If
                                            End If
                                        End If
                                        Exit For
                                    End If
                                End If
                            End If
                        Next

                        ' A date with no counterpart in LeaveDates was dropped, so it is filed
                        ' under its own request id, keeping the WeekendDates copy.
                        If Not WasFound Then
                            If Not RequestsToModify.ContainsKey(NewReqId) Then
                                RequestsToModify.Add(NewReqId, New SortedList(Of Date, clsLeaveDates.clsLeaveDate))
                            End If
                            If Not RequestsToModify(NewReqId).ContainsKey(CurrentLeaveStartDate.getDateOfLeave) Then
                                RequestsToModify(NewReqId).Add(CurrentLeaveStartDate.getDateOfLeave, CurrentLeaveStartDate)
                            End If
                        End If
                    Next
                Next

            End If

            ' Val gives 0 for an empty or non-numeric id, so this block and the one below are
            ' mutually exclusive; per-request updates are sent only when the form has no portal
            ' request id.
            If Val(PortalLeaveRequestId) = 0 Then

                'go through each of the requests that had dates removed
                For Each LeaveReqLoop In RequestsToModify.Keys

                    ' The request's full set of dates comes from the global store, so dates
                    ' outside this form's lists still count in the comparison below; a request
                    ' with no stored dates gets no update.
                    LeaveDatesForReq = _comodMain.gLeaveDates.getLeaveFromRequestId(LeaveReqLoop)

                    If LeaveDatesForReq.Count > 0 Then
                        ' If the request has as many stored dates as removal entries, e.g. 3 and
                        ' 3, the whole request is treated as removed and gets the fixed note; with
                        ' 3 dates and 1 removal it is rebuilt and summarised instead.
                        If LeaveDatesForReq.Count = RequestsToModify(LeaveReqLoop).Count Then
                            NotesForInitialDate = StringTable.StringTable.GetMessageText(774134)
                            ' Each request's send carries only its own note.
                            PayGroupName = StringTable.StringTable.GetMessageText(12150) & NotesForInitialDate & StringTable.StringTable.GetMessageText(774248) & Format(Now, StringTable.StringTable.GetMessageText(687582))
                            modSportal.Send_UpdateLeaveRequestStatus(Me, CInt(LeaveReqLoop), StringTable.StringTable.GetMessageText(23586), "", PayGroupName, False, Cloud.Session.modSession.DisableChangesToDataOnServer)
                        Else
                            ' Each stored date is replaced by its removal entry and then by its
                            ' changed entry, so the NewLeaveList version wins when a date is in
                            ' both.
                            For LeaveDateCtr = 0 To LeaveDatesForReq.Count - 1
                                If RequestsToModify(LeaveReqLoop).ContainsKey(LeaveDatesForReq(LeaveDateCtr).getDateOfLeave) Then
                                    LeaveDatesForReq(LeaveDateCtr) = RequestsToModify(LeaveReqLoop)(LeaveDatesForReq(LeaveDateCtr).getDateOfLeave)
                                End If
                                If NewLeaveList.ContainsKey(LeaveReqLoop) Then
                                    If NewLeaveList(LeaveReqLoop).ContainsKey(LeaveDatesForReq(LeaveDateCtr).getDateOfLeave) Then
                                        LeaveDatesForReq(LeaveDateCtr) = NewLeaveList(LeaveReqLoop)(LeaveDatesForReq(LeaveDateCtr).getDateOfLeave)
                                    End If
                                End If
                            Next

                            ' Changed dates come out in date order, because the inner SortedList
                            ' is keyed by date.
                            ChangedLeaveDates = New List(Of clsLeaveDates.clsLeaveDate)
                            If NewLeaveList.Count > 0 Then
                                If NewLeaveList.ContainsKey(LeaveReqLoop) Then
                                    For DateCtr = 0 To NewLeaveList(LeaveReqLoop).Count - 1
                                        ChangedLeaveDates.Add(NewLeaveList(LeaveReqLoop).Values(DateCtr))
                                    Next
                                    ' Removing the request here stops the second loop from sending
                                    ' it another update.
                                    NewLeaveList.Remove(LeaveReqLoop)
                                End If
                            End If

                            TotalDeviceMinutes = 0
                            ' TotalDeviceMinutes is reset to 0 before the call, and its value
                            ' afterwards is divided by 60 for the hours figure, e.g. 450 minutes
                            ' becomes 7.5.
                            LeaveDateSet = GetLeaveinfoString(LeaveDatesForReq, TotalDeviceMinutes, ChangedLeaveDates)
                            ' An empty summary means nothing is sent for this partly changed
                            ' request.
                            If LeaveDateSet <> "" Then
                                LeaveDateSet = StringTable.StringTable.GetMessageText(774318) & LeaveDateSet
                                LeaveDateSet = LeaveDateSet & StringTable.StringTable.GetMessageText(774456) & Format(TotalDeviceMinutes / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(242170)
                                PayGroupName = StringTable.StringTable.GetMessageText(12150) & LeaveDateSet & StringTable.StringTable.GetMessageText(774248) & Format(Now, StringTable.StringTable.GetMessageText(687582))
                                modSportal.Send_UpdateLeaveRequestStatus(Me, CInt(LeaveReqLoop), StringTable.StringTable.GetMessageText(23612), "", PayGroupName, False, Cloud.Session.modSession.DisableChangesToDataOnServer)
                            End If
                        End If
                    End If

                Next

                'now - submit the requests whose dates were changed
                For Each LeaveRequestSplitDateOriginal In NewLeaveList.Keys

                    ' Requests already rebuilt by the first loop were removed from NewLeaveList,
                    ' so this loop handles the remaining changed requests; one with no stored
                    ' dates is skipped.
                    LeaveRequestArray2Send = _comodMain.gLeaveDates.getLeaveFromRequestId(LeaveRequestSplitDateOriginal)

                    If LeaveRequestArray2Send.Count > 0 Then
                        ' The stored dates are overlaid by date with the changed ones, so the
                        ' summary reflects the edits.
                        For DateCheckCtr = 0 To LeaveRequestArray2Send.Count - 1
                            If NewLeaveList(LeaveRequestSplitDateOriginal).ContainsKey(LeaveRequestArray2Send(DateCheckCtr).getDateOfLeave) Then
                                LeaveRequestArray2Send(DateCheckCtr) = NewLeaveList(LeaveRequestSplitDateOriginal)(LeaveRequestArray2Send(DateCheckCtr).getDateOfLeave)
                            End If
                        Next

                        LeaveDatesToSend = New List(Of clsLeaveDates.clsLeaveDate)
                        For LeaveReqLoopCount = 0 To NewLeaveList(LeaveRequestSplitDateOriginal).Count - 1
                            LeaveDatesToSend.Add(NewLeaveList(LeaveRequestSplitDateOriginal).Values(LeaveReqLoopCount))
                        Next

                        TotalRequestMinutes = 0
                        NotesForLeaveRequest = GetLeaveinfoString(LeaveRequestArray2Send, TotalRequestMinutes, LeaveDatesToSend)
                        ' With a summary, the request gets the changed status plus the hours
                        ' total; with none, it falls back to the fixed note and the status used
                        ' for fully removed requests.
                        If NotesForLeaveRequest <> "" Then
                            NotesForLeaveRequest = StringTable.StringTable.GetMessageText(774318) & NotesForLeaveRequest
                            NotesForLeaveRequest = NotesForLeaveRequest & StringTable.StringTable.GetMessageText(774456) & Format(TotalRequestMinutes / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(242170)
                            PayGroupName = StringTable.StringTable.GetMessageText(12150) & NotesForLeaveRequest & StringTable.StringTable.GetMessageText(774248) & Format(Now, StringTable.StringTable.GetMessageText(687582))
                            modSportal.Send_UpdateLeaveRequestStatus(Me, CInt(LeaveRequestSplitDateOriginal), StringTable.StringTable.GetMessageText(23612), "", PayGroupName, False, Cloud.Session.modSession.DisableChangesToDataOnServer)
                        Else
                            NotesForLeaveRequest = StringTable.StringTable.GetMessageText(774134)
                            PayGroupName = StringTable.StringTable.GetMessageText(12150) & NotesForLeaveRequest & StringTable.StringTable.GetMessageText(774248) & Format(Now, StringTable.StringTable.GetMessageText(687582))
                            modSportal.Send_UpdateLeaveRequestStatus(Me, CInt(LeaveRequestSplitDateOriginal), StringTable.StringTable.GetMessageText(23586), "", PayGroupName, False, Cloud.Session.modSession.DisableChangesToDataOnServer)
                        End If
                    End If

                Next

            End If

            ' Only the single portal request is updated here, summarising every leave date that
            ' LeaveDates holds for StaffCode from StartDate to EndDate.
            If Val(PortalLeaveRequestId) <> 0 Then
                TotalMinutes = 0
                LeaveDatesInPeriod = LeaveDates.getLeaveFromStaffAndDate(StaffCode, StartDate, EndDate)
                LeaveDetails = GetLeaveinfoString(LeaveDatesInPeriod, TotalMinutes, Nothing)

                ' The changed status needs both a summary and a non-zero total; zero minutes falls
                ' through to the other status even when dates are listed.
                If LeaveDetails <> "" AndAlso TotalMinutes <> 0 Then
                    LeaveDetails = StringTable.StringTable.GetMessageText(687634) & LeaveDetails
                    LeaveDetails = LeaveDetails & StringTable.StringTable.GetMessageText(774456) & Format(TotalMinutes / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(242170)
                    ' Unlike the per-request sends, this appends to PayGroupName, so any text it
                    ' already held stays in front.
                    PayGroupName = PayGroupName & StringTable.StringTable.GetMessageText(12150) & LeaveDetails & StringTable.StringTable.GetMessageText(774248) & Format(Now, StringTable.StringTable.GetMessageText(687582))
                    modSportal.Send_UpdateLeaveRequestStatus(Me, CInt(PortalLeaveRequestId), StringTable.StringTable.GetMessageText(23612), "", PayGroupName, False, Cloud.Session.modSession.DisableChangesToDataOnServer)
                Else
                    ' A non-empty summary is wrapped with text on both sides before the fallback
                    ' note is added.
                    If LeaveDetails <> "" Then
                        LeaveDetails = StringTable.StringTable.GetMessageText(774494) & LeaveDetails & StringTable.StringTable.GetMessageText(12150)
                    End If
                    PayGroupName = PayGroupName & StringTable.StringTable.GetMessageText(12150) & LeaveDetails & StringTable.StringTable.GetMessageText(774564) & Format(Now, StringTable.StringTable.GetMessageText(687582))
                    modSportal.Send_UpdateLeaveRequestStatus(Me, CInt(PortalLeaveRequestId), StringTable.StringTable.GetMessageText(23586), "", PayGroupName, False, Cloud.Session.modSession.DisableChangesToDataOnServer)
                End If
            End If

            'flag every leave date that has no shifts left so that it gets deleted
            For LeaveDateIndex = LeaveDates.Count - 1 To 0 Step -1
                ' Dates without a shift structure, or whose structure has no splits, are only
                ' flagged and not removed, so the list length stays fixed; this runs after the
                ' sends, so the flags do not change the notes already sent.
                If LeaveDates(LeaveDateIndex).getLeaveShiftStruct Is Nothing Then
                    LeaveDates(LeaveDateIndex).DeleteThisDate = True
                ElseIf CType(LeaveDates(LeaveDateIndex).getLeaveShiftStruct, modSubmitted.clShiftStruct).ContainedSplits.Count = 0 Then
                    LeaveDates(LeaveDateIndex).DeleteThisDate = True
                End If
            Next

            ' The save is filed under StartDate's year; the roster is refreshed after the save,
            ' and the leave is reloaded for the current staff member so the form and the global
            ' store match what was written.
            _comodMain.SaveLeaveDates(StartDate.Year.ToString, Me, LeaveDates)
            UpdateRosterDetails()

            _comodMain.LoadLeaveDates(App.RosterHelpers.CurrentStaff, Me, "", False, True)

            ' When the form was opened with ShowDialog, setting DialogResult closes it and returns
            ' OK to the caller.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        End Sub
    End Class
End Namespace
