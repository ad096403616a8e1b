' Supports manually pairing staff rows in grdBridaToStaff with rows in grdSSStaff, using a Select
' tick column in each grid. ManualMatch switches the mode on or off. Switching it on hides rows
' that already carry a match and records them in _hiddenDomeRows and _staffMappingRows, so
' switching it off can show them again. ApplyMatchFromGrid copies identifiers between exactly one
' ticked row in each grid and records both rows in _pendingMatchRows and _breakRows;
' ClearAllMatches empties those lists and the match columns. HideGroupRowsAsRequired and
' ClearSelectionOnGrids keep group rows and ticks consistent with what is visible and selected.
Imports C1.Win.C1FlexGrid
Imports WelroDex.LorvoNo
Namespace WelroDex
Partial Public Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns manual matching on or off. The same call both prepares the grids on entry and restores
    ''' them on exit, so it must be called with False to undo a True call.
    ''' </summary>
    Public Sub ManualMatch(ByVal enable As Boolean)

        Dim StaffGridToDo As NewFlexGrid()
        Dim StaffGridEndCol As Integer
        Dim CopyRow As Row
        Dim lastRow As Integer

        ' While matching, only btnMatchSelected acts; bulk matching and the hide-matched option
        ' are locked until the mode is turned off.
        btnMatchSelected.Enabled = enable
        chkHideMatched.Enabled = Not enable
        Me.btnMatch.Enabled = Not enable

        ' Detached for the whole call and reattached only on the disable path below, so edits in
        ' grdBridaToStaff do not reach OnStaffGridRowChanged while manual matching is on.
        RemoveHandler grdBridaToStaff.AfterEdit, AddressOf Me.OnStaffGridRowChanged

        If enable Then
            ' Emptied so the lists hold only rows hidden by this enable pass; the disable branch
            ' re-shows exactly those rows.
            _hiddenDomeRows.Clear()
            _staffMappingRows.Clear()
        Else
            'show again the rows that were hidden when matching was switched on
            For Each r As Row In _hiddenDomeRows
                r.Visible = True
            Next
            For Each r As Row In _staffMappingRows
                r.Visible = True
            Next
        End If

        grdBridaToStaff.Cols(BridaToClasses.StaffDTNames.Select).Visible = enable
        grdSSStaff.Cols(BridaToClasses.StaffDTNames.Select).Visible = enable

        If enable Then
            StaffGridToDo = New NewFlexGrid() {grdBridaToStaff, grdSSStaff}
            ' Repainting is suspended during the per-row loop; both grids get Redraw back after
            ' the If on either path.
            grdBridaToStaff.Redraw = False
            grdSSStaff.Redraw = False
            StaffGridEndCol = StaffGridToDo.Length - 1
            For i As Integer = 0 To StaffGridEndCol
                StaffGridToDo(i).Cols(BridaToClasses.StaffDTNames.Select).AllowEditing = True
                lastRow = StaffGridToDo(i).Rows.Count - 1
                ' Row 0 is skipped as the header. Each data row is first made visible and
                ' unticked, so whether it ends up hidden depends only on its match column.
                For Rowcount As Integer = 1 To lastRow
                    CopyRow = StaffGridToDo(i).Rows(Rowcount)
                    CopyRow.Visible = True
                    CopyRow(BridaToClasses.StaffDTNames.Select) = False
                    'all matched rows have to be hidden
                    If i = 0 Then
                        ' Index 0 is grdBridaToStaff, where a row counts as matched when it has a
                        ' DomeOperatorId. Index 1 is grdSSStaff, where a StaffCode marks it as
                        ' matched.
                        If CopyRow(BridaToClasses.StaffDTNames.DomeOperatorId) <> "" Then
                            CopyRow.Visible = False
                            _hiddenDomeRows.Add(CopyRow)
                        End If
                    Else
                        If CopyRow(BridaToClasses.StaffDTNames.StaffCode) <> "" Then
                            CopyRow.Visible = False
                            _staffMappingRows.Add(CopyRow)
                        End If
                    End If
                Next
                ' Sits inside the grid loop, so filtering runs once after each grid's pass, twice
                ' per enable.
                ApplyStaffGridFiltering()
            Next
        End If

        grdBridaToStaff.Redraw = True
        grdSSStaff.Redraw = True

        If Not enable Then
            AddHandler grdBridaToStaff.AfterEdit, AddressOf Me.OnStaffGridRowChanged

            ApplyStaffGridFiltering()
        End If

    End Sub

    ''' <summary>
    ''' Needs exactly one ticked row in each grid. For example, counts of 0 and 1 give "no items
    ''' selected", 1 and 2 fail the equal-count check, and 2 and 2 still fail the single-row check.
    ''' Only 1 and 1 reaches the copy.
    ''' </summary>
    Private Sub ApplyMatchFromGrid(ByVal sender As Object, _
                                   ByVal e As System.EventArgs)

        Dim sourceRows As List(Of Row)
        Dim targetGridRows As List(Of Row)

        targetGridRows = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdBridaToStaff, BridaToClasses.StaffDTNames.Select, True)
        sourceRows = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdSSStaff, BridaToClasses.StaffDTNames.Select, True)
        If targetGridRows.Count = 0 OrElse sourceRows.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "There are no items selected.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        If targetGridRows.Count <> sourceRows.Count Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "There must be one item selected in the target list to match the selected source Dome item.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        If targetGridRows.Count <> 1 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "There must be one item selected in the target list to match the selected source Dome item.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' DomeOperatorId is written before updateStaffMapFromGrid runs, so that call sees the new
        ' id. The StaffCode is copied back to the source row only afterwards.
        targetGridRows(0)(BridaToClasses.StaffDTNames.DomeOperatorId) = sourceRows(0)(BridaToClasses.StaffDTNames.DomeOperatorId)
        updateStaffMapFromGrid(targetGridRows(0))
        sourceRows(0)(BridaToClasses.StaffDTNames.StaffCode) = targetGridRows(0)(BridaToClasses.StaffDTNames.StaffCode)
        ' The target row is recorded in _pendingMatchRows and the source row in _breakRows;
        ' ClearAllMatches empties both lists.
        _pendingMatchRows.Add(targetGridRows(0))
        _breakRows.Add(sourceRows(0))
        grdBridaToStaff.AutoSizeCols()
        grdSSStaff.AutoSizeCols()
    End Sub

    Private Sub HandleFilterRequested(ByVal sender As Object, _
                                            ByVal e As System.EventArgs)

        ApplyStaffGridFiltering()

    End Sub

    Private Sub HandleFilterRefresh(ByVal sender As Object, _
                                            ByVal e As System.EventArgs)


        ApplyStaffGridFiltering()

    End Sub

    ''' <summary>
    ''' Hides each visible group row with no visible data row under it. For example, given
    ''' group(level 0) at row 1, hidden data rows 2–3, and group(level 0) at row 4, row 1 is hidden.
    ''' Nested groups at deeper levels are stepped over, so only data rows decide.
    ''' </summary>
    Public Sub HideGroupRowsAsRequired(ByVal ForGrid As C1FlexGrid)

        Dim rowlast As Integer
        Dim rowcount As Integer

        Dim row As Row
        Dim HideGroup As Boolean
        Dim tempRow As Row
        Dim currrowcount As Integer

        rowlast = ForGrid.Rows.Count - 1
        For rowcount = ForGrid.Rows.Fixed To rowlast
            row = ForGrid.Rows(rowcount)
            'only group rows that are still visible are checked
            If row.IsNode AndAlso row.Visible Then
                HideGroup = True
                currrowcount = rowcount + 1
                While currrowcount <= ForGrid.Rows.Count - 1
                    tempRow = ForGrid.Rows(currrowcount)
                    ' A node at the same or a shallower level ends this group's span; the scan
                    ' also ends at the last row.
                    If tempRow.IsNode Then
                        'we hit the next group at the same or a higher level
                        If tempRow.Node.Level <= row.Node.Level Then
                            Exit While
                        End If
                    ElseIf tempRow.Visible Then
                        'a visible child row keeps the group visible
                        HideGroup = False
                        Exit While
                    End If
                    currrowcount = currrowcount + 1
                End While
                If HideGroup Then
                    row.Visible = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Wipes every match in both grids and empties the pending lists. Row visibility and Select
    ''' ticks are left as they are.
    ''' </summary>
    Private Sub ClearAllMatches(ByVal sender As Object, ByVal e As EventArgs)

        Dim StaffGridToDo As List(Of NewFlexGrid)
        Dim ClearColumns As List(Of String)
        Dim row As Row

        StaffGridToDo = (New NewFlexGrid() {grdBridaToStaff, grdSSStaff}).ToList()
        ClearColumns = (New String() {BridaToClasses.StaffDTNames.DomeOperatorId, BridaToClasses.StaffDTNames.StaffCode}).ToList()
        _pendingMatchRows.Clear()
        _breakRows.Clear()
        For i As Integer = 0 To StaffGridToDo.Count - 1
            For Rowcount As Integer = StaffGridToDo(i).Rows.Fixed To StaffGridToDo(i).Rows.Count - 1
                row = StaffGridToDo(i).Rows(Rowcount)
                ' ClearColumns is indexed in step with StaffGridToDo. Grid 0 loses DomeOperatorId
                ' and also OperatorId, while grid 1 loses StaffCode.
                row(ClearColumns(i)) = ""
                If i = 0 Then
                    row(BridaToClasses.StaffDTNames.OperatorId) = ""
                End If
            Next
        Next
    End Sub

    Private Sub OnManualMatchClick(ByVal sender As Object, _
                                     ByVal e As System.EventArgs)

        ManualMatch(chkManualMatch.Checked)

    End Sub

    ''' <summary>
    ''' Keeps at most one tick across both grids when a Select cell in grdBridaToStaff is clicked.
    ''' Any tick in grdSSStaff is cleared too, so the source row must be ticked again afterwards.
    ''' </summary>
    Private Sub ClearSelectionOnGrids(ByVal sender As Object, ByVal e As EventArgs)

        Dim selectValue As Object
        Dim currentRow As Row
        Dim targetGridRows As List(Of Row)
        Dim sourceRows As List(Of Row)

        If chkManualMatch.Checked Then
            ' Acts only in manual mode and only when the current column of grdBridaToStaff is
            ' Select; clicks elsewhere leave all ticks alone.
            If grdBridaToStaff.Col = grdBridaToStaff.Cols.IndexOf(BridaToClasses.StaffDTNames.Select) Then
                ' The value is read first because the loops below would overwrite it. Afterwards
                ' only the current grdBridaToStaff row can hold a tick, across both grids.
                selectValue = grdBridaToStaff(grdBridaToStaff.Row, BridaToClasses.StaffDTNames.Select)
                currentRow = grdBridaToStaff.Rows(grdBridaToStaff.Row)
                targetGridRows = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdBridaToStaff, BridaToClasses.StaffDTNames.Select, True)
                sourceRows = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdSSStaff, BridaToClasses.StaffDTNames.Select, True)
                For Each r As Row In targetGridRows
                    r(BridaToClasses.StaffDTNames.Select) = False
                Next
                For Each r As Row In sourceRows
                    r(BridaToClasses.StaffDTNames.Select) = False
                Next
                currentRow(BridaToClasses.StaffDTNames.Select) = selectValue
            End If
        End If

    End Sub

End Class
End Namespace
