' Builds the printable timesheet comparison for the selected staff as a single twelve-column table
' section. Paid splits, rostered splits and clock-in/out pairs are first gathered per staff code
' and per day into a StaffRowBuilder, then laid out as rows. The fortnightly-timesheet setting
' decides whether the period is 14 or 7 days and where the second week of roster and clock data
' comes from. Entries are sorted before layout, and each shown staff member gets one line per day
' for the longest of its three lists, then a totals row and a blank spacer row.
Imports WelroDex

Namespace App.Ui
    Partial Friend Class PrintOptionsForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' submitted_shifts and scheduled_shifts feed the roster columns, while raw_timesheet fills
        ''' clock days 0 to 6 and raw_roster fills clock days 7 to 13 when the timesheet is
        ''' fortnightly.
        ''' </summary>
        Private Function BuildPrintData(ByVal titleString As String, ByVal startDate As Date, ByVal authorised_staff As clSubmitted, ByVal raw_timesheet As clClockTimes, ByVal raw_roster As clClockTimes, ByVal submitted_shifts As clRoster, ByVal scheduled_shifts As clRoster) As clPrintData
            Dim combineRosterWeeks As Boolean = False
            ' Combining is needed only when the timesheet spans a fortnight but the roster covers
            ' one week, so two weekly rosters are joined to fill the 14 days.
            If _comodFiles.GarviDex.FortnightlyTimesheet Then
                If Not _comodFiles.GarviDex.FortnightlyRoster Then
                    combineRosterWeeks = True
                End If
            End If

            Dim grid As New StaffRowBuilder(SelectedStaff)

            'Submitted (paid) shifts.
            For Each staffRow As clSubmitted.clRow In authorised_staff.Rows
                ' The upper bound is 13 for a fortnight and 6 for a week, so staffRow.Days must
                ' hold at least that many days.
                For dayIndex As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                    For Each paidSplit As clSubmitted.clPaidSplit In staffRow.Days(dayIndex).PaidSplits
                        ' A split whose start equals its end has no length and would print as an
                        ' empty period, so it is skipped.
                        If paidSplit.Span.StartTime <> paidSplit.Span.EndTime Then
                            ' Paid splits go into Rows, the first column group; only hours and
                            ' minutes are copied, so any seconds are dropped.
                            DirectCast(RunFindOrAddEntry(grid, staffRow.StaffCode), StaffEntry).Periods(dayIndex).Rows.Add(New PeriodLine(New clPeriod(paidSplit.Span.StartTime.Hour, paidSplit.Span.StartTime.Minute, paidSplit.Span.EndTime.Hour, paidSplit.Span.EndTime.Minute), paidSplit.RoleType))
                        End If
                    Next
                Next
            Next

            'Rostered shifts.
            Dim monday_2_sunday_shifts As New List(Of clRoster.clDay)
            If combineRosterWeeks Then
                For dayIndex As Integer = 0 To 6
                    monday_2_sunday_shifts.Add(submitted_shifts.rawDays(dayIndex))
                Next
                ' The scheduled week is appended after the submitted week, so its Monday lands at
                ' index 7 of the combined list.
                For dayIndex As Integer = 0 To 6
                    monday_2_sunday_shifts.Add(scheduled_shifts.rawDays(dayIndex))
                Next
            Else
                ' Without combining, every day of submitted_shifts is used as is, and the loop
                ' below reads 14 of them when the timesheet is fortnightly.
                For Each rosterDay As clRoster.clDay In submitted_shifts.rawDays
                    monday_2_sunday_shifts.Add(rosterDay)
                Next
            End If

            For dayIndex As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                For Each rosterRow As clRoster.clRow In monday_2_sunday_shifts(dayIndex).Rows
                    For Each rosterSplit As clRoster.clSplit In rosterRow.Splits
                        ' Rostered splits go into ExtraRows, the second column group, and
                        ' zero-length splits are not filtered here.
                        DirectCast(RunFindOrAddEntry(grid, rosterRow.StaffCode), StaffEntry).Periods(dayIndex).ExtraRows.Add(New PeriodLine(New clPeriod(rosterSplit.Span.StartTime.Hour, rosterSplit.Span.StartTime.Minute, rosterSplit.Span.EndTime.Hour, rosterSplit.Span.EndTime.Minute), rosterSplit.RoleType))
                    Next
                Next
            Next

            'Clock times.
            For dayIndex As Integer = 0 To 6
                ' Clock times for the first week go into TotalRows, the third column group.
                For Each clockEntry As clClockTimes.clEntry In raw_timesheet.Days(dayIndex).Entries
                    Dim lastClock As Integer = clockEntry.ClockTimes.Count - 1
                    ' Times are read as in/out pairs. With three times, lastClock is 2, so
                    ' clockIndex takes 0 and 2; at 2 the check 3 < 3 fails and the unpaired last
                    ' time is ignored.
                    For clockIndex As Integer = 0 To lastClock Step 2
                        If clockIndex + 1 < clockEntry.ClockTimes.Count Then
                            DirectCast(RunFindOrAddEntry(grid, clockEntry.StaffCode), StaffEntry).Periods(dayIndex).TotalRows.Add(New PeriodLine(New clPeriod(clockEntry.ClockTimes(clockIndex).Time, clockEntry.ClockTimes(clockIndex + 1).Time), ""))
                        End If
                    Next
                Next
            Next

            If _comodFiles.GarviDex.FortnightlyTimesheet Then
                For dayIndex As Integer = 0 To 6
                    For Each clockEntry As clClockTimes.clEntry In raw_roster.Days(dayIndex).Entries
                        Dim lastClock As Integer = clockEntry.ClockTimes.Count - 1
                        For clockIndex As Integer = 0 To lastClock Step 2
                            If clockIndex + 1 < clockEntry.ClockTimes.Count Then
                                ' The second week is shifted by 7, so raw_roster day 2 lands in
                                ' period 9.
                                DirectCast(RunFindOrAddEntry(grid, clockEntry.StaffCode), StaffEntry).Periods(dayIndex + 7).TotalRows.Add(New PeriodLine(New clPeriod(clockEntry.ClockTimes(clockIndex).Time, clockEntry.ClockTimes(clockIndex + 1).Time), ""))
                            End If
                        Next
                    Next
                Next
            End If

            ' Sorting sets the printed order, so staff appear by the comparer's rule rather than
            ' in the order the data first mentioned them.
            grid.Entries.Sort(AddressOf EntryComparer.Default.CompareEntries)

            Dim output As New clPrintData

            ' The title joins titleString, the start date and an end date 6 or 13 days later,
            ' matching the 7 or 14 days printed below.
            Dim submitted_sectiondetail As New clPrintData.SectionDetail(titleString & CStr(GetServiceObject(226238)) & startDate.ToString(CStr(GetServiceObject(218742))) & StringTable.StringTable.GetMessageText(63582) & Format(startDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), CStr(GetServiceObject(226154))), 15, 28, 100, False)

            'Header row style and content.
            Dim titlesectiondetail As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, Drawing.FontStyle.Bold, False)
            Dim header As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, Drawing.FontStyle.Bold, False)
            titlesectiondetail.Height += 5
            ' Three blank cells sit above the staff and two date columns, and each group label is
            ' then repeated over its three columns.
            titlesectiondetail.Cells.AddText("")
            titlesectiondetail.Cells.AddText("")
            titlesectiondetail.Cells.AddText("")
            titlesectiondetail.Cells.AddText(CStr(GetServiceObject(226314)))
            titlesectiondetail.Cells.AddText(CStr(GetServiceObject(226314)))
            titlesectiondetail.Cells.AddText(CStr(GetServiceObject(226314)))
            titlesectiondetail.Cells.AddText(CStr(GetServiceObject(226342)))
            titlesectiondetail.Cells.AddText(CStr(GetServiceObject(226342)))
            titlesectiondetail.Cells.AddText(CStr(GetServiceObject(226342)))
            titlesectiondetail.Cells.AddText(CStr(GetServiceObject(226374)))
            titlesectiondetail.Cells.AddText(CStr(GetServiceObject(226374)))
            titlesectiondetail.Cells.AddText(CStr(GetServiceObject(226374)))

            'Column heading.
            header.Cells.AddText(CStr(GetServiceObject(226400)))
            header.Cells.AddText(CStr(GetServiceObject(219000)))
            header.Cells.AddText(CStr(GetServiceObject(131624)))
            header.Cells.AddText(CStr(GetServiceObject(226426)))
            header.Cells.AddText(CStr(GetServiceObject(217854)))
            header.Cells.AddText(CStr(GetServiceObject(226440)))
            header.Cells.AddText(CStr(GetServiceObject(226426)))
            header.Cells.AddText(StringTable.StringTable.GetMessageText(217854))
            header.Cells.AddText(CStr(GetServiceObject(226440)))
            header.Cells.AddText(CStr(GetServiceObject(226426)))
            header.Cells.AddText(StringTable.StringTable.GetMessageText(217854))
            header.Cells.AddText(CStr(GetServiceObject(226440)))
            ' The title row is added first so it becomes HeadingRows(0) and the column headings
            ' HeadingRows(1), the order the height settings at the end rely on.
            submitted_sectiondetail.HeadingRows.Add(titlesectiondetail)
            submitted_sectiondetail.HeadingRows.Add(header)

            Dim row_detail As clPrintData.RowDetail
            Dim block As DayBlock
            Dim showDetails As Boolean

            For Each staff As StaffEntry In grid.Entries
                ' Totals restart for each staff member, so each totals row covers only that
                ' person.
                Dim paidTotal As Integer = 0
                Dim rosterTotal As Integer = 0
                Dim clockTotal As Integer = 0

                ' Staff that fail this check get no rows at all, not even a totals row, although
                ' their data was still gathered above.
                If ShowStaffOnTimesheet(SelectedStaff, staff.Name, False) Then
                    ' The flag makes the payroll code and sort key print only on that person's
                    ' first printed line. If the first days are empty, they appear on the first
                    ' day that has lines.
                    showDetails = True

                    For dayIndex As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                        block = staff.Periods(dayIndex)

                        ' The day needs as many lines as its longest list. For example, 2 paid, 1
                        ' rostered and 3 clock periods give 3 lines.
                        Dim lineCount As Integer = block.Rows.Count
                        If block.ExtraRows.Count > lineCount Then
                            lineCount = block.ExtraRows.Count
                        End If
                        If block.TotalRows.Count > lineCount Then
                            lineCount = block.TotalRows.Count
                        End If

                        ' A day with nothing in any list has lineCount 0, so it prints no line and
                        ' its date is not shown.
                        For lineIndex As Integer = 0 To lineCount - 1
                            row_detail = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, Drawing.FontStyle.Regular)

                            If showDetails Then
                                showDetails = False
                                ' Len of Nothing is 0 in Visual Basic, so a missing payroll code
                                ' becomes an empty string before it is joined.
                                Dim payrollCode As String = IIf(Len(SelectedStaff.GetPayrollCode(staff.Name)) > 0, SelectedStaff.GetPayrollCode(staff.Name), "")
                                row_detail.Cells.AddText(payrollCode & CStr(GetServiceObject(4832)) & staff.SortKey)
                            Else
                                row_detail.Cells.AddText("")
                            End If

                            ' Both date formats are printed only on a day's first line, leaving
                            ' later lines of the same day blank there.
                            If lineIndex = 0 Then
                                row_detail.Cells.AddText(startDate.AddDays(dayIndex).ToString(CStr(GetServiceObject(219136))))
                                row_detail.Cells.AddText(startDate.AddDays(dayIndex).ToString(CStr(GetServiceObject(217818))))
                            Else
                                row_detail.Cells.AddText("")
                                row_detail.Cells.AddText("")
                            End If

                            ' Each call fills the three cells of one column group for this line.
                            ' The three totals are passed here and printed after the day loop, and
                            ' nothing else in this method changes them.
                            AddRowCells(row_detail, lineIndex, block.Rows, paidTotal)
                            AddRowCells(row_detail, lineIndex, block.ExtraRows, rosterTotal)
                            AddRowCells(row_detail, lineIndex, block.TotalRows, clockTotal)
                            submitted_sectiondetail.Rows.Add(row_detail)
                        Next

                        block = Nothing
                    Next

                    'Totals.
                    Dim total_row As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, Drawing.FontStyle.Regular)
                    ' The totals fall in columns 5, 8 and 11, the third cell of each group, with
                    ' blanks keeping the row at twelve cells.
                    total_row.Cells.AddText(CStr(GetServiceObject(226456)))
                    total_row.Cells.AddText("")
                    total_row.Cells.AddText("")
                    total_row.Cells.AddText("")
                    total_row.Cells.AddText("")
                    total_row.Cells.AddText(FormatDuration(paidTotal))
                    total_row.Cells.AddText("")
                    total_row.Cells.AddText("")
                    total_row.Cells.AddText(FormatDuration(rosterTotal))
                    total_row.Cells.AddText("")
                    total_row.Cells.AddText("")
                    total_row.Cells.AddText(FormatDuration(clockTotal))
                    submitted_sectiondetail.Rows.Add(total_row)

                    'Spacer.
                    Dim spacer_row As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, Drawing.FontStyle.Regular)
                    ' The spacer also has twelve empty cells, separating one staff member's block
                    ' from the next.
                    spacer_row.Cells.AddText("")
                    spacer_row.Cells.AddText("")
                    spacer_row.Cells.AddText("")
                    spacer_row.Cells.AddText("")
                    spacer_row.Cells.AddText("")
                    spacer_row.Cells.AddText("")
                    spacer_row.Cells.AddText("")
                    spacer_row.Cells.AddText("")
                    spacer_row.Cells.AddText("")
                    spacer_row.Cells.AddText("")
                    spacer_row.Cells.AddText("")
                    spacer_row.Cells.AddText("")
                    submitted_sectiondetail.Rows.Add(spacer_row)
                End If
            Next

            ' Columns 0 to 11 match the twelve cells every row and heading row carries.
            For columnIndex As Integer = 0 To 11
                submitted_sectiondetail.ApplyColumnStyle(columnIndex, modPrint.enumTextAlignment.MiddleCentre, 9, Drawing.FontStyle.Regular)
                submitted_sectiondetail.ApplyHeadingRowStyle(columnIndex, modPrint.enumTextAlignment.MiddleCentre, 10, Drawing.FontStyle.Bold)
            Next

            ' Every body row is set to 25 here, overriding the 30 given when the rows were
            ' created.
            For rowIndex As Integer = 0 To submitted_sectiondetail.Rows.Count - 1
                submitted_sectiondetail.Rows(rowIndex).Height = 25
            Next

            ' These heights replace those given at construction, including the extra 5 added to
            ' the title row.
            submitted_sectiondetail.HeadingRows(0).Height = 30
            submitted_sectiondetail.HeadingRows(1).Height = 20

            ' The result always holds exactly one section, even when no staff member passed the
            ' filter.
            output.Sections.Add(submitted_sectiondetail)

            Return output
        End Function

    End Class
End Namespace
