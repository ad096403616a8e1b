' Copies hours typed into the submit grid into a timesheet object made of dated days, each day
' holding staff shifts, and each shift holding splits with per-column durations. ApplyRosterHours
' puts a grid value on the staff member's first-day shift, creating the shift and a zero-length
' split through CreateSplit when needed. It then zeroes the same timesheet column everywhere else
' for that staff member, so the hours are held in one place only. ApplyAdjustmentHours writes a
' grid value into the timesheet's per-staff adjustments. Both methods read ngrSubmit by row and
' grid column, and use a separate column index inside the timesheet.
Imports SolriNia
Imports Renci.SshNet
Imports System.Data.SqlClient
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports C1.Win.C1SuperTooltip
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits Form

    Implements _comodMain.iSubmitTimesheetForm, INewLookTimesheet


#Region " INewLookTimesheet stuff "

    Private Sub ApplyRosterHours(ByRef tsTimesheet As ObsaTo.Core.Timesheet, ByVal strStaffCode As String, ByVal intRow As Integer, ByVal intTSColumn As Integer, ByVal intGridColumn As Integer, ByVal strDepartment As String)

        'the hours from the grid go on the staff member's shift on the first day of the timesheet
        'the same column is then cleared on the staff member's shifts for all the other days

        Dim sngHours As Single = 0
        Dim intShiftIndex As Integer
        Dim newTSSHift As ObsaTo.Core.Timesheet.Shift
        Dim tsShift As ObsaTo.Core.Timesheet.Shift
        Dim blnOnlyThisColumn As Boolean
        Dim intColumnIterator As Integer
        Dim intColumnKey As Integer
        Dim intSplitIterator As Integer
        Dim newTSDay As ObsaTo.Core.Timesheet.Day
        Dim intDayIterator As Integer
        Dim intShiftIterator As Integer

        ' Any exception while reading the cell leaves sngHours at 0, which takes the clearing
        ' branch below.
        Try

            If Not String.IsNullOrEmpty(ngrSubmit.Rows(intRow).Cells(intGridColumn).Value.ToString()) Then

                If IsNumeric(sngHours = ngrSubmit.Rows(intRow).Cells(intGridColumn).Value) Then

                    sngHours = CSng(ngrSubmit.Rows(intRow).Cells(intGridColumn).Value)

                End If

            End If

        Catch ex As Exception

        End Try

        'get the shift for this staff member on the first day - create one if there is none:

        intShiftIndex = FindShiftIndex(tsTimesheet.Days(tsTimesheet.StartDate), strStaffCode)

        ' FindShiftIndex returns -1 when the first day has no shift for this staff code.
        If intShiftIndex = -1 Then

            newTSSHift = New ObsaTo.Core.Timesheet.Shift

            newTSSHift.StaffCode = strStaffCode

            tsTimesheet.Days(tsTimesheet.StartDate).Shifts.Add(newTSSHift)

            ' The index is looked up again by staff code after the add, so tsShift below is the
            ' shift just created.
            intShiftIndex = FindShiftIndex(tsTimesheet.Days(tsTimesheet.StartDate), strStaffCode)

        End If

        tsShift = tsTimesheet.Days(tsTimesheet.StartDate).Shifts(intShiftIndex)

        If sngHours = 0 Then

            ' A split whose start and end times are equal is the untimed kind that CreateSplit
            ' makes, with both times set to midnight of the start date.
            If tsShift.Splits.Count > 0 AndAlso (tsShift.Splits(0).EndTime - tsShift.Splits(0).StartTime).TotalMinutes = 0 Then

                'a split without times - remove it if no other column holds hours

                blnOnlyThisColumn = True

                For intColumnIterator = 0 To tsShift.Splits(0).TSColumns.Count - 1 Step 1

                    intColumnKey = tsShift.Splits(0).TSColumns.Keys(intColumnIterator)

                    If intColumnKey <> intTSColumn Then

                        If tsShift.Splits(0).TSColumns(intColumnKey).MinsNoSpanTimes1000 <> 0 Then

                            blnOnlyThisColumn = False

                            Exit For

                        End If

                    End If

                Next intColumnIterator

                ' With no hours left in any column, the untimed split is dropped, and any later
                ' split moves into position 0.
                If blnOnlyThisColumn Then

                    tsShift.Splits.RemoveAt(0)

                Else

                    ' Replacing the Column object resets this column only, while the hours in the
                    ' other columns stay on the split.
                    tsShift.Splits(0).TSColumns(intTSColumn) = New ObsaTo.Core.Timesheet.Column

                End If

            Else

                If tsShift.Splits.Count = 0 Then

                    tsShift.Splits.Add(CreateSplit(tsTimesheet.StartDate, strDepartment))

                End If

                ' A split with real times is kept and only this column is set to zero.
                tsShift.Splits(0).TSColumns(intTSColumn).MinsNoSpanTimes1000 = 0

            End If

        Else

            If tsShift.Splits.Count = 0 Then

                tsShift.Splits.Add(CreateSplit(tsTimesheet.StartDate, strDepartment))

            End If

            ' Grid hours become minutes times 1000, so 1.5 hours gives 90000, which is 90 minutes
            ' times 1000.
            tsShift.Splits(0).TSColumns(intTSColumn).MinsNoSpanTimes1000 = CLng(Math.Round(sngHours * 60000))

        End If

        'clear this column on the other splits of the shift:

        For intSplitIterator = 1 To tsShift.Splits.Count - 1 Step 1

            ' Only positive values are reset, and zero or negative entries stay as they are.
            If tsShift.Splits(intSplitIterator).TSColumns(intTSColumn).MinsNoSpanTimes1000 > 0 Then

                tsShift.Splits(intSplitIterator).TSColumns(intTSColumn).MinsNoSpanTimes1000 = 0

            End If

        Next intSplitIterator

        tsShift = Nothing

        'clear this column for the staff member on the remaining days:

        For intDayIterator = 1 To tsTimesheet.Days.Count - 1 Step 1

            ' Days are looked up by date, so day i is taken as StartDate plus i days, up to
            ' Days.Count - 1.
            newTSDay = tsTimesheet.Days(tsTimesheet.StartDate.AddDays(intDayIterator))

            For intShiftIterator = 0 To newTSDay.Shifts.Count - 1 Step 1

                For intSplitIterator = 0 To newTSDay.Shifts(intShiftIterator).Splits.Count - 1 Step 1

                    If newTSDay.Shifts(intShiftIterator).StaffCode = strStaffCode Then

                        If newTSDay.Shifts(intShiftIterator).Splits(intSplitIterator).TSColumns(intTSColumn).MinsNoSpanTimes1000 > 0 Then

                            newTSDay.Shifts(intShiftIterator).Splits(intSplitIterator).TSColumns(intTSColumn).MinsNoSpanTimes1000 = 0

                        End If

                    End If

                Next intSplitIterator

            Next intShiftIterator

            newTSDay = Nothing

        Next intDayIterator

        ' This flag is set after every call, whether or not any hours changed.
        tsTimesheet.AllowancesSavedAtLeastOnce = True

    End Sub


    Private Function CreateSplit(ByVal dtStart As Date, ByVal strDepartment As String) As ObsaTo.Core.Timesheet.Split
        ' Start and end are both set to midnight of dtStart, which gives the zero-length split
        ' that ApplyRosterHours later treats as untimed.
        Return New ObsaTo.Core.Timesheet.Split With {.StartTime = dtStart.Date, .EndTime = dtStart.Date, .Department = strDepartment}
    End Function


    Private Sub ApplyAdjustmentHours(ByRef tsTimesheet As ObsaTo.Core.Timesheet, ByVal strStaffCode As String, ByVal intRow As Integer, ByVal intAdjustmentColumn As Integer, ByVal intGridColumn As Integer)

        Dim strHours As String
        Dim sngHours As Single

        ' A value of -1 means the column is not in the grid, so nothing is written.
        If intGridColumn = -1 Then Exit Sub

        ' The hours are read from the cell's Tag, not its Value.
        strHours = CStr(ngrSubmit.Rows(intRow).Cells(intGridColumn).Tag.ToString())

        ' An empty Tag counts as zero hours.
        sngHours = If(strHours <> "", CSng(strHours), 0)

        ' A zero value creates no new adjustment entry, but it still overwrites the value of a
        ' staff member who already has one.
        If tsTimesheet.Adjustments.ContainsKey(strStaffCode) OrElse sngHours <> 0 Then

            TimesheetUtilsv2_0._Adjustment.modAPIAdjustment.Hours(tsTimesheet.Adjustments(strStaffCode), intAdjustmentColumn) = If(strHours = "", 0, CSng(strHours))

        End If

    End Sub

#End Region


End Class
End Namespace
