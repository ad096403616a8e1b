' Drives manual matching of staff rows between grdBridaToStaff and grdExtIntStaff. Toggling
' chkManualMatch calls ManualMatch, which shows the SELECT columns and hides rows that already
' carry a match value. Those hidden rows are kept in SiteRows and StaffRows so that leaving the
' mode can show them again. While the mode is on, DoFocus reacts to a change of the current
' grdBridaToStaff row by highlighting related SELECT cells in both grids and unchecking the rest.
' btnCommit_Click then writes the checked pairing into cells of both grids.
Imports WelroDex.ExtIntegrationMatching

Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only in manual match mode; only the top row (r1) of the old and new ranges is used, and
    ''' both are read as row indices into grdBridaToStaff.
    ''' </summary>
    Public Sub DoFocus(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs)
        If chkManualMatch.Checked = True Then
            Dim OldRowIndex As Integer = e.OldRange.r1
            Dim RowIndex As Integer = e.NewRange.r1

            Dim OldVal As String = CStr(Me.grdBridaToStaff(OldRowIndex, StaffListsMatching.col_Name_SSCOMPANY))
            Dim modelNew As String = CStr(Me.grdBridaToStaff(RowIndex, StaffListsMatching.col_Name_SSCOMPANY))
            ' Moving between rows with the same SSCOMPANY value leaves the existing highlights and
            ' checks untouched.
            If OldVal = modelNew Then
                Return
            End If

            Dim row As C1.Win.C1FlexGrid.Row
            Dim model As Object
            Dim ModelColNo As Integer

            ' Starts at 1 to skip the header row, and node rows are left alone; rows sharing the
            ' new row's SSCOMPANY get the Matched style, while all others are unchecked and
            ' restyled.
            For i As Integer = 1 To Me.grdBridaToStaff.Rows.Count - 1
                row = Me.grdBridaToStaff.Rows(i)
                If Not row.IsNode Then
                    model = row(StaffListsMatching.col_Name_SSCOMPANY)
                    ModelColNo = Me.grdBridaToStaff.Cols.IndexOf(StaffListsMatching.col_Name_SELECT)
                    If modelNew IsNot Nothing AndAlso model IsNot Nothing AndAlso model = modelNew Then
                        Me.grdBridaToStaff.SetCellStyle(i, ModelColNo, Me.grdBridaToStaff.Styles.Item("Matched"))
                    Else
                        row(ModelColNo) = False
                        Me.grdBridaToStaff.SetCellStyle(i, ModelColNo, Me.grdBridaToStaff.Styles.Item("select"))
                    End If
                End If
            Next

            Dim selectedRow As Integer = -1
            Dim ExchangeRow As C1.Win.C1FlexGrid.Row
            Dim modelExt As Object
            Dim ExtColNo As Integer

            ' In grdExtIntStaff the test is substring containment rather than equality, so a row
            ' whose SSCOMPANY is "AB" matches a new value of "XAB.C"; the first such row is
            ' remembered.
            For j As Integer = 1 To Me.grdExtIntStaff.Rows.Count - 1
                ExchangeRow = Me.grdExtIntStaff.Rows(j)
                If Not ExchangeRow.IsNode Then
                    modelExt = ExchangeRow(StaffListsMatching.col_Name_SSCOMPANY)
                    ExtColNo = Me.grdExtIntStaff.Cols.IndexOf(StaffListsMatching.col_Name_SELECT)
                    If modelNew IsNot Nothing AndAlso modelExt IsNot Nothing AndAlso modelNew.Contains(CStr(modelExt)) Then
                        If selectedRow = -1 Then
                            selectedRow = j
                        End If
                        Me.grdExtIntStaff.SetCellStyle(j, ExtColNo, Me.grdExtIntStaff.Styles.Item("Matched"))
                    Else
                        ExchangeRow(ExtColNo) = False
                        Me.grdExtIntStaff.SetCellStyle(j, ExtColNo, Me.grdExtIntStaff.Styles.Item("select"))
                    End If
                End If
            Next

            ' Scrolls so the first matching row appears one row below the top; because j starts at
            ' 1, selectedRow stays -1 only when nothing matched.
            If selectedRow > 0 Then
                Me.grdExtIntStaff.TopRow = selectedRow - 1
            End If
        Else
            Return
        End If

    End Sub

    ''' <summary>
    ''' Switches both grids between normal and manual matching, with the button enablement inverted
    ''' so btnMatch and chkHideMatched are unavailable while manual selection is on.
    ''' </summary>
    Public Sub ManualMatch(ByVal enable As Boolean)
        Me.btnMatchSelected.Enabled = enable
        Me.chkHideMatched.Enabled = Not enable
        Me.btnMatch.Enabled = Not enable

        ' The remembered rows are reset on entry so that a second enable does not add duplicates;
        ' on exit they are only made visible again and are not removed from the lists.
        If enable Then
            Me.SiteRows.Clear()
            Me.StaffRows.Clear()
        Else
            For Each siteRow As C1.Win.C1FlexGrid.Row In Me.SiteRows
                siteRow.Visible = True
            Next
            For Each staffRow As C1.Win.C1FlexGrid.Row In Me.StaffRows
                staffRow.Visible = True
            Next
        End If

        Me.grdBridaToStaff.Cols(StaffListsMatching.col_Name_SELECT).Visible = enable
        Me.grdExtIntStaff.Cols(StaffListsMatching.col_Name_SELECT).Visible = enable

        If enable Then
            Dim gridIndx As Integer
            Dim grids As NewFlexGrid() = {Me.grdBridaToStaff, Me.grdExtIntStaff}
            For Each bridaToStaffGrid As NewFlexGrid In grids
                bridaToStaffGrid.Cols(StaffListsMatching.col_Name_SELECT).AllowEditing = True
                Dim maxRow As Integer = bridaToStaffGrid.Rows.Count - 1
                Dim rowIndx As Integer = 1
                Dim row As C1.Win.C1FlexGrid.Row

                ' Every row is first made visible, then rows that already hold a match value are
                ' hidden and recorded, leaving only unmatched rows to choose from.
                While rowIndx <= maxRow
                    row = bridaToStaffGrid.Rows(rowIndx)
                    row.Visible = True
                    ' Index 0 is grdBridaToStaff and index 1 is grdExtIntStaff, following the array
                    ' order. Reordering the array would swap which column decides hiding.
                    If gridIndx = 0 Then
                        If row(StaffListsMatching.col_Name_OperatorId) <> "" Then
                            row.Visible = False
                            Me.SiteRows.Add(row)
                        End If
                    Else
                        If row(StaffListsMatching.col_Name_STAFFCODE) <> "" Then
                            row.Visible = False
                            Me.StaffRows.Add(row)
                        End If
                    End If
                    rowIndx = rowIndx + 1
                End While

                gridIndx = gridIndx + 1
            Next
        End If

    End Sub

    Private Sub OnManualMatchToggled(sender As Object, e As EventArgs) Handles chkManualMatch.CheckedChanged
        ManualMatch(chkManualMatch.Checked)
    End Sub

    ''' <summary>
    ''' Requires at least one checked row in each grid and exactly one in grdBridaToStaff, while
    ''' several grdExtIntStaff rows may be linked to it in one commit.
    ''' </summary>
    Private Sub btnCommit_Click(sender As Object, e As EventArgs)
        Dim selectedRows As List(Of C1.Win.C1FlexGrid.Row) = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(Me.grdBridaToStaff, StaffListsMatching.col_Name_SELECT, True)

        Dim rowList As List(Of C1.Win.C1FlexGrid.Row)
        rowList = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(Me.grdExtIntStaff, StaffListsMatching.col_Name_SELECT, True)

        If selectedRows.Count = 0 OrElse rowList.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No rows selected.", MsgBoxStyle.OkOnly, Nothing)
            Return
        ElseIf selectedRows.Count > 1 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select only one row.", MsgBoxStyle.OkOnly, Nothing)
            Return
        End If

        For Each row As C1.Win.C1FlexGrid.Row In selectedRows
            If Not row.IsNode Then
                Dim gg As List(Of String) = CStr(row(StaffListsMatching.col_Name_SSCOMPANY)).Split(New String() {"."}, StringSplitOptions.RemoveEmptyEntries).ToList()

                For Each Rw As C1.Win.C1FlexGrid.Row In rowList
                    If Not Rw.IsNode Then
                        If (Rw.Item(StaffListsMatching.col_Name_SELECT)) Then
                            ' Each linked grdExtIntStaff row is recorded as its SSCOMPANY, a dash
                            ' and its OperatorId, for example "S1 - 7".
                            Dim record As String = CStr(Rw(StaffListsMatching.col_Name_SSCOMPANY)) & " - " & CStr(Rw(StaffListsMatching.col_Name_OperatorId))

                            ' The chosen row's OperatorId cell holds a dot-separated list, and
                            ' wrapping both sides in dots matches whole entries only. With "S1 -
                            ' 7" stored, adding "S2 - 9" gives "S1 - 7.S2 - 9", while adding "S1 -
                            ' 7" again changes nothing. An empty cell gets no leading dot.
                            If Not ("." & row(StaffListsMatching.col_Name_OperatorId).ToString() & ".").Contains("." & record & ".") Then
                                If row(StaffListsMatching.col_Name_OperatorId) <> "" Then
                                    row(StaffListsMatching.col_Name_OperatorId) &= "."
                                End If
                                row(StaffListsMatching.col_Name_OperatorId) &= record
                            End If

                            ' The link is mirrored by copying the chosen row's STAFFCODE into the
                            ' linked row.
                            Rw(StaffListsMatching.col_Name_STAFFCODE) = row(StaffListsMatching.col_Name_STAFFCODE)
                        End If

                        ' Checks are cleared on both sides so that the next commit starts from an
                        ' empty selection.
                        Rw(StaffListsMatching.col_Name_SELECT) = False
                    End If
                Next

                row(StaffListsMatching.col_Name_SELECT) = False
            End If
        Next

        ' Columns are resized to fit the longer OperatorId lists and the new STAFFCODE values.
        Me.grdBridaToStaff.AutoSizeCols()
        Me.grdExtIntStaff.AutoSizeCols()

    End Sub

End Class
End Namespace
