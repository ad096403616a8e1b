' Handles a click on a roster row's staff button for the current day. It finds that row's roster
' strip and reads the existing shift's staff code, departments, roles and splits. It passes these
' to a modal staff picker, then writes the picked staff codes into that day's shift list in
' mRoster. It also updates mJustSelectedStaffCodes, miFilteredRowCount and the scroll bar, then
' raises Changed and saves a roster snapshot.
Imports ObsaTo

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
	Inherits System.Windows.Forms.UserControl

	' Repeats Changed of uctRosterAPIv2_0.vb (line 36), the copy that is built.
#If False Then
	Public Event Changed As RosterForms.RosterForm.ILeaveView.ChangedHandler Implements RosterForms.RosterForm.ILeaveView.Changed
#End If

	Private Sub btnStaff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim btn As System.Windows.Forms.Button = sender

		' The row number is the text after the first underscore in the button name, so a name like
		' "x_3" gives row 3.
		Dim iRow As Integer = CType(btn.Name.Split("_")(1), Integer)

		Dim ssPrevStaffCodeOnThisShift As String = ""
		Dim asPrevDepartmentsOnThisLine As New List(Of String)
		Dim asPrevRolesOnThisLine As New List(Of String)

		Dim ssNewStaffCode As String
		Dim dtDate As Date
		Dim tssplitsToChange As Core.APIIDList(Of Core.Timesheet.Split)
		Dim bShowAllForOvertime As Boolean

		Dim formStaffSel As frmStaffSelect_API

		Dim asAlreadySelectedStaff As List(Of String)

		Dim ctlRosterStrip As RosterStripAPIv2_0

		' The strip is looked up by a fixed name prefix joined with the row number.
		ctlRosterStrip = GetShiftControlParent().Controls(CStr(LookupByIndex(236304)) & iRow)

		If ctlRosterStrip.ShiftRef IsNot Nothing Then
			With ctlRosterStrip.ShiftRef
				ssPrevStaffCodeOnThisShift = .StaffCode
				asPrevDepartmentsOnThisLine = GetSplitDepartments(.Splits)
				asPrevRolesOnThisLine = GetSplitRoles(.Splits)
			End With
		End If

		' Tag keeps the strip's shift position in the day's Shifts list, and is -1 when IndexOf
		' finds no match. The multi-select branch later reads it with CInt to replace or remove
		' that shift.
		ctlRosterStrip.Tag = mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts.IndexOf(CType(ctlRosterStrip.ShiftRef, Core.Roster.Shift))

		' Runs backwards so that RemoveAt does not skip the entry that slides into the removed
		' slot. Any role that is also listed as a site allowance is dropped.
		For iRole As Integer = asPrevRolesOnThisLine.Count - 1 To 0 Step -1
			If _comodFiles.SiteSettings.Allowances.IndexOf(asPrevRolesOnThisLine(iRole)) <> -1 Then
				asPrevRolesOnThisLine.RemoveAt(iRole)
			End If
		Next

		dtDate = App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())
		tssplitsToChange = New Core.APIIDList(Of Core.Timesheet.Split)

		If ctlRosterStrip.ShiftRef IsNot Nothing Then
			' The split count and each split's start, end, role and department are read through
			' late binding. They are copied into timesheet splits that are passed to the picker.
			For iSplit As Integer = 0 To CallByName(ctlRosterStrip.ShiftRef.Splits, LookupByIndex(29330), CallType.Get) - 1
				Dim oSplit As Object = ctlRosterStrip.ShiftRef.Splits(iSplit)
				Dim tsSplit As New Core.Timesheet.Split
				tsSplit.StartTime = CallByName(oSplit, LookupByIndex(63434), CallType.Get)
				tsSplit.EndTime = CallByName(oSplit, LookupByIndex(304380), CallType.Get)
				tsSplit.Role = CallByName(oSplit, StringTable.StringTable.GetMessageText(304398), CallType.Get)
				tsSplit.Department = CallByName(oSplit, StringTable.StringTable.GetMessageText(44968), CallType.Get)
				tssplitsToChange.Add(tsSplit)
			Next
		End If

		bShowAllForOvertime = False
		If miTopVisibleLine + iRow = miFilteredRowCount - If(mbAlwaysShowAnExtraRow, 0, 1) Then
			bShowAllForOvertime = True
		End If

		' Both picker forms get the same arguments; CaptureInProgress only chooses which form is
		' built.
		If AppSettings.ControlHelpers.CaptureInProgress Then
			formStaffSel = New frmNewLookStaffSelect_API(Me, LookupByIndex(1006952), _comodFiles.LocOpts.ShowSurnameLast, msNewDepartmentFilter, ssPrevStaffCodeOnThisShift, asPrevDepartmentsOnThisLine, asPrevRolesOnThisLine, _
			App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), GetCurrentDayIndex(), mtshCost, tssplitsToChange, mRoster, bShowAllForOvertime, SelectedQualifications(iRow))
		Else
			formStaffSel = New frmStaffSelect_API(Me, LookupByIndex(1006952), _comodFiles.LocOpts.ShowSurnameLast, msNewDepartmentFilter, ssPrevStaffCodeOnThisShift, asPrevDepartmentsOnThisLine, asPrevRolesOnThisLine, _
			App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), GetCurrentDayIndex(), mtshCost, tssplitsToChange, mRoster, bShowAllForOvertime, SelectedQualifications(iRow))
		End If

		' Modal, so the results below are read only after the picker closes.
		formStaffSel.ShowDialog(Me)

		If Not formStaffSel.Cancelled Then
			ssNewStaffCode = formStaffSel.RetStaffCode
			asAlreadySelectedStaff = New List(Of String)
			' Replaces the empty list made on the line above with the picker's multi-selection.
			asAlreadySelectedStaff = formStaffSel.RetStaffCodes

			If mbAlwaysShowAnExtraRow Then
				If asAlreadySelectedStaff.Count > 0 Then
					' In extra-row mode every picked code, including the first, gets a new shift
					' appended. The clicked shift keeps its staff.
					For Each sStaffCode As String In asAlreadySelectedStaff
						miFilteredRowCount += 1
						Dim shiftNew As New Core.Roster.Shift
						shiftNew.StaffCode = sStaffCode
						mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts.Add(shiftNew)
						If mJustSelectedStaffCodes.Contains(sStaffCode) = False Then
							mJustSelectedStaffCodes.Add(sStaffCode)
						End If
					Next

					RecalcScrollMax()
					' Moves the scroll bar by count minus 1, or by 1 when that exceeds Maximum.
					' For example, 3 picks with Maximum 10 move it by 2.
					vscRoster.Value += If(asAlreadySelectedStaff.Count - 1 > vscRoster.Maximum, 1, asAlreadySelectedStaff.Count - 1)

					' The clicked shift's previous staff code stops being marked as just selected,
					' and its row is taken off the filtered count.
					If mJustSelectedStaffCodes.Contains(ssPrevStaffCodeOnThisShift) Then
						mJustSelectedStaffCodes.Remove(ssPrevStaffCodeOnThisShift)
						miFilteredRowCount -= 1
					End If

					If vscRoster.Visible = False Then
						RefreshMe(False, 0, mJustSelectedStaffCodes)
					End If
				Else
					' For a single pick, the new code is marked and the previous code is unmarked
					' when it differs.
					If ssNewStaffCode <> "" Then
						If mJustSelectedStaffCodes.Contains(ssNewStaffCode) = False Then
							mJustSelectedStaffCodes.Add(ssNewStaffCode)
						End If
					End If

					If ssPrevStaffCodeOnThisShift <> ssNewStaffCode Then
						If mJustSelectedStaffCodes.Contains(ssPrevStaffCodeOnThisShift) Then
							mJustSelectedStaffCodes.Remove(ssPrevStaffCodeOnThisShift)
						End If
					End If

					' An empty row gains a new shift, while a filled row is re-staffed through
					' addStaffButton only when the code changed. Picking the same staff again
					' alters nothing.
					If ctlRosterStrip.ShiftRef Is Nothing Then
						miFilteredRowCount += 1
						Dim shiftNew As New Core.Roster.Shift
						shiftNew.StaffCode = ssNewStaffCode
						mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts.Add(shiftNew)
					ElseIf ssPrevStaffCodeOnThisShift <> ssNewStaffCode Then
						addStaffButton(ctlRosterStrip, iRow, btn, ssNewStaffCode, dtDate, formStaffSel.RetDepartment)
					End If

					RecalcScrollMax()

					If vscRoster.Visible = False Then
						RefreshMe(False, 0, mJustSelectedStaffCodes)
					End If
				End If
			Else
				If asAlreadySelectedStaff.Count > 0 Then
					For iStaff As Integer = 0 To asAlreadySelectedStaff.Count - 1
						Dim sStaffCode As String = asAlreadySelectedStaff(iStaff)
						Dim iExistingShift As Integer = FindStaffShiftIndex(mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())), sStaffCode)

						' If the first chosen employee already has a shift that day, the clicked
						' shift is removed instead of being duplicated, unless it is already theirs.
						If iStaff = 0 Then
							' Reassigns the shift at the position saved in Tag.
							If iExistingShift = -1 OrElse sStaffCode = ssPrevStaffCodeOnThisShift Then
								mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts(CInt(ctlRosterStrip.Tag)).StaffCode = sStaffCode
							Else
								RemoveShiftAt(mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts, CInt(ctlRosterStrip.Tag))
							End If
						End If

						' Each later pick adds one to the row count, but it appends a shift only
						' when that staff has none on the day yet.
						If iStaff > 0 Then
							miFilteredRowCount += 1
							If iExistingShift = -1 Then
								Dim shiftNew As New Core.Roster.Shift
								shiftNew.StaffCode = asAlreadySelectedStaff(iStaff)
								mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts.Add(shiftNew)
							End If
						End If

						If mJustSelectedStaffCodes.Contains(sStaffCode) = False Then
							mJustSelectedStaffCodes.Add(sStaffCode)
						End If
					Next

					RecalcScrollMax()
					vscRoster.Value += If(asAlreadySelectedStaff.Count - 1 > vscRoster.Maximum, 1, asAlreadySelectedStaff.Count - 1)

					' Compared with the first pick, since that pick took over or removed the
					' clicked shift.
					If ssPrevStaffCodeOnThisShift <> asAlreadySelectedStaff(0) AndAlso mJustSelectedStaffCodes.Contains(ssPrevStaffCodeOnThisShift) Then
						mJustSelectedStaffCodes.Remove(ssPrevStaffCodeOnThisShift)
						miFilteredRowCount -= 1
					End If

					' A refresh also happens when exactly one staff code was picked, even when the
					' scroll bar is visible.
					If vscRoster.Visible = False OrElse asAlreadySelectedStaff.Count = 1 Then
						RefreshMe(False, 0, mJustSelectedStaffCodes)
					End If
				Else
					If ssNewStaffCode <> "" Then
						If mJustSelectedStaffCodes.Contains(ssNewStaffCode) = False Then
							mJustSelectedStaffCodes.Add(ssNewStaffCode)
						End If
					End If

					If ssPrevStaffCodeOnThisShift <> ssNewStaffCode Then
						If mJustSelectedStaffCodes.Contains(ssPrevStaffCodeOnThisShift) Then
							mJustSelectedStaffCodes.Remove(ssPrevStaffCodeOnThisShift)
						End If
					End If

					' Same single-pick handling as in extra-row mode.
					If ctlRosterStrip.ShiftRef Is Nothing Then
						miFilteredRowCount += 1
						Dim shiftNew As New Core.Roster.Shift
						shiftNew.StaffCode = ssNewStaffCode
						mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts.Add(shiftNew)
					ElseIf ssPrevStaffCodeOnThisShift <> ssNewStaffCode Then
						addStaffButton(ctlRosterStrip, iRow, btn, ssNewStaffCode, dtDate, formStaffSel.RetDepartment)
					End If

					RecalcScrollMax()

					If vscRoster.Visible = False Then
						RefreshMe(False, 0, mJustSelectedStaffCodes)
					End If
				End If
			End If

			' Reached for every picker result that was not cancelled, so listeners are told and a
			' snapshot is saved even when no shift changed.
			RaiseEvent Changed()
			SaveSnapshotRoster()
		End If
	End Sub

End Class
End Namespace
