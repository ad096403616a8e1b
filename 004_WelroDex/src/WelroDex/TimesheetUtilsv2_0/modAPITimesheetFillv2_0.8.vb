Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0._Shift
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.GarviDexSettingsUtilsv2_0
Imports AllowanceHelpers
Imports StaffEntryLookup

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetFillv2_0
#Region "clSiteSettings"
    ''' <summary>
    ''' Builds one day's clocked splits on shift, where dayNo counts from date1 across week A and
    ''' then week B. The order is: paid splits cleared, then allowance splits, then an optional
    ''' pre-clock shift ending at the first clock-out, then the paired shifts, and then an optional
    ''' final shift running to business-hours end.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub FillTimesheetDay(ByRef shift As Timesheet.Shift, ByVal stDepartment As String, ByVal staffPayGroup As clGroups.clPayGroup, ByVal staffItem As StaffListItem, ByVal date1 As Date, ByVal dayNo As Integer, ByVal rWkAMShift As Roster.Shift,
                             ByVal ClockInThisEntry As clClockTimes.clEntry, ByVal DepartmentFilter As List(Of String), ByVal ClkTmWeekA As clClockTimes, ByVal ClkTmWeekB As clClockTimes, ByVal settings As clGarviDexSettings, ByVal siteSettings As clSiteSettings)
        Dim defaultDept As String = GetDefaultDepartment(staffItem, stDepartment, settings)
        Dim endOfDayByDepartment As Boolean = settings.EndOfDayByDepartment
        Dim allOpts As APIDictionaryList(Of Int64, OptAllowance) = Nothing
        Dim useOptAllows As Boolean = settings.Custom.UsesOptAllow

        If useOptAllows Then
            If siteSettings.OptAllow IsNot Nothing Then
                allOpts = AllowanceUtils.ToLibraryDictionary(siteSettings.OptAllow)
            Else
                useOptAllows = False
            End If
        End If

        ' INITIALIZE DATA AS REQUIRED
        If endOfDayByDepartment Then
            ' When endOfDayByDepartment is set and the staff member has no default department,
            ' DepartmentFilter must hold at least one entry or this index throws.
            If defaultDept = "" Then defaultDept = DepartmentFilter(0) 'if no default dept for staff and not showing all depts in class room, then use first department on list -- usually shop
        Else
            ' This only rebinds the local parameter, so the caller's list is unchanged. The empty
            ' list makes every later filter check pass through its Count = 0 test.
            DepartmentFilter = New List(Of String) 'if showing all depts, always fill timesheet without regard to any department-related info
        End If
        Dim payG As clGroups.clGroup = modAPIStaffListItem.GetPayGroup(staffItem, staffPayGroup)

        ClearPaidSplits(shift, DepartmentFilter) 'Checks for leave shifts and places them into clocked shifts into the sorted left hand offset as paid splits.

        Dim _ClockIns As New List(Of clClockTimes.clClock) 'Constructing the object that will hold valide clocks from the week file.
        Dim _eIndex As Integer = -1 'Holds the index of an existing or new clocktimes.entry (LC)
        ' Days 0 to 6 read week A, and later days read week B by dayNo Mod 7, so day 9 is week B
        ' day 2.
        If dayNo < 7 Then
            _eIndex = ClkTmWeekA.Days(dayNo).Entries.IndexOf(shift.StaffCode)
            If _eIndex <> -1 Then
                With ClkTmWeekA.Days(dayNo).Entries(_eIndex)
                    For _cIndex As Integer = 0 To .ClockTimes.Count - 1
                        'If department at this clock matches the class room single department requirements, then add
                        '  Or is within the list of allowed department and is an timesheet of all departments
                        '  insert into array
                        If (endOfDayByDepartment OrElse DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(.ClockTimes(_cIndex).Department)) Then _ClockIns.Add(Clone(.ClockTimes(_cIndex)))
                    Next _cIndex
                End With
            End If
        Else
            _eIndex = ClkTmWeekB.Days(dayNo Mod 7).Entries.IndexOf(shift.StaffCode)
            If _eIndex <> -1 Then
                With ClkTmWeekB.Days(dayNo Mod 7).Entries(_eIndex)
                    For i As Integer = 0 To .ClockTimes.Count - 1
                        'If department at this clock matches the class room single department requirements, then add
                        '  Or is within the list of allowed department and is an timesheet of all departments
                        '  insert into array
                        If (endOfDayByDepartment OrElse DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(.ClockTimes(i).Department)) Then _ClockIns.Add(Clone(.ClockTimes(i)))
                    Next i
                End With
            End If
        End If
        ' This works from _eIndex and the week files, and it runs before the department check
        ' below can empty _ClockIns.
        AddOptAllowanceSplitsForDays(date1.AddDays(dayNo), dayNo, _eIndex, shift, ClkTmWeekA, ClkTmWeekB)
        'If we are only want to include shifts from the current department with which we are working, then zero the array.
        If endOfDayByDepartment Then
            ' Only the clocked splits are dropped here. The paid splits from ClearPaidSplits and
            ' the allowance splits added above are kept.
            If Not (modAPIStaffListItem.IsInDepartment(staffItem, stDepartment, DepartmentFilter, settings)) Then _ClockIns = New List(Of clClockTimes.clClock)
        End If

        Dim _leadingClockOut As Integer = 0
        Dim _trailingClockIn As Integer = 0

        ' A clock-out first or a clock-in last is only treated as carried across midnight when
        ' business hours run to 24:00 or later. Otherwise the clocks are paired strictly in order
        ' from the first one.
        If _ClockIns.Count > 0 AndAlso settings.BusinessHours.Span.EndTime >= New clTime(24, 0) Then
            If Not _ClockIns(0).IsClockIn Then 'Must be a clock out for ending shift then
                _leadingClockOut = 1
            End If

            ' Days before the period's last day look up the next day in week A or week B. On the
            ' last day, only the first clock of ClockInThisEntry is checked, and no department
            ' filter is applied.
            If dayNo < If(settings.FortnightlyTimesheet, 13, 6) Then
                If _ClockIns(_ClockIns.Count - 1).IsClockIn Then 'Must be a clock in for beginning shift then
                    If dayNo + 1 < 7 Then
                        Dim _e1Index As Integer = ClkTmWeekA.Days(dayNo + 1).Entries.IndexOf(shift.StaffCode) 'Holds the index of an existing or new clocktimes.entry (LC).
                        If _e1Index <> -1 Then
                            With ClkTmWeekA.Days(dayNo + 1).Entries(_e1Index)
                                For _cIndex As Integer = 0 To .ClockTimes.Count - 1
                                    ' Only the first next-day clock that passes the department
                                    ' filter decides. A clock-in there leaves today's last
                                    ' clock-in unpaired, and a clock-out carries the shift past
                                    ' midnight. When endOfDayByDepartment is set, today's clocks
                                    ' were taken from all departments, but this scan still applies
                                    ' the filter.
                                    If (DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(.ClockTimes(_cIndex).Department)) Then
                                        'clock.department in the time of clockin event at index _cIndex in next day's (e1) entries
                                        If .ClockTimes(_cIndex).IsClockIn Then
                                            Exit For 'the time at index _cIndex in the next day's entry time IS a clockin, so exit
                                        Else
                                            _trailingClockIn = 1
                                            Exit For 'the time at index _cIndex in the next day's entry time is NOT a clockin
                                        End If
                                    End If
                                Next _cIndex
                            End With
                        End If
                    Else
                        Dim _e1Index As Integer = ClkTmWeekB.Days((dayNo + 1) Mod 7).Entries.IndexOf(shift.StaffCode) 'Holds the index of an existing or new clocktimes.entry (LC).
                        If _e1Index <> -1 Then
                            With ClkTmWeekB.Days((dayNo + 1) Mod 7).Entries(_e1Index)
                                For _cIndex As Integer = 0 To .ClockTimes.Count - 1
                                    If (DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(.ClockTimes(_cIndex).Department)) Then
                                        'clock.department in the time of clockin event at index _cIndex in next day's (e1) entries
                                        If .ClockTimes(_cIndex).IsClockIn Then
                                            Exit For 'the time at index _cIndex in the next day's entry time IS a clockin, so exit
                                        Else
                                            _trailingClockIn = 1
                                            Exit For 'the time at index _cIndex in the next day's entry time is NOT a clockin
                                        End If
                                    End If
                                Next _cIndex
                            End With
                        End If
                    End If
                End If
            Else
                If ClockInThisEntry IsNot Nothing AndAlso ClockInThisEntry.ClockTimes.Count > 0 AndAlso Not ClockInThisEntry.ClockTimes(0).IsClockIn Then
                    _trailingClockIn = 1
                End If
            End If
        End If

        ' Each shift needs two clocks, and each end carried across midnight adds the clock that is
        ' missing. Example: clocks out 02:00, in 09:00, out 17:00 and in 22:00 with both
        ' modifications set give (4 + 1 + 1) \ 2 = 3. With no modification, an odd trailing clock
        ' is dropped by the integer division.
        Dim _numShiftsFromClocks As Integer = (_ClockIns.Count + _leadingClockOut + _trailingClockIn) \ 2
        Dim _ClockInDate As Date = date1.AddDays(dayNo).Date
        ' _leadingClockOut is only set when _ClockIns has a clock, so _finishDate always has a
        ' value here. The shift runs from business-hours start on this day to the first clock,
        ' which is a clock-out.
        If _leadingClockOut = 1 Then 'add the pre-clock shift (only if it clocks out)
            Dim _startDate As Date = settings.BusinessHours.Span.StartTime.ToDate(_ClockInDate, False)
            Dim _finishDate As Date?
            If _ClockIns.Count > 0 Then _finishDate = _ClockIns(0).Time.ToDate(_ClockInDate, False)
            Dim _nextLaterDate As Date?
            If _ClockIns.Count > 1 Then _nextLaterDate = _ClockIns(1).Time.ToDate(_ClockInDate, False)
            Dim ssDepartment As String = ""
            If _ClockIns.Count > 0 Then ssDepartment = _ClockIns(0).Department
            Dim ssRole As String = ""
            Dim ssOpts As List(Of OptAllowance.Input) = Nothing
            ' The pre-clock and final shifts take a clock's allowance inputs as they are. Only the
            ' paired shifts pass them through ValidateInputs.
            If useOptAllows AndAlso (_leadingClockOut < _ClockIns.Count) Then ssOpts = _ClockIns(0).OptAllow
            If siteSettings.PromptForRoleAtClockon AndAlso (_leadingClockOut < _ClockIns.Count) Then ssRole = _ClockIns(0).ClockedIntoRole
            AddLegacySplit(shift, staffPayGroup, 0, defaultDept,
                                       ssDepartment,
                                       rWkAMShift, Nothing, _startDate, _finishDate.Value, _nextLaterDate, date1, dayNo, payG, settings, siteSettings, allOpts, ssRole, ssOpts)
        End If

        ' Split index i maps to its clock-in at i1 = i * 2 - _leadingClockOut. Indexes 0, 1, 2 read
        ' clocks 0, 2, 4, and after a pre-clock shift indexes 1, 2, 3 read clocks 1, 3, 5. The
        ' upper bound keeps i1 + 1 below _ClockIns.Count, so both values passed as .Value below
        ' are always set.
        For i As Integer = _leadingClockOut To _numShiftsFromClocks - 1 - _trailingClockIn 'Ways of getting to each dayno -1 1 3   (0 1 2)    2 4 6
            Dim i1 As Integer = i * 2 - _leadingClockOut
            Dim istartFinishDate As Date? = Nothing
            If i1 > 0 Then istartFinishDate = _ClockIns(i1 - 1).Time.ToDate(_ClockInDate, False)
            Dim deuxiemeOuFinTache As Date? = Nothing 'from WeekA or WeekB
            If i1 < _ClockIns.Count Then deuxiemeOuFinTache = _ClockIns(i1).Time.ToDate(_ClockInDate, False)
            Dim troisiemeOuMilieuTache As Date? = Nothing 'from WeekA or WeekB
            If i1 + 1 < _ClockIns.Count Then troisiemeOuMilieuTache = _ClockIns(i1 + 1).Time.ToDate(_ClockInDate, False)
            Dim nexttime As Date? = Nothing
            If i1 + 2 < _ClockIns.Count Then nexttime = _ClockIns(i1 + 2).Time.ToDate(_ClockInDate, False)
            Dim ssDepartment As String = ""
            If i1 < _ClockIns.Count Then ssDepartment = _ClockIns(i1).Department
            Dim ssRole As String = ""
            Dim ssOpts As New List(Of OptAllowance.Input)
            Dim optErrors As List(Of String)
            ' Inputs recorded at both the clock-in and the clock-out of a pair are merged into one
            ' ssOpts list.
            If useOptAllows AndAlso (i1 < _ClockIns.Count) Then
                optErrors = New List(Of String)
                AllowanceUtils.ValidateInputs(ssOpts, allOpts, _ClockIns(i1).OptAllow, optErrors)
            End If
            If useOptAllows AndAlso (i1 + 1 < _ClockIns.Count) Then
                optErrors = New List(Of String)
                AllowanceUtils.ValidateInputs(ssOpts, allOpts, _ClockIns(i1 + 1).OptAllow, optErrors)
            End If
            If siteSettings.PromptForRoleAtClockon AndAlso (i1 < _ClockIns.Count) Then ssRole = _ClockIns(i1).ClockedIntoRole

            AddLegacySplit(shift, staffPayGroup, i, defaultDept,
                                       ssDepartment,
                                       rWkAMShift, istartFinishDate, deuxiemeOuFinTache.Value, troisiemeOuMilieuTache.Value, nexttime, date1, dayNo, payG, settings, siteSettings, allOpts, ssRole, ssOpts)
        Next i 'From the loop above

        'Deal with a final clockout at the end of the day (_trailingClockIn).
        If _trailingClockIn = 1 Then
            ' The final shift runs from the last clock, a clock-in, to business-hours end. It is
            ' added at index _numShiftsFromClocks, after every paired split.
            Dim _finishintDex As Integer = _ClockIns.Count - 1
            Dim _startDate As Date?
            If _finishintDex > 0 Then _startDate = _ClockIns(_finishintDex - 1).Time.ToDate(_ClockInDate, False)
            Dim _finishDate As Date?
            If _finishintDex < _ClockIns.Count Then _finishDate = _ClockIns(_finishintDex).Time.ToDate(_ClockInDate, False)
            Dim _nextLaterDate As Date = settings.BusinessHours.Span.EndTime.ToDate(_ClockInDate, False)
            Dim ssDepartment As String = _ClockIns(_finishintDex).Department
            Dim ssRole As String = ""
            Dim ssOpts As List(Of OptAllowance.Input) = Nothing
            If useOptAllows AndAlso (_leadingClockOut < _ClockIns.Count) Then ssOpts = _ClockIns(_finishintDex).OptAllow
            If siteSettings.PromptForRoleAtClockon AndAlso (_finishintDex < _ClockIns.Count) Then ssRole = _ClockIns(_finishintDex).ClockedIntoRole
            AddLegacySplit(shift, staffPayGroup, _numShiftsFromClocks, defaultDept,
                                       ssDepartment,
                                       rWkAMShift, _startDate, _finishDate.Value, _nextLaterDate, Nothing, date1, dayNo, payG, settings, siteSettings, allOpts, ssRole, ssOpts)
        End If
    End Sub
#End Region
#Region "API"
    ''' <summary>
    ''' Builds the splits for date1 in the same order as FillTimesheetDay, but it finds the week and
    ''' the day by date rather than by day number.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub FillTimesheetDayV2(ByVal date1 As Date, ByRef shift As Timesheet.Shift, ByVal stDepartment As String, ByVal staffPayGroup As PayGroup, ByVal staffItem As StaffListItem, ByVal rosterStartDate As Date, ByVal rostershift As Roster.Shift,
                             ByVal ClockTimeEntry As ClockTimes.Entry, ByVal DepartmentFilter As List(Of String), ByVal ClkTmWeekA As ClockTimes, ByVal ClkTmWeekB As ClockTimes, ByVal settings As GarviDexSettings, ByVal allDepartments As Departments, ByVal userSets As UserSettings)

        Dim defaultDept As String = GetDefaultDepartment(staffItem, stDepartment, allDepartments)
        Dim endOfDayByDepartment As Boolean = settings.EndOfDayByDepartment
        Dim allOpts As APIDictionaryList(Of Int64, OptAllowance) = Nothing
        Dim useOptAllows As Boolean = settings.Custom.UseOptAllows

        If useOptAllows Then
            If userSets.OptAllow IsNot Nothing Then
                allOpts = AllowanceUtils.CloneToDictionary(userSets.OptAllow)
            Else
                useOptAllows = False
            End If
        End If

        ' INITIALIZE DATA AS REQUIRED
        If endOfDayByDepartment Then
            ' When endOfDayByDepartment is set and the staff member has no default department,
            ' DepartmentFilter must hold at least one entry or this index throws.
            If defaultDept = "" Then defaultDept = DepartmentFilter(0) 'if no default dept for staff and not showing all depts in class room, then use first department on list -- usually shop
        Else
            ' This only rebinds the local parameter, so the caller's list is unchanged. The empty
            ' list makes every later filter check pass through its Count = 0 test.
            DepartmentFilter = New List(Of String) 'if showing all depts, always fill timesheet without regard to any department-related info
        End If
        Dim payG As Group = modAPIStaffListItem.GetPayGroup(staffItem, staffPayGroup)
        ClearPaidSplits(shift, DepartmentFilter) 'Checks for leave shifts and places them into clocked shifts into the sorted left hand offset as paid splits.

        Dim _ClockIns As New List(Of ClockTimes.ClockTime) 'Constructing the object that will hold valid roster clocks from the week file.
        Dim _eIndex As Integer = -1 'Holds the index of an existing or new clocktimes.entry (RC).
        ' The week is chosen by comparing the date with each file's EndDate. A date after week B's
        ' end matches neither, so _eIndex stays -1 and no clocks are read.
        If date1.Date <= ClkTmWeekA.EndDate.Date Then
            _eIndex = EntryLookupModule.FindEntryIndex(ClkTmWeekA.Days(date1), CLng(shift.StaffCode))
            If _eIndex <> -1 Then
                With ClkTmWeekA.Days(date1).Entries(_eIndex)
                    For i As Integer = 0 To .Times.Count - 1
                        If (endOfDayByDepartment OrElse DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(.Times(i).Department)) Then _ClockIns.Add(Clone(.Times(i)))
                    Next i
                End With
            End If
        ElseIf date1.Date <= ClkTmWeekB.EndDate.Date Then
            _eIndex = EntryLookupModule.FindEntryIndex(ClkTmWeekB.Days(date1), CLng(shift.StaffCode))
            If _eIndex <> -1 Then
                With ClkTmWeekB.Days(date1).Entries(_eIndex)
                    For i As Integer = 0 To .Times.Count - 1
                        If (endOfDayByDepartment OrElse DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(.Times(i).Department)) Then _ClockIns.Add(Clone(.Times(i)))
                    Next i
                End With
            End If
        End If
        AddOptAllowanceSplitsForDate(date1, _eIndex, shift, ClkTmWeekA, ClkTmWeekB)

        'If we are only wanting to include shifts from the current department with which we are working then zero the array.
        If endOfDayByDepartment Then
            ' Only the clocked splits are dropped here. The paid splits from ClearPaidSplits and
            ' the allowance splits added above are kept.
            If Not (modAPIStaffListItem.IsInDepartment(staffItem, stDepartment, DepartmentFilter, allDepartments)) Then _ClockIns = New List(Of ClockTimes.ClockTime)
        End If

        'Deal with a single clockin at the beginning of the day needing to be clocked out at shift end time.
        Dim _leadingClockOut As Integer = 0
        Dim _trailingClockIn As Integer = 0

        ' This is the same carry-over rule as the settings version, with the midnight test taken
        ' from BusinessHoursIncludeMidnight.
        If _ClockIns.Count > 0 AndAlso modAPIGarviDexSettingsv2_0.BusinessHoursIncludeMidnight(settings.BusinessHours.Span.EndTime) Then
            If Not _ClockIns(0).IsClockIn Then 'Must be a clock out for ending shift then
                _leadingClockOut = 1
            End If

            ' This test excludes the period's last day. If the next day falls after week B's end,
            ' neither lookup below runs and _trailingClockIn stays 0. ClockTimeEntry is only
            ' checked from the period's last day on.
            If date1.Date < rosterStartDate.Date.AddDays(If(settings.FortnightlyTimesheet, 13, 6)) Then
                If _ClockIns(_ClockIns.Count - 1).IsClockIn Then 'Must be a clock in for beginning shift then
                    If date1.Date.AddDays(1) <= ClkTmWeekA.EndDate.Date Then 'next clock time day is in week A
                        Dim _e2Index As Integer = EntryLookupModule.FindEntryIndex(ClkTmWeekA.Days(date1.AddDays(1)), CLng(shift.StaffCode)) 'Holds the index of an existing or new clocktimes.entry (RC).
                        If _e2Index <> -1 Then
                            With ClkTmWeekA.Days(date1.AddDays(1)).Entries(_e2Index)
                                For _cIndex As Integer = 0 To .Times.Count - 1
                                    If (DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(.Times(_cIndex).Department)) Then
                                        If .Times(_cIndex).IsClockIn Then
                                            Exit For 'the time at index _cIndex in the next day's entry time IS a clockin, so exit
                                        Else
                                            _trailingClockIn = 1
                                            Exit For 'the time at index _cIndex in the next day's entry time is NOT a clockin
                                        End If
                                    End If
                                Next _cIndex
                            End With
                        End If
                    ElseIf date1.Date.AddDays(1) <= ClkTmWeekB.EndDate.Date Then 'next clock time day is in week B
                        Dim _e2Index As Integer = EntryLookupModule.FindEntryIndex(ClkTmWeekB.Days(date1.AddDays(1)), CLng(shift.StaffCode)) 'Holds the index of an existing or new clocktimes.entry (RC).
                        If _e2Index <> -1 Then
                            With ClkTmWeekB.Days(date1.AddDays(1)).Entries(_e2Index)
                                For _cIndex As Integer = 0 To .Times.Count - 1
                                    If (DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(.Times(_cIndex).Department)) Then
                                        If .Times(_cIndex).IsClockIn Then
                                            Exit For 'the time at index _cIndex in the next day's entry time IS a clockin, so exit
                                        Else
                                            _trailingClockIn = 1
                                            Exit For 'the time at index _cIndex in the next day's entry time is NOT a clockin
                                        End If
                                    End If
                                Next _cIndex
                            End With
                        End If
                    End If
                End If
            Else
                If ClockTimeEntry IsNot Nothing AndAlso ClockTimeEntry.Times.Count > 0 AndAlso Not ClockTimeEntry.Times(0).IsClockIn Then
                    _trailingClockIn = 1
                End If
            End If
        End If
        'loop
        Dim _numShiftsFromClocks As Integer = (_ClockIns.Count + _leadingClockOut + _trailingClockIn) \ 2
        ' _leadingClockOut is only set when _ClockIns has a clock, so _nextLaterDate always has a
        ' value. The shift runs from business-hours start on date1 to the first clock, which is a
        ' clock-out.
        If _leadingClockOut = 1 Then 'add the pre-clock shift (only if it clocks out)
            Dim _startDate As New clTime(settings.BusinessHours.Span.StartTime.Hour, settings.BusinessHours.Span.StartTime.Minute)
            ' Only the business-hours start and end are turned into dates on date1. The clock
            ' times are used as the Date values they already carry.
            Dim _finishDate As Date = _startDate.ToDate(date1, False)
            Dim _nextLaterDate As Date?
            If _ClockIns.Count > 0 Then _nextLaterDate = _ClockIns(0).Time
            Dim _nexttime As Date?

            If _ClockIns.Count > 1 Then _nexttime = _ClockIns(1).Time
            Dim ssDepartment As String = ""
            If _ClockIns.Count > 0 Then ssDepartment = _ClockIns(0).Department
            Dim ssRole As String = ""
            Dim ssOpts As List(Of OptAllowance.Input) = Nothing
            If useOptAllows AndAlso (_leadingClockOut < _ClockIns.Count) Then ssOpts = _ClockIns(0).Opt
            If userSets.PromptRoleAtClockon AndAlso (_leadingClockOut < _ClockIns.Count) Then ssRole = _ClockIns(0).ClockedIntoRole
            AddSplit(date1, shift, staffPayGroup, 0, defaultDept,
                                       ssDepartment,
                                       rostershift, Nothing, _finishDate, _nextLaterDate.Value, _nexttime, rosterStartDate, payG, settings, userSets, allOpts, ssRole, ssOpts)
        End If

        ' This uses the same mapping as the settings version. Split i reads its clock-in at i * 2
        ' - _leadingClockOut, and the bound keeps _s1f and _s2f set.
        For i As Integer = _leadingClockOut To _numShiftsFromClocks - 1 - _trailingClockIn 'Ways of getting to each dayno -1 1 3   (0 1 2)    2 4 6
            Dim i1 As Integer = i * 2 - _leadingClockOut
            Dim _if As Date? = Nothing 'from WeekA or WeekB
            If i1 > 0 Then _if = _ClockIns(i1 - 1).Time
            Dim _s1f As Date? = Nothing 'from WeekA or WeekB
            If i1 < _ClockIns.Count Then _s1f = _ClockIns(i1).Time
            Dim _s2f As Date? = Nothing 'from WeekA or WeekB
            If i1 + 1 < _ClockIns.Count Then _s2f = _ClockIns(i1 + 1).Time
            Dim _nexttime As Date? = Nothing
            If i1 + 2 < _ClockIns.Count Then _nexttime = _ClockIns(i1 + 2).Time
            Dim ssDepartment As String = ""
            If i1 < _ClockIns.Count Then ssDepartment = _ClockIns(i1).Department
            Dim ssRole As String = ""
            Dim ssOpts As New List(Of OptAllowance.Input)
            Dim optErrors As List(Of String)
            ' Inputs recorded at both the clock-in and the clock-out of a pair are merged into one
            ' ssOpts list.
            If useOptAllows AndAlso (i1 < _ClockIns.Count) Then
                optErrors = New List(Of String)
                AllowanceUtils.ValidateInputs(ssOpts, allOpts, _ClockIns(i1).Opt, optErrors)
            End If
            If useOptAllows AndAlso (i1 + 1 < _ClockIns.Count) Then
                optErrors = New List(Of String)
                AllowanceUtils.ValidateInputs(ssOpts, allOpts, _ClockIns(i1 + 1).Opt, optErrors)
            End If
            If userSets.PromptRoleAtClockon AndAlso (i1 < _ClockIns.Count) Then ssRole = _ClockIns(i1).ClockedIntoRole
            AddSplit(date1, shift, staffPayGroup, i, defaultDept,
                                       ssDepartment,
                                       rostershift, _if, _s1f.Value, _s2f.Value, _nexttime, rosterStartDate, payG, settings, userSets, allOpts, ssRole, ssOpts)
        Next i 'From the loop above

        'Deal with a final clockout at the end of the day if needed
        If _trailingClockIn = 1 Then

            ' The final shift runs from the last clock, a clock-in, to business-hours end on
            ' date1. It is added at index _numShiftsFromClocks, after every paired split.
            Dim _finishintDex As Integer = _ClockIns.Count - 1

            Dim _startDate As Date?
            If _finishintDex > 0 Then _startDate = _ClockIns(_finishintDex - 1).Time

            Dim _finishDate As Date? ' this is the end time of the previous ClockIn or ClockOff

            If _finishintDex < _ClockIns.Count Then _finishDate = _ClockIns(_finishintDex).Time

            Dim _nextLaterDate As New clTime(settings.BusinessHours.Span.EndTime.Hour, settings.BusinessHours.Span.EndTime.Minute)
            Dim _nextLaterDateValue As Date = _nextLaterDate.ToDate(date1, False)

            Dim ssDepartment As String = _ClockIns(_finishintDex).Department
            Dim ssRole As String = ""
            Dim ssOpts As List(Of OptAllowance.Input) = Nothing
            If useOptAllows AndAlso (_leadingClockOut < _ClockIns.Count) Then ssOpts = _ClockIns(_finishintDex).Opt
            If userSets.PromptRoleAtClockon AndAlso (_finishintDex < _ClockIns.Count) Then ssRole = _ClockIns(_finishintDex).ClockedIntoRole
            AddSplit(date1, shift, staffPayGroup, _numShiftsFromClocks, defaultDept,
                                       ssDepartment,
                                       rostershift, _startDate, _finishDate.Value, _nextLaterDateValue, Nothing, rosterStartDate, payG, settings, userSets, allOpts, ssRole, ssOpts)

        End If

    End Sub

#End Region
End Module
End Namespace
