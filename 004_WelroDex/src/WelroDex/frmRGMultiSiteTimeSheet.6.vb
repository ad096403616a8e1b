' Builds the multi-site timesheet report table in two passes over the selected sites. The first
' pass loads each site's timesheets, or in budget-summary mode builds them from rosters, and
' gathers pay-group column names and captions into the shared ColumnCaptions, HeadingCaptions and
' ColumnHeadings dictionaries. MakeDataTable runs only after that pass, so the table has a column
' for every pay group seen. The second pass walks the kept sites by site code and calls
' AddTimeSheet for day notes, pay-column amounts, printed shifts, clock times, rostered shifts and
' adjustments. The shared _comodFiles GarviDex, Access and StaffAPI are saved at the start and put
' back on both the normal path and the exception path.
Imports WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem
Imports WelroDex.TimesheetUtilsv2_0._Split.modAPISplit
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Namespace WelroDex
Partial Public Class frmRGMultiSiteTimeSheet
	Inherits frmRGBaseReport

    ''' <summary>
    ''' Retrieves the data from the Sites and adds the data to datatable
    ''' </summary>
    ''' <returns>Report datatable</returns>
    Public Overrides Function GetData() As DataTable
        Dim UserName As String
        Dim GarviDex As clGarviDexSettings
        Dim Access As clAccess
        Dim API As ObsaTo.Core.StaffList

        ' Keyed by site code and filled only for sites that pass the first-pass selection. The
        ' second pass walks these keys, so a site missing here produces no rows.
        Dim SiteList As SortedList(Of String, clsSiteFiles)
        Dim FromDate As Date
        Dim ToDate As Date
        ' Keyed by site code, each entry listing the chosen staff codes. A count of zero means no
        ' staff filter is applied, and every selection test below treats it that way.
        Dim SelectedStaffList As SortedList(Of String, List(Of String))
        Dim ShowDepartments As Boolean
        ' Keys are a pay-column name plus the hours or amount suffix. True means no non-zero value
        ' has yet been found for that column.
        Dim BlankColumns As SortedList(Of String, Boolean)
        Dim PrintSubSitesSeparately As Boolean
        ' Holds the timesheets gathered per site code in the first pass, so the second pass reuses
        ' them instead of loading them again.
        Dim TimesheetLists As SortedList(Of String, List(Of ObsaTo.Core.Timesheet))
        Dim SiteIndex As Integer
        Dim SiteCode As String
        Dim SiteSelected As Boolean

        Dim SiteFiles As clsSiteFiles
        Dim ListOfTimesheets As List(Of ObsaTo.Core.Timesheet)

        Dim Staff As ObsaTo.Core.StaffList
        Dim ListOfRosters As List(Of ObsaTo.Core.Roster)
        Dim PayGroups As ObsaTo.Core.PayGroups
        Dim RosterIndex As Integer
        Dim CurRoster As ObsaTo.Core.Roster
        Dim RosterStart, RosterEnd As Date
        Dim RosterPayGroup As ObsaTo.Core.PayGroup
        Dim BlankTimesheet, RosterTimesheet As ObsaTo.Core.Timesheet

        Dim TimesheetIndex As Integer
        Dim SiteTimesheet As ObsaTo.Core.Timesheet
        Dim ColIndex As Integer
        Dim ColumnName, ColumnCaption As String

        Dim SiteKeyIndex As Integer
        Dim SiteKey As String
        Dim SiteValid As Boolean
        Dim PayLevels As clPayLevels
        Dim Quals As clQualifications
        Dim GlobalSettings As clGlobalSettings
        Dim BaseSheet As clsSiteFiles
        Dim SiteStaff As ObsaTo.Core.StaffList
        Dim AwardList As ObsaTo.Core.CustomisedAward
        Dim ShiftList As SortedList(Of Date, SortedList(Of String, ObsaTo.Core.Roster.Shift))
        Dim ClockInOutEvents As SortedList(Of Date, SortedList(Of String, List(Of ObsaTo.Core.ClockTimes.ClockTime)))
        Dim SiteRosters As List(Of ObsaTo.Core.Roster)
        Dim ListOfClockTimes As List(Of ObsaTo.Core.ClockTimes)
        Dim ClockTimesIndex As Integer
        Dim SiteTimesheets As List(Of ObsaTo.Core.Timesheet)
        Dim StaffName As String
        Dim FirstColumn As String

        Dim CurrentTimeSheet As ObsaTo.Core.Timesheet
        Dim TimesheetAward As ObsaTo.Core.CustomisedAward
        Dim SiteProgress As String
        Dim TimesheetStaff As List(Of ObsaTo.Core.StaffListItem)
        Dim DayDate As Date
        Dim PeriodText As String
        Dim DayIndex As Integer
        Dim CurDay As ObsaTo.Core.Timesheet.Day
        Dim DayNotes As String
        Dim DeptIndex As Integer
        Dim DeptKey, DeptNotes As String

        Dim ShiftIndex As Integer
        Dim CurShift As ObsaTo.Core.Timesheet.Shift
        Dim StaffListItem As ObsaTo.Core.StaffListItem
        Dim StaffIndex As Integer
        Dim IncludeStaff As Boolean
        Dim BaseRate As Single
        Dim Department As String
        Dim StaffPayGroup As String
        Dim ShiftString As String
        Dim ExternalPayrollCode As String

        Dim CurSplit As ObsaTo.Core.Timesheet.Split
        Dim TSColIndex, ColumnIndex As Integer
        Dim PayGroupColumnName, PayGroupColumnCaption As String
        Dim CurHours, CurWage As Single
        Dim TotHrs, TotWages, ActHrs, ActWages As Single
        Dim SplitDepartment As String
        Dim FixedRate As Single
        Dim AddRow As Boolean

        Dim ClockList As List(Of ObsaTo.Core.ClockTimes.ClockTime)
        Dim ClockIndex As Integer
        Dim CurClock As ObsaTo.Core.ClockTimes.ClockTime
        Dim RosterShift As ObsaTo.Core.Roster.Shift
        Dim RosterSplitIndex As Integer
        Dim RosterSplit As ObsaTo.Core.Roster.Split

        Dim AdjustmentIndex As Integer
        Dim AdjustmentStaffCode As String
        Dim AdjustmentStaff As ObsaTo.Core.StaffListItem
        Dim AdjustmentPayGroup, AdjustmentDepartment As String
        Dim Adjustments As List(Of ObsaTo.Core.Timesheet.Adjustment)
        Dim AdjustmentDate As Date
        Dim AdjustItemIndex, AdjustColIndex As Integer
        Dim AdjustValue As Single
        Dim AdjustColName As String

        Dim SortedView As DataView
        Dim HoursKey, AmountKey As String
        Dim BlankIndex As Integer

        'Get Details
        UserName = Cloud.Session.modSession.Username
        ' GarviDex, Access and StaffAPI are saved here and put back at RestoreSettings. StaffAPI is
        ' overwritten for each site in budget mode.
        GarviDex = _comodMain.Clone(_comodFiles.GarviDex)
        ' GarviDex and Access are snapshotted through _comodMain.Clone. API holds the StaffAPI
        ' reference itself, because budget mode swaps that reference for each site.
        Access = _comodMain.Clone(_comodFiles.Access)
        API = _comodFiles.StaffAPI

        ShowTotalsAtTop = True
        SiteList = New SortedList(Of String, clsSiteFiles)

        'Set the Current Bounds of the Data
        FromDate = DateRangeOrPeriodSelection.dtpStart.Value.Date
        ' Both bounds drop their time of day. Every later range test is inclusive at both ends, so
        ' a day equal to ToDate is kept.
        ToDate = DateRangeOrPeriodSelection.dtpEnd.Value.Date

        SelectedStaffList = StaffSelection.SelectedStaff
        ShowDepartments = False
        BlankColumns = New SortedList(Of String, Boolean)

        DoNotDatabind = True
        ' The grid gets two fixed header rows. Data binding is turned off through DoNotDatabind
        ' before any data is built.
        ReportGrid.Rows.Fixed = 2

        ' Subsites are split out only when both the user option and the GarviDex setting are on.
        ' When they are, every roster, timesheet and clock-times list loaded below goes through
        ' AdjustForDummysites_FromCentralised.
        PrintSubSitesSeparately = SiteListSelection.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty

        ' At a centralised payroll bureau location, splitting by subsite is forced on whatever the
        ' checkbox says.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            PrintSubSitesSeparately = True
        End If

        Try
            ' Columns, captions and the site list are cleared so that a rerun of the report starts
            ' from empty.
            GridActions.ResetCols()
            ColumnCaptions.Clear()
            SiteList.Clear()
            TimesheetLists = New SortedList(Of String, List(Of ObsaTo.Core.Timesheet))

            ' SiteListSelection(False) serves both as the number of selected sites and as the
            ' progress total. The index picks the matching key from SelectedSitesList(True).
            For SiteIndex = 0 To SiteListSelection(False) - 1

                SiteCode = SiteListSelection.SelectedSitesList(True).Keys(SiteIndex)
                ' The site files are built from the cloned GarviDex and Access, not from the live
                ' _comodFiles objects.
                SiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, SiteCode, GarviDex, Access)

                ' A site qualifies when its account loads and either no staff are selected or the
                ' staff selection has an entry for this site code. With a selection keyed only by
                ' site A, site B is skipped even if its account loads. The non-short-circuit And
                ' means TryLoadAccount runs for every site.
                SiteSelected = CompilerShims.RosterHelpers.TryLoadAccount(SiteCode) And (SelectedStaffList.Count = 0 OrElse SelectedStaffList.ContainsKey(SiteCode))
                ShowProgress(SiteIndex + 1, SiteListSelection(False), StringResources2.StringTable.GetMessageText(551822))

                If SiteSelected Then

                    ' The guard stops Add from throwing if a site code comes up a second time. The
                    ' first site files stored for a code are kept.
                    If Not SiteList.ContainsKey(SiteCode) Then
                        SiteList.Add(SiteCode, SiteFiles)
                    End If

                    ' In budget-summary mode, timesheets are generated from the site's rosters
                    ' rather than read from saved timesheets.
                    If ViewMode = eViewMode.BudgetSummary Then

                        ListOfTimesheets = New List(Of ObsaTo.Core.Timesheet)

                        'Get the staff for this site
                        Staff = SiteFiles.Site_Stafflist()
                        ' The shared _comodFiles.StaffAPI is replaced with this site's staff list.
                        ' The value saved in API is put back at RestoreSettings, or in the Catch
                        ' block if an exception occurs.
                        _comodFiles.StaffAPI = Staff

                        ' Rosters are fetched for the report range. The overlap test below decides
                        ' which of them become timesheets.
                        ListOfRosters = SiteFiles.Site_ListOfRosters(Me, FromDate, ToDate)

                        If PrintSubSitesSeparately Then
                            For RosterIndex = 0 To ListOfRosters.Count - 1
                                ListOfRosters(RosterIndex) = CType(SiteFiles.AdjustForDummysites_FromCentralised(ListOfRosters(RosterIndex)), ObsaTo.Core.Roster)
                            Next
                        End If

                        ' The site pay groups are loaded once per site and reused to build each
                        ' roster's pay group.
                        PayGroups = CType(GetSitePayGroups(SiteFiles, Me), ObsaTo.Core.PayGroups)

                        For RosterIndex = 0 To ListOfRosters.Count - 1
                            CurRoster = ListOfRosters(RosterIndex)
                            RosterStart = CurRoster.StartDate
                            RosterEnd = CurRoster.EndDate

                            ' Given StartDate <= EndDate, this is a plain overlap test. For a
                            ' range of the 1st to the 14th, a roster from the 10th to the 20th
                            ' passes the first clause and one from the 28th of the previous month
                            ' to the 5th passes the second. A roster that ends before the 1st or
                            ' starts after the 14th fails both clauses.
                            If (RosterEnd >= ToDate And RosterStart <= ToDate) OrElse (RosterEnd <= ToDate And RosterEnd >= FromDate) Then
                                ' The roster's pay group is combined with the site pay groups. A
                                ' blank timesheet covering the roster's own dates is then filled
                                ' by GenerateTimesheetReport, which can use confirmed days
                                ' depending on the checkbox.
                                RosterPayGroup = CType(BuildRosterPayGroups(CurRoster, PayGroups), ObsaTo.Core.PayGroup)
                                BlankTimesheet = CType(BuildSiteTimesheet(Me, SiteFiles, RosterStart, RosterEnd), ObsaTo.Core.Timesheet)
                                RosterTimesheet = CType(GenerateTimesheetReport(Me, SiteCode, BlankTimesheet, CurRoster, Staff, RosterPayGroup, chkUseConfirmedDays.Checked), ObsaTo.Core.Timesheet)
                                ListOfTimesheets.Add(RosterTimesheet)
                            End If
                        Next

                    Else

                        ' Outside budget mode, saved timesheets are read for the range, shaped by
                        ' the most-recent-only, site-timesheet and include-incomplete options.
                        ListOfTimesheets = SiteFiles.Site_ListOfTimeSheets(Me, FromDate, ToDate, chkMostRecentOnly.Checked, chkUseSiteTimesheet.Checked, chkIncludeIncompleteTS.Checked)

                        If PrintSubSitesSeparately Then
                            For TimesheetIndex = 0 To ListOfTimesheets.Count - 1
                                ListOfTimesheets(TimesheetIndex) = CType(SiteFiles.AdjustForDummysites_FromCentralised(ListOfTimesheets(TimesheetIndex)), ObsaTo.Core.Timesheet)
                            Next
                        End If

                    End If

                    'collect the column headers from each timesheet
                    For TimesheetIndex = 0 To ListOfTimesheets.Count - 1

                        SiteTimesheet = ListOfTimesheets(TimesheetIndex)

                        ' A timesheet with no pay-group columns gets the site's pay groups active
                        ' as of Now, not as of its own period. The timesheet object is changed in
                        ' place, so the second pass sees the same columns.
                        If SiteTimesheet.PayGroups.Columns.Count = 0 Then
                            SiteTimesheet.PayGroups = CType(GetActivePayGroups(GetSitePayGroups(SiteFiles, Me), Now), ObsaTo.Core.PayGroup)
                        End If

                        ' The column positions here are the ones that TSColumns keys and
                        ' adjustment indexes refer to later.
                        For ColIndex = 0 To SiteTimesheet.PayGroups.Columns.Count - 1
                            ColumnName = SiteTimesheet.PayGroups.Columns(ColIndex).Name
                            ColumnCaption = NameOrAlias(SiteTimesheet.PayGroups.Columns(ColIndex))

                            ' Captions are keyed by column name, so when two timesheets share a
                            ' name the first caption found is kept.
                            If Not ColumnCaptions.ContainsKey(ColumnName) Then
                                ColumnCaptions.Add(ColumnName, ColumnCaption)
                            End If

                            ' Columns marked NotToPayroll are recorded in HeadingCaptions. The
                            ' second pass adds to HeadingCaptions too, for columns it meets there.
                            If SiteTimesheet.PayGroups.Columns(ColIndex).NotToPayroll Then
                                If Not HeadingCaptions.ContainsKey(ColumnName) Then
                                    HeadingCaptions.Add(ColumnName, ColumnCaption)
                                End If
                            End If

                            ' A column goes into ColumnHeadings only when all three hold: excluded
                            ' from hours paid, not to payroll, and not in budget.
                            If SiteTimesheet.PayGroups.Columns(ColIndex).ExclFromHrsPaid Then
                                If SiteTimesheet.PayGroups.Columns(ColIndex).NotToPayroll Then
                                    If Not SiteTimesheet.PayGroups.Columns(ColIndex).InBudget Then
                                        If Not ColumnHeadings.ContainsKey(ColumnName) Then
                                            ColumnHeadings.Add(ColumnName, ColumnCaption)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next

                    ' If a site is selected again, its newer timesheet list replaces the older
                    ' one.
                    If Not TimesheetLists.ContainsKey(SiteCode) Then
                        TimesheetLists.Add(SiteCode, ListOfTimesheets)
                    Else
                        TimesheetLists(SiteCode) = ListOfTimesheets
                    End If

                End If

                ' The form is unlocked after every site, whether or not that site was selected.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)
            Next

            ' The table is built only now, because its pay columns depend on every caption
            ' collected from every site.
            MakeDataTable()

            ' With no pay columns there is nothing to report. Control jumps straight to
            ' RestoreSettings and returns ReportTable as MakeDataTable left it, skipping sorting,
            ' blank-column removal and the title refresh.
            If ColumnCaptions.Count = 0 Then
                GoTo RestoreSettings
            End If

            'loop through each staff item for each site and add it to the datatable
            For SiteKeyIndex = 0 To SiteList.Count - 1

                ' SiteList is a SortedList, so sites are processed in site-code order rather than
                ' in the order they were selected.
                SiteKey = SiteList.Keys(SiteKeyIndex)

                SiteValid = IsSiteNameValid(SiteKey)
                ' Pay levels, qualification auto-adjustments and global settings are loaded before
                ' the selection check, so they are loaded even for sites that are then skipped.
                PayLevels = CType(GetSitePayLevels(SiteList(SiteKey)), clPayLevels)
                Quals = CType(GetSitePayLevelAutoAdjustments(SiteList(SiteKey)), clQualifications)
                GlobalSettings = CType(GetSiteGlobalSettings(SiteList(SiteKey)), clGlobalSettings)

                ' The first pass checked the account load. Here the site name check
                ' (IsSiteNameValid) and the same staff-selection rule decide.
                SiteSelected = SiteValid And (SelectedStaffList.Count = 0 OrElse SelectedStaffList.ContainsKey(SiteKey))
                ShowProgress(SiteKeyIndex + 1, SiteList.Count, StringResources2.StringTable.GetMessageText(551822))

                If SiteSelected Then

                    BaseSheet = SiteList(SiteKey)
                    SiteStaff = BaseSheet.Site_Stafflist()
                    ' The site's customised award is loaded once. UseCustomisedAward then picks
                    ' the award to use for each timesheet.
                    AwardList = CType(GetSiteCustomisedAward(BaseSheet, Me), ObsaTo.Core.CustomisedAward)

                    'now get the roster and clock in / out information for the site.
                    ShiftList = New SortedList(Of Date, SortedList(Of String, ObsaTo.Core.Roster.Shift))

                    If chkShowRosterShifts.Checked Then
                        SiteRosters = SiteList(SiteKey).Site_ListOfRosters(Me, FromDate, ToDate)

                        If PrintSubSitesSeparately Then
                            For RosterIndex = 0 To SiteRosters.Count - 1
                                SiteRosters(RosterIndex) = CType(SiteList(SiteKey).AdjustForDummysites_FromCentralised(SiteRosters(RosterIndex)), ObsaTo.Core.Roster)
                            Next
                        End If

                        ' The index is keyed by date and then by staff code, holding one roster
                        ' shift per staff member per day.
                        ShiftList = RosterQueries.RosterQueryHelpers.BuildRosterShiftIndex(SiteRosters, SiteList(SiteKey).Site_GarviDex())
                    End If

                    ' ClockInOutEvents starts empty for the same reason as ShiftList: lookups miss
                    ' when clock times are not shown.
                    ClockInOutEvents = New SortedList(Of Date, SortedList(Of String, List(Of ObsaTo.Core.ClockTimes.ClockTime)))

                    If chkShowClockTimes.Checked Then
                        ListOfClockTimes = SiteList(SiteKey).Site_ListOfClockTimes(FromDate, ToDate)

                        If PrintSubSitesSeparately Then
                            For ClockTimesIndex = 0 To ListOfClockTimes.Count - 1
                                ListOfClockTimes(ClockTimesIndex) = CType(SiteList(SiteKey).AdjustForDummysites_FromCentralised(ListOfClockTimes(ClockTimesIndex)), ObsaTo.Core.ClockTimes)
                            Next
                        End If

                        ' Clock events are indexed by date and then by staff code, giving each
                        ' staff member a list of clock times for each day.
                        ClockInOutEvents = RosterQueries.RosterQueryHelpers.BuildClockTimeIndex(ListOfClockTimes, SiteList(SiteKey).Site_GarviDex())
                    End If

                    If TimesheetLists.ContainsKey(SiteKey) Then
                        SiteTimesheets = TimesheetLists(SiteKey)
                    Else
                        ' The empty fallback makes the timesheet loop do nothing for a site with
                        ' no stored list.
                        SiteTimesheets = New List(Of ObsaTo.Core.Timesheet)
                    End If

                    StaffName = ""
                    ' FirstColumn is the first caption key. The earlier zero-count jump guarantees
                    ' it exists. It names the pay column used for placeholder rows of shifts that
                    ' have no splits.
                    FirstColumn = ColumnCaptions.Keys(0)

                    For TimesheetIndex = 0 To SiteTimesheets.Count - 1

                        'get the current timesheet to process
                        CurrentTimeSheet = SiteTimesheets(TimesheetIndex)
                        ' The award chosen for this timesheet supplies the fixed rates and
                        ' multipliers applied to its pay columns.
                        TimesheetAward = CType(UseCustomisedAward(CurrentTimeSheet, AwardList), ObsaTo.Core.CustomisedAward)

                        ' The progress text combines this site's position in the list with the
                        ' total number of sites.
                        SiteProgress = (SiteKeyIndex + 1).ToString() & StringResources2.StringTable.GetMessageText(17368) & SiteList.Count.ToString()
                        ShowProgress(TimesheetIndex + 1, SiteTimesheets.Count, StringResources2.StringTable.GetMessageText(569930) & SiteProgress & StringResources2.StringTable.GetMessageText(571898))

                        If CurrentTimeSheet IsNot Nothing Then

                            TimesheetStaff = CurrentTimeSheet.Staff
                            DayDate = CurrentTimeSheet.StartDate
                            ' The period label is the start and end dates in the same format
                            ' string, joined by a separator.
                            PeriodText = CurrentTimeSheet.StartDate.ToString(StringResources2.StringTable.GetMessageText(217818)) & StringResources2.StringTable.GetMessageText(5448) & CurrentTimeSheet.EndDate.ToString(StringResources2.StringTable.GetMessageText(217818))

                            'get the date days for this period
                            For DayIndex = 0 To CurrentTimeSheet.Days.Count - 1

                                DayDate = CurrentTimeSheet.Days.Items.Keys(DayIndex)

                                If DayDate >= FromDate AndAlso DayDate <= ToDate Then

                                    StaffName = ""
                                    ' The staff name and FirstColumn are reset for each day, so a
                                    ' day with no included staff carries no name over from the day
                                    ' before.
                                    FirstColumn = ColumnCaptions.Keys(0)

                                    If CurrentTimeSheet.Days.Items.ContainsKey(DayDate) Then

                                        CurDay = CurrentTimeSheet.Days.Items(DayDate)

                                        If chkPrintTSNotes.Checked Then
                                            DayNotes = ""

                                            ' The notes from all departments for the day are
                                            ' joined, each non-empty note followed by the
                                            ' separator. One notes row is added per day, and only
                                            ' if some note text exists.
                                            If CurrentTimeSheet.Days.Items(DayDate).DepartmentInfo.Count > 0 Then
                                                For DeptIndex = 0 To CurrentTimeSheet.Days.Items(DayDate).DepartmentInfo.Count - 1
                                                    DeptKey = CurrentTimeSheet.Days.Items(DayDate).DepartmentInfo.Keys(DeptIndex)
                                                    DeptNotes = CurrentTimeSheet.Days.Items(DayDate).DepartmentInfo(DeptKey).Notes

                                                    If DeptNotes <> "" Then
                                                        DayNotes = DayNotes & DeptNotes & StringResources2.StringTable.GetMessageText(4824)
                                                    End If
                                                Next

                                                If DayNotes <> "" Then
                                                    ' Notes rows carry zero hours and wages and -1 in
                                                    ' the argument that holds 1 on staff rows and 99 on
                                                    ' adjustment rows. That value sets the three row
                                                    ' kinds apart.
                                                    AddTimeSheet(BaseSheet.SiteName(), StringResources2.StringTable.GetMessageText(571920), "", 0, StringResources2.StringTable.GetMessageText(245450), PeriodText, CurrentTimeSheet.StartDate, CurrentTimeSheet.EndDate, Format(DayDate, StringResources2.StringTable.GetMessageText(52292)), DayDate, 0, 0, 0, StringResources2.StringTable.GetMessageText(245450), 0, 0, 0, BaseSheet.SiteCode, -1, StringResources2.StringTable.GetMessageText(245450), "", DayNotes)
                                                End If
                                            End If
                                        End If

                                        'cycle through the shifts
                                        For ShiftIndex = 0 To CurDay.Shifts.Count - 1

                                            CurShift = CurDay.Shifts(ShiftIndex)
                                            ' The staff item is resolved from the timesheet's own
                                            ' staff list by staff code, through
                                            ' GetOrCreateStaffItem.
                                            StaffListItem = CompilerShims.RosterHelpers.GetOrCreateStaffItem(CurShift.StaffCode, TimesheetStaff)

                                            ' A shift passes the department check if the site does
                                            ' not restrict departments, all departments are
                                            ' accessible, or the employee is in an allowed
                                            ' department.
                                            If Not RestrictsDepartments(BaseSheet) OrElse BaseSheet.AllDepartmentsAccessible() OrElse IsEmployeeInAllowedDepts(BaseSheet, StaffListItem) Then

                                                ' The base rate is worked out for this specific day
                                                ' from pay levels and qualification auto-adjustments
                                                ' within the timesheet period.
                                                BaseRate = GetBaseRate(StaffListItem, PayLevels, Quals, CurrentTimeSheet.StartDate, CurrentTimeSheet.EndDate, DayDate)

                                                ' Only non-payroll ticked keeps only non-payroll
                                                ' staff, only payroll ticked keeps only payroll
                                                ' staff, and both ticked keeps everyone. With
                                                ' neither ticked, IncludeStaff stays False and no
                                                ' staff rows are produced.
                                                IncludeStaff = False
                                                If chkNonPayrollStaff.Checked AndAlso Not chkIncludePayrollStaff.Checked Then
                                                    If StaffListItem.IsNonPayroll Then
                                                        IncludeStaff = True
                                                    End If
                                                ElseIf Not chkNonPayrollStaff.Checked AndAlso chkIncludePayrollStaff.Checked Then
                                                    If Not StaffListItem.IsNonPayroll Then
                                                        IncludeStaff = True
                                                    End If
                                                ElseIf chkNonPayrollStaff.Checked AndAlso chkIncludePayrollStaff.Checked Then
                                                    IncludeStaff = True
                                                End If

                                                ' FindStaffIndex returns -1 when the code is absent
                                                ' from the site staff list. In that case the
                                                ' HideOnReports and site-membership checks below are
                                                ' skipped and the staff member stays included.
                                                StaffIndex = FindStaffIndex(SiteStaff, CurShift.StaffCode, True)
                                                If StaffIndex <> -1 Then
                                                    If SiteStaff.Items(StaffIndex).HideOnReports Then
                                                        IncludeStaff = False
                                                    End If
                                                End If

                                                If IncludeStaff Then
                                                    ' At a payroll bureau location that uses site
                                                    ' timesheets, a staff member found in the site list
                                                    ' must also list this site in Sites, or the shift is
                                                    ' dropped.
                                                    If _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                                                        If StaffIndex >= 0 Then
                                                            If chkUseSiteTimesheet.Checked Then
                                                                If Not SiteStaff.Items(StaffIndex).Sites.Contains(SiteKey) Then
                                                                    IncludeStaff = False
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                                ' The staff filter can only narrow the result. It is
                                                ' evaluated only for shifts that are still included.
                                                If IsUsingStaffFilter(StaffSelection) Then
                                                    If IncludeStaff Then
                                                        IncludeStaff = IncludeStaff AndAlso RosterQueries.RosterQueryHelpers.IsStaffVisible(SiteKey, StaffListItem, CStr(GetFilterText(StaffSelection)), StaffSelection.SelectedStaff)
                                                    End If
                                                End If

                                                If IncludeStaff Then

                                                    ' Names are formatted surname-first or
                                                    ' first-name-first, depending on the radio button.
                                                    StaffName = FullName(SiteKey, StaffListItem, rdSurnameFirstName.Checked, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)

                                                    ' ShowDepartments latches to True on the first
                                                    ' non-empty department anywhere in the report. After
                                                    ' the loops it decides how the report is grouped in
                                                    ' SetReportGroupActions.
                                                    Department = CStr(GetDefaultDepartment(StaffListItem, SiteKey, _comodFiles.GarviDex))
                                                    If Not ShowDepartments AndAlso Department <> "" Then
                                                        ShowDepartments = True
                                                    End If

                                                    StaffPayGroup = StaffListItem.PayGroup

                                                    ' A shift with splits produces one row per non-zero
                                                    ' pay column, plus optional shift, clock and roster
                                                    ' text rows. A shift without splits produces a
                                                    ' single placeholder row.
                                                    If CurShift.Splits.Count > 0 Then

                                                        ShiftString = ""

                                                        For Each CurSplit In CurShift.Splits

                                                            ' Department is overwritten by each split. After the
                                                            ' loop it holds the last split's department, which
                                                            ' the shift, clock and roster text rows below then
                                                            ' use.
                                                            Department = CurSplit.Department
                                                            If Not ShowDepartments AndAlso Department <> "" Then
                                                                ShowDepartments = True
                                                            End If

                                                            If chkPrintShifts.Checked Then
                                                                ' A split is printed only when its start and end
                                                                ' differ under the time format, so zero-length
                                                                ' splits leave no text. The whole accumulated string
                                                                ' is lowercased before each separator is appended.
                                                                If CurSplit.StartTime.ToString(StringResources2.StringTable.GetMessageText(571962)) <> CurSplit.EndTime.ToString(StringResources2.StringTable.GetMessageText(571962)) Then
                                                                    ShiftString = ShiftString & CurSplit.StartTime.ToString(StringResources2.StringTable.GetMessageText(571962)) & StringResources2.StringTable.GetMessageText(25248) & CurSplit.EndTime.ToString(StringResources2.StringTable.GetMessageText(571962))
                                                                    ShiftString = ShiftString.ToLower() & StringResources2.StringTable.GetMessageText(4824)
                                                                End If
                                                            End If

                                                            If CurSplit.TSColumns.Count > 0 Then
                                                                For TSColIndex = 0 To CurSplit.TSColumns.Count - 1

                                                                    ' TSColumns keys are positions in this timesheet's
                                                                    ' PayGroups.Columns. A position past the end of that
                                                                    ' list is skipped rather than allowed to throw.
                                                                    ColumnIndex = CurSplit.TSColumns.Keys(TSColIndex)

                                                                    If ColumnIndex < CurrentTimeSheet.PayGroups.Columns.Count Then

                                                                        PayGroupColumnName = CurrentTimeSheet.PayGroups.Columns(ColumnIndex).Name
                                                                        PayGroupColumnCaption = NameOrAlias(CurrentTimeSheet.PayGroups.Columns(ColumnIndex))

                                                                        ' Minutes become hours: 450 minutes gives 7.5.
                                                                        CurHours = GetColMinutes(CurSplit, ColumnIndex, 0) / 60
                                                                        ' The stored value is divided by 100000, so a stored
                                                                        ' 2,500,000 becomes a wage of 25.
                                                                        CurWage = CSng(CurSplit.TSColumns(ColumnIndex).BeforeBonusCentsTimes1000 / 100000)

                                                                        ActHrs = 0
                                                                        TotHrs = 0
                                                                        ActWages = 0
                                                                        TotWages = 0
                                                                        SplitDepartment = CurSplit.Department

                                                                        If ViewMode = eViewMode.BudgetSummary Then
                                                                            ' Budget loading raises the wage by the site's
                                                                            ' percentage: a wage of 100 with a loading of 10
                                                                            ' becomes 110. A fixed rate found next replaces this
                                                                            ' loaded figure entirely.
                                                                            CurWage = CurWage + CurWage * (GlobalSettings.Roster.PercentageBudgetLoading / 100)
                                                                        End If

                                                                        FixedRate = GetFixedRate(CurrentTimeSheet.PayGroups.Columns(ColumnIndex), TimesheetAward)
                                                                        ' A negative FixedRate means the column has no fixed
                                                                        ' rate. Otherwise the wage is multiplier times rate
                                                                        ' times hours, so 1.5 x 20 x 4 gives 120.
                                                                        If FixedRate >= 0 Then
                                                                            CurWage = GetMultiplier(CurrentTimeSheet.PayGroups.Columns(ColumnIndex), TimesheetAward) * FixedRate * CurHours
                                                                        End If

                                                                        ' Columns excluded from hours paid contribute no
                                                                        ' actual hours. Their wage is zeroed and recorded in
                                                                        ' ColumnHeadings only when the column is also not to
                                                                        ' payroll and not in budget; otherwise the wage
                                                                        ' still counts as actual wages.
                                                                        If CurrentTimeSheet.PayGroups.Columns(ColumnIndex).ExclFromHrsPaid Then
                                                                            ActHrs = 0
                                                                            ActWages = 0
                                                                            If CurrentTimeSheet.PayGroups.Columns(ColumnIndex).NotToPayroll AndAlso Not CurrentTimeSheet.PayGroups.Columns(ColumnIndex).InBudget Then
                                                                                If Not ColumnHeadings.ContainsKey(PayGroupColumnName) Then
                                                                                    ColumnHeadings.Add(PayGroupColumnName, PayGroupColumnCaption)
                                                                                End If
                                                                                CurWage = 0
                                                                            Else
                                                                                ActWages = CurWage
                                                                            End If
                                                                        Else
                                                                            ActHrs = CurHours
                                                                            ActWages = CurWage
                                                                        End If

                                                                        ' Totals are taken only for columns marked
                                                                        ' InclInHrsTot. TotWages uses CurWage after any
                                                                        ' zeroing above.
                                                                        If CurrentTimeSheet.PayGroups.Columns(ColumnIndex).InclInHrsTot Then
                                                                            TotHrs = CurHours
                                                                            TotWages = CurWage
                                                                        Else
                                                                            TotHrs = 0
                                                                            TotWages = 0
                                                                        End If

                                                                        ' Dollar columns always report their wage as actual
                                                                        ' wages, even in the excluded branch. If CurWage was
                                                                        ' zeroed there, this simply stays zero.
                                                                        If CurrentTimeSheet.PayGroups.Columns(ColumnIndex).IsDollars Then
                                                                            ActWages = CurWage
                                                                        End If

                                                                        AddRow = True

                                                                        ' Not-to-payroll columns are recorded as headings,
                                                                        ' and their rows are kept only when all columns are
                                                                        ' shown.
                                                                        If CurrentTimeSheet.PayGroups.Columns(ColumnIndex).NotToPayroll Then
                                                                            If Not HeadingCaptions.ContainsKey(PayGroupColumnName) Then
                                                                                HeadingCaptions.Add(PayGroupColumnName, PayGroupColumnCaption)
                                                                            End If
                                                                            If Not chkShowAllColumns.Checked Then
                                                                                AddRow = False
                                                                            End If
                                                                        End If

                                                                        ' A row is dropped when all three hour figures and
                                                                        ' the actual wage are zero. CurWage and TotWages
                                                                        ' play no part in this test.
                                                                        If TotHrs = 0 AndAlso ActHrs = 0 AndAlso ActWages = 0 AndAlso CurHours = 0 Then
                                                                            AddRow = False
                                                                        End If

                                                                        ExternalPayrollCode = StaffListItem.ExternalPayrollCode

                                                                        If AddRow Then
                                                                            ' Pay-column rows pass the staff code, the pay group
                                                                            ' and the marker value 1. The last text argument is
                                                                            ' left empty.
                                                                            AddTimeSheet(BaseSheet.SiteName(), StaffName, ExternalPayrollCode, BaseRate, SplitDepartment, PeriodText, CurrentTimeSheet.StartDate, CurrentTimeSheet.EndDate, Format(DayDate, StringResources2.StringTable.GetMessageText(52292)), DayDate, CurHours, TotHrs, ActHrs, PayGroupColumnName, CurWage, TotWages, ActWages, BaseSheet.SiteCode, 1, CurShift.StaffCode, StaffPayGroup, "")
                                                                        End If

                                                                    End If
                                                                Next
                                                            End If
                                                        Next

                                                        ' The collected split times become one text row with
                                                        ' zero amounts, under a pay-column name taken from
                                                        ' the string table.
                                                        If chkPrintShifts.Checked Then
                                                            If ShiftString <> "" Then
                                                                ExternalPayrollCode = StaffListItem.ExternalPayrollCode
                                                                AddTimeSheet(BaseSheet.SiteName(), StaffName, ExternalPayrollCode, BaseRate, Department, PeriodText, CurrentTimeSheet.StartDate, CurrentTimeSheet.EndDate, Format(DayDate, StringResources2.StringTable.GetMessageText(52292)), DayDate, 0, 0, 0, StringResources2.StringTable.GetMessageText(567868), 0, 0, 0, BaseSheet.SiteCode, 1, CurShift.StaffCode, StaffPayGroup, ShiftString)
                                                            End If
                                                        End If

                                                        'add the clock times
                                                        If chkShowClockTimes.Checked Then
                                                            ExternalPayrollCode = StaffListItem.ExternalPayrollCode

                                                            ' Clock events are paired in list order. A clock-in
                                                            ' appends its time and the separator, first
                                                            ' inserting a marker if the previous clock-in was
                                                            ' never closed. A clock-out closes an open pair, or
                                                            ' is prefixed with a marker when there is no open
                                                            ' clock-in. The result is lowercased when the row is
                                                            ' added.
                                                            If ClockInOutEvents.ContainsKey(DayDate) AndAlso ClockInOutEvents(DayDate).ContainsKey(CurShift.StaffCode) Then
                                                                ShiftString = ""
                                                                ClockList = ClockInOutEvents(DayDate)(CurShift.StaffCode)

                                                                For ClockIndex = 0 To ClockList.Count - 1
                                                                    CurClock = ClockList(ClockIndex)

                                                                    If CurClock.IsClockIn Then
                                                                        If ShiftString.EndsWith(StringResources2.StringTable.GetMessageText(25248)) Then
                                                                            ShiftString = ShiftString & StringResources2.StringTable.GetMessageText(571978)
                                                                        End If
                                                                        ShiftString = ShiftString & CurClock.Time.ToString(StringResources2.StringTable.GetMessageText(571962)) & StringResources2.StringTable.GetMessageText(25248)
                                                                    Else
                                                                        If ShiftString.EndsWith(StringResources2.StringTable.GetMessageText(25248)) Then
                                                                            ShiftString = ShiftString & CurClock.Time.ToString(StringResources2.StringTable.GetMessageText(571962)) & StringResources2.StringTable.GetMessageText(4824)
                                                                        Else
                                                                            ShiftString = ShiftString & StringResources2.StringTable.GetMessageText(572004) & CurClock.Time.ToString(StringResources2.StringTable.GetMessageText(571962)) & StringResources2.StringTable.GetMessageText(4824)
                                                                        End If
                                                                    End If
                                                                Next

                                                                If ShiftString <> "" Then
                                                                    AddTimeSheet(BaseSheet.SiteName(), StaffName, ExternalPayrollCode, BaseRate, Department, PeriodText, CurrentTimeSheet.StartDate, CurrentTimeSheet.EndDate, Format(DayDate, StringResources2.StringTable.GetMessageText(52292)), DayDate, 0, 0, 0, StringResources2.StringTable.GetMessageText(570174), 0, 0, 0, BaseSheet.SiteCode, 1, CurShift.StaffCode, StaffPayGroup, ShiftString.ToLower())
                                                                End If
                                                            End If
                                                        End If

                                                        'add the rostered shifts
                                                        If chkShowRosterShifts.Checked Then
                                                            ExternalPayrollCode = StaffListItem.ExternalPayrollCode
                                                            ShiftString = ""

                                                            ' Only the one roster shift indexed for this staff
                                                            ' member and day is printed, with each of its splits
                                                            ' formatted as start and end.
                                                            If ShiftList.ContainsKey(DayDate) AndAlso ShiftList(DayDate).ContainsKey(CurShift.StaffCode) Then
                                                                ShiftString = ""
                                                                RosterShift = ShiftList(DayDate)(CurShift.StaffCode)

                                                                For RosterSplitIndex = 0 To RosterShift.Splits.Count - 1
                                                                    RosterSplit = RosterShift.Splits(RosterSplitIndex)
                                                                    ShiftString = ShiftString & RosterSplit.StartTime.ToString(StringResources2.StringTable.GetMessageText(571962)) & StringResources2.StringTable.GetMessageText(25248) & RosterSplit.EndTime.ToString(StringResources2.StringTable.GetMessageText(571962))
                                                                    ShiftString = ShiftString.ToLower() & StringResources2.StringTable.GetMessageText(4824)
                                                                Next
                                                            End If

                                                            If ShiftString <> "" Then
                                                                AddTimeSheet(BaseSheet.SiteName(), StaffName, ExternalPayrollCode, BaseRate, Department, PeriodText, CurrentTimeSheet.StartDate, CurrentTimeSheet.EndDate, Format(DayDate, StringResources2.StringTable.GetMessageText(52292)), DayDate, 0, 0, 0, StringResources2.StringTable.GetMessageText(570144), 0, 0, 0, BaseSheet.SiteCode, 1, CurShift.StaffCode, StaffPayGroup, ShiftString)
                                                            End If
                                                        End If

                                                    Else
                                                        ' A shift with no splits still shows the staff
                                                        ' member: a zero row is added under FirstColumn,
                                                        ' with "0" as its text.
                                                        AddTimeSheet(BaseSheet.SiteName(), StaffName, StaffListItem.ExternalPayrollCode, BaseRate, Department, PeriodText, CurrentTimeSheet.StartDate, CurrentTimeSheet.EndDate, Format(DayDate, StringResources2.StringTable.GetMessageText(52292)), DayDate, 0, 0, 0, FirstColumn, 0, 0, 0, BaseSheet.SiteCode, 1, CurShift.StaffCode, StaffPayGroup, CStr(0))
                                                    End If

                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Next

                            'now get the adjustments in the timesheet
                            If CurrentTimeSheet.Adjustments.Count > 0 Then
                                ' Adjustments are keyed by staff code and handled once per
                                ' timesheet, outside the day loop.
                                For AdjustmentIndex = 0 To CurrentTimeSheet.Adjustments.Count - 1

                                    AdjustmentStaffCode = CurrentTimeSheet.Adjustments.Keys(AdjustmentIndex)

                                    ' Adjustments use only the raw staff selection. The payroll
                                    ' and non-payroll options, HideOnReports, the bureau site
                                    ' check and the staff filter used for shifts do not apply
                                    ' here.
                                    If SelectedStaffList.Count = 0 OrElse (SelectedStaffList.ContainsKey(SiteKey) AndAlso SelectedStaffList(SiteKey).Contains(AdjustmentStaffCode)) Then

                                        AdjustmentStaff = CompilerShims.RosterHelpers.GetOrCreateStaffItem(AdjustmentStaffCode, TimesheetStaff)

                                        ' The same department-access rule as for shifts is applied
                                        ' to the staff member being adjusted.
                                        If Not RestrictsDepartments(BaseSheet) OrElse BaseSheet.AllDepartmentsAccessible() OrElse IsEmployeeInAllowedDepts(BaseSheet, AdjustmentStaff) Then

                                            StaffName = FullName(SiteKey, AdjustmentStaff, rdSurnameFirstName.Checked, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
                                            AdjustmentPayGroup = AdjustmentStaff.PayGroup
                                            AdjustmentDepartment = CStr(GetDefaultDepartment(AdjustmentStaff, SiteKey, _comodFiles.GarviDex))

                                            If Not ShowDepartments AndAlso AdjustmentDepartment <> "" Then
                                                ShowDepartments = True
                                            End If

                                            Adjustments = CurrentTimeSheet.Adjustments(AdjustmentStaffCode)
                                            ' Every adjustment is dated at the timesheet start. If
                                            ' that start falls outside the range, all of the
                                            ' timesheet's adjustments are omitted: a sheet for the
                                            ' 1st to the 14th in a report from the 8th shows none.
                                            AdjustmentDate = CurrentTimeSheet.StartDate

                                            If AdjustmentDate >= FromDate AndAlso AdjustmentDate <= ToDate Then
                                                For AdjustItemIndex = 0 To Adjustments.Count - 1
                                                    AdjustColIndex = Adjustments(AdjustItemIndex).Index
                                                    AdjustValue = Adjustments(AdjustItemIndex).Adjust

                                                    ' The adjustment index is a position in
                                                    ' PayGroups.Columns. Indexes past the end of that
                                                    ' list are skipped.
                                                    If AdjustColIndex < CurrentTimeSheet.PayGroups.Columns.Count Then
                                                        AdjustColName = CurrentTimeSheet.PayGroups.Columns(AdjustColIndex).Name
                                                        ' The adjustment value fills all three hour figures
                                                        ' while the wages stay zero. The rate is the staff
                                                        ' member's BaseHourlyRate rather than the daily base
                                                        ' rate, and the row carries the marker value 99.
                                                        AddTimeSheet(BaseSheet.SiteName(), StaffName, AdjustmentStaff.ExternalPayrollCode, AdjustmentStaff.BaseHourlyRate, AdjustmentDepartment, PeriodText, CurrentTimeSheet.StartDate, CurrentTimeSheet.EndDate, Format(AdjustmentDate, StringResources2.StringTable.GetMessageText(52292)), AdjustmentDate, AdjustValue, AdjustValue, AdjustValue, AdjustColName, 0, 0, 0, BaseSheet.SiteCode, 99, AdjustmentStaffCode, AdjustmentPayGroup, CStr(AdjustValue))
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                Next
                            End If

                        End If
                    Next

                End If

                ' The form is unlocked after every site, whether or not that site was selected.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)
            Next

            ' Controls are re-enabled once both passes have finished.
            _comodLockForm.ForceReEnableControls(Nothing)

            If ReportTable.Rows.Count > 0 Then

                SortedView = ReportTable.DefaultView
                ' Sorting goes through the default view, and ToTable replaces ReportTable with a
                ' sorted copy. Every later step and the return value work on that copy.
                SortedView.Sort = StringResources2.StringTable.GetMessageText(572028)
                ReportTable = SortedView.ToTable()

                If chkRemoveBlankColumns.Checked Then

                    ' Every caption gets an hours column name and an amount column name, and both
                    ' start marked blank.
                    For Each CaptionPair As KeyValuePair(Of String, String) In ColumnCaptions
                        HoursKey = CaptionPair.Key & StringResources2.StringTable.GetMessageText(571314)
                        AmountKey = CaptionPair.Key & StringResources2.StringTable.GetMessageText(571330)
                        BlankColumns.Add(HoursKey, True)
                        BlankColumns.Add(AmountKey, True)
                    Next

                    For Each CaptionPair As KeyValuePair(Of String, String) In ColumnCaptions
                        HoursKey = CaptionPair.Key & StringResources2.StringTable.GetMessageText(571314)
                        AmountKey = CaptionPair.Key & StringResources2.StringTable.GetMessageText(571330)

                        ' A column pair is scanned only while either half is still marked blank. A
                        ' non-zero value in either half clears both, so the hours and amount
                        ' columns are always kept or removed together.
                        If BlankColumns(HoursKey) Or BlankColumns(AmountKey) Then
                            For Each Row As Object In ReportTable.Rows
                                Try
                                    ' Any exception while reading a row, such as a column missing
                                    ' from the table, is swallowed. The pair then stays marked
                                    ' blank for that row.
                                    If Not IsDBNull(Row(HoursKey)) AndAlso IsNumeric(Row(HoursKey)) AndAlso Row(HoursKey) <> 0 Then
                                        BlankColumns(HoursKey) = False
                                        BlankColumns(AmountKey) = False
                                        Exit For
                                    End If

                                    If Not IsDBNull(Row(AmountKey)) AndAlso IsNumeric(Row(AmountKey)) AndAlso Row(AmountKey) <> 0 Then
                                        BlankColumns(AmountKey) = False
                                        BlankColumns(HoursKey) = False
                                        Exit For
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                        End If
                    Next

                    For Each BlankKey As String In BlankColumns.Keys
                        If BlankColumns(BlankKey) Then
                            ' IndexOf returns -1 for a name the table does not have, so removal is
                            ' skipped for columns that were never created.
                            BlankIndex = ReportTable.Columns.IndexOf(BlankKey)
                            If BlankIndex >= 0 Then
                                ReportTable.Columns.RemoveAt(BlankIndex)
                            End If
                        End If
                    Next

                End If
            End If

        Catch ex As Exception
            ' On failure the form is unlocked, controls are re-enabled and the saved settings are
            ' restored before the exception is rethrown, so the report does not leave the per-site
            ' StaffAPI in place.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)
            _comodLockForm.ForceReEnableControls(Nothing)
            _comodFiles.GarviDex = _comodMain.Clone(GarviDex)
            _comodFiles.Access = _comodMain.Clone(Access)
            _comodFiles.StaffAPI = API
            Throw ex
        End Try

        ' Department grouping is turned on only if a non-empty department was seen in either pass.
        SetReportGroupActions(ShowDepartments)

        If chkRemoveBlankColumns.Checked Then
            ' The grid columns are removed to match the table columns removed inside the Try
            ' block.
            For Each BlankKey As String In BlankColumns.Keys
                If BlankColumns(BlankKey) Then
                    RemoveGridColumn(GridActions, BlankKey)
                End If
            Next
        End If

        ' The report title is refreshed once the data and columns are final.
        TitleValuesChanged(Nothing, Nothing)

' This is reached both normally and from the no-columns jump. The saved GarviDex, Access and
' StaffAPI are restored on either path.
RestoreSettings:
        CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)

        ' The snapshots are cloned again on the way back, so _comodFiles receives fresh copies
        ' rather than the locally held objects.
        _comodFiles.GarviDex = _comodMain.Clone(GarviDex)
        _comodFiles.Access = _comodMain.Clone(Access)
        _comodFiles.StaffAPI = API

        ' The returned table is the sorted copy when there were rows, or the table MakeDataTable
        ' built when there were none.
        Return ReportTable

    End Function


End Class
End Namespace
