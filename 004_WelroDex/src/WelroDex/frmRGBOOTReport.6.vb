' Builds the DataTable behind a timesheet report for the selected sites and staff over the chosen
' date range. A first pass over the sites collects pay group column names and titles into
' _periodLabels and keeps each loadable site in a sorted list. A second pass runs the award
' interpreter twice per timesheet: once on the full timesheet and once on a copy limited to the
' selected staff. Both results go to BuildTimeSheetRows. With both financial permissions, paired
' rows for the same staff and period then get net adjustments, and the table is sorted and the
' grid columns are defined. A Finally block unlocks the form and puts back the shared settings
' captured at the start.
Imports C1.C1Report
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmRGBOOTReport
    Inherits frmRGBaseReport

    Public Function GetData_Base() As DataTable
        ' Read before the Try so the Finally block can always pass it to UnlockForm.
        Dim UserName As String = Cloud.Session.modSession.Username

        ' Copies taken before any site is loaded. They are written back at the end, so the shared
        ' settings leave this method as they entered it. That restore runs even if anything
        ' throws first.
        Dim m_GarviDex As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        ' These same copies are passed to GetSiteFiles for every site, and they are also the
        ' source of the restore in Finally.
        Dim m_access As clAccess = _comodMain.Clone(Of clAccess)(_comodFiles.Access)
        Try

            ' Keyed by site ID, so the second pass visits sites in key order rather than selection
            ' order, and the ContainsKey check below avoids a duplicate-key exception.
            Dim SitesFiles As New SortedList(Of String, clsSiteFiles)

            Dim _ReportPeriod_StartDate, _ReportPeriod_EndDate As Date
            Dim PickerDate As Date

            PickerDate = SrPeriodSel.dtpStart.Value
            ' .Date drops the time of day, so a picker value of 14:30 on a day becomes midnight of
            ' that day; both bounds are whole dates.
            _ReportPeriod_StartDate = PickerDate.Date
            PickerDate = SrPeriodSel.dtpEnd.Value
            _ReportPeriod_EndDate = PickerDate.Date

            'Report Cover
            Dim st As SortedList(Of String, List(Of clsSelectedStaffInfo)) = SelectedStaff

            ' _periodLabels is a field, so labels left from an earlier run are cleared before
            ' collecting again.
            _periodLabels.Clear()
            SitesFiles.Clear()

            'Collect the pay group columns of every selected site
            For i As Integer = 0 To SRSites.SelectedSitesList(False).Count - 1

                Dim siteID As String = SRSites.SelectedSitesList(True).Keys(i)

                Dim SiteFiles As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, siteID, m_GarviDex, m_access)

                ' A site whose account fails to load is neither stored nor scanned, so it produces
                ' no columns and no rows.
                If CompilerShims.RosterHelpers.TryLoadAccount(siteID) Then
                    If Not SitesFiles.ContainsKey(siteID) Then
                        SitesFiles.Add(siteID, SiteFiles)
                    End If

                    SiteFiles.Site_Stafflist()

                    Dim TimeSheets As List(Of Core.Timesheet) = SiteFiles.Site_ListOfTimeSheets(Me, _ReportPeriod_StartDate, _ReportPeriod_EndDate, False, False, False)

                    ' With no timesheets in the period, the columns come from the pay group active
                    ' now, so the site still contributes labels.
                    If TimeSheets.Count = 0 Then
                        Dim PayGroupInfo As Core.PayGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(SiteFiles.Site_PayGroups(Me), Now)

                        For Col_ix As Integer = 0 To PayGroupInfo.Columns.Count - 1
                            Dim ColName As String = PayGroupInfo.Columns(Col_ix).Name
                            ' An empty alias falls back to the column name. Because of the
                            ' ContainsKey check, the first title seen for a name wins across all
                            ' sites.
                            Dim ColTitle As String = If(PayGroupInfo.Columns(Col_ix).Alias = "", ColName, PayGroupInfo.Columns(Col_ix).Alias)
                            If Not _periodLabels.ContainsKey(ColName) Then
                                _periodLabels.Add(ColName, ColTitle)
                            End If
                        Next
                    Else
                        For TS_ix As Integer = 0 To TimeSheets.Count - 1
                            Dim st_TS_Site As Core.Timesheet = TimeSheets(TS_ix)

                            ' A timesheet with no pay group columns is given the currently active
                            ' pay group. This changes the timesheet object in this first-pass
                            ' list.
                            If st_TS_Site.PayGroups.Columns.Count = 0 Then
                                st_TS_Site.PayGroups = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(SiteFiles.Site_PayGroups(Me), Now)
                            End If

                            For Col_ix As Integer = 0 To st_TS_Site.PayGroups.Columns.Count - 1
                                Dim ColName As String = st_TS_Site.PayGroups.Columns(Col_ix).Name
                                Dim ColTitle As String = If(st_TS_Site.PayGroups.Columns(Col_ix).Alias <> "", st_TS_Site.PayGroups.Columns(Col_ix).Alias, ColName)
                                If Not _periodLabels.ContainsKey(ColName) Then
                                    _periodLabels.Add(ColName, ColTitle)
                                End If
                            Next

                            ' The active pay group's columns are added as well, so a column that
                            ' exists now is labelled even if none of the period's timesheets used
                            ' it.
                            Dim PayGroupInfo As Core.PayGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(SiteFiles.Site_PayGroups(Me), Now)

                            For Col_ix As Integer = 0 To PayGroupInfo.Columns.Count - 1
                                Dim ColName As String = PayGroupInfo.Columns(Col_ix).Name
                                Dim ColTitle As String = If(PayGroupInfo.Columns(Col_ix).Alias = "", ColName, PayGroupInfo.Columns(Col_ix).Alias)
                                If Not _periodLabels.ContainsKey(ColName) Then
                                    _periodLabels.Add(ColName, ColTitle)
                                End If
                            Next
                        Next
                    End If
                End If
            Next

            ' Runs only after every site has added its labels, so the table is built against the
            ' complete set in _periodLabels.
            MakeDataTable()

            ' Shared by every site and every BuildTimeSheetRows call, not reset per site.
            Dim LastSiteYN As New List(Of String)

            'Get Site Information
            For KeySiteFile_Ix As Integer = 0 To SitesFiles.Count - 1
                Dim KeySiteFile As String = SitesFiles.Keys(KeySiteFile_Ix)
                Dim ST_Temp As clsSiteFiles = SitesFiles(KeySiteFile)

                Dim st_UserInfo As Core.UserSettings = ST_Temp.Site_UserSettings()
                Dim st_RosterShiftInfo As Core.GarviDexSettings = ST_Temp.Site_GarviDex()

                Dim TimeSheets As New List(Of Core.Timesheet)
                ST_Temp.Site_Stafflist()
                TimeSheets = ST_Temp.Site_ListOfTimeSheets(Me, _ReportPeriod_StartDate, _ReportPeriod_EndDate, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, False, False)

                ' Declared once per site and passed to every row-building call for that site's
                ' timesheets.
                Dim SubReportHeader As String = ""
                Dim _Title As String = ""
                Dim _SubTitle As String = ""
                ' SortedList keys are ordered by the default string comparer, so this is the
                ' alphabetically first collected column name. It needs at least one label from the
                ' first pass.
                Dim FirstPeriodLabel As String = _periodLabels.Keys(0)
                Dim _GroupTitle As String = ""

                For TS_ix As Integer = 0 To TimeSheets.Count - 1
                    Dim TimeSheet As Core.Timesheet = TimeSheets(TS_ix)

                    ' Serialising and then deserialising gives a second timesheet object built
                    ' from TimeSheet's state. The selected-staff allocation works on this object,
                    ' and TimeSheet stays for the full-staff run.
                    Dim st_timesheetStaff As Core.Timesheet = Core.JSONDeserialise(Of Core.Timesheet)(Core.JSONSerialise(TimeSheet, New String() {}))

                    Dim SiteAPI As Core = ST_Temp.BridaToAPIObj

                    'Only the selected staff of this site
                    Dim SelectedStaffList As New Core.StaffList
                    ' For each staff member on the timesheet, the site's selections are searched
                    ' in order. Exit For keeps only the first match, so a staff member selected
                    ' twice is added once.
                    For Staff_ix As Integer = 0 To st_timesheetStaff.Staff.Count - 1
                        If st.ContainsKey(KeySiteFile) Then
                            For Sel_ix As Integer = 0 To st(KeySiteFile).Count - 1
                                ' CDbl throws InvalidCastException if a staff code is not numeric
                                ' text.
                                If CDbl(st_timesheetStaff.Staff(Staff_ix).Code) = st(KeySiteFile)(Sel_ix).StaffID Then
                                    ' Each matched staff entry is copied the same JSON way, then
                                    ' its pay group and base hourly rate are overwritten with the
                                    ' values from the selection.
                                    Dim StaffItem As Core.StaffListItem = Core.JSONDeserialise(Of Core.StaffListItem)(Core.JSONSerialise(st_timesheetStaff.Staff(Staff_ix), New String() {}))
                                    StaffItem.PayGroup = st(KeySiteFile)(Sel_ix).PayGroup
                                    StaffItem.BaseHourlyRate = CSng(st(KeySiteFile)(Sel_ix).BaseHourlyRate)
                                    SelectedStaffList.Items.Add(StaffItem)
                                    Exit For
                                End If
                            Next
                        End If
                    Next

                    Dim st_PayGroups As Core.PayGroups = ST_Temp.Site_PayGroups(Me.ParentForm)
                    Dim st_customisedAward As Core.CustomisedAward = ST_Temp.Site_CustomisedAward(Me.ParentForm)
                    Dim st_Award As Core.PayDetails = ST_Temp.Site_PayDetails()
                    Dim st_pubhol_ShiftsInfo As Core.PubHols = ST_Temp.Site_PubHols()
                    Dim st_LocHols As Core.PubHols = ST_Temp.Site_LocHols()

                    ' The last timesheet is looked up from the copy's start date and shared by
                    ' both interpreter runs below.
                    Dim LastTimesheet As Core.Timesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetLastTimesheet(SiteAPI, KeySiteFile, st_timesheetStaff.StartDate, st_RosterShiftInfo.FortnightlyTimesheet, SubReportHeader)

                    Dim st_customisedAward_Roster As Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(TimeSheet, st_customisedAward)

                    ' The full-staff interpreter is built here. Its pay minutes are only allocated
                    ' after PayGroups is filled and the week-base stepping is resolved.
                    Dim st_InterpreterTimesheet As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(TimeSheet, st_RosterShiftInfo, st_UserInfo, st_PayGroups, st_customisedAward_Roster, st_Award, st_pubhol_ShiftsInfo, st_LocHols, False)

                    If TimeSheet.PayGroups Is Nothing Then
                        TimeSheet.PayGroups = st_PayGroups.Current
                    End If

                    Dim WeekStartDT_Stepping As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(SiteAPI, TimeSheet.StartDate, TimeSheet.EndDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, KeySiteFile, Not st_RosterShiftInfo.FortnightlyRoster, TimeSheet.PayGroups, SubReportHeader, "")

                    ' This allocation covers TimeSheet.Staff, every staff member on the timesheet.
                    st_InterpreterTimesheet.AllocateAllPaidShiftsToPayMinutes(Nothing, KeySiteFile, TimeSheet.Staff, TimeSheet.StartDate, True, LastTimesheet, Nothing, WeekStartDT_Stepping, False, Not st_RosterShiftInfo.FortnightlyTimesheet, st_customisedAward_Roster, False, False, True)

                    Dim st_InterpreterSelected As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(st_timesheetStaff, st_RosterShiftInfo, st_UserInfo, st_PayGroups, st_customisedAward_Roster, st_Award, st_pubhol_ShiftsInfo, st_LocHols, False)

                    Dim WeekStartDT_SteppingSelected As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(SiteAPI, st_timesheetStaff.StartDate, st_timesheetStaff.EndDate, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, KeySiteFile, Not st_RosterShiftInfo.FortnightlyRoster, st_PayGroups.Current, SubReportHeader, "")

                    ' Same arguments as the full run, except this allocation covers only
                    ' SelectedStaffList on the copied timesheet.
                    st_InterpreterSelected.AllocateAllPaidShiftsToPayMinutes(Nothing, KeySiteFile, SelectedStaffList, st_timesheetStaff.StartDate, True, LastTimesheet, Nothing, WeekStartDT_SteppingSelected, False, Not st_RosterShiftInfo.FortnightlyTimesheet, st_customisedAward_Roster, False, False, True)

                    ' Called once for the full-staff timesheet and once for the selected-staff
                    ' copy, with the same shared labels, titles and LastSiteYN.
                    BuildTimeSheetRows(TimeSheet, ST_Temp, _ReportPeriod_StartDate, _ReportPeriod_EndDate, _Title, _SubTitle, FirstPeriodLabel, st, KeySiteFile, _GroupTitle, LastSiteYN, st_customisedAward_Roster)
                    BuildTimeSheetRows(st_timesheetStaff, ST_Temp, _ReportPeriod_StartDate, _ReportPeriod_EndDate, _Title, _SubTitle, FirstPeriodLabel, st, KeySiteFile, _GroupTitle, LastSiteYN, st_customisedAward_Roster)
                Next
            Next

            ' Net amounts are computed only when the user holds both financial permissions;
            ' otherwise the row values stay as built.
            If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) AndAlso _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                'Calculate net amounts
                Dim ProcessedStaff As New List(Of String)

                For Row_ix As Integer = 0 To TimeSheetDT.Rows.Count - 1
                    Dim StaffKey As String = TimeSheetDT.Rows(Row_ix)(StringTable.StringTable.GetMessageText(67442)).ToString()
                    Dim PeriodKey As String = TimeSheetDT.Rows(Row_ix)(StringTable.StringTable.GetMessageText(43298)).ToString()

                    ' The combined staff and period key makes each pair handled once, even though
                    ' both of its rows are visited by the outer loop.
                    If Not ProcessedStaff.Contains(StaffKey & StringTable.StringTable.GetMessageText(33444) & PeriodKey) Then
                        ProcessedStaff.Add(StaffKey & StringTable.StringTable.GetMessageText(33444) & PeriodKey)

                        ' Both keys go through _quoteUtils before being placed in the Select
                        ' filter expression.
                        Dim Filter As String = StringTable.StringTable.GetMessageText(552820) & _quoteUtils.Squote(_quoteUtils.EscapeSql(PeriodKey)) & StringTable.StringTable.GetMessageText(552846) & _quoteUtils.Squote(_quoteUtils.EscapeSql(StaffKey))
                        Dim StaffRows As DataRow() = TimeSheetDT.Select(Filter)

                        If StaffRows.Length > 1 Then
                            StaffRows(0)(StringTable.StringTable.GetMessageText(552694)) = StaffRows(0)(StringTable.StringTable.GetMessageText(552694)) + (StaffRows(0)(StringTable.StringTable.GetMessageText(552660)) - StaffRows(1)(StringTable.StringTable.GetMessageText(552660)))
                            StaffRows(1)(StringTable.StringTable.GetMessageText(552694)) = StaffRows(1)(StringTable.StringTable.GetMessageText(552694)) + (StaffRows(1)(StringTable.StringTable.GetMessageText(552660)) - StaffRows(0)(StringTable.StringTable.GetMessageText(552660)))
                            StaffRows(0)(StringTable.StringTable.GetMessageText(552768)) = StaffRows(0)(StringTable.StringTable.GetMessageText(552768)) + (StaffRows(0)(StringTable.StringTable.GetMessageText(552738)) - StaffRows(1)(StringTable.StringTable.GetMessageText(552738)))
                            StaffRows(1)(StringTable.StringTable.GetMessageText(552768)) = StaffRows(1)(StringTable.StringTable.GetMessageText(552768)) + (StaffRows(1)(StringTable.StringTable.GetMessageText(552738)) - StaffRows(0)(StringTable.StringTable.GetMessageText(552738)))
                        End If
                    End If
                Next
            End If

            If TimeSheetDT.Rows.Count > 0 Then
                Dim SortOrder As String = ""
                SortOrder = StringTable.StringTable.GetMessageText(552884)

                ' An empty filter selects every row, returned in the sort order.
                Dim SortedRows As DataRow() = TimeSheetDT.Select("", SortOrder)

                ' CopyToDataTable throws on an empty sequence, hence the length check.
                If SortedRows.Length > 0 Then
                    Dim SortedDT As DataTable = Nothing
                    SortedDT = SortedRows.CopyToDataTable()

                    ' Captions are copied by index, which relies on the copy having the same
                    ' column order as TimeSheetDT.
                    For Col_ix As Integer = 0 To TimeSheetDT.Columns.Count - 1
                        SortedDT.Columns(Col_ix).Caption = TimeSheetDT.Columns(Col_ix).Caption
                    Next

                    ' TimeSheetDT now holds the sorted table, and it is what the method returns.
                    TimeSheetDT = SortedDT
                End If
            End If

            If Not IsCustom Then
                'reset column width to default
                GridActions.ResetCols()
            End If

            ' The first grouping column also starts a new page for each group. The next two group
            ' without page breaks.
            Dim c As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(46654), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            c.PageBreak = True
            c.GroupBy = True

            Dim c2 As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(26986), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            c2.PageBreak = False
            c2.GroupBy = True

            Dim c3 As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(272234), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            c3.PageBreak = False
            c3.GroupBy = True

            ' Kept hidden and private in the grid.
            Dim c4 As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(552634), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            c4.Visible = False
            c4.IsPrivate = True

            Dim c5 As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(26730), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            c5.PageBreak = False
            c5.GroupBy = False

            ' The period and staff key columns used by the net-amount step are added too, both
            ' hidden and private.
            Dim c6 As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            c6.Visible = False
            c6.IsPrivate = True

            Dim c7 As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(67442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            c7.Visible = False
            c7.IsPrivate = True

            ' Numeric columns with a shared format that are totalled.
            Dim c8 As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(515218), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            c8.ColumnFormat = StringTable.StringTable.GetMessageText(496520)
            c8.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

            Dim c9 As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(516676), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            c9.ColumnFormat = StringTable.StringTable.GetMessageText(496520)
            c9.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

            Dim c10 As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(515242), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            c10.ColumnFormat = StringTable.StringTable.GetMessageText(496520)
            c10.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

            Dim c11 As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(515242), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            c11.ColumnFormat = StringTable.StringTable.GetMessageText(496520)
            c11.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total

            ' The two columns changed by the net-amount step get the numeric format but keep
            ' NumericAction None, so they are not totalled.
            GridActions.addColumn(StringTable.StringTable.GetMessageText(552694), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringTable.StringTable.GetMessageText(496520)

            GridActions.addColumn(StringTable.StringTable.GetMessageText(552768), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringTable.StringTable.GetMessageText(496520)

            'Add Period Summary columns
            For Label_ix As Integer = 0 To _periodLabels.Count - 1
                ' One totalled column per collected pay group column, named by the key and not the
                ' title.
                Dim PeriodCol As clGRidActions.ClColumnProperties = GridActions.addColumn(_periodLabels.Keys(Label_ix), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                PeriodCol.ColumnFormat = StringTable.StringTable.GetMessageText(496520)
                PeriodCol.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            Next

            For SummaryCol_ix As Integer = 0 To TimeSheetDT.Columns.Count - 1
                Dim SummaryColName As String = TimeSheetDT.Columns(SummaryCol_ix).ColumnName

                ' Every DataTable column whose name ends in this suffix gets its own format and a
                ' total.
                If SummaryColName.EndsWith(StringTable.StringTable.GetMessageText(552808)) Then
                    Dim SummaryCol As clGRidActions.ClColumnProperties = GridActions.addColumn(SummaryColName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    SummaryCol.ColumnFormat = StringTable.StringTable.GetMessageText(552036)
                    SummaryCol.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                End If
            Next

            GridActions.ShowGrandTotal = True

            ' The handler is called directly with no sender or arguments, so the titles refresh
            ' after the columns are defined.
            TitleValuesChanged(Nothing, Nothing)

        Finally
            ' Runs whether or not the body threw, so the form is never left locked by this method.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)

            ' The shared settings are assigned clones of the copies taken at entry, not the copy
            ' objects themselves, which were handed to GetSiteFiles.
            _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(m_GarviDex)
            _comodFiles.Access = _comodMain.Clone(Of clAccess)(m_access)
        End Try

        ' Only reached when the Try body completes; if it throws, the exception propagates after
        ' the Finally block.
        Return TimeSheetDT
    End Function

End Class
End Namespace
