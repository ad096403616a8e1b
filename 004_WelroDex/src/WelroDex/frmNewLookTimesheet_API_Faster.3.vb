' Prepares the timesheet form for a date range and embeds the end-of-day editor for one day at a
' time. OpenTimesheet refuses to open for some users when no day is confirmed. It fills the day
' selector and sets buttons by read-only state and permissions, then opens a day through
' ShowEndOfDay. After checking week alignment, it assigns public-holiday parts and caches staff.
' ShowEndOfDay builds the embedded editor only once and afterwards just switches its day. Two
' panel handlers paint and shape the rounded pre-submit panel.
Imports WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API_Faster
	Inherits Form
	Implements iSubmitTimesheetForm
	Implements frmNewLookTimesheet_API.INewLookTimesheet

	''' <summary>
	''' Returns False when opening is refused, and leaves the form partly set up. That happens when
	''' no day is confirmed for a restricted user, when the week start does not match the site, or
	''' when the holiday dialog is cancelled. _timesheet must already be loaded, because it is read
	''' straight away.
	''' </summary>
	Public Function OpenTimesheet(StartDate As Date, EndDate As Date) As Boolean Implements frmNewLookTimesheet_API.INewLookTimesheet.OpenTimesheet

		Dim DaysToCheck As Integer
		Dim DaysToDisplay As Integer
		Dim AnyDayConfirmed As Boolean
		Dim dayLoop As Integer
		Dim staffLoop As Integer

		_startDate = StartDate
		_endDate = EndDate
		AnyDayConfirmed = False

		' The bound is the last index and is inclusive, so 13 covers 14 days and 6 covers 7.
		If GarviDex.FortnightlyTimesheet Then
			DaysToCheck = 13
		Else
			DaysToCheck = 6
		End If

		For dayLoop = 0 To DaysToCheck
			If IsDayConfirmed(_timesheet, dayLoop) Then
				AnyDayConfirmed = True
				Exit For
			End If
		Next

		' A confirmed day is needed only when all three hold: the user lacks complete-end-of-day,
		' lacks submit, and has deny-review.
		If Not IsPermissionAllowed(Access, enumUserPerm.COMPLETE_END_OF_DAY) Then
			If Not Access.Allowed(enumUserPerm.SUBMIT_TIMESHEETS) Then
				If Access.Allowed(enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) Then
					If Not AnyDayConfirmed Then
						ShowMessageBox(Me, LookupValue(981624), LookupValue(982066), MessageBoxButtons.OK, MessageBoxIcon.Hand)
						Return False
					End If
				End If
			End If
		End If

		Dim DayNames As List(Of String) = New List(Of String)()

		If GarviDex.FortnightlyTimesheet Then
			DaysToDisplay = 13
		Else
			DaysToDisplay = 6
		End If

		For dayLoop = 0 To DaysToDisplay
			' Each label is StartDate plus the offset, formatted with the lookup format string; a
			' weekly sheet gets 7 labels for indices 0 to 6.
			DayNames.Add(CStr(FormatValue(StartDate.AddDays(dayLoop), StringTable.StringTable.GetMessageText(246650))))
		Next

		scrDays.SetItems(DayNames)

		SetControlVisible(GetMarkAlreadySentButton(Me), Not _isReadOnly)
		SetControlVisible(GetSubmitButton(Me), True)

		If _isReadOnly Then
			SetButtonText(nbtSubmit, StringTable.StringTable.GetMessageText(982116))
		Else
			CType(GetSubmitButton(Me), ButtonBase).Text = CStr(LookupValue(980022))
		End If

		SetControlVisible(GetLockDayButton(Me), False)
		SetControlVisible(GetFinaliseLabel(Me), Not _isReadOnly)
		' Finalise is enabled for system engineers, administrators, or anyone without the
		' deny-review permission.
		nlbFinalise.Enabled = _comodFiles.Access.IsSystemEngineer OrElse IsAdministrator(Access) OrElse Not Access.Allowed(enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY)
		nlbFinaliseAll.Enabled = IsSystemEngineerCheck(Access) OrElse IsAdministrator(Access) OrElse Not IsPermissionAllowed(Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY)
		SetControlVisible(GetResetButton(Me), Not _isReadOnly)
		CType(GetResetButton(Me), Control).Enabled = IsSystemEngineerCheck(Access) OrElse IsAdministrator(Access) OrElse Not IsPermissionAllowed(Access, enumUserPerm.DENY_MODIFY_END_OF_DAY)
		CType(GetSubmitGrid(Me), DataGridView).ReadOnly = _isReadOnly

		' When every day is confirmed, the last day (index 13 or 6) is shown and finalise-all is
		' hidden. Otherwise the first unconfirmed day is shown and selected.
		If AllDaysConfirmed(_timesheet, If(GarviDex.FortnightlyTimesheet, 13, 6)) Then
			CType(GetFinaliseAllLabel(Me), Control).Visible = False
			ShowEndOfDay(If(GarviDex.FortnightlyTimesheet, 13, 6), False, False)
			scrDays.SelectedIndex = If(GarviDex.FortnightlyTimesheet, 13, 6)
		Else
			SetControlVisible(GetFinaliseAllLabel(Me), Not _isReadOnly AndAlso GarviDex.Custom.EnableFinalisingAllTimesheets)

			For dayLoop = 0 To If(GarviDex.FortnightlyTimesheet, 13, 6)
				If Not DayIsConfirmed(_timesheet, dayLoop) Then
					ShowEndOfDay(dayLoop, False, False)
					SetSelectorIndex(GetScreenDays(Me), dayLoop)
					Exit For
				End If
			Next
		End If

		UpdateDateLabel()

		If Not _isReadOnly Then
			' Adding one and wrapping 7 to 0 puts the index in DayOfWeek numbering. For example, 6
			' becomes 7, then 0, which matches Sunday.
			Dim StartDayIndex As Integer = GarviDex.StartingWeekDayIndex + 1

			If StartDayIndex = 7 Then
				StartDayIndex = 0
			End If

			If StartDayIndex <> _comodFiles.SiteSettings.StartDateOfFirstTimesheet.DayOfWeek Then
				ShowMessageBox(Me, LookupValue(982138), LookupValue(620730), MessageBoxButtons.OK, MessageBoxIcon.Hand)
				Return False
			End If

			If Not HasNoPublicHolidays(_comodFiles.Groups.GetPayGroupAt(GetCurrentDateTime())) Then
				' Holiday parts are filled in automatically only when the first holiday entry
				' falls on or after the start date, in the current year or later. Otherwise the
				' user picks holidays in the manual dialog.
				If GetEntryCount(PubHols) > 0 AndAlso CompareDates(ParseDate(PubHols(0).DateValue.ToShortDateString()), CDate(_startDate.ToShortDateString())) >= 0 AndAlso PubHols(0).DateValue.Year >= GetCurrentDateTime().Date.Year Then
					' Fills 14 days for a fortnightly timesheet, otherwise 7.
					For dayLoop = 0 To If(GarviDex.FortnightlyTimesheet, 13, 6)
						Dim dayToCheck As Date = _startDate.AddDays(dayLoop)
						' Each day's PHParts is recomputed from both the public and local holiday
						' lists, overwriting any earlier value.
						CType(GetDayEntry(_timesheet.Days, dayToCheck), ObsaTo.Core.Timesheet.Day).PHParts = GetPHPartsForDay(dayToCheck, PubHols, LocHols, True, Nothing)
					Next
				Else
					' If the dialog is cancelled, the method returns False without applying
					' holidays; the Using blocks still dispose the dialog and the overlay.
					Using mTrans As New AppSettings.ControlHelpers.WaitingOverlay(Me)
						BeginBusyState(mTrans)

						Using frmPubholsView As New frmNewLookPubHolsManual(_startDate, _timesheet)
							frmPubholsView.ShowDialog(Me)

							If frmPubholsView.retCancelled Then
								Return False
							End If

							EndBusyState(mTrans)
							ApplyPublicHolidayParts(_startDate, frmPubholsView.retPubHols)
						End Using
					End Using
				End If
			End If
		End If

		' The cache is keyed by staff code, and the first item with a given code wins. Entries
		' added by an earlier call are kept.
		For staffLoop = 0 To _comodFiles.StaffAPI.Items.Count - 1
			Dim key As ObsaTo.Core.StaffListItem = _comodFiles.StaffAPI.Items(staffLoop)
			Dim sKey As String = CStr(GetStaffCodeOf(key))

			If Not _staffItems.ContainsKey(sKey) Then
				_staffItems.Add(sKey, key)
			End If
		Next

		Return True
	End Function

	''' <summary>
	''' The filter options and the two flags only take effect when the embedded form is first
	''' created. Later calls change only the shown day and the departments.
	''' </summary>
	Private Sub ShowEndOfDay(DayIndex As Integer, Optional FirstOption As Boolean = False, Optional SecondOption As Boolean = False)
		Dim EODOptions As frmEndOfDay_API.enumOptions

		Using mTrans As New AppSettings.ControlHelpers.WaitingOverlay(Me)
			If _timesheetSource Is Nothing Then
				EODOptions = frmEndOfDay_API.enumOptions.SHOW_ALL_STAFF

				If IsRadioChecked(nraOnlyShowExceptions) Then
					EODOptions = frmEndOfDay_API.enumOptions.ONLY_SHOW_EXCEPTIONS
				ElseIf CType(GetHideUnpaidRadio(Me), RadioButton).Checked Then
					EODOptions = frmEndOfDay_API.enumOptions.HIDE_NO_PAY
				End If

				' The day shown is _startDate plus DayIndex; for example, DayIndex 3 is the fourth
				' day.
				_timesheetSource = New EndOfDayView.EndOfDayTimesheetForm(_startDate.AddDays(DayIndex), _startDate, _endDate, _departments, New List(Of String)(), _isReadOnly, FirstOption, SecondOption, CType(EODOptions, ObsaTo.Core.enumEndOfDayOpts))
				' A Form has to be non-top-level before it can be parented inside the panel.
				_timesheetSource.TopLevel = False
				_timesheetSource.Parent = CType(GetEndOfDayPanel(Me), Control)
				_timesheetSource.Dock = DockStyle.Fill
				ResetEditor(_timesheetSource)
				_timesheetSource.BlockCallsToRefreshMe()
				SetEditorDate(_timesheetSource, True, _anchorDate)
				_timesheetSource.SetFlipClockTimes(IsCheckBoxChecked(GetFlipTimesCheck(Me)))

				' If Show fails because the form is disposed, NeedsClose is raised and this form
				' closes. The method then returns before the refresh is unblocked.
				Try
					_timesheetSource.Show()
				Catch ex As ObjectDisposedException
					Dim handler As frmNewLookTimesheet_API.INewLookTimesheet.NeedsCloseEventHandler = _needsCloseHandler
					If handler IsNot Nothing Then
						RaiseNeedsClose(handler)
					End If
					Close()
					Exit Sub
				End Try
			Else
				_timesheetSource.SwitchDaysOrDepartments(_startDate.AddDays(DayIndex), _departments)
			End If

			' Refresh was blocked during setup and is unblocked here, after both creation and a
			' day switch.
			UnblockEndOfDayRefresh(_timesheetSource, True, Not RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username))
		End Using
	End Sub

	Private Sub PaintPreSubmitPanel(sender As Object, e As System.Windows.Forms.PaintEventArgs)
		' Shifting by the negative AutoScrollPosition makes the drawn rectangle move with the
		' scrolled content.
		e.Graphics.TranslateTransform(pnlPreSubmit.AutoScrollPosition.X, pnlPreSubmit.AutoScrollPosition.Y)

		Call modNewControls.DrawRoundedRectangle(Me.pnlPreSubmit, e.Graphics, Color.FromArgb(255, 229, 229, 229), 16)

	End Sub

	Private Sub UpdatePreSubmitRegion(sender As Object, e As EventArgs)
		' The region uses the same radius of 16 as the painted outline, so the clip matches the
		' drawing, and Refresh repaints it.
		modNewControls.SetRoundedRegion(Me.pnlPreSubmit, 16)
		pnlPreSubmit.Refresh()
	End Sub
End Class

End Namespace
