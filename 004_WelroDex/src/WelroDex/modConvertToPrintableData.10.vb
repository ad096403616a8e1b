' Builds the printable weekly time clock section for one staff member: a heading row, one row for
' each of the seven days from StartDate, and a totals row. For each day, the clocked minutes of
' the matching clock entry and the rostered minutes of the matching roster row are placed in the
' same cells, with the clocked value first. Both totals are kept in minutes and are divided by 60
' only when they are formatted. FormatTimeClockByStaffPrintSection then applies column styles to a
' section such as this one.
#Region " Imports "

Imports System.Math

Imports C1.C1Report

#End Region

Namespace WelroDex
Partial Public Module modConvertToPrintableData

#Region " BuildTimeClockSectionDetail "

    ''' <summary>
    ''' RoleOrHours selects both the clock entry and the roster row for each day. Pay supplies the
    ''' roles counted in rostered minutes, and ShowRate is passed through to the staff name heading.
    ''' </summary>
    Private Function BuildTimeClockSectionDetail(ByVal Pay As clGroups.clPayGroup, ByVal Staff As clStaff, ByVal Roster As clRoster, ByVal StartDate As Date, ByVal ClockTimes As clClockTimes, ByVal RoleOrHours As String, ByVal ShowRate As Boolean) As clPrintData.SectionDetail

        Dim RolesCountedInWorkedHours As List(Of String)

        Dim Row As clPrintData.RowDetail
        Dim TotalRow As clPrintData.RowDetail
        Dim HeadingRow As clPrintData.HeadingRowDetail
        Dim RosterRow As clRoster.clRow
        Dim ClockEntry As clClockTimes.clEntry

        Dim HoursTotal As Integer
        Dim EntriesHoursTotal As Integer
        Dim EntriesHours As Integer
        Dim Day As Integer
        Dim ClockEntryNumber As Integer
        Dim RosterRowNumber As Integer

        Dim Line As String
        Dim DayName As String
        Dim StartLine As String
        Dim FinishLine As String
        Dim HoursLine As String
        Dim TotalLine As String

        Dim ClockInTime As Date
        Dim WorkedHours As TimeSpan

        Dim C1ReportSection As clPrintData.SectionDetail

        C1ReportSection = New clPrintData.SectionDetail(StaffName(Staff, True, ShowRate, RoleOrHours, True, False, "", False) & "<L><R>", 25, 28, 100, False)

        HeadingRow = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        HeadingRow.Cells.AddText("DAY<L><R>")
        HeadingRow.Cells.AddText("DATE<L><R>")
        HeadingRow.Cells.AddText("ROSTER<L><R>")
        HeadingRow.Cells.AddText("CLOCK<L><R>")
        HeadingRow.Cells.AddText("HOURS")

        C1ReportSection.HeadingRows.Add(HeadingRow)

        'get a list of the roles that will be totaled in the worked total hours

        RolesCountedInWorkedHours = GetRolesCountedInWorkedHours(Pay, False, True)

        EntriesHoursTotal = 0
        HoursTotal = 0

        ' Day indexes both ClockTimes.Days and Roster.Days, so both need at least seven days. The
        ' weekday name is offset by GarviDex.StartingWeekDayIndex.
        For Day = 0 To 6

            DayName = CStr(GetWeekdayName(Day, GarviDex.StartingWeekDayIndex, False))
            Line = Format(StartDate.AddDays(Day), StringResources2.StringTable.GetMessageText(219148))

            ' Each time cell starts with the same resource text, and a roster row, if any, is
            ' appended after it. In the hours cell, a clocked duration replaces that text first.
            StartLine = StringResources2.StringTable.GetMessageText(25248)
            FinishLine = StringResources2.StringTable.GetMessageText(25248)
            HoursLine = StringResources2.StringTable.GetMessageText(25248)
            EntriesHours = 0

            ' FindEntryIndex returns -1 when the day has no entry for RoleOrHours, which leaves
            ' EntriesHours at zero.
            ClockEntryNumber = FindEntryIndex(ClockTimes.Days(Day).Entries, RoleOrHours)

            If ClockEntryNumber <> -1 Then

                ClockEntry = ClockTimes.Days(Day).Entries(ClockEntryNumber)

                If ClockEntry.ClockTimes.Count >= 1 Then
                    ClockInTime = CDate(ClockEntry.ClockTimes(0).Time.ToString(True, False))
                End If

                ' Only the first and last clock times count, and any clock times between them are
                ' ignored. For example, 09:00 and 17:30 give 510 minutes, shown as 510 / 60 = 8.5.
                ' A single clock time leaves EntriesHours at zero.
                If ClockEntry.ClockTimes.Count > 1 Then
                    WorkedHours = CDate(ClockEntry.ClockTimes(ClockEntry.ClockTimes.Count - 1).Time.ToString(True, False)) - ClockInTime
                    EntriesHours = CInt(WorkedHours.TotalMinutes)
                End If

                ClockEntry = Nothing

            End If

            If EntriesHours > 0 Then
                EntriesHoursTotal += EntriesHours
                HoursLine = Format(EntriesHours / 60, CStr(LookupString(17134)))
            End If

            RosterRowNumber = FindRowIndex(Roster.Days(Day).Rows, RoleOrHours)

            If RosterRowNumber <> -1 Then

                RosterRow = Roster.Days(Day).Rows(RosterRowNumber)

                ' Only the first split of the roster row supplies the start and finish times.
                ' MinutesRostered gives minutes for the roles in RolesCountedInWorkedHours.
                StartLine = StartLine & "<L>" & RosterRow.Splits(0).Span.StartTime.ToString(False, False) & "<L><R>"
                FinishLine = FinishLine & "<L>" & RosterRow.Splits(0).Span.EndTime.ToString(False, False) & "<L><R>"
                HoursLine = HoursLine & "<L>" & Format(RosterRow.MinutesRostered(RolesCountedInWorkedHours) / 60, StringResources2.StringTable.GetMessageText(17134)) & "<L><R>"

                HoursTotal += RosterRow.MinutesRostered(RolesCountedInWorkedHours)

                RosterRow = Nothing

            End If

            Row = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            Row.Cells.AddText(DayName)
            Row.Cells.AddText(Line)
            Row.Cells.AddText(StartLine)
            Row.Cells.AddText(FinishLine)
            Row.Cells.AddText(HoursLine)
            C1ReportSection.Rows.Add(Row)

        Next

        TotalLine = ""
        ' The clocked total comes first and the rostered total follows after <L>, matching the
        ' order inside each day's hours cell. A zero total leaves its part out.
        If EntriesHoursTotal > 0 Then TotalLine = Format(EntriesHoursTotal / 60, StringResources2.StringTable.GetMessageText(17134))
        If HoursTotal > 0 Then TotalLine = TotalLine & "<L>" & Format(HoursTotal / 60, CStr(LookupString(17134))) & "<L><R>"

        TotalRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        TotalRow.Cells.AddText("")
        TotalRow.Cells.AddText("")
        TotalRow.Cells.AddText("")
        ' The label sits in the fourth cell so that the totals line up under the hours column.
        TotalRow.Cells.AddText(StringResources2.StringTable.GetMessageText(217838))
        TotalRow.Cells.AddText(TotalLine)
        C1ReportSection.Rows.Add(TotalRow)

        Return C1ReportSection

    End Function

    Public Sub FormatTimeClockByStaffPrintSection(ByRef outSection As clPrintData.SectionDetail, ByVal TwoPagesWide As Boolean)

        Dim Column As Integer
        Dim LastColumn As Integer

        LastColumn = outSection.ColumnCount(TwoPagesWide) - 1 'zero based accessing of columns

        For Column = 0 To LastColumn

            ' Each column from 0 through LastColumn gets centred, size 20 regular text and a left
            ' border. The number of columns depends on TwoPagesWide.
            outSection.ApplyColumnStyle(Column, modPrint.enumTextAlignment.MiddleCentre, 20, FontStyle.Regular, clPrintData.enumBorders.LEFT)

        Next

    End Sub

#End Region

End Module
End Namespace
