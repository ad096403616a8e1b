' Builds the roster print report for the chosen date range across the selected sites. For each
' site it loads the site's files and account, then walks every roster day inside the range and
' makes one AddRow call per shift split, with department and role heading calls before the first
' split. Shifts are filtered by staff, department access, selected departments and the
' vacant/non-vacant boxes, and cell styles are added per site department and role. The settings
' and access objects are cloned before the loop and assigned back at the end. After the loop the
' table is sorted, grid columns are set up with site and week grouping, and the sorted table is
' returned.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmRGRosterPrint
    Inherits frmRGBaseReport

    Public Overrides Function GetData() As DataTable
        Dim siteCode As String
        Dim userName As String
        Dim lochSettings As clGarviDexSettings
        Dim access As clAccess
        Dim dateFrom As Date
        Dim dateTo As Date
        Dim selectedDepts As List(Of String)
        Dim printSeparately As Boolean
        Dim tableName As String
        Dim sortOrder As String
        Dim sortedRows() As DataRow
        Dim siteCount As Integer
        Dim siteIndex As Integer
        Dim siteFiles As clsSiteFiles
        Dim rosters As List(Of Roster)
        Dim rosterIndex As Integer
        Dim currentRoster As Roster
        Dim rosterStart As Date
        Dim lastDay As Integer
        Dim dayIndex As Integer
        Dim shiftDate As Date
        Dim rosterDay As Roster.Day
        Dim dateText As String
        Dim weekStart As Date
        Dim shiftCount As Integer
        Dim shiftCounts As SortedList(Of String, Integer)
        Dim lastShift As Integer
        Dim shiftIndex As Integer
        Dim rosterShift As Roster.Shift
        Dim currentShift As Roster.Shift
        Dim splits As List(Of Roster.Split)
        Dim staffCode As String
        Dim isVacant As Boolean
        Dim staffName As String
        Dim staff As StaffListItem
        Dim include As Boolean
        Dim splitIndex As Integer
        Dim deptIndex As Integer
        Dim prevDept As String
        Dim prevRole As String
        Dim splitNo As Integer
        Dim dept As String
        Dim role As String
        Dim deptStyleName As String
        Dim roleStyleName As String
        Dim deptStyle As C1.Win.C1FlexGrid.CellStyle
        Dim deptFill As Color
        Dim roleStyle As C1.Win.C1FlexGrid.CellStyle
        Dim roleFill As Color
        Dim lastLabel As Integer
        Dim labelIndex As Integer
        Dim columnName As String
        Dim colIndex As Integer
        Dim splitDept As String

        ' The table is first created under the default report title and may be recreated below
        ' under a date-based name. The filter row is removed here while rows are built and is
        ' switched back on near the end.
        MakeDataTable(StringResources2.StringTable.GetMessageText(52312))
        _ReportGroup.RemoveFilterRow()
        SetAllowSorting(_ReportGroup, True)
        ReportGrid.AllowFiltering = False
        ShowTotalsAtTop = True

        userName = Cloud.Session.modSession.Username
        ' These copies are written back to _comodFiles at the end. Whatever the per-site loading
        ' leaves in GarviDex and Access is then replaced by the values from before the loop.
        lochSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        access = _comodMain.Clone(_comodFiles.Access)

        ' Only the date part of each picker is kept, so the inclusive day checks below compare
        ' whole days.
        dateFrom = CType(GetStartPicker(_dateRangeSelection), DateTimePicker).Value.Date
        dateTo = CType(GetEndPicker(_dateRangeSelection), DateTimePicker).Value.Date
        selectedDepts = _deptSelection.SelectedDept

        ' Separate sub-site printing needs both the checkbox and the site setting. A centralised
        ' payroll bureau location forces it on regardless of either.
        printSeparately = IsChecked(GetReportAsSubsitesCheckBox(_siteListSelection)) AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            printSeparately = True
        End If

        tableName = StringResources2.StringTable.GetMessageText(52312)
        If _dateRangeSelection.chkPeriod.CheckedItems.Count > 0 Then
            ' The first checked period's text is split on a separator text, and its second part is
            ' parsed as a date and formatted for the table name. The text must contain that
            ' separator and a valid date, or the split index or the CDate conversion throws.
            tableName = Format(CDate(Split(CStr(_dateRangeSelection.chkPeriod.CheckedItems(0)), StringResources2.StringTable.GetMessageText(530622))(1).Trim()), StringResources2.StringTable.GetMessageText(52292))
            MakeDataTable(tableName)
        End If

        ' The indexer result also serves as the progress total, so this loop runs once per
        ' selected site. With no sites the body never runs, and the sort and column setup below
        ' still run.
        siteCount = _siteListSelection(False) - 1
        For siteIndex = 0 To siteCount
            siteCode = _siteListSelection.SelectedSitesList(True).Keys(siteIndex)
            ShowProgress(siteIndex + 1, _siteListSelection(False), StringResources2.StringTable.GetMessageText(551822))
            ' Site files are loaded with the pre-loop setting copies. This happens even when the
            ' account load fails, so the unlock at the end of the loop body runs for every site.
            siteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, siteCode, lochSettings, access)

            If TryLoadAccount(siteCode) Then
                rosters = siteFiles.Site_ListOfRosters(Me, dateFrom, dateTo)

                ' With separate sub-site printing, each roster is swapped in place for the result
                ' of AdjustForDummySites before its days are read.
                If printSeparately Then
                    For rosterIndex = 0 To rosters.Count - 1
                        rosters(rosterIndex) = CType(AdjustForDummySites(siteFiles, rosters(rosterIndex)), Roster)
                    Next
                End If

                For Each currentRoster In rosters
                    rosterStart = GetRosterStart(currentRoster)
                    lastDay = currentRoster.Days.Count - 1
                    ' Days are counted from the roster start. Days outside the selected range are
                    ' skipped, so a roster that only partly overlaps the range still contributes
                    ' its overlapping days.
                    For dayIndex = 0 To lastDay
                        shiftDate = rosterStart.AddDays(dayIndex)
                        'check if the day is within the selected period
                        If shiftDate >= dateFrom And shiftDate <= dateTo Then
                            rosterDay = currentRoster.Days(shiftDate)
                            dateText = Format(shiftDate, StringResources2.StringTable.GetMessageText(219136))
                            ' Only two week buckets are used for grouping. With a roster starting
                            ' on the 1st, a shift on the 3rd gets week start 1st, and a shift on
                            ' the 9th or any later day gets the 8th.
                            If shiftDate >= GetRosterStart(currentRoster).AddDays(7) Then
                                weekStart = GetRosterStart(currentRoster).AddDays(7)
                            Else
                                weekStart = GetRosterStart(currentRoster)
                            End If
                            shiftCount = 1
                            ' Vacant-shift numbering restarts for every day, because the counter
                            ' list is recreated here.
                            shiftCounts = New SortedList(Of String, Integer)

                            lastShift = rosterDay.Shifts.Count - 1
                            For shiftIndex = 0 To lastShift
                                rosterShift = rosterDay.Shifts(shiftIndex)
                                ' When no staff are selected every shift passes. Otherwise the
                                ' site must be a key and its list must hold the shift's raw staff
                                ' code.
                                If _staffSelection.SelectedStaff.Count = 0 OrElse
                                    (_staffSelection.SelectedStaff.ContainsKey(siteCode) AndAlso _staffSelection.SelectedStaff(siteCode).Contains(rosterShift.StaffCode)) Then

                                    currentShift = rosterShift
                                    splits = New List(Of Roster.Split)
                                    For splitIndex = 0 To rosterShift.Splits.Count - 1
                                        splits.Add(rosterShift.Splits(splitIndex))
                                    Next
                                    ' Splits are copied and sorted by start time so the heading
                                    ' logic below sees the earliest split first and the times
                                    ' appear in order.
                                    splits.Sort(Function(first As Roster.Split, second As Roster.Split) first.StartTime.CompareTo(second.StartTime))

                                    staffCode = rosterShift.StaffCode
                                    isVacant = False
                                    staffName = siteFiles.FullStaffName(staffCode, rdSurnameFirstName.Checked, Nothing)
                                    ' A shift whose staff code matches this message text is
                                    ' treated as vacant. Its code and name are replaced with
                                    ' generic values, and the vacant flag drives the naming and
                                    ' filtering below.
                                    If staffCode = StringResources2.StringTable.GetMessageText(114552) Then
                                        staffCode = StringResources2.StringTable.GetMessageText(578790)
                                        staffName = StringResources2.StringTable.GetMessageText(578812)
                                        isVacant = True
                                    End If

                                    staff = CType(GetStaffRecord(siteFiles, staffCode), StaffListItem)
                                    ' Department access passes when restrictions are off, when all
                                    ' departments are accessible, or when the staff record is in
                                    ' an allowed department. The record is looked up with the
                                    ' replaced code for vacant shifts.
                                    If Not RestrictDepartments(siteFiles) OrElse siteFiles.AllDepartmentsAccessible() OrElse IsEmployeeInAllowedDepts(siteFiles, staff) Then
                                        'Check selected dept
                                        include = (selectedDepts.Count = 0)
                                        For deptIndex = 0 To splits.Count - 1
                                            splitDept = splits(deptIndex).Department
                                            If selectedDepts.Contains(splitDept) Or splitDept = "" Or selectedDepts.Count = 0 Then
                                                include = True
                                            End If
                                        Next

                                        ' Ticking both boxes, or neither, applies no vacancy
                                        ' filter. Ticking only one keeps just vacant or just
                                        ' non-vacant shifts.
                                        If Not (chkVacantShifts.Checked AndAlso chkNonVacantShifts.Checked) Then
                                            If chkVacantShifts.Checked Then
                                                include = include And isVacant
                                            End If
                                            If chkNonVacantShifts.Checked Then
                                                include = include And Not isVacant
                                            End If
                                        End If

                                        If include Then
                                            ' Both trackers start at a fixed message text so the
                                            ' first split can be told apart from later ones.
                                            prevDept = StringResources2.StringTable.GetMessageText(16318)
                                            prevRole = StringResources2.StringTable.GetMessageText(16318)
                                            For splitNo = 0 To splits.Count - 1
                                                dept = splits(splitNo).Department
                                                role = splits(splitNo).Role
                                                deptStyleName = siteFiles.SiteCode & StringResources2.StringTable.GetMessageText(33444) & dept
                                                roleStyleName = siteFiles.SiteCode & StringResources2.StringTable.GetMessageText(33444) & role

                                                If isVacant Then
                                                    ' Each vacant split gets its own label built from
                                                    ' department, role and start time. Repeats of the
                                                    ' same label on the same day are numbered from the
                                                    ' counter list: two identical vacant splits get
                                                    ' suffixes 1 and 2.
                                                    staffName = StringResources2.StringTable.GetMessageText(578832) & dept & StringResources2.StringTable.GetMessageText(4832) & role & StringResources2.StringTable.GetMessageText(578856) & splits(splitNo).StartTime.ToString(StringResources2.StringTable.GetMessageText(67500))
                                                    staffCode = StringResources2.StringTable.GetMessageText(578832) & dept & StringResources2.StringTable.GetMessageText(4832) & role & StringResources2.StringTable.GetMessageText(578856) & splits(splitNo).StartTime.ToString(StringResources2.StringTable.GetMessageText(67500))
                                                    If Not shiftCounts.ContainsKey(staffCode) Then
                                                        shiftCounts.Add(staffCode, 0)
                                                    End If
                                                    shiftCounts(staffCode) += 1
                                                    shiftCount = shiftCounts(staffCode)
                                                    staffName = staffName & StringResources2.StringTable.GetMessageText(578876) & shiftCount.ToString(StringResources2.StringTable.GetMessageText(80660))
                                                    staffCode = staffCode & StringResources2.StringTable.GetMessageText(578876) & shiftCount.ToString(StringResources2.StringTable.GetMessageText(80660))
                                                End If

                                                ' Styles are keyed by site code plus department, so
                                                ' each style is added once per site and department
                                                ' and reused on later rows and days. The fill is
                                                ' adjusted by 0.4, and white text is used when the
                                                ' resulting background counts as dark.
                                                If Not ReportGrid.Styles.Contains(deptStyleName) Then
                                                    deptStyle = ReportGrid.Styles.Add(deptStyleName)
                                                    deptStyle.ForeColor = Color.FromArgb(CType(GetDeptColour(siteFiles, dept), clColours.clDeptColour).TextColour)
                                                    deptFill = Color.FromArgb(CType(GetDeptColour(siteFiles, dept), clColours.clDeptColour).FillColour)
                                                    deptStyle.BackColor = clsSkin2.AdjustColor(deptFill, 0.4)
                                                    If hrModule.ISColorDark(ColorTranslator.ToHtml(deptStyle.BackColor)) Then
                                                        deptStyle.ForeColor = Color.White
                                                    End If
                                                    deptStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                                                    ' Clearing the local variable leaves the style in
                                                    ' the grid's collection, where it stays available by
                                                    ' name.
                                                    deptStyle = Nothing
                                                End If

                                                ' Role styles follow the same once-per-site-and-name
                                                ' rule, with colours taken from the site's role
                                                ' colour table.
                                                If Not ReportGrid.Styles.Contains(roleStyleName) Then
                                                    roleStyle = ReportGrid.Styles.Add(roleStyleName)
                                                    roleStyle.ForeColor = Color.FromArgb(siteFiles.Site_Role_Colour_V1(role).TextColour)
                                                    roleFill = Color.FromArgb(siteFiles.Site_Role_Colour_V1(role).FillColour)
                                                    roleStyle.BackColor = clsSkin2.AdjustColor(roleFill, 0.4)
                                                    If hrModule.ISColorDark(ColorTranslator.ToHtml(roleStyle.BackColor)) Then
                                                        roleStyle.ForeColor = Color.White
                                                    End If
                                                    roleStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                                                    roleStyle = Nothing
                                                End If

                                                ' A heading call is made only while the tracker
                                                ' still holds its initial text, which means only for
                                                ' the first split, and only if its department is not
                                                ' empty. For example, splits X/R1 and X/R2 give a
                                                ' department heading, a role heading and two time
                                                ' rows. Blanking a repeated value does not affect
                                                ' the time row, which passes Nothing for both
                                                ' department and role.
                                                If prevDept = dept Then
                                                    dept = ""
                                                ElseIf prevDept = StringResources2.StringTable.GetMessageText(16318) And dept <> "" Then
                                                    AddRow(siteCode, siteFiles.SiteName(), staffName, staffCode, weekStart, dept, Nothing, dateText, Nothing, Nothing, splits(splitNo))
                                                End If

                                                If prevRole = role Then
                                                    role = ""
                                                ElseIf prevRole = StringResources2.StringTable.GetMessageText(16318) And role <> "" Then
                                                    AddRow(siteCode, siteFiles.SiteName(), staffName, staffCode, weekStart, Nothing, role, dateText, Nothing, Nothing, splits(splitNo))
                                                End If

                                                ' Every included split gets a time row with its own
                                                ' start and end, whether or not a heading was added.
                                                AddRow(siteCode, siteFiles.SiteName(), staffName, staffCode, weekStart, Nothing, Nothing, dateText, splits(splitNo).StartTime, splits(splitNo).EndTime, splits(splitNo))

                                                ' The trackers are taken from the split itself,
                                                ' because the local department and role may have
                                                ' been blanked above.
                                                prevDept = splits(splitNo).Department
                                                prevRole = splits(splitNo).Role
                                            Next
                                        End If
                                        currentShift = Nothing
                                    End If
                                End If
                            Next
                        End If
                    Next
                Next
            End If

            ' The unlock runs once per site, whether or not the account loaded.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, userName, True, False)
        Next

        _comodLockForm.ForceReEnableControls(Nothing)

        sortOrder = StringResources2.StringTable.GetMessageText(578884)
        ' The empty filter selects all rows in the given sort order. CopyToDataTable throws on an
        ' empty set, so with no rows the unsorted table is kept.
        sortedRows = _rosterTable.Select("", sortOrder)
        If sortedRows.Length > 0 Then
            _rosterTable = sortedRows.CopyToDataTable()
        End If

        GridActions.ResetCols()
        ' Site is the outer group and starts a new page. Week is grouped inside it without a page
        ' break and shown with its own date format.
        Dim siteColumn As clGRidActions.ClColumnProperties = GridActions.addColumn(StringResources2.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        SetPageBreak(siteColumn, True)
        siteColumn.GroupBy = True

        Dim weekColumn As clGRidActions.ClColumnProperties = GridActions.addColumn(StringResources2.StringTable.GetMessageText(578574), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        SetPageBreak(weekColumn, False)
        weekColumn.GroupBy = True
        SetColumnFormat(weekColumn, StringResources2.StringTable.GetMessageText(217818))

        ' These two columns are marked private.
        SetIsPrivate(GridActions.addColumn(StringResources2.StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)
        SetIsPrivate(GridActions.addColumn(StringResources2.StringTable.GetMessageText(67442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)

        lastLabel = _dateLabels.Count - 1
        ' Each date label plus a suffix names a possible column. The data type and format are set
        ' only on columns the grid actually has.
        For labelIndex = 0 To lastLabel
            columnName = _dateLabels(labelIndex) & StringResources2.StringTable.GetMessageText(571314)
            colIndex = ReportGrid.Cols.IndexOf(columnName)
            If colIndex >= 0 Then
                columnName = ReportGrid.Cols(colIndex).Name
                ReportGrid.Cols(colIndex).DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777375))
                ReportGrid.Cols(colIndex).Format = StringResources2.StringTable.GetMessageText(17134)
            End If
        Next

        ' Groups and the filter row are switched on only now, after all rows and columns exist.
        GridActions.ShowGrandTotal = True
        SetShowGroups(_ReportGroup, True)
        SetFilterRow(_ReportGroup, True)
        TitleValuesChanged(Nothing, Nothing)

        ' The cloned settings and access replace whatever the per-site loading left in
        ' _comodFiles, so the values that were in place before the report ran are restored.
        CompilerShims.RosterHelpers.UnlockForm(Nothing, userName, True, False)
        _comodFiles.GarviDex = lochSettings
        _comodFiles.Access = access
        Return _rosterTable
    End Function

End Class
End Namespace
