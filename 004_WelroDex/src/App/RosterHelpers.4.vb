' Builds and fills a week or fortnight roster grid for one staff member, with daily wage and hours
' figures grouped by cost centre or department. The routine picks a pay group and award, then
' loads two submitted-timesheet snapshots. The first, dataHolder, comes from the saved timesheet
' for a normal roster and is empty otherwise. The second, dataAtWork, is rebuilt day by day from
' the roster group. It then creates the grid's columns, accumulates wages per cost centre from
' dataAtWork's rows, and hands blocks of rows to RosterPrintHelper. Each block is spaceRequired
' rows tall, with a final totals block when editing is allowed.
Imports WelroDex
Imports WelroDex.Cloud.Session
Imports WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0
Imports ObsaTo.Core
Imports RosterPrinting2

Namespace App
Partial Module RosterHelpers


    ''' <summary>
    ''' Fills dataGrid in place and may set spaceRequired, the number of grid rows in each
    ''' cost-centre block. spaceRequired is changed only when ShowXLottoFigures is on; otherwise the
    ''' caller's value is used unchanged for every block offset below.
    ''' </summary>
    Public Sub BuildRosterGrid(ByVal clientVersion As String,
                               ByVal parentForm As Form,
                               ByVal dateStartOfWeek As Date,
                               ByRef dataGrid As DataGridView,
                               ByVal currentGroup As clRoster,
                               ByVal allowEdit As Boolean,
                               ByVal currentStaff As clStaff,
                               ByRef submittedTimesheet As clSubmitted,
                               ByRef spaceRequired As Integer,
                               ByVal autoInsertToTimesheetType As enumRosterType,
                               ByVal useExistingAwardRate As Boolean)

        ' Row positions inside one cost-centre block, counted from the block's first row; the
        ' pay-code and break rows follow the same pattern.
        Dim rosterc1 As Integer
        Dim rosterc2 As Integer
        Dim rosterp1 As Integer
        Dim rosterp2 As Integer

        Dim rosterPayCodec1 As Integer
        Dim rosterPayCodec2 As Integer
        Dim rosterPayCodep1 As Integer
        Dim rosterPayCodep2 As Integer

        Dim rosterBreakc1 As Integer
        Dim rosterBreakc2 As Integer
        Dim rosterBreakp1 As Integer
        Dim rosterBreakp2 As Integer

        Dim costCentres As List(Of String)

        Dim timesheetAtWork As Boolean
        Dim hasManualColumn As Boolean

        Dim payGroup1 As clGroups.clPayGroup
        Dim dataHolder As clSubmitted
        Dim dataAtWork As clSubmitted
        Dim fourWeekTS As clSubmitted
        Dim groupTS As clSubmitted

        Dim currentAward As CustomisedAward

        Dim col As DataGridViewColumn

        Dim wageRates(,) As Single
        Dim wageRate() As Single
        Dim totalWageRates(,) As Single
        Dim totalWageRate() As Single
        Dim totalOffset As Integer

        Dim _Timesheet As Timesheet

        ' Default layout: rosterc1 is -1, so it points at no real row, and the rows run 0 to 10.
        ' When ShowXLottoFigures is on, every position moves down by two (c1 becomes 1, breakp2
        ' becomes 12) and the block height becomes 13. This leaves rows 0 and 1 free for the extra
        ' figures.
        rosterc1 = -1
        rosterc2 = 0
        rosterp1 = 1
        rosterp2 = 2

        rosterPayCodec1 = 3
        rosterPayCodec2 = 4
        rosterPayCodep1 = 5
        rosterPayCodep2 = 6

        rosterBreakc1 = 7
        rosterBreakc2 = 8
        rosterBreakp1 = 9
        rosterBreakp2 = 10

        If _comodFiles.GarviDex.ShowXLottoFigures Then
            spaceRequired = 13

            rosterc1 = 1
            rosterc2 = 2
            rosterp1 = 3
            rosterp2 = 4

            rosterPayCodec1 = 5
            rosterPayCodec2 = 6
            rosterPayCodep1 = 7
            rosterPayCodep2 = 8

            rosterBreakc1 = 9
            rosterBreakc2 = 10
            rosterBreakp1 = 11
            rosterBreakp2 = 12
        End If

        ' A normal roster takes the group in force at the start of the shown week; every other
        ' roster type takes the pay group in force now.
        payGroup1 = CType(If(autoInsertToTimesheetType = enumRosterType.NORMAL_ROSTER,
                             GetGroupAt(_comodFiles.Groups, dateStartOfWeek),
                             _comodFiles.Groups.GetPayGroupAt(GetCurrentTime())), clGroups.clPayGroup)

        ' The base timesheet is fetched only when the pay group uses four-week overtime; otherwise
        ' an empty clSubmitted is passed along. The fortnightly flag is inverted before it is
        ' passed.
        fourWeekTS = If(payGroup1.UseFourWkOT,
                        _comodMain.GetEightWeekOrFourWeekOr2WeekBaseTS(Nothing, True, "", Not _comodFiles.GarviDex.FortnightlyRoster, dateStartOfWeek, Nothing, False, False).FourWeekTS,
                        New clSubmitted)

        groupTS = CType(ShowFormForDate(Nothing, dateStartOfWeek, False), clSubmitted)
        ' Starting award, read from the customised award batches. For a normal roster it is
        ' replaced below by the one UseCustomisedAward picks for the saved timesheet.
        currentAward = _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward

        ' Only a normal roster reads the user's saved submission or timesheet for this week into
        ' dataHolder. Other roster types leave dataHolder as a fresh, empty clSubmitted.
        If autoInsertToTimesheetType = enumRosterType.NORMAL_ROSTER Then
            _Timesheet = Nothing
            dataHolder = Nothing
            timesheetAtWork = False
            ' ReadSubmittedOrTimesheet fills _Timesheet, dataHolder and timesheetAtWork by
            ' reference. That is why they are reset to Nothing or False just before the call.
            _comodSerialise.ReadSubmittedOrTimesheet(Nothing, modSession.Username, dateStartOfWeek, _Timesheet, dataHolder, False, True, timesheetAtWork, False)
            currentAward = CType(UseCustomisedAward(_Timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), CustomisedAward)

            ' Replaces whatever dataHolder the read returned with a printing-ready conversion of
            ' _Timesheet.
            dataHolder = ConvertToclSubmittedForPrinting(dateStartOfWeek, _Timesheet, False, Nothing)
            ' Pay minutes are allocated only when the read reported timesheetAtWork as False.
            If Not timesheetAtWork Then
                dataHolder.AllocateAllPaidShiftsToPayMinutes(parentForm,
                                                             modSession.Username,
                                                             currentStaff,
                                                             dateStartOfWeek,
                                                             True,
                                                             groupTS,
                                                             currentGroup,
                                                             CType(IIf(autoInsertToTimesheetType = enumRosterType.NORMAL_ROSTER, fourWeekTS, Nothing), modSubmitted.EightFourTwoWeekBaseTS),
                                                             useExistingAwardRate,
                                                             Not _comodFiles.GarviDex.FortnightlyTimesheet,
                                                             currentAward,
                                                             False)
            End If
        Else
            dataHolder = New clSubmitted
        End If

        ' The grid stays hidden while it is built. Users cannot add, delete or resize rows or
        ' columns, and cells go into edit mode on entry.
        With dataGrid
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            .Visible = False
            .Name = LookupText(618676)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = False
            .ColumnHeadersHeight = 40
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .EditMode = DataGridViewEditMode.EditOnEnter
            .MultiSelect = False
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .RowHeadersWidth = 120
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .ShowEditingIcon = False
        End With

        ' The upper bound is inclusive, so this makes 8 columns for a week or 15 for a fortnight.
        ' Columns 0 to 6 (or 0 to 13) are dated from dateStartOfWeek; the last one is a read-only
        ' column with a fixed header.
        For colIndex As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
            col = New DataGridViewColumn
            ' IIf returns an Object, so this comparison is late-bound against colIndex. For a week
            ' it is true only at colIndex 7.
            If colIndex = IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) Then
                col.HeaderText = LookupText(181262)
                col.ReadOnly = True
            Else
                col.HeaderText = Format(dateStartOfWeek.AddDays(colIndex), LookupText(246070))
                col.ReadOnly = False
            End If
            col.Name = StringTable.StringTable.GetMessageText(836092) & colIndex.ToString
            col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            col.DefaultCellStyle.Format = ""
            col.CellTemplate = New DataGridViewTextBoxCell
            col.CellTemplate.Style.Format = ""
            col.Width = 70
            ' The tag holds the column's own index, so later code can map a grid column back to a
            ' day offset.
            col.Tag = colIndex
            dataGrid.Columns.Add(col)
        Next

        ' Builds a fresh snapshot from the roster itself, separate from dataHolder, using the pay
        ' group's columns.
        dataAtWork = New clSubmitted
        dataAtWork.InitialiseColumns(payGroup1)

        ' One pass per roster day: 0 to 6, or 0 to 13 when the roster is fortnightly.
        For dayIndex As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
            ' Public and local holiday parts are set only for normal rosters; other roster types
            ' keep whatever InitialiseColumns left.
            If autoInsertToTimesheetType = enumRosterType.NORMAL_ROSTER Then
                dataAtWork.DayPHParts(dayIndex) = _comodMain.GetDaysParts(dateStartOfWeek.AddDays(dayIndex), _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
            End If
            dataAtWork.UpdateDay(currentStaff, New List(Of String), dateStartOfWeek, dayIndex, currentGroup, Nothing, Nothing, True, _comodFiles.LocOpts.ShowSurnameLast, True, Nothing)
        Next

        ' If the day updates left no staff entries, the snapshot falls back to the staff member
        ' passed in, so later wage accumulation has someone to use.
        If CountStaffEntries(dataAtWork.Staff) = 0 Then
            dataAtWork.Staff = currentStaff
        End If

        ' The four-week base is passed only for a normal roster; other roster types pass Nothing.
        dataAtWork.AllocateAllPaidShiftsToPayMinutes(parentForm,
                                                     modSession.Username,
                                                     currentStaff,
                                                     dateStartOfWeek,
                                                     True,
                                                     groupTS,
                                                     currentGroup,
                                                     CType(IIf(autoInsertToTimesheetType = enumRosterType.NORMAL_ROSTER, fourWeekTS, Nothing), modSubmitted.EightFourTwoWeekBaseTS),
                                                     useExistingAwardRate,
                                                     Not _comodFiles.GarviDex.FortnightlyTimesheet,
                                                     currentAward,
                                                     False)

        ' Searches for the first column flagged as manual and stops there; one is enough to
        ' trigger the second pass.
        hasManualColumn = False
        For manualIndex As Integer = 0 To dataAtWork.Columns.Count - 1
            If dataAtWork.Columns(manualIndex).IsManual Then
                hasManualColumn = True
                Exit For
            End If
        Next

        ' With a manual column present, the rows are filled in and minutes are allocated a second
        ' time, now over the filled rows.
        If hasManualColumn Then
            FillSubmittedRows(dataAtWork)
            dataAtWork.AllocateAllPaidShiftsToPayMinutes(parentForm,
                                                         modSession.Username,
                                                         currentStaff,
                                                         dateStartOfWeek,
                                                         True,
                                                         groupTS,
                                                         currentGroup,
                                                         CType(IIf(autoInsertToTimesheetType = enumRosterType.NORMAL_ROSTER, fourWeekTS, Nothing), modSubmitted.EightFourTwoWeekBaseTS),
                                                         useExistingAwardRate,
                                                         Not _comodFiles.GarviDex.FortnightlyTimesheet,
                                                         currentAward,
                                                         False)
        End If

        costCentres = New List(Of String)
        ' Cost centres are used only when both UseCostCentres and ForceSalesByCostCentre are set;
        ' otherwise the grid is split by department name instead.
        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
            costCentres = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.CostCentres)
        Else
            costCentres = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.GetAllDepartmentNames)
        End If

        ' 14 rate slots (indices 0 to 13) per cost centre. Without edit rights, both arrays shrink
        ' to a single column. In that case everything accumulates into one column and is shown as
        ' one block.
        ReDim wageRates(13, costCentres.Count - 1)
        ReDim wageRate(costCentres.Count - 1)

        If Not allowEdit Then
            ReDim wageRates(13, 0)
            ReDim wageRate(0)
        End If

        ' Each row of dataAtWork adds its wages into wageRates and wageRate, indexed by cost
        ' centre.
        For rowIndex As Integer = 0 To dataAtWork.Rows.Count - 1
            RosterPrintHelper.AccumulateStaffWage(modSession.Username, dataAtWork.Staff, dataAtWork.Rows(rowIndex), dataAtWork.Columns, currentAward, wageRates, wageRate)
        Next

        ' Edit mode lays out one block per cost centre and then a totals block. View mode, in the
        ' Else branch, shows a single block at row 0.
        If allowEdit Then
            ' The totals arrays hold one column, summed across every cost centre in the loop
            ' below.
            ReDim totalWageRates(13, 0)
            ReDim totalWageRate(0)

            For costCentreIndex As Integer = 0 To costCentres.Count - 1
                totalWageRate(0) += wageRate(costCentreIndex)
                For rateIndex As Integer = 0 To 13
                    totalWageRates(rateIndex, 0) += wageRates(rateIndex, costCentreIndex)
                Next

                ' The last argument is true only for the first cost centre. The block index tells
                ' the helper which slice of wageRates to show.
                RosterPrintHelper.FillRosterGrid(parentForm,
                                                 currentGroup,
                                                 payGroup1,
                                                 wageRates,
                                                 wageRate,
                                                 costCentreIndex,
                                                 dataGrid,
                                                 spaceRequired,
                                                 rosterp1,
                                                 rosterp2,
                                                 rosterPayCodec1,
                                                 rosterPayCodec2,
                                                 rosterPayCodep1,
                                                 rosterBreakc1,
                                                 rosterPayCodep2,
                                                 rosterBreakc2,
                                                 rosterBreakp1,
                                                 rosterBreakp2,
                                                 allowEdit,
                                                 dataHolder,
                                                 False,
                                                 costCentreIndex = 0)

                ' Block offset is costCentreIndex times spaceRequired. For example, with 13 rows
                ' per block, cost centre 2 starts at grid row 26.
                For costDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                    RosterPrintHelper.ShowRosterPeriod(parentForm, costCentreIndex * spaceRequired, rosterp2, rosterc2, rosterPayCodec2, costDay, dataGrid, allowEdit)
                    RosterPrintHelper.ShowRosterPeriod(parentForm, costCentreIndex * spaceRequired, rosterPayCodec1, rosterp1, rosterPayCodep1, costDay, dataGrid, allowEdit)
                Next
            Next

            ' The totals block sits right after the last cost-centre block. With 3 cost centres
            ' and 13 rows each, it starts at row 39.
            totalOffset = spaceRequired * costCentres.Count

            ' Index costCentres.Count points past the last real centre. The second-to-last
            ' argument is True only here, marking this call as the totals block.
            RosterPrintHelper.FillRosterGrid(parentForm,
                                             currentGroup,
                                             payGroup1,
                                             totalWageRates,
                                             totalWageRate,
                                             costCentres.Count,
                                             dataGrid,
                                             spaceRequired,
                                             rosterp1,
                                             rosterp2,
                                             rosterPayCodec1,
                                             rosterPayCodec2,
                                             rosterPayCodep1,
                                             rosterBreakc1,
                                             rosterPayCodep2,
                                             rosterBreakc2,
                                             rosterBreakp1,
                                             rosterBreakp2,
                                             allowEdit,
                                             dataHolder,
                                             True,
                                             True)

            ' Fills each day of the totals block. Rows 0 and rosterc1 are averaged only when
            ' ShowXLottoFigures is on, because rosterc1 is -1 otherwise.
            For totalDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                If _comodFiles.GarviDex.ShowXLottoFigures Then
                    RosterPrintHelper.FillDepartmentAverages(totalDay, 0, spaceRequired, dataGrid)
                    RosterPrintHelper.FillDepartmentAverages(totalDay, rosterc1, spaceRequired, dataGrid)
                End If
                RosterPrintHelper.FillDepartmentAverages(totalDay, rosterc2, spaceRequired, dataGrid)
                RosterPrintHelper.FillDepartmentAverages(totalDay, rosterp1, spaceRequired, dataGrid)
                RosterPrintHelper.FillDepartmentAverages(totalDay, rosterp2, spaceRequired, dataGrid)
                RosterPrintHelper.FillDepartmentAverages(totalDay, rosterPayCodec1, spaceRequired, dataGrid)
                ' Rows rosterPayCodec2 and rosterPayCodep1 get no FillDepartmentAverages call.
                ' They appear only as the last row argument of these two ShowRosterPeriod calls.
                RosterPrintHelper.ShowRosterPeriod(parentForm, totalOffset, rosterp2, rosterc2, rosterPayCodec2, totalDay, dataGrid, allowEdit)
                RosterPrintHelper.ShowRosterPeriod(parentForm, totalOffset, rosterPayCodec1, rosterp1, rosterPayCodep1, totalDay, dataGrid, allowEdit)
                RosterPrintHelper.FillDepartmentAverages(totalDay, rosterPayCodep2, spaceRequired, dataGrid)
                RosterPrintHelper.FillDepartmentAverages(totalDay, rosterBreakc1, spaceRequired, dataGrid)
                RosterPrintHelper.FillDepartmentAverages(totalDay, rosterBreakc2, spaceRequired, dataGrid)
                RosterPrintHelper.FillDepartmentAverages(totalDay, rosterBreakp1, spaceRequired, dataGrid)
                RosterPrintHelper.FillDepartmentAverages(totalDay, rosterBreakp2, spaceRequired, dataGrid)
            Next
        Else
            ' View mode: one block at index 0, not a totals block, marked as the first block,
            ' using the single-column wage arrays built above.
            RosterPrintHelper.FillRosterGrid(parentForm,
                                             currentGroup,
                                             payGroup1,
                                             wageRates,
                                             wageRate,
                                             0,
                                             dataGrid,
                                             spaceRequired,
                                             rosterp1,
                                             rosterp2,
                                             rosterPayCodec1,
                                             rosterPayCodec2,
                                             rosterPayCodep1,
                                             rosterBreakc1,
                                             rosterPayCodep2,
                                             rosterBreakc2,
                                             rosterBreakp1,
                                             rosterBreakp2,
                                             allowEdit,
                                             dataHolder,
                                             False,
                                             True)

            ' The same two ShowRosterPeriod calls per day as in edit mode, but always at offset 0
            ' because there is only one block.
            For rosterDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                RosterPrintHelper.ShowRosterPeriod(parentForm, 0, rosterp2, rosterc2, rosterPayCodec2, rosterDay, dataGrid, allowEdit)
                RosterPrintHelper.ShowRosterPeriod(parentForm, 0, rosterPayCodec1, rosterp1, rosterPayCodep1, rosterDay, dataGrid, allowEdit)
            Next
        End If

    End Sub

End Module
End Namespace
