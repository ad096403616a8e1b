' Builds one printable section listing a staff member's clock times per day, with one row per day
' for a week or a fortnight and a final column of summed worked time. The heading width comes from
' the busiest day, so a first pass over every day counts clock entries before any row is written.
' Each row then lays out the raw times, pairs clock-ins with the clock-outs that follow them, and
' totals the paired spans. The finished section is appended to PrintData.Sections; if no day has
' entries, a message is shown and nothing is added.
Imports C1.C1Pdf
Imports C1.C1Report

Namespace WelroDex
Partial Public Module modConvertToPrintableData

    Public Sub Process_Print_Clock_Times(Form As System.Windows.Forms.Form,
                                         stfUse As WelroDex.clStaff,
                                         ByRef PrintData As WelroDex.clPrintData,
                                         StartDate As Date,
                                         RowIndex As Integer,
                                         ForceWeekly As Boolean,
                                         subUse As WelroDex.clSubmitted,
                                         Week1Clock As WelroDex.clClockTimes,
                                         Week2Clock As WelroDex.clClockTimes,
                                         IsPreview As Boolean)

        Dim Section As clPrintData.SectionDetail
        Dim Heading As clPrintData.HeadingRowDetail
        ' The pay group is chosen by the start date of the period being printed.
        Dim PayGroup As clGroups.clPayGroup = Groups.GetPayGroupAt(StartDate)
        ' The staff code is taken from the submitted row at RowIndex, so that row must exist.
        Dim StaffName As String = stfUse.FullNameFromCode(subUse.Rows(RowIndex).StaffCode, True, False, False, True)
        Dim MaxColumns As Integer
        Dim C As Integer
        Dim ClockTimes As clClockTimes
        Dim DayRows As Integer
        Dim RO As Integer
        Dim MaxDayRoles As Integer
        Dim MaxRows As Integer
        Dim C1 As Integer
        Dim MaxR As Integer
        Dim R1 As Integer
        Dim Row As clPrintData.RowDetail
        Dim ColOffset As Integer
        Dim RowClockTimes As clClockTimes
        Dim ClockOffCount As Integer
        Dim R2 As Integer
        Dim MaxR3 As Integer
        Dim R3 As Integer
        Dim MaxDay As Integer
        Dim C3 As Integer
        Dim NewList As List(Of clClockTimes.clClock)
        Dim TempList As List(Of clClockTimes.clClock)
        Dim MaxTime As Single = 0
        Dim IN1 As Integer
        Dim ClockTime As clClockTimes.clClock
        Dim NextClockTime As clClockTimes.clClock
        Dim MaxDayRows As Integer
        Dim EntryIndex As Integer
        Dim ClockInTime As clClockTimes.clClock
        Dim ClockOutTime As clClockTimes.clClock
        Dim MaxC As Integer
        Dim E As Integer

        ' The title joins looked-up text, the staff name, wording chosen by the fortnightly
        ' setting (unless ForceWeekly), and the start date as dd/MM/yyyy.
        Section = New clPrintData.SectionDetail(CStr(LookupString(246246) & StaffName & StringTable.StringTable.GetMessageText(125860) &
                               IIf(GarviDex.FortnightlyTimesheet AndAlso Not ForceWeekly, StringTable.StringTable.GetMessageText(125882), LookupString(125904)) &
                               StringTable.StringTable.GetMessageText(125916) & Format(StartDate, "dd/MM/yyyy")), 20, 28, 100, False)

        Heading = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        ' This blank heading cell sits above the date column.
        Heading.Cells.AddText("")

        GetRolesCountedInWorkedHours(PayGroup, False, True)

        'Finding the largest number of clock entries on any day.
        MaxDayRoles = 0

        ' Indexes 0 to 13 cover fourteen fortnightly days; 0 to 6 cover one week.
        MaxColumns = If(GarviDex.FortnightlyTimesheet = True AndAlso ForceWeekly = False, 13, 6)

        For C = 0 To MaxColumns
            ' Indexes above 6 read Week2Clock, and Mod 7 maps each index to a weekday, so C=9
            ' reads day 2 of week two.
            ClockTimes = If(C > 6, Week2Clock, Week1Clock)
            DayRows = 0
            ' A day where this staff code has no entry contributes zero columns.
            RO = ClockTimes.Days(C Mod 7).Entries.IndexOf(subUse.Rows(RowIndex).StaffCode)
            If RO <> -1 Then
                DayRows = ClockTimes.Days(C Mod 7).Entries(RO).ClockTimes.Count
                If DayRows > 0 Then
                    ' A first time earlier than the clock-off threshold counts as a clock-off from
                    ' a prior shift, so it reserves one extra column.
                    If ClockTimes.Days(C Mod 7).Entries(RO).ClockTimes(0).Time < GarviDex.BusinessHours.ClockBeforeThisTimeIsClockOff Then
                        DayRows += 1
                    End If
                End If
            End If
            If DayRows > MaxDayRoles Then
                MaxDayRoles = DayRows
            End If
        Next C

        ' With no entries on any day, the message is shown and the sub returns before PrintData is
        ' touched.
        If MaxDayRoles = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(246282), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        MaxRows = MaxDayRoles - 1
        For C1 = 0 To MaxRows
            ' Clock columns alternate between two looked-up labels: even indexes get one, odd
            ' indexes the other.
            Heading.Cells.AddText(CStr(IIf(C1 Mod 2 = 0, StringTable.StringTable.GetMessageText(217878), StringTable.StringTable.GetMessageText(217868))))
        Next C1
        ' The last heading cell labels the total column.
        Heading.Cells.AddText(CStr(LookupString(226180)))
        Section.HeadingRows.Add(Heading)

        'part 2 with everything sorted into the correct order, building all the rows we need.
        MaxR = CInt(IIf(GarviDex.FortnightlyTimesheet AndAlso Not ForceWeekly, 13, 6))

#Region "Write Clock Data"
        For R1 = 0 To MaxR
            Row = New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            Row.Cells.AddText(Format(StartDate.AddDays(R1), "dd/MM/yyyy"))
            ColOffset = 0
            RowClockTimes = If(R1 <= 6, Week1Clock, Week2Clock)
            ClockOffCount = 0
            R2 = RowClockTimes.Days(R1 Mod 7).Entries.IndexOf(subUse.Rows(RowIndex).StaffCode)
            If R2 <> -1 Then
                MaxR3 = RowClockTimes.Days(R1 Mod 7).Entries(R2).ClockTimes.Count - 1
                For R3 = 0 To MaxR3
                    ' Every time before the clock-off threshold is counted as a clock-off for this
                    ' day.
                    If RowClockTimes.Days(R1 Mod 7).Entries(R2).ClockTimes(R3).Time < GarviDex.BusinessHours.ClockBeforeThisTimeIsClockOff Then
                        ClockOffCount += 1
                    End If
                Next R3
                ' An odd clock-off count adds a blank cell, shifting this day's times one column
                ' right.
                If ClockOffCount Mod 2 = 1 Then
                    ColOffset = 1
                    Row.Cells.AddText("")
                End If
            End If

            ' Reducing the loop by ColOffset keeps each row at MaxDayRoles + 2 cells, matching the
            ' heading.
            MaxDay = MaxDayRoles - 1 - ColOffset
            For C3 = 0 To MaxDay
                ' Slots beyond the day's entries, or days with no entry, are filled with blanks.
                If R2 <> -1 AndAlso C3 < RowClockTimes.Days(R1 Mod 7).Entries(R2).ClockTimes.Count Then
                    Row.Cells.AddText(RowClockTimes.Days(R1 Mod 7).Entries(R2).ClockTimes(C3).Time.ToString(False, False))
                Else
                    Row.Cells.AddText("")
                End If
            Next C3

            'Now we need to Split that list into 2 Separate Lists, 1 for ClockIN, and 1 for ClockOut
            'This will be done for each day.
            NewList = New List(Of WelroDex.clClockTimes.clClock)
            TempList = New List(Of WelroDex.clClockTimes.clClock)
            If R2 <> -1 Then
                IN1 = 0
                Do While IN1 <= RowClockTimes.Days(R1 Mod 7).Entries(R2).ClockTimes.Count - 1
                    ClockTime = RowClockTimes.Days(R1 Mod 7).Entries(R2).ClockTimes(IN1)
                    NextClockTime = Nothing
                    'If there is no matching clock in or clock out, we add a null entry to the other list to compensate
                    'So that when we are comparing the data, they will aline
                    '{  Clock In, Clock Out  }  <---Lists
                    '{  0900,	Null	}
                    '{  Null,		1500 }
                    '{  1700,	2100	}
                    If RowClockTimes.Days(R1 Mod 7).Entries(R2).ClockTimes(IN1).Time < GarviDex.BusinessHours.ClockBeforeThisTimeIsClockOff Then
                        NewList.Add(Nothing)
                        TempList.Add(ClockTime)
                    ElseIf ClockTime.IsClockIn Then
                        NewList.Add(ClockTime)
                        TempList.Add(NextClockTime)
                        ' A clock-in takes the next time as its clock-out only when that time is
                        ' not itself a clock-in. For [in A, out B, in C] the lists become [A, C]
                        ' and [B, Nothing].
                        If IN1 + 1 < RowClockTimes.Days(R1 Mod 7).Entries(R2).ClockTimes.Count Then
                            NextClockTime = RowClockTimes.Days(R1 Mod 7).Entries(R2).ClockTimes(IN1 + 1)
                            If Not NextClockTime.IsClockIn Then
                                ' The extra step skips the clock-out that has just been paired, so
                                ' it is not read again as its own entry.
                                IN1 += 1
                                TempList(TempList.Count - 1) = NextClockTime
                            End If
                        End If
                    Else
                        ' A clock-out with no preceding clock-in is stored with a Nothing
                        ' clock-in.
                        NewList.Add(Nothing)
                        TempList.Add(ClockTime)
                    End If
                    IN1 += 1
                Loop
            End If

            MaxTime = 0
            MaxDayRows = NewList.Count - 1
            For EntryIndex = 0 To MaxDayRows
                ClockInTime = NewList(EntryIndex)
                ClockOutTime = TempList(EntryIndex)
                If ClockInTime IsNot Nothing Then
                    If ClockOutTime IsNot Nothing Then
                        ' Only complete pairs add to the total; half-filled pairs add nothing.
                        MaxTime += ClockOutTime.Time - ClockInTime.Time
                    End If
                End If
            Next EntryIndex

            If MaxTime <> 0 Then
                ' The summed differences are divided by 60 and formatted with a looked-up format
                ' string; a zero total leaves the cell blank.
                Row.Cells.AddText(Format(MaxTime / 60, StringTable.StringTable.GetMessageText(134282)))
            Else
                Row.Cells.AddText("")
            End If

            Section.Rows.Add(Row)
        Next R1
#End Region

        ' Column 0, holding the date, is left-aligned.
        Section.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
        ' Columns 1 to MaxDayRoles + 1 hold the clock times and the total, and are centred.
        MaxC = MaxDayRoles + 1
        For E = 1 To MaxC
            Section.ApplyColumnStyle(E, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        Next E

        ' The section is only appended after every row and column style is in place.
        PrintData.Sections.Add(Section)

    End Sub

End Module
End Namespace
