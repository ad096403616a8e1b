' Builds the timesheet submission grid: one row per staff member and one column per pay group
' column, plus two total-hours columns. BuildSubmitGrid adds the columns and seeds
' EmptyColumnIndexes with every auto-calculated column. FillStaffRows then fills each staff row
' and drops from that list any column that gets a non-zero value, so only the columns still listed
' are hidden as empty. Column positions are shared by both methods: the two totals take grid
' indexes 0 and 1, and pay group column J sits at index J+2. BuildPublicHolidayParts separately
' rebuilds the public holiday parts of each day and saves the submitted timesheet.
#Region " Imports "

Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0
Imports WelroDex.Cloud.Session.modSession
Imports ObsaTo.Core
#End Region

#Disable Warning IDE1006 ' Naming Styles

Namespace WelroDex

Partial Public Class frmNewLookTimesheet_API : Inherits Form

    ''' <summary>
    ''' NotifyPHDays is indexed by day offset from StartDate and must have at least 7 entries, or 14
    ''' for a fortnightly timesheet.
    ''' </summary>
    Private Sub BuildPublicHolidayParts(ByVal StartDayOfWeek As Date, ByVal NotifyPHDays() As Boolean)
        Dim WholeTimesheetJSON As Timesheet = Nothing, I As Integer
        Dim LastSelectedAllow As Integer
        Dim OldPHPart As Timesheet.PHPart

        Dim WholeTimesheetMISL As Timesheet = Nothing, Submitted As clSubmitted = Nothing
        ' If the submitted timesheet cannot be read, nothing is changed, in memory or on disk.
        If Not _comodSerialise.ReadSubmitted(Me, Username, StartDate, App.RosterHelpers.CurrentStaff, WholeTimesheetJSON, WholeTimesheetMISL, Submitted, False, False, False) Then
            Exit Sub
        End If

        ' Sets the last day offset: 13 covers a fortnight (offsets 0 to 13) and 6 covers a week.
        If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, StartDate, EndDate) Then
            LastSelectedAllow = 13
        Else
            LastSelectedAllow = 6
        End If
        'check out which public holidays are ours
        For I = 0 To LastSelectedAllow
            Dim ThisDate As Date = StartDate.AddDays(I)
            ' The lists are replaced on every day in range, so public holiday parts from an
            ' earlier call are cleared even on days that are not flagged.
            WholeTimesheetMISL.Days(ThisDate).PHParts = New List(Of Timesheet.PHPart)
            _timesheet.Days(ThisDate).PHParts = New List(Of Timesheet.PHPart)
            If NotifyPHDays(I) Then
                'this one is ours... 
                OldPHPart = New Timesheet.PHPart
                OldPHPart.StartDate = ThisDate.Date
                ' Each part covers the whole calendar day, from midnight to the next midnight. For
                ' example, a flag at offset 2 with StartDate 1st gives a part from the 3rd 00:00
                ' to the 4th 00:00.
                OldPHPart.EndDate = ThisDate.Date.AddDays(1)
                WholeTimesheetMISL.Days(ThisDate).PHParts.Add(OldPHPart)
                ' The part is added to both the stored copy and the in-memory _timesheet, so the
                ' grid and the saved data agree.
                _timesheet.Days(ThisDate).PHParts.Add(OldPHPart)
            End If
        Next I

        ' In read-only mode the in-memory _timesheet still gets the new parts, but nothing is
        ' written back.
        If Not App.RosterHelpers.IsReadOnly Then
            _comodSerialise.WriteSubmitted(Me, Username, StartDate, App.RosterHelpers.CurrentStaff, Nothing, True, WholeTimesheetJSON, WholeTimesheetMISL, True, False, True)
        End If

    End Sub
    ''' <summary>
    ''' Builds the collated rows first, then flattens and sorts them, recreates every column and
    ''' fills the rows. The hide options are applied last, because emptiness is only known once
    ''' every row has been filled.
    ''' </summary>
    Private Sub BuildSubmitGrid(ByVal AssembledRows As Dictionary(Of String, CollatedTimesheetRow), ByVal ShowNotifications As Boolean)
        Dim SortedData As New List(Of CollatedTimesheetRow)
        Dim I As Integer
        Dim HiddenSubmitCols As New List(Of Integer) 'these hold indexes of columns we want to hide

        'first, sort out the array of staff
        BuildCollatedRows(AssembledRows)

        ' Copies the dictionary values into a list so that they can be ordered by CompareRows
        ' before the rows are added.
        For I = 0 To AssembledRows.Keys.Count - 1
            SortedData.Add(AssembledRows.Item(AssembledRows.Keys(I)))
        Next I
        SortedData.Sort(AddressOf CompareRows)

        With Me.ngrSubmit
            .RowHeadersVisible = True
            .RowHeadersWidth = 240
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            ' Clearing both rows and columns lets this method be called again to rebuild the grid
            ' from scratch.
            .Rows.Clear()
            .Columns.Clear()

            'add top-left header cell heading
            .TopLeftHeaderCell.Value = StringTable.StringTable.GetMessageText(29224)
            .TopLeftHeaderCell.Style = .ColumnHeadersDefaultCellStyle
            .ShowCellToolTips = True
        End With

        'add columns for each one
        HiddenSubmitCols = New List(Of Integer) 'these hold indexes of columns we want to hide
        ' These two columns take grid indexes 0 and 1. They match the two total cells that
        ' FillStaffRows adds first to each row.
        AddGridColumn(StringTable.StringTable.GetMessageText(226180), "", False)
        AddGridColumn(StringTable.StringTable.GetMessageText(245614), "", False)

        ' Reset on each build. FillStaffRows removes indexes from it, so it must be filled here
        ' before FillStaffRows runs.
        EmptyColumnIndexes = New List(Of Integer)
        ' An unsubmitted timesheet takes its pay group columns fresh from the group in effect at
        ' StartDate. A submitted one keeps the columns it was saved with.
        If Not _timesheet.IsSubmitted Then
            _timesheet.PayGroups = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(_comodFiles.Groups.GetPayGroupAt(StartDate))
        End If

        With _timesheet.PayGroups
            For I = 0 To _timesheet.PayGroups.Columns.Count - 1
                AddGridColumn(PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAlias(.Columns(I)), .Columns(I).Name, .Columns(I).IsManual)
                ' Auto-calculated columns start out as hide candidates. Manual columns are only
                ' listed for hiding when the hide-manual option is ticked.
                If Not .Columns(I).IsManual Then 'want to add this index as a possible to hide
                    ' AddGridColumn has just appended the column, so Count - 1 is its index. For
                    ' example, with J = 0 it is 2, after the two total columns.
                    Dim ProposedIndex As Integer = Me.ngrSubmit.Columns.Count - 1
                    If Not EmptyColumnIndexes.Contains(ProposedIndex) Then EmptyColumnIndexes.Add(ProposedIndex)
                Else
                    Dim ProposedIndex As Integer = Me.ngrSubmit.Columns.Count - 1
                    If Me.nckHideManualCols.Checked AndAlso Not HiddenSubmitCols.Contains(ProposedIndex) Then
                        HiddenSubmitCols.Add(ProposedIndex)
                    End If
                End If
            Next I
        End With


        'now loop again vertically and sort it all out
        FillStaffRows(SortedData, ShowNotifications)

        Me.ngrSubmit.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ' Turning off grid-wide autosize lets each visible column size itself while the hidden
        ' empty ones are skipped.
        If Me.nckHideEmptyCols.Checked Then
            'disable specifically allotted columns
            Me.ngrSubmit.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            For I = 0 To Me.ngrSubmit.Columns.Count - 1
                With Me.ngrSubmit.Columns(I)
                    If EmptyColumnIndexes.Contains(I) Then
                        .Visible = False
                    Else
                        .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    End If
                End With
            Next I
        End If

        If Me.nckHideManualCols.Checked Then
            'disable anything to be hidden
            For I = 0 To HiddenSubmitCols.Count - 1
                Dim HiddenIndex As Integer = HiddenSubmitCols.Item(I)
                With Me.ngrSubmit.Columns(HiddenIndex)
                    If HiddenSubmitCols.Contains(HiddenIndex) Then .Visible = False
                End With
            Next I
        End If

    End Sub
    ''' <summary>
    ''' DoEvents pumps pending window messages so that the progress value is painted during a long
    ''' calculation. It also lets other user input run in the middle of the caller's work.
    ''' </summary>
    Private Sub RefreshView(ByVal Progress As Integer)
        SetProgressValue(GetCalcButton(Me), Progress)
        Me.npbCalc.Refresh()
        Me.Refresh()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' AllowName becomes both the column Name and its Tag, so GetColIndexInGrid can find a pay
    ''' group column by its name. Manual columns stay editable and are marked with the highlight
    ''' colour, while calculated ones are read-only.
    ''' </summary>
    Private Sub AddGridColumn(ByVal ColHeading As String, ByVal AllowName As String, ByVal IsManual As Boolean)
        Dim C As DataGridViewColumn
        C = New DataGridViewColumn
        With C
            .HeaderText = ColHeading
            .Name = AllowName
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Format = ""
            If Not IsManual Then
                'auto-calc, hence non-editable
                .ReadOnly = True
            Else
                .DefaultCellStyle.BackColor = GetHighlightColour()
            End If
            .CellTemplate = New DataGridViewTextBoxCell
            .CellTemplate.Style.Format = ""
            .Width = 60
            .Tag = AllowName
        End With
        Me.ngrSubmit.Columns.Add(C)
    End Sub
    ''' <summary>
    ''' Returns -1 when no column has that name, because the collection's name indexer yields
    ''' Nothing for an unknown name.
    ''' </summary>
    Public Function GetColIndexInGrid(ByVal TSColName As String) As Integer
        Dim C As DataGridViewColumn
        Dim RetIndex As Integer

        C = Me.ngrSubmit.Columns(TSColName)
        If C IsNot Nothing Then
            RetIndex = C.Index
        Else
            RetIndex = -1
        End If
        Return RetIndex
    End Function
    ''' <summary>
    ''' Adds one grid row per visible staff member. Cells go in the same order as the columns
    ''' BuildSubmitGrid created: total including roles, total excluding roles, then one cell per pay
    ''' group column.
    ''' </summary>
    Private Sub FillStaffRows(ByVal SortedData As List(Of CollatedTimesheetRow), ByVal ShowNotifications As Boolean)
        Dim DataRow As DataGridViewRow, AnyNonZeroSalaryCols As Boolean
        Dim StaffCode As String, Sflitem As StaffListItem, IsUs As Boolean
        Dim I As Integer, DefaultTravelMins As Integer
        Dim StaffTotalMins As Single, StaffTotalMinsSansRoles As Single
        Dim HoursCountedForRoles As Boolean
        Dim DictionaryOfTravelDistances As SortedList(Of String, Single)
        ' The role list is worked out once here and used for every staff member's "excluding
        ' roles" total.
        Dim Rolesv1 As List(Of String) = PayGroupUtilsv2_0.modAPIPayGroupv2_0.GetRolesCountedInWorkedHours(_timesheet.PayGroups, _comodFiles.UserSettings.Allowances, False, True)

        'deal with travel km logs for this timesheet
        Dim SportalName As String = ""
        ' Returns travel values keyed by staff code. SportalName comes back as the name of the pay
        ' group column those values belong to.
        DictionaryOfTravelDistances = modSportal.GetSportalTravelLogBook(Username, _timesheet, _comodFiles.StaffAPI, SportalName, ShowNotifications)


        For I = 0 To SortedData.Count - 1
            If _comodMain.ShowOnTimesheet(App.RosterHelpers.CurrentStaff, SortedData(I).StaffCode, True) Then
                DataRow = New DataGridViewRow
                ' This prefix-plus-code text is the header fallback. It is replaced by the full
                ' name only when the staff member is found.
                StaffCode = StringTable.StringTable.GetMessageText(16318) & SortedData(I).StaffCode
                Sflitem = New StaffListItem
                IsUs = False
                ' Looks in the form's StaffItems first, then in the timesheet's own staff list.
                ' IsUs records whether either lookup succeeded.
                If Me.StaffItems.ContainsKey(SortedData(I).StaffCode) Then
                    Sflitem = Me.StaffItems.Item(SortedData(I).StaffCode)
                    IsUs = True
                Else
                    Dim IndexInStaffList As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_timesheet.Staff, SortedData(I).StaffCode, True)
                    If IndexInStaffList <> -1 Then
                        Sflitem = Me._timesheet.Staff.Item(IndexInStaffList)
                        IsUs = True
                    End If
                End If
                DefaultTravelMins = 0
                If IsUs Then
                    StaffCode = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(Username, Sflitem, Not _comodFiles.LocOpts.ShowSurnameLast, True, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
                    ' Minimum hours are turned into minutes for comparison. For example, 7.5 hours
                    ' gives 450.
                    If Sflitem.MinHours.Set AndAlso Sflitem.MinHours.Value > 0 Then DefaultTravelMins = CInt(Sflitem.MinHours.Value * 60)
                End If
                DataRow.HeaderCell.Value = StaffCode
                ' The header Tag keeps the raw staff code, because the displayed value may be a
                ' full name.
                DataRow.HeaderCell.Tag = SortedData(I).StaffCode

                AnyNonZeroSalaryCols = False

                Dim ColIndexTotal As Integer = DataRow.Cells.Add(New DataGridViewTextBoxCell)
                Dim ColIndexTotalMinusRoles As Integer = DataRow.Cells.Add(New DataGridViewTextBoxCell)

                StaffTotalMins = 0.0F
                StaffTotalMinsSansRoles = 0.0F
                ' Both totals stay in minutes until the row is added, when they are rounded to
                ' hours.
                For D = 0 To SortedData(I).Days.Count - 1
                    StaffTotalMins += SortedData(I).Days(D).TotalMinutesInclRoles
                    StaffTotalMinsSansRoles += SortedData(I).Days(D).TotalMinutes(Rolesv1, True)
                Next D
                ' The orange warning compares total minutes with the minimum. For example, 300
                ' worked against 450 required gives a tooltip with 7.5 hours needed and 2.5 short.
                If MinHoursWarningUsers.Contains(Username) AndAlso StaffTotalMins < DefaultTravelMins Then
                    DataRow.HeaderCell.Style.BackColor = System.Drawing.Color.Orange
                    DataRow.HeaderCell.ToolTipText = StringTable.StringTable.GetMessageText(984310) & Format(DefaultTravelMins / 60, StringTable.StringTable.GetMessageText(134282)) & StringTable.StringTable.GetMessageText(984386) & Format((DefaultTravelMins - StaffTotalMins) / 60, StringTable.StringTable.GetMessageText(134282)) & StringTable.StringTable.GetMessageText(815176)
                End If
                For J = 0 To _timesheet.PayGroups.Columns.Count - 1
                    Dim ColIndex As Integer

                    ColIndex = DataRow.Cells.Add(New DataGridViewTextBoxCell)
                    If _timesheet.PayGroups.Columns(J).IsManual Then
                        'put the values at this point into the relevant column.
                        Dim Value As Single = 0
                        'disable cells that are not allowed
                        If IsUs AndAlso Sflitem.NotAllowed.Contains(_timesheet.PayGroups.Columns(J).Name) Then DataRow.Cells(ColIndex).ReadOnly = True

                        ' Once allowances have been saved, the saved split minutes are used. A
                        ' differing travel log value only replaces the saved value, and is
                        ' highlighted with its value kept in Tag, when notifications are shown.
                        If _timesheet.AllowancesSavedAtLeastOnce Then
                            Value = SortedData(I).GetSplitColumnMinutes(J) / 60
                            If DictionaryOfTravelDistances.ContainsKey(SortedData(I).StaffCode) AndAlso _timesheet.PayGroups.Columns(J).Name = SportalName Then
                                Dim DictionaryOfRow As Single = DictionaryOfTravelDistances.Item(SortedData(I).StaffCode)
                                If DictionaryOfRow <> Value Then
                                    If ShowNotifications Then
                                        'values are different need to show as hilited
                                        Value = DictionaryOfRow
                                        With DataRow.Cells(ColIndex)
                                            .Tag = DictionaryOfRow
                                            .ToolTipText = StringTable.StringTable.GetMessageText(984406) & DictionaryOfRow.ToString(StringTable.StringTable.GetMessageText(17134))
                                            .Style.ForeColor = System.Drawing.Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftTextColour)
                                            .Style.BackColor = System.Drawing.Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftFillColour)
                                            .Style.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
                                        End With
                                    End If
                                End If
                            End If
                        Else
                            ' Before the first save, the travel log value is used for the travel
                            ' column. For other columns, the staff member's default allowance is
                            ' used, but only at their main site.
                            If DictionaryOfTravelDistances.ContainsKey(SortedData(I).StaffCode) AndAlso _timesheet.PayGroups.Columns(J).Name = SportalName Then
                                Value = DictionaryOfTravelDistances.Item(SortedData(I).StaffCode)
                            ElseIf IsUs AndAlso _comodMain.ThisIsMainSiteForStaffMember(Sflitem) AndAlso Sflitem.DefaultAllows.ContainsKey(_payGroup.Columns(J).Name) Then
                                Value = Sflitem.DefaultAllows.Item(_payGroup.Columns(J).Name)
                            End If
                        End If
                        ' Zero is shown as a blank cell. For a manual column, a non-zero value
                        ' does not touch EmptyColumnIndexes, since manual columns are never placed
                        ' in it.
                        If Value = 0 Then
                            DataRow.Cells.Item(ColIndex).Value = ""
                        Else
                            DataRow.Cells.Item(ColIndex).Value = Format(Value, StringTable.StringTable.GetMessageText(17134))
                            AnyNonZeroSalaryCols = True
                        End If
                    Else
                        'auto-calculated Worked Times (not travel allowances)
                        Dim ValueFromLocationTabs As Single = 0
                        Dim ValueFromDaysEntered As Single = SortedData(I).GetSplitColumnMinutes(J)
                        Dim AdjustmentHours As Single = 0
                        If _timesheet.Adjustments.ContainsKey(SortedData(I).StaffCode) Then
                            AdjustmentHours = TimesheetUtilsv2_0._Adjustment.modAPIAdjustment.Hours(_timesheet.Adjustments(SortedData(I).StaffCode), J)
                        End If
                        ' Minutes are rounded to two decimal hours before the adjustment is added.
                        ' For example, 125 minutes gives 2.08, and an adjustment of 0.5 makes it
                        ' 2.58.
                        ValueFromLocationTabs = CSng(Math.Round(ValueFromDaysEntered / 60, 2) + AdjustmentHours)
                        If ValueFromLocationTabs = 0 Then
                            DataRow.Cells.Item(ColIndex).Value = ""
                        Else
                            DataRow.Cells.Item(ColIndex).Value = Format(ValueFromLocationTabs, StringTable.StringTable.GetMessageText(17134))
                            AnyNonZeroSalaryCols = True
                            ' A non-zero value in any row keeps this column visible when
                            ' hide-empty is on.
                            If EmptyColumnIndexes.Contains(ColIndex) Then EmptyColumnIndexes.Remove(ColIndex)
                        End If
                        ' The adjustment hours are kept on the cell separately from the displayed
                        ' sum, and a non-zero adjustment is coloured dark green.
                        DataRow.Cells.Item(ColIndex).Tag = AdjustmentHours
                        If AdjustmentHours <> 0 Then
                            DataRow.Cells(ColIndex).Style.BackColor = System.Drawing.Color.DarkOliveGreen
                            DataRow.Cells(ColIndex).Style.ForeColor = System.Drawing.Color.White
                        End If
                    End If
                Next J
                HoursCountedForRoles = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsInDepartment(Sflitem, Username, AdjustmentCodes, _comodFiles.UserSettings.Departments)
                ' The row is kept when no adjustment codes are set or the staff member is in a
                ' matching department. Empty rows are then dropped only when hide-empty-rows is
                ' ticked.
                If AdjustmentCodes.Count = 0 OrElse HoursCountedForRoles Then
                    If AnyNonZeroSalaryCols OrElse Not Me.nckHideEmptyRows.Checked Then
                        Me.ngrSubmit.Rows.Add(DataRow)
                        ' Minutes become hours rounded to two places. For example, 485 minutes
                        ' gives 8.08.
                        StaffTotalMins = CSng(Math.Round(StaffTotalMins / 60, 2))
                        StaffTotalMinsSansRoles = CSng(Math.Round(StaffTotalMinsSansRoles / 60, 2))
                        DataRow.Cells(ColIndexTotal).Value = Format(StaffTotalMins, StringTable.StringTable.GetMessageText(17134))
                        DataRow.Cells(ColIndexTotalMinusRoles).Value = Format(StaffTotalMinsSansRoles, StringTable.StringTable.GetMessageText(17134))
                    End If
                End If
            End If
        Next I

    End Sub
End Class

End Namespace
