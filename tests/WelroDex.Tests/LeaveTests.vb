Imports ObsaTo
Imports WelroDex

''' <summary>Leave, availability and public holidays through the program's own classes.</summary>
Public Class LeaveTests

    Private Shared ReadOnly Monday As New Date(2025, 3, 3)

    Private Shared Function LeaveDay(code As String, d As Date, ParamArray splits As String()) As clsLeaveDates.clsLeaveDate
        ' Each split is "hh-hh type", added as the leave handler adds a day's paid splits.
        Dim shift As modSubmitted.clShiftStruct = Nothing
        For Each s In splits
            Dim p = s.Split(" "c), h = p(0).Split("-"c)
            Dim paid As New clSubmitted.clPaidSplit With {.Span = New clPeriod(New clTime(CInt(h(0)), 0), New clTime(CInt(h(1)), 0)), .RoleType = p(1)}
            If shift Is Nothing Then shift = New modSubmitted.clShiftStruct(paid) Else shift.AddMinutes(paid, False)
        Next
        Return New clsLeaveDates.clsLeaveDate(code, d, shift)
    End Function

    Private Shared Function Hols(d As Date, h1 As Integer, h2 As Integer) As Core.PubHols
        Dim ph As New Core.PubHols
        Dim parts As New Core.PubHolDayParts
        parts.Items.Add(New Core.Period With {.StartTime = New Core.Time(h1, 0), .EndTime = New Core.Time(h2, 0)})
        ph.Items(d) = parts
        Return ph
    End Function

    ' ---- tests ----

    ''' <summary>A rebooked day replaces the old one; the leave view sums a member's minutes for the dates, by leave type.</summary>
    <Fact>
    Public Sub LeaveCalendarRebooksADayAndSumsAMembersLeaveByType()
        Dim leave As New clsLeaveDates
        leave.addLeaveDate(LeaveDay("7", Monday, "9-17 Annual"))
        leave.addLeaveDate(LeaveDay("7", Monday, "9-13 Annual", "13-17 Sick"))
        leave.addLeaveDate(LeaveDay("7", Monday.AddDays(1), "9-12 Annual"))
        leave.addLeaveDate(LeaveDay("8", Monday, "9-17 Annual"))
        Assert.Equal(3, leave.Count)
        Assert.Equal(2, leave.getLeaveFromStaffAndDate("7", Monday, Monday.AddDays(6)).Count)
        Assert.Equal(420.0F, leave.getLeaveMinsbyStaffCode("7", Monday, Monday.AddDays(1), "Annual"))
        Assert.Equal(480.0F, leave.getLeaveMinsbyStaffCode("7", Monday, Monday, ""))
    End Sub

    ''' <summary>A day whose business hours run past midnight takes in the next day's public holiday from midnight.</summary>
    <Fact>
    Public Sub PublicHolidayOfTheNextDayCountsFromMidnightWhenTradingRunsLate()
        Dim gd As New Core.GarviDexSettings
        gd.BusinessHours.Span.StartTime = New Core.Time(6, 0)
        gd.BusinessHours.Span.EndTime = New Core.Time(27, 0)
        Dim parts = WelroDex.PubHolsUtilsv2_0.modAPIPubHolsv2_0.GetPHPartsForDay(Monday, Hols(Monday.AddDays(1), 0, 24), New Core.PubHols, False, gd)
        Assert.Equal(1, parts.Count)
        Assert.Equal({Monday.AddDays(1), Monday.AddDays(2)}, {parts(0).StartDate, parts(0).EndDate})
        gd.BusinessHours.Span.EndTime = New Core.Time(22, 0)
        Assert.Empty(WelroDex.PubHolsUtilsv2_0.modAPIPubHolsv2_0.GetPHPartsForDay(Monday, Hols(Monday.AddDays(1), 0, 24), New Core.PubHols, False, gd))
    End Sub

    ''' <summary>Availability edited in the program's form is saved as the API's item and read back unchanged.</summary>
    <Fact>
    Public Sub AvailabilityEntryRoundTripsThroughTheApiItem()
        _comodFiles.GarviDex = New clGarviDexSettings
        Dim e As New clAvailability.Entry With {.StartDate = Monday, .EndDate = Monday.AddDays(27), .FortnightlyCycle = True}
        e.rawDays(9).AvailabilityType = modEnums.enmAvailTypes.BETWEEN
        e.rawDays(9).Span = New clPeriod(9, 30, 15, 0)
        Dim item = WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertFromEntry(e)
        Dim back = WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertEntry(42, item)
        Assert.Equal("42", back.StaffCode)
        Assert.True(back.FortnightlyCycle)
        Assert.Equal(modEnums.enmAvailTypes.BETWEEN, back.rawDays(9).AvailabilityType)
        Assert.Equal({9, 30, 15, 0}, {back.rawDays(9).Span.StartTime.Hour, back.rawDays(9).Span.StartTime.Minute, back.rawDays(9).Span.EndTime.Hour, back.rawDays(9).Span.EndTime.Minute})
        Assert.Equal(modEnums.enmAvailTypes.ANY_TIME, back.rawDays(2).AvailabilityType)
    End Sub

    ''' <summary>A leave request's collisions list other staff on leave those days, not the requester's own leave.</summary>
    <Fact>
    Public Sub LeaveRequestCollisionsLeaveOutTheRequestersOwnLeave()
        _comodMain.gLeaveDates = New clsLeaveDates
        _comodMain.gLeaveDates.addLeaveDate(LeaveDay("7", Monday, "9-17 Annual"))
        _comodMain.gLeaveDates.addLeaveDate(LeaveDay("8", Monday.AddDays(1), "9-17 Annual"))
        For Each t In {GetType(frmCombinedLeaveUnavailability), GetType(frmLeave)}
            Dim frm = Runtime.Serialization.FormatterServices.GetUninitializedObject(t)
            GC.SuppressFinalize(frm)
            Dim hits = CType(Member(frm, "GetLeaveCollisions", Monday, Monday.AddDays(6), "7"), SortedList(Of String, List(Of Date)))
            Assert.Equal({"8"}, hits.Keys)
            Assert.Equal({Monday.AddDays(1)}, hits("8"))
        Next
    End Sub

    ''' <summary>Imported leave rows for one day each add their split once, however many the day already has.</summary>
    <Fact>
    Public Sub ImportedLeaveAddsEachSplitOfADayOnce()
        Dim import As New clImportLeave, leave As New Core.LeaveList
        For Each h In {9, 11, 14}
            import.AddLeaveEntry("7", Monday, Monday.AddHours(h), Monday.AddHours(h + 1), New Core.Time(6, 0), New Core.Time(22, 0), "Annual", "", leave)
        Next
        Assert.Equal({9, 11, 14}, leave.Items(0).Items(0).Splits.Select(Function(s) s.Span.StartTime.Hour))
    End Sub

    ''' <summary>An imported row that starts inside the day's earlier leave and runs past it is cut to start where that leave ends.</summary>
    <Fact>
    Public Sub ImportedLeaveOverlappingTheEndOfEarlierLeaveStartsWhereItEnds()
        Dim import As New clImportLeave, leave As New Core.LeaveList
        import.AddLeaveEntry("7", Monday, Monday.AddHours(9), Monday.AddHours(13), New Core.Time(6, 0), New Core.Time(22, 0), "Annual", "", leave)
        import.AddLeaveEntry("7", Monday, Monday.AddHours(11), Monday.AddHours(17), New Core.Time(6, 0), New Core.Time(22, 0), "Annual", "", leave)
        Dim split = leave.Items(0).Items(0).Splits(1)
        Assert.Equal({13, 17}, {split.Span.StartTime.Hour, split.Span.EndTime.Hour})
    End Sub

    ''' <summary>With no one staff member chosen, the department filter selects the staff of the ticked departments.</summary>
    <Fact>
    Public Sub DepartmentFilterSelectsTheStaffOfTheTickedDepartments()
        _comodFiles.Depts = New clDepartments With {.Use = True}
        Using frm As New frmCombinedLeaveUnavailability
            Dim depts = CType(Member(frm, "_departmentStaff"), SortedList(Of String, List(Of String)))
            depts.Add("Bar", New List(Of String) From {"7"})
            depts.Add("Kitchen", New List(Of String) From {"8"})
            Dim filter As New ucChkcombo
            filter.Add("Bar", False)
            filter.Add("Kitchen", False)
            filter.SetItemChecked(0, True)
            GetType(frmCombinedLeaveUnavailability).GetProperty("cmbDeptFilter", All).SetValue(frm, filter)
            Member(frm, "MakeFilteredStaffList")
            Assert.Equal({"7"}, CType(Member(frm, "SelectedStaff"), List(Of String)))
        End Using
    End Sub

    ''' <summary>Saving leave opened with no portal request, after the days of two requests were taken out, gives each request its own note; nothing is sent (changes to the server are off).</summary>
    <Fact>
    Public Sub SavingLeaveGivesEachRemovedRequestOnlyItsOwnNote()
        _comodMain.gLeaveDates = New clsLeaveDates
        Dim old As New clsLeaveDates
        For Each d In {LeaveDay("7", Monday, "9-17 Annual"), LeaveDay("8", Monday.AddDays(1), "9-17 Annual")}
            d.ReqId = If(d.getStaffCode = "7", 1, 2)
            _comodMain.gLeaveDates.addLeaveDate(d)
            old.addLeaveDate(d)
        Next
        Dim frm = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(frmLeaveSpecific))
        GC.SuppressFinalize(frm)
        For Each f In {"WeekendDates", "LeaveDates", "DeptCode", "PayGroupName"}
            GetType(frmLeaveSpecific).GetField(f, All).SetValue(frm, If(f = "WeekendDates", old, If(f = "LeaveDates", CObj(New clsLeaveDates), "")))
        Next
        Dim wasOff = Cloud.Session.modSession.DisableChangesToDataOnServer
        Cloud.Session.modSession.DisableChangesToDataOnServer = True
        Try
            Member(frm, "SaveInfo")
        Catch ex As Reflection.TargetInvocationException When ex.InnerException.StackTrace.Contains("SaveLeaveDates")
            ' The notes are made by then; the save that follows needs a shown form, which this one is not.
        Finally
            Cloud.Session.modSession.DisableChangesToDataOnServer = wasOff
        End Try
        ' The note for the last request: its own date stamp, not the first request's as well.
        Assert.True(Date.TryParse(CStr(Member(frm, "PayGroupName")), Nothing), CStr(Member(frm, "PayGroupName")))
    End Sub

    ' ---- rules ----

    ''' <summary>Timesheet accruals: the top-up comes once, at the start, and a year's weeks only after a year of work.</summary>
    <Fact>
    Public Sub LeaveAccruesOnlyForTheStartAndForAYearWorked()
        Dim ts As New clSubmitted
        Dim topUp As New clGroups.clAccrual With {.Basis = modEnums.enmAccrualBasis.top_up_days_each_year_worked, .Minutes = 2280}
        Assert.Empty(ts.GetAPIAccrualInfo("7", True, New Date(2020, 6, 10), Core.State.NSW, 38, Nothing, "Casual", topUp, Monday, Monday.AddDays(13), False))
        Dim weeks As New clGroups.clAccrual With {.Basis = modEnums.enmAccrualBasis.state_based_accrue_weeks_per_year_worked}
        weeks.StateWeeks(Core.State.NSW) = 4
        Assert.Empty(ts.GetAPIAccrualInfo("7", True, Monday.AddDays(2), Core.State.NSW, 38, Nothing, "Casual", weeks, Monday, Monday.AddDays(13), False))
    End Sub

    ''' <summary>A local holiday counts as a public holiday; a public one stands without the local list.</summary>
    <Fact>
    Public Sub LocalHolidayIsAPublicHolidayToo()
        Assert.True(WelroDex.PubHolsUtilsv2_0.modAPIPubHolsv2_0.IsPubHol(New Core.PubHols, Hols(Monday, 0, 24), Monday))
        Assert.True(WelroDex.PubHolsUtilsv2_0.modAPIPubHolsv2_0.IsPubHol(Hols(Monday, 0, 24), Nothing, Monday))
        Assert.False(WelroDex.PubHolsUtilsv2_0.modAPIPubHolsv2_0.IsPubHol(Hols(Monday, 0, 24), New Core.PubHols, Monday.AddDays(1)))
    End Sub

    ''' <summary>Leave dated the day before the calendar's first day has no column; the days after it are still counted.</summary>
    <Fact>
    Public Sub LeaveCalendarCountsPastLeaveDatedTheDayBeforeItsStart()
        _comodMain.gLeaveDates = New clsLeaveDates
        _comodMain.gLeaveDates.addLeaveDate(LeaveDay("7", Monday.AddDays(-1), "9-17 Annual"))
        _comodMain.gLeaveDates.addLeaveDate(LeaveDay("8", Monday.AddDays(2), "9-17 Annual"))
        GetType(clStaff).Assembly.GetType("App.RosterHelpers").GetField("CurrentStaff").SetValue(Nothing, New clStaff)
        Dim frm = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(frmLeave)), frmLeave)
        GC.SuppressFinalize(frm)
        frm._calMain = New uctCalendar With {._StartDate = Monday}
        GetType(frmLeave).GetProperty("chkIncludeUnavailability", All).SetValue(frm, New Windows.Forms.CheckBox)
        Member(frm, "BuildDayLeaveLists")
        Assert.Equal({0, 0, 1, 0}, CType(Member(frm, "DayLeaveCounts"), Integer()).Take(4))
    End Sub

End Class
