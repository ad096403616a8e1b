' Builds a print document with one section per selected employee, laying out that employee's
' rostered splits day by day for one week, or for two weeks side by side when the fortnightly
' setting is on. The roster is expanded into an hours table, which is then cloned. The clone's
' splits are pruned and merged, while the untouched original is passed alongside it to
' GetSplitCellDetail for the role cell. Each section gets a header line, a column heading row, one
' or more rows per day with hours and an optional department, a total-hours row, and row heights
' measured with GDI+ text measurement. The setting objects under _comodFiles decide fortnight
' mode, merge tolerance, break deduction, custom header and footer text.
Namespace WelroDex
Partial Public Module modConvertToPrintableData

    Public Function RosterDataByEmployee(ByVal SiteCode As String, ByVal StartDate As Date, ByVal useRoster As clRoster, _
                                         ByVal Departments As List(Of String), ByVal SendByDepartment As Boolean, ByVal InternetRosterEnabled As Boolean, _
                                         ByVal SiteName As String, ByVal RosterUserName As String, ByVal RosterPassword As String, _
                                         ByVal UseDailyNotes As Boolean, ByVal BreakPrinting As enmBreakPrinting, ByVal ShowSurnameLast As Boolean, _
                                         ByVal IsRotating As Boolean, ByVal RotationWeek As Integer, ByVal IsTemplate As Boolean, _
                                         ByVal TemplateName As String, ByVal DoNotPrintUnassignedShiftsOnRoster As Boolean, _
                                         ByVal SortOption As enmRosterSortOptions, ByVal SendByDay As Boolean, ByVal DayByDayDetailed As Boolean, _
                                         ByVal AlwaysPrintAllStaff As Boolean, ByVal TwoPagesWide As Boolean, ByVal IsSecondWeek As Boolean, _
                                         ByVal PrintCountAtBottom As Boolean, ByVal SepNotesByDept As Boolean, ByVal stfUse As clStaff, _
                                         ByVal deptList As List(Of String), ByVal DoNotPrintRosterNames As Boolean, _
                                         ByVal SelectedEmployeeCodes As List(Of String)) As clPrintData

        ' The pay group in force on StartDate supplies the role lookups used below to drop roles
        ' marked NoRosterPrint.
        Dim PayGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(StartDate)

        Dim rptData As New clPrintData
        Dim ds As New clHoursRoster
        ' ds keeps the splits exactly as filled. ds2 is a clone that is edited in place, so both
        ' views can be handed to GetSplitCellDetail for each printed cell.
        ds.FillFromRoster(StartDate, PayGroup, stfUse, useRoster, Departments, SortOption, DoNotPrintUnassignedShiftsOnRoster, AlwaysPrintAllStaff, _comodFiles.GarviDex.PrintOtherDepts, True)
        Dim ds2 As clHoursRoster = _comodMain.Clone(ds)

        Dim ix As Integer
        Dim tmpEmpIndex As Integer

        ' Rows follow the order FillFromRoster produced, which depends on SortOption. Rows whose
        ' staff code is not in SelectedEmployeeCodes, or is not found in stfUse, add no section,
        ' so an empty selection returns an empty print document.
        For ix = 0 To ds2.Rows.Count - 1
            If SelectedEmployeeCodes.Contains(ds2.Rows(ix).StaffCode) Then
                tmpEmpIndex = stfUse.IndexOf(ds2.Rows(ix).StaffCode, True) ' Get index from UNFILTERED staff because otherwise can't cross reference splits back to shifts anymore...

                If tmpEmpIndex <> -1 Then
                    Dim tmpRoleIndex As Integer

                    ' Days and splits are walked backwards so that RemoveAt at index l never
                    ' shifts a split still to be visited. A split merged into l-1 is visited again
                    ' as l-1 and can merge once more with l-2, so a run of adjacent matching
                    ' splits collapses into one.
                    For k = ds2.Rows(ix).Days.Count - 1 To 0 Step -1
                        For l = ds2.Rows(ix).Days(k).RosterSplits.Count - 1 To 0 Step -1
                            With ds2.Rows(ix).Days(k)
                                ' An empty RoleType skips the role check entirely. A role not
                                ' found in the pay group (index -1) is kept.
                                If .RosterSplits(l).RoleType <> "" Then
                                    tmpRoleIndex = PayGroup.IndexOfRole(.RosterSplits(l).RoleType, stfUse(tmpEmpIndex).PayGroup)

                                    If tmpRoleIndex <> -1 Then
                                        If PayGroup.Roles(tmpRoleIndex).NoRosterPrint Then
                                            ds2.Rows(ix).Days(k).RosterSplits.RemoveAt(l)
                                            ' Continue For moves to the next l. A removed split is
                                            ' therefore neither merged nor checked against the
                                            ' department filter.
                                            Continue For
                                        End If
                                    End If
                                End If

                                ' tmpDidCombine stops the department filter from running after a
                                ' merge. Index l then no longer holds the split just examined, and
                                ' the surviving split l-1 shares its department and is filtered
                                ' when its own turn comes.
                                Dim tmpDidCombine As Boolean = False

                                ' Splits merge only when role and department match and the gap
                                ' between them is within SplitBreakDifferential. Math.Abs means a
                                ' small overlap also merges. Split 0 has no predecessor, so it is
                                ' never merged, only department-filtered.
                                If l > 0 AndAlso .RosterSplits(l).RoleType = .RosterSplits(l - 1).RoleType AndAlso .RosterSplits(l).Department = .RosterSplits(l - 1).Department AndAlso _
                                    Math.Abs(.RosterSplits(l).Span.StartTime - .RosterSplits(l - 1).Span.EndTime) <= _comodFiles.GarviDex.SplitBreakDifferential Then
                                    ' The earlier split takes over the later split's end time and
                                    ' end shift type, so the merged span runs from the first start
                                    ' to the last end. For example, if SplitBreakDifferential were
                                    ' 30 and the gap between the two splits came to 15, they would
                                    ' become one split.
                                    .RosterSplits(l - 1).Span.EndTime = New clTime(.RosterSplits(l).Span.EndTime)
                                    .RosterSplits(l - 1).EndShiftType = .RosterSplits(l).EndShiftType
                                    .RosterSplits.RemoveAt(l)
                                    tmpDidCombine = True
                                End If

                                ' An empty deptList turns department filtering off. Otherwise,
                                ' splits from departments not in the list are dropped after
                                ' merging.
                                If Not tmpDidCombine AndAlso deptList.Count > 0 AndAlso Not deptList.Contains(.RosterSplits(l).Department) Then
                                    .RosterSplits.RemoveAt(l)
                                End If
                            End With
                        Next
                    Next

                    Dim AdjStr As String = ""
                    If _comodFiles.GlobalSettings.Roster.CustomHeader Then AdjStr = _comodFiles.GlobalSettings.Roster.CustomHeaderText & "  "

                    ' The header joins the optional custom text, a TERMINATED prefix when the
                    ' employee left before StartDate, and the name. It ends with a date range for
                    ' normal rosters, the template name for templates, or the rotation week for
                    ' rotating rosters. The range ends StartDate plus 6 days, or plus 13 in
                    ' fortnight mode, so it covers 7 or 14 days inclusive.
                    Dim sHdr As String() = {AdjStr, If(stfUse(tmpEmpIndex).WasTerminatedBefore(StartDate), "TERMINATED: ", ""), stfUse(tmpEmpIndex).FullName(False, True, False, False), _
                                            "  ", If(Not IsRotating AndAlso Not IsTemplate, "Dates: " & StartDate.ToString("ddd dd/MM/yyyy") & " - " & StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)).ToString("ddd dd/MM/yyyy"), _
                                                            If(IsTemplate, "Template Name: " & TemplateName, "Rotation Week: " & RotationWeek))}
                    Dim sec As New clPrintData.SectionDetail(String.Concat(sHdr), 18, 28, 100, False)
                    sec.AutoResize = True

                    ' A Dept column appears for a week only if the roster's department text,
                    ' looked up with deptList, is non-empty on at least one of that week's days.
                    ' This keeps the heading and every row the same width.
                    Dim tmpHasDept As Boolean = False
                    For t = 0 To 6 'Zero if we Don't Print Dept on Un Assigned Shift
                        If useRoster.Days(t)(deptList) <> "" Then tmpHasDept = True : Exit For
                    Next

                    Dim tmpHasDept2 As Boolean = False
                    If _comodFiles.GarviDex.FortnightlyRoster Then
                        For t = 7 To 13 'Zero if we Don't Print Dept on Un Assigned Shift
                            If useRoster.Days(t)(deptList) <> "" Then tmpHasDept2 = True : Exit For
                        Next
                    End If

                    Dim tmpIndex1 As Integer
                    Dim tmpIndex2 As Integer
                    Dim tmpNumSplits As Integer
                    Dim tmpRows As List(Of clPrintData.RowDetail)

                    Dim tmpDept, tmpDept2 As String

                    ' Days tmpDayIndex + 7 are read even outside fortnight mode, so useRoster.Days
                    ' needs at least 14 entries.
                    For tmpDayIndex = 0 To 6
                        tmpDept = useRoster.Days(tmpDayIndex)(deptList)
                        tmpDept2 = useRoster.Days(tmpDayIndex + 7)(deptList)  'not always used

                        ' The heading row is added once, on the first day, and its columns match
                        ' the cell order built below: day, role, a third column that holds hours,
                        ' and an optional Dept. In fortnight mode the same set repeats for week 2
                        ' on the same row.
                        If tmpDayIndex = 0 Then
                            Dim HDR As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

                            HDR.Cells.AddText("Day", modPrint.enumTextAlignment.MiddleCentre, , clPrintData.enumBorders.Bottom, False, Nothing)
                            HDR.Cells.AddText("Role", modPrint.enumTextAlignment.MiddleCentre, , clPrintData.enumBorders.Bottom, False, Nothing)
                            HDR.Cells.AddText("Shift", modPrint.enumTextAlignment.MiddleCentre, , clPrintData.enumBorders.Bottom, False, Nothing)
                            If tmpHasDept Then HDR.Cells.AddText("Dept", modPrint.enumTextAlignment.MiddleCentre, , clPrintData.enumBorders.Bottom, False, Nothing)
                            If _comodFiles.GarviDex.FortnightlyRoster Then
                                HDR.Cells.AddText("Day", modPrint.enumTextAlignment.MiddleCentre, , clPrintData.enumBorders.Bottom, False, Nothing)
                                HDR.Cells.AddText("Role", modPrint.enumTextAlignment.MiddleCentre, , clPrintData.enumBorders.Bottom, False, Nothing)
                                HDR.Cells.AddText("Shift", modPrint.enumTextAlignment.MiddleCentre, , clPrintData.enumBorders.Bottom, False, Nothing)
                                If tmpHasDept2 Then HDR.Cells.AddText("Dept", modPrint.enumTextAlignment.MiddleCentre, , clPrintData.enumBorders.Bottom, False, Nothing)
                            End If

                            sec.HeadingRows.Add(HDR)
                        End If

                        ' tmpNumSplits is the larger of the week 1 and week 2 split counts, so
                        ' both halves of a fortnight row block pad to the same length.
                        tmpNumSplits = ds2.Rows(ix).Days(tmpDayIndex).RosterSplits.Count
                        If _comodFiles.GarviDex.FortnightlyRoster Then
                            If ds2.Rows(ix).Days(tmpDayIndex + 7).RosterSplits.Count > tmpNumSplits Then tmpNumSplits = ds2.Rows(ix).Days(tmpDayIndex + 7).RosterSplits.Count
                        End If

                        tmpRows = New List(Of clPrintData.RowDetail)
                        Dim tmpLoops As Integer
                        tmpLoops = ds2.Rows(ix).Days(tmpDayIndex).RosterSplits.Count
                        ' Each surviving week 1 split gets its own row. Only the first row of a
                        ' day shows the date, as dd/MM/yy for templates or as weekday and day
                        ' number otherwise.
                        For s = 0 To ds2.Rows(ix).Days(tmpDayIndex).RosterSplits.Count - 1
                            Dim ARow As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                            'Cells(0) = Date
                            If s = 0 Then
                                If IsTemplate Then
                                    ARow.Cells.AddText(StartDate.AddDays(tmpDayIndex).ToString("dd/MM/yy"))
                                Else
                                    ARow.Cells.AddText(StartDate.AddDays(tmpDayIndex).ToString("ddd dd"))
                                End If
                            Else
                                ARow.Cells.AddText("")
                            End If

                            'Cells(1) = Role name
                            ARow.Cells.Add(GetSplitCellDetail(ds2, ds, BreakPrinting, ix, tmpDayIndex, s))

                            ' The hours cell needs the employee's row in the original roster for
                            ' that day. When there is none, the cell is left blank.
                            tmpIndex1 = useRoster.Days(tmpDayIndex).Rows.IndexOf(ds2.Rows(ix).StaffCode)
                            If tmpIndex1 <> -1 Then
                                ' With a single printed split, the day's TotalMinutesRostered is
                                ' used as it stands. With several, only the roster splits lying
                                ' fully inside this printed (possibly merged) span are summed.
                                If tmpLoops = 1 Then
                                    ARow.Cells.AddText(useRoster.Days(tmpDayIndex).Rows(tmpIndex1).TotalMinutesRostered / 60)
                                Else
                                    Dim j As Integer = 0
                                    Dim ST As clTime = ds2.Rows(ix).Days(tmpDayIndex).RosterSplits(s).Span.StartTime
                                    Dim ET As clTime = ds2.Rows(ix).Days(tmpDayIndex).RosterSplits(s).Span.EndTime
                                    Dim CT As clRoster.clSplit
                                    For K = 0 To useRoster.Days(tmpDayIndex).Rows(tmpIndex1).Splits.Count - 1
                                        CT = useRoster.Days(tmpDayIndex).Rows(tmpIndex1).Splits(K)
                                        If CT.Span.StartTime >= ST AndAlso CT.Span.EndTime <= ET Then
                                            ' Break minutes are deducted per roster split that is
                                            ' longer than the threshold. For example, with Use on,
                                            ' a 240-minute threshold and a 30-minute deduction,
                                            ' splits of 240 and 210 minutes inside the span give j
                                            ' = 450, printed as 7.5 hours.
                                            If _comodFiles.SiteSettings.Breaks.Use AndAlso CT.Span.Minutes > _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan Then
                                                j += CT.Span.Minutes - _comodFiles.SiteSettings.Breaks.InsertMinutes
                                            Else
                                                j += CT.Span.Minutes
                                            End If
                                        End If
                                    Next

                                    ARow.Cells.AddText(j / 60)
                                End If
                            Else
                                ARow.Cells.AddText("")
                            End If

                            ' The Dept cell is written on the first row only. A blank is added
                            ' when the week has a Dept column but this day has no department.
                            ' Later rows add a blank only when the column exists, so the cell
                            ' count always matches the heading.
                            If s = 0 Then
                                If tmpHasDept AndAlso tmpDept = "" Then
                                    ARow.Cells.AddText("")
                                ElseIf tmpDept <> "" Then
                                    ARow.Cells.AddText(tmpDept)
                                End If
                            Else
                                If tmpHasDept Then ARow.Cells.AddText("")
                            End If

                            tmpRows.Add(ARow)
                        Next

                        ' The upper bound is inclusive, so at least one padding row is always
                        ' added after the splits, giving tmpNumSplits + 1 rows per day. With no
                        ' splits, row 0 shows the date and "Unassigned". With 2 week 1 splits and
                        ' 3 week 2 splits, rows 2 and 3 are padding.
                        For blank = tmpLoops To tmpNumSplits
                            Dim ARow As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

                            If blank = 0 Then
                                If IsTemplate Then
                                    ARow.Cells.AddText(StartDate.AddDays(tmpDayIndex).ToString("dd/MM/yy"))
                                Else
                                    ARow.Cells.AddText(StartDate.AddDays(tmpDayIndex).ToString("ddd dd"))
                                End If

                                ARow.Cells.AddText("Unassigned")
                                ARow.Cells.AddText("")
                                If tmpHasDept AndAlso tmpDept = "" Then
                                    ARow.Cells.AddText("")
                                ElseIf tmpDept <> "" Then
                                    ARow.Cells.AddText(tmpDept)
                                End If
                            Else
                                ARow.Cells.AddText("")
                                ARow.Cells.AddText("")
                                ARow.Cells.AddText("")
                                If tmpHasDept Then ARow.Cells.AddText("")
                            End If

                            tmpRows.Add(ARow)
                        Next

                        'FORTNIGHT
                        If _comodFiles.GarviDex.FortnightlyRoster Then

                            ' Week 2 cells are appended to the rows already built for week 1, so
                            ' row hs shows week 1 split hs beside week 2 split hs. tmpRows always
                            ' holds tmpNumSplits + 1 rows, so every index used here exists.
                            tmpLoops = ds2.Rows(ix).Days(tmpDayIndex + 7).RosterSplits.Count

                            For hs = 0 To ds2.Rows(ix).Days(tmpDayIndex + 7).RosterSplits.Count - 1
                                If hs = 0 Then
                                    If IsTemplate Then
                                        tmpRows(hs).Cells.AddText(StartDate.AddDays(tmpDayIndex + 7).ToString("dd/MM/yy"))
                                    Else
                                        tmpRows(hs).Cells.AddText(StartDate.AddDays(tmpDayIndex + 7).ToString("ddd dd"))
                                    End If
                                Else
                                    tmpRows(hs).Cells.AddText("")
                                End If

                                'Cells(1) = Role name
                                tmpRows(hs).Cells.Add(GetSplitCellDetail(ds2, ds, BreakPrinting, ix, tmpDayIndex + 7, hs))

                                ' Same hours rule as week 1, applied to the matching day of week
                                ' 2.
                                tmpIndex2 = useRoster.Days(tmpDayIndex + 7).Rows.IndexOf(ds2.Rows(ix).StaffCode)
                                If tmpIndex2 <> -1 Then
                                    If tmpLoops = 1 Then
                                        tmpRows(hs).Cells.AddText(useRoster.Days(tmpDayIndex + 7).Rows(tmpIndex2).TotalMinutesRostered / 60)
                                    Else
                                        Dim j As Integer = 0
                                        Dim ST As clTime = ds2.Rows(ix).Days(tmpDayIndex + 7).RosterSplits(hs).Span.StartTime
                                        Dim ET As clTime = ds2.Rows(ix).Days(tmpDayIndex + 7).RosterSplits(hs).Span.EndTime
                                        Dim CT As clRoster.clSplit
                                        For K = 0 To useRoster.Days(tmpDayIndex + 7).Rows(tmpIndex2).Splits.Count - 1
                                            CT = useRoster.Days(tmpDayIndex + 7).Rows(tmpIndex2).Splits(K)
                                            If CT.Span.StartTime >= ST AndAlso CT.Span.EndTime <= ET Then
                                                If _comodFiles.SiteSettings.Breaks.Use AndAlso CT.Span.Minutes > _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan Then
                                                    j += CT.Span.Minutes - _comodFiles.SiteSettings.Breaks.InsertMinutes
                                                Else
                                                    j += CT.Span.Minutes
                                                End If
                                            End If
                                        Next

                                        tmpRows(hs).Cells.AddText(j / 60)
                                    End If
                                Else
                                    tmpRows(hs).Cells.AddText("")
                                End If

                                If hs = 0 Then
                                    If tmpHasDept2 AndAlso tmpDept2 = "" Then
                                        tmpRows(hs).Cells.AddText("")
                                    ElseIf tmpDept2 <> "" Then
                                        tmpRows(hs).Cells.AddText(tmpDept2)
                                    End If
                                Else
                                    If tmpHasDept2 Then tmpRows(hs).Cells.AddText("")
                                End If
                            Next

                            ' Pads week 2 from its own split count up to tmpNumSplits inclusive,
                            ' matching the row count week 1 created, with the same "Unassigned"
                            ' rule for an empty day.
                            For blank = tmpLoops To tmpNumSplits
                                If blank = 0 Then
                                    If IsTemplate Then
                                        tmpRows(blank).Cells.AddText(StartDate.AddDays(tmpDayIndex + 7).ToString("dd/MM/yy"))
                                    Else
                                        tmpRows(blank).Cells.AddText(StartDate.AddDays(tmpDayIndex + 7).ToString("ddd dd"))
                                    End If

                                    tmpRows(blank).Cells.AddText("Unassigned")
                                    tmpRows(blank).Cells.AddText("")
                                    If tmpHasDept2 AndAlso tmpDept2 = "" Then
                                        tmpRows(blank).Cells.AddText("")
                                    ElseIf tmpDept2 <> "" Then
                                        tmpRows(blank).Cells.AddText(tmpDept2)
                                    End If
                                Else
                                    tmpRows(blank).Cells.AddText("")
                                    tmpRows(blank).Cells.AddText("")
                                    tmpRows(blank).Cells.AddText("")
                                    If tmpHasDept2 Then tmpRows(blank).Cells.AddText("")
                                End If
                            Next
                        End If

                        ' Rows are added to the section only after both weeks have filled their
                        ' cells, because week 2 adds cells to rows created for week 1.
                        For r = 0 To tmpRows.Count - 1
                            sec.Rows.Add(tmpRows(r))
                        Next
                    Next

                    ' The weekly total sums TotalMinutesRostered for each day the employee
                    ' appears. It is not the break-adjusted per-split sum used in the rows, and a
                    ' zero total prints blank.
                    Dim tmpHrs As Single = 0
                    For i = 0 To 6
                        tmpIndex1 = useRoster.Days(i).Rows.IndexOf(ds2.Rows(ix).StaffCode)

                        If tmpIndex1 <> -1 Then
                            tmpHrs += useRoster.Days(i).Rows(tmpIndex1).TotalMinutesRostered / 60
                        End If
                    Next

                    ' The total row follows the same column layout as the day rows: label, blank
                    ' role, hours, and a blank Dept only when that column exists.
                    Dim tmpRowDtl As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                    tmpRowDtl.Cells.AddText("Total Hours")
                    tmpRowDtl.Cells.AddText("")
                    tmpRowDtl.Cells.AddText(If(tmpHrs > 0, tmpHrs.ToString, ""))
                    If tmpHasDept Then tmpRowDtl.Cells.AddText("")

                    ' Fortnight mode adds a second block of cells carrying the week 2 total, so
                    ' both totals share one row.
                    If _comodFiles.GarviDex.FortnightlyRoster Then
                        tmpHrs = 0
                        For i = 7 To 13
                            tmpIndex2 = useRoster.Days(i).Rows.IndexOf(ds2.Rows(ix).StaffCode)

                            If tmpIndex2 <> -1 Then
                                tmpHrs += useRoster.Days(i).Rows(tmpIndex2).TotalMinutesRostered / 60
                            End If
                        Next

                        tmpRowDtl.Cells.AddText("")
                        tmpRowDtl.Cells.AddText("")
                        tmpRowDtl.Cells.AddText(If(tmpHrs > 0, tmpHrs.ToString, ""))
                        If tmpHasDept2 Then tmpRowDtl.Cells.AddText("")
                    End If

                    sec.Rows.Add(tmpRowDtl)

                    ' The footer text is used here only for its measured width, which becomes the
                    ' starting wrap width for row heights.
                    Dim tFooter As String = ""
                    If _comodFiles.GarviDex.FortnightlyRoster Then
                        If tmpHasDept2 Then
                            tFooter = "Phone Numbers and Week 1 Department are Shown on Shift Day for Week 1 Only; Phone Numbers and Week 2 dept are on corresp Day of Week 2 Only."
                        Else
                            tFooter = "Phone Numbers are Shown on Shift Day for Week 1 Only; for Week 2 on corresp Day for Week 2 Only."
                        End If
                    ElseIf tmpHasDept Then
                        tFooter = "Phone Numbers are Shown on Shift Day for Week 1 Only; for Week 2 on corresp Day for Week 2 Only."
                    Else
                        tFooter = "Phone numbers are shown on the Shift Day for Week 1 Only; for Week 2 on corresp Day for Week 2 Only."
                    End If
                    Dim leftMargin As Single = _comodFiles.LocOpts.Printing.LeftMargin
                    Dim rightMargin As Single = _comodFiles.LocOpts.Printing.RightMargin

                    ' The Label exists only to provide a Graphics object for MeasureString. The
                    ' Using block disposes the label, the Graphics and the font.
                    Using label As New Label, g As Graphics = label.CreateGraphics(), measureFont As New Font("Arial", 9, FontStyle.Regular)
                        Dim footerWidth As Integer = g.MeasureString(tFooter, measureFont).Width()
                        For r = 0 To sec.Rows.Count - 1

                            Dim longestCellText As String = ""
                            Dim width As Integer = footerWidth
                            ' this is just a rough calculation based on trial and error with debug print
                            Dim pageMargins As Single = (leftMargin + rightMargin) - 1
                            ' The wrap width is the footer width less 38 times the page margins,
                            ' minus 1, divided by the row's cell count. It is then stored back
                            ' into an Integer. For example, left and right margins of 1 with 4
                            ' cells give a cellWidth of 0.25, so the width shrinks by 9.5.
                            Dim cellWidth As Single = pageMargins / sec.Rows(r).Cells.Count
                            width = width - ((cellWidth) * 38)
                            ' Cell 0, the date or label, is skipped. The height is reset after
                            ' each cell from the longest text seen so far, so the final height
                            ' fits the longest text among the remaining cells. A row with a single
                            ' cell keeps its original height.
                            For c = 1 To sec.Rows(r).Cells.Count - 1
                                Dim thisCellText As String = sec.Rows(r).Cells(c).Body.Text

                                If (thisCellText.Length > longestCellText.Length) Then
                                    longestCellText = thisCellText

                                End If

                                Dim thisHeight As Integer = g.MeasureString(longestCellText, measureFont, width).Height()
                                sec.Rows(r).Height = thisHeight

                            Next
                        Next
                    End Using

                    ' When enabled, the configured footer text is printed at the bottom of each
                    ' employee section in 12-point regular type.
                    If _comodFiles.GlobalSettings.Roster.EnableRosterByEmployeeFooter Then
                        sec.DoPrintAtBottomOfEachSection = True
                        sec.PrintAtBottomOfEachSection = _comodFiles.GlobalSettings.Roster.RosterByEmployeeFooterText
                        sec.PrintAtBottomFontSize = 12
                        sec.PrintAtBottomFontStyle = FontStyle.Regular
                    End If
                    ' One section per matching employee, in ds2 row order.
                    rptData.Sections.Add(sec)
                End If


            End If
        Next

        Return rptData
    End Function

End Module
End Namespace
