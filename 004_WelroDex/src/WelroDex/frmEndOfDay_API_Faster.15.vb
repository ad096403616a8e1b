' Keeps the end-of-day form's staff filter, a reset of the selected day's shifts and a printed
' daily hours report in step with one shared timesheet object, mTimesheetAPIv2_0. Each filter
' handler stores its chosen option in LocOpts. It then resets the scroll position, recounts staff
' and redraws, always in that order. The reset removes shifts for the day at miDayIndexBase14,
' rebuilds that day through UpdateDay and strips overlapping shifts. It then refreshes and sets
' mbChanged. The report reads collated rows from the same timesheet for the same day index.
Imports System.Web.Script.Serialization
Imports WelroDex.Cloud.Session
Imports WelroDex.clOneLoch
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.PrintingUtilsv2_0
Imports WelroDex.SharedUtils
Imports WelroDex.BridaToDB.DBUtils
Imports WelroDex.Imports_Exports_Unified
Imports ObsaTo
Imports ObsaTo.Core


Namespace WelroDex
	Partial Public Class frmEndOfDay_API_Faster
		Inherits System.Windows.Forms.Form

		''' <summary>
		''' While True, all three filter handlers return at once, so setting radio buttons neither
		''' writes options nor refreshes the view.
		''' </summary>
		Dim mbInitialising As Boolean

		''' <summary>
		''' Acts only when radOnlyShowExceptions is checked, so just the newly selected option is
		''' saved and refreshed; it stores HIDE_MATCH_ROSTER.
		''' </summary>
		Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
			If mbInitialising Then Exit Sub
			If Not radOnlyShowExceptions.Checked Then Exit Sub
			' Options are read first so the other stored settings are current when WriteLocOpts
			' writes the whole set back with only this one value changed.
			ReadLocOpts(Me, "", "")
			LocOpts.Time.LastSelectedEndOfDayOption = enmEndOfDayOpts.HIDE_MATCH_ROSTER
			WriteLocOpts(Me)
			ResetScrollPosition()
			RefreshStaffCount()
			RefreshMe(False)
		End Sub

		''' <summary>
		''' Same pattern as the handler above, for radHideNoPay and HIDE_NO_PAY.
		''' </summary>
		Private Sub OnNoPayFilterChanged(ByVal sender As Object, ByVal e As System.EventArgs)
			If mbInitialising Then Exit Sub
			If Not radHideNoPay.Checked Then Exit Sub
			ReadLocOpts(Me, "", "")
			LocOpts.Time.LastSelectedEndOfDayOption = enmEndOfDayOpts.HIDE_NO_PAY
			WriteLocOpts(Me)
			ResetScrollPosition()
			RefreshStaffCount()
			RefreshMe(False)
		End Sub

		''' <summary>
		''' Same pattern again, for radShowAllStaff and SHOW_ALL.
		''' </summary>
		Private Sub OnShowAllStaffChanged(ByVal sender As Object, ByVal e As System.EventArgs)
			If mbInitialising Then Exit Sub
			If Not radShowAllStaff.Checked Then
				Exit Sub
			End If
			ReadLocOpts(Me, "", "")
			LocOpts.Time.LastSelectedEndOfDayOption = enmEndOfDayOpts.SHOW_ALL
			WriteLocOpts(Me)
			ResetScrollPosition()
			RefreshStaffCount()
			RefreshMe(False)
		End Sub

		''' <summary>
		''' Asks for confirmation (the default button is the second one), then empties the current
		''' day's shifts, honouring the department filter.
		''' </summary>
		Protected Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs)

			Dim iShift As Integer
			Dim shiftGetting As Core.Timesheet.Shift
			Dim iSplit As Integer

			If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(624004), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.OK Then
				Exit Sub
			End If

			' With a department filter, only splits in the filtered departments are removed.
			' Otherwise every shift for the day is cleared.
			If msDepartmentFilter.Count <> 0 Then
				' Shifts and splits are walked from the last index down, so RemoveAt never shifts
				' an item not yet visited. With three shifts, removing index 2 leaves 0 and 1 in
				' place.
				iShift = mTimesheetAPIv2_0.Days.Item(mTimesheetAPIv2_0.StartDate.AddDays(miDayIndexBase14)).Shifts.Count - 1

				Do While iShift >= 0
					shiftGetting = mTimesheetAPIv2_0.Days.Item(mTimesheetAPIv2_0.StartDate.AddDays(miDayIndexBase14)).Shifts.Item(iShift)
					iSplit = shiftGetting.Splits.Count - 1
					Do While iSplit >= 0
						If msDepartmentFilter.Contains(shiftGetting.Splits.Item(iSplit).Department) Then
							shiftGetting.Splits.RemoveAt(iSplit)
						End If
						iSplit = iSplit - 1
					Loop

					' Drops a shift once none of its splits remain, which also removes a shift
					' that had no splits to begin with.
					If shiftGetting.Splits.Count = 0 Then
						With mTimesheetAPIv2_0.Days.Item(mTimesheetAPIv2_0.StartDate.AddDays(miDayIndexBase14))
							.Shifts.RemoveAt(iShift)
						End With
					End If

					shiftGetting = Nothing
					iShift = iShift - 1
				Loop
			Else
				With mTimesheetAPIv2_0.Days.Item(mTimesheetAPIv2_0.StartDate.AddDays(miDayIndexBase14))
					.Shifts.Clear()
				End With
			End If

			'Update roster and timesheet displays
			modAPITimesheetFillv2_0.UpdateDay(mTimesheetAPIv2_0, Username, StaffAPI, msDepartmentFilter, mtTimesheetStartDate, miDayIndexBase14, _roster, _clockTimes, ClockTimesAlternate, True, False, _clockDay, GarviDex, SiteSettings, Groups.GetPayGroupAt(mtTimesheetStartDate), Nothing)

			' Runs after UpdateDay has rebuilt the day, on the same date, StartDate plus
			' miDayIndexBase14.
			RemoveOverlappingShifts(mTimesheetAPIv2_0, mTimesheetAPIv2_0.StartDate.AddDays(miDayIndexBase14))

			ResetScrollPosition()
			RefreshStaffCount()
			RefreshMe(True)

			' Marks the timesheet as changed after the shifts were removed.
			mbChanged = True
		End Sub

		''' <summary>
		''' Hides pnlNoDoubleClick and stops the timer that would hide it.
		''' </summary>
		Private Sub UpdateStaffViews(ByVal sender As Object, ByVal e As System.EventArgs)
			pnlNoDoubleClick.Visible = False
			tmrHidePanel.Enabled = False
		End Sub

#Region "Rarely used"
		''' <summary>
		''' Builds one print section with two columns, staff name and hours for the day, plus a
		''' total row, and shows the print options dialog.
		''' </summary>
		Private Sub PrintEndOfDayReport(ByVal sender As Object, ByVal e As System.EventArgs)

			Dim dStartDate As Date
			Dim _sSectionTitle As String
			Dim printControl As clPrintData
			Dim secGrouping As clPrintData.SectionDetail
			Dim headingRow As clPrintData.HeadingRowDetail
			Dim totalCost As Single
			Dim dictRows As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
			Dim iRow As Integer
			Dim _av2CollatedRow As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow
			Dim _rowNext As clPrintData.RowDetail
			Dim dailyCost As Single
			Dim sRole As String
			Dim iRoles As Integer
			Dim rolesList As List(Of String)

			' This date only feeds the titles; the hours themselves come from day index
			' miDayIndexBase14.
			dStartDate = BaseDate.AddDays(_dayOffset)

			_sSectionTitle = "EOD Report" & " - " & Format(dStartDate, "dd.MM.yyyy")
			printControl = New clPrintData
			secGrouping = New clPrintData.SectionDetail("Timesheets " & Format(dStartDate, "yyyy-MM-dd"), 50, 28, 100, False)

			'headings
			headingRow = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, System.Drawing.FontStyle.Bold, False)
			headingRow.Cells.AddText(StringTable.StringTable.GetMessageText(29224))
			headingRow.Cells.AddText(StringTable.StringTable.GetMessageText(217854))
			secGrouping.HeadingRows.Add(headingRow)

			rolesList = GetRolesCountedInWorkedHours(_payGroup, False, True)
			totalCost = 0

			dictRows = modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(mTimesheetAPIv2_0)
			For iRow = 0 To dictRows.Keys.Count - 1
				_av2CollatedRow = dictRows(dictRows.Keys(iRow))

				_rowNext = New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
				_rowNext.Cells.AddText(_comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, True, _av2CollatedRow.StaffCode, False, False, "", False))

				' Minutes counted for rolesList and the department filter are turned into hours
				' rounded to two places, so 450 minutes gives 7.5.
				dailyCost = CSng(Math.Round(_av2CollatedRow.Days(miDayIndexBase14).TotalMinutes(rolesList, msDepartmentFilter, True) / 60, 2))

				'Find the role that covers all of the day's hours
				sRole = ""
				' A role is named only when its minutes, rounded the same way, equal the day
				' total. The first match in rolesList order wins, so 450 minutes all in one role
				' labels that role.
				For iRoles = 0 To rolesList.Count - 1
					If CSng(Math.Round(_av2CollatedRow.Days(miDayIndexBase14).RoleMinutes(rolesList(iRoles), False) / 60, 2)) = dailyCost Then
						sRole = rolesList(iRoles)
						Exit For
					End If
				Next

				' A day with zero hours prints an empty cell instead of 0.00.
				If dailyCost = 0 Then
					_rowNext.Cells.AddText("")
				Else
					_rowNext.Cells.AddText(Format(dailyCost, "0.00") & IIf(sRole = "", "", StringTable.StringTable.GetMessageText(44902) & sRole & StringTable.StringTable.GetMessageText(16844)))
				End If
				secGrouping.Rows.Add(_rowNext)

				' The total adds up the rounded daily value of every staff row.
				totalCost += dailyCost
			Next

			'finals
			_rowNext = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
			_rowNext.Cells.AddText("Total Cost per Week")
			_rowNext.Cells.AddText(Format(totalCost, "0.00"))
			secGrouping.Rows.Add(_rowNext)

			' Column alignments set here apply to the whole section: names to the left, hours
			' centred.
			secGrouping.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
			secGrouping.ApplyColumnStyle(1, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
			printControl.Sections.Add(secGrouping)

			Dim _frmPrintForm As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(624350), StringTable.StringTable.GetMessageText(624380), _sSectionTitle, printControl, New CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
			_frmPrintForm.ShowDialog(Me)
		End Sub
#End Region

	End Class
End Namespace
