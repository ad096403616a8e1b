' Handles manual staff matching, and only acts while chkManualMatch is checked and the select
' column is clicked. A click in grdBridaToStaff clears every select flag in both grids, then
' toggles that row, so at most one row there stays checked. A click in grdExtIntStaff toggles only
' its own row. ConfirmAndClearMatches runs ClearAllMatches only after the user confirms.
Imports C1.Win.C1FlexGrid
Imports WelroDex.ExtIntegrationMatching

Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    Private Sub UncheckAllStaffRows(sender As Object, e As EventArgs)
        If Not chkManualMatch.Checked Then Exit Sub
        If grdBridaToStaff.Col <> grdBridaToStaff.Cols.IndexOf(StaffListsMatching.col_Name_SELECT) Then Exit Sub

        ' The value is read before the flags are cleared, so the toggle uses the row's earlier
        ' state: a checked row becomes unchecked.
        Dim bridaToStaffCheckbox = grdBridaToStaff(grdBridaToStaff.Row, StaffListsMatching.col_Name_SELECT)

        Dim WLStaffrow = grdBridaToStaff.Rows(grdBridaToStaff.Row)

        Dim rArryW As List(Of Row) = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdBridaToStaff, StaffListsMatching.col_Name_SELECT, True)

        Dim rArry As List(Of Row) = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdExtIntStaff, StaffListsMatching.col_Name_SELECT, True)

        For Each r In rArryW
            r(StaffListsMatching.col_Name_SELECT) = False
        Next

        For Each r In rArry
            r(StaffListsMatching.col_Name_SELECT) = False
        Next

        WLStaffrow(StaffListsMatching.col_Name_SELECT) = Not bridaToStaffCheckbox

    End Sub

    Private Sub ApplyExternalStaffValue(sender As Object, e As EventArgs)
        If Not chkManualMatch.Checked Then Exit Sub
        If grdExtIntStaff.Col <> grdExtIntStaff.Cols.IndexOf(StaffListsMatching.col_Name_SELECT) Then Exit Sub

        Dim tmpCheck As Object

        tmpCheck = grdExtIntStaff(grdExtIntStaff.Row, StaffListsMatching.col_Name_SELECT)
        ' Other checked rows in this grid are kept, so several external rows can be checked at
        ' once.
        grdExtIntStaff.Rows(grdExtIntStaff.Row)(StaffListsMatching.col_Name_SELECT) = Not tmpCheck

    End Sub

    Private Sub ConfirmAndClearMatches(sender As Object, e As EventArgs)

        Dim ssListName As String = "Are you sure you want to launch Salon Listup?"
        Dim response As DialogResult

        response = MessageDialogs.MessageBoxCompat.ShowMessage(Me, ssListName, MsgBoxStyle.YesNo, "Confirm Launch")

        ' Any answer other than Yes leaves the matches untouched.
        If response <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If

        ClearAllMatches()

    End Sub
End Class
End Namespace
