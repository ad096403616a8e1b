' Turns one roster week into printable grid sections, one per weekday, where each staff row is
' split into hour columns drawn as four quarter-hour colour bands. RosterPrintDayHead first fills
' a clHoursRoster for the date and department filter. Then, for each of the seven days, it sorts
' the shared rows for that day and rounds the day's earliest start and latest finish out to whole
' hours to get the column count. For that day it adds a section to Report with headings, an
' optional daily-note row, staff rows and footer text. A day whose rounded span has no whole hour
' gets no section, and with OnlyPrintDaysWithShifts set, a day without any split is skipped as
' well.
Imports WelroDex.modEnums
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports C1.C1Pdf
Imports System.Security.Cryptography
Imports C1.Win.C1FlexGrid

Namespace WelroDex

    Partial Public Module modConvertToPrintableData

        ''' <summary>
        ''' Each printed day appends one section to Report.Sections. When DepartmentBreakColumns is
        ''' False, DatesToPrint is used as the department filter list; when it is True,
        ''' SelectedDepts is used instead. That filter list then drives the row fill, the heading,
        ''' the note lookup, row filtering and the daily staff count.
        ''' </summary>
        Private Sub RosterPrintDayHead(ByVal thePayGroup As clGroups.clPayGroup, ByVal TheDate As Date, ByVal Roster As clRoster, ByRef Report As clPrintData, ByVal DatesToPrint As List(Of String), ByVal PrintDailyNotes As Boolean, ByVal SwapStaffCodeForName As Boolean, ByVal PrintStaffNames As Boolean, _
                ByVal NoOfWeek As Integer, _
                ByVal PrintRosterSplitType As Boolean, _
                ByVal Heading As String, _
                ByVal OnlyScheduledStaff As Boolean, _
                ByVal DepartmentBreakColumns As Boolean, _
                ByVal SortBy As enmRosterSortOptions, _
                ByVal ShowBlankRows As Boolean, _
                ByVal PrintTotalHours As Boolean, _
                ByVal DepartmentNotes As Boolean, ByVal SquashToOnePagePerRosterDayMode As Boolean, ByVal Staff As clStaff, _
                ByVal SelectedDepts As List(Of String), ByVal ListOnly As Boolean)
            Dim theHoursRoster As clHoursRoster

            ' Read once for the whole week; when set, a day is printed only if
            ' AnyRowHasSplitsOnDay finds a split on it among the filled rows.
            Dim OnlyDaysWithShifts As Boolean = GlobalSettings.Roster.OnlyPrintDaysWithShifts

            Dim IncludeDepartments As List(Of String)
            ' IncludeDepartments is chosen here and reused unchanged for the rest of the method,
            ' so every later department check sees the same list.
            If Not DepartmentBreakColumns Then
                IncludeDepartments = DatesToPrint
            Else
                IncludeDepartments = SelectedDepts
            End If

            theHoursRoster = New clHoursRoster
            ' The rows are built once for the whole week and then reused for all seven days; the
            ' per-day work below only sorts and reads them.
            theHoursRoster.FillFromRoster(TheDate, thePayGroup, Staff, Roster, IncludeDepartments, SortBy, OnlyScheduledStaff, ShowBlankRows, False, True)

            Dim HeadingText As String = ""

            ' The custom header ends with CRLF so that it sits on its own line above the generated
            ' heading text.
            If GlobalSettings.Roster.CustomHeader Then
                HeadingText = GlobalSettings.Roster.CustomHeaderText & vbCrLf
            End If

            Dim AdditionalHeaderText As String = ""

            ' Without break columns only the first entry is shown. With break columns all selected
            ' names are joined, e.g. "Ward A" and "Ward B" give "Ward A, Ward B". When the
            ' selection count equals Depts.Items.Count the text stays empty, so selecting every
            ' department adds no department line.
            If Not DepartmentBreakColumns Then
                AdditionalHeaderText = IncludeDepartments(0)
            ElseIf IncludeDepartments IsNot Nothing Then
                If IncludeDepartments.Count <> Depts.Items.Count Then
                    For i As Integer = 0 To IncludeDepartments.Count - 1
                        If AdditionalHeaderText <> "" Then AdditionalHeaderText &= ", "
                        AdditionalHeaderText &= IncludeDepartments.Item(i)
                    Next
                End If
            End If

            ' theDay 0 to 6 indexes both Roster.Days and each row's Days. Weekday names come from
            ' GetWeekdayNameFromIndex with StartingWeekDayIndex, so index 0 is the first day of
            ' the configured week.
            For theDay As Integer = 0 To 6
                If Not OnlyDaysWithShifts OrElse AnyRowHasSplitsOnDay(theHoursRoster.Rows, theDay) Then
                    ' Sorting happens in place on the shared row list, so an order set for one day
                    ' carries into later days. The start-time sort and the department sorts are
                    ' picked by separate enum values and never both run for one day.
                    If SortBy = enmRosterSortOptions.SORT_BY_START_TIME Then
                        theHoursRoster.Rows.SortByStartTime(theDay)
                    End If

                    If SortBy = enmRosterSortOptions.SORT_BY_DEPARTMENT OrElse SortBy = enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_START_TIME OrElse SortBy = enmRosterSortOptions.SORT_BY_DEPARTMENT_ROLECODE_ALPHABETICALLY_THEN_BY_WCUCODE OrElse SortBy = enmRosterSortOptions.SORT_BY_DEPARTMENT_ROLECODE_ALPHABETICALLY_THEN_BY_SWAPPED_WCUCODE OrElse SortBy = enmRosterSortOptions.SORT_BY_DEPARTMENT_ROLECODE_ALPHABETICALLY_THEN_BY_STAFF_SURNAME Then
                        theHoursRoster.Rows.SortDay(theDay, Staff, SortBy, Roster.StaffCodeOrder, GarviDex, GlobalSettings.Roster.CustomDeptOrder)
                    End If

                    ' The day's span is taken from the extremes of rostered time. Not
                    ' OnlyScheduledStaff is passed through, so the same scheduled-only choice used
                    ' for the rows also shapes the span.
                    Dim DayStartTime As clTime = Clone(Roster.Days(theDay).EarliestRosteredStart(Not OnlyScheduledStaff))
                    Dim DayEndTime As clTime = Clone(Roster.Days(theDay).LatestRosteredFinish(Not OnlyScheduledStaff))

                    ' The start is floored to the hour and the end is raised to the next hour when
                    ' it has minutes. E.g. 7:30 to 16:15 becomes 7:00 to 17:00, so HourCount is
                    ' 10.
                    DayStartTime.Minute = 0

                    If DayEndTime.Minute > 0 Then
                        DayEndTime.Hour += 1
                        DayEndTime.Minute = 0
                    End If

                    ' A day whose span is zero or negative hours, such as one with no rostered
                    ' time, produces no section.
                    Dim HourCount As Integer = DayEndTime.Hour - DayStartTime.Hour

                    If HourCount > 0 Then
                        Dim section As clPrintData.SectionDetail

                        ' Daily heading
                        If PrintStaffNames OrElse PrintRosterSplitType Then
                            If IncludeDepartments Is Nothing OrElse IncludeDepartments.Count = 0 Then
                                If PrintStaffNames Then
                                    section = Report.Sections.Add(HeadingText & "Cloud Roster For " & IIf(GarviDex.FortnightlyRoster, "Two Week Period ", "Week ") & NoOfWeek.ToString & " " & GetWeekdayNameFromIndex(theDay, GarviDex.StartingWeekDayIndex, False) & If(AdditionalHeaderText = "", "", vbCrLf & AdditionalHeaderText), 10, 30)
                                Else
                                    section = Report.Sections.Add(HeadingText & "On Call Roaster For " & Heading & " - " & GetWeekdayNameFromIndex(theDay, GarviDex.StartingWeekDayIndex, False) & If(AdditionalHeaderText = "", "", vbCrLf & AdditionalHeaderText), 10, 30)
                                End If
                            Else
                                If PrintStaffNames Then
                                    section = Report.Sections.Add(HeadingText & "Cloud Roster For " & IIf(GarviDex.FortnightlyRoster, "Two Week Period ", "Week ") & NoOfWeek.ToString & " " & GetWeekdayNameFromIndex(theDay, GarviDex.StartingWeekDayIndex, False) & If(AdditionalHeaderText = "", "", vbCrLf & AdditionalHeaderText), 10, 30)
                                Else
                                    section = Report.Sections.Add(HeadingText & "On Call Roaster For " & Heading & " - " & GetWeekdayNameFromIndex(theDay, GarviDex.StartingWeekDayIndex, False) & If(AdditionalHeaderText = "", "", vbCrLf & AdditionalHeaderText), 10, 30)
                                End If
                            End If
                        Else
                            Dim RotatingRosterText As String = ""
                            ' RotationPeriodNumber is given the days from the rotation StartDate
                            ' to TheDate and the rotation WeekCount. The result is appended on a
                            ' new line, e.g. "(Rotating Week 2)".
                            With SiteSettings.RotatingRosters
                                If .Use Then
                                    Dim RotatingRosterWeekNo As Integer = RotationPeriodNumber((TheDate - .StartDate).Days, .WeekCount)
                                    RotatingRosterText = vbLf & "(" & IIf(GarviDex.FortnightlyRoster, "Rotating Fortnight", "Rotating Week") & " " & RotatingRosterWeekNo.ToString & ")"
                                End If
                            End With
                            If IncludeDepartments Is Nothing OrElse IncludeDepartments.Count = 0 Then
                                ' The printed date is TheDate plus theDay days, so theDay = 2
                                ' shows the date two days after TheDate, formatted dd/MMM/yyyy.
                                section = Report.Sections.Add(HeadingText & "Cloud Roster for Week beginning Sunday, " & Format(TheDate.AddDays(theDay), "dd/MMM/yyyy") & RotatingRosterText & If(AdditionalHeaderText = "", "", vbCrLf & AdditionalHeaderText), 10, 30)
                            Else
                                section = Report.Sections.Add(HeadingText & "Cloud Roster for Week beginning Sunday, " & Format(TheDate.AddDays(theDay), "dd/MMM/yyyy") & RotatingRosterText & If(AdditionalHeaderText = "", "", vbCrLf & AdditionalHeaderText), 10, 30)
                            End If
                        End If

                        section.AutoResize = True
                        ' The notes row is created before the hours heading so that its padding
                        ' cells can be added in the same hour loop that builds the heading cells.
                        Dim RosterNotesRow As New clPrintData.HeadingRowDetail(60, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

                        ' Daily notes
                        If GlobalSettings.Roster.AllowDailyNote Then
                            ' Department notes are looked up by indexing the day with the
                            ' department list. General notes use the "" key and are checked for
                            ' Nothing before trimming.
                            If PrintDailyNotes Then
                                If DepartmentNotes Then
                                    If IncludeDepartments.Count > 0 AndAlso Roster.Days(theDay)(IncludeDepartments).Trim <> "" Then
                                        ' A blank cell sits under the Staff column. The note cell
                                        ' goes into the first hour column, and
                                        ' StretchBodyToPreviousColumn lets its text run back over
                                        ' the blank cell.
                                        RosterNotesRow.Cells.AddText("", -1, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE, False, Nothing)

                                        Dim cell As New clPrintData.CellDetail
                                        cell.Body.Text = Roster.Days(theDay)(IncludeDepartments)
                                        cell.StretchBodyToPreviousColumn = True
                                        RosterNotesRow.Cells.Add(cell)
                                    End If
                                Else
                                    If Roster.Days(theDay)("") IsNot Nothing AndAlso Roster.Days(theDay)("").Trim <> "" Then
                                        RosterNotesRow.Cells.AddText("", -1, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE, False, Nothing)

                                        Dim cell As New clPrintData.CellDetail
                                        cell.Body.Text = Roster.Days(theDay)("")
                                        cell.StretchBodyToPreviousColumn = True
                                        RosterNotesRow.Cells.Add(cell)
                                    End If
                                End If
                            End If
                        End If

                        Dim HoursHeading As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
                        HoursHeading.Cells.AddText("Staff", -1, -1, -1, False, Nothing)

                        ' Each label spans one hour from the rounded start. E.g. with a 7:00
                        ' start, i = 2 labels the range from start + 120 to start + 180 minutes.
                        For i As Integer = 0 To HourCount - 1
                            HoursHeading.Cells.AddText((DayStartTime + i * 60).ToString(True, True) & "-" & (DayStartTime + i * 60 + 60).ToString(True, True), enumTextAlignment.MiddleCentre, -1, -1, False, Nothing)

                            ' The notes row gets HourCount - 1 padding cells. Together with its
                            ' blank cell and note cell it has HourCount + 1 cells, matching Staff
                            ' plus the hour columns. E.g. HourCount 10 gives 11 cells in each row.
                            If i > 0 Then
                                RosterNotesRow.Cells.AddText("", -1, -1, -1, False, Nothing)
                            End If
                        Next

                        ' The Tot Hrs heading and the per-row totals further down test the same
                        ' LocOpts setting, so the heading cell and the row cells appear together.
                        If LocOpts.Roster.PrintTotalHours Then
                            HoursHeading.Cells.AddText("Tot Hrs", -1, -1, -1, False, Nothing)
                        End If

                        ' This repeats the condition used when building the note cell, so the
                        ' notes row is attached only when it holds a note. Otherwise its padding
                        ' cells are simply discarded.
                        If GlobalSettings.Roster.AllowDailyNote AndAlso PrintDailyNotes Then
                            If DepartmentNotes Then
                                If IncludeDepartments.Count > 0 AndAlso Roster.Days(theDay)(IncludeDepartments).Trim <> "" Then
                                    section.HeadingRows.Add(RosterNotesRow)
                                End If
                            Else
                                If Roster.Days(theDay)("") IsNot Nothing AndAlso Roster.Days(theDay)("").Trim <> "" Then
                                    section.HeadingRows.Add(RosterNotesRow)
                                End If
                            End If
                        End If

                        ' The hours heading is added after the notes row, so notes print above the
                        ' hour labels.
                        section.HeadingRows.Add(HoursHeading)

                        For i As Integer = 0 To theHoursRoster.Rows.Count - 1
                            ' The flag starts True and, with break columns and a department list,
                            ' ends True only if some split of the day is in the list. E.g. splits
                            ' in X then A with list [A] give False then True. A day with no splits
                            ' leaves it True.
                            Dim DatesToPrint_This_Day_For_Loop_For_i As Boolean = True

                            If DepartmentBreakColumns AndAlso IncludeDepartments IsNot Nothing AndAlso IncludeDepartments.Count > 0 Then
                                For Each split As clHoursRoster.clSplit In theHoursRoster.Rows(i).Days(theDay).RosterSplits
                                    If IncludeDepartments.Contains(split.Department) Then
                                        DatesToPrint_This_Day_For_Loop_For_i = True
                                        Exit For
                                    End If

                                    DatesToPrint_This_Day_For_Loop_For_i = False
                                Next
                            End If
                            If DatesToPrint_This_Day_For_Loop_For_i Then
                                With theHoursRoster.Rows.Item(i).Days(theDay)
                                    ' A row is printed only when it has splits that day or when
                                    ' ShowBlankRows asks for empty rows.
                                    If (.RosterSplits IsNot Nothing AndAlso .RosterSplits.Count > 0) OrElse ShowBlankRows Then
                                        Dim StaffCode As String = theHoursRoster.Rows(i).StaffCode
                                        ' StaffIndex -1 means the code was not found in Staff.
                                        ' Such rows are kept only when OnlyScheduledStaff is off,
                                        ' and they print an empty name cell.
                                        Dim StaffIndex As Integer = Staff.IndexOf(StaffCode, True)

                                        If InDepartment(StaffCode, IncludeDepartments) OrElse (StaffIndex = -1 AndAlso Not OnlyScheduledStaff) Then

                                            Dim StaffAddedRow As Boolean = False

                                            If StaffIndex <> -1 Then
                                                ' A True result from this check causes the row to be
                                                ' left out. The check uses the current session
                                                ' username and runs only for staff found in Staff.
                                                StaffAddedRow = RosterRules2.StaffRosterHelpers.IsHiddenOnPrintedRoster(Cloud.Session.modSession.Username, theHoursRoster.Rows.Item(i).StaffCode)
                                            End If

                                            If Not StaffAddedRow Then
                                                ' Compact mode uses 30-high rows instead of 40 so
                                                ' that more staff fit on a page.
                                                Dim theRow As New clPrintData.RowDetail(CInt(IIf(SquashToOnePagePerRosterDayMode, 30, 40)), enumTextAlignment.MiddleCentre, 12, FontStyle.Regular) ' theRowHeight
                                                ' The name cell is left empty for unknown staff or
                                                ' in ListOnly mode. Otherwise StaffName builds it,
                                                ' honouring SwapStaffCodeForName.
                                                theRow.Cells.AddText(IIf(StaffIndex = -1, "", If(ListOnly, "", StaffName(Staff, True, SwapStaffCodeForName, StaffCode, False, False, "", False))), -1, -1, -1, False, Nothing)

                                                For j As Integer = 0 To HourCount - 1
                                                    ' Each hour column carries four colours, one per
                                                    ' quarter hour, in order from the top of the hour.
                                                    Dim ColoursThisHour(3) As Color
                                                    For k As Integer = 0 To 3
                                                        Dim theRoleType As String = ""
                                                        Dim theDepartment As String = ""
                                                        ' Quarter k of hour j covers start + j*60 + k*15 for
                                                        ' 15 minutes, e.g. with a 7:00 start, j = 1 and k =
                                                        ' 2 give 8:30 to 8:45. theRoleType and theDepartment
                                                        ' are reset every quarter and read only after the
                                                        ' call.
                                                        If .IsRosteredBetween(DayStartTime + j * 60 + k * 15, DayStartTime + j * 60 + k * 15 + 15, theRoleType, theDepartment) Then
                                                            ' Only compact mode colours a rostered quarter by
                                                            ' role, department or qualification. Otherwise a
                                                            ' rostered quarter is gray and an unrostered one is
                                                            ' white.
                                                            If SquashToOnePagePerRosterDayMode Then
                                                                Dim ShiftForeColour As Color = Color.FromArgb(Colours.Standard.StandardShiftTextColour)
                                                                Dim ShiftBackColour As Color = Color.FromArgb(Colours.Standard.StandardShiftFillColour)

                                                                ' Enum value of 0 is Colour coding
                                                                If CInt(LocOpts.Roster.CompactPrintingColour) = 0 Then

                                                                    ' It's the staff coding, so if it has a pay group (for on call), use that, otherwise it's via department
                                                                    If theRoleType <> "" Then
                                                                        If SiteSettings.Allowances.IndexOf(theRoleType) = -1 Then
                                                                            Colours.GetPayGroupColColours(theRoleType, ShiftForeColour, ShiftBackColour)
                                                                        Else
                                                                            Colours.GetRoleColours(theRoleType, ShiftForeColour, ShiftBackColour)
                                                                        End If
                                                                    ElseIf theDepartment <> "" Then
                                                                        Colours.GetDeptColours(theDepartment, ShiftForeColour, ShiftBackColour)
                                                                    End If
                                                                ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.ROLE_COLOUR Then
                                                                    ' Only use the role
                                                                    If theRoleType <> "" Then
                                                                        If SiteSettings.Allowances.IndexOf(theRoleType) = -1 Then
                                                                            Colours.GetPayGroupColColours(theRoleType, ShiftForeColour, ShiftBackColour)
                                                                        Else
                                                                            Colours.GetRoleColours(theRoleType, ShiftForeColour, ShiftBackColour)
                                                                        End If
                                                                    End If
                                                                ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.DEPT_COLOUR Then
                                                                    ' Only use the department
                                                                    If theDepartment <> "" Then
                                                                        Colours.GetDeptColours(theDepartment, ShiftForeColour, ShiftBackColour)
                                                                    End If
                                                                ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.QUALIFICATION_COLOUR Then
                                                                    ' The qualification colour uses the first of the
                                                                    ' day's ShiftQualifications, so every rostered
                                                                    ' quarter of the day gets the same colour.
                                                                    If .ShiftQualifications.Count > 0 Then
                                                                        Colours.GetQualificationColours(.ShiftQualifications(0), ShiftForeColour, ShiftBackColour)
                                                                    End If
                                                                End If
                                                                ' Cell background colour
                                                                ColoursThisHour(k) = ShiftBackColour
                                                            Else
                                                                ColoursThisHour(k) = Color.Gray
                                                            End If
                                                        Else
                                                            ColoursThisHour(k) = Color.White
                                                        End If
                                                    Next

                                                    ' One empty-text cell is added per hour, carrying
                                                    ' its four quarter colours. These cells line up one
                                                    ' to one with the hour heading cells.
                                                    theRow.Cells.AddText("", -1, -1, -1, False, ColoursThisHour)
                                                Next

                                                If SquashToOnePagePerRosterDayMode Then
                                                    ' Add text
                                                    For n As Integer = 0 To .RosterSplits.Count - 1

                                                        ' Get the column usage for this split
                                                        Dim StartColumn As Integer = (.RosterSplits(n).Span.StartTime - DayStartTime) / 15
                                                        Dim EndColumn As Integer = (.RosterSplits(n).Span.EndTime - DayStartTime) / 15

                                                        ' The printed times are shifted back by
                                                        ' SubtractMinutesFromPrintedRoster, while the column
                                                        ' positions above use the unshifted times.
                                                        Dim StartTime As String = (.RosterSplits.Item(n).Span.StartTime - GarviDex.SubtractMinutesFromPrintedRoster).ToString(True, False)
                                                        Dim EndTime As String = (.RosterSplits.Item(n).Span.EndTime - GarviDex.SubtractMinutesFromPrintedRoster).ToString(True, False)

                                                        ' The day-level end type applies only to the last
                                                        ' split, and the split's own EndShiftType below can
                                                        ' still overwrite it.
                                                        If .RosterSplits.Item(n).IsLastSplitForDay Then
                                                            Select Case .EndTimeType
                                                                Case enmSplitEnds.UNTIL_CLOSE
                                                                    EndTime = "Close"
                                                                Case enmSplitEnds.UNTIL_REQUIRED
                                                                    EndTime = "Required"
                                                            End Select
                                                        End If

                                                        ' The "open" and "first patient" forms change the
                                                        ' start text only on the first split. The combined
                                                        ' "until close" forms change the end text only on
                                                        ' the last split, so the middle splits keep clock
                                                        ' times.
                                                        Select Case .RosterSplits.Item(n).EndShiftType
                                                            Case enmSplitEnds.UNTIL_CLOSE
                                                                EndTime = "Close"
                                                            Case enmSplitEnds.UNTIL_REQUIRED
                                                                EndTime = "Required"
                                                            Case enmSplitEnds.FROM_OPEN
                                                                If n = 0 Then
                                                                    StartTime = "Open"
                                                                End If
                                                            Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                                                If n = 0 Then
                                                                    StartTime = "Open"
                                                                End If
                                                                If n = .RosterSplits.Count - 1 Then
                                                                    EndTime = "Close"
                                                                End If
                                                            Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                                                If n = 0 Then
                                                                    StartTime = "Open"
                                                                End If
                                                                ' "Required" is used for the only split, the last
                                                                ' split, or a split followed by a gap longer than
                                                                ' SplitBreakDifferential. E.g. an end at 12:00 and a
                                                                ' next start at 13:00 give a 60 gap, which exceeds a
                                                                ' differential of 30. OrElse stops before reading
                                                                ' split n + 1 past the end.
                                                                If .RosterSplits.Count = 1 OrElse n = .RosterSplits.Count - 1 OrElse .RosterSplits.Item(n + 1).Span.StartTime - .RosterSplits.Item(n).Span.EndTime > _comodFiles.GarviDex.SplitBreakDifferential Then
                                                                    EndTime = "Required"
                                                                End If
                                                            Case enmSplitEnds.FIRST_PATIENT
                                                                If n = 0 Then
                                                                    StartTime = "First Patient"
                                                                End If
                                                            Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                                                If n = 0 Then
                                                                    StartTime = "First Patient"
                                                                End If
                                                                If n = .RosterSplits.Count - 1 Then
                                                                    EndTime = "Close"
                                                                End If
                                                            Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                                                If n = 0 Then
                                                                    StartTime = "First Patient"
                                                                End If
                                                                If .RosterSplits.Count = 1 OrElse n = .RosterSplits.Count - 1 OrElse .RosterSplits.Item(n + 1).Span.StartTime - .RosterSplits.Item(n).Span.EndTime > _comodFiles.GarviDex.SplitBreakDifferential Then
                                                                    EndTime = "Required"
                                                                End If

                                                        End Select

                                                        ' E.g. "Open-Close", with a second line naming the
                                                        ' role or department added below.
                                                        Dim ShiftText As String = StartTime & "-" & EndTime
                                                        Dim ShiftRoleType As String = .RosterSplits.Item(n).RoleType
                                                        Dim ShiftDepartment As String = .RosterSplits.Item(n).Department

                                                        Dim ShiftForeColour As Color = Color.FromArgb(Colours.Standard.StandardShiftTextColour)
                                                        Dim ShiftBackColour As Color = Color.FromArgb(Colours.Standard.StandardShiftFillColour)

                                                        ' If so required, then add the role and/or department
                                                        If ShiftRoleType <> "" Then
                                                            ShiftText &= vbLf & "(" & ShiftRoleType & ")"
                                                        ElseIf ShiftDepartment <> "" Then
                                                            ShiftText &= vbLf & "(" & ShiftDepartment & ")"
                                                        End If

                                                        ' Enum value of 0 is Colour coding
                                                        If CInt(LocOpts.Roster.CompactPrintingColour) = 0 Then

                                                            ' It's the staff coding, so if it has a pay group (for on call), use that, otherwise it's via department
                                                            If ShiftRoleType <> "" Then
                                                                If (SiteSettings.Allowances.IndexOf(ShiftRoleType) = -1) Then
                                                                    Colours.GetPayGroupColColours(ShiftRoleType, ShiftForeColour, ShiftBackColour)
                                                                Else
                                                                    Colours.GetRoleColours(ShiftRoleType, ShiftForeColour, ShiftBackColour)
                                                                End If
                                                            ElseIf ShiftDepartment <> "" Then
                                                                Colours.GetDeptColours(ShiftDepartment, ShiftForeColour, ShiftBackColour)
                                                            End If
                                                        ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.ROLE_COLOUR Then
                                                            ' Only use the role
                                                            If ShiftRoleType <> "" Then
                                                                If (SiteSettings.Allowances.IndexOf(ShiftRoleType) = -1) Then
                                                                    Colours.GetPayGroupColColours(ShiftRoleType, ShiftForeColour, ShiftBackColour)
                                                                Else
                                                                    Colours.GetRoleColours(ShiftRoleType, ShiftForeColour, ShiftBackColour)
                                                                End If
                                                            End If
                                                        ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.DEPT_COLOUR Then
                                                            ' Only use the department
                                                            If ShiftDepartment <> "" Then
                                                                Colours.GetDeptColours(ShiftDepartment, ShiftForeColour, ShiftBackColour)
                                                            End If
                                                        ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.QUALIFICATION_COLOUR Then
                                                            If .ShiftQualifications.Count > 0 Then
                                                                Colours.GetQualificationColours(.ShiftQualifications(0), ShiftForeColour, ShiftBackColour)
                                                            End If
                                                        End If

                                                        ' Whole hour columns come from integer division by 4
                                                        ' and the quarter within the hour from Mod 4, for
                                                        ' both the start and the end of the split.
                                                        theRow.AddCentredText(StartColumn \ 4, StartColumn Mod 4, EndColumn \ 4, EndColumn Mod 4, ShiftText, ShiftForeColour, ShiftBackColour)

                                                    Next
                                                End If

                                                ' If we want hours totals in this h roster then do it here 

                                                If LocOpts.Roster.PrintTotalHours Then
                                                    ' Minutes are shown as hours, e.g. 450 rostered
                                                    ' minutes print as 7.5.
                                                    theRow.Cells.AddText(.TotalRosteredMinutes / 60, -1, -1, -1, False, Nothing)
                                                End If

                                                section.Rows.Add(theRow)
                                            End If
                                        End If
                                    End If
                                End With
                            End If
                        Next

                        ' The staff column is left aligned. Every other column is centred with
                        ' left and right borders, which separates the hour blocks.
                        section.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 10, FontStyle.Regular, -1)

                        ' The column count is taken with the PrintTotalHours argument, while the
                        ' Tot Hrs cells themselves depend on LocOpts.Roster.PrintTotalHours.
                        For i As Integer = 1 To section.ColumnCount(PrintTotalHours) - 1
                            section.ApplyColumnStyle(i, enumTextAlignment.MiddleCentre, 10, FontStyle.Regular, clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.RIGHT)
                        Next
                        Dim PrintAtBottomOfPage As String = ""

                        If GlobalSettings.Roster.PrintDailyCount Then
                            ' The count covers the filtered departments and only the roles that
                            ' GetRolesCountedInWorkedHours returns for the pay group. The trailing
                            ' line feed puts any custom bottom text on the next line.
                            PrintAtBottomOfPage &= "Number of staff on " & GetWeekdayNameFromIndex(theDay, GarviDex.StartingWeekDayIndex, False) & ": " & Roster.StaffCountOnDay(IncludeDepartments, theDay, GetRolesCountedInWorkedHours(thePayGroup, False, True), IncludeDepartments) & vbLf
                        End If

                        If GlobalSettings.Roster.PrintTextAtBottom Then
                            ' DoPrintAtBottomOfEachSection is set only in this branch, while the
                            ' footer string is assigned in every case, possibly as empty or
                            ' holding only the daily count.
                            section.DoPrintAtBottomOfEachSection = True
                            PrintAtBottomOfPage &= GlobalSettings.Roster.TextToPrintAtBottom
                        End If

                        section.PrintAtBottomOfEachSection = PrintAtBottomOfPage
                    End If
                End If

            Next
        End Sub

    End Module

End Namespace
