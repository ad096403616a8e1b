' Copies the submit grid's values back into the timesheet and reruns pay allocation so the grid
' can be rebuilt from the result. SyncTimesheetWithGrid reads the submitted timesheets and applies
' each grid cell to both the current and the freshly read timesheet. Non-manual columns go through
' ApplyAdjustments as per-staff adjustment hours taken from the cell Tag. Manual columns go
' through ApplyGridValues into one split on the first day. The timesheet is written back before
' hidden staff are dropped, then award allocation and BuildTimesheetGrid run on the result.
Option Strict Off
Option Explicit On

Imports C1.C1Report

Imports System.Drawing.Printing
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm
    Implements frmNewLookTimesheet_API.INewLookTimesheet

    Private Sub SyncTimesheetWithGrid(ByVal blnWriteMode As Boolean, Optional ByVal blnLoadMode As Boolean = True)

        If _isReadOnly Then
            Exit Sub
        End If

        Dim objRawTimesheet As ObsaTo.Core.Timesheet = Nothing
        Dim objTimesheet As ObsaTo.Core.Timesheet = Nothing
        ' Both locals start as Nothing, yet objTimesheet.Days is read below and both are stored in
        ' fields, so this call must supply them.
        _comodSerialise.ReadSubmitted(Me, modSession.Username, _startDate, App.RosterHelpers.CurrentStaff, objRawTimesheet, objTimesheet, Nothing, False, blnLoadMode, False)

        'The columns that are worked out from hours
        Dim listHourCols As New List(Of String)
        ' Gathers every column named by a Set_to_be_the_same_as_column calc across all groups; a
        ' column named by several calcs appears more than once.
        For intGroup As Integer = 0 To _payGroup.Groups.Count - 1
            Dim listCalcs As List(Of clGroups.clCalc) = _payGroup.Groups(intGroup).Calc
            If listCalcs IsNot Nothing AndAlso listCalcs.Count > 0 Then
                For intCalc As Integer = 0 To _payGroup.Groups(intGroup).Calc.Count - 1
                    If _payGroup.Groups(intGroup).Calc(intCalc).Type = modEnums.enmCalcType.Set_to_be_the_same_as_column Then
                        For Each strCol As String In _payGroup.Groups(intGroup).Calc(intCalc).Cols
                            listHourCols.Add(strCol)
                        Next
                    End If
                Next
            End If
        Next

        'Copy the grid values into the timesheets
        For intRow As Integer = 0 To ngrSubmit.Rows.Count - 1
            ' The staff code for a row is kept in its header cell's Tag, and the first department
            ' found for that staff is used for any split created for them.
            Dim strStaffCode As String = CStr(ngrSubmit.Rows(intRow).HeaderCell.Tag)
            Dim strDept As String = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(modSession.Username, strStaffCode)

            For intCol As Integer = 0 To _payGroup.Columns.Count - 1
                Dim strColName As String = _payGroup.Columns(intCol).Name
                Dim intGridCol As Integer = GetColIndexInGrid(strColName)

                ' Each value is applied to both _timesheet and the freshly read objTimesheet, but
                ' only objTimesheet is kept, replacing _timesheet below.
                If Not _payGroup.Columns(intCol).IsManual Then
                    ApplyAdjustments(_timesheet, strStaffCode, intRow, intCol, intGridCol)
                    ApplyAdjustments(objTimesheet, strStaffCode, intRow, intCol, intGridCol)
                Else
                    listHourCols.Contains(_payGroup.Columns(intCol).Name)
                    ApplyGridValues(_timesheet, strStaffCode, intRow, intCol, intGridCol, strDept)
                    ApplyGridValues(objTimesheet, strStaffCode, intRow, intCol, intGridCol, strDept)
                End If
            Next
        Next

        If Not _isReadOnly Then
            ' Writing happens after every grid value is applied, so the saved copy holds the
            ' edits, and before hidden staff are removed, so their shifts are still saved.
            _comodSerialise.WriteSubmitted(Me, modSession.Username, _startDate, App.RosterHelpers.CurrentStaff, Nothing, True, objRawTimesheet, objTimesheet, True, blnWriteMode, blnLoadMode)

            'Take out the shifts of staff that are hidden on EOD
            For intDay As Integer = 0 To objTimesheet.Days.Count - 1
                ' Days is indexed by date, so day N of the loop is _startDate plus N days.
                Dim dteDay As Date = _startDate.AddDays(intDay)
                ' Runs backwards so RemoveAt does not shift a not-yet-visited shift into the
                ' current index; removing index 1 of 3 leaves index 0 still to visit.
                For intShift As Integer = objTimesheet.Days(dteDay).Shifts.Count - 1 To 0 Step -1
                    Dim strShiftStaff As String = objTimesheet.Days(dteDay).Shifts(intShift).StaffCode
                    ' Staff missing from _staffItems are kept; only those whose site info for the
                    ' current user sets HideOnEOD are removed.
                    If _staffItems.ContainsKey(strShiftStaff) AndAlso _staffItems(strShiftStaff).SiteInfo(modSession.Username).HideOnEOD Then
                        objTimesheet.Days(dteDay).Shifts.RemoveAt(intShift)
                    End If
                Next
            Next
        End If

        ' The edited copy becomes the working timesheet and the unedited raw copy becomes the
        ' baseline.
        _timesheet = objTimesheet
        _originalTimesheet = objRawTimesheet

        Dim objPayGroup As ObsaTo.Core.PayGroup = ToNewPayGroupFormat(_payGroup)
        Dim objBaseTimesheet As modAPIAwardv2_0.EightFourTwoWeekBaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, _startDate, _endDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, modSession.Username, Not _comodFiles.GarviDex.FortnightlyTimesheet, objPayGroup, "", "")

        Dim objInterpreter As New modAPIAwardv2_0.Interpreter(_timesheet)
        Dim customPayGroup As ObsaTo.Core.CustomisedAward = UseCustomisedAward(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
        ' Allocation runs on the new _timesheet, using the base timesheet built just above and the
        ' customised award, before the grid is rebuilt from it.
        objInterpreter.AllocateAllPaidShiftsToPayMinutes(Me, modSession.Username, _comodFiles.StaffAPI, _startDate, True, App.RosterHelpers.GetTimesheetForDate(Me, _startDate, True), Nothing, objBaseTimesheet, False, Not _comodFiles.GarviDex.FortnightlyTimesheet, customPayGroup, False, False, True)

        BuildTimesheetGrid(modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(_timesheet))

    End Sub

    Private Sub ApplyGridValues(ByRef objTimesheet As ObsaTo.Core.Timesheet, ByVal strStaffCode As String, ByVal intRow As Integer, ByVal intColumn As Integer, ByVal intGridCol As Integer, ByVal strDept As String)

        Dim objShift As ObsaTo.Core.Timesheet.Shift
        Dim objDay As ObsaTo.Core.Timesheet.Day
        Dim blnRemoveSplit As Boolean
        Dim intColKey As Integer

        Dim sngValue As Single = 0
        Try
            ' Any cell that cannot be converted, such as an empty or non-numeric value, leaves the
            ' value at 0.
            sngValue = CSng(ngrSubmit.Rows(intRow).Cells(intGridCol).Value)
        Catch ex As Exception
        End Try

        'Find the staff member's shift on the first day, or add one
        Dim intShift As Integer = IndexOfShift(objTimesheet.Days(objTimesheet.StartDate), strStaffCode)
        If intShift = -1 Then
            Dim objNewShift As New ObsaTo.Core.Timesheet.Shift
            objNewShift.StaffCode = strStaffCode
            objTimesheet.Days(objTimesheet.StartDate).Shifts.Add(objNewShift)
            ' The index is looked up again after adding, so the shift used is whichever one
            ' IndexOfShift finds for this staff.
            intShift = IndexOfShift(objTimesheet.Days(objTimesheet.StartDate), strStaffCode)
        End If

        objShift = objTimesheet.Days(objTimesheet.StartDate).Shifts(intShift)

        If sngValue = 0 Then
            ' A split whose start equals its end carries only column values, which is what
            ' CreateSplit makes.
            If objShift.Splits.Count > 0 AndAlso (objShift.Splits(0).EndTime - objShift.Splits(0).StartTime).TotalMinutes = 0 Then
                'Remove the split if no other column has a value
                blnRemoveSplit = True
                ' The split is removed only when every other column on it is 0; otherwise just
                ' this column is reset to a new Column.
                For intKey As Integer = 0 To objShift.Splits(0).TSColumns.Count - 1
                    intColKey = objShift.Splits(0).TSColumns.Keys(intKey)
                    If intColKey <> intColumn Then
                        If objShift.Splits(0).TSColumns(intColKey).MinsNoSpanTimes1000 <> 0 Then
                            blnRemoveSplit = False
                            Exit For
                        End If
                    End If
                Next

                If blnRemoveSplit Then
                    objShift.Splits.RemoveAt(0)
                Else
                    objShift.Splits(0).TSColumns(intColumn) = New ObsaTo.Core.Timesheet.Column
                End If
            Else
                ' A zero value with no split still creates an empty split so the column can be set
                ' to 0.
                If objShift.Splits.Count = 0 Then
                    objShift.Splits.Add(CreateSplit(objTimesheet.StartDate, strDept))
                End If
                objShift.Splits(0).TSColumns(intColumn).MinsNoSpanTimes1000 = 0
            End If
        Else
            If objShift.Splits.Count = 0 Then
                objShift.Splits.Add(CreateSplit(objTimesheet.StartDate, strDept))
            End If
            ' Hours are stored as minutes times 1000; 7.5 hours gives 7.5 * 60000 = 450000.
            objShift.Splits(0).TSColumns(intColumn).MinsNoSpanTimes1000 = CLng(sngValue * 60000)
        End If

        objShift = Nothing

        'The value is kept on the first day only, clear it on the other days
        For intDay As Integer = 1 To objTimesheet.Days.Count - 1
            objDay = objTimesheet.Days(objTimesheet.StartDate.AddDays(intDay))
            For intDayShift As Integer = 0 To objDay.Shifts.Count - 1
                For intSplit As Integer = 0 To objDay.Shifts(intDayShift).Splits.Count - 1
                    If objDay.Shifts(intDayShift).StaffCode = strStaffCode AndAlso objDay.Shifts(intDayShift).Splits(intSplit).TSColumns(intColumn).MinsNoSpanTimes1000 > 0 Then
                        objDay.Shifts(intDayShift).Splits(intSplit).TSColumns(intColumn).MinsNoSpanTimes1000 = 0
                    End If
                Next
            Next
            objDay = Nothing
        Next

        objTimesheet.AllowancesSavedAtLeastOnce = True

    End Sub

    Private Function CreateSplit(ByVal dteDate As Date, ByVal strDept As String) As ObsaTo.Core.Timesheet.Split
        ' Start and end are both midnight of the date, giving a zero-length split that holds
        ' values without adding worked time.
        Return New ObsaTo.Core.Timesheet.Split() With {.StartTime = dteDate.Date, .EndTime = dteDate.Date, .Department = strDept}
    End Function

    Private Sub ApplyAdjustments(ByRef objTimesheet As ObsaTo.Core.Timesheet, ByVal strStaffCode As String, ByVal intRow As Integer, ByVal intColumn As Integer, ByVal intGridCol As Integer)

        Dim strValue As String
        Dim sngHours As Single

        ' A column with no grid index has no cell to read, so no adjustment is made.
        If intGridCol = -1 Then
            Exit Sub
        End If

        strValue = CStr(ngrSubmit.Rows(intRow).Cells(intGridCol).Tag)
        ' Adjustments come from the cell Tag, not its Value; an empty Tag counts as 0 hours.
        sngHours = If(strValue <> "", CSng(strValue), 0)

        ' An adjustment is written only for staff who already have one or when hours are non-zero.
        ' An empty Tag with no existing entry does nothing. An existing entry with an empty Tag is
        ' reset to 0, and a Tag of 2.5 sets 2.5 hours for this column.
        If objTimesheet.Adjustments.ContainsKey(strStaffCode) OrElse sngHours <> 0 Then
            TimesheetUtilsv2_0._Adjustment.modAPIAdjustment.Hours(objTimesheet.Adjustments(strStaffCode), intColumn) = If(strValue = "", 0, CSng(strValue))
        End If

    End Sub

End Class
End Namespace
