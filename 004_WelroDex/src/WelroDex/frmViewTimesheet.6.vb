' Builds the timesheet view from a submitted timesheet. LoadStaffNames clones the sheet, sorts it,
' keeps only rows for staff in departments the user can access, stores the result in msubUse and
' lists the qualifying staff in lvwNames. FillTimesheetGrid then rebuilds grdUse from msubUse: two
' fixed columns, one column per visible timesheet column, optional hidden columns, and a closing
' totals row. IsColumnVisible decides which timesheet columns get a grid column and a total cell,
' so both loops in FillTimesheetGrid stay aligned. FillTimesheetGrid reads msubUse as
' LoadStaffNames leaves it.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports WelroDex.Cloud.Session
Imports BridaToAPI.ComDefs


Namespace WelroDex
Partial Public Class frmViewTimesheet
	Inherits System.Windows.Forms.Form

	' Timesheet that we're currently showing

	' Site name we are checking.

	Protected Overridable Sub ShowFlipClockTimes()
	End Sub

	Private Sub LoadStaffNames(ByVal submitted As clSubmitted)
		Dim departments As List(Of String)
		Dim rowIndex As Integer
		Dim i As Integer
		Dim staffCode As String
		Dim staffName As String
		Dim staffIndex As Integer
		Dim item As ListViewItem
		Dim sheet As clSubmitted

		' The handler is detached so that adding items and setting Checked below does not raise
		' OnWeekItemChecked; it is reattached at the end.
		RemoveHandler lvwNames.ItemChecked, AddressOf OnWeekItemChecked

		' Working on a clone means the sort and removals do not alter the caller's timesheet
		' object.
		sheet = _comodMain.Clone(Of clSubmitted)(submitted)
		sheet.Rows.Sort(mStaff, False, mbShowSurnameLast, False, False)

		' Only keep the staff in departments this user can access
		departments = _comodMain.GetUserAccessDepartments(_comodFiles.Access, App.RosterHelpers.DefaultSiteName)
		' The loop runs backwards so that RemoveAt does not shift rows that have not been checked
		' yet.
		For rowIndex = sheet.Rows.Count - 1 To 0 Step -1
			If Not _comodMain.InDepartment(sheet.Rows(rowIndex).StaffCode, departments) Then
				sheet.Rows.RemoveAt(rowIndex)
			End If
		Next

		submitted = _comodMain.Clone(Of clSubmitted)(sheet)
		' msubUse keeps the department-filtered copy, which FillTimesheetGrid later reads.
		msubUse = _comodMain.Clone(Of clSubmitted)(submitted)

		For i = 0 To sheet.Rows.Count - 1
			staffCode = sheet.Rows(i).StaffCode
			' A staff member is listed only with a paid split and non-zero total minutes, or with
			' non-zero split-column minutes and adjustments.
			If (clSubmitted.RowHasPaidSplit(sheet.Rows(i)) AndAlso sheet.Rows(i).TotalMinutesInclRoles <> 0) OrElse sheet.Rows(i).GetSplitColumnMinutesAndAdjustments(sheet.Columns) <> 0 Then
				' ContainsKey on the staff code stops a second row for the same staff member from
				' adding a duplicate entry.
				If Not lvwNames.Items.ContainsKey(staffCode) Then
					staffName = _comodMain.StaffName(mStaff, False, mbShowSurnameLast, staffCode, False, False, "", False)
					staffIndex = FindStaffIndex(mStaff, staffCode, True)
					' When FindStaffIndex returns -1, all prefix steps are skipped and the plain
					' name from StaffName is used.
					If staffIndex <> -1 Then
						If mStaff(staffIndex).ExternalPayrollCode <> "" Then
							If Not _comodMain.UsingXero(False) Then
								staffName = mStaff(staffIndex).ExternalPayrollCode & StringTable.StringTable.GetMessageText(4832) & staffName
							End If
						End If

						If mbAtGuild AndAlso modSession.Username <> StringTable.StringTable.GetMessageText(236252) AndAlso mStaff(staffIndex).Custom.Count > 0 Then
							' The name is rebuilt here, so any payroll-code prefix added above is
							' replaced before a custom-field prefix is applied.
							staffName = _comodMain.StaffName(mStaff, False, mbShowSurnameLast, staffCode, False, False, "", False)
							' These two usernames take the first custom field as the prefix; other
							' users take the second, but only when it exists and is not empty.
							If modSession.Username = StringTable.StringTable.GetMessageText(183306) OrElse modSession.Username = StringTable.StringTable.GetMessageText(183326) Then
								If mStaff(staffIndex).Custom(0) <> "" Then
									staffName = mStaff(staffIndex).Custom(0) & StringTable.StringTable.GetMessageText(4832) & staffName
								End If
							ElseIf mStaff(staffIndex).Custom.Count > 1 AndAlso mStaff(staffIndex).Custom(1) <> "" Then
								staffName = mStaff(staffIndex).Custom(1) & StringTable.StringTable.GetMessageText(4832) & staffName
							End If
						End If

						If mbViewingAtCentral Then
							If Not SkipSiteCheck Then
								If mStaff(staffIndex).Sites.Count > 0 Then
									' Only the first entry in Sites is compared with msSiteName; a
									' differing home site is shown in front of the name.
									If mStaff(staffIndex).Sites(0) <> msSiteName Then
										staffName = StringTable.StringTable.GetMessageText(32352) & _comodFiles.GarviDex.GetFullSiteName(mStaff(staffIndex).Sites(0)) & StringTable.StringTable.GetMessageText(237440) & staffName
									End If
								End If
							End If
						End If
					End If

					' With Xero in use, every earlier prefix is overridden by the full name from
					' the staff list.
					If _comodMain.UsingXero(False) Then
						staffName = mStaff.FullNameFromCode(staffCode, False, mbShowSurnameLast, False, False)
					End If

					' The staff code serves as the item key, the image key and the Tag, so lookups
					' by key and by Tag give the same code.
					item = lvwNames.Items.Add(staffCode, staffName, staffCode)
					item.Tag = staffCode
					If Not AppSettings.ControlHelpers.CaptureInProgress Then
						item.Checked = True
					End If
				End If
			End If
		Next

		AddHandler lvwNames.ItemChecked, AddressOf OnWeekItemChecked
	End Sub

	Protected Sub FillTimesheetGrid()
		Dim showHidden As Boolean
		Dim totals() As Single
		Dim totalRow As DataGridViewRow
		Dim cellIndex As Integer
		Dim colIndex As Integer
		Dim newColumn As DataGridViewColumn
		Dim hiddenIndex As Integer
		Dim hiddenName As String
		Dim hiddenColumn As DataGridViewColumn
		Dim totalIndex As Integer
		Dim headerText As String

		' Hidden columns appear only when Ctrl and Shift are both held at the moment the grid is
		' filled.
		showHidden = My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown

		With grdUse
			.Rows.Clear()
			.Columns.Clear()
			.AlternatingRowsDefaultCellStyle.BackColor = Color.LightBlue
			.TopLeftHeaderCell.Value = StringTable.StringTable.GetMessageText(219000)
			.TopLeftHeaderCell.Style = .ColumnHeadersDefaultCellStyle
			.RowHeadersWidth = If(AppSettings.ControlHelpers.CaptureInProgress, 130, 100)
		End With

		grdUse.Columns.Add(CreateColumn(StringTable.StringTable.GetMessageText(226180), DataGridViewContentAlignment.MiddleRight))
		grdUse.Columns.Add(CreateColumn(StringTable.StringTable.GetMessageText(237448), DataGridViewContentAlignment.MiddleRight))

		' Slots 0 and 1 hold the two fixed columns and slot 2+n holds column n; with 3 columns the
		' upper bound is 4, which gives 5 slots.
		totals = New Single(msubUse.Columns.Count + 1) {}

		For colIndex = 0 To msubUse.Columns.Count - 1
			If IsColumnVisible(msubUse.Columns(colIndex).Name) Then
				headerText = msubUse.Columns(colIndex).NameOrAlias()
				newColumn = New DataGridViewColumn()
				newColumn.HeaderText = headerText
				newColumn.Name = headerText
				newColumn.ReadOnly = True
				With newColumn
					.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
					.DefaultCellStyle.Format = ""
					.CellTemplate = New DataGridViewTextBoxCell()
					.CellTemplate.Style.Format = ""
					.Width = 60
					.Tag = colIndex
				End With
				grdUse.Columns.Add(newColumn)
			End If
		Next

		If showHidden Then
			For hiddenIndex = 0 To msubUse.Columns.Count - 1
				If Not msubUse.Columns(hiddenIndex).ShowOnTimesheet Then
					hiddenName = msubUse.Columns(hiddenIndex).NameOrAlias()
					hiddenColumn = New DataGridViewColumn()
					hiddenColumn.HeaderText = hiddenName
					hiddenColumn.Name = hiddenName
					hiddenColumn.ReadOnly = True
					With hiddenColumn
						.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
						.DefaultCellStyle.Format = ""
						.CellTemplate = New DataGridViewTextBoxCell()
						.CellTemplate.Style.Format = ""
						.Width = 60
						.Tag = hiddenIndex
					End With
					grdUse.Columns.Add(hiddenColumn)
				End If
			Next
		End If

		' The same totals array is passed to both fill steps before the total row reads it.
		FillDayTotals(totals, msubUse, showHidden)
		FillRosterRows(totals)

		totalRow = New DataGridViewRow()
		totalRow.HeaderCell.Value = StringTable.StringTable.GetMessageText(237476)

		cellIndex = totalRow.Cells.Add(New DataGridViewTextBoxCell())
		If totals(0) <> 0 Then
			' Each total is divided by 60 and rounded to two places, so 450 becomes 7.5; a zero
			' total leaves its cell blank.
			totalRow.Cells(cellIndex).Value = Format(Math.Round(totals(0) / 60, 2), StringTable.StringTable.GetMessageText(134282))
		End If

		cellIndex = totalRow.Cells.Add(New DataGridViewTextBoxCell())
		If totals(1) <> 0 Then
			totalRow.Cells(cellIndex).Value = Format(Math.Round(totals(1) / 60, 2), StringTable.StringTable.GetMessageText(134282))
		End If

		' Total cells are added only for visible columns, in the same order as the column loop
		' above, so each cell sits under its column.
		For totalIndex = 0 To msubUse.Columns.Count - 1
			If IsColumnVisible(msubUse.Columns(totalIndex).Name) Then
				cellIndex = totalRow.Cells.Add(New DataGridViewTextBoxCell())
				If totals(2 + totalIndex) <> 0 Then
					totalRow.Cells(cellIndex).Value = Format(Math.Round(totals(2 + totalIndex) / 60, 2), StringTable.StringTable.GetMessageText(134282))
				End If
			End If
		Next

		totalRow.DefaultCellStyle.BackColor = Color.DarkSeaGreen
		totalRow.DefaultCellStyle.ForeColor = Color.Black
		grdUse.Rows.Add(totalRow)
	End Sub

	Friend Function IsColumnVisible(ByVal columnName As String) As Boolean
		Dim columnIndex As Integer

		' Central viewing can hide a column through its HideCentral flag in mpayUse; a name that
		' is not found there, or any view away from central, counts as visible.
		If mbViewingAtCentral Then
			columnIndex = mpayUse.IndexOfColumn(columnName)
			If columnIndex <> -1 Then
				Return Not mpayUse.Columns(columnIndex).HideCentral
			Else
				Return True
			End If
		Else
			Return True
		End If
	End Function

End Class
End Namespace
