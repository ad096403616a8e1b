' Provides part of a timesheet form: changing the hide-empty-columns option, showing a calendar
' view, applying brand colours, padding collated rows with staff, and repainting the sales grid.
' The hide-empty-columns handler and the calendar view share the form's _timesheet,
' _timesheetSource, _isReadOnly flag and StartDate/EndDate period. The calendar view works on a
' copy of the source timesheet. When the form is editable, it refills that copy from the roster
' and clock times and runs award allocation over it. It then converts the copy to a printable form
' for a modal dialog.
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0
Imports WelroDex.NewLook.Colours
Imports System.Math
Imports System.Convert

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
	Inherits System.Windows.Forms.Form
	Implements _comodMain.iSubmitTimesheetForm
	Implements INewLookTimesheet

	Private Sub OnHideEmptyColsChanged(sender As System.Object, e As System.EventArgs) Handles nckHideEmptyCols.CheckedChanged
		Using waiting As New Global.AppSettings.ControlHelpers.WaitingOverlay(Me)
			' When editable, pending edits are saved before the grid is rebuilt from _timesheet.
			' IsModified is cleared because that save has taken in the changes.
			If Not _isReadOnly Then
				SaveSubmittedTimesheet(False, True)
				Me.IsModified = False
			End If

			' The option is stored in local options and written out, so the choice lasts beyond
			' this form, and only then is the grid rebuilt.
			_comodFiles.LocOpts.Time.HideEmptyCols = Me.nckHideEmptyCols.Checked
			WriteLocalOptions(Me)
			BuildSubmitGrid(GetCollatedTimesheetRows(Me._timesheet), False)
		End Using

	End Sub

	''' <summary>
	''' Builds a working timesheet copy and shows it in the calendar dialog. In read-only mode the
	''' copy is shown as it came from the source, with no recomputation.
	''' </summary>
	Private Sub ShowCalendarView(sender As System.Object, e As System.EventArgs)

		Dim tt As ObsaTo.Core.Timesheet
		' Either path gives tt as a separate object, so the day filling and award allocation below
		' change the copy, not the timesheet held by _timesheetSource.
		If ObsaTo.Core.FASTER Then
			tt = ObsaTo.Core.APIClone(Of ObsaTo.Core.Timesheet)(_timesheetSource.GetTimesheetApi())
		Else
			tt = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(SerialiseToJson(_timesheetSource.GetTimesheetApi(), New String() {}))
		End If

		Dim el As clSubmitted
		Dim sl As clStaff

		Dim readRoster As ObsaTo.Core.Roster = Nothing

		Dim ptg As clClockTimes.clDay = Nothing
		Dim temppaygroup As clGroups.clPayGroup

		Dim ClockTimes As clClockTimes = Nothing
		Dim ClockTimes2 As clClockTimes = Nothing

		Dim tc As ObsaTo.Core.ClockTimes = Nothing
		Dim externalClockTimes As ObsaTo.Core.ClockTimes = Nothing

		If Not Me._isReadOnly Then
			Using waiting As New Global.AppSettings.ControlHelpers.WaitingOverlay(Me)

				' The timesheet's own pay group is used when it has columns. Otherwise the group
				' in effect on StartDate is used.
				If tt.PayGroups.Columns.Count > 0 Then
					temppaygroup = ConvertPayGroupToLegacyFormat(tt.PayGroups)
				Else
					temppaygroup = _comodFiles.Groups.At(Me.StartDate)
				End If

				readRoster = Nothing
				Dim v1Roster As SolriNia.Core.Roster = Nothing
				Dim v1Roster2 As SolriNia.Core.Roster = Nothing
				Dim apiRoster As ObsaTo.Core.Roster = Nothing
				Dim oldRoster As clRoster = Nothing
				Dim rosterFlag As Boolean = False
				' Only readRoster, filled by reference, is used later. The other roster outputs
				' are discarded.
				_comodSerialise.ReadRoster(Me, Me.StartDate, Global.App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, v1Roster, v1Roster2, readRoster, apiRoster, oldRoster, False, False, rosterFlag, True, True, False)

				ptg = Nothing
				ClockTimes = Nothing
				ClockTimes2 = Nothing
				tc = Nothing

				Dim ClockAddDay As Integer
				' The read window runs from StartDate to StartDate plus ClockAddDay. For a weekly
				' period starting on a Monday, it reaches the following Monday, one day past the
				' period, which supplies ptg below.
				If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate) Then
					ClockAddDay = 14
				Else
					ClockAddDay = 7
				End If

				Dim tempclocktimes As ObsaTo.Core.ClockTimes = Nothing
				' If the clock-time read fails, the form closes and no calendar is shown.
				If ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, Cloud.Session.Username, Me.StartDate, Me.StartDate.AddDays(ClockAddDay), tempclocktimes, tc, False, False) Then

				Else
					Close()
					Exit Sub
				End If

				' ClockTimes holds days 0 to 6. ClockTimes2 holds days 7 to 13 and stays Nothing
				' unless the timesheet is fortnightly.
				ClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(tc, Me.StartDate, Me.StartDate.AddDays(6))
				If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate) Then
					ClockTimes2 = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(tc, Me.StartDate.AddDays(7), Me.StartDate.AddDays(13))
				End If

				' ptg is the single day at offset 7, or 14 when fortnightly, which is the day
				' straight after the days held in ClockTimes and ClockTimes2. Days(0) expects the
				' conversion to return at least one day.
				Dim dayOffset As Integer
				If Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate) Then
					dayOffset = 7
				Else
					dayOffset = 14
				End If

				ptg = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(tc, Me.StartDate.AddDays(dayOffset), Me.StartDate.AddDays(dayOffset)).Days(0)

				' When enabled, a second read under the external clock-file username covers the
				' same window. Each week's result is merged into ClockTimes or ClockTimes2 for the
				' current staff. ptg stays as read from the main source.
				If _comodFiles.GarviDex.ReadClockTimesFromExternalLocation Then
					externalClockTimes = Nothing
					tempclocktimes = Nothing
					ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, _comodFiles.GarviDex.ExternalClockFileUsername, Me.StartDate, Me.StartDate.AddDays(If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), 14, 7)), tempclocktimes, externalClockTimes, False, False)

					Dim ptc As clClockTimes
					ptc = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(externalClockTimes, Me.StartDate, Me.StartDate.AddDays(6))
					ClockTimes = MergeClockTimes(Global.App.RosterHelpers.CurrentStaff, ClockTimes, ptc)

					If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate) Then
						Dim ptc2 As clClockTimes
						ptc2 = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(externalClockTimes, Me.StartDate.AddDays(7), Me.StartDate.AddDays(13))
						ClockTimes2 = MergeClockTimes(Global.App.RosterHelpers.CurrentStaff, ClockTimes2, ptc2)
					End If
				End If

				' All 14 day slots (0 to 13) of tt are filled even for a one-week
				' period, when ClockTimes2 can be Nothing.
				Dim dayno As Integer
				dayno = 0
				Do Until dayno > 13
					' Each call fills one day index of tt from the roster, both weeks of clock
					' times and the following-day ptg. An empty list and Nothing are passed for
					' the remaining inputs.
					TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(tt, Cloud.Session.Username, _comodFiles.StaffAPI, New List(Of String), Me.StartDate, dayno, readRoster, ClockTimes, ClockTimes2, False, False, ptg, _comodFiles.GarviDex, _comodFiles.SiteSettings, _comodFiles.Groups.At(Me.StartDate), Nothing)
					dayno += 1
				Loop

				Dim openedTimesheet As ObsaTo.Core.Timesheet = OpenTimesheetWindow(Me, Me.StartDate, True)

				Dim paygroup As ObsaTo.Core.PayGroup = ConvertLegacyPayGroup(temppaygroup)

				Dim errorMessage As String = ""
				Dim EightFourWeekTimesheet As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS
				' The weekly flag is the inverse of the fortnightly test, matching the flag passed
				' to the allocation below.
				EightFourWeekTimesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, Me.StartDate, Me.EndDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Cloud.Session.Username, Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), paygroup, errorMessage, "")

				' The interpreter wraps tt itself, so the allocation writes pay minutes into the
				' same copy that is converted for display below.
				Dim ts As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(tt)

				Dim ca As ObsaTo.Core.CustomisedAward
				ca = UseCustomisedAward(Me._timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
				' Financial visibility follows the SEE_FINANCIALS permission, and the freshly
				' opened timesheet and base timesheet feed the allocation.
				ts.AllocateAllPaidShiftsToPayMinutes(Me, Cloud.Session.Username, _comodFiles.StaffAPI, Me.StartDate, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), openedTimesheet, readRoster, EightFourWeekTimesheet, False, Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate), ca, False, Me._isReadOnly, True)

			End Using
		End If

		Dim submittedRows As clSubmitted.clRows = Nothing
		' Conversion runs in both read-only and editable cases. submittedRows is filled by
		' reference and not used further here.
		el = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(Me.StartDate, tt, False, submittedRows)

		' If the converted timesheet carries no staff list, the application's current staff list
		' is used instead.
		If el.Staff Is Nothing OrElse el.Staff.Count = 0 Then
			sl = Global.App.RosterHelpers.CurrentStaff
		Else
			sl = el.Staff
		End If

		' The dialog is modal to this form, and Using disposes it once it closes.
		Using calendarView As New frmNewLookViewTimesheetCal(sl, False, Cloud.Session.Username, _comodFiles.LocOpts.ShowSurnameLast, el, Me.StartDate, Me._isReadOnly)
			calendarView.ShowDialog(Me)
		End Using

	End Sub

	''' <summary>
	''' Applies the rebrand palette to this form's panels and labels. It also passes the call on to
	''' the timesheet source, when one is set, so both follow the same theme.
	''' </summary>
	Public Sub UpdateBrandTheme() Implements INewLookTimesheet.UpdateBrandTheme

		Me.lblPublished.ForeColor = modNewLookColours.REBRAND_FG
		Me.Label6.ForeColor = modNewLookColours.REBRAND_FG
		Me.BackColor = modNewLookColours.REBRAND_BG
		Me.pnlMain.BackColor = modNewLookColours.REBRAND_BG
		Me.pnlEndOfDay.BackColor = modNewLookColours.REBRAND_BG
		Me.scrDays.BackColor = modNewLookColours.REBRAND_BG
		Me.Panel5.BackColor = modNewLookColours.REBRAND_BG
		Me.pnlTop.BackColor = modNewLookColours.REBRAND_BG
		Me.pnlBelowTop.BackColor = modNewLookColours.REBRAND_BG
		Me.NewLabel1.ForeColor = modNewLookColours.REBRAND_DARK_GREY
		Panel1.BackColor = modNewLookColours.REBRAND_BG
		Me.Panel2.BackColor = modNewLookColours.REBRAND_MAGENTA

		If Not Me._timesheetSource Is Nothing Then
			Me._timesheetSource.UpdateBrandTheme()
		End If

		Me.NewLabel3.BackColor = modNewLookColours.REBRAND_BG
		Me.NewLabel3.ForeColor = modNewLookColours.REBRAND_FG
		Me.NewLabel7.BackColor = modNewLookColours.REBRAND_BG
		Me.NewLabel7.ForeColor = modNewLookColours.REBRAND_FG
		nlbSales.BackColor = modNewLookColours.REBRAND_BG
		nlbSales.ForeColor = modNewLookColours.REBRAND_FG

		' In dark mode the notes box takes white text on the brand background. Otherwise it uses
		' black text on white.
		If IsRebrandDarkMode() Then
			Me.ntbNotes.ForeColor = Color.White
			Me.ntbNotes.BackColor = modNewLookColours.REBRAND_BG
			Me.ntbNotes.ForeColor = Color.White
		Else
			Me.ntbNotes.ForeColor = Color.Black
			Me.ntbNotes.BackColor = Color.White
			Me.ntbNotes.ForeColor = Color.Black
		End If

		' Forces scrDays to repaint at once with its new background.
		Me.scrDays.Refresh()
	End Sub

	''' <summary>
	''' Adds an empty collated row, keyed by staff code, for each staff member not terminated before
	''' the timesheet's start date. Rows already present are left untouched, so a code seen twice
	''' creates only one row, and existing data is never overwritten.
	''' </summary>
	Private Sub BuildCollatedRows(ByRef rows As System.Collections.Generic.Dictionary(Of String, CollatedTimesheetRow))
		For i = 0 To _comodFiles.StaffAPI.Items.Count - 1
			Dim sli As ObsaTo.Core.StaffListItem = _comodFiles.StaffAPI.Items(i)
			' Staff terminated before the period starts get no row. The test is made against the
			' start date of _timesheet, not the form's StartDate.
			If IsStaffTerminatedBefore(sli, GetTimesheetStartDate(Me._timesheet)) Then Continue For
			Dim staffCode As String = sli.Code
			If Not rows.ContainsKey(staffCode) Then
				Dim staffRow As New CollatedTimesheetRow(Nothing)
				staffRow.StaffCode = staffCode

				rows(staffCode) = staffRow
			End If

		Next

	End Sub


	''' <summary>
	''' Refresh repaints the grid straight away after the resize, and Invalidate queues a further
	''' repaint of the whole control.
	''' </summary>
	Private Sub OnSalesGridResize(sender As System.Object, e As System.EventArgs) Handles ndgSales.Resize
		ndgSales.Refresh()
		ndgSales.Invalidate()
	End Sub
End Class
End Namespace
