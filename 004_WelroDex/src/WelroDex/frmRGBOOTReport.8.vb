' Controls editing of the staff grid and starts the staff load. Before each edit, only three
' columns stay editable. One of them gets a per-row drop-down editor, taken from CategoryCombos
' using another cell in the same row as the key. The load button passes LoadStaff to a modal
' progress dialog.
Imports C1.Win.C1Report
Imports C1.Win.C1Chart
Imports System.Array
Imports C1.C1Zip
Imports System.ServiceModel
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Partial Public Class frmRGBOOTReport
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Holds a combo box for each key, where the key is the text of a row's cell. Combos are reused
    ''' across edits, so changes to their items persist.
    ''' </summary>
    Private CategoryCombos As System.Collections.Generic.SortedList(Of String, ComboBox)

    Private Sub grdStaff_BeforeEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim grid As C1FlexGrid = Nothing
        Dim combo As ComboBox = Nothing

        ' Any column other than these three cancels the edit.
        If e.Col <> grdStaff.Cols.IndexOf(StringTable.StringTable.GetMessageText(320574)) Then
            If e.Col <> grdStaff.Cols.IndexOf(StringTable.StringTable.GetMessageText(552354)) Then
                If e.Col <> grdStaff.Cols.IndexOf(StringTable.StringTable.GetMessageText(552402)) Then
                    e.Cancel = True
                End If
            End If
        End If

        ' Stops when the drop-down column is missing (-1) or is the first column.
        If grdStaff.Cols.IndexOf(StringTable.StringTable.GetMessageText(552354)) <= 0 Then Exit Sub

        grid = grdStaff
        If e.Col <> grid.Cols(StringTable.StringTable.GetMessageText(552354)).Index Then
            grid = Nothing
            Exit Sub
        End If

        combo = New ComboBox
        ' A key with no entry gets a new empty combo, so the editor offers no choices.
        If Not CategoryCombos.ContainsKey(CStr(grid(e.Row, StringTable.StringTable.GetMessageText(43298)))) Then
            combo = New ComboBox
        Else
            combo = CategoryCombos.Item(CStr(grid.Item(e.Row, StringTable.StringTable.GetMessageText(43298))))
        End If

        ' Removes the row's own value from the combo it will pick from. Because the combo is
        ' shared, this also changes the list for later edits of rows with the same key.
        If combo.Items.Contains(grid.Item(e.Row, StringTable.StringTable.GetMessageText(26730))) Then
            combo.Items.Remove(grid.Item(e.Row, StringTable.StringTable.GetMessageText(26730)))
        End If

        ' The editor is set on the whole column, so each edit replaces the one set before it.
        grid.Cols(StringTable.StringTable.GetMessageText(552354)).Editor = combo

        If combo.Items.Count > 0 Then
            combo.SelectedIndex = 0
        End If

        grid = Nothing
    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs)

        ' LoadStaff is wrapped in a ThreadStart and given to the dialog. ShowDialog then blocks
        ' until the dialog closes.
        Dim progress As Form = New ProgressDlg(StringTable.StringTable.GetMessageText(518118),
                                New Threading.ThreadStart(AddressOf LoadStaff), True)

        Helpers2.SkinModule.SkinFormAndFitScreen(progress, True)
        progress.ShowDialog()

    End Sub

End Class
End Namespace
