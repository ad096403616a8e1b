' Builds the data table for a report of hours and pay amounts moved between sites. The current
' GarviDex settings are cloned, swapped for the site settings built by BuildSiteSettings, and
' restored in the Finally block. A first pass over the selected sites collects pay column names
' from each site's timesheets. Those names shape the table and the grid columns. A second pass
' walks every shift inside the date range and adds rows in two ways: for staff whose first listed
' site is not the current site, and for splits marked as reallocated from another site. Grid
' columns are then defined, with one hours column and one amount column for each collected pay
' column.
Imports C1.C1Zip
Imports C1.C1Pdf
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmRGReallocatedHours
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Returns the _reportTable field, which this method never assigns itself; rows reach it only
    ''' through AddRow after MakeDataTable has run.
    ''' </summary>
    Public Function GetData4() As DataTable
        Dim lUsername As String
        Dim lGarviDexSettings As clGarviDexSettings
        Dim lSiteSettings As clGarviDexSettings
        Dim lDate As Date
        Dim lStartDate As Date
        Dim lEndDate As Date
        Dim siteList As System.Collections.Generic.SortedList(Of String, clGarviDexSettings.clSite)
        Dim lSiteCount As Integer
        Dim lColumnSiteIndex As Integer
        Dim lColumnSiteName As String
        Dim lColumnSettingsIndex As Integer
        Dim dSite As String
        Dim lSiteFiles As clsSiteFiles
        Dim lSiteTimesheets As System.Collections.Generic.List(Of ObsaTo.Core.Timesheet)
        Dim lColIndex As Integer
        Dim lColumnName As String
        Dim lColumnList As System.Collections.Generic.List(Of String)
        Dim lSiteIndex As Integer
        Dim lSiteName As String
        Dim lSettingsIndex As Integer
        Dim lAwardBasedPayRates As ObsaTo.Core.CustomisedAward
        Dim lTimesheets As System.Collections.Generic.List(Of ObsaTo.Core.Timesheet)
        Dim lFromSiteName As String
        Dim lTimesheetIndex As Integer
        Dim lTimesheet As ObsaTo.Core.Timesheet
        Dim lAward As ObsaTo.Core.CustomisedAward
        Dim lList As System.Collections.Generic.List(Of ObsaTo.Core.StaffListItem)
        Dim lContext As ReallocationContext
        Dim lWorkDate As Date
        Dim lDayIndex As Integer
        Dim lShiftIndex As Integer
        Dim lShift As ObsaTo.Core.Timesheet.Shift
        Dim lStaffItem As ObsaTo.Core.StaffListItem
        Dim lFromSite As String
        Dim lToSite As Object
        Dim lToSiteIndex As Integer
        Dim lToSiteName As String
        Dim lAdd As Boolean
        Dim lFromEntity As String
        Dim lToEntity As String

        ' Both collections are emptied so that a repeated run starts clean. _columnNames is
        ' rebuilt below, and it alone decides which hours and amount columns the table and grid
        ' get.
        _columnNames.Clear()
        _siteFiles.Clear()

        ' Sites are located with IndexOf on the saved clone but read from the swapped-in object,
        ' so both must list the sites in the same order for the indexes to line up.
        lSiteSettings = CompilerShims.RosterHelpers.BuildSiteSettings()
        Dim lFortnightly = _comodFiles.GarviDex.FortnightlyTimesheet
        ' The username is read before the Try block so that the Finally block can still pass it to
        ' UnlockForm if anything below throws.
        lUsername = Cloud.Session.modSession.Username
        ' The clone keeps the caller's settings, so the Finally block can put them back after the
        ' swap on the next line.
        lGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        _comodFiles.GarviDex = lSiteSettings
        Try

            lDate = GetPickerValue(GetStartPicker(_dateRangeSelection))
            ' Each picker value is formatted with a pattern from the string table and parsed back
            ' with CDate, so the start and end keep only what that pattern keeps. The day filter
            ' in the second pass compares against these two values.
            lStartDate = CDate(lDate.ToString(StringResources2.StringTable.GetMessageText(17108)))
            lDate = GetPickerValue(GetEndPicker(_dateRangeSelection))
            lEndDate = CDate(lDate.ToString(StringResources2.StringTable.GetMessageText(17108)))
            ' The sorted list is read by position through Keys, so both loops depend on lSiteCount
            ' not exceeding the number of keys.
            siteList = _siteListSelection.SelectedSitesList(False)
            lSiteCount = _siteListSelection(False)

            ' The first pass only gathers pay column names, because the table and grid need the
            ' full column set before any row is added.
            For lColumnSiteIndex = 0 To lSiteCount - 1
                ShowProgress(lColumnSiteIndex, lSiteCount, LookupText(576818))
                lColumnSiteName = siteList.Keys(lColumnSiteIndex)
                ' A site missing from the settings gives -1 and is skipped, in this pass and in
                ' the second one.
                lColumnSettingsIndex = lGarviDexSettings.Sites.IndexOf(lColumnSiteName)
                If lColumnSettingsIndex >= 0 Then
                    dSite = _comodFiles.GarviDex.Sites(lColumnSettingsIndex).SiteName
                    lSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, dSite, _comodFiles.GarviDex, _comodFiles.Access)
                    lSiteFiles.Site_Stafflist()
                    lSiteTimesheets = lSiteFiles.Site_ListOfTimeSheets(Me, lStartDate, lEndDate, False, False, False)
                    Dim lFullSiteName As String = _comodFiles.GarviDex.Sites(lColumnSettingsIndex).FullSiteName
                    ' Only the first timesheet of each site is read for columns. Names are kept in
                    ' first-seen order without duplicates: a site with Ordinary and Overtime
                    ' followed by a site with Ordinary and Leave gives Ordinary, Overtime, Leave.
                    If lSiteTimesheets.Count > 0 Then
                        For lColIndex = 0 To lSiteTimesheets(0).PayGroups.Columns.Count - 1
                            lColumnName = lSiteTimesheets(0).PayGroups.Columns(lColIndex).Name
                            If Not _columnNames.Contains(lColumnName) Then
                                _columnNames.Add(lColumnName)
                            End If
                        Next
                    End If
                End If
            Next 'lColumnSiteIndex

            ' The table is built only now, after _columnNames is complete, and the grid keeps two
            ' fixed rows.
            MakeDataTable()
            SetFixedRows(GetRows(ReportGrid), 2)
            lColumnList = New System.Collections.Generic.List(Of String)

            ' The second pass produces the rows. Each selected site is loaded again, this time
            ' with its customised award, and all its timesheets in the range are walked.
            For lSiteIndex = 0 To lSiteCount - 1
                ShowProgress(lSiteIndex, lSiteCount, StringResources2.StringTable.GetMessageText(576872))
                lSiteName = siteList.Keys(lSiteIndex)
                lSettingsIndex = lGarviDexSettings.Sites.IndexOf(lSiteName)
                If lSettingsIndex >= 0 Then
                    ' Here the site files are requested with the sorted-list key itself, while the
                    ' first pass used the SiteName stored in the settings.
                    lSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, lSiteName, _comodFiles.GarviDex, _comodFiles.Access)
                    lSiteFiles.Site_Stafflist()
                    lAwardBasedPayRates = lSiteFiles.Site_CustomisedAward(Me)
                    lTimesheets = lSiteFiles.Site_ListOfTimeSheets(Me, lStartDate, lEndDate, False, False, False)
                    lFromSiteName = _comodFiles.GarviDex.Sites(lSettingsIndex).FullSiteName

                    If lTimesheets.Count > 0 Then
                        For lTimesheetIndex = 0 To lTimesheets.Count - 1
                            lTimesheet = lTimesheets(lTimesheetIndex)
                            ' UseCustomisedAward picks the award for this timesheet from the
                            ' site's award. That award then feeds both the fixed-rate lookup and
                            ' the rate multiplier below.
                            lAward = UseCustomisedAward(lTimesheet, lAwardBasedPayRates)
                            lList = lTimesheet.Staff
                            lContext = New ReallocationContext()
                            lWorkDate = GetTimesheetStartDate(lTimesheet)

                            For lDayIndex = 0 To lTimesheet.Days.Count - 1
                                lDate = GetTimesheetStartDate(lTimesheet)
                                ' Day n of a timesheet is its start date plus n days. A 14-day
                                ' timesheet starting on day S, with a range of S+7 to S+9,
                                ' processes only indexes 7 to 9. Days is then looked up by that
                                ' date, not by the index.
                                lWorkDate = lDate.AddDays(lDayIndex)
                                If lWorkDate >= lStartDate AndAlso lWorkDate <= lEndDate Then
                                    For lShiftIndex = 0 To lTimesheet.Days(lWorkDate).Shifts.Count - 1
                                        lShift = lTimesheet.Days(lWorkDate).Shifts(lShiftIndex)

                                        'Get the staff for the shift...
                                        lStaffItem = CompilerShims.RosterHelpers.GetOrCreateStaffItem(lShift.StaffCode, lList)

                                        ' Staff with no sites listed add no row in this block. A
                                        ' first site that differs from the one being read gives a
                                        ' row from this site to that one.
                                        If lStaffItem.Sites.Count > 0 Then
                                            If lStaffItem.Sites(0) <> lSiteName Then
                                                lFromSite = lSiteName
                                                lToSite = lStaffItem.Sites(0)
                                                ' The index of the target site comes from a
                                                ' late-bound call to the method on Sites named by
                                                ' string-table entry 16690. When it returns -1, the
                                                ' raw site value is used as the display name.
                                                lToSiteIndex = CInt(CallByName(_comodFiles.GarviDex.Sites, LookupText(16690), CallType.Method, lToSite))
                                                lToSiteName = If(lToSiteIndex >= 0, _comodFiles.GarviDex.Sites(lToSiteIndex).FullSiteName, CStr(lToSite))
                                                lAdd = True

                                                ' Under the TABS payroll format, the row is dropped
                                                ' when both sites map to the same non-empty entity.
                                                ' An empty entity never drops a row.
                                                If _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                                                    lFromEntity = _comodFiles.GlobalSettings.GetTABSEntity(lSiteName, "")
                                                    lToEntity = _comodFiles.GlobalSettings.GetTABSEntity(CStr(lStaffItem.Sites(0)), "")
                                                    If lFromEntity <> "" AndAlso lFromEntity = lToEntity Then
                                                        lAdd = False
                                                    End If
                                                End If

                                                If lAdd Then
                                                    For Each lSplit As ObsaTo.Core.Timesheet.Split In lShift.Splits
                                                        If lSplit.TSColumns.Count > 0 Then
                                                            For lColumnIndex As Integer = 0 To lSplit.TSColumns.Count - 1
                                                                Dim lColumnKey As Integer = lSplit.TSColumns.Keys(lColumnIndex)
                                                                Dim lPayColumnName As String = lTimesheet.PayGroups.Columns(lColumnKey).Name
                                                                Dim lSpans = lSplit.TSColumns(lColumnKey).Spans
                                                                ' Hours are minutes divided by 60, so 90 minutes
                                                                ' gives 1.5. The amount divides
                                                                ' BeforeBonusCentsTimes1000 by 100000, so 2550000
                                                                ' gives 25.5.
                                                                Dim lHours As Single = TimesheetUtilsv2_0._Split.modAPISplit.GetColMinutes(lSplit, lColumnKey, 0) / 60
                                                                Dim lAmount As Single = lSplit.TSColumns(lColumnKey).BeforeBonusCentsTimes1000 / 100000
                                                                Dim lDepartment = lSplit.Department
                                                                ' Zeroing here is not final, because a non-negative
                                                                ' fixed rate on the next lines replaces the amount
                                                                ' regardless of this flag.
                                                                If lTimesheet.PayGroups.Columns(lColumnKey).ExclFromHrsPaid Then
                                                                    lAmount = 0
                                                                End If
                                                                Dim lInclInHrsTot = lTimesheet.PayGroups.Columns(lColumnKey).InclInHrsTot
                                                                Dim lIsDollars = lTimesheet.PayGroups.Columns(lColumnKey).IsDollars
                                                                Dim lFixedRate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(lTimesheet.PayGroups.Columns(lColumnKey), lAward)
                                                                If Not (lFixedRate < 0) Then
                                                                    ' The amount is the multiplier times the rate times
                                                                    ' the hours. A multiplier of 1.5, a rate of 30 and 2
                                                                    ' hours give 90.
                                                                    lAmount = GetPayRateMultiplier(lTimesheet.PayGroups.Columns(lColumnKey), lAward) * lFixedRate * lHours
                                                                End If
                                                                Dim lInclude As Boolean = True
                                                                If lTimesheet.PayGroups.Columns(lColumnKey).NotToPayroll Then
                                                                    lInclude = False
                                                                End If
                                                                ' Columns marked NotToPayroll, and entries where
                                                                ' both hours and amount are zero, produce no row.
                                                                If lHours = 0 AndAlso lAmount = 0 Then
                                                                    lInclude = False
                                                                End If
                                                                Dim lFullName As String = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(lSiteName, lStaffItem, False, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
                                                                Dim lPayrollCode = lStaffItem.ExternalPayrollCode
                                                                If lInclude Then
                                                                    ' The staff code and full name are passed twice. The
                                                                    ' date is the timesheet's start date, not the work
                                                                    ' date, so every day of one timesheet reports under
                                                                    ' the same date.
                                                                    AddRow(lFromSite, CStr(lToSite), lFromSiteName, lToSiteName, GetStaffCode(lStaffItem), lFullName, lStaffItem.PayGroup, GetStaffCode(lStaffItem), lFullName, LookupText(576908), lPayColumnName, GetTimesheetStartDate(lTimesheet), lHours, lAmount)
                                                                End If
                                                            Next
                                                        End If
                                                    Next 'lSplit
                                                End If
                                            End If
                                        End If

                                        ' This block runs for every shift whether or not the block
                                        ' above added rows, so one split can produce both kinds of
                                        ' row.
                                        For Each lSplit As ObsaTo.Core.Timesheet.Split In lShift.Splits
                                            ' Only splits that carry a ReallocatedFrom value other
                                            ' than the current site qualify, and their row runs
                                            ' from that site to the current one.
                                            If lSplit.TSColumns.Count > 0 And lSplit.ReallocatedFrom <> "" And lSplit.ReallocatedFrom <> lSiteName Then
                                                For lColumnIndex As Integer = 0 To lSplit.TSColumns.Count - 1
                                                    Dim lColumnKey As Integer = lSplit.TSColumns.Keys(lColumnIndex)
                                                    Dim lPayColumnName As String = lTimesheet.PayGroups.Columns(lColumnKey).Name
                                                    Dim lSpans = lSplit.TSColumns(lColumnKey).Spans
                                                    Dim lHours As Single = TimesheetUtilsv2_0._Split.modAPISplit.GetColMinutes(lSplit, lColumnKey, 0) / 60
                                                    Dim lAmount As Single = lSplit.TSColumns(lColumnKey).BeforeBonusCentsTimes1000 / 100000
                                                    Dim lDepartment = lSplit.Department
                                                    If lTimesheet.PayGroups.Columns(lColumnKey).ExclFromHrsPaid Then
                                                        lAmount = 0
                                                    End If
                                                    Dim lInclInHrsTot = lTimesheet.PayGroups.Columns(lColumnKey).InclInHrsTot
                                                    Dim lIsDollars = lTimesheet.PayGroups.Columns(lColumnKey).IsDollars
                                                    Dim lFixedRate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(lTimesheet.PayGroups.Columns(lColumnKey), lAward)
                                                    ' This uses the same fixed-rate rule as the first
                                                    ' block: a non-negative rate replaces the stored
                                                    ' amount with the multiplier times the rate times
                                                    ' the hours.
                                                    If lFixedRate >= 0 Then
                                                        lAmount = GetPayRateMultiplier(lTimesheet.PayGroups.Columns(lColumnKey), lAward) * lFixedRate * lHours
                                                    End If
                                                    Dim lInclude As Boolean = True
                                                    If lTimesheet.PayGroups.Columns(lColumnKey).NotToPayroll Then
                                                        lInclude = False
                                                    End If
                                                    If lHours = 0 AndAlso lAmount = 0 Then
                                                        lInclude = False
                                                    End If
                                                    Dim lReallocatedFromName As String
                                                    ' The display name of the source site comes from
                                                    ' PageIndexes when the key is present. Otherwise the
                                                    ' raw ReallocatedFrom value is shown.
                                                    If CompilerShims.RosterHelpers.PageIndexes.ContainsKey(lSplit.ReallocatedFrom) Then
                                                        lReallocatedFromName = CompilerShims.RosterHelpers.PageIndexes(lSplit.ReallocatedFrom).SiteName
                                                    Else
                                                        lReallocatedFromName = lSplit.ReallocatedFrom
                                                    End If
                                                    ' This index is looked up on the swapped-in
                                                    ' settings. The site already passed the IndexOf
                                                    ' check against the clone, which holds only while
                                                    ' both lists agree.
                                                    Dim lSiteIndexInSettings As Integer = _comodFiles.GarviDex.Sites.IndexOf(lSiteName)
                                                    Dim lSiteFullName As String = _comodFiles.GarviDex.Sites(lSiteIndexInSettings).FullSiteName
                                                    Dim lFullName As String = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(lSiteName, lStaffItem, False, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
                                                    Dim lPayrollCode = lStaffItem.ExternalPayrollCode
                                                    If lInclude Then
                                                        AddRow(lSplit.ReallocatedFrom, lSiteName, lReallocatedFromName, lSiteFullName, GetStaffCode(lStaffItem), lFullName, lStaffItem.PayGroup, GetStaffCode(lStaffItem), lFullName, LookupText(576948), lPayColumnName, GetTimesheetStartDate(lTimesheet), lHours, lAmount)
                                                    End If
                                                Next
                                            End If
                                        Next 'lSplit
                                    Next 'lShift
                                End If
                            Next 'lDay
                        Next 'lTimesheet
                    End If
                End If
            Next 'lSiteIndex

            ' These fixed leading columns come first. Only the first two are grouped, and the two
            ' after the plain third column carry formats from the string table.
            GridActions.addColumn(LookupText(576670), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
            GridActions.addColumn(LookupText(178582), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
            GridActions.addColumn(LookupText(576688), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            GridActions.addColumn(LookupText(247246), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = LookupText(31406)
            GridActions.addColumn(LookupText(571290), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringResources2.StringTable.GetMessageText(552036)

            ' Each pay column gets an hours column and an amount column, named by appending
            ' suffixes from the string table. Both are totalled, and they follow the first-seen
            ' order built in the first pass.
            For Each lColumn As String In _columnNames
                Dim lHoursColumn As String = lColumn & LookupText(571314)
                Dim lAmountColumn As String = lColumn & LookupText(576542)
                With GridActions.addColumn(lHoursColumn, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .ColumnFormat = StringResources2.StringTable.GetMessageText(31406)
                    .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                End With
                With GridActions.addColumn(lAmountColumn, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .ColumnFormat = StringResources2.StringTable.GetMessageText(552036)
                    .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                End With
            Next

            ' These trailing columns are added as private.
            GridActions.addColumn(LookupText(576734), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            GridActions.addColumn(StringResources2.StringTable.GetMessageText(576710), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            GridActions.addColumn(LookupText(515264), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            GridActions.addColumn(LookupText(576762), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            GridActions.addColumn(LookupText(576792), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

            ' A grand total is shown, group display and the filter row are turned off, and
            ' AllowCustomisation gets the string form of False.
            GridActions.ShowGrandTotal = True
            SetShowGroups(_ReportGroup, False)
            SetFilterRow(_ReportGroup, False)
            AllowCustomisation = CStr(False)

        Finally
            ' The Finally block unlocks the form and restores the cloned settings even when an
            ' exception is thrown. Without it, GarviDex would stay set to the site-settings object
            ' built at the start.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, lUsername, True, False)
            _comodFiles.GarviDex = lGarviDexSettings
        End Try

        Return _reportTable
    End Function

End Class
End Namespace
