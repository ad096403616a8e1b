' Stand-in for the file and print parts of the C1.Win.C1FlexGrid grid library that the program compiles
' against: saving and loading the cells as delimited text, as an .xlsx workbook (written and read with
' System.IO.Compression) and as XML, and printing through a PrintDocument that draws the cells page by page.
Imports System.Drawing.Printing
Imports System.IO
Imports System.IO.Compression
Imports System.Xml

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGridBase

        Private _printer As GridPrinter

        ' Separators for FileFormatEnum.TextCustom; empty: the first of tab, ";", "|" or "," found in the file.
        Public Property ClipSeparators As String = ""

        ' --- delimited text ---

        Private Function ExportRows(flags As FileFlags) As List(Of Integer)
            Dim list As New List(Of Integer)
            For r As Integer = If((flags And FileFlags.IncludeFixedCells) <> 0, 0, _rows.Fixed) To _rows.Count - 1
                If (flags And FileFlags.VisibleOnly) <> 0 AndAlso Not _rows(r).Visible Then Continue For
                If (flags And FileFlags.SelectedRowsOnly) <> 0 AndAlso Not (_rows(r).Selected OrElse Selection.ContainsRow(r)) Then Continue For
                list.Add(r)
            Next
            Return list
        End Function

        Private Function ExportCols(flags As FileFlags) As List(Of Integer)
            Dim list As New List(Of Integer)
            For c As Integer = If((flags And FileFlags.IncludeFixedCells) <> 0, 0, _cols.Fixed) To _cols.Count - 1
                If (flags And FileFlags.VisibleOnly) <> 0 AndAlso Not _cols(c)._visible Then Continue For
                list.Add(c)
            Next
            Return list
        End Function

        Private Function ExportValue(r As Integer, c As Integer, flags As FileFlags) As Object
            If (flags And FileFlags.AsDisplayed) <> 0 OrElse r < _rows.Fixed Then Return GetDataDisplay(r, c)
            Dim v As Object = GetData(r, c)
            Return If(TypeOf v Is DBNull, Nothing, v)
        End Function

        Public Sub SaveGrid(fileName As String, format As FileFormatEnum)
            SaveGrid(fileName, format, FileFlags.None, System.Text.Encoding.UTF8)
        End Sub

        Public Sub SaveGrid(fileName As String, format As FileFormatEnum, flags As FileFlags)
            SaveGrid(fileName, format, flags, System.Text.Encoding.UTF8)
        End Sub

        Public Sub SaveGrid(fileName As String, format As FileFormatEnum, flags As FileFlags, encoding As System.Text.Encoding)
            Select Case format
                Case FileFormatEnum.Excel
                    SaveExcel(fileName, "Sheet1", flags)
                    Return
                Case FileFormatEnum.Xml
                    WriteXml(fileName)
                    Return
            End Select
            Dim sep As String = If(format = FileFormatEnum.TextComma, ",", If(format = FileFormatEnum.TextCustom AndAlso ClipSeparators <> "", ClipSeparators.Substring(0, 1), vbTab))
            Using w As New StreamWriter(fileName, False, encoding)
                Dim cols As List(Of Integer) = ExportCols(flags)
                For Each r As Integer In ExportRows(flags)
                    Dim parts As New List(Of String)
                    For Each c As Integer In cols
                        Dim v As Object = ExportValue(r, c, flags)
                        Dim s As String = If(v Is Nothing, "", v.ToString())
                        If s.Contains(sep) OrElse s.Contains("""") OrElse s.Contains(vbLf) OrElse s.Contains(vbCr) Then
                            s = """" & s.Replace("""", """""") & """"
                        End If
                        parts.Add(s)
                    Next
                    w.WriteLine(String.Join(sep, parts))
                Next
            End Using
        End Sub

        Public Sub LoadGrid(fileName As String, format As FileFormatEnum)
            LoadGrid(fileName, format, FileFlags.None, System.Text.Encoding.UTF8)
        End Sub

        Public Sub LoadGrid(fileName As String, format As FileFormatEnum, flags As FileFlags)
            LoadGrid(fileName, format, flags, System.Text.Encoding.UTF8)
        End Sub

        ' Fills the grid from row 0, column 0 with the file's values (as text), sizing it to the file.
        Public Sub LoadGrid(fileName As String, format As FileFormatEnum, flags As FileFlags, encoding As System.Text.Encoding)
            Select Case format
                Case FileFormatEnum.Excel
                    LoadExcel(fileName, "", flags)
                    Return
                Case FileFormatEnum.Xml
                    ReadXml(fileName)
                    Return
            End Select
            Dim text As String = File.ReadAllText(fileName, encoding)
            Dim sep As Char
            If format = FileFormatEnum.TextComma Then
                sep = ","c
            ElseIf format = FileFormatEnum.TextTab Then
                sep = ControlChars.Tab
            ElseIf ClipSeparators <> "" Then
                ' Only the first character is used, as the field separator, and rows always end at
                ' CR or LF. In the library, ClipSeparators holds both a column separator and a row
                ' separator.
                sep = ClipSeparators(0)
            Else
                Dim firstLine As String = text.Split({vbCr, vbLf}, StringSplitOptions.None)(0)
                sep = ControlChars.Tab
                For Each ch As Char In ";|,"
                    If firstLine.IndexOf(ControlChars.Tab) < 0 AndAlso firstLine.IndexOf(ch) >= 0 Then sep = ch : Exit For
                Next
            End If
            ' The flags are ignored when loading text, so the file's first line always lands in
            ' row 0, a fixed row. In the library, leaving out FileFlags.IncludeFixedCells loads
            ' the file into the scrollable cells instead.
            FillFromTable(ParseDelimited(text, sep))
        End Sub

        Friend Shared Function ParseDelimited(text As String, sep As Char) As List(Of List(Of String))
            Dim rows As New List(Of List(Of String))
            Dim row As New List(Of String)
            Dim field As New System.Text.StringBuilder()
            Dim quoted As Boolean = False
            Dim i As Integer = 0
            Do While i < text.Length
                Dim ch As Char = text(i)
                If quoted Then
                    If ch = """"c Then
                        If i + 1 < text.Length AndAlso text(i + 1) = """"c Then
                            field.Append(""""c) : i += 1
                        Else
                            quoted = False
                        End If
                    Else
                        field.Append(ch)
                    End If
                ElseIf ch = """"c AndAlso field.Length = 0 Then
                    quoted = True
                ElseIf ch = sep Then
                    row.Add(field.ToString()) : field.Clear()
                ElseIf ch = ControlChars.Cr OrElse ch = ControlChars.Lf Then
                    If ch = ControlChars.Cr AndAlso i + 1 < text.Length AndAlso text(i + 1) = ControlChars.Lf Then i += 1
                    row.Add(field.ToString()) : field.Clear()
                    rows.Add(row) : row = New List(Of String)
                Else
                    field.Append(ch)
                End If
                i += 1
            Loop
            If field.Length > 0 OrElse row.Count > 0 Then
                row.Add(field.ToString())
                rows.Add(row)
            End If
            Return rows
        End Function

        Private Sub FillFromTable(table As List(Of List(Of Object)))
            DataSource = Nothing
            Dim ncols As Integer = If(table.Count = 0, 0, table.Max(Function(r) r.Count))
            _rows.Count = Math.Max(table.Count, _rows.Fixed)
            _cols.Count = Math.Max(ncols, _cols.Fixed)
            Clear(ClearFlags.Content)
            For r As Integer = 0 To table.Count - 1
                For c As Integer = 0 To table(r).Count - 1
                    _rows(r).Cell(_cols(c), True).Data = table(r)(c)
                Next
            Next
            CountChanged()
        End Sub

        Private Sub FillFromTable(table As List(Of List(Of String)))
            FillFromTable(table.Select(Function(r) r.Cast(Of Object)().ToList()).ToList())
        End Sub

        ' --- xlsx ---

        Public Sub SaveExcel(fileName As String)
            SaveExcel(fileName, "Sheet1", FileFlags.None)
        End Sub

        Public Sub SaveExcel(fileName As String, flags As FileFlags)
            SaveExcel(fileName, "Sheet1", flags)
        End Sub

        Public Sub SaveExcel(fileName As String, sheetName As String, flags As FileFlags)
            Dim cells As New List(Of List(Of Object))
            Dim cols As List(Of Integer) = ExportCols(flags)
            For Each r As Integer In ExportRows(flags)
                cells.Add(cols.Select(Function(c) ExportValue(r, c, flags)).ToList())
            Next
            ' Only cell values are written, with no column widths, cell styles or formats. The
            ' library's SaveExcel carries the grid's formatting into the workbook as well.
            XlsxFile.Write(fileName, If(String.IsNullOrEmpty(sheetName), "Sheet1", sheetName), cells)
        End Sub

        Public Sub LoadExcel(fileName As String)
            LoadExcel(fileName, "", FileFlags.None)
        End Sub

        Public Sub LoadExcel(fileName As String, flags As FileFlags)
            LoadExcel(fileName, "", flags)
        End Sub

        Public Sub LoadExcel(fileName As String, sheetName As String, flags As FileFlags)
            ' The flags are ignored, so the sheet's first row always goes to grid row 0, whether
            ' or not IncludeFixedCells is set, unlike the library.
            FillFromTable(XlsxFile.Read(fileName, sheetName))
        End Sub

        ' --- XML (the grid's own layout: sizes, columns, rows, cell values with their types) ---

        Public Sub WriteXml(fileName As String)
            Dim settings As New XmlWriterSettings() With {.Indent = True}
            Using w As XmlWriter = XmlWriter.Create(fileName, settings)
                w.WriteStartElement("Grid")
                w.WriteAttributeString("Rows", _rows.Count.ToString())
                w.WriteAttributeString("Cols", _cols.Count.ToString())
                w.WriteAttributeString("FixedRows", _rows.Fixed.ToString())
                w.WriteAttributeString("FixedCols", _cols.Fixed.ToString())
                For c As Integer = 0 To _cols.Count - 1
                    Dim col As Column = _cols(c)
                    w.WriteStartElement("Column")
                    w.WriteAttributeString("Index", c.ToString())
                    w.WriteAttributeString("Name", col.Name)
                    w.WriteAttributeString("Width", col.Width.ToString())
                    w.WriteAttributeString("Visible", col._visible.ToString())
                    If col.DataType IsNot Nothing Then w.WriteAttributeString("DataType", col.DataType.FullName)
                    If col.Format IsNot Nothing Then w.WriteAttributeString("Format", col.Format)
                    w.WriteEndElement()
                Next
                For r As Integer = 0 To _rows.Count - 1
                    Dim row As Row = _rows(r)
                    w.WriteStartElement("Row")
                    w.WriteAttributeString("Index", r.ToString())
                    w.WriteAttributeString("Height", row.Height.ToString())
                    w.WriteAttributeString("Visible", row._visible.ToString())
                    If row._isNode Then w.WriteAttributeString("Level", row._level.ToString())
                    For c As Integer = 0 To _cols.Count - 1
                        Dim v As Object = GetData(r, c)
                        If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
                        w.WriteStartElement("Cell")
                        w.WriteAttributeString("Col", c.ToString())
                        w.WriteAttributeString("Type", v.GetType().FullName)
                        w.WriteString(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End Using
        End Sub

        Public Sub ReadXml(fileName As String)
            Dim doc As New XmlDocument()
            doc.Load(fileName)
            Dim root As XmlElement = doc.DocumentElement
            DataSource = Nothing
            _rows.Count = 0
            _cols.Count = 0
            _cols.Count = CInt(root.GetAttribute("Cols"))
            _rows.Count = CInt(root.GetAttribute("Rows"))
            _cols.Fixed = CInt(root.GetAttribute("FixedCols"))
            _rows.Fixed = CInt(root.GetAttribute("FixedRows"))
            For Each e As XmlElement In root.SelectNodes("Column")
                Dim col As Column = _cols(CInt(e.GetAttribute("Index")))
                col.Name = e.GetAttribute("Name")
                col._size = CInt(e.GetAttribute("Width"))
                col._visible = CBool(e.GetAttribute("Visible"))
                If e.HasAttribute("DataType") Then col.DataType = Type.GetType(e.GetAttribute("DataType"))
                If e.HasAttribute("Format") Then col.Format = e.GetAttribute("Format")
            Next
            For Each e As XmlElement In root.SelectNodes("Row")
                Dim row As Row = _rows(CInt(e.GetAttribute("Index")))
                row._size = CInt(e.GetAttribute("Height"))
                row._visible = CBool(e.GetAttribute("Visible"))
                If e.HasAttribute("Level") Then row._isNode = True : row._level = CInt(e.GetAttribute("Level"))
                For Each ce As XmlElement In e.SelectNodes("Cell")
                    Dim t As Type = Type.GetType(ce.GetAttribute("Type"))
                    Dim v As Object = ce.InnerText
                    If t IsNot Nothing AndAlso t IsNot GetType(String) Then
                        Try
                            v = Convert.ChangeType(ce.InnerText, t, Globalization.CultureInfo.InvariantCulture)
                        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException
                        End Try
                    End If
                    row.Cell(_cols(CInt(ce.GetAttribute("Col"))), True).Data = v
                Next
            Next
            UpdateNodeVisibility()
            CountChanged()
        End Sub

        ' --- printing ---

        Public ReadOnly Property PrintParameters As GridPrinter
            Get
                If _printer Is Nothing Then _printer = New GridPrinter(Me)
                Return _printer
            End Get
        End Property

        Public Function PrintGrid() As Boolean
            Return PrintGrid(Name, PrintGridFlags.FitToPageWidth Or PrintGridFlags.ShowPrintDialog, "", "")
        End Function

        Public Function PrintGrid(docName As String, flags As PrintGridFlags) As Boolean
            Return PrintGrid(docName, flags, "", "")
        End Function

        ' Prints the grid with a header and footer line, showing the dialogs the flags ask for.
        Public Function PrintGrid(docName As String, flags As PrintGridFlags, header As String, footer As String) As Boolean
            Dim p As GridPrinter = PrintParameters
            p.PrintGridFlags = flags
            p.Header = header
            p.Footer = footer
            p.PrintDocument.DocumentName = docName
            If (flags And PrintGridFlags.ShowPageSetupDialog) <> 0 Then
                Using d As New PageSetupDialog() With {.Document = p.PrintDocument}
                    If d.ShowDialog(Me) <> DialogResult.OK Then Return False
                End Using
            End If
            If (flags And PrintGridFlags.ShowPreviewDialog) <> 0 Then
                Using d As New PrintPreviewDialog() With {.Document = p.PrintDocument}
                    d.ShowDialog(Me)
                End Using
                Return True
            End If
            If (flags And PrintGridFlags.ShowPrintDialog) <> 0 Then
                Using d As New PrintDialog() With {.Document = p.PrintDocument}
                    If d.ShowDialog(Me) <> DialogResult.OK Then Return False
                End Using
            End If
            p.PrintDocument.Print()
            Return True
        End Function
    End Class

    ' The print settings of a grid and a PrintDocument that prints it with a header and a footer.
    Public Class GridPrinter
        Private ReadOnly _grid As C1FlexGridBase
        Private _doc As PrintDocument
        Private _renderer As PrintDocumentGridRenderer

        Friend Sub New(grid As C1FlexGridBase)
            _grid = grid
        End Sub

        Public Property Header As String = ""
        Public Property Footer As String = ""
        Public Property HeaderFont As Font
        Public Property FooterFont As Font
        Public Property PrintGridFlags As PrintGridFlags = PrintGridFlags.FitToPageWidth

        Public Property PageSettings As PageSettings
            Get
                Return PrintDocument.DefaultPageSettings
            End Get
            Set(value As PageSettings)
                PrintDocument.DefaultPageSettings = value
            End Set
        End Property

        Public ReadOnly Property PrintDocument As PrintDocument
            Get
                If _doc Is Nothing Then
                    _doc = New PrintDocument()
                    AddHandler _doc.BeginPrint, AddressOf OnBeginPrint
                    AddHandler _doc.PrintPage, AddressOf OnPrintPage
                End If
                Return _doc
            End Get
        End Property

        Private Sub OnBeginPrint(sender As Object, e As PrintEventArgs)
            _renderer = New PrintDocumentGridRenderer(_grid)
            ' ExtendLastCol is copied into Options, but nothing in this renderer reads it. The
            ' library widens the last column to reach the right edge of the page.
            _renderer.Options = PrintGridFlags
        End Sub

        Private Sub OnPrintPage(sender As Object, e As PrintPageEventArgs)
            If _renderer Is Nothing Then OnBeginPrint(sender, Nothing)
            Dim top As Integer = e.MarginBounds.Top
            If Not String.IsNullOrEmpty(Header) Then
                Dim f As Font = If(HeaderFont, _grid.Font)
                Dim h As Integer = CInt(Math.Ceiling(e.Graphics.MeasureString(Header, f, e.MarginBounds.Width).Height))
                e.Graphics.DrawString(Header, f, Brushes.Black, New RectangleF(e.MarginBounds.Left, top, e.MarginBounds.Width, h))
                top += h + 4
            End If
            _renderer.FirstPageY = top
            _renderer.PrintPage(e)
            If Not String.IsNullOrEmpty(Footer) Then
                Dim f As Font = If(FooterFont, _grid.Font)
                Dim sz As SizeF = e.Graphics.MeasureString(Footer, f, e.MarginBounds.Width)
                e.Graphics.DrawString(Footer, f, Brushes.Black, New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom - sz.Height, e.MarginBounds.Width, sz.Height))
            End If
            e.HasMorePages = _renderer.CurrentPage < _renderer.PageCount
        End Sub
    End Class

    ' Draws a grid onto printed pages, the fixed rows repeated at the top of each page.
    Public Class PrintDocumentGridRenderer
        Private ReadOnly _grid As C1FlexGridBase
        Private _nextRow As Integer
        Private _currentPage As Integer
        Private _pageBounds As Rectangle

        Public Sub New(grid As C1FlexGridBase)
            _grid = grid
            _nextRow = grid.Rows.Fixed
            Try
                Dim ps As PageSettings = grid.PrintParameters.PrintDocument.DefaultPageSettings
                Dim b As Rectangle = ps.Bounds
                _pageBounds = Rectangle.FromLTRB(b.Left + ps.Margins.Left, b.Top + ps.Margins.Top, b.Right - ps.Margins.Right, b.Bottom - ps.Margins.Bottom)
            Catch ex As Exception When TypeOf ex Is InvalidPrinterException OrElse TypeOf ex Is ArgumentException
                _pageBounds = New Rectangle(100, 100, 650, 900)
            End Try
        End Sub

        Public Property Options As PrintGridFlags = PrintGridFlags.FitToPageWidth

        ' Top of the grid on the page; 0 uses the top margin.
        Public Property FirstPageY As Integer

        Public ReadOnly Property CurrentPage As Integer
            Get
                Return _currentPage
            End Get
        End Property

        Public ReadOnly Property PageCount As Integer
            Get
                Dim pages As Integer = _currentPage
                Dim r As Integer = _nextRow
                Do While FirstDataRow(r) < _grid.Rows.Count
                    r = RowsOnPage(r, _pageBounds)
                    pages += 1
                Loop
                Return If(pages = 0, 1, pages)
            End Get
        End Property

        Private Function FirstDataRow(r As Integer) As Integer
            Do While r < _grid.Rows.Count AndAlso Not _grid.Rows(r).Visible
                r += 1
            Loop
            Return r
        End Function

        Private Function TotalWidth() As Integer
            Return _grid.ColLeft(_grid.Cols.Count)
        End Function

        Private Function Scale(bounds As Rectangle) As Single
            Dim w As Integer = TotalWidth()
            ' FitToPage only shrinks the grid to the page width, just as FitToPageWidth does. The
            ' library's FitToPage also scales the grid so that it fits the page height.
            If (Options And (PrintGridFlags.FitToPageWidth Or PrintGridFlags.FitToPage)) <> 0 AndAlso w > bounds.Width AndAlso w > 0 Then
                Return CSng(bounds.Width / w)
            End If
            Return 1.0F
        End Function

        Private Function TopOf(bounds As Rectangle) As Integer
            Return If(FirstPageY > 0, FirstPageY, bounds.Top)
        End Function

        ' The first row after those that fit on a page starting at row r.
        Private Function RowsOnPage(r As Integer, bounds As Rectangle) As Integer
            Dim s As Single = Scale(bounds)
            Dim avail As Single = (bounds.Bottom - TopOf(bounds)) / s - _grid.RowTop(_grid.Rows.Fixed)
            Dim used As Integer = 0
            Dim i As Integer = r
            Do While i < _grid.Rows.Count
                Dim h As Integer = _grid.Rows(i).HeightDisplay
                If used + h > avail AndAlso i > r Then Exit Do
                used += h
                i += 1
            Loop
            Return i
        End Function

        Public Sub PrintPage(e As PrintPageEventArgs)
            _pageBounds = e.MarginBounds
            Dim g As Graphics = e.Graphics
            Dim s As Single = Scale(_pageBounds)
            Dim last As Integer = RowsOnPage(_nextRow, _pageBounds)
            Dim state As Drawing2D.GraphicsState = g.Save()
            g.TranslateTransform(_pageBounds.Left, TopOf(_pageBounds))
            g.ScaleTransform(s, s)
            Dim y As Integer = 0
            For r As Integer = 0 To _grid.Rows.Fixed - 1
                y += PrintRow(g, r, y)
            Next
            For r As Integer = _nextRow To last - 1
                y += PrintRow(g, r, y)
            Next
            g.Restore(state)
            _nextRow = last
            _currentPage += 1
            e.HasMorePages = FirstDataRow(_nextRow) < _grid.Rows.Count
        End Sub

        Private Function PrintRow(g As Graphics, r As Integer, y As Integer) As Integer
            Dim h As Integer = _grid.Rows(r).HeightDisplay
            If h = 0 Then Return 0
            Dim x As Integer = 0
            For c As Integer = 0 To _grid.Cols.Count - 1
                Dim w As Integer = _grid.Cols(c).WidthDisplay
                If w = 0 Then Continue For
                _grid.PaintCell(g, r, c, New Rectangle(x, y, w, h), False)
                x += w
            Next
            Return h
        End Function
    End Class

    ' A minimal .xlsx (Office Open XML) workbook: one sheet of text and number cells.
    Friend NotInheritable Class XlsxFile
        Private Const MainNs As String = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        Private Const RelNs As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"

        Private Sub New()
        End Sub

        Private Shared Sub Entry(zip As ZipArchive, path As String, xml As String)
            Using w As New StreamWriter(zip.CreateEntry(path).Open(), New System.Text.UTF8Encoding(False))
                w.Write(xml)
            End Using
        End Sub

        Friend Shared Function ColName(c As Integer) As String
            Dim s As String = ""
            c += 1
            Do While c > 0
                Dim m As Integer = (c - 1) Mod 26
                s = Chr(65 + m) & s
                c = (c - 1) \ 26
            Loop
            Return s
        End Function

        Public Shared Sub Write(fileName As String, sheetName As String, cells As List(Of List(Of Object)))
            If File.Exists(fileName) Then File.Delete(fileName)
            Using zip As ZipArchive = ZipFile.Open(fileName, ZipArchiveMode.Create)
                Entry(zip, "[Content_Types].xml", "<?xml version=""1.0"" encoding=""UTF-8""?><Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types"">" &
                      "<Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/>" &
                      "<Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/>" &
                      "<Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>")
                Entry(zip, "_rels/.rels", "<?xml version=""1.0"" encoding=""UTF-8""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">" &
                      "<Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
                Entry(zip, "xl/workbook.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><workbook xmlns=""" & MainNs & """ xmlns:r=""" & RelNs & """><sheets><sheet name=""" &
                      SecurityElementEscape(sheetName) & """ sheetId=""1"" r:id=""rId1""/></sheets></workbook>")
                Entry(zip, "xl/_rels/workbook.xml.rels", "<?xml version=""1.0"" encoding=""UTF-8""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">" &
                      "<Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>")
                Dim sb As New System.Text.StringBuilder()
                sb.Append("<?xml version=""1.0"" encoding=""UTF-8""?><worksheet xmlns=""").Append(MainNs).Append("""><sheetData>")
                For r As Integer = 0 To cells.Count - 1
                    sb.Append("<row r=""").Append(r + 1).Append(""">")
                    For c As Integer = 0 To cells(r).Count - 1
                        Dim v As Object = cells(r)(c)
                        If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
                        Dim ref As String = ColName(c) & (r + 1)
                        If TypeOf v Is Boolean Then
                            sb.Append("<c r=""").Append(ref).Append(""" t=""b""><v>").Append(If(CBool(v), "1", "0")).Append("</v></c>")
                        ElseIf IsNumber(v) Then
                            sb.Append("<c r=""").Append(ref).Append("""><v>").Append(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)).Append("</v></c>")
                        Else
                            ' Dates are stored as inline text in the current culture rather than
                            ' as Excel date numbers, so reading the file back gives a String, not
                            ' a Date.
                            Dim s As String = If(TypeOf v Is Date, CDate(v).ToString(), v.ToString())
                            sb.Append("<c r=""").Append(ref).Append(""" t=""inlineStr""><is><t xml:space=""preserve"">").Append(SecurityElementEscape(s)).Append("</t></is></c>")
                        End If
                    Next
                    sb.Append("</row>")
                Next
                sb.Append("</sheetData></worksheet>")
                Entry(zip, "xl/worksheets/sheet1.xml", sb.ToString())
            End Using
        End Sub

        Private Shared Function IsNumber(v As Object) As Boolean
            Return TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Short OrElse TypeOf v Is Double OrElse
                   TypeOf v Is Single OrElse TypeOf v Is Decimal OrElse TypeOf v Is Byte
        End Function

        Private Shared Function SecurityElementEscape(s As String) As String
            Return Security.SecurityElement.Escape(If(s, ""))
        End Function

        Private Shared Function LoadXml(zip As ZipArchive, path As String) As XmlDocument
            Dim e As ZipArchiveEntry = zip.GetEntry(path)
            If e Is Nothing Then Return Nothing
            Dim doc As New XmlDocument()
            Using s As Stream = e.Open()
                doc.Load(s)
            End Using
            Return doc
        End Function

        ' The cells of the named sheet (the first when the name is empty or not found).
        Public Shared Function Read(fileName As String, sheetName As String) As List(Of List(Of Object))
            Dim result As New List(Of List(Of Object))
            Using zip As ZipArchive = ZipFile.OpenRead(fileName)
                Dim ns As New XmlNamespaceManager(New NameTable())
                ns.AddNamespace("m", MainNs)
                ns.AddNamespace("r", RelNs)
                ns.AddNamespace("p", "http://schemas.openxmlformats.org/package/2006/relationships")
                Dim wb As XmlDocument = LoadXml(zip, "xl/workbook.xml")
                Dim sheets As XmlNodeList = wb.SelectNodes("//m:sheets/m:sheet", ns)
                Dim sheet As XmlElement = Nothing
                For Each s As XmlElement In sheets
                    If String.Equals(s.GetAttribute("name"), sheetName, StringComparison.OrdinalIgnoreCase) Then sheet = s
                Next
                If sheet Is Nothing Then sheet = CType(sheets(0), XmlElement)
                Dim relId As String = sheet.GetAttribute("id", RelNs)
                Dim rels As XmlDocument = LoadXml(zip, "xl/_rels/workbook.xml.rels")
                Dim target As String = "worksheets/sheet1.xml"
                For Each rel As XmlElement In rels.SelectNodes("//p:Relationship", ns)
                    If rel.GetAttribute("Id") = relId Then target = rel.GetAttribute("Target")
                Next
                target = If(target.StartsWith("/"), target.TrimStart("/"c), "xl/" & target)
                Dim shared_ As New List(Of String)
                Dim sst As XmlDocument = LoadXml(zip, "xl/sharedStrings.xml")
                If sst IsNot Nothing Then
                    For Each si As XmlElement In sst.SelectNodes("//m:si", ns)
                        shared_.Add(String.Concat(si.SelectNodes(".//m:t", ns).Cast(Of XmlNode)().Select(Function(t) t.InnerText)))
                    Next
                End If
                Dim ws As XmlDocument = LoadXml(zip, target)
                For Each c As XmlElement In ws.SelectNodes("//m:sheetData/m:row/m:c", ns)
                    Dim ref As String = c.GetAttribute("r")
                    Dim letters As String = New String(ref.TakeWhile(Function(ch) Char.IsLetter(ch)).ToArray())
                    Dim col As Integer = 0
                    For Each ch As Char In letters.ToUpperInvariant()
                        col = col * 26 + (AscW(ch) - 64)
                    Next
                    col -= 1
                    Dim row As Integer = CInt(ref.Substring(letters.Length)) - 1
                    Dim vNode As XmlNode = c.SelectSingleNode("m:v", ns)
                    Dim value As Object
                    Select Case c.GetAttribute("t")
                        Case "s" : value = shared_(CInt(vNode.InnerText))
                        Case "inlineStr" : value = String.Concat(c.SelectNodes(".//m:t", ns).Cast(Of XmlNode)().Select(Function(t) t.InnerText))
                        Case "b" : value = vNode IsNot Nothing AndAlso vNode.InnerText = "1"
                        Case "str", "e" : value = If(vNode Is Nothing, "", vNode.InnerText)
                        Case Else
                            Dim d As Double
                            ' Date cells, which xlsx stores as serial numbers with a date style,
                            ' come back as Double here, because styles are never read. The
                            ' library's LoadExcel returns them as dates.
                            If vNode IsNot Nothing AndAlso Double.TryParse(vNode.InnerText, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then
                                value = d
                            Else
                                value = If(vNode Is Nothing, Nothing, vNode.InnerText)
                            End If
                    End Select
                    Do While result.Count <= row
                        result.Add(New List(Of Object))
                    Loop
                    Do While result(row).Count <= col
                        result(row).Add(Nothing)
                    Loop
                    result(row)(col) = value
                Next
            End Using
            Return result
        End Function
    End Class

End Namespace
