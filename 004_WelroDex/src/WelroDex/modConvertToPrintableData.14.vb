' Turns one week of a roster into a single printable section of PrintData, with a title, heading
' rows, one row per staff member and optional footers. BuildRosterPrintData first converts the
' roster into an hours roster and adds the titled section. Every later step writes to the last
' section in PrintData. Each printed day takes two cells in every row, and every day loop uses the
' same skip test, so the heading, data and footer columns stay aligned. RotationPeriodNumber gives
' the rotating-roster week number shown in the dated title.
Imports System.Data.SqlClient
Imports WelroDex
Imports WelroDex.Cloud.Session
Imports C1.C1Report
Imports C1.C1Pdf

Namespace WelroDex
Partial Module modConvertToPrintableData

#Region " ================== R O S T E R ================== "

	Private Sub BuildRosterPrintData(PayGroup As clGroups.clPayGroup,
	 ByVal StartDate As Date,
	 ByVal Roster As clRoster,
	 ByRef PrintData As clPrintData,
	 ByVal DeptList As List(Of String),
	 ByVal PrintDailyNotes As Boolean,
	 ByVal BreakPrinting As enmBreakPrinting,
	 ByVal UseNicknames As Boolean,
	 ByVal WeekHeading As Boolean,
	 ByVal WeekNo As Integer,
	 ByVal PrintWeekly As Boolean,
	 ByVal Suburb As String,
	 ByVal HideDeletedStaff As Boolean,
	 ByVal UserSelectionOfDepts As Boolean,
	 ByVal SortOptions As enmRosterSortOptions,
	 ByVal AllUsers As Boolean,
	 ByVal ShowDayCount As Boolean,
	 ByVal ShowStaffCounts As Boolean,
	 ByVal PrintDailyNoteForEachDept As Boolean,
	 ByVal StaffList As clStaff,
	 ByVal AllDeptsList As List(Of String),
	 ByVal HideStaffNames As Boolean)

		' When this setting is on, a weekday is left out of every row if no hours-roster row has
		' splits on it.
		Dim GlobalPrintShowAllDepts As Boolean = GlobalSettings.Roster.OnlyPrintDaysWithShifts

		Dim UseList As List(Of String)
		' With user-selected departments the full list passed in is used; otherwise DeptList is
		' used. UseList refers to that same list object, so changes made to it later also reach
		' the caller's list.
		If UserSelectionOfDepts Then
			UseList = AllDeptsList
		Else
			UseList = DeptList
		End If

		'Convert rosters to hours rosters
		Dim HoursRoster As New clHoursRoster()
		' Builds the per-staff rows and per-day splits that every loop below reads through
		' HoursRoster.Rows.
		HoursRoster.FillFromRoster(StartDate, PayGroup, StaffList, Roster, UseList, SortOptions, HideDeletedStaff, AllUsers, GarviDex.PrintOtherDepts, True)

		Dim CustomHeading As String = ""
		If GlobalSettings.Roster.CustomHeader Then CustomHeading = GlobalSettings.Roster.CustomHeaderText & vbCrLf

		' A fixed selection titles the section with its first department. A user selection lists
		' each chosen department on its own line, but leaves the title blank when every department
		' is chosen.
		Dim DeptTitle As String = ""
		If UserSelectionOfDepts = False Then
			If UseList IsNot Nothing AndAlso UseList.Count > 0 Then DeptTitle = UseList(0)
		Else
			If UseList IsNot Nothing AndAlso UseList.Count <> Depts.Items.Count Then
				For i As Integer = 0 To UseList.Count - 1
					If DeptTitle <> "" Then DeptTitle &= vbCrLf
					DeptTitle &= UseList(i)
				Next
			End If
		End If

		' Week-number or Suburb headings are used for week-based prints. Otherwise the title shows
		' the actual date range.
		If WeekHeading OrElse PrintWeekly Then

			If UseList Is Nothing OrElse UseList.Count = 0 Then
				If WeekHeading Then
					PrintData.Sections.Add(CustomHeading & "Roster for the week beginning " & IIf(GarviDex.FortnightlyRoster, "Fortnight ", "Week ") & WeekNo.ToString & If(DeptTitle = "", "", vbCrLf & DeptTitle), 10, 30)
				Else
					PrintData.Sections.Add(CustomHeading & "Roster for week beginning " & Suburb & " " & If(DeptTitle = "", "", vbCrLf & DeptTitle), 10, 30)
				End If
			Else
				If WeekHeading Then
					PrintData.Sections.Add(CustomHeading & "Roster for the week beginning " & IIf(GarviDex.FortnightlyRoster, "Fortnight ", "Week ") & WeekNo.ToString & If(DeptTitle = "", "", vbCrLf & DeptTitle), 10, 30)
				Else
					PrintData.Sections.Add(CustomHeading & "Roster for week beginning " & Suburb & " " & If(DeptTitle = "", "", vbCrLf & DeptTitle), 10, 30)
				End If
			End If
		Else
			Dim RotatingWeekText As String = ""
			Dim RotatingRosterInfo As clSiteSettings.clRotating = SiteSettings.RotatingRosters
			If RotatingRosterInfo.Use Then
				' The day offset from the rotation start picks the rotation period. A start date
				' before the rotation start gives a negative span, which RotationPeriodNumber
				' wraps.
				Dim DaysSpan As TimeSpan = StartDate - RotatingRosterInfo.StartDate

				Dim RotatingWeekNumber As Integer = RotationPeriodNumber(DaysSpan.Days, RotatingRosterInfo.WeekCount)
				RotatingWeekText = "     Roster Week: " & If(GarviDex.FortnightlyRoster, "Fortnight ", "Week ") & "" & RotatingWeekNumber.ToString & ""
			End If
			RotatingRosterInfo = Nothing

			If UseList Is Nothing OrElse UseList.Count = 0 Then
				PrintData.Sections.Add(CustomHeading & "Roster for the week " & Format(StartDate, LongDateFormat) & " - " & Format(StartDate.AddDays(6), LongDateFormat) & RotatingWeekText & If(DeptTitle = "", "", vbCrLf & DeptTitle), 10, 30)
			Else
				PrintData.Sections.Add(CustomHeading & "Roster for the week " & Format(StartDate, LongDateFormat) & " - " & Format(StartDate.AddDays(6), LongDateFormat) & RotatingWeekText & If(DeptTitle = "", "", vbCrLf & DeptTitle), 10, 30)
			End If
		End If

		' Sections.Count - 1 is the section just added above, and every later step writes to it,
		' so the Add must come first.
		PrintData.Sections.Item(PrintData.Sections.Count - 1).AutoResize = True

		If GlobalSettings.Roster.AllowDailyNote AndAlso PrintDailyNotes Then
			' Notes are only printed when the roster holds some for these departments. With
			' SepNotesByDept and departments in use, the check is made per department.
			If Roster.ContainsDailyNotes(UseList, GlobalSettings.Roster.SepNotesByDept AndAlso GarviDex.Departments.Count > 0) Then
				Dim DailyNotesHeaderRow As New clPrintData.HeadingRowDetail(If(GlobalSettings.Roster.ExtendNotes, 140, 60), enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, True)

				' This blank cell sits over the staff-name column, so each day's note lines up
				' with its day columns.
				DailyNotesHeaderRow.Cells.AddText("",, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE)

				For i As Integer = 0 To 6
					If GlobalPrintShowAllDepts AndAlso Not AnyRowHasSplitsOnDay(HoursRoster.Rows, i) Then
					Else
						' Each printed day gets a spacer cell and then the note cell.
						' StretchBodyToPreviousColumn lets the note span both.
						DailyNotesHeaderRow.Cells.AddText("",, clPrintData.enumBorders.NONE)
						Dim DailyNote As String = ""
						Dim Day As New clPrintData.CellDetail
						If PrintDailyNoteForEachDept Then
							' Per-department printing looks the note up by the department list.
							' Otherwise the shared note is used. Line breaks become " -- " so the
							' note stays on one line of the heading row.
							DailyNote = Roster.Days(i).Item(UseList)
							While InStr(DailyNote, vbCrLf, CompareMethod.Binary) > 0
								DailyNote = DailyNote.Replace(vbCrLf, " -- ")
							End While
						Else
							DailyNote = Roster.Days(i).Item("")
							While InStr(DailyNote, vbCrLf, CompareMethod.Binary) > 0
								DailyNote = DailyNote.Replace(vbCrLf, " -- ")
							End While
						End If

						Day.Body.Text = DailyNote
						Day.StretchBodyToPreviousColumn = True

						DailyNotesHeaderRow.Cells.Add(Day)
					End If
				Next
				PrintData.Sections.Item(PrintData.Sections.Count - 1).HeadingRows.Add(DailyNotesHeaderRow)
			End If
		End If

		Dim DayHeaderRow As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 18, FontStyle.Bold)

		DayHeaderRow.Cells.AddText("",, clPrintData.enumBorders.NONE, clPrintData.enumBorders.BOTTOM)

		Dim UnderHeadingRow As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 16, FontStyle.Bold)
		UnderHeadingRow.Cells.AddText("Staff", enumTextAlignment.MiddleLeft, , clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.BOTTOM)

		Dim PubHolCols(6) As Boolean
		Dim PubHolCol As Integer = 0

		' This skip test must match the one in the notes loop, the data loop and the staff-count
		' footer, or the columns will shift.
		For i As Integer = 0 To 6
			If GlobalPrintShowAllDepts Then
				If Not AnyRowHasSplitsOnDay(HoursRoster.Rows, i) Then
					Continue For
				End If
			End If

			DayHeaderRow.Cells.AddText("",, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE)

			If WeekHeading OrElse PrintWeekly Then
				DayHeaderRow.Cells.AddText(GetWeekdayNameFromIndex(i, GarviDex.StartingWeekDayIndex, False) & If(ShowDayCount, "", ""), , , clPrintData.enumBorders.ALL, True)
			Else
				DayHeaderRow.Cells.AddText(Format(StartDate.AddDays(i), "dddd d MMM yyyy"), , , clPrintData.enumBorders.ALL, True)
				' PubHolCols is indexed by printed column, not by weekday, because skipped days do
				' not advance PubHolCol. It is only set when real dates are printed, so
				' week-numbered prints never get holiday colouring.
				PubHolCols(PubHolCol) = PubHols.IsPubHol(StartDate.AddDays(i))
			End If
			PubHolCol += 1

			' Two under-heading cells per day match the two cells each data row adds per day.
			UnderHeadingRow.Cells.AddText("", , , clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.BOTTOM)

			UnderHeadingRow.Cells.AddText("", , , clPrintData.enumBorders.RIGHT Or clPrintData.enumBorders.BOTTOM)
		Next

		'Colour the public holiday columns.
		For i As Integer = 1 To DayHeaderRow.Cells.Count - 1 Step 2
			' Cell 0 sits under the staff column and each day adds a spacer cell then a name cell,
			' so cells i and i+1 belong to printed day column (i-1)/2. For example, cells 5 and 6 are
			' printed day column 2.
			If PubHolCols(CInt((i - 1) / 2)) Then
				DayHeaderRow.Cells.Item(i).Body.SetColours(Color.Maroon, Color.White)
				DayHeaderRow.Cells.Item(i + 1).Body.SetColours(Color.Maroon, Color.White)
			End If
		Next

		' A data row only gets a matching total cell at its end when this same option is on.
		If LocOpts.Roster.PrintTotalHours Then UnderHeadingRow.Cells.AddText("Total Hours")

		PrintData.Sections.Item(PrintData.Sections.Count - 1).HeadingRows.Add(DayHeaderRow)
		PrintData.Sections.Item(PrintData.Sections.Count - 1).HeadingRows.Add(UnderHeadingRow)

		Dim PrintBreaksInsteadOfDepts As Boolean = GlobalSettings.Roster.PrintBreaksInsteadOfDepts

		'If not using dept splits, or if only one dept is selected, we don't need dept headings.
		Dim PrintDeptsOnRows As Boolean = False
		' AndAlso binds tighter than OrElse, so PrintOtherDepts on its own turns department
		' headings on, whatever the other settings are.
		PrintDeptsOnRows = PrintBreaksInsteadOfDepts = False AndAlso UserSelectionOfDepts AndAlso GarviDex.DepartmentOption <> 0 AndAlso GarviDex.Departments.Count > 0 OrElse (GarviDex.PrintOtherDepts)

		'If printing everyone, then some users with no shift this week would be counted.
		Dim DoCountTheseStaffForConsecShifts As Boolean = True

		For UserNo As Integer = 0 To HoursRoster.Rows.Count - 1

			'If the staff member no longer exists
			Dim ActualUserIndex As Integer = StaffList.IndexOf(HoursRoster.Rows(UserNo).StaffCode, True)
			' A row prints if the staff member is in one of the listed departments, or if they are
			' missing from StaffList and deleted staff are not hidden.
			If InDepartment(HoursRoster.Rows(UserNo).StaffCode, UseList) OrElse (ActualUserIndex = -1 AndAlso Not HideDeletedStaff) Then
				Dim IsHidden As Boolean = False
				If ActualUserIndex <> -1 Then
					IsHidden = Global.RosterRules2.StaffRosterHelpers.IsHiddenOnPrintedRoster(Username, HoursRoster.Rows(UserNo).StaffCode)
				End If

				If IsHidden = False Then

					If UseList IsNot Nothing AndAlso UseList.Count > 0 Then
						Dim HasDeptDayShift As Boolean = False
						' Fourteen days are scanned when PrintAllDepartmentsIfShiftMatches is on
						' with a fortnightly roster; otherwise seven. The scan stops at the first
						' split in a listed department. The flag is declared outside the staff
						' loop, so when UseList is empty it keeps its value from earlier rows.
						For u As Integer = 0 To If(GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches AndAlso GarviDex.FortnightlyRoster, 13, 6)
							If HasDeptDayShift Then Exit For
							Dim UsersDay As clHoursRoster.clDay = HoursRoster.Rows(UserNo).Days(u)
							If UsersDay.RosterSplits.Count > 0 Then
								For Each DaySplit As clHoursRoster.clSplit In UsersDay.RosterSplits
									If UseList.Contains(DaySplit.Department) Then
										If GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches Then
											If UsersDay.RosterSplits.Count > 0 OrElse Not GarviDex.FortnightlyRoster Then
												HasDeptDayShift = True
												DoCountTheseStaffForConsecShifts = True
												Exit For
											Else
												DoCountTheseStaffForConsecShifts = False
											End If
										Else
											HasDeptDayShift = True
											DoCountTheseStaffForConsecShifts = True
											Exit For
										End If
									Else
										DoCountTheseStaffForConsecShifts = False
									End If
								Next
							ElseIf AllUsers Then
								DoCountTheseStaffForConsecShifts = True
							Else
								DoCountTheseStaffForConsecShifts = False
							End If
							UsersDay = Nothing
						Next
					End If

					If DoCountTheseStaffForConsecShifts Then
						' Cell 0 holds the name. Each printed day then adds exactly two cells, and
						' the total cell, if any, comes last.
						Dim Row As New clPrintData.RowDetail(43, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

						Dim StaffText As String = If(ActualUserIndex <> -1, StaffName(StaffList, True, UseNicknames, HoursRoster.Rows(UserNo).StaffCode, False, False, "", False), "")
						If HideStaffNames Then StaffText = ""

						Row.Cells.AddText(StaffText)

						If GarviDex.colourCodeButtons Then
							Dim bTextCol As Color
							Dim bBackCol As Color
							' The name cell takes the colours of the staff member's first
							' department.
							Colours.GetDeptColours(Global.RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Username, HoursRoster.Rows(UserNo).StaffCode), bTextCol, bBackCol)
							Row.Cells.Item(0).Body.SetColours(bBackCol, bTextCol)
						End If

						Dim daysTotal As Single = 0

						For i As Integer = 0 To 6
							If GlobalPrintShowAllDepts AndAlso Not AnyRowHasSplitsOnDay(HoursRoster.Rows, i) Then
								Continue For
							End If

							Dim Day As clHoursRoster.clDay = HoursRoster.Rows(UserNo).Days(i)

							If Day.RosterSplits Is Nothing OrElse Day.RosterSplits.Count = 0 Then
								Row.Cells.AddText(" - ")
								Row.Cells.AddText(" - ")

							Else
								Dim SplitOneDetail As New clPrintData.CellDetail
								Dim SplitTwoDetail As New clPrintData.CellDetail

								Dim BreakLength As Integer = HoursRoster.Rows(UserNo).Days(i).RosterBreakMinutes
								Dim SplitOne As String = ""
								Dim DoPrintBreak As Boolean = False

								Dim ColourText As Color
								Dim ColourBack As Color

								' The second cell's header carries the first split's department,
								' stretched across both day cells and coloured with that
								' department's colours.
								If PrintDeptsOnRows Then
									SplitTwoDetail.Header.AdjustFont(11, FontStyle.Regular)
									SplitTwoDetail.StretchHeaderToPreviousColumn = True
									SplitTwoDetail.Header.Text = Day.RosterSplits(0).Department
									Colours.GetDeptColours(Day.RosterSplits(0).Department, ColourText, ColourBack)
									SplitOneDetail.Header.SetColours(ColourBack, ColourText)
									SplitTwoDetail.Header.SetColours(ColourBack, ColourText)
									DoPrintBreak = True
								End If

								' A break footer is only shown when the break is longer than zero
								' and shorter than SplitBreakDifferential minutes.
								If BreakLength < GarviDex.SplitBreakDifferential AndAlso BreakLength > 0 AndAlso BreakPrinting <> enmBreakPrinting.DO_NOT_PRINT_BREAKS Then
									SplitTwoDetail.Footer.AdjustFont(11, FontStyle.Regular)
									SplitTwoDetail.StretchFooterToPreviousColumn = True

									Select Case BreakPrinting
										Case enmBreakPrinting.PRINT_BREAK_HOURS
											' For example, 45 gives "45 Min", 120 gives "2 Hr",
											' and 90 gives "1 Hr 30 Min".
											If BreakLength < 60 Then
												SplitTwoDetail.Footer.Text = BreakLength.ToString & " Min"
											ElseIf BreakLength Mod 60 = 0 Then
												SplitTwoDetail.Footer.Text = Math.Truncate(BreakLength / 60).ToString & " Hr"
											Else
												SplitTwoDetail.Footer.Text = Math.Truncate(BreakLength / 60).ToString & " Hr " & (BreakLength Mod 60).ToString & " Min"
											End If

										Case enmBreakPrinting.PRINT_BREAK_TIMES
											' With three or more splits where the first two touch,
											' the break is taken as the gap between split 1's end
											' and split 2's start. Otherwise it is the gap between
											' split 0 and split 1.
											If Day.RosterSplits.Count > 2 AndAlso Day.RosterSplits(0).Span.EndTime = Day.RosterSplits(1).Span.StartTime Then
												SplitTwoDetail.Footer.Text = "BG " & Day.RosterSplits(1).Span.EndTime.ToString(True, False) & " - " & Day.RosterSplits(2).Span.StartTime.ToString(True, False)
											ElseIf Day.RosterSplits.Count > 1 Then
												SplitTwoDetail.Footer.Text = "BG " & Day.RosterSplits(0).Span.EndTime.ToString(True, False) & " - " & Day.RosterSplits(1).Span.StartTime.ToString(True, False)
											End If
										Case Else
									End Select
								Else
									SplitTwoDetail.StretchFooterToPreviousColumn = False

									SplitOneDetail.Footer.Text = ""
									SplitTwoDetail.Footer.Text = ""
								End If

								' Departments found in this day's splits are added to UseList.
								' Because UseList is the caller's list, later rows' department
								' checks and the staff-count footer see them as well.
								If GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches Then
									For l As Integer = 0 To Day.RosterSplits.Count - 1
										If UseList IsNot Nothing AndAlso UseList.Contains(Day.RosterSplits(l).Department) = False Then
											UseList.Add(Day.RosterSplits(l).Department)
										End If
									Next
								End If

								' PrintSplitAreas fills both cell details and reports whether
								' anything was printed. CInt of a True Boolean is -1 in Visual
								' Basic and False gives 0.
								Dim DayPrinted As Boolean = PrintSplitAreas(PayGroup,
																			If(ActualUserIndex = -1, "", StaffList.Item(ActualUserIndex).PayGroup),
																			BreakLength,
																			CInt(PrintDeptsOnRows),
																			SplitOne,
																			HoursRoster.Rows(UserNo).Days(i),
																			SplitOneDetail,
																			SplitTwoDetail,
																			DoPrintBreak,
																			BreakPrinting,
																			PrintBreaksInsteadOfDepts,
																			UseList)

								' If nothing was printed, both cells are reset to the plain " - "
								' look of an empty day, so no stray header, colour or footer is
								' left.
								If DayPrinted = False Then
									Dim EmptyText As New Color()
									Dim EmptyBack As New Color()

									SplitTwoDetail.StretchHeaderToPreviousColumn = False

									SplitOneDetail.Header.SetColours(EmptyBack, EmptyText)
									SplitTwoDetail.Header.SetColours(EmptyBack, EmptyText)

									SplitOneDetail.Header.Text = ""
									SplitTwoDetail.Header.Text = ""

									SplitOneDetail.Body.Text = " - "
									SplitTwoDetail.Body.Text = " - "

									SplitOneDetail.Footer.Text = ""
									SplitTwoDetail.Footer.Text = ""

									SplitTwoDetail.StretchFooterToPreviousColumn = False
								End If

								Row.Cells.Add(SplitOneDetail)
								Row.Cells.Add(SplitTwoDetail)
							End If

							If LocOpts.Roster.PrintTotalHours Then
								For SplitNo As Integer = 0 To Day.RosterSplits.Count - 1
									'Don't add to total if this is a "No Roster Print" Line.
									Dim RoleIndex As Integer = -1
									If ActualUserIndex <> -1 Then
										RoleIndex = PayGroup.IndexOfRole(Day.RosterSplits(SplitNo).RoleType, StaffList.Item(ActualUserIndex).PayGroup)
									End If
									' A split's minutes count unless its role is marked
									' NoRosterPrint. Splits whose role is not found, or whose
									' staff member is missing, are counted.
									If RoleIndex = -1 OrElse (PayGroup.Roles(RoleIndex).NoRosterPrint <> True) Then

										daysTotal += Day.RosterSplits(SplitNo).Span.Minutes
									End If
								Next
							End If
							Day = Nothing
						Next

						If LocOpts.Roster.PrintTotalHours Then

							'ADDS THE WORKED HOURS AS DECIMAL FOR PRINTING AT END OF ROW.
							Dim totalWorked As New clPrintData.CellDetail
							' Minutes become decimal hours; for example, 450 minutes prints
							' "7.50".
							totalWorked.Body.Text = Format(daysTotal / 60, "0.00")
							totalWorked.Body.Alignment = enumTextAlignment.MiddleRight
							Row.Cells.Add(totalWorked)
						End If

						Dim DoPrintRow As Boolean = False
						'Don't print the row if all the days are empty
						For i As Integer = 1 To Row.Cells.Count - 1
							If Row.Cells(i).Body.Text <> " - " AndAlso Row.Cells(i).Body.Text <> "0.00" Then
								DoPrintRow = True
								Exit For
							End If
						Next

						If AllUsers Then DoPrintRow = True

						If DoPrintRow Then
							PrintData.Sections.Item(PrintData.Sections.Count - 1).Rows.Add(Row)
						End If
					End If
				End If
			End If
		Next

		'Staff count for each day
		If ShowStaffCounts Then
			' The leading blank cell sits under the names, then a label cell and a count cell per
			' printed day, matching the two-cells-per-day layout.
			Dim FooterRow As New clPrintData.RowDetail(45, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
			FooterRow.Cells.AddText("",, , , False)
			For i As Integer = 0 To 6
				If GlobalPrintShowAllDepts AndAlso Not AnyRowHasSplitsOnDay(HoursRoster.Rows, i) Then
				Else
					FooterRow.Cells.AddText("Staff On: ")
					' Only roles returned by GetRolesCountedInWorkedHours are counted, across the
					' departments in UseList.
					FooterRow.Cells.AddText(Roster.StaffCountOnDay(UseList, i, GetRolesCountedInWorkedHours(PayGroup, False, True), UseList))
				End If
			Next
			PrintData.Sections.Item(PrintData.Sections.Count - 1).Rows.Add(FooterRow)
		End If

		' Text from the settings is attached to the section for printing at the bottom of each
		' section.
		If GlobalSettings.Roster.PrintTextAtBottom Then
			PrintData.Sections.Item(PrintData.Sections.Count - 1).DoPrintAtBottomOfEachSection = True
			PrintData.Sections.Item(PrintData.Sections.Count - 1).PrintAtBottomOfEachSection = GlobalSettings.Roster.TextToPrintAtBottom
		End If
	End Sub

	' The rotation period (a week, or a fortnight on a fortnightly roster) that a day falls in,
	' counted from 1 and wrapping by WeekCount. A day before the rotation start counts back
	' through the cycle, so the period just before the start is the last one.
	Friend Function RotationPeriodNumber(ByVal DaysSinceStart As Integer, ByVal WeekCount As Integer) As Integer
		' Periods are whole 7-day or 14-day blocks, floored so negative spans round down. For
		' example, with weekly periods and WeekCount 4, -3 days gives Periods -1 and result 4,
		' while 15 days gives Periods 2 and result 3. WeekCount must be above zero, because Mod by
		' zero throws.
		Dim Periods As Integer = CInt(Math.Floor(DaysSinceStart / If(GarviDex.FortnightlyRoster, 14, 7)))
		Return (Periods Mod WeekCount + WeekCount) Mod WeekCount + 1
	End Function

#End Region
End Module
End Namespace
