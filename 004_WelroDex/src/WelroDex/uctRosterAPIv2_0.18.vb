' Handles a manual-entry request from a roster strip by opening a time-picker dialog that is
' preloaded with the strip's current shift, then passing the returned times to CreateShifts.
' Nothing happens while a control named "ucrStaffSelectAPI" sits on the parent form. In
' roster-by-employee mode each strip stands for one day of one staff member. Otherwise each strip
' is one shift slot of the current day. Both paths copy the existing splits into a fresh clRow as
' hour and minute clTime values marked NORMAL, and they hand the picker's five split slots on only
' when the dialog returns OK.
Imports ObsaTo.Core
Imports ObsaTo
Imports ObsaTo.Core.Shift

Imports MemCompressor
Imports C1.C1Pdf
Imports System.Security.Cryptography
Imports C1.C1Report
Imports frmStaffSelect_API
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1SuperTooltip
Imports App
Imports Rostering.Calculations

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits UserControl
    Implements frmStaffSelect_API.iParent, RosterForms.RosterForm.ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier

    ''' <summary>
    ''' Sender must be a RosterStripAPIv2_0, because the DirectCast below throws for any other type.
    ''' </summary>
    Private Sub RosterStrip_ManualEntry(ByVal Sender As Object)

        Dim bFound As Boolean
        Dim ctl As RosterStripAPIv2_0
        Dim lDayIndex As Integer
        Dim lShiftIndex As Integer
        Dim lVisibleDayIndex As Integer
        Dim sStaffCode As String
        Dim iShiftIndex As Integer
        Dim row As clRoster.clRow
        Dim existingRow As clRoster.clRow
        Dim shiftTimePicker As frmTimePicker
        Dim index As Integer
        Dim lastSplitIndex As Integer
        Dim blankSplit As clRoster.clSplit
        Dim staffCode As String
        Dim newRow As clRoster.clRow
        Dim shiftTimePicker1 As frmTimePicker
        Dim oldRow As clRoster.clRow
        Dim maxSplitIndex As Integer
        Dim newSplit As clRoster.clSplit
        Dim i As Integer

        ' bFound starts True and becomes False only when the staff-select control is found, so the
        ' early return fires exactly while that control is open on the parent form.
        bFound = True
        For Each asCurrent As Control In Me.ParentForm.Controls
            If asCurrent.Name = "ucrStaffSelectAPI" Then
                bFound = False
                Exit For
            End If
        Next
        If Not bFound Then
            Return
        End If

        ctl = DirectCast(Sender, RosterStripAPIv2_0)
        ' The strip name must have an integer after its first underscore. For example, "Strip_3"
        ' gives 3, and a missing or non-numeric part makes the indexing or CInt throw.
        lVisibleDayIndex = CInt(ctl.Name.Split(CChar("_"))(1))
        If Me.mbRosterByEmployee Then
            ' Strips map to days here: with miTopVisibleLine 7 and strip _3 the day index is 10,
            ' which means RosterDate plus 10 days.
            lDayIndex = Me.miTopVisibleLine + lVisibleDayIndex
            sStaffCode = Me.GetStaffCodeForRosterByEmployee()
            lShiftIndex = RosterCalculations2.IndexOfShiftByStaff(Me.mRoster.Days(RosterHelpers.RosterDate.AddDays(lDayIndex)), sStaffCode)
            existingRow = Nothing
            ' An index of -1 means the staff member has no shift that day, so existingRow stays
            ' Nothing, the picker opens empty, and CreateShifts receives -1.
            If lShiftIndex <> -1 Then
                sStaffCode = Me.mRoster.Days(RosterHelpers.RosterDate.AddDays(lDayIndex)).Shifts(lShiftIndex).StaffCode
                row = New clRoster.clRow()
                ' Splits are copied from the strip's ShiftRef rather than from the roster day.
                ' CDate keeps only hour and minute, so any seconds are dropped.
                lastSplitIndex = CInt(ctl.ShiftRef.Splits.Count - 1)
                For index = 0 To lastSplitIndex
                    blankSplit = New clRoster.clSplit()
                    blankSplit.Span.StartTime = New clTime(CDate(ctl.ShiftRef.Splits(index).StartTime).Hour, CDate(ctl.ShiftRef.Splits(index).StartTime).Minute)
                    blankSplit.Span.EndTime = New clTime(CDate(ctl.ShiftRef.Splits(index).EndTime).Hour, CDate(ctl.ShiftRef.Splits(index).EndTime).Minute)
                    row.Splits.Add(blankSplit)
                Next
                row.StaffCode = sStaffCode
                row.EndOfShiftType = enmSplitEnds.NORMAL
                existingRow = row
            End If
            shiftTimePicker = New frmTimePicker(Me.ParentForm, RosterHelpers.RosterDate, RosterHelpers.CurrentStaff, lDayIndex, sStaffCode, existingRow)
            shiftTimePicker.BringToFront()
            ' The dialog is centred against this control's width and height, not against the
            ' parent form.
            shiftTimePicker.Left = CInt((Me.Width - shiftTimePicker.Width) / 2)
            shiftTimePicker.Top = CInt((Me.Height - shiftTimePicker.Height) / 2)
            shiftTimePicker.Focus()
            If (shiftTimePicker.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
                ' The five groups of start, end, next-day flag, department and role are passed in
                ' order, and only an OK result reaches CreateShifts.
                Me.CreateShifts(lShiftIndex, lDayIndex, shiftTimePicker.StaffCode, shiftTimePicker.StartTime1, shiftTimePicker.EndTime1, shiftTimePicker.NextDay1, shiftTimePicker.Department1, shiftTimePicker.Role1, shiftTimePicker.StartTime2, shiftTimePicker.EndTime2, shiftTimePicker.NextDay2, shiftTimePicker.Department2, shiftTimePicker.Role2, shiftTimePicker.StartTime3, shiftTimePicker.EndTime3, shiftTimePicker.NextDay3, shiftTimePicker.Department3, shiftTimePicker.Role3, shiftTimePicker.StartTime4, shiftTimePicker.EndTime4, shiftTimePicker.NextDay4, shiftTimePicker.Department4, shiftTimePicker.Role4, shiftTimePicker.StartTime5, shiftTimePicker.EndTime5, shiftTimePicker.NextDay5, shiftTimePicker.Department5, shiftTimePicker.Role5)
            End If
            ' This return stops the by-employee path from falling through into the per-day
            ' handling below.
            Return
        End If

        staffCode = ""
        oldRow = Nothing
        ' In day mode the strip's Tag holds a shift index within the current day. An index past
        ' the last shift, such as Tag 5 when there are 5 shifts numbered 0 to 4, means an empty
        ' slot, so the staff code stays "" and the picker gets no row.
        iShiftIndex = CInt(ctl.Tag)
        If iShiftIndex <= Me.mRoster.Days(RosterHelpers.RosterDate.AddDays(Me.GetCurrentDayIndex())).Shifts.Count - 1 Then
            staffCode = Me.mRoster.Days(RosterHelpers.RosterDate.AddDays(Me.GetCurrentDayIndex())).Shifts(iShiftIndex).StaffCode
            newRow = New clRoster.clRow()
            ' Unlike the by-employee path, the splits here are read from the stored roster shift
            ' for the current day.
            maxSplitIndex = Me.mRoster.Days(RosterHelpers.RosterDate.AddDays(Me.GetCurrentDayIndex())).Shifts(iShiftIndex).Splits.Count - 1
            For i = 0 To maxSplitIndex
                newSplit = New clRoster.clSplit()
                newSplit.Span.StartTime = New clTime(Me.mRoster.Days(RosterHelpers.RosterDate.AddDays(Me.GetCurrentDayIndex())).Shifts(iShiftIndex).Splits(i).StartTime.Hour, Me.mRoster.Days(RosterHelpers.RosterDate.AddDays(Me.GetCurrentDayIndex())).Shifts(iShiftIndex).Splits(i).StartTime.Minute)
                newSplit.Span.EndTime = New clTime(Me.mRoster.Days(RosterHelpers.RosterDate.AddDays(Me.GetCurrentDayIndex())).Shifts(iShiftIndex).Splits(i).EndTime.Hour, Me.mRoster.Days(RosterHelpers.RosterDate.AddDays(Me.GetCurrentDayIndex())).Shifts(iShiftIndex).Splits(i).EndTime.Minute)
                newRow.Splits.Add(newSplit)
            Next
            newRow.StaffCode = staffCode
            newRow.EndOfShiftType = enmSplitEnds.NORMAL
            oldRow = newRow
        End If
        shiftTimePicker1 = New frmTimePicker(Me.ParentForm, RosterHelpers.RosterDate, RosterHelpers.CurrentStaff, Me.GetCurrentDayIndex(), staffCode, oldRow)
        shiftTimePicker1.BringToFront()
        shiftTimePicker1.Left = CInt((Me.Width - shiftTimePicker1.Width) / 2)
        shiftTimePicker1.Top = CInt((Me.Height - shiftTimePicker1.Height) / 2)
        shiftTimePicker1.Focus()
        If (shiftTimePicker1.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            ' The Tag index is passed unchanged, even when it lies past the day's existing shifts.
            Me.CreateShifts(iShiftIndex, Me.GetCurrentDayIndex(), shiftTimePicker1.StaffCode, shiftTimePicker1.StartTime1, shiftTimePicker1.EndTime1, shiftTimePicker1.NextDay1, shiftTimePicker1.Department1, shiftTimePicker1.Role1, shiftTimePicker1.StartTime2, shiftTimePicker1.EndTime2, shiftTimePicker1.NextDay2, shiftTimePicker1.Department2, shiftTimePicker1.Role2, shiftTimePicker1.StartTime3, shiftTimePicker1.EndTime3, shiftTimePicker1.NextDay3, shiftTimePicker1.Department3, shiftTimePicker1.Role3, shiftTimePicker1.StartTime4, shiftTimePicker1.EndTime4, shiftTimePicker1.NextDay4, shiftTimePicker1.Department4, shiftTimePicker1.Role4, shiftTimePicker1.StartTime5, shiftTimePicker1.EndTime5, shiftTimePicker1.NextDay5, shiftTimePicker1.Department5, shiftTimePicker1.Role5)
        End If

    End Sub

End Class
End Namespace
