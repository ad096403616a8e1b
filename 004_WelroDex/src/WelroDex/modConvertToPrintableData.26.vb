' Turns roster data into clPrintData sections for printing. ConvertHoursData chooses how to split
' by department and, for each section, calls either AddHoursSection (daily hours with totals) or
' FillRoster (first start to last end for each day). Both build a clHoursRoster from the roster.
' Each then adds one titled section with a heading row, one row per staff member and closing total
' rows, and styles the columns. FillRosterRowCells works on its own: it appends one day's two-cell
' block to a set of rows, adding a row for each extra split so the day columns stay aligned.
Imports WelroDex.modEnums
Imports WelroDex.modPrint
Imports WelroDex.clPrintData
Imports WelroDex.modRoster

Imports C1.C1Report
Imports System.Drawing.Printing
Imports ObsaTo.clPayroll

Namespace WelroDex
Partial Public Module modConvertToPrintableData


    ''' <summary>
    ''' Appends the cells for one day (firstDay + dayOffset) and one entry position to every row in
    ''' rowDetails, exactly two cells per row: a name cell and a time cell. Row 0 carries the staff
    ''' name and first split, and each further split goes on its own row. New rows are padded as if
    ''' days 0 to dayOffset-1 had already been filled by this method, which keeps all rows the same
    ''' width.
    ''' </summary>
    Private Sub FillRosterRowCells(entryIndex As Integer, dayOffset As Integer, firstDay As Integer, ByRef rowDetails() As clPrintData.RowDetail, mgmtRoster As clMgmtRoster, showSurnameLast As Boolean, stf As clStaff)
        Dim staffIndex As Integer
        Dim splits As clMgmtRoster.clSplits
        Dim splitIndex As Integer
        Dim paddingDay As Integer
        Dim rowIndex As Integer

        ' When the day has no entry at this position, the else branch writes two blank cells to
        ' every row instead.
        If entryIndex < mgmtRoster.Days(firstDay + dayOffset).Count Then
            ' A staff code that FindStaffIndex cannot resolve (-1) gives a blank name cell, and
            ' StaffName is not used.
            staffIndex = FindStaffIndex(stf, mgmtRoster.Days(firstDay + dayOffset)(entryIndex).StaffCode, True)
            rowDetails(0).Cells.AddText(CStr(IIf(staffIndex = -1, "", StaffName(stf, True, showSurnameLast, mgmtRoster.Days(firstDay + dayOffset)(entryIndex).StaffCode, False, False, "", False))))

            splits = GetLongPrintedSplits(mgmtRoster.Days(firstDay + dayOffset)(entryIndex))
            For splitIndex = 0 To splits.Count - 1
                ' More splits than rows, so the array grows by one row. Example: with one row and
                ' three splits on dayOffset 2, splitIndex 1 creates row 1 padded with four blanks
                ' for days 0 and 1, then splitIndex 2 creates row 2 the same way.
                If splitIndex = rowDetails.Length Then
                    ReDim Preserve rowDetails(splitIndex)
                    rowDetails(splitIndex) = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 10, FontStyle.Regular)
                    For paddingDay = 0 To dayOffset - 1
                        rowDetails(splitIndex).Cells.AddText("")
                        rowDetails(splitIndex).Cells.AddText("")
                    Next paddingDay
                End If
                ' Row 0 already has the name cell, so any other row needs a blank in the name
                ' column first.
                If splitIndex > 0 Then
                    rowDetails(splitIndex).Cells.AddText("")
                End If
                rowDetails(splitIndex).Cells.AddText(splits(splitIndex).Span.ToString(True))
            Next splitIndex
            ' Rows without a split for this entry still get the day's two cells. Row 0 needs only
            ' the time cell, because its name was added above, while other rows need both.
            For rowIndex = 0 To rowDetails.Length - 1
                If rowIndex >= splits.Count Then
                    If rowIndex > 0 Then
                        rowDetails(rowIndex).Cells.AddText("")
                    End If
                    rowDetails(rowIndex).Cells.AddText("")
                End If
            Next rowIndex
        Else
            For rowIndex = 0 To rowDetails.Length - 1
                rowDetails(rowIndex).Cells.AddText("")
                rowDetails(rowIndex).Cells.AddText("")
            Next rowIndex
        End If
    End Sub


#Region " Hours only "
    ''' <summary>
    ''' When SendByDepartment is set, each department in GarviDex.Departments gets its own section
    ''' and Departments is not read. Otherwise there is one section, with no department filter when
    ''' Departments is empty. PrintHours chooses the hours grid over the start and end time roster.
    ''' </summary>
    Public Function ConvertHoursData(StartDate As Date, ShowSurnameLast As Boolean,
                                     useRoster As clRoster,
                                     Departments As List(Of String),
                                     SendByDepartment As Boolean,
                                     DoNotPrintUnassignedShiftsOnRoster As Boolean, stfUse As clStaff, IncludeAllHours As Boolean, PrintHours As Boolean) As clPrintData
        ' The pay group in force on the start date supplies the roles used for hours and staff
        ' counts.
        Dim PayGroup = Groups.GetPayGroupAt(StartDate)

        Dim lclPrintData = New clPrintData

        If SendByDepartment Then
            For i = 0 To GarviDex.Departments.Count - 1

                ' A one-item list, so each section is filtered to just this department.
                Dim s1 = New List(Of String)
                s1.Add(GarviDex.Departments(i).Name)
                If PrintHours Then
                    AddHoursSection(stfUse, PayGroup, StartDate, ShowSurnameLast, useRoster, lclPrintData, DoNotPrintUnassignedShiftsOnRoster, IncludeAllHours, s1)
                Else
                    FillRoster(stfUse, PayGroup, StartDate, ShowSurnameLast, useRoster, lclPrintData, DoNotPrintUnassignedShiftsOnRoster, IncludeAllHours, s1)
                End If
            Next i
        Else
            If Departments.Count = 0 Then
                If PrintHours Then
                    AddHoursSection(stfUse, PayGroup, StartDate, ShowSurnameLast, useRoster, lclPrintData, DoNotPrintUnassignedShiftsOnRoster, IncludeAllHours)
                Else
                    FillRoster(stfUse, PayGroup, StartDate, ShowSurnameLast, useRoster, lclPrintData, DoNotPrintUnassignedShiftsOnRoster, IncludeAllHours)
                End If
            Else
                If PrintHours Then
                    AddHoursSection(stfUse, PayGroup, StartDate, ShowSurnameLast, useRoster, lclPrintData, DoNotPrintUnassignedShiftsOnRoster, IncludeAllHours, Departments)
                Else
                    FillRoster(stfUse, PayGroup, StartDate, ShowSurnameLast, useRoster, lclPrintData, DoNotPrintUnassignedShiftsOnRoster, IncludeAllHours, Departments)
                End If
            End If
        End If

        Return lclPrintData
    End Function

    Private Sub AddHoursSection(stfUse As clStaff, PayGroup As clGroups.clPayGroup, StartDate As Date, ShowSurnameLast As Boolean, useRoster As clRoster, ByRef lclPrintData As clPrintData, DoNotPrintUnassignedShiftsOnRoster As Boolean, IncludeAllHours As Boolean, Optional Departments As List(Of String) = Nothing)
        ' A missing list becomes empty, which FillFromRoster then receives and which also picks
        ' the unfiltered title below.
        If Departments Is Nothing Then Departments = New List(Of String)
        Dim HoursRoster = New clHoursRoster

        ' HoursRoster supplies the staff rows, the per-day values and the day totals used below;
        ' every day column is indexed 0 to 6 from StartDate.
        HoursRoster.FillFromRoster(StartDate, PayGroup, stfUse, useRoster, Departments, Not ShowSurnameLast, DoNotPrintUnassignedShiftsOnRoster, GlobalSettings.Roster.AlwaysPrintAllStaff, False, True)

        Dim lsecCorners As SectionDetail

        If Departments.Count = 0 Then
            lsecCorners = lclPrintData.Sections.Add("Hours Roster for " & Format$(StartDate) &
                                                 " to " & Format(StartDate.AddDays(6), "d-MMM-yy"),
                                                 20, 30) ' HARCODE: Spaces between fixed sections of report. 

        Else
            Dim ss = ""
            ' When as many departments are passed as Depts holds, the names are left out and the
            ' title reads like the unfiltered one; only the counts are compared.
            If Departments.Count <> Depts.Items.Count Then
                For d = 0 To Departments.Count - 1
                    If ss <> "" Then
                        ss &= ", "
                    End If
                    ss &= Departments(d)
                Next d
            End If
            lsecCorners = lclPrintData.Sections.Add("Hours Roster for " & Format$(StartDate) &
                                                  " to " & Format(StartDate.AddDays(6), "d-MMM-yy") & If(ss = "", "", " for " & ss),
                                                 20, 30) ' HARCODE: Spaces between fixed sections of report. 
        End If
        lsecCorners.AutoResize = True

        Dim Heading As New HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False) ' HARDCODE: size of font for this report, and height of the row. EM155
        Dim lrc As clPrintData.CellsCollection
        Dim lcellHeading As clPrintData.CellDetail

        ' The heading has nine cells: Staff, seven dates in "ddd d" form and Total. The column
        ' styling at the end relies on this count.
        lcellHeading = Heading.Cells.AddText("Staff") ' HARDCODE   ' EM155

        For idow = 0 To 6     ' HARDCODE
            lcellHeading = Heading.Cells.AddText(Format(StartDate.AddDays(idow), "ddd d")) ' HARDCODE ' EM155
        Next idow
        lcellHeading = Heading.Cells.AddText("Total") ' HARDCODE

        lsecCorners.HeadingRows.Add(Heading)

        Dim RoleIDsUsed = New List(Of String)
        ' IncludeAllHours counts every role name in the pay group plus every allowance name.
        ' Otherwise only the roles GetRolesCountedInWorkedHours returns are summed.
        If IncludeAllHours Then
            RoleIDsUsed.Clear()
            For ir = 0 To PayGroup.Roles.Count - 1
                RoleIDsUsed.Add(PayGroup.Roles(ir).Name)
            Next ir
            For ir = 0 To SiteSettings.Allowances.Count - 1
                RoleIDsUsed.Add(SiteSettings.Allowances(ir).Name)
            Next ir
        Else
            RoleIDsUsed = GetRolesCountedInWorkedHours(PayGroup, False, True)
        End If

        For i = 0 To HoursRoster.Rows.Count - 1
            Dim lrdRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

            lrc = lrdRow.Cells
            lcellHeading = lrc.AddText(StaffName(stfUse, True, ShowSurnameLast, HoursRoster.Rows(i).StaffCode, False, False, "", False))

            Dim total As Single = 0
            For idow = 0 To 6     ' HARDCODE
                Dim rd = HoursRoster.Rows(i).Days(idow)
                ' rd(RoleIDsUsed) gives minutes for the listed roles, and zero prints as a dash.
                If rd(RoleIDsUsed) = 0 Then
                    lcellHeading = lrdRow.Cells.AddText("-")
                Else
                    ' The cell shows unrounded hours, while the total adds each day rounded to two
                    ' places. Example: 450 minutes shows 7.5 and adds 7.5; 100 minutes shows
                    ' 1.666… but adds 1.67.
                    lcellHeading = lrdRow.Cells.AddText(Format(rd(RoleIDsUsed) / 60))
                    total += Math.Round(rd(RoleIDsUsed) / 60, 2)
                End If
            Next idow
            If total = 0.0 Then
                lcellHeading = lrdRow.Cells.AddText("-")
            Else
                lcellHeading = lrdRow.Cells.AddText(Format$(total))
            End If

            ' A row is kept only if some cell after the name, Total included, holds something
            ' other than a dash or blank. AlwaysPrintAllStaff keeps every row.
            Dim CellsContainData As Boolean = False
            For idow = 1 To lrdRow.Cells.Count - 1     ' HARDCODE
                If lrdRow.Cells(idow).Body.Text <> "-" AndAlso lrdRow.Cells(idow).Body.Text <> "" Then
                    CellsContainData = True
                    Exit For
                End If
            Next idow
            If GlobalSettings.Roster.AlwaysPrintAllStaff Then CellsContainData = True
            If CellsContainData Then
                lsecCorners.Rows.Add(lrdRow)
            End If
        Next i
        ' Add daily and weekly totals
        Dim lrdTotalHours = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        lrc = lrdTotalHours.Cells
        lcellHeading = lrc.AddText("Hours:")
        Dim wkHours As Single = 0
        For idow = 0 To 6     ' HARDCODE
            ' Day totals are read from HoursRoster for the same role list rather than summed from
            ' the row cells. The week figure again adds each day rounded to two places.
            Dim dmins = HoursRoster.DayRosteredMinutes(idow, RoleIDsUsed)
            If dmins = 0 Then
                lcellHeading = lrdTotalHours.Cells.AddText("-")
            Else
                lcellHeading = lrdTotalHours.Cells.AddText(Format(dmins / 60))
                wkHours += Math.Round(dmins / 60, 2)
            End If
        Next idow
        If wkHours = 0 Then
            lcellHeading = lrdTotalHours.Cells.AddText("-")
        Else
            lcellHeading = lrdTotalHours.Cells.AddText(Format$(wkHours))
        End If
        lsecCorners.Rows.Add(lrdTotalHours)

        Dim lrdTotalStaff = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        lrc = lrdTotalStaff.Cells
        lcellHeading = lrc.AddText("Staff:")
        Dim wkStaff As Integer = 0
        For idow = 0 To 6     ' HARDCODE
            ' The weekly staff figure sums the daily counts, so one person rostered on five days
            ' adds 5.
            Dim nstaff = HoursRoster.DailyRosteredStaff(idow, RoleIDsUsed)
            If nstaff = 0 Then
                lcellHeading = lrdTotalStaff.Cells.AddText("-")
            Else
                lcellHeading = lrdTotalStaff.Cells.AddText(nstaff)
                wkStaff += nstaff
            End If
        Next idow
        If wkStaff = 0 Then
            lcellHeading = lrdTotalStaff.Cells.AddText("-")
        Else
            lcellHeading = lrdTotalStaff.Cells.AddText(wkStaff)
        End If
        lsecCorners.Rows.Add(lrdTotalStaff)

        ' Column 0 is left aligned. Columns 1 to 8 cover the seven days and Total, each with a
        ' left border.
        lsecCorners.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 14, FontStyle.Bold, True)
        For icol = 0 To 7    ' HARD CODE
            lsecCorners.ApplyColumnStyle(icol + 1, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, enumBorders.LEFT)
        Next icol
    End Sub
#End Region

#Region " Roster only "
    ''' <summary>
    ''' Uses the same source and section layout as AddHoursSection, but each day cell shows a time
    ''' range. There is no Total column and no empty-row filtering.
    ''' </summary>
    Private Sub FillRoster(stfUse As clStaff, PayGroup As clGroups.clPayGroup, StartDate As Date, ShowSurnameLast As Boolean, useRoster As clRoster, ByRef lclPrintData As clPrintData, DoNotPrintUnassignedShiftsOnRoster As Boolean, IncludeAllHours As Boolean, Optional Departments As List(Of String) = Nothing)
        If Departments Is Nothing Then Departments = New List(Of String)
        Dim HoursRoster = New clHoursRoster

        HoursRoster.FillFromRoster(StartDate, PayGroup, stfUse, useRoster, Departments, Not ShowSurnameLast, DoNotPrintUnassignedShiftsOnRoster, GlobalSettings.Roster.AlwaysPrintAllStaff, False, True)

        Dim lsecCorners As SectionDetail
        If Departments.Count = 0 Then
            lsecCorners = lclPrintData.Sections.Add("Roster for " & Format$(StartDate) &
                                                 " to " & Format(StartDate.AddDays(6), "d-MMM-yy"),
                                                 20, 30) ' HARCODE: Spaces between fixed sections of report. 

        Else
            Dim ss = ""
            ' Unlike AddHoursSection, the department names are always listed here, even when all
            ' are selected, and they lead the title.
            For d = 0 To Departments.Count - 1
                If ss <> "" Then
                    ss &= ", "
                End If
                ss &= Departments(d)
            Next d
            lsecCorners = lclPrintData.Sections.Add(ss & " Roster for " & Format$(StartDate) &
                                                  " to " & Format(StartDate.AddDays(6), "d-MMM-yy"),
                                                 20, 30) ' HARCODE: Spaces between fixed sections of report. 
        End If

        Dim Heading As New HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False) ' HARDCODE: size of font for this report, and height of the row. EM155
        Dim lrc As clPrintData.CellsCollection
        Dim lcellHeading As clPrintData.CellDetail

        lcellHeading = Heading.Cells.AddText("Staff") ' HARDCODE   ' EM155

        For idow = 0 To 6     ' HARDCODE
            ' Headings show only the weekday name here, with no day number.
            lcellHeading = Heading.Cells.AddText(Format(StartDate.AddDays(idow), "ddd")) ' HARDCODE ' EM155
        Next idow

        lsecCorners.HeadingRows.Add(Heading)

        Dim RoleIDsUsed = New List(Of String)
        ' Allowances are not added here. This role list only feeds the daily staff count, not the
        ' day cells.
        If IncludeAllHours Then
            RoleIDsUsed.Clear()
            For ir = 0 To PayGroup.Roles.Count - 1
                RoleIDsUsed.Add(PayGroup.Roles(ir).Name)
            Next ir
        Else
            RoleIDsUsed = GetRolesCountedInWorkedHours(PayGroup, False, True)
        End If

        For i = 0 To HoursRoster.Rows.Count - 1
            Dim lrdRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

            lrc = lrdRow.Cells
            lcellHeading = lrc.AddText(StaffName(stfUse, True, ShowSurnameLast, HoursRoster.Rows(i).StaffCode, False, False, "", False))

            For idow = 0 To 6     ' HARDCODE
                Dim rd = HoursRoster.Rows(i).Days(idow)
                ' A day cell runs from the first split's start to the last split's end, so gaps
                ' between splits do not appear.
                If rd.RosterSplits.Count <= 0 Then
                    lcellHeading = lrdRow.Cells.AddText("-")
                Else
                    lcellHeading = lrdRow.Cells.AddText(rd.RosterSplits(0).Span.StartTime.ToString & "-" & rd.RosterSplits(rd.RosterSplits.Count - 1).Span.EndTime.ToString)
                End If
            Next idow

            ' Every staff row is added, even one showing dashes on all days.
            lsecCorners.Rows.Add(lrdRow)
        Next i
        ' Add daily totals
        Dim lrdTotalStaff = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        lrc = lrdTotalStaff.Cells
        lcellHeading = lrc.AddText("Staff:")
        ' Only daily staff counts are printed; there is no weekly total cell.
        For idow = 0 To 6     ' HARDCODE
            Dim nstaff = HoursRoster.DailyRosteredStaff(idow, RoleIDsUsed)
            If nstaff = 0 Then
                lcellHeading = lrdTotalStaff.Cells.AddText("-")
            Else
                lcellHeading = lrdTotalStaff.Cells.AddText(nstaff)
            End If
        Next idow

        lsecCorners.Rows.Add(lrdTotalStaff)

        lsecCorners.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 14, FontStyle.Bold, True)
        ' Columns 1 to 7 are the seven day columns, each given a left border.
        For icol = 0 To 6    ' HARD CODE
            lsecCorners.ApplyColumnStyle(icol + 1, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, enumBorders.LEFT)
        Next icol
    End Sub
#End Region

End Module
End Namespace
