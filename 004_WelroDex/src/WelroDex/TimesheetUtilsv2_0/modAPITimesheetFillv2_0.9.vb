' Turns a day's clock-on and clock-off records into paid pieces of a timesheet shift, each
' resolved to a department, role and rounded start and end. BuildShiftSplits pairs the records,
' adding a leading piece when the day opens with a clock-off and a trailing piece when it closes
' with a clock-on that ends after midnight. It passes each pair to AddSplit, which applies break
' tolerance and rounding before FillHoursFromRoster. AddLegacySplit and AdjustTimeToIncrement do
' the same work for the older settings types. The AddOptAllowance helpers attach
' optional-allowance inputs as zero-length splits.
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.GarviDexSettingsUtilsv2_0
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0._Shift
Imports AllowanceHelpers

Namespace WelroDex.TimesheetUtilsv2_0

    Partial Public Module modAPITimesheetFillv2_0

        ''' <summary>
        ''' Fills tsShift for shiftDate and resets its paid splits first. Clock records are paired
        ''' in order, in then out, and each pair becomes one AddSplit call. The split index passed
        ''' on (0, Ti, or shiftCount for the trailing piece) chooses which roster split supplies the
        ''' default department and role. departments must hold at least one entry when
        ''' EndOfDayByDepartment is on and the staff member has no default department.
        ''' </summary>
        Private Sub BuildShiftSplits(ByVal shiftDate As Date, ByRef tsShift As Timesheet.Shift, ByVal location As String, ByVal pG As PayGroup,
                                     ByVal staffItem As StaffListItem, ByVal startOfPeriod As Date, ByVal rShi As Roster.Shift,
                                     ByVal prevClockinEntries As ClockTimes.Entry, ByVal departments As List(Of String),
                                     ByVal clockTimess As SortedList(Of Date, ClockTimes.Entry), ByVal ls As GarviDexSettings,
                                     ByVal depts As Departments, ByVal staffSettings As UserSettings)

            Dim defaultDept As String = modAPIStaffListItem.GetDefaultDepartment(staffItem, location, depts)
            Dim endOfDayByDepartment As Boolean = ls.EndOfDayByDepartment
            ' Optional allowances are used only when the site setting is on and the staff member
            ' has allowance definitions. Otherwise useOptAllows is turned off, so later steps
            ' never read optAllows while it is Nothing.
            Dim optAllows As APIDictionaryList(Of Long, OptAllowance) = Nothing
            Dim useOptAllows As Boolean = ls.Custom.UseOptAllows
            If useOptAllows Then
                If staffSettings.OptAllow IsNot Nothing Then
                    optAllows = AllowanceUtils.CloneToDictionary(staffSettings.OptAllow)
                Else
                    useOptAllows = False
                End If
            End If

            ' With end-of-day by department, the given departments limit the paid splits being
            ' cleared and the next day's lookup. Without it, departments becomes an empty list,
            ' which every department check below treats as "any department".
            If endOfDayByDepartment Then

                If defaultDept = "" Then defaultDept = departments(0)

            Else

                departments = New List(Of String)

            End If

            Dim aG As Group = modAPIStaffListItem.GetPayGroup(staffItem, pG)
            ' Existing paid splits are cleared before any split is added, so a rebuild replaces
            ' the earlier result rather than stacking onto it.
            modAPIShift.ClearPaidSplits(tsShift, departments)

            Dim ces As New List(Of ClockTimes.ClockTime)

            Dim ce As ClockTimes.Entry = Nothing
            ' A day with no entry in clockTimess leaves ces empty, which gives shiftCount 0 and
            ' adds no worked splits.
            If clockTimess.ContainsKey(shiftDate) Then ce = clockTimess.Item(shiftDate)
            If ce IsNot Nothing Then

                With ce
                    For Tmi = 0 To .Times.Count - 1
                        If endOfDayByDepartment OrElse (departments.Count = 0 OrElse departments.Contains(.Times(Tmi).Department)) Then ces.Add(_comodMain.Clone(Of ClockTimes.ClockTime)(.Times(Tmi)))
                    Next
                End With

            End If

            ' The entry's own optional-allowance split is added before the department check below,
            ' so it is kept even when the worked pieces are dropped.
            AddEntryOptSplit(shiftDate, tsShift, ce)

            ' A staff member outside the location's departments gets no worked pieces for the day.
            If endOfDayByDepartment AndAlso Not modAPIStaffListItem.IsInDepartment(staffItem, location, departments, depts) Then ces = New List(Of ClockTimes.ClockTime)

            Dim StartIT As Integer = 0 'Extra in time for shifts that start after midnight on ClockIn Page but belong to day before
            Dim EndIT As Integer = 0 'Extra out time for shifts that start on ClockIn page day but finish after midnight on diff day

            If ces.Count > 0 Then

                ' Leading and trailing pieces are only considered when the business day's end time
                ' crosses midnight. Otherwise a record's partner always sits on the same clock
                ' page.
                If modAPIGarviDexSettingsv2_0.BusinessHoursIncludeMidnight(ls.BusinessHours.Span.EndTime) Then

                    ' A day whose first record is a clock-off closes a shift opened the previous
                    ' calendar day. The leading piece runs from the business-day start to that
                    ' clock-off.
                    If ces.Item(0).IsClockIn = False Then
                        StartIT = 1

                    End If

                    ' Last day of the period is start + 6, or start + 13 for fortnightly
                    ' timesheets. Before that day the next day's records in clockTimess decide
                    ' whether a trailing clock-on closes after midnight.
                    If shiftDate.Date < startOfPeriod.Date.AddDays(If(ls.FortnightlyTimesheet, 13, 6)) Then

                        ' A final clock-on with no partner is closed by the first matching record
                        ' on the next day's page. A clock-on there means no closing record exists,
                        ' so EndIT stays 0.
                        If ces.Item(ces.Count - 1).IsClockIn = True Then
                            Dim dtEntries As ClockTimes.Entry = Nothing
                            Dim dtEndDate As Date = shiftDate.AddDays(1)

                            If clockTimess.ContainsKey(dtEndDate) Then
                                dtEntries = clockTimess.Item(dtEndDate)
                                With dtEntries
                                    For Tmi = 0 To .Times.Count - 1
                                        ' Records from other departments are skipped, so only the
                                        ' first record in a matching department decides.
                                        If departments.Count = 0 OrElse departments.Contains(.Times(Tmi).Department) Then
                                            If .Times(Tmi).IsClockIn Then
                                                Exit For
                                            Else
                                                EndIT = 1
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End With
                            End If
                        End If
                    Else
                        ' On the period's last day, prevClockinEntries is used instead of the
                        ' next day's records; its first record being a clock-off adds a closing
                        ' piece.
                        If prevClockinEntries IsNot Nothing AndAlso prevClockinEntries.Times.Count > 0 AndAlso prevClockinEntries.Times(0).IsClockIn = False Then EndIT = 1

                    End If
                End If

            End If

            ' Counts the pieces. Example: ces = out 02:00, in 09:00, out 17:00, in 22:00 with
            ' StartIT 1 and EndIT 1 gives (4+1+1)\2 = 3: a leading piece, one paired piece and a
            ' trailing piece. Without either extra piece, an odd count drops the last unpaired
            ' clock-on.
            Dim shiftCount As Integer = (ces.Count + StartIT + EndIT) \ 2

            ' The leading piece uses the business-day start as its clock-in, the first clock-off
            ' as its clock-out, and the second record as the next clock-in for the break check.
            ' ces is non-empty here because StartIT is only set when it is.
            If StartIT = 1 Then

                Dim c As New clTime(ls.BusinessHours.Span.StartTime.Hour, ls.BusinessHours.Span.StartTime.Minute)
                Dim [cDate] As Date = c.ToDate(shiftDate, False)
                Dim cClockIn As Date? = Nothing
                If ces.Count > 0 Then cClockIn = ces.Item(0).Time
                Dim cClockOut As Date? = Nothing
                If ces.Count > 1 Then cClockOut = ces.Item(1).Time
                Dim stringDept As String = ""
                If ces.Count > 0 Then stringDept = ces.Item(0).Department
                Dim stringClockedIntoRole As String = ""
                Dim _optAllowance As List(Of OptAllowance.Input) = Nothing

                ' Allowance inputs for the leading piece are taken straight from the first record,
                ' without ValidateInputs.
                If useOptAllows AndAlso StartIT < ces.Count Then _optAllowance = ces.Item(0).Opt

                If staffSettings.PromptRoleAtClockon AndAlso StartIT < ces.Count Then stringClockedIntoRole = ces.Item(0).ClockedIntoRole

                AddSplit(shiftDate, tsShift, pG, 0, defaultDept, stringDept, rShi, Nothing, [cDate],
                         cClockIn.Value, cClockOut, startOfPeriod, aG, ls, staffSettings, optAllows, stringClockedIntoRole, _optAllowance)
            End If

            ' The paired loop skips the leading and trailing piece indices, which are filled by
            ' the blocks before and after it.
            For Ti = StartIT To shiftCount - 1 - EndIT
                ' Maps the piece index to its clock-in record. With StartIT 1, Ti 1 gives index 1,
                ' because the leading clock-off at index 0 has already been used. With StartIT 0,
                ' Ti 0, 1, 2 give indices 0, 2, 4.
                Dim CeIndex = Ti * 2 - StartIT

                Dim prevDayClockOut As Date? = Nothing
                If CeIndex > 0 Then prevDayClockOut = ces.Item(CeIndex - 1).Time

                Dim clockIn As Date? = Nothing
                If CeIndex < ces.Count Then clockIn = ces.Item(CeIndex).Time

                Dim clockOut As Date? = Nothing
                If CeIndex + 1 < ces.Count Then clockOut = ces.Item(CeIndex + 1).Time

                Dim nextDayClockIn As Date? = Nothing
                If CeIndex + 2 < ces.Count Then nextDayClockIn = ces.Item(CeIndex + 2).Time

                Dim cDept As String = ""
                If CeIndex < ces.Count Then cDept = ces.Item(CeIndex).Department
                Dim stringClockedIntoRole As String = ""
                Dim _optAllowance As New List(Of OptAllowance.Input)
                Dim errors As List(Of String)

                ' Inputs from both the clock-on and clock-off records are checked against
                ' optAllows and merged into one list for the piece.
                If useOptAllows AndAlso CeIndex < ces.Count Then
                    errors = New List(Of String)
                    AllowanceUtils.ValidateInputs(_optAllowance, optAllows, ces.Item(CeIndex).Opt, errors)
                End If

                If useOptAllows AndAlso CeIndex + 1 < ces.Count Then
                    errors = New List(Of String)
                    AllowanceUtils.ValidateInputs(_optAllowance, optAllows, ces.Item(CeIndex + 1).Opt, errors)
                End If

                If staffSettings.PromptRoleAtClockon AndAlso CeIndex < ces.Count Then stringClockedIntoRole = ces.Item(CeIndex).ClockedIntoRole
                AddSplit(shiftDate, tsShift, pG, Ti, defaultDept, cDept, rShi,
                         prevDayClockOut, clockIn.Value, clockOut.Value, nextDayClockIn, startOfPeriod, aG,
                         ls, staffSettings, optAllows, stringClockedIntoRole, _optAllowance)
            Next

            ' The trailing piece runs from the last clock-on to the business-day end converted
            ' onto shiftDate. Its split index is shiftCount, one past the last paired piece, so
            ' roster selection falls through to the last roster split when the roster is shorter.
            If EndIT = 1 Then
                Dim CeIndex As Integer = ces.Count - 1

                Dim prevDayClockOut As Date? = Nothing
                If CeIndex > 0 Then prevDayClockOut = ces.Item(CeIndex - 1).Time

                Dim clockIn As Date? = Nothing
                If CeIndex < ces.Count Then clockIn = ces.Item(CeIndex).Time

                Dim c As New clTime(ls.BusinessHours.Span.EndTime.Hour, ls.BusinessHours.Span.EndTime.Minute)
                Dim [cDate] As Date = c.ToDate(shiftDate, False)

                Dim cDept As String = ces.Item(CeIndex).Department
                Dim stringClockedIntoRole As String = ""
                Dim _optAllowance As List(Of OptAllowance.Input) = Nothing
                If useOptAllows AndAlso StartIT < ces.Count Then _optAllowance = ces.Item(CeIndex).Opt
                If staffSettings.PromptRoleAtClockon AndAlso CeIndex < ces.Count Then stringClockedIntoRole = ces.Item(CeIndex).ClockedIntoRole

                ' nextClockIn is Nothing, so no end-of-break adjustment applies to the trailing
                ' piece's end.
                AddSplit(shiftDate, tsShift, pG, shiftCount, defaultDept, cDept, rShi, prevDayClockOut, clockIn.Value, [cDate], Nothing,
                         startOfPeriod, aG, ls, staffSettings, optAllows, stringClockedIntoRole, _optAllowance)
            End If

        End Sub

        ''' <summary>
        ''' Adds a zero-length split at midnight of dt carrying one entry's optional allowances from
        ''' a two-week day index. Indices 7 and above read week2, so dayIndex 9 reads week2 day 2. A
        ''' negative entryIndex or a missing week adds nothing.
        ''' </summary>
        Private Sub AddOptAllowanceSplitsForDays(ByVal dt As Date, ByVal dayIndex As Integer, ByVal entryIndex As Integer, ByRef tsShift As Timesheet.Shift,
                                                 ByVal week1 As clClockTimes, ByVal week2 As clClockTimes)

            Dim split As New Timesheet.Split
            split.StartTime = dt.Date
            split.EndTime = dt.Date

            If dayIndex > 6 Then
                If week2 IsNot Nothing AndAlso entryIndex >= 0 Then split.Opt = week2.Days(dayIndex - 7).Entries(entryIndex).OptAllow
            Else
                If week1 IsNot Nothing AndAlso entryIndex >= 0 Then split.Opt = week1.Days(dayIndex).Entries(entryIndex).OptAllow
            End If

            ' Only non-empty allowance lists produce a split, so days with no inputs add no empty
            ' markers.
            If split.Opt IsNot Nothing AndAlso split.Opt.Count > 0 Then tsShift.Splits.Add(split)
        End Sub

        ''' <summary>
        ''' Date-keyed form of the split added by AddOptAllowanceSplitsForDays. It chooses the first
        ''' week whose EndDate is on or after dt, and dates past both weeks add nothing.
        ''' </summary>
        Private Sub AddOptAllowanceSplitsForDate(ByVal dt As Date, ByVal entryIndex As Integer, ByRef tsShift As Timesheet.Shift,
                                                 ByVal week1 As ClockTimes, ByVal week2 As ClockTimes)

            Dim split As New Timesheet.Split
            split.StartTime = dt.Date
            split.EndTime = dt.Date

            If week1 IsNot Nothing AndAlso dt.Date <= week1.EndDate.Date Then
                If entryIndex >= 0 Then split.Opt = week1.Days(dt).Entries(entryIndex).Opt
            ElseIf week2 IsNot Nothing AndAlso dt.Date <= week2.EndDate.Date Then
                If entryIndex >= 0 Then split.Opt = week2.Days(dt).Entries(entryIndex).Opt
            End If

            If split.Opt IsNot Nothing AndAlso split.Opt.Count > 0 Then tsShift.Splits.Add(split)
        End Sub

        ''' <summary>
        ''' Adds a midnight-to-midnight split for dt holding the clock entry's optional allowances,
        ''' if it has any.
        ''' </summary>
        Private Sub AddEntryOptSplit(ByVal dt As Date, ByRef tsShift As Timesheet.Shift, ByVal ce As ClockTimes.Entry)

            Dim split As New Timesheet.Split
            split.StartTime = dt.Date
            split.EndTime = dt.Date

            If ce IsNot Nothing Then split.Opt = ce.Opt

            If split.Opt IsNot Nothing AndAlso split.Opt.Count > 0 Then tsShift.Splits.Add(split)
        End Sub

        ''' <summary>
        ''' Counterpart of AddSplit for the clGroups, clGarviDexSettings and clSiteSettings types.
        ''' It rounds with AdjustTimeToIncrement and uses GetMaxAutoBreakInMinsOfDifference for
        ''' break adjustment.
        ''' </summary>
        Private Sub AddLegacySplit(ByRef tsShift As Timesheet.Shift, ByVal payGrp As clGroups.clPayGroup, ByVal i As Integer, ByVal defaultDept As String,
                                   ByVal clockedDept As String, ByVal rShi As Roster.Shift, ByVal prevClockOut As Date?, ByVal clockIn As Date,
                                   ByVal clockOut As Date, ByVal nextClockIn As Date?, ByVal endDate As Date, ByVal timeZoneDifference As Integer,
                                   ByVal aG As clGroups.clGroup, ByVal ls As clGarviDexSettings, ByVal staffAppSettings As clSiteSettings,
                                   ByVal optAllows As APIDictionaryList(Of Long, OptAllowance), Optional ByVal clockedIntoRole As String = "",
                                   Optional ByVal optionalAllowanceInput As List(Of OptAllowance.Input) = Nothing)

            ' A department or role chosen at clock-on wins only when the site prompts for it.
            ' Otherwise it starts empty, so the roster or the default fills it.
            Dim pay As String = If(staffAppSettings.PromptForDeptAtClockon, clockedDept, "")
            Dim role As String = If(staffAppSettings.PromptForRoleAtClockon, clockedIntoRole, "")

            ' Fallback order is roster split i, or the last roster split when i runs past the
            ' list. Example: with two roster splits, piece index 2 takes split 1. With no roster,
            ' only the department falls back and the role stays as clocked.
            If rShi Is Nothing OrElse rShi.Splits.Count = 0 Then
                pay = If(pay = "", defaultDept, pay)
            ElseIf rShi.Splits.Count = 1 Then
                pay = If(pay = "", rShi.Splits(0).Department, pay)
                role = If(role = "", rShi.Splits(0).Role, role)
            Else
                If i < rShi.Splits.Count Then
                    pay = If(pay = "", rShi.Splits(i).Department, pay)
                    role = If(role = "", rShi.Splits(i).Role, role)
                Else
                    pay = If(pay = "", rShi.Splits(rShi.Splits.Count - 1).Department, pay)
                    role = If(role = "", rShi.Splits(rShi.Splits.Count - 1).Role, role)
                End If
            End If

            ' Both ends are first rounded to the site's increment. The break checks below may then
            ' replace them.
            Dim splitStartDate As Date = AdjustTimeToIncrement(clockIn, True, False, staffAppSettings)
            Dim splitEndDate As Date = AdjustTimeToIncrement(clockOut, False, False, staffAppSettings)

            'Auto adjust if clockon at end of break within tolerance
            If nextClockIn.HasValue Then
                ' When the next clock-in follows within SplitBreakDifferential minutes, the end is
                ' either rounded again with break tolerance or kept unrounded.
                If (nextClockIn.Value - clockOut).TotalMinutes <= ls.SplitBreakDifferential Then
                    If staffAppSettings.TCP.DefaultPays.UseBreakTolerance Then
                        splitEndDate = AdjustTimeToIncrement(clockOut, False, True, staffAppSettings)
                    Else
                        splitEndDate = clockOut
                    End If
                End If
            End If

            If prevClockOut.HasValue Then
                'Auto adjust if clockoff at beginning of break within tolerance
                Dim prevClockOut2 As Date
                prevClockOut2 = AdjustTimeToIncrement(prevClockOut.Value, False, True, staffAppSettings)
                ' The gap from the previous clock-off sets the start. With tolerance on, the start
                ' is the rounded clock-off plus the break length rounded to the increment. With
                ' tolerance off, the raw clock-in is used.
                Dim difInMins = CInt((clockIn - prevClockOut.Value).TotalMinutes)
                If difInMins <= ls.SplitBreakDifferential Then
                    If staffAppSettings.TCP.DefaultPays.UseBreakTolerance Then
                        splitStartDate = prevClockOut2.AddMinutes(GetMaxAutoBreakInMinsOfDifference(difInMins, staffAppSettings))
                    Else
                        splitStartDate = clockIn
                    End If
                End If
            End If

            Dim stG As String = ""
            If aG IsNot Nothing Then stG = aG.Name
            Dim stPayGroup As String = ""
            ' A role the pay group does not define for this group is dropped as a role. If it
            ' names an allowance, it is passed as stPayGroup instead, and a prompted clock-on role
            ' that is an allowance takes precedence.
            If role <> "" AndAlso payGrp.IndexOfRole(role, stG) = -1 Then
                If staffAppSettings.Allowances.IndexOf(role) <> -1 Then stPayGroup = role
                role = ""
                If staffAppSettings.PromptForRoleAtClockon AndAlso staffAppSettings.Allowances.IndexOf(clockedIntoRole) <> -1 Then stPayGroup = clockedIntoRole
            End If

            FillHoursFromRoster(tsShift, pay, role, aG, splitStartDate, splitEndDate, stPayGroup, staffAppSettings, optAllows, optionalAllowanceInput)
        End Sub

        ''' <summary>
        ''' Resolves one piece's department and role, rounds its times with AutoAdjustClockTime,
        ''' applies break tolerance against the neighbouring records, and hands the result to
        ''' FillHoursFromRoster. prevClockOut and nextClockIn are Nothing at the edges of a day,
        ''' which turns off the matching break check.
        ''' </summary>
        Private Sub AddSplit(ByVal dt As Date, ByRef tsShift As Timesheet.Shift, ByVal pG As PayGroup, ByVal i As Integer, ByVal defaultDept As String,
                             ByVal clockedDept As String, ByVal rShi As Roster.Shift, ByVal prevClockOut As Date?, ByVal clockIn As Date,
                             ByVal clockOut As Date, ByVal nextClockIn As Date?, ByVal startOfPeriod As Date, ByVal aG As Group,
                             ByVal ls As GarviDexSettings, ByVal staffSettings As UserSettings,
                             ByVal optAllows As APIDictionaryList(Of Long, OptAllowance), Optional ByVal clockedIntoRole As String = "",
                             Optional ByVal optionalAllowanceInput As List(Of OptAllowance.Input) = Nothing)

            Dim pay As String = If(staffSettings.PromptDeptAtClockon, clockedDept, "")
            Dim role As String = If(staffSettings.PromptRoleAtClockon, clockedIntoRole, "")

            If rShi Is Nothing OrElse rShi.Splits.Count = 0 Then
                pay = If(pay = "", defaultDept, pay)
            ElseIf rShi.Splits.Count = 1 Then
                pay = If(pay = "", rShi.Splits(0).Department, pay)
                role = If(role = "", rShi.Splits(0).Role, role)
            Else
                If i < rShi.Splits.Count Then
                    pay = If(pay = "", rShi.Splits(i).Department, pay)
                    role = If(role = "", rShi.Splits(i).Role, role)
                Else
                    pay = If(pay = "", rShi.Splits(rShi.Splits.Count - 1).Department, pay)
                    role = If(role = "", rShi.Splits(rShi.Splits.Count - 1).Role, role)
                End If
            End If

            ' The third argument is False for the plain rounding. The break branches pass True so
            ' the user's break tolerance is applied.
            Dim splitStartDate As Date = AutoAdjustClockTime(clockIn, True, False, staffSettings)
            Dim splitEndDate As Date = AutoAdjustClockTime(clockOut, False, False, staffSettings)

            'Auto adjust if clockon at end of break within tolerance
            If nextClockIn.HasValue Then
                If (nextClockIn.Value - clockOut).TotalMinutes <= ls.SplitBrkDifferential Then
                    If staffSettings.Time.DefaultPays.BreakToler.Set Then
                        splitEndDate = AutoAdjustClockTime(clockOut, False, True, staffSettings)
                    Else
                        splitEndDate = clockOut
                    End If
                End If
            End If

            If prevClockOut.HasValue Then
                'Auto adjust if clockoff at beginning of break within tolerance
                Dim prevClockOut2 As Date
                prevClockOut2 = AutoAdjustClockTime(prevClockOut.Value, False, True, staffSettings)
                Dim difInMins = CInt((clockIn - prevClockOut.Value).TotalMinutes)
                ' The start adjustment uses difInMins, the whole-minute gap from the raw previous
                ' clock-off, not from its rounded value.
                If difInMins <= ls.SplitBrkDifferential Then
                    If staffSettings.Time.DefaultPays.BreakToler.Set Then
                        splitStartDate = prevClockOut2.AddMinutes(GetUserBreakAdjustment(difInMins, staffSettings))
                    Else
                        splitStartDate = clockIn
                    End If
                End If
            End If

            Dim stG As String = ""
            If aG IsNot Nothing Then stG = aG.Name
            Dim stPayGroup As String = ""
            ' Unknown roles are checked against the staff member's pay group and group name. An
            ' unknown role that is an allowance key is carried through as stPayGroup.
            If role <> "" AndAlso modAPIPayGroupv2_0.IndexOfRole(pG, role, stG) = -1 Then
                If staffSettings.Allowances.ContainsKey(role) Then stPayGroup = role
                role = ""
                If staffSettings.PromptRoleAtClockon AndAlso staffSettings.Allowances.ContainsKey(clockedIntoRole) Then stPayGroup = clockedIntoRole
            End If

            FillHoursFromRoster(tsShift, pay, role, aG, splitStartDate, splitEndDate, stPayGroup, staffSettings, optAllows, optionalAllowanceInput)
        End Sub

        ''' <summary>
        ''' Rounds the break length up to a multiple of AutoAdjustMinutes. It steps back one
        ''' increment when the excess over the lower multiple is within BreakTolerance. Example:
        ''' increment 15, gap 20 and tolerance 5 gives 30, then 20 - 15 = 5 ≤ 5, so 15 is returned.
        ''' AutoAdjustMinutes must be above zero for the loop to end on a positive gap.
        ''' </summary>
        Private Function GetMaxAutoBreakInMinsOfDifference(ByVal difInMins As Integer, ByVal staffAppSettings As clSiteSettings) As Integer
            Dim mins As Integer = 0
            Do While mins < difInMins
                mins += staffAppSettings.AutoAdjustMinutes
            Loop
            ' A gap of 0 skips the loop, so this compares 0 - (0 - increment), which is the
            ' increment itself.
            If difInMins - (mins - staffAppSettings.AutoAdjustMinutes) <= staffAppSettings.TCP.DefaultPays.BreakTolerance Then
                mins -= staffAppSettings.AutoAdjustMinutes
            End If
            Return mins
        End Function

        ''' <summary>
        ''' Same rounding as GetMaxAutoBreakInMinsOfDifference, using UserSettings.AutoAdjustMins
        ''' and BreakToler.Value.
        ''' </summary>
        Private Function GetUserBreakAdjustment(ByVal difInMins As Integer, ByVal staffSettings As UserSettings) As Integer
            Dim mins As Integer = 0
            Do While mins < difInMins
                mins += staffSettings.AutoAdjustMins
            Loop
            If difInMins - (mins - staffSettings.AutoAdjustMins) <= staffSettings.Time.DefaultPays.BreakToler.Value Then
                mins -= staffSettings.AutoAdjustMins
            End If
            Return mins
        End Function

        ''' <summary>
        ''' Rounds dt to the nearest AutoAdjustMinutes on the minute field only, so seconds are
        ''' untouched. It then lets the clock-on or clock-off adjuster see both the original and the
        ''' rounded time, and returns adjusted as it stands after that call.
        ''' </summary>
        Private Function AdjustTimeToIncrement(ByVal dt As Date, ByVal isClockOn As Boolean, ByVal useBreakTolerance As Boolean,
                                               ByVal staffAppSettings As clSiteSettings) As Date
            Dim adjusted As Date = dt
            Dim remainder As Single = adjusted.Minute Mod staffAppSettings.AutoAdjustMinutes

            If remainder <> 0 Then
                ' Halves round up. With increment 15, 08:08 leaves 8 ≥ 7.5 and becomes 08:15,
                ' while 08:07 leaves 7 and becomes 08:00.
                If remainder >= CSng(staffAppSettings.AutoAdjustMinutes / 2) Then
                    adjusted = adjusted.AddMinutes(staffAppSettings.AutoAdjustMinutes - remainder)
                Else
                    adjusted = adjusted.AddMinutes(-remainder)
                End If
            End If

            ' Clock-on times go to AdjustClockOnTime. Every other time, including break-tolerant
            ' ends, goes to AutoAdjustPreviousNextSplit with the useBreakTolerance flag.
            If isClockOn Then
                AdjustClockOnTime(dt, adjusted, staffAppSettings.AutoAdjustMinutes, staffAppSettings)
            Else
                AutoAdjustPreviousNextSplit(dt, adjusted, staffAppSettings.AutoAdjustMinutes, useBreakTolerance, staffAppSettings)
            End If

            Return adjusted
        End Function

    End Module

End Namespace
