' Validates staff leave requests, merges them into a site's leave list, and reads and writes that
' list through the leave API module. The business start and end times given at construction bound
' part-day requests. A caller reads the site list with ReadSiteLeaveFromServer, merges a request
' with AddLeaveDateIfNew, which changes both the request and the list in place, then saves with
' WriteLeaveToServer, which reads the server list again before writing. LeaveExistsInRoster checks
' whether every split of a leave day matches a roster shift split on start, end and role.
Imports ObsaTo.Core
Imports ObsaTo.Core.Roster
Namespace WelroDex
Public Class clAddLeave

    ''' <summary>
    ''' Business-day bounds, used only by AddLeaveDateIfNew when partDayRequest is set.
    ''' </summary>
    Dim businessStartTime As Time
    Dim businessEndTime As Time

    Public Sub New(businessStartTime As Time, businessEndTime As Time)
        Me.businessStartTime = businessStartTime
        Me.businessEndTime = businessEndTime
    End Sub

    ''' <summary>
    ''' Returns False when the Read call fails, leaving outError as that call set it; on success
    ''' outSiteLeaveList holds the site's current leave.
    ''' </summary>
    Public Function ReadSiteLeaveFromServer(ByVal siteCode As String, ByVal bridatoAPIObj As ObsaTo.Core,
                         ByRef outSiteLeaveList As LeaveList, ByRef outError As String) As Boolean

        If Not LeaveUtilsv2_0.modAPILeavev2_0.Read(bridatoAPIObj, siteCode, Nothing, outSiteLeaveList, outError) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The write is skipped when the read fails, so outError then carries the read error; otherwise
    ''' the freshly read list is passed as the base alongside siteleaveToChange.
    ''' </summary>
    Public Function WriteLeaveToServer(siteCode As String, bridatoAPIObj As ObsaTo.Core, siteleaveToChange As LeaveList, ByRef outError As String) As Boolean
        Dim siteLeaveList As New LeaveList
        Dim outOK As Boolean

        'To write to the DB one must read it from DB first.
        If Not ReadSiteLeaveFromServer(siteCode, bridatoAPIObj, siteLeaveList, outError) Then
            outOK = False
            Return outOK
        End If

        If Not LeaveUtilsv2_0.modAPILeavev2_0.Write(bridatoAPIObj, siteCode, siteLeaveList, siteleaveToChange, outError) Then
            outOK = False
            Return outOK
        End If
        outOK = True
        Return outOK
    End Function

    ''' <summary>
    ''' Returns False with message-table text on the first bad or fully covered split, otherwise
    ''' True. The validation loops run before any change, but the containment check runs mid-merge,
    ''' so on that failure earlier splits may already be added to siteLeaveList and request spans
    ''' trimmed.
    ''' </summary>
    Public Function AddLeaveDateIfNew(leaveRequest As LeaveListItem, partDayRequest As Boolean, ByRef siteLeaveList As LeaveList, ByRef outError As String) As Boolean

        Dim outOK As Boolean
        Dim outStaffId As String
        Dim leaveOnAnotherMachine As Boolean
        Dim businessStartTimeCopy As clTime
        Dim businessEndTimeCopy As clTime
        Dim shiftStartTime As clTime
        Dim shiftEndTime As clTime
        Dim leaveDate As Date
        Dim dateFound As Boolean
        Dim requestStartTime As clTime
        Dim requestEndTime As clTime
        Dim leaveRequestedPeriod As clPeriod
        Dim leaveShiftStartTime As clTime
        Dim leaveShiftEndTime As clTime
        Dim leaveShiftPeriod As clPeriod

        outStaffId = leaveRequest.StaffId
        leaveOnAnotherMachine = False
        ' Copied into clTime so they can be compared with the clTime split times below.
        businessStartTimeCopy = New clTime(businessStartTime.Hour, businessStartTime.Minute)
        businessEndTimeCopy = New clTime(businessEndTime.Hour, businessEndTime.Minute)

        'check the requested times.
        For a As Integer = 0 To leaveRequest.Items.Count - 1
            For b As Integer = 0 To leaveRequest.Items(a).Splits.Count - 1
                shiftStartTime = New clTime(leaveRequest.Items(a).Splits(b).Span.StartTime.Hour, leaveRequest.Items(a).Splits(b).Span.StartTime.Minute)
                shiftEndTime = New clTime(leaveRequest.Items(a).Splits(b).Span.EndTime.Hour, leaveRequest.Items(a).Splits(b).Span.EndTime.Minute)
                ' A zero-length split is rejected whether or not the request is part-day.
                If shiftStartTime = shiftEndTime Then
                    outError = StringTable.StringTable.GetMessageText(640508)
                    outOK = False
                    Return outOK
                End If
                If partDayRequest Then
                    ' Bounds are inclusive: with business hours 09:00–17:00, a split of
                    ' 09:00–17:00 passes but 08:30–12:00 fails.
                    If shiftStartTime < businessStartTimeCopy OrElse shiftEndTime > businessEndTimeCopy Then
                        outError = StringTable.StringTable.GetMessageText(640588)
                        outOK = False
                        Return outOK
                    End If
                End If
            Next
        Next

        'check if already in roster.
        For c As Integer = 0 To siteLeaveList.Items.Count - 1
            ' Only the first entry for this staff member is merged into, because of the Exit For
            ' after the date loop.
            If siteLeaveList.Items(c).StaffId = outStaffId Then
                For d As Integer = 0 To leaveRequest.Items.Count - 1
                    ' Dates are compared by their Date part, so time of day is ignored; only the
                    ' first matching day is used.
                    leaveDate = leaveRequest.Items(d).Date.Date
                    dateFound = False
                    For e As Integer = 0 To siteLeaveList.Items(c).Items.Count - 1
                        If siteLeaveList.Items(c).Items(e).Date.Date = leaveDate Then
                            For f As Integer = 0 To leaveRequest.Items(d).Splits.Count - 1
                                requestStartTime = New clTime(leaveRequest.Items(d).Splits(f).Span.StartTime.Hour, leaveRequest.Items(d).Splits(f).Span.StartTime.Minute)
                                requestEndTime = New clTime(leaveRequest.Items(d).Splits(f).Span.EndTime.Hour, leaveRequest.Items(d).Splits(f).Span.EndTime.Minute)
                                leaveRequestedPeriod = New clPeriod(requestStartTime, requestEndTime)
                                For g As Integer = 0 To siteLeaveList.Items(c).Items(e).Splits.Count - 1
                                    leaveShiftStartTime = New clTime(siteLeaveList.Items(c).Items(e).Splits(g).Span.StartTime.Hour, siteLeaveList.Items(c).Items(e).Splits(g).Span.StartTime.Minute)
                                    leaveShiftEndTime = New clTime(siteLeaveList.Items(c).Items(e).Splits(g).Span.EndTime.Hour, siteLeaveList.Items(c).Items(e).Splits(g).Span.EndTime.Minute)
                                    leaveShiftPeriod = New clPeriod(leaveShiftStartTime, leaveShiftEndTime)
                                    ' A request split that contains an existing split (with the
                                    ' flag set to True) cannot be trimmed to avoid it, so the
                                    ' whole request fails.
                                    If leaveRequestedPeriod.Contains(leaveShiftPeriod, True) Then
                                        outError = StringTable.StringTable.GetMessageText(640692)
                                        outOK = False
                                        Return outOK
                                    End If
                                    ' Trims the request around an overlapping existing split. With
                                    ' request 10:00–14:00 and existing 12:00–15:00, 10:00 <= 12:00
                                    ' and the overlap is 120 minutes, so the end becomes 12:00.
                                    ' With existing 08:00–11:00, the end test applies and the
                                    ' start becomes 11:00. The local times and period keep their
                                    ' original values, so later existing splits are compared with
                                    ' the untrimmed request.
                                    If requestStartTime <= leaveShiftStartTime AndAlso leaveRequestedPeriod.OverlapMinutes(leaveShiftPeriod) > 0 Then
                                        'adjust the end time.
                                        leaveRequest.Items(d).Splits(f).Span.EndTime = New Time(leaveShiftStartTime.Hour, leaveShiftStartTime.Minute)
                                    ElseIf requestEndTime >= leaveShiftEndTime AndAlso leaveRequestedPeriod.OverlapMinutes(leaveShiftPeriod) > 0 Then
                                        'adjust the start time.
                                        leaveRequest.Items(d).Splits(f).Span.StartTime = New Time(leaveShiftEndTime.Hour, leaveShiftEndTime.Minute)
                                    End If
                                Next
                                ' Added once, after it has been checked against every existing
                                ' split on that day.
                                siteLeaveList.Items(c).Items(e).Splits.Add(leaveRequest.Items(d).Splits(f))
                            Next
                            dateFound = True
                            Exit For
                        End If
                    Next
                    ' A day with no leave yet for this staff member is appended as the request's
                    ' whole item, splits included.
                    If Not dateFound Then
                        siteLeaveList.Items(c).Items.Add(leaveRequest.Items(d))
                    End If
                Next
                'Leave is in roster no need to add.
                leaveOnAnotherMachine = True
                Exit For
            End If
        Next
        ' A staff member with no entry gets the whole request appended as a new entry.
        If Not leaveOnAnotherMachine Then
            'add leave
            siteLeaveList.Items.Add(leaveRequest)
        End If
        outOK = True
        Return outOK
    End Function

    ''' <summary>
    ''' Counts roster splits that match a leave split on start, end and role. True when the count
    ''' equals the leave split count, so a leave day with no splits returns True. A leave split
    ''' matching two roster splits adds 2, which can offset one that matches none.
    ''' </summary>
    Public Function LeaveExistsInRoster(ByVal currentShift As Shift, leaveShift As LeaveItem) As Boolean
        Dim splitCount As Integer = 0
        Dim rosterSplit As Roster.Split
        For Each leaveSplit As LeaveSplit In leaveShift.Splits
            For a As Integer = 0 To currentShift.Splits.Count - 1
                rosterSplit = currentShift.Splits(a)
                If AreEquivalentSplits(rosterSplit, leaveSplit) Then
                    If rosterSplit.Role = leaveSplit.Role Then
                        splitCount += 1
                    End If
                End If
            Next
        Next
        Return splitCount = leaveShift.Splits.Count
    End Function

    ''' <summary>
    ''' Only hour and minute fields are compared, end before start, returning False at the first
    ''' difference.
    ''' </summary>
    Private Function AreEquivalentSplits(rosterSplit As Roster.Split, leaveSplit As LeaveSplit) As Boolean
        If rosterSplit.EndTime.Hour <> leaveSplit.Span.EndTime.Hour Then
            Return False
        End If

        If rosterSplit.StartTime.Hour <> leaveSplit.Span.StartTime.Hour Then
            Return False
        End If

        If rosterSplit.EndTime.Minute <> leaveSplit.Span.EndTime.Minute Then
            Return False
        End If

        If rosterSplit.StartTime.Minute <> leaveSplit.Span.StartTime.Minute Then
            Return False
        End If
        Return True
    End Function

End Class
End Namespace
