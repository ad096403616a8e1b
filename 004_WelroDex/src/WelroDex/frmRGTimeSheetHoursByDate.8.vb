' Builds the table behind a report of timesheet hours by staff and date, across every selected
' site, for the period chosen in the period picker. The work runs in two passes over the sites.
' The first pass gathers one list of timesheets per site. These come either from saved timesheets
' or from rosters that overlap the period, turned into timesheets, and the site files go into a
' sorted map. The second pass walks those timesheets day by day and shift by shift, filters each
' shift, and writes one row per pay-group column through AddTimeSheetInfo, then adds rows for
' timesheet adjustments. The shared settings, access and staff objects in _comodFiles are
' overwritten while sites load, so copies are taken at the start and put back before the table is
' returned.
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0
Imports ObsaTo.Core
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.OptionsUtilsv2_0
Imports ObsaTo

Namespace WelroDex
    Partial Public Class frmRGTimeSheetHoursByDate
        Inherits frmRGBaseReport

        ''' <summary>
        ''' Returns _reportTable after filling, sorting and trimming it. MakeDataTable must run
        ''' before any AddTimeSheetInfo call, and the three _comodFiles values must be restored at
        ''' the end because the per-site loading replaces them.
        ''' </summary>
        Public Overrides Function GetData() As DataTable
            ' The user name is passed to every UnlockForm call below.
            Dim Username As String = Cloud.Session.modSession.Username
            Dim SiteForm As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)    'this is the variable used to save copies of the locsoft and other class settings
            Dim SiteDB As clAccess = CType(_comodMain.Clone(_comodFiles.Access), clAccess)
            Dim StaffAPI As StaffList = _comodFiles.StaffAPI
            ShowTotalsAtTop = True
            Dim SSF As New SortedList(Of String, clsSiteFiles)
            ' Only the date part of each picker value is kept. That way a timesheet day on the end
            ' date still passes the day checks below, whatever time of day the picker holds.
            Dim PickerDate As Date = SrPeriodSel.dtpStart.Value
            Dim StartDate As Date = PickerDate.Date
            PickerDate = SrPeriodSel.dtpEnd.Value
            Dim EndDate As Date = PickerDate.Date
            ' The selection is keyed by site code, with a list of staff codes for each site. An
            ' empty selection means every site and every staff member.
            Dim SelectedStaff As SortedList(Of String, List(Of String)) = SrStaffSel.SelectedStaff
            Dim HasDepartments As Boolean = False
            Dim SRPrevStaff As New SortedList(Of String, Boolean)
            DoNotDatabind = True
            ' Fixed is set to 2 here, so the check just below always succeeds. It removes the
            ' second fixed row and leaves a single header row for this report.
            ReportGrid.Rows.Fixed = 2

            ' Sub-sites are reported separately when the user asks for it and the settings allow
            ' it. They are always separated when this location is the payroll bureau of a
            ' centralised payroll.
            Dim SeparateSubSites As Boolean = SRSites.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
            If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                SeparateSubSites = True
            End If

            GridActions.ResetCols()
            SSF.Clear()
            If ReportGrid.Rows.Fixed = 2 Then
                ReportGrid.Rows.Remove(1)
                ReportGrid.Rows.Fixed = 1
            End If

            Dim TimeSheetList As New SortedList(Of String, List(Of Timesheet))
            ' The value SRSites(False) returns is used as the number of selected sites. It is the
            ' progress total, and less one it is the upper bound of the zero-based loop.
            Dim SiteCount As Integer = SRSites(False) - 1

            For SiteLoop As Integer = 0 To SiteCount
                ' Site codes are read from the selected-sites list in its key order, one for each
                ' loop index.
                Dim SiteCode As String = SRSites.SelectedSitesList(True).Keys(SiteLoop)
                Dim SiteFiles As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, SiteCode, SiteForm, SiteDB)
                ' A site is loaded only when its code is not empty and either no staff are
                ' selected or the staff selection has an entry for this site.
                Dim IncludeSite As Boolean = Not String.IsNullOrEmpty(SiteCode) And (SelectedStaff.Count = 0 OrElse SelectedStaff.ContainsKey(SiteCode))
                ShowProgress(SiteLoop + 1, SRSites(False), StringResources2.StringTable.GetMessageText(551822))

                If IncludeSite Then
                    ' Each site's files are stored once under its code. The second pass walks this
                    ' sorted map, so sites are reported in site-code order.
                    If Not SSF.ContainsKey(SiteCode) Then
                        SSF.Add(SiteCode, SiteFiles)
                    End If

                    Dim SiteTimeSheets As List(Of Timesheet)
                    ' In roster mode the timesheets are built from rosters rather than read from
                    ' saved timesheets.
                    If rdRoster.Checked Then
                        SiteTimeSheets = New List(Of Timesheet)
                        Dim SiteStaff As StaffList = SiteFiles.Site_StaffList()
                        _comodFiles.StaffAPI = SiteStaff
                        Dim ListOfRosters As List(Of Roster) = SiteFiles.Site_ListOfRosters(Me, StartDate, EndDate)
                        ' When sub-sites are separated, each roster is passed through the
                        ' centralised dummy-site adjustment before it is turned into a timesheet.
                        If SeparateSubSites Then
                            For RosterLoop As Integer = 0 To ListOfRosters.Count - 1
                                ListOfRosters(RosterLoop) = CType(SiteFiles.AdjustForDummysites_FromCentralised(ListOfRosters(RosterLoop)), Roster)
                            Next
                        End If

                        Dim SitePayGroups As PayGroups = SiteFiles.Site_PayGroups(Me)
                        For RosterLoop As Integer = 0 To ListOfRosters.Count - 1
                            Dim Rost As Roster = ListOfRosters(RosterLoop)
                            Dim RostStart As Date = Rost.StartDate
                            Dim RostEnd As Date = Rost.EndDate
                            ' Keeps rosters that overlap the period, either by spanning the end
                            ' date or by ending inside the range. For a period of the 1st to the
                            ' 14th, a roster from the 10th to the 20th passes the first test and
                            ' one from the 28th of the month before to the 5th passes the second.
                            ' One that ends before the 1st or starts after the 14th fails both.
                            If (RostEnd >= EndDate And RostStart <= EndDate) OrElse (RostEnd <= EndDate And RostEnd >= StartDate) Then
                                Dim RostPayGroup As PayGroup = CType(CompilerShims.RosterHelpers.FindPayGroupForDate(Rost, SitePayGroups), PayGroup)
                                ' A blank timesheet covering the roster's own dates is built for
                                ' the site and then filled from the roster, using the pay group
                                ' found for it and the site staff.
                                Dim BlankSheet As Timesheet = CType(BuildSiteReport(SiteFiles, RostStart, RostEnd), Timesheet)
                                Dim RostSheet As Timesheet = CompilerShims.RosterHelpers.BuildTimesheet(Me, SiteCode, BlankSheet, Rost, SiteStaff, RostPayGroup, True)
                                SiteTimeSheets.Add(RostSheet)
                            End If
                        Next
                    Else
                        ' Otherwise the saved timesheets for the period are read. The
                        ' site-timesheet option is passed through, and each sheet gets the same
                        ' dummy-site adjustment when sub-sites are separated.
                        SiteTimeSheets = SiteFiles.Site_ListOfTimeSheets(Me, StartDate, EndDate, False, chkUseSitetimeSheet.Checked, True)
                        If SeparateSubSites Then
                            For SheetLoop As Integer = 0 To SiteTimeSheets.Count - 1
                                SiteTimeSheets(SheetLoop) = CType(SiteFiles.AdjustForDummysites_FromCentralised(SiteTimeSheets(SheetLoop)), Timesheet)
                            Next
                        End If
                    End If

                    For TSLoop As Integer = 0 To SiteTimeSheets.Count - 1
                        Dim ts As Timesheet = SiteTimeSheets(TSLoop)
                        ' A timesheet with no pay-group columns is given the site's pay groups
                        ' that are active now. This happens before MakeLists so that the column
                        ' lookups in the second pass have columns to index.
                        If ts.PayGroups.Columns.Count = 0 Then
                            ts.PayGroups = modAPIPayGroupv2_0.ActiveAt(SiteFiles.Site_PayGroups(Me), Now)
                        End If
                        MakeLists(ts.PayGroups)
                    Next

                    ' If the same site code comes round again, its later list of timesheets
                    ' replaces the earlier one.
                    If Not TimeSheetList.ContainsKey(SiteCode) Then
                        TimeSheetList.Add(SiteCode, SiteTimeSheets)
                    Else
                        TimeSheetList(SiteCode) = SiteTimeSheets
                    End If
                End If

                CompilerShims.RosterHelpers.UnlockForm(Nothing, Username, True, False)
            Next

            ' The report table is created only after every site's pay groups have gone through
            ' MakeLists.
            MakeDataTable()
            Dim RostList As New SortedList(Of String, List(Of Date))
            Dim SiteShifts As New SortedList(Of Date, SortedList(Of String, modSubmitted.ShiftList))
            Dim PrevShifts As New SortedList(Of Date, SortedList(Of String, modSubmitted.ShiftList))

            ' Second pass. Each stored site's pay levels, qualifications, departments and award
            ' are loaded once, then its timesheets are turned into rows.
            For SiteLoop As Integer = 0 To SSF.Count - 1
                Dim SiteCode As String = SSF.Keys(SiteLoop)
                Dim ShowSite As Boolean = Not String.IsNullOrEmpty(SiteCode)
                Dim PayLevels As clPayLevels = SSF(SiteCode).Site_Pay_Levels_V1()
                Dim Qualifications As clQualifications = SSF(SiteCode).Site_Pay_Level_Auto_Adjustments_V1()
                SSF(SiteCode).Site_GlobalSettings_V1()
                Dim SiteDepts As Departments = SSF(SiteCode).Site_Departments(False)
                Dim SiteAward As CustomisedAward = SSF(SiteCode).Site_CustomisedAward(Me)

                ' Department codes are gathered across all sites. Each code is added once, with
                ' the text and fill colours of the first site that has it, and the list is
                ' re-sorted after each site.
                For DeptLoop As Integer = 0 To SiteDepts.Items.Count - 1
                    Dim DeptCode As String = SiteDepts.Items.Keys(DeptLoop)
                    If Not _departmentList.Contains(DeptCode) Then
                        _departmentList.Add(DeptCode)
                        Dim TextColour As Color = Color.FromArgb(CType(SSF(SiteCode).Site_Dept_Colour_V1(DeptCode), clColours.clDeptColour).TextColour)
                        Dim FillColour As Color = Color.FromArgb(CType(SSF(SiteCode).Site_Dept_Colour_V1(DeptCode), clColours.clDeptColour).FillColour)
                        AddDeptToList(DeptCode, TextColour, FillColour)
                    End If
                Next
                _departmentList.Sort()

                ' Same site filter as in the first pass, so a site whose files are stored but
                ' which has no staff selected adds no rows.
                ShowSite = ShowSite And (SelectedStaff.Count = 0 OrElse SelectedStaff.ContainsKey(SiteCode))
                ShowProgress(SiteLoop + 1, SSF.Count, StringResources2.StringTable.GetMessageText(551822))

                If ShowSite Then
                    Dim Site As clsSiteFiles = SSF(SiteCode)
                    Dim SiteStaff As StaffList = Site.Site_StaffList()
                    Dim SiteSheets As List(Of Timesheet)
                    If TimeSheetList.ContainsKey(SiteCode) Then
                        SiteSheets = TimeSheetList(SiteCode)
                    Else
                        SiteSheets = New List(Of Timesheet)
                    End If

                    Dim StaffName As String = ""
                    For SheetLoop As Integer = 0 To SiteSheets.Count - 1
                        Dim ts As Timesheet = SiteSheets(SheetLoop)
                        ' The award stored with the timesheet is used if it has one, or else the
                        ' site's customised award. It feeds the fixed-rate cost below.
                        Dim Award As CustomisedAward = CType(_comodMain.UseCustomisedAwardFromTimesheetOrServer(ts, SiteAward), CustomisedAward)
                        ' The progress text combines this site's position and the number of sites
                        ' with the sheet counter.
                        Dim SiteProgress As String = (SiteLoop + 1).ToString() & StringResources2.StringTable.GetMessageText(17368) & SSF.Count.ToString()
                        ShowProgress(SheetLoop + 1, SiteSheets.Count, StringResources2.StringTable.GetMessageText(569930) & SiteProgress & StringResources2.StringTable.GetMessageText(571898))

                        ' Empty timesheet entries are skipped.
                        If ts IsNot Nothing Then
                            Dim TSStaff As List(Of StaffListItem) = ts.Staff
                            Dim DayDate As Date = ts.StartDate

                            ' A timesheet can run past either end of the period, so each of its
                            ' days is checked against the requested range and days outside it add
                            ' nothing.
                            For DayLoop As Integer = 0 To ts.Days.Count - 1
                                DayDate = ts.Days.Items.Keys(DayLoop)
                                If DayDate >= StartDate AndAlso DayDate <= EndDate Then
                                    StaffName = ""
                                    If ts.Days.Items.ContainsKey(DayDate) Then
                                        Dim TSDay As Timesheet.Day = ts.Days.Items(DayDate)
                                        For ShiftLoop As Integer = 0 To TSDay.Shifts.Count - 1
                                            Dim TSShift As Timesheet.Shift = TSDay.Shifts(ShiftLoop)
                                            ' The staff item for the shift comes from the
                                            ' timesheet's own staff list, looked up by the shift's
                                            ' staff code.
                                            Dim StaffItem As StaffListItem = CompilerShims.RosterHelpers.GetOrCreateStaffItem(TSShift.StaffCode, TSStaff)

                                            ' Shifts are processed only when the site does not
                                            ' restrict departments, when all departments are open
                                            ' to the user, or when the employee is in an allowed
                                            ' department.
                                            If Not Site.RestrictDepartments() OrElse Site.AllDepartmentsAccessible() OrElse Site.EmployeeInAllowedDepts(StaffItem) Then
                                                GetBaseRate(StaffItem, PayLevels, Qualifications, ts.StartDate, ts.EndDate, DayDate)

                                                ' Payroll filter. Only non-payroll ticked gives only
                                                ' non-payroll staff, only payroll ticked gives only
                                                ' payroll staff, and both ticked gives everyone.
                                                ' With neither ticked, IncludeShift stays False and
                                                ' no shift rows are added.
                                                Dim IncludeShift As Boolean = False
                                                If chkNonPayrollStaff.Checked AndAlso Not chkIncludePayrollStaff.Checked Then
                                                    If StaffItem.IsNonPayroll Then
                                                        IncludeShift = True
                                                    End If
                                                ElseIf Not chkNonPayrollStaff.Checked AndAlso chkIncludePayrollStaff.Checked Then
                                                    If Not StaffItem.IsNonPayroll Then
                                                        IncludeShift = True
                                                    End If
                                                ElseIf chkNonPayrollStaff.Checked AndAlso chkIncludePayrollStaff.Checked Then
                                                    IncludeShift = True
                                                End If

                                                ' A staff member flagged to be hidden on reports in
                                                ' the site staff list is dropped, whatever the
                                                ' payroll filter chose. An index of -1 means the
                                                ' code is not in the site list, and the flag is not
                                                ' checked.
                                                Dim StaffIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(SiteStaff, TSShift.StaffCode, True)
                                                If StaffIndex <> -1 Then
                                                    If SiteStaff.Items(StaffIndex).HideOnReports Then
                                                        IncludeShift = False
                                                    End If
                                                End If

                                                If IncludeShift Then
                                                    ' At a centralised payroll bureau, only staff found
                                                    ' in the site list are kept. With site timesheets in
                                                    ' use, the staff member must also list this site
                                                    ' among their sites.
                                                    If _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                                                        IncludeShift = StaffIndex >= 0
                                                        If IncludeShift AndAlso chkUseSitetimeSheet.Checked Then
                                                            If Not SiteStaff.Items(StaffIndex).Sites.Contains(SiteCode) Then
                                                                IncludeShift = False
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                                ' When a staff text filter is in use, the shift must
                                                ' also pass the visibility check against the filter
                                                ' text and the selected staff.
                                                If SrStaffSel.UsingStaffFilter Then
                                                    IncludeShift = IncludeShift AndAlso RosterQueries.RosterQueryHelpers.IsStaffVisible(SiteCode, StaffItem, SrStaffSel.FilterText, SrStaffSel.SelectedStaff)
                                                End If

                                                ' The staff member's default department for this
                                                ' site decides the department filter and the
                                                ' department column of the row.
                                                Dim DeptCode As String = CStr(StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(StaffItem, SiteCode, _comodFiles.GarviDex))
                                                If IncludeShift AndAlso SrDepts.ucchkSelDept(False) Then
                                                    If Not SrDepts.SelectedDept.Contains(DeptCode) Then
                                                        IncludeShift = False
                                                    End If
                                                End If

                                                ' StaffName is reset for each day and set only for
                                                ' included shifts, so the name written always
                                                ' belongs to the current shift's staff member.
                                                If IncludeShift Then
                                                    StaffName = _StaffListItem.modAPIStaffListItem.FullName(SiteCode, StaffItem, rdSurnameFirstName.Checked, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
                                                    ' HasDepartments becomes True as soon as any
                                                    ' included row has a department. That later decides
                                                    ' the grouping passed to SetReportGroupActions.
                                                    If Not HasDepartments AndAlso DeptCode <> "" Then
                                                        HasDepartments = True
                                                    End If
                                                    Dim ColumnTotals As New SortedList(Of String, Double)
                                                    Dim PayGroupName As String = StaffItem.PayGroup

                                                    ' A shift adds rows only through its splits. Each
                                                    ' split can add one row for every pay-group column
                                                    ' it has values for.
                                                    If TSShift.Splits.Count > 0 Then
                                                        For Each TSSplit As Timesheet.Split In TSShift.Splits
                                                            If Not HasDepartments AndAlso DeptCode <> "" Then
                                                                HasDepartments = True
                                                            End If
                                                            Dim SplitRole As String = TSSplit.Role

                                                            If TSSplit.TSColumns.Count > 0 Then
                                                                For ColLoop As Integer = 0 To TSSplit.TSColumns.Count - 1
                                                                    Dim ColIndex As Integer = TSSplit.TSColumns.Keys(ColLoop)
                                                                    ' Column indexes beyond the timesheet's pay-group
                                                                    ' columns are skipped, so a split holding more
                                                                    ' columns than the timesheet's pay groups cannot
                                                                    ' index past them.
                                                                    If ColIndex < ts.PayGroups.Columns.Count Then
                                                                        Dim ColName As String = ts.PayGroups.Columns(ColIndex).Name
                                                                        Dim SplitMins As Single = 0
                                                                        ' Minutes for the column are turned into hours, so
                                                                        ' 450 minutes gives 7.5.
                                                                        Dim Hours As Single = _Split.modAPISplit.GetColMinutes(TSSplit, ColIndex, SplitMins) / 60.0F
                                                                        ' The stored amount is divided by 100000, so 1250000
                                                                        ' becomes 12.5. Cost and BudgetCost are not passed
                                                                        ' to AddTimeSheetInfo; they only feed the empty-line
                                                                        ' check below.
                                                                        Dim Cost As Single = CSng(TSSplit.TSColumns(ColIndex).BeforeBonusCentsTimes1000 / 100000.0)
                                                                        Dim PaidHours As Single = 0
                                                                        Dim TotalHours As Single = 0
                                                                        Dim BudgetCost As Single = 0
                                                                        Dim FixedRate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(ts.PayGroups.Columns(ColIndex), Award)

                                                                        ' A fixed rate of zero or more replaces the stored
                                                                        ' cost with multiplier times rate times hours. A
                                                                        ' multiplier of 1.5, a rate of 20 and 4 hours give
                                                                        ' 120. A negative rate leaves the stored cost as it
                                                                        ' is.
                                                                        If Not FixedRate < 0 Then
                                                                            Cost = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(ts.PayGroups.Columns(ColIndex), Award) * FixedRate * Hours
                                                                        End If

                                                                        ' For columns excluded from paid hours, paid hours
                                                                        ' are zero. The cost survives only as budget cost
                                                                        ' when the column is in the budget, and is zeroed
                                                                        ' otherwise.
                                                                        If ts.PayGroups.Columns(ColIndex).ExclFromHrsPaid Then
                                                                            PaidHours = 0
                                                                            BudgetCost = 0
                                                                            If ts.PayGroups.Columns(ColIndex).InBudget Then
                                                                                BudgetCost = Cost
                                                                            Else
                                                                                Cost = 0
                                                                            End If
                                                                        Else
                                                                            PaidHours = Hours
                                                                            BudgetCost = Cost
                                                                        End If

                                                                        ' Hours count towards the total-hours figure only
                                                                        ' for columns marked to be included in the hours
                                                                        ' total.
                                                                        If ts.PayGroups.Columns(ColIndex).InclInHrsTot Then
                                                                            TotalHours = Hours
                                                                        Else
                                                                            TotalHours = 0
                                                                        End If

                                                                        ' Dollar columns always carry their cost as the
                                                                        ' budget cost, even when they are excluded from paid
                                                                        ' hours and not in the budget.
                                                                        If ts.PayGroups.Columns(ColIndex).IsDollars Then
                                                                            BudgetCost = Cost
                                                                        End If

                                                                        ' No row is written for columns marked
                                                                        ' not-to-payroll, or when hours, total hours, paid
                                                                        ' hours and budget cost are all zero.
                                                                        Dim AddLine As Boolean = True
                                                                        If ts.PayGroups.Columns(ColIndex).NotToPayroll Then
                                                                            AddLine = False
                                                                        End If
                                                                        If TotalHours = 0 AndAlso PaidHours = 0 AndAlso BudgetCost = 0 AndAlso Hours = 0 Then
                                                                            AddLine = False
                                                                        End If

                                                                        If AddLine Then
                                                                            Dim PeriodText As String = ts.StartDate.ToString(StringResources2.StringTable.GetMessageText(67538)) & StringResources2.StringTable.GetMessageText(63582) & ts.EndDate.ToString(StringResources2.StringTable.GetMessageText(67538))
                                                                            Dim OTHours As Single = 0
                                                                            ' For overtime splits the paid hours move into the
                                                                            ' overtime figure, so the same hours do not appear
                                                                            ' in both columns.
                                                                            If TSSplit.IsOT Then
                                                                                OTHours = PaidHours
                                                                                PaidHours = 0
                                                                            End If
                                                                            ' One row per staff member, date, role and column.
                                                                            ' The site code and name come from the site files
                                                                            ' rather than the timesheet.
                                                                            AddTimeSheetInfo(Site.SiteCode, Site.SiteName, TSShift.StaffCode, StaffName, PayGroupName, DeptCode, DayDate, SplitRole, Hours, TotalHours, PaidHours, OTHours, ColName)
                                                                        End If
                                                                    End If
                                                                Next
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Next

                            ' Adjustments are keyed by staff code. They go through the explicit
                            ' staff selection and the department-access check, but not through the
                            ' payroll, hidden-staff, text or department filters used for shifts.
                            If ts.Adjustments.Count > 0 Then
                                For AdjLoop As Integer = 0 To ts.Adjustments.Count - 1
                                    Dim AdjStaffCode As String = ts.Adjustments.Keys(AdjLoop)
                                    If SelectedStaff.Count = 0 OrElse (SelectedStaff.ContainsKey(SiteCode) AndAlso SelectedStaff(SiteCode).Contains(AdjStaffCode)) Then
                                        Dim AdjStaff As StaffListItem = CompilerShims.RosterHelpers.GetOrCreateStaffItem(AdjStaffCode, TSStaff)
                                        If Not Site.RestrictDepartments() OrElse Site.AllDepartmentsAccessible() OrElse Site.EmployeeInAllowedDepts(AdjStaff) Then
                                            StaffName = _StaffListItem.modAPIStaffListItem.FullName(SiteCode, AdjStaff, rdSurnameFirstName.Checked, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
                                            Dim AdjPayGroup As String = AdjStaff.PayGroup
                                            Dim AdjDept As String = CStr(StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(AdjStaff, SiteCode, _comodFiles.GarviDex))
                                            If Not HasDepartments AndAlso AdjDept <> "" Then
                                                HasDepartments = True
                                            End If
                                            Dim AdjList As List(Of Timesheet.Adjustment) = ts.Adjustments(AdjStaffCode)
                                            ' Adjustments carry no day of their own. They are
                                            ' dated at the timesheet's start date and are included
                                            ' only when that date falls inside the period.
                                            Dim AdjDate As Date = ts.StartDate
                                            If AdjDate >= StartDate AndAlso AdjDate <= EndDate Then
                                                For AdjItem As Integer = 0 To AdjList.Count - 1
                                                    Dim ColIndex As Integer = AdjList(AdjItem).Index
                                                    Dim AdjAmount As Single = AdjList(AdjItem).Adjust
                                                    If ColIndex < ts.PayGroups.Columns.Count Then
                                                        Dim ColName As String = ts.PayGroups.Columns(ColIndex).Name
                                                        ' Each adjustment amount is written as both hours
                                                        ' and paid hours, with zero total hours and -1 as
                                                        ' the overtime value, under a fixed role text and
                                                        ' the column's name.
                                                        AddTimeSheetInfo(Site.SiteCode, Site.SiteName, AdjStaffCode, StaffName, AdjPayGroup, AdjDept, AdjDate, StringResources2.StringTable.GetMessageText(99), AdjAmount, 0, AdjAmount, -1, ColName)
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

                ' Unlocking runs after every site, whether or not the site added rows.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, Username, True, False)
            Next

            ' Re-enables the form's controls once both passes are done, before the table is sorted
            ' and trimmed.
            _comodLockForm.ForceReEnableControls(Nothing)

            ' Rows are re-ordered with a sort expression chosen by the standard-layout option.
            ' CopyToDataTable throws on an empty sequence, so the table is replaced only when rows
            ' came back.
            If _reportTable.Rows.Count > 0 Then
                Dim SortOrder As String = StringResources2.StringTable.GetMessageText(589754)
                If rdStandard.Checked Then
                    SortOrder = StringResources2.StringTable.GetMessageText(589834)
                End If
                Dim SortedRows As DataRow() = _reportTable.Select("", SortOrder)
                If SortedRows.Length > 0 Then
                    _reportTable = SortedRows.CopyToDataTable()
                End If
                ' Walks from one named column down to another, removing the columns whose names
                ' are in ColumnNames. Going backwards keeps the indexes still to be visited valid
                ' after each removal.
                For ColLoop As Integer = _reportTable.Columns.IndexOf(StringResources2.StringTable.GetMessageText(588802)) To _reportTable.Columns.IndexOf(StringResources2.StringTable.GetMessageText(441094)) Step -1
                    Dim ColName As String = _reportTable.Columns(ColLoop).ColumnName
                    If ColumnNames.Contains(ColName) Then
                        _reportTable.Columns.RemoveAt(ColLoop)
                    End If
                Next
            End If

            ' Grouping actions depend on whether any row carried a department.
            SetReportGroupActions(HasDepartments)

            ' In the numeric columns after the named boundary column, every zero cell is set to
            ' DBNull, so zero values are left empty in the returned table.
            For ColLoop As Integer = _reportTable.Columns.IndexOf(StringResources2.StringTable.GetMessageText(441094)) + 1 To _reportTable.Columns.Count - 1
                If _reportTable.Columns(ColLoop).DataType = GetType(Double) Then
                    For Each dr In _reportTable.Rows
                        If Not IsDBNull(dr(ColLoop)) Then
                            If dr(ColLoop) = 0 Then
                                dr(ColLoop) = DBNull.Value
                            End If
                        End If
                    Next
                End If
            Next

            ' Title values are refreshed before the final unlock, after the table has its final
            ' shape.
            TitleValuesChanged(Nothing, Nothing)
            CompilerShims.RosterHelpers.UnlockForm(Nothing, Username, True, False)

            ' Puts back the settings, access and staff objects captured at the start, undoing the
            ' per-site replacements made while timesheets were loaded.
            _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(SiteForm)
            _comodFiles.Access = CType(_comodMain.Clone(SiteDB), clAccess)
            _comodFiles.StaffAPI = StaffAPI
            Return _reportTable
        End Function

    End Class
End Namespace
