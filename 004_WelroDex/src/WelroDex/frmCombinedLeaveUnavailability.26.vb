' Applies an approved or declined leave request to the stored roster of each date range that
' contains the leave day. It also converts old-format roster splits into the split types of the
' two roster libraries. AmendRosterForLeave reads a roster through ReadRoster and edits the staff
' member's shift for the leave day, using a split built by OldSplitToApiSplitv2_0 and merged by
' CombineSplitAPI. It then writes the roster back through WriteRoster and records the range start
' in the caller's DatesChanged list. The two sort handlers pass a grid and a True or False flag to
' DocheckBoxStuff.
Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits Form
    Implements Availability.Dialogs.AvailabilityForm.ILeaveView


    ''' <summary>
    ''' RosterDates entries are ranges written as "from~to", and entries without a tilde are
    ''' skipped. Action is compared to DECLINED without regard to case: that value removes the leave
    ''' split, and any other value adds it. DatesChanged is filled in place, so the caller sees
    ''' every roster that was changed.
    ''' </summary>
    Public Sub AmendRosterForLeave(StaffCode As String, LeaveDate As Date, LeaveItem As clRoster.clSplit, RosterDates As List(Of String), Action As String, DatesChanged As List(Of String))
        Dim SalesBuckets As New List(Of String)
        For i = 0 To RosterDates.Count - 1
            If RosterDates(i).Contains("~") Then
                Dim FDate, TDate As Date
                ' CDate parses the range text with the current culture, so a value it cannot read
                ' throws here and ends the whole loop.
                FDate = CDate(RosterDates(i).Split("~")(0))
                TDate = CDate(RosterDates(i).Split("~")(1))
                ' Both bounds are inclusive, so a leave day on the last day of a range still
                ' matches. If ranges overlap, the leave is applied once for each range that holds
                ' LeaveDate.
                If LeaveDate >= FDate And LeaveDate <= TDate Then

                    'get the roster for LeaveDate and also the leave bucket for this date too
                    'now add the leave split into the roster.
                    Dim SourceR As SolriNia.Core.Roster = Nothing
                    Dim ModifiedR As SolriNia.Core.Roster = Nothing
                    Dim ApiSourceR As ObsaTo.Core.Roster = Nothing
                    Dim ApiModifiedR As ObsaTo.Core.Roster = Nothing
                    Dim FileErrors As clRoster = Nothing
                    ' The roster is loaded by the range start FDate, not by LeaveDate, so one
                    ' stored roster covers the whole range. All edits below go to the modified API
                    ' copy, and nothing happens for this range when ReadRoster returns False.
                    If ReadRoster(Nothing, FDate, App.RosterHelpers.CurrentStaff, StaffAPI, SourceR, ModifiedR, ApiSourceR, ApiModifiedR, FileErrors, True, True, False, True, True, False) Then
                        Dim x = ApiModifiedR.Days
                        ' Only this one day's shifts are touched. A day that comes back as Nothing
                        ' leaves Modified False.
                        Dim RosterDay As ObsaTo.Core.Roster.Day = ApiModifiedR.Days(LeaveDate)
                        Dim Modified As Boolean = False
                        If Not RosterDay Is Nothing Then
                            'so now if there is a leave record, we need to add the entry back in...
                            ' this is the code to add a held split back into the roster.
                            Dim ShiftFound As Boolean = False
                            For Each shift As ObsaTo.Core.Roster.Shift In RosterDay.Shifts
                                Dim ApiShift As ObsaTo.Core.Roster.Shift = shift
                                If ApiShift.StaffCode = StaffCode Then
                                    ' Only the first shift with this staff code is edited, because
                                    ' the check at the end of the loop body stops the loop in
                                    ' either branch.
                                    ShiftFound = True
                                    'we need to add the split into the shift here.
                                    Dim ApiLeaveSplit As ObsaTo.Core.Roster.Split = OldSplitToApiSplitv2_0(LeaveItem, LeaveDate)
                                    If Action.ToUpper = "DECLINED" Then
                                        'find the leave split via the identifier and remove it
                                        'its an api object so its going to match on role, start time and end time
                                        ' find existing leave spilt first
                                        For x1 = 0 To ApiShift.Splits.Count - 1
                                            Dim ApiSplit As ObsaTo.Core.Roster.Split = ApiShift.Splits(x1)
                                            ' Only the first matching split is removed. Exit For
                                            ' is needed because RemoveAt shifts the later indexes
                                            ' under the running loop. When no split matches,
                                            ' Modified stays False and the roster is written back
                                            ' unchanged.
                                            If (ApiLeaveSplit.Department = ApiSplit.Department Or True) And ApiLeaveSplit.Role = ApiSplit.Role And ApiLeaveSplit.StartTime = ApiSplit.StartTime And ApiLeaveSplit.EndTime = ApiSplit.EndTime Then
                                                ApiShift.Splits.RemoveAt(x1)
                                                Modified = True
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        ' With this setting, the staff member's existing splits
                                        ' are dropped so the leave split becomes the whole shift.
                                        ' Otherwise the leave split is merged into the splits that
                                        ' are already there.
                                        If GlobalSettings.Roster.WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.RemoveRosterShift_And_UseLeaveShift Then
                                            ApiShift.Splits.Clear()
                                            Dim c As String = "Roster shift cleared for "
                                            c = c & vbCrLf & App.RosterHelpers.CurrentStaff.FullNameFromCode(shift.StaffCode, False, False, False, False)
                                            c = c & " on " & LeaveDate.ToString("D")
                                            c = c & vbCrLf
                                            SalesBuckets.Add(c)
                                        Else
                                            Dim c As String = "Roster shift replaced with leave for "
                                            c = c & vbCrLf & App.RosterHelpers.CurrentStaff.FullNameFromCode(shift.StaffCode, False, False, False, False)
                                            c = c & " on " & LeaveDate.ToString("D")
                                            c = c & vbCrLf
                                            SalesBuckets.Add(c)
                                        End If
                                        ' Runs under both settings and after any clearing, so with
                                        ' the clearing setting the shift ends up holding only the
                                        ' leave split.
                                        Call CombineSplitAPI(ApiShift.Splits, ApiLeaveSplit)
                                        Modified = True
                                        Exit For
                                    End If
                                End If
                                ApiShift = Nothing
                                If ShiftFound Then Exit For
                            Next
                            ' add a new shift in as required for real leave
                            If Not ShiftFound Then
                                ' A declined request for someone with no shift that day needs no
                                ' change, so only other actions create a shift holding just the
                                ' leave split.
                                If Action.ToUpper <> "DECLINED" Then
                                    Dim newShift As New ObsaTo.Core.Roster.Shift
                                    Modified = True
                                    newShift.StaffCode = StaffCode
                                    Dim LeaveSplit As ObsaTo.Core.Roster.Split = OldSplitToApiSplitv2_0(LeaveItem, LeaveDate)
                                    Call CombineSplitAPI(newShift.Splits, LeaveSplit)
                                    RosterDay.Shifts.Add(newShift)
                                End If
                            End If
                            If Modified Then
                                WriteRoster(Me, FDate, SourceR, ModifiedR, False, StaffAPI, ApiSourceR, ApiModifiedR, FileErrors, True, True, True)
                                ' Each range start is stored once in d-MMM-yyyy form, even when
                                ' several leave days change the same roster.
                                If Not DatesChanged.Contains(Format(FDate, "d-MMM-yyyy")) Then
                                    DatesChanged.Add(Format(FDate, "d-MMM-yyyy"))
                                End If
                            End If
                        End If
                        ' When nothing changed, including when the leave date has no day in the
                        ' roster, the source and modified copies are written back as they were
                        ' read.
                        If Not Modified Then
                            WriteRoster(Me, FDate, SourceR, ModifiedR, False, StaffAPI, ApiSourceR, ApiModifiedR, FileErrors, True, True, True)
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    Public Function OldSplitToApiSplitv1_0(OldFormatSplit As clRoster.clSplit, DateForSplit As Date) As SolriNia.Core.Split
        Dim Retval As New SolriNia.Core.Split
        Retval.Department = OldFormatSplit.Department
        Retval.Role = OldFormatSplit.RoleType
        ' The time is rebuilt as text from the hour and minute only, so seconds are dropped. For
        ' example, a span starting at 9:05 gives "9:5", which CDate reads as 09:05 on
        ' DateForSplit's day. Both times take the same day, so an end before the start stays on
        ' that day.
        Retval.StartTime = CDate(Format(DateForSplit, "d-MMM-yyyy") & " " & OldFormatSplit.Span.StartTime.Hour.ToString & ":" & OldFormatSplit.Span.StartTime.Minute.ToString)
        Retval.EndTime = CDate(Format(DateForSplit, "d-MMM-yyyy") & " " & OldFormatSplit.Span.EndTime.Hour.ToString & ":" & OldFormatSplit.Span.EndTime.Minute.ToString)
        Retval.EndShiftType = OldFormatSplit.EndShiftType
        Return Retval
    End Function
    ''' <summary>
    ''' Uses the same field mapping and time handling as OldSplitToApiSplitv1_0, but returns the
    ''' ObsaTo split type that AmendRosterForLeave stores in roster shifts.
    ''' </summary>
    Public Function OldSplitToApiSplitv2_0(OldFormatSplit As clRoster.clSplit, DateForSplit As Date) As ObsaTo.Core.Roster.Split
        Dim Retval As New ObsaTo.Core.Roster.Split
        Retval.Department = OldFormatSplit.Department
        Retval.Role = OldFormatSplit.RoleType
        Retval.StartTime = CDate(Format(DateForSplit, "d-MMM-yyyy") & " " & OldFormatSplit.Span.StartTime.Hour.ToString & ":" & OldFormatSplit.Span.StartTime.Minute.ToString)
        Retval.EndTime = CDate(Format(DateForSplit, "d-MMM-yyyy") & " " & OldFormatSplit.Span.EndTime.Hour.ToString & ":" & OldFormatSplit.Span.EndTime.Minute.ToString)
        Retval.EndShiftType = OldFormatSplit.EndShiftType
        Return Retval
    End Function
    ''' <summary>
    ''' Runs after each column sort of the confirmed and declined grid, passing that grid with
    ''' False.
    ''' </summary>
    Private Sub OnSortColumnClearChecks(sender As Object, e As C1.Win.C1FlexGrid.SortColEventArgs) Handles grdConfirmedDeclinedRequests.AfterSort
        DocheckBoxStuff(grdConfirmedDeclinedRequests, False)
    End Sub

    ''' <summary>
    ''' Passes grdRequests with True, where the handler above passes the other grid with False.
    ''' </summary>
    Private Sub OnRequestsSortColumnSelectAll(sender As Object, e As C1.Win.C1FlexGrid.SortColEventArgs)
        DocheckBoxStuff(grdRequests, True)
    End Sub
End Class
End Namespace
