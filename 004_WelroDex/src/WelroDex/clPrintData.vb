' Models a printable report as sections made of heading rows and data rows, where each cell
' carries header, body and footer text, each with its own font, alignment and colours, plus border
' flags. Data comes in through convertFromDataTable, convertFromDataGrid, Append, or direct use of
' SectionsCollection.Add and CellsCollection.AddText. AddText starts each cell from the default
' style of the collection it joins, so heading cells and data cells look different with no extra
' work. Per-section helpers restyle a column or row, sort rows through RowComparer and drop
' columns, and they step over rows too short to hold the column asked for. Export runs
' ExportToFile, then ProcessExportToFile, which rewrites cell text in place before GetMemoryStream
' flattens all sections into ASCII text whose separators come from the string table by id.
Namespace WelroDex
<Serializable()> Public Class clPrintData

    ''' <summary>
    ''' Orders rows by the text or integer value of one column, with an optional second column to
    ''' break ties. A row with too few cells for the primary column sorts before rows that have it.
    ''' </summary>
    Private Class RowComparer
        Implements IComparer(Of RowDetail)
        Private _ByColumnIndex As Integer
        Private _TryConvertToInt As Boolean
        ''' <summary>
        ''' Index of the tie-breaking column; -1 means there is none.
        ''' </summary>
        Private _ThenByColumnIndex As Integer
        Private _TryConvertThenByToInt As Boolean

        Public Sub New(ByVal ByColumnIndex As Integer, ByVal TryConvertToInt As Boolean, ByVal ThenByColumnIndex As Integer, ByVal TryConvertThenByToInt As Boolean)
            _ByColumnIndex = ByColumnIndex
            _TryConvertToInt = TryConvertToInt
            _ThenByColumnIndex = ThenByColumnIndex
            _TryConvertThenByToInt = TryConvertThenByToInt
        End Sub

        ''' <summary>
        ''' Returns negative, zero or positive as the x row sorts before, with or after the y row.
        ''' Only the integer branch reads the secondary column as a number. The text branch, and a
        ''' text tie-break inside the integer branch, both hand over to CompareThenByText.
        ''' </summary>
        Public Function Compare(ByVal Compare_x As RowDetail, ByVal Compare_y As RowDetail) As Integer Implements System.Collections.Generic.IComparer(Of RowDetail).Compare
            Dim Row1Value As Integer
            Dim Row2Value As Integer

            Dim Row1SecondaryValue As Integer
            Dim Row2SecondaryValue As Integer

            ' Example: sorting by column 3, a row of 2 cells against a row of 5 cells returns -1,
            ' so the short row goes first; two short rows tie.
            If Compare_x.Cells.Count <= _ByColumnIndex Then
                If Compare_y.Cells.Count <= _ByColumnIndex Then
                    Return 0
                Else
                    Return -1
                End If
            End If

            If Compare_y.Cells.Count <= _ByColumnIndex Then
                Return 1
            End If

            If _TryConvertToInt = False Then
                ' Identical text moves on to the secondary column when one is set. Otherwise
                ' String.Compare decides, using the current culture and case, so "12" sorts before
                ' "7" here.
                If Compare_x.Cells(_ByColumnIndex).Body.Text = Compare_y.Cells(_ByColumnIndex).Body.Text Then
                    If _ThenByColumnIndex = -1 Then
                        Return 0
                    Else
                        Return CompareThenByText(Compare_x, Compare_y)
                    End If
                Else
                    Return String.Compare(Compare_x.Cells(_ByColumnIndex).Body.Text, Compare_y.Cells(_ByColumnIndex).Body.Text)
                End If
            Else
                ' Text that CInt cannot convert leaves its value at 0, so "abc" and "0" tie on the
                ' primary column and fall through to the secondary one.
                Row1Value = 0
                Row2Value = 0
                Row1SecondaryValue = 0
                Row2SecondaryValue = 0

                ' Each conversion has its own Try, so one bad cell does not stop the others.
                ' Example: "7" against "12" gives 7 and 12, so the row with 7 sorts first, the
                ' opposite of the text branch.
                Try
                    Row1Value = CInt(Compare_x.Cells(_ByColumnIndex).Body.Text)
                Catch
                End Try
                Try
                    Row2Value = CInt(Compare_y.Cells(_ByColumnIndex).Body.Text)
                Catch
                End Try
                ' The secondary cells are read even when no secondary column is set. With an index
                ' of -1 the lookup throws, the Catch swallows it, both values stay 0, and a
                ' primary tie then returns 0 below. The same happens for a row shorter than the
                ' secondary column.
                Try
                    Row1SecondaryValue = CInt(Compare_x.Cells(_ThenByColumnIndex).Body.Text)
                Catch
                End Try
                Try
                    Row2SecondaryValue = CInt(Compare_y.Cells(_ThenByColumnIndex).Body.Text)
                Catch
                End Try

                If Row1Value = Row2Value Then
                    ' On a primary tie, a secondary column flagged as text is compared by
                    ' CompareThenByText instead of by the integers read above.
                    If _ThenByColumnIndex <> -1 Then
                        If _TryConvertThenByToInt = False Then
                            Return CompareThenByText(Compare_x, Compare_y)
                        End If
                    End If

                    ' Integer tie-break: equal secondary values give 0; otherwise the larger value
                    ' sorts later.
                    If Row1SecondaryValue = Row2SecondaryValue Then
                        Return 0
                    ElseIf Row1SecondaryValue >= Row2SecondaryValue Then
                        Return 1
                    Else
                        Return -1
                    End If
                ElseIf Row1Value >= Row2Value Then
                    Return 1
                Else
                    Return -1
                End If
            End If
        End Function

        ''' <summary>
        ''' Compares the secondary column as text. A row with fewer cells than that column sorts
        ''' before every row that has it, and two such short rows count as equal.
        ''' </summary>
        Private Function CompareThenByText(ByVal Compare_x As RowDetail, ByVal Compare_y As RowDetail) As Integer
            If Compare_x.Cells.Count <= _ThenByColumnIndex Then
                If Compare_y.Cells.Count <= _ThenByColumnIndex Then
                    Return 0
                Else
                    Return -1
                End If
            End If
            If Compare_y.Cells.Count <= _ThenByColumnIndex Then
                Return 1
            End If
            Return String.Compare(Compare_x.Cells(_ThenByColumnIndex).Body.Text, Compare_y.Cells(_ThenByColumnIndex).Body.Text)
        End Function
    End Class

    ''' <summary>
    ''' Sections are printed and exported in list order; the constructor creates the list empty.
    ''' </summary>
    Public Sections As SectionsCollection

#Region "Properties for printing"
    ''' <summary>
    ''' Sizes read by the printing code; the constructor sets them to 70, 20 and 12. GetMemoryStream
    ''' also appends PageFooter after each section when it is not empty.
    ''' </summary>
    Public TitleHeight As Integer
    Public PageFooter As String
    Public PageFooterHeight As Integer
    Public PageFooterFontSize As Integer
#End Region

#Region "Section object allowing use of generic List"
    ''' <summary>
    ''' List of sections with an Add overload that builds the section from a title and a
    ''' first-column width.
    ''' </summary>
    <Serializable()> Public Class SectionsCollection
        Inherits List(Of SectionDetail)

        ''' <summary>
        ''' Returns the new section so the caller can fill its heading rows and rows. The section
        ''' gets the SectionDetail constructor's defaults for title font size, page-width percentage
        ''' and auto-resize.
        ''' </summary>
        Public Overloads Function Add(ByVal Title As String, ByVal FirstColumnWidthPercentage As Integer, Optional ByVal StandardRowHeight As Integer = 30) As SectionDetail
            Dim NewSection As SectionDetail

            NewSection = New SectionDetail(Title, FirstColumnWidthPercentage)
            MyBase.Add(NewSection)
            Return NewSection
        End Function
    End Class

    ''' <summary>
    ''' One titled block of the report: heading rows, data rows, layout settings and an optional
    ''' line of text at its bottom.
    ''' </summary>
    <Serializable()> Public Class SectionDetail

        Public Title As String
        Public TitleFontSize As Integer
        Public PrintAtBottomFontSize As Integer
        Public PrintAtBottomFontStyle As FontStyle
        Public AutoResize As Boolean
        Public FirstColumnWidthPercentage As Integer
        ''' <summary>
        ''' Percentage of the page width the section may use; 100 by default.
        ''' </summary>
        Public OnlyExtendToThisPercentOfPageWidth As Integer

        Public HeadingRows As HeadingRowsCollection
        Public Rows As RowsCollection

        ''' <summary>
        ''' Flag and text for a line printed at the bottom of the section in PrintAtBottomFontSize
        ''' and PrintAtBottomFontStyle; off and empty by default.
        ''' </summary>
        Public DoPrintAtBottomOfEachSection As Boolean
        Public PrintAtBottomOfEachSection As String

        ''' <summary>
        ''' When set, the section's columns are split over two pages, and ColumnCount(True) gives
        ''' the number of columns per page.
        ''' </summary>
        Public TwoPagesWide As Boolean

        ''' <summary>
        ''' Defaults: title font 28, full page width, no auto-resize, bottom text bold at 16, and
        ''' empty heading-row and row lists.
        ''' </summary>
        Public Sub New(ByVal Title As String, ByVal FirstColumnWidthPercentage As Integer, Optional ByVal TitleFontSize As Integer = 28, Optional ByVal OnlyExtendToThisPercentOfPageWidth As Integer = 100, Optional ByVal AutoResize As Boolean = False)
            Me.Title = Title

            Me.TitleFontSize = TitleFontSize
            Me.OnlyExtendToThisPercentOfPageWidth = OnlyExtendToThisPercentOfPageWidth
            Me.AutoResize = AutoResize

            Me.FirstColumnWidthPercentage = FirstColumnWidthPercentage

            HeadingRows = New HeadingRowsCollection
            Rows = New RowsCollection

            DoPrintAtBottomOfEachSection = False
            PrintAtBottomOfEachSection = ""
            TwoPagesWide = False

            PrintAtBottomFontSize = 16
            PrintAtBottomFontStyle = FontStyle.Bold
        End Sub

        ''' <summary>
        ''' Removes the cell at ColIndex from each heading row and data row long enough to have it;
        ''' the cells after it move left by one. Example: removing column 1 from a 4-cell row leaves
        ''' 3 cells, with the old column 2 now at index 1. A 1-cell row is left as it is.
        ''' </summary>
        Public Sub RemoveColumn(ByVal ColIndex As Integer)
            Dim r As Integer
            Dim h As Integer
            Dim MaxRowIndex As Integer
            Dim MaxHeadingRowIndex As Integer

            MaxHeadingRowIndex = HeadingRows.Count - 1
            For h = 0 To MaxHeadingRowIndex
                If ColIndex < HeadingRows(h).Cells.Count Then
                    HeadingRows(h).Cells.RemoveAt(ColIndex)
                End If
            Next

            MaxRowIndex = Rows.Count - 1
            For r = 0 To MaxRowIndex
                If ColIndex < Rows(r).Cells.Count Then
                    Rows(r).Cells.RemoveAt(ColIndex)
                End If
            Next
        End Sub

#Region "Properties for printing"
        ''' <summary>
        ''' Default property, so a section can be asked section(False). The count is the widest row
        ''' among heading rows and data rows. With TwoPagesWide it is half of that, rounded up, so 7
        ''' cells give 4 and 6 give 3. An empty section gives 0.
        ''' </summary>
        Default Public ReadOnly Property ColumnCount(ByVal TwoPagesWide As Boolean) As Integer
            Get
                Dim ColCount As Integer
                Dim LargestRowCellCount As Integer
                Dim RowCounter As Integer
                Dim HeadingRowCounter As Integer

                LargestRowCellCount = 0
                For HeadingRowCounter = 0 To HeadingRows.Count - 1
                    If HeadingRows(HeadingRowCounter).Cells.Count > LargestRowCellCount Then
                        LargestRowCellCount = HeadingRows(HeadingRowCounter).Cells.Count
                    End If
                Next

                For RowCounter = 0 To Rows.Count - 1
                    If Rows(RowCounter).Cells.Count > LargestRowCellCount Then
                        LargestRowCellCount = Rows(RowCounter).Cells.Count
                    End If
                Next

                If TwoPagesWide Then
                    If LargestRowCellCount Mod 2 = 1 Then
                        ColCount = CInt((LargestRowCellCount + 1) / 2)
                    Else
                        ColCount = CInt(LargestRowCellCount / 2)
                    End If
                Else
                    ColCount = LargestRowCellCount
                End If

                Return ColCount
            End Get
        End Property
        ''' <summary>
        ''' Sum of the heights of heading rows flagged OnlyPrintAtStartOfEachSection. Example: a
        ''' 40-high flagged row and a 30-high unflagged row give 40 here and 30 from
        ''' PageHeadingsHeight, so the two properties split the heading rows between them.
        ''' </summary>
        Public ReadOnly Property SectionHeadingsHeight() As Integer
            Get
                Dim MaxHeadingRows As Integer
                Dim H As Integer
                Dim Height As Integer

                Height = 0

                MaxHeadingRows = HeadingRows.Count - 1
                For H = 0 To MaxHeadingRows
                    If H > MaxHeadingRows Then
                        Exit For
                    Else
                        If HeadingRows(H).OnlyPrintAtStartOfEachSection Then
                            Height = Height + HeadingRows(H).Height
                        End If
                    End If
                Next
                Return Height
            End Get
        End Property
        ''' <summary>
        ''' Sum of the heights of heading rows not flagged OnlyPrintAtStartOfEachSection, which are
        ''' the rows repeated on each page.
        ''' </summary>
        Public ReadOnly Property PageHeadingsHeight() As Integer
            Get
                Dim MaxHeadingRows As Integer
                Dim H As Integer
                Dim Height As Integer

                Height = 0

                MaxHeadingRows = HeadingRows.Count - 1
                H = 0
                While H <= MaxHeadingRows
                    If HeadingRows(H).OnlyPrintAtStartOfEachSection Then
                        H = H + 1
                        Continue While
                    End If

                    Height = Height + HeadingRows(H).Height
                    H = H + 1
                End While
                Return Height
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Sets the alignment and font of the body text in one column of every data row; heading
        ''' rows are not touched. BoldBorders defaults to -1, the value of enumBorders.NotSet, which
        ''' leaves each cell's bold borders unchanged.
        ''' </summary>
        Public Sub ApplyColumnStyle(ByVal ColumnIndex As Integer, ByVal FontAlignment As modPrint.enumTextAlignment, ByVal FontSize As Integer, ByVal FontStyle As FontStyle, Optional ByVal BoldBorders As clPrintData.enumBorders = CType(-1, clPrintData.enumBorders))
            Dim MaxRows As Integer
            Dim R As Integer
            Dim C As CellDetail

            MaxRows = Rows.Count - 1
            For R = 0 To MaxRows
                If R > MaxRows Then
                    Exit For
                Else
                    If ColumnIndex < Rows(R).Cells.Count Then
                        'Otherwise an exception occurs; this gives the lazy user a break ;-)
                        C = Rows(R).Cells(ColumnIndex)
                        C.Body.Alignment = FontAlignment
                        C.Body.AdjustFont(FontSize, FontStyle)
                        ' -1 is the "not given" marker; any other value, NONE included, replaces
                        ' the cell's bold borders.
                        If BoldBorders <> CType(-1, clPrintData.enumBorders) Then
                            C.BoldBorders = BoldBorders
                        End If
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Same walk as ApplyColumnStyle, but it styles the header text of each cell in the column
        ''' and does not change borders.
        ''' </summary>
        Public Sub ApplyColumnHeaderStyle(ByVal ColumnIndex As Integer, ByVal FontAlignment As modPrint.enumTextAlignment, ByVal FontSize As Integer, ByVal FontStyle As FontStyle)
            Dim MaxRows As Integer
            Dim R As Integer
            Dim C As CellDetail

            MaxRows = Rows.Count - 1
            For R = 0 To MaxRows
                If R > MaxRows Then
                    Exit For
                Else
                    If ColumnIndex < Rows(R).Cells.Count Then
                        'Otherwise an exception occurs; this gives the lazy user a break ;-)
                        C = Rows(R).Cells(ColumnIndex)
                        C.Header.Alignment = FontAlignment
                        C.Header.AdjustFont(FontSize, FontStyle)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sorts data rows by the text of one column, with no tie-breaker; call Rows.Sort directly
        ''' for integer or two-column ordering.
        ''' </summary>
        Public Sub SortByColumn(ByVal ColumnIndex As Integer)
            Rows.Sort(ColumnIndex)
        End Sub


        ''' <summary>
        ''' Same walk as ApplyColumnStyle for the footer text, with no border change.
        ''' </summary>
        Public Sub ApplyColumnFooterStyle(ByVal ColumnIndex As Integer, ByVal FontAlignment As modPrint.enumTextAlignment, ByVal FontSize As Integer, ByVal FontStyle As FontStyle)
            Dim MaxRows As Integer
            Dim R As Integer
            Dim C As CellDetail

            MaxRows = Rows.Count - 1
            For R = 0 To MaxRows
                If R > MaxRows Then
                    Exit For
                Else
                    If ColumnIndex < Rows(R).Cells.Count Then
                        'Otherwise an exception occurs; this gives the lazy user a break ;-)
                        C = Rows(R).Cells(ColumnIndex)
                        C.Footer.Alignment = FontAlignment
                        C.Footer.AdjustFont(FontSize, FontStyle)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Styles the body text of every cell in one data row; an index below 0, or at or beyond
        ''' Rows.Count, does nothing.
        ''' </summary>
        Public Sub ApplyRowStyle(ByVal RowIndex As Integer, ByVal FontAlignment As modPrint.enumTextAlignment, ByVal FontSize As Integer, ByVal FontStyle As FontStyle, Optional ByVal BoldBorders As clPrintData.enumBorders = CType(-1, clPrintData.enumBorders))
            Dim MaxCells As Integer
            Dim C As Integer
            Dim CD As CellDetail

            If RowIndex < Rows.Count Then
                If RowIndex > -1 Then
                    MaxCells = Rows(RowIndex).Cells.Count - 1
                    For C = 0 To MaxCells
                        If C > MaxCells Then
                            Exit For
                        Else
                            CD = Rows(RowIndex).Cells(C)
                            CD.Body.Alignment = FontAlignment
                            CD.Body.AdjustFont(FontSize, FontStyle)
                            If BoldBorders <> CType(-1, clPrintData.enumBorders) Then
                                CD.BoldBorders = BoldBorders
                            End If
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Styles the body text of every cell in one heading row; an index at or beyond
        ''' HeadingRows.Count does nothing.
        ''' </summary>
        Public Sub ApplyHeadingRowStyle(ByVal HeadingRowIndex As Integer, ByVal FontAlignment As modPrint.enumTextAlignment, ByVal FontSize As Integer, ByVal FontStyle As FontStyle, Optional ByVal BoldBorders As clPrintData.enumBorders = CType(-1, clPrintData.enumBorders))
            Dim MaxCells As Integer
            Dim C As Integer
            Dim CD As CellDetail

            If HeadingRowIndex < HeadingRows.Count Then
                MaxCells = HeadingRows(HeadingRowIndex).Cells.Count - 1
                C = 0
                While True
                    If C > MaxCells Then
                        Exit While
                    Else
                        CD = HeadingRows(HeadingRowIndex).Cells(C)
                        CD.Body.Alignment = FontAlignment
                        CD.Body.AdjustFont(FontSize, FontStyle)
                        If BoldBorders <> CType(-1, clPrintData.enumBorders) Then
                            CD.BoldBorders = BoldBorders
                        End If
                    End If
                    C = C + 1
                End While
            End If
        End Sub

        ''' <summary>
        ''' Colours the body of every cell in one data row. SetColours takes the back colour first,
        ''' so the arguments are swapped relative to this method's own order. It also turns on
        ''' ForceColourOverride for each cell.
        ''' </summary>
        Public Sub ApplyRowColours(ByVal RowIndex As Integer, ByVal ForeColour As Color, ByVal BackColour As Color)
            Dim MaxCells As Integer
            Dim C As Integer

            If RowIndex < Rows.Count Then
                MaxCells = Rows(RowIndex).Cells.Count - 1
                C = 0
                While True
                    If C > MaxCells Then
                        Exit While
                    Else
                        Rows(RowIndex).Cells(C).Body.SetColours(BackColour, ForeColour)
                    End If
                    C = C + 1
                End While
            End If
        End Sub
    End Class
#End Region

#Region "HeadingRows object allowing use of generic List"
    ''' <summary>
    ''' List of heading rows; SectionHeadingsHeight and PageHeadingsHeight split it by each row's
    ''' OnlyPrintAtStartOfEachSection flag.
    ''' </summary>
    <Serializable()> Public Class HeadingRowsCollection
        Inherits List(Of HeadingRowDetail)

    End Class

    ''' <summary>
    ''' A heading row whose cells default to bold 14-pixel centred text with bold borders on all
    ''' sides.
    ''' </summary>
    <Serializable()> Public Class HeadingRowDetail
        Public Height As Integer
        ''' <summary>
        ''' When set, the row counts toward SectionHeadingsHeight rather than PageHeadingsHeight.
        ''' </summary>
        Public OnlyPrintAtStartOfEachSection As Boolean

        Public Cells As CellsCollection

        Public Sub New(Optional ByVal Height As Integer = 40, Optional ByVal Alignment As modPrint.enumTextAlignment = modPrint.enumTextAlignment.MiddleCentre, Optional ByVal FontSize As Integer = 14, Optional ByVal Style As FontStyle = FontStyle.Bold, Optional ByVal OnlyPrintAtStartOfEachSection As Boolean = False)
            Me.Height = Height
            Me.OnlyPrintAtStartOfEachSection = OnlyPrintAtStartOfEachSection
            ' The text info and border value given here become the defaults that
            ' CellsCollection.AddText applies to each cell added to this row.
            Cells = New CellsCollection(New clPrintData.clTextInfo("Tahoma", "", Alignment, FontSize, Style), clPrintData.enumBorders.ALL)
        End Sub

    End Class
#End Region

#Region "Rows object allowing use of generic List"
    ''' <summary>
    ''' List of data rows with a Sort overload that builds a RowComparer from its arguments.
    ''' List.Sort is not stable, so rows that compare equal may change their relative order.
    ''' </summary>
    <Serializable()> Public Class RowsCollection
        Inherits List(Of RowDetail)

        Public Overloads Sub Sort(ByVal ByColumnIndex As Integer, Optional ByVal TryConvertToInt As Boolean = False, Optional ByVal ThenByColumnIndex As Integer = -1, Optional ByVal TryConvertThenByToInt As Boolean = False)
            Dim cpm As New RowComparer(ByColumnIndex, TryConvertToInt, ThenByColumnIndex, TryConvertThenByToInt)

            MyBase.Sort(cpm)
        End Sub

    End Class

    ''' <summary>
    ''' A data row: its height, its cells, and any text spans laid across its cells.
    ''' </summary>
    <Serializable()> Public Class RowDetail

        Public Height As Integer
        Public Cells As CellsCollection

        ''' <summary>
        ''' Spans added by AddCentredText, kept in the order added; this class only stores them.
        ''' </summary>
        Public CentredText As List(Of clCentred)
        Public Sub AddCentredText(ByVal StartCell As Integer, ByVal StartQuarter As Integer, _
                                  ByVal EndCell As Integer, ByVal EndQuarter As Integer, _
                                  ByVal Text As String, ByVal ForeColour As Color, ByVal BackColour As Color)
            CentredText.Add(New clCentred(StartCell, StartQuarter, EndCell, EndQuarter, Text, ForeColour, BackColour))
        End Sub

        ''' <summary>
        ''' Defaults: height 30, regular 12-pixel centred text, and no bold borders on cells added
        ''' through AddText.
        ''' </summary>
        Public Sub New(Optional ByVal Height As Integer = 30, Optional ByVal Alignment As modPrint.enumTextAlignment = modPrint.enumTextAlignment.MiddleCentre, Optional ByVal FontSize As Integer = 12, Optional ByVal Style As FontStyle = FontStyle.Regular)
            CentredText = New List(Of clCentred)
            Me.Height = Height
            Cells = New CellsCollection(New clPrintData.clTextInfo("Tahoma", "", Alignment, FontSize, Style), clPrintData.enumBorders.NONE)
        End Sub
    End Class

    ''' <summary>
    ''' One coloured text span from a start cell and quarter to an end cell and quarter; the values
    ''' are stored as given.
    ''' </summary>
    <Serializable()> Public Class clCentred
        Public StartCell As Integer
        Public StartQuarter As Integer
        Public EndCell As Integer
        Public EndQuarter As Integer
        Public Text As String
        Public ForeColour As Color
        Public BackColour As Color

        Public Sub New(ByVal StartCell As Integer, ByVal StartQuarter As Integer, _
                       ByVal EndCell As Integer, ByVal EndQuarter As Integer, _
                       ByVal Text As String, ByVal ForeColour As Color, ByVal BackColour As Color)
            Me.StartCell = StartCell
            Me.StartQuarter = StartQuarter
            Me.EndCell = EndCell
            Me.EndQuarter = EndQuarter
            Me.Text = Text
            Me.ForeColour = ForeColour
            Me.BackColour = BackColour
        End Sub
    End Class
#End Region

#Region "Cells"
    ''' <summary>
    ''' Cell list that remembers a default text style and bold-border setting for the cells AddText
    ''' creates.
    ''' </summary>
    <Serializable()> Public Class CellsCollection
        Inherits List(Of CellDetail)

        Private DefaultTextInfo As clTextInfo
        Private DefaultBoldBorders As enumBorders

        Public Sub New(ByVal DefaultTextInfo As clTextInfo, ByVal DefaultBoldBorders As enumBorders)
            Me.DefaultTextInfo = DefaultTextInfo
            Me.DefaultBoldBorders = DefaultBoldBorders
        End Sub
        ''' <summary>
        ''' Builds a cell from the collection defaults, adds it and returns it. Alignment, Borders
        ''' and BoldBorders use -1 to mean "keep the default". Borders starts as ALL rather than
        ''' from the collection, while BoldBorders starts from the collection default. Only the body
        ''' text is set; header and footer stay as the CellDetail constructor made them.
        ''' </summary>
        Public Overloads Function AddText(ByVal Text As String, _
                                  Optional ByVal Alignment As modPrint.enumTextAlignment = CType(-1, modPrint.enumTextAlignment), _
                                  Optional ByVal Borders As enumBorders = CType(-1, enumBorders), _
                                  Optional ByVal BoldBorders As enumBorders = CType(-1, enumBorders), _
                                  Optional ByVal StretchBodyToPreviousColumn As Boolean = False, _
                                  Optional ByVal QuarterColours() As Color = Nothing) As CellDetail
            Dim CountCell As CellDetail

            CountCell = New CellDetail

            ' The body is taken from Clone of the shared default rather than the default object
            ' itself, and only then is its Text changed.
            CountCell.Body = Clone(Of clTextInfo)(Me.DefaultTextInfo)
            CountCell.Body.Text = Text
            CountCell.Borders = enumBorders.ALL
            CountCell.BoldBorders = Clone(Of enumBorders)(Me.DefaultBoldBorders)
            If Alignment <> CType(-1, modPrint.enumTextAlignment) Then
                CountCell.Body.Alignment = Alignment
            End If
            If Borders <> CType(-1, enumBorders) Then
                CountCell.Borders = Borders
            End If
            If BoldBorders <> CType(-1, enumBorders) Then
                CountCell.BoldBorders = BoldBorders
            End If
            CountCell.StretchBodyToPreviousColumn = StretchBodyToPreviousColumn

            ' The array passed in is stored as it is, Nothing included.
            CountCell.QuarterColours = QuarterColours

            Me.Add(CountCell)
            Return CountCell
        End Function
    End Class

    ''' <summary>
    ''' A printable cell with separate header, body and footer texts, a stretch flag for each text,
    ''' normal and bold border flags, and optional quarter colours.
    ''' </summary>
    <Serializable()> Public Class CellDetail
        Public Header As clTextInfo
        Public Body As clTextInfo
        Public Footer As clTextInfo

        ''' <summary>
        ''' Per-part flags for stretching into the previous column; this class only stores them.
        ''' </summary>
        Public StretchHeaderToPreviousColumn As Boolean
        Public StretchBodyToPreviousColumn As Boolean
        Public StretchFooterToPreviousColumn As Boolean

        Public Borders As enumBorders
        Public BoldBorders As enumBorders

        ''' <summary>
        ''' Nothing unless AddText was given colours.
        ''' </summary>
        Public QuarterColours() As Color

        ''' <summary>A new cell holds an empty header, body and footer in the data rows' default font;
        ''' the printer reads all three of every cell.</summary>
        Public Sub New()
            Header = New clTextInfo("Tahoma", "", modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            Body = New clTextInfo("Tahoma", "", modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            Footer = New clTextInfo("Tahoma", "", modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        End Sub

        ''' <summary>
        ''' Left border thickness: 2 when LEFT is in BoldBorders, otherwise 1 when it is in Borders,
        ''' otherwise 0. Example: Borders ALL with BoldBorders NONE gives 1, while a heading cell
        ''' from HeadingRowDetail, whose bold borders are ALL, gives 2. NotSet has every bit set, so
        ''' it would also read as bold.
        ''' </summary>
        Public ReadOnly Property LeftBorderWidth() As Integer
            Get
                Dim BorderWidth As Integer
                Dim LeftSize As Integer = 1
                Dim LeftSizeBold As Integer = 2

                BorderWidth = 0
                If ((Me.BoldBorders And enumBorders.LEFT) <> 0) Then
                    BorderWidth = LeftSizeBold
                ElseIf ((Me.Borders And enumBorders.LEFT) <> 0) Then
                    BorderWidth = LeftSize
                Else
                    BorderWidth = 0
                End If
                Return BorderWidth
            End Get
        End Property
    End Class

    <Serializable()> Public Class clTextInfo
        'Large chunk of text, or smaller chunk of text (for instance a header for a date column in A4-width reports)
        Private _Text As String
        ''' <summary>
        ''' Setting Nothing stores an empty string, so Text reads back as "" rather than Nothing.
        ''' </summary>
        Public Property Text() As String
            Get
                Return Me._Text
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Me._Text = ""
                Else
                    Me._Text = value
                End If
            End Set
        End Property

        Public Alignment As modPrint.enumTextAlignment

        ''' <summary>
        ''' Every font this class creates is sized in pixels (GraphicsUnit.Pixel).
        ''' </summary>
        Public Font As Font
        ''' <summary>
        ''' Becomes True only through SetColours.
        ''' </summary>
        Public ForceColourOverride As Boolean
        ''' <summary>
        ''' Black text on white until SetColours changes it.
        ''' </summary>
        Private _ForeColour As Color = Color.Black
        Private _BackColour As Color = Color.White

        ''' <summary>
        ''' Creates the font from the name, pixel size and style. A Nothing Text breaks into an
        ''' attached debugger first, and the Text setter then stores it as an empty string.
        ''' </summary>
        Public Sub New(ByVal FontName As String, ByVal Text As String, _
                       ByVal Alignment As modPrint.enumTextAlignment, _
                       ByVal Size As Integer, ByVal Style As FontStyle)
            Me.Text = ""

            If Text Is Nothing Then
                'Trigger an exception
                System.Diagnostics.Debugger.Break()
            End If
            Me.Text = Text

            Me.Font = New Font(FontName, Size, Style, GraphicsUnit.Pixel)

            Me.Alignment = Alignment
        End Sub

        ''' <summary>
        ''' The back colour comes first in the argument list; both colours replace the defaults and
        ''' mark the override.
        ''' </summary>
        Public Sub SetColours(ByVal BackColour As Color, ByVal ForeColour As Color)
            Me.ForceColourOverride = True

            Me._BackColour = BackColour
            Me._ForeColour = ForeColour

        End Sub

        Public ReadOnly Property ForeColour() As Color
            Get
                Return Me._ForeColour
            End Get
        End Property
        Public ReadOnly Property BackColour() As Color
            Get
                Return Me._BackColour
            End Get
        End Property
        ''' <summary>
        ''' Replaces the font face, keeping its size and style.
        ''' </summary>
        Public Sub NewFont(ByVal FontName As String)
            Font = New Font(FontName, Font.Size, Font.Style, GraphicsUnit.Pixel)
        End Sub

        ''' <summary>
        ''' Replaces the size and style, keeping the font face.
        ''' </summary>
        Public Sub AdjustFont(ByVal Size As Integer, ByVal Style As FontStyle)
            Font = New Font(Font.Name, Size, Style, GraphicsUnit.Pixel)
        End Sub

        ''' <summary>
        ''' Measures the current text in the current font with the page's Graphics object and rounds
        ''' with CInt. The result depends on the printer's graphics, so it can only be taken while a
        ''' page is being printed.
        ''' </summary>
        Public Function Height(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Integer
            'return the height of the requested
            'text
            Return CInt(e.Graphics.MeasureString(Text, Font).Height)
        End Function

        ''' <summary>
        ''' Same measurement as Height, returning the width instead.
        ''' </summary>
        Public Function Width(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Integer
            Return CInt(e.Graphics.MeasureString(Text, Font).Width)
        End Function
    End Class

    ''' <summary>
    ''' Bit flags, so sides combine with Or and are tested with And, as LeftBorderWidth does; ALL is
    ''' 15.
    ''' </summary>
    <Flags(), Serializable()> Public Enum enumBorders
        ' Not set: the cell keeps its default borders.
        NotSet = -1
        NONE = 0
        LEFT = 1
        RIGHT = 2
        TOP = 4
        BOTTOM = 8
        ALL = LEFT Or RIGHT Or TOP Or BOTTOM
    End Enum
#End Region

    ''' <summary>
    ''' Starts with no sections, title height 70, footer height 20 and footer font size 12.
    ''' </summary>
    Public Sub New()
        Sections = New SectionsCollection

        TitleHeight = 70
        PageFooterHeight = 20
        PageFooterFontSize = 12
    End Sub

    ''' <summary>
    ''' Looks up fixed text by numeric id in the shared string table; the export code uses it for
    ''' its separators, wrappers and messages.
    ''' </summary>
    Friend Shared Function GetLiteralText(ByVal id As Integer) As String
        Return StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Largest single-page column count among the sections, or 0 when there are none.
    ''' </summary>
    Public Function MaxColumnsInASection() As Integer
        Dim SecCounter As Integer
        Dim MaxColumnCount As Integer
        Dim MaxSectionIndex As Integer

        MaxColumnCount = 0

        MaxSectionIndex = Sections.Count - 1
        For SecCounter = 0 To MaxSectionIndex
            If Sections(SecCounter).ColumnCount(False) > MaxColumnCount Then
                MaxColumnCount = Sections(SecCounter).ColumnCount(False)
            End If
        Next
        Return MaxColumnCount
    End Function

    ''' <summary>
    ''' Adds each section of ToAppend, passed through Clone, to the end of this report; ToAppend's
    ''' own list is only read.
    ''' </summary>
    Public Sub Append(ByVal ToAppend As clPrintData)
        Dim SecCntr As Integer
        Dim MaxSecId As Integer

        MaxSecId = ToAppend.Sections.Count - 1
        For SecCntr = 0 To MaxSecId
            If SecCntr > MaxSecId Then
                Exit For
            Else
                Me.Sections.Add(Clone(Of SectionDetail)(ToAppend.Sections(SecCntr)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks the columns from the right so that removing one does not shift the indexes still to be
    ''' checked. Only data rows are tested: body text that is empty or "[[[blank]]]" counts as
    ''' empty, and header and footer text are ignored. A column empty in all data rows is removed
    ''' from the heading rows too, so a section with no data rows loses every column.
    ''' </summary>
    Public Sub StripEmptyColumns()
        Dim ColIndex As Integer
        Dim MaxSecs As Integer
        Dim IsRowEmpty As Boolean
        Dim MaxRows As Integer

        'Checks for columns which may be totally empty, and removes them
        MaxSecs = Me.Sections.Count - 1
        For CurrSection As Integer = 0 To MaxSecs
            With Me.Sections.Item(CurrSection)

                'Loop by column
                ColIndex = .ColumnCount(False) - 1
                While ColIndex >= 0

                    'Assume this column is empty
                    IsRowEmpty = True

                    'Does this section row column have text?
                    MaxRows = .Rows.Count - 1
                    ' One non-empty body is enough to keep the column, so the loop stops there.
                    ' Rows too short for the column count as empty.
                    For Row As Integer = 0 To MaxRows
                        If ColIndex < .Rows.Item(Row).Cells.Count Then
                            If .Rows.Item(Row).Cells.Item(ColIndex).Body.Text <> "[[[blank]]]" Then
                                If .Rows.Item(Row).Cells.Item(ColIndex).Body.Text <> "" Then
                                    'Not an empty column
                                    IsRowEmpty = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next

                    If IsRowEmpty Then
                        'Empty column; remove it!
                        .RemoveColumn(ColIndex)
                    End If

                    ColIndex = ColIndex - 1
                End While
            End With
        Next
    End Sub

    ''' <summary>
    ''' In each section, keeps only the cells whose index is below the cell count of the first
    ''' section's first heading row, removing the rest from heading rows and data rows alike.
    ''' Example: if that heading row has 4 cells, a 6-cell row loses indexes 5 and 4. The first
    ''' section must have at least one heading row, or the first loop throws. Returns this same
    ''' object.
    ''' </summary>
    Public Function askForColumns() As clPrintData
        Dim col As Integer
        Dim colSkip As New List(Of Integer)

        For col = 0 To (Me.Sections(0).HeadingRows(0).Cells.Count - 1)
            colSkip.Add(col)
        Next
        ' Sort and Reverse leave the set of indexes unchanged, so Contains below is not affected.
        colSkip.Sort()
        colSkip.Reverse()

        For i As Integer = 0 To (Me.Sections.Count - 1)
            For j As Integer = 0 To (Me.Sections(i).HeadingRows.Count - 1)
                ' Runs from the last cell down so that RemoveAt does not shift cells still to be
                ' visited.
                For c As Integer = (CInt(Me.Sections(i).HeadingRows(j).Cells.Count - 1)) To 0 Step -1
                    If colSkip.Contains(c) Then
                        Continue For
                    Else
                        Me.Sections(i).HeadingRows(j).Cells.RemoveAt(c)
                    End If
                Next
            Next

            For r As Integer = 0 To (Me.Sections(i).Rows.Count - 1)
                For c As Integer = (CInt(Me.Sections(i).Rows(r).Cells.Count - 1)) To 0 Step -1
                    If colSkip.Contains(c) Then
                        Continue For
                    Else
                        Me.Sections(i).Rows(r).Cells.RemoveAt(c)
                    End If
                Next
            Next
        Next

        Return Me
    End Function

    ''' <summary>
    ''' Adds one section with one heading row of column names, bold at headingFontSize, and one data
    ''' row per DataRow. Each value becomes text through ToString, so a DBNull value gives an empty
    ''' string. Existing sections are replaced unless append is True. Returns this same object so
    ''' calls can be chained.
    ''' </summary>
    Public Function convertFromDataTable(ByVal dataGrid As DataTable, ByVal sectionTitle As String, ByVal append As Boolean, Optional ByVal sectionFirstColWidth As Integer = 20, Optional ByVal headingFontSize As Integer = 10, Optional ByVal rowHeight As Integer = 30) As clPrintData
        Dim section As clPrintData.SectionDetail
        Dim heading As clPrintData.HeadingRowDetail
        Dim row As clPrintData.RowDetail

        If Not append Then
            Me.Sections.Clear()
        End If

        ' The skipped first argument keeps the default heading-row height of 40.
        heading = New clPrintData.HeadingRowDetail(, modPrint.enumTextAlignment.MiddleCentre, headingFontSize, FontStyle.Bold)
        For c As Integer = 0 To (dataGrid.Columns.Count - 1)
            heading.Cells.AddText(dataGrid.Columns(c).ColumnName.ToString())
        Next

        section = New clPrintData.SectionDetail(sectionTitle, sectionFirstColWidth)
        section.HeadingRows.Add(heading)

        For r As Integer = 0 To (dataGrid.Rows.Count - 1)
            row = New clPrintData.RowDetail(rowHeight)

            For c As Integer = 0 To (dataGrid.Columns.Count - 1)
                row.Cells.AddText(dataGrid.Rows(r)(c).ToString())
            Next

            section.Rows.Add(row)
        Next

        Me.Sections.Add(section)

        Return Me
    End Function

    ''' <summary>
    ''' Adds one section with one data row per grid row and no heading row; the grid's column
    ''' headers are not copied. Convert.ToString turns a Nothing cell value into an empty string.
    ''' The 1-based loops index the grid as Item(column - 1, row - 1).
    ''' </summary>
    Public Function convertFromDataGrid(ByVal dataGrid As DataGridView, ByVal sectionTitle As String, ByVal sectionWidth As Integer, ByVal append As Boolean) As clPrintData
        Dim section As clPrintData.SectionDetail
        Dim row As clPrintData.RowDetail

        If Not append Then
            Me.Sections.Clear()
        End If

        section = New clPrintData.SectionDetail(sectionTitle, sectionWidth)

        For r As Integer = 1 To dataGrid.RowCount
            row = New clPrintData.RowDetail()

            For c As Integer = 1 To dataGrid.ColumnCount
                row.Cells.AddText(Convert.ToString(dataGrid.Item(c - 1, r - 1).Value))
            Next

            section.Rows.Add(row)
        Next

        Me.Sections.Add(section)

        Return Me
    End Function

    ''' <summary>
    ''' Flattens all sections into ASCII text and returns it in a stream positioned at the start.
    ''' Each section is its title if it has one, then one record per heading row and per data row,
    ''' then the page footer if set. Cells are joined by the text for id 21468, and a cell's header
    ''' and footer attach to its body by the text for id 25248. Any part containing the id 21468
    ''' text is wrapped on both sides in the text for id 7064. Characters ASCII cannot hold are
    ''' written as question marks.
    ''' </summary>
    Public Function GetMemoryStream() As System.IO.MemoryStream
        Dim ms As System.IO.MemoryStream
        Dim enc As System.Text.ASCIIEncoding
        Dim txt As String
        Dim section As SectionDetail
        Dim SectionCntr As Integer
        Dim maxSectionCntr As Integer
        Dim headingRowCntr As Integer
        Dim maxHeadingRow As Integer
        Dim heading As CellDetail
        Dim headingColCntr As Integer
        Dim maxHeadingCol As Integer
        Dim headingCol As CellDetail
        Dim rowCntr As Integer
        Dim maxRowCntr As Integer
        Dim firstCol As CellDetail
        Dim colCntr As Integer
        Dim maxCol As Integer
        Dim col As CellDetail

        ms = New System.IO.MemoryStream
        enc = New System.Text.ASCIIEncoding

        maxSectionCntr = Sections.Count - 1
        For SectionCntr = 0 To maxSectionCntr
            txt = ""
            ' Every section after the first is preceded by the text for id 189272.
            If SectionCntr > 0 Then
                txt = GetLiteralText(189272)
            End If

            section = Sections(SectionCntr)
            If section.Title <> "" Then
                txt = txt & section.Title & GetLiteralText(4824)
            End If
            ' The byte count is txt.Length, which matches the encoded length because ASCII gives
            ' one byte per character.
            ms.Write(enc.GetBytes(txt), 0, txt.Length)

            'Heading rows
            maxHeadingRow = section.HeadingRows.Count - 1
            For headingRowCntr = 0 To maxHeadingRow
                txt = ""
                ' The first cell gets no leading separator; a row with no cells produces only the
                ' record prefix.
                If section.HeadingRows(headingRowCntr).Cells.Count > 0 Then
                    heading = section.HeadingRows(headingRowCntr).Cells(0)
                    txt = If(heading.Body.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & heading.Body.Text & GetLiteralText(7064), heading.Body.Text)
                    If heading.Header.Text <> "" Then
                        txt = If(heading.Header.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & heading.Header.Text & GetLiteralText(7064), heading.Header.Text) & GetLiteralText(25248) & txt
                    End If
                    If heading.Footer.Text <> "" Then
                        txt = txt & GetLiteralText(25248) & If(heading.Footer.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & heading.Footer.Text & GetLiteralText(7064), heading.Footer.Text)
                    End If
                    heading = Nothing
                End If

                maxHeadingCol = section.HeadingRows(headingRowCntr).Cells.Count - 1
                ' The remaining cells start at index 1, each preceded by the cell separator.
                For headingColCntr = 1 To maxHeadingCol
                    headingCol = section.HeadingRows(headingRowCntr).Cells(headingColCntr)
                    If headingCol.Header.Text <> "" Then
                        txt = txt & GetLiteralText(21468) & If(headingCol.Header.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & headingCol.Header.Text & GetLiteralText(7064), headingCol.Header.Text) & GetLiteralText(25248) & If(headingCol.Body.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & headingCol.Body.Text & GetLiteralText(7064), headingCol.Body.Text)
                    Else
                        txt = txt & GetLiteralText(21468) & If(headingCol.Body.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & headingCol.Body.Text & GetLiteralText(7064), headingCol.Body.Text)
                    End If
                    If headingCol.Footer.Text <> "" Then
                        txt = txt & GetLiteralText(25248) & If(headingCol.Footer.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & headingCol.Footer.Text & GetLiteralText(7064), headingCol.Footer.Text)
                    End If
                    headingCol = Nothing
                Next

                ' The text for id 4824 goes before each record rather than after it, so when the
                ' first section has no title the output begins with it.
                txt = GetLiteralText(4824) & txt
                ms.Write(enc.GetBytes(txt), 0, txt.Length)
            Next

            'Rows
            maxRowCntr = section.Rows.Count - 1
            For rowCntr = 0 To maxRowCntr
                txt = ""
                If section.Rows(rowCntr).Cells.Count > 0 Then
                    firstCol = section.Rows(rowCntr).Cells(0)
                    txt = If(firstCol.Body.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & firstCol.Body.Text & GetLiteralText(7064), firstCol.Body.Text)
                    If firstCol.Header.Text <> "" Then
                        txt = If(firstCol.Header.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & firstCol.Header.Text & GetLiteralText(7064), firstCol.Header.Text) & GetLiteralText(25248) & txt
                    End If
                    If firstCol.Footer.Text <> "" Then
                        txt = txt & GetLiteralText(25248) & If(firstCol.Footer.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & firstCol.Footer.Text & GetLiteralText(7064), firstCol.Footer.Text)
                    End If
                    firstCol = Nothing
                End If

                maxCol = section.Rows(rowCntr).Cells.Count - 1
                For colCntr = 1 To maxCol
                    col = section.Rows(rowCntr).Cells(colCntr)
                    If col.Header.Text <> "" Then
                        txt = txt & GetLiteralText(21468) & If(col.Header.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & col.Header.Text & GetLiteralText(7064), col.Header.Text) & GetLiteralText(25248) & If(col.Body.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & col.Body.Text & GetLiteralText(7064), col.Body.Text)
                    Else
                        txt = txt & GetLiteralText(21468) & If(col.Body.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & col.Body.Text & GetLiteralText(7064), col.Body.Text)
                    End If
                    If col.Footer.Text <> "" Then
                        txt = txt & GetLiteralText(25248) & If(col.Footer.Text.Contains(GetLiteralText(21468)), GetLiteralText(7064) & col.Footer.Text & GetLiteralText(7064), col.Footer.Text)
                    End If
                    col = Nothing
                Next

                txt = GetLiteralText(4824) & txt
                ms.Write(enc.GetBytes(txt), 0, txt.Length)
            Next

            ' The page footer is repeated after each section rather than written once.
            If Me.PageFooter <> "" Then
                txt = GetLiteralText(4824) & Me.PageFooter
                ms.Write(enc.GetBytes(txt), 0, txt.Length)
            End If

            section = Nothing
        Next

        ' Rewound so the caller reads from the start.
        ms.Position = 0
        Return ms
    End Function

    ''' <summary>
    ''' Chooses or creates the target directory, builds the full path, and asks before overwriting
    ''' an existing file when CheckFileExists is set, then writes through ProcessExportToFile.
    ''' Returns False if the folder dialog or the overwrite prompt is cancelled, or if the write
    ''' fails; a failure shows its error to the user. On success a message is shown unless it is
    ''' suppressed.
    ''' </summary>
    Public Function ExportToFile(ByVal Owner As Form, ByVal ExportType As String, ByVal ExportFileName As String, ByVal CopyToDirectory As String, Optional ByVal SuppressExportSuccessfullMessage As Boolean = False, Optional ByVal CheckFileExists As Boolean = True) As Boolean
        Dim Successful As Boolean
        Dim sCopyToDirectory As String
        Dim sErrors As String
        Dim fbd As FolderBrowserDialog
        Dim sExportFullFileName As String

        sCopyToDirectory = ""

        'Get output location
        If CopyToDirectory = "" Then
            ' With no directory given, the user picks one; the dialog is disposed on both
            ' outcomes.
            fbd = New FolderBrowserDialog
            With fbd
                .Description = "Choose the directory to contain the " & ExportType & " file."

                If .ShowDialog(Owner) = DialogResult.OK Then
                    sCopyToDirectory = .SelectedPath
                    .Dispose()
                Else
                    .Dispose()
                    Successful = False
                    Return Successful
                End If
            End With
        Else
            sCopyToDirectory = CopyToDirectory
            ' A given directory is created when missing, without asking the user.
            If Not System.IO.Directory.Exists(CopyToDirectory) Then
                System.IO.Directory.CreateDirectory(CopyToDirectory)
            End If
        End If

        ' Adds the separator for id 17466 unless the path already ends with it, so the file name
        ' can be joined straight on.
        If sCopyToDirectory.Substring(sCopyToDirectory.Length - 1) <> GetLiteralText(17466) Then
            sCopyToDirectory = sCopyToDirectory & GetLiteralText(17466)
        End If
        sExportFullFileName = sCopyToDirectory & ExportFileName

        If CheckFileExists Then
            If My.Computer.FileSystem.FileExists(sExportFullFileName) Then
                ' DefaultButton2 makes Cancel the default choice, so pressing Enter keeps the
                ' existing file.
                If MessageDialogs.MessageBoxCompat.ShowMessage(Owner, GetLiteralText(139548) & ExportType & GetLiteralText(139560) & sExportFullFileName & GetLiteralText(130576), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                    Successful = False
                    Return Successful
                End If
            End If
        End If

        sErrors = ""
        ' ProcessExportToFile fills sErrors only when the export fails.
        If ProcessExportToFile(sErrors, ExportType, sExportFullFileName) Then
            If Not SuppressExportSuccessfullMessage Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Owner, ExportType & GetLiteralText(189428) & sExportFullFileName & GetLiteralText(34868), MsgBoxStyle.OkOnly, Nothing)
            End If
            Successful = True
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Owner, sErrors, MsgBoxStyle.Critical, Nothing)
            Successful = False
        End If

        Return Successful
    End Function

    ''' <summary>
    ''' Changes the cells of data rows in place before writing: double quotes in header and footer
    ''' text become spaces, and CR LF pairs are removed from body text. Heading rows are left as
    ''' they are, and the edits stay in the report after the call. Returns False with outError set
    ''' when there are no sections or the write throws.
    ''' </summary>
    Public Function ProcessExportToFile(ByRef outError As String, ByVal ExportType As String, ByVal ExportFullFileName As String) As Boolean
        Dim Successful As Boolean

        Dim MaxSectionIndex As Integer
        Dim SectionCounter As Integer
        Dim CurrentSection As SectionDetail
        Dim MaxRowIndex As Integer
        Dim RowIndex As Integer
        Dim MaxColumnIndex As Integer
        Dim ColumnIndex As Integer

        'A simple text file will do rather than a HTML table
        If Sections.Count = 0 Then
            ' An empty report writes no file.
            outError = "Nothing to export to a " & ExportType & " file."
            Return False
        End If

        'Cleanse input
        MaxSectionIndex = Me.Sections.Count - 1
        For SectionCounter = 0 To MaxSectionIndex
            CurrentSection = Me.Sections.Item(SectionCounter)
            With CurrentSection
                MaxRowIndex = .Rows.Count - 1
                For RowIndex = 0 To MaxRowIndex
                    MaxColumnIndex = .Rows.Item(RowIndex).Cells.Count - 1
                    For ColumnIndex = 0 To MaxColumnIndex
                        If .Rows.Item(RowIndex).Cells.Item(ColumnIndex).Header.Text <> "" Then
                            .Rows.Item(RowIndex).Cells.Item(ColumnIndex).Header.Text = Replace(.Rows.Item(RowIndex).Cells.Item(ColumnIndex).Header.Text, """", " ")
                        End If
                        ' Only CR LF pairs are removed; a lone CR or LF stays.
                        If .Rows.Item(RowIndex).Cells.Item(ColumnIndex).Body.Text IsNot Nothing Then
                            If .Rows.Item(RowIndex).Cells.Item(ColumnIndex).Body.Text <> "" Then
                                .Rows.Item(RowIndex).Cells.Item(ColumnIndex).Body.Text = Replace(.Rows.Item(RowIndex).Cells.Item(ColumnIndex).Body.Text, vbCrLf, "")
                            End If
                        End If
                        If .Rows.Item(RowIndex).Cells.Item(ColumnIndex).Footer.Text <> "" Then
                            .Rows.Item(RowIndex).Cells.Item(ColumnIndex).Footer.Text = Replace(.Rows.Item(RowIndex).Cells.Item(ColumnIndex).Footer.Text, """", " ")
                        End If
                    Next
                Next
            End With
        Next


        ' Any exception from opening or writing the file becomes the message in outError, followed
        ' by the inner exception's message when there is one.
        Try
            'Write to file
            Using fs As New System.IO.StreamWriter(ExportFullFileName)
                Dim mStream As System.IO.MemoryStream
                Dim enc As System.Text.ASCIIEncoding
                Dim byteArray() As Byte

                mStream = Me.GetMemoryStream()

                ' GetBuffer returns the stream's whole internal array, which can be longer than
                ' the data, so only mStream.Length bytes are decoded.
                byteArray = mStream.GetBuffer
                enc = New System.Text.ASCIIEncoding
                ' A StreamWriter opened on a path replaces any existing file and writes UTF-8,
                ' which encodes this ASCII-only text with the same bytes.
                fs.Write(enc.GetString(byteArray, 0, CInt(mStream.Length)))
            End Using
            Successful = True
        Catch ex As Exception
            outError = "A problem occurred exporting this data as a " & ExportType & " file to """ & ExportFullFileName & """: " & ex.Message & If(ex.InnerException Is Nothing, "", vbCrLf & ex.InnerException.Message)
            Successful = False
        End Try

        Return Successful
    End Function
End Class
End Namespace
