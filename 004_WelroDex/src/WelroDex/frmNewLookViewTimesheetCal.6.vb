' Hides breakdown grid columns whose cells are all blank or zero when the hide-zero checkbox is
' ticked, and shows them again when it is cleared.
Namespace WelroDex
    Partial Public Class frmNewLookViewTimesheetCal
        Inherits frmViewTimesheet

        Private Sub HideZeroColumns(sender As Object, e As EventArgs)
            Dim grd As NewDataGridView
            Dim lastCol As Integer, col As Integer
            Dim allZero As Boolean
            Dim lastRow As Integer, row As Integer
            Dim value As Object
            grd = ngrdBreakdown
            ' Passing None to GetColumnCount counts every column, hidden ones included.
            lastCol = grd.Columns.GetColumnCount(DataGridViewElementStates.None) - 1
            ' The first three columns are never checked or hidden.
            For col = 3 To lastCol
                If IsColumnVisible(grd.Columns(col).Name) Then
                    allZero = True
                    lastRow = grd.Rows.Count - 1
                    For row = 0 To lastRow
                        value = grd.Rows(row).Cells(col).Value
                        If Not String.IsNullOrEmpty(CStr(value)) Then
                            ' Val reads only a leading number, so "0.00" or non-numeric text
                            ' counts as zero.
                            If Val(value) <> 0 Then
                                allZero = False
                                Exit For
                            End If
                        End If
                    Next
                    If allZero Then
                        ' Columns with any non-zero value keep their current visibility.
                        grd.Columns(col).Visible = Not nlchkHideZeroColumns.Checked
                    End If
                End If
            Next
            grd = Nothing
        End Sub
    End Class
End Namespace
