' Builds a printable weekly roster section. PrintRosterByDay turns a roster into a clHoursRoster
' and writes heading rows with two columns per day. It then calls AddStaffRowsToSection once per
' staff row, which emits one print row per shift slot. PrintedSplitCount and PrintedSplits leave
' out splits whose role is flagged NoRosterPrint; the count sizes the slot rows and the list fills
' them. Daily hour totals, the overall wage total and the flag that turns on the wage column are
' passed ByRef and accumulate across all staff rows, and PrintRosterByDay reads them afterwards
' for the daily total line and the column styles. When FromNextDayInAdvance is set, every day loop
' runs over indexes 7 to 13 instead of 0 to 6.
Imports WelroDex.modEnums
Imports WelroDex.Resources
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Module _comodMain


    ''' <summary>
    ''' Creates one print section for the week. The column layout is fixed and the styling at the
    ''' end relies on it: column 0 is the staff name, columns 1 to 14 are seven day pairs (shift
    ''' text and hours), column 15 is the hour total and column 16 is the wage.
    ''' </summary>
    Private Sub PrintRosterByDay(ByVal a As Form, ByVal strCaption As String, ByVal _Submitted As clSubmitted, _
                                 ByVal PayUse As clGroups.clPayGroup, _
                                 ByVal dtStartDay As Date, ByVal ThisRoster As clRoster, ByVal ShowRequirement As Boolean, _
                                 ByVal BreakPrinting As modEnums.enmBreakPrinting, ByVal ShowShiftHours As Boolean, _
                                 ByVal ExcludeFinalise As Boolean, ByVal SortOrder As modEnums.enmRosterSortOptions, _
                                 ByVal booVerticalGroups As Boolean, ByVal FromNextDayInAdvance As Boolean, _
                                 ByVal ShowDailyTotalLine As Boolean, ByVal gStaff As clStaff, _
                                 ByVal SelectedDepartments As List(Of String), ByRef Controls As clPrintData, ByVal co As ObsaTo.Core.CustomisedAward)

        Dim thisCoPrint As clHoursRoster = New clHoursRoster()
        Dim FromDay As Integer = 0
        ' FromDay shifts every day index by a week, so with FromNextDayInAdvance the section
        ' covers roster days 7 to 13 and the dates start at dtStartDay plus 7.
        If FromNextDayInAdvance Then FromDay = 7
        ' An empty department list is passed here, and SelectedDepartments is applied later, split
        ' by split, in AddStaffRowsToSection.
        thisCoPrint.FillFromRoster(dtStartDay, PayUse, gStaff, ThisRoster, New List(Of String), SortOrder, ExcludeFinalise, booVerticalGroups, GarviDex.PrintOtherDepts, False)
        Dim DepartmentCaption As String = ""

        ' Joins the selected department names with LABEL_VERTICAL_BAR between them, so departments
        ' A and B give A, bar, B; with none the caption stays empty.
        For i As Integer = 0 To SelectedDepartments.Count - 1
            If DepartmentCaption <> "" Then DepartmentCaption &= modEnums.LABEL_VERTICAL_BAR
            DepartmentCaption &= SelectedDepartments(i)
        Next

        ' The title holds the department caption when there is one, then the roster label and the
        ' first and last printed dates: start plus FromDay and start plus 6 plus FromDay.
        Dim secDetailRoster As clPrintData.SectionDetail = Controls.Sections.Add((If(SelectedDepartments.Count > 0, DepartmentCaption & LABEL_LEFT_BRACKET, LABEL_EMPTY) & LABEL_ROSTER_FOR & Format(dtStartDay.AddDays(FromDay), DATE_FORMAT_TITLE) & LABEL_TO & Format(dtStartDay.AddDays(6 + FromDay), DATE_FORMAT_TITLE)), 13, 15)

        If ShowRequirement Then
            ' The requirement row is taller (140 instead of 60) when ExtendNotes is on; it has one
            ' blank leading cell and one cell per day, read from ThisRoster.Days(i) with an empty
            ' key.
            Dim rsHead As New clPrintData.HeadingRowDetail(If(_comodFiles.GlobalSettings.Roster.ExtendNotes, 140, 60), enumTextAlignment.MiddleCentre, 8, FontStyle.Bold, True)
            rsHead.Cells.AddText("", , clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE, False)
            For i As Integer = 0 + FromDay To 6 + FromDay
                Dim rsCell As New clPrintData.CellDetail
                rsCell.Body.Text = ThisRoster.Days(i)("")
                rsHead.Cells.Add(rsCell)
            Next
            secDetailRoster.HeadingRows.Add(rsHead)
        End If

        Dim rsWD As New clPrintData.HeadingRowDetail(15, enumTextAlignment.MiddleCentre, 12, FontStyle.Bold, False)
        ' The weekday row pairs each name with a blank cell, and the date row pairs each date with
        ' LABEL_COVERED, so both line up with the two cells per day that AddStaffRowsToSection
        ' writes.
        rsWD.Cells.AddText("", , clPrintData.enumBorders.NONE, clPrintData.enumBorders.BOTTOM, False)
        Dim rsRD As New clPrintData.HeadingRowDetail(15, enumTextAlignment.MiddleCentre, 12, FontStyle.Bold, False)
        rsRD.Cells.AddText(LABEL_STAFF_MEMBER, enumTextAlignment.MiddleLeft, , clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.BOTTOM, False)
        For i As Integer = 0 + FromDay To 6 + FromDay
            rsWD.Cells.AddText(GetWeekdayNameFromIndex(i, GarviDex.StartingWeekDayIndex, True), , , clPrintData.enumBorders.ALL, False)
            rsWD.Cells.AddText("", , , clPrintData.enumBorders.ALL, False)
            rsRD.Cells.AddText(Format(dtStartDay.AddDays(i), DATE_FORMAT_LOCH), , , clPrintData.enumBorders.ALL, False)
            rsRD.Cells.AddText(LABEL_COVERED, , , clPrintData.enumBorders.ALL, False)
        Next
        rsRD.Cells.AddText(LABEL_TOTAL)
        ' The wage heading uses the same two permissions that AddStaffRowsToSection checks before
        ' it fills a wage cell.
        If Access.Allowed(enumUserPerm.SEE_FINANCIALS) OrElse Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then rsRD.Cells.AddText(LABEL_WAGE)
        secDetailRoster.HeadingRows.Add(rsWD)
        secDetailRoster.HeadingRows.Add(rsRD)

        ' Indexed by absolute day index, so it is sized 6 + FromDay to reach index 13 when the
        ' second week is printed; slots 0 to 6 then stay unused.
        Dim TotalStaffRow(6 + FromDay) As Single
        Dim TotalStaffRowValue As Single = 0
        Dim ShowTotalColumn As Boolean = False
        For i As Integer = 0 To thisCoPrint.Rows.Count - 1
            Dim intMember As Integer = gStaff.IndexOf(thisCoPrint.Rows(i).StaffCode, True)
            Dim blnSkipMember As Boolean = False
            ' A member found in gStaff can be hidden from the printed roster for the current user.
            ' A staff code not found is still printed with index -1, which also turns off the
            ' NoRosterPrint role checks for that row.
            If intMember <> -1 Then blnSkipMember = RosterRules2.StaffRosterHelpers.IsHiddenOnPrintedRoster(modSession.Username, thisCoPrint.Rows(i).StaffCode)
            ' TotalStaffRow, TotalStaffRowValue and ShowTotalColumn are ByRef and accumulate
            ' across every printed member.
            If Not blnSkipMember Then AddStaffRowsToSection(a, secDetailRoster, strCaption, intMember, ShowShiftHours, thisCoPrint.Rows(i), BreakPrinting, gStaff, PayUse, _Submitted, ThisRoster, dtStartDay, SelectedDepartments, FromNextDayInAdvance, TotalStaffRow, TotalStaffRowValue, ShowTotalColumn, co)
        Next

        If ShowDailyTotalLine Then
            Dim rwType As New clPrintData.RowDetail(25, enumTextAlignment.MiddleLeft, 12, FontStyle.Bold)
            rwType.Cells.AddText(LABEL_TOTAL_COVERED)
            Dim TotalColLine As Single = 0
            ' Each day adds its covered hours plus a blank, to stay aligned with the day pairs,
            ' and TotalColLine sums the same values for column 15.
            For i As Integer = 0 + FromDay To 6 + FromDay
                rwType.Cells.AddText(TotalStaffRow(i))
                rwType.Cells.AddText("")
                TotalColLine += TotalStaffRow(i)
            Next
            rwType.Cells.AddText(TotalColLine)
            If ShowTotalColumn Then rwType.Cells.AddText(LABEL_WAGE_TOTAL & TotalStaffRowValue)
            secDetailRoster.Rows.Add(rwType)
        End If

        secDetailRoster.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 10, FontStyle.Bold)
        ' Columns 1 to 14 are the seven day pairs, whatever FromDay is.
        For r As Integer = 1 To 14
            secDetailRoster.ApplyColumnStyle(r, enumTextAlignment.MiddleCentre, 6, FontStyle.Regular, clPrintData.enumBorders.LEFT)
        Next
        secDetailRoster.ApplyColumnStyle(15, enumTextAlignment.MiddleRight, 10, FontStyle.Regular, clPrintData.enumBorders.LEFT)
        ' Column 16 is styled only when some member has set ShowTotalColumn.
        If ShowTotalColumn Then secDetailRoster.ApplyColumnStyle(16, enumTextAlignment.MiddleRight, 10, FontStyle.Regular, clPrintData.enumBorders.LEFT)
    End Sub

    ''' <summary>
    ''' Returns 0 when there are no splits. Otherwise it starts at 1, adds one for each counted
    ''' split after the first and subtracts one for each NoRosterPrint split. With three splits and
    ''' none filtered the count goes 1, then 2 at i = 1, then 3 at i = 2; if split 0 is
    ''' NoRosterPrint it goes 0, 1, 2. With departments selected, splits outside them are skipped
    ''' entirely, so splits [other, selected, selected] still give 3.
    ''' </summary>
    Public Function PrintedSplitCount(ByVal RosterSplits As clHoursRoster.clSplits, ByVal payUse As clGroups.clPayGroup, ByVal SelectedDepartments As List(Of String), Optional ByVal StaffIndex As Integer = -1, Optional ByVal gStaff As clStaff = Nothing) As Integer
        Dim tmpSplits As Integer = RosterSplits.Count
        If RosterSplits.Count > 0 Then
            tmpSplits = 1
            For i As Integer = 0 To RosterSplits.Count - 1
                If SelectedDepartments.Count > 0 Then
                    If SelectedDepartments.Contains(RosterSplits(i).Department) Then
                        Dim RoleIndex As Integer
                        ' The role is looked up within the member's own pay group, so both a role
                        ' type and a known staff index are needed; otherwise RoleIndex is -1 and
                        ' the split counts.
                        If RosterSplits(i).RoleType <> "" AndAlso StaffIndex <> -1 Then
                            RoleIndex = payUse.IndexOfRole(RosterSplits(i).RoleType, gStaff(StaffIndex).PayGroup)
                        Else : RoleIndex = -1
                        End If
                        If RoleIndex <> -1 AndAlso payUse.Roles(RoleIndex).NoRosterPrint Then tmpSplits -= 1 : Continue For
                        If i > 0 Then tmpSplits += 1
                    End If
                Else
                    ' Same counting as the branch above, without the department filter.
                    Dim RoleIndex As Integer
                    If RosterSplits(i).RoleType <> "" AndAlso StaffIndex <> -1 Then
                        RoleIndex = payUse.IndexOfRole(RosterSplits(i).RoleType, gStaff(StaffIndex).PayGroup)
                    Else : RoleIndex = -1
                    End If
                    If RoleIndex <> -1 AndAlso payUse.Roles(RoleIndex).NoRosterPrint Then tmpSplits -= 1 : Continue For
                    If i > 0 Then tmpSplits += 1
                End If
            Next
        End If
        Return tmpSplits
    End Function

    ''' <summary>
    ''' Returns the splits in their original order, each with a new clPeriod built from its span,
    ''' leaving out splits whose role is marked NoRosterPrint.
    ''' </summary>
    Public Function PrintedSplits(ByVal RosterSplits As clHoursRoster.clSplits, ByVal payUse As clGroups.clPayGroup, Optional ByVal StaffIndex As Integer = -1, Optional ByVal gStaff As clStaff = Nothing) As clHoursRoster.clSplits
        Dim Result As New clHoursRoster.clSplits
        For i As Integer = 0 To RosterSplits.Count - 1
            ' Department is not filtered here; AddStaffRowsToSection blanks splits from unselected
            ' departments itself, so its slot s is the s-th printable split of the day.
            If IsNoRosterPrintSplit(RosterSplits(i), payUse, StaffIndex, gStaff) Then Continue For
            Dim ThisSplit As clHoursRoster.clSplit = RosterSplits(i)
            Result.Add(ThisSplit.Department, New clPeriod(ThisSplit.Span), ThisSplit.RoleType, ThisSplit.IsLastSplitForDay, ThisSplit.SendOnSMS, ThisSplit.EndShiftType)
            ThisSplit = Nothing
        Next
        Return Result
    End Function

    Private Function IsNoRosterPrintSplit(ByVal Split As clHoursRoster.clSplit, ByVal payUse As clGroups.clPayGroup, ByVal StaffIndex As Integer, ByVal gStaff As clStaff) As Boolean
        ' A split with no role, or with no known staff member, is kept; so is one whose role type
        ' is not found in the member's pay group.
        If Split.RoleType = "" OrElse StaffIndex = -1 Then Return False
        Dim RoleIndex As Integer = payUse.IndexOfRole(Split.RoleType, gStaff(StaffIndex).PayGroup)
        Return RoleIndex <> -1 AndAlso payUse.Roles(RoleIndex).NoRosterPrint
    End Function

    Private Sub AddStaffRowsToSection(ByVal a As Form, ByRef c1s As clPrintData.SectionDetail, ByVal strCaption As String, _
                                      ByVal StaffIndex As Integer, ByVal ShowShiftHours As Boolean, ByVal ThisCoPrintRow As clHoursRoster.clRow, _
                                      ByVal BreakPrinting As enmBreakPrinting, ByVal gStaff As clStaff, _
                                      ByVal PayUse As clGroups.clPayGroup, ByVal _Submitted As clSubmitted, _
                                      ByVal ThisRoster As clRoster, ByVal dtStartDay As Date, _
                                      ByVal SelectedDepartments As List(Of String), ByVal FromNextDayInAdvance As Boolean, _
                                      ByRef TotalStaffByDay() As Single, ByRef TotalStaffByDayValue As Single, ByRef HaveExtra As Boolean, ByVal co As ObsaTo.Core.CustomisedAward)

        ' The member gets as many print rows as the largest printable split count over the seven
        ' days, and never fewer than 1.
        Dim intMaxDayCount As Integer = 1
        Dim FromDay As Integer = 0 : If FromNextDayInAdvance Then FromDay = 7
        For i As Integer = 0 + FromDay To 6 + FromDay
            Dim ThisCount As Integer = PrintedSplitCount(ThisCoPrintRow.Days(i).RosterSplits, PayUse, SelectedDepartments, StaffIndex, gStaff)
            If ThisCount > intMaxDayCount Then intMaxDayCount = ThisCount
        Next

        ' Holds the hour total per slot row; only indexes 0 to intMaxDayCount - 1 are used.
        Dim TotalDayTimeByRow(intMaxDayCount) As Single
        Dim ContentsOfPeriod As Double = 0

        ' One RowDetail per slot, each starting with the staff name so column 0 is filled on every
        ' row.
        Dim MemberDetailArray(intMaxDayCount - 1) As clPrintData.RowDetail
        For md As Integer = 0 To intMaxDayCount - 1
            MemberDetailArray(md) = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            MemberDetailArray(md).Cells.AddText(StaffName(gStaff, True, ShowShiftHours, ThisCoPrintRow.StaffCode, False, False, "", False))
        Next

        For o As Integer = 0 + FromDay To 6 + FromDay
            Dim thisPeriodMembers As clHoursRoster.clDay = ThisCoPrintRow.Days(o)
            Dim thisPeriod As clHoursRoster.clSplits = PrintedSplits(ThisCoPrintRow.Days(o).RosterSplits, PayUse, StaffIndex, gStaff)
            For s As Integer = 0 To intMaxDayCount - 1
                ' Each day must add exactly two cells to every slot row to keep later columns
                ' aligned; empty slots and days without splits get two blanks and add nothing to
                ' the totals.
                If s > thisPeriod.Count - 1 OrElse thisPeriodMembers.RosterSplits Is Nothing OrElse thisPeriodMembers.RosterSplits.Count = 0 Then
                    MemberDetailArray(s).Cells.AddText("")
                    MemberDetailArray(s).Cells.AddText("")
                    TotalDayTimeByRow(s) += 0 : TotalStaffByDay(o) += 0

                Else
                    If SelectedDepartments.Count > 0 Then
                        ' Splits from unselected departments are blanked rather than removed, so
                        ' their slot stays empty on this day.
                        If SelectedDepartments.Contains(thisPeriod(s).Department) Then
                            Dim cdTimeSpan As New clPrintData.CellDetail, cdTotalHours As New clPrintData.CellDetail
                            ' Rows holding a shift drop from the initial height of 30 to 20.
                            MemberDetailArray(s).Height = 20
                            Dim Start As String = thisPeriod(s).Span.StartTime.ToDate(Now, False).ToShortTimeString
                            Dim Finish As String = thisPeriod(s).Span.EndTime.ToDate(Now, False).ToShortTimeString
                            Dim role As String = thisPeriod(s).RoleType
                            ' The role is cut to its first four characters.
                            If role <> "" AndAlso role.Length > 4 Then role = role.Substring(0, 4)
                            cdTimeSpan.Body.Text = Start & LABEL_TO & Finish & LABEL_SPACE & role
                            ' Hours come from minutes: 450 minutes gives 7.50.
                            cdTotalHours.Body.Text = Format(thisPeriod(s).Span.Minutes / 60, FORMAT_DISPLAY_DECIMAL2) & "h"
                            MemberDetailArray(s).Cells.Add(cdTimeSpan) : MemberDetailArray(s).Cells.Add(cdTotalHours)
                            ' The formatted string is converted back to Single, so the totals sum
                            ' hours rounded to two decimals; 20 minutes adds 0.33, not 0.3333.
                            TotalDayTimeByRow(s) += Format(thisPeriod(s).Span.Minutes / 60, FORMAT_DISPLAY_DECIMAL2) : TotalStaffByDay(o) += Format(thisPeriod(s).Span.Minutes / 60, FORMAT_DISPLAY_DECIMAL2)

                        Else
                            MemberDetailArray(s).Cells.AddText("")
                            MemberDetailArray(s).Cells.AddText("")
                            TotalDayTimeByRow(s) += 0 : TotalStaffByDay(o) += 0

                        End If

                    Else
                        Dim cdTimeSpan As New clPrintData.CellDetail, cdTotalHours As New clPrintData.CellDetail
                        MemberDetailArray(s).Height = 20
                        Dim Start As String = thisPeriod(s).Span.StartTime.ToDate(Now, False).ToShortTimeString
                        Dim Finish As String = thisPeriod(s).Span.EndTime.ToDate(Now, False).ToShortTimeString
                        Dim role As String = thisPeriod(s).RoleType
                        If role <> "" AndAlso role.Length > 4 Then role = role.Substring(0, 4)
                        cdTimeSpan.Body.Text = Start & LABEL_TO & Finish & LABEL_SPACE & role
                        cdTotalHours.Body.Text = Format(thisPeriod(s).Span.Minutes / 60, FORMAT_DISPLAY_DECIMAL2) & LABEL_HOURS_POST
                        MemberDetailArray(s).Cells.Add(cdTimeSpan) : MemberDetailArray(s).Cells.Add(cdTotalHours)
                        TotalDayTimeByRow(s) += Format(thisPeriod(s).Span.Minutes / 60, FORMAT_DISPLAY_DECIMAL2) : TotalStaffByDay(o) += Format(thisPeriod(s).Span.Minutes / 60, FORMAT_DISPLAY_DECIMAL2)

                    End If
                End If
            Next

            ' The wage branch runs only when CanViewStaffEntry returns False for this member and
            ' the permission test below passes; it is checked once per day inside the day loop.
            Dim gMember As Integer = gStaff.IndexOf(ThisCoPrintRow.StaffCode, True)
            If gMember <> -1 AndAlso Not RosterRules2.StaffRosterHelpers.CanViewStaffEntry(modSession.Username, gStaff(gMember), False, False) Then
                ' SEE_ADMIN_FINANCIALS passes for every member; SEE_FINANCIALS alone passes only
                ' for members not hidden from non-admins.
                If Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) OrElse (Access.Allowed(enumUserPerm.SEE_FINANCIALS) AndAlso Not RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(gStaff(gMember))) Then
                    ' HaveExtra is ByRef and is not reset anywhere here, so once any member sets
                    ' it, every later member also gets a wage cell and the caller styles column
                    ' 16.
                    HaveExtra = True
                    ' Pay minutes are allocated for the member before the day's wage is read from
                    ' _Submitted; this call repeats for each of the seven days.
                    _Submitted.AllocatePaidShiftsToPayMinutesForRow(a, strCaption, gStaff, dtStartDay, True, Nothing, ThisRoster, Nothing, gMember, Not GarviDex.FortnightlyTimesheet, co, False, False, False)
                    Dim gRow As Integer = _Submitted.Rows.IndexOf(ThisCoPrintRow.StaffCode)
                    ' ContentsOfPeriod sums the member's wage over the printed days; a member with
                    ' no _Submitted row adds nothing.
                    If gRow <> -1 Then ContentsOfPeriod += _Submitted.Rows(gRow).Days(o).TotalWage("", _Submitted.Columns, co, True)
                End If
            End If
            thisPeriodMembers = Nothing
        Next

        ' The member's wage is rounded to two decimals through the formatted string before it
        ' joins the grand wage total.
        TotalStaffByDayValue += Format(ContentsOfPeriod, FORMAT_DISPLAY_DECIMAL2)

        ' Each slot row ends with its hour total. When the wage column is on, it also gets a wage
        ' cell that is filled only on the last slot row and left blank when the member's wage is
        ' zero.
        For s As Integer = 0 To intMaxDayCount - 1
            MemberDetailArray(s).Cells.AddText(TotalDayTimeByRow(s))
            If HaveExtra Then
                If s = intMaxDayCount - 1 Then
                    If ContentsOfPeriod = 0 Then
                        MemberDetailArray(s).Cells.AddText("")
                    Else : MemberDetailArray(s).Cells.AddText(LABEL_DOLLAR_SYMBOL & Format(ContentsOfPeriod, FORMAT_DISPLAY_DECIMAL2))
                    End If
                Else
                    MemberDetailArray(s).Cells.AddText("")
                End If
            End If

            ' A slot row is added only if some cell after the name holds text other than blank,
            ' LABEL_TOTAL, LABEL_ZERO_HOURS or LABEL_NO_REQUIREMENT.
            Dim CellSplitsIntoRow As Boolean = False
            For cel As Integer = 1 To MemberDetailArray(s).Cells.Count - 1
                If MemberDetailArray(s).Cells(cel).Body.Text <> "" AndAlso MemberDetailArray(s).Cells(cel).Body.Text <> LABEL_TOTAL AndAlso MemberDetailArray(s).Cells(cel).Body.Text <> LABEL_ZERO_HOURS AndAlso MemberDetailArray(s).Cells(cel).Body.Text <> LABEL_NO_REQUIREMENT AndAlso Not CellSplitsIntoRow Then
                    CellSplitsIntoRow = True
                End If
            Next
            If CellSplitsIntoRow Then c1s.Rows.Add(MemberDetailArray(s))
        Next
    End Sub

End Module
End Namespace
