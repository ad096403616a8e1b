Imports WelroDex.NewLook.Colours

Namespace WelroDex

Public Class NewFlexGrid

    ' ===========================================================================
    ' SUB: Private Sub Band_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
    '
    ' DESCRIPTION: Draws a line along the top of the grid up to the last visible column, and
    '               the bottom and left edges of the area up to the last visible row and column.
    ' ===========================================================================
    Private Sub Band_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Store the last visible row and column
        Dim row As Integer
        Dim col As Integer

        ' Track the current row and column while scanning
        Dim r As Integer
        Dim c As Integer

        ' BandWidth is the last pixel x of the last visible column. Right is one past the column,
        ' so a Right of 200 gives 199. It is 0 when no column is visible.
        Dim BandWidth As Integer

        Dim rect As Rectangle

        ' Locate the last visible row
        row = -1
        ' Scan backwards so the first visible row met is the last one. Row stays -1 when there are
        ' no rows or none is visible.
        r = Me.Rows.Count - 1
        Do While r >= 0
            If Me.Rows(r).Visible Then
                row = r
                Exit Do
            End If
            r = r - 1
        Loop

        ' Locate the last visible column
        col = -1
        ' Col stays -1 when there are no columns or none is visible.
        c = Me.Cols.Count - 1
        Do While c >= 0
            If Me.Cols(c).Visible Then
                col = c
                Exit Do
            End If
            c = c - 1
        Loop

        ' Find the width up to the last visible column
        BandWidth = If(col = -1, 0, Me.Cols(col).Right - 1)
        ' Draw the top edge.
        Using headerPen As New Pen(GRID_LINE_COLUMN_HEADER)
            e.Graphics.DrawLine(headerPen, 0, 0, BandWidth, 0)
        End Using

        ' If there is no visible row, there is nothing more to do
        If row = -1 Then
            ' The top edge is already drawn, so it still appears when no row is visible.
            Exit Sub
        End If
        ' If there is no visible column, there is nothing more to do
        If col = -1 Then
            Exit Sub
        End If

        ' Get the last visible cell
        rect = GetCellRectDisplay(row, col)
        ' Draw the bottom and left edge.
        Using linePen As New Pen(GRID_LINE)
            e.Graphics.DrawLine(linePen, 0, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
            ' The left edge ends at the same bottom y as the bottom edge, so the two lines meet at the
            ' corner.
            e.Graphics.DrawLine(linePen, 0, 0, 0, rect.Bottom - 1)
        End Using
    End Sub

End Class

End Namespace
