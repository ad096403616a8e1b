' Builds a multi-site report of timesheet adjustments as a DataTable, in summary view. GetData
' makes two passes over the selected sites: the first loads each site's files and timesheets and
' gathers the pay group column captions; the second adds one report row for each nonzero
' adjustment that passes the staff, department and date filters. The report table is then sorted,
' and column pairs with no nonzero values can be dropped from both the table and the grid. The
' shared settings in _comodFiles are saved at the start and put back on every exit path, and the
' form is unlocked after each site. The Friend Shared helpers below take Object arguments, cast
' them with DirectCast and forward to the typed members, so a wrong argument type raises
' InvalidCastException.
Imports ObsaTo.Core

Namespace WelroDex
    Partial Public Class clsFormWrappers
        Partial Public Class frmRGTimesheetAdjustments
            Inherits frmRGMultiSiteTimeSheet

            ''' <summary>
            ''' Fills ReportTable and returns it. The site loop reads the timesheets, MakeDataTable
            ''' builds the table from ColumnCaptions, the adjustment loop adds rows, and then
            ''' sorting and blank-column removal run. An exception unlocks the form, restores the
            ''' saved settings and is rethrown, so no partial table is returned.
            ''' </summary>
            Public Overrides Function GetData() As DataTable

                ' The username is passed to each UnlockForm call: after every site in both loops,
                ' in the catch block and at the restore point.
                Dim UsernameLoggedIn As String = Cloud.Session.modSession.Username

                ' GarviDex and Access are cloned, and StaffAPI is held, so that RestoreSettings can
                ' put them back after the site loop has run GetSiteFiles for every site.
                Dim GarviDex As clGarviDexSettings _
                    = _comodMain.Clone(_comodFiles.GarviDex)

                Dim Access As clAccess _
                    = _comodMain.Clone(_comodFiles.Access)

                Dim StaffAPI As StaffList _
                    = _comodFiles.StaffAPI

                ' The report is always shown in summary view with totals at the top, whatever view
                ' mode was selected before.
                Me.ShowTotalsAtTop = True

                'force Summary mode
                Me.Viewmode = frmRGMultiSiteTimeSheet.eViewMode.Summary

                ' Holds the files of each included site, keyed by site key. SortedList keeps the
                ' keys in order, so the second pass runs through sites in key order, not in
                ' selection order.
                Dim SavedSitesList As New SortedList(Of String, clsSiteFiles)

                Dim datefrom As Date = Me.DateRangeOrPeriodSelection.dtpStart.Value.Date

                Dim dateto As Date = Me.DateRangeOrPeriodSelection.dtpEnd.Value.Date

                ' Maps a site key to the staff codes picked for it. An empty map means no staff
                ' filter: every site and every staff member passes.
                Dim StaffPayGroups As SortedList(Of String, List(Of String)) _
                    = Me.StaffSelection.SelectedStaff

                ' Becomes True once any employee who gets a row has a nonempty default department.
                ' It is passed to SetReportGroupActions after the Try.
                Dim HasDepartments As Boolean = False

                ' Column name to "still blank" flag. It is only filled when the blank-column
                ' option is on and the table has rows, so otherwise both removal loops do nothing.
                Dim BlankColumns As New SortedList(Of String, Boolean)

                Me.DoNotDatabind = True

                ' The grid gets two fixed header rows.
                Me.ReportGrid.Rows.Fixed = 2

                ' Subsite reporting needs both the checkbox and the settings flag. The centralised
                ' payroll bureau case below turns it on regardless of either.
                Dim reportAsSubsites As Boolean _
                    = Me.SiteListSelection.chkReportAsSubsites.Checked AndAlso
                      _comodFiles.GarviDex.PrintSubSitesSeperatelty

                If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso
                    _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then

                    reportAsSubsites = True

                End If

                Try

                    ' Columns and captions are cleared so that a repeat run does not keep columns
                    ' from earlier date ranges or site selections.
                    Me.GridActions.ResetCols()

                    Me.ColumnCaptions.Clear()

                    SavedSitesList.Clear()

                    Dim SiteTimesheets As New SortedList(Of String, List(Of Timesheet))

                    ' The value of SiteListSelection(False) is used as the number of sites to
                    ' walk, and SelectedSitesList(True) gives the key at each index.
                    For siteIdx As Integer = 0 To Me.SiteListSelection(False) - 1

                        Dim sitestr As String = Me.SiteListSelection.SelectedSitesList(True).Keys(siteIdx)

                        ' Site files are loaded for every listed site, including sites that
                        ' IncludeSite then rejects. The cloned GarviDex and Access are passed in.
                        Dim SiteFiles As clsSiteFiles _
                            = CompilerShims.RosterHelpers.GetSiteFiles(Me, sitestr, GarviDex, Access)

                        ' A site is included when IsValidKey accepts it and, if a staff filter
                        ' exists, the filter has an entry for it. Example: the filter holds only
                        ' site "A", so site "B" is skipped even though it is valid.
                        Dim IncludeSite As Boolean _
                            = Me.IsValidKey(sitestr) And
                              If(StaffPayGroups.Count = 0, True, StaffPayGroups.ContainsKey(sitestr))

                        Me.ShowProgress(siteIdx + 1, Me.SiteListSelection(False), CStr(Me.LookupByIndex(551822)))

                        If IncludeSite Then

                            If Not SavedSitesList.ContainsKey(sitestr) Then

                                ' Only the first SiteFiles for a key is kept. A key listed twice
                                ' still gets its timesheet list replaced further down, so the
                                ' later list wins there.
                                SavedSitesList.Add(sitestr, SiteFiles)

                            End If

                            Dim CurrentTimeSheets As List(Of Timesheet) _
                                = SiteFiles.Site_ListOfTimeSheets(Me, datefrom, dateto,
                                    Me.IsCheckBoxChecked(Me.GetMostRecentOnlyCheckBox(Me)),
                                    Me.chkUseSitetimeSheet.Checked, False)

                            If reportAsSubsites Then

                                For i As Integer = 0 To CurrentTimeSheets.Count - 1

                                    ' Each timesheet is replaced by its subsite-adjusted form
                                    ' before its columns are read. Column captions and adjustment
                                    ' indexes therefore refer to the adjusted timesheet.
                                    CurrentTimeSheets(i) = CType(Me.AdjustDummySites(SiteFiles, CurrentTimeSheets(i)), Timesheet)

                                Next

                            End If

                            For k As Integer = 0 To CurrentTimeSheets.Count - 1

                                Dim Ts1 As Timesheet = CurrentTimeSheets(k)

                                ' A timesheet with no pay group columns is given the site's pay
                                ' groups as active at the current time, not at the timesheet's
                                ' dates.
                                If Ts1.PayGroups.Columns.Count = 0 Then

                                    Ts1.PayGroups = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(
                                        CType(Me.GetSitePayGroups2(SiteFiles, Me), ObsaTo.Core.PayGroups), Now)

                                End If

                                ' Column captions are merged across all timesheets of all sites by
                                ' column name. The first caption seen for a name is kept, and
                                ' later captions for that name are ignored.
                                For colIdx As Integer = 0 To Ts1.PayGroups.Columns.Count - 1

                                    Dim ColName As String = Ts1.PayGroups.Columns(colIdx).Name

                                    Dim ColCaption As String = CStr(Me.GetColumnDisplayName(Ts1.PayGroups.Columns(colIdx)))

                                    If Not Me.ColumnCaptions.ContainsKey(ColName) Then

                                        Me.ColumnCaptions.Add(ColName, ColCaption)

                                    End If

                                Next

                            Next

                            If SiteTimesheets.ContainsKey(sitestr) Then

                                SiteTimesheets(sitestr) = CurrentTimeSheets

                            Else

                                SiteTimesheets.Add(sitestr, CurrentTimeSheets)

                            End If

                        End If

                        CompilerShims.RosterHelpers.UnlockForm(Nothing, UsernameLoggedIn, True, False)

                    Next

                    ' The table is built only after the first pass, because its columns come from
                    ' the full set of captions gathered across all sites.
                    Me.MakeDataTable()

                    ' With no captions there are no columns to report into, so no rows are added
                    ' and the code goes straight to restoring settings. SetReportGroupActions and
                    ' TitleValuesChanged are skipped in that case.
                    If Me.ColumnCaptions.Count = 0 Then

                        GoTo RestoreSettings

                    End If

                    ' Second pass: only sites saved in the first pass are walked. The same
                    ' inclusion test is applied again.
                    For siteNo As Integer = 0 To SavedSitesList.Count - 1

                        Dim siteKey As String = SavedSitesList.Keys(siteNo)

                        Dim IncludeSite As Boolean _
                            = Me.IsValidKey(siteKey) And
                              If(StaffPayGroups.Count = 0, True, StaffPayGroups.ContainsKey(siteKey))

                        Me.ShowProgress(siteNo + 1, SavedSitesList.Count, StringTable.StringTable.GetMessageText(551822))

                        If IncludeSite Then

                            Dim CurrentSite As clsSiteFiles = SavedSitesList(siteKey)

                            Dim SiteTimesheetList As List(Of Timesheet)

                            If SiteTimesheets.ContainsKey(siteKey) Then

                                SiteTimesheetList = SiteTimesheets(siteKey)

                            Else

                                SiteTimesheetList = New List(Of Timesheet)

                            End If

                            ' staffName is reset only once per site. It is then set again for each
                            ' adjustment that passes the filters.
                            Dim staffName As String = ""

                            For tsIdx As Integer = 0 To SiteTimesheetList.Count - 1

                                Dim ts As Timesheet = SiteTimesheetList(tsIdx)

                                ' The progress caption joins this site's position and the total
                                ' site count with string-table text.
                                Dim progressText As String _
                                    = (siteNo + 1).ToString & CStr(Me.LookupByIndex(17368)) & SavedSitesList.Count.ToString

                                Me.ShowProgress(tsIdx + 1, SiteTimesheetList.Count,
                                    CStr(Me.LookupByIndex(569930)) & progressText & StringTable.StringTable.GetMessageText(571898))

                                If ts IsNot Nothing Then

                                    Dim TimesheetStaff As List(Of StaffListItem) = ts.Staff

                                    ' The period label is the start and end dates, each formatted
                                    ' with the same string-table format, joined by a string-table
                                    ' separator.
                                    Dim periodText As String _
                                        = Me.GetTimesheetStartDate3(ts).ToString(CStr(Me.LookupByIndex(217818))) &
                                          CStr(Me.LookupByIndex(5448)) &
                                          Me.GetTimesheetEndDate3(ts).ToString(CStr(Me.LookupByIndex(217818)))

                                    If ts.Adjustments.Count > 0 Then

                                        For adjIdx As Integer = 0 To ts.Adjustments.Count - 1

                                            Dim staffCode As String = ts.Adjustments.Keys(adjIdx)

                                            ' A staff member passes when there is no filter at
                                            ' all, or when this site's entry in the filter lists
                                            ' the staff code.
                                            If StaffPayGroups.Count = 0 OrElse
                                                (StaffPayGroups.ContainsKey(siteKey) AndAlso StaffPayGroups(siteKey).Contains(staffCode)) Then

                                                Dim CurrentEmployee As StaffListItem _
                                                    = CompilerShims.RosterHelpers.GetOrCreateStaffItem(staffCode, TimesheetStaff)

                                                ' Department restriction: an employee is skipped
                                                ' when the site restricts departments, not all
                                                ' departments are accessible, and the employee is
                                                ' outside the allowed ones. The next check applies
                                                ' the same test through the wrapper helpers.
                                                If CurrentSite.RestrictDepartments() AndAlso Not CurrentSite.AllDepartmentsAccessible() Then

                                                    If Not Me.IsEmployeeInAllowedDepts2(CurrentSite, CurrentEmployee) Then Continue For

                                                End If

                                                If Me.CheckDepartmentsRestricted(CurrentSite) AndAlso Not Me.AreAllDepartmentsAccessible3(CurrentSite) Then

                                                    If Not Me.IsEmployeeInAllowedDepts2(CurrentSite, CurrentEmployee) Then Continue For

                                                End If

                                                ' The name order follows the surname-first radio
                                                ' button.
                                                staffName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(siteKey, CurrentEmployee,
                                                    Me.IsRadioButtonChecked(Me.GetSurnameFirstNameRadio(Me)), False,
                                                    _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)

                                                Dim staffPayGroup As String = CurrentEmployee.PayGroup

                                                Dim department As String _
                                                    = CStr(Me.GetDefaultDepartmentForStaff(CurrentEmployee, siteKey, _comodFiles.GarviDex))

                                                ' The flag is only ever set to True, never back to
                                                ' False.
                                                If Not HasDepartments AndAlso department <> "" Then

                                                    HasDepartments = True

                                                End If

                                                Dim adjustments As List(Of Timesheet.Adjustment) = ts.Adjustments(staffCode)

                                                Dim tsStartDate As Date = Me.GetTimesheetStartDate3(ts)

                                                ' Only timesheets whose start date lies inside the
                                                ' selected range count; both ends are inclusive.
                                                ' Example: with a range of 1 to 31 March, a
                                                ' timesheet that starts on 28 February is skipped
                                                ' even if it ends in March.
                                                If tsStartDate >= datefrom AndAlso tsStartDate <= dateto Then

                                                    For adjNo As Integer = 0 To adjustments.Count - 1

                                                        ' The adjustment's Index is a position in this
                                                        ' timesheet's PayGroups.Columns. It names the report
                                                        ' column.
                                                        Dim ColIndex As Integer = adjustments(adjNo).Index

                                                        Dim adjustAmount As Single = adjustments(adjNo).Adjust

                                                        ' Zero adjustments add no row. An index beyond the
                                                        ' columns is skipped instead of throwing: with 5
                                                        ' columns, index 5 is ignored.
                                                        If adjustAmount <> 0 AndAlso ColIndex < ts.PayGroups.Columns.Count Then

                                                            Dim SiteDeptColName As String = ts.PayGroups.Columns(ColIndex).Name

                                                            ' One row is added per adjustment. The amount fills
                                                            ' three numeric fields and the final text field, and
                                                            ' the three values after the column name are zero.
                                                            Me.AddTimeSheet(CurrentSite.SiteName(), staffName,
                                                                CurrentEmployee.ExternalPayrollCode, CurrentEmployee.BaseHourlyRate,
                                                                department, periodText,
                                                                Me.GetTimesheetStartDate3(ts), Me.GetTimesheetEndDate3(ts),
                                                                Format(tsStartDate, StringTable.StringTable.GetMessageText(52292)),
                                                                tsStartDate, adjustAmount, adjustAmount, adjustAmount,
                                                                SiteDeptColName, 0F, 0F, 0F, CurrentSite.SiteCode, 99,
                                                                staffCode, staffPayGroup, CStr(adjustAmount))

                                                        End If

                                                    Next

                                                End If

                                            End If

                                        Next

                                    End If

                                End If

                            Next

                        End If

                        CompilerShims.RosterHelpers.UnlockForm(Nothing, UsernameLoggedIn, True, False)

                    Next

                    ' Controls are re-enabled once both site loops are finished.
                    _comodLockForm.ForceReEnableControls(Nothing)

                    If Me.ReportTable.Rows.Count > 0 Then

                        ' Sorting through DefaultView and ToTable replaces ReportTable with a new
                        ' table in the sorted order. Later steps and the return value use that new
                        ' table.
                        Dim dv As DataView = Me.ReportTable.DefaultView

                        dv.Sort = CStr(Me.LookupByIndex(572028))

                        Me.ReportTable = dv.ToTable()

                        If Me.chkRemoveBlankColumns.Checked Then

                            ' Each caption key stands for two report columns, named by appending
                            ' two string-table suffixes. Both columns of every pair start out
                            ' flagged blank.
                            For Each col As KeyValuePair(Of String, String) In Me.ColumnCaptions

                                Dim firstCol As String = col.Key & StringTable.StringTable.GetMessageText(571314)

                                Dim secondCol As String = col.Key & CStr(Me.LookupByIndex(571330))

                                BlankColumns.Add(firstCol, True)

                                BlankColumns.Add(secondCol, True)

                            Next

                            For Each col As KeyValuePair(Of String, String) In Me.ColumnCaptions

                                Dim firstCol As String = col.Key & CStr(Me.LookupByIndex(571314))

                                Dim secondCol As String = col.Key & CStr(Me.LookupByIndex(571330))

                                ' The two flags of a pair are always set together, so the pair is
                                ' scanned while both are still True.
                                If BlankColumns(firstCol) Or BlankColumns(secondCol) Then

                                    ' The scan stops at the first row with a nonzero numeric value
                                    ' in either column of the pair, and that clears both flags.
                                    ' Example: a row with 0 in the first column and 2.5 in the
                                    ' second keeps both columns.
                                    For Each row As Object In Me.ReportTable.Rows

                                        ' Errors from any row are swallowed. A column name missing
                                        ' from the table throws on access, so that pair stays
                                        ' flagged, and the removal below then finds index -1 and
                                        ' skips it.
                                        Try

                                            If Not IsDBNull(row(firstCol)) Then

                                                If IsNumeric(row(firstCol)) Then

                                                    If row(firstCol) <> 0 Then

                                                        BlankColumns(firstCol) = False

                                                        BlankColumns(secondCol) = False

                                                        Exit For

                                                    End If

                                                End If

                                            End If

                                            If Not IsDBNull(row(secondCol)) Then

                                                If IsNumeric(row(secondCol)) Then

                                                    If row(secondCol) <> 0 Then

                                                        BlankColumns(secondCol) = False

                                                        BlankColumns(firstCol) = False

                                                        Exit For

                                                    End If

                                                End If

                                            End If

                                        Catch ex As Exception

                                        End Try

                                    Next

                                End If

                            Next

                            ' Flagged columns are removed from the table here. The grid columns
                            ' with the same names are removed after the Try, once group actions
                            ' are set.
                            For Each key As String In BlankColumns.Keys

                                If BlankColumns(key) Then

                                    Dim removeIdx As Integer = Me.ReportTable.Columns.IndexOf(key)

                                    If removeIdx >= 0 Then

                                        Me.ReportTable.Columns.RemoveAt(removeIdx)

                                    End If

                                End If

                            Next

                        End If

                    End If

                Catch ex As Exception
                    ' The saved settings are restored here too, so a failed run does not leave
                    ' _comodFiles as GetSiteFiles changed it. The exception is then rethrown to
                    ' the caller.
                    CompilerShims.RosterHelpers.UnlockForm(Nothing, UsernameLoggedIn, True, False)
                    _comodFiles.GarviDex = _comodMain.Clone(GarviDex)
                    _comodFiles.Access = _comodMain.Clone(Access)
                    _comodFiles.StaffAPI = StaffAPI
                    Throw ex
                End Try

                ' Group actions are set from whether any department was seen among the rows added.
                Me.SetReportGroupActions(HasDepartments)

                If Me.chkRemoveBlankColumns.Checked Then

                    For Each key As String In BlankColumns.Keys

                        If BlankColumns(key) Then

                            Me.RemoveGridColumn2(Me.GridActions, key)

                        End If

                    Next

                End If

                ' Called like an event handler, with no sender and no event arguments.
                Me.TitleValuesChanged(Nothing, Nothing)

RestoreSettings:
                ' This restore point is reached both normally and from the empty-columns jump. It
                ' brings back the GarviDex, Access and StaffAPI values captured at the start.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, UsernameLoggedIn, True, False)

                ' GarviDex and Access are restored through _comodMain.Clone of the saved values,
                ' while StaffAPI is assigned back as it was held.
                _comodFiles.GarviDex = _comodMain.Clone(GarviDex)

                _comodFiles.Access = _comodMain.Clone(Access)

                _comodFiles.StaffAPI = StaffAPI

                ' After a successful run this is the sorted table with any blank columns removed.
                ' After an early jump it is the table as MakeDataTable left it.
                Return Me.ReportTable

            End Function


            ''' <summary>
            ''' The site key is converted to a string, and the result of TryLoadAccount decides
            ''' whether the site is reported.
            ''' </summary>
            Friend Shared Function IsValidKey(ByVal siteCode As Object) As Boolean
                Return CompilerShims.RosterHelpers.TryLoadAccount(CStr(siteCode))
            End Function

            ''' <summary>
            ''' Returns the string-table message for the id, typed as Object; callers convert it
            ''' with CStr.
            ''' </summary>
            Friend Shared Function LookupByIndex(ByVal id As Integer) As Object
                Return StringTable.StringTable.GetMessageText(id)
            End Function

            Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
                Return DirectCast(checkBox, CheckBox).Checked
            End Function

            Friend Shared Function GetMostRecentOnlyCheckBox(ByVal target As Object) As Object
                Return DirectCast(target, frmRGMultiSiteTimeSheet).chkMostRecentOnly
            End Function

            Friend Shared Function AdjustDummySites(ByVal siteFiles As Object, ByVal value As Object) As Object
                Return DirectCast(siteFiles, clsSiteFiles).AdjustForDummysites_FromCentralised(value)
            End Function

            Friend Shared Function GetSitePayGroups2(ByVal siteFiles As Object, ByVal ownerForm As Object) As Object
                Return DirectCast(siteFiles, clsSiteFiles).Site_PayGroups(DirectCast(ownerForm, Form))
            End Function

            ''' <summary>
            ''' The caption is the column's Alias when the alias is nonempty, and the column's Name
            ''' otherwise.
            ''' </summary>
            Friend Shared Function GetColumnDisplayName(ByVal column As Object) As Object
                Dim col As ObsaTo.Core.PayGroup.Column = DirectCast(column, ObsaTo.Core.PayGroup.Column)
                Return If(col.Alias <> "", col.Alias, col.Name)
            End Function

            ''' <summary>
            ''' The start date is used both for the period label and for the date-range test in
            ''' GetData.
            ''' </summary>
            Friend Shared Function GetTimesheetStartDate3(ByVal timesheet As Object) As Date
                Return DirectCast(timesheet, Timesheet).StartDate
            End Function

            Friend Shared Function GetTimesheetEndDate3(ByVal timesheet As Object) As Date
                Return DirectCast(timesheet, Timesheet).EndDate
            End Function

            ''' <summary>
            ''' Used by both department checks in GetData. A False result skips the employee's
            ''' adjustments.
            ''' </summary>
            Friend Shared Function IsEmployeeInAllowedDepts2(ByVal siteFiles As Object, ByVal staff As Object) As Boolean
                Return DirectCast(siteFiles, clsSiteFiles).EmployeeInAllowedDepts(DirectCast(staff, StaffListItem))
            End Function

            Friend Shared Function CheckDepartmentsRestricted(ByVal siteFiles As Object) As Boolean
                Return DirectCast(siteFiles, clsSiteFiles).RestrictDepartments()
            End Function

            Friend Shared Function AreAllDepartmentsAccessible3(ByVal siteFiles As Object) As Boolean
                Return DirectCast(siteFiles, clsSiteFiles).AllDepartmentsAccessible()
            End Function

            Friend Shared Function IsRadioButtonChecked(ByVal radio As Object) As Boolean
                Return DirectCast(radio, RadioButton).Checked
            End Function

            Friend Shared Function GetSurnameFirstNameRadio(ByVal target As Object) As Object
                Return DirectCast(target, frmRGMultiSiteTimeSheet).rdSurnameFirstName
            End Function

            ''' <summary>
            ''' The default department for the staff member at the given site, found with the
            ''' GarviDex settings. A nonempty result sets HasDepartments.
            ''' </summary>
            Friend Shared Function GetDefaultDepartmentForStaff(ByVal staff As Object, ByVal siteCode As Object, ByVal settings As Object) As Object
                Return StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(DirectCast(staff, StaffListItem), CStr(siteCode), DirectCast(settings, clGarviDexSettings))
            End Function

            ''' <summary>
            ''' Removes the named column from the grid. GetData calls this only for column names
            ''' still flagged blank.
            ''' </summary>
            Friend Shared Sub RemoveGridColumn2(ByVal gridActions As Object, ByVal columnName As Object)
                DirectCast(gridActions, clGRidActions).RemoveColumn(CStr(columnName))
            End Sub

        End Class

    End Class

End Namespace
