' Prints a C1FlexGrid onto the pages of a PrintDocument, splitting wide grids into column areas
' that are printed one after another, each over as many pages as its rows need. RenderPage is the
' entry point for each page: GetBoundaries measures every column and row once and builds the
' areas, DrawHeader draws the optional page number, the optional title and the column header band,
' and DrawRows fills the rest of the page. State kept between calls (current row, current area in
' m_Col, page counter, vertical cursor) is what lets successive RenderPage calls resume where the
' last page stopped.
Imports C1.Win.C1FlexGrid

Namespace GridPrinting
Friend Class GridPrinter2

    Private flx As C1.Win.C1FlexGrid.C1FlexGrid
    Private PrintDoc As System.Drawing.Printing.PrintDocument
    Private PrnRowBandHeader As Boolean
    Private PrnColBandHeader As Boolean
    Private m_PrnText As String, m_PrnFont As Font, m_PrnColor As Color
    Private PrnAutoHeight As Boolean
    ''' <summary>
    ''' m_CurrentRow and m_Col together mark the resume point: the next row to print within the
    ''' column area at index m_Col.
    ''' </summary>
    Private m_CurrentRow As Integer, m_CurrentPage As Integer
    Private m_MarginLeft As Integer
    Private m_MarginRight As Integer
    Private m_MarginBottom As Integer
    Private m_MarginTop As Integer
    ''' <summary>
    ''' Page size and margins come from DefaultPageSettings, in hundredths of an inch; they are read
    ''' once in the constructor, so later changes to the settings are not seen.
    ''' </summary>
    Private m_PageHeight As Integer
    Private m_PageWidth As Integer

    ''' <summary>
    ''' Vertical drawing cursor; DrawHeader resets it to the top margin on every page and DrawRows
    ''' advances it row by row.
    ''' </summary>
    Private m_YPos As Single
    Private m_HeaderHeight As Single
    ''' <summary>
    ''' Filled in GetBoundaries with one height per row for each column in turn, so index r reads
    ''' the entry added while measuring column 0.
    ''' </summary>
    Private m_RowsHeights As List(Of Single)
    Private m_ColsWidths As List(Of Single)
    Private m_TotalWidth As Single
    ''' <summary>
    ''' Each entry is {first column, one past last column} for one printable area; m_AreaWidths
    ''' holds the matching summed width of its visible columns.
    ''' </summary>
    Private m_Areas As List(Of Integer())
    Private m_AreaWidths As List(Of Single)
    ''' <summary>
    ''' Index into m_Areas of the area being printed.
    ''' </summary>
    Private m_Col As Integer

    ''' <summary>
    ''' Stores the grid, document and print options, and fixes page size and margins from the
    ''' document's default settings.
    ''' </summary>
    Public Sub New(ByVal flx As C1.Win.C1FlexGrid.C1FlexGrid, ByVal PrintDoc As System.Drawing.Printing.PrintDocument, _
        ByVal PrintRowBandHeader As Boolean, _
        ByVal PrintColBandHeader As Boolean, _
        ByVal PrText As String, ByVal PrFont As Font, ByVal PrFontColor As Color, _
        ByVal PrintAutoHeight As Boolean)
        ' Inicializamos los valores
        Me.flx = flx : Me.PrintDoc = PrintDoc
        Me.PrnRowBandHeader = PrintRowBandHeader
        Me.PrnColBandHeader = PrintColBandHeader
        Me.m_PrnText = PrText : Me.m_PrnFont = PrFont : Me.m_PrnColor = PrFontColor
        Me.PrnAutoHeight = PrintAutoHeight
        m_CurrentPage = 0
        Me.m_RowsHeights = New List(Of Single)
        Me.m_ColsWidths = New List(Of Single)
        Me.m_Areas = New List(Of Integer())
        Me.m_AreaWidths = New List(Of Single)
        '' Tamaño de la página
        If Me.PrintDoc.DefaultPageSettings.Landscape Then
            ' PaperSize is given in portrait orientation, so width and height are swapped for
            ' landscape.
            Me.m_PageHeight = Me.PrintDoc.DefaultPageSettings.PaperSize.Width
            Me.m_PageWidth = Me.PrintDoc.DefaultPageSettings.PaperSize.Height
        Else
            Me.m_PageWidth = Me.PrintDoc.DefaultPageSettings.PaperSize.Width
            Me.m_PageHeight = Me.PrintDoc.DefaultPageSettings.PaperSize.Height
        End If
        '' Margenes
        Me.m_MarginLeft = Me.PrintDoc.DefaultPageSettings.Margins.Left
        Me.m_MarginTop = Me.PrintDoc.DefaultPageSettings.Margins.Top
        Me.m_MarginRight = Me.PrintDoc.DefaultPageSettings.Margins.Right
        Me.m_MarginBottom = Me.PrintDoc.DefaultPageSettings.Margins.Bottom
        m_CurrentRow = 0
    End Sub

    Private Sub GetBoundaries(ByVal g As Graphics)
        ' Averigua el número de páginas que ocupará el documento
        Dim fntp As System.Drawing.Font
        Dim eWidth As Single
        Dim c As Integer, oc As Integer, yc As Integer
        Dim Width As Single, pageArea As Single
        Dim r As Integer, x As Integer, lastCol As Integer, lastRow As Integer
        Dim sz As SizeF

        ' Los límites solo se calculan una vez por documento
        If Me.m_Areas.Count <> 0 Then Exit Sub

        ' GetBoundaries returns at once when m_Areas is already filled, so measurements are taken
        ' once per instance and reused by every later page and print run.
        sz = Nothing
        Me.m_TotalWidth = 0

        ' Obtenemos la anchura de las columnas y la altura de las filas
        lastCol = flx.Cols.Count - 1
        ' A column's width is the widest of its caption and all its cell texts, including hidden
        ' rows; every column, hidden or not, gets an entry so m_ColsWidths stays indexed by column
        ' number.
        For x = 0 To lastCol
            ' La anchura de partida es la de la cabecera de la columna
            fntp = flx.Styles.Fixed.Font
            If fntp Is Nothing Then fntp = flx.Styles.Normal.Font
            sz = g.MeasureString(flx.Cols(x).Caption, fntp)
            eWidth = sz.Width
            Me.m_HeaderHeight = sz.Height
            lastRow = flx.Rows.Count - 1
            For r = 0 To lastRow
                ' Cogemos el tamaño de la letra de la fila
                fntp = flx.Rows(r).StyleDisplay.Font
                If fntp Is Nothing Then fntp = flx.Styles.Normal.Font
                ' Row height is measured from a fixed message-table string in the row's font
                ' rather than from the cell text.
                sz = g.MeasureString(CStr(StringTable.StringTable.GetMessageText(527708)), fntp)
                Me.m_RowsHeights.Add(sz.Height)
                ' The cell text is read through CallByName, using a property whose name comes from
                ' the message table, then converted with ToString.
                sz = g.MeasureString(CallByName(flx.Rows(r)(x), CStr(StringTable.StringTable.GetMessageText(527728)), CallType.Get).ToString(), fntp)
                If Not (sz.Width <= eWidth) Then
                    eWidth = sz.Width
                End If
            Next
            ' Calculamos la anchura total de las columnas visibles
            If flx.Cols(x).Visible Then
                ' Only visible columns count towards the total width that decides whether the grid
                ' fits on one page.
                Me.m_TotalWidth = Me.m_TotalWidth + eWidth
            End If
            Me.m_ColsWidths.Add(eWidth)
        Next

        '' Cálculo de los límites del documento (columnas que caben en cada página)
        oc = 0
        ' oc starts at the first visible column so leading hidden columns are left out of the
        ' first area.
        Dim c_count As Integer = flx.Cols.Count - 1
        ' Primera columna visible
        For c = 0 To c_count
            If flx.Cols(c).Visible Then
                oc = c
                Exit For
            End If
        Next
        ' Detrás de la última columna visible
        yc = flx.Cols.Count
        ' yc ends one past the last visible column; if no column is visible, oc stays 0 and yc
        ' stays Cols.Count.
        For c = flx.Cols.Count - 1 To 0 Step -1
            If flx.Cols(c).Visible Then
                yc = c + 1
                Exit For
            End If
        Next

        Width = Me.m_TotalWidth
        ' Printable width between the side margins; for example 850 wide with margins of 100 gives
        ' 650.
        pageArea = (m_PageWidth - m_MarginLeft - m_MarginRight) ' Todo el area disponible (sin margenes)

        ' When all visible columns fit, a single area {oc, yc} with the full total width is added
        ' below.
        If Not (Me.m_TotalWidth <= pageArea) Then
            ' No cabe en una página: repartimos las columnas en áreas
            Width = 0
            c_count = flx.Cols.Count - 1
            For c = 0 To c_count
                If flx.Cols(c).Visible Then
                    Width = Width + Me.m_ColsWidths(c)
                    ' A new area starts when adding column c would exceed the page width. With
                    ' widths 300, 300 and 200 and 650 available, column 2 brings the total to 800,
                    ' so area {0, 2} with width 600 is closed and column 2 starts the next area.
                    ' The c <> oc test keeps a first column wider than the page from producing an
                    ' empty area.
                    If Width > pageArea AndAlso c <> oc Then
                        Width = Width - Me.m_ColsWidths(c)
                        Me.m_Areas.Add(New Integer() {oc, yc})
                        Me.m_AreaWidths.Add(Width)
                        oc = c
                        Width = Me.m_ColsWidths(c)
                    End If
                End If
                ' yc trails the loop, so when an area closes it ends just before the column that
                ' did not fit.
                yc = c + 1
            Next
        End If

        ' The last area, or the only one when everything fits, is added after the loop with the
        ' width gathered so far.
        Me.m_Areas.Add(New Integer() {oc, yc})
        Me.m_AreaWidths.Add(Width)
        Me.m_Col = 0
    End Sub

    ''' <summary>
    ''' Draws the top of every page and leaves m_YPos just below the column header band.
    ''' </summary>
    Private Sub DrawHeader(ByVal g As Graphics)
        ' Al principio de TODAS las páginas
        Dim xText As Single
        Dim fntP As Font, ForeP As System.Drawing.Color, BackP As System.Drawing.Color
        Dim ForeB As SolidBrush, BackB As SolidBrush, PenB As Pen
        Dim rt As RectangleF, sf As StringFormat
        Dim rText As RectangleF
        Dim xString As String, sfPage As StringFormat, fntPage As Font, rPage As RectangleF
        Dim sfText As StringFormat
        Dim Area() As Integer
        Dim colAlign As TextAlignEnum
        Dim colWidth As Single
        Dim sz As SizeF

        Me.m_YPos = Me.m_MarginTop

        ' The page counter only increases, and the right-aligned page number is only printed, when
        ' PrnAutoHeight is set.
        If Me.PrnAutoHeight Then
            ' Número de página
            m_CurrentPage = m_CurrentPage + 1
            xString = "Página " & m_CurrentPage.ToString()
            sfPage = New StringFormat
            sfPage.Trimming = StringTrimming.Word
            sfPage.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.LineLimit Or StringFormatFlags.NoClip
            sfPage.Alignment = StringAlignment.Far
            fntPage = New Font(CStr(StringTable.StringTable.GetMessageText(457846)), 8.0F, FontStyle.Regular, GraphicsUnit.Point)
            sz = g.MeasureString(xString, fntPage)
            rPage = New RectangleF(Me.m_MarginLeft, Me.m_YPos, m_PageWidth - m_MarginRight - m_MarginLeft, sz.Height)
            g.DrawString(xString, fntPage, Brushes.Black, rPage, sfPage)
            sz = g.MeasureString(xString, fntPage)
            fntPage.Dispose()
            Me.m_YPos = Me.m_YPos + sz.Height
        End If

        If Me.PrnColBandHeader Then
            ' El texto de cabecera
            sfText = New StringFormat
            sfText.Trimming = StringTrimming.Word
            sfText.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.LineLimit Or StringFormatFlags.NoClip
            ' The title is centred when areas are centred on the page, otherwise left-aligned.
            If Me.PrnRowBandHeader Then
                sfText.Alignment = StringAlignment.Center
            Else
                sfText.Alignment = StringAlignment.Near
            End If
            sz = g.MeasureString(Me.m_PrnText, Me.m_PrnFont)
            rt = New RectangleF(Me.m_MarginLeft, Me.m_YPos, m_PageWidth - m_MarginRight - m_MarginLeft, sz.Height)
            Using textBrush As New SolidBrush(Me.m_PrnColor)
                g.DrawString(Me.m_PrnText, Me.m_PrnFont, textBrush, rt, sfText)
            End Using
            sz = g.MeasureString(Me.m_PrnText, Me.m_PrnFont)
            Me.m_YPos = Me.m_YPos + sz.Height
        End If

        xText = Me.m_MarginLeft
        ' With PrnRowBandHeader the area is centred: with 650 available and an area 450 wide, the
        ' offset is (650 - 450) / 2 = 100, so drawing starts at 200.
        If Me.PrnRowBandHeader Then
            ' Centramos el área en la página
            xText = xText + (m_PageWidth - m_MarginRight - m_MarginLeft - m_AreaWidths.Item(Me.m_Col)) / 2
        End If

        ' Preparamos los objetos gráficos con los colores y el tipo de letra y borde
        ' La letra
        ForeP = flx.Styles.Fixed.ForeColor
        If ForeP.IsEmpty Then ForeP = flx.Styles.Normal.ForeColor
        ForeB = New SolidBrush(ForeP)
        ' El fondo
        BackP = flx.Styles.Fixed.BackColor
        If BackP.IsEmpty Then BackP = flx.Styles.Normal.BackColor
        BackB = New SolidBrush(BackP)
        ' El borde
        PenB = New Pen(flx.Styles.Normal.Border.Color, 1)
        fntP = flx.Styles.Fixed.Font
        If fntP Is Nothing Then fntP = flx.Styles.Fixed.Font

        ' Fondo de la banda de cabecera
        rt = New RectangleF(xText, Me.m_YPos, m_AreaWidths.Item(Me.m_Col), m_HeaderHeight)
        ' The header background spans the whole area width, hidden columns excluded.
        g.FillRectangle(BackB, rt)
        sf = New StringFormat
        sf.Trimming = StringTrimming.Word
        sf.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.LineLimit Or StringFormatFlags.NoClip

        ' Las cabeceras de las columnas del área
        Area = m_Areas.Item(Me.m_Col)
        ' Hidden columns inside the area range are skipped, so they take no horizontal space.
        For c As Integer = Area(0) To Area(1) - 1
            If flx.Cols(c).Visible Then
                colWidth = m_ColsWidths.Item(c)
                colAlign = flx.Styles.Fixed.TextAlign
                ' Alignment is chosen by testing whether the name of the fixed style's TextAlign
                ' value contains a message-table string; the same style is used for every header
                ' cell.
                If colAlign.ToString().Contains(CStr(StringTable.StringTable.GetMessageText(527772))) Then
                    sf.Alignment = StringAlignment.Far
                Else
                    colAlign = flx.Styles.Fixed.TextAlign
                    If colAlign.ToString().Contains(CStr(StringTable.StringTable.GetMessageText(527786))) Then
                        sf.Alignment = StringAlignment.Center
                    Else
                        sf.Alignment = StringAlignment.Near
                    End If
                End If
                rText = New RectangleF(xText, Me.m_YPos, colWidth, m_HeaderHeight)
                g.DrawString(flx.Cols(c).Caption, fntP, ForeB, rText, sf)
                ' Comprobamos si el borde está definido para pintarlo o no
                If flx.Styles.Fixed.Border.Style <> BorderStyleEnum.None Then
                    ' Each header cell is boxed only when the fixed style defines a border.
                    g.DrawRectangle(PenB, xText, Me.m_YPos, colWidth, m_HeaderHeight)
                End If
                xText = xText + colWidth
            End If
        Next

        ' The header height is the caption height measured for the last column in GetBoundaries.
        Me.m_YPos = Me.m_YPos + m_HeaderHeight
        ForeB.Dispose() : BackB.Dispose() : PenB.Dispose()
    End Sub

    ''' <summary>
    ''' Prints rows from m_CurrentRow until the page is full or the area ends, then moves on to the
    ''' next area; True asks for another page.
    ''' </summary>
    Private Function DrawRows(ByVal g As Graphics) As Boolean
        ' Dibujo de las filas (datos); devuelve True si quedan páginas por imprimir
        Dim xText As Single, colWidth As Single
        Dim fntRow As Font, BackRow As Color, BackB As SolidBrush, BackB2 As SolidBrush, ForeRow As Color
        Dim ForeB As SolidBrush
        Dim sf As StringFormat
        Dim PenB As Pen
        Dim tf As RectangleF
        Dim rText As RectangleF
        Dim colAlign As TextAlignEnum
        Dim Area() As Integer

        ' Bordes
        PenB = New Pen(flx.Styles.Normal.Border.Color, 1)
        sf = New StringFormat
        sf.Trimming = StringTrimming.Word
        sf.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.LineLimit

        ' Hidden rows are skipped but still advance m_CurrentRow.
        Do While m_CurrentRow < flx.Rows.Count
            If flx.Rows(m_CurrentRow).Visible Then
                ' La letra
                fntRow = flx.Rows(m_CurrentRow).StyleDisplay.Font
                If fntRow Is Nothing Then fntRow = flx.Styles.Normal.Font
                ForeRow = flx.Rows(m_CurrentRow).StyleDisplay.ForeColor
                If ForeRow.IsEmpty Then ForeRow = flx.Styles.Normal.ForeColor
                ForeB = New SolidBrush(ForeRow)

                ' Fondos
                BackRow = flx.Rows(m_CurrentRow).StyleDisplay.BackColor
                ' With no row-specific back colour, even and odd rows alternate between the Normal
                ' and Alternate styles; a row-specific colour is used for both.
                If BackRow.IsEmpty Then
                    ' Para las filas pares el estilo normal, para las impares el Alternate
                    BackB = New SolidBrush(flx.Styles.Normal.BackColor)
                    BackB2 = New SolidBrush(flx.Styles.Alternate.BackColor)
                Else
                    BackB = New SolidBrush(BackRow)
                    BackB2 = New SolidBrush(BackRow)
                End If

                xText = Me.m_MarginLeft
                If Me.PrnRowBandHeader Then
                    ' Centramos el área en la página
                    xText = xText + (m_PageWidth - m_MarginRight - m_MarginLeft - m_AreaWidths.Item(Me.m_Col)) / 2
                End If

                ' Pintamos primero el fondo de la fila
                tf = New RectangleF(xText, Me.m_YPos, m_AreaWidths.Item(Me.m_Col), m_RowsHeights.Item(m_CurrentRow))
                ' Parity is taken from the grid row index, so hidden rows still shift the
                ' alternation.
                If m_CurrentRow Mod 2 <> 0 Then
                    g.FillRectangle(BackB2, tf)
                Else
                    g.FillRectangle(BackB, tf)
                End If

                ' Ahora las celdas de las columnas del área
                Area = m_Areas.Item(Me.m_Col)
                ' Cell alignment follows each column's own style, tested the same way as in
                ' DrawHeader.
                For c As Integer = Area(0) To Area(1) - 1
                    If flx.Cols(c).Visible Then
                        colAlign = flx.Cols(c).Style.TextAlign
                        If colAlign.ToString().Contains(CStr(StringTable.StringTable.GetMessageText(527772))) Then
                            sf.Alignment = StringAlignment.Far
                        Else
                            colAlign = flx.Cols(c).Style.TextAlign
                            If colAlign.ToString().Contains(CStr(StringTable.StringTable.GetMessageText(527786))) Then
                                sf.Alignment = StringAlignment.Center
                            Else
                                sf.Alignment = StringAlignment.Near
                            End If
                        End If
                        colWidth = m_ColsWidths.Item(c)
                        rText = New RectangleF(xText, Me.m_YPos, colWidth, m_RowsHeights.Item(m_CurrentRow))
                        ' Cell text is read with the same CallByName property access used when
                        ' measuring widths, so printed text matches what was measured.
                        g.DrawString(CallByName(flx.Rows(m_CurrentRow)(c), CStr(StringTable.StringTable.GetMessageText(527728)), CallType.Get).ToString(), fntRow, ForeB, rText, sf)
                        ' Por último el borde
                        If flx.Styles.Normal.Border.Style <> BorderStyleEnum.None Then
                            g.DrawRectangle(PenB, xText, Me.m_YPos, colWidth, m_RowsHeights.Item(m_CurrentRow))
                        End If
                        xText = xText + colWidth
                    End If
                Next

                ' The row is drawn before the page-end check, so the row that crosses the bottom
                ' margin is printed in full.
                Me.m_YPos = Me.m_YPos + m_RowsHeights.Item(m_CurrentRow)
                ForeB.Dispose() : BackB.Dispose() : BackB2.Dispose()
                ' Fin de página
                If CInt(Me.m_YPos) > m_PageHeight - m_MarginBottom Then
                    ' Advancing before returning makes the next page start at the following row
                    ' instead of repeating this one.
                    m_CurrentRow = m_CurrentRow + 1
                    PenB.Dispose()
                    Return True
                End If
            End If
            m_CurrentRow = m_CurrentRow + 1
        Loop
        PenB.Dispose()

        ' Pasamos a la siguiente área de columnas
        m_CurrentRow = 0
        ' When an area's rows run out, printing restarts at row 0 with the next column area on a
        ' new page.
        Me.m_Col = Me.m_Col + 1
        If Me.m_Col <> Me.m_Areas.Count Then
            Return True
        End If
        ' After the last area, m_Col and the page number are set back to 0 and False ends the document.
        Me.m_Col = 0
        m_CurrentPage = 0
        Return False
    End Function

    ''' <summary>
    ''' Renders one page onto g; True means another page is needed.
    ''' </summary>
    Public Function RenderPage(ByVal g As Graphics) As Boolean
        ' Imprime una página; devuelve True si quedan más páginas
        Try
            ' GetBoundaries needs a Graphics to measure text, which is why it runs here on the
            ' first page instead of in the constructor.
            Me.GetBoundaries(g)
            ' Cabecera
            Me.DrawHeader(g)
            ' Datos (Body)
            Return Me.DrawRows(g)
        Catch ex As Exception
            ' On any error the message is shown and False is returned, so no further pages are
            ' requested.
            WelroDex.MessageBox.modMessageBox.Show(Nothing, "Imprimir : " & ex.Message.ToString(), Application.ProductName & CStr(StringTable.StringTable.GetMessageText(527842)), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' salir bien para que no siga imprimiendo
            Return False
        End Try
    End Function

End Class
End Namespace
