' Ticks rows of the staff list by background colour. Each handler walks every item and sets
' Checked to whether its BackColor equals one colour, so any earlier ticks are replaced rather
' than added to. The action handler just closes the form.
Namespace WelroDex
Partial Public Class frmBulkImport_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows of any other colour are unticked. On an empty list lastIndex is -1, so the loop does
    ''' not run.
    ''' </summary>
    Private Sub HighlightStaffRowsOrange(sender As Object, e As EventArgs)
        Dim lastIndex As Integer = lvwStaff.Items.Count - 1
        For i As Integer = 0 To lastIndex
            lvwStaff.Items(i).Checked = (lvwStaff.Items(i).BackColor = Color.Orange)
        Next
    End Sub

    ''' <summary>
    ''' Runs on the green-select button; only green-backed rows end up ticked.
    ''' </summary>
    Private Sub TickStaffRows(sender As Object, e As EventArgs) Handles btnSelectGreen.Click
        Dim lastIndex As Integer = lvwStaff.Items.Count - 1
        For i As Integer = 0 To lastIndex
            lvwStaff.Items(i).Checked = (lvwStaff.Items(i).BackColor = Color.Green)
        Next
    End Sub

    Private Sub TickRedStaffRows(sender As Object, e As EventArgs)
        Dim lastIndex As Integer = lvwStaff.Items.Count - 1
        For i As Integer = 0 To lastIndex
            lvwStaff.Items(i).Checked = (lvwStaff.Items(i).BackColor = Color.Red)
        Next
    End Sub

    Private Sub OnActionClick(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

End Class
End Namespace
