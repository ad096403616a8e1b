Imports System.IO
Imports ObsaTo
Imports WelroDex

''' <summary>
''' Payroll export as the program joins it: the submitted timesheet converted for printing,
''' then TimesheetExport.ExportHelpers.RunPayrollExport, which hands it to PayrollExporter.PerformExport,
''' which asks DialogLauncher.PayrollDatabaseFactory for the format's clDB_ class and writes its file.
''' </summary>
Public Class PayrollExportTests

    Private Shared ReadOnly Monday As New Date(2025, 3, 3)

    Private Shared Function Person(code As String, payrollCode As String) As Core.StaffListItem
        Dim s As New Core.StaffListItem With {.PayGroup = "Casual", .BaseHourlyRate = 30, .FirstName = "Ann", .Surname = "Lee", .ExternalPayrollCode = payrollCode}
        ' The code is the record's id, as the API's data carries it.
        GetType(Core.APICustomMongoListMember(Of Long)).GetField("_id", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(s, CLng(code))
        Return s
    End Function

    Private Shared Function PayGroups() As Core.PayGroups
        Dim pgs As New Core.PayGroups
        For Each c In {"Ord", "OT15"}
            pgs.Current.Columns.Add(New Core.PayGroup.Column With {.Name = c, .Mult = If(c = "Ord", 1, 1.5)})
        Next
        pgs.Current.Groups.Add(New Core.Group With {.Name = "Casual"})
        Return pgs
    End Function

    ''' <summary>The program's shared state as a site's load leaves it, with a timesheet of the staff.</summary>
    Private Shared Function Submitted(dir As String, staff As Core.StaffList, ParamArray minutes As Integer()) As clSubmitted
        Dim gd As New Core.GarviDexSettings
        gd.Sites.Add(New Core.Site With {.SiteName = "harbourcafe", .FullSiteName = "Harbour Cafe"})
        WelroDex.Cloud.Session.modSession.Username = "harbourcafe"
        _comodFiles.GarviDex = WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.ConvertToOldGarviDexFormat(gd, New Core.Departments)
        _comodFiles.Groups = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupsFormat(PayGroups())
        _comodFiles.StaffAPI = staff
        _comodFiles.UserSettings = New Core.UserSettings
        _comodFiles.SiteSettings = WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(_comodFiles.UserSettings)
        _comodFiles.Depts = New clDepartments
        _comodFiles.LocOpts = New clLocOpts
        _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation = dir
        Dim ts As New Core.Timesheet(Monday, Monday.AddDays(6))
        ts.PayGroups = PayGroups().Current
        For Each s In staff.Items
            ts.Staff.Add(s)
        Next
        ' minutes: day, column, minutes, ... for each of the staff
        For Each s In staff.Items
            For i = 0 To minutes.Length - 1 Step 3
                Dim sh As New Core.Timesheet.Shift With {.StaffCode = s.Code}
                Dim sp As New Core.Timesheet.Split With {.StartTime = Monday.AddDays(minutes(i)).AddHours(8), .EndTime = Monday.AddDays(minutes(i)).AddHours(16)}
                sp.TSColumns(minutes(i + 1)).MinsNoSpanTimes1000 = minutes(i + 2) * 1000L
                sh.Splits.Add(sp)
                ts.Days(Monday.AddDays(minutes(i))).Shifts.Add(sh)
            Next
        Next
        Return WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(Monday, ts)
    End Function

    Private Shared Function RunPayrollExport(format As modEnums.enmPayrollFormat, myob As clGlobalSettings.MyobSettings, submitted As clSubmitted) As Boolean
        Dim settings = _comodFiles.GarviDex
        settings.PayrollFormat = format
        Dim helpers = GetType(PayrollExporter).Assembly.GetType("TimesheetExport.ExportHelpers")
        Return CBool(helpers.GetMethod("RunPayrollExport").Invoke(Nothing, New Object() {Nothing, False, settings, myob, Monday, submitted, Nothing, New Core.PayDetails, False, ""}))
    End Function

    ''' <summary>The format's clDB_ class from the factory, initialised on the folder, as PerformCentralExport makes it once for all its stores.</summary>
    Private Shared Function StoreExporter(dir As String, myob As clGlobalSettings.MyobSettings) As PayrollExporter.IAppInfo
        Dim db = DirectCast(GetType(PayrollExporter).GetMethod("CreateDB", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {Nothing, _comodFiles.GarviDex.PayrollFormat}), PayrollExporter.IAppInfo)
        Assert.True(db.Initialise(Nothing, myob, dir, Monday.AddDays(6)))
        Return db
    End Function

    ''' <summary>
    ''' One store through the format's clDB_ class as PerformExport and PerformCentralExport run it:
    ''' the factory's class initialised on the folder, then ExportPayroll; its message comes back.
    ''' </summary>
    Private Shared Function ExportStore(dir As String, myob As clGlobalSettings.MyobSettings, staff As Core.StaffList, submitted As clSubmitted, parallel As Boolean, fullSiteName As String,
                                        Optional db As PayrollExporter.IAppInfo = Nothing, Optional siteName As String = "harbourcafe") As String
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance
        ' A central export initialises its one class once and hands it every store.
        If db Is Nothing Then db = StoreExporter(dir, myob)
        Return CStr(GetType(PayrollExporter).GetMethod("ExportPayroll", flags).Invoke(New PayrollExporter, New Object() {Nothing, db, parallel, _comodFiles.GarviDex, myob, staff, New Core.PayDetails, fullSiteName, siteName, "", "", Monday, submitted, "", "", "",
            _comodMain.enumJobSplitType.NONE, False, True, False, False, False, "", True, False, True, False, New List(Of clGarviDexSettings.clDepartment), False, New clSiteSettings.clAllowances, dir}))
    End Function

    ''' <summary>
    ''' A run over several stores as PerformCentralExport makes it: the format's clDB_ class made and
    ''' initialised on the folder once, then for each store (site, full name, payroll code, minutes
    ''' worked on the first day) the site's state loaded and ExportPayroll run; the messages come back.
    ''' </summary>
    Private Shared Function ExportRun(dir As String, format As modEnums.enmPayrollFormat, myob As clGlobalSettings.MyobSettings, ParamArray stores As Object()()) As String()
        Dim db As PayrollExporter.IAppInfo = Nothing
        Dim messages As New List(Of String)
        For Each store In stores
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", CStr(store(2))))
            Dim sheet = Submitted(dir, staff, 0, 0, CInt(store(3)))
            _comodFiles.GarviDex.Sites.Add(New clGarviDexSettings.clSite With {.SiteName = "otherstore", .FullSiteName = "Other Store"})
            _comodFiles.GarviDex.PayrollFormat = format
            If db Is Nothing Then db = StoreExporter(dir, myob)
            messages.Add(ExportStore(dir, myob, staff, sheet, False, CStr(store(1)), db, CStr(store(0))))
        Next
        Return messages.ToArray
    End Function

    ''' <summary>A PaysOnline export as RunPayrollExport calls PerformExport, with AllocTSToDay set; the file's lines.</summary>
    Private Shared Function AllocatedToDays(dir As String, staff As Core.StaffList, submitted As clSubmitted) As String()
        _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.PAYS_ONLINE
        Dim item As New clSubmittedItem("", "", "Harbour Cafe", Nothing, submitted, Nothing, "harbourcafe", "Harbour Cafe", Monday, True, "", "", "", "", New Core.CustomisedAward)
        Dim ok As Boolean
        Call New PayrollExporter().PerformExport(Nothing, False, _comodFiles.GarviDex, Mapped("Ord", "ORD", "OT15", "OT15"), dir, New Core.PayDetails, staff, item, ok, "", "", _comodMain.enumJobSplitType.NONE, "", "", True, Monday, "", Nothing, False, True, True, False)
        Assert.True(ok)
        Return File.ReadAllLines(Path.Combine(dir, "Harbour Cafe_20250309.txt"))
    End Function

    Private Shared Function Mapped(ParamArray pairs As String()) As clGlobalSettings.MyobSettings
        Dim m As New clGlobalSettings.MyobSettings
        m.Mappings = New List(Of clGlobalSettings.MyobSettings.clMapping)
        For i = 0 To pairs.Length - 1 Step 2
            m.Mappings.Add(New clGlobalSettings.MyobSettings.clMapping("", "Casual", pairs(i), pairs(i + 1)))
        Next
        Return m
    End Function

    Private Shared Function TempDir() As String
        Dim dir = Path.Combine(Path.GetTempPath, "payroll-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Private Shared Function Field(target As Object, name As String) As Object
        Dim t = target.GetType
        Do
            Dim p = t.GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(target)
            Dim f = t.GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(target)
            t = t.BaseType
        Loop
    End Function

    ''' <summary>Runs the form's own handler as its event would.</summary>
    Private Shared Sub Handle(target As Object, name As String)
        Dim t = target.GetType
        Do Until t.GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly) IsNot Nothing
            t = t.BaseType
        Loop
        t.GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly).Invoke(target, {target, EventArgs.Empty})
    End Sub

    ''' <summary>A file format's export as the submit to file runs it, PaySauce CSV.</summary>
    <Fact>
    Public Sub PaySauceCsvHoldsEachDaysHoursUnderTheMappedCategory()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            Dim sub1 = Submitted(dir, staff, 0, 0, 450, 1, 0, 480, 1, 1, 90)

            Assert.True(RunPayrollExport(modEnums.enmPayrollFormat.PAY_SAUCE_CSV, Mapped("Ord", "Ordinary", "OT15", "/OT15"), sub1))

            ' Named by the period's last day (this path hands the class no site name).
            Dim files = Directory.GetFiles(dir)
            Assert.EndsWith(" ending 09 March 2025.csv", files.Single)
            ' Not allocated to days: the week's hours stand on its first day; "/" marks a code, not a category.
            Assert.Equal({"03 Mar 2025, E100, Ordinary, , 15.50, , ", "03 Mar 2025, E100, , OT15, 1.50, , "}, File.ReadAllLines(files(0)))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' The calendar frmExportVcal builds for the week (from its own Load and LoadLeave), saved to a
    ''' file as its Export button saves it once the user has named the file.
    ''' </summary>
    Private Shared Function VcalFile(dir As String, availability As Boolean, leave As Boolean) As String
        Using frm As New frmExportVcal(Monday, Monday.AddDays(6), availability, leave)
            Handle(frm, "frmExportVcal_Load")
            DirectCast(Field(frm, "dtFrom"), DateTimePicker).Value = Monday
            DirectCast(Field(frm, "dtTo"), DateTimePicker).Value = Monday.AddDays(6)
            frm.LoadLeave()
            Dim cal = DirectCast(Field(frm, "myLkCal"), vCalendar)
            cal.Name = frm.FullSitename("")
            Dim file = Path.Combine(dir, "cal.ics")
            Assert.True(New Utils().SaveTofile(frm, file, cal.ToString))
            Return IO.File.ReadAllText(file)
        End Using
    End Function

    Private Shared Sub VcalStaff(dir As String)
        Dim staff As New Core.StaffList
        staff.Items.Add(Person("1", "E100"))
        Submitted(dir, staff)
        GetType(PayrollExporter).Assembly.GetType("App.RosterHelpers").GetField("CurrentStaff").SetValue(Nothing, WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(staff))
        _comodFiles.Avail = New clAvailability
        _comodMain.gLeaveDates = New clsLeaveDates
    End Sub

    ''' <summary>The calendar of the staff's unavailability, one event a day, written to the file.</summary>
    <Fact>
    Public Sub VcalFileHoldsAnEventForEachUnavailableDay()
        Dim dir = TempDir()
        Try
            VcalStaff(dir)
            Dim entry = _comodFiles.Avail.Add("1")
            entry.StartDate = Monday
            entry.EndDate = Monday.AddDays(1)
            For Each d In entry.rawDays
                d.AvailabilityType = enmAvailTypes.NOT_AT_ALL
            Next

            Dim text = VcalFile(dir, True, False)

            Assert.Contains("X-WR-CALNAME:Harbour Cafe", text)
            Dim events = text.Split({"BEGIN:VEVENT"}, StringSplitOptions.None).Skip(1).ToArray
            Assert.Equal(2, events.Length)
            For d = 0 To 1
                Assert.Contains("SUMMARY:AnnLee is NOT available on this day.", events(d))
                Assert.Contains("LOCATION:Harbour Cafe", events(d))
                Assert.Contains("DTSTART:" & Monday.AddDays(d).ToString("yyyyMMdd") & "T090000", events(d))
                Assert.Contains("DTEND:" & Monday.AddDays(d).ToString("yyyyMMdd") & "T100000", events(d))
            Next
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' A calendar event whose description holds a line break, a comma and a semicolon keeps it on its
    ''' one DESCRIPTION line, escaped as the calendar format asks, so no text falls onto a line of its own.
    ''' </summary>
    <Fact>
    Public Sub VcalDescriptionWithALineBreakStaysOnItsLine()
        Dim ev As New vCalendar.vEvent("") With {.DTStart = Monday.AddHours(9), .DTEnd = Monday.AddHours(10), .Description = "Annual Leave" & vbCrLf & "Bar, Kitchen; Floor"}
        Dim lines = ev.ToString.Split({Environment.NewLine}, StringSplitOptions.None)
        Assert.Contains("DESCRIPTION:Annual Leave\nBar\, Kitchen\; Floor", lines)
    End Sub

    ''' <summary>
    ''' The employee-type mappings listed and saved by frmAttache (its grid filled on Shown, read
    ''' back on OK), then used as the staff import uses them to place an employee in a pay group.
    ''' </summary>
    <Fact>
    Public Sub AttacheMappingsSavedByTheFormPlaceAnEmployeeInItsPayGroup()
        Submitted(Path.GetTempPath, New Core.StaffList)
        Dim gs As New clGlobalSettings
        gs.Meridian.Add(New clGlobalSettings.clTranslate With {.EmployTypePrefix = "PT", .JobClassContains = "CHEF", .PayGroup = "Casual"})
        gs.Meridian.Add(New clGlobalSettings.clTranslate With {.EmployTypePrefix = "FT", .JobClassContains = "WAIT", .PayGroup = "Casual"})
        Using frm As New frmAttache(False, gs)
            frm.Show()
            Application.DoEvents()
            Handle(frm, "btnOK_Click")
        End Using

        Dim groups = _comodFiles.Groups.GetPayGroupAt(Monday)
        Assert.Equal({"PT|CHEF|Casual", "FT|WAIT|Casual"}, gs.Meridian.Select(Function(m) m.EmployTypePrefix & "|" & m.JobClassContains & "|" & m.PayGroup).ToArray)
        Assert.Equal("Casual", gs.AttacheGroupTranslate(groups, "Head Chef", "Part time PT"))
        Assert.Equal("", gs.AttacheGroupTranslate(groups, "Head Chef", "FT"))
    End Sub

    ''' <summary>
    ''' The employee-type mappings saved by frmMeridian (its grid filled on Shown, read back on OK)
    ''' keep each four-digit type whole, and the final pay plan as its prefix.
    ''' </summary>
    <Fact>
    Public Sub MeridianMappingsSavedByTheFormKeepEachEmployeeType()
        Submitted(Path.GetTempPath, New Core.StaffList)
        Dim gs As New clGlobalSettings
        For Each t In {"0008", "0011", "FP"}
            gs.Meridian.Add(New clGlobalSettings.clTranslate With {.EmployTypePrefix = t, .JobClassContains = "NURSE", .PayGroup = "Casual"})
        Next
        Using frm As New frmMeridian(False, modEnums.enmPayrollFormat.MICROPAY_MERIDIAN, gs)
            ' Its designer gives the grid no columns, so it gets the three its handlers use: type and pay group lists, description text.
            DirectCast(Field(frm, "grd"), uctGrid).usrAdvanced = "185" & vbTab & "Employee Type" & vbTab & "4" & vbTab & "0" & vbTab & "1" & vbLf & "185" & vbTab & "Description" & vbTab & "0" & vbTab & "0" & vbTab & "1" & vbLf & "185" & vbTab & "PayGroup" & vbTab & "4" & vbTab & "0" & vbTab & "1"
            frm.Show()
            Application.DoEvents()
            Handle(frm, "Handle_OK_Click")
        End Using

        Assert.Equal({"0008", "0011", "FP"}, gs.Meridian.Select(Function(m) m.EmployTypePrefix).ToArray)
    End Sub

    ''' <summary>
    ''' The multi-site timesheet report (GetTimeSheets) reads each submitted timesheet that the
    ''' site's timesheet list names in the period, also for a week with no roster.
    ''' </summary>
    <Fact>
    Public Sub MultiSiteTimesheetsReadTheSubmittedTimesheetOfAWeekWithNoRoster()
        WithApi(Sub(api)
                    Dim staff As New Core.StaffList
                    staff.Items.Add(Person("1", "E100"))
                    Submitted(Path.GetTempPath, staff)
                    ' The site's list names the week's submitted timesheet, which holds Monday's 7.5 hours.
                    Dim item As New Core.TimesheetListItem
                    For Each f In {"mtStartDate", "mtEndDate", "IsSubmitted"}
                        GetType(Core.TimesheetListItem).GetField(f, All).SetValue(item, If(f = "IsSubmitted", CObj(True), If(f = "mtStartDate", Monday, Monday.AddDays(6))))
                    Next
                    Dim lists As New Core.Lists
                    lists.Timesheets.Add(item)
                    Dim ts As New Core.Timesheet(Monday, Monday.AddDays(6)) With {.PayGroups = PayGroups().Current}
                    ts.Staff.Add(staff.Items(0))
                    Dim sh As New Core.Timesheet.Shift With {.StaffCode = "1"}
                    sh.Splits.Add(New Core.Timesheet.Split With {.StartTime = Monday.AddHours(8), .EndTime = Monday.AddHours(15.5)})
                    ts.Days(Monday).Shifts.Add(sh)
                    Dim site = Path.Combine(ApiData, "harbourcafe")
                    Directory.CreateDirectory(Path.Combine(site, "Lists.Timesheets"))
                    File.WriteAllText(Path.Combine(site, "Lists.Timesheets", "_.json"), Core.JSONSerialise(lists))
                    Directory.CreateDirectory(Path.Combine(site, "Timesheets"))
                    File.WriteAllText(Path.Combine(site, "Timesheets", "StartDate~3D2025-03-03.json"), Core.JSONSerialise(ts))
                    _comodMain.BridaToAPIv2_0 = api
                    ' Reading the departments then writes no user settings, whose file name is hidden text.
                    _comodFiles.AppCredentials = Nothing
                    Try
                        Using frm As New frmMultiSiteTimeSheets
                            DirectCast(Field(frm, "dtpStartDate"), DateTimePicker).Value = Monday
                            DirectCast(Field(frm, "dtpEndDate"), DateTimePicker).Value = Monday.AddDays(6)
                            frm.GetTimeSheets("harbourcafe", Nothing, staff, _comodFiles.GarviDex)

                            Dim sheets = DirectCast(Field(frm, "_submissionsByKey"), SortedList(Of String, List(Of clSubmitted)))("harbourcafe")
                            Assert.Equal(450, sheets.Single.Rows.Single.Days(0).TotalMinutes)
                        End Using
                    Finally
                        _comodMain.BridaToAPIv2_0 = Nothing
                    End Try
                End Sub)
    End Sub

    ''' <summary>
    ''' As far as it runs here: opening the staff export lists the user's site, ticked, and
    ''' the fields to export, brings the form back on screen, and leaves Save off until a staff list
    ''' is loaded (loading reads each site's files from the vendor API; saving goes through a save dialog).
    ''' </summary>
    <Fact>
    Public Sub StaffExportOpensWithTheUsersSiteAndTheFieldsListed()
        Submitted(Path.GetTempPath, New Core.StaffList)
        _comodFiles.AppCredentials = New clLocation With {.Server = "srv1", .Username = "harbourcafe"}
        _comodFiles.Access = New clAccess With {.MainSiteName = "Harbour Cafe"}
        Using frm As New frmExportStaffToXL
            frm.Show()
            Application.DoEvents()

            Dim sites = DirectCast(Field(frm, "grdsites"), C1.Win.C1FlexGrid.C1FlexGrid)
            Assert.Equal(2, sites.Rows.Count)
            ' (The hidden key column takes the server and user from the command line when there is one.)
            Assert.Equal("Harbour Cafe", CStr(sites(1, "F1")))
            Assert.Equal(True, sites(1, "fBmp"))
            Dim fields = DirectCast(Field(frm, "grdFields"), C1.Win.C1FlexGrid.C1FlexGrid)
            Assert.Equal("Work Pattern 1 Name", CStr(fields(1, "FriendlyName")))
            Assert.True(frm.Top > -5000)
            Assert.False(DirectCast(Field(frm, "butSave"), Button).Enabled)
        End Using
    End Sub

    ' ---- the rules ----

    ''' <summary>
    ''' Allocated to their own days (as RunPayrollExport asks for PaysOnline when departments are in
    ''' use), each column's day total is rounded to hundredths and the day's last column takes the
    ''' remainder, so the day still adds up. The PaysOnline file is named after the company file and
    ''' the period end.
    ''' </summary>
    <Fact>
    Public Sub HoursAllocatedToDaysKeepEachDaysTotalInTheLastColumn()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            Dim sub1 = Submitted(dir, staff, 0, 0, 20, 0, 1, 20, 1, 0, 480)
            Assert.Equal({"Lee,Ann,ORD,,,03/03/2025,0.33,E100,,,,", "Lee,Ann,OT15,,,03/03/2025,0.34,E100,,,,", "Lee,Ann,ORD,,,04/03/2025,8,E100,,,,"},
                         AllocatedToDays(dir, staff, sub1))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>A negative adjustment that the first day's hours absorb is taken off that day only.</summary>
    <Fact>
    Public Sub ANegativeAdjustmentIsTakenOffOnlyOnceWhenHoursAreAllocatedToDays()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            Dim sub1 = Submitted(dir, staff, 0, 0, 480, 1, 0, 480)
            sub1.Rows(0).Adjustments(0) = -2
            Assert.Equal({"Lee,Ann,ORD,,,03/03/2025,6,E100,,,,", "Lee,Ann,ORD,,,04/03/2025,8,E100,,,,"}, AllocatedToDays(dir, staff, sub1))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sympac with hours allocated to days: a negative adjustment that the first day's hours absorb
    ''' is taken off that day only, and the submitted timesheet keeps its adjustment.
    ''' </summary>
    <Fact>
    Public Sub SympacTakesANegativeAdjustmentOffOnlyOnceWhenHoursAreAllocatedToDays()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            Dim sub1 = Submitted(dir, staff, 0, 0, 480, 1, 0, 480)
            sub1.Rows(0).Adjustments(0) = -2
            Dim myob = Mapped("Ord", "ORD")
            myob.AllocTSToDay = True
            _comodFiles.GlobalSettings = New clGlobalSettings With {.MYOB = myob}
            _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.SYMPAC

            Assert.Equal("", ExportStore(dir, myob, staff, sub1, False, "Harbour Cafe"))

            Assert.Equal({"Employee_or_Position_ID,Organisation_Unit_Code,Calculation_Start_Date,Calculation_End_Date,Calculation_Amount", "E100,ORD,2025-03-03,6.00", "E100,ORD,2025-03-04,8.00"},
                         File.ReadAllLines(Directory.GetFiles(dir).Single))
            Assert.Equal(-2.0F, sub1.Rows(0).Adjustments(0))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' Attache: a leave column whose minutes are all an adjustment has no day to date a line by, and
    ''' adds no empty line to the file ahead of the worked hours' line.
    ''' </summary>
    <Fact>
    Public Sub AttacheLeaveOfAdjustmentsOnlyAddsNoEmptyLine()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            Dim sub1 = Submitted(dir, staff, 0, 1, 90)
            sub1.Rows(0).Adjustments(0) = 2
            Dim pg = _comodFiles.Groups.GetPayGroupAt(Monday)
            pg.Columns(pg.IndexOfColumn("Ord")).IsLeave = True
            _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.ATTACHE
            ' Exported by pay group batch, the site's own (the default batch).
            _comodFiles.GarviDex.UsePayGroupBatches = True
            _comodFiles.GarviDex.MYOBByBatch = True
            _comodFiles.GarviDex.Sites(0).PayGroupBatch = ""

            Assert.Equal("", ExportStore(dir, Mapped("Ord", "ANNUAL", "OT15", "OVERTIME"), staff, sub1, False, "Harbour Cafe"))

            Dim lines = File.ReadAllLines(Directory.GetFiles(dir, "*empire.csv").Single)
            Assert.Equal(1, lines.Length)
            Assert.StartsWith("JOB" & vbTab & vbTab & "E100", lines(0))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sapphire One in a central export: one exporter writes each store's file in turn, and the
    ''' second store's file holds that store's hours only, as when it is exported on its own.
    ''' </summary>
    <Fact>
    Public Sub SapphireOneWritesEachStoresFileWithThatStoresHoursOnly()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            Dim first = Submitted(dir, staff, 0, 0, 480)
            Dim second = Submitted(dir, staff, 1, 1, 90)
            Dim myob = Mapped("Ord", "ORD", "OT15", "OT15")
            myob.CompanyFiles = New List(Of clGlobalSettings.MyobSettings.clCoFile) From {New clGlobalSettings.MyobSettings.clCoFile With {.SiteName = "harbourcafe", .CompanyFile = dir}}
            _comodFiles.GarviDex.CentralisedPayrollBureau = True
            _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.SAPPHIRE_ONE
            Dim secondFile = Path.Combine(dir, "North_For_20250303.xml")
            Assert.Equal("", ExportStore(dir, myob, staff, second, False, "North"))
            Dim alone = File.ReadAllText(secondFile)
            File.Delete(secondFile)

            Dim db = StoreExporter(dir, myob)
            Assert.Equal("", ExportStore(dir, myob, staff, first, False, "South", db))
            Assert.Equal("", ExportStore(dir, myob, staff, second, False, "North", db))

            Assert.Contains("OT15", alone)
            Assert.Equal(alone, File.ReadAllText(secondFile))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>A member whose termination date lies after the period keeps the wage rate the export pays.</summary>
    <Fact>
    Public Sub StaffLeavingAfterThePeriodKeepTheirWageRate()
        Dim staff As New Core.StaffList
        staff.Items.Add(Person("1", "E100"))
        staff.Items(0).TerminationDate.Set = True
        staff.Items(0).TerminationDate.Value = Monday.AddDays(30)
        Assert.Equal(30.0F, Submitted(Path.GetTempPath, staff, 0, 0, 60).GetWageRate(staff.Items(0).Code))
    End Sub

    ''' <summary>
    ''' Only this site's payroll staff reach the file: staff whose first site is another store, staff
    ''' off the payroll and staff terminated before the period are left out.
    ''' </summary>
    <Fact>
    Public Sub OnlyThisSitesCurrentPayrollStaffReachTheFile()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            staff.Items.Add(Person("2", "E200"))
            staff.Items(1).Sites.Add("otherstore")
            staff.Items.Add(Person("3", "E300"))
            staff.Items(2).IsNonPayroll = True
            staff.Items.Add(Person("4", "E400"))
            staff.Items(3).TerminationDate.Set = True
            staff.Items(3).TerminationDate.Value = Monday.AddDays(-1)
            Dim sub1 = Submitted(dir, staff, 0, 0, 60)

            Assert.True(RunPayrollExport(modEnums.enmPayrollFormat.PAY_SAUCE_CSV, Mapped("Ord", "Ordinary"), sub1))

            Assert.Equal({"03 Mar 2025, E100, Ordinary, , 1.00, , "}, File.ReadAllLines(Directory.GetFiles(dir).Single))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' A parallel run writes every staff member of the store under the parallel payroll code, also
    ''' when the store's staff list (a central export's other site) is longer than this site's.
    ''' </summary>
    <Fact>
    Public Sub AParallelRunWritesEachStaffMembersParallelCode()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            staff.Items.Add(Person("2", "E200"))
            staff.Items(0).ParallelPayrollCode = "P100"
            staff.Items(1).ParallelPayrollCode = "P200"
            Dim sub1 = Submitted(dir, staff, 0, 0, 60)
            _comodFiles.StaffAPI = New Core.StaffList
            _comodFiles.StaffAPI.Items.Add(staff.Items(0))
            _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.PAY_SAUCE_CSV

            Assert.Equal("", ExportStore(dir, Mapped("Ord", "Ordinary"), staff, sub1, True, "Harbour Cafe"))

            Assert.Equal({"03 Mar 2025, P100, Ordinary, , 1.00, , ", "03 Mar 2025, P200, Ordinary, , 1.00, , "},
                         File.ReadAllLines(Path.Combine(dir, "Harbour Cafe ending 09 March 2025.csv")))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' A day's leave becomes one calendar event from its first split's start to its last split's end,
    ''' described with the leave type; leave of someone not on the staff list is left out.
    ''' </summary>
    <Fact>
    Public Sub VcalLeaveEventRunsFromTheFirstSplitToTheLast()
        Dim dir = TempDir()
        Try
            VcalStaff(dir)
            For Each code In {"1", "9"}
                ' As the program builds a day's leave: the first split makes the shift, the next is added.
                Dim shift As New modSubmitted.clShiftStruct(New clSubmitted.clPaidSplit(New clPeriod(New clTime(540), New clTime(720)), "Annual Leave", "", "Annual Leave", False, False, Nothing))
                shift.AddMinutes(New clSubmitted.clPaidSplit(New clPeriod(New clTime(780), New clTime(1020)), "Annual Leave", "", "Annual Leave", False, False, Nothing), False)
                _comodMain.gLeaveDates.addLeaveDate(New clsLeaveDates.clsLeaveDate(code, Monday.AddDays(2), shift))
            Next

            Dim events = VcalFile(dir, False, True).Split({"BEGIN:VEVENT"}, StringSplitOptions.None).Skip(1).ToArray

            Assert.Single(events)
            Assert.Contains("Annual Leave", events(0).Split({"SUMMARY:"}, StringSplitOptions.None)(1).Split(ControlChars.Lf)(0))
            Assert.Contains("DTSTART:20250305T090000", events(0))
            Assert.Contains("DTEND:20250305T170000", events(0))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' With mappings kept by site (MYOBBySite), the employee card check finds a column mapped under
    ''' the store's own name, or under the main site the store's payroll is run with, and so does
    ''' not report it as unmapped.
    ''' </summary>
    <Fact>
    Public Sub MappingsKeptBySiteAreFoundUnderTheStoreOrItsPayrollSite()
        Dim staff As New Core.StaffList
        staff.Items.Add(Person("1", "E100"))
        Dim sub1 = Submitted(Path.GetTempPath, staff, 0, 0, 60)
        _comodFiles.GarviDex.MYOBBySite = True
        Dim payUse = _comodFiles.Groups.GetPayGroupAt(Monday)
        ' The employee's card as read from the payroll: one hourly category.
        Dim cards As New clDBEmpInfo
        cards.Add("E100", "Lee", "Ann", False, 30, "Ordinary", True, 38, True, "Ordinary", "")
        Dim card = cards(0)
        For Each siteAndPayrollSite In {({"harbourcafe", ""}), ({"harbourcafe", "harbourmain"})}
            Dim batch = If(siteAndPayrollSite(1) = "", siteAndPayrollSite(0), siteAndPayrollSite(1))
            Dim mappings As New List(Of clGlobalSettings.MyobSettings.clMapping) From {New clGlobalSettings.MyobSettings.clMapping(batch, "Casual", "Ord", "Ordinary")}
            Dim noMap = ""

            Dim needs = card.NeedsWages(noMap, _comodFiles.GarviDex, payUse, New Core.CustomisedAward, New Core.PayDetails, Monday, "", staff.Items(0), sub1.Columns,
                                        payUse.Groups.Single, sub1, mappings, siteAndPayrollSite(0), False, siteAndPayrollSite(1))

            Assert.Equal("", noMap)
            Assert.Equal("", needs)
        Next
    End Sub

    ''' <summary>
    ''' MYOB Advanced CSV, a central export of two stores through one class: each store's sheet, named
    ''' after its company file, holds that store's staff only, with the hours as a number.
    ''' </summary>
    <Fact>
    Public Sub MyobAdvancedCsvSheetHoldsEachStoresOwnHours()
        Dim dir = TempDir()
        Try
            Dim myob = Mapped("Ord", "ORD")
            myob.CompanyFiles = New List(Of clGlobalSettings.MyobSettings.clCoFile) From {
                New clGlobalSettings.MyobSettings.clCoFile With {.SiteName = "harbourcafe", .CompanyFile = "HC"},
                New clGlobalSettings.MyobSettings.clCoFile With {.SiteName = "northcafe", .CompanyFile = "NC"}}
            Dim db As PayrollExporter.IAppInfo = New clDB_MYOB_Advanced_CSV
            Assert.True(db.Initialise(Nothing, myob, dir, Monday.AddDays(6)))
            For Each store In {New With {.Site = "harbourcafe", .Code = "100", .Minutes = 450}, New With {.Site = "northcafe", .Code = "200", .Minutes = 300}}
                Dim staff As New Core.StaffList
                staff.Items.Add(Person(store.Code, store.Code))
                Dim sub1 = Submitted(dir, staff, 0, 0, store.Minutes)
                _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV
                _comodFiles.GarviDex.CentralisedPayrollBureau = True
                Assert.Equal("", ExportStore(dir, myob, staff, sub1, False, store.Site, db, store.Site))
            Next

            For Each sheet In {New With {.File = "HC", .Code = "100", .Hours = 7.5}, New With {.File = "NC", .Code = "200", .Hours = 5.0}}
                Using grid As New C1.Win.C1FlexGrid.C1FlexGrid
                    grid.LoadExcel(Path.Combine(dir, sheet.File & " Timesheets 2025-03-09.xls"))
                    Assert.Equal(2, grid.Rows.Count)
                    Assert.Equal({"Employee ID", "Employee Name", "Earning Type", "Hours"}, {CStr(grid(0, 0)), CStr(grid(0, 1)), CStr(grid(0, 2)), CStr(grid(0, 5))})
                    Assert.Equal({sheet.Code, "Ann Lee", "ORD", sheet.Code}, {CStr(grid(1, 0)), CStr(grid(1, 1)), CStr(grid(1, 2)), CStr(grid(1, 7))})
                    Assert.Equal(sheet.Hours, CDbl(grid(1, 5)))
                End Using
            Next
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' Preceda: a column mapped to a "$" pay code is written under the code that follows the "$",
    ''' with the store's hours in hundredths, after the period's header line.
    ''' </summary>
    <Fact>
    Public Sub PrecedaFileHoldsTheHoursUnderTheDollarCode()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "100"))
            Dim sub1 = Submitted(dir, staff, 0, 0, 450)
            _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.PRECEDA
            Dim myob = Mapped("Ord", "$12")
            myob.CompanyFiles = New List(Of clGlobalSettings.MyobSettings.clCoFile) From {New clGlobalSettings.MyobSettings.clCoFile With {.SiteName = "harbourcafe", .CompanyFile = "HC", .JobNumber = "J1"}}
            Dim db = StoreExporter(dir, myob)

            Assert.Equal("", ExportStore(dir, myob, staff, sub1, False, "Harbour Cafe", db))
            db.Finalise(myob)

            Assert.Equal({"H~""09/03/2025""~""  HC""~""W""~""09/03/202509/03/202509/03/2025""",
                          vbTab & "~""000100""~""12750~""03/03/2025""~""03/03/2025""~~~J1~"},
                         File.ReadAllLines(Path.Combine(dir, "Preceda")))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' Norvotor, a PrideNex store: each mapped column's hours are one quoted line of the store's
    ''' file, under the item type named before the "~" of the mapping.
    ''' </summary>
    <Fact>
    Public Sub NorvotorFileHoldsOneLineForEachColumnsHours()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "100"))
            Dim sub1 = Submitted(dir, staff, 0, 0, 450, 1, 1, 90)
            _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.NORVOTOR
            Dim myob = Mapped("Ord", "Timesheet Column~ORD", "OT15", "Hours~OT15")
            myob.CompanyFiles = New List(Of clGlobalSettings.MyobSettings.clCoFile) From {New clGlobalSettings.MyobSettings.clCoFile With {.SiteName = "WA_PrideNex", .CompanyFile = "PN"}}
            Dim db = StoreExporter(dir & Path.DirectorySeparatorChar, myob)

            Assert.Equal("", ExportStore(dir, myob, staff, sub1, False, "PrideNex WA", db, "WA_PrideNex"))

            Assert.Equal({"""100"",""TIMESHEET COLUMN"",""ORD"",""7.50"",", """100"",""HOURS"",""OT15"",""1.50"","},
                         File.ReadAllLines(Path.Combine(dir, "Roster_CloudPayroll_PrideNex_And_Arrow_Comms_PN_2025_03_03.txt")))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' A worked column with no payroll mapping stops the export before any file is written, and the
    ''' message names the pay group and column (PerformExport shows it; ExportPayroll returns it).
    ''' </summary>
    <Fact>
    Public Sub AnUnmappedColumnStopsTheExportAndNamesTheColumn()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            Dim sub1 = Submitted(dir, staff, 0, 0, 60, 0, 1, 30)
            Dim myob = Mapped("Ord", "Ordinary")
            _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.PAY_SAUCE_CSV

            Dim message = ExportStore(dir, myob, staff, sub1, False, "")

            Assert.Contains("Casual - OT15 is required for the column name for this Time Sheet.", message)
            Assert.Empty(Directory.GetFiles(dir))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' The timesheet summary printed with the payroll (SummaryData) leaves the wage of a member hidden
    ''' from non-admins blank for a user without admin financials, and its wage total holds only the
    ''' wages it shows.
    ''' </summary>
    <Fact>
    Public Sub SummaryWageTotalHoldsOnlyTheWagesTheUserMaySee()
        Dim dir = TempDir()
        Dim access = _comodFiles.Access
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            staff.Items.Add(Person("2", "E200"))
            staff.Items(1).HideFromNonAdminUsers = True
            ' Monday's 8 hours in the last column, OT15: 360 for member 1 and 300 for member 2.
            Dim sub1 = Submitted(dir, staff, 0, 1, 480)
            sub1.Columns(1).UseInBudgetCalcs = True
            For Each row In sub1.Rows
                row.Days(0).PaidSplits(0).rawTSColumns(1).rawBeforeBonus = If(row.StaffCode = "1", 360, 300)
            Next
            _comodFiles.Access = New clAccess
            _comodFiles.GlobalSettings = New clGlobalSettings

            Dim section = _comodMain.SummaryData("harbourcafe", Monday, sub1.Staff, "Harbour Cafe", False, sub1, _comodFiles.Groups.GetPayGroupAt(Monday), "", True, True, True, False, False, False)

            ' The last cell of the totals line is the wage total.
            Dim totals = section.Rows(section.Rows.Count - 1)
            Assert.Equal(360.0, CDbl(totals.Cells(totals.Cells.Count - 1).Body.Text))
        Finally
            _comodFiles.Access = access
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' Crystel Payroll CSV: the stores of one run share the month's file, which keeps every store's
    ''' lines under its header line, in the chosen folder.
    ''' </summary>
    <Fact>
    Public Sub CrystelFileKeepsEveryStoreOfTheRunUnderItsHeader()
        Dim dir = TempDir()
        Try
            Assert.Equal({"", ""}, ExportRun(dir, modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV, Mapped("Ord", "Ordinary"),
                                             New Object() {"harbourcafe", "Harbour Cafe", "E100", 60}, New Object() {"otherstore", "Other Store", "E200", 90}))

            Assert.Equal({"Employee,Date,Department,Hrs,Diff_Hrs,", "03/03/2025,Ann Lee,Ordinary,,,1", "03/03/2025,Ann Lee,Ordinary,,,1.5"},
                         File.ReadAllLines(Path.Combine(dir, "Payroll March 2025.csv")))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>Accentis: each store of a run gets a file of its own lines only.</summary>
    <Fact>
    Public Sub AccentisFileOfALaterStoreHoldsOnlyThatStoresLines()
        Dim dir = TempDir()
        Try
            Assert.Equal({"", ""}, ExportRun(dir, modEnums.enmPayrollFormat.ACCENTIS, Mapped("Ord", "ORD"),
                                             New Object() {"harbourcafe", "Harbour Cafe", "E100", 60}, New Object() {"otherstore", "Other Store", "E200", 90}))

            Assert.Equal({"E100,,03032025,,,,,1,,ORD,,30"}, File.ReadAllLines(Path.Combine(dir, "Harbour Cafe 09 Mar 2025.csv")))
            Assert.Equal({"E200,,03032025,,,,,1.5,,ORD,,30"}, File.ReadAllLines(Path.Combine(dir, "Other Store 09 Mar 2025.csv")))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' Employment Innovations: each column's hours on each day, in each department, is one record on
    ''' a line of its own below the header line, with no empty lines between.
    ''' </summary>
    <Fact>
    Public Sub EmploymentInnovationsWritesEachRecordOnItsOwnLine()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            Dim sub1 = Submitted(dir, staff, 0, 0, 450, 0, 1, 30, 1, 0, 480)
            ' The first day's two splits are worked in two departments, each with one column's hours.
            sub1.Rows(0).Days(0).PaidSplits(0).Department = "Kitchen"
            sub1.Rows(0).Days(0).PaidSplits(1).Department = "Bar"
            Dim myob = Mapped("Ord", "ORD", "OT15", "OT")
            myob.CompanyFiles.Add(New clGlobalSettings.MyobSettings.clCoFile With {.SiteName = "harbourcafe", .CompanyFile = "HC"})
            _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS
            ' The class takes the award of the site's pay group batch, which it names only with batches on.
            _comodFiles.GarviDex.UsePayGroupBatches = True
            _comodFiles.GarviDex.MYOBByBatch = True
            _comodFiles.GarviDex.Sites(0).PayGroupBatch = ""

            Assert.Equal("", ExportStore(dir, myob, staff, sub1, False, "Harbour Cafe"))

            Dim lines = File.ReadAllLines(Directory.GetFiles(dir).Single)
            Assert.Equal("Pay Employee No., Start Date, Start Time, End Date, End Time, Breaks, Rostered Hours, Activity Code, Shift Type, Shift Link, Site ID", lines(0))
            ' Rate code, payroll code, company file, leave mark and hours of each record.
            Assert.Equal({"ORD,E100,HC,,7.5", "OT,E100,HC,,0.5", "ORD,E100,HC,,8"}, lines.Skip(1).Select(Function(l) String.Join(",", l.Split(","c).Take(5))).ToArray)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' The Employment Innovations file as ExportHelpers.ExportEmploymentInnovations writes it: each
    ''' day's worked column is a line with its hours and the day's first start and last end time; a
    ''' column mapped to NONE leaves the times blank (the hourly wage is not checked here).
    ''' </summary>
    <Fact>
    Public Sub EmploymentInnovationsCsvHoldsEachDaysHoursAndTimes()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            Dim sub1 = Submitted(dir, staff, 0, 0, 450, 2, 0, 480, 4, 1, 60)
            Dim myob = Mapped("Ord", "ORD", "OT15", "NONE")
            myob.CompanyFiles = New List(Of clGlobalSettings.MyobSettings.clCoFile) From {New clGlobalSettings.MyobSettings.clCoFile With {.SiteName = "Harbour Cafe", .CompanyFile = "HC01"}}

            Assert.True(New clExportEmploymentInnovations().WriteFile(Nothing, False, myob, WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(staff), dir, Monday, sub1, _comodFiles.Depts, "", "Harbour Cafe", "", False, New Core.CustomisedAward))

            ' After the header: code, employee, company file, job, leave, hours, hourly wage, start, end, date.
            Dim lines = File.ReadAllLines(Path.Combine(dir, "EmploymentInnovations_09-03-2025.csv")).Skip(1).Select(Function(l) l.Split(","c)).ToArray
            Assert.Equal({"ORD|E100|HC01|||7.5|8:00|16:00", "ORD|E100|HC01|||8|8:00|16:00", "NONE|E100|HC01|||1||"}, lines.Select(Function(f) String.Join("|", f.Take(6).Concat(f.Skip(7).Take(2)))).ToArray)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' The PAYPAC file as ExportHelpers.ExportPaypac writes it, for a timesheet with hours in a column
    ''' that the pay group in use no longer holds: that column is left out and the others are written.
    ''' </summary>
    <Fact>
    Public Sub PaypacSkipsAColumnThatThePayGroupNoLongerHolds()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            Dim sub1 = Submitted(dir, staff, 0, 0, 450, 1, 1, 60)
            Dim pgs As New Core.PayGroups
            pgs.Current.Columns.Add(New Core.PayGroup.Column With {.Name = "Ord", .Mult = 1})
            pgs.Current.Groups.Add(New Core.Group With {.Name = "Casual"})
            _comodFiles.Groups = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupsFormat(pgs)

            Assert.True(New clExportPAYPAC().WriteFile(Nothing, "harbourcafe", New List(Of clGarviDexSettings.clDepartment), WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(staff), dir, Monday, sub1, True, True, False, New Core.CustomisedAward))

            Dim lines = File.ReadAllLines(Path.Combine(dir, "paypac.txt")).Skip(2).ToArray
            Assert.Equal(1, lines.Length)
            Assert.EndsWith(vbTab & "7.50" & vbTab & "U", lines(0))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>Timesheet accruals (ApplyGroupAccrualAdjustments, as ProcessAccrualsAndRecordOnLockedTimesheet runs it): an accrual on worked hours with a cap adds only the room left under the cap when the period passes it.</summary>
    <Fact>
    Public Sub ColumnAccrualPastItsCapAddsOnlyTheRoomLeft()
        Dim dir = TempDir()
        Try
            Dim staff As New Core.StaffList
            staff.Items.Add(Person("1", "E100"))
            ' Monday: 900 minutes in OT15, the column the accrual is paid on; the cap is 600.
            Dim sheet = Submitted(dir, staff, 0, 1, 900)
            Dim pg = _comodFiles.Groups.GetPayGroupAt(Monday)
            pg.Groups(0).Accruals.Add(New clGroups.clAccrual With {.Name = "Annual Leave", .Basis = modEnums.enmAccrualBasis.nz_accrue_worked, .AddTSCol = "OT15", .MaxMins = 600})
            Dim member As New Core.StaffListItemWithState With {.PayGroup = "Casual", .OldStaffCode = "1"}
            GetType(Core.APICustomMongoListMember(Of Long)).GetField("_id", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(member, 1L)
            member.Sites.Add("harbourcafe")
            Dim states As New Core.StaffListWithStates
            states.Items.Add(member)
            Dim adjustments As New Core.AccrualsList
            GetType(AccrualUtilsv2_0.modAPIAccrualv2_0).InvokeMember("ApplyGroupAccrualAdjustments", All Or Reflection.BindingFlags.InvokeMethod, Nothing, Nothing,
                New Object() {"harbourcafe", adjustments, sheet, pg, states, Monday, Monday.AddDays(6), False})
            Assert.Equal(600.0F, adjustments.Items(0).Items("Annual Leave").Single.Minutes)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' HR3: reading a pay run (GetPayRun, after its sign-in) asks the service for the pay runs and
    ''' hands back what it sends, and posts nothing, so no pay run is made. The service is a
    ''' stand-in on 127.0.0.1 that the requests reach as their proxy.
    ''' </summary>
    <Fact>
    Public Sub Hr3PayRunIsReadWithoutPostingOne()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim seen As New List(Of String)
        Dim server As New Threading.Thread(
            Sub()
                Try
                    Do
                        Using client = listener.AcceptTcpClient, stream = client.GetStream
                            Dim reader As New StreamReader(stream, Text.Encoding.ASCII)
                            Dim request = reader.ReadLine, line = "", length = 0, hash = False
                            Do
                                line = reader.ReadLine
                                If line.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then length = CInt(line.Substring(15).Trim)
                                If line.StartsWith("X-HASH:", StringComparison.OrdinalIgnoreCase) Then hash = True
                                If line.StartsWith("Expect:", StringComparison.OrdinalIgnoreCase) Then stream.Write(Text.Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf), 0, 25)
                            Loop Until line = ""
                            If length > 0 Then reader.ReadBlock(New Char(length - 1) {}, 0, length)
                            SyncLock seen
                                seen.Add(request)
                            End SyncLock
                            Dim body = If(request.Contains("/login "), If(hash, "token1", "nonce1"), If(request.StartsWith("GET") AndAlso request.Contains("/payruns "), "[{""Description"":""Roster_Harbour Cafe_20250303""}]", "{}"))
                            Dim reply = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: application/json" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & body)
                            stream.Write(reply, 0, reply.Length)
                        End Using
                    Loop
                Catch ex As Net.Sockets.SocketException
                Catch ex As ObjectDisposedException
                End Try
            End Sub) With {.IsBackground = True}
        server.Start()
        Dim proxy = Net.WebRequest.DefaultWebProxy
        Dim access = _comodFiles.Access
        Try
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & CType(listener.LocalEndpoint, Net.IPEndPoint).Port)
            _comodFiles.Access = New clAccess
            _comodFiles.LocOpts = New clLocOpts
            Dim args As Object() = {New clGlobalSettings.MyobSettings, False, "http://harbourcafe", "", ""}

            Assert.True(CBool(Run("WelroDex.HR3._comodHR3", "GetPayRun", args)), CStr(args(4)))

            Assert.Equal("[{""Description"":""Roster_Harbour Cafe_20250303""}]", CStr(args(3)))
            SyncLock seen
                Assert.DoesNotContain(seen, Function(l) l.StartsWith("POST"))
                Assert.StartsWith("GET http://harbourcafe.", seen.Last)
                Assert.Contains("/api/v1/payruns ", seen.Last)
            End SyncLock
        Finally
            Net.WebRequest.DefaultWebProxy = proxy
            _comodFiles.Access = access
            listener.Stop()
        End Try
    End Sub

End Class
