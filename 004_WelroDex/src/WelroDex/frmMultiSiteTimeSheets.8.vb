' Builds and prints a timesheet grid. SetupGrid resets grdTimeSheets to an empty header row,
' applies the styles, adds summed subtotal rows and then appends one named last column.
' PrintTimeSheet hides that last column, prints the grid to the chosen printer with a date-range
' header and a timestamped footer, then shows the column again. InsertSortedRow adds a group node
' wherever a named column's value changes between data rows. The three empty handlers do nothing,
' and ForwardEvent passes its event on to HandleRefreshClick.
Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmMultiSiteTimeSheets
    Inherits System.Windows.Forms.Form

    Public Sub SetupGrid()
        Dim q As C1.Win.C1FlexGrid.C1FlexGrid

        grdTimeSheets.DataSource = Nothing
        ' Unbinding first lets the row count be set by hand, and one row leaves only the header,
        ' so repeated calls start from an empty grid.
        grdTimeSheets.Rows.Count = 1
        grdTimeSheets.Rows.Fixed = 1
        grdTimeSheets.Cols.Count = 12
        grdTimeSheets.ClearFilter()
        grdTimeSheets.SubtotalPosition = SubtotalPositionEnum.AboveData
        grdTimeSheets.VisualStyle = VisualStyle.Office2010Blue

        With grdTimeSheets
            .Styles.Fixed.Font = New Font(grdTimeSheets.Font.Name, 12, FontStyle.Bold)
            With .Styles(CellStyleEnum.GrandTotal)
                .BackColor = Color.Blue
                .ForeColor = Color.White
                .Font = New Font(grdTimeSheets.Font.Name, 12, FontStyle.Bold)
            End With
            With .Styles(CellStyleEnum.Subtotal0)
                .BackColor = Color.Bisque
                .ForeColor = Color.Black
                .Font = New Font(grdTimeSheets.Font.Name, 11, FontStyle.Regular)
            End With
            With .Styles(CellStyleEnum.Subtotal1)
                .BackColor = Color.PowderBlue
                .ForeColor = Color.Black
                .Font = New Font(grdTimeSheets.Font.Name, 11, FontStyle.Regular)
            End With
            .Cols.Fixed = 3
        End With

        q = grdTimeSheets

        '---<>  and now for the columns - set them up
        q.Cols(0).Caption = "head2"
        q.Cols(0).Name = "head2"
        q.Cols(1).Caption = StringTable.StringTable.GetMessageText(319434)
        q.Cols(1).Name = "head1"

        ' Set Styles
        Try
            ' Removing the style first, inside an ignored Try, lets the Add below recreate it on
            ' every call, even on the first call when there is nothing to remove.
            q.Styles.Remove(StringTable.StringTable.GetMessageText(496330))
        Catch ex As Exception
        End Try

        Try
            q.Styles.Remove(StringTable.StringTable.GetMessageText(496558))
        Catch ex As Exception
        End Try

        With q.Styles.Add(StringTable.StringTable.GetMessageText(496600), "Normal")
            .BackColor = clsSkin2.AdjustColor(Color.CornflowerBlue, 0.4)
            .Font = New Font(grdTimeSheets.Font.Name, 11, FontStyle.Bold)
        End With

        With q.Styles.Add(StringTable.StringTable.GetMessageText(496330), "Normal")
            .BackColor = clsSkin2.AdjustColor(Color.CornflowerBlue, 0.4)
        End With

        q.Styles.Add(StringTable.StringTable.GetMessageText(496372), "Normal").BackColor = Color.AliceBlue

        q.Rows(0).Style = q.Styles(StringTable.StringTable.GetMessageText(496540))
        q.AllowSorting = AllowSortingEnum.None
        q.AllowEditing = False
        q.AllowDragging = AllowDraggingEnum.None
        q = Nothing

        ' The outline tree is drawn in column 1. The subtotal call sums column 3 at level 0 for
        ' each group of equal values in column 0.
        grdTimeSheets.Tree.Column = 1
        grdTimeSheets.Subtotal(AggregateEnum.Sum, 0, 0, 3, StringTable.StringTable.GetMessageText(496640))
        ' The three fixed columns become frozen instead, so they still stay put when scrolling but
        ' no longer act as header cells.
        grdTimeSheets.Cols.Fixed = 0
        grdTimeSheets.Cols.Frozen = 3
        ' The extra column is added after subtotalling, so with 12 columns it lands at index 12.
        ' PrintTimeSheet hides it by taking Cols.Count - 1, so it relies on this column staying
        ' last.
        grdTimeSheets.Cols.Count = grdTimeSheets.Cols.Count + 1
        grdTimeSheets.AutoSizeCols()
        grdTimeSheets.Cols(grdTimeSheets.Cols.Count - 1).Name = StringTable.StringTable.GetMessageText(510620)
    End Sub

    Private Sub PrintTimeSheet(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim grdPrint As C1.Win.C1FlexGrid.C1FlexGrid
        Dim strHeader As String
        Dim strFooter As String

        ' grdPrint is the on-screen grid itself, so the border style and margins set below remain
        ' after printing.
        grdPrint = grdTimeSheets

        Dim pd As PrintDialog = New PrintDialog
        Dim psDefault As PrinterSettings = pd.PrinterSettings

        If pd.ShowDialog(Me) = DialogResult.OK Then
            grdPrint.PrintParameters.PrintDocument.PrinterSettings = pd.PrinterSettings
            ' The column is shown again only once PrintGrid returns; nothing restores it if
            ' printing throws.
            grdPrint.Cols(grdPrint.Cols.Count - 1).Visible = False

            grdPrint.PrintParameters.HeaderFont = New Font("Arial Narrow", 14, FontStyle.Bold)
            grdPrint.PrintParameters.FooterFont = New Font("Arial Narrow", 8, FontStyle.Italic)

            strFooter = "BridaTo Cloud TimeSheet - as at: " & Format(Now, StringTable.StringTable.GetMessageText(496692)) & StringTable.StringTable.GetMessageText(496698)
            grdPrint.PrintParameters.Footer = strFooter

            strHeader = "Timesheet for the PeriodX: " & dtpStartDate.Value.ToShortDateString & " to " & dtpEndDate.Value.ToShortDateString
            grdPrint.PrintParameters.Header = strHeader

            grdPrint.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None

            'permanently change the margins (in this case)
            grdPrint.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = 40
            grdPrint.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = 50
            grdPrint.PrintParameters.PrintDocument.DefaultPageSettings.Landscape = True

            ' FitToPage scales the grid to fit the page, and the header and footer are passed
            ' again here.
            grdPrint.PrintGrid("Timesheet report", PrintGridFlags.FitToPage, strHeader, strFooter)
            grdPrint.Cols(grdPrint.Cols.Count - 1).Visible = True
        End If

        grdPrint = Nothing
    End Sub

    ''' <summary>
    ''' Walks the data rows and inserts a node of level intColumn before each row whose value in the
    ''' strTitle column differs from the previous data row's. The node's first non-fixed cell gets
    ''' that value. For example, the values A, A, B get nodes before the first A and before B.
    ''' </summary>
    Private Sub InsertSortedRow(ByVal strTitle As String, ByVal intColumn As Integer)
        Dim oResult As Object
        Dim strContractHrs As Object
        Dim intRows As Integer

        ' Starting at Nothing means the first data row always gets a node, unless its own value is
        ' also Nothing.
        strContractHrs = Nothing
        intRows = grdTimeSheets.Rows.Fixed
        Do While intRows < grdTimeSheets.Rows.Count
            ' Existing nodes are skipped, so they never count as a change and the last value
            ' carries across them.
            If Not grdTimeSheets.Rows(intRows).IsNode Then
                oResult = grdTimeSheets(intRows, strTitle)
                If Not Object.Equals(oResult, strContractHrs) Then
                    grdTimeSheets.Rows.InsertNode(intRows, intColumn)
                    grdTimeSheets(intRows, grdTimeSheets.Cols.Fixed) = oResult
                    strContractHrs = oResult
                End If
            End If
            ' After an insert, the data row moves down to intRows + 1. This step lands on it
            ' again, and because its value now equals strContractHrs, no second node is added.
            intRows += 1
        Loop
    End Sub

    Private Sub HandleNoOpEventOne(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub HandleNoOpEventTwo(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub HandleNoOpEventThree(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Runs the refresh handler with the same sender and arguments.
    ''' </summary>
    Private Sub ForwardEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        HandleRefreshClick(sender, e)
    End Sub
End Class
End Namespace
