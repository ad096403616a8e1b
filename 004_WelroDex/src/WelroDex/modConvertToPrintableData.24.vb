' Turns weekly roster data into printable rows and sections for a compact roster printout.
' BuildRosterRows converts one roster row into a block of print rows: a name column, one cell per
' day per split row, and an optional total-hours column. It appends to the section only the rows
' that hold data. ConvertMgmtData creates the result object and passes it to BuildRosterSection
' once per department, or once for a given department list. Both methods read shared settings from
' LocOpts.Roster, LocOpts.Printing, GarviDex, SiteSettings and Colours rather than taking them as
' arguments.
Imports C1.C1Report
Imports WelroDex.modEnums
Imports System.Drawing.Printing
Imports System.Math

Namespace WelroDex
Partial Public Module modConvertToPrintableData

    ''' <summary>
    ''' Appends rows for one roster row to CurrentSection.Rows. StaffIndex -1 marks a row with no
    ''' staff member: it gets the fixed label text instead of a name, and all of its hours are
    ''' counted. SkipRows is consulted only when has_extra_data is True. Dept is used only to colour
    ''' empty cells. The number of rows can grow while days are filled in, so every later loop goes
    ''' by MaxRowSpan, not by the first count.
    ''' </summary>
    Private Sub BuildRosterRows(ByRef CurrentSection As clPrintData.SectionDetail, ByVal Dept As String, ByVal StaffIndex As Integer, ByVal PrintOwnName As Boolean, Row As clHoursRoster.clRow, BreakPrinting As enmBreakPrinting, CurrentStaffMember As clStaff, ByVal UseNoNamePrinting As Boolean, pg As clGroups.clPayGroup, ByVal has_extra_data As Boolean, SkipRows As List(Of Integer))
        ' Starts at 1, so the block has at least one row even when every day has no splits.
        Dim MaxRowSpan As Integer = 1
        ' Holds minutes, not hours, summed over the whole week. It is divided by 60 only when the
        ' total is printed.
        Dim printBreakAfterGroupTotalHours As Single = 0
        Dim cols() As clPrintData.RowDetail
        Dim CellText As String
        Dim CurrentRowSpan As Integer
        Dim dp_mex_DeptColours As Color
        Dim dp_mex_DeptColoursText As Color
        Dim TextColBack As Color
        Dim TextColFore As Color

        ' find the number of rows required for the entire sheet
        ' loop through days
        For CurrentDay As Integer = 0 To 6
            ' The block is as tall as the busiest day. For example, if Monday has 1 split, Tuesday
            ' 3 and the other days none, MaxRowSpan is 3.
            CurrentRowSpan = Row.Days(CurrentDay).LongPrintedSplitCount(Groups.GetPayGroupAt(Now), GarviDex.SplitBreakDifferential, StaffIndex, CurrentStaffMember)
            If CurrentRowSpan > MaxRowSpan Then
                MaxRowSpan = CurrentRowSpan
            End If
        Next

        ' Zero-based, one RowDetail per printed row.
        ReDim cols(MaxRowSpan - 1)
        ' get the name across the days
        CellText = ""
        For RowNum As Integer = 0 To (MaxRowSpan - 1)
            cols(RowNum) = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            ' Cell 0 of each row is the name column. Only the first row of a real staff member
            ' shows the name; later rows and unassigned rows get the fixed message text.
            CellText = CStr(IIf(StaffIndex = -1 OrElse RowNum > 0, StringTable.StringTable.GetMessageText(247586), StaffName(CurrentStaffMember, True, PrintOwnName, Row.StaffCode, False, False, "", False)))
            ' The name cell is still added with empty text, so the day cells stay in their
            ' columns.
            If UseNoNamePrinting Then
                CellText = ""
            End If
            cols(RowNum).Cells.AddText(CellText)
        Next
        For DayNum As Integer = 0 To 6
            With Row.Days(DayNum)
                ' A day listed in SkipRows while extra data is present gets no cells in any row
                ' and adds nothing to the total hours.
                If Not has_extra_data OrElse Not SkipRows.Contains(DayNum) Then
                    Dim Splits As clHoursRoster.clSplits = Row.Days(DayNum).LongPrintedSplits(Groups.GetPayGroupAt(Now), GarviDex.SplitBreakDifferential, StaffIndex, CurrentStaffMember)
                    Dim buttonQualification As String = ""
                    Dim ShiftQUals As String = ""
                    ' The qualification text is built once per day and put before the text of
                    ' every split on that day. Each non-empty qualification is wrapped between two
                    ' message texts; empty entries are skipped.
                    If LocOpts.Roster.PrintQualifications Then
                        For qualitem As Integer = 0 To .ShiftQualifications.Count - 1
                            If .ShiftQualifications(qualitem).ToString <> "" Then
                                buttonQualification = .ShiftQualifications(qualitem).ToString
                                ShiftQUals &= StringTable.StringTable.GetMessageText(247604) + buttonQualification + StringTable.StringTable.GetMessageText(4824)
                            End If
                        Next
                    End If

                    For RowNum As Integer = 0 To (MaxRowSpan - 1)
                        ' Rows below the day's last split, and every row of a day with no roster
                        ' splits, get an empty cell. For example, with MaxRowSpan 3 and one split
                        ' on the day, rows 1 and 2 are empty.
                        If Not RowNum <= Splits.Count - 1 OrElse .RosterSplits Is Nothing OrElse .RosterSplits.Count = 0 Then
                            'split does not exist
                            cols(RowNum).Cells.AddText("")
                            ' Colours come from the first department found for Dept and the staff
                            ' code, and are applied through the row's first cell.
                            If GarviDex.colourCodeButtons Then
                                Colours.GetDeptColours(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Dept, Row.StaffCode), dp_mex_DeptColours, dp_mex_DeptColoursText)
                                cols(RowNum).Cells(0).Body.SetColours(dp_mex_DeptColoursText, dp_mex_DeptColours)
                            End If
                        Else
                            'split exists
                            'get the shift start and end times
                            Dim rowstuff As New clPrintData.CellDetail
                            Dim start As String = ""
                            Dim ends As String = ""
                            ' Both ends are moved earlier by SubtractMinutesFromPrintedRoster
                            ' before formatting. These shifted values feed the numeric times in
                            ' the normal cell text.
                            start = (Splits(RowNum).Span.StartTime - GarviDex.SubtractMinutesFromPrintedRoster).ToString(True, True)
                            ends = (Splits(RowNum).Span.EndTime - GarviDex.SubtractMinutesFromPrintedRoster).ToString(True, True)

                            'get the text
                            If Splits(RowNum).IsLastSplitForDay Then
                                Select Case .EndTimeType
                                    Case enmSplitEnds.UNTIL_CLOSE
                                        ends = StringTable.StringTable.GetMessageText(36414)
                                    Case enmSplitEnds.UNTIL_REQUIRED
                                        ends = StringTable.StringTable.GetMessageText(247614)
                                End Select
                            End If
                            ' The split's own end type is checked after the day-level type, so it
                            ' wins where both set the end. FROM_OPEN variants replace the start
                            ' only on row 0, and UNTIL_CLOSE variants replace the end only on the
                            ' last split's row. UNTIL_REQUIRED replaces the end on every row. For
                            ' example, with three FROM_OPEN_UNTIL_CLOSE splits, row 0 gets the
                            ' opening text as its start, row 2 gets the closing text as its end,
                            ' and row 1 keeps its numeric times.
                            Select Case Splits(RowNum).EndShiftType
                                Case enmSplitEnds.UNTIL_CLOSE
                                    ends = StringTable.StringTable.GetMessageText(36414)
                                Case enmSplitEnds.UNTIL_REQUIRED
                                    ends = StringTable.StringTable.GetMessageText(247614)
                                Case enmSplitEnds.FROM_OPEN
                                    start = StringTable.StringTable.GetMessageText(26142)
                                Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                    If RowNum = 0 Then
                                        start = StringTable.StringTable.GetMessageText(26142)
                                    End If
                                    If RowNum = (Splits.Count - 1) Then
                                        ends = StringTable.StringTable.GetMessageText(36414)
                                    End If
                                Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                    If RowNum = 0 Then
                                        start = StringTable.StringTable.GetMessageText(26142)
                                    End If
                                    ends = StringTable.StringTable.GetMessageText(247614)
                                Case enmSplitEnds.FIRST_PATIENT
                                    If RowNum = 0 Then
                                        start = StringTable.StringTable.GetMessageText(247626)
                                    End If
                                Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                    If RowNum = 0 Then
                                        start = StringTable.StringTable.GetMessageText(247626)
                                    End If
                                    If RowNum = (Splits.Count - 1) Then
                                        ends = StringTable.StringTable.GetMessageText(36414)
                                    End If
                                Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                    If RowNum = 0 Then
                                        start = StringTable.StringTable.GetMessageText(247626)
                                    End If
                                    ends = StringTable.StringTable.GetMessageText(247614)
                            End Select

                            CellText = ""

                            Dim byDept As String = ""

                            Dim RoleCode As String = ""
                            byDept = Splits(RowNum).Department
                            RoleCode = Splits(RowNum).RoleType

                            Dim deptText As String
                            ' Empty when the split has no department; otherwise the department
                            ' name plus the separator message used in every text part below.
                            deptText = If(byDept = "", "", byDept & StringTable.StringTable.GetMessageText(4824))

                            Dim timeText As String
                            ' Start and end joined by the range message text; either may already
                            ' be one of the replacement texts above.
                            timeText = start & StringTable.StringTable.GetMessageText(25248) & ends

                            ' get the group split
                            Dim grptext As String
                            ' Role codes of 11 or more characters are cut to their first 10; a
                            ' code of exactly 10 characters is kept whole. For example, a
                            ' 12-character code prints as its first 10 characters followed by the
                            ' separator.
                            grptext = CStr(If(RoleCode = "", "", IIf((RoleCode.Length >= 11), Left(RoleCode, 10), RoleCode) & StringTable.StringTable.GetMessageText(4824)))

                            ' Colour precedence: UseDeptColors wins over every
                            ' CompactPrintingColour mode. For a role code, those not in
                            ' SiteSettings.Allowances take pay-group colours and those in it take
                            ' role colours. If no branch sets colours, the cell keeps the defaults
                            ' of a new CellDetail.
                            If LocOpts.Roster.UseDeptColors Then
                                If byDept <> "" Then
                                    Colours.GetDeptColours(byDept, TextColBack, TextColFore)
                                    rowstuff.Body.SetColours(TextColFore, TextColBack)
                                End If
                            ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.ROLE_DEPT_COLOUR Then
                                If RoleCode <> "" Then
                                    If SiteSettings.Allowances.IndexOf(RoleCode) = -1 Then
                                        Colours.GetPayGroupColColours(RoleCode, TextColBack, TextColFore)
                                    Else
                                        Colours.GetRoleColours(RoleCode, TextColBack, TextColFore)
                                    End If
                                    rowstuff.Body.SetColours(TextColFore, TextColBack)
                                ElseIf byDept <> "" Then
                                    Colours.GetDeptColours(byDept, TextColBack, TextColFore)
                                    rowstuff.Body.SetColours(TextColFore, TextColBack)
                                End If
                            ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.ROLE_COLOUR Then
                                If RoleCode <> "" Then
                                    If SiteSettings.Allowances.IndexOf(RoleCode) = -1 Then
                                        Colours.GetPayGroupColColours(RoleCode, TextColBack, TextColFore)
                                    Else
                                        Colours.GetRoleColours(RoleCode, TextColBack, TextColFore)
                                    End If
                                    rowstuff.Body.SetColours(TextColFore, TextColBack)
                                End If
                            ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.DEPT_COLOUR Then
                                If byDept <> "" Then
                                    Colours.GetDeptColours(byDept, TextColBack, TextColFore)
                                    rowstuff.Body.SetColours(TextColFore, TextColBack)
                                End If
                            ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.QUALIFICATION_COLOUR Then
                                ' Uses the day's first qualification even when its text is empty,
                                ' unlike the text built above, which skips empty ones.
                                If .ShiftQualifications.Count > 0 Then
                                    Colours.GetQualificationColours(.ShiftQualifications(0), TextColBack, TextColFore)
                                    rowstuff.Body.SetColours(TextColFore, TextColBack)
                                End If
                            End If

                            ' Every layout ends with the qualification text and then the time
                            ' range. Any layout not listed here gets the same parts as
                            ' DEPT_ROLE_TIME.
                            If LocOpts.Roster.CompactPrint = enmCompactPrinting.GROUP_DEPT_TIME Then
                                CellText = grptext + ShiftQUals + timeText
                            ElseIf LocOpts.Roster.CompactPrint = enmCompactPrinting.DEPT_TIME Then
                                CellText = deptText + ShiftQUals + timeText
                            ElseIf LocOpts.Roster.CompactPrint = enmCompactPrinting.DEPT_ROLE_TIME Then
                                CellText = deptText + grptext + ShiftQUals + timeText
                            ElseIf LocOpts.Roster.CompactPrint = enmCompactPrinting.TIME_ONLY Then
                                CellText = ShiftQUals + timeText
                            Else
                                CellText = deptText + grptext + ShiftQUals + timeText
                            End If

                            ' Break minutes belong to the whole day, so they are appended only to
                            ' row 0's text.
                            Dim breaks As Integer = Row.Days(DayNum).RosterBreakMinutes

                            If RowNum = 0 AndAlso BreakPrinting <> enmBreakPrinting.DO_NOT_PRINT_BREAKS AndAlso breaks > 0 Then
                                Select Case BreakPrinting
                                    Case enmBreakPrinting.PRINT_BREAK_HOURS
                                        ' Worked cases: 45 gives "45" plus the minute suffix; 120
                                        ' gives "2" plus the hour suffix; 90 gives "1", the
                                        ' joining text, "30" and the minute suffix. The division
                                        ' gives a fractional value, and Truncate drops the
                                        ' fraction.
                                        If breaks < 60 Then
                                            CellText = CellText & StringTable.StringTable.GetMessageText(4824) & breaks.ToString() & StringTable.StringTable.GetMessageText(247646)
                                        Else
                                            If (breaks Mod 60) = 0 Then
                                                CellText = CellText & StringTable.StringTable.GetMessageText(4824) & Truncate(breaks / 60).ToString() & StringTable.StringTable.GetMessageText(247660)
                                            Else
                                                CellText = CellText & StringTable.StringTable.GetMessageText(4824) & Truncate(breaks / 60).ToString() & StringTable.StringTable.GetMessageText(247674) & (breaks Mod 60).ToString() & StringTable.StringTable.GetMessageText(247646)
                                            End If
                                        End If
                                    Case enmBreakPrinting.PRINT_BREAK_TIMES
                                        Dim BreakStartAndEndPrinted As Boolean = False
                                        ' Appends only the first positive gap between consecutive
                                        ' unshifted roster splits, then stops the search.
                                        For CurrentSplit As Integer = 0 To .RosterSplits.Count - 1
                                            If CurrentSplit + 1 < .RosterSplits.Count AndAlso .RosterSplits(CurrentSplit + 1).Span.StartTime - .RosterSplits(CurrentSplit).Span.EndTime > 0 Then
                                                CellText = CellText & StringTable.StringTable.GetMessageText(247680) & .RosterSplits(CurrentSplit).Span.EndTime.ToString(True, True) & StringTable.StringTable.GetMessageText(25248) & .RosterSplits(CurrentSplit + 1).Span.StartTime.ToString(True, True)
                                                BreakStartAndEndPrinted = True
                                                Exit For
                                            End If
                                        Next CurrentSplit
                                        ' Runs only when no positive gap exists but there are at
                                        ' least two splits. If splits 0 and 1 touch and a third
                                        ' split exists, it prints split 1's end and split 2's
                                        ' start; otherwise it prints split 0's end and split 1's
                                        ' start.
                                        If BreakStartAndEndPrinted = False AndAlso .RosterSplits.Count > 1 Then
                                            If .RosterSplits(0).Span.EndTime = .RosterSplits(1).Span.StartTime AndAlso .RosterSplits.Count > 2 Then
                                                CellText = CellText & StringTable.StringTable.GetMessageText(247680) & .RosterSplits(1).Span.EndTime.ToString(True, True) & StringTable.StringTable.GetMessageText(25248) & .RosterSplits(2).Span.StartTime.ToString(True, True)
                                            Else
                                                CellText = CellText & StringTable.StringTable.GetMessageText(247680) & .RosterSplits(0).Span.EndTime.ToString(True, True) & StringTable.StringTable.GetMessageText(25248) & .RosterSplits(1).Span.StartTime.ToString(True, True)
                                            End If

                                        End If
                                        ' Merge case: at least three splits, both of the first two
                                        ' gaps shorter than SplitBreakDifferential, and splits 0
                                        ' and 1 sharing role and department. For example, with a
                                        ' differential of 30, splits 9:00–12:00, 12:15–17:00 and
                                        ' 17:10–18:00 with the same role give gaps of 15 and 10
                                        ' minutes, so splits 0 and 1 print as one cell with their
                                        ' break, and split 2 goes in the next row.
                                        If .RosterSplits.Count > 2 AndAlso .RosterSplits(1).Span.StartTime - .RosterSplits(0).Span.EndTime < GarviDex.SplitBreakDifferential AndAlso .RosterSplits(2).Span.StartTime - .RosterSplits(1).Span.EndTime < GarviDex.SplitBreakDifferential AndAlso .RosterSplits(0).RoleType = .RosterSplits(1).RoleType AndAlso .RosterSplits(0).Department = .RosterSplits(1).Department Then
                                            Dim NewDetail As New clPrintData.CellDetail

                                            ' Colours the merged cell by split 0's role unless
                                            ' department colours are on; otherwise by its
                                            ' department, if it has one.
                                            If CStr(.RosterSplits(0).RoleType) <> "" AndAlso Not LocOpts.Roster.UseDeptColors Then
                                                If SiteSettings.Allowances.IndexOf(.RosterSplits(0).RoleType) = -1 Then
                                                    Colours.GetPayGroupColColours(.RosterSplits(0).RoleType, TextColBack, TextColFore)
                                                Else
                                                    Colours.GetRoleColours(.RosterSplits(0).RoleType, TextColBack, TextColFore)
                                                End If
                                                NewDetail.Body.SetColours(TextColFore, TextColBack)
                                            ElseIf CStr(.RosterSplits(0).Department) <> "" Then
                                                Colours.GetDeptColours(.RosterSplits(0).Department, TextColBack, TextColFore)
                                                NewDetail.Body.SetColours(TextColFore, TextColBack)
                                            End If
                                            ' The merged text is split 0's start to split 1's end,
                                            ' then either the separator and the current row's
                                            ' RoleCode or a department prefix, and then the break
                                            ' between splits 0 and 1 in the form used by the
                                            ' break-times option.
                                            CellText = If(RoleCode <> "", .RosterSplits(0).Span.StartTime.ToString(True, True) & StringTable.StringTable.GetMessageText(25248) & .RosterSplits(1).Span.EndTime.ToString(True,
                                       True) & StringTable.StringTable.GetMessageText(4824) & RoleCode & StringTable.StringTable.GetMessageText(247680) & .RosterSplits(0).Span.EndTime.ToString(True, True) & StringTable.StringTable.GetMessageText(25248) & .RosterSplits(1).Span.StartTime.ToString(True,
                                       True), If(byDept <> "", byDept & StringTable.StringTable.GetMessageText(4824), "") & .RosterSplits(0).Span.StartTime.ToString(True, True) & StringTable.StringTable.GetMessageText(25248) & .RosterSplits(1).Span.EndTime.ToString(True, True) & StringTable.StringTable.GetMessageText(247680) & .RosterSplits(0).Span.EndTime.ToString(True, True) & StringTable.StringTable.GetMessageText(25248) & .RosterSplits(1).Span.StartTime.ToString(True, True))
                                            NewDetail.Body.Text = CellText
                                            ' The merged cell is added directly, so the current
                                            ' row gets its day cell here rather than at the end of
                                            ' the split branch.
                                            cols(RowNum).Cells.Add(NewDetail)
                                            ' Moves to the next row so that split 2's cell, added
                                            ' after the Select, lands below the merged cell. The
                                            ' loop's own step then moves on from that row.
                                            RowNum += 1
                                            ' When no row is left, the block grows by one row, and
                                            ' MaxRowSpan is raised so the height and output loop
                                            ' below covers it. The new row gets DayNum + 1 empty
                                            ' cells: one for the name column and one per earlier
                                            ' day. For example, on the third day (DayNum 2) it
                                            ' gets three empty cells, and split 2 becomes the
                                            ' fourth cell.
                                            If RowNum >= cols.Count Then
                                                MaxRowSpan += 1
                                                ReDim Preserve cols(RowNum)
                                                cols(RowNum) = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                                                'put blanks in the name column (because there is a border)
                                                For cl As Integer = 0 To DayNum
                                                    cols(RowNum).Cells.AddText("")
                                                Next
                                            End If
                                            ' These colours go on rowstuff, which is the cell that
                                            ' carries split 2's text into the next row.
                                            If CStr(.RosterSplits(2).RoleType) <> "" AndAlso Not LocOpts.Roster.UseDeptColors Then
                                                If SiteSettings.Allowances.IndexOf(.RosterSplits(2).RoleType) = -1 Then
                                                    Colours.GetPayGroupColColours(.RosterSplits(2).RoleType, TextColBack, TextColFore)
                                                Else
                                                    Colours.GetRoleColours(.RosterSplits(2).RoleType, TextColBack, TextColFore)
                                                End If
                                                rowstuff.Body.SetColours(TextColFore, TextColBack)
                                            ElseIf CStr(.RosterSplits(2).Department) <> "" Then
                                                Colours.GetDeptColours(.RosterSplits(2).Department, TextColBack, TextColFore)
                                                rowstuff.Body.SetColours(TextColFore, TextColBack)
                                            End If
                                            ' Split 2's text is its own time range followed by its
                                            ' role, or, with no role, its department prefix
                                            ' followed by the range.
                                            CellText = If(.RosterSplits(2).RoleType <> "", .RosterSplits(2).Span.StartTime.ToString(True, True) & StringTable.StringTable.GetMessageText(25248) & .RosterSplits(2).Span.EndTime.ToString(True,
              True) & StringTable.StringTable.GetMessageText(4824) & .RosterSplits(2).RoleType, If(.RosterSplits(2).Department <> "", .RosterSplits(2).Department & StringTable.StringTable.GetMessageText(4824), "") & .RosterSplits(2).Span.StartTime.ToString(True, True) & StringTable.StringTable.GetMessageText(25248) & .RosterSplits(2).Span.EndTime.ToString(True, True))
                                        End If
                                End Select
                            End If

                            ' Holds either the normal split text or, after a merge, split 2's
                            ' text.
                            rowstuff.Body.Text = CellText

                            cols(RowNum).Cells.Add(rowstuff)
                        End If
                    Next
                    ' Adds the minutes of every roster split on the day. For a real staff member,
                    ' a split is left out when its role, looked up in the staff member's pay
                    ' group, is marked NoRosterPrint; a role not found there still counts.
                    If LocOpts.Roster.PrintTotalHours Then
                        For CurrentSplit As Integer = 0 To .RosterSplits.Count - 1
                            Dim grpIdx As Integer = -1
                            If StaffIndex <> -1 Then grpIdx = pg.IndexOfRole(.RosterSplits(CurrentSplit).RoleType, CurrentStaffMember(StaffIndex).PayGroup)
                            If grpIdx = -1 OrElse Not pg.Roles(grpIdx).NoRosterPrint Then
                                printBreakAfterGroupTotalHours += .RosterSplits(CurrentSplit).Span.Minutes
                            End If
                        Next
                    End If
                End If
            End With
        Next
        ' The temporary Label exists only to provide a Graphics object for measuring text; it is
        ' disposed with the font at the end.
        Dim lbl As New Label
        Dim lblGraphics As Graphics = lbl.CreateGraphics
        Dim measureFont As New Font(StringTable.StringTable.GetMessageText(35834), 9, FontStyle.Regular)
        ' Reference width of a fixed message text at 9 point in the font named by a message text.
        ' It is the base of the wrap width used for every row.
        Dim refTextWidth As Integer = CInt(lblGraphics.MeasureString(StringTable.StringTable.GetMessageText(247692), measureFont).Width)
        For RowNum As Integer = 0 To (MaxRowSpan - 1)
            If LocOpts.Roster.PrintTotalHours Then    'Print bottom hours for each section
                ' The weekly total goes only in the block's last row, and only when it is
                ' positive; other rows get an empty cell so the columns line up. For example, 2280
                ' minutes prints as 38 hours, using the format string from the message table.
                If RowNum = MaxRowSpan - 1 AndAlso printBreakAfterGroupTotalHours > 0 Then
                    cols(RowNum).Cells.AddText(Format(printBreakAfterGroupTotalHours / 60, StringTable.StringTable.GetMessageText(17134)))
                Else
                    cols(RowNum).Cells.AddText("")
                End If
            End If
            Dim foundData As Boolean = False
            Dim longestText As String = ""
            Dim availWidth As Integer = refTextWidth
            Dim leftMargin As Single = LocOpts.Printing.LeftMargin
            Dim rightMargin As Single = LocOpts.Printing.RightMargin
            ' The margin sum less 1 is shared over the row's cells, and 38 times that share is
            ' taken from the reference width. For example, margins of 1 and 1 with 9 cells give
            ' about 0.11 per cell, so the width drops by about 4.
            Dim avgEachWidth As Single = (leftMargin + rightMargin - 1) / cols(RowNum).Cells.Count
            availWidth = CInt(availWidth - (avgEachWidth * 38))
            ' Starts at cell 1, so the name column counts neither as data nor for height. A cell
            ' equal to the format message text also does not count as data.
            For i As Integer = 1 To cols(RowNum).Cells.Count - 1
                If cols(RowNum).Cells(i).Body.Text <> "" AndAlso cols(RowNum).Cells(i).Body.Text <> StringTable.StringTable.GetMessageText(17134) AndAlso Not foundData Then
                    foundData = True
                End If
                If cols(RowNum).Cells(i).Body.Text.Length > longestText.Length Then
                    longestText = cols(RowNum).Cells(i).Body.Text
                End If
                ' The height is measured for the longest text seen so far in the row, wrapped at
                ' availWidth. The last pass sets the final height, which matches the longest cell.
                Dim newRowHeight As Integer = CInt(lblGraphics.MeasureString(longestText, measureFont, availWidth).Height)

                ' Ultra-compact rows take the measured height as is. Otherwise rows keep a minimum
                ' of 30 unless their name cell is empty, in which case short rows may shrink to
                ' the measured height.
                If LocOpts.Roster.UltraCompactRowsInCompactRoster Then
                    cols(RowNum).Height = newRowHeight
                Else
                    If newRowHeight < 30 Then
                        If cols(RowNum).Cells(0).Body.Text = "" Then
                            cols(RowNum).Height = newRowHeight
                        Else
                            cols(RowNum).Height = 30
                        End If
                    Else
                        cols(RowNum).Height = newRowHeight
                    End If
                End If
            Next
            ' Rows whose day and total cells are all empty are dropped, even the first row with
            ' the staff name.
            If foundData Then

                CurrentSection.Rows.Add(cols(RowNum))

            End If
        Next
        ' Releases the font, the Graphics object and the Label created for measuring.
        measureFont.Dispose()
        lblGraphics.Dispose()
        lbl.Dispose()
    End Sub

    ''' <summary>
    ''' Returns one clPrintData for the management printout. With SendByDepartment, it builds one
    ''' section per entry in GarviDex.Departments and ignores the Departments argument. Otherwise it
    ''' builds a single section for the given list. Sections are appended in department order to the
    ''' same result.
    ''' </summary>
    Public Function ConvertMgmtData(ByVal StartDate As Date, grpUse As clGroups.clPayGroup, useBudget As clSubmitted, Departments As List(Of String), SendByDepartment As Boolean, ShowSurnameLast As Boolean, IsRotating As Boolean, RotationWeek As Integer, IsTemplate As Boolean, TemplateName As String, DoNotPrintUnassignedShiftsOnRoster As Boolean, IsSecondWeek As Boolean, IsProjected As Boolean, AllowedToViewFinancials As Boolean, stfUse As clStaff) As clPrintData
        ' Assigning to the function name creates the return value; it is then passed to
        ' BuildRosterSection as the object that sections are added to.
        ConvertMgmtData = New clPrintData
        If SendByDepartment = True Then
            ' Each department is wrapped in a one-item list so BuildRosterSection handles it as a
            ' department list of its own. If GarviDex.Departments is empty, the result has no
            ' sections.
            For CurrentDepartment As Integer = 0 To GarviDex.Departments.Count - 1
                Dim newDept As New List(Of String)
                newDept.Add(GarviDex.Departments(CurrentDepartment).Name)
                BuildRosterSection(StartDate, grpUse, useBudget, ConvertMgmtData, newDept, ShowSurnameLast, IsRotating, RotationWeek, IsTemplate, TemplateName, DoNotPrintUnassignedShiftsOnRoster, IsSecondWeek, IsProjected, AllowedToViewFinancials, stfUse)
            Next
        Else
            BuildRosterSection(StartDate, grpUse, useBudget, ConvertMgmtData, Departments, ShowSurnameLast, IsRotating, RotationWeek, IsTemplate, TemplateName, DoNotPrintUnassignedShiftsOnRoster, IsSecondWeek, IsProjected, AllowedToViewFinancials, stfUse)
        End If

    End Function

End Module
End Namespace
