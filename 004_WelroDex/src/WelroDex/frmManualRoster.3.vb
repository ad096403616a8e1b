' Declares the controls of a two-week roster form: two flex grids with their labels, a panel, a
' context menu, a site checkbox combo and buttons. It also holds helpers that turn a grid column
' into a date and a grid row into a staff value.
Namespace WelroDex
Partial Public Class frmManualRoster
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnltop As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents grdWeek1 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblWeek1 As System.Windows.Forms.Label
    Friend WithEvents bntshowwk1 As System.Windows.Forms.Button
    Friend WithEvents grdWeek2 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlWeek2 As System.Windows.Forms.Panel
    Friend WithEvents lblWeek2 As System.Windows.Forms.Label
    Friend WithEvents cxtMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuDepts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents D1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRoles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents R1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertSplit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteSplit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbSites As WelroDex.ucChkcombo
    Friend WithEvents Label2 As System.Windows.Forms.Label

    ''' <summary>
    ''' Checks the keys of DayIndexesByDate in order and returns the first date whose column set
    ''' contains ColNumber. If nothing matches, it returns the last key checked, and if the map is
    ''' empty it returns the default Date. For example, with keys D1 → {1,2} and D2 → {3,4}, column
    ''' 3 gives D2.
    ''' </summary>
    Public Function GetDateFromColumn(ColNumber As Integer) As Date
        Dim Results As Date = New Date
        For i As Integer = 0 To DayIndexesByDate.Count - 1
            Results = DayIndexesByDate.Keys(i)
            If DayIndexesByDate(Results).Contains(ColNumber) Then Exit For
        Next
        Return Results
    End Function

    ''' <summary>
    ''' Reads the cell in RowNumber under the column named by string table entry 67442, so the row
    ''' must exist in ForGrid.
    ''' </summary>
    Public Function GetStaffFromCell(ForGrid As C1.Win.C1FlexGrid.C1FlexGrid, RowNumber As Integer) As String
        Return ForGrid(RowNumber, StringTable.StringTable.GetMessageText(67442))

    End Function


    Default Property GridSplit(ByVal WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal Row As Integer, ByVal Col As Integer) As GridSplitInfo
        Get
            Dim Results As GridSplitInfo = Nothing
            ' A row past the grid's last row skips the column lookup.
            If Not Row > WhichGrid.Rows.Count - 1 Then
                If Not Col >= WhichGrid.Cols.IndexOf(LookupString(537026)) Then
                    Dim ColNo As Integer = Col
                    WhichGrid.Cols.IndexOf(StringTable.StringTable.GetMessageText(181262))
                End If
            End If
            Return Results
        End Get
        Set(ByVal value As GridSplitInfo)

        End Set
    End Property
End Class
End Namespace
