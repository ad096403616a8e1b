' Styles a ComponentOne FlexGrid for the display it appears on. ApplyGridStyle sets fonts, colors
' and borders from the module's shared colors, then hands off to FitGridToFont. FitGridToFont
' keeps shrinking the font until the visible columns can be stretched to fill the grid width, or
' until the font drops below 9 points. ScaleForScreen turns font heights into row heights, and
' ShrinkFont and ApplyFontStyle always build new Font objects instead of changing existing ones.
Imports C1.Win.C1FlexGrid

Namespace FontApplier
    Partial Friend Module GridStyler
        ''' <summary>
        ''' Parsed from HTML-style color strings in the string table and shared by every call in the
        ''' module.
        ''' </summary>
        Public CellBackColor As Color = ColorTranslator.FromHtml(StringTable.StringTable.GetMessageText(35762))
        Public SecondaryColor As Color = ColorTranslator.FromHtml(StringTable.StringTable.GetMessageText(35780))
        Public BorderColor As Color = ColorTranslator.FromHtml(StringTable.StringTable.GetMessageText(35798))
        Public HighlightColor As Color = ColorTranslator.FromHtml(StringTable.StringTable.GetMessageText(35816))

        ''' <summary>
        ''' The factor depends on the working-area width: under 1024 gives 1, under 1280 gives 1.02,
        ''' under 1600 gives 1.05, and anything wider gives 2.
        ''' </summary>
        Private Function ScaleForScreen(ByVal owner As Form, ByVal value As Integer) As Single
            Dim rect As Rectangle
            Dim factor As Single
            factor = 2.5
            rect = My.Computer.Screen.WorkingArea
            If rect.Width < 1024 Then
                factor = 1
            Else
                rect = My.Computer.Screen.WorkingArea
                If rect.Width >= 1280 Then
                    rect = My.Computer.Screen.WorkingArea
                    If rect.Width >= 1600 Then
                        factor = 2
                    Else
                        factor = 1.05
                    End If
                Else
                    factor = 1.02
                End If
            End If
            ' A supplied form's width replaces the screen-based factor. For example, a 1366-pixel
            ' working area gives 1.05, but an owner 1100 wide resets it to 1.02, so a value of 20
            ' returns 20.4.
            If owner IsNot Nothing Then
                If owner.Width < 1024 Then
                    factor = 1
                ElseIf owner.Width >= 1200 Then
                    If owner.Width >= 1600 Then
                        factor = 2
                    Else
                        factor = 1.5
                    End If
                Else
                    factor = 1.02
                End If
            End If
            Return factor * value
        End Function

        Public Sub ApplyGridStyle(ByVal owner As Form, ByVal grid As C1FlexGrid, ByVal gridFont As Font, ByVal fontSize As Single)
            Dim smallFont As Font
            Dim i As Integer
            ' The grid starts at 95% of gridFont with regular weight, and FitGridToFont later
            ' replaces it again.
            smallFont = ShrinkFont(gridFont)
            With grid
                .Font = smallFont
                ' Redraw stays off while styles change, so the grid is not repainted after each
                ' assignment.
                .Redraw = False
                .Rows.DefaultSize = CInt(ScaleForScreen(owner, .Font.Height))
                .Styles.Fixed.Font = ApplyFontStyle(.Styles.Normal.Font, FontStyle.Bold)
                .Styles.Fixed.BackColor = BorderColor
                .Styles.Frozen.BackColor = .Styles.Normal.BackColor
                .Styles.Normal.Border.Width = 0
                .Styles.Frozen.Border.Width = 0
                .Styles.Frozen.Font = .Font
                .Tree.LineStyle = Drawing2D.DashStyle.Solid
                .Tree.LineColor = Nothing
                .Styles.EmptyArea.BackColor = .Styles.Normal.BackColor
                .Styles.EmptyArea.Border.Width = 0
                .BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                .Styles.Normal.Border.Width = 1
                .Styles.Alternate.Border.Width = 1
                .Styles.Normal.Border.Width = 1
                .Styles.Alternate.Border.Width = 1
                .Styles.Fixed.Border.Color = BorderColor
                .Styles.Frozen.Border.Color = BorderColor
                ' Six named styles, made from the table string with suffixes 0 through 5, get the
                ' cell background, the normal text color and a bold copy of the grid font.
                For i = 0 To 5
                    .Styles(StringTable.StringTable.GetMessageText(35848) & i.ToString).BackColor = CellBackColor
                    .Styles(StringTable.StringTable.GetMessageText(35848) & i.ToString).ForeColor = .Styles.Normal.ForeColor
                    .Styles(StringTable.StringTable.GetMessageText(35848) & i.ToString).Font = ApplyFontStyle(.Font, FontStyle.Bold)
                Next
                .AutoSizeCols()
                .Redraw = True
                ' This runs last because it resets the visual style, font, row heights and column
                ' widths set above.
                FitGridToFont(owner, grid, fontSize)
            End With
        End Sub

        Public Function ShrinkFont(ByVal baseFont As Font) As Font
            Dim newSize As Single
            Dim newFont As Font
            ' For example, a 10-point font becomes 9.5 points. Bold or italic is dropped because
            ' the result is rebuilt as Regular.
            newSize = baseFont.Size * 0.95
            newFont = New Font(baseFont.FontFamily, newSize)
            Return ApplyFontStyle(newFont, FontStyle.Regular)
        End Function

        ''' <summary>
        ''' fontSize is ByRef, so the caller sees it cut by 5% for every retry pass.
        ''' </summary>
        Public Sub FitGridToFont(ByVal owner As Form, ByRef grid As C1FlexGrid, ByRef fontSize As Single)
            Dim minHeight As Single
            Dim sizedFont As Font
            Dim rowHeight As Single
            Dim smallFont As Font
            Dim widths As List(Of Single)
            Dim totalWidth As Single
            Dim colWidth As Single
            Dim newWidth As Single
            Dim col, row, prevCol As Integer
            Dim boldFonts As New List(Of Font)
            grid.VisualStyle = VisualStyle.Custom
            grid.ResetVisualStyle()
            ' minHeight is the scaled height of a font at the requested size and acts as the floor
            ' for every row height set below.
            Using heightFont As New Font(grid.Font.FontFamily, fontSize)
                minHeight = ScaleForScreen(owner, heightFont.Height)
            End Using
            sizedFont = New Font(grid.Font.FontFamily, fontSize)
            grid.Font = ApplyFontStyle(sizedFont, FontStyle.Regular)
            rowHeight = minHeight
' Each pass shrinks the current grid font by another 5%, until a pass fits or the font is below 9
' points.
FitAgain:
            If grid.Font.SizeInPoints >= 9 Then
                With grid
                    .Redraw = False
                    smallFont = ShrinkFont(.Font)
                    .Font = smallFont
                    .Rows.DefaultSize = CInt(ScaleForScreen(owner, smallFont.Height))
                    .Rows.DefaultSize = CInt(Math.Max(minHeight, .Rows.DefaultSize))
                    rowHeight = .Rows.DefaultSize
                    rowHeight = Math.Max(minHeight, rowHeight)
                    .Font = smallFont
                    .Styles.Frozen.Font = .Font
                    .Styles.Fixed.Font = New Font(.Font, FontStyle.Bold)
                    .Styles(StringTable.StringTable.GetMessageText(35868)).Font = New Font(.Font, FontStyle.Bold)
                    .Styles(StringTable.StringTable.GetMessageText(35890)).Font = New Font(.Font, FontStyle.Bold)
                    ' Bold fonts from the previous pass are disposed only after the styles hold
                    ' their replacements. The new bold fonts are then tracked for the next pass.
                    For Each oldFont As Font In boldFonts
                        oldFont.Dispose()
                    Next
                    boldFonts.Clear()
                    boldFonts.Add(.Styles.Fixed.Font)
                    boldFonts.Add(.Styles(StringTable.StringTable.GetMessageText(35868)).Font)
                    boldFonts.Add(.Styles(StringTable.StringTable.GetMessageText(35890)).Font)
                    .AutoSizeCols()
                    .AutoSizeRows()
                    ' Pending window messages are processed before column widths are read back
                    ' after autosizing.
                    Application.DoEvents()
                    widths = New List(Of Single)
                    totalWidth = 0
                    ' widths is indexed by column number, with 0 for hidden columns, and
                    ' totalWidth also counts visible fixed columns.
                    For col = 0 To .Cols.Count - 1
                        If .Cols(col).Visible Then
                            colWidth = .Cols(col).WidthDisplay
                            widths.Add(colWidth)
                            totalWidth += colWidth
                        Else
                            widths.Add(0)
                        End If
                    Next
                    For row = 0 To .Rows.Count - 1
                        If .Rows(row).Visible Then
                            .Rows(row).HeightDisplay = CInt(rowHeight)
                        End If
                    Next
                    For col = .Cols.Fixed To .Cols.Count - 1
                        If .Cols(col).Visible Then
                            ' Each visible scrollable column gets its share of the grid width
                            ' minus 18 pixels. For example, widths of 100 (fixed), 200 and 300 in
                            ' a 918-pixel grid give the 200 column 200/600*900 = 300, so it
                            ' widens.
                            newWidth = widths(col) / totalWidth * (.Width - 18)
                            If newWidth > widths(col) Then
                                .Cols(col).Width = CInt(newWidth)
                            Else
                                For prevCol = .Cols.Fixed To col - 1
                                    .Cols(prevCol).Width = CInt(widths(prevCol))
                                Next
                                fontSize = fontSize * 0.95
                                GoTo FitAgain
                            End If
                        End If
                    Next
                    .Redraw = True
                End With
            Else
                ' Below 9 points nothing shrinks. Visible rows get rowHeight, which here equals
                ' minHeight, and drawing resumes.
                With grid
                    For row = 0 To .Rows.Count - 1
                        If .Rows(row).Visible Then
                            .Rows(row).HeightDisplay = CInt(rowHeight)
                        End If
                    Next
                    .Redraw = True
                End With
            End If
        End Sub

        Friend Function ApplyFontStyle(ByVal font As Object, ByVal style As FontStyle) As Font
            ' The argument must be a Font at runtime for DirectCast to succeed. The given font is
            ' untouched, and a restyled copy is returned.
            Return New Font(DirectCast(font, Font), style)
        End Function
    End Module
End Namespace
