' Builds a job-costing report as a DataTable from per-site timesheets, optionally merged with or
' replaced by timesheets filled from rosters. PopulateReportGeneratorDatatable runs a fixed
' sequence: it collects pay-group column headings into listOfColumnHeadings, creates the table
' schema from them, passes every shift split and timesheet adjustment through the filters and cost
' rules into SplitsDataFill and DataRowDTAdd, and then swaps the table for a sorted copy. All
' inputs come from the JobCostingSettings given to the constructor, whose data map holds one
' JobCostingSiteRelatedData per site code. DataRowDTAdd merges values into one row per site,
' staff, day and shown grouping columns, so hours and costs from several splits add up in that
' row. PopulateReportGeneratorDatatable_Original builds the same kind of table inline in one
' method, with its own filter and hour rules.
Imports ObsaTo
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0._Split

Namespace WelroDex
Public Class clRGJobCosting
    ''' <summary>
    ''' Its Squote and EscapeSql calls build the quoted literals in DataRowDTAdd's row-lookup
    ''' filter; no other method here uses it.
    ''' </summary>
    Dim oUtils As New Utils
    ''' <summary>
    ''' The constructor replaces this, so the initializer's instance is discarded. Every method
    ''' reads options through it and reaches per-site inputs as data(site).
    ''' </summary>
    Private oSettings As New JobCostingSettings
    ''' <summary>
    ''' Maps each pay-group column Name to its caption, which is the alias when one is set and the
    ''' name otherwise. It is reset at the start of each populate call, filled by
    ''' ColumnHeadingsFromPaygroupGet and read by FieldsBuild. Its sorted key order is therefore the
    ''' left-to-right order of the pay columns in the table.
    ''' </summary>
    Public listOfColumnHeadings As New SortedList(Of String, String)

    ''' <summary>
    ''' Listeners receive a 1-based site position, the number of selected sites and a status text.
    ''' The event is raised once per selected site, including sites that are absent from data.
    ''' </summary>
    Public Delegate Sub ProgressUpdateHandler(ByVal done As Long, ByVal todo As Long, ByVal txtInfo As String)

    Public Event ProgressUpdated As ProgressUpdateHandler

    ''' <summary>
    ''' Timesheet reports the stored timesheets and fills them from rosters only when both
    ''' backFillFromRoster and includeIncompleteTimesheet are set. Roster reports only timesheets
    ''' built from rosters that overlap the selected dates; stored timesheets serve only as the base
    ''' that each roster is filled into.
    ''' </summary>
    Public Enum eViewMode As Integer
        Timesheet = 0
        Roster = 1
    End Enum

    ''' <summary>
    ''' Holds the inputs for one site, stored in JobCostingSettings.data under the site code. The
    ''' caller fills these fields and the report reads them, except that siteTimesheets can be
    ''' changed in place: AllFieldsBuild sets missing pay groups, and roster back-fill replaces or
    ''' adds entries.
    ''' </summary>
    Public Class JobCostingSiteRelatedData
        Public siteBridaToAPIUse As Core
        Public siteNames As String
        Public siteTimesheets As List(Of Core.Timesheet)
        Public siteRosters As List(Of Core.Roster)
        Public siteGarvidex As Core.GarviDexSettings
        Public sitePayGroups As Core.PayGroups
        Public sitePayDetails As Core.PayDetails
        Public siteLocalHolidays As Core.PubHols
        Public sitePublicHolidays As Core.PubHols
        Public customisedAwards As Core.CustomisedAward
        Public siteStaffList As Core.StaffList
        Public siteUserSettings As Core.UserSettings
        Public siteDepartments As Core.Departments
        ''' <summary>
        ''' restrictDepartments, allDepartmentsAccessible and accessibleDepartments decide, through
        ''' DepartmentsCheck, whether a staff member's rows may appear. canSeeFinancials and
        ''' canSeeAdminFinancials decide whether costs are kept or set to zero.
        ''' </summary>
        Public restrictDepartments As Boolean
        Public allDepartmentsAccessible As Boolean
        Public accessibleDepartments As List(Of String)
        Public canSeeFinancials As Boolean
        Public canSeeAdminFinancials As Boolean

        Public Sub New()
            ' The API object starts with empty strings and zero values. Only its routing server is
            ' set here, from the global testing mode and server setting, before FillFromRoster
            ' hands it to the roster fill.
            siteBridaToAPIUse = New Core("", "", 0, False, "")
            siteBridaToAPIUse.SetRoutingServer(_comodMain.gbTestingMode, _comodMain.gsApiServer)
            siteNames = ""
            siteTimesheets = New List(Of Core.Timesheet)
            siteRosters = New List(Of Core.Roster)
            siteGarvidex = New Core.GarviDexSettings
            sitePayGroups = New Core.PayGroups
            sitePayDetails = New Core.PayDetails
            siteLocalHolidays = New Core.PubHols
            sitePublicHolidays = New Core.PubHols
            customisedAwards = New Core.CustomisedAward
            siteStaffList = New Core.StaffList
            siteUserSettings = New Core.UserSettings
            siteDepartments = New Core.Departments
            ' These defaults leave department access open and hide all costs until the caller
            ' grants financial visibility.
            restrictDepartments = False
            allDepartmentsAccessible = True
            accessibleDepartments = New List(Of String)
            canSeeFinancials = False
            canSeeAdminFinancials = False
        End Sub
    End Class

    ''' <summary>
    ''' Options for one report run. The constructor keeps a reference to this object, so changes the
    ''' caller makes after construction are seen by the next populate call.
    ''' </summary>
    Public Class JobCostingSettings
        Public viewMode As eViewMode
        Public selectedStartDate As Date
        Public selectedEndDate As Date
        Public selectedSites As List(Of String)
        Public localDateTime As DateTime
        Public showJobNumber As Boolean
        Public showDepartment As Boolean
        Public showRole As Boolean
        Public showPaidValues As Boolean
        Public showShifts As Boolean
        Public showAllHours As Boolean
        Public showSurnameFirst As Boolean
        Public selectedDepartments As List(Of String)
        Public selectedRoles As List(Of String)
        ''' <summary>
        ''' Maps a site code to the staff codes to include. An empty map lets every staff member
        ''' through, while a non-empty map excludes all staff at sites that are not keys.
        ''' </summary>
        Public selectedStaff As SortedList(Of String, List(Of String))
        Public isPayroll As Boolean
        Public includeIncompleteTimesheet As Boolean
        Public jobCostByRole As Boolean
        Public jobCostByDepartment As Boolean
        Public backFillFromRoster As Boolean
        Public includeNonPayrollStaff As Boolean
        Public includePayrollStaff As Boolean
        ''' <summary>
        ''' When set, ShiftsCheck drops only staff terminated before the day being reported, whereas
        ''' PopulateReportGeneratorDatatable_Original drops anyone whose termination date is set.
        ''' </summary>
        Public inclideNonTerminatedStaff As Boolean
        ''' <summary>
        ''' Keyed by the same site codes that appear in selectedSites.
        ''' </summary>
        Public data As SortedList(Of String, JobCostingSiteRelatedData)
    End Class

    ''' <summary>
    ''' Minutes for one whole split: TotalMinutes is its full length, and CountedMinutes is that
    ''' same length when the split's role counts toward worked hours and 0 otherwise.
    ''' </summary>
    Private Class MinuteTotals
        Public TotalMinutes As Long = 0
        Public CountedMinutes As Long = 0
    End Class

    ''' <summary>
    ''' JobCostingSettings is a class, so this stores the caller's object rather than a copy.
    ''' </summary>
    Public Sub New(ByVal jobCostingSettings As JobCostingSettings)
        oSettings = jobCostingSettings
    End Sub

    ''' <summary>
    ''' readFromServer affects only whether FillFromRoster applies the roster fill call. The
    ''' returned table is the sorted copy made by TimeSheetsBuild, or the schema-only table when no
    ''' rows were added.
    ''' </summary>
    Public Function PopulateReportGeneratorDatatable(ByVal readFromServer As Boolean) As DataTable
        Dim dt As DataTable
        Dim i As Int32
        Dim maxSites As Int32
        Dim site As String

        dt = New DataTable
        listOfColumnHeadings = New SortedList(Of String, String)

        ' Sites missing from data contribute no headings here, and TimesheetsFill skips them
        ' again.
        maxSites = oSettings.selectedSites.Count - 1
        For i = 0 To maxSites
            site = oSettings.selectedSites.Item(i)
            If oSettings.data.ContainsKey(site) Then
                AllFieldsBuild(site)
            End If
        Next
        ' The order is required. FieldsBuild needs every heading before any row is added,
        ' TimesheetsFill writes into those columns, and TimeSheetsBuild replaces dt with a sorted
        ' copy through its ByRef parameter; that copy is the table returned.
        FieldsBuild(dt)
        TimesheetsFill(dt, readFromServer)
        TimeSheetsBuild(dt)

        Return dt
    End Function

    ''' <summary>
    ''' Collects headings for one site. A site with no timesheets uses the pay group active at
    ''' localDateTime, so its columns still appear in the schema.
    ''' </summary>
    Private Sub AllFieldsBuild(ByVal site As String)
        Dim sitePayGroups As Core.PayGroups
        Dim payGroup As Core.PayGroup
        Dim timesheets As List(Of Core.Timesheet)
        Dim timesheet As Core.Timesheet

        timesheets = oSettings.data.Item(site).siteTimesheets
        sitePayGroups = oSettings.data.Item(site).sitePayGroups

        If timesheets.Count = 0 Then
            payGroup = modAPIPayGroupv2_0.ActiveAt(sitePayGroups, oSettings.localDateTime)
            ColumnHeadingsFromPaygroupGet(payGroup)
        Else
            For Each timesheet In timesheets
                ' A timesheet whose pay group has no columns is given the currently active one.
                ' The assignment stays on the stored timesheet, so later reads of
                ' timesheet.PayGroups in TimesheetsFill use the same columns when matching split
                ' column indexes.
                If timesheet.PayGroups.Columns.Count = 0 Then
                    timesheet.PayGroups = modAPIPayGroupv2_0.ActiveAt(sitePayGroups, oSettings.localDateTime)
                End If
                ColumnHeadingsFromPaygroupGet(timesheet.PayGroups)
            Next
        End If
    End Sub

    Private Sub ColumnHeadingsFromPaygroupGet(ByVal payGroup As Core.PayGroup)
        Dim payGroupColumn As Core.PayGroup.Column
        Dim columnHeading As String

        ' When a name appears in several pay groups or sites, the first caption seen is kept. For
        ' example, name "OT" aliased "Overtime" in one pay group and "Time and a half" in a later
        ' one gives the caption "Overtime".
        For Each payGroupColumn In payGroup.Columns
            If String.IsNullOrEmpty(payGroupColumn.Alias) Then
                columnHeading = payGroupColumn.Name
            Else
                columnHeading = payGroupColumn.Alias
            End If
            If Not listOfColumnHeadings.ContainsKey(payGroupColumn.Name) Then
                listOfColumnHeadings.Add(payGroupColumn.Name, columnHeading)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the schema. Fixed columns come first, and the optional shift and cost columns depend
    ''' on showShifts and showPaidValues. Each heading key then adds an hours column named by the
    ''' key and, with paid values, a cost column named key &amp; "$". DataRowDTAdd writes by these
    ''' same names under the same flags.
    ''' </summary>
    Private Sub FieldsBuild(ByRef dt As DataTable)
        Dim key As String

        With dt
            .Columns.Add("dtStaffName")
            .Columns.Add("dtJobNumber")
            .Columns.Add("dtRole")
            .Columns.Add("dtPayGroup")
            .Columns.Add("dtSiteName")
            .Columns.Add("dtExternalPayrollCode")
            ' dtDate and dtDayDate are DateTime-typed. DataRowDTAdd writes a "yyyy-MM-dd" string
            ' into dtDayDate, which the column converts on assignment.
            .Columns.Add("dtDate", GetType(System.DateTime))
            .Columns.Add("dtDay")
            .Columns.Add("dtDayDate", GetType(System.DateTime))
            If oSettings.showShifts Then
                .Columns.Add("dtShift")
                .Columns.Add("dtDepartment")
                .Columns.Add("dtShiftRole")
            End If
            .Columns.Add("dtHoursNet", GetType(System.Single))
            .Columns.Add("dtHoursGross", GetType(System.Single))
            If oSettings.showPaidValues Then
                .Columns.Add("dtCosts", GetType(System.Single))
                .Columns(.Columns.Count - 1).Caption = "$ Amount"
            End If
            .Columns.Add("dtHoursNoBonus", GetType(System.Single))
            If oSettings.showPaidValues Then
                .Columns.Add("dtTotalCosts", GetType(System.Single))
                .Columns(.Columns.Count - 1).Caption = "Totals"
            End If
            ' Example: the heading {"ORD" → "Ordinary"} with showPaidValues gives a column ORD
            ' captioned "Ordinary" and a column ORD$ captioned "Ordinary Totals".
            For Each key In listOfColumnHeadings.Keys
                .Columns.Add(key, GetType(System.Single))
                .Columns(.Columns.Count - 1).Caption = listOfColumnHeadings.Item(key)
                If oSettings.showPaidValues Then
                    .Columns.Add(key & "$", GetType(System.Single))
                    .Columns(.Columns.Count - 1).Caption = listOfColumnHeadings.Item(key) & " Totals"
                End If
            Next
            .Columns.Add("dtHoursActual", GetType(System.Single))
            ' dtSite holds the site code used in DataRowDTAdd's filter, while dtSiteName holds the
            ' display name used for sorting.
            .Columns.Add("dtSite")
            .Columns.Add("dtCount", GetType(System.Int32))
            .Columns.Add("dtStaffCode")
        End With
    End Sub

    ''' <summary>
    ''' Walks each selected site, each of its timesheets and each day inside
    ''' selectedStartDate..selectedEndDate inclusive, handing that day's shifts to TimesheetBO.
    ''' Adjustments are handled once per timesheet, outside the day loop and its date filter.
    ''' </summary>
    Private Sub TimesheetsFill(ByRef dt As DataTable, ByVal readFromServer As Boolean)
        Dim maxSites As Integer
        Dim ixSite As Integer
        Dim site As String
        Dim startDate As Date
        Dim endDate As Date
        Dim staffList As Core.StaffList
        Dim siteCustomisedAwards As Core.CustomisedAward
        Dim userSettings As Core.UserSettings
        Dim allDepartments As Core.Departments
        Dim timesheets As List(Of Core.Timesheet)
        Dim maxTimesheets As Integer
        Dim ixTimesheet As Integer
        Dim timesheet As Core.Timesheet
        Dim bds2 As Core.CustomisedAward
        Dim staffByCode As SortedList(Of String, Core.StaffListItem)
        Dim maxDays As Integer
        Dim ixDay As Integer
        Dim dayDate As DateTime

        maxSites = oSettings.selectedSites.Count - 1
        For ixSite = 0 To maxSites
            site = oSettings.selectedSites.Item(ixSite)
            RaiseEvent ProgressUpdated(ixSite + 1, oSettings.selectedSites.Count, "Building Timesheets list ...")
            If oSettings.data.ContainsKey(site) Then
                startDate = oSettings.selectedStartDate
                endDate = oSettings.selectedEndDate
                staffList = oSettings.data.Item(site).siteStaffList
                siteCustomisedAwards = oSettings.data.Item(site).customisedAwards
                userSettings = oSettings.data.Item(site).siteUserSettings
                allDepartments = oSettings.data.Item(site).siteDepartments
                ' In Roster mode this list holds only roster-built timesheets. In Timesheet mode
                ' it is the site's stored list itself, possibly after roster back-fill.
                timesheets = TimesheetsWithRostersGet(site, readFromServer)

                maxTimesheets = timesheets.Count - 1
                For ixTimesheet = 0 To maxTimesheets
                    timesheet = timesheets.Item(ixTimesheet)
                    If timesheet IsNot Nothing Then
                        ' The customised award chosen here feeds the fixed-rate and multiplier
                        ' lookups in SplitsDataFill for every row of this timesheet.
                        bds2 = _comodMain.UseCustomisedAwardFromTimesheetOrServer(timesheet, siteCustomisedAwards)
                        ' Visibility flags are copied from the site staff list before the code map
                        ' is built, so ShiftsCheck sees the site's HideOnReports setting for
                        ' matching staff rather than the one stored with the timesheet.
                        StaffVisibilityOverride(staffList, timesheet.Staff)
                        staffByCode = AllStaffBuild(timesheet)
                        maxDays = timesheet.Days.Count - 1
                        For ixDay = 0 To maxDays
                            ' Days are walked by index into the keys collection, and each key is
                            ' used again to fetch the day.
                            dayDate = timesheet.Days.Items.Keys(ixDay)
                            If dayDate >= startDate AndAlso dayDate <= endDate Then
                                TimesheetBO(dt, site, timesheet.PayGroups, staffByCode, timesheet.StartDate, dayDate,
                                            timesheet.Days(dayDate), allDepartments, userSettings.Allowances, bds2)
                            End If
                        Next
                        ' Adjustments carry no date of their own. timesheet.StartDate stands as
                        ' their date for the termination check and for both row dates.
                        AdjustmentsFill(dt, site, timesheet, staffByCode, userSettings.Allowances, allDepartments, timesheet.PayGroups, timesheet.StartDate, bds2)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the timesheets to report for one site. In Timesheet mode the site's stored list is
    ''' returned, and back-fill alters it in place, so the change persists in oSettings.data. In
    ''' Roster mode a new list of roster-built timesheets is returned.
    ''' </summary>
    Private Function TimesheetsWithRostersGet(ByVal site As String, ByVal readFromServer As Boolean) As List(Of Core.Timesheet)
        Dim allTimesheets As List(Of Core.Timesheet) = oSettings.data.Item(site).siteTimesheets
        Dim startDate As Date = oSettings.selectedStartDate
        Dim endDate As Date = oSettings.selectedEndDate
        Dim backFill As Boolean = False
        If oSettings.viewMode = eViewMode.Timesheet Then
            backFill = oSettings.backFillFromRoster AndAlso oSettings.includeIncompleteTimesheet
        End If
        Dim siteRosters As List(Of Core.Roster) = oSettings.data.Item(site).siteRosters
        Dim rosterTimesheets As New List(Of Core.Timesheet)

        For Each roster As Core.Roster In siteRosters
            Dim rosterStartDate As Date = roster.StartDate
            Dim rosterEndDate As Date = roster.EndDate
            ' AndAlso binds tighter than OrElse, so back-fill takes every roster of the site,
            ' while Roster mode takes only rosters that contain endDate or end within the window.
            ' Example with a window of days 1 to 14: a roster of days 10 to 23 contains day 14 and
            ' one of days 2 to 8 ends inside, so both qualify; a roster of days 15 to 28 does
            ' neither and is skipped.
            If backFill OrElse oSettings.viewMode = eViewMode.Roster AndAlso
                ((rosterEndDate >= endDate And rosterStartDate <= endDate) Or (rosterEndDate <= endDate And rosterEndDate >= startDate)) Then
                ' Back-fill writes into the stored list, so a roster timesheet replaces the stored
                ' one with the same start date. Roster mode collects into rosterTimesheets;
                ' backFill is False there, so each qualifying roster is appended.
                Dim targetTimesheets As List(Of Core.Timesheet) = If(oSettings.viewMode = eViewMode.Timesheet, allTimesheets, rosterTimesheets)
                FillFromRoster(targetTimesheets, allTimesheets, site, roster, rosterStartDate, rosterEndDate, backFill, readFromServer)
            End If
        Next
        Return If(oSettings.viewMode = eViewMode.Roster, rosterTimesheets, allTimesheets)
    End Function

    ''' <summary>
    ''' Fills a timesheet from the roster and adds it to the list, or replaces the timesheet with the same start date
    ''' </summary>
    Private Sub FillFromRoster(ByRef targetTimesheets As List(Of Core.Timesheet), ByVal allTimesheets As List(Of Core.Timesheet), ByVal site As String,
                               ByVal roster As Core.Roster, ByVal rosterStartDate As Date, ByVal rosterEndDate As Date,
                               ByVal replaceExisting As Boolean, ByVal readFromServer As Boolean)
        ' Per-site inputs are read again for each roster, and all of them are handed to the roster
        ' fill call.
        Dim bridatoAPIUse As Core = oSettings.data.Item(site).siteBridaToAPIUse
        Dim sitePayGroups As Core.PayGroups = oSettings.data.Item(site).sitePayGroups
        Dim userSettings As Core.UserSettings = oSettings.data.Item(site).siteUserSettings
        Dim sitePayDetails As Core.PayDetails = oSettings.data.Item(site).sitePayDetails
        Dim sitePublicHolidays As Core.PubHols = oSettings.data.Item(site).sitePublicHolidays
        Dim siteLocalHolidays As Core.PubHols = oSettings.data.Item(site).siteLocalHolidays
        Dim staffList As Core.StaffList = oSettings.data.Item(site).siteStaffList
        Dim ocPayroll As Core.GarviDexSettings = oSettings.data.Item(site).siteGarvidex
        Dim siteCustomisedAwards As Core.CustomisedAward = oSettings.data.Item(site).customisedAwards
        Dim fortnightlyRoster As Boolean = ocPayroll.FortnightlyRoster
        ' GetTimesheets supplies the stored timesheet that overlaps the roster dates, or a new
        ' empty one, so there is always a timesheet to clone and fill.
        Dim rosterTimesheet As Core.Timesheet = GetTimesheets(allTimesheets, rosterStartDate, rosterEndDate)
        Dim collatedRows As New Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
        Dim collatedTimesheet As Core.Timesheet = _comodMain.BridatoAPIClone(Of Core.Timesheet)(rosterTimesheet)
        ' The award is resolved from the clone and the site's awards, and is passed to the roster
        ' fill.
        Dim bds2 As Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(collatedTimesheet, siteCustomisedAwards)

        ' When readFromServer is False, no roster data is applied, and the clone of the stored or
        ' empty timesheet is added or substituted unchanged.
        If readFromServer Then
            modAPITimesheetv2_0.FillTimeSheetFromRoster(collatedTimesheet, collatedRows, bridatoAPIUse, site, ocPayroll, userSettings, sitePayGroups, bds2,
                                                         sitePayDetails, sitePublicHolidays, siteLocalHolidays, staffList, roster, Core.RosterType.ROSTER, False)
        End If
        If collatedTimesheet IsNot Nothing Then
            ' With replaceExisting, the match is by exact StartDate only and end dates are not
            ' compared. When nothing matches, the timesheet is appended, as it is without
            ' replaceExisting.
            If replaceExisting Then
                Dim found As Integer = targetTimesheets.FindIndex(Function(ts) ts.StartDate = collatedTimesheet.StartDate)
                If found >= 0 Then
                    targetTimesheets.Item(found) = collatedTimesheet
                    Return
                End If
                targetTimesheets.Add(collatedTimesheet)
                Return
            End If
            targetTimesheets.Add(collatedTimesheet)
        End If
    End Sub

    ''' <summary>
    ''' For each site staff entry, copies HideOnReports onto the first timesheet staff entry whose
    ''' id, first name and surname all match. Timesheet entries with no match keep their own flag.
    ''' The nested scan costs (site staff × timesheet staff) comparisons.
    ''' </summary>
    Private Sub StaffVisibilityOverride(ByVal staffList As Core.StaffList, ByRef timesheetStaff As List(Of Core.StaffListItem))
        Dim ix As Integer
        Dim maxStaff As Integer
        Dim ixTimesheetStaff As Integer
        Dim maxTimesheetStaff As Integer
        Dim vName As String
        Dim vSurname As String
        Dim vID As Long
        Dim vHideonReports As Boolean
        Dim staffListItem As Core.StaffListItem

        maxStaff = staffList.Items.Count - 1
        For ix = 0 To maxStaff
            Dim listItem As Core.StaffListItem = staffList.Items(ix)
            vName = listItem.FirstName
            vSurname = listItem.Surname
            vID = listItem.Mongo_Id
            vHideonReports = listItem.HideOnReports
            maxTimesheetStaff = timesheetStaff.Count - 1
            For ixTimesheetStaff = 0 To maxTimesheetStaff
                staffListItem = timesheetStaff.Item(ixTimesheetStaff)
                ' All three fields must be equal, so an entry whose name differs from the staff
                ' list is not updated even when the id matches.
                If staffListItem.Mongo_Id = vID AndAlso staffListItem.FirstName = vName AndAlso staffListItem.Surname = vSurname Then
                    staffListItem.HideOnReports = vHideonReports
                    Exit For
                End If
                staffListItem = Nothing
            Next
        Next
    End Sub

    ''' <summary>
    ''' Indexes the timesheet's staff by Code. When two entries share a code the later one wins; for
    ''' example, entries A and B both with code 7 leave B under "7".
    ''' </summary>
    Private Function AllStaffBuild(ByVal timesheet As Core.Timesheet) As SortedList(Of String, Core.StaffListItem)
        Dim staffList As New SortedList(Of String, Core.StaffListItem)
        Dim ixStaff As Integer

        For ixStaff = 0 To timesheet.Staff.Count - 1
            Dim staffListItem As Core.StaffListItem = timesheet.Staff.Item(ixStaff)
            Dim code As String = staffListItem.Code
            If Not staffList.ContainsKey(code) Then
                staffList.Add(code, staffListItem)
            Else
                staffList.Item(code) = staffListItem
            End If
        Next
        Return staffList
    End Function

    ''' <summary>
    ''' Emits report data for one day's shifts. A shift is skipped when its staff code is not in
    ''' staffList, when department access fails, when ShiftsCheck rejects the staff member, or when
    ''' it has no splits. Otherwise every split column that has data goes to SplitsDataFill.
    ''' </summary>
    Private Sub TimesheetBO(ByRef dt As DataTable, ByVal site As String, ByVal payGroup As Core.PayGroup,
                            ByVal staffList As SortedList(Of String, Core.StaffListItem), ByVal periodStartDate As Date, ByVal dayDate As Date,
                            ByVal timesheetDay As Core.Timesheet.Day, ByVal departments As Core.Departments,
                            ByVal allocationPointIDs As Core.APIDictionaryList(Of String, Core.Allowance), ByVal bds2 As Core.CustomisedAward)
        Dim allowedStaff As SortedList(Of String, List(Of String))
        Dim i As Integer
        Dim shift As Core.Timesheet.Shift
        Dim staffCode As String
        Dim staffListItem As Core.StaffListItem
        Dim atSplit As Core.Timesheet.Split
        Dim sptSplitsMins As MinuteTotals
        Dim idxColumn As Integer

        allowedStaff = oSettings.selectedStaff
        For i = 0 To timesheetDay.Shifts.Count - 1
            shift = timesheetDay.Shifts.Item(i)
            staffCode = shift.StaffCode
            staffListItem = New Core.StaffListItem
            If staffList.ContainsKey(staffCode) Then
                staffListItem = staffList.Item(staffCode)
                ' DepartmentsCheck is consulted only when the site restricts departments and not
                ' all of them are accessible.
                If oSettings.data.Item(site).restrictDepartments = False OrElse oSettings.data.Item(site).allDepartmentsAccessible OrElse DepartmentsCheck(site, staffListItem) Then
                    If ShiftsCheck(site, staffCode, allowedStaff, staffListItem, dayDate) AndAlso shift.Splits.Count > 0 Then
                        For Each atSplit In shift.Splits
                            If atSplit.TSColumns.Count > 0 Then
                                ' Minute totals cover the whole split. They are computed once and
                                ' handed unchanged to each of the split's columns.
                                sptSplitsMins = GetSplitForReport(atSplit, payGroup, allocationPointIDs)
                                For idxTsCol As Integer = 0 To atSplit.TSColumns.Count - 1
                                    idxColumn = atSplit.TSColumns.Keys(idxTsCol)
                                    ' TSColumns keys are pay-group column indexes. A key at or
                                    ' beyond the pay group's column count is ignored, because
                                    ' SplitsDataFill indexes usepg.Columns directly.
                                    If idxColumn < payGroup.Columns.Count Then
                                        SplitsDataFill(dt, site, oSettings.data.Item(site).siteNames, staffCode, False, idxColumn, staffListItem, periodStartDate, dayDate,
                                                       payGroup, atSplit, departments, allocationPointIDs, bds2, sptSplitsMins)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub

    Private Function GetSplitForReport(ByVal spt As Core.Timesheet.Split, ByVal usepg As Core.PayGroup, ByVal allocationIDs As Core.APIDictionaryList(Of String, Core.Allowance)) As MinuteTotals
        ' Which roles count comes from GetRolesCountedInWorkedHours for this pay group and
        ' allowance set. A split with no role always counts.
        Dim roleIsInBudget As List(Of String) = modAPIPayGroupv2_0.GetRolesCountedInWorkedHours(usepg, allocationIDs, False, True)
        Dim myMinutes As New MinuteTotals
        ' Example: a split from 9:00 to 13:30 gives 270 TotalMinutes. With role "Bar" absent from
        ' the counted list, CountedMinutes stays 0; with no role it is also 270. The Double
        ' minutes are converted to Long, so any fractional minute is rounded.
        myMinutes.TotalMinutes += (spt.EndTime - spt.StartTime).TotalMinutes
        If String.IsNullOrEmpty(spt.Role) OrElse roleIsInBudget.Contains(spt.Role) Then
            myMinutes.CountedMinutes += (spt.EndTime - spt.StartTime).TotalMinutes
        End If
        Return myMinutes
    End Function

    ''' <summary>
    ''' Turns each stored adjustment into a one-column synthetic split and reuses SplitsDataFill, so
    ''' adjustments pass through the same filters, job-number rules and cost rules as shifts.
    ''' dayCost is the timesheet start date and serves as both row dates.
    ''' </summary>
    Private Sub AdjustmentsFill(ByRef dt As DataTable, ByVal site As String, ByVal timesheet As Core.Timesheet, ByVal staffList As SortedList(Of String, Core.StaffListItem),
                                ByVal allocationPointIDs As Core.APIDictionaryList(Of String, Core.Allowance), ByVal departments As Core.Departments,
                                ByVal payGroup As Core.PayGroup, ByVal dayCost As Date, ByVal bds2 As Core.CustomisedAward)
        Dim i As Integer
        Dim j As Integer
        Dim key As String
        Dim adjustment As Core.Timesheet.Adjustment
        Dim adjustments As List(Of Core.Timesheet.Adjustment)
        Dim staffListItem As Core.StaffListItem
        Dim adjustmentSplit As Core.Timesheet.Split

        For i = 0 To timesheet.Adjustments.Count - 1
            key = timesheet.Adjustments.Keys(i)
            adjustments = timesheet.Adjustments.Item(key)
            staffListItem = New Core.StaffListItem
            ' Adjustments are keyed by staff code, and codes absent from this timesheet's staff
            ' are skipped entirely.
            If staffList.ContainsKey(key) Then
                staffListItem = staffList.Item(key)
                If oSettings.data.Item(site).restrictDepartments = False OrElse oSettings.data.Item(site).allDepartmentsAccessible OrElse DepartmentsCheck(site, staffListItem) Then
                    For j = 0 To adjustments.Count - 1
                        If adjustments.Item(j) IsNot Nothing Then
                            adjustment = adjustments.Item(j)
                            ' The termination test inside ShiftsCheck compares against the
                            ' timesheet start date.
                            If ShiftsCheck(site, key, oSettings.selectedStaff, staffListItem, dayCost) Then
                                ' Start and end are the same instant, so the split has no
                                ' duration. Its department is the staff member's default for the
                                ' site, which drives department selection and job numbers in
                                ' SplitsDataFill.
                                adjustmentSplit = New Core.Timesheet.Split
                                adjustmentSplit.StartTime = dayCost
                                adjustmentSplit.EndTime = dayCost
                                adjustmentSplit.Department = modAPIStaffListItem.GetDefaultDepartment(staffListItem, site, departments)
                                adjustmentSplit.TSColumns = New Core.APIDictionaryList(Of Integer, Core.Timesheet.Column)
                                Dim col As New Core.Timesheet.Column
                                ' The adjustment is in hours. It is turned into minutes and scaled
                                ' by 1000 to fit a Times1000 field, so 1.5 becomes 90000. CLng
                                ' rounds any fraction left after scaling.
                                col.MinsNoSpanTimes1000 = CLng(adjustment.Adjust * 60 * 1000)
                                adjustmentSplit.TSColumns.Item(adjustment.Index) = col
                                ' An empty MinuteTotals makes dtHoursGross and dtHoursNet 0 for
                                ' adjustment rows. adjustmentsData True writes "-" into dtDay,
                                ' which keeps adjustment rows apart from weekday rows in
                                ' DataRowDTAdd's filter. adjustment.Index must be a valid index
                                ' into the pay group's columns, because SplitsDataFill reads it
                                ' without a range check.
                                SplitsDataFill(dt, site, oSettings.data.Item(site).siteNames, key, True, adjustment.Index, staffListItem, dayCost, dayCost,
                                               payGroup, adjustmentSplit, departments, allocationPointIDs, bds2, New MinuteTotals)
                            End If
                            adjustment = Nothing
                        End If
                    Next
                End If
            End If
        Next
    End Sub

#Region "Selection filters for sites, departments, staff and roles"
    ''' <summary>
    ''' Returns True whenever no restriction can apply: restriction off, departments not in use for
    ''' the site, no accessible departments listed, no site record for the staff member, or no
    ''' departments on that record. Only a staff member with departments at the site, none of them
    ''' accessible, is refused.
    ''' </summary>
    Private Function DepartmentsCheck(ByVal site As String, ByVal staffListItem As Core.StaffListItem) As Boolean
        Dim departments As List(Of String)
        Dim ix As Integer
        Dim maxDepartments As Integer

        If oSettings.data.Item(site).restrictDepartments = False Then
            Return True
        End If
        If Not oSettings.data.Item(site).siteDepartments.Use Then
            Return True
        End If
        Dim staffCode As String = staffListItem.Code
        departments = oSettings.data.Item(site).accessibleDepartments
        If departments.Count = 0 Then
            Return True
        End If
        If Not staffListItem.SiteInfo.ContainsKey(site) Then
            Return True
        End If
        If staffListItem.SiteInfo.Item(site).Departments.Count <= 0 Then
            Return True
        End If
        ' Example: with accessible {"Kitchen", "Bar"} and staff departments {"Floor", "Bar"},
        ' "Floor" misses and "Bar" matches, so the result is True. With {"Floor"} alone the result
        ' is False.
        maxDepartments = staffListItem.SiteInfo.Item(site).Departments.Count - 1
        For ix = 0 To maxDepartments
            If departments.Contains(staffListItem.SiteInfo.Item(site).Departments.Item(ix)) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Function DepartmentsSelectionCheck(ByVal selectedDepartments As List(Of String), ByVal name As String) As Boolean
        ' Rows with no department always pass, and an empty selection means all departments.
        If name = "" Then
            Return True
        End If
        If selectedDepartments.Count = 0 Then
            Return True
        Else
            Return selectedDepartments.Contains(name)
        End If
    End Function

    Private Function RolesSelectionCheck(ByVal selectedRoles As List(Of String), ByVal name As String) As Boolean
        ' Unlike the department check, an empty name gets no automatic pass: with roles {"Chef"}
        ' selected, a split whose job is empty is filtered out. SplitsDataFill passes the split's
        ' Job here, not its Role.
        If selectedRoles.Count = 0 Then
            Return True
        Else
            Return selectedRoles.Contains(name)
        End If
    End Function

    ''' <summary>
    ''' Check if we need to show the staff based on various filters e.g. full time, non-payroll, terminated etc
    ''' </summary>
    ''' <param name="site"></param>
    ''' <param name="staffFullName"></param>
    ''' <param name="allowedStaff"></param>
    ''' <param name="staffListItem"></param>
    ''' <param name="periodStartDate"></param>
    ''' <returns></returns>
    Private Function ShiftsCheck(ByVal site As String, ByVal staffFullName As String, ByVal allowedStaff As SortedList(Of String, List(Of String)),
                                 ByVal staffListItem As Core.StaffListItem, ByVal periodStartDate As Date) As Boolean
        ' includeShift starts False and is raised only by the payroll flags. With both
        ' includeNonPayrollStaff and includePayrollStaff off, every row is excluded; with both on,
        ' every staff member passes this stage.
        Dim includeShift As Boolean = False
        If oSettings.includeNonPayrollStaff = True Then
            includeShift = staffListItem.IsNonPayroll
        End If
        If oSettings.includePayrollStaff Then
            includeShift = includeShift Or Not staffListItem.IsNonPayroll
        End If

        'Terminated staff
        If oSettings.inclideNonTerminatedStaff Then
            ' Staff with no termination date pass. Others pass only when WasTerminatedBefore
            ' reports false for the date given, which callers supply as the report day or, for
            ' adjustments, the timesheet start.
            includeShift = includeShift AndAlso
                (staffListItem.TerminationDate.Set = False OrElse
                              Not modAPIStaffListItem.WasTerminatedBefore(staffListItem, periodStartDate))
        End If

        ' Despite the parameter name staffFullName, both callers pass the staff code, and that
        ' code is what the per-site list is searched for.
        If allowedStaff.Count > 0 Then
            includeShift = includeShift AndAlso
                allowedStaff.ContainsKey(site) AndAlso
                allowedStaff.Item(site).Contains(staffFullName)
        End If

        ' HideOnReports overrides every earlier include decision.
        If staffListItem.HideOnReports Then
            includeShift = False
        End If

        Return includeShift
    End Function
#End Region

    ''' <summary>
    ''' Computes the values for one pay column of one split and passes them to DataRowDTAdd. Rows
    ''' whose department or job fails the selection are dropped, as are rows with no hours unless
    ''' showAllHours can substitute the span length. periodStartDate becomes dtDate and
    ''' periodEndDate becomes dtDayDate.
    ''' </summary>
    Private Sub SplitsDataFill(ByRef dt As DataTable, ByVal site As String, ByVal sitename As String, ByVal staffFullName As String,
                               ByVal adjustmentsData As Boolean, ByVal columnIndex As Integer, ByVal staffListItem As Core.StaffListItem,
                               ByVal periodStartDate As Date, ByVal periodEndDate As Date,
                               ByVal usepg As Core.PayGroup, ByVal spt As Core.Timesheet.Split, ByVal allDepartments As Core.Departments,
                               ByVal allocationPointIDs As Core.APIDictionaryList(Of String, Core.Allowance), ByVal bds2 As Core.CustomisedAward,
                               ByVal sptSecsSplits As MinuteTotals)
        Dim columnName As String = usepg.Columns.Item(columnIndex).Name
        Dim costs As Single
        Dim hoursActual As Single
        Dim hoursPaid As Single
        Dim hoursGross As Single
        Dim rateBO As Single
        Dim hoursNet As Single
        Dim dept As String
        Dim role As String
        Dim payGroup As String
        Dim jobNumber As String
        Dim roleCode As String
        Dim spanHours As Double
        Dim secsSplits As Single = 0
        ' GetColMinutes returns this column's minutes. The result is held in timesheetCosts and
        ' divided by 60 into hoursActual; for example, 90 minutes gives 1.5 hours.
        Dim timesheetCosts As Single = modAPISplit.GetColMinutes(spt, columnIndex, secsSplits)

        ' BeforeBonusCentsTimes1000 divided by 1000 gives cents, and dividing by 100 more gives
        ' currency units: 12,345,000 becomes 123.45.
        costs = CSng(spt.TSColumns.Item(columnIndex).BeforeBonusCentsTimes1000 / 100000)
        hoursActual = timesheetCosts / 60
        hoursPaid = 0
        hoursGross = 0
        rateBO = 0
        hoursNet = 0
        dept = spt.Department
        role = spt.Role
        payGroup = spt.Job
        jobNumber = ""
        roleCode = ""
        ' Span hours are the split's full length and are used only when this column has spans;
        ' they replace the reported hours only when the column has no hours at all.
        spanHours = If(spt.TSColumns.Item(columnIndex).Spans.Count > 0, (spt.EndTime - spt.StartTime).TotalHours, 0)

        With oSettings
            ' Department selection lets empty departments through, and role selection is tested
            ' against the split's Job.
            If DepartmentsSelectionCheck(.selectedDepartments, dept) AndAlso RolesSelectionCheck(.selectedRoles, payGroup) Then
                ' The job number comes from the department's job field when costing by department
                ' and the department is known. Otherwise, role costing puts the allowance JobCode
                ' into roleCode. showDepartment then falls back to the department name, and
                ' showRole falls back to the role or, when there is no role, to the job.
                If .showJobNumber Then
                    If .jobCostByDepartment AndAlso allDepartments.Items.ContainsKey(dept) Then
                        jobNumber = allDepartments.Items.Item(dept).MYOBJob
                    ElseIf .jobCostByRole AndAlso allocationPointIDs.ContainsKey(role) Then
                        roleCode = allocationPointIDs.Item(role).JobCode
                    End If
                End If
                If .showDepartment AndAlso jobNumber = "" Then
                    jobNumber = dept
                End If
                If .showRole AndAlso roleCode = "" Then
                    If role = "" Then
                        roleCode = payGroup
                    Else
                        roleCode = role
                    End If
                End If

                Dim fixedRate As Single = modAPIAwardv2_0.GetFixedRate(usepg.Columns.Item(columnIndex), bds2)
                If fixedRate >= 0 Then
                    rateBO = modAPIAwardv2_0.GetMultiplier(usepg.Columns.Item(columnIndex), bds2) * fixedRate * hoursActual
                End If
                ' Gross hours come from the split's counted minutes, and net hours (below) from
                ' its total minutes, not from this column. For example, a 270-minute split with a
                ' counted role gives 4.5 for both on every column row.
                hoursGross = CSng(sptSecsSplits.CountedMinutes / 60)
                If usepg.Columns.Item(columnIndex).IsDollars Then
                    rateBO = costs
                End If

                ' The final cost follows from the column flags. When the column is not excluded
                ' from paid hours, hoursPaid = hoursActual and the cost is costs. When it is
                ' excluded and InBudget, hoursPaid is 0 and the cost is kept. When it is excluded
                ' and not InBudget, hoursPaid is 0 and the cost is 0, whether or not the column
                ' goes to payroll.
                If usepg.Columns.Item(columnIndex).ExclFromHrsPaid Then
                    If Not usepg.Columns.Item(columnIndex).NotToPayroll OrElse usepg.Columns.Item(columnIndex).InBudget Then
                        hoursPaid = 0
                        If usepg.Columns.Item(columnIndex).InBudget = False Then
                            costs = 0
                        End If
                        rateBO = costs
                    Else
                        hoursPaid = 0
                        rateBO = 0
                    End If
                Else
                    hoursPaid = hoursActual
                    rateBO = costs
                End If
                hoursNet = CSng(sptSecsSplits.TotalMinutes / 60)
                Dim showShifts As String = ""
                ' showShifts adds a time-range label such as "9:00 - 13:30". The label is part of
                ' DataRowDTAdd's lookup, so splits with different times get separate rows.
                If .showShifts Then
                    showShifts = spt.StartTime.ToString("H:mm") & " - " & spt.EndTime.ToString("H:mm")
                    role = spt.Role
                End If
                ' A row with no gross, paid or actual hours is dropped unless showAllHours is set
                ' and the column has spans; in that case the split length is reported, so a 9:00
                ' to 17:00 split gives 8 actual hours.
                If hoursGross = 0 AndAlso hoursPaid = 0 AndAlso hoursActual = 0 Then
                    If spanHours = 0 OrElse Not .showAllHours Then
                        Exit Sub
                    End If
                    hoursActual = CSng(spanHours)
                End If
                ' Costs survive only when showPaidValues and canSeeFinancials are both set and the
                ' user either sees admin financials or the staff member is not hidden from
                ' non-admin users. In every other case rateBO becomes 0.
                If .showPaidValues = True AndAlso .data.Item(site).canSeeFinancials = True AndAlso (.data.Item(site).canSeeAdminFinancials OrElse staffListItem.HideFromNonAdminUsers = False) Then Else rateBO = 0

                ' Name formatting depends on showSurnameFirst, isPayroll and whether the site's
                ' payroll format is non-zero.
                Dim staffName As String = modAPIStaffListItem.FullName(site, staffListItem, .showSurnameFirst, False, _comodMain.UsingXero(.data.Item(site).siteGarvidex.PayrollFormat <> 0), .isPayroll, False, False, False, False)
                ' rateBO is rounded to 2 places before it is accumulated. dtDay gets "-" for
                ' adjustments and the weekday name of periodEndDate otherwise.
                DataRowDTAdd(dt, sitename, staffName, jobNumber, roleCode, periodStartDate,
                             If(adjustmentsData, "-", Format(periodEndDate, "dddd")), periodEndDate, hoursActual, hoursGross, hoursPaid, columnName, site,
                             1, staffFullName, hoursNet, showShifts, dept, role, staffListItem.PayGroup, Math.Round(rateBO, 2), staffListItem.ExternalPayrollCode)
            End If
        End With
    End Sub

#Region "Data rows (one row per combination of staff+role+dept+paygroup) being added/updated"
    ''' <summary>
    ''' Adds a new data row or updates the existing one for the same site, staff, day and job
    ''' </summary>
    Private Sub DataRowDTAdd(ByRef dt As DataTable, ByVal strSiteName As Object, ByVal staffName As Object, ByVal jobNumber As String, ByVal rolee As String,
                             ByVal dayDate As Object, ByVal dayy As Object, ByVal ddd As Object,
                             ByVal hoursActual As Object, ByVal hoursGross As Object, ByVal hoursPaid As Object, ByVal columnName As Object,
                             ByVal strSite As Object, ByVal rowCount As Object, ByVal staffCode As Object, ByVal hoursNet As Object,
                             ByVal showShifts As String, ByVal departmentName As String, ByVal shiftRole As String, ByVal paygroupName As String,
                             ByVal rateBO As Double, ByVal externalPayrollCode As Object)
        ' Builds a DataTable.Select filter for an existing row with the same site, staff code, day
        ' date and day text, plus the job number, role and shift fields when they are shown. A
        ' matching row is updated; otherwise a new zeroed row is added. The values are then merged
        ' in.
        Dim filter As String
        Dim dayText As Object
        Dim rows() As DataRow
        Dim shiftRow As DataRow

        filter = "dtSite = " & oUtils.Squote(CStr(strSite)) & " AND dtStaffCode = " & oUtils.Squote(oUtils.EscapeSql(CStr(staffCode)))
        dayText = ddd
        ' The date is written as "yyyy-MM-dd" so that the literal can be compared against the
        ' DateTime-typed dtDayDate column.
        If IsDate(dayText) Then
            dayText = Format(dayText, "yyyy-MM-dd")
        End If
        filter &= " AND dtDayDate = '" & oUtils.EscapeSql(CStr(dayText)) & "'"
        filter &= " AND dtDay = '" & dayy & "'"
        ' The job number joins the filter only under showDepartment. With showJobNumber alone,
        ' rows that differ only in job number merge, and dtJobNumber keeps the last value written.
        If oSettings.showDepartment Then
            filter &= " AND dtJobNumber = '" & oUtils.EscapeSql(jobNumber) & "'"
        End If
        If oSettings.showRole Then
            filter &= " AND dtRole = '" & oUtils.EscapeSql(rolee) & "'"
        End If
        If oSettings.showShifts Then
            filter &= " AND dtShift = '" & showShifts & "'"
            filter &= " AND dtShiftRole = '" & oUtils.EscapeSql(shiftRole) & "'"
            filter &= " AND dtDepartment = '" & oUtils.EscapeSql(departmentName) & "'"
        End If
        filter = If(filter, "")

        rows = Nothing
        ' If Select throws, rows stays Nothing and the method adds a new row.
        Try
            rows = dt.Select(filter)
        Catch ex As Exception
        End Try
        shiftRow = Nothing

        ' Only a single match is updated; zero matches or several matches lead to a new row.
        ' dtCount is assigned rather than summed, and every caller passes 1.
        If rows IsNot Nothing AndAlso rows.Length = 1 Then
            shiftRow = rows(0)
            shiftRow("dtCount") = rowCount
            ' The += steps at the end need numbers and DBNull cannot be added to, so a matched row
            ' that has not yet received this pay column is given 0 first.
            If IsDBNull(shiftRow(columnName)) Then
                shiftRow(columnName) = 0
            End If
            If oSettings.showPaidValues Then
                If IsDBNull(shiftRow(columnName + "$")) Then
                    shiftRow(columnName + "$") = 0
                End If
            End If
        Else
            ' A new row starts at 0 in every accumulated field so that the additions below begin
            ' from a number.
            shiftRow = dt.NewRow
            shiftRow("dtHoursNet") = 0
            shiftRow("dtHoursGross") = 0
            shiftRow("dtHoursNoBonus") = 0
            If oSettings.showPaidValues Then
                shiftRow("dtCosts") = 0
            End If
            If oSettings.showPaidValues Then
                shiftRow("dtTotalCosts") = 0
            End If
            shiftRow("dtSiteName") = strSiteName
            shiftRow("dtSite") = strSite
            shiftRow("dtPayGroup") = paygroupName
            shiftRow("dtStaffCode") = staffCode
            shiftRow("dtExternalPayrollCode") = externalPayrollCode
            shiftRow("dtStaffName") = staffName
            shiftRow("dtDate") = dayDate
            shiftRow("dtDay") = dayy
            If IsDate(ddd) Then
                shiftRow("dtDayDate") = CDate(ddd).ToString("yyyy-MM-dd")
            Else
                shiftRow("dtDayDate") = ddd
            End If
            shiftRow(columnName) = 0
            If oSettings.showPaidValues Then
                shiftRow(columnName + "$") = 0
            End If
            shiftRow("dtHoursActual") = 0
            shiftRow("dtCount") = rowCount
            If oSettings.showShifts Then
                shiftRow("dtShift") = showShifts
                shiftRow("dtShiftRole") = shiftRole
                shiftRow("dtDepartment") = departmentName
            End If
            dt.Rows.Add(shiftRow)
        End If

        ' Net and gross hours are assigned, so a row holds the values from its latest call, while
        ' the paid, actual and cost fields accumulate.
        shiftRow("dtHoursNet") = hoursNet
        shiftRow("dtHoursGross") = hoursGross
        shiftRow("dtHoursNoBonus") += hoursPaid
        If oSettings.showPaidValues Then
            ' dtCosts collects cost only from calls that have gross hours, while dtTotalCosts
            ' collects every cost. Example: a rate of 40 with hoursGross 0 adds 40 to dtTotalCosts
            ' only.
            If hoursGross <> 0 Then
                shiftRow("dtCosts") += rateBO
            End If
            shiftRow("dtTotalCosts") += rateBO
        End If
        ' Example: two calls for the same row, Ordinary with 4 hours and cost 100 and Overtime
        ' with 1 hour and cost 37.5, leave Ordinary = 4, Ordinary$ = 100, Overtime = 1, Overtime$
        ' = 37.5, dtHoursActual = 5 and dtTotalCosts = 137.5.
        shiftRow(columnName) += hoursActual
        shiftRow("dtHoursActual") += hoursActual
        If oSettings.showPaidValues Then
            shiftRow(columnName + "$") += rateBO
        End If
        ' Job number and role are overwritten on each call, so a merged row keeps the last values
        ' written.
        shiftRow("dtJobNumber") = jobNumber
        shiftRow("dtRole") = rolee
    End Sub
#End Region

    ''' <summary>
    ''' Replaces dt with a copy whose rows are sorted. An empty table is left as it is, because
    ''' CopyToDataTable throws when there are no rows.
    ''' </summary>
    Private Sub TimeSheetsBuild(ByRef dt As DataTable)
        Dim sortOrder As String
        Dim timesheets() As DataRow
        Dim dtTimesheets As DataTable
        Dim maxColumns As Integer
        Dim i As Integer

        If dt.Rows.Count > 0 Then
            ' Example: with showDepartment and showShifts set, the sort order is "dtSiteName,
            ' dtStaffName, dtJobNumber, dtDayDate, dtShift".
            sortOrder = "dtSiteName, dtStaffName" & If(oSettings.showDepartment, ", dtJobNumber", "") & If(oSettings.showRole, ", dtRole", "") & ", dtDayDate"
            If oSettings.showShifts Then
                sortOrder &= ", dtShift"
            End If
            timesheets = dt.Select("", sortOrder)
            If timesheets.Length > 0 Then
                dtTimesheets = timesheets.CopyToDataTable
                ' Captions are copied by position, which relies on the copy having the same column
                ' order as dt.
                maxColumns = dt.Columns.Count - 1
                For i = 0 To maxColumns
                    dtTimesheets.Columns(i).Caption = dt.Columns.Item(i).Caption
                Next
                dt = dtTimesheets
            End If
        End If
    End Sub

    ''' <summary>
    ''' This returns the first overlapping timesheet from BridaToAPIDateListGet, or a new empty
    ''' timesheet spanning the given dates.
    ''' </summary>
    Public Function GetTimesheets(ByVal timesheetList As List(Of Core.Timesheet), ByVal timesheetStartDate As Date, ByVal timesheetEndDate As Date) As Core.Timesheet
        Dim allTimesheets As List(Of Core.Timesheet)
        Dim allDayCosts As Core.Timesheet

        ' The empty default is returned both for an empty list and for a list with no overlapping
        ' timesheet.
        allDayCosts = New Core.Timesheet(timesheetStartDate, timesheetEndDate)
        If timesheetList.Count > 0 Then
            allTimesheets = BridaToAPIDateListGet(timesheetList, timesheetStartDate, timesheetEndDate)
            If allTimesheets.Count > 0 Then
                allDayCosts = allTimesheets.Item(0)
            End If
        End If
        Return allDayCosts
    End Function

    ''' <summary>
    ''' Returns, in list order, the timesheets from ckOffList that contain rendDate or that end
    ''' inside rstartDate..rendDate.
    ''' </summary>
    Private Function BridaToAPIDateListGet(ByVal ckOffList As List(Of Core.Timesheet), ByVal rstartDate As Date, ByVal rendDate As Date) As List(Of Core.Timesheet)
        Dim bridaToAPIDateList As List(Of Core.Timesheet)
        Dim endDate As Date
        Dim startDate As Date
        Dim i As Integer

        bridaToAPIDateList = New List(Of Core.Timesheet)
        For i = 0 To ckOffList.Count - 1
            startDate = ckOffList.Item(i).StartDate
            endDate = ckOffList.Item(i).EndDate
            ' The scan stops at the first timesheet that ends before rstartDate, which treats the
            ' list as ordered latest-first; later entries are not examined. TimeSpan.Days
            ' truncates, so only a gap of at least one whole day stops the scan.
            If (endDate - rstartDate).Days < 0 Then
                Exit For
            End If
            If (endDate >= rendDate AndAlso startDate <= rendDate) Or
                    (endDate >= rstartDate AndAlso endDate <= rendDate) Then
                bridaToAPIDateList.Add(ckOffList.Item(i))
            End If
        Next i
        Return bridaToAPIDateList
    End Function

    ''' <summary>
    ''' Builds the same table in one method and always applies the roster fill; it has no
    ''' readFromServer option. Every selected site must be a key of data, because data(site) is read
    ''' without a check. Its rules differ: shifts need a payroll flag, any termination date excludes
    ''' staff, gross and net hours come from column flags, and adjustments are reported from their
    ''' raw hours with no cost.
    ''' </summary>
    Public Function PopulateReportGeneratorDatatable_Original() As DataTable
        Dim startDate As Date
        Dim endDate As Date
        Dim selectedDepartments As List(Of String)
        Dim selectedRoles As List(Of String)
        Dim allowedStaff As SortedList(Of String, List(Of String))
        Dim backFill As Boolean
        Dim dt As DataTable
        Dim maxFieldSites As Integer
        Dim ixFieldSite As Integer
        Dim fieldSite As String
        Dim maxSites As Integer
        Dim ixSite As Integer
        Dim site As String
        Dim ocPayroll As Core.GarviDexSettings
        Dim staffList As Core.StaffList
        Dim userSettings As Core.UserSettings
        Dim allDepartments As Core.Departments
        Dim siteTimesheets As List(Of Core.Timesheet)
        Dim siteCustomisedAwards As Core.CustomisedAward
        Dim bridatoAPIUse As Core
        Dim sitePayGroups As Core.PayGroups
        Dim sitePayDetails As Core.PayDetails
        Dim sitePublicHolidays As Core.PubHols
        Dim siteLocalHolidays As Core.PubHols
        Dim siteRosters As List(Of Core.Roster)
        Dim timesheets As List(Of Core.Timesheet)
        Dim staffCode As String
        Dim staffName As String
        Dim columnName As String
        Dim jobCostByDepartment As Boolean
        Dim jobCostByRole As Boolean
        Dim externalPayrollCode As String
        Dim roster As Core.Roster
        Dim rosterStartDate As Date
        Dim rosterEndDate As Date
        Dim fortnightlyRoster As Boolean
        Dim rosterTimesheet As Core.Timesheet
        Dim rosterRows As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
        Dim collatedRows As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
        Dim collatedTimesheet As Core.Timesheet
        Dim rosterAward As Core.CustomisedAward
        Dim found As Boolean
        Dim maxTimesheets As Integer
        Dim ixTimesheet As Integer
        Dim timesheet As Core.Timesheet
        Dim bds2 As Core.CustomisedAward
        Dim staffByCode As SortedList(Of String, Core.StaffListItem)
        Dim periodStartDate As Date
        Dim maxStaff As Integer
        Dim ixStaff As Integer
        Dim timesheetStaff As Core.StaffListItem
        Dim code As String
        Dim maxDays As Integer
        Dim ixDay As Integer
        Dim dayDate As Date
        Dim timesheetDay As Core.Timesheet.Day
        Dim maxShifts As Integer
        Dim ixShift As Integer
        Dim shift As Core.Timesheet.Shift
        Dim shiftStaffCode As String
        Dim staffFound As Boolean
        Dim staffListItem As Core.StaffListItem
        Dim includeShift As Boolean
        Dim payGroupName As String
        Dim atSplit As Core.Timesheet.Split
        Dim maxColumns As Integer
        Dim idxTsCol As Integer
        Dim idxColumn As Integer
        Dim splitColumnName As String
        Dim spans As List(Of Core.Timesheet.Column.Span)
        Dim secsSplits As Single
        Dim timeMinutes As Single
        Dim costs As Single
        Dim hoursActual As Single
        Dim hoursPaid As Single
        Dim hoursGross As Single
        Dim rateBO As Single
        Dim hoursNet As Single
        Dim dept As String
        Dim role As String
        Dim job As String
        Dim jobNumber As String
        Dim roleCode As String
        Dim spanHours As Double
        Dim includeColumn As Boolean
        Dim isDollars As Boolean
        Dim fixedRate As Single
        Dim shiftText As String
        Dim defaultJobNumber As String
        Dim defaultRole As String
        Dim jobCode As String
        Dim missingJobNumber As String
        Dim missingRole As String
        Dim missingJobCode As String
        Dim maxAdjustmentStaff As Integer
        Dim ixAdjustmentStaff As Integer
        Dim adjustmentStaffCode As String
        Dim adjustmentStaffName As String
        Dim adjustmentDept As String
        Dim adjustmentJobNumber As String
        Dim adjustmentPayGroup As String
        Dim adjustmentExternalCode As String
        Dim includeAdjustment As Boolean
        Dim adjustmentStaff As Core.StaffListItem
        Dim adjustments As List(Of Core.Timesheet.Adjustment)
        Dim adjustmentsStartDate As Date
        Dim maxAdjustments As Integer
        Dim ixAdjustment As Integer
        Dim adjustmentIndex As Integer
        Dim adjustmentCosts As Single
        Dim adjustmentHours As Single
        Dim adjustmentPaid As Single
        Dim adjustmentGross As Single
        Dim adjustmentRate As Single
        Dim adjustmentNet As Single
        Dim includeAdjustmentColumn As Boolean
        Dim adjustmentColumnName As String
        Dim adjustmentFixedRate As Single

        startDate = oSettings.selectedStartDate
        endDate = oSettings.selectedEndDate
        selectedDepartments = oSettings.selectedDepartments
        selectedRoles = oSettings.selectedRoles
        allowedStaff = oSettings.selectedStaff
        ' Back-fill is applied only in Timesheet mode, in the Else branch below.
        backFill = oSettings.backFillFromRoster AndAlso oSettings.includeIncompleteTimesheet
        listOfColumnHeadings = New SortedList(Of String, String)

        maxFieldSites = oSettings.selectedSites.Count - 1
        ' Headings are collected for every selected site before the schema is built.
        For ixFieldSite = 0 To maxFieldSites
            fieldSite = oSettings.selectedSites.Item(ixFieldSite)
            AllFieldsBuild(fieldSite)
        Next
        dt = New DataTable
        FieldsBuild(dt)

        maxSites = oSettings.selectedSites.Count - 1
        For ixSite = 0 To maxSites
            site = oSettings.selectedSites.Item(ixSite)
            RaiseEvent ProgressUpdated(ixSite + 1, oSettings.selectedSites.Count, "Building report rows ...")

            ' Each data(site) lookup throws KeyNotFoundException when the site is not a key.
            ocPayroll = oSettings.data.Item(site).siteGarvidex
            staffList = oSettings.data.Item(site).siteStaffList
            userSettings = oSettings.data.Item(site).siteUserSettings
            allDepartments = oSettings.data.Item(site).siteDepartments
            siteTimesheets = oSettings.data.Item(site).siteTimesheets
            siteCustomisedAwards = oSettings.data.Item(site).customisedAwards
            bridatoAPIUse = oSettings.data.Item(site).siteBridaToAPIUse
            sitePayGroups = oSettings.data.Item(site).sitePayGroups
            sitePayDetails = oSettings.data.Item(site).sitePayDetails
            sitePublicHolidays = oSettings.data.Item(site).sitePublicHolidays
            siteLocalHolidays = oSettings.data.Item(site).siteLocalHolidays
            siteRosters = oSettings.data.Item(site).siteRosters
            timesheets = New List(Of Core.Timesheet)

            ' Roster mode uses the same overlap test as TimesheetsWithRostersGet. Each qualifying
            ' roster is filled into a clone and appended to a fresh list.
            If oSettings.viewMode = eViewMode.Roster Then
                For Each roster In siteRosters
                    rosterStartDate = roster.StartDate
                    rosterEndDate = roster.EndDate
                    If (rosterEndDate >= endDate And rosterStartDate <= endDate) OrElse (rosterEndDate <= endDate And rosterEndDate >= startDate) Then
                        fortnightlyRoster = ocPayroll.FortnightlyRoster
                        rosterTimesheet = GetTimesheets(siteTimesheets, roster.StartDate, roster.EndDate)
                        rosterRows = New Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
                        collatedRows = New Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
                        collatedTimesheet = _comodMain.BridatoAPIClone(Of Core.Timesheet)(rosterTimesheet)
                        rosterAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(collatedTimesheet, siteCustomisedAwards)
                        modAPITimesheetv2_0.FillTimeSheetFromRoster(collatedTimesheet, collatedRows, bridatoAPIUse, site, ocPayroll, userSettings, sitePayGroups, rosterAward,
                                                                     sitePayDetails, sitePublicHolidays, siteLocalHolidays, staffList, roster, Core.RosterType.ROSTER, False)
                        timesheets.Add(collatedTimesheet)
                    End If
                Next
            Else
                ' timesheets becomes the site's stored list itself, so the back-fill below changes
                ' it in place. Every roster is applied, whether or not it overlaps the window.
                timesheets = siteTimesheets
                If backFill Then
                    For Each roster In siteRosters
                        rosterTimesheet = GetTimesheets(siteTimesheets, roster.StartDate, roster.EndDate)
                        collatedRows = New Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
                        collatedTimesheet = _comodMain.BridatoAPIClone(Of Core.Timesheet)(rosterTimesheet)
                        rosterAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(collatedTimesheet, siteCustomisedAwards)
                        modAPITimesheetv2_0.FillTimeSheetFromRoster(collatedTimesheet, collatedRows, bridatoAPIUse, site, ocPayroll, userSettings, sitePayGroups, rosterAward,
                                                                     sitePayDetails, sitePublicHolidays, siteLocalHolidays, staffList, roster, Core.RosterType.ROSTER, False)
                        If collatedTimesheet IsNot Nothing Then
                            found = False
                            maxTimesheets = timesheets.Count - 1
                            For ixTimesheet = 0 To maxTimesheets
                                ' Replacement is by equal StartDate; when nothing matches, the
                                ' roster timesheet is appended.
                                If timesheets.Item(ixTimesheet).StartDate = collatedTimesheet.StartDate Then
                                    timesheets.Item(ixTimesheet) = collatedTimesheet
                                    found = True
                                    Exit For
                                End If
                            Next
                            If Not found Then
                                timesheets.Add(collatedTimesheet)
                            End If
                        End If
                    Next
                End If
            End If

            staffCode = ""
            staffName = ""
            ' Keys(0) requires at least one heading. It names the pay column used by placeholder
            ' rows.
            columnName = listOfColumnHeadings.Keys(0)
            jobCostByDepartment = oSettings.jobCostByDepartment
            jobCostByRole = oSettings.jobCostByRole
            externalPayrollCode = ""

            maxTimesheets = timesheets.Count - 1
            For ixTimesheet = 0 To maxTimesheets
                timesheet = timesheets.Item(ixTimesheet)
                bds2 = _comodMain.UseCustomisedAwardFromTimesheetOrServer(timesheet, siteCustomisedAwards)
                If timesheet IsNot Nothing Then
                    StaffVisibilityOverride(staffList, timesheet.Staff)
                    staffByCode = New SortedList(Of String, Core.StaffListItem)
                    maxStaff = timesheet.Staff.Count - 1
                    For ixStaff = 0 To maxStaff
                        timesheetStaff = timesheet.Staff.Item(ixStaff)
                        code = timesheetStaff.Code
                        If Not staffByCode.ContainsKey(code) Then
                            staffByCode.Add(code, timesheetStaff)
                        Else
                            staffByCode.Item(code) = timesheetStaff
                        End If
                    Next
                    periodStartDate = timesheet.StartDate

                    maxDays = timesheet.Days.Count - 1
                    For ixDay = 0 To maxDays
                        dayDate = timesheet.Days.Items.Keys(ixDay)
                        If dayDate >= startDate AndAlso dayDate <= endDate Then
                            staffCode = ""
                            staffName = ""
                            columnName = listOfColumnHeadings.Keys(0)
                            If timesheet.Days.Items.ContainsKey(dayDate) Then
                                timesheetDay = timesheet.Days.Items(dayDate)
                                maxShifts = timesheetDay.Shifts.Count - 1
                                For ixShift = 0 To maxShifts
                                    shift = timesheetDay.Shifts.Item(ixShift)
                                    shiftStaffCode = shift.StaffCode
                                    ' staffCode starts each day as the first shift's code and is
                                    ' updated by each included shift; placeholder rows use it.
                                    If staffCode = "" Then
                                        staffCode = shift.StaffCode
                                    End If
                                    staffFound = staffByCode.ContainsKey(shiftStaffCode)
                                    staffListItem = New Core.StaffListItem
                                    If staffFound Then
                                        staffListItem = staffByCode.Item(shiftStaffCode)
                                        ' This is the same access rule as in TimesheetBO, written
                                        ' as a skip. A shift whose staff code is unknown bypasses
                                        ' the rule and continues with an empty StaffListItem.
                                        If oSettings.data.Item(site).restrictDepartments AndAlso Not oSettings.data.Item(site).allDepartmentsAccessible AndAlso Not DepartmentsCheck(site, staffListItem) Then
                                            Continue For
                                        End If
                                    End If

                                    ' With neither payroll flag set, includeShift stays False, so
                                    ' no shift rows are produced.
                                    includeShift = False
                                    If oSettings.includeNonPayrollStaff AndAlso Not oSettings.includePayrollStaff Then
                                        includeShift = staffListItem.IsNonPayroll
                                    ElseIf Not oSettings.includeNonPayrollStaff AndAlso oSettings.includePayrollStaff Then
                                        includeShift = Not staffListItem.IsNonPayroll
                                    ElseIf oSettings.includeNonPayrollStaff AndAlso oSettings.includePayrollStaff Then
                                        includeShift = True
                                    End If
                                    ' Any termination date excludes the staff member, whatever the
                                    ' report day.
                                    If oSettings.inclideNonTerminatedStaff Then
                                        includeShift = includeShift AndAlso Not staffListItem.TerminationDate.Set
                                    End If
                                    ' The allowed-staff list is searched for the shift's staff
                                    ' code.
                                    includeShift = includeShift AndAlso (allowedStaff.Count = 0 OrElse (allowedStaff.ContainsKey(site) AndAlso allowedStaff.Item(site).Contains(shiftStaffCode)))

                                    payGroupName = ""
                                    If staffFound Then
                                        payGroupName = staffListItem.PayGroup
                                        If staffListItem.HideOnReports Then
                                            includeShift = False
                                        End If
                                    End If

                                    If includeShift Then
                                        staffName = modAPIStaffListItem.FullName(site, staffListItem, oSettings.showSurnameFirst, False, _comodMain.UsingXero(ocPayroll.PayrollFormat <> 0), False, False, False, False, False)
                                        staffCode = shift.StaffCode
                                        externalPayrollCode = staffListItem.ExternalPayrollCode
                                        If shift.Splits.Count > 0 Then
                                            For Each atSplit In shift.Splits
                                                If atSplit.TSColumns.Count > 0 Then
                                                    maxColumns = atSplit.TSColumns.Count - 1
                                                    For idxTsCol = 0 To maxColumns
                                                        idxColumn = atSplit.TSColumns.Keys(idxTsCol)
                                                        If idxColumn < timesheet.PayGroups.Columns.Count Then
                                                            splitColumnName = timesheet.PayGroups.Columns.Item(idxColumn).Name
                                                            spans = atSplit.TSColumns.Item(idxColumn).Spans
                                                            secsSplits = 0
                                                            timeMinutes = modAPISplit.GetColMinutes(atSplit, idxColumn, secsSplits)
                                                            costs = CSng(atSplit.TSColumns.Item(idxColumn).BeforeBonusCentsTimes1000 / 100000)
                                                            hoursActual = timeMinutes / 60
                                                            hoursPaid = 0
                                                            hoursGross = 0
                                                            rateBO = 0
                                                            hoursNet = 0
                                                            dept = atSplit.Department
                                                            role = atSplit.Role
                                                            job = atSplit.Job
                                                            jobNumber = ""
                                                            roleCode = ""
                                                            spanHours = 0
                                                            ' Span hours are used only when the column has
                                                            ' spans.
                                                            If spans.Count <> 0 Then
                                                                spanHours = (atSplit.EndTime - atSplit.StartTime).TotalHours
                                                            Else
                                                                spanHours = 0
                                                            End If

                                                            includeColumn = False
                                                            ' This combines the rules of
                                                            ' DepartmentsSelectionCheck and RolesSelectionCheck,
                                                            ' testing the split's Job for the role.
                                                            If (dept = "" OrElse selectedDepartments.Count = 0 OrElse selectedDepartments.Contains(dept)) AndAlso
                                                                (selectedRoles.Count = 0 OrElse selectedRoles.Contains(job)) Then
                                                                includeColumn = True
                                                            End If

                                                            If oSettings.showJobNumber Then
                                                                If jobCostByDepartment AndAlso allDepartments.Items.ContainsKey(dept) Then
                                                                    jobNumber = allDepartments.Items.Item(dept).MYOBJob
                                                                ElseIf jobCostByRole AndAlso userSettings.Allowances.ContainsKey(role) Then
                                                                    roleCode = userSettings.Allowances.Item(role).JobCode
                                                                End If
                                                            End If
                                                            If oSettings.showDepartment AndAlso jobNumber = "" Then
                                                                jobNumber = dept
                                                            End If
                                                            If oSettings.showRole AndAlso roleCode = "" Then
                                                                roleCode = If(role = "", job, role)
                                                            End If

                                                            isDollars = timesheet.PayGroups.Columns.Item(idxColumn).IsDollars
                                                            fixedRate = modAPIAwardv2_0.GetFixedRate(timesheet.PayGroups.Columns.Item(idxColumn), bds2)
                                                            If fixedRate >= 0 Then
                                                                rateBO = modAPIAwardv2_0.GetMultiplier(timesheet.PayGroups.Columns.Item(idxColumn), bds2) * fixedRate * hoursActual
                                                            End If
                                                            ' Gross hours here are this column's hours when
                                                            ' InclInHrsTot is set, and net hours (below) are its
                                                            ' hours when the column is paid or included in
                                                            ' totals, rather than whole-split totals. The cost
                                                            ' follows the same ExclFromHrsPaid rule as in
                                                            ' SplitsDataFill.
                                                            If timesheet.PayGroups.Columns.Item(idxColumn).InclInHrsTot Then
                                                                hoursGross = hoursActual
                                                                rateBO = costs
                                                            Else
                                                                hoursGross = 0
                                                            End If
                                                            If timesheet.PayGroups.Columns.Item(idxColumn).IsDollars Then
                                                                rateBO = costs
                                                            End If
                                                            If timesheet.PayGroups.Columns.Item(idxColumn).ExclFromHrsPaid Then
                                                                If Not timesheet.PayGroups.Columns.Item(idxColumn).NotToPayroll OrElse timesheet.PayGroups.Columns.Item(idxColumn).InBudget Then
                                                                    hoursPaid = 0
                                                                    If Not timesheet.PayGroups.Columns.Item(idxColumn).InBudget Then
                                                                        costs = 0
                                                                    End If
                                                                    rateBO = costs
                                                                Else
                                                                    hoursPaid = 0
                                                                    rateBO = 0
                                                                End If
                                                            Else
                                                                hoursPaid = hoursActual
                                                                rateBO = costs
                                                            End If
                                                            If timesheet.PayGroups.Columns.Item(idxColumn).InclInHrsTot Then
                                                                hoursGross = hoursActual
                                                            Else
                                                                hoursGross = 0
                                                            End If
                                                            If Not timesheet.PayGroups.Columns.Item(idxColumn).ExclFromHrsPaid OrElse timesheet.PayGroups.Columns.Item(idxColumn).InclInHrsTot Then
                                                                hoursNet = hoursActual
                                                            End If

                                                            shiftText = ""
                                                            If oSettings.showShifts Then
                                                                shiftText = atSplit.StartTime.ToString("H:mm") & " - " & atSplit.EndTime.ToString("H:mm")
                                                                role = atSplit.Role
                                                            End If
                                                            ' Dropping empty columns and hiding costs follow the
                                                            ' same rules as in SplitsDataFill.
                                                            If hoursGross = 0 And hoursPaid = 0 Then
                                                                If hoursActual = 0 Then
                                                                    If spanHours = 0 OrElse Not oSettings.showAllHours Then
                                                                        includeColumn = False
                                                                    Else
                                                                        hoursActual = CSng(spanHours)
                                                                    End If
                                                                End If
                                                            End If
                                                            If includeColumn Then
                                                                If Not (oSettings.showPaidValues AndAlso oSettings.data.Item(site).canSeeFinancials AndAlso (oSettings.data.Item(site).canSeeAdminFinancials OrElse Not staffListItem.HideFromNonAdminUsers)) Then
                                                                    rateBO = 0
                                                                End If
                                                                DataRowDTAdd(dt, oSettings.data.Item(site).siteNames, staffName, jobNumber, roleCode, periodStartDate, Format(dayDate, "dddd"), dayDate,
                                                                             hoursActual, hoursGross, hoursPaid, splitColumnName, site, 1, shift.StaffCode, hoursNet, shiftText, dept, role,
                                                                             payGroupName, Math.Round(rateBO, 2), externalPayrollCode)
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        Else
                                            ' An included shift with no splits still yields a row
                                            ' for the staff member and day, with zero hours in the
                                            ' first heading column and an empty job and role.
                                            defaultJobNumber = ""
                                            defaultRole = ""
                                            jobCode = ""
                                            DataRowDTAdd(dt, oSettings.data.Item(site).siteNames, staffName,
                                                         If(oSettings.showDepartment, If(jobCode = "", defaultJobNumber, jobCode), ""),
                                                         If(oSettings.showRole, If(jobCode = "", defaultRole, jobCode), ""),
                                                         periodStartDate, Format(dayDate, "dddd"), dayDate, 0, 0, 0, columnName, site, 1, staffCode, 0, "", "", "", "", 0, externalPayrollCode)
                                        End If
                                    End If
                                Next
                            Else
                                missingJobNumber = ""
                                missingRole = ""
                                missingJobCode = ""
                                DataRowDTAdd(dt, oSettings.data.Item(site).siteNames, staffName,
                                             If(oSettings.showDepartment, If(missingJobCode = "", missingJobNumber, missingJobCode), ""),
                                             If(oSettings.showRole, If(missingJobCode = "", missingRole, missingJobCode), ""),
                                             periodStartDate, Format(dayDate, "dddd"), dayDate, 0, 0, 0, columnName, site, 1, staffCode, 0, "", "", "", "", 0, externalPayrollCode)
                            End If
                        End If
                    Next

                    ' Adjustments for each staff code are reported once per timesheet, dated at
                    ' the timesheet start with "-" as the day text.
                    maxAdjustmentStaff = timesheet.Adjustments.Count - 1
                    For ixAdjustmentStaff = 0 To maxAdjustmentStaff
                        adjustmentStaffCode = timesheet.Adjustments.Keys(ixAdjustmentStaff)
                        ' Unknown staff codes are still reported, with an empty StaffListItem and
                        ' a name such as "Staff 42" for code 42.
                        adjustmentStaffName = "Staff " & adjustmentStaffCode
                        adjustmentDept = ""
                        adjustmentJobNumber = ""
                        adjustmentPayGroup = ""
                        adjustmentExternalCode = ""
                        includeAdjustment = True
                        adjustmentStaff = New Core.StaffListItem
                        If staffByCode.ContainsKey(adjustmentStaffCode) Then
                            adjustmentStaff = staffByCode.Item(adjustmentStaffCode)
                            adjustmentStaffName = modAPIStaffListItem.FullName(site, adjustmentStaff, oSettings.showSurnameFirst, False, _comodMain.UsingXero(ocPayroll.PayrollFormat <> 0), False, False, False, False, False)
                            adjustmentDept = modAPIStaffListItem.GetDefaultDepartment(adjustmentStaff, site, allDepartments)
                            adjustmentPayGroup = adjustmentStaff.PayGroup
                            adjustmentExternalCode = adjustmentStaff.ExternalPayrollCode
                        End If

                        ' includeAdjustment starts True, so unlike shifts, adjustments are kept
                        ' when neither payroll flag is set.
                        If oSettings.includeNonPayrollStaff AndAlso Not oSettings.includePayrollStaff Then
                            includeAdjustment = adjustmentStaff.IsNonPayroll
                        ElseIf Not oSettings.includeNonPayrollStaff AndAlso oSettings.includePayrollStaff Then
                            includeAdjustment = Not adjustmentStaff.IsNonPayroll
                        ElseIf oSettings.includeNonPayrollStaff AndAlso oSettings.includePayrollStaff Then
                            includeAdjustment = True
                        End If
                        If oSettings.inclideNonTerminatedStaff Then
                            includeAdjustment = includeAdjustment AndAlso Not adjustmentStaff.TerminationDate.Set
                        End If
                        If adjustmentStaff.HideOnReports Then
                            includeAdjustment = False
                        End If
                        includeAdjustment = includeAdjustment AndAlso (allowedStaff.Count = 0 OrElse (allowedStaff.ContainsKey(site) AndAlso allowedStaff.Item(site).Contains(adjustmentStaffCode)))

                        If includeAdjustment Then
                            ' The job number is the department's job field when showJobNumber and
                            ' jobCostByDepartment find the department. When only showDepartment is
                            ' set, or showRole leaves it empty, it is the department name. The row
                            ' shows department text only when showDepartment is set.
                            If oSettings.showJobNumber Then
                                If jobCostByDepartment AndAlso allDepartments.Items.ContainsKey(adjustmentDept) Then
                                    adjustmentJobNumber = allDepartments.Items.Item(adjustmentDept).MYOBJob
                                End If
                            ElseIf oSettings.showDepartment Then
                                adjustmentJobNumber = adjustmentDept
                            End If
                            If adjustmentJobNumber = "" AndAlso oSettings.showRole Then
                                adjustmentJobNumber = adjustmentDept
                            End If

                            adjustments = timesheet.Adjustments.Item(adjustmentStaffCode)
                            adjustmentsStartDate = timesheet.StartDate
                            maxAdjustments = adjustments.Count - 1
                            For ixAdjustment = 0 To maxAdjustments
                                adjustmentIndex = adjustments.Item(ixAdjustment).Index
                                ' adjustmentCosts stays 0, so every branch below ends with
                                ' adjustmentRate at 0. Example: Adjust 2.5 on a paid column gives
                                ' paid 2.5, net 2.5, gross 2.5 when InclInHrsTot is set, and no
                                ' cost.
                                adjustmentCosts = 0
                                adjustmentHours = adjustments.Item(ixAdjustment).Adjust
                                adjustmentPaid = 0
                                adjustmentGross = 0
                                adjustmentRate = 0
                                adjustmentNet = 0
                                includeAdjustmentColumn = False
                                ' Only the department selection applies to adjustments.
                                If selectedDepartments.Contains(adjustmentDept) Or adjustmentDept = "" Or selectedDepartments.Count = 0 Then
                                    includeAdjustmentColumn = True
                                End If
                                ' adjustmentIndex must be a valid column index for the timesheet's
                                ' pay group.
                                adjustmentColumnName = timesheet.PayGroups.Columns.Item(adjustmentIndex).Name
                                adjustmentFixedRate = modAPIAwardv2_0.GetFixedRate(timesheet.PayGroups.Columns.Item(adjustmentIndex), bds2)
                                If adjustmentFixedRate >= 0 Then
                                    adjustmentRate = modAPIAwardv2_0.GetMultiplier(timesheet.PayGroups.Columns.Item(adjustmentIndex), bds2) * adjustmentFixedRate * adjustmentHours
                                End If
                                If timesheet.PayGroups.Columns.Item(adjustmentIndex).InclInHrsTot Then
                                    adjustmentGross = adjustmentHours
                                    adjustmentRate = adjustmentCosts
                                Else
                                    adjustmentGross = 0
                                End If
                                If timesheet.PayGroups.Columns.Item(adjustmentIndex).IsDollars Then
                                    adjustmentRate = adjustmentCosts
                                End If
                                If timesheet.PayGroups.Columns.Item(adjustmentIndex).ExclFromHrsPaid Then
                                    If Not timesheet.PayGroups.Columns.Item(adjustmentIndex).NotToPayroll OrElse timesheet.PayGroups.Columns.Item(adjustmentIndex).InBudget Then
                                        adjustmentPaid = 0
                                        If Not timesheet.PayGroups.Columns.Item(adjustmentIndex).InBudget Then
                                            adjustmentCosts = 0
                                        End If
                                        adjustmentRate = adjustmentCosts
                                    Else
                                        adjustmentPaid = 0
                                        adjustmentRate = 0
                                    End If
                                Else
                                    adjustmentPaid = adjustmentHours
                                    adjustmentRate = adjustmentCosts
                                End If
                                If timesheet.PayGroups.Columns.Item(adjustmentIndex).InclInHrsTot Then
                                    adjustmentGross = adjustmentHours
                                Else
                                    adjustmentGross = 0
                                End If
                                If Not timesheet.PayGroups.Columns.Item(adjustmentIndex).ExclFromHrsPaid OrElse timesheet.PayGroups.Columns.Item(adjustmentIndex).InclInHrsTot Then
                                    adjustmentNet = adjustmentHours
                                End If
                                ' A zero adjustment has no gross or paid hours either, so it is
                                ' dropped.
                                If adjustmentGross = 0 And adjustmentPaid = 0 Then
                                    If adjustmentHours = 0 Then
                                        includeAdjustmentColumn = False
                                    End If
                                End If
                                If includeAdjustmentColumn Then
                                    If Not (oSettings.showPaidValues AndAlso oSettings.data.Item(site).canSeeFinancials AndAlso (oSettings.data.Item(site).canSeeAdminFinancials OrElse Not adjustmentStaff.HideFromNonAdminUsers)) Then
                                        adjustmentRate = 0
                                    End If
                                    ' Adjustment rows use periodStartDate for both dates, "-" as
                                    ' the day text and an empty role, so they never merge with
                                    ' weekday rows.
                                    DataRowDTAdd(dt, oSettings.data.Item(site).siteNames, adjustmentStaffName,
                                                 If(oSettings.showDepartment, If(adjustmentJobNumber = "", adjustmentDept, adjustmentJobNumber), ""), "",
                                                 periodStartDate, "-", periodStartDate, adjustmentHours, adjustmentGross, adjustmentPaid, adjustmentColumnName, site, 1,
                                                 adjustmentStaffCode, adjustmentNet, "", adjustmentDept, "", adjustmentPayGroup, Math.Round(adjustmentRate, 2), adjustmentExternalCode)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        Next
        ' Sorting and caption copying are shared with PopulateReportGeneratorDatatable.
        TimeSheetsBuild(dt)
        Return dt
    End Function
End Class
End Namespace
