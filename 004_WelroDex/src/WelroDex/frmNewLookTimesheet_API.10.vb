' Saves the submitted timesheet for the current start date and refreshes the form from it. It
' reads the original and edited copies, copies each grid cell into both the form's timesheet and
' the edited copy, stamps a staff code on the start day's bookmarks, and writes the pair back. It
' then drops shifts of staff hidden at end of day, makes the edited copy the form's timesheet,
' reallocates paid shifts to pay minutes and rebuilds the submit grid. The form's state is
' replaced only after the write, so the recalculation always works on the saved data.
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm, frmNewLookTimesheet_API.INewLookTimesheet

    Private Sub SaveSubmittedTimesheet(ByVal blnAllowToSaveIfInvalid As Boolean, Optional ByVal blnShowProgress As Boolean = True)
        Dim tsEdited As Timesheet
        Dim tsOriginal As Timesheet
        Dim lstCalcCols As List(Of String)
        Dim payGroup As PayGroup
        Dim grpcol As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS
        Dim objGroupCalc As List(Of clGroups.clCalc)
        Dim strRowKey As String
        Dim strRosterText As String
        Dim strColName As String
        Dim intGridCol As Integer
        Dim strStaffCode As String
        Dim strDeptName As String
        Dim dtDay As Date
        Dim strShiftStaffCode As String
        Dim CustAward As CustomisedAward

        ' Read-only forms save nothing and leave the form's timesheet and grid unchanged.
        If _isReadOnly Then
            Return
        End If

        tsOriginal = Nothing
        tsEdited = Nothing

        Dim objSubmitted As clSubmitted = Nothing
        ' Fills tsOriginal and tsEdited; tsEdited is dereferenced below, so this read must produce
        ' it before any grid values are applied.
        _comodSerialise.ReadSubmitted(Me, modSession.Username, StartDate, Global.App.RosterHelpers.CurrentStaff, tsOriginal, tsEdited, objSubmitted, False, blnShowProgress, False)

        lstCalcCols = New List(Of String)

        ' Gathers the column names of every group calc whose Type is 0. A column named by several
        ' calcs is added once per calc.
        For incrGroup = 0 To _payGroup.Groups.Count - 1
            objGroupCalc = _payGroup.Groups(incrGroup).Calc

            If objGroupCalc IsNot Nothing Then
                If CountCalcs(objGroupCalc) > 0 Then
                    For incrGrpCalc = 0 To _payGroup.Groups(incrGroup).Calc.Count - 1
                        If _payGroup.Groups(incrGroup).Calc(incrGrpCalc).Type = 0 Then
                            For Each strCol As String In _payGroup.Groups(incrGroup).Calc(incrGrpCalc).Cols
                                lstCalcCols.Add(strCol)
                            Next
                        End If
                    Next
                End If
            End If
        Next

        For intRow = 0 To CType(GetSubmitGrid(Me), DataGridView).RowCount - 1
            ' Each row is identified by the tag on its row header cell, and the roster text is
            ' looked up for that key.
            strRowKey = CStr(ToStringValue(GetCellTag(GetRowHeaderCell(CType(GetGridRows(GetSubmitGrid(Me)), DataGridViewRowCollection)(intRow)))))
            strRosterText = CStr(GetStaffFirstDepartment(modSession.Username, strRowKey))

            For intCol = 0 To CountColumns(_payGroup.Columns) - 1
                strColName = _payGroup.Columns(intCol).Name
                intGridCol = GetColIndexInGrid(strColName)

                ' Manual columns take roster hours and all other columns take adjustment hours.
                ' Both timesheets receive the same values, so they agree until _timesheet is
                ' replaced below.
                If _payGroup.Columns(intCol).IsManual Then
                    lstCalcCols.Contains(_payGroup.Columns(intCol).Name)
                    ApplyRosterHours(_timesheet, strRowKey, intRow, intCol, intGridCol, strRosterText)
                    ApplyRosterHours(tsEdited, strRowKey, intRow, intCol, intGridCol, strRosterText)
                Else
                    ApplyAdjustmentHours(_timesheet, strRowKey, intRow, intCol, intGridCol)
                    ApplyAdjustmentHours(tsEdited, strRowKey, intRow, intCol, intGridCol)
                End If
            Next
        Next

        If Not _isReadOnly Then
            strStaffCode = ""
            ' The staff code stays empty when there are no staff items; otherwise the first item
            ' supplies it.
            If GetStaffListCount(_comodFiles.StaffAPI.Items) > 0 Then
                strStaffCode = CStr(GetStaffCode(_comodFiles.StaffAPI.Items(0)))
            End If

            ' With end of day by department, each department's bookmark on the start day gets the
            ' same code; otherwise only a single bookmark is set.
            If _comodFiles.GarviDex.EndOfDayByDepartment Then
                For intDept = 0 To CountDepartments(_comodFiles.Depts.Items) - 1
                    strDeptName = _comodFiles.Depts.Items(intDept).Name
                    CType(GetDayAtDate(tsEdited.Days, StartDate), Timesheet.Day).DepartmentInfo(strDeptName).Bookmark.StaffCode = strStaffCode
                Next
            Else
                CType(GetDayAtDate(tsEdited.Days, StartDate), Timesheet.Day).DepartmentInfo("").Bookmark.StaffCode = strStaffCode
            End If

            ' The write happens before hidden shifts are removed, so the saved data keeps them and
            ' only the in-memory copy loses them.
            _comodSerialise.WriteSubmitted(Me, modSession.Username, StartDate, Global.App.RosterHelpers.CurrentStaff, Nothing, True, tsOriginal, tsEdited, True, blnAllowToSaveIfInvalid, blnShowProgress)

            'Shifts hidden at end of day are removed from the edited timesheet.
            For intDay = 0 To tsEdited.Days.Count - 1
                dtDay = StartDate.AddDays(intDay)

                ' Walks shifts from the last index down so that removing one does not shift shifts
                ' not yet visited. For example, with three shifts, removing index 2 leaves indexes
                ' 0 and 1 in place.
                For intShift = CType(GetDayAtDate(tsEdited.Days, dtDay), Timesheet.Day).Shifts.Count - 1 To 0 Step -1
                    strShiftStaffCode = CType(GetDayAtDate(tsEdited.Days, dtDay), Timesheet.Day).Shifts(intShift).StaffCode

                    ' Shifts whose staff code is not in StaffItems are always kept.
                    If StaffItems.ContainsKey(strShiftStaffCode) Then
                        If StaffItems(strShiftStaffCode).SiteInfo(modSession.Username).HideOnEOD Then
                            RemoveShiftAt(CType(GetDayAtDate(tsEdited.Days, dtDay), Timesheet.Day).Shifts, intShift)
                        End If
                    End If
                Next
            Next
        End If

        ' From here on, the recalculation and the grid work on the edited copy.
        _timesheet = tsEdited
        _originalTimesheet = tsOriginal

        payGroup = CType(ConvertLegacyPayGroup(_payGroup), PayGroup)

        Dim strMessage As String = ""
        ' Builds the base timesheet over StartDate to EndDate. The weekly flag is the inverse of
        ' the fortnightly setting.
        grpcol = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, StartDate, EndDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, modSession.Username, Not _comodFiles.GarviDex.FortnightlyTimesheet, payGroup, strMessage, "")

        Dim ai As New Interpreter(_timesheet)

        CustAward = CType(UseCustomisedAward(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), CustomisedAward)

        ' Allocates paid shifts to pay minutes using the base timesheet and the customised award
        ' chosen for the new timesheet.
        ai.AllocateAllPaidShiftsToPayMinutes(Me, modSession.Username, _comodFiles.StaffAPI, StartDate, True, CType(OpenTimesheetWindow(Me, StartDate, True), Timesheet), Nothing, grpcol, False, Not LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), CustAward, False, False, True)

        ' The grid is rebuilt from collated rows of the recalculated timesheet, so it shows the
        ' allocated results rather than the values just entered.
        BuildSubmitGrid(AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(_timesheet), False)

    End Sub

End Class
End Namespace
