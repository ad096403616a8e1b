' Builds and returns the table behind the leave report and sets up how the grid shows it. Settings
' and access objects are snapshotted at entry and restored at the end. Rows come either from
' deleted leave bookings or, site by site, from leave bookings, rosters or timesheets. When
' consecutive-day grouping is on, the rows are merged into date ranges in a new table that
' replaces _leaveTable. Grid columns are then registered to match the chosen mode, and the final
' table is sorted.
Imports WelroDex.clDateRanges
Imports WelroDex.Cloud.Session
Imports System.Data.SqlClient

Namespace WelroDex
Partial Public Class frmRGLeaveReport
    Inherits frmRGBaseReport

#Region "Report Specific Procedures"

#Region "Procedures and Subs"

    Public Overrides Function GetData() As DataTable
        Dim siteId As String
        Dim userName As String
        Dim savedSettings As clGarviDexSettings
        Dim savedAccess As clAccess
        Dim siteFiles As clsSiteFiles
        Dim groupedTable As DataTable
        Dim workTable As DataTable
        Dim leaveRows As DataRow()
        Dim groupStart As Date
        Dim rowDate As Date
        Dim keyValue1 As String
        Dim keyValue2 As String
        Dim keyValue3 As String
        Dim amountValue As Object
        Dim groupKey As String
        Dim filter As String
        Dim matchRows As DataRow()
        Dim sortedRows As DataRow()
        Dim previousDate As Date
        Dim previousGroupKey As String
        Dim targetRow As DataRow
        Dim selectedStaff As SortedList(Of String, List(Of String))

        ' Runs before any loading, so each site loader below adds to the table it prepares.
        MakeDatatable()
        userName = modSession.Username
        ' These snapshots are taken before the site loop and are used to restore _comodFiles at
        ' the end of the method.
        savedSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        savedAccess = CType(_comodMain.Clone(_comodFiles.Access), clAccess)

        Me.ShowTotalsAtTop = True

        Try
            ' Leave roles are loaded only for the roster and paid-splits sources. Any exception
            ' here is caught and discarded, so the report still runs without them.
            If rdRoster.Checked Or rdPaidSplits.Checked Then
                LoadLeaveRolesForSites()
            End If
        Catch ex As Exception
        End Try

        Try
            'Get the Staff Id's for the selected staff since these need to have additional information
            selectedStaff = _staffSelection.SelectedStaff

            ' Deleted bookings skip the site loop entirely and are fetched once with the
            ' snapshots.
            If rdDeletedLeaveBooking.Checked Then
                GetDeletedLeaveBookings(savedSettings, savedAccess)
            Else
                ' The default property called with False gives the number of selected sites. Each
                ' index is mapped to a site id through the keyed selected-sites list.
                For siteIndex As Integer = 0 To _siteListSelection(False) - 1
                    siteId = _siteListSelection.SelectedSitesList(True).Keys(siteIndex)
                    ShowProgress(siteIndex + 1, _siteListSelection(False), StringTable.GetMessageText(551822))
                    ' A site is read when no staff are selected at all, or when the staff
                    ' selection holds an entry for that site. Other sites still advance the
                    ' progress bar but load nothing.
                    If selectedStaff.Count = 0 OrElse selectedStaff.ContainsKey(siteId) Then
                        ' Site files are loaded for each site in turn from the current settings
                        ' and access objects. The form is unlocked after each site's data has been
                        ' read.
                        siteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, siteId, _comodFiles.GarviDex, _comodFiles.Access)
                        If rdBookedLeave.Checked Then
                            GetDataFromLeaveBookings(siteId, siteFiles)
                        ElseIf rdRoster.Checked Then
                            GetDataFromRosters(siteId, siteFiles)
                        Else
                            GetDataFromTimeSheets(siteId, siteFiles)
                        End If
                        CompilerShims.RosterHelpers.UnlockForm(Nothing, userName, True, False)
                    End If
                Next
            End If

            If chkGroupConsecutiveDays.Checked Then
                ' The grouped table has start and end date columns and an amount column but none
                ' of the per-day columns. For that reason some columns are registered below only
                ' in ungrouped mode.
                groupedTable = New DataTable
                workTable = groupedTable
                workTable.Rows.Clear()
                workTable.Columns.Add(StringTable.GetMessageText(319492))
                workTable.Columns.Add(StringTable.GetMessageText(272256))
                workTable.Columns.Add(StringTable.GetMessageText(44968))
                workTable.Columns.Add(StringTable.GetMessageText(564648))
                workTable.Columns.Add(StringTable.GetMessageText(494546), GetType(Date))
                workTable.Columns.Add(StringTable.GetMessageText(494568), GetType(Date))
                workTable.Columns.Add(StringTable.GetMessageText(247246), GetType(Double))
                workTable.Columns.Add(StringTable.GetMessageText(43298))
                workTable.Columns.Add(StringTable.GetMessageText(67442))
                workTable.Columns.Add(StringTable.GetMessageText(566854), GetType(Date))
                workTable.Columns.Add(StringTable.GetMessageText(567392))
                workTable.Columns.Add(StringTable.GetMessageText(566910))

                ' The merge below needs rows of one key to arrive one after another in date order.
                ' A row whose combined key differs from the previous row's restarts the run at its
                ' own date.
                leaveRows = _leaveTable.Select("", StringTable.GetMessageText(567418))
                ' 1/1/1900 acts as a "no run yet" sentinel, so the first row always starts a run.
                groupStart = #1/1/1900#
                previousDate = #1/1/1900#
                previousGroupKey = ""

                For rowIndex As Integer = 0 To leaveRows.Length - 1
                    rowDate = CDate(leaveRows(rowIndex)(StringTable.GetMessageText(567554)))
                    keyValue2 = CStr(leaveRows(rowIndex)(StringTable.GetMessageText(67442)))
                    keyValue1 = CStr(leaveRows(rowIndex)(StringTable.GetMessageText(43298)))
                    keyValue3 = CStr(leaveRows(rowIndex)(StringTable.GetMessageText(564648)))
                    amountValue = leaveRows(rowIndex)(StringTable.GetMessageText(247246))
                    ' The run key joins only the first two key values. A change in the third value
                    ' alone does not reset previousDate, but the filter below then finds no match,
                    ' so a new range row starts anyway.
                    groupKey = keyValue1 & StringTable.GetMessageText(33444) & keyValue2

                    If groupStart = #1/1/1900# Or previousGroupKey <> groupKey Then
                        groupStart = rowDate
                        previousDate = rowDate
                    End If

                    ' Each value is escaped and single-quoted before it goes into the
                    ' DataTable.Select expression. The date is formatted so it can be compared to
                    ' a stored grouped row.
                    filter = StringTable.GetMessageText(552820) & clsUtils.Squote(clsUtils.EscapeSql(keyValue1))
                    filter = filter & StringTable.GetMessageText(567584) & clsUtils.Squote(clsUtils.EscapeSql(keyValue2))
                    filter = filter & StringTable.GetMessageText(567624) & clsUtils.Squote(clsUtils.EscapeSql(keyValue3))
                    filter = filter & StringTable.GetMessageText(567668) & clsUtils.Squote(Format(previousDate, StringTable.GetMessageText(567706)))
                    matchRows = workTable.Select(filter)

                    Dim hasGap As Boolean = False
                    ' A new range starts when more than one calendar day passes. For example, a
                    ' row on day 5 after day 3 gives DateDiff 2, which opens a new row even if the
                    ' filter matched. Day 4 after day 3 gives 1 and extends the range.
                    hasGap = DateDiff(DateInterval.Day, previousDate, rowDate) > 1

                    ' A new range row copies the descriptive columns from the row that opens it.
                    ' Its start and end dates are both that row's date, and its amount starts at 0
                    ' so the addition below counts the first day too.
                    If matchRows.Length = 0 Or hasGap Then
                        targetRow = workTable.NewRow()
                        targetRow(StringTable.GetMessageText(43298)) = keyValue1
                        targetRow(StringTable.GetMessageText(67442)) = keyValue2
                        targetRow(StringTable.GetMessageText(319492)) = leaveRows(rowIndex)(StringTable.GetMessageText(319492))
                        targetRow(StringTable.GetMessageText(272256)) = leaveRows(rowIndex)(StringTable.GetMessageText(272256))
                        targetRow(StringTable.GetMessageText(44968)) = leaveRows(rowIndex)(StringTable.GetMessageText(44968))
                        targetRow(StringTable.GetMessageText(494546)) = rowDate
                        targetRow(StringTable.GetMessageText(494568)) = rowDate
                        targetRow(StringTable.GetMessageText(564648)) = keyValue3
                        targetRow(StringTable.GetMessageText(247246)) = 0
                        targetRow(StringTable.GetMessageText(567392)) = leaveRows(rowIndex)(StringTable.GetMessageText(567392))
                        targetRow(StringTable.GetMessageText(566910)) = leaveRows(rowIndex)(StringTable.GetMessageText(566910))
                        workTable.Rows.Add(targetRow)
                    Else
                        targetRow = matchRows(0)
                    End If

                    ' The amount is added late-bound to the Double column. The end date moves
                    ' forward to this row, so rows on days 1, 2 and 3 end as one row running from
                    ' day 1 to day 3 with the three amounts summed.
                    targetRow(StringTable.GetMessageText(247246)) += amountValue
                    targetRow(StringTable.GetMessageText(494568)) = rowDate
                    previousDate = rowDate
                    previousGroupKey = groupKey
                Next

                workTable = Nothing
                ' From here on, the grouped table replaces the per-day rows for column setup,
                ' sorting and the return value.
                _leaveTable = groupedTable
            End If

            _comodLockForm.ForceReEnableControls(Nothing)

            ' The first column breaks pages and groups. The second column groups within it.
            With GridActions.addColumn(StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = True
                .PageBreak = True
                .GroupBy = True
            End With

            With GridActions.addColumn(StringTable.GetMessageText(272256), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = True
                .PageBreak = False
                .GroupBy = True
            End With

            If Not chkGroupConsecutiveDays.Checked Then
                ' These two columns exist only in the per-day table, so they are registered only
                ' when grouping is off.
                With GridActions.addColumn(StringTable.GetMessageText(131636), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .Visible = True
                    .ColumnFormat = StringTable.GetMessageText(137286)
                End With

                With GridActions.addColumn(StringTable.GetMessageText(553352), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .Visible = True
                    .ColumnFormat = StringTable.GetMessageText(137286)
                End With
            End If

            ' In grouped mode, the per-day date column is hidden and marked private.
            With GridActions.addColumn(StringTable.GetMessageText(567554), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = Not chkGroupConsecutiveDays.Checked
                .IsPrivate = chkGroupConsecutiveDays.Checked
            End With

            ' These two columns are shown only for booked leave and are private for the other
            ' sources.
            With GridActions.addColumn(StringTable.GetMessageText(566910), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = rdBookedLeave.Checked
                .IsPrivate = Not rdBookedLeave.Checked
            End With

            With GridActions.addColumn(StringTable.GetMessageText(566884), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = rdBookedLeave.Checked
                .IsPrivate = Not rdBookedLeave.Checked
            End With

            ' The key columns are registered but kept private.
            GridActions.addColumn(StringTable.GetMessageText(67442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
            GridActions.addColumn(StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

            ' Only the amount column is totalled, and a grand total is turned on below.
            With GridActions.addColumn(StringTable.GetMessageText(247246), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = True
                .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                .ColumnFormat = StringTable.GetMessageText(496520)
            End With

            If chkGroupConsecutiveDays.Checked Then
                GridActions.addColumn(StringTable.GetMessageText(494546), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringTable.GetMessageText(88970)
                GridActions.addColumn(StringTable.GetMessageText(494568), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringTable.GetMessageText(88970)
            Else
                GridActions.addColumn(StringTable.GetMessageText(566854), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringTable.GetMessageText(88970)
            End If

            GridActions.ShowGrandTotal = True

            If chkGroupConsecutiveDays.Checked Then
                ' Grouped and per-day tables are sorted with different sort expressions.
                sortedRows = _leaveTable.Select("", StringTable.GetMessageText(567732))
            Else
                sortedRows = _leaveTable.Select("", StringTable.GetMessageText(567418))
            End If

            ' CopyToDataTable throws on an empty row array, so an empty result keeps the unsorted
            ' table.
            If sortedRows.Length > 0 Then
                _leaveTable = sortedRows.CopyToDataTable()
            End If

        Catch ex As Exception
            ' Any failure in loading or grouping is passed to the caller. The restore steps below
            ' then do not run.
            Throw ex
        End Try

        ' Fresh clones of the entry snapshots are put back before TitleValuesChanged runs.
        ' Afterwards, GarviDex is pointed at the saved snapshot object itself.
        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(savedSettings)
        _comodFiles.Access = CType(_comodMain.Clone(savedAccess), clAccess)
        TitleValuesChanged(Nothing, Nothing)
        _comodFiles.GarviDex = savedSettings

        Return _leaveTable
    End Function
#End Region

#End Region

End Class
End Namespace
