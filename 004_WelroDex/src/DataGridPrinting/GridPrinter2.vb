' Renders a DataGridView onto printed pages with GDI+, drawing one page per PrintPage call. On its
' first call PrintPage measures the grid (CalculateColumnAndRowWidths), then draws the optional
' page number, title and column header band (PrintHeader) and as many rows as fit (PrintRows).
' Columns too wide for one page are split into column pages: every row is printed for the first
' group of columns before the next group starts again at row zero. The row, column page, page
' number and Y position are kept in fields between calls, so PrintPage must be called once per
' page in order, and its Boolean result tells whether another page follows.
Option Strict On

Namespace DataGridPrinting

    ''' <summary>
    ''' Prints a DataGridView in a spreadsheet-like layout.
    ''' Columns that do not fit on the page width are printed on following pages.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class GridPrinter2

#Region " Module Level Fields "

        ''' <summary>
        ''' Source grid. Its styles, visibility flags and EditedFormattedValue text are read again
        ''' on every page, so changes made while printing affect later pages.
        ''' </summary>
        Private dgdGrid As DataGridView
        ''' <summary>
        ''' Only its DefaultPageSettings are read, once, in the constructor; later changes to the
        ''' document's page settings are not picked up by this instance.
        ''' </summary>
        Private pd As Drawing.Printing.PrintDocument
        Private centerOnPage As Boolean
        Private printPageHeader As Boolean
        Private pageHeaderString As String
        Private pageHeaderFont As Font
        Private pageHeaderFontColor As Color
        Private showPageNumbers As Boolean

        ''' <summary>
        ''' Index of the next grid row to print. It survives between PrintPage calls and goes back
        ''' to 0 each time a column page has printed all its rows.
        ''' </summary>
        Private intCurrentRow As Integer
        Private intPageNumber As Integer
        Private intPaperWidth As Integer
        Private intPaperHeight As Integer
        Private intLeftMargin As Integer
        Private intTopMargin As Integer
        Private intRightMargin As Integer
        Private intBottomMargin As Integer
        ''' <summary>
        ''' Running vertical position on the current page. PrintHeader resets it to the top margin,
        ''' and PrintRows compares it with the bottom limit to decide when to break the page.
        ''' </summary>
        Private sngCurrentY As Single
        ''' <summary>
        ''' Set from the header text measured for each column in turn, so the header band height is
        ''' the one measured for the last column.
        ''' </summary>
        Private sngHeaderHeight As Single
        ''' <summary>
        ''' Filled column by column, so it holds one entry per row for every column. PrintRows
        ''' indexes it by row number, which reads the heights added during the first column's pass.
        ''' </summary>
        Private rowHeights As List(Of Single)
        ''' <summary>
        ''' One width per grid column, indexed by column index and including hidden columns, so it
        ''' can be indexed directly with DataGridView column indexes.
        ''' </summary>
        Private columnWidths As List(Of Single)
        Private sngTotalWidth As Single
        ''' <summary>
        ''' Each entry is {first column index, exclusive end column index} for one horizontal band
        ''' of columns. Hidden columns inside a range are skipped when drawing.
        ''' </summary>
        Private columnPages As List(Of Integer())
        ''' <summary>
        ''' Runs parallel to columnPages and holds the summed visible width of each band. It is used
        ''' for the header and row background rectangles and for centering.
        ''' </summary>
        Private columnPageWidths As List(Of Single)
        ''' <summary>
        ''' Index into columnPages for the band currently being printed.
        ''' </summary>
        Private intCurrentPage As Integer
#End Region

#Region "Constructor"

        ''' <summary>
        ''' The constructor resets intPageNumber and intCurrentRow, which belong to this instance
        ''' only.
        ''' </summary>
        Public Sub New(ByVal dgd As DataGridView, ByVal printdoc As Drawing.Printing.PrintDocument, _
                        ByVal centerOnPage As Boolean, ByVal printPageHeader As Boolean, ByVal pageHeaderString As String, _
                        ByVal pageHeaderFont As Font, ByVal pageHeaderFontColor As Color, ByVal showPageNumbers As Boolean)

            Me.dgdGrid = dgd
            Me.pd = printdoc
            Me.centerOnPage = centerOnPage
            Me.printPageHeader = printPageHeader
            Me.pageHeaderString = pageHeaderString
            Me.pageHeaderFont = pageHeaderFont
            Me.pageHeaderFontColor = pageHeaderFontColor
            Me.showPageNumbers = showPageNumbers

            ' Page numbering restarts here and again at the end of each print job.
            intPageNumber = 0

            rowHeights = New List(Of Single)
            columnWidths = New List(Of Single)
            ' Creates the column-page lists empty. Their Count being zero is what makes
            ' CalculateColumnAndRowWidths measure the grid on the first PrintPage call.
            printingRowsInit()

            ' Swap the paper width and height in landscape mode
            If Not pd.DefaultPageSettings.Landscape Then
                intPaperWidth = pd.DefaultPageSettings.PaperSize.Width
                intPaperHeight = pd.DefaultPageSettings.PaperSize.Height
            Else
                intPaperHeight = pd.DefaultPageSettings.PaperSize.Width
                intPaperWidth = pd.DefaultPageSettings.PaperSize.Height
            End If

            intLeftMargin = pd.DefaultPageSettings.Margins.Left
            intTopMargin = pd.DefaultPageSettings.Margins.Top
            intRightMargin = pd.DefaultPageSettings.Margins.Right
            intBottomMargin = pd.DefaultPageSettings.Margins.Bottom

            intCurrentRow = 0

        End Sub

        ''' <summary>
        ''' Called only from the constructor, so the measured layout lasts for the lifetime of this
        ''' instance.
        ''' </summary>
        Private Sub printingRowsInit()
            columnPages = New List(Of Integer())
            columnPageWidths = New List(Of Single)
        End Sub
#End Region

        ' Fills the rowHeights and columnWidths Lists with the row heights and column widths
        ' If the page isn't wide enough to fit all the columns, splits them over additional pages
        Private Sub CalculateColumnAndRowWidths(ByVal g As Graphics)
            Dim sizF As SizeF
            Dim localFont As Font
            Dim colWidth As Single
            Dim firstColumn As Integer
            Dim lastColumn As Integer
            Dim intIndex As Integer
            Dim pageWidth As Single
            Dim maxPrintableWidth As Single

            ' Only measure the grid once per print job
            If columnPages.Count = 0 Then
                sizF = New SizeF()
                sngTotalWidth = 0

                For intColumn As Integer = 0 To dgdGrid.Columns.Count - 1
                    localFont = dgdGrid.ColumnHeadersDefaultCellStyle.Font
                    If localFont Is Nothing Then
                        localFont = dgdGrid.DefaultCellStyle.Font
                    End If
                    ' The initial column width is the header text width in the header font,
                    ' falling back to the grid's default cell font when the header style has none.
                    sizF = g.MeasureString(dgdGrid.Columns(intColumn).HeaderText, localFont)
                    colWidth = sizF.Width
                    sngHeaderHeight = sizF.Height

                    For intRow As Integer = 0 To dgdGrid.Rows.Count - 1
                        localFont = dgdGrid.Rows(intRow).DefaultCellStyle.Font
                        If localFont Is Nothing Then
                            localFont = dgdGrid.DefaultCellStyle.Font
                        End If
                        ' Row height comes from measuring a fixed message-table string in the row
                        ' font, not the cell text, so every row printed in the same font gets the
                        ' same height.
                        sizF = g.MeasureString(StringTable.StringTable.GetMessageText(527708), localFont)
                        rowHeights.Add(sizF.Height)
                        ' Widens the column to its widest formatted cell text. Hidden rows are
                        ' measured too.
                        sizF = g.MeasureString(dgdGrid.Rows(intRow).Cells(intColumn).EditedFormattedValue.ToString(), localFont)
                        If sizF.Width > colWidth Then
                            colWidth = sizF.Width
                        End If
                    Next

                    ' Only visible columns count for the total width
                    If dgdGrid.Columns(intColumn).Visible Then
                        sngTotalWidth += colWidth
                    End If
                    ' The width is stored even for hidden columns so that columnWidths stays
                    ' aligned with column indexes.
                    columnWidths.Add(colWidth)
                Next

                ' Find the first visible column
                firstColumn = 0
                For intIndex = 0 To dgdGrid.Columns.Count - 1
                    If dgdGrid.Columns(intIndex).Visible Then
                        firstColumn = intIndex
                        Exit For
                    End If
                Next

                ' Find the last visible column
                lastColumn = dgdGrid.Columns.Count
                ' lastColumn is an exclusive end index, hence intIndex + 1. If no column is
                ' visible, it keeps Columns.Count and firstColumn stays 0.
                For intIndex = dgdGrid.Columns.Count - 1 To 0 Step -1
                    If dgdGrid.Columns(intIndex).Visible Then
                        lastColumn = intIndex + 1
                        Exit For
                    End If
                Next

                ' Find the col width that will fit counting the left and right margin
                pageWidth = sngTotalWidth
                ' The printable width is in the same hundredths-of-an-inch units as the paper size
                ' and margins. For example, 850 wide with margins of 100 each gives 650.
                maxPrintableWidth = CSng(intPaperWidth) - intLeftMargin - intRightMargin

                ' Determine if the columns fit the page or if more than 1 page is needed
                If sngTotalWidth > maxPrintableWidth Then
                    pageWidth = 0
                    For intIndex = 0 To dgdGrid.Columns.Count - 1
                        If dgdGrid.Columns(intIndex).Visible Then
                            pageWidth += columnWidths(intIndex)
                            ' The intIndex > firstColumn test keeps at least one column in every
                            ' band, so a single column wider than the page gets a band of its own
                            ' instead of producing an empty band.
                            If pageWidth > maxPrintableWidth AndAlso intIndex > firstColumn Then
                                pageWidth -= columnWidths(intIndex)
                                ' Example with a printable width of 650 and visible widths 300,
                                ' 250 and 200: at index 2 the sum reaches 750, so {0,2} is stored
                                ' with width 550, and the new band starts at column 2 with width
                                ' 200.
                                columnPages.Add(New Integer() {firstColumn, lastColumn})
                                columnPageWidths.Add(pageWidth)
                                firstColumn = intIndex
                                pageWidth = columnWidths(intIndex)
                            End If
                        End If
                        ' Advanced for hidden columns as well. Because the end index is exclusive
                        ' and drawing skips hidden columns, trailing hidden columns inside a band
                        ' do no harm.
                        lastColumn = intIndex + 1
                    Next
                End If

                ' Stores the final or only band. In the example this is {2,3} with width 200,
                ' giving two column pages.
                columnPages.Add(New Integer() {firstColumn, lastColumn})
                columnPageWidths.Add(pageWidth)
                intCurrentPage = 0
            End If
        End Sub

        Private Sub PrintHeader(ByVal g As Graphics)
            Dim sngCurrentX As Single
            Dim foreColor As Color
            Dim foreBrush As SolidBrush
            Dim backColor As Color
            Dim backBrush As SolidBrush
            Dim gridPen As Pen
            Dim headerFont As Font
            Dim headerRect As RectangleF
            Dim headerFormat As StringFormat
            Dim cellRect As RectangleF
            Dim colWidth As Single
            Dim pageNumberString As String
            Dim pageNumberFormat As StringFormat
            Dim pageNumberFont As Font
            Dim pageNumberRect As RectangleF
            Dim titleFormat As StringFormat
            Dim titleRect As RectangleF

            ' This is the start of content, set Y position
            Me.sngCurrentY = Me.intTopMargin

            ' Print the page number
            If Me.showPageNumbers Then
                ' The counter runs across column pages and is reset only when PrintRows finishes
                ' the last column page.
                intPageNumber += 1
                pageNumberString = String.Concat(StringTable.StringTable.GetMessageText(189220), intPageNumber.ToString())
                pageNumberFormat = New StringFormat()
                pageNumberFormat.Trimming = StringTrimming.Word
                pageNumberFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.LineLimit Or StringFormatFlags.NoClip
                pageNumberFormat.Alignment = StringAlignment.Far
                pageNumberFont = New Font(StringTable.StringTable.GetMessageText(457846), 8.0F, FontStyle.Regular, GraphicsUnit.Point)
                ' The rectangle spans the full printable width with Far alignment, so the page
                ' number is right-aligned against the right margin.
                pageNumberRect = New RectangleF(intLeftMargin, sngCurrentY, CSng(intPaperWidth) - intRightMargin - intLeftMargin, g.MeasureString(pageNumberString, pageNumberFont).Height)
                g.DrawString(pageNumberString, pageNumberFont, Brushes.Black, pageNumberRect, pageNumberFormat)
                sngCurrentY += g.MeasureString(pageNumberString, pageNumberFont).Height
                pageNumberFont.Dispose()
            End If

            ' Print the page header string
            If Me.printPageHeader Then
                titleFormat = New StringFormat()
                titleFormat.Trimming = StringTrimming.Word
                titleFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.LineLimit Or StringFormatFlags.NoClip
                If Me.centerOnPage Then
                    titleFormat.Alignment = StringAlignment.Center
                Else
                    titleFormat.Alignment = StringAlignment.Near
                End If
                ' The title uses the full printable width. centerOnPage decides whether it is
                ' centered or left-aligned.
                titleRect = New RectangleF(intLeftMargin, sngCurrentY, CSng(intPaperWidth) - intRightMargin - intLeftMargin, g.MeasureString(Me.pageHeaderString, Me.pageHeaderFont).Height)
                g.DrawString(Me.pageHeaderString, Me.pageHeaderFont, New SolidBrush(Me.pageHeaderFontColor), titleRect, titleFormat)
                sngCurrentY += g.MeasureString(Me.pageHeaderString, Me.pageHeaderFont).Height
            End If

            ' This is the Horizontal Position
            sngCurrentX = intLeftMargin
            If Me.centerOnPage Then
                ' Centers the band within the margins. With a printable width of 650 and a band
                ' width of 200, the offset is 225, so drawing starts at x = 100 + 225 = 325.
                sngCurrentX += (CSng(intPaperWidth) - intRightMargin - intLeftMargin - columnPageWidths(intCurrentPage)) / 2
            End If

            foreColor = dgdGrid.ColumnHeadersDefaultCellStyle.ForeColor
            ' Color.IsEmpty means the header style sets no color, so the grid's default cell style
            ' is used instead. The back color below uses the same fallback.
            If foreColor.IsEmpty Then
                foreColor = dgdGrid.DefaultCellStyle.ForeColor
            End If
            foreBrush = New SolidBrush(foreColor)

            backColor = dgdGrid.ColumnHeadersDefaultCellStyle.BackColor
            If backColor.IsEmpty Then
                backColor = dgdGrid.DefaultCellStyle.BackColor
            End If
            backBrush = New SolidBrush(backColor)

            gridPen = New Pen(dgdGrid.GridColor, 1)

            headerFont = dgdGrid.ColumnHeadersDefaultCellStyle.Font
            If headerFont Is Nothing Then
                headerFont = dgdGrid.DefaultCellStyle.Font
            End If

            ' One background fill covers the whole band width before the header cells are drawn
            ' over it.
            headerRect = New RectangleF(sngCurrentX, sngCurrentY, columnPageWidths(intCurrentPage), sngHeaderHeight)
            g.FillRectangle(backBrush, headerRect)

            headerFormat = New StringFormat()
            headerFormat.Trimming = StringTrimming.Word
            headerFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.LineLimit Or StringFormatFlags.NoClip

            ' Loops from the band's first index up to its exclusive end index.
            For intColumn As Integer = CInt(columnPages(intCurrentPage).GetValue(0)) To CInt(columnPages(intCurrentPage).GetValue(1)) - 1
                If dgdGrid.Columns(intColumn).Visible Then
                    colWidth = columnWidths(intColumn)

                    ' The alignment enum's name is tested for one of two message-table substrings:
                    ' the first match selects Far, the second Center, and anything else Near. The
                    ' column header style is used for every header cell.
                    If dgdGrid.ColumnHeadersDefaultCellStyle.Alignment.ToString().Contains(StringTable.StringTable.GetMessageText(527772)) Then
                        headerFormat.Alignment = StringAlignment.Far
                    ElseIf dgdGrid.ColumnHeadersDefaultCellStyle.Alignment.ToString().Contains(StringTable.StringTable.GetMessageText(527786)) Then
                        headerFormat.Alignment = StringAlignment.Center
                    Else
                        headerFormat.Alignment = StringAlignment.Near
                    End If

                    cellRect = New RectangleF(sngCurrentX, sngCurrentY, colWidth, sngHeaderHeight)
                    g.DrawString(dgdGrid.Columns(intColumn).HeaderText, headerFont, foreBrush, cellRect, headerFormat)

                    ' Header cells get a border unless the grid's ColumnHeadersBorderStyle is None.
                    If dgdGrid.ColumnHeadersBorderStyle <> DataGridViewHeaderBorderStyle.None Then
                        g.DrawRectangle(gridPen, sngCurrentX, sngCurrentY, colWidth, sngHeaderHeight)
                    End If

                    sngCurrentX += colWidth
                End If
            Next

            ' Rows start directly below the header band.
            sngCurrentY += sngHeaderHeight
        End Sub

        ' Prints the rows of the current column page, returns True when more pages follow
        Private Function PrintRows(ByVal g As Graphics) As Boolean
            Dim retValue As Boolean
            Dim gridPen As Pen
            Dim rowFont As Font
            Dim foreColor As Color
            Dim backColor As Color
            Dim foreBrush As SolidBrush
            Dim rowBrush As SolidBrush
            Dim alternateBrush As SolidBrush
            Dim cellFormat As StringFormat
            Dim rowRect As RectangleF
            Dim cellRect As RectangleF
            Dim sngCurrentX As Single
            Dim colWidth As Single

            gridPen = New Pen(dgdGrid.GridColor, 1)
            cellFormat = New StringFormat()
            cellFormat.Trimming = StringTrimming.Word
            cellFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.LineLimit

            ' Resumes at intCurrentRow, so a new page continues where the previous page stopped
            ' within the same column band.
            While intCurrentRow < dgdGrid.Rows.Count
                If dgdGrid.Rows(intCurrentRow).Visible Then
                    rowFont = dgdGrid.Rows(intCurrentRow).DefaultCellStyle.Font
                    If rowFont Is Nothing Then
                        rowFont = dgdGrid.DefaultCellStyle.Font
                    End If

                    foreColor = dgdGrid.Rows(intCurrentRow).DefaultCellStyle.ForeColor
                    If foreColor.IsEmpty Then
                        foreColor = dgdGrid.DefaultCellStyle.ForeColor
                    End If
                    foreBrush = New SolidBrush(foreColor)

                    backColor = dgdGrid.Rows(intCurrentRow).DefaultCellStyle.BackColor
                    ' When the row has its own back color, both brushes use it and the row does
                    ' not alternate. Otherwise even and odd rows use the default and alternating
                    ' row colors.
                    If Not backColor.IsEmpty Then
                        rowBrush = New SolidBrush(backColor)
                        alternateBrush = New SolidBrush(backColor)
                    Else
                        rowBrush = New SolidBrush(dgdGrid.DefaultCellStyle.BackColor)
                        alternateBrush = New SolidBrush(dgdGrid.AlternatingRowsDefaultCellStyle.BackColor)
                    End If

                    sngCurrentX = intLeftMargin
                    If Me.centerOnPage Then
                        sngCurrentX += (CSng(intPaperWidth) - intRightMargin - intLeftMargin - columnPageWidths(intCurrentPage)) / 2
                    End If

                    rowRect = New RectangleF(sngCurrentX, sngCurrentY, columnPageWidths(intCurrentPage), rowHeights(intCurrentRow))
                    ' Parity comes from the grid row index, so hidden rows still count toward the
                    ' alternation.
                    If intCurrentRow Mod 2 = 0 Then
                        g.FillRectangle(rowBrush, rowRect)
                    Else
                        g.FillRectangle(alternateBrush, rowRect)
                    End If

                    For intColumn As Integer = CInt(columnPages(intCurrentPage).GetValue(0)) To CInt(columnPages(intCurrentPage).GetValue(1)) - 1
                        If dgdGrid.Columns(intColumn).Visible Then
                            ' Alignment is chosen from the column's default cell style using the
                            ' same substring test as the header, so per-cell styles are not
                            ' applied.
                            If dgdGrid.Columns(intColumn).DefaultCellStyle.Alignment.ToString().Contains(StringTable.StringTable.GetMessageText(527772)) Then
                                cellFormat.Alignment = StringAlignment.Far
                            ElseIf dgdGrid.Columns(intColumn).DefaultCellStyle.Alignment.ToString().Contains(StringTable.StringTable.GetMessageText(527786)) Then
                                cellFormat.Alignment = StringAlignment.Center
                            Else
                                cellFormat.Alignment = StringAlignment.Near
                            End If

                            colWidth = columnWidths(intColumn)
                            cellRect = New RectangleF(sngCurrentX, sngCurrentY, colWidth, rowHeights(intCurrentRow))
                            ' Prints the cell's formatted text as currently shown or being edited.
                            ' NoWrap together with the column width keeps each cell to one line.
                            g.DrawString(dgdGrid.Rows(intCurrentRow).Cells(intColumn).EditedFormattedValue.ToString(), rowFont, foreBrush, cellRect, cellFormat)

                            If dgdGrid.CellBorderStyle <> DataGridViewCellBorderStyle.None Then
                                g.DrawRectangle(gridPen, sngCurrentX, sngCurrentY, colWidth, rowHeights(intCurrentRow))
                            End If

                            sngCurrentX += colWidth
                        End If
                    Next

                    sngCurrentY += rowHeights(intCurrentRow)
                    foreBrush.Dispose()
                    rowBrush.Dispose()
                    alternateBrush.Dispose()

                    ' The page is full, continue on the next page
                    If CInt(sngCurrentY) > intPaperHeight - intBottomMargin Then
                        ' Advances past the row just drawn so the next page starts with the
                        ' following row. Returning True asks for another page in the same band.
                        intCurrentRow += 1
                        retValue = True
                        gridPen.Dispose()
                        Return retValue
                    End If
                End If
                intCurrentRow += 1
            End While

            ' All rows printed, continue with the next column page
            intCurrentRow = 0
            intCurrentPage += 1
            ' After the last band, the band index and page number go back to 0 and False is
            ' returned so printing stops. The instance is then ready to print again from the
            ' beginning.
            If intCurrentPage = columnPages.Count Then
                intCurrentPage = 0
                intPageNumber = 0
                retValue = False
            Else
                retValue = True
            End If
            gridPen.Dispose()
            Return retValue
        End Function

        ''' <summary>
        ''' The single public entry point. It must be called once per physical page with that page's
        ''' Graphics. True means another page follows, and False means the document is finished or
        ''' an error occurred.
        ''' </summary>
        Public Function PrintPage(ByVal g As Graphics) As Boolean
            Dim retValue As Boolean
            ' Call the proper print method
            Try
                ' Measures only on the first call, since the measurement must exist before
                ' PrintHeader reads columnPageWidths and columnPages.
                CalculateColumnAndRowWidths(g)
                ' Call the header printing method
                PrintHeader(g)
                ' Call the detail line printing method
                retValue = PrintRows(g)
            Catch ex As Exception
                ' Display an error message 
                WelroDex.MessageBox.modMessageBox.Show(DirectCast(Nothing, IWin32Window), String.Concat(StringTable.StringTable.GetMessageText(527802), ex.Message.ToString()), String.Concat(Application.ProductName, StringTable.StringTable.GetMessageText(527842)), MessageBoxButtons.OK, MessageBoxIcon.[Error])
                ' If an error occured, return false value
                retValue = False
            End Try
            ' On an exception, the row, band and page counters keep whatever values they had when
            ' it was thrown.
            Return retValue
        End Function

    End Class

End Namespace
