' Draws one printed page of a multi-section table report each time it is handed a
' PrintPageEventArgs, and sets HasMorePages so printing continues. PrintPage copies the page
' bounds and hands off to PrintPageBody, which draws the title, heading rows, body rows, cell
' headers and footers, quarter colours, centred text and footers. The geometry helpers turn row
' and column indexes into rectangles using PageBounds and the column widths worked out earlier on
' the same page. SectionNo, RowNo, PageNo and SectionPageNo carry over between calls, so each call
' continues where the last page stopped. A two-page-wide section is printed as a pair of calls,
' first half and then Page2of2.
Imports System.Drawing.Printing

Namespace WelroDex
Public Class clPrint
    ''' <summary>
    ''' Integer rectangle that the layout helpers return for the title, logo, heading cells, body
    ''' cells and footers.
    ''' </summary>
    Public Class clLocation
        Public Left As Integer
        Public Top As Integer
        Public Width As Integer
        Public Height As Integer
    End Class

    ''' <summary>
    ''' Report being printed; the helpers read row and heading heights from the section at
    ''' SectionNo.
    ''' </summary>
    Private PrintData As clPrintData
    ''' <summary>
    ''' Count of finished pages across all sections, compared with the printer's FromPage and
    ''' ToPage; the first half of a two-wide page does not count.
    ''' </summary>
    Private PageNo As Integer
    ''' <summary>
    ''' Page number inside the current section, starting at 1; reset to 0 when a section ends.
    ''' TopOfRow and the heading layout treat page 1 differently.
    ''' </summary>
    Private SectionPageNo As Integer
    ''' <summary>
    ''' Index of the section being printed; moves on when its last row is drawn and goes back to 0
    ''' when the job ends.
    ''' </summary>
    Private SectionNo As Integer
    ''' <summary>
    ''' Index, within the current section, of the first row on the current page.
    ''' </summary>
    Private RowNo As Integer
    ''' <summary>
    ''' Measured width of the page footer text; the date line starts this far to the right.
    ''' </summary>
    Private StartXOffset As Integer
    Private PageFooterHeight As Integer
    ''' <summary>
    ''' Width of the leftmost column on this page; every other column is IndividualColumnWidth wide.
    ''' </summary>
    Private FirstColumnWidth As Integer
    Private IndividualColumnWidth As Integer
    ''' <summary>
    ''' Height of the section-level heading rows, which add to the body's top offset only on section
    ''' page 1.
    ''' </summary>
    Private AdditionalHeadingRowHeight As Integer
    Private PageHeadingsHeight As Integer
    ''' <summary>
    ''' Printable area for the current page, moved inside the margins by PrintPageBody and read by
    ''' every layout helper.
    ''' </summary>
    Private PageBounds As RectangleF
    Private NowTwoPagesWide As Boolean
    Private AdditionalFooter As Boolean
    Private AdditionalFooterText As String
    ''' <summary>
    ''' Height kept back for the bottom-of-section text: 40 until there is text to measure.
    ''' </summary>
    Private AdditionalFooterHeight As Integer

    ''' <summary>
    ''' Starts the counters at zero, so the first call prints page 1 of section 0.
    ''' </summary>
    Public Sub New(ByVal PrintData As clPrintData)
        PageNo = 0
        SectionPageNo = 0
        SectionNo = 0
        RowNo = 0
        AdditionalFooter = False
        AdditionalFooterText = ""
        AdditionalFooterHeight = 40
        Me.PrintData = PrintData
    End Sub

    ''' <summary>
    ''' Swaps in a new report but keeps the page, section and row counters as they are.
    ''' </summary>
    Public Sub ReplacePrintData(ByVal NewPrintData As clPrintData)
        PrintData = NewPrintData
    End Sub

    ''' <summary>
    ''' Takes a fresh copy of the clip bounds on every call, because PrintPageBody shrinks
    ''' PageBounds by the margins; without the copy, margins would pile up page after page.
    ''' PrintSection returns the section index after this page.
    ''' </summary>
    Public Sub PrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal RegLine1 As String, ByVal RegLine2 As String, ByVal Margins As _comodMain.clMargins, ByVal Landscape As Boolean, ByVal TwoPagesWide As Boolean, ByVal Page2of2 As Boolean, Optional ByVal ShowColours As Boolean = False, Optional ByRef PrintSection As Integer = 0)

        PageBounds = e.Graphics.VisibleClipBounds

        NowTwoPagesWide = TwoPagesWide

        PrintPageBody(e, RegLine1, RegLine2, Margins, Landscape, Page2of2, ShowColours, PrintSection)

    End Sub

    ''' <summary>
    ''' Draws one page (or one half of a two-wide page), then moves the counters and sets
    ''' HasMorePages. Pages before the printer's FromPage are counted but not drawn.
    ''' </summary>
    Private Sub PrintPageBody(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal RegLine1 As String, ByVal RegLine2 As String, ByVal Margins As _comodMain.clMargins, ByVal Landscape As Boolean, ByVal Page2of2 As Boolean, Optional ByVal ShowColours As Boolean = False, Optional ByRef PrintSection As Integer = 0)

        'this runs (once) for every page for all sections

        Dim ColoursToUse As Boolean
        Dim CurrentSection As clPrintData.SectionDetail
        Dim f As Font
        Dim fi As Font
        Dim ColumnCount As Integer
        Dim RowIndexOnPage As Integer
        Dim RectBox As modPrint.PrintBox
        Dim ss As String
        Dim DataRowIndex As Integer
        Dim RowsPP As Integer
        Dim TempWidth As Single
        Dim SelectedSectionData As clPrintData.SectionDetail
        Dim ExtendedWidth As Integer
        Dim FirstCol As Integer
        Dim LastCol As Integer
        Dim HeadingArea As clLocation
        Dim PreviousHeadingArea As clLocation
        Dim AlternateRow As Boolean
        Dim FirstBodyCol As Integer
        Dim LastBodyCol As Integer
        Dim CellArea As clLocation
        Dim PreviousCellArea As clLocation
        Dim BodyBox As modPrint.PrintBox
        Dim PreviousHasHeader As Boolean
        Dim PreviousHasFooter As Boolean
        Dim BodyStretched As Boolean
        Dim HeaderBox As modPrint.PrintBox
        Dim FooterBox As modPrint.PrintBox
        Dim QuarterWidth As Integer
        Dim QuarterRemainder As Integer
        Dim QuarterBorders As clPrintData.enumBorders
        Dim QuarterBoldBorders As clPrintData.enumBorders
        Dim StartArea As clLocation
        Dim EndArea As clLocation
        Dim AdditionalFooterArea As clLocation
        Dim CentredWidth As Integer

        ' The clip bounds may still come back in portrait shape, so width and height are swapped
        ' to make the page wider than tall.
        If Landscape Then
            If PageBounds.Width < PageBounds.Height Then
                TempWidth = PageBounds.Width
                PageBounds.Width = PageBounds.Height
                PageBounds.Height = TempWidth
            End If
        End If

        ' Colour use comes from the ShowColours argument when the executable path contains this
        ' message text; otherwise it comes from the stored roster option.
        If Application.ExecutablePath.Contains(StringTable.StringTable.GetMessageText(29734)) Then
            ColoursToUse = ShowColours
        Else
            ColoursToUse = _comodFiles.LocOpts.Roster.PrintRosterColours
        End If

        If PrintData.Sections.Count = 0 Then
            Return
        End If

        ' Taken before any counter changes, so at the end of the page it still refers to the
        ' section just drawn, even after SectionNo has moved on.
        CurrentSection = PrintData.Sections(SectionNo)

        PageBounds.X += Margins.Left
        PageBounds.Width -= (Margins.Left + Margins.Right)
        PageBounds.Y += Margins.Top
        PageBounds.Height -= (Margins.Top + Margins.Bottom)

        ' These fonts are only used to measure text and are disposed once the measuring is done.
        f = New Font("Arial", PrintData.PageFooterFontSize, FontStyle.Bold, GraphicsUnit.Pixel)
        fi = New Font("Arial", CurrentSection.PrintAtBottomFontSize, FontStyle.Regular, GraphicsUnit.Pixel)

        If PrintData.Sections.Count = 0 Then
            e.HasMorePages = False
            Return
        End If

        ColumnCount = 0

        SelectedSectionData = PrintData.Sections(SectionNo)

        ' Only turns the section's flag on; a section already marked two-wide stays so when
        ' NowTwoPagesWide is False.
        If NowTwoPagesWide Then
            PrintData.Sections(SectionNo).TwoPagesWide = True
        End If

        AdditionalFooter = SelectedSectionData.DoPrintAtBottomOfEachSection
        AdditionalFooterText = SelectedSectionData.PrintAtBottomOfEachSection

        If AdditionalFooterText <> "" Then
            ' Measured with wrapping at the page width, so long text gets the height of all its
            ' lines.
            AdditionalFooterHeight = CInt(e.Graphics.MeasureString(AdditionalFooterText, fi, CInt(PageBounds.Width)).Height)
        End If

        AdditionalHeadingRowHeight = SelectedSectionData.SectionHeadingsHeight
        PageHeadingsHeight = SelectedSectionData.PageHeadingsHeight

        StartXOffset = CInt(e.Graphics.MeasureString(PrintData.PageFooter, f).Width)
        f.Dispose()
        fi.Dispose()
        PageFooterHeight = PrintData.PageFooterHeight

        ' For example, a 1000-wide page at 90 percent gives 900. With a FirstColumnWidthPercentage
        ' of 20 and five columns, the first column is 180 and each of the other four is (900 -
        ' 180) / 4 = 180.
        ExtendedWidth = CInt(PageBounds.Width * (SelectedSectionData.OnlyExtendToThisPercentOfPageWidth / 100))

        ' The section's default member, indexed by the two-wide flag, gives the number of columns
        ' that fit on one page.
        ColumnCount = SelectedSectionData(SelectedSectionData.TwoPagesWide)

        ' On the second half of a two-wide section the first column gets no special width; it is
        ' an equal share, ExtendedWidth / ColumnCount.
        If SelectedSectionData.TwoPagesWide AndAlso Page2of2 Then
            FirstColumnWidth = CInt(Fix(ExtendedWidth / ColumnCount))
        Else
            FirstColumnWidth = CInt(ExtendedWidth * (SelectedSectionData.FirstColumnWidthPercentage / 100))
        End If

        ' A single column takes no share, which also avoids dividing by zero.
        If ColumnCount = 1 Then
            IndividualColumnWidth = 0
        Else
            IndividualColumnWidth = CInt(Fix((ExtendedWidth - FirstColumnWidth) / (ColumnCount - 1)))
        End If

        SelectedSectionData = Nothing

        RowIndexOnPage = 0

        ' Page counters move only on single-wide pages and on the second half of a two-wide
        ' section. The first half raises the section page number for its own drawing and puts it
        ' back at the end, so both halves share one section page number.
        If PrintData.Sections(SectionNo).TwoPagesWide AndAlso Not Page2of2 Then
            SectionPageNo += 1
            e.HasMorePages = True
        Else
            PageNo += 1
            SectionPageNo += 1

            ' With a page range set, pages before FromPage are skipped. RowNo moves on by one
            ' page's worth of rows, or the section is closed when the remaining rows fit on this
            ' page together with the bottom text.
            With e.PageSettings.PrinterSettings
                If .PrintRange <> PrintRange.AllPages Then
                    If PageNo < .FromPage Then
                        If RowNo + RowsOnPage(True) = PrintData.Sections(SectionNo).Rows.Count Then
                            SectionNo += 1
                            SectionPageNo = 0
                            RowNo = 0
                            If SectionNo >= PrintData.Sections.Count Then
                                e.HasMorePages = False
                                Return
                            Else
                                e.HasMorePages = True
                                Return
                            End If
                        Else
                            RowNo += RowsOnPage(False)
                            e.HasMorePages = True
                            Return
                        End If
                    End If
                End If
            End With
        End If

        ' Title across the top 70 units, with the section page number in the 120-wide box at the
        ' right.
        RectBox = New modPrint.PrintBox(TitleBox(), Color.Black, Color.White, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE)
        RectBox.Draw(e.Graphics, CurrentSection.Title, "Arial", FontStyle.Bold, CurrentSection.TitleFontSize, modPrint.enumTextAlignment.MiddleLeft, False, CurrentSection.AutoResize)

        RectBox = New modPrint.PrintBox(LogoBox(), Color.Black, Color.White, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE)

        ss = CStr(SectionPageNo)

        ' A two-wide section adds a half marker from the message table to the page number, so both
        ' halves show the same number with a different suffix.
        If PrintData.Sections(SectionNo).TwoPagesWide Then
            If Page2of2 Then
                ss = CStr(SectionPageNo) & StringTable.StringTable.GetMessageText(189192)
            Else
                ss = CStr(SectionPageNo) & StringTable.StringTable.GetMessageText(189206)
            End If
        End If

        RectBox.Draw(e.Graphics, StringTable.StringTable.GetMessageText(189220) & ss, "Arial", FontStyle.Bold, 28, modPrint.enumTextAlignment.MiddleRight, False, False)

        'heading rows
        For HRIndex As Integer = 0 To CurrentSection.HeadingRows.Count - 1

            ' In a two-wide section the first half draws columns 0 to ColumnCount-1 and the second
            ' half draws ColumnCount to the end. Subtracting FirstCol below places the first
            ' column drawn at the left edge of the page.
            FirstCol = 0
            LastCol = CurrentSection.HeadingRows(HRIndex).Cells.Count - 1

            If PrintData.Sections(SectionNo).TwoPagesWide Then
                If Page2of2 Then
                    FirstCol = ColumnCount
                Else
                    LastCol = ColumnCount - 1
                End If
            End If

            For ColIndex As Integer = FirstCol To LastCol
                With CurrentSection.HeadingRows(HRIndex).Cells(ColIndex)
                    ' Heading rows marked for the start of a section are drawn only on section
                    ' page 1; other rows are drawn on every page.
                    If (SectionPageNo = 1 AndAlso CurrentSection.HeadingRows(HRIndex).OnlyPrintAtStartOfEachSection) OrElse Not CurrentSection.HeadingRows(HRIndex).OnlyPrintAtStartOfEachSection Then

                        HeadingArea = GetAreaAccessForHeadings(HRIndex, ColIndex - FirstCol)

                        ' A stretched heading cell covers the previous column's area as well as
                        ' its own, reusing the previous box's Y.
                        If .StretchBodyToPreviousColumn Then
                            PreviousHeadingArea = GetAreaAccessForHeadings(HRIndex, ColIndex - FirstCol - 1)
                            RectBox = New modPrint.PrintBox(PreviousHeadingArea.Left, RectBox.Y, PreviousHeadingArea.Width + HeadingArea.Width, HeadingArea.Height, .Body.ForeColour, .Body.BackColour, .Borders, .BoldBorders)
                        Else
                            RectBox = New modPrint.PrintBox(HeadingArea, .Body.ForeColour, .Body.BackColour, .Borders, .BoldBorders)
                        End If

                        RectBox.Draw(e.Graphics, .Body.Text, .Body.Font, .Body.Alignment, False)
                    End If
                End With
            Next
        Next

        ' RowIndexOnPage is 0 here, so drawing starts at RowNo.
        DataRowIndex = RowNo + RowIndexOnPage

        RowsPP = 0

        ' Picks how many rows this page takes. If the rest of the section fits with room for the
        ' bottom text, all of it is used. If it fits only without that room, the smaller count is
        ' used, so the last rows and the text move to the next page together. For example, 10 rows
        ' left, 10 fit without the text and 9 with it: 9 are printed.
        If PrintData.Sections(SectionNo).TwoPagesWide AndAlso Not Page2of2 Then
            RowsPP = RowsOnPage(False)
        ElseIf RowNo + RowsOnPage(True) >= CurrentSection.Rows.Count Then
            RowsPP = RowsOnPage(True)
        ElseIf RowNo + RowsOnPage(False) = CurrentSection.Rows.Count AndAlso AdditionalFooter Then
            RowsPP = RowsOnPage(True)
        Else
            RowsPP = RowsOnPage(False)
        End If

        'body rows
        While DataRowIndex < CurrentSection.Rows.Count AndAlso RowIndexOnPage < RowsPP

            ' Page rows 0, 2, 4 and so on get the alternate background.
            AlternateRow = RowIndexOnPage Mod 2 = 0

            FirstBodyCol = 0
            LastBodyCol = CurrentSection.Rows(DataRowIndex).Cells.Count - 1

            If PrintData.Sections(SectionNo).TwoPagesWide Then
                If Page2of2 Then
                    FirstBodyCol = ColumnCount
                Else
                    LastBodyCol = ColumnCount - 1
                End If
            End If

            For ColIndex As Integer = FirstBodyCol To LastBodyCol
                With CurrentSection.Rows(DataRowIndex).Cells(ColIndex)

                    CellArea = GetAreaAccessTopLeft(RowIndexOnPage, ColIndex - FirstBodyCol)
                    PreviousCellArea = GetAreaAccessTopLeft(RowIndexOnPage, ColIndex - FirstBodyCol - 1)

                    PreviousHasHeader = False
                    PreviousHasFooter = False

                    ' Column 0 has no cell to its left, so the check on the previous cell's header
                    ' and footer is skipped there.
                    If ColIndex > 0 Then
                        Dim PreviousCell As clPrintData.CellDetail = CurrentSection.Rows(DataRowIndex).Cells(ColIndex - 1)
                        PreviousHasHeader = PreviousCell.Header.Text <> ""
                        PreviousHasFooter = PreviousCell.Footer.Text <> ""
                    End If

                    BodyStretched = False

                    ' A stretched body spans the previous cell and this one. Its top is moved down
                    ' by this cell's header height and its height is cut by the header and footer
                    ' heights, so the body sits between them. It takes its left border width from
                    ' the previous cell, so a stretched cell needs a cell before it.
                    If .StretchBodyToPreviousColumn Then
                        BodyBox = New modPrint.PrintBox(PreviousCellArea.Left, PreviousCellArea.Top + .Header.Height(e), PreviousCellArea.Width + CellArea.Width, CellArea.Height - .Header.Height(e) - .Footer.Height(e), If(ColoursToUse, .Body.ForeColour, Color.Black), If(ColoursToUse, .Body.BackColour, Color.White), .Borders, .BoldBorders)

                        If AlternateRow Then
                            BodyBox = New modPrint.PrintBox(PreviousCellArea.Left, PreviousCellArea.Top + .Header.Height(e), PreviousCellArea.Width + CellArea.Width, CellArea.Height - .Header.Height(e) - .Footer.Height(e), If(ColoursToUse, .Body.ForeColour, Color.Black), If(ColoursToUse, .Body.BackColour, Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)), .Borders, .BoldBorders)
                        End If

                        BodyBox.LeftBorderWidth = CurrentSection.Rows(DataRowIndex).Cells(ColIndex - 1).LeftBorderWidth

                        If PreviousHasHeader Then
                            BodyBox.TopBorderOffset = .Header.Height(e)
                        End If

                        If PreviousHasFooter Then
                            BodyBox.BottomBorderOffset = .Footer.Height(e)
                        End If

                        BodyStretched = True
                    Else
                        ' Without ColoursToUse the text is black on white or on the alternate
                        ' colour; with it the cell's own colours are used.
                        BodyBox = New modPrint.PrintBox(CellArea, If(ColoursToUse, .Body.ForeColour, Color.Black), If(ColoursToUse, .Body.BackColour, Color.White), .Borders, .BoldBorders)

                        If AlternateRow Then
                            BodyBox = New modPrint.PrintBox(CellArea, If(ColoursToUse, .Body.ForeColour, Color.Black), If(ColoursToUse, .Body.BackColour, Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)), .Borders, .BoldBorders)
                        End If
                    End If

                    ' Unless ForceColourOverride is set, the background is reset to white or the
                    ' alternate row colour, so the cell's own back colour shows only when the
                    ' override is on.
                    If Not .Body.ForceColourOverride Then
                        BodyBox.BackColour = Color.White
                        If AlternateRow AndAlso Not .Body.ForceColourOverride Then
                            BodyBox.BackColour = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                        End If
                    End If

                    BodyBox.Draw(e.Graphics, .Body.Text, .Body.Font, .Body.Alignment, BodyStretched)

                    'cell header
                    If .Header.Text <> "" Then
                        If .StretchHeaderToPreviousColumn Then
                            HeaderBox = New modPrint.PrintBox(PreviousCellArea.Left, PreviousCellArea.Top, CellArea.Width + PreviousCellArea.Width, .Header.Height(e), If(ColoursToUse, .Header.ForeColour, Color.Black), If(ColoursToUse, .Header.BackColour, Color.White), .Borders, .BoldBorders)

                            If AlternateRow Then
                                HeaderBox = New modPrint.PrintBox(PreviousCellArea.Left, HeaderBox.Y, CellArea.Width + PreviousCellArea.Width, .Header.Height(e), If(ColoursToUse, .Header.ForeColour, Color.Black), If(ColoursToUse, .Header.BackColour, Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)), .Borders, .BoldBorders)
                            End If

                            HeaderBox.LeftBorderWidth = CurrentSection.Rows(DataRowIndex).Cells(ColIndex - 1).LeftBorderWidth
                        Else
                            HeaderBox = New modPrint.PrintBox(CellArea.Left, CellArea.Top, CellArea.Width, .Header.Height(e), If(ColoursToUse, .Header.ForeColour, Color.Black), If(ColoursToUse, .Header.BackColour, Color.White), .Borders, .BoldBorders)

                            If AlternateRow Then
                                HeaderBox = New modPrint.PrintBox(CellArea.Left, CellArea.Top, CellArea.Width, .Header.Height(e), If(ColoursToUse, .Header.ForeColour, Color.Black), If(ColoursToUse, .Header.BackColour, Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)), .Borders, .BoldBorders)
                            End If
                        End If

                        If Not .Header.ForceColourOverride Then
                            HeaderBox.BackColour = Color.White
                            If AlternateRow AndAlso Not .Header.ForceColourOverride Then
                                HeaderBox.BackColour = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                            End If
                        End If

                        ' The header's bottom edge is dropped so the header joins the body below
                        ' it without a line between them.
                        If (HeaderBox.Borders And clPrintData.enumBorders.BOTTOM) <> 0 Then
                            HeaderBox.Borders = HeaderBox.Borders And Not clPrintData.enumBorders.BOTTOM
                        End If

                        If (HeaderBox.BoldBorders And clPrintData.enumBorders.BOTTOM) <> 0 Then
                            HeaderBox.BoldBorders = HeaderBox.BoldBorders And Not clPrintData.enumBorders.BOTTOM
                        End If

                        HeaderBox.Draw(e.Graphics, .Header.Text, "Arial", .Header.Font.Style, CInt(.Header.Font.Size), .Header.Alignment, False, False)
                    End If

                    'cell footer
                    If .Footer.Text <> "" Then
                        ' Footers sit at the bottom of the row; the row's top plus its height,
                        ' less the footer height, gives their top.
                        If .StretchFooterToPreviousColumn Then
                            FooterBox = New modPrint.PrintBox(PreviousCellArea.Left, PreviousCellArea.Top + PreviousCellArea.Height - .Footer.Height(e), PreviousCellArea.Width + CellArea.Width, .Footer.Height(e), If(ColoursToUse, .Footer.ForeColour, Color.Black), If(ColoursToUse, .Footer.BackColour, Color.White), .Borders, .BoldBorders)

                            If AlternateRow Then
                                FooterBox = New modPrint.PrintBox(PreviousCellArea.Left, PreviousCellArea.Top + PreviousCellArea.Height - .Footer.Height(e), PreviousCellArea.Width + CellArea.Width, .Footer.Height(e), If(ColoursToUse, .Footer.ForeColour, Color.Black), If(ColoursToUse, .Footer.BackColour, Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)), .Borders, .BoldBorders)
                            End If

                            FooterBox.LeftBorderWidth = CurrentSection.Rows(DataRowIndex).Cells(ColIndex - 1).LeftBorderWidth
                        Else
                            FooterBox = New modPrint.PrintBox(CellArea.Left, PreviousCellArea.Top + PreviousCellArea.Height - .Footer.Height(e), CellArea.Width, .Footer.Height(e), If(ColoursToUse, .Footer.ForeColour, Color.Black), If(ColoursToUse, .Footer.BackColour, Color.White), .Borders, .BoldBorders)

                            If AlternateRow Then
                                FooterBox = New modPrint.PrintBox(CellArea.Left, PreviousCellArea.Top + PreviousCellArea.Height - .Footer.Height(e), CellArea.Width, .Footer.Height(e), If(ColoursToUse, .Footer.ForeColour, Color.Black), If(ColoursToUse, .Footer.BackColour, Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)), .Borders, .BoldBorders)
                            End If
                        End If

                        If Not .Footer.ForceColourOverride Then
                            FooterBox.BackColour = Color.White
                            If AlternateRow AndAlso Not .Footer.ForceColourOverride Then
                                FooterBox.BackColour = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                            End If
                        End If

                        ' The footer's top edge is dropped for the same reason as the header's
                        ' bottom edge.
                        If (FooterBox.Borders And clPrintData.enumBorders.TOP) <> 0 Then
                            FooterBox.Borders = FooterBox.Borders And Not clPrintData.enumBorders.TOP
                        End If

                        If (FooterBox.BoldBorders And clPrintData.enumBorders.TOP) <> 0 Then
                            FooterBox.BoldBorders = FooterBox.BoldBorders And Not clPrintData.enumBorders.TOP
                        End If

                        FooterBox.Draw(e.Graphics, .Footer.Text, "Arial", .Footer.Font.Style, CInt(.Footer.Font.Size), .Footer.Alignment, False, False)
                    End If

                    'quarter colours
                    If .QuarterColours IsNot Nothing Then
                        QuarterWidth = CInt(Fix(CellArea.Width / 4))
                        QuarterRemainder = CellArea.Width Mod 4

                        For QuarterIndex As Integer = 0 To 3
                            QuarterBorders = .Borders
                            QuarterBoldBorders = .BoldBorders

                            ' Inner edges are removed from each strip, so the four strips keep
                            ' only the cell's outer borders.
                            Select Case QuarterIndex
                                Case 0
                                    QuarterBorders = QuarterBorders And Not clPrintData.enumBorders.RIGHT
                                    QuarterBoldBorders = QuarterBoldBorders And Not clPrintData.enumBorders.RIGHT
                                Case 1, 2
                                    QuarterBorders = QuarterBorders And Not clPrintData.enumBorders.LEFT
                                    QuarterBoldBorders = QuarterBoldBorders And Not clPrintData.enumBorders.LEFT
                                    QuarterBorders = QuarterBorders And Not clPrintData.enumBorders.RIGHT
                                    QuarterBoldBorders = QuarterBoldBorders And Not clPrintData.enumBorders.RIGHT
                                Case 3
                                    QuarterBorders = QuarterBorders And Not clPrintData.enumBorders.LEFT
                                    QuarterBoldBorders = QuarterBoldBorders And Not clPrintData.enumBorders.LEFT
                            End Select

                            RectBox = New modPrint.PrintBox(CellArea.Left + QuarterWidth * QuarterIndex, CellArea.Top, CInt(QuarterWidth + IIf(QuarterIndex = 3, QuarterRemainder, 0)), CellArea.Height, Color.White, .QuarterColours(QuarterIndex), QuarterBorders, QuarterBoldBorders)
                            RectBox.Draw(e.Graphics, "", "Arial", FontStyle.Regular, 12, modPrint.enumTextAlignment.MiddleCentre, False, False)
                        Next
                    End If

                End With
            Next

            'centred text spanning cells
            For CentredIndex As Integer = 0 To CurrentSection.Rows(DataRowIndex).CentredText.Count - 1
                With CurrentSection.Rows(DataRowIndex).CentredText(CentredIndex)
                    ' Cell indexes in centred text are shifted by one column when converted to
                    ' positions.
                    StartArea = GetAreaAccessTopLeft(RowIndexOnPage, .StartCell + 1)
                    EndArea = GetAreaAccessTopLeft(RowIndexOnPage, .EndCell + 1)

                    ' For example, with StartArea left at 200, EndArea left at 440 and both 80
                    ' wide, the span is 320. StartQuarter 1 moves the start to 220 and takes off
                    ' 20, and EndQuarter 2 takes off another 20.
                    CentredWidth = EndArea.Left + EndArea.Width - StartArea.Left

                    If .StartQuarter > 0 Then
                        CentredWidth = CInt(CentredWidth - StartArea.Width / 4 * .StartQuarter)
                    End If

                    If .EndQuarter < 3 Then
                        CentredWidth = CInt(CentredWidth - EndArea.Width / 4 * (3 - .EndQuarter))
                    End If

                    ' The box starts StartQuarter quarters into the start cell, matching the width
                    ' cut above.
                    RectBox = New modPrint.PrintBox(CInt(StartArea.Left + StartArea.Width / 4 * .StartQuarter), StartArea.Top, CentredWidth, StartArea.Height, .ForeColour, .BackColour, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE)
                    RectBox.Draw(e.Graphics, .Text, "Arial", FontStyle.Regular, 12, modPrint.enumTextAlignment.MiddleCentre, False, False)
                End With
            Next

            ' Both indexes move together, so the row's position on the page and its index in the
            ' section stay in step.
            DataRowIndex += 1
            RowIndexOnPage += 1
        End While

        'text printed at the bottom of the section
        If AdditionalFooter Then
            If Not PrintData.Sections(SectionNo).TwoPagesWide OrElse Page2of2 Then
                If RowNo + RowIndexOnPage = CurrentSection.Rows.Count Then
                    AdditionalFooterArea = New clLocation

                    ' With no rows, the text goes 2 units below the headings; otherwise it goes 2
                    ' units below the last row drawn.
                    If CurrentSection.Rows.Count = 0 Then
                        AdditionalFooterArea.Top = CInt(PageBounds.Top + TopOfRow() + 2)
                    Else
                        AdditionalFooterArea = GetAreaAccessTopLeft(RowIndexOnPage - 1, 0)
                        AdditionalFooterArea.Top += 2
                    End If

                    RectBox = New modPrint.PrintBox(AdditionalFooterBox(AdditionalFooterArea), Color.Black, Color.White, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE)
                    RectBox.Draw(e.Graphics, AdditionalFooterText, "Arial", CurrentSection.PrintAtBottomFontStyle, CurrentSection.PrintAtBottomFontSize, modPrint.enumTextAlignment.MiddleLeft, False, False)
                End If
            End If
        End If

        ' Page footer text on the left, in a box as wide as its measured text.
        With PrintData
            If .PageFooter <> "" Then
                Dim RectBox5 As New modPrint.PrintBox(PageFooterBox(), Color.Black, Color.White, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE)
                RectBox5.Draw(e.Graphics, .PageFooter, "Arial", FontStyle.Bold, .PageFooterFontSize, modPrint.enumTextAlignment.MiddleLeft, False, False)
            End If
        End With

        ' The print date and time fill the rest of the footer line, aligned to the right.
        Dim RectBox6 As New modPrint.PrintBox(PageFooterBox1(), Color.Black, Color.White, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE)
        RectBox6.Draw(e.Graphics, StringTable.StringTable.GetMessageText(189234) & Now.ToShortDateString() & StringTable.StringTable.GetMessageText(189260) & Now.ToShortTimeString(), "Arial", FontStyle.Bold, 12, modPrint.enumTextAlignment.MiddleRight, False, False)

        ' After the first half of a two-wide page, SectionPageNo is put back so the second half
        ' draws with the same number and then increments it for real.
        If PrintData.Sections(SectionNo).TwoPagesWide AndAlso Not Page2of2 Then
            e.HasMorePages = True
            SectionPageNo -= 1
        ElseIf RowNo + RowIndexOnPage = CurrentSection.Rows.Count Then
            'section finished
            SectionNo += 1
            SectionPageNo = 0
            RowNo = 0

            If SectionNo < PrintData.Sections.Count Then
                With e.PageSettings.PrinterSettings
                    If .PrintRange = PrintRange.AllPages Then
                        e.HasMorePages = True
                    ElseIf PageNo >= .ToPage Then
                        e.HasMorePages = False
                        SectionNo = 0
                    Else
                        e.HasMorePages = True
                    End If
                End With
            Else
                e.HasMorePages = False
                SectionNo = 0
            End If
        Else
            ' The section continues on the next page, starting after the rows just drawn.
            RowNo += RowsPP

            With e.PageSettings.PrinterSettings
                If .PrintRange = PrintRange.AllPages Then
                    e.HasMorePages = True
                ElseIf PageNo < .ToPage Then
                    e.HasMorePages = True
                Else
                    e.HasMorePages = False
                    SectionNo = 0
                End If
            End With
        End If

        ' Returned to the caller by reference, after any move to the next section.
        PrintSection = SectionNo

    End Sub

    ''' <summary>
    ''' Counts how many rows, starting at RowNo, fit between the headings and the page footer,
    ''' optionally also keeping space for the bottom-of-section text. For example, a height of 1000
    ''' with TopOfRow 200 and a footer of 40 leaves 760; rows of 100 give 7, because the eighth
    ''' would bring the total to 800. A row taller than the whole area has its body fonts shrunk and
    ''' its height rewritten in the shared report data, so later calls see the smaller height.
    ''' </summary>
    Private Function RowsOnPage(ByVal IncludeAdditionalFooter As Boolean) As Integer
        Dim FooterAllowance As Integer
        Dim AvailableHeight As Integer
        Dim RowIndex As Integer
        Dim RowCount As Integer
        Dim UsedHeight As Integer
        Dim MaxCellHeight As Integer
        Dim CellHeight As Integer
        Dim FontSize As Single

        FooterAllowance = 0

        If IncludeAdditionalFooter Then
            If AdditionalFooter Then
                FooterAllowance = AdditionalFooterHeight
            End If
        End If

        AvailableHeight = CInt(PageBounds.Height - TopOfRow() - PageFooterHeight - FooterAllowance)

        RowIndex = RowNo
        RowCount = 0
        UsedHeight = 0

        ' The loop ends when the space is used up or the section runs out of rows. A row that
        ' would overflow is not counted.
        While UsedHeight < AvailableHeight AndAlso RowIndex < PrintData.Sections(SectionNo).Rows.Count

            If PrintData.Sections(SectionNo).Rows(RowIndex).Height > AvailableHeight Then
                'row is too high for the page, so shrink the text until it fits
                MaxCellHeight = 0

                For CellIndex As Integer = 0 To PrintData.Sections(SectionNo).Rows(RowIndex).Cells.Count - 1
                    With PrintData.Sections(SectionNo).Rows(RowIndex).Cells(CellIndex)
                        CellHeight = _comodMain.measureStringHeight(.Body.Text, -1, Nothing)

                        ' Shrinks the font one size at a time, re-measuring at the column's width
                        ' with a margin of 25, until the cell fits.
                        While CellHeight > AvailableHeight
                            FontSize = .Body.Font.Size
                            .Body.Font = New Font(.Body.Font.FontFamily, FontSize - 1, .Body.Font.Style)
                            CellHeight = _comodMain.measureStringHeight(.Body.Text, GetLastColumnWidth(CellIndex), .Body.Font) + 25
                        End While

                        If MaxCellHeight < CellHeight Then
                            MaxCellHeight = CellHeight
                        End If
                    End With
                Next

                ' The row takes the height of its tallest cell after shrinking.
                PrintData.Sections(SectionNo).Rows(RowIndex).Height = MaxCellHeight
            End If

            UsedHeight += PrintData.Sections(SectionNo).Rows(RowIndex).Height

            If UsedHeight > AvailableHeight Then
                Exit While
            End If

            RowCount += 1
            RowIndex += 1
        End While

        Return RowCount

    End Function

    ''' <summary>
    ''' Rectangle for one body cell. The top is found by adding up the heights of the rows drawn
    ''' above it on this page, starting at RowNo; the left and width come from the column helpers.
    ''' </summary>
    Private Function GetAreaAccessTopLeft(ByVal RowIndexOnPage As Integer, ByVal ColNo As Integer) As clLocation

        Dim AreaAccess As New clLocation
        Dim CurrentRowIndex As Integer
        Dim TopPosition As Integer

        AreaAccess.Left = GetLeftOfCell(ColNo)
        AreaAccess.Width = GetLastColumnWidth(ColNo)

        CurrentRowIndex = RowNo
        TopPosition = CInt(PageBounds.Top + TopOfRow())

        For RowCounter As Integer = 0 To RowIndexOnPage - 1
            TopPosition += PrintData.Sections(SectionNo).Rows(CurrentRowIndex).Height
            CurrentRowIndex += 1
        Next

        AreaAccess.Top = TopPosition
        AreaAccess.Height = PrintData.Sections(SectionNo).Rows(CurrentRowIndex).Height

        Return AreaAccess

    End Function

    ''' <summary>
    ''' Title area across the top 70 units, leaving 120 at the right for the page number box.
    ''' </summary>
    Private Function TitleBox() As clLocation
        Return New clLocation With {.Left = CInt(PageBounds.Left),
                                    .Top = CInt(PageBounds.Top),
                                    .Width = CInt(PageBounds.Width - 120),
                                    .Height = 70}
    End Function

    Private Function LogoBox() As clLocation

        Return New clLocation With {.Left = CInt(PageBounds.Right - 120),
                                    .Top = CInt(PageBounds.Top),
                                    .Width = 120,
                                    .Height = 70}

    End Function

    ''' <summary>
    ''' Rectangle for a heading cell, starting 70 below the page top. Rows above it add their height
    ''' only when they are drawn on this page, so start-of-section rows take no space after section
    ''' page 1.
    ''' </summary>
    Private Function GetAreaAccessForHeadings(ByVal HeadingRowIndex As Integer, ByVal ColNo As Integer) As clLocation

        Dim AreaAccess As New clLocation
        Dim TopPosition As Integer

        AreaAccess.Left = GetLeftOfCell(ColNo)

        TopPosition = CInt(PageBounds.Top + 70)

        For RowCounter As Integer = 0 To HeadingRowIndex - 1
            If SectionPageNo = 1 Then
                TopPosition += PrintData.Sections(SectionNo).HeadingRows(RowCounter).Height
            ElseIf Not PrintData.Sections(SectionNo).HeadingRows(RowCounter).OnlyPrintAtStartOfEachSection Then
                TopPosition += PrintData.Sections(SectionNo).HeadingRows(RowCounter).Height
            End If
        Next

        AreaAccess.Top = TopPosition
        AreaAccess.Width = GetLastColumnWidth(ColNo)
        AreaAccess.Height = PrintData.Sections(SectionNo).HeadingRows(HeadingRowIndex).Height

        Return AreaAccess

    End Function

    ''' <summary>
    ''' Full-width box just below the given area, as tall as the measured bottom text.
    ''' </summary>
    Private Function AdditionalFooterBox(ByVal Location As clLocation) As clLocation

        Return New clLocation With {.Left = CInt(PageBounds.Left),
                                    .Top = Location.Top + Location.Height,
                                    .Width = CInt(PageBounds.Width),
                                    .Height = AdditionalFooterHeight}

    End Function

    ''' <summary>
    ''' Left part of the footer line at the page bottom, as wide as the page footer text.
    ''' </summary>
    Private Function PageFooterBox() As clLocation

        Return New clLocation With {.Left = CInt(PageBounds.Left),
                                        .Top = CInt(PageBounds.Bottom - PageFooterHeight),
                                        .Width = StartXOffset,
                                        .Height = PageFooterHeight
                                        }
    End Function

    ''' <summary>
    ''' Rest of the footer line to the right of the page footer text.
    ''' </summary>
    Private Function PageFooterBox1() As clLocation

        Return New clLocation With {.Left = CInt(PageBounds.Left + StartXOffset),
                                    .Top = CInt(PageBounds.Bottom - PageFooterHeight),
                                    .Width = CInt(PageBounds.Width - StartXOffset),
                                    .Height = PageFooterHeight
                                    }
    End Function

    ''' <summary>
    ''' Column 0 starts at the page's left edge; column n starts after the first column and n-1
    ''' regular columns. For example, with widths of 180, column 3 starts at left + 180 + 2 * 180.
    ''' </summary>
    Private Function GetLeftOfCell(ByVal col As Integer) As Integer

        If col = 0 Then
            Return CInt(PageBounds.Left)
        End If

        Return CInt(PageBounds.Left + FirstColumnWidth + ((col - 1) * IndividualColumnWidth))

    End Function

    ''' <summary>
    ''' Only column 0 has its own width; every other column shares one width.
    ''' </summary>
    Private Function GetLastColumnWidth(ByVal LeftCellNo As Integer) As Integer

        Select Case LeftCellNo
            Case 0
                Return FirstColumnWidth
            Case Else
                Return CInt(IndividualColumnWidth)
        End Select

    End Function

    ''' <summary>
    ''' Top of the body area below the page top: the 70-unit title, plus the page headings, plus the
    ''' section headings on section page 1 only.
    ''' </summary>
    Private Function TopOfRow() As Integer
        Select Case SectionPageNo
            Case 1
                Return 70 + AdditionalHeadingRowHeight + PageHeadingsHeight
            Case Else
                Return 70 + PageHeadingsHeight
        End Select

    End Function

End Class
End Namespace
