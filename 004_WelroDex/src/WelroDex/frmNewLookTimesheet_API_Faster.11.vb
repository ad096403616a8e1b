' Handles the timesheet grid for one period, built on the shared state `_timesheet`, `_payGroup`,
' `dteStartDate` and the grid `ngrSubmit`. A click in a qualifying pay column recalculates that
' row: the row's manual grid values are written into `_timesheet`, the award interpreter runs
' again, and the calculated hours are written back into the non-manual cells. The view,
' adjustments and submit handlers first push the grid into `_timesheet` with
' `SyncTimesheetWithGrid`, then hand the timesheet to a dialog or to the payroll export. Cell
' formatting shows zero or unparsable values as blank.
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0
Imports ObsaTo
Imports ObsaTo.Core


Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm
    Implements frmNewLookTimesheet_API.INewLookTimesheet

#Region "Declarations"

    ''' <summary>
    ''' Start date of the period, passed to the base timesheet lookup, the award interpreter, the
    ''' printing conversion and both dialogs.
    ''' </summary>
    Private dteStartDate As Date

#End Region


    ''' <summary>
    ''' Clicks on header cells give a negative row or column index and are ignored. The grid column
    ''' is matched to a pay group column by name. A recalculation happens only when the match has a
    ''' non-empty AddPCToCol and a non-zero PCToAdd. For example, a column whose PCToAdd is 0 does
    ''' nothing.
    ''' </summary>
    Private Sub HandleCellClick(ByVal a As Object, ByVal b As System.Windows.Forms.DataGridViewCellEventArgs)
        If b.RowIndex < 0 OrElse b.ColumnIndex < 0 Then Exit Sub
        Dim str As String = ngrSubmit.Columns(b.ColumnIndex).Name
        Dim idx As Integer = -1
        Dim lastColIdx As Integer = _payGroup.Columns.Count - 1
        Dim colIdx As Integer

        For colIdx = 0 To lastColIdx
            If _payGroup.Columns(colIdx).Name = str Then
                idx = colIdx
                Exit For
            End If
        Next

        If idx >= 0 Then
            If _payGroup.Columns(idx).AddPCToCol <> "" Then
                If _payGroup.Columns(idx).PCToAdd <> 0 Then
                    RecalcRow(b.RowIndex)
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' The row's header cell Tag holds the key that finds the row in `_timesheet` and in its
    ''' Adjustments. Pay minutes are cleared first so the interpreter rebuilds them from scratch
    ''' instead of adding to stale totals.
    ''' </summary>
    Private Sub RecalcRow(ByVal a As Integer)
        Dim str As String = CStr(ngrSubmit.Rows(a).HeaderCell.Tag)

        Dim rowdata As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRow(_timesheet, str)
        rowdata.ClearPayMinutes()

        Dim PayGroupID As String = CStr(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, rowdata.StaffCode))

        Dim lastColumnIndex As Integer = _payGroup.Columns.Count - 1

        Dim colIdx As Integer
        Dim colName As String
        Dim ColInGridView As Integer

        ' Only manual columns are copied from the grid here, so the interpreter sees what the user
        ' typed. Non-manual cells are overwritten by the loop below.
        For colIdx = 0 To lastColumnIndex

            colName = _payGroup.Columns(colIdx).Name
            ColInGridView = GetColIndexInGrid(colName)

            If (_payGroup.Columns(colIdx).IsManual) Then
                ApplyGridValues(_timesheet, str, a, colIdx, ColInGridView, PayGroupID)
            End If

        Next

        ' The base timesheet is fetched only for this row's staff code. The last flag passes the
        ' opposite of the fortnightly setting.
        Dim NewPayGroup As PayGroup = CType(ToNewPayGroupFormat(_payGroup), PayGroup)
        Dim BaseTS As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, dteStartDate, _endDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Cloud.Session.modSession.Username, Not _comodFiles.GarviDex.FortnightlyTimesheet, NewPayGroup, "", rowdata.StaffCode)

        Dim AwardInterpreter As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(_timesheet)
        Dim CustAward As CustomisedAward = CType(UseCustomisedAward(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), CustomisedAward)
        AwardInterpreter.AllocatePaidShiftsToPayMinutesForRow(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, rowdata, dteStartDate, True, App.RosterHelpers.GetTimesheetForDate(Me, dteStartDate, True), Nothing, BaseTS, Not _comodFiles.GarviDex.FortnightlyTimesheet, CustAward, False, False)

        ' An empty list stands in when the row has no adjustments, so `Hours` still gets a list.
        Dim Adjs As List(Of Timesheet.Adjustment) = New List(Of Timesheet.Adjustment)

        If _timesheet.Adjustments.ContainsKey(str) Then
            Adjs = _timesheet.Adjustments(str)
        End If

        Dim lastTimesheetColumnIndex As Integer = _timesheet.PayGroups.Columns.Count - 1

        For colIdx = 0 To lastTimesheetColumnIndex

            ' Manual columns are skipped so the user's entries stay in the grid.
            If _timesheet.PayGroups.Columns(colIdx).IsManual Then
                Continue For
            End If

            Dim NewHours As Single = 0
            Dim DBMinutes As Single = rowdata.GetSplitColumnMinutes(colIdx)
            Dim ClockHours As Single = TimesheetUtilsv2_0._Adjustment.modAPIAdjustment.Hours(Adjs, colIdx)
            Dim PayColName As String = _timesheet.PayGroups.Columns(colIdx).Name
            Dim ColInGrid As Integer = GetColIndexInGrid(PayColName)
            ' Minutes are rounded to hours at two decimals, then clock adjustment hours are added.
            ' For example, 150 minutes plus 0.25 adjustment hours gives 2.5 + 0.25 = 2.75.
            NewHours = CSng(Math.Round(DBMinutes / 60.0F, 2) + ClockHours)

            ' A zero total is shown as an empty cell, not as a formatted zero.
            ngrSubmit.Rows(a).Cells(ColInGrid).Value = If(NewHours = 0, "", Format(NewHours, CStr(LookupValue(17134))))

        Next
    End Sub

    ''' <summary>
    ''' Non-empty strings are parsed and reformatted, and a parsed zero becomes blank. An empty
    ''' string is left as it is. Any conversion error falls to the Catch and also blanks the cell.
    ''' </summary>
    Private Sub FormatCell(ByVal a As Object, ByVal b As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim tShortNow As Single = 0

        Try

            If TypeOf b.Value Is String Then
                If b.Value <> "" Then
                    tShortNow = CSng(b.Value)
                    If tShortNow <> 0 Then
                        b.Value = Format(tShortNow, CStr(LookupValue(17134)))
                    Else
                        b.Value = ""
                    End If
                End If
            Else
                If b.Value = 0 Then
                    b.Value = ""
                Else
                    tShortNow = CSng(b.Value)
                    b.Value = Format(tShortNow, CStr(LookupValue(17134)))
                End If
            End If

        Catch ex As Exception
            b.Value = ""
        End Try
    End Sub


    ''' <summary>
    ''' The grid is synced into `_timesheet` only when the form is editable. A read-only form shows
    ''' the timesheet as loaded. All paid shifts are then allocated on the converted copy before the
    ''' calculations dialog opens modally.
    ''' </summary>
    Private Sub ViewTimesheet(ByVal a As Object, ByVal b As System.EventArgs) Handles nbtViewCalcs.Click
        If Not _isReadOnly Then
            SyncTimesheetWithGrid(False, True)
        End If

        Dim ClTimesheet As clSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(dteStartDate, _timesheet, False, Nothing)

        Dim CustAward As CustomisedAward = CType(UseCustomisedAward(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), CustomisedAward)
        ClTimesheet.AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff, dteStartDate, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), CType(LoadTimesheetForDate(Me, dteStartDate, True), clSubmitted), Nothing, CType(GetBaseTimesheet(Me, False, "", Not _comodFiles.GarviDex.FortnightlyTimesheet, dteStartDate, _payGroup, True, False), modSubmitted.EightFourTwoWeekBaseTS), False, Not _comodFiles.GarviDex.FortnightlyTimesheet, CustAward, False)

        Dim fStaffCalcs As New frmNewLookViewTimesheetCal(App.RosterHelpers.CurrentStaff, False, Cloud.Session.modSession.Username, _comodFiles.LocOpts.ShowSurnameLast, ClTimesheet, dteStartDate, _isReadOnly)
        fStaffCalcs.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' The sync runs under a waiting overlay. `_isDirty` is cleared because the grid has just been
    ''' written into `_timesheet`. The grid is rebuilt from the rows the dialog returns only when
    ''' the dialog was not cancelled.
    ''' </summary>
    Private Sub ShowAdjustments(ByVal a As Object, ByVal b As System.EventArgs)
        Using waitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            If Not _isReadOnly Then
                SyncTimesheetWithGrid(False, True)
                _isDirty = False
            End If
        End Using

        Dim fAdjustments_API As New frmNewLookAdjustments_API(_timesheet, dteStartDate, _isReadOnly, _departments)
        fAdjustments_API.ShowDialog(Me)
        If Not fAdjustments_API.retCancelled Then
            BuildTimesheetGrid(fAdjustments_API.retCollatedTimesheetRows)
        End If

    End Sub

    ''' <summary>
    ''' Without the submit permission, only a message is shown. The confirmation defaults to No, so
    ''' only an explicit Yes continues.
    ''' </summary>
    Private Sub SubmitTimesheet(ByVal a As Object, ByVal b As System.EventArgs)

        If _comodFiles.Access.Allowed(enumUserPerm.SUBMIT_TIMESHEETS) Then

            Dim re As Timesheet

            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupValue(986760)), MsgBoxStyle.YesNo _
                             Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2, Nothing) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            ' The grid must be synced before `re` is built, or the export would miss unsaved
            ' edits.
            SyncTimesheetWithGrid(False, True)

            If FASTER Then

                ' `FASTER` picks how `re` is produced from `_timesheet`: through APIClone, or
                ' through a JSON serialise and deserialise. Either way, `re` is what goes to the
                ' exporter as the submitted timesheet, next to `_originalTimesheet`.
                re = APIClone(Of Timesheet)(_timesheet)

            Else

                re = JSONDeserialise(Of Timesheet)(CStr(SerialiseToJson(_timesheet, New String() {})))

            End If

            PayrollExport.PayrollExporter.ProcessSubmitted(Me, False, _comodFiles.GarviDex, _comodFiles.GlobalSettings.MYOB, False, _comodFiles.GarviDex.Sites(0).FullSiteName, Cloud.Session.modSession.Username, dteStartDate, Nothing, _originalTimesheet, re, _payDetails, _originalPayDetails, False, True, True)

            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(986954), MsgBoxStyle.Exclamation, Nothing)

            ' Raised only after the export and the confirmation message, so the host closes the
            ' form once submission is done.
            RaiseEvent NeedsClose()

        Else

            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(880828), MsgBoxStyle.OkOnly, Nothing)

        End If

    End Sub

    Public Sub ExtUpdateSubmitted(ByVal ToUpdate As clSubmitted) Implements _comodMain.iSubmitTimesheetForm.ExtUpdateSubmitted

    End Sub

    ''' <summary>
    ''' Local options are read, the flip-times checkbox is copied into them and they are saved. This
    ''' happens before the early exit, so it also runs when there is no `_timesheetSource`.
    ''' </summary>
    Private Sub OnFormLoad(ByVal a As Object, ByVal b As System.EventArgs)

        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.Time.FlipClockTimes = nckFlipTimes.Checked

        SaveLocalOptions(Me)

        If _timesheetSource Is Nothing Then
            Exit Sub
        End If
        ApplyEditState(_timesheetSource, nckFlipTimes.Checked)

    End Sub

End Class
End Namespace
