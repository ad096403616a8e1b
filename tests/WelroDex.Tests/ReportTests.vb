Imports System.Data
Imports WelroDex

''' <summary>
''' The report generator. Reports are opened as the reports menu opens them
''' (frmConsolidatedReports2.LoadForm: LoadSteps, then Show), each wizard step on a docking tab page,
''' the last page running the report into its grid (FlexGroupControl).
''' </summary>
Public Class ReportTests
    Implements IDisposable

    ' The signed-in state the tests set is put back after each, for the other test classes.
    Private ReadOnly _saved As Object() = {_comodFiles.Access, _comodFiles.GarviDex, _comodFiles.Colours, _comodFiles.StaffAPI}

    Public Sub Dispose() Implements IDisposable.Dispose
        _comodFiles.Access = CType(_saved(0), clAccess)
        _comodFiles.GarviDex = CType(_saved(1), clGarviDexSettings)
        _comodFiles.Colours = CType(_saved(2), clColours)
        _comodFiles.StaffAPI = CType(_saved(3), ObsaTo.Core.StaffList)
    End Sub

    <Fact>
    Public Sub StaffList_OpensFromTheReportsMenuWithItsStepsOnDockingTabs()
        SignIn()
        Dim menu As New frmConsolidatedReports2
        Dim report As New frmRGStaffList
        Try
            menu.LoadForm(report)
            Pump()
            ' Sites, then the criteria (the form's own page), then the report page last.
            Dim tabs = report.C1TabControl
            Assert.Equal(4, tabs.TabCount)
            Assert.Equal("Step 0", tabs.TabPages(0).Name)
            Assert.Equal("Site Selection", tabs.TabPages(0).Text)
            Assert.True(tabs.TabPages(0).Contains(report.SRSites) AndAlso report.SRSites.Visible)
            Assert.Equal("tpSelection", tabs.TabPages(1).Name)
            Assert.Same(report.ReportTab, tabs.TabPages(3))
            Assert.Equal(0, tabs.SelectedIndex)
            ' The load hides the form while it restores it and puts it back in place when done.
            Assert.True(report.Visible AndAlso report.Top >= 0)
        Finally
            report.Close()
            menu.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ReportGrid_ShowsTheReportDataAndSumsTheSelectedCells()
        SignIn()
        Dim menu As New frmConsolidatedReports2
        Dim report As New HoursReport
        Try
            menu.LoadForm(report)
            Pump()
            ' The user clicks the last tab, the report's: the report is run and shown there.
            report.C1TabControl.SelectedIndex = report.C1TabControl.TabCount - 1
            Dim g = report.ReportGrid
            Assert.Same(report.ReportTab, report.C1TabControl.SelectedTab)
            Assert.Equal(4, g.Rows.Count - g.Rows.Fixed)
            Assert.Equal("Ann", g(g.Rows.Fixed + 1, "Employee"))
            Assert.Equal("N2", g.Cols("Hours").Format)
            Assert.False(g.Cols("ID").Visible)
            Assert.False(report.IsCustom)

            ' The user selects the four hours: the panel under the grid counts, sums and averages them.
            g.Select(g.Rows.Fixed, g.Cols("Hours").Index, g.Rows.Count - 1, g.Cols("Hours").Index)
            Application.DoEvents()
            Assert.Equal("4", Label(report, "lblcount"))
            Assert.Equal("20", Label(report, "lblSum"))
            Assert.Equal("5", Label(report, "lblavg"))
            Assert.Equal("4", Label(report, "lblTotRows"))

            ' With the names selected too, all eight cells are counted and the four hours summed.
            g.Select(g.Rows.Fixed, g.Cols("Employee").Index, g.Rows.Count - 1, g.Cols("Hours").Index)
            Application.DoEvents()
            Assert.Equal("8", Label(report, "lblcount"))
            Assert.Equal("20", Label(report, "lblSum"))
        Finally
            report.Close()
            menu.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Report_IsReadAgainOnlyAfterItsCriteriaChange()
        SignIn()
        Dim menu As New frmConsolidatedReports2
        Dim report As New HoursReport
        Try
            menu.LoadForm(report)
            Pump()
            Dim tabs = report.C1TabControl
            tabs.SelectedIndex = 1
            Assert.Equal(1, report.Reads)

            ' Back to the dates and on again, nothing changed: the report keeps what it read.
            tabs.SelectedIndex = 0
            tabs.SelectedIndex = 1
            Assert.Equal(1, report.Reads)

            ' The user moves the end date on: the report is read again.
            tabs.SelectedIndex = 0
            Dim picker = tabs.TabPages(0).Controls.Find("dtpEnd", True).OfType(Of DateTimePicker).Single
            picker.Value = picker.Value.AddDays(7)
            tabs.SelectedIndex = 1
            Assert.Equal(2, report.Reads)
        Finally
            report.Close()
            menu.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The reports' period list (frmRGDateRangeOrPeriodSelection, timesheets as its source) asks each
    ''' site for its timesheet dates from the year's start with no end date: every submitted timesheet
    ''' since then comes back, oldest first.
    ''' </summary>
    <Fact>
    Public Sub TimesheetPeriodsSinceTheYearsStartAreListedWithNoEndDate()
        WithApi(Sub(api)
                    Dim err = "", id As Long
                    Dim office = "Office " & Guid.NewGuid.ToString("N")
                    Assert.True(api.CreateLocationOptions("harbourcafe", office, id, err), err)
                    Dim data = ApiData
                    ' The cafe's timesheet list as the API holds it: the weeks of 3, 10 and 24 March 2025 submitted, 17 March not.
                    Dim list As New ObsaTo.Core.TimesheetList
                    Dim items = CType(GetType(ObsaTo.Core.TimesheetList).GetField("mItems", All).GetValue(list), IList)
                    For Each day In {24, 3, 17, 10}
                        Dim sheet As New ObsaTo.Core.TimesheetDetail With {.IsSubmitted = day <> 17}
                        GetType(ObsaTo.Core.TimesheetDetail).GetField("mtStartDate", All).SetValue(sheet, New Date(2025, 3, day))
                        GetType(ObsaTo.Core.TimesheetDetail).GetField("mtEndDate", All).SetValue(sheet, New Date(2025, 3, day + 6))
                        items.Add(sheet)
                    Next
                    IO.Directory.CreateDirectory(IO.Path.Combine(data, "harbourcafe", "Timesheets"))
                    IO.File.WriteAllText(IO.Path.Combine(data, "harbourcafe", "Timesheets", "_.json"), ObsaTo.Core.JSONSerialise(list))

                    _comodMain.BridaToAPIv2_0 = api
                    Cloud.Session.modSession.Username = "harbourcafe"
                    _comodFiles.Access = New clAccess
                    _comodFiles.AppCredentials = Nothing
                    Dim gd As New clGarviDexSettings
                    gd.Sites.Add(New clGarviDexSettings.clSite With {.SiteName = "harbourcafe", .FullSiteName = "Harbour Cafe"})
                    _comodFiles.GarviDex = gd
                    Try
                        Dim site As New clsSiteFiles("harbourcafe", gd, _comodFiles.Access)
                        Dim expected = {3, 10, 24}.Select(Function(day) New Date(2025, 3, day).ToString("ddd d MMM yyyy")).ToList
                        Assert.Equal(expected, site.Site_TimeSheetDates(New Date(2025, 1, 1), New Date(1900, 1, 1)))
                    Finally
                        _comodMain.BridaToAPIv2_0 = Nothing
                    End Try
                End Sub)
    End Sub

    ''' <summary>A report as the frmRG* forms write one: its steps, and its data with the grid actions.</summary>
    Private Class HoursReport
        Inherits frmRGBaseReport

        Public Overrides Sub LoadSteps()
            Dim n As Integer = AddStep("Dates", "The period to report", 0, Nothing)
            AddCollectorToStep(n, New frmRGDateRangeCollector(False), DockStyle.Fill)
        End Sub

        Public Reads As Integer

        Public Overrides Function GetData() As DataTable
            Reads += 1
            Dim t As New DataTable
            t.Columns.Add("Site")
            t.Columns.Add("Employee")
            t.Columns.Add("Hours", GetType(Decimal))
            t.Columns.Add("ID")
            t.Rows.Add("South", "Cole", 6D, "E3")
            t.Rows.Add("North", "Ann", 7.5D, "E1")
            t.Rows.Add("South", "Bea", 4.25D, "E2")
            t.Rows.Add("North", "Dan", 2D, "E4")
            ' The report forms set these Friend grid actions; this test assembly reaches them by reflection.
            With CType(GetType(frmRGBaseReport).GetField("GridActions", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Me), clGRidActions)
                .addColumn("ID", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
                .addColumn("Hours", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.Total, False, Nothing).ColumnFormat = "N2"
            End With
            Return t
        End Function
    End Class

    ''' <summary>What signing in leaves for the reports: the user's access, settings and colours. No
    ''' portal answers here (nothing listens on port 1), so a report's saved settings read none.</summary>
    Private Shared Sub SignIn()
        _comodFiles.Access = New clAccess
        _comodFiles.GarviDex = New clGarviDexSettings With {.PortalURL = "http://127.0.0.1:1"}
        modSportal.WhichSportalServer = "http://127.0.0.1:1"
        _comodFiles.Colours = New clColours
    End Sub

    ''' <summary>The text of a label of the report form (its fields are Friend to the program).</summary>
    Private Shared Function Label(report As frmRGBaseReport, name As String) As String
        Return CType(GetType(frmRGBaseReport).GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(report), Label).Text
    End Function

    ''' <summary>Lets the form run its queued work (its load timer ticks after 100 ms).</summary>
    Private Shared Sub Pump()
        Dim until = Now.AddMilliseconds(400)
        Do While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' The multi-site timesheet report with a new page per person, roster shifts shown and totals
    ''' displayed builds its table with one Shift column and one set of total columns.
    ''' </summary>
    <Fact>
    Public Sub MultiSiteTimeSheet_NewPagePerPersonWithRosterShiftsAndTotalsBuildsItsTable()
        Dim report As New frmRGMultiSiteTimeSheet
        Try
            For Each name In {"cbxNewPage", "chkShowRosterShifts", "chkDisplayAsTotals"}
                CType(GetType(frmRGMultiSiteTimeSheet).GetProperty(name, All).GetValue(report), CheckBox).Checked = True
            Next
            report.MakeDataTable()
            Dim table = CType(GetType(frmRGMultiSiteTimeSheet).GetField("ReportTable", All).GetValue(report), DataTable)
            Assert.True(table.Columns.Contains("Shift"))
            Assert.True(table.Columns.Contains("Total Hours"))
            Assert.True(table.Columns.Contains("Total Wages"))
        Finally
            report.Dispose()
        End Try
    End Sub

    ''' <summary>The hours form: opened from pay data (no roster), it rebuilds its list from that pay data at the end of a resize; refreshed from a v2 roster, it shows the department's rostered hours, as its other refreshes do: one 9 to 5 shift is 8.00.</summary>
    <Fact>
    Public Sub HoursFormRefreshesFromPayDataAndShowsAV2RostersHours()
        SignIn()
        _comodFiles.LocOpts = New clLocOpts
        _comodFiles.GlobalSettings = New clGlobalSettings
        _comodFiles.SiteSettings = New clSiteSettings
        Using f As New frmHours(New List(Of String), New clPays, New clGroups.clPayGroup, True)
            Member(f, "frmHours_ResizeEnd")
            Assert.Equal("Staff Member", CType(Member(f, "lvwSummary"), ListView).Columns(0).Text)
        End Using

        _comodFiles.StaffAPI = New ObsaTo.Core.StaffList
        Cloud.Session.modSession.Username = "harbourcafe"
        GetType(clStaff).Assembly.GetType("App.RosterHelpers").GetField("CurrentStaff").SetValue(Nothing, New clStaff)
        Dim monday As New Date(2025, 3, 3)
        Dim roster As New ObsaTo.Core.Roster(monday, monday.AddDays(13))
        Dim shift As New ObsaTo.Core.Roster.Shift With {.StaffCode = "1"}
        shift.Splits.Add(New ObsaTo.Core.Roster.Split With {.StartTime = monday.AddHours(9), .EndTime = monday.AddHours(17), .Department = "Bar"})
        roster.Days(monday).Shifts.Add(shift)
        Using f = CType(Activator.CreateInstance(GetType(frmHours), True), frmHours)
            CType(Member(f, "chkIncludeWorkedHoursOnly"), CheckBox).Checked = True
            f.RefreshHoursAPIv2_0(New ObsaTo.Core.PayGroup, roster, New List(Of String), "")
            Assert.Equal("8.00", CType(Member(f, "lblDailyHours"), Label).Text)
        End Using
    End Sub

    ''' <summary>The end-of-day editor: a split left without a department takes the first department of the member now chosen for the shift.</summary>
    <Fact>
    Public Sub EndOfDaySplitWithoutDepartmentTakesTheNewMembersFirstDepartment()
        Cloud.Session.modSession.Username = "harbourcafe"
        _comodFiles.StaffAPI = New ObsaTo.Core.StaffList
        For Each m In {("1", "Kitchen"), ("2", "Bar")}
            Dim member As New ObsaTo.Core.StaffListItem
            GetType(ObsaTo.Core.StaffListItem).GetField("msCode", All).SetValue(member, m.Item1)
            member.SiteInfo("harbourcafe").Departments.Add(m.Item2)
            _comodFiles.StaffAPI.Items.Add(member)
        Next
        Dim form = CType(Activator.CreateInstance(GetType(frmEndOfDay_API_Faster), True), frmEndOfDay_API_Faster)
        Try
            Dim shift As New ObsaTo.Core.Timesheet.Shift With {.StaffCode = "1"}
            Dim none = Date.MinValue
            Member(form, "UpdateShiftObjFromForm", shift, "2", none.AddHours(9), none.AddHours(17), False, "", "",
                   none, none, False, "", "", none, none, False, "", "", none, none, False, "", "", none, none, False, "", "")
            Assert.Equal("2", shift.StaffCode)
            Assert.Equal("Bar", shift.Splits(0).Department)
        Finally
            form.Dispose()
        End Try
    End Sub

    ''' <summary>The staff export saves each save type in the form its file name's extension names: Excel in the .xlsx file, comma text in the .csv file.</summary>
    <Fact>
    Public Sub StaffExportSavesEachTypeInTheFormatOfItsExtension()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Using frm As New frmExportStaffToXL, t As New Timer With {.Interval = 100}
            Dim grid = CType(Member(frm, "grdStaff"), C1.Win.C1FlexGrid.C1FlexGrid)
            grid.Cols.Count = 2
            grid.Rows.Count = 2
            grid(0, 0) = "Name" : grid(0, 1) = "Code" : grid(1, 0) = "Ann" : grid(1, 1) = "E100"
            ' The save dialog is sent to the folder with the name it offers; the message after it is closed.
            AddHandler t.Tick, Sub()
                                   For Each box In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList
                                       Dim name = box.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.Text.StartsWith("WelroDex_Staff_List"))
                                       If name Is Nothing Then box.Close() : Continue For
                                       name.Text = IO.Path.Combine(dir, name.Text)
                                       box.AcceptButton.PerformClick()
                                   Next
                               End Sub
            t.Start()
            Try
                For Each i In {0, 1}
                    CType(Member(frm, "cmbSaveType"), ComboBox).SelectedIndex = i
                    Member(frm, "ExportToExcel")
                Next
                Dim saved = IO.Directory.GetFiles(dir).ToDictionary(Function(x) IO.Path.GetExtension(x))
                Assert.Equal("PK", IO.File.ReadAllText(saved(".xlsx")).Substring(0, 2))
                Assert.Equal("Name,Code", IO.File.ReadAllLines(saved(".csv"))(0))
            Finally
                IO.Directory.Delete(dir, True)
            End Try
        End Using
    End Sub

    ''' <summary>The report's column menu: rebuilding the Unhide menu leaves the Hide menu's entries for the hidden columns in place.</summary>
    <Fact>
    Public Sub HideMenuKeepsItsEntriesWhenTheUnhideMenuIsRebuilt()
        Dim report As New HoursReport
        Try
            Dim actions = CType(Member(report, "GridActions"), clGRidActions)
            actions.addColumn("Employee", False)
            Dim hide = CType(Member(report, "HideToolStripMenuItem"), ToolStripMenuItem)
            report.AddColToMenu(hide, actions.HiddenColumns)
            Dim entries = hide.DropDownItems.Count
            report.AddColToMenu(CType(Member(report, "UnhideToolStripMenuItem"), ToolStripMenuItem), actions.HiddenColumns)
            Assert.True(entries > 0)
            Assert.Equal(entries, hide.DropDownItems.Count)
        Finally
            report.Dispose()
        End Try
    End Sub

End Class
