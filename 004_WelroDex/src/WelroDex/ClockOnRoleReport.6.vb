' Builds and prints an employee clock-on report held in the grdExceptions grid. SetupGrid clears
' any previous binding, creates a fresh _reportTable, and lays out the grid's nine columns, cell
' styles, a summed subtotal and one extra trailing column. OnPrintClick lets the user pick a
' printer and builds a header that depends on _reportType and the two date pickers. It then hides
' the grid's last column while a landscape preview prints, and shows that column again afterwards.
Namespace WelroDex
Partial Public Class ClockOnRoleReport
    Inherits Form

    Public Sub SetupGrid()

        ' Unbinding first keeps the grid from staying attached to the old table while _reportTable
        ' is replaced below.
        grdExceptions.DataSource = Nothing
        _reportTable = New DataTable

        With _reportTable

            .Columns.Add("Code", GetType(String))
            .Columns.Add("Employee", GetType(String))
            .Columns.Add("Day", GetType(String))
            .Columns.Add("In1", GetType(Date))
            .Columns.Add("Out1", GetType(String))
            .Columns.Add("In2", GetType(Date))
            .Columns.Add("Out2", GetType(Date))
            .Columns.Add("W.Total", GetType(Decimal))
            .Columns.Add("NA", GetType(String))
            .Columns.Add("NA Total", GetType(String))

        End With

        ' Setting the row count to one and making that row fixed leaves only the header row, so
        ' rows from an earlier run are discarded. The nine columns are the indexes 0 to 8 that are
        ' configured below.
        grdExceptions.Rows.Count = 1
        grdExceptions.Rows.Fixed = 1
        grdExceptions.Cols.Count = 9
        grdExceptions.ClearFilter()
        ' Subtotal rows are placed above the group of data rows they summarise, rather than below
        ' it.
        grdExceptions.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.AboveData
        grdExceptions.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue

        With grdExceptions

            .Cols(0).Caption = "Code"
            .Cols(0).Name = "Code"

            .Cols(1).Caption = "Employee"
            .Cols(1).Name = "Employee"
            .Cols(1).Format = "dd/MM/yyyy"
            .Cols(1).DataType = GetType(Date)

            .Cols(2).Caption = "Day"
            .Cols(2).Name = "Day"

            .Cols(3).Caption = "In 1"
            .Cols(3).Name = "In 1"
            .Cols(3).DataType = GetType(Date)
            .Cols(3).Format = "HH:mm"

            .Cols(4).Caption = "Out1"
            .Cols(4).Name = "Out1"
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            .Cols(5).Caption = "In 2"
            .Cols(5).Name = "In 2"

            .Cols(6).Caption = "Out 2"
            .Cols(6).Name = "In2"
            .Cols(6).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            .Cols(7).Caption = "W.Total"
            .Cols(7).Name = "Out2"
            .Cols(7).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            .Cols(8).Caption = "NA"
            .Cols(8).Name = "NA"
            .Cols(8).Format = "0.00"
            .Cols(8).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            ' The header style is based on the built-in "Fixed" style, so it keeps the fixed-row
            ' look but uses larger, top-centred text. Row 0 receives it further down.
            Dim backgroundColorHeader As C1.Win.C1FlexGrid.CellStyle = .Styles.Add("HeaderStyle", "Fixed")

            backgroundColorHeader.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
            backgroundColorHeader.Font = New Font(.Font.Name, 12, FontStyle.Regular)

            ' Each removal has its own Try, so a style that does not exist yet, as on the first
            ' call, is ignored without skipping the other removals. Style1 is added again a few
            ' lines below.
            Try
                .Styles.Remove("Style1")
            Catch ex As Exception
            End Try

            Try
                .Styles.Remove("Style2")
            Catch ex As Exception
            End Try

            Try
                .Styles.Remove("Style3")
            Catch ex As Exception
            End Try

            Dim backgroundColorStyle As C1.Win.C1FlexGrid.CellStyle = .Styles.Add("BackgroundColorStyle", "Normal")
            Dim backgroundColor As Color = Color.CornflowerBlue
            ' Both this style and Style1 start from the same CornflowerBlue and are passed through
            ' AdjustColor with 0.4, so the two styles end up with the same background.
            backgroundColor = clsSkin2.AdjustColor(backgroundColor, 0.4)

            backgroundColorStyle.BackColor = backgroundColor
            backgroundColorStyle.Font = New Font(.Font.Name, 11, FontStyle.Bold)

            Dim dayStyle As C1.Win.C1FlexGrid.CellStyle = .Styles.Add("Style1", "Normal")
            Dim dayColor As Color = Color.CornflowerBlue
            dayColor = clsSkin2.AdjustColor(dayColor, 0.4)

            dayStyle.BackColor = dayColor

            Dim highlightStyle As C1.Win.C1FlexGrid.CellStyle = .Styles.Add("HighlightStyle", "Normal")
            highlightStyle.BackColor = DefaultBackColor
            ' This second assignment replaces DefaultBackColor, so highlighted cells use the pale
            ' HTML colour #FFFFCC.
            highlightStyle.BackColor = ColorTranslator.FromHtml("#FFFFCC")

            Dim plainStyle As C1.Win.C1FlexGrid.CellStyle = .Styles.Add("PlainStyle", "Normal")
            plainStyle.BackColor = DefaultBackColor

            .Rows(0).Style = .Styles("HeaderStyle")

        End With

        ' Subtotal groups rows on changes in column 0 at outline level 0 and sums column 3 under
        ' the caption "Total Days". The outline tree is drawn in column 1.
        grdExceptions.Tree.Column = 1
        grdExceptions.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, 0, 3, "Total Days")
        grdExceptions.Cols.Fixed = 0
        ' Appends one blank column at the end, so nine columns become ten. The print handler hides
        ' whichever column is last.
        grdExceptions.Cols.Count = grdExceptions.Cols.Count + 1
        grdExceptions.AutoSizeCols()

    End Sub

    Private Sub OnPrintClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles butPrint.Click

        Dim Ct As C1.Win.C1FlexGrid.C1FlexGrid
        Dim Pdialog As New PrintDialog
        Dim sFooter As String
        Dim sHeader As String

        Ct = grdExceptions

        With Pdialog.PrinterSettings
        End With

        If Pdialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            Ct.PrintParameters.PrintDocument.PrinterSettings = Pdialog.PrinterSettings

            ' The last column is hidden only while printing and is shown again once PrintGrid
            ' returns. With ExtendLastCol, the last visible column is stretched to fill the page
            ' width.
            Ct.Cols(Ct.Cols.Count - 1).Visible = False

            Ct.PrintParameters.HeaderFont = New System.Drawing.Font("microsoft sans serif", 14, FontStyle.Bold)
            Ct.PrintParameters.FooterFont = New System.Drawing.Font("microsoft sans serif", 8, FontStyle.Italic)

            sFooter = "Wageloch for Windows — " & Format(Date.Today, "dd-MMM-yyyy") & "  (C) Contoso Software"

            Ct.PrintParameters.Footer = sFooter

            ' The by-employee wording is the default, and it is replaced only when _reportType is
            ' BY_DAY.
            sHeader = "Clock On by Employee from " & Me.dtpStartDate.Value.ToShortDateString & " to " & Me.dtpEndDate.Value.ToShortDateString

            If _reportType = eReportType.BY_DAY Then
                sHeader = "Clock On by Day from " & Me.dtpStartDate.Value.ToShortDateString & " to " & Me.dtpEndDate.Value.ToShortDateString
            End If

            Ct.PrintParameters.Header = sHeader

            Ct.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None

            With Ct.PrintParameters.PrintDocument.DefaultPageSettings

                ' PageSettings margins are measured in hundredths of an inch, so 40 gives 0.4 in
                ' on the left and 50 gives 0.5 in at the top.
                .Margins.Left = 40
                .Margins.Top = 50
                .Landscape = True

            End With

            ' sHeader serves as both the print document name and the page header.
            ' ShowPreviewDialog opens a preview, and the user prints from there.
            Ct.PrintGrid(sHeader, C1.Win.C1FlexGrid.PrintGridFlags.ExtendLastCol Or C1.Win.C1FlexGrid.PrintGridFlags.ShowPreviewDialog, sHeader, sFooter)

            Ct.Cols(Ct.Cols.Count - 1).Visible = True

        End If

        Ct = Nothing

    End Sub

End Class

End Namespace
