' Brings saved roster files into line with the leave on this form. UpdateRosterDetails compares
' the leave held in WeekendDates with the current LeaveDates and builds keyed lists of leave to
' take out and to put in. It turns the roster file start dates into "start~end" ranges and then
' calls AmendRosterForLeave once per leave split. AmendRosterForLeave edits the roster file whose
' range covers the leave date and records that file's start date in a shared list, which is shown
' to the user at the end. LeaveSplitsMatch decides whether two leave entries hold the same splits.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits Form

    ''' <summary>
    ''' Applies one leave split for one staff member and date to every roster range in RosterDates
    ''' that covers the date. Any Action other than "DELETE" (in any case) adds or merges the split.
    ''' DatesChanged is shared across calls and gains each edited file's start date only once.
    ''' </summary>
    Public Sub AmendRosterForLeave(ByVal StaffCode As String, _
                                       ByVal LeaveDate As Date, _
                                       ByVal RequestId As Long, _
                                       ByVal LeaveItem As clRoster.clSplit, _
                                       ByVal RosterDates As List(Of String), _
                                       ByVal Action As String, _
                                       ByVal DatesChanged As List(Of String))
        Dim ChangeDetails As New List(Of String)
        For a = 0 To RosterDates.Count - 1

            ' Only "start~end" entries are considered; UpdateRosterDetails leaves plain dates for
            ' closed periods, so those files are never touched.
            If RosterDates(a).Contains("~") Then
                Dim StartDate As Date = RosterDates(a).Split("~")(0)
                Dim EndDate As Date = RosterDates(a).Split("~")(1)
                ' Both ends are inclusive, so leave on the last day of a period still finds that
                ' file.
                If LeaveDate >= StartDate And LeaveDate <= EndDate Then
                    Dim aRoster As SolriNia.Core.Roster = Nothing
                    Dim aRoster2 As SolriNia.Core.Roster = Nothing
                    Dim aRosterAPI As Roster = Nothing
                    Dim aRosterAPI2 As Roster = Nothing
                    Dim cROSTER As clRoster = Nothing
                    ' The file is loaded by its start date; when the read fails the range is
                    ' skipped and nothing is written.
                    If _comodSerialise.ReadRoster(Nothing, StartDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, aRoster, aRoster2, aRosterAPI, aRosterAPI2, cROSTER, True, True, False, True, True, False) Then

                        ' The day is looked up in the aRosterAPI2 model, and every later edit is
                        ' made on that model before it is written back.
                        Dim day As Roster.Day = aRosterAPI2.Days(LeaveDate)
                        Dim RosterChanged As Boolean = False
                        If day IsNot Nothing Then
                            Dim StaffFound As Boolean = False
                            ' Only the first shift with the staff code is used, because both exit
                            ' points below stop the loop once the staff member is found.
                            For Each Shift As Roster.Shift In day.Shifts
                                If Shift.StaffCode = StaffCode Then
                                    StaffFound = True
                                    Dim aSplit As Roster.Split = OldSplitToApiSplitv2_0(LeaveItem, LeaveDate)
                                    If Action.ToUpper = "DELETE" Then
                                        ' We're going to remove this from the roster - so try and find it!
                                        For i = 0 To Shift.Splits.Count - 1
                                            With Shift.Splits(i)
                                                ' A split counts as the same leave when role, start
                                                ' time and end time all agree; only the first such
                                                ' split is removed. Exit For follows RemoveAt
                                                ' straight away, so the shifted indexes are never
                                                ' read.
                                                If aSplit.Role = .Role And aSplit.StartTime = .StartTime And aSplit.EndTime = .EndTime Then
                                                    'Must be a matcah!
                                                    Shift.Splits.RemoveAt(i)
                                                    RosterChanged = True
                                                    Exit For
                                                End If
                                            End With
                                        Next

                                    Else
                                        ' When the form is not loaded and the global setting asks
                                        ' for the roster shift to be replaced by leave, the staff
                                        ' member's existing splits are cleared before the leave is
                                        ' merged in. Otherwise the leave is merged alongside them.
                                        ' Each branch records its own message text.
                                        If Not IsFormLoaded AndAlso _comodFiles.GlobalSettings.Roster.WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.RemoveRosterShift_And_UseLeaveShift Then
                                            Shift.Splits.Clear()
                                            Dim aText As String = StringTable.StringTable.GetMessageText(643966)
                                            aText = aText & vbCrLf & App.RosterHelpers.CurrentStaff.FullNameFromCode(Shift.StaffCode, False, False, False, False)
                                            aText = aText & StringTable.StringTable.GetMessageText(126568) & LeaveDate.ToString(StringTable.StringTable.GetMessageText(217818))
                                            aText &= vbCrLf
                                            ChangeDetails.Add(aText)
                                        Else
                                            Dim aText As String = StringTable.StringTable.GetMessageText(644084)
                                            aText = aText & vbCrLf & App.RosterHelpers.CurrentStaff.FullNameFromCode(Shift.StaffCode, False, False, False, False)
                                            aText = aText & StringTable.StringTable.GetMessageText(126568) & LeaveDate.ToString(StringTable.StringTable.GetMessageText(217818))
                                            aText &= vbCrLf
                                            ChangeDetails.Add(aText)

                                        End If
                                        ' The leave split is merged into the shift in both
                                        ' branches, whether or not the splits were cleared first.
                                        _comodMain.CombineSplitAPI(Shift.Splits, aSplit)

                                        RosterChanged = True
                                        Exit For
                                    End If
                                End If
                                ' This stops the search even for a DELETE that matched no split,
                                ' so a second shift for the same staff member is never checked.
                                If StaffFound Then
                                    Exit For
                                End If
                            Next
                            ' A missing staff member gets a new shift holding only the leave
                            ' split, but only when adding; a delete of absent leave does nothing.
                            If Not StaffFound AndAlso Action.ToUpper <> "DELETE" Then
                                Dim NewShift As New Roster.Shift
                                RosterChanged = True
                                NewShift.StaffCode = StaffCode
                                Dim NewSplit As Roster.Split = OldSplitToApiSplitv2_0(LeaveItem, LeaveDate)
                                _comodMain.CombineSplitAPI(NewShift.Splits, NewSplit)
                                day.Shifts.Add(NewShift)
                            End If
                            If RosterChanged Then
                                _comodSerialise.WriteRoster(Me, StartDate, aRoster, aRoster2, False, _comodFiles.StaffAPI, aRosterAPI, aRosterAPI2, cROSTER, True, True, True)
                                ' The key is the file's start date in "dd MMMM yyyy" form, so
                                ' several splits landing in one file are listed only once.
                                If Not DatesChanged.Contains(Format(StartDate, "dd MMMM yyyy")) Then
                                    DatesChanged.Add(Format(StartDate, "dd MMMM yyyy"))
                                End If
                            End If
                        End If
                        ' The file is written back after every successful read, even when nothing
                        ' changed or the day was absent. The only effect of RosterChanged is
                        ' whether the date is reported.
                        If Not RosterChanged Then
                            _comodSerialise.WriteRoster(Me, StartDate, aRoster, aRoster2, False, _comodFiles.StaffAPI, aRosterAPI, aRosterAPI2, cROSTER, True, True, True)
                        End If
                    End If

                End If
            End If


        Next
    End Sub
    ''' <summary>
    ''' Treats both lists as multisets compared by ToString, ignoring order. For example, [A,B,A]
    ''' and [A,A,B] match, but [A,A,B] and [A,B,B] do not, because one A and one B are left over.
    ''' Two empty lists match.
    ''' </summary>
    Public Function LeaveSplitsMatch(ByVal ListOfSplits1 As List(Of clRoster.clSplit), _
                                            ByVal ListOfSplits2 As List(Of clRoster.clSplit)) As Boolean
        Dim Result As Boolean = True
        Dim CutDown1 As New List(Of clRoster.clSplit)
        Dim CutDown2 As New List(Of clRoster.clSplit)
        For Each Item In ListOfSplits1
            ' Clones are removed from, so the callers' split lists stay untouched.
            Dim Clone As clRoster.clSplit = _comodMain.Clone(Of clRoster.clSplit)(Item)
            CutDown1.Add(Clone)
        Next
        For Each Item In ListOfSplits2
            Dim Clone As clRoster.clSplit = _comodMain.Clone(Of clRoster.clSplit)(Item)
            CutDown2.Add(Clone)
        Next
        ' Equal counts are checked first, so both lists emptying together later means a one-to-one
        ' pairing.
        Result = CutDown1.Count = CutDown2.Count
        If Result Then
            ' Walking backwards keeps RemoveAt(i) from shifting the items still to be visited;
            ' each x removes at most one partner.
            For i = CutDown1.Count - 1 To 0 Step -1
                Dim x As clRoster.clSplit = CutDown1(i)
                For a = CutDown2.Count - 1 To 0 Step -1
                    If CutDown2(a).ToString = x.ToString Then
                        ' Matches - so delete them
                        CutDown1.RemoveAt(i)
                        CutDown2.RemoveAt(a)
                        Exit For
                    End If
                Next
            Next
            Result = CutDown1.Count = 0 And CutDown2.Count = 0
        End If

        Return Result
    End Function
    ''' <summary>
    ''' Works out which leave was dropped, changed or added since WeekendDates was filled, then
    ''' removes the old splits before adding the new ones. Changed leave therefore lands in both
    ''' lists and is replaced in the roster. It ends by telling the user which roster files were
    ''' altered.
    ''' </summary>
    Public Sub UpdateRosterDetails()
        Dim D As Integer
        Dim ToRemove As New SortedList
        Dim ToAdd As New SortedList
        Dim WhichChanged As New List(Of String)
        ' Leave on or before this date is ignored in both passes, because the tests use a strict
        ' greater-than.
        Dim FirstOpenDate As Date = App.RosterHelpers.FindFirstUnsubmittedDate()

        ' Leave that has changed or been cancelled since it was loaded
        For Each OldLeave As clsLeaveDates.clsLeaveDate In WeekendDates
            Dim NewLeave As clsLeaveDates.clsLeaveDate = Nothing
            Dim SplitsMatch As Boolean = False
            Dim LeaveStaff As String = OldLeave.getStaffCode
            Dim LeaveDay As Date = OldLeave.getDateOfLeave
            If LeaveDay > FirstOpenDate Then
                If OldLeave.getDateOfLeave >= StartDate And OldLeave.getDateOfLeave <= EndDate Then
                    ' Only the first match by staff and date is compared.
                    Dim Matches As List(Of clsLeaveDates.clsLeaveDate) = LeaveDates.getLeaveFromStaffAndDate(LeaveStaff, LeaveDay, LeaveDay)
                    If Matches.Count > 0 Then
                        NewLeave = Matches(0)
                        Dim OldSplits As List(Of clRoster.clSplit) = OldLeave.getLeaveShiftStruct.ContainedSplits
                        Dim NewSplits As List(Of clRoster.clSplit) = NewLeave.getLeaveShiftStruct.ContainedSplits
                        SplitsMatch = LeaveSplitsMatch(OldSplits, NewSplits)
                    Else
                        NewLeave = Nothing
                        SplitsMatch = False
                    End If
                    ' Old leave is removed when it has vanished, its splits differ, or the new
                    ' entry is flagged for deletion.
                    If Not SplitsMatch Or (NewLeave IsNot Nothing AndAlso NewLeave.DeleteThisDate) Then
                        ' The ToString key stops the same leave from being queued twice. Being a
                        ' SortedList, it also processes entries in key order.
                        If Not ToRemove.ContainsKey(OldLeave.ToString) Then
                            ToRemove.Add(OldLeave.ToString, OldLeave)
                        End If
                    End If
                End If
            End If
        Next

        ' Leave that is new or has changed since it was loaded
        For Each NewLeave As clsLeaveDates.clsLeaveDate In LeaveDates
            Dim SplitsMatch As Boolean = False
            Dim LeaveStaff As String = NewLeave.getStaffCode
            Dim LeaveDay As Date = NewLeave.getDateOfLeave
            ' Leave already flagged for deletion is never added.
            If LeaveDay > FirstOpenDate And Not NewLeave.DeleteThisDate Then
                If NewLeave.getDateOfLeave >= StartDate And NewLeave.getDateOfLeave <= EndDate Then
                    Dim Matches As List(Of clsLeaveDates.clsLeaveDate) = WeekendDates.getLeaveFromStaffAndDate(LeaveStaff, LeaveDay, LeaveDay)
                    If Matches.Count > 0 Then
                        Dim OldLeave As clsLeaveDates.clsLeaveDate = Matches(0)
                        Dim NewSplits As List(Of clRoster.clSplit) = NewLeave.getLeaveShiftStruct.ContainedSplits
                        Dim OldSplits As List(Of clRoster.clSplit) = OldLeave.getLeaveShiftStruct.ContainedSplits
                        SplitsMatch = LeaveSplitsMatch(NewSplits, OldSplits)
                    Else
                        SplitsMatch = False
                    End If
                    If Not SplitsMatch Then
                        If Not ToAdd.ContainsKey(NewLeave.ToString) Then
                            ToAdd.Add(NewLeave.ToString, NewLeave)
                        End If
                    End If
                End If
            End If
        Next

        Dim RosterDates As List(Of String) = _comodMain.GetRosterFileDates(Me, StartDate, True, False, False, True, Cloud.Session.modSession.enumStatus.All, True, False, Nothing)
        ' Adder is the offset to the last day of a file: 13 for a fortnightly roster and 6 for a
        ' weekly one, giving 14 or 7 inclusive days.
        Dim Adder As Integer = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
        For D2 = 0 To RosterDates.Count - 1
            Dim FileStartingDate As Date = CDate(RosterDates(D2))
            ' Only files whose last day falls after FirstOpenDate become ranges. For example, with
            ' a weekly file starting 1 March and FirstOpenDate 8 March, the last day is 7 March,
            ' so that file stays a plain date and is skipped.
            If FileStartingDate.AddDays(Adder) > FirstOpenDate Then
                RosterDates(D2) = Format(FileStartingDate, StringTable.StringTable.GetMessageText(688938)) & "~" & Format(FileStartingDate.AddDays(Adder), StringTable.StringTable.GetMessageText(688938))
            End If
        Next

        If ToRemove.Count > 0 Then
            ' Removals happen only if the user answers Yes; additions below go ahead either way.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(774010), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                For Each OldLeave As clsLeaveDates.clsLeaveDate In ToRemove.Values
                    For Each LeaveItem As clRoster.clSplit In OldLeave.getLeaveShiftStruct.ContainedSplits
                        ' Each split is removed separately, with -1 passed as the request id.
                        AmendRosterForLeave(OldLeave.getStaffCode, OldLeave.getDateOfLeave, -1, LeaveItem, RosterDates, "DELETE", WhichChanged)
                    Next
                Next
            End If
        End If

        ' Additions run after removals, so a changed leave's old splits are gone before its new
        ' ones are merged.
        For Each NewLeave As clsLeaveDates.clsLeaveDate In ToAdd.Values
            For Each LeaveItem As clRoster.clSplit In NewLeave.getLeaveShiftStruct.ContainedSplits
                AmendRosterForLeave(NewLeave.getStaffCode, NewLeave.getDateOfLeave, NewLeave.ReqId, LeaveItem, RosterDates, StringTable.StringTable.GetMessageText(688986), WhichChanged)
            Next
        Next

        ' WhichChanged holds one formatted start date per altered file, and these are listed one
        ' per line between the two message texts.
        If WhichChanged.Count <> 0 Then
            Dim BuildText As String = ""
            For D = 0 To WhichChanged.Count - 1
                BuildText &= WhichChanged(D) & vbCrLf
            Next
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(689006) & BuildText & StringTable.StringTable.GetMessageText(689112), MsgBoxStyle.Exclamation, Nothing)
        End If
    End Sub

End Class
End Namespace
