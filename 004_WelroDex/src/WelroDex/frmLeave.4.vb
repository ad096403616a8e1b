' Drives the leave calendar and the staff leave summary grid. Adding leave through the editor,
' resetting the calendar and re-requesting leave each end by rebuilding the per-day leave lists
' with BuildDayLeaveLists. LoadStaffLeaves reads the shared _comodMain.gLeaveDates for each
' pipe-separated code and name entry in _leaveLines, turns every split of every leave date into
' one row, and binds the sorted rows to grdStaff with subtotals of hours.
Namespace WelroDex
Partial Public Class frmLeave
    Inherits System.Windows.Forms.Form

    Public WithEvents dtLeaveFrom As System.Windows.Forms.DateTimePicker

    ' The type and hours columns of the staff leave summary; the summary is sorted on the column
    ' its subtotals group by.
    Private Const gcTYPE As String = "Type"
    Private Const gcHOURS As String = "Hours"
    ''' <summary>
    ''' Equals the column name filled with ls.RoleType, so the sort in LoadStaffLeaves groups rows
    ''' by role type before Subtotal totals on that column.
    ''' </summary>
    Private Const ACL_ID As String = GlobalConstants.STAFF_ID

    ''' <summary>
    ''' Opens the editor for a new leave over the selected cells. The day lists are rebuilt only
    ''' when the editor returns OK, but the summary grid is reloaded either way.
    ''' </summary>
    Private Sub ShowLeaveEditor(ByVal cellStartDate As Date, ByVal cellEndDate As Date)
        Dim frm As frmLeaveSpecific

        frm = New frmLeaveSpecific(cellStartDate, cellEndDate, Me, "", "", GlobalConstants.NEW_LEAVE_ID, False)
        ' An editor with no staff to pick is reported as already requested, and neither the dialog
        ' nor the reload runs.
        If frm.cboStaff.Count = 0 Then
            MessageBox.Show(Me, "This leave has already been requested", "Leave request", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If frm.ShowDialog(Me) = DialogResult.OK Then
            BuildDayLeaveLists()
        End If
        frm = Nothing
        LoadStaffLeaves()
    End Sub

    Private Sub HandleResetCalendar(ByVal sender As Object, ByVal e As EventArgs)
        ResetCalendarToToday()
    End Sub

    ''' <summary>
    ''' The arguments are ignored; any call simply rebuilds the day lists.
    ''' </summary>
    Private Sub RefreshLeaveState(ByVal SelectedFrom As System.DateTime, ByVal Cancel As Boolean, ByRef selectedItem() As Integer)
        BuildDayLeaveLists()
    End Sub

    Private Sub ResetCalendarToToday()
        ' Now() includes the time of day, not just the date.
        Me._calMain._StartDate = Now()
        BuildDayLeaveLists()
    End Sub

    Private Sub _calMain_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles _calMain.MouseHover
    End Sub

    Private Sub OnPlaceholderShown(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Runs only after a Yes answer. The stored and current lists both start as Nothing and are
    ''' passed to ReadLeaveAPI2_0 before the shared leave dates are cleared.
    ''' </summary>
    Private Sub SyncLeaveRecords(ByVal sender As Object, ByVal e As EventArgs) Handles butClearLeaves.Click
        Dim lLeaves As ObsaTo.Core.LeaveList, lStoredLeaves As ObsaTo.Core.LeaveList
        Dim oLeave As New clLeave
        Dim oLeaveReader As New clLeave

        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are you sure you want to update leave requests in the database?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Re-request leaves") = DialogResult.Yes Then
            lStoredLeaves = Nothing
            lLeaves = Nothing
            _comodSerialise.ReadLeaveAPI2_0(Me, lStoredLeaves, lLeaves, False)
            _comodMain.gLeaveDates.Clear()
            ' A fresh empty list replaces whatever the read left in lLeaves, so the write gets the
            ' stored list plus an empty current list.
            lLeaves = New ObsaTo.Core.LeaveList
            _comodSerialise.WriteLeaveAPI2_0(Me, lStoredLeaves, lLeaves, True)
            BuildDayLeaveLists()
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Leave requests were not updated.", MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch and binds a new summary table to it. Any exception ends the
    ''' load silently, leaving the grid as far as it had got.
    ''' </summary>
    Public Sub LoadStaffLeaves()
        Dim dStartDate As Date
        Dim dtSummary As DataTable
        Dim i As Integer
        Dim sCode As String, sName As String
        Dim oLeaveDates As Object, oLeaveDate As clsLeaveDates.clsLeaveDate
        Dim lRoleList As List(Of clRoster.clSplit), ls As clRoster.clSplit
        Dim drSummary As DataRow

        ' Dropping the time keeps leave on the chosen day. A picker value of 3 Jan 14:00 gives 3
        ' Jan 00:00, which skips 2 Jan and keeps 3 Jan.
        dStartDate = Me.dtLeaveFrom.Value.Date
        Try
            With Me.grdStaff
                .DataSource = Nothing
                .Styles.Alternate.BackColor = Nothing
                .Rows.Count = 1
                .Cols.Count = 6
                .Cols.Fixed = 0
                .Tree.Column = 1
                .AllowEditing = False
                .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf
                .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
                .Cols(0).Caption = GlobalConstants.CODE
                .Cols(1).Caption = GlobalConstants.NAME
                .Cols(2).Caption = GlobalConstants.STAFF_ID
                .Cols(3).Caption = GlobalConstants.LEAVES
                .Cols(4).Caption = gcTYPE
                .Cols(5).Caption = gcHOURS
                .Cols(0).Name = GlobalConstants.CODE
                .Cols(1).Name = GlobalConstants.NAME
                .Cols(2).Name = GlobalConstants.STAFF_ID
                .Cols(3).Name = GlobalConstants.LEAVES
                .Cols(3).Format = "0.###"
                .Cols(4).Name = gcTYPE
                .Cols(5).Name = gcHOURS
                .Cols(5).Format = "0.###"
                .ExtendLastCol = False
                .Cols(0).Visible = False
                .Cols.Frozen = 0
                LoadStaff()

                sCode = ""
                sName = ""
                dtSummary = New DataTable()
                With dtSummary
                    .Columns.Add(GlobalConstants.CODE)
                    .Columns.Add(GlobalConstants.NAME)
                    .Columns.Add(GlobalConstants.STAFF_ID)
                    .Columns.Add(GlobalConstants.LEAVES, GetType(Decimal))
                    .Columns.Add(gcTYPE)
                    .Columns.Add(gcHOURS, GetType(Double))
                End With

                For i = 0 To _leaveLines.Count - 1
                    ' Field 0 is the staff code and field 1 the name. An entry with no "|" throws
                    ' here and ends the whole load.
                    sCode = Split(_leaveLines(i), "|")(0)
                    sName = Split(_leaveLines(i), "|")(1)
                    oLeaveDates = _comodMain.gLeaveDates.getLeaveFromStaffCode(sCode)
                    For Each oLeaveDate In oLeaveDates
                        If oLeaveDate.getDateOfLeave < dStartDate Then Continue For
                        lRoleList = oLeaveDate.getLeaveShiftStruct.ContainedSplits
                        ' Sorting the splits puts each date's rows in clRoster.SplitComparitor
                        ' order before they are added.
                        lRoleList.Sort(AddressOf clRoster.SplitComparitor)
                        For Each ls In lRoleList
                            drSummary = dtSummary.NewRow
                            drSummary(GlobalConstants.CODE) = sCode
                            drSummary(GlobalConstants.NAME) = sName
                            drSummary(GlobalConstants.STAFF_ID) = ls.RoleType 'staff own detail
                            drSummary(GlobalConstants.LEAVES) = oLeaveDate.LeaveValue
                            drSummary(gcTYPE) = ls.Span.ToString
                            ' Dividing with / gives a Double in Visual Basic, so 45 minutes
                            ' becomes 0.75 hours, not 0.
                            drSummary(gcHOURS) = ls.Span.Minutes / 60
                            dtSummary.Rows.Add(drSummary)
                        Next
                    Next
                Next

                ' An empty filter keeps every row. CopyToDataTable throws when there are no rows,
                ' so an empty summary ends in the catch with the grid left unbound.
                dtSummary = dtSummary.Select("", ACL_ID & " asc").CopyToDataTable
                .DataSource = dtSummary
                ' Binding recreates the columns, so the code column is hidden again here.
                .Cols(0).Visible = False
                ' Sums Hours at tree level 1 for each run of equal values in column 2, which is
                ' why the rows were sorted on that column first.
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, 2, .Cols(gcHOURS).Index)
                .Cols(5).Format = "0.###"
                .AutoSizeCols()
                .AutoSizeRows()
                ' Shows the tree only down to level 1, so the subtotal rows appear first.
                .Tree.Show(1)
            End With
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
