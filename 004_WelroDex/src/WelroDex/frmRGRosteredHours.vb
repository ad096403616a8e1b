' Builds a report of rostered hours for each staff member at each site and on each day, with a
' weekly subtotal column after each day that ends a week. LoadSteps adds the site, date-range and
' staff pickers as wizard steps. ValidTabInfo checks each step, and SiteGridChanged keeps the
' period picker in line with the site choice. GetData has MakeDataTable lay out the columns and
' the week-to-days map, then reads every selected site's rosters and sums shift splits into hours
' on one row per staff member and site. It then fills the weekly totals from that map and sets up
' grid columns that match the table. The shared settings in _comodFiles are copied before loading
' and put back afterwards, on both the success and the failure path.
Imports ObsaTo.Core
Imports C1.Win.C1FlexGrid
Imports System.Collections.Generic
Imports CompilerShims
Imports Helpers2
Imports MessageDialogs


Namespace WelroDex
Public Class frmRGRosteredHours

    ''' <summary>
    ''' Site picker for the first step; its selection count and site lists drive validation, the
    ''' period picker and the per-site loop in GetData.
    ''' </summary>
    Public SRSites As frmRGSiteListSelection
    ''' <summary>
    ''' Created in LoadSteps, so it is Nothing before that; its start and end pickers bound every
    ''' day loop in this class.
    ''' </summary>
    Public SRPeriodSel As frmRGDateRangeOrPeriodSelection
    ''' <summary>
    ''' Staff picker; an empty SelectedStaff dictionary means GetData reports every staff member.
    ''' </summary>
    Public SrStaffSel As frmRGStaffSelection
    ''' <summary>
    ''' Rebuilt by MakeDataTable, then filled and returned by GetData, with one row per staff code
    ''' and site code pair.
    ''' </summary>
    Public HoursDataTable As DataTable
    ''' <summary>
    ''' Maps each Hours_N total column to the dd/MM/yyyy day columns it sums; MakeDataTable fills it
    ''' and GetData reads it once all rows are loaded.
    ''' </summary>
    Public DataTableColumnHeadingsForSideTotals As SortedList(Of String, List(Of String))

    Private BaseReportNameB4Totals As String
    Private ReportTitleWithoutDates As String

    ''' <summary>
    ''' Used only to escape staff and site codes inside the DataTable.Select filter in GetData.
    ''' </summary>
    Private myUtils As Utils

    ''' <summary>
    ''' When True, LoadSteps leaves out the staff selection step and its checkbox handler.
    ''' </summary>
    Public ShowingstaffCounts As Boolean

    Private Sub frmRGRosteredHours_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Loading = True
        ReportID = BaseReportNameB4Totals
        ReportTitle = ReportTitleWithoutDates
        SkinModule.SkinFormAndFitScreen(Me, True)
        Loading = False
    End Sub

    ''' <summary>
    ''' Adds the steps in display order with indices 0 to 3, but ValidTabInfo checks only indices 0
    ''' and 1.
    ''' </summary>
    Public Overloads Overrides Sub LoadSteps()
        Dim Step1 As Integer = -1

        Step1 = AddStep("Site Selection", "Select the sites you want to view/print.", 0, Nothing)
        AddCollectorToStep(Step1, SRSites, DockStyle.Fill)

        ' The period picker is created before the site handler is attached, because
        ' SiteGridChanged dereferences SRPeriodSel as soon as the site grid changes.
        SRPeriodSel = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster, Nothing, False)
        SRPeriodSel.Dock = DockStyle.Fill
        AddHandler SRSites.GridSelectionChanged, AddressOf SiteGridChanged
        ' Lets the user tick only one period; GetData reads only the first checked item to work
        ' out the week-end day.
        SRPeriodSel.SinglePeriodSelect = True
        Step1 = AddStep("Date Range Selection", "Select the date range you want to view/print.", 1, Nothing)
        AddCollectorToStep(Step1, SRPeriodSel, DockStyle.Fill)

        Step1 = AddStep("", "", 2, tpShowNames)

        If ShowingstaffCounts = False Then
            Step1 = AddStep("Staff Selection", RosterHelpers.GetListItemText(RosterHelpers.ListIndex.StaffSelection), 3, Nothing)
            AddCollectorToStep(Step1, SrStaffSel, DockStyle.Fill)
            ' LoadStaffSel passes the chosen sites to the staff picker whenever the select-staff
            ' box changes.
            AddHandler SrStaffSel.ucchkSelStaff.CheckedChanged, AddressOf LoadStaffSel
        End If

    End Sub

    Public Sub LoadStaffSel(ByVal Sender As Object, ByVal e As EventArgs)
        ' Reacts only to the select-staff checkbox; when that box marks an update as needed, the
        ' staff picker gets the currently selected sites so it can list their staff.
        If Sender Is SrStaffSel.ucchkSelStaff Then
            SrStaffSel.UpdateNeeded = SrStaffSel.ucchkSelStaff.Checked(False)

            If SrStaffSel.UpdateNeeded Then
                SrStaffSel.SiteList = SRSites.SelectedSitesGarviDexList
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the step at TabIndex: step 0 needs at least one selected site and step 1 needs a
    ''' start date no later than the end date. Every other index passes. Any failure is shown in a
    ''' warning box.
    ''' </summary>
    Public Overloads Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim ErrorList As List(Of String)
        Dim Index As Integer
        Dim ErrMessage As String

        ValidTabInfo = True

        ErrorList = New List(Of String)

        Index = TabIndex

        If Index = 0 Then
            If SRSites.SelectedSitesListCount(False) = 0 Then
                ErrorList.Add("No Selected Sites")
                ValidTabInfo = False
            End If
        ElseIf Index = 1 Then
            ValidTabInfo = SRPeriodSel.dtpStart.Value <= SRPeriodSel.dtpEnd.Value

            If Not ValidTabInfo Then
                ErrorList.Add("")
                ValidTabInfo = False
            End If
        End If

        ' The result depends only on whether any error was recorded, which overrides the
        ' assignments made above.
        ValidTabInfo = ErrorList.Count = 0

        ErrMessage = ""

        ' Each entry is followed by vbNewLine, so any recorded entry makes ErrMessage non-empty
        ' and the warning box appears.
        For Each ReportError As String In ErrorList
            ErrMessage = ErrMessage & ReportError & vbNewLine
        Next ReportError

        If ErrMessage <> "" Then
            MessageBoxCompat.ShowMessage(Me, ErrMessage, MsgBoxStyle.Exclamation, Nothing)
        End If

    End Function

    ''' <summary>
    ''' With more than one site only free date selection is offered; with zero or one site the
    ''' period picker is given the site list and shows periods.
    ''' </summary>
    Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As EventArgs)
        If SRSites.SelectedSitesListCount(False) > 1 Then
            SRPeriodSel.ShowPeriodSel = False
            SRPeriodSel.ShowDateSel = True
        Else
            SRPeriodSel.SiteList = SRSites.SelectedSitesGarviDexList
            SRPeriodSel.ShowPeriodSel = True
        End If
    End Sub

    ''' <summary>
    ''' Lays out the report table: three text columns, then one Decimal column per day (plus a text
    ''' _Range column in times mode), with an Hours_N total column after each day whose name starts
    ''' with WeekEndson. For example, Thursday to the following Tuesday with "Sun" gives Hours_1
    ''' after Sunday covering Thursday to Sunday, then Hours_2 after Tuesday covering Monday and
    ''' Tuesday.
    ''' </summary>
    Public Overridable Sub MakeDataTable(Optional ByVal WeekEndson As String = "Sun")
        Dim Counter As Integer
        Dim TotalAdded As Boolean
        Dim DateColList As List(Of String)
        Dim Day As Long
        Dim CurrentDate As Date
        Dim DateString As String
        Dim HoursColName As String
        Dim ColList As List(Of String)
        Dim LastHoursColName As String

        HoursDataTable = New DataTable

        DataTableColumnHeadingsForSideTotals = New SortedList(Of String, List(Of String))

        With HoursDataTable
            .Columns.Add("Location")
            .Columns.Add("Staff_Name")
            .Columns.Add("Department")

            Counter = 1
            TotalAdded = False
            DateColList = New List(Of String)

            ' DateDiff gives the gap in days, so looping 0 To Day includes both ends; equal start
            ' and end dates give Day = 0 and a single day column.
            Day = DateDiff(DateInterval.Day, SRPeriodSel.dtpStart.Value.Date, SRPeriodSel.dtpEnd.Value.Date)

            For DayLoop As Long = 0 To Day
                TotalAdded = False

                CurrentDate = SRPeriodSel.dtpStart.Value.Date.AddDays(DayLoop)
                DateString = CurrentDate.ToString("dd/MM/yyyy")

                ' The dd/MM/yyyy name is the key GetData uses to find a shift's cell and the
                ' side-total map uses to list a week's days.
                .Columns.Add(DateString, GetType(Decimal))

                If rdTimes.Checked Then
                    .Columns.Add(DateString & "_Range")
                End If

                DateColList.Add(DateString)

                ' Compares the current culture's abbreviated day name with WeekEndson by prefix.
                If CurrentDate.ToString("ddd").StartsWith(WeekEndson) Then
                    HoursColName = "Hours_" & Counter.ToString
                    HoursDataTable.Columns.Add(HoursColName, GetType(Decimal))
                    Counter = Counter + 1
                    TotalAdded = True

                    ColList = New List(Of String)
                    ' The list is copied because DateColList is cleared straight after and reused
                    ' for the next week.
                    ColList.AddRange(DateColList)
                    DataTableColumnHeadingsForSideTotals.Add(HoursColName, ColList)

                    DateColList.Clear()
                End If
            Next DayLoop

            ' TotalAdded reflects only the last day. If the range stops mid-week, the leftover
            ' days get one final total column. If the last day ended a week, no extra column is
            ' added.
            If Not TotalAdded Then
                LastHoursColName = "Hours_" & Counter.ToString
                HoursDataTable.Columns.Add(LastHoursColName, GetType(Decimal))
                Counter = Counter + 1
                TotalAdded = True
                ' DateColList itself is stored here rather than a copy, since it is not cleared
                ' again.
                DataTableColumnHeadingsForSideTotals.Add(LastHoursColName, DateColList)
            End If

            ' Staff_Code and Key_Column identify a row; GetData selects on both to decide whether
            ' a staff member already has a row for a site.
            .Columns.Add("Staff_Code")
            .Columns.Add("Key_Column")
        End With
    End Sub

    ''' <summary>
    ''' Builds and returns the filled report table and sets up the grid columns for it. It saves the
    ''' shared settings, walks each selected site's rosters day by day and shift by shift, adds up
    ''' hours on one row per staff and site, computes the weekly side totals, and restores the
    ''' settings.
    ''' </summary>
    Public Overrides Function GetData() As DataTable
        Dim siteCode As String
        Dim UserName As String
        Dim SavedGarviDex As clGarviDexSettings
        Dim NewestestCentralAccess As clAccess
        Dim SelectedStartDate As Date
        Dim SelectedEndDate As Date
        Dim PrintSubSitesSeparately As Boolean
        Dim SortOrder As String
        Dim SortedRows() As DataRow
        Dim ColCounter As Integer
        Dim ColWidth As Integer
        Dim SiteRosters As clsSiteFiles
        Dim LeaveRoles As List(Of String)
        Dim NewCentralisedRosters As List(Of ObsaTo.Core.Roster)
        Dim CurrentRosterForUser As ObsaTo.Core.Roster
        Dim CurrentRoster As ObsaTo.Core.Roster
        Dim CurrentDateOfInterest As Date
        Dim CurrentDayOfInterest As ObsaTo.Core.Roster.Day
        Dim RosterClockEntry As ObsaTo.Core.Roster.Shift
        Dim CurrentShift As ObsaTo.Core.Roster.Shift
        Dim CurrentStaffCode As String
        Dim sDisplayName As String
        Dim ThisRowTotalTime As Integer
        Dim SplitMinutes As Long
        Dim Sql As String
        Dim RowToChange() As DataRow
        Dim NewRow As DataRow
        Dim FirstDeptInSiteForStaff As String
        Dim CurrentEmployee As ObsaTo.Core.StaffListItem
        Dim DateString As String
        Dim SplitDeptText As String
        Dim FirstDept As String
        Dim SplitCount As Integer
        Dim FromTimeStr As String
        Dim EndTimeStr As String
        Dim TotalTimeStr As String
        Dim WeekEndsOn As String
        Dim SiteLoop As Integer
        Dim ShiftsLoop As Integer
        Dim TotalRow As Object
        Dim Key As String
        Dim ColTotal As Single
        Dim Colname As String
        Dim Days As Long
        Dim DisplayColumn As String
        Dim datecol As clGRidActions.ClColumnProperties
        Dim TotalColumnName As String
        Dim LastTotalColumnName As String
        Dim TotalAdded As Boolean

        ' Lays out the table with Sunday as the week end; it is rebuilt below if a period is
        ' ticked.
        MakeDataTable()

        _ReportGroup.RemoveFilterRow()
        _ReportGroup.AllowSorting = True
        Me.ReportGrid.AllowFiltering = False

        ShowTotalsAtTop = True

        UserName = WelroDex.Cloud.Session.modSession.Username

        ' Copies are taken before any per-site loading so that _comodFiles.GarviDex and
        ' _comodFiles.Access can be set back to them at the end and in the Catch block.
        SavedGarviDex = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        NewestestCentralAccess = _comodMain.Clone(_comodFiles.Access)

        SelectedStartDate = SRPeriodSel.dtpStart.Value.Date
        SelectedEndDate = SRPeriodSel.dtpEnd.Value.Date

        ' Sub-sites are reported separately when both the checkbox and the setting allow it, and
        ' always at a location that is the centralised payroll bureau.
        PrintSubSitesSeparately = SRSites.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty

        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            PrintSubSitesSeparately = True
        End If

        Try
            WeekEndsOn = "Sun"

            ' With a period ticked, the text after the first "(" of the first checked item is
            ' parsed as a date and formatted into the week-end marker. MakeDataTable is then rerun
            ' so the Hours_N columns break on that day, and the grid column loop below uses the
            ' same marker.
            If SRPeriodSel.chkPeriod.CheckedItems.Count > 0 Then
                WeekEndsOn = Format(CDate(Split(CStr(SRPeriodSel.chkPeriod.CheckedItems.Item(0)), "(")(1).Trim), "")
                MakeDataTable(WeekEndsOn)
            End If

            ' One pass per selected site, with progress reported as site number out of the
            ' selected count.
            For SiteLoop = 0 To SRSites.SelectedSitesListCount(False) - 1
                siteCode = SRSites.SelectedSitesList(True).Keys.Item(SiteLoop)
                ShowProgress(SiteLoop + 1, SRSites.SelectedSitesListCount(False), "Loading Roster Date...this may take few minutes depends on no of sites")

                SiteRosters = RosterHelpers.GetSiteFiles(Me, siteCode, SavedGarviDex, NewestestCentralAccess)

                ' A site's rosters are read only if its account loads, but UnlockForm at the end
                ' of the pass runs for every site either way.
                If RosterHelpers.TryLoadAccount(siteCode) Then
                    NewCentralisedRosters = SiteRosters.Site_ListOfRosters(Me, SelectedStartDate, SelectedEndDate)

                    If PrintSubSitesSeparately Then
                        For RosterLoop As Integer = 0 To NewCentralisedRosters.Count - 1
                            NewCentralisedRosters.Item(RosterLoop) = SiteRosters.AdjustForDummysites_FromCentralised(NewCentralisedRosters.Item(RosterLoop))
                        Next RosterLoop
                    End If

                    LeaveRoles = New List(Of String)

                    ' Leave roles are fetched once per site and stripped from each roster before
                    ' it is read, so shifts in those roles add no hours.
                    If chkExcludeLeave.Checked Then
                        LeaveRoles = SiteRosters.Site_LeaveRoles(Nothing)
                    End If

                    For Each CurrentRosterForUser In NewCentralisedRosters
                        CurrentRoster = CurrentRosterForUser

                        If chkExcludeLeave.Checked Then
                            CurrentRoster = RosterHelpers.RemoveRolesFromRoster(CurrentRosterForUser, LeaveRoles)
                        End If

                        For DayIndex As Integer = 0 To CurrentRoster.Days.Count - 1
                            CurrentDateOfInterest = CurrentRoster.StartDate.AddDays(DayIndex)

                            ' A roster can run past either end of the chosen range, so only its
                            ' days inside the range are read; Days is then indexed by that date.
                            If CurrentDateOfInterest >= SelectedStartDate And CurrentDateOfInterest <= SelectedEndDate Then
                                CurrentDayOfInterest = CurrentRoster.Days(CurrentDateOfInterest)

                                For ShiftsLoop = 0 To CurrentDayOfInterest.Shifts.Count - 1
                                    RosterClockEntry = CurrentDayOfInterest.Shifts.Item(ShiftsLoop)

                                    ' A shift passes when no staff are selected at all, or when
                                    ' this site has a selection that contains the shift's staff
                                    ' code.
                                    If Not (SrStaffSel.SelectedStaff.Count = 0 OrElse (SrStaffSel.SelectedStaff.ContainsKey(siteCode) AndAlso SrStaffSel.SelectedStaff.Item(siteCode).Contains(RosterClockEntry.StaffCode))) Then
                                        Continue For
                                    End If

                                    CurrentShift = RosterClockEntry
                                    CurrentStaffCode = RosterClockEntry.StaffCode

                                    sDisplayName = SiteRosters.FullStaffName(CurrentStaffCode, rdSurnameFirstName.Checked, Nothing)

                                    ThisRowTotalTime = 0

                                    ' Sums split lengths in minutes; for example, splits
                                    ' 09:00-12:30 and 13:00-17:00 give 210 + 240 = 450 minutes,
                                    ' which becomes 7.5 hours below.
                                    For SplitLoop As Integer = 0 To CurrentShift.Splits.Count - 1
                                        SplitMinutes = DateDiff(DateInterval.Minute, CurrentShift.Splits.Item(SplitLoop).StartTime, CurrentShift.Splits.Item(SplitLoop).EndTime)
                                        ThisRowTotalTime = CInt(ThisRowTotalTime + SplitMinutes)
                                    Next SplitLoop

                                    ' Both codes sit inside quoted filter literals, so they are
                                    ' escaped before the Select call.
                                    Sql = "Staff_Code = '" & myUtils.EscapeSql(CurrentStaffCode) & "'"
                                    Sql = Sql & " AND Key_Column = '" & myUtils.EscapeSql(siteCode) & "'"

                                    RowToChange = HoursDataTable.Select(Sql)

                                    NewRow = Nothing
                                    FirstDeptInSiteForStaff = ""

                                    CurrentEmployee = SiteRosters.StaffRecord(CurrentStaffCode)

                                    ' When departments are restricted and not all are accessible,
                                    ' shifts of staff outside the allowed departments are skipped
                                    ' before any row is created.
                                    If SiteRosters.RestrictDepartments() = True Then
                                        If SiteRosters.AllDepartmentsAccessible() = True Then
                                        ElseIf SiteRosters.EmployeeInAllowedDepts(CurrentEmployee) = False Then
                                            Continue For
                                        End If
                                    End If

                                    ' Department shows the staff member's first department at this
                                    ' site, or stays empty when none is listed.
                                    If CurrentEmployee.SiteInfo.Item(siteCode).Departments.Count > 0 Then
                                        FirstDeptInSiteForStaff = (CType(CurrentEmployee.SiteInfo.Item(siteCode).Departments.Item(0), String))
                                    End If

                                    If CurrentEmployee.TerminationDate.Set Then
                                        sDisplayName = "" & sDisplayName
                                    End If

                                    ' Reuses the staff and site row if it exists. A new row is
                                    ' added before its key columns are set, and those are filled
                                    ' at the end of this pass so the next shift's Select finds it.
                                    If RowToChange.Length > 0 Then
                                        NewRow = RowToChange(0)
                                    Else
                                        NewRow = HoursDataTable.NewRow
                                        HoursDataTable.Rows.Add(NewRow)
                                    End If

                                    NewRow.Item("Location") = SiteRosters.SiteName()
                                    NewRow.Item("Staff_Name") = sDisplayName
                                    NewRow.Item("Department") = FirstDeptInSiteForStaff

                                    DateString = CurrentDateOfInterest.ToString("dd/MM/yyyy")

                                    ' Adds this shift's hours to the day's cell, starting from 0
                                    ' when the cell is still DBNull, so several shifts on one day
                                    ' add up.
                                    NewRow.Item(DateString) = If(IsDBNull(NewRow.Item(DateString)), 0D, CDec(NewRow.Item(DateString))) + CDec(Format(ThisRowTotalTime / 60, ""))

                                    If rdTimes.Checked Then
                                        If CurrentShift.Splits.Count > 0 Then
                                            If chkShowSplitDept.Checked Then
                                                SplitDeptText = ""
                                                FirstDept = ""
                                                SplitCount = 0

                                                ' Groups consecutive splits with the same department
                                                ' into one start >> end run. For example, A 9-12, A
                                                ' 12-13, B 13-17 give an A run from 9 to 13 and then
                                                ' a B run from 13 to 17.
                                                While SplitCount <= CurrentShift.Splits.Count - 1
                                                    FirstDept = CurrentShift.Splits.Item(SplitCount).Department

                                                    FromTimeStr = ""
                                                    FromTimeStr = FromTimeStr & CurrentShift.Splits.Item(SplitCount).StartTime.ToString("")

                                                    EndTimeStr = ""

                                                    ' Finds the first split whose department differs;
                                                    ' the run ends at the split before it, and
                                                    ' SplitCount is moved there so the increment below
                                                    ' starts the next run.
                                                    For NextSplit As Integer = SplitCount + 1 To CurrentShift.Splits.Count - 1
                                                        If CurrentShift.Splits.Item(NextSplit).Department = FirstDept Then
                                                        Else
                                                            EndTimeStr = CurrentShift.Splits.Item(NextSplit - 1).EndTime.ToString("")
                                                            SplitCount = NextSplit - 1
                                                            Exit For
                                                        End If
                                                    Next NextSplit

                                                    ' No department change was found, so the run ends at
                                                    ' the last split, and SplitCount is set so the While
                                                    ' loop ends after the increment.
                                                    If EndTimeStr = "" Then
                                                        SplitCount = CurrentShift.Splits.Count - 1
                                                        FromTimeStr = FromTimeStr & " >> " & CurrentShift.Splits.Item(SplitCount).EndTime.ToString("")
                                                    Else
                                                        FromTimeStr = FromTimeStr & " >> " & EndTimeStr & ""
                                                    End If

                                                    FromTimeStr = FromTimeStr.ToLower

                                                    If FirstDept <> "" Then
                                                        FromTimeStr = FirstDept & "" & FromTimeStr
                                                    End If

                                                    SplitDeptText = SplitDeptText & FromTimeStr & ""

                                                    SplitCount = SplitCount + 1
                                                End While

                                                ' The range cell is replaced with each shift's text
                                                ' rather than added to.
                                                NewRow.Item(DateString & "_Range") = SplitDeptText
                                            Else
                                                ' Without department detail, one range runs from the
                                                ' first split's start to the last split's end, with
                                                ' gaps between splits included.
                                                TotalTimeStr = CurrentShift.Splits.Item(0).StartTime.ToString("")
                                                TotalTimeStr = TotalTimeStr & " >> " & CurrentShift.Splits.Item(CurrentShift.Splits.Count - 1).EndTime.ToString("")
                                                TotalTimeStr = TotalTimeStr.ToLower

                                                NewRow.Item(DateString & "_Range") = TotalTimeStr
                                            End If
                                        End If
                                    End If

                                    NewRow.Item("Staff_Code") = CurrentStaffCode
                                    NewRow.Item("Key_Column") = siteCode

                                    CurrentShift = Nothing
                                Next ShiftsLoop
                            End If
                        Next DayIndex
                    Next CurrentRosterForUser
                End If

                RosterHelpers.UnlockForm(Nothing, UserName, True, False)
            Next SiteLoop

            _comodLockForm.ForceReEnableControls(Nothing)
        Catch ex As Exception
            RosterHelpers.UnlockForm(Nothing, UserName, True, False)
            _comodLockForm.ForceReEnableControls(Nothing)
            _comodFiles.GarviDex = SavedGarviDex
            _comodFiles.Access = NewestestCentralAccess
            Throw ex
        End Try

        SortOrder = ""
        SortedRows = HoursDataTable.Select("", SortOrder)

        ' CopyToDataTable throws on an empty row sequence, so an empty result keeps the existing
        ' empty table.
        If SortedRows.Length > 0 Then
            HoursDataTable = SortedRows.CopyToDataTable()
        End If

        ' Fills each Hours_N cell from its day columns; for example, Thursday 7.5, Friday empty,
        ' Saturday 4 and Sunday 8 give Hours_1 = 19.5.
        For Each TotalRow In HoursDataTable.Rows
            For Each Key In DataTableColumnHeadingsForSideTotals.Keys
                ColTotal = 0

                For Each Colname In DataTableColumnHeadingsForSideTotals.Item(Key)
                    ' Empty day cells count as 0; the sum is held in a Single before it is written
                    ' back.
                    ColTotal = ColTotal + If(IsDBNull(TotalRow(Colname)), 0, TotalRow(Colname))
                Next Colname

                TotalRow(Key) = ColTotal
            Next Key
        Next TotalRow

        ShrinkToFit = False
        ColumnsToRepeatOnOverflow = 4

        ' Location groups rows and starts a new page for each location.
        With GridActions.addColumn("Location", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = True
            .GroupBy = True
        End With

        ' The key columns are added as private.
        GridActions.addColumn("Key_Column", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn("Staff_Code", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        ColCounter = 1
        TotalAdded = False
        ColWidth = 70

        ' Repeats the day loop of MakeDataTable with the same week-end marker, so the grid's day
        ' and Hours_N columns line up with the table's columns by name.
        Days = DateDiff(DateInterval.Day, SRPeriodSel.dtpStart.Value.Date, SRPeriodSel.dtpEnd.Value.Date)

        For DayLoop As Long = 0 To Days
            TotalAdded = False

            DisplayColumn = SRPeriodSel.dtpStart.Value.Date.AddDays(DayLoop).ToString("dd/MM/yyyy")

            datecol = GridActions.addColumn(DisplayColumn, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            datecol.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            datecol.ColumnFormat = ""
            datecol.WordWrap = True
            datecol.WordWrapColWidth = ColWidth
            datecol.Visible = True
            datecol.AllowDraggingForColumn = False

            ' In times mode the numeric day column is hidden and the range text is shown at 1.5
            ' times the width, 105 instead of 70.
            If rdTimes.Checked Then
                datecol.Visible = False

                With GridActions.addColumn(DisplayColumn & "_Range", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .WordWrap = True
                    .WordWrapColWidth = CInt(ColWidth * 1.5)
                    .AllowDraggingForColumn = False
                End With
            End If

            datecol = Nothing

            ' A total column is placed after each day that ends a week, matching the Hours_N
            ' columns made by MakeDataTable.
            If SRPeriodSel.dtpStart.Value.Date.AddDays(DayLoop).ToString("ddd").StartsWith(WeekEndsOn) Then
                TotalColumnName = "Hours_" & ColCounter.ToString
                ColCounter = ColCounter + 1
                TotalAdded = True

                With GridActions.addColumn(TotalColumnName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                    .ColumnFormat = ""
                    .WordWrap = True
                    .WordWrapColWidth = ColWidth
                    .AllowDraggingForColumn = False
                End With
            End If
        Next DayLoop

        ' Mirrors the trailing total column of MakeDataTable for a range that stops mid-week.
        If Not TotalAdded Then
            LastTotalColumnName = "Hours_" & ColCounter.ToString

            With GridActions.addColumn(LastTotalColumnName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                .ColumnFormat = ""
                .WordWrap = True
                .WordWrapColWidth = ColWidth
            End With
        End If

        GridActions.ShowGrandTotal = True

        _ReportGroup.ShowGroups = True
        _ReportGroup.FilterRow = True

        ' Refreshes the title so it carries the chosen dates and the Hours/Times wording.
        TitleValuesChanged(Nothing, Nothing)

        RosterHelpers.UnlockForm(Nothing, UserName, True, False)

        ' Puts back the settings copied before loading, just as the Catch block does.
        _comodFiles.GarviDex = SavedGarviDex
        _comodFiles.Access = NewestestCentralAccess

        Return HoursDataTable
    End Function

    ''' <summary>
    ''' Builds the title from BaseReportName, with "Hours" replaced by "Times" in times mode, and
    ''' appends the formatted start and end dates.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As EventArgs)
        Dim NewTitle As String
        Dim StartDateStr As String
        Dim EndDateStr As String

        NewTitle = BaseReportName

        If rdTimes.Checked Then
            NewTitle = NewTitle.Replace("Hours", "Times")
        End If

        StartDateStr = SRPeriodSel.dtpStart.Value.ToString("")
        EndDateStr = SRPeriodSel.dtpEnd.Value.ToString("")

        NewTitle = NewTitle & "" & StartDateStr & "" & EndDateStr

        ReportTitle = NewTitle
    End Sub

    Private Sub rdTimes_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdTimes.CheckedChanged
        ' The split-department option applies only to the time-range text, so it is shown only in
        ' times mode.
        chkShowSplitDept.Visible = rdTimes.Checked
    End Sub


    Private Sub frmRGRosteredHours_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        ' Syncs the option's visibility with the initial radio state, because the CheckedChanged
        ' handler runs only when the state changes.
        chkShowSplitDept.Visible = rdTimes.Checked
    End Sub
End Class
End Namespace
