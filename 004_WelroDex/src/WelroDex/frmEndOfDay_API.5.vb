' Works out the state and caption of the end-of-day form's action buttons, turns an integer
' position into a row index using margin and row-height arithmetic, and reads and saves a
' shift-insert minute value held in location options. It also cleans one day's timesheet shifts.
' RemoveOverlappingShifts drops splits that overlap within a shift, then calls TrimShiftSplits
' twice per shift, once for the same staff code's shift from the previous day and once for the
' next day.
Option Explicit On

Imports System.Math
Imports System.Runtime.CompilerServices
Imports C1.Win.C1Report
Imports System.ServiceModel
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits Form

    ''' <summary>
    ''' All three buttons are enabled first and only then switched off, so a form that was locked
    ''' earlier is unlocked again once it is neither processed nor restricted.
    ''' </summary>
    Private Sub UpdateButtonStates()
        SetControlEnabled(GetResetButton(Me), True)
        SetControlEnabled(GetOkButton(Me), True)
        SetControlEnabled(GetSaveAsIncompleteButton(Me), True)
        ' AlreadyProcessed is form-level state, set here from the batch date compared with the
        ' timesheet start date.
        AlreadyProcessed = _endOfDayDate > mtTimesheetStartDate
        If AlreadyProcessed OrElse Not CanEditEndOfDay() Then
            CType(GetOkButton(Me), Control).Enabled = False
            CType(GetResetButton(Me), Control).Enabled = False
            SetControlEnabled(GetSaveAsIncompleteButton(Me), False)
        End If

        If Not AlreadyProcessed Then Exit Sub
        ' The EndsWith check keeps repeated calls from adding the suffix to the caption again.
        If Not Me.Text.EndsWith(" - BATCH already processed") Then Me.Text &= " - BATCH already processed"
    End Sub
    Private Function CalculateSalesPeriod(ByVal day As Integer, Optional ByVal toNext As Boolean = False) As Integer
        Dim lastday As Integer
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' With toNext the quotient is rounded down, otherwise any remainder rounds it up. For
            ' example, with offset 120 and divisor 50 the result is 2 with toNext and 3 without.
            If toNext Then Return CInt(Math.Floor((day - TopMargin) / (RowHeight + 22 + HeaderHeight)))
            If (day - TopMargin) Mod (RowHeight + 22 + HeaderHeight) > 0 Then Return CInt(Math.Floor((day - TopMargin) / (RowHeight + 22 + HeaderHeight)) + 1)
            Return CInt((day - TopMargin) / (RowHeight + 22 + HeaderHeight))
        End If
        ' CInt rounds halves to even, so a quotient of 2.5 becomes 2. toNext then takes one more
        ' away.
        lastday = CInt((day - 151 - TopMargin) / (RowHeight + 22 + HeaderHeight) - If(toNext, 1, 0))
        ' A negative index is replaced by 9 before the sales adjustments below.
        If lastday < 0 Then lastday = 9
        If SiteSettings.ShowSales Then Return lastday - 1
        If GarviDex.UseCostCentres Then
            If GarviDex.ForceSalesByCostCentre Then Return lastday - 1
        End If
        Return lastday
    End Function


    Private Function GetLastInsertShiftMinutes() As Integer
        ' Options are reloaded before the read, so the value returned is the stored one.
        ReadLocOpts(Me, "", "")
        Return LocOpts.LastInsertIntoShiftMinutes
    End Function


    Private Sub SetLastInsertShiftMinutes(ByVal value As Integer)
        ReadLocOpts(Me, "", "")
        LocOpts.LastInsertIntoShiftMinutes = value
        ' The change is written back straight away, so the next read sees it.
        _comodSerialise.WriteLocOpts(Me)
    End Sub

    Public Sub RemoveOverlappingShifts(ByRef TshUse As Timesheet, tDate As Date)
        Dim Tday As Timesheet.Day = TshUse.Days(tDate)
        For i = 0 To Tday.Shifts.Count - 1
            Dim UseStaffCode As String = Tday.Shifts(i).StaffCode
            Dim PrevShift As Roster.Shift = FindShiftFromPreviousDay(UseStaffCode)
            Dim NextShift As Roster.Shift = FindShiftFromNextDay(UseStaffCode)
            ' Walking backwards lets RemoveAt work without moving splits not yet visited. Each
            ' split is checked against the earlier ones, so of two overlapping splits the later
            ' one is removed.
            For j = Tday.Shifts(i).Splits.Count - 1 To 0 Step -1
                Dim Start As Date = Tday.Shifts(i).Splits(j).StartTime
                Dim Finish As Date = Tday.Shifts(i).Splits(j).EndTime
                For k = j - 1 To 0 Step -1
                    Dim OtherStart As Date = Tday.Shifts(i).Splits(k).StartTime
                    Dim OtherFinish As Date = Tday.Shifts(i).Splits(k).EndTime
                    If TimesheetUtilsv2_0.modAPITimesheetv2_0.OverlapMinutes(Start, Finish, OtherStart, OtherFinish) > 0 Then
                        Tday.Shifts(i).Splits.RemoveAt(j)
                        Exit For
                    End If
                Next
            Next
            TrimShiftSplits(Tday.Shifts(i), PrevShift)
            TrimShiftSplits(Tday.Shifts(i), NextShift)
        Next
        Tday = Nothing
    End Sub

    Private Sub TrimShiftSplits(ByRef ShiftToTrim As Timesheet.Shift, RosShift As Roster.Shift)
        Dim WorkShift As Timesheet.Shift = ShiftToTrim
        For e As Integer = WorkShift.Splits.Count - 1 To 0 Step -1
            For m = 0 To RosShift.Splits.Count - 1
                ' A split that starts inside the adjacent shift's split has its start moved to
                ' that split's end. If it lies wholly inside, it is removed, and Exit For stops
                ' the loop from using index e again.
                If WorkShift.Splits(e).StartTime >= RosShift.Splits(m).StartTime AndAlso WorkShift.Splits(e).StartTime <= RosShift.Splits(m).EndTime Then
                    If WorkShift.Splits(e).EndTime > RosShift.Splits(m).EndTime Then
                        WorkShift.Splits(e).StartTime = RosShift.Splits(m).EndTime
                    Else
                        WorkShift.Splits.RemoveAt(e)
                        Exit For
                    End If
                ElseIf WorkShift.Splits(e).EndTime >= RosShift.Splits(m).StartTime AndAlso WorkShift.Splits(e).EndTime <= RosShift.Splits(m).EndTime Then
                    ' A split that ends inside the adjacent shift's split is cut back to end where
                    ' that split starts.
                    WorkShift.Splits(e).EndTime = RosShift.Splits(m).StartTime
                ElseIf WorkShift.Splits(e).StartTime <= RosShift.Splits(m).StartTime AndAlso WorkShift.Splits(e).EndTime >= RosShift.Splits(m).EndTime Then
                    ' A split that spans the adjacent split is cut in two. For 08:00–17:00 around
                    ' 12:00–13:00, a clone for 08:00–12:00 is appended and the original becomes
                    ' 13:00–17:00. Because the outer loop counts down, the appended clone is not
                    ' checked again.
                    Dim SplitStart As Date = WorkShift.Splits(e).StartTime
                    Dim NewSplit As Timesheet.Split = Clone(Of Timesheet.Split)(WorkShift.Splits(e))
                    NewSplit.StartTime = SplitStart
                    NewSplit.EndTime = RosShift.Splits(m).StartTime
                    WorkShift.Splits.Add(NewSplit)
                    WorkShift.Splits(e).StartTime = RosShift.Splits(m).EndTime
                End If
            Next
        Next
        WorkShift = Nothing
    End Sub

End Class
End Namespace
