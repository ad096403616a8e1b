' Keeps a grid's selection column in step with a select-all checkbox and shows the selected count
' beside two totals read from an object stored as user data on cell (0,0); the second handler
' reloads the list only when nothing is pending.
Namespace WelroDex
Partial Public Class frmNewLookEmailSend
    Inherits WelroDex.frmEmailRoster

    Private Sub RefreshSelectionSummary(sender As Object, e As EventArgs)
        ' Without the selection column there is nothing to set or count, so the label stays
        ' unchanged.
        If grdMain.Cols.IndexOf(StringTable.StringTable.GetMessageText(320574)) < 0 Then
            Return
        End If

        Dim selectedCount As Integer = 0
        Dim firstTotal As Integer = 0
        Dim secondTotal As Integer = 0
        ' Totals are read from this object by late-bound property gets; when absent, rows are
        ' still updated but the label is not.
        Dim summaryData As Object = grdMain.GetUserData(0, 0)

        If summaryData IsNot Nothing Then
            firstTotal = CInt(CallByName(summaryData, StringTable.StringTable.GetMessageText(791126), CallType.Get))
            secondTotal = CInt(CallByName(summaryData, StringTable.StringTable.GetMessageText(865842), CallType.Get))
            selectedCount = CInt(CallByName(summaryData, StringTable.StringTable.GetMessageText(865854), CallType.Get))
            Dim initialText As String = selectedCount.ToString() & StringTable.StringTable.GetMessageText(44902) & firstTotal.ToString() & StringTable.StringTable.GetMessageText(865768) & secondTotal.ToString() & StringTable.StringTable.GetMessageText(865808)
            lblStaffSelCount.Text = initialText
        End If

        selectedCount = 0
        ' Row 0 is skipped, so with Rows.Count of 4 only rows 1 to 3 are set and counted.
        For row As Integer = 1 To grdMain.Rows.Count - 1
            ' Rows whose flag column is false are forced selected whatever the checkbox says; the
            ' rest follow it.
            If Not grdMain(row, StringTable.StringTable.GetMessageText(865874)) Then
                grdMain(row, StringTable.StringTable.GetMessageText(320574)) = True
            Else
                grdMain(row, StringTable.StringTable.GetMessageText(320574)) = nlchkSelAllorNone.Checked
            End If
            If CBool(grdMain(row, StringTable.StringTable.GetMessageText(320574))) Then
                selectedCount += 1
            End If
        Next

        If summaryData Is Nothing Then
            Return
        End If

        ' The count now comes from the loop, replacing the stored one shown earlier.
        firstTotal = CInt(CallByName(summaryData, StringTable.StringTable.GetMessageText(791126), CallType.Get))
        secondTotal = CInt(CallByName(summaryData, StringTable.StringTable.GetMessageText(865842), CallType.Get))
        Dim summaryText As String = selectedCount.ToString() & StringTable.StringTable.GetMessageText(44902) & firstTotal.ToString() & StringTable.StringTable.GetMessageText(865768) & secondTotal.ToString() & StringTable.StringTable.GetMessageText(865808)
        lblStaffSelCount.Text = summaryText
    End Sub

    Private Sub EnsureListLoaded(sender As Object, e As EventArgs)
        ' Pending changes suppress the reload.
        If Not _hasChanges Then
            LoadFilteredList()
        End If
    End Sub

End Class
End Namespace
