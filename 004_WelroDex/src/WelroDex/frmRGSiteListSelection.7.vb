' Manages the site list grid on the site-selection form, which shows only sites that belong to the
' chosen timesheet end date, colours and ticks them by processing status, and keeps a
' selected/visible count label. FilterByTSDate works out each accessible site's pay-cycle fit and
' hides rows that do not fit, then passes the settings to LoadStatusLists. HighlightSiteRows
' styles one row as processed, submitted or unsubmitted. Grid, filter and toggle events then
' update the single-row selection, the tick state and the counts through ShowStats and the
' GridSelectionChanged event.
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmRGSiteListSelection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row style that HighlightSiteRows gives to processed sites; EditableNonVisibleRows below goes
    ''' to sites with no submitted status.
    ''' </summary>
    Dim ReadOnlyNonVisibleRows As CellStyle
    Dim EditableNonVisibleRows As CellStyle

    ' The site grid's column names as AddRow fills them: no prefix, the tick column and the site name.
    Private ReadOnly colSite As String = String.Empty
    ''' <summary>
    ''' Column names come from the string table, so lookups by name follow the localised header
    ''' text.
    ''' </summary>
    Private ReadOnly conSelect As String = CStr(StringTable.StringTable.GetMessageText(320574))
    Private ReadOnly conStoreName As String = CStr(StringTable.StringTable.GetMessageText(320590))

    Private Sub HighlightSiteRows(ByVal xSiteName As String, ByVal xTimesheetStatus As TimesheetStatusList, ByVal xProcessedStatus As TimesheetStatusList)

        '****************************************************************************
        '*
        '*  Colour the site as processed, submitted or unsubmitted and
        '*  tick it according to the matching selection option.
        '*
        '****************************************************************************

        Dim vSiteIndex As Integer
        Dim vClient As String
        Dim vProcessedRow, vSubmittedRow, vUnsubmittedRow As Integer

        ' The site's payroll client is its SeparatePayrollForMainSite value, or its own SiteName
        ' when that value is empty; status entries are matched on this client.
        vSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(xSiteName)
        vClient = _comodFiles.GarviDex.Sites(vSiteIndex).SeparatePayrollForMainSite

        If vClient = "" Then
            vClient = _comodFiles.GarviDex.Sites(vSiteIndex).SiteName
        End If

        ' Processed beats submitted, which beats unsubmitted: the first matching submitted entry
        ' decides the row and exits, even when the row is not found.
        For vIndex As Integer = 0 To xProcessedStatus.Count - 1
            If xProcessedStatus(vIndex).Client = vClient AndAlso xProcessedStatus(vIndex).IsSubmitted Then
                ' FindRow searches from row 1 in the store-name column for an exact,
                ' case-insensitive match without wrapping; a result of 0 or less means no row, so
                ' nothing is styled.
                vProcessedRow = grdSiteList.FindRow(xSiteName, 1, grdSiteList.Cols(colSite & conStoreName).Index, False, True, False)
                If vProcessedRow > 0 Then
                    grdSiteList.Rows(vProcessedRow).Style = ReadOnlyNonVisibleRows
                    ' The row is ticked when either the global toggle or this category's own
                    ' select option is checked.
                    grdSiteList(vProcessedRow, colSite & conSelect) = chkToggle.Checked OrElse _chkSelectProcessed.Checked
                End If
                Exit Sub
            End If
        Next

        For vIndex As Integer = 0 To xTimesheetStatus.Count - 1
            If xTimesheetStatus(vIndex).Client = vClient AndAlso xTimesheetStatus(vIndex).IsSubmitted Then
                vSubmittedRow = grdSiteList.FindRow(xSiteName, 1, grdSiteList.Cols(colSite & conStoreName).Index, False, True, False)
                If vSubmittedRow > 0 Then
                    grdSiteList.Rows(vSubmittedRow).Style = SubmittedCellStyle
                    grdSiteList(vSubmittedRow, colSite & conSelect) = chkToggle.Checked OrElse _chkSelectSubmitted.Checked
                End If
                Exit Sub
            End If
        Next

        vUnsubmittedRow = grdSiteList.FindRow(xSiteName, 1, grdSiteList.Cols(colSite & conStoreName).Index, False, True, False)
        If vUnsubmittedRow > 0 Then
            grdSiteList.Rows(vUnsubmittedRow).Style = EditableNonVisibleRows
            grdSiteList(vUnsubmittedRow, colSite & conSelect) = chkToggle.Checked OrElse _chkSelectUnSubmitted.Checked
        End If
    End Sub

    Public Sub SetStoreColorsForTSFiltering(ByVal GarviDex As clGarviDexSettings)
        LoadStatusLists(GarviDex, True)
    End Sub

    Public Sub FilterByTSDate()

        If Not ucbyTS(False) Then Exit Sub

        Using New DelayCursor(Me)

            Dim vTSDate As Date = dtTsEndDate.Value
            ' Day offset of the period's first day from the configured starting weekday. Weekly
            ' example: end date Sunday, minus 6 days is Monday, Weekday gives 1, minus 1 is 0, and
            ' with StartingWeekDayIndex 0 the offset is 0, so the period is aligned.
            Dim vCheckDate As Integer = Weekday(vTSDate.AddDays(-IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), FirstDayOfWeek.Monday) - 1 - _comodFiles.GarviDex.StartingWeekDayIndex
            Dim vOffCycle As Boolean = False
            Dim vTSEndDate As Date = CDate(Format(dtTsEndDate.Value, Utils.MyDateFormat))
            ' Both dates go through Utils.MyDateFormat so they compare in the same form; the first
            ' period ends 6 or 13 days after the centralised start, shifted by the offset.
            Dim vNextWeeklyCentralisedPayrollStartDate As Date = CDate(Format(_comodFiles.GarviDex.CentralisedPayrollStartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6) + vCheckDate), Utils.MyDateFormat))

            ' End dates before the first centralised period leave every row as it is.
            If vNextWeeklyCentralisedPayrollStartDate > vTSEndDate Then Exit Sub

            Dim GarviDex As clGarviDexSettings = CompilerShims.RosterHelpers.BuildSiteSettings()

            If GarviDex.FortnightlyTimesheet Then
                ' Steps forward a fortnight at a time until reaching or passing the end date.
                ' Example: if the first period ends on day D and the end date is D+7, the loop
                ' stops at D+14, which is not the end date, so the date is off-cycle.
                Do While vNextWeeklyCentralisedPayrollStartDate < vTSEndDate
                    vNextWeeklyCentralisedPayrollStartDate = vNextWeeklyCentralisedPayrollStartDate.AddDays(14)
                Loop
                vOffCycle = vNextWeeklyCentralisedPayrollStartDate <> vTSEndDate
            End If

            Dim vRowCount As Integer
            Dim vSitesCount As Integer

            For vSitesCount = 0 To GarviDex.Sites.Count - 1

                Dim ShowSite As Boolean = False
                Dim vSiteName As String = GarviDex.Sites(vSitesCount).SiteName
                Dim vMySiteTranDetail = GarviDex.Sites(vSitesCount).FullSiteName

                ' Only sites the user can reach, through main-site access or access to that site,
                ' are considered; the rest keep their current visibility.
                If _comodFiles.Access.MainSiteIsAvailable() Or _comodFiles.Access.SiteIsAvailable(GarviDex.Sites(vSitesCount).SiteName) Then

                    ' An aligned date shows only sites with no weekday override.
                    If vCheckDate = 0 Then
                        ShowSite = GarviDex.Sites(vSitesCount).OverrideStartingWeekDayIndexPlusOne = 0
                    ElseIf GarviDex.Sites(vSitesCount).OverrideStartingWeekDayIndexPlusOne > 0 Then
                        ' The override holds the start weekday index plus one, so (override + 5)
                        ' Mod 7 is the index of the day before the start, the last day of that
                        ' site's week. Example: start Wednesday (index 2, stored 3) gives (3+5)
                        ' Mod 7 = 1, a Tuesday end date.
                        ShowSite = Weekday(dtTsEndDate.Value, FirstDayOfWeek.Monday) - 1 = (GarviDex.Sites(vSitesCount).OverrideStartingWeekDayIndexPlusOne + 5) Mod 7
                    End If

                    If ShowSite Then
                        ShowSite = False
                        ' For fortnightly payrolls, weekly sites always show, alternate-fortnight
                        ' sites show only off-cycle, and all others show only on-cycle.
                        If GarviDex.FortnightlyTimesheet Then
                            If GarviDex.Sites(vSitesCount).ProcessWeekly Then
                                ShowSite = True
                            ElseIf GarviDex.Sites(vSitesCount).ProcessOnAlternateFortnights Then
                                'Make sure that we include sites that process on alternate fortnights
                                ShowSite = vOffCycle
                            Else
                                ShowSite = Not vOffCycle
                            End If
                        Else
                            ShowSite = True
                        End If
                    End If

                    _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
                    _comodMain.Clone(_comodFiles.Access)

                    vRowCount = grdSiteList.FindRow(vSiteName,
                                                    1,
                                                    grdSiteList.Cols(colSite & conStoreName).Index,
                                                    False,
                                                    True,
                                                    False)

                    ' A matching site keeps its present visibility, so a row already hidden by the
                    ' text filter stays hidden; non-matching rows are hidden.
                    If ShowSite AndAlso vRowCount > 0 Then
                        grdSiteList.Rows(vRowCount).Visible = grdSiteList.Rows(vRowCount).Visible
                    ElseIf vRowCount > 0 And Not ShowSite Then
                        grdSiteList.Rows(vRowCount).Visible = False
                    End If

                End If
            Next

            ' Runs after the visibility pass, with the freshly built settings.
            SetStoreColorsForTSFiltering(GarviDex)
        End Using
    End Sub

    Private Sub OnApplyFilterRequested(sender As Object, e As System.EventArgs) Handles txtfilter.TextChanged
        ApplyFilter(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Once initialised, unticks every data row except the changed one, so at most one site stays
    ''' ticked through this path.
    ''' </summary>
    Private Sub OnGridRowColChanged(sender As Object, e As RowColEventArgs)
        Dim LastRowIndex As Integer
        Dim vRow As Integer

        If _isInitialized Then
            LastRowIndex = grdSiteList.Rows.Count - 1

            For vRow = 1 To LastRowIndex
                If vRow <> e.Row Then
                    grdSiteList(vRow, colSite & conSelect) = False
                End If
            Next
        End If

        ' Counts are refreshed and listeners told even before initialisation.
        ShowStats()

        RaiseEvent GridSelectionChanged(sender, Nothing)
    End Sub

    Private Sub OnGridBeforeSelectionChange(sender As Object, e As RowColEventArgs)
        ' Only changes in column 0 are allowed; any other cell selection is cancelled.
        If e.Col <> 0 Then
            e.Cancel = True
        End If
    End Sub

    Private Sub RaiseGridSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Stops the search timer before reporting, so a pending timed search does not fire again.
        tmrSearch.Enabled = False
        ShowStats()
        RaiseEvent GridSelectionChanged(sender, Nothing)

    End Sub

    Private Sub InitializeSiteList(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.Cursor = Cursors.Default
        ' The toggle handler is attached here, so toggling before this runs does not reach
        ' ToggleAllVisibleRows.
        AddHandler chkToggle.CheckedChanged, AddressOf ToggleAllVisibleRows
        _isFiltering = False
        SetVisibleItems()
        SetDisplayItems()

    End Sub

    Private Sub ClearSearchText(ByVal sender As Object, ByVal e As System.EventArgs)
        txtfilter.Text = ""
    End Sub

    Private Sub ToggleSitePanel(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The panel is collapsed whenever the advanced filter box is unchecked.
        scSites.Panel1Collapsed = Not chkAdvFilter.Checked
    End Sub

    Public Sub ShowStats()
        Dim vVisible, vSelected, vTotal As Integer
        Dim vText As String
        Dim vRow As Integer

        ' Returns early when the tick column does not exist yet, such as before the grid is built.
        If grdSiteList.Cols.IndexOf(colSite & conSelect) < 0 Then Exit Sub

        vVisible = 0
        vSelected = 0
        ' The total counts every row but the first, while the loop below counts data rows from
        ' Rows.Fixed.
        vTotal = grdSiteList.Rows.Count - 1

        For vRow = grdSiteList.Rows.Fixed To grdSiteList.Rows.Count - 1
            If grdSiteList.Rows(vRow).Visible Then
                vVisible += 1
                ' A row counts as selected only while it is visible, so ticked rows hidden by a
                ' filter are left out.
                If CBool(grdSiteList(vRow, colSite & conSelect)) Then
                    vSelected += 1
                End If
            End If
        Next

        vText = "" & vSelected.ToString() & "" & vVisible.ToString() & ""

        ' The total is appended only when some rows are hidden.
        If vVisible <> vTotal Then
            vText = vText & "" & vTotal.ToString()
        End If

        lblCnt.Text = vText
    End Sub

End Class
End Namespace
