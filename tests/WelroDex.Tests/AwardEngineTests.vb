Imports ObsaTo
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0

''' <summary>
''' The award and timesheet engine as the end of day and the payroll join it: a day filled from the
''' roster or the clock times (UpdateDay, with the pay group, settings and site settings converted
''' as the program converts them), then the collated rows the Interpreter builds from a timesheet.
''' Columns: 0 Ord, 1 OT15, 2 OT20, 3 Crit, 4 SatOT, 5 PHOT. The group pays all worked time to Ord
''' and marks time past 480 minutes in a shift as overtime; the standard allocation pays the first
''' 120 overtime minutes to OT15 and the rest to OT20.
''' </summary>
Public Class AwardEngineTests

    Private Shared ReadOnly Monday As New Date(2025, 3, 3)
    Private Const Ord = 0, OT15 = 1, OT20 = 2, Crit = 3, SatOT = 4, PHOT = 5

    Private Shared Function At(day As Integer, h As Integer, m As Integer) As Date
        Return Monday.AddDays(day).AddHours(h).AddMinutes(m)
    End Function

    Private Shared Function Staff(code As String) As Core.StaffListItem
        Dim s As New Core.StaffListItem With {.PayGroup = "Casual", .BaseHourlyRate = 30}
        ' The code is otherwise only set by the API's data.
        GetType(Core.StaffListItem).GetField("msCode", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(s, code)
        Return s
    End Function

    Private Shared Function StaffList(ParamArray codes As String()) As Core.StaffList
        Dim l As New Core.StaffList
        For Each c In codes
            l.Items.Add(Staff(c))
        Next
        Return l
    End Function

    Private Shared Function PayGroups() As Core.PayGroups
        Dim pgs As New Core.PayGroups
        For Each c In {"Ord", "OT15", "OT20", "Crit", "SatOT", "PHOT"}
            pgs.Current.Columns.Add(New Core.PayGroup.Column With {.Name = c, .Mult = 1})
        Next
        Dim g As New Core.Group With {.Name = "Casual"}
        g.Rules.Add(New Core.Rule With {.TimeType = Core.ApplicTimeType.ALL_DAY, .Col = "Ord"})
        g.OT.Use = True
        g.OT.Rules.Add(New Core.OTRule With {.AfterMins = 480})
        g.OT.Alloc.Standard = New Core.AllocDay With {.Use = True, .Col = "OT15", .AftMins = 120, .ColAftMins = "OT20"}
        pgs.Current.Groups.Add(g)
        Return pgs
    End Function

    Private Shared Function WrapsMidnight() As Core.GarviDexSettings
        Dim gd As New Core.GarviDexSettings
        gd.BusinessHours.Span.StartTime = New Core.Time(6, 0)
        gd.BusinessHours.Span.EndTime = New Core.Time(30, 0)
        Return gd
    End Function

    ''' <summary>End of day: fills Monday of a new weekly timesheet for the staff.</summary>
    Private Shared Function FillMonday(us As Core.UserSettings, roster As Core.Roster, clocks As clClockTimes, staff As Core.StaffList) As Core.Timesheet
        Dim gd As New Core.GarviDexSettings
        Dim ts As Core.Timesheet = Nothing
        WelroDex.TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(ts, "SITE", staff, New List(Of String), Monday, 0, roster, clocks, Nothing, True, False, clocks.Days(0),
            WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.ConvertToOldGarviDexFormat(gd, us.Departments),
            WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(us),
            WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupsFormat(PayGroups()).GetPayGroupAt(Monday))
        Return ts
    End Function

    ''' <summary>A timesheet holding one shift of staff "1" for each (start, end) pair.</summary>
    Private Shared Function Sheet(gd As Core.GarviDexSettings, ParamArray times As Date()) As Core.Timesheet
        Dim ts As New Core.Timesheet(Monday, Monday.AddDays(If(gd.FortnightlyTimesheet, 13, 6)))
        For i = 0 To times.Length - 1 Step 2
            Dim sh As New Core.Timesheet.Shift With {.StaffCode = "1"}
            sh.Splits.Add(New Core.Timesheet.Split With {.StartTime = times(i), .EndTime = times(i + 1)})
            ts.Days(times(i).Date).Shifts.Add(sh)
        Next
        Return ts
    End Function

    ''' <summary>Payroll: the collated row of staff "1", pay minutes and dollars filled out; before holds the rows of the fortnight before.</summary>
    Private Shared Function Collate(pgs As Core.PayGroups, gd As Core.GarviDexSettings, ts As Core.Timesheet, Optional before As modAPIAwardv2_0.EightFourTwoWeekBaseTS = Nothing) As CollatedTimesheetRow
        Dim interp As New modAPIAwardv2_0.Interpreter(ts, gd, New Core.UserSettings, pgs, New Core.CustomisedAward, New Core.PayDetails, New Core.PubHols, New Core.PubHols, False)
        Return interp.AllocateAllPaidShiftsToPayMinutes(Nothing, "SITE", StaffList("1"), Monday, True, Nothing, Nothing, before, False,
                                                        Not gd.FortnightlyTimesheet, New Core.CustomisedAward, False, True, True)("1")
    End Function

    Private Shared Function Mins(row As CollatedTimesheetRow, col As Integer, Optional day As Integer = -1) As Single
        Return If(day = -1, row.GetSplitColumnMinutes(col), row.GetSplitColumnMinutes(col, day))
    End Function

    ' ---- tests ----

    <Fact>
    Public Sub EndOfDayFillsTheDayFromTheRosterForCurrentStaff()
        Dim staff = StaffList("1", "2")
        staff.Items(1).TerminationDate.Set = True
        staff.Items(1).TerminationDate.Value = Monday.AddDays(-1)
        Dim roster As New Core.Roster(Monday, Monday.AddDays(6))
        For Each code In {"1", "2"}
            Dim rs As New Core.Roster.Shift With {.StaffCode = code}
            rs.Splits.Add(New Core.Roster.Split With {.StartTime = At(0, 8, 0), .EndTime = At(0, 12, 0), .Department = "Shop"})
            rs.Splits.Add(New Core.Roster.Split With {.StartTime = At(0, 12, 30), .EndTime = At(0, 17, 0), .Department = "Bar"})
            roster.Days(Monday).Shifts.Add(rs)
        Next

        Dim day = FillMonday(New Core.UserSettings, roster, New clClockTimes, staff).Days(Monday)

        Assert.Equal(1, day.Shifts.Count)
        Assert.Equal("1", day.Shifts(0).StaffCode)
        Dim splits = day.Shifts(0).Splits
        Assert.Equal(2, splits.Count)
        Assert.Equal({At(0, 8, 0), At(0, 12, 0), At(0, 12, 30), At(0, 17, 0)}, {splits(0).StartTime, splits(0).EndTime, splits(1).StartTime, splits(1).EndTime})
        Assert.Equal({"Shop", "Bar"}, {splits(0).Department, splits(1).Department})
    End Sub

    <Fact>
    Public Sub PayrollRowsPayTheWeekPastItsLimitAsOvertime()
        Dim pgs = PayGroups()
        pgs.Current.Groups(0).OT.Rules.Clear()
        pgs.Current.Groups(0).OT.AftMinsWk = 2280
        Dim gd As New Core.GarviDexSettings
        Dim times As New List(Of Date)
        For d = 0 To 4
            times.AddRange({At(d, 8, 0), At(d, 16, 30)})
        Next

        Dim row = Collate(pgs, gd, Sheet(gd, times.ToArray))

        ' 5 x 510 = 2550 minutes against 2280: the last 270 of Friday are overtime.
        Assert.Equal(2280, Mins(row, Ord))
        Assert.Equal(240, Mins(row, Ord, 4))
        Assert.Equal({120.0F, 150.0F}, {Mins(row, OT15, 4), Mins(row, OT20, 4)})

        ' Counted from Thursday (CalcOTFromDayIndex 3): Monday to Wednesday count on from the last
        ' four days of the fortnight before (1200 minutes; its day 9 is not one of them), so the
        ' last 450 of Wednesday are overtime and Thursday starts a new count.
        pgs.Current.Groups(0).OT.CalcOTFromDayIndex = 3
        Dim fn As New Core.GarviDexSettings With {.FortnightlyTimesheet = True}
        Dim before As New modAPIAwardv2_0.EightFourTwoWeekBaseTS
        before.TwoWeekTS("1") = Collate(pgs, fn, Sheet(fn, At(9, 8, 0), At(9, 18, 0), At(11, 8, 0), At(11, 20, 0), At(13, 8, 0), At(13, 16, 0)))
        row = Collate(pgs, gd, Sheet(gd, times.ToArray), before)
        Assert.Equal({510.0F, 510.0F, 60.0F, 510.0F}, {Mins(row, Ord, 0), Mins(row, Ord, 1), Mins(row, Ord, 2), Mins(row, Ord, 3)})
    End Sub

    <Fact>
    Public Sub PayRateTotalsFollowTheColumnMultipliers()
        Dim pgs = PayGroups()
        pgs.Current.Columns(OT15).Mult = 1.5
        pgs.Current.Columns(OT20).Mult = 2
        Dim gd As New Core.GarviDexSettings
        Dim ts = Sheet(gd, At(0, 8, 0), At(0, 19, 0))

        Dim row = Collate(pgs, gd, ts)

        ' $30 an hour: 8 h ordinary, 2 h at 1.5, 1 h at 2.
        Dim wages = {Ord, OT15, OT20}.Select(Function(c) row.GetColumnWage(c, True, ts.PayGroups.Columns, New Core.CustomisedAward)).ToArray
        Assert.Equal({240.0F, 90.0F, 60.0F}, wages)
    End Sub

    ' ---- the rules ----

    ''' <summary>A split running past midnight gets the overtime of a window that ends before midnight (the timesheet's own day).</summary>
    <Fact>
    Public Sub OvertimeOfAWindowEndingBeforeMidnightIsKeptInASplitRunningPastIt()
        Dim day As New clSubmitted.clDay
        day.PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(New clTime(20, 0), New clTime(26, 0))))
        Dim beforeTrim As Integer = 0

        Dim ot = day.MarkSplitsOT(True, True, modEnums.enmApplicTimeTypes.BETWEEN, New clPeriod(New clTime(18, 0), New clTime(22, 0)), -1, Nothing, Nothing, beforeTrim, 0,
                                  False, Nothing, modEnums.enmBreakdownFlag.ALL_SPLITS, True, False, False, False)

        Assert.Equal(120, ot)
        Assert.Equal(120, day.PaidSplits.Where(Function(s) s.IsOT).Sum(Function(s) s.Span.Minutes))
    End Sub

    ''' <summary>A roster split over the start of a worked piece leaves only the piece's tail to fill.</summary>
    <Fact>
    Public Sub ARosterSplitOverlappingTheStartOfAWorkedPieceLeavesItsTail()
        Dim worked As New Core.Timesheet.Split With {.StartTime = At(0, 9, 0), .EndTime = At(0, 17, 0)}
        Dim rostered As New Core.APIIDList(Of Core.Roster.Split)
        rostered.Add(New Core.Roster.Split With {.StartTime = At(0, 8, 0), .EndTime = At(0, 10, 0)})

        Dim left = CType(Run("WelroDex.TimesheetUtilsv2_0.modAPITimesheetFillv2_0", "SubtractRosterSplits", worked, rostered), List(Of Core.Timesheet.Split))

        Assert.Equal({At(0, 10, 0), At(0, 17, 0)}, {left.Single.StartTime, left.Single.EndTime})
    End Sub

    <Fact>
    Public Sub StandardOvertimePastAftMinsGoesToTheNextColumnAndCountsPerDay()
        Dim gd As New Core.GarviDexSettings
        Dim row = Collate(PayGroups(), gd, Sheet(gd, At(0, 8, 0), At(0, 19, 0), At(1, 8, 0), At(1, 19, 0)))

        For d = 0 To 1
            Assert.Equal({480.0F, 120.0F, 60.0F}, {Mins(row, Ord, d), Mins(row, OT15, d), Mins(row, OT20, d)})
        Next
    End Sub

    <Fact>
    Public Sub PerWeekOvertimeCountCarriesAcrossDaysAndResetsInWeekTwo()
        Dim pgs = PayGroups()
        pgs.Current.Groups(0).OT.Alloc.PerWeek = True
        pgs.Current.Groups(0).OT.Alloc.Standard.AftMins = 180
        Dim gd As New Core.GarviDexSettings With {.FortnightlyTimesheet = True}

        Dim row = Collate(pgs, gd, Sheet(gd, At(0, 8, 0), At(0, 18, 0), At(1, 8, 0), At(1, 18, 0), At(7, 8, 0), At(7, 18, 0)))

        ' 120 overtime minutes a day: Monday's 120 and Tuesday's first 60 fill the 180, the second
        ' Monday starts a new week.
        Assert.Equal({120.0F, 0.0F}, {Mins(row, OT15, 0), Mins(row, OT20, 0)})
        Assert.Equal({60.0F, 60.0F}, {Mins(row, OT15, 1), Mins(row, OT20, 1)})
        Assert.Equal({120.0F, 0.0F}, {Mins(row, OT15, 7), Mins(row, OT20, 7)})
    End Sub

    <Fact>
    Public Sub OvertimeAfterTheCriticalTimeOfDayGoesToItsColumn()
        Dim pgs = PayGroups()
        With pgs.Current.Groups(0).OT.Alloc.Standard
            .AftMins = 60
            .UseCritTime = True
            .CritTime = New Core.Time(18, 0)
            .ColAftCritTime = "Crit"
        End With
        Dim gd As New Core.GarviDexSettings

        Dim row = Collate(pgs, gd, Sheet(gd, At(0, 8, 0), At(0, 20, 0)))

        ' Overtime 16:00-20:00: 60 minutes to OT15, the rest before 18:00 to OT20, after it to Crit.
        Assert.Equal({60.0F, 60.0F, 120.0F}, {Mins(row, OT15), Mins(row, OT20), Mins(row, Crit)})
    End Sub

    <Fact>
    Public Sub OvertimePastMidnightTakesTheNextDaysSettingWhenBusinessHoursWrap()
        Dim pgs = PayGroups()
        pgs.Current.Groups(0).OT.Alloc.Standard.AftMins = -1
        pgs.Current.Groups(0).OT.Alloc.Sat = New Core.AllocDay With {.Use = True, .Col = "SatOT"}
        Dim gd = WrapsMidnight()

        Dim row = Collate(pgs, gd, Sheet(gd, At(4, 15, 0), At(5, 1, 0)))

        ' Friday 15:00 to Saturday 01:00: overtime 23:00-01:00 splits at midnight.
        Assert.Equal({480.0F, 60.0F, 60.0F}, {Mins(row, Ord), Mins(row, OT15), Mins(row, SatOT)})
    End Sub

    <Fact>
    Public Sub WithoutWrapTheMajorityDayDecidesTheWholeOvertimeSplit()
        Dim pgs = PayGroups()
        pgs.Current.UseMajorityDayForPenalties = True
        pgs.Current.Groups(0).OT.Alloc.Standard.AftMins = -1
        pgs.Current.Groups(0).OT.Alloc.Sat = New Core.AllocDay With {.Use = True, .Col = "SatOT"}
        Dim gd As New Core.GarviDexSettings

        Dim row = Collate(pgs, gd, Sheet(gd, At(4, 22, 0), At(5, 8, 0)))

        ' Friday 22:00 to Saturday 08:00 lies mostly on Saturday.
        Assert.Equal({0.0F, 120.0F}, {Mins(row, OT15), Mins(row, SatOT)})
    End Sub

    <Fact>
    Public Sub PublicHolidayTimeAfterMidnightIsPaidInThePublicHolidayColumn()
        Dim pgs = PayGroups()
        pgs.Current.Groups(0).OT.PHRules.AfterMins = 0
        pgs.Current.Groups(0).OT.Alloc.PH = New Core.AllocDay With {.Use = True, .Col = "PHOT"}
        Dim gd = WrapsMidnight()
        Dim hols As New Core.PubHols
        hols.Items(At(2, 0, 0)) = New Core.PubHolDayParts
        hols.Items(At(2, 0, 0)).Items.Add(New Core.Period With {.StartTime = New Core.Time(0, 0), .EndTime = New Core.Time(24, 0)})
        Dim ts = Sheet(gd, At(1, 20, 0), At(2, 4, 0))
        For d = 0 To 13
            ts.Days(At(d, 0, 0)).PHParts = WelroDex.PubHolsUtilsv2_0.modAPIPubHolsv2_0.GetPHPartsForDay(At(d, 0, 0), hols, New Core.PubHols, True, gd)
        Next

        Dim row = Collate(pgs, gd, ts)

        ' Tuesday 20:00 to Wednesday 04:00, Wednesday a holiday whose every minute is overtime.
        Assert.Equal({240.0F, 240.0F}, {Mins(row, Ord), Mins(row, PHOT)})
    End Sub

    <Fact>
    Public Sub ClockTimesRoundToTheIncrementUnlessWithinTheTolerance()
        Dim us As New Core.UserSettings
        us.Time.DefaultPays.Method = Core.DefaultPayByMethod.CLOCK_TIMES
        us.AutoAdjustMins = 15
        us.Time.DefaultPays.ClockInToler = 5
        us.Time.DefaultPays.ClockOutToler = 0
        Dim clocks As New clClockTimes
        clocks.Days(0).ClockStaffMember("1", New clTime(8, 5), True, 0)
        clocks.Days(0).ClockStaffMember("1", New clTime(17, 8), False, 0)

        Dim split = FillMonday(us, New Core.Roster(Monday, Monday.AddDays(6)), clocks, StaffList("1")).Days(Monday).Shifts(0).Splits.Cast(Of Core.Timesheet.Split).Single

        ' 08:05 rounds back to 08:00, 5 minutes early and within the tolerance; 17:08 would round
        ' on to 17:15, past a tolerance of 0, so it goes back to 17:00.
        Assert.Equal({At(0, 8, 0), At(0, 17, 0)}, {split.StartTime, split.EndTime})
    End Sub
End Class
