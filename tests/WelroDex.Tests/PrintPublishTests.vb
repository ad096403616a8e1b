Imports System.Drawing
Imports ObsaTo
Imports WelroDex

''' <summary>
''' Publish, email, print and payroll-reallocation jobs through the modules and
''' classes their forms call.
''' </summary>
Public Class PrintPublishTests
    Implements IDisposable

    Private Shared ReadOnly Monday As New Date(2025, 3, 3)
    Private Const Cafe = "harbourcafe"
    Private ReadOnly mCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    Private ReadOnly mAccess As clAccess = _comodFiles.Access

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = mCulture
        _comodFiles.Access = mAccess
        _comodMain.BridaToAPIv2_0 = Nothing
    End Sub

    ''' <summary>Globals the modules read, as the program's start leaves them, with one member "1" on pay group Casual.</summary>
    Private Shared Function Settings() As clStaff
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-AU")
        _comodFiles.GarviDex = New clGarviDexSettings
        _comodFiles.SiteSettings = New clSiteSettings
        _comodFiles.LocOpts = New clLocOpts
        _comodFiles.GlobalSettings = New clGlobalSettings
        _comodFiles.Depts = New clDepartments
        _comodFiles.StaffAPI = New Core.StaffList
        _comodFiles.PubHols = New clPubHols
        _comodFiles.Colours = New clColours
        _comodFiles.AppCredentials = New clLocation With {.LocationName = "Back office"}
        Cloud.Session.modSession.Username = Cafe
        Dim pgs As New Core.PayGroups
        pgs.Current.Columns.Add(New Core.PayGroup.Column With {.Name = "Ord", .Mult = 1})
        Dim g As New Core.Group With {.Name = "Casual"}
        g.Rules.Add(New Core.Rule With {.TimeType = Core.ApplicTimeType.ALL_DAY, .Col = "Ord"})
        pgs.Current.Groups.Add(g)
        _comodFiles.Groups = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupsFormat(pgs)
        Dim staff As New clStaff
        staff.Add(New clStaff.Entry With {.Code = "1", .FirstName = "Ann", .Surname = "Lee", .PayGroup = "Casual"})
        Return staff
    End Function

    Private Shared Function Shift(code As String, day As Integer, h1 As Double, h2 As Double) As Core.Roster.Shift
        Dim s As New Core.Roster.Shift With {.StaffCode = code}
        s.Splits.Add(New Core.Roster.Split With {.StartTime = Monday.AddDays(day).AddHours(h1), .EndTime = Monday.AddDays(day).AddHours(h2), .Department = "Bar"})
        Return s
    End Function

    ''' <summary>A week's cloud roster with member 1 on Wednesday 9:00 to 17:30.</summary>
    Private Shared Function WednesdayRoster() As clRoster
        Dim roster As New clRoster
        For i = 0 To 13
            roster.Days(i).Rows = New clRoster.clRows
        Next
        Dim row As New clRoster.clRow With {.StaffCode = "1"}
        row.Splits.Add(New clRoster.clSplit(New clPeriod(9, 0, 17, 30)))
        roster.Days(2).Rows.Add(row)
        Return roster
    End Function

    ''' <summary>Raises one page on doc over a white letter page (there is no printer here) and returns the page.</summary>
    Private Shared Function PrintOnePage(doc As Drawing.Printing.PrintDocument, ByRef hasMore As Boolean) As Bitmap
        Dim page As New Bitmap(850, 1100)
        Using g = Graphics.FromImage(page)
            g.Clear(Color.White)
            Dim e As New Drawing.Printing.PrintPageEventArgs(g, New Rectangle(50, 50, 750, 1000), New Rectangle(0, 0, 850, 1100), New Drawing.Printing.PageSettings)
            GetType(Drawing.Printing.PrintDocument).GetMethod("OnPrintPage", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(doc, {e})
            hasMore = e.HasMorePages
        End Using
        Return page
    End Function

    ''' <summary>Dark pixels of page within the rectangle, sampled every step pixels.</summary>
    Private Shared Function Ink(page As Bitmap, area As Rectangle, Optional stp As Integer = 1) As Integer
        Return Aggregate x In Enumerable.Range(0, area.Width \ stp), y In Enumerable.Range(0, area.Height \ stp) Where page.GetPixel(area.X + x * stp, area.Y + y * stp).R < 100 Into Count()
    End Function

    Private Shared Function Document(f As Form, getter As String) As Drawing.Printing.PrintDocument
        Return CType(f.GetType.GetMethod(getter, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(f, Nothing), Drawing.Printing.PrintDocument)
    End Function

    ' ---- tests ----

    ''' <summary>A roster published to the portal (SetPublishedRoster) is read back from the vendor API as the published snapshot, every day marked published, with its departments.</summary>
    <Fact>
    Public Sub PublishedRosterIsReadBackAsTheSnapshot()
        Settings()
        WithApi(Sub(api)
                    _comodMain.BridaToAPIv2_0 = api
                    ' A roster as the program reads it holds each day of its week.
                    Dim r As New Core.Roster(Monday, Monday.AddDays(6))
                    For d = 0 To 6
                        r.Days(Monday.AddDays(d)).Published = (d = 0)
                    Next
                    r.Days(Monday.AddDays(1)).Shifts.Add(Shift("1", 1, 9, 17))
                    Assert.True(modRosterPublishing.SetPublishedRoster(Cafe, r, New List(Of String) From {"Bar"}))
                    Dim back = modRosterPublishing.GetPublishedRosterSnapShot(Cafe, Monday, False)
                    Assert.True(back.Days(Monday.AddDays(6)).Published)
                    Assert.Equal(Monday.AddDays(1).AddHours(17), back.Days(Monday.AddDays(1)).Shifts(0).Splits(0).EndTime)
                    Assert.Equal({"Bar"}, modRosterPublishing._ToList(back.PublishedDepts))
                    ' A later publish of another department keeps the departments published before, after the new one.
                    Assert.True(modRosterPublishing.SetPublishedRoster(Cafe, r, New List(Of String) From {"Kitchen"}))
                    Assert.Equal({"Kitchen", "Bar"}, modRosterPublishing._ToList(modRosterPublishing.GetPublishedRosterSnapShot(Cafe, Monday, False).PublishedDepts))
                End Sub)
    End Sub

    ''' <summary>When a roster is published to the portal by department and the roster named none, the departments dialog lets the user confirm the departments ticked.</summary>
    <Fact>
    Public Sub PortalPublishDepartmentsDialogConfirmsTheTickedOnes()
        Settings()
        _comodFiles.Depts.Use = True
        _comodFiles.Depts.Add("Bar", "B1", "", 1, 0)
        _comodFiles.Access = New clAccess
        _comodFiles.Access.Users.Add(New clAccess.User("ann@harbour.test", "pw"))
        _comodFiles.Access.ForceLoggedInUserIndex(0)
        Using f As New frmDeptSelection(New List(Of String))
            f.Show()
            Application.DoEvents()
            Dim ok = CType(Member(f, "btnOk"), Button)
            Assert.False(ok.Enabled)
            CType(Member(f, "lvDepts"), ListView).Items(0).Checked = True
            Assert.True(ok.Enabled)
            ok.PerformClick()
            Assert.Equal({"Bar"}, f.SelectedDepartments)
        End Using
    End Sub

    ''' <summary>Publish changes, first publication counted as a change: a member only in the unpublished roster before is no change; the published one's shifts are.</summary>
    <Fact>
    Public Sub FirstPublicationReportsOnlyTheShiftsItPublishes()
        Dim before As New Core.Roster(Monday, Monday.AddDays(6)), published As New Core.Roster(Monday, Monday.AddDays(6))
        For d = 0 To 6
            published.Days(Monday.AddDays(d)).Published = True
        Next
        before.Days(Monday).Shifts.Add(Shift("2", 0, 9, 17))
        published.Days(Monday).Shifts.Add(Shift("1", 0, 9, 17))

        Dim helper As New clRosterPublishHelper(Cafe, New Core.StaffList, False, before, published, True, New List(Of String))

        Assert.True(helper.HasChangedShifts())
        Assert.Equal({"1"}, helper.ChangedShifts.Keys)
    End Sub

    ''' <summary>The emailed roster (clHoursRoster, as frmEmailRoster fills it) gives the member's shift as a calendar event and its times in the message, and goes out for the departments chosen.</summary>
    <Fact>
    Public Sub EmailedRosterCarriesTheShiftAsACalendarEvent()
        Dim staff = Settings()
        Dim hours As New clHoursRoster
        hours.FillFromRoster(Monday, _comodFiles.Groups.GetPayGroupAt(Monday), staff, WednesdayRoster(), New List(Of String), modEnums.enmRosterSortOptions.SORT_BY_SURNAME, False, False, False, True)
        Dim cal As New vCalendar
        Dim body = hours.Rows(0).CreateEmailMessage(cal, New Core.PubHols, New Core.PubHols, Monday, 0, "Harbour Cafe", "Ann Lee", Core.RosterType.ROSTER, "", True, False, False, New List(Of String), 0, False, "", modEnums.enmBreakPrinting.DO_NOT_PRINT_BREAKS, "")
        Dim ev = cal.Events.Cast(Of vCalendar.vEvent).Single(Function(e) e.DTStart <> e.DTEnd)
        Assert.Equal({Monday.AddDays(2).AddHours(9), Monday.AddDays(2).AddHours(17.5)}, {ev.DTStart, ev.DTEnd})
        ' The six days without a shift go in as closed.
        Assert.Equal(7, cal.Events.Count)
        Assert.Contains(">09:00AM</td><td>05:30PM<", body)
        ' A user restricted to Bar and Kitchen who chose Bar sends Bar only (FilterDepartmentsForUser, as frmEmailRoster calls it).
        _comodFiles.Depts.Use = True
        For Each d In {"Bar", "Kitchen", "Floor"}
            _comodFiles.Depts.Add(d, "", "", 1, 0)
        Next
        Dim u As New clAccess.User("ann@harbour.test", "pw")
        u.SetAPIPermissions(Cafe, New SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails.Permissions With {.Depts = New List(Of String) From {"Bar", "Kitchen"}})
        _comodFiles.Access = New clAccess
        _comodFiles.Access.Users.Add(u)
        _comodFiles.Access.ForceLoggedInUserIndex(0)
        Assert.Equal({"Bar"}, CType(Run("App.RosterHelpers", "FilterDepartmentsForUser", New List(Of String) From {"Bar"}), List(Of String)))
    End Sub

    ''' <summary>The printed roster (ConvertRosterData, as the roster print helper builds it) holds the member's shift, and the roster print form draws it on one page.</summary>
    <Fact>
    Public Sub PrintedRosterHoldsTheShiftOnOnePage()
        Dim staff = Settings()
        Dim data = modConvertToPrintableData.ConvertRosterData(Monday, WednesdayRoster(), New List(Of String), False, False, Cafe, "", "", False, modEnums.enmBreakPrinting.DO_NOT_PRINT_BREAKS, False, False, 0, False, "", False, modEnums.enmRosterSortOptions.SORT_BY_SURNAME, False, False, False, False, False, False, False, staff, New List(Of String), False)
        Dim texts = data.Sections.SelectMany(Function(s) s.Rows).SelectMany(Function(r) r.Cells).Select(Function(c) c.Body.Text).ToList
        Assert.Contains(texts, Function(t) t.Contains("Ann"))
        Assert.Contains(texts, Function(t) t.Contains("09:00AM"))
        Dim formType = GetType(clStaff).Assembly.GetType("RosterPrinting.RosterPrintForm", True)
        Using f = CType(Activator.CreateInstance(formType, {"Harbour Cafe", "", "Roster", "", "", data, False, False, Nothing, Nothing, "", Nothing, False, False, "", True, True, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER}), Form)
            Dim more As Boolean
            Using page = PrintOnePage(Document(f, "GetPrintDocument"), more)
                Assert.False(more)
                ' Wednesday's shift times are drawn in the member's row, under the seven day columns.
                Assert.True(Ink(page, New Rectangle(310, 175, 100, 35)) > 50)
            End Using
        End Using
    End Sub

    ''' <summary>The roster converted for printing (as the budget view reads it, by department) keeps each department's maximum budget from the first day.</summary>
    <Fact>
    Public Sub PrintableRosterKeepsTheDepartmentBudgets()
        Dim r As New Core.Roster(Monday, Monday.AddDays(13))
        r.Days(Monday).DepartmentInfo("Bar") = New Core.Roster.DeptInfo With {.Budget = 400}
        r.Days(Monday).DepartmentInfo("Kitchen") = New Core.Roster.DeptInfo With {.Budget = 250}
        Dim printable = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(Monday, r)
        Assert.Equal({400.0F, 250.0F, 650.0F}, {printable("Bar"), printable("Kitchen"), printable("")})
    End Sub

    ''' <summary>A roster's shifts reach its printable form: the departments it uses (GetAllDeptsInRoster, as publishing and the e-mailed roster read them) and, for an old-format roster, its rows by member (GroupRowsByStaffV1_0).</summary>
    <Fact>
    Public Sub PrintableRosterHoldsTheShiftsInBothFormats()
        Settings()
        Dim r As New Core.Roster(Monday, Monday.AddDays(13))
        r.Days(Monday.AddDays(1)).Shifts.Add(Shift("1", 1, 9, 17))
        Assert.Equal({"Bar"}, modRosterPublishing.GetAllDeptsInRoster(r))
        Dim v1 As New SolriNia.Core.Roster(Monday)
        Dim sh As New SolriNia.Core.Shift With {.StaffCode = "1"}
        sh.Splits.Add(New SolriNia.Core.Split With {.StartTime = Monday.AddDays(1).AddHours(9), .EndTime = Monday.AddDays(1).AddHours(17), .Department = "Bar"})
        v1.Days(Monday.AddDays(1)).Shifts.Add(sh)
        Dim rows = CType(Run("RosterComparisons.RosterComparison", "GroupRowsByStaffV1_0", v1), SortedList(Of String, List(Of clRoster.clRow)))
        Assert.Equal("Bar", rows("1")(1).Splits(0).Department)
    End Sub

    ''' <summary>A roster week printed one week before a 4-week rotation starts is headed as rotation week 4, counting back through the cycle.</summary>
    <Fact>
    Public Sub PrintedRosterBeforeTheRotationStartCountsBackThroughTheCycle()
        Dim staff = Settings()
        With _comodFiles.SiteSettings.RotatingRosters
            .Use = True
            .WeekCount = 4
            .StartDate = Monday.AddDays(7)
        End With
        Dim data = modConvertToPrintableData.ConvertRosterData(Monday, WednesdayRoster(), New List(Of String), False, False, Cafe, "", "", False, modEnums.enmBreakPrinting.DO_NOT_PRINT_BREAKS, False, False, 0, False, "", False, modEnums.enmRosterSortOptions.SORT_BY_SURNAME, False, False, False, False, False, False, False, staff, New List(Of String), False)
        Assert.Contains("Roster Week: Week 4", data.Sections(0).Title)
    End Sub

    ''' <summary>The printed timesheet's notes section (ConvertSubmittedTimesheetData, as the timesheet form prints it) dates each day's note by day name, day and month.</summary>
    <Fact>
    Public Sub PrintedTimesheetNotesAreDatedByDayAndMonth()
        Dim staff = Settings()
        Dim submitted As New clSubmitted
        submitted.DayNotes(2) = "Delivery at 9"
        Using f As New Form
            Dim data = modConvertToPrintableData.ConvertSubmittedTimesheetData(f, staff, Monday, submitted, False, False, False, False, False, False, "Harbour Cafe", False, False, False)
            Dim cells = data.Sections(0).Rows(0).Cells
            ' Mono's en-AU names end in a full stop ("Wed. 05 Mar.").
            Assert.Matches("^Wed\.? 05 Mar\.?$", cells(0).Body.Text)
            Assert.Equal("Delivery at 9", cells(1).Body.Text)
        End Using
    End Sub

    ''' <summary>Reallocation collates a member's timesheet fortnight and moves the row only when it holds paid minutes or adjustments.</summary>
    <Fact>
    Public Sub ReallocationMovesRowsWithPaidMinutesAndAdjustments()
        Dim ts As New Core.Timesheet(Monday, Monday.AddDays(13))
        For Each code In {"1", "2"}
            Dim sh As New Core.Timesheet.Shift With {.StaffCode = code}
            Dim sp As New Core.Timesheet.Split With {.StartTime = Monday.AddHours(8), .EndTime = Monday.AddHours(12)}
            If code = "1" Then sp.TSColumns(0).MinsNoSpanTimes1000 = 240000
            sh.Splits.Add(sp)
            ts.Days(Monday).Shifts.Add(sh)
        Next
        ts.Adjustments("2").Add(New Core.Timesheet.Adjustment With {.Adjust = 30})
        Dim rows = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(ts)
        Assert.Equal({"1", "2"}, rows.Keys)
        Assert.Equal(240.0F, rows("1").GetSplitColumnMinutesAndAdjustments(ts))
        Assert.Equal(30.0F, rows("2").GetSplitColumnMinutesAndAdjustments(ts))
    End Sub

    ''' <summary>The budget grid's wages row (FillRosterGrid, as the roster's budget view fills it) leaves out, for a user without admin financials, only the member whose own staff entry is hidden from such users.</summary>
    <Fact>
    Public Sub BudgetGridWagesLeaveOutOnlyTheMemberHiddenFromNonAdmins()
        Settings()
        Dim u As New clAccess.User("ann@harbour.test", "pw")
        u(enumUserPerm.SEE_FINANCIALS) = True
        _comodFiles.Access = New clAccess
        _comodFiles.Access.Users.Add(u)
        _comodFiles.Access.ForceLoggedInUserIndex(0)
        ' Members 1 ($100) and 2 ($50, hidden from non-admin users) both work Monday.
        Dim ts As New Core.Timesheet(Monday, Monday.AddDays(6))
        ts.PayGroups.Columns.Add(New Core.PayGroup.Column With {.Name = "Ord", .Mult = 1, .InBudget = True})
        For Each m In {(1L, False, 100L), (2L, True, 50L)}
            Dim item As New Core.StaffListItem With {.HideFromNonAdminUsers = m.Item2}
            GetType(Core.APICustomMongoListMember(Of Long)).GetField("_id", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(item, m.Item1)
            ts.Staff.Add(item)
            _comodFiles.StaffAPI.Items.Add(item)
            Dim sp As New Core.Timesheet.Split With {.StartTime = Monday.AddHours(8), .EndTime = Monday.AddHours(16)}
            sp.TSColumns(0).BeforeBonusCentsTimes1000 = m.Item3 * 100000
            Dim sh As New Core.Timesheet.Shift With {.StaffCode = CStr(m.Item1)}
            sh.Splits.Add(sp)
            ts.Days(Monday).Shifts.Add(sh)
        Next
        Dim submitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(Monday, ts)
        Using owner As New Form, grid As New DataGridView
            For c = 0 To 7
                grid.Columns.Add("c" & c, "")
            Next
            Dim budget(6, 0) As Single
            ' Rows in the order they are added: sales, actual sales, budget, wages (3), two headings, rostered and actual hours, variance, two rates.
            ' A week with no sales entered.
            Dim roster = WednesdayRoster()
            For d = 0 To 13
                roster.Days(d).rawProjSales = New List(Of clRoster.clSales)
                roster.Days(d).rawOverrideActSales = New List(Of clRoster.clSales)
            Next
            Run("RosterPrinting2.RosterPrintHelper", "FillRosterGrid", owner, roster, _comodFiles.Groups.GetPayGroupAt(Monday), budget, New Single() {0}, 0, grid, 11, 1, 2, 3, 4, 5, 7, 6, 8, 9, 10, False, submitted, False, True)
            Assert.Equal("100.00", grid.Rows(3).Cells(0).Value)
        End Using
    End Sub

    ''' <summary>The pays view's printed summary (PrintRoster) of a template heads its day columns by weekday, as the template has no dates.</summary>
    <Fact>
    Public Sub PrintedSummaryOfATemplateHeadsItsDaysByWeekday()
        Dim staff = Settings()
        Dim rosterType = GetType(clStaff).Assembly.GetType("App.RosterHelpers").GetField("RosterType")
        rosterType.SetValue(Nothing, modEnums.enumRosterType.TEMPLATE)
        Try
            WithApi(Sub(api)
                        ' The print reads the week's clock times from the vendor API.
                        _comodMain.BridaToAPIv2_0 = api
                        _comodFiles.Access = New clAccess
                        Using lv As New ListView With {.Width = 1000}
                            Run("RosterPrinting2.RosterPrintHelper", "PrintRoster", Cafe, staff, lv, New List(Of String), Monday, False, WednesdayRoster(), TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(Monday, New Core.Timesheet(Monday, Monday.AddDays(6))), False)
                            Assert.Equal(_comodMain.GetWeekdayNameFromIndex(0, _comodFiles.GarviDex.StartingWeekDayIndex, True), lv.Columns(1).Text)
                        End Using
                    End Sub)
        Finally
            rosterType.SetValue(Nothing, modEnums.enumRosterType.NORMAL_ROSTER)
        End Try
    End Sub

    ' ---- rules ----

    ''' <summary>The payroll window's reports (pay-rate differences, payroll reports) go to the print options form: its print document draws the report's rows.</summary>
    <Fact>
    Public Sub PrintOptionsFormDrawsTheReportOnItsDocument()
        Settings()
        Dim data As New clPrintData
        Dim section As New clPrintData.SectionDetail("", 10, 28, 100, False)
        Dim row As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        row.Cells.AddText("Ann")
        row.Cells.AddText("27.50")
        section.Rows.Add(row)
        data.Sections.Add(section)
        Dim formType = GetType(clStaff).Assembly.GetType("DepartmentPrinting.PrintOptionsForm", True)
        Using f = CType(Activator.CreateInstance(formType, {"Pay rates", "payrates", "Pay rate differences", data, New Core.CustomisedAward, True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False}), Form)
            Using page = PrintOnePage(Document(f, "GetDocument"), False)
                Assert.True(Ink(page, New Rectangle(0, 0, 848, 1100), 4) > 20)
            End Using
        End Using
    End Sub

End Class
