' Decides, per staff member and day, whether a row belongs in the end-of-day list, and refreshes
' the day's timesheet from roster and clock data. ShouldPayShift gathers the staff member's clocks
' for the selected day, applies staff-level show and hide rules, then defers to the checked filter
' radio. Under the exceptions filter, ExceedsRosterTolerance or HasPaidMinuteMismatch compares
' clocks or paid minutes against the rostered shift. ExtUpdateRules rebuilds the day through the
' timesheet API and then redraws the form, while OnCellFormatting blanks zero or unparseable grid
' values.
Namespace WelroDex

Partial Public Class frmEndOfDay_API_Faster
	Inherits System.Windows.Forms.Form

	Private Function ShouldPayShift(ByVal Shift As ObsaTo.Core.Timesheet.Shift, ByVal StaffCode As String) As Boolean

		Dim StaffIndex As Integer = App.RosterHelpers.CurrentStaff.IndexOf(StaffCode, True)
		Dim ClockCount As Integer = 0
		' Day indices 7 and above read from ClockTimesAlternate; indices 0 to 6 read from
		' _clockTimes.
		Dim Times As clClockTimes = If(miDayIndexBase14 > 6, ClockTimesAlternate, _clockTimes)
		Dim AllClocks As New List(Of clClockTimes.clClock)
		Dim DepartmentClocks As New List(Of clClockTimes.clClock)
		Dim EntryIndex As Integer = Times.Days(_dayOffset).Entries.IndexOf(StaffCode)
		Dim ShowStaff As Boolean

		If EntryIndex <> -1 Then
			With Times.Days(_dayOffset).Entries(EntryIndex)
				For i As Integer = 0 To .ClockTimes.Count - 1
					' Every clock goes into AllClocks as a clone. A clock also goes into
					' DepartmentClocks when no filter is set, when its department is in the
					' filter, or when its department is blank.
					AllClocks.Add(_comodMain.Clone(Of clClockTimes.clClock)(.ClockTimes(i)))
					If msDepartmentFilter.Count = 0 OrElse msDepartmentFilter.Contains(.ClockTimes(i).Department) OrElse .ClockTimes(i).Department = "" Then
						DepartmentClocks.Add(_comodMain.Clone(Of clClockTimes.clClock)(.ClockTimes(i)))
					End If
				Next
			End With
		End If
		ShowStaff = True

		' A staff code missing from the current staff list, or a terminated staff member, is shown
		' only when the timesheet shift has at least one split.
		If StaffIndex = -1 Then
			If Shift Is Nothing OrElse Shift.Splits.Count = 0 Then
				ShowStaff = False
			End If
		Else
			If IsStaffTerminated(App.RosterHelpers.CurrentStaff(StaffIndex)) Then
				If Shift Is Nothing OrElse Shift.Splits.Count = 0 Then
					ShowStaff = False
				End If
			End If
			If RosterRules2.StaffRosterHelpers.IsHiddenOnEod(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(StaffIndex).Code) Then
				ShowStaff = False
			End If
		End If

		' In by-department mode, staff outside the filtered departments are excluded before the
		' always-show rule is checked.
		If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso StaffIndex <> -1 Then
			If Not _comodMain.InDepartment(App.RosterHelpers.CurrentStaff(StaffIndex).Code, msDepartmentFilter) Then
				Return False
			End If
		End If

		' ClockCount stays 0 unless the staff member matches the filtered departments, so the
		' ClockCount tests below only pass for matching staff.
		If StaffIndex <> -1 AndAlso RosterRules2.StaffRosterHelpers.StaffMatchesDepartments(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(StaffIndex).Code, msDepartmentFilter) AndAlso EntryIndex <> -1 Then
			ClockCount = Times.Days(_dayOffset).Entries(EntryIndex).ClockTimes.Count
		End If

		' Always-show wins only when the earlier rules left ShowStaff true. A hidden-on-EOD staff
		' member therefore falls through to the explicit False below.
		If StaffIndex <> -1 AndAlso ShowStaff AndAlso RosterRules2.StaffRosterHelpers.ShowsAlwaysOnEOD(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(StaffIndex).Code) Then
			Return True
		End If

		If StaffIndex <> -1 AndAlso RosterRules2.StaffRosterHelpers.IsHiddenOnEod(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(StaffIndex).Code) Then
			Return False
		End If

		If CType(GetShowExceptionsRadio(Me), RadioButton).Checked Then
			' Exactly one clock, whether among department clocks or all clocks, always counts as
			' an exception.
			If DepartmentClocks.Count = 1 Then
				Return True
			End If
			If ClockCount = 1 Then
				Return True
			End If

			Dim PaidSplits As Integer = If(Shift Is Nothing, 0, TimesheetUtilsv2_0._Shift.modAPIShift.PaidSplitsForDepartments(Shift, msDepartmentFilter))
			Dim ShiftDate As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
			Dim RosterShiftIndex As Integer = Global.Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(_roster.Days(ShiftDate), StaffCode)

			' Both pay-by-roster methods judge the row on clock timing tolerances. Any other
			' default method compares paid minutes with rostered minutes.
			If _comodFiles.SiteSettings.TCP.DefaultPays.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER OrElse _comodFiles.SiteSettings.TCP.DefaultPays.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES Then
				If _comodFiles.GarviDex.EndOfDayByDepartment Then
					Return ExceedsRosterTolerance(PaidSplits, RosterShiftIndex, DepartmentClocks)
				End If
				Return ExceedsRosterTolerance(PaidSplits, RosterShiftIndex, AllClocks)
			End If
			Return HasPaidMinuteMismatch(PaidSplits, RosterShiftIndex, Shift, AllClocks, DepartmentClocks)

		ElseIf CType(GetHideNoPayRadio(Me), RadioButton).Checked Then
			' Hide-no-pay keeps a row when there are clocks, paid splits in the filtered
			' departments, or a rostered shift with splits in those departments.
			If DepartmentClocks.Count > 0 Then
				Return True
			End If
			If ClockCount > 0 Then
				Return True
			End If
			If Shift IsNot Nothing AndAlso TimesheetUtilsv2_0._Shift.modAPIShift.PaidSplitsForDepartments(Shift, msDepartmentFilter) > 0 Then
				Return True
			End If

			Dim ShiftDate As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
			Dim RosterShiftIndex As Integer = Global.Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(_roster.Days(ShiftDate), StaffCode)
			If RosterShiftIndex <= -1 Then
				Return False
			End If
			Return RosterUtilsv2_0._Shift.modAPIShift.SplitsForDepartments(_roster.Days(ShiftDate).Shifts(RosterShiftIndex), msDepartmentFilter) > 0
		End If

		' With neither filter radio checked, the staff-level rules decide alone.
		Return ShowStaff
	End Function

	''' <summary>
	''' Returns True when the clocks fall outside the site's clock-in and clock-out tolerances for
	''' the rostered shift, or when roster and pay disagree on whether work exists at all.
	''' </summary>
	Private Function ExceedsRosterTolerance(ByVal PaidSplits As Integer, ByVal ShiftIndex As Integer, ByVal Clocks As List(Of clClockTimes.clClock)) As Boolean
		If ShiftIndex = -1 Then
			' With no rostered shift, any paid split or any clock is an exception.
			Return PaidSplits > 0 OrElse Clocks.Count > 0
		End If

		Dim ShiftDate As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
		Dim RosterShift As ObsaTo.Core.Roster.Shift = _roster.Days(ShiftDate).Shifts(ShiftIndex)

		If PaidSplits = 0 Then
			If RosterUtilsv2_0._Shift.modAPIShift.SplitsForDepartments(RosterShift, msDepartmentFilter) > 0 Then
				Return True
			End If
			Return Clocks.Count > 0
		End If

		' Paid work with no rostered splits in the filtered departments, or with no clocks, is an
		' exception without any timing check.
		If RosterUtilsv2_0._Shift.modAPIShift.SplitsForDepartments(RosterShift, msDepartmentFilter) = 0 Then
			Return True
		End If
		If Clocks.Count = 0 Then
			Return True
		End If

		Dim StartDiff As Integer
		Dim EndDiff As Integer
		' The first clock is measured against the first split's start, and the last clock against
		' the last split's end. For example, a 09:00 start with a first clock at 09:12 gives
		' StartDiff 12, which is an exception if ClockInTolerance is 10.
		Dim Diff As TimeSpan = Clocks(0).Time.ToDate(ShiftDate, False) - RosterShift.Splits(0).StartTime
		StartDiff = CInt(Diff.TotalMinutes)
		Diff = Clocks(Clocks.Count - 1).Time.ToDate(ShiftDate, False) - RosterShift.Splits(RosterShift.Splits.Count - 1).EndTime
		EndDiff = CInt(Diff.TotalMinutes)

		With _comodFiles.SiteSettings.TCP.DefaultPays
			If StartDiff > 0 Then
				If StartDiff > .ClockInTolerance Then
					Return True
				End If
			ElseIf Math.Abs(StartDiff) > .ClockInEarlyTolerance Then
				Return True
			End If

			' A positive EndDiff is a late clock-out checked against ClockOutLateTolerance.
			' Otherwise an early clock-out is checked against ClockOutTolerance.
			If EndDiff > 0 Then
				If EndDiff > .ClockOutLateTolerance Then
					Return True
				End If
			ElseIf Math.Abs(EndDiff) > .ClockOutTolerance Then
				Return True
			End If
		End With

		Return False
	End Function

	''' <summary>
	''' Flags a row whose timesheet paid minutes differ from rostered minutes. In by-department
	''' mode, department clocks are used when no roster shift exists.
	''' </summary>
	Private Function HasPaidMinuteMismatch(ByVal PaidSplits As Integer, ByVal ShiftIndex As Integer, ByVal Shift As ObsaTo.Core.Timesheet.Shift, ByVal AllClocks As List(Of clClockTimes.clClock), ByVal DepartmentClocks As List(Of clClockTimes.clClock)) As Boolean
		If ShiftIndex = -1 Then
			If _comodFiles.GarviDex.EndOfDayByDepartment Then
				Return PaidSplits > 0 OrElse DepartmentClocks.Count > 0
			End If
			Return PaidSplits > 0 OrElse AllClocks.Count > 0
		End If

		Dim ShiftDate As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
		Dim RosterShift As ObsaTo.Core.Roster.Shift = _roster.Days(ShiftDate).Shifts(ShiftIndex)

		If PaidSplits = 0 Then
			Return RosterUtilsv2_0._Shift.modAPIShift.SplitsForDepartments(RosterShift, msDepartmentFilter) > 0
		End If

		If RosterUtilsv2_0._Shift.modAPIShift.SplitsForDepartments(RosterShift, msDepartmentFilter) = 0 Then
			Return True
		End If

		' Rostered minutes count only roles included in worked hours and apply the site's
		' automatic break settings. A missing timesheet shift counts as 0 paid minutes, so any
		' rostered minutes differ.
		Dim Roles As List(Of String) = _comodMain.GetRolesCountedInWorkedHours(_payGroup, False, True)
		If If(Shift Is Nothing, 0, TimesheetUtilsv2_0._Shift.modAPIShift.GetPaidSplitMinutesForDepartment(Shift, msDepartmentFilter, True)) <> RosterUtilsv2_0._Shift.modAPIShift.MinutesRostered(RosterShift, msDepartmentFilter, Roles, _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes) Then
			Return True
		End If

		Return False
	End Function

	Private Sub OnHelpKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
		If e.KeyCode = Keys.F1 Then
			' Marking the key handled keeps F1 from being processed further after the help video
			' starts.
			e.Handled = True
			_comodMain.StartVideoAssist()
		End If
	End Sub


#Region " EOD Methods "

	Public Sub ExtUpdateRules()
		Dim Departments As List(Of String) = GetEndofDayFilteredDepts()
		Dim UpdateFlag As Boolean = False
		Dim i As Integer

		If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso Departments.Count > 0 Then
			' The loop runs backwards so RemoveAt does not shift departments that have not been
			' visited yet. Departments for which HideHoursForStaff returns True are dropped, and
			' the update flag is set if any departments remain.
			For i = Departments.Count - 1 To 0 Step -1
				UpdateFlag = HideHoursForStaff(Departments(i))
				If UpdateFlag Then
					Departments.RemoveAt(i)
				End If
			Next
			UpdateFlag = Departments.Count > 0
		Else
			UpdateFlag = HideHoursForDay()
		End If

		Call TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(
			mTimesheetAPIv2_0, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, Departments, mtTimesheetStartDate, miDayIndexBase14, _roster, _clockTimes, ClockTimesAlternate, UpdateFlag, False, _clockDay, _comodFiles.GarviDex, _comodFiles.SiteSettings, CType(GetGroupAt(_comodFiles.Groups, mtTimesheetStartDate), clGroups.clPayGroup), Nothing
		)

		' The view is reset and redrawn only after UpdateDay has rebuilt the day's data.
		ResetScrollPosition()
		RefreshStaffCount()
		RefreshMe(True)
	End Sub
#End Region

#Region " CONTROL HOOKS "

	Private Sub OnCellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
		Dim Value As Single
		' Negative column indices are skipped. Numeric values are formatted with a string-table
		' format, zero becomes blank, an empty string is left as is, and any conversion failure
		' blanks the cell instead of raising an error.
		If e.ColumnIndex >= 0 Then
			Value = 0.0F
			Try
				If TypeOf e.Value Is String Then
					If e.Value <> "" Then
						Value = CSng(e.Value)
						If Value <> 0 Then
							e.Value = Format(Value, StringTable.StringTable.GetMessageText(17134))
						Else
							e.Value = ""
						End If
					End If
				ElseIf e.Value = 0 Then
					e.Value = ""
				Else
					Value = CSng(e.Value)
					e.Value = Format(Value, StringTable.StringTable.GetMessageText(17134))
				End If
			Catch ex As Exception
				e.Value = ""
			End Try
		End If
	End Sub

#End Region

	Protected Overridable Sub SetOption(ByVal [Option] As frmEndOfDay_API_Faster.enumOptions)
		' Option values not listed here leave the radio buttons unchanged.
		Select Case [Option]
			Case frmEndOfDay_API_Faster.enumOptions.ONLY_SHOW_EXCEPTIONS
				radOnlyShowExceptions.Checked = True
			Case frmEndOfDay_API_Faster.enumOptions.HIDE_NO_PAY
				CType(GetHideNoPayRadio(Me), RadioButton).Checked = True
			Case frmEndOfDay_API_Faster.enumOptions.SHOW_ALL_STAFF
				radShowAllStaff.Checked = True
		End Select
	End Sub

End Class
End Namespace
