' Handles the submission form's grid and button events: recalculating one row's pay columns after
' a cell click, formatting grid values, opening the calculation and adjustment dialogs, submitting
' to payroll export and answering a close request. RecalculateRow rebuilds a single grid row from
' the shared _timesheet by resetting its collated row, applying roster hours to manual columns,
' allocating paid shifts through the award interpreter and writing the hours back into ngrSubmit.
' Several handlers call SaveSubmittedTimesheet before using _timesheet, and the submit and close
' paths end by raising NeedsClose.
Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
	Inherits System.Windows.Forms.Form
	Implements _comodMain.iSubmitTimesheetForm, frmNewLookTimesheet_API.INewLookTimesheet

	''' <summary>
	''' Clicks on header cells, on grid columns with no matching pay group column, or with no
	''' percentage to add, do not trigger a recalculation.
	''' </summary>
	Private Sub OnGridCellClick(sender As Object, e As DataGridViewCellEventArgs)
		' Stays -1 when no pay group column has the clicked grid column's name, which skips the
		' recalculation below.
		Dim colIndex As Integer = -1
		If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
		Dim colName As String = ngrSubmit.Columns(e.ColumnIndex).Name

		' Columns are matched by name, not position; if two pay group columns share a name, the
		' first one wins.
		For i As Integer = 0 To _payGroup.Columns.Count - 1
			If _payGroup.Columns(i).Name = colName Then
				colIndex = i
				Exit For
			End If
		Next

		If colIndex >= 0 Then
			If _payGroup.Columns(colIndex).AddPCToCol <> "" Then
				If _payGroup.Columns(colIndex).PCToAdd <> 0 Then
					RecalculateRow(e.RowIndex)
				End If
			End If
		End If
	End Sub

	Private Sub RecalculateRow(rowIndex As Integer)
		Dim rowKey As String
		Dim collatedRow As WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow
		Dim departmentName As String
		Dim apiPayGroup As ObsaTo.Core.PayGroup
		Dim adjustments As List(Of ObsaTo.Core.Timesheet.Adjustment)
		Dim baseTS As WelroDex.AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS
		Dim customAward As ObsaTo.Core.CustomisedAward
		Dim cellHours As Single

		' The header cell's Tag holds the row key, which selects both the collated row and this
		' row's adjustments entry.
		rowKey = CStr(ngrSubmit.Rows(rowIndex).HeaderCell.Tag)
		collatedRow = WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRow(_timesheet, rowKey)
		' Runs before roster hours are applied and paid shifts are allocated, so those steps start
		' from the reset row.
		ResetRowPayMinutes(collatedRow)
		departmentName = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(WelroDex.Cloud.Session.modSession.Username, collatedRow.StaffCode)

		' Only manual columns receive roster hours here, though the grid index is looked up for
		' every column.
		For colIdx As Integer = 0 To _payGroup.Columns.Count - 1
			Dim colName As String = _payGroup.Columns(colIdx).Name
			Dim gridCol As Integer = GetColIndexInGrid(colName)
			If _payGroup.Columns(colIdx).IsManual Then
				ApplyRosterHours(_timesheet, rowKey, rowIndex, colIdx, gridCol, departmentName)
			End If
		Next

		apiPayGroup = CType(ConvertLegacyPayGroup(_payGroup), ObsaTo.Core.PayGroup)

		' The flag passed as Not FortnightlyTimesheetFromDates is True when the date range is not
		' fortnightly; the same expression is passed again to the allocation call below.
		baseTS = WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, StartDate, EndDate, False,
			_comodFiles.GarviDex.ThisLocationIsPayrollBureau, WelroDex.Cloud.Session.modSession.Username,
			Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate), apiPayGroup, "", collatedRow.StaffCode)

		Dim awardInterpreter As New WelroDex.AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(_timesheet)
		' The award comes from UseCustomisedAwardFromTimesheetOrServer, with the batch entry as
		' the fallback argument.
		customAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
		awardInterpreter.AllocatePaidShiftsToPayMinutesForRow(Me, WelroDex.Cloud.Session.modSession.Username, _comodFiles.StaffAPI, collatedRow, StartDate, True,
			App.RosterHelpers.GetTimesheetForDate(Me, StartDate, True), Nothing, baseTS,
			Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate), customAward, False, False)

		' An empty list stands in when the row has no adjustments, so Hours always receives a
		' list.
		adjustments = New List(Of ObsaTo.Core.Timesheet.Adjustment)
		If _timesheet.Adjustments.ContainsKey(rowKey) Then
			adjustments = _timesheet.Adjustments(rowKey)
		End If

		' Only non-manual columns are written back, so values typed into manual columns are kept;
		' the loop reads _timesheet.PayGroups, not _payGroup.
		For payCol As Integer = 0 To _timesheet.PayGroups.Columns.Count - 1
			If Not _timesheet.PayGroups.Columns(payCol).IsManual Then
				Dim splitMinutes As Single = GetSplitMinutesForColumn(collatedRow, payCol)
				Dim adjustHours As Single = WelroDex.TimesheetUtilsv2_0._Adjustment.modAPIAdjustment.Hours(adjustments, payCol)
				Dim payColName As String = _timesheet.PayGroups.Columns(payCol).Name
				Dim gridColIdx As Integer = GetColIndexInGrid(payColName)
				' Minutes are rounded to hours before adjustments are added: 135 minutes gives
				' 2.25, and an adjustment of 0.5 makes 2.75.
				cellHours = CSng(Math.Round(splitMinutes / 60.0F, 2) + adjustHours)
				' Zero hours leave the cell blank; other values use the format text from the
				' string table.
				ngrSubmit.Rows(rowIndex).Cells(gridColIdx).Value = If(cellHours = 0, "", Format(cellHours, StringTable.StringTable.GetMessageText(17134)))
			End If
		Next
	End Sub

	''' <summary>
	''' Non-empty strings are parsed and reformatted, zero values become blank, and any conversion
	''' failure (such as text that is not a number) also blanks the cell through the Catch.
	''' </summary>
	Private Sub OnGridCellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
		Dim cellValue As Single = 0
		Try
			If TypeOf e.Value Is String Then
				If e.Value <> "" Then
					cellValue = CSng(e.Value)
					If cellValue <> 0 Then
						e.Value = Format(cellValue, StringTable.StringTable.GetMessageText(17134))
					Else
						e.Value = ""
					End If
				End If
			Else
				If e.Value = 0 Then
					e.Value = ""
				Else
					cellValue = CSng(e.Value)
					e.Value = Format(cellValue, StringTable.StringTable.GetMessageText(17134))
				End If
			End If
		Catch ex As Exception
			e.Value = ""
		End Try
	End Sub

	Private Sub OnViewCalcsClick(sender As Object, e As EventArgs) Handles nbtViewCalcs.Click
		Dim submitted As clSubmitted
		Dim customAward As ObsaTo.Core.CustomisedAward

		' In an editable form the timesheet is saved before the calculation data is built from it.
		If Not _isReadOnly Then
			SaveSubmittedTimesheet(False, True)
		End If

		customAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

		' The timesheet is converted to a clSubmitted, then paid shifts are allocated over it; the
		' SEE_FINANCIALS permission is passed as a flag.
		submitted = WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(StartDate, _timesheet, False, Nothing)
		submitted.AllocateAllPaidShiftsToPayMinutes(Me, WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff, StartDate,
			IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS), CType(OpenTimesheetForWeek(Me, StartDate, True), clSubmitted), Nothing,
			CType(GetBaseTimesheet(Me, False, "", Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate), StartDate, _payGroup, True, False), modSubmitted.EightFourTwoWeekBaseTS),
			False, Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate), customAward, False)

		Call New frmNewLookViewTimesheetCal(App.RosterHelpers.CurrentStaff, False, WelroDex.Cloud.Session.modSession.Username,
			_comodFiles.LocOpts.ShowSurnameLast, submitted, StartDate, _isReadOnly).ShowDialog(Me)
	End Sub

	Private Sub OnEditAdjustmentsClick(sender As Object, e As EventArgs)
		' The overlay covers only the save and is disposed before the adjustments dialog opens;
		' IsModified is cleared once the save has run.
		Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
			If Not _isReadOnly Then
				SaveSubmittedTimesheet(False, True)
				IsModified = False
			End If
		End Using

		With New frmNewLookAdjustments_API(_timesheet, StartDate, _isReadOnly, AdjustmentCodes)
			.ShowDialog(Me)
			' On cancel the grid is left as it is; otherwise it is rebuilt from the collated rows
			' the dialog returns.
			If .retCancelled Then
				Return
			Else
				Call BuildSubmitGrid(.retCollatedTimesheetRows, False)
			End If
		End With
	End Sub

	Private Sub OnSubmitClick(sender As Object, e As EventArgs)
		Dim submitTimesheet As ObsaTo.Core.Timesheet

		' Steps run in a fixed order: permission check, confirmation, save, copy, export, notice,
		' close.
		If Not IsActionAllowed(_comodFiles.Access, enumUserPerm.SUBMIT_TIMESHEETS) Then
			MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(880828), MsgBoxStyle.OkOnly, Nothing)
			Return
		End If

		' DefaultButton2 makes No the default, so only an explicit Yes goes on to submit.
		If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(986760), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.Yes Then
			Return
		End If

		SaveSubmittedTimesheet(False, True)

		' The exporter receives submitTimesheet, built by APIClone when FASTER is set or otherwise
		' by serialising _timesheet to JSON and deserialising it.
		If ObsaTo.Core.FASTER Then
			submitTimesheet = ObsaTo.Core.APIClone(Of ObsaTo.Core.Timesheet)(_timesheet)
		Else
			submitTimesheet = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(CStr(SerialiseToJson(_timesheet, New String() {})))
		End If

		' The exporter gets both _originalTimesheet and the new timesheet; the site name is read
		' from Sites(0), so at least one site must exist.
		PayrollExport.PayrollExporter.ProcessSubmitted(Me, False, _comodFiles.GarviDex, _comodFiles.GlobalSettings.MYOB, False, _comodFiles.GarviDex.Sites(0).FullSiteName,
			WelroDex.Cloud.Session.modSession.Username, StartDate, Nothing, _originalTimesheet, submitTimesheet, PrimaryPayDetails, SecondaryPayDetails, False, True, True)

		MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(986954), MsgBoxStyle.Exclamation, Nothing)

		RaiseEvent NeedsClose()
	End Sub

	Public Sub ExtUpdateSubmitted(ToUpdate As clSubmitted) Implements _comodMain.iSubmitTimesheetForm.ExtUpdateSubmitted

	End Sub

	''' <summary>
	''' Reads location options, stores the flip-times checkbox state in them and writes them back,
	''' then reapplies the editor state if a source is loaded.
	''' </summary>
	Private Sub OnLoadSettings(sender As Object, e As EventArgs)
		_comodSerialise.ReadLocOpts(Me, "", "")
		_comodFiles.LocOpts.Time.FlipClockTimes = nckFlipTimes.Checked
		_comodSerialise.WriteLocOpts(Me)
		If _timesheetSource IsNot Nothing Then
			SetEditorState(_timesheetSource, nckFlipTimes.Checked)
		End If
	End Sub

	''' <summary>
	''' An unchanged source closes at once; on a change, Yes confirms the selected day before
	''' closing, No closes without confirming, and Cancel keeps the form open.
	''' </summary>
	Private Sub OnCloseRequested(sender As Object, e As EventArgs)
		If _timesheetSource.Changed Then
			Dim answer As DialogResult = WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(625482), StringTable.StringTable.GetMessageText(625590), MessageBoxButtons.YesNoCancel)
			If answer = DialogResult.Cancel Then
				Return
			ElseIf answer = DialogResult.Yes Then
				Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
					' Read before TryConfirmDay, since confirming the day would change the answer.
					Dim wasUnconfirmed As Boolean = Not _timesheetSource.IsDayConfirmed(scrDays.SelectedIndex)
					' A failed confirmation returns early, so the form stays open.
					If Not _timesheetSource.TryConfirmDay(wasUnconfirmed, False, _originalTimesheet, _timesheet) Then
						Return
					End If
					' The row's button is set to Confirmed only when the day was unconfirmed
					' before this close.
					If wasUnconfirmed Then
						ApplyRowAction(scrDays, scrDays.SelectedIndex, ClientControls.ButtonListPanel.ButtonRole.Confirmed)
					End If
				End Using
				RaiseEvent NeedsClose()
			ElseIf answer = DialogResult.No Then
				RaiseEvent NeedsClose()
			End If
		Else
			RaiseEvent NeedsClose()
		End If
	End Sub

End Class
End Namespace
