' Turns a roster row into printable data. RequiresSplitRow reports whether any day mixes
' departments, roles or long gaps between its splits. AddStaffRow builds one print row from a name
' cell, up to seven day cells and an optional total, then sizes it and appends it to a section.
' AddStaffRow reads shared LocOpts, GarviDex and SiteSettings values for layout, colours and time
' offsets. It indexes row.Days from 0 to 6, so each row it receives needs at least seven days.
Namespace WelroDex
Partial Public Module modConvertToPrintableData

    ''' <summary>
    ''' Returns True at the first day whose consecutive splits differ in Department, differ in
    ''' RoleType by CompareStrings, or are separated by a gap. A row with no such day returns False.
    ''' </summary>
    Private Function RequiresSplitRow(ByVal row As clHoursRoster.clRow) As Boolean

        Dim DayCount As Integer = row.Days.Count - 1
        Dim CurrentDay As clHoursRoster.clDay = Nothing
        Dim LastSplit As Integer = 0

        For i As Integer = 0 To DayCount

            ' Only days with at least two splits have a neighbouring pair to compare; days with
            ' zero or one split are skipped.
            If SplitCount(row.Days(i).RosterSplits) > 1 Then

                LastSplit = SplitCount(row.Days(i).RosterSplits) - 1

                For s As Integer = 0 To LastSplit

                    CurrentDay = row.Days(i)

                    ' The last split has no successor, so each split s is compared only with split
                    ' s + 1.
                    If s <> SplitCount(CurrentDay.RosterSplits) - 1 Then

                        ' For the gap check, only a gap strictly greater than
                        ' GetSplitBreakDifferential(GarviDex) forces a split row. An equal gap
                        ' still shares the row.
                        If CurrentDay.RosterSplits(s).Department <> CurrentDay.RosterSplits(s + 1).Department Then
                            Return True
                        ElseIf CompareStrings(CurrentDay.RosterSplits(s).RoleType, CurrentDay.RosterSplits(s + 1).RoleType, False) <> 0 Then
                            Return True
                        ElseIf DifferenceMinutes(CurrentDay.RosterSplits(s).Span.EndTime, CurrentDay.RosterSplits(s + 1).Span.StartTime) > GetSplitBreakDifferential(GarviDex) Then
                            Return True
                        End If

                    End If

                    CurrentDay = Nothing

                Next

            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' Builds one RowDetail: cell 0 is the name, then one cell for each day index 0 to 6 that isn't
    ''' suppressed, then a total cell when PrintTotalHours is on. The row is added to Sect only if
    ''' the check at the end finds printable text. A CurrentEmployee of -1 also turns off the pay
    ''' group lookup for hours.
    ''' </summary>
    Private Sub AddStaffRow(ByRef Sect As clPrintData.SectionDetail, ByVal Department As String, ByVal CurrentEmployee As Integer, ByVal isPayGroup As Boolean, ByVal row As clHoursRoster.clRow, ByVal PrintBreaks As modEnums.enmBreakPrinting, ByVal Staff As clStaff, ByVal ShowStaffNames As Boolean, ByVal PayGroups As clGroups.clPayGroup, ByVal warnWithHours As Boolean, ByVal WarnWithHoursDayIndexes As List(Of Integer))

        Dim DepartmentRow As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        Dim TotalHours As Single = 0

        Dim IsNewStaffMember As Boolean = CurrentEmployee = -1
        Dim Instead As String = "(Instead)"
        Dim oStaff = Staff
        Dim AgencyOnManualRoster = True
        Dim SupressStaffCode As Boolean = isPayGroup
        Dim WardCode As String = row.StaffCode
        Dim CuratorMode As Boolean = False
        Dim PrintingCurators As Boolean = False
        Dim CuratorNames As String = ""

        ' A CurrentEmployee of -1 prints "(Instead)"; otherwise StaffName formats the staff member
        ' with the flags above. IIf evaluates both arguments, so StaffName is called even for -1.
        Dim staffname As String = CStr(IIf(IsNewStaffMember, Instead, _comodMain.StaffName(oStaff, AgencyOnManualRoster, SupressStaffCode, WardCode, CuratorMode, PrintingCurators, CuratorNames, False)))
        ' With ShowStaffNames True the name cell is blanked, which also lifts the 30-unit minimum
        ' row height applied later.
        If ShowStaffNames = True Then staffname = ""

        DepartmentRow.Cells.AddText(staffname, -1, -1, -1, False, Nothing)

        ' The name cell takes the colours of the first department name derived from Department and
        ' the row's StaffCode.
        If GarviDex.colourCodeButtons Then

            Dim HeaderColour As Color
            Dim HeaderText As Color
            Colours.GetDeptColours(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Department, row.StaffCode), HeaderText, HeaderColour)
            DepartmentRow.Cells(0).Body.SetColours(HeaderColour, HeaderText)

        End If

        Dim backColor As Color
        Dim foreColor As Color

        Dim DayIndex As Integer = 0
        Dim Day As clHoursRoster.clDay
        ' Walks exactly seven day indexes, so row.Days must hold at least seven entries.
        While DayIndex <= 6

            Day = row.Days(DayIndex)

            ' A listed day adds no cell and no hours while warnWithHours is set, so the row ends
            ' up with fewer day cells.
            If Not (warnWithHours AndAlso WarnWithHoursDayIndexes.Contains(DayIndex)) Then
                Dim StaffQuals As String = ""
                Dim StaffQualsRollup = ""
                If LocOpts.Roster.PrintQualifications Then

                    ' Each non-empty qualification appends " (" plus its text and a space; for A
                    ' and B the rollup is " (A  (B ". StaffQuals keeps only the last one.
                    For j As Integer = 0 To Day.ShiftQualifications.Count - 1

                        If Day.ShiftQualifications(j).ToString() <> "" Then

                            StaffQuals = Day.ShiftQualifications(j).ToString()
                            StaffQualsRollup &= " (" & StaffQuals & " "

                        End If

                    Next

                End If

                ' A day without splits still adds a two-space cell so later columns stay aligned.
                If Day.RosterSplits Is Nothing OrElse Day.RosterSplits.Count = 0 Then
                    DepartmentRow.Cells.AddText("  ", -1, -1, -1, False, Nothing)
                Else

                    Dim FirstSplitTime As String = ""
                    Dim LastSplitTime As String = ""
                    ' Start of the first split and end of the last, both shifted back by
                    ' SubtractMinutesFromPrintedRoster before formatting.
                    FirstSplitTime = (Day.RosterSplits(0).Span.StartTime - GarviDex.SubtractMinutesFromPrintedRoster).ToString(True, True)
                    LastSplitTime = (Day.RosterSplits(Day.RosterSplits.Count - 1).Span.EndTime - GarviDex.SubtractMinutesFromPrintedRoster).ToString(True, True)

                    ' The day-level end type replaces the time only when the last split is marked
                    ' as the day's last. The split's own EndShiftType is checked afterwards and
                    ' wins when it matches.
                    If Day.RosterSplits(Day.RosterSplits.Count - 1).IsLastSplitForDay Then

                        Select Case Day.EndTimeType

                            Case enmSplitEnds.UNTIL_CLOSE

                                LastSplitTime = "Cls"

                            Case enmSplitEnds.UNTIL_REQUIRED

                                LastSplitTime = "Req"

                        End Select

                    End If

                    Select Case Day.RosterSplits(Day.RosterSplits.Count - 1).EndShiftType

                        Case enmSplitEnds.UNTIL_CLOSE, enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE

                            LastSplitTime = "Cls"

                        Case enmSplitEnds.UNTIL_REQUIRED, enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED, enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED

                            LastSplitTime = "Req"

                    End Select

                    ' The first split's EndShiftType picks the start label; each FROM_OPEN or
                    ' FIRST_PATIENT variant replaces the start time.
                    Select Case Day.RosterSplits(0).EndShiftType

                        Case enmSplitEnds.FROM_OPEN, enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED

                            FirstSplitTime = "Opn"

                        Case enmSplitEnds.FIRST_PATIENT, enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE, enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED

                            FirstSplitTime = Global.StringTable.StringTable.GetMessageText(247626)

                    End Select

                    Dim Cell As New clPrintData.CellDetail

                    Dim Contents As String = ""
                    Dim roleType As String = Day.RosterSplits(0).RoleType
                    Dim time As String = FirstSplitTime & "  " & LastSplitTime
                    ' Roles of 11 or more characters are cut to 10, e.g. "Receptionist" becomes
                    ' "Receptioni"; a non-empty role gets a trailing space.
                    Dim roleType_time As String = If(roleType = "", "", (If(roleType.Length >= 11, Left(roleType, 10), roleType)) & " ")


                    ' Only TIME_ONLY drops the role; TIME_AND_ROLE and any other setting print
                    ' role, qualifications and times in that order.
                    If LocOpts.Roster.CompactPrint = enmCompactPrinting.TIME_AND_ROLE Then
                        Contents = roleType_time & StaffQualsRollup & time
                    ElseIf LocOpts.Roster.CompactPrint = enmCompactPrinting.TIME_ONLY Then
                        Contents = StaffQualsRollup & time
                    Else
                        Contents = roleType_time & StaffQualsRollup & time
                    End If

                    ' DEFAULT_COLOUR and ROLE_COLOUR colour the cell identically, and only when
                    ' all splits share one non-empty role.
                    If LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.DEFAULT_COLOUR And Day.RosterSplits.AllSameRole Then

                        If roleType <> "" Then

                            ' A role absent from SiteSettings.Allowances takes pay group colours;
                            ' a role found there takes role colours.
                            If SiteSettings.Allowances.IndexOf(roleType) = -1 Then
                                Colours.GetPayGroupColColours(roleType, backColor, foreColor)
                            Else
                                Colours.GetRoleColours(roleType, backColor, foreColor)
                            End If

                            Cell.Body.SetColours(foreColor, backColor)

                        End If

                    ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.ROLE_COLOUR And Day.RosterSplits.AllSameRole Then

                        If roleType <> "" Then

                            If SiteSettings.Allowances.IndexOf(roleType) = -1 Then
                                Colours.GetPayGroupColColours(roleType, backColor, foreColor)
                            Else
                                Colours.GetRoleColours(roleType, backColor, foreColor)
                            End If

                            Cell.Body.SetColours(foreColor, backColor)

                        End If

                    ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.QUALIFICATION_COLOUR AndAlso Day.ShiftQualifications.Count > 0 Then

                        ' Qualification colouring uses only the day's first qualification.
                        Colours.GetQualificationColours(Day.ShiftQualifications.Item(0), backColor, foreColor)

                        Cell.Body.SetColours(foreColor, backColor)

                    End If


                    Dim rosterBreakMinutes As Integer = row.Days(DayIndex).RosterBreakMinutes

                    If PrintBreaks <> enmBreakPrinting.DO_NOT_PRINT_BREAKS AndAlso rosterBreakMinutes > 0 Then
                        Select Case PrintBreaks
                            Case enmBreakPrinting.PRINT_BREAK_HOURS
                                ' Examples: 45 minutes gives " 45min", 120 gives " 2hr", 90 gives
                                ' " 1hrs 30min".
                                If rosterBreakMinutes < 60 Then
                                    Contents &= " " & rosterBreakMinutes.ToString() & "min"
                                ElseIf rosterBreakMinutes Mod 60 = 0 Then
                                    Contents &= " " & Math.Truncate(rosterBreakMinutes / 60).ToString() & "hr"
                                Else
                                    Contents &= " " & Math.Truncate(rosterBreakMinutes / 60).ToString() & "hrs " & (rosterBreakMinutes Mod 60).ToString() & "min"
                                End If
                            Case enmBreakPrinting.PRINT_BREAK_TIMES
                                ' With three or more splits where the first two touch, the break
                                ' lies between split 1 and split 2; otherwise it lies between
                                ' split 0 and split 1. A single split prints nothing. These times
                                ' are printed without the SubtractMinutesFromPrintedRoster shift.
                                If Day.RosterSplits.Count > 2 AndAlso Day.RosterSplits(0).Span.EndTime = Day.RosterSplits(1).Span.StartTime Then
                                    Contents &= " break " & Day.RosterSplits(1).Span.EndTime.ToString(True, True) & "  " & Day.RosterSplits(2).Span.StartTime.ToString(True, True)
                                ElseIf Day.RosterSplits.Count > 1 Then
                                    Contents &= " break " & Day.RosterSplits(0).Span.EndTime.ToString(True, True) & "  " & Day.RosterSplits(1).Span.StartTime.ToString(True, True)
                                End If
                        End Select
                    End If

                    Cell.Body.Text = Contents
                    DepartmentRow.Cells.Add(Cell)

                End If

                ' TotalHours accumulates minutes over all shown days; it is divided by 60 only
                ' when printed.
                If LocOpts.Roster.PrintTotalHours = True AndAlso row.Days(DayIndex).RosterSplits IsNot Nothing Then

                    Dim r As Integer = -1
                    For i As Integer = 0 To row.Days(DayIndex).RosterSplits.Count - 1

                        ' Without a known employee r stays -1, so every split counts. With one, a
                        ' split whose role is marked NoRosterPrint in that employee's pay group is
                        ' left out.
                        If Not CurrentEmployee = -1 Then r = PayGroups.IndexOfRole((row.Days(DayIndex).RosterSplits(i).RoleType), Staff(CurrentEmployee).PayGroup)

                        If Not (r <> -1 AndAlso PayGroups.Roles(r).NoRosterPrint) Then TotalHours += row.Days(DayIndex).RosterSplits(i).Span.Minutes

                    Next

                End If

            End If
            Day = Nothing
            DayIndex += 1

        End While

        If LocOpts.Roster.PrintTotalHours = True Then
            If TotalHours > 0 Then
                ' Minutes become hours with two decimals, e.g. 450 prints 7.50. A zero total
                ' prints an empty cell so the column still exists.
                DepartmentRow.Cells.AddText(Format((TotalHours / 60), "0.00"), -1, -1, -1, False, Nothing)
            Else
                DepartmentRow.Cells.AddText("", -1, -1, -1, False, Nothing)
            End If
        End If


        Dim CuratorMode2 As Boolean = False
        Dim Dummyrow2 As New Label
        ' A throwaway Label supplies a Graphics object for measuring text; the Label, the font and
        ' the Graphics are disposed after the loop.
        Dim Graphics2 As Graphics = Dummyrow2.CreateGraphics
        Dim Font2 As New Font("Arial", 9, FontStyle.Regular)
        Dim LongestCellText2 As String = ""
        ' The wrap width starts as the measured width of a sample string, minus the column width
        ' times 38. The column width is the sum of both margins less one, divided by the cell
        ' count.
        Dim ReqHeight2 As Integer = CInt(Graphics2.MeasureString("prevent too", Font2).Width)
        Dim leftMargin2 As Single = LocOpts.Printing.LeftMargin
        Dim rightMargin2 As Single = LocOpts.Printing.RightMargin
        Dim colWidth2 As Single = (leftMargin2 + rightMargin2 - 1) / DepartmentRow.Cells.Count
        ReqHeight2 = CInt(ReqHeight2 - (colWidth2 * 38))

        ' Starts at 1 to skip the name cell. Any cell whose text is neither empty nor "0.00" sets
        ' CuratorMode2, and the two-space cell of a day without splits counts as non-empty.
        For i As Integer = 1 To DepartmentRow.Cells.Count - 1

            If DepartmentRow.Cells(i).Body.Text <> "" Then
                If DepartmentRow.Cells(i).Body.Text <> "0.00" AndAlso Not CuratorMode2 Then CuratorMode2 = True
            End If

            If DepartmentRow.Cells(i).Body.Text.Length > LongestCellText2.Length Then LongestCellText2 = DepartmentRow.Cells(i).Body.Text
            ' Measures the longest text seen so far, wrapped at ReqHeight2. Each pass overwrites
            ' DepartmentRow.Height, so the final height follows the longest cell text.
            Dim RequiredHeight2 As Integer = CInt(Graphics2.MeasureString(LongestCellText2, Font2, ReqHeight2).Height)

            If LocOpts.Roster.UltraCompactRowsInCompactRoster Then
                DepartmentRow.Height = RequiredHeight2
            Else
                ' Outside ultra compact mode a short row is raised to 30, unless the name cell is
                ' empty.
                If RequiredHeight2 < 30 Then
                    If DepartmentRow.Cells(0).Body.Text = "" Then
                        DepartmentRow.Height = RequiredHeight2
                    Else
                        DepartmentRow.Height = 30
                    End If

                Else
                    DepartmentRow.Height = RequiredHeight2
                End If
            End If
        Next

        Font2.Dispose()
        Graphics2.Dispose()
        Dummyrow2.Dispose()

        ' A row with no printable day or total text is dropped instead of being added to the
        ' section.
        If CuratorMode2 Then Sect.Rows.Add(DepartmentRow)

    End Sub

End Module
End Namespace
