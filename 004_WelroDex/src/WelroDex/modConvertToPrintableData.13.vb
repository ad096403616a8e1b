' Builds one printable section showing a week of a roster as two columns per day, labelled
' "Entitlements" and "Taken", with one row per staff member. PrintRosterSections first fills a
' clHoursRoster from the supplied roster. Its rows then drive every later step: which days become
' columns, which staff get a row, and what each cell holds. The section title, an optional
' daily-notes heading row, two day-heading rows, the staff rows and an optional totals row are
' added in that order. The same day filter is applied to every row, so the cells in each row line
' up under the headings.
Imports WelroDex.modEnums
Namespace WelroDex
Partial Public Module modConvertToPrintableData
    ''' <summary>
    ''' Appends exactly one section to _printObject, and the whole of that section is built here.
    ''' Global and site settings read through _comodFiles decide several things alongside the
    ''' parameters: whether departments are shown, how breaks are shown, and which days are skipped.
    ''' Because of this, two calls with the same arguments can print differently if those settings
    ''' change between them.
    ''' </summary>
    Private Sub PrintRosterSections(ByVal pG As clGroups.clPayGroup, ByVal iMonday As Date, ByVal iRoster As clRoster, ByRef _printObject As clPrintData, ByVal iDepartments As List(Of String), ByVal iIncludeDailyNotes As Boolean, ByVal iInclBreaks As enmBreakPrinting, ByVal iPrintStaffCode As Boolean, ByVal iRotatingWeekRoster As Boolean, ByVal iWeekNumber As Integer, ByVal iTemplateRoster As Boolean, ByVal iRosterType As String, ByVal iExtraStaff As Boolean, ByVal iPrintDeptCol As Boolean, ByVal iSort As enmRosterSortOptions, ByVal iPrintMultiLineNotes As Boolean, ByVal iInclWeekdaySuffix As Boolean, ByVal iPrintTotals As Boolean, ByVal iNotesByDept As Boolean, ByVal iStaff As clStaff, ByVal iRolesToInclInWorkedHrs As List(Of String))
        Dim xRoster As New clHoursRoster

        Dim xSectionDetail As clPrintData.SectionDetail

        ' When this is True, a day column is printed only if at least one row in xRoster has
        ' splits on that day. The notes row, the heading rows, the detail rows and the totals row
        ' all test it the same way, so their columns stay aligned.
        Dim xOnlyPrintDaysWithShifts As Boolean = _comodFiles.GlobalSettings.Roster.OnlyPrintDaysWithShifts
        Dim xPrintBreaksInsteadOfDepts As Boolean = _comodFiles.GlobalSettings.Roster.PrintBreaksInsteadOfDepts

        ' AndAlso binds tighter than OrElse, so PrintOtherDepts alone makes xPrintDept True. That
        ' holds even when breaks replace departments or the caller passes iPrintDeptCol as False.
        ' Otherwise all four conditions in the first group must hold, including at least one
        ' department existing.
        Dim xPrintDept As Boolean = If(Not xPrintBreaksInsteadOfDepts AndAlso iPrintDeptCol AndAlso (_comodFiles.GarviDex.DepartmentOption <> modEnums.enmDeptOptions.NO_DEPARTMENTS AndAlso _comodFiles.GarviDex.Departments.Count > 0) OrElse _comodFiles.GarviDex.PrintOtherDepts, True, False)
        ' Starts equal to xPrintDept and is set back to xPrintDept after each printed day. Any
        ' change made to it while handling one day therefore does not carry into the next day.
        Dim xFirstDayDept As Boolean = xPrintDept

        ' Must run before anything that calls AnyRowHasSplitsOnDay or walks xRoster.Rows, because
        ' those read the rows this call fills.
        xRoster.FillFromRoster(iMonday, pG, iStaff, iRoster, iDepartments, iSort, iExtraStaff, iPrintMultiLineNotes, _comodFiles.GarviDex.PrintOtherDepts, True)

        ' Joins the requested departments for the title. For example, Kitchen and Bar give
        ' "Kitchen & Bar", and an empty list leaves the string empty.
        Dim xDeptsStr As String = ""
        For xHit As Integer = 0 To iDepartments.Count - 1
            If xDeptsStr <> "" Then xDeptsStr &= " & "
            xDeptsStr &= iDepartments.Item(xHit)
        Next

        ' Rotating-week and template rosters have no real dates, so their titles carry a week
        ' label or roster type instead of a date range.
        If iRotatingWeekRoster OrElse iTemplateRoster Then
            If iDepartments.Count = 0 Then
                If iRotatingWeekRoster Then
                    ' The week number follows the word directly with no space. For example, week 3
                    ' of a weekly roster gives "Week3".
                    xSectionDetail = _printObject.Sections.Add("Accrued Leave Roster Starting: " & IIf(_comodFiles.GarviDex.FortnightlyRoster, "Fortnight", "Week") & iWeekNumber.ToString, 10, 30)
                Else
                    xSectionDetail = _printObject.Sections.Add("Accrued Leave Roster Starting: " & iRosterType & StringTable.StringTable.GetMessageText(32296), 10, 30)
                End If
            Else
                If iRotatingWeekRoster Then
                    ' This department title omits the word "Roster", unlike the template title
                    ' below it.
                    xSectionDetail = _printObject.Sections.Add(xDeptsStr & " Starting: " & IIf(_comodFiles.GarviDex.FortnightlyRoster, "Fortnight", "Week") & iWeekNumber.ToString, 10, 30)
                Else
                    xSectionDetail = _printObject.Sections.Add(xDeptsStr & " Roster Starting: " & iRosterType & StringTable.StringTable.GetMessageText(32296), 10, 30)
                End If
            End If
        Else
            Dim xRotatingRostStr As String = ""
            ' For dated rosters, the site's rotating-roster setting adds a quoted cycle label to
            ' the title.
            With _comodFiles.SiteSettings.RotatingRosters
                If .Use Then
                    Dim xDiff As TimeSpan = iMonday - .StartDate
                    ' Counts whole weeks, or fortnights, since the rotation start. For example, 21
                    ' days gives 21\7 = 3 weekly, or 21\14 = 1 fortnightly.
                    Dim xDayDiff As Integer = xDiff.Days \ (If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
                    ' Wraps the count into the cycle and makes it 1-based. For example, 3 Mod 2 +
                    ' 1 gives week 2. If iMonday is before StartDate, \ truncates toward zero and
                    ' Mod keeps the sign, so the result can be zero or negative. A WeekCount of
                    ' zero throws a DivideByZeroException.
                    Dim xWeekNumber As Integer = (xDayDiff Mod .WeekCount) + 1
                    xRotatingRostStr = " - " & ControlChars.Quote & If(_comodFiles.GarviDex.FortnightlyRoster, "Fortnight", "Week") & " " & xWeekNumber.ToString & ControlChars.Quote
                End If
            End With
            If iDepartments.Count = 0 Then
                ' The range shown in the title runs from iMonday to six days later. The end date
                ' uses a format taken from the message table.
                xSectionDetail = _printObject.Sections.Add("Accrued Leave Roster Starting: " & Format(iMonday, "dd MMMM yyyy") & " - Week(s): " & Format(iMonday.AddDays(6), StringTable.StringTable.GetMessageText(247118)) & xRotatingRostStr, 10, 30)
            Else
                xSectionDetail = _printObject.Sections.Add(xDeptsStr & " Roster Starting: " & Format(iMonday, "dd MMMM yyyy") & " - Week(s): " & Format(iMonday.AddDays(6), StringTable.StringTable.GetMessageText(247118)) & xRotatingRostStr, 10, 30)
            End If
        End If
        ' When enabled, the configured footer text is attached to the section so it prints at the
        ' bottom of each section.
        If _comodFiles.GlobalSettings.Roster.PrintTextAtBottom Then
            xSectionDetail.DoPrintAtBottomOfEachSection = True
            xSectionDetail.PrintAtBottomOfEachSection = _comodFiles.GlobalSettings.Roster.TextToPrintAtBottom
        End If

        'Print Notes
        If iIncludeDailyNotes Then
            'If there are notes in roster
            If iRoster.ContainsDailyNotes(iDepartments, _comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0) Then
                ' Notes get a taller heading row, 140 instead of 60, when ExtendNotes is set.
                Dim xNoteRow As New clPrintData.HeadingRowDetail(CInt(IIf(_comodFiles.GlobalSettings.Roster.ExtendNotes, 140, 60)), modPrint.enumTextAlignment.MiddleCentre, 14, System.Drawing.FontStyle.Bold, True)
                ' This blank cell sits above the staff-name column.
                xNoteRow.Cells.AddText("", , clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE)
                'Put in empty cells for staff name and code
                For xDayCount As Integer = 0 To 6
                    ' Each printed day takes two columns here as well: a blank placeholder plus a
                    ' note cell that stretches back over it. This matches the two-column day
                    ' layout used below.
                    If Not xOnlyPrintDaysWithShifts OrElse AnyRowHasSplitsOnDay(xRoster.Rows, xDayCount) Then
                        xNoteRow.Cells.AddText("", , clPrintData.enumBorders.NONE)
                        Dim xCellDetail As New clPrintData.CellDetail
                        ' iNotesByDept joins each requested department's note for the day with
                        ' "$@$". Otherwise only the note stored under the empty key is used. The
                        ' ContainsDailyNotes check above uses the global SepNotesByDept setting
                        ' instead of this parameter.
                        If iNotesByDept Then
                            Dim xText As String = ""
                            For xHit As Integer = 0 To iDepartments.Count - 1
                                If xText <> "" Then xText &= "$@$"
                                xText &= iRoster.Days(xDayCount)(iDepartments(xHit))
                            Next
                            xCellDetail.Body.Text = xText
                        Else
                            xCellDetail.Body.Text = iRoster.Days(xDayCount)("")
                        End If
                        xCellDetail.StretchBodyToPreviousColumn = True
                        xNoteRow.Cells.Add(xCellDetail)
                    End If
                Next
                xSectionDetail.HeadingRows.Add(xNoteRow)
            End If
        End If

        'Print Day Headings
        Dim xDayHeadingRow As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 18, System.Drawing.FontStyle.Bold, False)
        ' The top heading row opens with a blank cell above the staff column, with only a bottom
        ' border.
        xDayHeadingRow.Cells.AddText("", , clPrintData.enumBorders.NONE, clPrintData.enumBorders.BOTTOM)
        Dim xDayHeadingRow2 As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 16, System.Drawing.FontStyle.Bold, False)
        ' The second heading row labels the staff column, then adds an "Entitlements" and "Taken"
        ' pair for each printed day.
        xDayHeadingRow2.Cells.AddText("Staff", modPrint.enumTextAlignment.MiddleLeft, , clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.BOTTOM)
        For xDayCount As Integer = 0 To 6
            If Not xOnlyPrintDaysWithShifts OrElse AnyRowHasSplitsOnDay(xRoster.Rows, xDayCount) Then
                xDayHeadingRow.Cells.AddText("", , clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE)
                If iRotatingWeekRoster OrElse iTemplateRoster Then
                    ' Template and rotating rosters show weekday names, counted from the
                    ' configured starting weekday. An optional suffix from the message table can
                    ' be added.
                    xDayHeadingRow.Cells.AddText(GetWeekdayNameFromIndex(xDayCount, _comodFiles.GarviDex.StartingWeekDayIndex, False) & IIf(iInclWeekdaySuffix, StringTable.StringTable.GetMessageText(247176), ""), , , clPrintData.enumBorders.ALL, True)
                Else
                    ' Dated rosters show each actual date as an abbreviated day name, a two-digit
                    ' day and an abbreviated month.
                    xDayHeadingRow.Cells.AddText(Format(iMonday.AddDays(xDayCount), "ddd dd MMM"), , , clPrintData.enumBorders.ALL, True)
                End If
                xDayHeadingRow2.Cells.AddText("Entitlements", , , clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.BOTTOM)
                xDayHeadingRow2.Cells.AddText("Taken", , , clPrintData.enumBorders.RIGHT Or clPrintData.enumBorders.BOTTOM)
            End If
        Next
        xSectionDetail.HeadingRows.Add(xDayHeadingRow)
        xSectionDetail.HeadingRows.Add(xDayHeadingRow2)
        For xAccruedCount As Integer = 0 To xRoster.Rows.Count - 1
            ' The second argument passed to IndexOf is True. A result of -1 means the row's staff
            ' code is not in iStaff.
            Dim zStaffIndex As Integer = iStaff.IndexOf(xRoster.Rows(xAccruedCount).StaffCode, True)
            ' AndAlso binds first, so a row is kept if its staff is in a requested department. It
            ' is also kept if the code is unknown to iStaff and iExtraStaff is False.
            If InDepartment(xRoster.Rows(xAccruedCount).StaffCode, iDepartments) OrElse zStaffIndex = -1 AndAlso Not iExtraStaff Then
                'Now check if we have to hide the name if it's a hidden staff entry
                Dim zHidden As Boolean = False
                ' The hidden check runs only for codes found in iStaff. Rows for unknown codes are
                ' always printed.
                If zStaffIndex <> -1 Then zHidden = RosterRules2.StaffRosterHelpers.IsHiddenOnPrintedRoster(WelroDex.Cloud.Session.modSession.Username, xRoster.Rows(xAccruedCount).StaffCode)

                If Not zHidden Then
                    Dim xDetailRow As New clPrintData.RowDetail(45, modPrint.enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular)
                    'Print the staff name and code in the first column
                    xDetailRow.Cells.AddText(If(zStaffIndex <> -1, StaffName(iStaff, True, iPrintStaffCode, xRoster.Rows(xAccruedCount).StaffCode, False, False, "", False), ""))
                    Dim xBackColour As Color
                    Dim xForeColour As Color

                    ' With colour coding on, the name cell takes the colours of the staff member's
                    ' first department.
                    If _comodFiles.GarviDex.colourCodeButtons Then
                        _comodFiles.Colours.GetDeptColours(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(WelroDex.Cloud.Session.modSession.Username, xRoster.Rows(xAccruedCount).StaffCode), xBackColour, xForeColour)
                        xDetailRow.Cells(0).Body.SetColours(xForeColour, xBackColour)
                    End If

                    For xDayCount As Integer = 0 To 6
                        If Not xOnlyPrintDaysWithShifts OrElse AnyRowHasSplitsOnDay(xRoster.Rows, xDayCount) Then
                            Dim xDay As clHoursRoster.clDay = xRoster.Rows(xAccruedCount).Days(xDayCount)
                            ' A day with no splits still adds two "-" cells, so later columns do
                            ' not shift left.
                            If xDay.RosterSplits Is Nothing OrElse xDay.RosterSplits.Count = 0 Then
                                xDetailRow.Cells.AddText("-")
                                xDetailRow.Cells.AddText("-")
                            Else
                                Dim xLeaveEntitlements As String = ""
                                Dim xLeaveTaken As String = ""
                                Dim xFooter As String = ""
                                ' "Entitlements" starts as the first split's start time, and
                                ' "Taken" as the last split's end time.
                                ' SubtractMinutesFromPrintedRoster is subtracted from both.
                                xLeaveEntitlements = (xDay.RosterSplits(0).Span.StartTime - _comodFiles.GarviDex.SubtractMinutesFromPrintedRoster).ToString(False, False)
                                xLeaveTaken = (xDay.RosterSplits(xDay.RosterSplits.Count - 1).Span.EndTime - _comodFiles.GarviDex.SubtractMinutesFromPrintedRoster).ToString(False, False)
                                Dim xEntitleCellDetail As New clPrintData.CellDetail
                                xEntitleCellDetail.Body.Text = xLeaveEntitlements
                                Dim xTakenCellDetail As New clPrintData.CellDetail
                                xTakenCellDetail.Body.Text = xLeaveTaken
                                xEntitleCellDetail.Body.AdjustFont(12, System.Drawing.FontStyle.Bold)
                                xTakenCellDetail.Body.AdjustFont(12, System.Drawing.FontStyle.Bold)

                                Dim xBreakMins As Integer = xRoster.Rows(xAccruedCount).Days(xDayCount).RosterBreakMinutes

                                ' The global BreakPrint setting decides whether a break is shown.
                                ' The iInclBreaks parameter then chooses how it is shown.
                                If xBreakMins = 0 OrElse (_comodFiles.GlobalSettings.Roster.BreakPrint = enmBreakPrinting.DO_NOT_PRINT_BREAKS) Then
                                    If xPrintDept Then
                                        ' A department label appears only when the first split has
                                        ' a RoleType. It goes in the Taken footer when breaks are
                                        ' off, and in the Taken header otherwise, stretched over
                                        ' the Entitlements cell.
                                        If xDay.RosterSplits(0).RoleType <> "" AndAlso (_comodFiles.GlobalSettings.Roster.BreakPrint = enmBreakPrinting.DO_NOT_PRINT_BREAKS) Then
                                            xTakenCellDetail.Footer.Text = xDay.RosterSplits.Item(0).Department
                                            xTakenCellDetail.Footer.AdjustFont(11, FontStyle.Regular)
                                            Dim xDeptBackColour As Color
                                            Dim xDeptForeColour As Color
                                            _comodFiles.Colours.GetDeptColours(xDay.RosterSplits(0).Department, xDeptBackColour, xDeptForeColour)
                                            xTakenCellDetail.Footer.SetColours(xDeptForeColour, xDeptBackColour)
                                            xTakenCellDetail.StretchFooterToPreviousColumn = True
                                        ElseIf xDay.RosterSplits(0).RoleType <> "" Then
                                            xTakenCellDetail.Header.Text = xDay.RosterSplits.Item(0).Department
                                            xTakenCellDetail.Header.AdjustFont(11, FontStyle.Regular)
                                            Dim xDeptBackColour As Color
                                            Dim xDeptForeColour As Color
                                            _comodFiles.Colours.GetDeptColours(xDay.RosterSplits(0).Department, xDeptBackColour, xDeptForeColour)
                                            xTakenCellDetail.Header.SetColours(xDeptForeColour, xDeptBackColour)
                                            xTakenCellDetail.StretchHeaderToPreviousColumn = True
                                        End If
                                    End If
                                Else
                                    Select Case iInclBreaks
                                        Case enmBreakPrinting.PRINT_BREAK_HOURS
                                            ' Worked examples: 45 gives "45mins", 60 gives "1hr",
                                            ' and 90 gives "1hrs30mins", because Truncate(90/60) =
                                            ' 1 and 90 Mod 60 = 30.
                                            If xBreakMins < 60 Then
                                                xFooter = xBreakMins.ToString & "mins"
                                            ElseIf xBreakMins Mod 60 = 0 Then
                                                xFooter = Math.Truncate(xBreakMins / 60).ToString & "hr"
                                            Else
                                                xFooter = Math.Truncate(xBreakMins / 60).ToString & "hrs" & (xBreakMins Mod 60).ToString & "mins"
                                            End If
                                        Case enmBreakPrinting.PRINT_BREAK_TIMES
                                            ' If the first two splits touch, the break is taken
                                            ' between the second and third splits. Otherwise it is
                                            ' the gap between the first and second splits. With
                                            ' only one split, or another iInclBreaks value,
                                            ' xFooter stays empty.
                                            If xDay.RosterSplits.Count > 2 AndAlso xDay.RosterSplits(0).Span.EndTime = xDay.RosterSplits(1).Span.StartTime Then
                                                xFooter = "B " & xDay.RosterSplits(1).Span.EndTime.ToString(True, False) & "-" & xDay.RosterSplits(2).Span.StartTime.ToString(True, False)
                                            ElseIf xDay.RosterSplits.Count > 1 Then
                                                xFooter = "B " & xDay.RosterSplits(0).Span.EndTime.ToString(True, False) & "-" & xDay.RosterSplits(1).Span.StartTime.ToString(True, False)
                                            End If
                                    End Select
                                    ' The footer is set even when xFooter is empty, which clears
                                    ' any earlier footer text.
                                    xTakenCellDetail.Footer.Text = xFooter
                                    xTakenCellDetail.StretchFooterToPreviousColumn = True
                                End If

                                ' CInt of a Boolean gives -1 for True and 0 for False. Both cells
                                ' are passed in, so this call can change their contents before the
                                ' overrides below run.
                                AddLeaveTimesToCells(pG, If(zStaffIndex = -1, "", iStaff(zStaffIndex).PayGroup), xBreakMins, CInt(xPrintDept), xFooter, xRoster.Rows(xAccruedCount).Days(xDayCount), xEntitleCellDetail, xTakenCellDetail, xFirstDayDept, iInclBreaks, xPrintBreaksInsteadOfDepts, iRolesToInclInWorkedHrs)

                                ' The department label is applied again after
                                ' AddLeaveTimesToCells. It uses the same footer-or-header rule as
                                ' before that call.
                                If xPrintDept AndAlso xFirstDayDept Then
                                    If xDay.RosterSplits(0).RoleType <> "" AndAlso (_comodFiles.GlobalSettings.Roster.BreakPrint = enmBreakPrinting.DO_NOT_PRINT_BREAKS) Then
                                        xTakenCellDetail.StretchFooterToPreviousColumn = True
                                        xTakenCellDetail.Footer.Text = xDay.RosterSplits.Item(0).Department
                                        xTakenCellDetail.Footer.AdjustFont(11, FontStyle.Regular)
                                        Dim xDeptBackColour As Color
                                        Dim xDeptForeColour As Color
                                        _comodFiles.Colours.GetDeptColours(xDay.RosterSplits(0).Department, xDeptBackColour, xDeptForeColour)
                                        xTakenCellDetail.Footer.SetColours(xDeptForeColour, xDeptBackColour)
                                    ElseIf xDay.RosterSplits(0).RoleType <> "" Then
                                        xTakenCellDetail.StretchHeaderToPreviousColumn = True
                                        xTakenCellDetail.Header.Text = xDay.RosterSplits.Item(0).Department
                                        xTakenCellDetail.Header.AdjustFont(11, FontStyle.Regular)
                                        Dim xDeptBackColour As Color
                                        Dim xDeptForeColour As Color
                                        _comodFiles.Colours.GetDeptColours(xDay.RosterSplits(0).Department, xDeptBackColour, xDeptForeColour)
                                        xTakenCellDetail.Header.SetColours(xDeptForeColour, xDeptBackColour)
                                    End If
                                ElseIf xPrintDept Then
                                    If xDay.RosterSplits(0).RoleType = "" OrElse xDay.RosterSplits(0).RoleType = "" Then
                                        If xDay.RosterSplits.Count < 1 Then
                                            xEntitleCellDetail.Header.Text = " "
                                            xTakenCellDetail.Header.Text = " "
                                        End If
                                    End If
                                End If
                                'Handle exception of split days
                                If xDay.RosterSplits(xDay.RosterSplits.Count - 1).IsLastSplitForDay Then
                                    Select Case xDay.EndTimeType
                                        Case enmSplitEnds.UNTIL_CLOSE
                                            xLeaveTaken = "Until Close"
                                            ' "Until" text goes to the footer when the break is
                                            ' longer than SplitBreakDifferential. Otherwise it
                                            ' replaces the time in the body.
                                            If xBreakMins > _comodFiles.GarviDex.SplitBreakDifferential Then
                                                xTakenCellDetail.Footer.Text = xLeaveTaken
                                            Else
                                                xTakenCellDetail.Body.Text = xLeaveTaken
                                            End If
                                        Case enmSplitEnds.UNTIL_REQUIRED
                                            xLeaveTaken = "Until Req"
                                            If xBreakMins > _comodFiles.GarviDex.SplitBreakDifferential Then
                                                xTakenCellDetail.Footer.Text = xLeaveTaken
                                            Else
                                                xTakenCellDetail.Body.Text = xLeaveTaken
                                            End If
                                    End Select
                                    ' The last split's own end type is checked after the day's
                                    ' EndTimeType, so it wins when both match. Every close variant
                                    ' writes to the footer whatever the break length.
                                    Select Case xDay.RosterSplits(xDay.RosterSplits.Count - 1).EndShiftType
                                        Case enmSplitEnds.UNTIL_CLOSE, enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                            xLeaveTaken = "Until Close"
                                            xTakenCellDetail.Footer.Text = xLeaveTaken
                                        Case enmSplitEnds.UNTIL_REQUIRED, enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED, enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                            xLeaveTaken = "Until Req"
                                            If xBreakMins > _comodFiles.GarviDex.SplitBreakDifferential Then
                                                xTakenCellDetail.Footer.Text = xLeaveTaken
                                            Else
                                                xTakenCellDetail.Body.Text = xLeaveTaken
                                            End If
                                    End Select
                                End If

                                ' The first split's type can replace the Entitlements time with
                                ' "From Open" or "1st Patient". The combined "until" variants also
                                ' match here.
                                Select Case xDay.RosterSplits(0).EndShiftType
                                    Case enmSplitEnds.FROM_OPEN, enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                        xLeaveEntitlements = "From Open"
                                        xEntitleCellDetail.Body.Text = xLeaveEntitlements
                                    Case enmSplitEnds.FIRST_PATIENT, enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE, enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                        xLeaveEntitlements = "1st Patient"
                                        xEntitleCellDetail.Body.Text = xLeaveEntitlements
                                End Select

                                ' Cells are added in Entitlements then Taken order, matching the
                                ' second heading row.
                                xDetailRow.Cells.Add(xEntitleCellDetail)
                                xDetailRow.Cells.Add(xTakenCellDetail)
                            End If
                            xFirstDayDept = xPrintDept
                        End If   'If Not xOnlyPrintDaysWithShifts OrElse 
                    Next    'For xDayCount As Integer = 0 To 6
                    ' Only rows that are not hidden are added. Hidden staff leave no blank row
                    ' behind.
                    xSectionDetail.Rows.Add(xDetailRow)
                End If
            End If
        Next

        If iPrintTotals Then
            ' The totals row mirrors the layout of the other rows: a blank staff cell, then a
            ' label and a value for each printed day.
            Dim xDetailRow As New clPrintData.RowDetail(45, modPrint.enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular)
            xDetailRow.Cells.AddText("")
            For xDayCount As Integer = 0 To 6
                If Not xOnlyPrintDaysWithShifts OrElse AnyRowHasSplitsOnDay(xRoster.Rows, xDayCount) Then
                    xDetailRow.Cells.AddText("Staff Count:")
                    ' Counts come from iRoster for the requested departments, limited by the roles
                    ' counted in worked hours. They are not counted from the filtered rows printed
                    ' above.
                    xDetailRow.Cells.AddText(CStr(iRoster.StaffCountOnDay(iDepartments, xDayCount, GetRolesCountedInWorkedHours(pG, False, True), iRolesToInclInWorkedHrs)))
                End If
            Next
            xSectionDetail.Rows.Add(xDetailRow)
        End If

        ' Column 0, the staff column, is styled last as left-aligned, bold and size 14 across all
        ' the rows added to the section.
        xSectionDetail.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 14, System.Drawing.FontStyle.Bold)
    End Sub
End Module
End Namespace
