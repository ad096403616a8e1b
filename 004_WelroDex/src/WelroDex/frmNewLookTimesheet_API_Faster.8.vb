' Builds the timesheet submission grid: one row per staff member and one column per pay group
' column, after two leading total columns. BuildTimesheetGrid sorts the collated rows by staff
' name, adds the columns, then calls AddGridRows, which filters staff and hands each row to
' AddGridRow. EmptyColumnIndexes is shared state: BuildTimesheetGrid seeds it with every
' non-manual column, AddGridRow removes any column that gets a non-zero value, and
' BuildTimesheetGrid then hides whatever is left. Grid cell indexes and grid column indexes line
' up because each row adds its cells in the same order as the columns.
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow
Imports WelroDex.TimesheetUtilsv2_0._Split
Imports WelroDex.TimesheetUtilsv2_0._Adjustment
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.AwardUtilsv2_0
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Date used to look up the pay group layout when the timesheet has not been submitted yet.
    ''' </summary>
    Private _forDate As Date

    Private Sub BuildTimesheetGrid(ByVal collated As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow))
        FillCollatedRowsByStaff(collated)

        ' Copies the dictionary values into a list so they can be sorted by displayed name rather
        ' than by key.
        Dim collatedCopy As New List(Of CollatedTimesheetRow)
        For i As Integer = 0 To collated.Keys.Count - 1
            collatedCopy.Add(collated.Item(collated.Keys(i)))
        Next
        collatedCopy.Sort(AddressOf StaffNameComparer.[Default].Compare)

        With ngrSubmit
            .RowHeadersVisible = True
            .RowHeadersWidth = 240
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            .Rows.Clear()
            .Columns.Clear()
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightBlue
            .TopLeftHeaderCell.Value = "Staff Member"
            ' Gives the corner cell above the row headers the same look as the column headers.
            .TopLeftHeaderCell.Style = .ColumnHeadersDefaultCellStyle
        End With

        ' Grid indexes of manual columns to hide when the hide-manual option is checked.
        Dim colsToHideIfEmptyToo As New List(Of Integer)
        AddGridColumn("Total Time Worked", "", False)
        AddGridColumn("Total Accounted For", "", False)

        ' Starts as every non-manual column; AddGridRow removes each column that receives a
        ' non-zero value.
        EmptyColumnIndexes = New List(Of Integer)
        ' A submitted timesheet keeps its stored pay groups. Otherwise the layout is rebuilt from
        ' the pay group in force on _forDate.
        If Not _timesheet.IsSubmitted Then
            _timesheet.PayGroups = ConvertFromOldPayGroupFormat(_comodFiles.Groups.GetPayGroupAt(_forDate))
        End If

        With _timesheet.PayGroups
            For i As Integer = 0 To _timesheet.PayGroups.Columns.Count - 1
                AddGridColumn(modAPIPayGroupv2_0.NameOrAlias(.Columns(i)), .Columns(i).Name, .Columns(i).IsManual)
                If Not .Columns(i).IsManual Then
                    ' The column was just added, so its index is the last one. The two total
                    ' columns mean pay group column i sits at grid index i + 2.
                    Dim indx As Integer = ngrSubmit.Columns.Count - 1
                    If Not EmptyColumnIndexes.Contains(indx) Then EmptyColumnIndexes.Add(indx)
                Else
                    Dim indx As Integer = ngrSubmit.Columns.Count - 1
                    If nckHideManualCols.Checked AndAlso Not colsToHideIfEmptyToo.Contains(indx) Then colsToHideIfEmptyToo.Add(indx)
                End If
            Next
        End With

        AddGridRows(collatedCopy)

        ' Columns normally size to their content. When empty columns are hidden, each visible
        ' column is sized on its own and the hidden ones are left alone.
        ngrSubmit.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        If nckHideEmptyCols.Checked Then
            ngrSubmit.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            For i As Integer = 0 To ngrSubmit.Columns.Count - 1
                Dim col As DataGridViewColumn = ngrSubmit.Columns(i)
                If EmptyColumnIndexes.Contains(i) Then col.Visible = False Else col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Next
        End If

        ' Hides every manual column that was collected, whether or not it holds values.
        If nckHideManualCols.Checked Then
            For i As Integer = 0 To colsToHideIfEmptyToo.Count - 1
                Dim indx As Integer = colsToHideIfEmptyToo(i)
                Dim col As DataGridViewColumn = ngrSubmit.Columns(indx)
                If colsToHideIfEmptyToo.Contains(indx) Then col.Visible = False
            Next
        End If

    End Sub

    ''' <summary>
    ''' Updates the progress bar and repaints the form. DoEvents then handles queued window
    ''' messages, including user input, so the form stays responsive during long calculations.
    ''' </summary>
    Private Sub RefreshProgress(ByVal value As Integer)
        npbCalc.Value = value
        npbCalc.Refresh()
        Me.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' An empty dbColName, as the total columns use, leaves the column without a Name, so
    ''' GetColIndexInGrid cannot find it. Manual columns are yellow and editable; all others are
    ''' read-only.
    ''' </summary>
    Private Sub AddGridColumn(ByVal colHdr As String, ByVal dbColName As String, ByVal Manual As Boolean)
        Dim col As DataGridViewColumn = New DataGridViewColumn
        col.HeaderText = colHdr
        col.Name = dbColName
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        col.DefaultCellStyle.Format = "N2"
        If Manual Then
            col.DefaultCellStyle.BackColor = Color.Yellow
        Else
            col.ReadOnly = True
        End If
        col.CellTemplate = New DataGridViewTextBoxCell
        col.CellTemplate.Style.Format = ""
        col.Width = 60
        col.Tag = dbColName
        ngrSubmit.Columns.Add(col)
    End Sub

    Private Sub AddGridRows(ByVal collated As List(Of CollatedTimesheetRow))
        ' The roles counted toward worked hours are computed once here and reused for every row.
        Dim rolesCountedInRowTotal As List(Of String) = PayGroupUtilsv2_0.modAPIPayGroupv2_0.GetRolesCountedInWorkedHours(_timesheet.PayGroups, _comodFiles.UserSettings.Allowances, False, True)

        For i As Integer = 0 To collated.Count - 1
            ' Staff that ShowOnTimesheet rejects for the current staff list get no row at all.
            If _comodMain.ShowOnTimesheet(App.RosterHelpers.CurrentStaff, collated(i).StaffCode, True) Then
                AddGridRow(collated(i), rolesCountedInRowTotal)
            End If
        Next
    End Sub

    Private Sub AddGridRow(ByVal staffRow As CollatedTimesheetRow, ByVal rolesCountedInRowTotal As List(Of String))
        Dim row As New DataGridViewRow
        ' Header shown when the staff code is in neither the cached items nor the timesheet's
        ' staff list.
        Dim staffName As String = "#" & staffRow.StaffCode

        Dim staffMem As New StaffListItem
        Dim staffMemFound As Boolean = False
        ' Looks in the _staffItems cache first, then in the timesheet's own staff list. If neither
        ' has the code, staffMem stays a new, empty StaffListItem.
        If _staffItems.ContainsKey(staffRow.StaffCode) Then
            staffMem = _staffItems.Item(staffRow.StaffCode)
            staffMemFound = True
        Else
            Dim staffMemIndx As Integer = modAPIStaffv2_0.IndexOf(_timesheet.Staff, staffRow.StaffCode, True)
            If staffMemIndx <> -1 Then
                staffMem = _timesheet.Staff(staffMemIndx)
                staffMemFound = True
            End If
        End If

        Dim minMins As Integer = 0
        If staffMemFound Then
            staffName = FullName(modSession.Username, staffMem, Not _comodFiles.LocOpts.ShowSurnameLast, True, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
            If staffMem.MinHours.Set AndAlso staffMem.MinHours.Value > 0 Then
                ' Minimum hours are converted to minutes for comparison; for example, 7.5 hours
                ' gives 450.
                minMins = CInt(staffMem.MinHours.Value * 60)
            End If
        End If
        row.HeaderCell.Value = staffName
        row.HeaderCell.Tag = staffRow.StaffCode

        Dim manualHoursEnteredAtLeastOnce As Boolean = False

        Dim totalTimeWrkdIndx As Integer = row.Cells.Add(New DataGridViewTextBoxCell)
        Dim totalTimeAccountedIndx As Integer = row.Cells.Add(New DataGridViewTextBoxCell)
        Dim totalMinsAccountedFor As Single = 0
        Dim totalMinsWorkedIncludingRoles As Single = 0
        For i As Integer = 0 To staffRow.Days.Count - 1
            totalMinsAccountedFor += staffRow.Days(i).TotalMinutesInclRoles
            totalMinsWorkedIncludingRoles += staffRow.Days(i).TotalMinutes(rolesCountedInRowTotal, True)
        Next
        ' Only for users on the watch list. For example, a 450-minute minimum against 360 minutes
        ' accounted for turns the header orange with the tooltip "Minimum Hours: 7.50, Time Off:
        ' 1.50 Hours."
        If MinimumHoursWatchList.Contains(modSession.Username) AndAlso totalMinsAccountedFor < minMins Then
            row.HeaderCell.Style.BackColor = Color.Orange
            row.HeaderCell.ToolTipText = "Minimum Hours: " & Format(minMins / 60, "0.00") & ", Time Off: " & Format((minMins - totalMinsAccountedFor) / 60, "0.00") & " Hours."
        End If

        For i As Integer = 0 To _timesheet.PayGroups.Columns.Count - 1
            Dim indx As Integer = row.Cells.Add(New DataGridViewTextBoxCell)
            If _timesheet.PayGroups.Columns(i).IsManual Then
                Dim manualHoursForThisCol As Single = 0
                ' A manual column the staff member is not allowed to use becomes read-only for
                ' this row only.
                If staffMemFound AndAlso staffMem.NotAllowed.Contains(_timesheet.PayGroups.Columns(i).Name) Then row.Cells(indx).ReadOnly = True
                ' Once allowances have been saved, the saved split minutes are used. Before that,
                ' the staff member's default allowance applies, but only at their main site.
                If _timesheet.AllowancesSavedAtLeastOnce Then
                    manualHoursForThisCol = staffRow.GetSplitColumnMinutes(i) / 60
                ElseIf staffMemFound AndAlso _comodMain.ThisIsMainSiteForStaffMember(staffMem) Then
                    manualHoursForThisCol = staffMem.DefaultAllows(_payGroup.Columns(i).Name)
                End If

                ' Zero is shown as a blank cell. Any non-zero value marks the row as having data,
                ' so it survives hide-empty-rows.
                If manualHoursForThisCol = 0 Then
                    row.Cells(indx).Value = ""
                Else
                    row.Cells(indx).Value = Format(manualHoursForThisCol, "0.00")
                    manualHoursEnteredAtLeastOnce = True
                End If

            Else
                Dim hoursForThisColInSplits As Single = 0
                ' Walks 14 days, so staffRow.Days must hold at least 14 entries. Days without a
                ' shift are skipped.
                For k As Integer = 0 To 13
                    If staffRow.Days(k).Shift Is Nothing Then Continue For
                    For s As Integer = 0 To staffRow.Days(k).Shift.Splits.Count - 1
                        ' Each split is rounded to two decimals of hours before summing; for
                        ' example, a 50-minute split adds 0.83.
                        hoursForThisColInSplits += Math.Round(GetColMinutes(staffRow.Days(k).Shift.Splits(s), i) / 60, 2)
                    Next
                Next
                Dim hoursForThisColInAdjustment As Single = 0
                ' Adjustment hours for this staff member and column are added on top of the shift
                ' splits.
                If _timesheet.Adjustments.ContainsKey(staffRow.StaffCode) Then hoursForThisColInAdjustment = modAPIAdjustment.Hours(_timesheet.Adjustments(staffRow.StaffCode), i)
                hoursForThisColInSplits += hoursForThisColInAdjustment

                If hoursForThisColInSplits = 0 Then
                    row.Cells(indx).Value = ""
                Else
                    row.Cells(indx).Value = Format(hoursForThisColInSplits, "0.00")
                    manualHoursEnteredAtLeastOnce = True
                    ' A non-zero value means this column is not empty, so it will stay visible
                    ' when empty columns are hidden.
                    If EmptyColumnIndexes.Contains(indx) Then
                        EmptyColumnIndexes.Remove(indx)
                    End If
                End If

                ' The tag holds the adjustment part of the value. Cells that include an adjustment
                ' are drawn dark green with white text.
                row.Cells(indx).Tag = hoursForThisColInAdjustment
                If hoursForThisColInAdjustment <> 0 Then
                    row.Cells(indx).Style.BackColor = Color.DarkOliveGreen
                    row.Cells(indx).Style.ForeColor = Color.White
                End If
            End If
        Next

        ' With no department filter set, every row passes. Otherwise only staff in one of the
        ' selected departments are added.
        Dim canAddRow As Boolean = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsInDepartment(staffMem, modSession.Username, _departments, _comodFiles.UserSettings.Departments)
        If _departments.Count = 0 OrElse canAddRow Then
            If manualHoursEnteredAtLeastOnce OrElse Not nckHideEmptyRows.Checked Then
                ngrSubmit.Rows.Add(row)
                ' Minutes become hours rounded to two places, for example 465 becomes 7.75. The
                ' totals are written only after the row has been added to the grid.
                totalMinsAccountedFor = Math.Round(totalMinsAccountedFor / 60, 2)
                totalMinsWorkedIncludingRoles = Math.Round(totalMinsWorkedIncludingRoles / 60, 2)
                row.Cells(totalTimeWrkdIndx).Value = Format(totalMinsAccountedFor, "0.00")
                row.Cells(totalTimeAccountedIndx).Value = Format(totalMinsWorkedIncludingRoles, "0.00")
            End If
        End If
    End Sub

    Public Function GetColIndexInGrid(ByVal TSColName As String) As Integer
        GetColIndexInGrid = -1
        ' Looks the column up by its Name, which is the pay group column name, and returns -1 when
        ' no column has it.
        Dim retCol As DataGridViewColumn = ngrSubmit.Columns.Item(TSColName)
        If retCol Is Nothing Then Return -1
        Return retCol.Index
    End Function


    ''' <summary>
    ''' Orders collated rows by the staff member's name as the site shows it, looked up by staff
    ''' code in the current staff list (FullNameFromCode gives "+" and the code for one not in it).
    ''' </summary>
    Private NotInheritable Class StaffNameComparer
        ''' <summary>
        ''' Shared instance whose Compare method is passed to List.Sort as a comparison delegate.
        ''' </summary>
        Public Shared ReadOnly [Default] As New StaffNameComparer

        ''' <summary>
        ''' Compares names using the current culture and ignoring case, so "smith" and "Smith" sort
        ''' as equal.
        ''' </summary>
        Public Function Compare(ByVal x As CollatedTimesheetRow, ByVal y As CollatedTimesheetRow) As Integer
            Return String.Compare(StaffNameFor(x), StaffNameFor(y), StringComparison.CurrentCultureIgnoreCase)
        End Function

        Private Shared Function StaffNameFor(ByVal row As CollatedTimesheetRow) As String
            Dim staff As clStaff = App.RosterHelpers.CurrentStaff
            ' With no current staff list, the row sorts by its raw staff code.
            If staff Is Nothing Then Return row.StaffCode
            Return staff.FullNameFromCode(row.StaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, True)
        End Function
    End Class

End Class
End Namespace
