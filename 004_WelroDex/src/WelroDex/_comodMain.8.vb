' Moves leave data between the shared in-memory leave list and stored files, and converts stored
' text to and from typed objects. SubmitLeaveDatesToPortal reads the portal leave list, merges
' each leave date into it by staff code and date, then writes the whole list back. LoadLeaveDates
' fills the shared gLeaveDates list from the stored leave file for a span of years. ReadAPIObject
' and WriteAPIObject wrap session storage with JSON conversion and show failures in a message
' dialog unless errors are suppressed. CheckIfPubHolsMatchTimesheet checks that a day's
' public-holiday periods and a timesheet's holiday periods are the same set.
Option Explicit On
Option Strict On
Imports ObsaTo
Imports MessageDialogs

Namespace WelroDex
Partial Public Module _comodMain

    Private Sub SubmitLeaveDatesToPortal(ByRef LeaveDates As clsLeaveDates, ParentForm As Form, OldLeaveDates As clsLeaveDates)
        Dim LeaveFile As Core.LeaveList = Nothing
        Dim PortalLeave As Core.LeaveList = Nothing
        ' The portal list is read first because the merge loop below searches and edits
        ' PortalLeave.Items in place before it is written back.
        ReadLeaveAPI2_0(ParentForm, LeaveFile, PortalLeave, False)

        For DateIndex As Integer = 0 To LeaveDates.Count - 1
            Dim LeaveDate As clsLeaveDates.clsLeaveDate = LeaveDates(DateIndex)
            Dim StaffItem As Core.LeaveListItem = Nothing
            Dim DayItem As Core.LeaveItem = Nothing
            Dim StaffIndex As Integer = -1
            Dim DayIndex As Integer = -1

            For ItemIndex As Integer = 0 To PortalLeave.Items.Count - 1
                ' A staff item is matched by comparing its StaffId with the leave date's staff
                ' code converted to Double; the write below converts the same code with CLng.
                If PortalLeave.Items(ItemIndex).StaffId = CDbl(GetLeaveStaffCode(LeaveDate)) Then
                    StaffIndex = ItemIndex
                    StaffItem = PortalLeave.Items(ItemIndex)
                    For DayCount As Integer = 0 To StaffItem.Items.Count - 1
                        If StaffItem.Items(DayCount).Date = LeaveDate.getDateOfLeave.Date Then
                            DayItem = StaffItem.Items(DayCount)
                            DayItem.PortalReqId = LeaveDate.ReqId
                            ' On a matching day the request id is refreshed and the splits are
                            ' emptied, so the split loop below rebuilds them rather than appending
                            ' duplicates.
                            DayItem.Splits.Clear()
                            DayIndex = DayCount
                            Exit For
                        End If
                    Next
                    ' The search stops at the first staff item with a matching id, even if none of
                    ' its days matched this date.
                    Exit For
                End If
            Next

            ' A date flagged for deletion, or one with no shift, only removes an existing day; if
            ' no staff item or day matched, nothing changes.
            If LeaveDate.DeleteThisDate OrElse LeaveDate.getLeaveShiftStruct Is Nothing Then
                If StaffIndex >= 0 Then
                    If DayIndex >= 0 Then
                        ' DayIndex is still valid here because the list has not changed since the
                        ' search found it.
                        PortalLeave.Items(StaffIndex).Items.RemoveAt(DayIndex)
                    End If
                End If
            Else
                ' With no matching staff item, a new staff item and its first day are created
                ' together, so the check below does not add a second day.
                If StaffIndex = -1 Then
                    StaffItem = New Core.LeaveListItem
                    DayItem = New Core.LeaveItem
                    DayItem.PortalReqId = LeaveDate.ReqId
                    StaffItem.Items.Add(DayItem)
                    PortalLeave.Items.Add(StaffItem)
                    StaffIndex = PortalLeave.Items.Count - 1
                End If
                ' This handles a known staff item that has no entry for this date yet.
                If DayItem Is Nothing Then
                    DayItem = New Core.LeaveItem
                    DayItem.PortalReqId = LeaveDate.ReqId
                    StaffItem.Items.Add(DayItem)
                End If
                ' StaffId is set for new and existing staff items alike.
                StaffItem.StaffId = CLng(GetLeaveStaffCode(LeaveDate))
                If LeaveDate.getLeaveShiftStruct IsNot Nothing Then
                    DayItem.Date = LeaveDate.getDateOfLeave.Date
                    DayItem.PortalReqId = LeaveDate.ReqId
                    ' Each shift split becomes one portal split carrying role, department and
                    ' start and end hour and minute; for example, splits 08:00–12:00 and
                    ' 13:00–17:00 give the day two splits.
                    For SplitIndex As Integer = 0 To LeaveDate.getLeaveShiftStruct.ContainedSplits.Count - 1
                        Dim PortalSplit As New Core.LeaveSplit
                        PortalSplit.Role = LeaveDate.getLeaveShiftStruct.ContainedSplits(SplitIndex).RoleType
                        PortalSplit.Department = LeaveDate.getLeaveShiftStruct.ContainedSplits(SplitIndex).Department
                        With LeaveDate.getLeaveShiftStruct.ContainedSplits(SplitIndex).Span
                            PortalSplit.Span.StartTime.Hour = .StartTime.Hour
                            PortalSplit.Span.StartTime.Minute = .StartTime.Minute
                            PortalSplit.Span.EndTime.Hour = .EndTime.Hour
                            PortalSplit.Span.EndTime.Minute = .EndTime.Minute
                        End With
                        DayItem.Splits.Add(PortalSplit)
                    Next
                End If
            End If
        Next

        ' The whole merged list is written once, after every leave date has been applied.
        WriteLeaveAPI2_0(ParentForm, LeaveFile, PortalLeave, True)
    End Sub

    Public Sub LoadLeaveDates(stfUse As clStaff, Form As Form, ForYear As String, Optional LockTheFile As Boolean = False, Optional ReEnableControlsOnSuccess As Boolean = True)
        Dim tmpFile As clLeave = Nothing
        Dim xmlTempLeave As clLeave = Nothing

        Dim StartYear As Integer
        Dim EndYear As Integer
        Dim StartFromDate As Date
        ' With ForYear given, years run from ForYear to two years past the current year; otherwise
        ' from two years before to two years after, so five years in all.
        If ForYear <> "" Then
            StartYear = CInt(ForYear)
            StartFromDate = Now
            StartFromDate = StartFromDate.AddYears(2)
            EndYear = StartFromDate.Year
        Else
            StartFromDate = Now
            StartFromDate = StartFromDate.AddYears(-2)
            StartYear = StartFromDate.Year
            StartFromDate = Now
            StartFromDate = StartFromDate.AddYears(2)
            EndYear = StartFromDate.Year
        End If

        ' The shared list is emptied before reading, so a failed read leaves it empty. The startup
        ' routine below still runs in that case.
        gLeaveDates.Clear()
        If ReadLeave(Form, xmlTempLeave, tmpFile, LockTheFile, "", False, True) Then
            ' Each pass keeps only the requests dated in that year, which limits results to the
            ' year range; the final order comes from the sort below.
            For ReadurYear As Integer = StartYear To EndYear
                For RoundCount As Integer = 0 To tmpFile.Items.Count - 1
                    Dim iLeave As clLeave.Entry = tmpFile.Items(RoundCount)
                    Dim vLeave As Integer = -1
                    vLeave = IndexOfStaff(stfUse, iLeave.StaffCode, True)
                    ' Leave entries whose staff code is not found in stfUse are skipped.
                    If vLeave = -1 Then Continue For
                    For b2 As Integer = 0 To iLeave.LeaveReqs.Count - 1
                        Dim rReq = iLeave.LeaveReqs(b2)
                        Dim DateOfLeave As Date = rReq.Date
                        If DateOfLeave.Year <> ReadurYear Then Continue For
                        Dim tmpLeaveShift As modSubmitted.clShiftStruct = Nothing
                        ' Dates after the staff member's termination are dropped.
                        If stfUse(vLeave).WasTerminatedBefore(DateOfLeave) Then Continue For
                        For b3 As Integer = 0 To rReq.Splits.Count - 1
                            Dim iSplt As clLeave.clSplit = rReq.Splits(b3)
                            ' The first split creates the shift structure, and each later split is
                            ' added to it through AddShiftSplitMinutes.
                            Dim tmpSplit As New clSubmitted.clPaidSplit(New clPeriod(iSplt.Span.StartTime, iSplt.Span.EndTime), iSplt.Role, iSplt.Department, iSplt.Role, False, False, Nothing)
                            If b3 = 0 Then
                                tmpLeaveShift = New modSubmitted.clShiftStruct(tmpSplit)
                            Else
                                AddShiftSplitMinutes(tmpLeaveShift, tmpSplit, False)
                            End If
                        Next
                        ' A request with no splits produces no shift and is not added.
                        If tmpLeaveShift Is Nothing Then Continue For
                        Dim tmpLeaveDate As New clsLeaveDates.clsLeaveDate(iLeave.StaffCode, DateOfLeave, tmpLeaveShift)
                        tmpLeaveDate.ReqId = rReq.ReqId
                        gLeaveDates.Add(tmpLeaveDate)
                    Next
                Next
            Next
        End If
        ' Entries are ordered by calendar date only, ignoring any time of day.
        gLeaveDates.Sort(Function(a, b) a.getDateOfLeave.Date.CompareTo(b.getDateOfLeave.Date))

        ' Passing False for ReEnableControlsOnSuccess skips InvokeStartupRoutine.
        If ReEnableControlsOnSuccess = False Then Exit Sub
        InvokeStartupRoutine()
    End Sub

    'Provides a wrapper to retrieve an object of a particular type from an XML file.
    'must be serialisable and deserialisable inbetween so don't use UI objects or xml will break
    Public Function ReadAPIObject(Of objType)(useTrackerKey As Boolean, ParentForm As Form, Directory As String, FileName As String,
                                      DefaultReturnObject As objType, Optional DoNotBackupOnRestoreOrFail As Boolean = False, Optional SuppressErrors As Boolean = False, Optional ByRef outSuccess As Boolean = False, Optional NoTimeStamp As Boolean = False, Optional NoCompression As Boolean = False) As objType

        ' If the storage read fails, DefaultReturnObject is returned without any parsing.
        ' outSuccess carries the read result back to the caller.
        Dim strRead As String = Cloud.Session.modSession.ReadTheXML(useTrackerKey, Directory, FileName, DoNotBackupOnRestoreOrFail, SuppressErrors, outSuccess, NoTimeStamp, NoCompression)
        If outSuccess = False Then Return DefaultReturnObject

        Dim outObject As objType = DefaultReturnObject
        ' Any number of copies of one fixed trailing character are trimmed before parsing.
        Do Until strRead.EndsWith(ChrW(&H82E0)) = False
            strRead = strRead.Substring(0, strRead.Length - 1)
        Loop
        Try
            outObject = Core.JSONDeserialise(Of objType)(strRead)
        Catch ex As Exception
            If SuppressErrors = False Then
                Dim outError As String = "Error caused reading XML file."
                Do Until ex Is Nothing
                    ' Messages from the whole exception chain, outermost first, are joined with a
                    ' fixed separator character.
                    outError &= ChrW(&H9999) & ex.Message
                    ex = ex.InnerException
                Loop
                If SuppressErrors = False Then MessageBoxCompat.ShowMessage(ParentForm, outError, MsgBoxStyle.OkOnly, Nothing)
            End If
            ' On a parse failure the caller gets DefaultReturnObject, because outObject was never
            ' reassigned, and outSuccess is set to False.
            outSuccess = False
        End Try
        Return outObject
    End Function

    Public Function WriteAPIObject(useTrackerKey As Boolean, ParentForm As Form, Directory As String, FileName As String, ObjectToWrite As Object, Optional NoTimeStamp As Boolean = False, Optional SuppressErrors As Boolean = False, Optional ByRef outError As String = "", Optional NoCompression As Boolean = False) As Boolean

        Dim strOut As String = ""
        Try
            ' A serialisation failure builds the message chain, shows it unless suppressed and
            ' returns False before anything is written.
            strOut = Core.JSONSerialise(ObjectToWrite)
        Catch ex As Exception
            outError = "Error caused reading XML file."
            Do Until ex Is Nothing
                outError &= ChrW(&H9999) & ex.Message
                ex = ex.InnerException
            Loop
            If SuppressErrors = False Then MessageBoxCompat.ShowMessage(ParentForm, outError, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try

        ' A null serialisation result returns False without showing a dialog.
        If strOut Is Nothing Then
            outError = "Error, there was no message to write to storage."
            Return False
        End If
        Try
            ' An exception here is recorded in outError, so success depends on outError being
            ' empty.
            Cloud.Session.modSession.WriteTheXML(useTrackerKey, Directory, FileName, strOut, NoTimeStamp, SuppressErrors, outError, NoCompression)
        Catch ex As Exception
            outError = "Error caused writing XML file."
            Do Until ex Is Nothing
                outError &= ChrW(&H9999) & ex.Message
                ex = ex.InnerException
            Loop
            If SuppressErrors = False Then MessageBoxCompat.ShowMessage(ParentForm, outError, MsgBoxStyle.OkOnly, Nothing)
        End Try
        ' The result is True only when outError is empty after the write attempt.
        Return (outError = "")
    End Function

    Public Function CheckIfPubHolsMatchTimesheet(DateToCheck As Date, TSPubHols As List(Of clPeriod), PubHolsUse As clPubHols, LocHolsUse As clPubHols) As Boolean
        ' GetDaysParts supplies the holiday periods for the day, drawn from both the public and
        ' the local holiday lists.
        Dim PHPeriods = GetDaysParts(DateToCheck, PubHolsUse, LocHolsUse, True, Nothing)
        ' Both empty counts as a match; exactly one empty is a mismatch.
        If PHPeriods.Count = 0 And TSPubHols.Count = 0 Then Return True
        If PHPeriods.Count = 0 And TSPubHols.Count <> 0 Then Return False
        If PHPeriods.Count <> 0 And TSPubHols.Count = 0 Then Return False

        ' Each holiday period must appear in the timesheet list, and the second loop checks the
        ' reverse. Duplicates are ignored, so holidays [A] and timesheet [A, A] still match.
        For Each Period In PHPeriods
            Dim isFound As Boolean = False
            For Each TSPeriod In TSPubHols
                If Period = TSPeriod Then isFound = True
            Next
            If isFound = False Then Return False
        Next

        For Each TSPeriod In TSPubHols
            Dim isFound As Boolean = False
            For Each Period In PHPeriods
                If Period = TSPeriod Then isFound = True
            Next
            If isFound = False Then Return False
        Next
        Return True

    End Function
End Module
End Namespace
