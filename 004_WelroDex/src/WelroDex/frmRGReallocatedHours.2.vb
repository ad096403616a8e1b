' Builds the table behind a report of hours and pay that move between sites over a 14-day period
' ending on the selected timesheet end date. A first pass over the selected sites collects the
' distinct pay column names from each site's first timesheet, so the table and grid get one hours
' column and one dollars column per pay column. A second pass walks every shift of each site's
' first timesheet. It adds rows for staff whose first listed site differs from the site they
' worked at, and for splits marked as reallocated from another site. The shared settings are
' swapped for freshly built ones during the work and restored in a Finally block.
Imports System.Data.OleDb
Imports System.Web
Imports C1.Win.C1Report
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem
Imports WelroDex.TimesheetUtilsv2_0._Split.modAPISplit
Imports WelroDex.Cloud.Session.modSession

Namespace WelroDex
Partial Public Class frmRGReallocatedHours
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Returns _reportTable after it has been filled through MakeDataTable and AddRow. The column
    ''' pass must finish before MakeDataTable runs, because the table layout depends on
    ''' _columnNames.
    ''' </summary>
    Public Function GetData3() As System.Data.DataTable

        Dim dteStart As Date
        Dim dteEnd As Date
        Dim strLoggedInUser As String = ""
        Dim tmpGarviDexSettings As clGarviDexSettings
        Dim dteStartRow As Date
        Dim dteEndRow As Date

        Dim staff As StaffListItem

        Dim siteDictionary As SortedList(Of String, clGarviDexSettings.clSite)
        Dim intSelectedSiteCount As Integer

        Dim iCounter As Integer

        Dim strSiteCode As String
        Dim iSiteIndex As Integer
        Dim t As Integer
        Dim strSiteName As String

        Dim Ltimesheet As List(Of Timesheet)
        Dim iPayCol As Integer
        Dim strPayColName As String

        Dim strDestSiteCode As String
        Dim iDestSiteIndex As Integer
        Dim lstSiteTimesheets As List(Of Timesheet)
        Dim strSiteFullName As String
        Dim siteAward As CustomisedAward

        Dim tS_2 As Timesheet
        Dim custom1 As CustomisedAward
        Dim lstStaff As List(Of StaffListItem)
        Dim dteDay As Date
        Dim dteTsStart As Date
        Dim iDay As Integer
        Dim iShift As Integer
        Dim s_2 As Timesheet.Shift

        Dim strFromSiteCode As String
        Dim objHomeSite As Object
        Dim iHomeSiteIndex As Integer
        Dim strHomeSiteName As String
        Dim addSite As Boolean
        Dim strSiteEntity As String
        Dim strHomeEntity As String

        ' Clears the column list and site file cache first, so a rerun with a different site
        ' selection starts from nothing.
        _columnNames.Clear()
        ClearSiteFilesCache(_siteFiles)

        ' The picker value is formatted to text and parsed back to a Date. Going back 13 days
        ' gives a 14-day inclusive range: an end date on the 14th gives a start on the 1st.
        dteEnd = CDate(CStr(FormatValue(GetPickerValue(_siteListSelection.dtTsEndDate), LookupText(17108))))
        dteStart = dteEnd.AddDays(-13)
        dteStart.AddDays(7)

        Dim newSettings As clGarviDexSettings = CompilerShims.RosterHelpers.BuildSiteSettings()
        ' Read before the settings swap below, so it reflects the settings as they were.
        Dim fortnightly = _comodFiles.GarviDex.FortnightlyTimesheet
        strLoggedInUser = Username
        ' A clone of the current settings is kept before they are replaced, so the Finally block
        ' can put them back even if building the report throws. Site lookups in both passes search
        ' this clone.
        tmpGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        _comodFiles.GarviDex = newSettings
        Try

            dteStartRow = dteStart
            dteEndRow = dteEnd

            ' The selected sites come back keyed by site code. Both loops read codes by position,
            ' so they rely on the count matching the number of keys.
            siteDictionary = _siteListSelection.SelectedSitesList(False)
            intSelectedSiteCount = _siteListSelection.SelectedSitesListCount(False)

            'COLLECT THE PAY COLUMNS OF ALL SELECTED SITES
            For t = 0 To intSelectedSiteCount - 1
                ShowProgress(t, intSelectedSiteCount, CStr(LookupText(576818)))
                strSiteCode = siteDictionary.Keys(t)

                ' A selected site that cannot be found in the saved settings is skipped and
                ' contributes no pay columns.
                iSiteIndex = FindSiteIndex(tmpGarviDexSettings.Sites, strSiteCode)

                If iSiteIndex < 0 Then
                    Continue For
                End If

                strSiteName = _comodFiles.GarviDex.Sites(iSiteIndex).SiteName

                Dim _clsSiteFiles As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, strSiteName, _comodFiles.GarviDex, _comodFiles.Access)

                ' Loads the site's staff list before its timesheets are read for the date range.
                GetSiteStaffList(_clsSiteFiles)

                Ltimesheet = _clsSiteFiles.Site_ListOfTimeSheets(Me, dteStartRow, dteEndRow, False, False, False)

                Dim strSiteName1 As String = _comodFiles.GarviDex.Sites(iSiteIndex).FullSiteName

                ' Only the first timesheet's pay groups are read, and a site with no timesheets
                ' adds no columns. Names are kept in first-seen order with duplicates dropped. For
                ' example, site A with Ordinary and Overtime followed by site B with Ordinary and
                ' Leave yields Ordinary, Overtime, Leave.
                If Ltimesheet.Count > 0 Then
                    For iPayCol = 0 To GetColumnCount(Ltimesheet(0).PayGroups.Columns) - 1
                        strPayColName = Ltimesheet(0).PayGroups.Columns(iPayCol).Name
                        If Not _columnNames.Contains(strPayColName) Then
                            _columnNames.Add(strPayColName)
                        End If
                    Next
                End If
            Next

            ' The table can only be built now that every pay column name is known.
            MakeDataTable()
            SetRowsFixed(ReportGrid.Rows, 2)

            Dim _groups As New List(Of String)

            'ENTER SHIFT LOOPs
            For iCounter = 0 To intSelectedSiteCount - 1
                ShowProgress(iCounter, intSelectedSiteCount, CStr(LookupText(576872)))
                strDestSiteCode = siteDictionary.Keys(iCounter)

                iDestSiteIndex = FindSiteIndex(tmpGarviDexSettings.Sites, strDestSiteCode)

                If iDestSiteIndex < 0 Then
                    Continue For
                End If

                ' For each destination site, loads its staff list, its timesheets for the same
                ' range and its customised award. The award feeds the fixed-rate dollar
                ' calculation below.
                Dim siteFiles As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, strDestSiteCode, _comodFiles.GarviDex, _comodFiles.Access)
                siteFiles.Site_Stafflist()
                lstSiteTimesheets = siteFiles.Site_ListOfTimeSheets(Me, dteStartRow, dteEndRow, False, False, False)
                siteAward = CType(GetSiteCustomisedAward(siteFiles, Me), CustomisedAward)

                strSiteFullName = _comodFiles.GarviDex.Sites(iDestSiteIndex).FullSiteName

                ' As in the first pass, only the first timesheet is processed, so a site without
                ' timesheets adds no rows.
                If lstSiteTimesheets.Count > 0 Then
                    tS_2 = lstSiteTimesheets(0)
                    custom1 = CType(UseCustomisedAward(tS_2, siteAward), CustomisedAward)
                    lstStaff = tS_2.Staff

                    Dim context As New ReallocationContext()

                    dteDay = GetTimesheetStartDate(tS_2)

                    For iDay = 0 To tS_2.Days.Count - 1
                        dteTsStart = GetTimesheetStartDate(tS_2)
                        ' Each day's date is the timesheet start plus the day index. That date is
                        ' then used to look up the day's shift list.
                        dteDay = dteTsStart.AddDays(iDay)

                        For iShift = 0 To CType(GetDayEntry(tS_2.Days, dteDay), Timesheet.Day).Shifts.Count - 1
                            s_2 = CType(GetDayEntry(tS_2.Days, dteDay), Timesheet.Day).Shifts(iShift)
                            ' Resolves the shift's staff code against the timesheet's staff list.
                            ' The result supplies the home site, name and payroll fields for the
                            ' row.
                            staff = CompilerShims.RosterHelpers.GetOrCreateStaffItem(s_2.StaffCode, lstStaff)

                            'STAFF WORKING AWAY FROM THEIR HOME SITE
                            If GetUniqueItemCount(staff.Sites) > 0 AndAlso IsNotEqual(GetUniqueItem(staff.Sites, 0), strDestSiteCode, False) Then
                                ' Runs when the staff member's first listed site is not this site.
                                ' Here the from code is the site the shift was worked at, and the
                                ' home site is the staff member's first listed site.
                                strFromSiteCode = strDestSiteCode
                                objHomeSite = CopyObjectValue(GetUniqueItem(staff.Sites, 0))

                                Dim lateArgs As Object() = New Object() {objHomeSite}
                                Dim lateCopyBack As Boolean() = New Boolean() {True}
                                ' A late-bound call on the settings' site list, with the member
                                ' name taken from the string table, looks up the home site. The
                                ' copy-back flag lets the argument be replaced by reference.
                                Dim lateResult As Object = LateGetValue(_comodFiles.GarviDex.Sites, Nothing, LookupText(16690), lateArgs, Nothing, Nothing, lateCopyBack)
                                If lateCopyBack(0) Then
                                    objHomeSite = CopyObjectValue(lateArgs(0))
                                End If
                                ' A negative index means the home site is not in the current
                                ' settings. The raw home code is then used as its display name.
                                iHomeSiteIndex = CInt(lateResult)

                                If iHomeSiteIndex >= 0 Then
                                    strHomeSiteName = _comodFiles.GarviDex.Sites(iHomeSiteIndex).FullSiteName
                                Else
                                    strHomeSiteName = CStr(ToStringValue(objHomeSite))
                                End If
                                addSite = True

                                ' For TABS payroll, a shift worked at a site sharing the same
                                ' non-empty entity as the home site is not reported. Entities E1
                                ' and E1 suppress the rows; an empty entity for this site never
                                ' suppresses them.
                                If _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                                    strSiteEntity = _comodFiles.GlobalSettings.GetTABSEntity(strDestSiteCode, "")
                                    strHomeEntity = _comodFiles.GlobalSettings.GetTABSEntity(CStr(GetUniqueItem(staff.Sites, 0)), "")
                                    If CompareStrings(strSiteEntity, "", False) <> 0 AndAlso CompareStrings(strSiteEntity, strHomeEntity, False) = 0 Then
                                        addSite = False
                                    End If
                                End If

                                If addSite Then
                                    ' Each split is broken out per timesheet column key, and the
                                    ' key indexes the timesheet's pay group columns for the name
                                    ' and flags.
                                    For Each oSplit As Timesheet.Split In s_2.Splits
                                        If oSplit.TSColumns.Count > 0 Then
                                            For iCol As Integer = 0 To GetColumnDictionaryCount(oSplit.TSColumns) - 1
                                                Dim iColKey As Integer = oSplit.TSColumns.Keys(iCol)
                                                Dim strColName As String = tS_2.PayGroups.Columns(iColKey).Name
                                                Dim spans = oSplit.TSColumns(iColKey).Spans
                                                ' Minutes become hours, so 450 becomes 7.5. The
                                                ' stored amount is cents times 1000, so dividing by
                                                ' 100000 gives dollars: 1234500 becomes 12.345.
                                                Dim sngHours As Single = GetColMinutes(oSplit, iColKey, 0) / 60
                                                Dim sngDollars As Single = CSng(oSplit.TSColumns(iColKey).BeforeBonusCentsTimes1000 / 100000)
                                                Dim department = oSplit.Department

                                                ' Zeroing here happens before the fixed-rate step,
                                                ' so a column with a non-negative fixed rate still
                                                ' gets a computed amount.
                                                If tS_2.PayGroups.Columns(iColKey).ExclFromHrsPaid Then
                                                    sngDollars = 0
                                                End If

                                                Dim inclInHrsTot = tS_2.PayGroups.Columns(iColKey).InclInHrsTot
                                                Dim isDollars = tS_2.PayGroups.Columns(iColKey).IsDollars

                                                Dim sngRate As Single = GetFixedRate(tS_2.PayGroups.Columns(iColKey), custom1)
                                                ' A negative rate leaves the stored amount.
                                                ' Otherwise dollars are recomputed as multiplier
                                                ' times rate times hours: 1.5 × 30 × 7.5 gives
                                                ' 337.5.
                                                If Not (sngRate < 0) Then
                                                    sngDollars = GetColumnRateMultiplier(tS_2.PayGroups.Columns(iColKey), custom1) * sngRate * sngHours
                                                End If

                                                ' No row is added for columns flagged NotToPayroll,
                                                ' or when both hours and dollars are zero.
                                                Dim bInclude As Boolean = True
                                                If tS_2.PayGroups.Columns(iColKey).NotToPayroll Then
                                                    bInclude = False
                                                End If
                                                If sngHours = 0 AndAlso sngDollars = 0 Then
                                                    bInclude = False
                                                End If

                                                Dim strFullName As String = FullName(strDestSiteCode, staff, False, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
                                                Dim externalPayrollCode = staff.ExternalPayrollCode

                                                If bInclude Then
                                                    ' The first code and name pair is the site worked
                                                    ' at, and the second is the home site. Every row
                                                    ' carries the period start date, not the shift date.
                                                    AddRow(strFromSiteCode, CStr(ToStringValue(objHomeSite)), strSiteFullName, strHomeSiteName, CStr(GetStaffCode(staff)), strFullName, staff.PayGroup, staff.Code, strFullName, CStr(LookupText(576908)), strColName, dteStart, sngHours, sngDollars)
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            End If

                            'HOURS REALLOCATED FROM ANOTHER SITE
                            For Each oSplit As Timesheet.Split In s_2.Splits
                                ' Checked for every shift regardless of the block above, so one
                                ' shift can produce rows in both. A split qualifies only if it has
                                ' columns and names a source site other than this one.
                                If GetColumnDictionaryCount(oSplit.TSColumns) > 0 And oSplit.ReallocatedFrom <> "" And oSplit.ReallocatedFrom <> strDestSiteCode Then
                                    For iCol As Integer = 0 To GetColumnDictionaryCount(oSplit.TSColumns) - 1
                                        Dim iColKey As Integer = oSplit.TSColumns.Keys(iCol)
                                        Dim strColName As String = tS_2.PayGroups.Columns(iColKey).Name
                                        Dim spans = oSplit.TSColumns(iColKey).Spans
                                        Dim sngHours As Single = GetColMinutes(oSplit, iColKey, 0) / 60
                                        Dim sngDollars As Single = CSng(oSplit.TSColumns(iColKey).BeforeBonusCentsTimes1000 / 100000)
                                        Dim department = oSplit.Department

                                        If tS_2.PayGroups.Columns(iColKey).ExclFromHrsPaid Then
                                            sngDollars = 0
                                        End If

                                        Dim inclInHrsTot = tS_2.PayGroups.Columns(iColKey).InclInHrsTot
                                        Dim isDollars = tS_2.PayGroups.Columns(iColKey).IsDollars

                                        ' Same hours, dollars, rate and inclusion rules as the
                                        ' away-from-home block.
                                        Dim sngRate As Single = GetColumnFixedRate(tS_2.PayGroups.Columns(iColKey), custom1)
                                        If sngRate >= 0 Then
                                            sngDollars = GetColumnRateMultiplier(tS_2.PayGroups.Columns(iColKey), custom1) * sngRate * sngHours
                                        End If

                                        Dim bInclude As Boolean = True
                                        If tS_2.PayGroups.Columns(iColKey).NotToPayroll Then
                                            bInclude = False
                                        End If
                                        If sngHours = 0 AndAlso sngDollars = 0 Then
                                            bInclude = False
                                        End If

                                        Dim strFromSiteName As String
                                        ' The source site's display name comes from the page index
                                        ' when that code is present; otherwise the raw code is
                                        ' shown.
                                        If CompilerShims.RosterHelpers.PageIndexes.ContainsKey(oSplit.ReallocatedFrom) Then
                                            strFromSiteName = CompilerShims.RosterHelpers.PageIndexes(oSplit.ReallocatedFrom).SiteName
                                        Else
                                            strFromSiteName = oSplit.ReallocatedFrom
                                        End If

                                        ' Looks up this site's full name by its code in the
                                        ' current settings.
                                        Dim iThisSiteIndex As Integer = _comodFiles.GarviDex.Sites.IndexOf(strDestSiteCode)
                                        Dim strThisSiteName As String = _comodFiles.GarviDex.Sites(iThisSiteIndex).FullSiteName
                                        Dim strFullName As String = FullName(strDestSiteCode, staff, False, False, _comodMain.UsingXero(False), IsPayrollMode(), False, False, False, False)
                                        Dim externalPayrollCode = staff.ExternalPayrollCode

                                        If bInclude Then
                                            ' Here the first pair is the split's source site and
                                            ' the second is this site, with a different row label
                                            ' from the away-from-home rows.
                                            AddRow(oSplit.ReallocatedFrom, strDestSiteCode, strFromSiteName, strThisSiteName, CStr(GetStaffCode(staff)), strFullName, staff.PayGroup, staff.Code, strFullName, CStr(LookupText(576948)), strColName, dteStart, sngHours, sngDollars)
                                        End If
                                    Next
                                End If
                            Next
                        Next
                    Next
                End If
            Next

            'REPORT COLUMNS
            GridActions.addColumn(CStr(LookupText(576670)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
            ' The first two report columns are set to group rows.
            SetColumnGroupBy(GridActions.addColumn(CStr(LookupText(178582)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)
            GridActions.addColumn(StringTable.StringTable.GetMessageText(576688), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ' Format strings from the string table are applied to the date and value columns.
            SetColumnFormat(GridActions.addColumn(StringTable.StringTable.GetMessageText(247246), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), StringTable.StringTable.GetMessageText(31406))
            SetColumnFormat(GridActions.addColumn(CStr(LookupText(571290)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), StringTable.StringTable.GetMessageText(552036))

            ' Adds an hours column and a dollars column for each collected pay column, in the same
            ' order as _columnNames. Both are totalled.
            For Each strColumn As String In _columnNames
                Dim strHoursCol As String = CStr(ConcatStrings(strColumn, LookupText(571314)))
                Dim strDollarsCol As String = strColumn & CStr(LookupText(576542))

                Dim colHours As clGRidActions.ClColumnProperties = GridActions.addColumn(strHoursCol, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                SetColumnFormat(colHours, LookupText(31406))
                SetColumnNumericAction(colHours, clGRidActions.ClColumnProperties.ecolNumericActions.Total)

                Dim colDollars As clGRidActions.ClColumnProperties = GridActions.addColumn(strDollarsCol, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                colDollars.ColumnFormat = StringTable.StringTable.GetMessageText(552036)
                SetColumnNumericAction(colDollars, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
            Next

            ' Trailing columns are marked private.
            SetColumnIsPrivate(GridActions.addColumn(CStr(LookupText(576734)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)
            SetColumnIsPrivate(GridActions.addColumn(CStr(LookupText(576710)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)
            SetColumnIsPrivate(GridActions.addColumn(CStr(LookupText(515264)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)
            SetColumnIsPrivate(GridActions.addColumn(StringTable.StringTable.GetMessageText(576762), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)
            GridActions.addColumn(CStr(LookupText(576792)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

            ' Turns on the grand total, turns off group display and the filter row, and stores "no
            ' customisation" as text.
            GridActions.ShowGrandTotal = True
            SetShowGroups(GetReportGroup(Me), False)
            SetFilterRow(GetReportGroup(Me), False)
            AllowCustomisation = CStr(BoolToString(False))

            ' Uses the user name captured before the settings swap.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, strLoggedInUser, True, False)

        Finally
            ' Restores the original settings whether the report finished or threw, so the
            ' replacement settings never outlive this call.
            _comodFiles.GarviDex = tmpGarviDexSettings
        End Try

        ' The returned table is the form's shared _reportTable, filled by the AddRow calls above.
        Return _reportTable

    End Function

End Class
End Namespace
