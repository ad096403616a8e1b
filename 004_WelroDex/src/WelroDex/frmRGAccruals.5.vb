' Builds the accruals report table by walking each selected site, loading its files, accrual
' entries, optional future leave bookings and the pay group in effect now. For each staff entry
' and accrual it adds one summary row, and optionally one row per dated adjustment with a running
' total. After the loops it lays out grid columns for one of two layouts, sorts the rows and
' blanks zero values in two numeric columns. Rows go into AccrualTable through AddAccrualRow,
' which runs only after MakeDatatable has been called. The column layout and the sort order both
' follow the same accruals-under radio button.
Namespace WelroDex

Partial Public Class frmRGAccruals
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Returns AccrualTable after filling, sorting and post-processing it; the grid column setup
    ''' happens here too, so callers get both data and layout from one call.
    ''' </summary>
    Public Overrides Function GetData() As DataTable

        Dim sSiteID As String = ""
        Dim lsTemp As clGarviDexSettings
        Dim siteRulesAccess As clAccess
        Dim selectedStaff As SortedList(Of String, List(Of String))
        Dim iSiteCount As Integer
        Dim bSubSites As Boolean
        Dim iPos As Integer
        Dim sf As clsSiteFiles
        Dim groupIndex As Integer
        Dim leave As clLeave
        Dim accr As clAccruals
        Dim payGroup As clGroups.clPayGroup
        Dim dtTempDate As DateTime
        Dim funds As SortedList(Of String, Single)
        Dim sStaffName As String = ""
        Dim sDepartment As String = ""
        Dim accrualRole As String
        Dim sFunds As String
        Dim iMinutes As Integer
        Dim roleIndex As Integer
        Dim dtTerminated As DateTime
        Dim asAtDate As DateTime
        Dim iLastAccrual As Integer
        Dim sHoursAt As Single
        Dim sCost As Single
        Dim sRate As Single
        Dim sRunning As Single
        Dim sAdjustHours As Single
        Dim sComment As String
        Dim dtEffective As DateTime
        Dim bIsSet As Boolean
        Dim sAdjComment As String
        Dim sortedRows As DataRow()
        Dim iRow As Integer
        Dim sBooked As Single
        Dim accrualIndex As Integer
        Dim staffListItem As ObsaTo.Core.StaffListItem = Nothing
        Dim lower As Integer
        Dim iCurrent As Integer
        Dim iNew As Integer
        Dim col As clGRidActions.ClColumnProperties

        ShowTotalsAtTop = True

        ' The cloned settings and access object are made once and passed to GetSiteFiles for every
        ' site in the loop below.
        lsTemp = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        siteRulesAccess = CType(CloneAccess(_comodFiles.Access), clAccess)

        ' An empty selection means no staff filter; otherwise keys are site IDs and values are the
        ' staff codes chosen within that site.
        selectedStaff = _staffSelection.SelectedStaff

        ' Runs before the site loop because every AddAccrualRow call below writes into the table
        ' it prepares.
        MakeDatatable()

        ' The returned count bounds the loop, which indexes the keys of SelectedSitesList(False)
        ' by position.
        iSiteCount = _siteListSelection(False)

        ' Sub-site splitting needs both the report checkbox and the global setting, but the
        ' payroll-bureau block below turns it on regardless.
        bSubSites = IsCheckBoxChecked(GetReportAsSubsites(_siteListSelection)) AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty

        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                bSubSites = True
            End If
        End If

        For iPos = 0 To iSiteCount - 1

            ' The total is iSiteCount + 1, so the bar stops one step short inside the loop; with 3
            ' sites it shows 1/4, 2/4, 3/4.
            ShowProgress(iPos + 1, iSiteCount + 1, StringTable.StringTable.GetMessageText(551822))

            sSiteID = _siteListSelection.SelectedSitesList(False).Keys(iPos)

            ' Sites with no selected staff are skipped before any of their files are loaded.
            If selectedStaff.Count <> 0 Then
                If Not selectedStaff.ContainsKey(sSiteID) Then
                    Continue For
                End If
            End If

            sf = CompilerShims.RosterHelpers.GetSiteFiles(Me, sSiteID, lsTemp, siteRulesAccess)

            groupIndex = 0
            leave = Nothing

            ' Bookings are read from today up to 20 years ahead, not from the as-at date;
            ' Site_LeaveRoles is called before Site_Leave_V1.
            If chkIncludeBookings.Checked Then
                sf.Site_LeaveRoles(Me)
                leave = sf.Site_Leave_V1(Now.Date, Now.AddYears(20))
                If bSubSites Then
                    leave = CType(AdjustSiteFilesForDummySites(sf, leave), clLeave)
                End If
            End If

            ' Accruals are read as at the picked date; the transactions flag is passed so
            ' adjustments are available for the transaction rows below.
            accr = sf.Site_Accruals_V1(Me, dtAsAt.Value.Date, chkShowTransactions.Checked)
            If bSubSites Then
                accr = CType(AdjustSiteFilesForDummySites(sf, accr), clAccruals)
            End If

            GetSiteStaffList(sf)
            ' The pay group is resolved at the current time, not at the as-at date, and it serves
            ' both the bookings mapping and the accrual definitions.
            payGroup = CType(GetSiteGroups(sf, Me), clGroups).At(Now)

            ' This test comes after the staff list and groups are loaded, so a site without
            ' accruals still has those calls made.
            If accr Is Nothing Then
                Continue For
            End If

            ' The title is rewritten for each site that has accruals, so the last such site
            ' decides it when the last-timesheet option is on.
            ReportTitle = StringTable.StringTable.GetMessageText(551878) & Format(dtAsAt.Value, StringTable.StringTable.GetMessageText(551264))

            If chkShowAsAtLastTimeSheet.Checked Then
                ReportTitle = StringTable.StringTable.GetMessageText(551878) & Format(accr.EndDateOfLastTSProcessed.Date, StringTable.StringTable.GetMessageText(551264))
            End If

            For Each oStaff As clAccruals.clEntry In accr.Entries

                If selectedStaff.Count <> 0 Then
                    If Not selectedStaff.ContainsKey(sSiteID) Then
                        Continue For
                    End If
                    If Not selectedStaff(sSiteID).Contains(oStaff.StaffCode) Then
                        Continue For
                    End If
                End If

                staffListItem = Nothing
                staffListItem = sf.StaffRecord(oStaff.StaffCode)

                ' Terminated staff are dropped unless the checkbox is ticked; a missing staff
                ' record passes this and the department checks and is dropped at the null test
                ' below.
                If staffListItem IsNot Nothing AndAlso (Not chkShowTerminatedStaff.Checked AndAlso staffListItem.TerminationDate.Set) Then
                    Continue For
                End If

                'Filter on selected departments.
                If ShouldRestrictDepartments(sf) Then
                    If Not sf.AllDepartmentsAccessible() Then
                        If Not IsEmployeeInAllowedDepartments(sf, staffListItem) Then
                            Continue For
                        End If
                    End If
                End If

                If staffListItem Is Nothing Then
                    Continue For
                End If

                ' For this staff member, funds sums booked leave minutes keyed by the Accrue value
                ' of the pay-group role each booking split uses.
                funds = New SortedList(Of String, Single)

                If leave IsNot Nothing AndAlso leave.Items.Count > 0 Then

                    accrualRole = ""

                    For leaveIdx As Integer = 0 To leave.Items.Count - 1

                        If leave.Items(leaveIdx).StaffCode = staffListItem.Code Then

                            For leaveID As Integer = 0 To leave.Items(leaveIdx).LeaveReqs.Count - 1

                                For lineI As Integer = 0 To leave.Items(leaveIdx).LeaveReqs(leaveID).Splits.Count - 1

                                    accrualRole = leave.Items(leaveIdx).LeaveReqs(leaveID).Splits(lineI).Role
                                    iMinutes = GetPeriodMinutes(leave.Items(leaveIdx).LeaveReqs(leaveID).Splits(lineI).Span)

                                    ' Splits whose role is not found in the staff member's pay
                                    ' group add nothing to funds.
                                    roleIndex = payGroup.IndexOfRole(accrualRole, staffListItem.PayGroup)

                                    If roleIndex >= 0 Then

                                        sFunds = payGroup.Roles(roleIndex).Accrue

                                        If funds.ContainsKey(sFunds) = False Then
                                            funds.Add(sFunds, 0)
                                        End If

                                        funds(sFunds) += iMinutes

                                    End If

                                Next

                            Next

                        End If

                    Next

                End If

                ' A pay group missing from the current groups gives a negative index, and that
                ' staff member is skipped after name and department are worked out.
                groupIndex = payGroup.IndexOfGroup(staffListItem.PayGroup)

                sStaffName = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(sSiteID, staffListItem, IsRadioChecked(GetSurnameFirstNameRadio(Me)), False, False, False, False, False, False, False)

                sDepartment = ""
                ' Only the first department listed for this site is shown.
                If staffListItem.SiteInfo(sSiteID).Departments.Count > 0 Then
                    sDepartment = CStr(staffListItem.SiteInfo(sSiteID).Departments(0))
                End If

                If groupIndex < 0 Then
                    Continue For
                End If

                For Each oAccrual As clAccruals.clAccrual In oStaff.Accruals

                    ' The 1/1/1900 value stands for "not terminated" in the summary row.
                    dtTerminated = #1/1/1900#

                    asAtDate = dtAsAt.Value

                    ' Precedence for the as-at date: termination date when it comes earlier, then
                    ' last processed timesheet, then the picked date. Both overrides add a day. For
                    ' example, a last timesheet ending on the 14th gives the 15th, so adjustments
                    ' dated the 14th pass the "< asAtDate" test below.
                    If chkShowAsAtLastTimeSheet.Checked Then
                        dtTempDate = accr.EndDateOfLastTSProcessed.Date
                        asAtDate = dtTempDate.AddDays(1)
                    End If

                    If staffListItem.TerminationDate.Set Then
                        dtTerminated = staffListItem.TerminationDate.Value
                        If dtTerminated.AddDays(1) < asAtDate Then
                            asAtDate = dtTerminated.AddDays(1)
                        End If
                    End If

                    ' Linear search of the group's accrual definitions by name; an accrual with no
                    ' matching definition produces no rows at all.
                    accrualIndex = -1
                    iLastAccrual = payGroup.Groups(groupIndex).Accruals.Count - 1

                    For lower = 0 To iLastAccrual
                        If payGroup.Groups(groupIndex).Accruals(lower).Name = oAccrual.Name Then
                            accrualIndex = lower
                            Exit For
                        End If
                    Next

                    If accrualIndex < 0 Then
                        Continue For
                    End If

                    ' The balance comes from the group's accrual definition, the staff start date,
                    ' the as-at date and the entry's adjustments, worked out at end of that day.
                    sHoursAt = AccrualUtilsv2_0.modAPIAccrualv2_0.GetHoursAtEndOfDay(staffListItem.StartDate.Set, staffListItem.StartDate.Value, payGroup.Groups(groupIndex).Accruals(accrualIndex), payGroup, asAtDate, oAccrual.Adjustments)

                    sBooked = 0
                    ' Bookings are looked up by accrual name among the funds keys; with no match
                    ' the booked figure stays zero.
                    If funds.ContainsKey(oAccrual.Name) Then
                        sBooked = funds(oAccrual.Name)
                    End If

                    sCost = 0
                    sRate = 0

                    ' Rate and cost stay zero unless both the estimated-cost box is ticked and
                    ' financials are visible; for example, a rate of 30 and 12.5 hours give a cost
                    ' of 375.
                    If IsCheckBoxChecked(GetIncludeEstimatedCostBox(Me)) Then
                        If CompilerShims.RosterHelpers.CanSeeFinancials() Then
                            sRate = staffListItem.BaseHourlyRate
                            sCost = sRate * sHoursAt
                        End If
                    End If

                    ' The summary row has an empty comment and zero adjustment, while the
                    ' transaction rows below have zero rate, hours, cost and booked, so the totals
                    ' of the two kinds don't mix.
                    AddAccrualRow(sSiteID, oStaff.StaffCode, sStaffName, sRate, sf.SiteName(), sDepartment, oAccrual.Name, sHoursAt, sCost, sBooked, asAtDate, "", 0, dtTerminated)

                    If chkShowTransactions.Checked Then

                        ' The sort is in place and by effective date, so the running total below
                        ' follows time order.
                        oAccrual.Adjustments.Sort(Function(adj1, adj2) adj1.Effective.CompareTo(adj2.Effective))

                        sRunning = 0

                        For adjIdx As Integer = 0 To oAccrual.Adjustments.Count - 1

                            ' Minutes become hours rounded to two places: 90 gives 1.5 and 100
                            ' gives 1.67.
                            sAdjustHours = CSng(Math.Round(oAccrual.Adjustments(adjIdx).Minutes / 60.0F, 2))
                            sComment = oAccrual.Adjustments(adjIdx).Comment
                            dtEffective = oAccrual.Adjustments(adjIdx).Effective

                            ' Only adjustments dated before the as-at date are listed, matching
                            ' the day added to the as-at date above.
                            If dtEffective < asAtDate Then

                                bIsSet = False

                                Select Case oAccrual.Adjustments(adjIdx).Type

                                    Case modEnums.enmAdjustType.SET_TO_VALUE

                                        ' Running and target values are compared as whole
                                        ' hundredths to avoid float mismatch: a running 7.5
                                        ' against a set of 7.5 gives 750 = 750, so no row is
                                        ' written.
                                        iCurrent = CInt(Math.Round(sRunning, 2) * 100)
                                        iNew = CInt(sAdjustHours * 100)
                                        ' The new value is formatted with a string-table format
                                        ' and read back with Val before it is added to the running
                                        ' total.
                                        sAdjustHours = CSng(Val(Format(sAdjustHours, StringTable.StringTable.GetMessageText(17134))))

                                        ' When the running total differs and isn't zero, an offset
                                        ' row of minus the running total comes first; for example,
                                        ' running 4 against a set of 7.5 writes -4, and then +7.5
                                        ' follows.
                                        If iCurrent = iNew Then
                                            bIsSet = True
                                        ElseIf sRunning <> 0 Then
                                            sComment = StringTable.StringTable.GetMessageText(551934)
                                            AddAccrualRow(sSiteID, oStaff.StaffCode, sStaffName, 0, sf.SiteName(), sDepartment, oAccrual.Name, 0, 0, 0, dtEffective, sComment, -sRunning, #1/1/1900#)
                                        End If

                                        ' Resetting before the shared addition below leaves the
                                        ' running total equal to the set value.
                                        sRunning = 0

                                        sAdjComment = oAccrual.Adjustments(adjIdx).Comment
                                        If sAdjComment = "" Then
                                            sAdjComment = StringTable.StringTable.GetMessageText(551968)
                                        End If

                                        sComment = StringTable.StringTable.GetMessageText(551996) & sAdjComment

                                    Case modEnums.enmAdjustType.SUBTRACT_VALUE

                                        ' Subtractions are negated here; any other adjustment type
                                        ' is added as it stands.
                                        sAdjustHours = -1 * sAdjustHours

                                End Select

                                sRunning += sAdjustHours

                                ' A set that matches the running total still updates it but writes
                                ' no row.
                                If Not bIsSet Then
                                    AddAccrualRow(sSiteID, oStaff.StaffCode, sStaffName, 0, sf.SiteName(), sDepartment, oAccrual.Name, 0, 0, 0, dtEffective, sComment, sAdjustHours, #1/1/1900#)
                                End If

                            End If

                        Next

                    End If

                Next

            Next

        Next

        ' The columns are rebuilt only after all rows exist, because the per-accrual layout loops
        ' over AccrualNames.
        ResetColumns2(GridActions)

        ' The first column both groups the rows and starts a new page per value.
        col = GridActions.addColumn(StringTable.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        col.PageBreak = True
        col.GroupBy = True

        GridActions.addColumn(StringTable.StringTable.GetMessageText(67442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn(StringTable.StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        ' This column is private except when terminated staff are being shown.
        GridActions.addColumn(StringTable.StringTable.GetMessageText(320686), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = Not chkShowTerminatedStaff.Checked

        ' With the radio checked, accruals share common columns; otherwise each accrual name gets
        ' its own set of four columns.
        If IsRadioChecked(GetAccrualsUnderRadio(Me)) Then

            col = GridActions.addColumn(StringTable.StringTable.GetMessageText(272256), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            col.PageBreak = False
            col.GroupBy = True

            col = GridActions.addColumn(StringTable.StringTable.GetMessageText(321076), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            SetColumnNumericAction(col, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
            col.ColumnFormat = StringTable.StringTable.GetMessageText(552036)

            ' With transactions on, the accrual name column also groups, so each accrual's
            ' adjustment rows sit under it with their own totalled column.
            If chkShowTransactions.Checked Then

                col = GridActions.addColumn(StringTable.StringTable.GetMessageText(551570), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                col.PageBreak = False
                col.GroupBy = True

                col = GridActions.addColumn(StringTable.StringTable.GetMessageText(551690), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                SetColumnNumericAction(col, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
                col.ColumnFormat = StringTable.StringTable.GetMessageText(496520)

            Else

                col = GridActions.addColumn(StringTable.StringTable.GetMessageText(551570), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                col.PageBreak = False
                col.GroupBy = False

            End If

            col = GridActions.addColumn(StringTable.StringTable.GetMessageText(551598), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            SetColumnNumericAction(col, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
            col.ColumnFormat = StringTable.StringTable.GetMessageText(496520)

            col = GridActions.addColumn(StringTable.StringTable.GetMessageText(551628), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            SetColumnNumericAction(col, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
            col.ColumnFormat = StringTable.StringTable.GetMessageText(552036)

            col = GridActions.addColumn(StringTable.StringTable.GetMessageText(551726), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ' The bookings column is shown only when bookings were loaded, since otherwise every
            ' value in it is zero.
            SetColumnVisible(col, chkIncludeBookings.Checked)
            SetColumnNumericAction(col, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
            col.ColumnFormat = StringTable.StringTable.GetMessageText(496520)

        Else

            ' Each accrual name adds hours, cost, a shared string-table column and bookings, the
            ' last of which is visible only with bookings included.
            For Each sAccrualName As String In AccrualNames

                col = GridActions.addColumn(sAccrualName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                SetColumnNumericAction(col, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
                col.ColumnFormat = StringTable.StringTable.GetMessageText(496520)

                col = GridActions.addColumn(sAccrualName & StringTable.StringTable.GetMessageText(551754), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                SetColumnNumericAction(col, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
                col.ColumnFormat = StringTable.StringTable.GetMessageText(552036)

                col = GridActions.addColumn(StringTable.StringTable.GetMessageText(551788), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                SetColumnNumericAction(col, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
                col.ColumnFormat = StringTable.StringTable.GetMessageText(552036)

                col = GridActions.addColumn(sAccrualName & StringTable.StringTable.GetMessageText(551770), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                SetColumnVisible(col, chkIncludeBookings.Checked)
                SetColumnNumericAction(col, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
                col.ColumnFormat = StringTable.StringTable.GetMessageText(496520)

            Next

        End If

        GridActions.ShowGrandTotal = True

        ' Both branches sort with a string-table sort expression, and the table is replaced only
        ' when the Select returned rows.
        If AccrualTable.Rows.Count > 0 Then

            If CType(GetAccrualsUnderRadio(Me), RadioButton).Checked Then

                sortedRows = AccrualTable.Select("", StringTable.StringTable.GetMessageText(552058))
                If sortedRows.Length > 0 Then
                    AccrualTable = sortedRows.CopyToDataTable()
                End If

            Else

                sortedRows = AccrualTable.Select("", StringTable.StringTable.GetMessageText(537088))
                If sortedRows.Length > 0 Then
                    AccrualTable = sortedRows.CopyToDataTable()
                End If

            End If

        End If

        ' Form controls are re-enabled before the final pass over the rows.
        _comodLockForm.ForceReEnableControls(Nothing)

        For iRow = 0 To AccrualTable.Rows.Count - 1

            Try
                ' A zero is replaced by DBNull so the cell shows blank; any exception from the
                ' comparison or the assignment is ignored and the cell is left unchanged.
                If AccrualTable.Rows(iRow)(StringTable.StringTable.GetMessageText(551598)) = 0 Then
                    AccrualTable.Rows(iRow)(StringTable.StringTable.GetMessageText(551598)) = DBNull.Value
                End If
            Catch ex As Exception
            End Try

            Try
                ' The same zero-to-blank step for the second numeric column, with the same
                ' swallowed exceptions.
                If AccrualTable.Rows(iRow)(StringTable.StringTable.GetMessageText(551628)) = 0 Then
                    AccrualTable.Rows(iRow)(StringTable.StringTable.GetMessageText(551628)) = DBNull.Value
                End If
            Catch ex As Exception
            End Try

        Next

        Return AccrualTable

    End Function

End Class

End Namespace
