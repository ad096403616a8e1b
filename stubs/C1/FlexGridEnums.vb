' Stand-in for the enums of the C1.Win.C1FlexGrid grid library that the program compiles against
' (the values the program names; own numbering).
Namespace C1.Win.C1FlexGrid

    Public Enum VisualStyle
        Custom
        System
        Office2007Blue
        Office2007Silver
        Office2007Black
        Office2010Blue
    End Enum

    ' Cell border styles (CellStyle.Border.Style).
    Public Enum BorderStyleEnum
        None
        Flat
        [Double]
        Raised
        Inset
        Groove
        Dotted
    End Enum

    ' General = left for text, right for numbers.
    Public Enum TextAlignEnum
        LeftTop
        LeftCenter
        LeftBottom
        CenterTop
        CenterCenter
        CenterBottom
        RightTop
        RightCenter
        RightBottom
        GeneralTop
        GeneralCenter
        GeneralBottom
    End Enum

    <Flags()>
    Public Enum SortFlags
        None = 0
        Ascending = 1
        Descending = 2
        AsDisplayed = 4
        IgnoreCase = 8
        UseColSort = 16
    End Enum

    Public Enum AggregateEnum
        None
        Clear
        Sum
        Percent
        Count
        Average
        Max
        Min
    End Enum

    <Flags()>
    Public Enum AggregateFlags
        None = 0
        ExcludeNodes = 1
        AsDisplayed = 8
        Cache = 16
        HiddenRows = 32
    End Enum

    Public Enum AllowMergingEnum
        None
        Free
        RestrictRows
        RestrictCols
        RestrictAll
        FixedOnly
        Spill
        Nodes
        Custom
    End Enum

    Public Enum FileFormatEnum
        TextComma
        TextTab
        Excel
        TextCustom
        Xml
    End Enum

    Public Enum CheckEnum
        None
        Checked
        Unchecked
        TSChecked
        TSUnchecked
        TSGrayed
    End Enum

    Public Enum CellStyleEnum
        Normal
        Alternate
        Fixed
        Highlight
        Focus
        Editor
        Search
        Frozen
        NewRow
        EmptyArea
        SelectedColumnHeader
        SelectedRowHeader
        GrandTotal
        Subtotal0
        Subtotal1
        Subtotal2
        Subtotal3
        Subtotal4
        Subtotal5
    End Enum

    <Flags()>
    Public Enum TreeStyleFlags
        None = 0
        Lines = 1
        Symbols = 2
        Simple = 3
        ButtonBar = 4
        Complete = 7
        Leaf = 8
        SimpleLeaf = 11
        CompleteLeaf = 15
    End Enum

    <Flags()>
    Public Enum PrintGridFlags
        ActualSize = 0
        FitToPageWidth = 1
        FitToPage = 2
        ExtendLastCol = 4
        ShowPreviewDialog = 16
        ShowPrintDialog = 32
        ShowPageSetupDialog = 64
    End Enum

    Public Enum SelectionModeEnum
        [Default]
        Cell
        CellRange
        Row
        RowRange
        Column
        ColumnRange
        ListBox
        MultiRange
    End Enum

    <Flags()>
    Public Enum FileFlags
        None = 0
        IncludeFixedCells = 1
        VisibleOnly = 2
        AsDisplayed = 4
        SelectedRowsOnly = 8
        IncludeMergedRanges = 16
        SaveMergedRanges = 32
        NoFreezing = 64
    End Enum

    Public Enum SubtotalPositionEnum
        AboveData
        BelowData
    End Enum

    Public Enum ImageAlignEnum
        LeftTop
        LeftCenter
        LeftBottom
        CenterTop
        CenterCenter
        CenterBottom
        RightTop
        RightCenter
        RightBottom
        Scale
        Stretch
        Tile
        Hide
        TileStretch
    End Enum

    Public Enum AllowSortingEnum
        None
        SingleColumn
        MultiColumn
    End Enum

    <Flags()>
    Public Enum ClearFlags
        Content = 1
        Style = 2
        UserData = 4
        All = 7
    End Enum

    Public Enum BorderDirEnum
        Both
        Horizontal
        Vertical
    End Enum

    Public Enum AllowFreezingEnum
        None
        Columns
        Rows
        Both
    End Enum

    Public Enum DrawModeEnum
        Normal
        OwnerDraw
    End Enum

    Public Enum AllowResizingEnum
        None
        Columns
        Rows
        Both
    End Enum

    Public Enum AllowDraggingEnum
        None
        Columns
        Rows
        Both
    End Enum

    Public Enum HitTestTypeEnum
        None
        Cell
        ColumnHeader
        RowHeader
        ColumnResize
        RowResize
        OutlineTree
        Checkbox
    End Enum

    Public Enum HighLightEnum
        Never
        Always
        WithFocus
    End Enum

    ' The areas of the grid: fixed, frozen and scrollable cells.
    Public Enum GridPanelEnum
        Fixed
        Frozen
        Scrollable
    End Enum

    <Flags()>
    Public Enum EditFlags
        None = 0
        AutoSearch = 1
        CycleOnDoubleClick = 2
        ExitOnLeftRightKeys = 4
        UseMouseWheel = 8
        MultiCheck = 16
        DelayedCommit = 32
        UseNumericEditor = 64
    End Enum

    Public Enum KeyActionEnum
        None
        MoveDown
        MoveAcross
    End Enum

End Namespace
