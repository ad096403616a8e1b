' Builds the staff entitlements report table by walking each selected site, collecting that site's
' staff, filtering them against the form's check boxes and date ranges, and adding one row per
' accepted employee. The settings and access objects are cloned before the loop and copied back
' after it, on both success and failure, so per-site work cannot leave them changed. The form is
' unlocked after each site, in the error handler and once more at the end. After all sites are
' processed the rows are sorted, a grouping column is registered, and the table is returned.
Imports CompilerShims
Imports WelroDex.Cloud.Session

Namespace WelroDex
    Partial Public Class clsFormWrappers
        Partial Public Class frmRGEntitlements
            Inherits frmRGStaffList

            ''' <summary>
            ''' MakeDataTable runs first so StaffDataTable exists before columns and rows are added
            ''' to it; the loops below fill it across all sites.
            ''' </summary>
            Public Overrides Function GetData() As System.Data.DataTable

                MakeDataTable()

                ShowTotalsAtTop = True

                'View and Settings are clones
                Dim sDatabase As String = Username
                Dim oTempSettings As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
                Dim oTempAccess As clAccess = _comodMain.Clone(_comodFiles.Access)

                _comodLockForm.ForceReEnableControls(Nothing)

                Dim lProgressCount As Long = 0

                ' SRSites(False) is used as the site count, so iMaxSites is the last zero-based
                ' index into the selected-site keys.
                Dim iMaxSites As Integer = SRSites(False) - 1
                Dim sTempSite As String

                For X As Integer = 0 To iMaxSites

                    Try
                        sTempSite = SRSites.SelectedSitesList(True).Keys(X)

                        Dim StaffList As ObsaTo.Core.StaffList
                        Dim oSelectedPayGroups As ObsaTo.Core.PayGroup

                        Dim colCount As Integer

                        Dim staffListCount As Integer
                        Dim nCol As Integer
                        Dim newDatatable As DataTable

                        Dim StaffItem As ObsaTo.Core.StaffListItem

                        Dim sSite As clsSiteFiles = RosterHelpers.GetSiteFiles(Me, sTempSite, oTempSettings, oTempAccess)

                        IsValidSiteCode(sTempSite)

                        mPayLevels = _comodMain.Clone(sSite.Site_Pay_Levels_V1())

                        ' The site's pay groups are cloned before the active group for the current
                        ' time is chosen, so its columns are read from a copy.
                        oSelectedPayGroups = CType(GetActivePayGroups(_comodMain.Clone(CType(GetSitePayGroups(sSite, Me), ObsaTo.Core.PayGroups)), GetNow()), ObsaTo.Core.PayGroup)

                        Dim extracolumns As Integer = oSelectedPayGroups.Columns.Count - 1

                        Dim pass As Boolean
                        Dim bIncludeStaff As Boolean
                        Dim bAsSubSites As Boolean

                        ' Optional pay-group column names accumulate in _columnNames across sites
                        ' without duplicates, so the table ends up with the union of every site's
                        ' optional columns.
                        For colCount = 0 To extracolumns

                            If oSelectedPayGroups.Columns(colCount).IsOpt Then
                                If Not _columnNames.Contains(oSelectedPayGroups.Columns(colCount).Name) Then
                                    _columnNames.Add(oSelectedPayGroups.Columns(colCount).Name)
                                End If
                            End If

                        Next

                        'Build datatable structure for this company
                        newDatatable = StaffDataTable

                        Dim nMax1 As Integer = _columnNames.Count - 1

                        For nCol = 0 To nMax1
                            If Not newDatatable.Columns.Contains(_columnNames(nCol)) Then
                                newDatatable.Columns.Add(_columnNames(nCol))
                            End If
                        Next

                        newDatatable = Nothing

                        'Add staff to tempdatatable
                        IsValidSiteCode(sTempSite)
                        StaffList = sSite.Site_Stafflist()
                        GetSiteName(sSite)

                        ' Staff are reported by sub-site only when the check box is ticked and the
                        ' setting allows it; a location that is the payroll bureau under
                        ' centralised payroll always reports by sub-site.
                        bAsSubSites = IsChecked(GetReportAsSubsitesCheckBox(SRSites)) AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty

                        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                                bAsSubSites = True
                            End If
                        End If

                        If bAsSubSites Then
                            ' In sub-site mode the staff list is replaced by the adjusted list
                            ' built from the site and its original staff list.
                            StaffList = CType(AdjustForDummySites2(sSite, sSite.Site_Stafflist()), ObsaTo.Core.StaffList)
                        End If

                        For staffListCount = 0 To StaffList.Items.Count - 1

                            lProgressCount = lProgressCount + 1
                            ' Progress is reported per site (X + 1 of the site count) but is
                            ' refreshed for every staff item.
                            ShowProgress(X + 1, SRSites(False), CStr(GetString4(551822)))

                            StaffItem = StaffList.Items(staffListCount)

                            ' Employees outside the allowed departments are skipped only when the
                            ' site restricts departments and not all of them are accessible.
                            If HasRestrictedDepartments(sSite) Then
                                If Not sSite.AllDepartmentsAccessible() Then
                                    If Not sSite.EmployeeInAllowedDepts(StaffItem) Then
                                        Continue For
                                    End If
                                End If
                            End If

                            bIncludeStaff = True
                            pass = False

                            ' Base inclusion is current staff when that box is ticked, or
                            ' terminated staff when that box is ticked, and in either case the
                            ' employee's payroll type must also be ticked.
                            bIncludeStaff = chknonterminated.Checked AndAlso Not StaffItem.TerminationDate.Set
                            bIncludeStaff = bIncludeStaff OrElse (IsChecked(GetShowTerminatedCheckBox(Me)) And StaffItem.TerminationDate.Set)
                            bIncludeStaff = bIncludeStaff And ((StaffItem.IsNonPayroll AndAlso IsChecked(GetNonPayrollStaffCheckBox(Me))) Or (Not StaffItem.IsNonPayroll And IsChecked(GetIncludePayrollStaffCheckBox(Me))))

                            ' When a date-range filter is enabled it overrides the base inclusion:
                            ' pass becomes True only if the date is set and falls within the
                            ' range, and bIncludeStaff is cleared. Each enabled filter resets pass
                            ' to True, so the last enabled filter evaluated decides.
                            If CType(GetTermDateCheckBox(Me), uctGroupCheck)(False) Then
                                pass = True
                                bIncludeStaff = False

                                pass = pass And StaffItem.TerminationDate.Set AndAlso StaffItem.TerminationDate.Value >= dtptermdatestart.Value.Date
                                pass = pass And StaffItem.TerminationDate.Set AndAlso StaffItem.TerminationDate.Value <= CType(GetTermDateEndPicker(Me), DateTimePicker).Value.Date
                            End If

                            If CType(GetDobCheckBox(Me), uctGroupCheck)(False) Then
                                pass = True
                                bIncludeStaff = False

                                pass = pass And StaffItem.DOB.Set AndAlso StaffItem.DOB.Value >= GetDateValue(GetDobStartPicker(Me)).Date
                                pass = pass And StaffItem.DOB.Set AndAlso StaffItem.DOB.Value <= CType(GetDobEndPicker(Me), DateTimePicker).Value.Date
                            End If

                            If _chkStartdate(False) Then
                                pass = True
                                bIncludeStaff = False

                                pass = pass And StaffItem.StartDate.Set AndAlso StaffItem.StartDate.Value >= dtpstartdatestart.Value.Date
                                pass = pass And StaffItem.StartDate.Set AndAlso StaffItem.StartDate.Value <= GetDateValue(GetStartDateEndPicker(Me)).Date
                            End If

                            If BuildStaffRow(_comodFiles.GarviDex, StaffItem, sTempSite, IsChecked(GetRestrictToMainSiteCheckBox(Me)), bAsSubSites) Then
                                ' Precedence makes this (bIncludeStaff And Not pass) Or pass,
                                ' which equals bIncludeStaff Or pass. For example, with no date
                                ' filter, a current payroll employee with both boxes ticked gives
                                ' True Or False, so the row is added.
                                If bIncludeStaff And Not pass Or pass Then
                                    AddRow(StaffItem, sSite, sTempSite, oTempSettings, oTempAccess)
                                End If
                            End If

                        Next
                    Catch ex As Exception
                        ' On any failure the form is unlocked and both settings objects are
                        ' restored from the clones before the exception is rethrown.
                        RosterHelpers.UnlockForm(Nothing, sDatabase, True, False)
                        _comodFiles.GarviDex = _comodMain.Clone(oTempSettings)
                        _comodFiles.Access = _comodMain.Clone(oTempAccess)
                        Throw
                    End Try

                    RosterHelpers.UnlockForm(Nothing, sDatabase, True, False)
                Next

                Dim sSort As String = ""
                Dim sFilter As String = ""
                sSort = CStr(GetString4(537088))

                If StaffDataTable.Rows.Count > 0 Then
                    ' Select with an empty filter returns every row in the sort order. The Length
                    ' check matters because CopyToDataTable throws when given no rows.
                    Dim oRows As DataRow() = StaffDataTable.Select(sFilter, sSort)
                    If oRows.Length > 0 Then
                        StaffDataTable = oRows.CopyToDataTable()
                    Else
                        StaffDataTable.Rows.Clear()
                    End If
                End If

                SetReportGridactions()
                GridActions.addColumn(CStr(GetString4(514438)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True

                ' The settings and access objects are restored from the clones taken at the start,
                ' which undoes any changes made while processing the sites.
                _comodFiles.GarviDex = _comodMain.Clone(oTempSettings)
                _comodFiles.Access = _comodMain.Clone(oTempAccess)
                RosterHelpers.UnlockForm(Nothing, sDatabase, True, False)

                Return StaffDataTable

            End Function

        End Class
    End Class

End Namespace
