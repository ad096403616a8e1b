' Builds a report of which days are confirmed across the selected sites. GetData loads each site's
' files and its timesheets for the chosen period. It adds one row per day in range, and one per
' department when the site ends its day by department. It then sorts the table, sets up the grid
' columns and grouping, and returns the table. GarviDex and Access settings are cloned at the
' start and written back at the end. The shared helpers below forward to frmRGMultiSiteTimeSheet
' or cast an Object argument, so GetData can pass controls and columns as Object.
Imports ObsaTo.Core

Namespace WelroDex
    Partial Public Class clsFormWrappers
        Partial Public Class frmRGConfirmedDays
            Inherits frmRGJobCosting
#Region " Methods "
            ''' <summary>
            ''' Returns TimeSheetDT after it has been filled, replaced by a sorted copy and
            ''' described to GridActions; the grid setup after the loop depends on ByDepartment,
            ''' which the loop sets.
            ''' </summary>
            Public Overrides Function GetData() As DataTable
                Dim strUser As String = Cloud.Session.modSession.Username
                ' These clones are copied back into _comodFiles just before returning, so the
                ' shared GarviDex and Access settings end as they began whatever the site loop
                ' does with them.
                Dim _GarviDex As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
                Dim _Access As clAccess = _comodMain.Clone(_comodFiles.Access)
                ShowTotalsAtTop = True

                Dim Sites As SortedList(Of String, clsSiteFiles) = New SortedList(Of String, clsSiteFiles)
                Dim Site As clsSiteFiles
                ' Time of day is dropped so timesheets are fetched by whole dates; the later
                ' per-day filter reads the pickers again, also by date only.
                Dim dtpStartTemp As Date = SrPeriodSel.dtpStart.Value.Date
                Dim dtpEndTemp As Date = SrPeriodSel.dtpEnd.Value.Date
                Dim SelectedDept = SrDepts.SelectedDept
                Dim BackfillFromRoster As Boolean = chkBackfillFromRoster.Checked AndAlso CType(GetIncludeIncompleteCheckBox(Me), CheckBox).Checked
                Dim ByDepartment As Boolean = False
                Dim PrintSubSitesSeparately As Boolean = SRSites.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
                If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                    Dim PayrollBureau As Boolean = _comodFiles.GarviDex.ThisLocationIsPayrollBureau
                End If

                ' Runs before the loop so that AddRow has the report table to fill.
                MakeDataTable()
                Sites.Clear()

                Dim iDay As Integer
                Dim Siteid As String
                ' Sites are visited by position, and the id at each position is taken from the
                ' keys of the selected-sites list.
                For iSite As Integer = 0 To SRSites(False) - 1
                    Siteid = SRSites.SelectedSitesList(True).Keys(iSite)
                    Site = CompilerShims.RosterHelpers.GetSiteFiles(Me, Siteid, _GarviDex, _Access)
                    Dim SiteGarviDexSettings As GarviDexSettings = Site.Site_GarviDex()
                    Dim Departs As Departments = Site.Site_Departments(False)

                    ' A site whose account does not load adds no rows, yet it is still counted in
                    ' the progress display and still unlocked at the end of its pass.
                    Dim Progress As Boolean = CompilerShims.RosterHelpers.TryLoadAccount(Siteid)
                    ShowProgress(iSite + 1, SRSites(False), StringTable.StringTable.GetMessageText(1038778))

                    If Progress Then
                        ' The key check stops a repeated site id from raising an error in the
                        ' SortedList.
                        If Not Sites.ContainsKey(Siteid) Then Sites.Add(Siteid, Site)

                        Dim DepaKeys As List(Of String) = New List(Of String)
                        GetSiteStaffList(Site)
                        Dim Times As List(Of Timesheet) = Site.Site_ListOfTimeSheets(Me, dtpStartTemp, dtpEndTemp, False, True, CType(GetIncludeIncompleteCheckBox(Me), CheckBox).Checked)

                        ' Once any site ends its day by department, ByDepartment stays True for
                        ' the whole report and picks the department column below.
                        If SiteGarviDexSettings.EndOfDayByDepartment Then
                            ByDepartment = True
                            For iDepart As Integer = 0 To Departs.Items.Count - 1
                                Dim DepaKey As String = Departs.Items.Keys(iDepart)
                                DepaKeys.Add(DepaKey)
                            Next
                        End If

                        ' A site with no timesheets still appears, with one row that has no date
                        ' and the default status, or one such row per department.
                        If Times.Count = 0 Then
                            If DepaKeys.Count > 0 Then
                                For iDepart As Integer = 0 To DepaKeys.Count - 1
                                    AddRow(Siteid, CStr(GetSiteName(Site)), DepaKeys(iDepart), Nothing, StringTable.StringTable.GetMessageText(23166))
                                Next
                            Else
                                AddRow(Siteid, CStr(GetSiteName(Site)), "", Nothing, StringTable.StringTable.GetMessageText(23166))
                            End If
                        Else
                            For iTimes As Integer = 0 To Times.Count - 1
                                Dim Roster As Timesheet = Times(iTimes)
                                Dim Days As Integer

                                ' Days is the last index, not a count: 13 covers 14 days (0 to 13)
                                ' for fortnightly sheets, and 6 covers 7 days for weekly ones, so
                                ' Roster.Days needs at least that many entries.
                                If SiteGarviDexSettings.FortnightlyTimesheet Then
                                    Days = 13
                                Else
                                    Days = 6
                                End If

                                For iDay = 0 To Days
                                    ' Days are read by position in the roster's key list, so the
                                    ' order of those keys decides which date each index is.
                                    Dim ShowDay As Date = Roster.Days.Keys(iDay)

                                    ' A timesheet that crosses the edge of the period only adds
                                    ' its days inside it; for a Monday-start week and a
                                    ' Wednesday-to-Sunday period, Monday and Tuesday are skipped
                                    ' and five rows are added.
                                    If ShowDay >= SrPeriodSel.dtpStart.Value.Date AndAlso ShowDay <= SrPeriodSel.dtpEnd.Value.Date Then
                                        Dim strStatus As String
                                        If DepaKeys.Count > 0 Then
                                            For iDepart As Integer = 0 To DepaKeys.Count - 1
                                                Dim IsConfirmed As Boolean = Roster.Days(ShowDay).DepartmentInfo(DepaKeys(iDepart)).IsConfirmed
                                                ' The default status is replaced in order: confirmed
                                                ' wins, then a day with no shifts gets its own text,
                                                ' and anything else keeps the default.
                                                strStatus = StringTable.StringTable.GetMessageText(23166)
                                                If IsConfirmed Then
                                                    strStatus = StringTable.StringTable.GetMessageText(23304)
                                                ElseIf Roster.Days(ShowDay).Shifts.Count = 0 Then
                                                    strStatus = StringTable.StringTable.GetMessageText(1038706)
                                                End If
                                                AddRow(Siteid, CStr(GetSiteName(Site)), DepaKeys(iDepart), ShowDay, strStatus)
                                            Next
                                        Else
                                            ' Without departments the same order is applied to the
                                            ' day as a whole.
                                            Dim IsConfirmed As Boolean = Roster.Days(ShowDay).IsConfirmed
                                            strStatus = StringTable.StringTable.GetMessageText(23166)
                                            If IsConfirmed Then
                                                strStatus = StringTable.StringTable.GetMessageText(23304)
                                            ElseIf Roster.Days(ShowDay).Shifts.Count = 0 Then
                                                strStatus = StringTable.StringTable.GetMessageText(1038706)
                                            End If
                                            AddRow(Siteid, CStr(GetSiteName(Site)), "", ShowDay, strStatus)
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End If

                    ' Unlocks after every site, whether or not its account loaded.
                    CompilerShims.RosterHelpers.UnlockForm(Nothing, strUser, True, False)
                Next

                ' Controls are re-enabled once, after all sites are done.
                _comodLockForm.ForceReEnableControls(Nothing)

                If TimeSheetDT.Rows.Count > 0 Then
                    Dim SortOrder As String = ""
                    SortOrder = StringTable.StringTable.GetMessageText(1038836)
                    ' An empty filter selects every row, and the sort expression comes from the
                    ' message table.
                    Dim SortedRows As DataRow() = TimeSheetDT.Select("", SortOrder)
                    ' The length check matters because CopyToDataTable throws on an empty source.
                    If SortedRows.Length > 0 Then
                        Dim dtSorted As DataTable = Nothing
                        dtSorted = SortedRows.CopyToDataTable()
                        ' Captions are copied by column position so the sorted copy keeps the
                        ' original headings.
                        For iCol As Integer = 0 To TimeSheetDT.Columns.Count - 1
                            dtSorted.Columns(iCol).Caption = TimeSheetDT.Columns(iCol).Caption
                        Next
                        TimeSheetDT = dtSorted
                    End If
                End If

                ' Custom layouts keep their own columns; the others are reset before columns are
                ' added.
                If Not IsCustom Then
                    ResetColumns(GridActions)
                End If

                If ByDepartment Then
                    ' In department mode the department column starts a new page and groups the
                    ' rows for each department.
                    Dim DeptColumn As clGRidActions.ClColumnProperties = GridActions.addColumn(StringTable.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    SetColumnPageBreak(DeptColumn, True)
                    SetColumnGroupBy(DeptColumn, True)
                Else
                    ' Otherwise the column is added but marked private.
                    GridActions.addColumn(StringTable.StringTable.GetMessageText(44968), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
                End If

                GridActions.ShowGrandTotal = True
                SetShowGroups(GetReportGroup(Me), True)
                _ReportGroup.FilterRow = True
                TitleValuesChanged(Nothing, Nothing)

                ' A final unlock after the grid setup, in addition to the one done per site.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, strUser, True, False)
                ' Puts back the settings cloned at the start.
                _comodFiles.GarviDex = _comodMain.Clone(_GarviDex)
                _comodFiles.Access = _comodMain.Clone(_Access)
                Return TimeSheetDT
            End Function

            Private Sub HandleFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
                ' Loads the period choices when the form loads.
                Loadperiods()
            End Sub

#End Region

            ''' <summary>
            ''' Forwards to frmRGMultiSiteTimeSheet; the result is Object, so callers convert it, as
            ''' GetData does with CStr.
            ''' </summary>
            Friend Shared Function GetSiteName(ByVal siteFiles As Object) As Object
                Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteName(siteFiles)
            End Function

            ''' <summary>
            ''' GetData calls this only for its effect and ignores the result.
            ''' </summary>
            Friend Shared Function GetSiteStaffList(ByVal siteFiles As Object) As Object
                Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteStaffList(siteFiles)
            End Function

            Friend Shared Sub SetShowGroups(ByVal groupControl As Object, ByVal Value As Boolean)
                Global.WelroDex.frmRGMultiSiteTimeSheet.SetShowGroups(groupControl, Value)
            End Sub

            ''' <summary>
            ''' DirectCast raises InvalidCastException unless target is a frmRGConfirmedDays; the
            ''' caller casts the result to CheckBox.
            ''' </summary>
            Friend Shared Function GetIncludeIncompleteCheckBox(ByVal target As Object) As Object
                Return DirectCast(target, frmRGConfirmedDays).chkIncludeIncompleteTS
            End Function

            ''' <summary>
            ''' Same cast rule as above, returning the form's ReportGroup for SetShowGroups.
            ''' </summary>
            Friend Shared Function GetReportGroup(ByVal target As Object) As Object
                Return DirectCast(target, frmRGConfirmedDays).ReportGroup
            End Function

            ''' <summary>
            ''' Target must be a ClColumnProperties, as returned by GridActions.addColumn.
            ''' </summary>
            Friend Shared Sub SetColumnGroupBy(ByVal target As Object, ByVal value As Boolean)
                DirectCast(target, clGRidActions.ClColumnProperties).GroupBy = value
            End Sub

            ''' <summary>
            ''' Same cast rule, setting the page break used for the department column.
            ''' </summary>
            Friend Shared Sub SetColumnPageBreak(ByVal target As Object, ByVal value As Boolean)
                DirectCast(target, clGRidActions.ClColumnProperties).PageBreak = value
            End Sub
        End Class
    End Class
End Namespace
