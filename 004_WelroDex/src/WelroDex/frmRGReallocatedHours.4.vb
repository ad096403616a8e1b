' Builds a reallocated-hours report for the selected sites over a fourteen-day window that ends on
' the chosen end date. GetData2 makes two passes over the selected sites. The first pass reads
' each site's first timesheet and collects the distinct pay group names. The second pass walks
' every timesheet row and adds report rows through AddRow: one kind for staff working away from
' their home site, and one for paid splits that carry a reallocated-from key. The grid columns are
' then defined, including an hours column and an amount column for each collected pay group name,
' and the shared _reportTable is returned.
Namespace WelroDex
Partial Public Class frmRGReallocatedHours
    Inherits frmRGBaseReport

#Region " Custom Methods "

    ''' <summary>
    ''' Fills the shared report table as a side effect and returns that same _reportTable instance,
    ''' so callers see the rows added by AddRow during this call.
    ''' </summary>
    Public Function GetData2() As DataTable

        ' Both shared collections are emptied first, so a second run does not keep pay group names
        ' or site files from an earlier run.
        ClearStringList(_columnNames)
        _siteFiles.Clear()

        ' The end date comes from the site selection's picker; it is formatted to text and parsed
        ' back into a Date.
        Dim ToDate As Date = ParseDate(FormatValue(GetPickerValue(GetSelectionEndDate(_siteListSelection)), LookupText(17108)))
        ' The window spans fourteen days inclusive: an end date of the 28th gives a start date of
        ' the 15th, and both dates are passed to every timesheet query below.
        Dim FromDate As Date = ToDate.AddDays(-13)
        FromDate.AddDays(7)

        Dim Settings As Object = GetGarviDexSettings()
        ' UseFortnightly is the negation of the FortnightlyTimesheet flag, and it only chooses the
        ' last day index in the reallocated-hours loop: True visits days 0 to 6, False visits days
        ' 0 to 13.
        Dim UseFortnightly As Boolean = Not _comodFiles.GarviDex.FortnightlyTimesheet
        Dim uname = WelroDex.Cloud.Session.modSession.Username
        ' ep is cloned before the settings are replaced on the next statement. Site positions are
        ' found in ep's list, but names are read from the replacement list at the same position,
        ' so both lists must hold sites in the same order.
        Dim ep As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        ' CType throws if the shared value is not a clGarviDexSettings.
        _comodFiles.GarviDex = CType(Settings, clGarviDexSettings)

        Dim fromdate_timesheet As Date = FromDate
        Dim todate_timesheet As Date = ToDate
        Dim SitesAll As SortedList(Of String, clGarviDexSettings.clSite) = _siteListSelection.SelectedSitesList(False)
        ' Both loops read SitesAll.Keys by position up to SiteCount, so SiteCount must not exceed
        ' the number of entries in SitesAll.
        Dim SiteCount As Integer = _siteListSelection(False)

        'First pass - collect the pay group columns of every selected site
        For xySite As Integer = 0 To SiteCount - 1
            ShowProgress(xySite, SiteCount, StringTable.StringTable.GetMessageText(576818))
            Dim ListIndex As String = SitesAll.Keys(xySite)
            ' A selected site that is not found in the cloned settings gives -1 and is left out of
            ' both passes.
            Dim i As Integer = ep.Sites.IndexOf(ListIndex)
            If i >= 0 Then
                Dim SiteName As String = _comodFiles.GarviDex.Sites(i).SiteName
                Dim SiteFilesClass As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, SiteName, _comodFiles.GarviDex, _comodFiles.Access)
                Dim Staff As ObsaTo.Core.StaffList = CType(GetSiteStaffList(SiteFilesClass), ObsaTo.Core.StaffList)
                Dim Timesheets As List(Of ObsaTo.Core.Timesheet) = SiteFilesClass.Site_ListOfTimeSheets(Me, fromdate_timesheet, todate_timesheet, False, False, False)
                Dim FullSiteName As String = _comodFiles.GarviDex.Sites(i).FullSiteName
                ConvertToPrintingStaff(Staff)

                ' Sites with no timesheets in the window are skipped.
                If Timesheets.Count = 0 Then Continue For
                ' Only the first timesheet returned for a site is converted; its pay groups stand
                ' for the whole site.
                Dim ts As clSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(GetTimesheetStartDate(Timesheets(0)), Timesheets(0), True, Nothing)

                ' A pay group name is added only the first time it is seen across all sites, so
                ' the later column order follows first appearance.
                For PayGroupIndex As Integer = 0 To GetGroupColumnCount(ts.PayGroups.Columns) - 1
                    Dim PayGroupName As String = ts.PayGroups.Columns(PayGroupIndex).Name
                    If Not _columnNames.Contains(PayGroupName) Then
                        _columnNames.Add(PayGroupName)
                    End If
                Next
            End If
        Next

        ' The table is built only after every site's pay group names have been gathered, and its
        ' first two grid rows are then fixed.
        MakeDataTable()
        SetFixedRows(GetRows(ReportGrid), 2)

        ' Collects each distinct home site of staff found working away from home; this method does
        ' not read it again.
        Dim SitesAsExportedInTabs As New System.Collections.Generic.List(Of String)

        'Second pass - add the rows
        For SiteIndex As Integer = 0 To SiteCount - 1
            ShowProgress(SiteIndex, SiteCount, StringTable.StringTable.GetMessageText(576872))
            Dim ListIndex As String = SitesAll.Keys(SiteIndex)
            Dim i As Integer = ep.Sites.IndexOf(ListIndex)
            If i < 0 Then Continue For

            Dim SiteName As String = _comodFiles.GarviDex.Sites(i).SiteName
            Dim SiteFilesClass As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, SiteName, _comodFiles.GarviDex, _comodFiles.Access)
            Dim Staff As ObsaTo.Core.StaffList = CType(GetSiteStaffList(SiteFilesClass), ObsaTo.Core.StaffList)
            Dim Timesheets As List(Of ObsaTo.Core.Timesheet) = SiteFilesClass.Site_ListOfTimeSheets(Me, fromdate_timesheet, todate_timesheet, False, False, False)
            Dim FullSiteName As String = _comodFiles.GarviDex.Sites(i).FullSiteName
            Dim StaffM As clStaff = CType(ConvertToPrintingStaff(Staff), clStaff)
            If Timesheets.Count = 0 Then Continue For

            Dim ts As clSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(GetTimesheetStartDate(Timesheets(0)), Timesheets(0), True, Nothing)
            ' The award resolved here is used only for the fixed-rate check on the away-from-home
            ' rows.
            Dim ProgrammedAwardD As ObsaTo.Core.CustomisedAward = CType(UseSubmittedCustomisedAward(ts, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), ObsaTo.Core.CustomisedAward)
            ' From here on, staff lookups use the staff list carried by the submitted timesheet,
            ' replacing the converted site list.
            StaffM = ts.Staff
            ' Each reallocated split that produces a row is also recorded in this context, keyed
            ' by the reallocated-from key, the staff code and the column.
            Dim Context As New ReallocationContext()

            For TimeSheetRowIndex As Integer = 0 To GetSubmittedRowCount(ts.Rows) - 1
                Dim StaffCode As String = ts.Rows(TimeSheetRowIndex).StaffCode
                ' A row whose split minutes and adjustments total zero is skipped completely,
                ' including its reallocated splits.
                If ts.Rows(TimeSheetRowIndex).GetSplitColumnMinutesAndAdjustments(ts.Columns) = 0 Then Continue For

                Dim StaffIndex As Integer = FindStaffIndex(StaffM, StaffCode, True)
                ' Rows whose staff code is not in the timesheet's staff list are skipped, which
                ' also keeps the later index lookup on the same code valid.
                If StaffIndex = -1 Then Continue For

                'Staff working away from their home site
                If GetStringCount(StaffM(StaffIndex).Sites) > 0 AndAlso CompareStrings(StaffM(StaffIndex).Sites(0), SiteName, False) <> 0 Then

                    ' Home site names are kept once each, in order of first appearance.
                    If Not SitesAsExportedInTabs.Contains(StaffM(StaffIndex).Sites(0)) Then
                        SitesAsExportedInTabs.Add(StaffM(StaffIndex).Sites(0))
                    End If

                    Dim ShowHomeSite As Boolean = True
                    ' In TABS payroll format, the away-from-home rows are hidden when the working
                    ' site has an entity and that entity matches the home site's. Two sites mapped
                    ' to the same entity hide the rows; a working site with no entity always shows
                    ' them.
                    If _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                        Dim SiteEntity As String = _comodFiles.GlobalSettings.GetTABSEntity(SiteName, "")
                        Dim HomeEntity As String = _comodFiles.GlobalSettings.GetTABSEntity(StaffM(StaffIndex).Sites(0), "")
                        If CompareStrings(SiteEntity, "", False) <> 0 AndAlso CompareStrings(SiteEntity, HomeEntity, False) = 0 Then
                            ShowHomeSite = False
                        End If
                    End If

                    If ShowHomeSite Then
                        Dim HomeSite As String = StaffM(StaffIndex).Sites(0)
                        ' A home site missing from the site list is shown by its raw name.
                        Dim HomeSiteIndex As Integer = FindSiteIndex(_comodFiles.GarviDex.Sites, HomeSite)
                        Dim HomeSiteName As String = HomeSite
                        If HomeSiteIndex >= 0 Then HomeSiteName = _comodFiles.GarviDex.Sites(HomeSiteIndex).FullSiteName
                        Dim StaffName As String = StaffM(StaffIndex).FullName(False, False, False, False)
                        Dim StaffPayGroup As String = StaffM(StaffIndex).PayGroup

                        For ColumnIndex As Integer = 0 To GetSubmittedColumnCount(ts.Columns) - 1
                            ' Split minutes become hours rounded to two places: 135 minutes gives
                            ' 2.25, and 100 minutes gives 1.67.
                            Dim Hours As Single = CSng(Math.Round(GetRowSplitMinutes(ts.Rows(TimeSheetRowIndex), ColumnIndex) / 60.0F, 2))
                            Dim PaidColumns As New List(Of clSubmitted.clColumn)
                            Dim ThisPayGroup As String = ts.Columns(ColumnIndex).NameOrAlias()
                            PaidColumns.Add(ts.Columns(ColumnIndex))
                            ' The row's wage is the default amount, and the flag passed to GetWage
                            ' differs only for the first column.
                            Dim amount As Single = ts.Rows(TimeSheetRowIndex).GetWage(ColumnIndex <> 0, ts.Columns)
                            Dim PayrollGroupColumIndex As Integer = ts.PayGroups.IndexOfColumn(ts.Columns(ColumnIndex).Name)
                            Dim PayrollGroup As clGroups.clColumn = ts.PayGroups.Columns(PayrollGroupColumIndex)

                            '   Does it use HOURLY or FIXED RATE?
                            Dim FixedRate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(PayrollGroup, ProgrammedAwardD)
                            ' A fixed rate of zero or more replaces the wage with multiplier ×
                            ' rate × hours; for example, 1.5 × 20 × 2.25 gives 67.5. A negative
                            ' result keeps the wage.
                            If FixedRate >= 0 Then
                                amount = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(PayrollGroup, ProgrammedAwardD) * FixedRate * Hours
                            End If

                            ' Columns that round to zero hours produce no row, even when an amount
                            ' was worked out.
                            If Hours <> 0 Then
                                ' Away rows pass the working site first and the home site second,
                                ' each followed by its display name.
                                AddRow(SiteName, HomeSite, FullSiteName, HomeSiteName, StaffCode, StaffName, StaffPayGroup, StaffCode, StaffName, CStr(LookupText(576908)), ThisPayGroup, FromDate, Hours, amount)
                            End If
                        Next
                    End If
                End If

                'Reallocated hours
                For DayIndex As Integer = 0 To CInt(IIf(UseFortnightly, 6, 13))
                    ' Each paid split on the day is checked on its own; one day can give several
                    ' reallocated rows.
                    For paidsplitIndex As Integer = 0 To ts.Rows(TimeSheetRowIndex).Days(DayIndex).PaidSplits.Count - 1
                        Dim key As String = ts.Rows(TimeSheetRowIndex).Days(DayIndex).PaidSplits(paidsplitIndex).ReallocatedFrom
                        ' Splits with no reallocated-from key are not reallocations and produce
                        ' nothing.
                        If CompareStrings(key, "", False) = 0 Then Continue For

                        Dim ReallocatedFromName As String
                        ' The key is shown by its page index site name when one is registered, and
                        ' otherwise by the raw key.
                        If Not CompilerShims.RosterHelpers.PageIndexes.ContainsKey(key) Then
                            ReallocatedFromName = key
                        Else
                            ReallocatedFromName = CompilerShims.RosterHelpers.PageIndexes(key).SiteName
                        End If

                        Dim ReallocatedToName As String = ""
                        Dim RowStaffCode As String = ts.Rows(TimeSheetRowIndex).StaffCode
                        ' RowStaffCode is the same code that already passed the lookup check
                        ' above, so this index is not -1.
                        Dim RowStaffIndex As Integer = FindStaffIndex(StaffM, RowStaffCode, True)
                        Dim RowStaffName As String = StaffM(RowStaffIndex).FullName(False, False, False, False)
                        Dim RowPayGroup As String = StaffM(RowStaffIndex).PayGroup
                        If Not CompilerShims.RosterHelpers.PageIndexes.ContainsKey(SiteName) Then
                            ReallocatedToName = SiteName
                        Else
                            ReallocatedToName = CompilerShims.RosterHelpers.PageIndexes(SiteName).SiteName
                        End If

                        For ColumnIndex As Integer = 0 To GetSubmittedColumnCount(ts.Columns) - 1
                            ' Each column's raw minutes are rounded to a whole number before being
                            ' used for the row and the context.
                            Dim Minutes As Integer = CInt(RoundValue(ts.Rows(TimeSheetRowIndex).Days(DayIndex).PaidSplits(paidsplitIndex).SplitColumnMinutes(ColumnIndex).rawGetMinutes(0)))
                            Dim PayRate As Single = GetRawWage(ts.Rows(TimeSheetRowIndex).Days(DayIndex).PaidSplits(paidsplitIndex).SplitColumnMinutes(ColumnIndex))

                            ' A column adds a row when either its minutes or its rate is non-zero;
                            ' hours are minutes divided by 60, so 90 minutes gives 1.5.
                            If Minutes <> 0 OrElse PayRate <> 0 Then
                                Context.AddEntry(key, ts.Rows(TimeSheetRowIndex).StaffCode, ColumnIndex, Minutes, PayRate)
                                ' Reallocated rows pass the source key first and the working site
                                ' second, which mirrors the away-from-home rows that pass the
                                ' working site first.
                                AddRow(key, SiteName, ReallocatedFromName, ReallocatedToName, RowStaffCode, RowStaffName, RowPayGroup, RowStaffCode, RowStaffName, StringTable.StringTable.GetMessageText(576948), ts.Columns(ColumnIndex).NameOrAlias(), FromDate, CSng(Minutes / 60), PayRate)
                            End If
                        Next
                    Next
                Next
            Next
        Next

        'Second Part - Adding Columns
        SetColumnGroupBy(GridActions.addColumn(CStr(LookupText(576670)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)
        ' The first two fixed columns are grouped on, and the date and numeric fixed columns below
        ' get their display formats.
        GridActions.addColumn(CStr(LookupText(178582)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
        GridActions.addColumn(CStr(LookupText(576688)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        GridActions.addColumn(StringTable.StringTable.GetMessageText(247246), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = CStr(LookupText(31406))
        SetColumnFormat(GridActions.addColumn(CStr(LookupText(571290)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), LookupText(552036))

        ' Each collected pay group name gets an hours column and an amount column, both totalled;
        ' their names are the pay group name plus a looked-up suffix.
        For Each ColumnName As String In _columnNames
            Dim HoursColumnName As String = ColumnName & CStr(LookupText(571314))
            Dim AmountColumnName As String = CStr(ConcatStrings(ColumnName, StringTable.StringTable.GetMessageText(576542)))

            Dim HoursCol As clGRidActions.ClColumnProperties = GridActions.addColumn(HoursColumnName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            SetColumnFormat(HoursCol, LookupText(31406))
            SetColumnNumericAction(HoursCol, clGRidActions.ClColumnProperties.ecolNumericActions.Total)

            Dim AmountCol As clGRidActions.ClColumnProperties = GridActions.addColumn(AmountColumnName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            AmountCol.ColumnFormat = CStr(LookupText(552036))
            SetColumnNumericAction(AmountCol, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
        Next

        ' The trailing columns are marked private.
        GridActions.addColumn(CStr(LookupText(576734)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn(CStr(LookupText(576710)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn(CStr(LookupText(515264)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        SetColumnIsPrivate(GridActions.addColumn(CStr(LookupText(576762)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)
        SetColumnIsPrivate(GridActions.addColumn(StringTable.StringTable.GetMessageText(576792), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)

        ' The grand total row adds up the columns that were marked for totals above.
        GridActions.ShowGrandTotal = True

        ' The group panel and the filter row of the report's group control are both turned off.
        CType(GetReportGroup(Me), FlexGroupControl).ShowGroups = False
        CType(GetReportGroup(Me), FlexGroupControl).FilterRow = False

        ' AllowCustomisation takes the text form of False, not a Boolean.
        AllowCustomisation = CStr(False)

        ' The same shared table instance is returned, filled by the AddRow calls above.
        Return _reportTable

    End Function

#End Region

End Class
End Namespace
