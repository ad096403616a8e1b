' Turns one week of a roster into printable data: a clPrintData object that gets sections with
' heading rows and staff rows. Both public functions look up the pay group for the start date once
' and pass it down. ConvertShortRosterData hands the layout to AddDayByDayRosterData or
' WriteRosterSection, either once or once per department. ConvertRosterDataWithBreaksRosterData
' always builds a single section through AddShortRosterWithBreaks. Both then set a page footer for
' internet roster access. Inside AddShortRosterWithBreaks, the same day-visibility test
' (OnlyDaysWithShifts or AnyRowHasSplitsOnDay) is used in every day loop, so heading, staff and
' total rows get the same set of day columns.
Namespace WelroDex
Partial Public Module modConvertToPrintableData

    ''' <summary>
    ''' Chooses the layout from two flags: SendByDay picks the day-by-day writer and
    ''' SendByDepartment picks separate sections per department. The result is an object that holds
    ''' all sections plus the footer.
    ''' </summary>
    Public Function ConvertShortRosterData(ByVal SiteCode As String, ByVal StartDate As Date, _
                                           ByVal useRoster As clRoster, _
                                           ByVal Departments As List(Of String), _
                                           ByVal SendByDepartment As Boolean, _
                                           ByVal InternetRosterEnabled As Boolean, _
                                           ByVal SiteName As String, _
                                           ByVal RosterUserName As String, _
                                           ByVal RosterPassword As String, _
                                           ByVal UseDailyNotes As Boolean, _
                                           ByVal BreakPrinting As modEnums.enmBreakPrinting, _
                                           ByVal ShowSurnameLast As Boolean, _
                                           ByVal IsRotating As Boolean, _
                                           ByVal RotationWeek As Integer, _
                                           ByVal IsTemplate As Boolean, _
                                           ByVal TemplateName As String, _
                                           ByVal DoNotPrintUnassignedShiftsOnRoster As Boolean, _
                                           ByVal SortOption As modEnums.enmRosterSortOptions, _
                                           ByVal SendByDay As Boolean, _
                                           ByVal DayByDayDetailed As Boolean, _
                                           ByVal AlwaysPrintAllStaff As Boolean, _
                                           ByVal TwoPagesWide As Boolean, _
                                           ByVal IsSecondWeek As Boolean, _
                                           ByVal PrintCountAtBottom As Boolean, _
                                           ByVal SepNotesByDept As Boolean, _
                                           ByVal stfUse As clStaff, _
                                           ByVal deptList As List(Of String), _
                                           ByVal DoNotPrintRosterNames As Boolean) As clPrintData
        ' The pay group is fixed by StartDate and shared by every section built below, so all
        ' departments in one call use the same pay rules.
        Dim payUse As clGroups.clPayGroup
        payUse = Groups.GetPayGroupAt(StartDate)
        Dim outPrintData As New clPrintData
        If SendByDepartment = True Then
            Dim DeptsToAdd As List(Of String)

            ' Loops over the global GarviDex.Departments, not the Departments argument, so every
            ' configured department gets its own section whatever the caller selected.
            For I = 0 To GarviDex.Departments.Count - 1
                ' A new one-item list is built on each pass, so no department name from an earlier
                ' pass is carried into the next section.
                DeptsToAdd = New List(Of String)
                DeptsToAdd.Add(GarviDex.Departments(I).Name)
                If SendByDay Then
                    ' The False here and the True passed to WriteRosterSection below sit in the
                    ' same positions as PrintingAllDepartmentsAtOnce and ByDepartment in
                    ' AddShortRosterWithBreaks, marking a single-department pass.
                    AddDayByDayRosterData(payUse, StartDate, useRoster, outPrintData, DeptsToAdd, UseDailyNotes, ShowSurnameLast, IsRotating, RotationWeek, IsTemplate, TemplateName, DoNotPrintUnassignedShiftsOnRoster, False, SortOption, AlwaysPrintAllStaff, TwoPagesWide, SepNotesByDept, DayByDayDetailed, stfUse, deptList, DoNotPrintRosterNames)
                Else
                    WriteRosterSection(SiteCode, payUse, StartDate, useRoster, outPrintData, DeptsToAdd, UseDailyNotes, BreakPrinting, ShowSurnameLast, IsRotating, RotationWeek, IsTemplate, TemplateName, DoNotPrintUnassignedShiftsOnRoster, False, SortOption, AlwaysPrintAllStaff, True, IsSecondWeek, PrintCountAtBottom, SepNotesByDept, stfUse, deptList, DoNotPrintRosterNames)
                End If
            Next
        Else
            If SendByDay Then
                ' Without SendByDepartment, the caller's Departments list goes through in one call
                ' with True in the all-departments position, producing one combined section.
                AddDayByDayRosterData(payUse, StartDate, useRoster, outPrintData, Departments, UseDailyNotes, ShowSurnameLast, IsRotating, RotationWeek, IsTemplate, TemplateName, DoNotPrintUnassignedShiftsOnRoster, True, SortOption, AlwaysPrintAllStaff, TwoPagesWide, SepNotesByDept, DayByDayDetailed, stfUse, deptList, DoNotPrintRosterNames)
            Else
                WriteRosterSection(SiteCode, payUse, StartDate, useRoster, outPrintData, Departments, UseDailyNotes, BreakPrinting, ShowSurnameLast, IsRotating, RotationWeek, IsTemplate, TemplateName, DoNotPrintUnassignedShiftsOnRoster, True, SortOption, AlwaysPrintAllStaff, False, IsSecondWeek, PrintCountAtBottom, SepNotesByDept, stfUse, deptList, DoNotPrintRosterNames)
            End If
        End If
        ' The footer is set only when internet rostering is on. If the portal is not live and the
        ' old internet roster is off, PageFooter keeps whatever value clPrintData started with.
        If InternetRosterEnabled = True Then

            ' The portal check uses SiteCodeForSportal() rather than the SiteCode argument.
            If Not SitePortalIsLive(SiteCodeForSportal()) Then
                If GarviDex.UseOldInternetRoster Then
                    ' For the old internet roster, the footer prints the address, user name and
                    ' password from the arguments.
                    outPrintData.PageFooter = "Internet Roster Access :" & GarviDex.InternetRosterURL & _
                                              "     Username: " & RosterUserName & "   Password: " & RosterPassword & " (* case sensitive)"
                End If
            Else
                ' For a live portal, the footer shows only the portal URL, with no credentials.
                outPrintData.PageFooter = "Internet roster access and rostered shift changes: " & GarviDex.PortalURL.ToString
            End If
        End If
        Return outPrintData
    End Function

    ''' <summary>
    ''' Takes the same arguments as ConvertShortRosterData but does not branch on SendByDepartment
    ''' or SendByDay. It always writes one section with on-duty, break and off-duty columns, then
    ''' applies the same footer rules.
    ''' </summary>
    Public Function ConvertRosterDataWithBreaksRosterData(ByVal SiteCode As String, ByVal StartDate As Date, _
                                                          ByVal useRoster As clRoster, _
                                                          ByVal Departments As List(Of String), ByVal SendByDepartment As Boolean, _
                                                          ByVal InternetRosterEnabled As Boolean, _
                                                          ByVal SiteName As String, _
                                                          ByVal RosterUserName As String, _
                                                          ByVal RosterPassword As String, _
                                                          ByVal UseDailyNotes As Boolean, _
                                                          ByVal BreakPrinting As modEnums.enmBreakPrinting, _
                                                          ByVal ShowSurnameLast As Boolean, _
                                                          ByVal IsRotating As Boolean, _
                                                          ByVal RotationWeek As Integer, _
                                                          ByVal IsTemplate As Boolean, _
                                                          ByVal TemplateName As String, _
                                                          ByVal DoNotPrintUnassignedShiftsOnRoster As Boolean, _
                                                          ByVal SortOption As modEnums.enmRosterSortOptions, _
                                                          ByVal SendByDay As Boolean, _
                                                          ByVal DayByDayDetailed As Boolean, _
                                                          ByVal AlwaysPrintAllStaff As Boolean, _
                                                          ByVal TwoPagesWide As Boolean, _
                                                          ByVal IsSecondWeek As Boolean, _
                                                          ByVal PrintCountAtBottom As Boolean, _
                                                          ByVal SepNotesByDept As Boolean, _
                                                          ByVal stfUse As clStaff, _
                                                          ByVal deptList As List(Of String), _
                                                          ByVal DoNotPrintRosterNames As Boolean) As clPrintData
        Dim payUse As clGroups.clPayGroup
        payUse = Groups.GetPayGroupAt(StartDate)
        Dim outPrintData As New clPrintData
        ' Passing True as PrintingAllDepartmentsAtOnce makes the staff rows and the section title
        ' come from deptList. Passing False as ByDepartment lets RequiresSplitRow run for each
        ' printed row.
        AddShortRosterWithBreaks(SiteCode, payUse, StartDate, useRoster, outPrintData, Departments, UseDailyNotes, BreakPrinting, ShowSurnameLast, IsRotating, RotationWeek, IsTemplate, TemplateName, DoNotPrintUnassignedShiftsOnRoster, True, SortOption, AlwaysPrintAllStaff, False, IsSecondWeek, PrintCountAtBottom, SepNotesByDept, stfUse, deptList, DoNotPrintRosterNames)
        If InternetRosterEnabled = True Then
            If Not SitePortalIsLive(SiteCodeForSportal()) Then
                If GarviDex.UseOldInternetRoster Then
                    outPrintData.PageFooter = "Internet Roster Access :" & GarviDex.InternetRosterURL & _
                                              "     Username: " & RosterUserName & "   Password: " & RosterPassword & " (* case sensitive)"
                End If
            Else
                outPrintData.PageFooter = "Internet roster access and rostered shift changes: " & GarviDex.PortalURL.ToString
            End If
        End If
        Return outPrintData
    End Function

    ''' <summary>
    ''' Appends one section to outPrintData with these parts: an optional daily-notes heading row, a
    ''' day-name heading row, a column heading row, one row per staff member who passes the
    ''' department filters, and an optional totals row. Each shown day takes three columns: on duty,
    ''' breaks and off duty.
    ''' </summary>
    Public Sub AddShortRosterWithBreaks(ByVal SiteCode As String, ByVal payUse As clGroups.clPayGroup, ByVal StartDate As Date, ByVal useRoster As clRoster, _
                                        ByRef outPrintData As clPrintData, ByVal Departments As List(Of String), ByVal UseDailyNotes As Boolean, _
                                        ByVal BreakPrinting As modEnums.enmBreakPrinting, ByVal ShowSurnameLast As Boolean, _
                                        ByVal IsRotating As Boolean, ByVal RotationWeek As Integer, ByVal IsTemplate As Boolean, ByVal TemplateName As String, _
                                        ByVal DoNotPrintUnassignedShiftsOnRoster As Boolean, ByVal PrintingAllDepartmentsAtOnce As Boolean, _
                                        ByVal SortOption As modEnums.enmRosterSortOptions, ByVal AlwaysPrintAllStaff As Boolean, ByVal ByDepartment As Boolean, _
                                        ByVal IsSecondWeek As Boolean, ByVal PrintCountAtBottom As Boolean, ByVal SepNotesByDept As Boolean, ByVal stfUse As clStaff, _
                                        ByVal deptList As List(Of String), ByVal DoNotPrintRosterNames As Boolean)

        Dim PrintStaffRows As New clHoursRoster
        ' When this setting is on, a day column is shown only if at least one filled staff row has
        ' splits on that day. The test is repeated in each loop over the same PrintStaffRows, so
        ' the columns stay lined up.
        Dim OnlyDaysWithShifts As Boolean = GlobalSettings.Roster.OnlyPrintDaysWithShifts
        ' We need to make sure we have filled the short staff rows from this roster
        If PrintingAllDepartmentsAtOnce = False Then
            ' Fills the rows from Departments when printing one department, or from deptList when
            ' printing all at once. Every later loop reads these rows.
            PrintStaffRows.FillFromRoster(StartDate, payUse, stfUse, useRoster, Departments, _
                                          SortOption, DoNotPrintUnassignedShiftsOnRoster, AlwaysPrintAllStaff, GarviDex.PrintOtherDepts, True)
        Else
            PrintStaffRows.FillFromRoster(StartDate, payUse, stfUse, useRoster, deptList, _
                                          SortOption, DoNotPrintUnassignedShiftsOnRoster, AlwaysPrintAllStaff, GarviDex.PrintOtherDepts, True)
        End If
        Dim head As String
        head = ""
        ' A custom header goes on its own line above every title variant below.
        If GlobalSettings.Roster.CustomHeader Then
            head = GlobalSettings.Roster.CustomHeaderText & vbNewLine
        End If
        Dim newSection As clPrintData.SectionDetail
        Dim newRow As clPrintData.RowDetail
        Dim daysHead As clPrintData.HeadingRowDetail
        Dim newCell As clPrintData.CellDetail
        Dim daysHead2 As clPrintData.HeadingRowDetail
        Dim DeptStg As String = ""
        ' In single-department mode, Departments must hold at least one name. Only the first name
        ' is shown under the title.
        If PrintingAllDepartmentsAtOnce = False Then
            DeptStg = Departments(0)
        Else
            If Not deptList Is Nothing Then
                ' The selected departments are listed only when fewer or more than all are chosen.
                ' For example, deptList {"Bar","Kitchen"} out of 5 departments gives "Bar ,
                ' Kitchen". If all are selected, or deptList is Nothing, DeptStg stays empty and
                ' no department line is added.
                If deptList.Count <> Depts.Items.Count Then
                    For I = 0 To deptList.Count - 1
                        If DeptStg <> "" Then
                            DeptStg = DeptStg & " , "
                        End If
                        DeptStg = DeptStg & deptList(I)
                    Next
                End If
            End If
        End If

        ' Rotating and template rosters are not tied to calendar dates, so their titles carry a
        ' week label or template name instead of a date range. The deptList branches below build
        ' identical text.
        If IsRotating OrElse IsTemplate Then
            If deptList Is Nothing OrElse deptList.Count = 0 Then
                If IsRotating = True Then
                    ' With a fortnightly roster and RotationWeek 2, the title reads "Week Shift
                    ' Roster Fortnight A2". On a weekly roster it reads "B2".
                    newSection = outPrintData.Sections.Add(head & "Week Shift Roster Fortnight " & IIf(GarviDex.FortnightlyRoster, "A", "B") & RotationWeek.ToString & If(DeptStg = "", "", vbNewLine & DeptStg) _
                                        , 15, 15)
                Else
                    newSection = outPrintData.Sections.Add(head & "Template Name - " & TemplateName & "" & If(DeptStg = "", "", vbNewLine & DeptStg) _
                                                           , 15, 15)
                End If
            Else
                ' user specified department(s)
                If IsRotating = True Then
                    newSection = outPrintData.Sections.Add(head & "Week Shift Roster Fortnight " & IIf(GarviDex.FortnightlyRoster, "A", "B") & RotationWeek.ToString & If(DeptStg = "", "", vbNewLine & DeptStg) _
                                        , 15, 15)
                Else
                    newSection = outPrintData.Sections.Add(head & "Template Name - " & TemplateName & "" & If(DeptStg = "", "", vbNewLine & DeptStg) _
                                                           , 15, 15)
                End If
            End If
        Else
            Dim extensionStg As String
            extensionStg = ""
            ' For a dated roster, when rotating rosters are in use, a note is added saying which
            ' rotation week this start date falls in.
            With SiteSettings.RotatingRosters
                If .Use Then
                    Dim newSpan As TimeSpan
                    newSpan = StartDate - .StartDate
                    ' Whole rotation periods since the rotation start, wrapped by WeekCount, then
                    ' made 1-based. Weekly example: 20 days after the start with WeekCount 3 gives
                    ' 20\7=2, 2 Mod 3=2, +1 = week 3. Fortnightly: 20\14=1, so week 2. Because \
                    ' truncates toward zero and Mod keeps the sign, a start 10 days before the
                    ' rotation start gives -1 Mod 3 + 1 = 0.
                    Dim WeekNum As Integer = ((CInt(newSpan.Days) \ IIf(GarviDex.FortnightlyRoster, 14, 7)) Mod .WeekCount) + 1
                    extensionStg = "Template Used on this day was Fortnight " & IIf(GarviDex.FortnightlyRoster, "A", "B") & ", Week -" & WeekNum.ToString & vbCrLf
                End If
            End With
            If deptList Is Nothing OrElse deptList.Count = 0 Then
                ' The title range always spans seven days, from StartDate to StartDate plus 6.
                newSection = outPrintData.Sections.Add(head & "Shift Roster: " _
                                                       & Format(StartDate, "Long Date") & " - " _
                                                       & Format(StartDate.AddDays(6), "Long Date") _
                                                       & extensionStg _
                                                       & If(DeptStg = "", "", vbNewLine & DeptStg), _
                                                       15, 15)
            Else
                ' user specified department(s)
                newSection = outPrintData.Sections.Add(head & "Shift Roster: " _
                                                       & Format(StartDate, "Long Date") & " - " _
                                                       & Format(StartDate.AddDays(6), "Long Date") _
                                                       & extensionStg _
                                                       & If(DeptStg = "", "", vbNewLine & DeptStg), _
                                                       15, 15)
            End If
        End If
        newSection.AutoResize = True
        ' Optional fixed text from the global settings is printed at the bottom of each section.
        If GlobalSettings.Roster.PrintTextAtBottom Then
            newSection.DoPrintAtBottomOfEachSection = True
            newSection.PrintAtBottomOfEachSection = GlobalSettings.Roster.TextToPrintAtBottom
        End If

        ' The notes row is added only when the roster holds notes for these departments. Otherwise
        ' the section starts directly with the day headings.
        If UseDailyNotes Then
            ' check if we have any notes for the days ahead, and if yes, add them to the document
            If useRoster.ContainsDailyNotes(Departments, GlobalSettings.Roster.SepNotesByDept AndAlso GarviDex.Departments.Count > 0) Then
                ' Notes rows are 140 high when ExtendNotes is set and 60 otherwise. They use
                ' 8-point bold text.
                daysHead = New clPrintData.HeadingRowDetail(If(GlobalSettings.Roster.ExtendNotes, 140, 60), modPrint.enumTextAlignment.MiddleCentre, 8, Drawing.FontStyle.Bold, True)
                ' The first, empty cell sits under the staff-name column, so each note lines up
                ' with its day.
                daysHead.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE, False, Nothing)    ' Notes column skipped
                For iDay = 0 To 6
                    ' The same day-visibility test as the headings, so no note is added for a day
                    ' whose column is hidden.
                    If Not OnlyDaysWithShifts OrElse AnyRowHasSplitsOnDay(PrintStaffRows.Rows, iDay) Then
                        ' notes for this day
                        newCell = New clPrintData.CellDetail
                        ' The SepNotesByDept argument decides the note lookup: per department it
                        ' indexes the day by the Departments list, otherwise by an empty key.
                        If SepNotesByDept Then
                            newCell.Body.Text = useRoster.Days(iDay)(Departments)
                        Else
                            newCell.Body.Text = useRoster.Days(iDay)("")
                        End If
                        daysHead.Cells.Add(newCell)
                    End If
                Next
                newSection.HeadingRows.Add(daysHead)
            End If
        End If

        ' daysHead carries the day names. daysHead2 carries the column captions under them. Both
        ' start with one cell for the staff-name column.
        daysHead = New clPrintData.HeadingRowDetail(15, modPrint.enumTextAlignment.MiddleCentre, 12, Drawing.FontStyle.Bold, False)
        daysHead.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NONE, clPrintData.enumBorders.RIGHT Or clPrintData.enumBorders.BOTTOM, False, Nothing)    ' name column
        daysHead2 = New clPrintData.HeadingRowDetail(15, modPrint.enumTextAlignment.MiddleCentre, 12, Drawing.FontStyle.Bold, False)
        daysHead2.Cells.AddText("Staff Name", modPrint.enumTextAlignment.MiddleLeft, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.BOTTOM, False, Nothing)    ' name column

        For iDay As Integer = 0 To 6
            If Not OnlyDaysWithShifts OrElse AnyRowHasSplitsOnDay(PrintStaffRows.Rows, iDay) Then

                ' Each day gets three cells in daysHead: a blank cell with a left border, the day
                ' name, and a blank cell with a right border. Their borders frame the day's three
                ' sub-columns.
                daysHead.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NONE, clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.TOP Or clPrintData.enumBorders.BOTTOM, False, Nothing)

                ' The day name is found relative to the site's starting weekday. A date is added
                ' only for dated rosters. The escaped slashes in "dd \/ MM \/ yy" print a literal
                ' slash instead of the culture's date separator.
                daysHead.Cells.AddText(GetWeekdayNameFromIndex(iDay, GarviDex.StartingWeekDayIndex, True) _
                                      & If(IsRotating OrElse IsTemplate, "", "- " & StartDate.AddDays(iDay).ToString("dd \/ MM \/ yy")) _
                                      , modPrint.enumTextAlignment.MiddleRight, clPrintData.enumBorders.NONE, clPrintData.enumBorders.TOP Or clPrintData.enumBorders.BOTTOM, True, Nothing)   ' day name

                daysHead.Cells.AddText("", modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.NONE, clPrintData.enumBorders.RIGHT Or clPrintData.enumBorders.TOP Or clPrintData.enumBorders.BOTTOM, False, Nothing)    ' Separator column

                ' These three captions must stay in the same order as the Start, Break and Finish
                ' cells added for each staff row.
                daysHead2.Cells.AddText("On Duty", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NONE, clPrintData.enumBorders.ALL, False, Nothing)    ' Start Time column
                daysHead2.Cells.AddText("Breaks", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NONE, clPrintData.enumBorders.ALL, False, Nothing)    ' Break column
                daysHead2.Cells.AddText("Off Duty", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NONE, clPrintData.enumBorders.ALL, False, Nothing)    ' Finish Time column
            End If
        Next

        ' A Total Hours caption is added after all day columns when the location option asks for
        ' it.
        If LocOpts.Roster.PrintTotalHours Then
            daysHead2.Cells.AddText("Total\nHours", modPrint.enumTextAlignment.NotSet, modPrint.enumTextAlignment.NotSet, modPrint.enumTextAlignment.NotSet, False, Nothing)
        End If

        newSection.HeadingRows.Add(daysHead)
        newSection.HeadingRows.Add(daysHead2)

        ' after all the heading rows we want the staff rows
        For iStaffRow = 0 To PrintStaffRows.Rows.Count - 1
            ' A row prints by default. It can be filtered out only when deptList is non-empty and
            ' all departments are printed at once.
            Dim PrintRow As Boolean = True
            If deptList IsNot Nothing AndAlso deptList.Count > 0 Then
                If PrintingAllDepartmentsAtOnce Then
                    ' Checks days 0 to 6, or 0 to 13 when PrintAllDepartmentsIfShiftMatches is set
                    ' on a fortnightly roster.
                    For iDay As Integer = 0 To If(GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches AndAlso GarviDex.FortnightlyRoster, 13, 6)
                        With PrintStaffRows.Rows(iStaffRow).Days(iDay)
                            If Not OnlyDaysWithShifts OrElse AnyRowHasSplitsOnDay(PrintStaffRows.Rows, iDay) Then
                                ' A visible day with no splits counts against the row. A later day
                                ' with a matching split can still turn it back on.
                                If .RosterSplits.Count < 1 Then
                                    PrintRow = False
                                End If
                                ' The row prints as soon as any visible day has a split in a
                                ' listed department; both loops then stop. Example: deptList
                                ' {"Bar"} and a row with Kitchen on Monday and Bar on Wednesday.
                                ' Monday sets False, Wednesday sets True and exits. If no examined
                                ' day matches, the last False stands.
                                For Each rosterSplit As clHoursRoster.clSplit In .RosterSplits
                                    If deptList.Contains(rosterSplit.Department) Then
                                        If GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches Then
                                            If .RosterSplits.Count > 0 OrElse Not GarviDex.FortnightlyRoster Then
                                                PrintRow = True
                                                Exit For
                                            Else
                                                PrintRow = False
                                            End If
                                        Else
                                            PrintRow = True
                                            Exit For
                                        End If
                                    Else
                                        PrintRow = False
                                    End If
                                Next
                                If PrintRow Then Exit For
                            End If
                        End With
                    Next
                End If
            End If

            If PrintRow Then
                ' IndexOf returns -1 when the row's code is not in stfUse. Such rows print with a
                ' blank name.
                Dim StaffIndex As Integer = stfUse.IndexOf(PrintStaffRows.Rows(iStaffRow).StaffCode, True)

                ' we want to print this staff member if the roster person is in the department,
                ' and the special rows like "UNASSIGNED" and "VACANT" unless told otherwise
                If InDepartment(PrintStaffRows.Rows(iStaffRow).StaffCode, Departments) OrElse (StaffIndex = -1 AndAlso Not DoNotPrintUnassignedShiftsOnRoster) Then

                    ' Only known staff can be hidden from the printed roster. Rows not in stfUse
                    ' are never checked.
                    Dim bIsNonVisibleAgency As Boolean = False
                    If StaffIndex <> -1 Then
                        bIsNonVisibleAgency = RosterRules2.StaffRosterHelpers.IsHiddenOnPrintedRoster(SiteCode, PrintStaffRows.Rows(iStaffRow).StaffCode)
                    End If

                    ' RequiresSplitRow is called on the row only for combined prints, and only
                    ' when departments exist or other departments are printed. It runs before the
                    ' row's cells are read.
                    If ByDepartment = False Then
                        If GarviDex.Departments.Count > 0 OrElse GarviDex.PrintOtherDepts Then
                            RequiresSplitRow(PrintStaffRows.Rows(iStaffRow))
                        End If
                    End If

                    ' ONLY print if THIS is not a non-VISIBLE AGENCY
                    If bIsNonVisibleAgency = False Then

                        ' Staff rows are 30 high with 12-point regular text.
                        newRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, Drawing.FontStyle.Regular)

                        newCell = New clPrintData.CellDetail
                        Dim Name As String = ""
                        ' IIf evaluates both branches, so StaffName is called even when StaffIndex
                        ' is -1. Its result is then discarded for the blank name.
                        Name = IIf(StaffIndex = -1, "", _
                             StaffName(stfUse, True, ShowSurnameLast, _
                                       PrintStaffRows.Rows(iStaffRow).StaffCode, False, False, "", False))

                        ' Hiding names blanks the name cell but keeps the row and its times.
                        If DoNotPrintRosterNames Then Name = ""

                        newCell.Body.Text = Name
                        newRow.Cells.Add(newCell)

                        ' make sure we look at the days in the "correct" order
                        For iDaysInOrder = 0 To 6
                            ' Uses the same visibility test as the headings, so each row has
                            ' exactly three cells per shown day column.
                            If Not OnlyDaysWithShifts OrElse AnyRowHasSplitsOnDay(PrintStaffRows.Rows, iDaysInOrder) Then
                                With PrintStaffRows.Rows(iStaffRow).Days(iDaysInOrder)
                                    Dim StartCell As New clPrintData.CellDetail
                                    Dim FinishCell As New clPrintData.CellDetail
                                    Dim BreakCells As clPrintData.CellDetail = New clPrintData.CellDetail
                                    Dim StartTime As String = ""
                                    Dim FinishTime As String = ""
                                    Dim newBreakLines As String = ""

                                    ' A day with no splits leaves all three cells blank, which
                                    ' keeps the later columns aligned.
                                    If .RosterSplits.Count > 0 Then
                                        StartTime = .RosterSplits(0).Span.StartTime.ToString(True, False)
                                        ' Each break is the gap between one split's end and the
                                        ' next split's start. Splits 09:00-12:00, 12:30-15:00 and
                                        ' 15:15-17:00 give start 09:00, breaks "12:00 - 12:30" and
                                        ' "15:00 - 15:15" on separate lines, and finish 17:00. The
                                        ' result depends on the order in which FillFromRoster
                                        ' stored the splits.
                                        If .RosterSplits.Count > 1 Then
                                            For iSplit As Integer = 0 To .RosterSplits.Count - 1
                                                If iSplit + 1 <= .RosterSplits.Count - 1 Then
                                                    If newBreakLines <> "" Then newBreakLines = newBreakLines & vbNewLine
                                                    newBreakLines = newBreakLines & .RosterSplits(iSplit).Span.EndTime.ToString(True, False) & " - " & .RosterSplits(iSplit + 1).Span.StartTime.ToString(True, False)
                                                End If
                                            Next
                                        End If
                                        ' Off duty is the end of the last split. With a single
                                        ' split, there are no break lines.
                                        FinishTime = .RosterSplits(.RosterSplits.Count - 1).Span.EndTime.ToString(True, False)
                                    End If

                                    StartCell.Body.Text = StartTime
                                    BreakCells.Body.Text = newBreakLines
                                    ' Break text uses a 4-point font with the same family and
                                    ' style, much smaller than the 12-point row text, so several
                                    ' break lines fit in one cell.
                                    BreakCells.Body.Font = New Drawing.Font(BreakCells.Body.Font.Name, 4, BreakCells.Body.Font.Style)
                                    FinishCell.Body.Text = FinishTime

                                    ' The Start, Breaks, Finish order matches the On Duty, Breaks
                                    ' and Off Duty captions in daysHead2.
                                    newRow.Cells.Add(StartCell)
                                    newRow.Cells.Add(BreakCells)
                                    newRow.Cells.Add(FinishCell)
                                End With
                            End If
                        Next

                        newSection.Rows.Add(newRow)
                    End If
                End If
            End If
        Next

        ' **************************
        ' Print row of totals here *
        ' **************************

        If PrintCountAtBottom Then
            ' The totals row starts with a label in the staff-name column and is 45 high.
            Dim RowwOfTotals As clPrintData.RowDetail = New clPrintData.RowDetail(45, modPrint.enumTextAlignment.MiddleCentre, 12, Drawing.FontStyle.Regular)
            RowwOfTotals.Cells.AddText("TOTAL STAFF REQUIRED TO FILL SHIFTS", modPrint.enumTextAlignment.NotSet, modPrint.enumTextAlignment.NotSet, modPrint.enumTextAlignment.NotSet, False, Nothing)

            ' Each shown day gets three cells here too. The count sits in the middle, under
            ' Breaks, between two blanks.
            For iDay As Integer = 0 To 6
                If Not OnlyDaysWithShifts OrElse AnyRowHasSplitsOnDay(PrintStaffRows.Rows, iDay) Then
                    RowwOfTotals.Cells.AddText("", modPrint.enumTextAlignment.NotSet, modPrint.enumTextAlignment.NotSet, modPrint.enumTextAlignment.NotSet, False, Nothing)    ' start time column
                    ' The day's count comes from the roster for these departments and deptList. It
                    ' includes only the roles that the pay group counts in worked hours.
                    RowwOfTotals.Cells.AddText(useRoster.StaffCountOnDay(Departments, iDay, GetRolesCountedInWorkedHours(payUse, False, True), deptList), modPrint.enumTextAlignment.NotSet, modPrint.enumTextAlignment.NotSet, modPrint.enumTextAlignment.NotSet, False, Nothing)    ' break column
                    RowwOfTotals.Cells.AddText("", modPrint.enumTextAlignment.NotSet, modPrint.enumTextAlignment.NotSet, modPrint.enumTextAlignment.NotSet, False, Nothing)    ' Finish Time column
                End If
            Next

            newSection.Rows.Add(RowwOfTotals)
        End If

    End Sub

End Module
End Namespace
