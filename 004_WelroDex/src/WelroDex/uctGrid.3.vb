' Exposes the settings and current position of the inner grid mGrid through properties and methods
' of this user control. Most setters store the value in a backing field and push it straight to
' mGrid. Some setters instead call ResizeCols or ResizeRows so the layout is recomputed.
' Column-wide settings such as frozen state, sort mode and fill mode loop over the columns that
' exist at the moment of setting. The current-position accessors return Nothing or -1 when the
' grid has no current cell. usrCurrentCell and usrCurrentCellValue both resolve through the
' default usrCells property, which builds a new cellInfo on every read.
Namespace WelroDex
Partial Public Class uctGrid
    Inherits System.Windows.Forms.UserControl

#Region "GRID PROPERTY ACCESS"

#Region "MULTI SELECT"
    ''' <summary>
    ''' Turning multi-select on also forces whole-row selection. Turning it off leaves mGrid's
    ''' SelectionMode as it was, so a previously forced FullRowSelect stays in effect.
    ''' </summary>
    Public Property usrAllowMultiSelect() As Boolean
        Get
            usrAllowMultiSelect = mbAllowMultiSelect
        End Get
        Set(ByVal value As Boolean)
            mbAllowMultiSelect = value
            Me.mGrid.MultiSelect = mbAllowMultiSelect
            If value = True Then Me.mGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect


        End Set
    End Property

    ''' <summary>
    ''' Returns mGrid's own selected-rows collection, not a snapshot, so it reflects later selection
    ''' changes.
    ''' </summary>
    Public ReadOnly Property usrSelectedRows() As DataGridViewSelectedRowCollection
        Get
            usrSelectedRows = Me.mGrid.SelectedRows
        End Get
    End Property


#End Region

#Region "HEADER SUPPORT"
    Public Property usrColHeaderHeight() As Integer
        Get
            usrColHeaderHeight = miColHeaderHeight
        End Get
        Set(ByVal value As Integer)
            miColHeaderHeight = value

            ' Heights below 4 hide the header row and leave ColumnHeadersHeight untouched. For
            ' example, 0 hides the headers and 20 shows them at 20 pixels. The field keeps the raw
            ' value, so the getter returns 2 even though headers are hidden.
            Me.mGrid.ColumnHeadersVisible = (miColHeaderHeight >= 4)
            If miColHeaderHeight >= 4 Then
                Me.mGrid.ColumnHeadersHeight = miColHeaderHeight
            End If
        End Set
    End Property
#End Region

#Region "SELECTION MODE"
    Public Property usrSelectionMode() As DataGridViewSelectionMode
        Get
            Return mSelectionMode
        End Get
        Set(ByVal value As DataGridViewSelectionMode)
            mSelectionMode = value
            Me.mGrid.SelectionMode = value
        End Set
    End Property
#End Region

#Region "INCLUDE COMMAS IN NUMERIC VALUES?"
    ''' <summary>
    ''' Only records the flag; it affects nothing until other code reads mbIncludeCommasInNumerics.
    ''' </summary>
    Public Property usrIncludeCommasInNumericValues As Boolean
        Get
            usrIncludeCommasInNumericValues = mbIncludeCommasInNumerics
        End Get
        Set(ByVal value As Boolean)
            mbIncludeCommasInNumerics = value
        End Set
    End Property
#End Region

#Region "FROZEN COLUMN COUNT"
    Public Property usrFrozenColumnCount() As Integer
        Get
            usrFrozenColumnCount = miFrozenColumnCount
        End Get
        Set(ByVal value As Integer)
            ' Freezes the leading columns up to the count and unfreezes the rest. With 5 columns
            ' and value 2, columns 0 and 1 are frozen and 2 to 4 are not. A value of 0 or less
            ' unfreezes all columns, and a value at or above the count freezes all of them.
            miFrozenColumnCount = value
            Dim iIndex As Integer
            For iIndex = 0 To Me.mGrid.Columns.Count - 1
                Me.mGrid.Columns.Item(iIndex).Frozen = _
                          (iIndex < value)
            Next
        End Set
    End Property
#End Region

#Region "GET CURRENT ROW AND COLUMN"
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility _
        (ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property usrCurrentCell() As cellInfo
        Get
            ' The column index is checked first, but either index being -1 means there is no
            ' current cell.
            If Me.usrCurrentColumnIndex = -1 Then Return Nothing
            If Me.usrCurrentRowIndex = -1 Then Return Nothing

            usrCurrentCell = Me.usrCells(Me.usrCurrentColumnIndex, _
                                       Me.usrCurrentRowIndex)

        End Get
    End Property

    ''' <summary>
    ''' Indexes at or beyond the current column or row count are ignored without error. Negative
    ''' indexes are not filtered here.
    ''' </summary>
    Public Sub usrSetCurrentCell(ByVal ColIndex As Integer, ByVal RowIndex As Integer)
        If Me.mGrid.Columns.Count <= ColIndex Then Exit Sub
        If Me.mGrid.Rows.Count <= RowIndex Then Exit Sub

        ' Assigning CurrentCell moves the grid's current position. That changes the results of the
        ' usrCurrent* properties below.
        Me.mGrid.CurrentCell = Me.mGrid.Rows(RowIndex).Cells(ColIndex)
    End Sub

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility _
        (ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property usrCurrentCellValue() As Object
        Get
            Dim cInfo As cellInfo
            usrCurrentCellValue = Nothing

            ' Yields Nothing when no cell is current; otherwise it yields the Value of a freshly
            ' built cellInfo.
            cInfo = Me.usrCurrentCell

            If cInfo Is Nothing Then Exit Property

            usrCurrentCellValue = cInfo.Value
        End Get
    End Property

#End Region

#Region "ROW HEADER WIDTH"
    Public Property usrRowHeaderWidth() As Integer
        Get
            usrRowHeaderWidth = miRowHeaderWidth
        End Get
        Set(ByVal value As Integer)
            ' The width is stored before ResizeCols runs, so the column layout is recomputed using
            ' the new row-header width.
            miRowHeaderWidth = value

            ResizeCols()
        End Set
    End Property
#End Region

#Region "VISIBLE ROWS"
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility _
        (ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property usrVisibleRows() As Integer
        Get
            Dim iIndex As Integer
            Dim iCount As Integer
            ' This assignment is superseded by the Return below; the count comes from a full scan
            ' of mGrid.Rows that tests each row's Visible flag.
            usrVisibleRows = 0
            For iIndex = 0 To Me.mGrid.Rows.Count - 1
                If Me.mGrid.Rows(iIndex).Visible = True Then
                    iCount += 1
                End If
            Next
            Return iCount
        End Get
    End Property
#End Region
#Region "ROW HEIGHT"
    Public Property usrRowHeight As Integer
        Get
            Return Me.miRowHeight
        End Get
        Set(value As Integer)
            Me.miRowHeight = value
            ' RowTemplate.Height governs rows the grid creates from now on. ResizeRows is called
            ' afterwards, once the new height has been stored.
            Me.mGrid.RowTemplate.Height = value

            ResizeRows()
        End Set
    End Property
#End Region

#Region "SCROLLING SUPPORT"
    ''' <summary>
    ''' Pure pass-through to mGrid with no backing field, so the getter always reports the grid's
    ''' actual setting.
    ''' </summary>
    Public Property usrScrollBars() As ScrollBars
        Get
            Return Me.mGrid.ScrollBars
        End Get
        Set(ByVal value As ScrollBars)
            Me.mGrid.ScrollBars = value
        End Set
    End Property
#End Region

#Region "RESIZE COLUMN"
    ''' <summary>
    ''' The meaning of Width depends on AutoResizeColumns. In None mode it is a pixel width; in Fill
    ''' mode it is a relative FillWeight. For example, weights of 100 and 50 give the two columns
    ''' roughly two thirds and one third of the space. ColIndex is not range-checked.
    ''' </summary>
    Public Sub ResizeColumn(ByVal Width As Integer, _
                         ByVal ColIndex As Integer)
        If Not Me.AutoResizeColumns Then
            Me.mGrid.Columns.Item(ColIndex).Width = Width
        Else
            Me.mGrid.Columns.Item(ColIndex).FillWeight = Width
        End If
    End Sub
#End Region

#Region "AUTO RESIZE COLUMNS?"
    <System.ComponentModel.Browsable(True), _
        System.ComponentModel.DesignerSerializationVisibilityAttribute _
        (System.ComponentModel.DesignerSerializationVisibility.Visible)> _
     Public Property AutoResizeColumns() As Boolean
        Get
            ' True only when the grid's mode is exactly Fill; any other AutoSizeColumnsMode reads
            ' as False.
            Return Me.mGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End Get
        Set(ByVal value As Boolean)
            ' Every column's mode and size are reset before the grid-level mode is switched.
            ' Per-column sizes set earlier through ResizeColumn are therefore replaced by
            ' usrColWidth.
            If value = True Then
                Me.ChangeColumnFillModes(True)
                Me.mGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Else
                Me.ChangeColumnFillModes(False)
                Me.mGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            End If

        End Set
    End Property

    ''' <summary>
    ''' Applies usrColWidth to every existing column, as a FillWeight when Fill is True or as a
    ''' pixel Width when it is False.
    ''' </summary>
    Private Sub ChangeColumnFillModes(ByVal Fill As Boolean)
        For cIndex As Integer = 0 To Me.mGrid.Columns.Count - 1
            If Fill Then
                Me.mGrid.Columns.Item(cIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Me.mGrid.Columns.Item(cIndex).FillWeight = Me.usrColWidth
            Else
                Me.mGrid.Columns(cIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                Me.mGrid.Columns.Item(cIndex).Width = Me.usrColWidth
            End If
        Next
    End Sub
#End Region

#Region "ALLOW COLUMN SORTING"
    <System.ComponentModel.DesignerSerializationVisibilityAttribute _
      (System.ComponentModel.DesignerSerializationVisibility.Visible), _
        System.ComponentModel.Browsable(True)> _
    Public Property usrAllowColumnSort() As Boolean
        Get
            Return mbAllowColumnSort
        End Get
        Set(ByVal ColumnSort As Boolean)
            Dim iIndex As Integer

            ' Enabling sorting uses Programmatic mode, so clicking a header does not sort the rows
            ' by itself; the order changes only when code sorts the grid.
            For iIndex = 0 To Me.mGrid.ColumnCount - 1
                If ColumnSort = False Then
                    Me.mGrid.Columns.Item(iIndex).SortMode = DataGridViewColumnSortMode.NotSortable
                Else
                    Me.mGrid.Columns.Item(iIndex).SortMode = DataGridViewColumnSortMode.Programmatic
                End If
            Next
            mbAllowColumnSort = ColumnSort
        End Set
    End Property
#End Region

#Region "ALLOW ROW RE-ORDER VIA DRAG/DROP"
    <System.ComponentModel.DesignerSerializationVisibilityAttribute _
       (System.ComponentModel.DesignerSerializationVisibility.Visible), _
        System.ComponentModel.Browsable(True)> _
    Public Property usrAllowRowDrag() As Boolean
        Get
            Return mbAllowRowDrag
        End Get
        Set(ByVal value As Boolean)
            ' Only records the flag; drag handling elsewhere decides whether it is honoured.
            mbAllowRowDrag = value
        End Set
    End Property
#End Region


#Region "COL WIDTH IS PERCENTAGE?"
    <System.ComponentModel.DesignerSerializationVisibilityAttribute _
      (System.ComponentModel.DesignerSerializationVisibility.Visible), _
        System.ComponentModel.Browsable(True)> _
    Public Property usrColWidthIsPercentage() As Boolean
        Get
            usrColWidthIsPercentage = mbColWidthIsPercentage
        End Get
        Set(ByVal bIsPercent As Boolean)
            ' ResizeCols runs immediately so existing columns are re-laid out under the new
            ' interpretation of the width values.
            mbColWidthIsPercentage = bIsPercent
            Me.ResizeCols()
        End Set
    End Property

#End Region

#Region "SET AN ALTERNATING ROW COLOUR"
    Public Sub usrSetAltRowColours(ByVal ForeColour As Color, _
                         ByVal BackColour As Color)
        ' Only the grid's alternating-row style changes; these colours apply to every second row.
        Me.mGrid.AlternatingRowsDefaultCellStyle.ForeColor = ForeColour
        Me.mGrid.AlternatingRowsDefaultCellStyle.BackColor = BackColour
    End Sub
#End Region

#Region "GET CURRENT ROW AND COLUMN"
    <System.ComponentModel.Browsable(False), _
       System.ComponentModel.DesignerSerializationVisibility _
          (ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property usrCurrentRow() As rowInfo
        Get
            If Me.mGrid.CurrentRow Is Nothing Then Return Nothing
            ' Resolves through usrRows using the grid row index, and returns Nothing when the grid
            ' has no current row.
            usrCurrentRow = Me.usrRows(mGrid.CurrentRow.Index)

        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibilityAttribute _
       (System.ComponentModel.DesignerSerializationVisibility.Hidden), _
        System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property usrCurrentColumn() As columnInfo
        Get
            ' A negative ColumnIndex is treated the same as having no current cell.
            If Me.mGrid.CurrentCell Is Nothing OrElse Me.mGrid.CurrentCell.ColumnIndex < 0 Then Return Nothing

            usrCurrentColumn = Me.usrColumns(Me.mGrid.CurrentCell.ColumnIndex)

        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility _
           (ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property usrCurrentRowIndex() As Integer
        Get

            ' The -1 sentinel returned here is what usrCurrentCell tests before indexing usrCells.
            If Me.mGrid.CurrentRow Is Nothing Then
                Return -1
            Else
                Return Me.mGrid.CurrentRow.Index
            End If

        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility _
        (ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property usrCurrentColumnIndex() As Integer
        Get
            If Me.mGrid.CurrentCell Is Nothing Then Return -1
            Return Me.mGrid.CurrentCell.ColumnIndex
        End Get
    End Property
#End Region

#Region "GRID OBJECT"


    ''' <summary>
    ''' As the default property, it allows grid(col, row) syntax. The column comes first, the
    ''' reverse of mGrid.Rows(row).Cells(col). Each read constructs a new cellInfo from mGrid, its
    ''' mColInfo and the three background colours, so two reads of the same cell give different
    ''' objects.
    ''' </summary>
    Default Public ReadOnly Property usrCells(ByVal ColIndex As Integer, _
                                          ByVal RowIndex As Integer) As cellInfo
        Get
            Dim cItem As New cellInfo(Me.mGrid, ColIndex, RowIndex, _
                                            Me.mGrid.mColInfo, _
                       mclrReadOnlyBG, mclrNormalBG, mclrAltRowBG)

            Return cItem

        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility _
        (ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property usrColumns() As columnAddInfo
        Get
            ' A new columnAddInfo wrapping this control is created on each access rather than
            ' cached.
            usrColumns = New columnAddInfo(Me)
        End Get
    End Property

#End Region
#End Region

End Class
End Namespace
