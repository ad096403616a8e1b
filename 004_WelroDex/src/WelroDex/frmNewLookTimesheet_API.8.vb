' Checks and prepares a timesheet before it is submitted, and builds the pre-submit grid and the
' warning strings shown with it. ValidateEntries reloads staff, the submitted timesheet, global
' settings and pay details, and fills public holiday parts on unconfirmed days. It then runs award
' allocation on a clone, writes the timesheet back and lists active staff who have no pay group.
' ShowPreSubmitView swaps the main panel for the pre-submit grid. BuildShiftSummary and
' BuildDepartmentHeader return joined day labels, and they return an empty string when nothing is
' found. These methods share _timesheet, _timesheetSource, StartDate and EndDate, and
' ValidateEntries refreshes _timesheet first.
#Region " Imports "
Imports ObsaTo.Core
#End Region

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
	Inherits Form
	Implements _comodMain.iSubmitTimesheetForm
	Implements INewLookTimesheet

#Region " Class Variables "

#End Region

	''' <summary>
	''' Returns False as soon as any of the three reads fails, so later steps do not run. The Using
	''' block disposes the overlay on every exit. Returns False also when any staff names were
	''' collected, and True otherwise.
	''' </summary>
	Private Function ValidateEntries() As Boolean
		Dim strTemp As String = ""

		Using wtOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
			Dim slStaff As New StaffList
			' ReadStaff fills slStaff, and the converted list then replaces CurrentStaff, so every
			' later step works on the freshly loaded staff.
			_comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff, Nothing, slStaff, False, False, False, True, False, False, True, Nothing, False)
			App.RosterHelpers.CurrentStaff = ConvertStaffListForPrinting(slStaff)
			' The pay group in force at StartDate is used both for the public holiday check and
			' for each staff member's pay group lookup below.
			_payGroup = GetGroupAtDate(_comodFiles.Groups, StartDate)

			If Not _comodSerialise.ReadSubmitted(Me, Cloud.Session.modSession.Username, StartDate, App.RosterHelpers.CurrentStaff, _originalTimesheet, _timesheet, Nothing, True, False, True) Then
				Return False
			End If
			If Not _comodSerialise.ReadGlobalSettings(Me, False, False, True, False) Then
				Return False
			End If
			If Not _comodSerialise.ReadPayDetailsAPI2_0(Me, Cloud.Session.modSession.Username, PrimaryPayDetails, SecondaryPayDetails, True) Then
				Return False
			End If

			Dim bNoPubHols As Boolean = PayGroupHasNoPublicHolidays(_payGroup)

			' When Method is 0, a message is shown instead of filling holidays. Otherwise parts
			' are filled only if the pay group allows public holidays, the list is non-empty, and
			' the first holiday falls on or after StartDate and in the current year or later.
			' Converting through ToShortDateString compares dates without their time part.
			If _comodFiles.LocOpts.Time.Submitting.Method <> 0 Then
				If Not bNoPubHols Then
					If _comodFiles.PubHols.Count > 0 Then
						If CDate(_comodFiles.PubHols(0).DateValue.ToShortDateString()) >= CDate(StartDate.ToShortDateString()) Then
							If _comodFiles.PubHols(0).DateValue.Year >= Now.Date.Year Then
								' Fills 14 days from StartDate for a fortnightly timesheet,
								' otherwise 7.
								For lp As Integer = 0 To If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), 13, 6)
									Dim dDay As Date = StartDate.AddDays(lp)
									' Confirmed days keep their existing PHParts.
									If Not _timesheet.Days(dDay).IsConfirmed Then
										_timesheet.Days(dDay).PHParts = _comodMain.GetPHPartsForDay(dDay, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
									End If
								Next
							End If
						End If
					End If
				End If
			Else
				MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupByIndex(983902), MsgBoxStyle.OkOnly, Nothing)
			End If

			Dim tsReClone As Timesheet
			tsReClone = _comodMain.Clone(_timesheet)
			' The interpreter is built on tsReClone, while the customised award is chosen from
			' _timesheet itself.
			Dim atpUse As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(tsReClone)

			Dim casUse As CustomisedAward
			casUse = _comodMain.UseCustomisedAwardFromTimesheetOrServer(_timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
			' The argument after False is the negation of the fortnightly test, so it is True for
			' a weekly timesheet.
			atpUse.AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, StartDate, True, Nothing, Nothing, Nothing, False, Not LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), casUse, False, False, True)

			' Staff are stored into _timesheet before WriteSubmitted writes it together with
			' _originalTimesheet.
			TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaff(_timesheet, _comodFiles.StaffAPI)
			_comodSerialise.WriteSubmitted(Me, Cloud.Session.modSession.Username, StartDate, App.RosterHelpers.CurrentStaff, Nothing, True, _originalTimesheet, _timesheet, True, False, True)

			' Collects the names of staff who are not terminated, are shown on the timesheet, and
			' get Nothing from GetPayGroup. Names are joined with text 4824, so two such staff
			' give first name, separator, second name.
			For lp As Integer = 0 To App.RosterHelpers.CurrentStaff.Count - 1
				If Not IsStaffEntryTerminated(App.RosterHelpers.CurrentStaff(lp)) Then
					If _comodMain.GetPayGroup(App.RosterHelpers.CurrentStaff, App.RosterHelpers.CurrentStaff(lp).Code, _payGroup) Is Nothing Then
						If Not App.RosterHelpers.CurrentStaff(lp).DoNotShowOnTimesheet Then
							If strTemp <> "" Then strTemp &= LookupByIndex(4824)
							strTemp = strTemp & App.RosterHelpers.CurrentStaff(lp).FullName(False, False, False, False)
						End If
					End If
				End If
			Next
		End Using

		' Checked after the Using block ends, so the overlay is closed before the message appears.
		If strTemp <> "" Then
			MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupByIndex(984142) & strTemp, MsgBoxStyle.OkOnly, Nothing)
			Return False
		End If

		Return True

	End Function

	Private Sub ShowPreSubmitView(ByVal nswExceptions As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow))

		' The handlers are detached so that loading the saved options into the checkboxes does not
		' fire the toggle handlers. They are reattached at the end.
		RemoveHandler nckHideEmptyRows.CheckedChanged, AddressOf OnHideEmptyRowsToggled
		RemoveHandler nckHideEmptyCols.CheckedChanged, AddressOf OnHideEmptyColsChanged
		RemoveHandler nckHideManualCols.CheckedChanged, AddressOf OnHideManualColsChanged

		nckHideEmptyRows.Checked = _comodFiles.LocOpts.Time.HideEmptyRows
		nckHideEmptyCols.Checked = _comodFiles.LocOpts.Time.HideEmptyCols
		nckHideManualCols.Checked = _comodFiles.LocOpts.Time.HideManualCols

		BuildSubmitGrid(nswExceptions, False)
		pnlMain.Visible = False
		pnlPreSubmit.Visible = True
		ngrSubmit.Visible = True

		'Refresh the grid, so that any Rows/Cols hidden on the main screen, are re-displayed.........
		ngrSubmit.ScrollBars = ScrollBars.None
		ngrSubmit.ScrollBars = ScrollBars.Both

		' The save button is hidden for read-only timesheets.
		nbtSavePreSub.Visible = Not _isReadOnly

		AddHandler nckHideEmptyRows.CheckedChanged, AddressOf OnHideEmptyRowsToggled
		AddHandler nckHideEmptyCols.CheckedChanged, AddressOf OnHideEmptyColsChanged
		AddHandler nckHideManualCols.CheckedChanged, AddressOf OnHideManualColsChanged

	End Sub

	Private Function BuildShiftSummary() As String
		Dim strTemp As String
		Dim iLastDay As Integer

		strTemp = ""
		' 13 gives 14 days for a fortnight, and 6 gives 7 days otherwise.
		iLastDay = If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate), 13, 6)
		For lp As Integer = 0 To iLastDay
			' Only days that CanEditDay reports as not editable and that have no shifts are
			' listed. Each is formatted with 219136, and on a fortnightly load it gets a suffix:
			' 984260 for days 0 to 6 and 223750 after.
			If Not CanEditDay(_timesheetSource, lp) Then
				If _timesheet.Days(StartDate.AddDays(lp)).Shifts.Count = 0 Then
					strTemp = strTemp & If(strTemp = "", "", LookupByIndex(4824)) & Format(StartDate.AddDays(lp), LookupByIndex(219136)) & If(LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate), If(lp < 7, LookupByIndex(984260), LookupByIndex(223750)), "")
				End If
			End If
		Next

		Return strTemp

	End Function

	Private Function BuildDepartmentHeader() As String
		Dim strTemp As String
		Dim iLastDay As Integer
		Dim dDay As Date
		Dim sMissingDepts As String
		Dim iLastDept As Integer
		Dim sDept As String
		Dim iLastShift As Integer
		Dim iLastSplit As Integer
		Dim bFound As Boolean

		strTemp = ""
		' Without EndOfDayByDepartment nothing is checked and an empty string is returned.
		If _comodFiles.GarviDex.EndOfDayByDepartment Then
			iLastDay = If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate), 13, 6)
			For lp As Integer = 0 To iLastDay
				dDay = StartDate.AddDays(lp)
				sMissingDepts = ""
				iLastDept = _comodFiles.Depts.Items.Count - 1
				For iDept As Integer = 0 To iLastDept
					sDept = _comodFiles.Depts.Items(iDept).Name
					' Each department for which CheckColumnValue is false is searched for across
					' every split of every shift of that day. Both loops stop at the first match.
					If Not CheckColumnValue(_timesheetSource, lp, _comodFiles.Depts.Items(iDept).Name) Then
						bFound = False
						iLastShift = _timesheet.Days(dDay).Shifts.Count - 1
						For iShift As Integer = 0 To iLastShift
							iLastSplit = _timesheet.Days(dDay).Shifts(iShift).Splits.Count - 1
							For iSplit As Integer = 0 To iLastSplit
								If _timesheet.Days(dDay).Shifts(iShift).Splits(iSplit).Department = sDept Then
									bFound = True
									Exit For
								End If
							Next
							If bFound Then Exit For
						Next
						If Not bFound Then
							sMissingDepts = sMissingDepts & If(sMissingDepts = "", "", StringTable.StringTable.GetMessageText(16830)) & sDept
						End If
					End If
				Next
				' Each day with missing departments adds its formatted date, a week suffix when
				' FortnightlyTimesheet is set, text 984278, the departments joined by 16830, and
				' closing text 16844.
				If sMissingDepts <> "" Then
					strTemp = strTemp & If(strTemp = "", "", StringTable.StringTable.GetMessageText(12504)) & Format(StartDate.AddDays(lp), LookupByIndex(219136)) & If(_comodFiles.GarviDex.FortnightlyTimesheet, If(lp < 7, LookupByIndex(984260), StringTable.StringTable.GetMessageText(223750)), "") & StringTable.StringTable.GetMessageText(984278) & sMissingDepts & LookupByIndex(16844)
				End If
			Next
		End If

		Return strTemp

	End Function

	Private Function GetTimesheet() As Timesheet
		' Reads the timesheet straight from _timesheetSource rather than from the _timesheet
		' field.
		Return _timesheetSource.GetTimesheetApi()
	End Function
End Class
End Namespace
