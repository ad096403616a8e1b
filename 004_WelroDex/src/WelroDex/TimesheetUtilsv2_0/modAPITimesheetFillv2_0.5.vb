' Fills one day of a weekly or fortnightly timesheet with paid shifts, built from a roster and
' from clock punches. UpdateDay and UpdateDay_V2 work out the period, create the timesheet if the
' caller passed none, and drop stale shifts. When auto pays are on, they copy role and department
' from clock-outs back onto clock-ins, build splits, and then run InitialisePaidShiftTimes for
' each staff member who qualifies. InitialisePaidShiftTimes clears the shift's paid splits,
' refills them from the roster or the clock times according to the default pay method, and then
' applies the non-roster-hours role. UpdateDay_V2 first indexes each staff member's roster shift
' and clock entries, then calls InitialisePaidShiftTimes_V2.
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.TimesheetUtilsv2_0._Day
Imports WelroDex.TimesheetUtilsv2_0._Shift
Imports WelroDex.PayGroupUtilsv2_0
Imports Rostering.Calculations

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetFillv2_0
    ''' <summary>
    ''' Timesheet is ByRef, so a timesheet created here goes back to the caller. DayIndex is an
    ''' offset from StartDate: with a Monday start, DayIndex 2 fills the Wednesday. InsertTimes and
    ''' InsertTimesWeek2 hold the two halves of the clock data. StaffItem, when given, limits the
    ''' fill to that one person instead of everyone in stfUse.
    ''' </summary>
    Public Sub UpdateDay(ByRef Timesheet As Timesheet, ByVal SiteCode As String, ByVal stfUse As StaffList, ByVal UpdateDepartments As List(Of String), ByVal StartDate As Date, ByVal DayIndex As Integer, _
                         ByVal InsertRoster As Roster, ByVal InsertTimes As ClockTimes, ByVal InsertTimesWeek2 As ClockTimes, ByVal InitialisePaidTimes As Boolean, ByVal ForceToUseRosterTimes As Boolean, ByVal FirstDayOfNextClockFile As ClockTimes.Day, _
                         ByVal SiteGarviDex As GarviDexSettings, ByVal SiteDepts As Departments, ByVal UserSettings As UserSettings, ByVal payUse As PayGroup, Optional ByVal StaffItem As StaffListItem = Nothing)
        Dim FTS As Boolean = SiteGarviDex.FortnightlyTimesheet
        ' The period end is inclusive. A fortnightly site gets StartDate + 13, which is 14 days,
        ' and a weekly one gets StartDate + 6.
        Dim LastDate As Date = StartDate.AddDays(If(FTS, 13, 6))
        Dim ForDate As Date = StartDate.AddDays(DayIndex)

        If Timesheet Is Nothing Then Timesheet = New Timesheet(StartDate, LastDate)
        ' The day being filled. ForDate is expected to be one of the days the timesheet was built
        ' with.
        Dim curDay As Timesheet.Day = Timesheet.Days(ForDate)

        If InitialisePaidTimes Then
            ' The loop runs backwards so that RemoveAt does not shift unvisited items and skip
            ' them. A shift is dropped when its staff code is not found in stfUse or when it holds
            ' no splits.
            For [iS] As Integer = curDay.Shifts.Count - 1 To 0 Step -1
                If modAPIStaffv2_0.IndexOf(stfUse, curDay.Shifts([iS]).StaffCode, True) = -1 OrElse curDay.Shifts([iS]).Splits.Count = 0 Then curDay.Shifts.RemoveAt([iS])
            Next
        End If

        ' Later steps work on a copy of the roster, so the split-building and fill calls below
        ' never receive the caller's InsertRoster object.
        Dim iRoster As Roster = Clone(Of Roster)(InsertRoster)

        ' The role/department copy and the split building only run when paid times are being
        ' initialised and the site has not disabled auto pays.
        If InitialisePaidTimes AndAlso SiteGarviDex.Custom.DisableAutoPays = False Then

            If SiteGarviDex.Custom.PromptForRoleOrDeptAtClockOut Then
                If UserSettings.PromptDeptAtClockon OrElse UserSettings.PromptRoleAtClockon Then
                    ' Merges both clock files into a single period-sized set, keeping only days
                    ' between StartDate and LastDate. If both files hold the same date, the week-2
                    ' day is assigned last and replaces the first.
                    Dim FillTimes As New ClockTimes(StartDate, LastDate)
                    If InsertTimes IsNot Nothing Then
                        For iDay As Integer = 0 To InsertTimes.Days.Count - 1
                            Dim Key As Date = InsertTimes.Days.Keys(iDay).Date
                            If Key >= StartDate AndAlso Key <= LastDate Then FillTimes.Days(Key) = InsertTimes.Days(Key)
                        Next
                    End If
                    If InsertTimesWeek2 IsNot Nothing Then
                        For iDay As Integer = 0 To InsertTimesWeek2.Days.Count - 1
                            Dim Key As Date = InsertTimesWeek2.Days.Keys(iDay).Date
                            If Key >= StartDate AndAlso Key <= LastDate Then FillTimes.Days(Key) = InsertTimesWeek2.Days(Key)
                        Next
                    End If

                    ' Only ForDate and the days after it, up to the period end, are processed.
                    ' Earlier days keep their punches as they are.
                    For dayI As Integer = DayIndex To If(FTS, 13, 6)
                        Dim iDate As Date = StartDate.AddDays(dayI)
                        For iE As Integer = 0 To FillTimes.Days(iDate).Entries.Count - 1
                            Dim iEntry As ClockTimes.Entry = FillTimes.Days(iDate).Entries(iE)
                            Dim iRole As String = ""
                            Dim iDept As String = ""
                            ' Punches are walked from last to first. A clock-out records its role
                            ' and department, and the next clock-in met going backwards, which is
                            ' the one before it in time, takes them over. For example, with [In1,
                            ' Out1(blank), In2, Out2(Bar)], Out2 sets Bar, In2 gets Bar, Out1
                            ' keeps Bar because it is blank, and In1 also gets Bar.
                            For iT As Integer = iEntry.Times.Count - 1 To 0 Step -1
                                If iEntry.Times(iT).IsClockIn = False Then
                                    If iEntry.Times(iT).ClockedIntoRole <> "" Then iRole = iEntry.Times(iT).ClockedIntoRole
                                    If iEntry.Times(iT).Department <> "" Then iDept = iEntry.Times(iT).Department
                                Else
                                    ' A blank remembered value never overwrites what the clock-in
                                    ' already holds.
                                    If iRole <> "" Then iEntry.Times(iT).ClockedIntoRole = iRole
                                    If iDept <> "" Then iEntry.Times(iT).Department = iDept
                                End If
                            Next
                        Next
                    Next
                End If
            End If

            ' Splits are built from the clock times when optional allowances are used, or when the
            ' user is prompted for a department or role at clock-on and a role/department action
            ' other than NONE is set.
            If SiteGarviDex.Custom.UseOptAllows OrElse ((UserSettings.PromptDeptAtClockon OrElse UserSettings.PromptRoleAtClockon) AndAlso UserSettings.Time.DefaultPays.RoleDeptAction <> RoleDeptClockOnAction.NONE) Then
                SplitsFromClocktimes(ForDate, iRoster, InsertTimes, InsertTimesWeek2, SiteGarviDex, SiteDepts, UserSettings, payUse, SiteCode, stfUse)
            End If
        End If

        ' This is the same guard as above. The fill pass runs after the splits have been prepared.
        If InitialisePaidTimes AndAlso SiteGarviDex.Custom.DisableAutoPays = False Then
            If StaffItem IsNot Nothing Then
                ' Staff are skipped if they were terminated before the period starts or will only
                ' start after it ends. Anyone active on at least part of the period is filled.
                If WasTerminatedBefore(StaffItem, StartDate) = False AndAlso WillStartAfter(StaffItem, LastDate) = False Then
                    Dim nuShift As New Timesheet.Shift
                    nuShift.StaffCode = StaffItem.Code
                    ' An existing shift for this staff code on ForDate is reused and refilled in
                    ' place. Otherwise a fresh shift is built.
                    Dim nIndex As Integer = modAPIDay.IndexOfShift(Timesheet.Days(ForDate), StaffItem.Code)
                    If nIndex <> -1 Then nuShift = Timesheet.Days(ForDate).Shifts(nIndex)
                    InitialisePaidShiftTimes(ForDate, nuShift, SiteCode, StaffItem, StartDate, iRoster, ForceToUseRosterTimes, FirstDayOfNextClockFile, UpdateDepartments, InsertTimes, InsertTimesWeek2, SiteGarviDex, SiteDepts, UserSettings, payUse)
                    ' A new shift is added only if filling gave it splits. A reused shift is
                    ' already in the list and stays there even if it ended up empty.
                    If nuShift.Splits.Count > 0 AndAlso nIndex < 0 Then Timesheet.Days(ForDate).Shifts.Add(nuShift)
                End If
            Else
                ' With no StaffItem, every member of stfUse is checked in list order and filled
                ' the same way.
                For [iS] As Integer = 0 To stfUse.Items.Count - 1
                    Dim iStaff As StaffListItem = stfUse.Items([iS])
                    If WasTerminatedBefore(iStaff, StartDate) = False AndAlso WillStartAfter(iStaff, LastDate) = False Then
                        Dim nuShift As New Timesheet.Shift
                        nuShift.StaffCode = iStaff.Code
                        Dim nIndex As Integer = modAPIDay.IndexOfShift(Timesheet.Days(ForDate), iStaff.Code)
                        If nIndex <> -1 Then nuShift = Timesheet.Days(ForDate).Shifts(nIndex)
                        InitialisePaidShiftTimes(ForDate, nuShift, SiteCode, iStaff, StartDate, iRoster, ForceToUseRosterTimes, FirstDayOfNextClockFile, UpdateDepartments, InsertTimes, InsertTimesWeek2, SiteGarviDex, SiteDepts, UserSettings, payUse)
                        If nuShift.Splits.Count > 0 AndAlso nIndex < 0 Then Timesheet.Days(ForDate).Shifts.Add(nuShift)
                    End If
                Next
            End If
        End If

        curDay = Nothing
    End Sub

    ''' <summary>
    ''' The V2 path takes staff keyed by code and a single ClockTimes with no week-2 part.
    ''' Departments come from UserSettings instead of a parameter.
    ''' </summary>
    Public Sub UpdateDay_V2(ByRef Timesheet As Timesheet, ByVal SiteCode As String, ByVal stfUse As SortedList(Of String, StaffListItem), ByVal UpdateDepartments As List(Of String), ByVal StartDate As Date, ByVal DayIndex As Integer, _
                            ByVal InsertRoster As Roster, ByVal InsertTimes As ClockTimes, ByVal InitialisePaidTimes As Boolean, ByVal ForceToUseRosterTimes As Boolean, ByVal FirstDayOfNextClockFile As ClockTimes.Day, ByVal SiteGarviDex As GarviDexSettings, ByVal UserSettings As UserSettings, ByVal payUse As PayGroup, Optional ByVal StaffItem As StaffListItem = Nothing)
        Dim SiteDepts As Departments = UserSettings.Departments

        Dim FTS As Boolean = SiteGarviDex.FortnightlyTimesheet
        Dim LastDate As Date = StartDate.AddDays(If(FTS, 13, 6))
        Dim ForDate As Date = StartDate.AddDays(DayIndex)

        If Timesheet Is Nothing Then Timesheet = New Timesheet(StartDate, LastDate)
        Dim curDay As Timesheet.Day = Timesheet.Days(ForDate)

        If InitialisePaidTimes Then
            For [iS] As Integer = curDay.Shifts.Count - 1 To 0 Step -1
                ' A shift is kept only if its staff code is in stfUse, that member's
                ' TerminationDate is not set, and the shift has splits. Any shift failing one of
                ' these is removed, walking backwards for the same reason as in UpdateDay.
                Dim IsNotActiveAtDate As Boolean = True
                If stfUse.ContainsKey(curDay.Shifts([iS]).StaffCode) Then IsNotActiveAtDate = stfUse(curDay.Shifts([iS]).StaffCode).TerminationDate.Set
                If IsNotActiveAtDate OrElse curDay.Shifts([iS]).Splits.Count = 0 Then curDay.Shifts.RemoveAt([iS])
            Next
        End If

        Dim iRoster As Roster = Clone(Of Roster)(InsertRoster)

        If InitialisePaidTimes AndAlso SiteGarviDex.Custom.DisableAutoPays = False Then

            If SiteGarviDex.Custom.PromptForRoleOrDeptAtClockOut Then
                If UserSettings.PromptDeptAtClockon OrElse UserSettings.PromptRoleAtClockon Then
                    ' This is the same backward role/department copy as in UpdateDay, applied
                    ' directly to InsertTimes from ForDate to the period end.
                    For dayI As Integer = DayIndex To If(FTS, 13, 6)
                        Dim iDate As Date = StartDate.AddDays(dayI)
                        For iE As Integer = 0 To InsertTimes.Days(iDate).Entries.Count - 1
                            Dim iEntry As ClockTimes.Entry = InsertTimes.Days(iDate).Entries(iE)
                            Dim iRole As String = ""
                            Dim iDept As String = ""
                            For iT As Integer = iEntry.Times.Count - 1 To 0 Step -1
                                If iEntry.Times(iT).IsClockIn = False Then
                                    If iEntry.Times(iT).ClockedIntoRole <> "" Then iRole = iEntry.Times(iT).ClockedIntoRole
                                    If iEntry.Times(iT).Department <> "" Then iDept = iEntry.Times(iT).Department
                                Else
                                    If iRole <> "" Then iEntry.Times(iT).ClockedIntoRole = iRole
                                    If iDept <> "" Then iEntry.Times(iT).Department = iDept
                                End If
                            Next
                        Next
                    Next

                End If
            End If

            ' The split building uses the same condition as UpdateDay.
            If SiteGarviDex.Custom.UseOptAllows OrElse ((UserSettings.PromptDeptAtClockon OrElse UserSettings.PromptRoleAtClockon) AndAlso UserSettings.Time.DefaultPays.RoleDeptAction <> RoleDeptClockOnAction.NONE) Then
                ' FillShiftSplits takes the place of SplitsFromClocktimes from UpdateDay.
                FillShiftSplits(ForDate, iRoster, InsertTimes, SiteGarviDex, SiteDepts, UserSettings, payUse, SiteCode, stfUse)
            End If
        End If

        If InitialisePaidTimes AndAlso SiteGarviDex.Custom.DisableAutoPays = False Then
            If StaffItem IsNot Nothing Then
                If WasTerminatedBefore(StaffItem, StartDate) = False AndAlso WillStartAfter(StaffItem, LastDate) = False Then
                    Dim nuShift As New Timesheet.Shift
                    nuShift.StaffCode = StaffItem.Code
                    Dim nIndex As Integer = modAPIDay.IndexOfShift(Timesheet.Days(ForDate), StaffItem.Code)
                    If nIndex <> -1 Then nuShift = Timesheet.Days(ForDate).Shifts(nIndex)

                    Dim iRShift As Roster.Shift = Nothing
                    Dim iTShifts As New SortedList(Of Date, ClockTimes.Entry)
                    Dim iTNextDay As ClockTimes.Entry = Nothing

                    ' Takes the first roster shift on ForDate for this staff member. iRShift stays
                    ' Nothing if they are not rostered.
                    For i As Integer = 0 To iRoster.Days(ForDate).Shifts.Count - 1
                        If iRoster.Days(ForDate).Shifts(i).StaffCode = StaffItem.Code Then
                            iRShift = iRoster.Days(ForDate).Shifts(i)
                            Exit For
                        End If
                    Next

                    ' Collects this staff member's clock entry for every day of the period, keyed
                    ' by date. On each day only the first matching entry is taken.
                    For i As Integer = 0 To If(FTS, 13, 6)
                        Dim iDate As Date = StartDate.AddDays(i)
                        For e As Integer = 0 To InsertTimes.Days(iDate).Entries.Count - 1
                            If CStr(InsertTimes.Days(iDate).Entries(e).StaffId) = StaffItem.Code Then
                                If iTShifts.ContainsKey(iDate) Then Exit For
                                iTShifts.Add(iDate, InsertTimes.Days(iDate).Entries(e))
                                Exit For
                            End If
                        Next
                    Next

                    ' Keeps the first matching entry from the first day of the next clock file. It
                    ' stays Nothing if there is none.
                    For c As Integer = 0 To FirstDayOfNextClockFile.Entries.Count - 1
                        If CStr(FirstDayOfNextClockFile.Entries(c).StaffId) = StaffItem.Code Then
                            iTNextDay = FirstDayOfNextClockFile.Entries(c)
                            Exit For
                        End If
                    Next

                    ' The V2 fill receives only this person's roster shift, clock entries and
                    ' next-day entry, not the whole roster and clock file.
                    InitialisePaidShiftTimes_V2(ForDate, nuShift, SiteCode, StaffItem, StartDate, iRShift, ForceToUseRosterTimes, iTNextDay, UpdateDepartments, iTShifts, SiteGarviDex, SiteDepts, UserSettings, payUse)
                    If nuShift.Splits.Count > 0 AndAlso nIndex < 0 Then Timesheet.Days(ForDate).Shifts.Add(nuShift)
                End If
            Else
                ' Builds one ShiftEntryIndex per staff code from the roster shifts on ForDate. If
                ' a code appears more than once, the later shift replaces CurrentShift, so the
                ' last one is used. The single-staff path above uses the first.
                Dim iStfRS As New SortedList(Of String, ShiftEntryIndex)
                For i As Integer = 0 To iRoster.Days(ForDate).Shifts.Count - 1
                    Dim iCode As String = iRoster.Days(ForDate).Shifts(i).StaffCode
                    If iStfRS.ContainsKey(iCode) = False Then iStfRS.Add(iCode, New ShiftEntryIndex)
                    iStfRS(iCode).CurrentShift = iRoster.Days(ForDate).Shifts(i)
                Next

                ' Only ForDate and the day after are indexed, and a day past LastDate is skipped.
                ' When ForDate is the last day of the period, only i = 0 runs.
                For i As Integer = 0 To 1
                    Dim iDate As Date = ForDate.AddDays(i)
                    If iDate <= LastDate.Date Then
                        For e As Integer = 0 To InsertTimes.Days(iDate).Entries.Count - 1
                            Dim iCode As String = CStr(InsertTimes.Days(iDate).Entries(e).StaffId)
                            If iStfRS.ContainsKey(iCode) = False Then iStfRS.Add(iCode, New ShiftEntryIndex)
                            ' A placeholder entry is added first so that the assignment below
                            ' always finds the key. Later entries for the same staff and date
                            ' replace earlier ones.
                            If iStfRS(iCode).EntriesByTime.ContainsKey(iDate) = False Then iStfRS(iCode).EntriesByTime.Add(iDate, New ClockTimes.Entry)
                            iStfRS(iCode).EntriesByTime(iDate) = InsertTimes.Days(iDate).Entries(e)
                        Next
                    End If
                Next

                ' The next clock file's first-day entry becomes CurrentEntry. If a staff code
                ' repeats, the last match wins.
                For i As Integer = 0 To FirstDayOfNextClockFile.Entries.Count - 1
                    Dim iCode As String = CStr(FirstDayOfNextClockFile.Entries(i).StaffId)
                    If iStfRS.ContainsKey(iCode) = False Then iStfRS.Add(iCode, New ShiftEntryIndex)
                    iStfRS(iCode).CurrentEntry = FirstDayOfNextClockFile.Entries(i)
                Next

                ' Codes are visited in sorted order. Codes with roster or clock data but absent
                ' from stfUse are skipped. Staff in stfUse with neither a roster shift nor a clock
                ' entry on these days never appear in the index, so no shift is created for them.
                For c As Integer = 0 To iStfRS.Count - 1
                    Dim stfCode As String = iStfRS.Keys(c)
                    If stfUse.ContainsKey(stfCode) Then
                        Dim iStaff As StaffListItem = stfUse(stfCode)
                        If WasTerminatedBefore(iStaff, StartDate) = False AndAlso WillStartAfter(iStaff, LastDate) = False Then
                            Dim iShift As New Timesheet.Shift
                            iShift.StaffCode = iStaff.Code
                            Dim nIndex As Integer = modAPIDay.IndexOfShift(Timesheet.Days(ForDate), iStaff.Code)
                            If nIndex <> -1 Then iShift = Timesheet.Days(ForDate).Shifts(nIndex)
                            Dim itmpStf As ShiftEntryIndex = iStfRS(stfCode)
                            Dim iRShift As Roster.Shift = itmpStf.CurrentShift
                            Dim iTShifts As SortedList(Of Date, ClockTimes.Entry) = itmpStf.EntriesByTime
                            Dim iTNextDay As ClockTimes.Entry = itmpStf.CurrentEntry

                            ' The add-if-new rule is the same as in UpdateDay: only a newly built
                            ' shift that got splits is appended.
                            InitialisePaidShiftTimes_V2(ForDate, iShift, SiteCode, iStaff, StartDate, iRShift, ForceToUseRosterTimes, iTNextDay, UpdateDepartments, iTShifts, SiteGarviDex, SiteDepts, UserSettings, payUse)
                            If iShift.Splits.Count > 0 AndAlso nIndex < 0 Then Timesheet.Days(ForDate).Shifts.Add(iShift)
                        End If
                    End If
                Next
            End If
        End If

        curDay = Nothing
    End Sub

    ''' <summary>
    ''' This overload takes the cl-prefixed settings types and a DayIndex, and reads the pay method
    ''' from the site settings. It follows the same steps as the ForDate overload below.
    ''' </summary>
    Public Sub InitialisePaidShiftTimes(ByRef Shift As Timesheet.Shift, ByVal SiteCode As String, ByVal stfUse As StaffListItem, ByVal StartDate As Date, ByVal DayIndex As Integer, _
                                        ByVal InsertRoster As Roster, ByVal ForceToUseRosterTimes As Boolean, ByVal FirstDayOfNextClockFile As clClockTimes.clDay, ByVal Departments As List(Of String), _
                                        ByVal InsertTimes As clClockTimes, ByVal InsertTimesWeek2 As clClockTimes, ByVal SiteGarviDex As clGarviDexSettings, ByVal sSiteSettings As clSiteSettings, ByVal payUse As clGroups.clPayGroup)
        Dim iDate As Date = StartDate.AddDays(DayIndex)
        ' The paid splits for the listed departments are cleared first, so every branch below
        ' fills a clean shift and never adds to old times. If the pay method matches none of the
        ' four branches, the shift stays cleared apart from the role step at the end.
        ClearPaidSplits(Shift, Departments)

        Dim UseOptAllows As Boolean = SiteGarviDex.Custom.UsesOptAllow

        Dim RosterShift As Roster.Shift = Nothing
        ' RosterShift stays Nothing when this staff member has no roster shift on the day.
        Dim rIndex As Integer = RosterCalculations2.IndexOfShiftByStaff(InsertRoster.Days(iDate), Shift.StaffCode)
        If rIndex <> -1 Then RosterShift = InsertRoster.Days(iDate).Shifts(rIndex)

        ' Rostered pay, or ForceToUseRosterTimes, fills from the roster. The clock files are
        ' passed only when optional allowances or role/department prompting are on; otherwise
        ' Nothing is passed in their place.
        If sSiteSettings.TCP.DefaultPays.DefaultMethod = enmDefaultMethod.PAY_BY_ROSTER OrElse ForceToUseRosterTimes = True Then
            If UseOptAllows OrElse sSiteSettings.PromptForRoleAtClockon OrElse sSiteSettings.PromptForDeptAtClockon Then
                Call FillShiftFromLegacyRoster(Shift, payUse, stfUse, StartDate, DayIndex, RosterShift, Departments, False, SiteGarviDex, sSiteSettings, InsertTimes, InsertTimesWeek2)
            Else
                Call FillShiftFromLegacyRoster(Shift, payUse, stfUse, StartDate, DayIndex, RosterShift, Departments, False, SiteGarviDex, sSiteSettings, Nothing, Nothing)
            End If
        ElseIf sSiteSettings.TCP.DefaultPays.DefaultMethod = enmDefaultMethod.PAY_BY_CLOCK_TIMES Then
            Call PrepareTimesheetDay(Shift, SiteCode, payUse, stfUse, StartDate, DayIndex, RosterShift, FirstDayOfNextClockFile, Departments, InsertTimes, InsertTimesWeek2, SiteGarviDex, sSiteSettings)
        ElseIf sSiteSettings.TCP.DefaultPays.DefaultMethod = enmDefaultMethod.PAY_BY_ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES Then
            ' The same roster fill as above, but with the flag set to True and the clock files
            ' always passed.
            Call FillShiftFromLegacyRoster(Shift, payUse, stfUse, StartDate, DayIndex, RosterShift, Departments, True, SiteGarviDex, sSiteSettings, InsertTimes, InsertTimesWeek2)
        ElseIf sSiteSettings.TCP.DefaultPays.DefaultMethod = enmDefaultMethod.PAY_BY_ROSTER_INCLUDING_EMPLOYEES_WITH_CLOCK_TIMES Then
            ' A shift counts as rostered only if it exists and holds at least one split. A roster
            ' shift with no splits sends the staff member down the clock-time path instead.
            Dim iHasShift As Boolean = False
            If RosterShift IsNot Nothing Then iHasShift = (RosterShift.Splits.Count > 0)
            If iHasShift = True Then
                If UseOptAllows OrElse sSiteSettings.PromptForRoleAtClockon OrElse sSiteSettings.PromptForDeptAtClockon Then
                    Call FillShiftFromLegacyRoster(Shift, payUse, stfUse, StartDate, DayIndex, RosterShift, Departments, False, SiteGarviDex, sSiteSettings, InsertTimes, InsertTimesWeek2)
                Else
                    Call FillShiftFromLegacyRoster(Shift, payUse, stfUse, StartDate, DayIndex, RosterShift, Departments, False, SiteGarviDex, sSiteSettings, Nothing, Nothing)
                End If
            Else
                Call PrepareTimesheetDay(Shift, SiteCode, payUse, stfUse, StartDate, DayIndex, RosterShift, FirstDayOfNextClockFile, Departments, InsertTimes, InsertTimesWeek2, SiteGarviDex, sSiteSettings)
            End If
        End If

        ' For each pay group that pays overtime from non-roster hours, the group's configured role
        ' is looked up. The step only goes ahead if that role exists and the staff member belongs
        ' to that group.
        Dim payGroups As List(Of clGroups.clGroup) = payUse.Groups
        For iG As Integer = 0 To payGroups.Count - 1
            If payGroups(iG).OT.FromNonRosterHours Then
                Dim roleIndex As Integer = payUse.IndexOfRole(payGroups(iG).OT.NonRosterHoursRole, payGroups(iG).Name)
                If roleIndex <> -1 AndAlso stfUse.PayGroup = payGroups(iG).Name Then
                    Dim Roles As New List(Of String)
                    For r As Integer = 0 To payUse.Roles.Count - 1
                        ' Gathers the names of roles marked as not worked, which are then handed
                        ' on with the chosen role.
                        If payUse.Roles(r).IsWorked = False Then Roles.Add(payUse.Roles(r).Name)
                    Next
                    ' Without a roster shift an empty split list is passed, so the call always
                    ' gets a list.
                    If RosterShift Is Nothing Then
                        Call ApplyRoleToUnworkedSplits(Shift, New APIIDList(Of Roster.Split), payUse.Roles(roleIndex).Name, Roles)
                    Else
                        Call ApplyRoleToUnworkedSplits(Shift, RosterShift.Splits, payUse.Roles(roleIndex).Name, Roles)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The current overload takes ForDate directly and reads the pay method from UserSettings. Its
    ''' branch order and rules match the overload above, with FillShiftFromRoster and
    ''' PrepareTimesheetDayV2 in place of the legacy calls.
    ''' </summary>
    Public Sub InitialisePaidShiftTimes(ByVal ForDate As Date, ByRef Shift As Timesheet.Shift, ByVal SiteCode As String, ByVal stfUse As StaffListItem, ByVal StartDate As Date, _
                                        ByVal InsertRoster As Roster, ByVal ForceToUseRosterTimes As Boolean, ByVal FirstDayOfNextClockFile As ClockTimes.Day, _
                                        ByVal Departments As List(Of String), ByVal InsertTimes As ClockTimes, ByVal InsertTimesWeek2 As ClockTimes, ByVal SiteGarviDex As GarviDexSettings, ByVal SiteDepts As Departments, ByVal UserSettings As UserSettings, ByVal payUse As PayGroup)
        ' Paid splits are cleared first so that refilling replaces earlier values instead of
        ' adding to them.
        ClearPaidSplits(Shift, Departments)
        Dim UseOptAllows As Boolean = SiteGarviDex.Custom.UseOptAllows

        Dim RosterShift As Roster.Shift = Nothing
        ' Looks up this staff code's roster shift on ForDate in the copied roster. It stays
        ' Nothing when there is none.
        Dim rIndex As Integer = RosterCalculations2.IndexOfShiftByStaff(InsertRoster.Days(ForDate), Shift.StaffCode)
        If rIndex <> -1 Then RosterShift = InsertRoster.Days(ForDate).Shifts(rIndex)

        ' Forcing roster times overrides whatever pay method the user has chosen.
        If UserSettings.Time.DefaultPays.Method = DefaultPayByMethod.ROSTER OrElse ForceToUseRosterTimes = True Then
            If UseOptAllows OrElse UserSettings.PromptRoleAtClockon OrElse UserSettings.PromptDeptAtClockon Then
                Call FillShiftFromRoster(ForDate, Shift, payUse, stfUse, StartDate, RosterShift, Departments, False, SiteGarviDex, UserSettings, InsertTimes, InsertTimesWeek2)
            Else
                Call FillShiftFromRoster(ForDate, Shift, payUse, stfUse, StartDate, RosterShift, Departments, False, SiteGarviDex, UserSettings, Nothing, Nothing)
            End If
        ElseIf UserSettings.Time.DefaultPays.Method = DefaultPayByMethod.CLOCK_TIMES Then
            ' Pay by clock times prepares the day from the punches, and also passes the roster
            ' shift and the next file's first day.
            Call PrepareTimesheetDayV2(ForDate, Shift, SiteCode, payUse, stfUse, StartDate, RosterShift, FirstDayOfNextClockFile, Departments, InsertTimes, InsertTimesWeek2, SiteGarviDex, SiteDepts, UserSettings)
        ElseIf UserSettings.Time.DefaultPays.Method = DefaultPayByMethod.ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES Then
            ' The roster fill with the flag set to True always receives both clock files.
            Call FillShiftFromRoster(ForDate, Shift, payUse, stfUse, StartDate, RosterShift, Departments, True, SiteGarviDex, UserSettings, InsertTimes, InsertTimesWeek2)
        ElseIf UserSettings.Time.DefaultPays.Method = DefaultPayByMethod.ROSTER_INCLUDING_EMPLOYEES_WITH_CLOCK_TIMES Then
            ' A roster shift with zero splits counts as not rostered, so clock times are used for
            ' it.
            Dim iHasShift As Boolean = False
            If RosterShift IsNot Nothing Then iHasShift = (RosterShift.Splits.Count > 0)
            If iHasShift = True Then
                If UseOptAllows OrElse UserSettings.PromptRoleAtClockon OrElse UserSettings.PromptDeptAtClockon Then
                    Call FillShiftFromRoster(ForDate, Shift, payUse, stfUse, StartDate, RosterShift, Departments, False, SiteGarviDex, UserSettings, InsertTimes, InsertTimesWeek2)
                Else
                    Call FillShiftFromRoster(ForDate, Shift, payUse, stfUse, StartDate, RosterShift, Departments, False, SiteGarviDex, UserSettings, Nothing, Nothing)
                End If
            Else
                Call PrepareTimesheetDayV2(ForDate, Shift, SiteCode, payUse, stfUse, StartDate, RosterShift, FirstDayOfNextClockFile, Departments, InsertTimes, InsertTimesWeek2, SiteGarviDex, SiteDepts, UserSettings)
            End If
        End If

        ' Runs after any of the fill branches, so the non-roster-hours role is applied to the
        ' splits those fills produced.
        Dim payGroups As List(Of ObsaTo.Core.Group) = payUse.Groups
        For iG As Integer = 0 To payGroups.Count - 1
            If payGroups(iG).OT.NonRosterHrs.Use Then
                ' Role lookup is done through modAPIPayGroupv2_0 by role name within the group. A
                ' result of -1 skips that group.
                Dim roleIndex As Integer = modAPIPayGroupv2_0.IndexOfRole(payUse, payGroups(iG).OT.NonRosterHrs.Role, payGroups(iG).Name)
                If roleIndex <> -1 AndAlso stfUse.PayGroup = payGroups(iG).Name Then
                    Dim Roles As New List(Of String)
                    For r As Integer = 0 To payUse.Roles.Count - 1
                        If payUse.Roles(r).IsWorked = False Then Roles.Add(payUse.Roles(r).Name)
                    Next
                    ' When there is no roster shift, an empty split list is passed along with the
                    ' names of roles that are not worked.
                    If RosterShift Is Nothing Then
                        Call ApplyRoleToUnworkedSplits(Shift, New APIIDList(Of Roster.Split), payUse.Roles(roleIndex).Name, Roles)
                    Else
                        Call ApplyRoleToUnworkedSplits(Shift, RosterShift.Splits, payUse.Roles(roleIndex).Name, Roles)
                    End If
                End If
            End If
        Next
    End Sub

End Module
End Namespace
