' Builds, for each staff member, a per-day list of timed splits covering a 7-day or 14-day period,
' then totals those splits' minutes by role and department. For each day, Fill and
' FillForNoEndOfDayByDept decide whether the day's splits come from the timesheet, the roster or a
' mix, based on whether the day or its individual departments are confirmed and on the site's
' end-of-day-by-department and fortnightly settings. Results collect in PaySpreadRows, one Row per
' staff code, each holding 14 Day objects of Split entries. The minute properties and Row/Day
' functions only read what Fill put there. Fill appends without clearing Rows, so a second call on
' the same instance adds the splits again.
Namespace WelroDex.AwardUtilsv2_0
Public Module modAPIAwardPaySpreadv2_0

    Public Class PaySpread
        Public Rows As PaySpreadRows

        Public Sub New()
            Rows = New PaySpreadRows()
        End Sub

        ''' <summary>
        ''' Replaces the caller's list with the names of departments already confirmed for the day,
        ''' then returns True only when the day as a whole is unconfirmed, the site confirms by
        ''' department, and at least one department is confirmed. Example: Bar confirmed, Kitchen
        ''' not, day unconfirmed, EndOfDayByDepartment on: the list becomes {Bar} and the result is
        ''' True. If the day itself is confirmed, the result is False even though the list is still
        ''' filled.
        ''' </summary>
        Private Function UsingTimesheetWithoutRosterShiftsForStaff(ByVal SiteGarviDex As clGarviDexSettings, ByVal Day As ObsaTo.Core.Timesheet.Day, ByRef ListOfDeptsShifted As List(Of String)) As Boolean
            ListOfDeptsShifted = New List(Of String)
            Dim DayIsConfirmed = Day.IsConfirmed

            'Collect every department already confirmed in the timesheet for this day
            For Department = 0 To Day.DepartmentInfo.Count - 1
                ' Departments are read by position through the key collection, so the list keeps
                ' the key order of DepartmentInfo.
                Dim DeptName = Day.DepartmentInfo.Keys(Department)
                If Day.DepartmentInfo(DeptName).IsConfirmed Then
                    ListOfDeptsShifted.Add(DeptName)
                End If
            Next

            ' A confirmed day is handled as a whole-timesheet day by the caller, so the mixed path
            ' must not be signalled for it.
            If Day.IsConfirmed Then
                UsingTimesheetWithoutRosterShiftsForStaff = False
            ElseIf SiteGarviDex.EndOfDayByDepartment Then
                UsingTimesheetWithoutRosterShiftsForStaff = ListOfDeptsShifted.Count > 0
            Else
                UsingTimesheetWithoutRosterShiftsForStaff = False
            End If
        End Function


        ''' <summary>
        ''' Mutates the list passed in: each department that is confirmed on this day and present in
        ''' the list is removed. Returns True once the list is empty. Example: list {Bar, Kitchen}
        ''' with only Bar confirmed leaves {Kitchen} and returns False. Without department-level
        ''' confirmation the answer is simply whether the whole day is confirmed.
        ''' </summary>
        Private Function GetOnlyNonApprovedSplitsForStaff(ByVal SiteGarviDex As clGarviDexSettings, ByVal Day As ObsaTo.Core.Timesheet.Day, ByVal ListOfDeptsShifted As List(Of String)) As Boolean

            If SiteGarviDex.EndOfDayByDepartment Then
                For Department = 0 To Day.DepartmentInfo.Count - 1
                    Dim DeptName = Day.DepartmentInfo.Keys(Department)
                    If Day.DepartmentInfo(DeptName).IsConfirmed AndAlso ListOfDeptsShifted.Contains(DeptName) Then
                        ListOfDeptsShifted.Remove(DeptName)
                        ' Stops scanning as soon as nothing is left to match, since later
                        ' departments cannot change the result.
                        If ListOfDeptsShifted.Count = 0 Then Return True 'No need to show timeshet as all depts have been changed in the roster
                    End If
                Next
                Return ListOfDeptsShifted.Count = 0
            Else
                Return Day.IsConfirmed
            End If
        End Function


        ''' <summary>
        ''' Chooses between two strategies. If the site does not confirm by department, or every day
        ''' up to the last index (13 fortnightly, 6 weekly) is confirmed, one pass per day picks
        ''' timesheet or roster. Otherwise each day is classified separately and may mix timesheet
        ''' and roster splits per staff member. UseStaffList and UseSiteCode are only read on the
        ''' mixed path. A non-empty OnlyForStaffCode restricts every branch to that one staff
        ''' member.
        ''' </summary>
        Public Sub Fill(ByVal SiteGarviDex As clGarviDexSettings, ByVal UseSiteCode As String, ByVal StartDate As Date, ByVal Roster As ObsaTo.Core.Roster, ByVal Timesheet As ObsaTo.Core.Timesheet, ByVal UseStaffList As List(Of ObsaTo.Core.StaffListItem), Optional ByVal OnlyForStaffCode As String = "")
            If Not SiteGarviDex.EndOfDayByDepartment OrElse TimesheetUtilsv2_0.modAPITimesheetv2_0.AllDaysConfirmed(Timesheet, If(SiteGarviDex.FortnightlyTimesheet, 13, 6)) Then
                'SINGLE pass with only timesheet and roster
                FillForNoEndOfDayByDept(SiteGarviDex, StartDate, Roster, Timesheet, OnlyForStaffCode)
            Else
                'MULTI pass for end of day by department:

                'This dictionary lists which departments each staff MUST be shifted for
                Dim StaffDepartments As SortedList(Of String, List(Of String)) = Nothing

                'First establish a list of all staff member and departments,
                'so we know how many departments each staff is working in.
                'Then start process of creating the shifts, departrment by department,
                'taking account of just the staff who work in that department, so the right ammount can go in there

                For DayIndex = 0 To (If(SiteGarviDex.FortnightlyTimesheet, 13, 6))
                    ' DayIndex is both the offset from StartDate and the slot in Row.Days, so day
                    ' 0 is StartDate itself.
                    Dim DateToShow = StartDate.AddDays(DayIndex)
                    Dim NoRosteredShifts As New List(Of String)
                    ' True when the day is unconfirmed but some departments are confirmed;
                    ' NoRosteredShifts then holds those confirmed departments and drives the mixed
                    ' branch below.
                    Dim OnlyShowTimesheetShifts = UsingTimesheetWithoutRosterShiftsForStaff(SiteGarviDex, Timesheet.Days(DateToShow), NoRosteredShifts) 'For each Department where a shift has been removed, this is TRUE
                    Dim DayIsConfirmed = Timesheet.Days(DateToShow).IsConfirmed 'Only if we are working with a ROSTER and a TIMESHEET do we need to check for confirmed
                    ' Three cases per day. With no roster or a confirmed day (and no partial
                    ' confirmation), the timesheet is used alone. With a partially confirmed day,
                    ' timesheet and roster are mixed per staff member. Otherwise the day is
                    ' entirely unconfirmed and only the roster is used.
                    If (Roster Is Nothing OrElse DayIsConfirmed) AndAlso Not OnlyShowTimesheetShifts Then
                        For Shift = 0 To Timesheet.Days(DateToShow).Shifts.Count - 1
                            Dim TimeSheetShift = Timesheet.Days(DateToShow).Shifts(Shift)
                            If OnlyForStaffCode = "" OrElse TimeSheetShift.StaffCode = OnlyForStaffCode Then
                                For Split = 0 To TimeSheetShift.Splits.Count - 1
                                    ' Splits with zero or negative length are dropped so they
                                    ' cannot create rows or add empty entries.
                                    If (TimeSheetShift.Splits(Split).EndTime - TimeSheetShift.Splits(Split).StartTime).TotalMinutes > 0 Then
                                        ' AddIfNew returns the staff member's existing row or
                                        ' appends a new one, so repeated shifts for one staff
                                        ' member accumulate on the same Day.
                                        Rows.AddIfNew(TimeSheetShift.StaffCode).Days(DayIndex).Splits.Add(New Split(TimeSheetShift.Splits(Split).StartTime, TimeSheetShift.Splits(Split).EndTime, TimeSheetShift.Splits(Split).Role, TimeSheetShift.Splits(Split).Department))
                                    End If
                                Next
                            End If
                        Next
                    ElseIf OnlyShowTimesheetShifts Then

                        'We have a roster for the day, and shifts have entered or freed by each user's ACTUAL TIMESHEET shifts (so include all timesheet shifts, and then any roster shifts when user is free)

                        'GET A LIST OF ALL DEPARTMENTS EACH STAFF USUALLY WORKS IN
                        StaffDepartments = New SortedList(Of String, List(Of String))
                        ' Rebuilt from scratch for each mixed day. Staff whose site entry has no
                        ' department list are never added, so the fully-shifted test below treats
                        ' them as fully shifted.
                        For StaffIndex = 0 To UseStaffList.Count - 1
                            If UseStaffList(StaffIndex).SiteInfo(UseSiteCode).Departments IsNot Nothing Then
                                For Department = 0 To UseStaffList(StaffIndex).SiteInfo(UseSiteCode).Departments.Count - 1
                                    ' Department entries are converted to String so they compare
                                    ' with the department names from the timesheet.
                                    Dim DeptName As String = CStr(UseStaffList(StaffIndex).SiteInfo(UseSiteCode).Departments(Department))
                                    If Not StaffDepartments.ContainsKey(UseStaffList(StaffIndex).Code) Then
                                        StaffDepartments.Add(UseStaffList(StaffIndex).Code, New List(Of String))
                                    End If
                                    If Not StaffDepartments(UseStaffList(StaffIndex).Code).Contains(DeptName) Then
                                        StaffDepartments(UseStaffList(StaffIndex).Code).Add(DeptName)
                                    End If
                                Next
                            End If
                        Next

                        'PASS 2: Roster:
                        '
                        'FILL IN DEPARTMENTS WHERE STAFF MEMBER FREED UP FROM TIMESHEET

                        'First get all rostered splits with hours, per staff member (for easy lookup)
                        Dim RosterHoursNotInARole = New SortedList(Of String, List(Of Split))
                        ' Holds the roster shift currently being copied; its splits are gathered
                        ' per staff code into RosterHoursNotInARole.
                        Dim RosterStaffNotInARole As ObsaTo.Core.Roster.Shift
                        ' With no roster, the dictionary stays empty and every timesheet shift is
                        ' taken as-is in pass 2A.
                        If Roster IsNot Nothing Then
                            For Shift = 0 To Roster.Days(DateToShow).Shifts.Count - 1

                                RosterStaffNotInARole = Roster.Days(DateToShow).Shifts(Shift)

                                ' Several roster shifts for one staff code merge into a single
                                ' list, so pass 2B adds all of that person's rostered splits
                                ' together.
                                Dim RStaffCode As String = RosterStaffNotInARole.StaffCode
                                'Only ONE instance of each staff:
                                If Not RosterHoursNotInARole.ContainsKey(RStaffCode) Then RosterHoursNotInARole.Add(RStaffCode, New List(Of Split))

                                For Split = 0 To RosterStaffNotInARole.Splits.Count - 1
                                    ' Only positive-length roster splits are kept, matching the
                                    ' filter applied to timesheet splits.
                                    If (RosterStaffNotInARole.Splits(Split).EndTime - RosterStaffNotInARole.Splits(Split).StartTime).TotalMinutes > 0 Then
                                        RosterHoursNotInARole(RStaffCode).Add(New Split(RosterStaffNotInARole.Splits(Split).StartTime, RosterStaffNotInARole.Splits(Split).EndTime, RosterStaffNotInARole.Splits(Split).Role, RosterStaffNotInARole.Splits(Split).Department))
                                    End If
                                Next
                            Next
                        End If


                        'PASS 2A: Timesheet: Add people with shifts, and KEEP TRACK NOTICE WHO HAVE BEEN SHIFTED while moving roster hours into them
                        Dim TimesheetDay = Timesheet.Days(DateToShow)
                        ' Each timesheet shift either is accepted whole, which also removes that
                        ' staff member's rostered hours, or is ignored so that the roster hours
                        ' survive to pass 2B.
                        For Shift = 0 To TimesheetDay.Shifts.Count - 1
                            Dim SplitToProcess = TimesheetDay.Shifts(Shift)
                            ' StaffCode is filtered here, but the roster dictionary above was
                            ' built for every staff member, so pass 2B filters again.
                            Dim StaffCode = SplitToProcess.StaffCode
                            If OnlyForStaffCode <> "" AndAlso StaffCode <> OnlyForStaffCode Then Continue For

                            'Check if this staff member has been shifted by ALL of the departments they are scheduled to work in in the roster:

                            'The time is only available to sell to staff not fully shifted
                            Dim StaffFullyShifted = True
                            ' A staff member counts as fully shifted only if every department they
                            ' belong to is among the confirmed departments. Example: belongs to
                            ' {Bar, Kitchen}, only Bar confirmed, so not fully shifted. Belongs to
                            ' {Bar} only, so fully shifted. No department entry, so fully shifted.
                            If StaffDepartments.ContainsKey(StaffCode) Then
                                For Each DeptName In StaffDepartments(StaffCode)
                                    If Not NoRosteredShifts.Contains(DeptName) Then
                                        StaffFullyShifted = False
                                        Exit For
                                    End If
                                Next
                            End If
                            ' The timesheet wins when the person is fully shifted or has no
                            ' rostered hours. Example: X in {Bar, Kitchen} with Bar confirmed and
                            ' a roster shift skips this block, and X's roster splits are added in
                            ' 2B. Y in {Bar} with Bar confirmed takes the timesheet splits, and
                            ' Y's roster hours are discarded.
                            If StaffFullyShifted OrElse Not RosterHoursNotInARole.ContainsKey(StaffCode) Then

                                'Already has timesheet shifts, so just put everything on the timesheet for this staff in, and  ...
                                For Split = 0 To SplitToProcess.Splits.Count - 1
                                    ' Same positive-length filter as the other timesheet paths.
                                    If (SplitToProcess.Splits(Split).EndTime - SplitToProcess.Splits(Split).StartTime).TotalMinutes > 0 Then
                                        Rows.AddIfNew(SplitToProcess.StaffCode).Days(DayIndex).Splits.Add(New Split(SplitToProcess.Splits(Split).StartTime, SplitToProcess.Splits(Split).EndTime, SplitToProcess.Splits(Split).Role, SplitToProcess.Splits(Split).Department))
                                    End If
                                Next
                                'Next, remember who we are adding to the outputs, so they are not added again:
                                If RosterHoursNotInARole.ContainsKey(StaffCode) Then RosterHoursNotInARole.Remove(StaffCode)
                                '(in other words, don't add the roster hours if they have already been completed in the timesheet)
                            End If
                        Next
                        'PASS 2B: Roster: insert any rostered hours into positions not shifted in the timesheet
                        For Each StaffCode In RosterHoursNotInARole.Keys
                            ' Whatever remains belongs to staff whose timesheet shift was not
                            ' accepted in 2A or who had no timesheet shift at all.
                            If OnlyForStaffCode <> "" AndAlso StaffCode <> OnlyForStaffCode Then Continue For
                            ' The row is created before adding splits, so a staff member whose
                            ' roster list is empty still gets a row with no splits for this day.
                            Dim NewStaffRow = Rows.AddIfNew(StaffCode)
                            For Each SplitToProcess In RosterHoursNotInARole(StaffCode)
                                ' The Split objects built while gathering roster hours are added
                                ' directly; they are new for this day, so no other row shares
                                ' them.
                                NewStaffRow.Days(DayIndex).Splits.Add(SplitToProcess)
                            Next
                        Next
                    Else
                        'ONLY MAKE ROSTER SPLITS VISIBLE IF WHOLE DAY IS UNCONFIRMED -- NO TIMESHEET ENTRY FOR DAY
                        If Roster IsNot Nothing Then
                            ' Reached only when the day is unconfirmed with no confirmed
                            ' departments, so the roster is the sole source.
                            For Shift = 0 To Roster.Days(DateToShow).Shifts.Count - 1
                                Dim StaffCode = Roster.Days(DateToShow).Shifts(Shift).StaffCode
                                If OnlyForStaffCode <> "" AndAlso StaffCode <> OnlyForStaffCode Then Continue For

                                For Split = 0 To Roster.Days(DateToShow).Shifts(Shift).Splits.Count - 1
                                    ' Zero-length roster splits are skipped here, as in the mixed
                                    ' branch.
                                    If (Roster.Days(DateToShow).Shifts(Shift).Splits(Split).EndTime - Roster.Days(DateToShow).Shifts(Shift).Splits(Split).StartTime).TotalMinutes > 0 Then
                                        Rows.AddIfNew(Roster.Days(DateToShow).Shifts(Shift).StaffCode).Days(DayIndex).Splits.Add(New Split(Roster.Days(DateToShow).Shifts(Shift).Splits(Split).StartTime, Roster.Days(DateToShow).Shifts(Shift).Splits(Split).EndTime, Roster.Days(DateToShow).Shifts(Shift).Splits(Split).Role, Roster.Days(DateToShow).Shifts(Shift).Splits(Split).Department))
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next
            End If
        End Sub


        ''' <summary>
        ''' Fills confirmed days (or every day when there is no roster) from the timesheet, and unconfirmed days from the roster
        ''' </summary>
        ''' <param name="SiteGarviDex"></param>
        ''' <param name="StartDate"></param>
        ''' <param name="Roster"></param>
        ''' <param name="Timesheet"></param>
        ''' <param name="OnlyForStaffCode"></param>
        ''' <remarks></remarks>
        Public Sub FillForNoEndOfDayByDept(ByVal SiteGarviDex As clGarviDexSettings, ByVal StartDate As Date, ByVal Roster As ObsaTo.Core.Roster, ByVal Timesheet As ObsaTo.Core.Timesheet, Optional ByVal OnlyForStaffCode As String = "")
            ' Processes days independently from StartDate up to index 13 or 6. An unconfirmed day
            ' with a roster takes roster splits, or a department mix when the site confirms by
            ' department. A confirmed day, or any day without a roster, takes the timesheet.
            For DayIndex = 0 To If(SiteGarviDex.FortnightlyTimesheet, 13, 6)
                Dim DateToShow = StartDate.AddDays(DayIndex)
                ' A missing roster forces the timesheet branch even for unconfirmed days, so
                ' timesheet entries still show.
                If Not Timesheet.Days(DateToShow).IsConfirmed AndAlso Roster IsNot Nothing Then
                    If SiteGarviDex.EndOfDayByDepartment Then
                        'Departments already confirmed use the timesheet, all others use the roster
                        Dim ConfirmedDepartments As New List(Of String)
                        ' Gathers the day's confirmed department names without duplicates; they
                        ' decide which splits come from each source.
                        For Department = 0 To Timesheet.Days(DateToShow).DepartmentInfo.Count - 1
                            Dim DeptName = Timesheet.Days(DateToShow).DepartmentInfo.Keys(Department)
                            If Timesheet.Days(DateToShow).DepartmentInfo(DeptName).IsConfirmed Then
                                If Not ConfirmedDepartments.Contains(DeptName) Then ConfirmedDepartments.Add(DeptName)
                            End If
                        Next

                        ' With no confirmed department, this block adds nothing and the roster
                        ' below supplies the whole day.
                        If ConfirmedDepartments.Count > 0 Then
                            For Shift = 0 To Timesheet.Days(DateToShow).Shifts.Count - 1
                                Dim TimeSheetShift = Timesheet.Days(DateToShow).Shifts(Shift)
                                If OnlyForStaffCode = "" OrElse TimeSheetShift.StaffCode = OnlyForStaffCode Then
                                    For Split = 0 To TimeSheetShift.Splits.Count - 1
                                        Dim SplitLength = TimeSheetShift.Splits(Split).EndTime - TimeSheetShift.Splits(Split).StartTime
                                        ' Only splits in confirmed departments are taken from the
                                        ' timesheet. Splits in unconfirmed departments come from
                                        ' the roster instead, so the same hours are not counted
                                        ' twice.
                                        If SplitLength.TotalMinutes > 0 AndAlso ConfirmedDepartments.Contains(TimeSheetShift.Splits(Split).Department) Then
                                            Rows.AddIfNew(TimeSheetShift.StaffCode).Days(DayIndex).Splits.Add(New Split(TimeSheetShift.Splits(Split).StartTime, TimeSheetShift.Splits(Split).EndTime, TimeSheetShift.Splits(Split).Role, TimeSheetShift.Splits(Split).Department))
                                        End If
                                    Next
                                End If
                            Next
                        End If

                        ' Every roster split outside a confirmed department is added, including
                        ' zero-length ones, since this path has no length check.
                        If Roster IsNot Nothing Then
                            For Shift = 0 To Roster.Days(DateToShow).Shifts.Count - 1
                                Dim RosterShift = Roster.Days(DateToShow).Shifts(Shift)
                                If OnlyForStaffCode = "" OrElse RosterShift.StaffCode = OnlyForStaffCode Then
                                    ' The row is created before the department filter, so a staff
                                    ' member whose roster splits all fall in confirmed departments
                                    ' still gets a row.
                                    Dim StaffRow = Rows.AddIfNew(RosterShift.StaffCode)
                                    For Split = 0 To RosterShift.Splits.Count - 1
                                        ' Example: confirmed {Bar}; a rostered Kitchen split is
                                        ' kept and a rostered Bar split is dropped, because the
                                        ' Bar time came from the timesheet above.
                                        If Not ConfirmedDepartments.Contains(RosterShift.Splits(Split).Department) Then
                                            StaffRow.Days(DayIndex).Splits.Add(New Split(RosterShift.Splits(Split).StartTime, RosterShift.Splits(Split).EndTime, RosterShift.Splits(Split).Role, RosterShift.Splits(Split).Department))
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Else
                        ' Without department confirmation, an unconfirmed day takes the roster
                        ' wholesale, with no length filter.
                        If Roster IsNot Nothing Then
                            For Shift = 0 To Roster.Days(DateToShow).Shifts.Count - 1
                                Dim RosterShift = Roster.Days(DateToShow).Shifts(Shift)
                                If OnlyForStaffCode = "" OrElse RosterShift.StaffCode = OnlyForStaffCode Then
                                    Dim StaffRow = Rows.AddIfNew(RosterShift.StaffCode)
                                    For Split = 0 To RosterShift.Splits.Count - 1
                                        ' Roster role and department are copied into the new
                                        ' Split, so the role and department totals see them.
                                        StaffRow.Days(DayIndex).Splits.Add(New Split(RosterShift.Splits(Split).StartTime, RosterShift.Splits(Split).EndTime, RosterShift.Splits(Split).Role, RosterShift.Splits(Split).Department))
                                    Next
                                End If
                            Next
                        End If
                    End If
                Else
                    'Day confirmed (or no roster): use the timesheet
                    For Shift = 0 To Timesheet.Days(DateToShow).Shifts.Count - 1
                        ' Confirmed day, or no roster: every positive-length timesheet split is
                        ' used, whatever its department.
                        Dim TimeSheetShift = Timesheet.Days(DateToShow).Shifts(Shift)
                        If OnlyForStaffCode = "" OrElse TimeSheetShift.StaffCode = OnlyForStaffCode Then
                            For Split = 0 To TimeSheetShift.Splits.Count - 1
                                Dim SplitLength = TimeSheetShift.Splits(Split).EndTime - TimeSheetShift.Splits(Split).StartTime
                                ' Splits that end at or before their start are ignored.
                                If SplitLength.TotalMinutes > 0 Then
                                    Rows.AddIfNew(TimeSheetShift.StaffCode).Days(DayIndex).Splits.Add(New Split(TimeSheetShift.Splits(Split).StartTime, TimeSheetShift.Splits(Split).EndTime, TimeSheetShift.Splits(Split).Role, TimeSheetShift.Splits(Split).Department))
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End Sub

#Region "Roster minutes (just a utility function to help decide whether to show the roster minutes)"
        ''' <summary>
        ''' Default property, so an instance can be indexed with (Department, Roles). It sums each
        ''' row's minutes where the split's role is blank or listed and its department matches. An
        ''' empty Department counts every department. RolesToInclude must not be Nothing whenever
        ''' any split has a role.
        ''' </summary>
        Default Public ReadOnly Property MinutesForDepartment(ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Long
            Get
                MinutesForDepartment = 0
                For Person = 0 To Me.Rows.Count - 1
                    MinutesForDepartment += Me.Rows(Person).Minutes(Department, RolesToInclude)
                Next Person
            End Get
        End Property
        ''' <summary>
        ''' Linear lookup by staff code. An unknown staff member yields 0 rather than an error. The
        ''' total counts blank-role splits plus splits whose role is listed.
        ''' </summary>
        Public ReadOnly Property MinutesForStaffMemberInTotal(ByVal StaffCode As String, ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim FoundPerson = Me.Rows.IndexOf(StaffCode)
                If FoundPerson <> -1 Then
                    Return Me.Rows(FoundPerson).Minutes(RolesToInclude)
                Else
                    Return 0
                End If
            End Get
        End Property
        ''' <summary>
        ''' Same as the total, further restricted to one department; an empty Department matches all
        ''' departments.
        ''' </summary>
        Public ReadOnly Property MinutesForStaffMemberInDepartment(ByVal StaffCode As String, ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim FoundPerson = Me.Rows.IndexOf(StaffCode)
                If FoundPerson <> -1 Then
                    Return Me.Rows(FoundPerson).Minutes(Department, RolesToInclude)
                Else
                    Return 0
                End If
            End Get
        End Property
#End Region

#Region "Classes that make up the object"

        ''' <summary>
        ''' List of rows found by linear search on StaffCode. The IndexOf here takes a staff code
        ''' and sits alongside the inherited IndexOf(Row).
        ''' </summary>
        <Serializable()> Public Class PaySpreadRows
            Inherits List(Of Row)

            ''' <summary>
            ''' Returns the first row whose StaffCode matches, or appends and returns a new one. An
            ''' empty code skips the search, so each call with "" appends another row.
            ''' </summary>
            Public Function AddIfNew(ByVal StaffCode As String) As Row
                Dim FoundRow As Row = Nothing

                If StaffCode <> "" Then
                    For i = 0 To Me.Count - 1
                        If Me(i).StaffCode = StaffCode Then
                            FoundRow = Me(i)
                            Return FoundRow
                        End If
                    Next
                End If

                FoundRow = New Row(StaffCode)
                Me.Add(FoundRow)
                AddIfNew = FoundRow
            End Function

            ''' <summary>
            ''' Returns the index of the row for the staff code, or -1 if it is not found
            ''' </summary>
            ''' <param name="StaffCode"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function IndexOf(ByVal StaffCode As String) As Integer
                ' First match wins, so if duplicate staff codes exist (possible only through empty
                ' codes or direct Add), later rows are not reached.
                For i = 0 To Me.Count - 1
                    If Me(i).StaffCode = StaffCode Then
                        Return i
                    End If
                Next

                Return -1
            End Function
        End Class
        ''' <summary>
        ''' One staff member's splits by day. Days always has 14 slots whether the period is weekly
        ''' or fortnightly; unused slots hold empty Day objects that add 0 to every total.
        ''' </summary>
        <Serializable()> Public Class Row

            ''' <summary>
            ''' Result element of GetAllDeptMins: one department and its summed minutes for a single
            ''' day.
            ''' </summary>
            <Serializable()> Public Class DeptMins
                Public Department As String
                Public Minutes As Integer
            End Class

            Public StaffCode As String
            Public Days() As Day
            Public Sub New(ByVal StaffCode As String)
                ' ReDim with upper bound 13 gives 14 elements, indices 0 to 13, matching the
                ' largest DayIndex Fill writes.
                ReDim Me.Days(13)
                Me.StaffCode = StaffCode

                For Days As Integer = 0 To 13
                    Me.Days(Days) = New Day
                Next
            End Sub

            ''' <summary>
            ''' Groups the day's splits by department in first-seen order and returns the total
            ''' through outTotalMinutes. Example: Bar 180, Kitchen 120, Bar 60 gives [Bar 240,
            ''' Kitchen 120] with total 360. Fractional minutes are rounded when the Double
            ''' difference is stored as Integer. DayIndex must be 0 to 13.
            ''' </summary>
            Public Function GetAllDeptMins(ByVal DayIndex As Integer, ByRef outTotalMinutes As Integer) As List(Of DeptMins)
                Dim AllDeptMins As New List(Of DeptMins)
                outTotalMinutes = 0

                'Get existing split total
                For Split = 0 To Me.Days(DayIndex).Splits.Count - 1
                    With Me.Days(DayIndex).Splits(Split)
                        ' Every split counts toward the total, including any with zero or negative
                        ' length.
                        outTotalMinutes += (.EndTime - .StartTime).TotalMinutes

                        'see if dept of salary dept already there 
                        Dim SDeptSearch As Boolean = False
                        ' A linear search is adequate because a day rarely has many departments.
                        ' The flag records whether an entry already existed, so a new entry is
                        ' created only once per department.
                        For i = 0 To AllDeptMins.Count - 1
                            If AllDeptMins(i).Department = .Department Then
                                SDeptSearch = True
                                AllDeptMins(i).Minutes += (.EndTime - .StartTime).TotalMinutes
                            End If
                        Next

                        If SDeptSearch = False Then
                            Dim NewSDept As New DeptMins
                            NewSDept.Department = .Department
                            NewSDept.Minutes = (.EndTime - .StartTime).TotalMinutes

                            AllDeptMins.Add(NewSDept)
                        End If
                    End With
                Next

                Return AllDeptMins
            End Function

            ''' <summary>
            ''' Counts the 14 slots whose total minutes are positive. A day holding only zero-length
            ''' splits does not count.
            ''' </summary>
            Public Function DaysWorked() As Integer
                DaysWorked = 0
                For Days As Integer = 0 To 13
                    If Me.Days(Days).Minutes > 0 Then DaysWorked += 1
                Next
            End Function

            ''' <summary>
            ''' Returns the number of days this staff member has a role type filled in for any shift
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function DaysInARole() As Integer
                ' A day counts when its role-tagged minutes are positive; days with only
                ' blank-role splits are not counted.
                DaysInARole = 0
                For Days As Integer = 0 To 13
                    If Me.Days(Days).RoleMinutes > 0 Then DaysInARole += 1
                Next
            End Function

            ''' <summary>
            ''' As above, but splits whose role is in ExceptForRoles are ignored when deciding
            ''' whether the day counts.
            ''' </summary>
            Public Function DaysInARole(ByVal ExceptForRoles As List(Of String)) As Integer
                DaysInARole = 0
                For Days As Integer = 0 To 13
                    If Me.Days(Days).RoleMinutes(ExceptForRoles) > 0 Then DaysInARole += 1
                Next
            End Function

            ''' <summary>
            ''' Counts days where some minutes are not role-tagged, found by comparing role minutes
            ''' with total minutes. Example: 300 total and 240 role minutes counts; empty days give
            ''' 0 = 0 and do not count.
            ''' </summary>
            Public Function DaysWithAtLeastOneSplitNotInARole() As Integer
                DaysWithAtLeastOneSplitNotInARole = 0
                For Days As Integer = 0 To 13
                    If Me.Days(Days).RoleMinutes <> Me.Days(Days).Minutes Then DaysWithAtLeastOneSplitNotInARole += 1
                Next
            End Function
            ''' <summary>
            ''' Minutes in excluded roles are also treated as not in a role. Example: 300 total, all
            ''' tagged "Cleaner", with Cleaner excluded, so 0 ≠ 300 and the day counts.
            ''' </summary>
            Public Function DaysWithAtLeastOneSplitNotInARole(ByVal ExceptForRoles As List(Of String)) As Integer
                DaysWithAtLeastOneSplitNotInARole = 0
                For Days As Integer = 0 To 13
                    If Me.Days(Days).RoleMinutes(ExceptForRoles) <> Me.Days(Days).Minutes Then DaysWithAtLeastOneSplitNotInARole += 1
                Next
            End Function

            ''' <summary>
            ''' Counts days with positive minutes after the role filter of
            ''' Day.Minutes(RolesToInclude), which always keeps blank-role splits.
            ''' </summary>
            Public Function DaysWorked(ByVal RolesToInclude As List(Of String)) As Integer
                DaysWorked = 0
                For Days As Integer = 0 To 13
                    If Me.Days(Days).Minutes(RolesToInclude) > 0 Then DaysWorked += 1
                Next
            End Function

            ''' <summary>
            ''' Total across all 14 slots. The other Row totals below follow the same pattern, each
            ''' summing the matching Day function over 14 slots.
            ''' </summary>
            Public Function Minutes() As Integer
                Minutes = 0
                For Days As Integer = 0 To 13
                    Minutes += Me.Days(Days).Minutes
                Next
            End Function
            ''' <summary>
            ''' Sums only minutes on splits with a non-blank role.
            ''' </summary>
            Public Function MinutesInARole() As Integer
                MinutesInARole = 0
                For Days As Integer = 0 To 13
                    MinutesInARole += Me.Days(Days).MinutesInARole
                Next
            End Function
            ''' <summary>
            ''' Only listed roles count; blank-role splits are excluded even if RolesToInclude
            ''' contains "".
            ''' </summary>
            Public Function MinutesInARole(ByVal RolesToInclude As List(Of String)) As Integer
                MinutesInARole = 0
                For Days As Integer = 0 To 13
                    MinutesInARole += Me.Days(Days).MinutesInARole(RolesToInclude)
                Next
            End Function
            ''' <summary>
            ''' Role-tagged minutes outside the excluded roles; gives the same total as
            ''' RoleMinutesExcept.
            ''' </summary>
            Public Function MinutesInARoleExcept(ByVal ExceptForRoles As List(Of String)) As Integer
                MinutesInARoleExcept = 0
                For Days As Integer = 0 To 13
                    MinutesInARoleExcept += Me.Days(Days).MinutesInARoleExcept(ExceptForRoles)
                Next
            End Function
            ''' <summary>
            ''' Minutes whose role is in the given list, with no blank-role check, so a list
            ''' containing "" also counts untagged splits.
            ''' </summary>
            Public Function MinutesOnTopOfSalary(ByVal RolesToAddOnTopOfSalary As List(Of String)) As Integer
                MinutesOnTopOfSalary = 0
                For Days As Integer = 0 To 13
                    MinutesOnTopOfSalary += Me.Days(Days).MinutesOnTopOfSalary(RolesToAddOnTopOfSalary)
                Next
            End Function
            ''' <summary>
            ''' Sums only splits with a blank role.
            ''' </summary>
            Public Function MinutesNotInARole() As Integer
                MinutesNotInARole = 0
                For Days As Integer = 0 To 13
                    MinutesNotInARole += Me.Days(Days).MinutesNotInARole
                Next
            End Function
            ''' <summary>
            ''' Blank-role minutes plus minutes in the excluded roles; together with
            ''' RoleMinutesExcept this equals Minutes().
            ''' </summary>
            Public Function MinutesNotInARole(ByVal ExceptForRoles As List(Of String)) As Integer
                MinutesNotInARole = 0
                For Days As Integer = 0 To 13
                    MinutesNotInARole += Me.Days(Days).MinutesNotInARole(ExceptForRoles)
                Next
            End Function

            ''' <summary>
            ''' Same result as MinutesInARole(), since both Day functions use the same test.
            ''' </summary>
            Public Function RoleMinutes() As Integer
                RoleMinutes = 0
                For Days As Integer = 0 To 13
                    RoleMinutes += Me.Days(Days).RoleMinutes
                Next
            End Function
            ''' <summary>
            ''' Uses the Day.RoleMinutes(ExceptForRoles) overload, so blank roles and excluded roles
            ''' are both left out.
            ''' </summary>
            Public Function RoleMinutesExcept(ByVal ExceptForRoles As List(Of String)) As Integer
                RoleMinutesExcept = 0
                For Days As Integer = 0 To 13
                    RoleMinutesExcept += Me.Days(Days).RoleMinutes(ExceptForRoles)
                Next
            End Function

            ''' <summary>
            ''' Blank-role splits are always kept; role-tagged splits only if their role is listed.
            ''' </summary>
            Public Function Minutes(ByVal RolesToInclude As List(Of String)) As Integer
                Minutes = 0
                For Days As Integer = 0 To 13
                    Minutes += Me.Days(Days).Minutes(RolesToInclude)
                Next
            End Function

            ''' <summary>
            ''' Adds a department filter to the role rule; an empty ForDepartment matches every
            ''' department.
            ''' </summary>
            Public Function Minutes(ByVal ForDepartment As String, ByVal RolesToInclude As List(Of String)) As Integer
                Minutes = 0
                For Days As Integer = 0 To 13
                    Minutes += Me.Days(Days).Minutes(ForDepartment, RolesToInclude)
                Next
            End Function

        End Class
        ''' <summary>
        ''' All splits for one staff member on one day, in the order Fill added them. Every total
        ''' below measures a split as EndTime minus StartTime in minutes.
        ''' </summary>
        <Serializable()> Public Class Day
            Public Splits As New List(Of Split)

            ''' <summary>
            ''' Sums raw durations. A negative-length split would reduce the total, but Fill's
            ''' length filters keep those out of the timesheet paths.
            ''' </summary>
            Public Function Minutes() As Integer
                Dim EndSplit As Integer
                Minutes = 0

                EndSplit = Me.Splits.Count - 1
                For Split = 0 To EndSplit
                    Minutes += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                Next Split
            End Function

            ''' <summary>
            ''' Gets the number of minutes in ANY shift that has a RoleType filled in
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function RoleMinutes() As Integer
                ' Gives the same total as MinutesInARole(); both count only splits with a
                ' non-blank role.
                Dim EndSplit As Integer

                RoleMinutes = 0
                EndSplit = Me.Splits.Count - 1
                For Split = 0 To EndSplit
                    If Me.Splits(Split).RoleType <> "" Then
                        RoleMinutes += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                    End If
                Next Split
            End Function

            ''' <summary>
            ''' Example: Supervisor 120, Cleaner 30, blank 60, excluding {Cleaner}, gives 120.
            ''' </summary>
            Public Function RoleMinutes(ByVal ExceptForRoles As List(Of String)) As Integer
                RoleMinutes = 0
                For Split = 0 To Me.Splits.Count - 1
                    If Me.Splits(Split).RoleType <> "" AndAlso Not ExceptForRoles.Contains(Me.Splits(Split).RoleType) Then
                        RoleMinutes += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                    End If
                Next Split
            End Function

            ''' <summary>
            ''' Same test as RoleMinutes(): any non-blank role counts.
            ''' </summary>
            Public Function MinutesInARole() As Integer
                Dim EndSplit As Integer
                MinutesInARole = 0
                EndSplit = Me.Splits.Count - 1
                For Split = 0 To EndSplit
                    If Me.Splits(Split).RoleType <> "" Then
                        MinutesInARole += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                    End If
                Next Split
            End Function

            ''' <summary>
            ''' Example: Supervisor 120, Cleaner 30, blank 60, including {Supervisor}, gives 120.
            ''' Blank-role time is not counted here, unlike Minutes(RolesToInclude).
            ''' </summary>
            Public Function MinutesInARole(ByVal RolesToInclude As List(Of String)) As Integer
                MinutesInARole = 0
                For Split = 0 To Me.Splits.Count - 1
                    If Me.Splits(Split).RoleType <> "" AndAlso RolesToInclude.Contains(Me.Splits(Split).RoleType) Then
                        MinutesInARole += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                    End If
                Next Split
            End Function
            ''' <summary>
            ''' Identical rule to RoleMinutes(ExceptForRoles); both exist so Row can sum either
            ''' name.
            ''' </summary>
            Public Function MinutesInARoleExcept(ByVal ExceptForRoles As List(Of String)) As Integer
                MinutesInARoleExcept = 0
                For Split = 0 To Me.Splits.Count - 1
                    If Me.Splits(Split).RoleType <> "" AndAlso Not ExceptForRoles.Contains(Me.Splits(Split).RoleType) Then
                        MinutesInARoleExcept += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                    End If
                Next Split
            End Function
            ''' <summary>
            ''' Counts splits whose role appears in the list. RoleType is matched as-is, so "" in
            ''' the list picks up untagged splits.
            ''' </summary>
            Public Function MinutesOnTopOfSalary(ByVal RolesToAddOnTopOfSalary As List(Of String)) As Integer
                MinutesOnTopOfSalary = 0
                For Split = 0 To Me.Splits.Count - 1
                    If RolesToAddOnTopOfSalary.Contains(Me.Splits(Split).RoleType) Then
                        MinutesOnTopOfSalary += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                    End If
                Next Split
            End Function
            ''' <summary>
            ''' Complement of MinutesInARole(): together they equal Minutes().
            ''' </summary>
            Public Function MinutesNotInARole() As Integer
                Dim EndSplit As Integer
                MinutesNotInARole = 0
                EndSplit = Me.Splits.Count - 1
                For Split = 0 To EndSplit
                    If Me.Splits(Split).RoleType = "" Then
                        MinutesNotInARole += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                    End If
                Next Split
            End Function
            ''' <summary>
            ''' Counts blank-role splits and splits whose role is in ExceptForRoles, the
            ''' complement of RoleMinutes(ExceptForRoles).
            ''' </summary>
            Public Function MinutesNotInARole(ByVal ExceptForRoles As List(Of String)) As Integer
                MinutesNotInARole = 0
                For Split = 0 To Me.Splits.Count - 1
                    If Me.Splits(Split).RoleType = "" OrElse ExceptForRoles.Contains(Me.Splits(Split).RoleType) Then
                        MinutesNotInARole += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                    End If
                Next Split
            End Function

            ''' <summary>
            ''' Everything except time in the excluded roles. Example: Supervisor 120, Cleaner 30,
            ''' blank 60, excluding {Cleaner}, gives 180.
            ''' </summary>
            Public Function MinutesExcept(ByVal ExceptForRoles As List(Of String)) As Integer
                MinutesExcept = 0
                For Split = 0 To Me.Splits.Count - 1
                    If Me.Splits(Split).RoleType = "" OrElse Not ExceptForRoles.Contains(Me.Splits(Split).RoleType) Then
                        MinutesExcept += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                    End If
                Next Split
            End Function

            ''' <summary>
            ''' Example: blank 60, Supervisor 120, Cleaner 30, including {Supervisor}, gives 180,
            ''' because blank-role time always counts.
            ''' </summary>
            Public Function Minutes(ByVal RolesToInclude As List(Of String)) As Integer
                Minutes = 0
                For Split = 0 To Me.Splits.Count - 1
                    If Me.Splits(Split).RoleType = "" OrElse RolesToInclude.Contains(Me.Splits(Split).RoleType) Then
                        Minutes += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                    End If
                Next Split
            End Function
            ''' <summary>
            ''' Same role rule as Minutes(RolesToInclude), then a department match; an empty
            ''' ForDepartment accepts any department. Example: blank Bar 60 and Supervisor Kitchen
            ''' 120 for Bar gives 60.
            ''' </summary>
            Public Function Minutes(ByVal ForDepartment As String, ByVal RolesToInclude As List(Of String)) As Integer
                Minutes = 0
                For Split = 0 To Me.Splits.Count - 1
                    If Me.Splits(Split).RoleType = "" OrElse RolesToInclude.Contains(Me.Splits(Split).RoleType) Then
                        If ForDepartment = "" OrElse Me.Splits(Split).Department = ForDepartment Then
                            Minutes += (Me.Splits(Split).EndTime - Me.Splits(Split).StartTime).TotalMinutes
                        End If
                    End If
                Next Split
            End Function

        End Class
        ''' <summary>
        ''' One timed block of work. RoleType receives the source split's Role, and a blank RoleType
        ''' is what the minute functions treat as not in a role.
        ''' </summary>
        <Serializable()> Public Class Split
            Public RoleType As String
            Public StartTime As Date
            Public EndTime As Date
            Public Department As String

            ''' <summary>
            ''' Role and department default to blank, so a Split built from times alone counts only
            ''' toward untagged minutes and matches only an empty department filter.
            ''' </summary>
            Public Sub New(ByVal StartTime As Date, ByVal EndTime As Date, Optional ByVal RoleType As String = "", Optional ByVal Department As String = "")
                Me.StartTime = StartTime
                Me.EndTime = EndTime
                Me.RoleType = RoleType
                Me.Department = Department
            End Sub
        End Class

#End Region
    End Class
End Module
End Namespace
