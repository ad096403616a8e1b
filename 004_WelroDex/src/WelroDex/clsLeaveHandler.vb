' Merges approved leave requests into a weekly or fortnightly roster held in one of three roster
' models (ObsaTo.Core.Roster, SolriNia.Core.Roster or clRoster), chosen by the constructor used.
' For each roster day, each leave entry dated that day is matched to the staff member's first
' shift. A shift that already holds exactly the leave's splits is left alone. A differing shift
' gets the leave splits merged in, after its own splits are cleared for whole-day leave when the
' global setting asks for it. Staff with no shift get a new one built from the leave. Each change
' to an existing shift is recorded through AddMsg, and ShowAnyMsgs shows the whole collection in
' one dialog. RosterRefreshNeeded is raised when anything was written.
Namespace WelroDex
''' <summary>
''' One instance holds one roster reference plus the collected messages; nothing in the class clears
''' ListOfStaffMsgs after construction, so messages from several populate runs accumulate until the
''' instance is discarded.
''' </summary>
Public Class clsLeaveHandler

    ''' <summary>
    ''' Set only by the SolriNia constructor and read only by PopulateLeaveAPIWL_1_0.
    ''' </summary>
    Private oldRoster As SolriNia.Core.Roster
    ''' <summary>
    ''' Set by the ObsaTo constructor or xNew; PopulateLeaveAPI dereferences it, so after the other
    ''' constructors it is Nothing.
    ''' </summary>
    Private newRoster As ObsaTo.Core.Roster

    ''' <summary>
    ''' Set only by the clRoster constructor; PopulateLeaveFOnOldWay reads its start date and
    ''' rawDays.
    ''' </summary>
    Private oldClass As clRoster
    ''' <summary>
    ''' The list handed to a constructor is discarded by each populate method, which sets this to
    ''' Nothing and refills it from gLeaveDates for its own date range.
    ''' </summary>
    Private oldClassLeave As clsLeaveDates

    ''' <summary>
    ''' Key is the staff code; the value list holds the staff name at index 0 followed by that
    ''' person's messages. SortedList keeps keys ordered, so the dialog lists staff in staff-code
    ''' order.
    ''' </summary>
    Public ListOfStaffMsgs As SortedList(Of String, List(Of String))

    ''' <summary>
    ''' Raised at most once per populate call, after all days are processed, and only if a leave
    ''' split or a new shift/row was written.
    ''' </summary>
    Public Event RosterRefreshNeeded()

    ''' <summary>
    ''' Each constructor sets only one roster field. PopulateLeave works on newRoster, so it needs
    ''' the ObsaTo constructor.
    ''' </summary>
    Public Sub New(ByRef ThisRoster As clRoster, ByRef LeaveDates As clsLeaveDates)
        ' Every constructor starts with an empty message collection; only xNew keeps an existing
        ' one.
        Me.ListOfStaffMsgs = New SortedList(Of String, List(Of String))
        Me.oldClass = ThisRoster
        Me.oldClassLeave = LeaveDates
    End Sub

    Public Sub New(ByRef ThisRoster As SolriNia.Core.Roster, ByRef LeaveDates As clsLeaveDates)
        Me.ListOfStaffMsgs = New SortedList(Of String, List(Of String))
        Me.oldRoster = ThisRoster
        Me.oldClassLeave = LeaveDates
    End Sub

    Public Sub New(ByRef ThisRoster As ObsaTo.Core.Roster, ByRef LeaveDates As clsLeaveDates)
        Me.ListOfStaffMsgs = New SortedList(Of String, List(Of String))
        Me.newRoster = ThisRoster
        Me.oldClassLeave = LeaveDates
    End Sub

    ''' <summary>
    ''' Rebinds the handler to another ObsaTo roster without recreating ListOfStaffMsgs, so earlier
    ''' messages stay and are shown together with new ones; oldRoster and oldClass keep whatever
    ''' they held.
    ''' </summary>
    Public Sub xNew(ByRef ThisRoster As ObsaTo.Core.Roster, ByRef LeaveDates As clsLeaveDates)
        Me.newRoster = ThisRoster
        Me.oldClassLeave = LeaveDates
    End Sub

    ''' <summary>
    ''' Only NORMAL_ROSTER triggers any work; other roster types return with the roster unchanged.
    ''' The work runs on newRoster, so the instance must come from the ObsaTo constructor or xNew.
    ''' Messages are only collected here; the caller shows them with ShowAnyMsgs afterwards.
    ''' </summary>
    Public Sub PopulateLeave(ByVal Form As System.Windows.Forms.Form, ByVal RosterType As modEnums.enumRosterType, Optional ByVal FromEndOfDay As Boolean = False)
        If RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
            PopulateLeaveAPI()
        End If
    End Sub

    ''' <summary>
    ''' The name is stored only with the first message for a code. For example,
    ''' AddMsg("A1","Ann","x") then AddMsg("A1","Annie","y") gives ["Ann","x","y"]; the second name
    ''' is ignored.
    ''' </summary>
    Public Sub AddMsg(ByVal StaffCode As String, ByVal StaffName As String, ByVal Msg As String)
        If Me.ListOfStaffMsgs.ContainsKey(StaffCode) = False Then
            Me.ListOfStaffMsgs.Add(StaffCode, New List(Of String))
            Me.ListOfStaffMsgs(StaffCode).Add(StaffName)
        End If
        Me.ListOfStaffMsgs(StaffCode).Add(Msg)
    End Sub

    Public Sub ShowAnyMsgs(ByVal Form As System.Windows.Forms.Form)
        'Check if we have messages to show:
        If Me.ListOfStaffMsgs.Count <> 0 Then
            ' With an empty collection nothing is shown at all.
            Dim Txt As String = ""
            ' Call the text for 12150 S and for 12144 P. Staff A with [Ann, m1] then B with [Bob,
            ' m2] produces Ann S P m1 S S Bob S P m2 S: each name after the first is preceded by
            ' S, and each message by P.
            For Each StaffCode As String In Me.ListOfStaffMsgs.Keys
                For N As Integer = 0 To Me.ListOfStaffMsgs(StaffCode).Count - 1
                    If N > 0 Then
                        Txt &= StringTable.StringTable.GetMessageText(12144)
                    ElseIf Txt <> "" Then
                        Txt &= StringTable.StringTable.GetMessageText(12150)
                    End If
                    ' S is stripped from every stored entry, so the only S occurrences in the
                    ' output are the separators this loop inserts.
                    Txt &= Me.ListOfStaffMsgs(StaffCode)(N).Replace(StringTable.StringTable.GetMessageText(12150), "") & StringTable.StringTable.GetMessageText(12150)
                Next
            Next
            ' All staff messages go out in a single OK-only dialog rather than one per staff
            ' member.
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, Txt, MsgBoxStyle.OkOnly, StringTable.StringTable.GetMessageText(643894))
        End If
    End Sub

    ''' <summary>
    ''' Walks the ObsaTo roster day by day and merges each matching leave entry into the staff
    ''' member's shift, or adds a new shift. Only messages are collected; nothing is displayed here.
    ''' </summary>
    Private Sub PopulateLeaveAPI()
        Dim CurrentDate As Date = Me.newRoster.StartDate
        Dim StartDate As Date = CurrentDate
        ' Start on day 1 gives an end on day 7 for a weekly roster or day 14 for a fortnightly
        ' one; the day loop below covers the same 7 or 14 days.
        Dim EndDate As Date = StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

        ' Clearing the field makes the check below always true, so the leave list is fetched from
        ' gLeaveDates for this range on every run.
        Me.oldClassLeave = Nothing

        'Collect the IDs of approved and un-deleted part-day leave:
        Dim PartDayReqIDs As List(Of Long) = modSportal_SharedClasses.getPartDayRequestIDs(Cloud.Session.modSession.Username, StartDate, EndDate)

        'First, select all leave that occurs in this roster:
        If Me.oldClassLeave Is Nothing OrElse Me.oldClassLeave.Count = 0 Then
            Me.oldClassLeave = _comodMain.gLeaveDates.MakeFilteredListByDateRange(StartDate, EndDate)
        End If

        Dim LeaveRequestsToConsider As clsLeaveDates = Me.oldClassLeave
        Dim AnyLeaveAdded As Boolean = False
        Dim shiftFound As Boolean

        ' No leave in the range: return before touching the roster, so no event is raised.
        If LeaveRequestsToConsider.Count <= 0 Then
            Exit Sub
        End If

        ' 0 to 6 or 0 to 13 inclusive, matching the span used for EndDate.
        For DayIndex As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
            ' Days is indexed by date, so every date in the span has to exist in the roster.
            Dim thisDay As ObsaTo.Core.Roster.Day = Me.newRoster.Days(CurrentDate)
            shiftFound = False

            For Each leaveDate As clsLeaveDates.clsLeaveDate In LeaveRequestsToConsider
                Dim DateOfLeave As Date = leaveDate.getDateOfLeave
                ' Only the date part of the leave is compared, so a leave date carrying a time
                ' still matches its day.
                If DateOfLeave.Date = CurrentDate Then
                    ' Reset for each leave entry, because each one needs its own shift lookup on
                    ' the same day.
                    shiftFound = False
                    ' Recomputed per leave entry, so a second leave for the same staff on the same
                    ' day sees a shift added for the first one.
                    Dim LastShift As Integer = thisDay.Shifts.Count - 1
                    For ShiftNumber As Integer = 0 To LastShift

                        'Check if it is the correct staff:
                        If leaveDate.getStaffCode = thisDay.Shifts(ShiftNumber).StaffCode Then

                            ' Leave that already matches the shift split for split needs no
                            ' change; anything else is merged in.
                            If Not IsTotalSubmit(thisDay.Shifts(ShiftNumber), leaveDate) Then
                                ' Part-day leave never clears the existing shift, whatever the
                                ' global setting says.
                                Dim IsPartDayRequest As Boolean = PartDayReqIDs.Contains(leaveDate.ReqId)
                                shiftFound = True
                                ' Whole-day leave under RemoveRosterShift_And_UseLeaveShift drops
                                ' the rostered splits first, so the shift ends up holding only the
                                ' leave splits added below.
                                If IsPartDayRequest = False AndAlso _comodFiles.GlobalSettings.Roster.WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.RemoveRosterShift_And_UseLeaveShift Then
                                    thisDay.Shifts(ShiftNumber).Splits.Clear()
                                    Dim ClearedMsg As String = StringTable.StringTable.GetMessageText(643966)
                                    ' The leave date is appended using a format pattern taken from
                                    ' the string table.
                                    ClearedMsg &= leaveDate.getDateOfLeave.ToString(StringTable.StringTable.GetMessageText(217818))
                                    Me.AddMsg(thisDay.Shifts(ShiftNumber).StaffCode, App.RosterHelpers.CurrentStaff.FullNameFromCode(thisDay.Shifts(ShiftNumber).StaffCode, False, False, False, False), ClearedMsg)
                                Else
                                    Dim LeaveMsg As String = StringTable.StringTable.GetMessageText(644084)
                                    LeaveMsg &= leaveDate.getDateOfLeave.ToString(StringTable.StringTable.GetMessageText(217818))
                                    Me.AddMsg(thisDay.Shifts(ShiftNumber).StaffCode, App.RosterHelpers.CurrentStaff.FullNameFromCode(thisDay.Shifts(ShiftNumber).StaffCode, False, False, False, False), LeaveMsg)
                                End If

                                ' Each leave split is converted to the ObsaTo split type, with
                                ' times anchored to CurrentDate, and combined into the shift by
                                ' CombineSplitAPI.
                                For Each leaveSplit As clRoster.clSplit In leaveDate.getLeaveShiftStruct.ContainedSplits
                                    Dim newSplit As New ObsaTo.Core.Roster.Split
                                    If leaveSplit.Department = "" Then
                                        ' The default department is written back into the leave
                                        ' request's own split, so later uses of that leave entry
                                        ' see it filled in.
                                        leaveSplit.Department = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, leaveDate.getStaffCode)
                                    End If
                                    newSplit.Department = leaveSplit.Department
                                    ' CType between enum types converts by underlying numeric
                                    ' value, so the two ShiftEndType enums must keep the same
                                    ' numbering.
                                    newSplit.EndShiftType = CType(leaveSplit.EndShiftType, ObsaTo.Core.ShiftEndType)
                                    newSplit.EndTime = leaveSplit.Span.EndTime.ToDate(CurrentDate, False)
                                    newSplit.StartTime = leaveSplit.Span.StartTime.ToDate(CurrentDate, False)
                                    newSplit.Role = leaveSplit.RoleType
                                    _comodMain.CombineSplitAPI(thisDay.Shifts(ShiftNumber).Splits, newSplit)
                                    AnyLeaveAdded = True
                                Next
                            ElseIf IsTotalSubmit(thisDay.Shifts(ShiftNumber), leaveDate) Then
                                ' The shift already equals the leave: counting it as found stops a
                                ' duplicate shift from being added, and no message is recorded.
                                shiftFound = True
                            End If
                            ' Only the first shift with this staff code is examined; later shifts
                            ' for the same person are never touched.
                            Exit For
                        End If
                    Next

                    If shiftFound = False Then
                        'No shift for this staff member: add the leave as a new shift.
                        Dim shiftConsidered As New ObsaTo.Core.Roster.Shift
                        shiftConsidered.StaffCode = leaveDate.getStaffCode
                        For Each leaveSplit As clRoster.clSplit In leaveDate.getLeaveShiftStruct.ContainedSplits
                            Dim newSplit As New ObsaTo.Core.Roster.Split
                            If leaveSplit.Department = "" Then
                                leaveSplit.Department = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, leaveDate.getStaffCode)
                            End If
                            newSplit.Department = leaveSplit.Department
                            newSplit.EndShiftType = CType(leaveSplit.EndShiftType, ObsaTo.Core.ShiftEndType)
                            newSplit.EndTime = leaveSplit.Span.EndTime.ToDate(CurrentDate, False)
                            newSplit.StartTime = leaveSplit.Span.StartTime.ToDate(CurrentDate, False)
                            newSplit.Role = leaveSplit.RoleType
                            shiftConsidered.Splits.Add(newSplit)
                        Next
                        ' A leave with no splits still adds an empty shift here, because nothing
                        ' above checks the split count.
                        thisDay.Shifts.Add(shiftConsidered)
                        AnyLeaveAdded = True
                    End If
                End If
            Next

            thisDay = Nothing
            CurrentDate = CurrentDate.AddDays(1)
        Next

        If AnyLeaveAdded Then
            ' Raised once after every day is processed, not per change.
            RaiseEvent RosterRefreshNeeded()
        End If
    End Sub

    ''' <summary>
    ''' Same merge as PopulateLeaveAPI for the SolriNia roster, but it also shows the collected
    ''' notes on Form at the end.
    ''' </summary>
    Private Sub PopulateLeaveAPIWL_1_0(ByVal Form As System.Windows.Forms.Form)
        Dim CurrentDate As Date = Me.oldRoster.StartDate
        Dim StartDate As Date = CurrentDate
        ' Same 7- or 14-day span as PopulateLeaveAPI.
        Dim EndDate As Date = StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

        Me.oldClassLeave = Nothing

        'First, select all leave that occurs in this roster:
        If Me.oldClassLeave Is Nothing OrElse Me.oldClassLeave.Count = 0 Then
            ' The field was just cleared, so the list is always refetched for this roster's range.
            Me.oldClassLeave = _comodMain.gLeaveDates.MakeFilteredListByDateRange(StartDate, EndDate)
        End If

        'Collect the IDs of approved and un-deleted part-day leave:
        Dim PartDayReqIDs As List(Of Long) = modSportal_SharedClasses.getPartDayRequestIDs(Cloud.Session.modSession.Username, StartDate, EndDate)

        Dim LeaveRequestsToConsider As clsLeaveDates = Me.oldClassLeave
        Dim AnyLeaveAdded As Boolean = False
        Dim shiftFound As Boolean

        If LeaveRequestsToConsider.Count <= 0 Then
            ' An early return here also skips ShowAnyMsgs at the end, so no dialog appears when
            ' there is no leave.
            Exit Sub
        End If

        For DayIndex As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
            ' Days is indexed by date; every date in the span must be present.
            Dim thisDay As SolriNia.Core.RosterDay = Me.oldRoster.Days(CurrentDate)
            shiftFound = False

            For Each leaveDate As clsLeaveDates.clsLeaveDate In LeaveRequestsToConsider
                ' Unlike PopulateLeaveAPI, the whole value is compared, so a leave date carrying a
                ' time of day does not match.
                If leaveDate.getDateOfLeave = CurrentDate Then
                    shiftFound = False
                    Dim LastShift As Integer = thisDay.Shifts.Count - 1
                    For ShiftNumber As Integer = 0 To LastShift

                        'Check if it is the correct staff:
                        If leaveDate.getStaffCode = thisDay.Shifts(ShiftNumber).StaffCode Then

                            If Not IsTotalSubmit(thisDay.Shifts(ShiftNumber), leaveDate) Then
                                Dim IsPartDayRequest As Boolean = PartDayReqIDs.Contains(leaveDate.ReqId)
                                shiftFound = True
                                If IsPartDayRequest = False AndAlso _comodFiles.GlobalSettings.Roster.WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.RemoveRosterShift_And_UseLeaveShift Then
                                    thisDay.Shifts(ShiftNumber).Splits.Clear()
                                    Dim ClearedMsg As String = StringTable.StringTable.GetMessageText(643966)
                                    ClearedMsg &= leaveDate.getDateOfLeave.ToString(StringTable.StringTable.GetMessageText(217818))
                                    Me.AddMsg(thisDay.Shifts(ShiftNumber).StaffCode, App.RosterHelpers.CurrentStaff.FullNameFromCode(thisDay.Shifts(ShiftNumber).StaffCode, False, False, False, False), ClearedMsg)
                                Else
                                    Dim LeaveMsg As String = StringTable.StringTable.GetMessageText(644084)
                                    LeaveMsg &= leaveDate.getDateOfLeave.ToString(StringTable.StringTable.GetMessageText(217818))
                                    Me.AddMsg(thisDay.Shifts(ShiftNumber).StaffCode, App.RosterHelpers.CurrentStaff.FullNameFromCode(thisDay.Shifts(ShiftNumber).StaffCode, False, False, False, False), LeaveMsg)
                                End If

                                For Each leaveSplit As clRoster.clSplit In leaveDate.getLeaveShiftStruct.ContainedSplits
                                    Dim newSplit As New SolriNia.Core.Split
                                    If leaveSplit.Department = "" Then
                                        leaveSplit.Department = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, leaveDate.getStaffCode)
                                    End If
                                    newSplit.Department = leaveSplit.Department
                                    newSplit.EndShiftType = CType(leaveSplit.EndShiftType, SolriNia.Core.ShiftEndType)
                                    newSplit.EndTime = leaveSplit.Span.EndTime.ToDate(CurrentDate, False)
                                    newSplit.StartTime = leaveSplit.Span.StartTime.ToDate(CurrentDate, False)
                                    newSplit.Role = leaveSplit.RoleType
                                    _comodMain.CombineSplitAPI(thisDay.Shifts(ShiftNumber).Splits, newSplit)
                                    AnyLeaveAdded = True
                                Next
                            ElseIf IsTotalSubmit(thisDay.Shifts(ShiftNumber), leaveDate) Then
                                shiftFound = True
                            End If
                            Exit For
                        End If
                    Next

                    If shiftFound = False Then
                        'No shift for this staff member: add the leave as a new shift.
                        Dim shiftConsidered As New SolriNia.Core.Shift
                        shiftConsidered.StaffCode = leaveDate.getStaffCode
                        ' New SolriNia shifts get an explicit NORMAL end type; the ObsaTo path
                        ' leaves that property at its default.
                        shiftConsidered.EndOfShiftType = SolriNia.Core.ShiftEndType.NORMAL
                        For Each leaveSplit As clRoster.clSplit In leaveDate.getLeaveShiftStruct.ContainedSplits
                            Dim newSplit As New SolriNia.Core.Split
                            If leaveSplit.Department = "" Then
                                leaveSplit.Department = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, leaveDate.getStaffCode)
                            End If
                            newSplit.Department = leaveSplit.Department
                            newSplit.EndShiftType = CType(leaveSplit.EndShiftType, SolriNia.Core.ShiftEndType)
                            newSplit.EndTime = leaveSplit.Span.EndTime.ToDate(CurrentDate, False)
                            newSplit.StartTime = leaveSplit.Span.StartTime.ToDate(CurrentDate, False)
                            newSplit.Role = leaveSplit.RoleType
                            shiftConsidered.Splits.Add(newSplit)
                        Next
                        thisDay.Shifts.Add(shiftConsidered)
                        AnyLeaveAdded = True
                    End If
                End If
            Next

            thisDay = Nothing
            CurrentDate = CurrentDate.AddDays(1)
        Next

        If AnyLeaveAdded Then
            RaiseEvent RosterRefreshNeeded()
        End If
        ' Shown after the event, and includes any messages still held from earlier runs on this
        ' instance.
        Me.ShowAnyMsgs(Form)
    End Sub

    ''' <summary>
    ''' Counts every matching (leave split, roster split) pair and returns True only when that count
    ''' equals the number of leave splits. For example, two leave splits each matching one roster
    ''' split gives 2 = 2, so True. A roster with two identical splits matching a single leave split
    ''' gives 2 ≠ 1, so False. A leave with no splits always gives True.
    ''' </summary>
    Private Function IsTotalSubmit(ByVal RosterShift As ObsaTo.Core.Roster.Shift, ByVal leaveRequest As clsLeaveDates.clsLeaveDate) As Boolean
        'This function determines if the leave of a particular staff member matches in time and role to the staff member's leave request.
        Dim MatchCount As Integer = 0
        Dim NumberOfRosterSplits As Integer = RosterShift.Splits.Count

        For Each leaveSplit As clRoster.clSplit In leaveRequest.getLeaveShiftStruct.ContainedSplits
            For RosterSplitNumber As Integer = 0 To RosterShift.Splits.Count - 1
                Dim splitToCheck As ObsaTo.Core.Roster.Split = RosterShift.Splits(RosterSplitNumber)
                ' The comparison below reads its start and end times from this period rather than
                ' from the split directly.
                Dim p As New clPeriod(splitToCheck.StartTime.Date, splitToCheck.StartTime, splitToCheck.EndTime)

                'Check that the role and times are the same
                If p.StartTime.Hour = leaveSplit.Span.StartTime.Hour AndAlso p.StartTime.Minute = leaveSplit.Span.StartTime.Minute AndAlso p.EndTime.Hour = leaveSplit.Span.EndTime.Hour AndAlso p.EndTime.Minute = leaveSplit.Span.EndTime.Minute AndAlso splitToCheck.Role = leaveSplit.RoleType Then
                    MatchCount += 1
                End If
            Next
        Next

        If MatchCount <> leaveRequest.getLeaveShiftStruct.ContainedSplits.Count Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same counting rule as the ObsaTo overload, but it reads the split's StartTime and EndTime
    ''' directly.
    ''' </summary>
    Private Function IsTotalSubmit(ByVal RosterShift As SolriNia.Core.Shift, ByVal leaveRequest As clsLeaveDates.clsLeaveDate) As Boolean
        'This function determines if the leave of a particular staff member matches in time and role to the staff member's leave request.
        Dim MatchCount As Integer = 0
        Dim NumberOfRosterSplits As Integer = RosterShift.Splits.Count

        For Each leaveSplit As clRoster.clSplit In leaveRequest.getLeaveShiftStruct.ContainedSplits
            For RosterSplitNumber As Integer = 0 To RosterShift.Splits.Count - 1
                Dim splitToCheck As SolriNia.Core.Split = RosterShift.Splits(RosterSplitNumber)

                'Check that the role and times are the same
                If splitToCheck.StartTime.Hour = leaveSplit.Span.StartTime.Hour AndAlso splitToCheck.StartTime.Minute = leaveSplit.Span.StartTime.Minute AndAlso splitToCheck.EndTime.Hour = leaveSplit.Span.EndTime.Hour AndAlso splitToCheck.EndTime.Minute = leaveSplit.Span.EndTime.Minute AndAlso splitToCheck.Role = leaveSplit.RoleType Then
                    MatchCount += 1
                End If
            Next
        Next

        If MatchCount <> leaveRequest.getLeaveShiftStruct.ContainedSplits.Count Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same counting rule, but the times are compared as whole values, so the spans must be exactly
    ''' equal, not just equal in hour and minute.
    ''' </summary>
    Private Function IsTotalSubmit(ByVal RosterSplits As clRoster.clSplits, ByVal leaveRequest As clsLeaveDates.clsLeaveDate) As Boolean
        Dim MatchCount As Integer = 0

        For Each leaveSplit As clRoster.clSplit In leaveRequest.getLeaveShiftStruct.ContainedSplits
            For RosterSplitNumber As Integer = 0 To RosterSplits.Count - 1
                Dim splitToCheck As clRoster.clSplit = RosterSplits(RosterSplitNumber)
                If splitToCheck.Span.StartTime = leaveSplit.Span.StartTime AndAlso splitToCheck.Span.EndTime = leaveSplit.Span.EndTime AndAlso splitToCheck.RoleType = leaveSplit.RoleType Then
                    MatchCount += 1
                End If
            Next
        Next

        If MatchCount <> leaveRequest.getLeaveShiftStruct.ContainedSplits.Count Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Merge for the clRoster model: the day loop runs over rawDays, and CombineSplitNonAPI merges
    ''' leave into rows instead of shifts.
    ''' </summary>
    Private Sub PopulateLeaveFOnOldWay()
        Dim CurrentDate As Date = Me.oldClass.RosterStartDate
        Dim StartDate As Date = CurrentDate
        ' End date is start plus the number of raw days; for seven raw days starting on day 1, the
        ' range ends on day 8.
        Dim EndDate As Date = StartDate.AddDays(Me.oldClass.rawDays.Count())

        Me.oldClassLeave = Nothing

        'Collect the IDs of approved and un-deleted part-day leave:
        Dim PartDayReqIDs As List(Of Long) = modSportal_SharedClasses.getPartDayRequestIDs(Cloud.Session.modSession.Username, StartDate, EndDate)

        If Me.oldClassLeave Is Nothing OrElse Me.oldClassLeave.Count = 0 Then
            ' Because the field was cleared above, this fetch always runs.
            Me.oldClassLeave = _comodMain.gLeaveDates.MakeFilteredListByDateRange(StartDate, EndDate)
        End If

        Dim LeaveRequestsToConsider As clsLeaveDates = Me.oldClassLeave
        Dim AnyLeaveAdded As Boolean = False
        Dim DayCount As Integer = 0
        Dim shiftFound As Boolean

        If LeaveRequestsToConsider.Count <= 0 Then
            Exit Sub
        End If

        For Each CurrentDay As clRoster.clDay In Me.oldClass.rawDays
            ' For a weekly roster, processing stops after seven days (DayCount 0 to 6), even if
            ' rawDays holds more.
            If _comodFiles.GarviDex.FortnightlyRoster = False AndAlso DayCount > 6 Then
                Exit For
            End If

            shiftFound = False
            ' Narrowing to the single current day keeps the inner loop to that day's leave only.
            Dim SelectedLeaveItems As clsLeaveDates = LeaveRequestsToConsider.MakeFilteredListByDateRange(CurrentDate, CurrentDate)

            For Each leaveDate As clsLeaveDates.clsLeaveDate In SelectedLeaveItems
                If leaveDate.getDateOfLeave = CurrentDate Then
                    shiftFound = False

                    For Each Row As clRoster.clRow In CurrentDay.Rows
                        'Check if it is the correct staff:
                        If leaveDate.getStaffCode = Row.StaffCode Then
                            ' Rows are matched by staff code; the first matching row decides the
                            ' outcome through the Exit For in both branches.
                            If Not IsTotalSubmit(Row.Splits, leaveDate) Then
                                Dim IsPartDayRequest As Boolean = PartDayReqIDs.Contains(leaveDate.ReqId)
                                shiftFound = True
                                If IsPartDayRequest = False AndAlso _comodFiles.GlobalSettings.Roster.WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.RemoveRosterShift_And_UseLeaveShift Then
                                    Row.Splits.Clear()
                                    Dim ClearedMsg As String = StringTable.StringTable.GetMessageText(643966)
                                    ClearedMsg &= leaveDate.getDateOfLeave.ToString(StringTable.StringTable.GetMessageText(217818))
                                    Me.AddMsg(Row.StaffCode, App.RosterHelpers.CurrentStaff.FullNameFromCode(Row.StaffCode, False, False, False, False), ClearedMsg)
                                Else
                                    Dim LeaveMsg As String = StringTable.StringTable.GetMessageText(644084)
                                    LeaveMsg &= leaveDate.getDateOfLeave.ToString(StringTable.StringTable.GetMessageText(217818))
                                    Me.AddMsg(Row.StaffCode, App.RosterHelpers.CurrentStaff.FullNameFromCode(Row.StaffCode, False, False, False, False), LeaveMsg)
                                End If

                                For Each leaveSplit As clRoster.clSplit In leaveDate.getLeaveShiftStruct.ContainedSplits
                                    ' The staff code is passed along with each leave split.
                                    _comodMain.CombineSplitNonAPI(Row.Splits, leaveSplit, Row.StaffCode)
                                Next
                                ' Set once per merged leave, after all its splits are combined.
                                AnyLeaveAdded = True
                                Exit For
                            ElseIf leaveDate.getStaffCode = Row.StaffCode And IsTotalSubmit(Row.Splits, leaveDate) Then
                                shiftFound = True
                                Exit For
                            End If
                        End If
                    Next

                    If shiftFound = False Then
                        'No row for this staff member: add the leave as a new row.
                        Dim newRow As New clRoster.clRow
                        newRow.StaffCode = leaveDate.getStaffCode
                        ' New rows start with a NORMAL end type.
                        newRow.EndOfShiftType = modEnums.enmSplitEnds.NORMAL
                        For Each leaveSplit As clRoster.clSplit In leaveDate.getLeaveShiftStruct.ContainedSplits
                            If leaveSplit.Department = "" Then
                                leaveSplit.Department = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, leaveDate.getStaffCode)
                            End If
                            ' The leave's splits go straight into the row, with any empty
                            ' department filled in first.
                            newRow.Splits.Add(leaveSplit)
                        Next
                        ' Splits are sorted before the row joins the day.
                        newRow.Splits.SortSplits()
                        CurrentDay.Rows.Add(newRow, False)
                        AnyLeaveAdded = True
                    End If
                End If
            Next

            ' Advances one day in step with the rawDays enumeration, which assumes rawDays is in
            ' date order from RosterStartDate.
            CurrentDate = DateAdd(DateInterval.Day, 1, CurrentDate)
            DayCount += 1
        Next

        If AnyLeaveAdded Then
            RaiseEvent RosterRefreshNeeded()
        End If
    End Sub

End Class
End Namespace
