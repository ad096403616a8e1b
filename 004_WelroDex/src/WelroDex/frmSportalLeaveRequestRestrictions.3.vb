' Loads the leave-restriction screen: it reads the current groups and their accruals, sends one
' SQL batch that makes sure a settings line exists for each group/accrual pair, then reads the
' site's settings lines and pivots them into four tables bound to the leave-code, accrual,
' cap-exclusion and approval-action grids. While pivoting, each line's row key and column name are
' joined into one key and stored in _allowedColumnValues or _allowedRowValues. After binding,
' those two sets decide which grid cells are greyed and which approval rows are hidden. The sets
' are cleared at the start of each load, so they only reflect the latest load.
' HideUnhideNtBookable is called last, once every grid is bound and styled.
Imports C1.Win.C1FlexGrid
Imports System.ComponentModel

Namespace WelroDex
Partial Public Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form

    Public Sub LoadLeaveVisibility()
        Dim AccrualNames As List(Of String)
        Dim LeaveActionCodesDt As DataTable
        Dim UsesAccruals As Boolean
        Dim GroupsSL As SortedList(Of String, List(Of String))
        Dim LeaveUseDt, TargetDt As DataTable
        Dim LeaveCodesDt, ApprovalActionsDt, AccrualsDt, CapExclusionsDt As DataTable
        Dim GroupNamesList As List(Of String)
        Dim AccrualArray As List(Of clGroups.clAccrual)
        Dim AccCounter As Integer
        Dim AccName As String
        Dim SqlTemplate, SqlBatch, SqlLine As String
        Dim GrpCounter As Integer
        Dim GroupName As String
        Dim AccIndex As Integer
        Dim KeyCounter, ListCounter As Integer
        Dim KeyGroupName, KeyAccName As String
        Dim GroupIndex, RowIndex As Integer
        Dim CellValue As Object
        Dim RowItem As Object
        Dim ColName As String
        Dim IsAllowed As Boolean
        Dim RowKey As String
        Dim IsFlagged As Boolean
        Dim FoundRows, FromRows, ToRows, CapRows As DataRow()
        Dim TargetRow, NewRw, CapRow As DataRow
        Dim FromKey, ToKey As String
        Dim LineType, CombinedKey, CellKey, ComboListText As String
        Dim ColCounter, RowCounter As Integer

        ' When neither leave nor accruals are in use, both code grids are hidden and nothing is
        ' loaded; the cap-exclusion and approval-action grids are left as they are.
        If Not SiteUsingLeave AndAlso _comodFiles.GarviDex.SiteDoesNotUseAccruals Then
            grdLeaveCodes.Visible = False
            grdAccrualCodes.Visible = False
            Exit Sub
        End If

        ' From here on, each grid's visibility follows its own setting, so a site can show one
        ' grid without the other.
        grdLeaveCodes.Visible = SiteUsingLeave
        grdAccrualCodes.Visible = Not _comodFiles.GarviDex.SiteDoesNotUseAccruals

        ' Emptied before rebuilding, so combination keys from an earlier load cannot keep cells
        ' un-greyed or rows visible.
        _allowedRowValues.Clear()
        _allowedColumnValues.Clear()

        AccrualNames = New List(Of String)
        For GrpCounter = 0 To _comodFiles.Groups.Current.Groups.Count - 1
            AccrualArray = _comodFiles.Groups.Current.Groups(GrpCounter).Accruals
            For AccCounter = 0 To AccrualArray.Count - 1
                AccName = AccrualArray(AccCounter).Name
                If Not AccrualNames.Contains(AccName) Then
                    AccrualNames.Add(AccName)
                End If
            Next
        Next

        LeaveActionCodesDt = modSportal.Get_LeaveActionCodes()
        UsesAccruals = Not _comodFiles.GarviDex.SiteDoesNotUseAccruals
        GroupsSL = New SortedList(Of String, List(Of String))

        ' The weekend-action combo is bound to the same action-code table that later supplies the
        ' approval grid's drop-down lists; its display and value members are column names looked
        ' up from the string table.
        cmbWeekendActions.DataSource = LeaveActionCodesDt
        cmbWeekendActions.DisplayMember = StringResources2.StringTable.GetMessageText(795574)
        cmbWeekendActions.ValueMember = StringResources2.StringTable.GetMessageText(245602)

        ' GroupsSL maps each group name to the names of its accruals. Groups with no accruals are
        ' left out, and for a repeated group name only the first group is kept. Because SortedList
        ' orders its keys, the SQL batch below is built in group-name order.
        If UsesAccruals Then
            For GrpCounter = 0 To _comodFiles.Groups.Current.Groups.Count - 1
                GroupName = _comodFiles.Groups.Current.Groups(GrpCounter).Name
                If _comodFiles.Groups.Current.Groups(GrpCounter).Accruals.Count > 0 Then
                    If Not GroupsSL.ContainsKey(GroupName) Then
                        GroupsSL.Add(GroupName, New List(Of String))
                        For AccIndex = 0 To _comodFiles.Groups.Current.Groups(GrpCounter).Accruals.Count - 1
                            UsesAccruals = True
                            GroupsSL(GroupName).Add(_comodFiles.Groups.Current.Groups(GrpCounter).Accruals(AccIndex).Name)
                        Next
                    End If
                End If
            Next

            'Make sure every group / accrual combination has its settings line
            SqlTemplate = StringResources2.StringTable.GetMessageText(795608)
            ' Each pair gets its own copy of the template, with three placeholders replaced by the
            ' session username, the group name and the accrual name. Single quotes are doubled so
            ' the values stay inside their SQL string literals. For example, a group named O'Neil
            ' becomes O''Neil.
            SqlBatch = ""
            For KeyCounter = 0 To GroupsSL.Count - 1
                KeyGroupName = GroupsSL.Keys(KeyCounter)
                For ListCounter = 0 To GroupsSL(KeyGroupName).Count - 1
                    KeyAccName = GroupsSL(KeyGroupName)(ListCounter)
                    SqlLine = SqlTemplate
                    SqlLine = SqlLine.Replace(StringResources2.StringTable.GetMessageText(798424), Replace(Cloud.Session.modSession.Username, "'", "''"))
                    SqlLine = SqlLine.Replace(StringResources2.StringTable.GetMessageText(798446), Replace(KeyGroupName, "'", "''"))
                    SqlLine = SqlLine.Replace(StringResources2.StringTable.GetMessageText(798468), Replace(KeyAccName, "'", "''"))
                    SqlBatch = SqlBatch & SqlLine & StringResources2.StringTable.GetMessageText(12150)
                Next
            Next
            ' The batch is sent in one call, and only when at least one group has accruals.
            If SqlBatch <> "" Then
                modSportal.Run_SportalSqlCmd(SqlBatch)
            End If
        End If

        ' Reads the site's settings lines, filtered by the site code that DataUtils.Squote wraps
        ' in quotes.
        LeaveUseDt = modSportal.Get_SportalTable(StringResources2.StringTable.GetMessageText(798492) & StringResources2.StringTable.GetMessageText(63856) & DataUtils.Squote(GetSiteCodeForSportal()) & StringResources2.StringTable.GetMessageText(799562) & StringResources2.StringTable.GetMessageText(799618))

        LineType = StringResources2.StringTable.GetMessageText(78944)
        LeaveCodesDt = New DataTable
        ApprovalActionsDt = New DataTable
        AccrualsDt = New DataTable
        CapExclusionsDt = New DataTable
        ' Each pivot table starts with only the key column. The boolean columns are added one by
        ' one as new column names turn up in the lines.
        LeaveCodesDt.Columns.Add(StringResources2.StringTable.GetMessageText(26730))
        AccrualsDt.Columns.Add(StringResources2.StringTable.GetMessageText(26730))
        CapExclusionsDt.Columns.Add(StringResources2.StringTable.GetMessageText(26730))

        ' Collects distinct group names, so that lines whose row key no longer names a group can
        ' be pruned.
        GroupNamesList = New List(Of String)
        For GroupIndex = 0 To _comodFiles.Groups.Current.Groups.Count - 1
            If Not GroupNamesList.Contains(_comodFiles.Groups.Current.Groups(GroupIndex).Name) Then
                GroupNamesList.Add(_comodFiles.Groups.Current.Groups(GroupIndex).Name)
            End If
        Next

        'Drop the lines of groups that no longer exist
        For RowIndex = LeaveUseDt.Rows.Count - 1 To 0 Step -1
            ' The loop runs from last to first so that RemoveAt does not shift rows it has not yet
            ' visited.
            CellValue = LeaveUseDt.Rows(RowIndex)(StringResources2.StringTable.GetMessageText(441094))
            If Not GroupNamesList.Contains(CStr(CellValue)) Then
                LeaveUseDt.Rows.RemoveAt(RowIndex)
            End If
        Next

        ' One approval row is built for each leave-code line. The Boolean column defaults to
        ' False, and the from/to columns receive display texts taken from the action-code table
        ' rather than the raw codes.
        With ApprovalActionsDt
            .Columns.Add(StringResources2.StringTable.GetMessageText(26730))
            .Columns.Add(StringResources2.StringTable.GetMessageText(87932))
            With .Columns.Add("")
                .ColumnName = StringResources2.StringTable.GetMessageText(799696)
                .DataType = GetType(Boolean)
                .DefaultValue = False
            End With
            .Columns.Add(StringResources2.StringTable.GetMessageText(799732))
            .Columns.Add(StringResources2.StringTable.GetMessageText(799772))
            .Columns.Add(StringResources2.StringTable.GetMessageText(799826))
            .Columns.Add(StringResources2.StringTable.GetMessageText(87864))
            .Columns.Add(StringResources2.StringTable.GetMessageText(87884))
            .Columns.Add(StringResources2.StringTable.GetMessageText(87954))
        End With

        LeaveUseDt.NewRow()

        For Each RowItem In LeaveUseDt.Rows
            LineType = CStr(RowItem(StringResources2.StringTable.GetMessageText(87864)))
            ColName = CStr(RowItem(StringResources2.StringTable.GetMessageText(87932)))
            IsAllowed = False
            RowKey = CStr(RowItem(StringResources2.StringTable.GetMessageText(26730)))
            IsFlagged = (RowItem(StringResources2.StringTable.GetMessageText(88016)) = StringResources2.StringTable.GetMessageText(12138))
            ' The combined key has the same shape as the keys rebuilt from grid cells when
            ' styling. For example, row key A and column X give A, the separator, then X.
            CombinedKey = RowKey & StringResources2.StringTable.GetMessageText(33444) & ColName

            ' Lines of this type are skipped when accruals are unused, or when their group or
            ' accrual is absent from GroupsSL. This stops pairs that no longer exist from adding
            ' columns or keys.
            If LineType = StringResources2.StringTable.GetMessageText(78322) Then
                If Not UsesAccruals Then Continue For
                If Not GroupsSL.ContainsKey(RowKey) Then Continue For
                If Not GroupsSL(RowKey).Contains(ColName) Then Continue For
            End If

            If LineType = StringResources2.StringTable.GetMessageText(78944) Then
                ' A leave-code cell counts as allowed only when both checked fields equal the same
                ' message text.
                IsAllowed = (RowItem(StringResources2.StringTable.GetMessageText(87884)) = StringResources2.StringTable.GetMessageText(12138) And RowItem(StringResources2.StringTable.GetMessageText(799894)) = StringResources2.StringTable.GetMessageText(12138))
                TargetDt = LeaveCodesDt
                _allowedColumnValues.Add(CombinedKey)
                With ApprovalActionsDt
                    NewRw = .NewRow
                    NewRw(StringResources2.StringTable.GetMessageText(26730)) = RowKey
                    NewRw(StringResources2.StringTable.GetMessageText(87932)) = ColName
                    FromKey = RowItem(StringResources2.StringTable.GetMessageText(88058)).ToString()
                    ToKey = RowItem(StringResources2.StringTable.GetMessageText(88118)).ToString()
                    ' Both codes are looked up in the action-code table. When no row matches, the
                    ' from or to column is left empty.
                    FromRows = LeaveActionCodesDt.Select(StringResources2.StringTable.GetMessageText(495898) & FromKey & StringResources2.StringTable.GetMessageText(32296))
                    ToRows = LeaveActionCodesDt.Select(StringResources2.StringTable.GetMessageText(495898) & ToKey & StringResources2.StringTable.GetMessageText(32296))
                    If FromRows.Length <> 0 Then NewRw(StringResources2.StringTable.GetMessageText(799772)) = FromRows(0)(StringResources2.StringTable.GetMessageText(795574))
                    If ToRows.Length <> 0 Then NewRw(StringResources2.StringTable.GetMessageText(799826)) = ToRows(0)(StringResources2.StringTable.GetMessageText(795574))
                    NewRw(StringResources2.StringTable.GetMessageText(799696)) = modSportal_SharedClasses.YNToBool(CStr(RowItem(StringResources2.StringTable.GetMessageText(799918))))
                    NewRw(StringResources2.StringTable.GetMessageText(799732)) = RowItem(StringResources2.StringTable.GetMessageText(799968))
                    NewRw(StringResources2.StringTable.GetMessageText(87864)) = RowItem(StringResources2.StringTable.GetMessageText(87864))
                    NewRw(StringResources2.StringTable.GetMessageText(87884)) = RowItem(StringResources2.StringTable.GetMessageText(87884))
                    NewRw(StringResources2.StringTable.GetMessageText(87954)) = RowItem(StringResources2.StringTable.GetMessageText(87954))
                    .Rows.Add(NewRw)
                End With
            Else
                ' For the remaining lines a single field decides whether the cell is allowed, and
                ' the key goes into the row set used for the accrual grid.
                IsAllowed = (RowItem(StringResources2.StringTable.GetMessageText(799894)) = StringResources2.StringTable.GetMessageText(12138))
                TargetDt = AccrualsDt
                _allowedRowValues.Add(CombinedKey)
            End If

            ' The first line that names a column creates it as Boolean, so the tables end up with
            ' one column for each distinct column name.
            If Not TargetDt.Columns.Contains(ColName) Then
                TargetDt.Columns.Add(ColName, GetType(Boolean))
            End If

            ' Cap exclusions mirror the leave-code lines. There is one row per row key and one
            ' Boolean column per column name, holding the flag read from the line.
            If LineType = StringResources2.StringTable.GetMessageText(78944) Then
                With CapExclusionsDt
                    If Not .Columns.Contains(ColName) Then
                        .Columns.Add(ColName, GetType(Boolean))
                    End If
                End With
                CapRows = CapExclusionsDt.Select(StringResources2.StringTable.GetMessageText(800004) & DataUtils.Squote(RowKey))
                If CapRows.Length <> 0 Then
                    CapRow = CapRows(0)
                Else
                    CapRow = CapExclusionsDt.NewRow
                    CapExclusionsDt.Rows.Add(CapRow)
                End If
                CapRow(StringResources2.StringTable.GetMessageText(26730)) = RowKey
                CapRow(ColName) = IsFlagged
            End If

            ' Lines that share a row key merge into one table row. For example, lines A/X and A/Y
            ' produce a single row A with both X and Y set.
            FoundRows = TargetDt.Select(StringResources2.StringTable.GetMessageText(800004) & DataUtils.Squote(RowKey))
            If FoundRows.Length <> 0 Then
                TargetRow = FoundRows(0)
            Else
                TargetRow = TargetDt.NewRow
                TargetDt.Rows.Add(TargetRow)
            End If
            TargetRow(StringResources2.StringTable.GetMessageText(26730)) = RowKey
            TargetRow(ColName) = IsAllowed
        Next

        Try
            ' The table is sorted by key through an empty filter. CopyToDataTable throws when the
            ' table has no rows, and the catch then keeps the unsorted table with its columns
            ' intact. The same applies to the next three blocks.
            LeaveCodesDt = LeaveCodesDt.Select("", StringResources2.StringTable.GetMessageText(26730)).CopyToDataTable
        Catch exc As Exception
        End Try

        Try
            AccrualsDt = AccrualsDt.Select("", StringResources2.StringTable.GetMessageText(26730)).CopyToDataTable
        Catch exc As Exception
        End Try

        Try
            CapExclusionsDt = CapExclusionsDt.Select("", StringResources2.StringTable.GetMessageText(26730)).CopyToDataTable
        Catch exc As Exception
        End Try

        Try
            ' Approval actions are sorted by a different looked-up column from the three pivot
            ' tables.
            ApprovalActionsDt = ApprovalActionsDt.Select("", StringResources2.StringTable.GetMessageText(800028)).CopyToDataTable
        Catch exc As Exception
        End Try

        ' The last argument differs only for the approval grid; the three pivot grids share the
        ' same setting.
        DataUtils.LoadC1FromDataSource(Me, grdLeaveCodes, LeaveCodesDt, True)
        DataUtils.LoadC1FromDataSource(Me, grdAccrualCodes, AccrualsDt, True)
        DataUtils.LoadC1FromDataSource(Me, grdCapExclusions, CapExclusionsDt, True)
        DataUtils.LoadC1FromDataSource(Me, grdApprovalActions, ApprovalActionsDt, False)

        ' Columns after the key column hold the pivoted flags and become editable check boxes. The
        ' key column and any columns before it stay read-only.
        For ColCounter = 0 To grdCapExclusions.Cols.Count - 1
            If ColCounter > grdCapExclusions.Cols(StringResources2.StringTable.GetMessageText(26730)).Index Then
                grdCapExclusions.Cols(ColCounter).DataType = GetType(Boolean)
                grdCapExclusions.Cols(ColCounter).AllowEditing = True
            Else
                grdCapExclusions.Cols(ColCounter).AllowEditing = False
            End If
        Next

        For ColCounter = 0 To grdLeaveCodes.Cols.Count - 1
            If ColCounter > grdLeaveCodes.Cols(StringResources2.StringTable.GetMessageText(26730)).Index Then
                grdLeaveCodes.Cols(ColCounter).DataType = GetType(Boolean)
                grdLeaveCodes.Cols(ColCounter).AllowEditing = True
            Else
                grdLeaveCodes.Cols(ColCounter).AllowEditing = False
            End If
        Next

        ' The test is written the other way round from the two loops above, but the columns end up
        ' the same way: read-only up to the key column, editable Booleans after it.
        For ColCounter = 0 To grdAccrualCodes.Cols.Count - 1
            If ColCounter <= grdAccrualCodes.Cols(StringResources2.StringTable.GetMessageText(26730)).Index Then
                grdAccrualCodes.Cols(ColCounter).AllowEditing = False
            Else
                grdAccrualCodes.Cols(ColCounter).DataType = GetType(Boolean)
                grdAccrualCodes.Cols(ColCounter).AllowEditing = True
            End If
        Next

        'Grey out the cells of combinations that are not allowed
        With grdLeaveCodes
            ' Redraw is off during bulk styling so that the grid repaints once at the end instead
            ' of after each cell.
            .Redraw = False
            For RowCounter = 1 To .Rows.Count - 1
                For ColCounter = .Cols(StringResources2.StringTable.GetMessageText(26730)).Index + 1 To .Cols.Count - 1
                    ' Row 0 is skipped as the header row. For example, if only lines A/X and B/Y
                    ' were loaded, the table has rows A and B and columns X and Y, so cells A/Y
                    ' and B/X are not in the set and get greyed.
                    CellKey = CStr(.Item(RowCounter, StringResources2.StringTable.GetMessageText(26730)) & StringResources2.StringTable.GetMessageText(33444) & .Cols(ColCounter).Name)
                    If Not _allowedColumnValues.Contains(CellKey) Then
                        .SetCellStyle(RowCounter, ColCounter, .Styles(StringResources2.StringTable.GetMessageText(791144)))
                    End If
                Next
            Next
            .Redraw = True
        End With

        ' Accrual cells are checked against _allowedRowValues, because their keys were collected
        ' in the non-leave-code branch.
        With grdAccrualCodes
            .Redraw = False
            For RowCounter = 1 To .Rows.Count - 1
                For ColCounter = .Cols(StringResources2.StringTable.GetMessageText(26730)).Index + 1 To .Cols.Count - 1
                    CellKey = CStr(.Item(RowCounter, StringResources2.StringTable.GetMessageText(26730)) + StringResources2.StringTable.GetMessageText(33444) + .Cols(ColCounter).Name)
                    If Not _allowedRowValues.Contains(CellKey) Then
                        .SetCellStyle(RowCounter, ColCounter, .Styles(StringResources2.StringTable.GetMessageText(791144)))
                    End If
                Next
            Next
            .Redraw = True
        End With

        ' Cap-exclusion cells come from the leave-code lines, so they are checked against the same
        ' set as the leave-code grid.
        With grdCapExclusions
            .Redraw = False
            For RowCounter = 1 To .Rows.Count - 1
                For ColCounter = .Cols(StringResources2.StringTable.GetMessageText(26730)).Index + 1 To .Cols.Count - 1
                    CellKey = CStr(.Item(RowCounter, StringResources2.StringTable.GetMessageText(26730)) + StringResources2.StringTable.GetMessageText(33444) + .Cols(ColCounter).Name)
                    If Not _allowedColumnValues.Contains(CellKey) Then
                        .SetCellStyle(RowCounter, ColCounter, .Styles(StringResources2.StringTable.GetMessageText(791144)))
                    End If
                Next
            Next
            .Redraw = True
        End With

        With grdApprovalActions
            .Redraw = False
            ComboListText = ""
            For RowCounter = 0 To LeaveActionCodesDt.Rows.Count - 1
                ' The separator is added only before the second and later entries, so the list has
                ' no leading separator. For example, codes P and Q give P, the separator, then Q.
                ComboListText = ComboListText & If(ComboListText = "", "", StringResources2.StringTable.GetMessageText(32762))
                ComboListText = CStr(ComboListText & LeaveActionCodesDt.Rows(RowCounter)(StringResources2.StringTable.GetMessageText(795574)))
            Next
            .AllowEditing = True
            .Cols(StringResources2.StringTable.GetMessageText(799772)).AllowEditing = True
            .Cols(StringResources2.StringTable.GetMessageText(799826)).AllowEditing = True
            .Cols(StringResources2.StringTable.GetMessageText(799696)).AllowEditing = True
            .Cols(StringResources2.StringTable.GetMessageText(799696)).DataType = GetType(Boolean)
            .Cols(StringResources2.StringTable.GetMessageText(799696)).Visible = True
            ' Both from and to columns offer the same choices as the weekend-action combo, because
            ' all three are built from the same action-code table.
            .Cols(StringResources2.StringTable.GetMessageText(799826)).ComboList = ComboListText
            .Cols(StringResources2.StringTable.GetMessageText(799772)).ComboList = ComboListText
            .Cols(StringResources2.StringTable.GetMessageText(87864)).Visible = False
            .Cols(StringResources2.StringTable.GetMessageText(87884)).Visible = False
            .Cols(StringResources2.StringTable.GetMessageText(87954)).Visible = False
            ' Any approval row whose key and column name pair is not in _allowedColumnValues is
            ' hidden rather than removed, so it stays in the bound data.
            For RowCounter = 1 To .Rows.Count - 1
                CellKey = CStr(.Item(RowCounter, StringResources2.StringTable.GetMessageText(26730)) + StringResources2.StringTable.GetMessageText(33444) + .Item(RowCounter, StringResources2.StringTable.GetMessageText(87932)))
                If Not _allowedColumnValues.Contains(CellKey) Then
                    .Rows(RowCounter).Visible = False
                End If
            Next
            .Redraw = True
        End With

        ' Runs last, after every grid is bound, styled and filtered.
        HideUnhideNtBookable()

    End Sub

End Class
End Namespace
