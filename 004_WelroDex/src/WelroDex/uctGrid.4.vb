' Builds typed grid columns, makes deep copies by binary serialization, exposes wrappers around
' the inner grid `mGrid`, and reacts to its clicks and resizes. Column type, as stored in
' `mGrid.mColInfo`, drives everything here. It decides which column and cell class is created. It
' decides whether a click opens a combo list or raises `usrButtonClicked`. Header clicks sort
' through `SortRequest` and keep the last sorted column and direction in `miSortedColIndex` and
' `mSortOrder` for the next click. `ResizeCols` turns stored widths into pixels, either as
' percentages of the grid width or as plain pixel widths.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace WelroDex
Partial Public Class uctGrid
    Inherits UserControl

#Region "Define variables"
#End Region

#Region "Initialise Grid Column"
    ''' <summary>
    ''' The caller's `Column` variable is replaced by a new instance, so any column it held before
    ''' is dropped. `Width` means a fill weight when `AutoResizeColumns` is True and a pixel width
    ''' otherwise.
    ''' </summary>
    Private Sub InitialiseGridColumn(ByRef Column As DataGridViewColumn, ByVal Type As enumType, ByVal HeaderText As String, ByVal [ReadOnly] As Boolean, _
                                     ByVal DoForceColours As Boolean, ByVal ForeColour As Color, ByVal BackColour As Color, ByVal Width As Integer, _
                                     ByVal AutoResizeColumns As Boolean, ByVal Tag As Object)

        ' `COMBO` and `EDITABLE_COMBO` share one combo column class. Every type not listed falls
        ' back to a plain `DataGridViewColumn`, which has no cell template until the `Case Else`
        ' below gives it a text box cell.
        Select Case Type
            Case enumType.COMBO, enumType.EDITABLE_COMBO
                Column = New DataGridViewComboBoxColumn
            Case enumType.BUTTON
                Column = New DataGridViewButtonColumn

            Case enumType.CHECKBOX
                Column = New DataGridViewCheckBoxColumn
            Case enumType.IMAGE
                Column = New DataGridViewImageColumn
            Case Else
                Column = New DataGridViewColumn
        End Select

        With Column
            ' Alignment
            Select Case Type
                ' All three numeric types get the same right alignment and text box cell. The
                ' format string is emptied for every type, so nothing here distinguishes their
                ' decimal places.
                Case enumType.NUMERIC_0_DP, enumType.NUMERIC_2_DP, enumType.NUMERIC_4_DP
                    .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .CellTemplate = New DataGridViewTextBoxCell
                    .CellTemplate.Style.Format = ""
                Case enumType.COMBO, enumType.EDITABLE_COMBO
                    .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .CellTemplate = New DataGridViewComboBoxCell
                    .CellTemplate.Style.Format = ""
                Case enumType.CHECKBOX
                    .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .CellTemplate = New DataGridViewCheckBoxCell
                    .CellTemplate.Style.Format = ""
                Case enumType.BUTTON
                    .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .CellTemplate = New DataGridViewButtonCell
                    .CellTemplate.Style.Format = ""
                Case enumType.IMAGE
                    .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .CellTemplate = New DataGridViewImageCell
                    .CellTemplate.Style.Format = ""
                Case Else
                    .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .CellTemplate = New DataGridViewTextBoxCell
                    .CellTemplate.Style.Format = ""
            End Select
            ' With `Programmatic` mode a header click never sorts by itself and shows no glyph.
            ' `mGrid_ColumnHeaderMouseClick` does both.
            .SortMode = DataGridViewColumnSortMode.Programmatic
            .HeaderText = HeaderText
            ' Formatting
            .DefaultCellStyle.Format = ""
            .ReadOnly = [ReadOnly]
            ' Forced colours win over everything else. Otherwise only read-only columns get the
            ' `ButtonFace` background, and editable unforced columns keep the grid's default
            ' colours.
            If DoForceColours Then
                .DefaultCellStyle.ForeColor = ForeColour
                .DefaultCellStyle.BackColor = BackColour
            ElseIf [ReadOnly] Then
                .DefaultCellStyle.BackColor = SystemColors.ButtonFace
            End If
            ' For example, with `Width` 50 a fill column takes a share in proportion to weight 50
            ' among the other fill columns, while a fixed column is exactly 50 pixels wide.
            If AutoResizeColumns Then
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = Width
            Else
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                .Width = Width
            End If
            .Tag = Tag
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Serializes to memory and reads back a new object graph, so the type and everything it
    ''' references must be serializable or `Serialize` throws. The seek back to 0 is needed because
    ''' writing leaves the stream positioned at its end.
    ''' </summary>
    Private Shared Function Clone(Of objType)(ByVal ToClone As objType) As objType
        Dim Stream As New MemoryStream
        Dim Formatter As New BinaryFormatter
        Formatter.Serialize(Stream, ToClone)
        Stream.Seek(0, SeekOrigin.Begin)
        Return CType(Formatter.Deserialize(Stream), objType)
    End Function

#Region "Accessors"
    ''' <summary>
    ''' Each read returns a new `columnInfo` built from this control and the index. No index check
    ''' is made here.
    ''' </summary>
    Public ReadOnly Property usrColumns(ByVal ColIndex As Integer) As columnInfo
        Get
            Return New columnInfo(Me, ColIndex)
        End Get
    End Property
    ''' <summary>
    ''' Hidden from the property grid and from designer code generation, so the designer never
    ''' writes this wrapper into a form.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property usrRows As rowAddInfo
        Get
            Return New rowAddInfo(Me)
        End Get
    End Property
    Public ReadOnly Property usrRows(ByVal RowIndex As Integer) As rowInfo
        Get
            Return New rowInfo(Me, RowIndex)
        End Get
    End Property

    ''' <summary>The grid's own rows, for reading the cells (Utils.PrintWLGridCtl).</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property rows As DataGridViewRowCollection
        Get
            Return mGrid.Rows
        End Get
    End Property

    ''' <summary>
    ''' Returns the type recorded in `mColInfo`, which is the same value the click and sort handlers
    ''' branch on.
    ''' </summary>
    Public Function getGridColType(ByVal ColIndex As Integer) As enumType
        Return mGrid.mColInfo(ColIndex).Type
    End Function

    ''' <summary>
    ''' The width every column is given when the fill mode changes (its fill weight in fill mode);
    ''' 100, the grid's own default column width, until set.
    ''' </summary>
    Public Property usrColWidth As Integer = 100
#End Region

#Region "Grid events"
    ''' <summary>
    ''' Index -1 means a header cell, so header clicks are ignored. A combo cell enters edit mode
    ''' and opens its list at once, so one click shows the choices. If no editing control exists the
    ''' dropdown step is skipped. A button cell raises `usrButtonClicked` with the column index
    ''' first.
    ''' </summary>
    Private Sub mGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs)
        If e.RowIndex > -1 Then
            If e.ColumnIndex > -1 Then
                If mGrid.mColInfo(e.ColumnIndex).Type = enumType.COMBO OrElse mGrid.mColInfo(e.ColumnIndex).Type = enumType.EDITABLE_COMBO Then
                    mGrid.BeginEdit(True)
                    Dim EditControl As DataGridViewComboBoxEditingControl = CType(mGrid.EditingControl, DataGridViewComboBoxEditingControl)
                    If EditControl IsNot Nothing Then
                        EditControl.DroppedDown = True
                    End If
                ElseIf mGrid.mColInfo(e.ColumnIndex).Type = enumType.BUTTON Then
                    RaiseEvent usrButtonClicked(e.ColumnIndex, e.RowIndex)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' `miSortedColIndex` of -1 means nothing has been sorted yet. Clicking column 2 three times
    ''' gives ascending, descending, then ascending again. Clicking column 3 afterwards clears
    ''' column 2's glyph and sorts column 3 ascending.
    ''' </summary>
    Private Sub mGrid_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
        If usrAllowColumnSort = False Then Exit Sub
        Dim mNewSortOrder As SortOrder = SortOrder.Ascending    ' 1st time; starts at ascending
        If miSortedColIndex <> -1 Then
            If e.ColumnIndex = miSortedColIndex AndAlso mSortOrder = SortOrder.Ascending Then ' Same column; swap sort direction from last time
                mNewSortOrder = SortOrder.Descending
            Else
                mNewSortOrder = SortOrder.Ascending
                mGrid.Columns(miSortedColIndex).HeaderCell.SortGlyphDirection = SortOrder.None
            End If
        End If

        mGrid.Sort(New SortRequest(e.ColumnIndex, mNewSortOrder, mGrid.mColInfo, -1))

        ' The glyph has to be set by hand because programmatic sort mode never draws it.
        If mNewSortOrder = SortOrder.Ascending Then
            ' Set the glyph manually
            mGrid.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = SortOrder.Ascending
        Else
            mGrid.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = SortOrder.Descending
        End If

        ' The column and direction are stored only after the sort, and the next header click reads
        ' them.
        miSortedColIndex = e.ColumnIndex
        mSortOrder = mNewSortOrder
    End Sub
#End Region

    ''' <summary>
    ''' Every size change of the grid recomputes the column widths.
    ''' </summary>
    Private Sub mGrid_Resize(sender As Object, e As EventArgs) Handles mGrid.Resize
        ResizeCols()
    End Sub
    ''' <summary>
    ''' Applies the single height `miRowHeight` to every current row.
    ''' </summary>
    Private Sub ResizeRows()
        For i As Integer = 0 To mGrid.RowCount - 1
            mGrid.Rows(i).Height = miRowHeight
        Next

    End Sub
    ''' <summary>
    ''' A header size of 0 hides that header. In fill mode the grid sizes columns itself, so only
    ''' header visibility is updated.
    ''' </summary>
    Private Sub ResizeCols()
        Dim PctTotal, RemainingPx, Requested As Integer

        mGrid.RowHeadersVisible = (miRowHeaderWidth > 0)
        mGrid.ColumnHeadersVisible = (miColHeaderHeight > 0)

        If AutoResizeColumns Then
            Exit Sub
        End If

        If usrColWidthIsPercentage Then
            ' Resize columns (if percentage selected)
            If mGrid.mColInfo.Count > 0 Then
                ' The row header width counts as one share among the column widths, and hidden
                ' grid columns add nothing. For example, with a grid 322 wide, a row header of 10
                ' and visible columns of 30 and 60, the total is 100 and 300 pixels are shared
                ' out. That gives 30 pixels to the row header, 90 to the first column and the
                ' remaining 180 to the last.
                PctTotal = miRowHeaderWidth
                For Col As Integer = 0 To mGrid.mColInfo.Count - 1
                    ' Entries in `mColInfo` that have no grid column yet still count toward the
                    ' total.
                    If Col < mGrid.Columns.Count Then
                        If mGrid.Columns(Col).Visible Then
                            PctTotal += mGrid.mColInfo(Col).Width
                        End If
                    Else
                        PctTotal += mGrid.mColInfo(Col).Width
                    End If
                Next

                RemainingPx = mGrid.Width - 22
                If miRowHeaderWidth > 0 Then
                    Requested = CInt((mGrid.Width - 22) * (miRowHeaderWidth / PctTotal))
                    ' The grid rejects a row header narrower than 4 pixels, so a smaller result
                    ' keeps the previous width. The actual width is subtracted either way.
                    If Requested >= 4 Then
                        mGrid.RowHeadersWidth = Requested
                    End If
                    RemainingPx -= mGrid.RowHeadersWidth
                End If

                ' The loop stops before the last column, which takes whatever is left. Rounding
                ' from `CInt` therefore never leaves a gap or an overflow at the right edge.
                For Col As Integer = 0 To mGrid.mColInfo.Count - 2
                    If mGrid.Columns(Col).Visible Then
                        mGrid.Columns(Col).Width = CInt((mGrid.Width - 22) * (mGrid.mColInfo(Col).Width / PctTotal))
                        RemainingPx -= mGrid.Columns(Col).Width
                    End If
                Next

                'Always fill the width: the last column takes what is left
                mGrid.Columns(mGrid.mColInfo.Count - 1).Width = RemainingPx
            End If
        Else
            ' Without percentages the stored widths are used as pixels, skipping entries that have
            ' no grid column.
            For Col As Integer = 0 To mGrid.mColInfo.Count - 1
                If Col < mGrid.Columns.Count Then
                    mGrid.Columns(Col).Width = mGrid.mColInfo(Col).Width
                End If
            Next
        End If
    End Sub
End Class
End Namespace
