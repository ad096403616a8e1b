Imports System.Drawing
Imports System.Reflection
Imports ObsaTo
Imports WelroDex

''' <summary>
''' Roster, alert, timesheet and clock jobs through the program's own
''' calculations, forms and API modules. Many are Friend (modules without Public), so they are
''' reached by reflection on the program's assembly.
''' </summary>
Public Class RosterTests
    Implements IDisposable

    Private Shared ReadOnly Monday As New Date(2025, 3, 3)

    Private ReadOnly mCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = mCulture
    End Sub

    Private Shared Function Make(typeName As String, ParamArray args As Object()) As Object
        Return Activator.CreateInstance(GetType(clStaff).Assembly.GetType(typeName, True), All, Nothing, args, Nothing)
    End Function

    Private Shared Function Split(day As Integer, h1 As Double, h2 As Double, Optional dept As String = "Shop", Optional role As String = "") As Core.Roster.Split
        Return New Core.Roster.Split With {.StartTime = Monday.AddDays(day).AddHours(h1), .EndTime = Monday.AddDays(day).AddHours(h2), .Department = dept, .Role = role}
    End Function

    Private Shared Function Day(ParamArray shifts As Core.Roster.Shift()) As Core.Roster.Day
        Dim d As New Core.Roster.Day
        For Each s In shifts
            d.Shifts.Add(s)
        Next
        Return d
    End Function

    Private Shared Function Shift(code As String, ParamArray splits As Core.Roster.Split()) As Core.Roster.Shift
        Dim s As New Core.Roster.Shift With {.StaffCode = code}
        For Each p In splits
            s.Splits.Add(p)
        Next
        Return s
    End Function

    Private Const Calc = "Rostering.Calculations.RosterCalculations2"

    ''' <summary>Pay group "Casual" paying all time to Ord (OT15 unused), set as the site's groups.</summary>
    Private Shared Function CasualPay() As Core.PayGroups
        Dim pgs As New Core.PayGroups
        For Each c In {"Ord", "OT15"}
            pgs.Current.Columns.Add(New Core.PayGroup.Column With {.Name = c, .Mult = 1})
        Next
        Dim g As New Core.Group With {.Name = "Casual"}
        g.Rules.Add(New Core.Rule With {.TimeType = Core.ApplicTimeType.ALL_DAY, .Col = "Ord"})
        pgs.Current.Groups.Add(g)
        _comodFiles.Groups = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupsFormat(pgs)
        Dim staff As New clStaff
        staff.Add(New clStaff.Entry With {.Code = "1", .FirstName = "Ann", .Surname = "Lee", .PayGroup = "Casual"})
        GetType(clStaff).Assembly.GetType("App.RosterHelpers").GetField("CurrentStaff").SetValue(Nothing, staff)
        Return pgs
    End Function

    ''' <summary>Globals the dialogs read, as the program's start leaves them.</summary>
    Private Shared Sub Settings()
        ' The program's dates are written and read back day-first, as on the sites' machines.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-AU")
        _comodFiles.GarviDex = New clGarviDexSettings
        _comodFiles.SiteSettings = New clSiteSettings
        _comodFiles.LocOpts = New clLocOpts
        _comodFiles.AppCredentials = New clLocation With {.LocationName = "Back office"}
        _comodFiles.Depts = New clDepartments
    End Sub

    ' ---- tests ----

    ''' <summary>The staff column of the week editor (uctRosterAPIv2_0) sums a member's shifts, less breaks.</summary>
    <Fact>
    Public Sub WeekEditorStaffHoursTakeABreakOffEachLongSplit()
        Dim d = Day(Shift("7", Split(0, 8, 14), Split(0, 15, 18)), Shift("8", Split(0, 8, 17)), Shift("7", Split(0, 19, 21)))
        ' 360 - 30 (longer than 300), 180, 120: another member's shift is left out.
        Assert.Equal(630L, Run(Calc, "MinutesRosteredForNamedStaff", d, "7", New List(Of String), True, 300, 30))
        Assert.Equal(0L, Run(Calc, "MinutesRosteredForNamedStaff", d, "", New List(Of String), True, 300, 30))
    End Sub

    ''' <summary>The sales/budget view's rostered hours of a department count only the roles worked hours count.</summary>
    <Fact>
    Public Sub BudgetHoursOfADepartmentCountOnlyCountedRoles()
        Dim d = Day(Shift("1", Split(0, 8, 12, "Shop", "Sales"), Split(0, 12, 14, "Shop", "Trainee")), Shift("2", Split(0, 9, 10, "Shop"), Split(0, 9, 17, "Bar", "Sales")))
        Assert.Equal(300L, Run(Calc, "TotalMinutesForRoleAndDepartment", d, "Shop", New List(Of String) From {"Sales"}, False, 0, 0))
        Assert.Equal(750L, Run(Calc, "TotalMinutesForRoleAndDepartment", d, "", New List(Of String) From {"Sales"}, True, 300, 30))
    End Sub

    ''' <summary>Coverage counts the hours rostered within each hour of the day.</summary>
    <Fact>
    Public Sub CoverageCountsTheRosteredPartOfAnHour()
        Dim d = Day(Shift("1", Split(0, 8.5, 12)), Shift("2", Split(0, 9.25, 9.75)), Shift("3", Split(0, 7, 17, "Bar")))
        Assert.Equal(1.5F, Run(Calc, "OverlapHoursForRoleAndDepartment", d, Monday.AddHours(9), "Shop", New List(Of String)))
        Assert.Equal(0.5F, Run(Calc, "OverlapHoursForRoleAndDepartment", d, Monday.AddHours(8), "Shop", New List(Of String)))
    End Sub

    ''' <summary>The create wizard suggests the week after the last roster and takes it as the new roster's start.</summary>
    <Fact>
    Public Sub CreateRosterWizardStartsTheWeekAfterTheLastRoster()
        Settings()
        Using f As Form = CType(Make("RosterDialogs.CreateRosterForm", New List(Of String) From {Monday.ToShortDateString}, New List(Of String), False), Form)
            Assert.Equal(Monday.AddDays(7), CType(Member(f, "calStartDate"), MonthCalendar).SelectionStart.Date)
            Member(f, "btnNext_Click")
            Assert.True(CType(Member(f, "btnCreate"), Button).Enabled)
            Assert.Equal(Monday.AddDays(7), CDate(GetType(clStaff).Assembly.GetType("App.RosterHelpers").GetField("RosterDate").GetValue(Nothing)).Date)
        End Using
    End Sub

    ''' <summary>A new template named too long for a file name is refused with a message, and the wizard stays on its first step.</summary>
    <Fact>
    Public Sub CreateRosterWizardRefusesATemplateNameTooLongForAFile()
        Settings()
        Cloud.Session.modSession.Username = "harbourcafe"
        Using f As Form = CType(Make("RosterDialogs.CreateRosterForm", New List(Of String), New List(Of String), True), Form)
            CType(Member(f, "txtTemplate"), TextBox).Text = New String("w"c, 300)
            ' The message box is modal: a timer reads it and closes it.
            Dim shown As New List(Of String)
            Using closer As New Timer With {.Interval = 100}
                AddHandler closer.Tick, Sub()
                                            For Each box In Application.OpenForms.Cast(Of Form).Where(Function(o) o IsNot f AndAlso o.Modal).ToList
                                                shown.Add(box.Text)
                                                box.Close()
                                            Next
                                        End Sub
                closer.Start()
                Member(f, "btnNext_Click")
            End Using
            Assert.Single(shown)
            Assert.False(CType(Member(f, "btnCreate"), Button).Enabled)
        End Using
    End Sub

    ''' <summary>A template saved to the vendor API (the stand-in) is read back by name with its shifts.</summary>
    <Fact>
    Public Sub TemplateIsSavedAndReadBackByNameFromTheApi()
        WithApi(Sub(api)
                    Dim tpl As New Core.Roster(Monday, Monday.AddDays(6))
                    tpl.Days(Monday.AddDays(2)).Shifts.Add(Shift("1", Split(2, 9, 17)))
                    Const T = "WelroDex.RosterUtilsv2_0._Template.modAPITemplate"
                    Dim w As Object() = {api, New Core.GarviDexSettings, New Core.UserSettings, New Core.StaffList, New Core.PayGroups, "", "harbourcafe", "Summer", Nothing, tpl, ""}
                    Assert.True(CBool(Run(T, "Write", w)), CStr(w(10)))
                    Dim r As Object() = {api, "harbourcafe", Monday, Monday.AddDays(6), "Summer", New Core.GarviDexSettings, New Core.UserSettings, New Core.StaffList, New Core.PayGroups, New Core.PubHols, New Core.PubHols, Nothing, Nothing, "", False}
                    Assert.True(CBool(Run(T, "Read", r)), CStr(r(13)))
                    Assert.Equal(Monday.AddDays(2).AddHours(17), CType(r(12), Core.Roster).Days(Monday.AddDays(2)).Shifts(0).Splits(0).EndTime)
                End Sub)
    End Sub

    ''' <summary>End of day marks a worked shift whose paid minutes differ from the rostered ones (rostered less the break).</summary>
    <Fact>
    Public Sub EndOfDayComparesPaidMinutesWithRosteredLessBreak()
        Dim rostered = Shift("1", Split(0, 8, 14))
        Dim worked As New Core.Timesheet.Shift With {.StaffCode = "1"}
        worked.Splits.Add(New Core.Timesheet.Split With {.StartTime = Monday.AddHours(8), .EndTime = Monday.AddHours(13.5), .Department = "Shop"})
        worked.Splits.Add(New Core.Timesheet.Split With {.StartTime = Monday.AddHours(14), .EndTime = Monday.AddHours(15), .Department = "Bar"})
        Dim shop = New List(Of String) From {"Shop"}
        Assert.Equal(330, WelroDex.TimesheetUtilsv2_0._Shift.modAPIShift.GetPaidSplitMinutesForDepartment(worked, shop, True))
        Assert.Equal(330, WelroDex.RosterUtilsv2_0._Shift.modAPIShift.MinutesRostered(rostered, shop, New List(Of String), True, 300, 30))
        ' An empty role list counts splits of every role.
        Dim sales = Shift("1", Split(0, 8, 14, "Shop", "Sales"))
        Assert.Equal(330, WelroDex.RosterUtilsv2_0._Shift.modAPIShift.MinutesRostered(sales, "Shop", New List(Of String), True, 300, 30))
        Assert.Equal(330, WelroDex.RosterUtilsv2_0._Shift.modAPIShift.MinutesRostered(sales, shop, New List(Of String), True, 300, 30))
    End Sub

    ''' <summary>An adjustment typed against a column the member's pay group uses is kept on the timesheet.</summary>
    <Fact>
    Public Sub AdjustmentOfAUsedColumnIsKeptOnTheTimesheet()
        Settings()
        Dim pgs = CasualPay()
        _comodFiles.StaffAPI = New Core.StaffList
        Dim ts As New Core.Timesheet(Monday, Monday.AddDays(6)) With {.PayGroups = pgs.Current}
        Dim sh As New Core.Timesheet.Shift With {.StaffCode = "1"}
        sh.Splits.Add(New Core.Timesheet.Split With {.StartTime = Monday.AddHours(8), .EndTime = Monday.AddHours(12)})
        ts.Days(Monday).Shifts.Add(sh)

        Using f As New frmAdjustments_API(ts, Monday)
            Dim grid = CType(Member(f, "grdAdjust"), DataGridView)
            Assert.Equal(1, grid.Rows.Count)
            Assert.True(grid.Rows(0).Cells(1).ReadOnly)
            grid.Rows(0).Cells(0).Value = "1.5"
            Member(f, "btnOK_Click")
            Assert.False(f.retCancelled)
        End Using
        Assert.Equal(1.5F, WelroDex.TimesheetUtilsv2_0._Adjustment.modAPIAdjustment.Hours(ts.Adjustments("1"), 0))
    End Sub

    ''' <summary>A clock-out after midnight is edited as 25:30 of its day and saved back as the next day's 01:30.</summary>
    <Fact>
    Public Sub ClockTimeAfterMidnightKeepsItsDayThroughTheEditor()
        Dim api As New Core.ClockTimes.ClockTime With {.Time = Monday.AddDays(1).AddHours(1.5), .GPSxTimes100000 = -3781234, .Department = "Bar", .LocID = 4}
        Dim edited = Run("ClockTimeMapping.ClockMapper", "ToRosterClock", api, Monday)
        Assert.Equal(1530, CType(edited, clClockTimes.clClock).Time.MinutesSinceMidnight)
        Dim back = CType(Run("ClockTimeMapping.ClockMapper", "ToClockTime", edited, Monday), Core.ClockTimes.ClockTime)
        Assert.Equal({api.Time, api.GPSxTimes100000, api.LocID}, {CObj(back.Time), CObj(back.GPSxTimes100000), CObj(back.LocID)})
    End Sub

    ''' <summary>The clock-on CSV merge lists the CSV files of the folder and previews the ticked ones joined.</summary>
    <Fact>
    Public Sub ClockOnCsvMergePreviewsTheTickedFilesJoined()
        Settings()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, "clockcsv-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            IO.File.WriteAllText(IO.Path.Combine(dir, "Week 1 export.csv"), "1,08:00" & vbCrLf)
            IO.File.WriteAllText(IO.Path.Combine(dir, "Week 2 export.csv"), "2,09:00" & vbCrLf)
            IO.File.WriteAllText(IO.Path.Combine(dir, "notes.txt"), "x")
            Using f As New frmCombineTaldeTecCSV(dir)
                f.Loadfiles()
                Dim grid = CType(Member(f, "grdFiles"), C1.Win.C1FlexGrid.C1FlexGrid)
                Assert.Equal(3, grid.Rows.Count)
                Assert.Equal(2, f.TimesheetFiles.Count)
                grid.Rows(1)("Select") = True
                grid.Rows(2)("Select") = True
                Member(f, "grdFiles_AfterEdit", Nothing, Nothing)
                Assert.Equal("1,08:00" & vbLf & "2,09:00" & vbLf, CType(Member(f, "txtResult"), TextBox).Text.Replace(vbCr, ""))
                Assert.True(CType(Member(f, "btnMerge"), Button).Enabled)
            End Using
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' Resequencing imported clock times (clAddClockTimes, two weeks loaded, business hours
    ''' 06:00 to 07:00 next day, the default shift limit) moves a shift's clock-out after midnight
    ''' back to its clock-in's day, in the middle of a week.
    ''' </summary>
    <Fact>
    Public Sub ImportedClockOutAfterMidnightJoinsItsShiftOnTheDayBefore()
        Dim adder As New clAddClockTimes(0, New Core.Time(6, 0), New Core.Time(31, 0), 0, False, New Core.Time(5, 0))
        Dim weeks As New List(Of clAddClockTimes.ClockDetails)
        For w = 0 To 1
            Dim start = Monday.AddDays(7 * w)
            weeks.Add(New clAddClockTimes.ClockDetails(start, New Core.ClockTimes(start, start.AddDays(6)), New Core.ClockTimes(start, start.AddDays(6))))
        Next
        Dim days = weeks(0).API_ClockTimesToChange.Days
        For Each t In {Monday.AddDays(1).AddHours(22), Monday.AddDays(2).AddHours(2)}
            Dim e As New Core.ClockTimes.Entry With {.StaffId = 1}
            e.Times.Add(New Core.ClockTimes.ClockTime With {.Time = t, .IsClockIn = True})
            days(t.Date).Entries.Add(e)
        Next

        Member(adder, "ResequenceInsAndOutsAcrossDays", weeks, "1")

        Assert.Equal(1, days(Monday.AddDays(1)).Entries.Count)
        Dim tuesday = days(Monday.AddDays(1)).Entries(0).Times
        Assert.Equal(2, tuesday.Count)
        Assert.Equal({Monday.AddDays(1).AddHours(22), Monday.AddDays(2).AddHours(2)}, {tuesday(0).Time, tuesday(1).Time})
        Assert.Equal({True, False}, {tuesday(0).IsClockIn, tuesday(1).IsClockIn})
        Assert.Equal(0, days(Monday.AddDays(2)).Entries.Count)
        Assert.True(weeks(0).touched)
    End Sub

    ''' <summary>The roster's alerts name a shift outside the member's availability and the week past their maximum hours.</summary>
    <Fact>
    Public Sub RosterAlertsNameUnavailableShiftsAndHoursOverTheMaximum()
        Settings()
        CasualPay()
        _comodFiles.Access = New clAccess
        _comodFiles.GlobalSettings = New clGlobalSettings
        Cloud.Session.modSession.Username = "harbourcafe"
        Dim member As New Core.StaffListItem
        GetType(Core.StaffListItem).GetField("msCode", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(member, "1")
        member.MaxHours.Set = True
        member.MaxHours.Value = 10
        _comodFiles.StaffAPI = New Core.StaffList
        _comodFiles.StaffAPI.Items.Add(member)
        _comodFiles.Avail = New clAvailability
        Dim avail = _comodFiles.Avail.Add("1")
        avail.StartDate = Monday.AddDays(-7)
        avail.EndDate = Monday.AddDays(30)
        avail.rawDays(1).AvailabilityType = modEnums.enmAvailTypes.NOT_AT_ALL

        Dim roster As New clRoster
        For i = 0 To 13
            roster.Days(i).Rows = New clRoster.clRows
        Next
        For Each d In {(0, 8, 17), (1, 8, 12)}
            Dim row As New clRoster.clRow With {.StaffCode = "1"}
            row.Splits.Add(New clRoster.clSplit(New clPeriod(d.Item2, 0, d.Item3, 0)))
            roster.Days(d.Item1).Rows.Add(row)
        Next

        Dim alerts = modAlert.Alert(False, Monday, modEnums.enumRosterType.NORMAL_ROSTER, roster, Nothing, Nothing)
        Dim tuesday = Monday.AddDays(1).ToString("ddd dd/MM/yyyy")
        Assert.Contains(alerts, Function(a) a.StaffAlert = "Not Available" AndAlso a.RosterDates.SequenceEqual({tuesday}))
        Dim over = alerts.Single(Function(a) a.StaffAlert.Contains("Maximum available hours"))
        Assert.Contains("Over by:- 3.00Hrs", over.StaffAlert)
        Assert.Equal(2, over.RosterDates.Count)
    End Sub

    ''' <summary>With all sites loaded, the roster's alerts read a member's availability at a site without their payroll code by their own code, not by the code matched at the site before.</summary>
    <Fact>
    Public Sub AllSitesAvailabilityIgnoresTheCodeMatchedAtAnEarlierSite()
        Settings()
        CasualPay()
        _comodFiles.GlobalSettings = New clGlobalSettings
        Cloud.Session.modSession.Username = "harbourcafe"
        Dim member As New Core.StaffListItem With {.ExternalPayrollCode = "P0001"}
        GetType(Core.StaffListItem).GetField("msCode", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(member, "1")
        _comodFiles.StaffAPI = New Core.StaffList
        _comodFiles.StaffAPI.Items.Add(member)
        _comodFiles.Avail = New clAvailability
        ' Site A lists the member as code 9; at site B, 9 is someone else, off on Monday, and the member (1) is off on Tuesday.
        Dim siteA As New clStaff
        siteA.Add(New clStaff.Entry With {.Code = "9", .ExternalPayrollCode = "P0001"})
        Dim siteB As New clAvailability
        For Each off In {("9", 0), ("1", 1)}
            Dim a = siteB.Add(off.Item1)
            a.StartDate = Monday.AddDays(-7)
            a.EndDate = Monday.AddDays(30)
            a.rawDays(off.Item2).AvailabilityType = modEnums.enmAvailTypes.NOT_AT_ALL
        Next
        Dim noShifts = Function()
                           Dim r As New clRoster
                           For i = 0 To 13
                               r.Days(i).Rows = New clRoster.clRows
                           Next
                           Return r
                       End Function
        Dim helpers = GetType(clStaff).Assembly.GetType("App.RosterHelpers")
        Dim entries = CType(Activator.CreateInstance(helpers.GetField("RosterEntries").FieldType), Collections.IList)
        entries.Add(Make("App.RosterHelpers+RosterEntry", "A", noShifts(), New clAvailability, siteA))
        entries.Add(Make("App.RosterHelpers+RosterEntry", "B", noShifts(), siteB, New clStaff))
        helpers.GetField("RosterEntries").SetValue(Nothing, entries)
        Dim roster = noShifts()
        For d = 0 To 1
            Dim row As New clRoster.clRow With {.StaffCode = "1"}
            row.Splits.Add(New clRoster.clSplit(New clPeriod(8, 0, 17, 0)))
            roster.Days(d).Rows.Add(row)
        Next
        _comodFiles.Access = New clAccess With {.LoadAllSites = True, .IncludeAvailability = True}
        Try
            Dim alerts = modAlert.Alert(False, Monday, modEnums.enumRosterType.NORMAL_ROSTER, roster, Nothing, Nothing)
            Assert.Equal({Monday.AddDays(1).ToString("ddd dd/MM/yyyy")}, alerts.Single(Function(a) a.StaffAlert = "Not Available").RosterDates)
        Finally
            _comodFiles.Access = New clAccess
            helpers.GetField("RosterEntries").SetValue(Nothing, Nothing)
        End Try
    End Sub

    ''' <summary>Publishing (modSportal.GetRosterDiff): a roster published only on its third day counts as published, and as was-published against itself.</summary>
    <Fact>
    Public Sub RosterPublishedOnlyMidweekCountsAsPublished()
        Dim r As New Core.Roster(Monday, Monday.AddDays(6))
        For i = 0 To 6
            r.Days(Monday.AddDays(i)) = New Core.Roster.Day With {.Published = (i = 2)}
        Next
        Dim isPub, wasPub, changed, deleted As Boolean
        Dim fromDate, toDate As Date
        modSportal.GetRosterDiff(Nothing, Nothing, Nothing, Nothing, r, r, Nothing, New Core.StaffList, False, isPub, wasPub, changed, deleted, fromDate, toDate)
        Assert.True(isPub)
        Assert.True(wasPub)
        Assert.False(changed)
    End Sub

    ''' <summary>The budget's hours view (uctBudget.FillHoursDT) keeps the row of a member missing from the staff list for a user who may see financials but not the admin ones.</summary>
    <Fact>
    Public Sub BudgetHoursViewKeepsARowOfAMemberMissingFromTheStaffList()
        Settings()
        Dim pgs = CasualPay()
        _comodFiles.GlobalSettings = New clGlobalSettings
        Cloud.Session.modSession.Username = "harbourcafe"
        Dim u As New clAccess.User("ann@harbour.test", "pw")
        u(enumUserPerm.SEE_FINANCIALS) = True
        _comodFiles.Access = New clAccess
        _comodFiles.Access.Users.Add(u)
        _comodFiles.Access.ForceLoggedInUserIndex(0)
        Try
            ' Code 9 worked 8 hours but is not in the timesheet's staff list.
            Dim ts As New Core.Timesheet(Monday, Monday.AddDays(6)) With {.PayGroups = pgs.Current}
            Dim sh As New Core.Timesheet.Shift With {.StaffCode = "9"}
            Dim sp As New Core.Timesheet.Split With {.StartTime = Monday.AddHours(8), .EndTime = Monday.AddHours(16)}
            sp.TSColumns(0).MinsNoSpanTimes1000 = 480 * 1000L
            sh.Splits.Add(sp)
            ts.Days(Monday).Shifts.Add(sh)
            Dim sheet = WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(Monday, ts)
            Using budget As New uctBudget
                Dim wages, minutes As Single
                Assert.Equal(1, budget.FillHoursDT(sheet, New List(Of String), wages, minutes).Rows.Count)
                Assert.Equal(480.0F, minutes)
            End Using
        Finally
            _comodFiles.Access = New clAccess
        End Try
    End Sub

    ''' <summary>Splits copied from a roster strip (RosterStrip's Copy) paste into another strip (its Paste) at the same times.</summary>
    <Fact>
    Public Sub SplitsCopiedFromAStripPasteIntoAnother()
        Settings()
        _comodFiles.Access = New clAccess
        Dim make = Function() New RosterStrip(False, New clPeriod(6, 0, 23, 0), 6, 15, 15, 0, "", 60, Color.Black, Color.White, Color.Black, Color.White, False, False, False, False, Nothing, Nothing, False)
        Using source = make(), target = make()
            source.AddSplit(New List(Of clPeriod), New clPeriod(9, 0, 13, 0), "", "", "", False)
            source.AddSplit(New List(Of clPeriod), New clPeriod(14, 0, 17, 30), "", "", "", False)
            CType(Member(source, "tsmiCopy"), ToolStripMenuItem).PerformClick()
            CType(Member(target, "tsmiPaste"), ToolStripMenuItem).PerformClick()
            Assert.Equal({540, 780, 840, 1050}, target.GetSplits.SelectMany(Function(p) {p.StartTime.MinutesSinceMidnight, p.EndTime.MinutesSinceMidnight}))
        End Using
    End Sub

    ''' <summary>The staff count strip (StaffStrip) lays out every hour label when a resize waiting in the queue runs while Initialise builds them.</summary>
    <Fact>
    Public Sub StaffStripResizedWhileBuildingLaysOutEveryHour()
        Settings()
        Dim span As New clPeriod(8, 0, 12, 0)
        Using f As New Form
            Dim strip As New StaffStrip(400, 20, span, 15) With {.Parent = f}
            f.Show()
            ' Initialise runs pending messages between its labels, so the queued resize runs mid-build.
            Dim resize = strip.BeginInvoke(Sub() Member(strip, "StaffStrip_Resize"))
            strip.Initialise(400, 20, span, 15)
            strip.EndInvoke(resize)
            Dim blocks As New clBlocks(span, 15, 400)
            Assert.Equal({blocks(0).Left, blocks(4).Left, blocks(8).Left, blocks(12).Left}, CType(Member(strip, "lblCount"), Label()).Select(Function(l) l.Left))
        End Using
    End Sub

    ''' <summary>A skin made in the Material style (clsSkin2) gives buttons its black text, also on a dark theme.</summary>
    <Fact>
    Public Sub MaterialSkinGivesButtonsBlackText()
        Dim skin As New clsSkin2(clsSkin2.ethemeColors.Darken, clsSkin2.eThemeDisplayStyle.Material)
        Assert.Equal(Color.Black.ToArgb, skin.CurrentTheme.Button.ForeColor.Value.ToArgb)
        Assert.Equal(Color.White.ToArgb, New clsSkin2(clsSkin2.ethemeColors.Darken, clsSkin2.eThemeDisplayStyle.Metro).CurrentTheme.Button.ForeColor.Value.ToArgb)
    End Sub

    ' ---- rules ----

    ''' <summary>Clock times of an entry sort by time, a clock-out before a clock-in at the same minute, wherever they stood.</summary>
    <Fact>
    Public Sub ClockOutSortsBeforeAClockInAtTheSameTime()
        Dim e As New Core.ClockTimes.Entry
        For Each t In {(12.0, True), (12.0, False), (9.0, True), (17.0, False)}
            e.Times.Add(New Core.ClockTimes.ClockTime With {.Time = Monday.AddHours(t.Item1), .IsClockIn = t.Item2})
        Next
        Run("ClockTimeOrdering.EntrySortingModule", "SortTimes", e)
        Assert.Equal({True, False, True, False}, {e.Times(0).IsClockIn, e.Times(1).IsClockIn, e.Times(2).IsClockIn, e.Times(3).IsClockIn})
        Assert.Equal({9.0, 12.0, 12.0, 17.0}, {e.Times(0).Time.Hour, e.Times(1).Time.Hour, e.Times(2).Time.Hour, e.Times(3).Time.Hour}.Select(Function(h) CDbl(h)))
    End Sub

    ''' <summary>Clearing the editor's departments from a day (clear day, copy day) drops only the shifts it empties.</summary>
    <Fact>
    Public Sub ClearingADepartmentKeepsShiftsWithOtherWork()
        Dim d = Day(Shift("1", Split(0, 8, 12), Split(0, 13, 15, "Bar")), Shift("2", Split(0, 8, 12)), Shift("3"))
        Run(Calc, "Clear", d, New List(Of String) From {"Shop"})
        Assert.Equal(2, d.Shifts.Count)
        Assert.Equal({"1", "3"}, {d.Shifts(0).StaffCode, d.Shifts(1).StaffCode})
        Assert.Equal("Bar", d.Shifts(0).Splits(0).Department)
    End Sub

    ''' <summary>Copying the previous roster (BuildRoster's day copy) keeps an overnight split overnight on the new date and leaves the source alone.</summary>
    <Fact>
    Public Sub CopiedDayKeepsAnOvernightSplitAcrossMidnight()
        Dim d = Day(Shift("1", Split(0, 22, 30)))
        Dim c = CType(Run("RosterForms.RosterForm", "FilterDayRange", d, Monday, Monday.AddDays(7)), Core.Roster.Day)
        Assert.Equal({Monday.AddDays(7).AddHours(22), Monday.AddDays(8).AddHours(6)}, {c.Shifts(0).Splits(0).StartTime, c.Shifts(0).Splits(0).EndTime})
        Assert.Equal(Monday.AddHours(22), d.Shifts(0).Splits(0).StartTime)
    End Sub

    ''' <summary>Leave put into a rostered shift (CombineSplitAPI, as the leave handler and the leave forms call it) takes the place of the segments it covers, with no empty or back-to-front piece left.</summary>
    <Fact>
    Public Sub LeaveCombinedIntoAShiftTakesThePlaceOfTheSegmentsItCovers()
        Dim splits = Shift("1", Split(0, 9, 12), Split(0, 13, 15), Split(0, 17, 19)).Splits
        _comodMain.CombineSplitAPI(splits, Split(0, 9, 17, "Shop", "Annual Leave"))
        Assert.Equal({"9-17 Annual Leave", "17-19 "}, Enumerable.Range(0, splits.Count).Select(Function(i) splits(i).StartTime.Hour & "-" & splits(i).EndTime.Hour & " " & splits(i).Role))
    End Sub

    ''' <summary>Clock times merged in from the external location's file (MergeClockTimes, as the timesheet and end-of-day forms call it) add the clock-out the member's entry lacks, also where that entry holds its clock-in twice.</summary>
    <Fact>
    Public Sub MergedClockFileAddsTheClockOutBesideADoubledClockIn()
        Dim staff As New clStaff
        staff.Add(New clStaff.Entry With {.Code = "1", .FirstName = "Ann", .Surname = "Lee", .PayGroup = "Casual"})
        Dim site As New clClockTimes, external As New clClockTimes
        Dim mine = site.Days(0).Entries.Add("1")
        mine.ClockTimes.Add(New clClockTimes.clClock(New clTime(9, 0), "Shop", True, False, 0, Nothing))
        mine.ClockTimes.Add(New clClockTimes.clClock(New clTime(9, 0), "Shop", True, False, 0, Nothing))
        Dim theirs = external.Days(0).Entries.Add("1")
        theirs.ClockTimes.Add(New clClockTimes.clClock(New clTime(9, 0), "Shop", True, False, 0, Nothing))
        theirs.ClockTimes.Add(New clClockTimes.clClock(New clTime(17, 0), "Shop", False, False, 0, Nothing))
        Dim merged = _comodMain.MergeClockTimes(staff, site, external)
        Assert.Equal({540, 540, 1020}, merged.Days(0).Entries(0).ClockTimes.Select(Function(c) c.Time.MinutesSinceMidnight))
    End Sub

    ''' <summary>The manual roster form, opened on an old-format roster, converts it (RosterV1toRosterV2) keeping the published flag and department notes of a day without shifts.</summary>
    <Fact>
    Public Sub ManualRosterKeepsThePublishedFlagAndNotesOfADayWithoutShifts()
        Settings()
        Dim v1 As New SolriNia.Core.Roster(Monday)
        For d = 0 To 6
            v1.Days(Monday.AddDays(d)).Published = (d = 2)
        Next
        v1.Days(Monday.AddDays(2)).DepartmentInfo("Shop").Notes = "Stocktake"
        Using f As New frmManualRoster(v1)
            Dim r = CType(Member(f, "ConvertedRoster"), Core.Roster)
            Assert.True(r.Days(Monday.AddDays(2)).Published)
            Assert.Equal("Stocktake", r.Days(Monday.AddDays(2)).DepartmentInfo("Shop").Notes)
        End Using
    End Sub

    ''' <summary>A cloud roster converted by the manual roster form (RosterCloudToRosterV2) ends on the week's last day and keeps a published day without rows published.</summary>
    <Fact>
    Public Sub ManualRosterConvertsACloudWeekEndingOnItsSeventhDay()
        Settings()
        Dim cloud As New clRoster With {.RosterStartDate = Monday}
        For d = 0 To 6
            cloud.rawDays(d).Rows = New clRoster.clRows
        Next
        cloud.rawDays(2).Published = True
        Using f As New frmManualRoster(New Core.Roster(Monday, Monday.AddDays(6)))
            Dim r = f.RosterCloudToRosterV2(cloud)
            Assert.Equal(Monday.AddDays(6), r.EndDate)
            Assert.True(r.Days(Monday.AddDays(2)).Published)
        End Using
    End Sub

End Class
