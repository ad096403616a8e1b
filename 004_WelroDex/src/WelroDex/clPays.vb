' Builds a per-day pay view for up to fourteen days, holding for each staff member the rostered
' splits, clock times, paid splits and per-department day wages, then answers paid-minute and
' staff-per-hour queries over it. Fill and FillAPI2_0 populate Days in the same four passes:
' roster splits, clock times, confirmation flags, then timesheet paid splits with wages. Every
' pass finds or creates a staff row through clRows.AddIfNew, which also replaces that row's wage
' list on each call, so the wage pass has to run last. The query properties sum paid-split minutes
' over days and rows, filtered by department and role type. clRows can also sort a day's rows
' through one of two comparers.
Namespace WelroDex
Partial Public Class clPays

    Inherits Object

    ''' <summary>
    ''' Fourteen slots, indices 0 to 13. Indices 0-6 are the first week and 7-13 the second. A
    ''' weekly fill leaves 7-13 with no rows, so those days add zero to the fourteen-day sums below.
    ''' </summary>
    Public Days(13) As clDay
    ''' <summary>
    ''' Set per day index by whichever fill runs, from the submitted or site timesheet data.
    ''' </summary>
    Public DayIsConfirmed(13) As Boolean
    ''' <summary>
    ''' Replaced at the end of each fill with _comodMain.Clone of the source roster's
    ''' StaffCodeOrder.
    ''' </summary>
    Public StaffCodeOrderFromRoster As New List(Of String)


    ''' <summary>
    ''' Creates all fourteen days up front, so the fills and queries can index Days(DayNum) without
    ''' checking for Nothing.
    ''' </summary>
    Sub New()
        For DayNum As Integer = 0 To 13
            Days(DayNum) = New clDay
        Next
    End Sub

    ''' <summary>
    ''' Four passes over one roster, two clock weeks and the submitted data. Roster rows are added
    ''' first, then clock times, then confirmation flags, then paid splits with department wages.
    ''' The wage pass must stay last, because the earlier passes call AddIfNew with empty wage lists
    ''' and would otherwise wipe the wages.
    ''' </summary>
    Public Sub Fill(ByVal Roster As clRoster, ByVal ClockWeek1 As clClockTimes, ByVal ClockWeek2 As clClockTimes, ByVal Submitted As clSubmitted)
        Dim RosterRow As clRoster.clRow
        Dim PayRow As clPays.clRow
        Dim Number As Integer
        Dim RowNumber As Integer
        Dim DayNum As Integer
        Dim ClockEntryNum As Integer
        Dim ClockEntry As clClockTimes.clEntry
        Dim ClockNum As Integer
        Dim ClockEntryClock As clClockTimes.clClock
        Dim SplitNum As Integer
        Dim PaidSplitNum As Integer
        Dim DeptNum As Integer
        Dim Dept As String
        Dim DeptList As List(Of String)
        Dim DeptDayWages As List(Of clDeptDayWage)
        Dim PayAdd As clSubmitted.clPaidSplit
        Dim sPaySplits As List(Of clSubmitted.clPaidSplit)

        ' IIf evaluates both branches and returns Object, so CInt gives the loop bound. The fill
        ' covers days 0-13 for a fortnightly roster and 0-6 otherwise.
        For DayNum = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

            For Number = 0 To Roster.Days(DayNum).Rows.Count - 1

                RosterRow = Roster.Days(DayNum).Rows(Number)
                ' The empty wage list passed here sets or resets the row's TotalDayWage. That is
                ' harmless at this stage, because wages are only attached in the last pass.
                PayRow = Days(DayNum).Rows.AddIfNew(RosterRow.StaffCode, New List(Of clDeptDayWage))

                For SplitNum = 0 To RosterRow.Splits.Count - 1
                    ' Each roster split becomes one rostered split, with its span, optional
                    ' allowances, role type and department carried over.
                    PayRow.RosteredSplits.Add(New clSplit(RosterRow.Splits(SplitNum).Span, RosterRow.Splits(SplitNum).OptAllow, RosterRow.Splits(SplitNum).RoleType, RosterRow.Splits(SplitNum).Department))
                Next

                RosterRow = Nothing

            Next

        Next

        ' Day indices 0-6 read from ClockWeek1 and 7-13 from ClockWeek2, offset by seven. For
        ' example, DayNum 9 reads ClockWeek2.Days(2).
        For DayNum = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

            If DayNum < 7 Then

                ' With no first-week clock data, days 0-6 get no clock times and no rows are
                ' created here.
                If Not ClockWeek1 Is Nothing Then

                    For ClockEntryNum = 0 To ClockWeek1.Days(DayNum).Entries.Count - 1
                        ClockEntry = ClockWeek1.Days(DayNum).Entries(ClockEntryNum)
                        ' A staff member who clocked in but was not rostered gets a new row at
                        ' this point.
                        PayRow = Days(DayNum).Rows.AddIfNew(ClockEntry.StaffCode, New List(Of clDeptDayWage))

                        For ClockNum = 0 To ClockEntry.ClockTimes.Count - 1
                            ClockEntryClock = ClockEntry.ClockTimes(ClockNum)
                            ' Arguments map by position, so the source IsAdded lands in
                            ' clClock.IsAltered and ClockedIntoRole lands in ClockedInRole.
                            PayRow.ClockTimes.Add(New clClock(New clTime(ClockEntryClock.Time), ClockEntryClock.Department, ClockEntryClock.IsClockIn, ClockEntryClock.IsAdded, ClockEntryClock.IsMobile, ClockEntryClock.IsMobileManual, ClockEntryClock.GPSx, ClockEntryClock.GPSy, ClockEntryClock.MobileTimeDiffMins, ClockEntryClock.ClockedIntoRole, ClockEntryClock.MobileManualLocation, ClockEntryClock.OptAllow))
                            ClockEntryClock = Nothing
                        Next

                        ClockEntry = Nothing
                    Next

                End If

            Else

                ' Same as the first-week branch. This is only reached on a fortnightly roster,
                ' since weekly runs stop at day 6.
                If Not ClockWeek2 Is Nothing Then

                    ' The DayNum - 7 offset maps pay days 7-13 onto the second clock week's days
                    ' 0-6.
                    For ClockEntryNum = 0 To ClockWeek2.Days(DayNum - 7).Entries.Count - 1

                        ClockEntry = ClockWeek2.Days(DayNum - 7).Entries(ClockEntryNum)
                        PayRow = Days(DayNum).Rows.AddIfNew(ClockEntry.StaffCode, New List(Of clDeptDayWage))

                        For ClockNum = 0 To ClockEntry.ClockTimes.Count - 1

                            ClockEntryClock = ClockEntry.ClockTimes(ClockNum)

                            PayRow.ClockTimes.Add(New clClock(New clTime(ClockEntryClock.Time), ClockEntryClock.Department, ClockEntryClock.IsClockIn, ClockEntryClock.IsAdded, ClockEntryClock.IsMobile, ClockEntryClock.IsMobileManual, ClockEntryClock.GPSx, ClockEntryClock.GPSy, ClockEntryClock.MobileTimeDiffMins, ClockEntryClock.ClockedIntoRole, ClockEntryClock.MobileManualLocation, ClockEntryClock.OptAllow))

                            ClockEntryClock = Nothing

                        Next

                        ClockEntry = Nothing

                    Next

                End If

            End If

        Next

        For DayNum = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
            ' Submitted is indexed by the same day numbers, so its confirmation flags copy
            ' straight across.
            DayIsConfirmed(DayNum) = Submitted.DayIsConfirmed(DayNum)
        Next

        ' Final pass. For each submitted staff row and each day, it attaches the department wage
        ' list and the merged paid splits.
        For RowNumber = 0 To Submitted.Rows.Count - 1

            For DayNum = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

                DeptList = New List(Of String)
                ' Sorting runs before the department list is built, so departments are collected
                ' in sorted split order.
                Submitted.Rows(RowNumber).Days(DayNum).SortPaidSplits()

                ' Collects the distinct departments in first-seen order. For example, splits in
                ' Kitchen, Bar, Kitchen give [Kitchen, Bar], one wage entry each.
                For PaidSplitNum = 0 To Submitted.Rows(RowNumber).Days(DayNum).PaidSplits.Count - 1
                    Dept = Submitted.Rows(RowNumber).Days(DayNum).PaidSplits(PaidSplitNum).Department
                    If DeptList.Contains(Dept) = False Then
                        DeptList.Add(Dept)
                    End If
                Next

                DeptDayWages = New List(Of clDeptDayWage)

                For DeptNum = 0 To DeptList.Count - 1
                    ' One wage entry per department, each computed by the submitted day's
                    ' GetDepartmentWage with the shared pay columns.
                    DeptDayWages.Add(New clDeptDayWage(DeptList(DeptNum), Submitted.Rows(RowNumber).Days(DayNum).GetDepartmentWage(DeptList(DeptNum), False, Submitted.Columns)))
                Next

                ' The row receives the merged splits from GetMergedSplits, not the raw paid splits
                ' counted above.
                sPaySplits = Submitted.Rows(RowNumber).Days(DayNum).GetMergedSplits(Submitted.Columns)

                For SplitNum = 0 To sPaySplits.Count - 1

                    ' AddIfNew runs once per split but is handed the same wage list each time, so
                    ' the row ends with that day's list. When there are no merged splits, AddIfNew
                    ' is never called and the row keeps whatever wage list the earlier passes
                    ' left.
                    PayRow = Days(DayNum).Rows.AddIfNew(Submitted.Rows(RowNumber).StaffCode, DeptDayWages)
                    PayAdd = sPaySplits(SplitNum)
                    ' An allowance-only split takes the allowance name as its role type. After
                    ' that it counts as a role, so role filters must list it for its minutes to be
                    ' included.
                    If PayAdd.AllowanceName <> "" AndAlso PayAdd.RoleType = "" Then PayAdd.RoleType = PayAdd.AllowanceName
                    PayRow.PaidSplits.Add(New clSplit(PayAdd.Span, PayAdd.optAllow, PayAdd.RoleType, PayAdd.Department))
                    PayAdd = Nothing

                Next

            Next

        Next


        ' The order is taken from the roster, not from the submitted rows.
        StaffCodeOrderFromRoster = _comodMain.Clone(Roster.StaffCodeOrder)

    End Sub

    ''' <summary>
    ''' Same four passes as Fill, but the sources are site objects keyed by date. Day index N is
    ''' SiteTimesheet.StartDate plus N days. DayCnt is an inclusive last index, so 6 gives seven
    ''' days, and it must not exceed 13 because Days(DayCnt) is read.
    ''' </summary>
    Public Sub FillAPI2_0(ByVal SiteRoster As ObsaTo.Core.Roster, ByVal SiteClockTimes As ObsaTo.Core.ClockTimes, ByVal SiteTimesheet As ObsaTo.Core.Timesheet, ByVal DayCnt As Integer, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward)
        ' Roster, clock and timesheet days are all looked up by dates counted from the timesheet's
        ' start, so all three must cover those dates.
        Dim RosterStart As Date = SiteTimesheet.StartDate
        Dim DayNum As Integer
        Dim RosterDate As Date
        Dim RosterShifts As ObsaTo.Core.Roster.Shift
        Dim RosterRow As clPays.clRow
        Dim SplitNumber As Integer
        Dim ShiftNum As Integer
        Dim dayClocks As ObsaTo.Core.ClockTimes.ClockTime
        Dim ClockEntry As ObsaTo.Core.ClockTimes.Entry
        Dim PayRow2 As clPays.clRow
        Dim ClockEntryNum As Integer
        Dim ClockNum As Integer
        Dim DeptList As List(Of String)
        Dim DeptDay As String
        Dim DeptNum As Integer
        Dim DeptDayWages As List(Of clDeptDayWage)
        Dim TimesheetShift As ObsaTo.Core.Timesheet.Shift
        Dim PaySplits As List(Of ObsaTo.Core.Timesheet.Split)
        Dim PayAllow As ObsaTo.Core.Timesheet.Split
        Dim SplitNum As Integer

        ' Called before any wage is computed below, with the same award object that is later
        ' passed to GetDepartmentWage.
        _comodMain.UseCustomisedAwardFromTimesheetOrServer(SiteTimesheet, siteCustomisedAward)

        'Add the roster shifts
        For DayNum = 0 To DayCnt
            ' For example, a StartDate on a Monday with DayNum 3 looks up Thursday in the site
            ' roster.
            RosterDate = RosterStart.AddDays(DayNum)

            For ShiftNum = 0 To SiteRoster.Days(RosterDate).Shifts.Count - 1
                RosterShifts = SiteRoster.Days(RosterDate).Shifts(ShiftNum)
                ' The empty wage list here is later replaced by the paid-split pass, as in Fill.
                RosterRow = Days(DayNum).Rows.AddIfNew(RosterShifts.StaffCode, New List(Of clDeptDayWage))

                For SplitNumber = 0 To RosterShifts.Splits.Count - 1
                    ' Each rostered split's span is built from the day's date plus the split's
                    ' start and end times.
                    RosterRow.RosteredSplits.Add(New clSplit(New clPeriod(RosterDate, RosterShifts.Splits(SplitNumber).StartTime, RosterShifts.Splits(SplitNumber).EndTime),
                                                             RosterShifts.Splits(SplitNumber).Opt,
                                                             RosterShifts.Splits(SplitNumber).Role,
                                                             RosterShifts.Splits(SplitNumber).Department))
                Next

                RosterShifts = Nothing
            Next
        Next


        'Add the ClockTimes
        For DayNum = 0 To DayCnt
            RosterDate = RosterStart.AddDays(DayNum)

            ' When no site clock times are given, the whole clock pass is skipped and no rows are
            ' created from clocks.
            If (Not SiteClockTimes Is Nothing) Then
                For ClockEntryNum = 0 To SiteClockTimes.Days(RosterDate).Entries.Count - 1
                    ClockEntry = SiteClockTimes.Days(RosterDate).Entries(ClockEntryNum)
                    ' The clock entry's StaffId is used as the row key. It must equal the roster's
                    ' StaffCode for the same person, or a second row appears.
                    PayRow2 = Days(DayNum).Rows.AddIfNew(ClockEntry.StaffId, New List(Of clDeptDayWage))

                    For ClockNum = 0 To ClockEntry.Times.Count - 1
                        dayClocks = ClockEntry.Times(ClockNum)
                        'create the clock object
                        PayRow2.ClockTimes.Add(New clClock(New clTime(dayClocks.Time.Hour, dayClocks.Time.Minute), dayClocks.Department, dayClocks.IsClockIn, dayClocks.IsAdded, dayClocks.IsMobile, dayClocks.IsMobileManual, dayClocks.GPSxTimes100000 / 100000, dayClocks.GPSyTimes100000 / 100000, dayClocks.MobileTimeDiffMins, dayClocks.ClockedIntoRole, dayClocks.MobileManualLocation, dayClocks.Opt))
                        dayClocks = Nothing
                    Next

                    ClockEntry = Nothing
                Next
            End If
        Next


        For DayNum = 0 To DayCnt
            ' The confirmation flag is read by date from the timesheet for each index 0 to DayCnt.
            DayIsConfirmed(DayNum) = SiteTimesheet.Days(RosterStart.AddDays(DayNum)).IsConfirmed
        Next


        'Add the paid splits to the payrows
        For DayNum = 0 To SiteTimesheet.Days.Count - 1
            ' This pass runs over every timesheet day rather than up to DayCnt. Each date is again
            ' derived from StartDate, and the timesheet must hold no more than fourteen days for
            ' Days(DayNum) to exist.
            RosterDate = RosterStart.AddDays(DayNum)
            ' The list is created once per day, not per shift, so it gathers departments across
            ' all of the day's shifts. With shift 1 in Kitchen and shift 2 in Bar, shift 2's wage
            ' list asks for both Kitchen and Bar.
            DeptList = New List(Of String)

            ' Each timesheet shift is handled on its own: it gets its own department wages and
            ' merged splits, then lands on the staff member's row.
            For ShiftNum = 0 To SiteTimesheet.Days(RosterDate).Shifts.Count - 1
                TimesheetShift = SiteTimesheet.Days(RosterDate).Shifts(ShiftNum)

                For SplitNum = 0 To TimesheetShift.Splits.Count - 1
                    DeptDay = TimesheetShift.Splits(SplitNum).Department
                    If DeptList.Contains(DeptDay) = False Then
                        DeptList.Add(DeptDay)
                    End If
                Next

                'Calculate total day wages by department text
                DeptDayWages = New List(Of clDeptDayWage)
                For DeptNum = 0 To DeptList.Count - 1
                    ' Wages are computed per department for this shift alone, using the
                    ' timesheet's pay columns and the site award.
                    DeptDayWages.Add(New clDeptDayWage(DeptList(DeptNum), TimesheetUtilsv2_0._Shift.modAPIShift.GetDepartmentWage(
                        TimesheetShift, DeptList(DeptNum), False, SiteTimesheet.PayGroups.Columns, siteCustomisedAward)))
                Next

                ' The merged splits, not the shift's raw splits, become the row's paid splits.
                PaySplits = TimesheetUtilsv2_0._Shift.modAPIShift.GetMergedSplits(TimesheetShift, SiteTimesheet.PayGroups.Columns)

                ' Looks for a row this staff member already has on this day. A blank staff code
                ' gives -1 and never merges. A row that came only from the roster or clock passes
                ' has an empty wage list, so only earlier timesheet shifts add anything.
                Dim EarlierRowNum As Integer = If(TimesheetShift.StaffCode = "", -1, Days(DayNum).Rows.IndexOf(TimesheetShift.StaffCode))
                If EarlierRowNum > -1 Then
                    ' Folds the existing row's wages into this shift's list before AddIfNew clones
                    ' it onto the row. Shift 1 Kitchen 80 then shift 2 Kitchen 40 leaves the row
                    ' with Kitchen 120. A shift with no merged splits never reaches AddIfNew, so
                    ' its wages are not carried forward.
                    MergeDayWages(Days(DayNum).Rows(EarlierRowNum).TotalDayWage, DeptDayWages)
                End If

                For SplitNum = 0 To PaySplits.Count - 1
                    ' Each split hands the same wage list again. Wages from the staff member's
                    ' earlier timesheet shifts that day are added in above, so several shifts
                    ' on one day are summed.
                    Dim PayRow3 As clPays.clRow = Days(DayNum).Rows.AddIfNew(TimesheetShift.StaffCode, DeptDayWages)

                    PayAllow = PaySplits(SplitNum)
                    ' The paid span is anchored to the day's date in the same way as the rostered
                    ' splits.
                    Dim sPayAllowSpan As New clPeriod(RosterDate, PayAllow.StartTime, PayAllow.EndTime)
                    Dim sPayAllowRole As String = PayAllow.Role

                    'this fix causes double roles in some data - first full role name, missing department, followed by just dept. and role type code
                    If PayAllow.Job <> "" AndAlso sPayAllowRole = "" Then sPayAllowRole = PayAllow.Job

                    ' Each merged split adds one paid split to the row, after any earlier shifts'
                    ' splits for that staff member.
                    PayRow3.PaidSplits.Add(New clSplit(sPayAllowSpan, PayAllow.Opt, sPayAllowRole, PayAllow.Department))
                    PayAllow = Nothing
                Next
            Next

        Next

        'set the staffcodeorder
        StaffCodeOrderFromRoster = _comodMain.Clone(SiteRoster.StaffCodeOrder)


    End Sub

    ''' <summary>
    ''' Adds the earlier wages into DeptDayWages, summing entries with the same department.
    ''' </summary>
    Private Shared Sub MergeDayWages(ByVal EarlierWages As List(Of clDeptDayWage), ByVal DeptDayWages As List(Of clDeptDayWage))
        ' Each earlier entry is added onto the first entry in DeptDayWages with the same
        ' department. An entry with no match is appended as a new object, so the earlier list's
        ' objects are not placed in the new list. DeptDayWages holds distinct departments when
        ' built from DeptList, so at most one entry matches.
        For Each EarlierWage As clDeptDayWage In EarlierWages
            Dim Matched As Boolean = False
            For Each DeptWage As clDeptDayWage In DeptDayWages
                If DeptWage.Department = EarlierWage.Department Then
                    ' This changes an object inside DeptDayWages, which the caller then passes to
                    ' AddIfNew.
                    DeptWage.TotalDayWage += EarlierWage.TotalDayWage
                    Matched = True
                    Exit For
                End If
            Next
            If Not Matched Then DeptDayWages.Add(New clDeptDayWage(EarlierWage.Department, EarlierWage.TotalDayWage))
        Next
    End Sub

    ''' <summary>
    ''' Sums paid minutes across all fourteen days and every row. Department "" means every
    ''' department. RolesToInclude follows clRow.MinutesPaid's rules: Nothing counts all roles, and
    ''' splits with an empty role type always count.
    ''' </summary>
    Default Public ReadOnly Property MinutesPaidForDepartment(ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Long
        Get
            Dim DayNum As Integer
            Dim RowNum As Integer
            Dim Minutes As Long = 0

            For DayNum = 0 To 13
                For RowNum = 0 To Days(DayNum).Rows.Count - 1
                    Minutes += Days(DayNum).Rows(RowNum).MinutesPaid(Department, RolesToInclude)
                Next
            Next

            Return Minutes
        End Get
    End Property

    ''' <summary>
    ''' List form of the department filter, where an empty list means every department.
    ''' </summary>
    Default Public ReadOnly Property MinutesPaidForDepartment(ByVal Departments As List(Of String), ByVal RolesToInclude As List(Of String)) As Long
        Get
            Dim DayNum As Integer
            Dim RowNum As Integer
            Dim Minutes As Long = 0

            For DayNum = 0 To 13
                For RowNum = 0 To Days(DayNum).Rows.Count - 1
                    Minutes += Days(DayNum).Rows(RowNum).MinutesPaid(Departments, RolesToInclude)
                Next
            Next

            Return Minutes
        End Get
    End Property

    ''' <summary>
    ''' Adds up each day's unfiltered paid minutes for rows whose StaffCode equals the given code.
    ''' </summary>
    Public ReadOnly Property MinutesPaidForStaffMemberInTotal(ByVal StaffCode As String) As Long
        Get
            Dim Minutes As Long = 0
            Dim DayNum As Integer

            For DayNum = 0 To 13
                Minutes += Days(DayNum).MinutesPaidForStaffMemberInTotal(StaffCode)
            Next

            Return Minutes
        End Get
    End Property

    ''' <summary>
    ''' Per-staff form of the department query: on each of the fourteen days, only rows whose
    ''' StaffCode matches are counted.
    ''' </summary>
    Public ReadOnly Property MinutesPaidForStaffMemberInDepartment(ByVal StaffCode As String, ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Long
        Get
            Dim Minutes As Long = 0
            Dim DayNumber As Integer

            For DayNumber = 0 To 13
                Minutes += Days(DayNumber).MinutesPaidForStaffMemberInDepartment(StaffCode, Department, RolesToInclude)
            Next

            Return Minutes
        End Get
    End Property

    ''' <summary>
    ''' Same as above with a department list, where an empty list means every department.
    ''' </summary>
    Public ReadOnly Property MinutesPaidForStaffMemberInDepartment(ByVal StaffCode As String, ByVal Departments As List(Of String), ByVal RolesToInclude As List(Of String)) As Long
        Get
            Dim Minutes As Long = 0
            Dim DayNumber As Integer

            For DayNumber = 0 To 13
                Minutes += Days(DayNumber).MinutesPaidForStaffMemberInDepartment(StaffCode, Departments, RolesToInclude)
            Next

            Return Minutes
        End Get
    End Property

    ''' <summary>
    ''' The rows for one pay day, with paid-minute and staff-per-hour queries over that day alone.
    ''' </summary>
    Public Class clDay

        ''' <summary>
        ''' Rows are normally one per staff code, because the fills go through AddIfNew. Blank-coded
        ''' rows are the exception and can appear several times.
        ''' </summary>
        Public Rows As New clRows

        ''' <summary>
        ''' Day-level total over every row, with the same department and role rules as
        ''' clRow.MinutesPaid.
        ''' </summary>
        Default Public ReadOnly Property MinutesPaidForDepartment(ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim Minutes As Long = 0

                For RowNum As Integer = 0 To Rows.Count - 1
                    Minutes += Rows(RowNum).MinutesPaid(Department, RolesToInclude)
                Next

                Return Minutes
            End Get
        End Property

        ''' <summary>
        ''' List form, where an empty department list counts every department.
        ''' </summary>
        Default Public ReadOnly Property MinutesPaidForDepartment(ByVal Departments As List(Of String), ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim Minutes As Long = 0

                For RowNum As Integer = 0 To Rows.Count - 1
                    Minutes += Rows(RowNum).MinutesPaid(Departments, RolesToInclude)
                Next

                Return Minutes
            End Get
        End Property

        ''' <summary>
        ''' Adds up all rows matching the code. Querying with "" therefore sums every blank-coded
        ''' row.
        ''' </summary>
        Public ReadOnly Property MinutesPaidForStaffMemberInDepartment(ByVal StaffCode As String, ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim Minutes As Long = 0

                For RowNum As Integer = 0 To Rows.Count - 1
                    If Rows(RowNum).StaffCode = StaffCode Then
                        Minutes += Rows(RowNum).MinutesPaid(Department, RolesToInclude)
                    End If
                Next

                Return Minutes
            End Get
        End Property

        ''' <summary>
        ''' Same per-staff filter with a department list.
        ''' </summary>
        Public ReadOnly Property MinutesPaidForStaffMemberInDepartment(ByVal StaffCode As String, ByVal Departments As List(Of String), ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim Minutes As Long = 0

                For RowNum As Integer = 0 To Rows.Count - 1
                    If Rows(RowNum).StaffCode = StaffCode Then
                        Minutes += Rows(RowNum).MinutesPaid(Departments, RolesToInclude)
                    End If
                Next

                Return Minutes
            End Get
        End Property

        ''' <summary>
        ''' Unfiltered paid minutes for the matching rows.
        ''' </summary>
        Public ReadOnly Property MinutesPaidForStaffMemberInTotal(ByVal StaffCode As String) As Long
            Get
                Dim Minutes As Long = 0

                For RowNum As Integer = 0 To Rows.Count - 1
                    If Rows(RowNum).StaffCode = StaffCode Then Minutes = Minutes + Rows(RowNum).MinutesPaid()
                Next

                Return Minutes
            End Get
        End Property

        ''' <summary>
        ''' Sums how many minutes of each qualifying paid split overlap the window from StartTime to
        ''' StartTime + 60, divided by 60 and rounded to two places. One split covering the whole
        ''' window plus one covering 30 minutes gives 1.5. Unlike MinutesPaid, CountedRoles is
        ''' called whenever a split has a role, so it must not be Nothing.
        ''' </summary>
        Public ReadOnly Property StaffPaidForHour(ByVal StartTime As clTime, ByVal DepartmentFilter As String, ByVal CountedRoles As List(Of String)) As Single
            Get
                Dim HourSpan As New clPeriod(StartTime, StartTime + 60)
                Dim Minutes As Integer = 0
                Dim PaidSplit As clSplit

                For RowNum As Integer = 0 To Rows.Count - 1
                    For SplitNum As Integer = 0 To Rows(RowNum).PaidSplits.Count - 1
                        PaidSplit = Rows(RowNum).PaidSplits(SplitNum)
                        ' Splits without a role type count regardless of CountedRoles.
                        If PaidSplit.RoleType = "" OrElse CountedRoles.Contains(PaidSplit.RoleType) Then
                            If DepartmentFilter = "" OrElse PaidSplit.Department = DepartmentFilter Then
                                Minutes += PaidSplit.Span.OverlapMinutes(HourSpan)
                            End If
                        End If
                        PaidSplit = Nothing
                    Next
                Next

                ' The division is done in Double before rounding. For example, 20 overlapping
                ' minutes give 0.33.
                Return CSng(Math.Round(Minutes / 60, 2))
            End Get
        End Property

        ''' <summary>
        ''' Same as above, but the department filter is a list and an empty list counts every
        ''' department.
        ''' </summary>
        Public ReadOnly Property StaffPaidForHour(ByVal StartTime As clTime, ByVal DepartmentFilter As List(Of String), ByVal CountedRoles As List(Of String)) As Single
            Get
                Dim HourSpan As New clPeriod(StartTime, StartTime + 60)
                Dim Minutes As Integer = 0
                Dim PaidSplit As clSplit

                For RowNum As Integer = 0 To Rows.Count - 1
                    For SplitNum As Integer = 0 To Rows(RowNum).PaidSplits.Count - 1
                        PaidSplit = Rows(RowNum).PaidSplits(SplitNum)
                        If PaidSplit.RoleType = "" OrElse CountedRoles.Contains(PaidSplit.RoleType) Then
                            If DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(PaidSplit.Department) Then
                                Minutes += PaidSplit.Span.OverlapMinutes(HourSpan)
                            End If
                        End If
                        PaidSplit = Nothing
                    Next
                Next

                Return CSng(Math.Round(Minutes / 60, 2))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A day's staff rows. Staff-code lookups scan the list from the start and stop at the first
    ''' match.
    ''' </summary>
    Public Class clRows
        Inherits List(Of clPays.clRow)

        ''' <summary>
        ''' Returns the first row with this staff code, or appends a new one. Either way the row's
        ''' TotalDayWage is replaced by _comodMain.Clone of the given list, so the latest caller's
        ''' list wins. A blank staff code skips the search, and each such call appends another row.
        ''' </summary>
        Public Function AddIfNew(ByVal StaffCode As String, ByVal TotalDayWage As List(Of clPays.clDeptDayWage)) As clPays.clRow
            Dim NewRow As clPays.clRow

            If StaffCode <> "" Then
                For RowNum As Integer = 0 To Count - 1
                    If Me(RowNum).StaffCode = StaffCode Then
                        Me(RowNum).TotalDayWage = _comodMain.Clone(TotalDayWage)
                        Return Me(RowNum)
                    End If
                Next
            End If

            NewRow = New clPays.clRow(StaffCode)
            NewRow.TotalDayWage = _comodMain.Clone(TotalDayWage)
            Add(NewRow)
            Return NewRow
        End Function

        ''' <summary>
        ''' Returns the position of the first row with this staff code, or -1 when none matches.
        ''' </summary>
        Public Overloads Function IndexOf(ByVal StaffCode As String) As Integer
            For RowNum As Integer = 0 To Count - 1
                If Me(RowNum).StaffCode = StaffCode Then Return RowNum
            Next

            Return -1
        End Function

        ''' <summary>
        ''' Sorts in place with List.Sort, using a comparer that takes names from clStaff.
        ''' </summary>
        Public Overloads Sub Sort(ByVal stfUse As clStaff, ByVal SortMethod As modEnums.enmRosterSort, ByVal StaffCodeOrder As List(Of String))
            MyBase.Sort(New PayRowRosterComparer(stfUse, SortMethod, StaffCodeOrder))
        End Sub

        ''' <summary>
        ''' Sorts in place using names from a site staff list. UseDisplayNameIfAvailable only
        ''' affects the surname order.
        ''' </summary>
        Public Overloads Sub Sort(ByVal SiteCode As String, ByVal stfUse As ObsaTo.Core.StaffList, ByVal SortMethod As modEnums.enmRosterSort, ByVal StaffCodeOrder As List(Of String), ByVal IsUsingXero As Boolean, ByVal IsPayroll As Boolean, Optional ByVal UseDisplayNameIfAvailable As Boolean = True)
            MyBase.Sort(New PayRowSiteComparer(SiteCode, stfUse, SortMethod, StaffCodeOrder, IsUsingXero, IsPayroll, UseDisplayNameIfAvailable))
        End Sub

        ''' <summary>
        ''' Orders pay rows by the chosen sort method, taking names from a clStaff list.
        ''' </summary>
        Private Class PayRowRosterComparer
            Implements IComparer(Of clPays.clRow)

            Private _SortMethod As modEnums.enmRosterSort
            Private _Staff As clStaff
            Private _StaffCodeOrder As New List(Of String)

            Public Sub New(ByVal stfUse As clStaff, ByVal SortMethod As modEnums.enmRosterSort, ByVal StaffCodeOrder As List(Of String))
                ' The comparer keeps what _comodMain.Clone returns rather than the caller's
                ' objects.
                _Staff = _comodMain.Clone(stfUse)
                _SortMethod = SortMethod
                _StaffCodeOrder = _comodMain.Clone(StaffCodeOrder)
            End Sub

            ''' <summary>
            ''' Picks the comparison by the sort method fixed at construction. Any method not listed
            ''' falls to the department-then-name order.
            ''' </summary>
            Public Function Compare(ByVal RowA As clPays.clRow, ByVal RowB As clPays.clRow) As Integer Implements IComparer(Of clPays.clRow).Compare
                Dim Result As Integer
                Dim NameA As String
                Dim NameB As String
                Dim PayrollCodeA As String
                Dim PayrollCodeB As String
                Dim DeptA As String
                Dim DeptB As String
                Dim IndexA As Integer
                Dim IndexB As Integer
                Dim RoleIndexA As Integer
                Dim RoleIndexB As Integer
                Dim RoleA As String
                Dim RoleB As String
                Dim SortKeyA As String
                Dim SortKeyB As String
                Dim StartMinutes As Integer

                Select Case _SortMethod

                    ' Names from _comodMain.StaffName are compared with String.Compare, which is
                    ' culture-aware and case-sensitive.
                    Case modEnums.enmRosterSort.FIRST_NAME_OR_DISPLAY_NAME
                        NameA = _comodMain.StaffName(_Staff, True, True, RowA.StaffCode, False, False, "", False)
                        NameB = _comodMain.StaffName(_Staff, True, True, RowB.StaffCode, False, False, "", False)
                        Result = String.Compare(NameA, NameB)

                    Case modEnums.enmRosterSort.SURNAME_OR_DISPLAY_NAME
                        NameA = _comodMain.StaffName(_Staff, True, False, RowA.StaffCode, False, False, "", False)
                        NameB = _comodMain.StaffName(_Staff, True, False, RowB.StaffCode, False, False, "", False)
                        Result = String.Compare(NameA, NameB)

                    ' Each row's name is fetched together with its own payroll-code variable, and
                    ' ComparePayrollCodes decides the order.
                    Case modEnums.enmRosterSort.PAYROLL_CODE
                        PayrollCodeA = ""
                        PayrollCodeB = ""
                        NameA = _comodMain.StaffName(_Staff, False, False, RowA.StaffCode, False, False, PayrollCodeA, False)
                        NameB = _comodMain.StaffName(_Staff, False, False, RowB.StaffCode, False, False, PayrollCodeB, False)
                        Result = _comodMain.ComparePayrollCodes(NameA, NameB, PayrollCodeA, PayrollCodeB)

                    ' Compares the first paid split's start in list order. Rows with no paid
                    ' splits go after rows that have some.
                    Case modEnums.enmRosterSort.START_TIME
                        If RowA.PaidSplits.Count = 0 AndAlso RowB.PaidSplits.Count = 0 Then
                            Result = 0
                        ElseIf RowA.PaidSplits.Count = 0 Then
                            Result = 1
                        ElseIf RowB.PaidSplits.Count = 0 Then
                            Result = -1
                        Else
                            Result = RowA.PaidSplits(0).Span.StartTime.CompareTo(RowB.PaidSplits(0).Span.StartTime)
                        End If

                    ' Compares the last paid split's end in list order. Rows without paid splits
                    ' go last.
                    Case modEnums.enmRosterSort.END_TIME
                        If RowA.PaidSplits.Count = 0 AndAlso RowB.PaidSplits.Count = 0 Then
                            Result = 0
                        ElseIf RowA.PaidSplits.Count = 0 Then
                            Result = 1
                        ElseIf RowB.PaidSplits.Count = 0 Then
                            Result = -1
                        Else
                            Result = RowA.PaidSplits(RowA.PaidSplits.Count - 1).Span.EndTime.CompareTo(RowB.PaidSplits(RowB.PaidSplits.Count - 1).Span.EndTime)
                        End If

                    ' Orders by position in the stored staff code order. Codes not in the order go
                    ' after listed ones, and two unlisted codes compare equal. With order [B, A],
                    ' row B comes first because IndexB 0 is less than IndexA 1.
                    Case modEnums.enmRosterSort.ROSTER_BY_EMPLOYEE
                        IndexA = _StaffCodeOrder.IndexOf(RowA.StaffCode)
                        IndexB = _StaffCodeOrder.IndexOf(RowB.StaffCode)
                        If IndexA = IndexB Then
                            Result = 0
                        ElseIf IndexA = -1 Then
                            Result = 1
                        ElseIf IndexB = -1 Then
                            Result = -1
                        ElseIf IndexA < IndexB Then
                            Result = -1
                        Else
                            Result = 1
                        End If

                    ' Compares the role type of each row's first split that has one. Names decide
                    ' only when neither row has a role. When just one row has a role, the empty
                    ' role sorts first under String.Compare.
                    Case modEnums.enmRosterSort.ROLE
                        RoleIndexA = FirstRoleIndex(RowA)
                        RoleA = ""
                        If RowA.PaidSplits.Count > 0 AndAlso RoleIndexA > -1 Then RoleA = RowA.PaidSplits(RoleIndexA).RoleType
                        RoleIndexB = FirstRoleIndex(RowB)
                        RoleB = ""
                        If RowB.PaidSplits.Count > 0 AndAlso RoleIndexB > -1 Then RoleB = RowB.PaidSplits(RoleIndexB).RoleType

                        If RoleA = "" AndAlso RoleB = "" Then
                            NameA = _comodMain.StaffName(_Staff, True, True, RowA.StaffCode, False, False, "", False)
                            NameB = _comodMain.StaffName(_Staff, True, True, RowB.StaffCode, False, False, "", False)
                            Result = String.Compare(NameA, NameB)
                        Else
                            Result = String.Compare(RoleA, RoleB)
                        End If

                    ' Builds a text key from the first split's start minutes, written with a
                    ' format string from the string table, then its role cut by Left to 20
                    ' characters, then the staff name, with string-table separators between the
                    ' parts. Rows without paid splits start with a fixed string-table key instead.
                    Case modEnums.enmRosterSort.START_TIME_ROLE_EMPNAME
                        SortKeyA = ""
                        SortKeyB = ""

                        If Not RowA Is Nothing AndAlso RowA.PaidSplits.Count <> 0 Then
                            StartMinutes = RowA.PaidSplits(0).Span.StartTime.MinutesSinceMidnight
                            SortKeyA = StartMinutes.ToString(Global.StringTable.StringTable.GetMessageText(31816))
                            SortKeyA = SortKeyA & Global.StringTable.StringTable.GetMessageText(33444) & Left(RowA.PaidSplits(0).RoleType & Global.StringTable.StringTable.GetMessageText(1013536), 20)
                        Else
                            SortKeyA = Global.StringTable.StringTable.GetMessageText(572924)
                        End If

                        If Not RowB Is Nothing AndAlso RowB.PaidSplits.Count <> 0 Then
                            StartMinutes = RowB.PaidSplits(0).Span.StartTime.MinutesSinceMidnight
                            SortKeyB = StartMinutes.ToString(Global.StringTable.StringTable.GetMessageText(31816))
                            SortKeyB = SortKeyB & Global.StringTable.StringTable.GetMessageText(33444) & Left(RowB.PaidSplits(0).RoleType & Global.StringTable.StringTable.GetMessageText(1013536), 20)
                        Else
                            SortKeyB = Global.StringTable.StringTable.GetMessageText(572924)
                        End If

                        NameA = ""
                        If Not RowB Is Nothing Then NameA = _comodMain.StaffName(_Staff, True, True, RowA.StaffCode, False, False, "", False)
                        NameB = ""
                        If Not RowA Is Nothing Then NameB = _comodMain.StaffName(_Staff, True, True, RowB.StaffCode, False, False, "", False)

                        SortKeyA = SortKeyA & Global.StringTable.StringTable.GetMessageText(33444) & NameA
                        SortKeyB = SortKeyB & Global.StringTable.StringTable.GetMessageText(33444) & NameB
                        Result = SortKeyA.CompareTo(SortKeyB)

                    ' Default order: the department of the first paid split, falling back to staff
                    ' name when the departments are equal. A row without splits uses "" as its
                    ' department.
                    Case Else
                        DeptA = ""
                        If RowA.PaidSplits.Count > 0 Then DeptA = RowA.PaidSplits(0).Department
                        DeptB = ""
                        If RowB.PaidSplits.Count > 0 Then DeptB = RowB.PaidSplits(0).Department

                        If DeptA = DeptB Then
                            NameA = _comodMain.StaffName(_Staff, True, True, RowA.StaffCode, False, False, "", False)
                            NameB = _comodMain.StaffName(_Staff, True, True, RowB.StaffCode, False, False, "", False)
                            Result = String.Compare(NameA, NameB)
                        Else
                            Result = String.Compare(DeptA, DeptB)
                        End If

                End Select

                Return Result
            End Function

            ''' <summary>
            ''' Returns the index of the first paid split with a non-empty role type, or -1 when
            ''' there is none.
            ''' </summary>
            Private Function FirstRoleIndex(ByVal Row As clPays.clRow) As Integer
                For SplitNum As Integer = 0 To Row.PaidSplits.Count - 1
                    If Row.PaidSplits(SplitNum).RoleType <> "" Then Return SplitNum
                Next

                Return -1
            End Function

        End Class

        ''' <summary>
        ''' Same orders as PayRowRosterComparer, but names come from
        ''' StaffUtilsv2_0.modAPIStaffv2_0.StaffName, with the site code and the two payroll flags
        ''' passed along.
        ''' </summary>
        Private Class PayRowSiteComparer
            Implements IComparer(Of clPays.clRow)

            Private _SiteCode As String
            Private _SortMethod As modEnums.enmRosterSort
            Private _Staff As ObsaTo.Core.StaffList
            Private _StaffCodeOrder As New List(Of String)
            Private _IsUsingXero As Boolean
            Private _IsPayroll As Boolean
            Private _UseDisplayNameIfAvailable As Boolean

            ''' <summary>
            ''' Stores the staff list and code order exactly as passed.
            ''' </summary>
            Public Sub New(ByVal SiteCode As String, ByVal stfUse As ObsaTo.Core.StaffList, ByVal SortMethod As modEnums.enmRosterSort, ByVal StaffCodeOrder As List(Of String), ByVal IsUsingXero As Boolean, ByVal IsPayroll As Boolean, ByVal UseDisplayNameIfAvailable As Boolean)
                _SiteCode = SiteCode
                _Staff = stfUse
                _SortMethod = SortMethod
                _StaffCodeOrder = StaffCodeOrder
                _IsUsingXero = IsUsingXero
                _IsPayroll = IsPayroll
                _UseDisplayNameIfAvailable = UseDisplayNameIfAvailable
            End Sub

            Public Function Compare(ByVal RowA As clPays.clRow, ByVal RowB As clPays.clRow) As Integer Implements IComparer(Of clPays.clRow).Compare
                Dim Result As Integer
                Dim NameA As String
                Dim NameB As String
                Dim PayrollCodeA As String
                Dim PayrollCodeB As String
                Dim DeptA As String
                Dim DeptB As String
                Dim IndexA As Integer
                Dim IndexB As Integer
                Dim RoleIndexA As Integer
                Dim RoleIndexB As Integer
                Dim RoleA As String
                Dim RoleB As String
                Dim SortKeyA As String
                Dim SortKeyB As String
                Dim StartMinutes As Integer

                Select Case _SortMethod

                    Case modEnums.enmRosterSort.FIRST_NAME_OR_DISPLAY_NAME
                        NameA = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, True, True, RowA.StaffCode, _IsUsingXero, _IsPayroll, False, False, "", False, False)
                        NameB = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, True, True, RowB.StaffCode, _IsUsingXero, _IsPayroll, False, False, "", False, False)
                        Result = String.Compare(NameA, NameB)

                    Case modEnums.enmRosterSort.SURNAME_OR_DISPLAY_NAME
                        ' This is the only order that passes the caller's
                        ' UseDisplayNameIfAvailable. The others pass True.
                        NameA = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, _UseDisplayNameIfAvailable, False, RowA.StaffCode, _IsUsingXero, _IsPayroll, False, False, "", False, False)
                        NameB = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, _UseDisplayNameIfAvailable, False, RowB.StaffCode, _IsUsingXero, _IsPayroll, False, False, "", False, False)
                        Result = String.Compare(NameA, NameB)

                    Case modEnums.enmRosterSort.PAYROLL_CODE
                        PayrollCodeA = ""
                        PayrollCodeB = ""
                        NameA = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, False, False, RowA.StaffCode, _IsUsingXero, _IsPayroll, False, False, PayrollCodeA, False, False)
                        NameB = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, False, False, RowB.StaffCode, _IsUsingXero, _IsPayroll, False, False, PayrollCodeB, False, False)
                        Result = _comodMain.ComparePayrollCodes(NameA, NameB, PayrollCodeA, PayrollCodeB)

                    Case modEnums.enmRosterSort.START_TIME
                        If RowA.PaidSplits.Count = 0 AndAlso RowB.PaidSplits.Count = 0 Then
                            Result = 0
                        ElseIf RowA.PaidSplits.Count = 0 Then
                            Result = 1
                        ElseIf RowB.PaidSplits.Count = 0 Then
                            Result = -1
                        Else
                            Result = RowA.PaidSplits(0).Span.StartTime.CompareTo(RowB.PaidSplits(0).Span.StartTime)
                        End If

                    Case modEnums.enmRosterSort.END_TIME
                        If RowA.PaidSplits.Count = 0 AndAlso RowB.PaidSplits.Count = 0 Then
                            Result = 0
                        ElseIf RowA.PaidSplits.Count = 0 Then
                            Result = 1
                        ElseIf RowB.PaidSplits.Count = 0 Then
                            Result = -1
                        Else
                            Result = RowA.PaidSplits(RowA.PaidSplits.Count - 1).Span.EndTime.CompareTo(RowB.PaidSplits(RowB.PaidSplits.Count - 1).Span.EndTime)
                        End If

                    Case modEnums.enmRosterSort.ROSTER_BY_EMPLOYEE
                        IndexA = _StaffCodeOrder.IndexOf(RowA.StaffCode)
                        IndexB = _StaffCodeOrder.IndexOf(RowB.StaffCode)
                        If IndexA = IndexB Then
                            Result = 0
                        ElseIf IndexA = -1 Then
                            Result = 1
                        ElseIf IndexB = -1 Then
                            Result = -1
                        ElseIf IndexA < IndexB Then
                            Result = -1
                        Else
                            Result = 1
                        End If

                    Case modEnums.enmRosterSort.ROLE
                        RoleIndexA = FirstRoleIndex(RowA)
                        RoleA = ""
                        If RowA.PaidSplits.Count > 0 AndAlso RoleIndexA > -1 Then RoleA = RowA.PaidSplits(RoleIndexA).RoleType
                        RoleIndexB = FirstRoleIndex(RowB)
                        RoleB = ""
                        If RowB.PaidSplits.Count > 0 AndAlso RoleIndexB > -1 Then RoleB = RowB.PaidSplits(RoleIndexB).RoleType

                        If RoleA = "" AndAlso RoleB = "" Then
                            NameA = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, True, True, RowA.StaffCode, _IsUsingXero, _IsPayroll, False, False, "", False, False)
                            NameB = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, True, True, RowB.StaffCode, _IsUsingXero, _IsPayroll, False, False, "", False, False)
                            Result = String.Compare(NameA, NameB)
                        Else
                            Result = String.Compare(RoleA, RoleB)
                        End If

                    ' Uses the same text-key construction as the roster comparer, with names from
                    ' the site staff list.
                    Case modEnums.enmRosterSort.START_TIME_ROLE_EMPNAME
                        SortKeyA = ""
                        SortKeyB = ""

                        If Not RowA Is Nothing AndAlso RowA.PaidSplits.Count <> 0 Then
                            StartMinutes = RowA.PaidSplits(0).Span.StartTime.MinutesSinceMidnight
                            SortKeyA = StartMinutes.ToString(Global.StringTable.StringTable.GetMessageText(31816))
                            SortKeyA = SortKeyA & Global.StringTable.StringTable.GetMessageText(33444) & Left(RowA.PaidSplits(0).RoleType & Global.StringTable.StringTable.GetMessageText(1013536), 20)
                        Else
                            SortKeyA = Global.StringTable.StringTable.GetMessageText(572924)
                        End If

                        If Not RowB Is Nothing AndAlso RowB.PaidSplits.Count <> 0 Then
                            StartMinutes = RowB.PaidSplits(0).Span.StartTime.MinutesSinceMidnight
                            SortKeyB = StartMinutes.ToString(Global.StringTable.StringTable.GetMessageText(31816))
                            SortKeyB = SortKeyB & Global.StringTable.StringTable.GetMessageText(33444) & Left(RowB.PaidSplits(0).RoleType & Global.StringTable.StringTable.GetMessageText(1013536), 20)
                        Else
                            SortKeyB = Global.StringTable.StringTable.GetMessageText(572924)
                        End If

                        NameA = ""
                        If Not RowB Is Nothing Then NameA = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, True, True, RowA.StaffCode, _IsUsingXero, _IsPayroll, False, False, "", False, False)
                        NameB = ""
                        If Not RowA Is Nothing Then NameB = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, True, True, RowB.StaffCode, _IsUsingXero, _IsPayroll, False, False, "", False, False)

                        SortKeyA = SortKeyA & Global.StringTable.StringTable.GetMessageText(33444) & NameA
                        SortKeyB = SortKeyB & Global.StringTable.StringTable.GetMessageText(33444) & NameB
                        Result = SortKeyA.CompareTo(SortKeyB)

                    Case Else
                        DeptA = ""
                        If RowA.PaidSplits.Count > 0 Then DeptA = RowA.PaidSplits(0).Department
                        DeptB = ""
                        If RowB.PaidSplits.Count > 0 Then DeptB = RowB.PaidSplits(0).Department

                        If DeptA = DeptB Then
                            NameA = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, True, True, RowA.StaffCode, _IsUsingXero, _IsPayroll, False, False, "", False, False)
                            NameB = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(_SiteCode, _Staff, True, True, RowB.StaffCode, _IsUsingXero, _IsPayroll, False, False, "", False, False)
                            Result = String.Compare(NameA, NameB)
                        Else
                            Result = String.Compare(DeptA, DeptB)
                        End If

                End Select

                Return Result
            End Function

            ''' <summary>
            ''' Returns the index of the first paid split with a role type, or -1 when there is
            ''' none.
            ''' </summary>
            Private Function FirstRoleIndex(ByVal Row As clPays.clRow) As Integer
                For SplitNum As Integer = 0 To Row.PaidSplits.Count - 1
                    If Row.PaidSplits(SplitNum).RoleType <> "" Then Return SplitNum
                Next

                Return -1
            End Function

        End Class

    End Class

    <Serializable()>
    Partial Public Class clRow

        ''' <summary>
        ''' The key AddIfNew and the per-staff queries match on.
        ''' </summary>
        Public StaffCode As String
        ''' <summary>
        ''' Filled only from the roster, and not counted by any minute query here.
        ''' </summary>
        Public RosteredSplits As List(Of clPays.clSplit)
        ''' <summary>
        ''' Filled from the timesheet pass. Every minute and staff-per-hour figure is computed from
        ''' these splits.
        ''' </summary>
        Public PaidSplits As List(Of clPays.clSplit)
        Public ClockTimes As List(Of clPays.clClock)
        ''' <summary>
        ''' One entry per department. It is replaced by AddIfNew on every call, so it reflects the
        ''' last call for this row.
        ''' </summary>
        Public TotalDayWage As List(Of clPays.clDeptDayWage)

        ''' <summary>
        ''' An empty row for this staff member: no splits, clock times or day wages yet.
        ''' </summary>
        Public Sub New(ByVal StaffCode As String)
            Me.StaffCode = StaffCode
            RosteredSplits = New List(Of clPays.clSplit)
            PaidSplits = New List(Of clPays.clSplit)
            ClockTimes = New List(Of clPays.clClock)
            TotalDayWage = New List(Of clPays.clDeptDayWage)
        End Sub

        ''' <summary>
        ''' With "", returns the sum of all entries. Otherwise returns the first entry whose
        ''' department matches, or 0 when none does. For [Kitchen 80, Bar 40], "" gives 120 and
        ''' "Bar" gives 40.
        ''' </summary>
        Public Function GetTotalDayWage(ByVal ForDepartment As String) As Single
            Dim TotalWage As Single = 0

            For WageNum As Integer = 0 To TotalDayWage.Count - 1
                If ForDepartment = "" Then
                    TotalWage += TotalDayWage(WageNum).TotalDayWage
                ElseIf TotalDayWage(WageNum).Department = ForDepartment Then
                    Return TotalDayWage(WageNum).TotalDayWage
                End If
            Next

            Return TotalWage
        End Function

        ''' <summary>
        ''' Sums the entries whose department is in the list. An empty list sums every entry.
        ''' </summary>
        Public Function GetTotalDayWage(ByVal ForDepartments As List(Of String)) As Single
            Dim TotalWage As Single = 0

            For WageNum As Integer = 0 To TotalDayWage.Count - 1
                If ForDepartments.Count = 0 Then
                    TotalWage += TotalDayWage(WageNum).TotalDayWage
                ElseIf ForDepartments.Contains(TotalDayWage(WageNum).Department) Then
                    TotalWage += TotalDayWage(WageNum).TotalDayWage
                End If
            Next

            Return TotalWage
        End Function

        ''' <summary>
        ''' Adds each paid split's Span.Minutes when the split passes both filters. RolesToInclude
        ''' Nothing or an empty role type passes the role test, and "" passes the department test.
        ''' With roles ["Chef"], a split with role "" counts and one with "Waiter" does not.
        ''' </summary>
        Public Function MinutesPaid(ByVal ForDepartment As String, ByVal RolesToInclude As List(Of String)) As Integer
            Dim Minutes As Integer = 0

            For SplitNum As Integer = 0 To PaidSplits.Count - 1
                If RolesToInclude Is Nothing OrElse PaidSplits(SplitNum).RoleType = "" OrElse RolesToInclude.Contains(PaidSplits(SplitNum).RoleType) Then
                    If ForDepartment = "" OrElse PaidSplits(SplitNum).Department = ForDepartment Then
                        Minutes += PaidSplits(SplitNum).Span.Minutes
                    End If
                End If
            Next

            Return Minutes
        End Function

        ''' <summary>
        ''' Same filters, but departments come as a list and an empty list passes every split.
        ''' </summary>
        Public Function MinutesPaid(ByVal ForDepartments As List(Of String), ByVal RolesToInclude As List(Of String)) As Integer
            Dim Minutes As Integer = 0

            For SplitNum As Integer = 0 To PaidSplits.Count - 1
                If RolesToInclude Is Nothing OrElse PaidSplits(SplitNum).RoleType = "" OrElse RolesToInclude.Contains(PaidSplits(SplitNum).RoleType) Then
                    If ForDepartments.Count = 0 OrElse ForDepartments.Contains(PaidSplits(SplitNum).Department) Then
                        Minutes += PaidSplits(SplitNum).Span.Minutes
                    End If
                End If
            Next

            Return Minutes
        End Function

        ''' <summary>
        ''' Adds up the minutes of every paid split with no filtering.
        ''' </summary>
        Public Function MinutesPaid() As Integer
            Dim Minutes As Integer = 0

            For SplitNum As Integer = 0 To PaidSplits.Count - 1
                Minutes += PaidSplits(SplitNum).Span.Minutes
            Next

            Return Minutes
        End Function

    End Class

    ''' <summary>
    ''' A department's wage total for one day. TotalDayWage stays writable so MergeDayWages can add
    ''' into it.
    ''' </summary>
    <Serializable()>
    Public Class clDeptDayWage

        Public Department As String
        Public TotalDayWage As Single

        Public Sub New(ByVal Department As String, ByVal TotalDayWage As Single)
            Me.Department = Department
            Me.TotalDayWage = TotalDayWage
        End Sub

    End Class

    ''' <summary>
    ''' One clock event on a staff row, with location, mobile and role details carried from the
    ''' source clock data.
    ''' </summary>
    <Serializable()>
    Public Class clClock

        Public ClockTime As clTime
        Public Department As String
        Public IsClockIn As Boolean
        Public IsAltered As Boolean
        Public IsMobile As Boolean
        Public IsMobileManual As Boolean
        Public GPSx As Single
        Public GPSy As Single
        Public MobileTimeDiffMins As Integer
        Public MobileManualLocation As String = ""
        Public ClockedInRole As String = ""
        Public OptAllow As List(Of ObsaTo.Core.OptAllowance.Input) = Nothing

        ''' <summary>
        ''' The time is stored as a new clTime built from the argument. The OptAllow list is stored
        ''' by reference.
        ''' </summary>
        Public Sub New(ByVal ClockTime As clTime, ByVal Department As String, ByVal IsClockIn As Boolean, ByVal IsAltered As Boolean, ByVal IsMobile As Boolean, ByVal IsMobileManual As Boolean, ByVal GPSx As Single, ByVal GPSy As Single, ByVal MobileTimeDiffMins As Integer, ByVal SelectedClockInRole As String, ByVal MobileManualLocation As String, ByVal OptAllow As List(Of ObsaTo.Core.OptAllowance.Input))
            Me.ClockTime = New clTime(ClockTime)
            Me.Department = Department
            Me.IsClockIn = IsClockIn
            Me.IsAltered = IsAltered
            Me.IsMobile = IsMobile
            Me.IsMobileManual = IsMobileManual
            Me.GPSx = GPSx
            Me.GPSy = GPSy
            Me.MobileTimeDiffMins = MobileTimeDiffMins
            ClockedInRole = SelectedClockInRole
            Me.MobileManualLocation = MobileManualLocation
            Me.OptAllow = OptAllow
        End Sub

    End Class

    ''' <summary>
    ''' A span of work tagged with role type and department. Role type and department default to ""
    ''' when omitted, which the filters treat as counting for every role and department.
    ''' </summary>
    <Serializable()>
    Public Class clSplit

        Public RoleType As String
        Public Span As clPeriod
        Public Department As String
        Public OptAllow As List(Of ObsaTo.Core.OptAllowance.Input) = Nothing

        Public Sub New(ByVal Span As clPeriod, ByVal OptAllow As List(Of ObsaTo.Core.OptAllowance.Input), Optional ByVal RoleType As String = "", Optional ByVal Department As String = "")
            ' A new clPeriod is built from the given span. The OptAllow list is held by reference.
            Me.Span = New clPeriod(Span)
            Me.RoleType = RoleType
            Me.Department = Department
            Me.OptAllow = OptAllow
        End Sub

    End Class

End Class
End Namespace
