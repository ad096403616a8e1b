' Builds one printable roster section for a week and appends it to RTF. It fills an hours roster
' from the given roster and department list, then adds heading rows: a title, optional daily
' notes, weekdays and a date sub-heading. Next come the staff rows, an optional staff-on-duty
' summary and the column styles. colArray, chosen by CombineAllShifts, drives the title's
' department line, the note lookup, the row filter and the summary count. Every heading, note and
' summary row hides days with the same bHideEmptyDays test, so its cells stay aligned with the
' visible weekday columns. Column styles are applied last, after every row exists.
Option Explicit On

Imports C1.C1Report
Imports C1.C1Pdf
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms
Imports C1.Win.C1Chart

Namespace WelroDex
Partial Public Module modConvertToPrintableData

    ''' <summary>
    ''' RTF is only appended to: one new section is added through RTF.Sections.Add and then filled.
    ''' The arguments mostly pass through to the fill, filter and row-building helpers below.
    ''' </summary>
    Private Sub WriteRosterSection(ByVal df As String,
                                   ByVal PayGroup As clGroups.clPayGroup,
                                   ByVal dateWeekStart As Date,
                                   ByVal Roster As clRoster,
                                   ByRef RTF As clPrintData,
                                   ByVal Depts As List(Of String),
                                   ByVal DoBreaks As Boolean,
                                   ByVal BreakPrinting As enmBreakPrinting,
                                   ByVal DoOTMarking As Boolean,
                                   ByVal DoTraineeMarking As Boolean,
                                   ByVal Weeks As Integer,
                                   ByVal RepeatHeadings As Boolean,
                                   ByVal WeekHeading As String,
                                   ByVal DoColumnForClassification As Boolean,
                                   ByVal CombineAllShifts As Boolean,
                                   ByVal enmSortMethod As enmRosterSortOptions,
                                   ByVal bShowSleepoversTransparently As Boolean,
                                   ByVal bPrintGroupBreaks As Boolean,
                                   ByVal bMarkShiftSplitPoint As Boolean,
                                   ByVal bPrintStaffRoleOnly As Boolean,
                                   ByVal bPrintNotesInDay As Boolean,
                                   ByVal SelectedStaff As clStaff,
                                   ByVal DeptsSelected As List(Of String),
                                   ByVal bZoomingDepartments As Boolean)

        'Fill the Roster
        Dim roster2 As New clHoursRoster()
        Dim Section As clPrintData.SectionDetail
        ' Read once so that every day filter below (notes, weekdays, summary) agrees on which days
        ' are shown.
        Dim bHideEmptyDays As Boolean = GlobalSettings.Roster.OnlyPrintDaysWithShifts
        Dim colArray As List(Of String)

        ' Without combining, the full Depts list is used and its first entry later names the
        ' title, so it must hold at least one item. With combining, only the selected departments
        ' count.
        If Not CombineAllShifts Then
            colArray = Depts
        Else
            colArray = DeptsSelected
        End If

        ' roster2 is filled before any heading is built because the day filters and the staff rows
        ' read roster2.Rows.
        roster2.FillFromRoster(dateWeekStart, PayGroup, SelectedStaff, Roster, colArray, enmSortMethod, DoColumnForClassification, bShowSleepoversTransparently, GarviDex.PrintOtherDepts, True)

        '----------------------------------------------------------------
        'Calculate the Department(s) string for the HEADINGS
        Dim strCustomHeading As String = ""
        Dim HeadingRow, sub_header As clPrintData.HeadingRowDetail

        ' The custom header text, when enabled, goes ahead of every title variant and ends in a
        ' newline.
        If GlobalSettings.Roster.CustomHeader = True Then _
            strCustomHeading = GlobalSettings.Roster.CustomHeaderText & vbNewLine

        Dim DeptNote As String 'Original Department Print Heading
        DeptNote = ""

        '----------------------------------------------------------------

        'First add the "big" header row
        If Not CombineAllShifts Then
            ' Not combining: the title names only the first department in the list.
            DeptNote = colArray(0)
        Else
            ' Combining: the departments are joined with commas, for example "A,B". When the
            ' selection covers every department, or the list is Nothing, DeptNote stays empty and
            ' the title gets no department line.
            If colArray IsNot Nothing AndAlso colArray.Count <> _comodFiles.Depts.Items.Count Then
                For i As Integer = 0 To colArray.Count - 1
                    If DeptNote <> "" Then
                        DeptNote += ","
                    End If
                    DeptNote = DeptNote + colArray(i)
                Next
            End If
        End If


        ' Trainee marking or repeated headings give a roster-type title without dates. Otherwise
        ' the title carries the week's date range. Every branch passes 15, 15 to Sections.Add.
        If DoTraineeMarking OrElse RepeatHeadings Then
            If colArray Is Nothing OrElse colArray.Count = 0 Then
                If DoTraineeMarking Then
                    ' The week count follows the FORTNIGHTLY or WEEKLY word directly. The
                    ' department line is added on a new line only when DeptNote is not empty.
                    Section = RTF.Sections.Add(strCustomHeading &
                               " ROSTER -- " &
                               IIf(GarviDex.FortnightlyRoster, "FORTNIGHTLY", "WEEKLY") &
                               Weeks.ToString &
                               If(DeptNote = "", "", vbNewLine & DeptNote),
                               15, 15)
                Else
                    Section = RTF.Sections.Add(strCustomHeading &
                                               "CLASSIFICATION ROSTER - " & WeekHeading & ", FOR DEPARTMENT """ &
                                               If(DeptNote = "", "", vbNewLine & DeptNote),
                                               15, 15)
                End If

            Else
                If DoTraineeMarking Then
                    Section = RTF.Sections.Add(strCustomHeading &
                               " ROSTER -- " &
                               IIf(GarviDex.FortnightlyRoster, "FORTNIGHTLY", "WEEKLY") &
                               Weeks.ToString &
                               If(DeptNote = "", "", vbNewLine & DeptNote),
                               15, 15)
                Else
                    Section = RTF.Sections.Add(strCustomHeading &
                                               "CLASSIFICATION ROSTER - " & WeekHeading & ", FOR DEPARTMENT """ &
                                               If(DeptNote = "", "", vbNewLine & DeptNote),
                                               15, 15)
                End If
            End If
        Else


            ' Stays empty unless the site uses rotating rosters, so the title then has no rotation
            ' line.
            Dim rotatingInfo As String = ""

            With SiteSettings.RotatingRosters
                If .Use = True Then
                    ' With bMarkShiftSplitPoint the count starts a week earlier. For a weekly
                    ' roster starting on or after StartDate plus 7 days, the week number is
                    ' therefore one lower, wrapping within WeekCount.
                    Dim tsDaysDif As TimeSpan = If(bMarkShiftSplitPoint, dateWeekStart.AddDays(-7), dateWeekStart) - .StartDate
                    ' Days since StartDate are made positive, divided into 7- or 14-day periods,
                    ' taken Mod WeekCount, plus one, then rounded by CInt. For a weekly roster
                    ' with WeekCount 4, 21 days gives 3 Mod 4 + 1 = week 4, and 10 days gives 1 + 1,
                    ' week 2. A WeekCount of 0 throws.
                    Dim iRotatingWeekNumber As Integer = CInt(Math.Abs(tsDaysDif.Days) \ If(GarviDex.FortnightlyRoster, 14, 7) Mod .WeekCount + 1)

                    ' Ends in a newline and is placed after the end date, before the department
                    ' line.
                    rotatingInfo = "ROTATING " & IIf(GarviDex.FortnightlyRoster, "FORTNIGHTLY", "WEEKLY") & " ROSTER WEEK NUMBER " & iRotatingWeekNumber.ToString & vbNewLine
                End If
            End With
            If colArray Is Nothing OrElse colArray.Count = 0 Then


                ' The range runs from dateWeekStart to six days later, covering seven days.
                Section = RTF.Sections.Add(strCustomHeading &
                                           "ROSTER FOR WEEK BEGINNING " & Format(dateWeekStart, "dddd d MMMM yyyy") &
                                           " TO " & Format(dateWeekStart.AddDays(6), "dddd d MMMM yyyy") & rotatingInfo &
                                           If(DeptNote = "", "", vbNewLine & DeptNote),
                                           15, 15)
            Else
                Section = RTF.Sections.Add(strCustomHeading &
                                           "ROSTER FOR WEEK BEGINNING " & Format(dateWeekStart, "dddd d MMMM yyyy") &
                                           " TO " & Format(dateWeekStart.AddDays(6), "dddd d MMMM yyyy") & rotatingInfo &
                                           If(DeptNote = "", "", vbNewLine & DeptNote),
                                           15, 15)
            End If
        End If
        ' Section.AutoResize is switched on for every section, whichever title variant was added
        ' above.
        Section.AutoResize = True
        '-----------------------------------------------------------------

        If GlobalSettings.Roster.PrintTextAtBottom Then
            ' The configured footer text is attached to this section only when the global setting
            ' asks for it.
            Section.DoPrintAtBottomOfEachSection = True
            Section.PrintAtBottomOfEachSection = GlobalSettings.Roster.TextToPrintAtBottom
        End If

        '================================================================
        '-- IF DAILY NOTES ATTACHED TO ROSTER IS NOT BLANK THEN PRINT IT
        If GlobalSettings.Roster.AllowDailyNote Then


            ' A notes row is added only when daily notes are allowed, DoBreaks is set and the
            ' roster has notes for these departments.
            If DoBreaks = True Then
                ' The second argument is true only when notes are separated by department and at
                ' least one department exists.
                If (Roster.ContainsDailyNotes(colArray, GlobalSettings.Roster.SepNotesByDept AndAlso GarviDex.Departments.Count > 0)) Then
                    ' The notes row is 140 high with ExtendNotes and 60 without, using bold size-8
                    ' text.
                    HeadingRow = New clPrintData.HeadingRowDetail(If(GlobalSettings.Roster.ExtendNotes, 140, 60),
                                                                  modPrint.enumTextAlignment.MiddleCentre,
                                                                  8,
                                                                  FontStyle.Bold, True)

                    ' The blank first cell sits over the staff code column so that each note lands
                    ' under its weekday.
                    HeadingRow.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE, False, Nothing) 'makes room for a big empty cell

                    ' This uses the same day filter as the weekday heading, so note cells match
                    ' the visible day columns one for one.
                    For i As Integer = 0 To 6
                        If (Not bHideEmptyDays OrElse AnyRowHasSplitsOnDay(roster2.Rows, i)) Then


                            Dim hrc As New clPrintData.CellDetail()

                            ' bPrintNotesInDay picks the notes stored for the listed departments.
                            ' Otherwise the day's notes are read with no department given.
                            If bPrintNotesInDay Then
                                hrc.Body.Text = Roster.Days(i)(colArray)
                            Else
                                hrc.Body.Text = Roster.Days(i)("")
                            End If
                            HeadingRow.Cells.Add(hrc)
                        End If
                    Next

                    Section.HeadingRows.Add(HeadingRow)
                End If
            End If
        End If
        '================================================================
        HeadingRow = New clPrintData.HeadingRowDetail(15, 'height
                                                    modPrint.enumTextAlignment.MiddleCentre, 'text alignment
                                                    12, 'font size
                                                    FontStyle.Bold, False) 'font style

        ' Days of the week are added to the heading here
        ' Make the 1st cell blank for the StaffCodeName Name (Wide) Column
        HeadingRow.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NONE, clPrintData.enumBorders.BOTTOM, False, Nothing)

        ' The second heading row holds "Staff Code", then one cell per visible day, then an
        ' optional "Total Hours" cell.
        sub_header = New clPrintData.HeadingRowDetail(15, 'height
                                                      modPrint.enumTextAlignment.MiddleCentre, 'text alignment
                                                      12, 'font size
                                                      FontStyle.Bold, False) 'font style

        sub_header.Cells.AddText("Staff Code", modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.ALL, clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.BOTTOM, False, Nothing)

        ' Indexed by day 0 to 6. Entries are set only in the dated branch, so trainee or
        ' repeated-heading sections never get holiday colours.
        Dim IsHoliday(6) As Boolean
        ' Maps heading cell positions to day indexes: cell k (k ≥ 1) shows day VisibleDays(k-1).
        ' For example, with days 1 and 5 hidden, VisibleDays is 0,2,3,4,6 and cell 2 shows day 2.
        Dim VisibleDays As New List(Of Integer)
        For i As Integer = 0 To 6
            If Not bHideEmptyDays OrElse AnyRowHasSplitsOnDay(roster2.Rows, i) Then
                VisibleDays.Add(i)
                HeadingRow.Cells.AddText(
                    GetWeekdayNameFromIndex(i, GarviDex.StartingWeekDayIndex, False),
                    modPrint.enumTextAlignment.NotSet,
                    clPrintData.enumBorders.ALL,
                    clPrintData.enumBorders.ALL,
                    False,
                    Nothing
                )
                ' In trainee or repeated-heading mode, the sub-heading gets blank day cells only
                ' when bMarkShiftSplitPoint is set. Otherwise it keeps just the Staff Code cell.
                If (DoTraineeMarking OrElse RepeatHeadings) Then
                    If bMarkShiftSplitPoint Then
                        sub_header.Cells.AddText(
                            "",
                            modPrint.enumTextAlignment.NotSet,
                            clPrintData.enumBorders.ALL,
                            clPrintData.enumBorders.ALL,
                            False,
                            Nothing
                         )
                    End If
                Else
                    ' The sub-heading shows each day's date as day and month, counted from
                    ' dateWeekStart.
                    sub_header.Cells.AddText(
                        Format(dateWeekStart.AddDays(i), "d MMMM"),
                        modPrint.enumTextAlignment.NotSet,
                        clPrintData.enumBorders.ALL,
                        clPrintData.enumBorders.ALL,
                        False,
                        Nothing
                    )
                    ' The public holiday is looked up by the actual date, which is why this only
                    ' happens in the dated branch.
                    IsHoliday(i) = PubHols.IsPubHol(
                        dateWeekStart.AddDays(i))
                End If
            End If
        Next

        'Add red background if on a holiday
        For i As Integer = 1 To HeadingRow.Cells.Count - 1
            ' HeadingRow has one leading blank cell plus one cell per visible day, so i-1 stays
            ' within VisibleDays.
            If IsHoliday(VisibleDays(i - 1)) Then
                HeadingRow.Cells(i).Body.SetColours(System.Drawing.Color.Maroon, System.Drawing.Color.White)
            End If
        Next
        ' This runs before "Total Hours" is added, so every cell past the first is a day cell and
        ' VisibleDays(i-1) stays in range. With only the Staff Code cell present, the loop does
        ' not run.
        For i As Integer = 1 To sub_header.Cells.Count - 1
            If IsHoliday(VisibleDays(i - 1)) Then
                sub_header.Cells(i).Body.SetColours(System.Drawing.Color.Maroon, System.Drawing.Color.White)
            End If
        Next

        ' Added after the holiday colouring so the total column is never looked up in VisibleDays.
        If LocOpts.Roster.PrintTotalHours Then
            sub_header.Cells.AddText("Total Hours",
                                     modPrint.enumTextAlignment.NotSet,
                                     clPrintData.enumBorders.ALL,
                                     clPrintData.enumBorders.ALL,
                                     False,
                                     Nothing)
        End If

        '-------------------------------------------------

        Section.HeadingRows.Add(HeadingRow)
        ' Heading order is the notes row (if any), then the weekday row, then the sub-heading.
        Section.HeadingRows.Add(sub_header)

        'Loop thru Roster and populate
        'Loops thru Roster Rows
        Dim iStoredRowCount As List(Of Integer)
        ' Computed once over days 0 to 6 and passed unchanged to every staff row builder.
        iStoredRowCount = GetDaysWithoutSplits(roster2.Rows, 0, 6)

        For i As Integer = 0 To roster2.Rows.Count - 1
            ' Each row is kept by default. The department filter below runs only when combining
            ' with a non-empty colArray.
            Dim bRowCompliant As Boolean = True

            If Not colArray Is Nothing AndAlso colArray.Count > 0 Then
                If CombineAllShifts = True Then
                    ' Scans days 0 to 6, or 0 to 13 when all-department printing is on for a
                    ' fortnightly roster. A row is kept as soon as one scanned day has a split in
                    ' a listed department.
                    For m As Integer = 0 To If(GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches AndAlso GarviDex.FortnightlyRoster, 13, 6)
                        Dim d As clHoursRoster.clDay = roster2.Rows(i).Days(m)

                        ' A day with no splits marks the row as not matching, though a later day
                        ' can still set it back.
                        If d.RosterSplits.Count < 1 Then
                            bRowCompliant = False
                        End If

                        For Each s As clHoursRoster.clSplit In d.RosterSplits
                            ' A split in a listed department sets the flag and leaves the split
                            ' loop. A split elsewhere clears the flag, so the last split examined
                            ' decides the day.
                            If colArray.Contains(s.Department) Then
                                If GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches Then
                                    If d.RosterSplits.Count > 0 Then
                                        bRowCompliant = True
                                        Exit For
                                    Else
                                        If GarviDex.FortnightlyRoster Then
                                            bRowCompliant = False
                                            Continue For
                                        Else
                                            bRowCompliant = True
                                            Exit For
                                        End If
                                    End If
                                Else
                                    bRowCompliant = True
                                    Exit For
                                End If
                            Else
                                bRowCompliant = False
                            End If
                        Next
                        ' The first matching day ends the day scan, so later days cannot clear the
                        ' flag.
                        If bRowCompliant = True Then
                            Exit For
                        End If
                        d = Nothing
                    Next
                End If
            End If

            If bRowCompliant = True Then
                ' The index is -1 when this staff code is not in SelectedStaff.
                Dim indexOfTheSelectedRowStaffCode As Integer = SelectedStaff.IndexOf(roster2.Rows(i).StaffCode, True)

                ' A row prints when the staff member is in a listed department. It also prints
                ' when the staff member is not in SelectedStaff and there is no classification
                ' column.
                If InDepartment(roster2.Rows(i).StaffCode, colArray) OrElse (indexOfTheSelectedRowStaffCode = -1 AndAlso Not DoColumnForClassification) Then
                    Dim bStaffToBePrintedAnywayDueToExtensions As Boolean = False
                    ' Only staff found in SelectedStaff are checked. A true result suppresses
                    ' their row at the test below.
                    If indexOfTheSelectedRowStaffCode <> -1 Then
                        bStaffToBePrintedAnywayDueToExtensions = Global.RosterRules2.StaffRosterHelpers.IsHiddenOnPrintedRoster(
                            df, roster2.Rows(i).StaffCode)
                    End If
                    ' Stays True unless group breaks are off and departments exist or other
                    ' departments are printed. In that case RequiresSplitRow decides it.
                    Dim bShowOnlyPayrollShifts As Boolean = True

                    If Not bPrintGroupBreaks Then
                        If GarviDex.Departments.Count > 0 OrElse GarviDex.PrintOtherDepts Then
                            bShowOnlyPayrollShifts = RequiresSplitRow(roster2.Rows(i))
                        End If
                    End If

                    If bStaffToBePrintedAnywayDueToExtensions = False Then
                        ' Time-only compact printing with consolidated shifts always uses
                        ' AddStaffRow. Otherwise BuildRosterRows is used only when group breaks
                        ' are off and the department condition holds. Both receive the same
                        ' arguments.
                        If LocOpts.Roster.CompactPrint = enmCompactPrinting.TIME_ONLY AndAlso LocOpts.Roster.ConsolidateShifts = True Then
                            Call AddStaffRow(Section, df, indexOfTheSelectedRowStaffCode, DoOTMarking, roster2.Rows(i), BreakPrinting, SelectedStaff,
                                             bZoomingDepartments, PayGroup, bHideEmptyDays, iStoredRowCount)
                        Else
                            If Not bPrintGroupBreaks Then
                                If GarviDex.Departments.Count > 0 OrElse GarviDex.PrintOtherDepts OrElse bShowOnlyPayrollShifts = True Then
                                    Call BuildRosterRows(Section, df, indexOfTheSelectedRowStaffCode, DoOTMarking, roster2.Rows(i), BreakPrinting, SelectedStaff,
                                                         bZoomingDepartments, PayGroup, bHideEmptyDays, iStoredRowCount)
                                Else
                                    Call AddStaffRow(Section, df, indexOfTheSelectedRowStaffCode, DoOTMarking, roster2.Rows(i), BreakPrinting, SelectedStaff,
                                                     bZoomingDepartments, PayGroup, bHideEmptyDays, iStoredRowCount)
                                End If
                            Else
                                Call AddStaffRow(Section, df, indexOfTheSelectedRowStaffCode, DoOTMarking, roster2.Rows(i), BreakPrinting, SelectedStaff,
                                                 bZoomingDepartments, PayGroup, bHideEmptyDays, iStoredRowCount)
                            End If
                        End If
                    End If
                End If

            End If
        Next

        ' The summary row counts the staff on duty on each visible day for the listed departments.
        If bPrintStaffRoleOnly = True Then
            Dim DeptSummary As New clPrintData.RowDetail(45, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            DeptSummary.Cells.AddText("Total Staff on Duty", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.ALL, clPrintData.enumBorders.ALL, False, Nothing)

            'and populate each cell in the row accordingly
            For i As Integer = 0 To 6
                If Not bHideEmptyDays OrElse AnyRowHasSplitsOnDay(roster2.Rows, i) Then
                    If Not bHideEmptyDays OrElse AnyRowHasSplitsOnDay(roster2.Rows, i) Then
                        ' The count uses the roles returned by GetRolesCountedInWorkedHours, so
                        ' cells follow the same visible-day order as the headings.
                        DeptSummary.Cells.AddText(Roster.StaffCountOnDay(colArray, i, GetRolesCountedInWorkedHours(PayGroup, False, True), colArray),
                                                  modPrint.enumTextAlignment.NotSet,
                                                  clPrintData.enumBorders.ALL,
                                                  clPrintData.enumBorders.ALL,
                                                  False,
                                                  Nothing
                                                  )
                    End If
                End If
            Next
            Section.Rows.Add(DeptSummary) 'Add Summary To RTF
        End If

        ' Column 0 holds the staff codes and gets left-aligned, bold size-14 text.
        Section.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 14, FontStyle.Bold, clPrintData.enumBorders.ALL)

        ' When total hours are printed, the middle columns stop one before the last index and
        ' the last column gets its right-aligned style.
        For i As Integer = 1 To Section(False) - If(LocOpts.Roster.PrintTotalHours, 2, 1)
            ' The day columns get centred, regular size-12 text with a left border.
            Section.ApplyColumnStyle(i, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, clPrintData.enumBorders.LEFT)
        Next

        If LocOpts.Roster.PrintTotalHours Then
            ' The final column holds the total hours and is right-aligned.
            Section.ApplyColumnStyle(Section(False) - 1, modPrint.enumTextAlignment.MiddleRight, 12, FontStyle.Regular, clPrintData.enumBorders.LEFT)
        End If
    End Sub

End Module
End Namespace
