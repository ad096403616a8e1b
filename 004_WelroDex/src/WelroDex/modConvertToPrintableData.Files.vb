Namespace WelroDex
Partial Public Module modConvertToPrintableData

    ''' <summary>
    ''' The week's clock times starting WeekStart: a name column and one column per day, one row per
    ''' staff member with clock times, each day listing its in and out times in order.
    ''' </summary>
    Public Function CreateClockTimesPrintSection(ByVal Staff As clStaff, ByVal WeekStart As Date, ByVal ClockTimes As clClockTimes) As clPrintData.SectionDetail
        Dim section As New clPrintData.SectionDetail(Format(WeekStart, "d"), 20)
        AddWeekHeading(section, WeekStart)
        If ClockTimes Is Nothing Then Return section

        For staffIndex As Integer = 0 To Staff.Count - 1
            Dim code As String = Staff(staffIndex).Code
            Dim row As New clPrintData.RowDetail()
            Dim anyTimes As Boolean = False
            row.Cells.AddText(Staff(staffIndex).FullName(True, False))
            For dayIndex As Integer = 0 To 6
                Dim dayText As String = ""
                Dim entryIndex As Integer = ClockTimes.Days(dayIndex).Entries.IndexOf(code)
                If entryIndex <> -1 Then
                    For Each clock As clClockTimes.clClock In ClockTimes.Days(dayIndex).Entries(entryIndex).ClockTimes
                        ' Each clock-in starts a line; a clock-out closes it, or stands alone.
                        If clock.IsClockIn Then
                            If dayText <> "" Then dayText &= vbNewLine
                            dayText &= clock.Time.ToString(True) & " -"
                        Else
                            If dayText = "" OrElse dayText.EndsWith(vbNewLine) Then dayText &= "-"
                            dayText &= " " & clock.Time.ToString(True)
                        End If
                        anyTimes = True
                    Next
                End If
                row.Cells.AddText(dayText)
            Next
            If anyTimes Then section.Rows.Add(row)
        Next

        Return section
    End Function

    ''' <summary>
    ''' The paid times of the week starting WeekStart, read from Submitted (the second week of a
    ''' fortnight when SecondWeek): a name column and one column per day, one row per staff member
    ''' with paid splits, each day listing its paid spans.
    ''' </summary>
    Public Function CreatePaidTimesPrintSection(ByVal Staff As clStaff, ByVal WeekStart As Date, ByVal Submitted As clSubmitted, ByVal SecondWeek As Boolean) As clPrintData.SectionDetail
        Dim section As New clPrintData.SectionDetail(Format(WeekStart, "d"), 20)
        Dim firstDay As Integer = If(SecondWeek, 7, 0)
        AddWeekHeading(section, WeekStart)
        If Submitted Is Nothing Then Return section

        For rowIndex As Integer = 0 To Submitted.Rows.Count - 1
            Dim sheetRow As clSubmitted.clRow = Submitted.Rows(rowIndex)
            Dim staffIndex As Integer = Staff.IndexOf(sheetRow.StaffCode, True)
            Dim row As New clPrintData.RowDetail()
            Dim anyTimes As Boolean = False
            row.Cells.AddText(If(staffIndex = -1, sheetRow.StaffCode, Staff(staffIndex).FullName(True, False)))
            For dayIndex As Integer = firstDay To firstDay + 6
                Dim dayText As String = ""
                If sheetRow.Days(dayIndex).PaidSplits IsNot Nothing Then
                    For Each paid As clSubmitted.clPaidSplit In sheetRow.Days(dayIndex).PaidSplits
                        If dayText <> "" Then dayText &= vbNewLine
                        dayText &= paid.Span.ToString(True)
                        anyTimes = True
                    Next
                End If
                row.Cells.AddText(dayText)
            Next
            If anyTimes Then section.Rows.Add(row)
        Next

        Return section
    End Function

    ''' <summary>A heading row: an empty name cell, then each day's date.</summary>
    Private Sub AddWeekHeading(ByVal section As clPrintData.SectionDetail, ByVal WeekStart As Date)
        Dim heading As New clPrintData.HeadingRowDetail()
        heading.Cells.AddText("")
        For dayIndex As Integer = 0 To 6
            heading.Cells.AddText(Format(WeekStart.AddDays(dayIndex), "ddd d"))
        Next
        section.HeadingRows.Add(heading)
    End Sub

End Module
End Namespace
