' Fills the staff edit form's accruals list and pay-rate grid, and handles a few of the form's
' events. LoadAccruals first lists every accrual of the selected pay group. When editing, it then
' lays the employee's stored accruals, read through the API, over that list. It computes each
' balance as at the accrue-as-at date, and shows or hides the accruals tab depending on whether
' any rows exist. PopulateRateGrid appends one rate row, growing the pay-code combo lists as
' needed, while FormatGridCell blanks zero or unreadable grid values and formats the rest as
' decimals.
Imports WelroDex.AccrualUtilsv2_0

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Populate grid"
    ''' <summary>
    ''' The list is cleared and rebuilt on every call, so rows never pile up across calls.
    ''' bSuppressWarn is only passed on to the API read. If the pay group text matches no group, the
    ''' list stays empty and the tab is removed if present.
    ''' </summary>
    Private Sub LoadAccruals(ByVal bSuppressWarn As Boolean)
        ' Loads the accruals for a given staff member, as set in 
        ' mStaffMemberToChange, into the accruals tab of the
        ' edit staff form

        Dim strAccruals As List(Of String)
        Dim iNumAccruals As Integer
        Dim iCol As Integer
        Dim sAccrualList As List(Of clAccruals.clAccrual)
        Dim newValue As ObsaTo.Core.AccrualsListItem
        Dim strRate As String
        Dim iAccruals As Integer
        Dim iAccrual As Integer

        Dim lvwItem As ListViewItem
        Dim iNumItems As Integer
        Dim iCount As Integer
        Dim iAccrualIndex As Integer

        Dim iLastItem As Integer
        Dim iItem As Integer
        Dim iStaffAccrual As Integer
        Dim strExcludeList As List(Of String)

        Dim iGroup As Integer

        lvwAccruals.Items.Clear()

        Dim aADate As Date = Nothing

        Try
            ' A value that cannot be converted is ignored, leaving aADate as Nothing.
            aADate = CDate(dteStart.Value)
        Catch

        End Try

        iGroup = mpayUse.IndexOfGroup(Me.cboPayGroup.Text)
        If iGroup <> -1 Then
            ' populate the accruals tab with all accruals for the appropriate group
            strAccruals = mpayUse.AccrualsForGroup(cboPayGroup.Text)
            ' Count - 1 is the loop's upper bound, so a group with no accruals makes the loop run
            ' zero times.
            iNumAccruals = strAccruals.Count - 1

            For iCol = 0 To iNumAccruals
                ' Each row gets an empty second subitem, so SubItems(1) exists when a balance is
                ' written to it later.
                lvwAccruals.Items.Add(strAccruals(iCol)).SubItems.Add("")
            Next iCol

            ' Names handled in the employee pass are recorded here so the second pass does not
            ' recompute them without the employee's adjustments.
            strExcludeList = New List(Of String)

            If mbForEdit Then
                sAccrualList = New List(Of clAccruals.clAccrual)
                newValue = Nothing

                ' When a store is required, accruals are read for the selected store's site name.
                ' With no store selected, strRate stays empty, nothing is read, and the employee
                ' pass adds no rows.
                If mbStoreReq Then
                    strRate = ""
                    If cboStore.SelectedKey Is Nothing = False Then
                        strRate = CType(cboStore.SelectedKey, SiteDetail).SiteName
                    End If

                    If strRate <> "" Then
                        ReadAccrualsForEmployeeAPI2_0(Me, strRate, mStaffMemberToChange.Mongo_Id, True, mFullStaffList, mpayUse, Nothing, newValue, bSuppressWarn)
                    End If
                Else
                    ' Without a store requirement, the first site in the site list is used.
                    ReadAccrualsForEmployeeAPI2_0(Me, _comodFiles.GarviDex.Sites.Item(0).SiteName, mStaffMemberToChange.Mongo_Id, True, mFullStaffList, mpayUse, Nothing, newValue, bSuppressWarn)
                End If

                ' If newValue is still Nothing after the read, sAccrualList stays the empty list
                ' created above and the loop below does nothing.
                If newValue IsNot Nothing Then
                    sAccrualList = ConvertToclAccrualsclAccrualListForPrinting(newValue)
                End If

                iAccruals = sAccrualList.Count - 1

                For iAccrual = 0 To iAccruals
                    ' go through each accrual
                    lvwItem = Nothing
                    iNumItems = lvwAccruals.Items.Count - 1
                    ' A linear search on exact row text; the first matching row wins.
                    For iCount = 0 To iNumItems
                        If lvwAccruals.Items(iCount).Text = sAccrualList(iAccrual).Name Then
                            ' have found the right item
                            lvwItem = lvwAccruals.Items(iCount)
                            Exit For
                        End If
                    Next iCount

                    ' An accrual the employee holds that is not in the group's list gets its own
                    ' row, again with an empty balance subitem.
                    If lvwItem Is Nothing Then
                        lvwItem = lvwAccruals.Items.Add(sAccrualList(iAccrual).Name)
                        lvwItem.SubItems.Add("")
                    End If

                    ' Balances are only computed when an accrue-as-at date is entered; otherwise
                    ' the balance column stays blank for these rows.
                    If dteAccrueAsAt.Value <> "" Then
                        ' get the current level the employee has for this accrual
                        iAccrualIndex = mpayUse.Groups.Item(iGroup).IndexOfAccrual(sAccrualList(iAccrual).Name)
                        ' The employee's accrual is not configured in this group, so no balance
                        ' can be worked out.
                        If iAccrualIndex = -1 Then
                            lvwItem.SubItems.Item(1).Text = ""
                        Else
                            ' account for weeks per year accruals when required
                            If IsWeeksPerYearBasis(mpayUse.Groups.Item(iGroup).Accruals.Item(iAccrualIndex).Basis) Then
                                ' Accruals on a weeks-per-year basis clear the balance column's
                                ' header text.
                                lvwAccruals.Columns(1).Text = ""
                            End If

                            ' The format is sFORMATASDECIMAL followed by one "0" per decimal
                            ' place, so RoundAccrualsToDP = 2 appends "00". This pass includes the
                            ' employee's stored adjustments.
                            lvwItem.SubItems.Item(1).Text = Format(GetHoursAtEndOfDay(mStaffMemberToChange.StartDate.Set _
                                                                                     , mStaffMemberToChange.StartDate.Value, mpayUse.Groups.Item(iGroup).Accruals.Item(iAccrualIndex), mpayUse _
                                                                                     , CDate(dteAccrueAsAt.Value), sAccrualList(iAccrual).Adjustments), sFORMATASDECIMAL & New String("0"c, mpayUse.RoundAccrualsToDP))
                        End If
                    End If

                    strExcludeList.Add(sAccrualList(iAccrual).Name)
                Next iAccrual
            End If

            ' Second pass: group accruals the employee has no stored record for are computed from
            ' the group settings alone, with an empty adjustment list.
            If dteAccrueAsAt.Value <> "" Then
                iLastItem = lvwAccruals.Items.Count - 1
                For iItem = 0 To iLastItem
                    If strExcludeList.Contains(lvwAccruals.Items(iItem).Text) = False Then
                        iStaffAccrual = mpayUse.Groups.Item(iGroup).IndexOfAccrual(lvwAccruals.Items(iItem).Text)
                        If iStaffAccrual = -1 Then
                            lvwAccruals.Items(iItem).SubItems.Item(1).Text = ""
                        Else
                            If IsWeeksPerYearBasis(mpayUse.Groups.Item(iGroup).Accruals.Item(iStaffAccrual).Basis) Then
                                lvwAccruals.Columns(1).Text = ""
                            End If

                            lvwAccruals.Items(iItem).SubItems.Item(1).Text = Format(GetHoursAtEndOfDay(mStaffMemberToChange.StartDate.Set _
                                                                                     , mStaffMemberToChange.StartDate.Value, mpayUse.Groups.Item(iGroup).Accruals.Item(iStaffAccrual), mpayUse _
                                                                                     , CDate(dteAccrueAsAt.Value), New List(Of clAccruals.clAdjust)), sFORMATASDECIMAL & New String("0"c, mpayUse.RoundAccrualsToDP))
                        End If
                    End If
                Next iItem
            End If
        End If

        ' The tab is only shown when it has rows, and it is skinned only when it is newly added.
        If lvwAccruals.Items.Count > 0 Then
            If tbcMain.TabPages.Contains(tabAccruals) = False Then
                tbcMain.TabPages.Add(tabAccruals)
                InvokeHelperAction()
            End If
        Else
            If tbcMain.TabPages.Contains(tabAccruals) Then
                tbcMain.TabPages.Remove(tabAccruals)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The accrual bases whose balance is shown in weeks, which clears the balance column
    ''' header. Both passes of LoadAccruals use this one list.
    ''' </summary>
    Private Shared Function IsWeeksPerYearBasis(ByVal basis As modEnums.enmAccrualBasis) As Boolean
        Select Case basis
            Case modEnums.enmAccrualBasis.accrue_weeks_per_year_worked, modEnums.enmAccrualBasis.accrue_fixed_weeks_per_year_worked, modEnums.enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Appends one row: bSelected goes to usrRows.Add with the values, and sTag is stored on the
    ''' new row's first cell. Column 2 holds the pay code and column 3 the parallel code.
    ''' </summary>
    Private Sub PopulateRateGrid(ByVal bSelected As Boolean, ByVal sTag As String, ByVal sRateName As String, ByVal sgRate As Single, ByVal sPayCode As String, ByVal sParallelCode As String, ByVal bEditable As Boolean)
        Dim dbMain As PayrollExporter.IAppInfo
        Dim bSkipList As Boolean
        Dim bHasColumn As Boolean
        Dim bSkipParallelList As Boolean
        Dim bHasParallelColumn As Boolean
        Dim dbParallel As PayrollExporter.IAppInfo

        dbMain = OpenPayrollFormat(_comodFiles.GarviDex.PayrollFormat)
        ' Starts True, so without an opened format no pay code is added to the combo list.
        ' TimesheetColumnTitle receives the flags, and a format reporting no column forces
        ' skipping again.
        bSkipList = True

        If dbMain IsNot Nothing Then
            bHasColumn = False
            dbMain.TimesheetColumnTitle(bHasColumn, bSkipList, "")
            If Not bHasColumn Then
                bSkipList = True
            End If
        End If

        If bSkipList = False AndAlso sPayCode <> "" Then
            ' A code is added to the combo list only once, so the row's value is always one of the
            ' choices.
            If grdRates.usrColumns(2).ComboList.Contains(sPayCode) = False Then
                grdRates.usrColumns(2).ComboList.Add(sPayCode)
            End If
        End If

        ' The parallel format is checked the same way, but only when parallel payrolls run.
        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            dbParallel = OpenPayrollFormat(_comodFiles.GarviDex.ParallelPayrollFormat)
            bSkipParallelList = True

            If dbParallel IsNot Nothing Then
                bHasParallelColumn = False
                dbParallel.TimesheetColumnTitle(bHasParallelColumn, bSkipParallelList, "")
                If Not bHasParallelColumn Then
                    bSkipParallelList = True
                End If
            End If

            If bSkipParallelList = False AndAlso sParallelCode <> "" Then
                If grdRates.usrColumns(3).ComboList.Contains(sParallelCode) = False Then
                    grdRates.usrColumns(3).ComboList.Add(sParallelCode)
                End If
            End If

            ' The parallel code is only included when parallel payrolls run, giving four values
            ' per row then and three otherwise.
            grdRates.usrRows.Add(bSelected, New Object() {sRateName, sgRate, sPayCode, sParallelCode})
        Else
            grdRates.usrRows.Add(bSelected, New Object() {sRateName, sgRate, sPayCode})
        End If

        ' Count - 1 is the row just added.
        grdRates.usrCells(0, grdRates.usrRows.Count - 1).Tag = sTag

        ' Rows that are not editable lock their code cells, including the parallel one when that
        ' column is in use.
        If Not bEditable Then
            grdRates.usrCells(2, grdRates.usrRows.Count - 1).ReadOnly = True
            If _comodFiles.GarviDex.RunningParallelPayrolls Then
                grdRates.usrCells(3, grdRates.usrRows.Count - 1).ReadOnly = True
            End If
        End If
    End Sub

#End Region

    Private Sub SetYesterdayDate(ByVal sender As Object, ByVal e As System.EventArgs)
        If chkTerminate(False) Then
            ' Now includes the time of day, so this is exactly one day earlier rather than
            ' midnight.
            dtpTerminate.Value = Now.AddDays(-1)
        End If
    End Sub

    Private Sub FormatGridCell(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        ' Column 0 and negative indices keep their raw value.
        If e.ColumnIndex <= 0 Then
            Exit Sub
        End If

        Dim sVal As Single = 0

        Try
            ' Strings: an empty string stays empty, "0.00" becomes blank and "3.5" is formatted as
            ' a decimal.
            If TypeOf (e.Value) Is String Then
                If e.Value <> "" Then
                    sVal = CSng(e.Value)
                    If sVal <> 0 Then
                        e.Value = Format(sVal, sFORMATASDECIMAL)
                    Else
                        e.Value = ""
                    End If
                End If
            Else
                ' Non-string values: zero is blanked, and anything else is converted to Single and
                ' formatted.
                If e.Value = 0 Then
                    e.Value = ""
                Else
                    sVal = CSng(e.Value)
                    e.Value = Format(sVal, sFORMATASDECIMAL)
                End If
            End If
        Catch ex As Exception
            ' Any conversion failure blanks the cell instead of raising during painting.
            e.Value = ""
        End Try
    End Sub

    ''' <summary>
    ''' The refresh button click is forwarded to PromptCredentialsAndRefreshColumns with False, the
    ''' main payroll format and the matching global setting.
    ''' </summary>
    Private Sub ExportPayrollToMyob(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDBRefresh.Click
        PromptCredentialsAndRefreshColumns(False, _comodFiles.GarviDex.PayrollFormat, _comodFiles.GlobalSettings.MYOB)
    End Sub
End Class
End Namespace
