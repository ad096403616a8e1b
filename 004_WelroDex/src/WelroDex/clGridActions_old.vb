' Keeps one grid's layout settings (hidden, grouped, sequenced, formatted and page-break columns,
' plus per-column aggregate actions) with a changed flag beside each list, and applies part of
' them to a C1FlexGrid. The grid constructor stores the grid and the caller's group style, builds
' the subtotal and grand-total styles from that style's colours, then subscribes to the grid's
' data refresh. After every refresh, the columns named in HiddenColumns are hidden and the
' ColumnFormats entries are applied. The parameterless constructor leaves the grid unset, so the
' style and refresh steps never run for such an instance.
Option Strict On

Namespace WelroDex
<Serializable()> Public Class clGridActions_old

#Region " Properties & Form Controls "
    'we need to know which is the current active grid, and all the associated UI elements.
    Dim lGrid As C1.Win.C1FlexGrid.C1FlexGrid

    ''tbis is the style that all group rows will be formatted with.
    Dim aGroupStyle As C1.Win.C1FlexGrid.CellStyle
#End Region
#Region " Constructor"
    'just the parameterless constructor which should never be used. It is for
    'serialisation purposes.
    Public Sub New()
        MyBase.New()
        ShowGrandTotal = True
        mShowTotalsAtTop = True
        Customising = False
        HiddenColumns = New List(Of String)
        GroupedColumns = New List(Of String)
        NumericActionColumns = New ListofColnumeric
        ColumnSequence = New List(Of String)
        ColumnFormats = New clUnSortedList(Of String, String)
        PageBreakColumns = New List(Of String)
        HiddenColumnsChanged = False
        GroupedColumnsChanged = False
        NumericColumnsChanged = False
        ColumnSequenceChanged = False
        ColumnFormatsChanged = False
        PageBreaksChanged = False
    End Sub
    'The grid to act on, and the style whose colours are used for the group and total styles.
    Public Sub New(ForGrid As C1.Win.C1FlexGrid.C1FlexGrid, GroupStyle As C1.Win.C1FlexGrid.CellStyle)
        MyBase.New()
        ShowGrandTotal = True
        mShowTotalsAtTop = True
        Customising = False
        HiddenColumns = New List(Of String)
        GroupedColumns = New List(Of String)
        NumericActionColumns = New ListofColnumeric
        ColumnSequence = New List(Of String)
        ColumnFormats = New clUnSortedList(Of String, String)
        PageBreakColumns = New List(Of String)
        HiddenColumnsChanged = False
        GroupedColumnsChanged = False
        NumericColumnsChanged = False
        ColumnSequenceChanged = False
        ColumnFormatsChanged = False
        PageBreaksChanged = False
        lGrid = ForGrid
        Me.aGroupStyle = GroupStyle
        SetupStyles()
        SetupHandlers()
    End Sub
#End Region
#Region "Properties"
    Public ShowGrandTotal As Boolean

    ''' <summary>
    ''' The constructors write this field directly, bypassing the setter, so the grid's
    ''' SubtotalPosition is not changed at construction.
    ''' </summary>
    Public mShowTotalsAtTop As Boolean
    Public Property ShowTotalsAtTop As Boolean
        Get
            Return mShowTotalsAtTop
        End Get
        Set(value As Boolean)
            mShowTotalsAtTop = value
            'only try to set the props if the grid has already been assigned
            If lGrid IsNot Nothing Then
                If mShowTotalsAtTop Then
                    lGrid.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.AboveData
                Else
                    lGrid.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
                End If
            End If
        End Set
    End Property

    Public Customising As Boolean

    'Columns !!! Should they be hidden, sort orders and group columns are
    Public Sub ResetCols()
        HiddenColumns.Clear()
        GroupedColumns.Clear()
        NumericActionColumns.Clear()
        ColumnFormats.Clear()
        ColumnSequence.Clear()
        PageBreakColumns.Clear()
    End Sub

    'Grouping
    Public Sub GroupsChanged(Sender As Object, GroupsAsCsv As String)
        GroupedColumns.Clear()
        Dim s() As String = GroupsAsCsv.Split(CChar(","))
        ' Split of an empty string yields one empty entry, so the empty-string test is what leaves
        ' the list empty.
        If s.Length > 0 AndAlso GroupsAsCsv <> "" Then
            GroupedColumns = s.ToList()
        End If
    End Sub
#End Region

#Region " what should be totaled and grouped "

    Public GroupedColumnsChanged As Boolean
    Public GroupedColumns As List(Of String)
    Public HiddenColumnsChanged As Boolean
    Public HiddenColumns As List(Of String)
    Public NumericColumnsChanged As Boolean
    Public ColumnSequenceChanged As Boolean
    Public ColumnSequence As List(Of String)

    Public ColumnFormatsChanged As Boolean
    Public ColumnFormats As clUnSortedList(Of String, String)

    Public PageBreaksChanged As Boolean
    Public PageBreakColumns As List(Of String)

    Public Enum eWhichColType
        DefaultColumns
        UserColumns
    End Enum
    Public NumericActionColumns As ListofColnumeric

#End Region
#Region "LightenColor"
    ''' <summary>
    ''' Each channel becomes channel plus channel times the fraction, capped at 255. With 0.3, a
    ''' channel of 200 gives 260, capped to 255; 100 gives 130; 101 gives 131.3, which CByte rounds
    ''' to 131. An adjustment of 0 returns the colour unchanged.
    ''' </summary>
    Public Function LightenColor(FromColor As Color, Optional PercentageAdjustment As Double = 0.3) As Color
        'Raises each of the blue, red and green channels by the given fraction, capped at 255.
        Dim HslColour As New clsSkin2.HlsColor
        Dim PlaceholderForCalculations As Double
        HslColour.Color = FromColor

        PlaceholderForCalculations = PercentageAdjustment

        ' The sum is tested as a Double before conversion, because CByte would raise an overflow
        ' for anything above 255.
        If HslColour.Blue + (HslColour.Blue * PercentageAdjustment) > 255 Then
            HslColour.Blue = 255
        Else
            HslColour.Blue = CByte(HslColour.Blue + (HslColour.Blue * PercentageAdjustment))
        End If

        If HslColour.Red + (HslColour.Red * PercentageAdjustment) > 255 Then
            HslColour.Red = CByte(255)
        Else
            HslColour.Red = CByte(HslColour.Red + (HslColour.Red * PercentageAdjustment))
        End If

        If HslColour.Green + (HslColour.Green * PercentageAdjustment) > 255 Then
            HslColour.Green = CByte(255)
        Else
            HslColour.Green = CByte(HslColour.Green + (HslColour.Green * PercentageAdjustment))
        End If

        'Return
        Return HslColour.Color

    End Function
#End Region
#Region " styles and handlers "

    ''' <summary>
    ''' The group style's back colour is the base shade and its fore colour is the text colour for
    ''' every total row.
    ''' </summary>
    Sub SetupStyles()
        'get the font to be bolded.
        With lGrid
            Dim x As Font = .Font

            'get the colours from the group style
            Dim AppSkinSelectedC As Color = aGroupStyle.BackColor
            Dim whiteish As Color = aGroupStyle.ForeColor

            'fixed cells get a font two points larger
            .Styles.Item(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).Font = New Font(x.FontFamily, x.Size + 2, x.Style)

            ' Alters the caller's group style object itself, making its font a bold copy of the
            ' grid font.
            aGroupStyle.Font = New Font(x.FontFamily, x.Size, FontStyle.Bold)

            'The GrandTotal uses the raw colour
            With .Styles.Item(C1.Win.C1FlexGrid.CellStyleEnum.GrandTotal)
                .BackColor = LightenColor(AppSkinSelectedC, 0) '=raw AppSkinSelectedC
                .Font = New Font(x.FontFamily, x.Size + 2, FontStyle.Regular)
                .ForeColor = whiteish
            End With
            'each subtotal level is a little lighter than the one before
            With .Styles.Item(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0)
                .BackColor = LightenColor(AppSkinSelectedC, PercentageAdjustment:=0.3)
                .Font = New Font(x.FontFamily, x.Size + 1, FontStyle.Regular)
                .ForeColor = whiteish
            End With

            With .Styles.Item(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal1)
                .BackColor = LightenColor(AppSkinSelectedC, 0.4)
                .Font = New Font(x.FontFamily, x.Size, FontStyle.Regular)
                .ForeColor = whiteish
            End With

            With .Styles.Item(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal2)
                .BackColor = LightenColor(AppSkinSelectedC, 0.5)
                .Font = New Font(x.FontFamily, x.Size, FontStyle.Regular)
                .ForeColor = whiteish
            End With

            With .Styles.Item(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal3)
                .BackColor = LightenColor(AppSkinSelectedC, 0.6)
                .Font = New Font(x.FontFamily, x.Size, FontStyle.Regular)
                .ForeColor = whiteish
            End With

            With .Styles.Item(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal4)
                .BackColor = LightenColor(AppSkinSelectedC, 0.7)
                .Font = New Font(x.FontFamily, x.Size, FontStyle.Regular)
                .ForeColor = whiteish
            End With
            'GrandTotal again
            With .Styles.Item(C1.Win.C1FlexGrid.CellStyleEnum.GrandTotal)
                .BackColor = LightenColor(AppSkinSelectedC, 0)
                .Font = New Font(x.FontFamily, x.Size + 2, FontStyle.Regular)
                .ForeColor = whiteish
            End With

        End With
    End Sub

#End Region
    Sub SetupHandlers()
        'Re-apply hidden columns and formats whenever the grid's data is refreshed.
        RemoveHandler lGrid.AfterDataRefresh, AddressOf GridAfterDatarefresh
        AddHandler lGrid.AfterDataRefresh, AddressOf GridAfterDatarefresh
    End Sub

    Sub GridAfterDatarefresh(Sender As Object, e As EventArgs)
        ' Refreshed data can bring new columns, so visibility and formats are re-applied each
        ' time.
        HideColumns()
        FormatColumns()
    End Sub

    'Just HIDES the columns.
    Sub HideColumns()
        Dim z As Integer
        If HiddenColumns.Count <= 0 Then
            Exit Sub
        End If
        'columns which should be hidden need to be hidden
        For i = 0 To HiddenColumns.Count - 1
            z = lGrid.Cols.IndexOf(HiddenColumns(i))
            'hide the column if it exists
            If z >= 0 Then
                lGrid.Cols(z).Visible = False
            End If
        Next
    End Sub

    Sub FormatColumns()
        Dim i, z As Integer
        Dim Colname As String
        Dim colFormat As String
        If ColumnFormats.Count <= 0 Then
            Exit Sub
        End If
        ' Walks the keys by position and looks up each format by name, so each key is visited once
        ' in key order.
        For i = 0 To ColumnFormats.Keys.Count - 1
            Colname = ColumnFormats.Keys(i)
            colFormat = ColumnFormats.Item(Colname)
            z = lGrid.Cols.IndexOf(Colname)
            If z >= 0 Then
                lGrid.Cols(Colname).Format = colFormat
                ' Resizes after formatting so the column width fits the newly formatted text.
                lGrid.AutoSizeCol(z)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pairs a column name with the aggregate to apply to it; Sum is the default only for the field
    ''' initialiser, since the constructor always sets Action.
    ''' </summary>
    <Serializable()> Public Class clColumnNumeric
        Public Colname As String
        Public Action As C1.Win.C1FlexGrid.AggregateEnum = C1.Win.C1FlexGrid.AggregateEnum.Sum

        Public Sub New(Colname As String, action As C1.Win.C1FlexGrid.AggregateEnum)
            Me.Colname = Colname
            Me.Action = action
        End Sub
    End Class

    <Serializable()> Public Class ListofColnumeric
        Inherits List(Of clColumnNumeric)

        ''' <summary>
        ''' Matches names ignoring case by upper-casing both, returning the first match or -1.
        ''' </summary>
        Public Overloads Function indexof(Colname As String) As Integer
            For i As Integer = 0 To Count - 1
                If MyBase.Item(i).Colname.ToUpper = Colname.ToUpper Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Reading an unknown name returns Nothing, while assigning to one throws, so new entries
        ''' must come through Add.
        ''' </summary>
        Default Public Overloads Property Item(Colname As String) As clColumnNumeric
            Get
                Dim i As Integer = indexof(Colname)
                If i >= 0 Then
                    Return MyBase.Item(i)
                Else
                    Return Nothing
                End If
            End Get
            Set(value As clColumnNumeric)
                Dim i As Integer = indexof(Colname)
                If i >= 0 Then
                    MyBase.Item(i) = value
                Else
                    Throw New Exception("" & Colname & "")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Works as an insert-or-update: an existing name keeps its position and only its Action
        ''' changes, and the returned index is either the new last slot or the existing one.
        ''' </summary>
        Public Overloads Function Add(Colname As String, Action As C1.Win.C1FlexGrid.AggregateEnum) As Integer
            Dim NewCol As New clColumnNumeric(Colname, Action)
            Dim i As Integer = indexof(Colname)
            If i < 0 Then
                MyBase.Add(NewCol)
                i = Count - 1
            Else
                MyBase.Item(i).Action = Action
            End If
            Return i
        End Function

        ''' <summary>
        ''' Returns True whether or not the name was found.
        ''' </summary>
        Public Overloads Function Remove(colname As String) As Boolean
            Dim i As Integer = indexof(colname)
            If i >= 0 Then
                RemoveAt(i)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Builds a new filtered list on each read; it holds the same clColumnNumeric objects, so
        ''' changing an entry's Action through it also changes this list.
        ''' </summary>
        Public ReadOnly Property ListOF(AggType As C1.Win.C1FlexGrid.AggregateEnum) As ListofColnumeric
            Get
                Dim result As New ListofColnumeric
                For i As Integer = 0 To Count - 1
                    If MyBase.Item(i).Action = AggType Then
                        result.Add(MyBase.Item(i))
                    End If
                Next
                Return result
            End Get
        End Property
    End Class

End Class

End Namespace
